Imports System.Reflection
Imports System.Linq

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh folder for each test as the program's own folder (strPath), with the shipped data
''' files, and the stand-in desktop, THW record and Hamlog.hdb in it.
''' </summary>
Public Class TestEnv
    Public Shared ReadOnly ExeDir As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location)
    Public Dir As String

    Public Sub New()
        Dir = Path.Combine(Path.GetTempPath(), "d2t_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        For Each f In {"cty.dat", "ctydat2thwcode.mas", "cty_dir.csv", "qrg_list.csv"}
            File.Copy(Path.Combine(ExeDir, f), Path.Combine(Dir, f))
        Next
        strPath = Dir & "\"
        LocalApplicationData_path = Dir
        error_log_flag = 0
        ' Mono's LocalApplicationData (JTDX.ini, JTAlert's lastqso.adi)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Dir)
        Environment.SetEnvironmentVariable("DIGI2THW_DESKTOP", Path.Combine(Dir, "desktop.txt"))
        Environment.SetEnvironmentVariable("DIGI2THW_THW_RECORD", Path.Combine(Dir, "thw_record.txt"))
        Environment.SetEnvironmentVariable("DIGI2THW_SETTIME_FILE", Path.Combine(Dir, "settime.txt"))
        Desktop("")
    End Sub

    Public Function FilePath(name As String) As String
        Return Path.Combine(Dir, name)
    End Function

    ''' <summary>The windows that exist, one "Class&lt;TAB&gt;Title" a line.</summary>
    Public Sub Desktop(lines As String)
        File.WriteAllText(FilePath("desktop.txt"), lines)
    End Sub

    ''' <summary>digi2thw.ini beside the program, "key=value" lines under [Config].</summary>
    Public Sub Ini(ParamArray settings() As String)
        File.WriteAllText(FilePath("digi2thw.ini"), "[Config]" & vbLf & "ver=0.29" & vbLf & String.Join(vbLf, settings) & vbLf)
    End Sub

    ''' <summary>Starts the main window as the program does: the application's default Form1.</summary>
    Public Function StartForm1() As Form1
        Dim f As Form1 = Global.digi2thw.My.MyProject.Forms.Form1
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>What the THW stand-in received, one "|" a line.</summary>
    Public Function ThwRecord() As String
        Return File.ReadAllText(FilePath("thw_record.txt")).Replace(vbCrLf, "|").Replace(vbLf, "|")
    End Function

    Public Const WsjtxWindow As String = "QWidget" & vbTab & "WSJT-X   v2.6.1   by K1JT et al." & vbLf

    ''' <summary>THW's main window and its QSO window TForm_A with 16 child windows.</summary>
    Public Shared Function ThwWindows(eighth_child As String) As String
        Dim s As String = "TThwin" & vbTab & "Turbo HAMLOG" & vbLf & "TForm_A" & vbTab & "QSO" & vbLf
        For i As Integer = 1 To 16
            s &= vbTab & "TEdit" & vbTab & If(i = 8, eighth_child, "E" & i) & vbLf
        Next
        Return s
    End Function

    ''' <summary>
    ''' Starts the main window with WSJT-X running (its log holds one QSO) and these settings,
    ''' and lets Timer1 find WSJT-X, as the program does.
    ''' </summary>
    Public Function StartWithWsjtx(desktop_lines As String, ParamArray settings() As String) As Form1
        File.WriteAllLines(FilePath("wsjtx_log.adi"), {"WSJT-X ADIF Export<eoh>", Adif("K1ABC", "20261201", "1015", "14.075500", "FT8")})
        Ini({"hamlog_hdb_dir=" & FilePath("Hamlog.hdb"), "wsjtx_log_path=" & FilePath("wsjtx_log.adi"),
             "wsjtx_log_adif=" & FilePath("wsjtx_log.adi"), "HamlogHdb_auto_append_flag=Yes",
             "send_freq_to_thw=Yes", "send_freq_type=Dial_QRG_kHz"}.Concat(settings).ToArray())
        Desktop(WsjtxWindow & desktop_lines)
        Dim f = StartForm1()
        Invoke(f, "Timer1_Tick", Nothing, EventArgs.Empty)
        Return f
    End Function

    ''' <summary>WSJT-X logs a QSO; the next Timer8 tick finds it.</summary>
    Public Sub LogQso(f As Form1, record As String)
        File.AppendAllText(FilePath("wsjtx_log.adi"), record & vbLf)
        Invoke(f, "Timer8_sub")
    End Sub

    ''' <summary>Pumps the main window's messages until the condition holds (5 s at most).</summary>
    Public Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        Dim until = Date.Now.AddSeconds(5)
        Do Until condition() OrElse Date.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return condition()
    End Function

    ''' <summary>Ends the main window through the program's own exit, which closes its trace log.</summary>
    Public Shared Sub CloseForm1()
        Invoke(Global.digi2thw.My.MyProject.Forms.Form1, "Exit_sub")
        error_log_flag = 0
        Global.digi2thw.My.MyProject.Forms.Form1 = Nothing
    End Sub

    ''' <summary>Calls a Private member of the program's form, as its own events do.</summary>
    Public Shared Sub Invoke(target As Object, name As String, ParamArray args() As Object)
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Sub

    Public Shared Function Adif(call_ As String, ymd As String, hhmm As String, freq As String, mode As String) As String
        Return "<call:" & call_.Length & ">" & call_ & " <gridsquare:4>PM95 <mode:" & mode.Length & ">" & mode &
            " <rst_sent:3>-10 <rst_rcvd:3>-12 <qso_date:8>" & ymd & " <time_on:6>" & hhmm & "00 <qso_date_off:8>" & ymd &
            " <time_off:6>" & hhmm & "30 <band:3>20m <freq:" & freq.Length & ">" & freq & " <tx_pwr:2>50 <comment:3>TNX <eor>"
    End Function
End Class
