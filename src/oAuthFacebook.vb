' Facebook OAuth 2.0 client used by the sign-in view: authorize link, code-for-token exchange and Graph calls.
Imports System.IO
Imports System.Text
Imports System.Web
Imports Newtonsoft.Json.Linq

Public Class oAuthFacebook
    Public Enum Method
        [GET]
        [POST]
    End Enum

    Public Property CallbackURL As String
    Public Property ConsumerKey As String
    Public Property ConsumerSecret As String
    Public Property Token As String = ""

    Public Function AuthorizationLinkGet() As String
        ' Only the callback is URL-encoded; the service sends the browser back to it with the code
        ' that AccessTokenGet exchanges.
        Return "https://graph.facebook.com/oauth/authorize?client_id=" & ConsumerKey & "&redirect_uri=" & HttpUtility.UrlEncode(CallbackURL)
    End Function

    Public Sub AccessTokenGet(ByVal code As String)
        Dim answer = WebRequest(Method.GET, "https://graph.facebook.com/oauth/access_token?client_id=" & ConsumerKey & "&redirect_uri=" & HttpUtility.UrlEncode(CallbackURL) & "&client_secret=" & ConsumerSecret & "&code=" & code, String.Empty)
        ' The answer must be JSON, or Parse throws; without access_token, Token becomes an empty
        ' string.
        Token = If(CStr(JObject.Parse(answer)("access_token")), "")
    End Sub

    Public Function WebRequest(ByVal method As Method, ByVal url As String, ByVal postData As String) As String
        ' System.Net.WebRequest.Create honours prefixes registered with RegisterPrefix, so these
        ' calls follow any such redirection.
        Dim req = System.Net.WebRequest.Create(url)
        req.Method = method.ToString()
        If method = oAuthFacebook.Method.POST Then
            Dim b = Encoding.UTF8.GetBytes(postData)
            req.ContentType = "application/x-www-form-urlencoded"
            ' Only POST writes a body, sent as UTF-8 form data; GET ignores postData.
            Using s = req.GetRequestStream() : s.Write(b, 0, b.Length) : End Using
        End If
        Using r As New StreamReader(req.GetResponse().GetResponseStream())
            Return r.ReadToEnd()
        End Using
    End Function
End Class
