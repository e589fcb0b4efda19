''' <summary>
''' Stand-in for TQSL, LoTW's signing and upload tool, for digi2thw under Mono (tqslPath points
''' here). "tqsl -d -u -a all -q file.adi" checks the ADIF file, appends what it would sign and
''' upload to the record file named by DIGI2THW_TQSL_RECORD (default tqsl_record.txt beside the
''' ADIF file), and writes to its error stream what it did, or why not. LoTW is not contacted.
''' </summary>
Module tqsl
    Function Main(args() As String) As Integer
        If args.Length = 0 Then
            Console.Error.WriteLine("tqsl: no input file")
            Return 1
        End If
        Dim file As String = Replace(args(args.Length - 1), "\", "/")
        If Not IO.File.Exists(file) Then
            Console.Error.WriteLine("tqsl: " & file & ": file not found")
            Return 2
        End If
        Dim adif As String = IO.File.ReadAllText(file)
        Dim qsos As Integer = Text.RegularExpressions.Regex.Matches(adif, "<call:", Text.RegularExpressions.RegexOptions.IgnoreCase).Count
        If qsos = 0 Then
            Console.Error.WriteLine("tqsl: " & file & ": no QSO records (<call:) to sign")
            Return 3
        End If
        Dim record As String = Environment.GetEnvironmentVariable("DIGI2THW_TQSL_RECORD")
        If String.IsNullOrEmpty(record) Then record = IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetFullPath(file)), "tqsl_record.txt")
        IO.File.AppendAllText(record, "tqsl " & String.Join(" ", args) & vbLf & adif)
        Console.Error.WriteLine("tqsl: " & qsos & " QSO record(s) from " & file & " signed and uploaded to LoTW")
        Return 0
    End Function
End Module
