' Startup and monitoring setup for the main form, built on settings already loaded into shared
' fields. read_ini_ok_sub checks that the required CSV files exist, reads the TCP flag from
' JTDX.ini, and warns about conflicting transfer settings. It then fills the labels, title and
' tooltips, and starts the TCP listener when transfer is set to Yes. Form1_Activated does the same
' one-time choice on first activation: TCP listener, UDP receiver or polling Timer8. The
' double-registration check stops the program when both ini files enable sending to the log.
Imports System.Text
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Data.OleDb
Imports System.Media
Imports System.Web.HttpUtility
Imports System.ComponentModel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies the loaded settings to the form and starts monitoring; it may end the application
    ''' when a required file is missing or the settings conflict.
    ''' </summary>
    Private Sub read_ini_ok_sub()
        Dim ret As DialogResult

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub read_ini_ok_sub()")
        End If

        ' A blank or all-space path falls back to the default database location.
        If Trim(hamlog_hdb_dir) = "" Then
            hamlog_hdb_dir = "C:\Hamlog\Hamlog.hdb"
        End If

        ffp5 = 0
        If HamlogHdb_auto_append_flag = "Yes" Then
            me_str_3 = "Hamlog へ自動転送"
        Else
            me_str_3 = "                 "
        End If
        ' The window title joins four parts with two spaces each; the third part is either the
        ' auto-transfer notice or a run of spaces, so the layout of the title stays the same.
        Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4

        If log_type_jtdx = "" And log_type_wsjtx <> "" Then
            buf = "Use : " & log_type_wsjtx
        End If
        If log_type_jtdx <> "" And log_type_wsjtx = "" Then
            buf = "Use : " & log_type_jtdx
        End If
        If log_type_jtdx <> "" And log_type_wsjtx <> "" Then

        End If


        If error_log_flag = 1 Then
            PrintLine(fileNo40, "       read_ini_ok_sub()_2")
        End If

        ' CreateDirectory does nothing if the folder already exists, so strPath is sure to exist
        ' before the files below are checked.
        Directory.CreateDirectory(strPath)

        ' cty_dir.csv is required, and both country tables are read only when it exists;
        ' Application.Exit does not stop this method at once, so Exit Sub prevents the rest of the
        ' setup from running.
        If File.Exists(strPath & "cty_dir.csv") Then
            read_cty_dir_csv_sub()
            cty_dat.read_cty_dat_sub()
        Else
            If error_log_flag = 1 Then
                PrintLine(fileNo40, "      " & strPath & "cty_dir.csv がありません！")
            End If
            MessageBox.Show(strPath & "cty_dir.csv がありません！")
            Application.Exit()
            Exit Sub
        End If

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "       read_ini_ok_sub()_3")
        End If

        If File.Exists(strPath & "qrg_list.csv") Then
            read_qrg_list_csv_sub()
        Else
            If error_log_flag = 1 Then
                PrintLine(fileNo40, "      " & strPath & "qrg_list.csv がありません！")
            End If
            MessageBox.Show(strPath & "qrg_list.csv がありません！")
            Application.Exit()
        End If

        ' Scans JTDX.ini for the first line containing EnableTCPConnection= and keeps the text
        ' after it, such as "true". If the key is absent, JTDX_EnableTCPConnectio_flag keeps
        ' whatever value it had before.
        If File.Exists(LocalApplicationData_path & "\JTDX\JTDX.ini") Then
            fileName4 = LocalApplicationData_path & "\JTDX\JTDX.ini"
            Dim objReader7 As New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)

            buf = "false"
            Do While objReader7.Peek() <> -1
                tmp = objReader7.ReadLine

                If InStr(tmp, "EnableTCPConnection=") > 0 Then
                    buf = Replace(tmp, "EnableTCPConnection=", "")
                    JTDX_EnableTCPConnectio_flag = buf
                    Exit Do
                End If
            Loop
            objReader7.Close()
        End If

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "       read_ini_ok_sub()_4")
        End If

        Label2.Text = "JTDX.exe EnableTCPConnection : " & JTDX_EnableTCPConnectio_flag

        Label4.Text = "digi2thw transfer to external log : " & transfer_to_external_log

        Label1.Text = "Hamlog.hdb : " & hamlog_hdb_dir

        ' First mismatch: the JTDX side sends over TCP but this program will not listen. Only an
        ' OK button is offered, so the user is always told the program will close.
        If JTDX_EnableTCPConnectio_flag = "true" And transfer_to_external_log = "No" Then

            tmp1 = "JTDX.exe EnableTCPConnection　 ：　 " & JTDX_EnableTCPConnectio_flag & vbCrLf
            tmp2 = "digi2thw の [ 設定 ]  画面   　　    ： 　" & transfer_to_external_log & vbCrLf
            tmp3 = vbCrLf
            tmp4 = "現在の設定では TCPConnectio は使えません。" & vbCrLf
            tmp5 = "使うには digi2thw 側を　Yes　にする必要があります。" & vbCrLf
            tmp6 = "このままでは JTDX 側がタイムエラーになります。" & vbCrLf
            tmp7 = "TCP 機能を使わなくても Hamlog に転送出来ます。" & vbCrLf & vbCrLf

            tmp8 = "終了しますので設定を変更して下さい？"

            tmp = tmp1 & tmp2 & tmp3 & tmp4 & tmp5 & tmp6 & tmp7 & tmp8

            ret = MessageBox.Show(tmp, "質問", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            If ret = DialogResult.OK Then
                Application.Exit()
            End If
        End If

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "       read_ini_ok_sub()_5")
        End If

        ' Second mismatch: this program would listen but JTDX does not send. Yes continues without
        ' TCP; No calls Application.Exit and then End, which stops the process at once.
        If JTDX_EnableTCPConnectio_flag = "false" And transfer_to_external_log = "Yes" Then
            tmp1 = "JTDX.exe EnableTCPConnection　 ：　 " & JTDX_EnableTCPConnectio_flag & vbCrLf
            tmp2 = "digi2thw の [ 設定 ]  画面   　　    ： 　" & transfer_to_external_log & vbCrLf
            tmp3 = vbCrLf
            tmp4 = "現在の設定では TCPConnectio は使えません。" & vbCrLf
            tmp5 = "使うには JTDX 側を　true　にする必要があります。" & vbCrLf
            tmp6 = "TCP 機能を使わなくても Hamlog に転送出来ます。" & vbCrLf & vbCrLf

            tmp7 = "TCPConnectio を使わないで処理を続行しますか？"

            tmp = tmp1 & tmp2 & tmp3 & tmp4 & tmp5 & tmp6 & tmp7

            ret = MessageBox.Show(tmp, "質問", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            If ret = DialogResult.Yes Then
            ElseIf ret = DialogResult.No Then
                Application.Exit()
                End
            End If

        End If

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "       read_ini_ok_sub()_6")
        End If

        ' Maps the time-mode setting to the label text; an empty setting is stored as all_utc so
        ' later code sees a concrete mode.
        If time_utc_jst = "all_utc" Then
            buf = "全て UTC"
        ElseIf time_utc_jst = "all_jst" Then
            buf = "全て JST"
        ElseIf time_utc_jst = "ja_jst" Then
            buf = "JAは JST"
        ElseIf time_utc_jst = "" Then
            time_utc_jst = "all_utc"
            buf = "全て UTC"
        End If

        ' The tooltip delays are in milliseconds: 1 s before a tip appears, 1 s between tips, and
        ' 10 s on screen.
        ToolTip1 = New ToolTip(components)

        ToolTip1.InitialDelay = 1000
        ToolTip1.ReshowDelay = 1000
        ToolTip1.AutoPopDelay = 10000
        ToolTip1.SetToolTip(Button1, "Hamlog への最後の転送データをテスト転送する。重複する事もあるので要注意！")
        ToolTip1.SetToolTip(Button2, "ＱＳＯ検索開始。コールサイン入力欄にて [ Enter ] キーでも検索開始。")
        ToolTip1.SetToolTip(Button4, "ＱＳＯ履歴検索 ： 別ウインドウ")
        ToolTip1.SetToolTip(CheckBox1, strPath & "error_digi2thw.log")
        ToolTip1.ShowAlways = True

        Label3.Text = "Hamlog 時刻 : " & buf

        ' The test-transfer button starts disabled.
        Button1.Enabled = False
        Label10.Text = ""

        'ClubLog
        If auto_sent_to_ClubLog = "Yes" Then
            ' Each service label is coloured when its auto-send setting is exactly "Yes" and white
            ' otherwise, so the enabled uploads show at a glance.
            Label5.BackColor = System.Drawing.Color.LightBlue
        Else
            Label5.BackColor = System.Drawing.Color.White
        End If

        'eqsl.cc
        If auto_sent_to_eQSL = "Yes" Then
            Label6.BackColor = System.Drawing.Color.Yellow
        Else
            Label6.BackColor = System.Drawing.Color.White
        End If

        'HRDLOG
        If auto_sent_to_HRDLOGnet = "Yes" Then
            Label7.BackColor = System.Drawing.Color.LightGreen
        Else
            Label7.BackColor = System.Drawing.Color.White
        End If

        'QRZ.COM
        If auto_sent_to_QRZcomLogbook = "Yes" Then
            Label18.BackColor = System.Drawing.Color.MediumOrchid
        Else
            Label18.BackColor = System.Drawing.Color.White
        End If

        'LoTW
        If auto_sent_to_LoTW = "Yes" Then
            Label19.BackColor = System.Drawing.Color.Pink
        Else
            Label19.BackColor = System.Drawing.Color.White
        End If

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "       read_ini_ok_sub()_7")
        End If

        fileName_Length_mae = 0

        'Hamlog への転送が有の時は自動でリスナー開始
        myListener_open_falg = 0

        ' With transfer set to Yes, a TcpListener on port 52001 is started and kept in myListener,
        ' and ServerThread runs on its own thread so the UI thread is not blocked. Val reads only
        ' the leading numeric text of the IPAddress field; for example, "0" gives address 0, which
        ' means every local interface.
        If transfer_to_external_log = "Yes" Then
            Dim Port As Integer
            Port = 52001
            Dim Ep As New IPEndPoint(CLng(Val(IPAddress)), Port)

            ' Timer2 is enabled with a 2000 ms interval while the listener is in use and disabled
            ' otherwise.
            Timer2.Enabled = True
            Timer2.Interval = 2000

            myListener_open_falg = 1
            myListener = New System.Net.Sockets.TcpListener(Ep)

            myListener.Start()

            Dim myThread As New System.Threading.Thread(AddressOf ServerThread)
            myThread.Start()
        Else
            Timer2.Enabled = False
        End If

        ' The text data file is read only when it exists and its use flag is "Yes".
        If File.Exists(text_data_V_path) Then
            If text_data_V_use_flag = "Yes" Then
                read_text_data_V_sub()
            End If
        End If

        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Chooses the log file for the program in log_type and reads its first QSO. WSJT-X, JTDX and
    ''' JS8Call share the ADIF reader; MSHV also sets adif_log_file_path and uses its own reader.
    ''' Any other value reads nothing, but string_clear_sub still runs.
    ''' </summary>
    Sub read_1st_qso_log_sub()
        If error_log_flag = 1 Then
        End If

        If log_type = "WSJT-X" Then
            use_log_path = wsjtx_log_path
            read_1st_qso_log_adif_sub()
        ElseIf log_type = "JTDX" Then
            use_log_path = jtdx_log_path
            read_1st_qso_log_adif_sub()
        ElseIf log_type = "JS8Call" Then
            use_log_path = js8call_log_path
            read_1st_qso_log_adif_sub()
        ElseIf log_type = "MSHV" Then
            adif_log_file_path = mshv_log_path
            use_log_path = mshv_log_path
            read_1st_qso_log_mshv_sub()
        End If

        string_clear_sub()
    End Sub

    ''' <summary>
    ''' Activated fires each time the form gains focus, so Form1_Activated_flag limits this setup to
    ''' the first activation.
    ''' </summary>
    Private Sub Form1_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If error_log_flag = 1 Then
        End If

        If Form1_Activated_flag = 0 Then
            ListBox3.Items.Clear()
            Label9.Text = kidou_exe_name

            ' JTDX with transfer set to Yes gets the TCP listener; WSJT-X with the UDP setting
            ' gets the UDP receiver. Every other case falls back to polling the log with Timer8
            ' every 2000 ms.
            If kidou_exe_name = "JTDX" Then
                If transfer_to_external_log = "Yes" Then
                    Dim Port As Integer
                    Port = 52001
                    Dim Ep As New IPEndPoint(CLng(Val(IPAddress)), Port)

                    Timer2.Enabled = True
                    Timer2.Interval = 2000

                    myListener_open_falg = 1
                    myListener = New System.Net.Sockets.TcpListener(Ep)

                    myListener.Start()

                    Dim myThread As New System.Threading.Thread(AddressOf ServerThread)
                    myThread.Start()
                Else
                    Timer8.Interval = 2000
                    Timer8.Enabled = True
                End If
            ElseIf kidou_exe_name = "WSJT-X" Then
                If wsjtx_use_udp_n1mm_to_log = "Yes" Then
                    wsjtx_udp_n1mm_start_sub()
                Else
                    Timer8.Interval = 2000
                    Timer8.Enabled = True
                End If
            Else
                Timer8.Interval = 2000
                Timer8.Enabled = True
            End If

            Form1_Activated_flag = 1
        End If
    End Sub

    ''' <summary>
    ''' Each Timer8 tick hands off to Timer8_sub, which does the polling.
    ''' </summary>
    Private Sub Timer8_Tick(sender As Object, e As EventArgs) Handles Timer8.Tick
        Timer8_sub()
    End Sub

    ''' <summary>
    ''' Reads JTDX.ini and digi2thw.ini and sets a flag to 1 when either contains SendToHamlog=true.
    ''' The sum decides: 1+1=2 means both would send the same QSO, while 1+0 or 0+0 leaves things
    ''' running.
    ''' </summary>
    Private Sub Check_fo_Double_registration_of_QSOdata_transfer_to_Hamlog_sub()
        Dim jtdx_ini_SendToHamlog_flag, digi2thw_ini_SendToHamlog_flag As Integer

        jtdx_ini_SendToHamlog_flag = 0
        digi2thw_ini_SendToHamlog_flag = 0

        ' The LocalApplicationData path is worked out here again instead of relying on the field
        ' having been set earlier.
        LocalApplicationData_path = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim line_read2, line_read4 As String
        If File.Exists(LocalApplicationData_path & "\JTDX\JTDX.ini") Then
            ' This reader uses StreamReader's default UTF-8 decoding, unlike the Encoding.Default
            ' reader used for the same file in read_ini_ok_sub.
            Dim objReader8 As New System.IO.StreamReader(LocalApplicationData_path & "\JTDX\JTDX.ini")

            Do While objReader8.Peek() <> -1
                line_read2 = objReader8.ReadLine()

                If InStr(line_read2, "SendToHamlog=true") > 0 Then
                    jtdx_ini_SendToHamlog_flag = 1
                    Exit Do
                End If
            Loop
            objReader8.Close()
        End If

        If File.Exists(strPath & "digi2thw.ini") Then

            Dim objReader8 As New System.IO.StreamReader(strPath & "digi2thw.ini")
            Do While objReader8.Peek() <> -1
                line_read4 = objReader8.ReadLine()

                If InStr(line_read4, "SendToHamlog=true") > 0 Then
                    digi2thw_ini_SendToHamlog_flag = 1
                    Exit Do
                End If
            Loop
            objReader8.Close()
        End If

        ' Timer8 is disabled before the dialog is shown so that polling does not keep transferring
        ' while the message is open; the program then exits.
        If jtdx_ini_SendToHamlog_flag + digi2thw_ini_SendToHamlog_flag = 2 Then
            Timer8.Enabled = False
            tmp1 = "Hamlog へのＱＳＯデータ転送設定が" & vbCrLf & vbCrLf
            tmp2 = "ＪＴＤＸ本体と ｄｉｇｉ２ｔｈｗ の両方に設定されています。" & vbCrLf & vbCrLf
            tmp3 = "ここままでは Ｈａｍｌｏｇに同じデータが二重登録されます。" & vbCrLf & vbCrLf
            tmp4 = "ＪＴＤＸ本体か ｄｉｇｉ２ｔｈｗ かの片方のみに設定して下さい。" & vbCrLf & vbCrLf
            tmp5 = "ｄｉｇｉ２ｔｈｗ は自動で終了しますので設定を変更して下さい。" & vbCrLf
            tmp = tmp1 & tmp2 & tmp3 & tmp4 & tmp5

            Dim ret2 As DialogResult

            ret2 = MessageBox.Show(tmp, "      Ｈａｍｌｏｇに二重転送　：　設 定 注 意", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            If ret2 = DialogResult.OK Then
                Application.Exit()
            End If
        End If

    End Sub

End Class
