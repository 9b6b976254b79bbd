' Turns a raster image from a file or the clipboard into a named AutoCAD block, with a unit square
' for each pixel that is not background. ViewLoad and ViewClip fill WrkBmp and the preview, and
' ViewPrep decides whether to keep it and enable Accept. Accept_Click then builds the block inside
' one transaction, placing either scaled references to a shared anonymous unit-square block or
' separate solids, according to OptMth. WrkBmp is shared by every handler, and Accept does nothing
' while it is Nothing. Settings are read from the registry on Load and written back on
' FormClosing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Drawing.Imaging
Public Class ImgBindSng
    ''' <summary>
    ''' Stored in the Comments of the anonymous unit-square block, so later runs find and reuse that
    ''' block instead of adding another one.
    ''' </summary>
    Const SolSig As String = "ToolPac ImageBind Pixel" 'Define Anonymous Block Signature

#Region "ImgBindSng Variables"
    ''' <summary>
    ''' Set by ViewLoad or ViewClip, set to Nothing by ViewPrep when the user declines a large
    ''' image, and disposed on closing; it is also the image PicBox shows.
    ''' </summary>
    Dim WrkBmp As Bitmap 'Define Working Bitmap
    Dim CurPos As Point 'Define Point For Current Cursor Position
    ''' <summary>
    ''' Used as the registry subkey under ToolPac and as the help topic key.
    ''' </summary>
    Dim ObjKey As String
    Public BlkNam As String 'Block Name
    Public InsBlk As Boolean 'Insert Block Bit
#End Region

#Region "ImgBindSng Browse Events"
    ''' <summary>
    ''' Builds the block named in BlkFld inside one transaction, and closes the form only if a new
    ''' block was actually created.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If Not (WrkBmp Is Nothing) Then 'If Work Bitmap
            Dim AcadDb As Database = HostApplicationServices.WorkingDatabase 'Point to Working Drawing Datababse
            Dim DwgNeedsReg As Boolean = False
            Using Trans As Transaction = AcadDb.TransactionManager.StartTransaction()
                Dim ObjBloTab As BlockTable
                ObjBloTab = Trans.GetObject(AcadDb.BlockTableId, OpenMode.ForWrite) 'Get Master Block Table

                ' If the name is taken, nothing is built, the transaction still commits, and
                ' DwgNeedsReg stays False so the form stays open.
                If Not (ObjBloTab.Has(BlkFld.Text)) Then 'Create BTR Only if One of This Name Does Not Exist
                    Dim SigObjId As ObjectId = ObjectId.Null
                    ' Looks for an anonymous block carrying SolSig, so every image block in the
                    ' drawing references the same unit square.
                    For Each BloTabRecObjId In ObjBloTab
                        Dim ObjBloTabRec As BlockTableRecord = Trans.GetObject(BloTabRecObjId, OpenMode.ForRead)
                        If (ObjBloTabRec.IsAnonymous) AndAlso (ObjBloTabRec.Comments = SolSig) Then
                            SigObjId = ObjBloTabRec.ObjectId
                            Exit For
                        End If
                    Next
                    If SigObjId = ObjectId.Null Then
                        Using BlkSig As New BlockTableRecord()
                            ' Naming a record "*U" makes AutoCAD create it as an anonymous block
                            ' with a generated name.
                            BlkSig.Name = "*U"
                            BlkSig.Comments = SolSig
                            ObjBloTab.Add(BlkSig)
                            Trans.AddNewlyCreatedDBObject(BlkSig, True)
                            SigObjId = BlkSig.ObjectId 'Record BTR Anon Signature into Master BT
                            Dim PntA As New Point3d(0, 0, 0)
                            Dim PntB As New Point3d(1, 0, 0)
                            Dim PntC As New Point3d(0, -1, 0)
                            Dim PntD As New Point3d(1, -1, 0)
                            ' Solid vertices are given as corner, corner, opposite corner,
                            ' opposite corner, so these four points fill a 1x1 square that runs
                            ' right and down from the origin. Color index 0 is ByBlock, so each
                            ' reference's own color shows.
                            Dim NewSol As New Solid(PntA, PntB, PntC, PntD)
                            NewSol.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 0)
                            BlkSig.AppendEntity(NewSol)
                            Trans.AddNewlyCreatedDBObject(NewSol, True)
                        End Using
                    End If

                    Dim TimeBefore As Date = Now
                    Dim ObjBuckets As UInteger = 0
                    ' Throws if the text is not a whole number from 0 to 255; the combo only
                    ' offers 0 to 128.
                    Dim WrkColTol As Byte = CByte(ColTol.Text)

                    Using ObjBloTabRec As New BlockTableRecord()
                        ObjBloTabRec.Name = BlkFld.Text
                        ObjBloTab.Add(ObjBloTabRec)
                        Trans.AddNewlyCreatedDBObject(ObjBloTabRec, True)

                        ProgressInit(ActEdt, "Building Block: ", WrkBmp.Height)
                        ' The merge below paints pixels white, so it works on a copy and leaves
                        ' WrkBmp and the preview unchanged.
                        Dim ObjBmp As New Bitmap(WrkBmp)
                        For IY As Integer = 0 To ObjBmp.Height - 1
                            For IX As Integer = 0 To ObjBmp.Width - 1
                                ' Fully transparent pixels are painted white, so they count as
                                ' background in the pass below.
                                If ObjBmp.GetPixel(IX, IY).A = 0 Then ObjBmp.SetPixel(IX, IY, Color.White)
                            Next
                        Next

                        For IY As Integer = 0 To ObjBmp.Height - 1
                            For IX As Integer = 0 To ObjBmp.Width - 1
                                Dim ObjColor As Color = ObjBmp.GetPixel(IX, IY)
                                ' Skips pixels that IsSimilar judges to be within WrkColTol of
                                ' white; merged pixels were painted exactly white, so they are
                                ' skipped too.
                                If Not SupExtColorSys.IsSimilar(ObjColor, Color.White, WrkColTol) Then
                                    Dim ItmHt As Integer = 1
                                    Dim ItmWd As Integer = 1
                                    ' Method 0 merges runs of exactly the same color into
                                    ' rectangles, so one scaled reference stands for many pixels.
                                    If OptMth.SelectedIndex = 0 Then
                                        ' Grows the run to the right and paints each matched pixel
                                        ' white. For example, red at x = 3 to 6 gives ItmWd = 4
                                        ' and whitens x = 4 to 6.
                                        If (IX < ObjBmp.Width - 1) AndAlso (ObjBmp.GetPixel(IX + 1, IY) = ObjColor) Then
                                            For F As Integer = IX + 1 To ObjBmp.Width - 1
                                                If Not ((ObjBmp.GetPixel(F, IY) = ObjColor)) Then Exit For
                                                'Set Encountered Pixels to Background Color
                                                ObjBmp.SetPixel(F, IY, Color.White)
                                                ItmWd += 1
                                            Next
                                        End If
                                        ' Grows the rectangle downward only for runs wider than
                                        ' one pixel. Each lower row must match across the full
                                        ' width; for example, red at x = 3 to 6 on rows 0 to 2 but
                                        ' only x = 3 to 5 on row 3 gives ItmHt = 3.
                                        If ItmWd > 1 AndAlso IY < ObjBmp.Height - 1 Then
                                            For F As Integer = IY + 1 To ObjBmp.Height - 1
                                                Dim ChkCnt As Integer = 0
                                                For Q As Integer = IX To IX + ItmWd - 1
                                                    ' ChkCnt counts only the matching run from the left,
                                                    ' so one mismatch makes it smaller than ItmWd and
                                                    ' stops the growth.
                                                    If Not ((ObjBmp.GetPixel(Q, F) = ObjColor)) Then Exit For
                                                    ChkCnt += 1
                                                Next
                                                If ChkCnt <> ItmWd Then Exit For
                                                For Q As Integer = IX To IX + ItmWd - 1
                                                    ObjBmp.SetPixel(Q, F, Color.White)
                                                Next
                                                ItmHt += 1
                                            Next
                                        End If
                                    End If

                                    'Block Insert or Solid Entity Creation
                                    If OptMth.SelectedIndex < 2 Then
                                        ' Y is negated because image rows grow downward. The unit
                                        ' square extends right and down from the insertion point,
                                        ' so a scale of ItmWd by ItmHt covers exactly the merged
                                        ' pixels. Method 1 never merges, so its scale stays 1 by
                                        ' 1.
                                        Dim BtrLoc As New Point3d(IX, -IY, 0)
                                        Using ObjBtrRef As New BlockReference(BtrLoc, SigObjId)
                                            ObjBtrRef.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(ObjColor.R, ObjColor.G, ObjColor.B)
                                            ObjBtrRef.ScaleFactors = New Scale3d(ItmWd, ItmHt, 1)
                                            ObjBloTabRec.AppendEntity(ObjBtrRef)
                                            Trans.AddNewlyCreatedDBObject(ObjBtrRef, True)
                                            ' Counts the entities created, for the completion
                                            ' message.
                                            ObjBuckets += 1
                                        End Using
                                    Else
                                        ' Method 2 and higher creates one colored solid per pixel,
                                        ' with no merging and no shared block.
                                        Dim PntA As New Point3d(IX + 0, (-IY) + 0, 0)
                                        Dim PntB As New Point3d(IX + 1, (-IY) + 0, 0)
                                        Dim PntC As New Point3d(IX + 0, (-IY) - 1, 0)
                                        Dim PntD As New Point3d(IX + 1, (-IY) - 1, 0)
                                        Dim NewSol As New Solid(PntA, PntB, PntC, PntD)
                                        NewSol.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(ObjColor.R, ObjColor.G, ObjColor.B)
                                        ObjBloTabRec.AppendEntity(NewSol)
                                        Trans.AddNewlyCreatedDBObject(NewSol, True)
                                        ObjBuckets += 1
                                    End If
                                End If
                            Next
                            ' Advances once per row, matching the progress range set to the bitmap
                            ' height.
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)
                        ObjBmp.Dispose()
                        ' Set only after the whole bitmap has been processed, so a build that
                        ' throws never closes the form.
                        DwgNeedsReg = True
                    End Using

                    'Display Time and Objects Created on Command Line
                    Dim TimeElapsed As TimeSpan = Now.Subtract(TimeBefore)
                    ' Elapsed time covers the pixel passes but not the commit below.
                    Dim TimeStr As String = "Block Complete: " & ObjBuckets.ToString() & " Objects " & "in " & TimeElapsed.TotalSeconds().ToString("0.00") & " Seconds " & vbLf
                    Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(TimeStr)
                Else
                    MsgBox("Block Name Already Exists!")
                End If
                ' The commit runs on both branches, including the one where the name already
                ' existed.
                EchoString(ActEdt, "DS> Committing Transaction ... ", False)
                DoEvents()
                Trans.Commit()
                EchoString(ActEdt, "DS> Committing Transaction ... Done.", True)
                DoEvents()
            End Using

            If DwgNeedsReg Then Close()
        End If
    End Sub
    Private Sub BlkFld_TextChanged(sender As Object, e As EventArgs) Handles BlkFld.TextChanged
        ' Keeps BlkNam in step with each edit of the block name field.
        BlkNam = BlkFld.Text
    End Sub
    Private Sub ImgOpn_Click(sender As Object, e As EventArgs) Handles ImgOpn.Click
        Using OpnImg As New OpenFileDialog()
            OpnImg.Filter = ImageFilters()
            OpnImg.Title = "Select Image File"
            If OpnImg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ViewLoad(OpnImg.FileName)
            End If
        End Using
    End Sub
    Private Sub ImgPst_Click(sender As Object, e As EventArgs) Handles ImgPst.Click
        ViewClip()
    End Sub

    Private Sub InsTog_Click(sender As Object, e As EventArgs) Handles InsTog.Click
        ' Keeps InsBlk in step with the toggle; Load calls this after restoring the saved state.
        InsBlk = InsTog.Checked
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the tolerance, insert toggle and method under the ToolPac key for the next Load.
        RegPutValue("ToolPac", ObjKey, "ColTol", ColTol.Text)
        RegPutValue("ToolPac", ObjKey, "InsTog", InsTog.Checked)
        RegPutValue("ToolPac", ObjKey, "OptMth", OptMth.SelectedIndex)
        ' WrkBmp is the same object PicBox shows, so disposing it here also releases the preview
        ' image.
        If WrkBmp IsNot Nothing Then WrkBmp.Dispose()
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        PicBox.Width = 0
        PicBox.Height = 0
        ' Offers tolerances 0 to 128 inclusive, which is 129 entries.
        For F As Integer = 0 To 128
            ColTol.Items.Add(F)
        Next
        ColTol.Text = CStr(RegGetValue("ToolPac", ObjKey, "ColTol", "0"))
        InsTog.Checked = CBool(RegGetValue("ToolPac", ObjKey, "InsTog", True))
        OptMth.SelectedIndex = CInt(RegGetValue("ToolPac", ObjKey, "OptMth", 0))

        InsTog_Click(Nothing, Nothing)
    End Sub
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Loads an image from the clipboard when the form first appears, if the clipboard holds
        ' one.
        ViewClip()
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Estimates the output size from WrkBmp as it stands, without the transparent-to-white pass or
    ''' any merging, so method 0 may create fewer objects than reported.
    ''' </summary>
    Private Sub TbrInf_Click(sender As Object, e As System.EventArgs) Handles TbrInf.Click
        If WrkBmp IsNot Nothing Then
            Dim PixPrd As UInteger = 0
            Dim PercAls As Single
            Dim PicNmb As UInteger
            Dim WrkColTol As Byte = CByte(ColTol.Text)
            ProgressInit(ActEdt, "Evaluating: ", WrkBmp.Height)
            For IY As Integer = 0 To WrkBmp.Height - 1
                For IX As Integer = 0 To WrkBmp.Width - 1
                    If Not SupExtColorSys.IsSimilar(WrkBmp.GetPixel(IX, IY), Color.White, WrkColTol) Then PixPrd += 1
                Next
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
            PicNmb = CUInt(WrkBmp.Width * WrkBmp.Height)
            ' Gives a percentage of all pixels; for example, 500 of 2000 shows 25.0%.
            PercAls = CDbl((PixPrd / PicNmb) * 100)
            MsgBox(PixPrd.ToString() & " of " & PicNmb.ToString() & " pixels would be created, or " & PercAls.ToString("0.0") & "%", MsgBoxStyle.Information, "Optimization")
        End If
    End Sub
#End Region

#Region "ImgBindSng View Controls"
    'Load Specific Image
    Private Sub ViewLoad(ByVal FilNam As String)
        Me.Cursor = Cursors.WaitCursor
        DoEvents()
        ' Disposing the old preview also disposes the old WrkBmp, since both are the same object.
        If PicBox.Image IsNot Nothing Then PicBox.Image.Dispose() : PicBox.Image = Nothing
        ' The image is copied into a new Bitmap before the stream is closed, so WrkBmp does not
        ' depend on the open file. ReadWrite sharing lets a file that another program holds open
        ' still be read.
        Dim ImgStrm As New System.IO.FileStream(FilNam, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        Try
            Using SrcImg As Image = Bitmap.FromStream(ImgStrm)
                WrkBmp = New Bitmap(SrcImg)
            End Using
        Catch
            Me.Cursor = Cursors.Default
            ' The wait cursor is reset before the load error is passed on to the caller.
            Throw
        Finally
            ImgStrm.Close()
        End Try
        ' Uses the file name without extension as the default block name.
        BlkFld.Text = IO.Path.GetFileNameWithoutExtension(FilNam)
        PicBox.Image = WrkBmp
        ViewPrep()
        Me.Cursor = Cursors.Default
        DoEvents()
        ' ViewPrep's result is not read here, but if the user declines it sets WrkBmp to Nothing,
        ' so Accept ends up disabled either way.
        Accept.Enabled = (WrkBmp IsNot Nothing)
    End Sub

    'Load Clipboard Image
    Private Sub ViewClip()
        ' Does nothing, and keeps any current image, when the clipboard has no image.
        If My.Computer.Clipboard.ContainsImage Then
            Me.Cursor = Cursors.WaitCursor
            DoEvents()

            'Load Bitmap and Assign As Viewing Image
            If PicBox.Image IsNot Nothing Then PicBox.Image.Dispose() : PicBox.Image = Nothing
            WrkBmp = CType(My.Computer.Clipboard.GetImage, Bitmap)
            ' A generated date-time key gives each clipboard import its own default block name.
            BlkFld.Text = "CLIP" & SupExtDateTime.DateTimeKey(Nothing)
            PicBox.Image = WrkBmp
            Accept.Enabled = ViewPrep()

            Me.Cursor = Cursors.Default
            DoEvents()
        End If
    End Sub

    'Prepare WrkBmp for Display
    Private Function ViewPrep() As Boolean
        Dim OptChk As Boolean = True
        ' 62500 pixels is 250 by 250; for example, a 300 by 300 image (90000 pixels) triggers the
        ' warning.
        If WrkBmp.Width * WrkBmp.Height > 62500 Then
            Dim AlrRep As MsgBoxResult = CType(MsgBox("Large Image Detected!" & vbCrLf & vbCrLf & _
                                            "Continuing could cause AutoCAD to hang," & vbCrLf & _
                                            "possibly leading to drawing data loss!" & vbCrLf & vbCrLf & _
                                            "It is recommended you process this file" & vbCrLf & _
                                            "in a new session with an empty drawing." & vbCrLf & vbCrLf & _
                                            "Do you want to continue?", MsgBoxStyle.YesNo, Text), MsgBoxResult)
            If AlrRep = MsgBoxResult.No Then OptChk = False
        End If

        'Fill Dimensions Field on Tool Strip
        If OptChk Then
            DimLab.Text = WrkBmp.Width.ToString & "x" & WrkBmp.Height.ToString & "=" & Format(WrkBmp.Height * WrkBmp.Width, "")
            ' An image that fits fills the panel without scrolling. A larger one is shown at full
            ' size, and the panel scrolls.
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
            ' Declining drops the image completely, so Accept and TbrInf have nothing left to work
            ' on.
            PicBox.Image.Dispose()
            PicBox.Image = Nothing
            Accept.Enabled = False
            WrkBmp = Nothing
        End If
        Return OptChk

    End Function
#End Region
   
End Class
