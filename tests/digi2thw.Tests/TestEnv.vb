Imports System.Reflection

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

    Public Shared Sub CloseForm1()
        FileClose(fileNo40)
        error_log_flag = 0
        Global.digi2thw.My.MyProject.Forms.Form1.Dispose()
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
