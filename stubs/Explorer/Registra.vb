' STAND-IN for a Windows program that this machine lacks, built twice: MsAccess.exe (the Access runtime
' that LiveUpdate's GoUpdate starts) and explorer.exe (Windows Explorer, which RTFE's export opens).
' It does nothing but append the command line it was given to <its name>.log beside it.
Module Registra
    Sub Main()
        Dim Eseguibile As String = Reflection.Assembly.GetEntryAssembly().Location
        IO.File.AppendAllText(IO.Path.ChangeExtension(Eseguibile, ".log"), Command() & Environment.NewLine)
    End Sub
End Module
