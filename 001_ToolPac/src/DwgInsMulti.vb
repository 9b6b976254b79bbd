' Batch-inserts a list of DWG, DXF, DGN, DWF/DWFX and PDF files into the active drawing from a
' dialog grid whose rows hold the target space, file name and folder. The Accept handler walks the
' rows inside one transaction. Paper-space rows get a fresh copy of the chosen source layout. DWG
' and DXF files become block definitions with a reference placed by the form's position, scale and
' rotation, while the other formats become underlay definitions plus references. Model-space rows
' can be spread over a grid of columns and rows, and the form's settings are restored from the
' registry on load and saved on close.
Imports System.IO
Imports System.Windows.Forms
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.Ribbon
Imports Bricscad.Windows
Imports Bricscad.ApplicationServices
Imports Teigha.Runtime
Imports CmnCommands

Public Class DwgInsMulti
#Region "Initialization"
    ''' <summary>
    ''' Registry section under ToolPac where the form's settings are read on load and written on
    ''' close.
    ''' </summary>
    Private ObjKey As String = "DwgInsMul"
#End Region
#Region "Accept Button"
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' An empty grid stops here, before any transaction or progress display is started.
        If PrcGrd.RowCount <= 0 Then
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Text)
            Return
        End If
        ' InsGrp is a running suffix for temporary block names and NeqCnt counts items placed in
        ' the current array row; both carry across iterations of the row loop.
        Dim InsGrp As Integer = 0
        Dim NeqCnt As Integer = 0
        ' Starts at the typed coordinates and, with array layout on, moves after each model-space
        ' row.
        Dim PntIns As New PointXYZ
        PntIns.X = CType(InsHor.Text, Double)
        PntIns.Y = CType(InsVer.Text, Double)
        ' The Z scale is the mean of the X and Y scales, e.g. 2 and 4 give 3.
        Dim SclAxy As Double = (CType(SclHor.Text, Double) + CType(SclVer.Text, Double)) * 0.500
        ' Degrees to radians: 90 becomes pi/2, about 1.5708.
        Dim InsRot As Double = CType(RotAng.Text, Double) * Math.PI / 180.0
        ' The progress range equals the row count; it advances once per row and is stopped in the
        ' Finally block even if an insert throws.
        ProgressInit(ActEdt, "Processing: ", PrcGrd.RowCount)
        Try
        Dim Dbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using Tsc As Transaction = Dbs.TransactionManager.StartTransaction
            ' Opened for write because the underlay branches may add their dictionary to it.
            Dim DbDic As DBDictionary = Tsc.GetObject(Dbs.NamedObjectsDictionaryId, OpenMode.ForWrite)
            Dim BlkTbl As BlockTable = Tsc.GetObject(Dbs.BlockTableId, OpenMode.ForWrite)
            Dim LoMgr As LayoutManager = LayoutManager.Current
            ' Remembered so the starting layout can be made current again after zooming has
            ' switched it.
            Dim CurLyo As String = LoMgr.CurrentLayout
            Dim RowNbr As Integer
            Dim LoNam As String
            Dim FilTyp As String
            For RowNbr = 0 To PrcGrd.RowCount - 1
                Dim SsNam As String = CStr(PrcGrd("AddSpc", RowNbr).Value)
                Dim FlNam As String = CStr(PrcGrd("PrcFil", RowNbr).Value)
                Dim Folder As String = CStr(PrcGrd("PrcFol", RowNbr).Value)
                ' Folder and file name were split when the row was added and are joined again
                ' here.
                Dim FlPt2 As String = Folder & "/" & FlNam
                LoNam = Path.GetFileNameWithoutExtension(FlPt2)
                ' Same path with a .log extension, used only as the DXF import log.
                Dim LogNam As String = Path.ChangeExtension(FlPt2, ".log")
                Dim BlkId As ObjectId = ObjectId.Null
                ' The copied layout is named after the file name without extension. Two files with
                ' the same base name get a numbered suffix on the later layout name.
                If SsNam = "Paper" Then
                    Dim LoBas As String = LoNam
                    Dim LoIdx As Integer = 1
                    Do While LoMgr.LayoutExists(LoNam)
                        LoNam = LoBas & "-" & CStr(LoIdx)
                        LoIdx += 1
                    Loop
                    ' The new layout is a copy of the layout chosen in the dialog, and its own
                    ' block record becomes the target space.
                    LoMgr.CopyLayout(SrcLyo.Text, LoNam)
                    Dim LyoId As ObjectId = LoMgr.GetLayoutId(LoNam)
                    Dim LayOut As Layout = Tsc.GetObject(LyoId, OpenMode.ForRead)
                    BlkId = LayOut.BlockTableRecordId
                Else
                    ' Model rows insert into model space, and LoNam stays the plain base name.
                    BlkId = SymbolUtilityServices.GetBlockModelSpaceId(Dbs)
                End If
                Dim BlkTbr As BlockTableRecord = Tsc.GetObject(BlkId, OpenMode.ForWrite)
                ' The extension picks the branch; any other extension inserts nothing but still
                ' bumps the progress.
                FilTyp = Path.GetExtension(FlPt2).ToUpper
                Select Case FilTyp
                    Case ".DWG", ".DXF"
                        ' Empty side database with no document, filled only by the read below and
                        ' disposed once its contents are copied in.
                        Using Dbx As New Database(False, True)
                            If Path.GetExtension(FlPt2).ToUpper = ".DWG" Then '.DWG
                                Dbx.ReadDwgFile(FlPt2, FileShare.Read, True, "")
                            ElseIf Path.GetExtension(FlPt2).ToUpper = ".DXF" Then '.DXF
                                Dbx.DxfIn(FlPt2, LogNam)
                            End If
                            ' Copies the side database into the active one as a block definition
                            ' named LoNam, without preserving the source database.
                            Dim BBkId As ObjectId = Dbs.Insert(LoNam, Dbx, False)
                            If SsNam = "Paper" Then
                                Dim BlkTbx As BlockTableRecord = Tsc.GetObject(BBkId, OpenMode.ForWrite)
                                ' On paper space the block's base point is moved to the lower
                                ' corner of the combined extents of its entities, so that corner
                                ' of the drawing lands on the insertion point.
                                Dim BBxExt As New DsExtents
                                For Each EntId As ObjectId In BlkTbx
                                    BBxExt.Apply(ObjBoundingBoxX(Dbs, Tsc, EntId))
                                Next
                                BlkTbx.Origin = XYZ2P3D(BBxExt.MinPnt)
                            End If
                            Dim BlrId As ObjectId = ObjectId.Null
                            ' The reference is appended to the target space here, and only its id
                            ' is kept for the optional explode below.
                            Using BlkRef As New BlockReference(New Point3d(PntIns.X, PntIns.Y, 0.000), BBkId)
                                BlkRef.SetDatabaseDefaults(Dbs)
                                BlkRef.ScaleFactors = New Scale3d(CType(SclHor.Text, Double), CType(SclVer.Text, Double), SclAxy)
                                BlkRef.Rotation = InsRot
                                BlkTbr.AppendEntity(BlkRef)
                                Tsc.AddNewlyCreatedDBObject(BlkRef, True)
                                BlrId = BlkRef.ObjectId
                            End Using
                            ' Exploding copies the block's entities into the target space; the
                            ' reference is then erased and the now-unused definition is renamed
                            ' out of the way.
                            If InsExp.Checked Then
                                Dim BlkRef As BlockReference = Tsc.GetObject(BlrId, OpenMode.ForWrite)
                                BlkRef.ExplodeToOwnerSpace()
                                BlkRef.Erase()
                                Dim BlkTbx As BlockTableRecord = Tsc.GetObject(BBkId, OpenMode.ForWrite)
                                ' Searches for the first free ERASED-n name from the running
                                ' counter, e.g. with ERASED-0 taken the block becomes ERASED-1.
                                Do While BlkTbl.Has("ERASED-" & CStr(InsGrp))
                                    InsGrp += 1
                                Loop
                                BlkTbx.Name = "ERASED-" & CStr(InsGrp)
                                Dim EntIds As New ObjectIdCollection
                                EntIds.Add(BBkId)
                                ' Purge drops ids that are still referenced; if the id survives,
                                ' nothing uses the definition and it is erased.
                                Dbs.Purge(EntIds)
                                If EntIds.Count = 1 Then BlkTbx.Erase()
                                ' Moves the counter past the name just used, so the next explode
                                ' starts its search one higher.
                                InsGrp += 1
                            End If
                        End Using
                    Case ".DGN" '#Microstation Underlay
                        ' Underlay definitions live in a type-specific dictionary inside the named
                        ' objects dictionary, which is created on first use.
                        Dim DicKey As String = UnderlayDefinition.GetDictionaryKey(GetType(DgnDefinition))
                        If Not DbDic.Contains(DicKey) Then
                            Using NewDic As New DBDictionary
                                DbDic.SetAt(DicKey, NewDic)
                                Tsc.AddNewlyCreatedDBObject(NewDic, True)
                            End Using
                        End If
                        Dim OsDic As DBDictionary = Tsc.GetObject(DbDic.GetAt(DicKey), OpenMode.ForWrite)
                        Dim DefId As ObjectId
                        Using SrcDef As New DgnDefinition
                            SrcDef.SourceFileName = FlPt2
                            ' Definitions are keyed by the base file name; a name already taken
                            ' gets a numbered suffix, so earlier underlays keep their definition.
                            DefId = OsDic.SetAt(DefKey(OsDic, FlPt2), SrcDef)
                            Tsc.AddNewlyCreatedDBObject(SrcDef, True)
                        End Using
                        ' The underlay reference is placed at the insertion point without the
                        ' form's scale or rotation.
                        Using OsRef As New DgnReference
                            OsRef.DefinitionId = DefId
                            OsRef.Position = XYZ2P3D(PntIns)
                            BlkTbr.AppendEntity(OsRef)
                            Tsc.AddNewlyCreatedDBObject(OsRef, True)
                        End Using
                    Case ".DWF", ".DWFX" '#Design Web Format
                        ' Same steps as the DGN branch, with the DWF definition and reference
                        ' types.
                        Dim DicKey As String = UnderlayDefinition.GetDictionaryKey(GetType(DwfDefinition))
                        If Not DbDic.Contains(DicKey) Then
                            Using NewDic As New DBDictionary
                                DbDic.SetAt(DicKey, NewDic)
                                Tsc.AddNewlyCreatedDBObject(NewDic, True)
                            End Using
                        End If
                        Dim OsDic As DBDictionary = Tsc.GetObject(DbDic.GetAt(DicKey), OpenMode.ForWrite)
                        Dim DefId As ObjectId
                        Using SrcDef As New DwfDefinition
                            SrcDef.SourceFileName = FlPt2
                            DefId = OsDic.SetAt(DefKey(OsDic, FlPt2), SrcDef)
                            Tsc.AddNewlyCreatedDBObject(SrcDef, True)
                        End Using
                        Using OsRef As New DwfReference
                            OsRef.DefinitionId = DefId
                            OsRef.Position = XYZ2P3D(PntIns)
                            BlkTbr.AppendEntity(OsRef)
                            Tsc.AddNewlyCreatedDBObject(OsRef, True)
                        End Using
                    Case ".PDF" '#Portable Document Format
                        ' Same steps as the DGN branch, with the PDF definition and reference
                        ' types.
                        Dim DicKey As String = UnderlayDefinition.GetDictionaryKey(GetType(PdfDefinition))
                        If Not DbDic.Contains(DicKey) Then
                            Using NewDic As New DBDictionary
                                DbDic.SetAt(DicKey, NewDic)
                                Tsc.AddNewlyCreatedDBObject(NewDic, True)
                            End Using
                        End If
                        Dim OsDic As DBDictionary = Tsc.GetObject(DbDic.GetAt(DicKey), OpenMode.ForWrite)
                        Dim DefId As ObjectId
                        Using SrcDef As New PdfDefinition
                            SrcDef.SourceFileName = FlPt2
                            DefId = OsDic.SetAt(DefKey(OsDic, FlPt2), SrcDef)
                            Tsc.AddNewlyCreatedDBObject(SrcDef, True)
                        End Using
                        Using OsRef As New PdfReference
                            OsRef.DefinitionId = DefId
                            OsRef.Position = XYZ2P3D(PntIns)
                            BlkTbr.AppendEntity(OsRef)
                            Tsc.AddNewlyCreatedDBObject(OsRef, True)
                        End Using
                End Select
                ProgressBump(ActEdt)
                ' Paper rows never move the insertion point; with zoom on, each new layout is made
                ' current and zoomed.
                If SsNam = "Paper" Then
                    If ZomLyo.Checked Then
                        LoMgr.CurrentLayout = LoNam
                        ZoomAll(ActEdt)
                    End If
                ElseIf UseArr.Checked Then
                    NeqCnt += 1
                    If NeqCnt = CType(ColCnt.Text, Integer) Then
                        PntIns.X = CType(InsHor.Text, Double)
                        PntIns.Y += CType(RowHgt.Text, Double)
                        NeqCnt = 0
                    Else
                        PntIns.X += CType(ColWid.Text, Double)
                    End If
                End If
            Next
            ' Commit happens once, after all rows; an exception in any row leaves the transaction
            ' to be disposed uncommitted.
            Tsc.Commit()
            ' Zooming may have switched layouts, so the layout that was current at the start is
            ' restored.
            If LoMgr.CurrentLayout <> CurLyo Then LoMgr.CurrentLayout = CurLyo
        End Using
        Finally
        ProgressStop(ActEdt)
        End Try
        ' Closing runs FormClosing, which saves the settings.
        Me.Close()
    End Sub
    ''' <summary>
    ''' The file's base name, or with "-1", "-2"... when the dictionary already holds that key.
    ''' </summary>
    Private Shared Function DefKey(OsDic As DBDictionary, FlPt2 As String) As String
        ' Example: with "plan" and "plan-1" already present, a file plan.pdf gets the key
        ' "plan-2".
        DefKey = Path.GetFileNameWithoutExtension(FlPt2)
        Dim DefIdx As Integer = 1
        Do While OsDic.Contains(DefKey)
            DefKey = Path.GetFileNameWithoutExtension(FlPt2) & "-" & CStr(DefIdx)
            DefIdx += 1
        Loop
    End Function
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Closing without inserting still saves the settings through FormClosing.
        Me.Close()
    End Sub
#End Region
#Region "Selection objects"
    Private Sub InsPik_Click(sender As Object, e As EventArgs) Handles InsPik.Click
        ' The form is hidden so the point can be picked in the drawing, and it is shown again
        ' whether or not a point was picked.
        Hide()
        Dim PicPnt As PointXYZ
        Dim PrvPnt As New PointXYZ
        ' Only an accepted pick overwrites the coordinate boxes, formatted to two decimals.
        If AcdApp.PmtGetPoint("DS> Pick Insertion Point: ", PrvPnt, PicPnt, False, False) Then
            InsHor.Text = Format(PicPnt.X, "0.00")
            InsVer.Text = Format(PicPnt.Y, "0.00")
        End If
        Show()
    End Sub
#End Region
#Region "Form Events"
    Private Sub MainForm_FormClosing(sender As Object, e As Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stores the box texts and check states as they stand, to be restored by MainForm_Load.
        Call RegPutValue("ToolPac", ObjKey, "SclHor", SclHor.Text)
        Call RegPutValue("ToolPac", ObjKey, "SclVer", SclVer.Text)
        Call RegPutValue("ToolPac", ObjKey, "RotAng", RotAng.Text)
        Call RegPutValue("ToolPac", ObjKey, "InsExp", InsExp.Checked)
        Call RegPutValue("ToolPac", ObjKey, "UseArr", UseArr.Checked)
        Call RegPutValue("ToolPac", ObjKey, "ColWid", ColWid.Text)
        Call RegPutValue("ToolPac", ObjKey, "ColCnt", ColCnt.Text)
        Call RegPutValue("ToolPac", ObjKey, "RowHgt", RowHgt.Text)
        Call RegPutValue("ToolPac", ObjKey, "ZomLyo", ZomLyo.Checked)
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Each value falls back to its default when the registry holds none: unit scales, zero
        ' rotation, a 5-column array of 100 by 100 cells, and zoom on.
        SclHor.Text = CType(RegGetValue("ToolPac", ObjKey, "SclHor", "1.0"), String)
        SclVer.Text = CType(RegGetValue("ToolPac", ObjKey, "SclVer", "1.0"), String)
        RotAng.Text = CType(RegGetValue("ToolPac", ObjKey, "RotAng", "0.0"), String)
        InsExp.Checked = CType(RegGetValue("ToolPac", ObjKey, "InsExp", False), Boolean)
        UseArr.Checked = CType(RegGetValue("ToolPac", ObjKey, "UseArr", False), Boolean)
        ColWid.Text = CType(RegGetValue("ToolPac", ObjKey, "ColWid", "100.0"), String)
        ColCnt.Text = CType(RegGetValue("ToolPac", ObjKey, "ColCnt", "5"), String)
        RowHgt.Text = CType(RegGetValue("ToolPac", ObjKey, "RowHgt", "100.0"), String)
        ZomLyo.Checked = CType(RegGetValue("ToolPac", ObjKey, "ZomLyo", True), Boolean)
        ' Layout names are read inside a short transaction that is committed at once.
        Using Tsc As Transaction = ActDbs.TransactionManager.StartTransaction
            SrcLyo.Items.AddRange(SupExtEditor.LayoutList(ActEdt).ToArray)
            Tsc.Commit()
        End Using
        ' Model is the default source, so files added before any change go to model space.
        SrcLyo.Text = "Model"
    End Sub
    Private Sub PrcNew_Click(sender As Object, e As EventArgs) Handles PrcNew.Click
        ' Empties the file list.
        PrcGrd.Rows.Clear()
    End Sub
    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
        Dim AddFls As New OpenFileDialog
        AddFls.Filter = "All Supported Formats|*.dwg;*.dxf;*.dwf;*.dwfx;*.dgn;*.pdf|" &
                        "AutoCAD Drawing Files (*.dwg)|*.dwg|" &
                        "Drawing Exchange Files (*.dxf)|*.dxf|" &
                        "Drawing Web Format (*.dwf)|*.dwf|" &
                        "Drawing WebX Format (*.dwfx)|*.dwfx|" &
                        "Microstation Design Files (*.dgn)|*.dgn|" &
                        "Portable Document Files (*.pdf)|*.pdf"
        AddFls.Title = "Select Files to Insert"
        AddFls.Multiselect = True
        If Not AddFls.ShowDialog = DialogResult.OK Then Return
        For Each AddFil As String In AddFls.FileNames
            Dim Folder As String = Path.GetDirectoryName(AddFil)
            Dim FilNam As String = Path.GetFileName(AddFil)
            ' New rows follow the source layout picked at the time of adding: Model gives
            ' model-space rows, and any other layout gives paper-space rows.
            Dim SpcTyp As String = IIf(SrcLyo.Text = "Model", "Model", "Paper")
            PrcGrd.Rows.Add(SpcTyp, FilNam, Folder)
        Next
    End Sub
    ''' <summary>
    ''' One handler for both space buttons; the sender's name picks the value written to every
    ''' selected row.
    ''' </summary>
    Private Sub SpcChg_Click(sender As Object, e As EventArgs) Handles SpcMdl.Click, SpcPap.Click
        Dim SpcSrc As String = ""
        If sender.name = "SpcMdl" Then
            SpcSrc = "Model"
        ElseIf sender.name = "SpcPap" Then
            SpcSrc = "Paper"
        End If
        For RowIdx As Integer = 0 To PrcGrd.RowCount - 1
            If PrcGrd.Rows(RowIdx).Selected = True Then
                PrcGrd("AddSpc", RowIdx).Value = SpcSrc
            End If
        Next
    End Sub
    ''' <summary>
    ''' The array fields are editable only while array layout is on.
    ''' </summary>
    Private Sub UseArr_CheckedChanged(sender As Object, e As EventArgs) Handles UseArr.CheckedChanged
        Me.ColLbl.Enabled = UseArr.Checked
        Me.RowLbl.Enabled = UseArr.Checked
        Me.WidLab.Enabled = UseArr.Checked
        Me.ColWid.Enabled = UseArr.Checked
        Me.CntLab.Enabled = UseArr.Checked
        Me.ColCnt.Enabled = UseArr.Checked
        Me.HgtLab.Enabled = UseArr.Checked
        Me.RowHgt.Enabled = UseArr.Checked
    End Sub
#End Region
End Class
