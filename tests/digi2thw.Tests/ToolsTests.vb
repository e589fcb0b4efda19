''' <summary>Form10's QSO list, the LoTW hand-over (Send2LOTW menu and after each QSO), and Form4's time request.</summary>
Public Class ToolsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own temporary
    ''' folder as strPath, with fresh copies of the data files.
    ''' </summary>
    Private ReadOnly env As New TestEnv

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the LoTW test starts Form1. The check reads m_Form1 because reading the
        ' My.Forms.Form1 property would create a default instance just to close it.
        If Global.digi2thw.My.MyProject.Forms.m_Form1 IsNot Nothing Then TestEnv.CloseForm1()
    End Sub

    <Fact>
    Public Sub Form10_lists_the_QSOs_of_the_call_and_nothing_for_a_call_without_QSOs()
        ' Of the three lines, two are for K1ABC. Column index 4 holds the frequency, so the
        ' 7.047500 expected in row 1 is the later K1ABC line, in file order. The JA2ABC line must
        ' be left out.
        File.WriteAllLines(env.FilePath("digi2thw_log_tmp.csv"), {"2026-12-01,10:16,K1ABC,FN42,14.075500,FT8,-10,-12,W",
            "2026-12-02,11:21,JA2ABC,PM84,7.041500,FT8,-05,-07,W", "2026-12-11,03:01,K1ABC,FN42,7.047500,FT4,-01,-02,W"})
        search10_callsign = "K1ABC"
        Using f As New Form10
            f.Show()
            Assert.Equal(2, f.DataGridView10.Rows.Count)
            Assert.Equal("7.047500", f.DataGridView10.Item(4, 1).Value)
        End Using
        ' N0NE matches no line, so the grid must come up empty rather than show leftovers from the
        ' earlier search.
        search10_callsign = "N0NE"
        Using f As New Form10
            f.Show()
            Assert.Equal(0, f.DataGridView10.Rows.Count)
            ' The position file checked below must exist after this explicit Close.
            f.Close()
        End Using
        Assert.True(File.Exists(env.FilePath("digi2thw_Form10_posi.ini")))
    End Sub

    <Fact>
    Public Sub Send2LOTW_and_a_new_QSO_go_to_LoTW_through_TQSL()
        ' tqslPath points to tqsl.exe in the test output folder. What it was handed is read back
        ' from tqsl_record.txt.
        Dim f = env.StartWithWsjtx("", "tqslPath=" & Path.Combine(TestEnv.ExeDir, "tqsl.exe"), "auto_sent_to_LoTW=Yes")
        env.LogQso(f, TestEnv.Adif("K3UPL", "20261212", "0220", "14.074500", "FT8"))
        Assert.Contains("<call:5>K3UPL", File.ReadAllText(env.FilePath("tqsl_record.txt")))

        ' Deleting the record means the next check sees only what the menu item sent.
        File.Delete(env.FilePath("tqsl_record.txt"))
        f.Send2LOTWToolStripMenuItem.PerformClick()
        Dim sent = File.ReadAllText(env.FilePath("send2LoTW.adi"))
        ' The logged QSO has time_on 022000 and time_off 022030. The expected file carries 022030
        ' as time_on and 022000 as time_off. The length 6 in <call:6> counts K3UPL plus one
        ' trailing space.
        Assert.Contains("<call:6>K3UPL  <qso_date:8>20261212  <time_on:6>022030  <qso_date_off:8>20261212  <time_off:6>022000", sent)
        Assert.Contains(sent, File.ReadAllText(env.FilePath("tqsl_record.txt")))
        Assert.Contains("1 QSO record(s)", File.ReadAllText(env.FilePath("send2LoTW_results.txt")))

        ' 4-digit times and no off date
        last_qso_data_adif = "<call:5>K3FOU <qso_date:8>20261212 <time_on:4>0230 <time_off:4>0231 <band:3>20m <mode:3>FT8 <eor>"
        ' The QSO is set straight in last_qso_data_adif, with 4-digit times and no off date. 0230
        ' and 0231 are expected as time_off 023000 and time_on 023100, and qso_date_off is filled
        ' from qso_date.
        f.Send2LOTWToolStripMenuItem.PerformClick()
        Assert.Contains("<qso_date:8>20261212  <time_on:6>023100  <qso_date_off:8>20261212  <time_off:6>023000", File.ReadAllText(env.FilePath("send2LoTW.adi")))
    End Sub

    <Fact>
    Public Sub Form4_asks_for_the_present_time_plus_the_step()
        Using f As New Form4
            f.Show()
            f.NumericUpDown1.Value = 0.3D
            ' The expected time is taken just before the click. The ±0.2 s range below absorbs the
            ' delay and the millisecond format.
            Dim expected = Date.Now.AddSeconds(0.3)
            f.Button1.PerformClick()
            ' settime.txt is the path TestEnv put in DIGI2THW_SETTIME_FILE.
            Dim asked = Date.ParseExact(File.ReadAllText(env.FilePath("settime.txt")).Trim(), "yyyy/MM/dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
            Assert.InRange((asked - expected).TotalSeconds, -0.2, 0.2)
        End Using
    End Sub
End Class
