' Lets the user shift the computer's local clock by a step in seconds, with tenths allowed, and
' remembers the window's position in an ini file under strPath. On load, the saved Top, Left,
' Height and Width are read back if the file exists. On Back or on closing, they are written out
' again. Button1 reads the current time, splits its text into date and time numbers, adds the step
' and passes the result through SetNowDateTime to SetLocalTime. Buttons 4 and 5 move the step up
' or down.
Imports System.IO
Imports System.Runtime.InteropServices
Public Class Form4
  Dim set_dt As Date
  <StructLayout(LayoutKind.Sequential)>
  Public Structure SystemTime
    Public wYear As Short
    Public wMonth As Short
    Public wDayOfWeek As Short
    Public wDay As Short
    Public wHour As Short
    Public wMinute As Short
    Public wSecond As Short
    Public wMiliseconds As Short
  End Structure

  <DllImport("kernel32.dll")>
  Public Shared Function SetLocalTime(ByRef sysTime As SystemTime) As Boolean
  End Function

  ''' <summary>
  ''' Copies each part of dt into a SystemTime and leaves wDayOfWeek at zero. If SetLocalTime
  ''' returns False, a message is shown and no exception is raised.
  ''' </summary>
  Public Shared Sub SetNowDateTime(dt As Date) '使用する前に「Imports System.Runtime.InteropServices」と追記しておく
    Dim stime As New SystemTime
    stime.wYear = dt.Year
    stime.wMonth = dt.Month
    stime.wDay = dt.Day
    stime.wHour = dt.Hour
    stime.wMinute = dt.Minute
    stime.wSecond = dt.Second
    stime.wMiliseconds = dt.Millisecond
    If Not SetLocalTime(stime) Then MessageBox.Show("時刻を変更できませんでした。")
  End Sub

  Private Sub Form4_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    If error_log_flag = 1 Then
      PrintLine(fileNo40, "  Private Sub Form4_Load()")
    End If
    ' The position is restored only when the ini exists, so on a first run the designer's size and
    ' location stay. Val turns an unreadable value into 0.
    If File.Exists(strPath & "digi2thw_Form4_posi.ini") Then
      load_posi_Form4()
      Me.Top = Val(Form4_Top)
      Me.Left = Val(Form4_Left)
      Me.Height = Val(Form4_Height)
      Me.Width = Val(Form4_Width)
    End If
    Label1.Text = "ＤＴ が ー なら ＋"
    ' One decimal place lets the step hold tenths of a second, which Button1 adds to the seconds.
    NumericUpDown1.DecimalPlaces = 1  '小数点以下の桁数　１
    NumericUpDown1.Value = 0
  End Sub

  ''' <summary>
  ''' Stores the current bounds and saves them, and then Close raises FormClosing, which saves them
  ''' a second time.
  ''' </summary>
  Private Sub BackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackToolStripMenuItem.Click
    Form4_Top = CStr(Me.Top)
    Form4_Left = CStr(Me.Left)
    Form4_Height = CStr(Me.Height)
    Form4_Width = CStr(Me.Width)
    save_posi_Form4()
    Me.Close()
  End Sub

  Private Sub load_posi_Form4()
    fileName5 = strPath & "digi2thw_Form4_posi.ini"  'C:\ の部分はActivateのところで定義
    FileOpen(fileNo5, fileName5, OpenMode.Input)
    ' Each field read is matched by its key prefix, so the order of keys in the file does not
    ' matter, and a later duplicate key overwrites an earlier one.
    Do Until EOF(fileNo5)
      Input(fileNo5, tmp)
      If InStr(tmp, "Form4_Top=") > 0 Then
        Form4_Top = Replace(tmp, "Form4_Top=", "")
      End If
      If InStr(tmp, "Form4_Left=") > 0 Then
        Form4_Left = Replace(tmp, "Form4_Left=", "")
      End If
      If InStr(tmp, "Form4_Height=") > 0 Then
        Form4_Height = Replace(tmp, "Form4_Height=", "")
      End If
      If InStr(tmp, "Form4_Width=") > 0 Then
        Form4_Width = Replace(tmp, "Form4_Width=", "")
      End If
    Loop
    FileClose(fileNo5)
  End Sub

  'ここから保存コード
  Private Sub save_posi_Form4()
    Form4_Top = Me.Top.ToString
    Form4_Left = Me.Left.ToString
    Form4_Height = Me.Height.ToString
    Form4_Width = Me.Width.ToString
    fileName5 = strPath & "digi2thw_Form4_posi.ini"  'C:\ の部分はActivateのところで定義
    ' Output mode truncates the file, so these four lines replace everything that was saved
    ' before.
    FileOpen(fileNo5, fileName5, OpenMode.Output)
    PrintLine(fileNo5, "Form4_Top=" & Form4_Top)
    PrintLine(fileNo5, "Form4_Left=" & Form4_Left)
    PrintLine(fileNo5, "Form4_Height=" & Form4_Height)
    PrintLine(fileNo5, "Form4_Width=" & Form4_Width)
    FileClose(fileNo5)
  End Sub

  Private Sub Form4_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    Form4_Top = CStr(Me.Top)
    Form4_Left = CStr(Me.Left)
    Form4_Height = CStr(Me.Height)
    Form4_Width = CStr(Me.Width)
    save_posi_Form4()
    Me.Hide()
  End Sub

  Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
    '日付を取得
    Dim now_dt As Date = Now
    now_ = now_dt.ToString
    ' Splitting the text of Now at the space gives the date part and the time part. The slash
    ' parts feed New Date as year, month and day in that order, and a time such as 12:30:58 splits
    ' at ":" into 12, 30 and 58.
    Dim spstr As String() = {" "} : Dim s_ As String : Dim sparray() As String
    s_ = now_
    sparray = s_.Split(spstr, StringSplitOptions.None)
    tmp0 = sparray(0)
    tmp1 = sparray(1)
    Dim spstr0 As String() = {"/"} : Dim s0 As String : Dim sparray0() As String
    s0 = tmp0
    sparray0 = s0.Split(spstr0, StringSplitOptions.None)
    fp0 = Val(sparray0(0))
    fp1 = Val(sparray0(1))
    fp2 = Val(sparray0(2))

    Dim spstr1 As String() = {":"} : Dim s1 As String : Dim sparray1() As String
    s1 = tmp1
    sparray1 = s1.Split(spstr1, StringSplitOptions.None)
    fp3 = CInt(sparray1(0))
    fp4 = CInt(sparray1(1))
    fp5 = CInt(sparray1(2))
    Dim chg As Double

    ' The step keeps its tenths of a second, e.g. 0.3.
    chg = NumericUpDown1.Value

    ' Build the time with zero seconds and then add them, because fp5 + chg can fall outside 0 to
    ' 59. AddSeconds carries into the minute, hour or day, e.g. 12:30:58 with a step of 3 gives 61
    ' and 12:31:01. The present milliseconds are kept.
    set_dt = New Date(fp0, fp1, fp2, fp3, fp4, 0).AddSeconds(fp5 + chg).AddMilliseconds(now_dt.Millisecond)
    SetNowDateTime(set_dt)
  End Sub

  Private Sub Button2_Click(sender As Object, e As EventArgs)
    Dim dt_stmp As New Date(2017, 11, 19, 12, 14, 8) 'set system time
    TimeOfDay = dt_stmp
    Today = dt_stmp
  End Sub

  Private Sub Button3_Click(sender As Object, e As EventArgs)
    Today = New Date(2005, 1, 2) 'set system date 
    DateString = "2005-2-3"
    TimeOfDay = New Date(2000, 1, 1, 6, 15, 30) 'set system time
    TimeString = "8:25:45"

  End Sub

  Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
    ' UpButton adds the control's Increment and stops at Maximum, while DownButton subtracts it
    ' and stops at Minimum.
    NumericUpDown1.UpButton()

  End Sub

  Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
    NumericUpDown1.DownButton()

  End Sub


End Class
