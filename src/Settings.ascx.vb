#Region " Namespaces "
Imports System
Imports System.Collections
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Entities
Imports DotNetNuke.Services.Exceptions
Imports DotNetNuke.Services.Localization
Imports DotNetNuke.UI
#End Region

''' <summary>
''' Module settings editor. LoadSettings fills the page lists and copies stored module settings into
''' the controls. UpdateSettings writes one key per control back. The upload button saves image
''' files and their names straight away.
''' </summary>
Public Class Settings
    Inherits DotNetNuke.Entities.Modules.ModuleSettingsBase


    ''' <summary>
    ''' Shared by LoadMySettings and the upload handler; UpdateMyModuleSettings builds its own
    ''' controller instead.
    ''' </summary>
    Private objModules As New DotNetNuke.Entities.Modules.ModuleController
#Region " Public Methods "
    ''' <summary>
    ''' Captured once from ModuleId when the instance is built, so LoadMySettings sees that value
    ''' rather than any later ModuleId; a captured -1 makes LoadMySettings reload the stored values
    ''' even on postback.
    ''' </summary>
    Private MyModuleID As Integer = Me.ModuleId
    Public Overrides Sub LoadSettings()
        Try
            ' Binding and loading only on the first request keeps the user's posted selections and
            ' text from being overwritten before UpdateSettings reads them.
            If Page.IsPostBack = False Then

                Dim objTabs As New DotNetNuke.Entities.Tabs.TabController

                ddlPage.DataTextField = "TabName"
                ddlPage.DataValueField = "TabId"
                ddlPage.DataSource = objTabs.GetAllTabs(True)
                ddlPage.DataBind()

                ' Bound to the same tab list as ddlPage, but its saved setting is matched by TabId
                ' value rather than by tab name.
                txtPostUrl.DataTextField = "TabName"
                txtPostUrl.DataValueField = "TabId"
                txtPostUrl.DataSource = objTabs.GetAllTabs(True)
                txtPostUrl.DataBind()

                ' Must follow both DataBind calls, because LoadMySettings selects items by
                ' searching these lists.
                LoadMySettings()
            End If


        Catch exc As Exception
            Exceptions.ProcessModuleLoadException(Me, exc)
        End Try
    End Sub

    Public Sub LoadMySettings()
        Try
            ' Or does not short-circuit, so both tests are evaluated; either one being true loads
            ' the stored values.
            If Page.IsPostBack = False Or MyModuleID = -1 Then

                ' Keys absent from the table leave the matching control at its markup default, so
                ' a module with no saved settings shows an empty form apart from the two page
                ' lists.
                Dim settings As Hashtable = objModules.GetModuleSettings(Me.ModuleId)


                If Not settings("FacebookLoginVisible") Is Nothing Then
                    ' Booleans are saved through UpdateModuleSetting as their string form, for
                    ' example True, and CType parses that text back; any other stored text throws
                    ' and is handled by the catch below.
                    chkFacebookVisible.Checked = CType(settings("FacebookLoginVisible"), Boolean)
                End If
                If Not settings("TwitterLoginVisible") Is Nothing Then
                    chkTwitterVisible.Checked = CType(settings("TwitterLoginVisible"), Boolean)
                End If
                If Not settings("LinkedinLoginVisible") Is Nothing Then
                    chkLinkedinVisible.Checked = CType(settings("LinkedinLoginVisible"), Boolean)
                End If
                If Not settings("LoginErrorMsg") Is Nothing Then
                    txtLoginErrorMsg.Text = settings("LoginErrorMsg").ToString
                End If

                If Not settings("FacebookApiKey") Is Nothing Then
                    txtFacebookApiKey.Text = settings("FacebookApiKey").ToString
                End If
                If Not settings("FacebookAppSecret") Is Nothing Then
                    txtFacebookAppSecret.Text = settings("FacebookAppSecret").ToString
                End If
                If Not settings("FacebookUpdateUsersWallPost") Is Nothing Then
                    chkFacebookPostWall.Checked = CType(settings("FacebookUpdateUsersWallPost"), Boolean)
                End If

                If Not settings("FacebookUsersWallPost") Is Nothing Then
                    txtFacebookPostWall.Text = settings("FacebookUsersWallPost")
                End If

                If Not settings("FacebookImage") Is Nothing Then
                    ' Only the file name is stored; the URL is built from the control's own path,
                    ' so a stored logo.png becomes ControlPath followed by img/logo.png.
                    img_Facebook.ImageUrl = Me.ControlPath + "img/" & settings("FacebookImage")
                End If

                If Not settings("TwitterConsumerKey") Is Nothing Then
                    txtTwitterConsumerKey.Text = settings("TwitterConsumerKey").ToString
                End If
                If Not settings("TwitterConsumerSecret") Is Nothing Then
                    txtTwitterConsumerSecret.Text = settings("TwitterConsumerSecret").ToString
                End If
                If Not settings("TwitterUsersTweet") Is Nothing Then
                    txtTwitterUsersTweet.Text = settings("TwitterUsersTweet").ToString
                End If

                If Not settings("TwitterUpdateUsersTweet") Is Nothing Then
                    chkTwitterUpdateUsersTweet.Checked = CType(settings("TwitterUpdateUsersTweet"), Boolean)
                End If


                If Not settings("TwitterImage") Is Nothing Then
                    img_Twitter.ImageUrl = Me.ControlPath + "img/" & settings("TwitterImage")
                End If


                If Not settings("LinkedinApiKey") Is Nothing Then
                    txtLinkedinApiKey.Text = settings("LinkedinApiKey").ToString
                End If
                If Not settings("LinkedinSecretKey") Is Nothing Then
                    txtLinkedinSecretKey.Text = settings("LinkedinSecretKey").ToString
                End If
                If Not settings("LinkedinUserStatus") Is Nothing Then
                    txtLinkedinUserStatus.Text = settings("LinkedinUserStatus").ToString
                End If

                If Not settings("LinkedinUpdateUsersStatus") Is Nothing Then
                    chkLinkedinUpdateUsersStatus.Checked = CType(settings("LinkedinUpdateUsersStatus"), Boolean)
                End If


                If Not settings("LinkedinImage") Is Nothing Then
                    img_Linkedin.ImageUrl = Me.ControlPath + "img/" & settings("LinkedinImage")
                End If

                If Not settings("RedirectPage") Is Nothing Then
                    ' The redirect page is stored by tab name, so lookup is by text; FindByText
                    ' returns the first tab with that name, and when none matches IndexOf gives
                    ' -1, which clears the selection.
                    ddlPage.SelectedIndex = ddlPage.Items.IndexOf(ddlPage.Items.FindByText(CType(settings("RedirectPage"), String)))
                Else
                    ' Relies on the home tab being in the list; if FindByValue finds nothing it
                    ' returns Nothing, setting Selected throws, and the rest of the load is
                    ' skipped by the catch below.
                    ddlPage.Items.FindByValue(PortalSettings.HomeTabId).Selected = True
                End If

                'load set page for next page
                If Not settings("PostUrl") Is Nothing Then

                    ' Unlike RedirectPage, PostUrl holds the TabId, so a tab renamed after saving
                    ' still matches here.
                    txtPostUrl.SelectedIndex = txtPostUrl.Items.IndexOf(txtPostUrl.Items.FindByValue(CType(settings("PostUrl"), String)))
                Else
                    txtPostUrl.Items.FindByValue(PortalSettings.HomeTabId).Selected = True
                End If


                If Not settings("Email_Subject") Is Nothing Then
                    txtSubject.Text = settings("Email_Subject").ToString
                End If
                If Not settings("Email_BodyContent") Is Nothing Then
                    txtBody.Text = settings("Email_BodyContent").ToString
                End If
                If Not settings("Email_SMTPServer") Is Nothing Then
                    txtSmtpServer.Text = settings("Email_SMTPServer").ToString
                End If
                If Not settings("Email_Sender") Is Nothing Then
                    txtSenderEmail.Text = settings("Email_Sender").ToString
                End If
                If Not settings("Email_UserName") Is Nothing Then
                    txtUserName.Text = settings("Email_UserName").ToString
                End If
                If Not settings("Email_Password") Is Nothing Then
                    txtPassword.Text = settings("Email_Password").ToString
                End If
                If Not settings("Email_PortNumber") Is Nothing Then
                    ' The port is kept as plain text; no numeric check happens on load or save.
                    txtPort.Text = settings("Email_PortNumber").ToString
                End If

            End If

        Catch exc As Exception
            Exceptions.ProcessModuleLoadException(Me, exc)
        End Try
    End Sub


    ''' <summary>
    ''' Override the settings framework calls to save; it delegates through UpdateMySettings to
    ''' UpdateMyModuleSettings, and the page lists and text boxes must still hold the values loaded
    ''' earlier.
    ''' </summary>
    Public Overrides Sub UpdateSettings()
        Try

            UpdateMySettings()
        Catch exc As Exception
            Exceptions.ProcessModuleLoadException(Me, exc)
        End Try
    End Sub

    Private Sub UpdateMyModuleSettings()
        Try
            ' If any validator on the page fails, no key at all is written.
            If Page.IsValid Then
                Dim objModule As New DotNetNuke.Entities.Modules.ModuleController

                Try

                    ' Each key is written by its own call, so an exception part way through leaves
                    ' earlier keys saved and later keys at their old values.
                    objModule.UpdateModuleSetting(ModuleId, "FacebookLoginVisible", chkFacebookVisible.Checked)
                    objModule.UpdateModuleSetting(ModuleId, "TwitterLoginVisible", chkTwitterVisible.Checked)
                    objModule.UpdateModuleSetting(ModuleId, "LinkedinLoginVisible", chkLinkedinVisible.Checked)
                    objModule.UpdateModuleSetting(ModuleId, "LoginErrorMsg", txtLoginErrorMsg.Text)

                    objModule.UpdateModuleSetting(ModuleId, "FacebookApiKey", txtFacebookApiKey.Text)
                    objModule.UpdateModuleSetting(ModuleId, "FacebookAppSecret", txtFacebookAppSecret.Text)
                    objModule.UpdateModuleSetting(ModuleId, "FacebookUpdateUsersWallPost", chkFacebookPostWall.Checked)
                    objModule.UpdateModuleSetting(ModuleId, "FacebookUsersWallPost", txtFacebookPostWall.Text)

                    objModule.UpdateModuleSetting(ModuleId, "TwitterConsumerKey", txtTwitterConsumerKey.Text)
                    objModule.UpdateModuleSetting(ModuleId, "TwitterConsumerSecret", txtTwitterConsumerSecret.Text)
                    objModule.UpdateModuleSetting(ModuleId, "TwitterUsersTweet", txtTwitterUsersTweet.Text)
                    objModule.UpdateModuleSetting(ModuleId, "TwitterUpdateUsersTweet", chkTwitterUpdateUsersTweet.Checked)

                    objModule.UpdateModuleSetting(ModuleId, "LinkedinApiKey", txtLinkedinApiKey.Text)
                    objModule.UpdateModuleSetting(ModuleId, "LinkedinSecretKey", txtLinkedinSecretKey.Text)
                    objModule.UpdateModuleSetting(ModuleId, "LinkedinUserStatus", txtLinkedinUserStatus.Text)
                    objModule.UpdateModuleSetting(ModuleId, "LinkedinUpdateUsersStatus", chkLinkedinUpdateUsersStatus.Checked)


                    ' SelectedItem is Nothing when no tab is selected; the resulting exception
                    ' then skips PostUrl and all Email_ keys.
                    objModule.UpdateModuleSetting(ModuleId, "RedirectPage", ddlPage.SelectedItem.Text)

                    'added to store and save new page setting new user welcome page
                    objModule.UpdateModuleSetting(ModuleId, "PostUrl", txtPostUrl.SelectedValue)


                    objModule.UpdateModuleSetting(ModuleId, "Email_Subject", txtSubject.Text)
                    objModule.UpdateModuleSetting(ModuleId, "Email_BodyContent", txtBody.Text)
                    objModule.UpdateModuleSetting(ModuleId, "Email_SMTPServer", txtSmtpServer.Text)
                    objModule.UpdateModuleSetting(ModuleId, "Email_Sender", txtSenderEmail.Text)
                    objModule.UpdateModuleSetting(ModuleId, "Email_UserName", txtUserName.Text)
                    objModule.UpdateModuleSetting(ModuleId, "Email_Password", txtPassword.Text)
                    objModule.UpdateModuleSetting(ModuleId, "Email_PortNumber", txtPort.Text)

                Catch exc As Exception
                    ' Reports a failed write through the module's exception handling rather than
                    ' letting it reach the page; the outer catch covers Page.IsValid and creating
                    ' the controller.
                    Exceptions.ProcessModuleLoadException(Me, exc)
                End Try

            End If
        Catch exc As Exception
            Exceptions.ProcessModuleLoadException(Me, exc)
        End Try
    End Sub

    Public Sub UpdateMySettings()
        UpdateMyModuleSettings()
    End Sub

#End Region
    ''' <summary>
    ''' Decided from the extension alone through the MIME map. photo.PNG maps to image/png and
    ''' passes, and notes.txt maps to text/plain and fails; file contents are not inspected.
    ''' </summary>
    Private Shared Function IsImageFile(ByVal fileName As String) As Boolean
        Return System.Web.MimeMapping.GetMimeMapping(fileName).StartsWith("image/", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Runs apart from UpdateSettings: each upload that has a file with an image extension is saved
    ''' and its setting written at once. An empty upload leaves that service's stored image
    ''' unchanged.
    ''' </summary>
    Protected Sub btUploadImages_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btUploadImages.Click
        If FileUpload_facebook.HasFile AndAlso IsImageFile(FileUpload_facebook.FileName) Then
            ' The client's file name is used as given, so SaveAs replaces any file already saved
            ' under that name in the shared img folder, including one another service's setting
            ' points to.
            FileUpload_facebook.SaveAs(Server.MapPath("~/DesktopModules/SYBEVAN_LogIn/img/" & FileUpload_facebook.FileName))
            ' Stores the bare name that LoadMySettings later joins to ControlPath and img/ when
            ' showing the picture.
            objModules.UpdateModuleSetting(ModuleId, "FacebookImage", FileUpload_facebook.FileName)
        End If

        If FileUpload_twitter.HasFile AndAlso IsImageFile(FileUpload_twitter.FileName) Then
            FileUpload_twitter.SaveAs(Server.MapPath("~/DesktopModules/SYBEVAN_LogIn/img/" & FileUpload_twitter.FileName))
            objModules.UpdateModuleSetting(ModuleId, "TwitterImage", FileUpload_twitter.FileName)
        End If
        If FileUpload_linkedin.HasFile AndAlso IsImageFile(FileUpload_linkedin.FileName) Then
            FileUpload_linkedin.SaveAs(Server.MapPath("~/DesktopModules/SYBEVAN_LogIn/img/" & FileUpload_linkedin.FileName))
            objModules.UpdateModuleSetting(ModuleId, "LinkedinImage", FileUpload_linkedin.FileName)
        End If

    End Sub

End Class
