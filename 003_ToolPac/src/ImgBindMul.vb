' Converts selected raster image definitions of the active drawing into block definitions built
' from coloured unit squares, then swaps every raster image that uses those definitions for a
' reference to the new block. The load handler lists the image dictionary keys whose source file
' type is supported, fills the tolerance choices and restores the saved settings. Accept does all
' the work inside one transaction that is committed only at the end. Pixels are drawn either as
' scaled references to a shared anonymous 1x1 cell found through its signature comment, or as
' individual solids. The method index decides which, and whether runs are merged.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices

Public Class ImgBindMul
    ''' <summary>
    ''' Used as the registry subkey for the saved settings and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "ImgBndMul"
    ''' <summary>
    ''' Stored in the Comments of the shared anonymous cell so later runs find and reuse it;
    ''' changing the text makes drawings converted earlier get a second cell.
    ''' </summary>
    Private Const SolSig = "ToolPac ImageBind Pixel"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        If DefLst.SelectedItems.Count > 0 Then

            Dim CurDB As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            ' Every change below stays in this transaction, so leaving the Using block without
            ' reaching Commit keeps none of it.
            Using CurTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = CurDB.TransactionManager.StartTransaction
                'get block table
                Dim CurBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable = CurTrans.GetObject(CurDB.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                'get images list
                Dim lDctId As Autodesk.AutoCAD.DatabaseServices.ObjectId = RasterImageDef.GetImageDictionary(CurDB)
                ' Opened once and scanned again for each selected name to find its image
                ' definition.
                Dim lDct As DBDictionary = CurTrans.GetObject(lDctId, OpenMode.ForRead)
                'predefined var
                Dim ColTolVal As Byte = ColTol.Text
                'finding solid signature cell
                Dim SolSigId As ObjectId = ObjectId.Null
                ' Linear scan for the first anonymous block carrying the signature comment.
                For Each CurBlkTblRecId As ObjectId In CurBlkTbl
                    Dim CurBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = CurTrans.GetObject(CurBlkTblRecId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If CurBlkTblRec.IsAnonymous = True AndAlso CurBlkTblRec.Comments = SolSig Then
                        SolSigId = CurBlkTblRec.ObjectId
                        Exit For
                    End If
                Next
                'if signature cell not found the create it
                If SolSigId = ObjectId.Null Then
                    ' The "*U" name makes the block anonymous; the cell spans (0,0) to (1,-1), so
                    ' its base point is the top-left corner of a pixel placed at (ww,-hh).
                    Using SolSigBlk As New Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                        With SolSigBlk
                            'setting new cell parameters
                            .Name = "*U"
                            .Comments = SolSig
                            'adding new cell to block table
                            CurBlkTbl.Add(SolSigBlk)
                            CurTrans.AddNewlyCreatedDBObject(SolSigBlk, True)
                            'Generating new solid
                            SolSigId = SolSigBlk.ObjectId
                            'adding new solid
                            Dim p0 As New Geometry.Point3d(0.0, 0.0, 0.0)
                            Dim p1 As New Geometry.Point3d(1.0, 0.0, 0.0)
                            Dim p2 As New Geometry.Point3d(0.0, -1.0, 0.0)
                            Dim p3 As New Geometry.Point3d(1.0, -1.0, 0.0)
                            ' Solid vertices go in zigzag order, so (0,0),(1,0),(0,-1),(1,-1)
                            ' gives a filled square rather than a bow tie.
                            Dim sld As New Autodesk.AutoCAD.DatabaseServices.Solid(p0, p1, p2, p3)
                            ' Colour index 0 is ByBlock, so each reference's own RGB colour shows
                            ' through the shared cell.
                            sld.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 0)
                            SolSigBlk.AppendEntity(sld)
                            CurTrans.AddNewlyCreatedDBObject(sld, True)
                        End With
                    End Using
                End If
                'creating progressbar
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", DefLst.SelectedItems.Count)
                'enumerate selected image definiton
                For Each ScrBlkRecNam As String In DefLst.SelectedItems
                    'define or undef variable
                    Dim ScrBlkRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = Nothing
                    'Deleting existing block definition
                    If CurBlkTbl.Has(ScrBlkRecNam) = True Then
                        'fetch for write
                        ScrBlkRec = CurTrans.GetObject(CurBlkTbl.Item(ScrBlkRecNam), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        'Qui possiamo anche piu semplicemente cancellare le entity -> piu veloce
                        For Each BlkNamEntId As ObjectId In ScrBlkRec
                            ' An existing block of the same name is emptied rather than replaced,
                            ' so references already pointing at it stay valid; erased entities are
                            ' opened as well.
                            Dim BlkNamEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CurTrans.GetObject(BlkNamEntId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, True)
                            BlkNamEnt.Erase()
                        Next
                    Else
                        'Creating new definition
                        ScrBlkRec = New Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                        'Impostiamo il Name nell'oggetto che sta' in memoria: possiamo accedere ai
                        'suoi proprieta' senza fare ulteriori cicli con la transazione
                        ScrBlkRec.Name = ScrBlkRecNam
                        ' The new block takes the image dictionary key as its name, which is the
                        ' same key the definition lookup below matches on.
                        CurBlkTbl.Add(ScrBlkRec)
                        CurTrans.AddNewlyCreatedDBObject(ScrBlkRec, True)
                    End If
                    'Seek
                    Dim ImgFil As String = ""
                    Dim ImgDefId As ObjectId = ObjectId.Null
                    Dim ImgDef As Autodesk.AutoCAD.DatabaseServices.RasterImageDef = Nothing
                    For Each kvp As System.Collections.DictionaryEntry In lDct
                        If kvp.Key.ToString = ScrBlkRecNam Then
                            ' Opened for write because the definition is erased once all its
                            ' images are replaced.
                            ImgDef = CurTrans.GetObject(kvp.Value, OpenMode.ForWrite)
                            ImgFil = ImgDef.ActiveFileName
                            ImgDefId = ImgDef.ObjectId
                            Exit For
                        End If
                    Next
                    'Process bitmap
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing [" & ScrBlkRecNam & "] ...", False)
                    ' Works on an in-memory copy, so SetPixel never touches the source file.
                    Using imgBmp As System.Drawing.Bitmap = LoadArgb(ImgFil)
                    'transform all transparency in white
                    ScrBlkRec.Origin = New Autodesk.AutoCAD.Geometry.Point3d(0.0, -imgBmp.Height, 0.0)
                    ' Fully transparent pixels become white, so the tolerance test below treats
                    ' them as background.
                    For hh = 0 To imgBmp.Height - 1
                        For ww = 0 To imgBmp.Width - 1
                            If imgBmp.GetPixel(ww, hh).A = 0 Then imgBmp.SetPixel(ww, hh, System.Drawing.Color.White)
                        Next
                    Next
                    'bind image
                    For hh = 0 To imgBmp.Height - 1
                        For ww = 0 To imgBmp.Width - 1
                            ' Pixels already absorbed into an earlier rectangle were set to white,
                            ' so they are skipped here.
                            Dim cCol As Drawing.Color = imgBmp.GetPixel(ww, hh)
                            ' Only pixels outside the tolerance from white produce geometry; with
                            ' tolerance 0 only exact white is skipped.
                            If SupExtColorSys.IsSimilar(cCol, Drawing.Color.White, ColTolVal) = False Then
                                'optimization 2006-09-18
                                Dim iw As Integer = 1
                                Dim ih As Integer = 1
                                ' Method 0 grows a rectangle greedily. The run extends to the
                                ' right while colours match exactly (the tolerance is not used),
                                ' then downward one full row at a time. Absorbed pixels are
                                ' whitened. For example, a 3x2 red patch at (0,0) gives iw=3, then
                                ' row 1 matches all 3 so ih=2, and one reference is scaled 3 by 2.
                                If OptMth.SelectedIndex = 0 Then
                                    'orizzontal search
                                    If ww < imgBmp.Width - 1 AndAlso imgBmp.GetPixel(ww + 1, hh) = cCol Then
                                        For w2 = ww + 1 To imgBmp.Width - 1
                                            If imgBmp.GetPixel(w2, hh) = cCol Then
                                                imgBmp.SetPixel(w2, hh, Drawing.Color.White)
                                                iw += 1
                                            Else
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    'vertical search
                                    If iw > 1 AndAlso hh < imgBmp.Height - 1 Then
                                        For h2 = hh + 1 To imgBmp.Height - 1
                                            Dim c As Integer = 0
                                            ' Stops at the first mismatch, leaving c below iw,
                                            ' which ends the downward growth at the row above.
                                            For w2 = ww To ww + iw - 1
                                                If imgBmp.GetPixel(w2, h2) = cCol Then
                                                    c += 1
                                                Else
                                                    Exit For
                                                End If
                                            Next
                                            ' A row is absorbed only when every pixel across the
                                            ' run's width matches; otherwise growth stops, so the
                                            ' rectangle never has gaps.
                                            If c = iw Then
                                                For w2 = ww To ww + iw - 1
                                                    imgBmp.SetPixel(w2, h2, Drawing.Color.White)
                                                Next
                                                ih += 1
                                            Else
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                                'inserts
                                If OptMth.SelectedIndex < 2 Then
                                    Dim InsPnt As New Autodesk.AutoCAD.Geometry.Point3d(ww, -hh, 0.0)
                                    Using NewIns As New Autodesk.AutoCAD.DatabaseServices.BlockReference(InsPnt, SolSigId)
                                        With NewIns
                                            ' Only R, G and B are kept; alpha is dropped.
                                            .Color = Autodesk.AutoCAD.Colors.Color.FromRgb(cCol.R, cCol.G, cCol.B)
                                            ' The unit cell scaled by iw by ih covers the merged
                                            ' rectangle from its top-left corner.
                                            .ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(iw, ih, 1.0)
                                            ScrBlkRec.AppendEntity(NewIns)
                                            CurTrans.AddNewlyCreatedDBObject(NewIns, True)
                                        End With
                                    End Using
                                Else
                                    'solids
                                    Dim p0 As New Geometry.Point3d(ww + 0, -hh + 0, 0.0)
                                    Dim p1 As New Geometry.Point3d(ww + 1, -hh + 0, 0.0)
                                    Dim p2 As New Geometry.Point3d(ww + 0, -hh - 1, 0.0)
                                    Dim p3 As New Geometry.Point3d(ww + 1, -hh - 1, 0.0)
                                    Dim sld As New Autodesk.AutoCAD.DatabaseServices.Solid(p0, p1, p2, p3)
                                    sld.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(cCol.R, cCol.G, cCol.B)
                                    ScrBlkRec.AppendEntity(sld)
                                    CurTrans.AddNewlyCreatedDBObject(sld, True)
                                End If
                            End If
                        Next
                    Next
                    'Enumerate the all layout blocks
                    For Each CurBlkRecId As Autodesk.AutoCAD.DatabaseServices.ObjectId In CurBlkTbl
                        Dim CurBlkRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = CurTrans.GetObject(CurBlkRecId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        If CurBlkRec.IsLayout = True Then
                            'Enumerate all entity of the layout
                            For Each EntId As Autodesk.AutoCAD.DatabaseServices.ObjectId In CurBlkRec
                                ' Erased entities are skipped, and entities on locked layers are
                                ' still opened for write.
                                Dim CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CurTrans.GetObject(EntId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False, True)
                                Dim CurObjNam As String = CurEnt.GetType.Name
                                ' Exact type-name comparison, so only plain RasterImage entities
                                ' match.
                                If CurObjNam = "RasterImage" Then
                                    Dim CurImg As Autodesk.AutoCAD.DatabaseServices.RasterImage = CType(CurEnt, Autodesk.AutoCAD.DatabaseServices.RasterImage)
                                    If ImgDefId = CurImg.ImageDefId Then
                                        'scaling is based on  original image size and refresentation size
                                        Dim oPnt As Autodesk.AutoCAD.Geometry.Point3d = CurImg.Orientation.Origin
                                        ' The orientation axis lengths are the image's drawn width
                                        ' and height. Dividing by the pixel counts gives drawing
                                        ' units per pixel; for example, 200 units over 400 pixels
                                        ' is 0.5.
                                        Dim oSclX As Double = CurImg.Orientation.Xaxis.Length
                                        Dim oSclY As Double = CurImg.Orientation.Yaxis.Length
                                        ' The angle from world X to the image X axis, measured
                                        ' about Z, becomes the reference rotation; only the X axis
                                        ' direction is carried over.
                                        Dim oRot As Double = New Geometry.Vector3d(1.0, 0.0, 0.0).GetAngleTo(CurImg.Orientation.Xaxis, Geometry.Vector3d.ZAxis)
                                        Dim nSclX As Double = oSclX / imgBmp.Width
                                        Dim nSclY As Double = oSclY / imgBmp.Height
                                        'creating new reference
                                        Using NewIns As New Autodesk.AutoCAD.DatabaseServices.BlockReference(oPnt, CurBlkTbl.Item(ScrBlkRecNam))
                                            With NewIns
                                                ' Defaults are applied first so the layer and colour
                                                ' copied from the image then override them.
                                                .SetDatabaseDefaults(CurDB)
                                                .ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(nSclX, nSclY, 1.0)
                                                .Layer = CurImg.Layer
                                                .Color = CurImg.Color
                                                .Rotation = oRot
                                                CurBlkRec.AppendEntity(NewIns)
                                                CurTrans.AddNewlyCreatedDBObject(NewIns, True)
                                            End With
                                        End Using
                                        'erasing current raster
                                        CurImg.Erase()
                                    End If
                                End If
                            Next
                        End If
                    Next
                    'erasing image
                    ImgDef.Erase()
                    End Using
                    ' Called whether the block was opened from the table or newly created and
                    ' added to the transaction.
                    ScrBlkRec.Dispose()
                    'progress control
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing [" & ScrBlkRecNam & "] ... Done.", True)
                Next
                'dispose the progressbar
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False)
                ' Lets the message show before a commit that can take long on large images.
                SupGenSystem.DoEvents()
                CurTrans.Commit()
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True)
                SupGenSystem.DoEvents()
            End Using
            ' The form closes only after a successful commit.
            Me.Close()
        Else
            MsgBox("Nothing To Do", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Copying into a new Bitmap gives an independent 32-bit ARGB image, so pixels can be read and
    ''' written whatever the source format, and the file is released once the source is disposed.
    ''' </summary>
    Private Shared Function LoadArgb(ByVal ImgFil As String) As System.Drawing.Bitmap
        Using SrcBmp As New System.Drawing.Bitmap(ImgFil)
            Return New System.Drawing.Bitmap(SrcBmp)
        End Using
    End Function

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DefAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DefAll.Click
        SupGenForms.SelectAll(DefLst)
    End Sub

    Private Sub DefClr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DefClr.Click
        SupGenForms.SelectNone(DefLst)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        ' Load All Image Supported From File Extensions
        '
        Dim ImgExt As List(Of String) = SupExtImage.ImageExtensions
        '
        ' Loading All Images Definitions
        '
        Dim CurDB As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using CurTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = CurDB.TransactionManager.StartTransaction
            'Getting the ImageDct
            Dim lDctId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.RasterImageDef.GetImageDictionary(CurDB)
            ' A drawing without an image dictionary simply leaves the list empty.
            If lDctId.IsNull = False Then
                Dim lDct As Autodesk.AutoCAD.DatabaseServices.DBDictionary = CurTrans.GetObject(lDctId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                If lDct.Count > 0 Then
                    For Each kvp As System.Collections.DictionaryEntry In lDct
                        Dim lDef As Autodesk.AutoCAD.DatabaseServices.RasterImageDef = CurTrans.GetObject(kvp.Value, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        ' The extension is stripped of its dot and uppercased before being
                        ' compared with the supported list, so "photo.png" is tested as "PNG".
                        Dim CurExt As String = System.IO.Path.GetExtension(lDef.SourceFileName).Replace(".", "").ToUpper
                        ' The dictionary key is listed, and Accept later uses it both as the block
                        ' name and to find the definition again.
                        If ImgExt.Contains(CurExt) = True Then DefLst.Items.Add(kvp.Key.ToString)
                    Next
                End If
            End If
        End Using
        ColTol.Items.Clear()
        '
        ' Loading Color Tolerance trought the density
        '
        For i As Integer = 0 To 128
            ColTol.Items.Add(i)
        Next
        ' The saved tolerance defaults to "0" and the method index to 0 when nothing is stored.
        ColTol.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ColTol", "0")
        OptMth.SelectedIndex = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OptMth", 0)
        '
        ' Auto Select all images if any is ready
        '
        If DefLst.Items.Count > 0 Then
            ' Selects every listed definition and enables Accept only when at least one definition
            ' was found.
            DefAll_Click(Nothing, Nothing)
            Accept.Enabled = True
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens help under the same key used for the saved settings.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

End Class
