' The code in this partial form class applies bulk property changes, per-layer wblock export and
' draw-order operations to the layers selected in PrcGrd. Each grid row's Tag holds a layer
' ObjectId. The handlers open that LayerTableRecord for write through TrnAct, change it, and call
' RowUpdate so the row shows the new values. Every handler except the order import and export
' needs at least one selected row, and SelectionError runs when there is none. OrderProcess
' restacks the current space's draw order by layer, and OrderPurge writes XData tagged with
' AppNam.
Option Compare Text

Imports System
Imports System.IO
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime

Imports TOOLPAC.ActUtility
Imports TOOLPAC.GenDrawObjs
Imports TOOLPAC.GenUtility
Imports TOOLPAC.SupExtEditor
Imports TOOLPAC.SupGenSystem

Imports System.Windows.Forms.ComboBox
Imports Ac = Autodesk.AutoCAD.Colors
Imports Ap = Autodesk.AutoCAD.ApplicationServices
Imports AcWin = Autodesk.AutoCAD.Windows
Imports Bm = System.Windows.Media
Imports Db = Autodesk.AutoCAD.DatabaseServices
Imports Ed = Autodesk.AutoCAD.EditorInput
Imports Wf = System.Windows.Forms

Imports System.Text
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Windows.Data

Partial Public Class LayManager

	Inherits Form

    ''' <summary>
    ''' Application name used as the 1001 group when OrderPurge writes XData.
    ''' </summary>
    Const AppNam As String = "DSTP_LAYTBLMAN"

    ''' <summary>
    ''' Shared handler for the paired toggle controls. Sender.Name picks the property, and a name
    ''' ending in "Tru" sets True while "Fal" sets False; for example, sender "LokFal" unlocks every
    ''' selected layer.
    ''' </summary>
    Private Sub SetFld_Value(Sender As Object, e As EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            For Each RowSel As DataGridViewRow In PrcGrd.SelectedRows
                Dim RowChg As Db.LayerTableRecord = TrnAct.GetObject(PrcGrd.Rows(RowSel.Index).Tag, Db.OpenMode.ForWrite)
                Select Case Sender.Name
                    Case "FrzTru", "FrzFal"
                        ' The current layer is skipped because AutoCAD does not allow freezing the
                        ' current layer.
                        If RowChg.ObjectId <> DatBas.Clayer Then
                            RowChg.IsFrozen = IIf(Sender.Name = "FrzTru", True, False)
                        End If
                    Case "LokTru", "LokFal"
                        RowChg.IsLocked = IIf(Sender.Name = "LokTru", True, False)
                    Case "NvfTru", "NvfFal"
                        RowChg.ViewportVisibilityDefault = IIf(Sender.Name = "NvfTru", True, False)
                    Case "OffTru", "OffFal"
                        RowChg.IsOff = IIf(Sender.Name = "OffTru", True, False)
                    Case "PltTru", "PltFal"
                        ' Defpoints is skipped, so its plot flag never changes; the ToUpper
                        ' comparison matches any casing.
                        If RowChg.Name.ToUpper <> "DEFPOINTS" Then
                            RowChg.IsPlottable = IIf(Sender.Name = "PltTru", True, False)
                        End If
                End Select
                ' Runs even when a row was skipped above, so the grid stays in step with the
                ' record.
                RowUpdate(RowSel.Index, RowChg, False)
            Next
        Else
            SelectionError()
        End If
    End Sub

    Private Sub SetLtp_Click(sender As Object, e As EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim LtpDlg As New AcWin.LinetypeDialog
            LtpDlg.Linetype = LtpDlg.Linetype
            If LtpDlg.ShowDialog() = Wf.DialogResult.OK Then
                For Each RowSel As DataGridViewRow In PrcGrd.SelectedRows
                    Dim RowChg As Db.LayerTableRecord = TrnAct.GetObject(PrcGrd.Rows(RowSel.Index).Tag, Db.OpenMode.ForWrite)
                    ' The one linetype chosen in the dialog goes to every selected layer.
                    RowChg.LinetypeObjectId = LtpDlg.Linetype
                    RowUpdate(RowSel.Index, RowChg, False)
                Next
            End If
        Else
            SelectionError()
        End If
    End Sub

    Private Sub SetLwt_Click(sender As Object, e As EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            ' The grid stays disabled while the modal dialog is open, and Exit Sub keeps
            ' SelectionError from running after a valid selection.
            PrcGrd.Enabled = False
            Dim LwtDlg As New AcWin.LineWeightDialog
            ' ByBlock and ByLayer are hidden because a layer needs an explicit lineweight.
            LwtDlg.IncludeByBlockByLayer = False
            If LwtDlg.ShowDialog() = Wf.DialogResult.OK Then
                For Each RowSel As DataGridViewRow In PrcGrd.SelectedRows
                    Dim RowChg As Db.LayerTableRecord = TrnAct.GetObject(PrcGrd.Rows(RowSel.Index).Tag, Db.OpenMode.ForWrite)
                    RowChg.LineWeight = LwtDlg.LineWeight
                    RowUpdate(RowSel.Index, RowChg, False)
                Next
            End If
            PrcGrd.Enabled = True
            Exit Sub
        End If
        SelectionError()
    End Sub

    Private Sub SetPst_Click(sender As Object, e As EventArgs)
        ' When PstEna is False the button does nothing, not even SelectionError.
        If PstEna = True Then
            If PrcGrd.SelectedRows.Count > 0 Then
                Dim PstDlg As New AcWin.PlotStyleDialog
                PstDlg.IncludeByBlockByLayer = False
                If PstDlg.ShowDialog() = Wf.DialogResult.OK Then
                    For Each RowSel As DataGridViewRow In PrcGrd.SelectedRows
                        Dim RowChg As Db.LayerTableRecord = TrnAct.GetObject(PrcGrd.Rows(RowSel.Index).Tag, Db.OpenMode.ForWrite)
                        RowChg.PlotStyleName = PstDlg.PlotStyle
                        RowUpdate(RowSel.Index, RowChg, False)
                    Next
                End If
            Else
                SelectionError()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes each selected layer's model space entities to its own new drawing in the chosen
    ''' folder. The count in the final message includes every selected layer, even one that had no
    ''' entities.
    ''' </summary>
    Private Sub WblLay_Click(sender As Object, e As EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim FolBro As New Wf.FolderBrowserDialog
            FolBro.Description = "Select Folder"
            FolBro.ShowNewFolderButton = False
            FolBro.SelectedPath = Path.GetTempPath
            If FolBro.ShowDialog() = Wf.DialogResult.OK Then
                Dim WblCnt As Integer = 0
                ' Called before SelectedRows is read, so the ids gathered below reflect whatever
                ' it changes.
                DeSelectZeroOrXref()
                Cursor = Wf.Cursors.WaitCursor
                DoEvents()
                ' Keyed by layer id, each key collects the ids of that layer's entities in one
                ' pass over model space.
                Dim LayIds As New Dictionary(Of ObjectId, ObjectIdCollection)
                For Each RowSel As DataGridViewRow In PrcGrd.SelectedRows
                    Dim LayId As ObjectId = PrcGrd.Rows(RowSel.Index).Tag
                    LayIds.Add(LayId, New ObjectIdCollection)
                Next
                Using TbsLay As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead)
                    Dim MdlSpc As ObjectId = TbsLay(BlockTableRecord.ModelSpace)
                    Using BtrLay As BlockTableRecord = MdlSpc.GetObject(OpenMode.ForRead)
                        ' Only model space is scanned, so entities in paper space layouts are not
                        ' exported.
                        For Each ObjId As ObjectId In BtrLay
                            Using Ent As Entity = TrnAct.GetObject(ObjId, OpenMode.ForRead)
                                If LayIds.ContainsKey(Ent.LayerId) Then
                                    LayIds(Ent.LayerId).Add(Ent.ObjectId)
                                End If
                            End Using
                        Next
                    End Using
                End Using
                For Each LayPar As KeyValuePair(Of ObjectId, ObjectIdCollection) In LayIds
                    Dim LayCur As LayerTableRecord = TrnAct.GetObject(LayPar.Key, OpenMode.ForRead)
                    ' The file name is the layer name; for example, folder C:\Out and layer WALL
                    ' give C:\Out\WALL.dwg.
                    Dim SelFil As String = FolBro.SelectedPath & "\" & LayCur.Name & ".dwg"
                    ' This local DatBas shadows the form's DatBas inside the Using block. It is a
                    ' new database built with a default drawing.
                    Using DatBas As New Db.Database(True, False)
                        DatBas.Regenmode = True
                        ' Clones the collected entities into the new database's model space,
                        ' replacing duplicate symbol records such as layers and linetypes.
                        LayCur.Database.WblockCloneObjects(LayPar.Value, SymbolUtilityServices.GetBlockModelSpaceId(DatBas), New IdMapping, DuplicateRecordCloning.Replace, False)
                        DbZoomExtents(DatBas)
                        ' An existing drawing is kept as a .bak first, and any older .bak is
                        ' deleted; for example, WALL.dwg is copied to WALL.bak before being
                        ' overwritten.
                        If File.Exists(SelFil) Then
                            Dim BakFil As String = Path.ChangeExtension(SelFil, "bak")
                            File.Delete(BakFil)
                            File.Copy(SelFil, BakFil)
                        End If
                        DatBas.SaveAs(SelFil, Db.DwgVersion.Current)
                    End Using
                    WblCnt += 1
                Next
                Cursor = Wf.Cursors.Default
                DoEvents()
                MsgBox("Total of (" & WblCnt.ToString & ") layers written to files.", MsgBoxStyle.Information, Text)
            End If
        Else
            SelectionError()
        End If
    End Sub

    Private Sub OrdImp_Click(sender As Object, e As EventArgs)
        Using OpnFil As New OpenFileDialog
            OpnFil.Filter = "Layer Order Files (*.lod)|*.lod"
            OpnFil.Title = "Select Data File"
            OpnFil.ShowDialog()
        End Using
    End Sub

    Private Sub OrdExp_Click(sender As Object, e As EventArgs)
        Using SavFil As New SaveFileDialog
            SavFil.Filter = "Layer Order Files (*.lod)|*.lod"
            SavFil.Title = "Specify Data File"
            If SavFil.ShowDialog() = Wf.DialogResult.OK Then
                Using TxtStm As New StreamWriter(SavFil.FileName, False, Encoding.Default)
                    ' Two header lines hold a title and a format version string.
                    TxtStm.WriteLine("ToolPac Layer Order")
                    TxtStm.WriteLine("1.0")
                    Using TbsLay As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
                        Dim MdlSpc As ObjectId = TbsLay(BlockTableRecord.ModelSpace)
                        For Each ObjId As ObjectId In TbsLay
                            Using BlkTbl As BlockTableRecord = TrnAct.GetObject(ObjId, OpenMode.ForRead, False)
                                If BlkTbl.IsLayout Then
                                    If BlkTbl.ObjectId <> MdlSpc Then
                                        Dim BlkLay As Layout = TrnAct.GetObject(BlkTbl.LayoutId, OpenMode.ForRead)
                                    End If
                                End If
                            End Using
                        Next
                    End Using
                    TxtStm.Close()
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Moves entities to the top of the draw order one visible layer at a time, working only in the
    ''' current space. Because the list is reversed, the first visible row is moved last and ends up
    ''' on top. For example, rows A, B, C are processed as C, B, A, so A draws over B and B over C.
    ''' </summary>
    Private Sub OrderProcess()
        Dim DatTim As Date = Now
        Dim EdtLst As New List(Of String)
        For Each RowPrc As DataGridViewRow In PrcGrd.Rows
            If RowPrc.Visible = True Then
                EdtLst.Add(RowPrc.Cells("LayNam").Value)
            End If
        Next
        EdtLst.Reverse()
        Dim LoopCnt As Integer = 1
        Dim RecRow As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, Db.OpenMode.ForWrite)
        Dim RecDrw As DrawOrderTable = TrnAct.GetObject(RecRow.DrawOrderTableId, OpenMode.ForWrite)
        Dim LayOut As Layout = TrnAct.GetObject(RecRow.LayoutId, Db.OpenMode.ForRead)
        ProgressInit(ActEdt, "Processing: ", EdtLst.Count)
        For Each EdtPrc As String In EdtLst
            Dim PmpUsr As PromptSelectionResult
            Dim FlrVal(1) As TypedValue
            ' The name is escaped so wildcard characters in a layer name match literally. The two
            ' filter values together keep only entities on that layer within the current layout.
            FlrVal.SetValue(New TypedValue(DxfCode.LayerName, EscWld(EdtPrc)), 0)
            FlrVal.SetValue(New TypedValue(DxfCode.LayoutName, LayOut.LayoutName), 1)
            Dim UsrFlt As New SelectionFilter(FlrVal)
            PmpUsr = ActEdt.SelectAll(UsrFlt)
            ' Value is Nothing when no entity matches, so empty layers are skipped.
            If PmpUsr.Value IsNot Nothing Then
                RecDrw.MoveToTop(New ObjectIdCollection(PmpUsr.Value.GetObjectIds))
            End If
            ProgressBump(ActEdt)
            LoopCnt += 1
        Next
        ProgressStop(ActEdt)
    End Sub

    ''' <summary>
    ''' Puts a backquote before each wildcard-special character, which makes it literal in selection
    ''' filters; for example, "A-1" becomes "A`-1".
    ''' </summary>
    Private Function EscWld(Nam As String) As String
        Dim SbEsc As New System.Text.StringBuilder
        For Each ChrNam As Char In Nam
            If "#@.*?~[]-,`".IndexOf(ChrNam) >= 0 Then SbEsc.Append("`"c)
            SbEsc.Append(ChrNam)
        Next
        Return SbEsc.ToString
    End Function

    ''' <summary>
    ''' In model space this sets every layer's XData to only the AppNam group, which clears any data
    ''' stored under that application. In any other space, the same is done to the current space's
    ''' block record.
    ''' </summary>
    Private Sub OrderPurge()
        Using TblBlk As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim MdlSpc As ObjectId = TblBlk(BlockTableRecord.ModelSpace)
            Using RecSpc As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, Db.OpenMode.ForRead)
                If RecSpc.ObjectId = MdlSpc Then
                    Using TblLay As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
                        For Each LayId As ObjectId In TblLay
                            Dim LayTbl As LayerTableRecord = TrnAct.GetObject(LayId, Db.OpenMode.ForWrite)
                            LayTbl.XData = New ResultBuffer(New TypedValue() {New TypedValue(1001, AppNam)})
                        Next
                    End Using
                    Exit Sub
                End If
                ' The record was opened for read, so it must be upgraded before its XData can be
                ' written.
                RecSpc.UpgradeOpen()
                RecSpc.XData = New ResultBuffer(New TypedValue() {New TypedValue(1001, AppNam)})
            End Using
        End Using
    End Sub
End Class
