Imports DotNetNuke
Imports DotNetNuke.Common
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Entities
Imports DotNetNuke.Services
Imports DotNetNuke.Services.Exceptions
Imports DotNetNuke.Services.Localization
Imports DotNetNuke.UI
Imports DotNetNuke.Entities.Modules
Imports DotNetNuke.Entities.Modules.Actions
Imports DotNetNuke.Entities.Tabs
Imports DotNetNuke.Security
Imports DotNetNuke.Entities.Profile
Imports System.Web
Imports System.Web.UI.WebControls
Imports DotNetNuke.Entities.Users
Imports DotNetNuke.Framework.Providers
Imports DotNetNuke.Security.Membership
Imports System.Reflection
Imports System.Web.Security
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Data
Imports Microsoft.ApplicationBlocks.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports DotNetNuke.Services.Authentication
Imports DotNetNuke.Entities.Host
Imports System.Security.Cryptography
Imports Twitterizer
Imports System.Net.Mail
Imports Newtonsoft
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json


Partial Public Class ViewSYBEVAN_LogIn
    Inherits DotNetNuke.Services.Authentication.AuthenticationLoginBase
    Implements IActionable
#Region " Private Members "
    Dim objModules As New ModuleController
    Dim _oauth As New oAuthLinkedIn

#End Region

#Region " Event Handlers "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim ltl As New Literal
        ltl.Text = "<div class='gcopyright'><a href='http://www.torrivan.com' >Powered By TorriVan</a></div>"
        Me.Controls.Add(ltl)

        ' Any positive user id means an account is already signed in, so the login panel is hidden
        ' and the label gets a logoff link instead; the anonymous branch below is keyed on
        ' Request.IsAuthenticated, not on this id.
        If (UserInfo.UserID > 0) Then

            LoginPanel.Visible = False

            ' The logoff URL carries this page's tab id and the portal id so the logoff page has
            ' both values in its query string.
            Dim LogoffUrl As String = ResolveUrl("~/Admin/Security/Logoff.aspx?tabid=" & PortalSettings.ActiveTab.TabID.ToString & "&portalid=" & PortalSettings.PortalId.ToString)

            lbllogin.Text = "You are login as " + UserInfo.Username + " <a href='" + LogoffUrl + "' >Click To Logout</a>"
        End If

        If (Not Request.IsAuthenticated) Then
            ' Query-string prefills, setting-driven toggles and SN_Login run only on the first
            ' GET, so values a user posts back are not overwritten; provider callbacks arrive as
            ' GET redirects and are therefore handled here.
            If (Not Page.IsPostBack) Then
                Try
                    If (Not HttpContext.Current.Request.QueryString("username") Is Nothing) Then
                        txtUsername.Text = HttpContext.Current.Request.QueryString("username")
                    End If
                    ' The verification rows appear only when the portal uses verified
                    ' registration; on any other registration type a verificationcode parameter is
                    ' ignored.
                    If (Not HttpContext.Current.Request.QueryString("verificationcode") Is Nothing) Then
                        If (PortalSettings.UserRegistration = CInt(Globals.PortalRegistrationType.VerifiedRegistration)) Then
                            rowVerification1.Visible = True
                            rowVerification2.Visible = True
                            txtVerification.Text = Request.QueryString("verificationcode")
                        End If
                    End If
                Catch exc As Exception

                End Try

                ' Module settings come back as a Hashtable of objects, and the comparisons below
                ' are late-bound: a missing key compares as Nothing, which equals False, so a
                ' provider button stays visible only when its setting is stored as true.
                Dim modSet As Hashtable
                modSet = objModules.GetModuleSettings(Me.ModuleId)
                If (modSet("FacebookLoginVisible") = False) Then
                    imgFacebook.Visible = False
                End If
                If (modSet("TwitterLoginVisible") = False) Then
                    imgTwitter.Visible = False
                End If
                If (modSet("LinkedinLoginVisible") = False) Then
                    imgLinkedIn.Visible = False
                End If
                ' The social heading is hidden only when all three buttons are hidden; one visible
                ' provider keeps it.
                If (modSet("FacebookLoginVisible") = False And modSet("TwitterLoginVisible") = False And modSet("LinkedinLoginVisible") = False) Then
                    SocialHeading.Visible = False
                End If
                ' Image settings are file names relative to the control's img folder, e.g.
                ' ControlPath "/DesktopModules/M/" and "tw.png" give
                ' "/DesktopModules/M/img/tw.png"; without a setting the markup's own ImageUrl
                ' stays.
                If (Not modSet.Item("TwitterImage") Is Nothing) Then
                    imgTwitter.ImageUrl = Me.ControlPath & "img/" & modSet.Item("TwitterImage")
                End If
                If (Not modSet.Item("FacebookImage") Is Nothing) Then
                    imgFacebook.ImageUrl = Me.ControlPath & "img/" & modSet.Item("FacebookImage")
                End If
                If (Not modSet.Item("LinkedinImage") Is Nothing) Then
                    imgLinkedIn.ImageUrl = Me.ControlPath & "img/" & modSet.Item("LinkedinImage")
                End If

                ' Callback handling runs last so the button visibility and images are already set
                ' if the callback leaves the user on this page.
                SN_Login()

            End If

            ' Focus goes to the username box when it is empty, e.g. on a plain first visit, and to
            ' the password box when a username was prefilled or posted; errors from setting focus
            ' are swallowed.
            Try
                If (String.IsNullOrEmpty(txtUsername.Text)) Then
                    Globals.SetFormFocus(txtUsername)
                Else
                    Globals.SetFormFocus(txtPassword)
                End If
            Catch exc As Exception

            End Try
        End If

        ' The captcha rows follow the portal's authentication config on every load, postbacks
        ' included, so they match the check in cmdLogin_Click.
        trCaptcha1.Visible = UseCaptcha
        trCaptcha2.Visible = UseCaptcha


    End Sub
    ''' <summary>
    ''' Password-mode text boxes do not render their Text, so the typed password is written back as
    ''' the value attribute to survive a postback, e.g. a failed captcha.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        txtPassword.Attributes.Add("value", txtPassword.Text)
    End Sub
    ''' <summary>
    ''' Form login: when the portal requires a captcha, an invalid one ends the handler with no
    ''' message from this code; otherwise the typed credentials go to DNN_Login, which either shows
    ''' an error label or redirects.
    ''' </summary>
    Private Sub cmdLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogin.Click

        If UseCaptcha = True And Not ctlCaptcha.IsValid Then
            Exit Sub
        End If


        DNN_Login(PortalId, txtUsername.Text, txtPassword.Text)


    End Sub
#End Region


    ''' <summary>
    ''' The module adds no entries to its action menu; a fresh empty collection is returned on each
    ''' read.
    ''' </summary>
    Public ReadOnly Property ModuleActions() As DotNetNuke.Entities.Modules.Actions.ModuleActionCollection Implements DotNetNuke.Entities.Modules.IActionable.ModuleActions
        Get
            Dim Actions As New ModuleActionCollection
            Return Actions
        End Get
    End Property

    ''' <summary>
    ''' Read from the portal's authentication config on every access, not cached, so Page_Load and
    ''' cmdLogin_Click see the same value within a request.
    ''' </summary>
    Protected ReadOnly Property UseCaptcha() As Boolean
        Get
            Return AuthenticationConfig.GetConfig(Me.PortalId).UseCaptcha
        End Get
    End Property

    ''' <summary>
    ''' The platform reads this override to decide whether this login control is offered, using the
    ''' same per-portal config as UseCaptcha.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return AuthenticationConfig.GetConfig(Me.PortalId).Enabled
        End Get
    End Property

    ''' <summary>
    ''' Starts Twitter sign-in: gets a request token whose callback is this page, marks the flow in
    ''' Application state and sends the browser to the authorize page; the callback is finished by
    ''' SN_Login on the returning GET.
    ''' </summary>
    Protected Sub imgTwitter_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgTwitter.Click
        Dim modSet As Hashtable
        modSet = objModules.GetModuleSettings(Me.ModuleId)

        ' CStr of a missing setting yields an empty string, so an absent key counts the same as a
        ' blank one and both are required.
        If (CStr(modSet("TwitterConsumerKey")) <> "" And CStr(modSet("TwitterConsumerSecret")) <> "") Then

            Dim _consumerKey As String = CStr(modSet("TwitterConsumerKey"))
            Dim _consumerSecret As String = CStr(modSet("TwitterConsumerSecret"))

            Dim objtabs As New TabController
            Dim objtab As TabInfo
            ' The tab is read with ignoreCache True, so its URL reflects current data rather than
            ' the tab cache.
            objtab = objtabs.GetTab(Me.TabId, Me.PortalId, True)

            ' The provider returns the user to this tab's full URL, where Page_Load calls SN_Login
            ' and reads oauth_token and oauth_verifier from the query string.
            Dim callbackUrl As String = objtab.FullUrl

            ' Get the request tokens. The callback URL should be your site abolute url
            Dim requestTokens As OAuthTokenResponse = OAuthUtility.GetRequestToken(_consumerKey, _consumerSecret, callbackUrl)

            ' Generate the link to authroize twitter and redirect
            Dim authorizeLink As String = "https://twitter.com/oauth/authorize?oauth_token=" + requestTokens.Token

            ' Application state is shared by all sessions of the web application; SN_Login reads
            ' this marker to decide which provider's callback to process.
            Application("sn-session") = "twitter"

            ' Response.Redirect ends the current request here, so nothing after it in this handler
            ' runs.
            Response.Redirect(authorizeLink)


        Else
            ' With either setting blank the handler returns without redirecting or showing
            ' anything.
            If (CStr(modSet("TwitterConsumerKey")) = "") Then
                Exit Sub
            End If
            If (CStr(modSet("TwitterConsumerSecret")) = "") Then
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finishes social sign-in after a provider redirect. Three independent checks run in order: a
    ''' "code" parameter for Facebook, then the Twitter and LinkedIn markers set by the button
    ''' handlers. Each composes a username from an optional prefix and the profile data. It then
    ''' looks that name up. A new name gets an optional post to the provider, postNewUserData, a
    ''' host email and a new account. A deleted account gets a message. An active account is signed
    ''' in with its stored password.
    ''' </summary>
    Sub SN_Login()
        Dim modSet As Hashtable
        Dim user As UserInfo
        modSet = objModules.GetModuleSettings(Me.ModuleId)
        ' Set only when a new account is being registered; the mail step near the end depends on
        ' it.
        Dim IsValidUser = False

        Dim UserRegisteredMsg As String = ""

        Dim objFacebook As New oAuthFacebook
        ' Request("code") searches query string, form, cookies and server variables, so any of
        ' them can trigger the Facebook branch.
        If (Me.Request("code") IsNot Nothing) Then
            Dim objtabs As New TabController
            Dim objtab As TabInfo
            ' The callback URL is built the same way as in imgFacebook_Click, because the token
            ' exchange sends it again and OAuth providers compare it with the one used for
            ' authorization.
            objtab = objtabs.GetTab(Me.TabId, Me.PortalId, False)
            objFacebook.CallbackURL = objtab.FullUrl

            ' Both Response.Write calls emit text into the page output ahead of the rendered
            ' markup.
            Me.Response.Write(objFacebook.CallbackURL)

            objFacebook.ConsumerKey = CStr(modSet("FacebookApiKey"))
            objFacebook.ConsumerSecret = CStr(modSet("FacebookAppSecret"))

            objFacebook.AccessTokenGet(Me.Request("code"))

            Me.Response.Write("Token: " + Convert.ToString(objFacebook.Token.Length))

            ' The rest of the Facebook branch runs only when the code exchange yielded a non-empty
            ' token.
            If (objFacebook.Token.Length > 0) Then

                Dim FbuId As String = ""

                Dim fbQuery As String = "https://graph.facebook.com/me?access_token=" + objFacebook.Token
                Dim results As String

                results = objFacebook.WebRequest(oAuthFacebook.Method.GET, fbQuery, String.Empty)


                ' The profile JSON is read by key; a key that is absent converts to Nothing rather
                ' than throwing.
                Dim jsonObj As JObject = JObject.Parse(results)


                Dim UserFaceBookName As String = CType(jsonObj("name"), String)
                Dim fName As String = CType(jsonObj("first_name"), String)
                Dim lName As String = CType(jsonObj("last_name"), String)

                FbuId = CType(jsonObj("id"), String)

                ' A prefix setting is prepended to the profile's display name, e.g. "fb_" and "Ann
                ' Lee" give "fb_Ann Lee"; a missing setting compares equal to "", so no prefix is
                ' added.
                If (modSet("FacebookUserNamePrefix") <> "") Then
                    UserFaceBookName = modSet("FacebookUserNamePrefix") & UserFaceBookName
                End If
                ' Accounts are matched only by this composed username, not by the provider id, so
                ' two profiles with the same name resolve to one account.
                user = UserController.GetUserByName(Me.PortalId, UserFaceBookName)

                If (user Is Nothing) Then

                    'REGISTERING NEW USER HERE
                    If (modSet("FacebookUpdateUsersWallPost") = True) Then
                        ' The wall message comes from settings and is URL-encoded before being
                        ' sent with the token in the form body.
                        Dim strMsg As String = CStr(modSet("FacebookUsersWallPost"))

                        Dim client As WebClient = New WebClient
                        client.Encoding = Encoding.UTF8
                        client.UploadString("https://graph.facebook.com/" + FbuId + "/feed", Nothing, "access_token=" + objFacebook.Token + "&message=" + HttpUtility.UrlEncode(strMsg))
                    End If

                    IsValidUser = True

                    ' The registration summary is HTML, later appended to the configured email
                    ' body.
                    UserRegisteredMsg = "<br/>User Name - " + UserFaceBookName + "<br/>User Id - " + FbuId + "<br/> From - Facebook"

                    ' The external notification is sent before the account exists, so it happens
                    ' even if account creation then fails.
                    postNewUserData(FbuId, UserFaceBookName, "Facebook")

                    ' The host notice requires both subject and body settings; the recipient is
                    ' the email of the user named "host" in this portal.
                    If (Not (modSet("Email_Subject")) Is Nothing) And (Not (modSet("Email_BodyContent")) Is Nothing) Then
                        Dim objuser As UserInfo = UserController.GetUserByName(Me.PortalId, "host")
                        Dim emailContent As String = ""
                        emailContent = "<br/>A new user registered on site.- Below Are The Detail Of New User <br/><br/>" + UserRegisteredMsg + "<br/><br/>"
                        SendEmail(objuser.Email, CStr(modSet("Email_Subject")), modSet("Email_BodyContent") & emailContent)
                    End If

                    ' On success the account method signs the user in and redirects, which ends
                    ' the request.
                    CreateFacebookUserAccount(UserFaceBookName, fName, lName, FbuId)


                Else

                    ' A deleted account is not signed in; the configured LoginErrorMsg is shown
                    ' when present, otherwise a fixed text.
                    If user.IsDeleted Then
                        If (modSet("LoginErrorMsg") Is Nothing) = False Then
                            ltlLoginMsg.Text = modSet("LoginErrorMsg").ToString
                            ltlLoginMsg.Visible = True
                        Else
                            ltlLoginMsg.Text = "Your account is currently disabled by site administrator."
                            ltlLoginMsg.Visible = True
                        End If

                    Else
                        ' The stored password is read back from the membership provider and
                        ' replayed through DNN_Login; GetPassword throws NotSupportedException
                        ' when the provider does not allow password retrieval.
                        Dim mUser As MembershipUser = System.Web.Security.Membership.GetUser(user.Username)
                        DNN_Login(Me.PortalId, UserFaceBookName, mUser.GetPassword)
                    End If
                End If
            End If

        End If
        ' The marker is compared as a string, and a missing value equals "" here, so with no
        ' marker the branch is skipped.
        If (Me.Application("sn-session") = "twitter") Then

            'check for existing user in the page
            'create a new account if it doesn't exist
            If (Me.Request.QueryString("oauth_verifier") <> "") Then
                Dim _consumerKey As String = CStr(modSet("TwitterConsumerKey"))
                Dim _consumerSecret As String = CStr(modSet("TwitterConsumerSecret"))

                ' The request token comes back in the callback query string, and the verifier
                ' proves the user authorized it; both are exchanged for the user's access token
                ' and screen name.
                Dim _requestToken As String = Me.Request.QueryString("oauth_token")
                Dim _verifier As String = Me.Request.QueryString("oauth_verifier")

                ' Get the access token
                Dim _userAccessToken As OAuthTokenResponse = OAuthUtility.GetAccessToken(_consumerKey, _consumerSecret, _requestToken, _verifier)
                Dim twitterUserName As String

                ' Same prefix rule as Facebook, applied to the screen name, e.g. "tw_" and "ann"
                ' give "tw_ann".
                If (modSet("TwitterUserNamePrefix") <> "") Then
                    twitterUserName = modSet("TwitterUserNamePrefix") & _userAccessToken.ScreenName
                Else
                    twitterUserName = _userAccessToken.ScreenName
                End If
                user = UserController.GetUserByName(Me.PortalId, twitterUserName)
                If (user Is Nothing) Then
                    'REGISTERING NEW USER HERE

                    ' Create the OAuthTokens
                    Dim _tokens As OAuthTokens = New OAuthTokens

                    ' The status update is signed with the application's consumer pair plus the
                    ' user's access token pair.
                    _tokens.ConsumerKey = _consumerKey
                    _tokens.ConsumerSecret = _consumerSecret
                    _tokens.AccessToken = _userAccessToken.Token
                    _tokens.AccessTokenSecret = _userAccessToken.TokenSecret
                    If (modSet("TwitterUpdateUsersTweet") = True) Then

                        TwitterStatus.Update(_tokens, CStr(modSet("TwitterUsersTweet")))

                    End If


                    IsValidUser = True

                    ' The Twitter numeric user id is included in the host notice and also sent to
                    ' postNewUserData.
                    UserRegisteredMsg = "<br/>User Name - " & twitterUserName & "<br/>User Id - " & _userAccessToken.UserId & "<br/> From - Twitter"

                    postNewUserData(_userAccessToken.UserId, twitterUserName, "Twitter")

                    If (Not (modSet("Email_Subject")) Is Nothing) And (Not (modSet("Email_BodyContent")) Is Nothing) Then
                        Dim objuser As UserInfo = UserController.GetUserByName(Me.PortalId, "host")
                        Dim emailContent As String = ""
                        emailContent = "<br/>A new user registered on site.- Below Are The Detail Of New User <br/><br/>" + UserRegisteredMsg + "<br/><br/>"
                        SendEmail(objuser.Email, CStr(modSet("Email_Subject")), modSet("Email_BodyContent") & emailContent)
                    End If

                    ' The Twitter user id is stored only when the TwitterAltProfileField setting
                    ' names a profile property.
                    CreateTwitterUserAccount(twitterUserName, _userAccessToken.UserId)

                Else
                    ' Deleted and active existing accounts follow the same rules as in the
                    ' Facebook branch.
                    If user.IsDeleted Then
                        If (modSet("LoginErrorMsg") Is Nothing) = False Then
                            ltlLoginMsg.Text = modSet("LoginErrorMsg").ToString
                            ltlLoginMsg.Visible = True
                        Else
                            ltlLoginMsg.Text = "Your account is currently disabled by site administrator."
                            ltlLoginMsg.Visible = True
                        End If

                    Else
                        Dim mUser As MembershipUser = System.Web.Security.Membership.GetUser(user.Username)
                        DNN_Login(Me.PortalId, twitterUserName, mUser.GetPassword)
                    End If
                End If
            End If

        End If

        ' LinkedIn callback: the marker and the request token secret were stored in Application
        ' state by imgLinkedIn_Click, because this is a later request with a fresh _oauth
        ' instance.
        If (Me.Application("sn-session") = "linkedin") Then
            Dim authToken As String = Me.Request.QueryString.Item("oauth_token")
            Dim authVerifier As String = Me.Request.QueryString.Item("oauth_verifier")

            ' Both callback parameters must be present; otherwise the branch does nothing.
            If (Not authToken Is Nothing And Not authVerifier Is Nothing) Then

                _oauth.ConsumerKey = CStr(modSet("LinkedinApiKey"))
                _oauth.ConsumerSecret = CStr(modSet("LinkedinSecretKey"))
                _oauth.Token = authToken
                ' The secret saved before the redirect is paired with the returned token and
                ' verifier to obtain the access token.
                _oauth.TokenSecret = CStr(Application("requestTokenSecret"))
                _oauth.Verifier = authVerifier
                _oauth.AccessTokenGet(authToken)

                ' The profile comes back as XML, and first and last names are cut out by string
                ' splitting rather than parsed.
                Dim getFirstnameLastnameTextBack As String = _oauth.APIWebRequest("GET", "https://api.linkedin.com/v1/people/~", Nothing)

                Dim fnameparse, lnameparse As String()
                ' E.g. "...<first-name>Ann</first-name>..." splits into two parts, and the text of
                ' part 1 up to the next '<' gives "Ann"; when the tag is absent the array has one
                ' element and index 1 throws.
                fnameparse = getFirstnameLastnameTextBack.Split(New String() {"<first-name>"}, StringSplitOptions.None)
                Dim fname As String = fnameparse(1).Split("<"c)(0)
                lnameparse = getFirstnameLastnameTextBack.Split(New String() {"<last-name>"}, StringSplitOptions.None)
                Dim lname As String = lnameparse(1).Split("<"c)(0)

                Dim linkedinUserName As String

                ' The username is "first last" with an optional prefix, e.g. "ln_" gives "ln_Ann
                ' Lee"; profiles sharing that name map to one account.
                If (modSet("LinkedinUserNamePrefix") <> "") Then
                    linkedinUserName = modSet("LinkedinUserNamePrefix") & fname & " " & lname
                Else
                    linkedinUserName = fname & " " & lname
                End If

                user = UserController.GetUserByName(Me.PortalId, linkedinUserName)

                If (user Is Nothing) Then

                    'REGISTERING NEW USER HERE
                    _oauth.ConsumerKey = CStr(modSet("LinkedinApiKey"))
                    ' The same credentials as above are assigned again before the optional status
                    ' update.
                    _oauth.ConsumerSecret = CStr(modSet("LinkedinSecretKey"))
                    _oauth.Token = authToken
                    _oauth.TokenSecret = CStr(Application("requestTokenSecret"))
                    _oauth.Verifier = authVerifier

                    If (modSet("LinkedinUpdateUsersStatus") = True) Then


                        ' The status document is assembled by string concatenation, with the
                        ' configured status text placed inside current-status.
                        Dim xml As String = "<?xml version=""1.0"" encoding=""UTF-8""?>"
                        xml += "<current-status>" & CStr(modSet("LinkedinUserStatus")) & "</current-status>"
                        _oauth.APIWebRequest("PUT", "http://api.linkedin.com/v1/people/~/current-status", xml)

                    End If

                    IsValidUser = True

                    ' No LinkedIn id is read from the profile, so the id field of the notice is
                    ' empty.
                    UserRegisteredMsg = "<br/>User Name - " + linkedinUserName + "<br/>User Id - " + "<br/> From - Linkedin"

                    ' The LinkedIn registration is posted with an empty uid.
                    postNewUserData("", linkedinUserName, "Linkedin")

                    If (Not modSet("Email_Subject") Is Nothing) And (Not modSet("Email_BodyContent") Is Nothing) Then
                        Dim objuser As UserInfo = UserController.GetUserByName(Me.PortalId, "host")
                        Dim emailContent As String = ""
                        emailContent = "<br/>A new user registered on site.- Below Are The Detail Of New User <br/><br/>" + UserRegisteredMsg + "<br/><br/>"
                        SendEmail(objuser.Email, CStr(modSet("Email_Subject")), modSet("Email_BodyContent") & emailContent)
                    End If

                    ' The LinkedIn id argument is empty, so the alternate profile field, when
                    ' configured, stores an empty value.
                    CreateLinkedinUserAccount(linkedinUserName, fname, lname, "")

                Else

                    If user.IsDeleted Then
                        If (modSet("LoginErrorMsg") Is Nothing) = False Then
                            ltlLoginMsg.Text = modSet("LoginErrorMsg").ToString
                            ltlLoginMsg.Visible = True
                        Else
                            ltlLoginMsg.Text = "Your account is currently disabled by site administrator."
                            ltlLoginMsg.Visible = True
                        End If

                    Else
                        Dim mUser As MembershipUser = System.Web.Security.Membership.GetUser(user.Username)
                        DNN_Login(Me.PortalId, linkedinUserName, mUser.GetPassword)
                    End If
                End If


            End If

        End If

        ' This point is reached only after the per-provider steps; a successful account creation
        ' redirects earlier, which ends the request.
        If (IsValidUser = True) Then

            If (Not (modSet("Email_Subject")) Is Nothing) And (Not (modSet("Email_BodyContent")) Is Nothing) Then
                Dim objuser As UserInfo = UserController.GetUserByName(Me.PortalId, "host")
                Dim emailContent As String = ""
                emailContent = "<br/>A new user registered on site.- Below Are The Detail Of New User <br/><br/>" + UserRegisteredMsg + "<br/><br/>"
                SendEmail(objuser.Email, CStr(modSet("Email_Subject")), modSet("Email_BodyContent") & emailContent)
            End If

        End If

        ' After a sign-in that did not redirect, a configured RedirectPage is looked up by name,
        ' with the home tab used when the setting equals this tab's id.
        If (UserId > 0) Then

            Dim Objtabs As New TabController
            Dim tab As TabInfo
            If Not modSet("RedirectPage") Is Nothing Then
                tab = Objtabs.GetTabByName(modSet("RedirectPage"), Me.PortalId)
                If (modSet("RedirectPage") = Me.TabId) Then
                    tab = Objtabs.GetTab(PortalSettings.HomeTabId, Me.PortalId, False)
                End If
                Response.Redirect(tab.FullUrl)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Hashes the ASCII bytes of the text and returns Base64, e.g. SHA1's 20 bytes become 28
    ''' characters; an empty or null string throws ArgumentNullException just like a null algorithm.
    ''' </summary>
    Function ComputeHash(ByVal hashAlgorithm As HashAlgorithm, ByVal data As String) As String
        If (hashAlgorithm Is Nothing) Then
            Throw New ArgumentNullException("hashAlgorithm")
        End If

        If (String.IsNullOrEmpty(data)) Then
            Throw New ArgumentNullException("data")
        End If

        Dim dataBuffer As Byte() = System.Text.Encoding.ASCII.GetBytes(data)
        Dim hashBytes As Byte() = hashAlgorithm.ComputeHash(dataBuffer)

        Return Convert.ToBase64String(hashBytes)
    End Function

    ''' <summary>
    ''' Generated passwords are at least 16 characters, e.g. a provider minimum of 7 gives 16 and a
    ''' minimum of 20 gives 20, with the provider's minimum count of non-alphanumeric characters.
    ''' </summary>
    Private Function NewAccountPassword() As String
        Dim length As Integer = Math.Max(System.Web.Security.Membership.MinRequiredPasswordLength, 16)
        Return System.Web.Security.Membership.GeneratePassword(length, System.Web.Security.Membership.MinRequiredNonAlphanumericCharacters)
    End Function


    ''' <summary>
    ''' Builds an approved account with a generated password, registers it, updates names and signs
    ''' in through DNN_Login. It returns "sucess,&lt;id&gt;" or "faliure,Error: &lt;status&gt;" as
    ''' an untyped Object. The caller in SN_Login ignores that value.
    ''' </summary>
    Function CreateTwitterUserAccount(ByVal Username As String, ByVal twUserID As String)
        Dim modSet As Hashtable
        modSet = objModules.GetModuleSettings(Me.ModuleId)

        Dim strUserID = "-1"
        Dim strMsg2 As String = ""

        Dim newUser As New UserInfo()

        newUser.PortalID = Me.PortalId
        newUser.IsSuperUser = False
        ' No email address comes from the provider, so the account is created with an empty one.
        newUser.Email = ""
        newUser.Username = Username
        newUser.DisplayName = Username

        newUser.Profile.PreferredLocale = PortalSettings.DefaultLanguage
        ' The Twitter screen name doubles as first name and the last name is left blank.
        newUser.Profile.FirstName = Username
        newUser.Profile.LastName = ""

        ' Try to create the user
        Dim createStatus As UserCreateStatus

        Dim objMembership As New UserMembership
        ' The account is created approved and with the generated password; DNN_Login later signs
        ' in with that same password.
        objMembership.Approved = True
        objMembership.CreatedDate = System.DateTime.Now
        objMembership.Email = ""
        objMembership.IsOnLine = True
        objMembership.Username = Username
        objMembership.Password = NewAccountPassword()
        newUser.Membership = objMembership

        ' Both setting values are profile property names: the first receives the provider's user
        ' id, the second a fixed marker naming the source.
        If (modSet("TwitterAltProfileField") <> "") Then
            newUser.Profile.SetProfileProperty(modSet("TwitterAltProfileField"), twUserID)
        End If

        If (modSet("TwitterUserstatus") <> "") Then
            newUser.Profile.SetProfileProperty(modSet("TwitterUserstatus"), "Twitter User")
        End If

        ' A status other than Success leaves no account, and the failure text is returned without
        ' signing in.
        createStatus = UserController.CreateUser(newUser)
        If createStatus = UserCreateStatus.Success Then
            strUserID = newUser.UserID
            UserController.UserLogin(Me.PortalId, newUser, PortalSettings.PortalName, "", True)
            ' The user is read back by id after the login call and its names written again before
            ' the final sign-in.
            Dim objuser As UserInfo = UserController.GetUser(Me.PortalId, newUser.UserID, False)
            objuser.Profile.FirstName = Username
            objuser.Profile.LastName = ""
            UserController.UpdateUser(Me.PortalId, objuser)
            strMsg2 = "sucess," & strUserID
            ' DNN_Login validates the new credentials and redirects on success, so the return
            ' below runs only when that sign-in did not redirect.
            DNN_Login(Me.PortalId, Username, objMembership.Password)
        Else
            ' The failure string carries the enum name, e.g. "faliure,Error: DuplicateUserName".
            Dim message As String = String.Format("Error: {0}", createStatus.ToString())
            strUserID = "-1"
            strMsg2 = "faliure," & message
        End If

        Return strMsg2
    End Function

    ''' <summary>
    ''' Same sequence as the Twitter account method, but with separate first and last names and the
    ''' LinkedIn setting keys.
    ''' </summary>
    Function CreateLinkedinUserAccount(ByVal Username As String, ByVal fName As String, ByVal lName As String, ByVal lnUserID As String)
        Dim modSet As Hashtable
        modSet = objModules.GetModuleSettings(Me.ModuleId)

        Dim strUserID = "-1"
        Dim strMsg2 As String = ""

        Dim newUser As New UserInfo()

        newUser.PortalID = Me.PortalId
        newUser.IsSuperUser = False
        newUser.Email = ""
        newUser.Username = Username
        newUser.DisplayName = Username

        newUser.Profile.PreferredLocale = PortalSettings.DefaultLanguage
        newUser.Profile.FirstName = fName
        newUser.Profile.LastName = lName

        ' Try to create the user
        Dim createStatus As UserCreateStatus

        Dim objMembership As New UserMembership
        objMembership.Approved = True
        objMembership.CreatedDate = System.DateTime.Now
        objMembership.Email = ""
        objMembership.IsOnLine = True
        objMembership.Username = Username
        objMembership.Password = NewAccountPassword()
        newUser.Membership = objMembership

        If (modSet("LinkedinAltProfileField") <> "") Then
            newUser.Profile.SetProfileProperty(modSet("LinkedinAltProfileField"), lnUserID)
        End If

        ' A configured property name receives the marker "Linkedin User".
        If (modSet("LinkedinCreateUserstatus") <> "") Then
            newUser.Profile.SetProfileProperty(modSet("LinkedinCreateUserstatus"), "Linkedin User")
        End If

        createStatus = UserController.CreateUser(newUser)
        If createStatus = UserCreateStatus.Success Then
            strUserID = newUser.UserID
            UserController.UserLogin(Me.PortalId, newUser, PortalSettings.PortalName, "", True)
            Dim objuser As UserInfo = UserController.GetUser(Me.PortalId, newUser.UserID, False)
            objuser.Profile.FirstName = fName
            objuser.Profile.LastName = lName
            UserController.UpdateUser(Me.PortalId, objuser)
            strMsg2 = "sucess," & strUserID
            DNN_Login(Me.PortalId, Username, objMembership.Password)
        Else
            Dim message As String = String.Format("Error: {0}", createStatus.ToString())
            strUserID = "-1"
            strMsg2 = "faliure," & message
        End If

        Return strMsg2

    End Function

    ' this method is used to post a message to a Facebook user
    Sub Facebook_PostOnUserWall(ByVal fbAccessToken As String, ByVal fname As String, ByVal WallMessage As String)

        ' The body text read on success is kept only in this local variable.
        Dim responseText As String = ""

        ' The access token travels in the query string; the form fields go in the POST body.
        Dim url As String = "https://graph.facebook.com/me/feed?access_token=" + fbAccessToken
        ' Field values are concatenated without encoding, so callers must pass text that is
        ' already URL-safe.
        Dim post As String = "&name=" + fname + "&link=http://link.com&caption=a test caption&description=a test description&source=http://images.example/images/whitetheme/headerwhite.png&actions&name=View on Review Site&link=http://www.review-site.example&privacy=EVERYONE&message=" + WallMessage


        'POST to facebook

        'setup the web request and formatting
        Dim postRequest As WebRequest
        postRequest = WebRequest.Create(url)
        postRequest.ContentType = "application/x-www-form-urlencoded"

        'METHOD OF sending data
        postRequest.Method = "POST"

        Dim bytes As Byte()
        ' The body is sent as ASCII bytes, and ContentLength must equal that byte count before the
        ' request stream is opened.
        bytes = Encoding.ASCII.GetBytes(post)

        postRequest.ContentLength = bytes.Length
        Dim os As Stream = postRequest.GetRequestStream()
        os.Write(bytes, 0, bytes.Length)
        os.Close()

        'GET RESPONSE
        Dim resp As WebResponse
        ' On a WebException the error response stream is opened and closed, and the method returns
        ' with no result or signal to the caller.
        Try
            resp = postRequest.GetResponse()
            Using sr As New StreamReader(resp.GetResponseStream())
                'GET THE RESULT
                responseText = sr.ReadToEnd()
            End Using

        Catch ex As System.Net.WebException
            Using sr As New StreamReader(ex.Response.GetResponseStream())
            End Using
            Return
        End Try


    End Sub

    ''' <summary>
    ''' Same account sequence for Facebook; the Facebook id goes to the configured alternate profile
    ''' field.
    ''' </summary>
    Function CreateFacebookUserAccount(ByVal Username As String, ByVal fName As String, ByVal lName As String, ByVal fUserID As String)
        Dim modSet As Hashtable
        modSet = objModules.GetModuleSettings(Me.ModuleId)

        Dim strUserID = "-1"
        Dim strMsg2 As String = ""

        Dim newUser As New UserInfo()

        newUser.PortalID = Me.PortalId
        newUser.IsSuperUser = False
        newUser.Email = ""
        newUser.Username = Username
        newUser.DisplayName = Username

        newUser.Profile.PreferredLocale = PortalSettings.DefaultLanguage
        newUser.Profile.FirstName = fName
        newUser.Profile.LastName = lName

        ' Try to create the user
        Dim createStatus As UserCreateStatus

        Dim objMembership As New UserMembership
        objMembership.Approved = True
        objMembership.CreatedDate = System.DateTime.Now
        objMembership.Email = ""
        objMembership.IsOnLine = True
        objMembership.Username = Username
        objMembership.Password = NewAccountPassword()
        newUser.Membership = objMembership

        If (modSet("FacebookAltProfileField") <> "") Then
            newUser.Profile.SetProfileProperty(modSet("FacebookAltProfileField"), fUserID)
        End If

        ' A configured property name receives the marker "facebook User".
        If (modSet("FacebookCreateUserstatus") <> "") Then
            newUser.Profile.SetProfileProperty(modSet("FacebookCreateUserstatus"), "facebook User")
        End If

        createStatus = UserController.CreateUser(newUser)
        If createStatus = UserCreateStatus.Success Then
            strUserID = newUser.UserID
            UserController.UserLogin(Me.PortalId, newUser, PortalSettings.PortalName, "", True)
            Dim objuser As UserInfo = UserController.GetUser(Me.PortalId, newUser.UserID, False)
            objuser.Profile.FirstName = fName
            objuser.Profile.LastName = lName
            UserController.UpdateUser(Me.PortalId, objuser)
            strMsg2 = "sucess," & strUserID
            DNN_Login(Me.PortalId, Username, objMembership.Password)
        Else
            Dim message As String = String.Format("Error: {0}", createStatus.ToString())
            strUserID = "-1"
            strMsg2 = "faliure," & message
        End If

        Return strMsg2

    End Function

    ''' <summary>
    ''' Validates credentials against the portal's "DNN" authentication with the client IP taken
    ''' from the X-Forwarded-For header. An unapproved account shows its own message, and a failed
    ''' or locked-out login shows a generic one. On success it signs in and redirects to the
    ''' configured page or the home tab.
    ''' </summary>
    Sub DNN_Login(ByVal PortalId As String, ByVal Username As String, ByVal Password As String)
        Dim strMsg2 As String = ""

        ' Login failure
        Dim loginStatus As UserLoginStatus = UserLoginStatus.LOGIN_FAILURE

        ' PortalId arrives as a String (callers pass the Integer id) and is converted back with
        ' CInt; loginStatus is filled in by ValidateUser.
        Dim objUserInfo As UserInfo = UserController.ValidateUser(CInt(PortalId), Username, Password, "DNN", "", PortalSettings.PortalName, HttpContext.Current.Request.ServerVariables("HTTP_X_FORWARDED_FOR"), loginStatus)

        Dim authenticated As Boolean = False


        If loginStatus = UserLoginStatus.LOGIN_USERNOTAPPROVED Then
            strMsg2 = "faliure,You are not authorized for login into site. Please check your email and activate your account"
            lblMsg.Text = strMsg2
            lblMsg.Visible = True
        Else
            ' Any status other than failure or lockout counts as authenticated, e.g. LOGIN_SUCCESS
            ' or LOGIN_SUPERUSER.
            authenticated = (loginStatus <> UserLoginStatus.LOGIN_FAILURE And loginStatus <> UserLoginStatus.LOGIN_USERLOCKEDOUT)
        End If

        If (Not authenticated) Then

            ' Login failure; an unapproved account keeps its own message
            If loginStatus <> UserLoginStatus.LOGIN_USERNOTAPPROVED Then strMsg2 = "faliure,Login Failed; remember that Passwords are case sensitive"
            ' Both failure paths show their text in lblMsg, each prefixed with "faliure,".
            lblMsg.Text = strMsg2
            lblMsg.Visible = True


        Else
            ' Login success
            UserController.UserLogin(CInt(PortalId), Username, Password, "", PortalSettings.PortalName, HttpContext.Current.Request.ServerVariables("HTTP_X_FORWARDED_FOR"), loginStatus, rememberme.Checked)

            ' Populate user info object
            '-- As the above userlogin method not returning the userinfo object we need to get it again.
            Dim objLUserInfo As UserInfo = UserController.GetUserByName(CInt(PortalId), Username)
            ' The signed-in user is read back by name, and its id is placed in the result string.
            strMsg2 = "sucess," & objLUserInfo.UserID


            Dim objtabs As New TabController
            Dim tab As TabInfo
            Dim modSet As Hashtable
            modSet = objModules.GetModuleSettings(Me.ModuleId)
            ' Redirect target: the home tab when RedirectPage is unset, otherwise the tab with
            ' that name, falling back to home when no tab has it.
            If modSet("RedirectPage") Is Nothing Then
                tab = objtabs.GetTab(PortalSettings.HomeTabId, Me.PortalId, False)
            Else

                tab = objtabs.GetTabByName(modSet("RedirectPage"), PortalId)
                If tab Is Nothing Then tab = objtabs.GetTab(PortalSettings.HomeTabId, Me.PortalId, False)
            End If
            '-- DOTNET-1617 Cannot login through the SybevanLogin if the page is set as login page from Page settings
            '-- If source is on login page . it should not be redirected to same page.
            If (tab.FullUrl <> Request.RawUrl) Then
                ' Redirecting to a URL equal to the current raw URL would reload this login page,
                ' so that case redirects to this module's tab URL instead.
                Response.Redirect(tab.FullUrl)
            Else
                tab = objtabs.GetTab(TabId, Me.PortalId, False)
                Response.Redirect(tab.FullUrl)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Gets a LinkedIn authorization link and request token, keeps the token, secret, link and flow
    ''' marker in Application state, then redirects; with a blank key or secret it returns without
    ''' action.
    ''' </summary>
    Protected Sub imgLinkedIn_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgLinkedIn.Click

        Dim modSet As Hashtable
        modSet = objModules.GetModuleSettings(Me.ModuleId)

        If (CStr(modSet("LinkedinApiKey")) <> "" And CStr(modSet("LinkedinSecretKey")) <> "") Then

            _oauth.ConsumerKey = CStr(modSet("LinkedinApiKey"))
            _oauth.ConsumerSecret = CStr(modSet("LinkedinSecretKey"))

            Dim rValue As String = _oauth.AuthorizationLinkGet()
            Application("requestToken") = _oauth.Token
            ' The secret must be kept because SN_Login runs in the later callback request with a
            ' new _oauth instance.
            Application("requestTokenSecret") = _oauth.TokenSecret
            Application("oauthLink") = rValue
            Application("sn-session") = "linkedin"
            Response.Redirect(rValue)

        Else
            If (CStr(modSet("LinkedinApiKey")) = "") Then
                Exit Sub
            End If
            If (CStr(modSet("LinkedinSecretKey")) = "") Then
            End If
        End If


    End Sub

    ''' <summary>
    ''' Sends the browser to Facebook's authorization page, with this tab as the callback; unlike
    ''' the other buttons, it does not check for empty keys first.
    ''' </summary>
    Protected Sub imgFacebook_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imgFacebook.Click
        Dim modSet As Hashtable
        modSet = objModules.GetModuleSettings(Me.ModuleId)

        Dim objFacebook As New oAuthFacebook


        Dim objtabs As New TabController
        Dim objtab As TabInfo
        objtab = objtabs.GetTab(Me.TabId, Me.PortalId, False)

        objFacebook.CallbackURL = objtab.FullUrl

        objFacebook.ConsumerKey = CStr(modSet("FacebookApiKey"))
        objFacebook.ConsumerSecret = CStr(modSet("FacebookAppSecret"))

        ' Facebook returns to this tab with a "code" parameter, which SN_Login exchanges for a
        ' token.
        Response.Redirect(objFacebook.AuthorizationLinkGet())
    End Sub
    ''' <summary>
    ''' Sends an HTML mail over SSL using SMTP settings from this module. It returns True once sent
    ''' and False on any exception. If any of the five settings is missing it sends nothing and
    ''' returns Nothing, since the return type is untyped.
    ''' </summary>
    Public Function SendEmail(ByVal receiver As String, ByVal Subject As String, ByVal message As String)
        Try

            Dim modSet As Hashtable
            modSet = objModules.GetModuleSettings(Me.ModuleId)

            If (Not modSet("Email_SMTPServer") Is Nothing) And (Not modSet("Email_Sender") Is Nothing) And (Not modSet("Email_UserName") Is Nothing) And (Not modSet("Email_Password") Is Nothing) And (Not modSet("Email_PortNumber") Is Nothing) Then
                Dim Email_Sender As String = CStr(modSet("Email_Sender"))
                Dim Email_Password As String = CStr(modSet("Email_Password"))
                Dim Email_SMTPServer As String = CStr(modSet("Email_SMTPServer"))
                ' A non-numeric port setting throws here, and the catch turns that into False.
                Dim port As Integer = CInt(modSet("Email_PortNumber"))
                Using SendingMail As New MailMessage(Email_Sender, receiver)
                    SendingMail.Subject = Subject
                    ' The body is HTML-decoded before sending, so encoded markup in the settings,
                    ' e.g. "&lt;b&gt;", is delivered as real tags.
                    SendingMail.Body = System.Web.HttpUtility.HtmlDecode(message)
                    SendingMail.IsBodyHtml = True
                    Dim mySMTPbasicAuthentication As New NetworkCredential(Email_Sender, Email_Password)
                    Using UserSMTPClient As New SmtpClient(Email_SMTPServer, port)
                        UserSMTPClient.EnableSsl = True
                        UserSMTPClient.Credentials = mySMTPbasicAuthentication
                        UserSMTPClient.Send(SendingMail)
                    End Using
                End Using
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' POSTs uid, uname and utype as a form to the full URL of the tab whose id is stored in the
    ''' PostUrl setting; when no such tab is found nothing is sent.
    ''' </summary>
    Public Sub postNewUserData(ByVal uid As String, ByVal uname As String, ByVal utype As String)
        'This function posts the data to existing system
        Dim modSet As Hashtable
        modSet = objModules.GetModuleSettings(Me.ModuleId)

        ' Only uname is URL-encoded, e.g. "Ann Lee" becomes "Ann+Lee", so the form body is ASCII
        ' whenever uid and utype are.
        Dim objencoding As New System.Text.ASCIIEncoding()

        ' This is the message we are sending
        Dim sPostData As String = "uid=" & uid & "&uname=" & HttpUtility.UrlEncode(uname) & "&utype=" & utype

        ' This is ecoding data in ASCII format
        Dim laPostData As Byte() = objencoding.GetBytes(sPostData)

        ' Get tab detail where child module is added
        Dim ObjTabs As New TabController
        ' CInt converts the stored setting to a tab id and throws if the setting is not numeric.
        Dim ObjTabInfo As TabInfo = ObjTabs.GetTab(CInt(modSet("PostUrl")), Me.PortalId, False)
        If ObjTabInfo Is Nothing Then Exit Sub

        Dim strURL As String = ObjTabInfo.FullUrl

        Dim oWB As HttpWebRequest
        Dim sendStream As IO.Stream

        ' Here start the request
        oWB = HttpWebRequest.Create(strURL)
        oWB.Method = "POST"
        oWB.ContentType = "application/x-www-form-urlencoded"
        ' The declared length is the byte count of the encoded form and has to be set before the
        ' request stream is opened.
        oWB.ContentLength = laPostData.Length

        ' Write the data to the request stream.
        sendStream = oWB.GetRequestStream()
        sendStream.Write(laPostData, 0, laPostData.Length)
        sendStream.Close()
        ' Read the answer, which frees the connection: unread ones use up the connections to the site.
        oWB.GetResponse().Close()
    End Sub

    ''' <summary>
    ''' Sends the visitor to the Register view on the home tab, passing the current URL as an
    ''' encoded returnurl. E.g. "/Login?returnurl=%2fa" is cut to "/Login", encoded to "%2fLogin",
    ''' then appended.
    ''' </summary>
    Protected Sub cmdRegister_Click(sender As Object, e As EventArgs) Handles cmdRegister.Click
        Dim strRedirect As String = HttpContext.Current.Request.RawUrl
        ' Only a returnurl that is the first query parameter, written as "?returnurl=", is
        ' stripped; "&returnurl=" remains in the passed URL.
        If strRedirect.IndexOf("?returnurl=") <> -1 Then
            strRedirect = strRedirect.Substring(0, strRedirect.IndexOf("?returnurl="))
        End If

        strRedirect = System.Web.HttpUtility.UrlEncode(strRedirect)

        ' Parse Custom Registration Page Url and add return url parameter
        strRedirect = ResolveClientUrl(NavigateURL(PortalSettings.HomeTabId, "Register", "returnurl=" + strRedirect))
        Response.Redirect(strRedirect)
    End Sub

    ''' <summary>
    ''' Same as the register handler, but targets the SendPassword view.
    ''' </summary>
    Protected Sub cmdForgetPassword_Click(sender As Object, e As EventArgs) Handles cmdForgetPassword.Click
        Dim strRedirect As String = HttpContext.Current.Request.RawUrl
        If strRedirect.IndexOf("?returnurl=") <> -1 Then
            strRedirect = strRedirect.Substring(0, strRedirect.IndexOf("?returnurl="))
        End If

        strRedirect = System.Web.HttpUtility.UrlEncode(strRedirect)

        ' Parse Custom Registration Page Url and add return url parameter
        strRedirect = ResolveClientUrl(NavigateURL(PortalSettings.HomeTabId, "SendPassword", "returnurl=" + strRedirect))
        Response.Redirect(strRedirect)
    End Sub
End Class
