Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Stand-in for the four internet logbooks that digi2thw uploads each QSO to (eQSL, ClubLog,
''' HRDLOG.net, QRZ.com Logbook), which cannot be reached here. It is the HTTP proxy that start.sh
''' and test.sh name in http_proxy and https_proxy: it listens on 127.0.0.1, port
''' DIGI2THW_LOGBOOKS_PORT (default 52080), answers "CONNECT host:443" and then speaks TLS with
''' logbooks.p12 beside it (made by prepare.sh), or takes a plain "POST http://host/path". Each
''' QSO it keeps is appended to DIGI2THW_LOGBOOKS_RECORD (default logbooks_record.txt beside it)
''' as the service's name, a tab and the ADIF it got; what a service already holds is read back
''' from there.
''' </summary>
Module logbooks
    Dim cert As X509Certificate2
    Dim record As String
    ReadOnly record_lock As New Object

    Sub Main()
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        cert = New X509Certificate2(Path.Combine(here, "logbooks.p12"), "logbooks")
        record = Environment.GetEnvironmentVariable("DIGI2THW_LOGBOOKS_RECORD")
        If String.IsNullOrEmpty(record) Then record = Path.Combine(here, "logbooks_record.txt")
        Dim port As String = Environment.GetEnvironmentVariable("DIGI2THW_LOGBOOKS_PORT")
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(If(String.IsNullOrEmpty(port), "52080", port)))
        listener.Start()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Serve(client))
        Loop
    End Sub

    ''' <summary>Serves the requests of one connection, or of the TLS tunnel that CONNECT opens on it.</summary>
    Private Sub Serve(client As TcpClient)
        Try
            Using client
                Dim stm As Stream = client.GetStream()
                Dim tunnel As String = ""
                Do
                    Dim request() As String = ReadLine(stm).Split(" "c)
                    If request.Length < 2 Then Exit Do
                    Dim headers As Dictionary(Of String, String) = ReadHeaders(stm)
                    If request(0) = "CONNECT" Then
                        Send(stm, "HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
                        Dim tls As New SslStream(stm)
                        tls.AuthenticateAsServer(cert)
                        stm = tls
                        tunnel = "https://" & request(1).Split(":"c)(0)
                        Continue Do
                    End If
                    Dim url As New Uri(tunnel & request(1))
                    If headers.ContainsKey("expect") Then Send(stm, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
                    Dim body As String = ReadBody(stm, headers)
                    Dim status As String = "200 OK"
                    Dim reply As Byte() = Text.Encoding.UTF8.GetBytes(Answer(LCase(url.Host) & LCase(url.AbsolutePath), body, status))
                    Send(stm, "HTTP/1.1 " & status & vbCrLf & "Content-Type: text/plain" & vbCrLf & "Content-Length: " & reply.Length & vbCrLf & vbCrLf)
                    stm.Write(reply, 0, reply.Length)
                    stm.Flush()
                Loop
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("logbooks: " & ex.Message)
        End Try
    End Sub

    ''' <summary>What each service does with a request, worked out from digi2thw's uploads.</summary>
    Private Function Answer(where As String, body As String, ByRef status As String) As String
        Select Case where
            Case "clublog.org/realtime.php"
                Dim form = FormFields(body)
                If Field(form, "password") = "" Or Field(form, "callsign") = "" Then
                    status = "403 Forbidden"
                    Return "Invalid login: password and callsign are needed"
                End If
                Return If(Keep("ClubLog", Field(form, "adif"), True), "OK", "Dupe")
            Case "robot.hrdlog.net/newentry.aspx"
                Dim form = FormFields(body)
                If Field(form, "Code") = "" Then Return "<NewEntry><error>No upload code for " & Field(form, "Callsign") & "</error><insert>0</NewEntry>"
                Keep("HRDLOG", Field(form, "ADIFData"), False)
                Return "<NewEntry><insert>1</insert></NewEntry>"
            Case "logbook.qrz.com/api"
                Dim form = FormFields(body)
                If Field(form, "KEY") = "" Then Return "STATUS=FAIL&REASON=no KEY given"
                If UCase(Field(form, "ACTION")) <> "INSERT" Then Return "STATUS=FAIL&REASON=unknown ACTION " & Field(form, "ACTION")
                If Not Keep("QRZ", Field(form, "ADIF"), True) Then Return "STATUS=FAIL&REASON=duplicate QSO"
                Return "LOGID=" & Held("QRZ").Count
            Case "www.eqsl.cc/qslcard/importadif.cfm"
                ' The uploaded file: a header with EQSL_USER, "<eoh>", then the QSO record
                Dim eoh As Integer = InStr(body, "<eoh>", CompareMethod.Text)
                Dim qso As String = If(eoh = 0, "", Mid(body, eoh + 5))
                If InStr(qso, vbCrLf & "--") > 0 Then qso = Left(qso, InStr(qso, vbCrLf & "--") - 1)
                If Tag(body, "EQSL_USER") = "" Then Return "Error: No user given"
                If InStr(qso, "<call:", CompareMethod.Text) = 0 Then Return "Error: No QSO record in the upload"
                Keep("eQSL", qso, False)
                Return "Result: 1 out of 1 records added"
        End Select
        status = "404 Not Found"
        Return "No such page: " & where
    End Function

    ''' <summary>
    ''' Appends the QSO to the record file, unless unique is set and the service already holds one
    ''' with the same call, date, time and band.
    ''' </summary>
    Private Function Keep(service As String, adif As String, unique As Boolean) As Boolean
        adif = Trim(Replace(Replace(adif, vbCr, ""), vbLf, " "))
        SyncLock record_lock
            If unique AndAlso Held(service).Contains(QsoKey(adif)) Then Return False
            File.AppendAllText(record, service & vbTab & adif & vbLf)
        End SyncLock
        Return True
    End Function

    Private Function Held(service As String) As List(Of String)
        Dim keys As New List(Of String)
        If File.Exists(record) Then
            For Each line As String In File.ReadAllLines(record)
                If line.StartsWith(service & vbTab) Then keys.Add(QsoKey(Mid(line, Len(service) + 2)))
            Next
        End If
        Return keys
    End Function

    Private Function QsoKey(adif As String) As String
        Return UCase(Tag(adif, "call") & " " & Tag(adif, "qso_date") & " " & Tag(adif, "time_on") & " " & Tag(adif, "band"))
    End Function

    ''' <summary>The value of an ADIF field "&lt;name:length&gt;value", by its length.</summary>
    Private Function Tag(adif As String, name As String) As String
        Dim at As Integer = InStr(adif, "<" & name & ":", CompareMethod.Text)
        If at = 0 Then Return ""
        Dim close As Integer = InStr(at, adif, ">")
        Dim length As Integer = CInt(Val(Mid(adif, at + Len(name) + 2, close - at - Len(name) - 2)))
        Return Mid(adif, close + 1, length)
    End Function

    ''' <summary>The fields of a form post, decoded as a form ("+" is a space, "%xx" a byte).</summary>
    Private Function FormFields(body As String) As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each pair As String In Trim(body).Split("&"c)
            Dim eq As Integer = InStr(pair, "=")
            If eq > 0 Then form(Left(pair, eq - 1)) = Uri.UnescapeDataString(Mid(pair, eq + 1).Replace("+", " "))
        Next
        Return form
    End Function

    Private Function Field(form As Dictionary(Of String, String), name As String) As String
        Return If(form.ContainsKey(name), Trim(form(name)), "")
    End Function

    Private Function ReadLine(stm As Stream) As String
        Dim bytes As New List(Of Byte)
        Do
            Dim b As Integer = stm.ReadByte()
            If b < 0 Or b = 10 Then Exit Do
            If b <> 13 Then bytes.Add(CByte(b))
        Loop
        Return Text.Encoding.UTF8.GetString(bytes.ToArray())
    End Function

    Private Function ReadHeaders(stm As Stream) As Dictionary(Of String, String)
        Dim headers As New Dictionary(Of String, String)
        Do
            Dim line As String = ReadLine(stm)
            If line = "" Then Return headers
            Dim colon As Integer = InStr(line, ":")
            If colon > 0 Then headers(LCase(Left(line, colon - 1))) = Trim(Mid(line, colon + 1))
        Loop
    End Function

    Private Function ReadBody(stm As Stream, headers As Dictionary(Of String, String)) As String
        Dim body As New MemoryStream
        If headers.ContainsKey("content-length") Then
            Copy(stm, body, CInt(headers("content-length")))
        ElseIf headers.ContainsKey("transfer-encoding") Then
            Do
                Dim size As Integer = Convert.ToInt32(ReadLine(stm).Split(";"c)(0), 16)
                Copy(stm, body, size)
                ReadLine(stm)
                If size = 0 Then Exit Do
            Loop
        End If
        Return Text.Encoding.UTF8.GetString(body.ToArray())
    End Function

    Private Sub Copy(stm As Stream, body As MemoryStream, count As Integer)
        Dim buffer(count - 1) As Byte
        Dim done As Integer = 0
        Do While done < count
            Dim n As Integer = stm.Read(buffer, done, count - done)
            If n = 0 Then Exit Do
            done += n
        Loop
        body.Write(buffer, 0, done)
    End Sub

    Private Sub Send(stm As Stream, head As String)
        Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(head)
        stm.Write(bytes, 0, bytes.Length)
    End Sub
End Module
