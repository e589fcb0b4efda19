' Finds the log files of the supported digital-mode programs. search_wsjtx_log_adi_sub checks
' three fixed files under the user's local application-data folder and stores the path of each
' file that exists in a shared Module1 field, leaving a field unchanged when its file is absent.
' search_log_sub walks the fixed folder on drive D recursively through GetAllFiles and shows any
' matching log path in Form1.Label1.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Imports System.Net.WebRequestMethods
Imports digi2thw.Module1

Module Module3


    ' 90ミリ秒のタイマー目的
    '   'Form1>UDP_Server1_init()
    Private sw As New Stopwatch()


    ''' <summary>
    ''' JTDX/WSJT-X/JS8Callのログファイルの所在を取得する処理
    ''' Form1>search_wsjtx_log_adi_sub() から呼ばれている。
    ''' </summary>
    Public Sub search_wsjtx_log_adi_sub()

        ' Stored in the shared field, so other code can reuse the folder after this call.
        LocalApplicationData_path = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)

        If System.IO.File.Exists(LocalApplicationData_path + "\JTDX\wsjtx_log.adi") Then
            jtdx_log_adif = LocalApplicationData_path + "\JTDX\wsjtx_log.adi"
        End If

        If System.IO.File.Exists(LocalApplicationData_path + "\WSJT-X\wsjtx_log.adi") Then
            wsjtx_log_adif = LocalApplicationData_path + "\WSJT-X\wsjtx_log.adi"
        End If

        If System.IO.File.Exists(LocalApplicationData_path + "\JS8Call\JS8Call_log.adi") Then
            js8call_log_adif = LocalApplicationData_path + "\JS8Call\JS8Call_log.adi"
        End If

    End Sub

    ''' <summary>
    ''' Only D:\MSHV\ is searched. If that folder is missing, no log is found.
    ''' </summary>
    Public Sub search_log_sub()

        '環境変数がMSHVのログファイルの所在をしているか、
        'ユーザーに指定させたいから。そのため Form9_Vliad() から移動してなくした。
        '2024/5/10
        If System.IO.Directory.Exists("D:\MSHV\") Then GetAllFiles("D:\MSHV\")

    End Sub

    ''' <summary>
    ''' Scans the files directly in one folder, then calls itself for each subfolder, so the whole
    ''' tree below the start folder is visited.
    ''' </summary>
    Private Sub GetAllFiles(ByVal sourDirectory As String)
        '指定されたフォルダ内のファイル一覧を取得する
        Dim files() As String =
            System.IO.Directory.GetFiles(sourDirectory)
        Dim dirName As String
        Dim f As String
        Dim d As String
        '-------------------------------

        'ファイル名を列挙する
        dirName = sourDirectory

        ' GetDirectories returns names without a trailing backslash, so one is added before file
        ' names are joined.
        If Not dirName.EndsWith("\") Then
            dirName = dirName + "\"
        End If
        For Each f In files

            tmp = dirName & System.IO.Path.GetFileName(f)
            '　左側文字列が右側文字列を含んでいればその位置を返す 
            '　InStr("文字列Ａ","文字列Ｂ")


            If InStr(dirName & System.IO.Path.GetFileName(f), "\log\mshvlog.edim") > 0 Then
                Form1.Label1.Text = dirName & System.IO.Path.GetFileName(f)

                ' Exit For stops only this folder's file loop; subfolders are still visited, so a
                ' later match overwrites Label1 and the last match wins.
                Exit For
            End If
        Next f

        'サブディレクトリを取得する
        Dim dirs() As String =
            System.IO.Directory.GetDirectories(sourDirectory)
        'サブディレクトリ名を列挙する
        For Each d In dirs
            '再帰的に呼び出す
            GetAllFiles(d)
        Next
    End Sub

End Module
