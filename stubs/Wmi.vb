' Stand-in for WMI, compiled into the program where it is not built on Windows (the real WMI serves
' there). Main.vb's RestartExplorer asks GetObject("winmgmts://.") for the running processes and
' ends every explorer.exe; this module's GetObject is found before Microsoft.VisualBasic's.
Module Wmi

    Function GetObject(ByVal PathName As String) As Object
        If PathName <> "winmgmts://." Then Return Interaction.GetObject(PathName)
        Return New WmiService
    End Function

    Class WmiService
        Function ExecQuery(ByVal query As String) As Object
            If Not query.Equals("Select * from win32_Process", StringComparison.OrdinalIgnoreCase) Then Throw New NotSupportedException(query)
            Return Process.GetProcesses().Select(Function(p) New Win32Process With {.Process = p}).ToList()
        End Function
    End Class

    Class Win32Process
        Friend Process As Process

        ' Mono names a process after its file less the extension, which Windows shows.
        ReadOnly Property Name As String
            Get
                Return Process.ProcessName & ".exe"
            End Get
        End Property

        Sub Terminate()
            Process.Kill()
        End Sub
    End Class
End Module
