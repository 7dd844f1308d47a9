Imports System.IO
Imports System.Net
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' xUnit builds one Site for this class and hands it to every test, so all tests share one server
''' and one file store; each test adds a Guid to its names so it can find its own records among
''' those of the other tests.
''' </summary>
Public Class SiteTests
    Implements IClassFixture(Of Site)

    Private ReadOnly site As Site

    Public Sub New(site As Site)
        Me.site = site
    End Sub

    ' The status file named by the UserSession cookie that a save sets.
    Private Function StatusFile(saved As Net.Http.HttpResponseMessage) As String
        ' Every Set-Cookie header is joined into one string and the UserSession value is taken
        ' from it; \w+ stops at the first non-word character, so any cookie attributes are
        ' dropped.
        Dim userSession = Text.RegularExpressions.Regex.Match(String.Join(";", saved.Headers.GetValues("Set-Cookie")), "UserSession=(\w+)").Groups(1).Value
        ' Relies on Root, which the Site constructor found by walking up to the folder that holds
        ' start.
        Return Path.Combine(site.Root, "src", "fileStore", userSession & ".xml")
    End Function

    <Fact>
    Public Sub HomeShowsBothLinks()
        Dim answer = site.NewUser().GetAsync("home.aspx").Result
        Dim page = answer.Content.ReadAsStringAsync().Result
        Assert.Equal(HttpStatusCode.OK, answer.StatusCode)
        Assert.Contains("href=""myStatus.aspx""", page)
        Assert.Contains("href=""othersStatus.aspx""", page)
    End Sub

    <Fact>
    Public Sub NewUserSavesAndSeesOwnStatus()
        Dim user = site.NewUser()
        Dim page = user.GetStringAsync("myStatus.aspx").Result
        ' The four values are joined so that one assertion checks they are all empty: a client
        ' with no cookies has no saved status yet.
        Assert.Equal("", Site.Field(page, "TextBoxName") & Site.Field(page, "TextBoxBack") & Site.Field(page, "TextBoxReach") & Site.Field(page, "TextBoxEmergency"))
        Assert.Contains("<span id=""LastUpdatedLabel""></span>", page)

        ' The ampersand checks that the name survives form encoding, storage as XML and the HTML
        ' encoding in the value attribute, which Field decodes.
        Dim name = "Ann & " & Guid.NewGuid().ToString("N")
        Dim saved = site.Save(user, name, "On leave", "Monday")
        ' The answer is 302 rather than the home page because NewUser does not follow redirects,
        ' so Location can be read.
        Assert.Equal(HttpStatusCode.Found, saved.StatusCode)
        Assert.EndsWith("home.aspx", saved.Headers.Location.ToString())
        Dim status = XDocument.Load(StatusFile(saved)).Root
        Assert.Equal(name, status.Element("TextBoxName").Value)
        Assert.Equal("On leave", status.Element("DropDownListCurrently").Value)
        Assert.Equal("Monday", status.Element("TextBoxBack").Value)

        page = user.GetStringAsync("myStatus.aspx").Result
        Assert.Equal(name, Site.Field(page, "TextBoxName"))
        Assert.Equal("Monday", Site.Field(page, "TextBoxBack"))
        Assert.Equal("ext " & name, Site.Field(page, "TextBoxReach"))
        Assert.Equal("kin of " & name, Site.Field(page, "TextBoxEmergency"))
        Assert.Contains("selected=""selected"" value=""On leave""", page)
        Assert.Contains("<span id=""LastUpdatedLabel"">" & status.Element("LastUpdated").Value & "</span>", page)
    End Sub

    <Fact>
    Public Sub SavingAgainRewritesTheSameFile()
        Dim user = site.NewUser()
        Dim file = StatusFile(site.Save(user, "Bo", "On leave", "Monday"))
        Dim name = "Bo " & Guid.NewGuid().ToString("N")
        ' The empty back value must replace "Monday" in the file; the page check after the save
        ' expects an empty box.
        site.Save(user, name, "Working from home", "")
        Assert.Equal(name, XDocument.Load(file).Root.Element("TextBoxName").Value)

        Dim page = user.GetStringAsync("myStatus.aspx").Result
        Assert.Equal("", Site.Field(page, "TextBoxBack"))
        Assert.Equal(name, Site.Field(page, "TextBoxName"))
        Assert.Equal("ext " & name, Site.Field(page, "TextBoxReach"))
        Assert.Contains("selected=""selected"" value=""Working from home""", page)

        ' A cookie that holds a folder still names the file in the file store.
        Dim inFolder As New Net.Http.HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8190/")}
        ' For a file ending in abc.xml the cookie is UserSession=team/abc, and the save must still
        ' rewrite abc.xml.
        inFolder.DefaultRequestHeaders.Add("Cookie", "UserSession=team/" & Path.GetFileNameWithoutExtension(file))
        site.Save(inFolder, "Bo in a team", "In the office", "")
        Assert.Equal("Bo in a team", XDocument.Load(file).Root.Element("TextBoxName").Value)
    End Sub

    <Fact>
    Public Sub OthersStatusListsColleaguesButNotOneself()
        Dim first = site.NewUser()
        Dim own = "Cy " & Guid.NewGuid().ToString("N")
        Dim colleague = "Di & " & Guid.NewGuid().ToString("N")
        site.Save(first, own, "In the office", "")
        site.Save(site.NewUser(), colleague, "Out of the office", "Friday")

        Dim page = first.GetStringAsync("othersStatus.aspx").Result
        Dim encoded = WebUtility.HtmlEncode(colleague)
        ' Reach and emergency come from the name through Save, so all three cells hold the encoded
        ' name, with & shown as &amp;.
        Assert.Contains("<tr><td>" & encoded & "</td><td>Out of the office</td><td>Friday</td><td>ext " & encoded & "</td><td>kin of " & encoded & "</td><td>", page)
        Assert.DoesNotContain(own, page)
    End Sub
End Class
