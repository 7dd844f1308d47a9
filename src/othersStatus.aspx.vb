Public Class othersStatus
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        'Read cookie on client
        Dim userSession As String
        If Not IsNothing(Request.Cookies("UserSession")) Then
            userSession = Path.GetFileName(Request.Cookies("UserSession").Value)
        End If
        'One row for each colleague's file, read the way myStatus reads its own
        Dim table As String = "<table>"
        Dim fileName As String
        For Each fileName In Directory.GetFiles(Request.PhysicalApplicationPath + "\fileStore\", "*.xml")
            If Path.GetFileNameWithoutExtension(fileName) <> userSession Then
                Dim reader As XmlTextReader = New XmlTextReader(fileName)
                reader.WhitespaceHandling = WhitespaceHandling.None
                reader.XmlResolver = Nothing
                Dim values As New Hashtable
                Try
                    While reader.Read()
                        If reader.NodeType = XmlNodeType.Element And reader.Name <> "Status" Then
                            values(reader.Name) = reader.ReadString()
                        End If
                    End While
                Finally
                    reader.Close()
                End Try
                table += "<tr>"
                Dim elementName As String
                For Each elementName In New String() {"TextBoxName", "DropDownListCurrently", "TextBoxBack", "TextBoxReach", "TextBoxEmergency", "LastUpdated"}
                    table += "<td>" + Server.HtmlEncode(values(elementName)) + "</td>"
                Next
                table += "</tr>"
            End If
        Next
        Label2.Text = table + "</table>"
    End Sub

End Class
