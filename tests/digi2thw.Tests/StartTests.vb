''' <summary>
''' Starts Form1 on a prepared log folder, then writes a decoder window into env.Desktop and calls
''' Timer1_Tick once to drive the step where a running decoder is found and its log is listed.
''' Dispose closes Form1 after each test, so each test starts its own.
''' </summary>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly env As New TestEnv

    Public Sub Dispose() Implements IDisposable.Dispose
        TestEnv.CloseForm1()
    End Sub

    <Fact>
    Public Sub start_waits_for_a_decoder_then_lists_its_log()
        File.WriteAllLines(env.FilePath("wsjtx_log.adi"), {"WSJT-X ADIF Export<eoh>",
            TestEnv.Adif("K1ABC", "20261201", "1015", "14.075500", "FT8"),
            TestEnv.Adif("JA2ABC", "20261202", "1120", "7.041500", "FT8"),
            TestEnv.Adif("DL1AB", "20261203", "1230", "21.140000", "FT4")})
        ' JTDX is not running, but its log is there
        File.WriteAllText(env.FilePath("jtdx_log.adi"), TestEnv.Adif("K1JTD", "20261130", "1015", "14.075500", "FT8") & vbLf)
        ' jtdx_log.adi is named as well, so the listing below shows whether JTDX's log is mixed in
        ' while only WSJT-X is running.
        env.Ini("hamlog_hdb_dir=" & env.FilePath("Hamlog.hdb"), "wsjtx_log_path=" & env.FilePath("wsjtx_log.adi"), "jtdx_log_path=" & env.FilePath("jtdx_log.adi"))
        Dim f = env.StartForm1()
        Assert.Equal("Hamlog.hdb : " & env.FilePath("Hamlog.hdb"), f.Label1.Text)
        ' With no decoder window yet, Label10 shows the waiting text and nothing is listed.
        Assert.Equal("起動待機中．．．．", f.Label10.Text)
        Assert.Contains("digi2thw.exe ver 0.29", f.Text)

        env.Desktop("QWidget" & vbTab & "WSJT-X   v2.6.1   by K1JT et al." & vbLf)
        ' Timer1_Tick is called by name through TestEnv.Invoke rather than waiting for the timer,
        ' so one tick sees the WSJT-X window just written.
        TestEnv.Invoke(f, "Timer1_Tick", Nothing, EventArgs.Empty)
        Assert.Equal("WSJT-X", f.Label9.Text)
        ' The header line is not counted, so three records give 3 件.
        Assert.Equal("     3 件", f.Label12.Text)
        ' Three QSOs give four rows; DL1AB, the last record in the file, is at row index 2 with
        ' its call in column 3.
        Assert.Equal(4, f.DataGridView1.Rows.Count)
        Assert.Equal("DL1AB", f.DataGridView1.Item(3, 2).Value)
        Assert.True(f.Timer8.Enabled)
    End Sub

    <Fact>
    Public Sub a_decoder_log_without_QSOs_gives_an_empty_list()
        File.WriteAllLines(env.FilePath("wsjtx_log.adi"), {"WSJT-X ADIF Export<eoh>"})
        env.Ini("hamlog_hdb_dir=" & env.FilePath("Hamlog.hdb"), "wsjtx_log_path=" & env.FilePath("wsjtx_log.adi"))
        env.Desktop(TestEnv.WsjtxWindow)
        TestEnv.Invoke(env.StartForm1(), "Timer1_Tick", Nothing, EventArgs.Empty)
        ' A log with only the header leaves DataGridView1_last_qso_data as "" instead of failing
        ' on an empty list.
        Assert.Equal("", DataGridView1_last_qso_data)
    End Sub
End Class
