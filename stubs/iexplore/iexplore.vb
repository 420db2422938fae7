' Internet Explorer stand-in, put at \Program Files\Internet Explorer\iexplore.exe by the test and
' start commands: it says which document it was given, its path and its first line.
Module iexplore

    Function Main(ByVal args As String()) As Integer
        Dim document As String = String.Join(" ", args)
        Console.WriteLine("Internet Explorer stand-in opened " & document)
        Using reader As New IO.StreamReader(document)
            Console.WriteLine(reader.ReadLine())
        End Using
        Return 0
    End Function

End Module
