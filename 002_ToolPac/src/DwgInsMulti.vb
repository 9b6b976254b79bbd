' Places a list of drawing, DXF, DGN, DWF/DWFX and PDF files into the active drawing, all inside
' one transaction. DWG and DXF files are read into a side database, copied in as a block
' definition named after the file, then referenced at the insertion point with the form's scale
' and rotation, and exploded if the user asks. The other types become underlays whose definitions
' are stored in a named-objects dictionary. Each grid row goes either to model space or to a new
' layout copied from the chosen source layout. In model space an optional array mode steps the
' insertion point column by column and wraps to a new row. Form settings are written to the
' registry on close and read back on load.
Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Teigha.Core
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.ApplicationServices
Imports AcAp = IntelliCAD.ApplicationServices.Core.Application

Public Class DwgInsMulti

    ''' <summary>
    ''' Registry subkey under "ToolPac" used by both load and close, so values saved when the form
    ''' closes are restored the next time it opens.
    ''' </summary>
    Private ObjKey As String = "DwgInsMul"

    ''' <summary>
    ''' Works through the grid rows in order and commits once after the loop, so an exception
    ''' partway through leaves the Using block without a commit and none of the rows' database
    ''' changes are kept.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click

        If PrcGrd.RowCount <= 0 Then
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        Else ' start block

            ' SymCnt2 carries the ERASED- name counter from row to row, so each search starts
            ' after the last name used. ColCnt2 counts how many items have been placed in the
            ' current array row.
            Dim SymCnt2 As Integer = 0
            Dim ColCnt2 As Integer = 0
            Dim InsPnt As PointXYZ
            InsPnt = New PointXYZ
            ' The text boxes are converted to Double implicitly. InsPnt is the running placement
            ' point that the array logic below moves after each model-space row.
            InsPnt.X = InsHor.Text
            InsPnt.Y = InsVer.Text

            ' The progress range equals the row count, and ProgressBump is called once per row
            ' further down.
            ProgressInit(ActEdt, "Processing: ", PrcGrd.RowCount)

            'Global scale will be fixed as average of horizontal and vertical for now.
            Dim GblScl As Double = (CDbl(SclHor.Text) + CDbl(SclVer.Text)) / 2

            ' Passed as the last argument of Database.Insert. Nothing changes it, so every insert
            ' gets False.
            Dim LckLyr As Boolean = False
            Dim ProDcs As Database = AcAp.DocumentManager.MdiActiveDocument.Database

            Using ProTrn As Teigha.DatabaseServices.Transaction = ProDcs.TransactionManager.StartTransaction

                'Read the Dictionary
                Dim ProDct As DBDictionary = ProTrn.GetObject(ProDcs.NamedObjectsDictionaryId, OpenMode.ForWrite)
                Dim ProBlk As BlockTable = ProTrn.GetObject(ProDcs.BlockTableId, OpenMode.ForWrite)
                ' The starting layout is remembered so it can be made current again after the
                ' commit if zooming switched away from it.
                Dim ProLyo As LayoutManager = LayoutManager.Current
                Dim ActLyo As String = ProLyo.CurrentLayout

                For ProIdx As Integer = 0 To PrcGrd.RowCount - 1

                    ' "Paper" sends the row to a new layout. Any other value, including "Model",
                    ' sends it to model space.
                    Dim SpcNme As String = CStr(PrcGrd.Item("AddSpc", ProIdx).Value)
                    Dim PrcNme As String = CStr(PrcGrd.Item("PrcFil", ProIdx).Value)
                    ' The folder and file name are joined with a backslash. For example, folder
                    ' C:\a and file b.dxf give FulNme C:\a\b.dxf, DwgNme b and LogFil C:\a\b.log.
                    Dim FulNme As String = CStr(PrcGrd.Item("PrcFol", ProIdx).Value) & "\" & PrcNme
                    Dim DwgNme As String = Path.GetFileNameWithoutExtension(FulNme)
                    Dim LogFil As String = Path.ChangeExtension(FulNme, ".log")
                    Dim BlkId As ObjectId = ObjectId.Null

                    Dim ProBTR As BlockTableRecord
                    Dim NewLyo As ObjectId

                    'Set the block table record to use depending on space and add a new layout if needed
                    If SpcNme = "Paper" Then
                        ' Copies the chosen source layout into a new layout named after the file,
                        ' so a row for Plan1.dwg produces a layout called Plan1.
                        ProLyo.CopyLayout(SrcLyo.Text, DwgNme)
                        NewLyo = ProLyo.GetLayoutId(DwgNme)
                        Dim ProLot As Layout = ProTrn.GetObject(NewLyo, OpenMode.ForRead)
                        ' Entities for this row go into the new layout's own block table record.
                        BlkId = ProLot.BlockTableRecordId
                    Else
                        BlkId = SymbolUtilityServices.GetBlockModelSpaceId(ProDcs)
                    End If
                    ' Opened for write because the block reference or underlay is appended to it.
                    ProBTR = ProTrn.GetObject(BlkId, OpenMode.ForWrite)

                    'Toggle the insertion type depending on file type
                    Select Case Path.GetExtension(FulNme).ToUpper
                        Case ".DWG", ".DXF"

                            ' Uses an empty database with no default drawing and no document, so
                            ' the file's contents are the only thing in it.
                            Using SubDcs As New Teigha.DatabaseServices.Database(False, True)

                                'Determine file type and read subdrawing
                                If Path.GetExtension(FulNme).ToUpper = ".DWG" Then
                                    ' Reads the file with read-sharing and code page conversion
                                    ' allowed, and with an empty password.
                                    SubDcs.ReadDwgFile(FulNme, FileShare.Read, True, "")
                                ElseIf Path.GetExtension(FulNme).ToUpper = ".DXF" Then
                                    SubDcs.DxfIn(FulNme, LogFil)
                                End If
                                ' Copies the side database into the active one as a block
                                ' definition named after the file, and returns the id of that
                                ' definition.
                                Dim SymBts As ObjectId = ProDcs.Insert(DwgNme, SubDcs, LckLyr)

                                'If Paper, reset the origin
                                If SpcNme = "Paper" Then
                                    ' Sets the block origin to the lower-left corner of the
                                    ' combined entity extents, so that corner lands on the
                                    ' insertion point. For example, entities spanning
                                    ' (500,200)-(920,497) get origin (500,200), and inserting at
                                    ' (10,10) with scale 1 and no rotation puts that corner at
                                    ' (10,10).
                                    Dim TmpBTR As BlockTableRecord = ProTrn.GetObject(SymBts, OpenMode.ForWrite)
                                    ' Starts with empty extents and grows them with each entity's
                                    ' bounding box.
                                    Dim SymExt2 As DsExtents = New DsExtents
                                    Dim SubExt2 As DsExtents
                                    For Each EntId2 As ObjectId In TmpBTR
                                        SubExt2 = ObjBoundingBoxX(ProDcs, ProTrn, EntId2)
                                        SymExt2.Apply(SubExt2)
                                    Next

                                    TmpBTR.Origin = XYZ2P3D(SymExt2.MinPnt)
                                End If

                                'Set BlockRef
                                Dim BrkRef As ObjectId = ObjectId.Null
                                ' Only X and Y come from the form; Z is always 0.
                                Dim InsPnt3D As Point3d = New Point3d(InsPnt.X, InsPnt.Y, 0)
                                Using SymRef As New BlockReference(InsPnt3D, SymBts)

                                    SymRef.SetDatabaseDefaults(ProDcs)
                                    ' X and Y scales come straight from the boxes, and Z uses
                                    ' their average. For example, 2 and 4 give a Z scale of 3.
                                    SymRef.ScaleFactors = New Scale3d(CDbl(SclHor.Text), CDbl(SclVer.Text), GblScl)
                                    ' Converts degrees to radians, so 90 becomes π/2.
                                    SymRef.Rotation = CDbl(RotAng.Text) * Math.PI / 180
                                    ProBTR.AppendEntity(SymRef)

                                    ' The ObjectId is kept before the Using block disposes the
                                    ' wrapper, so the explode step can reopen the reference
                                    ' through the transaction.
                                    ProTrn.AddNewlyCreatedDBObject(SymRef, True)
                                    BrkRef = SymRef.ObjectId

                                End Using

                                'Explode if needed
                                If InsExp.Checked = True Then

                                    Dim ExpRef As BlockReference
                                    ExpRef = ProTrn.GetObject(BrkRef, OpenMode.ForWrite)
                                    ' The block's contents are copied as separate entities into
                                    ' the row's target space, and the reference itself is then
                                    ' erased.
                                    ExpRef.ExplodeToOwnerSpace()
                                    ExpRef.Erase()

                                    ' The definition is reopened for write so it can be renamed
                                    ' and possibly erased.
                                    Dim BlkTmp As BlockTableRecord = ProTrn.GetObject(SymBts, OpenMode.ForWrite)
                                    ' The definition is renamed with a run counter so each
                                    ' exploded one gets a distinct name, using the first free
                                    ' ERASED- number. This frees the drawing's own name.
                                    Do While ProBlk.Has(String.Concat("ERASED-", CStr(SymCnt2)))
                                        ' For example, if ERASED-0 and ERASED-1 already exist and
                                        ' the counter is 0, it stops at 2.
                                        SymCnt2 += 1
                                    Loop
                                    BlkTmp.Name = String.Concat("ERASED-", CStr(SymCnt2))

                                    'Purge if empty
                                    Dim OrpAry As New ObjectIdCollection
                                    OrpAry.Add(SymBts)
                                    ' Purge reduces the collection to the ids that can be purged.
                                    ' If the definition is still in it, nothing references it any
                                    ' more, so it is erased.
                                    ProDcs.Purge(OrpAry)
                                    If OrpAry.Count = 1 Then
                                        BlkTmp.Erase()
                                    End If

                                    ' Moves the counter past the name just used so the next
                                    ' exploded row starts searching above it.
                                    SymCnt2 += 1
                                End If
                            End Using

                        ' The three underlay branches all follow the same steps: create the type's
                        ' dictionary under the named-objects dictionary on first use, add a
                        ' definition keyed by the file's base name, then add a reference to it in
                        ' the target space.
                        Case ".DGN"

                            'Check if the underlay DICTIONARY entry exists
                            Dim PrcKey As String = UnderlayDefinition.GetDictionaryKey(GetType(DgnDefinition))
                            If ProDct.Contains(PrcKey) = False Then
                                Using NewDct As New DBDictionary()
                                    ProDct.SetAt(PrcKey, NewDct)
                                    ProTrn.AddNewlyCreatedDBObject(NewDct, True)
                                End Using
                            End If

                            'Add Dictionary entries for and underlay and save it
                            Dim VarDct As DBDictionary = CType(ProTrn.GetObject(ProDct.GetAt(PrcKey), OpenMode.ForWrite), DBDictionary)
                            Dim ObjId As ObjectId
                            Using ProDgn As New DgnDefinition()
                                ProDgn.SourceFileName = FulNme
                                ' SetAt returns the id of the new definition, and the reference
                                ' below points to that id.
                                ObjId = VarDct.SetAt(Path.GetFileNameWithoutExtension(FulNme), ProDgn)
                                ProTrn.AddNewlyCreatedDBObject(ProDgn, True)
                            End Using

                            'Create Underlay and parameters
                            Using Underlay As New DgnReference()
                                Underlay.DefinitionId = ObjId
                                ' Only the position is set for underlays; the scale and rotation
                                ' boxes apply only to DWG/DXF blocks.
                                Underlay.Position = XYZ2P3D(InsPnt)
                                ProBTR.AppendEntity(Underlay)
                                ProTrn.AddNewlyCreatedDBObject(Underlay, True)
                            End Using

                        ' Handles DWF and DWFX the same way as DGN, but with DWF definition and
                        ' reference types.
                        Case ".DWF", ".DWFX"

                            'Check if the underlay DICTIONARY entry exists
                            Dim PrcKey As String = UnderlayDefinition.GetDictionaryKey(GetType(DwfDefinition))
                            If ProDct.Contains(PrcKey) = False Then
                                Using NewDct As New DBDictionary()
                                    ProDct.SetAt(PrcKey, NewDct)
                                    ProTrn.AddNewlyCreatedDBObject(NewDct, True)
                                End Using
                            End If

                            'Add Dictionary entries for and underlay and save it
                            Dim VarDct As DBDictionary = CType(ProTrn.GetObject(ProDct.GetAt(PrcKey), OpenMode.ForWrite), DBDictionary)
                            Dim ObjId As ObjectId
                            Using ProDwf As New DwfDefinition()
                                ProDwf.SourceFileName = FulNme
                                ObjId = VarDct.SetAt(Path.GetFileNameWithoutExtension(FulNme), ProDwf)
                                ProTrn.AddNewlyCreatedDBObject(ProDwf, True)
                            End Using

                            'Create Underlay and parameters
                            Using Underlay As New DwfReference()
                                Underlay.DefinitionId = ObjId
                                Underlay.Position = XYZ2P3D(InsPnt)
                                ProBTR.AppendEntity(Underlay)
                                ProTrn.AddNewlyCreatedDBObject(Underlay, True)
                            End Using

                        ' Handles PDF the same way as DGN, but with PDF definition and reference
                        ' types.
                        Case ".PDF"

                            'Check if the underlay DICTIONARY entry exists
                            Dim PrcKey As String = UnderlayDefinition.GetDictionaryKey(GetType(PdfDefinition))
                            If ProDct.Contains(PrcKey) = False Then
                                Using NewDct As New DBDictionary()
                                    ProDct.SetAt(PrcKey, NewDct)
                                    ProTrn.AddNewlyCreatedDBObject(NewDct, True)
                                End Using
                            End If

                            'Add Dictionary entries for and underlay and save it
                            Dim VarDct As DBDictionary = CType(ProTrn.GetObject(ProDct.GetAt(PrcKey), OpenMode.ForWrite), DBDictionary)
                            Dim ObjId As ObjectId
                            Using ProPdf As New PdfDefinition()
                                ProPdf.SourceFileName = FulNme
                                ObjId = VarDct.SetAt(Path.GetFileNameWithoutExtension(FulNme), ProPdf)
                                ProTrn.AddNewlyCreatedDBObject(ProPdf, True)
                            End Using

                            'Create Underlay and parameters
                            Using Underlay As New PdfReference()
                                Underlay.DefinitionId = ObjId
                                Underlay.Position = XYZ2P3D(InsPnt)
                                ProBTR.AppendEntity(Underlay)
                                ProTrn.AddNewlyCreatedDBObject(Underlay, True)
                            End Using
                    End Select

                    ProgressBump(ActEdt)

                    'Zoom to the layout extents
                    If SpcNme = "Paper" Then
                        ' Makes the new layout current so ZoomAll acts on it. The starting layout
                        ' is restored after the commit.
                        If ZomLyo.Checked = True Then
                            ProLyo.CurrentLayout = DwgNme
                            ZoomAll(ActEdt)
                        End If
                    Else
                        'Change placement parameters
                        If UseArr.Checked = True Then
                            ' Example with 5 columns, width 100, height 100 and a start at (0,0):
                            ' the first five items go at X 0, 100, 200, 300 and 400. After the
                            ' fifth, the counter reaches 5, so X returns to the start and Y
                            ' becomes 100. Rows build upward, and paper-space rows never move the
                            ' point.
                            ColCnt2 += 1
                            If ColCnt2 = CInt(ColCnt.Text) Then
                                InsPnt.X = InsHor.Text
                                InsPnt.Y += CDbl(RowHgt.Text)
                                ColCnt2 = 0
                            Else
                                InsPnt.X += CDbl(ColWid.Text)
                            End If
                        End If
                    End If

                Next
                ' All rows are committed together, and the earlier layout is restored only once
                ' the changes are kept.
                ProTrn.Commit()
                If ProLyo.CurrentLayout <> ActLyo Then ProLyo.CurrentLayout = ActLyo
            End Using
            ProgressStop(ActEdt)
            ' The form closes after a run, and FormClosing then saves the settings.
            Me.Close()
        End If 'end block

    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hides the form so the user can pick in the drawing. The form is shown again whether or not a
    ''' point was picked, and a picked point fills both boxes rounded to two decimals.
    ''' </summary>
    Private Sub InsPik_Click(sender As System.Object, e As System.EventArgs) Handles InsPik.Click

        Me.Hide()
        Dim InsPnt As PointXYZ
        If PmtGetPoint("DS> Pick Insertion Point: ", Nothing, InsPnt, False, False) = True Then
            InsHor.Text = Format(CDbl(InsPnt.X), "0.00")
            InsVer.Text = Format(CDbl(InsPnt.Y), "0.00")
        End If
        Me.Show()

    End Sub

    ''' <summary>
    ''' Only the scale, rotation, explode, array and zoom settings are saved; the file list and
    ''' source layout are not.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        RegPutValue("ToolPac", ObjKey, "SclHor", SclHor.Text)
        RegPutValue("ToolPac", ObjKey, "SclVer", SclVer.Text)
        RegPutValue("ToolPac", ObjKey, "RotAng", RotAng.Text)
        RegPutValue("ToolPac", ObjKey, "InsExp", InsExp.Checked)
        RegPutValue("ToolPac", ObjKey, "UseArr", UseArr.Checked)
        RegPutValue("ToolPac", ObjKey, "ColWid", ColWid.Text)
        RegPutValue("ToolPac", ObjKey, "ColCnt", ColCnt.Text)
        RegPutValue("ToolPac", ObjKey, "RowHgt", RowHgt.Text)
        RegPutValue("ToolPac", ObjKey, "ZomLyo", ZomLyo.Checked)

    End Sub

    ''' <summary>
    ''' The last argument of each RegGetValue call is the default used when nothing has been stored
    ''' yet.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        'Get Registry Values
        SclHor.Text = CStr(RegGetValue("ToolPac", ObjKey, "SclHor", "1.0"))
        SclVer.Text = CStr(RegGetValue("ToolPac", ObjKey, "SclVer", "1.0"))
        RotAng.Text = CStr(RegGetValue("ToolPac", ObjKey, "RotAng", "0.0"))
        InsExp.Checked = CBool(RegGetValue("ToolPac", ObjKey, "InsExp", False))
        UseArr.Checked = CBool(RegGetValue("ToolPac", ObjKey, "UseArr", False))
        ColWid.Text = CStr(RegGetValue("ToolPac", ObjKey, "ColWid", "100.0"))
        ColCnt.Text = CStr(RegGetValue("ToolPac", ObjKey, "ColCnt", "5"))
        RowHgt.Text = CStr(RegGetValue("ToolPac", ObjKey, "RowHgt", "100.0"))
        ZomLyo.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ZomLyo", True))

        ' Reads the layout names inside a transaction to fill the source list, then selects Model
        ' by default.
        Using NewTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction()
            SrcLyo.Items.AddRange(LayoutList(ActEdt).ToArray)
            NewTrn.Commit()
        End Using
        SrcLyo.Text = "Model"

    End Sub

    Private Sub PrcNew_Click(sender As System.Object, e As System.EventArgs) Handles PrcNew.Click

        PrcGrd.Rows.Clear()

    End Sub

    ''' <summary>
    ''' Every selected file becomes a row with its name and folder. The space comes from the current
    ''' source layout: "Model" gives model space, and any other layout gives paper space.
    ''' </summary>
    Private Sub PrcAdd_Click(sender As System.Object, e As System.EventArgs) Handles PrcAdd.Click

        Dim DwgDlg As OpenFileDialog = New OpenFileDialog
        DwgDlg.Filter = "All Supported Formats|*.dwg;*.dxf;*.dwf;*.dwfx;*.dgn;*.pdf|AutoCAD Drawing Files (*.dwg)|*.dwg|Drawing Exchange Files (*.dxf)|*.dxf|Drawing Web Format (*.dwf)|*.dwf|Drawing WebX Format (*.dwfx)|*.dwfx|Microstation Design Files (*.dgn)|*.dgn|Portable Document Files (*.pdf)|*.pdf"
        DwgDlg.Title = "Select Files to Insert"
        DwgDlg.Multiselect = True
        If DwgDlg.ShowDialog = DialogResult.OK Then
            For Each DwgFil As String In DwgDlg.FileNames
                Dim DwgDir As String = Path.GetDirectoryName(DwgFil)
                Dim DwgNme As String = Path.GetFileName(DwgFil)
                Dim DwgSpc As String = IIf(SrcLyo.Text = "Model", "Model", "Paper")
                PrcGrd.Rows.Add(DwgSpc, DwgNme, DwgDir)
            Next
        End If

    End Sub

    ''' <summary>
    ''' One handler serves both buttons and tells them apart by the sender's control name, which is
    ''' read through late binding. Only the selected rows are changed.
    ''' </summary>
    Private Sub SpcChg_Click(sender As System.Object, e As System.EventArgs) Handles SpcMdl.Click, SpcPap.Click

        Dim SpcNme As String = ""
        Select Case sender.name
            Case "SpcMdl"
                SpcNme = "Model"
            Case "SpcPap"
                SpcNme = "Paper"
        End Select

        For RowCnt As Integer = 0 To PrcGrd.RowCount - 1
            If PrcGrd.Rows(RowCnt).Selected = True Then
                PrcGrd.Item("AddSpc", RowCnt).Value = SpcNme
            End If
        Next

    End Sub

    ''' <summary>
    ''' The column width, column count and row height fields can only be edited while array
    ''' placement is checked.
    ''' </summary>
    Private Sub UseArr_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles UseArr.CheckedChanged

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
