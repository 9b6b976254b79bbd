' Imports entities from the model space of each drawing listed in PrcGrd into the model space of
' the active drawing. Entities can be filtered by type, by layer, by a boundary polygon and by
' elevation limits. The toolbar handlers manage the list of file paths. LayScn fills the layer
' list from the listed drawings. LimTyp builds BndPts and sets BndAct, which Accept_Click reads
' when it filters each file's entities and clones the ones that pass. IsInit stops boundary
' prompting while the form loads and while the boundary type is being reset.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
Partial Public Class DwgQuery
    '
    '  --------------------------------------------------------
    '  form variables
    '  --------------------------------------------------------
    '
    Private BndPts() As GenTypeDef.PointXYZ
    ''' <summary>
    ''' True only after a boundary pick has filled BndPts; Accept_Click applies the polygon test
    ''' only when this is set.
    ''' </summary>
    Private BndAct As Boolean = False
    ''' <summary>
    ''' Starts True so that selecting "None" during MainForm_Load does not trigger a boundary
    ''' prompt; it is cleared at the end of the load and set again briefly when LimTyp is reset.
    ''' </summary>
    Private IsInit As Boolean = True
    '
    Private ObjKey As String = "DwgQueImp"
    '
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' With no drawings listed there is nothing to import, so the form stays open.
        If Not Me.PrcGrd.RowCount > 0 Then
            MsgBox("Nothing to do!", MsgBoxStyle.Exclamation, Text)
            '
        Else
            ' The active document's database is the destination, and its model space record is the
            ' target owner for every clone.
            Dim TmpDbs As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TmpTrn As Transaction = TmpDbs.TransactionManager.StartTransaction
                Dim TmpBtr As Teigha.DatabaseServices.ObjectId = DirectCast(TmpDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace)
                For J As Integer = 0 To Me.PrcGrd.RowCount - 1
                    Dim ImpFil As String = CStr(PrcGrd.Item(0, J).Value)
                    ' Each listed file is read into its own side database, which is disposed after
                    ' its entities are cloned. FileShare.ReadWrite lets the file be read even
                    ' while another program has it open.
                    Using ImpDbs As Database = New Database(False, False)
                        ImpDbs.ReadDwgFile(ImpFil, System.IO.FileShare.ReadWrite, False, Nothing)
                        Using ImpTrn As Transaction = ImpDbs.TransactionManager.StartTransaction
                            ' Receives the source-to-destination id pairs produced by
                            ' WblockCloneObjects.
                            Dim IdcMap As IdMapping = New IdMapping
                            Dim IdcCln As ObjectIdCollection = New ObjectIdCollection
                            Dim ObjBtr As Teigha.DatabaseServices.BlockTableRecord = DirectCast(DirectCast(ImpTrn.GetObject(ImpDbs.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForRead), BlockTableRecord)
                            '
                            For Each ObjId As Teigha.DatabaseServices.ObjectId In ObjBtr
                                Dim IncObj As Boolean = True
                                ' Erased entities are not opened, but entities on locked layers
                                ' are (the last argument forces the open), so locked layers do not
                                ' hide entities from the import.
                                Dim TmpObj As Entity = DirectCast(ImpTrn.GetObject(ObjId, OpenMode.ForRead, False, True), Entity)
                                Dim LowExt, UppExt As GenTypeDef.PointXYZ
                                ' GeometricExtents throws for entities whose extents cannot be
                                ' computed, so block references and points fall back to their
                                ' position as a zero-size box.
                                Try
                                    LowExt = GenTypeDef.P3D2XYZ(TmpObj.GeometricExtents.MinPoint)
                                    UppExt = GenTypeDef.P3D2XYZ(TmpObj.GeometricExtents.MaxPoint)
                                Catch TmpExc As System.Exception
                                    If TypeOf TmpObj Is BlockReference Then
                                        Dim TmpBlk = CType(TmpObj, BlockReference)
                                        LowExt = GenTypeDef.P3D2XYZ(TmpBlk.Position)
                                        UppExt = GenTypeDef.P3D2XYZ(TmpBlk.Position)
                                    ElseIf TypeOf TmpObj Is DBPoint Then
                                        Dim TmpDbp = CType(TmpObj, DBPoint)
                                        LowExt = GenTypeDef.P3D2XYZ(TmpDbp.Position)
                                        UppExt = GenTypeDef.P3D2XYZ(TmpDbp.Position)
                                    Else
                                        ' With no extents the entity cannot be placed, so it is kept
                                        ' only when no boundary or elevation limit is set.
                                        IncObj = Not (Me.BndAct OrElse SupExtStrings.IsValid(Me.ElvMin.Text) OrElse SupExtStrings.IsValid(Me.ElvMax.Text))
                                    End If
                                End Try
                                '
                                If IncObj AndAlso Me.ObjRes.Checked Then
                                    ' Matches on the .NET class name, so a line entity is compared
                                    ' as "Line" against the checked items in ObjLst.
                                    IncObj = Me.ObjLst.CheckedItems.Contains(TmpObj.GetType.Name)
                                End If
                                '
                                If IncObj AndAlso Me.LayRes.Checked Then
                                    ' Layer names are compared exactly against the checked entries
                                    ' filled by LayScn_Click.
                                    IncObj = Me.LayLst.CheckedItems.Contains(TmpObj.Layer)
                                End If
                                '
                                If IncObj AndAlso Me.BndAct Then
                                    ' Every point produced from the entity's extents box must lie
                                    ' inside the boundary, so an entity crossing or outside the
                                    ' boundary is dropped.
                                    Dim TmpBox = GenMath.PntBoxArrayX(LowExt, UppExt)
                                    Dim AllIn As Boolean = True
                                    For Each TmpPnt As GenTypeDef.PointXYZ In TmpBox
                                        ' A new list is built from BndPts for each tested point.
                                        If Not GenMath.PntInPolyX(TmpPnt, New List(Of GenTypeDef.PointXYZ)(Me.BndPts), False) Then
                                            AllIn = False
                                            Exit For
                                        End If
                                    Next
                                    IncObj = AllIn
                                End If
                                '
                                If IncObj Then
                                    ' Blank limits are skipped. For example, with ElvMin set to
                                    ' 10, an entity spanning Z 5 to 20 is dropped because its
                                    ' lower Z of 5 is below the minimum.
                                    If SupExtStrings.IsValid(Me.ElvMin.Text) AndAlso LowExt.Z < CDbl(Me.ElvMin.Text) Then IncObj = False
                                    If SupExtStrings.IsValid(Me.ElvMax.Text) AndAlso UppExt.Z > CDbl(Me.ElvMax.Text) Then IncObj = False
                                End If
                                '
                                If IncObj Then IdcCln.Add(ObjId)
                            Next
                            Try
                                ' Copies the collected entities into the active model space. With
                                ' DuplicateRecordCloning.Replace, referenced records that have the
                                ' same name in the destination are replaced by the imported ones.
                                ' A failure is echoed, and processing continues with the next
                                ' file.
                                TmpDbs.WblockCloneObjects(IdcCln, TmpBtr, IdcMap, DuplicateRecordCloning.Replace, False)
                            Catch Except As System.Exception
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Importing One or More Objects!", True)
                            End Try
                            ImpTrn.Commit()
                        End Using
                    End Using
                Next
                ' The destination transaction is committed only after every listed file has been
                ' processed.
                TmpTrn.Commit()
            End Using
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub LayAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayAll.Click
        ' Checks every layer entry.
        For I As Integer = 0 To Me.LayLst.Items.Count - 1 : Me.LayLst.SetItemChecked(I, True) : Next
    End Sub
    Private Sub LayNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayNon.Click
        ' Unchecks every layer entry.
        For I As Integer = 0 To Me.LayLst.Items.Count - 1 : Me.LayLst.SetItemChecked(I, False) : Next
    End Sub
    Private Sub LayRes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayRes.CheckedChanged
        ' The layer list and its buttons are usable only while layer restriction is on; the
        ' disabled list takes the form's background colour.
        Me.LayLst.Enabled = Me.LayRes.Checked
        Me.LayAll.Enabled = Me.LayRes.Checked
        Me.LayNon.Enabled = Me.LayRes.Checked
        Me.LayScn.Enabled = Me.LayRes.Checked
        Me.LayLst.BackColor = CType(IIf(Me.LayRes.Checked, System.Drawing.SystemColors.Window, BackColor), System.Drawing.Color)
    End Sub
    Private Sub LayScn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayScn.Click
        ' Rebuilds the layer list from scratch by reading each listed drawing's layer table, with
        ' one progress step per file.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating Drawings", Me.PrcGrd.RowCount)
        Me.LayLst.Items.Clear()
        For I As Integer = 0 To Me.PrcGrd.RowCount - 1
            Dim ImpFil As String = CStr(PrcGrd.Rows(I).Cells(0).Value)
            Using ImpDbs As Database = New Database(False, False)
                Using ImpTrn As Transaction = ImpDbs.TransactionManager.StartTransaction
                    ImpDbs.ReadDwgFile(ImpFil, System.IO.FileShare.ReadWrite, False, Nothing)
                    ' The layer table is opened through its ObjectId while the side transaction is
                    ' active, so it is read within that transaction.
                    Using TmpLtt As LayerTable = CType(ImpDbs.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                        For Each LttId As Teigha.DatabaseServices.ObjectId In TmpLtt
                            Using TmpLyr As LayerTableRecord = CType(ImpTrn.GetObject(LttId, OpenMode.ForRead), LayerTableRecord)
                                ' Layer "0" is left out, and a name found in several drawings is
                                ' added once. New entries start checked.
                                If Not TmpLyr.Name = "0" AndAlso Not Me.LayLst.Items.Contains(TmpLyr.Name) Then Me.LayLst.Items.Add(TmpLyr.Name, True)
                            End Using
                        Next
                    End Using
                End Using
            End Using
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        ' Sorting is switched on after all entries are added, so the list appears alphabetical.
        Me.LayLst.Sorted = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    '
    Private Sub LimTyp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimTyp.SelectedIndexChanged
        ' Any new selection first clears the existing boundary. The form is hidden so the user can
        ' pick in the drawing.
        If Not Me.IsInit Then
            Me.BndAct = False
            Me.Hide()
            Select Case Me.LimTyp.Text
                Case "Rectangle"
                    Me.BndAct = False
                    Dim LowPnt, UppPnt As GenTypeDef.PointXYZ
                    If AcdApp.PmtGetPoint("DS> Pick Lower Left Corner: ", UppPnt, LowPnt, False, False) Then
                        If AcdApp.PmtGetCorner("DS> Pick Upper Right Corner: ", LowPnt, UppPnt) Then
                            ' The two picked corners are expanded into the points of a rectangle
                            ' that serve as the boundary polygon.
                            Me.BndPts = GenMath.PntBoxArrayX(LowPnt, UppPnt).ToArray
                            Me.BndAct = True
                        End If
                    End If
                    '
                Case "Object"
                    Dim ObjId As Long
                    If AcdApp.PmtGetObject("DS> Select Boundary Object: ", ObjId, Nothing, GenOther.ObjPointsStr, "") Then
                        '
                        Me.BndPts = GenOther.ObjPointsGetX(ObjId, 0).ToArray
                        If Me.BndPts.Length > 0 Then
                            Me.BndAct = True
                        Else
                            MsgBox("Invalid Selection", MsgBoxStyle.Exclamation, Text)
                        End If
                    End If
                    '
                Case "Viewport"
                    ' The current view window becomes the boundary.
                    Me.BndPts = AcdApp.CurrWindowX.ToArray
                    Me.BndAct = True
            End Select
            ' When no boundary was obtained (the pick was cancelled, the selection was invalid, or
            ' "None" was chosen), the text is set back to "None". IsInit is raised around that
            ' change so this handler does not prompt again.
            If Not Me.BndAct Then
                Me.IsInit = True
                Me.LimTyp.Text = "None"
                Me.IsInit = False
            End If
            Me.Show()
        End If
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' All entity types start checked. The two CheckedChanged handlers are then called directly
        ' so that the enabled states and colours match the initial checkbox values.
        For I As Short = 0 To Me.ObjLst.Items.Count - 1 : Me.ObjLst.SetItemChecked(I, True) : Next
        LayRes_CheckedChanged(Nothing, Nothing)
        ObjRes_CheckedChanged(Nothing, Nothing)
        Me.LimTyp.Items.AddRange(New String() {"None", "Object", "Rectangle", "Viewport"})
        ' Set while IsInit is still True, so the change event does not start a pick.
        Me.LimTyp.Text = "None"
        Me.IsInit = False
    End Sub
    Private Sub ObjAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjAll.Click
        For I As Integer = 0 To Me.ObjLst.Items.Count - 1 : Me.ObjLst.SetItemChecked(I, True) : Next
    End Sub
    Private Sub ObjNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjNon.Click
        For I As Integer = 0 To Me.ObjLst.Items.Count - 1 : Me.ObjLst.SetItemChecked(I, False) : Next
    End Sub
    Private Sub ObjRes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjRes.CheckedChanged
        Me.ObjLst.Enabled = Me.ObjRes.Checked
        Me.ObjAll.Enabled = Me.ObjRes.Checked
        Me.ObjNon.Enabled = Me.ObjRes.Checked
        Me.ObjLst.BackColor = CType(IIf(Me.ObjRes.Checked, System.Drawing.SystemColors.Window, BackColor), System.Drawing.Color)
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens the help topic keyed by ObjKey.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub TbrAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrAdd.Click
        ' Each selected file path becomes one grid row in column 0; a path already in the grid is
        ' not filtered out.
        Using OpnFil As New System.Windows.Forms.OpenFileDialog
        OpnFil.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        OpnFil.Title = "Select Drawings to Process"
        OpnFil.Multiselect = True
        If OpnFil.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            For Each ImpTxt As String In OpnFil.FileNames
                Me.PrcGrd.Rows.Add(New Object() {ImpTxt})
            Next
        End If
        End Using
    End Sub
    Private Sub TbrDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrDel.Click
        ' Removes the selected grid rows.
        SupExtDataGrid.RowDelete(Me.PrcGrd)
    End Sub
    Private Sub TbrMdn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrMdn.Click
        ' Moves the selected rows down one place.
        SupExtDataGrid.MoveRowsDown(Me.PrcGrd)
    End Sub
    Private Sub TbrMup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrMup.Click
        ' Moves the selected rows up one place.
        SupExtDataGrid.MoveRowsUp(Me.PrcGrd)
    End Sub
    Private Sub TbrNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrNew.Click
        ' Empties the drawing list; the layer list is left as it is until the next scan.
        PrcGrd.Rows.Clear()
    End Sub
End Class
