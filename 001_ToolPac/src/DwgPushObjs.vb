' Copies chosen named objects (blocks, dimension, table and text styles, layers, linetypes, UCSs,
' views) and chosen paper-space layouts from the active drawing into every drawing listed in the
' shared process grid. On load, the form reads the active database and builds a check-box tree
' with one root per category, and each child's Tag holds the source ObjectId. The Start button
' runs DoProcess on the UI thread, and DoEvents lets a second click clear PrcAct so the loop stops
' at the next row. Each target file is opened as a side database, filled by clone operations,
' saved to a temporary file, and then swapped in for the original.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Public Class DwgPushObjs

    ''' <summary>
    ''' Run flag that DoProcess checks before each row; StartStop_Click sets it and clears it, and a
    ''' second click during DoEvents acts as a cancel.
    ''' </summary>
    Private PrcAct As Boolean = False
    ''' <summary>
    ''' Category roots created in MainForm_Load; DoProcess uses them as dictionary keys and walks
    ''' their children, so Load must run before any processing.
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
    ''' Per-tool registry key, also passed to the help lookup.
    ''' </summary>
    Private ObjKey As String = "DwgPusObj"
    ''' <summary>
    ''' Upper-case linetype names left out of the tree; the lookup compares against Name.ToUpper.
    ''' </summary>
    Private LtpInv As New List(Of String)(New String() {"BYBLOCK", "BYLAYER", "CONTINUOUS"})

    ''' <summary>
    ''' Handles one grid row per iteration: it pre-checks the file, clones the checked objects into
    ''' a side database, rebuilds the checked layouts, saves, and writes a status text into column 3
    ''' of that row.
    ''' </summary>
    Private Sub DoProcess()

        Dim nObj As Integer
        If DwgLst.PrcLst.Rows.Count > 0 Then
            nObj = 0
            Dim nTot As Integer = DwgLst.PrcLst.Rows.Count
            For nRow As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1

                Dim Status As String = ""
                ' A Stop click while DoEvents runs clears PrcAct, so rows after the current one
                ' are left untouched with an empty status cell.
                If Not PrcAct Then Exit Sub

                ' Highlights and scrolls to the current row, and DoEvents repaints the form before
                ' the long file work starts.
                DwgLst.PrcLst.Rows(nRow).Selected = True
                DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = nRow
                DoEvents()

                Dim DwgPth As String = DwgLst.PrcLst.Rows(nRow).Cells(0).Value

                ' Only the first failing check sets the status; a non-empty status means the file
                ' is not opened at all.
                If Not File.Exists(DwgPth) Then
                    Status = "Skipped, Drawing File Missing!"

                ElseIf File.Exists(Path.ChangeExtension(DwgPth, ".dwl")) Then
                    Status = "Skipped, Drawing Lock Found!"

                ElseIf (File.GetAttributes(DwgPth) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    Status = "Skipped, Drawing is Read Only!"

                ElseIf DwgVersInt(DwgPth) > VersionNum(ActEdt) Then
                    Status = "Skipped, Drawing Version Higher!"

                End If

                If Status.Length = 0 Then
                    Dim DocClo As Boolean = False
                    Dim LogPth As String = Path.ChangeExtension(DwgPth, ".log")
                    Dim DwgDat As Date = Directory.GetLastWriteTime(DwgPth)
                    ' The empty side database has no document, so the target file is never opened
                    ' in the editor window.
                    Using DstDwg As New Database(False, True)
                    DstDwg.ReadDwgFile(DwgPth, FileShare.ReadWrite, False, Nothing)
                    Using DstTrn As Transaction = DstDwg.TransactionManager.StartTransaction
                        ' Maps each category root to the owner table or dictionary in the target
                        ' that receives clones; layouts are left out because they need their
                        ' entities copied, not only their records.
                        Dim CpFromDic As New Dictionary(Of TreeNode, ObjectId)
                        CpFromDic.Add(BlkTop, DstDwg.BlockTableId)
                        CpFromDic.Add(DimTop, DstDwg.DimStyleTableId)
                        CpFromDic.Add(LayTop, DstDwg.LayerTableId)
                        CpFromDic.Add(LtpTop, DstDwg.LinetypeTableId)
                        CpFromDic.Add(TblTop, DstDwg.TableStyleDictionaryId)
                        CpFromDic.Add(TxtTop, DstDwg.TextStyleTableId)
                        CpFromDic.Add(UcsTop, DstDwg.UcsTableId)
                        CpFromDic.Add(VueTop, DstDwg.ViewTableId)

                        For Each GrpKvp As KeyValuePair(Of TreeNode, ObjectId) In CpFromDic
                            Dim ObjIdCol As New ObjectIdCollection
                            ' Collects the source ObjectIds stored in the Tag of checked children
                            ' only.
                            For Each FsTrvNod As TreeNode In GrpKvp.Key.Nodes
                                If FsTrvNod.Checked Then
                                    ObjIdCol.Add(FsTrvNod.Tag)
                                End If
                            Next
                            ' Clones from the active drawing into the target owner, and Replace
                            ' overwrites records that have the same name in the target.
                            Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.WblockCloneObjects(ObjIdCol, GrpKvp.Value, New IdMapping, DuplicateRecordCloning.Replace, False)
                        Next

                        Dim SrcDwg As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

                        Try
                        ' Layouts are matched by node text, not Tag, because the target layout is
                        ' deleted and created again under the same name.
                        For Each FsTrvNod As TreeNode In LyoTop.Nodes

                            If FsTrvNod.Checked Then

                                Dim LytNam As String = FsTrvNod.Text

                                ' LayoutManager.Current acts on the working database, so the
                                ' working database is switched to the source before the layout
                                ' lookup and to the target before the create.
                                HostApplicationServices.WorkingDatabase = SrcDwg
                                Using SrcTrn As Transaction = SrcDwg.TransactionManager.StartTransaction

                                    Dim SrcLytMgr As LayoutManager = LayoutManager.Current
                                    Dim SrcLytObjId As ObjectId = SrcLytMgr.GetLayoutId(LytNam)

                                    Dim SrcLyt As Layout = SrcTrn.GetObject(SrcLytObjId, OpenMode.ForRead)
                                    Dim SrcBtr As BlockTableRecord = SrcTrn.GetObject(SrcLyt.BlockTableRecordId, OpenMode.ForRead)
                                    Dim ObjIdCol As New ObjectIdCollection
                                    For Each ObjId As ObjectId In SrcBtr
                                        ObjIdCol.Add(ObjId)
                                    Next


                                    HostApplicationServices.WorkingDatabase = DstDwg
                                    Dim DstLytMgr As LayoutManager = LayoutManager.Current
                                    Dim CurLyt As String = DstLytMgr.CurrentLayout
                                    ' Deleting an existing same-name layout first lets
                                    ' CreateLayout succeed, and the result is a clean copy instead
                                    ' of a merge.
                                    If Not DstLytMgr.GetLayoutId(LytNam) = ObjectId.Null Then
                                        DstLytMgr.DeleteLayout(LytNam)
                                    End If

                                    Dim DstLytObjId As ObjectId = DstLytMgr.CreateLayout(LytNam)
                                    Dim DstLyt As Layout = DstTrn.GetObject(DstLytObjId, OpenMode.ForWrite)
                                    ' Copies the plot and page settings of the source layout onto
                                    ' the new layout record.
                                    DstLyt.CopyFrom(SrcLyt)

                                    ' Copies all entities, viewports included, into the new
                                    ' layout's block record; MangleName renames clashing records
                                    ' instead of overwriting them.
                                    SrcDwg.WblockCloneObjects(ObjIdCol, DstLyt.BlockTableRecordId, New IdMapping, DuplicateRecordCloning.MangleName, False)

                                    ' Puts back the layout that was current in the target before
                                    ' the create, so saving does not change which tab opens.
                                    DstLytMgr.CurrentLayout = CurLyt
                                End Using
                            End If
                        Next
                        Finally
                        ' Restores the active drawing as the working database even when a layout
                        ' copy throws, so later editor commands act on the right database.
                        HostApplicationServices.WorkingDatabase = SrcDwg
                        End Try

                        ' Worked example with 4 rows: after the second row nObj is 1, so the bar
                        ' shows (2/4)*100 = 50; skipped rows still raise nObj but do not set the
                        ' bar.
                        ProBar.Value = ((nObj + 1) / nTot) * 100
                        DoEvents()

                        DstTrn.Commit()

                        ' The backup copies the untouched original, since the save below has not
                        ' yet run; File.Delete does not fail when no earlier .bak exists.
                        If DwgBak.Checked Then
                            Dim BakFil As String = Path.GetDirectoryName(DwgPth) & "/" & Path.GetFileNameWithoutExtension(DwgPth) & ".bak"
                            File.Delete(BakFil)
                            File.Copy(DwgPth, BakFil)
                        End If
                        ' Keeps the original preview image in the saved file rather than
                        ' generating a new one.
                        DstDwg.RetainOriginalThumbnailBitmap = True

                        Dim tmpFil As String = Path.GetDirectoryName(DwgPth) & "/" & Path.GetFileNameWithoutExtension(DwgPth) & ".tmp"
                        ' Loads the whole file into memory and releases the source file, so the
                        ' original can be deleted after saving.
                        DstDwg.CloseInput(True)
                        DstDwg.SaveAs(tmpFil, DwgVersion.Current)

                        ' Saving to a temporary file first means the original is replaced only
                        ' after a save that succeeded.
                        File.Delete(DwgPth)
                        File.Move(tmpFil, DwgPth)

                        ' Optionally restores the modification time captured before the file was
                        ' opened.
                        If PreDat.Checked Then Directory.SetLastWriteTime(DwgPth, DwgDat)
                        Status = "Processed, Drawing File Updated!"
                    End Using
                    End Using
                End If
                ' Column 3 of the grid holds the result text, which stays empty when a cancel
                ' happens before this row.
                DwgLst.PrcLst.Rows(nRow).Cells(3).Value = Status
                nObj += 1
            Next
            DwgLst.PrcLst.AutoResizeColumns()
            ProBar.Value = 100
        Else
            MsgBox("Nothing to Do!", vbExclamation, Text)
        End If
    End Sub

    ''' <summary>
    ''' Stores the splitter width per tool; the backup and keep-date choices go under the shared
    ''' AppGenSet key, which other tools may also read.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        RegPutValue("ToolPac", "AppGenSet", "DwgBak", DwgBak.Checked)
        RegPutValue("ToolPac", "AppGenSet", "PreDat", PreDat.Checked)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Works because Load sets KeyPreview, so the form sees keys before the focused control.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Registry values come back with defaults: backup on and keep-date off when no value is
        ' stored yet.
        SplCon.SplitterDistance = RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        DwgBak.Checked = RegGetValue("ToolPac", "AppGenSet", "DwgBak", True)
        PreDat.Checked = RegGetValue("ToolPac", "AppGenSet", "PreDat", False)

        ' Root node names end in "Top", and ObjTre_AfterCheck relies on that suffix to tell roots
        ' from children, which get only text and an empty name.
        BlkTop = ObjTre.Nodes.Add("BlkTop", "Blocks")
        DimTop = ObjTre.Nodes.Add("DimTop", "DimStyles")
        LayTop = ObjTre.Nodes.Add("LayTop", "Layers")
        LtpTop = ObjTre.Nodes.Add("LtpTop", "Linetypes")
        LyoTop = ObjTre.Nodes.Add("LyoTop", "Layouts")
        TblTop = ObjTre.Nodes.Add("TblTop", "TableStyles")
        TxtTop = ObjTre.Nodes.Add("TxtTop", "TextStyles")
        UcsTop = ObjTre.Nodes.Add("UcsTop", "Ucss")
        VueTop = ObjTre.Nodes.Add("VueTop", "Views")

        Dim Db As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using Ts As Transaction = Db.TransactionManager.StartTransaction

            Dim Bt As BlockTable = Db.BlockTableId.GetObject(OpenMode.ForRead)

            For Each BtrId As ObjectId In Bt

                Dim Btr As BlockTableRecord = Ts.GetObject(BtrId, OpenMode.ForRead)
                ' Listed blocks are only ordinary named definitions: layout blocks go to the
                ' Layouts branch, and xref-dependent and anonymous blocks are skipped.
                If Not Btr.IsLayout Then
                    If Not Btr.IsDependent AndAlso Not Btr.IsFromExternalReference Then
                        If Not Btr.IsAnonymous Then
                            Dim BtrTrn As TreeNode = BlkTop.Nodes.Add(Btr.Name)
                            BtrTrn.ToolTipText = Btr.Comments
                            BtrTrn.Tag = Btr.ObjectId
                        End If
                    End If
                Else
                    Dim Lyo As Layout = Ts.GetObject(Btr.LayoutId, OpenMode.ForRead)
                    ' Model space is excluded, so only paper-space layouts can be pushed.
                    If Not Lyo.LayoutName.ToUpper = "MODEL" Then
                        Dim BtrTrn As TreeNode = LyoTop.Nodes.Add(Lyo.LayoutName)
                        BtrTrn.ToolTipText = Btr.Comments
                        ' Stores the Layout ObjectId, although DoProcess reads only the node text
                        ' for layouts.
                        BtrTrn.Tag = Lyo.ObjectId
                    End If
                End If
            Next

            Dim DmsDst As DimStyleTable = Db.DimStyleTableId.GetObject(OpenMode.ForRead)
            For Each DmsDstId As ObjectId In DmsDst
                Using DmsDstRec As DimStyleTableRecord = Ts.GetObject(DmsDstId, OpenMode.ForRead)
                    If Not DmsDstRec.IsDependent Then
                        If Not DmsDstRec.Name.ToUpper = "STANDARD" Then
                            Dim DmsDstTrn As TreeNode = DimTop.Nodes.Add(DmsDstRec.Name)
                            DmsDstTrn.Tag = DmsDstRec.ObjectId
                        End If
                    End If
                End Using
            Next

            Dim LayDst As LayerTable = Db.LayerTableId.GetObject(OpenMode.ForRead)
            For Each LayDstId As ObjectId In LayDst
                Using LayDstRec As LayerTableRecord = Ts.GetObject(LayDstId, OpenMode.ForRead)
                    If Not LayDstRec.IsDependent Then
                        Dim LayDstTrn As TreeNode = LayTop.Nodes.Add(LayDstRec.Name)
                        LayDstTrn.ToolTipText = LayDstRec.Description
                        LayDstTrn.Tag = LayDstRec.ObjectId
                    End If
                End Using
            Next

            Dim LtpDst As LinetypeTable = Db.LinetypeTableId.GetObject(OpenMode.ForRead)
            For Each LtpDstId As ObjectId In LtpDst
                Using LtpDstRec As LinetypeTableRecord = Ts.GetObject(LtpDstId, OpenMode.ForRead)
                    If Not LtpDstRec.IsDependent Then
                        ' BYBLOCK, BYLAYER and CONTINUOUS are filtered by upper-case name, so
                        ' every case spelling is excluded.
                        If Not LtpInv.Contains(LtpDstRec.Name.ToUpper) Then
                            Dim LtpDstTrn As TreeNode = LtpTop.Nodes.Add(LtpDstRec.Name)
                            LtpDstTrn.ToolTipText = LtpDstRec.Comments
                            LtpDstTrn.Tag = LtpDstRec.ObjectId
                        End If
                    End If
                End Using
            Next

            ' Table styles sit in a named dictionary rather than a symbol table, so the entries
            ' are read as DictionaryEntry values that hold ObjectIds.
            Dim TblDic As DBDictionary = Ts.GetObject(Db.TableStyleDictionaryId, OpenMode.ForRead)
            For Each TblStyDicEnt As DictionaryEntry In TblDic
                Dim TblSty As TableStyle = Ts.GetObject(TblStyDicEnt.Value, OpenMode.ForRead)
                If Not TblSty.Name.ToUpper = "STANDARD" Then
                    Dim TblTrn As TreeNode = TblTop.Nodes.Add(TblSty.Name)
                    TblTrn.Tag = TblSty.ObjectId
                End If
            Next

            Dim TxtDst As TextStyleTable = Db.TextStyleTableId.GetObject(OpenMode.ForRead)
            For Each TxtDstId As ObjectId In TxtDst
                Using TxtDstRec As TextStyleTableRecord = Ts.GetObject(TxtDstId, OpenMode.ForRead)
                    ' Shape-file entries are text style records too, and they are left out
                    ' together with dependent styles and STANDARD.
                    If Not TxtDstRec.IsShapeFile Then
                        If Not TxtDstRec.IsDependent Then
                            If Not TxtDstRec.Name.ToUpper = "STANDARD" Then
                                Dim TxtDstTrn As TreeNode = TxtTop.Nodes.Add(TxtDstRec.Name)
                                TxtDstTrn.Tag = TxtDstRec.ObjectId
                            End If
                        End If
                    End If
                End Using
            Next

            Dim UcsDst As UcsTable = Db.UcsTableId.GetObject(OpenMode.ForRead)
            For Each UcsDstId As ObjectId In UcsDst
                Using UcsDstRec As UcsTableRecord = Ts.GetObject(UcsDstId, OpenMode.ForRead)
                    If Not UcsDstRec.IsDependent Then
                        Dim UcsDstTrn As TreeNode = UcsTop.Nodes.Add(UcsDstRec.Name)
                        UcsDstTrn.Tag = UcsDstRec.ObjectId
                    End If
                End Using
            Next

            Dim VueDst As ViewTable = Db.ViewTableId.GetObject(OpenMode.ForRead)
            For Each VueDstId As ObjectId In VueDst
                Using VueDstRec As ViewTableRecord = Ts.GetObject(VueDstId, OpenMode.ForRead)
                    If Not VueDstRec.IsDependent Then
                        Dim VueDstTrn As TreeNode = VueTop.Nodes.Add(VueDstRec.Name)
                        VueDstTrn.Tag = VueDstRec.ObjectId
                    End If
                End Using
            Next
        End Using

        ' Hides the root check boxes, then sorts all levels by text and selects the first root
        ' after the sort.
        RemoveCheckboxesOnRootNodes()
        ObjTre.Sort()
        ObjTre.ExpandAll()
        ObjTre.SelectedNode = ObjTre.Nodes(0)

        ' These status columns of the shared process grid are not used by this tool.
        DwgLst.PrcLst.Columns("StaOne").Visible = False
        DwgLst.PrcLst.Columns("StaTwo").Visible = False

        ' Lets MainForm_KeyDown receive Escape whichever control has focus.
        Me.KeyPreview = True
    End Sub

    Private Sub ObjTre_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ObjTre.AfterCheck
        ' A root's check state is pushed to all its children; the child updates raise this event
        ' again, but the names are empty, so there is no deeper cascade.
        If e.Node.Name.EndsWith("Top") Then
            For Each FsTrvNod As TreeNode In e.Node.Nodes
                FsTrvNod.Checked = e.Node.Checked
            Next
        End If
    End Sub

    Private Sub ObjTre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ObjTre.KeyDown
        ' Space normally toggles a check box, and suppressing it also stops toggling the roots,
        ' whose check boxes are hidden.
        If e.KeyCode = Keys.Space Then e.SuppressKeyPress = True
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Acts as a toggle: while idle it runs DoProcess, and the Finally block resets the button,
    ''' caption and flag even when processing throws; a click during a run only resets them, and the
    ''' loop sees PrcAct at its next row.
    ''' </summary>
    Private Sub StartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartStop.Click
        If Not PrcAct Then
            StartStop.Text = "Stop"
            PrcAct = True
            Try
                DoProcess()
            Finally
                StartStop.Text = "Start"
                PrcFrm.Text = "Processing"
                PrcAct = False
            End Try
        Else
            StartStop.Text = "Start"
            PrcFrm.Text = "Processing"
            PrcAct = False
        End If
    End Sub

    ' remove checkbox for all the root nodes of ObjTre
    Public Function RemoveCheckboxesOnRootNodes() As Boolean

        Dim Idx As Integer = Nothing

        ' Sends one TVM_SETITEM message per root node, which changes only the state-image bits of
        ' that item.
        For Idx = 0 To ObjTre.Nodes.Count - 1
            Dim tvi As TVITEM = Nothing
            tvi.hItem = ObjTre.Nodes(Idx).Handle 'the handle to the node
            tvi.mask = TVIF_STATE
            tvi.stateMask = TVIS_STATEIMAGEMASK
            ' Bits 12 to 15 of the item state hold the state-image index, and index 0 shows no
            ' image, so the check box disappears.
            tvi.state = (0 << 12)

            ' SendMessage needs an unmanaged copy of the structure, which is allocated, filled,
            ' sent and freed on each pass.
            Dim mem As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(tvi))
            Marshal.StructureToPtr(tvi, mem, False) 'Marshal the new values to the pointer

            SendMessage(ObjTre.Handle, TVM_SETITEM, IntPtr.Zero, mem) 'Send the struct off to the treeview with windows interop
            Marshal.FreeHGlobal(mem)
        Next

    End Function

    ''' <summary>
    ''' Sequential layout matches the native tree-view item structure field for field; only mask,
    ''' hItem, state and stateMask are set here.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure TVITEM
        Public mask As Integer
        Public hItem As IntPtr
        Public state As Integer
        Public stateMask As Integer
        Public lpszText As String
        Public cchTextMax As Integer
        Public iImage As Integer
        Public iSelectedImage As Integer
        Public cChildren As Integer
        Public lParam As IntPtr
    End Structure

    Public Const TVIF_STATE As Int32 = &H8
    Public Const TVIS_STATEIMAGEMASK As Int32 = &HF000
    Public Const TV_FIRST As Int32 = &H1100
    ''' <summary>
    ''' TV_FIRST is the base of the tree-view message range, and the set-item message is derived
    ''' from it by a fixed offset.
    ''' </summary>
    Public Const TVM_SETITEM As Int32 = TV_FIRST + 63

    ''' <summary>
    ''' Synchronous Win32 call, so the tree view has applied the state before FreeHGlobal releases
    ''' the buffer.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function SendMessage(
        ByVal hWnd As IntPtr,
        ByVal Msg As UInt32,
        ByVal wParam As IntPtr,
        ByVal lParam As IntPtr
    ) As IntPtr
    End Function
End Class
