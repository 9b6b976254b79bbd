' Fillets the corners of selected polylines with the current FILLETRAD. Settings are read from the
' registry under ObjKey when the form loads and saved when it closes. The pick button stores
' entity handles in HndCol, and Accept consumes them. For each polyline, Accept draws one
' temporary line per segment and runs FILLET on each neighbouring pair, adding the last-to-first
' pair when the polyline is closed. It then either turns the new arcs into short lines and
' rewrites the polyline's vertices, or deletes the original polyline and leaves the lines and arcs
' in its place.
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports acDb = Autodesk.AutoCAD.DatabaseServices
Imports acGe = Autodesk.AutoCAD.Geometry

Public Class PolyFillet3D

    ''' <summary>
    ''' Handles of the picked entities. Accept is enabled only when this list is not empty.
    ''' </summary>
    Private HndCol As New List(Of Long)
    Private ObjKey As String = "PlnThrFil"

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        CnvArc.Checked = RegGetValue("ToolPac", ObjKey, "CnvArc", True)
        TarSeg.Text = RegGetValue("ToolPac", ObjKey, "TarSeg", "1.0")
        ' The field starts from the drawing's current fillet radius. Accept writes the value back
        ' before filleting.
        FilRad.Text = acApp.GetSystemVariable("FILLETRAD")
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("ToolPac", ObjKey, "CnvArc", CnvArc.Checked)
        RegPutValue("ToolPac", ObjKey, "TarSeg", TarSeg.Text)
    End Sub

    Private Sub ObjSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSel.Click
        ' The form is hidden so the user can pick in the drawing, then shown again once the
        ' selection returns.
        Me.Hide()
        Dim fTyp(0) As Short, fVal(0) As String
        ' DXF group 0 filters by entity type, so lightweight polylines (LWPOLYLINE) are not
        ' picked.
        fTyp(0) = 0 : fVal(0) = "POLYLINE"
        HndCol = AcdApp.PmtGetSelection("DS> Select 3dPolylines ...", fTyp, fVal)
        ObjRes.Text = "(" & HndCol.Count.ToString & ") Objects Selected"
        Accept.Enabled = HndCol.Count > 0
        Me.Show()
    End Sub

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If HndCol.Count > 0 Then
            ' Text that is not numeric leaves the value at zero.
            Dim FRdVal As Double
            Double.TryParse(FilRad.Text, FRdVal)
            If FRdVal > 0 Then
                ' FILLET reads its radius from FILLETRAD, so the value must be set before any
                ' FilletLines call.
                acApp.SetSystemVariable("FILLETRAD", FRdVal)
                ProgressInit(ActEdt, "Processing: ", HndCol.Count)
                For Each CurHnd As Long In HndCol
                    Dim PolDat As New DsPolylineX
                    If PolyGetX(CurHnd, PolDat) Then
                        Dim VpxPts As New List(Of PointXYZ)(PolDat.VtxPts)
                        ' For a closed polyline the first vertex is repeated so the closing
                        ' segment also gets a line, for example 4 vertices become 5 points and 4
                        ' lines.
                        If PolDat.Closed Then VpxPts.Add(VpxPts.Item(0))
                        Dim FilArr As New List(Of Long)
                        Dim FltLst As New List(Of Long)
                        Dim CurDwg = acApp.DocumentManager.MdiActiveDocument.Database
                        Dim LinDat As New DsLineX : LinDat.Color = PolDat.Color : LinDat.Layer = PolDat.Layer : LinDat.Linetype = PolDat.Linetype
                        ' Each segment becomes a model space line that takes the polyline's
                        ' colour, layer and linetype. The line handles are kept in order in
                        ' FltLst.
                        For Pc1 As Integer = 0 To VpxPts.Count - 2
                            LinDat.BegPnt = VpxPts.Item(Pc1) : LinDat.EndPnt = VpxPts.Item(Pc1 + 1) : FltLst.Add(LineAddX("Model", LinDat))
                        Next
                        ' Holds the last handle before the current fillet. A FILLET call that adds no entity
                        ' leaves the last handle unchanged, so a result equal to this value is not
                        ' recorded.
                        Dim LstEnd As Long = LastHandleX()
                        acApp.SetSystemVariable("CMDECHO", 0)
                        ' With n lines this runs n-1 fillets, one per shared corner.
                        For Ptc As Integer = 0 To FltLst.Count - 2
                            Dim FilVal As Long = FilletLines(CurDwg.GetObjectId(False, New acDb.Handle(FltLst.Item(Ptc)), 0), CurDwg.GetObjectId(False, New acDb.Handle(FltLst.Item(Ptc + 1)), 0))
                            ' Only arcs are kept for conversion. Any other new entity is ignored.
                            If FilVal <> LstEnd Then If ObjTypeX(FilVal) = "Arc" Then FilArr.Add(FilVal)
                            LstEnd = FilVal
                        Next
                        If PolDat.Closed Then
                            ' The closing corner joins the last line to the first. LstEnd still
                            ' holds the result of the final loop fillet.
                            Dim FilVal As Long = FilletLines(CurDwg.GetObjectId(False, New acDb.Handle(FltLst.Item(FltLst.Count - 1)), 0), CurDwg.GetObjectId(False, New acDb.Handle(FltLst.Item(0)), 0))
                            If FilVal <> LstEnd Then If ObjTypeX(FilVal) = "Arc" Then FilArr.Add(FilVal)
                        End If
                        acApp.SetSystemVariable("CMDECHO", 1)
                        If CnvArc.Checked Then
                            For Each Oid In FilArr
                                ' Each arc is sampled into points using the target segment text.
                                ' Every pair of consecutive points is appended to FltLst as a
                                ' line, and then the arc is deleted.
                                Dim CrdVls As List(Of PointXYZ) = ObjPointsGetX(Oid, TarSeg.Text)
                                For Cc As Integer = 0 To CrdVls.Count - 2
                                    LinDat.BegPnt = CrdVls.Item(Cc) : LinDat.EndPnt = CrdVls.Item(Cc + 1) : FltLst.Add(LineAddX("Model", LinDat))
                                Next
                                ObjDeleteX(Oid)
                            Next
                            Dim PolNew As New DsPolylineClass(FltLst)
                            ' The polyline is resized to the new vertex count before its vertex
                            ' array is replaced and written back to the same handle.
                            PolylineResizeX(PolDat, PolNew.CountX, False) : PolDat.VtxPts = PolNew.PointsX.ToArray : PolyUpdateX(CurHnd, PolDat)
                            ' The temporary lines, including the arc chords, are removed once the
                            ' polyline holds their geometry.
                            For Each Oid In FltLst : ObjDeleteX(Oid) : Next
                        Else
                            ' Without conversion the original polyline is deleted, so the filleted
                            ' lines and arcs remain as the result.
                            ObjDeleteX(CurHnd)
                        End If
                    End If
                    ' The progress bar advances once per handle, even when PolyGetX fails for that
                    ' handle.
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
                ' Closing the form raises FormClosing, which saves the settings.
                Me.Close()
            Else
                MsgBox("No Fillet Radius !", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("No Objects Selected !", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Sends "_FILLET" with the two line ids as a command, then returns the drawing's last handle.
    ''' That handle is the new arc if FILLET created one; otherwise it is the previous last handle.
    ''' </summary>
    Private Function FilletLines(ByVal OidOne As acDb.ObjectId, ByVal OidTwo As acDb.ObjectId) As Long
        Using Rb As New acDb.ResultBuffer
            Rb.Add(New acDb.TypedValue(CInt(acDb.LispDataType.Text), "_FILLET"))
            Rb.Add(New acDb.TypedValue(CInt(acDb.LispDataType.ObjectId), OidOne))
            Rb.Add(New acDb.TypedValue(CInt(acDb.LispDataType.ObjectId), OidTwo))
            RunCommand(Rb)
        End Using
        Return LastHandleX()
    End Function

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
