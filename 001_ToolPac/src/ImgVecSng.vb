' Vectorizes a raster image by running an external tracer on it and inserting the traced result
' into the drawing as a block. Accept writes the current settings to a temporary parameter file
' through ParamSave, runs imagvect.exe with the image, output and parameter paths, then reads the
' vector file back. It draws the vectors into a block named by BlockAddAnonX and inserts that
' block in Model space at the typed point, scale and rotation. ParamLoad and ParamSave share one
' fixed line order, so settings files saved from the form load back into the same controls, and a
' default settings file is applied when the form loads.
Imports System.IO

Public Class ImgVecSng
    Private ObjKey As String = "ImgVecSng"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        Me.Cursor = Cursors.WaitCursor

        Dim TmpDir, ImgFil, VctFil, PrmFil As String
        ImgFil = FilTxt.Text
        TmpDir = My.Computer.FileSystem.SpecialDirectories.Temp
        VctFil = TmpDir & "/tempvect.tmp"
        PrmFil = TmpDir & "/tempdata.tmp"
        ' Removes numbered output files _0 to _9 left by earlier runs in the temp folder;
        ' File.Delete does not fail when a file is already missing.
        For Idx As Short = 0 To 9
            File.Delete(TmpDir & "/tempvect" & "_" & Idx.ToString & ".tmp")
        Next

        ' The settings must be on disk before the tracer starts, since it receives them only as
        ' the path PrmFil.
        ParamSave(PrmFil)

        Dim vect As New Process
        With vect
            .StartInfo.UseShellExecute = False
            .StartInfo.RedirectStandardOutput = True
            .StartInfo.CreateNoWindow = True
            ' Each path is wrapped in double quotes so a space inside a path does not split it
            ' into separate arguments.
            .StartInfo.Arguments = ImgFil.InQuotes("""") + " " + VctFil.InQuotes("""") + " " + PrmFil.InQuotes("""")
            .StartInfo.FileName = "imagvect.exe"
            .Start()
            ' The tracer's output is read through to the end so its writes never stall.
            .StandardOutput.ReadToEnd()
            .WaitForExit()
        End With

        Me.Cursor = Cursors.Default

        ' Nothing is inserted when the tracer wrote no output file, but the temp files are still
        ' deleted and the form still closes.
        If File.Exists(VctFil) Then
            Dim VctDat As List(Of Object) = ReadVectFile(VctFil)
            Dim VbkNam As String = BlockAddAnonX()
            DbDrawObjects(ActDbs(), VbkNam, VctDat, "DSMW_XDATA")
            Dim VinsDat As New DsInsertX
            With VinsDat
                .BlkNam = VbkNam
                .InsPnt = XYZ2PNT(CDbl(InsHor.Text), CDbl(InsVer.Text), 0)
                ' One scale field feeds all three axes, so the block is always scaled uniformly;
                ' CDbl throws if any insertion field holds non-numeric text.
                .Scale = XYZ2PNT(CDbl(InsScl.Text), CDbl(InsScl.Text), CDbl(InsScl.Text))
                .Rotate = CDbl(InsRot.Text)
            End With
            Dim VinsId As Int64 = InsertAddX("Model", VinsDat, Nothing)
        End If

        File.Delete(VctFil)
        File.Delete(PrmFil)

        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FilLod_Click(sender As Object, e As EventArgs) Handles FilLod.Click

        Dim ImgDlg As New OpenFileDialog
        ImgDlg.Filter = "All Supported Formats|*.bmp;*.emf;*.gif;*.ico;*.jpg;*.png;*.tif;*.wmf|Windows Bitmap (*.bmp)|*.bmp|Enhanced Metafile (*.emf)|*.emf|CompuServe Gif (*.gif)|*.gif|Windows Icon (*.ico)|*.ico|Joint Photographic Experts Group (*.jpg)|*.jpg|Portable Network Graphics (*.png)|*.png|Tagged Image File (*.tif)|*.tif|Windows Metafile (*.wmf)|*.wmf"
        ImgDlg.Title = "Select Image File"

        If ImgDlg.ShowDialog() = DialogResult.OK Then
            FilTxt.Text = ImgDlg.FileName
            ' The previous preview image is disposed before the new one is loaded, releasing the
            ' file that Image.FromFile holds open.
            If PreImg.Image IsNot Nothing Then
                PreImg.Image.Dispose()
                PreImg.Image = Nothing
            End If
            PreImg.Image = Image.FromFile(FilTxt.Text)
            DoEvents()
        End If

    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click

        ShowHelp(ActEdt(), ObjKey)

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' These defaults apply only when default.tvs is absent or leaves these fields unchanged,
        ' because ParamLoad runs after them and overwrites them.
        StrVal.Text = "1.0"
        FilPat.SelectedIndex = 0

        Dim FilNam As String = My.Application.Info.DirectoryPath + "/Data/default.tvs"

        If File.Exists(FilNam) Then
            ParamLoad(FilNam)
        End If

    End Sub

    ''' <summary>
    ''' Skips the two header lines and then reads the fields in exactly the order ParamSave writes
    ''' them. A leading 1 checks TypCen and any other number checks TypOut. CInt and CBool throw if
    ''' a line is missing or malformed.
    ''' </summary>
    Private Sub ParamLoad(FilNam As String)
        If File.Exists(FilNam) Then
            Using SetRdr As New StreamReader(FilNam)
                Dim ParHdr As String
                ParHdr = SetRdr.ReadLine()
                ParHdr = SetRdr.ReadLine()
                If CInt(SetRdr.ReadLine()) = 1 Then
                    TypCen.Checked = True
                Else
                    TypOut.Checked = True
                End If
                StrVal.Text = SetRdr.ReadLine()
                DetCrv.Checked = CBool(SetRdr.ReadLine())
                ConAdj.Checked = CBool(SetRdr.ReadLine())
                ConDis.Text = SetRdr.ReadLine()
                ShtDel.Checked = CBool(SetRdr.ReadLine())
                ShtLen.Text = SetRdr.ReadLine()
                FilTog.Checked = CBool(SetRdr.ReadLine())
                FilPat.SelectedIndex = CInt(SetRdr.ReadLine())
                FilScl.Text = SetRdr.ReadLine()
                SetRdr.Close()
            End Using
        End If
    End Sub

    Private Sub ParamSave(FilNam As String)
        Using SetWrt As New StreamWriter(FilNam)
            SetWrt.WriteLine("Vectorize")
            SetWrt.WriteLine("1.0")
            ' Writes "1" or "0" for ParamLoad's CInt, while the CStr calls below write "True" or
            ' "False", which CBool reads back.
            SetWrt.WriteLine(IIf(TypCen.Checked, "1", "0"))
            SetWrt.WriteLine(StrVal.Text)
            SetWrt.WriteLine(CStr(DetCrv.Checked))
            SetWrt.WriteLine(CStr(ConAdj.Checked))
            SetWrt.WriteLine(ConDis.Text)
            SetWrt.WriteLine(CStr(ShtDel.Checked))
            SetWrt.WriteLine(ShtLen.Text)
            SetWrt.WriteLine(CStr(FilTog.Checked))
            ' The list index is stored as a number, so a file saved with an index the list no
            ' longer has fails when ParamLoad restores it.
            SetWrt.WriteLine(CStr(FilPat.SelectedIndex))
            SetWrt.WriteLine(FilScl.Text)
            SetWrt.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Together with TypOut's handler, this keeps only the frame for the chosen type enabled.
    ''' </summary>
    Private Sub TypCen_CheckedChanged(sender As Object, e As EventArgs) Handles TypCen.CheckedChanged
        CenFrm.Enabled = True
        OutFrm.Enabled = False
    End Sub

    Private Sub TypOut_CheckedChanged(sender As Object, e As EventArgs) Handles TypOut.CheckedChanged
        CenFrm.Enabled = False
        OutFrm.Enabled = True
    End Sub

    Private Sub SetLod_Click(sender As Object, e As EventArgs) Handles SetLod.Click
        Dim LodSetDlg As New OpenFileDialog
        LodSetDlg.Filter = "ToolPac Vectorize Settings (*.tvs)|*.tvs"
        LodSetDlg.Title = "Select Settings File"
        LodSetDlg.InitialDirectory = My.Application.Info.DirectoryPath + "/Data"
        LodSetDlg.RestoreDirectory = True
        If LodSetDlg.ShowDialog() = DialogResult.OK Then
            ParamLoad(LodSetDlg.FileName)
        End If
    End Sub

    Private Sub SetSav_Click(sender As Object, e As EventArgs) Handles SetSav.Click
        Dim SavSetDlg As New SaveFileDialog
        SavSetDlg.Filter = "ToolPac Vectorize Settings (*.tvs)|*.tvs"
        SavSetDlg.Title = "Designate Settings File"
        SavSetDlg.InitialDirectory = My.Application.Info.DirectoryPath + "/Data"
        SavSetDlg.RestoreDirectory = True
        If SavSetDlg.ShowDialog() = DialogResult.OK Then
            ParamSave(SavSetDlg.FileName)
        End If
    End Sub

    Private Sub InsPik_Click(sender As Object, e As EventArgs) Handles InsPik.Click
        ' The form is hidden while a point is picked in the drawing and is shown again whether or
        ' not the pick succeeds.
        Me.Hide()
        Dim ptHor, ptVer As PointXYZ
        If PmtGetPoint("DS> Pick Insertion Point: ", ptVer, ptHor, False, False) Then
            InsHor.Text = ptHor.X.ToString.Trim
            InsVer.Text = ptHor.Y.ToString.Trim
        End If
        Me.Show()
    End Sub

End Class
