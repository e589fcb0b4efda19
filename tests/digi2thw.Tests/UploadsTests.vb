Imports System.Linq

''' <summary>
''' The uploads after each QSO, answered by the stand-in for the four logbooks (stubs/logbooks) that
''' test.sh runs as the proxy; what it kept is in its record file, one "service TAB ADIF" a line.
''' </summary>
Public Class UploadsTests
    Implements IDisposable

    Private ReadOnly env As New TestEnv

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Every test here starts Form1, so it is closed without a check.
        TestEnv.CloseForm1()
    End Sub

    ''' <summary>A comment with the characters that a form post gives a meaning of their own.</summary>
    Private Shared Function WithAmpersandAndPlus(qso As String) As String
        ' The 3-character TNX becomes the 5-character A&B+C, and the ADIF length is raised to
        ' match. A form post reads & as a field separator and + as a space. Finding A&B+C intact
        ' in the kept record therefore shows that the upload escaped them.
        Return qso.Replace("<comment:3>TNX", "<comment:5>A&B+C")
    End Function

    ''' <summary>
    ''' The record file's path comes from DIGI2THW_LOGBOOKS_RECORD, which TestEnv does not set.
    ''' Lines are matched on the service name plus TAB and on the length-prefixed call, so K3CLB
    ''' never matches K3CLC.
    ''' </summary>
    Private Shared Function Kept(service As String, call_ As String) As String()
        Return File.ReadAllLines(Environment.GetEnvironmentVariable("DIGI2THW_LOGBOOKS_RECORD")).Where(
            Function(line) line.StartsWith(service & vbTab) AndAlso line.Contains("<call:" & call_.Length & ">" & call_)).ToArray()
    End Function

    <Fact>
    Public Sub ClubLog_keeps_a_new_QSO_answers_Dupe_to_it_again_and_refuses_an_upload_without_callsign()
        Dim f = env.StartWithWsjtx("", "auto_sent_to_ClubLog=Yes", "ClubLog_callsign=JA1XYZ", "ClubLog_password=pw", "ClubLog_mailaddress=ja1xyz@example.org")
        Dim qso = WithAmpersandAndPlus(TestEnv.Adif("K3CLB", "20261212", "0220", "14.074500", "FT8"))
        env.LogQso(f, qso)
        ' A blue Label8 is what this test takes as the sign of a kept QSO.
        Assert.Equal(Drawing.Color.Blue, f.Label8.ForeColor)
        ' The saved post body holds the QSO followed directly by STATION_CALLSIGN, whose length 6
        ' is that of JA1XYZ.
        Assert.Contains("adif=" & qso & "<STATION_CALLSIGN:6>JA1XYZ", File.ReadAllText(env.FilePath("send_to_ClubLog.adi")))
        Assert.Single(Kept("ClubLog", "K3CLB"))
        Assert.Contains("<mode:3>FT8 <rst_sent:3>-10 <rst_rcvd:3>-12 <qso_date:8>20261212 <time_on:6>022000", Kept("ClubLog", "K3CLB")(0))
        Assert.Contains("<comment:5>A&B+C <eor>", Kept("ClubLog", "K3CLB")(0))

        ' The identical QSO a second time must be answered Dupe and copied to
        ' not_send_to_ClubLog.adi.
        env.LogQso(f, qso)
        Assert.Equal("Dupe", f.Label9.Text)
        Assert.Contains("<call:5>K3CLB", File.ReadAllText(env.FilePath("not_send_to_ClubLog.adi")))
        ' Clearing the global mid-test makes the next upload go out without a callsign. It must
        ' end in "error", and nothing for K3CLC may be kept. K3CLB still being single also shows
        ' the dupe was not kept.
        Clublog_callsign = ""
        env.LogQso(f, TestEnv.Adif("K3CLC", "20261212", "0230", "14.074500", "FT8"))
        Assert.Equal("error", f.Label9.Text)
        Assert.Single(Kept("ClubLog", "K3CLB"))
        Assert.Empty(Kept("ClubLog", "K3CLC"))
    End Sub

    <Fact>
    Public Sub HRDLOG_keeps_a_QSO_with_the_upload_code_and_takes_the_NG_path_without_it()
        Dim f = env.StartWithWsjtx("", "auto_sent_to_HRDLOGnet=Yes", "HRDLOGnet_user=JA1XYZ", "HRDLOGnet_UploadCode=code1")
        env.LogQso(f, WithAmpersandAndPlus(TestEnv.Adif("K3HRD", "20261212", "0240", "7.074000", "FT8")))
        Assert.Equal("OK", f.Label8.Text)
        ' The saved copy shows the upload code as ***, not as code1.
        Assert.Contains("Callsign=JA1XYZ&Code=***&", File.ReadAllText(env.FilePath("send_to_HRDLOGne.adi")))
        Assert.Contains("<freq:8>7.074000 <tx_pwr:2>50 <comment:5>A&B+C <eor>", Kept("HRDLOG", "K3HRD").Single())

        HRDLOGnet_UploadCode = ""
        ' This upload is started directly, not through LogQso, with the QSO placed in
        ' last_qso_data_adif and the upload code empty.
        last_qso_data_adif = TestEnv.Adif("K3HRE", "20261212", "0250", "7.074000", "FT8")
        send2HRDLOGnet.send_to_HRDLOGnet_sub()
        Assert.Equal("NG", f.Label8.Text)
        Assert.Contains("<call:5>K3HRE", File.ReadAllText(env.FilePath("not_send_to_HRDLOGne.adi")))
        Assert.Empty(Kept("HRDLOG", "K3HRE"))
    End Sub

    <Fact>
    Public Sub QRZ_keeps_a_new_QSO_and_reports_the_same_QSO_again_as_failed()
        Dim f = env.StartWithWsjtx("", "auto_sent_to_QRZcomLogbook=Yes", "QRZcomLogbook_API_key=ABCD-1234")
        Dim qso = WithAmpersandAndPlus(TestEnv.Adif("K3QRZ", "20261212", "0300", "21.074000", "FT4"))
        env.LogQso(f, qso)
        Assert.Contains("<comment:5>A&B+C <eor>", Kept("QRZ", "K3QRZ").Single())
        ' A kept QSO must leave no error file behind.
        Assert.False(File.Exists(env.FilePath("QRZcomLogbook_error.txt")))

        ' The failure is shown in a message box, which the user closes
        Using t As New Timer With {.Interval = 200}
            ' Every 200 ms this closes the first visible open form other than f. That dismisses
            ' the window opened by the failed second upload, so LogQso can return.
            AddHandler t.Tick, Sub()
                                   For Each frm As Form In Application.OpenForms
                                       If frm IsNot f AndAlso frm.Visible Then frm.Close() : Exit For
                                   Next
                               End Sub
            t.Start()
            env.LogQso(f, qso)
        End Using
        ' The service's failure reply is written to the error file as it came.
        Assert.Contains("STATUS=FAIL&REASON=duplicate QSO", File.ReadAllText(env.FilePath("QRZcomLogbook_error.txt")))
        ' The duplicate must not be kept a second time.
        Assert.Single(Kept("QRZ", "K3QRZ"))
    End Sub

    <Fact>
    Public Sub eQSL_keeps_the_QSO_of_the_uploaded_file()
        Dim f = env.StartWithWsjtx("", "auto_sent_to_eQSL=Yes", "login_id=JA1XYZ", "login_password=pw", "qth_nickname=Home")
        env.LogQso(f, TestEnv.Adif("K3EQS", "20261212", "0310", "14.074500", "FT8"))
        ' login_id is sent as EQSL_USER, with its length, 6.
        Assert.Contains("<EQSL_USER:6>JA1XYZ", File.ReadAllText(env.FilePath("send_to_eQSL.adi")))
        Assert.Contains("<qso_date:8>20261212 <time_on:6>031000", Kept("eQSL", "K3EQS").Single())
    End Sub
End Class
