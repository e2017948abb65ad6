' A browser for the site tests: keeps cookies, follows redirects, sends the sign-in services'
' addresses to their stand-in as the site does, and posts a page's form back with its fields
' (multipart, as the form asks), changed by the test's values.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Open stores the last page and its address in Page and Url, and every other method reads that
''' page, so a test must call Open before the others. Submit starts from Fields, changes fields by
''' control ID through FieldName, adds the pressed button, encodes everything as multipart and
''' passes it to Open, whose redirects then move Page on. One CookieContainer serves all requests of
''' an instance, so a sign-in made through it lasts for its later calls.
''' </summary>
Public Class Browser
    Public Const Site As String = "http://127.0.0.1:8080/Default.aspx"
    Public Shared ReadOnly RunFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "run")
    Private ReadOnly cookies As New CookieContainer

    Public Property Page As String
    Public Property Url As String

    Public Function Open(ByVal address As String, Optional ByVal body As Byte() = Nothing, Optional ByVal contentType As String = Nothing) As String
        Do
            ' A service host is kept as the first path segment on the local services, so
            ' twitter.com/oauth/authorize is requested as /twitter.com/oauth/authorize, the form
            ' their cases match once their root is cut off.
            Dim target As String = Regex.Replace(address, "^https?://((graph\.facebook|api\.twitter|twitter|api\.linkedin|www\.linkedin)\.com)/", "http://127.0.0.1:8091/$1/")
            Dim req As HttpWebRequest = CType(WebRequest.Create(target), HttpWebRequest)
            ' Redirects are followed by hand so that every hop, including hops to a service host,
            ' passes through the rewrite above.
            req.AllowAutoRedirect = False
            req.CookieContainer = cookies
            If body IsNot Nothing Then
                req.Method = "POST"
                req.ContentType = contentType
                Using s As Stream = req.GetRequestStream()
                    s.Write(body, 0, body.Length)
                End Using
            End If
            Dim resp As HttpWebResponse
            Try
                resp = CType(req.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                resp = CType(ex.Response, HttpWebResponse)
            End Try
            Using r As New StreamReader(resp.GetResponseStream())
                Page = r.ReadToEnd()
            End Using
            ' Keeps the address from before the rewrite, so relative redirects and form actions
            ' resolve against the real host and are rewritten again on the next pass.
            Url = address
            Dim location As String = resp.Headers("Location")
            resp.Close()
            If location Is Nothing Then Return Page
            address = New Uri(New Uri(address), location).ToString()
            ' Each redirect is followed with GET, so a posted body is sent only once.
            body = Nothing
        Loop
    End Function

    ' The full name of the control whose ID is id ("ctl02$txtUsername" for "txtUsername").
    Public Function FieldName(ByVal id As String) As String
        ' The ID must follow the start or a '$', and \b rules out prefixes: for txtUser,
        ' ctl02$txtUsername does not match. Gives the first match in the page, or an empty string
        ' if there is none.
        Return Regex.Match(Page, "(?<![\w$])(\w+\$)*" & id & "\b").Value
    End Function

    ' The form's fields as a browser holds them: name to value (ticked boxes only).
    Public Function Fields() As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Page, "<input\s[^>]*>")
            Dim a As Dictionary(Of String, String) = Attributes(m.Value)
            Dim type As String = If(a.ContainsKey("type"), a("type"), "text")
            ' Submit, image and file inputs are left to Submit; an input with no type counts as
            ' text, and a ticked box without a value sends on.
            If a.ContainsKey("name") AndAlso type <> "submit" AndAlso type <> "image" AndAlso type <> "file" AndAlso (type <> "checkbox" OrElse a.ContainsKey("checked")) Then
                form(a("name")) = If(a.ContainsKey("value"), a("value"), If(type = "checkbox", "on", ""))
            End If
        Next
        For Each m As Match In Regex.Matches(Page, "<textarea[^>]*name=""([^""]*)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value.TrimStart(ControlChars.Cr, ControlChars.Lf))
        Next
        For Each m As Match In Regex.Matches(Page, "<select[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim chosen As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            ' Without an option marked selected in exactly that attribute order, the first option
            ' that has a value is sent.
            If Not chosen.Success Then chosen = Regex.Match(m.Groups(2).Value, "<option[^>]* value=""([^""]*)""")
            form(m.Groups(1).Value) = chosen.Groups(1).Value
        Next
        Return form
    End Function

    ' The value the page holds for the control whose ID is id.
    Public Function Field(ByVal id As String) As String
        Dim form As Dictionary(Of String, String) = Fields()
        ' Gives Nothing when the page holds no such field, for example an unticked box.
        Return If(form.ContainsKey(FieldName(id)), form(FieldName(id)), Nothing)
    End Function

    ' Presses a button (submit, image or link button, by ID) with the form's fields, where
    ' values change fields by control ID (Nothing unticks a box) and files adds uploads.
    Public Function Submit(ByVal button As String, Optional ByVal values As Dictionary(Of String, String) = Nothing, Optional ByVal files As Dictionary(Of String, String) = Nothing) As String
        Dim form As Dictionary(Of String, String) = Fields()
        For Each v As KeyValuePair(Of String, String) In If(values, New Dictionary(Of String, String))
            If v.Value Is Nothing Then form.Remove(FieldName(v.Key)) Else form(FieldName(v.Key)) = v.Value
        Next
        Dim target As String = FieldName(button)
        ' An image button sends the click coordinates name.x and name.y. A link button is found by
        ' its __doPostBack call, with quotes HTML-encoded, and is named in __EVENTTARGET. Any
        ' other button sends its own name.
        If Regex.IsMatch(Page, "type=""image"" name=""" & Regex.Escape(target) & """") Then
            form(target & ".x") = "5"
            form(target & ".y") = "5"
        ElseIf Page.Contains("__doPostBack(&#39;" & target & "&#39;") Then
            form("__EVENTTARGET") = target
        Else
            form(target) = "submit"
        End If

        ' Field values are written unescaped, and every upload is labelled image/png whatever the
        ' file holds.
        Dim boundary As String = "----test" & Guid.NewGuid().ToString("N")
        Dim body As New MemoryStream
        Dim write As Action(Of String) = Sub(s) body.Write(Encoding.UTF8.GetBytes(s), 0, Encoding.UTF8.GetByteCount(s))
        For Each f As KeyValuePair(Of String, String) In form
            write("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & f.Key & """" & vbCrLf & vbCrLf & f.Value & vbCrLf)
        Next
        For Each f As KeyValuePair(Of String, String) In If(files, New Dictionary(Of String, String))
            write("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & FieldName(f.Key) & """; filename=""" & Path.GetFileName(f.Value) & """" & vbCrLf & "Content-Type: image/png" & vbCrLf & vbCrLf)
            Dim bytes As Byte() = File.ReadAllBytes(f.Value)
            body.Write(bytes, 0, bytes.Length)
            write(vbCrLf)
        Next
        write("--" & boundary & "--" & vbCrLf)
        ' The action is HTML-decoded and resolved against Url; an empty or missing action resolves
        ' to Url itself.
        Dim action As String = WebUtility.HtmlDecode(Regex.Match(Page, "<form[^>]* action=""([^""]*)""").Groups(1).Value)
        Return Open(New Uri(New Uri(Url), action).ToString(), body.ToArray(), "multipart/form-data; boundary=" & boundary)
    End Function

    Private Shared Function Attributes(ByVal tag As String) As Dictionary(Of String, String)
        Dim a As New Dictionary(Of String, String)
        ' Only double-quoted name="value" pairs are read, with names lowercased and values
        ' decoded, so an attribute written without a value is not seen.
        For Each m As Match In Regex.Matches(tag, "([\w-]+)=""([^""]*)""")
            a(m.Groups(1).Value.ToLowerInvariant()) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        Return a
    End Function
End Class
