<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form4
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form4))
        MenuStrip1 = New MenuStrip()
        BackToolStripMenuItem = New ToolStripMenuItem()
        Button1 = New Button()
        NumericUpDown1 = New NumericUpDown()
        Button4 = New Button()
        Button5 = New Button()
        Label1 = New Label()
        MenuStrip1.SuspendLayout()
        CType(NumericUpDown1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' MenuStrip1
        ' 
        MenuStrip1.BackColor = Color.FromArgb(CByte(255), CByte(255), CByte(192))
        MenuStrip1.Items.AddRange(New ToolStripItem() {BackToolStripMenuItem})
        MenuStrip1.Location = New Point(0, 0)
        MenuStrip1.Name = "MenuStrip1"
        MenuStrip1.Size = New Size(254, 24)
        MenuStrip1.TabIndex = 0
        MenuStrip1.Text = "MenuStrip1"
        ' 
        ' BackToolStripMenuItem
        ' 
        BackToolStripMenuItem.Name = "BackToolStripMenuItem"
        BackToolStripMenuItem.Size = New Size(42, 20)
        BackToolStripMenuItem.Text = "戻る"
        ' 
        ' Button1
        ' 
        Button1.Location = New Point(12, 49)
        Button1.Name = "Button1"
        Button1.Size = New Size(49, 23)
        Button1.TabIndex = 1
        Button1.Text = "変更"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' NumericUpDown1
        ' 
        NumericUpDown1.Font = New Font("ＭＳ ゴシック", 14.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        NumericUpDown1.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        NumericUpDown1.Location = New Point(67, 47)
        NumericUpDown1.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        NumericUpDown1.Minimum = New Decimal(New Integer() {5, 0, 0, -2147483648})
        NumericUpDown1.Name = "NumericUpDown1"
        NumericUpDown1.Size = New Size(67, 26)
        NumericUpDown1.TabIndex = 4
        NumericUpDown1.TextAlign = HorizontalAlignment.Center
        ' 
        ' Button4
        ' 
        Button4.Location = New Point(140, 49)
        Button4.Name = "Button4"
        Button4.Size = New Size(48, 23)
        Button4.TabIndex = 5
        Button4.Text = "＋"
        Button4.UseVisualStyleBackColor = True
        ' 
        ' Button5
        ' 
        Button5.Location = New Point(194, 49)
        Button5.Name = "Button5"
        Button5.Size = New Size(48, 23)
        Button5.TabIndex = 6
        Button5.Text = "ー"
        Button5.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.ForeColor = Color.FromArgb(CByte(192), CByte(0), CByte(0))
        Label1.Location = New Point(12, 91)
        Label1.Name = "Label1"
        Label1.Size = New Size(73, 12)
        Label1.TabIndex = 7
        Label1.Text = "ＤＴが＝なら＋"
        ' 
        ' Form4
        ' 
        AutoScaleDimensions = New SizeF(6F, 12F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(254, 115)
        Controls.Add(Label1)
        Controls.Add(Button5)
        Controls.Add(Button4)
        Controls.Add(NumericUpDown1)
        Controls.Add(Button1)
        Controls.Add(MenuStrip1)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MainMenuStrip = MenuStrip1
        Name = "Form4"
        Text = " システム時刻の変更"
        MenuStrip1.ResumeLayout(False)
        MenuStrip1.PerformLayout()
        CType(NumericUpDown1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents BackToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Button1 As Button
    Friend WithEvents NumericUpDown1 As NumericUpDown
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Label1 As Label
End Class
