' Fills a drawing-details form for one drawing file. It shows a preview image, the version, size,
' date and time from the file system, then summary, statistics and custom properties read through
' SupExtEditor.
Imports System.IO

Public Class AcdDwgDetails

    Public Sub SetDrawing(ByVal DwgFil As String)
        ' A missing file returns before any control is touched, so the form keeps whatever it
        ' showed before.
        If Not File.Exists(DwgFil) Then Return
        Text = "Drawing Details [" & DwgFil & "]"

        Dim BmpOut As Bitmap
        Dim FilInf As String()
        Dim DwgPrp As SupExtEditor.DsProps

        'Dwg Preview
        BmpOut = SupExtEditor.DwgBitmap(DwgFil, 1.0F)

        If BmpOut IsNot Nothing Then
            PreImg.SizeMode = PictureBoxSizeMode.CenterImage
            Dim NBmp As Bitmap
            ' The preview is drawn onto a new bitmap so the returned one can be disposed while the
            ' picture box keeps its own copy.
            NBmp = New Bitmap(BmpOut.Width, BmpOut.Height)
            Dim GBmp As Graphics = Graphics.FromImage(NBmp)
            GBmp.DrawImage(BmpOut, 0, 0)
            GBmp.Dispose()
            BmpOut.Dispose()
            PreImg.Image = NBmp
        Else
            PreImg.Visible = False
            NopLbl.Visible = True
        End If

        'File version
        FilVer.Text = SupExtEditor.DwgVersStr(DwgFil)

        'File size
        FilSiz.Text = Format(FileLen(DwgFil) / 1024, "###,###,###") & "KB"

        'File date
        FilInf = FileDateTime(DwgFil).ToString.Split(Chr(32))
        ' The date-time text is split on spaces, so part one is the date and part two the time
        ' under the current culture's format.
        FilDat.Text = FilInf(0)
        'File time
        FilTim.Text = FilInf(1)

        'Summary Information
        DwgPrp = New SupExtEditor.DsProps
        ' Summary and statistics fields are filled only when DwgPropDirect returns True.
        If SupExtEditor.DwgPropDirect(DwgFil, DwgPrp) Then
            SumTit.Text = DwgPrp.Title
            SumSub.Text = DwgPrp.Subject
            SumAut.Text = DwgPrp.Author
            SumKey.Text = DwgPrp.Keywords
            SumCom.Text = DwgPrp.Comments
            SumHyp.Text = DwgPrp.HyperlinkBase

            StaCre.Text = DwgPrp.Created
            StaMod.Text = DwgPrp.Modified
            StaLas.Text = DwgPrp.LastSavedBy
            StaRev.Text = DwgPrp.RevisionNumber
            StaTot.Text = DwgPrp.TotalEditingTime

            If DwgPrp.Custom.Length > 0 Then
                For I As Int16 = 0 To DwgPrp.Custom.Length - 1
                    ' Each custom entry splits on "=", so "Job=42" becomes a grid row with name
                    ' "Job" and value "42".
                    Dim RowRes As String() = DwgPrp.Custom(I).Split("=")
                    PrcGrd.Rows.Add(New Object() {RowRes(0), RowRes(1)})
                Next
            End If
        End If
    End Sub

End Class
