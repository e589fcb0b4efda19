''' <summary>A new QSO in WSJT-X's log handed on to THW (WM_COPYDATA) or to Hamlog.hdb (THW's DLL).</summary>
Public Class HamlogTests
    Implements IDisposable

    Private ReadOnly env As New TestEnv

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes Form1 after each test so the next starts without it.
        TestEnv.CloseForm1()
    End Sub

    <Fact>
    Public Sub without_THW_the_QSO_is_appended_to_Hamlog_hdb()
        ' No THW window text is given, so the QSO must go to Hamlog.hdb and nothing to
        ' thw_record.txt.
        Dim f = env.StartWithWsjtx("", "Hard_link_str=Yes")
        env.LogQso(f, TestEnv.Adif("VK2XYZ", "20261204", "0900", "14.074500", "FT8"))
        ' With no JTDX log, JTDX's count stays greyed out
        Assert.False(f.Label14.Enabled)
        Dim hdb = File.ReadAllLines(env.FilePath("Hamlog.hdb"))
        Assert.Single(hdb)
        Dim item = hdb(0).Split(vbTab(0))
        ' Tabs split the record and the call, mode and grid fields are padded, hence Trim;
        ' 20261204 becomes 26/12/04, 0900 becomes 09:00U, 14.074500 becomes 14.074, and VK2XYZ
        ' gives 150 and Australia as in RulesTests.
        Assert.Equal({"VK2XYZ", "26/12/04", "09:00U", "14.074", "FT8", "150", "PM95", "Australia"},
                     {item(0).Trim, item(1), item(2), item(5), item(6).Trim, item(7), item(8).Trim, item(11)})
        Assert.Equal(3, f.DataGridView1.Rows.Count)
        Assert.Equal(System.Drawing.Color.Green, f.Label10.ForeColor)
        Assert.False(File.Exists(env.FilePath("thw_record.txt")))
    End Sub

    <Fact>
    Public Sub with_THW_a_DX_QSO_is_sent_as_commands_and_Button1_sends_it_again()
        Dim f = env.StartWithWsjtx(TestEnv.ThwWindows("E8"), "HamlogHdb_auto_save_flag=Yes", "QSL_str=J", "rmks1_koumoku_jun=TX _PWR,LogType,,", "rmks2_koumoku_jun=Comment,,,")
        env.LogQso(f, TestEnv.Adif("K2DEF", "20261205", "1600", "14.075000", "FT8"))
        Dim sent = env.ThwRecord()
        Dim record = "K2DEF|K2DEF|26/12/05|16:00U|-10 |-12 |14.074|FT8 |291|PM95 |J||United States|50  WSJT-X|TNX|<end>|"
        ' The whole command sequence is compared in order; the same record goes out twice, with
        ' dwData 0xB000F and again with 0xB0012 after the 0x19 command.
        Assert.Equal("dwData=0xB0001|K2DEF|<end>|dwData=0x1E|1|<end>|dwData=0x1E|2|<end>|dwData=0xB000F|" & record &
                     "dwData=0x19|4|<end>|dwData=0xB0012|" & record, sent)
        Assert.False(File.Exists(env.FilePath("Hamlog.hdb")))
        Assert.True(f.Button1.Enabled)

        ' Deleting the record first makes the compare below see only what Button1 sent, which must
        ' equal the first upload exactly.
        File.Delete(env.FilePath("thw_record.txt"))
        f.Button1.PerformClick()
        Assert.Equal(sent, env.ThwRecord())
    End Sub

    <Fact>
    Public Sub a_JA_QSO_in_THW_s_user_list_leaves_code_name_and_qth_to_THW()
        Dim f = env.StartWithWsjtx(TestEnv.ThwWindows("HAMLOG_User list"), "ja_dx_flag_zero=Yes", "time_utc_jst=ja_jst")
        send_freq_type = "Real_frequency"
        env.LogQso(f, TestEnv.Adif("JA3XYZ", "20261205", "1500", "7.074000", "FT8"))
        ' With ja_jst, 1500 UTC on 20261205 becomes 00:00J on 26/12/06, nine hours on and past
        ' midnight; code, name and QTH are sent empty.
        Assert.Equal("dwData=0xB0001|JA3XYZ|<end>|dwData=0xB000F|JA3XYZ|JA3XYZ|26/12/06|00:00J|-10 |-12 |7.074|FT8 ||PM95 ||||||<end>|dwData=0x1A|4|<end>|",
                     env.ThwRecord())
    End Sub
End Class
