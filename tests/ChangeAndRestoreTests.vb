Public Class ChangeAndRestoreTests
    Inherits WorkingFolder

    ' Picks the bitmap in the dialog as a user would.
    Private Shared Sub Change(ByVal form As Main, ByVal bitmap As String)
        ' Setting FileName and raising FileOk through OnFileOk runs the form's handler without the
        ' dialog ever being shown.
        form.OpenOrbDialog.FileName = bitmap
        Raise(form.OpenOrbDialog, "FileOk", New CancelEventArgs)
    End Sub

    ' Makes r.exe, which the program unpacked, a Resource Hacker that takes half a second for each
    ' command, as on a slow or busy machine.
    Private Shared Sub SlowResourceHacker()
        File.WriteAllText("r.exe", "#!/bin/sh" & vbLf & "sleep 0.5" & vbLf & "exec mono '" & Path.Combine(Stubs, "ResHack/bin/ResHack.exe") & "' ""$@""" & vbLf)
    End Sub

    ' Clicks Restore, closing the message box that it shows; returns the values the box holds, or
    ' Nothing when none shows.
    Private Shared Function ClickRestore(ByVal form As Main) As List(Of Object)
        Dim shown As List(Of Object) = Nothing
        ' The Click handler does not return while its message box is open, so this timer, ticking
        ' in the box's message loop every 100 ms, is what finds and closes it.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is Main).ToList()
                        ' Every private instance field of the box is read by reflection, so
                        ' callers can look for the message text without knowing the box's type.
                        shown = box.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Select(Function(f) f.GetValue(box)).ToList()
                        box.Close()
                    Next
                End Sub
            timer.Start()
            Raise(form.RestoreOriginalExplorerBackup, "Click", EventArgs.Empty)
        End Using
        Return shown
    End Function

    <Theory, InlineData(False), InlineData(True)>
    Public Sub ChangeWritesThePickedBitmapIntoExplorerAndEndsExplorer(ByVal slow As Boolean)
        Dim form = Open()
        If slow Then SlowResourceHacker()
        Dim explorer = StartExplorer()
        Dim bitmap = NewOrb()
        Change(form, bitmap)
        For Each id In {6801, 6805, 6809}
            Assert.Equal(File.ReadAllBytes(bitmap), ExplorerBitmap(id))
        Next
        ' The backup taken at start and the replaced exe kept as explorer.old must be the same
        ' bytes.
        Assert.Equal(File.ReadAllBytes("\explorer_backup_w7sbc.exe"), File.ReadAllBytes("\explorer.old"))
        Assert.False(File.Exists("r.bmp"))
        AssertSamePixels(bitmap, form.CurrentOrbPreview.Image)
        Assert.True(explorer.WaitForExit(5000))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub RestorePutsTheBackupBackShowsItsOrbAndEndsExplorer(ByVal slow As Boolean)
        Dim form = Open()
        If slow Then SlowResourceHacker()
        StartExplorer()
        Change(form, NewOrb())
        ' The first explorer was ended by the change, so a second is started for Restore to end.
        Dim explorer = StartExplorer()
        File.Delete("\temp.bmp")
        Assert.Contains("Explorer backup restored!", ClickRestore(form))
        Assert.Equal(File.ReadAllBytes("\explorer_backup_w7sbc.exe"), File.ReadAllBytes("\explorer.exe"))
        AssertSamePixels(Path.Combine(Stubs, "orb.bmp"), form.CurrentOrbPreview.Image)
        Assert.False(File.Exists("\explorer.old"))
        Assert.True(explorer.WaitForExit(5000))
    End Sub

    <Fact>
    Public Sub RestoreWithoutABackupChangesNothing()
        Dim form = Open()
        Dim running = StartExplorer()
        File.Delete("\explorer_backup_w7sbc.exe")
        Dim files = Directory.GetFiles(Folder)
        Dim explorer = File.ReadAllBytes("\explorer.exe")
        Assert.Null(ClickRestore(form))
        Assert.Equal(files, Directory.GetFiles(Folder))
        Assert.Equal(explorer, File.ReadAllBytes("\explorer.exe"))
        Assert.False(running.HasExited)
    End Sub

End Class
