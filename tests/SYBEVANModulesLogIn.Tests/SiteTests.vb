' The sign-in view and the settings, used the way their users use them: HTTP against the started site (scripts/start.sh),
' with the sign-in services' and the mail server's stand-ins behind it.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class SiteTests
    ''' <summary>
    ''' Tab 2 holds the sign-in view; the tests use tab 3 as the redirect page and tab 1 as the
    ''' portal page that Register and SendPassword open.
    ''' </summary>
    Private Const LoginTab As String = Browser.Site & "?tabid=2"
    ''' <summary>
    ''' A per-test suffix keeps user names and uploaded file names distinct across runs against the
    ''' same site and its logs.
    ''' </summary>
    Private ReadOnly suffix As String = New Random().Next(100000).ToString()

    ''' <summary>
    ''' Reads its arguments as name, value, name, value and so on, so an even count is expected; a
    ''' repeated name keeps its last value.
    ''' </summary>
    Private Shared Function Values(ByVal ParamArray pairs As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            d(pairs(i)) = pairs(i + 1)
        Next
        Return d
    End Function

    Private Shared Function SignIn(ByVal user As String, ByVal password As String, Optional ByVal captchaRight As Boolean = True) As Browser
        Dim b As New Browser
        b.Open(LoginTab)
        ' Copies the captcha text shown on the page into the form; with captchaRight False it
        ' sends "wrong", and the tests expect the browser to stay on tab 2. If no captcha span is
        ' found, Value is "".
        Dim captcha As String = Regex.Match(b.Page, "<span class=""captcha"">(\w+)</span>").Groups(1).Value
        b.Submit("cmdLogin", Values("txtUsername", user, "txtPassword", password, "ctlCaptcha", If(captchaRight, captcha, "wrong")))
        Return b
    End Function

    ' Saves module settings through the portal's settings page, as the host user.
    Private Shared Function SaveSettings(ByVal changes As Dictionary(Of String, String)) As Browser
        ' The settings page needs the host account, so each save signs in again, and the browser
        ' it returns is still signed in.
        Dim b As Browser = SignIn("host", "hostpass1")
        b.Open(LoginTab & "&ctl=Settings")
        b.Submit("cmdUpdate", changes)
        Return b
    End Function

    ' Keys, visible buttons, posts asked for, new users' data to Welcome, mail to the stand-in.
    Private Shared Function SocialSettings(ByVal mail As Boolean) As Dictionary(Of String, String)
        ' With mail False, every SMTP and message field is blank; the Twitter test expects no new
        ' mail in that case. Nothing is how the tests leave a checkbox unticked.
        Return Values("chkFacebookVisible", "on", "chkTwitterVisible", "on", "chkLinkedinVisible", "on", "txtLoginErrorMsg", "Account closed",
            "txtFacebookApiKey", "fbkey", "txtFacebookAppSecret", "fbsecret", "chkFacebookPostWall", "on", "txtFacebookPostWall", "I joined",
            "txtTwitterConsumerKey", "twkey", "txtTwitterConsumerSecret", "twsecret", "chkTwitterUpdateUsersTweet", "on", "txtTwitterUsersTweet", "Joined!",
            "txtLinkedinApiKey", "lnkey", "txtLinkedinSecretKey", "lnsecret", "chkLinkedinUpdateUsersStatus", "on", "txtLinkedinUserStatus", "Hello LinkedIn",
            "ddlPage", "3", "txtPostUrl", "3", "txtSubject", If(mail, "New member", ""), "txtBody", If(mail, "Somebody joined", ""),
            "txtSmtpServer", If(mail, "localhost", ""), "txtSenderEmail", If(mail, "portal@localhost", ""), "txtUserName", If(mail, "portal", ""),
            "txtPassword", If(mail, "secret", ""), "txtPort", If(mail, "2525", ""))
    End Function

    Private Shared Function Recorded(ByVal name As String) As String
        ' A missing log reads as "", so Contains checks fail and DoesNotContain checks pass until
        ' something has been written.
        Dim file As String = Path.Combine(Browser.RunFolder, name)
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function

    Private Shared Function Mails() As String()
        ' Files are sorted by name, and the tests take the last one as the newest message.
        Return Directory.GetFiles(Path.Combine(Browser.RunFolder, "mail")).OrderBy(Function(f) f).Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

    ' Presses a service's button on the login tab; the browser stops at the service's sign-in form.
    Private Shared Function StartSocial(ByVal button As String) As Browser
        Dim b As New Browser
        b.Open(LoginTab)
        b.Submit(button)
        Return b
    End Function

    <Fact>
    Public Sub PasswordSignInGoesToTheRedirectPageOrSaysWhyNot()
        ' Setting the redirect page to tab 3 first lets a successful sign-in be recognised from
        ' the URL alone.
        SaveSettings(Values("ddlPage", "3"))
        Dim b As Browser = SignIn("host", "hostpass1")
        Assert.EndsWith("tabid=3", b.Url)
        Assert.Contains("You are login as host <a href='/Admin/Security/Logoff.aspx?tabid=3&portalid=0' >", b.Page)
        Assert.DoesNotContain("txtUsername", b.Page)
        ' Passwords are case sensitive, so "Hostpass1" is refused where "hostpass1" succeeds.
        Assert.Contains("Login Failed; remember that Passwords are case sensitive", SignIn("host", "Hostpass1").Page)
        ' The "pending" account is refused even with a correct password, and a different message
        ' is shown.
        Assert.Contains("You are not authorized for login into site.", SignIn("pending", "hostpass1").Page)
        Dim blocked As Browser = SignIn("host", "hostpass1", captchaRight:=False)
        Assert.EndsWith("tabid=2", blocked.Url)
        Assert.DoesNotContain("You are login as", blocked.Page)
        ' After logging off through the portal's Logoff page, the same browser sees the sign-in
        ' form again.
        b.Open(Browser.Site.Replace("Default.aspx", "Admin/Security/Logoff.aspx?tabid=2"))
        Assert.Contains("txtUsername", b.Page)
    End Sub

    <Fact>
    Public Sub QueryStringFillsTheUserNameAndShowsTheVerificationRows()
        Dim b As New Browser
        b.Open(LoginTab)
        ' Without the query string, no verification field is rendered at all.
        Assert.Null(b.Field("txtVerification"))
        b.Open(LoginTab & "&username=alice&verificationcode=abc123")
        Assert.Equal("alice", b.Field("txtUsername"))
        Assert.Equal("abc123", b.Field("txtVerification"))
    End Sub

    <Theory>
    <InlineData("cmdRegister", "Register")>
    <InlineData("cmdForgetPassword", "SendPassword")>
    Public Sub RegisterAndForgotPasswordGoToThePortalPageWithReturnUrl(ByVal button As String, ByVal ctl As String)
        Dim b As New Browser
        b.Open(LoginTab)
        b.Submit(button)
        ' The return URL is "/Default.aspx?tabid=2", URL-encoded, so the portal page can send the
        ' user back to the sign-in view.
        Assert.Equal(Browser.Site & "?tabid=1&ctl=" & ctl & "&returnurl=%2fDefault.aspx%3ftabid%3d2", b.Url)
    End Sub

    <Fact>
    Public Sub EverySettingSavedByUpdateComesBack()
        Dim changes As Dictionary(Of String, String) = SocialSettings(True)
        ' Unticking Twitter and choosing page 1 differ from the defaults, so reading them back
        ' shows that stored values, not defaults, are rendered.
        changes("chkTwitterVisible") = Nothing
        changes("ddlPage") = "1"
        Dim b As Browser = SaveSettings(changes)
        b.Open(LoginTab & "&ctl=Settings")
        For Each c As KeyValuePair(Of String, String) In changes
            ' Each posted field, passwords and unticked boxes included, must read back with the
            ' value that was sent.
            Assert.Equal(c.Value, b.Field(c.Key))
        Next
    End Sub

    <Fact>
    Public Sub UploadedButtonImageIsShownAndUntickedButtonsAreHidden()
        Dim image As String = Path.Combine(Path.GetTempPath(), "fb" & suffix & ".png")
        ' Copies the module's own Facebook image under a unique name, so the rendered src proves
        ' the upload was used.
        File.Copy(Path.Combine(Browser.RunFolder, "site", "DesktopModules", "SYBEVAN_LogIn", "img", "facebook.png"), image, True)
        Dim host As Browser = SaveSettings(Values("chkFacebookVisible", "on", "chkTwitterVisible", Nothing, "chkLinkedinVisible", "on"))
        host.Open(LoginTab & "&ctl=Settings")
        host.Submit("btUploadImages", files:=New Dictionary(Of String, String) From {{"FileUpload_facebook", image}})
        Dim b As New Browser
        b.Open(LoginTab)
        ' The uploaded file is expected to be served from the module's img folder under its own
        ' file name.
        Assert.Contains("src=""/DesktopModules/SYBEVAN_LogIn/img/fb" & suffix & ".png""", b.Page)
        ' A hidden service renders no image element, while the "Or login with:" heading stays as
        ' long as any service is visible.
        Assert.DoesNotContain("imgTwitter", b.Page)
        Assert.Contains("imgLinkedIn", b.Page)
        Assert.Contains("Or login with:", b.Page)
        SaveSettings(Values("chkFacebookVisible", Nothing, "chkTwitterVisible", Nothing, "chkLinkedinVisible", Nothing))
        ' With all three services unticked the heading disappears; Open returns the page text.
        Assert.DoesNotContain("Or login with:", b.Open(LoginTab))
    End Sub

    <Fact>
    Public Sub FacebookSignInMakesTheAccountOnceAndMailsTheHost()
        SaveSettings(SocialSettings(True))
        Dim mailsBefore As Integer = Mails().Length
        Dim name As String = "Ada Lovelace" & suffix
        Dim b As Browser = StartSocial("imgFacebook")
        ' The redirect carries the configured Facebook key; the name parameter added to the
        ' authorize URL chooses which Facebook user comes back.
        Assert.StartsWith("https://graph.facebook.com/oauth/authorize?client_id=fbkey&redirect_uri=http", b.Url)
        b.Open(b.Url & "&name=" & Uri.EscapeDataString(name))
        Assert.EndsWith("tabid=3", b.Url)
        Assert.Contains("You are login as " & name, b.Page)
        ' "Ada Lovelace" plus the suffix is split at its space, so the suffix lands on the last
        ' name.
        Assert.Contains("FirstName: Ada | LastName: Lovelace" & suffix, b.Page)
        ' services.log lines are tab-separated: the kind of call, the user name, and the
        ' configured message text.
        Assert.Contains("facebook-feed" & vbTab & name & vbTab & "I joined", Recorded("services.log"))
        Assert.Matches("uid=\d+&uname=" & name & "&utype=Facebook", Recorded("site/App_Data/posts.log"))
        Dim mail As String = Mails().Last()
        ' Exactly one mail is sent for the new account, addressed to the host, with the configured
        ' body followed by a fixed sentence.
        Assert.Equal(mailsBefore + 1, Mails().Length)
        Assert.Contains("X-Envelope-To: <host@localhost>", mail)
        Assert.Contains("Subject: New member", mail)
        Assert.Contains("Somebody joined<br/>A new user registered on site.", mail)
        Assert.Contains("User Name - " & name, mail)

        Dim again As Browser = StartSocial("imgFacebook")
        again.Open(again.Url & "&name=" & Uri.EscapeDataString(name))
        Assert.Contains("You are login as " & name, again.Page)
        ' Signing in again with the same name reuses the account, so there is no second feed post
        ' and no second mail.
        Assert.Equal(1, Regex.Matches(Recorded("services.log"), "feed\t" & name & "\t").Count)
        Assert.Equal(mailsBefore + 1, Mails().Length)

        Dim gone As Browser = StartSocial("imgFacebook")
        ' The "Gone Person" sign-in is expected to show the configured txtLoginErrorMsg text
        ' instead of signing in.
        Assert.Contains("Account closed", gone.Open(gone.Url & "&name=Gone%20Person"))

        ' With the wall-post option unticked, a new account still signs in, but no feed line is
        ' written for it.
        SaveSettings(Values("chkFacebookPostWall", Nothing))
        Dim quiet As Browser = StartSocial("imgFacebook")
        Assert.Contains("You are login as quiet" & suffix, quiet.Open(quiet.Url & "&name=quiet" & suffix))
        Assert.DoesNotContain("feed" & vbTab & "quiet" & suffix, Recorded("services.log"))
    End Sub

    <Fact>
    Public Sub TwitterSignInTweetsWhenTickedAndSignsInTheSameAccountAgain()
        SaveSettings(SocialSettings(False))
        Dim mailsBefore As Integer = Mails().Length
        Dim name As String = "grace" & suffix
        Dim b As Browser = StartSocial("imgTwitter")
        ' Twitter and LinkedIn redirects carry an oauth_token, where Facebook's carries client_id.
        Assert.StartsWith("https://twitter.com/oauth/authorize?oauth_token=", b.Url)
        b.Open(b.Url & "&screen_name=" & name)
        Assert.Contains("You are login as " & name, b.Page)
        Assert.Contains("twitter-status" & vbTab & name & vbTab & "Joined!", Recorded("services.log"))
        Assert.Matches("uid=\d+&uname=" & name & "&utype=Twitter", Recorded("site/App_Data/posts.log"))
        ' SocialSettings(False) left the mail fields blank, so the mail count must not change.
        Assert.Equal(mailsBefore, Mails().Length)

        b = StartSocial("imgTwitter")
        Assert.Contains("You are login as " & name, b.Open(b.Url & "&screen_name=" & name))
        SaveSettings(Values("chkTwitterUpdateUsersTweet", Nothing))
        b = StartSocial("imgTwitter")
        Assert.Contains("You are login as quiet" & suffix, b.Open(b.Url & "&screen_name=quiet" & suffix))
        ' Across both names only one status line appears: the first sign-in's; neither the repeat
        ' sign-in nor the unticked option adds one.
        Assert.Equal(1, Regex.Matches(Recorded("services.log"), "twitter-status\t(" & name & "|quiet" & suffix & ")\t").Count)
    End Sub

    <Fact>
    Public Sub LinkedInSignInSendsTheConfiguredStatusAndSignsInTheSameAccountAgain()
        SaveSettings(SocialSettings(False))
        Dim b As Browser = StartSocial("imgLinkedIn")
        Assert.StartsWith("https://www.linkedin.com/uas/oauth/authorize?oauth_token=", b.Url)
        ' The LinkedIn account name is formed from first_name and last_name joined by a space.
        b.Open(b.Url & "&first_name=Alan&last_name=Turing" & suffix)
        Assert.Contains("You are login as Alan Turing" & suffix, b.Page)
        Assert.Contains("FirstName: Alan | LastName: Turing" & suffix, b.Page)
        Assert.Contains("linkedin-status" & vbTab & "Alan Turing" & suffix & vbTab & "Hello LinkedIn", Recorded("services.log"))
        ' LinkedIn sign-ins record an empty uid in posts.log, where Facebook and Twitter record
        ' digits.
        Assert.Contains("uid=&uname=Alan Turing" & suffix & "&utype=Linkedin", Recorded("site/App_Data/posts.log"))
        b = StartSocial("imgLinkedIn")
        Assert.Contains("You are login as Alan Turing" & suffix, b.Open(b.Url & "&first_name=Alan&last_name=Turing" & suffix))
    End Sub
End Class
