Imports System.IO
Imports System.Text

''' <summary>
''' Builds small LHA archives inside the test and checks that Archiver.UnLha extracts them into
''' subfolders, returns False on a CRC mismatch and throws on input that is not an archive.
''' </summary>
Public Class ArchiverTests

    ''' <summary>
    ''' 無圧縮（-lh0-）のレベル0ヘッダでLHA書庫を作る
    ''' </summary>
    Private Shared Sub MakeArchive(ByVal strPath As String, ByVal objFiles As Dictionary(Of String, String))
        ' Each entry is written as a header length byte, a checksum byte, the header, then the raw
        ' data, because no compression is used.
        Using objArchive As New BinaryWriter(File.Create(strPath))
            For Each objFile As KeyValuePair(Of String, String) In objFiles
                Dim bytData() As Byte = Encoding.UTF8.GetBytes(objFile.Value)
                Dim objHeader As New MemoryStream()
                Using objWriter As New BinaryWriter(objHeader)
                    objWriter.Write(Encoding.ASCII.GetBytes("-lh0-"))
                    objWriter.Write(bytData.Length)             '格納サイズ
                    objWriter.Write(bytData.Length)             '元のサイズ
                    objWriter.Write(&H210000)                   '1980/01/01
                    ' Attribute byte, header level 0, then the name length; the length must fit in
                    ' one byte.
                    objWriter.Write(New Byte() {&H20, 0, CByte(objFile.Key.Length)})
                    ' Names are written as ASCII, so Key.Length equals the byte count only for
                    ' ASCII names; the backslash in "sub\b.txt" is stored as is.
                    objWriter.Write(Encoding.ASCII.GetBytes(objFile.Key))
                    ' CRC-16 of the stored data; BinaryWriter writes the UShort low byte first.
                    objWriter.Write(Crc16(bytData))
                End Using
                Dim bytHeader() As Byte = objHeader.ToArray()
                ' The checksum is the low 8 bits of the sum of all header bytes, and the length
                ' byte excludes these two leading bytes.
                objArchive.Write(New Byte() {CByte(bytHeader.Length), CByte(bytHeader.Sum(Function(bytWk) bytWk) And &HFF)})
                objArchive.Write(bytHeader)
                objArchive.Write(bytData)
            Next
            ' A header length of zero marks the end of the archive.
            objArchive.Write(CByte(0))
        End Using
    End Sub

    ''' <summary>
    ''' Bitwise CRC-16 with the reflected polynomial &amp;HA001 and a start value of 0; an empty
    ''' array gives 0.
    ''' </summary>
    Private Shared Function Crc16(ByVal bytData() As Byte) As UShort
        Dim intCrc As Integer = 0
        For Each bytWk As Byte In bytData
            intCrc = intCrc Xor bytWk
            For intCnt As Integer = 1 To 8
                intCrc = If((intCrc And 1) = 1, (intCrc >> 1) Xor &HA001, intCrc >> 1)
            Next
        Next
        ' intCrc never exceeds 16 bits, since it starts at 0 and each step only shifts right or
        ' XORs with values below &H10000, so CUShort cannot overflow.
        Return CUShort(intCrc)
    End Function

    <Fact>
    Public Sub Extract_CreatesTargetAndWritesEachFile()
        ' A GUID makes the directory unique, so parallel or repeated runs do not share files.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "lha" & Guid.NewGuid().ToString("N"))
        Dim objFiles As New Dictionary(Of String, String) From {{"a.txt", "hello"}, {"sub\b.txt", "日本"}}
        Directory.CreateDirectory(strDir)
        MakeArchive(Path.Combine(strDir, "test.lzh"), objFiles)

        ' The "out" directory does not exist beforehand, so Extract has to create it.
        Assert.True(Archiver.UnLha.Extract(Path.Combine(strDir, "test.lzh"), Path.Combine(strDir, "out")))
        Assert.Equal("hello", File.ReadAllText(Path.Combine(strDir, "out", "a.txt")))
        Assert.Equal("日本", File.ReadAllText(Path.Combine(strDir, "out", "sub", "b.txt")))
    End Sub

    <Fact>
    Public Sub Extract_ReturnsFalseWhenDataIsBroken()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "lha" & Guid.NewGuid().ToString("N"))
        Dim strPath As String = Path.Combine(strDir, "broken.lzh")
        Directory.CreateDirectory(strDir)
        MakeArchive(strPath, New Dictionary(Of String, String) From {{"a.txt", "hello"}})
        Dim bytArchive() As Byte = File.ReadAllBytes(strPath)
        ' The final byte is the end marker, so Length - 2 is the last byte of "hello", turning the
        ' data into "hellX".
        bytArchive(bytArchive.Length - 2) = AscW("X"c)                 'データを壊してCRCを合わなくする
        File.WriteAllBytes(strPath, bytArchive)

        Assert.False(Archiver.UnLha.Extract(strPath, Path.Combine(strDir, "out")))
    End Sub

    <Fact>
    Public Sub Extract_RejectsFileThatIsNotLha()
        Dim strPath As String = Path.GetTempFileName()
        File.WriteAllText(strPath, "not an archive")
        ' Assert.Throws requires the exact type Exception, not a subclass.
        Dim objEx As Exception = Assert.Throws(Of Exception)(Function() Archiver.UnLha.Extract(strPath, strPath & ".out"))
        Assert.StartsWith("圧縮ファイルに問題があるため、解凍することが出来ません。", objEx.Message)
    End Sub

    <Fact>
    Public Sub Version_GivesNumber()
        Assert.True(Archiver.UnLha.Version > 0)
    End Sub

End Class
