''' <summary>
''' JTAlert が QRZ.com から取得した Name と QTH を JTAlert の lastqso.adi から読む。
''' 現在のコール (thw_call) の記録の時だけ OK_from_JTAlert = "OK" とする。
''' </summary>
Module get_from_JTAlert_QRZcom

    Public Sub get_from_JTAlert_QRZcom_sub()
        If error_log_flag = 1 Then PrintLine(fileNo40, "Module get_from_JTAlert_QRZcom : Public Sub get_from_JTAlert_QRZcom_sub()")

        Dim jtalert_call, jtalert_name, jtalert_qth, tag As String
        ' Cleared first, so an earlier OK never survives an early exit or a file with no matching
        ' record.
        OK_from_JTAlert = ""
        ' FindWindow returns 0 when no window of that class exists, which ends the lookup.
        If Hamlog.FindWindow("AutoIt v3 GUI", Nothing) <= 0 Then Exit Sub

        fileName4 = LocalApplicationData_path & "\HamApps\" & QRZcom_ID & "\logs\lastqso.adi"
        If System.IO.File.Exists(fileName4) = False Then Exit Sub

        For Each line As String In System.IO.File.ReadAllLines(fileName4, System.Text.Encoding.Default)
            ' Only a line that holds its own <EOR> is parsed, so a record split over lines is
            ' skipped. A later matching record overwrites an earlier one.
            If InStr(UCase(line), "<EOR>") > 0 Then
                jtalert_call = "" : jtalert_name = "" : jtalert_qth = ""
                ' <NAME:4>John のように < で区切り、> の前がタグ、後ろが値
                For Each item As String In line.Split("<"c)
                    If InStr(item, ">") > 0 Then
                        ' The tag keeps its length, e.g. QTH:5 for <QTH:5>Tokyo, so only the
                        ' prefix is compared and the length is ignored.
                        tag = UCase(Left(item, InStr(item, ">") - 1))
                        If Left(tag, 5) = "CALL:" Then jtalert_call = Trim(Mid(item, InStr(item, ">") + 1))
                        If Left(tag, 5) = "NAME:" Then jtalert_name = Trim(Mid(item, InStr(item, ">") + 1))
                        If Left(tag, 4) = "QTH:" Then jtalert_qth = Trim(Mid(item, InStr(item, ">") + 1))
                    End If
                Next
                ' The call match ignores case and surrounding spaces, but name and QTH keep their
                ' case, and an empty name or QTH still gives OK.
                If jtalert_call <> "" And UCase(jtalert_call) = UCase(Trim(thw_call)) Then
                    name_from_JTAlert = jtalert_name
                    qth_from_JTAlert = jtalert_qth
                    OK_from_JTAlert = "OK"
                End If
            End If
        Next
    End Sub

End Module
