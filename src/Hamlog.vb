Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Turbo HAMLOG (THW) との受け渡し。起動中の THW ("TThwin") へは WM_COPYDATA で、
''' 起動していない時は THW の DLL で Hamlog.hdb に直接追加する。
''' </summary>
Module Hamlog

    '--- THW に渡す各欄
    Public call_thw, ymd_thw, hhmm_thw, sent_thw, rcvd_thw, freq_thw, mode_thw, code_thw, gl_thw As String
    Public qsl_thw, name_thw, qth_thw, rmks1_thw, rmks2_thw, dx_thw As String
    Public ymd_thw_utc, ymd_thw_jst, hhmm_thw_utc, hhmm_thw_jst As String
    Public ymd_utc, ymd_jst, hhmm_utc, hhmm_jst As String

    '--- LoTW 用 ADIF の各欄 (send_to_LoTW.timeoff_to_timon_sub)
    Public CALL_a, QSO_DATE_a, TIME_ON_a, BAND_a, FREQ_a, MODE_a, RST_SENT_a, RST_RCVD_a As String

    '--- WM_COPYDATA
    Public Const WM_COPYDATA As Integer = &H4A
    ''' <summary>
    ''' Passed ByRef to SendMessage, so the receiver gets a pointer to it. cbData is a count of
    ''' bytes, not characters, and lpData is a String marshalled as a pointer to its text.
    ''' </summary>
    Public Structure COPYDATASTRUCT
        Public dwData As IntPtr
        Public cbData As Integer
        Public lpData As String
    End Structure
    Public cmmd As Integer
    Public cbuff As String
    Public cds As COPYDATASTRUCT
    Public Hwnd1 As Integer
    Public Hwnd2 As Integer

    ' String は LPStr で渡す (Mono は VBByRefStr の Nothing を渡せない)
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' SendMessage returns only after the target window has handled the message, so the caller
    ''' waits on THW.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByRef lParam As COPYDATASTRUCT) As Integer
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    '--- THW の DLL (Hamlog.hdb)
    Public Declare Function InitHamlogDLL Lib "THWDLL.dll" () As Integer
    Public Declare Function DoneHamlogDLL Lib "THWDLL.dll" () As Integer
    Public Declare Function SetDbsShare Lib "THWDLL.dll" (ByVal share As Integer) As Integer
    Public Declare Function HamlogOpen Lib "THWDLL.dll" (ByRef th As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal path As String, ByVal mode As Integer) As Integer
    Public Declare Function HamlogClose Lib "THWDLL.dll" (ByVal th As Integer, ByVal mode As Integer) As Integer
    Public Declare Function THW_read Lib "THWDLL.dll" (ByVal th As Integer, ByVal recno As Integer, ByVal mode As Integer) As Integer
    Public Declare Function THW_append Lib "THWDLL.dll" (ByVal th As Integer, ByVal items As Integer, ByVal mode As Integer) As Integer
    Public Declare Function THWVB_SetBuffer Lib "THWDLL.dll" (ByVal th As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal data As String, ByVal item As Integer) As Integer
    ''' <summary>
    ''' readbuffer below is created with capacity 1000, so a size passed with it should not exceed
    ''' that.
    ''' </summary>
    Public Declare Function THWVB_ReadBuffer Lib "THWDLL.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal buffer As StringBuilder, ByVal size As Integer, ByVal th As Integer, ByVal item As Integer) As Integer
    Public Declare Function dbf_open Lib "THWDLL.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal path As String, ByRef th As Integer) As Integer
    Public Declare Function dbf_rcount Lib "THWDLL.dll" (ByVal th As Integer) As Integer
    Public Declare Function dbf_close Lib "THWDLL.dll" (ByVal th As Integer) As Integer

    ''' <summary>
    ''' Shared handles and counters. read_hdb_rec uses its own local handle, so it leaves th
    ''' untouched.
    ''' </summary>
    Public th, Th1, sd, rd, Rno, recno, recno_mae, recno_ato As Integer
    Public readbuffer As New StringBuilder(1000)

    ''' <summary>
    ''' THW が受け取る Shift-JIS でのバイト数
    ''' </summary>
    Public Function LenB(ByVal str As String) As Integer
        ' Counts bytes, not characters: a two-character Japanese word such as 東京 is 4 bytes here
        ' while Len gives 2. ASCII text counts the same either way.
        Return Encoding.GetEncoding(932).GetByteCount(str)
    End Function

    ''' <summary>
    ''' hamlog_hdb_dir の Hamlog.hdb のレコード数を recno に入れる
    ''' </summary>
    Public Sub read_hdb_rec()
        Dim th_rec As Integer
        ' hamlog_hdb_dir is passed straight to dbf_open as the path, and its result code is kept
        ' in the global sd for callers to inspect.
        sd = dbf_open(hamlog_hdb_dir, th_rec)
        ' recno is overwritten on every call, and the handle is closed before returning so the
        ' file is not held open.
        recno = dbf_rcount(th_rec)
        dbf_close(th_rec)
    End Sub

End Module
