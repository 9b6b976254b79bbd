' Stand-in for one Visual Basic run-time member that fails under Mono: My.Computer.FileSystem.DeleteFile(file, showUI,
' recycle), which Mono's run-time hands to DeleteDirectory, so that no file reaches the Recycle Bin. The unchanged call
' reaches this FileSystem instead; it is the run-time's own FileIO.FileSystem for every other member.
Namespace My
    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As New TrashFileSystem()
    End Class

    Friend Class TrashFileSystem
        Inherits FileIO.FileSystem

        Public ReadOnly Property SpecialDirectories As New FileIO.SpecialDirectories()

        ''' <summary>
        ''' Sends the file to the desktop's trash folder (Trash in the user's data folder): the file moves to Trash/files
        ''' under a name not yet taken there, and Trash/info records where it came from and when, so it can be restored.
        ''' </summary>
        Public Overloads Shared Sub DeleteFile(file As String, showUI As FileIO.UIOption, recycle As FileIO.RecycleOption)
            Dim Trash As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Trash")
            Dim Name As String = IO.Path.GetFileName(file)
            Dim Num As Integer = 1
            While IO.File.Exists(IO.Path.Combine(Trash, "files", Name)) OrElse IO.File.Exists(IO.Path.Combine(Trash, "info", Name & ".trashinfo"))
                Num += 1
                Name = IO.Path.GetFileName(file) & "." & Num
            End While
            IO.Directory.CreateDirectory(IO.Path.Combine(Trash, "files"))
            IO.Directory.CreateDirectory(IO.Path.Combine(Trash, "info"))
            IO.File.Move(file, IO.Path.Combine(Trash, "files", Name))
            IO.File.WriteAllText(IO.Path.Combine(Trash, "info", Name & ".trashinfo"), "[Trash Info]" & vbLf &
                                 "Path=" & Uri.EscapeUriString(IO.Path.GetFullPath(file)) & vbLf & "DeletionDate=" & Now.ToString("yyyy-MM-ddTHH:mm:ss") & vbLf)
        End Sub
    End Class
End Namespace
