' Applies one batch operation to every layout checked in a list: it can delete chosen block
' references, insert a block with attribute values, insert a raster image, or copy objects picked
' earlier. Loading the form fills the layout, block, layer and image lists and checks every layout
' except Model. The name of the selected tab decides which operation Process runs. The copy
' operation uses handles stored by the selection button, so that button must be used first.
Imports System.ComponentModel
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsSystem
Imports Teigha.Runtime
Imports Teigha.DatabaseServices.TransactionManager
Imports IntelliCAD.ApplicationServices

Imports IntelliCAD.DatabaseServices
Imports IntelliCAD.EditorInput
Imports IntelliCAD.Geometry

Public Class LyoBatchProc

    ''' <summary>
    ''' Holds the handles of the objects picked through CpySel. Each new selection replaces the
    ''' list. Process reads it only for the "ObjCpy" tab, so copying does nothing until a selection
    ''' exists.
    ''' </summary>
    Dim HndCol As New List(Of Long)

    ''' <summary>
    ''' Key passed to the help call so that the matching help topic opens.
    ''' </summary>
    Dim ObjKey As String = "LyoBatPrc"

    ''' <summary>
    ''' Checks every layout except Model, with a case-insensitive name match. The Model item is
    ''' skipped, so it keeps whatever check state it had.
    ''' </summary>
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        For i As Int16 = 0 To LyoLst.Items.Count - 1
            If LyoLst.Items(i).ToString.ToUpper = "MODEL" Then
            Else : LyoLst.SetItemChecked(i, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike SelAll, this also clears the Model item.
    ''' </summary>
    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        For i As Int16 = 0 To LyoLst.Items.Count - 1
            LyoLst.SetItemChecked(i, False)
        Next
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Rebuilds the attribute grid with one row per tag of the chosen block, filled with that tag's
    ''' default value. Process later reads column 0 as the tag and column 1 as the value to insert.
    ''' </summary>
    Private Sub BlkNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkNam.SelectedIndexChanged
        Dim attTags = GenOther.BlockAttrTagsX(BlkNam.Text)
        AttGrd.Rows.Clear()
        For Each tag In attTags
            AttGrd.Rows.Add(tag, GenOther.BlockAttrDefaultX(BlkNam.Text, tag))
        Next
    End Sub

    Private Sub CpySel_Click(sender As Object, e As EventArgs) Handles CpySel.Click

        ' Hides the form so the user can pick in the drawing. FormShow at the end brings it back
        ' even when nothing was picked.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        ' A single filter pair, group code 0 (entity type) matched against the wildcard "*", so
        ' objects of any type can be picked.
        Dim type(0) As Int16
        Dim value(0) As String
        type(0) = 0
        value(0) = "*"
        HndCol = AcdApp.PmtGetSelection("DS> Select Objects ...", type, value)

        If HndCol.Count > 0 Then
            CpyRes.Text = "(" & HndCol.Count.ToString & ") Objects Selected"
            ' CTAB gives the current layout, where the objects were picked. That layout is
            ' unchecked along with Model, so the copy targets only the other layouts.
            Dim ActiveLayout As String = CStr(Core.Application.GetSystemVariable("CTAB"))
            For ilst As Int16 = 0 To LyoLst.Items.Count - 1
                If LyoLst.Items(ilst).ToString.ToUpper = "MODEL" Then
                    LyoLst.SetItemChecked(ilst, False)
                ElseIf LyoLst.Items(ilst).ToString.ToUpper = ActiveLayout.ToUpper Then
                    LyoLst.SetItemChecked(ilst, False)
                Else : LyoLst.SetItemChecked(ilst, True)
                End If
            Next
        End If

        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The layout names are read inside a transaction. It is committed because nothing is
            ' changed.
            LyoLst.Items.AddRange(SupExtEditor.LayoutList(SupExtEditor.ActEdt).ToArray)
            tr.Commit()
        End Using

        For ilst As Int16 = 0 To LyoLst.Items.Count - 1
            If LyoLst.Items(ilst).ToString.ToUpper = "MODEL" Then
            Else : LyoLst.SetItemChecked(ilst, True)
            End If
        Next
        '-------------------------------------
        BlkLst.Items.AddRange(GenOther.BlockListX(False, False).ToArray)
        '-------------------------------------
        BlkNam.SelectedIndex = IIf(BlkNam.Items.Count > 0, 0, -1)
        ' Setting SelectedIndex to 0 below raises SelectedIndexChanged, which fills the attribute
        ' grid for the first block.
        BlkNam.Items.AddRange(GenOther.BlockListX(False, False).ToArray)
        BlkNam.SelectedIndex = IIf(BlkNam.Items.Count > 0, 0, -1)
        BlkLay.Items.AddRange(GenOther.LayerListX(False).ToArray)
        BlkLay.SelectedIndex = IIf(BlkLay.Items.Count > 0, 0, -1)
        '------------------------------------------------------------------
        ImgNam.Items.AddRange(GenOther.RasterListX(False).ToArray)
        ImgNam.SelectedIndex = IIf(ImgNam.Items.Count > 0, 0, -1)
        ImgLay.Items.AddRange(GenOther.LayerListX(False).ToArray)
        ImgLay.SelectedIndex = IIf(ImgLay.Items.Count > 0, 0, -1)
        '------------------------------------------------------------------
        Me.KeyPreview = True

    End Sub

    Private Sub Process_Click(sender As Object, e As EventArgs) Handles Process.Click
        ' The tab's control name picks the case. A tab whose name matches no case does nothing for
        ' any layout.
        Dim Cas As String = TabCon.SelectedTab.Name
        For ilst As Int32 = 0 To LyoLst.Items.Count - 1
            If LyoLst.GetItemChecked(ilst) = True Then
                Dim CurLyo As String = LyoLst.Items(ilst)
                Select Case Cas
                    ' Walks the block records of all layouts and keeps only those whose layout
                    ' name is checked. Within them it erases references to the blocks selected in
                    ' BlkLst. Attribute references are erased first, then the reference is
                    ' upgraded to write and erased.
                    Case "BlkDel"
                        Dim dmydwg As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                        Using dmytrn As Transaction = dmydwg.TransactionManager.StartTransaction
                            Dim dmybtr As BlockTable = dmydwg.BlockTableId.GetObject(OpenMode.ForRead)
                            For Each dmybtrid As ObjectId In dmybtr
                                Dim dmybtrs As BlockTableRecord = dmytrn.GetObject(dmybtrid, OpenMode.ForRead)
                                If dmybtrs.IsLayout Then
                                    Dim dmylyo As Layout = dmytrn.GetObject(dmybtrs.LayoutId, OpenMode.ForRead)
                                    If Me.LyoLst.CheckedItems.Contains(dmylyo.LayoutName) Then
                                        For Each dmyobjid As ObjectId In dmybtrs
                                            ' The fourth argument also opens objects that are
                                            ' already erased.
                                            Using dmyent As Entity = dmytrn.GetObject(dmyobjid, OpenMode.ForRead, False, True)
                                                If TypeOf dmyent Is BlockReference Then
                                                    Dim dmyblkref As BlockReference = dmyent
                                                    Dim dmyblktbr As BlockTableRecord = dmytrn.GetObject(dmyblkref.BlockTableRecord, OpenMode.ForRead, False, True)
                                                    If Me.BlkLst.SelectedItems.Contains(dmyblktbr.Name) Then
                                                        If dmyblkref.AttributeCollection.Count > 0 Then
                                                            For Each dmyattid As ObjectId In dmyblkref.AttributeCollection
                                                                CType(dmytrn.GetObject(dmyattid, OpenMode.ForWrite, False, True), AttributeReference).Erase()
                                                            Next
                                                        End If
                                                        dmyblkref.UpgradeOpen()
                                                        dmyblkref.Erase()
                                                    End If
                                                End If
                                            End Using
                                        Next
                                    End If
                                End If
                            Next
                            dmytrn.Commit()
                        End Using

                    ' The text fields are converted to numbers implicitly. Non-numeric input
                    ' raises an exception, which ends the loop for the remaining layouts.
                    Case "BlkIns"
                        Dim clsins As New GenTypeDef.DsInsertX
                        clsins.BlkNam = Me.BlkNam.Text
                        clsins.InsPnt.X = Me.BlkHor.Text
                        clsins.InsPnt.Y = Me.BlkVer.Text
                        ' The same value is used on all three axes, giving a uniform scale.
                        clsins.Scale = GenTypeDef.XYZ2PNT(Me.BlkScl.Text, Me.BlkScl.Text, Me.BlkScl.Text)
                        ' The angle is typed in degrees; for example, 90 becomes about 1.5708
                        ' radians.
                        clsins.Rotate = SupGenMath.Deg2Rad(CDbl(Me.BlkRot.Text))
                        clsins.Layer = Me.BlkLay.Text
                        Dim clsatt As New Dictionary(Of String, String)
                        For icnt As Int16 = 0 To Me.AttGrd.RowCount - 1
                            Dim attnam As String = Me.AttGrd.Item(0, icnt).Value
                            Dim attdat As String = Me.AttGrd.Item(1, icnt).Value
                            ' Dictionary.Add throws if two grid rows carry the same tag.
                            clsatt.Add(attnam, attdat)
                        Next
                        GenOther.InsertAddX(CurLyo, clsins, clsatt)

                    Case "ImgIns"
                        Dim clsimg As New GenTypeDef.DsImageX
                        ' Resolves the image name chosen in the list to the full file name used
                        ' for insertion.
                        clsimg.ImgFil = GenOther.RasterFullNameX(Me.ImgNam.Text)
                        clsimg.InsPnt.X = Me.ImgHor.Text
                        clsimg.InsPnt.Y = Me.ImgVer.Text
                        clsimg.Scale = Me.ImgScl.Text
                        clsimg.Rotate = SupGenMath.Deg2Rad(CDbl(Me.ImgRot.Text))
                        clsimg.Layer = Me.ImgLay.Text
                        GenOther.ImageAddX(CurLyo, clsimg)

                    Case "ObjCpy"
                        If HndCol.Count > 0 Then
                            For Each item As Long In HndCol
                                ' Each stored handle is cloned into the current layout, so N
                                ' handles across K checked layouts produce N×K copies.
                                GenOther.ObjCloneX(item, CurLyo)
                            Next
                        End If
                End Select
            End If
            ' The count includes unchecked layouts, so the bar reaches 100 at the end. For
            ' example, with 3 layouts the values are 33.33…, 66.66… and 100. ProBar.Value rounds
            ' these to 33, 67 and 100, while the label shows the full decimal.
            Dim percentage As Object = ((ilst + 1) / LyoLst.Items.Count) * 100
            ProBar.Value = percentage
            ProLbl.Text = percentage.ToString + "%"
        Next
    End Sub

End Class
