' Provides AutoCAD commands for raster IMAGE entities in the active drawing: aligning, scaling and
' rotating selected images, raising overlapping geometry above them in the draw order, converting
' between boundary entities and image clip boundaries, labelling images, opening an image's source
' file in its registered editor, purging image definitions, and placing images from world files
' either into the current drawing or into new drawing files. Most commands first check HasImages
' on ActEdt and then chain prompts, where any status other than OK ends the command with no
' change. The edits are then made inside one transaction that is committed at the end. The two
' world-file commands share ReadWorldFile for the six numeric lines and use PolarPoint and
' AngleFromX to shift the image origin after a first placement.
Imports System
Imports System.IO
Imports System.Math
Imports System.Diagnostics
Imports System.Threading.Thread
Imports System.Globalization.CultureInfo
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices.Application

Public Module ImgCmdUtils
    ''' <summary>
    ''' Moves, scales and rotates each selected image so that a picked image base point and
    ''' reference point map onto a picked new base point and new reference point. With the float
    ''' option it also gathers every other entity crossing each moved image and brings them above
    ''' the images in the model space draw order.
    ''' </summary>
    Public Sub AlignFloat()
        ' Verify if current drawing contains images
        If HasImages(ActEdt) Then
            ' Set command help messages
            SetCommandHelp(ActEdt, "")
            ' Select input base point
            Dim PipOpt1 As New PromptPointOptions(vbCrLf & "DS> Image Base Point:")
            ' Each prompt result is checked before the next prompt is shown, so cancelling any of
            ' the four points, the keyword or the selection ends the command before a transaction
            ' is opened.
            Dim PipRes1 As PromptPointResult = ActEdt.GetPoint(PipOpt1)
            If PipRes1.Status = PromptStatus.OK Then
                ' Select input reference point
                Dim PipOpt2 As New PromptPointOptions(vbCrLf & "DS> Image Reference Point:")
                Dim PipRes2 As PromptPointResult = ActEdt.GetPoint(PipOpt2)
                If PipRes2.Status = PromptStatus.OK Then
                    ' Select new base point
                    Dim PipOpt3 As New PromptPointOptions(vbCrLf & "DS> New Base Point:")
                    Dim PipRes3 As PromptPointResult = ActEdt.GetPoint(PipOpt3)
                    If PipRes3.Status = PromptStatus.OK Then
                        ' Select new reference point
                        Dim PipOpt4 As New PromptPointOptions(vbCrLf & "DS> New Reference Point:")
                        Dim PipRes4 As PromptPointResult = ActEdt.GetPoint(PipOpt4)
                        If PipRes4.Status = PromptStatus.OK Then
                            ' Select float geometry option
                            Dim PskOpt14 As New PromptKeywordOptions(vbCrLf & "DS> Float Geometry:")
                            PskOpt14.Keywords.Add("Yes")
                            PskOpt14.Keywords.Add("No")
                            ' Pressing Enter at the keyword prompt takes "Yes", so floating is on
                            ' unless the user picks No.
                            PskOpt14.Keywords.Default = "Yes"
                            Dim PskRes14 As PromptResult = ActEdt.GetKeywords(PskOpt14)
                            If PskRes14.Status = PromptStatus.OK Then
                                ' Select images to process
                                Dim TypVal As New List(Of TypedValue)
                                ' DxfCode.Start with "IMAGE" limits the selection to raster image
                                ' entities, so the later casts to RasterImage hold for every
                                ' selected id.
                                TypVal.Add(New TypedValue(DxfCode.Start, "IMAGE"))
                                ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
                                Dim SelFil As New SelectionFilter(TypVal.ToArray)
                                Dim PsrRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
                                If PsrRes.Status = PromptStatus.OK Then
                                    ' Get inputs
                                    Dim FreDoc As Double = 0
                                    ' The translation from old base to new base. For example, old
                                    ' base (0,0,0) and new base (5,5,0) give the vector (5,5,0).
                                    Dim GeoVec As Vector3d = PipRes1.Value.GetVectorTo(PipRes3.Value)
                                    Dim RasDis As Double = SupExtPoint3d.DistanceTo(PipRes1.Value, PipRes2.Value, False)
                                    ' The scale applied later is RefDis / RasDis. Reference picks
                                    ' 10 units from the old base and 25 units from the new base
                                    ' give a factor of 2.5. If the old base and reference points
                                    ' coincide, RasDis is zero and the Double division gives an
                                    ' infinite or NaN factor.
                                    Dim RefDis As Double = SupExtPoint3d.DistanceTo(PipRes3.Value, PipRes4.Value, False)
                                    ' Define rotation angle
                                    Dim IntPnt As New Point3d
                                    ' When PntIntDirDir returns a positive value it has filled
                                    ' IntPnt, and the angle is measured at that point between the
                                    ' two reference points. Otherwise, for example when the two
                                    ' directions share no intersection, the angle is the
                                    ' difference of the two normalized azimuths.
                                    If PntIntDirDir(PipRes1.Value, PipRes2.Value, PipRes3.Value, PipRes4.Value, IntPnt) > 0 Then
                                        FreDoc = Angle3P(IntPnt, PipRes2.Value, PipRes4.Value, False)
                                    Else
                                        ' 360 is added to each azimuth before AzimuthNormal brings
                                        ' it back into its normal range, so both values are
                                        ' normalized the same way before they are subtracted.
                                        Dim RasAzm As Double = Azimuth(PipRes1.Value, PipRes2.Value) + 360
                                        Dim RefAzm As Double = Azimuth(PipRes3.Value, PipRes4.Value) + 360
                                        FreDoc = AzimuthNormal(RasAzm) - AzimuthNormal(RefAzm)
                                    End If
                                    ' Write the data into the database
                                    Using ActTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                                        Dim ImqIds As New List(Of ObjectId)
                                        Dim TblMod As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                                        ' The draw order table belongs to model space, so
                                        ' MoveToTop below only reorders model space entities.
                                        Dim DrwOrd As DrawOrderTable = ActTrs.GetObject(TblMod.DrawOrderTableId, OpenMode.ForWrite)
                                        ' The transforms run in a fixed order. First the
                                        ' displacement puts the image's base point on PipRes3.
                                        ' Scaling and rotation are then both done about PipRes3,
                                        ' so the base point stays fixed and only the reference
                                        ' direction changes. Swapping the displacement to last
                                        ' would scale and rotate about the wrong point.
                                        For Each ImqId As ObjectId In PsrRes.Value.GetObjectIds
                                            ' Get IMAGE object
                                            Dim ActImg As RasterImage = ImqId.GetObject(OpenMode.ForWrite)
                                            ' Move image to new base point
                                            ActImg.TransformBy(Matrix3d.Displacement(GeoVec))
                                            ' Scale image reference vector
                                            ActImg.TransformBy(Matrix3d.Scaling(RefDis / RasDis, PipRes3.Value))
                                            ' Rotate all image entities
                                            ActImg.TransformBy(Matrix3d.Rotation(ToRadians(FreDoc), Vector3d.ZAxis, PipRes3.Value))
                                            ' Float geometry runs inside the loop, after this
                                            ' image has been transformed, so the crossing polygon
                                            ' uses the image's new corners.
                                            If PskRes14.StringResult = "Yes" Then
                                                ' Setting entity selection boundary box
                                                Dim SdbPnt As List(Of Point3d) = SupExtRasterRef.Corners(ActImg)
                                                ' Define entity selection to the world coordinate system (WCS)
                                                Dim ObjTyp As New List(Of TypedValue)
                                                ' The "*" start code matches entities of any type,
                                                ' so lines, text, blocks and other images crossing
                                                ' the image are all collected.
                                                ObjTyp.Add(New TypedValue(DxfCode.Start, "*"))
                                                ' Adding selecting objects to the newly created selection filter
                                                Dim BndFil As New SelectionFilter(ObjTyp.ToArray)
                                                ' The crossing polygon is built from the four image
                                                ' corners, so an entity is found if it lies inside
                                                ' the image outline or touches it.
                                                Dim BndRes As PromptSelectionResult = ActEdt.SelectCrossingPolygon(SupExtPntCollection.ToCollection(SdbPnt), BndFil)
                                                If BndRes.Status = PromptStatus.OK Then
                                                    ' Create first the object selection qualifier
                                                    For Each ObjId As ObjectId In BndRes.Value.GetObjectIds
                                                        ' The image being processed is skipped, so it is
                                                        ' never raised above its own overlay. Ids found for
                                                        ' several images go through CheckAdd with the shared
                                                        ' ImqIds list.
                                                        If Not ObjId.Equals(ImqId) Then CheckAdd(ImqIds, ObjId)
                                                    Next
                                                End If
                                            End If
                                        Next
                                        ' Change draw order for selected
                                        If PskRes14.StringResult = "Yes" Then
                                            ' MoveToTop is called once with all collected ids
                                            ' after every image has been processed. The count
                                            ' check keeps an empty collection from being passed
                                            ' when nothing crossed any image.
                                            If ImqIds.Count > 0 Then DrwOrd.MoveToTop(SupExtObjectId.ToCollection(ImqIds))
                                        End If
                                        ' Without Commit, disposing the transaction at End Using
                                        ' would abort every transform and draw order change made
                                        ' above.
                                        ActTrs.Commit()
                                    End Using
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            ' The "no images" branch writes a message and leaves the drawing unchanged.
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Clips one picked image to the outline of a second picked entity by turning the entity's
    ''' model-space points into the image's pixel coordinates and setting them as a polygon clip
    ''' boundary.
    ''' </summary>
    Public Sub BoundClip()
        ' Verify if current drawing contains images
        If HasImages(ActEdt) Then
            ' Set command help messages
            SetCommandHelp(ActEdt, "")
            ' Select image
            Dim PenOpt1 As New PromptEntityOptions(vbLf & "DS> Select Image:")
            PenOpt1.SetRejectMessage(vbLf & "DS> Selection Error !")
            ' Passing True makes the filter match RasterImage exactly rather than classes derived
            ' from it.
            PenOpt1.AddAllowedClass(GetType(RasterImage), True)
            Dim PenRes1 As PromptEntityResult = ActEdt.GetEntity(PenOpt1)
            If PenRes1.Status = PromptStatus.OK Then
                ' Select boundary
                Dim PenOpt2 As New PromptEntityOptions(vbLf & "DS> Select Boundary:")
                PenOpt2.SetRejectMessage(vbLf & "DS> Selection Error !")
                ' The boundary prompt has no class filter. Any entity is accepted, and Points
                ' decides which vertices are taken from it.
                Dim PenRes2 As PromptEntityResult = ActEdt.GetEntity(PenOpt2)
                If PenRes2.Status = PromptStatus.OK Then
                    ' Write the data into the database
                    Using ActTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim ActImg As RasterImage = ActTrs.GetObject(PenRes1.ObjectId, OpenMode.ForWrite)
                        Dim PlnBnd As Entity = ActTrs.GetObject(PenRes2.ObjectId, OpenMode.ForRead)
                        ' Points returns the boundary vertices in model coordinates, and each one
                        ' is then mapped into image pixel space.
                        Dim ClpPnt As List(Of Point3d) = Points(PlnBnd, -1.0)
                        Dim SplPnt As New Point2dCollection()
                        Dim DstMtx As Matrix3d = ActImg.PixelToModelTransform
                        ' PixelToModelTransform maps pixel coordinates to model space, so its
                        ' inverse maps the boundary points back into pixel space, which is the
                        ' space SetClipBoundary receives here.
                        Dim SrcMtx As Matrix3d = DstMtx.Inverse()
                        For Each PntItr As Point3d In ClpPnt
                            ' After the inverse transform, each point is projected onto a default
                            ' Plane, the world XY plane at the origin, to get the 2D pixel
                            ' coordinates.
                            SplPnt.Add(PntItr.TransformBy(SrcMtx).Convert2d(New Plane()))
                        Next
                        ' A polygon clip built from these points replaces whatever clip boundary
                        ' the image had before.
                        ActImg.SetClipBoundary(ClipBoundaryType.Poly, SplPnt)
                        ActTrs.Commit()
                    End Using
                End If
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Creates a closed lightweight polyline in model space that traces the clip boundary of a
    ''' picked image, mapping the boundary from pixel coordinates into model coordinates.
    ''' </summary>
    Public Sub BoundGen()
        ' Verify if current drawing contains images
        If HasImages(ActEdt) Then
            ' Set command help messages
            SetCommandHelp(ActEdt, "")
            ' Select image
            Dim PenOpt1 As New PromptEntityOptions(vbLf & "DS> Select Image:")
            PenOpt1.SetRejectMessage(vbLf & "DS> Selection Error !")
            PenOpt1.AddAllowedClass(GetType(RasterImage), True)
            Dim PenRes1 As PromptEntityResult = ActEdt.GetEntity(PenOpt1)
            If PenRes1.Status = PromptStatus.OK Then
                ' Write the data into the database
                Using ActTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' Write the data into the database
                    Dim TblMod As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    Dim ImgRef As RasterImage = CType(PenRes1.ObjectId.GetObject(OpenMode.ForWrite), RasterImage)
                    ' Only clipped images have a stored boundary to trace. Unclipped ones fall
                    ' through to a message box.
                    If ImgRef.IsClipped Then
                        ' Get the clip boundary points
                        Dim MdlPnt As List(Of Point3d) = SupExtPoint2d.To3D(SupExtPntCollection.ToList(ImgRef.GetClipBoundary))
                        ' Connect to polyline by transforming points
                        Dim XfmMtx As Matrix3d = ImgRef.PixelToModelTransform
                        ' Define current extents polyline
                        Dim PlyLin As New Polyline(MdlPnt.Count)
                        ' SetDatabaseDefaults gives the polyline the drawing's current layer,
                        ' color, linetype and similar settings.
                        PlyLin.SetDatabaseDefaults(ActDbs)
                        For ExtCnt As Integer = 0 To MdlPnt.Count - 1
                            ' Transform the boundary points
                            Dim BndPnt As Point3d = MdlPnt(ExtCnt).TransformBy(XfmMtx)
                            ' Vertices are inserted in boundary order with bulge 0 and zero
                            ' widths, so every segment is straight. Only X and Y of each
                            ' transformed point are kept.
                            PlyLin.AddVertexAt(ExtCnt, SupExtPoint3d.To2D(BndPnt), 0, 0, 0)
                        Next
                        ' Closing the polyline adds the segment from the last vertex back to the
                        ' first, so the boundary list does not need to repeat its first point.
                        PlyLin.Closed = True
                        ' Append to database model space
                        TblMod.AppendEntity(PlyLin)
                        ActTrs.AddNewlyCreatedDBObject(PlyLin, True)
                    Else
                        ' The transaction below is still committed in this branch, with nothing
                        ' added.
                        MsgBox("Selected image reference is not clipped.", MsgBoxStyle.Information)
                    End If
                    ActTrs.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Brings every entity that crosses any selected image above the images in the model space draw
    ''' order, without moving the images themselves.
    ''' </summary>
    Public Sub FloatGeo()
        ' Verify if current drawing contains images
        If HasImages(ActEdt) Then
            ' Set command help messages
            SetCommandHelp(ActEdt, "")
            ' Select images to process
            Dim TypVal As New List(Of TypedValue)
            TypVal.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            ' Shows the prompt text before GetSelection, which itself shows only the standard
            ' select-objects prompt.
            EchoString(ActEdt, "DS> Select Images to Float Geometry ...", True)
            Dim SelFil As New SelectionFilter(TypVal.ToArray)
            Dim PsrRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
            If PsrRes.Status = PromptStatus.OK Then
                ' Create the image selection qualifier
                Dim ImqIds As New List(Of ObjectId)
                Dim SelIds As New List(Of ObjectId)
                ' The selected ids are copied into a list before the transaction starts, and this
                ' list drives the loop below.
                SelIds.AddRange(PsrRes.Value.GetObjectIds)
                ' Write the data into the database
                Using ActTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' Get model space draw order table
                    Dim TblMod As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    ' The draw order table is opened for write up front, because MoveToTop runs
                    ' after the loop inside the same transaction.
                    Dim DrwOrd As DrawOrderTable = ActTrs.GetObject(TblMod.DrawOrderTableId, OpenMode.ForWrite)
                    ' Create the selection boundary shape
                    For Each ImqId As ObjectId In SelIds
                        ' Get IMAGE object
                        Dim ActImg As RasterImage = ActTrs.GetObject(ImqId, OpenMode.ForRead)
                        ' Setting entity selection boundary box
                        Dim SdbPnt As List(Of Point3d) = SupExtRasterRef.Corners(ActImg)
                        ' Define entity selection to the world coordinate system (WCS)
                        Dim ObjTyp As New List(Of TypedValue)
                        ObjTyp.Add(New TypedValue(DxfCode.Start, "*"))
                        ' Adding selecting objects to the newly created selection filter
                        Dim BndFil As New SelectionFilter(ObjTyp.ToArray)
                        ' The image corners from SupExtRasterRef.Corners form the crossing
                        ' polygon, so anything inside or touching the image outline is collected.
                        Dim BndRes As PromptSelectionResult = ActEdt.SelectCrossingPolygon(SupExtPntCollection.ToCollection(SdbPnt), BndFil)
                        If BndRes.Status = PromptStatus.OK Then
                            ' Create first the object selection qualifier
                            For Each ObjId As ObjectId In BndRes.Value.GetObjectIds
                                ' The current image is excluded, and ids shared by several images
                                ' go through CheckAdd with the one ImqIds list.
                                If Not ObjId.Equals(ImqId) Then CheckAdd(ImqIds, ObjId)
                            Next
                        End If
                    Next
                    ' All collected entities are raised in a single MoveToTop call. If no entity
                    ' crosses any image, the draw order is left as it is.
                    If ImqIds.Count > 0 Then DrwOrd.MoveToTop(SupExtObjectId.ToCollection(ImqIds))
                    ActTrs.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Places one centered MText label on each selected image, giving the image name, the folder
    ''' and file name of its active file, and its size in pixels.
    ''' </summary>
    Public Sub InfoLabel()
        ' Verify if current drawing contains images
        If HasImages(ActEdt) Then
            ' Set command help messages
            SetCommandHelp(ActEdt, "")
            ' Select images to process
            Dim TypVal As New List(Of TypedValue)
            TypVal.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
            Dim SelFil As New SelectionFilter(TypVal.ToArray)
            Dim PsrRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
            If PsrRes.Status = PromptStatus.OK Then
                ' Write the data into the database
                Using ActTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim TblMod As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    For Each ImgId As ObjectId In PsrRes.Value.GetObjectIds
                        Dim ActImg As RasterImage = CType(ImgId.GetObject(OpenMode.ForRead), RasterImage)
                        ' The image definition holds the file path, and ActiveFileName is the path
                        ' the label shows.
                        Dim ImgDef As RasterImageDef = CType(ActImg.ImageDefId.GetObject(OpenMode.ForWrite), RasterImageDef)
                        ' Constructing label contends
                        Dim LabStr As String = ActImg.Name
                        ' In MText contents a backslash starts a formatting code, so each
                        ' backslash in the folder path is doubled to show as a literal backslash.
                        ' For example, a folder a\b is written as a\\b.
                        LabStr += "\P" + Path.GetDirectoryName(ImgDef.ActiveFileName).Replace("\", "\\")
                        LabStr += "\P" + Path.GetFileName(ImgDef.ActiveFileName)
                        ' The last line shows the pixel dimensions as width x height, for example
                        ' 2000x1000.
                        LabStr &= "\P" & ActImg.ImageWidth & "x" & ActImg.ImageHeight
                        ' Define and set the new MTEXT-object
                        Dim ActTxt As New MText()
                        ActTxt.SetDatabaseDefaults()
                        ' With MiddleCenter attachment, the Location set next is the middle of the
                        ' text block.
                        ActTxt.Attachment = AttachmentPoint.MiddleCenter
                        ' The location is the centroid of the four image corners, so the label
                        ' sits at the image center even when the image is rotated.
                        ActTxt.Location = SupExtPoint3d.Centroid(SupExtRasterRef.Corners(ActImg), SupExtPoint3d.CentroidMethod.Standard)
                        ActTxt.Contents = LabStr
                        TblMod.AppendEntity(ActTxt)
                        ActTrs.AddNewlyCreatedDBObject(ActTxt, True)
                    Next
                    ActTrs.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Opens the source file of a picked image in the application that the Windows registry lists
    ''' as the edit command for the file's extension.
    ''' </summary>
    Public Sub LaunchEditor()
        ' Verify if current drawing contains images
        If HasImages(ActEdt) Then
            ' Select input base entity
            Dim TypPnr As New PromptEntityOptions(vbCrLf & "DS> Select Image Object:")
            TypPnr.SetRejectMessage(vbCrLf & "Select only IMAGE objects !!!")
            TypPnr.AddAllowedClass(GetType(RasterImage), True)
            Dim ActRes As PromptEntityResult = ActEdt.GetEntity(TypPnr)
            If ActRes.Status = PromptStatus.OK Then
                ' The local ActDwg and ActDbs declared here take the database from the active
                ' document for the rest of this method.
                Dim ActDwg As Document = DocumentManager.MdiActiveDocument
                Dim ActDbs As Database = ActDwg.Database
                Using ActTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' Extract data from raster image
                    Dim ActImg As RasterImage = CType(ActTrs.GetObject(ActRes.ObjectId, OpenMode.ForRead), RasterImage)
                    ' The definition is opened with openErased set to True, so an erased
                    ' definition can still be read for its path.
                    Dim ImgDef As RasterImageDef = CType(ActTrs.GetObject(ActImg.ImageDefId, OpenMode.ForRead, True), RasterImageDef)
                    ' Verify if source image file exists
                    Dim FilPth As String = ImgDef.SourceFileName
                    ' If the source file does not exist on disk, the command ends with no message.
                    If File.Exists(FilPth) Then
                        ' Read editor application
                        Dim ImgExt As String = Path.GetExtension(FilPth).Replace(".", "")
                        ' ApplicationForExtension returns an empty string when no edit command can
                        ' be read, and that case leads to the message below.
                        Dim AppPth As String = ApplicationForExtension(ImgExt)
                        If IsValid(AppPth) Then
                            Using SndPrc As New Process()
                                ' Define editor process
                                With SndPrc
                                    ' The file path is quoted so that paths containing spaces
                                    ' reach the editor as a single argument.
                                    .StartInfo.Arguments = InQuotes(FilPth, """")
                                    .StartInfo.FileName = AppPth
                                    ' Disposing the Process object after Start releases only the
                                    ' handle in this process. The started editor keeps running on
                                    ' its own.
                                    .Start()
                                End With
                            End Using
                        Else
                            EchoString(ActEdt, "DS> No Editor Application Defined For [" + ImgExt.ToUpper + "] Extension !!!", True)
                        End If
                    End If
                End Using
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Lists every raster image definition in the drawing for the user to choose from, erases every
    ''' image that uses a chosen definition, and also erases every image whose definition id is
    ''' null. The chosen definitions are erased last, and the two image counts are reported.
    ''' </summary>
    Public Sub PurgeByDefs()
        ' Set command help messages
        SetCommandHelp(ActEdt, "")
        ' Purge images by image definitions
        Dim ImgUns As New Dictionary(Of String, String)
        ' Write the data into the database
        Using ActTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            ' GetImageDictionary gives a null id when the drawing has no image dictionary, and
            ' that case takes the "no images" branch below.
            Dim RasIds As ObjectId = RasterImageDef.GetImageDictionary(ActDbs)
            If RasIds.IsValid Then
                ' Get all image definitions
                Dim ImgDct As DBDictionary = CType(RasIds.GetObject(OpenMode.ForRead), DBDictionary)
                For Each Entry As DictionaryEntry In ImgDct
                    Dim ImgDef As RasterImageDef = Entry.Value.GetObject(OpenMode.ForRead)
                    ' Keys are the dictionary entry names and values are the active file paths, so
                    ' the chooser can show each definition with its file. Every definition is
                    ' listed, whether referenced or not.
                    ImgUns.Add(CStr(Entry.Key), ImgDef.ActiveFileName)
                Next
                ' Select unreferenced image defintions to purge
                Dim ImgSel As New List(Of ObjectId)
                If ImgUns.Count > 0 Then
                    ' SelectItem returns the chosen keys as one string, and the split below
                    ' separates them on "¦".
                    Dim RasSel As String = SelectItem("Raster Definitions", ImgUns, True)
                    If IsValid(RasSel) Then
                        For Each RasItr As String In RasSel.Split("¦"c)
                            ' Each key came from this same dictionary, so the lookup returns the
                            ' definition's ObjectId.
                            Dim RasId As ObjectId = ImgDct.Item(RasItr)
                            ImgSel.Add(RasId)
                        Next
                    End If
                End If
                ' Remove all orphan raster defintions
                Dim PcnBlk As Integer = 0
                Dim PrfBlk As Integer = 0
                Dim BlkTbl As BlockTable = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                ' Every block table record is walked, covering model space, paper space layouts
                ' and block definitions, so images nested in blocks are removed as well.
                For Each BlkTyp As ObjectId In BlkTbl
                    Dim BlkTrc As BlockTableRecord = CType(ActTrs.GetObject(BlkTyp, OpenMode.ForWrite), BlockTableRecord)
                    For Each EntId As ObjectId In BlkTrc
                        ' The arguments are openErased False and forceOpenOnLockedLayer True, so
                        ' images on locked layers can still be opened for write and erased.
                        Dim EntRef As Entity = CType(ActTrs.GetObject(EntId, OpenMode.ForWrite, False, True), Entity)
                        If TypeOf EntRef Is RasterImage Then
                            Dim RasImg As RasterImage = CType(EntRef, RasterImage)
                            ' An image with a null definition id counts as orphaned and is always
                            ' erased, even if the user chose no definitions.
                            If RasImg.ImageDefId.IsNull Then
                                ' Erase orphan image
                                RasImg.Erase() : PcnBlk += 1
                            ElseIf ImgSel.Contains(RasImg.ImageDefId) Then
                                ' Erase selected image definition
                                RasImg.Erase() : PrfBlk += 1
                            End If
                        End If
                    Next
                Next
                ' Erase image definitions
                For Each ImgItr As ObjectId In ImgSel
                    ' Definitions are erased only after every image that used them has been erased
                    ' in the walk above.
                    Dim ImgDef As RasterImageDef = CType(ImgItr.GetObject(OpenMode.ForWrite), RasterImageDef)
                    ImgDef.Erase()
                Next
                ' PrfBlk counts images erased for a chosen definition and PcnBlk counts orphaned
                ' images.
                EchoString(ActEdt, "DS> Total of (" + PrfBlk.ToString + ") Referenced, (" + PcnBlk.ToString + ") Orphaned Images Removed", True)
            Else
                EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
            End If
            ' The transaction is committed in both branches. In the "no images" branch nothing has
            ' been changed.
            ActTrs.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Scales and then rotates each selected image about one control point: the image's insertion
    ''' position or one of its four corners.
    ''' </summary>
    Public Sub ScaleRotate()
        ' Verify if current drawing contains images
        If HasImages(ActEdt) Then
            ' Set command help messages
            SetCommandHelp(ActEdt, "")
            ' Select source IMAGE-object to process
            Dim TypVal As New List(Of TypedValue)
            TypVal.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
            Dim SelFil As New SelectionFilter(TypVal.ToArray)
            Dim PsrRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
            If PsrRes.Status = PromptStatus.OK Then
                ' Select control point
                Dim PskOp1 As New PromptKeywordOptions(vbCrLf & "DS> Control Point:")
                ' The capital letters in each keyword are its shortcut letters: I, L, R, U and T.
                ' The keywords are compared in lower case further down.
                PskOp1.Keywords.Add("Insertion")
                PskOp1.Keywords.Add("lowerLeft")
                PskOp1.Keywords.Add("lowerRight")
                PskOp1.Keywords.Add("Upperleft")
                PskOp1.Keywords.Add("upperrighT")
                PskOp1.Keywords.Default = "Insertion"
                Dim PskRs1 As PromptResult = ActEdt.GetKeywords(PskOp1)
                If PskRs1.Status = PromptStatus.OK Then
                    ' Select scale factor
                    Dim PdoOp1 As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
                    ' Zero and negative factors are refused at the prompt, so the scaling below
                    ' never collapses or mirrors an image.
                    PdoOp1.AllowZero = False
                    PdoOp1.AllowNegative = False
                    PdoOp1.AllowNone = True
                    PdoOp1.DefaultValue = 1.0
                    Dim PdoRs1 As PromptDoubleResult = ActEdt.GetDouble(PdoOp1)
                    If PdoRs1.Status = PromptStatus.OK Then
                        ' Select rotation angle
                        Dim PdoOp2 As New PromptDoubleOptions(vbCrLf & "DS> Rotation Angle:")
                        PdoOp2.AllowNone = True
                        PdoOp2.DefaultValue = 0
                        Dim PdoRs2 As PromptDoubleResult = ActEdt.GetDouble(PdoOp2)
                        If PdoRs2.Status = PromptStatus.OK Then
                            ' Checks for exactly 1 and 0. Any other value, even a tiny change,
                            ' goes on to the transform loop.
                            If PdoRs1.Value.Equals(1) AndAlso PdoRs2.Value.Equals(0) Then
                                EchoString(ActEdt, "DS> Scale = 1.0, Rotation = 0.0, Nothing To Do !!!", True) : Return
                            End If
                            ' Write the data into the database
                            Using ActTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                                For Each ImqId As ObjectId In PsrRes.Value.GetObjectIds
                                    Dim ActImg As RasterImage = CType(ImqId.GetObject(OpenMode.ForWrite), RasterImage)
                                    ' The insertion position is the default and is kept when the
                                    ' keyword is "insertion", because no Case below matches it.
                                    Dim CtrPnt As Point3d = ActImg.Position
                                    Dim ImgAry As New List(Of Point3d)
                                    ' Get image corners
                                    ImgAry = SupExtRasterRef.Corners(ActImg)
                                    ' Get the control point for current image
                                    Select Case PskRs1.StringResult.ToLower
                                        ' The cases treat Corners entries 0 to 3 as lower-left,
                                        ' upper-left, upper-right and lower-right.
                                        Case "lowerleft" : CtrPnt = ImgAry(0)
                                        Case "upperleft" : CtrPnt = ImgAry(1)
                                        Case "upperright" : CtrPnt = ImgAry(2)
                                        Case "lowerright" : CtrPnt = ImgAry(3)
                                    End Select
                                    ' Apply transformations on current image
                                    If Not PdoRs1.Value.Equals(1) Then
                                        ' Scaling about the control point keeps that point fixed.
                                        ' With factor 2 about a lower-left corner, the image grows
                                        ' up and to the right.
                                        Dim MtxScl As Matrix3d = Matrix3d.Scaling(PdoRs1.Value, CtrPnt)
                                        ActImg.TransformBy(MtxScl)
                                    End If
                                    If Not PdoRs2.Value.Equals(0) Then
                                        ' The angle is entered in degrees and turned about the
                                        ' world Z axis through the same control point. A uniform
                                        ' scale and a rotation about the same point give the same
                                        ' result in either order.
                                        ActImg.TransformBy(Matrix3d.Rotation(ToRadians(PdoRs2.Value), Vector3d.ZAxis, CtrPnt))
                                    End If
                                Next
                                ActTrs.Commit()
                            End Using
                        End If
                    End If
                End If
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Stretches each selected image by separate X and Y factors along its own axes, keeping the
    ''' orientation origin in place.
    ''' </summary>
    Public Sub ScaleXY()
        ' Verify if current drawing contains images
        If HasImages(ActEdt) Then
            ' Set command help messages
            SetCommandHelp(ActEdt, "")
            ' Select images to process
            Dim TypVal As New List(Of TypedValue)
            TypVal.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
            Dim SelFil As New SelectionFilter(TypVal.ToArray)
            Dim PsrRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
            If PsrRes.Status = PromptStatus.OK Then
                ' Select scale factor
                Dim PdoOp1 As New PromptDoubleOptions(vbCrLf & "DS> X-Scale Factor:")
                ' Zero and negative factors are refused at the prompt, so neither axis can
                ' collapse or flip.
                PdoOp1.AllowZero = False
                PdoOp1.AllowNegative = False
                PdoOp1.AllowNone = True
                PdoOp1.DefaultValue = 1.0
                ' Get dimension scale factor
                Dim PdoRs1 As PromptDoubleResult = ActEdt.GetDouble(PdoOp1)
                If PdoRs1.Status = PromptStatus.OK Then
                    Dim PdoOp2 As New PromptDoubleOptions(vbCrLf & "DS> Y-Scale Factor:")
                    PdoOp2.AllowZero = False
                    PdoOp2.AllowNegative = False
                    PdoOp2.AllowNone = True
                    PdoOp2.DefaultValue = 1.0
                    ' Get dimension scale factor
                    Dim PdoRs2 As PromptDoubleResult = ActEdt.GetDouble(PdoOp2)
                    If PdoRs2.Status = PromptStatus.OK Then
                        ' If both scales are one return
                        Dim ScfX As Double = PdoRs1.Value
                        ' The command returns before a transaction is started when both factors
                        ' are exactly 1.
                        If ScfX.Equals(1.0) AndAlso PdoRs2.Value.Equals(1.0) Then
                            EchoString(ActEdt, "DS> Both Scales = 1.0, Nothing To Do !!!", True) : Return
                        End If
                        ' Process selected images for scale
                        Using ActTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                            For Each ImqId As ObjectId In PsrRes.Value.GetObjectIds
                                Dim ImgRef As RasterImage = CType(ImqId.GetObject(OpenMode.ForWrite), RasterImage)
                                ' Orientation.Xaxis and Yaxis hold the full image width and height
                                ' vectors, so multiplying them scales each side on its own. For
                                ' example, sides of 100 and 50 with factors 2 and 0.5 become 200
                                ' and 25, and skew and rotation are kept.
                                Dim VecUfx As Vector3d = ImgRef.Orientation.Xaxis.MultiplyBy(PdoRs1.Value)
                                Dim VecVfy As Vector3d = ImgRef.Orientation.Yaxis.MultiplyBy(PdoRs2.Value)
                                ' Setting a new CoordinateSystem3d with the original origin keeps
                                ' the image anchored at its insertion corner.
                                ImgRef.Orientation = New CoordinateSystem3d(ImgRef.Orientation.Origin, VecUfx, VecVfy)
                            Next
                            ActTrs.Commit()
                        End Using
                    End If
                End If
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Inserts each chosen image into model space of the active drawing, placed and sized from its
    ''' world file, reusing an existing definition with the same name or creating one.
    ''' </summary>
    Public Sub WorldInsert()
        ' Create the file extension filter for the specific image types
        Dim FlgMng As New OpenFileDialog()
        ' The dialog filter offers the supported raster types one by one and all together. The
        ' world file is found from the image path later, not from the filter.
        FlgMng.Filter = "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|" & _
            "Windows Bitmap (*.bmp)|*.bmp|" & _
            "CompuServe Gif (*.gif)|*.gif|" & _
            "Joint Photographic Experts Group (*.jpg)|*.jpg|" & _
            "Portable Network Graphics (*.png)|*.png|" & _
            "LizardTech MrSID Images (*.sid)|*.sid|" & _
            "Tagged Image File (*.tif)|*.tif"
        FlgMng.Title = "Select Image Files"
        ' Multiselect lets one run place several images, and all of them share the one transaction
        ' below.
        FlgMng.Multiselect = True
        ' Show the file dialog for selecting images
        If FlgMng.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Define if image definitions are loaded
            Dim DefLod As String = AcdApp.PmtGetKeyWord("DS> Load Image Definition (Slower) ", "Yes No", "Yes", False)
            ' Verify if image definitions are selected
            If IsValid(DefLod) Then
                ' Only images that reach AppendEntity are counted, so files skipped for a missing
                ' world file or an exception are left out of the final total.
                Dim PwdCnt As Integer = 0
                Dim CurDbs As Database = DocumentManager.MdiActiveDocument.Database
                ' Itterate through images
                Using CurTrs As Transaction = CurDbs.TransactionManager.StartTransaction
                    ' All images are added in one transaction. A file that fails inside the Try is
                    ' skipped, and the others are still committed.
                    For Each ImgPth As String In FlgMng.FileNames
                        ' Derive worldfile
                        Dim ImgExt As String = Path.GetExtension(ImgPth)
                        Dim ImgPfx As String = ImgPth.Replace(ImgExt, "")
                        ' The world file extension is built from the first and last letters of the
                        ' image extension plus "w". ".tif" gives ".tfw" and ".jpg" gives ".jgw".
                        ' An extension shorter than four characters, dot included, makes Substring
                        ' throw.
                        Dim ImgInf As String = ImgExt.Substring(0, 2) + ImgExt.Substring(3, 1)
                        Dim RasWld As String = ImgPth.Replace(ImgExt, "") + ImgInf.ToLower + "w"
                        ' If World file exists .. get the data lisr
                        If File.Exists(RasWld) Then
                            ' ReadWorldFile returns the raw lines, and only the first six are
                            ' used. A file with fewer lines makes DatLst throw, and this parsing
                            ' runs outside the Try block.
                            Dim DatLst As List(Of String) = ReadWorldFile(RasWld)
                            ' Get worldfile data values
                            Dim XsclFlt As Double = Double.Parse(Trim(DatLst(0)), InvariantCulture)
                            Dim YsclFlt As Double = Double.Parse(Trim(DatLst(1)), InvariantCulture)
                            Dim XsclSkw As Double = Double.Parse(Trim(DatLst(2)), InvariantCulture)
                            Dim YsclSkw As Double = Double.Parse(Trim(DatLst(3)), InvariantCulture)
                            Dim XlngPrm As Double = Double.Parse(Trim(DatLst(4)), InvariantCulture)
                            Dim YlngPrm As Double = Double.Parse(Trim(DatLst(5)), InvariantCulture)
                            ' Create image
                            Try
                                ' Get the raster image definitions
                                Dim RasIds As ObjectId = RasterImageDef.GetImageDictionary(CurDbs)
                                ' A drawing with no image dictionary yet gets one created, so
                                ' SetAt below always has a dictionary to write into.
                                If RasIds.IsNull Then RasIds = RasterImageDef.CreateImageDictionary(CurDbs)
                                Dim RasDct As DBDictionary = CType(CurTrs.GetObject(RasIds, OpenMode.ForWrite), DBDictionary)
                                ' Check if image definition exists or add a new one if none is found (get name without file extension)
                                Dim ImgStr As String = UCase(Path.GetFileNameWithoutExtension(ImgPth))
                                Dim RasDef As RasterImageDef = Nothing
                                Dim RasObj As ObjectId = ObjectId.Null
                                ' An existing entry with the same key is reused as it is. Its
                                ' source path is not changed to the newly chosen file.
                                If RasDct.Contains(ImgStr) Then
                                    RasObj = RasDct.GetAt(ImgStr)
                                    RasDef = CType(CurTrs.GetObject(RasObj, OpenMode.ForWrite), RasterImageDef)
                                Else
                                    RasDef = New RasterImageDef()
                                    RasDef.SourceFileName = ImgPth
                                    RasObj = RasDct.SetAt(ImgStr, RasDef)
                                    ' Load runs only when the user answered "Yes" at the prompt.
                                    If DefLod = "Yes" Then RasDef.Load()
                                    CurTrs.AddNewlyCreatedDBObject(RasDef, True)
                                End If
                                ' Set and transform the image created from worldfile data
                                Using ExtImg As New RasterImage()
                                    ' The definition id is set before Orientation and GetVertices,
                                    ' so the image has its definition while it is placed.
                                    ExtImg.ImageDefId = RasObj
                                    ' Convert input data from worldfile to l,w,data
                                    If XsclSkw > 0 Then XsclSkw = -XsclSkw Else XsclSkw = Abs(XsclSkw)
                                    If YsclSkw > 0 Then YsclSkw = -YsclSkw Else YsclSkw = Abs(YsclSkw)
                                    Dim InsPnt As New Point3d(XlngPrm, YlngPrm, 0)
                                    ' The width vector is the per-pixel x step times the image
                                    ' width in pixels. A=0.5 and D=0 with 2000 pixels give
                                    ' (1000,0,0). The height vector below does the same with the
                                    ' negated terms and the pixel height.
                                    Dim ScaVex As New Vector3d(XsclFlt * RasDef.Size.X, YsclFlt * RasDef.Size.X, 0)
                                    Dim ScaVey As New Vector3d(XsclSkw * RasDef.Size.Y, YsclSkw * RasDef.Size.Y, 0)
                                    ' This first orientation places the image at the world-file
                                    ' coordinates only so GetVertices can return its corners. The
                                    ' final origin is set further down.
                                    ExtImg.Orientation = New CoordinateSystem3d(InsPnt, ScaVex, ScaVey)
                                    ' Get first entity bounding box
                                    Dim RasVrt As Point3dCollection = ExtImg.GetVertices
                                    Dim XimPnt As Point3d = New Point3d
                                    ' The direction from vertex 2 to vertex 1, measured from the
                                    ' world X axis.
                                    Dim ImgAng As Double = AngleFromX(RasVrt(2), RasVrt(1))
                                    ' Half the length of the per-pixel x step. With A=0.5 and D=0
                                    ' this is 0.25.
                                    Dim ImgWdh As Double = (New Vector2d(XsclFlt, YsclFlt)).Length * 0.5
                                    XimPnt = PolarPoint(RasVrt(1), ImgAng, ImgWdh)
                                    ' Get the angle and distance from previous vertices
                                    Dim GipLin As New LineSegment3d(RasVrt(1), RasVrt(0))
                                    Dim AngGip As Double = AngleFromX(RasVrt(1), RasVrt(0))
                                    ' Half the length of the per-pixel y step after negation. With
                                    ' E=-0.5 and B=0 this is 0.25.
                                    Dim LenGip As Double = (New Vector2d(YsclSkw, XsclSkw)).Length * 0.5
                                    ' The origin moves along the direction from vertex 1 to vertex
                                    ' 0 by twice that edge's length minus the half step. For a
                                    ' 500-unit edge and a 0.25 half step, that is 999.75.
                                    XimPnt = PolarPoint(XimPnt, AngGip, GipLin.Length() * 2 - LenGip)
                                    ' The axis vectors are unchanged, so only the insertion origin
                                    ' moves from the first placement.
                                    ExtImg.Orientation = New CoordinateSystem3d(XimPnt, ScaVex, ScaVey)
                                    ' Append the raster image to the current modelspace
                                    Dim ActTbl As BlockTable = CType(CurTrs.GetObject(CurDbs.BlockTableId, OpenMode.ForWrite), BlockTable)
                                    ' Model space is taken from the block table for write, so the
                                    ' new image can be appended to it.
                                    Dim ActSps As BlockTableRecord = CType(CurTrs.GetObject(ActTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                                    ActSps.AppendEntity(ExtImg)
                                    CurTrs.AddNewlyCreatedDBObject(ExtImg, True)
                                    ' Assoccciate images and definitions
                                    ExtImg.AssociateRasterDef(RasDef)
                                    ' Increment counter of processed images
                                    PwdCnt += 1
                                End Using
                            Catch elg As System.Exception
                                ' The error message is shown with the file name. That image is
                                ' skipped, and the loop goes on to the next file.
                                EchoString(ActEdt, "DS> [" + Path.GetFileNameWithoutExtension(ImgPth) + "] " + elg.Message, True)
                            End Try
                        Else
                            ' Images without a matching world file are reported by name and not
                            ' inserted.
                            EchoString(ActEdt, "DS> [" + Path.GetFileNameWithoutExtension(ImgPth) + "] World File Not Found !!!", True)
                        End If
                    Next
                    ' A single commit writes every image and definition added in the loop.
                    CurTrs.Commit()
                End Using
                ' PwdCnt counts only appended images. An exception inside the Try skips that
                ' file with a message.
                EchoString(ActEdt, "DS> Total of (" + PwdCnt.ToString + ") images inserted, zoom extents may be necessary.", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates one new drawing file per chosen image that has a world file. Each drawing holds just
    ''' that image, placed by the same world-file steps as WorldInsert, and is saved beside the
    ''' image with a .dwg extension.
    ''' </summary>
    Public Sub WorldMakeDwgs()
        ' Setting filename filters and selection file name
        Dim FlgMng As New OpenFileDialog()
        FlgMng.Filter = "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|" & _
            "Windows Bitmap (*.bmp)|*.bmp|" & _
            "CompuServe Gif (*.gif)|*.gif|" & _
            "Joint Photographic Experts Group (*.jpg)|*.jpg|" & _
            "Portable Network Graphics (*.png)|*.png|" & _
            "LizardTech MrSID Images (*.sid)|*.sid|" & _
            "Tagged Image File (*.tif)|*.tif"
        FlgMng.Title = "Select Image Files"
        FlgMng.Multiselect = True
        ' Show the file dialog for selecting images
        If FlgMng.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Itterate through images
            Dim DwgCnt As Integer = 0
            For Each ImgPth As String In FlgMng.FileNames
                ' Derive worldfile
                Dim ImgExt As String = Path.GetExtension(ImgPth)
                Dim ImgPfx As String = ImgPth.Replace(ImgExt, "")
                Dim ImgInf As String = ImgExt.Substring(0, 2) + ImgExt.Substring(3, 1)
                Dim RasWld As String = ImgPth.Replace(ImgExt, "") + ImgInf.ToLower + "w"
                ' If World file exists .. get the data lisr
                If File.Exists(RasWld) Then
                    ' The drawing path is the image path with its extension replaced by ".dwg", so
                    ' each drawing is saved in the image's folder under the image's name.
                    Dim DwgPth As String = ImgPth.Replace(Path.GetExtension(ImgPth), ".dwg")
                    Dim DatLst As List(Of String) = ReadWorldFile(RasWld)
                    ' Get worldfile data values
                    Dim XsclFlt As Double = Double.Parse(Trim(DatLst(0)), InvariantCulture)
                    Dim YsclFlt As Double = Double.Parse(Trim(DatLst(1)), InvariantCulture)
                    Dim XsclSkw As Double = Double.Parse(Trim(DatLst(2)), InvariantCulture)
                    Dim YsclSkw As Double = Double.Parse(Trim(DatLst(3)), InvariantCulture)
                    Dim XlngPrm As Double = Double.Parse(Trim(DatLst(4)), InvariantCulture)
                    Dim YlngPrm As Double = Double.Parse(Trim(DatLst(5)), InvariantCulture)
                    ' Create the new drawing with the properties
                    Using NewDbs As New Database(True, False)
                    ' Each drawing gets its own database and transaction. The transaction is
                    ' disposed before the zoom and the save, which then act on committed data.
                    Using NewTrs As Transaction = NewDbs.TransactionManager.StartTransaction
                        ' Get the raster image definitions
                        Dim ImgStr As String = UCase(Path.GetFileNameWithoutExtension(ImgPth))
                        Dim ExtImg As New RasterImage()
                        Dim RasIds As ObjectId = RasterImageDef.GetImageDictionary(NewDbs)
                        ' A new default database may have no image dictionary, so one is created
                        ' when needed before the definition is added.
                        If RasIds.IsNull Then RasIds = RasterImageDef.CreateImageDictionary(NewDbs)
                        Dim RasDct As DBDictionary = CType(NewTrs.GetObject(RasIds, OpenMode.ForRead), DBDictionary)
                        Dim RasDef As New RasterImageDef
                        RasDef.SourceFileName = ImgPth
                        ' The definition is always loaded here, with no prompt as in WorldInsert,
                        ' so its pixel Size is read from the file before the axis vectors are
                        ' built.
                        RasDef.Load()
                        ' The dictionary was opened for read, so it is upgraded to write before
                        ' SetAt adds the entry.
                        RasDct.UpgradeOpen()
                        Dim RasObj As ObjectId = RasDct.SetAt(ImgStr, RasDef)
                        NewTrs.AddNewlyCreatedDBObject(RasDef, True)
                        ' Set and transform the image created from worldfile data
                        ExtImg.ImageDefId = RasObj
                        ' Convert input data from worldfile to l,w,data
                        If XsclSkw > 0 Then XsclSkw = -XsclSkw Else XsclSkw = Abs(XsclSkw)
                        If YsclSkw > 0 Then YsclSkw = -YsclSkw Else YsclSkw = Abs(YsclSkw)
                        Dim RasPnt As New Point3d(XlngPrm, YlngPrm, 0)
                        ' The axis vectors use the same rule as WorldInsert: per-pixel steps times
                        ' the image width and height in pixels, with the rotation and y terms
                        ' negated above.
                        Dim ScaVex As New Vector3d(XsclFlt * RasDef.Size.X, YsclFlt * RasDef.Size.X, 0)
                        Dim ScaVey As New Vector3d(XsclSkw * RasDef.Size.Y, YsclSkw * RasDef.Size.Y, 0)
                        ExtImg.Orientation = New CoordinateSystem3d(RasPnt, ScaVex, ScaVey)
                        ' Get first entity bounding box
                        Dim RasVrt As Point3dCollection = ExtImg.GetVertices
                        Dim RefPnt As Point3d = New Point3d
                        Dim ImgAng As Double = AngleFromX(RasVrt(2), RasVrt(1))
                        Dim ImgWdh As Double = (New Vector2d(XsclFlt, YsclFlt)).Length * 0.5
                        Dim ImgLdr As Double = (New Vector2d(YsclSkw, XsclSkw)).Length * 0.5
                        RefPnt = PolarPoint(RasVrt(1), ImgAng, ImgWdh)
                        ' Get the angle and distance from previous vertices
                        Dim GipLin As New LineSegment3d(RasVrt(1), RasVrt(0))
                        Dim AngGip As Double = AngleFromX(RasVrt(1), RasVrt(0))
                        ' The origin shift repeats WorldInsert's: half the x step along vertex 2
                        ' to vertex 1, then twice the vertex 1 to vertex 0 edge length minus half
                        ' the y step.
                        RefPnt = PolarPoint(RefPnt, AngGip, GipLin.Length() * 2 - ImgLdr)
                        ExtImg.Orientation = New CoordinateSystem3d(RefPnt, ScaVex, ScaVey)
                        ' Append the raster image to the current modelspace
                        Dim ActTbl As BlockTable = CType(NewTrs.GetObject(NewDbs.BlockTableId, OpenMode.ForRead), BlockTable)
                        ' Model space is opened for write through the ObjectId, so the image can
                        ' be appended under the top transaction.
                        Dim ActSps As BlockTableRecord = CType(ActTbl(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite), BlockTableRecord)
                        ActSps.AppendEntity(ExtImg)
                        NewTrs.AddNewlyCreatedDBObject(ExtImg, True)
                        ' Assoccciate images and definitions
                        ExtImg.AssociateRasterDef(RasDef)
                        ' DwgCnt is counted right after the commit. An exception before this point
                        ' leaves the count unchanged and leaves the command.
                        NewTrs.Commit()
                        DwgCnt += 1
                    End Using
                    ' DbZoomExtents runs on the database before saving, so the drawing can open on
                    ' its contents.
                    DbZoomExtents(NewDbs)
                    ' DwgVersion.Current saves in the running program's native format.
                    NewDbs.SaveAs(DwgPth, DwgVersion.Current)
                    End Using
                End If
            Next
            ' The total counts drawings whose transaction committed. Images without a world file
            ' are skipped without a message.
            EchoString(ActEdt, "DS> Total of (" + DwgCnt.ToString + ") drawings created from world files.", True)
        End If
    End Sub

    ''' <summary>
    ''' Reads the registry's edit command for a file extension and returns the program path from it,
    ''' or an empty string when any step fails.
    ''' </summary>
    Private Function ApplicationForExtension(ByVal ChkExt As String) As String
        Dim APath As String = ""
        Try
            Dim TypKey As String = "." + ChkExt
            Dim RegMng As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
            Dim RegKey As Microsoft.Win32.RegistryKey = RegMng.OpenSubKey(TypKey)
            ' The default value of HKEY_CLASSES_ROOT\.ext is the file type name. The edit command
            ' is then looked up under that name.
            Dim RegVal As String = CStr(RegKey.GetValue(Nothing))
            RegKey.Close()
            ' The command is read from the type's shell\edit\command default value. If the key is
            ' missing, the Nothing result makes GetValue throw, and the Catch turns that into an
            ' empty result.
            Dim CmdKey As Microsoft.Win32.RegistryKey = RegMng.OpenSubKey(RegVal + "\shell\edit\command")
            Dim ComVal As String = CmdKey.GetValue(Nothing).ToString
            CmdKey.Close()
            ' For example, "C:\Ed\ed.exe" "%1" becomes "C:\Ed\ed.exe"|"%1", then C:\Ed\ed.exe|%1
            ' once the quotes are removed, then C:\Ed\ed.exe. A command with no quoted program
            ' followed by a space and a quote never gets a "|", so Substring throws and the result
            ' stays empty.
            ComVal = ComVal.Replace(""" """, """|""")
            ComVal = ComVal.Replace("""", "")
            ComVal = ComVal.Substring(0, ComVal.IndexOf("|"))
            APath = ComVal.Trim
        Catch
        End Try
        ' The empty starting value is what callers receive after any exception in the block above.
        Return APath
    End Function

    ''' <summary>
    ''' Offsets a point by a distance along an angle in radians in the XY plane and keeps Z. For
    ''' example, (1,2,3) at pi/2 with distance 5 gives (1,7,3).
    ''' </summary>
    Private Function PolarPoint(ByVal BasPnt As Point3d, ByVal UseAng As Double, ByVal HorDis As Double) As Point3d
        Dim DltHor As Double = HorDis * Cos(UseAng)
        Dim DltVer As Double = HorDis * Sin(UseAng)
        Return New Point3d(BasPnt.X + DltHor, BasPnt.Y + DltVer, BasPnt.Z)
    End Function

    ''' <summary>
    ''' Returns the angle in radians of the vector from BegPnt to EndPnt, measured from the world X
    ''' axis in the XY plane through the origin. For example, (0,0,0) to (0,1,0) gives pi/2.
    ''' </summary>
    Private Function AngleFromX(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double
        Dim PlnNul As New Plane(New Point3d(0.0, 0.0, 0.0), New Vector3d(0, 0, 1))
        Return (EndPnt - BegPnt).AngleOnPlane(PlnNul)
    End Function

    Private Function ReadWorldFile(ByVal FilNam As String) As List(Of String)
        Dim RwsLst As New List(Of String)
        Dim FilTxt As String = File.ReadAllText(FilNam)
        ' A file with CR LF line ends is split on CR, so each line after the first begins with a
        ' line feed. Double.Parse with its default styles allows this leading whitespace. A file
        ' with neither CR LF nor LF returns an empty list.
        If InStr(FilTxt, ControlChars.NewLine) <> 0 Then
            RwsLst.AddRange(FilTxt.Split(ControlChars.Cr))
        ElseIf InStr(FilTxt, ControlChars.Lf) <> 0 Then
            RwsLst.AddRange(FilTxt.Split(ControlChars.Lf))
        End If
        Return RwsLst
    End Function
End Module
