' Persists the application's settings to and from a single INI file, digi2thw.ini under strPath,
' through the Win32 private-profile API. GetIni and PutIni wrap the ANSI kernel32 entry points for
' reading and writing one key. ini_write pushes each shared setting variable into the file, and
' ini_read pulls the same keys back into those variables. Most keys sit in the Config section, and
' grid-layout values sit in the Form1 and Form8 sections. Every value travels as a string, and a
' key that is absent reads back as an empty string.
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Net
Imports System.Web
Module ini
    '==============================
    '　ini_file
    '==============================
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpAppName As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpKeyName As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpString As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpFileName As String) As Int32
    ''' <summary>
    ''' The A alias selects the ANSI entry point. lpReturnedString is declared as a ByVal String but
    ''' serves as the output buffer: with a Declare statement, the characters the API writes into it
    ''' come back to the caller's variable.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFilename As String) As Int32

    ''' <summary>
    ''' Returns the value stored under ApName/KeyName in Filename. If the key, the section or the
    ''' file is missing, it returns Defaults. Every caller in this module passes an empty Defaults
    ''' string.
    ''' </summary>
    Function GetIni(ByVal ApName As String, ByVal KeyName As String, ByVal Defaults As String, ByVal Filename As String) As String
        ' The buffer size caps the result: the API copies at most Len(s) - 1 = 254 characters and
        ' adds a terminating null, so longer values come back truncated.
        Dim s As String = Space(255)
        ' The return count from the API is not used; the value's length is found from the null
        ' terminator in the next step instead.
        GetPrivateProfileString(ApName, KeyName, Defaults, s, Len(s), Filename)
        ' Cuts the buffer at the first null so the trailing padding is dropped. For example, if
        ' the stored value is FT8, s begins with F, T, 8 and then a null. InStr finds the null at
        ' position 4, and Left keeps 3 characters, giving FT8.
        Return Left(s, InStr(s, vbNullChar) - 1)
    End Function

    ''' <summary>
    ''' Writes Param under ApName/KeyName in Filename. The API creates the file, the section or the
    ''' key if any of them is absent. The API's Int32 result is discarded, so a failed write
    ''' produces no signal to the caller.
    ''' </summary>
    Sub PutIni(ByVal ApName As String, ByVal KeyName As String, ByVal Param As String, ByVal Filename As String)
        WritePrivateProfileString(ApName, KeyName, Param, Filename)
    End Sub


    ''' <summary>
    ''' Saves every persisted setting to strPath &amp; digi2thw.ini, one PutIni call per key.
    ''' strPath must already end with a path separator, because the file name is appended directly.
    ''' Each key here has a matching GetIni in ini_read except ver, whose stored value is read back
    ''' into get_ver.
    ''' </summary>
    Public Sub ini_write()

        ' The stored ver is read by ini_read into get_ver rather than ver, so loading the file
        ' leaves the in-memory ver unchanged.
        PutIni("Config", "ver", ver, strPath & "digi2thw.ini")

        PutIni("Config", "hamlog_hdb_dir", hamlog_hdb_dir, strPath & "digi2thw.ini")

        ' These two flags are saved as strings, like every value in this file.
        PutIni("Config", "HamlogHdb_auto_append_flag", HamlogHdb_auto_append_flag, strPath & "digi2thw.ini")
        PutIni("Config", "HamlogHdb_auto_save_flag", HamlogHdb_auto_save_flag, strPath & "digi2thw.ini")

        ' The ADIF log settings and the log path settings for each supported program are kept as
        ' separate keys.
        PutIni("Config", "jtdx_log_adif", jtdx_log_adif, strPath & "digi2thw.ini")
        PutIni("Config", "wsjtx_log_adif", wsjtx_log_adif, strPath & "digi2thw.ini")

        PutIni("Config", "jtdx_log_path", jtdx_log_path, strPath & "digi2thw.ini")
        PutIni("Config", "wsjtx_log_path", wsjtx_log_path, strPath & "digi2thw.ini")

        PutIni("Config", "js8call_log_path", js8call_log_path, strPath & "digi2thw.ini")
        PutIni("Config", "mshv_log_path", mshv_log_path, strPath & "digi2thw.ini")


        PutIni("Config", "jtalert_log_path", jtalert_log_path, strPath & "digi2thw.ini")
        PutIni("Config", "time_utc_jst", time_utc_jst, strPath & "digi2thw.ini")
        PutIni("Config", "QSL_str", QSL_str, strPath & "digi2thw.ini")

        ' set_mode and log_type are restored by ini_read under the same key names.
        PutIni("Config", "set_mode", set_mode, strPath & "digi2thw.ini")
        PutIni("Config", "log_type", log_type, strPath & "digi2thw.ini")

        PutIni("Config", "rmks1_koumoku_jun", rmks1_koumoku_jun, strPath & "digi2thw.ini")
        PutIni("Config", "rmks2_koumoku_jun", rmks2_koumoku_jun, strPath & "digi2thw.ini")

        PutIni("Config", "transfer_to_external_log", transfer_to_external_log, strPath & "digi2thw.ini")
        PutIni("Config", "send_freq_to_thw", send_freq_to_thw, strPath & "digi2thw.ini")
        PutIni("Config", "send_freq_type", send_freq_type, strPath & "digi2thw.ini")

        ' IPAddress and use_soft are stored as plain strings; no parsing or validation happens in
        ' this routine.
        PutIni("Config", "IPAddress", IPAddress, strPath & "digi2thw.ini")
        PutIni("Config", "use_soft", use_soft, strPath & "digi2thw.ini")

        PutIni("Config", "exe_path_jtdx", exe_path_jtdx, strPath & "digi2thw.ini")
        PutIni("Config", "exe_path_wsjtx", exe_path_wsjtx, strPath & "digi2thw.ini")
        PutIni("Config", "auto_start_exe", auto_start_exe, strPath & "digi2thw.ini")
        PutIni("Config", "send_to_thw_name_from_JTAlert", send_to_thw_name_from_JTAlert, strPath & "digi2thw.ini")
        PutIni("Config", "qth_rmk_from_JTAlert", qth_rmk_from_JTAlert, strPath & "digi2thw.ini")
        PutIni("Config", "pre_qth_from_JTAlert", pre_qth_from_JTAlert, strPath & "digi2thw.ini")

        PutIni("Config", "QRZcom_ID", QRZcom_ID, strPath & "digi2thw.ini")

        PutIni("Config", "wsjtx_use_udp_n1mm_to_log", wsjtx_use_udp_n1mm_to_log, strPath & "digi2thw.ini")

        PutIni("Config", "ja_dx_flag_zero", ja_dx_flag_zero, strPath & "digi2thw.ini")
        PutIni("Config", "digi2thw_exe_kidou_1st_flag", digi2thw_exe_kidou_1st_flag, strPath & "digi2thw.ini")

        ' Column widths for the grid on Form1 go into their own Form1 section rather than Config,
        ' and ini_read must read them from that same section.
        PutIni("Form1", "DataGridView1_cell_width", DataGridView1_cell_width, strPath & "digi2thw.ini")

        ' The four grid-related values for Form8 share the Form8 section.
        PutIni("Form8", "DataGridView8_cell_width", DataGridView8_cell_width, strPath & "digi2thw.ini")
        PutIni("Form8", "DataGridView8_YYYYMM", DataGridView8_YYYYMM, strPath & "digi2thw.ini")
        PutIni("Form8", "DataGridView8_Number", DataGridView8_Number, strPath & "digi2thw.ini")
        PutIni("Form8", "DataGridView8_type", DataGridView8_type, strPath & "digi2thw.ini")

        PutIni("Config", "text_data_V_path", text_data_V_path, strPath & "digi2thw.ini")

        PutIni("Config", "text_data_V_use_flag", text_data_V_use_flag, strPath & "digi2thw.ini")

        PutIni("Config", "js8call_mshv_disp_flag", js8call_mshv_disp_flag, strPath & "digi2thw.ini")

        PutIni("Config", "Hard_link_str", Hard_link_str, strPath & "digi2thw.ini")

        PutIni("Config", "callsign_band_mode_disp", callsign_band_mode_disp, strPath & "digi2thw.ini")
        PutIni("Config", "qso_rireki_disp", qso_rireki_disp, strPath & "digi2thw.ini")

        ' The key is spelled ClubLog while the variable is Clublog. VB identifiers are
        ' case-insensitive, so this is the same variable that ini_read fills. Profile key lookup
        ' also ignores case.
        PutIni("Config", "ClubLog_callsign", Clublog_callsign, strPath & "digi2thw.ini")
        PutIni("Config", "ClubLog_password", Clublog_password, strPath & "digi2thw.ini")
        PutIni("Config", "ClubLog_mailaddress", Clublog_mailaddress, strPath & "digi2thw.ini")
        PutIni("Config", "auto_sent_to_ClubLog", auto_sent_to_ClubLog, strPath & "digi2thw.ini")

        ' The login fields are written exactly as held in memory, with no transformation in this
        ' module.
        PutIni("Config", "login_id", login_id, strPath & "digi2thw.ini")
        PutIni("Config", "login_password", login_password, strPath & "digi2thw.ini")
        PutIni("Config", "qth_nickname", qth_nickname, strPath & "digi2thw.ini")
        PutIni("Config", "auto_sent_to_eQSL", auto_sent_to_eQSL, strPath & "digi2thw.ini")

        PutIni("Config", "HRDLOGnet_user", HRDLOGnet_user, strPath & "digi2thw.ini")
        PutIni("Config", "HRDLOGnet_UploadCode", HRDLOGnet_UploadCode, strPath & "digi2thw.ini")
        PutIni("Config", "auto_sent_to_HRDLOGnet", auto_sent_to_HRDLOGnet, strPath & "digi2thw.ini")

        PutIni("Config", "use_jtalert_log_flag", use_jtalert_log_flag, strPath & "digi2thw.ini")

        ' There are five numbered QSL message slots, plus QSLMSG_str and QSLMSG_str_set_Nr, each
        ' written as its own key.
        PutIni("Config", "eQScc_QSLMSG", eQScc_QSLMSG, strPath & "digi2thw.ini")
        PutIni("Config", "QSLMSG_str_1", QSLMSG_str_1, strPath & "digi2thw.ini")
        PutIni("Config", "QSLMSG_str_2", QSLMSG_str_2, strPath & "digi2thw.ini")
        PutIni("Config", "QSLMSG_str_3", QSLMSG_str_3, strPath & "digi2thw.ini")
        PutIni("Config", "QSLMSG_str_4", QSLMSG_str_4, strPath & "digi2thw.ini")
        PutIni("Config", "QSLMSG_str_5", QSLMSG_str_5, strPath & "digi2thw.ini")
        PutIni("Config", "QSLMSG_str", QSLMSG_str, strPath & "digi2thw.ini")
        PutIni("Config", "QSLMSG_str_set_Nr", QSLMSG_str_set_Nr, strPath & "digi2thw.ini")
        PutIni("Config", "auto_sent_to_QRZcomLogbook", auto_sent_to_QRZcomLogbook, strPath & "digi2thw.ini")
        PutIni("Config", "QRZcomLogbook_API_key", QRZcomLogbook_API_key, strPath & "digi2thw.ini")

        ' The tqsl path and the LoTW auto-send flag close the Config keys.
        PutIni("Config", "tqslPath", tqslPath, strPath & "digi2thw.ini")
        PutIni("Config", "auto_sent_to_LoTW", auto_sent_to_LoTW, strPath & "digi2thw.ini")

    End Sub

    ''' <summary>
    ''' Loads every setting from strPath &amp; digi2thw.ini into the shared variables, using an
    ''' empty string as the default for each key. A missing file therefore leaves every variable set
    ''' to an empty string rather than raising an error.
    ''' </summary>
    Public Sub ini_read()

        ' The file's ver goes into get_ver, so the current ver and the stored one are both
        ' available after loading.
        get_ver = GetIni("Config", "ver", "", strPath & "digi2thw.ini")

        ' Save_LastNr_zenkai is read here but has no PutIni in ini_write. Its value is whatever
        ' the file already holds, or empty if the key is absent.
        Save_LastNr_zenkai = GetIni("Config", "Save_LastNr_zenkai", "", strPath & "digi2thw.ini")


        ' Since each default is empty, a key deleted from the file overwrites the variable with an
        ' empty string rather than keeping its previous value.
        hamlog_hdb_dir = GetIni("Config", "hamlog_hdb_dir", "", strPath & "digi2thw.ini")

        HamlogHdb_auto_append_flag = GetIni("Config", "HamlogHdb_auto_append_flag", "", strPath & "digi2thw.ini")
        HamlogHdb_auto_save_flag = GetIni("Config", "HamlogHdb_auto_save_flag", "", strPath & "digi2thw.ini")

        jtdx_log_adif = GetIni("Config", "jtdx_log_adif", "", strPath & "digi2thw.ini")
        wsjtx_log_adif = GetIni("Config", "wsjtx_log_adif", "", strPath & "digi2thw.ini")

        jtdx_log_path = GetIni("Config", "jtdx_log_path", "", strPath & "digi2thw.ini")
        wsjtx_log_path = GetIni("Config", "wsjtx_log_path", "", strPath & "digi2thw.ini")

        js8call_log_path = GetIni("Config", "js8call_log_path", "", strPath & "digi2thw.ini")
        mshv_log_path = GetIni("Config", "mshv_log_path", "", strPath & "digi2thw.ini")


        jtalert_log_path = GetIni("Config", "jtalert_log_path", "", strPath & "digi2thw.ini")

        time_utc_jst = GetIni("Config", "time_utc_jst", "", strPath & "digi2thw.ini")

        QSL_str = GetIni("Config", "QSL_str", "", strPath & "digi2thw.ini")

        set_mode = GetIni("Config", "set_mode", "", strPath & "digi2thw.ini")

        log_type = GetIni("Config", "log_type", "", strPath & "digi2thw.ini")

        rmks1_koumoku_jun = GetIni("Config", "rmks1_koumoku_jun", "", strPath & "digi2thw.ini")

        rmks2_koumoku_jun = GetIni("Config", "rmks2_koumoku_jun", "", strPath & "digi2thw.ini")

        ' These three keys are read in the same order in which ini_write stores them, though the
        ' order does not matter for the profile API.
        transfer_to_external_log = GetIni("Config", "transfer_to_external_log", "", strPath & "digi2thw.ini")
        send_freq_to_thw = GetIni("Config", "send_freq_to_thw", "", strPath & "digi2thw.ini")
        send_freq_type = GetIni("Config", "send_freq_type", "", strPath & "digi2thw.ini")

        IPAddress = GetIni("Config", "IPAddress", "", strPath & "digi2thw.ini")
        use_soft = GetIni("Config", "use_soft", "", strPath & "digi2thw.ini")

        exe_path_jtdx = GetIni("Config", "exe_path_jtdx", "", strPath & "digi2thw.ini")
        exe_path_wsjtx = GetIni("Config", "exe_path_wsjtx", "", strPath & "digi2thw.ini")
        auto_start_exe = GetIni("Config", "auto_start_exe", "", strPath & "digi2thw.ini")
        send_to_thw_name_from_JTAlert = GetIni("Config", "send_to_thw_name_from_JTAlert", "", strPath & "digi2thw.ini")
        qth_rmk_from_JTAlert = GetIni("Config", "qth_rmk_from_JTAlert", "", strPath & "digi2thw.ini")
        pre_qth_from_JTAlert = GetIni("Config", "pre_qth_from_JTAlert", "", strPath & "digi2thw.ini")

        QRZcom_ID = GetIni("Config", "QRZcom_ID", "", strPath & "digi2thw.ini")

        wsjtx_use_udp_n1mm_to_log = GetIni("Config", "wsjtx_use_udp_n1mm_to_log", "", strPath & "digi2thw.ini")

        ja_dx_flag_zero = GetIni("Config", "ja_dx_flag_zero", "", strPath & "digi2thw.ini")
        digi2thw_exe_kidou_1st_flag = GetIni("Config", "digi2thw_exe_kidou_1st_flag", "", strPath & "digi2thw.ini")

        ' Must use the Form1 section, matching ini_write, or the key would not be found and would
        ' come back empty.
        DataGridView1_cell_width = GetIni("Form1", "DataGridView1_cell_width", "", strPath & "digi2thw.ini")

        ' The Form8 values are read from the Form8 section, mirroring ini_write.
        DataGridView8_cell_width = GetIni("Form8", "DataGridView8_cell_width", "", strPath & "digi2thw.ini")
        DataGridView8_YYYYMM = GetIni("Form8", "DataGridView8_YYYYMM", "", strPath & "digi2thw.ini")
        DataGridView8_Number = GetIni("Form8", "DataGridView8_Number", "", strPath & "digi2thw.ini")
        DataGridView8_type = GetIni("Form8", "DataGridView8_type", "", strPath & "digi2thw.ini")

        text_data_V_path = GetIni("Config", "text_data_V_path", "", strPath & "digi2thw.ini")

        text_data_V_use_flag = GetIni("Config", "text_data_V_use_flag", "", strPath & "digi2thw.ini")

        js8call_mshv_disp_flag = GetIni("Config", "js8call_mshv_disp_flag", "", strPath & "digi2thw.ini")


        Hard_link_str = GetIni("Config", "Hard_link_str", "", strPath & "digi2thw.ini")

        callsign_band_mode_disp = GetIni("Config", "callsign_band_mode_disp", "", strPath & "digi2thw.ini")
        qso_rireki_disp = GetIni("Config", "qso_rireki_disp", "", strPath & "digi2thw.ini")


        ' Uses the same ClubLog key spelling as ini_write. Because identifiers are
        ' case-insensitive, Clublog_callsign here is the same variable written there.
        Clublog_callsign = GetIni("Config", "ClubLog_callsign", "", strPath & "digi2thw.ini")
        Clublog_password = GetIni("Config", "ClubLog_password", "", strPath & "digi2thw.ini")
        Clublog_mailaddress = GetIni("Config", "ClubLog_mailaddress", "", strPath & "digi2thw.ini")
        auto_sent_to_ClubLog = GetIni("Config", "auto_sent_to_ClubLog", "", strPath & "digi2thw.ini")

        login_id = GetIni("Config", "login_id", "", strPath & "digi2thw.ini")
        login_password = GetIni("Config", "login_password", "", strPath & "digi2thw.ini")
        qth_nickname = GetIni("Config", "qth_nickname", "", strPath & "digi2thw.ini")
        auto_sent_to_eQSL = GetIni("Config", "auto_sent_to_eQSL", "", strPath & "digi2thw.ini")


        HRDLOGnet_user = GetIni("Config", "HRDLOGnet_user", "", strPath & "digi2thw.ini")
        HRDLOGnet_UploadCode = GetIni("Config", "HRDLOGnet_UploadCode", "", strPath & "digi2thw.ini")
        auto_sent_to_HRDLOGnet = GetIni("Config", "auto_sent_to_HRDLOGnet", "", strPath & "digi2thw.ini")


        use_jtalert_log_flag = GetIni("Config", "use_jtalert_log_flag", "", strPath & "digi2thw.ini")


        ' Restores the five QSL message slots, together with the current message and its set
        ' number, under the same keys that ini_write uses.
        eQScc_QSLMSG = GetIni("Config", "eQScc_QSLMSG", "", strPath & "digi2thw.ini")
        QSLMSG_str_1 = GetIni("Config", "QSLMSG_str_1", "", strPath & "digi2thw.ini")
        QSLMSG_str_2 = GetIni("Config", "QSLMSG_str_2", "", strPath & "digi2thw.ini")
        QSLMSG_str_3 = GetIni("Config", "QSLMSG_str_3", "", strPath & "digi2thw.ini")
        QSLMSG_str_4 = GetIni("Config", "QSLMSG_str_4", "", strPath & "digi2thw.ini")
        QSLMSG_str_5 = GetIni("Config", "QSLMSG_str_5", "", strPath & "digi2thw.ini")
        QSLMSG_str = GetIni("Config", "QSLMSG_str", "", strPath & "digi2thw.ini")
        QSLMSG_str_set_Nr = GetIni("Config", "QSLMSG_str_set_Nr", "", strPath & "digi2thw.ini")
        auto_sent_to_QRZcomLogbook = GetIni("Config", "auto_sent_to_QRZcomLogbook", "", strPath & "digi2thw.ini")
        QRZcomLogbook_API_key = GetIni("Config", "QRZcomLogbook_API_key", "", strPath & "digi2thw.ini")


        ' These last two keys complete the set written by ini_write, with empty strings when they
        ' are absent.
        tqslPath = GetIni("Config", "tqslPath", "", strPath & "digi2thw.ini")
        auto_sent_to_LoTW = GetIni("Config", "auto_sent_to_LoTW", "", strPath & "digi2thw.ini")

    End Sub

End Module
