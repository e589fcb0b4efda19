<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form12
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
        Label1 = New Label() With {.AutoSize = True, .ForeColor = Color.Blue, .Location = New Point(12, 40), .Name = "Label1", .Text = "ClubLog"}
        ' TextBox1 : Clublog_callsign
        Label2 = New Label() With {.AutoSize = True, .Location = New Point(12, 65), .Name = "Label2", .Text = "コールサイン"}
        TextBox1 = New TextBox() With {.Location = New Point(190, 62), .Name = "TextBox1", .Size = New Size(315, 19)}
        ' TextBox2 : Clublog_password
        Label3 = New Label() With {.AutoSize = True, .Location = New Point(12, 91), .Name = "Label3", .Text = "パスワード"}
        TextBox2 = New TextBox() With {.Location = New Point(190, 88), .Name = "TextBox2", .Size = New Size(315, 19)}
        ' TextBox3 : Clublog_mailaddress
        Label4 = New Label() With {.AutoSize = True, .Location = New Point(12, 117), .Name = "Label4", .Text = "メールアドレス"}
        TextBox3 = New TextBox() With {.Location = New Point(190, 114), .Name = "TextBox3", .Size = New Size(315, 19)}
        ' CheckBox1 : auto_sent_to_ClubLog
        CheckBox1 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 140), .Name = "CheckBox1", .Text = "ClubLog へ自動転送する"}
        Label5 = New Label() With {.AutoSize = True, .ForeColor = Color.Blue, .Location = New Point(12, 172), .Name = "Label5", .Text = "eQSL"}
        ' TextBox4 : login_id
        Label6 = New Label() With {.AutoSize = True, .Location = New Point(12, 197), .Name = "Label6", .Text = "ＩＤ"}
        TextBox4 = New TextBox() With {.Location = New Point(190, 194), .Name = "TextBox4", .Size = New Size(315, 19)}
        ' TextBox5 : login_password
        Label7 = New Label() With {.AutoSize = True, .Location = New Point(12, 223), .Name = "Label7", .Text = "パスワード"}
        TextBox5 = New TextBox() With {.Location = New Point(190, 220), .Name = "TextBox5", .Size = New Size(315, 19)}
        ' TextBox6 : qth_nickname
        Label8 = New Label() With {.AutoSize = True, .Location = New Point(12, 249), .Name = "Label8", .Text = "QTH Nickname"}
        TextBox6 = New TextBox() With {.Location = New Point(190, 246), .Name = "TextBox6", .Size = New Size(315, 19)}
        ' CheckBox2 : auto_sent_to_eQSL
        CheckBox2 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 272), .Name = "CheckBox2", .Text = "eQSL へ自動転送する"}
        ' CheckBox3 : eQScc_QSLMSG
        CheckBox3 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 298), .Name = "CheckBox3", .Text = "QSLMSG を付ける"}
        ' TextBox7 : QSLMSG_str
        Label9 = New Label() With {.AutoSize = True, .Location = New Point(12, 327), .Name = "Label9", .Text = "QSLMSG"}
        TextBox7 = New TextBox() With {.Location = New Point(190, 324), .Name = "TextBox7", .Size = New Size(315, 19)}
        Label10 = New Label() With {.AutoSize = True, .ForeColor = Color.Blue, .Location = New Point(12, 356), .Name = "Label10", .Text = "HRDLOG.net"}
        ' TextBox8 : HRDLOGnet_user
        Label11 = New Label() With {.AutoSize = True, .Location = New Point(12, 381), .Name = "Label11", .Text = "コールサイン"}
        TextBox8 = New TextBox() With {.Location = New Point(190, 378), .Name = "TextBox8", .Size = New Size(315, 19)}
        ' TextBox9 : HRDLOGnet_UploadCode
        Label12 = New Label() With {.AutoSize = True, .Location = New Point(12, 407), .Name = "Label12", .Text = "Upload Code"}
        TextBox9 = New TextBox() With {.Location = New Point(190, 404), .Name = "TextBox9", .Size = New Size(315, 19)}
        ' CheckBox4 : auto_sent_to_HRDLOGnet
        CheckBox4 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 430), .Name = "CheckBox4", .Text = "HRDLOG.net へ自動転送する"}
        Label13 = New Label() With {.AutoSize = True, .ForeColor = Color.Blue, .Location = New Point(12, 462), .Name = "Label13", .Text = "QRZ.com Logbook"}
        ' TextBox10 : QRZcomLogbook_API_key
        Label14 = New Label() With {.AutoSize = True, .Location = New Point(12, 487), .Name = "Label14", .Text = "API Key"}
        TextBox10 = New TextBox() With {.Location = New Point(190, 484), .Name = "TextBox10", .Size = New Size(315, 19)}
        ' CheckBox5 : auto_sent_to_QRZcomLogbook
        CheckBox5 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 510), .Name = "CheckBox5", .Text = "QRZ.com Logbook へ自動転送する"}
        Label15 = New Label() With {.AutoSize = True, .ForeColor = Color.Blue, .Location = New Point(12, 542), .Name = "Label15", .Text = "LoTW"}
        ' TextBox11 : tqslPath
        Label16 = New Label() With {.AutoSize = True, .Location = New Point(12, 567), .Name = "Label16", .Text = "tqsl.exe"}
        TextBox11 = New TextBox() With {.Location = New Point(190, 564), .Name = "TextBox11", .Size = New Size(315, 19)}
        ' CheckBox6 : auto_sent_to_LoTW
        CheckBox6 = New CheckBox() With {.AutoSize = True, .Location = New Point(190, 590), .Name = "CheckBox6", .Text = "LoTW へ自動転送する"}
        Label17 = New Label() With {.AutoSize = True, .ForeColor = Color.Red, .Location = New Point(12, 622), .Name = "Label17", .Text = ""}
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
        ' Form12
        ' 
        ClientSize = New Size(520, 646)
        Controls.Add(Label1)
        Controls.Add(Label2)
        Controls.Add(TextBox1)
        Controls.Add(Label3)
        Controls.Add(TextBox2)
        Controls.Add(Label4)
        Controls.Add(TextBox3)
        Controls.Add(CheckBox1)
        Controls.Add(Label5)
        Controls.Add(Label6)
        Controls.Add(TextBox4)
        Controls.Add(Label7)
        Controls.Add(TextBox5)
        Controls.Add(Label8)
        Controls.Add(TextBox6)
        Controls.Add(CheckBox2)
        Controls.Add(CheckBox3)
        Controls.Add(Label9)
        Controls.Add(TextBox7)
        Controls.Add(Label10)
        Controls.Add(Label11)
        Controls.Add(TextBox8)
        Controls.Add(Label12)
        Controls.Add(TextBox9)
        Controls.Add(CheckBox4)
        Controls.Add(Label13)
        Controls.Add(Label14)
        Controls.Add(TextBox10)
        Controls.Add(CheckBox5)
        Controls.Add(Label15)
        Controls.Add(Label16)
        Controls.Add(TextBox11)
        Controls.Add(CheckBox6)
        Controls.Add(Label17)
        Controls.Add(MenuStrip1)
        MainMenuStrip = MenuStrip1
        Name = "Form12"
        Text = " 設定－３  自動転送"
        MenuStrip1.ResumeLayout(False)
        MenuStrip1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents BackToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents Label9 As Label
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents TextBox11 As TextBox
    Friend WithEvents CheckBox6 As CheckBox
    Friend WithEvents Label17 As Label
End Class
