' Finds out which of four supported logging programs is running by scanning window titles, then
' sets up log counts and the first QSO list for it. Timer1_Tick polls the titles that
' get_EnumWindows_sub leaves in EnumWindows_ary and EnumWindows_fp. Once a title matches, it stops
' polling, shows a notice and calls kidou_1st_qso_log_sub, then Timer8_sub_1st, then turns on
' Timer8. Timer8_sub_1st scans again, puts version text and record counts in the labels, and
' stores a baseline count for every log file it finds. It then picks adif_log_file_path and
' log_type, or ends the program. All of these steps share form-level fields instead of passing
' parameters.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every tick until some program's window title is recognised. Each tick repeats the
    ''' whole scan from scratch.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ' These fields are zeroed so that no match from the previous tick carries over. The loop
        ' below reads the first EnumWindows_fp entries that get_EnumWindows_sub leaves behind.
        EnumWindows_fp = 0
        wsjtx_flag = 0
        JTDX_flag = 0
        kidou_exe_name = ""

        get_EnumWindows_sub()

        Dim s As String

        For i = 0 To EnumWindows_fp - 1

            s = EnumWindows_ary(i)

            ' Commas are dropped and runs of spaces are shrunk, so that Split(" ") later yields
            ' clean tokens. Each Replace pass roughly halves a run: five spaces become three, then
            ' two, then one. Twenty-one passes are enough for any realistic title.
            s = Replace(s, ",", "")
            For i2 = 0 To 20
                s = Replace(s, "  ", " ")
            Next
            ' A title matches only if it holds the program name and the author marker, and does
            ' not hold the name tested in the next branch. When several titles match, the last one
            ' in EnumWindows_ary sets Label9 and log_type.
            If InStr(s, "WSJT-X") > 0 Then
                If InStr(s, "by K1JT") > 0 Then
                    If InStr(s, "JTDX") = 0 Then
                        Label9.Text = "WSJT-X"
                        log_type = "WSJT-X"
                        kidou_exe_name = "WSJT-X"
                        kidou_type_flag = 1
                    End If
                End If
            End If

            ' Titles containing "digi2thw" are never taken. A title matches here only if it
            ' contains "HF" and does not contain "Wide Graph".
            If InStr(s, "digi2thw") = 0 Then
                If InStr(s, "JTDX") > 0 Then
                    If InStr(s, "HF") > 0 Then
                        If InStr(s, "Wide Graph") = 0 Then
                            Label9.Text = "JTDX"
                            log_type = "JTDX"
                            kidou_exe_name = "JTDX"
                            kidou_type_flag = 1
                        End If
                    End If
                End If
            End If

            If InStr(s, "digi2thw") = 0 Then
                If InStr(s, "JS8Call") > 0 Then
                    If InStr(s, "de KN4CRD") > 0 Then
                        Label9.Text = "JS8Call"
                        log_type = "JS8Call"
                        kidou_exe_name = "JS8Call"
                        kidou_type_flag = 1
                    End If
                End If
            End If

            ' The word version must have a space on each side, so it does not match inside longer
            ' words.
            If InStr(s, "MSHV") > 0 Then
                If InStr(s, " version ") > 0 Then
                    Label9.Text = "MSHV"
                    log_type = "MSHV"
                    kidou_exe_name = "MSHV"
                    kidou_type_flag = 1
                End If
            End If

        Next

        ' kidou_type_flag is set by any branch above. Once it is set, polling stops and the
        ' startup sequence runs.
        If kidou_type_flag = 1 Then


            Timer1.Enabled = False
            Label10.Text = log_type & " が起動しました。"
            Label10.ForeColor = Color.Blue
            ' Refresh repaints the label before Hamlog.Sleep(1000) blocks the UI thread, so the
            ' notice is shown for that pause. It is cleared afterwards.
            Label10.Refresh()
            Hamlog.Sleep(1000)
            Label10.Text = ""
            Label10.Refresh()

            Timer1.Enabled = False
            ' The QSO list is loaded first, using the log_type found above. Timer8_sub_1st then
            ' rescans the windows and sets up the counts.
            kidou_1st_qso_log_sub()
            Timer8_sub_1st()
            ' Timer8_sub_1st turns Timer8 off when it finds a log file. This line turns Timer8
            ' back on after that call returns, whatever the call did.
            Timer8.Enabled = True
            ' WSJT-X の UDP (N1MM) 受信は WSJT-X が見つかってから始める (Form1_Activated の時点ではまだ不明)
            If log_type = "WSJT-X" And wsjtx_use_udp_n1mm_to_log = "Yes" Then wsjtx_udp_n1mm_start_sub()

        Else


            ' Nothing was recognised, so a red waiting message is shown and the next tick tries
            ' again.
            Label10.Text = "起動待機中．．．．"
            Label10.ForeColor = Color.Red
            Label10.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Rescans the window titles and fills the form title and the version and count labels for each
    ''' recognised program. It records each program's current record count as a baseline in the
    ''' *_last_adif_rec_mae fields. It then decides which log file and log_type to use from the
    ''' running flags.
    ''' </summary>
    Private Sub Timer8_sub_1st()

        If error_log_flag = 1 Then
            ' When error logging is on, the method name is written as a trace line to fileNo40.
            PrintLine(fileNo40, "  Private Sub Timer8_sub_1st()")
        End If
        EnumWindows_fp = 0
        wsjtx_flag = 0
        JTDX_flag = 0
        kidou_exe_name = ""
        get_EnumWindows_sub()

        Dim s As String
        Dim s3 As String
        Dim s4 As String
        Dim ret As DialogResult


        For i = 0 To EnumWindows_fp - 1

            s = EnumWindows_ary(i)

            s = Replace(s, ",", "")
            For i2 = 0 To 20
                s = Replace(s, "  ", " ")
            Next

            If InStr(s, "WSJT-X") > 0 Then
                If InStr(s, "by K1JT") > 0 Then
                    If InStr(s, "JTDX") = 0 Then
                        Label9.Text = "WSJT-X"
                        log_type = "WSJT-X"
                        kidou_exe_name = "WSJT-X"
                        me_str_2 = UCase(log_type)
                        Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4
                        ' s3 is built from the first two space-separated tokens of the cleaned
                        ' title. For example, "Name v1 by X" gives "Name v1".
                        Dim words() As String = s.Split(" ")
                        s3 = words(0) & " " & words(1)
                        Label11.Text = s3
                        ' wsjtx_flag counts the program as running only when its log file also
                        ' exists. A window with no log leaves the flag at 0.
                        If IO.File.Exists(wsjtx_log_path) Then
                            adif_log_file_path = wsjtx_log_path
                            ' count_adif_sub works on adif_log_file_path, which is why that field
                            ' is set just before the call. The count is then read back from
                            ' adif_counts.
                            count_adif_sub()
                            wsjtx_rec = adif_counts
                            wsjtx_flag = 1
                            ' The count is right-aligned in six characters: 123 becomes "     123"
                            ' and then "   123".
                            Label12.Text = Microsoft.VisualBasic.Right("     " & adif_counts.ToString, 6) & " 件"
                            Label12.Enabled = True
                            ' This baseline record count is kept so that later processing can tell
                            ' when new records are added.
                            wsjtx_last_adif_rec_mae = wsjtx_rec
                            Timer8.Enabled = False
                            use_log_path = wsjtx_log_path
                        End If
                    End If
                End If
            End If

            If InStr(s, "digi2thw") = 0 Then
                If InStr(s, "JTDX") > 0 Then
                    If InStr(s, "HF") > 0 Then
                        If InStr(s, "Wide Graph") = 0 Then
                            Label9.Text = "JTDX"
                            log_type = "JTDX"
                            kidou_exe_name = "JTDX"
                            me_str_2 = UCase(log_type)
                            Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4
                            Dim words() As String = s.Split(" ")
                            ' For this title format, the version label uses the first and fifth
                            ' tokens.
                            s4 = words(0) & " " & words(4)
                            Label13.Text = s4
                            If IO.File.Exists(jtdx_log_path) Then
                                jtdx_flag = 1
                                adif_log_file_path = jtdx_log_path
                                count_adif_sub()
                                jtdx_rec = adif_counts
                                Timer8.Enabled = False
                                Label14.Text = Microsoft.VisualBasic.Right("     " & adif_counts.ToString, 6) & " 件"
                                Label14.Enabled = True
                                jtdx_last_adif_rec_mae = jtdx_rec
                                use_log_path = jtdx_log_path
                            End If
                        End If
                    End If
                End If
            End If


            If InStr(s, "digi2thw") = 0 Then
                If InStr(s, "JS8Call") > 0 Then
                    If InStr(s, "de KN4CRD") > 0 Then
                        Label9.Text = "JS8Call"
                        log_type = "JS8Call"
                        kidou_exe_name = "JS8Call"
                        Dim words() As String = s.Split(" ")
                        ' Parentheses are stripped from the fourth token, so "(1.2)" becomes "1.2"
                        ' before it is joined with the first token.
                        words(3) = Replace(words(3), "(", "")
                        words(3) = Replace(words(3), ")", "")
                        s4 = words(0) & " " & words(3)
                        Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4

                        ' The labels for this program and the next are written only when
                        ' js8call_mshv_disp_flag is "Yes". The counts and baselines are still
                        ' stored either way.
                        If js8call_mshv_disp_flag = "Yes" Then
                            Label8.Text = s4
                        End If


                        If IO.File.Exists(js8call_log_path) Then
                            js8call_flag = 1
                            adif_log_file_path = js8call_log_path
                            count_adif_sub()
                            js8call_rec = adif_counts
                            Timer8.Enabled = False
                            If js8call_mshv_disp_flag = "Yes" Then
                                Label15.Text = Microsoft.VisualBasic.Right("     " & adif_counts.ToString, 6) & " 件"
                                Label15.Enabled = True
                            End If
                            js8call_last_adif_rec_mae = js8call_rec
                            use_log_path = js8call_log_path
                        End If
                    End If
                End If
            End If

            If InStr(s, "MSHV") > 0 Then
                If InStr(s, " version ") > 0 Then
                    Label9.Text = "MSHV"
                    log_type = "MSHV"
                    kidou_exe_name = "MSHV"
                    me_str_2 = UCase(log_type)
                    Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4
                    Dim words() As String = s.Split(" ")
                    s4 = words(0) & " " & words(4) & " ver " & words(4)
                    If js8call_mshv_disp_flag = "Yes" Then
                        Label16.Text = s4
                    End If
                    If IO.File.Exists(mshv_log_path) Then
                        Dim lineCount As Integer
                        Dim lines As String()
                        ' This log is a plain text file, not ADIF, so records come from the line
                        ' count. It is read with the system's default ANSI encoding.
                        lines = IO.File.ReadAllLines(mshv_log_path, Encoding.Default)
                        lineCount = lines.Count
                        ' A 10-line file gives mshv_rec 6. A 3-line file is clamped to 0.
                        mshv_flag = 1
                        ' A log of fewer than four lines holds no record yet.
                        mshv_rec = Math.Max(lineCount - 4, 0)
                        Timer8.Enabled = False
                        If js8call_mshv_disp_flag = "Yes" Then
                            Label17.Text = Microsoft.VisualBasic.Right("     " & mshv_rec.ToString, 6) & " 件"
                            Label17.Enabled = True
                        End If
                        mshv_last_adif_rec_mae = mshv_rec
                        ' MSHV_QSOs_old starts from the same line-based count as the baseline.
                        MSHV_QSOs_old = mshv_rec
                        use_log_path = mshv_log_path
                    End If
                End If
            End If

        Next

        ' A log whose program is not running is still counted and its last entry kept as a
        ' baseline. The greyed-out label shows that program is idle. The shared last entry and the
        ' running program's name are left to the program that runs.
        If wsjtx_flag = 0 Then
            If IO.File.Exists(wsjtx_log_path) Then
                Label11.Text = "WSJT-X 起動していない"
                adif_log_file_path = wsjtx_log_path
                count_adif_sub()
                wsjtx_rec = adif_counts
                Label12.Text = Microsoft.VisualBasic.Right("     " & adif_counts.ToString, 6) & " 件"
                Label12.Enabled = False
                wsjtx_last_adif_rec_mae = wsjtx_rec
                If kidou_exe_name = "" Then last_qso_data_adif = adif_last_str
                If kidou_exe_name = "" Then ft8_str_last = adif_last_str
                ' The per-program last entry is always stored, even when another program is the
                ' one running.
                ft8_str_last_wsjtx = adif_last_str
                If kidou_exe_name = "" Then Label9.Text = ""
            End If
        End If
        If JTDX_flag = 0 Then
            If IO.File.Exists(jtdx_log_path) Then
                Label13.Text = "JTDX 起動していない"
                adif_log_file_path = jtdx_log_path
                count_adif_sub()
                jtdx_rec = adif_counts
                jtdx_last_adif_rec_mae = jtdx_rec
                If kidou_exe_name = "" Then last_qso_data_adif = adif_last_str
                If kidou_exe_name = "" Then ft8_str_last = adif_last_str
                ft8_str_last_jtdx = adif_last_str
                Label14.Text = Microsoft.VisualBasic.Right("     " & adif_counts.ToString, 6) & " 件"
                Label14.Enabled = False
                If kidou_exe_name = "" Then Label9.Text = ""
            End If
        End If
        If js8call_flag = 0 Then
            If IO.File.Exists(js8call_log_path) Then
                If js8call_mshv_disp_flag = "Yes" Then
                    Label8.Text = "JS8Call 起動していない"
                End If
                adif_log_file_path = js8call_log_path
                count_adif_sub()
                js8call_rec = adif_counts
                js8call_last_adif_rec_mae = js8call_rec
                If kidou_exe_name = "" Then last_qso_data_adif = adif_last_str
                ft8_str_last_js8call = adif_last_str
                If kidou_exe_name = "" Then ft8_str_last = adif_last_str
                If js8call_mshv_disp_flag = "Yes" Then
                    Label15.Text = Microsoft.VisualBasic.Right("     " & adif_counts.ToString, 6) & " 件"
                    Label15.Enabled = False
                End If
                If kidou_exe_name = "" Then Label9.Text = ""
            End If
        End If
        If mshv_flag = 0 Then
            ' A file with fewer than four lines is skipped, so that the index lineCount - 4 below
            ' is never negative.
            If IO.File.Exists(mshv_log_path) AndAlso IO.File.ReadAllLines(mshv_log_path).Length >= 4 Then
                If js8call_mshv_disp_flag = "Yes" Then
                    Label16.Text = "MSHV 起動していない"
                End If
                Dim lineCount As Integer
                Dim lines As String()
                lines = IO.File.ReadAllLines(mshv_log_path, Encoding.Default)
                lineCount = lines.Count
                ' The fourth line from the end is taken as the last entry; a shorter log is left
                ' out above.
                If kidou_exe_name = "" Then ft8_str_last = lines(lineCount - 4)
                mshv_rec = lineCount
                mshv_last_adif_rec_mae = mshv_rec
                ' With 10 lines the index is 6, the seventh line. That same line goes into
                ' last_qso_data_adif and ft8_str_last_mshv.
                If kidou_exe_name = "" Then last_qso_data_adif = lines(lineCount - 4)
                ft8_str_last_mshv = lines(lineCount - 4)
                If js8call_mshv_disp_flag = "Yes" Then
                    Label17.Text = Microsoft.VisualBasic.Right("     " & mshv_rec.ToString, 6) & " 件"
                    Label17.Enabled = False
                End If
                If kidou_exe_name = "" Then Label9.Text = ""
            End If
        End If

        ' The running flags decide the outcome: none running, exactly one running, or more than
        ' one running.
        If wsjtx_flag = 0 And JTDX_flag = 0 And js8call_flag = 0 And mshv_flag = 0 Then
            If end_flag = 0 Then
                ' The first time no program is found, end_flag is only set to 1. A later call that
                ' again finds none reaches End, which stops the application at once.
                end_flag = 1
            Else
                End
            End If
            If ret = Windows.Forms.DialogResult.Yes Then

                end_flag = 1
                End
            ElseIf ret = Windows.Forms.DialogResult.No Then
                Dim hou As New Form11
                hou.ShowDialog(Me)
                hou.Dispose()
            ElseIf ret = Windows.Forms.DialogResult.Cancel Then
                End
            End If
        ElseIf wsjtx_flag = 1 And JTDX_flag = 0 And js8call_flag = 0 And mshv_flag = 0 Then
            ' With exactly one program running, adif_log_file_path and log_type are reset to it.
            ' This replaces whatever path the not-running blocks above left in adif_log_file_path.
            adif_log_file_path = wsjtx_log_path
            log_type = "WSJT-X"
        ElseIf wsjtx_flag = 0 And JTDX_flag = 1 And js8call_flag = 0 And mshv_flag = 0 Then
            adif_log_file_path = jtdx_log_path
            log_type = "JTDX"
        ElseIf wsjtx_flag = 0 And JTDX_flag = 0 And js8call_flag = 1 And mshv_flag = 0 Then
            adif_log_file_path = js8call_log_path
            log_type = "JS8Call"
        ElseIf wsjtx_flag = 0 And JTDX_flag = 0 And js8call_flag = 0 And mshv_flag = 1 Then
            adif_log_file_path = mshv_log_path
            log_type = "MSHV"
        ElseIf wsjtx_flag + JTDX_flag + js8call_flag + mshv_flag > 1 Then
            If Hard_link_str <> "Yes" Then
                MessageBox.Show("JTDX , WSJT-X , JS8Call , MSHV の" & vbCrLf & vbCrLf & "二つ以上の同時起動はしないで下さい。")
                Application.Exit()
            End If
        End If

        ' When the JTAlert log option is "Yes", Label9 shows that name instead of the detected
        ' program.
        If use_jtalert_log_flag = "Yes" Then
            Label9.Text = "JTAlert"
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the first QSO list. ListBox1 is emptied first, then the log is read and displayed,
    ''' but only if log_type is not blank.
    ''' </summary>
    Private Sub kidou_1st_qso_log_sub()

        If error_log_flag = 1 Then
        End If

        ' The list is cleared even when log_type is blank, so no program known means an empty
        ' list.
        ListBox1.Items.Clear()

        If Trim(log_type) <> "" Then
            read_1st_qso_log_sub()
            disp_1st_qso_log_sub()
        End If

    End Sub

End Class
