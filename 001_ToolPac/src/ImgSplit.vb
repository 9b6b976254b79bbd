' Lets the user load an image, place horizontal and vertical split marks on it, and save each
' resulting tile as its own file beside the original. Marks are kept as text entries "H:nnnnn" or
' "V:nnnnn" in SplLst. AppSpl_Click fills them evenly, and they can then be nudged or removed one
' at a time. Each edit of the marks calls DrawLines, which repaints the preview copy TmpBmp from
' the untouched WrkBmp and draws the marks in red. Accept_Click turns the marks into row and
' column pixel ranges and clones each row-by-column rectangle out of WrkBmp. Marks can only exist
' once an image is loaded, since loading clears the list and AppSpl_Click does nothing without
' one.
Option Explicit On
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Forms
Public Class ImgSplit
    ''' <summary>
    ''' TmpBmp is the marked preview shown in PreImg; WrkBmp stays unmarked and is the source of
    ''' every saved tile.
    ''' </summary>
    Dim TmpBmp As Bitmap
    Dim WrkBmp As Bitmap
    Dim FilNam As String
    Dim ObjKey As String = "ImgSplMul"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        'make the split files.
        If SplLst.Items.Count > 0 Then
            Dim Li As Integer
            Dim Rw As Integer
            Dim T As String
            Dim RowLst As List(Of String)
            Dim ColLst As List(Of String)
            '
            Rw = 0
            Li = 0
            RowLst = New List(Of String)
            ColLst = New List(Of String)
            ' Marks are read in list order, and each one closes the range that began one pixel
            ' after the previous mark of its kind, so the marks of each kind must be ascending for
            ' every range to have a positive size.
            For Each S As String In SplLst.Items
                Dim S1() As String = S.Split(CChar(":"))
                Dim Sz As Integer = CInt(S1(1))
                If S1(0) = "H" Then
                    'Horiz element
                    RowLst.Add(Rw.ToString + "," + Sz.ToString)
                    Rw = Sz + 1
                Else
                    'Vert element
                    ColLst.Add(Li.ToString + "," + Sz.ToString)
                    Li = Sz + 1
                End If
            Next
            ' The last range of each kind runs to the final pixel. Example: height 100 with the
            ' single mark H:00050 gives rows "0,50" and "51,99", so tiles 51 and 49 pixels high.
            RowLst.Add(Rw.ToString + "," + (WrkBmp.Height - 1).ToString)
            ColLst.Add(Li.ToString + "," + (WrkBmp.Width - 1).ToString)
            Dim DNam As String = Path.GetDirectoryName(FilNam)
            Dim FNam As String = Path.GetFileNameWithoutExtension(FilNam)
            Dim Ext As String = Path.GetExtension(FilNam)
            ' The total is the tile count, and it is bumped once per saved tile.
            ProgressInit(ActEdt, "Processing: ", RowLst.Count * ColLst.Count)
            For J As Short = 0 To RowLst.Count - 1
                Dim RS1() As String = RowLst(J).Split(CChar(","))
                Dim Rw1 As Integer = CInt(RS1(0))
                Dim Rw2 As Integer = CInt(RS1(1))
                'set origin for columns
                For I As Short = 0 To ColLst.Count - 1
                    Dim CS1() As String = ColLst(I).Split(CChar(","))
                    Dim C1 As Integer = CInt(CS1(0))
                    Dim C2 As Integer = CInt(CS1(1))
                    ' Range ends are inclusive, hence the +1 on width and height.
                    Dim XRect As Rectangle = New Rectangle(C1, Rw1, C2 - C1 + 1, Rw2 - Rw1 + 1)
                    Using WB As Bitmap = WrkBmp.Clone(XRect, WrkBmp.PixelFormat)
                        ' Example: C:\pics\photo.JPG, row 1, column 2 gives C:\pics\photo
                        ' (R01-C02).jpg, with numbers counted from 1.
                        T = DNam + Path.DirectorySeparatorChar + FNam + " (R" + Format(J + 1, "00") + "-C" + Format(I + 1, "00") + ")" + Ext.ToLower
                        ' RawFormat keeps each tile in the same format the source image was loaded
                        ' from.
                        WB.Save(T, WrkBmp.RawFormat)
                    End Using
                    ProgressBump(ActEdt)
                Next
            Next
            ProgressStop(ActEdt)
            Close()
        Else
            MsgBox("Nothing to do!", vbExclamation, Text)
        End If

    End Sub

    Private Sub AppSpl_Click(sender As Object, e As EventArgs) Handles AppSpl.Click
        'we will generate the split marks based on the values in the pop-downs
        If WrkBmp Is Nothing Then Exit Sub
        SplLst.Items.Clear()
        ' CInt rounds the quotient to get the step. Example: height 1000 and 3 rows give a step of
        ' 333, so the loop tries 333, 666 and 999. The mark at 999 is dropped because it falls
        ' within two pixels of the far edge, leaving two marks and three rows. With 1 row, no mark
        ' is made.
        Dim Hv As Integer = CInt(WrkBmp.Height / CDbl(RowPop.Text))
        Dim Vv As Integer = CInt(WrkBmp.Width / CDbl(ColPop.Text))
        For I As Integer = Hv To WrkBmp.Height Step Hv
            If I < WrkBmp.Height - 2 Then SplLst.Items.Add("H:" + Format(I, "00000"))
        Next
        For I As Integer = Vv To WrkBmp.Width Step Vv
            If I < WrkBmp.Width - 2 Then SplLst.Items.Add("V:" + Format(I, "00000"))
        Next
        DrawLines()
    End Sub
    Private Sub DrawLines()
        'draw the lines
        If TmpBmp IsNot Nothing Then
            ' The pen is 0.25% of the image width, but at least 1, so a 2000-pixel-wide image gets
            ' a 5-pixel line.
            Using P As Pen = New Pen(Color.Red, CSng(Math.Max(1, WrkBmp.Width * 0.0025)))
            Using G As Graphics = Graphics.FromImage(TmpBmp)
                ' The clean image is copied back first so that moved or deleted marks vanish.
                G.DrawImage(WrkBmp, 0, 0)
                For Each S As String In SplLst.Items
                    Dim S1() As String = S.Split(CChar(":"))
                    If S1(0) = "H" Then
                        'Horiz element
                        Dim Lft As Single = CSng(S1(1))
                        G.DrawLine(P, 0, Lft, TmpBmp.Width, Lft)
                    Else
                        'Vert element
                        Dim Tp As Single = CSng(S1(1))
                        G.DrawLine(P, Tp, 0, Tp, TmpBmp.Height)
                    End If
                Next
            End Using
            End Using
        End If
        ' PreImg shows TmpBmp itself, so refreshing is enough to display the new lines.
        PreImg.Refresh()

    End Sub

    Private Sub FilOpn_Click(sender As Object, e As EventArgs) Handles FilOpn.Click
        'select an image
        Using Opn As OpenFileDialog = New OpenFileDialog()
            Opn.Filter = ImageFilters()
            Opn.Title = "Select Image File"
            If Opn.ShowDialog() = DialogResult.OK Then
                FilNam = Opn.FileName
                ' The new image is loaded before the old one is disposed.
                Dim OldBmp As Bitmap = WrkBmp
                WrkBmp = New Bitmap(FilNam)
                If OldBmp IsNot Nothing Then OldBmp.Dispose()
                ' PreImg.Image is the previous TmpBmp, so this also frees the old preview.
                If PreImg.Image IsNot Nothing Then
                    PreImg.Image.Dispose()
                    PreImg.Image = Nothing
                End If
                ' Marks belong to the previous image, so they are cleared.
                SplLst.Items.Clear()
                ' A plain new Bitmap is 32-bit ARGB, so markers can be drawn even when the loaded
                ' image has an indexed pixel format, which Graphics.FromImage cannot draw on.
                TmpBmp = New Bitmap(WrkBmp.Width, WrkBmp.Height)
                'create a bitmap to draw the markers on
                Using G As Graphics = Graphics.FromImage(TmpBmp)
                    G.DrawImage(WrkBmp, 0, 0)
                End Using
                PreImg.Image = TmpBmp
                PreFrm.Text = " " + Path.GetFileNameWithoutExtension(FilNam) +
                    " (" + WrkBmp.Width.ToString + "x" + WrkBmp.Height.ToString + ")"
            End If
        End Using
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub ImgSplit_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'close the temp image
        If TmpBmp IsNot Nothing Then
            ' TmpBmp is also PreImg.Image, so this frees the displayed preview.
            TmpBmp.Dispose()
            TmpBmp = Nothing
        End If
        If WrkBmp IsNot Nothing Then
            WrkBmp.Dispose()
            WrkBmp = Nothing
        End If
    End Sub

    Private Sub ImgSplit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'fill pop-downs
        For I As Short = 1 To 99
            RowPop.Items.Add(I.ToString)
            ColPop.Items.Add(I.ToString)
        Next
        RowPop.Text = CStr(2)
        ColPop.Text = CStr(2)
    End Sub

    Private Sub ValDel_Click(sender As Object, e As EventArgs) Handles ValDel.Click
        'delete the selected item in the list and redraw
        If SplLst.SelectedIndex > -1 Then
            SplLst.Items.RemoveAt(SplLst.SelectedIndex)
            DrawLines()
        End If
    End Sub

    Private Sub ValDec_Click(sender As Object, e As EventArgs) Handles ValDec.Click
        ValChange(-1)
    End Sub

    Private Sub ValInc_Click(sender As Object, e As EventArgs) Handles ValInc.Click
        ValChange(1)
    End Sub

    Private Sub ValChange(ChgAmt As Short)
        If SplLst.SelectedIndex > -1 Then
            Dim BrkPt As Integer
            Dim SplPrt() As String
            Dim S As String = SplLst.Text
            SplPrt = S.Split(CChar(":"))
            ' SplLst.Text is the selected entry; its number follows the colon.
            Dim LocVal As Integer = CInt(CSng(SplPrt(1)))
            BrkPt = LocVal + ChgAmt
            If SplPrt(0) = "H" Then
                'Horiz element
                If BrkPt > 10 And BrkPt < WrkBmp.Height - 10 Then SplLst.Items(SplLst.SelectedIndex) = "H:" + Format(BrkPt, "00000")
            Else
                'Vert element
                If BrkPt > 10 And BrkPt < WrkBmp.Width - 10 Then SplLst.Items(SplLst.SelectedIndex) = "V:" + Format(BrkPt, "00000")
            End If
            DrawLines()
        End If
    End Sub
End Class
