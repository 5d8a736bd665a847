' A system's start program for the tests: leaves started.txt beside itself.
Module Program
    Sub Main(ByVal args As String())
        IO.File.WriteAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "started.txt"), String.Join(" ", args))
    End Sub
End Module
