' Imports model-space entities from a list of drawing files into the active drawing's model space,
' keeping only those that pass optional object-type, layer, boundary and elevation filters. The
' toolbar handlers fill PrcGrd with file paths, LayScn fills LayLst from the layer tables of those
' files, and LimTyp prompts in the drawing for a boundary polygon that it stores in BndPts.
' Accept_Click then opens each file as a side database, tests every model-space entity against the
' filters and wblock-clones the survivors in one call per file. IsInit keeps the boundary prompt
' from firing while LimTyp is set from code.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports BrxDbMgd = Teigha.DatabaseServices
Imports BrxApp = Bricscad.ApplicationServices
Imports BrxGeo = Teigha.Geometry

Public Class DwgQuery
    ''' <summary>
    ''' Boundary polygon vertices, read by Accept_Click only while BndAct is True.
    ''' </summary>
    Private BndPts() As GenTypeDef.PointXYZ
    ''' <summary>
    ''' True only after a boundary pick succeeded; turns on the boundary test in Accept_Click.
    ''' </summary>
    Private BndAct As Boolean = False
    ''' <summary>
    ''' Starts True so that setting LimTyp.Text during Load does not start a boundary prompt; it is
    ''' raised again while the combo is reset to "None".
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Help topic key passed to ShowHelp; the Object case of LimTyp declares a local of the same
    ''' name that hides it.
    ''' </summary>
    Private ObjKey As String = "DwgQueImp"
#Region " Process Control "
    ''' <summary>
    ''' Each grid row's first cell holds a full drawing path; an empty grid only shows a message.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If PrcGrd.RowCount > 0 Then
            Dim DwgDb As Database = BrxApp.Application.DocumentManager.MdiActiveDocument.Database
            ' One transaction on the active database spans every file and is committed once after
            ' the last import, just before the form closes.
            Using DwgTrn As Transaction = DwgDb.TransactionManager.StartTransaction
                Dim BlkTbl As BlockTable = DwgDb.BlockTableId.GetObject(OpenMode.ForRead)
                ' Model space of the active drawing becomes the owner of every cloned entity.
                Dim BlkRecId As ObjectId = BlkTbl(BlockTableRecord.ModelSpace)
                For I As Integer = 0 To PrcGrd.RowCount - 1
                    Dim FilNam As String = PrcGrd.Item(0, I).Value
                    ' An empty side database with no default objects, filled by ReadDwgFile and
                    ' disposed after each file.
                    Using SrcDwg As New Database(False, False)
                        SrcDwg.ReadDwgFile(FilNam, IO.FileShare.ReadWrite, False, Nothing)
                        Using SrcTrn As Transaction = SrcDwg.TransactionManager.StartTransaction
                            Dim DbxMap As New IdMapping
                            Dim IdsCln As New ObjectIdCollection
                            Dim SrcBlkTbl As BlockTable = SrcTrn.GetObject(SrcDwg.BlockTableId, OpenMode.ForRead)
                            Dim SrcBlkRec As BlockTableRecord = SrcBlkTbl(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForRead)
                            ' Every entity starts selected, and each filter below can only turn it
                            ' off.
                            For Each ObjId As ObjectId In SrcBlkRec
                                Dim Sel As Boolean = True
                                ' The fourth argument forces entities on locked layers open too,
                                ' so they are filtered like any other.
                                Dim ObjEnt As Entity = SrcTrn.GetObject(ObjId, OpenMode.ForRead, False, True)
                                Dim PtLl As GenTypeDef.PointXYZ
                                Dim PtUr As GenTypeDef.PointXYZ
                                ' GeometricExtents throws for entities without extents; block
                                ' references and points then fall back to a zero-size box at their
                                ' position.
                                Try
                                    PtLl = GenTypeDef.P3D2XYZ(ObjEnt.GeometricExtents.MinPoint)
                                    PtUr = GenTypeDef.P3D2XYZ(ObjEnt.GeometricExtents.MaxPoint)
                                Catch ex As Exception
                                    If TypeOf ObjEnt Is BlockReference Then
                                        Dim BlkRef As BlockReference = CType(ObjEnt, BlockReference)
                                        PtLl = GenTypeDef.P3D2XYZ(BlkRef.Position)
                                        PtUr = GenTypeDef.P3D2XYZ(BlkRef.Position)
                                    ElseIf TypeOf ObjEnt Is DBPoint Then
                                        Dim DbObj As DBPoint = CType(ObjEnt, DBPoint)
                                        PtLl = GenTypeDef.P3D2XYZ(DbObj.Position)
                                        PtUr = GenTypeDef.P3D2XYZ(DbObj.Position)
                                    Else
                                        ' No extents to judge by, so any boundary or elevation filter excludes it.
                                        Sel = Not (BndAct OrElse SupExtStrings.IsValid(ElvMin.Text) OrElse SupExtStrings.IsValid(ElvMax.Text))
                                    End If
                                End Try
                                ' Type filter compares the entity's runtime class name with the
                                ' checked strings in ObjLst.
                                If Sel AndAlso ObjRes.Checked Then
                                    Sel = ObjLst.CheckedItems.Contains(ObjEnt.GetType.Name)
                                End If
                                ' Layer filter matches by layer name; since LayScn never adds "0",
                                ' entities on layer 0 are dropped whenever this filter is on.
                                If Sel AndAlso LayRes.Checked Then
                                    Sel = LayLst.CheckedItems.Contains(ObjEnt.Layer)
                                End If
                                ' The entity is kept only if every point PntBoxArrayX builds from
                                ' its two extents corners lies inside the boundary; one point
                                ' outside excludes it.
                                If Sel AndAlso BndAct Then
                                    Dim PtBox As List(Of GenTypeDef.PointXYZ) = GenMath.PntBoxArrayX(PtLl, PtUr)
                                    Dim PtTrc As Boolean = True
                                    For Each Pt As GenTypeDef.PointXYZ In PtBox
                                        ' A fresh list is built from BndPts for each tested point.
                                        If Not GenMath.PntInPolyX(Pt, New List(Of GenTypeDef.PointXYZ)(BndPts), False) Then
                                            PtTrc = False
                                            Exit For
                                        End If
                                    Next
                                    Sel = PtTrc
                                End If
                                If Sel Then
                                    ' The whole Z range must fit: extents Z from 0 to 5 with a
                                    ' minimum of "2" fails because 0 < 2. The text is converted
                                    ' implicitly to a number for the comparison.
                                    If SupExtStrings.IsValid(ElvMin.Text) AndAlso PtLl.Z < ElvMin.Text Then Sel = False
                                    If SupExtStrings.IsValid(ElvMax.Text) AndAlso PtUr.Z > ElvMax.Text Then Sel = False
                                End If
                                If Sel Then IdsCln.Add(ObjId)
                            Next
                            ' All selected ids of this file are cloned at once; Replace lets
                            ' records with matching names in the target be overwritten by the
                            ' source's. A failure is only echoed, and the loop goes on with the
                            ' next file.
                            Try
                                DwgDb.WblockCloneObjects(IdsCln, BlkRecId, DbxMap, DuplicateRecordCloning.Replace, False)
                            Catch ex As Exception
                                EchoString(ActEdt(), "DS> Error Importing One or More Objects!", True)
                            End Try
                            SrcTrn.Commit()
                        End Using
                    End Using
                Next
                DwgTrn.Commit()
            End Using
            Me.Close()
        Else
            MsgBox("Nothing to do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
#End Region
#Region " Object Types Selection "
    ''' <summary>
    ''' Checks every object type; ObjNon below clears them all the same way.
    ''' </summary>
    Private Sub ObjAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjAll.Click
        For Ptr As Integer = 0 To ObjLst.Items.Count - 1
            ObjLst.SetItemChecked(Ptr, True)
        Next
    End Sub
    Private Sub ObjNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjNon.Click
        For Ptr As Integer = 0 To ObjLst.Items.Count - 1
            ObjLst.SetItemChecked(Ptr, False)
        Next
    End Sub
#End Region
#Region " Layer Selection "

    Private Sub LayAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayAll.Click
        For Ptr As Integer = 0 To LayLst.Items.Count - 1
            LayLst.SetItemChecked(Ptr, True)
        Next
    End Sub
    Private Sub LayNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayNon.Click
        For Ptr As Integer = 0 To LayLst.Items.Count - 1
            LayLst.SetItemChecked(Ptr, False)
        Next
    End Sub
    ''' <summary>
    ''' With the restriction off, the list and its buttons are disabled and the list is painted with
    ''' the form's background.
    ''' </summary>
    Private Sub LayRes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayRes.CheckedChanged
        LayLst.Enabled = LayRes.Checked
        LayAll.Enabled = LayRes.Checked
        LayNon.Enabled = LayRes.Checked
        LayScn.Enabled = LayRes.Checked
        LayLst.BackColor = CType(IIf(LayRes.Checked, SystemColors.Window, Me.BackColor), System.Drawing.Color)
    End Sub
    ''' <summary>
    ''' Rebuilds LayLst as the union of the layer names of all listed files, skipping "0" and names
    ''' already present; new entries start checked, and the progress bar advances once per file.
    ''' </summary>
    Private Sub LayScn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayScn.Click
        Me.Cursor = Cursors.WaitCursor
        ProgressInit(ActEdt, "Evaluating Drawings", PrcGrd.RowCount)
        LayLst.Items.Clear()
        For Ptr As Integer = 0 To PrcGrd.RowCount - 1
            Dim DwgFul As String = PrcGrd.Item(0, Ptr).Value
            Using DwgDat As New Database(False, False)
                Using DwgTrn As Transaction = DwgDat.TransactionManager.StartTransaction
                    ' The file is read after the transaction is started on the still-empty side
                    ' database.
                    DwgDat.ReadDwgFile(DwgFul, IO.FileShare.ReadWrite, False, Nothing)
                    Using LayTbl As LayerTable = CType(DwgDat.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                        For Each LayId As ObjectId In LayTbl
                            Using LayRcd As LayerTableRecord = CType(DwgTrn.GetObject(LayId, OpenMode.ForRead), LayerTableRecord)
                                If LayRcd.Name <> "0" AndAlso Not LayLst.Items.Contains(LayRcd.Name) Then LayLst.Items.Add(LayRcd.Name, True)
                            End Using
                        Next
                    End Using
                End Using
            End Using
            ProgressBump(ActEdt)
        Next
        ProgressStop(ActEdt)
        ' Sorting is switched on only after filling, so the final list comes out alphabetical.
        LayLst.Sorted = True
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region " Boundary Limits "
    ''' <summary>
    ''' Ignored while IsInit is set; otherwise it clears any earlier boundary and hides the form so
    ''' the user can pick in the drawing.
    ''' </summary>
    Private Sub LimTyp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimTyp.SelectedIndexChanged
        If Not IsInit Then
            BndAct = False
            Me.Hide()
            ' "None" matches no case, so choosing it just leaves the boundary off.
            Select Case LimTyp.Text
                Case "Rectangle"
                    BndAct = False
                    Dim PtBas As GenTypeDef.PointXYZ = Nothing
                    Dim PtCrn As GenTypeDef.PointXYZ = Nothing
                    ' The boundary box is built from the two picked corners, and it becomes active
                    ' only when both picks succeed.
                    If PmtGetPoint("DS> Pick Lower Left Corner: ", PtBas, PtCrn, False, False) Then
                        If PmtGetCorner("DS> Pick Upper Right Corner: ", PtCrn, PtBas) Then
                            BndPts = GenMath.PntBoxArrayX(PtCrn, PtBas).ToArray
                            BndAct = True
                        End If
                    End If
                Case "Object"
                    Dim ObjPmt As String = "DS> Select Boundary Object: "
                    Dim ObjAtr As String = GenOther.ObjPointsStr()
                    Dim ObjKey As String = ""
                    Dim ObjEnt As Long = 0
                    Dim ObjPik As GenTypeDef.PointXYZ = Nothing
                    If PmtGetObject(ObjPmt, ObjEnt, ObjPik, ObjAtr, ObjKey) Then
                        ' The picked object's vertices become the boundary; an empty result is
                        ' rejected as an invalid selection.
                        BndPts = GenOther.ObjPointsGetX(ObjEnt, 0D).ToArray
                        If BndPts.Length > 0 Then
                            BndAct = True
                        Else
                            MsgBox("Invalid Selection", MsgBoxStyle.Exclamation, Me.Text)
                        End If
                    End If
                Case "Viewport"
                    ' The current view window is taken as the boundary without any prompt, so this
                    ' case always succeeds.
                    BndPts = CurrWindowX().ToArray
                    BndAct = True
            End Select
            ' On a cancelled or invalid pick the combo goes back to "None", with IsInit raised so
            ' this assignment does not re-enter the handler.
            If Not BndAct Then
                IsInit = True
                LimTyp.Text = "None"
                IsInit = False
            End If
            Me.Show()
        End If
    End Sub
#End Region
#Region " Universals "
    ''' <summary>
    ''' Checks every object type, syncs the enabled state of both restriction groups by calling
    ''' their handlers directly, and fills LimTyp; IsInit is cleared last so that setting "None"
    ''' prompts nothing.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        For PrvInd As Int16 = 0 To CType(ObjLst.Items.Count - 1, Int16)
            ObjLst.SetItemChecked(PrvInd, True)
        Next
        LayRes_CheckedChanged(Nothing, Nothing)
        ObjRes_CheckedChanged(Nothing, Nothing)
        LimTyp.Items.AddRange(New String() {"None", "Object", "Rectangle", "Viewport"})
        LimTyp.Text = "None"
        IsInit = False
    End Sub
    ''' <summary>
    ''' Same enabling and colouring rule as LayRes, for the object-type list.
    ''' </summary>
    Private Sub ObjRes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjRes.CheckedChanged
        ObjLst.Enabled = ObjRes.Checked
        ObjAll.Enabled = ObjRes.Checked
        ObjNon.Enabled = ObjRes.Checked
        ObjLst.BackColor = CType(IIf(ObjRes.Checked, SystemColors.Window, Me.BackColor), System.Drawing.Color)
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Adds each chosen file as a new row; paths already in the grid are not checked for, so a file
    ''' can appear and be imported twice.
    ''' </summary>
    Private Sub TbrAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrAdd.Click
        Using Dlg As New Windows.Forms.OpenFileDialog
        Dlg.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        Dlg.Title = "Select Drawings to Process"
        Dlg.Multiselect = True
        If Dlg.ShowDialog = DialogResult.OK Then
            For Each FilNam As String In Dlg.FileNames
                PrcGrd.Rows.Add(New Object() {FilNam})
            Next
        End If
        End Using
    End Sub
    ''' <summary>
    ''' RowDelete, MoveRowsDown and MoveRowsUp act on the grid rows; row order is the order in which
    ''' files are imported.
    ''' </summary>
    Private Sub TbrDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrDel.Click
        RowDelete(PrcGrd)
    End Sub
    Private Sub TbrMdn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrMdn.Click
        MoveRowsDown(PrcGrd)
    End Sub
    Private Sub TbrMup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrMup.Click
        MoveRowsUp(PrcGrd)
    End Sub
    ''' <summary>
    ''' Empties the file list, after which Accept only reports there is nothing to do.
    ''' </summary>
    Private Sub TbrNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrNew.Click
        PrcGrd.Rows.Clear()
    End Sub
#End Region
End Class
