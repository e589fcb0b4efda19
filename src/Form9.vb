' Shows, for one callsign, which of 13 bands and three digital modes (FT8, FT4, JT65) have a
' logged contact, as a grid of marks. search9_csub scans digi2thw_log_tmp.csv, counts matching
' rows per band and mode in band_mode_ary, and writes one line per band to digi_wkd.csv.
' disp_qso_log_sub then reads that file back into the long-lived table TB9, which is bound to
' DataGridView9. The callsign sits in the shared search9_callsign, and Timer9 compares it with
' search9_callsign_mae, the last callsign searched, so a change made here or elsewhere reruns the
' search. Window position and size round-trip through digi2thw_Form9_posi.ini.
Option Explicit On

Imports System.IO

Public Class Form9
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TB9 lives as long as the form: its columns are added once, and its rows are cleared on each
    ''' display.
    ''' </summary>
    Dim DS9 As DataSet = New DataSet
    Dim TB9 As DataTable = DS9.Tables.Add()
    ''' <summary>
    ''' Holds a count per band row (0–12) and mode column (0 FT8, 1 FT4, 2 JT65), kept as strings
    ''' and converted implicitly when added to or compared. The shown loops never touch row 13 or
    ''' column 3.
    ''' </summary>
    Dim band_mode_ary(13, 4) As String
    Dim band_fp As Integer
    Dim mode_fp As Integer
    Dim mode_ft8 As String
    Dim mode_ft4 As String
    Dim mode_jt65 As String

    ''' <summary>
    ''' Holds the row labels. The index must match the band_fp chosen by the Select Case ranges in
    ''' search9_csub, so the two lists have to stay in the same order.
    ''' </summary>
    Dim aband_ary(13) As String
    Dim aband_mode_ary(13) As String
    Dim aband_mode_ary_fp(13) As String
    ''' <summary>
    ''' Filled with mode names at load, but search9_csub overwrites each entry with "*" or "" as
    ''' per-cell scratch.
    ''' </summary>
    Dim amode_ary(3) As String
    ''' <summary>
    ''' Counts the displays so far. While it is 0, TB9 has no columns yet.
    ''' </summary>
    Dim diasp_flag As Integer

    Dim atmp As String
    Dim btmp As String
    Dim abuf As String
    Dim abuf2 As String
    Dim amode As String
    Dim aband As String
    Dim cband As String
    Dim afp As Integer
    Dim amode_ft8_fp As Integer
    Dim amode_ft4_fp As Integer
    Dim amode_jt65_fp As Integer

    Private Sub Form9_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  Private Sub Form9_Load()")
        End If

        ' The stored position is applied only when the ini file exists; otherwise the designer
        ' position stays. Val turns a missing or non-numeric value into 0.
        If System.IO.File.Exists(strPath & "digi2thw_Form9_posi.ini") Then
            Call load_posi_Form9()
            Me.Top = Val(Form9_Top)
            Me.Left = Val(Form9_Left)
            Me.Height = Val(Form9_Height)
            Me.Width = Val(Form9_Width)
        End If

        Me.Text = " バンド・モード別状況"
        ' The flag stays 1 while the form is open. Both close paths reset it, and
        ' DispToolStripMenuItem_Click checks it.
        Form9_disp_flag = 1

        aband_ary(0) = "1.9"
        aband_ary(1) = "3.5"
        aband_ary(2) = "7"
        aband_ary(3) = "10"
        aband_ary(4) = "14"
        aband_ary(5) = "18"
        aband_ary(6) = "21"
        aband_ary(7) = "24"
        aband_ary(8) = "28"
        aband_ary(9) = "50"
        aband_ary(10) = "145"
        aband_ary(11) = "430"
        aband_ary(12) = "1200"

        amode_ary(0) = "FT8"
        amode_ary(1) = "FT4"
        amode_ary(2) = "JT65"

        For i As Integer = 0 To 12
            aband_mode_ary(i) = aband_ary(i) & ",,,"
            aband_mode_ary_fp(i) = aband_ary(i) & ",,,"
        Next
        diasp_flag = 0

        TextBox1.Focus()
        ' Polling for outside callsign changes starts only if Form1_disp_flag is 1 when this form
        ' loads.
        If Form1_disp_flag = 1 Then
            Timer9.Interval = 500
            Timer9.Enabled = True
        End If
        ' A callsign already set elsewhere is searched at once instead of waiting for a tick or
        ' Enter.
        If Trim(search9_callsign) <> "" Then
            TextBox1.Text = search9_callsign
            TextBox1.Select(TextBox1.Text.Length, 0)
            Call search9_csub()
        End If
    End Sub

    Private Sub DGVClear(ByVal dgv As DataGridView)

        ' 既定の書式は新しい DataGridView のもの (Mono は Nothing を既定に戻さず描画できない)
        Dim dflt As New DataGridView
        With dgv
            ' A grid with no rows is left as it is. Otherwise columns, binding and styles are
            ' reset so the next bind starts from a fresh grid's defaults.
            If .Rows.Count > 0 Then
                .Columns.Clear()
                .DataSource = Nothing
                .DefaultCellStyle = dflt.DefaultCellStyle
                .RowHeadersDefaultCellStyle = dflt.RowHeadersDefaultCellStyle
                .RowHeadersVisible = True
                .RowTemplate.Height = 21
                .ColumnHeadersDefaultCellStyle = dflt.ColumnHeadersDefaultCellStyle
                .ColumnHeadersVisible = True
                .ColumnHeadersHeight = 23
                .TopLeftHeaderCell = dflt.TopLeftHeaderCell
                .AlternatingRowsDefaultCellStyle = dflt.AlternatingRowsDefaultCellStyle
                .AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.Single
                .GridColor = SystemColors.ControlDark
                .Refresh()
            End If
        End With

    End Sub

    Private Sub disp_qso_log_sub()

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "")
            PrintLine(fileNo40, "Private Sub disp_qso_log_sub()")
        End If

        ' The grid stays hidden while it is unbound and rebound, so the half-built state is never
        ' drawn.
        DataGridView9.Visible = False
        DataGridView9.DefaultCellStyle.Font = New Font("MSゴシック", 9)
        Call DGVClear(DataGridView9)
        DataGridView9.Columns.Clear()
        DataGridView9.DataSource = Nothing
        DataGridView9.Refresh()
        ' These are the pixel widths for Band, FT8, FT4 and JT65, converted implicitly from
        ' strings when assigned.
        Dim GwidF() As String = {90, 50, 50, 50}

        ' A DataTable refuses a second column with the same name, so the columns are added only on
        ' the first display and reused afterwards.
        If diasp_flag = 0 Then
            TB9.Columns.Add(" Band", System.Type.GetType("System.String"))
            TB9.Columns.Add("FT8", System.Type.GetType("System.String"))
            TB9.Columns.Add("FT4", System.Type.GetType("System.String"))
            TB9.Columns.Add("JT65", System.Type.GetType("System.String"))
        End If

        DataGridView9.RowHeadersVisible = False

        fileName4 = strPath & "digi_wkd.csv"
        If System.IO.File.Exists(fileName4) Then
            fpp = 0
            ' Clears the rows but keeps the columns.
            TB9.Clear()
            Dim dataArrays(3) As String

            Dim sr As New StreamReader(fileName4, System.Text.Encoding.Default)
            While sr.Peek() <> -1
                atmp = sr.ReadLine()
                If error_log_flag = 1 Then
                    If InStr(atmp, ",") = 0 Then
                        PrintLine(fileNo40, "    この行には , が含まれていません。")
                    End If
                End If

                Dim delimiter As String() = {","}
                ' Each line needs at least four fields, and search9_csub always writes exactly
                ' four.
                Dim dataArray() As String = atmp.Split(delimiter, StringSplitOptions.None)

                dataArrays(0) = StrConv(" " & dataArray(0), VbStrConv.Wide)
                dataArrays(1) = StrConv(" " & dataArray(1), VbStrConv.Wide)
                dataArrays(2) = StrConv(" " & dataArray(2), VbStrConv.Wide)
                dataArrays(3) = StrConv(" " & dataArray(3), VbStrConv.Wide)

                TB9.Rows.Add(dataArrays)
            End While
            sr.Close()

            DataGridView9.DataSource = TB9
            For i As Integer = 0 To 3
                DataGridView9.Columns(i).Width = GwidF(i)
            Next
        End If
        DataGridView9.Visible = True
        ' Once this is non-zero, later calls skip adding columns.
        diasp_flag = diasp_flag + 1
        TextBox1.Focus()

    End Sub

    ''' <summary>
    ''' Reads lines such as "Form9_Top=120" written by save_posi_Form9. Keys are found by substring,
    ''' so order does not matter, unknown lines are ignored, and a repeated key keeps its last
    ''' value.
    ''' </summary>
    Private Sub load_posi_Form9()

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  Private Sub load_posi_Form9()")
        End If

        fileName5 = strPath & "digi2thw_Form9_posi.ini"
        FileOpen(fileNo5, fileName5, OpenMode.Input)

        Do Until EOF(fileNo5)
            Input(fileNo5, tmp)
            If InStr(tmp, "Form9_Top=") > 0 Then
                Form9_Top = Replace$(tmp, "Form9_Top=", "")
            End If
            If InStr(tmp, "Form9_Left=") > 0 Then
                Form9_Left = Replace$(tmp, "Form9_Left=", "")
            End If
            If InStr(tmp, "Form9_Height=") > 0 Then
                Form9_Height = Replace$(tmp, "Form9_Height=", "")
            End If
            If InStr(tmp, "Form9_Width=") > 0 Then
                Form9_Width = Replace$(tmp, "Form9_Width=", "")
            End If
        Loop

        FileClose(fileNo5)

    End Sub

    ''' <summary>
    ''' Output mode truncates the ini file, and the four key=value lines written here are the ones
    ''' load_posi_Form9 parses.
    ''' </summary>
    Private Sub save_posi_Form9()

        If error_log_flag = 1 Then
        End If

        Form9_Top = Me.Top.ToString
        Form9_Left = Me.Left.ToString
        Form9_Height = Me.Height.ToString
        Form9_Width = Me.Width.ToString

        fileName5 = strPath & "digi2thw_Form9_posi.ini"

        FileOpen(fileNo5, fileName5, OpenMode.Output)

        PrintLine(fileNo5, "Form9_Top=" & Form9_Top)
        PrintLine(fileNo5, "Form9_Left=" & Form9_Left)
        PrintLine(fileNo5, "Form9_Height=" & Form9_Height)
        PrintLine(fileNo5, "Form9_Width=" & Form9_Width)
        FileClose(fileNo5)

    End Sub

    ''' <summary>
    ''' While Timer9 runs, each edit makes search9_callsign differ from search9_callsign_mae, so
    ''' Timer1_Tick runs the search within about 500 ms even without Enter.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.TextChanged
        search9_callsign = TextBox1.Text
    End Sub

    ''' <summary>
    ''' The old digi_wkd.csv is removed and reopened for output before the log file is checked. If
    ''' the log is missing, an empty digi_wkd.csv is left behind and the grid is not redisplayed.
    ''' </summary>
    Private Sub search9_csub()

        Call DGVClear(DataGridView9)

        Dim tmp_file_name As String = strPath & "digi_wkd.csv"
        If System.IO.File.Exists(tmp_file_name) Then
            Dim delfile As IO.FileInfo = New IO.FileInfo(tmp_file_name)
            delfile.Delete()
        End If

        ' Resets the counts for all 13 bands × 3 modes before the scan.
        For i As Integer = 0 To 12
            For k As Integer = 0 To 2
                band_mode_ary(i, k) = 0
            Next
        Next

        fileName5 = strPath & "digi_wkd.csv"
        FileOpen(fileNo5, fileName5, OpenMode.Output)

        fileName4 = strPath & "digi2thw_log_tmp.csv"

        If System.IO.File.Exists(fileName4) Then
            Dim sr As New StreamReader(fileName4, System.Text.Encoding.Default)
            While sr.Peek() <> -1
                atmp = sr.ReadLine()
                Dim delimiter As String() = {","}
                Dim dataArray() As String = atmp.Split(delimiter, StringSplitOptions.None)
                ' Matches field 2 as an exact, case-sensitive string; field 4 gives the band and
                ' field 5 the mode. A matching line needs at least six fields.
                If search9_callsign = dataArray(2) Then
                    aband = dataArray(4)
                    amode = dataArray(5)
                    ' Select Case True takes the first case whose condition holds. For example,
                    ' "7.074" gives Val 7.074 and band_fp 2, which is the "7" row. The "145" row
                    ' covers 144–146 and the "1200" row covers 1260–1300. Empty or non-numeric
                    ' text gives Val 0 and falls to Case Else.
                    Select Case True
                        Case 1 <= Val(aband) And Val(aband) <= 2
                            band_fp = 0
                        Case 3.5 <= Val(aband) And Val(aband) <= 4
                            band_fp = 1
                        Case 7 <= Val(aband) And Val(aband) <= 7.2
                            band_fp = 2
                        Case 10 <= Val(aband) And Val(aband) <= 10.2
                            band_fp = 3
                        Case 14 <= Val(aband) And Val(aband) <= 14.4
                            band_fp = 4
                        Case 18 <= Val(aband) And Val(aband) <= 18.2
                            band_fp = 5
                        Case 21 <= Val(aband) And Val(aband) <= 21.5
                            band_fp = 6
                        Case 24 <= Val(aband) And Val(aband) <= 25
                            band_fp = 7
                        Case 28 <= Val(aband) And Val(aband) <= 29.7
                            band_fp = 8
                        Case 50 <= Val(aband) And Val(aband) <= 54
                            band_fp = 9
                        Case 144 <= Val(aband) And Val(aband) <= 146
                            band_fp = 10
                        Case 430 <= Val(aband) And Val(aband) <= 440
                            band_fp = 11
                        Case 1260 <= Val(aband) And Val(aband) <= 1300
                            band_fp = 12
                        Case Else
                            ' A band that the table has no row for is not marked.
                            Continue While
                    End Select

                    ' The mode must match exactly, in upper case. Any other mode skips the line
                    ' without counting.
                    Select Case amode
                        Case "FT8"
                            mode_fp = 0
                        Case "FT4"
                            mode_fp = 1
                        Case "JT65"
                            mode_fp = 2
                        Case Else
                            Continue While
                    End Select
                    ' The string cell plus 1 adds numerically through implicit conversion, so "1"
                    ' becomes 2.
                    band_mode_ary(band_fp, mode_fp) = band_mode_ary(band_fp, mode_fp) + 1
                End If
            End While
            sr.Close()

            ' Only presence matters: a count above 0 gives "*". For example, two FT8 contacts on
            ' 14 and nothing else give the line "14,*,,".
            For j As Integer = 0 To 12
                abuf = ""
                For k As Integer = 0 To 2
                    If band_mode_ary(j, k) > 0 Then
                        amode_ary(k) = "*"
                    Else
                        amode_ary(k) = ""
                    End If
                    abuf = abuf & "," & amode_ary(k)
                Next
                PrintLine(fileNo5, aband_ary(j) & abuf)
            Next
            FileClose(fileNo5)

            ' Recording the callsign before display makes Timer1_Tick see no change, so it does
            ' not repeat the same search.
            search9_callsign_mae = search9_callsign
            Call disp_qso_log_sub()

            TextBox1.Focus()
        Else
            FileClose(fileNo5)
        End If

    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        ' Enter searches directly, which also works when Timer9 was never enabled.
        If e.KeyChar = vbCr Then
            Call search9_csub()
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Emptying the text sets search9_callsign to "" through TextChanged. While the timer runs,
        ' it then searches for an empty callsign and redraws every band unmarked, unless some log
        ' line has an empty field 2.
        TextBox1.Text = ""
        TextBox1.Focus()
        Call DGVClear(DataGridView9)
        TB9.Clear()
    End Sub

    Private Sub Form9_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' Keeps the grid 60 px from the top and 30 px narrower and 100 px shorter than the form.
        With Me.DataGridView9
            .Top = 60
            .Width = Me.Width - 30
            .Height = Me.Height - 100
        End With

    End Sub

    Private Sub BackToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackToolStripMenuItem.Click

        ' Close raises Form9_FormClosing, which saves the position again with the same values.
        Form9_Top = Me.Top
        Form9_Left = Me.Left
        Form9_Height = Me.Height
        Form9_Width = Me.Width

        Call save_posi_Form9()

        Form9_disp_flag = 0
        Timer9.Enabled = False

        Me.Hide()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs on every close, including the title-bar button, so the position is saved and the flag
    ''' and timer reset on that path too.
    ''' </summary>
    Private Sub Form9_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Form9_Top = Me.Top
        Form9_Left = Me.Left
        Form9_Height = Me.Height
        Form9_Width = Me.Width

        Call save_posi_Form9()

        Form9_disp_flag = 0
        Timer9.Enabled = False

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer9.Tick

        ' Setting TextBox1.Text raises TextChanged, which writes the same value back, so the next
        ' tick sees no new change. search10_callsign is kept in step as well.
        If search9_callsign <> search9_callsign_mae Then
            TextBox1.Text = search9_callsign
            TextBox1.Select(TextBox1.Text.Length, 0)
            search10_callsign = search9_callsign
            Call search9_csub()
        End If

    End Sub

    Public Class dgvRowHeaderCell
        Inherits DataGridViewRowHeaderCell

        ''' <summary>
        ''' Not inverts the flag bits, so every part except the content background is painted.
        ''' </summary>
        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, Not DataGridViewPaintParts.ContentBackground)
        End Sub
    End Class
    Public Class dgvColumnHeaderCell
        Inherits DataGridViewColumnHeaderCell

        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, Not DataGridViewPaintParts.ContentBackground)
        End Sub
    End Class

    Private Sub DispToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DispToolStripMenuItem.Click

        ' Form10 is shown modally with this form's timer stopped. After it closes this form is
        ' closed too, so the next search shows a new one.
        If Form9_disp_flag > 0 Then
            ' The current callsign is copied into search10_callsign before Form10 is created.
            search10_callsign = search9_callsign
            Timer9.Enabled = False

            Dim frmSub10 As Form10

            frmSub10 = New Form10()
            frmSub10.ShowDialog(Me)
            frmSub10.Dispose()
            Me.Close()
        End If

    End Sub

End Class
