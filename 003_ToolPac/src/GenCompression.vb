' Compresses and extracts files. A single file is gzipped or un-gzipped through
' System.IO.Compression.GZipStream. Zip archives are built from a folder, extracted whole or by
' entry name, and listed through Ionic.Zip. Each method opens and closes its own streams or
' archive, so calls share no state.
Imports Ionic.Zip
Imports System.IO
Imports System.IO.Compression

Public Module GenCompression

    Public Sub CompressBz2(ByVal SrcFil As String, ByVal TarZip As String)

    End Sub

    Public Sub CompressGzip(ByVal SrcFil As String, ByVal TarZip As String)
        Using InpFil As FileStream = File.OpenRead(SrcFil)
        Using OutFil As FileStream = File.Create(TarZip)
        ' The whole source is read into one buffer sized from its length, so memory use equals the
        ' file size, and CInt throws OverflowException for a file longer than Int32.MaxValue
        ' bytes.
        Dim Buffer(CInt(InpFil.Length) - 1) As Byte
        InpFil.Read(Buffer, 0, Buffer.Length)

        ' Disposing the gzip stream writes its final block and footer. Because no leaveOpen
        ' argument is given, it also closes OutFil.
        Using GZpFil As New GZipStream(OutFil, CompressionMode.Compress)
            GZpFil.Write(Buffer, 0, Buffer.Length)
        End Using

        InpFil.Close()
        OutFil.Close()
        End Using
        End Using
    End Sub

    Public Sub CompressZip(ByVal SrcFol As String, ByVal TarZip As String)
        ' Deleting first makes the archive hold only this folder's contents. File.Delete does
        ' nothing when the file is absent.
        File.Delete(TarZip)
        Using ZipFil As ZipFile = New ZipFile(TarZip)
            ZipFil.AddDirectory(SrcFol)
            ZipFil.Save()
        End Using
    End Sub

    Public Sub DecompressBz2(ByVal SrcFil As String, ByVal TarFil As String)

    End Sub

    Public Sub DecompressGzip(SrcFil As String, TarFil As String)
        Using OpnFil As FileStream = New FileStream(SrcFil, FileMode.Open)
            Using ExtFil As FileStream = New FileStream(TarFil, FileMode.Create)
                ' Passing False for leaveOpen means disposing the gzip stream also closes OpnFil.
                ' CopyTo moves the data in chunks instead of holding the whole file in memory.
                Using GZpFil As GZipStream = New GZipStream(OpnFil, CompressionMode.Decompress, False)
                    GZpFil.CopyTo(ExtFil)
                End Using
                OpnFil.Close()
                ExtFil.Close()
            End Using
        End Using
    End Sub

    Public Sub DecompressZip(ByVal SrcZip As String, ByVal TarFol As String)
        Using ZipFil As ZipFile = ZipFile.Read(SrcZip)
            ZipFil.ExtractAll(TarFol, ExtractExistingFileAction.OverwriteSilently)
        End Using
    End Sub

    Public Sub DecompressFile(ByVal SrcZip As String, ByVal EmbFil As String, ByVal TarFol As String)
        Dim NewZip As ZipEntry
        Using ZipFil As ZipFile = ZipFile.Read(SrcZip)
            For Each NewZip In ZipFil
                ' The comparison ignores case but matches the whole stored entry name, folder path
                ' included. Every matching entry is extracted, and when nothing matches TarFol is
                ' left untouched.
                If NewZip.FileName.ToUpper = EmbFil.ToUpper Then
                    NewZip.Extract(TarFol, ExtractExistingFileAction.OverwriteSilently)
                End If
            Next
        End Using
    End Sub

    Public Function FolderContents(ByVal SrcZip As String) As List(Of String)
        Dim NewZip As ZipEntry
        Dim FolCon As New List(Of String)
        Using ZipFil As ZipFile = ZipFile.Read(SrcZip)
            For Each NewZip In ZipFil
                FolCon.Add(NewZip.FileName)
            Next
        End Using
        Return FolCon
    End Function

End Module
