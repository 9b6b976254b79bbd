' Provides editor commands for raster image references in the active drawing. They align images to
' point pairs, raise overlapping geometry above images in draw order, clip an image to a boundary
' and trace a clip back to a polyline, add labels, and open an image's source file in its
' registered editor. Other commands purge definitions, scale, rotate or stretch images, and read
' or write world files. Most commands first check SupExtEditor.HasImages and only echo a message
' when it reports none. The editing commands stop as soon as a prompt does not return OK, so
' nothing is changed until every answer is in. The world-file commands share ReadWorldFile,
' AngleFromX and PolarPoint to place an image from six world-file values, and WorldMakeFile writes
' those values back from an image's pixel-to-model transform.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.DatabaseServices

Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Commands prompt through SupExtEditor.ActEdt and work on SupExtDatabase.ActDbs, with some
''' exceptions. LaunchEditor and WorldInsert open their transaction on the MDI active document's
''' database. WorldMakeFile also takes that document's editor. WorldMakeDwgs writes to new databases
''' it creates per image.
''' </summary>
Public Module ImgCmdUtils

#Region "Aligns On Selected Points"
    ''' <summary>
    ''' Moves, scales and rotates the selected images so that an old base/reference point pair lands
    ''' on a new base/reference pair. The four points and the Float answer are collected before the
    ''' image selection. With Float set to Yes, every other entity crossing an image's new outline
    ''' is raised above the images in draw order after all images are transformed.
    ''' </summary>
    Public Sub AlignFloat()

        ' The whole command runs only when HasImages reports images; otherwise only the message in
        ' the Else branch is echoed.
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then

            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

            '---------------------------------------------------------------------------
            '   Get Block / Reference Points
            '---------------------------------------------------------------------------
            Dim PtsOptB As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> Image Base Point:")
            ' Points are asked in a fixed order: old base, old reference, new base, new reference.
            ' Cancelling any prompt leaves the drawing untouched because no transaction has been
            ' started yet.
            Dim PtsResB As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(PtsOptB)
            If PtsResB.Status <> PromptStatus.OK Then Exit Sub

            Dim PtsOptR As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> Image Reference Point:")
            Dim PtsResR As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(PtsOptR)
            If PtsResR.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Get New Base / Reference Points
            '---------------------------------------------------------------------------
            Dim PtsOptNB As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> New Base Point:")
            Dim PtsResNB As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(PtsOptNB)
            If PtsResNB.Status <> PromptStatus.OK Then Exit Sub

            Dim PtsOptNR As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> New Reference Point:")
            Dim PtsResNR As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(PtsOptNR)
            If PtsResNR.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Get Option
            '---------------------------------------------------------------------------
            Dim BegOpt As New Bricscad.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Float Geometry:")
            ' Yes is the default, and the later tests compare StringResult with "Yes" exactly, so
            ' only that keyword turns the Float step on.
            BegOpt.Keywords.Add("Yes")
            BegOpt.Keywords.Add("No")
            BegOpt.Keywords.Default = "Yes"

            Dim BegRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(BegOpt)
            If BegRes.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Get Selection
            '---------------------------------------------------------------------------
            Dim FltLst As New List(Of TypedValue)
            ' Group code 0 is the entity type, so only IMAGE entities pass the selection; the same
            ' filter is used by the other selection commands here.
            FltLst.Add(New TypedValue(0, "IMAGE"))
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")

            Dim SelFlt As New Bricscad.EditorInput.SelectionFilter(FltLst.ToArray)
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
            If SelRes.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Get Rotation, Scale
            '---------------------------------------------------------------------------
            Dim RotAng As Double = 0.0
            ' The translation vector takes the old base onto the new base. It is applied first so
            ' that the later scaling and rotation can both pivot on the new base point. Example:
            ' base (10,5) and new base (110,45) give DirVec (100,40,0).
            Dim DirVec As Vector3d = PtsResB.Value.GetVectorTo(PtsResNB.Value)
            ' The scale applied below is DisNew / DisBas, the ratio of the new pair's separation
            ' to the old pair's. Example: old points 20 apart and new points 50 apart scale every
            ' image by 2.5 about the new base.
            Dim DisBas As Double = SupExtPoint3d.DistanceTo(PtsResB.Value, PtsResR.Value, False)
            Dim DisNew As Double = SupExtPoint3d.DistanceTo(PtsResNB.Value, PtsResNR.Value, False)

            Dim IntPnt As Point3d = Point3d.Origin
            ' When PntIntDirDir returns a value above zero, the rotation is the angle at IntPnt
            ' between the old and new reference points. For zero or less, the angle comes from the
            ' two azimuths in the Else branch. IntPnt is passed as the last argument and is read
            ' only in the first branch.
            Dim IntRes As Integer = SupGenMath.PntIntDirDir(PtsResB.Value, PtsResR.Value, PtsResNB.Value, PtsResNR.Value, IntPnt)

            If IntRes > 0 Then
                RotAng = SupGenMath.Angle3P(IntPnt, PtsResR.Value, PtsResNR.Value, False)
            Else
                ' Adding 360 keeps the input to AzimuthNormal positive for any azimuth above -360.
                ' The rotation is the old azimuth minus the new one. Example: normalized values 90
                ' and 30 give RotAng 60, which is later converted by SupGenDouble.ToRadians and
                ' applied about the Z axis.
                Dim AzmBas As Double = SupGenMath.Azimuth(PtsResB.Value, PtsResR.Value) + 360.0
                Dim AzmNew As Double = SupGenMath.Azimuth(PtsResNB.Value, PtsResNR.Value) + 360.0
                RotAng = SupGenMath.AzimuthNormal(AzmBas) - SupGenMath.AzimuthNormal(AzmNew)
            End If

            '---------------------------------------------------------------------------
            '   Process Images
            '---------------------------------------------------------------------------
            Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                Dim ObjIds As New List(Of ObjectId)
                Dim MspBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                ' The model space draw order table is opened for write before the loop so the
                ' Float step can reorder entities inside the same transaction.
                Dim DdrTab As DrawOrderTable = Trn.GetObject(MspBtr.DrawOrderTableId, OpenMode.ForWrite)

                ' Every selected image receives the same three transforms in the same order:
                ' displacement, then scaling about the new base, then rotation about the new base.
                ' With the displacement moved to the end, the scale and rotation would pivot on a
                ' point the image has not yet reached.
                For Each ImgId As ObjectId In SelRes.Value.GetObjectIds
                    Dim ImgRef As RasterImage = ImgId.GetObject(OpenMode.ForWrite)

                    ImgRef.TransformBy(Matrix3d.Displacement(DirVec))
                    ImgRef.TransformBy(Matrix3d.Scaling(DisNew / DisBas, PtsResNB.Value))
                    ImgRef.TransformBy(Matrix3d.Rotation(SupGenDouble.ToRadians(RotAng), _
                                                         New Vector3d(0.0, 0.0, 1.0), PtsResNB.Value))

                    '---------------------------------------------------------------------------
                    '    Check for overlap, store for moving, if needed
                    '---------------------------------------------------------------------------
                    If BegRes.StringResult = "Yes" Then
                        ' The outline comes from the corners after the transforms, so the crossing
                        ' polygon covers the image's new position. The "*" filter accepts entities
                        ' of every type.
                        Dim PntLst As List(Of Point3d) = SupExtRasterRef.Corners(ImgRef)
                        Dim FltExp As New List(Of TypedValue)
                        FltExp.Add(New TypedValue(0, "*"))
                        Dim ExpFlt As New Bricscad.EditorInput.SelectionFilter(FltExp.ToArray)
                        Dim ExpRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectCrossingPolygon(SupExtPntCollection.ToCollection(PntLst), ExpFlt)

                        If ExpRes.Status = PromptStatus.OK Then
                            For Each EntId As ObjectId In ExpRes.Value.GetObjectIds
                                ' The image itself is skipped. SupExtObjectId.CheckAdd gathers ids
                                ' from all images into the single ObjIds list, so geometry
                                ' crossing several images is collected in one place.
                                If EntId.Equals(ImgId) = False Then SupExtObjectId.CheckAdd(ObjIds, EntId)
                            Next
                        End If
                    End If
                Next

                '---------------------------------------------------------------------------
                '   Now everything is transformed, then move, if needed
                '---------------------------------------------------------------------------

                If BegRes.StringResult = "Yes" AndAlso ObjIds.Count > 0 Then
                    ' Everything gathered is raised in one MoveToTop call only after every image
                    ' is transformed. With Float set to No, or when nothing crosses any image, the
                    ' draw order is left alone.
                    DdrTab.MoveToTop(SupExtObjectId.ToCollection(ObjIds))
                End If

                Trn.Commit()
            End Using
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Clips one image to the outline of another entity. The boundary's points are mapped from
    ''' model space into the image's pixel space, because SetClipBoundary takes its polygon in pixel
    ''' coordinates. BoundGen maps from that same space back out.
    ''' </summary>
    Public Sub BoundClip()

        '---------------------------------------------------------------------------
        '   Editor
        '---------------------------------------------------------------------------
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) = False Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Images !!!", True)
            Exit Sub
        Else
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        End If

        '---------------------------------------------------------------------------
        '   Select Image
        '---------------------------------------------------------------------------
        Dim ImgOpt As New PromptEntityOptions(vbLf & "DS> Select Image:")
        ImgOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ImgOpt.AddAllowedClass(GetType(RasterImage), True)

        Dim ImgRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(ImgOpt)
        If ImgRes.Status <> PromptStatus.OK Then Exit Sub

        '---------------------------------------------------------------------------
        '   Select Boundary
        '---------------------------------------------------------------------------
        Dim BdyOpt As New PromptEntityOptions(vbLf & "DS> Select Boundary:")
        BdyOpt.SetRejectMessage(vbLf & "DS> Selection Error !")

        ' No class filter is set on the boundary prompt, so any entity can be picked. Its points
        ' come from SupExtEntity.Points called with -1.0, and their order becomes the clip
        ' polygon's vertex order.
        Dim BdyRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(BdyOpt)
        If BdyRes.Status <> PromptStatus.OK Then Exit Sub

        '---------------------------------------------------------------------------
        '   Process Data
        '---------------------------------------------------------------------------
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim ImgObj As RasterImage = ImgRes.ObjectId.GetObject(OpenMode.ForWrite)
            Dim BdyObj As Entity = BdyRes.ObjectId.GetObject(OpenMode.ForRead)

            Dim EntLst As List(Of Point3d) = SupExtEntity.Points(BdyObj, -1.0)
            Dim PolPnt As New Point2dCollection

            Dim OrgMat As Matrix3d = ImgObj.PixelToModelTransform
            ' PixelToModelTransform maps pixel coordinates into the drawing, and its inverse takes
            ' each boundary vertex back into pixel units. Example: for a transform that only
            ' scales by 0.5 and shifts by (100,200), model point (110,204) maps to pixel (20,8).
            Dim OrgInv As Matrix3d = OrgMat.Inverse

            For Each PntObj As Point3d In EntLst
                ' Convert2d on a default Plane, the XY plane through the origin, keeps the X and Y
                ' of each pixel-space point and drops Z.
                PolPnt.Add(PntObj.TransformBy(OrgInv).Convert2d(New Plane()))
            Next

            ' The Poly boundary type takes the collected points as a polygon. The image was opened
            ' for write above so this call can change it, and Commit makes the clip permanent.
            ImgObj.SetClipBoundary(ClipBoundaryType.Poly, PolPnt)
            Trn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Traces the clip boundary of one selected image as a closed polyline in model space, the
    ''' reverse of BoundClip. The boundary vertices stored in pixel space are pushed through
    ''' PixelToModelTransform into drawing coordinates.
    ''' </summary>
    Public Sub BoundGen()

        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then

            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

            '---------------------------------------------------------------------------
            '   Select Image
            '---------------------------------------------------------------------------
            Dim ImgOpt As New PromptEntityOptions(vbLf & "DS> Select Image:")
            ImgOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
            ImgOpt.AddAllowedClass(GetType(RasterImage), True)

            Dim ImgRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(ImgOpt)
            If ImgRes.Status <> PromptStatus.OK Then Exit Sub

            Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                Dim BtrMod As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                Dim ImgRef As RasterImage = ImgRes.ObjectId.GetObject(OpenMode.ForWrite)

                If ImgRef.IsClipped = True Then
                    ' GetClipBoundary returns 2D pixel-space points; they are lifted to 3D so that
                    ' the Matrix3d below can be applied to them.
                    Dim PntLst As List(Of Point3d) = SupExtPoint2d.To3D(SupExtPntCollection.ToList(ImgRef.GetClipBoundary))
                    Dim ModMat As Matrix3d = ImgRef.PixelToModelTransform

                    Dim PolObj As New Polyline(PntLst.Count)
                    PolObj.SetDatabaseDefaults(SupExtDatabase.ActDbs)

                    For VtxInd As Integer = 0 To PntLst.Count - 1
                        ' Each vertex is mapped by the pixel-to-model matrix and then flattened
                        ' with SupExtPoint3d.To2D, because AddVertexAt takes 2D points. The zero
                        ' bulge and widths give straight, thin segments, and vertices keep the
                        ' clip's own order from index 0 to Count-1.
                        Dim PntVtx As Point3d = PntLst(VtxInd).TransformBy(ModMat)
                        PolObj.AddVertexAt(VtxInd, SupExtPoint3d.To2D(PntVtx), 0.0, 0.0, 0.0)
                    Next

                    ' Setting Closed joins the last vertex back to the first, so the outline is
                    ' closed even when the clip list does not repeat its first point.
                    PolObj.Closed = True
                    BtrMod.AppendEntity(PolObj)
                    Trn.AddNewlyCreatedDBObject(PolObj, True)
                Else
                    ' An unclipped image only produces a message box; the transaction is still
                    ' committed, with no change made.
                    Call MsgBox("Selected image reference is not clipped.", MsgBoxStyle.Information)
                End If

                Trn.Commit()
            End Using
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Raises every entity crossing the outline of any selected image to the top of the draw order,
    ''' without moving the images themselves. This is AlignFloat's Float step on its own, so the
    ''' images are only opened for read.
    ''' </summary>
    Public Sub FloatGeo()

        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then

            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

            '---------------------------------------------------------------------------
            '   Get Selection
            '---------------------------------------------------------------------------
            Dim FltLst As New List(Of TypedValue)
            FltLst.Add(New TypedValue(0, "IMAGE"))
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Images to Float Geometry ...", True)

            Dim SelFlt As New Bricscad.EditorInput.SelectionFilter(FltLst.ToArray)
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
            If SelRes.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Process Images
            '---------------------------------------------------------------------------
            Dim ObjIds As New List(Of ObjectId)
            ' The selection ids are copied into a list before the transaction starts. ObjIds
            ' collects the crossing entities from all images so they are reordered together.
            Dim ThsIds As New List(Of ObjectId)(SelRes.Value.GetObjectIds)

            Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim MspBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                Dim DdrTab As DrawOrderTable = Trn.GetObject(MspBtr.DrawOrderTableId, OpenMode.ForWrite)

                For Each ImgId As ObjectId In ThsIds
                    Dim ImgRef As RasterImage = ImgId.GetObject(OpenMode.ForRead)
                    Dim PntLst As List(Of Point3d) = SupExtRasterRef.Corners(ImgRef)
                    Dim FltExp As New List(Of TypedValue)
                    FltExp.Add(New TypedValue(0, "*"))
                    Dim ExpFlt As New Bricscad.EditorInput.SelectionFilter(FltExp.ToArray)

                    ' The corner polygon from SupExtRasterRef.Corners bounds the crossing
                    ' selection. Every entity type passes the "*" filter, and the image itself is
                    ' excluded on the next lines.
                    Dim ExpRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectCrossingPolygon(SupExtPntCollection.ToCollection(PntLst), ExpFlt)

                    If ExpRes.Status = PromptStatus.OK Then
                        For Each EntId As ObjectId In ExpRes.Value.GetObjectIds
                            If EntId.Equals(ImgId) = False Then SupExtObjectId.CheckAdd(ObjIds, EntId)
                        Next
                    End If
                Next

                ' Nothing is reordered when no other entity crosses any selected image.
                If ObjIds.Count > 0 Then DdrTab.MoveToTop(SupExtObjectId.ToCollection(ObjIds))
                Trn.Commit()
            End Using
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

#End Region
#Region "Adds Label Attached to Selected Images"

    ''' <summary>
    ''' Places a multiline text label at the centre of each selected image. The label lists the
    ''' image's name, the folder and file name of its active file, and its pixel width and height on
    ''' separate lines.
    ''' </summary>
    Public Sub InfoLabel()

        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then

            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

            '---------------------------------------------------------------------------
            '   Get Selection
            '---------------------------------------------------------------------------
            Dim FltLst As New List(Of TypedValue)
            FltLst.Add(New TypedValue(0, "IMAGE"))
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")

            Dim MsgStr As String
            Dim SelFlt As New Bricscad.EditorInput.SelectionFilter(FltLst.ToArray)
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
            If SelRes.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Process Images
            '---------------------------------------------------------------------------
            Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                Dim MspBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                For Each ImgId As ObjectId In SelRes.Value.GetObjectIds
                    Dim ImgRef As RasterImage = ImgId.GetObject(OpenMode.ForRead)
                    Dim RefDef As RasterImageDef = ImgRef.ImageDefId.GetObject(OpenMode.ForWrite)

                    MsgStr = ImgRef.Name
                    ' \P is the MText paragraph break. Backslashes in the folder are doubled
                    ' because MText reads a single backslash as the start of a format code.
                    ' Example: a folder Maps\Ortho is stored as Maps\\Ortho so it displays
                    ' unchanged.
                    MsgStr = MsgStr & "\P" & Path.GetDirectoryName(RefDef.ActiveFileName).Replace("\", "\\")
                    MsgStr = MsgStr & "\P" & Path.GetFileName(RefDef.ActiveFileName)
                    ' ImageWidth and ImageHeight are joined as numbers, giving a last line such as
                    ' 4000x3000.
                    MsgStr = MsgStr & "\P" & ImgRef.ImageWidth & "x" & ImgRef.ImageHeight

                    Dim MtxExt As New MText()
                    MtxExt.SetDatabaseDefaults()
                    MtxExt.Attachment = AttachmentPoint.MiddleCenter
                    ' The label sits at the centroid of the image's corners with MiddleCenter
                    ' attachment, so it is centred on the image. No rotation is set on the text,
                    ' so it stays horizontal whatever the image's angle.
                    MtxExt.Location = SupExtPoint3d.Centroid(SupExtRasterRef.Corners(ImgRef), SupExtPoint3d.CentroidMethod.Standard)
                    MtxExt.Contents = MsgStr
                    MspBtr.AppendEntity(MtxExt)
                    Trn.AddNewlyCreatedDBObject(MtxExt, True)
                Next

                Trn.Commit()
            End Using
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

#End Region
#Region "Launches an External Editor"

    ''' <summary>
    ''' Opens the source file of one selected image in the application that the Windows registry
    ''' lists for the edit verb of its extension. The extension is passed without its dot to
    ''' ApplicationForExtension, and an empty result is reported as no editor defined.
    ''' </summary>
    Public Sub LaunchEditor()

        '---------------------------------------------------------------------------
        '   Editor
        '---------------------------------------------------------------------------
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) = False Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Images !!!", True)
            Exit Sub
        Else
            Dim ImgOpt As New PromptEntityOptions(vbCrLf & "DS> Select Image Object:")
            ImgOpt.SetRejectMessage(vbCrLf & "Select only IMAGE objects !!!")
            ImgOpt.AddAllowedClass(GetType(RasterImage), True)

            '---------------------------------------------------------------------------
            '   Get Selected Image Object
            '---------------------------------------------------------------------------
            Dim ImgRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(ImgOpt)
            If ImgRes.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Launch External Editor
            '---------------------------------------------------------------------------
            Dim AdsDbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

            Using Trn As Transaction = AdsDbs.TransactionManager.StartTransaction
                Dim RefImg As RasterImage = Trn.GetObject(ImgRes.ObjectId, OpenMode.ForRead)
                ' The definition is opened with openErased set to True, so an image whose
                ' definition has been erased can still be followed to a source file name.
                Dim RefDef As RasterImageDef = Trn.GetObject(RefImg.ImageDefId, OpenMode.ForRead, True)

                ' SourceFileName is the path as stored in the definition, and File.Exists resolves
                ' a relative path against the process's current directory. When the file is not
                ' found there, the command ends without a message.
                Dim FilSrc As String = RefDef.SourceFileName

                If IO.File.Exists(FilSrc) Then
                    Dim FilExt As String = IO.Path.GetExtension(FilSrc).Replace(".", "")
                    Dim AppNam As String = ApplicationForExtension(FilExt)

                    If SupExtStrings.IsValid(AppNam) Then
                        ' Disposing the Process object after Start releases only its handle; the
                        ' started editor keeps running independently of the command.
                        Using TmpPrc As New Process()
                            With TmpPrc
                                '---------------------------------------------------------------------------
                                '  Add quotes to include files with space(s) in file name
                                '---------------------------------------------------------------------------
                                .StartInfo.Arguments = SupExtStrings.InQuotes(FilSrc, """")
                                .StartInfo.FileName = AppNam
                                .Start()
                            End With
                        End Using
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Editor Application Defined For [" & FilExt.ToUpper & "] Extension !!!", True)
                    End If
                End If
            End Using
        End If
    End Sub

#End Region
#Region "Purge Unreferenced Image Definitions in Dictionary"
    ''' <summary>
    ''' Lets the user pick image definitions from a list and erases every image entity, in any
    ''' block, that uses a picked definition. It then erases the picked definitions themselves and
    ''' echoes counts of referenced and orphaned images removed.
    ''' </summary>
    Public Sub PurgeByDefs()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '---------------------------------------------------------------------------
        '   Get Definitions Dictionary Data
        '---------------------------------------------------------------------------
        Dim DefDic As New Dictionary(Of String, String)

        '---------------------------------------------------------------------------
        '   Process Data
        '---------------------------------------------------------------------------
        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' GetImageDictionary gives the named dictionary that holds image definitions. When its
            ' id is not valid, the Else branch reports no images, and the transaction is still
            ' committed.
            Dim IdsDic As ObjectId = RasterImageDef.GetImageDictionary(SupExtDatabase.ActDbs)

            If IdsDic.IsValid Then
                Dim ImgDic As DBDictionary = IdsDic.GetObject(OpenMode.ForRead)

                '---------------------------------------------------------------------------
                '   Get Name / File Name
                '---------------------------------------------------------------------------
                For Each DefEty As DictionaryEntry In ImgDic
                    Dim DefReg As RasterImageDef = DefEty.Value.GetObject(OpenMode.ForRead)
                    ' Keys are the dictionary entry names and values the active file names, so the
                    ' list shown to the user pairs each definition name with its file. Dictionary
                    ' entry names are unique, so Add never meets a duplicate key.
                    DefDic.Add(DefEty.Key, DefReg.ActiveFileName)
                Next

                Dim UrfIds As New List(Of ObjectId)

                '---------------------------------------------------------------------------
                '   Select Definitions to Purge
                '---------------------------------------------------------------------------
                If DefDic.Count > 0 Then
                    ' The returned string is split on the broken-bar character, giving one key per
                    ' chosen definition. Example: "ROAD¦SITE" yields the keys ROAD and SITE, whose
                    ' ids are then looked up in the image dictionary.
                    Dim DefNam As String = GenSelectMod.SelectItem("Raster Definitions", DefDic, True)

                    If SupExtStrings.IsValid(DefNam) Then
                        Dim DefLst As New List(Of String)(DefNam.Split("¦"c))

                        For Each DefKey As String In DefLst
                            Dim RefId As ObjectId = ImgDic(DefKey)
                            UrfIds.Add(RefId)
                        Next
                    End If
                End If

                '---------------------------------------------------------------------------
                '   Check Entities
                '---------------------------------------------------------------------------
                Dim BtbIds As ObjectId = SupExtDatabase.ActDbs.BlockTableId
                Dim BtbTab As BlockTable = BtbIds.GetObject(OpenMode.ForWrite)
                Dim RasCnt As Integer = 0
                Dim DefCnt As Integer = 0

                ' Every block table record is walked, model space, paper space layouts and block
                ' definitions alike, so image references nested in blocks are found as well as
                ' those placed directly in layouts.
                For Each BtrId As ObjectId In BtbTab
                    Dim BtrDbs As BlockTableRecord = Trn.GetObject(BtrId, OpenMode.ForRead)

                    For Each DbsId As ObjectId In BtrDbs
                        Dim DbsObj As Entity = Trn.GetObject(DbsId, OpenMode.ForRead)

                        If TypeOf DbsObj Is RasterImage Then
                            Dim RefImg As RasterImage = DbsObj

                            '---------------------------------------------------------------------------
                            '   Check for Orphaned or Referenced Raster Image Entities
                            '---------------------------------------------------------------------------
                            BtbIds = RefImg.ImageDefId

                            ' Images with no definition are always removed, whether or not
                            ' anything was chosen in the list. They are counted separately as
                            ' orphans.
                            ' Opened for write even on a locked layer, which refuses UpgradeOpen.
                            If BtbIds.IsNull Then
                                RefImg = Trn.GetObject(DbsId, OpenMode.ForWrite, False, True)
                                RefImg.Erase()
                                RasCnt += 1
                            ElseIf UrfIds.Contains(RefImg.ImageDefId) Then
                                RefImg = Trn.GetObject(DbsId, OpenMode.ForWrite, False, True)
                                RefImg.Erase()
                                DefCnt += 1
                            End If
                        End If
                    Next
                Next

                '---------------------------------------------------------------------------
                '   Now Erase Marked Definitions
                '---------------------------------------------------------------------------
                For Each DefId As ObjectId In UrfIds
                    ' Definitions are erased only after the entity loop has erased the images that
                    ' reference them. Each definition is opened for write here because the
                    ' dictionary entries were read earlier in read mode.
                    Dim DefReg As RasterImageDef = DefId.GetObject(OpenMode.ForWrite)
                    DefReg.Erase()
                Next

                ' DefCnt counts images removed because their definition was picked, and RasCnt
                ' counts those removed for having no definition. The erased definitions themselves
                ' are not counted.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & DefCnt & ") Referenced, (" & RasCnt & ") Orphaned Images Removed", True)
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Images !!!", True)
            End If

            Trn.Commit()
        End Using
    End Sub
#End Region
#Region "Scales About Base Point Coordinates"

    ''' <summary>
    ''' Scales and rotates each selected image about a chosen control point: its insertion position
    ''' or one of its four corners. The control point is found per image, so each image keeps its
    ''' own chosen corner fixed while it changes.
    ''' </summary>
    Public Sub ScaleRotate()

        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then

            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

            '---------------------------------------------------------------------------
            '   Get Selection
            '---------------------------------------------------------------------------
            Dim FltLst As New List(Of TypedValue)
            FltLst.Add(New TypedValue(0, "IMAGE"))
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")

            Dim SelFlt As New Bricscad.EditorInput.SelectionFilter(FltLst.ToArray)
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
            If SelRes.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Get Reference Point
            '---------------------------------------------------------------------------
            Dim BasOpt As New PromptKeywordOptions(vbCrLf & "DS> Control Point:")
            ' The keyword names follow the usual convention where the capital letters mark the
            ' shortcut the user can type: I, L, R, U and T. Because StringResult keeps this mixed
            ' casing, the Select Case below compares lower-cased text.
            BasOpt.Keywords.Add("Insertion")
            BasOpt.Keywords.Add("lowerLeft")
            BasOpt.Keywords.Add("lowerRight")
            BasOpt.Keywords.Add("Upperleft")
            BasOpt.Keywords.Add("upperrighT")
            BasOpt.Keywords.Default = "Insertion"

            Dim BasRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(BasOpt)

            If BasRes.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Get Scale and Rotation
            '---------------------------------------------------------------------------
            Dim SclOpt As New Bricscad.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
            ' Zero and negative scales are refused at the prompt, so the scaling matrix below
            ' never collapses or mirrors an image.
            SclOpt.AllowZero = False
            SclOpt.AllowNegative = False
            SclOpt.AllowNone = True
            SclOpt.DefaultValue = 1.0

            Dim SclRes As Bricscad.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(SclOpt)
            If SclRes.Status <> PromptStatus.OK Then Exit Sub

            Dim AngOpt As New Bricscad.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Rotation Angle:")
            AngOpt.AllowNone = True
            AngOpt.DefaultValue = 0.0

            Dim AngRes As Bricscad.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(AngOpt)
            If AngRes.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Check Data
            '---------------------------------------------------------------------------
            If SclRes.Value.Equals(1.0) AndAlso AngRes.Value.Equals(0.0) Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Scale = 1.0, Rotation = 0.0, Nothing To Do !!!", True)
                Exit Sub
            End If

            '---------------------------------------------------------------------------
            '   Process Images
            '---------------------------------------------------------------------------
            Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each ImgId As ObjectId In SelRes.Value.GetObjectIds

                    '---------------------------------------------------------------------------
                    '   Scale Image
                    '---------------------------------------------------------------------------
                    Dim ImgObj As RasterImage = ImgId.GetObject(OpenMode.ForWrite)
                    Dim ImgBas As Point3d = ImgObj.Position
                    Dim RefPts As List(Of Point3d) = SupExtRasterRef.Corners(ImgObj)

                    ' Corner indices follow the order this code takes from
                    ' SupExtRasterRef.Corners: 0 lower left, 1 upper left, 2 upper right, 3 lower
                    ' right. Insertion matches no case and keeps ImgObj.Position as the base.
                    Select Case BasRes.StringResult.ToLower
                        Case "lowerleft"
                            ImgBas = RefPts.Item(0)
                        Case "upperleft"
                            ImgBas = RefPts.Item(1)
                        Case "upperright"
                            ImgBas = RefPts.Item(2)
                        Case "lowerright"
                            ImgBas = RefPts.Item(3)
                    End Select

                    If SclRes.Value.Equals(1.0) = False Then
                        ' Uniform scaling and rotation about the same point commute, so their
                        ' order here does not change the result, and the control point stays fixed
                        ' under both. Example: scale 2 about corner (0,0) sends a corner at (10,5)
                        ' to (20,10).
                        ImgObj.TransformBy(Matrix3d.Scaling(SclRes.Value, ImgBas))
                    End If

                    If AngRes.Value.Equals(0.0) = False Then
                        ' The angle goes through SupGenDouble.ToRadians because Matrix3d.Rotation
                        ' takes radians. The rotation is about the world Z axis through the
                        ' control point.
                        ImgObj.TransformBy(Matrix3d.Rotation(SupGenDouble.ToRadians(AngRes.Value), _
                                                             New Vector3d(0, 0, 1), ImgBas))
                    End If
                Next

                Trn.Commit()
            End Using
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

#End Region
#Region "Scales Pixel X and Y Scale Factors by Factor"

    ''' <summary>
    ''' Stretches each selected image by separate X and Y factors while keeping its orientation
    ''' origin fixed. The factors multiply the orientation axis vectors, which carry the image's
    ''' extent in drawing units, as the axes built in WorldInsert show. A factor of 2 therefore
    ''' doubles that side.
    ''' </summary>
    Public Sub ScaleXY()

        '---------------------------------------------------------------------------
        '   Editor
        '---------------------------------------------------------------------------
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then

            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

            '---------------------------------------------------------------------------
            '   Get Selection
            '---------------------------------------------------------------------------
            Dim FltLst As New List(Of TypedValue)
            FltLst.Add(New TypedValue(0, "IMAGE"))
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")

            Dim SelFlt As New Bricscad.EditorInput.SelectionFilter(FltLst.ToArray)
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
            If SelRes.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Get Scales X and Y
            '---------------------------------------------------------------------------
            Dim SkyOpt As New Bricscad.EditorInput.PromptDoubleOptions(vbCrLf & "DS> X-Scale Factor:")
            ' Zero and negative factors are refused for both axes, so a stretched image can
            ' neither collapse to a line nor flip.
            SkyOpt.AllowZero = False
            SkyOpt.AllowNegative = False
            SkyOpt.AllowNone = True
            SkyOpt.DefaultValue = 1.0

            Dim SkyRes As Bricscad.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(SkyOpt)
            If SkyRes.Status <> PromptStatus.OK Then Exit Sub

            Dim EkyOpt As New Bricscad.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Y-Scale Factor:")
            EkyOpt.AllowZero = False
            EkyOpt.AllowNegative = False
            EkyOpt.AllowNone = True
            EkyOpt.DefaultValue = 1.0

            Dim EkyRes As Bricscad.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(EkyOpt)
            If EkyRes.Status <> PromptStatus.OK Then Exit Sub

            '---------------------------------------------------------------------------
            '   Check Data
            '---------------------------------------------------------------------------
            If SkyRes.Value.Equals(1.0) AndAlso EkyRes.Value.Equals(1.0) Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Both Scales = 1.0, Nothing To Do !!!", True)
                Exit Sub
            End If

            '---------------------------------------------------------------------------
            '   Process Images
            '---------------------------------------------------------------------------
            Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim RefXaz As Vector3d
                Dim RefYaz As Vector3d

                For Each ImgId As ObjectId In SelRes.Value.GetObjectIds
                    Dim RefImg As RasterImage = ImgId.GetObject(OpenMode.ForWrite)
                    ' Each axis is scaled along its own direction, so the angle between the axes
                    ' and the image's rotation stay the same. Example: an X axis of (300,0,0) with
                    ' factor 1.5 becomes (450,0,0), while a Y axis of (0,200,0) with factor 1 is
                    ' unchanged.
                    RefXaz = RefImg.Orientation.Xaxis.MultiplyBy(SkyRes.Value)
                    RefYaz = RefImg.Orientation.Yaxis.MultiplyBy(EkyRes.Value)
                    ' A new CoordinateSystem3d on the unchanged origin is assigned, so the corner
                    ' at the origin stays where it was and the image grows or shrinks away from
                    ' it.
                    RefImg.Orientation = New CoordinateSystem3d(RefImg.Orientation.Origin, RefXaz, RefYaz)
                Next

                Trn.Commit()
            End Using
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

#End Region
#Region "World Images Insertion"

    ''' <summary>
    ''' Inserts each chosen image into the active drawing's model space at the place its world file
    ''' gives, reusing any image definition already stored under the same key. All files share one
    ''' transaction. A failure on one file is reported, any definition created for it is erased, and
    ''' the loop moves on to the next file.
    ''' </summary>
    Public Sub WorldInsert()

        '---------------------------------------------------------------------------
        '   Get File(s)
        '---------------------------------------------------------------------------
        Dim TmpDlg As New OpenFileDialog()
        TmpDlg.Filter = "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|Windows Bitmap (*.bmp)|*.bmp|CompuServe Gif (*.gif)|*.gif|Joint Photographic Experts Group (*.jpg)|*.jpg|Portable Network Graphics (*.png)|*.png|LizardTech MrSID Images (*.sid)|*.sid|Tagged Image File (*.tif)|*.tif"
        TmpDlg.Title = "Select Image Files"
        TmpDlg.Multiselect = True

        If TmpDlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            '---------------------------------------------------------------------------
            '   Image Definition Load
            '---------------------------------------------------------------------------
            Dim PmtStr As String = AcdApp.PmtGetKeyWord("DS> Load Image Definition (Slower) ", "Yes No", "Yes", False)

            ' PmtGetKeyWord offers Yes and No, with Yes as the default. When its result fails
            ' SupExtStrings.IsValid, nothing is inserted. A No answer unloads each definition
            ' after its image is placed.
            If SupExtStrings.IsValid(PmtStr) Then
                Dim RegCnt As Integer = 0
                Dim AdsDbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

                Using Trn As Transaction = AdsDbs.TransactionManager.StartTransaction
                    For Each ImgFil As String In TmpDlg.FileNames
                        Dim ImgExt As String = Path.GetExtension(ImgFil)
                        Dim ImgNam As String = ImgFil.Replace(ImgExt, "")
                        ' The world-file suffix is the first and third letters of the extension
                        ' followed by w. Examples: .tif becomes .tfw, .jpg becomes .jgw and .png
                        ' becomes .pgw. The suffix is lower-cased and appended to the path without
                        ' its extension, so photo.TIF looks for photo.tfw.
                        Dim ImgWrk As String = ImgExt.Substring(0, 2) & ImgExt.Substring(3, 1)
                        Dim WldFil As String = ImgFil.Replace(ImgExt, "") & ImgWrk.ToLower & "w"

                        If File.Exists(WldFil) Then
                            ' ReadWorldFile returns the file's lines, and the first six are read
                            ' in world-file order: X pixel size, the two rotation terms, Y pixel
                            ' size, then the X and Y of the upper-left pixel. Parsing with the
                            ' invariant culture keeps a period as the decimal separator whatever
                            ' the system locale is.
                            Dim WldLst As List(Of String) = ReadWorldFile(WldFil)

                            '---------------------------------------------------------------------------
                            '    Get pixelsizeX, a,b,c
                            '---------------------------------------------------------------------------
                            Dim PixelsizeX As Double = Double.Parse(Trim(WldLst.Item(0)), Globalization.CultureInfo.InvariantCulture)     '  pixelsizeX
                            ' b is the Y change per pixel step along a row and becomes the Y part
                            ' of the X axis. c is the X change per step down a column and, after
                            ' its sign flip, becomes the X part of the Y axis.
                            Dim b As Double = Double.Parse(Trim(WldLst.Item(1)), Globalization.CultureInfo.InvariantCulture)              '  b
                            Dim c As Double = Double.Parse(Trim(WldLst.Item(2)), Globalization.CultureInfo.InvariantCulture)              '  c
                            Dim d As Double = Double.Parse(Trim(WldLst.Item(3)), Globalization.CultureInfo.InvariantCulture)              '  pixelsizeY
                            Dim a As Double = Double.Parse(Trim(WldLst.Item(4)), Globalization.CultureInfo.InvariantCulture)              '  a
                            Dim f As Double = Double.Parse(Trim(WldLst.Item(5)), Globalization.CultureInfo.InvariantCulture)              '  f

                            Dim NewDef As RasterImageDef = Nothing
                            Try
                                '---------------------------------------------------------------------------
                                '    Create image dictionary
                                '---------------------------------------------------------------------------
                                Dim ImgDic As ObjectId = RasterImageDef.GetImageDictionary(AdsDbs)
                                If ImgDic.IsNull Then
                                    ImgDic = RasterImageDef.CreateImageDictionary(AdsDbs)
                                End If
                                Dim ImgRct As DBDictionary = Trn.GetObject(ImgDic, OpenMode.ForWrite)

                                '---------------------------------------------------------------------------
                                '    Check if entry exists already, use existing in that case
                                '---------------------------------------------------------------------------
                                Dim KeyNam As String = UCase(Path.GetFileNameWithoutExtension(ImgFil))
                                Dim ImgDef As RasterImageDef = Nothing
                                Dim RegId As ObjectId = ObjectId.Null

                                ' Keys are the upper-cased file name without folder or extension.
                                ' Files with the same base name, from different folders or with
                                ' different extensions, therefore share the definition first
                                ' stored under that name.
                                If ImgRct.Contains(KeyNam) Then
                                    RegId = ImgRct.GetAt(KeyNam)
                                    ImgDef = Trn.GetObject(RegId, OpenMode.ForWrite)
                                Else
                                    ImgDef = New RasterImageDef()
                                    ImgDef.SourceFileName = ImgFil
                                    ' The new definition is loaded before it is added and before
                                    ' its Size is read for the orientation vectors below.
                                    ImgDef.Load()
                                    RegId = ImgRct.SetAt(KeyNam, ImgDef)
                                    Trn.AddNewlyCreatedDBObject(ImgDef, True)
                                    NewDef = ImgDef
                                End If

                                '---------------------------------------------------------------------------
                                '    Now create image references
                                '---------------------------------------------------------------------------
                                Using RasRef As RasterImage = New RasterImage
                                    RasRef.ImageDefId = RegId

                                    '---------------------------------------------------------------------------
                                    '    Place image
                                    '---------------------------------------------------------------------------
                                    If c > 0 Then
                                        ' Both branches negate the value, here c and below d: a
                                        ' positive value turns negative, and zero or a negative
                                        ' value turns positive. World-file rows count downward, so
                                        ' flipping these signs makes the Y axis point up. Example:
                                        ' a Y pixel size of -0.5 becomes 0.5.
                                        c = -c
                                    Else
                                        c = Math.Abs(c)
                                    End If

                                    If d > 0 Then
                                        d = -d
                                    Else
                                        d = Math.Abs(d)
                                    End If

                                    Dim org As Point3d = New Point3d(a, f, 0)
                                    ' Each orientation axis spans the whole image: pixel size
                                    ' times pixel count. Example: X pixel size 0.5, b 0, c 0, d
                                    ' flipped to 0.5 and an image of 2000 by 1000 pixels give ux
                                    ' (1000,0,0) and uy (0,500,0). The image then covers 1000 by
                                    ' 500 drawing units from org.
                                    Dim ux As Vector3d = New Vector3d(PixelsizeX * ImgDef.Size.X, b * ImgDef.Size.X, 0.0)
                                    Dim uy As Vector3d = New Vector3d(c * ImgDef.Size.Y, d * ImgDef.Size.Y, 0.0)

                                    RasRef.Orientation = New CoordinateSystem3d(org, ux, uy)

                                    ' The vertices from GetVertices are reordered to 0, 3, 2, 1,
                                    ' which reverses the walk direction while keeping vertex 0
                                    ' first, and only these four are kept. The origin shift below
                                    ' reads vertices 0, 1 and 2 of this reordered list.
                                    Dim lData As Point3dCollection = RasRef.GetVertices
                                    Dim lDatas As New Point3dCollection
                                    lDatas.Add(lData(0))
                                    lDatas.Add(lData(3))
                                    lDatas.Add(lData(2))
                                    lDatas.Add(lData(1))
                                    lData.Clear()
                                    For i As Integer = 0 To 3
                                        lData.Add(lDatas(i))
                                    Next
                                    Dim org2 As Point3d = New Point3d()
                                    ' org2 starts at reordered vertex 1 and moves half an X pixel
                                    ' in the direction from vertex 2 towards vertex 1. dis is half
                                    ' the length of (PixelsizeX, b); example: PixelsizeX 0.5 and b
                                    ' 0 give a move of 0.25.
                                    Dim dxMid As Double = AngleFromX(lData(2), lData(1))
                                    Dim dis As Double = New Vector2d(PixelsizeX, b).Length * 0.5
                                    org2 = PolarPoint(lData(1), dxMid, dis)
                                    Dim LineSource As LineSegment3d = New LineSegment3d(lData(1), lData(0))
                                    Dim dxCalc As Double = AngleFromX(lData(1), lData(0))
                                    Dim disY As Double = New Vector2d(d, c).Length * 0.5
                                    ' From there, org2 moves from vertex 1 towards vertex 0 by
                                    ' twice that edge's length less half the length of (d, c).
                                    ' Example: an edge 500 long with d 0.5 and c 0 gives a move of
                                    ' 999.75. The orientation is then set again with the same
                                    ' axes, which shifts the image without resizing it.
                                    org2 = PolarPoint(org2, dxCalc, LineSource.Length * 2 - disY)
                                    RasRef.Orientation = New CoordinateSystem3d(org2, ux, uy)

                                    Dim BtrTab As BlockTable = AdsDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                                    Dim BtrMod As BlockTableRecord = Trn.GetObject(BtrTab(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                                    BtrMod.AppendEntity(RasRef)
                                    Trn.AddNewlyCreatedDBObject(RasRef, True)

                                    '---------------------------------------------------------------------------
                                    '    Associate image reference to definition
                                    '---------------------------------------------------------------------------
                                    RasRef.AssociateRasterDef(ImgDef)
                                    ' Show displays the image, and ShowUnAligned lets it display
                                    ' when it is not aligned with the current view.
                                    RasRef.DisplayOptions = ImageDisplayOptions.Show Or ImageDisplayOptions.ShowUnAligned
                                    RasRef.ShowImage = True
                                    ' Any answer other than Yes unloads the definition once the
                                    ' image is associated, after its Size has already been read
                                    ' for the axes. This applies to reused definitions as well as
                                    ' new ones.
                                    If PmtStr <> "Yes" Then ImgDef.Unload(True)

                                    RegCnt += 1
                                End Using
                            Catch ex As Exception
                                ' Only a definition created in this iteration is erased on
                                ' failure; a reused definition stays in the dictionary. Because
                                ' the transaction is shared, images already placed for earlier
                                ' files are kept and committed after the loop.
                                If NewDef IsNot Nothing AndAlso NewDef.IsErased = False Then NewDef.Erase()
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & IO.Path.GetFileNameWithoutExtension(ImgFil) & "] " & ex.Message, True)
                                Continue For
                            End Try
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & IO.Path.GetFileNameWithoutExtension(ImgFil) & "] World File Not Found !!!", True)
                        End If
                    Next
                    ' One commit covers every inserted image. RegCnt counts only files that
                    ' reached the end of the Try block, not those without a world file or those
                    ' that failed.
                    Trn.Commit()
                End Using
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & RegCnt.ToString & ") images inserted, zoom extents may be necessary.", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one new drawing per chosen image that has a world file, placing the image as
    ''' WorldInsert does but inside a fresh database. Each drawing is saved next to its image with a
    ''' .dwg extension, and the active drawing is not touched. Files without a world file are
    ''' skipped here without a message.
    ''' </summary>
    Public Sub WorldMakeDwgs()

        '---------------------------------------------------------------------------
        '   Get File(s)
        '---------------------------------------------------------------------------
        Dim TmpDlg As New OpenFileDialog()
        TmpDlg.Filter = "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|Windows Bitmap (*.bmp)|*.bmp|CompuServe Gif (*.gif)|*.gif|Joint Photographic Experts Group (*.jpg)|*.jpg|Portable Network Graphics (*.png)|*.png|LizardTech MrSID Images (*.sid)|*.sid|Tagged Image File (*.tif)|*.tif"
        TmpDlg.Title = "Select Image Files"
        TmpDlg.Multiselect = True

        If TmpDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim RegCnt As Integer = 0

            For Each ImgFil As String In TmpDlg.FileNames
                Dim ImgExt As String = Path.GetExtension(ImgFil)
                Dim ImgNam As String = ImgFil.Replace(ImgExt, "")
                Dim ImgWrk As String = ImgExt.Substring(0, 2) & ImgExt.Substring(3, 1)
                Dim WldFil As String = ImgFil.Replace(ImgExt, "") & ImgWrk.ToLower & "w"

                If File.Exists(WldFil) Then
                    ' The drawing path swaps the image's extension for .dwg, so photo.tif is saved
                    ' as photo.dwg in the same folder.
                    Dim FilNam As String = ImgFil.Replace(System.IO.Path.GetExtension(ImgFil), ".dwg")
                    Dim WldLst As List(Of String) = ReadWorldFile(WldFil)

                    '---------------------------------------------------------------------------
                    '    Get pixelsizeX, a,b,c
                    '---------------------------------------------------------------------------
                    Dim PixelsizeX As Double = Double.Parse(Trim(WldLst.Item(0)), Globalization.CultureInfo.InvariantCulture)      '  pixelsizeX
                    Dim b As Double = Double.Parse(Trim(WldLst.Item(1)), Globalization.CultureInfo.InvariantCulture)               '  b
                    Dim c As Double = Double.Parse(Trim(WldLst.Item(2)), Globalization.CultureInfo.InvariantCulture)               '  c
                    Dim d As Double = Double.Parse(Trim(WldLst.Item(3)), Globalization.CultureInfo.InvariantCulture)               '  pixelsizeY
                    Dim a As Double = Double.Parse(Trim(WldLst.Item(4)), Globalization.CultureInfo.InvariantCulture)               '  a
                    Dim f As Double = Double.Parse(Trim(WldLst.Item(5)), Globalization.CultureInfo.InvariantCulture)

                    ' Database(True, False) builds a default drawing with no document, and the
                    ' Using block disposes it after saving. The transaction is started by hand and
                    ' disposed in Finally, so a failure that skips Commit leaves this database
                    ' without the image.
                    Using AdsDbs As Database = New Database(True, False)
                    Dim Trn As Transaction = AdsDbs.TransactionManager.StartTransaction
                    Dim KeyNam As String = UCase(Path.GetFileNameWithoutExtension(ImgFil))
                    Dim RasRef As RasterImage = New RasterImage
                    Dim ImgOk As Boolean = False

                    Try
                        '---------------------------------------------------------------------------
                        '    Create image dictionary
                        '---------------------------------------------------------------------------
                        Dim ImgDic As ObjectId = RasterImageDef.GetImageDictionary(AdsDbs)
                        If ImgDic.IsNull Then
                            ImgDic = RasterImageDef.CreateImageDictionary(AdsDbs)
                        End If
                        ' The dictionary is opened for read and upgraded to write just before
                        ' SetAt adds the new definition.
                        Dim ImgRct As DBDictionary = DirectCast(Trn.GetObject(ImgDic, OpenMode.ForRead), DBDictionary)

                        Dim ImgDef As RasterImageDef = New RasterImageDef()

                        '---------------------------------------------------------------------------
                        '    Load image definition and add to dictionary
                        '---------------------------------------------------------------------------
                        ImgDef.SourceFileName = ImgFil
                        ' Load runs before the definition is stored, so its Size is available when
                        ' the orientation axes are built below.
                        ImgDef.Load()
                        ImgRct.UpgradeOpen()
                        Dim RegId As ObjectId = ImgRct.SetAt(KeyNam, ImgDef)
                        Trn.AddNewlyCreatedDBObject(ImgDef, True)

                        '---------------------------------------------------------------------------
                        '    Now create image references
                        '---------------------------------------------------------------------------
                        RasRef.ImageDefId = RegId

                        '---------------------------------------------------------------------------
                        '    Place image
                        '---------------------------------------------------------------------------
                        If c > 0 Then
                            c = -c
                        Else
                            c = Math.Abs(c)
                        End If

                        If d > 0 Then
                            d = -d
                        Else
                            d = Math.Abs(d)
                        End If

                        Dim org As Point3d = New Point3d(a, f, 0)
                        Dim ux As Vector3d = New Vector3d(PixelsizeX * ImgDef.Size.X, b * ImgDef.Size.X, 0.0)
                        Dim uy As Vector3d = New Vector3d(c * ImgDef.Size.Y, d * ImgDef.Size.Y, 0.0)
                        RasRef.Orientation = New CoordinateSystem3d(org, ux, uy)

                        '---------------------------------------------------------------------------
                        '    Origin of image is on top-left, change to bottom-left
                        '---------------------------------------------------------------------------
                        Dim lData As Point3dCollection = RasRef.GetVertices
                        Dim lDatas As New Point3dCollection
                        lDatas.Add(lData(0))
                        lDatas.Add(lData(3))
                        lDatas.Add(lData(2))
                        lDatas.Add(lData(1))
                        lData.Clear()

                        For i As Integer = 0 To 3
                            lData.Add(lDatas(i))
                        Next

                        ' ubit and bSizeY are half the X and half the Y pixel lengths. They feed
                        ' the same two-step origin shift as in WorldInsert; example: an X pixel
                        ' size of 0.5 with no rotation term gives ubit 0.25.
                        Dim ubit As Double = New Vector2d(PixelsizeX, b).Length * 0.5
                        Dim bSizeY As Double = New Vector2d(d, c).Length * 0.5
                        Dim Org2 As New Point3d

                        Dim dxMid As Double = AngleFromX(lData(2), lData(1))
                        Org2 = PolarPoint(lData(1), dxMid, ubit)

                        Dim LineSource As New LineSegment3d(lData(1), lData(0))
                        Dim dxCalc As Double = AngleFromX(lData(1), lData(0))
                        Org2 = PolarPoint(Org2, dxCalc, LineSource.Length * 2 - bSizeY)
                        RasRef.Orientation = New CoordinateSystem3d(Org2, ux, uy)

                        '---------------------------------------------------------------------------
                        '    Add image to model space
                        '---------------------------------------------------------------------------
                        Dim BtrTab As BlockTable = Trn.GetObject(AdsDbs.BlockTableId, OpenMode.ForRead)
                        Dim BtrMod As BlockTableRecord = CType(BtrTab(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite), BlockTableRecord)
                        BtrMod.AppendEntity(RasRef)
                        Trn.AddNewlyCreatedDBObject(RasRef, True)

                        '---------------------------------------------------------------------------
                        '    Associate image reference to definition
                        '---------------------------------------------------------------------------
                        RasRef.AssociateRasterDef(ImgDef)
                        ' Commit comes before the counter and the ImgOk flag, so a file is counted
                        ' and saved only when its changes were committed.
                        Trn.Commit()
                        RegCnt += 1
                        ImgOk = True
                    Catch ex As Exception
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & IO.Path.GetFileNameWithoutExtension(ImgFil) & "] " & ex.Message, True)
                    Finally
                        Trn.Dispose()
                    End Try

                    ' A drawing is saved only for an image that was committed, after
                    ' GenDrawObjs.DbZoomExtents has run on its database; a failed file leaves no
                    ' .dwg behind.
                    If ImgOk Then
                        Call GenDrawObjs.DbZoomExtents(AdsDbs)
                        Call AdsDbs.SaveAs(FilNam, DwgVersion.Current)
                    End If
                    End Using
                End If
            Next
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & RegCnt.ToString & ") drawings created from world files.", True)
        End If
    End Sub

    ''' <summary>
    ''' Writes a world file next to each selected image's source file from the image's current
    ''' placement in the drawing. An existing world file is copied once to a .bak file, and the
    ''' world file is then rewritten.
    ''' </summary>
    Public Sub WorldMakeFile()
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then
            Dim AcEdt As Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
            Dim MsgStr As String = "DS> Important: World files automatically written to the image folder ..."
            AcEdt.WriteMessage(vbCrLf & MsgStr & vbCr)
            Dim AcFil(0) As TypedValue
            AcFil(0) = New TypedValue(DxfCode.Start, "IMAGE")
            Dim AcFlt As SelectionFilter = New SelectionFilter(AcFil)
            Dim AcPsr As PromptSelectionResult = AcEdt.GetSelection(AcFlt)
            If AcPsr.Status = PromptStatus.OK Then
                Dim WOFICT As Integer = 0
                Using AcTrans As Transaction = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    For Each foundId As ObjectId In AcPsr.Value.GetObjectIds
                        Dim MyR As RasterImage = AcTrans.GetObject(foundId, OpenMode.ForRead)
                        Dim MyI As RasterImageDef = AcTrans.GetObject(MyR.ImageDefId, OpenMode.ForRead, True)
                        Dim ImgEXT As String = Path.GetExtension(MyI.SourceFileName)                    ' .tif
                        Dim ImgFil As String = MyI.SourceFileName.Replace(ImgEXT, "")
                        Dim NewSuf As String = ImgEXT.Substring(0, 2) & ImgEXT.Substring(3, 1)          ' .tw > tfw
                        Dim WorFil As String = MyI.SourceFileName.Replace(ImgEXT, "") & NewSuf.ToLower & "w"
                        If File.Exists(WorFil) Then
                            ' The backup keeps the world file's base name with .bak, so photo.tfw
                            ' gives photo.bak, joined with a forward slash. A backup that already
                            ' exists is never replaced, so it keeps the first copy taken.
                            Dim BakFil As String = Path.GetDirectoryName(WorFil) & "/" & Path.GetFileNameWithoutExtension(WorFil) & ".bak"
                            If Not File.Exists(BakFil) Then File.Copy(WorFil, BakFil)
                        End If
                        ' The CoordinateSystem3d of the pixel-to-model matrix gives its X axis, Y
                        ' axis and origin. These are the model step per pixel along a row, the
                        ' model step per pixel down a column, and the model point of pixel (0,0).
                        Dim CooSys As CoordinateSystem3d = MyR.PixelToModelTransform.CoordinateSystem3d
                        Using OutFile As New StreamWriter(WorFil, False, System.Text.Encoding.Default)
                            ' The six lines follow world-file order: X axis X and Y, Y axis X and
                            ' Y, then origin X and Y. Each is written with 16 decimals and a
                            ' period as separator. The writer was opened with append set to False,
                            ' so old content is replaced.
                            OutFile.WriteLine(CooSys.Xaxis.X.ToString("f16", Globalization.CultureInfo.InvariantCulture))
                            OutFile.WriteLine(CooSys.Xaxis.Y.ToString("f16", Globalization.CultureInfo.InvariantCulture))
                            OutFile.WriteLine(CooSys.Yaxis.X.ToString("f16", Globalization.CultureInfo.InvariantCulture))
                            OutFile.WriteLine(CooSys.Yaxis.Y.ToString("f16", Globalization.CultureInfo.InvariantCulture))
                            OutFile.WriteLine(CooSys.Origin.X.ToString("f16", Globalization.CultureInfo.InvariantCulture))
                            OutFile.WriteLine(CooSys.Origin.Y.ToString("f16", Globalization.CultureInfo.InvariantCulture))
                            OutFile.Close()
                        End Using
                        WOFICT += 1
                    Next
                End Using
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & WOFICT.ToString & ") world files created.", True)
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Finds the executable registered for editing files of an extension. The extension key under
    ''' HKEY_CLASSES_ROOT names a file type, and that type's shell\edit\command default value holds
    ''' the command line. Any failure, such as a missing key or no edit verb, is caught and leaves
    ''' the empty result set on entry.
    ''' </summary>
    Private Function ApplicationForExtension(ByVal ChkExt As String) As String
        ApplicationForExtension = ""

        Try
            Dim Extensions As String = "." & ChkExt
            Dim subPath As RegistryKey = Microsoft.Win32.Registry.ClassesRoot
            Dim openWithKey As RegistryKey = subPath.OpenSubKey(Extensions)
            ' GetValue(Nothing) reads the key's default value, which for an extension key is the
            ' name of its file type.
            Dim progKey As String = CStr(openWithKey.GetValue(Nothing))
            openWithKey.Close()
            Dim executableKey As RegistryKey = subPath.OpenSubKey(progKey & "\shell\edit\command")
            Dim openCmdApp As String = executableKey.GetValue(Nothing).ToString
            executableKey.Close()
            ' The program path is cut from the command line in three steps: the quote-space-quote
            ' between program and argument becomes a bar, all quotes are removed, and only the
            ' text before the bar is kept. Example: "editor.exe" "%1" becomes editor.exe|%1 and
            ' yields editor.exe. A command without such a pair has no bar, so Substring throws and
            ' the Catch returns the empty string.
            openCmdApp = openCmdApp.Replace(""" """, """|""")
            openCmdApp = openCmdApp.Replace("""", "")
            openCmdApp = openCmdApp.Substring(0, openCmdApp.IndexOf("|"))
            ApplicationForExtension = openCmdApp.Trim
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Returns the point HorDis away from BasPnt in direction UseAng, measured in radians from the
    ''' X axis, keeping BasPnt's Z. Example: base (1,2,3), angle pi/2 and distance 4 give (1,6,3).
    ''' </summary>
    Private Function PolarPoint(ByVal BasPnt As Point3d, ByVal UseAng As Double, ByVal HorDis As Double) As Point3d

        Dim DltX As Double = HorDis * Math.Cos(UseAng)
        Dim DltY As Double = HorDis * Math.Sin(UseAng)

        Return New Point3d(BasPnt.X + DltX, BasPnt.Y + DltY, BasPnt.Z)
    End Function

    ''' <summary>
    ''' Returns the angle of the vector from BegPnt to EndPnt projected onto the XY plane, in
    ''' radians from 0 up to 2pi, counter-clockwise about the Z normal. Example: from (0,0) to
    ''' (0,-1) gives 3pi/2.
    ''' </summary>
    Private Function AngleFromX(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double

        Dim v1 As Vector3d = EndPnt - BegPnt
        Return v1.AngleOnPlane(New Plane(New Point3d(0, 0, 0), New Vector3d(0, 0, 1)))
    End Function

    ''' <summary>
    ''' Reads the whole file and splits it into lines. With Windows line ends the split is on CR,
    ''' which leaves each later item starting with LF; files with LF alone are split on LF. A file
    ''' with no line break gives an empty list. Callers parse the first six items with Double.Parse,
    ''' whose default style accepts surrounding white space such as that LF.
    ''' </summary>
    Private Function ReadWorldFile(ByVal FilNam As String) As List(Of String)

        '---------------------------------------------------------------------------
        '   Get the file content
        '---------------------------------------------------------------------------
        Dim WldLst As New List(Of String)
        Dim ReaStr As String = IO.File.ReadAllText(FilNam)

        '---------------------------------------------------------------------------
        '   Check for Windows (CR + LF) or Unix (LF) line separators
        '---------------------------------------------------------------------------
        If InStr(ReaStr, vbCrLf) <> 0 Then
            WldLst.AddRange(ReaStr.Split(CChar(vbCr)))
        ElseIf InStr(ReaStr, vbLf) <> 0 Then
            WldLst.AddRange(ReaStr.Split(CChar(vbLf)))
        End If

        Return WldLst
    End Function

#End Region
End Module
