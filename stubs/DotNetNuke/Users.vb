' Plain stand-in for the DotNetNuke portal (the host program, served by no registry): the
' portal's users, kept in memory, with their passwords behind an ASP.NET MembershipProvider and
' the sign-in cookie from forms authentication.
Imports DotNetNuke.Security.Membership

Namespace DotNetNuke.Security.Membership

    Public Enum UserCreateStatus
        Success
        DuplicateUserName
        InvalidPassword
    End Enum

    Public Enum UserLoginStatus
        LOGIN_FAILURE
        LOGIN_SUCCESS
        LOGIN_USERNOTAPPROVED
        LOGIN_USERLOCKEDOUT
    End Enum

    ' Keeps each user's password, retrievable, for the life of the site.
    Public Class PortalMembershipProvider
        Inherits MembershipProvider

        Private ReadOnly passwords As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private minLength As Integer = 7
        Private minNonAlphanumeric As Integer = 0

        Public Overrides Sub Initialize(ByVal name As String, ByVal config As NameValueCollection)
            If config("minRequiredPasswordLength") <> "" Then minLength = CInt(config("minRequiredPasswordLength"))
            If config("minRequiredNonalphanumericCharacters") <> "" Then minNonAlphanumeric = CInt(config("minRequiredNonalphanumericCharacters"))
            MyBase.Initialize(name, New NameValueCollection)
        End Sub

        Public Overrides Function CreateUser(ByVal username As String, ByVal password As String, ByVal email As String, ByVal passwordQuestion As String, ByVal passwordAnswer As String, ByVal isApproved As Boolean, ByVal providerUserKey As Object, ByRef status As MembershipCreateStatus) As MembershipUser
            SyncLock passwords
                If passwords.ContainsKey(username) Then
                    status = MembershipCreateStatus.DuplicateUserName
                ElseIf password Is Nothing OrElse password.Length < minLength Then
                    status = MembershipCreateStatus.InvalidPassword
                Else
                    passwords(username) = password
                    status = MembershipCreateStatus.Success
                    Return GetUser(username, False)
                End If
            End SyncLock
            Return Nothing
        End Function

        Public Overrides Function GetUser(ByVal username As String, ByVal userIsOnline As Boolean) As MembershipUser
            SyncLock passwords
                If Not passwords.ContainsKey(username) Then Return Nothing
            End SyncLock
            ' Every user comes back approved and not locked out in this stub, whatever isApproved
            ' CreateUser was given; approval lives only on UserInfo.Membership.
            Return New MembershipUser(Name, username, username, "", "", "", True, False, Date.Now, Date.Now, Date.Now, Date.Now, Date.MinValue)
        End Function

        Public Overrides Function GetPassword(ByVal username As String, ByVal answer As String) As String
            SyncLock passwords
                Return passwords(username)
            End SyncLock
        End Function

        ''' <summary>
        ''' Approval is not checked here, whereas SqlMembershipProvider returns False for an
        ''' unapproved user; in this stub, UserController.ValidateUser reports LOGIN_USERNOTAPPROVED
        ''' instead.
        ''' </summary>
        Public Overrides Function ValidateUser(ByVal username As String, ByVal password As String) As Boolean
            SyncLock passwords
                Return passwords.ContainsKey(username) AndAlso passwords(username) = password
            End SyncLock
        End Function

        Public Overrides ReadOnly Property EnablePasswordRetrieval As Boolean = True
        Public Overrides ReadOnly Property PasswordFormat As MembershipPasswordFormat = MembershipPasswordFormat.Clear
        Public Overrides ReadOnly Property MinRequiredPasswordLength As Integer
            Get
                Return minLength
            End Get
        End Property
        Public Overrides ReadOnly Property MinRequiredNonAlphanumericCharacters As Integer
            Get
                Return minNonAlphanumeric
            End Get
        End Property

        ' Not used by the portal's callers here.
        Public Overrides Property ApplicationName As String = "/"
        Public Overrides ReadOnly Property EnablePasswordReset As Boolean = False
        Public Overrides ReadOnly Property RequiresQuestionAndAnswer As Boolean = False
        Public Overrides ReadOnly Property RequiresUniqueEmail As Boolean = False
        Public Overrides ReadOnly Property MaxInvalidPasswordAttempts As Integer = Integer.MaxValue
        Public Overrides ReadOnly Property PasswordAttemptWindow As Integer = 0
        Public Overrides ReadOnly Property PasswordStrengthRegularExpression As String = ""
        Public Overrides Function ChangePassword(ByVal username As String, ByVal oldPassword As String, ByVal newPassword As String) As Boolean
            Throw New NotSupportedException()
        End Function
        Public Overrides Function ChangePasswordQuestionAndAnswer(ByVal username As String, ByVal password As String, ByVal newPasswordQuestion As String, ByVal newPasswordAnswer As String) As Boolean
            Throw New NotSupportedException()
        End Function
        Public Overrides Function ResetPassword(ByVal username As String, ByVal answer As String) As String
            Throw New NotSupportedException()
        End Function
        Public Overrides Sub UpdateUser(ByVal user As MembershipUser)
            Throw New NotSupportedException()
        End Sub
        Public Overrides Function UnlockUser(ByVal userName As String) As Boolean
            Throw New NotSupportedException()
        End Function
        Public Overrides Function GetUser(ByVal providerUserKey As Object, ByVal userIsOnline As Boolean) As MembershipUser
            Return GetUser(CStr(providerUserKey), userIsOnline)
        End Function
        Public Overrides Function GetUserNameByEmail(ByVal email As String) As String
            Throw New NotSupportedException()
        End Function
        Public Overrides Function DeleteUser(ByVal username As String, ByVal deleteAllRelatedData As Boolean) As Boolean
            Throw New NotSupportedException()
        End Function
        Public Overrides Function GetAllUsers(ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
            Throw New NotSupportedException()
        End Function
        Public Overrides Function GetNumberOfUsersOnline() As Integer
            Throw New NotSupportedException()
        End Function
        Public Overrides Function FindUsersByName(ByVal usernameToMatch As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
            Throw New NotSupportedException()
        End Function
        Public Overrides Function FindUsersByEmail(ByVal emailToMatch As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByRef totalRecords As Integer) As MembershipUserCollection
            Throw New NotSupportedException()
        End Function
    End Class

End Namespace

Namespace DotNetNuke.Entities.Users

    Public Class UserMembership
        Public Property Approved As Boolean = True
        Public Property CreatedDate As Date
        Public Property Email As String
        Public Property IsOnLine As Boolean
        Public Property Username As String
        Public Property Password As String
    End Class

    Public Class UserProfile
        Public ReadOnly Property ProfileProperties As New Dictionary(Of String, String)

        Public Sub SetProfileProperty(ByVal propName As String, ByVal propValue As String)
            ProfileProperties(propName) = propValue
        End Sub

        Public Property FirstName As String
            Get
                Return If(ProfileProperties.ContainsKey("FirstName"), ProfileProperties("FirstName"), "")
            End Get
            Set(ByVal value As String)
                SetProfileProperty("FirstName", value)
            End Set
        End Property

        Public Property LastName As String
            Get
                Return If(ProfileProperties.ContainsKey("LastName"), ProfileProperties("LastName"), "")
            End Get
            Set(ByVal value As String)
                SetProfileProperty("LastName", value)
            End Set
        End Property

        Public Property PreferredLocale As String
            Get
                Return If(ProfileProperties.ContainsKey("PreferredLocale"), ProfileProperties("PreferredLocale"), "")
            End Get
            Set(ByVal value As String)
                SetProfileProperty("PreferredLocale", value)
            End Set
        End Property
    End Class

    Public Class UserInfo
        Public Property UserID As Integer = -1
        Public Property PortalID As Integer
        Public Property Username As String
        Public Property DisplayName As String
        Public Property Email As String
        Public Property IsSuperUser As Boolean
        Public Property IsDeleted As Boolean
        Public Property Profile As New UserProfile
        Public Property Membership As New UserMembership
    End Class

    Public Class UserController
        Private Shared ReadOnly users As New List(Of UserInfo)

        ' Superusers belong to every portal.
        Public Shared Function GetUserByName(ByVal portalId As Integer, ByVal username As String) As UserInfo
            SyncLock users
                Return users.Find(Function(u) String.Equals(u.Username, username, StringComparison.OrdinalIgnoreCase) AndAlso (u.PortalID = portalId OrElse u.IsSuperUser))
            End SyncLock
        End Function

        Public Shared Function GetUser(ByVal portalId As Integer, ByVal userId As Integer, ByVal isHydrated As Boolean) As UserInfo
            SyncLock users
                Return users.Find(Function(u) u.UserID = userId AndAlso (u.PortalID = portalId OrElse u.IsSuperUser))
            End SyncLock
        End Function

        Public Shared Function CreateUser(ByRef objUser As UserInfo) As UserCreateStatus
            Dim status As MembershipCreateStatus
            SyncLock users
                System.Web.Security.Membership.Provider.CreateUser(objUser.Username, objUser.Membership.Password, objUser.Email, Nothing, Nothing, objUser.Membership.Approved, Nothing, status)
                If status <> MembershipCreateStatus.Success Then Return If(status = MembershipCreateStatus.DuplicateUserName, UserCreateStatus.DuplicateUserName, UserCreateStatus.InvalidPassword)
                ' IDs in this stub count up from 1 in creation order and restart with the site;
                ' DNN takes the UserID from its database.
                objUser.UserID = users.Count + 1
                users.Add(objUser)
            End SyncLock
            Return UserCreateStatus.Success
        End Function

        Public Shared Sub UpdateUser(ByVal portalId As Integer, ByVal objUser As UserInfo)
            SyncLock users
                users(users.FindIndex(Function(u) u.UserID = objUser.UserID)) = objUser
            End SyncLock
        End Sub

        Public Shared Function ValidateUser(ByVal portalId As Integer, ByVal Username As String, ByVal Password As String, ByVal authType As String, ByVal VerificationCode As String, ByVal PortalName As String, ByVal IP As String, ByRef loginStatus As UserLoginStatus) As UserInfo
            ' Only failure, success or not approved come out of this stub; LOGIN_USERLOCKEDOUT is
            ' never set, though DNN reports it for a locked-out account.
            loginStatus = UserLoginStatus.LOGIN_FAILURE
            Dim user As UserInfo = GetUserByName(portalId, Username)
            If user Is Nothing OrElse user.IsDeleted OrElse Not System.Web.Security.Membership.ValidateUser(Username, Password) Then Return Nothing
            loginStatus = If(user.Membership.Approved, UserLoginStatus.LOGIN_SUCCESS, UserLoginStatus.LOGIN_USERNOTAPPROVED)
            Return user
        End Function

        ' Signs the user in: the forms authentication cookie goes with the response.
        Public Shared Sub UserLogin(ByVal portalId As Integer, ByVal user As UserInfo, ByVal PortalName As String, ByVal IP As String, ByVal CreatePersistentCookie As Boolean)
            ' This stub only sets the cookie and ignores portalId, PortalName and IP; DNN's
            ' UserLogin also records the sign-in in its event log.
            FormsAuthentication.SetAuthCookie(user.Username, CreatePersistentCookie)
        End Sub

        Public Shared Function UserLogin(ByVal portalId As Integer, ByVal Username As String, ByVal Password As String, ByVal VerificationCode As String, ByVal PortalName As String, ByVal IP As String, ByRef loginStatus As UserLoginStatus, ByVal CreatePersistentCookie As Boolean) As UserInfo
            Dim user As UserInfo = ValidateUser(portalId, Username, Password, "DNN", VerificationCode, PortalName, IP, loginStatus)
            If loginStatus = UserLoginStatus.LOGIN_SUCCESS Then UserLogin(portalId, user, PortalName, IP, CreatePersistentCookie)
            Return user
        End Function
    End Class

End Namespace
