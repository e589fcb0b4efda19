<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form11
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        MenuStrip1 = New MenuStrip()
        BackToolStripMenuItem = New ToolStripMenuItem()
        SaveToolStripMenuItem = New ToolStripMenuItem()
        ' TextBox1 : jtdx_log_path
        Label1 = New Label() With {.AutoSize = True, .Location = New Point(12, 37), .Name = "Label1", .Text = "JTDX のログ (wsjtx_log.adi)"}
        TextBox1 = New TextBox() With {.Location = New Point(190, 34), .Name = "TextBox1", .Size = New Size(395, 19)}
        ' TextBox2 : wsjtx_log_path
        Label2 = New Label() With {.AutoSize = True, .Location = New Point(12, 63), .Name = "Label2", .Text = "WSJT-X のログ (wsjtx_log.adi)"}
        TextBox2 = New TextBox() With {.Location = New Point(190, 60), .Name = "TextBox2", .Size = New Size(395, 19)}
        ' TextBox3 : js8call_log_path
        Label3 = New Label() With {.AutoSize = True, .Location = New Point(12, 89), .Name = "Label3", .Text = "JS8Call のログ (.adi)"}
        TextBox3 = New TextBox() With {.Location = New Point(190, 86), .Name = "TextBox3", .Size = New Size(395, 19)}
        ' TextBox4 : mshv_log_path
        Label4 = New Label() With {.AutoSize = True, .Location = New Point(12, 115), .Name = "Label4", .Text = "MSHV のログ (mshvlog.edim)"}
        TextBox4 = New TextBox() With {.Location = New Point(190, 112), .Name = "TextBox4", .Size = New Size(395, 19)}
        ' TextBox5 : jtalert_log_path
        Label5 = New Label() With {.AutoSize = True, .Location = New Point(12, 141), .Name = "Label5", .Text = "JTAlert のログ"}
        TextBox5 = New TextBox() With {.Location = New Point(190, 138), .Name = "TextBox5", .Size = New Size(395, 19)}
        ' CheckBox1 : use_jtalert_log_flag
        CheckBox1 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 164), .Name = "CheckBox1", .Text = "JTAlert のログ (lastqso.adi) を使う"}
        ' CheckBox2 : transfer_to_external_log
        CheckBox2 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 190), .Name = "CheckBox2", .Text = "JTDX から TCP で受け取る (transfer to external log)"}
        ' TextBox6 : IPAddress
        Label6 = New Label() With {.AutoSize = True, .Location = New Point(12, 219), .Name = "Label6", .Text = "IPAddress (TCP)"}
        TextBox6 = New TextBox() With {.Location = New Point(190, 216), .Name = "TextBox6", .Size = New Size(395, 19)}
        ' CheckBox3 : wsjtx_use_udp_n1mm_to_log
        CheckBox3 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 242), .Name = "CheckBox3", .Text = "WSJT-X から UDP (N1MM) で受け取る"}
        ' CheckBox4 : js8call_mshv_disp_flag
        CheckBox4 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 268), .Name = "CheckBox4", .Text = "JS8Call , MSHV を表示する"}
        ' CheckBox5 : Hard_link_str
        CheckBox5 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 294), .Name = "CheckBox5", .Text = "同時起動を許す (Hard link)"}
        ' CheckBox6 : callsign_band_mode_disp
        CheckBox6 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 320), .Name = "CheckBox6", .Text = "バンド・モード別状況を表示する"}
        ' CheckBox7 : qso_rireki_disp
        CheckBox7 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 346), .Name = "CheckBox7", .Text = "ＱＳＯ履歴を表示する"}
        Label7 = New Label() With {.AutoSize = True, .ForeColor = Color.Red, .Location = New Point(12, 378), .Name = "Label7", .Text = ""}
        MenuStrip1.SuspendLayout()
        SuspendLayout()
        ' 
        ' MenuStrip1
        ' 
        MenuStrip1.BackColor = Color.FromArgb(CByte(255), CByte(255), CByte(192))
        MenuStrip1.Items.AddRange(New ToolStripItem() {BackToolStripMenuItem, SaveToolStripMenuItem})
        MenuStrip1.Name = "MenuStrip1"
        BackToolStripMenuItem.Name = "BackToolStripMenuItem"
        BackToolStripMenuItem.Text = "メイン画面"
        SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        SaveToolStripMenuItem.Text = "保存"
        ' 
        ' Form11
        ' 
        ClientSize = New Size(600, 402)
        Controls.Add(Label1)
        Controls.Add(TextBox1)
        Controls.Add(Label2)
        Controls.Add(TextBox2)
        Controls.Add(Label3)
        Controls.Add(TextBox3)
        Controls.Add(Label4)
        Controls.Add(TextBox4)
        Controls.Add(Label5)
        Controls.Add(TextBox5)
        Controls.Add(CheckBox1)
        Controls.Add(CheckBox2)
        Controls.Add(Label6)
        Controls.Add(TextBox6)
        Controls.Add(CheckBox3)
        Controls.Add(CheckBox4)
        Controls.Add(CheckBox5)
        Controls.Add(CheckBox6)
        Controls.Add(CheckBox7)
        Controls.Add(Label7)
        Controls.Add(MenuStrip1)
        MainMenuStrip = MenuStrip1
        Name = "Form11"
        Text = " 設定－１  JTDX , WSJT-X"
        MenuStrip1.ResumeLayout(False)
        MenuStrip1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents BackToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents CheckBox6 As CheckBox
    Friend WithEvents CheckBox7 As CheckBox
    Friend WithEvents Label7 As Label
End Class
