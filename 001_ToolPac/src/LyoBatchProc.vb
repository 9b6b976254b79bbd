' A form that applies one batch operation to the drawing layouts checked in a list: it erases
' references to chosen blocks, inserts a block with attribute values, inserts a raster image, or
' copies objects picked beforehand. Load fills the layout, block, layer and image lists, and
' choosing a block fills the attribute grid with its tags and defaults. The copy pick stores
' object handles in HndCol, which Process later reads. Process runs the branch that matches the
' selected tab for each checked layout and moves the progress bar for every list item.
#Region "Imports directives"
Imports Teigha.DatabaseServices
#End Region

Public Class LyoBatchProc
#Region "Variables Declaration"
    Dim ObjKey As String = "LyoBatPrc" 'Object key (used for Help)
    ''' <summary>
    ''' Holds the values returned by the most recent pick in CpySel_Click and is replaced, not added
    ''' to, on each pick. The ObjCpy branch of Process reads it. It stays empty until a pick returns
    ''' objects.
    ''' </summary>
    Dim HndCol As New List(Of Long)
#End Region

#Region "Private Subroutine"
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The layout names are read inside a transaction on ActDbs, which is committed without
        ' changes.
        Using ThisTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            LyoLst.Items.AddRange(SupExtEditor.LayoutList(ActEdt).ToArray)
            ThisTrans.Commit()
        End Using

        ' Every layout starts checked except the one named MODEL (matched in any case), so a batch
        ' skips model space unless the user checks it.
        For I As Short = 0 To LyoLst.Items.Count - 1
            If LyoLst.Items(I).ToString.ToUpper <> "MODEL" Then LyoLst.SetItemChecked(I, True)
        Next

        BlkLst.Items.AddRange(BlockListX(False, False).ToArray)

        BlkNam.SelectedIndex = IIf(BlkNam.Items.Count > 0, 0, -1)
        BlkNam.Items.AddRange(BlockListX(False, False).ToArray)
        ' Selecting the first block raises BlkNam_SelectedIndexChanged, so the attribute grid is
        ' filled for that block as soon as the form opens.
        BlkNam.SelectedIndex = IIf(BlkNam.Items.Count > 0, 0, -1)
        BlkLay.Items.AddRange(LayerListX(False).ToArray)
        BlkLay.SelectedIndex = IIf(BlkLay.Items.Count > 0, 0, -1)

        ImgNam.Items.AddRange(RasterListX(False).ToArray)
        ImgNam.SelectedIndex = IIf(ImgNam.Items.Count > 0, 0, -1)
        ImgLay.Items.AddRange(LayerListX(False).ToArray)
        ImgLay.SelectedIndex = IIf(ImgLay.Items.Count > 0, 0, -1)

        ' With KeyPreview set, the form gets KeyDown before the focused control, so Escape closes
        ' it from any control.
        KeyPreview = True 'Abilito la gestione delle chiavi funzionali
    End Sub

    Private Sub BlkNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkNam.SelectedIndexChanged
        ' Rebuilds the grid on each block change with one row per tag: column 0 holds the tag and
        ' column 1 the default value. The BlkIns branch reads both columns back by index.
        Dim AttTag As List(Of String) = BlockAttrTagsX(BlkNam.Text)
        AttGrd.Rows.Clear()
        For Each TagVal As String In AttTag
            AttGrd.Rows.Add(TagVal, BlockAttrDefaultX(BlkNam.Text, TagVal))
        Next
    End Sub

    Private Sub CpySel_Click(sender As Object, e As EventArgs) Handles CpySel.Click
        ' The form is hidden so the user can pick in the drawing, and it is shown again at the end
        ' whether or not anything was picked.
        FormHide(ActEdt, Me, False)
        Dim FltTyp(0) As Short, FltVal(0) As String
        FltTyp(0) = 0 : FltVal(0) = "*"
        HndCol = AcdApp.PmtGetSelection("DS> Select Objects ...", FltTyp, FltVal)

        ' When nothing is picked, HndCol is empty and the label and checks stay as they were.
        If HndCol.Count > 0 Then
            CpyRes.Text = "(" & HndCol.Count.ToString & ") Objects Selected"

            ' CTAB gives the current layout, where the objects were picked. That layout and Model
            ' are unchecked and every other layout is checked. Example: tabs Model, Layout1 and
            ' Layout2, with the pick made on Layout1, leave only Layout2 checked.
            Dim ModNam As String = Bricscad.ApplicationServices.Application.GetSystemVariable("CTAB")

            For I As Short = 0 To LyoLst.Items.Count - 1
                If LyoLst.Items(I).ToString.ToUpper = "MODEL" Then
                    LyoLst.SetItemChecked(I, False)
                ElseIf LyoLst.Items(I).ToString.ToUpper = ModNam.ToUpper Then
                    LyoLst.SetItemChecked(I, False)
                Else
                    LyoLst.SetItemChecked(I, True)
                End If
            Next
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub Process_Click(sender As Object, e As EventArgs) Handles Process.Click
        ' The branch is chosen by the selected tab page's name; a tab with any other name does
        ' nothing.
        Select Case TabCon.SelectedTab.Name
            Case "BlkDel" 'Block Pulitore
                ' Each checked item starts a full scan of the active database's block table. The
                ' scan acts on every layout whose name appears among the checked items.
                For I As Integer = 0 To LyoLst.Items.Count - 1
                    If LyoLst.GetItemChecked(I) Then
                        Dim ThisDb As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                        Using ThisTrans As Transaction = ThisDb.TransactionManager.StartTransaction
                            Dim bt As BlockTable = ThisDb.BlockTableId.GetObject(OpenMode.ForRead)
                            For Each btrId As ObjectId In bt
                                Dim btr As BlockTableRecord = ThisTrans.GetObject(btrId, OpenMode.ForRead)
                                ' Only layout block records are examined, and their Layout object
                                ' gives the name matched against the checked list.
                                If btr.IsLayout Then
                                    Dim lay As Layout =
                                        ThisTrans.GetObject(btr.LayoutId, OpenMode.ForRead)
                                    If LyoLst.CheckedItems.Contains(lay.LayoutName) Then
                                        For Each objId As ObjectId In btr
                                            Using ent As Entity =
                                                ThisTrans.GetObject(objId, OpenMode.ForRead, False, True)
                                                If TypeOf (ent) Is BlockReference Then
                                                    Dim br As BlockReference = CType(ent, BlockReference)
                                                    Dim BlkRecLkp As BlockTableRecord =
                                                        ThisTrans.GetObject(br.BlockTableRecord, OpenMode.ForRead, False, True)
                                                    ' The reference's definition name must be among the
                                                    ' items selected in BlkLst, which is separate from
                                                    ' the checked layouts.
                                                    If BlkLst.SelectedItems.Contains(BlkRecLkp.Name) Then
                                                        If br.AttributeCollection.Count > 0 Then
                                                            ' Each attribute reference is opened for write and
                                                            ' erased before its owner. The owner is still open
                                                            ' for read here and is upgraded to write just before
                                                            ' it is erased.
                                                            For Each arId As ObjectId In br.AttributeCollection
                                                                Dim AttLyo As AttributeReference =
                                                                    ThisTrans.GetObject(
                                                                        arId, OpenMode.ForWrite, False, True)
                                                                AttLyo.Erase()
                                                            Next
                                                        End If
                                                        br.UpgradeOpen()
                                                        br.Erase()
                                                    End If
                                                End If
                                            End Using
                                        Next
                                    End If
                                End If
                            Next
                            ' One commit per checked item keeps all the erasures of that scan
                            ' together.
                            ThisTrans.Commit()
                        End Using
                    End If
                    ' Progress is based on the item index and counts unchecked items too. Example:
                    ' with 3 layouts, I=0 gives 33.33...%, and the label shows that full decimal.
                    Dim Pct As Double = ((I + 1) / LyoLst.Items.Count) * 100
                    ProBar.Value = CInt(Pct)
                    ProLbl.Text = Pct.ToString & "%"
                Next

            Case "BlkIns" 'Block Insert
                For I As Integer = 0 To LyoLst.Items.Count - 1
                    If LyoLst.GetItemChecked(I) Then
                        Dim LyoNam As String = LyoLst.Items(I)
                        Dim BlkAdd As New DsInsertX
                        BlkAdd.BlkNam = BlkNam.Text
                        BlkAdd.InsPnt.X = BlkHor.Text
                        BlkAdd.InsPnt.Y = BlkVer.Text
                        ' The scale is uniform, with the same text used for X, Y and Z. The
                        ' rotation is typed in degrees and converted to radians.
                        BlkAdd.Scale = XYZ2PNT(BlkScl.Text, BlkScl.Text, BlkScl.Text)
                        BlkAdd.Rotate = Deg2Rad(BlkRot.Text)
                        BlkAdd.Layer = BlkLay.Text

                        ' Attribute values are keyed by tag, so a tag that appears twice in the
                        ' grid makes Add throw.
                        Dim AttVal As New Dictionary(Of String, String)
                        For J As Short = 0 To AttGrd.RowCount - 1
                            Dim Tag As String = AttGrd(0, J).Value
                            Dim Val As String = AttGrd(1, J).Value
                            AttVal.Add(Tag, Val)
                        Next

                        ' Called once for each checked layout with that layout's name, the block
                        ' settings and the tag values.
                        InsertAddX(LyoNam, BlkAdd, AttVal)
                    End If
                    Dim Pct As Double = ((I + 1) / LyoLst.Items.Count) * 100
                    ProBar.Value = CInt(Pct)
                    ProLbl.Text = Pct.ToString & "%"
                Next

            Case "ImgIns" 'Immagini Inserite
                For I As Integer = 0 To LyoLst.Items.Count - 1
                    If LyoLst.GetItemChecked(I) Then
                        Dim LyoNam As String = LyoLst.Items(I)
                        Dim RstAdd As New DsImageX
                        ' The image name picked in the combo is resolved to a full file name
                        ' before insertion.
                        RstAdd.ImgFil = RasterFullNameX(ImgNam.Text)
                        RstAdd.InsPnt.X = ImgHor.Text
                        RstAdd.InsPnt.Y = ImgVer.Text
                        RstAdd.Scale = ImgScl.Text
                        RstAdd.Rotate = Deg2Rad(ImgRot.Text)
                        RstAdd.Layer = ImgLay.Text

                        ImageAddX(LyoNam, RstAdd)
                    End If
                    Dim Pct As Double = ((I + 1) / LyoLst.Items.Count) * 100
                    ProBar.Value = CInt(Pct)
                    ProLbl.Text = Pct.ToString & "%"
                Next

            Case "ObjCpy" 'Oggetti Importati
                For I As Integer = 0 To LyoLst.Items.Count - 1
                    If LyoLst.GetItemChecked(I) Then
                        Dim LyoNam As String = LyoLst.Items(I)
                        ' If nothing has been picked, nothing is copied, but progress still
                        ' advances. Each stored value is passed to ObjCloneX together with the
                        ' target layout name.
                        If HndCol.Count > 0 Then
                            For Each IdObj As Long In HndCol
                                ObjCloneX(IdObj, LyoNam)
                            Next
                        End If
                    End If
                    Dim Pct As Double = ((I + 1) / LyoLst.Items.Count) * 100
                    ProBar.Value = CInt(Pct)
                    ProLbl.Text = Pct.ToString & "%"
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Restores the default from load: all layouts checked except Model.
    ''' </summary>
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        For I As Short = 0 To LyoLst.Items.Count - 1
            If LyoLst.Items(I).ToString.ToUpper <> "MODEL" Then LyoLst.SetItemChecked(I, True)
        Next
    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        For I As Short = 0 To LyoLst.Items.Count - 1
            LyoLst.SetItemChecked(I, False)
        Next
    End Sub

    ''' <summary>
    ''' ObjKey selects the help entry for this form.
    ''' </summary>
    Private Sub ShoHlp_Click(sender As Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
#End Region
End Class
