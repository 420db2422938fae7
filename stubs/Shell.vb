' Shell stand-in, compiled into the program, where the unqualified Shell call finds it before
' Microsoft.VisualBasic's: Mono's Shell starts only the text before the first space. This one finds
' the program as Windows does, as the shortest run of leading words that names an existing file,
' and starts it with the rest of the line as its arguments. The window style has no effect here.
Friend Module ShellCommand

    Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus) As Integer
        Dim words As String() = PathName.Split(" "c)
        For count As Integer = 1 To words.Length
            Dim program As String = String.Join(" ", words, 0, count)
            If IO.File.Exists(program) Then
                ' Mono splits the arguments as a shell does, so each backslash is doubled to reach the
                ' program as it stands in the line.
                Dim start As New Diagnostics.ProcessStartInfo(program.Replace("\"c, IO.Path.DirectorySeparatorChar),
                                                              String.Join(" ", words, count, words.Length - count).Replace("\", "\\"))
                start.UseShellExecute = False
                Return Diagnostics.Process.Start(start).Id
            End If
        Next
        Throw New IO.FileNotFoundException("File not found.", PathName)
    End Function

End Module
