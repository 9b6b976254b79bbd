' Reads one drawing entity from the active document by its numeric handle and returns its
' properties as a dictionary of strings keyed by property name. A single read transaction resolves
' the handle to an object id and opens the entity. It then records entries common to every entity
' (class name, negated color index, layer, linetype, and the layout name when the owner block is a
' layout). A Select Case on the runtime class name adds the geometry and text values for that
' type. Classes not named in the Select Case return only the common entries.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.ApplicationServices
Imports ToolPac.SupGenConvert
Imports System.Speech.Synthesis
Imports ToolPac.SupExtStrings
Imports System.IO.Compression

Partial Public Module GenOther

    ''' <summary>
    ''' Needs an open active document and a handle that resolves in its database; the opened object
    ''' is treated as an Entity. Keys are added with Add, so each branch must add a given key only
    ''' once or the call throws. Numbers are converted with ToString or VB's implicit conversion, so
    ''' decimal separators follow the current culture.
    ''' </summary>
    Public Function ObjPropertiesX(ObjHnd As Long) As Dictionary(Of String, String)
        Dim MyDictData As New Dictionary(Of String, String)
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim Hnd As New Handle(ObjHnd)
            ' False asks GetObjectId not to create an id for an unknown handle, so a handle that
            ' does not resolve fails here rather than producing a new id.
            Dim ObjId As ObjectId = db.GetObjectId(False, Hnd, 0)
            Dim acEnt As Entity = tr.GetObject(ObjId, OpenMode.ForRead)
            MyDictData.Add("Type", acEnt.GetType.Name)
            ' The color index is stored negated, so index 1 gives "-1" and ByLayer (256) gives
            ' "-256"; Format with "0" drops any decimal part.
            MyDictData.Add("Color", Format(0 - acEnt.ColorIndex, "0"))
            MyDictData.Add("Layer", acEnt.Layer.ToString)
            MyDictData.Add("Linetype", acEnt.Linetype.ToString)
            ' BlockId is the owning block record; only model space and paper space records are
            ' layouts, so entities nested in block definitions get no "Layout" key.
            Dim acBlkTblRec As BlockTableRecord = tr.GetObject(acEnt.BlockId, OpenMode.ForRead)
            If acBlkTblRec.IsLayout Then
                Dim acLayout As Layout = tr.GetObject(acBlkTblRec.LayoutId, OpenMode.ForRead)
                MyDictData.Add("Layout", acLayout.LayoutName)
            End If
            ' Matching is on the exact runtime class name, so a derived class with a different
            ' name falls through with only the common entries.
            Select Case acEnt.GetType.Name
                Case "Arc"
                    Using MyArc As Arc = acEnt
                        MyDictData.Add("Area", MyArc.Area.ToString)
                        MyDictData.Add("CenterX", MyArc.Center.X.ToString)
                        MyDictData.Add("CenterY", MyArc.Center.Y.ToString)
                        MyDictData.Add("CenterZ", MyArc.Center.Z.ToString)
                        MyDictData.Add("Diameter", (MyArc.Radius * 2).ToString)
                        Dim tempD1 As Double = MyArc.StartPoint.Z
                        ' Elevation is recorded only when both arc endpoints share one Z; a tilted
                        ' arc with start Z 0 and end Z 5 gets no "Elevation" key.
                        If tempD1 = MyArc.EndPoint.Z Then MyDictData.Add("Elevation", MyArc.StartPoint.Z.ToString)
                        MyDictData.Add("EndAngle", MyArc.EndAngle.ToString)
                        MyDictData.Add("EndX", MyArc.EndPoint.X.ToString)
                        MyDictData.Add("EndY", MyArc.EndPoint.Y.ToString)
                        MyDictData.Add("EndZ", MyArc.EndPoint.Z.ToString)
                        ' Distance at EndParam measured along the curve from its start, which
                        ' gives the full arc length.
                        MyDictData.Add("Length2D", MyArc.GetDistanceAtParameter(MyArc.EndParam).ToString)
                        MyDictData.Add("Radius", MyArc.Radius.ToString)
                        MyDictData.Add("StartAngle", MyArc.StartAngle.ToString)
                        MyDictData.Add("StartX", MyArc.StartPoint.X.ToString)
                        MyDictData.Add("StartY", MyArc.StartPoint.Y.ToString)
                        MyDictData.Add("StartZ", MyArc.StartPoint.Z.ToString)
                        MyDictData.Add("Thickness", MyArc.Thickness.ToString)
                        ' The Boolean goes into a String-valued dictionary through VB conversion
                        ' and is stored as "False".
                        MyDictData.Add("Closed", False)
                    End Using
                Case "BlockReference"
                    Using MyBlkRef As BlockReference = acEnt
                        ' The referenced record may be an anonymous copy for a dynamic block, so
                        ' "Name" can differ from "EffectiveName" below, which is read from
                        ' DynamicBlockTableRecord.
                        Dim MyObjBlockTblRec As BlockTableRecord = tr.GetObject(MyBlkRef.BlockTableRecord, OpenMode.ForRead)
                        MyDictData.Add("Name", MyObjBlockTblRec.Name)
                        If MyBlkRef.IsDynamicBlock Then
                            Dim dbObjects = tr.GetObject(MyBlkRef.DynamicBlockTableRecord, OpenMode.ForRead, False)
                            Dim MyObjDynBlockTblRec As BlockTableRecord = CType(dbObjects, BlockTableRecord)
                            MyDictData.Add("EffectiveName", MyObjDynBlockTblRec.Name)
                            MyDictData.Add("IsDynamic", "True")
                        Else
                            MyDictData.Add("IsDynamic", "False")
                        End If
                        MyDictData.Add("Elevation", MyBlkRef.Position.Z.ToString)
                        MyDictData.Add("InsertX", MyBlkRef.Position.X.ToString)
                        MyDictData.Add("InsertY", MyBlkRef.Position.Y.ToString)
                        MyDictData.Add("InsertZ", MyBlkRef.Position.Z.ToString)
                        MyDictData.Add("Rotation", MyBlkRef.Rotation.ToString)
                        MyDictData.Add("XScale", MyBlkRef.ScaleFactors.X.ToString)
                        MyDictData.Add("YScale", MyBlkRef.ScaleFactors.Y.ToString)
                        MyDictData.Add("ZScale", MyBlkRef.ScaleFactors.Z.ToString)
                        MyDictData.Add("Closed", False)
                        ' Attribute values are joined into one "Text" entry. A block with no
                        ' attributes gets no "Text" key at all.
                        If MyBlkRef.AttributeCollection.Count > 0 Then
                            Dim AttText As String = ""
                            Dim AttRef As AttributeReference
                            Dim AttColl As AttributeCollection = MyBlkRef.AttributeCollection
                            ' The loop runs 1 to Count and indexes with i - 1, so a collection of
                            ' 3 reads items 0, 1 and 2.
                            For i = 1L To AttColl.Count
                                AttRef = CType(AttColl.Item(i - 1).GetObject(OpenMode.ForRead), AttributeReference)
                                ' A line break goes in front of a value only when the text
                                ' collected so far passes SupExtStrings.IsValid, so the first
                                ' value never starts with a break.
                                AttText &= IIf(SupExtStrings.IsValid(AttText), vbCrLf, "")
                                AttText &= AttRef.TextString
                            Next
                            MyDictData.Add("Text", AttText)
                        End If
                    End Using
                Case "Circle"
                    Using MyCircle As Circle = acEnt
                        MyDictData.Add("Area", MyCircle.Area.ToString)
                        MyDictData.Add("CenterX", MyCircle.Center.X.ToString)
                        MyDictData.Add("CenterY", MyCircle.Center.Y.ToString)
                        MyDictData.Add("CenterZ", MyCircle.Center.Z.ToString)
                        MyDictData.Add("Diameter", (MyCircle.Radius * 2).ToString)
                        MyDictData.Add("Elevation", MyCircle.Center.Z.ToString)
                        MyDictData.Add("Length2D", MyCircle.GetDistanceAtParameter(MyCircle.EndParam).ToString)
                        MyDictData.Add("Radius", MyCircle.Radius.ToString)
                        MyDictData.Add("Thickness", MyCircle.Thickness.ToString)
                        MyDictData.Add("Closed", False)
                    End Using
                ' All listed dimension classes share this branch because they are read only
                ' through the base Dimension members.
                Case "Dimension", "AlignedDimension", "ArcDimension", "DiametricDimension", "LineAngularDimension2", "Point3AngularDimension", "RadialDimension", "RadialDimensionLarge", "RotatedDimension"
                    Using MyDimen As Dimension = acEnt
                        MyDictData.Add("Measurement", MyDimen.Measurement.ToString)
                        ' The dimension's graphics live in their own block record; its entities
                        ' are scanned for the displayed text.
                        Dim MyBlkTblRec As BlockTableRecord = tr.GetObject(MyDimen.DimBlockId, OpenMode.ForRead)
                        Using MyBlkTblRec
                            For Each DimOid As ObjectId In MyBlkTblRec
                                Dim obj As Entity = tr.GetObject(DimOid, OpenMode.ForRead)
                                Using obj
                                    ' Only the first MText found is used. The GoTo leaves both
                                    ' loops and the nested Using blocks at once, so a second MText
                                    ' cannot add "Text" twice and throw. With no MText, no "Text"
                                    ' key is added.
                                    If obj.GetType.Name = "MText" Then
                                        Using MyMText As MText = obj
                                            MyDictData.Add("Text", MyMText.Text)
                                            GoTo skip1
                                        End Using
                                    End If
                                End Using
                            Next
                        End Using
                    End Using
' Reached both by the jump and by normal fall-through, so "Closed" is added on every path through
' the dimension branch.
skip1:
                    MyDictData.Add("Closed", False)
                Case "Ellipse"
                    Using MyEllipse As Ellipse = acEnt
                        MyDictData.Add("Area", MyEllipse.Area.ToString)
                        MyDictData.Add("Length2D", MyEllipse.GetDistanceAtParameter(MyEllipse.EndParam).ToString)
                        ' Closed comes from the ellipse itself, so a full ellipse and a partial
                        ' ellipse arc can give different values.
                        MyDictData.Add("Closed", MyEllipse.Closed.ToString)
                    End Using
                Case "Face"
                    Dim Myface As Face = acEnt
                    Using Myface
                        ' The Z range comes from the geometric extents, so a face with corners at
                        ' Z 2 and Z 7 gives MinElv "2" and MaxElv "7".
                        MyDictData.Add("MinElv", Myface.GeometricExtents.MinPoint.Z.ToString)
                        MyDictData.Add("MaxElv", Myface.GeometricExtents.MaxPoint.Z.ToString)
                    End Using
                    MyDictData.Add("Closed", True)
                Case "Hatch"
                    Dim MyHatch As Hatch = acEnt
                    Using MyHatch
                        ' A hatch records only its elevation and adds no "Closed" key.
                        MyDictData.Add("Elevation", MyHatch.Elevation.ToString)
                    End Using
                Case "Line"
                    Using MyLine As Line = acEnt
                        ' The point text has its parentheses stripped, so a start point shown as
                        ' "(1,2,3)" is stored as "1,2,3".
                        MyDictData.Add("BegPnt", MyLine.StartPoint.ToString.Replace("(", "").Replace(")", ""))
                        MyDictData.Add("EndPnt", MyLine.EndPoint.ToString.Replace("(", "").Replace(")", ""))
                        Dim tempD1 As Double = MyLine.StartPoint.Z
                        ' Same rule as for arcs: a sloped line has no single elevation, so the key
                        ' is omitted.
                        If tempD1 = MyLine.EndPoint.Z Then MyDictData.Add("Elevation", MyLine.StartPoint.Z.ToString)
                        MyDictData.Add("EndX", MyLine.EndPoint.X.ToString)
                        MyDictData.Add("EndY", MyLine.EndPoint.Y.ToString)
                        MyDictData.Add("EndZ", MyLine.EndPoint.Z.ToString)
                        ' Both lengths call DistanceTo on the same endpoints; only the Boolean
                        ' argument differs between the "Length2D" and "Length3D" entries.
                        MyDictData.Add("Length2D", DistanceTo(MyLine.StartPoint, MyLine.EndPoint, False).ToString)
                        MyDictData.Add("Length3D", DistanceTo(MyLine.StartPoint, MyLine.EndPoint, True).ToString)
                        MyDictData.Add("StartX", MyLine.StartPoint.X.ToString)
                        MyDictData.Add("StartY", MyLine.StartPoint.Y.ToString)
                        MyDictData.Add("StartZ", MyLine.StartPoint.Z.ToString)
                        MyDictData.Add("Thickness", MyLine.Thickness.ToString)
                        MyDictData.Add("Closed", False)
                    End Using
                Case "MLeader"
                    ' The MLeader's MText property is fetched by late-bound name through
                    ' CallByName, and its plain text is stored.
                    Using MyMLeader As MText = CallByName(acEnt, "MText", CallType.Get)
                        MyDictData.Add("Text", MyMLeader.Text)
                        MyDictData.Add("Closed", False)
                    End Using
                Case "Mline"
                    Using MyMline As Mline = acEnt
                        ' Multilines record closure, justification, vertex count and scale, but no
                        ' elevation.
                        MyDictData.Add("Closed", MyMline.IsClosed.ToString)
                        MyDictData.Add("Justification", MyMline.Justification.ToString)
                        MyDictData.Add("NumVertices", MyMline.NumberOfVertices.ToString)
                        MyDictData.Add("Scale", MyMline.Scale.ToString)
                    End Using
                Case "MText"
                    Using MyMText As MText = acEnt
                        MyDictData.Add("Attach", MyMText.Attachment.ToString)
                        ' Elevation and InsertZ both come from the location Z, so the two entries
                        ' always match.
                        MyDictData.Add("Elevation", MyMText.Location.Z.ToString)
                        MyDictData.Add("InsertX", MyMText.Location.X.ToString)
                        MyDictData.Add("InsertY", MyMText.Location.Y.ToString)
                        MyDictData.Add("InsertZ", MyMText.Location.Z.ToString)
                        MyDictData.Add("Height", MyMText.TextHeight.ToString)
                        MyDictData.Add("Rotation", MyMText.Rotation.ToString)
                        MyDictData.Add("Width", MyMText.Width.ToString)
                        MyDictData.Add("Text", MyMText.Text)
                        MyDictData.Add("Closed", False)
                    End Using
                Case "DBPoint"
                    Using MyDBPoint As DBPoint = acEnt
                        ' Point coordinates are stored under Node keys rather than Insert keys.
                        MyDictData.Add("Elevation", MyDBPoint.Position.Z.ToString)
                        MyDictData.Add("NodeX", MyDBPoint.Position.X.ToString)
                        MyDictData.Add("NodeY", MyDBPoint.Position.Y.ToString)
                        MyDictData.Add("NodeZ", MyDBPoint.Position.Z.ToString)
                        MyDictData.Add("Thickness", MyDBPoint.Thickness.ToString)
                        MyDictData.Add("Closed", False)
                    End Using
                Case "Polyline"
                    Using MyPline As Polyline = acEnt
                        MyDictData.Add("Area", MyPline.Area.ToString)
                        MyDictData.Add("Closed", MyPline.Closed.ToString)
                        MyDictData.Add("Elevation", MyPline.Elevation.ToString)
                        MyDictData.Add("HasBulges", MyPline.HasBulges.ToString)
                        MyDictData.Add("HasWidth", MyPline.HasWidth.ToString)
                        MyDictData.Add("IsPlanar", MyPline.IsPlanar.ToString)
                        MyDictData.Add("NumVertices", MyPline.NumberOfVertices.ToString)
                        MyDictData.Add("PlineGen", MyPline.Plinegen.ToString)
                        MyDictData.Add("Thickness", MyPline.Thickness.ToString)
                        MyDictData.Add("Width", MyPline.ConstantWidth.ToString)
                        ' Length goes through the Curve base type. The Double is added without
                        ' ToString, so VB's implicit conversion turns it into the string.
                        Dim MyPlineCurve As Curve = MyPline
                        MyDictData.Add("Length", MyPlineCurve.GetDistanceAtParameter(MyPlineCurve.EndParam))
                    End Using
                Case "Polyline2d"
                    Using MyPline2d As Polyline2d = acEnt
                        MyDictData.Add("Area", MyPline2d.Area.ToString)
                        MyDictData.Add("Closed", MyPline2d.Closed.ToString)
                        MyDictData.Add("Elevation", MyPline2d.Elevation.ToString)
                        MyDictData.Add("IsPlanar", MyPline2d.IsPlanar.ToString)
                        ' Old-style 2D polylines report the distance along the curve to EndParam
                        ' as "Length2D".
                        MyDictData.Add("Length2D", MyPline2d.GetDistanceAtParameter(MyPline2d.EndParam).ToString)
                        MyDictData.Add("Thickness", MyPline2d.Thickness.ToString)
                    End Using
                Case "RasterImage"
                    Dim MyRasterImage As RasterImage = acEnt
                    Using MyRasterImage
                        ' True lets an erased image definition still be opened, so its file
                        ' details can be read.
                        Using MyRasterImageDef As RasterImageDef = tr.GetObject(MyRasterImage.ImageDefId, OpenMode.ForRead, True)
                            MyDictData.Add("Elevation", MyRasterImage.Orientation.Origin.Z.ToString)
                            MyDictData.Add("OriginX", MyRasterImage.Orientation.Origin.X.ToString)
                            MyDictData.Add("OriginY", MyRasterImage.Orientation.Origin.Y.ToString)
                            MyDictData.Add("OriginZ", MyRasterImage.Orientation.Origin.Z.ToString)
                            ' Width and height are the lengths of the orientation axis vectors,
                            ' which give the image size in drawing units, not pixels.
                            MyDictData.Add("Width", MyRasterImage.Orientation.Xaxis.Length.ToString)
                            MyDictData.Add("Height", MyRasterImage.Orientation.Yaxis.Length.ToString)
                            MyDictData.Add("Brightness", MyRasterImage.Brightness.ToString)
                            MyDictData.Add("Clipped", MyRasterImage.IsClipped.ToString)
                            MyDictData.Add("Contrast", MyRasterImage.Contrast.ToString)
                            MyDictData.Add("Fade", MyRasterImage.Fade.ToString)
                            MyDictData.Add("ScaleX", MyRasterImage.Scale.X.ToString)
                            MyDictData.Add("ScaleY", MyRasterImage.Scale.Y.ToString)
                            MyDictData.Add("ActiveFile", MyRasterImageDef.ActiveFileName)
                            MyDictData.Add("ColorDepth", MyRasterImageDef.ColorDepth.ToString)
                            MyDictData.Add("FileType", MyRasterImageDef.FileType)
                            ' Pixel size is written as width "x" height, for example "640x480".
                            MyDictData.Add("Pixels", MyRasterImageDef.Size.X.ToString & "x" & MyRasterImageDef.Size.Y.ToString)
                            ' The angle is measured from the world X axis to the image's X axis
                            ' about the Z axis and then passed through Rad2Deg; an X axis of
                            ' (0,5,0) gives a quarter turn in radians before conversion.
                            MyDictData.Add("Rotation", Rad2Deg(New Vector3d(1, 0, 0).GetAngleTo(MyRasterImage.Orientation.Xaxis, Vector3d.ZAxis)))
                            MyDictData.Add("SourceFile", MyRasterImageDef.SourceFileName)
                            MyDictData.Add("Closed", False)
                        End Using
                    End Using
                Case "Region"
                    Using MyRegion As Region = acEnt
                        ' Regions always report "Closed" as True, and they also record perimeter
                        ' and planarity.
                        MyDictData.Add("Area", MyRegion.Area.ToString)
                        MyDictData.Add("IsPlanar", MyRegion.IsPlanar.ToString)
                        MyDictData.Add("Perimeter", MyRegion.Perimeter.ToString)
                        MyDictData.Add("Closed", True)
                    End Using
                Case "Solid"
                    Using MySolid As Solid = acEnt
                        ' Elevation is fixed at 0.0, not read from the entity, and is stored
                        ' through implicit conversion.
                        MyDictData.Add("Elevation", 0.0)
                        MyDictData.Add("Thickness", MySolid.Thickness.ToString)
                        MyDictData.Add("Closed", True)
                    End Using
                Case "Solid3d"
                    Dim MySolid3d As Solid3d = acEnt
                    Using MySolid3d
                        ' Area is rounded to three decimals, so 12.34567 is stored as "12.346".
                        MyDictData.Add("Area", Format(MySolid3d.Area, "0.000"))
                        ' Each mass value is read from MassProperties. Vector and point results
                        ' are stored through their own ToString text.
                        MyDictData.Add("Centroid", MySolid3d.MassProperties.Centroid.ToString)
                        MyDictData.Add("MomentsOfIntertia", MySolid3d.MassProperties.MomentsOfIntertia.ToString)
                        MyDictData.Add("PrincipalMoments", MySolid3d.MassProperties.PrincipalMoments.ToString)
                        MyDictData.Add("ProductsOfIntertia", MySolid3d.MassProperties.ProductsOfIntertia.ToString)
                        MyDictData.Add("RadiiOfGyration", MySolid3d.MassProperties.RadiiOfGyration.ToString)
                        MyDictData.Add("Volume", MySolid3d.MassProperties.Volume.ToString)
                        MyDictData.Add("Closed", False)
                    End Using
                Case "Spline"
                    Dim MySpline As Spline = acEnt
                    Using MySpline
                        ' Spline area and extent Z values use the same three-decimal format as the
                        ' solid's area; the other values are stored through ToString.
                        MyDictData.Add("Area", Format(MySpline.Area, "0.000"))
                        MyDictData.Add("Elevation", 0.0)
                        MyDictData.Add("HasFitData", MySpline.HasFitData.ToString)
                        MyDictData.Add("IsPeriodic", MySpline.IsPeriodic.ToString)
                        MyDictData.Add("IsPlanar", MySpline.IsPlanar.ToString)
                        MyDictData.Add("IsRational", MySpline.IsRational.ToString)
                        MyDictData.Add("Length2D", MySpline.GetDistanceAtParameter(MySpline.EndParam).ToString)
                        MyDictData.Add("MinElv", Format(MySpline.GeometricExtents.MinPoint.Z, "0.000"))
                        MyDictData.Add("MaxElv", Format(MySpline.GeometricExtents.MaxPoint.Z, "0.000"))
                        MyDictData.Add("NumControlPts", MySpline.NumControlPoints.ToString)
                        MyDictData.Add("NumFitPts", MySpline.NumFitPoints.ToString)
                        ' The spline's Closed flag is a Boolean and is stored through implicit
                        ' conversion.
                        MyDictData.Add("Closed", MySpline.Closed)
                    End Using
                Case "Table"
                    Dim MyTable As Table = acEnt
                    Using MyTable
                        MyDictData.Add("Elevation", MyTable.Position.Z.ToString)
                        MyDictData.Add("InsertX", MyTable.Position.X.ToString)
                        MyDictData.Add("InsertY", MyTable.Position.Y.ToString)
                        MyDictData.Add("InsertZ", MyTable.Position.Z.ToString)
                        ' Tables record only insertion point and row and column counts; cell
                        ' contents are not read.
                        MyDictData.Add("Rows", MyTable.Rows.Count.ToString)
                        MyDictData.Add("Cols", MyTable.Columns.Count.ToString)
                        MyDictData.Add("Closed", False)
                    End Using
                Case "DBText"
                    Dim MyDBText As DBText = acEnt
                    Using MyDBText
                        MyDictData.Add("Elevation", MyDBText.Position.Z.ToString)
                        MyDictData.Add("InsertX", MyDBText.Position.X.ToString)
                        MyDictData.Add("InsertY", MyDBText.Position.Y.ToString)
                        MyDictData.Add("InsertZ", MyDBText.Position.Z.ToString)
                        MyDictData.Add("Height", MyDBText.Height.ToString)
                        MyDictData.Add("Rotation", MyDBText.Rotation.ToString)
                        ' Single-line text stores TextString as-is. Unlike MText, it has no
                        ' attachment or width entry.
                        MyDictData.Add("Text", MyDBText.TextString)
                        MyDictData.Add("Thickness", MyDBText.Thickness.ToString)
                        MyDictData.Add("Closed", False)
                    End Using
            End Select
        End Using
        ' The transaction is disposed without Commit, which is harmless because every object was
        ' opened only for read.
        Return MyDictData
    End Function

End Module
