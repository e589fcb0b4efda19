' Polls the desktop's window titles on each Timer8 tick to find which of four logging programs is
' running, shows its name, version text and log record count, and forwards any newly added log
' record through add_adif_to_Hamlog_Timer8_sub. Per-program "_rec" counts are compared with the
' matching "_last_adif_rec_mae" counts, so a record is forwarded once and a later tick with the
' same count does nothing. The rest of the partial class loads the contact grid from
' digi2thw_log_tmp.csv, persists the window position and column widths, and shuts the application
' down.
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports System.Threading.Thread
Imports System.Web


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The four running flags are cleared at the start of every scan and set only by a matched
    ''' window title, so after the loop they show exactly which programs are open now. The flags are
    ''' read in the middle of the scan as well, so their values there depend on the order of titles
    ''' in EnumWindows_ary.
    ''' </summary>
    Private Sub Timer8_sub()

        EnumWindows_fp = 0
        wsjtx_flag = 0
        jtdx_flag = 0
        js8call_flag = 0
        mshv_flag = 0
        kidou_exe_name = ""

        get_EnumWindows_sub()
        Dim me_str, buf, buf1 As String

        ' The loop reads EnumWindows_fp entries of EnumWindows_ary, filled by the call above; with
        ' zero entries every flag stays 0 and polling is switched off further down.
        For i = 0 To EnumWindows_fp - 1
            me_str = EnumWindows_ary(i)
            me_str = Replace(me_str, ",", "")
            ' Each Replace pass only halves a run of spaces, so several passes are needed to reach
            ' one space, e.g. five spaces become 3, then 2, then 1. This keeps the Split calls
            ' below from producing empty words.
            For k = 0 To 20
                me_str = Replace(me_str, "  ", " ")
            Next k

            If InStr(me_str, "WSJT-X") > 0 Then
                If InStr(me_str, "by K1JT") > 0 Then
                    ' A title that also contains JTDX belongs to the second branch, so it is
                    ' excluded here.
                    If InStr(me_str, "JTDX") = 0 Then
                        Label9.Text = "WSJT-X"
                        log_type = "WSJT-X"
                        kidou_exe_name = "WSJT-X"
                        me_str_2 = log_type.ToUpper
                        Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4

                        Dim separator() As String = {" "}
                        Dim words() As String = me_str.Split(separator, StringSplitOptions.None)
                        buf = words(0) & " " & words(1)
                        Label11.Text = buf
                        If IO.File.Exists(wsjtx_log_path) Then
                            wsjtx_flag = 1
                            adif_log_file_path = wsjtx_log_path
                            count_adif_sub()
                            wsjtx_rec = adif_counts
                            ' Right with a six-character width right-aligns the count, e.g. 42
                            ' gives "    42 件".
                            Label12.Text = Microsoft.VisualBasic.Right("     " & adif_counts.ToString, 6) & " 件"
                            Label12.Enabled = True
                            use_log_path = wsjtx_log_path
                            ' When Hard_link_str is "Yes", this program forwards only while the
                            ' second program's window has not already been matched earlier in this
                            ' scan; otherwise forwarding is left to the second branch. The second
                            ' program's count is refreshed here either way.
                            If Hard_link_str = "Yes" Then
                                If wsjtx_flag = 1 And jtdx_flag = 1 Then
                                End If
                                If wsjtx_flag = 0 And jtdx_flag = 1 Then
                                End If
                                If wsjtx_flag = 1 And jtdx_flag = 0 Then
                                    Timer8_sub_wsjtx()
                                End If
                                If IO.File.Exists(jtdx_log_path) Then
                                    adif_log_file_path = jtdx_log_path
                                    count_adif_sub()
                                    jtdx_rec = adif_counts
                                    Label14.Text = Microsoft.VisualBasic.Right("     " & adif_counts.ToString, 6) & " 件"
                                    Label14.Enabled = True
                                Else
                                    jtdx_rec = 0
                                    Label14.Text = Microsoft.VisualBasic.Right("     " & jtdx_rec.ToString, 6) & " 件"
                                    Label14.Enabled = False
                                End If
                            Else
                                ' This test is always true in the Else branch, so without the hard
                                ' link every new record here is forwarded.
                                If Hard_link_str <> "Yes" Then
                                    Timer8_sub_wsjtx()
                                End If
                            End If

                        End If
                    End If
                End If
            End If

            ' Titles containing digi2thw are skipped, since the form's own caption is rewritten
            ' with the program name and could otherwise match.
            If InStr(me_str, "digi2thw") = 0 Then
                If InStr(me_str, "JTDX") > 0 Then
                    If InStr(me_str, "HF") > 0 Then
                        ' The Wide Graph test keeps the program's secondary window from being
                        ' taken as its main window.
                        If InStr(me_str, "Wide Graph") = 0 Then
                            Label9.Text = "JTDX"
                            log_type = "JTDX"
                            kidou_exe_name = "JTDX"
                            me_str_2 = log_type.ToUpper
                            Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4

                            Dim separator() As String = {" "}
                            Dim words() As String = me_str.Split(separator, StringSplitOptions.None)
                            buf1 = words(0) & " " & words(4)
                            Label13.Text = buf1
                            If IO.File.Exists(jtdx_log_path) Then
                                jtdx_flag = 1
                                adif_log_file_path = jtdx_log_path
                                count_adif_sub()
                                jtdx_rec = adif_counts
                                Label14.Text = Microsoft.VisualBasic.Right("     " & adif_counts.ToString, 6) & " 件"
                                Label14.Enabled = True
                                use_log_path = jtdx_log_path
                                ' With the hard link both tests come down to jtdx_flag being 1,
                                ' which it always is at this point, so this program forwards
                                ' whether or not the first one is running.
                                If Hard_link_str = "Yes" Then
                                    If wsjtx_flag = 1 And jtdx_flag = 1 Then
                                        Timer8_sub_jtdx()
                                    End If
                                    If wsjtx_flag = 0 And jtdx_flag = 1 Then
                                        Timer8_sub_jtdx()
                                    End If
                                    If wsjtx_flag = 1 And jtdx_flag = 0 Then
                                    End If
                                Else
                                    If Hard_link_str <> "Yes" Then
                                        Timer8_sub_jtdx()
                                    End If
                                End If
                                ' The first program's count is refreshed so both count labels stay
                                ' current while this program is the one in use.
                                adif_log_file_path = wsjtx_log_path
                                If IO.File.Exists(adif_log_file_path) Then
                                    count_adif_sub()
                                    wsjtx_rec = adif_counts
                                    Label12.Text = Microsoft.VisualBasic.Right("     " & adif_counts.ToString, 6) & " 件"
                                    Label12.Enabled = True

                                Else
                                    wsjtx_rec = 0
                                    Label12.Text = Microsoft.VisualBasic.Right("     " & wsjtx_rec.ToString, 6) & " 件"
                                    Label12.Enabled = False
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            If InStr(me_str, "digi2thw") = 0 Then
                If InStr(me_str, "JS8Call") > 0 Then
                    If InStr(me_str, "de KN4CRD") > 0 Then
                        Label9.Text = "JS8Call"
                        log_type = "JS8Call"
                        kidou_exe_name = "JS8Call"

                        Dim separator() As String = {" "}
                        Dim words() As String = me_str.Split(separator, StringSplitOptions.None)

                        ' Parentheses are stripped from the fourth word before it is shown.
                        words(3) = Replace(words(3), "(", "")
                        words(3) = Replace(words(3), ")", "")
                        buf1 = words(0) & " " & words(3)
                        me_str_2 = log_type.ToUpper
                        Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4
                        ' Labels for this and the MSHV branch are written only when
                        ' js8call_mshv_disp_flag is "Yes", but detection and forwarding run either
                        ' way.
                        If js8call_mshv_disp_flag = "Yes" Then
                            Label8.Text = buf1
                        End If
                        If IO.File.Exists(js8call_log_path) Then
                            js8call_flag = 1
                            use_log_path = js8call_log_path
                            adif_log_file_path = js8call_log_path
                            count_adif_sub()
                            js8call_rec = adif_counts
                            If js8call_mshv_disp_flag = "Yes" Then
                                Label15.Text = Microsoft.VisualBasic.Right("     " & adif_counts.ToString, 6) & " 件"
                                Label15.Enabled = True
                            End If
                            ' Only adif_last_str, the last record, is forwarded, and only once per
                            ' count increase, because the count is stored right after.
                            If js8call_last_adif_rec_mae < js8call_rec Then
                                last_qso_data_adif = adif_last_str
                                ft8_str_last_js8call = adif_last_str
                                ft8_str_last = adif_last_str
                                add_adif_to_Hamlog_Timer8_sub()
                            End If
                            js8call_last_adif_rec_mae = js8call_rec
                        End If
                    End If
                End If
            End If

            If InStr(me_str, "MSHV") > 0 Then
                If InStr(me_str, " version ") > 0 Then
                    Label9.Text = "MSHV"
                    log_type = "MSHV"
                    kidou_exe_name = "MSHV"
                    me_str_2 = log_type.ToUpper
                    Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4

                    Dim separator() As String = {" "}
                    Dim words() As String = me_str.Split(separator, StringSplitOptions.None)
                    buf1 = words(0) & " " & words(4) & " ver " & words(4)
                    If js8call_mshv_disp_flag = "Yes" Then
                        Label16.Text = buf1
                    End If
                    If IO.File.Exists(mshv_log_path) Then
                        ' This log is read as plain lines in the system default encoding, not
                        ' counted through count_adif_sub.
                        Dim allLines As String() = IO.File.ReadAllLines(mshv_log_path, System.Text.Encoding.Default)
                        Dim i_n = allLines.Count()
                        mshv_flag = 1
                        ' The last record is taken to be the fourth line from the end. For
                        ' example, 11 lines give index 7 and mshv_rec = 7. A file with fewer than
                        ' four lines holds no record yet.
                        If i_n >= 4 Then ft8_str_last = allLines(i_n - 4)
                        last_qso_data_adif = ft8_str_last
                        ft8_str_last_mshv = ft8_str_last
                        mshv_rec = Math.Max(i_n - 4, 0)

                        ' Timer8 is disabled so no further tick runs while several records are
                        ' forwarded one by one.
                        If MSHV_QSOs_old < mshv_rec Then
                            Timer8.Enabled = False
                            MSHV_QSOs_new = mshv_rec
                            Dim t As Integer = mshv_rec - MSHV_QSOs_old
                            ' The loop walks from the oldest new record to the newest. Example:
                            ' MSHV_QSOs_old 5 and 11 lines give mshv_rec 7 and t 2, so indexes 6
                            ' then 7 are sent.
                            For i2 As Integer = t - 1 To 0 Step -1 '2018/09/08hozon Step -1 に変更


                                tuika_QSO_su = i_n - 4 - i2
                                adif_last_str = allLines(i_n - 4 - i2)
                                add_adif_to_Hamlog_Timer8_sub()

                            Next i2
                            MSHV_QSOs_old = mshv_rec
                            mshv_last_adif_rec_mae = mshv_rec
                            Timer8.Enabled = True

                        Else
                        End If

                        If js8call_mshv_disp_flag = "Yes" Then
                            Label17.Text = Microsoft.VisualBasic.Right("     " & mshv_rec.ToString, 6) & " 件"
                            Label17.Enabled = True
                        End If
                        use_log_path = mshv_log_path
                        mshv_last_adif_rec_mae = mshv_rec

                    End If
                End If
            End If
        Next i

        ' Not-running notices are shown only for programs whose flag stayed 0 over the whole scan.
        If wsjtx_flag = 0 Then
            Label11.Text = "WSJT-X 起動していない"
        Else
        End If

        If jtdx_flag = 0 Then
            Label13.Text = "JTDX 起動していない"
        Else
        End If

        If js8call_flag = 0 Then
            If js8call_mshv_disp_flag = "Yes" Then
                Label8.Text = "JS8Call 起動していない"
            Else
            End If
        End If

        If mshv_flag = 0 Then
            If js8call_mshv_disp_flag = "Yes" Then
                Label16.Text = "MSHV 起動していない"
            Else

            End If
        End If

        ' With nothing running Timer8 is switched off, and this routine does not switch it back
        ' on.
        If wsjtx_flag = 0 And jtdx_flag = 0 And js8call_flag = 0 And mshv_flag = 0 Then
            Timer8.Enabled = False
            If disp_end_flag = 0 Then
            End If
        Else
            ' Exactly one running program fixes adif_log_file_path and log_type to that program's
            ' log.
            If wsjtx_flag = 1 And jtdx_flag = 0 And js8call_flag = 0 And mshv_flag = 0 Then
                adif_log_file_path = wsjtx_log_path
                log_type = "WSJT-X"
            Else
                If wsjtx_flag = 0 And jtdx_flag = 1 And js8call_flag = 0 And mshv_flag = 0 Then
                    adif_log_file_path = jtdx_log_path
                    log_type = "JTDX"
                Else
                    If wsjtx_flag = 0 And jtdx_flag = 0 And js8call_flag = 1 And mshv_flag = 0 Then
                        adif_log_file_path = js8call_log_path
                        log_type = "JS8Call"
                    Else
                        If wsjtx_flag = 0 And jtdx_flag = 0 And js8call_flag = 0 And mshv_flag = 1 Then
                            adif_log_file_path = mshv_log_path
                            log_type = "MSHV"
                        Else
                            ' More than one running program without the hard link shows the
                            ' warning once, guarded by disp_check_flag_2, and ends the
                            ' application. With the hard link any combination passes silently.
                            If wsjtx_flag + jtdx_flag + js8call_flag + mshv_flag > 1 Then
                                If Hard_link_str <> "Yes" Then
                                    If disp_check_flag_2 = 0 Then
                                        disp_check_flag_2 = 1

                                        MessageBox.Show("JTDX , WSJT-X , JS8Call , MSHV の" & vbCrLf & vbCrLf & "二つ以上の同時起動はしないで下さい。")
                                        System.Windows.Forms.Application.Exit()

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Only the label changes; log_type keeps the detected program.
        If use_jtalert_log_flag = "Yes" Then
            Label9.Text = "JTAlert"
        End If

        ' A change of program reloads the contact list through kidou_1st_qso_log_sub, and
        ' log_type_mae keeps it from reloading on every tick.
        If log_type_mae <> log_type Then
            log_type_mae = log_type
            kidou_1st_qso_log_sub()

        End If

    End Sub

    ''' <summary>
    ''' Forwards only when the count grew since the last forward, then records the count so the same
    ''' record is not sent twice. A jump of several records still makes one call with adif_last_str.
    ''' </summary>
    Private Sub Timer8_sub_wsjtx()
        If wsjtx_last_adif_rec_mae < wsjtx_rec Then
            last_qso_data_adif = adif_last_str
            ft8_str_last_wsjtx = adif_last_str
            ft8_str_last = ft8_str_last_wsjtx
            add_adif_to_Hamlog_Timer8_sub()
            wsjtx_last_adif_rec_mae = wsjtx_rec
        End If

    End Sub
    ''' <summary>
    ''' Same rule as Timer8_sub_wsjtx, using the second program's counters and last-record field.
    ''' </summary>
    Private Sub Timer8_sub_jtdx()
        If jtdx_last_adif_rec_mae < jtdx_rec Then
            last_qso_data_adif = adif_last_str
            ft8_str_last_jtdx = adif_last_str
            ft8_str_last = adif_last_str
            add_adif_to_Hamlog_Timer8_sub()
            jtdx_last_adif_rec_mae = jtdx_rec
        End If

    End Sub

    ''' <summary>
    ''' An empty grid is left untouched. Otherwise columns and binding are removed and every style
    ''' is copied from a new grid, so a rebuild starts from default formatting.
    ''' </summary>
    Private Sub DGVClear(ByVal dgv As DataGridView)

        ' 既定の書式は新しい DataGridView のもの (Mono は Nothing を既定に戻さず描画できない)
        Dim dflt As New DataGridView
        With dgv
            If .Rows.Count > 0 Then
                .Columns.Clear()
                .DataSource = Nothing
                .DefaultCellStyle = dflt.DefaultCellStyle
                .RowHeadersDefaultCellStyle = dflt.RowHeadersDefaultCellStyle
                .RowHeadersVisible = True
                .RowTemplate.Height = 21
                .ColumnHeadersDefaultCellStyle = dflt.ColumnHeadersDefaultCellStyle
                .ColumnHeadersVisible = True
                .ColumnHeadersHeight = 23
                .TopLeftHeaderCell = dflt.TopLeftHeaderCell
                .AlternatingRowsDefaultCellStyle = dflt.AlternatingRowsDefaultCellStyle
                .AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.Single
                .GridColor = SystemColors.ControlDark
                .Refresh()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds DataGridView1 from digi2thw_log_tmp.csv and records the last contact as the
    ''' comparison baseline. The grid is hidden during the rebuild and shown again at the end.
    ''' </summary>
    Private Sub disp_1st_qso_log_sub()

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "")
            PrintLine(fileNo40, "Private Sub disp_1stqso_log_sub()")
        End If

        ' Stored here so Timer8_sub sees no change of program and does not trigger another reload.
        log_type_mae = log_type
        DataGridView1.Visible = False
        DGVClear(DataGridView1)
        DataGridView1.DefaultCellStyle.Font = New System.Drawing.Font("MSゴシック", 9)
        If DataGridView1.Rows.Count > 2 Then
            DataGridView1.Columns.Clear()
            DataGridView1.DataSource = Nothing
            DataGridView1.Refresh()
        End If

        ' Eight widths, one per column; a blank saved setting falls back to this list.
        DataGridView1_cell_width_initial = "50,75,50,100,80,40,35,35"
        If Trim(DataGridView1_cell_width) = "" Then
            DataGridView1_cell_width = DataGridView1_cell_width_initial
        End If

        Dim separator4() As String = {","}
        Dim words4() As String = DataGridView1_cell_width.Split(separator4, StringSplitOptions.None)
        TB.Columns.Add("No", Type.GetType("System.String"))
        TB.Columns.Add("Date", Type.GetType("System.String"))
        TB.Columns.Add("Time", Type.GetType("System.String"))
        TB.Columns.Add("Callsign", Type.GetType("System.String"))
        TB.Columns.Add("Freq", Type.GetType("System.String"))
        TB.Columns.Add("Mode", Type.GetType("System.String"))
        TB.Columns.Add("His", Type.GetType("System.String"))
        TB.Columns.Add("My", Type.GetType("System.String"))

        DataGridView1.RowHeadersVisible = False
        fileName4 = strPath + "digi2thw_log_tmp.csv"
        ' Each line needs at least eight comma-separated fields. Field 3 is skipped, the callsign
        ' is upper-cased, and the row number is counted from 1.
        If System.IO.File.Exists(fileName4) Then
            Dim i() As String = New String(7) {}
            fileName10 = strPath + "digi2thw_log_tmp.csv"
            Dim objSR As System.IO.StreamReader
            objSR = New System.IO.StreamReader(fileName10, System.Text.Encoding.Default)
            ffp = 1
            Do Until objSR.Peek() = -1
                tmp = objSR.ReadLine

                If error_log_flag = 1 Then
                    If InStr(tmp, ",") = 0 Then
                        PrintLine(fileNo40, "    この行には , が含まれていません。")
                    End If
                End If

                Dim separator As String() = {","}
                Dim words As String() = tmp.Split(separator, StringSplitOptions.None)
                i(0) = Microsoft.VisualBasic.Right("      " & ffp.ToString, 6)
                i(1) = words(0)
                i(2) = words(1)
                i(3) = UCase(words(2))
                i(4) = words(4)
                i(5) = words(5)
                i(6) = words(6)
                i(7) = words(7)
                TB.Rows.Add(i)

                ffp = ffp + 1
            Loop
            objSR.Close()
            ' tmp still holds the file's last line, used as the starting last-contact text.
            wsjtx_log_last_QSO_data_str = tmp
            wsjtx_log_last_QSO_data_str_mae = tmp

            DataGridView1.DataSource = TB
            For j = 0 To 7
                ' words4 must hold at least eight entries; each text entry is converted to a
                ' column width.
                DataGridView1.Columns.Item(j).Width = words4(j)
            Next j

            ' The view scrolls to the newest row only when the window is in its normal state.
            Select Case Me.WindowState
                Case FormWindowState.Normal
                    DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.Rows.Count - 1
            End Select
        End If

        DataGridView1.Visible = True



        buf = ""
        ' An empty list has no last contact to record.
        If DataGridView1.Rows.Count >= 2 Then
            For ii = 1 To 6
                buf = buf & (DataGridView1.Item(ii, DataGridView1.Rows.Count - 2).Value) & ","
            Next ii
            buf = buf & (DataGridView1.Item(7, DataGridView1.Rows.Count - 2).Value)
        End If
        DataGridView1_last_qso_data = buf
        wsjtx_log_last_QSO_data_str_mae = buf
        kidou_ji_flag = 1
        ' DataGridView1_diap_flag marks the columns as present, which the exit paths need before
        ' reading their widths.
        DataGridView1_diap_flag = 1
    End Sub

    ''' <summary>
    ''' Reads digi2thw_Form1_posi.ini, which must exist, and keeps the text after each key. Each
    ''' match is by substring, so key order in the file does not matter.
    ''' </summary>
    Private Sub load_posi_Form1()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  Private Sub load_posi_Form1()")
        End If

        fileName5 = strPath + "digi2thw_Form1_posi.ini"
        FileOpen(fileNo5, fileName5, OpenMode.Input)
        Do While Not EOF(fileNo5)
            Input(fileNo5, tmp)

            If InStr(tmp, "Form1_Top=") > 0 Then
                Form1_Top = Replace(tmp, "Form1_Top=", "")
            End If
            If InStr(tmp, "Form1_Left=") > 0 Then
                Form1_Left = Replace(tmp, "Form1_Left=", "")
            End If
            If InStr(tmp, "Form1_Height=") > 0 Then
                Form1_Height = Replace(tmp, "Form1_Height=", "")
            End If
            If InStr(tmp, "Form1_Width=") > 0 Then
                Form1_Width = Replace(tmp, "Form1_Width=", "")
            End If

        Loop
        FileClose(fileNo5)

    End Sub

    ''' <summary>
    ''' Overwrites the position file with four key=value lines in the format load_posi_Form1 reads.
    ''' </summary>
    Private Sub save_posi_Form1()
        If error_log_flag = 1 Then
        End If

        Form1_Top = Me.Top.ToString
        Form1_Left = Me.Left.ToString
        Form1_Height = Me.Height.ToString
        Form1_Width = Me.Width.ToString
        fileName5 = strPath + "digi2thw_Form1_posi.ini"
        FileOpen(fileNo5, fileName5, OpenMode.Output)
        PrintLine(fileNo5, "Form1_Top=" & Form1_Top)
        PrintLine(fileNo5, "Form1_Left=" & Form1_Left)
        PrintLine(fileNo5, "Form1_Height=" & Form1_Height)
        PrintLine(fileNo5, "Form1_Width=" & Form1_Width)
        FileClose(fileNo5)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub ExitToolStripMenuItem_Click()")
        End If

        ' Widths are saved only after the grid has been built, since the eight columns exist only
        ' then. Example: the default widths give "50,75,50,100,80,40,35,35".
        If DataGridView1_diap_flag = 1 Then
            DataGridView1_cell_width = DataGridView1.Columns(0).Width.ToString
            For ik = 1 To 6
                fp = DataGridView1.Columns(ik).Width
                DataGridView1_cell_width = DataGridView1_cell_width & "," & fp.ToString
            Next ik
            fp = DataGridView1.Columns(7).Width
            DataGridView1_cell_width = DataGridView1_cell_width & "," & fp.ToString

            ' ini_write_flag keeps the settings from being written twice when both exit paths run.
            If ini_write_flag = 0 Then
                ini_write()
                ini_write_flag = 1
            End If

        End If
        Exit_sub()
    End Sub

    Private Sub Exit_sub()
        Form1_Top = Me.Top
        Form1_Left = Me.Left
        Form1_Height = Me.Height
        Form1_Width = Me.Width
        save_posi_Form1()
        ' Both timers are stopped first so no tick runs during shutdown.
        Timer8.Enabled = False
        Timer2.Enabled = False
        If transfer_to_external_log = "Yes" Then
            ' The listener stops accepting first; each connected client then has its stream closed
            ' before its socket.
            If myListener_open_falg = 1 Then
                myListener.Stop()
                Dim i As Integer
                For i = 0 To myClient.GetLength(0) - 1
                    ' クライアントと接続されている場合
                    If Not myClient(i) Is Nothing Then
                        If myClient(i).objSck.Connected = True Then
                            ' ストリームを閉じる
                            myClient(i).objStm.Close()
                            ' 接続しているクライアントを閉じる
                            myClient(i).objSck.Close()
                        End If
                    End If
                Next
            End If
        End If
        If error_log_flag = 1 Then
            FileClose(fileNo40)
        End If
        ' When error_log_flag_Form1 is 0 the Form1 error log is deleted.
        If error_log_flag_Form1 = 0 Then
            Dim fileName As String = strPath + "error_digi2thw_Form1.log"
            If System.IO.File.Exists(fileName) = True Then
                Dim cFile As New System.IO.FileInfo(fileName)
                cFile.Delete()
            Else
            End If
        End If
        System.Windows.Forms.Application.Exit()

    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Exit_sub の Application.Exit からの FormClosing は済んでいる (Mono の Application.Exit は再入を防がない)
        If e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        ' Same width capture as the Exit menu path, so closing the window also saves column
        ' widths.
        If DataGridView1_diap_flag = 1 Then
            DataGridView1_cell_width = DataGridView1.Columns(0).Width.ToString
            For ik = 1 To 6
                fp = DataGridView1.Columns(ik).Width
                DataGridView1_cell_width = DataGridView1_cell_width & "," & fp.ToString
            Next ik
            fp = DataGridView1.Columns(7).Width
            DataGridView1_cell_width = DataGridView1_cell_width & "," & fp.ToString

            If ini_write_flag = 0 Then
                ini_write()
                ini_write_flag = 1
            End If

        End If
        Exit_sub()

    End Sub

    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Form1_Resize_sub()
    End Sub

End Class
