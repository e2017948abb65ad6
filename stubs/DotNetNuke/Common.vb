' Plain stand-in for the DotNetNuke portal (the host program, served by no registry): the
' Common helpers that the module calls, and no more.
Imports System.Reflection

Namespace DotNetNuke.Common

    Public Module Globals

        Public Enum PortalRegistrationType
            NoRegistration = 0
            PrivateRegistration = 1
            PublicRegistration = 2
            VerifiedRegistration = 3
        End Enum

        ' Address of a tab's page, with a control key and extra "name=value" parameters.
        Public Function NavigateURL(ByVal TabID As Integer, ByVal ControlKey As String, ByVal ParamArray AdditionalParameters As String()) As String
            Dim url As String = "~/Default.aspx?tabid=" & TabID
            If ControlKey <> "" Then url &= "&ctl=" & ControlKey
            For Each p As String In AdditionalParameters
                url &= "&" & p
            Next
            Return url
        End Function

        ' The node named ContentType of an XML text (the portal hands import content in this form).
        Public Function GetContent(ByVal Content As String, ByVal ContentType As String) As XmlNode
            Dim doc As New XmlDocument
            doc.LoadXml(Content)
            Return doc.SelectSingleNode(ContentType)
        End Function

        Public Sub SetFormFocus(ByVal control As Control)
            control.Page.SetFocus(control)
        End Sub

    End Module

End Namespace

Namespace DotNetNuke.Common.Utilities

    ' Fills objects from a data reader: each column goes to the property of the same name,
    ' case ignored. The reader is closed.
    Public Class CBO

        Public Shared Function FillCollection(Of T As New)(ByVal dr As IDataReader) As List(Of T)
            Dim list As New List(Of T)
            Try
                While dr.Read()
                    list.Add(CType(FillRow(dr, GetType(T)), T))
                End While
            Finally
                dr.Close()
            End Try
            Return list
        End Function

        Public Shared Function FillObject(ByVal dr As IDataReader, ByVal objType As Type) As Object
            Try
                If dr.Read() Then Return FillRow(dr, objType)
                Return Nothing
            Finally
                dr.Close()
            End Try
        End Function

        Private Shared Function FillRow(ByVal dr As IDataReader, ByVal objType As Type) As Object
            Dim obj As Object = Activator.CreateInstance(objType)
            For i As Integer = 0 To dr.FieldCount - 1
                Dim prop As PropertyInfo = objType.GetProperty(dr.GetName(i), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If prop IsNot Nothing AndAlso prop.CanWrite AndAlso Not dr.IsDBNull(i) Then
                    prop.SetValue(obj, Convert.ChangeType(dr.GetValue(i), prop.PropertyType), Nothing)
                End If
            Next
            Return obj
        End Function

    End Class

    Public Class XmlUtils
        Public Shared Function XMLEncode(ByVal HTML As String) As String
            Return System.Security.SecurityElement.Escape(HTML)
        End Function
    End Class

    Public Class Null
        ' The database's null in place of a missing value.
        Public Shared Function GetNull(ByVal Field As Object, ByVal DBNull As Object) As Object
            If Field Is Nothing OrElse TypeOf Field Is System.DBNull Then Return DBNull
            Return Field
        End Function
    End Class

    Public Class Config
        Public Shared Function GetConnectionString() As String
            Dim cs As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("SiteSqlServer")
            Return If(cs Is Nothing, "", cs.ConnectionString)
        End Function
    End Class

End Namespace
