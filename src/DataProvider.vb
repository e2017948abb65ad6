' Defines the abstract data-access contract for login items and keeps one shared provider object,
' created by reflection from the "data" provider settings when the class is first used. Callers
' get that object through Instance and call its abstract methods, which a concrete subclass such
' as SqlDataProvider implements.
Imports System
Imports System.Data

Imports DotNetNuke
Imports DotNetNuke.Framework.Providers

Public MustInherit Class DataProvider

#Region "Shared/Static Methods"

    ' singleton reference to the instantiated object 
    Private Shared objProvider As DataProvider = Nothing

    ' constructor
    Shared Sub New()
        CreateProvider()
    End Sub

    ' dynamically create provider
    Private Shared Sub CreateProvider()
        ' The shared constructor runs once, before first use, so every Instance call returns this
        ' same object. CType throws if the created object does not derive from DataProvider.
        objProvider = CType(Framework.Reflection.CreateObject("data", "SYBEVAN.Modules.LogIn", ""), DataProvider)
    End Sub

    ' return the provider
    Public Shared Shadows Function Instance() As DataProvider
        Return objProvider
    End Function

#End Region

#Region "Abstract methods"

    ' SYBEVAN_LogIn
    Public MustOverride Function GetSYBEVAN_LogIns(ByVal ModuleId As Integer) As IDataReader
    Public MustOverride Function GetSYBEVAN_LogIn(ByVal ModuleId As Integer, ByVal ItemId As Integer) As IDataReader
    Public MustOverride Sub AddSYBEVAN_LogIn(ByVal ModuleId As Integer, ByVal Content As String, ByVal UserId As Integer)
    Public MustOverride Sub UpdateSYBEVAN_LogIn(ByVal ModuleId As Integer, ByVal ItemId As Integer, ByVal Content As String, ByVal UserId As Integer)
    Public MustOverride Sub DeleteSYBEVAN_LogIn(ByVal ModuleId As Integer, ByVal ItemId As Integer)

#End Region

End Class
