' Click handlers that change how the VueWin viewer shows pages: one sets its zoom mode, and three
' set its page display layout, each from a fixed integer cast to the enum.
Imports O2S.Components.PDFView4NET

Partial Public Class PdfManager
    Inherits System.Windows.Forms.Form

    Private Sub ZomHgt_Click(sender As Object, e As EventArgs)
        VueWin.ZoomMode = CType(2, PDFZoomMode)
    End Sub

    ''' <summary>
    ''' Each layout handler replaces the previous layout and leaves ZoomMode unchanged.
    ''' </summary>
    Private Sub ZomSng_Click(sender As Object, e As EventArgs)
        VueWin.PageDisplayLayout = CType(1, PDFPageDisplayLayout)
    End Sub

    Private Sub ZomOne_Click(sender As Object, e As EventArgs)
        VueWin.PageDisplayLayout = CType(2, PDFPageDisplayLayout)
    End Sub

    Private Sub ZomTwo_Click(sender As Object, e As EventArgs)
        VueWin.PageDisplayLayout = CType(3, PDFPageDisplayLayout)
    End Sub

End Class
