' Reads QSO records in ADIF form, either from a string or from JTAlert's lastqso.adi, turns them
' into a comma-separated last-QSO line, and passes the contact to a Hamlog Handy Database and to
' the optional online logs. Timer8 drives add_adif_to_Hamlog_Timer8_sub, which picks a parser by
' the MSHV and JTAlert flags, reformats the date and time, builds last_qso_data_csv, shows it,
' then appends to Hamlog and runs each enabled upload before clearing the shared strings. The
' parsers pass results through form-level fields such as call_adi and ymd_adi rather than return
' values, so a field missing from a record keeps its previous value. check_log_adif_sub scans an
' ADIF file for lines without a CALL tag and writes diagnostics to the log opened as fileNo40.
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in one of two modes keyed on error_log_flag. When the flag is already 1 it only writes
    ''' a header and the file name to the fileNo40 log. Otherwise it scans fileName5 and reports
    ''' every line that has no CALL tag in either case, except the line holding the WSJT-X header
    ''' end. The message box appears once for each such line, and afterwards error_log_flag is set
    ''' to 1, so the next call takes the logging branch.
    ''' </summary>
    Private Sub check_log_adif_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "")
            PrintLine(fileNo40, "    Private Sub check_log_adif_sub()")
            PrintLine(fileNo40, "      fileName5 : " & fileName5)
        Else
            Dim SR As System.IO.StreamReader
            SR = New System.IO.StreamReader(fileName5, System.Text.Encoding.Default)

            ' Peek returns -1 at end of stream; an empty file runs no iterations, but the flag is
            ' still set to 1 below.
            Do Until SR.Peek = -1
                tmp = SR.ReadLine

                If InStr(tmp, "WSJT-X ADIF Export<eoh>") = 0 Then

                    If InStr(tmp, "<call:") = 0 And InStr(tmp, "<CALL:") = 0 Then
                        PrintLine(fileNo40, "     " & tmp)
                        PrintLine(fileNo40, "     <call: が含まれていない行です")
                        MessageBox.Show("エラー対処が出来なくて問題解決しなければ　" & strPath & "error_digi2thw.log をメールで送って下さい。")
                    End If

                End If

            Loop

            error_log_flag = 1
            SR.Close()
        End If

    End Sub

    ''' <summary>
    ''' Parses JTAlert's lastqso.adi, found in the HamApps folder for QRZcom_ID, into the shared
    ''' *_adi fields and the *_from_JTAlert fields. Only lines containing the exact uppercase
    ''' "&lt;EOR&gt;" are parsed, and each one overwrites the fields, so when there are several
    ''' records the last one wins. If the file is missing nothing is read.
    ''' </summary>
    Private Sub read_adif_sub_lastqso_adi()
        Dim SplitText() As String
        Dim SplitText1() As String

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "          read_adif_sub_lastqso_adi()")
            PrintLine(fileNo40, "                " & adif_sub_str)
        End If

        fileName4 = LocalApplicationData_path & "\HamApps\" & QRZcom_ID & "\logs\lastqso.adi"

        ' Cleared first so that Label10 shows no name or QTH from an earlier contact when the file
        ' or those fields are absent.
        call_from_JTAlert = ""
        qth_from_JTAlert = ""
        name_from_JTAlert = ""

        If System.IO.File.Exists(fileName4) = True Then
            'テキストファイル　読込み
            Dim RE As System.IO.StreamReader
            RE = New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)

            Do Until RE.Peek = -1
                tmp = RE.ReadLine

                ' 行が「<EOR>」を含んでいれば
                If InStr(tmp, "<EOR>") > 0 Then
                    ' Example: "<CALL:5>JA1AB <MODE:3>FT8 <EOR>" splits into "", "CALL:5>JA1AB ",
                    ' "MODE:3>FT8 ", "EOR>"; the upper bound is 3 and fp is 2, so the loop covers
                    ' i = 1 to 2, skipping the leading text and the EOR element.
                    SplitText = tmp.Split("<")  '<　で要素を区切る　log4OM形式.......

                    fp = SplitText.GetUpperBound(0) - 1

                    sub_mode_flag = 0
                    submode_adi = ""

                    ' fpは末尾から２番目まで増加
                    For i As Integer = 1 To fp
                        ' Prepending "<" in the tests below anchors each pattern to the start of
                        ' the field name, so "<NAME:" does not match "MY_NAME:..."; the date tests
                        ' have no "<" and match anywhere in the element.
                        buf = SplitText(i)               ' log4OM形式.........buf = "CALL:6>..."

                        ' Because the element is uppercased, only the uppercase patterns can
                        ' match, and stored values such as calls, names and comments also come out
                        ' uppercase.
                        buf = buf.ToUpper
                        ' SplitText1(1) keeps the space before the next tag, for example "JA1AB ";
                        ' add_adif_to_Hamlog_Timer8_sub trims it later. A matched element must
                        ' contain ">", or the index 1 raises IndexOutOfRangeException.
                        SplitText1 = buf.Split(">")      ' SplitText1(0) = <call: SplitText1(1) = コールサイン

                        ' <call:か<CALL:が含まれている場合
                        If InStr("<" & buf, "<call:") > 0 Or InStr("<" & buf, "<CALL:") > 0 Then
                            ' SplitText1(1)には「交信した相手のコールサイン」が入る。
                            call_adi = SplitText1(1)

                        ElseIf InStr("<" & buf, "<mode:") > 0 Or InStr("<" & buf, "<MODE:") > 0 Then
                            mode_adi = SplitText1(1)

                        ElseIf InStr("<" & buf, "qso_date:8") > 0 Or InStr("<" & buf, "QSO_DATE:8") > 0 Then
                            ymd_adi = SplitText1(1)
                            ' SplitText1(1) = "20130612"
                            ' SplitText1(1)には「交信開始の年月日」が入っていて、ymd_adi = "20130612"

                        ElseIf InStr("<" & buf, "<time_on:4") > 0 Or InStr("<" & buf, "<TIME_ON:4") > 0 Then
                            ' Both the 4- and 6-digit time forms keep the first four characters,
                            ' so "123045" becomes "1230" and the seconds are dropped.
                            hhmm_adi = Microsoft.VisualBasic.Left(SplitText1(1), 4)
                            ' SplitText1(1) = "1200"
                            ' SplitText1(1)には「交信開始の時分」が入っていて、hh_adi = "12" , mm_adi = "00"

                        ElseIf InStr("<" & buf, "<time_on:6") > 0 Or InStr("<" & buf, "<TIME_ON:6") > 0 Then
                            hhmm_adi = Microsoft.VisualBasic.Left(SplitText1(1), 4)
                            ' SplitText1(1) = "1200"
                            ' SplitText1(1)には「交信開始の時分」が入っていて、hh_adi = "12" , mm_adi = "00"


                        ElseIf InStr("<" & buf, "qso_date_off:8") > 0 Or InStr("<" & buf, "QSO_DATE_OFF:8") > 0 Then
                            ' The OFF date and time fields write the same ymd_adi and hhmm_adi as
                            ' the start fields, so whichever comes later in the record wins;
                            ' TIME_ON 120000 followed by TIME_OFF 120215 leaves hhmm_adi "1202".
                            ymd_adi = SplitText1(1)
                        ElseIf InStr("<" & buf, "<time_off:6") > 0 Or InStr("<" & buf, "<TIME_OFF:6") > 0 Then
                            hhmm_adi = Microsoft.VisualBasic.Left(SplitText1(1), 4)

                        ElseIf InStr("<" & buf, "<band:") > 0 Or InStr("<" & buf, "<BAND:") > 0 Then
                            band_adi = SplitText1(1)

                        ElseIf InStr("<" & buf, "<freq:") > 0 Or InStr("<" & buf, "<FREQ:") > 0 Then
                            freq_adi = SplitText1(1)

                        ElseIf InStr("<" & buf, "<rst_sent:") > 0 Or InStr("<" & buf, "<RST_SENT:") > 0 Then
                            sent_adi = SplitText1(1)

                        ElseIf InStr("<" & buf, "<rst_rcvd:") > 0 Or InStr("<" & buf, "<RST_RCVD:") > 0 Then
                            rcvd_adi = SplitText1(1)


                        ElseIf InStr("<" & buf, "<tx_pwr:") > 0 Or InStr("<" & buf, "<TX_PWR:") > 0 Then
                            tx_pwr_adi = SplitText1(1)

                        ElseIf InStr("<" & buf, "<name:") > 0 Or InStr("<" & buf, "<NAME:") > 0 Then
                            name_adi = SplitText1(1)
                            ' JTAlert's name, shown with the contact in Label10.
                            name_from_JTAlert = SplitText1(1)

                        ElseIf InStr("<" & buf, "<gridsquare:") > 0 Or InStr("<" & buf, "<GRIDSQUARE:") > 0 Then
                            gl_adi = SplitText1(1)

                        ElseIf InStr("<" & buf, "<comment:") > 0 Or InStr("<" & buf, "<COMMENT:") > 0 Then
                            comment_adi = SplitText1(1)

                        ElseIf InStr("<" & buf, "<qth") > 0 Or InStr("<" & buf, "<QTH") > 0 Then
                            ' Matches any field starting with QTH, with no colon required; it is
                            ' tested after the NAME branch in the ElseIf chain.
                            qth_from_JTAlert = SplitText1(1)

                        ElseIf InStr("<" & buf, "<name") > 0 Or InStr("<" & buf, "<NAME:") > 0 Then
                            name_from_JTAlert = SplitText1(1)

                        End If

                    Next i

                End If

            Loop

            RE.Close()

        End If

    End Sub

    ''' <summary>
    ''' Applies the same field parsing to one record held in adif_sub_str, without the JTAlert name
    ''' and QTH fields but with SUBMODE.
    ''' </summary>
    Private Sub read_adif_sub()
        Dim SplitText() As String
        Dim SplitText1() As String

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "          read_adif_sub()")
            PrintLine(fileNo40, "                " & adif_sub_str)
        End If

        ' The last split element is skipped, so the string is expected to end with a closing tag
        ' such as <EOR>; a data field placed last would be ignored.
        SplitText = adif_sub_str.Split("<")  '<　で要素を区切る　log4OM形式.......

        fp = SplitText.GetUpperBound(0) - 1

        sub_mode_flag = 0
        submode_adi = ""

        ' fpは末尾から２番目まで増加
        For i As Integer = 1 To fp
            buf = SplitText(i)               ' log4OM形式.........buf = "CALL:6>..."

            buf = buf.ToUpper
            SplitText1 = buf.Split(">")      ' SplitText1(0) = <call: SplitText1(1) = コールサイン

            ' <call:か<CALL:が含まれている場合
            If InStr("<" & buf, "<call:") > 0 Or InStr("<" & buf, "<CALL:") > 0 Then
                ' SplitText1(1)には「交信した相手のコールサイン」が入る。
                call_adi = SplitText1(1)

            ElseIf InStr("<" & buf, "<mode:") > 0 Or InStr("<" & buf, "<MODE:") > 0 Then
                mode_adi = SplitText1(1)

            ElseIf InStr("<" & buf, "<submode:") > 0 Or InStr("<" & buf, "<SUBMODE:") > 0 Then
                submode_adi = SplitText1(1)
                sub_mode_flag = 1

            ElseIf InStr("<" & buf, "qso_date:8") > 0 Or InStr("<" & buf, "QSO_DATE:8") > 0 Then
                ymd_adi = SplitText1(1)
                ' SplitText1(1) = "20130612"
                ' SplitText1(1)には「交信開始の年月日」が入っていて、ymd_adi = "20130612"

            ElseIf InStr("<" & buf, "<time_on:4") > 0 Or InStr("<" & buf, "<TIME_ON:4") > 0 Then
                hhmm_adi = Microsoft.VisualBasic.Left(SplitText1(1), 4)
                ' SplitText1(1) = "1200"
                ' SplitText1(1)には「交信開始の時分」が入っていて、hh_adi = "12" , mm_adi = "00"

            ElseIf InStr("<" & buf, "<time_on:6") > 0 Or InStr("<" & buf, "<TIME_ON:6") > 0 Then
                hhmm_adi = Microsoft.VisualBasic.Left(SplitText1(1), 4)
                ' SplitText1(1) = "1200"
                ' SplitText1(1)には「交信開始の時分」が入っていて、hh_adi = "12" , mm_adi = "00"


            ElseIf InStr("<" & buf, "qso_date_off:8") > 0 Or InStr("<" & buf, "QSO_DATE_OFF:8") > 0 Then
                ymd_adi = SplitText1(1)

            ElseIf InStr("<" & buf, "<time_off:6") > 0 Or InStr("<" & buf, "<TIME_OFF:6") > 0 Then
                hhmm_adi = Microsoft.VisualBasic.Left(SplitText1(1), 4)

            ElseIf InStr("<" & buf, "<band:") > 0 Or InStr("<" & buf, "<BAND:") > 0 Then
                band_adi = SplitText1(1)

            ElseIf InStr("<" & buf, "<freq:") > 0 Or InStr("<" & buf, "<FREQ:") > 0 Then
                freq_adi = SplitText1(1)

            ElseIf InStr("<" & buf, "<rst_sent:") > 0 Or InStr("<" & buf, "<RST_SENT:") > 0 Then
                sent_adi = SplitText1(1)

            ElseIf InStr("<" & buf, "<rst_rcvd:") > 0 Or InStr("<" & buf, "<RST_RCVD:") > 0 Then
                rcvd_adi = SplitText1(1)

            ElseIf InStr("<" & buf, "<tx_pwr:") > 0 Or InStr("<" & buf, "<TX_PWR:") > 0 Then
                tx_pwr_adi = SplitText1(1)

            ElseIf InStr("<" & buf, "<name:") > 0 Or InStr("<" & buf, "<NAME:") > 0 Then
                name_adi = SplitText1(1)

            ElseIf InStr("<" & buf, "<gridsquare:") > 0 Or InStr("<" & buf, "<GRIDSQUARE:") > 0 Then
                gl_adi = SplitText1(1)

            ElseIf InStr("<" & buf, "<comment:") > 0 Or InStr("<" & buf, "<COMMENT:") > 0 Then
                comment_adi = SplitText1(1)

            End If

        Next i

        ' A SUBMODE replaces MODE: MODE MFSK with SUBMODE FT4 leaves mode_adi "FT4". The flag is
        ' reset before the loop, so a record with no SUBMODE keeps its MODE.
        If sub_mode_flag = 1 Then
            mode_adi = submode_adi
        End If

    End Sub

    ''' <summary>
    ''' Parses adif_last_str, builds the CSV, displays it, then appends to Hamlog and runs the
    ''' enabled uploads, in that order. It returns at once when transfer_to_external_log is "Yes",
    ''' and calls string_clear_sub on both later exits.
    ''' </summary>
    Private Sub add_adif_to_Hamlog_Timer8_sub()
        ' Timer8 から使用されるSub

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "          add_adif_to_Hamlog_Timer8_sub()")
        End If

        If transfer_to_external_log = "Yes" Then
            Exit Sub
        End If

        ' When adif_last_str is blank, bbuf is not rebuilt, but last_qso_data_csv still takes its
        ' old value and the display and upload steps below still run.
        If Trim(adif_last_str) <> "" Then

            adif_sub_str = adif_last_str

            ' adi.ymd_adiなどをセットする

            If mshv_flag = 1 Then
                ' 空白が入って1行にMSHVは記録されるので特別処理
                mshv_sub_str = adif_last_str

                read_mshv_sub()

            Else

                If use_jtalert_log_flag = "Yes" Then
                    read_adif_sub_lastqso_adi()
                Else
                    read_adif_sub()
                End If

            End If

            ' MSHV results skip this reformatting and are used as read_mshv_sub left them.
            If mshv_flag = 1 Then
            Else
                ' Expects an 8-digit date and a 4-digit time: "20130612" becomes "2013-06-12" and
                ' "1200" becomes "12:00".
                tmp1 = Microsoft.VisualBasic.Left(ymd_adi, 4)
                tmp2 = Microsoft.VisualBasic.Mid(ymd_adi, 5, 2)
                tmp3 = Microsoft.VisualBasic.Mid(ymd_adi, 7, 2)
                ymd_adi = tmp1 & "-" & tmp2 & "-" & tmp3

                tmp4 = hhmm_adi
                buf1 = Microsoft.VisualBasic.Left(tmp4, 2)
                buf2 = Microsoft.VisualBasic.Mid(tmp4, 3, 2)
                hhmm_adi = buf1 & ":" & buf2

            End If
            ' adi.ymd_adiの日付フォーマットが、yyyymmdd から  yyyy-mm-dd に変更されました。

            bbuf = Trim(ymd_adi) & ","
            ' Column order is date, time, call, grid, frequency, mode, sent RST, received RST,
            ' then a source tag, for example "2013-06-12,12:00,JA1AB,PM95,14.074,FT8,-10,-12,W".
            bbuf = bbuf & Trim(hhmm_adi) & ","

            bbuf = bbuf & Trim(call_adi) & ","
            bbuf = bbuf & Trim(gl_adi) & ","

            bbuf = bbuf & Trim(freq_adi) & ","
            bbuf = bbuf & Trim(mode_adi) & ","
            bbuf = bbuf & Trim(sent_adi) & ","
            bbuf = bbuf & Trim(rcvd_adi) & ","


            ' The tag comes from the monitored log path: W, J or JS. Any other path adds no tag
            ' and leaves the line ending in a comma.
            If adif_log_file_path = wsjtx_log_adif Then
                bbuf = bbuf & "W"
            ElseIf adif_log_file_path = jtdx_log_adif Then
                bbuf = bbuf & "J"
            ElseIf adif_log_file_path = js8call_log_adif Then
                bbuf = bbuf & "JS"
            End If

            ' Each program whose flag is 1 has its current record counter copied into its
            ' *_last_adif_rec_mae field; more than one flag may be set.
            If wsjtx_flag = 1 Then
                wsjtx_last_adif_rec_mae = wsjtx_rec
            End If
            If jtdx_flag = 1 Then
                jtdx_last_adif_rec_mae = jtdx_rec
            End If
            If js8call_flag = 1 Then
                js8call_last_adif_rec_mae = js8call_rec
            End If

            If mshv_flag = 1 Then
                mshv_last_adif_rec_mae = mshv_rec
            End If

        End If

        last_qso_data_csv = bbuf

        ' last_qso_data_csvをDataGridView1にて表示  追加

        add_last_QSO_data_to_DataGridView1_sub_new_adif()

        ' WSJT-X の UDP (N1MM) 受信中は、Hamlog への転送とアップロードは read_udp_n1mm_adif_sub がする
        If udpClient IsNot Nothing And adif_log_file_path = wsjtx_log_path Then
            ' Shared strings are cleared on this early exit too, so the next record does not
            ' inherit this one's fields.
            string_clear_sub()
            Exit Sub
        End If

        '''''''''''''''''''''''''''''''''''''''
        ' Hamlog HandyDatabase自動追加 wsjtx add_adif_to_Hamlog_Timer8_sub()
        '
        If HamlogHdb_auto_append_flag = "Yes" Then
            ' Hamlogの HandyDatabase識別子を取得
            Hwnd1 = FindWindow("TThwin", vbNullString)

            ' Sleep blocks the UI thread for 200 ms; DoEvents then processes pending window
            ' messages, so other handlers, timer ticks included, can run before this sub
            ' continues.
            Thread.Sleep(200)
            Application.DoEvents()

            ' FindWindow returns a nonzero handle when a window of class TThwin exists. In that
            ' case step 1 is followed by send_to_THW_sub; otherwise step 1 is followed by step 2,
            ' which writes to the Handy Database directly.
            If Hwnd1 > 0 Then
                ' Hamlogが起動中
                AppendtoHDB_sub_from_adi_1()

                send_to_THW_sub()
            Else
                ' Hamlogが起動していない場合
                AppendtoHDB_sub_from_adi_1()
                AppendtoHDB_sub_from_adi_2()          ' Handy Databaseに追加

            End If

            ' Label10 is built from entries 0 to 7 of wsjtx_log_last_QSO_data_str_ary, each
            ' followed by a space, and it is updated only when Hamlog auto-append is on.
            bbuf1 = ""
            For i As Integer = 0 To 7
                bbuf1 = bbuf1 & wsjtx_log_last_QSO_data_str_ary(i) & " "
            Next

            If use_jtalert_log_flag = "Yes" Then
                Label10.Text = bbuf1 & " " & name_from_JTAlert & " " & qth_from_JTAlert
            Else
                Label10.Text = bbuf1
            End If

            Label10.ForeColor = Color.Green
            Label10.Refresh()
        End If

        '''''''''''''''''''''''''''''''''''''''
        ' send_to_eQSL_sub 交信が終わったらeQSLに記録する
        ' wsjtx auto_sent_to_eQSL_sub

        If auto_sent_to_eQSL = "Yes" Then
            ' 「eQSL パスワード」がブランクでないなら
            If Trim(login_password) <> "" Then

                ' Uploads run in a fixed order, eQSL, Club Log, HRDLOG.net, QRZ.com, then LoTW,
                ' each gated by its "Yes" setting and, except LoTW, by a non-blank credential.
                Thread.Sleep(200)
                Application.DoEvents()

                ' 交信が終わったらeQSLに記録する
                ' Sleep の後なのは、Handy Database追加後呼んでいるため。
                send_to_eQSL_sub()

            End If
        End If

        '''''''''''''''''''''''''''''''''''''''
        ' Club Logへ自動送信　wsjtx add_adif_to_Hamlog_Timer8_sub()
        '
        If send2ClubLog.auto_sent_to_ClubLog = "Yes" Then
            ' 「ClubLog パスワード」がブランクでないなら
            If Trim(send2ClubLog.Clublog_password) <> "" Then

                Thread.Sleep(200)
                Application.DoEvents()

                ' Handy Database追加後呼んでいるため。
                send_to_ClubLog_sub()

            End If
        End If

        ' send_to_HRDLOGnet_sub 交信が終わったらHRDLOG.netに記録する

        If send2HRDLOGnet.auto_sent_to_HRDLOGnet = "Yes" Then
            ' 「HRDLOGnet UploadCod（呼名）」がブランクでないなら
            If Trim(send2HRDLOGnet.HRDLOGnet_UploadCode) <> "" Then

                Thread.Sleep(200)
                Application.DoEvents()

                ' 交信が終わったらHRDLOG.netに記録する
                ' Sleep の後なのは、Handy Database追加後呼んでいるため。
                send_to_HRDLOGnet_sub()

            End If
        End If

        ' send_to_QRZcomLogbook_sub 交信が終わったらQRZ.com Logbookに記録する
        ' wsjtx auto_sent_to_QRZcomLogbook_sub 

        If auto_sent_to_QRZcomLogbook = "Yes" Then
            ' 「QRZcomLogbook_API_key」がブランクでないなら
            If Trim(QRZcomLogbook_API_key) <> "" Then

                Thread.Sleep(200)    ' 交信が終わったらQRZ.com Logbookに記録する
                Application.DoEvents()

                send_to_QRZcomLogbook_sub()

            End If
        End If

        ' send_to_LoTW_sub 　交信が終わったらLoTWに記録する
        ' wsjtx auto_sent_to_LoTW_sub

        If send_to_LoTW.auto_sent_to_LoTW = "Yes" Then

            ' LoTW is the only upload here with no credential check before the call.
            Thread.Sleep(200)
            Application.DoEvents()

            send_to_LoTW_sub()

        End If

        ' Runs after every upload so that each upload can still read the parsed fields.
        string_clear_sub()

    End Sub

    ''' <summary>
    ''' Resets EnumWindows_fp to 0, then calls Win32 EnumWindows, which invokes EnumerateWindow once
    ''' for each top-level window until the callback returns False.
    ''' </summary>
    Private Sub get_EnumWindows_sub()

        EnumWindows_fp = 0

        'ウィンドウを列挙する
        EnumWindows(AddressOf EnumerateWindow, IntPtr.Zero)

    End Sub

    Private Sub Config1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Config1ToolStripMenuItem.Click
        ' Both timers are stopped so their handlers do not run while the settings dialog is open;
        ' this handler does not restart them.
        Timer8.Enabled = False
        Timer2.Enabled = False

        Dim frm As New Form11

        frm.ShowDialog(Me)
        ' A form shown with ShowDialog is hidden rather than disposed when it closes, so it is
        ' disposed explicitly here.
        frm.Dispose()
    End Sub

    Private Sub Config2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Config2ToolStripMenuItem.Click
        ' Same pattern as the first settings item: stop both timers, show the dialog modally, then
        ' dispose it.
        Timer8.Enabled = False
        Timer2.Enabled = False

        Dim frm As New Form3

        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    Private Sub Config3ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Config3ToolStripMenuItem.Click
        ' Same pattern again, with Form12 as the modal dialog.
        Timer8.Enabled = False
        Timer2.Enabled = False

        Dim frm As New Form12

        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ' One Form13 is kept and shown modeless. A new one is created only before the first show or
        ' after the old one has been closed and disposed.
        If f13 Is Nothing OrElse f13.IsDisposed Then f13 = New Form13()
        f13.Show()

    End Sub

    ''' <summary>
    ''' Manual LoTW send; unlike the Timer8 path, it does not check auto_sent_to_LoTW.
    ''' </summary>
    Private Sub Send2LOTWToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Send2LOTWToolStripMenuItem.Click
        test_sub_1()

    End Sub

    ''' <summary>
    ''' 最後のＱＳＯを LoTW へ送る (Send2LOTW メニュー)
    ''' </summary>
    Private Sub test_sub_1()
        ' timeoff_to_timon_sub is always called on send_to_LoTW before its send_to_LoTW_sub.
        send_to_LoTW.timeoff_to_timon_sub()
        send_to_LoTW.send_to_LoTW_sub()
    End Sub

End Class
