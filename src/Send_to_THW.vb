' Hands one QSO to the THW logging window through WM_COPYDATA messages, driven by send_to_THW_sub.
' It loads the callsign first and tidies frequency, date, name and remarks in send_to_THW_sub_1.
' It then picks a Japan or DX path that fills the shared bbuf text with every field, before
' send_to_THW_sub_3 and send_to_THW_sub_4 send that text. Every message reuses the same shared
' cds, cmmd and cbuff, with Hwnd1 as target and Form1 as sender, so the sends must stay in
' sequence. SetDbsShare(1) at the start is paired with SetDbsShare(0) at the end of
' send_to_THW_sub_4.
Imports System

Module Send_to_THW
    ''' <summary>
    ''' Set to 1 once send_to_THW_sub_4 has finished a full send; nothing in this module clears it.
    ''' </summary>
    Public sent_LogQSO_to_THW_flag As Integer = 0
    ''' <summary>
    ''' Read after get_TForm_sub to choose between the two Japan paths; this module never sets it.
    ''' </summary>
    Public userlist_hit_flag As Integer = 0

    Public Sub send_to_THW_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Module Send_to_THW : Public Sub send_to_THW_sub()")
        End If

        SetDbsShare(1)
        ' Hwnd1 is the window of class TThwin; every later SendMessage in this module targets it.
        Hwnd1 = FindWindow("TThwin", vbNullString)

        ' The sleeps with DoEvents between them keep Form1 pumping its messages while giving THW
        ' time before the first send.
        System.Threading.Thread.Sleep(200)
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(300)
        System.Windows.Forms.Application.DoEvents()

        SetForegroundWindow(Hwnd2)          '+++ 2022/09/08 追加

        '(1)****************************************************************************************
        '     コールサインの送信
        '*********************************************************************************************
        Dim pbuf As String

        pbuf = thw_call
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)  ' "shift-jis"
        ' Encoding to code page 932 and back replaces any character that Shift-JIS cannot hold
        ' with the encoder's fallback character.
        Dim bytes = enc.GetBytes(pbuf)
        pbuf = enc.GetString(bytes)

        ' The command word carries the command code in its low bits and item flags at bits 16, 17
        ' and 19: 0x1 Or 0x10000 Or 0x20000 Or 0x80000 gives 0xB0001 (720897). send_to_THW_sub_3
        ' and the save command in send_to_THW_sub_4 use the same flags.
        cmmd = &H1  ' DBS_CMD_LOAD_DATA
        cmmd = cmmd Or (1 << 16)    ' item[1:0:255:???:target]
        cmmd = cmmd Or (1 << 17)    ' item[1:1:255:???:start]
        cmmd = cmmd Or (1 << 19)    ' item[1:3:???:???:dbs]
        bbuf = pbuf
        cds.dwData = cmmd           ' dwdata にsend command を入れる
        cbuff = bbuf                ' lpdata にsend data(string)を入れる
        send_str_Len = LenB(bbuf)
        ' cbData counts one byte more than LenB reports for the text; sub_3 and sub_4 size their
        ' payloads the same way.
        cds.cbData = send_str_Len + 1
        cds.lpData = cbuff
        ' The value SendMessage returns is kept in Hwnd2 and then used as the window to bring to
        ' the front.
        Hwnd2 = SendMessage(Hwnd1, WM_COPYDATA, Form1.Handle, cds)
        SetForegroundWindow(Hwnd2)

        System.Threading.Thread.Sleep(500)
        System.Windows.Forms.Application.DoEvents()

        ' Frequency, date, name and remarks are normalised here, because every later bbuf is built
        ' from these fields.
        send_to_THW_sub_1()

        '(2)****************************************************************************************
        '     コードの送信     4 DBS_ITEM_CODE       1 DBS_TYPE_STRING[1:0:255:code:target]
        '*********************************************************************************************
        ' コールサインの判別
        calls_chk = thw_call
        ' A positive MyCheck_fp after the check takes the Japan path.
        check_JA_DX_sub()                   '' Japan call か否かをチェックする
        If MyCheck_fp > 0 Then
            ja_dx_chk = "ja"
            get_TForm_sub()             ' Module  {userlist 処理抜き}
            ' On a userlist hit, code, name and QTH are blanked before bbuf is built. Otherwise
            ' send_to_THW_sub_to_JA_2 fills an empty code and QTH with defaults.
            If userlist_hit_flag = 1 Then
                send_to_THW_sub_to_JA_1()
                set_thw_to_bbuf_sub()            '++++++ 2022/09/01 追加 ++++++++++++++++++
            Else
                send_to_THW_sub_to_JA_2()   ' bbuf をセットする
            End If
        Else
            ja_dx_chk = "dx"
            send_to_THW_sub_to_DX()
        End If

        ' Each of the three branches above ends with set_thw_to_bbuf_sub, so bbuf holds the full
        ' record by this point.
        send_to_THW_sub_3()                                 ' 4 DBS_ITEM_CODE       1 DBS_TYPE_STRING[1:0:255:code:target]
        send_to_THW_sub_4()                                 ' bbuf を使用する 5 DBS_ITEM_QTH        1 DBS_TYPE_STRING[1:0:255:qth:target]
    End Sub

    Private Sub send_to_THW_sub_1()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Module Send_to_THW : Private Sub send_to_THW_sub_1()")
        End If

        ' 1. 周波数の処理
        If send_freq_to_thw = "Yes" Then
            ' Real_frequency keeps freq_thw as given. Any other type has check_qrg_freq_sub
            ' rewrite it, and with sending turned off the frequency goes out empty.
            If send_freq_type = "Real_frequency" Then
            Else
                check_qrg_freq = freq_thw
                check_qrg_freq_sub()                    ' 一覧に表示する為、freq_thw を書き替える
            End If
        Else
            freq_thw = ""
        End If

        '' 2. HamLog の日付変換    +++++++++ YYYY/MM/DD -> YY/MM/DD へ 
        If Len(ymd_thw) = 10 Then
            ' A ten-character YYYY/MM/DD becomes YY/MM/DD by taking characters 3 to 10; any other
            ' length is left unchanged.
            ymd_thw = Mid(ymd_thw, 3, 8)
        End If
        '' 3. NAME  および  QTH を JTAlert から入手する
        If send_to_thw_name_from_JTAlert = "Yes" Then

            ' Cleared first so that a failed or empty lookup cannot leave the previous call's name
            ' or QTH behind.
            name_from_JTAlert = ""
            qth_from_JTAlert = ""

            get_from_JTAlert_QRZcom.get_from_JTAlert_QRZcom_sub()        '  get_from_JTAlert_QRZcom.vb

            If OK_from_JTAlert = "OK" Then      ' 処理に成功した場合
                ' A blank name from JTAlert keeps the current name_thw.
                If Trim(name_from_JTAlert) <> "" Then
                    name_thw = name_from_JTAlert                             '+++ 2022/10/08
                End If

                If Trim(qth_from_JTAlert) <> "" Then
                    If pre_qth_from_JTAlert = "Yes" Then
                        qth_from_JTAlert = "QTH:" + qth_from_JTAlert
                    End If
                    ' Trim drops the joining space when the remark was empty, so an empty Rmk1
                    ' plus QTH:X becomes just QTH:X. Any setting other than Rmk1 or Rmk2 discards
                    ' the QTH.
                    If qth_rmk_from_JTAlert = "Rmk1" Then           ' Rmks1 にセットする
                        rmks1_thw = Trim(rmks1_thw + " " + qth_from_JTAlert)
                    ElseIf qth_rmk_from_JTAlert = "Rmk2" Then
                        rmks2_thw = Trim(rmks2_thw + " " + qth_from_JTAlert)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub send_to_THW_sub_to_JA_1()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Module Send_to_THW : Private Sub send_to_THW_sub_to_JA_1()")
        End If
        ' All three fields are emptied. set_thw_to_bbuf_sub then restores only the JTAlert name,
        ' so code and QTH go out empty.
        code_thw = ""           ' コードを空にし、QTHにデータをセットする。
        name_thw = ""           ' $#$#$#$#$# get_from_TForm でname_thw, qth_thw がセットされる $#$#$#$#$#$# ''''' 2022/10/08
        qth_thw = ""
    End Sub

    Private Sub set_thw_to_bbuf_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Module Send_to_THW : Private Sub set_to_bbuf_sub()")
        End If

        ' Code, name and QTH go as the callers left them; only the name that JTAlert gave for this
        ' call (send_to_THW_sub_1) is put back.
        If send_to_thw_name_from_JTAlert = "Yes" And OK_from_JTAlert = "OK" Then name_thw = name_from_JTAlert

        ' Builds fifteen CRLF-separated lines with no trailing CRLF: the callsign twice (the
        ' second upper-cased), then date, time, sent and received reports, frequency, mode, code,
        ' gl, qsl, name, QTH and both remarks.
        bbuf = thw_call + vbCrLf
        bbuf = bbuf + thw_call.ToUpper + vbCrLf
        bbuf = bbuf + ymd_thw + vbCrLf
        bbuf = bbuf + hhmm_thw + vbCrLf
        bbuf = bbuf + sent_thw + vbCrLf
        bbuf = bbuf + rcvd_thw + vbCrLf
        bbuf = bbuf + freq_thw + vbCrLf
        bbuf = bbuf + mode_thw + vbCrLf
        bbuf = bbuf + code_thw + vbCrLf
        bbuf = bbuf + gl_thw + vbCrLf
        bbuf = bbuf + qsl_thw + vbCrLf
        bbuf = bbuf + name_thw + vbCrLf
        bbuf = bbuf + qth_thw + vbCrLf
        bbuf = bbuf + rmks1_thw + vbCrLf
        bbuf = bbuf + rmks2_thw
    End Sub

    Private Sub send_to_THW_sub_to_JA_2()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Module Send_to_THW : Private Sub send_to_THW_sub_to_JA_2()")
        End If
        ' An empty code gets 500A and also has its QTH cleared, so the next check sets the QTH to
        ' Japan. For example, an empty code with QTH Tokyo leaves as code 500A and QTH Japan. A
        ' non-empty code keeps its QTH, or gets Japan if that QTH is blank.
        If Trim(code_thw) = "" Then
            code_thw = "500A"
            qth_thw = ""
        End If

        If Trim(qth_thw) = "" Then
            qth_thw = "Japan"
        End If

        set_thw_to_bbuf_sub()
    End Sub

    Private Sub send_to_THW_sub_to_DX()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Module Send_to_THW : Private Sub send_to_THW_sub_to_DX()")
        End If

        ' Command 30 is sent with 1 before the record is built and with 2 after it; building bbuf
        ' sends nothing, so the two messages reach THW back to back.
        THW_Not_search_DX_Entity()
        set_thw_to_bbuf_sub()
        THW_Do_search_DX_Entity()
    End Sub

    Private Sub THW_Not_search_DX_Entity()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Module Send_to_THW : Private Sub THW_Not_search_DX_Entity()")
        End If
        cmmd = 30  ' DBS_CMD_QUERY_DX_ENTITY
        cds.dwData = cmmd           ' dwdata にsend command を入れる
        cbuff = "1"                 ' lpdata にsend data(string)を入れる
        cds.cbData = 1
        cds.lpData = cbuff
        Hwnd2 = SendMessage(Hwnd1, WM_COPYDATA, Form1.Handle, cds)
    End Sub

    Private Sub THW_Do_search_DX_Entity()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Module Send_to_THW : Private Sub THW_Do_search_DX_Entity()")
        End If
        cmmd = 30 ' DBS_CMD_QUERY_DX_ENTITY
        cds.dwData = cmmd           ' dwdata にsend command を入れる
        cbuff = "2"                 ' lpdata にsend data(string)を入れる
        cds.cbData = 2
        cds.lpData = cbuff
        Hwnd2 = SendMessage(Hwnd1, WM_COPYDATA, Form1.Handle, cds)
    End Sub

    Private Sub send_to_THW_sub_3()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Module Send_to_THW : Private Sub send_to_THW_sub_3()")
        End If
        ' Same layout as the load command but with code 0xF, giving 0xB000F; it is sent with the
        ' full bbuf record.
        cmmd = &HF  ' DBS_CMD_CONFIM_DATA,
        cmmd = cmmd Or (1 << 16)    ' item[1:0:255:???:target]
        cmmd = cmmd Or (1 << 17)    ' item[1:1:255:???:start]
        cmmd = cmmd Or (1 << 19)    ' item[1:3:???:???:dbs]
        cds.dwData = cmmd           ' dwdata にsend command を入れる
        cbuff = bbuf                ' lpdata にsend data(string)を入れる
        send_str_Len = LenB(bbuf)
        cds.cbData = send_str_Len + 1
        cds.lpData = cbuff
        Hwnd2 = SendMessage(Hwnd1, WM_COPYDATA, Form1.Handle, cds)
        System.Threading.Thread.Sleep(300)
        System.Windows.Forms.Application.DoEvents()
        SetForegroundWindow(Hwnd2)                  ' 2022/09/02
    End Sub

    Private Sub send_to_THW_sub_4()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Module Send_to_THW : Private Sub send_to_THW_sub_4()")
        End If

        '''' dx_flag = ON ならば、Japan は Not Japan と申請する
        If ja_dx_chk = "ja" Then
            ' Only a Japan call with ja_dx_flag_zero set uses 0x1A and dx_thw 0. Every DX call and
            ' every other Japan call uses 0x19 and 8. In all cases the payload is the string 4.
            If ja_dx_flag_zero = "Yes" Then
                dx_thw = "0"
                cmmd = &H1A   ' DBS_CMD_SET_DX_ENTITY
            Else
                dx_thw = "8"
                cmmd = &H19   ' DBS_CMD_GET_DX_ENTITY
            End If
        Else
            dx_thw = "8"
            cmmd = &H19   ' DBS_CMD_GET_DX_ENTITY

        End If
        cds.dwData = cmmd           ' dwdata にsend command を入れる
        cbuff = "4"                 ' lpdata にsend data(string)を入れる
        cds.cbData = 2
        cds.lpData = cbuff
        Hwnd2 = SendMessage(Hwnd1, WM_COPYDATA, Form1.Handle, cds)
        System.Threading.Thread.Sleep(200)
        System.Windows.Forms.Application.DoEvents()

        '  THW log-in button をクリックしてから、THW のLogQSO ウィンドウから 、送る
        '+++++++++++++++++ 2022/08/09 追加 ++++++++++++++++++++++++++
        If HamlogHdb_auto_save_flag = "Yes" Then
            ' 0x12 with the same item flags gives 0xB0012. It sends bbuf a second time, and only
            ' when auto save is on.
            cmmd = &H12   ' DBS_CMD_SAVE_DATA, + DBS_SAVE_AS_APPEND
            cmmd = cmmd Or (1 << 16)    ' item[1:0:255:???:target]
            cmmd = cmmd Or (1 << 17)    ' item[1:1:255:???:start]
            cmmd = cmmd Or (1 << 19)    ' item[1:3:???:???:dbs]
            cds.dwData = cmmd           ' dwdata にsend command を入れる
            cbuff = bbuf                ' lpdata にsend data(string)を入れる
            send_str_Len = LenB(bbuf)
            cds.cbData = send_str_Len + 1
            cds.lpData = cbuff
            Hwnd2 = SendMessage(Hwnd1, WM_COPYDATA, Form1.Handle, cds)
            System.Threading.Thread.Sleep(200)
            System.Windows.Forms.Application.DoEvents()
            SetForegroundWindow(Hwnd2)                  ' 2022/09/02
        End If

        ' Releases the share taken by SetDbsShare(1) at the start of send_to_THW_sub.
        SetDbsShare(0)  ' THWsetDbsShare(0)とする
        ' Column 0 of the row before the last in DataGridView1 starts the summary line bbuf0. With
        ' fewer than two rows the index is negative and the lookup throws.
        bbuf1 = Form1.DataGridView1.Item(0, Form1.DataGridView1.Rows.Count - 2).Value
        bbuf0 = bbuf1 + " " + ymd_thw + " " + hhmm_thw + " " + thw_call + " " + freq_thw + " " + mode_thw

        ' Marks the send as done and re-enables Button1 on Form1.
        sent_LogQSO_to_THW_flag = 1
        Form1.Button1.Enabled = True
        ''    閉じる前にメッセージを保管しておく。
        msg_mae = msg

    End Sub

End Module
