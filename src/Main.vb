''' <summary>
''' Replaces bitmap resources inside the Windows shell executable in the Windows directory with a
''' user-chosen picture, and can put back a backup copy. On load it writes the embedded ResHack
''' resource out as r.exe, takes a backup of explorer.exe if none exists, and shows the current
''' bitmap through GetCurrentOrb. Choosing a picture renames the live file to explorer.old, has
''' r.exe build a new explorer.exe from it in three passes, then ends running explorer processes.
''' The working files r.exe, r.bmp and temp.bmp sit in fixed places shared by the handlers and are
''' removed by DeleteTempFiles or on close.
''' </summary>
Public Class Main

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    ''' <summary>
    ''' Read from the machine-level environment, and every path in the form is built on it; typed
    ''' Object, so the string joins below are late-bound.
    ''' </summary>
    Dim windir As Object = Environment.GetEnvironmentVariable("windir", EnvironmentVariableTarget.Machine)

    Function RestartExplorer()
        Dim objProcess As Object
        ' The WMI query lists every process, and both sides are upper-cased so the name match
        ' ignores case.
        For Each objProcess In GetObject("winmgmts://.").ExecQuery("Select * from win32_Process")
            If UCase(objProcess.Name) = UCase("explorer.exe") Then objProcess.Terminate()
        Next
    End Function

    Function RenameExplorer()
        ' The path is quoted in case it holds spaces, and && runs icacls only if takeown succeeds;
        ' Wait:=True blocks until cmd exits, so the rename that follows sees the new ownership and
        ' rights.
        Shell("cmd.exe /c takeown /f """ & windir & "\explorer.exe"" && icacls """ & windir & "\explorer.exe"" /grant administrators:F", Wait:=True)
        ' Rename raises an error when explorer.old already exists, which is why both button
        ' handlers clear it first.
        Rename(windir & "\explorer.exe", windir & "\explorer.old")
    End Function

    Function DeleteExplorerOld()
        ' Dir returns an empty string when nothing matches, so the delete runs only when the file
        ' is present.
        If Dir(windir & "\explorer.old", FileAttribute.Normal) <> "" Then My.Computer.FileSystem.DeleteFile(windir & "\explorer.old")
    End Function

    Function DeleteTempFiles()
        ' Each delete is tried on its own and a missing file is skipped silently; the bare names
        ' resolve against the current directory, where r.exe writes its files.
        On Error Resume Next
        My.Computer.FileSystem.DeleteFile("r.ini")
        My.Computer.FileSystem.DeleteFile("r.log")
        My.Computer.FileSystem.DeleteFile("r.bmp")
    End Function

    Function GetCurrentOrb()
        If CurrentOrbPreview.Image IsNot Nothing Then CurrentOrbPreview.Image.Dispose()
        ' Wait:=True makes r.exe finish writing temp.bmp before the pause and the load below.
        Shell("r.exe -extract " & windir & "\explorer.exe, " & windir & "\temp.bmp, Bitmap, 6801,", Wait:=True)
        Sleep(200)
        ' Image.FromFile keeps temp.bmp open while the image is shown, so the shown image is disposed
        ' before each extract and when the form closes.
        CurrentOrbPreview.Image = Image.FromFile(windir & "\temp.bmp")
        ' temp.bmp is not among the files removed, because the preview still holds it open.
        DeleteTempFiles()
    End Function

    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Passing False overwrites any r.exe left from an earlier run instead of appending to it.
        My.Computer.FileSystem.WriteAllBytes("r.exe", My.Resources.ResHack, False)
        ' The backup is taken only once, and nothing else in the form writes to it, so restore
        ' returns to the file as it was on the first run.
        If Dir(windir & "\explorer_backup_w7sbc.exe", FileAttribute.Normal) = "" Then
            FileCopy(windir & "\explorer.exe", windir & "\explorer_backup_w7sbc.exe")
        End If
        GetCurrentOrb()
    End Sub

    Private Sub Main_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Lets the form close even when no preview image was loaded or a file is already gone.
        On Error Resume Next
        ' Disposing first releases the lock on temp.bmp so it can be deleted.
        CurrentOrbPreview.Image.Dispose()
        My.Computer.FileSystem.DeleteFile(windir & "\temp.bmp")
        My.Computer.FileSystem.DeleteFile("r.exe")
    End Sub

    Private Sub OpenOrbDialog_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenOrbDialog.FileOk
        FileCopy(OpenOrbDialog.FileName, "r.bmp")
        If CurrentOrbPreview.Image IsNot Nothing Then CurrentOrbPreview.Image.Dispose()
        ' The preview loads the chosen file itself, which keeps that file open while it is shown.
        CurrentOrbPreview.Image = Image.FromFile(OpenOrbDialog.FileName)
        ' The shell file is renamed aside so a new explorer.exe can be written in its place. Each
        ' Shell call waits for its command to finish before the next step.
        RenameExplorer()
        Sleep(100)
        ' Only this first pass reads from explorer.old and so creates explorer.exe; the next two
        ' edit that new file in place, so the order cannot change.
        Shell("r.exe -addoverwrite " & windir & "\explorer.old," & windir & "\explorer.exe, r.bmp, Bitmap, 6801,", Wait:=True)
        Sleep(200)
        Shell("r.exe -addoverwrite " & windir & "\explorer.exe," & windir & "\explorer.exe, r.bmp, Bitmap, 6805,", Wait:=True)
        Sleep(200)
        Shell("r.exe -addoverwrite " & windir & "\explorer.exe," & windir & "\explorer.exe, r.bmp, Bitmap, 6809,", Wait:=True)
        Sleep(100)
        DeleteTempFiles()
        ' Ending every explorer process means the changed file is in use once the shell starts
        ' again.
        RestartExplorer()
    End Sub

    Private Sub RestoreOriginalExplorerBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreOriginalExplorerBackup.Click
        ' Clears any explorer.old left over so RenameExplorer does not fail.
        DeleteExplorerOld()
        ' Without a backup, nothing is restored and only the cleanup runs.
        If Dir(windir & "\explorer_backup_w7sbc.exe", FileAttribute.Normal) <> "" Then
            RenameExplorer()
            Sleep(100)
            FileCopy(windir & "\explorer_backup_w7sbc.exe", windir & "\explorer.exe")
            RestartExplorer()
            ' Re-extracts the preview from the restored file.
            GetCurrentOrb()
            MsgBox("Explorer backup restored!", MsgBoxStyle.Information)
        End If
        DeleteExplorerOld()
    End Sub

    Private Sub SelectChangeStartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectChangeStartButton.Click
        DeleteExplorerOld()
        ' The FileOk handler does all the work, so the dialog's return value is not needed here.
        OpenOrbDialog.ShowDialog()
    End Sub

    Private Sub VisitMivaRen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Process.Start("http://publisher.example/")
    End Sub

    ''' <summary>
    ''' These six handlers swap the two buttons' pictures between hover, pressed and default;
    ''' MouseUp returns to default even while the pointer is still over the button.
    ''' </summary>
    Private Sub SelectChangeStartButton_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectChangeStartButton.MouseHover
        SelectChangeStartButton.Image = My.Resources.OrbIconHover
    End Sub
    Private Sub SelectChangeStartButton_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectChangeStartButton.MouseLeave
        SelectChangeStartButton.Image = My.Resources.OrbIconDefault
    End Sub
    Private Sub SelectChangeStartButton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SelectChangeStartButton.MouseDown
        SelectChangeStartButton.Image = My.Resources.OrbIconPressed
    End Sub
    Private Sub SelectChangeStartButton_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SelectChangeStartButton.MouseUp
        SelectChangeStartButton.Image = My.Resources.OrbIconDefault
    End Sub

    Private Sub RestoreOriginalExplorerBackup_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreOriginalExplorerBackup.MouseHover
        RestoreOriginalExplorerBackup.Image = My.Resources.ExplorerIconHover
    End Sub
    Private Sub RestoreOriginalExplorerBackup_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreOriginalExplorerBackup.MouseLeave
        RestoreOriginalExplorerBackup.Image = My.Resources.ExplorerIconDefault
    End Sub
    Private Sub RestoreOriginalExplorerBackup_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RestoreOriginalExplorerBackup.MouseDown
        RestoreOriginalExplorerBackup.Image = My.Resources.ExplorerIconPressed
    End Sub
    Private Sub RestoreOriginalExplorerBackup_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RestoreOriginalExplorerBackup.MouseUp
        RestoreOriginalExplorerBackup.Image = My.Resources.ExplorerIconDefault
    End Sub

    Private Sub lllDeveloper_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lllDeveloper.LinkClicked
        Process.Start("http://developer.example/")
    End Sub

    Private Sub lllPublisher_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lllPublisher.LinkClicked
        Process.Start("http://publisher.example/")
    End Sub

End Class
