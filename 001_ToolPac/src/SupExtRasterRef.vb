Imports System.Drawing
Imports System.IO
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module SupExtRasterRef

  ''' <summary>
  ''' Return the corner points of a raster image
  ''' </summary>
  ''' <param name="ImgRef">Referenced raster image</param>
  ''' <returns>The four corner points of the image, taken from its vertices in the order 0, 3, 2, 1</returns>
  Public Function Corners(ImgRef As RasterImage) As List(Of Point3d)
    Dim CrnPtsLst As New List(Of Point3d)
    Dim CrnPtsEnm As Point3dCollection = ImgRef.GetVertices

    ' Taking vertex 0 and then 3, 2, 1 keeps the first vertex and reverses the winding.
    ' PositionUpperLeft and FloatGeometry both index into this order.
    CrnPtsLst.Add(CrnPtsEnm(0))
    CrnPtsLst.Add(CrnPtsEnm(3))
    CrnPtsLst.Add(CrnPtsEnm(2))
    CrnPtsLst.Add(CrnPtsEnm(1))

    Return CrnPtsLst
  End Function

  ''' <summary>
  ''' Moves all drawing objects that overlap a selected raster image to the top
  ''' of the draw order
  ''' </summary>
  ''' <param name="ImgRef">The selected raster image file</param>
  Public Sub FloatGeometry(ImgRef As RasterImage)
    Dim ObjIdsLst As New List(Of ObjectId)
    ' Both objects are opened through the caller's top transaction. The draw order table has to be
    ' writable for MoveToTop.
    Dim BloRecObj As BlockTableRecord = ImgRef.BlockId.GetObject(OpenMode.ForRead)
    Dim DwOrdTbl As DrawOrderTable = BloRecObj.DrawOrderTableId.GetObject(OpenMode.ForWrite)
    Dim CrnPtsLst As List(Of Point3d) = Corners(ImgRef)
    Dim SelFlt As SelectionFilter
    Dim FltLst As New List(Of TypedValue)
    Dim SelRes As PromptSelectionResult

    With FltLst
      ' DXF group 0 with a wildcard matches every entity type, so the filter excludes nothing by
      ' type.
      .Add(New TypedValue(0, "*"))
      SelFlt = New SelectionFilter(FltLst.ToArray)
      ' The crossing polygon follows the image outline, so anything inside it or touching it is
      ' selected.
      SelRes = SupExtEditor.ActEdt().SelectCrossingPolygon(SupExtPntCollection.ToCollection(CrnPtsLst), SelFlt)
      If SelRes.Status = PromptStatus.OK Then
        For Each ObjId As ObjectId In SelRes.Value.GetObjectIds
          ' The image itself is left out, so only the objects over it rise above it.
          If Not ObjId.Equals(ImgRef.ObjectId) Then
            SupExtObjectId.CheckAdd(ObjIdsLst, ObjId)
          End If
        Next
      End If
      ' This also runs when the selection did not succeed, and the list is then empty.
      DwOrdTbl.MoveToTop(SupExtObjectId.ToCollection(ObjIdsLst))
    End With
  End Sub

  ''' <summary>
  ''' Returns the image file path from a raster image file
  ''' </summary>
  ''' <returns>The path to the attached image's file</returns>
  Public Function ImageFile(ImgRef As RasterImage) As String
    Dim ImgDefObj As RasterImageDef = ImgRef.ImageDefId.GetObject(OpenMode.ForRead)
    ' SaveRegion opens this path as a System.Drawing bitmap, so it must name a readable image
    ' file.
    Return ImgDefObj.ActiveFileName
  End Function

  ''' <summary>
  ''' Moves a raster image by the vector from its second corner point to its first
  ''' </summary>
  ''' <param name="ImgRef">Selected raster image file</param>
  ''' <remarks>The selected image file must be a raster image</remarks>
  Public Sub PositionUpperLeft(ImgRef As RasterImage)
    Dim CrnPts As List(Of Point3d) = Corners(ImgRef)
    ' The shift runs from corner 1 (vertex 3) to corner 0 (vertex 0), which moves the image one
    ' edge length along that edge.
    Dim Disp As Vector3d = CrnPts(1).GetVectorTo(CrnPts(0))
    ImgRef.TransformBy(Matrix3d.Displacement(Disp))
  End Sub

  ''' <summary>
  ''' Returns the pixel coordinate of a referenced raster image provided
  ''' the corresponding world coordinate
  ''' </summary>
  ''' <param name="ImgRef">Referenced raster image file</param>
  ''' <param name="ChkPnt">World coordinate in model space</param>
  ''' <returns>Pixel coordinate</returns>
  Public Function PixelCoord(ImgRef As RasterImage, ChkPnt As Point3d) As System.Drawing.Point
    ' The inverse maps model space onto the pixel grid, and Z is dropped. CInt rounds to nearest
    ' with halves to even, so 12.5 gives 12 and 13.5 gives 14.
    Dim PntExt As Point3d = ChkPnt.TransformBy(ImgRef.PixelToModelTransform.Inverse)
    Return New System.Drawing.Point(CInt(PntExt.X), CInt(PntExt.Y))
  End Function

  ''' <summary>
  ''' Save the region of a raster file which corresponds to a given
  ''' extent box in world coordinates as a raster image file
  ''' </summary>
  ''' <param name="ImgRef">Referenced raster image file</param>
  ''' <param name="BoxExt">The clip extent defined by its minimum and maximum
  ''' points in world coordinates</param>
  ''' <param name="FilNam">Path of region file</param>
  ''' <param name="CrpImg">Indicates that the border only includes the pixels
  ''' contained in region</param>
  Public Sub SaveRegion(ImgRef As RasterImage, BoxExt As Extents3d, FilNam As String, Optional CrpImg As Boolean = False)
    Dim MaxPnt As System.Drawing.Point
    Dim MinPnt As System.Drawing.Point = PixelCoord(ImgRef, BoxExt.MinPoint)
    MaxPnt = PixelCoord(ImgRef, BoxExt.MaxPoint)

    Using ImgBmp As New System.Drawing.Bitmap(ImageFile(ImgRef))
      If CrpImg Then
        ' The world maximum maps to the smaller pixel row here, so it gives the top edge. For
        ' example, a minimum at pixel (10, 80) and a maximum at (60, 20) give a 50 by 60 rectangle
        ' at (10, 20).
        Dim CrpRct As New System.Drawing.Rectangle(MinPnt.X, MaxPnt.Y, MaxPnt.X - MinPnt.X, MinPnt.Y - MaxPnt.Y)
        Using RegBmp As Bitmap = ImgBmp.Clone(CrpRct, ImgBmp.PixelFormat)
          RegBmp.Save(FilNam, SupExtImage.FormatByExt(Path.GetExtension(FilNam)))
        End Using
      Else
        ' Without cropping, the output keeps the full image size. Only this rectangle is copied,
        ' at its own position, onto a white canvas.
        Dim ZonRct As New System.Drawing.Rectangle(MinPnt.X, MinPnt.Y, MaxPnt.X - MinPnt.X, MaxPnt.Y - MinPnt.Y)
        Using BlnBmp As New System.Drawing.Bitmap(SupGenDouble.ToInteger(ImgRef.ImageWidth), SupGenDouble.ToInteger(ImgRef.ImageHeight))
          Using BlnGrp As Graphics = Graphics.FromImage(BlnBmp)
            BlnGrp.Clear(System.Drawing.Color.White)
            BlnGrp.DrawImage(ImgBmp, ZonRct, ZonRct, GraphicsUnit.Pixel)
          End Using
          BlnBmp.Save(FilNam, SupExtImage.FormatByExt(Path.GetExtension(FilNam)))
        End Using
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Save the region of a raster file which corresponds to a given
  ''' closed polygon with world coordinate vertices
  ''' </summary>
  ''' <param name="ImgRef">Referenced raster image file</param>
  ''' <param name="BndPts">The clip boundary points in world coordinates</param>
  ''' <param name="FilNam">Path of region file</param>
  Public Sub SaveRegion(ImgRef As RasterImage, BndPts As List(Of Point3d), FilNam As String)
    Dim PxlPts As New List(Of System.Drawing.Point)
    For Each WrdPnt As Point3d In BndPts
      PxlPts.Add(PixelCoord(ImgRef, WrdPnt))
    Next
    ' The clip restricts the full-size draw at 0, 0 to the polygon. Pixels outside it stay white,
    ' and pixel positions match the source.
    Using DrwPth As New System.Drawing.Drawing2D.GraphicsPath
    DrwPth.AddPolygon(PxlPts.ToArray)
    Using ImgBmp As New System.Drawing.Bitmap(ImageFile(ImgRef))
      Using BlnBmp As New System.Drawing.Bitmap(SupGenDouble.ToInteger(ImgRef.ImageWidth), SupGenDouble.ToInteger(ImgRef.ImageHeight))
        Using BlnGrp As System.Drawing.Graphics = Graphics.FromImage(BlnBmp)
          BlnGrp.Clear(System.Drawing.Color.White)
          BlnGrp.SetClip(DrwPth)
          BlnGrp.DrawImage(ImgBmp, 0, 0, ImgBmp.Width, ImgBmp.Height)
        End Using
        BlnBmp.Save(FilNam, SupExtImage.FormatByExt(Path.GetExtension(FilNam)))
      End Using
    End Using
    End Using
  End Sub

  ''' <summary>
  ''' Returns the world coordinate of a referenced raster image corresponding
  ''' to the specified pixel coordinate
  ''' </summary>
  ''' <param name="ImgRef">Referenced raster image file</param>
  ''' <param name="ChkPnt">Pixel coordinate in an image file's grid</param>
  Public Function WorldCoord(ImgRef As RasterImage, ChkPnt As System.Drawing.Point) As Point3d
    ' Pixel points lie at Z = 0 before they are mapped into model space.
    Dim PntExt As Point3d = New Point3d(ChkPnt.X, ChkPnt.Y, 0)
    Return PntExt.TransformBy(ImgRef.PixelToModelTransform)
  End Function

  ''' <summary>
  ''' Returns a list of pixel coordinates corresponding to a given list of drawing
  ''' coordinates
  ''' </summary>
  ''' <param name="ImgRef">Referenced raster image file</param>
  ''' <param name="PntLst">List of model space coordinates</param>
  ''' <returns>List of pixel coordinates</returns>
  Public Function PixelCoords(ImgRef As RasterImage, PntLst As List(Of Point3d)) As List(Of System.Drawing.Point)
    Dim PxlCrds As New List(Of System.Drawing.Point)
    Dim MdlCrds As Point3d
    Dim ImgCrd As Point3d
    Dim MdlImgTrs As Matrix3d = ImgRef.PixelToModelTransform
    ' The inverse is computed once for the whole list. Assigning the Double ordinates to a Point
    ' rounds them the way CInt does.
    Dim ImgMdlTrs As Matrix3d = MdlImgTrs.Inverse

    For Each MdlCrds In PntLst
      ImgCrd = MdlCrds.TransformBy(ImgMdlTrs)
      PxlCrds.Add(New System.Drawing.Point(ImgCrd.X, ImgCrd.Y))
    Next
    Return PxlCrds
  End Function

  ''' <summary>
  ''' Returns a list of model space coordinates corresponding to a given list of
  ''' pixel coordinates
  ''' </summary>
  ''' <param name="ImgRef">Referenced raster image file</param>
  ''' <param name="PntLst">List of pixel coordinates</param>
  Public Function WorldCoords(ImgRef As RasterImage, PntLst As List(Of System.Drawing.Point)) As List(Of Point3d)
    Dim WrdCrds As New List(Of Point3d)
    Dim ImgCrd As Point3d
    Dim ImgMdlTrs As Matrix3d = ImgRef.PixelToModelTransform
    For Each PxlCrd As System.Drawing.Point In PntLst
      ImgCrd = New Point3d(PxlCrd.X, PxlCrd.Y, 0)
      WrdCrds.Add(ImgCrd.TransformBy(ImgMdlTrs))
    Next
    Return WrdCrds
  End Function

End Module
