''' <summary>
''' Fills the drawing-details form from one drawing file path with a preview image, version, size,
''' file date and time, summary properties and custom name=value pairs. SetDrawing does nothing
''' unless the file exists. Each section reads the file through SupExtEditor helpers and writes
''' straight into the form's controls.
''' </summary>
Public Class AcdDwgDetails
  Public Sub SetDrawing(ByVal DwgFil As String)
    If System.IO.File.Exists(DwgFil) Then
      Me.Text = "Drawing Details [" & DwgFil & "]"
      '>>>>Preview Tab:
      Dim Bmp As System.Drawing.Bitmap = SupExtEditor.DwgBitmap(DwgFil, 1)
      If Not (Bmp Is Nothing) Then
        PreImg.SizeMode = PictureBoxSizeMode.CenterImage
        ' Copying onto a new bitmap lets the source bitmap be disposed while the picture box keeps
        ' its own image.
        Dim NewBmp As New Bitmap(Bmp.Width, Bmp.Height)
        Dim gr As Graphics = Graphics.FromImage(NewBmp)
        gr.DrawImage(Bmp, 0, 0)
        gr.Dispose()
        Bmp.Dispose()
        PreImg.Image = NewBmp
      Else
        ' With no preview, the picture box is hidden and a label is shown in its place.
        PreImg.Visible = False
        NopLbl.Visible = True
      End If

      '>>>>Information Tab:
      '----Version
      FilVer.Text = SupExtEditor.DwgVersStr(DwgFil)
      '----Size
      FilSiz.Text = Format(FileLen(DwgFil) / 1024, "###,###,###") & "KB"
      '----Date & Time
      Dim FilAtt As Short
      ' Date and time come from the current culture's default format; the time is all the
      ' text after the first space.
      Dim FilDT As String() = FileDateTime(DwgFil).ToString().Split(" "c)
      FilDat.Text = FilDT(0)
      FilTim.Text = String.Join(" ", FilDT, 1, FilDT.Length - 1)

      '>>>>Summary Tab:
      Dim DwgStr As SupExtEditor.DsProps = Nothing
      ' The summary fields and the grid are filled only when DwgPropDirect returns True.
      If SupExtEditor.DwgPropDirect(DwgFil, DwgStr) Then
        SumTit.Text = DwgStr.Title
        SumSub.Text = DwgStr.Subject
        SumAut.Text = DwgStr.Author
        SumKey.Text = DwgStr.Keywords
        SumCom.Text = DwgStr.Comments
        SumHyp.Text = DwgStr.HyperlinkBase
        StaCre.Text = DwgStr.Created
        StaMod.Text = DwgStr.Modified
        StaLas.Text = DwgStr.LastSavedBy
        StaRev.Text = DwgStr.RevisionNumber
        StaTot.Text = DwgStr.TotalEditingTime

        If DwgStr.Custom.Length > 0 Then
          For FilAtt = 0 To DwgStr.Custom.Length - 1
            Dim CusPrp As String = DwgStr.Custom(FilAtt)
            Dim Parts As String() = CusPrp.Split("="c)
            ' Each custom entry is split at every '=', so "A=B=C" adds the row A, B.
            PrcGrd.Rows.Add(Parts(0), Parts(1))
          Next FilAtt
        End If
      End If
    End If
  End Sub
End Class
