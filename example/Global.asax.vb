' The example portal's part: seeds portal 0 (tabs, the host user and two demo accounts), hands
' each request its portal settings, signs out, and points the sign-in services' addresses at
' their stand-in on this machine (the SignInServices setting).
Imports System.Net
Imports System.Web.Security
Imports DotNetNuke.Entities.Portals
Imports DotNetNuke.Entities.Tabs
Imports DotNetNuke.Entities.Users

Public Class PortalApplication
    Inherits HttpApplication

    Private Shared ReadOnly Settings As Specialized.NameValueCollection = ConfigurationManager.AppSettings

    Sub Application_Start()
        Dim tabs As New TabController
        ' Tab IDs follow the list order from 1: Tabs="Home,Login" gives Home 1 and Login 2; names
        ' are not trimmed.
        Dim names As String() = Settings("Tabs").Split(","c)
        For i As Integer = 0 To names.Length - 1
            tabs.AddTab(New TabInfo With {.TabID = i + 1, .PortalID = 0, .TabName = names(i)})
        Next
        ' All three accounts share HostPassword; only host is a superuser, pending is not
        ' approved, and Gone Person is approved but marked deleted.
        AddUser("host", Settings("HostEmail"), Settings("HostPassword"), True, True, False)
        AddUser("pending", "pending@localhost", Settings("HostPassword"), False, False, False)
        AddUser("Gone Person", "gone@localhost", Settings("HostPassword"), False, True, True)
        ' Both schemes of each host are registered, so WebRequest.Create for any URL under them
        ' goes through ServiceAddress instead of the default creator.
        For Each host As String In New String() {"graph.facebook.com", "api.twitter.com", "twitter.com", "api.linkedin.com", "www.linkedin.com"}
            WebRequest.RegisterPrefix("https://" & host & "/", New ServiceAddress(Settings("SignInServices") & host))
            WebRequest.RegisterPrefix("http://" & host & "/", New ServiceAddress(Settings("SignInServices") & host))
        Next
    End Sub

    Private Shared Sub AddUser(ByVal name As String, ByVal email As String, ByVal password As String, ByVal superUser As Boolean, ByVal approved As Boolean, ByVal deleted As Boolean)
        Dim user As New UserInfo With {.PortalID = 0, .Username = name, .DisplayName = name, .Email = email, .IsSuperUser = superUser, .IsDeleted = deleted}
        user.Membership.Password = password
        user.Membership.Approved = approved
        UserController.CreateUser(user)
    End Sub

    Sub Application_BeginRequest()
        ' A missing or empty tabid means tab 1; a non-numeric one makes CInt throw before any page
        ' runs.
        Dim tabId As Integer = If(Request.QueryString("tabid") <> "", CInt(Request.QueryString("tabid")), 1)
        Context.Items("PortalSettings") = New PortalSettings With {.PortalId = 0, .PortalName = Settings("PortalName"), .HomeTabId = 1,
            .DefaultLanguage = "en-US", .UserRegistration = CInt(Settings("UserRegistration")), .ActiveTab = New TabController().GetTab(tabId, 0, False)}
        ' Checked at the start of the request and ended by Redirect, so signing out needs no page
        ' at that path; the redirect returns to the same tab.
        If String.Equals(Request.AppRelativeCurrentExecutionFilePath, "~/Admin/Security/Logoff.aspx", StringComparison.OrdinalIgnoreCase) Then
            FormsAuthentication.SignOut()
            Response.Redirect("~/Default.aspx?tabid=" & tabId)
        End If
    End Sub

    ' Sends a service's address to the same path under another base address.
    Private Class ServiceAddress
        Implements IWebRequestCreate

        Private ReadOnly target As String

        Public Sub New(ByVal target As String)
            Me.target = target
        End Sub

        Public Function Create(ByVal uri As Uri) As WebRequest Implements IWebRequestCreate.Create
            ' PathAndQuery keeps the leading slash, the path and the query: with SignInServices S,
            ' a call to /oauth/access_token?x on graph.facebook.com becomes S +
            ' graph.facebook.com/oauth/access_token?x, so S needs its own trailing slash.
            Return WebRequest.CreateDefault(New Uri(target & uri.PathAndQuery))
        End Function
    End Class

End Class
