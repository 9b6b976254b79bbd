' Builds a string-to-string dictionary describing one drawing entity of the active document, found
' by its numeric handle. A single transaction on the current database is opened, the handle is
' resolved to an ObjectId, and the entity is opened for read. Keys shared by all entities are
' added first (type name, color, layer, linetype, and layout when the owner is a layout block). A
' Select Case on the runtime class name then adds a set of keys for that kind of entity. The
' dictionary is returned after the transaction has been disposed.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Partial Public Module GenOther
    ''' <summary>Gets dictionary of properties for an object retrieved by AutoCAD handle</summary>
    ''' <param name="ObjHnd">Handle of AutoCAD entity</param> 
    Public Function ObjPropertiesX(ByVal ObjHnd As Long) As Generic.Dictionary(Of String, String)
        ' Initialize
        Dim OPDict As New Generic.Dictionary(Of String, String)
        ' The database always comes from the active document, so the handle must belong to the
        ' drawing in focus when this runs.
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
        ' Get the current database
        acCurDb = Application.DocumentManager.MdiActiveDocument.Database
        ' Every object below is opened for read inside this one transaction, and it is never
        ' committed, so reading properties leaves the database unchanged.
        Using tr As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Generic object types
            Dim blkRef As BlockReference
            ' Get Entity from Handle
            Dim id As ObjectId
            ' The Long is wrapped in a Handle; the False first argument asks the database not to
            ' create an entry for an unknown handle.
            id = acCurDb.GetObjectId(
                False,
                New Handle(ObjHnd),
                0)
            ' Open Entity for read
            Dim ent As Entity
            ' The result is typed only as Entity, so a handle that names a non-entity object
            ' cannot be used here.
            ent = tr.GetObject(id, OpenMode.ForRead)
            ' Add common properties to dictionary
            OPDict.Add("Type", ent.GetType().Name)
            ' The key holds the color index negated and formatted with no decimals, so index 1
            ' gives "-1" and the ByLayer index 256 gives "-256".
            OPDict.Add("Color", Format(0 - ent.ColorIndex, "0"))
            ' Layer and Linetype are stored as the names held on the entity.
            OPDict.Add("Layer", ent.Layer.ToString)
            OPDict.Add("Linetype", ent.Linetype.ToString)
            ' Check for Layout property
            Dim btr As BlockTableRecord = tr.GetObject(ent.BlockId, OpenMode.ForRead)
            ' The owner block is a layout only for model or paper space, so entities nested in a
            ' block definition get no Layout key.
            If btr.IsLayout Then
                ' The layout is reached through the owner record's LayoutId rather than through a
                ' lookup by name.
                Dim currentLayoutId As ObjectId = btr.LayoutId
                Dim lay As Layout = tr.GetObject(currentLayoutId, OpenMode.ForRead)
                OPDict.Add("Layout", lay.LayoutName)
            End If
            ' Properties determined by object type
            Select Case ent.GetType().Name
                ' Cases match the exact runtime class name, so a type with no case below returns
                ' only the common keys, and keys differ by type: "Length2D" for most curves,
                ' "Length" for Polyline, and no "Closed" key at all for Hatch or Polyline2d.
                Case "Arc"
                    ' Every Add in each case uses a key not yet in the dictionary, because
                    ' Dictionary.Add throws when a key repeats.
                    Dim anArc As Arc = ent
                    Try
                        OPDict.Add("Area", anArc.Area.ToString)
                        OPDict.Add("CenterX", anArc.Center.X.ToString)
                        OPDict.Add("CenterY", anArc.Center.Y.ToString)
                        OPDict.Add("CenterZ", anArc.Center.Z.ToString)
                        ' Diameter is twice the radius, so radius 2.5 is stored as "5".
                        OPDict.Add("Diameter", (anArc.Radius * 2.0).ToString)
                        ' Elevation is written only when both ends share one Z, so a tilted arc
                        ' has no Elevation key.
                        If anArc.StartPoint.Z = anArc.EndPoint.Z Then
                            OPDict.Add("Elevation", anArc.StartPoint.Z.ToString)
                        End If
                        OPDict.Add("EndAngle", anArc.EndAngle.ToString)
                        OPDict.Add("EndX", anArc.EndPoint.X.ToString)
                        OPDict.Add("EndY", anArc.EndPoint.Y.ToString)
                        OPDict.Add("EndZ", anArc.EndPoint.Z.ToString)
                        ' The distance measured from the start of the curve to its end parameter
                        ' is the full arc length.
                        OPDict.Add("Length2D", anArc.GetDistanceAtParameter(anArc.EndParam).ToString)
                        OPDict.Add("Radius", anArc.Radius.ToString)
                        OPDict.Add("StartAngle", anArc.StartAngle.ToString)
                        OPDict.Add("StartX", anArc.StartPoint.X.ToString)
                        OPDict.Add("StartY", anArc.StartPoint.Y.ToString)
                        OPDict.Add("StartZ", anArc.StartPoint.Z.ToString)
                        OPDict.Add("Thickness", anArc.Thickness.ToString)
                        ' A Boolean passed to a String dictionary is turned into text by late
                        ' conversion, giving "False".
                        OPDict.Add("Closed", False)
                    Finally
                        If anArc IsNot Nothing Then
                            anArc.Dispose()
                        End If
                    End Try
                ' Block references also fill the Text key, with one line per attribute, when they
                ' carry attributes.
                Case "BlockReference"
                    blkRef = ent
                    Try
                        ' The record named by BlockTableRecord gives the Name key.
                        Dim blkDef As BlockTableRecord =
                            tr.GetObject(
                                blkRef.BlockTableRecord,
                                OpenMode.ForRead
                            )
                        OPDict.Add("Name", blkDef.Name)
                        ' Only when that record reports itself dynamic is the definition named by
                        ' DynamicBlockTableRecord also opened, to fill EffectiveName.
                        If blkDef.IsDynamicBlock Then
                            Dim EffBlkDef As BlockTableRecord =
                                tr.GetObject(
                                    blkRef.DynamicBlockTableRecord,
                                    OpenMode.ForRead,
                                    False)
                            OPDict.Add("EffectiveName", EffBlkDef.Name)
                            OPDict.Add("IsDynamic", "True")
                        Else
                            OPDict.Add("IsDynamic", "False")
                        End If
                        ' Elevation and InsertZ both come from the insertion point's Z.
                        OPDict.Add("Elevation", blkRef.Position.Z.ToString)
                        OPDict.Add("InsertX", blkRef.Position.X.ToString)
                        OPDict.Add("InsertY", blkRef.Position.Y.ToString)
                        OPDict.Add("InsertZ", blkRef.Position.Z.ToString)
                        OPDict.Add("Rotation", blkRef.Rotation.ToString)
                        OPDict.Add("XScale", blkRef.ScaleFactors.X.ToString)
                        OPDict.Add("YScale", blkRef.ScaleFactors.Y.ToString)
                        OPDict.Add("ZScale", blkRef.ScaleFactors.Z.ToString)
                        OPDict.Add("Closed", False)
                        ' Get attribute data
                        If blkRef.AttributeCollection.Count > 0 Then
                            Dim result As String = ""
                            Dim attCol As AttributeCollection = blkRef.AttributeCollection
                            ' The loop counts from 1 but reads index i - 1, so it visits every
                            ' attribute from index 0 up to Count - 1.
                            For i As Long = 1 To attCol.Count
                                Dim attRef As AttributeReference =
                                    attCol(i - 1).GetObject(OpenMode.ForRead)
                                ' A line break goes in front of an attribute's text only when
                                ' IsValid accepts what has been collected so far, so texts "A" and
                                ' "B" become "A", CRLF, "B" once "A" is accepted.
                                result &=
                                    IIf(IsValid(result), vbCrLf, "") &
                                    attRef.TextString
                            Next
                            OPDict.Add("Text", result)
                        End If
                    Finally
                        If blkRef IsNot Nothing Then
                            blkRef.Dispose()
                        End If
                    End Try
                ' For a circle, Elevation is taken from the center's Z with no test, since the
                ' whole curve lies at that height.
                Case "Circle"
                    Dim aCirc As Circle = ent
                    Try
                        OPDict.Add("Area", aCirc.Area.ToString)
                        OPDict.Add("CenterX", aCirc.Center.X.ToString)
                        OPDict.Add("CenterY", aCirc.Center.Y.ToString)
                        OPDict.Add("CenterZ", aCirc.Center.Z.ToString)
                        OPDict.Add("Diameter", (aCirc.Radius * 2.0).ToString)
                        OPDict.Add("Elevation", aCirc.Center.Z.ToString)
                        ' Measured to EndParam, this distance is the full circumference.
                        OPDict.Add("Length2D", aCirc.GetDistanceAtParameter(aCirc.EndParam).ToString)
                        OPDict.Add("Radius", aCirc.Radius.ToString)
                        OPDict.Add("Thickness", aCirc.Thickness.ToString)
                        OPDict.Add("Closed", False)
                    Finally
                        If aCirc IsNot Nothing Then
                            aCirc.Dispose()
                        End If
                    End Try
                ' The listed names cover the base Dimension class and the dimension subclasses
                ' matched here; any other dimension class gets only the common keys.
                Case "Dimension", "AlignedDimension", "ArcDimension",
                     "DiametricDimension", "LineAngularDimension2",
                     "Point3AngularDimension", "RadialDimension",
                     "RadialDimensionLarge", "RotatedDimension"
                    Dim aDim As Dimension = ent
                    Try
                        ' Measurement is the value the dimension measures, kept apart from any
                        ' text shown.
                        OPDict.Add("Measurement", aDim.Measurement.ToString)
                        ' Get text override
                        Dim dBTR As BlockTableRecord = tr.GetObject(aDim.DimBlockId, OpenMode.ForRead)
                        Try
                            ' The entities of that record are walked in order until the first
                            ' MText appears.
                            For Each objID As ObjectId In dBTR
                                Dim ent2 As Entity = tr.GetObject(objID, OpenMode.ForRead)
                                Try
                                    If ent2.GetType().Name = "MText" Then
                                        Dim aMT As MText = ent2
                                        Try
                                            ' "/P" in the text is replaced with CRLF, and Exit For
                                            ' ends the scan, so at most one Text key is added; a
                                            ' dimension block with no MText gives no Text key.
                                            OPDict.Add("Text", aMT.Text.Replace("/P", vbCrLf))
                                            Exit For
                                        Finally
                                            If aMT IsNot Nothing Then
                                                aMT.Dispose()
                                            End If
                                        End Try
                                    End If
                                Finally
                                    If ent2 IsNot Nothing Then
                                        ent2.Dispose()
                                    End If
                                End Try
                            Next
                        Finally
                            If dBTR IsNot Nothing Then
                                dBTR.Dispose()
                            End If
                        End Try
                    Finally
                        If aDim IsNot Nothing Then
                            aDim.Dispose()
                        End If
                    End Try
                    ' Closed is added after the outer Try, so it lands in the dictionary whether
                    ' or not any text was found.
                    OPDict.Add("Closed", False)
                Case "Ellipse"
                    Dim aEll As Ellipse = ent
                    Try
                        ' Only area, full length and the Closed flag are read for an ellipse.
                        OPDict.Add("Area", aEll.Area.ToString)
                        OPDict.Add("Length2D", aEll.GetDistanceAtParameter(aEll.EndParam).ToString)
                        OPDict.Add("Closed", aEll.Closed.ToString)
                    Finally
                        If aEll IsNot Nothing Then
                            aEll.Dispose()
                        End If
                    End Try
                Case "Face"
                    Dim aFace As Face = ent
                    Try
                        ' A face has no single elevation, so the lowest and highest Z of its
                        ' extents are stored instead.
                        OPDict.Add("MinElv", aFace.GeometricExtents.MinPoint.Z.ToString)
                        OPDict.Add("MaxElv", aFace.GeometricExtents.MaxPoint.Z.ToString)
                    Finally
                        If aFace IsNot Nothing Then
                            aFace.Dispose()
                        End If
                    End Try
                    OPDict.Add("Closed", True)
                Case "Hatch"
                    Dim aHatch As Hatch = ent
                    Try
                        ' Hatch adds Elevation alone and no Closed key.
                        OPDict.Add("Elevation", aHatch.Elevation.ToString)
                    Finally
                        If aHatch IsNot Nothing Then
                            aHatch.Dispose()
                        End If
                    End Try
                Case "Line"
                    Dim aLine As Line = ent
                    Try
                        ' Point3d text has the form "(1,2,0)"; removing both parentheses leaves
                        ' "1,2,0".
                        OPDict.Add("BegPnt", aLine.StartPoint.ToString.Replace("(", "").Replace(")", ""))
                        OPDict.Add("EndPnt", aLine.EndPoint.ToString.Replace("(", "").Replace(")", ""))
                        ' As for arcs, Elevation is added only when both end points have the same
                        ' Z.
                        If aLine.StartPoint.Z = aLine.EndPoint.Z Then
                            OPDict.Add("Elevation", aLine.StartPoint.Z.ToString)
                        End If
                        OPDict.Add("EndX", aLine.EndPoint.X.ToString)
                        OPDict.Add("EndY", aLine.EndPoint.Y.ToString)
                        OPDict.Add("EndZ", aLine.EndPoint.Z.ToString)
                        ' Length2D and Length3D come from DistanceTo on the same two points and
                        ' differ only in the Boolean passed.
                        OPDict.Add("Length2D", aLine.StartPoint.DistanceTo(aLine.EndPoint, False).ToString)
                        OPDict.Add("Length3D", aLine.StartPoint.DistanceTo(aLine.EndPoint, True).ToString)
                        OPDict.Add("StartX", aLine.StartPoint.X.ToString)
                        OPDict.Add("StartY", aLine.StartPoint.Y.ToString)
                        OPDict.Add("StartZ", aLine.StartPoint.Z.ToString)
                        OPDict.Add("Thickness", aLine.Thickness.ToString)
                        OPDict.Add("Closed", False)
                    Finally
                        If aLine IsNot Nothing Then
                            aLine.Dispose()
                        End If
                    End Try
                Case "MLeader"
                    ' The MText property is read by late binding through CallByName, by name at
                    ' run time, and its text is stored with "/P" turned into CRLF.
                    Dim aMT As MText = CallByName(ent, "MText", CallType.Get)
                    Try
                        OPDict.Add("Text", aMT.Text.Replace("/P", vbCrLf))
                        OPDict.Add("Closed", False)
                    Finally
                        If aMT IsNot Nothing Then
                            aMT.Dispose()
                        End If
                    End Try
                Case "Mline"
                    Dim aMLine As Mline = ent
                    Try
                        ' For multilines, Closed comes from IsClosed, and the other keys give the
                        ' justification, vertex count and scale.
                        OPDict.Add("Closed", aMLine.IsClosed.ToString)
                        OPDict.Add("Justification", aMLine.Justification.ToString)
                        OPDict.Add("NumVertices", aMLine.NumberOfVertices.ToString)
                        OPDict.Add("Scale", aMLine.Scale.ToString)
                    Finally
                        If aMLine IsNot Nothing Then
                            aMLine.Dispose()
                        End If
                    End Try
                Case "MText"
                    ' MText stores its location, size, rotation and text; Elevation and InsertZ
                    ' repeat the location's Z.
                    Dim aMT As MText = ent
                    Try
                        OPDict.Add("Attach", aMT.Attachment.ToString)
                        OPDict.Add("Elevation", aMT.Location.Z.ToString)
                        OPDict.Add("InsertX", aMT.Location.X.ToString)
                        OPDict.Add("InsertY", aMT.Location.Y.ToString)
                        OPDict.Add("InsertZ", aMT.Location.Z.ToString)
                        OPDict.Add("Height", aMT.TextHeight.ToString)
                        OPDict.Add("Rotation", aMT.Rotation.ToString)
                        OPDict.Add("Width", aMT.Width.ToString)
                        OPDict.Add("Text", aMT.Text.Replace("/P", vbCrLf))
                        OPDict.Add("Closed", False)
                    Finally
                        If aMT IsNot Nothing Then
                            aMT.Dispose()
                        End If
                    End Try
                ' DBPoint is the managed class name for a point entity, so its keys use the Node
                ' prefix for its position.
                Case "DBPoint"
                    Dim aPt As DBPoint = ent
                    Try
                        OPDict.Add("Elevation", aPt.Position.Z.ToString)
                        OPDict.Add("NodeX", aPt.Position.X.ToString)
                        OPDict.Add("NodeY", aPt.Position.Y.ToString)
                        OPDict.Add("NodeZ", aPt.Position.Z.ToString)
                        OPDict.Add("Thickness", aPt.Thickness.ToString)
                        OPDict.Add("Closed", False)
                    Finally
                        If aPt IsNot Nothing Then
                            aPt.Dispose()
                        End If
                    End Try
                ' A lightweight polyline reports its own Elevation and ConstantWidth, and its
                ' length is stored under "Length" rather than "Length2D".
                Case "Polyline"
                    Dim aPoly As Polyline = ent
                    Try
                        OPDict.Add("Area", aPoly.Area.ToString)
                        OPDict.Add("Closed", aPoly.Closed.ToString)
                        OPDict.Add("Elevation", aPoly.Elevation.ToString)
                        OPDict.Add("HasBulges", aPoly.HasBulges.ToString)
                        OPDict.Add("HasWidth", aPoly.HasWidth.ToString)
                        OPDict.Add("IsPlanar", aPoly.IsPlanar.ToString)
                        OPDict.Add("NumVertices", aPoly.NumberOfVertices.ToString)
                        OPDict.Add("PlineGen", aPoly.Plinegen.ToString)
                        OPDict.Add("Thickness", aPoly.Thickness.ToString)
                        OPDict.Add("Width", aPoly.ConstantWidth.ToString)
                        With aPoly
                            ' The length is added as a Double and turned into text by late
                            ' conversion, since ToString is not called here.
                            OPDict.Add("Length", .GetDistanceAtParameter(.EndParam))
                        End With
                    Finally
                        If aPoly IsNot Nothing Then
                            aPoly.Dispose()
                        End If
                    End Try
                ' Polyline2d gets area, closure, elevation, planarity, length and thickness.
                Case "Polyline2d"
                    Dim aPoly As Polyline2d = ent
                    Try
                        OPDict.Add("Area", aPoly.Area.ToString)
                        OPDict.Add("Closed", aPoly.Closed.ToString)
                        OPDict.Add("Elevation", aPoly.Elevation.ToString)
                        OPDict.Add("IsPlanar", aPoly.IsPlanar.ToString)
                        OPDict.Add("Length2D", aPoly.GetDistanceAtParameter(aPoly.EndParam).ToString)
                        OPDict.Add("Thickness", aPoly.Thickness.ToString)
                    Finally
                        If aPoly IsNot Nothing Then
                            aPoly.Dispose()
                        End If
                    End Try
                Case "RasterImage"
                    Dim aRstrImg As RasterImage = ent
                    Try
                        ' Pixel size, color depth and file names come from the image definition,
                        ' opened here with True so that an erased definition is still opened.
                        Dim aRstrImgDef As RasterImageDef =
                            tr.GetObject(aRstrImg.ImageDefId, OpenMode.ForRead, True)
                        Try
                            OPDict.Add("Elevation", aRstrImg.Orientation.Origin.Z.ToString)
                            OPDict.Add("OriginX", aRstrImg.Orientation.Origin.X.ToString)
                            OPDict.Add("OriginY", aRstrImg.Orientation.Origin.Y.ToString)
                            OPDict.Add("OriginZ", aRstrImg.Orientation.Origin.Z.ToString)
                            ' Width and Height are lengths of the orientation axes, so they are in
                            ' drawing units, not pixels.
                            OPDict.Add("Width", aRstrImg.Orientation.Xaxis.Length.ToString)
                            OPDict.Add("Height", aRstrImg.Orientation.Yaxis.Length.ToString)
                            OPDict.Add("Brightness", aRstrImg.Brightness.ToString)
                            OPDict.Add("Clipped", aRstrImg.IsClipped.ToString)
                            OPDict.Add("Contrast", aRstrImg.Contrast.ToString)
                            OPDict.Add("Fade", aRstrImg.Fade.ToString)
                            OPDict.Add("ScaleX", aRstrImg.Scale.X.ToString)
                            OPDict.Add("ScaleY", aRstrImg.Scale.Y.ToString)
                            OPDict.Add("ActiveFile", aRstrImgDef.ActiveFileName)
                            OPDict.Add("ColorDepth", aRstrImgDef.ColorDepth.ToString)
                            OPDict.Add("FileType", aRstrImgDef.FileType)
                            ' Pixel size is joined as width "x" height, so a 640 by 480 image
                            ' gives "640x480".
                            OPDict.Add("Pixels", aRstrImgDef.Size.X.ToString & "x" & aRstrImgDef.Size.Y.ToString)
                            ' GetAngleTo gives an unsigned angle between 0 and pi radians to the
                            ' world X axis, which is passed to SupGenConvert.Rad2Deg.
                            OPDict.Add("Rotation", SupGenConvert.Rad2Deg(aRstrImg.Orientation.Xaxis.GetAngleTo(New Vector3d(1, 0, 0))))
                            OPDict.Add("SourceFile", aRstrImgDef.SourceFileName)
                            OPDict.Add("Closed", False)
                        Finally
                            If aRstrImgDef IsNot Nothing Then
                                aRstrImgDef.Dispose()
                            End If
                        End Try
                    Finally
                        If aRstrImg IsNot Nothing Then
                            aRstrImg.Dispose()
                        End If
                    End Try
                ' Regions are always marked closed; Perimeter stands in for a length key.
                Case "Region"
                    Dim aRegion As Region = ent
                    Try
                        OPDict.Add("Area", aRegion.Area.ToString)
                        OPDict.Add("IsPlanar", aRegion.IsPlanar.ToString)
                        OPDict.Add("Perimeter", aRegion.Perimeter.ToString)
                        OPDict.Add("Closed", True)
                    Finally
                        If aRegion IsNot Nothing Then
                            aRegion.Dispose()
                        End If
                    End Try
                Case "Solid"
                    Dim aSol As Solid = ent
                    Try
                        ' Elevation is a fixed "0" from CStr(0.0), not read from the solid.
                        OPDict.Add("Elevation", CStr(0.0))
                        OPDict.Add("Thickness", aSol.Thickness.ToString)
                        OPDict.Add("Closed", True)
                    Finally
                        If aSol IsNot Nothing Then
                            aSol.Dispose()
                        End If
                    End Try
                Case "Solid3d"
                    Dim aSol As Solid3d = ent
                    Try
                        ' Area is formatted to three decimals, so 12.34567 becomes "12.346".
                        OPDict.Add("Area", Format(aSol.Area, "0.000"))
                        ' Each mass value is stored as the ToString text of what MassProperties
                        ' returns, read again for each key.
                        OPDict.Add("Centroid", aSol.MassProperties.Centroid.ToString)
                        OPDict.Add("MomentsOfIntertia", aSol.MassProperties.MomentsOfIntertia.ToString)
                        OPDict.Add("PrincipalMoments", aSol.MassProperties.PrincipalMoments.ToString)
                        OPDict.Add("ProductsOfIntertia", aSol.MassProperties.ProductsOfIntertia.ToString)
                        OPDict.Add("RadiiOfGyration", aSol.MassProperties.RadiiOfGyration.ToString)
                        OPDict.Add("Volume", aSol.MassProperties.Volume.ToString)
                        OPDict.Add("Closed", False)
                    Finally
                        If aSol IsNot Nothing Then
                            aSol.Dispose()
                        End If
                    End Try
                Case "Spline"
                    Dim aSpline As Spline = ent
                    Try
                        ' Area and the two elevation bounds use the three-decimal format, while
                        ' Elevation is a fixed "0".
                        OPDict.Add("Area", Format(aSpline.Area, "0.000"))
                        OPDict.Add("Elevation", CStr(0.0))
                        OPDict.Add("HasFitData", aSpline.HasFitData.ToString)
                        OPDict.Add("IsPeriodic", aSpline.IsPeriodic.ToString)
                        OPDict.Add("IsPlanar", aSpline.IsPlanar.ToString)
                        OPDict.Add("IsRational", aSpline.IsRational.ToString)
                        OPDict.Add("Length2D", aSpline.GetDistanceAtParameter(aSpline.EndParam).ToString)
                        ' MinElv and MaxElv are the lowest and highest Z of the spline's extents.
                        OPDict.Add("MinElv", Format(aSpline.GeometricExtents.MinPoint.Z, "0.000"))
                        OPDict.Add("MaxElv", Format(aSpline.GeometricExtents.MaxPoint.Z, "0.000"))
                        OPDict.Add("NumControlPts", aSpline.NumControlPoints.ToString)
                        OPDict.Add("NumFitPts", aSpline.NumFitPoints.ToString)
                        ' Closed is added as a Boolean and turned into text by late conversion.
                        OPDict.Add("Closed", aSpline.Closed)
                    Finally
                        If aSpline IsNot Nothing Then
                            aSpline.Dispose()
                        End If
                    End Try
                Case "Table"
                    Dim aTable As Table = ent
                    Try
                        ' A table reports its insertion point plus row and column counts;
                        ' Elevation and InsertZ are the same value.
                        OPDict.Add("Elevation", aTable.Position.Z.ToString)
                        OPDict.Add("InsertX", aTable.Position.X.ToString)
                        OPDict.Add("InsertY", aTable.Position.Y.ToString)
                        OPDict.Add("InsertZ", aTable.Position.Z.ToString)
                        OPDict.Add("Rows", aTable.Rows.Count.ToString)
                        OPDict.Add("Cols", aTable.Columns.Count.ToString)
                        OPDict.Add("Closed", False)
                    Finally
                        If aTable IsNot Nothing Then
                            aTable.Dispose()
                        End If
                    End Try
                Case "DBText"
                    ' Single-line text stores its position, height, rotation, raw TextString and
                    ' thickness.
                    Dim aDBTxt As DBText = ent
                    Try
                        OPDict.Add("Elevation", aDBTxt.Position.Z.ToString)
                        OPDict.Add("InsertX", aDBTxt.Position.X.ToString)
                        OPDict.Add("InsertY", aDBTxt.Position.Y.ToString)
                        OPDict.Add("InsertZ", aDBTxt.Position.Z.ToString)
                        OPDict.Add("Height", aDBTxt.Height.ToString)
                        OPDict.Add("Rotation", aDBTxt.Rotation.ToString)
                        OPDict.Add("Text", aDBTxt.TextString)
                        OPDict.Add("Thickness", aDBTxt.Thickness.ToString)
                        OPDict.Add("Closed", False)
                    Finally
                        If aDBTxt IsNot Nothing Then
                            aDBTxt.Dispose()
                        End If
                    End Try
            End Select ' Properties determined by object type
            ' Clean up
        End Using
        ' The return comes after End Using, so the transaction is already disposed and the caller
        ' holds only strings.
        Return OPDict
    End Function
End Module
