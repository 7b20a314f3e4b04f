' Stand-in for Activate.exe, the activation helper that SoundPackager starts from its own folder
' (Forms/Main.vb, PerformActivation) and that asks a licence server to activate the program or
' to verify its signature file. There is no licence server here, so it always refuses: it exits
' with 0 (not activated; only 1 means success), writes nothing to the -sigpath or -verifysig
' files, and says on stderr that it refused.
Public Module Activate

    Function Main(ByVal args As String()) As Integer
        Console.Error.WriteLine("Activate: refused " & String.Join(" ", args) & ": no licence server.")
        Return 0
    End Function

End Module
