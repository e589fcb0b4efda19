' Keeps the program's shared state in public module fields that forms and other modules read and
' write directly, plus helpers that take their inputs from those fields and leave their results in
' them. Call order matters: set calls_chk, run check_JA_DX_sub, then read ja_dx_chk; set
' adif_log_file_path, run count_adif_sub, then read adif_counts and adif_last_str; set
' Hamlog.ymd_utc and Hamlog.hhmm_utc, run UTC_to_JST_sub, then read Hamlog.ymd_jst and
' Hamlog.hhmm_jst. Both line counters return their count and also copy it into a shared field.
' Native declarations cover downloading a URL to a file and a message box with a timeout.
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32
Imports System.IO
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Net.WebRequestMethods

Module Module1


    ''' <summary>
    ''' Label9_str 関連
    ''' </summary>
    Public Label9_str As String
    Public Label9_str_mae As String
    Public log_type_mae As String

    Public jtdx_log_adif_flag As Integer
    Public wsjtx_log_adif_flag As Integer


    ''' <summary>
    ''' MSHVからUDP通信でQSO情報を転送するために必要
    ''' </summary>
    Public MSHV_QSOs_old As Integer
    Public MSHV_QSOs_now As Integer
    Public MSHV_QSOs_new As Integer
    Public tuika_QSO_su As Integer

    Public auto_sent_to_QRZcomLogbook As String
    Public QRZcomLogbook_API_key As String

    Public ver As String = "0.29"
    ''' <summary>
    ''' VB array bounds are inclusive, so a declared bound of 10 gives eleven slots, indices 0
    ''' through 10, each Nothing until assigned.
    ''' </summary>
    Public tuika_qsodatak_ary(10) As String

    Public DataGridView8_cell_width As String
    ''' <summary>
    ''' DataGridView8_cell_width above has no initializer and stays Nothing until assigned, while
    ''' this default always holds eight comma-separated numbers, so splitting it on commas yields
    ''' eight entries.
    ''' </summary>
    Public DataGridView8_cell_width_initial As String = "50,75,50,100,80,40,35,35"
    Public DataGridView8_YYYYMM As String
    Public DataGridView8_Number As String
    Public DataGridView8_type As String

    Public QSLMSG_str As String
    Public QSLMSG_a As String
    Public eQScc_QSLMSG As String
    Public QSLMSG_str_1 As String
    Public QSLMSG_str_2 As String
    Public QSLMSG_str_3 As String
    Public QSLMSG_str_4 As String
    Public QSLMSG_str_5 As String
    Public QSLMSG_str_set_Nr As String


    ''' <summary>
    ''' hamlog.ini から起動するため
    '''  Form1のstatic String値(temp0), Default値(temp5)使わない。
    ''' すべて、hamlog.ini変数をぶち込む
    ''' </summary>

    Public get_ver As String

    '-----------------------------------

    Public search2_callsign As String

    Public search2_callsign_mae As String
    Public search9_callsign As String
    Public search9_callsign_mae As String
    Public search10_callsign As String
    Public search10_callsign_mae As String


    Public callsign_band_mode_disp As String
    Public qso_rireki_disp As String

    ''' <summary>
    ''' JTAlertのログをリアルタイムにリンクする時の値 
    ''' Form1.vb >   Initial_value_599_setting_1_to_0_change_to()
    ''' </summary>
    Public jtalert_log_adif As String
    Public jtalert_log_path As String
    Public use_jtalert_log_path As String
    Public use_jtalert_log_flag As String
    Public jtalert_adif As String

    Public Hard_link_str As String

    Public bbuf_fp As Integer

        '-----------------------------------
        ''' <summary>
        ''' MSHVのCALLSIGN/BAND/DATE&TIME(UTC)のSUBWINDOW DISP用
        '''Form1.vb
        ''' </summary>
        Public mshv_sub_str As String
    Public js8call_mshv_disp_flag As String

    ''' <summary>
    ''' Integer fields already start at 0, so these explicit initializers change nothing at startup;
    ''' they only make the starting state visible where the flags are declared.
    ''' </summary>
    Public Form1_disp_flag As Integer = 0
    Public Form9_disp_flag As Integer = 0
    Public Form10_disp_flag As Integer = 0
    Public Form11_1_flag As Integer = 0
    Public Form11_2_flag As Integer = 0

    ''' <summary>
    ''' Public Stopwatch reachable from any code that names sw through this module; Module3 declares
    ''' its own private sw, which hides this one everywhere inside Module3, so the two never share
    ''' elapsed time.
    ''' </summary>
    Public sw As New Stopwatch()

#Region "JTDX、WSJT-X、JS8callのADIFファイルをリアルタイムにデータグリッドビューに表示する時のみ使用"
    ''' <summary>
    ''' Outputs of count_adif_sub: the number of lines carrying a call tag and the last line of the
    ''' file at adif_log_file_path; both are reset to 0 and "" when that file does not exist.
    ''' </summary>
    Public adif_counts As Integer
    Public adif_last_str As String

    Public DataGridView1_cell_width As String
    ''' <summary>
    ''' Same eight-entry default as DataGridView8_cell_width_initial, but the two strings are
    ''' separate fields, so changing one leaves the other as it is.
    ''' </summary>
    Public DataGridView1_cell_width_initial As String = "50,75,50,100,80,40,35,35"

    Public digi2thw_exe_kidou_1st_flag As String
    Public jtdx_log_path As String
    Public wsjtx_log_path As String
    Public js8call_log_path As String
    Public mshv_log_path As String

    Public use_jtdx_log_path As String
    Public use_wsjtx_log_path As String
    Public use_js8call_log_path As String
    Public use_mshv_log_path As String

    Public use_log_path As String

    '---------------------------------------
    'Form10_Vload時にCHK
    'Form10_listbox8SIに移動時にCHK
    'になる。
    '----------------------------------------
    Public disp_check_flag_1 As Integer
    Public disp_check_flag_2 As Integer
#End Region
    Public fpp As Integer

    Public sub_mode_flag As Integer
    Public submode_adi As String
    Public me_str_1 As String
    Public me_str_2 As String
    Public me_str_3 As String
    Public me_str_4 As String

    Public ja_dx_flag_zero As String


    Public my_callsign As String
    Public my_callsign_jtdx As String
    Public my_callsign_wsjtx As String
    Public ft8_str_last As String
    Public ft8_str_last_jtdx As String
    Public ft8_str_last_wsjtx As String
    Public ft8_str_last_js8call As String
    Public ft8_str_last_mshv As String


    Public adif_sub_str As String

#Region "UDP nr1b で WSJT-X や JS8Callのログを取り込む場合、、、"

    '---------------------------------------------------
    'Form1>Callsign_info_sub() 
    'で、my_callsign取得用 
    'my_callsign_jtdx_len = Len(my_callsign_jtdx)文字あ部分を取り込む
    '---------------------------------------------------
    Public my_callsign_jtdx_len As Integer

    'Form1>Callsign_info_sub() で使用
    Public my_callsign_wsjtx_len As Integer 'Form1>Callsign_info_sub() で使用

#End Region

    ''' <summary>
    ''' FreeFile returns the lowest file number not currently open when the module's fields are
    ''' first initialized; adding a fixed offset gives this handle its own number, e.g. if FreeFile
    ''' returns 1 this field holds 41. Each initializer calls FreeFile separately, so the offsets
    ''' stay distinct only while no file is opened between these initializers.
    ''' </summary>
    Public fileNo40 As Integer = FreeFile() + 40 'search log 
    Public fileName40 As String

    'ログフォルダーの履歴用
    Public fileNo43 As Integer = FreeFile() + 43 'search log 
    Public fileName43 As String


    'QSLMSG_log_data.csv 関連
    Public fileNo42 As Integer = FreeFile() + 42 'search log 
    Public fileName42 As String

    Public error_log_flag As Integer

    'Form1.vb
    Public error_log_flag_Form1 As Integer

    'Form3.vb
    Public error_log_flag_Form3 As Integer

    'Form11.vb
    Public error_log_flag_Form11 As Integer


    Public fileNo41 As Integer = FreeFile() + 41 'search log 
    Public fileName41 As String

    Public fileNo30 As Integer = FreeFile() + 30


    ''' <summary>
    ''' A bound of 3 gives four slots, indices 0 to 3, each Nothing until a Module2.ClientTcpIp
    ''' instance is stored there, so any slot must be assigned before its members are used.
    ''' </summary>
    Public myClient(3) As Module2.ClientTcpIp

    Public error_log As String
    Public wsjtx_use_udp_n1mm_to_log As String
    Public wsjtx_use_udp_n1mm_to_log_flag As String
    Public wsjtx_use_udp_n1mm_to_log_str As String
    Public wsjtx_use_udp_n1mm_to_log_str_mae As String

    '起動時に立ち上げるアプリケーションのパラメータとしく使用する変数
    Public kidou_exe_name As String

    'JTDXでWatchのQSOとHaveQSOを色分けできるので
    'その色分けダイレクトファイルの取り込みに利用する。
    'wtmp.togetherpro & htmp.togetherproを読み込む用
    Public mode_ssb As String
    Public mode_cw As String
    Public mode_fm As String
    Public mode_rtty As String
    Public mode_psk As String
    Public mode_digi As String

    'JTAlret.txtの通信欄にthw欄名を入れておくことによりJTAlert start logbook call信号により
    'の通信欄からthw欄番号を取得。
    'JTAlert_thw欄1_LINK_Ver.1.zip で利用する。。
    Public send_to_thw_name_from_JTAlert As String

    'JTAlertからUDP通信でlinkする場合の統括変数
    '逐次にlink        jtdxexe_WorkedB4_start()
    '再起動時にlink    Form4_LoadPluginDLL() >  link_JTAlert_sub()
    Public pre_qth_from_JTAlert As String
    Public qth_rmk_from_JTAlert As String


    Public call_from_JTAlert As String
    Public name_from_JTAlert As String
    Public qth_from_JTAlert As String
    Public OK_from_JTAlert As String


    'hamlog 当月の統計
    'hamlog 当年の統計
    'の表示制御
    '2025/02からQRZ.comが新仕様になり統計部分が作業できなくなった。
    Public QRZcom_ID As String

    Public error_log_txt As String

    'JTDXとWSJT-X実行ファイルパスをHamlog.iniに書き込み、Form3.vbでiniを読み込むために必要
    Public exe_path_jtdx As String
    Public exe_path_wsjtx As String

    '起動時に自動起動するソフトウェアの名前 
    Public auto_start_exe As String

    ' jtdx/wsjtx/js8/mshvから指定UDP_PORTのバッファを読み込む変数　
    ' UDP_Server1_udpClient クライエント側変数
    Public bbuf_jtdx As String
    Public bbuf_wsjtx As String

    ''' <summary>
    ''' hamlog類.ini を読み込んで使用する変数
    ''' </summary>
    Public login_id As String
    Public login_password As String
    Public qth_nickname As String


    '-----------------------------

    Public auto_sent_to_eQSL As String

    Public New_QSO_Thw_csv_rec As Integer


    ''' <summary>
    ''' Filled by Module3.search_wsjtx_log_adi_sub from Environment.GetFolderPath for the per-user
    ''' local application-data folder, without a trailing backslash; that routine adds the backslash
    ''' when it builds each log path.
    ''' </summary>
    Public LocalApplicationData_path As String
    Public JTDXexe_EnableTCPConnection As String
    Public hamlogw_ini_dir As String
    Public Initial_value_599_setting_1_to_0 As String

    '-----------------------------------------------------
    '最初のメニューにある"JTDXexeに接続"をしたらTcpListener を起動する時に記録しておく。
    'で、起動せずにアプリケーションを終了しようとしたら
    '本当に終了するか問いかけてくる。
    'Form4_FormClosing() >  UDP_Server1_myListener_NowDoing_flag =  myListener_open_falg
    '-------------------------------------------------------
    Public myListener_open_falg As Integer
    '   ここで記録した UDP_Server1_myListener_NowDoing_flag =  myListener_open_falg　をもとに
    'アプリケーションを終了時にTcpListener を終了する。
    Public myListener As Net.Sockets.TcpListener

    Public JTDX_EnableTCPConnectio_flag As String

    Public use_soft As String
    Public transfer_to_external_log As String
    Public now_ As String
    Public today_ As String
    Public jtdx_ini_path As String

    '---------------------------------------------
    'Form4_FormClosing()　等の関数から呼び出すため
    'Module2に移動
    Public deleted_List_str As String
    Public dele_list_ary_fp As Integer


    'Form1.vb
    'cty_dat_dtl_sub()の返り値の表示用
    Public msg As String
    Public msg_mae As String

    'Form9.vb
    'cty_dat_ver_web_url... >  getver >  wa_flag() 
    Public cty_dat_ver_web As String
    Public cty_dat_ver_ini As String
    Public cty_dat_ver_web_url As String
    Public cty_dat_ver_web_tmpl As String

    'hamlog類の保存データ件数の回数の短縮化において
    'ログ・記録が終わったレコードポインタ(件数)を記録しておく
    'Form1>retun_count_rec_s() で使用する
    'csvファイルの全件数から　tenso_fp を引く
    Public tenso_fp As Integer
    Public rows_fp As Integer

    Public thw_path As String
    Public start_recno As Integer
    Public digi2thw_log_tmp_csv_rec As Integer


    Public HamlogHdb_auto_append_flag As String
    Public HamlogHdb_auto_save_flag As String

    'wsjtx_log.adiの読み込み用　型
    Public read_wsjtx_log_str As String
    Public IPAddress As String

    'wsjtx_log_last_QSO_data_str_ckeck 値を確認して
    'Form1>UDP_Server1_do() でjstに変換した日時を shadow したいので
    Public wsjtx_log_last_QSO_data_str_mae As String

    'UDP 通信の値、変数の統括
    Public yymmdd As String
    Public hhmm As String
    Public Band As String
    Public Mode As String
    Public RST As String
    Public Rmks As String
    Public AG As String
    Public RC As String


    'adif LOGに記録するEXTERNAL LOG NAME と
    'csv log名称に記録する値　での管理を
    '半角１文字にシフトをかけて行う。。。
    Public log_type As String
    Public log_type_jtdx As String
    Public log_type_wsjtx As String
    Public log_type_js8call As String
    Public log_type_mshv As String
    Public log_type_rkms As String

    '---------------------------------------------
    '=Form1_init()関数用
    '起動時 hamlog_csv_update_sub_end() と同じで初期化
    'key値と対応するFORM1の処理を行う。
    Public rmks1_koumoku_jun As String
    Public rmks2_koumoku_jun As String
    Public set_mode As String

    Public Initial_value_599_setting As String

    '--------------------------------------------

    Public ymd_yyyy As String
    Public ymd_mm As String
    Public ymd_dd As String
    Public hhmm_hh As String
    Public hhmm_mm As String

    Public Save_LastNr As String
    'UDP nr1b で WSJT-X やJS8Callのログを取り込む場合の
    '連続QSO用CW打ち出し機能のため
    Public Save_LastNr_konkai As String
    Public Save_LastNr_zenkai As String

    Public rec_fp As Integer


    'Form1>csv_converted_sub1>conv_log_sub_1>open_log_sub　(2025.02.14時点)
    'に適用する。
    Public conv_log_last_day As String


    '----------------------------------------------
    ' UDPでメッセージを受信すると
    ' このアドレスからメッセージを受信ったことを表すイベントが発生する。
    '----------------------------------------------
    Public wsjtx_log_last_data As String
    Public wsjtx_log_last_QSO_data_str As String
    Public wsjtx_log_last_QSO_data_str_ckeck As String

    '----------------------------------------------
    ' JTDX.CSVへの書き込みモード
    '----------------------------------------------
    Public JTDX_log_tmp_csv_last_data As String
    Public JTDX_log_csv_last_data_str As String
    Public JTDX_log_csv_last_data_str_ckeck As String

    Public hb9hqx_log_last_QSO_data_str As String
    Public hb9hqx_log_last_QSO_data_str_ckeck As String

    Public digi2thw_log_last_QSO_data_str As String


    Public JTDX_Log_QSO_data_str As String
    Public Log_QSO_last_data_str_ckeck As String
    Public Log_QSO_last_data_str_ckeck_mae As String


    '-----------------------------------------------
    'ウインドウの位置とサイズ記録用
    '-------------------------------------------
    Public Form1_Top As String
    Public Form1_Left As String
    Public Form1_Height As String
    Public Form1_Width As String

    Public Form3_Top As String
    Public Form3_Left As String
    Public Form3_Height As String
    Public Form3_Width As String

    Public Form4_Top As String
    Public Form4_Left As String
    Public Form4_Height As String
    Public Form4_Width As String

    Public Form6_Top As String
    Public Form6_Left As String
    Public Form6_Height As String
    Public Form6_Width As String

    Public Form9_Top As String
    Public Form9_Left As String
    Public Form9_Height As String
    Public Form9_Width As String

    Public Form10_Top As String
    Public Form10_Left As String
    Public Form10_Height As String
    Public Form10_Width As String

    Public Form11_Top As String
    Public Form11_Left As String
    Public Form11_Height As String
    Public Form11_Width As String

    Public Form12_Top As String
    Public Form12_Left As String
    Public Form12_Height As String
    Public Form12_Width As String

    '--------------------------------------------
    'Form13を開いているかをチェックして
    ' 1 なら開いている。
    '--------------------------------------------
    Public Form13_disp_flag As Integer


    '--------------------------------------------
    ' チェック後の共通処理(sub5)に戻すための値の退避用
    Public fileName_Length As Integer
    Public fileName_Length_mae As Integer


    Public fileName As String
    Public fileName1 As String
    Public fileName2 As String
    Public fileName3 As String
    Public fileName4 As String
    Public fileName5 As String
    Public fileName6 As String
    Public fileName7 As String
    Public fileName8 As String
    Public fileName9 As String
    Public fileName10 As String
    Public fileName11 As String
    Public fileName12 As String
    Public fileName13 As String
    Public fileName14 As String
    Public fileName15 As String
    Public fileName16 As String

    Public DelFileName As String

    ''' <summary>
    ''' With the same base B from FreeFile, fileNo1 to fileNo16 take B to B+15, fileNo20 takes B+20,
    ''' fileNo30 takes B+30, and fileNo40 to fileNo43 take B+40 to B+43, so no two handles declared
    ''' in this module share a number. The lines below call FreeFile without parentheses, which VB
    ''' accepts for a parameterless function.
    ''' </summary>
    Public fileNo1 As Integer = FreeFile()
    Public fileNo2 As Integer = FreeFile + 1
    Public fileNo3 As Integer = FreeFile + 2
    Public fileNo4 As Integer = FreeFile + 3
    Public fileNo5 As Integer = FreeFile + 4
    Public fileNo6 As Integer = FreeFile + 5
    Public fileNo7 As Integer = FreeFile + 6
    Public fileNo8 As Integer = FreeFile + 7
    Public fileNo9 As Integer = FreeFile + 8
    Public fileNo10 As Integer = FreeFile + 9
    Public fileNo11 As Integer = FreeFile + 10
    Public fileNo12 As Integer = FreeFile + 11
    Public fileNo13 As Integer = FreeFile + 12
    Public fileNo14 As Integer = FreeFile + 13
    Public fileNo15 As Integer = FreeFile + 14
    Public fileNo16 As Integer = FreeFile + 15

    Public fileNo20 As Integer = FreeFile + 20

    Public fp As Integer
    Public fp0 As Integer
    Public fp1 As Integer
    Public fp2 As Integer
    Public fp3 As Integer
    Public fp4 As Integer
    Public fp5 As Integer

    Public dt1 As Double
    Public dt2 As Double
    Public dt3 As Double

    Public search_callsign As String
    Public hamlog_hdb_dir As String

    ''' <summary>
    ''' The first three are set by Module3.search_wsjtx_log_adi_sub only when the matching fixed
    ''' file exists; when it does not, the field keeps its earlier value, which is Nothing at
    ''' startup.
    ''' </summary>
    Public jtdx_log_adif As String
    Public wsjtx_log_adif As String
    Public js8call_log_adif As String
    Public mshv_log_adif As String

    Public jt65_hb9hqx_log_adi As String

    'search_hamlog_hdb2_sub
    Public use_log_file_type As String
    Public use_log_file_type_mae As String
    Public use_log_file_name As String

    Public jt65_log_file_path As String
    ''' <summary>
    ''' Input path for count_adif_sub. It has no initializer, so until something assigns it,
    ''' File.Exists receives Nothing, returns False, and the counts come back as 0 and "".
    ''' </summary>
    Public adif_log_file_path As String

    ''' <summary>
    ''' Each list is created empty when the module initializes, so Add and Count work on it at once
    ''' without a Nothing check.
    ''' </summary>
    Public ary_prefix_Len1 As New List(Of String)
    Public ary_prefix_Len2 As New List(Of String)
    Public ary_prefix_Len3 As New List(Of String)
    Public ary_prefix_Len4 As New List(Of String)
    Public ary_prefix_Len5 As New List(Of String)
    Public ary_prefix_Len6 As New List(Of String)

    Public ary_entity_Len1 As New List(Of String)
    Public ary_entity_Len2 As New List(Of String)
    Public ary_entity_Len3 As New List(Of String)
    Public ary_entity_Len4 As New List(Of String)
    Public ary_entity_Len5 As New List(Of String)
    Public ary_entity_Len6 As New List(Of String)

    Public ary_entity_Unique_callsign As New List(Of String)
    Public ary_entity As New List(Of String)

    Public ary_prefix_Unique_callsign As New List(Of String)

    ''' <summary>
    ''' These four lists start empty and nothing in this module ties their lengths together, so a
    ''' single index is only meaningful across them if every Add is done on each list in step.
    ''' </summary>
    Public ary_entity_mas As New List(Of String)
    Public ary_thw_code_mas As New List(Of String)
    Public ary_dxcc_nr_mas As New List(Of String)
    Public ary_entity_name_mas As New List(Of String)

    Public DataGridView1_last_qso_data As String

    Public last_qso_data As String

    'コピペ判定用
    Public last_qso_data_adif_wsjtx As String
    Public last_qso_data_adif_jtdx As String
    Public last_qso_data_adif_hb9hqx As String

    Public last_qso_data_adif As String
    Public last_qso_data_csv As String

    'コピペ判定用
    Public last_qso_data_csv_wsjtx As String
    Public last_qso_data_csv_jtdx As String
    Public last_qso_data_csv_hb9hqx As String


    ''' <summary>
    ''' General scratch strings shared across modules; Module3.GetAllFiles overwrites tmp with every
    ''' path it examines, so a value left in tmp does not survive a log-folder search.
    ''' </summary>
    Public tmp As String
    Public tmp0 As String
    Public tmp1 As String
    Public tmp2 As String
    Public tmp3 As String
    Public tmp4 As String
    Public tmp5 As String
    Public tmp6 As String
    Public tmp7 As String
    Public tmp8 As String
    Public tmp9 As String
    Public ttmp As String

    Public ini_flag As Integer

    Public buf As String
    Public buf0 As String
    Public buf1 As String
    Public buf2 As String
    Public buf3 As String
    Public buf4 As String
    Public buf5 As String
    Public buf6 As String
    Public buf7 As String
    Public buf8 As String
    Public buf9 As String

    Public bbuf As String

    Public buf10 As String
    Public bbuf0 As String
    Public bbuf1 As String
    Public bbuf2 As String
    Public bbuf3 As String

    Public lbuf1 As String
    Public lbuf2 As String
    Public lbuf3 As String

    '---------------------------------------
    'ADIF用
    Public call_adi As String
    Public ymd_adi As String
    Public hhmm_adi As String
    Public rcvd_adi As String
    Public sent_adi As String
    Public mode_adi As String
    Public freq_adi As String
    Public band_adi As String
    Public gl_adi As String

    'Form1 Chk用
    Public ymd_adi_ As String
    Public hhmm_adi_ As String
    Public ymd_adi_jtdx As String
    Public hhmm_adi_jtdx As String
    Public ymd_adi_wsjtx As String
    Public hhmm_adi_wsjtx As String
    Public ymd_hhmm_adi_jtdx As String
    Public ymd_hhmm_adi_wsjtx As String

    '---------------------------------------
    'hamlog.csv用
    Public hhmm_c As String
    Public key_mae As String
    Public tmp_mae As String

    Public mode_c As String
    Public freq_c As String
    Public band_c As String
    Public qsl_c As String
    Public QSL_str As String
    Public gl_c As String

    Public qra_c As String
    Public qth_c As String
    Public rmk1_c As String
    Public rmk2_c As String

    Public ret As Integer
    Public ffp As Integer
    Public ffp1 As Integer
    Public ffp2 As Integer
    Public ffp3 As Integer
    Public ffp4 As Integer
    Public ffp5 As Integer
    Public ffp8 As Integer
    Public ffpp As Integer
    Public len_fp As Integer
    Public index As Integer
    Public index1 As Integer
    Public index2 As Integer
    Public index3 As Integer
    Public iFind As Integer

    Public beem As String
    Public entity As String
    Public entity_name As String
    Public entity_ As String
    Public ary_entity_Unique_callsign_find_flag As Integer
    Public Button4_sub_flag As Integer


    Public buf_left As String
    Public buf_right As String
    Public len_left As Integer
    Public len_right As Integer

    Public tmp_thw As String

    'hamlog.csv用
    Public time_utc_jst As String
    Public tx_pwr_rkms As String
    Public qsl_msg_rkms As String
    Public comment_rkms As String
    Public jst_yymmdd_hhmm As String

    Public get_from_thw_code As String
    Public get_call As String
    Public get_code As String
    Public get_qth As String

    Public thw_call As String
    Public thw_date As String
    Public thw_date_flag As Integer
    Public thw_code As String
    Public thw_qth As String

    Public WndProc_str As String

    Public search_hl_call As String

    Public get_from_thw_code_mae As String
    Public get_from_thw_call_mae As String

    Public get_code_Len As Long
    Public get_qth_Len As Long

    Public get_code_flag As Integer

    Public send_str_Len As Integer

    Public send_freq_to_thw As String
    Public send_freq_type As String


    'ADIF用
    Public tx_pwr_adi As String
    Public name_adi As String
    Public comment_adi As String
    Public qslmsg_adi As String

    Public adi_call As String
    Public adi_dxcc As String
    Public adi_gl As String
    Public adi_name As String
    Public adi_mode As String
    Public adi_date As String
    Public adi_time As Integer
    Public adi_band As String
    Public adi_freq As String
    Public adi_sent As String
    Public adi_rcvd As String
    Public adi_tx_pwr As String
    Public adi_qslmsg As String
    Public adi_comment As String

    Public adi_date_jt65 As String
    Public adi_time_jt65 As Integer

    Public csv_date_jt65 As String
    Public csv_time_jt65 As Integer

    Public save_fileName As String
    Public save_fileName1 As String
    Public save_fileName2 As String
    Public save_fileName3 As String
    Public save_fileName4 As String

    Public web_url As String

    '----------------------------------------------------------
    'Form1.vb >   UpdateList(‏), hamlog_csv_update_sub()
    'Hamlog.csvにもQSL_Rcvd_Mark.csv のレコード数が２つある場合
    'Form2.vb > call_search_sub
    'が登録されているDB件数を記録する。
    'csv.GetLinesOfTextToArray
    '----------------------------------------------------------

    '----------------------------------------
    'exeファイルのあるディレクトリ(一般的には bin\Release)
    '例：C:\project1\hamlog_Mono_ver.1.05b\ver028b3_u2ov2b3\bin\Release\
    Public strPath As String = _
      System.Windows.Forms.Application.StartupPath + "\"
    '----------------------------------------


    Public Save_results_db1_file_Length As String

    Public count_file_rec_filename As String


    Public QSL_Rcvd_Mark_csv_rec As Long

    '----------------------------------
    'QRZ.COM LogBookにADIFを送る処理
    ' Form1>sent_to_eQ_soft_sub() 
    ' Form11>eQScc_Settei_UpDate_sub() 
    ' Form11>eQScc_Sent_adif_sub(‏)
    ' Form11>eQSL_Sent_adif_sub
    '----------------------------------

    '----------------------------------------------------------
    'Hamlog.csvにもQSL_Rcvd_Mark.csv のレコード数が２つある場合
    'が登録されているDB件数を記録する。
    '----------------------------------------------------------

    Public Archive_csv2_ary(100, 5) As String
    ''' <summary>
    ''' With inclusive bounds, Archive_csv2_ary above holds 101 by 6 cells and this array 101 by 8,
    ''' indices 0 to 100 in the first dimension; the matching _rec counters below are separate
    ''' fields and nothing in this module compares them with these bounds.
    ''' </summary>
    Public Hamlog_tmp2_ary(100, 7) As String

    Public Archive_csv2_rec As Long
    Public Hamlog_tmp2_rec As Long


    ''' <summary>
    ''' QSL_Rcvd_Mark.csvがDB上２つある場合の
    ''' 多重データ処理に必要なファイル、変数
    ''' </summary>
    Public Archive_csv4_ary(100, 5) As String
    ''' <summary>
    ''' Same shapes as the csv2 pair: Archive_csv4_ary above is 101 by 6 and this array 101 by 8,
    ''' counted by the separate Archive_csv4_rec and Hamlog_tmp4_rec fields.
    ''' </summary>
    Public Hamlog_tmp4_ary(100, 7) As String

    Public Archive_csv4_rec As Long
    Public Hamlog_tmp4_rec As Long

    Public cty_dat_update As String 'インターネットから カテゴリー値
    Public DX425News_update As String 'インターネットから カテゴリー値
    Public LoTW_Users_update As String 'インターネットから カテゴリー値

    Public cty_dat_update_mae As String 'インターネットから カテゴリー値
    Public DX425News_update_mae As String 'インターネットから カテゴリー値
    Public LoTW_Users_update_mae As String 'インターネットから カテゴリー値

    ''' <summary>
    ''' A first bound of 1000 gives 1001 rows, indices 0 to 1000, each with six columns, indices 0
    ''' to 5.
    ''' </summary>
    Public QSL_Rcvd_Mark_csv_ary(1000, 5) As String
    ''' <summary>
    ''' Side outputs of GetLinesOfTextFile and GetFileRow; each keeps the count from the most recent
    ''' call of its function until that function runs again.
    ''' </summary>
    Public fp_LineCount As Integer
    Public fp_lngCount As Integer

    ''' <summary>
    ''' Declared with no As clause, which compiles only under Option Strict Off, so this is an
    ''' Object; check_JA_DX_sub stores each Like result in it as a boxed Boolean before comparing it
    ''' with True.
    ''' </summary>
    Public MyCheck
    Public MyCheck_fp As Integer
    ''' <summary>
    ''' calls_chk is the input of check_JA_DX_sub and ja_dx_chk its output, always either "ja" or
    ''' "dx" after a call.
    ''' </summary>
    Public calls_chk As String
    Public ja_dx_chk As String


    ''' <summary>
    ''' インターネット上のURLのテキストファイルを取得して
    ''' 指定場所へのダウンロードを行うAPIのインポート
    ''' </summary>
    ''' <param name="pCaller"></param>
    ''' <param name="szURL"></param>
    ''' <param name="szFileName"></param>
    ''' <param name="dwReserved"></param>
    ''' <param name="lpfnCB"></param>
    ''' <returns></returns>
    Public Declare Ansi Function URLDownloadToFile Lib "urlmon" Alias "URLDownloadToFileA" _
           (ByVal pCaller As Int32, _
           ByVal szURL As String, _
           ByVal szFileName As String, _
           ByVal dwReserved As Int32, _
           ByVal lpfnCB As Int32) As Int32


    ''' <summary>
    ''' Platform-invoke declaration: the empty body never runs and calls go to the User32 export of
    ''' the same name. CharSet.Auto marshals the strings as Unicode on NT-based Windows, and the
    ''' native integer result comes back typed as a MsgBoxResult value.
    ''' </summary>
    <DllImport("User32.dll", CharSet:=CharSet.Auto)>
    Public Function MessageBoxTimeout(ByVal hwnd As IntPtr, ByVal lpText As String, ByVal lpCaption As String,
    ByVal uType As Integer, ByVal wLanguageId As Integer, ByVal dwTimeOut As Integer) As MsgBoxResult

    End Function


#Region "-- function 定義"

    ''' <summary>
    ''' コールサインが国内(ja)か海外(dx)かを判定する
    ''' </summary>
    Public Sub check_JA_DX_sub()
        ' MyCheck_fp is a shared field that keeps its value between calls, so it is cleared first;
        ' without this reset a match from an earlier call would still count and force "ja".
        MyCheck_fp = 0

        ' In Like, [J-N] matches one letter from J to N, # matches one digit and * matches any
        ' remaining text, e.g. "7K1ABC" matches while "7K" alone fails for lack of a digit.
        MyCheck = calls_chk Like "7[J-N]#*"
        If MyCheck = True Then MyCheck_fp = MyCheck_fp + 1

        MyCheck = calls_chk Like "8[J-N]#*"
        If MyCheck = True Then MyCheck_fp = MyCheck_fp + 1

        ' J followed by a letter from A to S and then a digit: "JA1ABC" matches, while "JT1ABC"
        ' does not because T lies outside A to S.
        MyCheck = calls_chk Like "J[A-S]#*"
        If MyCheck = True Then MyCheck_fp = MyCheck_fp + 1

        ' The three patterns each require a different first character, so at most one can succeed
        ' and the count is 0 or 1. An empty or Nothing calls_chk matches none of them and yields
        ' "dx".
        If MyCheck_fp > 0 Then
            ja_dx_chk = "ja"
        Else
            ja_dx_chk = "dx"
        End If
    End Sub

    ''' <summary>
    ''' テキストファイルの行数を取得する
    ''' </summary>
    Public Function GetLinesOfTextFile(ByVal textFileName As String) As Integer
        ' The StreamReader constructor throws FileNotFoundException when the path does not exist,
        ' so a missing file raises an exception rather than returning 0.
        Dim reader As New System.IO.StreamReader(textFileName)
        Dim lineCount As Integer

        ' Peek returns -1 only at the end of the stream, so each pass consumes one line: "a\r\nb"
        ' counts 2, "a\r\nb\r\n" also counts 2 because a trailing newline starts no new line, and
        ' an empty file counts 0.
        Do Until reader.Peek() < 0
            reader.ReadLine()
            lineCount = lineCount + 1
        Loop
        reader.Close()

        ' The count is both returned and copied into the shared fp_LineCount, so code reading that
        ' field sees the result of the latest call.
        fp_LineCount = lineCount
        Return lineCount
    End Function

    ''' <summary>
    ''' ファイルの行数を取得する
    ''' </summary>
    Public Function GetFileRow(ByVal strPath As String) As Long
        ' The parameter strPath hides the module-level strPath inside this function, so the
        ' startup folder path is not used here.
        Dim rowCount As Long = 0

        ' Using disposes the reader, closing the file even when a read throws.
        Using reader As New System.IO.StreamReader(strPath)
            Do Until reader.Peek() < 0
                reader.ReadLine()
                rowCount = rowCount + 1
            Loop
        End Using

        ' CInt raises OverflowException when the count exceeds Integer.MaxValue, even though the
        ' returned Long could hold it, so such a file ends the function with an exception instead
        ' of a result.
        fp_lngCount = CInt(rowCount)
        Return rowCount
    End Function

    ''' <summary>
    ''' UTCの日時をJSTに変換する
    ''' </summary>
    Public Sub UTC_to_JST_sub()
        ' Builds text such as the UTC date, a space and "15:30:00"; DateTime.Parse reads it with
        ' the current culture, so the stored date must be in a form that culture accepts,
        ' otherwise FormatException is thrown.
        Dim utcStr As String = Hamlog.ymd_utc & " " & Hamlog.hhmm_utc & ":00"
        Dim utcDate As DateTime = DateTime.Parse(utcStr)
        ' Declaring the parsed time to lie at offset -9 hours and then converting it to UTC adds
        ' nine hours, which gives UTC+9: 15:30 becomes 00:30, and the date moves to the next day
        ' along with it.
        Dim dto As New DateTimeOffset(utcDate, New TimeSpan(-9, 0, 0))
        Dim jstDto As DateTimeOffset = dto.ToUniversalTime()
        Dim ymdHhmm As String = jstDto.ToString("yyyy/MM/dd HH:mm")
        ' In .NET custom format strings "/" and ":" are replaced by the current culture's date and
        ' time separators, so the stored text follows that culture rather than always using a
        ' literal slash and colon.
        Dim ymd As String = jstDto.ToString("yyyy/MM/dd")
        Dim hm As String = jstDto.ToString("HH:mm")

        ' The results go back into Hamlog fields rather than being returned, so callers read
        ' Hamlog.ymd_jst and Hamlog.hhmm_jst after this call.
        Hamlog.ymd_jst = ymd
        Hamlog.hhmm_jst = hm
    End Sub

    ''' <summary>
    ''' ADIFファイルのQSO件数と最終行を取得する
    ''' </summary>
    Public Sub count_adif_sub()
        If System.IO.File.Exists(adif_log_file_path) Then
            ' Reads the whole file into memory at once using Encoding.Default, so a very large log
            ' is held entirely in the array.
            Dim lines() As String = System.IO.File.ReadAllLines(adif_log_file_path, System.Text.Encoding.Default)
            Dim lineCount As Integer = lines.Count()

            If lineCount > 0 Then
                ' ReadAllLines adds no empty entry for a final newline, so this is the last line
                ' of text; it is "" only when that line really is blank.
                adif_last_str = lines(lineCount - 1)
            Else
                adif_last_str = ""
            End If
            adif_counts = 0

            For i As Integer = 0 To lineCount - 1
                ' Counts lines, not tags, testing for either of the two spellings: lines
                ' "<call:4>AB1C <eor>" and "<CALL:4>CD2E <eor>" give 2, but one line holding two
                ' records counts as 1.
                If InStr(lines(i), "<call:") > 0 Or InStr(lines(i), "<CALL:") > 0 Then
                    adif_counts = adif_counts + 1
                End If
            Next
        Else
            adif_last_str = ""
            adif_counts = 0
        End If
    End Sub

#End Region


End Module
