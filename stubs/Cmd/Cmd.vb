' Stand-in for Windows' cmd.exe. Main.vb runs "cmd.exe /c takeown ... && icacls ..." so that it may
' rename explorer.exe; file ownership and ACLs are Windows', so this only says what it was asked.
Module Cmd
    Sub Main(ByVal args As String())
        Console.Error.WriteLine("cmd.exe stand-in, not run: " & String.Join(" ", args))
    End Sub
End Module
