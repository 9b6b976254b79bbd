' Copies entities out of attached external references into the current drawing's model space,
' keeping only those that pass the xref, layer, optional object-type, boundary and elevation
' filters. On load the xref list is filled from xref block records and the layer list from
' dependent layers, all checked, and the detach option is read from the registry. Choosing a limit
' type hides the dialog to prompt for a boundary, which is stored in BndPts with BndAct set;
' Accept_Click later tests each entity's extents against it. Accept clones the passing entities,
' optionally detaches the scanned xrefs, commits and closes. IsInit keeps the limit prompts from
' running while code sets the combo box.
Imports Teigha.DatabaseServices

Partial Public Class XrefExtract
    ''' <summary>
    ''' Boundary polygon vertices from the last successful limit pick; they are only read while
    ''' BndAct is True.
    ''' </summary>
    Private BndPts() As PointXYZ
    ''' <summary>
    ''' True only after a boundary was picked successfully; Accept_Click tests extents against
    ''' BndPts only then.
    ''' </summary>
    Private BndAct As Boolean = False
    ''' <summary>
    ''' Starts True so that setting LimTyp.Text during load does not start prompts; MainForm_Load
    ''' clears it at the end, and the limit handler sets it briefly while resetting the box to
    ''' "None".
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Registry key for the detach option and the topic passed to the help call.
    ''' </summary>
    Private ObjKey As String = "XrfExtMul"

    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click

        ' Both lists need at least one checked item; otherwise a message is shown and the dialog
        ' stays open.
        If XrfLst.CheckedItems.Count > 0 Then
            If LayLst.CheckedItems.Count > 0 Then
                ' XrfBlkIdLst gathers the scanned xref block records for the optional detach, and
                ' NewObjIds gathers the entities that pass every filter.
                Dim XrfBlkIdLst As New List(Of ObjectId)
                Dim NewObjIds As New ObjectIdCollection
                Dim AcDb = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using AcTrn = AcDb.TransactionManager.StartTransaction

                    'extract selected objects from each Xref's block table
                    Dim AcBlkTbl As BlockTable = CType(AcDb.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                    For Each AcBtrId As ObjectId In AcBlkTbl
                        Dim AcBtr As BlockTableRecord = CType(AcTrn.GetObject(AcBtrId, OpenMode.ForRead), BlockTableRecord)
                        ' This is the same xref test MainForm_Load uses, so the names here match
                        ' the list items; Or evaluates both flags.
                        If Not AcBtr.IsLayout AndAlso (AcBtr.IsFromExternalReference Or AcBtr.IsFromOverlayReference) AndAlso XrfLst.CheckedItems.Contains(AcBtr.Name) Then
                            For Each AcObjId As ObjectId In AcBtr
                                Using AcObj = CType(AcTrn.GetObject(AcObjId, OpenMode.ForRead), Entity)
                                    ' Entity layers are compared with the dependent layer names
                                    ' that filled the list at load.
                                    If LayLst.CheckedItems.Contains(AcObj.Layer) Then
                                        Dim ChkPnts As Boolean = True

                                        Dim Pt01 As PointXYZ
                                        Dim Pt02 As PointXYZ
                                        ' GeometricExtents throws for objects without extents;
                                        ' block references and points then use their position as a
                                        ' zero-size box.
                                        Try
                                            Pt01 = P3D2XYZ(AcObj.GeometricExtents.MinPoint)
                                            Pt02 = P3D2XYZ(AcObj.GeometricExtents.MaxPoint)
                                        Catch ex As System.Exception
                                            If TypeOf AcObj Is BlockReference Then
                                                Dim BlkRef As BlockReference = CType(AcObj, BlockReference)
                                                Pt01 = P3D2XYZ(BlkRef.Position)
                                                Pt02 = P3D2XYZ(BlkRef.Position)
                                            ElseIf TypeOf AcObj Is DBPoint Then
                                                Dim DBPnt As DBPoint = CType(AcObj, DBPoint)
                                                Pt01 = P3D2XYZ(DBPnt.Position)
                                                Pt02 = P3D2XYZ(DBPnt.Position)
                                            Else
                                                ' Without a box the object passes only when no
                                                ' boundary or elevation limit needs one.
                                                ChkPnts = Not BndAct AndAlso Not IsValid(ElvMin.Text) AndAlso Not IsValid(ElvMax.Text)
                                            End If
                                        End Try

                                        'limit by object type
                                        If ChkPnts AndAlso ObjRes.Checked Then
                                            ChkPnts = ObjLst.CheckedItems.Contains(AcObj.GetType.Name)
                                        End If

                                        'limit by boundary
                                        If ChkPnts AndAlso BndAct Then
                                            ' Every point built from the two extent corners must
                                            ' lie inside the boundary, and a single point outside
                                            ' rejects the entity, so objects that cross the
                                            ' boundary are left out.
                                            Dim TestPts As List(Of PointXYZ) = PntBoxArrayX(Pt01, Pt02)

                                            Dim TestRes As Boolean = True
                                            For Each TestPt As PointXYZ In TestPts
                                                ' A fresh list is built from BndPts for each test
                                                ' point.
                                                If Not PntInPolyX(TestPt, New List(Of PointXYZ)(BndPts), False) Then
                                                    TestRes = False
                                                    Exit For
                                                End If
                                            Next
                                            ChkPnts = TestRes
                                        End If

                                        'limit by elevation
                                        If ChkPnts Then
                                            ' The whole box must fit the range. With ElvMin 10 and
                                            ' ElvMax 20, an entity spanning Z 5 to 15 fails
                                            ' because 5 < 10.
                                            If IsValid(ElvMin.Text) AndAlso Pt01.Z < CDbl(ElvMin.Text) Then ChkPnts = False
                                            If IsValid(ElvMax.Text) AndAlso Pt02.Z > CDbl(ElvMax.Text) Then ChkPnts = False
                                        End If

                                        If ChkPnts Then NewObjIds.Add(AcObjId)
                                    End If
                                End Using
                            Next

                            ' The xref is recorded even when none of its entities passed, so the
                            ' detach below covers every checked xref that was scanned.
                            XrfBlkIdLst.Add(AcBtr.ObjectId)

                        End If
                    Next

                    'write the selected objects into the model space table of the current dwg
                    With IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                        Dim MdlSpcId As ObjectId = CType(.BlockTableId.GetObject(OpenMode.ForRead), BlockTable).Item(BlockTableRecord.ModelSpace)
                        ' Clones the collected entities into model space.
                        ' DuplicateRecordCloning.Replace lets cloned records replace existing
                        ' records that have the same name.
                        .WblockCloneObjects(NewObjIds, MdlSpcId, New IdMapping, DuplicateRecordCloning.Replace, False)
                    End With

                    'detach the extracted xrefs from the drawing
                    If DetXrf.Checked Then
                        ' Detaching comes after cloning, so the copies are made before the xref
                        ' definitions go away.
                        For Each XrfId As ObjectId In XrfBlkIdLst
                            AcDb.DetachXref(XrfId)
                        Next
                    End If

                    AcTrn.Commit()
                End Using

                ' Closing raises FormClosing, which saves the detach setting.
                Me.Close()
            Else
                MsgBox("No Layers Selected", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("No Xrefs Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub LayAll_Click(sender As Object, e As EventArgs) Handles LayAll.Click
        For Idx As Integer = 0 To LayLst.Items.Count - 1
            LayLst.SetItemChecked(Idx, True)
        Next
    End Sub


    Private Sub LayNon_Click(sender As Object, e As EventArgs) Handles LayNon.Click
        For Idx As Integer = 0 To LayLst.Items.Count - 1
            LayLst.SetItemChecked(Idx, False)
        Next
    End Sub

    ''' <summary>
    ''' Runs only after load has finished. The dialog hides so the user can pick in the drawing and
    ''' is shown again at the end.
    ''' </summary>
    Private Sub LimTyp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LimTyp.SelectedIndexChanged

        If IsInit = False Then
        ' Clearing first drops any earlier boundary, so "None" or a failed pick leaves no limit in
        ' force.
        BndAct = False
        Me.Hide()

        Select Case LimTyp.Text

            Case "Rectangle"
                Dim StrtPt As PointXYZ
                Dim CornPt As PointXYZ

                BndAct = False
                ' Rectangle needs two picks; BndPts becomes the box points built from the two
                ' corners, and cancelling either pick leaves BndAct False.
                If AcdApp.PmtGetPoint("DS> Pick Lower Left Corner: ", CornPt, StrtPt, False, False) Then
                    If AcdApp.PmtGetCorner("DS> Pick Upper Right Corner: ", StrtPt, CornPt) Then
                        BndPts = PntBoxArrayX(StrtPt, CornPt).ToArray
                        BndAct = True
                    End If
                End If

            Case "Object"

                Dim BndObjId As Long
                Dim BndObjPt As PointXYZ
                ' The chosen object's points become the polygon, and an empty point list is
                ' reported as an invalid selection.
                If AcdApp.PmtGetObject("DS> Select Boundary Object: ", BndObjId, BndObjPt, ObjPointsStr, "") Then
                    BndPts = ObjPointsGetX(BndObjId, 0).ToArray

                    If BndPts.Length > 0 Then
                        BndAct = True
                    Else
                        MsgBox("Invalid Selection", MsgBoxStyle.Exclamation, Me.Text)
                    End If

                End If

            Case "Viewport"

                ' Viewport takes the current view window as the boundary without prompting.
                BndPts = AcdApp.CurrWindowX().ToArray
                BndAct = True

            End Select

            ' A cancelled or failed pick puts the box back to "None". IsInit is raised around that
            ' change so this handler does not prompt again.
            If BndAct = False Then
                IsInit = True
                LimTyp.Text = "None"
                IsInit = False
            End If


        ' Shows the dialog again after the Hide above.
        MyBase.Show()
        End If

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the detach checkbox so the next load restores it.
        RegPutValue("ToolPac", ObjKey, "DetXrf", DetXrf.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' Defaults to True when no value has been stored yet.
        DetXrf.Checked = CBool(RegGetValue("ToolPac", ObjKey, "DetXrf", True))

        'populate xref list
        Dim AcDb = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using AcTrn = AcDb.TransactionManager.StartTransaction

            Dim AcBlkTbl As BlockTable = CType(AcDb.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            For Each AcBtrId As ObjectId In AcBlkTbl
                With CType(AcTrn.GetObject(AcBtrId, OpenMode.ForRead), BlockTableRecord)
                    If Not .IsLayout AndAlso (.IsFromExternalReference Or .IsFromOverlayReference) Then
                        XrfLst.Items.Add(.Name, True)
                    End If
                End With
            Next

            'populate the layers list with the dependent layers
            Dim AcLayTbl As LayerTable = CType(AcDb.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
            For Each AcLayId As ObjectId In AcLayTbl
                Using AcLayRec = CType(AcTrn.GetObject(AcLayId, OpenMode.ForRead), LayerTableRecord)
                    ' Dependent layers come from xrefs and carry the "xref|layer" prefix that
                    ' XrfSel_Click matches on.
                    If AcLayRec.IsDependent Then
                        LayLst.Items.Add(AcLayRec.Name, True)
                    End If
                End Using
            Next

        End Using

        ' Called directly so ObjLst and its buttons start enabled or greyed to match ObjRes.
        ObjRes_CheckedChanged(Nothing, Nothing)
        For Idx As Integer = 0 To ObjLst.Items.Count - 1
            ObjLst.SetItemChecked(Idx, True)
        Next

        'limits
        LimTyp.Items.AddRange(New String() {"None", "Object", "Rectangle", "Viewport"})
        ' Set while IsInit is still True, so no boundary prompt runs during load.
        LimTyp.Text = "None"

        IsInit = False

    End Sub

    Private Sub ObjAll_Click(sender As System.Object, e As System.EventArgs) Handles ObjAll.Click
        For Idx As Integer = 0 To ObjLst.Items.Count - 1
            ObjLst.SetItemChecked(Idx, True)
        Next
    End Sub

    Private Sub ObjNon_Click(sender As System.Object, e As System.EventArgs) Handles ObjNon.Click
        For Idx As Integer = 0 To ObjLst.Items.Count - 1
            ObjLst.SetItemChecked(Idx, False)
        Next
    End Sub

    Private Sub ObjRes_CheckedChanged(sender As Object, e As EventArgs) Handles ObjRes.CheckedChanged
        ObjLst.Enabled = ObjRes.Checked
        ObjAll.Enabled = ObjRes.Checked
        ObjNon.Enabled = ObjRes.Checked
        ' Greys the list background while type limiting is off.
        ObjLst.BackColor = IIf(ObjRes.Checked, SystemColors.Window, Me.BackColor)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Opens help for the topic keyed by ObjKey.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub XrfSel_Click(sender As System.Object, e As System.EventArgs) Handles XrfSel.Click
        'create a selection set filtered for inserts
        'and match the selected xrefs to the list items and set checkboxes as appropriate
        Dim FltTyp(0) As Short
        Dim FltVal(0) As String
        FltTyp(0) = 0
        FltVal(0) = "INSERT"

        Dim SelSet As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Xrefs ...", FltTyp, FltVal)

        If SelSet.Count > 0 Then

            Dim AcDb = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using AcTrn = AcDb.TransactionManager.StartTransaction
                For Each XrfLng As Long In SelSet
                    ' The selection returns handles, and each one is turned into an ObjectId to
                    ' open the block reference.
                    Dim AcObjId As ObjectId = AcDb.GetObjectId(False, New Handle(XrfLng), 0)
                    Dim XrfRef As BlockReference = CType(AcTrn.GetObject(AcObjId, OpenMode.ForRead), BlockReference)
                    Dim XrfBtr As BlockTableRecord = CType(AcTrn.GetObject(XrfRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)

                    ' Plain blocks are not in XrfLst and so are ignored, and already checked xrefs
                    ' are skipped. For xref "Site", this checks it and every layer starting with
                    ' "Site|".
                    If Not XrfLst.CheckedItems.Contains(XrfBtr.Name) AndAlso XrfLst.Items.Contains(XrfBtr.Name) Then
                        Dim XrfIdx As Integer = XrfLst.Items.IndexOf(XrfBtr.Name)
                        XrfLst.SetItemChecked(XrfIdx, True)

                        For Each LayTst As String In LayLst.Items
                            If LayTst.StartsWith(XrfBtr.Name & "|") Then
                                Dim LayIdx As Integer = LayLst.Items.IndexOf(LayTst)
                                LayLst.SetItemChecked(LayIdx, True)
                            End If
                        Next

                    End If

                Next
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Checks all layers as well, so every selected xref has its layers selected.
    ''' </summary>
    Private Sub XrfAll_Click(sender As System.Object, e As System.EventArgs) Handles XrfAll.Click
        For Idx As Integer = 0 To XrfLst.Items.Count - 1
            XrfLst.SetItemChecked(Idx, True)
        Next
        For Idx As Integer = 0 To LayLst.Items.Count - 1
            LayLst.SetItemChecked(Idx, True)
        Next
    End Sub

    ''' <summary>
    ''' Unchecks all layers too, which leaves Accept refusing with "No Xrefs Selected".
    ''' </summary>
    Private Sub XrfNon_Click(sender As System.Object, e As System.EventArgs) Handles XrfNon.Click
        For Idx As Integer = 0 To XrfLst.Items.Count - 1
            XrfLst.SetItemChecked(Idx, False)
        Next
        For Idx As Integer = 0 To LayLst.Items.Count - 1
            LayLst.SetItemChecked(Idx, False)
        Next
    End Sub

End Class
