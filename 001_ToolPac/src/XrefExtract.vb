' Copies chosen entities out of attached external references into model space of the active
' drawing. The user picks which xrefs and which dependent layers to take. The copy can be narrowed
' by entity type, by a boundary and by an elevation range. MainForm_Load fills the lists and
' clears IsInit only after LimTyp is set to "None", so the setup makes no boundary prompts.
' LimTyp_SelectedIndexChanged stores a boundary in BndPts and sets BndAct, and Accept_Click reads
' both when it filters. Accept_Click clones, places and optionally detaches everything inside one
' transaction, and the detach choice is kept in the registry under ObjKey.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

''' <summary>
''' Ask for an Xref to Extract to Main Drawing
''' </summary>
Partial Public Class XrefExtract
  ''' <summary>
  ''' Boundary polygon vertices, read only while BndAct is True; they are replaced each time a new
  ''' limit is picked.
  ''' </summary>
  Private BndPts As PointXYZ()
  Private BndAct As Boolean = False
  ''' <summary>
  ''' While True the LimTyp handler does nothing, so setting LimTyp.Text from code gives no prompts;
  ''' it starts True for the Load sequence.
  ''' </summary>
  Private IsInit As Boolean = True
  ''' <summary>
  ''' Serves both as the registry subkey for saved options and as the help topic passed to ShowHelp.
  ''' </summary>
  Private ObjKey As String = "XrfExtMul"

  ''' <summary>
  ''' Both lists need at least one checked item, otherwise a warning is shown and the form stays
  ''' open.
  ''' </summary>
  Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
    If XrfLst.CheckedItems.Count > 0 Then
      If LayLst.CheckedItems.Count > 0 Then
        Dim MinPt As PointXYZ, MaxPt As PointXYZ
        Dim RetLst As New List(Of ObjectId)
        Dim ObjIdX As New ObjectIdCollection
        Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tx As Transaction = Db.TransactionManager.StartTransaction
          Dim BlkTbl As BlockTable = Db.BlockTableId.GetObject(OpenMode.ForRead)
          ' Only block records that are xref or overlay definitions and whose name is checked in
          ' XrfLst are scanned.
          For Each BlkId As ObjectId In BlkTbl
            Dim BlkRcd As BlockTableRecord = Tx.GetObject(BlkId, OpenMode.ForRead)
            If Not BlkRcd.IsLayout AndAlso (BlkRcd.IsFromExternalReference Or BlkRcd.IsFromOverlayReference) AndAlso
              XrfLst.CheckedItems.Contains(BlkRcd.Name) Then
              For Each ObjId As ObjectId In BlkRcd
                Using Ent As Entity = Tx.GetObject(ObjId, OpenMode.ForRead)
                  ' Entities on unchecked layers are skipped entirely and are never tested against
                  ' the other limits.
                  If LayLst.CheckedItems.Contains(Ent.Layer) Then
                    Dim ChkFlg As Boolean = True
                    ' GeometricExtents throws for entities without extents, so the catch falls
                    ' back to a single insertion point for references and points.
                    Try
                      MinPt = Ent.GeometricExtents.MinPoint.P3D2XYZ
                      With Ent.GeometricExtents
                        MaxPt = .MaxPoint.P3D2XYZ
                      End With
                    Catch ex As Exception
                      Dim EntRef As BlockReference
                      Dim EntPnt As DBPoint
                      If TypeOf Ent Is BlockReference Then
                        EntRef = Ent
                        MinPt = EntRef.Position.P3D2XYZ
                        MaxPt = EntRef.Position.P3D2XYZ
                      ElseIf TypeOf Ent Is DBPoint Then
                        EntPnt = Ent
                        MinPt = EntPnt.Position.P3D2XYZ
                        MaxPt = EntPnt.Position.P3D2XYZ
                      Else
                        ' Any other object without extents has no box, so it passes only when no
                        ' boundary or elevation limit needs one.
                        ChkFlg = Not BndAct AndAlso Not ElvMin.Text.IsValid AndAlso Not ElvMax.Text.IsValid
                      End If
                    End Try
                    ' The type filter compares the runtime class name, for example "Line", against
                    ' the checked ObjLst entries.
                    If ChkFlg AndAlso ObjRes.Checked Then
                      ChkFlg = ObjLst.CheckedItems.Contains(Ent.GetType.Name)
                    End If
                    ' Every test point built from the extents must lie inside BndPts; a single
                    ' outside point rejects the entity and stops the loop.
                    If ChkFlg AndAlso BndAct Then
                      Dim TstLst As List(Of PointXYZ) = PntBoxArrayX(MinPt, MaxPt)
                      Dim RetVal As Boolean = True
                      For Each TstPtX As PointXYZ In TstLst
                        If Not PntInPolyX(TstPtX, New List(Of PointXYZ)(BndPts), False) Then
                          RetVal = False
                          Exit For
                        End If
                      Next
                      ChkFlg = RetVal
                    End If
                    If ChkFlg Then
                      ' For example, with ElvMin "10" and ElvMax "50", an entity spanning Z 5 to
                      ' 20 fails on its minimum and is not copied.
                      If ElvMin.Text.IsValid AndAlso MinPt.Z < CDbl(ElvMin.Text) Then ChkFlg = False
                      If ElvMax.Text.IsValid AndAlso MaxPt.Z > CDbl(ElvMax.Text) Then ChkFlg = False
                    End If
                    If ChkFlg Then
                      ObjIdX.Add(ObjId)
                    End If
                  End If
                End Using
              Next
              ' The xref record is queued for detaching even when none of its entities passed the
              ' filters.
              RetLst.Add(BlkRcd.ObjectId)
            End If
          Next
          Dim CurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
          Dim CurTbl As BlockTable = CurDb.BlockTableId.GetObject(OpenMode.ForRead)
          With CurDb
            Dim BlkId As ObjectId = CurTbl.Item(BlockTableRecord.ModelSpace)
            Dim IdMap As New IdMapping
            ' Replace lets duplicate named records such as layers overwrite same-named ones
            ' already in the target. The map records each source id against its copy.
            .WblockCloneObjects(ObjIdX, BlkId, IdMap, DuplicateRecordCloning.Replace, False)
            ' Each copy takes the transform of its xref's (first) insert, so it lands where the xref showed it.
            For Each IdPar As IdPair In IdMap
              ' IdMap also holds pairs for records cloned along with the entities, so only keys
              ' from ObjIdX are transformed.
              If ObjIdX.Contains(IdPar.Key) Then
                Dim XrfRcd As BlockTableRecord = Tx.GetObject(Tx.GetObject(IdPar.Key, OpenMode.ForRead).OwnerId, OpenMode.ForRead)
                ' With directOnly True only direct inserts count; when the xref has no insert the
                ' copy keeps its definition coordinates.
                For Each RefId As ObjectId In XrfRcd.GetBlockReferenceIds(True, False)
                  CType(Tx.GetObject(IdPar.Value, OpenMode.ForWrite), Entity).TransformBy(CType(Tx.GetObject(RefId, OpenMode.ForRead), BlockReference).BlockTransform)
                  Exit For
                Next
              End If
            Next
          End With
          ' Detaching happens after cloning and before the commit, so the copies and the detach
          ' are saved together.
          If DetXrf.Checked Then
            For Each Id As ObjectId In RetLst
              Db.DetachXref(Id)
            Next
          End If
          Tx.Commit()
        End Using
        ' The form closes only after a successful commit; a warning leaves it open for correction.
        Close()
      Else
        MsgBox("No Layers Selected", vbOKOnly + vbExclamation, Text)
      End If
    Else
      MsgBox("No Xrefs Selected", vbOKOnly + vbExclamation, Text)
    End If
  End Sub
  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
    Close()
  End Sub
  Private Sub LayAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LayAll.Click
    For Idx As Integer = 0 To LayLst.Items.Count - 1
      LayLst.SetItemChecked(Idx, True)
    Next
  End Sub
  Private Sub LayNon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LayNon.Click
    For Idx As Integer = 0 To LayLst.Items.Count - 1
      LayLst.SetItemChecked(Idx, False)
    Next
  End Sub
  ''' <summary>
  ''' The form hides so the user can pick in the drawing, and BndAct is cleared first so a cancelled
  ''' pick leaves no stale boundary.
  ''' </summary>
  Private Sub LimTyp_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LimTyp.SelectedIndexChanged
    If Not IsInit Then
      BndAct = False
      Hide()
      Select Case LimTyp.Text
        Case "Rectangle"
          BndAct = False
          Dim Pt1 As PointXYZ, Pt2 As PointXYZ
          If PmtGetPoint("GALRALIX> Pick Lower Left Corner: ", Pt2, Pt1, False, False) Then
            If PmtGetCorner("GALRALIX> Pick Upper Right Corner: ", Pt1, Pt2) Then
              ' The two picked corners become a box polygon through PntBoxArrayX.
              BndPts = PntBoxArrayX(Pt1, Pt2).ToArray
              BndAct = True
            End If
          End If
        Case "Object"
          Dim ObjId As Long
          Dim PtPck As PointXYZ
          Dim ObjStr As String = "GALRALIX> Select Boundary Object: "
          Dim PtsStr As String = ObjPointsStr()
          Dim KeyStr As String = ""
          If PmtGetObject(ObjStr, ObjId, PtPck, PtsStr, KeyStr) Then
            ' An object that yields no points counts as an invalid boundary rather than an empty
            ' one.
            BndPts = ObjPointsGetX(ObjId, 0).ToArray
            If BndPts.Length > 0 Then
              BndAct = True
            Else
              MsgBox("Invalid Selection", vbOKOnly + vbExclamation, Text)
            End If
          End If
        Case "Viewport"
          ' Takes the current view window as the boundary, with no prompt.
          BndPts = CurrWindowX.ToArray
          BndAct = True
      End Select
      ' On "None", a cancel or a failed pick, the text goes back to "None" under IsInit so this
      ' handler returns at once instead of prompting again.
      If Not BndAct Then
        IsInit = True
        LimTyp.Text = "None"
        IsInit = False
      End If
      Show()
    End If
  End Sub
  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
    ' Runs on every close, including Cancel, so the checkbox state is always remembered.
    RegPutValue("ToolPac", ObjKey, "DetXrf", DetXrf.Checked)
  End Sub
  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    ' Defaults to detaching when no value has been stored yet.
    DetXrf.Checked = RegGetValue("ToolPac", ObjKey, "DetXrf", True)
    Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
    Using Tx As Transaction = Db.TransactionManager.StartTransaction
      Dim BlkTbl As BlockTable = Db.BlockTableId.GetObject(OpenMode.ForRead)
      For Each BlkId As ObjectId In BlkTbl
        Dim BlkRcd As BlockTableRecord = Tx.GetObject(BlkId, OpenMode.ForRead)
        If Not BlkRcd.IsLayout AndAlso (BlkRcd.IsFromExternalReference Or BlkRcd.IsFromOverlayReference) Then
          XrfLst.Items.Add(BlkRcd.Name, True)
        End If
      Next
      Dim LayTbl As LayerTable = Db.LayerTableId.GetObject(OpenMode.ForRead)
      For Each LayId As ObjectId In LayTbl
        Using LayRcd As LayerTableRecord = Tx.GetObject(LayId, OpenMode.ForRead)
          ' Only dependent layers are listed; their names carry the "xref|" prefix that
          ' XrfSel_Click matches on.
          If LayRcd.IsDependent Then
            LayLst.Items.Add(LayRcd.Name, True)
          End If
        End Using
      Next
    End Using
    ' Called directly to sync the enabled state and colour of the type controls with the initial
    ' ObjRes value.
    ObjRes_CheckedChanged(Nothing, Nothing)
    For Idx As Integer = 0 To ObjLst.Items.Count - 1
      ObjLst.SetItemChecked(Idx, True)
    Next
    ' IsInit is cleared only after "None" is set, which keeps that assignment from starting a
    ' boundary prompt.
    With LimTyp.Items
      .AddRange({"None", "Object", "Rectangle", "Viewport"})
      LimTyp.Text = "None"
      IsInit = False
    End With
  End Sub
  Private Sub ObjAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ObjAll.Click
    For Idx As Integer = 0 To ObjLst.Items.Count - 1
      ObjLst.SetItemChecked(Idx, True)
    Next
  End Sub
  Private Sub ObjNon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ObjNon.Click
    For Idx As Integer = 0 To ObjLst.Items.Count - 1
      ObjLst.SetItemChecked(Idx, False)
    Next
  End Sub
  Private Sub ObjRes_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ObjRes.CheckedChanged
    ObjLst.Enabled = ObjRes.Checked
    ObjAll.Enabled = ObjRes.Checked
    ObjNon.Enabled = ObjRes.Checked
    ' When the filter is off, the list background takes the form colour so it looks inactive.
    ObjLst.BackColor = IIf(ObjRes.Checked, Drawing.SystemColors.Window, BackColor)
  End Sub
  Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
    ActEdt.ShowHelp(ObjKey)
  End Sub
  Private Sub XrfSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles XrfSel.Click
    ' DXF group code 0 with "INSERT" limits the selection to block references.
    Dim KeyVal1(0) As Short, KeyVal2(0) As String
    KeyVal1(0) = 0 : KeyVal2(0) = "INSERT"
    Dim RetLst As List(Of Long) = PmtGetSelection("GALRALIX> Select Xrefs ...", KeyVal1, KeyVal2)
    If RetLst.Count > 0 Then
      Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
      Using Tx As Transaction = Db.TransactionManager.StartTransaction
        For Each ObjId As Long In RetLst
          ' Each returned Long is used as a handle and turned back into an ObjectId.
          Dim ObjRef As BlockReference = Tx.GetObject(Db.GetObjectId(False, New Handle(ObjId), 0), OpenMode.ForRead)
          Dim BlkRcd As BlockTableRecord = Tx.GetObject(ObjRef.BlockTableRecord, OpenMode.ForRead)
          ' Only listed xrefs not yet checked are handled, so plain block inserts are ignored;
          ' checking one also checks each layer whose name begins with its name and "|".
          If Not XrfLst.CheckedItems.Contains(BlkRcd.Name) AndAlso XrfLst.Items.Contains(BlkRcd.Name) Then
            Dim Idx1 As Integer = XrfLst.Items.IndexOf(BlkRcd.Name)
            XrfLst.SetItemChecked(Idx1, True)
            For Each ItmStr As String In LayLst.Items
              If ItmStr.StartsWith(BlkRcd.Name & "|") Then
                Dim Idx2 As Integer = LayLst.Items.IndexOf(ItmStr)
                LayLst.SetItemChecked(Idx2, True)
              End If
            Next
          End If
        Next
      End Using
    End If
  End Sub
  ''' <summary>
  ''' Checking every xref also checks every dependent layer, so Accept has layers to match.
  ''' </summary>
  Private Sub XrfAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles XrfAll.Click
    For Idx1 As Integer = 0 To XrfLst.Items.Count - 1
      XrfLst.SetItemChecked(Idx1, True)
    Next
    For Idx2 As Integer = 0 To LayLst.Items.Count - 1
      LayLst.SetItemChecked(Idx2, True)
    Next
  End Sub
  ''' <summary>
  ''' Clears both lists, and Accept then refuses to run until something is checked again.
  ''' </summary>
  Private Sub XrfNon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles XrfNon.Click
    For Idx1 As Integer = 0 To XrfLst.Items.Count - 1
      XrfLst.SetItemChecked(Idx1, False)
    Next
    For Idx2 As Integer = 0 To LayLst.Items.Count - 1
      LayLst.SetItemChecked(Idx2, False)
    Next
  End Sub
End Class
