Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

' Starts the site with ./start on a port of its own and drives it as a browser does.
Public Class Site
    Implements IDisposable

    Public ReadOnly Root As String = AppContext.BaseDirectory
    Private ReadOnly server As Process

    Public Sub New()
        Do Until File.Exists(Path.Combine(Root, "start"))
            Root = Path.GetFullPath(Path.Combine(Root, ".."))
        Loop
        Dim info As New ProcessStartInfo(Path.Combine(Root, "start"))
        info.Environment("PORT") = "8190"
        server = Process.Start(info)
        Dim deadline = Now.AddMinutes(3)
        Do
            Threading.Thread.Sleep(1000)
            Try
                If NewUser().GetAsync("home.aspx").Result.IsSuccessStatusCode Then Exit Do
            Catch ex As AggregateException When Now < deadline
            End Try
        Loop Until Now > deadline
    End Sub

    ' A browser with no cookies yet, keeping those it gets, that does not follow redirects.
    Public Function NewUser() As HttpClient
        Dim handler As New HttpClientHandler With {.CookieContainer = New CookieContainer, .AllowAutoRedirect = False}
        Return New HttpClient(handler) With {.BaseAddress = New Uri("http://127.0.0.1:8190/")}
    End Function

    ' Opens myStatus.aspx and posts its form with the fields filled and the button pressed.
    Public Function Save(user As HttpClient, name As String, currently As String, back As String) As HttpResponseMessage
        Dim fields As New Dictionary(Of String, String)
        For Each hidden As Match In Regex.Matches(user.GetStringAsync("myStatus.aspx").Result, "name=""(__\w+)"" id=""\1"" value=""([^""]*)""")
            fields(hidden.Groups(1).Value) = hidden.Groups(2).Value
        Next
        fields("TextBoxName") = name
        fields("DropDownListCurrently") = currently
        fields("TextBoxBack") = back
        fields("TextBoxReach") = "ext " & name
        fields("TextBoxEmergency") = "kin of " & name
        fields("Button1") = "Save"
        Return user.PostAsync("myStatus.aspx", New FormUrlEncodedContent(fields)).Result
    End Function

    ' The value that a page shows in the text box with this id.
    Public Shared Function Field(page As String, id As String) As String
        Dim tag = Regex.Match(page, "<input[^>]* id=""" & id & """[^>]*>").Value
        Return WebUtility.HtmlDecode(Regex.Match(tag, "value=""([^""]*)""").Groups(1).Value)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill(True)
    End Sub
End Class
