Imports System
Imports System.Web
Imports System.Web.Mail
Imports System.Xml

Imports DotNetNuke
Imports DotNetNuke.Common
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Entities
Imports DotNetNuke.Services
Imports DotNetNuke.Services.Search

Public Class SYBEVAN_LogInController
    Implements Entities.Modules.ISearchable
    Implements Entities.Modules.IPortable


#Region "Public Methods"

    Public Function GetSYBEVAN_LogIns(ByVal ModuleId As Integer) As List(Of SYBEVAN_LogInInfo)

        ' With no rows, the result is an empty list, so callers that loop over it or check Count
        ' handle that case without any extra test.
        Return CBO.FillCollection(Of SYBEVAN_LogInInfo)(DataProvider.Instance().GetSYBEVAN_LogIns(ModuleId))

    End Function

    Public Function GetSYBEVAN_LogIn(ByVal ModuleId As Integer, ByVal ItemId As Integer) As SYBEVAN_LogInInfo

        ' FillObject maps a single row; when no item matches the module and item ids, the result
        ' is Nothing.
        Return CType(CBO.FillObject(DataProvider.Instance().GetSYBEVAN_LogIn(ModuleId, ItemId), GetType(SYBEVAN_LogInInfo)), SYBEVAN_LogInInfo)

    End Function

    Public Sub AddSYBEVAN_LogIn(ByVal objSYBEVAN_LogIn As SYBEVAN_LogInInfo)

        ' Content that is empty or only whitespace is skipped silently, and the caller gets no
        ' sign that nothing was stored. A Nothing Content throws here, because Trim is called on
        ' it.
        If objSYBEVAN_LogIn.Content.Trim <> "" Then
            DataProvider.Instance().AddSYBEVAN_LogIn(objSYBEVAN_LogIn.ModuleId, objSYBEVAN_LogIn.Content, objSYBEVAN_LogIn.CreatedByUser)
        End If

    End Sub

    Public Sub UpdateSYBEVAN_LogIn(ByVal objSYBEVAN_LogIn As SYBEVAN_LogInInfo)

        If objSYBEVAN_LogIn.Content.Trim <> "" Then
            ' The object's CreatedByUser is sent as the user id for the update.
            DataProvider.Instance().UpdateSYBEVAN_LogIn(objSYBEVAN_LogIn.ModuleId, objSYBEVAN_LogIn.ItemId, objSYBEVAN_LogIn.Content, objSYBEVAN_LogIn.CreatedByUser)
        End If

    End Sub

    Public Sub DeleteSYBEVAN_LogIn(ByVal ModuleId As Integer, ByVal ItemId As Integer)

        DataProvider.Instance().DeleteSYBEVAN_LogIn(ModuleId, ItemId)

    End Sub

#End Region

#Region "ISearchable Implementation"

    Public Function GetSearchItems(ByVal ModInfo As Entities.Modules.ModuleInfo) As Search.SearchItemInfoCollection Implements Entities.Modules.ISearchable.GetSearchItems

        Dim SearchItemCollection As New SearchItemInfoCollection
        Dim SYBEVAN_LogIns As List(Of SYBEVAN_LogInInfo) = GetSYBEVAN_LogIns(ModInfo.ModuleID)

        Dim objSYBEVAN_LogIn As SYBEVAN_LogInInfo
        For Each objSYBEVAN_LogIn In SYBEVAN_LogIns

            ' Content is passed as both the description and the body text, and the item id is the
            ' search key. For item 5, the last argument is "ItemId=5".
            Dim SearchItem As SearchItemInfo = New SearchItemInfo(ModInfo.ModuleTitle, objSYBEVAN_LogIn.Content, objSYBEVAN_LogIn.CreatedByUser, objSYBEVAN_LogIn.CreatedDate, ModInfo.ModuleID, objSYBEVAN_LogIn.ItemId.ToString, objSYBEVAN_LogIn.Content, "ItemId=" & objSYBEVAN_LogIn.ItemId.ToString)
            SearchItemCollection.Add(SearchItem)

        Next

        Return SearchItemCollection

    End Function

#End Region

#Region "IPortable Implementation"

    Public Function ExportModule(ByVal ModuleID As Integer) As String Implements Entities.Modules.IPortable.ExportModule

        Dim strXML As String = ""

        Dim colSYBEVAN_LogIns As List(Of SYBEVAN_LogInInfo) = GetSYBEVAN_LogIns(ModuleID)
        ' When there are no items, the export is an empty string, not an empty root element.
        If colSYBEVAN_LogIns.Count <> 0 Then
            strXML += "<SYBEVAN_LogIns>"

            Dim objSYBEVAN_LogIn As SYBEVAN_LogInInfo
            For Each objSYBEVAN_LogIn In colSYBEVAN_LogIns
                strXML += "<SYBEVAN_LogIn>"
                ' Only the content is exported; ids, user and date are dropped. XMLEncode escapes
                ' markup characters so the text stays valid inside the element.
                strXML += "<content>" & XmlUtils.XMLEncode(objSYBEVAN_LogIn.Content) & "</content>"
                strXML += "</SYBEVAN_LogIn>"
            Next
            strXML += "</SYBEVAN_LogIns>"
        End If

        Return strXML

    End Function

    Public Sub ImportModule(ByVal ModuleID As Integer, ByVal Content As String, ByVal Version As String, ByVal UserId As Integer) Implements Entities.Modules.IPortable.ImportModule

        Dim objSYBEVAN_LogIn As SYBEVAN_LogInInfo
        Dim xmlSYBEVAN_LogIn As XmlNode
        ' Each SYBEVAN_LogIn child becomes a new item for the target module, owned by the
        ' importing user.
        Dim xmlSYBEVAN_LogIns As XmlNode = GetContent(Content, "SYBEVAN_LogIns")
        For Each xmlSYBEVAN_LogIn In xmlSYBEVAN_LogIns.SelectNodes("SYBEVAN_LogIn")
            objSYBEVAN_LogIn = New SYBEVAN_LogInInfo
            objSYBEVAN_LogIn.ModuleId = ModuleID
            ' If an element has no content child, SelectSingleNode returns Nothing and reading
            ' InnerText throws.
            objSYBEVAN_LogIn.Content = xmlSYBEVAN_LogIn.SelectSingleNode("content").InnerText
            objSYBEVAN_LogIn.CreatedByUser = UserId
            ' Going through AddSYBEVAN_LogIn means blank imported content is skipped, just as in a
            ' normal add.
            AddSYBEVAN_LogIn(objSYBEVAN_LogIn)
        Next

    End Sub

#End Region

End Class
