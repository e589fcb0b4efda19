''' <summary>
''' Converts QSO records from a semicolon-separated log into date, time, call, grid, frequency, mode
''' and report values. read_1st_qso_log_mshv_sub streams every record of the file at use_log_path
''' into a comma-separated temporary file under strPath. read_mshv_sub parses only the line in
''' adif_last_str into shared fields for the latest contact. read_mshv_sub_ instead reads
''' adif_sub_str as "&lt;tag:len&gt;value" text, and the other two leave that variable holding the
''' last record they accepted. All three write module-level variables declared elsewhere, so each
''' call overwrites what the previous one left.
''' </summary>
Module MSHV
    ''' <summary>
    ''' Field positions used here and in read_mshv_sub are: 2 the date as eight digits, 3 the time
    ''' as four digits, 4 the call, 5 a mode code, 6 and 7 the reports, 8 the grid and 10 the
    ''' frequency. Each call rebuilds the temporary file from the whole log.
    ''' </summary>
    Public Sub read_1st_qso_log_mshv_sub()

        ' The trace goes to fileNo40, which must already be open whenever error_log_flag is 1.
        if error_log_flag = 1 then PrintLine(fileNo40,"Private Sub read_1st_qso_log_mshv_sub()")


        fileName3 = strPath & "digi2thw_log_tmp.csv"
        ' OpenMode.Output creates or truncates the file, so it holds only the rows of this pass;
        ' fileNo3 must not already be open.
        FileOpen(fileNo3, fileName3, OpenMode.Output, OpenAccess.Default)

        Dim rd As New System.IO.StreamReader(use_log_path, System.Text.Encoding.Default)
        Do Until rd.Peek() = -1

            tmp = rd.ReadLine()

            ' The flags are reset for every line so that a marker on one line does not suppress
            ' the next.
            fp1 = 0 : fp2 = 0 : fp3 = 0 : fp4 = 0
            ' A line containing any of these four markers is skipped even when it has enough
            ' fields.
            If InStr(tmp, "[QSORecords;", CompareMethod.Binary) > 0 Then fp1 = 1
            If InStr(tmp, "[END; LOG FILE", CompareMethod.Binary) > 0 Then fp2 = 1
            If InStr(tmp, "default_w", CompareMethod.Binary) > 0 Then fp3 = 1
            If InStr(tmp, "default_h", CompareMethod.Binary) > 0 Then fp4 = 1
            ' A record has at least eleven fields; blank and shorter lines are passed over.
            If fp1 + fp2 + fp3 + fp4 = 0 And UBound(tmp.Split(";"c)) >= 10 Then

                ' After the loop this holds the last accepted record, which read_mshv_sub_ later
                ' splits.
                adif_sub_str = tmp

                Dim vdp As String = tmp
                Dim sp() As String = vdp.Split(";")

                ' The eight-digit date splits into the first four, the next two and the last two
                ' digits, which are then joined with hyphens.
                tmp1 = Microsoft.VisualBasic.Left(sp(2), 4)
                tmp2 = Microsoft.VisualBasic.Mid(sp(2), 5, 2)
                tmp3 = Microsoft.VisualBasic.Right(sp(2), 2)
                ymd_adi = tmp1 & "-" & tmp2 & "-" & tmp3

                ' A time of "0930" becomes "09:30".
                buf1 = Microsoft.VisualBasic.Left(sp(3), 2)
                buf2 = Microsoft.VisualBasic.Right(sp(3), 2)
                hhmm_adi = buf1 & ":" & buf2

                tmp4 = sp(10)

                Dim vdp1 As String = sp(10)
                ' Val reads the leading number, and assigning it to a Long rounds it to a whole
                ' number. Dividing by 1000 then turns 144360 into 144.36 and 144000 into 144.
                Dim freq_adi1 As Long = Val(sp(10))
                Dim freq_adi2 As Single = freq_adi1 / 1000
                Dim tmp_str As String = freq_adi2.ToString(Globalization.CultureInfo.InvariantCulture)
                ' A whole number of MHz has no fractional part, and gets ".000".
                Dim sp2() As String = tmp_str.Split(".")
                ' A value of 144.36 stays "144.36" with no padding, while 144 becomes "144.000".
                freq_adi = sp2(0) & "." & If(sp2.Length > 1, sp2(1), "000")


                ' An unlisted code leaves mode_adi empty.
                Select Case sp(5)
                    ' Codes are compared as exact text, so " 22" or "022" falls through to the
                    ' empty mode.
                    Case "17" '//MSK144
                        mode_adi = "MSK144"
                    Case "23" '//MSKMS
                        mode_adi = "MSKMS"
                    Case "10" '//JTMS
                        mode_adi = "JTMS"
                    Case "11" '//FSK441
                        mode_adi = "FSK441"
                    Case "15" '//FSK315
                        mode_adi = "FSK315"
                    Case "12" '//ISCAT-A
                        mode_adi = "ISCAT-A"
                    Case "13" '//ISCAT-B
                        mode_adi = "ISCAT-B"
                    Case "14" '//JT6M
                        mode_adi = "JT6M"
                    Case "24" '//FT4
                        mode_adi = "FT4"
                    Case "22" '//FT8
                        mode_adi = "FT8"
                    Case "18" '//JT65A
                        mode_adi = "JT65A"
                    Case "19" '//JT65B
                        mode_adi = "JT65B"
                    Case "20" '//JT65C
                        mode_adi = "JT65C"
                    Case "21" '//PI4
                        mode_adi = "PI4"
                    Case Else
                        mode_adi = ""
                End Select


                ' The row is date, time, call, grid, frequency, mode, the two reports and a fixed
                ' tag. Fields are joined without quoting, so a comma inside any one of them would
                ' shift the later columns.
                bbuf = Trim(ymd_adi) & ","
                bbuf = bbuf & Trim(hhmm_adi) & ","
                bbuf = bbuf & Trim(sp(4)) & "," '自局コール
                bbuf = bbuf & Trim(sp(8)) & ","  '自局グリッド
                bbuf = bbuf & Trim(freq_adi) & ","  '周波数
                bbuf = bbuf & Trim(mode_adi) & ","  'モード
                bbuf = bbuf & Trim(sp(6)) & ","
                bbuf = bbuf & Trim(sp(7)) & ","
                ' Every row ends with this constant as its ninth column.
                bbuf = bbuf & "JS" '**Ver2.5.4.0追加**
                '***ある設定において、例えば「Webで送信を無効」とした場合、MSHVログがクリアされることがある
                PrintLine(fileNo3, bbuf)
            End If
        Loop

        rd.Close()

        ' Closing flushes the buffered rows, so the temporary file is complete only after this
        ' call.
        FileClose(fileNo3)


    End Sub


    ''' <summary>
    ''' Parses only the latest log line into the shared fields, using the same layout as the CSV
    ''' reader. A marker line or a line of fewer than eleven fields leaves the previous values in
    ''' place.
    ''' </summary>
    Public Sub read_mshv_sub()

        ' This traces mshv_sub_str, while the parse below reads adif_last_str.
        if error_log_flag = 1 then
            PrintLine(fileNo40,"          read_mshv_sub()")
            PrintLine(fileNo40, "                " & mshv_sub_str)
        end if

        ' adif_last_str is set elsewhere and must hold a single log line.
        tmp = adif_last_str
        Dim sp1() As String = tmp.Split(";")
        fp = UBound(sp1) - 1
        ' The submode state is cleared before the record check, so even a rejected line drops a
        ' submode left by an earlier read_mshv_sub_ call.
        sub_mode_flag = 0
        submode_adi = ""

        fp1 = 0 : fp2 = 0 : fp3 = 0 : fp4 = 0
        If InStr(tmp, "[QSORecords;", CompareMethod.Binary) > 0 Then fp1 = 1
        If InStr(tmp, "[END; LOG FILE", CompareMethod.Binary) > 0 Then fp2 = 1
        If InStr(tmp, "default_w", CompareMethod.Binary) > 0 Then fp3 = 1
        If InStr(tmp, "default_h", CompareMethod.Binary) > 0 Then fp4 = 1
        ' This is the same acceptance test as in the file reader: no marker and at least eleven
        ' fields.
        If fp1 + fp2 + fp3 + fp4 = 0 And UBound(sp1) >= 10 Then

            ' read_mshv_sub_ later splits this value.
            adif_sub_str = tmp

            Dim vdp As String = tmp
            Dim sp() As String = vdp.Split(";")

            ' Date, time, frequency and mode are derived exactly as in read_1st_qso_log_mshv_sub.
            tmp1 = Microsoft.VisualBasic.Left(sp(2), 4)
            tmp2 = Microsoft.VisualBasic.Mid(sp(2), 5, 2)
            tmp3 = Microsoft.VisualBasic.Right(sp(2), 2)
            ymd_adi = tmp1 & "-" & tmp2 & "-" & tmp3

            buf1 = Microsoft.VisualBasic.Left(sp(3), 2)
            buf2 = Microsoft.VisualBasic.Right(sp(3), 2)
            hhmm_adi = buf1 & ":" & buf2

            tmp4 = sp(10)

            Dim vdp1 As String = sp(10)
            Dim freq_adi1 As Long = Val(sp(10))
            Dim freq_adi2 As Single = freq_adi1 / 1000
            Dim tmp_str As String = freq_adi2.ToString(Globalization.CultureInfo.InvariantCulture)
            Dim sp2() As String = tmp_str.Split(".")
            freq_adi = sp2(0) & "." & If(sp2.Length > 1, sp2(1), "000")


            Select Case sp(5)
                Case "17" '//MSK144
                    mode_adi = "MSK144"
                Case "23" '//MSKMS
                    mode_adi = "MSKMS"
                Case "10" '//JTMS
                    mode_adi = "JTMS"
                Case "11" '//FSK441
                    mode_adi = "FSK441"
                Case "15" '//FSK315
                    mode_adi = "FSK315"
                Case "12" '//ISCAT-A
                    mode_adi = "ISCAT-A"
                Case "13" '//ISCAT-B
                    mode_adi = "ISCAT-B"
                Case "14" '//JT6M
                    mode_adi = "JT6M"
                Case "24" '//FT4
                    mode_adi = "FT4"
                Case "22" '//FT8
                    mode_adi = "FT8"
                Case "18" '//JT65A
                    mode_adi = "JT65A"
                Case "19" '//JT65B
                    mode_adi = "JT65B"
                Case "20" '//JT65C
                    mode_adi = "JT65C"
                Case "21" '//PI4
                    mode_adi = "PI4"
                Case Else
                    mode_adi = ""
            End Select


            ' Band, power, name and comment are not set here and keep whatever an earlier parse
            ' left in them.
            call_adi = Trim(sp(4))
            gl_adi = Trim(sp(8)) 'ローカルグリッドロケーター
            mode_adi = Trim(mode_adi)
            sent_adi = Trim(sp(6))
            rcvd_adi = Trim(sp(7))

            ' log_type changes only when the line is accepted.
            log_type = "MSHV" '*** Ver2.5.3.0修正

        End If
    End Sub


    ''' <summary>
    ''' Parses adif_sub_str as "&lt;tag:len&gt;value" fields. For example, "&lt;mode:3&gt;FT8 "
    ''' splits on "&lt;" into "mode:3&gt;FT8 ", is uppercased, and then splits on "&gt;" to give the
    ''' value "FT8 ". The length is never used, so each value keeps any trailing spaces and comes
    ''' out uppercased.
    ''' </summary>
    Public Sub read_mshv_sub_()

        'ローカルグリッドロケーターまで返送

        if error_log_flag = 1 then
            PrintLine(fileNo40,"          read_mshv_sub()")
            PrintLine(fileNo40, "                " & mshv_sub_str)
        end if

        Dim sp1() As String = adif_sub_str.Split("<")
        ' The loop runs from 1 to UBound - 1. It skips the text before the first "<" and also the
        ' last piece, so a field placed last in the string is not read.
        fp = UBound(sp1) - 1

        sub_mode_flag = 0
        submode_adi = ""

        For i As Integer = 1 To fp
            buf = sp1(i)
            ' After uppercasing, only the uppercase alternative in each test can match, so tags
            ' are matched whatever their case in the source.
            buf = buf.ToUpper()
            ' A piece with no ">" leaves sp_tmp with one element, and reading sp_tmp(1) then
            ' throws.
            Dim sp_tmp() As String = buf.Split(">")
            ' Branches are tested in order, and only the first match for each piece is used.
            If InStr("<" & buf, "<call:") > 0 Or InStr("<" & buf, "<CALL:") > 0 Then
                call_adi = sp_tmp(1)
            ElseIf InStr("<" & buf, "<mode:") > 0 Or InStr("<" & buf, "<MODE:") > 0 Then
                mode_adi = sp_tmp(1)
            ElseIf InStr("<" & buf, "<submode:") > 0 Or InStr("<" & buf, "<SUBMODE:") > 0 Then
                submode_adi = sp_tmp(1)
                sub_mode_flag = 1
            ElseIf InStr("<" & buf, "qso_date:8") > 0 Or InStr("<" & buf, "QSO_DATE:8") > 0 Then
                ' The date is kept as its raw eight digits, without the hyphens the semicolon
                ' parsers add.
                ymd_adi = sp_tmp(1)
            ElseIf InStr("<" & buf, "<time_on:4") > 0 Or InStr("<" & buf, "<TIME_ON:4") > 0 Then
                ' Both "093015" and "0930" give "0930", with no colon.
                hhmm_adi = Microsoft.VisualBasic.Left(sp_tmp(1), 4)
            ElseIf InStr("<" & buf, "<time_on:6") > 0 Or InStr("<" & buf, "<TIME_ON:6") > 0 Then
                hhmm_adi = Microsoft.VisualBasic.Left(sp_tmp(1), 4)
            ElseIf InStr("<" & buf, "qso_date_off:8") > 0 Or InStr("<" & buf, "QSO_DATE_OFF:8") > 0 Then
                ' Both date tags write ymd_adi, so whichever appears later in the record wins; the
                ' time tags share hhmm_adi in the same way.
                ymd_adi = sp_tmp(1)
            ElseIf InStr("<" & buf, "<time_off:6") > 0 Or InStr("<" & buf, "<TIME_OFF:6") > 0 Then
                hhmm_adi = Microsoft.VisualBasic.Left(sp_tmp(1), 4)
            ElseIf InStr("<" & buf, "<band:") > 0 Or InStr("<" & buf, "<BAND:") > 0 Then
                band_adi = sp_tmp(1)
            ElseIf InStr("<" & buf, "<freq:") > 0 Or InStr("<" & buf, "<FREQ:") > 0 Then
                freq_adi = sp_tmp(1)
            ElseIf InStr("<" & buf, "<rst_sent:") > 0 Or InStr("<" & buf, "<RST_SENT:") > 0 Then
                sent_adi = sp_tmp(1)
            ElseIf InStr("<" & buf, "<rst_rcvd:") > 0 Or InStr("<" & buf, "<RST_RCVD:") > 0 Then
                rcvd_adi = sp_tmp(1)
            ElseIf InStr("<" & buf, "<tx_pwr:") > 0 Or InStr("<" & buf, "<TX_PWR:") > 0 Then
                tx_pwr_adi = sp_tmp(1)
            ElseIf InStr("<" & buf, "<name:") > 0 Or InStr("<" & buf, "<NAME:") > 0 Then
                name_adi = sp_tmp(1)
            ElseIf InStr("<" & buf, "<gridsquare:") > 0 Or InStr("<" & buf, "<GRIDSQUARE:") > 0 Then
                gl_adi = sp_tmp(1)   'ローカルグリッドロケーター
            ElseIf InStr("<" & buf, "<comment:") > 0 Or InStr("<" & buf, "<COMMENT:") > 0 Then
                comment_adi = sp_tmp(1)

            End If

        Next i

        ' When a record has both tags, mode_adi ends up holding the submode value instead of the
        ' mode.
        If sub_mode_flag = 1 Then
            mode_adi = submode_adi '' ***サブモード対応 =A= Ver1.9.6H
        End If

    End Sub


End Module
