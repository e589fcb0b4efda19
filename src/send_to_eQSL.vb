''' <summary>
''' Uploads the latest QSO record to eQSL. send_to_eQSL_sub writes an ADIF file whose header carries
''' the login, password and QTH nickname fields. When eQScc_QSLMSG is "Yes" it adds the QSL message
''' to the record, then posts the file, changing last_qso_data_adif along the way.
''' </summary>
Module send_to_eQSL

    Sub send_to_eQSL_sub()
        ' When error_log_flag is 1, both the entry into this routine and any upload error are
        ' written to the trace file fileNo40.
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "          Private Sub send_to_eQSL_sub()")
        End If
        Dim File2Send As String
        Dim welcome_code As String
        Dim call_id, call_pw, call_nn As String

        Dim WebUpLoadURL As String
        Dim ADIFFilePath As String = strPath & "send_to_eQSL.adi"
        WebUpLoadURL = "https://www.eqsl.cc/qslcard/importADIF.cfm?ADIFData=upload "
        Dim id_len As Integer = Len(login_id)
        Dim pw_len As Integer = Len(login_password)
        Dim nn_len As Integer = Len(qth_nickname)

        call_id = "<EQSL_USER:" + id_len.ToString + ">" + login_id    'Modified on Feb 25 2021
        call_pw = "<EQSL_PSWD:" + pw_len.ToString + ">" + login_password
        call_nn = "<APP_EQSL_QTH_NICKNAME:" + nn_len.ToString + ">" + qth_nickname
        welcome_code = call_id + call_pw + call_nn + " <eoh>" 'Modified on Feb 25 2021
        FileOpen(fileNo20, ADIFFilePath, OpenMode.Output)
        PrintLine(fileNo20, "<ADIF_VER:1>3")
        PrintLine(fileNo20, "ADIF Export from digi2thw.exe" + "   Version " + ver)
        PrintLine(fileNo20, welcome_code)
        If eQScc_QSLMSG = "Yes" Then
            ' Both case forms of the end tag are removed so that the message falls inside the
            ' record, ahead of a single new "<EOR>". This also rewrites the shared
            ' last_qso_data_adif.
            last_qso_data_adif = Replace(last_qso_data_adif, "<EOR>", "")
            last_qso_data_adif = Replace(last_qso_data_adif, "<eor>", "")
            QSLMSG_a = "<QSLMSG:" + Len(QSLMSG_str).ToString + ">" + QSLMSG_str
            last_qso_data_adif = last_qso_data_adif + QSLMSG_a + " <EOR>"
        End If
        PrintLine(fileNo20, last_qso_data_adif)
        FileClose(fileNo20)
        File2Send = call_id + call_pw + call_nn + last_qso_data_adif

        ' The header fields and the record are URL-encoded and added to the address after a space,
        ' alongside the file that is sent as the body.
        Dim adif_for_eQSL As String = System.Web.HttpUtility.UrlEncode(File2Send)
        Dim url As String = WebUpLoadURL + " " + adif_for_eQSL

        ' Times out after 30000 ms. A failed upload is written to the trace log, so the uploads
        ' after this one still run.
        Try
            My.Computer.Network.UploadFile(ADIFFilePath, url, login_id, login_password, False, 30000)
        Catch ex As Exception
            If error_log_flag = 1 Then PrintLine(fileNo40, "          " & ex.Message)
        End Try

    End Sub
End Module
