Imports System.Reflection

''' <summary>Leaving the dialogs (設定２, 時刻調整), Form9 after 表示, and the Log box at 終了.</summary>
Public Class ScreensTests
    Implements IDisposable

    Private ReadOnly env As New TestEnv

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Guarded because the exit test closes Form1 itself, so none may be open when the test
        ' ends.
        If Global.digi2thw.My.MyProject.Forms.m_Form1 IsNot Nothing Then TestEnv.CloseForm1()
    End Sub

    ''' <summary>Whether Mono lets the window take clicks and keys (a modal dialog's owner does not).</summary>
    Private Shared Function TakesInput(f As Form) As Boolean
        Dim xplat = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI")
        ' Asks Mono's XplatUI.IsEnabled through reflection by window handle, the state that modal
        ' dialogs change, rather than Form.Enabled.
        Return CBool(xplat.GetMethod("IsEnabled", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {f.Handle}))
    End Function

    ''' <summary>
    ''' Opens a dialog and, while it and the screens after it are shown, does with each shown
    ''' window what the user does (the menu item or Close of its type); gives the windows in order.
    ''' </summary>
    Private Shared Function Drive(open As Action, user As Dictionary(Of Type, Action(Of Form))) As String
        ' shown records the type name of each window acted on, in order, and becomes the returned
        ' comma list.
        Dim shown As New List(Of String)
        ' The timer ticks on the UI thread while open() sits inside the modal dialogs it shows, so
        ' it can act on them; open() returns only once the last dialog is closed.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms
                                   ' Acts on one visible window per tick and on at most six in
                                   ' all; after six the timer records and clicks nothing more.
                                   If frm.Visible AndAlso user.ContainsKey(frm.GetType()) AndAlso shown.Count < 6 Then
                                       shown.Add(frm.GetType().Name)
                                       ' BeginInvoke queues the action so the tick handler returns
                                       ' before a click opens the next modal dialog, instead of
                                       ' being stuck inside that dialog's loop.
                                       frm.BeginInvoke(Sub() user(frm.GetType())(frm))
                                       Return
                                   End If
                               Next
                           End Sub
        t.Start()
        open()
        ' Stops the timer once open() returns, so it cannot act on windows of the next Drive.
        t.Dispose()
        Return String.Join(",", shown)
    End Function

    <Fact>
    Public Sub every_way_out_of_settings_2_shows_its_next_screen_once_and_gives_the_main_window_back()
        Dim f = env.StartWithWsjtx("")
        Dim back12 As Action(Of Form) = Sub(frm) CType(frm, Form12).BackToolStripMenuItem.PerformClick()
        ' Back, Config3 and Close each leave Form3, and each must lead to Form12 exactly once
        ' before Form12's Back returns.
        For Each way In {New Action(Of Form)(Sub(frm) CType(frm, Form3).BackToolStripMenuItem.PerformClick()),
                         Sub(frm) CType(frm, Form3).Config3ToolStripMenuItem.PerformClick(),
                         Sub(frm) frm.Close()}
            Assert.Equal("Form3,Form12", Drive(Sub() f.Config2ToolStripMenuItem.PerformClick(),
                                               New Dictionary(Of Type, Action(Of Form)) From {{GetType(Form3), way}, {GetType(Form12), back12}}))
            ' After each way out the main window must take input again, meaning no dialog is still
            ' holding it modal.
            Assert.True(TakesInput(f))
        Next
        ' Config1 from Form3 leads to Form11 instead of Form12.
        Assert.Equal("Form3,Form11", Drive(Sub() f.Config2ToolStripMenuItem.PerformClick(),
            New Dictionary(Of Type, Action(Of Form)) From {{GetType(Form3), Sub(frm) CType(frm, Form3).Config1ToolStripMenuItem.PerformClick()}, {GetType(Form11), Sub(frm) CType(frm, Form11).BackToolStripMenuItem.PerformClick()}}))
        Assert.True(TakesInput(f))
    End Sub

    <Fact>
    Public Sub back_from_the_time_adjustment_gives_the_main_window_back()
        Dim f = env.StartWithWsjtx("")
        Dim back As New Dictionary(Of Type, Action(Of Form)) From {{GetType(Form4), Sub(frm) CType(frm, Form4).BackToolStripMenuItem.PerformClick()}}
        Assert.Equal("Form4", Drive(Sub() f.AdTimeToolStripMenuItem.PerformClick(), back))
        Assert.True(TakesInput(f))
        ' Leaving Form4 also saves its position file.
        Assert.True(File.Exists(env.FilePath("digi2thw_Form4_posi.ini")))
    End Sub

    <Fact>
    Public Sub after_Disp_the_next_search_shows_the_band_table_again()
        Dim f = env.StartWithWsjtx("", "callsign_band_mode_disp=Yes", "qso_rireki_disp=No")
        ' 60 m has no row in the table
        File.AppendAllText(env.FilePath("digi2thw_log_tmp.csv"), "2026-12-02,11:21,DL1A,JO62,7.041500,FT4,-05,-07,W" & vbLf & "2026-12-02,11:30,DL1A,JO62,5.357000,FT8,-05,-07,W" & vbLf)
        f.TextBox1.Text = "K1ABC"
        f.Button2.PerformClick()
        ' Button2's search opens Form9; Single fails if more than one Form9 is open.
        Dim f9 = Application.OpenForms.OfType(Of Form9).Single()
        Assert.Equal("Form10", Drive(Sub() f9.DispToolStripMenuItem.PerformClick(),
                                     New Dictionary(Of Type, Action(Of Form)) From {{GetType(Form10), Sub(frm) CType(frm, Form10).BackToolStripMenuItem.PerformClick()}}))
        f.TextBox1.Text = "DL1A"
        f.Button2.PerformClick()
        ' The second search must show Form9 again after Disp and Form10, with the new call in its
        ' box.
        f9 = Application.OpenForms.OfType(Of Form9).Single()
        Assert.True(f9.Visible)
        Assert.Equal("DL1A", f9.TextBox1.Text)
        ' The 7.041500 FT4 QSO gives the 7 row, and the 60 m line must not break the table.
        Assert.Contains("7,,*,", File.ReadAllLines(env.FilePath("digi_wkd.csv")))
    End Sub

    <Fact>
    Public Sub exit_removes_the_trace_log_only_when_the_Log_box_is_off()
        For Each log_on In {True, False}
            Dim f = env.StartWithWsjtx("")
            ' Setting the opposite value first makes the final assignment a change, so the box's
            ' handler runs whatever the starting state.
            f.CheckBox1.Checked = Not log_on
            f.CheckBox1.Checked = log_on
            TestEnv.CloseForm1()
            ' The trace log must survive exit only when the Log box is on.
            Assert.Equal(log_on, File.Exists(env.FilePath("error_digi2thw_Form1.log")))
        Next
    End Sub
End Class
