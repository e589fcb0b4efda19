Imports System.IO

''' <summary>
''' 設定１ : 各ソフトのログの場所と受け取り方、表示の設定。
''' 値は ini_read で読み、[ 保存 ] で ini_write により digi2thw.ini に書く。Yes/No は文字列のまま。
''' </summary>
Public Class Form11

    ''' <summary>
    ''' Settings are read first, so the globals hold the file's values before the controls are
    ''' filled from them. If digi2thw.ini is absent, the controls show whatever the globals already
    ''' hold.
    ''' </summary>
    Private Sub Form11_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  Private Sub Form11_Load()")
        End If
        If File.Exists(strPath & "digi2thw.ini") Then
            ini_read()
        End If
        If File.Exists(strPath & "digi2thw_Form11_posi.ini") Then
            load_posi_Form11()
            Me.Top = Val(Form11_Top)
            Me.Left = Val(Form11_Left)
            Me.Height = Val(Form11_Height)
            Me.Width = Val(Form11_Width)
        End If
        TextBox1.Text = jtdx_log_path
        TextBox2.Text = wsjtx_log_path
        TextBox3.Text = js8call_log_path
        TextBox4.Text = mshv_log_path
        TextBox5.Text = jtalert_log_path
        TextBox6.Text = IPAddress
        ' Only the exact string Yes ticks a box; No, an empty value or a different case all leave
        ' it clear. Assigning Checked raises CheckedChanged only when the value changes, so a box
        ' that stays clear keeps its designer colour.
        CheckBox1.Checked = (use_jtalert_log_flag = "Yes")
        CheckBox2.Checked = (transfer_to_external_log = "Yes")
        CheckBox3.Checked = (wsjtx_use_udp_n1mm_to_log = "Yes")
        CheckBox4.Checked = (js8call_mshv_disp_flag = "Yes")
        CheckBox5.Checked = (Hard_link_str = "Yes")
        CheckBox6.Checked = (callsign_band_mode_disp = "Yes")
        CheckBox7.Checked = (qso_rireki_disp = "Yes")
        Label7.Text = ""
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        ' Trim drops surrounding spaces, so an entry of only spaces is saved as empty.
        jtdx_log_path = Trim(TextBox1.Text)
        wsjtx_log_path = Trim(TextBox2.Text)
        js8call_log_path = Trim(TextBox3.Text)
        mshv_log_path = Trim(TextBox4.Text)
        jtalert_log_path = Trim(TextBox5.Text)
        IPAddress = Trim(TextBox6.Text)
        ' The globals change here, before ini_write, so any code reading them sees the new values
        ' at once. The checkboxes always map back to exactly Yes or No.
        use_jtalert_log_flag = If(CheckBox1.Checked, "Yes", "No")
        transfer_to_external_log = If(CheckBox2.Checked, "Yes", "No")
        wsjtx_use_udp_n1mm_to_log = If(CheckBox3.Checked, "Yes", "No")
        js8call_mshv_disp_flag = If(CheckBox4.Checked, "Yes", "No")
        Hard_link_str = If(CheckBox5.Checked, "Yes", "No")
        callsign_band_mode_disp = If(CheckBox6.Checked, "Yes", "No")
        qso_rireki_disp = If(CheckBox7.Checked, "Yes", "No")
        ini_write()
        ' The message stays until the form is loaded again; later edits do not clear it.
        Label7.Text = "保 存 完 了"
    End Sub

    ''' <summary>
    ''' Form3 と同じく、レ点があれば青、なければ黒
    ''' </summary>
    Private Sub CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged, CheckBox7.CheckedChanged
        ' CType throws if the sender is not a CheckBox; every event listed in Handles comes from
        ' one.
        Dim chk As CheckBox = CType(sender, CheckBox)
        chk.ForeColor = If(chk.Checked, Color.Blue, Color.Black)
    End Sub

    Private Sub BackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the geometry is saved on close. Edits not saved with the menu are dropped, and the
    ''' globals keep their last saved or read values.
    ''' </summary>
    Private Sub Form11_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        save_posi_Form11()
    End Sub

    Private Sub load_posi_Form11()
        fileName5 = strPath & "digi2thw_Form11_posi.ini"
        ' Each field read with Input is checked for every key. A field that contains Form11_Top=
        ' anywhere is taken, with that text removed.
        FileOpen(fileNo5, fileName5, OpenMode.Input)
        Do Until EOF(fileNo5)
            Input(fileNo5, tmp)
            If InStr(tmp, "Form11_Top=") > 0 Then
                Form11_Top = Replace(tmp, "Form11_Top=", "")
            End If
            If InStr(tmp, "Form11_Left=") > 0 Then
                Form11_Left = Replace(tmp, "Form11_Left=", "")
            End If
            If InStr(tmp, "Form11_Height=") > 0 Then
                Form11_Height = Replace(tmp, "Form11_Height=", "")
            End If
            If InStr(tmp, "Form11_Width=") > 0 Then
                Form11_Width = Replace(tmp, "Form11_Width=", "")
            End If
        Loop
        FileClose(fileNo5)
    End Sub

    Private Sub save_posi_Form11()
        Form11_Top = Me.Top.ToString
        Form11_Left = Me.Left.ToString
        Form11_Height = Me.Height.ToString
        Form11_Width = Me.Width.ToString
        fileName5 = strPath & "digi2thw_Form11_posi.ini"
        ' OpenMode.Output truncates the file, so all four keys are written every time.
        FileOpen(fileNo5, fileName5, OpenMode.Output)
        PrintLine(fileNo5, "Form11_Top=" & Form11_Top)
        PrintLine(fileNo5, "Form11_Left=" & Form11_Left)
        PrintLine(fileNo5, "Form11_Height=" & Form11_Height)
        PrintLine(fileNo5, "Form11_Width=" & Form11_Width)
        FileClose(fileNo5)
    End Sub

End Class
