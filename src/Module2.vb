Imports System.Net.Sockets
Imports System.Text

Module Module2

    ''' <summary>
    ''' JTDX の TCP 接続 (transfer_to_external_log = Yes) 一つ分。ServerThread が作り、
    ''' ReadWrite を専用スレッドで動かす。ＱＳＯ一件 (ADIF の &lt;EOR&gt; まで) を受ける度に
    ''' Timer2_Tick が読む値をセットし、最後に msg を書き替える。
    ''' </summary>
    Public Class ClientTcpIp
        ''' <summary>
        ''' objSck and objStm must both be set before ReadWrite runs.
        ''' </summary>
        Public intNo As Integer
        Public objSck As TcpClient
        Public objStm As NetworkStream

        ''' <summary>
        ''' Reads up to 4096 bytes at a time and keeps any text after the last &lt;EOR&gt; for the
        ''' next read. Read returns 0 when the peer closes, which ends the loop.
        ''' </summary>
        Public Sub ReadWrite()
            Dim bytes(4095) As Byte
            Dim rec As String = ""
            Dim n, fp_eor As Integer
            ' Any exception ends the loop silently; the socket is closed below in either case.
            Try
                Do
                    n = objStm.Read(bytes, 0, bytes.Length)
                    If n = 0 Then Exit Do
                    rec = rec & Encoding.Default.GetString(bytes, 0, n)
                    fp_eor = InStr(UCase(rec), "<EOR>")
                    Do While fp_eor > 0
                        ' fp_eor is the 1-based start of <EOR>: for rec x<EOR>y, fp_eor is 2, Left
                        ' takes x<EOR> and Mid keeps y.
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
            Dim ymd, hhmm, mode As String
            ' CR is removed and LF becomes a space, then anything before the first tag is dropped.
            qso_adif = Trim(Replace(Replace(qso_adif, vbCr, ""), vbLf, " "))
            If InStr(qso_adif, "<") > 0 Then
                qso_adif = Mid(qso_adif, InStr(qso_adif, "<"))
            End If
            ' ログファイルから読む時 (read_adif_sub) と同じく、_off と submode があればそちらを使う。
            ' このスレッドでは fileNo40 に書けないので read_adif_sub は呼ばない。
            ymd = adif_item(qso_adif, "qso_date_off")
            If ymd = "" Then ymd = adif_item(qso_adif, "qso_date")
            hhmm = adif_item(qso_adif, "time_off")
            If hhmm = "" Then hhmm = adif_item(qso_adif, "time_on")
            mode = adif_item(qso_adif, "submode")
            If mode = "" Then mode = adif_item(qso_adif, "mode")
            ' msg is assigned last, so the ADIF and CSV values are already in place when its
            ' change is seen.
            last_qso_data_adif = qso_adif
            ' Date YYYYMMDD becomes YYYY-MM-DD, and the time keeps only hours and minutes, so
            ' time_off 123456 gives 12:34. The fixed J ends every line.
            last_qso_data_csv = Left(ymd, 4) & "-" & Mid(ymd, 5, 2) & "-" & Mid(ymd, 7, 2) & "," &
                Left(hhmm, 2) & ":" & Mid(hhmm, 3, 2) & "," & adif_item(qso_adif, "call") & "," & adif_item(qso_adif, "gridsquare") & "," &
                adif_item(qso_adif, "freq") & "," & mode & "," & adif_item(qso_adif, "rst_sent") & "," & adif_item(qso_adif, "rst_rcvd") & ",J"
            ' Timer2_Tick は msg が変わった時に処理する
            msg = qso_adif
        End Sub

        Private Function adif_item(ByVal qso_adif As String, ByVal name As String) As String
            ' The colon after the name keeps qso_date from matching qso_date_off. The length is
            ' ignored, and the value runs to the next <, trimmed and uppercased, or is empty when
            ' absent.
            Dim m As RegularExpressions.Match = RegularExpressions.Regex.Match(qso_adif, "<" & name & ":\d+[^>]*>([^<]*)", RegularExpressions.RegexOptions.IgnoreCase)
            Return UCase(Trim(m.Groups(1).Value))
        End Function
    End Class

End Module
