' Shows the drawing's layouts as a grid of thumbnail images so the user can pick one and make it
' the current tab through the CTAB system variable. On load the layout names are gathered with
' Model first, BuildImages turns them into thumbnails scaled by the SclFac factor, and BuildGrid
' and BuildToolTip lay them out to fit the form width. WrkDic is the shared state between these
' steps: it maps layout name to bitmap and keeps the order that the grid is filled in. The scale
' factor is read from the registry on load and written back on closing.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices

Public Class LyoSelect

    ''' <summary>
    ''' Stays True until Load has filled everything in, so the Resize and SclFac change handlers do
    ''' not rebuild the grid before WrkDic and the sizes exist.
    ''' </summary>
    Private IsInit As Boolean = True
    Private WrkDic As New Dictionary(Of String, Bitmap)
    Private ObjKey As String = "LyoQuiSel"
    ''' <summary>
    ''' Largest thumbnail width and height after scaling, used by BuildGrid to size each column and
    ''' row.
    ''' </summary>
    Private MaxWid As Integer
    Private MaxHgt As Integer

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
        ' Only a real layout name changes CTAB. Clicking an empty placeholder cell sets SelLyo to
        ' "", so accepting then just closes the form.
        If Not SelLyo.Text.Equals("...") AndAlso SelLyo.Text <> "" Then IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("CTAB", SelLyo.Text)
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        '------------------------------------------------------------------------------------------------------------------------------
        ' see https://msdn.microsoft.com/en-us/library/system.windows.forms.form.formclosing(v=vs.100).aspx#Windows_Forms_Close_Requirements
        '------------------------------------------------------------------------------------------------------------------------------
        Call RegPutValue("ToolPac", ObjKey, "SclFac", SclFac.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SclFac.Text = CStr(RegGetValue("ToolPac", ObjKey, "SclFac", "1.0"))

        Dim sLyo As New List(Of String)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LayoutDict As DBDictionary = DirectCast(ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
            For Each item As DictionaryEntry In LayoutDict
                Dim CurLyt As Layout = DirectCast(item.Value.GetObject(OpenMode.ForRead), Layout)
                ' The model layout is skipped here whatever its case, then added back at index 0
                ' after sorting, so Model always leads and the paper layouts follow
                ' alphabetically.
                If Not CurLyt.LayoutName.ToUpper = "MODEL" Then sLyo.Add(CurLyt.LayoutName)
            Next
            sLyo.Sort()
            sLyo.Insert(0, "Model")
            Trans.Commit()
        End Using

        WrkDic.Clear()
        For Each Lyo As String In sLyo
            ' Values stay Nothing for now, because only the names and their order are needed
            ' before BuildImages fills in the bitmaps.
            WrkDic.Add(Lyo, Nothing)
        Next

        BuildImages()

        SelLyo.Text = ""
        IsInit = False
        BuildGrid()
        BuildToolTip()

    End Sub

    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        If IsInit Then Return
        BuildGrid()
        BuildToolTip()
    End Sub
    Private Sub PrcGrd_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles PrcGrd.CellClick
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
        SelLyo.Text = CStr(PrcGrd.Item(e.ColumnIndex, e.RowIndex).Tag)
    End Sub
    Private Sub PrcGrd_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles PrcGrd.CellDoubleClick
        Accept.PerformClick()
    End Sub

    Public Sub BuildImages()
        '------------------------------------------------------------------------------------------------------------------------------
        ' Questa routine crea 'WrkDic' che è un dizionario che contiene le immagini associate ai Layout
        '------------------------------------------------------------------------------------------------------------------------------
        MaxWid = 0
        MaxHgt = 0
        Dim ScaleFactor As Double = ToDouble(SclFac.Text)

        Dim NewDic As New Dictionary(Of String, Bitmap)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LayoutDict As DBDictionary = DirectCast(ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
            For Each kvp As KeyValuePair(Of String, Bitmap) In WrkDic
                ' Iterates over WrkDic's keys but builds a new dictionary, so WrkDic is never
                ' modified while being enumerated.
                Dim CurLyt As Layout = DirectCast(CType(LayoutDict(kvp.Key), ObjectId).GetObject(OpenMode.ForRead), Layout)
                Try
                    ' A layout with no thumbnail, or one whose processing throws, is left out of
                    ' NewDic. It therefore disappears from WrkDic and from every later rebuild.
                    If Not CurLyt.Thumbnail Is Nothing Then
                        Dim CurBmp As Bitmap = CurLyt.Thumbnail
                        If Not ScaleFactor.Equals(1.0) Then
                            ' For example, a factor of 0.5 turns a 200x150 thumbnail into a 100x75
                            ' bitmap.
                            Dim NewBmp As New Bitmap(CInt(CurBmp.Width * ScaleFactor), CInt(CurBmp.Height * ScaleFactor))
                            Using Graphics As Graphics = Graphics.FromImage(NewBmp)
                                Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                                Graphics.DrawImage(CurBmp, New Rectangle(0, 0, NewBmp.Width, NewBmp.Height), 0, 0, CurBmp.Width, CurBmp.Height, GraphicsUnit.Pixel)
                            End Using
                            CurBmp = NewBmp
                        End If
                        MaxWid = Math.Max(MaxWid, CurBmp.Width)
                        MaxHgt = Math.Max(MaxHgt, CurBmp.Height)
                        NewDic.Add(kvp.Key, CurBmp)
                    End If
                Catch ex As Exception
                End Try
            Next
            Trans.Commit()
        End Using
        WrkDic = NewDic

    End Sub

    Public Sub BuildGrid()
        ' With no thumbnails at all, the grid is left as it is.
        If WrkDic.Count <= 0 Then Exit Sub

        Dim OldBmps As New List(Of Bitmap)
        For Each Row As DataGridViewRow In PrcGrd.Rows
            For Each Cell As DataGridViewCell In Row.Cells
                Dim OldBmp As Bitmap = TryCast(Cell.Value, Bitmap)
                ' Bitmaps still held in WrkDic are kept. Anything else in the old cells, such as
                ' placeholders or images from a previous scale, is disposed once the rows are
                ' cleared.
                If OldBmp IsNot Nothing AndAlso Not WrkDic.ContainsValue(OldBmp) Then OldBmps.Add(OldBmp)
            Next
        Next
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()
        For Each OldBmp As Bitmap In OldBmps
            OldBmp.Dispose()
        Next

        ' calcolo il numero di colonne
        Dim NewCol As Integer = CInt(Math.Max(1.0, Math.Min(Math.Floor(Me.Width / MaxWid), WrkDic.Count)))
        For I As Integer = 0 To NewCol - 1
            PrcGrd.Columns.Add(New DataGridViewImageColumn)
            PrcGrd.Columns(I).Name = "COL" & I.ToString("000")
            PrcGrd.Columns(I).HeaderText = PrcGrd.Columns(I).Name
            PrcGrd.Columns(I).Width = MaxWid
        Next
        ' calcolo il numero di righe
        Dim NewRow As Integer = CInt(Math.Ceiling(WrkDic.Count / NewCol))
        PrcGrd.Rows.Add(NewRow)
        ' inizializzo le celle
        For R As Integer = 0 To NewRow - 1
            PrcGrd.Rows(R).Height = MaxHgt
            For C As Integer = 0 To NewCol - 1
                ' Every cell starts with a 1x1 blank image and an empty Tag, so cells left over in
                ' the last row show nothing and select nothing.
                PrcGrd.Item(C, R).Value = New Bitmap(1, 1)
                PrcGrd.Item(C, R).Tag = ""
            Next
        Next

        ' inserisco gli elementi negli elementi vuoti
        Dim CelCol As Integer = 1
        Dim CelRow As Integer = 1
        For Each kvp As KeyValuePair(Of String, Bitmap) In WrkDic
            ' The 1-based counters fill the grid row by row. With 5 columns, the 6th item wraps to
            ' row 2, column 1.
            If CelCol > NewCol Then
                CelRow = CelRow + 1
                CelCol = 1
            End If
            Dim CellMsg As String = kvp.Key
            Dim CellBmp As Bitmap = kvp.Value
            If CellBmp IsNot Nothing Then
                PrcGrd.Item(CelCol - 1, CelRow - 1).Value = CellBmp
                PrcGrd.Item(CelCol - 1, CelRow - 1).Tag = CellMsg
            End If
            CelCol = CelCol + 1
        Next
    End Sub

    Public Sub BuildToolTip()
        ' Aggiunge i tooltip
        For LinCnt As Integer = 0 To PrcGrd.RowCount - 1
            For ColCnt As Integer = 0 To PrcGrd.ColumnCount - 1
                Dim ToolTipText As String = CStr(PrcGrd.Item(ColCnt, LinCnt).Tag)
                ' Placeholder cells have an empty Tag and only get a tooltip if IsValid accepts
                ' that text.
                If IsValid(ToolTipText) Then PrcGrd.Item(ColCnt, LinCnt).ToolTipText = ToolTipText
            Next
        Next
    End Sub

    Private Sub SclFac_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SclFac.SelectedIndexChanged
        If IsInit Then Return
        ' A new factor means rescaling from the layout thumbnails, then redoing the layout,
        ' because the column count depends on MaxWid.
        BuildImages()
        BuildGrid()
        BuildToolTip()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        ' Shows help for this form using the same key that the registry settings use.
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPrt.Click
        ' Hands the whole thumbnail grid to SendToBrowser.
        SendToBrowser(PrcGrd)
    End Sub

End Class
