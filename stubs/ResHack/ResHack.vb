' Stand-in for Resource Hacker, the Windows resource editor that Main.vb unpacks to r.exe. It knows
' the two commands Main.vb calls, on real PE files, .NET or native:
'   -extract SRC, DST, Bitmap, ID,            writes bitmap resource ID of SRC to DST as a .bmp file
'   -addoverwrite SRC,DST, BMP, Bitmap, ID,   writes DST as SRC with bitmap ID replaced, or added,
'                                             by the contents of the .bmp file BMP (DST may be SRC)
Public Module ResHack

    Private Const RT_BITMAP As Integer = 2
    Private Const BitmapFileHeaderSize As Integer = 14

    ' A directory entry of the resource tree: a type, a name or a language. Key is its Integer ID
    ' or its String name; a language holds Data, the others hold Children.
    Private Class Node
        Public Key As Object
        Public Children As New List(Of Node)
        Public Data As Byte()
        Public CodePage As Integer
    End Class

    Public Function Main(ByVal args As String()) As Integer
        Try
            ' Arguments arrive split at spaces; the fields are split at commas.
            Dim fields = String.Join(" ", args.Skip(1)).Split(","c).Select(Function(f) f.Trim()).ToArray()
            Select Case args(0).ToLowerInvariant()
                Case "-extract"
                    Extract(fields(0), fields(1), BitmapId(fields(2), fields(3)))
                Case "-addoverwrite"
                    AddOverwrite(fields(0), fields(1), fields(2), BitmapId(fields(3), fields(4)))
                Case Else
                    Throw New ArgumentException("unknown command " & args(0))
            End Select
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("r.exe: " & ex.Message)
            Return 1
        End Try
    End Function

    Private Function BitmapId(ByVal type As String, ByVal id As String) As Integer
        If Not type.Equals("Bitmap", StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("unknown resource type " & type)
        Return Integer.Parse(id)
    End Function

    Private Sub Extract(ByVal source As String, ByVal destination As String, ByVal id As Integer)
        Dim image = File.ReadAllBytes(source)
        Dim dib = Child(Child(ReadResources(image, Headers(image)), RT_BITMAP, False), id, False).Children(0).Data
        ' The BITMAPFILEHEADER says where the pixels start: after the DIB header, its bit masks
        ' and its colour table.
        Dim headerSize = BitConverter.ToInt32(dib, 0)
        Dim bits, colours, entrySize As Integer, masks = 0
        If headerSize = 12 Then
            bits = BitConverter.ToUInt16(dib, 10)
            entrySize = 3
        Else
            bits = BitConverter.ToUInt16(dib, 14)
            colours = BitConverter.ToInt32(dib, 32)
            entrySize = 4
            If headerSize = 40 AndAlso BitConverter.ToInt32(dib, 16) = 3 Then masks = 12
        End If
        If colours = 0 AndAlso bits <= 8 Then colours = 1 << bits
        Dim bmp(BitmapFileHeaderSize + dib.Length - 1) As Byte
        bmp(0) = AscW("B"c) : bmp(1) = AscW("M"c)
        Put(bmp, 2, bmp.Length)
        Put(bmp, 10, BitmapFileHeaderSize + headerSize + masks + colours * entrySize)
        dib.CopyTo(bmp, BitmapFileHeaderSize)
        File.WriteAllBytes(destination, bmp)
    End Sub

    Private Sub AddOverwrite(ByVal source As String, ByVal destination As String, ByVal bitmap As String, ByVal id As Integer)
        Dim bmp = File.ReadAllBytes(bitmap)
        If bmp.Length < BitmapFileHeaderSize OrElse bmp(0) <> AscW("B"c) OrElse bmp(1) <> AscW("M"c) Then Throw New InvalidDataException(bitmap & " is not a bitmap")
        Dim image = File.ReadAllBytes(source)
        Dim pe = Headers(image)
        Dim root = ReadResources(image, pe)
        Dim name = Child(Child(root, RT_BITMAP, True), id, True)
        If name.Children.Count = 0 Then name.Children.Add(New Node With {.Key = 0, .Children = Nothing})
        Dim dib = bmp.Skip(BitmapFileHeaderSize).ToArray()
        For Each language In name.Children
            language.Data = dib
        Next
        File.WriteAllBytes(destination, ReplaceSection(image, pe, root))
    End Sub

    ' Offsets of the PE headers that locate the resources and the sections.
    Private Class PeHeaders
        Public Coff, OptionalHeader, Directories, DirectoryCount, Sections, SectionCount, ResourceSection As Integer
    End Class

    Private Function Headers(ByVal image As Byte()) As PeHeaders
        Dim h As New PeHeaders
        h.Coff = BitConverter.ToInt32(image, &H3C) + 4
        If image(0) <> AscW("M"c) OrElse image(1) <> AscW("Z"c) OrElse BitConverter.ToInt32(image, h.Coff - 4) <> &H4550 Then Throw New InvalidDataException("not a PE file")
        h.SectionCount = BitConverter.ToUInt16(image, h.Coff + 2)
        h.OptionalHeader = h.Coff + 20
        h.Sections = h.OptionalHeader + BitConverter.ToUInt16(image, h.Coff + 16)
        Dim pe32Plus = BitConverter.ToUInt16(image, h.OptionalHeader) = &H20B
        h.Directories = h.OptionalHeader + If(pe32Plus, 112, 96)
        h.DirectoryCount = BitConverter.ToInt32(image, h.Directories - 4)
        h.ResourceSection = SectionOf(image, h, BitConverter.ToInt32(image, h.Directories + 8 * 2))
        If h.ResourceSection < 0 Then Throw New InvalidDataException("no resource section")
        Return h
    End Function

    ' The header offset of the section that holds rva, or -1.
    Private Function SectionOf(ByVal image As Byte(), ByVal h As PeHeaders, ByVal rva As Integer) As Integer
        For s = h.Sections To h.Sections + 40 * (h.SectionCount - 1) Step 40
            Dim va = BitConverter.ToInt32(image, s + 12)
            If rva >= va AndAlso rva < va + Math.Max(BitConverter.ToInt32(image, s + 8), BitConverter.ToInt32(image, s + 16)) Then Return s
        Next
        Return -1
    End Function

    Private Function FileOffset(ByVal image As Byte(), ByVal h As PeHeaders, ByVal rva As Integer) As Integer
        Dim s = SectionOf(image, h, rva)
        Return rva - BitConverter.ToInt32(image, s + 12) + BitConverter.ToInt32(image, s + 20)
    End Function

    Private Function ReadResources(ByVal image As Byte(), ByVal h As PeHeaders) As Node
        Dim root As New Node
        ReadDirectory(image, h, FileOffset(image, h, BitConverter.ToInt32(image, h.Directories + 8 * 2)), 0, root)
        Return root
    End Function

    Private Sub ReadDirectory(ByVal image As Byte(), ByVal h As PeHeaders, ByVal start As Integer, ByVal offset As Integer, ByVal parent As Node)
        Dim count = BitConverter.ToUInt16(image, start + offset + 12) + BitConverter.ToUInt16(image, start + offset + 14)
        For e = start + offset + 16 To start + offset + 8 + 8 * count Step 8
            Dim nameField = BitConverter.ToInt32(image, e), target = BitConverter.ToInt32(image, e + 4)
            Dim node As New Node With {.Key = nameField}
            If nameField < 0 Then
                Dim s = start + (nameField And &H7FFFFFFF)
                node.Key = Encoding.Unicode.GetString(image, s + 2, 2 * BitConverter.ToUInt16(image, s))
            End If
            If target < 0 Then
                ReadDirectory(image, h, start, target And &H7FFFFFFF, node)
            Else
                node.Children = Nothing
                node.Data = New Byte(BitConverter.ToInt32(image, start + target + 4) - 1) {}
                Array.Copy(image, FileOffset(image, h, BitConverter.ToInt32(image, start + target)), node.Data, 0, node.Data.Length)
                node.CodePage = BitConverter.ToInt32(image, start + target + 8)
            End If
            parent.Children.Add(node)
        Next
    End Sub

    ' The entry of parent under key; a missing one is added when create is set.
    Private Function Child(ByVal parent As Node, ByVal key As Integer, ByVal create As Boolean) As Node
        Dim found = parent.Children.Find(Function(n) key.Equals(n.Key))
        If found IsNot Nothing Then Return found
        If Not create Then Throw New KeyNotFoundException("resource " & key & " not found")
        found = New Node With {.Key = key}
        parent.Children.Add(found)
        ' Named entries come first, by name, then IDs in ascending order.
        parent.Children.Sort(Function(a, b) If(TypeOf a.Key Is String, If(TypeOf b.Key Is String, String.Compare(a.Key, b.Key, StringComparison.OrdinalIgnoreCase), -1), If(TypeOf b.Key Is String, 1, CInt(a.Key).CompareTo(b.Key))))
        Return found
    End Function

    ' Lays out the resource section at rva: every directory table, then the names, the data
    ' entries and the data.
    Private Function BuildSection(ByVal root As Node, ByVal rva As Integer) As Byte()
        Dim tables As New List(Of Node) From {root}, names As New List(Of Node), leaves As New List(Of Node)
        Dim i = 0
        While i < tables.Count
            For Each c In tables(i).Children
                If TypeOf c.Key Is String Then names.Add(c)
                If c.Children Is Nothing Then leaves.Add(c) Else tables.Add(c)
            Next
            i += 1
        End While
        Dim offset As New Dictionary(Of Node, Integer), nameOffset As New Dictionary(Of Node, Integer), dataOffset As New Dictionary(Of Node, Integer)
        Dim size = 0
        For Each t In tables
            offset(t) = size
            size += 16 + 8 * t.Children.Count
        Next
        For Each n In names
            nameOffset(n) = size
            size += 2 + 2 * CStr(n.Key).Length
        Next
        size = Align(size, 4)
        For Each l In leaves
            offset(l) = size
            size += 16
        Next
        For Each l In leaves
            size = Align(size, 8)
            dataOffset(l) = size
            size += l.Data.Length
        Next
        Dim section(size - 1) As Byte
        For Each t In tables
            Dim namedCount = t.Children.Where(Function(c) TypeOf c.Key Is String).Count()
            PutShort(section, offset(t) + 12, namedCount)
            PutShort(section, offset(t) + 14, t.Children.Count - namedCount)
            For j = 0 To t.Children.Count - 1
                Dim c = t.Children(j)
                Put(section, offset(t) + 16 + 8 * j, If(TypeOf c.Key Is String, nameOffset(c) Or &H80000000, c.Key))
                Put(section, offset(t) + 20 + 8 * j, If(c.Children Is Nothing, offset(c), offset(c) Or &H80000000))
            Next
        Next
        For Each n In names
            PutShort(section, nameOffset(n), CStr(n.Key).Length)
            Encoding.Unicode.GetBytes(CStr(n.Key)).CopyTo(section, nameOffset(n) + 2)
        Next
        For Each l In leaves
            Put(section, offset(l), rva + dataOffset(l))
            Put(section, offset(l) + 4, l.Data.Length)
            Put(section, offset(l) + 8, l.CodePage)
            l.Data.CopyTo(section, dataOffset(l))
        Next
        Return section
    End Function

    ' Puts the rebuilt resource section in place of the old one, moving the sections after it,
    ' and the headers that point into them, by the change in its size.
    Private Function ReplaceSection(ByVal image As Byte(), ByVal h As PeHeaders, ByVal root As Node) As Byte()
        Dim s = h.ResourceSection
        Dim va = BitConverter.ToInt32(image, s + 12), virtualSize = BitConverter.ToInt32(image, s + 8)
        Dim rawSize = BitConverter.ToInt32(image, s + 16), rawStart = BitConverter.ToInt32(image, s + 20)
        Dim sectionAlignment = BitConverter.ToInt32(image, h.OptionalHeader + 32), fileAlignment = BitConverter.ToInt32(image, h.OptionalHeader + 36)
        Dim section = BuildSection(root, va)
        Dim newRawSize = Align(section.Length, fileAlignment)
        Dim rawDelta = newRawSize - rawSize
        Dim virtualDelta = Align(section.Length, sectionAlignment) - Align(virtualSize, sectionAlignment)
        Dim result(image.Length + rawDelta - 1) As Byte
        Array.Copy(image, result, rawStart)
        section.CopyTo(result, rawStart)
        Array.Copy(image, rawStart + rawSize, result, rawStart + newRawSize, image.Length - rawStart - rawSize)
        Put(result, s + 8, section.Length)
        Put(result, s + 16, newRawSize)
        For other = h.Sections To h.Sections + 40 * (h.SectionCount - 1) Step 40
            Shift(result, other + 12, va, virtualDelta)
            Shift(result, other + 20, rawStart, rawDelta)
        Next
        ' The certificate table (directory 4) and the symbol table are placed by file offset, the
        ' other directories by RVA.
        For d = 0 To h.DirectoryCount - 1
            If d = 4 Then Shift(result, h.Directories + 8 * d, rawStart, rawDelta) Else Shift(result, h.Directories + 8 * d, va, virtualDelta)
        Next
        Shift(result, h.Coff + 8, rawStart, rawDelta)
        Put(result, h.Directories + 8 * 2, va)
        Put(result, h.Directories + 8 * 2 + 4, section.Length)
        Put(result, h.OptionalHeader + 8, BitConverter.ToInt32(image, h.OptionalHeader + 8) + rawDelta)
        Put(result, h.OptionalHeader + 56, BitConverter.ToInt32(image, h.OptionalHeader + 56) + virtualDelta)
        Return result
    End Function

    ' Moves the address at offset by delta when it lies past start.
    Private Sub Shift(ByVal image As Byte(), ByVal offset As Integer, ByVal start As Integer, ByVal delta As Integer)
        Dim value = BitConverter.ToInt32(image, offset)
        If value > start Then Put(image, offset, value + delta)
    End Sub

    Private Function Align(ByVal value As Integer, ByVal alignment As Integer) As Integer
        Return ((value + alignment - 1) \ alignment) * alignment
    End Function

    Private Sub Put(ByVal buffer As Byte(), ByVal offset As Integer, ByVal value As Integer)
        BitConverter.GetBytes(value).CopyTo(buffer, offset)
    End Sub

    Private Sub PutShort(ByVal buffer As Byte(), ByVal offset As Integer, ByVal value As Integer)
        BitConverter.GetBytes(CUShort(value)).CopyTo(buffer, offset)
    End Sub

End Module
