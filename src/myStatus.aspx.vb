Imports System.Xml
Imports System.Web

Public Class myStatus
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button
    Protected WithEvents TextBoxEmergency As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents TextBoxReach As System.Web.UI.WebControls.TextBox
    Protected WithEvents LastUpdatedLabel As System.Web.UI.WebControls.Label
    Protected WithEvents TextBoxName As System.Web.UI.WebControls.TextBox
    Protected WithEvents DropDownListCurrently As System.Web.UI.WebControls.DropDownList
    Protected WithEvents TextBoxBack As System.Web.UI.WebControls.TextBox

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    'Populate form like an actor
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        'Read cookie on client
        Dim userSession As String
        If Not IsNothing(Request.Cookies("UserSession")) Then
            userSession = Path.GetFileName(Request.Cookies("UserSession").Value)
        End If
        'If there is a cookie file then deserialize
        If Not (userSession = "") Then
            Dim reader As XmlTextReader = New XmlTextReader(Request.PhysicalApplicationPath + "\fileStore\" + userSession + ".xml")

            reader.WhitespaceHandling = WhitespaceHandling.None
            reader.XmlResolver = Nothing

            Try
                While reader.Read()
                    Select Case reader.NodeType
                        Case XmlNodeType.Element
                            Select Case reader.Name
                                Case "TextBoxName"
                                    TextBoxName.Text = reader.ReadString()
                                Case "TextBoxBack"
                                    TextBoxBack.Text = reader.ReadString()
                                Case "TextBoxReach"
                                    TextBoxReach.Text = reader.ReadString()
                                Case "DropDownListCurrently"
                                    Dim item As System.Web.UI.WebControls.ListItem = DropDownListCurrently.Items.FindByValue(reader.ReadString())
                                    If Not IsNothing(item) Then item.Selected = True
                                Case "TextBoxEmergency"
                                    TextBoxEmergency.Text = reader.ReadString()
                                Case "LastUpdated"
                                    LastUpdatedLabel.Text = reader.ReadString()
                            End Select
                    End Select
                End While
            Finally
                reader.Close()
            End Try
        Else
            LastUpdatedLabel.Text = ""
        End If
    End Sub

    'During post, serialize data
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Check for UserSession
        Dim userSession As String
        If Not IsNothing(Request.Cookies("UserSession")) Then
            userSession = Path.GetFileName(Request.Cookies("UserSession").Value.ToString())
        End If
        'If no current cookie
        If userSession = "" Then
            'Create a new one and write to cookie
            userSession = Session.SessionID
            Dim usCookie As HttpCookie = New HttpCookie("UserSession", userSession)
            usCookie.Expires = DateAdd(DateInterval.Month, 1, Now)
            Response.Cookies.Add(usCookie)
        End If

        ' Open a Stream and write the posted form values to the file.
        Dim writer As XmlTextWriter = New XmlTextWriter(Request.PhysicalApplicationPath + "\fileStore\" + userSession + ".xml", Nothing)
        Try
            writer.WriteStartElement("Status")
            ' Write the property values to the document as attributes.
            writer.WriteAttributeString("UserSession", userSession)
            ' Write the property values to the document as elements.
            writer.WriteElementString("TextBoxName", Request.Form("TextBoxName").ToString())
            writer.WriteElementString("TextBoxBack", Request.Form("TextBoxBack").ToString())
            writer.WriteElementString("TextBoxReach", Request.Form("TextBoxReach").ToString())
            writer.WriteElementString("DropDownListCurrently", Request.Form("DropDownListCurrently").ToString())
            writer.WriteElementString("TextBoxEmergency", Request.Form("TextBoxEmergency").ToString())
            ' And a last updated element
            writer.WriteElementString("LastUpdated", Now.ToString())
            ' End the XML document.
            writer.WriteEndElement()
        Finally
            ' Close the XmlTextWriter object.
            writer.Close()
        End Try
        'Jump to Home page
        Response.Redirect("home.aspx")
    End Sub

End Class
