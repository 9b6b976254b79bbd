' Provides editor commands for raster images in the active drawing: aligning, scaling and rotating
' them, clipping them to a boundary and tracing their clips, labelling them, opening their source
' files in an external editor, purging image definitions, and converting to and from world files.
' Most commands follow the same shape: check SupExtEditor.HasImages, prompt the user, apply every
' change inside one transaction, and commit at the end. Cancelling any prompt ends a command with
' no change. The private helpers serve the world-file commands (PolarPoint, AngleFromX,
' ReadWorldFile) and LaunchEditor (ApplicationForExtension).
Imports System.Collections.Generic

Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.Globalization


Imports Teigha.Colors
Imports Teigha.Runtime
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices
Imports Teigha.Geometry

Public Module ImgCmdUtils

    ''' <summary>
    ''' Moves, scales and rotates selected images so that an old base/reference point pair lands on
    ''' a new pair, like a two-point align. It can also bring any geometry overlapping each moved
    ''' image above it in draw order. The command runs only when SupExtEditor.HasImages is true for
    ''' the active editor; otherwise the final else branch echoes a message.
    ''' </summary>
    Public Sub AlignFloat()
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
            ' The four points must be picked in this order: old base, old reference, new base, new
            ' reference. The move, scale and rotation below are all derived from these two pairs.
            Dim BasPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Image Base Point:"))
            If BasPnt.Status = PromptStatus.OK Then
                Dim RefPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Image Reference Point:"))
                If RefPnt.Status = PromptStatus.OK Then
                    Dim BasRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> New Base Point:"))
                    If BasRes.Status = PromptStatus.OK Then
                        Dim RefRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> New Reference Point:"))
                        If RefRes.Status = PromptStatus.OK Then
                            ' "Yes" is both the default and the only answer the later checks
                            ' compare against, so any other keyword skips the draw-order step.
                            Dim Optns As New PromptKeywordOptions(vbCrLf & "DS> Float Geometry:")
                            Optns.Keywords.Add("Yes")
                            Optns.Keywords.Add("No")
                            Optns.Keywords.Default = "Yes"
                            Dim FltRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(Optns)
                            If FltRes.Status = PromptStatus.OK Then
                                ' A DXF start-code filter of "IMAGE" limits the selection set to
                                ' raster image entities.
                                Dim UsrFlt As New List(Of TypedValue)
                                UsrFlt.Add(New TypedValue(DxfCode.Start, "IMAGE"))
                                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
                                Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(UsrFlt.ToArray))
                                If SelRes.Status = PromptStatus.OK Then
                                    Dim ImgRot As Double = 0
                                    ' The translation vector carries the old base point onto the
                                    ' new base point, so after the displacement BasRes becomes the
                                    ' fixed point for the scale and the rotation.
                                    Dim DisDif As Vector3d = BasPnt.Value.GetVectorTo(BasRes.Value)
                                    ' The scale factor is DisNew / DisOrg, for example 25 / 10 =
                                    ' 2.5. The old base and reference points must differ, since
                                    ' DisOrg is the divisor.
                                    Dim DisOrg As Double = SupExtPoint3d.DistanceTo(BasPnt.Value, RefPnt.Value, False)
                                    Dim DisNew As Double = SupExtPoint3d.DistanceTo(BasRes.Value, RefRes.Value, False)
                                    Dim IntPnt As Point3d = New Point3d
                                    ' When the old and new base-to-reference directions meet,
                                    ' PntIntDirDir returns a positive value and fills IntPnt. The
                                    ' rotation is then the angle at IntPnt between the old and new
                                    ' reference points. Otherwise the lines are treated as
                                    ' parallel and the rotation comes from the difference of their
                                    ' azimuths.
                                    If SupGenMath.PntIntDirDir(BasPnt.Value, RefPnt.Value, BasRes.Value, RefRes.Value, IntPnt) > 0 Then
                                        ImgRot = SupGenMath.Angle3P(IntPnt, RefPnt.Value, RefRes.Value, False)
                                    Else
                                        ' Each azimuth is shifted by 360 and then passed through
                                        ' AzimuthNormal, so both angles are in the same normalized
                                        ' range before they are subtracted.
                                        Dim OrgAng As Double = SupGenMath.Azimuth(BasPnt.Value, RefPnt.Value) + 360
                                        Dim NewAng As Double = SupGenMath.Azimuth(BasRes.Value, RefRes.Value) + 360
                                        ImgRot = SupGenMath.AzimuthNormal(OrgAng) - SupGenMath.AzimuthNormal(NewAng)
                                    End If
                                    ' The draw order table of model space is opened for write up
                                    ' front, because MoveToTop at the end needs it once all images
                                    ' have been processed.
                                    Using DbTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                        Dim UpdVec As List(Of ObjectId) = New List(Of ObjectId)
                                        Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                        Dim DwgOrr As DrawOrderTable = DbTrans.GetObject(ModSpc.DrawOrderTableId, OpenMode.ForWrite)
                                        For Each ImgId As ObjectId In SelRes.Value.GetObjectIds
                                            Dim RstImg As RasterImage = ImgId.GetObject(OpenMode.ForWrite)
                                            ' The order matters: first translate base onto new
                                            ' base, then scale and rotate about the new base
                                            ' point. If the scale or rotation ran before the move,
                                            ' they would pivot about the wrong point.
                                            RstImg.TransformBy(Matrix3d.Displacement(DisDif))
                                            RstImg.TransformBy(Matrix3d.Scaling(DisNew / DisOrg, BasRes.Value))
                                            RstImg.TransformBy(Matrix3d.Rotation(SupGenDouble.ToRadians(ImgRot), New Vector3d(0, 0, 1), BasRes.Value))
                                            If FltRes.StringResult = "Yes" Then
                                                ' The crossing polygon uses the image's corners
                                                ' after the transform, so only geometry under the
                                                ' image's new footprint is gathered.
                                                Dim ImgPts As List(Of Point3d) = SupExtRasterRef.Corners(RstImg)
                                                Dim UsrFlt2 As New List(Of TypedValue)
                                                UsrFlt2.Add(New TypedValue(DxfCode.Start, "*"))
                                                Dim SelRes2 As PromptSelectionResult = SupExtEditor.ActEdt.SelectCrossingPolygon(SupExtPntCollection.ToCollection(ImgPts), New SelectionFilter(UsrFlt2.ToArray))
                                                If SelRes2.Status = PromptStatus.OK Then
                                                    For Each EntId As ObjectId In SelRes2.Value.GetObjectIds
                                                        ' The image always lies inside its own outline and
                                                        ' is skipped, so it is never moved above itself.
                                                        If EntId.Equals(ImgId) Then Continue For
                                                        ' The list UpdVec is shared across all selected
                                                        ' images, so one MoveToTop call at the end handles
                                                        ' geometry that overlaps several images.
                                                        SupExtObjectId.CheckAdd(UpdVec, EntId)
                                                    Next
                                                End If
                                            End If
                                        Next
                                        If FltRes.StringResult = "Yes" Then
                                            ' MoveToTop is called only when at least one
                                            ' overlapping entity was found and the user chose to
                                            ' float geometry.
                                            If UpdVec.Count > 0 Then DwgOrr.MoveToTop(SupExtObjectId.ToCollection(UpdVec))
                                        End If
                                        DbTrans.Commit()
                                    End Using
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Clips one picked image to the outline of a second picked entity. The entity's points are
    ''' mapped into the image's pixel space, which is the space the clip boundary is stored in.
    ''' </summary>
    Public Sub BoundClip()
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
            Dim ImgPmt As New PromptEntityOptions(vbLf & "DS> Select Image:")
            ImgPmt.SetRejectMessage(vbLf & "DS> Selection Error !")
            ImgPmt.AddAllowedClass(GetType(RasterImage), True)
            Dim ImgRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(ImgPmt)
            If ImgRes.Status = PromptStatus.OK Then
                Dim BndPmt As New PromptEntityOptions(vbLf & "DS> Select Boundary:")
                BndPmt.SetRejectMessage(vbLf & "DS> Selection Error !")
                Dim BndRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(BndPmt)
                If BndRes.Status = PromptStatus.OK Then
                    Using DbTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim RstImg As RasterImage = ImgRes.ObjectId.GetObject(OpenMode.ForWrite)
                        ' The boundary entity may be of any type; SupExtEntity.Points supplies its
                        ' vertices in model coordinates.
                        Dim BndPts As List(Of Point3d) = SupExtEntity.Points(BndRes.ObjectId.GetObject(OpenMode.ForRead), -1)
                        Dim ImgPts As New Point2dCollection
                        Dim ImgMat As Matrix3d = RstImg.PixelToModelTransform
                        ' PixelToModelTransform maps pixel coordinates to the drawing. Its inverse
                        ' takes model points back to pixel coordinates, as SetClipBoundary
                        ' requires.
                        Dim ModMat As Matrix3d = ImgMat.Inverse
                        For Each BndPnt As Point3d In BndPts
                            ' A default Plane is the world XY plane, so Convert2d keeps the pixel
                            ' X and Y values and drops Z.
                            ImgPts.Add(BndPnt.TransformBy(ModMat).Convert2d(New Plane))
                        Next
                        ' A polygonal clip replaces whatever clip the image had before.
                        RstImg.SetClipBoundary(ClipBoundaryType.Poly, ImgPts)
                        DbTrans.Commit()
                    End Using
                End If
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Does the reverse of BoundClip. It reads a clipped image's pixel-space boundary, maps it to
    ''' model space and adds it to model space as a new closed lightweight polyline.
    ''' </summary>
    Public Sub BoundGen()
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
            Dim ImgPmt As New PromptEntityOptions(vbLf & "DS> Select Image:")
            ImgPmt.SetRejectMessage(vbLf & "DS> Selection Error !")
            ImgPmt.AddAllowedClass(GetType(RasterImage), True)
            Dim ImgRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(ImgPmt)
            If ImgRes.Status = PromptStatus.OK Then
                Using DbTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    Dim RstImg As RasterImage = ImgRes.ObjectId.GetObject(OpenMode.ForWrite)
                    If RstImg.IsClipped Then
                        ' GetClipBoundary returns 2D pixel points. They are lifted to 3D so that
                        ' the 3D pixel-to-model matrix can transform them.
                        Dim ImgClp As List(Of Point3d) = SupExtPoint2d.To3D(SupExtPntCollection.ToList(RstImg.GetClipBoundary))
                        Dim ImgMat As Matrix3d = RstImg.PixelToModelTransform
                        Dim ClpPly As New Polyline(ImgClp.Count)
                        ClpPly.SetDatabaseDefaults(SupExtDatabase.ActDbs)
                        For CntCrn As Integer = 0 To ImgClp.Count - 1
                            ' Each pixel vertex is mapped into model space. It is then flattened
                            ' to 2D for the polyline, with zero bulge and width.
                            Dim RnsPnt As Point3d = ImgClp(CntCrn).TransformBy(ImgMat)
                            ClpPly.AddVertexAt(CntCrn, SupExtPoint3d.To2D(RnsPnt), 0, 0, 0)
                        Next
                        ' Closing the polyline adds the segment from the last clip vertex back to
                        ' the first, so the boundary does not need to repeat its start point.
                        ClpPly.Closed = True
                        ModSpc.AppendEntity(ClpPly)
                        DbTrans.AddNewlyCreatedDBObject(ClpPly, True)
                    Else
                        ' An unclipped image produces only this message. The commit that follows
                        ' then has nothing to save.
                        MsgBox("Selected image reference is not clipped.", MsgBoxStyle.Information)
                    End If
                    DbTrans.Commit()
                End Using
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Brings all geometry that crosses or lies inside any selected image's outline above the
    ''' images in draw order. It does this without moving the images, using the same steps as the
    ''' float option of AlignFloat.
    ''' </summary>
    Public Sub FloatGeo()
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
            Dim UsrFlt As New List(Of TypedValue)
            UsrFlt.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Images to Float Geometry ...", True)
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(UsrFlt.ToArray))
            If SelRes.Status = PromptStatus.OK Then
                Dim UpdVec As List(Of ObjectId) = New List(Of ObjectId)
                ' The selected IDs are copied into a list before the transaction starts, and the
                ' loop walks that copy.
                Dim ImgIds As List(Of ObjectId) = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
                Using DbTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    Dim DwgOrr As DrawOrderTable = DbTrans.GetObject(ModSpc.DrawOrderTableId, OpenMode.ForWrite)
                    For Each ImgId As ObjectId In ImgIds
                        Dim ImgPts As List(Of Point3d) = SupExtRasterRef.Corners(ImgId.GetObject(OpenMode.ForRead))
                        Dim UsrFlt2 As New List(Of TypedValue)
                        UsrFlt2.Add(New TypedValue(DxfCode.Start, "*"))
                        ' The "*" filter accepts every entity type. The crossing polygon is the
                        ' image's corner outline, so anything touching or inside the image is
                        ' selected, including the image itself.
                        Dim SelRes2 As PromptSelectionResult = SupExtEditor.ActEdt.SelectCrossingPolygon(SupExtPntCollection.ToCollection(ImgPts), New SelectionFilter(UsrFlt2.ToArray))
                        If SelRes2.Status = PromptStatus.OK Then
                            For Each EntId As ObjectId In SelRes2.Value.GetObjectIds
                                If EntId.Equals(ImgId) Then Continue For
                                SupExtObjectId.CheckAdd(UpdVec, EntId)
                            Next
                        End If
                    Next
                    ' All gathered entities go to the top in a single call, after every image has
                    ' been scanned.
                    If UpdVec.Count > 0 Then DwgOrr.MoveToTop(SupExtObjectId.ToCollection(UpdVec))
                    DbTrans.Commit()
                End Using
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Places one multiline text label at the centre of each selected image. Each label shows the
    ''' image name, folder, file name and pixel size on separate paragraphs.
    ''' </summary>
    Public Sub InfoLabel()
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
            Dim UsrFlt As New List(Of TypedValue)
            UsrFlt.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(UsrFlt.ToArray))
            If SelRes.Status = PromptStatus.OK Then
                Using DbTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    For Each ImgId As ObjectId In SelRes.Value.GetObjectIds
                        Dim RstImg As RasterImage = ImgId.GetObject(OpenMode.ForRead)
                        ' The definition supplies ActiveFileName, which is the path the image is
                        ' actually loaded from.
                        Dim RstDef As RasterImageDef = RstImg.ImageDefId.GetObject(OpenMode.ForWrite)
                        Dim MtxNam As String = RstImg.Name
                        ' In MText content "\P" is a paragraph break and a backslash starts a
                        ' format code. Backslashes in the folder path are therefore doubled so
                        ' they display literally.
                        MtxNam = MtxNam & "\P" & Path.GetDirectoryName(RstDef.ActiveFileName).Replace("\", "\\")
                        MtxNam = MtxNam & "\P" & Path.GetFileName(RstDef.ActiveFileName)
                        ' For example, an image 1024 pixels wide and 768 high gives a last line of
                        ' "1024x768".
                        MtxNam = MtxNam & "\P" & RstImg.ImageWidth & "x" & RstImg.ImageHeight
                        Dim MtxEnt As New MText
                        MtxEnt.SetDatabaseDefaults()
                        MtxEnt.Attachment = AttachmentPoint.MiddleCenter
                        ' Middle-centre attachment at the centroid of the four corners centres the
                        ' label on the image, even for a rotated image.
                        MtxEnt.Location = SupExtPoint3d.Centroid(SupExtRasterRef.Corners(RstImg), SupExtPoint3d.CentroidMethod.Standard)
                        MtxEnt.Contents = MtxNam
                        ModSpc.AppendEntity(MtxEnt)
                        DbTrans.AddNewlyCreatedDBObject(MtxEnt, True)
                    Next
                    DbTrans.Commit()
                End Using
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Opens the source file of one picked image in the application registered as the "edit" verb
    ''' for its extension. A source file that no longer exists ends the command silently.
    ''' </summary>
    Public Sub LaunchEditor()
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then
            Dim ImgPmt As New PromptEntityOptions(vbCrLf & "DS> Select Image Object:")
            ImgPmt.SetRejectMessage(vbCrLf & "Select only IMAGE objects !!!")
            ImgPmt.AddAllowedClass(GetType(RasterImage), True)
            Dim ImgRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(ImgPmt)
            If ImgRes.Status = PromptStatus.OK Then
                Using DbTrans As Transaction = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                    Dim ImgObj As RasterImage = DbTrans.GetObject(ImgRes.ObjectId, OpenMode.ForRead)
                    ' The trailing True lets an erased definition still be opened, so its file
                    ' name can be read.
                    Dim ImgDef As RasterImageDef = DbTrans.GetObject(ImgObj.ImageDefId, OpenMode.ForRead, True)
                    Dim ImgDefFil As String = ImgDef.SourceFileName
                    If File.Exists(ImgDefFil) Then
                        ' The dot is stripped here, for example ".png" becomes "png".
                        ' ApplicationForExtension puts it back to form the registry key name.
                        Dim FilExt As String = Path.GetExtension(ImgDefFil).Replace(".", "")
                        Dim ImgApp As String = ApplicationForExtension(FilExt)
                        ' An empty result means the registry lookup found no usable edit command,
                        ' so only a message is shown.
                        If SupExtStrings.IsValid(ImgApp) Then
                            Using EdtApp As Process = New Process()
                                With EdtApp
                                    ' The path is wrapped in double quotes so that a path
                                    ' containing spaces reaches the editor as one argument.
                                    .StartInfo.Arguments = SupExtStrings.InQuotes(ImgDefFil, """")
                                    .StartInfo.FileName = ImgApp
                                    .Start()
                                End With
                            End Using
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Editor Application Defined For [" & FilExt.ToUpper & "] Extension !!!", True)
                        End If
                    End If
                End Using
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Looks up the executable behind the shell "edit" verb for an extension. It reads the default
    ''' value of HKEY_CLASSES_ROOT\.ext to get the file type key, then reads that key's
    ''' shell\edit\command default value. Any failure, such as a missing key or a command of
    ''' unexpected form, is swallowed by the empty Catch, and the result stays "".
    ''' </summary>
    Private Function ApplicationForExtension(ByVal ChkExt As String) As String
        Dim AppStr As String = ""
        Try
            Dim ExtStr As String = "." & ChkExt
            Dim KeyReg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
            Dim ExtKey As Microsoft.Win32.RegistryKey = KeyReg.OpenSubKey(ExtStr)
            ' The default (unnamed) value of the extension key holds the name of the file-type key
            ' whose shell commands are read next.
            Dim AppKey As String = CStr(ExtKey.GetValue(Nothing))
            ExtKey.Close()
            Dim CmdKey As Microsoft.Win32.RegistryKey = KeyReg.OpenSubKey(AppKey & "\shell\edit\command")
            Dim AppCmd As String = CmdKey.GetValue(Nothing).ToString
            CmdKey.Close()
            ' The command is cut down to the executable path. For example, "app.exe" "%1" becomes
            ' "app.exe"|"%1" and then app.exe|%1, and the substring before | gives app.exe. A
            ' command without the quote-space-quote sequence has no |, so IndexOf returns -1 and
            ' Substring throws, which yields "".
            AppCmd = AppCmd.Replace("""" & " " & """", """" & "|" & """")
            AppCmd = AppCmd.Replace("""", "")
            AppCmd = AppCmd.Substring(0, AppCmd.IndexOf("|"))
            AppStr = AppCmd.Trim
        Catch
        End Try
        Return AppStr
    End Function

    ''' <summary>
    ''' Lets the user pick image definitions to purge, then erases them together with every image
    ''' that uses them. Orphaned images whose definition ID is null are always erased, even if
    ''' nothing is picked. This command has no HasImages check; an invalid image dictionary ends in
    ''' the no-images message.
    ''' </summary>
    Public Sub PurgeByDefs()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim ImgDat As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Using DbTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ImgDic As ObjectId = RasterImageDef.GetImageDictionary(SupExtDatabase.ActDbs)
            If ImgDic.IsValid Then
                Dim DbDic As DBDictionary = ImgDic.GetObject(OpenMode.ForRead)
                ' The list offered to the user maps each dictionary key (the definition name) to
                ' the file it is loaded from.
                For Each DicEnt As DictionaryEntry In DbDic
                    Dim ImgDef As RasterImageDef = DicEnt.Value.GetObject(OpenMode.ForRead)
                    ImgDat.Add(DicEnt.Key, ImgDef.ActiveFileName)
                Next
                Dim PurSetIds As List(Of ObjectId) = New List(Of ObjectId)
                Dim RemCnt As Integer, KeeCnt As Integer
                If ImgDat.Count > 0 Then
                    ' SelectItem returns the chosen keys as one string separated by "¦". An empty
                    ' or invalid result leaves PurSetIds empty, so only the orphan sweep below
                    ' still runs.
                    Dim PurStr As String = GenSelectMod.SelectItem("Raster Definitions", ImgDat, True)
                    If SupExtStrings.IsValid(PurStr) Then
                        Dim PurLst As List(Of String) = New List(Of String)(PurStr.Split("¦"c))
                        For Each PurStr2 As String In PurLst
                            ' Each returned key is resolved back to its definition ID through the
                            ' dictionary indexer, so the keys must match dictionary entries
                            ' exactly.
                            Dim PurId As ObjectId = DbDic(PurStr2)
                            PurSetIds.Add(PurId)
                        Next
                    End If
                End If
                Dim BlkTbl As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                ' Every block table record is scanned, not just model space, so images inside
                ' layouts and block definitions are also found.
                For Each BlkTbr As ObjectId In BlkTbl
                    Dim BlkRec As BlockTableRecord = DbTrans.GetObject(BlkTbr, OpenMode.ForWrite)
                    For Each EntId As ObjectId In BlkRec
                        Dim BlkEnt As Entity = DbTrans.GetObject(EntId, OpenMode.ForRead)
                        If TypeOf BlkEnt Is RasterImage Then
                            Dim RstImg As RasterImage = BlkEnt
                            Dim DefId As ObjectId = RstImg.ImageDefId
                            ' An image with a null definition ID cannot display anything, so it is
                            ' erased and counted as orphaned.
                            If DefId.IsNull Then
                                RstImg.UpgradeOpen()
                                RstImg.Erase()
                                RemCnt = RemCnt + 1
                            ElseIf PurSetIds.Contains(RstImg.ImageDefId) Then
                                RstImg.UpgradeOpen()
                                RstImg.Erase()
                                KeeCnt = KeeCnt + 1
                            End If
                        End If
                    Next
                Next
                ' Definitions are erased only after the sweep has removed the images that used
                ' them.
                For Each ImgId As ObjectId In PurSetIds
                    Dim PurDef As RasterImageDef = ImgId.GetObject(OpenMode.ForWrite)
                    PurDef.Erase()
                Next
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & KeeCnt & ") " & "Referenced, (" & RemCnt & ") " & "Orphaned Images Removed", True)
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Current Drawing Contains No Images !!!", True)
            End If
            DbTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Uniformly scales and rotates each selected image about a chosen control point: its insertion
    ''' point or one of its four corners. Both changes use the same point for every image.
    ''' </summary>
    Public Sub ScaleRotate()
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
            Dim UsrFlt As New List(Of TypedValue)
            UsrFlt.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(UsrFlt.ToArray))
            If SelRes.Status = PromptStatus.OK Then
                ' The capital letters in the keywords mark the shortcut letters. The Select Case
                ' below lower-cases the result, so only the spelling matters there. "Insertion"
                ' has no Case branch and leaves RbsPnt at the image Position.
                Dim KeyOpt As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Control Point:")
                KeyOpt.Keywords.Add("Insertion")
                KeyOpt.Keywords.Add("lowerLeft")
                KeyOpt.Keywords.Add("lowerRight")
                KeyOpt.Keywords.Add("Upperleft")
                KeyOpt.Keywords.Add("upperrighT")
                KeyOpt.Keywords.Default = "Insertion"
                Dim KeyRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(KeyOpt)
                If KeyRes.Status = PromptStatus.OK Then
                    Dim ScaOpt As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
                    ' Zero and negative factors are refused. Pressing Enter accepts the default of
                    ' 1.0, meaning no scaling.
                    ScaOpt.AllowZero = False
                    ScaOpt.AllowNegative = False
                    ScaOpt.AllowNone = True
                    ScaOpt.DefaultValue = 1.0
                    Dim ScaRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ScaOpt)
                    If ScaRes.Status = PromptStatus.OK Then
                        Dim RotOpt As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Rotation Angle:")
                        RotOpt.AllowNone = True
                        RotOpt.DefaultValue = 0.0
                        Dim RotRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(RotOpt)
                        If RotRes.Status = PromptStatus.OK Then
                            ' Scale 1.0 with rotation 0.0 would change nothing, so this case skips
                            ' the transaction and just reports it.
                            If Not (ScaRes.Value.Equals(1.0) AndAlso RotRes.Value.Equals(0.0)) Then
                                Using DbTrans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    For Each ImgId As ObjectId In SelRes.Value.GetObjectIds
                                        Dim RstImg As RasterImage = ImgId.GetObject(OpenMode.ForWrite)
                                        Dim RbsPnt As Point3d = RstImg.Position
                                        Dim ImgPnt As List(Of Point3d) = SupExtRasterRef.Corners(RstImg)
                                        ' The corner indices follow the order
                                        ' SupExtRasterRef.Corners is taken to return: 0
                                        ' lower-left, 1 upper-left, 2 upper-right, 3 lower-right.
                                        Select Case KeyRes.StringResult.ToLower
                                            Case "lowerleft"
                                                RbsPnt = ImgPnt(0)
                                            Case "upperleft"
                                                RbsPnt = ImgPnt(1)
                                            Case "upperright"
                                                RbsPnt = ImgPnt(2)
                                            Case "lowerright"
                                                RbsPnt = ImgPnt(3)
                                        End Select
                                        ' Uniform scaling and rotation about the same point give
                                        ' the same result in either order. Each step is skipped
                                        ' when its value is the identity.
                                        If Not ScaRes.Value.Equals(1.0) Then RstImg.TransformBy(Matrix3d.Scaling(ScaRes.Value, RbsPnt))
                                        ' The angle is entered in degrees and converted to
                                        ' radians; it turns about the world Z axis.
                                        If Not RotRes.Value.Equals(0.0) Then RstImg.TransformBy(Matrix3d.Rotation(SupGenDouble.ToRadians(RotRes.Value), New Vector3d(0, 0, 1), RbsPnt))
                                    Next
                                    DbTrans.Commit()
                                End Using
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Scale = 1.0, Rotation = 0.0, Nothing To Do !!!", True)
                            End If
                        End If
                    End If
                End If
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Scales selected images by separate X and Y factors along each image's own axes. Each image's
    ''' origin stays fixed.
    ''' </summary>
    Public Sub ScaleXY()
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
            Dim UsrFlt As New List(Of TypedValue)
            UsrFlt.Add(New TypedValue(DxfCode.Start, "IMAGE"))
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Images to Process ...")
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(UsrFlt.ToArray))
            If SelRes.Status = PromptStatus.OK Then
                Dim XsfOpt As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> X-Scale Factor:")
                XsfOpt.AllowZero = False
                XsfOpt.AllowNegative = False
                XsfOpt.AllowNone = True
                XsfOpt.DefaultValue = 1.0
                Dim XsfRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(XsfOpt)
                If XsfRes.Status = PromptStatus.OK Then
                    Dim YsfOpt As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Y-Scale Factor:")
                    YsfOpt.AllowZero = False
                    YsfOpt.AllowNegative = False
                    YsfOpt.AllowNone = True
                    YsfOpt.DefaultValue = 1.0
                    Dim YsfRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(YsfOpt)
                    If YsfRes.Status = PromptStatus.OK Then
                        If Not (XsfRes.Value.Equals(1.0) AndAlso YsfRes.Value.Equals(1.0)) Then
                            Using DbTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                For Each ImgId As ObjectId In SelRes.Value.GetObjectIds
                                    Dim RstImg As RasterImage = ImgId.GetObject(OpenMode.ForWrite)
                                    ' Multiplying the orientation axes stretches the image along
                                    ' its own width and height directions, so a rotated image
                                    ' stretches along its edges. For example, X = 2 and Y = 1
                                    ' doubles the width and keeps the height.
                                    Dim ScaVec As Vector3d = RstImg.Orientation.Xaxis.MultiplyBy(XsfRes.Value)
                                    Dim ScaUax As Vector3d = RstImg.Orientation.Yaxis.MultiplyBy(YsfRes.Value)
                                    ' Keeping the orientation origin means the image's lower-left
                                    ' origin stays in place and the rest of the image grows away
                                    ' from it.
                                    RstImg.Orientation = New CoordinateSystem3d(RstImg.Orientation.Origin, ScaVec, ScaUax)
                                Next
                                DbTrans.Commit()
                            End Using
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Both Scales = 1.0, Nothing To Do !!!", True)
                        End If
                    End If
                End If
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Inserts each picked image file into model space, placed and sized by its companion world
    ''' file. All insertions share one transaction. Errors are reported per file, so one bad file
    ''' does not stop the others.
    ''' </summary>
    Public Sub WorldInsert()
        Dim FilCtl As OpenFileDialog = New OpenFileDialog()
        ' The "All Supported Formats" entry does not include *.sid; MrSID files can only be picked
        ' through their own filter entry.
        FilCtl.Filter = "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|Windows Bitmap (*.bmp)|*.bmp|CompuServe Gif (*.gif)|*.gif|Joint Photographic Experts Group (*.jpg)|*.jpg|Portable Network Graphics (*.png)|*.png|LizardTech MrSID Images (*.sid)|*.sid|Tagged Image File (*.tif)|*.tif"
        FilCtl.Title = "Select Image Files"
        FilCtl.Multiselect = True
        If FilCtl.ShowDialog() = DialogResult.OK Then
            ' A non-empty answer continues. Any answer other than "Yes" unloads each definition
            ' after insertion.
            Dim LodDef As String = AcdApp.PmtGetKeyWord("DS> Load Image Definition (Slower) ", "Yes No", "Yes", False)
            If SupExtStrings.IsValid(LodDef) Then
                Dim ImgCnt As Integer = 0
                Dim ImgDwg As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using ImgTrn As Transaction = ImgDwg.TransactionManager.StartTransaction
                    For Each ImgStr As String In FilCtl.FileNames
                        Dim ImgExt As String = Path.GetExtension(ImgStr)
                        ImgStr.Replace(ImgExt, "")
                        ' The world-file extension takes the first and last letters of a
                        ' three-letter extension and adds "w". For example ".tif" gives ".tf" +
                        ' "w" = ".tfw", ".jpg" gives ".jgw", and ".png" gives ".pgw". Substring(3,
                        ' 1) needs an extension of at least four characters including the dot.
                        Dim WrlExt As String = ImgExt.Substring(0, 2) & ImgExt.Substring(3, 1)
                        Dim WrtStr As String = ImgStr.Replace(ImgExt, "") & WrlExt.ToLower & "w"
                        If File.Exists(WrtStr) Then
                            ' The six world-file lines are read in order: pixel X size, row
                            ' rotation, column rotation, pixel Y size, then X and Y of the
                            ' upper-left pixel. These are parsed with the invariant culture, so a
                            ' dot is always the decimal separator.
                            Dim LstWrt As List(Of String) = ReadWorldFile(WrtStr)
                            Dim IntWid As Double = Double.Parse(Trim(LstWrt(0)), CultureInfo.InvariantCulture)
                            Dim VerLnX As Double = Double.Parse(Trim(LstWrt(1)), CultureInfo.InvariantCulture)
                            Dim HorLnY As Double = Double.Parse(Trim(LstWrt(2)), CultureInfo.InvariantCulture)
                            Dim IntHig As Double = Double.Parse(Trim(LstWrt(3)), CultureInfo.InvariantCulture)
                            Dim MndXVl As Double = Double.Parse(Trim(LstWrt(4)), CultureInfo.InvariantCulture)
                            Dim MndYVl As Double = Double.Parse(Trim(LstWrt(5)), CultureInfo.InvariantCulture)
                            Try
                                Dim ImgDef As ObjectId = RasterImageDef.GetImageDictionary(ImgDwg)
                                ' A drawing without images may have no image dictionary yet, so it
                                ' is created on demand.
                                If ImgDef.IsNull Then ImgDef = RasterImageDef.CreateImageDictionary(ImgDwg)
                                Dim ImgDic As DBDictionary = ImgTrn.GetObject(ImgDef, OpenMode.ForWrite)
                                ' Definitions are keyed by the upper-cased file name without
                                ' extension. Inserting a file whose key already exists reuses that
                                ' definition rather than adding a second one.
                                Dim DefKey As String = UCase(Path.GetFileNameWithoutExtension(ImgStr))
                                Dim DefObj As RasterImageDef = Nothing
                                Dim RefIdn As ObjectId = ObjectId.Null
                                If ImgDic.Contains(DefKey) Then
                                    RefIdn = ImgDic.GetAt(DefKey)
                                    DefObj = ImgTrn.GetObject(RefIdn, OpenMode.ForWrite)
                                Else
                                    DefObj = New RasterImageDef
                                    DefObj.SourceFileName = ImgStr
                                    RefIdn = ImgDic.SetAt(DefKey, DefObj)
                                    ' A new definition is loaded before Size is read below,
                                    ' because Size supplies the pixel width and height used to
                                    ' build the image axes.
                                    DefObj.Load()
                                    ImgTrn.AddNewlyCreatedDBObject(DefObj, True)
                                End If
                                Using ImgObj As RasterImage = New RasterImage
                                    ImgObj.ImageDefId = RefIdn
                                    ' Both branches amount to negation, with 0 staying 0. World
                                    ' files store a negative Y pixel size because rows run
                                    ' downward, so for example E = -0.5 becomes 0.5 and the
                                    ' image's V axis points up in the drawing.
                                    If HorLnY > 0 Then
                                        HorLnY = -HorLnY
                                    Else
                                        HorLnY = Math.Abs(HorLnY)
                                    End If
                                    If IntHig > 0 Then
                                        IntHig = -IntHig
                                    Else
                                        IntHig = Math.Abs(IntHig)
                                    End If
                                    Dim OrgPnt As Point3d = New Point3d(MndXVl, MndYVl, 0)
                                    ' The U (width) vector is the per-pixel X step scaled by the
                                    ' pixel width. For example, A = 0.5, D = 0 and 2000 pixels
                                    ' give (1000, 0, 0).
                                    Dim VprLnX As Vector3d = New Vector3d(IntWid * DefObj.Size.X, VerLnX * DefObj.Size.X, 0.0)
                                    ' The V (height) vector is the negated per-row step scaled by
                                    ' the pixel height. For example, B = 0, E = -0.5 and 1000 rows
                                    ' give (0, 500, 0).
                                    Dim HprLnY As Vector3d = New Vector3d(HorLnY * DefObj.Size.Y, IntHig * DefObj.Size.Y, 0.0)
                                    ImgObj.Orientation = New CoordinateSystem3d(OrgPnt, VprLnX, HprLnY)

                                    ' The first orientation puts the image origin at the
                                    ' world-file reference point. Its vertices are then used to
                                    ' shift the origin to where the raster's corner must sit.
                                    Dim ImgPts As Point3dCollection = ImgObj.GetVertices()
                                    Dim ImgRot As Double
                                    Dim ImgMov As Point3d = New Point3d()
                                    Dim Mnavct As New Vector2d(IntWid, VerLnX)
                                    ' Half of each pixel step's length is used to step from a
                                    ' pixel centre to a pixel edge. For example, A = 0.5 and D = 0
                                    ' give MnaLen = 0.25.
                                    Dim MnaLen As Double = (Mnavct.Length * 0.5)
                                    Dim Mnbvct As New Vector2d(IntHig, HorLnY)
                                    Dim MnbLen As Double = (Mnbvct.Length * 0.5)
                                    ' The origin is first moved MnaLen from vertex 1 in the
                                    ' direction from vertex 2 toward vertex 1. It is then moved
                                    ' from there in the direction from vertex 1 toward vertex 0 by
                                    ' twice that edge's length minus MnbLen.
                                    ImgRot = AngleFromX(ImgPts(2), ImgPts(1))
                                    ImgMov = PolarPoint(ImgPts(1), ImgRot, MnaLen)
                                    Dim BustLn As New LineSegment3d(ImgPts(1), ImgPts(0))
                                    ImgRot = AngleFromX(ImgPts(1), ImgPts(0))
                                    ImgMov = PolarPoint(ImgMov, ImgRot, BustLn.Length * 2 - MnbLen)
                                    ' The image is re-oriented at the shifted origin with the same
                                    ' U and V vectors, so only its position changes.
                                    ImgObj.Orientation = New CoordinateSystem3d(ImgMov, VprLnX, HprLnY)

                                    Dim ModBtr As BlockTable = ImgDwg.BlockTableId.GetObject(OpenMode.ForWrite)
                                    Dim ModSpc As BlockTableRecord = ImgTrn.GetObject(ModBtr(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                                    ModSpc.AppendEntity(ImgObj)
                                    ImgTrn.AddNewlyCreatedDBObject(ImgObj, True)
                                    ' The image is linked to its definition after it has been
                                    ' added to the database and transaction.
                                    ImgObj.AssociateRasterDef(DefObj)
                                    ' These display options show the image even when it is not
                                    ' aligned with the current view.
                                    ImgObj.DisplayOptions = ImageDisplayOptions.Show Or ImageDisplayOptions.ShowUnAligned
                                    ImgObj.ShowImage = True
                                    ' Unloading keeps the image and its link but releases the
                                    ' pixel data held for the definition.
                                    If Not LodDef = "Yes" Then DefObj.Unload(True)
                                    ImgCnt = ImgCnt + 1
                                End Using
                            Catch ex As System.Exception
                                ' A failure while building one image is reported with that file's
                                ' name. The loop then continues with the next file.
                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> [" & Path.GetFileNameWithoutExtension(ImgStr) & "] " & ex.Message, True)
                            End Try
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> [" & Path.GetFileNameWithoutExtension(ImgStr) & "] World File Not Found !!!", True)
                        End If
                    Next
                    ' A single commit saves every image that succeeded.
                    ImgTrn.Commit()
                End Using
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & ImgCnt.ToString & ") " & "images inserted, zoom extents may be necessary.", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates one new drawing file per picked image. Each drawing holds only that image, placed
    ''' from its world file using the same axis and origin arithmetic as WorldInsert. Each drawing
    ''' is saved next to its image with a .dwg extension; files without a world file are skipped
    ''' without a message.
    ''' </summary>
    Public Sub WorldMakeDwgs()
        Dim FilCtl As OpenFileDialog = New OpenFileDialog()
        FilCtl.Filter = "All Supported Formats|*.bmp;*.gif;*.jpg;*.png;*.tif|Windows Bitmap (*.bmp)|*.bmp|CompuServe Gif (*.gif)|*.gif|Joint Photographic Experts Group (*.jpg)|*.jpg|Portable Network Graphics (*.png)|*.png|LizardTech MrSID Images (*.sid)|*.sid|Tagged Image File (*.tif)|*.tif"
        FilCtl.Title = "Select Image Files"
        FilCtl.Multiselect = True
        If FilCtl.ShowDialog() = DialogResult.OK Then
            Dim ImgCnt As Integer = 0
            For Each ImgStr As String In FilCtl.FileNames
                Dim ImgExt As String = Path.GetExtension(ImgStr)
                ImgStr.Replace(ImgExt, "")
                Dim WrlExt As String = ImgExt.Substring(0, 2) & ImgExt.Substring(3, 1)
                Dim WrtStr As String = ImgStr.Replace(ImgExt, "") & WrlExt.ToLower & "w"
                If File.Exists(WrtStr) = True Then
                    ' The drawing path replaces the image extension, so for example "site.tif" is
                    ' saved as "site.dwg" in the same folder.
                    Dim DwsStr As String = ImgStr.Replace(Path.GetExtension(ImgStr), ".dwg")
                    Dim LstWrt As List(Of String) = ReadWorldFile(WrtStr)
                    Dim IntWid As Double = Double.Parse(Trim(LstWrt(0)), CultureInfo.InvariantCulture)
                    Dim VerLnX As Double = Double.Parse(Trim(LstWrt(1)), CultureInfo.InvariantCulture)
                    Dim HorLnY As Double = Double.Parse(Trim(LstWrt(2)), CultureInfo.InvariantCulture)
                    Dim IntHig As Double = Double.Parse(Trim(LstWrt(3)), CultureInfo.InvariantCulture)
                    Dim MndXVl As Double = Double.Parse(Trim(LstWrt(4)), CultureInfo.InvariantCulture)
                    Dim MndYVl As Double = Double.Parse(Trim(LstWrt(5)), CultureInfo.InvariantCulture)
                    ' Each image gets its own in-memory database built with default contents and
                    ' no open document. It is disposed once it has been saved.
                    Using LtsDwg As Database = New Database(True, False)
                    Using LtsTrn As Transaction = LtsDwg.TransactionManager.StartTransaction
                        Dim DefKey As String = UCase(Path.GetFileNameWithoutExtension(ImgStr))
                        Dim ImgObj As RasterImage = New RasterImage
                        Dim ImgDef As ObjectId = RasterImageDef.GetImageDictionary(LtsDwg)
                        If ImgDef.IsNull Then ImgDef = RasterImageDef.CreateImageDictionary(LtsDwg)
                        Dim DefDic As DBDictionary = LtsTrn.GetObject(ImgDef, OpenMode.ForRead)
                        Dim DefObj As RasterImageDef = New RasterImageDef
                        DefObj.SourceFileName = ImgStr
                        DefObj.Load()
                        ' The dictionary was opened for read and must be upgraded before SetAt can
                        ' add the definition.
                        DefDic.UpgradeOpen()
                        Dim RefIdn As ObjectId = DefDic.SetAt(DefKey, DefObj)
                        LtsTrn.AddNewlyCreatedDBObject(DefObj, True)
                        ImgObj.ImageDefId = RefIdn
                        If HorLnY > 0 Then
                            HorLnY = -HorLnY
                        Else
                            HorLnY = Math.Abs(HorLnY)
                        End If
                        If IntHig > 0 Then
                            IntHig = -IntHig
                        Else
                            IntHig = Math.Abs(IntHig)
                        End If
                        Dim OrgPnt As Point3d = New Point3d(MndXVl, MndYVl, 0)
                        Dim VprLnX As Vector3d = New Vector3d(IntWid * DefObj.Size.X, VerLnX * DefObj.Size.X, 0.0)
                        Dim HprLnY As Vector3d = New Vector3d(HorLnY * DefObj.Size.Y, IntHig * DefObj.Size.Y, 0.0)
                        ImgObj.Orientation = New CoordinateSystem3d(OrgPnt, VprLnX, HprLnY)

                        Dim ImgPts As Point3dCollection = ImgObj.GetVertices()
                        ' These are the same half pixel-step lengths as MnaLen and MnbLen in
                        ' WorldInsert, used for the same origin shift.
                        Dim Resolx As Double = (New Vector2d(IntWid, VerLnX)).Length * 0.5
                        Dim Resoly As Double = (New Vector2d(IntHig, HorLnY)).Length * 0.5
                        Dim ImgMov As Point3d = New Point3d()
                        Dim BegRot As Double = AngleFromX(ImgPts(2), ImgPts(1))
                        ImgMov = PolarPoint(ImgPts(1), BegRot, Resolx)
                        Dim BustLn As New LineSegment3d(ImgPts(1), ImgPts(0))
                        Dim EndRot As Double = AngleFromX(ImgPts(1), ImgPts(0))
                        ImgMov = PolarPoint(ImgMov, EndRot, BustLn.Length * 2 - Resoly)
                        ImgObj.Orientation = New CoordinateSystem3d(ImgMov, VprLnX, HprLnY)

                        Dim PgeBtr As BlockTable = LtsTrn.GetObject(LtsDwg.BlockTableId, OpenMode.ForRead)
                        Dim PgeSpc As BlockTableRecord = PgeBtr(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite)
                        PgeSpc.AppendEntity(ImgObj)
                        LtsTrn.AddNewlyCreatedDBObject(ImgObj, True)
                        ImgObj.AssociateRasterDef(DefObj)
                        ' The commit happens before zooming and saving, so the saved drawing
                        ' contains the image.
                        LtsTrn.Commit()
                        ImgCnt = ImgCnt + 1
                    End Using
                    ' The zoom is set on the database so that the saved drawing opens showing the
                    ' whole image.
                    GenDrawObjs.DbZoomExtents(LtsDwg)
                    ' SaveAs overwrites nothing in the active drawing; it writes the new database
                    ' to DwsStr in the newest DWG format.
                    LtsDwg.SaveAs(DwsStr, DwgVersion.Newest)
                    End Using
                End If
            Next
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & ImgCnt.ToString & ") " & "drawings created from world files.", True)
        End If
    End Sub

    ''' <summary>
    ''' Writes a world file beside each selected image's source file, describing the image's current
    ''' placement in the drawing. An existing world file is copied to a .bak file first, but only
    ''' when no backup exists yet.
    ''' </summary>
    Public Sub WorldMakeFile()
        If SupExtEditor.HasImages(SupExtEditor.ActEdt) Then
            Dim WrtEdt As Editor = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim WrlMsg As String = "DS> Important: World files automatically written to the image folder ..."
            WrtEdt.WriteMessage(vbCrLf & WrlMsg & vbCr)
            Dim IniArg(0) As TypedValue
            IniArg(0) = New TypedValue(DxfCode.Start, "IMAGE")
            Dim InfFlt As SelectionFilter = New SelectionFilter(IniArg)
            Dim UsrPmt As PromptSelectionResult = WrtEdt.GetSelection(InfFlt)
            If UsrPmt.Status = PromptStatus.OK Then
                Dim WrfCnt As Integer = 0
                Using ImgTrn As Transaction = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                    For Each WrfId As ObjectId In UsrPmt.Value.GetObjectIds
                        Dim ImgObj As RasterImage = ImgTrn.GetObject(WrfId, OpenMode.ForRead)
                        Dim WrfDef As RasterImageDef = ImgTrn.GetObject(ImgObj.ImageDefId, OpenMode.ForRead, True)
                        Dim WrfStr As String = WrfDef.SourceFileName
                        Dim ImgExt As String = Path.GetExtension(WrfStr)
                        WrfStr.Replace(ImgExt, "")
                        Dim WrlExt As String = ImgExt.Substring(0, 2) & ImgExt.Substring(3, 1)
                        ' The world-file path is derived as in WorldInsert, for example
                        ' "photo.jpg" gives "photo.jgw".
                        Dim WrlStr As String = WrfStr.Replace(ImgExt, "") & WrlExt.ToLower & "w"
                        If File.Exists(WrlStr) Then
                            ' The backup keeps the world file's base name with a .bak extension.
                            ' Because an existing backup is never overwritten, it holds the world
                            ' file as it was before the first rewrite.
                            Dim BakStr As String = Path.GetDirectoryName(WrlStr) & "\" & Path.GetFileNameWithoutExtension(WrlStr) & ".bak"
                            If Not File.Exists(BakStr) Then File.Copy(WrlStr, BakStr)
                        End If
                        ' The pixel-to-model coordinate system gives the model-space step per
                        ' pixel column (X axis), the step per pixel row (Y axis), and where pixel
                        ' 0,0 maps (origin).
                        Dim IsrPnt As CoordinateSystem3d = ImgObj.PixelToModelTransform.CoordinateSystem3d
                        Using WrfObj As StreamWriter = New StreamWriter(WrlStr, False, System.Text.Encoding.Default)
                            ' The lines are written in world-file order: X axis X, X axis Y, Y
                            ' axis X, Y axis Y, origin X, origin Y. They use sixteen decimals and
                            ' a dot separator, so ReadWorldFile and Double.Parse can read them
                            ' back.
                            WrfObj.WriteLine(IsrPnt.Xaxis.X.ToString("f16", CultureInfo.InvariantCulture))
                            WrfObj.WriteLine(IsrPnt.Xaxis.Y.ToString("f16", CultureInfo.InvariantCulture))
                            WrfObj.WriteLine(IsrPnt.Yaxis.X.ToString("f16", CultureInfo.InvariantCulture))
                            WrfObj.WriteLine(IsrPnt.Yaxis.Y.ToString("f16", CultureInfo.InvariantCulture))
                            WrfObj.WriteLine(IsrPnt.Origin.X.ToString("f16", CultureInfo.InvariantCulture))
                            WrfObj.WriteLine(IsrPnt.Origin.Y.ToString("f16", CultureInfo.InvariantCulture))
                            WrfObj.Close()
                        End Using
                        ' The count includes every selected image, since a failed write would
                        ' throw rather than be skipped.
                        WrfCnt = WrfCnt + 1
                    Next
                End Using
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & WrfCnt.ToString & ") " & "world files created.", True)
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Current Drawing Contains No Images !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Returns the point at distance HorDis from BasPnt along angle UseAng (radians) in the XY
    ''' plane, keeping BasPnt's Z. For example, (1, 2, 3), angle 0 and distance 5 give (6, 2, 3).
    ''' </summary>
    Private Function PolarPoint(ByVal BasPnt As Point3d, ByVal UseAng As Double, ByVal HorDis As Double) As Point3d
        Dim XPoint As Double = HorDis * Math.Cos(UseAng)
        Dim YPoint As Double = HorDis * Math.Sin(UseAng)
        Return New Point3d(BasPnt.X + XPoint, BasPnt.Y + YPoint, BasPnt.Z)
    End Function

    ''' <summary>
    ''' Returns the angle in radians of the vector from BegPnt to EndPnt, measured on the world XY
    ''' plane. For example, from (0, 0) to (0, 1) it gives π/2.
    ''' </summary>
    Private Function AngleFromX(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double
        Dim XPlane As Plane = New Plane(New Point3d(0, 0, 0), New Vector3d(0, 0, 1))
        Return (EndPnt - BegPnt).AngleOnPlane(XPlane)
    End Function

    ''' <summary>
    ''' Splits a world file's text into lines. For CRLF text it splits on CR, leaving a leading LF
    ''' on later entries, which Double.Parse accepts as leading white space. Text with neither break
    ''' gives an empty list, so the callers' LstWrt(0) index throws.
    ''' </summary>
    Private Function ReadWorldFile(ByVal FilNam As String) As List(Of String)
        Dim WrtLst As List(Of String) = New List(Of String)
        Dim WrtTxt As String = System.IO.File.ReadAllText(FilNam)
        ' InStr returns a position; any non-zero value counts as True, so the CRLF test runs
        ' first. Otherwise the LF test would also match CRLF text.
        If InStr(WrtTxt, vbCrLf) Then
            WrtLst.AddRange(WrtTxt.Split(vbCr))
        ElseIf InStr(WrtTxt, vbLf) Then
            WrtLst.AddRange(WrtTxt.Split(vbLf))
        End If
        Return WrtLst
    End Function

End Module
