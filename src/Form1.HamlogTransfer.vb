' Moves each newly logged contact from the digital-mode program into the Hamlog database and then
' on to other logs. A timer tick notices a changed message and records the contact. It then either
' hands the contact to the running Hamlog window or writes it straight into the database file
' through the DLL. If the record number is the same before and after the direct append, it falls
' back to the manual path. Contact data passes between routines through shared form fields rather
' than parameters; in both places that call it, AppendtoHDB_sub_from_adi_1 runs first, and
' string_clear_sub wipes the fields afterwards. Also here are a TCP accept loop that gives each
' client its own thread, and a converter that turns an ADIF log into nine-field CSV rows and stops
' the program on a malformed row.
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the current contact into the Hamlog database file through the DLL, used only when no
    ''' window of class TThwin is found. Missing fields get placeholders, and name, code, grid, QTH
    ''' and remarks may be replaced from JTAlert and from the text data file. Then fields 1 to 14
    ''' and 16 are set and one record is appended.
    ''' </summary>
    Private Sub AppendtoHDB_sub_from_adi_2()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub AppendtoHDB_sub_from_adi_2()")
        End If
        ' A handle above zero means Hamlog is running, so the whole direct-write block is skipped.
        ' The record numbers compared at the end then keep their values from an earlier run.
        Hwnd1 = FindWindow("TThwin", vbNullString)
        If Hwnd1 > 0 Then
        Else
            Thread.Sleep(200)
            Application.DoEvents()
            ' Database sharing is switched on before the DLL is loaded and the file opened, and
            ' switched off only after close and unload at the end. The sleeps with DoEvents keep
            ' window messages processed between the DLL steps.
            SetDbsShare(1)
            InitHamlogDLL()
            sd = HamlogOpen(Th, hamlog_hdb_dir, 0)
            Thread.Sleep(200)
            Application.DoEvents()
            ' A ten-character date such as 2019-07-22 is cut to the eight characters from position
            ' 3, giving 19-07-22; a date of any other length is passed unchanged.
            If Len(ymd_thw) = 10 Then
                ymd_thw = Mid(ymd_thw, 3, 8)
            End If
            ' The buf0 to buf8 copies keep the field values as they were before the defaults and
            ' overrides below.
            buf0 = ymd_thw
            buf1 = hhmm_thw
            buf2 = freq_thw
            buf3 = mode_thw
            buf4 = get_code
            buf5 = gl_thw
            buf6 = name_thw
            buf7 = qth_thw
            buf8 = QSL_str
            If send_freq_to_thw = "Yes" Then
                ' Real_frequency sends the ADIF frequency as it is; any other setting hands
                ' freq_adi to check_qrg_freq_sub through check_qrg_freq instead.
                If send_freq_type = "Real_frequency" Then
                    freq_thw = freq_adi
                Else
                    check_qrg_freq = freq_adi
                    check_qrg_freq_sub()
                End If
                ' The part after the dot is padded or cut to exactly three digits, so 18.1015
                ' becomes 18.101 and 7.04 becomes 7.040. A value without a dot is left as it is.
                If InStr(freq_thw, ".") > 0 Then
                    Dim delimStr As String = "."
                    Dim delimiter() As Char = delimStr.ToCharArray
                    Dim split() As String = freq_thw.Split(delimiter)
                    freq_thw = split(0) & "." & Microsoft.VisualBasic.Left(split(1) & "000", 3)
                End If
            Else
                freq_thw = ""
            End If

            ' The JTAlert fields are cleared before the lookup so values from the previous contact
            ' are not reused. A QTH that is found goes into remark 1 or 2, optionally prefixed
            ' with QTH:, and is never written to the QTH field.
            If send_to_thw_name_from_JTAlert = "Yes" Then
                name_from_JTAlert = ""
                qth_from_JTAlert = ""
                get_from_JTAlert_QRZcom.get_from_JTAlert_QRZcom_sub()
                If OK_from_JTAlert = "OK" Then
                    If Trim(name_from_JTAlert) <> "" Then
                        name_thw = name_from_JTAlert
                    End If
                    If Trim(qth_from_JTAlert) <> "" Then
                        If pre_qth_from_JTAlert = "Yes" Then
                            qth_from_JTAlert = "QTH:" & qth_from_JTAlert
                        End If
                        If qth_rmk_from_JTAlert = "Rmk1" Then
                            rmks1_thw = Trim(rmks1_thw & " " & qth_from_JTAlert)
                        ElseIf qth_rmk_from_JTAlert = "Rmk2" Then
                            rmks2_thw = Trim(rmks2_thw & " " & qth_from_JTAlert)
                        End If
                    End If
                End If

            End If

            ' Blank fields get placeholders before they go to the DLL: two spaces for the code, -1
            ' for both reports and one space for the text fields. get_code is changed here after
            ' buf4 has already taken its copy.
            If Trim(get_code) = "" Then
                get_code = "  "
            End If

            If Trim(rcvd_thw) = "" Then
                rcvd_thw = "-1"
            End If

            If Trim(sent_thw) = "" Then
                sent_thw = "-1"
            End If

            If Trim(gl_thw) = "" Then
                gl_thw = " "
            End If

            If Trim(name_thw) = "" Then
                name_thw = " "
            End If

            If Trim(rmks1_thw) = "" Then
                rmks1_thw = " "
            End If

            If Trim(rmks2_thw) = "" Then
                rmks2_thw = " "
            End If

            If Trim(qth_thw) = "" Then
                qth_thw = " "
            End If

            ' The text data file overrides only when it exists and its use is switched on. Each
            ' override applies only to a field that the lookup returned non-blank.
            If File.Exists(text_data_V_path) = True Then
                If text_data_V_use_flag = "Yes" Then
                    search_callsign = Trim(call_thw)
                    Call search_text_data_V_sub()
                    If Trim(name_text_data_V) <> "" Then
                        name_thw = name_text_data_V
                    End If

                    If Trim(jcc_text_data_V) <> "" Then
                        code_thw = jcc_text_data_V
                    End If

                    If Trim(qth_text_data_V) <> "" Then
                        ' Each of the three passes halves runs of spaces, so a run of up to eight
                        ' spaces ends as one before the split. The first token holding GL: becomes
                        ' the grid with the tag removed, and that token is deleted from the text.
                        ' For example, Tokyo GL:PM95 gives grid PM95 and QTH Tokyo with a trailing
                        ' space.
                        If InStr(qth_text_data_V, "GL:") > 0 Then
                            qth_text_data_V = Replace(qth_text_data_V, "  ", " ")
                            qth_text_data_V = Replace(qth_text_data_V, "  ", " ")
                            qth_text_data_V = Replace(qth_text_data_V, "  ", " ")
                            Dim delimStr As String = " "
                            Dim delimiter() As Char = delimStr.ToCharArray
                            Dim split() As String = qth_text_data_V.Split(delimiter)
                            Dim cu As Integer
                            For cu = 0 To split.GetUpperBound(0)
                                If InStr(split(cu), "GL:") > 0 Then
                                    gl_thw = Replace(split(cu), "GL:", "")
                                    qth_text_data_V = Replace(qth_text_data_V, split(cu), "")
                                    Exit For
                                End If
                            Next
                        End If
                        qth_thw = qth_text_data_V
                    End If

                    If Trim(rmks_text_data_V) <> "" Then
                        ' Same grid extraction as for the QTH; a grid found here replaces one
                        ' taken from the QTH.
                        If InStr(rmks_text_data_V, "GL:") > 0 Then
                            rmks_text_data_V = Replace(rmks_text_data_V, "  ", " ")
                            rmks_text_data_V = Replace(rmks_text_data_V, "  ", " ")
                            rmks_text_data_V = Replace(rmks_text_data_V, "  ", " ")
                            Dim delimStr As String = " "
                            Dim delimiter() As Char = delimStr.ToCharArray
                            Dim split() As String = rmks_text_data_V.Split(delimiter)
                            Dim cu As Integer
                            For cu = 0 To split.GetUpperBound(0)
                                If InStr(split(cu), "GL:") > 0 Then
                                    gl_thw = Replace(split(cu), "GL:", "")
                                    rmks_text_data_V = Replace(rmks_text_data_V, split(cu), "")
                                    Exit For
                                End If
                            Next
                        End If

                        ' rmks2_thw was set to one space above when blank, and Trim still treats
                        ' that as blank. So remarks from the text data go to remark 2 when it is
                        ' free, and otherwise replace remark 1 entirely.
                        If Trim(rmks2_thw) = "" Then
                            rmks2_thw = rmks_text_data_V
                        Else
                            rmks1_thw = rmks_text_data_V
                        End If
                    End If
                End If
            End If
            ' Transmit power and the ADIF comment are added after all overrides. The Trim also
            ' turns a one-space placeholder back into an empty string when nothing is added.
            rmks1_thw = Trim(rmks1_thw & " " & tx_pwr_adi)
            rmks2_thw = Trim(rmks2_thw & " " & comment_adi)

            ' jcc_text_data_V is checked even when the text data step above was skipped, so
            ' whatever it holds at this point decides the code.
            If Trim(jcc_text_data_V) <> "" Then
                get_code = jcc_text_data_V
            End If

            ' Field numbers 1 to 14 and 16 are set; field 15 is not set in this routine.
            THWVB_SetBuffer(Th, call_thw, 1)
            THWVB_SetBuffer(Th, ymd_thw, 2)
            THWVB_SetBuffer(Th, hhmm_thw, 3)
            THWVB_SetBuffer(Th, sent_thw, 4)
            THWVB_SetBuffer(Th, rcvd_thw, 5)
            THWVB_SetBuffer(Th, freq_thw, 6)
            THWVB_SetBuffer(Th, mode_thw, 7)
            THWVB_SetBuffer(Th, get_code, 8)
            THWVB_SetBuffer(Th, gl_thw, 9)
            THWVB_SetBuffer(Th, QSL_str, 10)
            THWVB_SetBuffer(Th, name_thw, 11)
            THWVB_SetBuffer(Th, qth_thw, 12)
            THWVB_SetBuffer(Th, rmks1_thw, 13)
            THWVB_SetBuffer(Th, rmks2_thw, 14)
            THWVB_SetBuffer(Th, dx_thw, 16)

            ' The record number is read before and after the append, and the check at the end
            ' treats equal numbers as an append that added nothing.
            read_hdb_rec()
            recno_mae = recno
            Thread.Sleep(200)
            Application.DoEvents()
            sd = THW_append(Th, 16, 0)
            Thread.Sleep(300)
            Application.DoEvents()
            ' Close, unload and share-off run in the reverse order of the setup above.
            HamlogClose(Th, 0)
            read_hdb_rec()
            recno_ato = recno
            DoneHamlogDLL()
            SetDbsShare(0)
        End If
        ' When the record number read before and after the append is the same, no record was
        ' added, so the contact falls back to the manual transfer path.
        ' That fallback comes back here, so it is taken once for a contact.
        Static in_manual_transfer As Boolean
        If recno_mae = recno_ato And Not in_manual_transfer Then
            in_manual_transfer = True
            Manual_transfer_to_hdb_sub()
            in_manual_transfer = False
        End If
    End Sub
    ''' <summary>
    ''' Runs on every tick but acts only when external transfer is on and msg differs from the last
    ''' value seen, so each contact is handled once. string_clear_sub still runs on every tick while
    ''' transfer is on.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        If transfer_to_external_log = "Yes" Then
            If msg_mae <> msg Then
                msg_mae = msg
                add_last_QSO_data_to_DataGridView1_sub_new_adif()
                Dim adif_log_HamlogHdb_last As String
                ' With Hamlog running, the contact is sent to its window; otherwise it is written
                ' into the database file directly. Both paths prepare the fields with
                ' AppendtoHDB_sub_from_adi_1 first.
                If HamlogHdb_auto_append_flag = "Yes" Then
                    Hwnd1 = FindWindow("TThwin", vbNullString)
                    Thread.Sleep(200)
                    Application.DoEvents()
                    If Hwnd1 > 0 Then
                        AppendtoHDB_sub_from_adi_1()
                        Call Send_to_THW.send_to_THW_sub()
                    Else
                        AppendtoHDB_sub_from_adi_1()
                        AppendtoHDB_sub_from_adi_2()
                    End If
                    bbuf1 = ""
                    ' The status line joins the first eight entries of the last-contact array,
                    ' each followed by a space.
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
                    ' Setting the flag to 1 enables Manual_transfer_to_hdb_sub, which does nothing
                    ' while the flag is zero or below.
                    sent_LogQSO_to_THW_flag = 1
                End If

                ' The ADIF line is appended to the log file whether or not the Hamlog transfer
                ' ran.
                FileOpen(fileNo5, wsjtx_log_adif, OpenMode.Append)
                PrintLine(fileNo5, last_qso_data_adif)
                FileClose(fileNo5)

                adif_log_HamlogHdb_last = LocalApplicationData_path & "\JTDX\org\wsjtx_log.adi"
                ' The copy is kept only where JTDX has its org folder.
                If Directory.Exists(LocalApplicationData_path & "\JTDX\org") Then
                    FileOpen(fileNo5, adif_log_HamlogHdb_last, OpenMode.Append)
                    PrintLine(fileNo5, last_qso_data_adif)
                    FileClose(fileNo5)
                End If

                ' Each enabled upload runs in this fixed order, with a 200 ms pause and message
                ' processing before each one.
                If auto_sent_to_eQSL = "Yes" Then
                    Thread.Sleep(200)
                    Application.DoEvents()
                    Call send_to_eQSL.send_to_eQSL_sub()
                End If

                If auto_sent_to_ClubLog = "Yes" Then
                    Thread.Sleep(200)
                    Application.DoEvents()
                    Call send2ClubLog.send_to_ClubLog_sub()
                End If

                If auto_sent_to_HRDLOGnet = "Yes" Then
                    Thread.Sleep(200)
                    Application.DoEvents()
                    Call send2HRDLOGnet.send_to_HRDLOGnet_sub()
                End If

                If auto_sent_to_QRZcomLogbook = "Yes" Then
                    Thread.Sleep(200)
                    Application.DoEvents()
                    Call send_to_QRZcom.send_to_QRZcomLogbook_sub()
                End If

                If auto_sent_to_LoTW = "Yes" Then
                    Thread.Sleep(200)
                    Application.DoEvents()
                    Call send_to_LoTW.send_to_LoTW_sub()
                End If

                ' Shows "false" when the JTDX.ini file is missing or has no EnableTCPConnection
                ' line.
                buf = "false"
                ' Only the first line containing EnableTCPConnection= is used, read with the
                ' system default encoding. The rest of that line, after the key is removed, is
                ' shown upper-cased.
                If File.Exists(LocalApplicationData_path & "\JTDX\JTDX.ini") = True Then
                    fileName4 = LocalApplicationData_path & "\JTDX\JTDX.ini"
                    Dim objReader As New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)
                    Do While objReader.Peek() <> -1
                        tmp = objReader.ReadLine()
                        If InStr(tmp, "EnableTCPConnection=") > 0 Then
                            buf = Replace(tmp, "EnableTCPConnection=", "")
                            Exit Do
                        End If
                    Loop
                    objReader.Close()
                End If
                Label2.Text = "JTDX.exe EnableTCPConnection : " & UCase(buf)
                Label2.Refresh()
            End If
            string_clear_sub()
        End If
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Manual_transfer_to_hdb_sub()
    End Sub
    ''' <summary>
    ''' Repeats the Hamlog transfer for the last contact on demand, but only after a contact has set
    ''' sent_LogQSO_to_THW_flag. It is also the fallback from AppendtoHDB_sub_from_adi_2, which it
    ''' can call again; the static guard there stops a second fallback.
    ''' </summary>
    Private Sub Manual_transfer_to_hdb_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub Manual_transfer_to_hdb_sub()")
        End If
        If sent_LogQSO_to_THW_flag > 0 Then
            If HamlogHdb_auto_append_flag = "Yes" Then
                Hwnd1 = FindWindow("TThwin", vbNullString)
                Thread.Sleep(200)
                Application.DoEvents()
                If Hwnd1 > 0 Then
                    AppendtoHDB_sub_from_adi_1()
                    Call Send_to_THW.send_to_THW_sub()
                Else
                    AppendtoHDB_sub_from_adi_1()
                    AppendtoHDB_sub_from_adi_2()
                End If
            End If
            bbuf1 = ""
            For i As Integer = 0 To 7
                bbuf1 = bbuf1 & wsjtx_log_last_QSO_data_str_ary(i) & " "
            Next
            If use_jtalert_log_flag = "Yes" Then
                Label10.Text = bbuf1 & " " & name_from_JTAlert & " " & qth_from_JTAlert
            Else
                Label10.Text = bbuf1
            End If
            Label10.Refresh()
            Label10.ForeColor = Color.Green
            sent_LogQSO_to_THW_flag = 1
            ' The current contact string is kept as the last one handled before the shared fields
            ' are cleared.
            wsjtx_log_last_QSO_data_str_mae = wsjtx_log_last_QSO_data_str
            string_clear_sub()
        End If
    End Sub

    ''' <summary>
    ''' Accepts connections in an endless loop. Any exception ends the loop and the routine without
    ''' a message.
    ''' </summary>
    Private Sub ServerThread()
        Dim intCntr As Integer

        Try
            Do Until 1 = 0
                'クライアントとのコネクションを張る
                Dim objClient As TcpClient = _
                    myListener.AcceptTcpClient()

                'クライアントの情報保持枠が空いているか探す
                For intCntr = 0 To myClient.GetLength(0) - 1
                    ' A slot is reused when it is empty or its socket is no longer connected, and
                    ' the first such slot wins.
                    If myClient(intCntr) Is Nothing Then
                        Exit For
                    ElseIf myClient(intCntr).objSck.Connected = False Then
                        Exit For
                    End If
                Next intCntr

                'クライアントの限界を超えていないか
                If intCntr < myClient.GetLength(0) Then
                    '空いていた枠でクライアントの情報を作る
                    myClient(intCntr) = New ClientTcpIp
                    ' Client numbers are one-based, so slot 0 gets number 1.
                    myClient(intCntr).intNo = intCntr + 1
                    myClient(intCntr).objSck = objClient
                    myClient(intCntr).objStm = objClient.GetStream

                    'クライアントの送受信をサーバー立ち上げ
                    Dim objThd As New Thread(AddressOf myClient(intCntr).ReadWrite)
                    ' Each accepted client gets its own thread running ReadWrite on its slot
                    ' object, and this loop goes back to accepting without waiting for it.
                    objThd.Start()
                Else
                    ' When every slot is in use, the loop ends with intCntr equal to the array
                    ' length, so the new connection is closed at once.
                    objClient.Close()
                End If

            Loop

        Catch ex As Exception
            'エラー処理省略
        End Try
    End Sub

    ''' <summary>
    ''' Converts each contact line of the log at use_log_path into one nine-field CSV row in
    ''' digi2thw_log_tmp.csv under strPath, overwriting that file. read_adif_sub parses adif_sub_str
    ''' into the shared _adi fields, which are then reformatted here.
    ''' </summary>
    Private Sub read_1st_qso_log_adif_sub()
        If error_log_flag = 1 Then
            If Hard_link_str <> "Yes" Then
            End If
        End If

        fileName3 = strPath & "digi2thw_log_tmp.csv"
        FileOpen(fileNo3, fileName3, OpenMode.Output) ' ファイル（Outputモード）を開く

        Dim objReader1 As New System.IO.StreamReader(use_log_path, System.Text.Encoding.Default)
        Do While objReader1.Peek() <> -1
            tmp = objReader1.ReadLine()
            ' Only lines holding the call tag in all-lower or all-upper case count as contacts;
            ' other lines, such as the header, are skipped.
            If InStr(tmp, "<call:") > 0 Or InStr(tmp, "<CALL:") > 0 Then
                adif_sub_str = tmp
                read_adif_sub()

                ' YYYYMMDD becomes YYYY-MM-DD, for example 20190722 becomes 2019-07-22. The time
                ' keeps only hours and minutes, so 011730 becomes 01:17.
                tmp1 = Microsoft.VisualBasic.Left(ymd_adi, 4)
                tmp2 = Mid(ymd_adi, 5, 2)
                tmp3 = Mid(ymd_adi, 7, 2)
                ymd_adi = tmp1 & "-" & tmp2 & "-" & tmp3

                tmp4 = hhmm_adi
                buf1 = Microsoft.VisualBasic.Left(tmp4, 2)
                buf2 = Mid(tmp4, 3, 2)
                hhmm_adi = buf1 & ":" & buf2

                bbuf = Trim(ymd_adi) & ","
                bbuf = bbuf & Trim(hhmm_adi) & ","
                bbuf = bbuf & Trim(call_adi) & ","
                bbuf = bbuf & Trim(gl_adi) & ","
                bbuf = bbuf & Trim(freq_adi) & ","
                bbuf = bbuf & Trim(mode_adi) & ","
                bbuf = bbuf & Trim(sent_adi) & ","
                bbuf = bbuf & Trim(rcvd_adi) & ","
                ' The ninth field marks the source by comparing adif_log_file_path, not
                ' use_log_path: W for the WSJT-X log, J for the JTDX log, and empty if neither
                ' matches. The trailing comma still makes nine fields.
                If adif_log_file_path = wsjtx_log_adif Then
                    bbuf = bbuf & "W"
                ElseIf adif_log_file_path = jtdx_log_adif Then
                    bbuf = bbuf & "J"
                End If
                check_digi2thw_log_tmp_csv_sub()
            End If
        Loop
        objReader1.Close()

        FileClose(fileNo3) ' すべてのファイルを閉じる
    End Sub

    ''' <summary>
    ''' Checks the row in bbuf before writing it: the upper bound of the comma split must be 8,
    ''' meaning nine fields. A comma inside any value adds a field, so such a row gives upper bound
    ''' 9 and is reported as one field too many.
    ''' </summary>
    Private Sub check_digi2thw_log_tmp_csv_sub()
        Dim delimStr4 As String = ","
        Dim delimiter4() As Char = delimStr4.ToCharArray
        Dim split4() As String = bbuf.Split(delimiter4)

        bbuf_fp = split4.GetUpperBound(0)

        If bbuf_fp = 8 Then
            PrintLine(fileNo3, bbuf) ' ファイルに書き出し
        Else
            buf = "ＡＤＩＦを変換時の項目数の過不足エラーです。" & vbCrLf & vbCrLf
            buf = buf & "入力ファイル：　" & adif_log_file_path & vbCrLf & vbCrLf
            buf = buf & "     " & adif_sub_str & vbCrLf & vbCrLf

            ' The shortage or excess is the difference from 8, so an upper bound of 6 reports 2
            ' missing.
            If bbuf_fp < 8 Then
                buf = buf & "項目数が足りません！　正常な項目数は　９ケ" & vbCrLf
                buf = buf & (8 - bbuf_fp).ToString & " ケ不足です。" & vbCrLf & vbCrLf
            End If

            If bbuf_fp > 8 Then
                buf = buf & "項目数が多過ぎます！　正常な項目数は　９ケ　：　"
                buf = buf & (bbuf_fp - 8).ToString & " ケ多過ぎです。" & vbCrLf & vbCrLf
            End If

            buf = buf & "変換後のファイル：　" & strPath & "JT65toThw_log_tmp.csv" & vbCrLf & vbCrLf
            buf = buf & "     " & bbuf & vbCrLf & vbCrLf

            buf = buf & "正しいデータのサンプル" & vbCrLf & vbCrLf

            buf = buf & "     2019-07-22,01:17,N0CALL,PJ05,18.101500,FT8,-01,-07,W" & vbCrLf & vbCrLf
            ' After the message box is closed, End stops the whole program, so conversion does not
            ' continue past a bad row.
            MessageBox.Show(buf)
            End
        End If
    End Sub
End Class
