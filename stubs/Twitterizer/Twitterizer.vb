' A small replacement for the Twitterizer library, which no registry serves: the OAuth 1.0a (HMAC-SHA1, RFC 5849) calls the sign-in module makes.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web

Namespace Twitterizer
    ''' <summary>
    ''' Sends each call as a signed form POST through Post, which fills in the oauth fields, signs
    ''' them together with the body through Sign and Encode, and returns the raw answer, which the
    ''' token calls parse into OAuthTokenResponse.
    ''' </summary>
    Public Class OAuthTokenResponse
        Public Property Token As String
        Public Property TokenSecret As String
        Public Property UserId As String
        Public Property ScreenName As String
    End Class

    Public Class OAuthTokens
        Public Property ConsumerKey As String
        Public Property ConsumerSecret As String
        Public Property AccessToken As String
        Public Property AccessTokenSecret As String
    End Class

    Public Class TwitterStatus
        ''' <summary>
        ''' Returns nothing, where Twitterizer's Update returns a TwitterResponse holding the posted
        ''' status and the result; here a failed post surfaces as the WebException from the request.
        ''' </summary>
        Public Shared Sub Update(tokens As OAuthTokens, text As String)
            OAuthUtility.Post("https://api.twitter.com/1.1/statuses/update.json", tokens.ConsumerKey, tokens.ConsumerSecret, tokens.AccessTokenSecret, New Dictionary(Of String, String) From {{"oauth_token", tokens.AccessToken}}, New Dictionary(Of String, String) From {{"status", text}})
        End Sub
    End Class

    Public Class OAuthUtility
        Public Shared Function GetRequestToken(consumerKey As String, consumerSecret As String, callbackUrl As String) As OAuthTokenResponse
            Return Answer(Post("https://api.twitter.com/oauth/request_token", consumerKey, consumerSecret, "", New Dictionary(Of String, String) From {{"oauth_callback", callbackUrl}}, New Dictionary(Of String, String)))
        End Function

        ' The request token secret is not known here, so the exchange is signed with an empty token secret.
        Public Shared Function GetAccessToken(consumerKey As String, consumerSecret As String, requestToken As String, verifier As String) As OAuthTokenResponse
            Return Answer(Post("https://api.twitter.com/oauth/access_token", consumerKey, consumerSecret, "", New Dictionary(Of String, String) From {{"oauth_token", requestToken}, {"oauth_verifier", verifier}}, New Dictionary(Of String, String)))
        End Function

        Private Shared Function Answer(s As String) As OAuthTokenResponse
            Dim q = HttpUtility.ParseQueryString(s)
            Return New OAuthTokenResponse With {.Token = q("oauth_token"), .TokenSecret = q("oauth_token_secret"), .UserId = q("user_id"), .ScreenName = q("screen_name")}
        End Function

        ' Signs a form POST: oauth parameters in the Authorization header, body parameters form-encoded and signed too.
        Friend Shared Function Post(url As String, consumerKey As String, consumerSecret As String, tokenSecret As String, oauth As Dictionary(Of String, String), body As Dictionary(Of String, String)) As String
            oauth("oauth_consumer_key") = consumerKey
            oauth("oauth_nonce") = Guid.NewGuid().ToString("N")
            oauth("oauth_signature_method") = "HMAC-SHA1"
            oauth("oauth_timestamp") = CLng((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalSeconds).ToString()
            oauth("oauth_version") = "1.0"
            oauth("oauth_signature") = Sign("POST", url, oauth.Concat(body), consumerSecret, tokenSecret)
            Dim req = System.Net.WebRequest.Create(url)
            req.Method = "POST"
            req.Headers("Authorization") = "OAuth " & String.Join(", ", oauth.Select(Function(p) Encode(p.Key) & "=""" & Encode(p.Value) & """"))
            req.ContentType = "application/x-www-form-urlencoded"
            Dim b = Encoding.UTF8.GetBytes(String.Join("&", body.Select(Function(p) Encode(p.Key) & "=" & Encode(p.Value))))
            Using s = req.GetRequestStream() : s.Write(b, 0, b.Length) : End Using
            Using r As New StreamReader(req.GetResponse().GetResponseStream())
                Return r.ReadToEnd()
            End Using
        End Function

        ' RFC 5849 3.4 signature (base64 HMAC-SHA1): the URL's query joins the parameters, sorted by encoded name then value.
        Private Shared Function Sign(method As String, url As String, parameters As IEnumerable(Of KeyValuePair(Of String, String)), consumerSecret As String, tokenSecret As String) As String
            Dim u As New Uri(url), q = HttpUtility.ParseQueryString(u.Query.TrimStart("?"c))
            Dim all = parameters.Select(Function(p) {Encode(p.Key), Encode(p.Value)}).ToList()
            For Each k In q.AllKeys
                For Each v In q.GetValues(k)
                    all.Add({Encode(k), Encode(v)})
                Next
            Next
            Dim norm = String.Join("&", all.OrderBy(Function(a) a(0), StringComparer.Ordinal).ThenBy(Function(a) a(1), StringComparer.Ordinal).Select(Function(a) a(0) & "=" & a(1)))
            Dim base = method.ToUpperInvariant() & "&" & Encode(u.Scheme & "://" & u.Authority & u.AbsolutePath) & "&" & Encode(norm)
            Using h As New HMACSHA1(Encoding.ASCII.GetBytes(Encode(consumerSecret) & "&" & Encode(tokenSecret)))
                Return Convert.ToBase64String(h.ComputeHash(Encoding.ASCII.GetBytes(base)))
            End Using
        End Function

        ' RFC 5849 3.6: keep A-Z a-z 0-9 - . _ ~, every other UTF-8 byte as %XX.
        Private Shared Function Encode(s As String) As String
            Dim sb As New StringBuilder()
            For Each b In Encoding.UTF8.GetBytes(If(s, ""))
                If b < 128 AndAlso Char.IsLetterOrDigit(ChrW(b)) OrElse "-._~".Contains(ChrW(b)) Then sb.Append(ChrW(b)) Else sb.Append("%" & b.ToString("X2"))
            Next
            Return sb.ToString()
        End Function
    End Class
End Namespace
