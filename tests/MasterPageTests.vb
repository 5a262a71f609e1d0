Public Class MasterPageTests
    Implements IClassFixture(Of Site)

    Private ReadOnly Site As Site

    Public Sub New(ByVal site As Site)
        Me.Site = site
    End Sub

    Private Function SignIn(ByVal name As String, ByVal password As String) As Browser
        Dim user As New Browser()
        user.Open(Site.BaseUrl)
        user.Submit(New Dictionary(Of String, String) From {
            {"ctlLogin$UserName", name}, {"ctlLogin$Password", password}, {"ctlLogin$LoginButton", "Log In"}})
        Return user
    End Function

    <Fact>
    Public Sub SigningInShowsThePageFramedByTheMaster()
        Dim page As String = SignIn("alice", "alice-pw").Page
        Assert.Contains("<h1>Registry (Dev)</h1>", page)
        Assert.Contains("<span>alice</span>", page)
        Assert.Contains(">Logout</a>", page)
        Assert.Contains(">Change Password</a>", page)
        Assert.Contains("Welcome to the registry.", page)
        Assert.Contains(">Call Log</a>", page)
        Assert.Contains("location.reload(); }, 1200000);", page)

        Dim wrong As Browser = SignIn("alice", "wrong")
        Assert.Equal("/Login.aspx", wrong.Url.AbsolutePath)
        Assert.Contains("Your login attempt was not successful", wrong.Page)
    End Sub
End Class
