' Batch-processes a list of image files: each is loaded, optionally scaled, rotated and turned to
' grayscale, then saved under its own base name with the chosen extension. StartStop_Click sets
' the shared PrcAct flag and calls ProcessData, which checks that flag between steps, so a second
' click stops the run before the next file. DoEvents calls during the run let that click be
' handled. The CheckedChanged handlers enable the option controls, and the Load handler calls them
' once so the controls match the starting check states.
Imports System.IO

Public Class ImgProcessor

    ''' <summary>
    ''' True only while ProcessData runs; set and cleared by StartStop_Click and polled by
    ''' ProcessData.
    ''' </summary>
    Dim PrcAct As Boolean                                       'Processing Active Flag
    Dim ObjKey As String = "ImgBatPrc"                          'Help Lookup Key String

    ''' <summary>
    ''' Conversion target choices are usable only while conversion is ticked.
    ''' </summary>
    Private Sub ConApp_CheckedChanged(sender As Object, e As EventArgs) Handles ConApp.CheckedChanged
        If ConApp.Checked = False Then
            ConPNG.Enabled = False
            ConTIF.Enabled = False
            ConBMP.Enabled = False
            ConJPG.Enabled = False
        Else
            ConPNG.Enabled = True
            ConTIF.Enabled = True
            ConBMP.Enabled = True
            ConJPG.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds a same-size copy using weights 0.3 R, 0.59 G, 0.11 B; pure red (255,0,0) gives 76.5,
    ''' which the Integer assignment rounds to even, 76. FromArgb with three values makes every
    ''' result pixel opaque.
    ''' </summary>
    Private Function GrayScale(SrcBmp As Bitmap) As Bitmap

        Dim objColor As Color                                                               'Temp Color Store
        Dim Rslt As New Bitmap(SrcBmp.Width, SrcBmp.Height)                                 'Operational Variables
        Dim NewPix As Integer
        ' The meter counts rows, so it is bumped once after each row.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", SrcBmp.Height)     'Set Up Progress Meter
        For ty As UInteger = 0 To SrcBmp.Height - 1                                         'Read Every Pixel
            For tx As UInteger = 0 To SrcBmp.Width - 1
                objColor = SrcBmp.GetPixel(tx, ty)                                          'Retrieve Current Pixel
                NewPix = objColor.R * 0.3 + objColor.G * 0.59 + objColor.B * 0.11           'Convert To Greyscale
                Rslt.SetPixel(tx, ty, Color.FromArgb(NewPix, NewPix, NewPix))               'Set New Pixel
            Next
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())                                'Bump The Progress Meter
            ' Pumping messages each row keeps the form responsive on large images; a Stop click
            ' here only takes effect in ProcessData's next check.
            SupGenSystem.DoEvents()
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())                                    'Shut Down The Progress Meter
        Return Rslt
    End Function

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)                                'Display The Help File
    End Sub

    ''' <summary>
    ''' The handlers only read check states, so passing Nothing is enough to sync the controls at
    ''' start.
    ''' </summary>
    Private Sub ImgProcessor_Load(sender As Object, e As EventArgs) Handles Me.Load
        SclApp_CheckedChanged(Nothing, Nothing)
        RotApp_CheckedChanged(Nothing, Nothing)
        ConApp_CheckedChanged(Nothing, Nothing)
        SclRel_CheckedChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Appends every chosen file, so picking a file twice lists and processes it twice.
    ''' </summary>
    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
        Dim FilNam As String
        Dim FilSpc As New OpenFileDialog                                                    'Prepare The Open File Dialog
        With FilSpc                                                                         'Establish Various Prameters
            .Filter = "All Supported Formats|*.bmp;*.emf;*.gif;*.ico;*.jpg;*.png;*.tif;*.wmf|" +
                      "Windows Bitmap (*.bmp)|*.bmp|" +
                      "Enhanced Metafile (*.emf)|*.emf|" +
                      "CompuServe Gif (*.gif)|*.gif|" +
                      "Windows Icon (*.ico)|*.ico|" +
                      "Joint Photographic Experts Group (*.jpg)|*.jpg|" +
                      "Portable Network Graphics (*.png)|*.png|" +
                      "Tagged Image File (*.tif)|*.tif|" +
                      "Windows Metafile (*.wmf)|*.wmf"                                      'All Possible Image Formats
            .Title = "Select Image File"
            .Multiselect = True
        End With
        If FilSpc.ShowDialog() = Windows.Forms.DialogResult.OK Then                         'When Files Have Been Selected
            For Each FilNam In FilSpc.FileNames
                PrcLst.Items.Add(FilNam)
            Next
        End If
    End Sub

    Private Sub PrcClr_Click(sender As Object, e As EventArgs) Handles PrcClr.Click
        PrcLst.Items.Clear()                                                                'Empty The List Of Selected Files
    End Sub

    ''' <summary>
    ''' Runs the whole batch on the UI thread, with DoEvents between steps. Per file, the order is:
    ''' name the output, update progress, back up, load, scale, rotate, grayscale, save.
    ''' </summary>
    Private Sub ProcessData()
        Dim NewFil As String = ""
        Dim ProMsg As Short
        Dim NewWid As Integer
        Dim NewHgt As Integer

        'Process Each File
        Me.Cursor = Cursors.WaitCursor                                                      'Change The Mouse Cursor To An Hour Glass
        For tx = 0 To PrcLst.Items.Count - 1
            ' The loop bound is fixed at entry, so this also stops the run if the list was cleared
            ' during a DoEvents.
            If PrcAct = False OrElse tx >= PrcLst.Items.Count Then GoTo Terminate          'Check For User Abort Before Processing Each File
            PrcLst.SetSelected(tx, True)
            Dim ImgLoc = CStr(PrcLst.Items(tx))                                             'Name Of The File Being Processed
            ' Keeps folder and name but drops the extension, e.g. C:\a\pic.gif becomes C:\a\pic.
            Dim ImgBas = Path.GetDirectoryName(ImgLoc) + "\" + Path.GetFileNameWithoutExtension(ImgLoc) 'Retrieve Just The File Name With No Path Or Extension
            If ConApp.Checked = True Then                                                   'Determine The Name Of The Converted File
                ' The first ticked format wins, in the order PNG, TIF, BMP, JPG.
                If ConPNG.Checked = True Then
                    NewFil = ImgBas + ".png"
                ElseIf ConTIF.Checked = True Then
                    NewFil = ImgBas + ".tif"
                ElseIf ConBMP.Checked = True Then
                    NewFil = ImgBas + ".bmp"
                ElseIf ConJPG.Checked = True Then
                    NewFil = ImgBas + ".jpg"
                End If
            Else
                ' Without conversion, the output path is the input path, so the source is
                ' overwritten.
                NewFil = ImgLoc                                                             'No Extension Conversion So Use The Name As Is
            End If

            'Process The Progress Meter
            ProMsg = Int(tx / PrcLst.Items.Count * 100)
            ProLbl.Text = ProMsg.ToString + "%"
            ProBar.Value = ProMsg
            SupGenSystem.DoEvents()

            'Backup The File If Requested And Necessary
            If BakImg.Checked = True Then
                ' A backup is made only when the output would replace the input, compared without
                ' case, e.g. pic.PNG converted to PNG.
                If ImgLoc.ToUpper = NewFil.ToUpper Then
                    Dim BakFil As String                                                    'Overwriting File With Clone And Backup Requested
                    ' The extension is replaced by .bak, so pic.png and pic.jpg in one folder
                    ' share pic.bak.
                    BakFil = Path.GetDirectoryName(ImgLoc) + "\" + Path.GetFileNameWithoutExtension(ImgLoc) + ".bak"
                    ' File.Copy without overwrite throws if the target exists, so any old backup
                    ' is removed first.
                    File.Delete(BakFil)
                    File.Copy(ImgLoc, BakFil)
                    SupGenSystem.DoEvents()
                End If
            End If

            'Process The Data
            If PrcAct = False Then GoTo Terminate                                           'Check For Abort
            ' The image is copied into a new Bitmap before the stream closes. This frees the file
            ' so it can be saved back to the same path.
            Dim fs As FileStream = New FileStream(ImgLoc, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim SrcImg As Bitmap = Nothing
            Try
                Using LodImg As Image = Image.FromStream(fs)
                    SrcImg = New Bitmap(LodImg)
                End Using
            Finally
                fs.Close()
                fs.Dispose()
            End Try
            ' The clone is the output when no scaling or rotation applies.
            Dim DstImg As Bitmap = CType(SrcImg.Clone(), Bitmap)
            If SclApp.Checked = True Then
                If SclRel.Checked = True Then
                    ' Relative mode multiplies both sides, e.g. 0.5 on 800×600 gives 400×300.
                    NewWid = CInt(SrcImg.Width * CDbl(SclVal.Text))
                    NewHgt = CInt(SrcImg.Height * CDbl(SclVal.Text))
                Else
                    NewWid = CInt(SclWid.Text)
                    NewHgt = CInt(SclHgt.Text)
                End If
                ' A new canvas is drawn only when the size actually changes.
                If NewWid <> SrcImg.Width Or NewHgt <> SrcImg.Height Then
                    DstImg.Dispose()
                    DstImg = New Bitmap(NewWid, NewHgt)
                    Dim objGraphics As Graphics = Graphics.FromImage(DstImg)
                    objGraphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                    objGraphics.DrawImage(SrcImg, New Rectangle(0, 0, DstImg.Width, DstImg.Height),
                      0, 0, SrcImg.Width, SrcImg.Height, GraphicsUnit.Pixel)
                    objGraphics.Dispose()
                End If
            End If
            SrcImg.Dispose()
            If RotApp.Checked = True Then                                                   'Handle Image Rotation
                ' Math.Cos and Math.Sin take radians, so the value is used as radians.
                Dim NewAng As Double = CDbl(RotVal.Text)
                If NewAng <> 0.0 Then                                                       'Check For Erroneous Data
                    ' The canvas keeps the old size, so corners rotated outside it are clipped.
                    Dim RotPth As New Bitmap(DstImg.Width, DstImg.Height)                   'Receives The Rotated Image
                    Dim OrgPnt As New Point(CInt(DstImg.Width / 2), CInt(DstImg.Height / 2))'Set Image Center As Rotate Point
                    ' DrawImage with three points maps upper-left, upper-right and lower-left.
                    ' Each corner is rotated about the center and shifted back. For 200×100 at
                    ' π/2, (-100,-50) becomes (-50,100), then (50,150).
                    Dim PntLUC As Point = RotatePoint(New Point(CInt(-DstImg.Width / 2), CInt(-DstImg.Height / 2)), NewAng)'Left Upper New
                    Dim PntRUC As Point = RotatePoint(New Point(CInt(DstImg.Width / 2), CInt(-DstImg.Height / 2)), NewAng) 'Right Upper New
                    Dim PntLLC As Point = RotatePoint(New Point(CInt(-DstImg.Width / 2), CInt(DstImg.Height / 2)), NewAng)'Left Lower New
                    Dim RotPnt() As Point = {PntLUC + OrgPnt, PntRUC + OrgPnt, PntLLC + OrgPnt}
                    Dim NewImg As Graphics = Graphics.FromImage(RotPth)
                    NewImg.DrawImage(DstImg, RotPnt)
                    NewImg.Dispose()
                    DstImg.Dispose()
                    DstImg = RotPth
                End If
            End If
            ' Grayscale runs last, on the scaled and rotated result.
            If GraScl.Checked = True Then
                Dim GryImg As Bitmap = GrayScale(DstImg)
                DstImg.Dispose()
                DstImg = GryImg
            End If

            ' The extension selects the encoder; any other extension, such as an unconverted .gif,
            ' is not saved.
            Select Case Path.GetExtension(NewFil).ToUpper
                Case ".PNG"
                    DstImg.Save(NewFil, System.Drawing.Imaging.ImageFormat.Png)
                Case ".TIF"
                    DstImg.Save(NewFil, System.Drawing.Imaging.ImageFormat.Tiff)
                Case ".BMP"
                    DstImg.Save(NewFil, System.Drawing.Imaging.ImageFormat.Bmp)
                Case ".JPG"
                    DstImg.Save(NewFil, System.Drawing.Imaging.ImageFormat.Jpeg)
            End Select
            DstImg.Dispose()
        Next
        ' Reached only when every file finishes; an abort jumps past it to Terminate.
        ProLbl.Text = "100%"
        ProBar.Value = 100
        Me.Cursor = Cursors.Default
' The abort path still restores the cursor.
Terminate:
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The angle box is disabled and shaded like the form when rotation is off.
    ''' </summary>
    Private Sub RotApp_CheckedChanged(sender As Object, e As EventArgs) Handles RotApp.CheckedChanged
        If RotApp.Checked = False Then
            RotLbl.Enabled = False
            RotVal.Enabled = False
            RotVal.BackColor = Me.BackColor
        Else
            RotVal.Enabled = True
            RotLbl.Enabled = True
            RotVal.BackColor = Color.Wheat
        End If
    End Sub
    ''' <summary>
    ''' Applies the 2D rotation matrix about the origin.
    ''' </summary>
    Private Function RotatePoint(p As Point, NewAng As Double) As Point
        Dim xx As Integer = CInt(p.X * Math.Cos(NewAng) + p.Y * Math.Sin(NewAng))
        Dim yy As Integer = CInt(-p.X * Math.Sin(NewAng) + p.Y * Math.Cos(NewAng))
        RotatePoint = New Point(xx, yy)
    End Function

    ''' <summary>
    ''' Switches every scale input and label together, whitening the boxes when enabled.
    ''' </summary>
    Private Sub SclApp_CheckedChanged(sender As Object, e As EventArgs) Handles SclApp.CheckedChanged
        If SclApp.Checked = False Then
            SclRel.Enabled = False
            SclVal.Enabled = False
            SclVal.BackColor = Me.BackColor
            SclAbs.Enabled = False
            SclHgt.Enabled = False
            SclHgt.BackColor = Me.BackColor
            SclWid.Enabled = False
            SclWid.BackColor = Me.BackColor
            ScaleLabelHgt.Enabled = False
            ScaleLabelWid.Enabled = False
        Else
            SclRel.Enabled = True
            SclVal.Enabled = True
            SclVal.BackColor = Color.White
            SclAbs.Enabled = True
            SclHgt.Enabled = True
            SclHgt.BackColor = Color.White
            SclWid.Enabled = True
            SclWid.BackColor = Color.White
            ScaleLabelHgt.Enabled = True
            ScaleLabelWid.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The first click runs the batch in this call. A second click, handled during a DoEvents,
    ''' comes back here and clears PrcAct. The run then stops at its next check.
    ''' </summary>
    Private Sub StartStop_Click(sender As Object, e As EventArgs) Handles StartStop.Click
        If PrcAct = False Then
            ' Requires at least one operation to be ticked.
            If SclApp.Checked = True Or
               RotApp.Checked = True Or
               ConApp.Checked = True Or
               GraScl.Checked = True Then
                StartStop.Text = "Stop"
                PrcAct = True
                ProcessData()
                StartStop.Text = "Start"
                PrcAct = False
            Else
                MsgBox("Nothing To Do!", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            PrcAct = False                                                                  'Terminate On Next Iteration
            StartStop.Text = "Start"
        End If
    End Sub

    ''' <summary>
    ''' Relative mode uses the factor box; absolute mode uses the width and height boxes.
    ''' </summary>
    Private Sub SclRel_CheckedChanged(sender As Object, e As EventArgs) Handles SclRel.CheckedChanged
        SclVal.Enabled = SclRel.Checked
        SclHgt.Enabled = Not SclRel.Checked
        SclWid.Enabled = Not SclRel.Checked
    End Sub

    ''' <summary>
    ''' Mirrors SclRel_CheckedChanged for absolute mode.
    ''' </summary>
    Private Sub SclAbs_CheckedChanged(sender As Object, e As EventArgs) Handles SclAbs.CheckedChanged
        SclVal.Enabled = Not SclAbs.Checked
        SclHgt.Enabled = SclAbs.Checked
        SclWid.Enabled = SclAbs.Checked
    End Sub

End Class
