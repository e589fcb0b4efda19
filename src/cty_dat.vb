''' <summary>
''' Loads the cty.dat prefix table and a companion master file into shared lists, then resolves one
''' callsign to a code and a name using those lists. read_cty_dat_sub must run first: it splits
''' cty.dat into records, puts each record's items into an exact-callsign list or one of six lists
''' keyed by prefix length (each paired with a parallel entity list), and loads the master file into
''' four parallel lists. get_THW_code_and_qth_sub then reads thw_call and tries an exact-callsign
''' match; failing that, it strips portable suffixes and runs a longest-prefix search. It maps the
''' resulting entity through the master lists into get_code, entity_name and get_qth. Every stage
''' that throws shows a message tagged with its method and stage, then calls Application.Exit.
''' </summary>
Module cty_dat
    Private cty_dat_tmp As String
    ''' <summary>
    ''' The Split result replaces this array as a whole, so its declared size of 501 does not cap
    ''' the number of records.
    ''' </summary>
    Private cty_dat_tmp_ary(500) As String

    Sub read_cty_dat_sub()

        Try
            fileName10 = strPath & "cty.dat"
            Dim objReader As New System.IO.StreamReader(fileName10, System.Text.Encoding.Default)
            cty_dat_tmp = ""
            ' ReadLine already strips line endings, so lines are joined with no separator. A
            ' record spread over several lines becomes one string, and records are then separated
            ' only by their ';' terminators.
            Do Until objReader.Peek = -1
                tmp = objReader.ReadLine
                cty_dat_tmp = cty_dat_tmp & Replace(tmp, vbCrLf, "")
            Loop
            objReader.Close()
            FileClose(fileNo11)

        Catch ex As Exception
            MessageBox.Show("read_cty_dat_sub_1" & vbCrLf & ex.Message)
            ' Application.Exit does not stop this method, so execution carries on into the next
            ' Try with whatever cty_dat_tmp holds.
            Application.Exit()
        End Try

        Try
            ' Each element is one record. The text after the last ';' becomes a final element,
            ' usually empty.
            Dim cty As String() = cty_dat_tmp.Split({";"c}, StringSplitOptions.None)
            cty_dat_tmp_ary = cty
        Catch ex As Exception
            MessageBox.Show("read_cty_dat_sub_2" & vbCrLf & ex.Message)
            Application.Exit()
        End Try

        '**********************************************************************************************
        '「*」が記載されていた場合（ユニークなコールの指定なので、疑似コールを記載が必要か？）
        Try
            fp = 0
            ffp5 = 0
            ' The loop stops one short of the upper bound, so that trailing element is never
            ' parsed. A record with fewer than nine ':' fields makes index 8 throw, which ends
            ' loading through the catch.
            For i As Integer = 0 To cty_dat_tmp_ary.GetUpperBound(0) - 1

                Dim array_line As String = cty_dat_tmp_ary(i)
                ' 「:」で分割して配列に格納する
                Dim cty_and_prefix As String() = array_line.Split(New Char() {":"c})
                entity_name = cty_and_prefix(0)
                ' Field 7 is the entity key used by both lookups. It is trimmed because the joined
                ' text keeps the spacing around ':'.
                entity = cty_and_prefix(7)
                entity = Trim(cty_and_prefix(7))

                ' Field 8 is the comma-separated list of prefixes and callsigns. It still carries
                ' the indentation of its continuation lines, hence the Trim on each item.
                Dim tmp_prefix As String = cty_and_prefix(8)
                ' 「,」で分割して配列に格納する
                Dim tmp_prefix_tmp As String()
                tmp_prefix_tmp = tmp_prefix.Split(New Char() {","c})

                For j As Integer = tmp_prefix_tmp.GetLowerBound(0) To tmp_prefix_tmp.GetUpperBound(0)

                    buf = Trim(tmp_prefix_tmp(j))
                    ' Each item is cut before its first '(' or '[', whichever comes first. For
                    ' example, 'JA1(25)[45]' gives fp1=4 and fp2=8 and keeps 'JA1'. fp1 and fp2
                    ' are not recomputed after a cut, but the four branches below are mutually
                    ' exclusive, so only one cut happens.
                    fp1 = InStr(buf, "(")
                    fp2 = InStr(buf, "[")

                    If fp1 > 0 And fp2 = 0 Then
                        buf = Left(buf, fp1 - 1)
                    End If

                    If fp1 > 0 And fp2 > 0 Then
                        If fp1 < fp2 Then
                            buf = Left(buf, fp1 - 1)
                        End If
                    End If

                    If fp1 = 0 And fp2 > 0 Then
                        buf = Left(buf, fp2 - 1)
                    End If

                    If fp1 > 0 And fp2 > 0 Then
                        If fp1 > fp2 Then
                            buf = Left(buf, fp2 - 1)
                        End If
                    End If

                    ' An '=' marks a whole callsign rather than a prefix. For example,
                    ' '=JA1ABC[45]' becomes 'JA1ABC' and goes into the unique lists, which are
                    ' matched only against the complete call.
                    If InStr(buf, "=") > 0 Then

                        buf = Replace(buf, "=", "")

                        ary_prefix_Unique_callsign.Add(buf)
                        ary_entity_Unique_callsign.Add(entity)

                        '▽各国で異なるQTHで運用が継続されている場合（通常、JAであればQTHは東京いわきということになるが
                        'それを東京大島と設定する）
                        entity_ = entity
                        Select Case entity
                            Case "*4U1V"
                                entity_ = "OE"

                            Case "*JW/b"
                                entity_ = "JW"

                            Case "*GM/s"
                                entity_ = "GM"

                            Case "*IG9"
                                entity_ = "I"
                            Case "*IT9"
                                entity_ = "I"

                            Case "*TA1"
                                entity_ = "TA"

                            Case "*Z6"
                                entity_ = ""

                        End Select

                    Else
                        ' Prefixes are bucketed by length so that each truncation of a call is
                        ' tested against one list only. Prefixes longer than six characters are
                        ' not stored and can never match.
                        len_fp = Len(buf)
                        Select Case len_fp
                            Case 1
                                ary_prefix_Len1.Add(buf)
                                ary_entity_Len1.Add(entity)
                            Case 2
                                ary_prefix_Len2.Add(buf)
                                ary_entity_Len2.Add(entity)
                            Case 3
                                ary_prefix_Len3.Add(buf)
                                ary_entity_Len3.Add(entity)
                            Case 4
                                ary_prefix_Len4.Add(buf)
                                ary_entity_Len4.Add(entity)
                            Case 5
                                ary_prefix_Len5.Add(buf)
                                ary_entity_Len5.Add(entity)
                            Case 6
                                ary_prefix_Len6.Add(buf)
                                ary_entity_Len6.Add(entity)
                            Case Else

                        End Select
                    End If
                Next

                fp = fp + 1
            Next
        Catch ex As Exception
            MessageBox.Show("read_cty_dat_sub_3" & vbCrLf & ex.Message)
            Application.Exit()
        End Try


        '**********************************************************************************************
        Try

            ' The master file has one comma-separated row per entity: key, code, number and
            ' display name. These go into four lists that share an index, and a row with fewer
            ' than four fields throws.
            fileName11 = strPath & "ctydat2thwcode.mas"
            Dim objReader1 As New System.IO.StreamReader(fileName11, System.Text.Encoding.Default)
            fp2 = 0
            Do Until objReader1.Peek = -1
                tmp = objReader1.ReadLine
                ' 「,」で分割して配列に格納する
                Dim tmp_1 As String() = tmp.Split(New Char() {","c})
                buf1 = Trim(tmp_1(0))
                buf2 = Trim(tmp_1(1))
                buf3 = Trim(tmp_1(2))
                buf4 = Trim(tmp_1(3))

                ary_entity_mas.Add(buf1)
                ary_thw_code_mas.Add(buf2)
                ary_dxcc_nr_mas.Add(buf3)
                ary_entity_name_mas.Add(buf4)

            Loop
            objReader1.Close()

        Catch ex As Exception
            MessageBox.Show("read_cty_dat_sub_4" & vbCrLf & ex.Message)
            Application.Exit()
        End Try

    End Sub


    ''' <summary>
    ''' Reads the global thw_call and writes entity, index1, get_code_flag, get_code, entity_name
    ''' and get_qth. get_code, entity_name and get_qth are not cleared here, so when nothing matches
    ''' they keep the values from the previous call.
    ''' </summary>
    Sub get_THW_code_and_qth_sub()

        '********************************************
        Try
            thw_call = Trim(thw_call)
            buf = UCase(thw_call)
            iFind = 0

            get_code_flag = 0
            ary_entity_Unique_callsign_find_flag = 0

            ' まずユニークコールサインのプレフックスを検索
            ' 配列内の位置
            index1 = ary_prefix_Unique_callsign.IndexOf(buf)
            ' An exact-callsign hit wins outright and skips all suffix stripping and prefix
            ' searching.
            If index1 >= 0 Then
                ' 設定したい値があれば
                entity = ary_entity_Unique_callsign(index1)
                iFind = 1
                ary_entity_Unique_callsign_find_flag = 1
                index3 = index1
            End If

        Catch ex As Exception
            MessageBox.Show("get_THW_code_and_qth_sub_1" & vbCrLf & ex.Message)
            Application.Exit()
        End Try

        If iFind = 0 Then
            '***************************************************************************************************************
            Try

                ' CQ誌DXコンでは /P /QRP /MM を認めている
                buf = Text.RegularExpressions.Regex.Replace(buf, "/P$", "")
                ' These are removed only at the end of the call, so a prefix such as "/PJ2" or
                ' "/4X" stays. "/MM" must go before "/M", or "/MM" would leave a stray "M".
                buf = Text.RegularExpressions.Regex.Replace(buf, "/QRP$", "")
                buf = Text.RegularExpressions.Regex.Replace(buf, "/MM$", "")
                buf = Text.RegularExpressions.Regex.Replace(buf, "/AM$", "")
                buf = Text.RegularExpressions.Regex.Replace(buf, "/M$", "")
                ' Removes one trailing '/digit'; for example, 'JA1ABC/1' becomes 'JA1ABC'. The
                ' letter suffixes above are tested before the digits, so each pattern is removed
                ' at most once, in this order.
                For i As Integer = 0 To 9
                    buf = Text.RegularExpressions.Regex.Replace(buf, "/" & i.ToString & "$", "")
                Next
                '***************************************************************************************************************
                If InStr(buf, "/") > 0 Then
                    Dim temp_1 As String = buf
                    ' 「/」で分割して配列に格納する
                    Dim tmp_ As String() = temp_1.Split(New Char() {"/"c}, System.StringSplitOptions.None)
                    buf_left = tmp_(0)
                    buf_right = tmp_(1)
                    len_left = Len(tmp_(0))
                    len_right = Len(tmp_(1))
                    If len_left < len_right Then
                        buf = buf_left
                    ElseIf len_left = len_right Then
                        buf = buf_left
                    Else
                        buf = buf_right
                    End If

                End If

            Catch ex As Exception
                MessageBox.Show("get_THW_code_and_qth_sub_2" & vbCrLf & ex.Message)
                Application.Exit()
            End Try


            '***************************************************************************************************
            ' get_counter
            Try
                ' If no length matches, the final length-1 IndexOf leaves index1 at -1. An empty
                ' buf skips the loop, and index1 keeps the -1 from the exact search.
                fp = Len(buf)
                ' Longest-prefix search: Left(buf, n) is tested against the list for length n,
                ' from the full length down to 1, stopping at the first hit. For 'JA1ABCD', length
                ' 7 falls through the Select Case untested, then 'JA1ABC', 'JA1AB' and so on are
                ' tried.
                For fp1 = fp To 1 Step -1
                    search_callsign = Left(buf, fp1)

                    Select Case fp1
                        ' 該当する全ての文字を
                        Case 6

                            index1 = ary_prefix_Len6.IndexOf(search_callsign)
                            If index1 >= 0 Then
                                ' 設定したい値があれば
                                entity = ary_entity_Len6(index1)
                                Exit For
                            End If
                        Case 5

                            index1 = ary_prefix_Len5.IndexOf(search_callsign)
                            If index1 >= 0 Then
                                ' 設定したい値があれば
                                entity = ary_entity_Len5(index1)
                                Exit For
                            End If
                        Case 4

                            index1 = ary_prefix_Len4.IndexOf(search_callsign)
                            If index1 >= 0 Then
                                ' 設定したい値があれば
                                entity = ary_entity_Len4(index1)
                                Exit For
                            End If
                        Case 3

                            index1 = ary_prefix_Len3.IndexOf(search_callsign)
                            If index1 >= 0 Then
                                ' 設定したい値があれば
                                entity = ary_entity_Len3(index1)
                                Exit For
                            End If

                        Case 2
                            index1 = ary_prefix_Len2.IndexOf(search_callsign)
                            If index1 >= 0 Then
                                ' 設定したい値があれば
                                entity = ary_entity_Len2(index1)
                                Exit For
                            End If

                        Case 1

                            index1 = ary_prefix_Len1.IndexOf(search_callsign)
                            If index1 >= 0 Then
                                ' 設定したい値があれば
                                entity = ary_entity_Len1(index1)
                                Exit For
                            End If

                    End Select
                Next

            Catch ex As Exception
                MessageBox.Show("get_THW_code_and_qth_sub_3" & vbCrLf & ex.Message)
                Application.Exit()
            End Try
        End If

        Try
            ' index1 is non-negative only when the exact search or the prefix search found an
            ' entity.
            If index1 >= 0 Then
                get_code_flag = 1

                ' The '*' keys and JD/o, JD/m are renamed before the master lookup, because
                ' IndexOf matches only the exact string. '*Z6' becomes empty and then matches only
                ' a master row with an empty key.
                Select Case entity
                    Case "*4U1V"
                        entity = "OE"

                    Case "*JW/b"
                        entity = "JW"

                    Case "*GM/s"
                        entity = "GM"

                    Case "*IG9"
                        entity = "I"
                    Case "*IT9"
                        entity = "I"

                    Case "*TA1"
                        entity = "TA"

                    Case "*Z6"
                        entity = ""
                    Case "JD/o"
                        entity = "JD1/o"
                    Case "JD/m"
                        entity = "JD1/m"
                End Select

                ' まずnormalcallsignのプレフックスを検索
                ' 配列内の位置
                index2 = ary_entity_mas.IndexOf(entity)
                If index2 >= 0 Then
                    ' 設定したい値があれば

                    get_code = ary_thw_code_mas(index2)
                    entity_name = ary_entity_name_mas(index2)
                    ' get_qth and entity_name both take the display-name column. The number column
                    ' is loaded but not read here.
                    get_qth = ary_entity_name_mas(index2)

                Else

                    ' An exact callsign whose entity has no master row falls back to the fixed
                    ' master row 192. A master file with fewer than 193 rows makes this throw and
                    ' exit.
                    If ary_entity_Unique_callsign_find_flag = 1 Then
                        index3 = 192
                        get_code = ary_thw_code_mas(index3)
                        entity_name = ary_entity_name_mas(index3)
                        get_qth = ary_entity_name_mas(index3)

                    End If

                End If

            End If
        Catch ex As Exception
            MessageBox.Show("get_THW_code_and_qth_sub_4" & vbCrLf & ex.Message)
            Application.Exit()
        End Try

    End Sub

End Module
