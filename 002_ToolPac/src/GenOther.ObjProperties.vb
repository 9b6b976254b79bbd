' Reads one drawing entity from the active IntelliCAD document, identified by its numeric handle,
' and flattens its properties into a dictionary of name to text. A single transaction opens the
' entity for reading, along with any related records a branch needs: the owning block record and
' layout, a block definition, a dimension block or a raster image definition. Common keys are
' written first: Type, Color, Layer, Linetype and, when the owner is a layout, Layout. A Select
' Case on the runtime class name then adds a type-specific set. Classes not listed in the Select
' Case get only the common keys.
Imports System.Math
Imports System.IO.Compression
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Module GenOther
  ''' <summary>
  ''' ObjHnd is the raw handle value, wrapped in a Handle and resolved in the active database.
  ''' Everything is opened ForRead, so the transaction is never committed and simply ends when its
  ''' Using block disposes it. Every value is already text by the time the dictionary is returned.
  ''' </summary>
  Public Function ObjPropertiesX(ObjHnd As Long) As Dictionary(Of String, String)
    Dim DyPrps As New Dictionary(Of String, String)
    ' The active document is always used, so the handle must belong to the drawing that is
    ' currently in front.
    Dim Dwg As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
    Using TR As Transaction = Dwg.TransactionManager.StartTransaction()
      ' createIfNotFound is False, so a handle that does not exist is not turned into a new id.
      Dim ObjID As ObjectId = Dwg.GetObjectId(False, New Handle(ObjHnd), 0)
      ' The implicit cast to Entity throws InvalidCastException if the handle names a
      ' non-graphical object.
      Dim Ent As Entity = TR.GetObject(ObjID, OpenMode.ForRead)
      '
      DyPrps.Add("Type", Ent.GetType().Name)
      ' Worked example: ColorIndex 1 gives "-1", and ColorIndex 256 gives "-256".
      DyPrps.Add("Color", Format(-1 * Ent.ColorIndex, "0")) 'change color to negative color index
      DyPrps.Add("Layer", Ent.Layer.ToString())
      DyPrps.Add("Linetype", Ent.Linetype.ToString())
      '
      Dim Br As BlockTableRecord = TR.GetObject(Ent.BlockId, OpenMode.ForRead)
      Dim Lo As Layout
      If Br.IsLayout Then
        Lo = TR.GetObject(Br.LayoutId, OpenMode.ForRead)
        DyPrps.Add("Layout", Lo.LayoutName)
      End If
      ' The match is on the exact class name rather than TypeOf, so a subclass is not caught by
      ' its parent's case. This is why each concrete dimension class is listed separately.
      Select Case Ent.GetType().Name
        Case "Arc" '=========================================
          ' Each branch casts Ent to its concrete type, and the name match above guarantees that
          ' the cast succeeds.
          Using Arc As Arc = Ent
            DyPrps.Add("Area", Arc.Area.ToString)
            DyPrps.Add("CenterX", Arc.Center.X.ToString)
            DyPrps.Add("CenterY", Arc.Center.Y.ToString)
            DyPrps.Add("CenterZ", Arc.Center.Z.ToString)
            DyPrps.Add("Diameter", (Arc.Radius * 2).ToString)
            ' Elevation is reported only for a flat arc; for example, start Z 0 and end Z 5 leave
            ' the key out.
            If Arc.StartPoint.Z = Arc.EndPoint.Z Then DyPrps.Add("Elevation", Arc.StartPoint.Z.ToString)
            DyPrps.Add("EndAngle", Arc.EndAngle.ToString)
            DyPrps.Add("EndX", Arc.EndPoint.X.ToString)
            DyPrps.Add("EndY", Arc.EndPoint.Y.ToString)
            DyPrps.Add("EndZ", Arc.EndPoint.Z.ToString)
            ' Length2D is the distance along the curve from the start to EndParam. For example,
            ' radius 10 with a quarter sweep gives about 15.708.
            DyPrps.Add("Length2D", Arc.GetDistanceAtParameter(Arc.EndParam).ToString)
            DyPrps.Add("Radius", Arc.Radius.ToString)
            DyPrps.Add("StartAngle", Arc.StartAngle.ToString)
            DyPrps.Add("StartX", Arc.StartPoint.X.ToString)
            DyPrps.Add("StartY", Arc.StartPoint.Y.ToString)
            DyPrps.Add("StartZ", Arc.StartPoint.Z.ToString)
            DyPrps.Add("Thickness", Arc.Thickness.ToString)
            DyPrps.Add("Closed", CStr(False))
          End Using
        Case "BlockReference" '=================================
          Using BlkRef As BlockReference = Ent
            ' Name comes from the record the reference points at. For a dynamic block, the
            ' definition it derives from is read separately and reported as EffectiveName.
            Dim Btr As BlockTableRecord = TR.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead)
            DyPrps.Add("Name", Btr.Name)
            If BlkRef.IsDynamicBlock Then
              Dim dynBtr As BlockTableRecord = TR.GetObject(BlkRef.DynamicBlockTableRecord, OpenMode.ForRead, False)
              DyPrps.Add("EffectiveName", dynBtr.Name)
              DyPrps.Add("IsDynamic", "True")
            Else
              DyPrps.Add("IsDynamic", "False")
            End If
            ' Elevation repeats InsertZ so that callers can use the same key across entity types.
            DyPrps.Add("Elevation", BlkRef.Position.Z.ToString)
            DyPrps.Add("InsertX", BlkRef.Position.X.ToString)
            DyPrps.Add("InsertY", BlkRef.Position.Y.ToString)
            DyPrps.Add("InsertZ", BlkRef.Position.Z.ToString)
            DyPrps.Add("Rotation", BlkRef.Rotation.ToString)
            DyPrps.Add("XScale", BlkRef.ScaleFactors.X.ToString)
            DyPrps.Add("YScale", BlkRef.ScaleFactors.Y.ToString)
            DyPrps.Add("ZScale", BlkRef.ScaleFactors.Z.ToString)
            DyPrps.Add("Closed", CStr(False))
            '--- Attributes are not visible. They are only recognized as 'Blockreference'
            ' Attributes are dependent entities in the attribute collection.
            If BlkRef.AttributeCollection.Count > 0 Then
              ' All attribute values are collected into the single Text key.
              Dim sVar As String = ""
              Dim AttRef As AttributeReference
              With BlkRef.AttributeCollection
                ' The loop counts 1 to Count and subtracts 1, so the indices run from 0 to
                ' Count-1. Each TextString is appended, preceded by vbCrLf whenever IsValid
                ' accepts the text gathered so far.
                For i As Long = 1 To .Count
                  ' GetObject on the ObjectId opens the attribute through the transaction started
                  ' above.
                  AttRef = .Item(CInt(i) - 1).GetObject(OpenMode.ForRead)
                  sVar &= IIf(IsValid(sVar), vbCrLf, "") & AttRef.TextString
                Next
              End With
              DyPrps.Add("Text", sVar)
            End If
          End Using
        Case "Circle" '=========================================
          Using Circle As Circle = Ent
            DyPrps.Add("Area", Circle.Area.ToString)
            DyPrps.Add("CenterX", Circle.Center.X.ToString)
            DyPrps.Add("CenterY", Circle.Center.Y.ToString)
            DyPrps.Add("CenterZ", Circle.Center.Z.ToString)
            DyPrps.Add("Diameter", (Circle.Radius * 2).ToString)
            ' A circle's Elevation is taken straight from its centre Z.
            DyPrps.Add("Elevation", Circle.Center.Z.ToString)
            DyPrps.Add("Length2D", Circle.GetDistanceAtParameter(Circle.EndParam).ToString)
            DyPrps.Add("Radius", Circle.Radius.ToString)
            DyPrps.Add("Thickness", Circle.Thickness.ToString)
            DyPrps.Add("Closed", CStr(False))
          End Using
        ' Every dimension class shares this branch; only the measured value and the displayed text
        ' are reported.
        Case "Dimension", "AlignedDimension", "ArcDimension", "DiametricDimension", "LineAngularDimension2", "Point3AngularDimension", "RadialDimension", "RadialDimensionLarge", "RotatedDimension"
          Using Dim1 As Dimension = Ent
            DyPrps.Add("Measurement", Dim1.Measurement.ToString)
            ' The dimension's block holds its generated geometry. The first MText found in it
            ' supplies Text, and Exit For ensures the key is added only once. If the block has no
            ' MText, Text is absent.
            Using DimBlk As BlockTableRecord = TR.GetObject(Dim1.DimBlockId, OpenMode.ForRead)
              For Each DimObjId As ObjectId In DimBlk
                Using DimEnt As Entity = TR.GetObject(DimObjId, OpenMode.ForRead)
                  If DimEnt.GetType().Name = "MText" Then
                    Using MT As MText = DimEnt
                      DyPrps.Add("Text", MT.Text)
                      Exit For
                    End Using
                  End If
                End Using
              Next
            End Using
          End Using
          ' Closed is added after the Using blocks, so it is present even when no text was found.
          DyPrps.Add("Closed", CStr(False))
        Case "Ellipse" '========================================
          Using Ellipse As Ellipse = Ent
            DyPrps.Add("Area", Ellipse.Area.ToString)
            DyPrps.Add("Length2D", Ellipse.GetDistanceAtParameter(Ellipse.EndParam).ToString)
            ' An ellipse reports its own Closed flag instead of a fixed value.
            DyPrps.Add("Closed", CStr(Ellipse.Closed))
          End Using
        Case "Face" '===========================================
          Using Face As Face = Ent
            ' A face's height range is taken from the Z values of its bounding extents.
            DyPrps.Add("MinElv", Face.GeometricExtents.MinPoint.Z.ToString)
            DyPrps.Add("MaxElv", Face.GeometricExtents.MaxPoint.Z.ToString)
          End Using
          DyPrps.Add("Closed", CStr(True))
        ' Hatch contributes only Elevation, so a hatch has no Closed key.
        Case "Hatch" '========================================
          Using Hatch As Hatch = Ent
            DyPrps.Add("Elevation", Hatch.Elevation.ToString)
          End Using
        Case "Line" '=========================================
          Using Line As Line = Ent
            ' The parentheses are stripped from the point's text form, so only the comma-separated
            ' coordinates remain.
            DyPrps.Add("BegPnt", Line.StartPoint.ToString.Replace("(", "").Replace(")", ""))
            DyPrps.Add("EndPnt", Line.EndPoint.ToString.Replace("(", "").Replace(")", ""))
            ' As with arcs, Elevation is written only when both ends share the same Z.
            If Line.StartPoint.Z = Line.EndPoint.Z Then DyPrps.Add("Elevation", Line.StartPoint.Z.ToString)
            DyPrps.Add("EndX", Line.EndPoint.X.ToString)
            DyPrps.Add("EndY", Line.EndPoint.Y.ToString)
            DyPrps.Add("EndZ", Line.EndPoint.Z.ToString)
            ' SupExtPoint3d.DistanceTo is called with False for Length2D and True for Length3D.
            DyPrps.Add("Length2D", SupExtPoint3d.DistanceTo(Line.StartPoint, Line.EndPoint, False).ToString)
            DyPrps.Add("Length3D", SupExtPoint3d.DistanceTo(Line.StartPoint, Line.EndPoint, True).ToString)
            DyPrps.Add("StartX", Line.StartPoint.X.ToString)
            DyPrps.Add("StartY", Line.StartPoint.Y.ToString)
            DyPrps.Add("StartZ", Line.StartPoint.Z.ToString)
            DyPrps.Add("Thickness", Line.Thickness.ToString)
            DyPrps.Add("Closed", CStr(False))
          End Using

        Case "MLeader" '========================================
          ' The MText property is read by late binding through CallByName, so no cast to an
          ' MLeader type is needed; Text is taken from that MText.
          Using MText As MText = CallByName(Ent, "MText", CallType.Get)
            DyPrps.Add("Text", MText.Text)
            DyPrps.Add("Closed", CStr(False))
          End Using
        Case "Mline" '==========================================
          Using MLn As Mline = Ent
            ' A multiline reports Closed from IsClosed.
            DyPrps.Add("Closed", MLn.IsClosed.ToString)
            DyPrps.Add("Justification", MLn.Justification.ToString)
            DyPrps.Add("NumVertices", MLn.NumberOfVertices.ToString)
            DyPrps.Add("Scale", MLn.Scale.ToString)
          End Using
        Case "MText" '==========================================
          Using MText As MText = Ent
            DyPrps.Add("Attach", MText.Attachment.ToString)
            DyPrps.Add("Elevation", MText.Location.Z.ToString)
            DyPrps.Add("InsertX", MText.Location.X.ToString)
            DyPrps.Add("InsertY", MText.Location.Y.ToString)
            DyPrps.Add("InsertZ", MText.Location.Z.ToString)
            DyPrps.Add("Height", MText.TextHeight.ToString)
            DyPrps.Add("Rotation", MText.Rotation.ToString)
            DyPrps.Add("Width", MText.Width.ToString)
            ' Text is the MText's plain text, while Attach, Height and Width describe its frame.
            DyPrps.Add("Text", MText.Text)
            DyPrps.Add("Closed", CStr(False))
          End Using
        Case "DBPoint" '========================================
          Using Dpnt As DBPoint = Ent
            DyPrps.Add("Elevation", Dpnt.Position.Z.ToString)
            DyPrps.Add("NodeX", Dpnt.Position.X.ToString)
            DyPrps.Add("NodeY", Dpnt.Position.Y.ToString)
            DyPrps.Add("NodeZ", Dpnt.Position.Z.ToString)
            DyPrps.Add("Thickness", Dpnt.Thickness.ToString)
            DyPrps.Add("Closed", CStr(False))
          End Using
        ' Lightweight polylines carry their own Closed, HasBulges and width data.
        Case "Polyline" '=======================================
          Using Plin As Polyline = Ent
            DyPrps.Add("Area", Plin.Area.ToString)
            DyPrps.Add("Closed", Plin.Closed.ToString)
            DyPrps.Add("Elevation", Plin.Elevation.ToString)
            DyPrps.Add("HasBulges", Plin.HasBulges.ToString)
            DyPrps.Add("HasWidth", Plin.HasWidth.ToString)
            DyPrps.Add("IsPlanar", Plin.IsPlanar.ToString)
            DyPrps.Add("NumVertices", Plin.NumberOfVertices.ToString)
            DyPrps.Add("PlineGen", Plin.Plinegen.ToString)
            DyPrps.Add("Thickness", Plin.Thickness.ToString)
            DyPrps.Add("Width", Plin.ConstantWidth.ToString)
            ' The cast to Curve reaches GetDistanceAtParameter. The resulting Double is stored
            ' under Length, not Length2D, and VB converts it implicitly to String.
            With CType(Plin, Curve)
              DyPrps.Add("Length", .GetDistanceAtParameter(.EndParam))
            End With
          End Using
        Case "Polyline2d" '=====================================
          Using Plin As Polyline2d = Ent
            DyPrps.Add("Area", Plin.Area.ToString)
            DyPrps.Add("Closed", Plin.Closed.ToString)
            DyPrps.Add("Elevation", Plin.Elevation.ToString)
            DyPrps.Add("IsPlanar", Plin.IsPlanar.ToString)
            DyPrps.Add("Length2D", Plin.GetDistanceAtParameter(Plin.EndParam).ToString)
            DyPrps.Add("Thickness", Plin.Thickness.ToString)
          End Using
        Case "RasterImage" '====================================
          Using RsIm As RasterImage = Ent
            ' The image definition is opened with openErased True and supplies the file and pixel
            ' information.
            Using RsDef As RasterImageDef = TR.GetObject(RsIm.ImageDefId, OpenMode.ForRead, True)
              DyPrps.Add("Elevation", RsIm.Orientation.Origin.Z.ToString)
              DyPrps.Add("OriginX", RsIm.Orientation.Origin.X.ToString)
              DyPrps.Add("OriginY", RsIm.Orientation.Origin.Y.ToString)
              DyPrps.Add("OriginZ", RsIm.Orientation.Origin.Z.ToString)
              ' Width and Height are the lengths of the orientation axes in drawing units. Pixel
              ' size is reported separately, for example Pixels "1024x768".
              DyPrps.Add("Width", RsIm.Orientation.Xaxis.Length.ToString)
              DyPrps.Add("Height", RsIm.Orientation.Yaxis.Length.ToString)
              DyPrps.Add("Brightness", RsIm.Brightness.ToString)
              DyPrps.Add("Clipped", RsIm.IsClipped.ToString)
              DyPrps.Add("Contrast", RsIm.Contrast.ToString)
              DyPrps.Add("Fade", RsIm.Fade.ToString)
              DyPrps.Add("ScaleX", RsIm.Scale.X.ToString)
              DyPrps.Add("ScaleY", RsIm.Scale.Y.ToString)
              DyPrps.Add("ActiveFile", RsDef.ActiveFileName)
              DyPrps.Add("ColorDepth", RsDef.ColorDepth.ToString)
              DyPrps.Add("FileType", RsDef.FileType)
              DyPrps.Add("Pixels", RsDef.Size.X.ToString & "x" & RsDef.Size.Y.ToString)
              ' GetAngleTo returns an unsigned angle between 0 and pi, so the image X axis turned
              ' +90° or -90° from world X both give 90 after Rad2Deg.
              DyPrps.Add("Rotation", CStr(Rad2Deg(RsIm.Orientation.Xaxis.GetAngleTo(New Vector3d(1, 0, 0)))))
              DyPrps.Add("SourceFile", RsDef.SourceFileName)
              DyPrps.Add("Closed", CStr(False))
            End Using
          End Using
        Case "Region" ' ========================================
          Using Reg As Region = Ent
            DyPrps.Add("Area", Reg.Area.ToString)
            DyPrps.Add("IsPlanar", Reg.IsPlanar.ToString)
            DyPrps.Add("Perimeter", Reg.Perimeter.ToString)
            DyPrps.Add("Closed", CStr(True))
          End Using
        Case "Solid" ' ==========================================
          Using Solid As Solid = Ent
            ' Elevation is written as a fixed "0" here, not read from the entity.
            DyPrps.Add("Elevation", CStr(0))
            DyPrps.Add("Thickness", Solid.Thickness.ToString)
            DyPrps.Add("Closed", CStr(True))
          End Using
        Case "Solid3d" ' ========================================
          Using Solid As Solid3d = Ent
            ' Area is formatted to three decimals, so 12.3456 becomes "12.346".
            DyPrps.Add("Area", Format(Solid.Area, "0.000"))
            ' The mass-property keys mirror the API member names exactly, spelling included, so
            ' callers must look them up with the same spelling.
            DyPrps.Add("Centroid", Solid.MassProperties.Centroid.ToString)
            DyPrps.Add("MomentsOfIntertia", Solid.MassProperties.MomentsOfIntertia.ToString)
            DyPrps.Add("PrincipalMoments", Solid.MassProperties.PrincipalMoments.ToString)
            DyPrps.Add("ProductsOfIntertia", Solid.MassProperties.ProductsOfIntertia.ToString)
            DyPrps.Add("RadiiOfGyration", Solid.MassProperties.RadiiOfGyration.ToString)
            DyPrps.Add("Volume", Solid.MassProperties.Volume.ToString)
            DyPrps.Add("Closed", CStr(False))
          End Using
        Case "Spline" ' ========================================
          Using Splin As Spline = Ent
            DyPrps.Add("Area", Format(Splin.Area, "0.000"))
            ' A spline's Elevation is also a fixed "0"; its real height range is given by MinElv
            ' and MaxElv.
            DyPrps.Add("Elevation", CStr(0))
            DyPrps.Add("HasFitData", Splin.HasFitData.ToString)
            DyPrps.Add("IsPeriodic", Splin.IsPeriodic.ToString)
            DyPrps.Add("IsPlanar", Splin.IsPlanar.ToString)
            DyPrps.Add("IsRational", Splin.IsRational.ToString)
            DyPrps.Add("Length2D", Splin.GetDistanceAtParameter(Splin.EndParam).ToString)
            ' The extents Z values are formatted to three decimals, the same as Area.
            DyPrps.Add("MinElv", Format(Splin.GeometricExtents.MinPoint.Z, "0.000"))
            DyPrps.Add("MaxElv", Format(Splin.GeometricExtents.MaxPoint.Z, "0.000"))
            DyPrps.Add("NumControlPts", Splin.NumControlPoints.ToString)
            DyPrps.Add("NumFitPts", Splin.NumFitPoints.ToString)
            DyPrps.Add("Closed", CStr(Splin.Closed))
          End Using
        Case "Table" ' =========================================
          Using Tbl As Table = Ent
            DyPrps.Add("Elevation", Tbl.Position.Z.ToString)
            DyPrps.Add("InsertX", Tbl.Position.X.ToString)
            DyPrps.Add("InsertY", Tbl.Position.Y.ToString)
            DyPrps.Add("InsertZ", Tbl.Position.Z.ToString)
            ' Rows and Cols are the counts of the table's row and column collections.
            DyPrps.Add("Rows", Tbl.Rows.Count.ToString)
            DyPrps.Add("Cols", Tbl.Columns.Count.ToString)
            DyPrps.Add("Closed", CStr(False))
          End Using
        Case "DBText" ' ========================================
          Using DBtxt As DBText = Ent
            DyPrps.Add("Elevation", DBtxt.Position.Z.ToString)
            DyPrps.Add("InsertX", DBtxt.Position.X.ToString)
            DyPrps.Add("InsertY", DBtxt.Position.Y.ToString)
            DyPrps.Add("InsertZ", DBtxt.Position.Z.ToString)
            DyPrps.Add("Height", DBtxt.Height.ToString)
            DyPrps.Add("Rotation", DBtxt.Rotation.ToString)
            ' DBText uses TextString for Text, where MText uses Text.
            DyPrps.Add("Text", DBtxt.TextString)
            DyPrps.Add("Thickness", DBtxt.Thickness.ToString)
            DyPrps.Add("Closed", CStr(False))
          End Using
      End Select
    End Using
    ' The dictionary is returned after the transaction has been disposed; each entity type fills
    ' its own set of keys.
    Return DyPrps
  End Function
End Module
