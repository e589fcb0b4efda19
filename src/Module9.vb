' Locates the top-level window that FindWindow returns for class TForm_A, walks all of its
' descendant windows, records each one's class name and caption, then inspects captions at fixed
' positions to set flags. get_TForm_sub drives the process: it stores the handle in hWnd_top and
' calls GetAllWindows. GetAllWindows runs EnumWindows with EnumWindowsProc to keep only that
' window, then EnumChildWindows with EnumChildWindowsProc to append its descendants. Both
' callbacks decode the Win32 byte buffers through StripNulls and log labelled lines into
' TForm_A_ary_2. get_TForm_sub then pads each class name and caption to a fixed width, numbers the
' child captions into TForm_A_ary, and hands off to check_TForm_A_ary_sub, which sets
' Send_to_THW.userlist_hit_flag and the two module flags.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Module Module9
    Public TForm_A_ary_rec As Integer = 0
    Public TForm_A_2_ary_rec As Integer = 0
    Public TForm_A_ary As New List(Of String)
    Public TForm_A_ary_2 As New List(Of String)
    Private Print_flag As Integer
    Private TForm_A_code_flag As Integer
    Private TForm_A_qth_flag As Integer
    Public index9 As Integer
    Private cbuf As String
    Private cbuf0 As String
    Private cbuf1 As String
    Private cbuf2 As String
    Private cbuf3 As String
    'ウィンドウ内のコントロール列挙

    Public hWnd_top As Integer
    Private lngRet1 As Long
    Private lngRet2 As Long
    ''' <summary>
    ''' Index of the top-level window whose descendants are being enumerated; GetAllWindows sets it
    ''' before each EnumChildWindows call, and the top-level log labels use it as their prefix.
    ''' </summary>
    Private ffp As Integer
    ''' <summary>
    ''' Running number of child windows seen. GetAllWindows resets it to 1 and each
    ''' EnumChildWindowsProc call adds one, so child labels read 1-…, 2-… in enumeration order.
    ''' </summary>
    Private ffp2 As Integer

    ''' <summary>
    ''' EnumWindows calls the callback synchronously for each top-level window until the callback
    ''' returns zero; both callbacks here return 1, so enumeration runs to the end.
    ''' </summary>
    Private Declare Function EnumWindows Lib "user32.dll" ( _
    ByVal lpEnumFunc As D_EnumWindowsProc, _
    ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' EnumChildWindows visits every descendant, not only direct children, and passes lParam
    ''' unchanged to each callback; that is how the callback learns which parent collection to fill.
    ''' </summary>
    Private Declare Function EnumChildWindows Lib "user32.dll" ( _
    ByVal hwndParent As Integer, _
    ByVal lpEnumFunc As D_EnumChildWindowsProc, _
    ByVal lParam As Integer) As Integer

    Private Declare Function GetClassName Lib "user32.dll" Alias "GetClassNameA" ( _
    ByVal hWnd As Integer, _
    ByVal lpClassName As Byte(), _
    ByVal nMaxCount As Integer) As Integer

    ''' <summary>
    ''' The lParam is declared as a Byte array so WM_GETTEXT writes ANSI caption bytes straight into
    ''' the caller's buffer; the return value is the number of characters copied.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" ( _
   ByVal hWnd As Integer, _
   ByVal wMsg As Integer, _
   ByVal wParam As Integer, _
   ByVal lParam As Byte()) As Integer

    Declare Function SendMessageStr Lib "user32" Alias "SendMessageA" ( _
        ByVal hwnd As Long, _
        ByVal msg As Long, _
        ByVal wParam As Long, _
        ByVal lParam As String) As Long

    Private Const WM_GETTEXT As Integer = &HD
    Declare Function FindWindowEx Lib "user32.dll" Alias _
             "FindWindowExA" (ByVal hwndParent As IntPtr, _
             ByVal hwndChildAfter As IntPtr, _
             ByVal lpszClass As String, _
             ByVal lpszWindow As String) As IntPtr
    Private Declare Function GetDlgItem Lib "user32" _
             (ByVal hDlg As IntPtr, _
             ByVal nIDDlgItem As IntPtr) As IntPtr
    Private Delegate Function D_EnumChildWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer
    'コールバック関数の定義
    Private Delegate Function D_EnumWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Collection of per-window collections. Each inner collection holds 3-element arrays {hWnd,
    ''' class name, caption}, with the top-level window first and its descendants after it in
    ''' enumeration order.
    ''' </summary>
    Private colWindows As New Microsoft.VisualBasic.Collection

    Public Function GetAllWindows() As Microsoft.VisualBasic.Collection
        On Error Resume Next
        Dim lngLoop1 As Long
        Dim lngRet As Long

        ffp2 = 1
        'colWindows をリセット
        colWindows = New Microsoft.VisualBasic.Collection
        ' Collection is a reference type, so the result assigned here is the same object the
        ' callbacks fill below.
        GetAllWindows = colWindows

        'すべてのトップレベルウィンドウの列挙
        lngRet = EnumWindows(AddressOf EnumWindowsProc, 0)

        'すべてのトップレベルウィンドウの子ウィンドウの列挙
        With colWindows
            ' At most one entry exists, because EnumWindowsProc keeps only the window equal to
            ' hWnd_top. When FindWindow found nothing, hWnd_top is zero, no entry is added and
            ' this loop does not run.
            For lngLoop1 = 1 To .Count()
                ffp = lngLoop1
                ' .Item(lngLoop1).Item(1)(0) is element 0, the handle, of the first array in that
                ' window's collection. lngLoop1 goes out as lParam so EnumChildWindowsProc appends
                ' to this same 1-based entry.
                lngRet = EnumChildWindows(.Item(lngLoop1).Item(1)(0), _
                    AddressOf EnumChildWindowsProc, _
                    lngLoop1)
            Next
        End With
    End Function

    Private Function EnumWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer
        On Error Resume Next
        'トップレベルウィンドウの場合，ウィンドウクラスとタイトルを取得しcolWindowsに追加
        Dim lngRet As Long
        ' The zeroed 256-byte buffers are passed with a limit of 255, so at least one trailing
        ' zero byte remains and StripNulls finds a terminator.
        Dim bytClassName(0 To 255) As Byte
        Dim bytCaption(0 To 255) As Byte
        Dim strClassName As String
        Dim strcaption As String
        ' Every other top-level window is skipped but still returns 1, so enumeration continues
        ' across all windows.
        If hWnd = hWnd_top Then
            lngRet = GetClassName(hWnd, bytClassName, 255)                  'クラスの取得
            strClassName = StripNulls(bytClassName)                         'クラス格納
            TForm_A_ary_2.Add(ffp.ToString & "-1 : " & "トップレベルウィンドウ クラス名: " & hWnd.ToString)
            TForm_A_ary_2.Add(ffp.ToString & "-2 : " & "トップレベルウィンドウ クラス名: " & lngRet.ToString)
            TForm_A_ary_2.Add(ffp.ToString & "-3 : " & "トップレベルウィンドウ クラス名: " & strClassName.ToString)
            If Print_flag = 1 Then
                PrintLine(fileNo2, (ffp2.ToString & "-1 : " & "クラス名: " & hWnd.ToString))
                PrintLine(fileNo2, (ffp2.ToString & "-2 : " & "クラス名: " & lngRet.ToString))
                PrintLine(fileNo2, (ffp2.ToString & "-3 : " & "クラス名: " & strClassName.ToString))
            End If
            lngRet = SendMessage(hWnd, WM_GETTEXT, 255, bytCaption)         'キャプションの取得
            strcaption = StripNulls(bytCaption)                             'キャプション格納

            TForm_A_ary_2.Add(ffp.ToString & "-4 : " & "トップレベルウィンドウ ウィンドウのタイトル: " & hWnd.ToString)
            TForm_A_ary_2.Add(ffp.ToString & "-5 : " & "トップレベルウィンドウ ウィンドウのタイトル: " & lngRet.ToString)
            TForm_A_ary_2.Add(ffp.ToString & "-6 : " & "トップレベルウィンドウ ウィンドウのタイトル: " & strcaption.ToString)
            TForm_A_ary_2.Add("")
            If Print_flag = 1 Then
                PrintLine(fileNo2, (ffp2.ToString & "-4 : " & "ウィンドウのタイトル: " & hWnd.ToString))
                PrintLine(fileNo2, (ffp2.ToString & "-5 : " & "ウィンドウのタイトル: " & lngRet.ToString))
                PrintLine(fileNo2, (ffp2.ToString & "-6 : " & "ウィンドウのタイトル: " & strcaption.ToString))
                PrintLine(fileNo2, "")
            End If
            '個ウィンドウ(インデックス0番目)にhWndとクラス名とウィンドウタイトルを追加
            With colWindows
                ' Untyped array, with Object elements under Option Strict Off, so the handle and
                ' two strings share one container; get_TForm_sub reads elements 1 and 2 back.
                Dim aryWindows(0 To 2)
                aryWindows(0) = hWnd
                aryWindows(1) = strClassName
                aryWindows(2) = strcaption
                'ウィンドウ(コレクション)
                Dim colParent As New Microsoft.VisualBasic.Collection
                colParent.Add(aryWindows)
                .Add(colParent)
            End With
        End If
        Return 1 '続行
    End Function

    Private Function EnumChildWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer
        On Error Resume Next
        'ウィンドウの場合，ウィンドウクラスとタイトルを取得しcolWindowsに追加
        Dim lngRet As Long
        Dim bytClassName(0 To 255) As Byte
        Dim bytCaption(0 To 255) As Byte
        Dim strClassName As String
        Dim strcaption As String

        ' lngRet receives the number of characters copied, which is logged beside the name.
        lngRet = GetClassName(hWnd, bytClassName, 255)                  'クラスの取得
        strClassName = StripNulls(bytClassName)                         'クラス格納
        TForm_A_ary_2.Add(ffp2.ToString & "-1 : " & "クラス名: " & hWnd.ToString)
        TForm_A_ary_2.Add(ffp2.ToString & "-2 : " & "クラス名: " & lngRet.ToString)
        TForm_A_ary_2.Add(ffp2.ToString & "-3 : " & "クラス名: " & strClassName.ToString)
        If Print_flag = 1 Then
            PrintLine(fileNo2, (ffp2.ToString & "-1 : " & "クラス名: " & hWnd.ToString))
            PrintLine(fileNo2, (ffp2.ToString & "-2 : " & "クラス名: " & lngRet.ToString))
            PrintLine(fileNo2, (ffp2.ToString & "-3 : " & "クラス名: " & strClassName.ToString))
        End If
        lngRet1 = lngRet
        lngRet = SendMessage(hWnd, WM_GETTEXT, 255, bytCaption)         'キャプションの取得
        strcaption = StripNulls(bytCaption)                             'キャプション格納

        TForm_A_ary_2.Add(ffp2.ToString & "-4 : " & "ウィンドウのタイトル: " & hWnd.ToString)
        TForm_A_ary_2.Add(ffp2.ToString & "-5 : " & "ウィンドウのタイトル: " & lngRet.ToString)
        TForm_A_ary_2.Add(ffp2.ToString & "-6 : " & "ウィンドウのタイトル: " & strcaption.ToString)
        TForm_A_ary_2.Add("")
        If Print_flag = 1 Then
            PrintLine(fileNo2, (ffp2.ToString & "-4 : " & "ウィンドウのタイトル: " & hWnd.ToString))
            PrintLine(fileNo2, (ffp2.ToString & "-5 : " & "ウィンドウのタイトル: " & lngRet.ToString))
            PrintLine(fileNo2, (ffp2.ToString & "-6 : " & "ウィンドウのタイトル: " & strcaption.ToString))
            PrintLine(fileNo2, "")
        End If
        ' Incremented only after both label groups are written, so all six lines for one child
        ' share the same number.
        ffp2 = ffp2 + 1
        lngRet2 = lngRet
        'ウィンドウ(インデックス0番目)にhWndとクラス名とウィンドウタイトルを追加
        Dim aryWindows(0 To 2)
        aryWindows(0) = hWnd
        aryWindows(1) = strClassName
        aryWindows(2) = strcaption
        ' lParam is the 1-based index GetAllWindows passed in, so the child lands in its top-level
        ' window's collection after the parent's own array.
        colWindows.Item(lParam).Add(aryWindows)
        Return 1 '続行
    End Function

    'ヌル文字をはずす関数
    Private Function StripNulls(bytOrg As Byte()) As String
        On Error Resume Next
        Dim str1 As String
        ' The whole 256-byte buffer is decoded as Shift-JIS and then cut at the first NUL. For
        ' example, the bytes of "Edit" followed by zeros decode to "Edit" plus NUL characters and
        ' come back as "Edit".
        str1 = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetString(bytOrg)
        ' A string without a NUL is returned unchanged.
        If InStr(str1, vbNullChar) > 0 Then
            str1 = VB.Left(str1, (InStr(str1, vbNullChar) - 1))
        End If
        StripNulls = str1
    End Function

    Sub get_TForm_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Module9  : Public Sub get_TForm_sub()")
        End If
        Print_flag = 0
        If Print_flag = 1 Then
            fileName1 = "C:\All_Win_AllControls\Hamlog_TForm_A.txt"
            FileOpen(fileNo1, fileName1, OpenMode.Output)
            fileName2 = "C:\All_Win_AllControls\Hamlog_TForm_A_2.txt"
            FileOpen(fileNo2, fileName2, OpenMode.Output)
        End If

        ' Cleared before any lookup, so a missing window or too few children leaves the flag at 0.
        Send_to_THW.userlist_hit_flag = 0
        TForm_A_ary.Clear()
        TForm_A_ary_2.Clear()
        Dim lngKeep As Long
        Dim lngKeep2 As Long
        Dim StrBuffer() As Byte
        Dim StrBuffer2() As Byte
        Dim aString() As Byte

        Dim i As Integer
        Dim iCount_num2 As Integer

        i = 0
        iCount_num2 = 0

        ' The handle found here is the only top-level window that EnumWindowsProc keeps.
        hWnd_top = Hamlog.FindWindow("TForm_A", vbNullString)

        Dim tw As Microsoft.VisualBasic.Collection
        tw = GetAllWindows()

        Dim iCount_num As Integer

        Dim hWndCtrls As Microsoft.VisualBasic.Collection

        For lngKeep = 1 To tw.Count
            hWndCtrls = tw.Item(lngKeep)
            ' Only windows with at least one child are processed; a single entry is just the
            ' top-level window's own array.
            If (hWndCtrls.Count > 1) Then
                Dim NodeX As System.Windows.Forms.TreeNode = Nothing
                For lngKeep2 = 1 To hWndCtrls.Count
                    Dim strTitle As String
                    Dim strClass As String
                    ' Fifty single-byte spaces, used as padding for both the class name and the
                    ' caption.
                    aString = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetBytes(New String(" "c, 50))
                    StrBuffer = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetBytes(hWndCtrls.Item(lngKeep2)(1))
                    ' Pads the class name to exactly 30 bytes: "Edit" (4 bytes) grows to 54 with
                    ' the spaces and is cut back to 30, giving "Edit" plus 26 spaces. Because the
                    ' original is under 30 bytes, the cut falls inside the ASCII padding and
                    ' splits no double-byte character. Names of 30 bytes or more are left as they
                    ' are.
                    If StrBuffer.Length < 30 Then
                        Dim datalen As Integer = StrBuffer.Length
                        ReDim Preserve StrBuffer(StrBuffer.Length + aString.Length - 1)
                        Array.Copy(aString, 0, StrBuffer, datalen, aString.Length)
                        ReDim Preserve StrBuffer(29)
                    End If
                    strClass = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetString(StrBuffer)
                    StrBuffer2 = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetBytes(hWndCtrls.Item(lngKeep2)(2))
                    ' Same padding to 50 bytes for the caption. An empty caption becomes 50
                    ' spaces, which is why the later checks Trim before testing for blank.
                    If StrBuffer2.Length < 50 Then
                        Dim datalen As Integer = StrBuffer2.Length
                        ReDim Preserve StrBuffer2(StrBuffer2.Length + aString.Length - 1)
                        Array.Copy(aString, 0, StrBuffer2, datalen, aString.Length)
                        ReDim Preserve StrBuffer2(49)
                    End If
                    strTitle = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetString(StrBuffer2)
                    ' Entry 1 is the top-level window itself and is not numbered. Later entries
                    ' are the descendants, numbered from 1, so "n strTitle :" in TForm_A_ary is
                    ' the nth descendant in enumeration order.
                    If lngKeep2 = 1 Then
                        NodeX = New TreeNode(strClass + " - " + strTitle)
                    Else
                        Dim TreeNode As New TreeNode(strClass + " - " + strTitle)
                        iCount_num = iCount_num + 1
                        TForm_A_ary.Add(iCount_num.ToString + " strTitle : " + strTitle)
                        If Print_flag = 1 Then
                            PrintLine(fileNo1, iCount_num.ToString + " strTitle : " + strTitle)
                        End If
                    End If
                Next
            End If
        Next

        If Print_flag = 1 Then
            FileClose(fileNo1)
            FileClose(fileNo2)
        End If
        ' Called only after TForm_A_ary is fully built, since it reads fixed positions from it.
        check_TForm_A_ary_sub()
    End Sub
    Private Sub check_TForm_A_ary_sub()
        ' strTitle : Hamlog Ver 3.10(Release) - [CQ WW CW 2022 ... / 2 (Single Op)]
        Send_to_THW.userlist_hit_flag = 0
        TForm_A_code_flag = 0
        TForm_A_qth_flag = 0
        ' TForm_A_ary is zero-based while its entries are numbered from 1, so Item(7) holds the "8
        ' strTitle :" entry, Item(11) the 12th and Item(15) the 16th. These fixed positions depend
        ' on the order in which child windows are enumerated. With fewer than 16 entries, such as
        ' when the window is not open, nothing is found.
        If TForm_A_ary.Count < 16 Then Exit Sub
        tmp1 = TForm_A_ary.Item(7)
        If Trim(tmp1) <> "" Then
            If InStr(tmp1, "8 strTitle :") > 0 Then
                tmp1 = Replace(tmp1, "8 strTitle :", "")
                If Trim(tmp1) <> "" Then
                    ' Only this marker text in the 8th descendant's caption sets the hit flag, and
                    ' both later checks depend on that flag.
                    If InStr(tmp1, "HAMLOG_User") > 0 Then
                        Send_to_THW.userlist_hit_flag = 1 'OK
                    End If
                End If
            End If
        End If
        If Send_to_THW.userlist_hit_flag = 1 Then
            ' Replace strips the numbering prefix and Trim discards the padding. For example, "12
            ' strTitle : " followed by 50 spaces trims to empty, and TForm_A_qth_flag stays 0.
            tmp2 = TForm_A_ary.Item(11)
            If Trim(tmp2) <> "" Then
                If InStr(tmp2, "12 strTitle :") > 0 Then
                    tmp2 = Replace(tmp2, "12 strTitle :", "")
                    If Trim(tmp2) <> "" Then
                        TForm_A_qth_flag = 1
                    End If
                End If
            End If
        End If

        If Send_to_THW.userlist_hit_flag = 1 Then
            ' The same test on the 16th descendant sets TForm_A_code_flag, again only after the
            ' marker was found.
            tmp3 = TForm_A_ary.Item(15)
            If Trim(tmp3) <> "" Then
                If InStr(tmp3, "16 strTitle :") > 0 Then
                    tmp3 = Replace(tmp3, "16 strTitle :", "")
                    If Trim(tmp3) <> "" Then
                        TForm_A_code_flag = 1
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Searches the labelled TForm_A_ary_2 lines instead of TForm_A_ary: it looks for a caption
    ''' line numbered 8-6, copies its value into cbuf2 and sets the hit flag.
    ''' </summary>
    Private Sub check_TForm_A_ary_2_sub()

        fp2 = TForm_A_ary_2.Count
        For index As Integer = 0 To TForm_A_ary_2.Count - 1 Step 1
            ' Skips the blank separator lines that the callbacks add after each window.
            If Trim(TForm_A_ary_2.Item(index)) <> "" Then
                Dim separator(0) As String
                separator(0) = ":"
                Dim tmp1 As String = TForm_A_ary_2.Item(index)
                ' Each entry has the form "n-k : label: value", so splitting on ":" gives the
                ' number part, the label and then the value. A value containing more colons is
                ' split again, and cbuf2 gets only its first piece.
                Dim strArray() As String = tmp1.Split(separator, StringSplitOptions.None)
                cbuf0 = strArray(0)
                cbuf1 = strArray(1)
                If InStr(cbuf0, "8") > 0 Then
                    If InStr(cbuf0, "8-6") > 0 Then
                        If InStr(cbuf1, "ウィンドウのタイトル") > 0 Then
                            ' An upper bound above 1 means a third part exists after the label.
                            fp = strArray.GetUpperBound(0)
                            If fp > 1 Then
                                cbuf2 = strArray(2)
                                Send_to_THW.userlist_hit_flag = 1
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub
End Module
