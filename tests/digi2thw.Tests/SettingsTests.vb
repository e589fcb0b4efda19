''' <summary>Settings screens 1 (Form11) and 3 (Form12): saved through their own controls, read back on the next open.</summary>
Public Class SettingsTests

    ''' <summary>
    ''' No Dispose is needed: each form is made and closed in its own Using block.
    ''' </summary>
    Private ReadOnly env As New TestEnv

    <Fact>
    Public Sub settings_1_saves_the_log_paths_and_reads_them_back()
        env.Ini()
        Using f As New Form11
            f.Show()
            f.TextBox2.Text = env.FilePath("wsjtx_log.adi")
            f.TextBox1.Text = ""
            f.CheckBox2.Checked = True
            f.SaveToolStripMenuItem.PerformClick()
            ' Label7 shows the save-complete text once SaveToolStripMenuItem has written the
            ' settings.
            Assert.Equal("保 存 完 了", f.Label7.Text)
            f.Close()
        End Using
        ' Clearing the module variables means the second Form11 can only show the paths through
        ' what the save wrote.
        wsjtx_log_path = "" : transfer_to_external_log = ""
        Using f As New Form11
            f.Show()
            Assert.Equal(env.FilePath("wsjtx_log.adi"), f.TextBox2.Text)
            Assert.Equal("", f.TextBox1.Text)
            Assert.True(f.CheckBox2.Checked)
            ' CheckBox1 was never touched, so it must come back unchecked.
            Assert.False(f.CheckBox1.Checked)
        End Using
        Assert.Equal("Yes", transfer_to_external_log)
        ' Form11 also saves its window position.
        Assert.True(File.Exists(env.FilePath("digi2thw_Form11_posi.ini")))
    End Sub

    <Fact>
    Public Sub settings_3_saves_the_upload_settings_and_reads_them_back()
        env.Ini()
        Using f As New Form12
            f.Show()
            f.TextBox1.Text = "JA1XYZ"
            f.CheckBox1.Checked = True
            f.TextBox11.Text = "/usr/bin/tqsl"
            f.SaveToolStripMenuItem.PerformClick()
        End Using
        ' As with Form11, the values are cleared so the reopened Form12 must read them back from
        ' the saved settings.
        Clublog_callsign = "" : auto_sent_to_ClubLog = "" : tqslPath = ""
        Using f As New Form12
            f.Show()
            Assert.Equal("JA1XYZ", f.TextBox1.Text)
            Assert.True(f.CheckBox1.Checked)
            Assert.False(f.CheckBox6.Checked)
        End Using
        Assert.Equal("Yes", auto_sent_to_ClubLog)
        ' LoTW was never switched on, so it reads back as No while the tqsl path is kept.
        Assert.Equal("No", auto_sent_to_LoTW)
        Assert.Equal("/usr/bin/tqsl", tqslPath)
    End Sub
End Class
