''' <summary>
''' Captures the titles of visible top-level windows into EnumWindows_ary through the user32
''' EnumWindows callback. EnumerateWindow is the callback handed to EnumWindows. It passes each
''' visible window to PrintCaptionAndProcess, which stores the title at EnumWindows_fp and advances
''' that counter. Nothing here resets EnumWindows_fp, so the caller has to set it to 0 before each
''' enumeration.
''' </summary>
Module Module5

    Public job_flag As String
    Public wsjtx_rec, jtdx_rec, js8call_rec, mshv_rec As Integer
    Public jtdx_last_adif_rec_mae, wsjtx_last_adif_rec_mae, js8call_last_adif_rec_mae, mshv_last_adif_rec_mae As Integer
    Public wsjtx_str, jtdx_str As String
    Public wsjtx_str_mae, jtdx_str_mae, js8call_str_mae, mshv_str_mae As String
    Public wsjtx_flag, jtdx_flag, js8call_flag, mshv_flag As Integer

    Private sw As New Stopwatch
    Private key_ary As New List(Of String)
    Private adi_ary As New List(Of String)
    Public EnumWindows_fp As Integer
    Public EnumWindows_ary(2000) As String

    Public Delegate Function WNDENUMPROC(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean

    Public Function EnumerateWindow(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean
        If IsWindowVisible(hWnd) Then
            PrintCaptionAndProcess(hWnd)
        End If
        ' Returning True asks EnumWindows to continue with the next window; returning False would
        ' end the enumeration early.
        Return True
    End Function

    Public Sub PrintCaptionAndProcess(ByVal hWnd As IntPtr)
        Dim sb As New System.Text.StringBuilder(1024 * 4)

        GetWindowText(hWnd, sb, sb.Capacity)

        EnumWindows_ary(EnumWindows_fp) = sb.ToString()
        ' EnumWindows_ary has 2001 slots, so a 2002nd title without a reset throws
        ' IndexOutOfRangeException.
        EnumWindows_fp = EnumWindows_fp + 1

        'ProcessId(プロセスID)を取得する
        Dim pid As Integer
        ' lpdwProcessId is ByRef, so the window's process id lands in pid. GetProcessById throws
        ' ArgumentException if that process has already exited.
        GetWindowThreadProcessId(hWnd, pid)
        'ProcessId(プロセスID)からProcessオブジェクトを取得する
        Dim p As System.Diagnostics.Process =
            System.Diagnostics.Process.GetProcessById(pid)

    End Sub

    Public Declare Function EnumWindows Lib "user32" (
    ByVal lpEnumFunc As WNDENUMPROC, ByVal lParam As IntPtr) As Boolean
    Public Declare Function IsWindowVisible Lib "user32" (
    ByVal hWnd As IntPtr) As Boolean
    Public Declare Auto Function GetWindowText Lib "user32" Alias "GetWindowText" (
        ByVal hWnd As IntPtr, ByVal lpString As System.Text.StringBuilder,
        ByVal nMaxCount As Integer) As Integer

    Public Delegate Function EnumWindowsDelegate(ByVal hWnd As IntPtr, ByVal lparam As IntPtr) As Boolean

    Public Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer

End Module
