' Lays out the main grid and its controls, adds the latest CSV QSO as a new grid row, opens the
' settings dialog, and turns the last logged QSO into the *_thw fields. AppendtoHDB_sub_from_adi_1
' reads last_qso_data_adif through read_adif_sub or read_mshv_sub. It then normalises the date,
' time, call, frequency and remarks, calling helpers such as UTC_to_JST_sub and check_JA_DX_sub
' that pass results through form-level fields. string_clear_sub blanks those shared strings. No
' method here takes parameters or returns a value; all data moves through fields of the form.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Two layouts: with js8call_mshv_disp_flag "Yes" the grid starts 25 pixels lower and is 25
    ''' shorter. For a 600-high form that gives grid height 380 against 405 otherwise, and the
    ''' bottom control row lands at Top 535 in both cases.
    ''' </summary>
    Private Sub Form1_Resize_sub()

        With DataGridView1
            If js8call_mshv_disp_flag = “Yes” Then
                .Top = 130
                .Width = Me.Width - 40
                .Height = Me.Height - 220
                Button1.Left = .Width - 95
                Button3.Top = .Height + 155
                Button2.Top = .Height + 155
                Button2.Left = 45
                Button4.Left = 9
                Button2.Top = .Height + 155
                Button4.Top = .Height + 155
                TextBox1.Top = .Height + 155
                Label5.Top = .Height + 160
                Label6.Top = .Height + 160
                Label7.Top = .Height + 160
                Label18.Top = .Height + 160
                Label19.Top = .Height + 160
                CheckBox1.Top = .Height + 157
                ' Label10 sits 20 pixels above the bottom control row in both layouts.
                Label10.Top = .Height + 135
            Else
                .Top = 105
                .Width = Me.Width - 40
                .Height = Me.Height - 195
                Button1.Left = .Width - 95
                Button2.Left = 45
                Button4.Left = 9
                Button2.Top = .Height + 130
                Button4.Top = .Height + 130
                Button3.Top = .Height + 130
                TextBox1.Top = .Height + 132
                Label6.Top = .Height + 135
                Label5.Top = .Height + 135
                Label6.Top = .Height + 135
                Label7.Top = .Height + 135
                Label18.Top = .Height + 135
                Label19.Top = .Height + 135
                CheckBox1.Top = .Height + 135
                Label10.Top = .Height + 110
            End If

        End With
    End Sub

    Private Sub add_last_QSO_data_to_DataGridView1_sub_new_adif()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "add_last_QSO_data_to_DataGridView1_sub_new_adif")
        End If
        ' Read before the row is added, so the new row's number is the row count before it; for
        ' example, 12 becomes "    12", right-aligned in six characters.
        ffp = DataGridView1.RowCount
        If Trim(last_qso_data_csv) <> "" Then
            If error_log_flag = 1 Then
                If InStr(last_qso_data_csv, ",") = 0 Then
                    PrintLine(fileNo40, "    この行には , が含まれていません。")
                End If
            End If

            Dim delimiterChar As String() = {","}
            Dim text As String = last_qso_data_csv
            ' The CSV needs at least eight fields or the indexing below fails; field 3 is never
            ' copied, so grid column 4 takes field 4.
            Dim words As String() = text.Split(delimiterChar, StringSplitOptions.None)
            wsjtx_log_last_QSO_data_str_ary(0) = Microsoft.VisualBasic.Right("      " & ffp.ToString, 6)
            wsjtx_log_last_QSO_data_str_ary(1) = words(0)
            wsjtx_log_last_QSO_data_str_ary(2) = words(1)
            wsjtx_log_last_QSO_data_str_ary(3) = words(2)  'freq
            wsjtx_log_last_QSO_data_str_ary(4) = words(4)  'mode
            wsjtx_log_last_QSO_data_str_ary(5) = words(5)
            wsjtx_log_last_QSO_data_str_ary(6) = words(6)
            wsjtx_log_last_QSO_data_str_ary(7) = words(7)
            TB.Rows.Add(wsjtx_log_last_QSO_data_str_ary)
            ' bbuf0 is filled with the first six columns, each followed by a space.
            bbuf0 = ""
            For i = 0 To 5
                bbuf0 += wsjtx_log_last_QSO_data_str_ary(i) & " "
            Next
            ' Only the Normal window state scrolls to the newest row; the Maximized and Minimized
            ' states leave the scroll position alone.
            Select Case WindowState
                Case FormWindowState.Maximized

                Case FormWindowState.Normal
                    DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.Rows.Count - 1
            End Select

        End If
    End Sub

    Private Sub ConfigToolStripMenuItem_Click_()
        ' Both timers stop before the modal settings dialog and are not restarted in this method.
        Timer8.Enabled = False
        Timer2.Enabled = False
        Dim FSet As New Form3
        FSet.ShowDialog(Me)
        FSet.Dispose()
    End Sub

    ''' <summary>
    ''' Blanks the per-QSO strings so that a field absent from the next record comes out empty
    ''' instead of carrying over.
    ''' </summary>
    Private Sub string_clear_sub()
        ymd_thw = ""
        hhmm_thw = ""
        sent_thw = ""
        rcvd_thw = ""
        mode_thw = ""
        freq_thw = ""
        code_thw = ""
        gl_thw = ""
        name_thw = ""
        qth_thw = ""
        rmks1_thw = ""
        rmks2_thw = ""
        name_adi = ""
        mode_adi = ""
        get_code = ""
        gl_adi = ""
        name_adi = ""
        name_text_data_V = ""
        jcc_text_data_V = ""
        qth_text_data_V = ""
        rmks_text_data_V = ""
        tx_pwr_adi = ""
        qslmsg_adi = ""
        comment_adi = ""
    End Sub

    Private Sub AppendtoHDB_sub_from_adi_1()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub AppendtoHDB_sub_from_adi_1()")
        End If


        koumoku_data(0) = tx_pwr_adi
        koumoku_data(1) = qslmsg_adi
        koumoku_data(2) = comment_adi

        ' When last_qso_data_adif is blank nothing is built, and the *_thw fields keep their
        ' previous values.
        If Trim(last_qso_data_adif) <> "" Then
            If error_log_flag = 1 Then
                If InStr(last_qso_data_adif, "<") = 0 Then
                    PrintLine(fileNo40, "    この行には < が含まれていません。")
                End If
            End If
            adif_sub_str = last_qso_data_adif
            ' With mshv_flag = 1 the text in ft8_str_last_mshv is read instead of the ADIF string;
            ' the *_adi fields used below are read after either call.
            If mshv_flag = 1 Then
                mshv_sub_str = ft8_str_last_mshv
                read_mshv_sub()
                'set in common above
            Else
                read_adif_sub()
                'set in common above 事前に読み取る
            End If

            mode_thw = mode_adi
            thw_call = call_adi
            call_thw = thw_call
            calls_chk = thw_call
            Call get_THW_code_and_qth_sub()     'thw各種情報の入手
            'date and time
            If InStr(ymd_adi, "-") > 0 Then
                buf0 = Microsoft.VisualBasic.Left(ymd_adi, 4)
                buf1 = Mid(ymd_adi, 6, 2)
                buf2 = Microsoft.VisualBasic.Right(ymd_adi, 2)
                adi_date = buf0 & "/" & buf1 & "/" & buf2
            ElseIf InStr(ymd_adi, "/") > 0 Then
                adi_date = ymd_adi
            Else
                buf0 = Microsoft.VisualBasic.Left(ymd_adi, 4)
                buf1 = Mid(ymd_adi, 5, 2)
                buf2 = Mid(ymd_adi, 7, 2)
                adi_date = buf0 & "/" & buf1 & "/" & buf2
            End If
            ymd_utc = adi_date  'yyyy/mm/dd
            ymd_thw_utc = adi_date

            ' Either "hh:mm" or "hhmm" gives hours and minutes; for example, "0915" yields
            ' "09:15U" for the UTC field and "09:15" for hhmm_utc.
            If InStr(hhmm_adi, ":") > 0 Then
                buf3 = Microsoft.VisualBasic.Left(hhmm_adi, 2)
                buf4 = Mid(hhmm_adi, 4, 2)
            ElseIf InStr(hhmm_adi, ":") = 0 Then
                buf3 = Microsoft.VisualBasic.Left(hhmm_adi, 2)
                buf4 = Microsoft.VisualBasic.Right(hhmm_adi, 2)
            End If
            hhmm_thw_utc = buf3 & ":" & buf4 & "U"
            hhmm_utc = buf3 & ":" & buf4
            UTC_to_JST_sub()
            calls_chk = call_adi
            ' Removes suffixes /0 to /9 and the portable and power marks. "/QRPP" must go before
            ' "/QRP", and "/MM" before "/M", or a stray "P" or "M" would remain.
            For i = 0 To 9
                calls_chk = Replace(calls_chk, "/" & CStr(i), "")
            Next
            calls_chk = Replace(calls_chk, "/QRPP", "")
            calls_chk = Replace(calls_chk, "/QRP", "")
            calls_chk = Replace(calls_chk, "/P", "")
            calls_chk = Replace(calls_chk, "/MM", "")
            calls_chk = Replace(calls_chk, "/M", "")

            ' Any remaining prefix/call pair keeps the shorter part; for example, "W6/JA1ABC"
            ' gives "W6". Equal lengths keep the right part, and only the first two parts are
            ' compared.
            If InStr(calls_chk, "/") <> 0 Then
                Dim delimiterChar As String() = {"/"}
                Dim text As String = calls_chk
                Dim words As String() = text.Split(delimiterChar, StringSplitOptions.None)
                call_l = words(0)
                call_r = words(1)
                If Len(call_l) < Len(call_r) Then
                    calls_chk = call_l
                Else
                    calls_chk = call_r
                End If
            End If
            check_JA_DX_sub()
            'time
            ymd_thw_jst = Microsoft.VisualBasic.Right(ymd_jst, 8)
            hhmm_thw_jst = hhmm_jst & "J"
            ' "all_utc" and "all_jst" force one time base, while "ja_jst" uses JST only when
            ' ja_dx_chk is "ja". Any other setting leaves ymd_thw and hhmm_thw unchanged.
            If time_utc_jst = "all_utc" Then
                ymd_thw = ymd_thw_utc
                hhmm_thw = hhmm_thw_utc
            ElseIf time_utc_jst = "ja_jst" Then
                If ja_dx_chk = "ja" Then
                    ymd_thw = ymd_thw_jst
                    hhmm_thw = hhmm_thw_jst
                Else
                    ymd_thw = ymd_thw_utc
                    hhmm_thw = hhmm_thw_utc
                End If
            ElseIf time_utc_jst = "all_jst" Then
                ymd_thw = ymd_thw_jst
                hhmm_thw = hhmm_thw_jst
            End If
            'sent and rcvd
            sent_thw = sent_adi
            rcvd_thw = rcvd_adi
            'freq
            'freq = "7.074.00" のような形式だ

            If send_freq_to_thw = "Yes" Then
                If send_freq_type = "Real_frequency" Then
                    freq_thw = freq_adi
                Else

                    check_qrg_freq = freq_adi
                    check_qrg_freq_sub()
                End If

                ' Keeps the first dotted part and exactly three digits of the second, padding with
                ' zeros: "7.074.00" gives "7.074", and "14.07" gives "14.070".
                If InStr(freq_thw, ".") > 0 Then
                    'freq = "7.074.00" のような形式だ
                    Dim delimiterChar As String() = {"."}
                    Dim text As String = freq_thw
                    Dim words As String() = text.Split(delimiterChar, StringSplitOptions.None)
                    freq_thw = words(0) & "." & Microsoft.VisualBasic.Left(words(1) & "000", 3)
                End If
            Else
                freq_thw = ""
            End If
            'mode
            mode_thw = mode_adi
            'code_thw
            code_thw = get_code
            'gl_thw
            gl_thw = gl_adi
            'name_thw
            name_thw = name_adi
            qsl_thw = QSL_str
            'qth_thw
            qth_thw = entity_name
            rmks1_thw = ""
            rmks2_thw = ""
            ' Filled again after the parse and lookups, with log_type in slot 3. The digit codes
            ' below index this array by koumoku_mei position, so both must stay in the same order.
            koumoku_data(0) = tx_pwr_adi
            koumoku_data(1) = qslmsg_adi
            koumoku_data(2) = comment_adi
            koumoku_data(3) = log_type

            ' The order setting needs at least four comma-separated names, or words(3) fails. Each
            ' of the first four names is turned into the digit of its matching koumoku_mei entry,
            ' and names with no match are skipped.
            If InStr(rmks1_koumoku_jun, ",") > 0 Then
                Dim delimiterChar As String() = {","}
                Dim text As String = rmks1_koumoku_jun
                Dim words As String() = text.Split(delimiterChar, StringSplitOptions.None)
                buf1 = ""
                For i = 0 To 3
                    For j = 0 To 3
                        If words(i) = koumoku_mei(j) Then
                            buf1 = buf1 & j.ToString
                        End If
                    Next
                Next
                tmp1 = buf1
                rmks1_thw = ""
                ' The digits are replayed in order; for example, "20" gives comment_adi followed
                ' by tx_pwr_adi, each with a trailing space.
                For i = 1 To Len(buf1)
                    fp = Val(Mid(buf1, i, 1))
                    rmks1_thw = rmks1_thw & koumoku_data(fp) & " "
                Next
            End If

            If InStr(rmks2_koumoku_jun, ",") > 0 Then
                Dim delimiterChar As String() = {","}
                Dim text As String = rmks2_koumoku_jun
                Dim words As String() = text.Split(delimiterChar, StringSplitOptions.None)
                buf2 = ""
                For i = 0 To 3
                    For j = 0 To 3
                        If words(i) = koumoku_mei(j) Then
                            buf2 = buf2 & j.ToString
                        End If
                    Next
                Next
                tmp2 = buf2
                rmks2_thw = ""
                For i = 1 To Len(buf2)
                    fp = Val(Mid(buf2, i, 1))
                    rmks2_thw = rmks2_thw & koumoku_data(fp) & " "

                Next
            End If
            ' Trimming removes the trailing space and any blank values at either end.
            rmks1_thw = Trim(rmks1_thw)
            rmks2_thw = Trim(rmks2_thw)
            'dx_thw
            If ja_dx_chk = "ja" Then
                If ja_dx_flag_zero = "Yes" Then
                    dx_thw = "0"
                Else
                    dx_thw = "8"
                End If
            Else
                dx_thw = "8"
            End If

        End If 'データあり
    End Sub

End Class
