' Stand-in for Activate.exe, the activation helper that SoundPackager starts from its own folder
' (Forms/Main.vb, PerformActivation) and that asks a licence server to activate the program or
' to verify its signature file. There is no licence server here, so it always refuses: it exits
' with 0 (not activated; only 1 means success), writes nothing to the -sigpath or -verifysig
' files, and says on stderr what it refused.
Public Module Activate

    Function Main(ByVal args As String()) As Integer
        ' Arguments come as -name=value, for example -prodname=SoundPackager -appid=125.
        Dim options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each arg As String In args
            Dim eq As Integer = arg.IndexOf("="c)
            If arg.StartsWith("-") AndAlso eq > 1 Then options(arg.Substring(1, eq - 1)) = arg.Substring(eq + 1)
        Next

        Dim product As String = String.Empty
        options.TryGetValue("prodname", product)
        Dim version As String = String.Empty
        options.TryGetValue("prodver", version)
        Dim appId As String = String.Empty
        options.TryGetValue("appid", appId)

        Dim what As String = If(options.ContainsKey("verifysig"), "signature verification", "activation")
        Console.Error.WriteLine(String.Format("Activate: refused {0} of {1} {2} (appid {3}): no licence server.", what, product, version, appId))
        Return 0
    End Function

End Module
