''' <summary>
''' Stand-in for Windows' command shell (cmd.exe), for digi2thw under Mono: ComSpec points here.
''' "cmd /c program args..." runs the program with those arguments, sharing this console's
''' streams, and returns its exit code.
''' </summary>
Module cmd
    Function Main(args() As String) As Integer
        If args.Length < 2 OrElse LCase(args(0)) <> "/c" Then
            Console.Error.WriteLine("cmd: usage: cmd /c program [arguments]")
            Return 1
        End If
        Dim rest As New List(Of String)
        For i As Integer = 2 To args.Length - 1
            rest.Add("""" & args(i) & """")
        Next
        Dim start As New Diagnostics.ProcessStartInfo(args(1), String.Join(" ", rest)) With {.UseShellExecute = False}
        Try
            Using p As Diagnostics.Process = Diagnostics.Process.Start(start)
                p.WaitForExit()
                Return p.ExitCode
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("'" & args(1) & "' is not recognized as an internal or external command, operable program or batch file.")
            Return 9009
        End Try
    End Function
End Module
