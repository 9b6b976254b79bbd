Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports System.Drawing.Drawing2D

Public Class LyoSelect

    ''' <summary>
    ''' Stays True until Load has filled WrkDic and built the images, so the Resize and scale-change
    ''' handlers do not rebuild anything before then.
    ''' </summary>
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' Layout name to thumbnail; the grid shows the entries in the order they are enumerated here.
    ''' </summary>
    Dim WrkDic As New Dictionary(Of String, Bitmap)
    ''' <summary>
    ''' Every layout name found at Load, in display order; each rescale starts from this list.
    ''' </summary>
    Dim LyoLst As New List(Of String)
    ''' <summary>
    ''' Used both as the registry subkey for the saved scale and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "LyoQuiSel"
    Dim MaxWid As Integer
    Dim MaxHgt As Integer

    'normal end of dialog
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If Not SelLyo.Text.Equals("...") AndAlso SelLyo.Text <> "" Then
            Bricscad.ApplicationServices.Application.SetSystemVariable("CTAB", SelLyo.Text)
        End If
        Me.Close()
    End Sub

    'abort of the dailog
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs on every close, including Cancel, so the chosen scale is kept whatever the outcome.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SclFac", SclFac.Text)
    End Sub

    'dialog initialization
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'restore last selection
        SclFac.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SclFac", "1.0")

        'retreive the list of layouts
        Dim NamLst As New List(Of String)

        'open the layout dictionary
        Using Trs As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim LydBly As Teigha.DatabaseServices.DBDictionary = SupExtDatabase.ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead)
            For Each LydEtr As DictionaryEntry In LydBly
                Dim LydRec As Teigha.DatabaseServices.Layout = LydEtr.Value.GetObject(OpenMode.ForRead)
                'add all layouts except ...
                '...MODEL
                If LydRec.LayoutName.ToUpper <> "MODEL" Then
                    ' MODEL is skipped in any letter case and inserted once as "Model" after
                    ' sorting, so it always comes first.
                    NamLst.Add(LydRec.LayoutName)
                End If
            Next

            'sort layout list
            NamLst.Sort()
            'And add MODEL always at the begining
            NamLst.Insert(0, "Model")
            'commit the transaction
            Trs.Commit()
        End Using

        LyoLst = NamLst
        WrkDic.Clear()
        For Each ActKey As String In NamLst
            ' Values stay Nothing until BuildImages; only the keys are needed here.
            WrkDic.Add(ActKey, Nothing)
        Next

        'build the images
        BuildImages()
        'clean tab label
        SelLyo.Text = ""
        'clear the initialization flag used in MainForm_Resize event callback
        IsInit = False
        'build the grid
        BuildGrid()
        'build the tooltips
        BuildToolTip()

    End Sub

    Private Sub MainForm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If Not IsInit Then
            'adjust grid to the new width
            BuildGrid()
            'adjust tooltips
            BuildToolTip()
        End If
    End Sub

    'selection clicked
    Private Sub PrcGrd_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.CellClick
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
        'update tab label
        SelLyo.Text = PrcGrd(e.ColumnIndex, e.RowIndex).Tag
    End Sub

    'selection double click
    Private Sub PrcGrd_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.CellDoubleClick
        'cause the end of the dailog
        Accept.PerformClick()
    End Sub

    'create the images collection
    Public Sub BuildImages()

        'reset maximum width & height
        MaxWid = 0
        MaxHgt = 0

        'get the actual scale factor of the bitmap
        Dim SclFct As Double = SclFac.Text.ToDouble

        'initialize the secondary image collection
        Dim SndDic As New Dictionary(Of String, Bitmap)

        'get a reference to the database
        Using Trs As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            'flip thought all the layouts
            Dim LydBly As Teigha.DatabaseServices.DBDictionary = SupExtDatabase.ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead)
            For Each ActKey As String In LyoLst
                Dim ActLyd As Teigha.DatabaseServices.Layout = CType(LydBly(ActKey), ObjectId).GetObject(OpenMode.ForRead)
                Try
                    'activate the layout
                    If Not ActLyd.Thumbnail Is Nothing Then
                        ' Every pass scales the stored Thumbnail, never a previous result, so
                        ' factors do not stack. For example, 200x150 at 0.5 gives 100x75. A size
                        ' that rounds to 0 makes the Bitmap constructor throw, and the catch drops
                        ' that layout.
                        Dim PrcImg As Bitmap = ActLyd.Thumbnail
                        'check for re-scale
                        If Not SclFct.Equals(1.0) Then
                            'build a rescaled image
                            Dim NewImg As New Bitmap(CInt(PrcImg.Width * SclFct), CInt(PrcImg.Height * SclFct))
                            Using GrpObj As Graphics = Graphics.FromImage(NewImg)
                                GrpObj.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                                GrpObj.DrawImage(PrcImg, New Rectangle(0, 0, NewImg.Width, NewImg.Height), 0, 0, PrcImg.Width, PrcImg.Height, GraphicsUnit.Pixel)
                            End Using
                            'set the new image
                            PrcImg.Dispose()
                            PrcImg = NewImg
                        End If
                        'upgrade the maximum width & height of the bitmaps
                        MaxWid = Math.Max(MaxWid, PrcImg.Width)
                        ' The largest width and height set every column width and row height, so
                        ' smaller thumbnails leave a margin.
                        MaxHgt = Math.Max(MaxHgt, PrcImg.Height)
                        'put it back to the dictionary
                        SndDic.Add(ActKey, PrcImg)
                    End If
                Catch ex As Exception
                    'do nothing, skip this layout
                End Try
            Next
            'commit the transaction
            Trs.Commit()
        End Using

        ' Layouts without a thumbnail, or whose scaling failed, leave WrkDic here; LyoLst keeps
        ' them, so later rescales try them again.
        WrkDic = SndDic

    End Sub

    Sub BuildGrid()
        ' With no thumbnails the previous grid is left untouched.
        If WrkDic.Count > 0 Then

            'clear the datagridview, then free the bitmaps it showed that WrkDic no longer holds
            Dim OldBmp As New List(Of Bitmap)
            For Each OldRow As DataGridViewRow In PrcGrd.Rows
                For Each OldCel As DataGridViewCell In OldRow.Cells
                    If TypeOf OldCel.Value Is Bitmap AndAlso Not WrkDic.ContainsValue(OldCel.Value) Then OldBmp.Add(OldCel.Value)
                Next
            Next
            PrcGrd.Rows.Clear()
            PrcGrd.Columns.Clear()
            For Each ActBmp As Bitmap In OldBmp
                ActBmp.Dispose()
            Next

            'get the number of columns
            Dim MaxCol As Integer = Math.Max(1, Math.Min(Math.Floor(Width / MaxWid), WrkDic.Count))
            'add the columns
            For GC As Integer = 0 To MaxCol - 1
                ' MaxCol is floor(form Width / MaxWid), kept between 1 and the layout count. For
                ' example, Width 630 and MaxWid 150 give 4 columns.
                PrcGrd.Columns.Add(New DataGridViewImageColumn)
                PrcGrd.Columns(GC).Name = "COL" & GC.ToString("000")
                PrcGrd.Columns(GC).HeaderText = PrcGrd.Columns(GC).Name
                PrcGrd.Columns(GC).Width = MaxWid
            Next

            'get the number of rows
            Dim MaxRow As Integer = Math.Ceiling(WrkDic.Count / MaxCol)
            'add the required rows
            PrcGrd.Rows.Add(MaxRow)
            ' Rows are ceiling(count / MaxCol); 10 layouts in 4 columns make 3 rows, with the last
            ' one partly filled.
            For GR As Integer = 0 To MaxRow - 1
                'add the thumbnail size
                PrcGrd.Rows(GR).Height = MaxHgt
                ' Every cell first gets a 1x1 bitmap and an empty Tag, so unfilled trailing cells
                ' show blank and clicking one clears the label.
                For GC As Integer = 0 To MaxCol - 1
                    'clean background
                    PrcGrd.Item(GC, GR).Value = New Bitmap(1, 1)
                    'reset hid label
                    PrcGrd.Item(GC, GR).Tag = ""
                Next
            Next

            'add the images
            Dim ActCol As Integer = 1
            ' ActCol and ActRow count from 1, hence the -1 when indexing cells.
            Dim ActRow As Integer = 1
            For Each ActKey In WrkDic
                'change of row
                If ActCol > MaxCol Then
                    ActRow += 1
                    ActCol = 1
                End If
                Dim LytKey As String = ActKey.Key
                Dim LytImg As Bitmap = ActKey.Value
                If LytImg IsNot Nothing Then
                    PrcGrd.Item(ActCol - 1, ActRow - 1).Value = LytImg
                    ' The Tag carries the layout name read by CellClick, the tooltips and, through
                    ' SelLyo, by Accept as the CTAB value.
                    PrcGrd.Item(ActCol - 1, ActRow - 1).Tag = LytKey
                End If
                'next element
                ActCol += 1
            Next

        End If

    End Sub

    Sub BuildToolTip()
        'add the tooltip to the cells
        For GR As Integer = 0 To PrcGrd.RowCount - 1
            For GC As Integer = 0 To PrcGrd.ColumnCount - 1
                ' Filler cells have an empty Tag and get no tooltip.
                Dim ActKey As String = PrcGrd.Item(GC, GR).Tag
                If SupExtStrings.IsValid(ActKey) Then
                    PrcGrd.Item(GC, GR).ToolTipText = ActKey
                End If
            Next
        Next
    End Sub

    Private Sub SclFac_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SclFac.SelectedIndexChanged
        ' Ignores the change raised when Load restores the saved scale into SclFac.
        If Not IsInit Then
            'rebuild the images
            BuildImages()
            'rebuild the grid
            BuildGrid()
            'rebuild the tooltip
            BuildToolTip()

        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        'send the drawings to print as single multiple page print job
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

End Class
