' Helpers that tie an AutoCAD raster image to its source bitmap: corner points, draw order, moving
' the image, and mapping between model points and pixel positions through PixelToModelTransform
' and its inverse. The save routines read the bitmap from the definition's active file rather than
' from what is displayed. They write the output in a format chosen from the target file's
' extension.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Drawing
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Public Module SupExtRasterRef

    Public Function Corners(ByVal ImgRef As RasterImage) As List(Of Point3d)
        Corners = New List(Of Point3d)
        Return SupExtPntCollection.ToList3d(ImgRef.GetVertices)
    End Function

    ''' <summary>
    ''' Moves every entity that crosses the image's corner polygon to the top of the owning block's
    ''' draw order, so it shows above the image. The filter on code 0 with "*" accepts any entity
    ''' type, and the image itself is left out. If the selection fails, MoveToTop receives an empty
    ''' collection.
    ''' </summary>
    Public Sub FloatGeometry(ByVal ImgRef As RasterImage)

        Dim ActOids As List(Of ObjectId) = New List(Of ObjectId)
        Dim DrwOrdOid As ObjectId = ImgRef.BlockId
        DrwOrdOid = CType(DrwOrdOid.GetObject(OpenMode.ForRead), BlockTableRecord).DrawOrderTableId
        Dim DrwOrd As DrawOrderTable = CType(DrwOrdOid.GetObject(OpenMode.ForWrite), DrawOrderTable)
        Dim chkpts As List(Of Point3d) = Corners(ImgRef)
        Dim Fltr As List(Of TypedValue) = New List(Of TypedValue)
        Fltr.Add(New TypedValue(0, "*"))
        Dim AcvEdt As Editor = SupExtEditor.ActEdt()
        Dim SftFltr As SelectionFilter = New SelectionFilter(Fltr.ToArray)
        Dim ChkSel As PromptSelectionResult = AcvEdt.SelectCrossingPolygon(SupExtPntCollection.ToCollection(chkpts), SftFltr)

        If ChkSel.Status = PromptStatus.OK Then

            For Each ObjID As ObjectId In ChkSel.Value.GetObjectIds
                If ObjID.Equals(ImgRef.ObjectId) Then

                Else
                    SupExtObjectId.CheckAdd(ActOids, ObjID)
                End If
            Next

        Else

        End If

        DrwOrd.MoveToTop(SupExtObjectId.ToCollection(ActOids))

    End Sub

    Public Function ImageFile(ByVal ImgRef As RasterImage) As String
        Return DirectCast(ImgRef.ImageDefId.GetObject(OpenMode.ForRead), RasterImageDef).ActiveFileName
    End Function
    ''' <summary>
    ''' Moves the image by the vector from corner 1 to corner 0, so the point at corner 1 lands
    ''' where corner 0 was. The result depends on the vertex order that GetVertices returns.
    ''' </summary>
    Public Sub PositionUpperLeft(ByVal ImgRef As RasterImage)
        Dim BlwLef As Autodesk.AutoCAD.Geometry.Point3d
        Dim AboRig As Autodesk.AutoCAD.Geometry.Point3d
        Dim PtsLst As List(Of Autodesk.AutoCAD.Geometry.Point3d) = Corners(ImgRef)
        BlwLef = PtsLst(1)
        AboRig = PtsLst(0)
        Dim ImgVct As Autodesk.AutoCAD.Geometry.Vector3d = BlwLef.GetVectorTo(AboRig)
        ImgRef.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(ImgVct))
    End Sub
    Public Function PixelCoord(ByVal ImgRef As RasterImage, ByVal ChkPnt As Point3d) As System.Drawing.Point
        Dim ModCrd As Point3d = ChkPnt.TransformBy(ImgRef.PixelToModelTransform.Inverse)
        ' CInt rounds to the nearest integer, with ties going to the even value, so 12.5 becomes
        ' 12 and 13.5 becomes 14.
        PixelCoord = New System.Drawing.Point(CInt(ModCrd.X), CInt(ModCrd.Y))
    End Function

    ''' <summary>
    ''' Copies the pixels under a model-space box to a file. With CrpImg the output is just the box;
    ''' otherwise it is a white canvas the size of the image, with the box kept at its original
    ''' position.
    ''' </summary>
    Public Sub SaveRegion(ByVal ImgRef As RasterImage, ByVal BoxExt As Extents3d, ByVal FilNam As String, Optional CrpImg As Boolean = False)

        Dim SavLng As Double
        Dim SavHgt As Double
        Dim StrCrd As System.Drawing.Point
        Dim EndCrd As System.Drawing.Point

        StrCrd = PixelCoord(ImgRef, BoxExt.MinPoint)
        EndCrd = PixelCoord(ImgRef, BoxExt.MaxPoint)
        SavLng = EndCrd.X - StrCrd.X
        ' Height is start minus end because the box's upper corner has the smaller pixel Y.
        ' Example: min at pixel (100,400) and max at (300,150) give a rectangle at (100,150), 200
        ' wide and 250 high.
        SavHgt = StrCrd.Y - EndCrd.Y

        Using BldBmp As Bitmap = New Bitmap(ImageFile(ImgRef))

            If CrpImg Then

                Dim RctDfn As Rectangle = New Rectangle(StrCrd.X, EndCrd.Y, SavLng, SavHgt)

                Using SavBmp As Bitmap = BldBmp.Clone(RctDfn, BldBmp.PixelFormat)
                    SavBmp.Save(FilNam, FormatByExt(IO.Path.GetExtension(FilNam)))
                End Using
            Else

                Dim RctDfn As Rectangle = New Rectangle(StrCrd.X, EndCrd.Y, SavLng, SavHgt)

                Using SavBmp As Bitmap = New Bitmap(CInt(ImgRef.ImageWidth), CInt(ImgRef.ImageHeight))
                    Using Graphic As Graphics = Graphics.FromImage(SavBmp)
                        Graphic.Clear(Color.White)
                        Graphic.DrawImage(BldBmp, RctDfn, RctDfn, GraphicsUnit.Pixel)
                    End Using
                    SavBmp.Save(FilNam, FormatByExt(IO.Path.GetExtension(FilNam)))
                End Using
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Writes a full-size copy of the image that keeps only the pixels inside the BndPts polygon;
    ''' everything outside stays white.
    ''' </summary>
    Public Sub SaveRegion(ByVal ImgRef As RasterImage, ByVal BndPts As List(Of Point3d), ByVal FilNam As String)

        Dim ModLst As List(Of System.Drawing.Point) = New List(Of System.Drawing.Point)
        For Each ModPnt As Point3d In BndPts
            ModLst.Add(PixelCoord(ImgRef, ModPnt))
        Next

        Using Flipper As GraphicsPath = New GraphicsPath()
        Flipper.AddPolygon(ModLst.ToArray)

        Using BldBmp As Bitmap = New Bitmap(ImageFile(ImgRef))
            Using SavBmp As Bitmap = New Bitmap(SupGenDouble.ToInteger(ImgRef.ImageWidth), SupGenDouble.ToInteger(ImgRef.ImageHeight))
                Using Graphic As Graphics = Graphics.FromImage(SavBmp)
                    Graphic.Clear(Color.White)
                    Graphic.SetClip(Flipper)
                    Graphic.DrawImage(BldBmp, 0, 0)
                End Using
                SavBmp.Save(FilNam, SupExtImage.FormatByExt(IO.Path.GetExtension(FilNam)))
            End Using
        End Using
        End Using

    End Sub

    Public Function WorldCoord(ByVal ImgRef As RasterImage, ByVal ChkPnt As System.Drawing.Point) As Point3d
        Dim ModCrd As Point3d = New Point3d(ChkPnt.X, ChkPnt.Y, 0)
        WorldCoord = ModCrd.TransformBy(ImgRef.PixelToModelTransform)
    End Function
    ''' <summary>
    ''' Applies the same mapping as PixelCoord to a list, computing the inverse matrix only once for
    ''' all points.
    ''' </summary>
    Public Function PixelCoords(ByVal ImgRef As RasterImage, ByVal PntLst As List(Of Point3d)) As List(Of System.Drawing.Point)

        Dim RetLst As List(Of System.Drawing.Point) = New List(Of System.Drawing.Point)
        Dim ModMtx As Matrix3d = ImgRef.PixelToModelTransform
        Dim InvMtx = ModMtx.Inverse

        For Each WrlPnt As Point3d In PntLst
            Dim ModPnt As Point3d = WrlPnt.TransformBy(InvMtx)
            Dim ChkPnt As System.Drawing.Point = New System.Drawing.Point(CInt(ModPnt.X), CInt(ModPnt.Y))
            RetLst.Add(ChkPnt)
        Next

        Return RetLst

    End Function
    ''' <summary>
    ''' List form of WorldCoord, with each pixel position taken at Z 0.
    ''' </summary>
    Public Function WorldCoords(ByVal ImgRef As RasterImage, ByVal PntLst As List(Of System.Drawing.Point)) As List(Of Point3d)

        Dim RetLst As List(Of Point3d) = New List(Of Point3d)
        Dim ModMtx As Matrix3d = ImgRef.PixelToModelTransform

        For Each PixPnt As System.Drawing.Point In PntLst
            Dim ModPnt As Point3d = New Point3d(PixPnt.X, PixPnt.Y, 0)
            RetLst.Add(ModPnt.TransformBy(ModMtx))
        Next

        Return RetLst

    End Function

End Module
