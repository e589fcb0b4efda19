Imports System.Net.Sockets

''' <summary>QSOs that JTDX sends over TCP (port 52001) and WSJT-X over UDP to N1MM (port 2333).</summary>
Public Class FeedTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new class instance per test, so each test gets its own TestEnv and files.
    ''' </summary>
    Private ReadOnly env As New TestEnv

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after each test so Form1 from StartForm1 is closed before the next test opens its
        ' own.
        TestEnv.CloseForm1()
    End Sub

    ''' <summary>
    ''' One line per Hamlog record as the asserts read it; 0 while the file does not exist yet, so
    ''' the first wait compares against 0.
    ''' </summary>
    Private Function HdbCount() As Integer
        Return If(File.Exists(env.FilePath("Hamlog.hdb")), File.ReadAllLines(env.FilePath("Hamlog.hdb")).Length, 0)
    End Function

    <Fact>
    Public Sub each_QSO_JTDX_sends_over_TCP_gives_a_row_a_Hamlog_record_and_a_log_line()
        Directory.CreateDirectory(env.FilePath("JTDX"))
        File.WriteAllText(env.FilePath("JTDX/JTDX.ini"), "[Configuration]" & vbLf & "EnableTCPConnection=true" & vbLf)
        File.WriteAllText(env.FilePath("jtdx_log.adi"), TestEnv.Adif("K1JTD", "20261201", "1015", "14.075500", "FT8") & vbLf)
        ' Auto-append to Hamlog.hdb and transfer to an external log are both on, which the asserts
        ' at the end check through Hamlog.hdb and wsjtx_log.adi.
        env.Ini("hamlog_hdb_dir=" & env.FilePath("Hamlog.hdb"), "jtdx_log_path=" & env.FilePath("jtdx_log.adi"),
                "wsjtx_log_adif=" & env.FilePath("wsjtx_log.adi"), "HamlogHdb_auto_append_flag=Yes",
                "transfer_to_external_log=Yes", "IPAddress=16777343", "send_freq_to_thw=Yes", "send_freq_type=Real_frequency")
        env.Desktop("QWidget" & vbTab & "JTDX   by HF community   v2.2.159 , WD:20m" & vbLf)
        Dim f = env.StartForm1()
        ' One tick is enough for the JTDX window written above to make log_type JTDX before any
        ' QSO is sent.
        TestEnv.Invoke(f, "Timer1_Tick", Nothing, EventArgs.Empty)
        Assert.Equal("JTDX", log_type)

        Using client As New TcpClient("127.0.0.1", 52001)
            Dim stm = client.GetStream()
            ' Each QSO is sent as one ADIF line ending in CRLF, and the loop waits for its Hamlog
            ' record before sending the next, so K8TCP is always hdb(0) and K9TCP hdb(1).
            For Each qso In {TestEnv.Adif("K8TCP", "20261207", "0700", "14.074300", "FT8"), TestEnv.Adif("K9TCP", "20261207", "0710", "14.080000", "FT4")}
                Dim bytes = Text.Encoding.ASCII.GetBytes(qso & vbCrLf)
                stm.Write(bytes, 0, bytes.Length)
                ' n is read after the write; WaitFor keeps calling Timer2_Tick until Hamlog.hdb
                ' gains a line, and the assert fails if it never does within WaitFor's time.
                Dim n = HdbCount()
                Assert.True(TestEnv.WaitFor(Function()
                                                TestEnv.Invoke(f, "Timer2_Tick", Nothing, EventArgs.Empty)
                                                Return HdbCount() > n
                                            End Function))
                ' JTDX's org folder is there from the second QSO on
                Directory.CreateDirectory(env.FilePath("JTDX/org"))
            Next
        End Using
        Dim hdb = File.ReadAllLines(env.FilePath("Hamlog.hdb"))
        ' Traced: 20261207 becomes 26/12/07, 0700 becomes 07:00U and 14.074300 is cut to 14.074.
        Assert.StartsWith("K8TCP " & vbTab & "26/12/07" & vbTab & "07:00U" & vbTab & "-10 " & vbTab & "-12 " & vbTab & "14.074" & vbTab & "FT8 ", hdb(0))
        Assert.StartsWith("K9TCP " & vbTab & "26/12/07" & vbTab & "07:10U", hdb(1))
        ' K1JTD from jtdx_log.adi plus the two sent QSOs make three, giving four rows as in
        ' StartTests; the newest, K9TCP, is at row index 2.
        Assert.Equal(4, f.DataGridView1.Rows.Count)
        Assert.Equal("K9TCP", f.DataGridView1.Item(3, 2).Value)
        Assert.Equal(2, File.ReadAllLines(env.FilePath("wsjtx_log.adi")).Length)
        ' K8TCP arrived before JTDX/org existed, so only K9TCP is copied into the log there.
        Assert.DoesNotContain("K8TCP", File.ReadAllText(env.FilePath("JTDX/org/wsjtx_log.adi")))
        Assert.Contains("<call:5>K9TCP", File.ReadAllText(env.FilePath("JTDX/org/wsjtx_log.adi")))
    End Sub

    <Fact>
    Public Sub a_QSO_WSJT_X_logs_and_sends_over_UDP_once_or_twice_is_one_row_and_one_Hamlog_record()
        Dim f = env.StartWithWsjtx("", "wsjtx_use_udp_n1mm_to_log=Yes", "send_freq_type=Real_frequency")
        Using udp As New UdpClient()
            For Each qso In {TestEnv.Adif("W1AUDP", "20261208", "0600", "14.074600", "FT8"), TestEnv.Adif("W2BUDP", "20261208", "0610", "14.074600", "FT8")}
                Dim n = HdbCount()
                Dim datagram = Text.Encoding.ASCII.GetBytes(qso)
                ' Each QSO arrives three times, once through env.LogQso and twice as the same UDP
                ' datagram, and must still give only one record.
                env.LogQso(f, qso)
                udp.Send(datagram, datagram.Length, "127.0.0.1", 2333)
                udp.Send(datagram, datagram.Length, "127.0.0.1", 2333)
                Assert.True(TestEnv.WaitFor(Function() HdbCount() > n))
            Next
            ' Its result is not asserted: it only gives a late duplicate time to land as a third
            ' line, which the Length check below would catch.
            TestEnv.WaitFor(Function() HdbCount() > 2)
        End Using
        Dim hdb = File.ReadAllLines(env.FilePath("Hamlog.hdb"))
        Assert.Equal(2, hdb.Length)
        Assert.StartsWith("W1AUDP " & vbTab & "26/12/08" & vbTab & "06:00U", hdb(0))
        Assert.StartsWith("W2BUDP ", hdb(1))
        ' Two QSOs in, four rows, the same count the TCP test gets from three, so the doubled
        ' datagrams added no rows.
        Assert.Equal(4, f.DataGridView1.Rows.Count)
    End Sub
End Class
