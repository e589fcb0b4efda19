' Posts a fixed QSO record in ADIF form to the QRZ.com Logbook API and shows the latest entries of
' local logs on the form's labels. Button1 and Button3 each build the record, put the key field
' and ACTION=INSERT in front of it, and POST the result form-encoded to the same endpoint. Button1
' also writes the reply or error text to QRZcomLogbook_error.txt under strPath. Button2, Button4
' and Button5 hand off to helpers, and each helper calls ini_read before it uses path fields such
' as hamlog_hdb_dir, mshv_log_path or strPath. The helpers also fill shared fields such as
' mshv_flag, last_qso_data_adif and mode_adi.
Imports System.Net
Imports System.IO
Imports System.Text

Public Class Form13
    ''' <summary>
    ''' These public fields are reassigned by Button1 and Button3 before each upload, and the
    ''' station_callsign length is taken from the callsign at send time.
    ''' </summary>
    Public QRZcomLogbook_API_key As String = "YOUR_API_KEY"
    Public QRZcomLogbook_callsign As String = "evvotec"

    Private strUrl As String
    Private postData As String

    Private Sub Form13_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = "QRZ.com Logbook へのリアルタイムアップロード"
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' QRZ.com Logbook へのリアルタイムアップロード
        QRZcomLogbook_API_key = "KEY=YOUR_API_KEY_2"
        ' The key value already carries its "KEY=" name, so appending "&" below makes it the first
        ' form field.
        QRZcomLogbook_callsign = "MIVEBEX"
        Dim buf As String

        Try
            ' Avoid Expect:100 error
            ServicePointManager.Expect100Continue = False

            ' Create webRequest
            Dim webReq As HttpWebRequest = CType(HttpWebRequest.Create("https://logbook.qrz.com/api"), HttpWebRequest)

            ' Create POST data and convert it to a byte array.
            Dim callsign = "callsign=" & QRZcomLogbook_callsign & "&"
            Dim API_key As String = QRZcomLogbook_API_key & "&"
            ' Each ADIF field is <name:length>value, and the length must match the value's
            ' characters, so <freq:6>18.100 counts the six characters of 18.100.
            tmp3 = "<band:3>17m <freq:6>18.100 <mode:3>FT8" & "<call:6>" & "EVVOTEC" & " " &
                "<qso_date:8>20201004 "
            ' The length is computed with Len, so a seven-character callsign gives
            ' <station_callsign:7>.
            tmp3 += "<station_callsign:" & Len(QRZcomLogbook_callsign).ToString & ">" & QRZcomLogbook_callsign & " "
            tmp3 += " <time_on:4>0607" & " <rst_sent:3>-24" & " <rst_rcvd:3>-24" & " <my_gridsquare:6>PM00aa" & " <eor>"

            ' The body takes the form KEY=...&ACTION=INSERT&ADIF=<record><eor>, followed by a
            ' CRLF.
            send2ClubLog.PostDataADIF = "ACTION=INSERT&ADIF=" & tmp3
            postData = API_key & send2ClubLog.PostDataADIF & vbCrLf
            Dim binaryData As Byte() = Encoding.ASCII.GetBytes(postData)

            ' Set the content type of the data being posted.
            webReq.Method = "POST"
            webReq.ContentType = "application/x-www-form-urlencoded"
            ' ContentLength comes from the encoded bytes, and ASCII gives one byte per character,
            ' so it matches what is written below.
            webReq.ContentLength = binaryData.Length

            ' Write the data to be posted to the Request stream.
            Using postStream As Stream = webReq.GetRequestStream()
                postStream.Write(binaryData, 0, binaryData.Length)
            End Using

            ' Get response
            Dim httpResponse As HttpWebResponse = CType(webReq.GetResponse(), HttpWebResponse)
            ' The whole reply is read as one string and kept in buf for the file write.
            Dim result = New StreamReader(httpResponse.GetResponseStream()).ReadToEnd()
            buf = result.ToString
            httpResponse.Close()

            ' Close
            webReq = Nothing
            httpResponse = Nothing
            result = Nothing

            postData = ""

        Catch ex As Exception
            buf = ex.Message
        End Try

        ' OpenMode.Output replaces the file on each click, so only the latest reply or error
        ' message is kept.
        FileOpen(fileNo20, strPath & "QRZcomLogbook_error.txt", OpenMode.Output)
        PrintLine(fileNo20, buf.ToString)
        FileClose(fileNo20)

    End Sub

    ''' <summary>
    ''' This sends a second record with UTF-8 encoding and a cookie container, and it uses whatever
    ''' callsign the field last held, which may be the one Button1 set.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' QRZ.com Logbook へのリアルタイムアップロード
        QRZcomLogbook_API_key = "KEY=YOUR_API_KEY"

        ' Avoid Expect:100 error
        ServicePointManager.Expect100Continue = False

        ' Create webRequest
        Dim webReq As HttpWebRequest = CType(HttpWebRequest.Create("https://logbook.qrz.com/api"), HttpWebRequest)

        ' Create POST data and convert it to a byte array.
        Dim callsign = "callsign=" & QRZcomLogbook_callsign & "&"
        Dim API_key As String = QRZcomLogbook_API_key & "&"
        ' No spaces separate these fields, so the length counts alone mark where each value ends.
        tmp3 = "<band:3>17m" & "<mode:3>FT8" & "<call:5>TO7DL" & "<qso_date:8>20200313"
        tmp3 += "<station_callsign:" & Len(QRZcomLogbook_callsign).ToString & ">" & QRZcomLogbook_callsign & " "
        tmp3 += "<time_on:4>0607" & "<eor>"
        send2ClubLog.PostDataADIF = "ACTION=INSERT&ADIF=" & tmp3
        Dim url As String
        Dim sendData As String = API_key & send2ClubLog.PostDataADIF
        'Cookie
        Dim objCC As New CookieContainer()
        Dim enc As New UTF8Encoding()
        Dim binaryData As Byte() = enc.GetBytes(sendData)

        'Create request
        url = "https://logbook.qrz.com/api"
        Dim req As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
        'Method
        req.Method = "POST"
        'Keep Login session
        req.KeepAlive = True
        ' Cookies from the reply are added back to objCC below, but objCC is local, so they last
        ' only for this click.
        req.CookieContainer = objCC
        'Content-Type header
        req.ContentType = "application/x-www-form-urlencoded"
        'Referer
        req.Referer = url
        'Content-Length header
        req.ContentLength = binaryData.Length
        'Write data
        Try
        Dim reqStream As Stream = req.GetRequestStream()
        reqStream.Write(binaryData, 0, binaryData.Length)
        reqStream.Close()

        Dim res As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)

        'Cookie
        objCC.Add(res.Cookies)

        'Get response
        Dim resStream As StreamReader =
            New StreamReader(res.GetResponseStream())
        Dim responseData As String = resStream.ReadToEnd()
        res.Close()

        ' Line breaks are removed so the reply becomes a single line.
        buf = Replace(responseData, vbCrLf, "")
        Catch ex As Exception
            ' As in Button1, a failure leaves its message as the reply.
            buf = ex.Message
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Button2_1()
    End Sub
    Private Sub Button2_1()
        ' Counts the records through the dbf_ routines, then reopens the same directory through
        ' the DLL and reads the last record's fields.
        ini_read()
        SetDbsShare(1)
        sd = dbf_open(hamlog_hdb_dir, th)
        ' The last record's number equals the record count, so recno becomes the record read at
        ' Rno.
        recno = dbf_rcount(th)     ' レコード数の取得
        dbf_close(th)
        Label2.Text = recno.ToString
        Dim Array(17) As String
        Rno = recno
        SetDbsShare(1)
        InitHamlogDLL()
        sd = HamlogOpen(Th1, hamlog_hdb_dir, 0)
        rd = THW_read(Th1, Rno, 2)
        For i As Integer = 1 To 16
            ' Each field is copied through readbuffer, which holds up to 1000 characters, into
            ' slots 1 to 16 of Array.
            THWVB_ReadBuffer(readbuffer, 1000, Th1, i)
            tmp = readbuffer.ToString
            Array(i) = tmp
        Next
        ' Shows fields 1, 6 and 7 of the last record.
        Label3.Text = Array(1) & "," & Array(6) & "," & Array(7)
        ' Closes the log before DoneHamlogDLL releases the DLL, which reverses the order of setup.
        HamlogClose(Th1, 0)
        DoneHamlogDLL()
    End Sub
    Private Sub Button2_2()
        ini_read()
        ' Without an MSHV log there is nothing to show.
        If Not File.Exists(mshv_log_path) Then Exit Sub
        Dim fileLines As String()
        Dim lines As Integer
        fileLines = File.ReadAllLines(mshv_log_path, Encoding.Default)
        ' 配列のカウントを行数に代入
        lines = fileLines.Count
        ' The entry is taken four lines before the end, so a shorter file shows nothing.
        If lines < 4 Then Exit Sub
        mshv_flag = 1
        ' For a ten-line file, index 6 is taken as the entry and mshv_rec becomes 6.
        ft8_str_last = fileLines(lines - 4)
        last_qso_data_adif = ft8_str_last
        ft8_str_last_mshv = ft8_str_last
        mshv_rec = lines - 4
        Dim objReader As New System.IO.StreamReader(mshv_log_path, System.Text.Encoding.Default)
        ' Only the first line is read here, and the second ';' field of it, with any ']' removed,
        ' goes to Label4, so a line "a;b]" shows "b".
        tmp = objReader.ReadLine()
        Dim dlmtr(0) As String
        dlmtr(0) = ";"
        Dim strs As String() = tmp.Split(dlmtr, StringSplitOptions.None)
        tmp1 = Replace(strs(1), "]", "")
        objReader.Close()
        Label4.Text = tmp1 & "  :  " & mshv_rec
        Dim strs2 As String(), dlmtr2 As String()
        dlmtr2 = {";"}
        ' The chosen entry is split on ';', and fields 4, 5 and 9 are used below.
        strs2 = ft8_str_last.Split(dlmtr2, StringSplitOptions.None)
        ' Field 5 holds a numeric mode code, and any code not listed leaves mode_adi empty.
        Select Case strs2(5)
            Case "17" : mode_adi = "MSK144"
            Case "23" : mode_adi = "MSKMS"
            Case "10" : mode_adi = "JTMS"
            Case "11" : mode_adi = "FSK441"
            Case "15" : mode_adi = "FSK315"
            Case "12" : mode_adi = "ISCAT-A"
            Case "13" : mode_adi = "ISCAT-B"
            Case "14" : mode_adi = "JT6M"
            Case "24" : mode_adi = "FT4"
            Case "22" : mode_adi = "FT8"
            Case "18" : mode_adi = "JT65A"
            Case "19" : mode_adi = "JT65B"
            Case "20" : mode_adi = "JT65C"
            Case "21" : mode_adi = "PI4"
            Case Else : mode_adi = ""
        End Select
        Label5.Text = strs2(4) & "," & mode_adi & "," & strs2(9)
    End Sub

    Private Sub Button2_3()
        ini_read()
        Dim fileLines As String()
        Dim lines As Integer
        ' The line count of the CSV under strPath goes to Label7.
        fileLines = File.ReadAllLines(strPath & "digi2thw_log_tmp.csv", Encoding.Default)
        ' 配列のカウントを行数に代入
        lines = fileLines.Count
        Label7.Text = lines.ToString

        ' An empty file has no last line to show.
        If lines > 0 Then Label9.Text = fileLines(lines - 1)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Button4 and Button5 only route to the helpers for the two logs.
        Button2_2()
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Button2_3()
    End Sub


End Class
