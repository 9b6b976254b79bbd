' Turns chosen raster image definitions in the active drawing into blocks of coloured squares, one
' block per definition, named after its dictionary key. On load the form lists definitions whose
' source files have a listed extension and restores the tolerance and method from the registry. On
' accept, one transaction reads each image file and emits squares for non-white pixels. It then
' replaces each image placement in the layouts with a reference to the new block, and erases the
' definition unless images nested in other blocks still use it. Methods 0 and 1 insert references
' to a shared anonymous unit-square block, and method 0 first merges equal pixels into rectangles;
' other methods append one solid per pixel.
Imports System.Collections.Generic
Imports System.IO
Imports IntelliCAD.ApplicationServices
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Public Class ImgBindMul
    ''' <summary>
    ''' Serves both as the registry key for the saved settings and as the help topic.
    ''' </summary>
    Private ObjKey As String = "ImgBndMul"
    ''' <summary>
    ''' Stored in the shared unit block's Comments so later runs can find it again, since the
    ''' database assigns the actual *U name.
    ''' </summary>
    Private Const SolSig As String = "ToolPac ImageBind Pixel"
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If DefLst.SelectedItems.Count > 0 Then
            Dim ActDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Using ActTrx As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ActBlkTbl As BlockTable = DirectCast(ActTrx.GetObject(ActDbs.BlockTableId, OpenMode.ForWrite), BlockTable)
                Dim ActImgDic As ObjectId = Teigha.DatabaseServices.RasterImageDef.GetImageDictionary(ActDbs)
                Dim ActImgDef As DBDictionary = DirectCast(ActTrx.GetObject(ActImgDic, OpenMode.ForRead), DBDictionary)

                ' The list only offers 0 to 128, so a picked value fits in a Byte.
                Dim TolVal As Byte = ColTol.Text
                Dim DefBlk As ObjectId = ObjectId.Null

                For Each ObjBTR As ObjectId In ActBlkTbl
                    Dim WrkBTR As BlockTableRecord = DirectCast(ActTrx.GetObject(ObjBTR, OpenMode.ForRead), BlockTableRecord)
                    If WrkBTR.IsAnonymous AndAlso WrkBTR.Comments = SolSig Then
                        DefBlk = WrkBTR.ObjectId : Exit For
                    End If
                Next
                ' The unit block is created only once per drawing. It holds a square running from
                ' (0,0) one unit right and one unit down, and it is ByBlock so each reference
                ' shows its own RGB colour.
                If DefBlk = ObjectId.Null Then
                    Using NewBlk As New BlockTableRecord
                        NewBlk.Name = "*U" : NewBlk.Comments = SolSig
                        ActBlkTbl.Add(NewBlk) : ActTrx.AddNewlyCreatedDBObject(NewBlk, True)
                        DefBlk = NewBlk.ObjectId

                        Dim ObjSol As New Solid(New Point3d(0, 0, 0), New Point3d(1, 0, 0), New Point3d(0, -1, 0), New Point3d(1, -1, 0))
                        ObjSol.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, SupExtColorAcd.ColorByBlock)
                        NewBlk.AppendEntity(ObjSol) : ActTrx.AddNewlyCreatedDBObject(ObjSol, True)
                    End Using
                End If

                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", DefLst.SelectedItems.Count)
                For Each SelDef As String In DefLst.SelectedItems
                    Dim WrkBTR As BlockTableRecord = Nothing
                    ' An existing block of that name is emptied and refilled, so references
                    ' already placed show the new content.
                    If ActBlkTbl.Has(SelDef) Then
                        WrkBTR = DirectCast(ActTrx.GetObject(ActBlkTbl.Item(SelDef), OpenMode.ForWrite), BlockTableRecord)
                        For Each ObjId As ObjectId In WrkBTR
                            ' Opened with erased objects allowed, so entities erased earlier in
                            ' the transaction do not stop the loop.
                            DirectCast(ActTrx.GetObject(ObjId, OpenMode.ForWrite, True), Entity).Erase()
                        Next
                    Else
                        WrkBTR = New BlockTableRecord
                        WrkBTR.Name = SelDef
                        ActBlkTbl.Add(WrkBTR) : ActTrx.AddNewlyCreatedDBObject(WrkBTR, True)
                    End If

                    Dim ImgPth As String = ""
                    Dim ImgDID As ObjectId = ObjectId.Null
                    Dim DefUse As Boolean = False
                    Dim ImgDef As RasterImageDef = Nothing
                    ' Linear search by key; ImgDID is kept to match image placements later, and
                    ' ImgDef is kept for the final erase.
                    For Each DicRec As System.Collections.DictionaryEntry In ActImgDef
                        If DicRec.Key.ToString = SelDef Then
                            ImgDef = DirectCast(ActTrx.GetObject(DirectCast(DicRec.Value, ObjectId), OpenMode.ForWrite), RasterImageDef)
                            ImgPth = ImgDef.ActiveFileName
                            ImgDID = ImgDef.ObjectId
                            Exit For
                        End If
                    Next
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing [" & SelDef & "] ...", False)

                    ' Reads the file at the definition's resolved active path, not its stored
                    ' source name.
                    Using ImgBmp As New Bitmap(ImgPth)
                    ' Pixels are drawn downward from y=0, so a base point of (0, -height) is the
                    ' grid's lower-left corner, the same corner an image is inserted by.
                    WrkBTR.Origin = New Point3d(0, -1 * ImgBmp.Height, 0)
                    For Row As Integer = 0 To ImgBmp.Height - 1
                        For Col As Integer = 0 To ImgBmp.Width - 1
                            ' Fully transparent pixels become white and so are skipped as
                            ' background below.
                            If ImgBmp.GetPixel(Col, Row).A = 0 Then ImgBmp.SetPixel(Col, Row, Color.White)
                        Next
                    Next
                    For Row As Integer = 0 To ImgBmp.Height - 1
                        For Col As Integer = 0 To ImgBmp.Width - 1
                            Dim PixCol As Color = ImgBmp.GetPixel(Col, Row)
                            ' Pixels that IsSimilar places within TolVal of white are not drawn;
                            ' pixels already swallowed by a merged rectangle were set white and
                            ' are skipped too.
                            If Not SupExtColorSys.IsSimilar(PixCol, Color.White, TolVal) Then
                                Dim PixRowP As Integer = 1
                                Dim PixColP As Integer = 1
                                ' Method 0 grows a rectangle. Example: four equal pixels at
                                ' columns 5–8 give PixColP 4; if row+1 matches across all four,
                                ' PixRowP becomes 2, and one reference scaled (4,2) covers eight
                                ' pixels.
                                If OptMth.SelectedIndex = 0 Then
                                    If Col < ImgBmp.Width - 1 Then
                                        ' Merging uses exact colour equality, not the tolerance,
                                        ' so near-equal shades stay separate.
                                        If ImgBmp.GetPixel(Col + 1, Row) = PixCol Then
                                            For Cav As Integer = Col + 1 To ImgBmp.Width - 1
                                                If ImgBmp.GetPixel(Cav, Row) = PixCol Then
                                                    ImgBmp.SetPixel(Cav, Row, Color.White)
                                                    PixColP += 1
                                                Else
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If
                                    ' Downward growth is tried only for horizontal runs longer
                                    ' than one pixel, so a lone pixel is never merged vertically.
                                    If PixColP > 1 Then
                                        If Row < ImgBmp.Height - 1 Then
                                            For Rav As Integer = Row + 1 To ImgBmp.Height - 1
                                                Dim RavP As Integer = 0
                                                For Ciw As Integer = Col To Col + PixColP - 1
                                                    If ImgBmp.GetPixel(Ciw, Rav) = PixCol Then
                                                        RavP += 1
                                                    Else
                                                        Exit For
                                                    End If
                                                Next
                                                ' Stops at the first row that does not match across
                                                ' the whole run width; the rows already taken are
                                                ' whitened so later visits skip them.
                                                If RavP <> PixColP Then
                                                    Exit For
                                                Else
                                                    For Ciw As Integer = Col To Col + PixColP - 1
                                                        ImgBmp.SetPixel(Ciw, Rav, Color.White)
                                                    Next
                                                    PixRowP += 1
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                                If OptMth.SelectedIndex < 2 Then
                                    ' Row numbers go downward as negative Y, matching the unit
                                    ' square, which also extends down from its insertion point.
                                    Dim InsPtr As New Point3d(Col, -1 * Row, 0)
                                    Using ObjBlk As New BlockReference(InsPtr, DefBlk)
                                        ObjBlk.Color = Teigha.Colors.Color.FromRgb(PixCol.R, PixCol.G, PixCol.B)
                                        ' Scaling the unit square by the run size makes it cover
                                        ' the merged rectangle; without merging both factors stay
                                        ' 1.
                                        ObjBlk.ScaleFactors = New Scale3d(PixColP, PixRowP, 1)
                                        WrkBTR.AppendEntity(ObjBlk) : ActTrx.AddNewlyCreatedDBObject(ObjBlk, True)
                                    End Using
                                Else
                                    ' Any other method writes a solid per pixel, with the same
                                    ' corners as a unit square placed at (Col, -Row).
                                    Dim ObjSol As New Solid(New Point3d(Col + 0, (-1 * Row) + 0, 0), New Point3d(Col + 1, (-1 * Row) + 0, 0), New Point3d(Col + 0, (-1 * Row) - 1, 0), New Point3d(Col + 1, (-1 * Row) - 1, 0))
                                    ObjSol.Color = Teigha.Colors.Color.FromRgb(PixCol.R, PixCol.G, PixCol.B)
                                    WrkBTR.AppendEntity(ObjSol) : ActTrx.AddNewlyCreatedDBObject(ObjSol, True)
                                End If
                            End If
                        Next
                    Next
                    ' Each block is checked: layouts have their placements of this image replaced,
                    ' and other blocks are searched only for nested uses.
                    For Each ObjBTR As ObjectId In ActBlkTbl
                        Dim WrkBTR1 As BlockTableRecord = DirectCast(ActTrx.GetObject(ObjBTR, OpenMode.ForWrite), BlockTableRecord)
                        If WrkBTR1.IsLayout Then
                            For Each ObjId As ObjectId In WrkBTR1
                                ' Forces the open on locked layers so images there can still be
                                ' replaced and erased.
                                Dim ObjEnt As Entity = DirectCast(ActTrx.GetObject(ObjId, OpenMode.ForWrite, False, True), Entity)
                                ' Matched by type name, so only entities whose runtime type is
                                ' exactly RasterImage are replaced.
                                If ObjEnt.GetType.Name = "RasterImage" Then
                                    Dim ImgEnt As RasterImage = DirectCast(ObjEnt, RasterImage)
                                    If ImgDID = ImgEnt.ImageDefId Then
                                        Dim InsPnt As Point3d = ImgEnt.Orientation.Origin
                                        Dim ImgWid As Double = ImgEnt.Orientation.Xaxis.Length()
                                        Dim ImgHei As Double = ImgEnt.Orientation.Yaxis.Length
                                        ' Signed angle about Z from world X to the image's X axis,
                                        ' so rotations beyond 180 degrees are kept.
                                        Dim RotAng As Double = Vector3d.XAxis.GetAngleTo(ImgEnt.Orientation.Xaxis, Vector3d.ZAxis)
                                        ' Pixel units are scaled to the image's drawn size.
                                        ' Example: an image 50 units wide from a 100-pixel bitmap
                                        ' gives an X scale of 0.5.
                                        Dim NewXsc As Double = ImgWid / ImgBmp.Width
                                        Dim NewYsc As Double = ImgHei / ImgBmp.Height
                                        ' References the block just filled for this definition,
                                        ' keeping the image's corner, layer, colour and rotation.
                                        Using ObjBlk As New BlockReference(InsPnt, ActBlkTbl.Item(SelDef))
                                            ObjBlk.SetDatabaseDefaults(ActDbs)
                                            ObjBlk.ScaleFactors = New Scale3d(NewXsc, NewYsc, 1)
                                            ObjBlk.Layer = ImgEnt.Layer
                                            ObjBlk.Color = ImgEnt.Color
                                            ObjBlk.Rotation = RotAng
                                            WrkBTR1.AppendEntity(ObjBlk) : ActTrx.AddNewlyCreatedDBObject(ObjBlk, True)
                                        End Using
                                        ImgEnt.Erase()
                                    End If
                                End If
                            Next
                        ElseIf Not DefUse Then
                            ' Once one nested use is found, DefUse stays true and no further
                            ' blocks are searched.
                            For Each ObjId As ObjectId In WrkBTR1
                                Dim NstImg As RasterImage = TryCast(ActTrx.GetObject(ObjId, OpenMode.ForRead), RasterImage)
                                If NstImg IsNot Nothing AndAlso NstImg.ImageDefId = ImgDID Then DefUse = True : Exit For
                            Next
                        End If
                    Next

                    ' Erased only after all placements are replaced, since they refer to it; kept
                    ' while images nested in other blocks still use it.
                    If Not DefUse Then ImgDef.Erase()
                    ImgBmp.Dispose()
                    End Using
                    WrkBTR.Dispose()
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing [" & SelDef & "] ... Done.", True)
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False)
                SupGenSystem.DoEvents()
                ' One commit covers every definition; an exception before this leaves the
                ' transaction uncommitted, so disposing it discards all changes.
                ActTrx.Commit()
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True)
                SupGenSystem.DoEvents()
            End Using
            ' The form closes only after a run; with nothing selected it stays open.
            Me.Close()
        Else
            MsgBox("Nothing To Do", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DefAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefAll.Click
        SupGenForms.SelectAll(DefLst)
    End Sub

    Private Sub DefClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefClr.Click
        SupGenForms.SelectNone(DefLst)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Extensions are compared uppercase and without the dot, as FleExt is built below.
        Dim DbsImgExt As List(Of String) = SupExtImage.ImageExtensions()
        Dim ActDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using ActTrx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ImgDicId As ObjectId = Teigha.DatabaseServices.RasterImageDef.GetImageDictionary(ActDbs)
            ' A drawing without an image dictionary leaves the list empty and Accept unchanged.
            If Not ImgDicId.IsNull Then
                Dim ImgDicDw As DBDictionary = DirectCast(ActTrx.GetObject(ImgDicId, OpenMode.ForRead), DBDictionary)
                If ImgDicDw.Count > 0 Then
                    For Each DicRec As System.Collections.DictionaryEntry In ImgDicDw
                        Dim FlePth As String = DirectCast(ActTrx.GetObject(DirectCast(DicRec.Value, ObjectId), OpenMode.ForRead), RasterImageDef).SourceFileName
                        Dim FleExt As String = IO.Path.GetExtension(FlePth).Replace(".", "").ToUpper
                        If DbsImgExt.Contains(FleExt) Then DefLst.Items.Add(DicRec.Key.ToString)
                    Next
                End If
            End If
        End Using
        ColTol.Items.Clear()
        ' Offers tolerances from 0 to 128.
        For lpc As Integer = 0 To 128
            ColTol.Items.Add(lpc)
        Next
        ColTol.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ColTol", "0")
        ' Saved settings are only read here; the defaults are tolerance 0 and method 0.
        OptMth.SelectedIndex = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OptMth", 0)

        If DefLst.Items.Count > 0 Then
            ' All listed definitions start selected, and Accept is enabled only when something is
            ' listed.
            DefAll_Click(Nothing, Nothing)
            Accept.Enabled = True
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens help under the same key used for the registry settings.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

End Class
