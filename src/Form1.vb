' Drives startup of the main window: it reads the settings file, restores the saved window
' geometry and clears the status labels. It then either opens the Form11 dialog or continues into
' Form1_Load_1_sub. That routine notes which of five log file paths exist in xfp1 to xfp5. When
' either related setting is "Yes", it ends the process if no window of the "AutoIt v3 GUI" class
' is found. On a version upgrade, or when none of the log files exist, it hides this form and
' opens Form11 modally. Otherwise it prepares the display and starts Timer1 through
' check_jtdx_wsjtx_kidou_sub. Much of the state is shared, such as strPath, ver, get_ver,
' error_log_flag and fileNo40, and ini_read fills it before anything compares it.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Threading.Thread
Imports System.IO
Imports System.Data.SqlClient
Imports System.Net.Sockets

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xfp1 to xfp5 are set to 1 when the jtdx, wsjtx, js8call, mshv and jtalert log paths exist,
    ''' in that order. Only their sum is tested, and a sum of 0 sends startup to the setup dialog.
    ''' </summary>
    Dim xfp1 As Integer = 0
    Dim xfp2 As Integer = 0
    Dim xfp3 As Integer = 0
    Dim xfp4 As Integer = 0
    Dim xfp5 As Integer = 0
    Dim disp_end_flag As Integer
    Dim end_flag As Integer
    ''' <summary>
    ''' Both forms are created along with Form1, so they exist before any handler uses them.
    ''' </summary>
    Dim f9 As Form9 = New Form9
    Dim f13 As Form13 = New Form13
    Dim ini_write_flag As Integer
    Dim Form1_Activated_flag As Integer
    Dim send_str_Len As Integer
    ''' <summary>
    ''' A VB array bound of 17 gives 18 slots, indexes 0 to 17, and the same holds for every sized
    ''' array here.
    ''' </summary>
    Dim hdb_1st_ary(17) As String
    Dim hdb_last_ary(17) As String
    Dim ary_tmp(7) As String
    Dim disp_flag As Integer
    Dim aaa As Integer = 0
    Dim bbb As Integer = 0
    Dim ccc As Integer = 0
    Dim kidou_flag As Integer = 0
    Dim DataGridView1_diap_flag As Integer
    ''' <summary>
    ''' Holds 10 entries, indexes 0 to 9, one per grid column slot.
    ''' </summary>
    Dim DataGridView1_Widths(9) As Integer
    Dim DataGridView1_Width_now(9) As Integer
    Dim DataGridView1_Widths_ColumnWidthChenged(9) As Integer
    Dim DataGridView1_width_new As Integer
    Dim DataGridView1_width_old As Integer
    Dim wsjtx_log_last_QSO_data_str_ary(7) As String
    Dim hiritu As Single
    Dim write_index_callsign_sub_flag As Integer = 0
    Dim hdb_ary(15) As String
    Dim DS As DataSet = New DataSet
    ''' <summary>
    ''' TB is added to DS as the fields are initialised, so it belongs to DS from construction
    ''' onward.
    ''' </summary>
    Dim TB As DataTable = DS.Tables.Add
    Dim DataTbl(17) As String
    Dim Th As Integer = 0
    Dim Th2 As Integer = 1
    Dim koumoku_data(4) As String
    Dim koumoku_mei(4) As String
    Dim call_l As String
    Dim call_r As String
    Dim Check_TThwin_Kidou_flag As Integer
    Dim LogQSO_add_flag As Integer = 0
    Dim Timer1_sub_flag As Integer = 0
    Dim Timer2_sub_flag As Integer = 0
    Dim kidou_ji_flag As Integer = 0
    Dim kidou_type_flag As Integer = 0
    Dim to_send_str As String
    Dim to_from_str As String
    Dim Cc_str As String
    Dim Bcc_str As String
    Dim Subject_str As String
    Dim Body_str As String
    Dim Attachments_str As String
    Dim msg_mae As String = ""
    ''' <summary>
    ''' Stays Nothing until some code assigns a socket, so callers must test it before use.
    ''' </summary>
    Dim udpClient As UdpClient = Nothing
    Dim wsjtx_n1mm_port As String
    Dim str_adi As String = ""

    Private components As System.ComponentModel.IContainer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ConfigToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents AdTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Timer8 As System.Windows.Forms.Timer
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Config1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Config2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Config3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Send2LOTWToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label19 As System.Windows.Forms.Label

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Turns on trace logging to fileNo40, and the later trace writes check this flag.
        error_log_flag = 1
        If System.IO.File.Exists(strPath & "digi2thw.ini") = True Then
            ini_read()
            ' Multiplying by 100 compares the versions as scaled numbers; for example, a stored
            ' 1.23 against a running 1.24 gives 123 < 124. An older stored version therefore
            ' clears the saved positions of Form3, Form11 and Form12.
            If get_ver * 100 < ver * 100 Then
                If System.IO.File.Exists(strPath & "digi2thw_Form3_posi.ini") = True Then System.IO.File.Delete(strPath & "digi2thw_Form3_posi.ini")
                If System.IO.File.Exists(strPath & "digi2thw_Form11_posi.ini") = True Then System.IO.File.Delete(strPath & "digi2thw_Form11_posi.ini")
                If System.IO.File.Exists(strPath & "digi2thw_Form12_posi.ini") = True Then System.IO.File.Delete(strPath & "digi2thw_Form12_posi.ini")
            End If
        End If
        end_flag = 0
        disp_end_flag = 0
        Form1_Activated_flag = 0
        DataGridView1_diap_flag = 0
        If error_log_flag = 1 Then
            ' OpenMode.Output creates or truncates the file, so each start begins a fresh trace.
            FileOpen(fileNo40, strPath & "error_digi2thw_Form1.log", OpenMode.Output, OpenAccess.Default)
            PrintLine(fileNo40, "Private Sub Form1_Load()")
        End If
        If System.IO.File.Exists(strPath & "digi2thw_Form1_posi.ini") = True Then
            ' Val turns the loaded position strings into numbers, and any text without a leading
            ' number becomes 0.
            load_posi_Form1()
            Me.Top = Val(Form1_Top)
            Me.Left = Val(Form1_Left)
            Me.Height = Val(Form1_Height)
            Me.Width = Val(Form1_Width)
        End If
        Label1.Text = "" : Label2.Text = "" : Label3.Text = "" : Label4.Text = ""
        Label8.Text = "" : Label9.Text = "" : Label10.Text = ""
        Label11.Text = "" : Label12.Text = "" : Label13.Text = "" : Label14.Text = "" : Label15.Text = ""
        Label16.Text = "" : Label17.Text = ""
        search9_callsign = ""
        ' A missing settings file means first use, so only the setup dialog runs and
        ' Form1_Load_1_sub is skipped.
        If System.IO.File.Exists(strPath & "digi2thw.ini") = False Then
            Dim fm11 As Form11 = New Form11
            Dim res As DialogResult = fm11.ShowDialog(Me)
            fm11.Dispose()
        ElseIf System.IO.File.Exists(strPath & "digi2thw.ini") = True Then
            ' Form1_Load_1_sub checks for the settings file again and calls ini_read a second time
            ' before it uses any setting.
            Call Form1_Load_1_sub()
            disp_check_flag_1 = 0
            disp_check_flag_2 = 0
        End If
    End Sub

    Private Sub Form1_Load_1_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub Form1_Load_1_sub()")
        End If
        ' Right("0" & n, 2) pads to two digits: 5 gives "05" and 12 gives "12". today_ therefore
        ' reads as year, month and day, an underscore, then hour and minute, and it names the
        ' error log file.
        tmp = Date.Now
        tmp1 = Microsoft.VisualBasic.Now.Year
        tmp2 = Microsoft.VisualBasic.Right("0" & Microsoft.VisualBasic.Now.Month, 2)
        tmp3 = Microsoft.VisualBasic.Right("0" & Microsoft.VisualBasic.Now.Day, 2)
        tmp4 = Microsoft.VisualBasic.Right("0" & Microsoft.VisualBasic.Now.Hour, 2)
        tmp5 = Microsoft.VisualBasic.Right("0" & Microsoft.VisualBasic.Now.Minute, 2)
        today_ = tmp1 & tmp2 & tmp3 & "_" & tmp4 & tmp5
        error_log_txt = strPath & "error_log_" & today_ & ".txt"
        LocalApplicationData_path = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "     LocalApplicationData_path : " & LocalApplicationData_path)
        End If
        Check_TThwin_Kidou_flag = 0
        ' Holds four field labels at indexes 0 to 3.
        koumoku_mei(0) = "TX _PWR"
        koumoku_mei(1) = "QSLMSG"
        koumoku_mei(2) = "Comment"
        koumoku_mei(3) = "LogType"
        ''''''''' Form1 記述開始 ''''''''''
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub Form1_Load_2_sub()")
        End If
        If System.IO.File.Exists(strPath & "digi2thw.ini") = True Then
            If error_log_flag = 1 Then
                PrintLine(fileNo40, "     ini_read()")
            End If
            ini_read()
            If error_log_flag = 1 Then
                PrintLine(fileNo40, "       ver : " & ver)
            End If
            me_str_1 = " digi2thw.exe ver " & ver
            me_str_4 = " @N0CALL"
            Me.Text = me_str_1 & " " & me_str_2 & "  " & me_str_3 & " " & me_str_4
            xfp1 = 0 : xfp2 = 0 : xfp3 = 0 : xfp4 = 0 : xfp5 = 0
            ' Each flag records only whether the path exists at this moment. Whether the file is
            ' readable is not checked.
            If System.IO.File.Exists(jtdx_log_path) = True Then
                xfp1 = 1
            End If
            If System.IO.File.Exists(wsjtx_log_path) = True Then
                xfp2 = 1
            End If

            If System.IO.File.Exists(js8call_log_path) = True Then
                xfp3 = 1
            End If
            If System.IO.File.Exists(mshv_log_path) = True Then
                xfp4 = 1
            End If
            If use_jtalert_log_flag = "Yes" Then
                ' FindWindow searches by class name only, and a handle above 0 means a matching
                ' window exists.
                Dim LogWindowHandle As Integer = Hamlog.FindWindow("AutoIt v3 GUI", Nothing)
                If LogWindowHandle > 0 Then
                Else
                    tmp1 = "digi2thw の [ 設定１ ]  画面  ： 　" & jtalert_log_path & vbCrLf
                    tmp2 = "use_jtalert_log_flag   　　   ： 　" & use_jtalert_log_flag & vbCrLf
                    tmp3 = vbCrLf
                    tmp4 = "現在 JTAlert が起動していません。" & vbCrLf
                    tmp5 = "digi2thw.exe は終了しますので先に JTAlert を起動して下さい。"
                    tmp = tmp1 & tmp2 & tmp3 & tmp4 & tmp5
                    ' The box offers only OK, and End then stops the whole process straight away,
                    ' without the rest of startup.
                    Dim result_6 As DialogResult = MessageBox.Show(
                            tmp,
                            "注意",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation,
                            MessageBoxDefaultButton.Button1)
                    If (result_6 = DialogResult.OK) Then
                        End
                        Application.Exit()
                    End If
                End If
            End If
            ' This is the same window check as above, driven by a different setting and with its
            ' own message.
            If send_to_thw_name_from_JTAlert = "Yes" Then
                Dim LogWindowHandle As Integer = Hamlog.FindWindow("AutoIt v3 GUI", Nothing)
                If LogWindowHandle > 0 Then
                Else
                    tmp1 = "digi2thw の [ 設定２ ]  画面" & vbCrLf
                    tmp2 = "JTAlert にて QRZ.com から取得した Name , QTH を Hamlog に転送"
                    tmp3 = vbCrLf
                    tmp4 = "．．．．設定になっていますが" & vbCrLf
                    tmp5 = "現在 JTAlert が起動していません。" & vbCrLf
                    tmp6 = "digi2thw.exe は終了しますので先に JTAlert を起動して下さい。"
                    tmp = tmp1 & tmp2 & tmp3 & tmp4 & tmp5 & tmp6
                    Dim result_33 As DialogResult = MessageBox.Show(
                            tmp,
                            "質問",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation,
                            MessageBoxDefaultButton.Button1)
                    If (result_33 = DialogResult.OK) Then
                        End
                        Application.Exit()
                    End If
                End If
            End If
            ' xfp5 is set only after both window checks, so a missing window ends the process
            ' before the jtalert path matters.
            If System.IO.File.Exists(jtalert_log_path) = True Then xfp5 = 1
            ' When the version has gone up, the saved Form11 position is removed, Timer8 is
            ' stopped and this form is hidden. Form11 then opens modally.
            If get_ver * 100 < ver * 100 Then
                If System.IO.File.Exists(strPath & "digi2thw_Form11_posi.ini") = True Then System.IO.File.Delete(strPath & "digi2thw_Form11_posi.ini")
                Timer8.Enabled = False
                Me.Hide()
                Dim fm11_4 As Form11 = New Form11
                Dim res_4 As DialogResult = fm11_4.ShowDialog(Me)
                fm11_4.Dispose()
            End If
            ' A sum of 0 means none of the five log paths exist, so nothing can be read and the
            ' setup dialog opens instead.
            If xfp1 + xfp2 + xfp3 + xfp4 + xfp5 = 0 Then
                Timer8.Enabled = False
                Me.Hide()
                Dim fm11_3 As Form11 = New Form11
                Dim res_3 As DialogResult = fm11_3.ShowDialog(Me)
                fm11_3.Dispose()
            Else
                ' Form1_disp_flag is set before the display setup runs.
                Form1_disp_flag = 1
                ' end_flag was cleared in Form1_Load, so the display steps run unless something
                ' between the two has set it.
                If end_flag = 0 Then
                    Call read_ini_ok_sub()
                    Call Form1_Resize_sub()
                    ' The red label shows a waiting state until later code replaces the text.
                    Label10.Text = "起動待機中．．．．"
                    Label10.ForeColor = Color.Red
                    Label10.Refresh()
                    Call check_jtdx_wsjtx_kidou_sub()
                End If
            End If
        Else
            ' This branch runs when the settings file is missing at this point. Timer8 is stopped
            ' before the setup dialog opens.
            Timer8.Enabled = False
            Dim fm11_2 As Form11 = New Form11
            Dim res_2 As DialogResult = fm11_2.ShowDialog(Me)
            fm11_2.Dispose()
        End If
        ' When both display options are still empty, defaults of "No" and "Yes" are applied and
        ' saved with ini_write.
        If callsign_band_mode_disp = "" And qso_rireki_disp = "" Then
            callsign_band_mode_disp = "No"
            qso_rireki_disp = "Yes"
            ini_write()
        End If
        ' Form1_disp_flag is set again here, so it ends as 1 on every path that leaves this
        ' routine normally.
        Form1_disp_flag = 1
    End Sub
    ''' <summary>
    ''' Clears kidou_type_flag and then starts Timer1 firing every 500 ms. The clear comes first so
    ''' the flag is already 0 when the first tick arrives.
    ''' </summary>
    Private Sub check_jtdx_wsjtx_kidou_sub()
        kidou_type_flag = 0
        Timer1.Interval = 500
        Timer1.Enabled = True
    End Sub
End Class
