Imports System.Drawing.Color
Imports System.Drawing.Bitmap
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Extension methods on RasterImage for corners, draw order, coordinate conversion and saving pixel
''' regions.
''' </summary>
Public Module SupExtRasterRef

    ''' <summary>
    ''' Method returns list of defining corners
    ''' </summary>
    ''' <param name="ImgRef">Reference to RasterImage</param>
    '''<returns>list of corner locations</returns>
    '''<remarks>last corner equals  first corner!</remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Function Corners(ByVal ImgRef As RasterImage) As List(Of Point3d)
        Corners = New List(Of Point3d)
        ' The list is closed: the last corner repeats the first, so a four-corner image gives five
        ' points.
        Corners = ImgRef.GetVertices.ToList3D
    End Function

    ''' <summary>
    ''' Method floats all entities behind the Rasterimage.
    ''' </summary>
    ''' <param name="ImgRef">Reference to RasterImage</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FloatGeometry(ByVal ImgRef As RasterImage)
        Dim IdLst As New List(Of ObjectId)
        Dim CrnLst As List(Of Point3d)
        Dim BtrRef As BlockTableRecord = CType(ImgRef.BlockId.GetObject(OpenMode.ForRead), BlockTableRecord)
        ' GetObject needs an active transaction; the draw order table is opened for write because
        ' MoveToTop changes it.
        Dim DroRef As DrawOrderTable = CType(BtrRef.DrawOrderTableId.GetObject(OpenMode.ForWrite), DrawOrderTable)

        CrnLst = ImgRef.Corners
        With ActEdt()
            Dim SltFlt As SelectionFilter
            Dim FltLst As New List(Of TypedValue)
            With FltLst
                ' A start code of "*" matches every entity type, so the filter does not restrict
                ' by type.
                .Add(New TypedValue(DxfCode.Start, "*"))
                SltFlt = New SelectionFilter(FltLst.ToArray)
            End With
            ' Uses the image outline as a crossing polygon, so entities inside it or touching it
            ' are picked.
            With .SelectCrossingPolygon(CrnLst.ToCollection, SltFlt)
                If .Status = PromptStatus.OK Then
                    For Each Id As ObjectId In .Value.GetObjectIds
                        ' The image lies inside its own outline and is always selected; skipping
                        ' it keeps it below the others.
                        If Not Id.Equals(ImgRef.ObjectId) Then
                            IdLst.CheckAdd(Id)
                        End If
                    Next
                End If
            End With
            ' Moves the selected entities above everything, and so above the image, in the block's
            ' draw order.
            DroRef.MoveToTop(IdLst.ToCollection)
        End With
    End Sub

    ''' <summary>
    ''' Method returns image file name
    ''' </summary>
    ''' <param name="ImgRef">Reference to RasterImage</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ImageFile(ByVal ImgRef As RasterImage) As String
        With CType(ImgRef.ImageDefId.GetObject(OpenMode.ForRead), RasterImageDef)
            Return .ActiveFileName
        End With
    End Function

    ''' <summary>
    ''' Method moves the raster image so that its second corner lies on its first corner.
    ''' </summary>
    ''' <param name="ImgRef">Reference to RasterImage</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub PositionUpperLeft(ByVal ImgRef As RasterImage)
        Dim SupVec As Vector3d
        Dim PntLst As List(Of Point3d)

        PntLst = ImgRef.Corners
        ' Moving by the vector from corner 1 to corner 0 puts corner 1 where corner 0 was. With
        ' corner 0 at (0,10) and corner 1 at (0,0), the image moves by (0,10).
        SupVec = PntLst.Item(1).GetVectorTo(PntLst.Item(0))
        ImgRef.TransformBy(Matrix3d.Displacement(SupVec))
    End Sub

    ''' <summary>
    ''' Method converts a world coordinate point into its corresponding pixel coordinates in the image.
    ''' </summary>
    ''' <param name="ImgRef">Reference to RasterImage</param>
    ''' <param name="ChkPnt">Location point</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function PixelCoord(ByVal ImgRef As RasterImage, ByVal ChkPnt As Point3d) As Drawing.Point
        Dim SupPnt As Point3d
        '''This is tricky because we use the original image dimension (not scaled).
        SupPnt = ChkPnt.TransformBy(ImgRef.PixelToModelTransform.Inverse)
        ' CInt rounds half to even (12.5 gives 12, 13.5 gives 14). Points off the image give pixel
        ' values outside its bounds; they are not clamped.
        Return New Drawing.Point(CInt(SupPnt.X), CInt(SupPnt.Y))
    End Function

    ''' <summary>
    '''  Method saves a rectangular section of the RasterImage to a new file.
    ''' </summary>
    ''' <param name="ImgRef">Reference to RasterImage</param>
    ''' <param name="BoxExt">extents rectangle</param>
    ''' <param name="FilNam">Format of the new file. This can be any supported image file extension (.bmp, .gif, .jpg, .png, .tif).</param>
    ''' <param name="CrpImg">rectangle in image. If set to false as default, entire image size is returned.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SaveRegion(ByVal ImgRef As RasterImage, ByVal BoxExt As Extents3d, ByVal FilNam As String, Optional ByVal CrpImg As Boolean = False)
        Dim SupMinPix As Drawing.Point
        Dim SupMaxPix As Drawing.Point

        SupMinPix = ImgRef.PixelCoord(BoxExt.MinPoint)
        ' Pixel Y grows downward, so the box's max point gives the smaller pixel Y. With min
        ' (10,200) and max (110,50), the crop rectangle is X 10, Y 50, 100 wide, 150 high.
        SupMaxPix = ImgRef.PixelCoord(BoxExt.MaxPoint)
        ' The source file is read from the definition's active file name. It stays open until this
        ' Using block ends.
        Using BitImg As New Drawing.Bitmap(ImgRef.ImageFile)
            If CrpImg Then
                Dim BitImgRct As New Drawing.Rectangle(SupMinPix.X, SupMaxPix.Y, SupMaxPix.X - SupMinPix.X, SupMinPix.Y - SupMaxPix.Y)
                ' Bitmap.Clone fails if the rectangle reaches outside the bitmap, so the box must
                ' lie within the image.
                Using BitImgCrp As Drawing.Bitmap = BitImg.Clone(BitImgRct, BitImg.PixelFormat)
                    ' The output format is chosen from the extension of the target file name.
                    BitImgCrp.Save(FilNam, FormatByExt(System.IO.Path.GetExtension(FilNam)))
                End Using
            Else
                '''This is tricky because we use the original image dimension (not scaled).
                Dim BitImgRct As New Drawing.Rectangle(SupMinPix.X, SupMinPix.Y, SupMaxPix.X - SupMinPix.X, SupMaxPix.Y - SupMinPix.Y)
                ' The output keeps the full image size, so the kept area stays at its original
                ' pixel position and the rest is white.
                Using BitImgNew As New Drawing.Bitmap(SupGenDouble.ToInteger(ImgRef.ImageWidth), SupGenDouble.ToInteger(ImgRef.ImageHeight))
                    Using Gri As Drawing.Graphics = Drawing.Graphics.FromImage(BitImgNew)
                        Gri.Clear(Drawing.Color.White)
                        ' The source and target rectangles are the same, so pixels are copied
                        ' without scaling or shifting.
                        Gri.DrawImage(BitImg, BitImgRct, BitImgRct, Drawing.GraphicsUnit.Pixel)
                    End Using
                    BitImgNew.Save(FilNam, FormatByExt(System.IO.Path.GetExtension(FilNam)))
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    '''  Method saves a rectangular section of the RasterImage to a new file.
    ''' </summary>
    ''' <param name="ImgRef">Reference to RasterImage</param>
    ''' <param name="BndPts">coordinate points of rectangle</param>
    ''' <param name="FilNam">Format of the new file. This can be any supported image file extension (.bmp, .gif, .jpg, .png, .tif).</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SaveRegion(ByVal ImgRef As RasterImage, ByVal BndPts As List(Of Point3d), ByVal FilNam As String)
        Dim BndPixPts As List(Of Drawing.Point)
        Dim PthBbnCm As Drawing.Drawing2D.GraphicsPath

        BndPixPts = New List(Of Drawing.Point)
        For Each PnbPtmm As Point3d In BndPts
            ' Each boundary point is rounded to a pixel separately, as in PixelCoord.
            BndPixPts.Add(ImgRef.PixelCoord(PnbPtmm))
        Next
        PthBbnCm = New Drawing.Drawing2D.GraphicsPath
        ' AddPolygon closes the figure itself, so the point list may be open or closed.
        PthBbnCm.AddPolygon(BndPixPts.ToArray)

        Using BitImg As New Drawing.Bitmap(ImgRef.ImageFile) 'attach new image
            Using BitImgNew As New Drawing.Bitmap(ToInteger(ImgRef.ImageWidth), ToInteger(ImgRef.ImageHeight))
                Using Gri As Drawing.Graphics = Drawing.Graphics.FromImage(BitImgNew)
                    Gri.Clear(White)
                    ' With the clip set, only pixels inside the polygon are drawn; everything
                    ' outside stays white.
                    Gri.SetClip(PthBbnCm)
                    Gri.DrawImage(BitImg, 0, 0, BitImg.Width, BitImg.Height)
                End Using
                BitImgNew.Save(FilNam, FormatByExt(System.IO.Path.GetExtension(FilNam)))
            End Using
        End Using
        PthBbnCm.Dispose()
    End Sub

    ''' <summary>
    ''' Method converts pixel coordinates to the corresponding world coordinate point in the image.
    ''' </summary>
    ''' <param name="ImgRef">Reference to RasterImage</param>
    ''' <param name="ChkPnt">Pixel coordinates</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function WorldCoord(ByVal ImgRef As RasterImage, ByVal ChkPnt As Drawing.Point) As Point3d
        ' The pixel point is placed at Z 0 before mapping it back into the drawing.
        Dim SupPnt As New Point3d(ChkPnt.X, ChkPnt.Y, 0)
        Return SupPnt.TransformBy(ImgRef.PixelToModelTransform)
    End Function

    ''' <summary>
    ''' Method converts a list of world coordinate points into a list of corresponding pixel coordinates in the image.
    ''' </summary>
    ''' <param name="ImgRef">Reference to RasterImage</param>
    ''' <param name="PntLst">list of location points</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function PixelCoords(ByVal ImgRef As RasterImage, ByVal PntLst As List(Of Point3d)) As List(Of Drawing.Point)
        Dim PixInvMat As Matrix3d 'PixelToModelTransform() orients the image in the most natural fashion, as a user would see.
        Dim PixPntLst As New List(Of Drawing.Point)
        Dim SupPnt, ChkPnt As Point3d

        ' The matrix is inverted once, not once per point.
        PixInvMat = ImgRef.PixelToModelTransform.Inverse
        For Each SupPnt In PntLst
            ChkPnt = SupPnt.TransformBy(PixInvMat)
            ' Rounds the same way as PixelCoord, so both overloads give identical pixels.
            PixPntLst.Add(New Drawing.Point(CInt(ChkPnt.X), CInt(ChkPnt.Y)))
        Next
        Return PixPntLst
    End Function

    ''' <summary>
    ''' <para>Method converts a list of pixel coordinates into the corresponding world coordinate points in the image.</para>
    ''' </summary>
    ''' <param name="ImgRef">Reference to RasterImage</param>
    ''' <param name="PntLst">list of location points</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function WorldCoords(ByVal ImgRef As RasterImage, ByVal PntLst As List(Of Drawing.Point)) As List(Of Point3d)
        Dim PixToModMat As Matrix3d
        Dim WldPntLst As New List(Of Point3d)
        Dim SupPnt As Drawing.Point
        Dim ChkPnt As Point3d

        PixToModMat = ImgRef.PixelToModelTransform
        For Each SupPnt In PntLst
            ChkPnt = New Point3d(SupPnt.X, SupPnt.Y, 0)
            WldPntLst.Add(ChkPnt.TransformBy(PixToModMat))
        Next
        Return WldPntLst
    End Function

End Module
