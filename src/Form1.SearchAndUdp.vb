Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Text
Imports System.Net.Sockets

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads the MSHV backup log one line at a time and turns each QSO record into one
    ''' comma-separated row in bbuf. Records are semicolon-separated lines with at least eleven
    ''' fields, skipping the section header, end marker and window-size lines. Each finished row is
    ''' handed to check_digi2thw_log_tmp_csv_sub through the shared fields bbuf and adif_sub_str.
    ''' </summary>
    Private Sub get_mshv_log_rec_sub()
        '       mshv 006       MSHV 백업화일에서 송수신 데이타 읽기 및 digi2thw_log_tmp.csv로 저장.
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub Private Sub get_mshv_log_rec()")
        End If

        Dim streamReader As New StreamReader(mshv_log_path, Encoding.Default)


        ' The first line is read before the loop, and fp1 is reset at the top of every pass, so
        ' this line is consumed without ever being parsed as a record.
        tmp = streamReader.ReadLine()
        If VB.InStr(tmp, "[QSORecords;") > 0 Then
            fp1 = 1
        End If

        ' Peek returns -1 at end of stream, so the loop stops after the last line without a read
        ' that returns Nothing.
        Do While streamReader.Peek() <> -1 ' 最後の行でなければ実行

            'レコード読み込み
            tmp = streamReader.ReadLine()
            ' The four flags are cleared for every line so that each line is judged only by its
            ' own markers and not by one seen on an earlier line.
            fp1 = 0
            fp2 = 0
            fp3 = 0
            fp4 = 0
            If VB.InStr(tmp, "[QSORecords;") > 0 Then
                fp1 = 1
            End If
            If VB.InStr(tmp, "[END; LOG FILE") > 0 Then
                fp2 = 1
            End If
            If VB.InStr(tmp, "default_w") > 0 Then
                fp3 = 1
            End If
            If VB.InStr(tmp, "default_h") > 0 Then
                fp4 = 1
            End If

            ' A record has at least eleven fields; blank and shorter lines are passed over.
            If (fp1 + fp2 + fp3 + fp4) = 0 And UBound(tmp.Split(";"c)) >= 10 Then
                adif_sub_str = tmp
                Dim buf_ary(0) As String
                buf_ary(0) = ";"
                Dim buf_ary1() As String
                buf_ary1 = tmp.Split(buf_ary, StringSplitOptions.None)


                ' Field 2 holds the date as yyyymmdd, so "20240315" becomes "2024-03-15".
                tmp1 = VB.Left(buf_ary1(2), 4)
                tmp2 = VB.Mid(buf_ary1(2), 5, 2)
                tmp3 = VB.Right(buf_ary1(2), 2)
                ymd_adi = tmp1 & "-" & tmp2 & "-" & tmp3

                ' Field 3 gives the hour from its first two characters and the minute from its
                ' last two, so "0932" becomes "09:32". Only a four-digit hhmm value comes through
                ' unchanged.
                buf1 = VB.Left(buf_ary1(3), 2)
                buf2 = VB.Right(buf_ary1(3), 2)
                hhmm_adi = buf1 & ":" & buf2

                tmp4 = buf_ary1(10)
                ' Val reads the leading number in field 10 and gives 0 for non-numeric text. The
                ' value is split into MHz and a three-digit kHz part, so 50313 gives 50 and 313,
                ' written "50.313", and 7074 gives "7.074" because of the "000" padding.
                Dim freq As Long = CLng(VB.Val(buf_ary1(10))) 'kHz単位
                Dim a1 As Long = freq \ 1000L  ' 整数除算で商を取得
                Dim a2 As Long = freq Mod 1000L ' 剰余を取得

                buf3 = a1.ToString()
                buf4 = a2.ToString("000")
                freq_adi = buf3 & "." & buf4

                ' Field 5 is a numeric mode code. Any code not listed leaves the mode column empty
                ' rather than failing.
                Select Case buf_ary1(5)
                    Case "17"
                        mode_adi = "MSK144"
                    Case "23"
                        mode_adi = "MSKMS"     '23=MSKMS
                    Case "10"
                        mode_adi = "JTMS"      '--2019/04/15 mshv 002      JTMS JT65とJT9
                    Case "11"
                        mode_adi = "FSK441"
                    Case "15"
                        mode_adi = "FSK315"   '2022/11/13 mshv 005  추가
                    Case "12"
                        mode_adi = "ISCAT-A"  '2022/11/13 mshv 005  추가
                    Case "13"
                        mode_adi = "ISCAT-B" '2022/11/13 mshv 005  추가
                    Case "14"
                        mode_adi = "JT6M"    '2022/11/13 mshv 005  추가
                    Case "24"
                        mode_adi = "FT4"
                    Case "22"
                        mode_adi = "FT8"
                    Case "18"
                        mode_adi = "JT65A"
                    Case "19"
                        mode_adi = "JT65B"
                    Case "20"
                        mode_adi = "JT65C"
                    Case "21" '2022/11/13 mshv 005  추가
                        mode_adi = "PI4"
                    Case Else
                        mode_adi = ""
                End Select

                ' The column order is date, time, call (field 4), grid (field 8), frequency, mode,
                ' sent report (field 6) and received report (field 7), then a source tag. This is
                ' the same layout read_1st_qso_jtdx_wsjtx_sub writes.
                bbuf = Trim(ymd_adi) & ","
                bbuf = bbuf & Trim(hhmm_adi) & ","
                bbuf = bbuf & Trim(buf_ary1(4)) & ","
                bbuf = bbuf & Trim(buf_ary1(8)) & ","
                bbuf = bbuf & Trim(freq_adi) & ","
                bbuf = bbuf & Trim(mode_adi) & ","
                bbuf = bbuf & Trim(buf_ary1(6)) & ","
                bbuf = bbuf & Trim(buf_ary1(7)) & ","
                bbuf = bbuf & "JS"
                ' The row is passed only through the shared fields bbuf and adif_sub_str, so both
                ' must be set before this call.
                check_digi2thw_log_tmp_csv_sub()
            End If


        Loop

        streamReader.Close()

    End Sub

    ''' <summary>
    ''' Rewrites digi2thw_log_tmp.csv from the ADIF log at adif_log_file_path. OpenMode.Output
    ''' truncates the file, so earlier rows are lost. Each line holding a lower- or upper-case call
    ''' tag is treated as a whole record, handed to read_adif_sub through adif_sub_str, and read
    ''' back from the *_adi fields that this routine then reformats.
    ''' </summary>
    Private Sub read_1st_qso_jtdx_wsjtx_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub read_1st_qso_jtdx_wsjtx_sub()")
        End If

        'ファイルのオープン
        fileName3 = strPath & "digi2thw_log_tmp.csv"
        FileOpen(fileNo3, fileName3, OpenMode.Output)

        Dim streamReader00 As New StreamReader(adif_log_file_path, Encoding.Default)

        Do While streamReader00.Peek() <> -1 ' 最後の行でなければ実行
            tmp = streamReader00.ReadLine()
            ' Only the exact spellings "<call:" and "<CALL:" match, so a mixed-case tag such as
            ' "<Call:" is passed over.
            If VB.InStr(tmp, "<call:") > 0 Or VB.InStr(tmp, "<CALL:") > 0 Then
                adif_sub_str = tmp

                read_adif_sub()

                ' read_adif_sub leaves the date as yyyymmdd, so 20240315 becomes 2024-03-15. Mid
                ' takes exactly two characters for month and day.
                tmp1 = VB.Left(ymd_adi, 4)
                tmp2 = VB.Mid(ymd_adi, 5, 2)
                tmp3 = VB.Mid(ymd_adi, 7, 2)
                ymd_adi = tmp1 & "-" & tmp2 & "-" & tmp3

                tmp4 = hhmm_adi
                ' Only the first four characters of the time are used, so "093215" becomes
                ' "09:32".
                buf1 = VB.Left(tmp4, 2)
                buf2 = VB.Mid(tmp4, 3, 2)
                hhmm_adi = buf1 & ":" & buf2

                bbuf = Trim(ymd_adi) & ","
                bbuf = bbuf & Trim(hhmm_adi) & ","
                bbuf = bbuf & Trim(call_adi) & ","
                bbuf = bbuf & Trim(gl_adi) & ","
                bbuf = bbuf & Trim(freq_adi) & ","
                bbuf = bbuf & Trim(mode_adi) & ","
                bbuf = bbuf & Trim(sent_adi) & ","
                bbuf = bbuf & Trim(rcvd_adi) & ","
                ' The source tag comes from comparing the path with the known WSJT-X and JTDX log
                ' paths. If neither matches, the row ends in a bare comma with no tag.
                If adif_log_file_path = wsjtx_log_adif Then
                    bbuf = bbuf & "W" '---2019/04/15     W : WSJT-X
                ElseIf adif_log_file_path = jtdx_log_adif Then
                    bbuf = bbuf & "J" '---2019/04/15     J : JTDX
                End If
                PrintLine(fileNo3, bbuf)
            End If

        Loop

        streamReader00.Close()

        FileClose(fileNo3)
    End Sub

    ''' <summary>
    ''' Shows the QSO history for the call in the clicked row. It collects every grid row whose
    ''' column 3 equals that call, then optionally opens Form9 and shows the rows in a message box.
    ''' </summary>
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub DataGridView1_CellContentClick()")
        End If

        Dim posX As Integer = DataGridView1.CurrentCell.ColumnIndex
        Dim posY As Integer = DataGridView1.CurrentCell.RowIndex

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "            PosX  : " & posX.ToString)
            PrintLine(fileNo40, "            PosY  : " & posY.ToString)
        End If

        ' search9_callsign is upper-cased, but the row comparison below uses thw_call as stored in
        ' the grid, and the comparison is case-sensitive.
        thw_call = DataGridView1.Item(3, posY).Value
        search9_callsign = thw_call.ToUpper

        buf = ""
        ' The loop stops one short of the last row. In a grid that allows adding rows, that last
        ' row is the empty new row.
        For row As Integer = 0 To DataGridView1.Rows.Count - 2
            buf1 = DataGridView1.Item(3, row).Value
            If thw_call = buf1 Then
                buf2 = DataGridView1.Item(1, row).Value
                buf3 = DataGridView1.Item(4, row).Value
                Dim buf_ary(0) As String
                buf_ary(0) = "."
                Dim buf_ary1() As String
                buf_ary1 = buf3.Split(buf_ary, StringSplitOptions.None)
                buf3 = buf_ary1(0)

                buf4 = DataGridView1.Item(5, row).Value

                tmp1 = ""
                ' Columns 0 to 7 are joined with spaces, and each matching row adds one line to
                ' buf.
                For kk As Integer = 0 To 7
                    tmp1 = tmp1 & DataGridView1.Item(kk, row).Value & " "
                Next kk
                buf = buf & tmp1 & vbCrLf
            End If
        Next

        If Form9_disp_flag = 0 Then
            If callsign_band_mode_disp = "Yes" Then
                ' Form9 is created again once it has been closed and disposed, because calling
                ' Show on a disposed form throws.
                If f9 Is Nothing OrElse f9.IsDisposed Then
                    f9 = New Form9
                End If
                f9.Show()
            End If
        ElseIf Form9_disp_flag = 1 Then
            If callsign_band_mode_disp = "Yes" Then
            End If
        End If

        If qso_rireki_disp = "Yes" Then
            tmp = ""
            For kk As Integer = 0 To 7
                tmp = tmp & DataGridView1.Item(kk, posY).Value & " "
            Next kk
            ' The clicked row is shown first. It appears again in the list below, since it matches
            ' its own call.
            MessageBox.Show(tmp & vbCrLf & vbCrLf & buf)
        End If

        TextBox1.Focus()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub Button2_Click()")
        End If
        Button2_sub()
    End Sub

    ''' <summary>
    ''' Searches the grid for the call typed in TextBox1 and can open Form9 and a history message
    ''' box. The lookup results are cleared first because Button2_sub_2 only overwrites beem and the
    ''' grid fields when it finds a match, so stale values from the previous search would otherwise
    ''' show.
    ''' </summary>
    Private Sub Button2_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "       Private Sub Button2_sub()")
        End If

        get_code = ""
        entity_name = ""
        buf0 = ""
        thw_call = ""
        beem = ""
        entity_name = ""

        call_grid_call = ""
        call_grid_grid = ""

        ' buf0 is upper-cased and compared case-sensitively with column 3, so only calls stored in
        ' upper case are found.
        buf0 = TextBox1.Text.ToUpper()

        search9_callsign = TextBox1.Text.ToUpper()

        If Form9_disp_flag = 0 Then
            If callsign_band_mode_disp = "Yes" Then
                search9_callsign = TextBox1.Text.ToUpper()
                If f9 Is Nothing OrElse f9.IsDisposed Then
                    f9 = New Form9
                End If
                f9.Show()
            End If
        ElseIf Form9_disp_flag = 1 Then
            If callsign_band_mode_disp = "Yes" Then
                search9_callsign = TextBox1.Text.ToUpper()
            End If
        End If

        If qso_rireki_disp = "Yes" Then
            ' This must run before buf is built on the next line, because it fills beem,
            ' entity_name and the call/grid pair shown in the header.
            Button2_sub_2()

            buf = "Beem : " & beem & "°, " & entity_name & "  :  " & call_grid_call & "  ,  " & call_grid_grid & vbCrLf & vbCrLf

            For row As Integer = 0 To DataGridView1.Rows.Count - 2

                buf1 = DataGridView1.Item(3, row).Value

                If buf0 = buf1 Then
                    buf2 = DataGridView1.Item(1, row).Value
                    buf3 = DataGridView1.Item(4, row).Value
                    Dim buf_ary(0) As String
                    buf_ary(0) = "."
                    Dim buf_ary1() As String
                    buf_ary1 = buf3.Split(buf_ary, StringSplitOptions.None)
                    buf3 = buf_ary1(0)

                    buf4 = DataGridView1.Item(5, row).Value

                    tmp1 = ""
                    For kk As Integer = 0 To 7
                        tmp1 = tmp1 & DataGridView1.Item(kk, row).Value & " "
                    Next kk
                    buf = buf & tmp1 & vbCrLf
                End If
            Next

            MessageBox.Show(buf)
        End If

        TextBox1.Focus()
    End Sub

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown

        ' Enter runs the same search as Button2.
        If e.KeyCode = Keys.Enter Then
            Button2_sub()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        TextBox1.Text = ""
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Looks up the bearing and grid for the typed call. The call is passed to cty_dat through
    ''' Hamlog.call_thw and calls_chk, and the code then reads get_code and entity_name.
    ''' thw_code_ary and beem_ary are parallel lists, so the index of the code selects its bearing.
    ''' </summary>
    Private Sub Button2_sub_2()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "       Private Sub Button2_sub_2()")
        End If

        thw_call = TextBox1.Text.ToUpper()
        Hamlog.call_thw = thw_call
        calls_chk = thw_call
        cty_dat.get_THW_code_and_qth_sub()

        tmp1 = get_code '2017/12/28
        tmp2 = entity_name '2017/12/28

        index1 = thw_code_ary.IndexOf(get_code)

        ' If no code matches, beem keeps whatever it held before. Button2_sub clears it to empty
        ' first.
        If index1 >= 0 Then
            beem = beem_ary(index1)
        End If

        thw_call = TextBox1.Text.ToUpper()

        ' call_grid_ary_call and call_grid_ary_grid are parallel lists. A grid is found only on an
        ' exact match of the whole upper-cased call.
        index1 = call_grid_ary_call.IndexOf(thw_call)
        If index1 >= 0 Then
            call_grid_call = thw_call
            call_grid_grid = call_grid_ary_grid(index1)
        Else
            call_grid_call = ""
            call_grid_grid = ""
        End If

    End Sub

    Private Sub AdTimeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdTimeToolStripMenuItem.Click
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "       Private Sub AdTimeToolStripMenuItem_Click()")
        End If
        Dim f4 As New Form4()

        f4.ShowDialog(Me)


        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        f4.Dispose()
    End Sub

    ''' <summary>
    ''' Starts listening for UDP packets on fixed port 2333 on every local address. The early return
    ''' keeps a second call from binding the same port again while a client already exists.
    ''' </summary>
    Private Sub wsjtx_udp_n1mm_start_sub()

        '2025/05/23 wsjt-x n1mm log to digi2thw

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "          Private Sub wsjtx_udp_n1mm_start_sub()")
        End If

        wsjtx_n1mm_port = "2333"

        If udpClient IsNot Nothing Then
            Return
        End If

        Dim localEndPoint As New System.Net.IPEndPoint(Net.IPAddress.Any, Integer.Parse(wsjtx_n1mm_port))
        udpClient = New UdpClient(localEndPoint)

        ' The client itself is passed as the async state so ReceiveCallback can finish this
        ' receive and start the next one. Only one receive is pending at a time.
        udpClient.BeginReceive(New AsyncCallback(AddressOf ReceiveCallback), udpClient)

    End Sub

    ''' <summary>
    ''' Handles one received packet and then starts the next receive. The packet is filtered to
    ''' printable ASCII, handed to read_udp_n1mm_adif_sub if it holds a call tag and differs from
    ''' the previous packet, and receiving is then started again.
    ''' </summary>
    Private Sub ReceiveCallback(ar As IAsyncResult)

        '2025/05/23 wsjt-x n1mm log to digi2thw

        ' 受信スレッドから画面のスレッドへ移す (ファイル番号 fileNo40 も画面のスレッドのもの)
        If InvokeRequired Then
            ' The same IAsyncResult is passed on, so EndReceive runs once, on the UI thread.
            Invoke(New AsyncCallback(AddressOf ReceiveCallback), ar)
            Return
        End If

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "          Private Sub ReceiveCallback()")
        End If

        'receive data from wsjt-x via udp socket
        Dim endPoint As New Net.IPEndPoint(Net.IPAddress.Any, 0)
        ' Each BeginReceive is completed by exactly one EndReceive, which returns the datagram
        ' bytes.
        Dim receiveBytes As Byte() = CType(ar.AsyncState, UdpClient).EndReceive(ar, endPoint)
        str_adi = ""
        Dim content As Integer
        'convert byte array to string
        For i As Integer = 0 To receiveBytes.Length - 1
            content = receiveBytes(i)
            'remove special chars
            If content >= 32 And content <= 126 Then
                str_adi &= Convert.ToChar(content)
            End If
        Next i

        If VB.InStr(str_adi, "<call:") > 0 Or VB.InStr(str_adi, "<CALL:") > 0 Then


            ' A packet identical to the previous one is skipped, so a resent record is not logged
            ' twice. The previous text is stored even when the packet is skipped.
            If str_adi <> wsjtx_use_udp_n1mm_to_log_str_mae Then
                ' A failed hand-on must not stop the receiving started again below.
                Try
                    read_udp_n1mm_adif_sub()
                Catch ex As Exception
                    If error_log_flag = 1 Then PrintLine(fileNo40, "          read_udp_n1mm_adif_sub : " & ex.Message)
                End Try
            End If
            wsjtx_use_udp_n1mm_to_log_str_mae = str_adi

        End If

        ' Receiving continues only if this line is reached, because each pass starts exactly one
        ' new receive.
        CType(ar.AsyncState, UdpClient).BeginReceive(New AsyncCallback(AddressOf ReceiveCallback), ar.AsyncState)
        str_adi = ""
    End Sub

    ''' <summary>
    ''' Logs one QSO received over UDP. The packet text is kept in last_qso_data_adif, optionally
    ''' added to Hamlog, and then sent to each upload service whose flag is "Yes", in a fixed order.
    ''' Each step is preceded by a 200 ms pause and DoEvents so the form can repaint.
    ''' string_clear_sub runs last, after every step has read the shared fields.
    ''' </summary>
    Private Sub read_udp_n1mm_adif_sub()

        '2025/05/23 wsjt-x n1mm log to digi2thw

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "          Private Sub read_udp_n1mm_adif_sub()")
        End If

        last_qso_data_adif = str_adi

        If HamlogHdb_auto_append_flag = "Yes" Then

            'Hamlog
            Hamlog.Hwnd1 = Hamlog.FindWindow("TThwin", Nothing)
            System.Threading.Thread.Sleep(200)
            Application.DoEvents()

            ' Hamlog is start
            If Hamlog.Hwnd1 > 0 Then
                ' Both branches run AppendtoHDB_sub_from_adi_1. A running Hamlog then gets
                ' send_to_THW_sub, otherwise AppendtoHDB_sub_from_adi_2 runs.
                AppendtoHDB_sub_from_adi_1()
                Send_to_THW.send_to_THW_sub()
            Else
                AppendtoHDB_sub_from_adi_1()
                AppendtoHDB_sub_from_adi_2()

            End If

            bbuf1 = ""
            ' The first eight entries of wsjtx_log_last_QSO_data_str_ary are read after the append
            ' calls above and shown on Label10 in green.
            For i4 As Integer = 0 To 7
                bbuf1 = bbuf1 & wsjtx_log_last_QSO_data_str_ary(i4) & " "
            Next i4

            If use_jtalert_log_flag = "Yes" Then
                Label10.Text = bbuf1 & " " & name_from_JTAlert & " " & qth_from_JTAlert
            Else
                Label10.Text = bbuf1
            End If
            Label10.ForeColor = System.Drawing.Color.Green
            Label10.Refresh()

            Send_to_THW.sent_LogQSO_to_THW_flag = 1

        End If

        'eQSL 추가 2020/04/03
        If auto_sent_to_eQSL = "Yes" Then
            System.Threading.Thread.Sleep(200)
            Application.DoEvents()

            send_to_eQSL.send_to_eQSL_sub()
        End If

        'ClubLog 추가 2020/04/03
        If send2ClubLog.auto_sent_to_ClubLog = "Yes" Then
            System.Threading.Thread.Sleep(200)
            Application.DoEvents()

            send2ClubLog.send_to_ClubLog_sub()
        End If

        'HRDLOG.net 추가 2020/04/03
        If send2HRDLOGnet.auto_sent_to_HRDLOGnet = "Yes" Then
            System.Threading.Thread.Sleep(200)
            Application.DoEvents()

            send2HRDLOGnet.send_to_HRDLOGnet_sub()
        End If

        'QRZLogbook 추가 2020/04/01
        If auto_sent_to_QRZcomLogbook = "Yes" Then
            System.Threading.Thread.Sleep(200)
            Application.DoEvents()

            send_to_QRZcom.send_to_QRZcomLogbook_sub()
        End If

        'LoTW 추가 2020/04/01
        If send_to_LoTW.auto_sent_to_LoTW = "Yes" Then
            System.Threading.Thread.Sleep(200)
            Application.DoEvents()

            send_to_LoTW.send_to_LoTW_sub()
        End If


        string_clear_sub()

    End Sub

    ''' <summary>
    ''' The check box sets error_log and error_log_flag_Form1. It does not change error_log_flag,
    ''' which the trace lines in this code test.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

        If CheckBox1.Checked = True Then
            error_log = "yes"
            CheckBox1.ForeColor = Color.Blue
            error_log_flag_Form1 = 1
        Else
            error_log = "no"
            CheckBox1.ForeColor = Color.Black
            error_log_flag_Form1 = 0
        End If

    End Sub


End Class
