Imports System.Net.Sockets
Imports System.Text

Module Module2

    ''' <summary>
    ''' JTDX の TCP 接続 (transfer_to_external_log = Yes) 一つ分。ServerThread が作り、
    ''' ReadWrite を専用スレッドで動かす。ＱＳＯ一件 (ADIF の &lt;EOR&gt; まで) を受ける度に
    ''' Timer2_Tick が読む値をセットし、最後に msg を書き替える。
    ''' </summary>
    Public Class ClientTcpIp
        Public intNo As Integer
        Public objSck As TcpClient
        Public objStm As NetworkStream

        Public Sub ReadWrite()
            Dim bytes(4095) As Byte
            Dim rec As String = ""
            Dim n, fp_eor As Integer
            Try
                Do
                    n = objStm.Read(bytes, 0, bytes.Length)
                    If n = 0 Then Exit Do
                    rec = rec & Encoding.Default.GetString(bytes, 0, n)
                    fp_eor = InStr(UCase(rec), "<EOR>")
                    Do While fp_eor > 0
                        set_tcp_qso_sub(Left(rec, fp_eor + 4))
                        rec = Mid(rec, fp_eor + 5)
                        fp_eor = InStr(UCase(rec), "<EOR>")
                    Loop
                Loop
            Catch ex As Exception
                'エラー処理省略
            End Try
            objSck.Close()
        End Sub

        Private Sub set_tcp_qso_sub(ByVal qso_adif As String)
            qso_adif = Trim(Replace(Replace(qso_adif, vbCr, ""), vbLf, " "))
            If InStr(qso_adif, "<") > 0 Then
                qso_adif = Mid(qso_adif, InStr(qso_adif, "<"))
            End If
            ' ADIF を call_adi などに読み込む
            adif_sub_str = qso_adif
            MSHV.read_mshv_sub_()
            last_qso_data_adif = qso_adif
            last_qso_data_csv = Left(ymd_adi, 4) & "-" & Mid(ymd_adi, 5, 2) & "-" & Mid(ymd_adi, 7, 2) & "," &
                Left(hhmm_adi, 2) & ":" & Mid(hhmm_adi, 3, 2) & "," & Trim(call_adi) & "," & Trim(gl_adi) & "," &
                Trim(freq_adi) & "," & Trim(mode_adi) & "," & Trim(sent_adi) & "," & Trim(rcvd_adi) & ",J"
            msg = qso_adif
        End Sub
    End Class

End Module
