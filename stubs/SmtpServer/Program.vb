' A stand-in mail server for tries and tests, not a real one: it takes any login and stores each message as a file.
' Usage: mono SmtpServer.exe [port=2525] [pkcs12=run/certs/server.p12] [password=smtp] [folder=run/mail]
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

''' <summary>
''' Accepts SMTP sessions on the loopback address only, with one background thread per connection,
''' and writes each message with its envelope lines as a numbered .eml file under a lock, delivering
''' nothing onward.
''' </summary>
Module Program
    Dim Cert As X509Certificate2, Dir As String, Lk As New Object, Lat As Encoding = Encoding.GetEncoding(28591)

    Function Arg(a As String(), i As Integer, d As String) As String
        Return If(a.Length > i, a(i), d)
    End Function

    Sub Main(a As String())
        Dim port = CInt(Arg(a, 0, "2525"))
        Cert = New X509Certificate2(Arg(a, 1, "run/certs/server.p12"), Arg(a, 2, "smtp"))
        Dir = Path.GetFullPath(Arg(a, 3, "run/mail"))
        Directory.CreateDirectory(Dir)
        Dim l As New TcpListener(IPAddress.Loopback, port)
        l.Start()
        Console.WriteLine("SmtpServer listening on 127.0.0.1:" & port & ", messages in " & Dir)
        Do
            Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
            t.Start(l.AcceptTcpClient())
        Loop
    End Sub

    ' "FROM:<a@b> SIZE=1" -> "<a@b>"
    Function Addr(s As String) As String
        s = s.Substring(s.IndexOf(":"c) + 1).Trim()
        Dim k = s.IndexOf(">"c)
        Return If(k >= 0, s.Substring(0, k + 1), s)
    End Function

    Sub Serve(o As Object)
        Dim c As TcpClient = o, s As Stream = c.GetStream(), r As New StreamReader(s, Lat), tls = False
        Dim from = "", rcpt As New List(Of String)
        Dim W = Sub(t As String)
                    Dim b = Lat.GetBytes(t & vbCrLf)
                    s.Write(b, 0, b.Length) : s.Flush()
                End Sub
        Try
            W("220 localhost ESMTP stand-in")
            Do
                Dim ln = r.ReadLine()
                If ln Is Nothing Then Exit Do
                Dim cmd = ln.Split(" "c)(0).ToUpperInvariant(), p = ln.Substring(cmd.Length).Trim()
                Select Case cmd
                    Case "EHLO" : W("250-localhost") : W(If(tls, "250 AUTH PLAIN LOGIN", "250 STARTTLS"))
                    Case "HELO" : W("250 localhost")
                    Case "STARTTLS"
                        If tls Then W("503 Already in TLS") : Continue Do
                        W("220 Ready to start TLS")
                        Dim ssl As New SslStream(s)
                        ssl.AuthenticateAsServer(Cert)
                        s = ssl : r = New StreamReader(s, Lat) : tls = True : from = "" : rcpt.Clear()
                    Case "AUTH"
                        Dim q = p.Split(" "c)
                        Select Case q(0).ToUpperInvariant()
                            Case "PLAIN" : If q.Length < 2 Then W("334 ") : r.ReadLine()
                            Case "LOGIN"
                                If q.Length < 2 Then W("334 VXNlcm5hbWU6") : r.ReadLine()
                                W("334 UGFzc3dvcmQ6") : r.ReadLine()
                            Case Else : W("504 Unrecognized authentication type") : Continue Do
                        End Select
                        W("235 Authentication successful")
                    Case "MAIL" : from = Addr(p) : rcpt.Clear() : W("250 OK")
                    ' RCPT is accepted even before MAIL, where RFC 5321 servers answer 503, and
                    ' addresses are kept as written, unchecked.
                    Case "RCPT" : rcpt.Add(Addr(p)) : W("250 OK")
                    Case "DATA"
                        If rcpt.Count = 0 Then W("503 Need RCPT") : Continue Do
                        W("354 End data with <CR><LF>.<CR><LF>")
                        Dim sb As New StringBuilder("X-Envelope-From: " & from & vbCrLf)
                        For Each t In rcpt : sb.Append("X-Envelope-To: " & t & vbCrLf) : Next
                        Do
                            Dim d = r.ReadLine()
                            If d Is Nothing Then Throw New IOException("connection closed in DATA")
                            If d = "." Then Exit Do
                            sb.Append(If(d.StartsWith("."), d.Substring(1), d) & vbCrLf)
                        Loop
                        Dim f As String
                        SyncLock Lk
                            Dim n = 1
                            Do While File.Exists(Path.Combine(Dir, n.ToString("0000") & ".eml")) : n += 1 : Loop
                            f = Path.Combine(Dir, n.ToString("0000") & ".eml")
                            File.WriteAllText(f, sb.ToString(), Lat)
                        End SyncLock
                        Console.WriteLine("stored " & f)
                        from = "" : rcpt.Clear() : W("250 OK stored")
                    Case "RSET" : from = "" : rcpt.Clear() : W("250 OK")
                    Case "NOOP" : W("250 OK")
                    Case "QUIT" : W("221 Bye") : Exit Do
                    Case Else : W("502 Command not implemented")
                End Select
            Loop
        Catch e As Exception
            Console.WriteLine("client error: " & e.Message)
        Finally
            s.Close() : c.Close()
        End Try
    End Sub
End Module
