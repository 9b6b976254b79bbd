' Reads one drawing object from the active document, located by its handle, and flattens its
' properties into a dictionary of strings keyed by property name. A read-only transaction opens
' the entity. Common keys go in first: type, color, layer, linetype and, for layout-owned
' entities, the layout name. A Select Case on the runtime class name then adds the keys for that
' class, and a class not listed returns only the common keys. Numbers are turned into text with
' ToString or Format, so they follow the current culture's number format.
#Region "Imports"

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors

#End Region

Partial Public Module GenOther

#Region "Obj"

    ''' <summary>
    ''' Takes the entity's handle as a Long and builds a new dictionary on each call. Booleans and
    ''' Doubles added to it are stored as text, because VB converts them implicitly, so False
    ''' becomes "False". Which keys exist depends on the entity class, so callers should test with
    ''' ContainsKey. Hatch is the only listed class that adds no "Closed" key, and unmatched classes
    ''' add none either.
    ''' </summary>
    Public Function ObjPropertiesX(ObjHnd As Long) As Dictionary(Of String, String)
        Dim Dic As New Dictionary(Of String, String)
        Dim acCurDb As Database
        ' The handle is resolved against whichever document is active at call time, so it must
        ' belong to that drawing's database.
        acCurDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        ' The transaction is never committed because only reads take place. Disposing it when the
        ' Using block ends, after Return has its value, ends every object opened through it.
        Using Tr As Transaction = acCurDb.TransactionManager.StartTransaction()

            ' Builds a Handle from the numeric value and looks up its ObjectId without creating a
            ' new one, which is what the False argument asks for.
            Dim id As ObjectId = acCurDb.GetObjectId(False, New Handle(ObjHnd), 0)
            ' The opened object is assigned to an Entity. A handle that names a non-entity object,
            ' such as a layer record, therefore fails here with a cast error.
            Dim eEnt As Entity = Tr.GetObject(id, OpenMode.ForRead)

            ' Type holds the exact runtime class name, the same string the Select Case below
            ' switches on, e.g. "Line" or "BlockReference".
            Dic.Add("Type", eEnt.GetType().Name)
            ' Stores the color index negated as a whole number, so index 3 is stored as "-3".
            Dic.Add("Color", Format(-eEnt.ColorIndex, "0"))
            Dic.Add("Layer", eEnt.Layer.ToString)
            Dic.Add("Linetype", eEnt.Linetype.ToString)
            ' BlockId is the block that owns the entity. Opening it shows whether the entity lies
            ' in a layout or inside an ordinary block definition.
            Dim acBlkTblRec As BlockTableRecord = Tr.GetObject(eEnt.BlockId, OpenMode.ForRead)
            ' Only layout blocks carry a Layout object, so entities inside a plain block
            ' definition get no "Layout" key.
            If (acBlkTblRec.IsLayout) Then
                Dim acLayout As Layout = Tr.GetObject(acBlkTblRec.LayoutId, OpenMode.ForRead)
                Dic.Add("Layout", acLayout.LayoutName)
            End If

            ' Matching is on the exact class name, so a derived class that isn't listed, such as
            ' Polyline3d, takes no branch. Each branch uses Dictionary.Add, which throws on a key
            ' already present, so a branch must not repeat one of the common keys above.
            Select Case eEnt.GetType().Name

                Case "Arc"
                    ' The Using cast gives a typed view of the same entity, and every branch below
                    ' follows this pattern.
                    Using Arc As Arc = eEnt
                        With Dic
                            .Add("Area", Arc.Area.ToString)
                            .Add("CenterX", Arc.Center.X.ToString)
                            .Add("CenterY", Arc.Center.Y.ToString)
                            .Add("CenterZ", Arc.Center.Z.ToString)
                            .Add("Diameter", (Arc.Radius * 2).ToString)
                            ' Elevation is added only when both ends share a Z value. Start Z 5
                            ' and end Z 5 gives "5", while start Z 5 and end Z 7 leaves the key
                            ' out.
                            If Arc.StartPoint.Z = Arc.EndPoint.Z Then .Add("Elevation", Arc.StartPoint.Z.ToString)
                            ' Angles are stored as the API gives them, in radians.
                            .Add("EndAngle", Arc.EndAngle.ToString)
                            .Add("EndX", Arc.EndPoint.X.ToString)
                            .Add("EndY", Arc.EndPoint.Y.ToString)
                            .Add("EndZ", Arc.EndPoint.Z.ToString)
                            ' This is the distance along the curve from its start to its end
                            ' parameter, which is the arc length. A radius 2 arc sweeping a
                            ' quarter turn gives about 3.1416.
                            .Add("Length2D", Arc.GetDistanceAtParameter(Arc.EndParam).ToString)
                            .Add("Radius", Arc.Radius.ToString)
                            .Add("StartAngle", Arc.StartAngle.ToString)
                            .Add("StartX", Arc.StartPoint.X.ToString)
                            .Add("StartY", Arc.StartPoint.Y.ToString)
                            .Add("StartZ", Arc.StartPoint.Z.ToString)
                            .Add("Thickness", Arc.Thickness.ToString)
                            ' The Boolean False is stored as the string "False".
                            .Add("Closed", False)
                        End With
                    End Using

                Case "BlockReference"
                    Using Bref As BlockReference = eEnt
                        Dim BrefDef As BlockTableRecord = Tr.GetObject(Bref.BlockTableRecord, OpenMode.ForRead)
                        Dic.Add("Name", BrefDef.Name)
                        ' When the referenced definition reports itself dynamic,
                        ' DynamicBlockTableRecord is opened and its name is stored under
                        ' EffectiveName. Otherwise only IsDynamic "False" is added, with no
                        ' EffectiveName key.
                        If BrefDef.IsDynamicBlock Then
                            Dim DynBrefDef As BlockTableRecord = Tr.GetObject(Bref.DynamicBlockTableRecord, OpenMode.ForRead, False)
                            Dic.Add("EffectiveName", DynBrefDef.Name)
                            Dic.Add("IsDynamic", "True")
                        Else
                            Dic.Add("IsDynamic", "False")
                        End If
                        ' Elevation and InsertZ both come from the insertion point's Z, so the two
                        ' always match.
                        Dic.Add("Elevation", Bref.Position.Z.ToString)
                        Dic.Add("InsertX", Bref.Position.X.ToString)
                        Dic.Add("InsertY", Bref.Position.Y.ToString)
                        Dic.Add("InsertZ", Bref.Position.Z.ToString)
                        Dic.Add("Rotation", Bref.Rotation.ToString)
                        Dic.Add("XScale", Bref.ScaleFactors.X.ToString)
                        Dic.Add("YScale", Bref.ScaleFactors.Y.ToString)
                        Dic.Add("ZScale", Bref.ScaleFactors.Z.ToString)
                        Dic.Add("Closed", False)

                        ' All attribute texts are joined into one "Text" value. A reference
                        ' without attributes gets no "Text" key.
                        If Bref.AttributeCollection.Count > 0 Then
                            Dim tx As String = ""
                            Dim acAttRef As AttributeReference
                            Dim Atc As AttributeCollection = Bref.AttributeCollection
                            ' The counter runs from 1 to Count while the collection is indexed
                            ' from zero, hence the AtcAtr - 1.
                            For AtcAtr As Long = 1 To Atc.Count
                                ' Each item is an ObjectId, and GetObject on it opens the
                                ' attribute through the transaction started above.
                                acAttRef = Atc.Item(CInt(AtcAtr - 1)).GetObject(OpenMode.ForRead)
                                ' A CRLF separator is put in front of the next attribute only when
                                ' SupExtStrings.IsValid accepts the text gathered so far.
                                tx = tx & IIf(SupExtStrings.IsValid(tx), vbCrLf, "")
                                tx = tx & acAttRef.TextString
                            Next
                            Dic.Add("Text", tx)
                        End If
                    End Using

                Case "Circle"
                    Using Circle As Circle = eEnt
                        With Dic
                            .Add("Area", Circle.Area.ToString)
                            .Add("CenterX", Circle.Center.X.ToString)
                            .Add("CenterY", Circle.Center.Y.ToString)
                            .Add("CenterZ", Circle.Center.Z.ToString)
                            .Add("Diameter", (Circle.Radius * 2).ToString)
                            .Add("Elevation", Circle.Center.Z.ToString)
                            ' For a full circle the start-to-end distance is the circumference, so
                            ' radius 1 gives about 6.2832.
                            .Add("Length2D", Circle.GetDistanceAtParameter(Circle.EndParam).ToString)
                            .Add("Radius", Circle.Radius.ToString)
                            .Add("Thickness", Circle.Thickness.ToString)
                            .Add("Closed", False)
                        End With
                    End Using

                ' The base Dimension name and each listed subclass name all lead to the same
                ' branch, because matching is by exact class name.
                Case "Dimension", "AlignedDimension", "ArcDimension", "DiametricDimension",
                    "LineAngularDimension2", "Point3AngularDimension", "RadialDimension", "RadialDimensionLarge", "RotatedDimension"
                    Using dbj As Dimension = eEnt
                        Dic.Add("Measurement", dbj.Measurement.ToString)
                        ' DimBlockId is the anonymous block that holds the dimension's drawn
                        ' graphics. Its entities are scanned for the displayed text.
                        Using BTR As BlockTableRecord = Tr.GetObject(dbj.DimBlockId, OpenMode.ForRead)
                            For Each objID As ObjectId In BTR
                                Using eEnt2 As Entity = Tr.GetObject(objID, OpenMode.ForRead)
                                    If eEnt2.GetType().Name = "MText" Then
                                        Using MTxt As MText = eEnt2
                                            ' The first MText found supplies Text, with each "/P"
                                            ' sequence replaced by a line break. Exit For stops
                                            ' the scan, so a second MText cannot cause a
                                            ' duplicate-key error, and the enclosing Using blocks
                                            ' still end as the loop exits. A dimension with no
                                            ' MText gets no "Text" key.
                                            Dic.Add("Text", MTxt.Text.Replace("/P", vbCrLf))
                                            Exit For 'Just use the first one
                                        End Using
                                    End If
                                End Using
                            Next
                        End Using
                    End Using
                    ' This runs after the Using blocks, so Closed is stored whichever way the loop
                    ' ended.
                    Dic.Add("Closed", False)

                Case "Ellipse"
                    Using Ellipse As Ellipse = eEnt
                        With Dic
                            .Add("Area", Ellipse.Area.ToString)
                            ' Closed is the Ellipse's own Boolean, stored as "True" or "False".
                            .Add("Length2D", Ellipse.GetDistanceAtParameter(Ellipse.EndParam).ToString)
                            .Add("Closed", Ellipse.Closed)
                        End With
                    End Using

                Case "Face"
                    Using Face As Face = eEnt
                        With Dic
                            ' MinElv and MaxElv are the lowest and highest Z of the face's
                            ' bounding box, stored without rounding.
                            .Add("MinElv", Face.GeometricExtents.MinPoint.Z.ToString)
                            .Add("MaxElv", Face.GeometricExtents.MaxPoint.Z.ToString)
                        End With
                    End Using
                    ' A Face is always reported as closed.
                    Dic.Add("Closed", True)

                Case "Hatch"
                    Using Hatch As Hatch = eEnt
                        With Dic
                            ' Hatch adds only its elevation and no "Closed" key.
                            .Add("Elevation", Hatch.Elevation.ToString)
                        End With
                    End Using

                Case "Line"
                    Using Line As Line = eEnt
                        With Dic
                            ' Point3d.ToString gives text such as "(1,2,3)", and stripping the
                            ' parentheses leaves "1,2,3".
                            .Add("BegPnt", Line.StartPoint.ToString.Replace("(", "").Replace(")", ""))
                            .Add("EndPnt", Line.EndPoint.ToString.Replace("(", "").Replace(")", ""))
                            If Line.StartPoint.Z = Line.EndPoint.Z Then .Add("Elevation", Line.StartPoint.Z.ToString)
                            .Add("EndX", Line.EndPoint.X.ToString)
                            .Add("EndY", Line.EndPoint.Y.ToString)
                            .Add("EndZ", Line.EndPoint.Z.ToString)
                            ' Both lengths come from SupExtPoint3d.DistanceTo on the same two
                            ' points, with False for Length2D and True for Length3D.
                            .Add("Length2D", SupExtPoint3d.DistanceTo(Line.StartPoint, Line.EndPoint, False).ToString)
                            .Add("Length3D", SupExtPoint3d.DistanceTo(Line.StartPoint, Line.EndPoint, True).ToString)
                            .Add("StartX", Line.StartPoint.X.ToString)
                            .Add("StartY", Line.StartPoint.Y.ToString)
                            .Add("StartZ", Line.StartPoint.Z.ToString)
                            .Add("Thickness", Line.Thickness.ToString)
                            .Add("Closed", False)
                        End With
                    End Using

                Case "MLeader"
                    ' The MText is fetched by late binding through CallByName, which reads the
                    ' leader's MText property at run time. Its "/P" sequences become line breaks,
                    ' as in the other text branches.
                    Using MText As MText = CallByName(eEnt, "MText", CallType.Get)
                        Dic.Add("Text", MText.Text.Replace("/P", vbCrLf))
                        Dic.Add("Closed", False)
                    End Using

                Case "Mline"
                    Using Mline As Mline = eEnt
                        With Dic
                            ' Here Closed is stored through an explicit ToString, which gives the
                            ' same "True" or "False" text as the implicit conversion elsewhere.
                            .Add("Closed", Mline.IsClosed.ToString)
                            .Add("Justification", Mline.Justification.ToString)
                            .Add("NumVertices", Mline.NumberOfVertices.ToString)
                            .Add("Scale", Mline.Scale.ToString)
                        End With
                    End Using

                Case "MText"
                    Using MText As MText = eEnt
                        With Dic
                            .Add("Attach", MText.Attachment.ToString)
                            .Add("Elevation", MText.Location.Z.ToString)
                            .Add("InsertX", MText.Location.X.ToString)
                            .Add("InsertY", MText.Location.Y.ToString)
                            .Add("InsertZ", MText.Location.Z.ToString)
                            .Add("Height", MText.TextHeight.ToString)
                            .Add("Rotation", MText.Rotation.ToString)
                            .Add("Width", MText.Width.ToString)
                            ' Text is the content the MText Text property returns, with "/P"
                            ' turned into CRLF.
                            .Add("Text", MText.Text.Replace("/P", vbCrLf))
                            .Add("Closed", False)
                        End With
                    End Using

                Case "DBPoint"
                    ' The position's Z is stored under both Elevation and NodeZ.
                    Using Point As DBPoint = eEnt
                        With Dic
                            .Add("Elevation", Point.Position.Z.ToString)
                            .Add("NodeX", Point.Position.X.ToString)
                            .Add("NodeY", Point.Position.Y.ToString)
                            .Add("NodeZ", Point.Position.Z.ToString)
                            .Add("Thickness", Point.Thickness.ToString)
                            .Add("Closed", False)
                        End With
                    End Using

                Case "Polyline"
                    Using Poly As Polyline = eEnt
                        With Dic
                            .Add("Area", Poly.Area.ToString)
                            ' Closed, HasBulges, HasWidth and IsPlanar are Booleans, stored as
                            ' "True" or "False".
                            .Add("Closed", Poly.Closed.ToString)
                            .Add("Elevation", Poly.Elevation.ToString)
                            .Add("HasBulges", Poly.HasBulges.ToString)
                            .Add("HasWidth", Poly.HasWidth.ToString)
                            .Add("IsPlanar", Poly.IsPlanar.ToString)
                            .Add("NumVertices", Poly.NumberOfVertices.ToString)
                            .Add("PlineGen", Poly.Plinegen.ToString)
                            .Add("Thickness", Poly.Thickness.ToString)
                            .Add("Width", Poly.ConstantWidth.ToString)
                            ' This branch names the curve length "Length" rather than "Length2D",
                            ' and the Double is converted to text implicitly.
                            .Add("Length", Poly.GetDistanceAtParameter(Poly.EndParam))
                        End With
                    End Using

                Case "Polyline2d"
                    Using Poly As Polyline2d = eEnt
                        With Dic
                            .Add("Area", Poly.Area.ToString)
                            .Add("Closed", Poly.Closed.ToString)
                            .Add("Elevation", Poly.Elevation.ToString)
                            .Add("IsPlanar", Poly.IsPlanar.ToString)
                            ' Length2D is the distance along the polyline from its start parameter
                            ' to its end parameter.
                            .Add("Length2D", Poly.GetDistanceAtParameter(Poly.EndParam).ToString)
                            .Add("Thickness", Poly.Thickness.ToString)
                        End With
                    End Using

                Case "RasterImage"
                    Using Image As RasterImage = eEnt
                        ' The image definition is opened with openErased True, so it is read even
                        ' if it has been erased.
                        Using Imgdef As RasterImageDef = Tr.GetObject(Image.ImageDefId, OpenMode.ForRead, True)
                            With Dic
                                .Add("Elevation", Image.Orientation.Origin.Z.ToString)
                                .Add("OriginX", Image.Orientation.Origin.X.ToString)
                                .Add("OriginY", Image.Orientation.Origin.Y.ToString)
                                .Add("OriginZ", Image.Orientation.Origin.Z.ToString)
                                ' Width and Height are the lengths of the image's orientation axis
                                ' vectors, so an X axis of length 100 gives Width "100".
                                .Add("Width", Image.Orientation.Xaxis.Length.ToString)
                                .Add("Height", Image.Orientation.Yaxis.Length.ToString)
                                .Add("Brightness", Image.Brightness.ToString)
                                .Add("Clipped", Image.IsClipped.ToString)
                                .Add("Contrast", Image.Contrast.ToString)
                                .Add("Fade", Image.Fade.ToString)
                                .Add("ScaleX", Image.Scale.X.ToString)
                                .Add("ScaleY", Image.Scale.Y.ToString)
                                .Add("ActiveFile", Imgdef.ActiveFileName)
                                .Add("ColorDepth", Imgdef.ColorDepth.ToString)
                                .Add("FileType", Imgdef.FileType)
                                ' The pixel size is written as X by Y, e.g. "640x480".
                                .Add("Pixels", Imgdef.Size.X.ToString & "x" & Imgdef.Size.Y.ToString)
                                ' GetAngleTo returns the unsigned angle between the image's X axis
                                ' and world X, from 0 to pi radians. The value
                                ' SupGenConvert.Rad2Deg returns for it is stored as text.
                                .Add("Rotation", SupGenConvert.Rad2Deg(Image.Orientation.Xaxis.GetAngleTo(New Vector3d(1, 0, 0))))
                                .Add("SourceFile", Imgdef.SourceFileName)
                                .Add("Closed", False)
                            End With
                        End Using
                    End Using

                Case "Region"
                    Using Region As Region = eEnt
                        With Dic
                            .Add("Area", Region.Area.ToString)
                            .Add("IsPlanar", Region.IsPlanar.ToString)
                            .Add("Perimeter", Region.Perimeter.ToString)
                            ' A Region is always reported as closed.
                            .Add("Closed", True)
                        End With
                    End Using

                Case "Solid"
                    Using Solid As Solid = eEnt
                        With Dic
                            ' CStr(0.0) gives "0", so a Solid always reports elevation "0" instead
                            ' of reading one from the entity.
                            .Add("Elevation", CStr(0.0))
                            .Add("Thickness", Solid.Thickness.ToString)
                            .Add("Closed", True)
                        End With
                    End Using

                Case "Solid3d"
                    Using Solid As Solid3d = eEnt
                        With Dic
                            ' The area is rounded to three decimals, so 12.34567 becomes "12.346".
                            .Add("Area", Format(Solid.Area, "0.000"))
                            ' The mass property values are stored through ToString, so point and
                            ' vector values keep their parenthesised form such as "(1,2,3)".
                            .Add("Centroid", Solid.MassProperties.Centroid.ToString)
                            .Add("MomentsOfIntertia", Solid.MassProperties.MomentsOfIntertia.ToString)
                            .Add("PrincipalMoments", Solid.MassProperties.PrincipalMoments.ToString)
                            .Add("ProductsOfIntertia", Solid.MassProperties.ProductsOfIntertia.ToString)
                            .Add("RadiiOfGyration", Solid.MassProperties.RadiiOfGyration.ToString)
                            .Add("Volume", Solid.MassProperties.Volume.ToString)
                            .Add("Closed", False)
                        End With
                    End Using

                Case "Spline"
                    Using Spline As Spline = eEnt
                        With Dic
                            .Add("Area", Format(Spline.Area, "0.000"))
                            ' As with Solid, the elevation is the fixed text "0".
                            .Add("Elevation", CStr(0.0))
                            .Add("HasFitData", Spline.HasFitData.ToString)
                            .Add("IsPeriodic", Spline.IsPeriodic.ToString)
                            .Add("IsPlanar", Spline.IsPlanar.ToString)
                            .Add("IsRational", Spline.IsRational.ToString)
                            .Add("Length2D", Spline.GetDistanceAtParameter(Spline.EndParam).ToString)
                            ' MinElv and MaxElv are the Z range of the spline's bounding box,
                            ' rounded to three decimals.
                            .Add("MinElv", Format(Spline.GeometricExtents.MinPoint.Z, "0.000"))
                            .Add("MaxElv", Format(Spline.GeometricExtents.MaxPoint.Z, "0.000"))
                            .Add("NumControlPts", Spline.NumControlPoints.ToString)
                            .Add("NumFitPts", Spline.NumFitPoints.ToString)
                            .Add("Closed", Spline.Closed)
                        End With
                    End Using

                Case "Table"
                    Using Ts As Table = eEnt
                        With Dic
                            .Add("Elevation", Ts.Position.Z.ToString)
                            .Add("InsertX", Ts.Position.X.ToString)
                            .Add("InsertY", Ts.Position.Y.ToString)
                            .Add("InsertZ", Ts.Position.Z.ToString)
                            ' Rows and Cols are the counts of the table's row and column
                            ' collections.
                            .Add("Rows", Ts.Rows.Count.ToString)
                            .Add("Cols", Ts.Columns.Count.ToString)
                            .Add("Closed", False)
                        End With
                    End Using

                Case "DBText"
                    Using Text As DBText = eEnt
                        With Dic
                            .Add("Elevation", Text.Position.Z.ToString)
                            .Add("InsertX", Text.Position.X.ToString)
                            .Add("InsertY", Text.Position.Y.ToString)
                            .Add("InsertZ", Text.Position.Z.ToString)
                            .Add("Height", Text.Height.ToString)
                            .Add("Rotation", Text.Rotation.ToString)
                            ' TextString is stored as it is, with no line-break replacement as in
                            ' the MText branches.
                            .Add("Text", Text.TextString)
                            .Add("Thickness", Text.Thickness.ToString)
                            .Add("Closed", False)
                        End With
                    End Using

            End Select
            Return Dic
        End Using
    End Function

#End Region

End Module
