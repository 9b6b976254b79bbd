''' <summary>
''' Replaces the straight corners of selected 3D polylines with fillet arcs of a user-given radius.
''' ObjSel_Click fills HndCol with the picked polylines. Accept_Click then explodes each polyline
''' into temporary lines and fillets each adjacent pair through FilletLines, which runs the FILLET
''' command and reads back the newest handle. The arcs are then either chopped into straight
''' segments and written back into the same polyline, or left as loose entities with the polyline
''' deleted. The form's options are kept in the registry between sessions.
''' </summary>
Public Class PolyFillet3D

    '= S E T   F O R M   K E Y

    Dim HndCol As New List(Of Long)
    ''' <summary>
    ''' Also passed to ShowHelp as the help topic.
    ''' </summary>
    Dim ObjKey As String = "PlnThrFil" 'Place Here Form Dependent Part Of The Key To Read/Write From/In Registry

    '= F O R M   M E T H O D S 

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        If HndCol.Count > 0 Then
            Dim FilVal As Double
            ' The radius must parse and be above zero, so "0" or "abc" shows the message and the
            ' form stays open.
            If Double.TryParse(FilRad.Text, FilVal) AndAlso FilVal > 0 Then

                ' The progress bar counts polylines and is bumped once for each, including those
                ' PolyGetX cannot read.
                ProgressInit(ActEdt, "Processing: ", HndCol.Count)

                For Each CrvHnd In HndCol
                    Dim PolDsX As New DsPolylineX
                    If PolyGetX(CrvHnd, PolDsX) Then
                        Dim PtsCol As New List(Of PointXYZ)(PolDsX.VtxPts)
                        If PolDsX.Closed Then
                            ' Repeating the first vertex at the end adds the closing edge as an
                            ' ordinary segment.
                            PtsCol.Add(PtsCol(0))
                        End If

                        Dim LinCol As New List(Of Long)
                        Dim OrgCol As New List(Of Long)
                        Dim CrLnDs As New DsLineX
                        ' The database is needed to turn the stored Long handles into ObjectIds
                        ' for the fillet command.
                        Dim ActDts As Teigha.DatabaseServices.Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                        Dim ActVSt As TrueColor = PolDsX.Color
                        Dim ActLay As String = PolDsX.Layer
                        Dim ActLTp As String = PolDsX.Linetype
                        With CrLnDs
                            .Color = ActVSt
                            .Layer = ActLay
                            .Linetype = ActLTp
                        End With

                        ' N points give N-1 lines. An open polyline with 4 vertices yields 3
                        ' lines, and a closed one yields 4 because of the repeated point.
                        For Ndx = 0 To PtsCol.Count - 2
                            CrLnDs.BegPnt = PtsCol.Item(Ndx)
                            CrLnDs.EndPnt = PtsCol.Item(Ndx + 1)
                            OrgCol.Add(LineAddX("Model", CrLnDs))
                        Next

                        ' Handle of the newest entity before each fillet. A fillet that returns
                        ' this same handle created nothing, so it is skipped.
                        Dim LasHnd As Long = LastHandleX()
                        ' FilletLines passes no radius, so the FILLET command takes it from
                        ' FILLETRAD. The next MainForm_Load also shows it.
                        IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("FILLETRAD", FilVal)
                        IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("CMDECHO", 0)
                        ' Only neighbouring lines are filleted, so 3 lines give 2 fillets here.
                        For Ndx = 0 To OrgCol.Count - 2
                            Dim Ln1Oid As Teigha.DatabaseServices.ObjectId = ActDts.GetObjectId(False, New Teigha.DatabaseServices.Handle(OrgCol.Item(Ndx)), 0)
                            Dim Ln2Oid As Teigha.DatabaseServices.ObjectId = ActDts.GetObjectId(False, New Teigha.DatabaseServices.Handle(OrgCol.Item(Ndx + 1)), 0)
                            Dim CrvLng As Long = FilletLines(Ln1Oid, Ln2Oid)
                            If CrvLng <> LasHnd Then
                                ' Only arcs are collected for conversion. Any other new entity is
                                ' left as it is.
                                If ObjTypeX(CrvLng) = "Arc" Then
                                    LinCol.Add(CrvLng)
                                End If
                            End If
                            ' The comparison value advances even when the result was skipped.
                            LasHnd = CrvLng
                        Next

                        ' Closes the loop by filleting the last line with the first, so a closed
                        ' 4-vertex shape gets 4 fillets in all.
                        If PolDsX.Closed Then
                            Dim Ln1Oid As Teigha.DatabaseServices.ObjectId = ActDts.GetObjectId(False, New Teigha.DatabaseServices.Handle(OrgCol.Item(OrgCol.Count - 1)), 0)
                            Dim Ln2Oid As Teigha.DatabaseServices.ObjectId = ActDts.GetObjectId(False, New Teigha.DatabaseServices.Handle(OrgCol.Item(0)), 0)
                            Dim CrvLng As Long = FilletLines(Ln1Oid, Ln2Oid)
                            If CrvLng <> LasHnd Then
                                If ObjTypeX(CrvLng) = "Arc" Then
                                    LinCol.Add(CrvLng)
                                End If
                            End If
                        End If

                        IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("CMDECHO", 1)

                        ' Each arc becomes a run of straight lines through the points
                        ' ObjPointsGetX returns for the TarSeg text. The lines take the polyline's
                        ' colour, layer and linetype, and are appended to OrgCol before the arc is
                        ' deleted.
                        If CnvArc.Checked Then
                            Dim TmpCol As List(Of PointXYZ)
                            For Each CrvOid In LinCol
                                TmpCol = ObjPointsGetX(CrvOid, TarSeg.Text)
                                For index = 0 To TmpCol.Count - 2
                                    CrLnDs.BegPnt = TmpCol.Item(index)
                                    CrLnDs.EndPnt = TmpCol.Item(index + 1)
                                    OrgCol.Add(LineAddX("Model", CrLnDs))
                                Next
                                ObjDeleteX(CrvOid)
                            Next

                            ' OrgCol now holds the trimmed original lines plus the arc chords.
                            ' Their combined points replace the polyline's vertices in place, so
                            ' the polyline keeps its handle.
                            Dim TmpDst As New DsPolylineClass(OrgCol)
                            PolylineResizeX(PolDsX, TmpDst.CountX, False)
                            PolDsX.VtxPts = TmpDst.PointsX.ToArray
                            PolyUpdateX(CrvHnd, PolDsX)

                            ' The temporary lines are removed once their points are in the
                            ' polyline.
                            For Each Lnd In OrgCol
                                ObjDeleteX(Lnd)
                            Next
                        Else
                            ' Without conversion the trimmed lines and fillet arcs remain as
                            ' separate entities, and the source polyline is removed.
                            ObjDeleteX(CrvHnd)
                        End If

                    End If
                    ProgressBump(ActEdt)
                Next

                ProgressStop(ActEdt)

                ' The form closes only after a successful run.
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

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' The radius is not stored here, because it lives in the FILLETRAD system variable.
        RegPutValue("ToolPac", ObjKey, "CnvArc", CnvArc.Checked)
        RegPutValue("ToolPac", ObjKey, "TarSeg", TarSeg.Text)

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        CnvArc.Checked = RegGetValue("ToolPac", ObjKey, "CnvArc", True)
        TarSeg.Text = RegGetValue("ToolPac", ObjKey, "TarSeg", "1.0")
        FilRad.Text = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("FILLETRAD")

    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click

        ' The form is hidden so the drawing can be picked from, then shown again afterwards.
        Hide()

        Dim TypCod(0) As Short
        Dim TypVal(0) As String

        ' DXF group code 0 filters on entity type, so only POLYLINE entities can be selected.
        TypCod(0) = 0S
        TypVal(0) = "POLYLINE"

        HndCol = PmtGetSelection("DS> Select 3dPolylines ...", TypCod, TypVal)
        ObjRes.Text = "(" + HndCol.Count.ToString + ") Objects Selected"
        ' Accept stays disabled until at least one object is selected.
        Accept.Enabled = (HndCol.Count > 0)

        Show()

    End Sub

    Private Function FilletLines(ByVal OidOne As Teigha.DatabaseServices.ObjectId, ByVal OidTwo As Teigha.DatabaseServices.ObjectId) As Long

        Using RstBuf As New Teigha.DatabaseServices.ResultBuffer
            ' The command name and the two line entities are queued as typed values for
            ' RunCommand.
            RstBuf.Add(New Teigha.DatabaseServices.TypedValue(5005, "_FILLET"))
            RstBuf.Add(New Teigha.DatabaseServices.TypedValue(5006, OidOne))
            RstBuf.Add(New Teigha.DatabaseServices.TypedValue(5006, OidTwo))
            RunCommand(RstBuf)
        End Using

        ' The caller compares this handle with the previous one to tell whether the fillet created
        ' anything.
        Return LastHandleX()

    End Function

End Class
