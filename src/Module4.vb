''' <summary>
''' Loads three data files from the folder in strPath into shared module-level storage and matches a
''' dial frequency against the loaded band table. read_qrg_list_csv_sub fills the fixed-size qrg
''' arrays and leaves qrg_list_ary_fp at the last filled index. check_qrg_freq_sub uses that index
''' as its scan bound, so the reader must run before any check. The cty and Call_grid readers append
''' rows to parallel Lists, where one index describes one file row, and they never clear them, so a
''' second call appends duplicate rows.
''' </summary>
Module Module4

    Public call_grid_call, call_grid_grid As String
    Public index_beem As Integer
    Public get_beem, get_continent, get_entity, hb9hqx_exe_path, jtdx_exe_path, wsjt_x_exe_path As String
    Public check_qrg_freq As String
    Public qrg_list_ary_fp As Integer
    Public thw_callsign_A_ary As New List(Of String)
    Public thw_callsign_B_ary As New List(Of String)
    Public thw_callsign_C_ary As New List(Of String)
    Public thw_callsign_D_ary As New List(Of String)
    Public thw_callsign_E_ary As New List(Of String)
    Public thw_callsign_F_ary As New List(Of String)
    Public thw_callsign_G_ary As New List(Of String)
    Public thw_callsign_H_ary As New List(Of String)
    Public thw_callsign_I_ary As New List(Of String)
    Public thw_callsign_J_ary As New List(Of String)
    Public thw_callsign_K_ary As New List(Of String)
    Public thw_callsign_L_ary As New List(Of String)
    Public thw_callsign_M_ary As New List(Of String)
    Public thw_callsign_N_ary As New List(Of String)
    Public thw_callsign_O_ary As New List(Of String)
    Public thw_callsign_P_ary As New List(Of String)
    Public thw_callsign_Q_ary As New List(Of String)
    Public thw_callsign_R_ary As New List(Of String)
    Public thw_callsign_S_ary As New List(Of String)
    Public thw_callsign_T_ary As New List(Of String)
    Public thw_callsign_U_ary As New List(Of String)
    Public thw_callsign_V_ary As New List(Of String)
    Public thw_callsign_W_ary As New List(Of String)
    Public thw_callsign_X_ary As New List(Of String)
    Public thw_callsign_Y_ary As New List(Of String)
    Public thw_callsign_Z_ary As New List(Of String)
    Public thw_callsign_0_ary As New List(Of String)
    Public thw_callsign_1_ary As New List(Of String)
    Public thw_callsign_2_ary As New List(Of String)
    Public thw_callsign_3_ary As New List(Of String)
    Public thw_callsign_4_ary As New List(Of String)
    Public thw_callsign_5_ary As New List(Of String)
    Public thw_callsign_6_ary As New List(Of String)
    Public thw_callsign_7_ary As New List(Of String)
    Public thw_callsign_8_ary As New List(Of String)
    Public thw_callsign_9_ary As New List(Of String)
    Public mng_callsign_A_ary As New List(Of String)
    Public mng_callsign_B_ary As New List(Of String)
    Public mng_callsign_C_ary As New List(Of String)
    Public mng_callsign_D_ary As New List(Of String)
    Public mng_callsign_E_ary As New List(Of String)
    Public mng_callsign_F_ary As New List(Of String)
    Public mng_callsign_G_ary As New List(Of String)
    Public mng_callsign_H_ary As New List(Of String)
    Public mng_callsign_I_ary As New List(Of String)
    Public mng_callsign_J_ary As New List(Of String)
    Public mng_callsign_K_ary As New List(Of String)
    Public mng_callsign_L_ary As New List(Of String)
    Public mng_callsign_M_ary As New List(Of String)
    Public mng_callsign_N_ary As New List(Of String)
    Public mng_callsign_O_ary As New List(Of String)
    Public mng_callsign_P_ary As New List(Of String)
    Public mng_callsign_Q_ary As New List(Of String)
    Public mng_callsign_R_ary As New List(Of String)
    Public mng_callsign_S_ary As New List(Of String)
    Public mng_callsign_T_ary As New List(Of String)
    Public mng_callsign_U_ary As New List(Of String)
    Public mng_callsign_V_ary As New List(Of String)
    Public mng_callsign_W_ary As New List(Of String)
    Public mng_callsign_X_ary As New List(Of String)
    Public mng_callsign_Y_ary As New List(Of String)
    Public mng_callsign_Z_ary As New List(Of String)
    Public mng_callsign_0_ary As New List(Of String)
    Public mng_callsign_1_ary As New List(Of String)
    Public mng_callsign_2_ary As New List(Of String)
    Public mng_callsign_3_ary As New List(Of String)
    Public mng_callsign_4_ary As New List(Of String)
    Public mng_callsign_5_ary As New List(Of String)
    Public mng_callsign_6_ary As New List(Of String)
    Public mng_callsign_7_ary As New List(Of String)
    Public mng_callsign_8_ary As New List(Of String)
    Public mng_callsign_9_ary As New List(Of String)
    Public entity_ary0 As New List(Of String)
    Public thw_code_ary As New List(Of String)
    Public beem_ary As New List(Of String)
    Public continent_ary As New List(Of String)
    Public entity_ary As New List(Of String)
    Public call_grid_ary_call As New List(Of String)
    Public call_grid_ary_grid As New List(Of String)
    ''' <summary>
    ''' Declared with upper bound 100, so each array has 101 slots (0 to 100); a qrg_list.csv with
    ''' more than 101 data lines raises IndexOutOfRangeException while loading. Slot i of the three
    ''' arrays always describes the same line.
    ''' </summary>
    Public qrg_list_ary_qrg(100) As String
    Public qrg_list_ary_freq_s(100) As String
    Public qrg_list_ary_freq_e(100) As String

    ''' <summary>
    ''' Loads qrg_list.csv into the three parallel arrays. Lines starting with ";" and blank lines
    ''' are skipped.
    ''' Every other line needs the form "qrg,start-end", and a line without the comma or the dash
    ''' throws.
    ''' </summary>
    Public Sub read_qrg_list_csv_sub()

        ' strPath is joined by plain concatenation, so it must already end with a path separator.
        fileName4 = strPath & "qrg_list.csv"

        Dim Reader As New System.IO.StreamReader(
                              fileName4, System.Text.Encoding.Default)

        ' Restarting at slot 0 lets a reload overwrite the old entries; leftovers past the new
        ' count stay in the arrays but fall outside the scan bound.
        qrg_list_ary_fp = 0

        Do Until Reader.Peek() = -1

            tmp = Reader.ReadLine()

            If Left(tmp, 1) <> ";" And Trim(tmp) <> "" Then
                Dim csvData_1() As String = tmp.Split(CChar(","))
                qrg_list_ary_qrg(qrg_list_ary_fp) = Trim(csvData_1(0))
                Dim csvData_2() As String = csvData_1(1).Split(CChar("-"))
                qrg_list_ary_freq_s(qrg_list_ary_fp) = Trim(csvData_2(0))
                qrg_list_ary_freq_e(qrg_list_ary_fp) = Trim(csvData_2(1))
                qrg_list_ary_fp = qrg_list_ary_fp + 1
            End If

        Loop

        Reader.Close()

        ' Turns the count into the index of the last filled slot: three data lines leave 2, and a
        ' file with none leaves -1, which makes the check loop run zero times.
        qrg_list_ary_fp = qrg_list_ary_fp - 1

    End Sub

    ''' <summary>
    ''' Finds the first row whose range holds check_qrg_freq and writes that row's qrg value,
    ''' divided by 1000 with exactly three decimals, to freq_thw. The bounds are divided by 1000
    ''' before comparing, so the file stores values 1000 times larger than check_qrg_freq. When no
    ''' row matches, freq_thw keeps its previous value.
    ''' </summary>
    Public Sub check_qrg_freq_sub()

        Dim i As Integer
        Dim q_start, q_end As Long

        For i = 0 To qrg_list_ary_fp

            q_start = CLng(Val(qrg_list_ary_freq_s(i)) / 1000)
            q_end = CLng(Val(qrg_list_ary_freq_e(i)) / 1000)

            ' Both bounds are inclusive, and Exit For makes the first matching row win when ranges
            ' overlap. Example: a row of 7000000-7200000 matches a check value of 7074, because
            ' 7074 lies between 7000 and 7200.
            If Val(check_qrg_freq) >= Val(qrg_list_ary_freq_s(i)) / 1000 And Val(check_qrg_freq) <= Val(qrg_list_ary_freq_e(i)) / 1000 Then

                freq_thw = Val(qrg_list_ary_qrg(i) / 1000).ToString()
                Dim freq_thw_data() As String = freq_thw.Split(CChar("."))

                ' Pads or cuts the fraction to three digits: a qrg of 7074000 gives 7074 with no
                ' fraction part, so the result is 7074.000; 7041500 gives 7041.5 and becomes
                ' 7041.500.
                freq_thw = freq_thw_data(0) & "." & Left(If(freq_thw_data.Length > 1, freq_thw_data(1), "") & "000", 3)

                Exit For

            End If

        Next

    End Sub

    ''' <summary>
    ''' Reads cty_dir.csv into five parallel Lists with one element each per row: columns 0 to 4 go
    ''' to entity_ary0, beem_ary, thw_code_ary, continent_ary and entity_ary, in that order. Each
    ''' row needs at least five comma fields, or the index into csvData_1 throws.
    ''' </summary>
    Public Sub read_cty_dir_csv_sub()

        fileName4 = strPath & "cty_dir.csv"

        Dim Reader As New System.IO.StreamReader(
                               fileName4, System.Text.Encoding.Default)

        ' The first line is read and discarded as a header, so a file holding only that line adds
        ' nothing.
        tmp = Reader.ReadLine()

        Do Until Reader.Peek() = -1

            tmp = Reader.ReadLine()

            Dim csvData_1() As String = tmp.Split(CChar(","))

            buf0 = Trim(csvData_1(0))
            buf1 = Trim(csvData_1(1))
            buf2 = Trim(csvData_1(2))
            buf3 = Trim(csvData_1(3))
            buf4 = Trim(csvData_1(4))
            entity_ary0.Add(buf0)
            beem_ary.Add(buf1)
            thw_code_ary.Add(buf2)
            continent_ary.Add(buf3)
            entity_ary.Add(buf4)

        Loop

        Reader.Close()

    End Sub

    ''' <summary>
    ''' Reads Call_grid.txt, skipping its first line. For each later line, field 0 is appended to
    ''' call_grid_ary_call and field 1 to call_grid_ary_grid, so the grid for call_grid_ary_call(i)
    ''' is call_grid_ary_grid(i). Fields are not trimmed, so surrounding spaces stay in the stored
    ''' strings, and a line without a comma throws.
    ''' </summary>
    Public Sub read_Call_grid_txt_sub()

        fileName4 = strPath & "Call_grid.txt"

        Dim Reader As New System.IO.StreamReader(
            fileName4, System.Text.Encoding.Default)

        tmp = Reader.ReadLine()

        Do Until Reader.Peek() = -1

            tmp = Reader.ReadLine()

            Dim csvData_1() As String = tmp.Split(CChar(","))

            call_grid_ary_call.Add(csvData_1(0))
            call_grid_ary_grid.Add(csvData_1(1))
        Loop

        Reader.Close()

    End Sub

End Module
