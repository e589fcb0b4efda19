''' <summary>
''' Hands the latest QSO record, held as ADIF text in last_qso_data_adif, to an external program,
''' and can rewrite that record first. send_to_LoTW_sub writes the record to send2LoTW.adi, runs the
''' program at tqslPath on that file through the command shell, and logs the program's error output
''' together with the record. timeoff_to_timon_sub replaces last_qso_data_adif with a shorter record
''' whose on and off times are swapped, so calling it before send_to_LoTW_sub changes what is handed
''' over.
''' </summary>
Module send_to_LoTW
    Public filePathAdidata As String
    Public tqslPath As String
    Private resText As String
    Public auto_sent_to_LoTW As String

    Sub send_to_LoTW_sub()
        filePathAdidata = strPath & "send2LoTW.adi"
        ' Output mode replaces the file, so it holds only the current record each time.
        FileOpen(fileNo5, filePathAdidata, OpenMode.Output)
        PrintLine(fileNo5, last_qso_data_adif)
        FileClose(fileNo5)

        fileName = strPath & "send2LoTW_results.txt"
        ' fileNo2 stays open while the tool runs and is closed only after the log lines are
        ' written; send2HRDLOGnet uses the same file number, so it must not be open there when
        ' this runs.
        FileOpen(fileNo2, fileName, OpenMode.Output)

        'Create Process instance `proc`
        Dim proc As New Process
        'Set FileName parametar to `ComSpec` environment variable
        proc.StartInfo.FileName = Environment.GetEnvironmentVariable("ComSpec")
        'Use some parametars before executing the Command
        proc.StartInfo.UseShellExecute = False
        proc.StartInfo.RedirectStandardOutput = True
        proc.StartInfo.RedirectStandardInput = True
        proc.StartInfo.RedirectStandardError = True
        proc.StartInfo.CreateNoWindow = True

        'Set Command parameters
        Dim cmd As String = " -d -u -a all -q "
        ' The paths are quoted so a folder name with spaces stays one argument. "/c" makes the shell
        ' exit when the tool finishes.
        proc.StartInfo.Arguments = "/c """ + tqslPath + """" + cmd + """" + filePathAdidata + """"
        'Start the Process
        proc.Start()
        ' Both streams are read to the end before WaitForExit, so this call blocks until the tool
        ' finishes; only the error text is written to the log.
        Dim output As String = proc.StandardOutput.ReadToEnd
        Dim errOutput As String = proc.StandardError.ReadToEnd
        proc.WaitForExit()
        proc.Close()
        PrintLine(fileNo2, errOutput.ToString)
        PrintLine(fileNo2, "--------------------------------------------------------")
        PrintLine(fileNo2, "Using digi2thw.exe  ver " + ver + "  @EVVOTEC")
        PrintLine(fileNo2, "")
        PrintLine(fileNo2, last_qso_data_adif)
        FileClose(fileNo2)
    End Sub

    Public Sub timeoff_to_timon_sub()
        ' Clearing these first means a tag missing from this record gives an empty value instead
        ' of one left over from an earlier QSO.
        buf1 = last_qso_data_adif
        call_adi = ""
        band_adi = ""
        freq_adi = ""
        mode_adi = ""
        qslmsg_adi = ""
        comment_adi = ""
        band_adi = ""
        sent_adi = ""
        rcvd_adi = ""
        Dim ymd_adi1, hhmm_adi1, hhmm_adi2, ymd_adi2, hhmm_adi3, hhmm_adi4 As String

        Dim delim0(0) As String
        delim0(0) = "<"
        Dim linereadin As String = last_qso_data_adif
        ' Splitting on "<" gives one piece per tag, shaped "name:len>value". For "<call:6>JA1ABC
        ' <eor>" the pieces are "", "call:6>JA1ABC " and "eor>", so the upper bound is 2 and fp is
        ' 1. The loop then reads only the call piece, skipping the text before the first tag and
        ' the closing end-of-record tag.
        Dim delimwords0() As String = linereadin.Split(delim0, StringSplitOptions.None)
        fp = delimwords0.GetUpperBound(0) - 1
        For k As Integer = 1 To fp 'Read out all the letters in array
            buf = delimwords0(k)
            ' Matching runs on the upper-cased piece, so the stored values also come out in upper
            ' case.
            buf = buf.ToUpper

            Dim delim1(0) As String
            delim1(0) = ">"
            Dim buf0 As String = buf
            Dim delimwords1() As String = buf0.Split(delim1, StringSplitOptions.None)
            If InStr("<" & buf, "<call:") > 0 Or InStr("<" & buf, "<CALL:") > 0 Then
                ' The value is everything after ">" up to the next "<", including any trailing
                ' space.
                call_adi = delimwords1(1)
            ElseIf InStr("<" & buf, "<mode:") > 0 Or InStr("<" & buf, "<MODE:") > 0 Then
                mode_adi = delimwords1(1)
            ElseIf InStr("<" & buf, "<submode:") > 0 Or InStr("<" & buf, "<SUBMODE:") > 0 Then 'Added on May 15 2024
                submode_adi = delimwords1(1)
                sub_mode_flag = 1
            ElseIf InStr("<" & buf, "qso_date:8") > 0 Or InStr("<" & buf, "QSO_DATE:8") > 0 Then
                ymd_adi = delimwords1(1)
                ymd_adi1 = ymd_adi
            ElseIf InStr("<" & buf, "<time_on:4") > 0 Or InStr("<" & buf, "<TIME_ON:4") > 0 Then
                ' Times are told apart by their declared length of 4 or 6 digits, and each is kept
                ' in its own variable for the swap below.
                hhmm_adi = delimwords1(1)
                hhmm_adi1 = hhmm_adi
            ElseIf InStr("<" & buf, "<time_on:6") > 0 Or InStr("<" & buf, "<TIME_ON:6") > 0 Then
                hhmm_adi = delimwords1(1)
                hhmm_adi2 = hhmm_adi
            ElseIf InStr("<" & buf, "qso_date_off:8") > 0 Or InStr("<" & buf, "QSO_DATE_OFF:8") > 0 Then
                ymd_adi = delimwords1(1)
                ymd_adi2 = ymd_adi
            ElseIf InStr("<" & buf, "<time_off:4") > 0 Or InStr("<" & buf, "<TIME_OFF:4") > 0 Then
                hhmm_adi = delimwords1(1)
                hhmm_adi3 = hhmm_adi
            ElseIf InStr("<" & buf, "<time_off:6") > 0 Or InStr("<" & buf, "<TIME_OFF:6") > 0 Then
                hhmm_adi = delimwords1(1)
                hhmm_adi4 = hhmm_adi
            ElseIf InStr("<" & buf, "<band:") > 0 Or InStr("<" & buf, "<BAND:") > 0 Then
                band_adi = delimwords1(1)
            ElseIf InStr("<" & buf, "<freq:") > 0 Or InStr("<" & buf, "<FREQ:") > 0 Then
                freq_adi = delimwords1(1)
            ElseIf InStr("<" & buf, "<rst_sent:") > 0 Or InStr("<" & buf, "<RST_SENT:") > 0 Then
                sent_adi = delimwords1(1)
            ElseIf InStr("<" & buf, "<rst_rcvd:") > 0 Or InStr("<" & buf, "<RST_RCVD:") > 0 Then
                rcvd_adi = delimwords1(1)
            ElseIf InStr("<" & buf, "<tx_pwr:") > 0 Or InStr("<" & buf, "<TX_PWR:") > 0 Then
                tx_pwr_adi = delimwords1(1)
            ElseIf InStr("<" & buf, "<name:") > 0 Or InStr("<" & buf, "<NAME:") > 0 Then
                name_adi = delimwords1(1)
            ElseIf InStr("<" & buf, "<gridsquare:") > 0 Or InStr("<" & buf, "<GRIDSQUARE:") > 0 Then
                gl_adi = delimwords1(1)
            ElseIf InStr("<" & buf, "<comment:") > 0 Or InStr("<" & buf, "<COMMENT:") > 0 Then
                comment_adi = delimwords1(1)
            End If
        Next k
        ' The length counts the value as stored, trailing space included, so "JA1ABC " gives
        ' <call:7>.
        CALL_a = "<call:" + Len(call_adi).ToString + ">" + call_adi + " "
        ' On and off values change places here. The start uses the off date and the off time, and
        ' the end uses the original date and the start time. A record without an off date or time
        ' uses its start ones, and a 4-digit time gets "00" seconds.
        QSO_DATE_a = "<qso_date:8>" + If(ymd_adi2, ymd_adi1) + " "
        ' Example: time_on:4 1230 and time_off:4 1245 on one date give time_on 124500 and time_off
        ' 123000. A 6-digit time already fills all six characters, so Left drops the added "00".
        TIME_ON_a = "<time_on:6>" + Left(Trim(If(If(hhmm_adi4, hhmm_adi3), If(hhmm_adi2, hhmm_adi1))) + "00", 6) + "  <qso_date_off:8>" + ymd_adi1 + " <time_off:6>" + Left(Trim(If(hhmm_adi2, hhmm_adi1)) + "00", 6) + " "
        BAND_a = "<band:" + Len(band_adi).ToString + ">" + band_adi + " "
        FREQ_a = "<freq:" + Len(freq_adi).ToString + ">" + freq_adi + " "
        MODE_a = "<mode:" + Len(mode_adi).ToString + ">" + mode_adi + " "
        RST_SENT_a = "<rst_sent:" + Len(sent_adi).ToString + ">" + sent_adi + " "
        RST_RCVD_a = "<rst_rcvd:" + Len(rcvd_adi).ToString + ">" + rcvd_adi + " "
        adif_tmp1 = CALL_a + QSO_DATE_a + TIME_ON_a + BAND_a + FREQ_a + MODE_a
        adif_tmp2 = RST_SENT_a + RST_RCVD_a + "<EOR>"
        ' The rebuilt record keeps only call, date, times, band, frequency, mode and both reports;
        ' submode, power, name, grid and comment are parsed into their globals but not written
        ' back.
        last_qso_data_adif = adif_tmp1 + adif_tmp2
    End Sub
End Module
