''' <summary>
''' Loads a fixed-width text file, whose columns are counted in Shift_JIS bytes, into five parallel
''' Lists, and looks up a callsign in them. Both readers clear the Lists first, so a reload replaces
''' the old rows rather than appending to them, and each line becomes one index in all five Lists.
''' search_text_data_V_sub then finds search_callsign in the call List and copies that row into the
''' single-value fields and get_code.
''' </summary>
Module Module8

    Public text_data_V_path, text_data_W_path As String
    Public name_text_data_V, jcc_text_data_V, qth_text_data_V, rmks_text_data_V As String
    Public text_data_V_ary_rec As Integer = 0
    Public text_data_W_ary_rec As Integer = 0
    Public text_data_V_call_ary As New List(Of String)
    Public text_data_V_name_ary As New List(Of String)
    Public text_data_V_jcc_ary As New List(Of String)
    Public text_data_V_qth_ary As New List(Of String)
    Public text_data_V_rmks_ary As New List(Of String)
    Public text_data_W_name_ary As New List(Of String)
    Public text_data_W_jcc_ary As New List(Of String)
    Public text_data_W_qth_ary As New List(Of String)
    Public text_data_W_rmks_ary As New List(Of String)
    Public text_data_V_use_flag As String

    Public Sub read_text_data_V_sub()

        text_data_V_call_ary.Clear()
        text_data_V_name_ary.Clear()
        text_data_V_jcc_ary.Clear()
        text_data_V_qth_ary.Clear()
        text_data_V_rmks_ary.Clear()

        Dim Reader As New System.IO.StreamReader(
          text_data_V_path, System.Text.Encoding.Default)

        Do Until Reader.Peek() = -1

            tmp = Reader.ReadLine()

            tmp1 = MidB((tmp), 2, 6)
            tmp2 = MidB((tmp), 8, 12)
            tmp3 = MidB((tmp), 20, 6)
            tmp4 = MidB((tmp), 26, 28)
            tmp5 = MidB((tmp), 54, 54)

            ' Columns are 1-based byte positions: call 2-7, name 8-19, jcc 20-25, qth 26-53 and
            ' rmks 54-107; byte 1 is never read.
            text_data_V_call_ary.Add(Trim(MidB((tmp), 2, 6)))
            text_data_V_name_ary.Add(Trim(MidB((tmp), 8, 12)))
            text_data_V_jcc_ary.Add(Trim(MidB((tmp), 20, 6)))
            text_data_V_qth_ary.Add(Trim(MidB((tmp), 26, 28)))
            text_data_V_rmks_ary.Add(Trim(MidB((tmp), 54, 54)))

        Loop

        Reader.Close()

    End Sub

    Public Sub read_text_data_V_sub_()

        text_data_V_call_ary.Clear()
        text_data_V_name_ary.Clear()
        text_data_V_jcc_ary.Clear()
        text_data_V_qth_ary.Clear()
        text_data_V_rmks_ary.Clear()

        ' Besides loading from a fixed path, this variant writes one fixed line to
        ' text_data_V_0.txt in strPath.
        FileOpen(fileNo1, strPath & "text_data_V_0.txt", OpenMode.Output)

        PrintLine(fileNo1, "Private Sub Form1_Load()")

        text_data_V_path = "D:\digi2thw\text_data_V.txt"

        Dim Reader As New System.IO.StreamReader(
          text_data_V_path, System.Text.Encoding.Default)

        Do Until Reader.Peek() = -1

            tmp = Reader.ReadLine()

            text_data_V_call_ary.Add(Trim(MidB((tmp), 2, 6)))
            text_data_V_name_ary.Add(Trim(MidB((tmp), 8, 12)))
            text_data_V_jcc_ary.Add(Trim(MidB((tmp), 20, 6)))
            text_data_V_qth_ary.Add(Trim(MidB((tmp), 26, 28)))
            text_data_V_rmks_ary.Add(Trim(MidB((tmp), 54, 54)))

        Loop

        Reader.Close()

        FileClose(fileNo1)

    End Sub

    ''' <summary>
    ''' Returns length bytes starting at 1-based byte start of the Shift_JIS encoding of value.
    ''' Padding to start + length characters guarantees at least that many bytes, since each
    ''' character encodes to one or more bytes, so a short line yields trailing spaces instead of an
    ''' exception. Example: "AB" with start 2 and length 3 is padded to five characters and returns
    ''' "B" followed by two spaces.
    ''' </summary>
    Public Function MidB(ByVal value As String,
            ByVal start As Integer,
            ByVal length As Integer) As String

        Dim sjis As System.Text.Encoding =
            System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim bytesAry As Byte() = sjis.GetBytes(value.PadRight(start + length))
        Return sjis.GetString(bytesAry, start - 1, length)
    End Function

    Public Sub search_text_data_V_sub()

        ' IndexOf needs an exact, case-sensitive match, and the first of any duplicates wins. When
        ' it returns -1, the output fields keep their previous values.
        index1 = text_data_V_call_ary.IndexOf(search_callsign)

        If index1 >= 0 Then

            name_text_data_V = text_data_V_name_ary(index1)
            jcc_text_data_V = text_data_V_jcc_ary(index1)
            qth_text_data_V = text_data_V_qth_ary(index1)
            rmks_text_data_V = text_data_V_rmks_ary(index1)
            get_code = jcc_text_data_V

        End If

    End Sub

End Module
