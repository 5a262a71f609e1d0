''' <summary>
''' Drives the running site through Browser sessions and checks what the master page renders: the
''' signed-in frame, a menu that differs by account, and the menu's disabled state over postbacks.
''' One Site fixture serves every test in this class, so the server starts once. SignIn expects the
''' base URL to show the login form, and posts the credentials together with that form's hidden
''' fields. Menu turns the menu markup into a short string, so whole menus can be compared with
''' Assert.Equal.
''' </summary>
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

    ''' <summary>
    ''' Lazy match from the menu's id to the first closing div, which ends the menu element because
    ''' its lists hold no div.
    ''' </summary>
    Private Shared Function MenuHtml(ByVal page As String) As String
        Return Text.RegularExpressions.Regex.Match(page, "RadMenu1"".*?</div>", Text.RegularExpressions.RegexOptions.Singleline).Value
    End Function

    ' The menu's items in order, each followed by ";", a child list in parentheses.
    Private Shared Function Menu(ByVal page As String) As String
        Dim items As String = ""
        ' Each token is one of three kinds: an opening list with a class (every child list; the
        ' top list has no class), a closing list, or text between tags that starts with a
        ' non-space character.
        For Each token As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(MenuHtml(page), "<ul class|</ul>|>([^<>\s][^<>]*)</")
            items &= If(token.Value = "<ul class", "(", If(token.Value = "</ul>", ")", token.Groups(1).Value & ";"))
        Next
        ' Example: a Reports item with one child gives "Reports;(Search History By User;))",
        ' because both lists close at the end; trimming leaves "Reports;(Search History By User;".
        Return items.TrimEnd(")"c)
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

    <Fact>
    Public Sub EachUserGetsTheMenuOfTheirRoles()
        Dim userMenu As String = "Search Registrants;Call Log;Reports;(Search History By User;"
        Dim noRoleMenu As String = "Scanned Forms;Registrants;(Administration;New;)POLST Forms;Call Log;Reports;(Archived Registrants;" &
            "POLST Forms Entered By User;POLST Forms Updated By User;Registrants by Status;Registrants Updated by User;" &
            "Scanned Forms Uploaded By User;Search History By User;"
        ' Starts with ")" to close the Reports child list, whose closing parenthesis the trim
        ' removes in the shorter strings, then adds the further top-level items.
        Dim adminItems As String = ")Manage Lists;(Call Form: Hospice;Call Form: Hospitals;Call Form: Medic Unit;" &
            "Call Form: Reason not found;Call Form: Reason for Request;Registrant: Facility of Residence;" &
            "POLST Form: Signing Phys Cert;POLST Form: HCP Title;POLST Form: PCP Name;POLST Form: Senders;" &
            "POLST Form: Signature Relationship;POLST Form: Verified Signers;)Users;(New;)Mass Archive;"
        Assert.Equal(userMenu, Menu(SignIn("alice", "alice-pw").Page))
        Assert.Equal(noRoleMenu, Menu(SignIn("carol", "carol-pw").Page))
        Assert.Equal(noRoleMenu & adminItems, Menu(SignIn("bob", "bob-pw").Page))
        Assert.Equal(userMenu & adminItems, Menu(SignIn("dave", "dave-pw").Page))
    End Sub

    <Fact>
    Public Sub UncheckingEnableMenuDisablesTheMenuAcrossPostbacks()
        Dim user As Browser = SignIn("carol", "carol-pw")
        Dim items As String = Menu(user.Page)
        Dim box As String = Text.RegularExpressions.Regex.Match(user.Page, "name=""([^""]*chkEnableMenu)""").Groups(1).Value
        For Each postback As Integer In {1, 2}
            ' Sending no value for the box means unchecked, since nothing is posted for an
            ' unchecked checkbox; the second round shows that the setting and the items both
            ' survive another postback through view state.
            user.Submit(New Dictionary(Of String, String) From {{"__EVENTTARGET", box}})
            Assert.Contains("<div disabled=""disabled"" id=""ctl00_RadMenu1"">", user.Page)
            Assert.DoesNotContain("<a ", MenuHtml(user.Page))
            Assert.Equal(items, Menu(user.Page))
            Assert.Contains("<div id=""ctl00_pnlLoginView"" class=""aspNetDisabled"">", user.Page)
        Next

        user.Submit(New Dictionary(Of String, String) From {{"__EVENTTARGET", box}, {box, "on"}})
        Assert.Contains("<div id=""ctl00_RadMenu1"">", user.Page)
        Assert.Contains("<a href=""/apps/forms/ScannedForms.aspx"">Scanned Forms</a>", MenuHtml(user.Page))
    End Sub
End Class
