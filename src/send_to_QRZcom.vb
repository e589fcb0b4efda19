Module send_to_QRZcom
    Sub send_to_QRZcomLogbook_sub()
        Dim s2, resText1 As String
        Try
            ' This stops .NET from sending "Expect: 100-continue" and waiting for the server
            ' before the body.
            Net.ServicePointManager.Expect100Continue = False
            Dim request As Net.HttpWebRequest = Net.WebRequest.Create("https://logbook.qrz.com/api")
            ' The key and the record are URL-encoded, so "&" or "+" in them reaches the server as it is.
            Dim param As String = "KEY=" & Uri.EscapeDataString(QRZcomLogbook_API_key) & "&"
            PostDataADIF = "ACTION=INSERT&ADIF=" + Uri.EscapeDataString(last_qso_data_adif)
            s2 = param + PostDataADIF + vbCrLf
            ' ASCII encoding turns any non-ASCII character in the record into "?".
            Dim bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(s2)
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = bytes.Length
            ''Push To Site
            Using requestStream As IO.Stream = request.GetRequestStream()
                requestStream.Write(bytes, 0, bytes.Length)
            End Using
            ''Read Response
            Dim response As Net.HttpWebResponse = request.GetResponse()
            Dim responseString As String = New IO.StreamReader(response.GetResponseStream()).ReadToEnd()
            resText1 = responseString.ToString
            response.Close()
            request = Nothing        'this part added on Aug 25 2023
            response = Nothing
            responseString = Nothing
            s2 = ""
        Catch ex As Exception
            ' A failed request is reported as a failed reply below.
            resText1 = "STATUS=FAIL " & ex.Message
        End Try

        ' The dialog and the error file appear only when the text contains "STATUS=". Each time,
        ' the file is overwritten with the latest reply.
        If InStr(resText1, "STATUS=") > 0 Then 'Modified on Jan 26 2020
            tmp2 = "QRZ.com Logbook 自動転送に失敗しました。" + vbCrLf
            tmp2 = tmp2 + vbCrLf
            tmp2 = tmp2 + resText1.ToString + vbCrLf
            tmp2 = tmp2 + vbCrLf
            tmp2 = tmp2 + strPath + "QRZcomLogbook_error.txt　を" + vbCrLf
            tmp2 = tmp2 + "メールで author@mail.example 宛に連絡下さい。" + vbCrLf
            MsgBox(tmp2)  'Added before deleting send2ClubLog.logapi_sub on Apr 12 2023
            FileOpen(fileNo12, strPath + "QRZcomLogbook_error.txt", OpenMode.Output)  'Added on Apr 1 2023
            PrintLine(fileNo12, "メールで author@mail.example 宛に連絡下さい。")
            PrintLine(fileNo12, resText1.ToString)
            FileClose(fileNo12)
        End If
    End Sub
End Module
