' The tests change the working directory, which the program takes for the Windows folder.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Each test runs in a freshly seeded working folder, with the cmd.exe stand-in on PATH.
Public MustInherit Class WorkingFolder
    Implements IDisposable

    Protected Shared ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs"))
    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly started As New List(Of Process)
    Private form As Main

    Shared Sub New()
        Environment.SetEnvironmentVariable("PATH", Path.Combine(Stubs, "Cmd/bin") & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    Protected Sub New()
        Seed()
        Environment.CurrentDirectory = Folder
    End Sub

    ' As the start script does before each start.
    Protected Sub Seed()
        Assert.Equal(0, Run("bash", Path.Combine(Stubs, "seed"), Folder))
    End Sub

    Protected Shared Function Run(ByVal program As String, ParamArray ByVal args As String()) As Integer
        Using process = Diagnostics.Process.Start(New ProcessStartInfo(program, String.Join(" ", args.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False})
            process.WaitForExit()
            Return process.ExitCode
        End Using
    End Function

    ' Shows the main form that My.Application creates.
    Protected Function Open() As Main
        Dim application As New My.MyApplication
        Dim base = GetType(WindowsFormsApplicationBase)
        base.GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(application, Nothing)
        form = base.GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(application)
        form.Show()
        Return form
    End Function

    ' A process named explorer.exe: a copy of the system's sleep program.
    Protected Function StartExplorer() As Process
        Dim program = Path.Combine(Folder, "processes", "explorer.exe")
        Directory.CreateDirectory(Path.GetDirectoryName(program))
        If Not File.Exists(program) Then
            File.Copy("/bin/sleep", program)
            Run("chmod", "+x", program)
        End If
        started.Add(Process.Start(New ProcessStartInfo(program, "60") With {.UseShellExecute = False}))
        Return started.Last()
    End Function

    ' A bitmap that differs from the seeded orb.
    Protected Function NewOrb() As String
        Dim file = Path.Combine(Folder, "new.bmp")
        Using bitmap As New Bitmap(40, 120), graphics = Drawing.Graphics.FromImage(bitmap)
            graphics.Clear(Color.Red)
            bitmap.Save(file, Imaging.ImageFormat.Bmp)
        End Using
        Return file
    End Function

    ' Raises a control's event as Windows Forms does, through its protected On... method.
    Protected Shared Sub Raise(ByVal target As Object, ByVal name As String, ByVal args As EventArgs)
        target.GetType().GetMethod("On" & name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    ' Bitmap id of \explorer.exe, as the Resource Hacker stand-in writes it out.
    Protected Function ExplorerBitmap(ByVal id As Integer) As Byte()
        Assert.Equal(0, ResHack.ResHack.Main({"-extract", "\explorer.exe,", "read.bmp,", "Bitmap,", id & ","}))
        Return File.ReadAllBytes("read.bmp")
    End Function

    Protected Shared Sub AssertSamePixels(ByVal expected As String, ByVal actual As Image)
        Using bitmap As New Bitmap(expected)
            Assert.Equal(bitmap.Size, actual.Size)
            For x = 0 To bitmap.Width - 1
                For y = 0 To bitmap.Height - 1
                    Assert.Equal(bitmap.GetPixel(x, y), CType(actual, Bitmap).GetPixel(x, y))
                Next
            Next
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing AndAlso Not form.IsDisposed Then form.Close()
        For Each process In started
            If Not process.HasExited Then process.Kill()
        Next
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(Folder, True)
    End Sub

End Class
