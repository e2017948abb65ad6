' The example portal's page: Default.aspx?tabid=N shows the sign-in module on tab N, and with
' ctl=Settings its settings control with an Update button, as the portal's settings page does.
' It also keeps the form data posted to it (the new users' data the module posts) in App_Data.
Imports DotNetNuke.Entities.Modules
Imports DotNetNuke.Entities.Portals
Imports DotNetNuke.Entities.Users

Public Class DefaultPage
    Inherits Page

    Private Const ModulePath As String = "~/DesktopModules/SYBEVAN_LogIn/"
    ''' <summary>
    ''' Set only when ctl=Settings and Nothing for every other view, so OnLoad skips LoadSettings
    ''' there; cmdUpdate_Click relies on it.
    ''' </summary>
    Private settingsControl As ModuleSettingsBase

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        ' Application_BeginRequest puts these settings in Context.Items on each request; ActiveTab
        ' is Nothing when tabid names no tab added at start, so such an address ends in a 404.
        Dim portal As PortalSettings = CType(Context.Items("PortalSettings"), PortalSettings)
        If portal.ActiveTab Is Nothing Then Throw New HttpException(404, "No such tab")
        ' Only posts that carry a utype field are logged, each as one line holding the whole form
        ' in URL-encoded form.
        If Request.HttpMethod = "POST" AndAlso Request.Form("utype") IsNot Nothing Then
            IO.File.AppendAllText(Server.MapPath("~/App_Data/posts.log"), Request.Form.ToString() & Environment.NewLine)
        End If

        ' Nothing for an anonymous request; GetUserByName also finds superusers whatever portal
        ' they belong to.
        Dim current As UserInfo = If(Request.IsAuthenticated, UserController.GetUserByName(0, User.Identity.Name), Nothing)
        Dim header As String = "<h1>" & portal.PortalName & " - " & portal.ActiveTab.TabName & "</h1>"
        If current IsNot Nothing Then
            header &= "<p id=""user"">" & HttpUtility.HtmlEncode(current.DisplayName)
            For Each p As KeyValuePair(Of String, String) In current.Profile.ProfileProperties
                header &= HttpUtility.HtmlEncode(" | " & p.Key & ": " & p.Value)
            Next
            header &= "</p>"
        End If
        Form.Controls.Add(New LiteralControl(header))

        ' One module, ID 1, sits on every tab, and ModuleController keys settings by module ID, so
        ' settings saved from any tab are shared by all tabs.
        Dim config As New ModuleInfo With {.ModuleID = 1, .TabID = portal.ActiveTab.TabID, .PortalID = 0, .ModuleTitle = "Login"}
        Select Case Request.QueryString("ctl")
            ' Request.QueryString gives Nothing when ctl is absent and an empty string for ctl=,
            ' and both show the view.
            Case Nothing, ""
                Dim view As PortalModuleBase = CType(LoadControl(ModulePath & "ViewSYBEVAN_LogIn.ascx"), PortalModuleBase)
                view.ModuleConfiguration = config
                Form.Controls.Add(view)
            Case "Settings"
                If current Is Nothing OrElse Not current.IsSuperUser Then Throw New HttpException(403, "Only the host edits module settings")
                settingsControl = CType(LoadControl(ModulePath & "Settings.ascx"), ModuleSettingsBase)
                settingsControl.ModuleConfiguration = config
                Form.Controls.Add(settingsControl)
                ' Built in OnInit on every request, so on the Update postback the button exists
                ' again and its Click event is raised.
                Dim update As New Button With {.ID = "cmdUpdate", .Text = "Update"}
                AddHandler update.Click, AddressOf cmdUpdate_Click
                Form.Controls.Add(update)
            Case Else
                ' The portal's own pages (Register, SendPassword) are not part of this example.
                Form.Controls.Add(New LiteralControl("<h2>" & HttpUtility.HtmlEncode(Request.QueryString("ctl")) & "</h2>"))
        End Select
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Runs during Load, before postback events, so on an Update post LoadSettings comes first
        ' and cmdUpdate_Click saves afterwards.
        If settingsControl IsNot Nothing Then settingsControl.LoadSettings()
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As Object, ByVal e As EventArgs)
        settingsControl.UpdateSettings()
        ' Reloading by GET shows the stored values and keeps a browser refresh from posting the
        ' update again.
        Response.Redirect(Request.RawUrl)
    End Sub

End Class
