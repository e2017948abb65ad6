' Plain stand-in for the DotNetNuke portal (the host program, served by no registry): portal
' settings and tabs (pages), kept in memory for the life of the site.
Namespace DotNetNuke.Entities.Portals
    Public Class PortalSettings
        Public Property PortalId As Integer
        Public Property PortalName As String
        Public Property HomeTabId As Integer
        Public Property DefaultLanguage As String
        Public Property UserRegistration As Integer
        Public Property ActiveTab As Tabs.TabInfo
    End Class
End Namespace

Namespace DotNetNuke.Entities.Tabs

    Public Class TabInfo
        Public Property TabID As Integer
        Public Property PortalID As Integer
        Public Property TabName As String

        ' Absolute address of the tab's page on the site of the current request.
        Public ReadOnly Property FullUrl As String
            Get
                Dim req As HttpRequest = HttpContext.Current.Request
                Return req.Url.GetLeftPart(UriPartial.Authority) & VirtualPathUtility.ToAbsolute("~/Default.aspx") & "?tabid=" & TabID
            End Get
        End Property
    End Class

    Public Class TabController
        Private Shared ReadOnly tabs As New List(Of TabInfo)

        Public Function AddTab(ByVal objTab As TabInfo) As Integer
            SyncLock tabs
                tabs.Add(objTab)
            End SyncLock
            Return objTab.TabID
        End Function

        Public Function GetTab(ByVal TabId As Integer, ByVal PortalId As Integer, ByVal ignoreCache As Boolean) As TabInfo
            Return GetAllTabs(True).Find(Function(t) t.TabID = TabId AndAlso t.PortalID = PortalId)
        End Function

        Public Function GetTabByName(ByVal TabName As String, ByVal PortalId As Integer) As TabInfo
            Return GetAllTabs(True).Find(Function(t) t.TabName = TabName AndAlso t.PortalID = PortalId)
        End Function

        Public Function GetAllTabs(ByVal CheckLegacyFields As Boolean) As List(Of TabInfo)
            SyncLock tabs
                Return New List(Of TabInfo)(tabs)
            End SyncLock
        End Function
    End Class

End Namespace
