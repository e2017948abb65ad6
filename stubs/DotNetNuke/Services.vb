' Plain stand-in for the DotNetNuke portal (the host program, served by no registry): search
' items and the module error display.
Namespace DotNetNuke.Services.Search

    Public Class SearchItemInfo
        Public Sub New(ByVal Title As String, ByVal Description As String, ByVal Author As Integer, ByVal PubDate As Date, ByVal ModuleID As Integer, ByVal SearchKey As String, ByVal Content As String, ByVal GUID As String)
            Me.Title = Title
            Me.Description = Description
            Me.Author = Author
            Me.PubDate = PubDate
            Me.ModuleId = ModuleID
            Me.SearchKey = SearchKey
            Me.Content = Content
            Me.GUID = GUID
        End Sub

        Public Property Title As String
        Public Property Description As String
        Public Property Author As Integer
        Public Property PubDate As Date
        Public Property ModuleId As Integer
        Public Property SearchKey As String
        Public Property Content As String
        Public Property GUID As String
    End Class

    Public Class SearchItemInfoCollection
        Inherits List(Of SearchItemInfo)
    End Class

End Namespace

Namespace DotNetNuke.Services.Exceptions
    Public Class Exceptions
        ' Shows the error in place of the module's content, as the portal does.
        Public Shared Sub ProcessModuleLoadException(ByVal ctrl As Control, ByVal exc As Exception)
            ctrl.Controls.Add(New LiteralControl("<div class=""error"">" & HttpUtility.HtmlEncode(exc.Message) & "</div>"))
        End Sub
    End Class
End Namespace

Namespace DotNetNuke.UI.UserControls
    ' A caption.
    Public Class LabelControl
        Inherits Label
    End Class

    ' A text box in place of the portal's rich text editor.
    Public Class TextEditor
        Inherits TextBox
    End Class
End Namespace

Namespace DotNetNuke.UI.WebControls
    ' Shows a short random text (as plain text, in place of a drawn image) and a box to type it in.
    Public Class CaptchaControl
        Inherits WebControl
        Implements IPostBackDataHandler

        Private answer As String

        Public ReadOnly Property IsValid As Boolean
            Get
                Return answer <> "" AndAlso String.Equals(answer, CStr(ViewState("Text")), StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            answer = postCollection(postDataKey)
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            ViewState("Text") = Guid.NewGuid().ToString("N").Substring(0, 6)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<span class=""captcha"">" & CStr(ViewState("Text")) & "</span> <input type=""text"" name=""" & UniqueID & """ />")
        End Sub
    End Class
End Namespace
