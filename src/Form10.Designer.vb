<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form10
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
        DataGridView10 = New DataGridView()
        MenuStrip1.SuspendLayout()
        CType(DataGridView10, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' MenuStrip1
        ' 
        MenuStrip1.BackColor = Color.FromArgb(CByte(255), CByte(255), CByte(192))
        MenuStrip1.Items.AddRange(New ToolStripItem() {BackToolStripMenuItem})
        MenuStrip1.Name = "MenuStrip1"
        ' 
        ' BackToolStripMenuItem
        ' 
        BackToolStripMenuItem.Name = "BackToolStripMenuItem"
        BackToolStripMenuItem.Text = "戻る"
        ' 
        ' DataGridView10
        ' 
        DataGridView10.AllowUserToAddRows = False
        DataGridView10.Dock = DockStyle.Fill
        DataGridView10.Name = "DataGridView10"
        DataGridView10.ReadOnly = True
        DataGridView10.RowHeadersVisible = False
        ' 
        ' Form10
        ' 
        ClientSize = New Size(560, 300)
        Controls.Add(DataGridView10)
        Controls.Add(MenuStrip1)
        MainMenuStrip = MenuStrip1
        Name = "Form10"
        Text = "Form10"
        MenuStrip1.ResumeLayout(False)
        MenuStrip1.PerformLayout()
        CType(DataGridView10, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents BackToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DataGridView10 As DataGridView
End Class
