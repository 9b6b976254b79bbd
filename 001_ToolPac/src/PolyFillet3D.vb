' Fillets the corners of selected 3D polylines by breaking each one into temporary lines, running
' the FILLET command on every adjacent pair, and then either rebuilding the polyline from the
' results or leaving the filleted pieces in its place. ObjSel_Click fills HndCol, and Accept_Click
' then walks that list. FilletLines reports each fillet only through the drawing's last handle, so
' callers compare that handle against the value saved before the fillet. The form's checkbox and
' segment text are restored from the registry under ObjKey on load and saved there again on close.
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Application = Bricscad.ApplicationServices.Application

Public Class PolyFillet3D

    '-------------
    ' FORM CODE
    '-------------

    Private HndCol As New List(Of Long)
    ''' <summary>
    ''' Keys both this form's registry values and its help topic.
    ''' </summary>
    Private ObjKey As String = "PlnThrFil"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If HndCol.Count > 0 Then
            Dim FilRadX As Double
            ' Unparseable text leaves FilRadX at zero, so it ends in the "No Fillet Radius"
            ' message, as zero or negative entries do.
            Double.TryParse(FilRad.Text, FilRadX)
            If FilRadX > 0 Then
                Application.SetSystemVariable("FILLETRAD", FilRadX)
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", HndCol.Count)
                For Each Hnd As Long In HndCol
                    Dim PlyDs As New GenTypeDef.DsPolylineX
                    If GenOther.PolyGetX(Hnd, PlyDs) Then
                        ' The vertex list is copied so that appending the closing point leaves
                        ' PlyDs.VtxPts untouched. For example, a closed polyline with 4 vertices
                        ' gives 5 points and 4 lines, while an open one with 4 vertices gives 3
                        ' lines.
                        Dim VtxPts As List(Of GenTypeDef.PointXYZ) = New List(Of GenTypeDef.PointXYZ)(PlyDs.VtxPts)
                        If PlyDs.Closed Then VtxPts.Add(VtxPts(0))
                        Dim ArcHnd As New List(Of Long)
                        Dim LinHnd As New List(Of Long)
                        Dim CurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
                        Dim LinDs As New GenTypeDef.DsLineX
                        LinDs.Color = PlyDs.Color
                        LinDs.Layer = PlyDs.Layer
                        LinDs.Linetype = PlyDs.Linetype
                        ' Lines are added in vertex order, so neighbours in LinHnd share a corner,
                        ' and each line takes the polyline's color, layer and linetype.
                        For VtxInx As Integer = 0 To VtxPts.Count - 2
                            LinDs.BegPnt = VtxPts(VtxInx)
                            LinDs.EndPnt = VtxPts(VtxInx + 1)
                            LinHnd.Add(GenOther.LineAddX("Model", LinDs))
                        Next VtxInx
                        ' This is the baseline for the first pair; a fillet that creates nothing
                        ' leaves the last handle unchanged.
                        Dim SaveHnd As Long = ActDwg.LastHandleX
                        ' Command echo is switched off for the fillet loops and restored only
                        ' after both have run.
                        Dim EchMde As Object = Application.GetSystemVariable("CMDECHO")
                        Application.SetSystemVariable("CMDECHO", 0)
                        For LinInx As Integer = 0 To LinHnd.Count - 2
                            ' Stored handles are turned into ObjectIds because the command buffer
                            ' takes entity ids.
                            Dim LinOne As ObjectId = CurDb.GetObjectId(False, New Teigha.DatabaseServices.Handle(LinHnd.Item(LinInx)), 0)
                            Dim LinTwo As ObjectId = CurDb.GetObjectId(False, New Teigha.DatabaseServices.Handle(LinHnd.Item(LinInx + 1)), 0)
                            Dim ArcHndX As Long = FilletLines(LinOne, LinTwo)
                            ' The fillet counts as an arc only when the drawing's last handle
                            ' moved past the one saved before this fillet and that object is an Arc.
                            If ArcHndX <> SaveHnd AndAlso GenOther.ObjTypeX(ArcHndX) = "Arc" Then ArcHnd.Add(ArcHndX)
                            ' Each later pair is judged against the previous fillet's result
                            ' rather than the original baseline.
                            SaveHnd = ArcHndX
                        Next LinInx
                        If PlyDs.Closed Then
                            ' For closed polylines, the corner between the last line and the first
                            ' is filleted too.
                            Dim LinOne As ObjectId = CurDb.GetObjectId(False, New Teigha.DatabaseServices.Handle(LinHnd.Item(LinHnd.Count - 1)), 0)
                            Dim LinTwo As ObjectId = CurDb.GetObjectId(False, New Teigha.DatabaseServices.Handle(LinHnd.Item(0)), 0)
                            Dim ArcHndX As Long = FilletLines(LinOne, LinTwo)
                            If ArcHndX <> SaveHnd AndAlso GenOther.ObjTypeX(ArcHndX) = "Arc" Then ArcHnd.Add(ArcHndX)
                        End If
                        Application.SetSystemVariable("CMDECHO", EchMde)
                        ' Each arc is replaced by line pieces through the points ObjPointsGetX
                        ' returns for the TarSeg value. The pieces are appended to LinHnd, so the
                        ' rebuild sees the original lines and the arc pieces together.
                        If CnvArc.Checked Then
                            For Each ArcHndX As Long In ArcHnd
                                Dim PntCol As List(Of GenTypeDef.PointXYZ) = GenOther.ObjPointsGetX(ArcHndX, TarSeg.Text)
                                For PtInx As Integer = 0 To PntCol.Count - 2
                                    LinDs.BegPnt = PntCol(PtInx)
                                    LinDs.EndPnt = PntCol(PtInx + 1)
                                    LinHnd.Add(GenOther.LineAddX("Model", LinDs))
                                Next PtInx
                                GenOther.ObjDeleteX(ArcHndX)
                            Next ArcHndX
                            Dim PlyObjX As New DsPolylineClass(LinHnd)
                            ' PlyDs is resized to the vertex count from DsPolylineClass before its
                            ' points are replaced, and the temporary lines are then deleted.
                            GenPolyline.PolylineResizeX(PlyDs, PlyObjX.CountX, False)
                            PlyDs.VtxPts = PlyObjX.PointsX.ToArray
                            GenOther.PolyUpdateX(Hnd, PlyDs)
                            For Each LinHndX As Long In LinHnd
                                GenOther.ObjDeleteX(LinHndX)
                            Next LinHndX
                        Else
                            ' Without conversion, the original polyline is removed, and its
                            ' filleted lines and arcs remain as separate objects.
                            GenOther.ObjDeleteX(Hnd)
                        End If
                    End If
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next Hnd
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                ' The form closes only after a run; both message branches keep it open.
                Close()
            Else
                MsgBox("No Fillet Radius !", MsgBoxStyle.Exclamation, Text)
            End If
        Else
            MsgBox("No Objects Selected !", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "CnvArc", CnvArc.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TarSeg", TarSeg.Text)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The defaults, True and "1.0", apply when nothing has been stored yet.
        CnvArc.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "CnvArc", True)
        TarSeg.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "TarSeg", "1.0")
        FilRad.Text = Application.GetSystemVariable("FILLETRAD")
    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        ' The form hides while the user picks objects in the drawing.
        Hide()
        Dim Typ(0) As Short, Val(0) As String
        Typ(0) = DxfCode.Start : Val(0) = "POLYLINE"
        HndCol = AcdApp.PmtGetSelection("DS> Select 3dPolylines ...", Typ, Val)
        ObjRes.Text = "(" & HndCol.Count.ToString & ") Objects Selected"
        ' A new selection replaces the previous one, and Accept stays disabled when it is empty.
        Accept.Enabled = (HndCol.Count > 0)
        Show()
    End Sub

    ''' <summary>
    ''' Passes "_FILLET" and both ids to RunCommand, then returns the drawing's newest handle. That
    ''' handle is the fillet arc only if the command created one.
    ''' </summary>
    Private Function FilletLines(OidOne As ObjectId, OidTwo As ObjectId) As Long
        Using FilRes As New ResultBuffer
            FilRes.Add(New TypedValue(LispDataType.Text, "_FILLET"))
            FilRes.Add(New TypedValue(LispDataType.ObjectId, OidOne))
            FilRes.Add(New TypedValue(LispDataType.ObjectId, OidTwo))
            SupExtEditor.RunCommand(FilRes)
        End Using
        Return ActDwg.LastHandleX
    End Function

End Class
