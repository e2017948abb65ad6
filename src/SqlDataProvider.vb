' Implements the data-access contract over SQL Server. Each method runs a stored procedure whose
' name is built from the configured owner, the object qualifier and the module prefix, and passes
' its arguments to SqlHelper by position. The constructor reads the connection and naming settings
' once from the default "data" provider, and every later call uses those stored values.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports DotNetNuke
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Framework.Providers
Imports Microsoft.ApplicationBlocks.Data

Public Class SqlDataProvider
    Inherits DataProvider

#Region " Private Members "

    Private Const ProviderType As String = "data"
    Private Const ModuleQualifier As String = "SYBEVAN_"

    ''' <summary>
    ''' A field initializer runs before the constructor body, so the constructor can already read
    ''' the default provider's attributes from this field.
    ''' </summary>
    Private _providerConfiguration As Framework.Providers.ProviderConfiguration = Framework.Providers.ProviderConfiguration.GetProviderConfiguration(ProviderType)
    Private _connectionString As String
    Private _providerPath As String
    Private _objectQualifier As String
    Private _databaseOwner As String

#End Region

#Region " Constructors "

    Public Sub New()

        ' Read the configuration specific information for this provider
        Dim objProvider As Provider = CType(_providerConfiguration.Providers(_providerConfiguration.DefaultProvider), Provider)

        ' Read the attributes for this provider

        'Get Connection string from web.config
        _connectionString = Config.GetConnectionString()

        ' The connection string from the application configuration takes precedence; the
        ' provider's own attribute is used only when that one is empty.
        If _connectionString = "" Then
            ' Use connection string specified in provider
            _connectionString = objProvider.Attributes("connectionString")
        End If

        _providerPath = objProvider.Attributes("providerPath")

        _objectQualifier = objProvider.Attributes("objectQualifier")
        ' A qualifier of "dnn" becomes "dnn_", one already ending in "_" is kept, and an empty one
        ' stays empty, so procedure names then carry no qualifier.
        If _objectQualifier <> "" And _objectQualifier.EndsWith("_") = False Then
            _objectQualifier += "_"
        End If

        _databaseOwner = objProvider.Attributes("databaseOwner")
        ' In the same way, "dbo" becomes "dbo.". Together with the qualifier, this forms the
        ' prefix that GetFullyQualifiedName puts in front of each procedure name.
        If _databaseOwner <> "" And _databaseOwner.EndsWith(".") = False Then
            _databaseOwner += "."
        End If

    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
    End Property

    Public ReadOnly Property ProviderPath() As String
        Get
            Return _providerPath
        End Get
    End Property

    Public ReadOnly Property ObjectQualifier() As String
        Get
            Return _objectQualifier
        End Get
    End Property

    Public ReadOnly Property DatabaseOwner() As String
        Get
            Return _databaseOwner
        End Get
    End Property

#End Region

#Region " Private Methods "

    Private Function GetFullyQualifiedName(ByVal name As String) As String

        ' The procedure name is built as owner, then object qualifier, then "SYBEVAN_", then
        ' name. For example, "dbo.", "dnn_" and "GetSYBEVAN_LogIns" give
        ' "dbo.dnn_SYBEVAN_GetSYBEVAN_LogIns".
        Return DatabaseOwner & ObjectQualifier & ModuleQualifier & name

    End Function

    Private Function GetNull(ByVal Field As Object) As Object

        ' Null.GetNull turns the platform's null placeholder values into DBNull.Value, so they are
        ' stored as database nulls.
        Return Null.GetNull(Field, DBNull.Value)

    End Function

#End Region

#Region " Public Methods "

    Public Overrides Function GetSYBEVAN_LogIns(ByVal ModuleId As Integer) As IDataReader

        ' SqlHelper assigns these values to the procedure's parameters by position, so the
        ' argument order must match the procedure's parameter order. The reader stays open for the
        ' caller to consume.
        Return SqlHelper.ExecuteReader(ConnectionString, GetFullyQualifiedName("GetSYBEVAN_LogIns"), ModuleId)

    End Function

    Public Overrides Function GetSYBEVAN_LogIn(ByVal ModuleId As Integer, ByVal ItemId As Integer) As IDataReader

        Return SqlHelper.ExecuteReader(ConnectionString, GetFullyQualifiedName("GetSYBEVAN_LogIn"), ModuleId, ItemId)

    End Function

    Public Overrides Sub AddSYBEVAN_LogIn(ByVal ModuleId As Integer, ByVal Content As String, ByVal UserId As Integer)

        SqlHelper.ExecuteNonQuery(ConnectionString, GetFullyQualifiedName("AddSYBEVAN_LogIn"), ModuleId, Content, UserId)

    End Sub

    Public Overrides Sub UpdateSYBEVAN_LogIn(ByVal ModuleId As Integer, ByVal ItemId As Integer, ByVal Content As String, ByVal UserId As Integer)

        ' The order here is module, item, content, user; the add call sends no item id.
        SqlHelper.ExecuteNonQuery(ConnectionString, GetFullyQualifiedName("UpdateSYBEVAN_LogIn"), ModuleId, ItemId, Content, UserId)

    End Sub

    Public Overrides Sub DeleteSYBEVAN_LogIn(ByVal ModuleId As Integer, ByVal ItemId As Integer)

        SqlHelper.ExecuteNonQuery(ConnectionString, GetFullyQualifiedName("DeleteSYBEVAN_LogIn"), ModuleId, ItemId)

    End Sub

#End Region

End Class
