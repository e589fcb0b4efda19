Imports System.IO

''' <summary>
''' Form9 の [ 表示 ] から開く。search10_callsign の交信を digi2thw_log_tmp.csv
''' (date, time, call, grid, freq, mode, sent, rcvd) から一覧にする。
''' </summary>
Public Class Form10

    ''' <summary>
    ''' Restores the saved size and position first, then marks the form as shown and records in
    ''' search10_callsign_mae the callsign this list was built for. Form10_disp_flag goes back to 0
    ''' in Form10_FormClosing.
    ''' </summary>
    Private Sub Form10_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  Private Sub Form10_Load()")
        End If
        If File.Exists(strPath & "digi2thw_Form10_posi.ini") Then
            load_posi_Form10()
            ' Val turns empty or non-numeric text into 0, and a key absent from the file leaves
            ' its global at the value it already had.
            Me.Top = Val(Form10_Top)
            Me.Left = Val(Form10_Left)
            Me.Height = Val(Form10_Height)
            Me.Width = Val(Form10_Width)
        End If
        Form10_disp_flag = 1
        search10_callsign_mae = search10_callsign
        Me.Text = " ＱＳＯ一覧 : " & search10_callsign

        Dim TB10 As New DataTable
        ' Every column is String, so sorting in the grid compares text, not numbers or times.
        For Each column As String In {"Date", "Time", "Callsign", "Grid", "Freq", "Mode", "His", "My"}
            TB10.Columns.Add(column, GetType(String))
        Next
        fileName4 = strPath & "digi2thw_log_tmp.csv"
        If File.Exists(fileName4) Then
            For Each line As String In File.ReadAllLines(fileName4, System.Text.Encoding.Default)
                ' Form9 と同じく、コールサインは大文字小文字まで一致したものだけ
                Dim item() As String = line.Split(","c)
                ' The callsign field is not trimmed, so a stored value with a leading or trailing
                ' space never matches.
                If item.Length >= 8 AndAlso item(2) = search10_callsign Then
                    TB10.Rows.Add(item(0), item(1), item(2), item(3), item(4), item(5), item(6), item(7))
                End If
            Next
        End If
        DataGridView10.DataSource = TB10
    End Sub

    Private Sub BackToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BackToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, including the Back menu, so the geometry file is rewritten each time.
    ''' </summary>
    Private Sub Form10_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        save_posi_Form10()
        Form10_disp_flag = 0
    End Sub

    Private Sub load_posi_Form10()
        fileName5 = strPath & "digi2thw_Form10_posi.ini"
        ' fileNo5 and fileName5 are shared with the other forms' position code, so the file must
        ' be closed before that number is used again. Input reads one comma- or line-delimited
        ' field at a time.
        FileOpen(fileNo5, fileName5, OpenMode.Input)
        Do Until EOF(fileNo5)
            Input(fileNo5, tmp)
            If InStr(tmp, "Form10_Top=") > 0 Then
                Form10_Top = Replace(tmp, "Form10_Top=", "")
            End If
            If InStr(tmp, "Form10_Left=") > 0 Then
                Form10_Left = Replace(tmp, "Form10_Left=", "")
            End If
            If InStr(tmp, "Form10_Height=") > 0 Then
                Form10_Height = Replace(tmp, "Form10_Height=", "")
            End If
            If InStr(tmp, "Form10_Width=") > 0 Then
                Form10_Width = Replace(tmp, "Form10_Width=", "")
            End If
        Loop
        FileClose(fileNo5)
    End Sub

    Private Sub save_posi_Form10()
        Form10_Top = Me.Top.ToString
        Form10_Left = Me.Left.ToString
        Form10_Height = Me.Height.ToString
        Form10_Width = Me.Width.ToString
        fileName5 = strPath & "digi2thw_Form10_posi.ini"
        FileOpen(fileNo5, fileName5, OpenMode.Output)
        PrintLine(fileNo5, "Form10_Top=" & Form10_Top)
        PrintLine(fileNo5, "Form10_Left=" & Form10_Left)
        PrintLine(fileNo5, "Form10_Height=" & Form10_Height)
        PrintLine(fileNo5, "Form10_Width=" & Form10_Width)
        FileClose(fileNo5)
    End Sub

End Class
