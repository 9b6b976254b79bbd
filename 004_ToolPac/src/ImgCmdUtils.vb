' AutoCAD commands for raster image references in the active drawing: moving, scaling and rotating
' images, converting between clip boundaries and polylines, raising overlapping geometry above
' images in draw order, labelling images, opening an external editor, purging image definitions,
' and reading or writing world files. Most commands first check HasImages, then chain editor
' prompts where each later step runs only when the previous prompt returned PromptStatus.OK, so
' cancelling any prompt ends the command without changes. Edits to the active drawing happen
' inside one transaction per command, committed once at the end, so nothing is written when an
' exception escapes before that commit. The private helpers at the bottom supply the registry
' lookup for LaunchEditor and the world-file reading and geometry used by WorldInsert and
' WorldMakeDwgs.
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Module ImgCmdUtils

    ''' <summary>
    ''' Moves, scales and rotates the selected images so the segment from the first base point to
    ''' its reference point lands on the segment between the second pair of points. With Float
    ''' Geometry set to Yes, it also brings every other entity crossing the moved images to the top
    ''' of the draw order.
    ''' </summary>
    Public Sub AlignFloat()
        ' HasImages gates the command; when it fails only the no-images message is shown.
        If HasImages(ActEdt) Then
            SetCommandHelp(ActEdt, "")
            ' The four picks define an old and a new segment; each prompt is nested, so a cancel
            ' at any step ends the command before any selection or transaction.
            Dim BasPnt1 As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Image Base Point:"))
            If BasPnt1.Status = PromptStatus.OK Then
                Dim RefPnt1 As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Image Reference Point:"))
                If RefPnt1.Status = PromptStatus.OK Then
                    Dim BasPnt2 As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> New Base Point:"))
                    If BasPnt2.Status = PromptStatus.OK Then
                        Dim RefPnt2 As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> New Reference Point:"))
                        If RefPnt2.Status = PromptStatus.OK Then
                            Dim FloGeo As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Float Geometry:")
                            FloGeo.Keywords.Add("Yes")
                            FloGeo.Keywords.Add("No")
                            ' Yes is the default keyword offered at the prompt, so floating is on
                            ' unless the user picks No.
                            FloGeo.Keywords.Default = "Yes"
                            Dim FloGeoRes As PromptResult = ActEdt.GetKeywords(FloGeo)
                            If FloGeoRes.Status = PromptStatus.OK Then
                                Dim FilTyp As New List(Of TypedValue)
                                ' DxfCode.Start with IMAGE limits the selection to raster image
                                ' entities, which the casts to RasterImage in the loop below rely
                                ' on.
                                FilTyp.Add(New TypedValue(DxfCode.Start, "IMAGE"))
                                ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
                                Dim PSSpa As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FilTyp.ToArray))
                                If PSSpa.Status = PromptStatus.OK Then
                                    Dim RotAng As Double = 0.0
                                    ' This translation carries the old base point onto the new
                                    ' one; because it is applied first, BasPnt2 becomes the pivot
                                    ' for the scale and rotation that follow.
                                    Dim MovVec As Vector3d = BasPnt1.Value.GetVectorTo(BasPnt2.Value)
                                    ' The scale factor is the new segment length over the old one:
                                    ' an old length of 10 and a new length of 25 give a factor of
                                    ' 2.5.
                                    Dim InsOri As Double = DistanceTo(BasPnt1.Value, RefPnt1.Value, False)
                                    Dim InsNew As Double = DistanceTo(BasPnt2.Value, RefPnt2.Value, False)
                                    Dim IntPnt As New Point3d
                                    ' PntIntDirDir fills IntPnt from the two point pairs; a
                                    ' positive result selects the Angle3P branch, measured at
                                    ' IntPnt between the two reference points.
                                    Dim IntTyp As Integer = PntIntDirDir(BasPnt1.Value, RefPnt1.Value, BasPnt2.Value, RefPnt2.Value, IntPnt)
                                    If IntTyp > 0 Then
                                        RotAng = Angle3P(IntPnt, RefPnt1.Value, RefPnt2.Value, False)
                                    Else
                                        ' Otherwise the rotation is the difference of the two
                                        ' segment azimuths; each is shifted by 360 and passed
                                        ' through AzimuthNormal before subtracting.
                                        Dim dblAzi1 As Double = Azimuth(BasPnt1.Value, RefPnt1.Value) + 360.0
                                        Dim dblAzi2 As Double = Azimuth(BasPnt2.Value, RefPnt2.Value) + 360.0
                                        RotAng = AzimuthNormal(dblAzi1) - AzimuthNormal(dblAzi2)
                                    End If
                                    ' One transaction covers every image and the draw-order
                                    ' change, so all selected images move together or, if anything
                                    ' throws before Commit, none do.
                                    Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                                        Dim TarIds As New List(Of ObjectId)
                                        Dim TarMod As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                                        ' The model space draw-order table is opened for write up
                                        ' front because MoveToTop is called on it after the loop.
                                        Dim TarDrw As DrawOrderTable = AcTrans.GetObject(TarMod.DrawOrderTableId, OpenMode.ForWrite)
                                        For Each CurObjId As ObjectId In PSSpa.Value.GetObjectIds
                                            Dim NewImg As RasterImage = CurObjId.GetObject(OpenMode.ForWrite)
                                            ' Order matters: displacing first puts the old base
                                            ' point on BasPnt2, and the scale and rotation that
                                            ' follow both pivot on BasPnt2, so that point stays
                                            ' where the displacement put it.
                                            NewImg.TransformBy(Matrix3d.Displacement(MovVec))
                                            NewImg.TransformBy(Matrix3d.Scaling(InsNew / InsOri, BasPnt2.Value))
                                            ' The angle is in degrees and is converted for
                                            ' Matrix3d.Rotation, which turns about the world Z
                                            ' axis through BasPnt2.
                                            NewImg.TransformBy(Matrix3d.Rotation(ToRadians(RotAng), New Vector3d(0, 0, 1), BasPnt2.Value))
                                            If FloGeoRes.StringResult = "Yes" Then
                                                ' Corners are read after the transforms, so the
                                                ' crossing polygon covers the image at its new
                                                ' position.
                                                Dim ImgCrn As List(Of Point3d) = Corners(NewImg)
                                                Dim FilTop As New List(Of TypedValue)
                                                ' A Start value of * matches every entity type.
                                                FilTop.Add(New TypedValue(DxfCode.Start, "*"))
                                                Dim CrpFil As New SelectionFilter(FilTop.ToArray)
                                                ' A crossing polygon picks everything inside or
                                                ' crossing the image outline, including the image
                                                ' itself and any other image there.
                                                Dim PSSinImg As PromptSelectionResult = ActEdt.SelectCrossingPolygon(SupExtPntCollection.ToCollection(ImgCrn), CrpFil)
                                                If PSSinImg.Status = PromptStatus.OK Then
                                                    For Each TarId As ObjectId In PSSinImg.Value.GetObjectIds
                                                        ' Only the image being processed is skipped; other
                                                        ' images found in the polygon are collected too and
                                                        ' are raised along with the geometry.
                                                        If Not TarId.Equals(CurObjId) Then
                                                            CheckAdd(TarIds, TarId)
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        Next
                                        If FloGeoRes.StringResult = "Yes" Then
                                            ' All collected entities are raised in a single
                                            ' MoveToTop call after the loop; with an empty list
                                            ' the call is skipped.
                                            If TarIds.Count > 0 Then TarDrw.MoveToTop(SupExtObjectId.ToCollection(TarIds))
                                        End If
                                        AcTrans.Commit()
                                    End Using
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Clips an image to the outline of a picked boundary entity by converting the boundary's
    ''' model-space points into the image's pixel coordinates.
    ''' </summary>
    Public Sub BoundClip()
        If HasImages(ActEdt) Then
            SetCommandHelp(ActEdt, "")
            Dim OpsEntImg As New PromptEntityOptions(vbLf & "DS> Select Image:")
            OpsEntImg.SetRejectMessage(vbLf & "DS> Selection Error !")
            ' Passing True makes the class match exact, so only RasterImage itself passes this
            ' prompt.
            OpsEntImg.AddAllowedClass(GetType(RasterImage), True)
            Dim SelImg As PromptEntityResult = ActEdt.GetEntity(OpsEntImg)
            If SelImg.Status = PromptStatus.OK Then
                Dim OpsEntBnd As New PromptEntityOptions(vbLf & "DS> Select Boundary:")
                OpsEntBnd.SetRejectMessage(vbLf & "DS> Selection Error !")
                ' No class filter applies here, so any entity can be picked; its points come from
                ' Points below.
                Dim SelBnd As PromptEntityResult = ActEdt.GetEntity(OpsEntBnd)
                If SelBnd.Status = PromptStatus.OK Then
                    Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                        ' ---------------------------------------------------------------------------
                        Dim ImgRas As RasterImage = SelImg.ObjectId.GetObject(OpenMode.ForWrite)
                        ' ---------------------------------------------------------------------------
                        Dim GeoPnt As List(Of Point3d) = Points(SelBnd.ObjectId.GetObject(OpenMode.ForRead), -1.0)
                        ' ---------------------------------------------------------------------------
                        Dim Bou2D As New Point2dCollection
                        ' PixelToModelTransform maps pixel space to model space; its inverse takes
                        ' model points into the pixel space that SetClipBoundary expects.
                        Dim Mod2D As Matrix3d = ImgRas.PixelToModelTransform
                        Dim Inv2D As Matrix3d = Mod2D.Inverse
                        For Each MODPNT In GeoPnt
                            ' Convert2d on a default Plane, the XY plane through the origin, drops
                            ' the Z value left over from the transform.
                            Bou2D.Add(MODPNT.TransformBy(Inv2D).Convert2d(New Plane))
                        Next
                        ' ---------------------------------------------------------------------------
                        ImgRas.SetClipBoundary(ClipBoundaryType.Poly, Bou2D)
                        ' ---------------------------------------------------------------------------
                        AcTrans.Commit()
                    End Using
                End If
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Draws a closed polyline in model space along the clip boundary of a picked image, which is
    ''' the reverse of BoundClip.
    ''' </summary>
    Public Sub BoundGen()
        If HasImages(ActEdt) Then
            SetCommandHelp(ActEdt, "")
            Dim PutEntImg As New PromptEntityOptions(vbLf & "DS> Select Image:")
            PutEntImg.SetRejectMessage(vbLf & "DS> Selection Error !")
            PutEntImg.AddAllowedClass(GetType(RasterImage), True)
            Dim SelEntImg As PromptEntityResult = ActEdt.GetEntity(PutEntImg)
            If SelEntImg.Status = PromptStatus.OK Then
                Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim MODSPA As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    Dim ImgRas As RasterImage = SelEntImg.ObjectId.GetObject(OpenMode.ForWrite)
                    If ImgRas.IsClipped Then
                        ' GetClipBoundary returns pixel-space 2D points; ToList and To3D turn them
                        ' into 3D points so they can be transformed.
                        Dim GeoPnt As List(Of Point3d) = To3D(ToList(ImgRas.GetClipBoundary))
                        Dim BndXfm As Matrix3d = ImgRas.PixelToModelTransform
                        Dim MODPLN As New Polyline(GeoPnt.Count)
                        MODPLN.SetDatabaseDefaults(ActDbs)
                        For BegInd As Integer = 0 To GeoPnt.Count - 1
                            ' Each vertex goes from pixel space to model space through the image's
                            ' own transform, so the polyline lines up with the visible clip.
                            Dim NewVrt As Point3d = GeoPnt(BegInd).TransformBy(BndXfm)
                            ' Vertices are appended in boundary order with zero bulge and zero
                            ' widths, which gives straight segments.
                            MODPLN.AddVertexAt(BegInd, To2D(NewVrt), 0.0, 0.0, 0.0)
                        Next
                        ' Closing the polyline adds the final edge back to the first vertex.
                        MODPLN.Closed = True
                        ' ---------------------------------------------------------------------------
                        MODSPA.AppendEntity(MODPLN)
                        ' The new polyline must be registered with the transaction after
                        ' AppendEntity, or it is not committed with the drawing.
                        AcTrans.AddNewlyCreatedDBObject(MODPLN, True)
                    Else
                        ' An unclipped image only gets a message; the transaction is still
                        ' committed, with nothing changed.
                        MsgBox("Selected image reference is not clipped.", MsgBoxStyle.Information)
                    End If
                    AcTrans.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Raises every entity that crosses the outline of any selected image to the top of the model
    ''' space draw order, and leaves the images themselves unmoved.
    ''' </summary>
    Public Sub FloatGeo()
        If HasImages(ActEdt) Then
            SetCommandHelp(ActEdt, "")
            Dim FilTyp As New List(Of TypedValue)
            FilTyp.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            EchoString(ActEdt, "DS> Select Images to Float Geometry ...", True)
            Dim PSSpa As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FilTyp.ToArray))
            If PSSpa.Status = PromptStatus.OK Then
                Dim TarIds As New List(Of ObjectId)
                ' The ids are copied into a list before the transaction and are processed in
                ' selection order.
                Dim SouIds As New List(Of ObjectId)(PSSpa.Value.GetObjectIds)
                Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim TarMod As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    Dim TarDrw As DrawOrderTable = AcTrans.GetObject(TarMod.DrawOrderTableId, OpenMode.ForWrite)
                    For Each CurSou In SouIds
                        ' Corners gives the outline of the image as it stands; nothing is
                        ' transformed here, so read access is enough.
                        Dim ImgCrn As List(Of Point3d) = Corners(CurSou.GetObject(OpenMode.ForRead))
                        Dim FilTop As New List(Of TypedValue)
                        FilTop.Add(New TypedValue(DxfCode.Start, "*"))
                        Dim CrpFil As New SelectionFilter(FilTop.ToArray)
                        Dim PSSinImg As PromptSelectionResult = ActEdt.SelectCrossingPolygon(SupExtPntCollection.ToCollection(ImgCrn), CrpFil)
                        If PSSinImg.Status = PromptStatus.OK Then
                            For Each TarId As ObjectId In PSSinImg.Value.GetObjectIds
                                If Not TarId.Equals(CurSou) Then
                                    ' The current image is left out of its own polygon's result;
                                    ' other images crossing it are collected like any other
                                    ' entity.
                                    CheckAdd(TarIds, TarId)
                                End If
                            Next
                        End If
                    Next
                    ' Raising happens once, for the union of all collected ids; nothing is done if
                    ' none were found.
                    If TarIds.Count > 0 Then TarDrw.MoveToTop(SupExtObjectId.ToCollection(TarIds))
                    AcTrans.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub


    ''' <summary>
    ''' Places a centred MText label on each selected image that lists its name, folder, file name
    ''' and size.
    ''' </summary>
    Public Sub InfoLabel()
        If HasImages(ActEdt) Then
            SetCommandHelp(ActEdt, "")
            Dim FilTyp As New List(Of TypedValue)
            FilTyp.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
            Dim PSSpa As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FilTyp.ToArray))
            If PSSpa.Status = PromptStatus.OK Then
                Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim TarMod As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    For Each CurObjId As ObjectId In PSSpa.Value.GetObjectIds
                        Dim NewImg As RasterImage = CurObjId.GetObject(OpenMode.ForRead)
                        ' The definition supplies ActiveFileName, the path that the label splits
                        ' into folder and file name.
                        Dim RasDef As RasterImageDef = NewImg.ImageDefId.GetObject(OpenMode.ForWrite)
                        Dim Annota As String = NewImg.Name
                        ' \P starts a new MText paragraph; the folder's backslashes are doubled so
                        ' MText shows them as text rather than reading them as format codes.
                        Annota = Annota & "\P" & Path.GetDirectoryName(RasDef.ActiveFileName).Replace("\", "\\")
                        Annota = Annota & "\P" & Path.GetFileName(RasDef.ActiveFileName)
                        ' The last label line shows ImageWidth and ImageHeight joined by x, for
                        ' example 1200x800.
                        Annota = Annota & "\P" & NewImg.ImageWidth & "x" & NewImg.ImageHeight
                        Dim NewMTx As New MText
                        NewMTx.SetDatabaseDefaults()
                        NewMTx.Attachment = AttachmentPoint.MiddleCenter
                        ' With MiddleCenter attachment, setting Location to the centroid of the
                        ' four corners centres the label on the image.
                        NewMTx.Location = Centroid(Corners(NewImg), CentroidMethod.Standard)
                        NewMTx.Contents = Annota
                        TarMod.AppendEntity(NewMTx)
                        ' The label is always appended to model space, whatever block holds the
                        ' image.
                        AcTrans.AddNewlyCreatedDBObject(NewMTx, True)
                    Next
                    AcTrans.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Opens the file behind a picked image in the program registered as the editor for its
    ''' extension.
    ''' </summary>
    Public Sub LaunchEditor()
        If HasImages(ActEdt) Then
            Dim OpnEnt As New PromptEntityOptions(vbCrLf & "DS> Select Image Object:")
            OpnEnt.SetRejectMessage(vbCrLf & "Select only IMAGE objects !!!")
            OpnEnt.AddAllowedClass(GetType(RasterImage), True)
            Dim MapImgPE As PromptEntityResult = ActEdt.GetEntity(OpnEnt)
            If MapImgPE.Status = PromptStatus.OK Then
                Dim MapImgFN As String
                ' A short transaction only fetches the source path; it is left without a commit
                ' because nothing is changed.
                Using Trans1 As Transaction =
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    Dim MapImgRef As RasterImage = Trans1.GetObject(MapImgPE.ObjectId, OpenMode.ForRead)
                    ' True as the last argument opens the definition even if it is erased.
                    Dim MapImgDef As RasterImageDef = Trans1.GetObject(MapImgRef.ImageDefId, OpenMode.ForRead, True)
                    MapImgFN = MapImgDef.SourceFileName
                End Using
                ' When no file is found at that path, the command ends without a message.
                If File.Exists(MapImgFN) Then
                    ' The dot is stripped here because ApplicationForExtension adds it back when
                    ' it builds the registry key.
                    Dim FNEXT As String = Path.GetExtension(MapImgFN).Replace(".", "")
                    Dim APPMAP As String = ApplicationForExtension(FNEXT)
                    ' An empty result from ApplicationForExtension means no editor was found, and
                    ' the user is shown the extension instead.
                    If IsValid(APPMAP) Then
                        Using ShellOut As New Process
                            With ShellOut
                                ' The path is wrapped in quotes so that paths with spaces reach
                                ' the editor as one argument.
                                .StartInfo.Arguments = InQuotes(MapImgFN, """")
                                .StartInfo.FileName = APPMAP
                                ' The Using block disposes only the Process object after Start;
                                ' the editor keeps running.
                                .Start()
                            End With
                        End Using
                    Else
                        EchoString(ActEdt, "DS> No Editor Application Defined For [" & FNEXT.ToUpper & "] Extension !!!", True)
                    End If
                End If
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick image definitions to remove, then erases every image in any block that
    ''' references them, every image whose definition id is null, and finally the chosen
    ''' definitions.
    ''' </summary>
    Public Sub PurgeByDefs()
        SetCommandHelp(ActEdt, "")
        Dim Dicts As New Dictionary(Of String, String)
        Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' An invalid id here means the drawing has no image dictionary, which leads to the
            ' no-images message.
            Dim ImgDBI As ObjectId = RasterImageDef.GetImageDictionary(ActDbs)
            If ImgDBI.IsValid Then
                Dim IMGDIC As DBDictionary = ImgDBI.GetObject(OpenMode.ForRead)
                For Each dItem As DictionaryEntry In IMGDIC
                    Dim MapImgDef As RasterImageDef = dItem.Value.GetObject(OpenMode.ForRead)
                    ' The map goes from dictionary key to the file the definition uses, and it
                    ' feeds the selection list; keys are unique in a DBDictionary, so Add never
                    ' meets a duplicate.
                    Dicts.Add(dItem.Key, MapImgDef.ActiveFileName)
                Next
                ' -------------------------------------------------------------
                Dim ObjIds As New List(Of ObjectId)
                If Dicts.Count > 0 Then
                    ' SelectItem returns the chosen keys as one string; an invalid result leaves
                    ' ObjIds empty, so only orphaned images are removed below.
                    Dim Res As String = GenSelectMod.SelectItem("Raster Definitions", Dicts, True)
                    If IsValid(Res) Then
                        ' Chosen keys are joined by the ¦ character, so each piece is a dictionary
                        ' key and indexes IMGDIC directly.
                        Dim Splitter() As Char = {"¦"c}
                        Dim ResCol As New List(Of String)(Res.Split(Splitter))
                        For Each ResVal In ResCol
                            ObjIds.Add(IMGDIC(ResVal))
                        Next
                    End If
                End If
                ' -------------------------------------------------------------
                Dim ExpImg As Integer
                Dim ExpDic As Integer
                ' Every block table record is scanned, which covers model space, paper space
                ' layouts and block definitions alike.
                Dim BlkTab As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                For Each BtrId In BlkTab
                    Dim BlkTyp As BlockTableRecord = AcTrans.GetObject(BtrId, OpenMode.ForRead)
                    For Each EntId In BlkTyp
                        Dim NewEnt As Entity = AcTrans.GetObject(EntId, OpenMode.ForRead)
                        If TypeOf NewEnt Is RasterImage Then
                            Dim RimEnt As RasterImage = NewEnt
                            Dim ImgDef As ObjectId = RimEnt.ImageDefId
                            ' An image with a null definition id counts as orphaned and is erased
                            ' whether or not anything was chosen.
                            If ImgDef.IsNull Then
                                ' The last argument forces the open on locked layers, so images on
                                ' those layers are erased too.
                                RimEnt = AcTrans.GetObject(EntId, OpenMode.ForWrite, False, True)
                                RimEnt.Erase()
                                ExpImg += 1
                            Else
                                ' Only images whose definition was chosen are erased here; images
                                ' that reference other definitions are left alone.
                                If ObjIds.Contains(RimEnt.ImageDefId) Then
                                    RimEnt = AcTrans.GetObject(EntId, OpenMode.ForWrite, False, True)
                                    RimEnt.Erase()
                                    ExpDic += 1
                                End If
                            End If
                        End If
                    Next
                Next
                ' Definitions are erased only after the images that point at them.
                For Each CurDic In ObjIds
                    Dim RimDic As RasterImageDef = CurDic.GetObject(OpenMode.ForWrite)
                    RimDic.Erase()
                Next
                ' ExpDic counts the erased images that referenced a chosen definition, not the
                ' definitions themselves.
                EchoString(ActEdt, "DS> Total of (" & CStr(ExpDic) & ") Referenced, (" & CStr(ExpImg) & ") Orphaned Images Removed", True)
            Else
                EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
            End If
            AcTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Scales and rotates each selected image about a chosen corner or its insertion point, using
    ''' one factor and one angle in degrees for all of them.
    ''' </summary>
    Public Sub ScaleRotate()
        If HasImages(ActEdt) Then
            SetCommandHelp(ActEdt, "")
            Dim FilTyp As New List(Of TypedValue)
            FilTyp.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
            Dim PSSpa As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FilTyp.ToArray))
            If PSSpa.Status = PromptStatus.OK Then
                Dim ScaPnt As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Control Point:")
                ' The capital letters in each keyword mark its shortcut, which is why the names
                ' mix case.
                ScaPnt.Keywords.Add("Insertion")
                ScaPnt.Keywords.Add("lowerLeft")
                ScaPnt.Keywords.Add("lowerRight")
                ScaPnt.Keywords.Add("Upperleft")
                ScaPnt.Keywords.Add("upperrighT")
                ScaPnt.Keywords.Default = "Insertion"
                Dim ScaPntRes As PromptResult = ActEdt.GetKeywords(ScaPnt)
                If ScaPntRes.Status = PromptStatus.OK Then
                    Dim ScaleXY As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
                    ' Zero and negative factors are refused at the prompt, so the scaling matrix
                    ' below never collapses or mirrors the image.
                    ScaleXY.AllowZero = False
                    ScaleXY.AllowNegative = False
                    ScaleXY.AllowNone = True
                    ScaleXY.DefaultValue = 1.0
                    Dim ScaXY As PromptDoubleResult = ActEdt.GetDouble(ScaleXY)
                    If ScaXY.Status = PromptStatus.OK Then
                        Dim RotAng As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Rotation Angle:")
                        RotAng.AllowNone = True
                        RotAng.DefaultValue = 0.0
                        Dim RotAngR As PromptDoubleResult = ActEdt.GetDouble(RotAng)
                        If RotAngR.Status = PromptStatus.OK Then
                            ' A factor of exactly 1.0 together with an angle of exactly 0.0 means
                            ' no change; no transaction is opened and a message is shown instead.
                            If Not (ScaXY.Value.Equals(1.0) AndAlso RotAngR.Value.Equals(0.0)) Then
                                Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                                    For Each CurObjId As ObjectId In PSSpa.Value.GetObjectIds
                                        Dim NewImg As RasterImage = CurObjId.GetObject(OpenMode.ForWrite)
                                        ' Insertion, the default keyword, matches no Case below,
                                        ' so the pivot stays at Position.
                                        Dim InsPnt As Point3d = NewImg.Position
                                        Dim DatPnt As List(Of Point3d) = Corners(NewImg)
                                        ' StringResult keeps the keyword's mixed case, so it is
                                        ' lowered before matching; the code takes Corners entry 0
                                        ' as lower left, 1 as upper left, 2 as upper right and 3
                                        ' as lower right.
                                        Select Case ScaPntRes.StringResult.ToLower
                                            Case Is = "lowerleft" : InsPnt = DatPnt(0)
                                            Case Is = "upperleft" : InsPnt = DatPnt(1)
                                            Case Is = "upperright" : InsPnt = DatPnt(2)
                                            Case Is = "lowerright" : InsPnt = DatPnt(3)
                                        End Select
                                        ' Scale and rotation share the pivot, and each is skipped
                                        ' when it would do nothing; for a factor of 2 and 0
                                        ' degrees, only the scaling runs.
                                        If Not ScaXY.Value.Equals(1.0) Then
                                            NewImg.TransformBy(Matrix3d.Scaling(ScaXY.Value, InsPnt))
                                        End If
                                        If Not RotAngR.Value.Equals(0.0) Then
                                            ' Rotation turns about the world Z axis through the
                                            ' pivot, after any scaling.
                                            NewImg.TransformBy(Matrix3d.Rotation(ToRadians(RotAngR.Value), New Vector3d(0, 0, 1), InsPnt))
                                        End If
                                    Next
                                    AcTrans.Commit()
                                End Using
                            Else
                                EchoString(ActEdt, "DS> Scale = 1.0, Rotation = 0.0, Nothing To Do !!!", True)
                            End If
                        End If
                    End If
                End If
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub


    ''' <summary>
    ''' Stretches each selected image separately along its own X and Y axes, keeping its origin
    ''' fixed.
    ''' </summary>
    Public Sub ScaleXY()
        If HasImages(ActEdt) Then
            SetCommandHelp(ActEdt, "")
            Dim FilTyp As New List(Of TypedValue)
            FilTyp.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
            Dim PSSpa As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FilTyp.ToArray))
            If PSSpa.Status = PromptStatus.OK Then
                Dim ScaleX As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> X-Scale Factor:")
                ScaleX.AllowZero = False
                ScaleX.AllowNegative = False
                ScaleX.AllowNone = True
                ScaleX.DefaultValue = 1.0
                Dim ScaX As PromptDoubleResult = ActEdt.GetDouble(ScaleX)
                If ScaX.Status = PromptStatus.OK Then
                    Dim ScaleY As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Y-Scale Factor:")
                    ScaleY.AllowZero = False
                    ScaleY.AllowNegative = False
                    ScaleY.AllowNone = True
                    ScaleY.DefaultValue = 1.0
                    Dim ScaY As PromptDoubleResult = ActEdt.GetDouble(ScaleY)
                    If ScaY.Status = PromptStatus.OK Then
                        ' Both factors at exactly 1.0 means no change, and only a message is
                        ' printed.
                        If Not (ScaX.Value.Equals(1.0) AndAlso ScaY.Value.Equals(1.0)) Then
                            Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                                For Each CurObjId As ObjectId In PSSpa.Value.GetObjectIds
                                    Dim NewImg As RasterImage = CurObjId.GetObject(OpenMode.ForWrite)
                                    ' The orientation axes carry the image's full width and
                                    ' height, so multiplying them scales the image: an X axis of
                                    ' length 100 with a factor of 2 becomes 200 long.
                                    Dim PseX As Vector3d = NewImg.Orientation.Xaxis.MultiplyBy(ScaX.Value)
                                    Dim PseY As Vector3d = NewImg.Orientation.Yaxis.MultiplyBy(ScaY.Value)
                                    ' Reusing the old origin keeps that corner in place while the
                                    ' far sides move.
                                    Dim ScaXY As New CoordinateSystem3d(NewImg.Orientation.Origin, PseX, PseY)
                                    NewImg.Orientation = ScaXY
                                Next
                                AcTrans.Commit()
                            End Using
                        Else
                            EchoString(ActEdt, "DS> Both Scales = 1.0, Nothing To Do !!!", True)
                        End If
                    End If
                End If
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Inserts one model-space image for each chosen file that has a world file beside it, placing
    ''' and sizing the image from the six world file values.
    ''' </summary>
    Public Sub WorldInsert()
        Dim MapOpn As New OpenFileDialog
        With MapOpn
            .Filter = "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|" &
                      "Windows Bitmap (*.bmp)|*.bmp|CompuServe Gif (*.gif)|*.gif|" &
                      "Joint Photographic Experts Group (*.jpg)|*.jpg|" &
                      "Portable Network Graphics (*.png)|*.png|" &
                      "LizardTech MrSID Images (*.sid)|*.sid|" &
                      "Tagged Image File (*.tif)|*.tif"
            .Title = "Select Image Files"
            ' Several files can be picked; each is handled on its own in the loop below.
            .Multiselect = True
        End With
        If MapOpn.ShowDialog = DialogResult.OK Then
            ' The answer decides whether new definitions stay loaded after insertion; an invalid
            ' answer ends the command before any file is read.
            Dim LodImg As String = AcdApp.PmtGetKeyWord("DS> Load Image Definition (Slower) ", "Yes No", "Yes", False)
            If IsValid(LodImg) Then
                Dim IMGCNT As Integer = 0
                ' The active document's database holds both the transaction and the image
                ' dictionary.
                Dim MODELT As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using AcTrans As Transaction = MODELT.TransactionManager.StartTransaction
                    For Each ImgFil In MapOpn.FileNames
                        Dim ImgEXT As String = Path.GetExtension(ImgFil)
                        Dim NewFil As String = ImgFil.Replace(ImgEXT, "")
                        ' The world file extension keeps the first and last letters of the image
                        ' extension and adds w, so .tif gives .tfw and .jpg gives .jgw; the
                        ' extension needs at least four characters including the dot, or Substring
                        ' throws.
                        Dim NewSuf As String = ImgEXT.Substring(0, 2) & ImgEXT.Substring(3, 1)
                        Dim WorFil As String = ImgFil.Replace(ImgEXT, "") & NewSuf.ToLower & "w"
                        If File.Exists(WorFil) Then
                            ' World file lines are taken in order: X pixel size, two rotation
                            ' terms, Y pixel size, then the X and Y of the upper-left pixel. This
                            ' parsing sits outside the Try, so a short or non-numeric world file
                            ' ends the whole command, and leaving the uncommitted transaction
                            ' discards images already added.
                            Dim WorCon As List(Of String) = ReadWorldFile(WorFil)
                            Dim XScFac As Double = CType(Trim$(WorCon(0)), Double)
                            Dim YRotTerm1 As Double = CType(Trim$(WorCon(1)), Double)
                            Dim XRotTerm1 As Double = CType(Trim$(WorCon(2)), Double)
                            Dim YScFac As Double = CType(Trim$(WorCon(3)), Double)
                            Dim XTrans As Double = CType(Trim$(WorCon(4)), Double)
                            Dim YTrans As Double = CType(Trim$(WorCon(5)), Double)
                            ' Any failure from here on skips this file with a message; it is
                            ' not counted, and images added earlier stay in the transaction.
                            Try
                                ' The image dictionary is created when GetImageDictionary returns
                                ' a null id.
                                Dim MODELD As ObjectId = RasterImageDef.GetImageDictionary(MODELT)
                                If MODELD.IsNull Then
                                    MODELD = RasterImageDef.CreateImageDictionary(MODELT)
                                End If
                                Dim IMGDIC As DBDictionary = AcTrans.GetObject(MODELD, OpenMode.ForWrite)
                                ' The upper-cased file name without extension is the dictionary
                                ' key, so two files with the same name in different folders share
                                ' one definition.
                                Dim IRDNam As String = UCase(Path.GetFileNameWithoutExtension(ImgFil))
                                Dim MapImgDef As RasterImageDef = Nothing
                                Dim MapDefId As ObjectId = ObjectId.Null
                                ' An existing definition is reused as it is; its source file and
                                ' load state are not changed.
                                If IMGDIC.Contains(IRDNam) Then
                                    MapDefId = IMGDIC.GetAt(IRDNam)
                                    MapImgDef = AcTrans.GetObject(MapDefId, OpenMode.ForWrite)
                                Else
                                    MapImgDef = New RasterImageDef
                                    MapImgDef.SourceFileName = ImgFil
                                    ' SetAt adds the definition to the dictionary and returns its
                                    ' id, which the new image points to.
                                    MapDefId = IMGDIC.SetAt(IRDNam, MapImgDef)
                                    ' The definition is loaded so its pixel size can be read; it is
                                    ' unloaded again when loading was declined. This only applies
                                    ' to a definition created in this run.
                                    MapImgDef.Load()
                                    AcTrans.AddNewlyCreatedDBObject(MapImgDef, True)
                                    If LodImg <> "Yes" Then MapImgDef.Unload(True)
                                End If
                                Using RasImg As New RasterImage
                                    RasImg.ImageDefId = MapDefId
                                    ' Both terms are negated (zero stays zero), because world file
                                    ' Y values grow downward while the image's Y axis points up; a
                                    ' Y pixel size of -0.5 becomes 0.5.
                                    If XRotTerm1 > 0 Then
                                        XRotTerm1 = -XRotTerm1
                                    Else
                                        XRotTerm1 = Math.Abs(XRotTerm1)
                                    End If
                                    If YScFac > 0 Then
                                        YScFac = -YScFac
                                    Else
                                        YScFac = Math.Abs(YScFac)
                                    End If
                                    Dim ImgOri As New Point3d(XTrans, YTrans, 0.0)
                                    ' Each axis is the per-pixel step times the pixel count from
                                    ' the definition's Size, so its length is the full image width
                                    ' or height: a step of 0.5 over 2000 pixels gives 1000 units.
                                    Dim XPixDir As New Vector3d(XScFac * MapImgDef.Size.X,
                                        YRotTerm1 * MapImgDef.Size.X, 0.0)
                                    Dim YPixDir As New Vector3d(XRotTerm1 * MapImgDef.Size.Y,
                                        YScFac * MapImgDef.Size.Y, 0.0)
                                    ' This first orientation uses the world file point as the
                                    ' origin only so that GetVertices can report corners for the
                                    ' correction that follows.
                                    RasImg.Orientation = New CoordinateSystem3d(ImgOri, XPixDir, YPixDir)
                                    Dim ImgVer As Point3dCollection = RasImg.GetVertices
                                    Dim ImgBas As New Point3d
                                    ' These are half the length of each pixel step: with a pixel
                                    ' size of 0.5 and no rotation, the value is 0.25. They shift
                                    ' the world file's pixel-centre point out to a corner.
                                    Dim ImgHWS As Double = New Vector2d(XScFac, YRotTerm1).Length * 0.5
                                    Dim ImgHHS As Double = New Vector2d(YScFac, XRotTerm1).Length * 0.5
                                    ' The first shift moves vertex 1 by half a pixel width, in the
                                    ' direction from vertex 2 to vertex 1.
                                    Dim XAxiAng As Double = AngleFromX(ImgVer(2), ImgVer(1))
                                    ImgBas = PolarPoint(ImgVer(1), XAxiAng, ImgHWS)
                                    Dim RefLin As New LineSegment3d(ImgVer(1), ImgVer(0))
                                    Dim YAxiAng As Double = AngleFromX(ImgVer(1), ImgVer(0))
                                    ' The second shift runs from there in the direction from
                                    ' vertex 1 to vertex 0, by twice that edge's length less half
                                    ' a pixel height; the result is the new origin.
                                    ImgBas = PolarPoint(ImgBas, YAxiAng, RefLin.Length * 2.0 - ImgHHS)
                                    ' Resetting the orientation with the same axes moves the image
                                    ' without changing its size or rotation.
                                    RasImg.Orientation = New CoordinateSystem3d(ImgBas, XPixDir, YPixDir)
                                    Dim AcBloTab As BlockTable = CType(MODELT.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                                    With CType(AcTrans.GetObject(AcBloTab(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                                        .AppendEntity(RasImg)
                                    End With
                                    AcTrans.AddNewlyCreatedDBObject(RasImg, True)
                                    ' The definition is associated only after the image is in the
                                    ' database and known to the transaction.
                                    RasImg.AssociateRasterDef(MapImgDef)
                                    ' Only images that reach this point are counted in the final
                                    ' message.
                                    IMGCNT += 1
                                End Using
                            Catch ex As Exception
                                ' The message names the file and carries the exception text; the
                                ' loop then goes on to the next file.
                                EchoString(ActEdt, "DS> [" & Path.GetFileNameWithoutExtension(ImgFil) & "] " & ex.Message, True)
                            End Try
                        Else
                            EchoString(ActEdt, "DS> [" & Path.GetFileNameWithoutExtension(ImgFil) & "] World File Not Found !!!", True)
                        End If
                    Next
                    ' One commit saves every image inserted in this run, including those added
                    ' before a file that failed inside the Try.
                    AcTrans.Commit()
                End Using
                EchoString(ActEdt, "DS> Total of (" & IMGCNT.ToString & ") images inserted, zoom extents may be necessary.", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes a separate drawing next to each chosen image that has a world file. Each drawing
    ''' holds that image, placed by the same world-file geometry as WorldInsert and zoomed to
    ''' extents.
    ''' </summary>
    Public Sub WorldMakeDwgs()
        Dim MapOpn As New OpenFileDialog With {
            .Filter = "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|" &
            "Windows Bitmap (*.bmp)|*.bmp|CompuServe Gif (*.gif)|*.gif|" &
            "Joint Photographic Experts Group (*.jpg)|*.jpg|" &
            "Portable Network Graphics (*.png)|*.png|" &
            "LizardTech MrSID Images (*.sid)|*.sid|" &
            "Tagged Image File (*.tif)|*.tif",
            .Title = "Select Image Files",
            .Multiselect = True
        }
        If MapOpn.ShowDialog = DialogResult.OK Then
            Dim IMGCNT As Integer = 0
            For Each ImgFil In MapOpn.FileNames
                ' ---------------------------------------------------------
                Dim ImgEXT As String = Path.GetExtension(ImgFil)
                Dim NewFil As String = ImgFil.Replace(ImgEXT, "")
                ' The world file name is built the same way as in WorldInsert.
                Dim NewSuf As String = ImgEXT.Substring(0, 2) & ImgEXT.Substring(3, 1)
                Dim WorFil As String = ImgFil.Replace(ImgEXT, "") & NewSuf.ToLower & "w"
                ' ---------------------------------------------------------
                If File.Exists(WorFil) Then
                    ' The new drawing takes the image's path, with its extension swapped for .dwg.
                    Dim NewDwg As String = ImgFil.Replace(Path.GetExtension(ImgFil), ".dwg")
                    Dim WorCon As List(Of String) = ReadWorldFile(WorFil)
                    Dim XScFac As Double = CType(Trim$(WorCon(0)), Double)
                    Dim YRotTerm1 As Double = CType(Trim$(WorCon(1)), Double)
                    Dim XRotTerm1 As Double = CType(Trim$(WorCon(2)), Double)
                    Dim YScFac As Double = CType(Trim$(WorCon(3)), Double)
                    Dim XTrans As Double = CType(Trim$(WorCon(4)), Double)
                    Dim YTrans As Double = CType(Trim$(WorCon(5)), Double)
                    ' A new database built with default contents holds the drawing in memory until
                    ' SaveAs writes it out.
                    Dim BAKDWG As New Database(True, False)
                    With BAKDWG.TransactionManager
                        Using AcTrans As Transaction = .StartTransaction
                            Dim MODELD As ObjectId
                            Dim MapImgDef As RasterImageDef
                            Dim IRDNam As String = UCase(Path.GetFileNameWithoutExtension(ImgFil))
                            Dim RasImg As New RasterImage
                            MODELD = RasterImageDef.GetImageDictionary(BAKDWG)
                            ' The image dictionary is created when GetImageDictionary returns a
                            ' null id.
                            If MODELD.IsNull Then
                                MODELD = RasterImageDef.CreateImageDictionary(BAKDWG)
                            End If
                            Dim IMGDIC As DBDictionary = AcTrans.GetObject(MODELD, OpenMode.ForRead)
                            MapImgDef = New RasterImageDef
                            MapImgDef.SourceFileName = ImgFil
                            ' Every definition here is loaded, since its pixel Size sets the image
                            ' extents; there is no load prompt as there is in WorldInsert.
                            MapImgDef.Load()
                            ' The dictionary was opened for read, and it is upgraded for write
                            ' just before SetAt adds the definition.
                            IMGDIC.UpgradeOpen()
                            MODELD = IMGDIC.SetAt(IRDNam, MapImgDef)
                            AcTrans.AddNewlyCreatedDBObject(MapImgDef, True)
                            RasImg.ImageDefId = MODELD
                            ' The sign flips and corner correction below match WorldInsert, so
                            ' both commands place an image the same way.
                            If XRotTerm1 > 0 Then
                                XRotTerm1 = -XRotTerm1
                            Else
                                XRotTerm1 = Math.Abs(XRotTerm1)
                            End If
                            If YScFac > 0 Then
                                YScFac = -YScFac
                            Else
                                YScFac = Math.Abs(YScFac)
                            End If
                            Dim ImgOri As New Point3d(XTrans, YTrans, 0.0)
                            Dim XPixDir As New Vector3d(XScFac * MapImgDef.Size.X, YRotTerm1 * MapImgDef.Size.X, 0.0)
                            Dim YPixDir As New Vector3d(XRotTerm1 * MapImgDef.Size.Y, YScFac * MapImgDef.Size.Y, 0.0)
                            RasImg.Orientation = New CoordinateSystem3d(ImgOri, XPixDir, YPixDir)
                            Dim TLBRVE As Point3dCollection = RasImg.GetVertices
                            Dim ImgHWS As Double = New Vector2d(XScFac, YRotTerm1).Length * 0.5
                            Dim ImgHHS As Double = New Vector2d(YScFac, XRotTerm1).Length * 0.5
                            Dim ImgBas As New Point3d
                            Dim XAxiAng As Double = AngleFromX(TLBRVE(2), TLBRVE(1))
                            ImgBas = PolarPoint(TLBRVE(1), XAxiAng, ImgHWS)
                            Dim RefLin As New LineSegment3d(TLBRVE(1), TLBRVE(0))
                            Dim YAxiAng As Double = AngleFromX(TLBRVE(1), TLBRVE(0))
                            ImgBas = PolarPoint(ImgBas, YAxiAng, RefLin.Length * 2.0 - ImgHHS)
                            RasImg.Orientation = New CoordinateSystem3d(ImgBas, XPixDir, YPixDir)
                            With CType(AcTrans.GetObject(BAKDWG.BlockTableId, OpenMode.ForRead),
                                    BlockTable)(BlockTableRecord.ModelSpace)
                                CType(.GetObject(OpenMode.ForWrite), BlockTableRecord).AppendEntity(RasImg)
                                AcTrans.AddNewlyCreatedDBObject(RasImg, True)
                            End With
                            RasImg.AssociateRasterDef(MapImgDef)
                            ' The commit comes before the zoom and save so that the saved file
                            ' contains the image; the count rises once the commit has run, before
                            ' saving.
                            AcTrans.Commit()
                            IMGCNT += 1
                        End Using
                    End With
                    ' ----------------------------------------------------------------
                    Try
                        ' Zoom and save run in a Try with only a Finally, so a failed save still
                        ' disposes the database but ends the command, skipping later files and the
                        ' summary.
                        DbZoomExtents(BAKDWG)
                        BAKDWG.SaveAs(NewDwg, DwgVersion.Current)
                    Finally
                        BAKDWG.Dispose()
                    End Try
                End If
            Next
            EchoString(ActEdt, "DS> Total of (" & IMGCNT.ToString & ") drawings created from world files.", True)
        End If
    End Sub


    ''' <summary>
    ''' Writes a world file beside the source file of each selected image, based on the image's
    ''' current placement, and backs up any existing world file first.
    ''' </summary>
    Public Sub WorldMakeFile()
        If HasImages(ActEdt) Then
            Dim AcEdt As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim MsgStr As String = "DS> Important: World files automatically written to the image folder ..."
            AcEdt.WriteMessage(vbCrLf & MsgStr & vbCr)
            Dim AcFil(0) As TypedValue
            AcFil(0) = New TypedValue(DxfCode.Start, "IMAGE")
            Dim AcFlt As SelectionFilter = New SelectionFilter(AcFil)
            Dim AcPsr As PromptSelectionResult = AcEdt.GetSelection(AcFlt)
            If AcPsr.Status = PromptStatus.OK Then
                Dim WOFICT As Integer = 0
                ' The transaction only reads, so it is disposed without a commit.
                Using AcTrans As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                    For Each foundId As ObjectId In AcPsr.Value.GetObjectIds
                        Dim MyR As RasterImage = AcTrans.GetObject(foundId, OpenMode.ForRead)
                        ' The definition is opened even if it is erased, since only its
                        ' SourceFileName is needed.
                        Dim MyI As RasterImageDef = AcTrans.GetObject(MyR.ImageDefId, OpenMode.ForRead, True)
                        Dim ImgEXT As String = Path.GetExtension(MyI.SourceFileName)                    ' .tif
                        Dim ImgFil As String = MyI.SourceFileName.Replace(ImgEXT, "")
                        Dim NewSuf As String = ImgEXT.Substring(0, 2) & ImgEXT.Substring(3, 1)          ' .tw > tfw
                        Dim WorFil As String = MyI.SourceFileName.Replace(ImgEXT, "") & NewSuf.ToLower & "w"
                        If File.Exists(WorFil) Then
                            ' The backup keeps the world file's name with a .bak extension and is
                            ' made only once, so a later run never overwrites the first backup.
                            Dim BakFil As String = Path.GetDirectoryName(WorFil) & "\" & Path.GetFileNameWithoutExtension(WorFil) & ".bak"
                            If Not File.Exists(BakFil) Then File.Copy(WorFil, BakFil)
                        End If
                        ' The coordinate system of PixelToModelTransform gives the per-pixel X
                        ' step, the per-pixel Y step and the model origin of pixel space.
                        Dim CooSys As CoordinateSystem3d = MyR.PixelToModelTransform.CoordinateSystem3d
                        ' False makes the writer overwrite any existing world file rather than
                        ' append to it.
                        Using OutFile As New StreamWriter(WorFil, False, System.Text.Encoding.Default)
                            ' Values are written in world file order: X axis X and Y, Y axis X and
                            ' Y, then origin X and Y. Each has 16 decimals and a dot separator,
                            ' whatever the user's locale.
                            OutFile.WriteLine(CooSys.Xaxis.X.ToString("f16", System.Globalization.CultureInfo.InvariantCulture))
                            OutFile.WriteLine(CooSys.Xaxis.Y.ToString("f16", System.Globalization.CultureInfo.InvariantCulture))
                            OutFile.WriteLine(CooSys.Yaxis.X.ToString("f16", System.Globalization.CultureInfo.InvariantCulture))
                            OutFile.WriteLine(CooSys.Yaxis.Y.ToString("f16", System.Globalization.CultureInfo.InvariantCulture))
                            OutFile.WriteLine(CooSys.Origin.X.ToString("f16", System.Globalization.CultureInfo.InvariantCulture))
                            OutFile.WriteLine(CooSys.Origin.Y.ToString("f16", System.Globalization.CultureInfo.InvariantCulture))
                            OutFile.Close()
                        End Using
                        ' Every selected image is counted, whether or not a world file existed
                        ' before.
                        WOFICT += 1
                    Next
                End Using
                EchoString(ActEdt, "DS> Total of (" & WOFICT.ToString & ") world files created.", True)
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Finds the program registered to edit files with the given extension. The default value of
    ''' HKEY_CLASSES_ROOT\.ext gives a ProgID, and the default value of that ProgID's
    ''' shell\edit\command key holds the command line.
    ''' </summary>
    Private Function ApplicationForExtension(ByVal ChkExt As String) As String
        ' -----------------------------------------------------------------------------------
        Dim retVal As String = ""
        ' -----------------------------------------------------------------------------------
        Try
            Dim key As String = "." & ChkExt
            ' -------------------------------------------------------------------------------
            Dim _baseKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
            Dim extensionKey As Microsoft.Win32.RegistryKey
            extensionKey = _baseKey.OpenSubKey(key)
            ' The key's unnamed default value is the ProgID.
            Dim progID As String = CStr(extensionKey.GetValue(Nothing))
            extensionKey.Close()
            ' -------------------------------------------------------------------------------
            Dim applicationKey As Microsoft.Win32.RegistryKey =
            _baseKey.OpenSubKey(progID & "\shell\edit\command")
            Dim applicationU As String = applicationKey.GetValue(Nothing).ToString
            applicationKey.Close()
            ' -------------------------------------------------------------------------------
            applicationU = applicationU.Replace("""" & " " & """", """" & "|" & """")
            applicationU = applicationU.Replace("""", String.Empty)
            applicationU = applicationU.Substring(0, applicationU.IndexOf("|"))
            ' -------------------------------------------------------------------------------
            retVal = applicationU.Trim
            ' -----------------------------------------------------------------------------------
        Catch : End Try
        Return retVal
        ' -----------------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Returns the point at distance HorDis from BasPnt in direction UseAng, measured in radians
    ''' from the X axis, keeping the Z value; an angle of 0 and a distance of 2 add 2 to X.
    ''' </summary>
    Private Function PolarPoint(ByVal BasPnt As Point3d, ByVal UseAng As Double, ByVal HorDis As Double) As Point3d
        Dim xOffset As Double = HorDis * Math.Cos(UseAng)
        Dim yOffset As Double = HorDis * Math.Sin(UseAng)
        Return New Point3d(BasPnt.X + xOffset, BasPnt.Y + yOffset, BasPnt.Z)
    End Function

    ''' <summary>
    ''' Gives the angle in radians of the vector from BegPnt to EndPnt, projected onto the world XY
    ''' plane and measured from the X axis.
    ''' </summary>
    Private Function AngleFromX(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double
        Dim AcPln As New Plane(New Point3d(0.0, 0.0, 0.0), New Vector3d(0.0, 0.0, 1.0))
        Return (EndPnt - BegPnt).AngleOnPlane(AcPln)
    End Function

    ''' <summary>
    ''' Reads a world file and returns its lines as strings; callers read entries 0 to 5.
    ''' </summary>
    Private Function ReadWorldFile(ByVal FilNam As String) As List(Of String)
        Dim WorCon As New List(Of String)
        Dim WorInf As String = System.IO.File.ReadAllText(FilNam)
        ' With CR LF endings the text is split on CR, so each piece after the first still starts
        ' with its LF; with LF-only endings it is split on LF. Text with neither, such as a single
        ' line, yields an empty list.
        If InStr(WorInf, vbCrLf) Then
            Dim Splitter() As Char = {vbCr}
            WorCon.AddRange(WorInf.Split(Splitter))
        ElseIf InStr(WorInf, vbLf) Then
            Dim Splitter() As Char = {vbLf}
            WorCon.AddRange(WorInf.Split(Splitter))
        End If
        ' A trailing line break adds one extra entry at the end of the list.
        Return WorCon
    End Function
End Module
