Imports System.IO
Imports System.Text

''' <summary>
''' Reads a game's .big archive and writes its entry list and its .bh index.
''' A .big: "BIGF" or "BIG4", the archive size (little-endian UInt32), then big-endian UInt32s:
''' entry count and header size; then for each entry its offset, its size and its name, ASCII,
''' ended by a zero byte.
''' A .bh, as this program writes it: "BHVC", the entry count, then for each entry in archive order
''' its name hash, offset and size, all big-endian UInt32.
''' </summary>
Public Class FifaFSWorker

    Public Property ProgramPath As String
    Public Property FifaPath As String
    Public Property WorkingPath As String
    ''' <summary>
    ''' The archive's name without extension, as "data0".
    ''' </summary>
    Public Property CurrentBigFile As String
    ''' <summary>
    ''' An entry's name, relative to the Game folder.
    ''' </summary>
    Public Property WorkingFile As String

    Private Class BigEntry
        Public Name As String
        Public Offset As UInteger
        Public Size As UInteger
    End Class

    ''' <summary>
    ''' Writes WorkingPath\CurrentBigFile.txt, one entry name a line, lower case, with "/".
    ''' </summary>
    Public Sub PrintFileList()
        Dim names As New List(Of String)
        For Each entry As BigEntry In ReadBigEntries()
            names.Add(NormaliseName(entry.Name))
        Next
        File.WriteAllLines(Path.Combine(WorkingPath, CurrentBigFile & ".txt"), names)
    End Sub

    ''' <summary>
    ''' Writes CurrentBigFile.bh beside the archive, one record for each entry.
    ''' </summary>
    Public Sub GenerateBHFile()
        Dim entries As List(Of BigEntry) = ReadBigEntries()
        Using writer As New BinaryWriter(File.Create(ArchiveFile(".bh")))
            writer.Write(Encoding.ASCII.GetBytes("BHVC"))
            WriteBigEndian(writer, CUInt(entries.Count))
            For Each entry As BigEntry In entries
                WriteBigEndian(writer, NameHash(entry.Name))
                WriteBigEndian(writer, entry.Offset)
                WriteBigEndian(writer, entry.Size)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Removes the record of WorkingFile from CurrentBigFile.bh and lowers its count. A .bh
    ''' without it stays as it is.
    ''' </summary>
    Public Sub DeleteBHReference()
        Dim bh As Byte() = File.ReadAllBytes(ArchiveFile(".bh"))
        Dim count As UInteger = ReadBigEndian(bh, 4)
        Dim hash As UInteger = NameHash(WorkingFile)
        For i As Integer = 0 To CInt(count) - 1
            Dim record As Integer = 8 + i * 12
            If ReadBigEndian(bh, record) = hash Then
                Using writer As New BinaryWriter(File.Create(ArchiveFile(".bh")))
                    writer.Write(bh, 0, 4)
                    WriteBigEndian(writer, count - 1UI)
                    writer.Write(bh, 8, record - 8)
                    writer.Write(bh, record + 12, bh.Length - record - 12)
                End Using
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' The archive's file with that extension, in the Game folder.
    ''' </summary>
    Private Function ArchiveFile(ByVal extension As String) As String
        Return Path.Combine(FifaPath, "Game", CurrentBigFile & extension)
    End Function

    Private Function ReadBigEntries() As List(Of BigEntry)
        Dim entries As New List(Of BigEntry)
        Using reader As New BinaryReader(File.OpenRead(ArchiveFile(".big")))
            Dim magic As String = Encoding.ASCII.GetString(reader.ReadBytes(4))
            If magic <> "BIGF" And magic <> "BIG4" Then Throw New InvalidDataException(CurrentBigFile & ".big is not a BIG archive.")
            reader.ReadUInt32() 'Archive size, little-endian
            Dim count As UInteger = ReadBigEndian(reader.ReadBytes(4), 0)
            reader.ReadBytes(4) 'Header size
            For i As UInteger = 1 To count
                Dim entry As New BigEntry
                entry.Offset = ReadBigEndian(reader.ReadBytes(4), 0)
                entry.Size = ReadBigEndian(reader.ReadBytes(4), 0)
                Dim name As New List(Of Byte)
                Dim b As Byte = reader.ReadByte()
                Do Until b = 0
                    name.Add(b)
                    b = reader.ReadByte()
                Loop
                entry.Name = Encoding.ASCII.GetString(name.ToArray())
                entries.Add(entry)
            Next
        End Using
        Return entries
    End Function

    Private Shared Function NormaliseName(ByVal name As String) As String
        Return name.ToLower.Replace("\", "/")
    End Function

    ''' <summary>
    ''' 32-bit FNV-1 of the normalised name's bytes.
    ''' </summary>
    Private Shared Function NameHash(ByVal name As String) As UInteger
        Dim hash As ULong = 2166136261UL
        For Each b As Byte In Encoding.ASCII.GetBytes(NormaliseName(name))
            hash = ((hash * 16777619UL) And &HFFFFFFFFUL) Xor b
        Next
        Return CUInt(hash)
    End Function

    Private Shared Function ReadBigEndian(ByVal bytes As Byte(), ByVal index As Integer) As UInteger
        Return (CUInt(bytes(index)) << 24) Or (CUInt(bytes(index + 1)) << 16) Or (CUInt(bytes(index + 2)) << 8) Or bytes(index + 3)
    End Function

    Private Shared Sub WriteBigEndian(ByVal writer As BinaryWriter, ByVal value As UInteger)
        Dim bytes As Byte() = BitConverter.GetBytes(value)
        Array.Reverse(bytes)
        writer.Write(bytes)
    End Sub

End Class
