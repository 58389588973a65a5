Public Class ResHackTests
    Inherits WorkingFolder

    ' A large bitmap grows the resource section past the sections after it; the rewritten exe must
    ' still load, and the bitmap come out with its colour table.
    <Fact>
    Public Sub AddOverwriteMovesTheSectionsAfterTheResourcesAndKeepsTheExeRunning()
        Using bitmap As New Bitmap(300, 300, Imaging.PixelFormat.Format8bppIndexed)
            bitmap.Save("large.bmp", Imaging.ImageFormat.Bmp)
        End Using
        Assert.Equal(0, ResHack.ResHack.Main({"-addoverwrite", "\explorer.exe,grown.exe,", "large.bmp,", "Bitmap,", "7,"}))
        Assert.Equal(0, Run("mono", "grown.exe", "-extract", "grown.exe,", "out.bmp,", "Bitmap,", "7,"))
        Assert.Equal(File.ReadAllBytes("large.bmp"), File.ReadAllBytes("out.bmp"))
        ' Mono does not read the sections after .rsrc: their table is checked here. Each section
        ' starts past the end of the one before, and the relocations still start theirs.
        Dim image = File.ReadAllBytes("grown.exe")
        Dim pe = BitConverter.ToInt32(image, &H3C)
        Dim table = pe + 24 + BitConverter.ToUInt16(image, pe + 20)
        Dim last = table + 40 * (BitConverter.ToUInt16(image, pe + 6) - 1)
        For s = table To last - 40 Step 40
            Assert.InRange(BitConverter.ToInt32(image, s + 12) + BitConverter.ToInt32(image, s + 8), 0, BitConverter.ToInt32(image, s + 52))
            Assert.InRange(BitConverter.ToInt32(image, s + 20) + BitConverter.ToInt32(image, s + 16), 0, BitConverter.ToInt32(image, s + 60))
        Next
        Assert.Equal(BitConverter.ToInt32(image, last + 12), BitConverter.ToInt32(image, pe + 24 + 96 + 8 * 5))
    End Sub

    <Fact>
    Public Sub MissingOrWrongInputsEndWithAMessageAndNoOutput()
        Dim errors As New StringWriter
        Console.SetError(errors)
        Try
            Assert.Equal(1, ResHack.ResHack.Main({"-extract", "missing.exe,", "out.bmp,", "Bitmap,", "6801,"}))
            Assert.Equal(1, ResHack.ResHack.Main({"-extract", "\explorer.exe,", "out.bmp,", "Bitmap,", "6802,"}))
            Assert.Equal(1, ResHack.ResHack.Main({"-addoverwrite", "\explorer.exe,out.exe,", "missing.bmp,", "Bitmap,", "6801,"}))
            Assert.Equal(1, ResHack.ResHack.Main({"-addoverwrite", "\explorer.exe,out.exe,", "r.exe,", "Bitmap,", "6801,"}))
        Finally
            Console.SetError(New StreamWriter(Console.OpenStandardError()) With {.AutoFlush = True})
        End Try
        Assert.Equal(4, errors.ToString().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Length)
        Assert.False(File.Exists("out.bmp"))
        Assert.False(File.Exists("out.exe"))
    End Sub

End Class
