' Inserts a list of drawing, DGN, DWF and PDF files into the active AutoCAD drawing, each into
' model space or a paper layout named after the file. The grid rows are filled by the add button,
' which splits each chosen path into folder and file name, and the space column can be changed for
' selected rows. Accept reads every row and, in one transaction, either inserts DWG/DXF files as
' block references (optionally exploded) or attaches the other formats as underlays. Insertion
' settings are kept in the registry between sessions, loaded when the form opens and saved when it
' closes.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class DwgInsMulti

    ''' <summary>
    ''' Value group name under "ToolPac" in the registry; Load and FormClosing both use it, so the
    ''' saved settings round-trip.
    ''' </summary>
    Private ObjKey As String = "DwgInsMul"

    ''' <summary>
    ''' Processes all grid rows inside one transaction, so nothing is committed unless every row
    ''' succeeds. The form closes only after a successful run, but the progress box is always
    ''' removed.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        If PrcGrd.RowCount > 0 Then

            ' Counter for the "ERASED-n" names given to exploded block definitions, so each one
            ' gets a name no other exploded definition in this run uses.
            Dim IdxDec As Integer = 0
            ' Number of items placed in the current array row; only model-space rows advance it.
            Dim NumCol As Integer

            Dim ActDwg As Autodesk.AutoCAD.DatabaseServices.Database
            Dim InsPnt As New GenTypeDef.PointXYZ
            Dim ArrVal As Double

            NumCol = 0
            ' The insertion point starts at the typed coordinates and is moved after each
            ' model-space row when the array option is on.
            InsPnt.X = InsHor.Text
            InsPnt.Y = InsVer.Text

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", PrcGrd.RowCount)
            Try

            ' Z scale is the mean of the X and Y scales, e.g. X=2 and Y=4 give Z=3.
            ArrVal = (CDbl(SclHor.Text) + CDbl(SclVer.Text)) * 0.5

            ''' get target drawing Database
            ActDwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

            '' Start a transaction.
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDwg.TransactionManager.StartTransaction()

                Dim BlkTab As Autodesk.AutoCAD.DatabaseServices.BlockTable
                Dim NamDic As Autodesk.AutoCAD.DatabaseServices.DBDictionary
                Dim LayMgr As Autodesk.AutoCAD.DatabaseServices.LayoutManager
                Dim ActLyo As String

                ' The named objects dictionary is opened for write because the underlay cases may
                ' add their definition dictionaries to it.
                NamDic = tr.GetObject(ActDwg.NamedObjectsDictionaryId, OpenMode.ForWrite)
                BlkTab = tr.GetObject(ActDwg.BlockTableId, OpenMode.ForWrite)
                LayMgr = Autodesk.AutoCAD.DatabaseServices.LayoutManager.Current
                ' Remembered so the current layout can be put back after the loop, since the zoom
                ' option switches layouts.
                ActLyo = LayMgr.CurrentLayout

                For IdxInt As Integer = 0 To PrcGrd.RowCount - 1

                    Dim SpcSza As String            '' source drawing target space
                    Dim DwgNam As String                  '' source drawing file name
                    Dim DwgFol As String                    '' source drawing folder

                    ' Column names must match the order PrcAdd uses when adding rows: space, file
                    ' name, folder.
                    SpcSza = PrcGrd("AddSpc", IdxInt).Value
                    DwgNam = PrcGrd("PrcFil", IdxInt).Value                     '' DwgNam is the file name
                    DwgFol = PrcGrd("PrcFol", IdxInt).Value                     '' DwgFol is only the path

                    Dim DrwSza As String                    '' source drawing file specification
                    Dim LylNam As String                    '' source drawing layout name
                    Dim AssLog As String

                    Dim TgtLyo As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord '' Target Block Container

                    Dim RecIDs As Autodesk.AutoCAD.DatabaseServices.ObjectId

                    Dim LylObj As Autodesk.AutoCAD.DatabaseServices.Layout

                    ' The folder and name were split by PrcAdd and are rejoined here; the base
                    ' name then serves as both the layout name and the block name.
                    DrwSza = DwgFol & "\" & DwgNam
                    LylNam = System.IO.Path.GetFileNameWithoutExtension(DrwSza)
                    ' Log path beside the source file, used only by DxfIn.
                    AssLog = System.IO.Path.ChangeExtension(DrwSza, ".log")

                    ''If LaySpc = Paper then Create new Layout
                    RecIDs = ObjectId.Null

                    ' Paper rows get a layout named after the file, copied from the layout chosen
                    ' in SrcLyo; an existing layout of that name is reused rather than copied
                    ' again.
                    If SpcSza = "Paper" Then

                        If Not LayMgr.LayoutExists(LylNam) Then LayMgr.CopyLayout(SrcLyo.Text, LylNam)

                        '' Get layout object
                        Dim PplObj As Autodesk.AutoCAD.DatabaseServices.ObjectId
                        Dim LylIDs As Autodesk.AutoCAD.DatabaseServices.ObjectId

                        PplObj = LayMgr.GetLayoutId(LylNam)
                        LylIDs = PplObj
                        LylObj = tr.GetObject(LylIDs, OpenMode.ForRead)

                        ''' then get the block table record that can hold the entities
                        ''' also get BlockTableRecordId
                        RecIDs = LylObj.BlockTableRecordId

                    Else

                        ' Any space value other than "Paper" sends the row to model space.
                        RecIDs = SymbolUtilityServices.GetBlockModelSpaceId(ActDwg)

                    End If

                    ''open the Block Table Record
                    TgtLyo = tr.GetObject(RecIDs, OpenMode.ForWrite)

                    ' Extensions not listed here insert nothing, but the row still bumps progress
                    ' and advances the array position.
                    Select Case System.IO.Path.GetExtension(DrwSza).ToUpper

                        Case ".DWG", ".DXF"

                            ' Side database with no default drawing and no document; it is
                            ' disposed once the source has been copied in as a block.
                            Using TmpDwg As New Database(False, True)

                                Dim SouDwg As Database = TmpDwg

                                Dim Sou_Ids As Autodesk.AutoCAD.DatabaseServices.ObjectId
                                Dim Tgt_Ids As Autodesk.AutoCAD.DatabaseServices.ObjectId

                                ''' read the drawing
                                If System.IO.Path.GetExtension(DrwSza).ToUpper = ".DWG" Then
                                    SouDwg.ReadDwgFile(DrwSza, System.IO.FileShare.Read, True, "")
                                ElseIf System.IO.Path.GetExtension(DrwSza).ToUpper = ".DXF" Then
                                    SouDwg.DxfIn(DrwSza, AssLog)
                                End If

                                ''' insert the drawing as a block definition into the active drawing
                                Sou_Ids = ActDwg.Insert(LylNam, SouDwg, False)

                                ' For paper rows the block origin is moved to the lower-left of
                                ' its contents, so the drawing's lower-left corner lands on the
                                ' insertion point rather than its own origin.
                                If SpcSza = "Paper" Then

                                    Dim SorBtr As BlockTableRecord
                                    Dim EntObj As Autodesk.AutoCAD.DatabaseServices.ObjectId

                                    SorBtr = tr.GetObject(Sou_Ids, OpenMode.ForWrite)

                                    Dim ImpExt As New DsExtents

                                    ' Each entity's bounding box is merged into ImpExt, whose
                                    ' minimum point becomes the new origin.
                                    For Each EntObj In SorBtr
                                        Dim EntExt As DsExtents
                                        EntExt = GenOther.ObjBoundingBoxX(ActDwg, tr, EntObj)

                                        ImpExt.Apply(EntExt)

                                    Next

                                    SorBtr.Origin = GenTypeDef.XYZ2P3D(ImpExt.MinPnt)

                                End If

                                ' Set inside the Using block so the reference can be reopened by
                                ' id after the new object is disposed.
                                Tgt_Ids = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null

                                Using BlkRef As New BlockReference(New Autodesk.AutoCAD.Geometry.Point3d(InsPnt.X, InsPnt.Y, 0.0), Sou_Ids)

                                    BlkRef.SetDatabaseDefaults(ActDwg)
                                    ' Scale texts are converted implicitly here, while rotation is
                                    ' converted from degrees to radians on the next line, e.g. 90
                                    ' gives pi/2.
                                    BlkRef.ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(SclHor.Text, SclVer.Text, ArrVal)
                                    BlkRef.Rotation = CDbl(RotAng.Text) * Math.PI / 180.0
                                    TgtLyo.AppendEntity(BlkRef)
                                    tr.AddNewlyCreatedDBObject(BlkRef, True)
                                    Tgt_Ids = BlkRef.ObjectId

                                End Using

                                ' Explode replaces the reference with its entities in the same
                                ' space, then the now unused definition is renamed and removed.
                                If InsExp.Checked Then

                                    Dim BlkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference

                                    BlkRef = tr.GetObject(Tgt_Ids, OpenMode.ForWrite)
                                    BlkRef.ExplodeToOwnerSpace()
                                    BlkRef.Erase()

                                    Dim BlkRcd As BlockTableRecord

                                    BlkRcd = tr.GetObject(Sou_Ids, OpenMode.ForWrite)

                                    ' The rename frees the file's base name, so a later row with
                                    ' the same base name can be inserted as a fresh block.
                                    BlkRcd.Name = "ERASED-" & CStr(IdxDec)

                                    Dim ObjCol As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection

                                    ObjCol.Add(BlkRcd.ObjectId)
                                    ' Purge removes from the collection any id that is still
                                    ' referenced; when the definition remains in it, nothing else
                                    ' uses it and it can be erased.
                                    ActDwg.Purge(ObjCol)
                                    If ObjCol.Count = 1 Then BlkRcd.Erase()

                                    IdxDec += 1

                                End If

                            End Using

                        Case ".DGN"

                            Dim DgnKey As String
                            Dim DgnDct As Autodesk.AutoCAD.DatabaseServices.DBDictionary
                            Dim EntIDs As Autodesk.AutoCAD.DatabaseServices.ObjectId

                            ' Underlay definitions live in a dictionary whose key depends on the
                            ' definition type; it is created on first use.
                            DgnKey = Autodesk.AutoCAD.DatabaseServices.UnderlayDefinition.GetDictionaryKey(GetType(Autodesk.AutoCAD.DatabaseServices.DgnDefinition))

                            If Not NamDic.Contains(DgnKey) Then

                                Using ChkImp As New Autodesk.AutoCAD.DatabaseServices.DBDictionary
                                    NamDic.SetAt(DgnKey, ChkImp)
                                    tr.AddNewlyCreatedDBObject(ChkImp, True)
                                End Using

                            End If

                            DgnDct = tr.GetObject(NamDic.GetAt(DgnKey), OpenMode.ForWrite)

                            Using DgnDfn As New Autodesk.AutoCAD.DatabaseServices.DgnDefinition

                                DgnDfn.SourceFileName = DrwSza
                                ' The file's base name is the key of the definition inside the DGN
                                ' dictionary.
                                EntIDs = DgnDct.SetAt(System.IO.Path.GetFileNameWithoutExtension(DrwSza), DgnDfn)
                                tr.AddNewlyCreatedDBObject(DgnDfn, True)

                            End Using

                            Using DgnRef As New Autodesk.AutoCAD.DatabaseServices.DgnReference

                                DgnRef.DefinitionId = EntIDs
                                ' The underlay is placed at the current point with no scale or
                                ' rotation from the form.
                                DgnRef.Position = GenTypeDef.XYZ2P3D(InsPnt)
                                TgtLyo.AppendEntity(DgnRef)
                                tr.AddNewlyCreatedDBObject(DgnRef, True)

                            End Using


                        Case ".DWF", ".DWFX"

                            Dim DwfKey As String
                            Dim DwfDct As Autodesk.AutoCAD.DatabaseServices.DBDictionary
                            Dim EntIDs As Autodesk.AutoCAD.DatabaseServices.ObjectId

                            ' Same pattern as the DGN case, using the DWF definition dictionary.
                            DwfKey = Autodesk.AutoCAD.DatabaseServices.UnderlayDefinition.GetDictionaryKey(GetType(Autodesk.AutoCAD.DatabaseServices.DwfDefinition))

                            If Not NamDic.Contains(DwfKey) Then

                                Using ChkImp As New Autodesk.AutoCAD.DatabaseServices.DBDictionary
                                    NamDic.SetAt(DwfKey, ChkImp)
                                    tr.AddNewlyCreatedDBObject(ChkImp, True)
                                End Using

                            End If

                            DwfDct = tr.GetObject(NamDic.GetAt(DwfKey), OpenMode.ForWrite)

                            Using DwfDfn As New Autodesk.AutoCAD.DatabaseServices.DwfDefinition

                                DwfDfn.SourceFileName = DrwSza
                                ' The base name is the entry key, as in the DGN case.
                                EntIDs = DwfDct.SetAt(System.IO.Path.GetFileNameWithoutExtension(DrwSza), DwfDfn)
                                tr.AddNewlyCreatedDBObject(DwfDfn, True)

                            End Using

                            Using DwfRef As New Autodesk.AutoCAD.DatabaseServices.DwfReference

                                DwfRef.DefinitionId = EntIDs
                                DwfRef.Position = GenTypeDef.XYZ2P3D(InsPnt)
                                TgtLyo.AppendEntity(DwfRef)
                                tr.AddNewlyCreatedDBObject(DwfRef, True)

                            End Using

                        Case ".PDF"

                            Dim PdfKey As String
                            Dim PdfDct As Autodesk.AutoCAD.DatabaseServices.DBDictionary
                            Dim EntIDs As Autodesk.AutoCAD.DatabaseServices.ObjectId

                            ' Same pattern as the DGN case, using the PDF definition dictionary.
                            PdfKey = Autodesk.AutoCAD.DatabaseServices.UnderlayDefinition.GetDictionaryKey(GetType(Autodesk.AutoCAD.DatabaseServices.PdfDefinition))

                            If Not NamDic.Contains(PdfKey) Then

                                Using ChkImp As New Autodesk.AutoCAD.DatabaseServices.DBDictionary
                                    NamDic.SetAt(PdfKey, ChkImp)
                                    tr.AddNewlyCreatedDBObject(ChkImp, True)
                                End Using

                            End If

                            PdfDct = tr.GetObject(NamDic.GetAt(PdfKey), OpenMode.ForWrite)

                            Using PdfDfn As New Autodesk.AutoCAD.DatabaseServices.PdfDefinition

                                PdfDfn.SourceFileName = DrwSza
                                Dim PdfNam As String = System.IO.Path.GetFileNameWithoutExtension(DrwSza)
                                ' A numeric suffix is added until the name is unused, e.g. with
                                ' "plan" and "plan-1" taken the new entry is "plan-2".
                                Dim PdfIdx As Integer = 0
                                Do While PdfDct.Contains(PdfNam)
                                    PdfIdx += 1
                                    PdfNam = System.IO.Path.GetFileNameWithoutExtension(DrwSza) & "-" & CStr(PdfIdx)
                                Loop
                                EntIDs = PdfDct.SetAt(PdfNam, PdfDfn)
                                tr.AddNewlyCreatedDBObject(PdfDfn, True)

                            End Using

                            Using PdfRef As New Autodesk.AutoCAD.DatabaseServices.PdfReference

                                PdfRef.DefinitionId = EntIDs
                                PdfRef.Position = GenTypeDef.XYZ2P3D(InsPnt)
                                TgtLyo.AppendEntity(PdfRef)
                                tr.AddNewlyCreatedDBObject(PdfRef, True)

                            End Using

                    End Select

                    ' Progress moves once per row, whatever the file type.
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt) '' bump progress
                    If SpcSza = "Paper" Then

                        ' Switching to each new layout and zooming shows its contents; the
                        ' original layout is restored after commit.
                        If ZomLyo.Checked Then

                            LayMgr.CurrentLayout = LylNam '' just in case
                            SupExtEditor.ZoomAll(SupExtEditor.ActEdt) '' now we zoom
                        End If  '' ZomLyo.Checked

                    Else

                        ' Array layout: items go left to right by ColWid, and after ColCnt items X
                        ' returns to the typed start and Y moves by RowHgt. With ColCnt=3,
                        ' ColWid=100 and start X=0, items land at 0, 100, 200, then 0 on the next
                        ' row.
                        If UseArr.Checked Then

                            NumCol += 1

                            ' ColCnt is parsed on every row, so a non-numeric value fails here
                            ' only once a model row is reached with arrays enabled.
                            If NumCol = CInt(ColCnt.Text) Then

                                InsPnt.X = InsHor.Text
                                InsPnt.Y = InsPnt.Y + CDbl(RowHgt.Text)
                                NumCol = 0

                            Else

                                InsPnt.X = InsPnt.X + CDbl(ColWid.Text)

                            End If      '' NumCol = ColCnt.Text

                        End If  '' UseArr.Checked

                    End If  '' SpcSza = "Paper"

                Next

                tr.Commit()

                ' Restores the layout that was current when Accept started.
                If LayMgr.CurrentLayout <> ActLyo Then

                    LayMgr.CurrentLayout = ActLyo

                End If

            End Using

            Finally
                ' Runs on success and on failure; any exception still propagates after this.
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt) '' destroy progressbox
            End Try

            Me.Close()

        Else

            ' Shown when the grid has no rows, so no transaction or progress box is started.
            MsgBox("Nothing to Do!", vbExclamation, Me.Text)

        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The form is hidden so the user can pick in the drawing; if the pick is not accepted, the
    ''' coordinate fields keep their values.
    ''' </summary>
    Private Sub InsPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsPik.Click

        Dim ReqPnt As New GenTypeDef.PointXYZ
        Dim RefPnt As New GenTypeDef.PointXYZ

        Me.Hide()
        If AcdApp.PmtGetPoint("DS> Pick Insertion Point: ", RefPnt, ReqPnt, False, False) Then
            ' Only X and Y are kept, rounded to two decimals for display.
            InsHor.Text = Format(ReqPnt.X, "0.00")
            InsVer.Text = Format(ReqPnt.Y, "0.00")
        End If
        Me.Show()

    End Sub

    ''' <summary>
    ''' Saves the current settings, both on Accept and on Cancel, so the next Load shows them again.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SclHor", SclHor.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SclVer", SclVer.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "RotAng", RotAng.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "InsExp", InsExp.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "UseArr", UseArr.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ColWid", ColWid.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ColCnt", ColCnt.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "RowHgt", RowHgt.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ZomLyo", ZomLyo.Checked)

    End Sub

    ''' <summary>
    ''' Restores the saved settings with defaults for first use, then fills the layout list used as
    ''' the template for paper rows.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        SclHor.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SclHor", "1.0")
        SclVer.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SclVer", "1.0")
        RotAng.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "RotAng", "0.0")
        InsExp.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "InsExp", False)
        UseArr.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "UseArr", False)
        ColWid.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ColWid", "100.0")
        ColCnt.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ColCnt", "5")
        RowHgt.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "RowHgt", "100.0")
        ZomLyo.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ZomLyo", True)

        '' Start a transaction.
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

            ' The layout list is read inside a transaction on the active database, committed once
            ' the list is filled.
            SrcLyo.Items.AddRange(SupExtEditor.LayoutList(SupExtEditor.ActEdt).ToArray)
            tr.Commit()

        End Using

        ' Model is the default template, which makes newly added rows model-space rows.
        SrcLyo.Text = "Model"
    End Sub

    Private Sub PrcNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcNew.Click
        ' Clears the list only; nothing in the drawing changes until Accept.
        PrcGrd.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Adds one row per chosen file. The space is Model when the template is Model and Paper for
    ''' any other choice, so changing the template affects only rows added afterwards.
    ''' </summary>
    Private Sub PrcAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcAdd.Click

        Dim ActFls As New OpenFileDialog

        With ActFls
            .Filter = "All Supported Formats|*.dwg;*.dxf;*.dwf;*.dwfx;*.dgn;*.pdf" & "|AutoCAD Drawing Files (*.dwg)|*.dwg" & _
            "|Drawing Exchange Files (*.dxf)|*.dxf" & _
            "|Drawing Web Format (*.dwf)|*.dwf" & _
            "|Drawing WebX Format (*.dwfx)|*.dwfx" & _
            "|Microstation Design Files (*.dgn)|*.dgn" & _
            "|Portable Document Files (*.pdf)|*.pdf"
            .Title = "Select Files to Insert"
            .Multiselect = True

            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim DrwNam As String
                Dim CurDir As String
                Dim DrwSpc As String

                ' Folder and name are stored separately and rejoined with a backslash in Accept.
                For Each DrwSza As String In .FileNames

                    CurDir = System.IO.Path.GetDirectoryName(DrwSza)
                    DrwNam = System.IO.Path.GetFileName(DrwSza)
                    DrwSpc = IIf(SrcLyo.Text = "Model", "Model", "Paper")
                    PrcGrd.Rows.Add(DrwSpc, DrwNam, CurDir)

                Next

            End If

        End With

    End Sub

    ''' <summary>
    ''' One handler serves both space buttons, choosing the value from the sender's control name.
    ''' </summary>
    Private Sub SpcChg_Click(sender As System.Object, e As System.EventArgs) Handles SpcMdl.Click, SpcPap.Click
        Dim TgtSpc As String = ""
        Select Case sender.name
            Case "SpcMdl"
                TgtSpc = "Model"
            Case "SpcPap"
                TgtSpc = "Paper"
        End Select
        ' Only selected rows are changed; an unknown sender would set them to an empty space,
        ' which Accept treats as model space.
        For i As Integer = 0 To PrcGrd.RowCount - 1
            If PrcGrd.Rows(i).Selected Then
                PrcGrd("AddSpc", i).Value = TgtSpc
            End If
        Next i
    End Sub

    ''' <summary>
    ''' The array fields can be edited only when the array option is checked; Load restoring the
    ''' option also triggers this.
    ''' </summary>
    Private Sub UseArr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseArr.CheckedChanged

        ColLbl.Enabled = UseArr.Checked
        RowLbl.Enabled = UseArr.Checked
        WidLab.Enabled = UseArr.Checked
        ColWid.Enabled = UseArr.Checked
        CntLab.Enabled = UseArr.Checked
        ColCnt.Enabled = UseArr.Checked
        HgtLab.Enabled = UseArr.Checked
        RowHgt.Enabled = UseArr.Checked

    End Sub


End Class
