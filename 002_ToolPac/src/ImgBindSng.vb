' Turns a bitmap, loaded from a file or taken from the clipboard, into a new named block in the
' active drawing, with one colored entity for each non-white pixel or for each merged rectangle of
' same-colored pixels. ViewLoad and ViewClip both set WrkBmp, show it in PicBox and propose a
' block name. ViewPrep then asks before keeping a large image and sizes the preview. Accept_Click
' finds or creates a shared anonymous unit-square block and scans a marked copy of the image to
' fill the new block. Tolerance, insert toggle and method choice are restored on Load and saved on
' FormClosing.
Imports System.IO
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Class ImgBindSng

    ''' <summary>
    ''' Written into the Comments of the anonymous unit-square block, so that later runs can find
    ''' the same block and reuse it instead of creating another.
    ''' </summary>
    Private Const SolSig As String = "ToolPac ImageBind Pixel"

    ''' <summary>
    ''' WrkBmp is the same object as PicBox.Image once an image is shown, so disposing PicBox.Image
    ''' also disposes it. Accept_Click and TbrInf_Click do nothing while it is Nothing.
    ''' </summary>
    Private WrkBmp As Bitmap = Nothing
    Private CurPos As New Point(0, 0)

    ''' <summary>
    ''' Names the registry subkey for this form's settings and is also passed as the help topic.
    ''' </summary>
    Private ObjKey As String = "ImgBndBlk"

    ''' <summary>
    ''' BlkNam and InsBlk are kept in step with BlkFld and InsTog by their event handlers.
    ''' </summary>
    Public BlkNam As String = ""
    Public InsBlk As Boolean = False

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        If WrkBmp IsNot Nothing Then
            Dim OkToClose As Boolean = False
            Dim mdb As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using mTrn As Transaction = mdb.TransactionManager.StartTransaction
                Dim mBlk As BlockTable = mdb.BlockTableId.GetObject(OpenMode.ForWrite)
                ' A block name that already exists only shows a message. The transaction still
                ' commits with no changes, and OkToClose stays False, so the form stays open.
                If mBlk.Has(BlkFld.Text) = False Then

                    'Must find existing anonymous block

                    Dim PixBlk As ObjectId = ObjectId.Null

                    ' Only anonymous blocks whose Comments equal SolSig match, so any number of
                    ' images built in one drawing share a single unit block.
                    For Each BlkID As ObjectId In mBlk
                        Dim BlkRec As BlockTableRecord = mTrn.GetObject(BlkID, OpenMode.ForRead)
                        If BlkRec.IsAnonymous Then
                            If BlkRec.Comments = SolSig Then
                                PixBlk = BlkRec.ObjectId
                                Exit For
                            End If
                        End If
                    Next

                    'Create New Block If Necessary and Save Id

                    If PixBlk = ObjectId.Null Then
                        Using AnoRec As New BlockTableRecord
                            ' The "*U" name asks the database to assign a unique anonymous block
                            ' name.
                            AnoRec.Name = "*U"
                            AnoRec.Comments = SolSig
                            mBlk.Add(AnoRec)
                            mTrn.AddNewlyCreatedDBObject(AnoRec, True)
                            PixBlk = AnoRec.ObjectId

                            ' Solid takes its third and fourth points crosswise, so these points
                            ' fill the square from (0,0) to (1,-1), extending right and down from
                            ' the insertion point. ByBlock color lets each reference's own color
                            ' show through.
                            Dim NulSol As New Solid(New Point3d(0, 0, 0), New Point3d(1, 0, 0), New Point3d(0, -1, 0), New Point3d(1, -1, 0))
                            NulSol.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, SupExtColorAcd.ColorByBlock)

                            AnoRec.AppendEntity(NulSol)
                            mTrn.AddNewlyCreatedDBObject(NulSol, True)

                        End Using

                    End If

                    'Block Buildup Variables

                    Dim BenTim As Date
                    BenTim = Now

                    Dim EntCnt As UInteger = 0
                    ' Converts the tolerance text directly, so text that is not a number from 0 to
                    ' 255 throws before any block is added.
                    Dim ColTolNum As Byte = CType(ColTol.Text, Byte)

                    Using btr As New BlockTableRecord
                        btr.Name = BlkFld.Text
                        mBlk.Add(btr)
                        mTrn.AddNewlyCreatedDBObject(btr, True)

                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Building Block: ", WrkBmp.Height)

                        ' Merged pixels are overwritten with white during the scan, so a copy is
                        ' used to keep WrkBmp and the preview unchanged.
                        Dim mrkBmp As New Bitmap(WrkBmp)
                        For py As Integer = 0 To mrkBmp.Height - 1
                            For px As Integer = 0 To mrkBmp.Width - 1
                                ' Fully transparent pixels are turned white first so that they are
                                ' treated as background and produce no entity.
                                If mrkBmp.GetPixel(px, py).A = 0 Then
                                    mrkBmp.SetPixel(px, py, Color.White)
                                End If
                            Next
                        Next

                        For py As Integer = 0 To mrkBmp.Height - 1
                            For px As Integer = 0 To mrkBmp.Width - 1
                                Dim CurCol As Color = mrkBmp.GetPixel(px, py)
                                ' Pixels already absorbed into a merged rectangle are now white,
                                ' so they are skipped here as well.
                                If SupExtColorSys.IsSimilar(CurCol, Color.White, ColTolNum) = False Then
                                    Dim hgt As Integer = 1, wth As Integer = 1
                                    ' Method 0 merges pixels. It first extends right while pixels
                                    ' exactly equal CurCol, then adds whole rows below while the
                                    ' full span matches. For example, a red 3x2 area at px=0 gives
                                    ' wth=3 and then hgt=2, so one reference scaled 3x2 replaces
                                    ' six entities.
                                    If OptMth.SelectedIndex = 0 Then
                                        If px < mrkBmp.Width - 1 Then
                                            If mrkBmp.GetPixel(px + 1, py) = CurCol Then
                                                For w As Integer = px + 1 To mrkBmp.Width - 1
                                                    If mrkBmp.GetPixel(w, py) = CurCol Then
                                                        mrkBmp.SetPixel(w, py, Color.White) : wth += 1
                                                    Else
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End If
                                        If wth > 1 Then
                                            If py < mrkBmp.Height - 1 Then
                                                ' Each lower row must match across the whole width
                                                ' found in the first row, or the downward growth
                                                ' stops. This keeps the covered area a true
                                                ' rectangle.
                                                For h As Integer = py + 1 To mrkBmp.Height - 1
                                                    Dim matchcnt As Integer = 0
                                                    For x As Integer = px To px + wth - 1
                                                        If mrkBmp.GetPixel(x, h) = CurCol Then
                                                            matchcnt += 1
                                                        Else
                                                            Exit For
                                                        End If
                                                    Next

                                                    If matchcnt = wth Then
                                                        For x As Integer = px To px + wth - 1
                                                            mrkBmp.SetPixel(x, h, Color.White)
                                                        Next
                                                        hgt += 1
                                                    Else
                                                        Exit For
                                                    End If
                                                Next

                                            End If
                                        End If
                                    End If

                                    ' Index 1 also uses references, but without merging, so wth
                                    ' and hgt stay 1. Any index from 2 up draws a separate solid
                                    ' for each pixel.
                                    If OptMth.SelectedIndex < 2 Then
                                        ' Y is negated so that image row 0 sits at the top and
                                        ' later rows go downward, matching the unit square's
                                        ' down-right extent.
                                        Dim SolLoc As New Point3d(px, -py, 0)
                                        Using blkRef As New BlockReference(SolLoc, PixBlk)
                                            blkRef.Color = Teigha.Colors.Color.FromRgb(CurCol.R, CurCol.G, CurCol.B)
                                            ' Scaling the unit square by wth and hgt stretches it
                                            ' over exactly the merged rectangle.
                                            blkRef.ScaleFactors = New Scale3d(wth, hgt, 1)
                                            btr.AppendEntity(blkRef)
                                            mTrn.AddNewlyCreatedDBObject(blkRef, True)
                                            EntCnt = EntCnt + 1
                                        End Using
                                    Else
                                        ' Uses the same crosswise point order as the unit block,
                                        ' so each solid fills one pixel cell.
                                        Dim sol As New Solid(New Point3d(px + 0, -py + 0, 0), New Point3d(px + 1, -py + 0, 0), New Point3d(px + 0, -py - 1, 0), New Point3d(px + 1, -py - 1, 0))
                                        sol.Color = Teigha.Colors.Color.FromRgb(CurCol.R, CurCol.G, CurCol.B)
                                        btr.AppendEntity(sol)
                                        mTrn.AddNewlyCreatedDBObject(sol, True)
                                        EntCnt = EntCnt + 1
                                    End If
                                End If
                            Next
                            ' Bumped once per row, matching the Height total given to
                            ' ProgressInit.
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        mrkBmp.Dispose()
                        ' Set only after every row is built, so the form closes only after a
                        ' completed block.
                        OkToClose = True
                    End Using

                    Dim EndTim As Date
                    EndTim = Now

                    Dim TImSpn As TimeSpan = EndTim.Subtract(BenTim)

                    IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Block Complete: " & EntCnt.ToString & " Objects in " & TImSpn.TotalSeconds.ToString("0.00") & " Seconds " & vbLf)

                Else
                    MsgBox("Block Name Already Exists!")
                End If
                ' Commit is reached in both branches, before the form closes.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False) : SupGenSystem.DoEvents()
                mTrn.Commit()
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True) : SupGenSystem.DoEvents()
            End Using
            If OkToClose Then
                Close()
            End If
        End If


    End Sub

    Private Sub BlkFld_TextChanged(sender As Object, e As System.EventArgs) Handles BlkFld.TextChanged
        BlkNam = BlkFld.Text
    End Sub

    Private Sub ImgOpn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImgOpn.Click

        Using dlgOpn As New OpenFileDialog()
            dlgOpn.Filter = SupExtImage.ImageFilters()
            dlgOpn.Title = "Select Image File"
            If dlgOpn.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ViewLoad(dlgOpn.FileName)
            End If
        End Using

    End Sub

    Private Sub ImgPst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImgPst.Click
        ViewClip()
    End Sub

    Private Sub InsTog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsTog.Click
        InsBlk = InsTog.Checked
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Save Registry Settings
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ColTol", ColTol.Text)
        ' The values saved here are read back in MainForm_Load under the same subkey and value
        ' names.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "InsTog", InsTog.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "OptMth", OptMth.SelectedIndex)

        'Cleanup Any Image
        If WrkBmp IsNot Nothing Then
            ' WrkBmp is also the preview image, so this disposal covers both.
            WrkBmp.Dispose()
        End If

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Keeps the preview empty until an image is loaded.
        PicBox.Width = 0 : PicBox.Height = 0

        'Setting up Tolerance Menu
        Dim iniCnt As Integer = 0
        ' Fills the tolerance list with the values 0 to 128 inclusive, which is 129 entries.
        Do
            ColTol.Items.Add(iniCnt) : iniCnt += 1
        Loop Until iniCnt > 128

        'Restore Registry Settings
        ColTol.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ColTol", "0")
        InsTog.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "InsTog", True)
        OptMth.SelectedIndex = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OptMth", 0)
        ' Called directly so that InsBlk matches the restored toggle state.
        InsTog_Click(Nothing, Nothing)
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Offers any image already on the clipboard as soon as the form appears.
        ViewClip()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrInf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrInf.Click
        ' Counts pixels with the same white test as Accept_Click, but without merging. Method 0
        ' can therefore create fewer entities than reported. For example, 1,250 colored pixels in
        ' a 100x50 image is shown as 25.0%.
        If WrkBmp IsNot Nothing Then
            Dim ColPix As UInteger = 0
            Dim ColTolNum As Byte = CType(ColTol.Text, Byte)
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", WrkBmp.Height)
            For cy As Integer = 0 To WrkBmp.Height - 1
                For cx As Integer = 0 To WrkBmp.Width - 1
                    Dim Cc As Color = WrkBmp.GetPixel(cx, cy)
                    If SupExtColorSys.IsSimilar(Cc, Color.White, ColTolNum) = False Then
                        ColPix += 1
                    End If
                Next
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            ' Width times Height is computed as Integer and then converted.
            Dim PixTot As UInteger = CType(WrkBmp.Width * WrkBmp.Height, UInteger)
            Dim PctCov As Single = (CSng(ColPix) / PixTot) * 100.0
            MsgBox(ColPix.ToString & " of " & PixTot.ToString & " pixels would be created, or " & PctCov.ToString("0.0") & "%", MsgBoxStyle.Information, "Optimization")
        End If
    End Sub

    Private Sub ViewLoad(ByVal FilNam As String)

        Me.Cursor = Cursors.WaitCursor : SupGenSystem.DoEvents()

        If PicBox.Image IsNot Nothing Then
            ' Releases the previous image, which is also the previous WrkBmp.
            PicBox.Image.Dispose()
            PicBox.Image = Nothing
        End If

        Try
            Using bf As New FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                ' The decoded image is copied into a new Bitmap so that the file stream can be
                ' closed once the Using blocks end.
                Using img As Image = System.Drawing.Bitmap.FromStream(bf)
                    WrkBmp = New Bitmap(img)
                End Using
            End Using
        Catch
            ' On a read or decode failure the cursor is restored and the exception is rethrown to
            ' the click handler.
            Me.Cursor = Cursors.Default
            Throw
        End Try

        ' Proposes the file name without its extension as the block name.
        BlkFld.Text = IO.Path.GetFileNameWithoutExtension(FilNam)
        PicBox.Image = WrkBmp
        ViewPrep()

        Me.Cursor = Cursors.Default : SupGenSystem.DoEvents()

        ' ViewPrep may have cleared WrkBmp after the user declined, which leaves Accept disabled.
        Accept.Enabled = (WrkBmp IsNot Nothing)

    End Sub

    Private Sub ViewClip()

        If My.Computer.Clipboard.ContainsImage Then


            Me.Cursor = Cursors.WaitCursor : SupGenSystem.DoEvents()

            If PicBox.Image IsNot Nothing Then
                PicBox.Image.Dispose()
                PicBox.Image = Nothing
            End If
            WrkBmp = My.Computer.Clipboard.GetImage
            ' Clipboard images get "CLIP" plus a date-time key as their proposed block name.
            BlkFld.Text = "CLIP" & SupExtDateTime.DateTimeKey(Nothing)
            PicBox.Image = WrkBmp
            Accept.Enabled = ViewPrep()

            Me.Cursor = Cursors.Default : SupGenSystem.DoEvents()

        End If
    End Sub

    ''' <summary>
    ''' Returns False, and clears the image, when the user declines a large image. The threshold is
    ''' 62,500 pixels, so a 250x250 image passes silently while 300x250 prompts.
    ''' </summary>
    Private Function ViewPrep() As Boolean

        ViewPrep = True
        Dim PixTot As Integer = WrkBmp.Width * WrkBmp.Height
        If PixTot > (250 * 250) Then
            If MsgBox("Large Image Detected!" & vbCrLf & vbCrLf & "Continuing could cause AutoCAD to hang," & vbCrLf & "possibly leading to drawing data loss!" & vbCrLf & vbCrLf & "It is recommended you process this file" & vbCrLf & "in a new session with an empty drawing." & vbCrLf & vbCrLf & "Do you want to continue?", MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.No Then
                ViewPrep = False
            End If
        End If

        If ViewPrep = True Then
            DimLab.Text = WrkBmp.Width.ToString & "x" & WrkBmp.Height.ToString & "=" & Format(WrkBmp.Height * WrkBmp.Width, "")
            ' An image that fits the panel fills it with no scrolling. A larger one keeps its
            ' natural size inside a scrolling panel.
            If WrkBmp.Width <= PicPan.Width AndAlso WrkBmp.Height <= PicPan.Height Then
                PicBox.SizeMode = PictureBoxSizeMode.Normal
                PicBox.Dock = DockStyle.Fill
                PicPan.AutoScroll = False
            Else
                PicBox.Dock = DockStyle.None
                PicBox.SizeMode = PictureBoxSizeMode.AutoSize
                PicPan.AutoScroll = True
            End If
        Else
            ' Disposes the declined image through PicBox, which holds the same object as WrkBmp,
            ' and then clears both references.
            PicBox.Image.Dispose()
            PicBox.Image = Nothing
            Accept.Enabled = False
            WrkBmp = Nothing
        End If

    End Function

End Class
