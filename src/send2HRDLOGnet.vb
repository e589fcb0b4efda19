Module send2HRDLOGnet
    Public QSOADIF As String
    Public Indicativo As String
    Public UploadCode As String
    Public HRDLOGnet_user As String
    Public HRDLOGnet_UploadCode As String
    Public auto_sent_to_HRDLOGnet As String
    Public Sub send_to_HRDLOGnet_sub()
        Dim s12 As String
        Dim SoftVers As String = "send2eQSLcc ver " + ver
        Indicativo = HRDLOGnet_user
        UploadCode = HRDLOGnet_UploadCode
        ' ADIF fields carry their value length after the colon, so a user of "JA1ABC" gives
        ' "<STATION_CALLSIGN:6>JA1ABC ".
        Dim stationcall As String = "<STATION_CALLSIGN:" + Len(HRDLOGnet_user).ToString + ">" + HRDLOGnet_user + " "
        QSOADIF = last_qso_data_adif + stationcall
        ' The upload code is sent in clear here; only the logged copy below is masked.
        s12 = "Callsign=" + HRDLOGnet_user + "&Code=" + HRDLOGnet_UploadCode + "&App=" + SoftVers + "&ADIFData=" + QSOADIF
        Dim cookieJar As New Net.CookieContainer
        Dim encoding As New Text.UTF8Encoding
        ' The body carries each value URL-encoded, so "&", "+" or "%" in the record reaches the
        ' server as it is. s12 itself is kept for the log files below.
        Dim byteData() As Byte = encoding.GetBytes("Callsign=" + Uri.EscapeDataString(HRDLOGnet_user) + "&Code=" + Uri.EscapeDataString(HRDLOGnet_UploadCode) +
                                                   "&App=" + Uri.EscapeDataString(SoftVers) + "&ADIFData=" + Uri.EscapeDataString(QSOADIF))

        Dim url As String
        url = "https://robot.hrdLog.net/NewEntry.aspx"

        ' As in send2ClubLog, a request that fails leaves its message as the reply.
        Dim resData As String
        Try
        Dim Req As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)

        Req.Method = "POST"
        Req.KeepAlive = True
        Req.CookieContainer = cookieJar
        Req.ContentType = "application/x-www-form-urlencoded"
        Req.Referer = url
        Req.UserAgent = "send2eQSLcc ver " + ver
        ' ContentLength must be the UTF-8 byte count, not the string length, or the post is cut
        ' off or stalls.
        Req.ContentLength = byteData.Length

        Dim ReqStream As System.IO.Stream = Req.GetRequestStream()
        ReqStream.Write(byteData, 0, byteData.Length)
        ReqStream.Close()


        Dim Res As System.Net.HttpWebResponse = DirectCast(Req.GetResponse(), System.Net.HttpWebResponse)
        cookieJar.Add(Res.Cookies)

        Dim resSt As System.IO.StreamReader = New System.IO.StreamReader(Res.GetResponseStream())
        resData = resSt.ReadToEnd()
        Res.Close()
        Catch ex As Exception
            resData = ex.Message
        End Try

        ' Line breaks are stripped first so the markers are searched in one continuous string.
        buf = Replace(resData, vbCrLf, "")  'Added on Dec 20 2019

        'results of replace commnad contains ".... <insert></insert> ....." if sucssessful
        'results of replace commnad contains ".... <insert></insert ....." if unsucssessful
        Dim s12_log As String = Replace(s12, "&Code=" + HRDLOGnet_UploadCode, "&Code=***")
        ' Success needs both "<insert>" and the whole "</insert>". With no "<insert>" at all, the
        ' label is not changed and nothing is logged.
        If InStr(buf, "<insert>") > 0 Then
            If InStr(buf, "</insert>") > 0 Then
                Form1.Label8.Text = "OK"
                Form1.Label8.ForeColor = Color.Blue
                Form1.Label8.Refresh()
                ' Appends the masked request, so the upload code never reaches the log file.
                FileOpen(fileNo2, strPath & "send_to_HRDLOGne.adi", OpenMode.Append)
                PrintLine(fileNo2, s12_log)
                FileClose(fileNo2)
            Else
                Form1.Label8.Text = "NG"
                Form1.Label8.ForeColor = Color.Red
                Form1.Label8.Refresh()
                FileOpen(fileNo2, strPath & "not_send_to_HRDLOGne.adi", OpenMode.Append)
                PrintLine(fileNo2, s12_log)
                FileClose(fileNo2)
            End If
        End If

    End Sub


End Module
