''' <summary>
''' Checks what the form does when it opens and closes: r.exe unpacked and later removed, and
''' explorer backed up only once. It also checks that the two buttons swap their images through
''' hover, press, release and leave.
''' </summary>
Public Class MainTests
    Inherits WorkingFolder

    <Fact>
    Public Sub StartUnpacksResourceHackerBacksUpExplorerAndShowsItsOrb()
        Dim form = Open()
        Assert.Equal(My.Resources.ResHack, File.ReadAllBytes("r.exe"))
        Assert.Equal(File.ReadAllBytes("\explorer.exe"), File.ReadAllBytes("\explorer_backup_w7sbc.exe"))
        AssertSamePixels(Path.Combine(Stubs, "orb.bmp"), form.CurrentOrbPreview.Image)
    End Sub

    <Fact>
    Public Sub StartKeepsTheFirstBackup()
        Open().Close()
        Dim original = File.ReadAllBytes("\explorer.exe")
        ' Rewrites bitmap 6801 of \explorer.exe in place, passing the fields with trailing commas
        ' as r.exe receives them, so the next start finds an explorer that differs from its
        ' backup.
        Assert.Equal(0, ResHack.ResHack.Main({"-addoverwrite", "\explorer.exe,\explorer.exe,", NewOrb() & ",", "Bitmap,", "6801,"}))
        Seed()
        ' The second start must leave the backup holding the explorer from before the change.
        Open()
        Assert.Equal(original, File.ReadAllBytes("\explorer_backup_w7sbc.exe"))
    End Sub

    <Fact>
    Public Sub CloseRemovesResourceHackerAndTheExtractedOrb()
        Open().Close()
        Assert.False(File.Exists("r.exe"))
        Assert.False(File.Exists("\temp.bmp"))
    End Sub

    <Fact>
    Public Sub ButtonsShowTheImageOfEachMouseState()
        Dim form = Open()
        Dim buttons = {
            (form.SelectChangeStartButton, My.Resources.OrbIconDefault, My.Resources.OrbIconHover, My.Resources.OrbIconPressed),
            (form.RestoreOriginalExplorerBackup, My.Resources.ExplorerIconDefault, My.Resources.ExplorerIconHover, My.Resources.ExplorerIconPressed)}
        Dim press As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        For Each b In buttons
            Raise(b.Item1, "MouseHover", EventArgs.Empty)
            ' Only the top-left pixel is compared, so the three images are told apart only where
            ' they differ at that corner.
            Assert.Equal(b.Item3.GetPixel(0, 0), CType(b.Item1.Image, Bitmap).GetPixel(0, 0))
            Raise(b.Item1, "MouseDown", press)
            Assert.Equal(b.Item4.GetPixel(0, 0), CType(b.Item1.Image, Bitmap).GetPixel(0, 0))
            Raise(b.Item1, "MouseUp", press)
            Assert.Equal(b.Item2.GetPixel(0, 0), CType(b.Item1.Image, Bitmap).GetPixel(0, 0))
            Raise(b.Item1, "MouseHover", EventArgs.Empty)
            Raise(b.Item1, "MouseLeave", EventArgs.Empty)
            Assert.Equal(b.Item2.GetPixel(0, 0), CType(b.Item1.Image, Bitmap).GetPixel(0, 0))
        Next
    End Sub

End Class
