' Settings dialog. On load it copies values held in variables declared outside this class into its
' controls. Each control change is written straight back into those variables, and Save persists
' them with ini_write; CheckBox5 is the exception and persists at once. Form3_Load runs ini_read
' first and then turns empty or unknown values into defaults, so the order of those steps decides
' what the user sees. The window bounds are kept in a separate digi2thw_Form3_posi.ini, read by
' load_posi_Form3 and written by save_posi_Form3. Leaving by Back, a Config menu or the close box
' saves the bounds, hides the form, stops Form1.Timer8 and opens the next settings form modally;
' back_flag keeps FormClosing from doing this a second time.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices.Marshal
Public Class Form3
    Dim ary_tmp(7) As String
    ''' <summary>
    ''' Bit 8 of DragEventArgs.KeyState is set while the Ctrl key is held, so masking with it picks
    ''' Copy over Move in the DragEnter handlers.
    ''' </summary>
    Private Const CtrlMask As Integer = 8
    ''' <summary>
    ''' Holds the source box from the moment a drag starts in a txt1 to txt5 MouseDown handler, and
    ''' each DragDrop handler sets it back to Nothing.
    ''' </summary>
    Dim SourceControl As TextBox

    Dim log_file_path As String

    Dim Button5_Click_flag As Integer
    ''' <summary>
    ''' Becomes 1 once this form has handed control to another form through Back_sub or a Config
    ''' menu, so that Form3_FormClosing does not call Back_sub again on the Me.Close that follows.
    ''' </summary>
    Dim back_flag As Integer = 0
    Dim save_flag As Integer = 0

    Dim tmp_jtdx As String
    Dim use_jtdx_flag, use_wsjtx_flag As Integer

    ''' <summary>
    ''' Set to 1 when a .hdb path comes from the ini file or from the Button1 dialog.
    ''' </summary>
    Dim hdb_flag As Integer
    ''' <summary>
    ''' c7_1 follows whether TextBox7 holds non-blank text, and TextBox7_TextChanged uses it to
    ''' enable CheckBox7.
    ''' </summary>
    Dim c6_1, c6_2, c6_3, c7_1 As Integer

    ''' <summary>
    ''' The order of steps matters here. Hard-coded defaults are set first, ini_read overwrites them
    ''' when the ini file exists, and the checks after that block apply whether or not the file was
    ''' found. Assigning Checked or Text on controls here also raises their change handlers, which
    ''' write the same variables again.
    ''' </summary>
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  Private Sub Form3_Load()")
        End If
        use_jtdx_flag = 0
        use_wsjtx_flag = 0
        hdb_flag = 0
        save_flag = 0
        back_flag = 0
        c6_1 = 0
        c6_2 = 0
        c6_3 = 0
        c7_1 = 0

        ' Back stays disabled until a .hdb path is known from the ini file.
        BackToolStripMenuItem.Enabled = False

        jt65_log_file_path = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        jt65_log_file_path = Replace(jt65_log_file_path, "Roaming", "Local") & "\"
        LocalApplicationData_path = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        ' CheckBox2 is enabled only while CheckBox1 is checked. CheckBox7 is enabled only when
        ' TextBox7 is non-blank, which TextBox7_TextChanged enforces later in this method.
        CheckBox2.Enabled = False
        CheckBox7.Enabled = False

        Button5_Click_flag = 0

        SaveToolStripMenuItem.Enabled = False

        back_flag = 0

        ' These Yes values are the defaults when no ini file exists; ini_read replaces them when
        ' one does.
        HamlogHdb_auto_append_flag = "Yes"
        HamlogHdb_auto_save_flag = "Yes"
        CheckBox4.Checked = True
        send_freq_to_thw = "Yes"

        ' Save is offered when a pending temporary CSV exists. TextBox8_TextChanged can still turn
        ' Save off again once a .hdb path is filled in and found missing.
        If File.Exists(strPath & "digi2thw_log_tmp.csv") = True Then
            SaveToolStripMenuItem.Enabled = True
        End If

        If QSL_str = "" Then
            QSL_str = "J"
            TextBox4.Text = QSL_str
        End If


        If File.Exists(strPath & "digi2thw.ini") = True Then
            ini_read()
            ' Val turns the version text into a number, so "0.17" gives 17, which is below 18, and
            ' the stored window position is deleted and the form opens at its designer bounds;
            ' "0.18" gives 18 and keeps the file.
            If Val(get_ver) * 100 < 18 Then
                Dim tmp_path As String = strPath & "digi2thw_Form3_posi.ini"
                If File.Exists(tmp_path) Then
                    Dim ficobj As New System.IO.FileInfo(tmp_path)
                    ficobj.Delete()
                End If
            End If

            ' Setting CheckBox1.Checked also raises CheckBox1_CheckedChanged, which writes the
            ' same flag and toggles CheckBox2, so the explicit lines here only repeat that when
            ' the state changes.
            If HamlogHdb_auto_append_flag = "Yes" Then
                CheckBox1.Checked = True
                CheckBox1.ForeColor = Color.Blue
                CheckBox2.Enabled = True
            Else
                CheckBox1.Checked = False
                CheckBox1.ForeColor = Color.Black
                HamlogHdb_auto_append_flag = "No"
                CheckBox2.Enabled = False
            End If

            If HamlogHdb_auto_save_flag = "Yes" Then
                CheckBox2.Checked = True
                CheckBox2.ForeColor = Color.Blue
            Else
                CheckBox2.ForeColor = Color.Black
                CheckBox2.Checked = False
                HamlogHdb_auto_save_flag = "No"
            End If


            ' An empty value counts as Yes. Any value other than Yes, No or empty leaves CheckBox4
            ' checked as it was set earlier in this method.
            If send_freq_to_thw = "Yes" Then
                CheckBox4.Checked = True
                CheckBox4.ForeColor = Color.Blue
            ElseIf send_freq_to_thw = "No" Then
                CheckBox4.ForeColor = Color.Black
                CheckBox4.Checked = False
                send_freq_to_thw = "No"
            ElseIf send_freq_to_thw = "" Then
                CheckBox4.Checked = True
                CheckBox4.ForeColor = Color.Blue
                send_freq_to_thw = "Yes"
            End If

            ' When the state differs from the designer's, changing CheckBox5 here raises
            ' CheckBox5_CheckedChanged, which calls ini_write, so simply opening the form can
            ' rewrite the ini file.
            If ja_dx_flag_zero = "Yes" Then
                CheckBox5.Checked = True
                CheckBox5.ForeColor = Color.Blue
            ElseIf ja_dx_flag_zero = "No" Then
                CheckBox5.ForeColor = Color.Black
                CheckBox5.Checked = False
            ElseIf ja_dx_flag_zero = "" Then
                CheckBox5.Checked = True
                CheckBox5.ForeColor = Color.Blue
                ja_dx_flag_zero = "Yes"
            End If

            hdb_flag = 0
            ' Filling TextBox8 raises TextBox8_TextChanged, which enables or disables Save
            ' depending on whether the file exists.
            If Trim(hamlog_hdb_dir) <> "" Then
                TextBox8.Text = hamlog_hdb_dir.ToString
                hdb_flag = 1
                BackToolStripMenuItem.Enabled = True
            End If

            ' The text-data path is shown only if that file still exists; otherwise TextBox1 stays
            ' empty and the next Save stores the empty text.
            If File.Exists(text_data_V_path) = True Then
                TextBox1.Text = text_data_V_path
            End If

            ' Any value other than Real_frequency, including garbage, falls to Dial_QRG_kHz and is
            ' normalized to that string.
            If send_freq_type = "Real_frequency" Then
                RadioButton7.Checked = True
                RadioButton7.ForeColor = Color.Blue
                RadioButton8.Checked = False
                RadioButton8.ForeColor = Color.Black
            ElseIf send_freq_type = "Dial_QRG_kHz" Then
                RadioButton8.Checked = True
                RadioButton8.ForeColor = Color.Blue
                RadioButton7.Checked = False
                RadioButton7.ForeColor = Color.Black
            Else
                RadioButton8.Checked = True
                RadioButton8.ForeColor = Color.Blue
                RadioButton7.Checked = False
                RadioButton7.ForeColor = Color.Black
                send_freq_type = "Dial_QRG_kHz"
            End If

            ' A non-empty value other than the three known ones leaves all three radio buttons as
            ' the designer set them.
            If time_utc_jst = "all_utc" Then
                RadioButton4.Checked = True
                RadioButton4.ForeColor = Color.Blue
                RadioButton5.Checked = False
                RadioButton5.ForeColor = Color.Black
                RadioButton6.Checked = False
                RadioButton6.ForeColor = Color.Black
            ElseIf time_utc_jst = "all_jst" Then
                RadioButton5.Checked = True
                RadioButton5.ForeColor = Color.Blue
                RadioButton4.Checked = False
                RadioButton4.ForeColor = Color.Black
                RadioButton6.Checked = False
                RadioButton6.ForeColor = Color.Black
            ElseIf time_utc_jst = "ja_jst" Then
                RadioButton6.Checked = True
                RadioButton6.ForeColor = Color.Blue
                RadioButton4.Checked = False
                RadioButton4.ForeColor = Color.Black
                RadioButton5.Checked = False
                RadioButton5.ForeColor = Color.Black
            ElseIf time_utc_jst = "" Then
                time_utc_jst = "all_utc"
                RadioButton4.Checked = True
                RadioButton4.ForeColor = Color.Blue
                RadioButton5.Checked = False
                RadioButton5.ForeColor = Color.Black
                RadioButton6.Checked = False
                RadioButton6.ForeColor = Color.Black
            End If

            ' The stored order is four comma-separated fields, and empty fields are kept. For
            ' example "Name,QTH,," splits into {"Name","QTH","",""}. At least four fields are
            ' needed for ret(3), which the Save handler always produces by joining four boxes.
            If InStr(rmks1_koumoku_jun, ",") > 0 Then
                Dim sptStr() As String = {","}
                Dim str As String = rmks1_koumoku_jun
                Dim ret() As String = str.Split(sptStr, System.StringSplitOptions.None)

                txtTarget1_1.Text = ret(0)
                txtTarget1_2.Text = ret(1)
                txtTarget1_3.Text = ret(2)
                txtTarget1_4.Text = ret(3)

            End If
            If InStr(rmks2_koumoku_jun, ",") > 0 Then
                Dim sptStr() As String = {","}
                Dim str As String = rmks2_koumoku_jun
                Dim ret() As String = str.Split(sptStr, System.StringSplitOptions.None)

                txtTarget2_1.Text = ret(0)
                txtTarget2_2.Text = ret(1)
                txtTarget2_3.Text = ret(2)
                txtTarget2_4.Text = ret(3)

            End If
        Else
            ' With no ini file the times default to UTC and the QSL default is "J".
            RadioButton4.Checked = True
            time_utc_jst = "all_utc"
            RadioButton4.Checked = True
            RadioButton4.ForeColor = Color.Blue
            RadioButton5.Checked = False
            RadioButton5.ForeColor = Color.Black
            RadioButton6.Checked = False
            RadioButton6.ForeColor = Color.Black
            QSL_str = "J"
        End If

        ' Runs in both branches, so an ini file without a frequency type also ends up with
        ' Dial_QRG_kHz.
        If send_freq_type = "" Then
            RadioButton8.Checked = True
            RadioButton8.ForeColor = Color.Blue
            RadioButton7.Checked = False
            RadioButton7.ForeColor = Color.Black
            send_freq_type = "Dial_QRG_kHz"
        End If

        ' When no adif path is stored, the defaults point to wsjtx_log.adi under
        ' LocalApplicationData in the WSJT-X or JTDX folder.
        If Trim(wsjtx_log_adif) = "" Then
            wsjtx_log_adif = LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi"
        End If

        If Trim(jtdx_log_adif) = "" Then
            jtdx_log_adif = LocalApplicationData_path & "\JTDX\wsjtx_log.adi"
        End If

        If Trim(TextBox8.Text) = "" Then
            ' Falls back to the fixed default .hdb location only if that file exists there.
            If File.Exists("C:\Hamlog\Hamlog.hdb") = True Then
                TextBox8.Text = "C:\Hamlog\Hamlog.hdb"
            End If
        End If

        ' This assignment raises TextBox4_TextChanged, which copies the text back into QSL_str
        ' unchanged.
        TextBox4.Text = QSL_str


        ' The bounds are stored as strings and parsed with Val. A key missing from the file keeps
        ' whatever value Form3_Top and the others already held.
        If File.Exists(strPath & "digi2thw_Form3_posi.ini") = True Then
            load_posi_Form3()
            Me.Top = Val(Form3_Top)
            Me.Left = Val(Form3_Left)
            Me.Height = Val(Form3_Height)
            Me.Width = Val(Form3_Width)
        End If

        If send_to_thw_name_from_JTAlert = "Yes" Then
            CheckBox7.Checked = True
            CheckBox7.ForeColor = Color.Blue
        Else
            CheckBox7.ForeColor = Color.Black
            CheckBox7.Checked = False
            send_to_thw_name_from_JTAlert = "No"
        End If

        If text_data_V_use_flag = "Yes" Then
            CheckBox3.Checked = True
            CheckBox3.ForeColor = Color.Blue
        Else
            CheckBox3.ForeColor = Color.Black
            CheckBox3.Checked = False
            text_data_V_use_flag = "No"
        End If

        ' Every value other than Rmk1, including empty, selects RadioButton2 and is stored as
        ' Rmk2.
        If qth_rmk_from_JTAlert = "Rmk1" Then
            RadioButton1.Checked = True
            RadioButton1.ForeColor = Color.Blue
            RadioButton2.ForeColor = Color.Black
        Else
            RadioButton2.Checked = True
            RadioButton2.ForeColor = Color.Blue
            RadioButton1.ForeColor = Color.Black
            qth_rmk_from_JTAlert = "Rmk2"
        End If
        If qth_rmk_from_JTAlert = "" Then
            RadioButton1.Checked = True
            RadioButton1.ForeColor = Color.Blue
            RadioButton2.ForeColor = Color.Black
        End If

        If pre_qth_from_JTAlert = "Yes" Then
            CheckBox8.Checked = True
            CheckBox8.ForeColor = Color.Blue
        Else
            CheckBox8.ForeColor = Color.Black
            CheckBox8.Checked = False
            pre_qth_from_JTAlert = "No"
        End If

        ' The assignment raises TextBox7_TextChanged, which upper-cases QRZcom_ID and enables
        ' CheckBox7 when the text is non-blank.
        TextBox7.Text = QRZcom_ID

        ' A new ToolTip is created in the components container each time the form loads, with a
        ' one-second delay and a ten-second display time.
        ToolTip1 = New ToolTip(components)
        ToolTip1.InitialDelay = 1000
        ToolTip1.ReshowDelay = 1000
        ToolTip1.AutoPopDelay = 10000
        ToolTip1.ShowAlways = True


        ToolTip1.SetToolTip(Me.Button1, "Hamlog.hdb  を指定")
        ToolTip1.SetToolTip(Me.CheckBox1, "Hamlow.exe が起動していなくても Hamlog.hdb に自動で追加します")
        ToolTip1.SetToolTip(Me.CheckBox2, "Hamlow.exe が起動中の時に、テータを転送し自動で [ Save ] します")
        ToolTip1.SetToolTip(Me.GroupBox5, "Hamlow.exe のＱＳＬ欄の初期値、半角で３文字まで")
        ToolTip1.SetToolTip(Me.GroupBox3, "Hamlog.hdb に転送する時間の設定")

        buf = "false"
        If File.Exists(LocalApplicationData_path & "\JTDX\JTDX.ini") = True Then
            fileName4 = LocalApplicationData_path & "\JTDX\JTDX.ini"
            Dim cReader As New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)
            ' Only the first line containing EnableTCPConnection= is used.
            ' "EnableTCPConnection=true" appears as TRUE in the title, and if the key or the file
            ' is missing buf stays "false".
            Do Until cReader.Peek() = -1
                tmp = cReader.ReadLine()
                If InStr(tmp, "EnableTCPConnection=") > 0 Then
                    buf = Replace(tmp, "EnableTCPConnection=", "")
                    Exit Do
                End If
            Loop

            cReader.Close()
        End If
        ' The title shows the value found after the key upper-cased, so "true" is shown as TRUE.
        Me.Text = " 設定－２  :  JTDX.exe EnableTCPConnection : " & UCase(buf)

        ' Putting the caret at the end keeps the file name at the tail of a long path visible.
        TextBox8.Select(TextBox8.Text.Length, 0)
        TextBox1.Select(TextBox1.Text.Length, 0)

        Label5.Text = ""
        check_set_items_sub()

    End Sub

    ''' <summary>
    ''' This only tests for blank text. TextBox8_TextChanged instead tests whether the file exists
    ''' and also toggles the Save menu.
    ''' </summary>
    Private Sub check_set_items_sub()
        If Trim(TextBox8.Text) = "" Then
            GroupBox2.Text = "Hamlog への転送    Hamlog.hdb のあるフォルダを指定して下さい。"
            GroupBox2.ForeColor = Color.Red
        Else
            GroupBox2.Text = "Hamlog への転送"
            GroupBox2.ForeColor = Color.Blue
        End If
    End Sub

    ''' <summary>
    ''' Copies every control into the shared variables, rebuilds Form1's labels and title from them,
    ''' then persists everything with ini_write. Most of these variables were already updated live
    ''' by the change handlers; Save is what writes them to disk.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        save_flag = 1
        hamlog_hdb_dir = TextBox8.Text
        text_data_V_path = TextBox1.Text

        If CheckBox1.Checked = True Then
            HamlogHdb_auto_append_flag = "Yes"
        Else
            HamlogHdb_auto_append_flag = "No"
        End If

        If CheckBox2.Checked = True Then
            HamlogHdb_auto_save_flag = "Yes"
        Else
            HamlogHdb_auto_save_flag = "No"
        End If

        If CheckBox5.Checked = True Then
            ja_dx_flag_zero = "Yes"
        Else
            ja_dx_flag_zero = "No"
        End If


        ' If none of the three buttons is checked, the previous time_utc_jst value is kept.
        If RadioButton4.Checked = True Then
            time_utc_jst = "all_utc"
        ElseIf RadioButton5.Checked = True Then
            time_utc_jst = "all_jst"
        ElseIf RadioButton6.Checked = True Then
            time_utc_jst = "ja_jst"
        End If

        ' The Japanese label text reads "all UTC", "all JST" or "JA stations only JST".
        If time_utc_jst = "all_utc" Then
            buf = "全て UTC"
        ElseIf time_utc_jst = "all_jst" Then
            buf = "全て JST"
        ElseIf time_utc_jst = "ja_jst" Then
            buf = "JA 局のみ JST"
        ElseIf time_utc_jst = "" Then
            time_utc_jst = "all_utc"
            buf = "全て UTC"
        End If
        Form1.Label3.Text = "Hamlog 時刻 : " & buf


        ' Joins the four slots in order, so a blank slot still takes its place; for example
        ' "Name","QTH","","" gives "Name,QTH,,", which Form3_Load splits back into the same four
        ' boxes.
        rmks1_koumoku_jun = txtTarget1_1.Text & "," & txtTarget1_2.Text & "," & txtTarget1_3.Text & "," & txtTarget1_4.Text
        rmks2_koumoku_jun = txtTarget2_1.Text & "," & txtTarget2_2.Text & "," & txtTarget2_3.Text & "," & txtTarget2_4.Text
        ' Pads to three characters and then cuts to three: "J" becomes "J  " and "ABCD" becomes
        ' "ABC".
        QSL_str = Microsoft.VisualBasic.Left(TextBox4.Text & "   ", 3)

        Form1.Label4.Text = "digi2thw : " & transfer_to_external_log
        ' The title is rebuilt from the version, and the Japanese suffix meaning automatic
        ' transfer is added only when auto-append is on.
        If HamlogHdb_auto_append_flag = "Yes" Then
            Form1.Text = " digi2thw.exe   ver " & ver & "  自動転送"
        Else
            Form1.Text = " digi2thw.exe   ver " & ver
        End If

        ' Builds the suffix for Form1's title, such as "Use : JTDX + WSJT-X". When both log types
        ' are empty, nothing is appended.
        buf = ""
        If log_type_jtdx = "" And log_type_wsjtx <> "" Then
            buf = "Use : " & log_type_wsjtx
        End If
        If log_type_jtdx <> "" And log_type_wsjtx = "" Then
            buf = "Use : " & log_type_jtdx
        End If
        If log_type_jtdx <> "" And log_type_wsjtx <> "" Then
            buf = "Use : " & Trim(log_type_jtdx & " + " & log_type_wsjtx)
        End If

        If CheckBox7.Checked = True Then
            send_to_thw_name_from_JTAlert = "Yes"
        Else
            send_to_thw_name_from_JTAlert = "No"
        End If

        If RadioButton1.Checked = True Then
            qth_rmk_from_JTAlert = "Rmk1"
        Else
            qth_rmk_from_JTAlert = "Rmk2"
        End If

        If CheckBox8.Checked = True Then
            pre_qth_from_JTAlert = "Yes"
        Else
            pre_qth_from_JTAlert = "No"
        End If

        If CheckBox3.Checked = True Then
            text_data_V_use_flag = "Yes"
            CheckBox3.ForeColor = Color.Blue
        Else
            text_data_V_use_flag = "No"
            CheckBox3.ForeColor = Color.Black
        End If
        ' The ID is stored upper-cased, matching TextBox7_TextChanged.
        QRZcom_ID = TextBox7.Text.ToUpper

        ' Appends the log-type suffix built above to the title set earlier in this method.
        Form1.Text = Form1.Text & "    " & buf


        ini_write()

        ' Resetting back_flag after a save means a later close still goes through Back_sub.
        back_flag = 0
        Label5.Text = "保 存 完 了"

        ' Any error log left by this form is deleted after a successful save, and again on every
        ' close.
        Dim tmp_path As String = strPath & "error_JT65toThw_Form3.log"
        If File.Exists(tmp_path) Then
            Dim ficobj As New System.IO.FileInfo(tmp_path)
            ficobj.Delete()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds Form1's label and title the same way Save does but does not call ini_write. Changes
    ''' made through the live change handlers therefore stay in memory for this session without
    ''' reaching the ini file, except CheckBox5, which writes on its own.
    ''' </summary>
    Private Sub BackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackToolStripMenuItem.Click

        Form1.Label4.Text = "digi2thw : " & transfer_to_external_log
        If HamlogHdb_auto_append_flag = "Yes" Then
            Form1.Text = " digi2thw.exe   ver " & ver & "  自動転送"
        Else
            Form1.Text = " digi2thw.exe   ver " & ver
        End If

        buf = ""
        If log_type_jtdx = "" And log_type_wsjtx <> "" Then
            buf = "Use : " & log_type_wsjtx
        End If
        If log_type_jtdx <> "" And log_type_wsjtx = "" Then
            buf = "Use : " & log_type_jtdx
        End If
        If log_type_jtdx <> "" And log_type_wsjtx <> "" Then
            buf = "Use : " & Trim(log_type_jtdx & " + " & log_type_wsjtx)
        End If
        Form1.Text = Form1.Text & "    " & buf

        ' Back_sub sets this back to 1 before hiding the form.
        back_flag = 0

        Back_sub()
    End Sub

    ''' <summary>
    ''' Records the window bounds, hides this form and stops Form1.Timer8, then shows Form12 modally
    ''' with this form as owner. Control comes back only after Form12 closes, and Form12 is disposed
    ''' then and this form closed; back_flag keeps its FormClosing from running Back_sub again.
    ''' </summary>
    Private Sub Back_sub()
        Form3_Top = Me.Top
        Form3_Left = Me.Left
        Form3_Height = Me.Height
        Form3_Width = Me.Width
        save_posi_Form3()

        back_flag = 1
        Me.Hide()


        Form1.Timer8.Enabled = False

        Dim myForm = New Form12()
        myForm.ShowDialog(Me)
        myForm.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs only when transfer_to_external_log is "Yes" and myListener_open_falg is 1. It stops the
    ''' listener and closes the stream and socket of each client slot that is not Nothing and is
    ''' still connected; empty or disconnected slots are skipped.
    ''' </summary>
    Private Sub Back_tcp_sub()
        If transfer_to_external_log = "Yes" Then
            If myListener_open_falg = 1 Then
                myListener.Stop()
                For i = 0 To myClient.GetLength(0) - 1
                    If Not myClient(i) Is Nothing AndAlso myClient(i).objSck.Connected Then
                        myClient(i).objStm.Close()
                        myClient(i).objSck.Close()
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on every close, including the Me.Close issued by Back_sub and the Config menus, so the
    ''' TCP listener is always shut down on the way out. Only a close with back_flag still 0, such
    ''' as the close box, goes on to Back_sub.
    ''' </summary>
    Private Sub Form3_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim tmp_path As String = strPath & "error_JT65toThw_Form3.log"
        If File.Exists(tmp_path) Then
            Dim ficobj As New System.IO.FileInfo(tmp_path)
            ficobj.Delete()
        End If

        Back_tcp_sub()
        If back_flag = 0 Then
            Back_sub()
        End If
    End Sub

    ''' <summary>
    ''' Each Input call reads one comma-delimited field, and each "key=value" line holds no comma,
    ''' so a line maps to one field. The loop matches keys by substring, and the value is what is
    ''' left after removing the key.
    ''' </summary>
    Private Sub load_posi_Form3()
        fileName5 = strPath & "digi2thw_Form3_posi.ini"

        FileOpen(fileNo5, fileName5, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
        Do Until EOF(fileNo5)

            Input(fileNo5, tmp)
            If InStr(tmp, "Form3_Top=") > 0 Then
                Form3_Top = Replace(tmp, "Form3_Top=", "")
            End If

            If InStr(tmp, "Form3_Left=") > 0 Then
                Form3_Left = Replace(tmp, "Form3_Left=", "")
            End If
            If InStr(tmp, "Form3_Height=") > 0 Then
                Form3_Height = Replace(tmp, "Form3_Height=", "")
            End If
            If InStr(tmp, "Form3_Width=") > 0 Then
                Form3_Width = Replace(tmp, "Form3_Width=", "")
            End If
        Loop
        FileClose(fileNo5)
    End Sub

    ''' <summary>
    ''' Output mode replaces the file, which always ends up with exactly four lines such as
    ''' "Form3_Top=120" taken from the current bounds.
    ''' </summary>
    Private Sub save_posi_Form3()
        Form3_Top = Me.Top.ToString
        Form3_Left = Me.Left.ToString
        Form3_Height = Me.Height.ToString
        Form3_Width = Me.Width.ToString

        fileName5 = strPath & "digi2thw_Form3_posi.ini"

        FileOpen(fileNo5, fileName5, OpenMode.Output, OpenAccess.Default, OpenShare.Default)

        PrintLine(fileNo5, "Form3_Top=" & Form3_Top)
        PrintLine(fileNo5, "Form3_Left=" & Form3_Left)
        PrintLine(fileNo5, "Form3_Height=" & Form3_Height)
        PrintLine(fileNo5, "Form3_Width=" & Form3_Width)

        FileClose(fileNo5)
    End Sub

    ''' <summary>
    ''' The dialog starts in the default folder; RestoreDirectory puts the process's current
    ''' directory back after it closes. Cancel leaves the path and flags untouched.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim openFileDialog As New OpenFileDialog

        With openFileDialog
            .InitialDirectory = "C:\Hamlog\"
            .Filter = "Hamlog.hdb files (*.hdb)|*.hdb"
            .FilterIndex = 1
            .RestoreDirectory = True

            If (.ShowDialog() = DialogResult.OK) Then
                hamlog_hdb_dir = .FileName
                ' The assignment raises TextBox8_TextChanged, which re-enables Save on its own
                ' because a file picked in the dialog exists.
                TextBox8.Text = hamlog_hdb_dir
                ini_flag = 1
                SaveToolStripMenuItem.Enabled = True
                hdb_flag = 1
            End If
        End With

        check_set_items_sub()

    End Sub


    ''' <summary>
    ''' Unchecking disables CheckBox2 but leaves its Checked value and the auto-save flag as they
    ''' were.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            CheckBox1.ForeColor = Color.Blue
            HamlogHdb_auto_append_flag = "Yes"
            CheckBox2.Enabled = True
        Else
            CheckBox1.ForeColor = Color.Black
            HamlogHdb_auto_append_flag = "No"
            CheckBox2.Enabled = False
        End If
    End Sub

    Private Sub check_log_adif_sub()
        Dim cReader As New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)

        Do Until cReader.Peek() = -1
            tmp = cReader.ReadLine()
            If InStr(tmp, "<") = 0 Then
                Continue Do
            End If


        Loop
        cReader.Close()

    End Sub

    ''' <summary>
    ''' Each handler acts only on the button that became checked. It writes time_utc_jst at once and
    ''' recolours the other two, so the stored value always follows the last button chosen.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        If RadioButton4.Checked = True Then
            time_utc_jst = "all_utc"
            RadioButton4.ForeColor = Color.Blue
            RadioButton5.Checked = False
            RadioButton5.ForeColor = Color.Black
            RadioButton6.Checked = False
            RadioButton6.ForeColor = Color.Black
        End If
    End Sub

    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton5.CheckedChanged
        If RadioButton5.Checked = True Then
            time_utc_jst = "all_jst"
            RadioButton5.ForeColor = Color.Blue
            RadioButton4.Checked = False
            RadioButton4.ForeColor = Color.Black
            RadioButton6.Checked = False
            RadioButton6.ForeColor = Color.Black
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton6.CheckedChanged
        If RadioButton6.Checked = True Then
            time_utc_jst = "ja_jst"
            RadioButton6.ForeColor = Color.Blue
            RadioButton5.Checked = False
            RadioButton5.ForeColor = Color.Black
            RadioButton4.Checked = False
            RadioButton4.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' An empty source box starts no drag. DoDragDrop returns only after the drop or cancel, and
    ''' the source text is never cleared, even for a Move.
    ''' </summary>
    Private Sub txt1_MouseDown(sender As Object, e As MouseEventArgs) Handles txt1.MouseDown
        If Len(txt1.Text) > 0 Then
            SourceControl = txt1
            txt1.DoDragDrop(txt1.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        End If
    End Sub

    Private Sub txt2_MouseDown(sender As Object, e As MouseEventArgs) Handles txt2.MouseDown
        If Len(txt2.Text) > 0 Then
            SourceControl = txt2
            txt2.DoDragDrop(txt2.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        End If
    End Sub

    Private Sub txt3_MouseDown(sender As Object, e As MouseEventArgs) Handles txt3.MouseDown
        If Len(txt3.Text) > 0 Then
            SourceControl = txt3
            txt3.DoDragDrop(txt3.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        End If
    End Sub

    Private Sub txt4_MouseDown(sender As Object, e As MouseEventArgs) Handles txt4.MouseDown
        If Len(txt4.Text) > 0 Then
            SourceControl = txt4
            txt4.DoDragDrop(txt4.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        End If
    End Sub

    Private Sub txt5_MouseDown(sender As Object, e As MouseEventArgs) Handles txt5.MouseDown
        If Len(txt5.Text) > 0 Then
            SourceControl = txt5
            txt5.DoDragDrop(txt5.Text, DragDropEffects.Copy Or DragDropEffects.Move)
        End If
    End Sub

    ''' <summary>
    ''' When the data has no text format the handler leaves Effect unchanged. With text, holding
    ''' Ctrl selects Copy, otherwise Move.
    ''' </summary>
    Private Sub txtTarget1_1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget1_1.DragEnter
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            If (e.KeyState And CtrlMask) = CtrlMask Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dropped text replaces the slot, and the "空白" (blank) token is stripped, so dragging that
    ''' item empties the slot as the help text describes.
    ''' </summary>
    Private Sub txtTarget1_1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget1_1.DragDrop
        txtTarget1_1.Text = e.Data.GetData(DataFormats.Text)
        txtTarget1_1.Text = Replace(txtTarget1_1.Text, "空白", "")

        If (e.KeyState And CtrlMask) = CtrlMask Then
        Else
        End If
        SourceControl = Nothing
    End Sub

    Private Sub txtTarget1_2_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget1_2.DragEnter
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            If (e.KeyState And CtrlMask) = CtrlMask Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub txtTarget1_2_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget1_2.DragDrop
        txtTarget1_2.Text = e.Data.GetData(DataFormats.Text)
        txtTarget1_2.Text = Replace(txtTarget1_2.Text, "空白", "")


        SourceControl = Nothing
    End Sub

    Private Sub txtTarget1_3_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget1_3.DragEnter
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            If (e.KeyState And CtrlMask) = CtrlMask Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub txtTarget1_3_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget1_3.DragDrop
        txtTarget1_3.Text = e.Data.GetData(DataFormats.Text)
        txtTarget1_3.Text = Replace(txtTarget1_3.Text, "空白", "")

        SourceControl = Nothing
    End Sub

    Private Sub txtTarget1_4_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget1_4.DragEnter
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            If (e.KeyState And CtrlMask) = CtrlMask Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub txtTarget1_4_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget1_4.DragDrop
        txtTarget1_4.Text = e.Data.GetData(DataFormats.Text)
        txtTarget1_4.Text = Replace(txtTarget1_4.Text, "空白", "")

        SourceControl = Nothing
    End Sub

    Private Sub txtTarget2_1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget2_1.DragEnter
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            If (e.KeyState And CtrlMask) = CtrlMask Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub txtTarget2_1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget2_1.DragDrop
        txtTarget2_1.Text = e.Data.GetData(DataFormats.Text)
        txtTarget2_1.Text = Replace(txtTarget2_1.Text, "空白", "")

        SourceControl = Nothing
    End Sub

    Private Sub txtTarget2_2_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget2_2.DragEnter
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            If (e.KeyState And CtrlMask) = CtrlMask Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub txtTarget2_2_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget2_2.DragDrop
        txtTarget2_2.Text = e.Data.GetData(DataFormats.Text)
        txtTarget2_2.Text = Replace(txtTarget2_2.Text, "空白", "")

        SourceControl = Nothing
    End Sub

    Private Sub txtTarget2_3_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget2_3.DragEnter
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            If (e.KeyState And CtrlMask) = CtrlMask Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub txtTarget2_3_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget2_3.DragDrop
        txtTarget2_3.Text = e.Data.GetData(DataFormats.Text)
        txtTarget2_3.Text = Replace(txtTarget2_3.Text, "空白", "")

        SourceControl = Nothing
    End Sub

    Private Sub txtTarget2_4_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget2_4.DragEnter
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            If (e.KeyState And CtrlMask) = CtrlMask Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub txtTarget2_4_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtTarget2_4.DragDrop
        txtTarget2_4.Text = e.Data.GetData(DataFormats.Text)
        txtTarget2_4.Text = Replace(txtTarget2_4.Text, "空白", "")

        SourceControl = Nothing
    End Sub

    ''' <summary>
    ''' QSL_str takes the raw text here; the three-character padding and cut happen only in the Save
    ''' handler.
    ''' </summary>
    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged

        QSL_str = TextBox4.Text

    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            HamlogHdb_auto_save_flag = "Yes"
            CheckBox2.ForeColor = Color.Blue
        Else
            HamlogHdb_auto_save_flag = "No"
            CheckBox2.ForeColor = Color.Black
        End If
    End Sub

    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click

        Dim tmp_ary(40) As String
        tmp_ary(0) = "Hamlog.hdb のあるフォルダは必ず指定する事。"
        tmp_ary(1) = ""
        tmp_ary(2) = ""
        tmp_ary(3) = "[ ．．．自動で Hamlog.hdb　にアペンド処理をする。 ] にレ点を付けると"
        tmp_ary(4) = "Hamlogw.exe が起動していなくてもアペンド処理されます。"
        tmp_ary(5) = ""
        tmp_ary(6) = "Hamlogw.exe が起動している時は"
        tmp_ary(7) = "　　　ＱＳＯデータ入力ウインドウへデータを転送します。"
        tmp_ary(8) = "さらに"
        tmp_ary(9) = "[ 自動 SAVE する ] にレ点をついていると [ SAVE ] ボタンを自動でクリックします。"
        tmp_ary(10) = ""
        tmp_ary(11) = "JTDX では下記の設定をする事で自動転送する機能があります。"
        tmp_ary(12) = "この機能を使わなくても Hamlog に転送は出来ます。"
        tmp_ary(13) = ""
        tmp_ary(14) = "メニューの [ File ] [ Setting ] [ REporting ] [ Enable data transfer to external log ] にレ点"
        tmp_ary(15) = ""
        tmp_ary(16) = "http://help.example/Logger32_JapaneseHelp/Logger32_JapaneseHelp.html?AboutJapaneseHelp.html"
        tmp_ary(17) = ""
        tmp_ary(18) = "[ Contents ] [ MISC ]  [ TCP Server ] の中に [ 2.2 JTDXの設定 ]  が説明があります。"
        tmp_ary(19) = ""
        tmp_ary(20) = "[ 各項目の転記先 ] の指定方法"
        tmp_ary(21) = "希望の [ 転記する項目 ] をドラッグ & ドロップで"
        tmp_ary(22) = "希望する Rmks1 or Rmks2 の希望の位置にセットして下さい。"
        tmp_ary(23) = ""
        tmp_ary(24) = "設定済の項目を取りやめ、消す時には [ 空白 ]  をドラッグ & ドロップして下さい。"
        tmp_ary(25) = ""
        tmp_ary(26) = "設定内容の変更を反映させるには [ 保存 ] ボタンをクリックして下さい。"
        tmp_ary(27) = ""
        tmp_ary(28) = ""
        tmp_ary(29) = "JTDX 、WSJT-X 、JS8Call 又は ＭＳＨＶ を起動してから digi2thw を起動して下さい。"
        tmp_ary(30) = ""
        tmp_ary(31) = "終了時は先に digi2thw を終了して、その後で JTDX 、WSJT-X 、JS8Call 又は ＭＳＨＶ を終了して下さい。"

        buf = ""
        For i = 0 To 31
            buf = buf & tmp_ary(i) & vbCrLf
        Next
        MessageBox.Show(buf)
    End Sub

    ''' <summary>
    ''' Writes the frequency-transfer flag as soon as the box changes, without waiting for Save.
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked = True Then
            CheckBox4.ForeColor = Color.Blue
            send_freq_to_thw = "Yes"
        Else
            CheckBox4.ForeColor = Color.Black
            send_freq_to_thw = "No"
        End If
    End Sub

    ''' <summary>
    ''' RadioButton7 and RadioButton8 are kept mutually exclusive by hand, and whichever becomes
    ''' checked sets send_freq_type.
    ''' </summary>
    Private Sub RadioButton7_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton7.CheckedChanged
        If RadioButton7.Checked = True Then
            RadioButton7.ForeColor = Color.Blue
            RadioButton8.Checked = False
            RadioButton8.ForeColor = Color.Black
            send_freq_type = "Real_frequency"
        End If
    End Sub

    Private Sub RadioButton8_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton8.CheckedChanged
        If RadioButton8.Checked = True Then
            RadioButton8.ForeColor = Color.Blue
            RadioButton7.Checked = False
            RadioButton7.ForeColor = Color.Black
            send_freq_type = "Dial_QRG_kHz"
        End If
    End Sub

    ''' <summary>
    ''' Unlike check_set_items_sub, this requires the file to exist. It also disables Save while the
    ''' path is missing or wrong, which happens on every keystroke and on the assignments made
    ''' during Form3_Load.
    ''' </summary>
    Private Sub TextBox8_TextChanged(sender As Object, e As EventArgs) Handles TextBox8.TextChanged
        If File.Exists(TextBox8.Text) Then
            GroupBox2.Text = "Hamlog への転送"
            GroupBox2.ForeColor = Color.Blue
            SaveToolStripMenuItem.Enabled = True
        Else
            GroupBox2.Text = "Hamlog への転送      Hamlog.hdb のあるフォルダを指定して下さい。"
            GroupBox2.ForeColor = Color.Red
            SaveToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub CheckBox7_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox7.CheckedChanged
        If CheckBox7.Checked = True Then
            CheckBox7.ForeColor = Color.Blue
            send_to_thw_name_from_JTAlert = "Yes"
        Else
            CheckBox7.ForeColor = Color.Black
            send_to_thw_name_from_JTAlert = "No"
        End If
    End Sub

    ''' <summary>
    ''' RadioButton1 and RadioButton2 each write qth_rmk_from_JTAlert only when they become checked;
    ''' losing the check just recolours the button.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked = True Then
            qth_rmk_from_JTAlert = "Rmk1"
            RadioButton1.ForeColor = Color.Blue
        Else
            RadioButton1.ForeColor = Color.Black
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            qth_rmk_from_JTAlert = "Rmk2"
            RadioButton2.ForeColor = Color.Blue
        Else
            RadioButton2.ForeColor = Color.Black
        End If
    End Sub

    Private Sub CheckBox8_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox8.CheckedChanged
        If CheckBox8.Checked = True Then
            pre_qth_from_JTAlert = "Yes"
            CheckBox8.ForeColor = Color.Blue
        Else
            pre_qth_from_JTAlert = "No"
            CheckBox8.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Runs on every edit, keeping QRZcom_ID in upper case and enabling CheckBox7 only while the
    ''' trimmed ID is non-empty.
    ''' </summary>
    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        QRZcom_ID = TextBox7.Text.ToUpper
        If Trim(TextBox7.Text) <> "" Then
            c7_1 = 1
        Else
            c7_1 = 0
        End If
        If c7_1 = 1 Then
            CheckBox7.Enabled = True
        Else
            CheckBox7.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other options, this one is written to the ini file at once, on every change,
    ''' including changes made during Form3_Load.
    ''' </summary>
    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged
        If CheckBox5.Checked Then
            CheckBox5.ForeColor = Color.Blue
            ja_dx_flag_zero = "Yes"
        Else
            CheckBox5.ForeColor = Color.Black
            ja_dx_flag_zero = "No"
        End If
        ini_write()
    End Sub

    ''' <summary>
    ''' Picking a file updates text_data_V_path and TextBox1 but does not change the Save menu
    ''' state; Cancel leaves both as they were.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim openFileDialog As New OpenFileDialog

        With openFileDialog
            .InitialDirectory = "C:\Hamlog\"
            .Filter = "Hamlog テキストデータ (*.txt)|*.txt"
            .FilterIndex = 1
            .RestoreDirectory = True

            If (.ShowDialog() = DialogResult.OK) Then
                text_data_V_path = .FileName
                TextBox1.Text = text_data_V_path
            End If
        End With

    End Sub

    ''' <summary>
    ''' The text-data flag follows the box at once and is written to disk on Save.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked = True Then
            text_data_V_use_flag = "Yes"
            CheckBox3.ForeColor = Color.Blue
        Else
            text_data_V_use_flag = "No"
            CheckBox3.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Saves the bounds, hides this form and stops Form1.Timer8, then shows Form11 modally until it
    ''' closes, and closes this form.
    ''' </summary>
    Private Sub Config1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Config1ToolStripMenuItem.Click
        save_posi_Form3()

        ' With back_flag at 1, the Me.Close below skips Back_sub in FormClosing, so Form12 does
        ' not open after Form11 closes.
        back_flag = 1
        Me.Hide()

        Form1.Timer8.Enabled = False

        Dim myForm = New Form11()
        myForm.ShowDialog(Me)
        myForm.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Does the same as Back_sub, except it does not rebuild Form1's title first; closing
    ''' afterwards still runs Back_tcp_sub in FormClosing.
    ''' </summary>
    Private Sub Config3ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Config3ToolStripMenuItem.Click
        save_posi_Form3()

        back_flag = 1
        Me.Hide()

        Form1.Timer8.Enabled = False

        Dim myForm = New Form12()
        myForm.ShowDialog(Me)
        myForm.Dispose()
        Me.Close()
    End Sub

End Class
