''' <summary>Name and QTH that JTAlert got from QRZ.com (its lastqso.adi) put into the record sent to THW.</summary>
Public Class JTAlertTests
    Implements IDisposable

    Private ReadOnly env As New TestEnv

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes Form1 after each test so the next starts without it.
        TestEnv.CloseForm1()
    End Sub

    <Fact>
    Public Sub the_name_and_the_QTH_in_Rmk1_go_to_THW_only_when_JTAlert_s_last_QSO_is_the_same_call()
        Directory.CreateDirectory(env.FilePath("HamApps/JA1XYZ/logs"))
        ' The folder name is the QRZcom_ID set below; lastqso.adi holds K4NAM with name John and
        ' QTH Atlanta GA.
        File.WriteAllText(env.FilePath("HamApps/JA1XYZ/logs/lastqso.adi"), "<CALL:5>K4NAM <NAME:4>John <QTH:10>Atlanta GA <MODE:3>FT8 <EOR>" & vbLf)
        Dim f = env.StartWithWsjtx("AutoIt v3 GUI" & vbTab & "JTAlert" & vbLf & TestEnv.ThwWindows("E8"), "send_to_thw_name_from_JTAlert=Yes",
                                   "qth_rmk_from_JTAlert=Rmk1", "pre_qth_from_JTAlert=Yes", "QRZcom_ID=JA1XYZ")

        env.LogQso(f, TestEnv.Adif("K4NAM", "20261209", "0500", "14.074200", "FT8"))
        Assert.Equal("OK", OK_from_JTAlert)
        Assert.Equal("John", name_from_JTAlert)
        ' The call matches lastqso.adi, so John goes in the name field and the QTH, prefixed QTH:,
        ' in the Rmk1 field.
        Assert.Contains("|14.074|FT8 |291|PM95 ||John|United States|QTH:Atlanta GA||<end>|", env.ThwRecord())

        File.Delete(env.FilePath("thw_record.txt"))
        env.LogQso(f, TestEnv.Adif("K5OTH", "20261209", "0510", "14.074200", "FT8"))
        ' K5OTH is not lastqso.adi's K4NAM, so OK_from_JTAlert is cleared and the name and QTH
        ' fields are sent empty.
        Assert.Equal("", OK_from_JTAlert)
        Assert.Contains("|K5OTH|K5OTH|26/12/09|05:10U|-10 |-12 |14.074|FT8 |291|PM95 |||United States|||<end>|", env.ThwRecord())
    End Sub

    <Fact>
    Public Sub with_JTAlert_s_log_in_use_its_name_is_shown_with_the_QSO()
        Directory.CreateDirectory(env.FilePath("HamApps/JA1XYZ/logs"))
        File.WriteAllText(env.FilePath("HamApps/JA1XYZ/logs/lastqso.adi"), "<CALL:5>K4NAM <NAME:4>John <QTH:10>Atlanta GA <MODE:3>FT8 <EOR>" & vbLf)
        Dim f = env.StartWithWsjtx("", "use_jtalert_log_flag=Yes", "QRZcom_ID=JA1XYZ")
        env.LogQso(f, TestEnv.Adif("K4NAM", "20261209", "0500", "14.074200", "FT8"))
        ' The name from lastqso.adi is shown upper-cased as JOHN.
        Assert.Contains("JOHN", f.Label10.Text)
    End Sub
End Class
