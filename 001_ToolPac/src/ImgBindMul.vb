' Converts raster image definitions of the active drawing into blocks drawn from their pixels, and
' puts those blocks in place of the raster images. On load, the form lists every definition whose
' source file extension is in ImageExtensions and restores the tolerance and method settings from
' the registry. Accept does all its work in one transaction, committed only at the end, and
' processes each selected definition in turn. For each one it rebuilds a block named after the
' definition from the image file's pixels, replaces every raster image using that definition with
' a scaled, rotated insert of the block, and erases the definition. Method index 0 merges
' equal-colour rectangles into scaled inserts of a shared unit-square block, 1 inserts that block
' once per pixel, and higher values draw a Solid per pixel.
Imports System.Collections.Generic
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.Colors
Imports System.Windows.Forms
Imports pdftron
Imports pdftron.PDF


Public Class ImgBindMul
    ''' <summary>
    ''' Used as the registry section key for the saved settings and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "ImgBndMul"

    ''' <summary>
    ''' Marks the anonymous unit-pixel block so that later runs find and reuse it instead of adding
    ''' another copy.
    ''' </summary>
    Const SolSig = "ToolPac ImageBind Pixel"

    Private Sub Accept_Click(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) _
                          Handles Accept.Click

        ' With nothing selected, no transaction is opened and only a message box appears.
        If DefLst.SelectedItems.Count > 0 Then

            Dim TheDb As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

            Using Trans As Teigha.DatabaseServices.Transaction = TheDb.TransactionManager.StartTransaction

                Dim BlkTbl As BlockTable

                Dim ImgDom As ObjectId = RasterImageDef.GetImageDictionary(TheDb)
                Dim ImgDic As DBDictionary = Trans.GetObject(ImgDom, OpenMode.ForRead)

                ' The tolerance is converted implicitly from the combo text; the list offers 0 to
                ' 128, and IsSimilar uses it to decide whether a pixel counts as white background.
                Dim Tol As Byte = ColTol.Text

                BlkTbl = Trans.GetObject(TheDb.BlockTableId, OpenMode.ForWrite)

                Dim TstObj As ObjectId = ObjectId.Null

                ' Looks for the shared pixel block made by an earlier run. It is recognised by
                ' being anonymous and carrying the SolSig comment.
                For Each ChkObj As ObjectId In BlkTbl

                    Dim BlkTblRcd As BlockTableRecord = Trans.GetObject(ChkObj, OpenMode.ForRead)

                    If BlkTblRcd.IsAnonymous = True AndAlso BlkTblRcd.Comments = SolSig Then
                        TstObj = BlkTblRcd.ObjectId
                        Exit For
                    End If

                Next

                ' The name "*U" makes the block anonymous. Its single Solid covers the unit square
                ' from (0,0) to (1,-1); the third and fourth Solid points go in bow-tie order to
                ' fill the square. Colour index 0 is ByBlock, so each insert's own colour shows.
                If TstObj = ObjectId.Null Then

                    Using BlkTblRcd As New BlockTableRecord

                        BlkTblRcd.Name = "*U"
                        BlkTblRcd.Comments = SolSig

                        BlkTbl.Add(BlkTblRcd)
                        Trans.AddNewlyCreatedDBObject(BlkTblRcd, True)

                        TstObj = BlkTblRcd.ObjectId

                        Dim Pt0 As New Point3d(0, 0, 0), Pt1 As New Point3d(1, 0, 0), _
                            Pt2 As New Point3d(0, -1, 0), Pt3 As New Point3d(1, -1, 0)

                        Using MySld As New Solid(Pt0, Pt1, Pt2, Pt3)

                            MySld.Color = Color.FromColorIndex(ColorMethod.ByAci, 0)

                            BlkTblRcd.AppendEntity(MySld)

                            Trans.AddNewlyCreatedDBObject(MySld, True)

                        End Using

                    End Using

                End If

                ' The progress range is the number of selected definitions. Skipped definitions
                ' never bump it.
                ProgressInit(ActEdt, "Processing:", DefLst.SelectedItems.Count)

                For Each SelItm As String In DefLst.SelectedItems

                    Dim ImgPat As String = ""
                    Dim ImgId As ObjectId = ObjectId.Null
                    Dim ImgDef As RasterImageDef = Nothing

                    ' Matches the selected name against the dictionary keys. The definition is
                    ' opened for write because it is erased once its images have been replaced.
                    For Each Enr As DictionaryEntry In ImgDic
                        If Enr.Key.ToString = SelItm Then
                            ImgDef = Trans.GetObject(Enr.Value, OpenMode.ForWrite)
                            ImgPat = ImgDef.ActiveFileName
                            ImgId = ImgDef.ObjectId
                            Exit For
                        End If
                    Next

                    EchoString(ActEdt, "DS> Processing [" & SelItm & "] ...", False)

                    ' If the file is missing, or no key matched so ImgPat is still empty, the
                    ' definition is left alone and no block is created or changed.
                    If Not System.IO.File.Exists(ImgPat) Then
                        EchoString(ActEdt, "DS> Processing [" & SelItm & "] ... Skipped.", True)
                        Continue For
                    End If

                    Dim BlkTblRcd As BlockTableRecord = Nothing

                    ' An existing block with this name is emptied first, so running the command
                    ' again rebuilds the pixel geometry instead of adding a second copy.
                    If BlkTbl.Has(SelItm) = True Then
                        BlkTblRcd = Trans.GetObject(BlkTbl(SelItm), OpenMode.ForWrite)
                        For Each ChkObj As ObjectId In BlkTblRcd
                            Dim MyObj As Entity = Trans.GetObject(ChkObj, OpenMode.ForWrite, True)
                            MyObj.Erase()
                        Next

                    Else

                        BlkTblRcd = New BlockTableRecord

                        BlkTblRcd.Name = SelItm

                        BlkTbl.Add(BlkTblRcd)
                        Trans.AddNewlyCreatedDBObject(BlkTblRcd, True)

                    End If

                    ' A 32-bit copy of the file's image, since SetPixel refuses an indexed (palette) bitmap.
                    Using FilImg As New Drawing.Bitmap(ImgPat), SrcImg As New Drawing.Bitmap(FilImg)

                        ' Pixel rows are drawn at negative Y, so the grid spans Y from 0 to
                        ' -Height. This origin makes the block's base point the grid's lower-left
                        ' corner, where the replacement insert is placed.
                        BlkTblRcd.Origin = New Point3d(0.0, -SrcImg.Height, 0)

                        ' Fully transparent pixels become white, so the main pass treats them as
                        ' background and draws nothing there.
                        For Row As Integer = 0 To SrcImg.Height - 1
                            For Col As Integer = 0 To SrcImg.Width - 1
                                If SrcImg.GetPixel(Col, Row).A = 0 Then SrcImg.SetPixel(Col, Row, Drawing.Color.White)
                            Next
                        Next


                        For Row = 0 To SrcImg.Height - 1

                            For Col = 0 To SrcImg.Width - 1

                                Dim Pix As Drawing.Color = SrcImg.GetPixel(Col, Row)

                                If Not IsSimilar(Pix, Drawing.Color.White, Tol) Then

                                    Dim RowCnt As Integer = 1
                                    Dim ColCnt As Integer = 1

                                    ' Method 0 first collects a horizontal run of exactly equal
                                    ' colour to the right; the tolerance is not used here. Each
                                    ' absorbed pixel is whitened so the outer loop skips it. For
                                    ' example, red, red, red, blue starting at Col 0 gives ColCnt
                                    ' 3.
                                    If OptMth.SelectedIndex = 0 Then

                                        If Col < SrcImg.Width - 1 Then

                                            If SrcImg.GetPixel(Col + 1, Row) = Pix Then
                                                For NxtCol As Integer = Col + 1 To SrcImg.Width - 1
                                                    If SrcImg.GetPixel(NxtCol, Row) <> Pix Then Exit For
                                                    SrcImg.SetPixel(NxtCol, Row, Drawing.Color.White)
                                                    ColCnt += 1
                                                Next

                                            End If

                                        End If

                                        ' Only a run wider than one pixel is grown downward. A
                                        ' following row is added only if all ColCnt cells under
                                        ' the run match exactly; the first row that fails stops
                                        ' the growth. A 3-wide run whose next row is red in all
                                        ' three cells gets RowCnt 2.
                                        If ColCnt > 1 Then

                                            If Row < SrcImg.Height - 1 Then
                                                For NxtRow As Integer = Row + 1 To SrcImg.Height - 1
                                                    Dim TstCnt As Integer = 0
                                                    For TstCol As Integer = Col To Col + ColCnt - 1
                                                        If SrcImg.GetPixel(TstCol, NxtRow) <> Pix Then Exit For
                                                        TstCnt += 1
                                                    Next
                                                    If TstCnt <> ColCnt Then Exit For
                                                    For TstCol As Integer = Col To Col + ColCnt - 1
                                                        SrcImg.SetPixel(TstCol, NxtRow, Drawing.Color.White)
                                                    Next
                                                    RowCnt += 1
                                                Next
                                            End If

                                        End If

                                    End If

                                    ' The unit square extends right and down from its insertion
                                    ' point. Scaling it by ColCnt by RowCnt at (Col,-Row)
                                    ' therefore covers exactly the merged cells; for example, 3 by
                                    ' 2 covers columns Col to Col+2 and rows Row to Row+1. Method
                                    ' 1 never merges, so both scales stay 1.
                                    If OptMth.SelectedIndex < 2 Then

                                        Using BInsCAD As New BlockReference(New Point3d(Col, -Row, 0), TstObj)

                                            BInsCAD.Color = Color.FromRgb(Pix.R, Pix.G, Pix.B)
                                            BInsCAD.ScaleFactors = New Scale3d(ColCnt, RowCnt, 1)

                                            BlkTblRcd.AppendEntity(BInsCAD)

                                            Trans.AddNewlyCreatedDBObject(BInsCAD, True)

                                        End Using

                                    Else

                                        ' The corners span one pixel, and the third and fourth
                                        ' points are in the bow-tie order Solid needs to fill a
                                        ' quadrilateral.
                                        Dim TL As New Point3d(Col + 0, -(Row + 0), 0)
                                        Dim TR As New Point3d(Col + 1, -(Row + 0), 0)
                                        Dim BL As New Point3d(Col + 0, -(Row + 1), 0)
                                        Dim BR As New Point3d(Col + 1, -(Row + 1), 0)

                                        Using MySld As New Solid(TL, TR, BL, BR)

                                            MySld.Color = Color.FromRgb(Pix.R, Pix.G, Pix.B)

                                            BlkTblRcd.AppendEntity(MySld)

                                            Trans.AddNewlyCreatedDBObject(MySld, True)

                                        End Using

                                    End If

                                End If

                            Next Col

                        Next Row

                        ' Every raster that uses this definition, in any layout or block
                        ' definition, is swapped for an insert of the new block.
                        For Each btrId As ObjectId In BlkTbl

                            ' Scans every block record, including the model space and paper space
                            ' layouts. Records from external references are skipped.
                            Dim btr As BlockTableRecord = Trans.GetObject(btrId, OpenMode.ForWrite)

                            If Not btr.IsFromExternalReference Then


                                For Each objId As ObjectId In btr   ' The Layout Ms or PS, or a block definition

                                    Dim DbObj As Entity = Trans.GetObject(objId, OpenMode.ForRead)
                                    Dim ObjNam As String = DbObj.GetType.Name

                                    ' The check compares the exact runtime type name, so only
                                    ' entities whose type is exactly RasterImage are replaced.
                                    If ObjNam = "RasterImage" Then

                                        ' Mutate Raster Image To a Block Insertion

                                        Dim ImgEnt As RasterImage = DbObj

                                        If ImgId = ImgEnt.ImageDefId Then

                                            Dim iLoc As Point3d = ImgEnt.Orientation.Origin
                                            Dim ScaX As Double = ImgEnt.Orientation.Xaxis.Length
                                            Dim ScaY As Double = ImgEnt.Orientation.Yaxis.Length
                                            ' The rotation is the angle of the image's X axis
                                            ' measured counterclockwise about Z from the world X
                                            ' axis.
                                            Dim Angl As Double = New Vector3d(1, 0, 0).GetAngleTo(ImgEnt.Orientation.Xaxis, Vector3d.ZAxis)

                                            ' Each scale maps pixels to the image's drawing size.
                                            ' An image 100 units wide over 200 pixels gives SF
                                            ' 0.5, so the block's 200-unit width is drawn 100
                                            ' units wide.
                                            Dim SF As Double = ScaX / SrcImg.Width
                                            Dim SL As Double = ScaY / SrcImg.Height

                                            Using BInsCAD As New BlockReference(iLoc, BlkTbl(SelItm))

                                                BInsCAD.SetDatabaseDefaults(TheDb)
                                                BInsCAD.ScaleFactors = New Scale3d(SF, SL, 1)
                                                BInsCAD.Layer = ImgEnt.Layer
                                                BInsCAD.Color = ImgEnt.Color
                                                BInsCAD.Rotation = Angl

                                                btr.AppendEntity(BInsCAD)

                                                Trans.AddNewlyCreatedDBObject(BInsCAD, True)

                                            End Using

                                            ' Erase the Raster Image

                                            ImgEnt.UpgradeOpen()
                                            ImgEnt.Erase()

                                        End If

                                    End If

                                Next


                            End If

                        Next

                        ' Erased only after every raster image that used this definition has been
                        ' replaced by an insert.
                        ImgDef.Erase()

                        SrcImg.Dispose()

                        BlkTblRcd.Dispose()

                        ProgressBump(ActEdt)

                        EchoString(ActEdt, "DS> Processing [" & SelItm & "] ... Done.", True)

                    End Using

                Next

                ProgressStop(ActEdt)

                EchoString(ActEdt, "DS> Committing Transaction ... ", False)

                SupGenSystem.DoEvents()

                ' All blocks, inserts and erasures from every selected definition are committed
                ' together. If an exception occurs first, the transaction is disposed without
                ' commit and none of them are kept.
                Trans.Commit()

                EchoString(ActEdt, "DS> Committing Transaction ... Done.", True)

                SupGenSystem.DoEvents()

            End Using

            Me.Close()

        Else

            MsgBox("Nothing To Do", MsgBoxStyle.Exclamation, Me.Text())

        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) _
                          Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub DefAll_Click(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) _
                          Handles DefAll.Click

        SelectAll(DefLst)

    End Sub

    Private Sub DefClr_Click(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) _
                          Handles DefClr.Click

        SelectNone(DefLst)

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim ImgFmt As List(Of String) = ImageExtensions()

        Dim TheDb As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using Trans As Teigha.DatabaseServices.Transaction = TheDb.TransactionManager.StartTransaction

            Dim ImgDom As ObjectId = RasterImageDef.GetImageDictionary(TheDb)

            If ImgDom.IsNull = False Then

                Dim ImgDic As DBDictionary = Trans.GetObject(ImgDom, OpenMode.ForRead)

                If ImgDic.Count > 0 Then

                    For Each Enr As DictionaryEntry In ImgDic

                        Dim ImgDef As RasterImageDef = Trans.GetObject(Enr.Value, OpenMode.ForRead)
                        ' Produces the bare, upper-case extension to match the ImageExtensions
                        ' entries; for example, "photo.png" gives "PNG".
                        Dim ImgType As String = System.IO.Path.GetExtension(ImgDef.SourceFileName).Replace(".", "").ToUpper

                        If ImgFmt.Contains(ImgType) Then
                            DefLst.Items.Add(Enr.Key.ToString)
                        End If

                    Next

                End If

            End If

        End Using

        ColTol.Items.Clear()
        ' These tolerance choices keep the value within the Byte range that Accept converts it to.
        For Tol = 0 To 128
            ColTol.Items.Add(Tol)
        Next
        ' Restores the last tolerance and method from the registry, both defaulting to 0.
        ColTol.Text = RegGetValue("ToolPac", ObjKey, "ColTol", "0")

        OptMth.SelectedIndex = RegGetValue("ToolPac", ObjKey, "OptMth", 0)

        ' Preselects every listed definition. Accept is enabled only when at least one definition
        ' is listed.
        If DefLst.Items.Count > 0 Then
            DefAll_Click(Nothing, Nothing)
            Accept.Enabled = True

        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) _
                          Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

End Class
