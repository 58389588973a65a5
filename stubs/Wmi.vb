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
            Dim processes As New List(Of Win32Process)
            For Each p In Process.GetProcesses()
                ' Mono names a process after its file less the extension, which Windows shows. A
                ' process that has ended since the list was taken has no name and is left out.
                Try
                    processes.Add(New Win32Process With {.Process = p, .Name = p.ProcessName & ".exe"})
                Catch ex As InvalidOperationException
                End Try
            Next
            Return processes
        End Function
    End Class

    Class Win32Process
        Friend Process As Process
        Public Name As String

        Sub Terminate()
            Process.Kill()
        End Sub
    End Class
End Module
