''' <summary>
''' Shows a folder browser in a TreeView that loads its contents on demand, with a "My Computer"
''' root holding one node per ready drive. Each folder node is keyed by its full path, so Nodes.Find
''' and the node Name turn paths into nodes and back. A child node with text "." stands in until its
''' parent is expanded or selected; FolTreAdd then adds the real subfolders and records the node in
''' PrcLst so it is filled once. IsInit mutes the tree handlers while FolTreInit rebuilds the tree.
''' CurPth is restored when the handle is created, saved when it is destroyed, and updated before
''' PathSelected is raised.
''' </summary>
Public Class SupCtlDirTree
  ''' <summary>
  ''' CurPth is the last folder confirmed readable, and Path falls back to it when nothing is
  ''' selected.
  ''' </summary>
  Private CurPth As String = "C:\"
  Private IsInit As Boolean = False
  ''' <summary>
  ''' PrcLst holds the FullPath of every node already filled, so a node is scanned once until the
  ''' handle is recreated.
  ''' </summary>
  Private PrcLst As New List(Of String)
#Region "User Control Boilerplate Code"

  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

#End Region

#Region "Folder Tree"
  ''' <summary>
  ''' A folder is hidden if its name starts with "$", if its name in upper case is in FolLst, or if
  ''' its whole attribute value is not one of the integers in AttLst. Combined flags count only when
  ''' that exact sum is in the list.
  ''' </summary>
  Private Function DirIsShown(DirNam As String) As Boolean
    Dim L_Rtn As Boolean = True

    Dim L_DirInf As New System.IO.DirectoryInfo(DirNam)

    'see http://msdn.microsoft.com/en-us/library/system.io.fileattributes.aspx for the enumeration definitions
    Dim AttLst As New List(Of Integer)({16, 17, 22, 23, 48, 54, 2064, 2070, 8208, 8209, 8210, 8211, 8214, 8240})

    Dim FolLst As New List(Of String)({"BOOT", "CONFIG.MSI", "RECYCLER", "$RECYCLE.BIN", "RECOVERY", _
                                       "SYSTEM RECOVERY", "SYSTEM VOLUME INFORMATION"})
    If L_DirInf.Name.StartsWith("$") Then
      L_Rtn = False
    ElseIf Not AttLst.Contains(L_DirInf.Attributes) Then
      L_Rtn = False
    ElseIf FolLst.Contains(L_DirInf.Name.ToUpper) Then
      L_Rtn = False
    End If

    DirIsShown = L_Rtn

  End Function

  ''' <summary>
  ''' Returns False when listing the subfolders throws for any reason, so unreadable folders are
  ''' caught here rather than breaking the fill loop.
  ''' </summary>
  Private Function DirIsValid(DirNam As String) As Boolean
    Dim L_Rtn As Boolean = True
    Dim L_DirInf As New System.IO.DirectoryInfo(DirNam)
    Try
      Dim iTmp As Integer = L_DirInf.GetDirectories.Length
    Catch ex As Exception
      L_Rtn = False
    End Try

    DirIsValid = L_Rtn
  End Function

  Private Sub FolTreAdd(ParNod As TreeNode)
    If Not ParNod Is Nothing Then
      If Not PrcLst.Contains(ParNod.FullPath) Then


        ' The node key is the full path for folders and the drive root, such as "C:\", for drives.
        If DirIsShown(ParNod.Name) Then
          Dim DirFol As New System.IO.DirectoryInfo(ParNod.Name)
          For Each SubFol As System.IO.DirectoryInfo In DirFol.GetDirectories
            If DirIsShown(SubFol.FullName) Then
              Dim NewNod As TreeNode = ParNod.Nodes.Add(SubFol.FullName, SubFol.Name, 5, 5)
              If DirIsValid(SubFol.FullName) Then
                If SubFol.GetDirectories.Length > 0 Then
                  ' The placeholder is added only when subfolders exist, so empty folders show no
                  ' expand glyph.
                  NewNod.Nodes.Add(".")
                End If
              Else
                ' Unreadable folders get no placeholder and are marked red.
                NewNod.ForeColor = Drawing.Color.Red
              End If
            End If
          Next SubFol
        End If
        ' The node is recorded even when it is not shown, so it is never scanned again.
        PrcLst.Add(ParNod.FullPath)
      End If
    End If
  End Sub

  Private Sub FolTre_AfterExpand(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles FolTre.AfterExpand
    If Not IsInit Then
      ' Only nodes that still hold the placeholder are filled.
      If e.Node.FirstNode.Text = "." Then
        FolTre.Nodes.Remove(e.Node.FirstNode)
        FolTreAdd(e.Node)
      End If
    End If
  End Sub

  Private Sub FolTre_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles FolTre.AfterSelect
    If Not IsInit Then

      If e.Node.Nodes.Count > 0 Then
        FolTreAdd(e.Node)
      End If

      ' The root key "Root" is not a path, and only readable folders update CurPth and raise the
      ' event.
      If Not FolTre.SelectedNode.Name = "Root" Then
        If DirIsValid(FolTre.SelectedNode.Name) Then
          CurPth = FolTre.SelectedNode.Name
          RaiseEvent PathSelected(sender, e)
        End If
      End If

    End If


  End Sub

  Private Sub FolTreInit()
    ' Without this flag, the Expand call below would trigger the AfterExpand handler during the
    ' rebuild.
    IsInit = True

    FolTre.Nodes.Clear()

    Dim RooNod As TreeNode = FolTre.Nodes.Add("Root", "My Computer", 0, 0)

    For Each dsk As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()
      If dsk.IsReady Then
        Dim Img As Short
        Select Case dsk.DriveType
          Case System.IO.DriveType.CDRom
            Img = 2
          Case System.IO.DriveType.Fixed
            Img = 1
          Case System.IO.DriveType.Network
            Img = 3
          Case System.IO.DriveType.Removable
            Img = 4
          Case Else
            Img = 2
        End Select

        Dim DrvLtr As String = dsk.RootDirectory.ToString.ToUpper
        ' A root of "C:\" with the label "Data" gives "Data (C:) ", because Mid drops the trailing
        ' backslash.
        Dim DrvTxt As String = dsk.VolumeLabel & " (" & Mid(DrvLtr, 1, Len(DrvLtr) - 1) & ") "
        Dim NewNod As TreeNode = RooNod.Nodes.Add(DrvLtr, DrvTxt, Img, Img)
        NewNod.Nodes.Add(".")
      End If 'ready
    Next
    RooNod.Expand()
    IsInit = False
  End Sub

  Private Sub FolTreSet(TarFol As String)
    Dim TarNod As TreeNode
    If System.IO.Directory.Exists(TarFol) Then
      TarNod = FolTre.Nodes(TarFol)
      If TarNod Is Nothing Then

        Dim CurNod As TreeNode
        Dim CurPth As String = ""


        ' "C:\Data\Temp" builds the prefixes "C:\", "C:\Data" and "C:\Data\Temp", matching the
        ' node keys. Each node found is filled and expanded so the next level exists before it is
        ' searched.
        Dim PthAry() As String = TarFol.Split("\"c)
        For Idx As Integer = 0 To PthAry.Length - 1
          If Idx = 0 Then
            CurPth &= PthAry(Idx) & "\"
          ElseIf Idx = 1 Then
            CurPth &= PthAry(Idx)
          Else
            CurPth &= "\" & PthAry(Idx)
          End If

          Dim TmpAry() As TreeNode = FolTre.Nodes.Find(CurPth, True)

          If TmpAry.Length > 0 Then
            CurNod = TmpAry(0)
            FolTreAdd(CurNod)
            CurNod.Expand()
          End If
        Next Idx

      End If
    End If

    ' If the path is not in the tree, the selection is cleared.
    Dim FndAry() As TreeNode = FolTre.Nodes.Find(TarFol, True)
    If FndAry.Length > 0 Then TarNod = FndAry(0) Else TarNod = Nothing
    FolTre.SelectedNode = TarNod
    FolTre.Focus()
  End Sub
  Private Sub MainCont_HandleCreated(sender As Object, e As System.EventArgs) Handles MyBase.HandleCreated
    ' The tree must be built before FolTreSet can find and expand nodes. A path that cannot be
    ' found resets CurPth to "C:\".
    CurPth = RegGetValue("ToolPac", "AppGenSet", "CurPth", "C:\")
    PrcLst.Clear()
    FolTreInit()
    FolTreSet(CurPth)
    Dim PthAry() As TreeNode = FolTre.Nodes.Find(CurPth, True)
    If PthAry.Length > 0 Then
      FolTre.SelectedNode = PthAry(0)
      CurPth = FolTre.SelectedNode.Name
    Else
      CurPth = "C:\"
    End If

  End Sub

  Private Sub MainCont_HandleDestroyed(sender As Object, e As System.EventArgs) Handles MyBase.HandleDestroyed
    RegPutValue("ToolPac", "AppGenSet", "CurPth", CurPth)
  End Sub

  ''' <summary>
  ''' The selected node's key is returned, which is "Root" when the root is selected.
  ''' </summary>
  ReadOnly Property Path
    Get
      If FolTre.SelectedNode Is Nothing Then Return CurPth
      Return FolTre.SelectedNode.Name
    End Get
  End Property

  Event PathSelected(sender As Object, e As EventArgs)

#End Region
End Class
