' Posts the latest contact to Club Log's realtime service as a form submission and records the
' result. send_to_ClubLog_sub URL-encodes the Clublog_* credentials, an API key and
' last_qso_data_adif with a STATION_CALLSIGN field appended. It sends the body and reads the reply
' as text. That text decides whether PostDataADIF is appended to a sent or a not-sent .adi file
' under strPath, and what Form1's labels show. A failed request turns its exception message into
' the result, so the contact is logged as not sent.
Imports System.Web
Imports System.Net
Imports System.IO
Imports System.Text.Encoding
Imports System.Text

Module send2ClubLog

    Public Clublog_mailaddress As String
    Public Clublog_callsign As String
    Public Clublog_password As String
    Public Clublog_API_key As String = "YOUR_CLUBLOG_API_KEY"
    Private strUrl, postData As String
    ''' <summary>
    ''' PostDataADIF is the unencoded "adif=" line written to the log files. postData holds the
    ''' encoded body and is emptied after each attempt.
    ''' </summary>
    Public PostDataADIF, adif_tmp1, adif_tmp2, auto_sent_to_ClubLog As String

    ''' <summary>
    ''' Runs on the caller's thread and blocks until the server answers or the request fails.
    ''' </summary>
    Public Sub send_to_ClubLog_sub()

        Dim strResult As String

        ' 自局のデータ
        Dim StationCallsign As String
        ' 新機能(LoTW対応) Callsignは CREATEデータを使用するようにDB更新 2.4.0.0r
        StationCallsign = Clublog_callsign
        Dim sAPI As String
        sAPI = "YOUR_CLUBLOG_API_KEY"

        ' This setting is process-wide and also applies to later connections made elsewhere in the
        ' program.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12 ' 追加 2.4.13.0
        Try
            Try
                ' Turning off Expect: 100-continue sends the body at once instead of waiting for
                ' an interim reply; this setting is also process-wide.
                System.Net.ServicePointManager.Expect100Continue = False
                Dim myHttpWebRequest As HttpWebRequest = WebRequest.Create("https://clublog.org/realtime.php")
                ' Each value is URL-encoded, so "&", "+" or "%" in it reaches the server as it is.
                Dim strPostData = "email=" & Uri.EscapeDataString(Clublog_mailaddress) & "&"
                strPostData &= "password=" & Uri.EscapeDataString(Clublog_password) & "&"
                strPostData &= "callsign=" & Uri.EscapeDataString(Clublog_callsign) & "&"
                strPostData &= "api=" & Uri.EscapeDataString(sAPI) & "&"
                ' For a five-character callsign this gives "<STATION_CALLSIGN:5>" followed by the
                ' call and a space, appended after the contact's own fields.
                tmp3 = "<STATION_CALLSIGN:" & Len(Clublog_callsign).ToString & ">" & Clublog_callsign & " "
                PostDataADIF = "adif=" & last_qso_data_adif & tmp3
                postData = strPostData & "adif=" & Uri.EscapeDataString(last_qso_data_adif & tmp3) & vbCrLf
                ' EscapeDataString leaves only ASCII characters, so ASCII encoding loses nothing;
                ' the trailing CR LF is ASCII too.
                Dim byteArray As Byte() = System.Text.Encoding.ASCII.GetBytes(postData)

                myHttpWebRequest.Method = "POST"
                myHttpWebRequest.ContentType = "application/x-www-form-urlencoded"
                ' The length must equal the number of bytes written below, and it must be set
                ' before the request stream is opened.
                myHttpWebRequest.ContentLength = byteArray.Length
                Using dataStream As Stream = myHttpWebRequest.GetRequestStream()
                    dataStream.Write(byteArray, 0, byteArray.Length)
                End Using

                ' GetResponse throws a WebException for 4xx and 5xx statuses, so error codes reach
                ' strResult only through ex.Message. This is why the checks below search the text
                ' for "400", "403" and "500".
                Dim myHttpWebResponse As HttpWebResponse = myHttpWebRequest.GetResponse()
                Dim myStreamReader As New StreamReader(myHttpWebResponse.GetResponseStream())
                Dim strPage As String = myStreamReader.ReadToEnd
                strResult = strPage.ToString
                myHttpWebResponse.Close()

                myHttpWebRequest = Nothing
                myHttpWebResponse = Nothing
                myStreamReader = Nothing
                postData = ""

            Catch ex As Exception
                strResult = ex.Message
            End Try

            '***   Clublog送信OK   ***
            '2022年11月29日 修正 Status is 200 (OK)の時、送信OKとする

            If InStr(strResult, "OK") > 0 Then ' Form1.TextBox9.Lines(2)にはないが、「OK」になる事があり！！

                ' Success means "OK" appears anywhere in the reply or message. Label8 is not reset
                ' on failure here.
                Form1.Label8.ForeColor = Color.Blue

                ' OpenMode.Append creates the file if it is missing; fileno20 must not already be
                ' open.
                FileOpen(fileno20, strPath & "send_to_ClubLog.adi", OpenMode.Append, OpenAccess.Default)
                PrintLine(fileno20, PostDataADIF)
                FileClose(fileno20)

                postData = ""

            Else

                ' A failed attempt writes the same PostDataADIF line here, so it can be found and
                ' resent later.
                FileOpen(fileno2, strPath & "not_send_to_ClubLog.adi", OpenMode.Append, OpenAccess.Default)
                PrintLine(fileno2, PostDataADIF)
                FileClose(fileno2)

                postData = ""

            End If

            postData = ""

            ' The first matching text wins, with "Dupe" checked before the status codes. If none
            ' matches, Label9 keeps its previous text.
            If InStr(strResult, "Dupe") > 0 Then
                Form1.Label9.Text = "Dupe"
                Form1.Label9.ForeColor = Color.Red
            ElseIf InStr(strResult, "400") > 0 Then
                Form1.Label9.Text = "Rej"
                Form1.Label9.ForeColor = Color.Red
            ElseIf InStr(strResult, "403") > 0 Then
                Form1.Label9.Text = "error"
                Form1.Label9.ForeColor = Color.Red
            ElseIf InStr(strResult, "500") > 0 Then
                Form1.Label9.Text = "Int. err"
                Form1.Label9.ForeColor = Color.Red
            End If

        Catch ex2 As Exception
            ' Any exception from the file writes or label updates ends the send without showing a
            ' message.
            Exit Sub
        End Try

    End Sub

End Module
