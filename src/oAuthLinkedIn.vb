' LinkedIn OAuth 1.0a (HMAC-SHA1, RFC 5849) client used by the sign-in view: request token, authorize link, access token, signed API calls.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web

Public Class oAuthLinkedIn
    Public Property ConsumerKey As String
    Public Property ConsumerSecret As String
    Public Property Token As String = ""
    Public Property TokenSecret As String = ""
    ''' <summary>
    ''' Set by the caller before AccessTokenGet, which signs it as oauth_verifier.
    ''' </summary>
    Public Property Verifier As String = ""

    Public Function AuthorizationLinkGet() As String
        ' Step one signs with no token secret yet, names the current request's URL as the
        ' callback, and keeps the returned temporary token and secret on this instance for
        ' AccessTokenGet.
        ReadTokens(Send("POST", "https://api.linkedin.com/uas/oauth/requestToken", New Dictionary(Of String, String) From {{"oauth_callback", HttpContext.Current.Request.Url.ToString()}}, "", Nothing))
        Return "https://www.linkedin.com/uas/oauth/authorize?oauth_token=" & Token
    End Function

    Public Sub AccessTokenGet(ByVal token As String)
        ' Signed with the TokenSecret from AuthorizationLinkGet, so that value must be on the
        ' instance again when the user returns; ReadTokens then replaces both with the access
        ' pair.
        ReadTokens(Send("POST", "https://api.linkedin.com/uas/oauth/accessToken", New Dictionary(Of String, String) From {{"oauth_token", token}, {"oauth_verifier", Verifier}}, TokenSecret, Nothing))
    End Sub

    Public Function APIWebRequest(ByVal method As String, ByVal url As String, ByVal postData As String) As String
        Return Send(method, url, New Dictionary(Of String, String) From {{"oauth_token", Token}}, TokenSecret, postData)
    End Function

    Private Sub ReadTokens(ByVal answer As String)
        ' The answer is form-encoded; a missing key leaves the property Nothing.
        Dim q = HttpUtility.ParseQueryString(answer)
        Token = q("oauth_token")
        TokenSecret = q("oauth_token_secret")
    End Sub

    Private Function Send(ByVal method As String, ByVal url As String, ByVal oauth As Dictionary(Of String, String), ByVal tokenSecret As String, ByVal body As String) As String
        ' The caller's dictionary is filled in place; the signature covers every entry added
        ' before it, and the body is never signed.
        oauth("oauth_consumer_key") = ConsumerKey
        oauth("oauth_nonce") = Guid.NewGuid().ToString("N")
        oauth("oauth_signature_method") = "HMAC-SHA1"
        ' Seconds since the Unix epoch in UTC; CLng rounds the fraction to the nearest whole
        ' second.
        oauth("oauth_timestamp") = CLng((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalSeconds).ToString()
        oauth("oauth_version") = "1.0"
        oauth("oauth_signature") = Sign(method, url, oauth, ConsumerSecret, tokenSecret)
        Dim req = System.Net.WebRequest.Create(url)
        req.Method = method
        req.Headers("Authorization") = "OAuth " & String.Join(", ", oauth.Select(Function(p) Enc(p.Key) & "=""" & Enc(p.Value) & """"))
        ' POST always writes a body, which is empty when body is Nothing; text/xml is set only
        ' when a body is given.
        If body IsNot Nothing OrElse method = "POST" Then
            Dim b = Encoding.UTF8.GetBytes(If(body, ""))
            If body IsNot Nothing Then req.ContentType = "text/xml"
            Using s = req.GetRequestStream() : s.Write(b, 0, b.Length) : End Using
        End If
        Using r As New StreamReader(req.GetResponse().GetResponseStream())
            Return r.ReadToEnd()
        End Using
    End Function

    ' RFC 5849 3.4: the URL's query joins the parameters, sorted by encoded name then value; key is secret&tokenSecret.
    Private Shared Function Sign(ByVal method As String, ByVal url As String, ByVal parameters As IEnumerable(Of KeyValuePair(Of String, String)), ByVal consumerSecret As String, ByVal tokenSecret As String) As String
        ' The URL's query parameters take part in the signature, while the base URL keeps only
        ' scheme, authority and path.
        Dim u As New Uri(url), q = HttpUtility.ParseQueryString(u.Query.TrimStart("?"c))
        Dim all = parameters.Select(Function(p) {Enc(p.Key), Enc(p.Value)}).ToList()
        For Each k In q.AllKeys
            For Each v In q.GetValues(k)
                all.Add({Enc(k), Enc(v)})
            Next
        Next
        ' Ordinal order compares the encoded strings by character code, so uppercase names sort
        ' before lowercase ones.
        Dim norm = String.Join("&", all.OrderBy(Function(a) a(0), StringComparer.Ordinal).ThenBy(Function(a) a(1), StringComparer.Ordinal).Select(Function(a) a(0) & "=" & a(1)))
        ' The joined parameters are encoded once more, so inside the base string each = becomes
        ' %3D and each & becomes %26.
        Dim base = method.ToUpperInvariant() & "&" & Enc(u.Scheme & "://" & u.Authority & u.AbsolutePath) & "&" & Enc(norm)
        Using h As New HMACSHA1(Encoding.ASCII.GetBytes(Enc(consumerSecret) & "&" & Enc(tokenSecret)))
            Return Convert.ToBase64String(h.ComputeHash(Encoding.ASCII.GetBytes(base)))
        End Using
    End Function

    ' RFC 5849 3.6: keep A-Z a-z 0-9 - . _ ~, every other UTF-8 byte as %XX.
    Private Shared Function Enc(ByVal s As String) As String
        Dim sb As New StringBuilder()
        For Each b In Encoding.UTF8.GetBytes(If(s, ""))
            ' AndAlso binds tighter than OrElse; the b < 128 test keeps the bytes of multi-byte
            ' characters escaped, so é (C3 A9) becomes %C3%A9 and a space becomes %20.
            If b < 128 AndAlso Char.IsLetterOrDigit(ChrW(b)) OrElse "-._~".Contains(ChrW(b)) Then sb.Append(ChrW(b)) Else sb.Append("%" & b.ToString("X2"))
        Next
        Return sb.ToString()
    End Function
End Class
