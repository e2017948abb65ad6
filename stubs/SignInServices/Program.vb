' A plain stand-in for the sign-in services (Facebook, Twitter, LinkedIn), not the services: no signatures checked, state in memory, posts logged a line each.
Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Text
Imports System.Web

''' <summary>
''' Serves the Facebook, Twitter and LinkedIn sign-in steps from one local HttpListener, with the
''' real host as the first path segment, and answers each request from dictionaries kept only for
''' the run.
''' </summary>
Module Program
    ' who: code or token -> person ({name}, {screen name} or {first, last}); kv: "cb:"/"v:" & request token -> callback / verifier.
    Dim who As New Dictionary(Of String, String()), kv As New Dictionary(Of String, String), ids As New Dictionary(Of String, String)
    Dim rnd As New Random(), log As StreamWriter, root As String

    Sub Main(args As String())
        Dim prefix = If(args.Length > 0, args(0), "http://127.0.0.1:8091/")
        root = prefix.Substring(prefix.IndexOf("/"c, prefix.IndexOf("//") + 2))
        log = New StreamWriter(If(args.Length > 1, args(1), "services.log"), True)
        Dim l As New HttpListener()
        l.Prefixes.Add(prefix)
        l.Start()
        Console.WriteLine("sign-in services stand-in at " & prefix)
        Do
            Dim c = l.GetContext()
            Try ' Mono may have answered (411) and closed the response already
                Try
                    Handle(c.Request, c.Response)
                Catch ex As Exception
                    ' An unknown code or token, or a wrong verifier, ends in a bare 400, and other
                    ' failures in a bare 500, with no body; the real services describe the error
                    ' in their answer.
                    c.Response.StatusCode = If(TypeOf ex Is KeyNotFoundException OrElse TypeOf ex Is ArgumentNullException, 400, 500)
                End Try
                c.Response.Close()
            Catch
            End Try
        Loop
    End Sub

    Sub Handle(rq As HttpListenerRequest, rs As HttpListenerResponse)
        Dim raw = rq.RawUrl, qi = raw.IndexOf("?"c)
        Dim path = If(qi < 0, raw, raw.Substring(0, qi)).Substring(root.Length)
        Dim q = HttpUtility.ParseQueryString(If(qi < 0, "", raw.Substring(qi + 1)))
        Dim body = New StreamReader(rq.InputStream).ReadToEnd(), f = HttpUtility.ParseQueryString(body)
        Dim o As New Dictionary(Of String, String), h = rq.Headers("Authorization")
        If h IsNot Nothing AndAlso h.StartsWith("OAuth ") Then
            For Each part In h.Substring(6).Split(","c)
                Dim p = part.Split(New Char() {"="c}, 2)
                If p.Length = 2 Then o(Uri.UnescapeDataString(p(0).Trim())) = Uri.UnescapeDataString(p(1).Trim().Trim(""""c))
            Next
        End If
        Dim res = "", ct = "application/json", t As String
        Select Case rq.HttpMethod & " " & path
            Case "GET graph.facebook.com/oauth/authorize"
                If q("name") Is Nothing Then
                    ' Where the real dialog asks for a login and consent, this page asks only for
                    ' a name, and the form's second request, with name set, issues the code.
                    res = Page(q, {"client_id", "redirect_uri"}, {"name"}) : ct = "text/html"
                Else
                    t = NewId() : who(t) = {q("name").Trim()}
                    rs.Redirect(Add(q("redirect_uri"), "code=" & t)) : Return
                End If
            Case "GET graph.facebook.com/oauth/access_token"
                t = NewId() : who(t) = who(q("code"))
                res = "{""access_token"":" & Js(t) & ",""token_type"":""bearer"",""expires_in"":5183944}"
            Case "GET graph.facebook.com/me"
                Dim n = who(q("access_token"))(0), i = n.IndexOf(" "c)
                res = "{""id"":" & Js(IdOf(n)) & ",""name"":" & Js(n) & ",""first_name"":" & Js(If(i < 0, n, n.Substring(0, i))) & ",""last_name"":" & Js(If(i < 0, "", n.Substring(i + 1))) & "}"
            Case "POST api.twitter.com/oauth/request_token", "POST api.linkedin.com/uas/oauth/requestToken"
                t = NewId() : kv("cb:" & t) = o("oauth_callback")
                res = "oauth_token=" & t & "&oauth_token_secret=" & NewId() & "&oauth_callback_confirmed=true" : ct = "application/x-www-form-urlencoded"
            Case "GET twitter.com/oauth/authorize", "GET www.linkedin.com/uas/oauth/authorize"
                t = q("oauth_token")
                Dim cb = kv("cb:" & t), names = If(path.StartsWith("twitter"), {"screen_name"}, {"first_name", "last_name"})
                If q(names(0)) Is Nothing Then
                    res = Page(q, {"oauth_token"}, names) : ct = "text/html"
                Else
                    who(t) = names.Select(Function(n) If(q(n), "").Trim()).ToArray()
                    kv("v:" & t) = NewId()
                    rs.Redirect(Add(cb, "oauth_token=" & t & "&oauth_verifier=" & kv("v:" & t))) : Return
                End If
            Case "POST api.twitter.com/oauth/access_token", "POST api.linkedin.com/uas/oauth/accessToken"
                If kv("v:" & o("oauth_token")) <> o("oauth_verifier") Then Throw New KeyNotFoundException()
                t = NewId() : who(t) = who(o("oauth_token"))
                res = "oauth_token=" & t & "&oauth_token_secret=" & NewId() : ct = "application/x-www-form-urlencoded"
                If path.StartsWith("api.twitter") Then res &= "&user_id=" & IdOf(who(t)(0)) & "&screen_name=" & Uri.EscapeDataString(who(t)(0))
            Case "POST api.twitter.com/1.1/statuses/update.json"
                Record("twitter-status", who(o("oauth_token"))(0), f("status"))
                res = "{""id"":" & rnd.Next() & ",""text"":" & Js(f("status")) & "}"
            Case "GET api.linkedin.com/v1/people/~"
                Dim p = who(o("oauth_token"))
                res = "<?xml version=""1.0"" encoding=""UTF-8""?><person><first-name>" & SecurityElement.Escape(p(0)) & "</first-name><last-name>" & SecurityElement.Escape(p(1)) & "</last-name></person>" : ct = "text/xml"
            Case "PUT api.linkedin.com/v1/people/~/current-status"
                Dim d As New XmlDocument()
                d.LoadXml(body)
                Record("linkedin-status", String.Join(" ", who(o("oauth_token"))), d.DocumentElement.InnerText)
                rs.StatusCode = 201
            Case Else
                If rq.HttpMethod = "POST" AndAlso path Like "graph.facebook.com/*/feed" Then
                    Record("facebook-feed", who(f("access_token"))(0), f("message"))
                    res = "{""id"":" & Js(path.Split("/"c)(1) & "_" & rnd.Next()) & "}"
                Else
                    rs.StatusCode = 404
                End If
        End Select
        Dim b = Encoding.UTF8.GetBytes(res)
        rs.ContentType = ct & "; charset=utf-8"
        rs.ContentLength64 = b.Length
        rs.OutputStream.Write(b, 0, b.Length)
    End Sub

    Function NewId() As String
        Return Guid.NewGuid().ToString("N")
    End Function

    Function IdOf(name As String) As String
        ' Ids are drawn at random per name and kept only for the run, so a person gets a new id
        ' after a restart, unlike the real services' fixed account ids.
        If Not ids.ContainsKey(name) Then ids(name) = rnd.Next(100000000, Integer.MaxValue).ToString()
        Return ids(name)
    End Function

    Function Add(url As String, p As String) As String
        Return url & If(url.Contains("?"), "&", "?") & p
    End Function

    Function Js(s As String) As String
        Return """" & If(s, "").Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t") & """"
    End Function

    Function Page(q As Specialized.NameValueCollection, hidden As String(), inputs As String()) As String
        Dim s = "<html><body><form method=""get""><p>Sign in as:</p>"
        For Each n In hidden
            s &= "<input type=""hidden"" name=""" & n & """ value=""" & HttpUtility.HtmlAttributeEncode(q(n)) & """>"
        Next
        For Each n In inputs
            s &= "<label>" & n & " <input name=""" & n & """></label><br>"
        Next
        Return s & "<input type=""submit"" value=""Sign in""></form></body></html>"
    End Function

    Sub Record(kind As String, person As String, text As String)
        log.WriteLine(kind & vbTab & person & vbTab & If(text, "").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbTab, " "))
        log.Flush()
    End Sub
End Module
