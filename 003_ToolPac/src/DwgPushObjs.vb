' Copies chosen named objects and layouts from the active drawing into each drawing in a list of
' files. On load the form fills a tree with the active drawing's blocks, dimension styles, layers,
' linetypes, layouts, table styles, text styles, UCSs and views, and keeps each source ObjectId in
' the node's Tag. It also strips the check boxes from the root nodes with a Win32 message. Start
' runs DoProcess, which reads each listed file into a side database, clones the checked items into
' it, saves it through a temporary file and writes a status into the list. PrcAct is shared by the
' button and the loop, so a second click stops the run before the next file.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports System.IO
Imports System.Runtime.InteropServices

Imports ToolPac.SupExtEditor
Imports ToolPac.SupGenSystem
Imports ToolPac.SupExtRegistry

Public Class DwgPushObjs

  '**************************************************************************************************

  <StructLayout(LayoutKind.Sequential)>
  Public Structure TVITEM
    ''' <summary>
    ''' Sequential layout matches the Win32 TVITEM structure so it can be marshalled for
    ''' TVM_SETITEM; only mask, hItem, state and stateMask are filled in.
    ''' </summary>
    Public mask As Integer
    Public hItem As IntPtr
    Public state As Integer
    Public stateMask As Integer
    <MarshalAs(UnmanagedType.LPTStr)> Public lpszText As String
    Public cchTextMax As Integer
    Public iImage As Integer
    Public iSelectedImage As Integer
    Public cChildren As Integer
    Public lParam As IntPtr
  End Structure

  ''' <summary>
  ''' TVIF_STATE makes the control read only state and stateMask; TVIS_STATEIMAGEMASK covers bits 12
  ''' to 15, the state-image index that draws a node's check box.
  ''' </summary>
  Public Const TVIF_STATE = &H8
  Public Const TVIS_STATEIMAGEMASK = &HF000
  Public Const TV_FIRST = &H1100
  ''' <summary>
  ''' TV_FIRST + 63, that is &amp;H113F.
  ''' </summary>
  Public Const TVM_SETITEM = TV_FIRST + 63

  <DllImport("user32.dll")>
  Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32,
   ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
  End Function

  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

  Private PrcAct As Boolean = False
  ''' <summary>
  ''' Root nodes created in MainForm_Load; DoProcess uses them as keys that map checked children to
  ''' the owning table in the target drawing.
  ''' </summary>
  Private BlkTop As TreeNode = Nothing
  Private DimTop As TreeNode = Nothing
  Private LayTop As TreeNode = Nothing
  Private LyoTop As TreeNode = Nothing
  Private LtpTop As TreeNode = Nothing
  Private TblTop As TreeNode = Nothing
  Private TxtTop As TreeNode = Nothing
  Private UcsTop As TreeNode = Nothing
  Private VueTop As TreeNode = Nothing

  ''' <summary>
  ''' Registry subkey for this form's settings and the topic passed to ShowHelp.
  ''' </summary>
  Private ObjKey As String = "DwgPusObj"

  ''' <summary>
  ''' Built-in linetypes that are never listed; names are upper-cased before the lookup, so matching
  ''' ignores case.
  ''' </summary>
  Private LtpInv As List(Of String) = New List(Of String)(
    {"BYBLOCK", "BYLAYER", "CONTINUOUS"})

  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

  Private Sub DoProcess()

    If DwgLst.PrcLst.Rows.Count > 0 Then
      Dim Cnt As Integer = 0
      Dim Tot As Integer = DwgLst.PrcLst.Rows.Count

      For Row As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1

        Dim TxtMsg As String = ""

        ' Re-checked on every row so that a Stop click, handled during DoEvents, ends the run
        ' before the next file is opened.
        If PrcAct = False Then Exit Sub
        DwgLst.PrcLst.Rows(Row).Selected = True
        DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = Row
        DoEvents()

        Dim DwgPath As String
        DwgPath = CStr(DwgLst.PrcLst.Rows(Row).Cells(0).Value)

        If Not System.IO.File.Exists(DwgPath) Then
          TxtMsg = "Skipped, Drawing File Missing!"
        ElseIf System.IO.File.Exists(Path.ChangeExtension(DwgPath, ".dwl")) Then
          TxtMsg = "Skipped, Drawing Lock Found!"
        ElseIf (System.IO.File.GetAttributes(DwgPath) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
          TxtMsg = "Skipped, Drawing is Read Only!"
        ElseIf DwgVersInt(DwgPath) > VersionNum(ActEdt) Then
          TxtMsg = "Skipped, Drawing Version Higher!"
        End If

        If TxtMsg.Length = 0 Then

          Dim Updated As Boolean = False

          Dim DwgLog As String = Path.ChangeExtension(DwgPath, ".log")
          ' Taken before anything is written so PreDat can restore it after the file has been
          ' replaced.
          Dim DwgDat As DateTime = Directory.GetLastWriteTime(DwgPath)

          ' A database built without a document, so the target file is edited without opening it
          ' in the editor.
          Using DwgTmp As Database = New Database(False, True)
          DwgTmp.ReadDwgFile(DwgPath, FileShare.ReadWrite, False, Nothing)
          ' Reads the whole file into memory and releases it, which lets the file be deleted and
          ' replaced later in this loop.
          DwgTmp.CloseInput(True)
          Using TmpTra As Transaction = DwgTmp.TransactionManager.StartTransaction()

            ' Each root node is paired with the table or dictionary in the target that receives
            ' its checked children; layouts are handled separately below.
            Dim Moves As New Dictionary(Of TreeNode, ObjectId) From {
              {BlkTop, DwgTmp.BlockTableId},
              {DimTop, DwgTmp.DimStyleTableId},
              {LayTop, DwgTmp.LayerTableId},
              {LtpTop, DwgTmp.LinetypeTableId},
              {TblTop, DwgTmp.TableStyleDictionaryId},
              {TxtTop, DwgTmp.TextStyleTableId},
              {UcsTop, DwgTmp.UcsTableId},
              {VueTop, DwgTmp.ViewTableId}
            }

            For Each Move As KeyValuePair(Of TreeNode, ObjectId) In Moves
              Dim CloneIds As New ObjectIdCollection
              For Each CloneNod As TreeNode In Move.Key.Nodes
                If CloneNod.Checked Then CloneIds.Add(CType(CloneNod.Tag, ObjectId))
              Next
              ' Replace overwrites same-named records in the target, so a layer that already
              ' exists there takes on the source definition.
              DwgTmp.WblockCloneObjects(CloneIds, Move.Value,
                                        New IdMapping(), DuplicateRecordCloning.Replace,
                                        False)
            Next

            Dim DwgPtr As Database = Application.DocumentManager.MdiActiveDocument.Database

            For Each LayoutNod As TreeNode In LyoTop.Nodes
              If LayoutNod.Checked Then
                Dim LayNam As String = LayoutNod.Text
                ' LayoutManager.Current works on the working database, so it is switched to the
                ' source drawing to look up the layout by name.
                HostApplicationServices.WorkingDatabase = DwgPtr
                Using PtrTra As Transaction = DwgPtr.TransactionManager.StartTransaction()
                  Dim LayoutId As ObjectId = LayoutManager.Current.GetLayoutId(LayNam)
                  Dim AssLay As Layout = CType(PtrTra.GetObject(LayoutId, OpenMode.ForRead), Layout)
                  Dim AssBlk As BlockTableRecord = CType(PtrTra.GetObject(AssLay.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                  Dim AssIds As New ObjectIdCollection
                  ' Collects every entity in the layout's paper space block so it can be cloned
                  ' into the new layout.
                  For Each AssId As ObjectId In AssBlk
                    AssIds.Add(AssId)
                  Next
                  ' Switched to the target so the following layout calls act on the target
                  ' drawing.
                  HostApplicationServices.WorkingDatabase = DwgTmp
                  Dim NewMgr As LayoutManager = LayoutManager.Current
                  Dim CurLay As String = NewMgr.CurrentLayout
                  ' An existing layout with the same name is deleted first, so CreateLayout does
                  ' not clash with it.
                  If NewMgr.GetLayoutId(LayNam) <> ObjectId.Null Then NewMgr.DeleteLayout(LayNam)
                  Dim NewId As ObjectId = NewMgr.CreateLayout(LayNam)
                  Dim NewLay As Layout = CType(TmpTra.GetObject(NewId, OpenMode.ForWrite), Layout)
                  ' Copies the layout and plot settings; the entities are copied separately by the
                  ' clone below.
                  NewLay.CopyFrom(AssLay)
                  ' MangleName renames any clashing records brought in with the entities instead
                  ' of replacing them.
                  DwgTmp.WblockCloneObjects(
                    AssIds, NewLay.BlockTableRecordId, New IdMapping(),
                    DuplicateRecordCloning.MangleName, False)
                  ' Restores the target's active layout, which the delete and create steps may
                  ' have changed.
                  NewMgr.CurrentLayout = CurLay
                End Using
              End If
            Next

            ' Leaves the active document as the working database once the target edits are done.
            HostApplicationServices.WorkingDatabase = DwgPtr

            ' Only rows that are processed move the bar: with 4 rows, the first processed file
            ' gives CInt(1 / 4 * 100) = 25.
            ProBar.Value = CInt((Cnt + 1) / Tot * 100)
            DoEvents()

            ' Committed before SaveAs so that the cloned objects are part of what is written.
            TmpTra.Commit()

            If DwgBak.Checked Then
              Dim DwgBak As String = Path.GetDirectoryName(DwgPath) + "\" +
                                     Path.GetFileNameWithoutExtension(DwgPath) + ".bak"
              ' The old backup is removed first because File.Copy fails when the destination
              ' exists.
              File.Delete(DwgBak)
              File.Copy(DwgPath, DwgBak)
            End If

            ' Keeps the preview image the file already had instead of one made from the side
            ' database.
            DwgTmp.RetainOriginalThumbnailBitmap = True
            Dim TmpDwg As String = Path.GetDirectoryName(DwgPath) + "\" + Path.GetFileNameWithoutExtension(DwgPath) + ".tmp"
            ' Saved to a .tmp beside the drawing, then swapped in, so the original is deleted only
            ' after the new file has been written.
            DwgTmp.SaveAs(TmpDwg, DwgVersion.Current)

            File.Delete(DwgPath)
            File.Move(TmpDwg, DwgPath)

            If PreDat.Checked Then
              Directory.SetLastWriteTime(DwgPath, DwgDat)
            End If

            TxtMsg = "Processed, Drawing File Updated!"

          End Using
          End Using

        End If

        ' Column 3 holds the status, either the reason for skipping or the success message.
        DwgLst.PrcLst.Rows(Row).Cells(3).Value = TxtMsg

        Cnt = Cnt + 1

      Next 'row
      DwgLst.PrcLst.AutoResizeColumns()
      ProBar.Value = 100
    Else
      MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Text)
    End If

  End Sub

  '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    ' The splitter width is kept under this form's key; the backup and date flags go under
    ' AppGenSet.
    RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
    RegPutValue("ToolPac", "AppGenSet", "DwgBak", DwgBak.Checked)
    RegPutValue("ToolPac", "AppGenSet", "PreDat", PreDat.Checked)

  End Sub
  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

    ' Works anywhere on the form because KeyPreview is set in MainForm_Load.
    If e.KeyCode = Keys.Escape Then
      Me.Close()
    End If

  End Sub
  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    SplCon.SplitterDistance = CInt(RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width))
    DwgBak.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "DwgBak", True))
    PreDat.Checked = CBool(RegGetValue("ToolPac", "AppGenSet", "PreDat", False))

    ' Each key ends in "Top", which ObjTre_AfterCheck relies on to tell roots from children.
    BlkTop = ObjTre.Nodes.Add("BlkTop", "Blocks")
    DimTop = ObjTre.Nodes.Add("DimTop", "DimStyles")
    LayTop = ObjTre.Nodes.Add("LayTop", "Layers")
    LtpTop = ObjTre.Nodes.Add("LtpTop", "Linetypes")
    LyoTop = ObjTre.Nodes.Add("LyoTop", "Layouts")
    TblTop = ObjTre.Nodes.Add("TblTop", "TableStyles")
    TxtTop = ObjTre.Nodes.Add("TxtTop", "TextStyles")
    UcsTop = ObjTre.Nodes.Add("UcsTop", "Ucss")
    VueTop = ObjTre.Nodes.Add("VueTop", "Views")

    Dim TxtDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
    Using DwgTxt As Transaction = TxtDwg.TransactionManager.StartTransaction
      Dim Blks As BlockTable = CType(TxtDwg.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
      For Each DwgId As ObjectId In Blks
        Dim BlkPtr As BlockTableRecord = CType(DwgTxt.GetObject(DwgId, OpenMode.ForRead), BlockTableRecord)
        ' Layout blocks go under Layouts, keyed by the Layout object; model space is dropped by
        ' its name.
        If BlkPtr.IsLayout Then
          Dim AssLay As Layout = CType(DwgTxt.GetObject(BlkPtr.LayoutId, OpenMode.ForRead), Layout)
          If AssLay.LayoutName.ToUpper <> "MODEL" Then
            Dim TreNod As TreeNode = LyoTop.Nodes.Add(AssLay.LayoutName)
            TreNod.ToolTipText = BlkPtr.Comments
            TreNod.Tag = AssLay.ObjectId
          End If
        Else
          ' Xref blocks, xref-dependent blocks and anonymous blocks are not offered.
          If Not BlkPtr.IsDependent AndAlso Not BlkPtr.IsFromExternalReference AndAlso Not BlkPtr.IsAnonymous Then
            Dim BlkNod As TreeNode = BlkTop.Nodes.Add(BlkPtr.Name)
            BlkNod.ToolTipText = BlkPtr.Comments
            BlkNod.Tag = BlkPtr.ObjectId
          End If
        End If
      Next

      Dim Dims As DimStyleTable = CType(TxtDwg.DimStyleTableId.GetObject(OpenMode.ForRead), DimStyleTable)
      For Each DwgId As ObjectId In Dims
        Dim DimPtr As DimStyleTableRecord = CType(DwgTxt.GetObject(DwgId, OpenMode.ForRead), DimStyleTableRecord)
        Try
          ' The STANDARD style is left out; the name test ignores case.
          If Not DimPtr.IsDependent AndAlso DimPtr.Name.ToUpper <> "STANDARD" Then
            Dim DimNod As TreeNode = DimTop.Nodes.Add(DimPtr.Name)
            DimNod.Tag = DimPtr.ObjectId
          End If
        Finally
          DimPtr?.Dispose()
        End Try
      Next

      Dim Lays As LayerTable = CType(TxtDwg.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
      For Each DwgId As ObjectId In Lays
        Dim LayPtr As LayerTableRecord = CType(DwgTxt.GetObject(DwgId, OpenMode.ForRead), LayerTableRecord)
        Try
          ' Only xref-dependent layers are excluded, so layer 0 is listed.
          If Not LayPtr.IsDependent Then
            Dim LayNod As TreeNode = LayTop.Nodes.Add(LayPtr.Name)
            LayNod.ToolTipText = LayPtr.Description
            LayNod.Tag = LayPtr.ObjectId
          End If
        Finally
          LayPtr?.Dispose()
        End Try
      Next

      Dim Ltps As LinetypeTable = CType(TxtDwg.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
      For Each DwgId As ObjectId In Ltps
        Dim LtpPtr As LinetypeTableRecord = CType(DwgTxt.GetObject(DwgId, OpenMode.ForRead), LinetypeTableRecord)
        Try
          If Not LtpPtr.IsDependent AndAlso Not LtpInv.Contains(LtpPtr.Name.ToUpper) Then
            Dim LtpNod As TreeNode = LtpTop.Nodes.Add(LtpPtr.Name)
            LtpNod.ToolTipText = LtpPtr.Comments
            LtpNod.Tag = LtpPtr.ObjectId
          End If
        Finally
          LtpPtr?.Dispose()
        End Try
      Next

      ' Table styles live in a dictionary rather than a symbol table, so entries are read as name
      ' and ObjectId pairs.
      Dim TblDic As DBDictionary = CType(DwgTxt.GetObject(TxtDwg.TableStyleDictionaryId, OpenMode.ForRead), DBDictionary)
      For Each TblDat As DictionaryEntry In TblDic
        Dim TblStl As TableStyle = CType(DwgTxt.GetObject(CType(TblDat.Value, ObjectId), OpenMode.ForRead), TableStyle)
        If TblStl.Name.ToUpper <> "STANDARD" Then
          Dim TblNod As TreeNode = TblTop.Nodes.Add(TblStl.Name)
          TblNod.Tag = TblStl.ObjectId
        End If
      Next

      Dim Txts As TextStyleTable = CType(TxtDwg.TextStyleTableId.GetObject(OpenMode.ForRead), TextStyleTable)
      For Each DwgId As ObjectId In Txts
        Dim TxtPtr As TextStyleTableRecord = CType(DwgTxt.GetObject(DwgId, OpenMode.ForRead), TextStyleTableRecord)
        Try
          ' Shape-file entries share the text style table and are excluded along with
          ' xref-dependent styles and STANDARD.
          If Not TxtPtr.IsShapeFile AndAlso Not TxtPtr.IsDependent AndAlso TxtPtr.Name.ToUpper <> "STANDARD" Then
            Dim TxtNod As TreeNode = TxtTop.Nodes.Add(TxtPtr.Name)
            TxtNod.Tag = TxtPtr.ObjectId
          End If
        Finally
          TxtPtr?.Dispose()
        End Try
      Next

      Dim Ucss As UcsTable = CType(TxtDwg.UcsTableId.GetObject(OpenMode.ForRead), UcsTable)
      For Each DwgId As ObjectId In Ucss
        Dim UcsPtr As UcsTableRecord = CType(DwgTxt.GetObject(DwgId, OpenMode.ForRead), UcsTableRecord)
        Try
          If Not UcsPtr.IsDependent Then
            Dim UcsNod As TreeNode = UcsTop.Nodes.Add(UcsPtr.Name)
            UcsNod.Tag = UcsPtr.ObjectId
          End If
        Finally
          UcsPtr?.Dispose()
        End Try
      Next

      Dim Tabs As ViewTable = CType(TxtDwg.ViewTableId.GetObject(OpenMode.ForRead), ViewTable)
      For Each DwgId As ObjectId In Tabs
        Dim TabPtr As ViewTableRecord = CType(DwgTxt.GetObject(DwgId, OpenMode.ForRead), ViewTableRecord)
        Try
          If Not TabPtr.IsDependent Then
            Dim TabNod As TreeNode = VueTop.Nodes.Add(TabPtr.Name)
            TabNod.Tag = TabPtr.ObjectId
          End If
        Finally
          TabPtr?.Dispose()
        End Try
      Next

    End Using

    ' Needs the node handles, so it runs after the tree has been filled.
    RemoveCheckboxesOnRootNodes()
    ' Sorts nodes alphabetically by text at every level.
    ObjTre.Sort()
    ObjTre.ExpandAll()
    ObjTre.SelectedNode = ObjTre.Nodes(0)

    ' These status columns are hidden here; only column 3 is written.
    DwgLst.PrcLst.Columns("StaOne").Visible = False
    DwgLst.PrcLst.Columns("StaTwo").Visible = False
    KeyPreview = True

  End Sub

  ''' <summary>
  ''' A root's check state is copied to all its children. Children were added by text only and have
  ''' empty names, so setting them doesn't cascade further.
  ''' </summary>
  Private Sub ObjTre_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ObjTre.AfterCheck

    If e.Node.Name.EndsWith("Top") Then
      For Each Sub_Node As TreeNode In e.Node.Nodes
        Sub_Node.Checked = e.Node.Checked
      Next
    End If

  End Sub
  ''' <summary>
  ''' Suppresses the space bar, which would otherwise toggle the selected node's check box,
  ''' including a root's hidden one.
  ''' </summary>
  Private Sub ObjTre_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ObjTre.KeyDown

    If e.KeyCode = Keys.Space Then
      e.SuppressKeyPress = True
    End If

  End Sub

  Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click

    ShowHelp(ActEdt, ObjKey)

  End Sub
  ''' <summary>
  ''' DoProcess runs on the UI thread; a click while it runs comes through DoEvents and takes the
  ''' Else branch, which clears PrcAct.
  ''' </summary>
  Private Sub StartStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StartStop.Click

    If Not PrcAct Then
      StartStop.Text = "Stop"
      PrcAct = True
      DoProcess()
      StartStop.Text = "Start"
      PrcFrm.Text = "Processing"
      PrcAct = False
    Else
      StartStop.Text = "Start"
      PrcFrm.Text = "Processing"
      PrcAct = False
    End If

  End Sub

  ''' <summary>
  ''' For each root node, sends TVM_SETITEM with the state-image bits cleared to 0, which removes
  ''' that node's check box image.
  ''' </summary>
  Public Function RemoveCheckboxesOnRootNodes() As Boolean

    For Each rootNode As TreeNode In ObjTre.Nodes
      Dim TVI As New TVITEM()
      TVI.hItem = rootNode.Handle
      TVI.mask = TVIF_STATE
      TVI.stateMask = TVIS_STATEIMAGEMASK
      TVI.state = 0

      ' The struct is copied to unmanaged memory for the message and freed straight after, since
      ' SendMessage returns only once the control has handled it.
      Dim lparam As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(TVI))
      Marshal.StructureToPtr(TVI, lparam, False)
      Dim res As IntPtr = SendMessage(ObjTre.Handle, TVM_SETITEM, IntPtr.Zero, lparam)
      Marshal.FreeHGlobal(lparam)
    Next

  End Function

End Class
