Imports System.IO

''' <summary>
''' 設定３ : ClubLog , eQSL , HRDLOG.net , QRZ.com Logbook , LoTW への自動転送の設定。
''' 値は ini_read で読み、[ 保存 ] で ini_write により digi2thw.ini に書く。Yes/No は文字列のまま。
''' </summary>
Public Class Form12

    ''' <summary>
    ''' ini_read runs before the controls are filled, so each box shows the value from digi2thw.ini
    ''' when that file exists and the current global otherwise.
    ''' </summary>
    Private Sub Form12_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  Private Sub Form12_Load()")
        End If
        If File.Exists(strPath & "digi2thw.ini") Then
            ini_read()
        End If
        If File.Exists(strPath & "digi2thw_Form12_posi.ini") Then
            load_posi_Form12()
            ' Val gives 0 for text that is not a number, so a damaged entry puts that edge of the
            ' form at 0.
            Me.Top = Val(Form12_Top)
            Me.Left = Val(Form12_Left)
            Me.Height = Val(Form12_Height)
            Me.Width = Val(Form12_Width)
        End If
        TextBox1.Text = Clublog_callsign
        TextBox2.Text = Clublog_password
        TextBox3.Text = Clublog_mailaddress
        TextBox4.Text = login_id
        TextBox5.Text = login_password
        TextBox6.Text = qth_nickname
        TextBox7.Text = QSLMSG_str
        TextBox8.Text = HRDLOGnet_user
        TextBox9.Text = HRDLOGnet_UploadCode
        TextBox10.Text = QRZcomLogbook_API_key
        TextBox11.Text = tqslPath
        ' A box is ticked only when its global is exactly Yes. Any other text, including yes,
        ' leaves it clear, and Save then writes it back as No.
        CheckBox1.Checked = (auto_sent_to_ClubLog = "Yes")
        CheckBox2.Checked = (auto_sent_to_eQSL = "Yes")
        CheckBox3.Checked = (eQScc_QSLMSG = "Yes")
        CheckBox4.Checked = (auto_sent_to_HRDLOGnet = "Yes")
        CheckBox5.Checked = (auto_sent_to_QRZcomLogbook = "Yes")
        CheckBox6.Checked = (auto_sent_to_LoTW = "Yes")
        Label17.Text = ""
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        ' Each text, credentials included, is trimmed before it is stored, so leading or trailing
        ' spaces in a password or key are not kept.
        Clublog_callsign = Trim(TextBox1.Text)
        Clublog_password = Trim(TextBox2.Text)
        Clublog_mailaddress = Trim(TextBox3.Text)
        login_id = Trim(TextBox4.Text)
        login_password = Trim(TextBox5.Text)
        qth_nickname = Trim(TextBox6.Text)
        QSLMSG_str = Trim(TextBox7.Text)
        HRDLOGnet_user = Trim(TextBox8.Text)
        HRDLOGnet_UploadCode = Trim(TextBox9.Text)
        QRZcomLogbook_API_key = Trim(TextBox10.Text)
        tqslPath = Trim(TextBox11.Text)
        ' Flags become exactly Yes or No, so after one save these globals hold only those two
        ' values.
        auto_sent_to_ClubLog = If(CheckBox1.Checked, "Yes", "No")
        auto_sent_to_eQSL = If(CheckBox2.Checked, "Yes", "No")
        eQScc_QSLMSG = If(CheckBox3.Checked, "Yes", "No")
        auto_sent_to_HRDLOGnet = If(CheckBox4.Checked, "Yes", "No")
        auto_sent_to_QRZcomLogbook = If(CheckBox5.Checked, "Yes", "No")
        auto_sent_to_LoTW = If(CheckBox6.Checked, "Yes", "No")
        ' ini_write runs only after every global above is updated, so the saved set matches the
        ' form as a whole.
        ini_write()
        Label17.Text = "保 存 完 了"
    End Sub

    ''' <summary>
    ''' Form3 と同じく、レ点があれば青、なければ黒
    ''' </summary>
    Private Sub CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged, CheckBox5.CheckedChanged, CheckBox6.CheckedChanged
        ' The cast throws for a sender that is not a CheckBox; all six handled events come from
        ' checkboxes.
        Dim chk As CheckBox = CType(sender, CheckBox)
        chk.ForeColor = If(chk.Checked, Color.Blue, Color.Black)
    End Sub

    Private Sub BackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing saves only the geometry, not the settings.
    ''' </summary>
    Private Sub Form12_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        save_posi_Form12()
    End Sub

    Private Sub load_posi_Form12()
        fileName5 = strPath & "digi2thw_Form12_posi.ini"
        ' Position keys are matched with InStr anywhere in each field and stripped with Replace.
        ' Fields with no key are skipped, and a key seen twice keeps its last value.
        FileOpen(fileNo5, fileName5, OpenMode.Input)
        Do Until EOF(fileNo5)
            Input(fileNo5, tmp)
            If InStr(tmp, "Form12_Top=") > 0 Then
                Form12_Top = Replace(tmp, "Form12_Top=", "")
            End If
            If InStr(tmp, "Form12_Left=") > 0 Then
                Form12_Left = Replace(tmp, "Form12_Left=", "")
            End If
            If InStr(tmp, "Form12_Height=") > 0 Then
                Form12_Height = Replace(tmp, "Form12_Height=", "")
            End If
            If InStr(tmp, "Form12_Width=") > 0 Then
                Form12_Width = Replace(tmp, "Form12_Width=", "")
            End If
        Loop
        FileClose(fileNo5)
    End Sub

    ''' <summary>
    ''' The current bounds are copied to the globals first, so those globals also reflect the form
    ''' after it closes.
    ''' </summary>
    Private Sub save_posi_Form12()
        Form12_Top = Me.Top.ToString
        Form12_Left = Me.Left.ToString
        Form12_Height = Me.Height.ToString
        Form12_Width = Me.Width.ToString
        fileName5 = strPath & "digi2thw_Form12_posi.ini"
        ' OpenMode.Output replaces the whole file, and fileNo5 must not be open elsewhere at this
        ' moment.
        FileOpen(fileNo5, fileName5, OpenMode.Output)
        PrintLine(fileNo5, "Form12_Top=" & Form12_Top)
        PrintLine(fileNo5, "Form12_Left=" & Form12_Left)
        PrintLine(fileNo5, "Form12_Height=" & Form12_Height)
        PrintLine(fileNo5, "Form12_Width=" & Form12_Width)
        FileClose(fileNo5)
    End Sub

End Class
