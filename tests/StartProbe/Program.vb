' A system's start program for the tests: leaves <its own file name>.txt beside itself.
Module Program
    Sub Main(ByVal args As String())
        IO.File.WriteAllText(Reflection.Assembly.GetEntryAssembly().Location & ".txt", String.Join(" ", args))
    End Sub
End Module
