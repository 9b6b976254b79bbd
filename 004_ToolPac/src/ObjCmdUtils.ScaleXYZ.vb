' Scales selected drawing entities about a picked base point with separate X, Y and Z factors, as
' a non-uniform counterpart to the SCALE command. ScaleXYZ gathers a filtered selection, a base
' point and three factors whose defaults are read from, and later written back to, stored settings
' under ToolPac/ObjSclXyz. It then opens each selected entity in one transaction and chooses a
' strategy by runtime class name. Point-based types have each defining point mapped with ScaleBy
' and their sizes multiplied by Average2d. The remaining types have a reference point moved and
' are then scaled uniformly about it. Nothing reaches the drawing until the final Commit.
Imports Autodesk.AutoCAD.DatabaseServices
Imports AcAp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports acStr = Autodesk.AutoCAD.EditorInput.PromptStatus
Imports acEdt = Autodesk.AutoCAD.EditorInput
Imports acGeo = Autodesk.AutoCAD.Geometry
Partial Public Module ObjCmdUtils

    ''' <summary>
    ''' Every early Return happens before the transaction starts, so cancelling at any prompt leaves
    ''' both the drawing and the stored default factors unchanged.
    ''' </summary>
    Public Sub ScaleXYZ()
        Dim pdro As acEdt.SelectionFilter, sRes As acEdt.PromptSelectionResult, baseO As acEdt.PromptPointOptions,
            baseR As acEdt.PromptPointResult, xsfo As acEdt.PromptDoubleOptions, xsfr As acEdt.PromptDoubleResult,
            ysfo As acEdt.PromptDoubleOptions, ysfr As acEdt.PromptDoubleResult, zsfo As acEdt.PromptDoubleOptions, zsfr As acEdt.PromptDoubleResult,
            scXyz As acGeo.Scale3d
        SetCommandHelp(ActEdt, "")
        Dim av As New List(Of TypedValue)
        ' DxfCode.Start filters on DXF entity names, so only these entity kinds can be picked, and
        ' the selection prompt itself rejects anything else.
        av.Add(New TypedValue(DxfCode.Start, "3DFACE,ARC,CIRCLE,DIMENSION,ELLIPSE,HATCH,IMAGE,INSERT,LEADER,LINE," &
                              "LWPOLYLINE,MULTILEADER,MLINE,MTEXT,POINT,POLYLINE,REGION,SOLID,SPLINE,ACAD_TABLE,TEXT,TOLERANCE,TRACE"))
        pdro = New acEdt.SelectionFilter(av.ToArray)
        sRes = ActEdt.GetSelection(pdro)
        ' Any status other than OK, such as a cancel or an empty selection, ends the command.
        If sRes.Status <> acStr.OK Then Return
        baseO = New acEdt.PromptPointOptions(vbLf & "DS> Base Point <0.0,0.0,0.0>:")
        ' AllowNone lets the user press Enter instead of picking, which returns status None; that
        ' reply is accepted below and baseR.Value is then used as returned.
        baseO.AllowNone = True
        baseR = ActEdt.GetPoint(baseO)
        If baseR.Status <> acStr.OK And baseR.Status <> acStr.None Then Return

        xsfo = New acEdt.PromptDoubleOptions(vbLf & "DS> X-Scale Factor:")
        ' Each factor prompt offers the last accepted value for its axis, or 1.0 when nothing has
        ' been stored yet.
        xsfo.DefaultValue = CDbl(RegGetValue("ToolPac", "ObjSclXyz", "HorDef", 1.0R))
        xsfo.UseDefaultValue = True
        xsfr = ActEdt.GetDouble(xsfo)
        If xsfr.Status <> acStr.OK Then Return

        ysfo = New acEdt.PromptDoubleOptions(vbLf & "DS> Y-Scale Factor:")
        ysfo.DefaultValue = CDbl(RegGetValue("ToolPac", "ObjSclXyz", "VerDef", 1.0R))
        ysfo.UseDefaultValue = True
        ysfr = ActEdt.GetDouble(ysfo)
        If ysfr.Status <> acStr.OK Then Return

        zsfo = New acEdt.PromptDoubleOptions(vbLf & "DS> Z-Scale Factor:")
        zsfo.DefaultValue = CDbl(RegGetValue("ToolPac", "ObjSclXyz", "ElvDef", 1.0R))
        zsfo.UseDefaultValue = True
        zsfr = ActEdt.GetDouble(zsfo)
        If zsfr.Status <> acStr.OK Then Return

        ' Three unit factors would change nothing, so the command stops here, before the defaults
        ' are saved.
        If xsfr.Value = 1.0R And ysfr.Value = 1.0R And zsfr.Value = 1.0R Then
            EchoString(ActEdt, "DS> All scale factors at 1.0, nothing to do!", True)
            Return
        End If
        ' Equal factors, for example 2, 2 and 2, describe a uniform scale, so the user is sent to
        ' SCALE instead. The unit case is already caught above, so it never reaches this message.
        If xsfr.Value = ysfr.Value And ysfr.Value = zsfr.Value Then
            EchoString(ActEdt, "DS> All scale factors are equal, use SCALE command!", True)
            Return
        End If

        ' The defaults are stored only after both checks pass, so rejected combinations are not
        ' remembered for the next run.
        RegPutValue("ToolPac", "ObjSclXyz", "HorDef", xsfr.Value)
        RegPutValue("ToolPac", "ObjSclXyz", "VerDef", ysfr.Value)
        RegPutValue("ToolPac", "ObjSclXyz", "ElvDef", zsfr.Value)
        scXyz = New acGeo.Scale3d(xsfr.Value, ysfr.Value, zsfr.Value)

        Using un As Transaction = ActDbs.TransactionManager.StartTransaction()
            For Each objs As ObjectId In sRes.Value.GetObjectIds
                ' The last argument forces entities on locked layers open for write, so they are
                ' scaled along with the rest; erased objects are not opened.
                Dim ent As Entity = un.GetObject(objs, OpenMode.ForWrite, False, True)
                ' Matching uses the exact runtime class name, so a derived class whose name is not
                ' listed here, such as a concrete dimension class, falls through to Case Else.
                Select Case ent.GetType.Name
                    Case "Arc"
                        Dim arc As Arc = ent
                        arc.Center = arc.Center.ScaleBy(baseR.Value, scXyz)
                        ' Only the centre follows the per-axis factors; the radius is multiplied
                        ' by the single Average2d value, so the arc stays circular and keeps its
                        ' angles.
                        arc.Radius *= scXyz.Average2d
                    Case "Circle"
                        Dim circLe As Circle = ent
                        circLe.Center = circLe.Center.ScaleBy(baseR.Value, scXyz)
                        circLe.Radius *= scXyz.Average2d
                    Case "Dimension"
                        ' The centre of the geometric extents is moved to its scaled position
                        ' first, and the entity is then scaled uniformly about that new point, so
                        ' its shape keeps its proportions while its placement follows the X, Y and
                        ' Z factors.
                        Dim cen3d As acGeo.Point3d = ent.GeometricExtents.Center
                        Dim pnr3d As acGeo.Point3d = cen3d.ScaleBy(baseR.Value, scXyz)
                        ent.TransformBy(acGeo.Matrix3d.Displacement(cen3d.GetVectorTo(pnr3d)))
                        ent.TransformBy(acGeo.Matrix3d.Scaling(scXyz.Average2d, pnr3d))
                    Case "Ellipse"
                        Dim elIpse As Ellipse = ent
                        elIpse.Center = elIpse.Center.ScaleBy(baseR.Value, scXyz)
                        ' RadiusRatio is a minor-to-major proportion, so it is kept and the
                        ' ellipse is scaled uniformly about its new centre instead.
                        elIpse.TransformBy(acGeo.Matrix3d.Scaling(scXyz.Average2d, elIpse.Center))
                    Case "Face"
                        Dim face As Face = ent
                        For ix As Integer = 0 To 3
                            ' Each of the four corners is mapped separately, so unequal factors
                            ' can stretch the face non-uniformly.
                            face.SetVertexAt(CShort(ix), face.GetVertexAt(CShort(ix)).ScaleBy(baseR.Value, scXyz))
                        Next
                    Case "Hatch"
                        Dim cen3d As acGeo.Point3d = ent.GeometricExtents.Center
                        Dim pnr3d As acGeo.Point3d = cen3d.ScaleBy(baseR.Value, scXyz)
                        ent.TransformBy(acGeo.Matrix3d.Displacement(cen3d.GetVectorTo(pnr3d)))
                        ent.TransformBy(acGeo.Matrix3d.Scaling(scXyz.Average2d, pnr3d))
                    Case "RasterImage"
                        Dim cen3d As acGeo.Point3d = ent.GeometricExtents.Center
                        Dim pnr3d As acGeo.Point3d = cen3d.ScaleBy(baseR.Value, scXyz)
                        ent.TransformBy(acGeo.Matrix3d.Displacement(cen3d.GetVectorTo(pnr3d)))
                        ent.TransformBy(acGeo.Matrix3d.Scaling(scXyz.Average2d, pnr3d))
                    Case "BlockReference"
                        Dim insR As BlockReference = ent
                        ' The insertion point, not the extents centre, is the reference point
                        ' here, so the block keeps its relation to its base point.
                        Dim ins3d As acGeo.Point3d = insR.Position
                        Dim pnr3d As acGeo.Point3d = ins3d.ScaleBy(baseR.Value, scXyz)
                        insR.TransformBy(acGeo.Matrix3d.Displacement(ins3d.GetVectorTo(pnr3d)))
                        insR.TransformBy(acGeo.Matrix3d.Scaling(scXyz.Average2d, pnr3d))
                    Case "Line"
                        Dim liNe As Line = ent
                        liNe.StartPoint = liNe.StartPoint.ScaleBy(baseR.Value, scXyz)
                        liNe.EndPoint = liNe.EndPoint.ScaleBy(baseR.Value, scXyz)
                    Case "MInsertBlock"
                        Dim minSbl As MInsertBlock = ent
                        minSbl.Position = minSbl.Position.ScaleBy(baseR.Value, scXyz)
                        ' Multiplying the two Scale3d values combines the existing per-axis block
                        ' scales with the new factors, while the array spacings take the single
                        ' Average2d value.
                        minSbl.ScaleFactors *= scXyz
                        minSbl.ColumnSpacing *= scXyz.Average2d
                        minSbl.RowSpacing *= scXyz.Average2d
                    Case "MLeader"
                        Dim cen3d As acGeo.Point3d = ent.GeometricExtents.Center
                        Dim pnr3d As acGeo.Point3d = cen3d.ScaleBy(baseR.Value, scXyz)
                        ent.TransformBy(acGeo.Matrix3d.Displacement(cen3d.GetVectorTo(pnr3d)))
                        ent.TransformBy(acGeo.Matrix3d.Scaling(scXyz.Average2d, pnr3d))
                    Case "Mline"
                        Dim mleNe As Mline = ent
                        Dim posN3d As acGeo.Point3d
                        For ix As Integer = 0 To mleNe.NumberOfVertices - 1
                            ' Vertices are moved one at a time through MoveVertexAt, and the line
                            ' spacing is then scaled by Average2d.
                            posN3d = mleNe.VertexAt(ix).ScaleBy(baseR.Value, scXyz)
                            mleNe.MoveVertexAt(ix, posN3d)
                        Next
                        mleNe.Scale *= scXyz.Average2d
                    Case "MText"
                        Dim mText As MText = ent
                        mText.Location = mText.Location.ScaleBy(baseR.Value, scXyz)
                        mText.TextHeight *= scXyz.Average2d
                        ' A width of zero stays zero after multiplication, so MText without a set
                        ' width remains without one.
                        mText.Width *= scXyz.Average2d
                    Case "DBPoint"
                        Dim poinT As DBPoint = ent
                        poinT.Position = poinT.Position.ScaleBy(baseR.Value, scXyz)
                    Case "Polyline"
                        Dim pline As Polyline = ent
                        Dim posN3d As acGeo.Point3d
                        For ix As Integer = 0 To pline.NumberOfVertices - 1
                            ' GetPoint3dAt supplies a 3D point, but SetPointAt takes a 2D point,
                            ' so the Z of the mapped point is dropped; the Elevation line below
                            ' handles the height instead.
                            posN3d = pline.GetPoint3dAt(ix).ScaleBy(baseR.Value, scXyz)
                            pline.SetPointAt(ix, posN3d.To2D)
                        Next
                        ' Elevation is scaled by the Z factor about the base point's Z. For
                        ' example, 10 with a base Z of 0 and a Z factor of 1.5 gives 15.
                        pline.Elevation = baseR.Value.Z + (pline.Elevation - baseR.Value.Z) * zsfr.Value
                    Case "Polyline2d"
                        Dim poly2d As Polyline2d = ent
                        For Each vClId As ObjectId In poly2d
                            ' Each vertex is a separate database object, so it must be opened for
                            ' write in the same transaction before its position can change.
                            Dim vCl2d As Vertex2d = un.GetObject(vClId, OpenMode.ForWrite)
                            vCl2d.Position = vCl2d.Position.ScaleBy(baseR.Value, scXyz)
                        Next
                        poly2d.Elevation = baseR.Value.Z + (poly2d.Elevation - baseR.Value.Z) * zsfr.Value
                    Case "Polyline3d"
                        Dim poly3d As Polyline3d = ent
                        For Each vClId As ObjectId In poly3d
                            Dim vCl3d As PolylineVertex3d = un.GetObject(vClId, OpenMode.ForWrite)
                            vCl3d.Position = vCl3d.Position.ScaleBy(baseR.Value, scXyz)
                        Next
                    Case "PolygonMesh"
                        Dim pMesh As PolygonMesh = ent
                        For Each vClId As ObjectId In pMesh
                            Dim vClEn As Entity = un.GetObject(vClId, OpenMode.ForWrite)
                            ' Only PolygonMeshVertex objects are moved; any other object returned
                            ' by the enumeration is opened but left unchanged.
                            Select Case TypeOf vClEn Is PolygonMeshVertex
                                Case True
                                    Dim pMdot As PolygonMeshVertex = vClEn
                                    pMdot.Position = pMdot.Position.ScaleBy(baseR.Value, scXyz)
                            End Select
                        Next
                    Case "Region"
                        Dim cen3d As acGeo.Point3d = ent.GeometricExtents.Center
                        Dim pnr3d As acGeo.Point3d = cen3d.ScaleBy(baseR.Value, scXyz)
                        ent.TransformBy(acGeo.Matrix3d.Displacement(cen3d.GetVectorTo(pnr3d)))
                        ent.TransformBy(acGeo.Matrix3d.Scaling(scXyz.Average2d, pnr3d))
                    Case "Solid"
                        Dim solid As Solid = ent
                        For ix As Integer = 0 To 3
                            solid.SetPointAt(CShort(ix), solid.GetPointAt(CShort(ix)).ScaleBy(baseR.Value, scXyz))
                        Next
                    Case "Spline"
                        Dim splinE As Spline = ent
                        Dim newPnt As acGeo.Point3d
                        ' A spline defined by fit points is reshaped through those points;
                        ' otherwise its control points are moved, and both loops map each point
                        ' individually.
                        Select Case splinE.HasFitData
                            Case True : For ix As Integer = 0 To splinE.NumFitPoints - 1
                                    newPnt = splinE.GetFitPointAt(ix).ScaleBy(baseR.Value, scXyz)
                                    splinE.SetFitPointAt(ix, newPnt)
                                Next
                            Case False : For ix As Integer = 0 To splinE.NumControlPoints - 1
                                    newPnt = splinE.GetControlPointAt(ix).ScaleBy(baseR.Value, scXyz)
                                    splinE.SetControlPointAt(ix, newPnt)
                                Next
                        End Select
                    Case "Table"
                        Dim tableS As Table = ent
                        Dim ins3d As acGeo.Point3d = tableS.Position
                        Dim pnr3d As acGeo.Point3d = ins3d.ScaleBy(baseR.Value, scXyz)
                        ' As with block references, the table's insertion point is the reference
                        ' point, and the table is then scaled uniformly about it.
                        tableS.TransformBy(acGeo.Matrix3d.Displacement(ins3d.GetVectorTo(pnr3d)))
                        tableS.TransformBy(acGeo.Matrix3d.Scaling(scXyz.Average2d, pnr3d))
                    Case "Trace"
                        Dim trace As Trace = ent
                        For ix As Integer = 0 To 3
                            trace.SetPointAt(CShort(ix), trace.GetPointAt(CShort(ix)).ScaleBy(baseR.Value, scXyz))
                        Next
                    Case "DBText"
                        Dim txt As DBText = ent
                        txt.Position = txt.Position.ScaleBy(baseR.Value, scXyz)
                        ' For left-aligned baseline text only Position places the string, so
                        ' AlignmentPoint is mapped only for the other justifications.
                        Select Case txt.HorizontalMode = TextHorizontalMode.TextLeft And txt.VerticalMode = TextVerticalMode.TextBase
                            Case False : txt.AlignmentPoint = txt.AlignmentPoint.ScaleBy(baseR.Value, scXyz)
                        End Select
                        txt.Height *= scXyz.Average2d
                    Case Else
                        ' Any entity not matched above takes the extents-centre approach: it is
                        ' moved, then scaled uniformly about its new centre.
                        Dim cen3d As acGeo.Point3d = ent.GeometricExtents.Center
                        Dim pnr3d As acGeo.Point3d = cen3d.ScaleBy(baseR.Value, scXyz)
                        ent.TransformBy(acGeo.Matrix3d.Displacement(cen3d.GetVectorTo(pnr3d)))
                        ent.TransformBy(acGeo.Matrix3d.Scaling(scXyz.Average2d, pnr3d))
                End Select
            Next
            ' All entity changes share this one transaction; if an exception escapes before
            ' Commit, disposing the transaction discards every change made so far.
            un.Commit()
        End Using
    End Sub

End Module
