''' <summary>
''' Per gestire i percorsi delle cartelle
''' </summary>
Public Class SupCtlDirTree

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Last chosen folder. It is read from the registry when the handle is created and saved when
    ''' it is destroyed.
    ''' </summary>
    Private CurPth As String = "C:\"

    ' A folder that is determined to be INvalid will be listed in red
    ' I always list Invalid folders because, whila I cannot do this with the standard dialog,
    ' I do it and once selected a red folder that I really need fo read, it says that it cannot be accessed. due to denied permission.

    Public Event PathSelected(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' True while the tree is rebuilt, so the expand and select handlers do nothing meanwhile.
    ''' </summary>
    Private IsInit As Boolean = False

    ''' <summary>
    ''' A folder is shown only if its name does not start with "$", it is not in the excluded names,
    ''' and its whole attribute value is one of the listed sums. For example, 48 = Directory 16 +
    ''' Archive 32 is shown, but 1040 = Directory 16 + ReparsePoint 1024 is hidden.
    ''' </summary>
    Private Function DirIsShown(ByVal DirNam As String) As Boolean
        ' One folder will be listed or not according to the NON existence of these attributes
        ' https://msdn.microsoft.com/it-it/library/system.io.fileattributes(v=vs.110).aspx
        ' C'è da dire che queste non sono tutte
        '
        '    0   Normale   File standard senza attributi speciali. Questo attributo è valido solo se usato da solo.
        '    1   Sola Lettura  File di sola lettura. Le applicazioni possono leggere il file, ma non possono scriverlo o eliminarlo.
        '    2   Nascosto  File nascosto. Non è incluso in una normale trascrizione.
        '    4   Di sistema    File usato dal sistema.
        '   16   Directory File che è una directory.
        '   32   Archivio Archivio File integrito in base al backup o all’eliminazione.
        '   64   Periferica   Non è usato.
        '  128   Temporaneo  File usato per memorizzare temporaneamente i dati di un'applicazione
        '  256   Basso livello File senza buffering in fase di accesso diretto tramite applicazioni.
        '  512   Riparse Point   Punto di riparse.
        ' 1024   Comprimi File comrpesso
        ' 2048   Offline File i cui contenuti non sono immediatamente disponibili.
        ' 4096   Non indicizzato  File i cui contenuti non sono stati indicizzati dall’indicizzatore contenuto del sistema operativo.
        ' 8192   Cifrati File cifrato. Le applicazioni che cifrano i file per default impostano questo valore per i file appena creati.

        ' These other folders will ALWAYS be invalid:
        '   "BOOT" 
        '   "CONFIG.MSI" 
        '   "RECYCLER" 
        '   "$RECYCLE.BIN" 
        '   "RECOVERY" 
        '   "SYSTEM RECOVERY" 
        '   "SYSTEM VOLUME INFORMATION"
        '
        ' Folders beginning with "$" will be always invalid

        Dim DirIsOK As Boolean = True

        Dim CurDirInfo As New IO.DirectoryInfo(DirNam)


        Dim IniCol As New List(Of Integer)({16, 17, 22, 23, 48, 54, 2064, 2070, 8208, 8209, 8210, 8211, 8214, 8240})
        Dim EndCol As New List(Of String)({"BOOT", "CONFIG.MSI", "RECYCLER", "$RECYCLE.BIN", "RECOVERY", "SYSTEM RECOVERY", "SYSTEM VOLUME INFORMATION"})

        If CurDirInfo.Name.StartsWith("$") Then
            DirIsOK = False
        ElseIf Not IniCol.Contains(CurDirInfo.Attributes) Then
            DirIsOK = False
        ElseIf EndCol.Contains(CurDirInfo.Name.ToUpper) Then
            DirIsOK = False
        End If


        Return DirIsOK

    End Function

    ''' <summary>
    ''' A folder counts as valid only if its subfolders can be listed. Any exception, such as denied
    ''' access, makes it invalid.
    ''' </summary>
    Private Function DirIsValid(ByVal DirNam As String) As Boolean
        Dim DirIsOK As Boolean = True
        Dim CurDirInfo As New IO.DirectoryInfo(DirNam)
        Try
            Dim SubDirCount As Integer = CurDirInfo.GetDirectories.Length
        Catch ex As Exception
            DirIsOK = False
        End Try
        Return DirIsOK
    End Function

    ''' <summary>
    ''' FullPath of every node already filled, so each node's children are added only once.
    ''' </summary>
    Private PrcLst As New List(Of String)

    Private Sub FolTreAdd(ByVal ParNod As TreeNode)

        If ParNod Is Nothing OrElse PrcLst.Contains(ParNod.FullPath) Then Exit Sub

        If DirIsShown(ParNod.Name) Then
            Dim ParNodInf As New IO.DirectoryInfo(ParNod.Name)

            Dim SubDirLst As IO.DirectoryInfo() = ParNodInf.GetDirectories
            For Each CurDirNam As IO.DirectoryInfo In SubDirLst
                If DirIsShown(CurDirNam.FullName) Then
                    Dim SubNod As TreeNode = ParNod.Nodes.Add(CurDirNam.FullName, CurDirNam.Name, 5, 5)
                    If DirIsValid(CurDirNam.FullName) Then
                        ' If a subfolder has subfolders
                        If CurDirNam.GetDirectories.Length > 0 Then SubNod.Nodes.Add(".")
                    Else
                        ' An invalid subfolder will be listed in red
                        SubNod.ForeColor = Color.Red
                    End If

                End If

            Next
        End If
        ' The node is recorded even when it is not shown, so it is not read again.
        PrcLst.Add(ParNod.FullPath)
    End Sub

    Private Sub FolTre_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles FolTre.AfterExpand

        If IsInit Then Exit Sub

        If e.Node.FirstNode.Text = "." Then
            FolTre.Nodes.Remove(e.Node.FirstNode)
            FolTreAdd(e.Node)
        End If

    End Sub

    Private Sub FolTre_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles FolTre.AfterSelect

        If IsInit Then Exit Sub

        ' Selecting a node with children also fills it.
        If e.Node.Nodes.Count > 0 Then FolTreAdd(e.Node)

        ' The root node and unreadable folders neither change CurPth nor raise PathSelected.
        If FolTre.SelectedNode.Name <> "Root" AndAlso DirIsValid(FolTre.SelectedNode.Name) Then
            CurPth = FolTre.SelectedNode.Name
            RaiseEvent PathSelected(sender, e)
        End If

    End Sub

    Private Sub FolTreInit()
        IsInit = True

        FolTre.Nodes.Clear()
        Dim RooNod As TreeNode = FolTre.Nodes.Add("Root", "My Computer", 0, 0)
        Dim SelNod As TreeNode


        Dim DriLst As IO.DriveInfo() = IO.DriveInfo.GetDrives
        Dim RefNam As String
        Dim CurTxt As String
        For Each CurDri As IO.DriveInfo In DriLst
            ' Drives that are not ready, such as an empty CD drive, are skipped before VolumeLabel
            ' is read.
            If CurDri.IsReady Then
                Dim TypInd As Short

                ' These indexes follow the ImgLst order. Unknown drive types use the CD image.
                Select Case CurDri.DriveType
                    Case IO.DriveType.CDRom
                        TypInd = 2
                    Case IO.DriveType.Fixed
                        TypInd = 1
                    Case IO.DriveType.Network
                        TypInd = 3
                    Case IO.DriveType.Removable
                        TypInd = 4
                    Case Else
                        TypInd = 2
                End Select

                ' The key is the upper-case root, e.g. "C:\". The label drops the trailing
                ' backslash, e.g. "Data (C:) ".
                RefNam = CurDri.RootDirectory.ToString.ToUpper
                CurTxt = CurDri.VolumeLabel & " (" & Mid(RefNam, 1, Len(RefNam) - 1) & ") "

                SelNod = RooNod.Nodes.Add(RefNam, CurTxt, TypInd, TypInd)
                SelNod.Nodes.Add(".")

            End If
        Next

        RooNod.Expand()

        IsInit = False

    End Sub

    Private Sub FolTreSet(ByVal TarFol As String)

        Dim SelNod As TreeNode

        If IO.Directory.Exists(TarFol) Then

            ' This looks only at top-level keys, where only "Root" lives.
            SelNod = FolTre.Nodes(TarFol)
            If SelNod Is Nothing Then

                Dim CurNod As TreeNode
                Dim CurFolApr As String()
                Dim CurPth As String = ""
                Dim SubNodLst As TreeNode()

                ' For example, "D:\Work\Cad" builds "D:\", then "D:\Work", then "D:\Work\Cad",
                ' matching the FullName keys of the nodes.
                CurFolApr = TarFol.Split(IO.Path.DirectorySeparatorChar)


                For CurIdx As Integer = 0 To CurFolApr.Length - 1

                    If CurIdx = 0 Then
                        CurPth &= CurFolApr(CurIdx) & IO.Path.DirectorySeparatorChar
                    ElseIf CurIdx = 1 Then
                        CurPth &= CurFolApr(CurIdx)
                    Else
                        CurPth &= IO.Path.DirectorySeparatorChar & CurFolApr(CurIdx)
                    End If

                    SubNodLst = FolTre.Nodes.Find(CurPth, True)

                    If SubNodLst.Length > 0 Then
                        CurNod = SubNodLst(0)
                        ' Each level is filled and expanded so the next level's node exists for
                        ' the next Find.
                        FolTreAdd(CurNod)
                        CurNod.Expand()
                    End If

                Next

            End If
        End If

        Dim FndLst As TreeNode() = FolTre.Nodes.Find(TarFol, True)
        If FndLst.Length > 0 Then SelNod = FndLst(0) Else SelNod = Nothing
        FolTre.SelectedNode = SelNod
        FolTre.Focus()

    End Sub

    Private Sub MainCont_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleCreated
        CurPth = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "CurPth", "C:\")
        ' The tree is rebuilt, so paths left in the list would stop the new nodes from being
        ' filled.
        PrcLst.Clear()
        FolTreInit()
        FolTreSet(CurPth)

        ' If the saved folder is not in the tree, CurPth falls back to "C:\".
        Dim SltDirLst As TreeNode() = FolTre.Nodes.Find(CurPth, True)
        If SltDirLst.Length > 0 Then
            FolTre.SelectedNode = SltDirLst(0)
            CurPth = FolTre.SelectedNode.Name
        Else
            CurPth = "C:\"
        End If
    End Sub

    Private Sub MainCont_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "CurPth", CurPth)
    End Sub

    ''' <summary>
    ''' Returns the selected node's key, which is the folder's full path, or "Root" for the top
    ''' node.
    ''' </summary>
    Public ReadOnly Property Path() As Object
        Get
            If FolTre.SelectedNode Is Nothing Then Return CurPth
            Return FolTre.SelectedNode.Name
        End Get
    End Property


End Class
