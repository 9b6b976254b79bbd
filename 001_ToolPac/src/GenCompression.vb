' Thin wrappers over System.IO.Compression: gzip for single files, zip for whole folders, and
' listing or extracting single zip entries. Each method opens and disposes its own streams or
' archive, so calls share no state and need no particular order.
Imports System.IO
Imports System.IO.Compression

Public Module GenCompression

    Public Sub CompressBz2(SrcFil As String, TarZip As String)
        'Compresses the given file, using tar.bz2 methods.
        'This is not supported on vb.net SDK versions 4.7 or below.
    End Sub

    Public Sub CompressGzip(SrcFil As String, TarZip As String)
        Dim BytFil As Byte()
        ' The whole source is held in one array sized from its length, which must fit in an
        ' Integer; TarZip is created or overwritten before any data is written.
        Using InFilStr As FileStream = File.OpenRead(SrcFil), OutFilStr As FileStream = File.Create(TarZip)
            BytFil = New Byte(CInt(InFilStr.Length) - 1) {}

            InFilStr.Read(BytFil, 0, BytFil.Length)

            ' Disposing the GZipStream flushes the last block and the gzip footer and, since
            ' leaveOpen is off, also closes OutFilStr.
            Using GZpStr As New System.IO.Compression.GZipStream(OutFilStr, CompressionMode.Compress)
                GZpStr.Write(BytFil, 0, BytFil.Length)

            End Using

            InFilStr.Close()
            OutFilStr.Close()
        End Using

    End Sub

    Public Sub CompressZip(SrcFol As String, TarZip As String)
        ' Entries are stored relative to SrcFol, without the folder's own name
        ' (includeBaseDirectory False); the framework throws if TarZip already exists.
        ZipFile.CreateFromDirectory(SrcFol, TarZip, CompressionLevel.Optimal, False)
    End Sub

    Public Sub DecompressBz2(SrcFil As String, TarFil As String)
        'Decompresses the given file, using tar.bz2 methods.
        'This is not supported on vb.net SDK versions 4.7 or below.

    End Sub

    Public Sub DecompressGzip(SrcFil As String, TarFil As String)
        Using InpFil As FileStream = New FileStream(SrcFil, FileMode.Open)
            Using OutFil As FileStream = New FileStream(TarFil, FileMode.Create)
                ' This is only a chunk buffer; the loop reads until Read returns 0, so output
                ' of any size still comes through whole.
                Dim TmpBys() As Byte = New Byte(81919) {}
                ' With leaveOpen False, disposing this stream also closes InpFil.
                Using DptStr As GZipStream = New GZipStream(InpFil, CompressionMode.Decompress, False)
                    Dim TmpRed As Integer = DptStr.Read(TmpBys, 0, TmpBys.Length)
                    Do While TmpRed > 0
                        OutFil.Write(TmpBys, 0, TmpRed)
                        TmpRed = DptStr.Read(TmpBys, 0, TmpBys.Length)
                    Loop
                End Using
                InpFil.Close()
                OutFil.Close()
            End Using
        End Using

    End Sub

    Public Sub DecompressZip(SrcZip As String, TarFol As String)
        ' Every entry is extracted under TarFol, and the framework throws instead of overwriting a
        ' file that already exists there.
        ZipFile.ExtractToDirectory(SrcZip, TarFol)

    End Sub

    Public Sub DecompressFile(SrcZip As String, EmbFil As String, TarFol As String)

        ' Names match without regard to case through ToUpper, and each matching entry is written
        ' with overwrite on. The target is TarFol & EmbFil by plain concatenation, so TarFol needs
        ' a trailing separator, and any folders inside EmbFil are created first.
        Using ZipArc As ZipArchive = ZipFile.OpenRead(SrcZip)
            For Each Entry As ZipArchiveEntry In ZipArc.Entries
                If Entry.FullName.ToUpper = EmbFil.ToUpper Then
                    If Path.GetDirectoryName(TarFol & EmbFil) <> "" Then Directory.CreateDirectory(Path.GetDirectoryName(TarFol & EmbFil))
                    Entry.ExtractToFile(TarFol & EmbFil, True)
                End If
            Next Entry
        End Using

    End Sub

    Public Function FolderContents(SrcZip As String) As List(Of String)
        Dim ConLst As New List(Of String)

        ' Lists every entry's FullName in archive order, folder entries included.
        Using ZipArc As ZipArchive = ZipFile.OpenRead(SrcZip)
            For Each TmpEnt As ZipArchiveEntry In ZipArc.Entries
                ConLst.Add(TmpEnt.FullName)
            Next

        End Using

        Return ConLst

    End Function

End Module
