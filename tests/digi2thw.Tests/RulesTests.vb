''' <summary>
''' Calls the module's subs directly through shared variables: each test sets an input such as
''' calls_chk, check_qrg_freq or adif_log_file_path, runs the sub, then reads what the sub leaves in
''' other shared variables. Because that state is shared, a value set in one step stays for the next
''' unless the sub overwrites it, which the count and qrg tests rely on. Tests that touch files
''' create a TestEnv for FilePath and the ini.
''' </summary>
Public Class RulesTests

    ''' <summary>
    ''' The cases fix the rule's edges: 7K, 8N and JS calls are ja, and a /P suffix leaves 8N2XYZ
    ''' ja, while JT1ABC, K1ABC and the bare two-character 7K are dx.
    ''' </summary>
    <Theory>
    <InlineData("7K1ABC", "ja")>
    <InlineData("8N2XYZ/P", "ja")>
    <InlineData("JS3ABC", "ja")>
    <InlineData("JT1ABC", "dx")>
    <InlineData("7K", "dx")>
    <InlineData("K1ABC", "dx")>
    Public Sub JA_DX_rule(calls As String, expected As String)
        ' check_JA_DX_sub takes no arguments; it reads calls_chk and leaves its answer in
        ' ja_dx_chk.
        calls_chk = calls
        check_JA_DX_sub()
        Assert.Equal(expected, ja_dx_chk)
    End Sub

    <Fact>
    Public Sub count_adif_counts_call_lines_and_a_missing_file_gives_zero()
        Dim env As New TestEnv
        File.WriteAllLines(env.FilePath("log.adi"), {"WSJT-X ADIF Export<eoh>", TestEnv.Adif("K1ABC", "20261201", "1015", "14.074", "FT8"),
                                                     "<CALL:5>DL1AB <EOR>", "no record here"})
        adif_log_file_path = env.FilePath("log.adi")
        count_adif_sub()
        ' Two of the four lines hold a call field, the K1ABC record and the DL1AB line, so
        ' adif_counts is 2; adif_last_str is the file's last line even though it holds no record.
        Assert.Equal(2, adif_counts)
        Assert.Equal("no record here", adif_last_str)

        ' A missing file must reset both results to 0 and "", not keep the 2 and "no record here"
        ' from the run above.
        adif_log_file_path = env.FilePath("missing.adi")
        count_adif_sub()
        Assert.Equal(0, adif_counts)
        Assert.Equal("", adif_last_str)
    End Sub

    <Fact>
    Public Sub check_qrg_freq_gives_the_band_qrg_and_keeps_the_old_value_out_of_band()
        Dim env As New TestEnv
        ' Trailing blank lines in qrg_list.csv must not stop read_qrg_list_csv_sub from loading
        ' the list.
        File.AppendAllText(env.FilePath("qrg_list.csv"), vbCrLf & vbCrLf)
        read_qrg_list_csv_sub()
        check_qrg_freq = "7.0745"
        check_qrg_freq_sub()
        Assert.Equal("7.041", freq_thw)
        ' 5.3 falls in no listed band, so freq_thw keeps the 7.041 that 7.0745 gave rather than
        ' being cleared.
        check_qrg_freq = "5.3"
        check_qrg_freq_sub()
        Assert.Equal("7.041", freq_thw)
    End Sub

    <Theory>
    <InlineData("DL1AB", "230", "Germany")>
    <InlineData("VK2ABC/P", "150", "Australia")>
    <InlineData("W1AW/KH6", "291", "United States")>
    <InlineData("K1ABC/3H", "318", "China")>
    <InlineData("JA2ABC", "339", "Japan")>
    Public Sub THW_code_and_qth_from_the_shipped_cty_data(calls As String, code As String, name As String)
        Dim env As New TestEnv
        ' ary_entity_mas is shared, so the cty data is read once and reused by the later cases.
        If ary_entity_mas.Count = 0 Then cty_dat.read_cty_dat_sub()
        thw_call = calls
        cty_dat.get_THW_code_and_qth_sub()
        Assert.Equal(code, get_code)
        Assert.Equal(name, entity_name)
    End Sub

    <Fact>
    Public Sub ini_write_then_ini_read_through_the_stand_in()
        Dim env As New TestEnv
        ini_read()
        hamlog_hdb_dir = "C:\Hamlog\Hamlog.hdb"
        wsjtx_log_path = "/tmp/wsjtx_log.adi"
        auto_sent_to_ClubLog = "Yes"
        ' The three values are cleared after writing, so the asserts below can only pass if
        ' ini_read gets them back from digi2thw.ini.
        ini_write()
        hamlog_hdb_dir = "" : wsjtx_log_path = "" : auto_sent_to_ClubLog = ""
        ini_read()
        Assert.Equal("C:\Hamlog\Hamlog.hdb", hamlog_hdb_dir)
        Assert.Equal("/tmp/wsjtx_log.adi", wsjtx_log_path)
        Assert.Equal("Yes", auto_sent_to_ClubLog)
        ' get_ver comes back as 0.29, the version StartTests also finds in the window title.
        Assert.Equal("0.29", get_ver)
        Assert.Contains("[Config]", File.ReadAllText(env.FilePath("digi2thw.ini")))
    End Sub
End Class
