' Plain stand-in for the DotNetNuke portal (the host program, served by no registry): module
' base classes and the module settings, kept in memory for the life of the site.
Imports DotNetNuke.Entities.Portals
Imports DotNetNuke.Entities.Users
Imports DotNetNuke.Services.Search

Namespace DotNetNuke.Entities.Modules

    Public Class ModuleInfo
        Public Property ModuleID As Integer
        Public Property TabID As Integer
        Public Property PortalID As Integer
        Public Property ModuleTitle As String
    End Class

    ' A module's control, placed on a page by the portal with its ModuleConfiguration.
    Public Class PortalModuleBase
        Inherits UserControl

        Public Property ModuleConfiguration As ModuleInfo

        Public ReadOnly Property ModuleId As Integer
            Get
                Return If(ModuleConfiguration Is Nothing, -1, ModuleConfiguration.ModuleID)
            End Get
        End Property

        Public ReadOnly Property TabId As Integer
            Get
                Return If(ModuleConfiguration Is Nothing, -1, ModuleConfiguration.TabID)
            End Get
        End Property

        Public ReadOnly Property PortalId As Integer
            Get
                Return If(ModuleConfiguration Is Nothing, -1, ModuleConfiguration.PortalID)
            End Get
        End Property

        ' The signed-in user of this request; UserID -1 when nobody is signed in.
        Public ReadOnly Property UserInfo As UserInfo
            Get
                Dim user As UserInfo = Nothing
                If Request.IsAuthenticated Then user = UserController.GetUserByName(PortalId, Context.User.Identity.Name)
                Return If(user, New UserInfo)
            End Get
        End Property

        Public ReadOnly Property UserId As Integer
            Get
                Return UserInfo.UserID
            End Get
        End Property

        ' The portal hands the current portal's settings in the request's items.
        Public ReadOnly Property PortalSettings As PortalSettings
            Get
                Return CType(Context.Items("PortalSettings"), PortalSettings)
            End Get
        End Property

        Public ReadOnly Property ControlPath As String
            Get
                Return TemplateSourceDirectory & "/"
            End Get
        End Property
    End Class

    Public Class ModuleSettingsBase
        Inherits PortalModuleBase

        Public Overridable Sub LoadSettings()
        End Sub

        Public Overridable Sub UpdateSettings()
        End Sub
    End Class

    Public Class ModuleController
        ''' <summary>
        ''' Held only in memory in this stub and lost when the site restarts; DNN keeps module
        ''' settings in its database.
        ''' </summary>
        Private Shared ReadOnly settings As New Dictionary(Of Integer, Hashtable)

        ' A copy of the module's settings, name to value.
        Public Function GetModuleSettings(ByVal ModuleId As Integer) As Hashtable
            SyncLock settings
                Return If(settings.ContainsKey(ModuleId), CType(settings(ModuleId).Clone(), Hashtable), New Hashtable)
            End SyncLock
        End Function

        Public Sub UpdateModuleSetting(ByVal ModuleId As Integer, ByVal SettingName As String, ByVal SettingValue As String)
            SyncLock settings
                If Not settings.ContainsKey(ModuleId) Then settings(ModuleId) = New Hashtable
                settings(ModuleId)(SettingName) = SettingValue
            End SyncLock
        End Sub
    End Class

    Public Interface IActionable
        ReadOnly Property ModuleActions As Actions.ModuleActionCollection
    End Interface

    Public Interface ISearchable
        Function GetSearchItems(ByVal ModInfo As ModuleInfo) As SearchItemInfoCollection
    End Interface

    Public Interface IPortable
        Function ExportModule(ByVal ModuleID As Integer) As String
        Sub ImportModule(ByVal ModuleID As Integer, ByVal Content As String, ByVal Version As String, ByVal UserID As Integer)
    End Interface

End Namespace

Namespace DotNetNuke.Entities.Modules.Actions
    Public Class ModuleActionCollection
        Inherits CollectionBase
    End Class
End Namespace

Namespace DotNetNuke.Services.Authentication

    Public Class AuthenticationLoginBase
        Inherits Entities.Modules.PortalModuleBase

        ''' <summary>
        ''' Fixed True in this stub; DNN declares Enabled MustOverride, so each login control
        ''' supplies it.
        ''' </summary>
        Public Overridable ReadOnly Property Enabled As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ' The portal's sign-in configuration, from the appSettings UseCaptcha and
    ' AuthenticationEnabled of web.config.
    Public Class AuthenticationConfig
        Public Property UseCaptcha As Boolean
        Public Property Enabled As Boolean

        ''' <summary>
        ''' PortalId is ignored in this stub; DNN reads these values from each portal's own
        ''' settings.
        ''' </summary>
        Public Shared Function GetConfig(ByVal PortalId As Integer) As AuthenticationConfig
            Dim app As NameValueCollection = ConfigurationManager.AppSettings
            Return New AuthenticationConfig With {.UseCaptcha = app("UseCaptcha") = "true", .Enabled = app("AuthenticationEnabled") <> "false"}
        End Function
    End Class

End Namespace
