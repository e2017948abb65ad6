' Holds one login item as a plain property bag. CBO fills it from reader columns whose names match
' the properties, and the controller reads it for add, update, search and export. Import builds
' new instances by hand.
Imports System
Imports DotNetNuke
Imports DotNetNuke.Common.Utilities

Public Class SYBEVAN_LogInInfo

#Region " Private Members "

    Private _ModuleId As Integer
    Private _ItemId As Integer
    ''' <summary>
    ''' Starts as Nothing, so Content must be set before the controller trims it in an add or
    ''' update.
    ''' </summary>
    Private _Content As String
    Private _CreatedByUser As Integer
    ''' <summary>
    ''' Add and update never send this value, so it is filled only when an item is read back.
    ''' </summary>
    Private _CreatedDate As Date

#End Region

#Region " Public Properties "

    Public Property ModuleId() As Integer
        Get
            Return _ModuleId
        End Get
        Set(ByVal Value As Integer)
            _ModuleId = Value
        End Set
    End Property

    Public Property ItemId() As Integer
        Get
            Return _ItemId
        End Get
        Set(ByVal Value As Integer)
            _ItemId = Value
        End Set
    End Property

    Public Property Content() As String
        Get
            Return _Content
        End Get
        Set(ByVal Value As String)
            _Content = Value
        End Set
    End Property

    Public Property CreatedByUser() As Integer
        Get
            Return _CreatedByUser
        End Get
        Set(ByVal Value As Integer)
            _CreatedByUser = Value
        End Set
    End Property

    Public Property CreatedDate() As Date
        Get
            Return _CreatedDate
        End Get
        Set(ByVal Value As Date)
            _CreatedDate = Value
        End Set
    End Property

#End Region

End Class
