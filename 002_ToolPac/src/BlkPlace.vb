Option Explicit On
Option Strict On
Option Infer On

Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime

Public Class BlkPlace
    Private ObjKey As String = "BlkFilPlc"

    ''' <summary>
    ''' Runs the placement: reads the whole chosen table, then inserts one block reference per data
    ''' row into the active space. The form closes only after a run, and all inserts share one
    ''' transaction, committed after the last row.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If SupExtStrings.IsValid(FilNam.Text) AndAlso SupExtStrings.IsValid(TblLst.Text) Then
            ' Dta is indexed (row, column). Row 0 holds the field names, and rows 1 and up hold
            ' the records, which is why the loop below starts at 1.
            Dim Dta As String(,) = SupGenDatabase.DbGetAllData(FilNam.Text, TblLst.Text)
            ' An upper bound of 0 means only the header row exists. Nothing is placed and the form
            ' stays open.
            If Dta.GetUpperBound(0) > 0 Then
                Dim Ids As New List(Of ObjectId)
                Dim Max As Integer = UBound(Dta, 1)
                Dim Wid As Integer = UBound(Dta, 2)
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", Max)
                Using Trs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    For Rec As Integer = 1 To Max Step 1
                        ' Each input box takes either a literal value or "[Field]". A bracketed
                        ' entry is resolved per record by matching it against the header names in
                        ' row 0. If no header matches, the literal box text is kept.
                        Dim BrNam As String = BlkNam.Text
                        If BlkNam.Text.StartsWith("[") Then
                            For Cnt As Integer = 0 To Wid Step 1
                                If "[" & Dta(0, Cnt) & "]" = BlkNam.Text Then BrNam = Dta(Rec, Cnt) : Exit For
                            Next
                        End If
                        ' Records whose block name resolves to an invalid string are skipped, but
                        ' the progress bar is still bumped below, so its count stays equal to Max.
                        If SupExtStrings.IsValid(BrNam) Then
                            Dim BrRec As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, BrNam, OpenMode.ForWrite)
                            ' Example: BlkHor holds "[XCOORD]", Dta(0, 2) is "XCOORD" and Dta(5,
                            ' 2) is "105.5". Record 5 then gets BrOrg = 105.5. If that cell is not
                            ' valid, BrOrg keeps the value parsed from the box text.
                            Dim BrOrg As Double = SupExtStrings.ToDouble(BlkHor.Text)
                            If BlkHor.Text.StartsWith("[") Then
                                For Cnt As Integer = 0 To Wid Step 1
                                    If "[" & Dta(0, Cnt) & "]" = BlkHor.Text Then
                                        If Not SupExtStrings.IsValid(Dta(Rec, Cnt)) Then Exit For
                                        BrOrg = SupExtStrings.ToDouble(Dta(Rec, Cnt)) : Exit For
                                    End If
                                Next
                            End If
                            Dim BrVer As Double = SupExtStrings.ToDouble(BlkVer.Text)
                            If BlkVer.Text.StartsWith("[") Then
                                For Cnt As Integer = 0 To Wid Step 1
                                    If "[" & Dta(0, Cnt) & "]" = BlkVer.Text Then
                                        If Not SupExtStrings.IsValid(Dta(Rec, Cnt)) Then Exit For
                                        BrVer = SupExtStrings.ToDouble(Dta(Rec, Cnt)) : Exit For
                                    End If
                                Next
                            End If
                            Dim BrElv As Double = SupExtStrings.ToDouble(BlkElv.Text)
                            If BlkElv.Text.StartsWith("[") Then
                                For Cnt As Integer = 0 To Wid Step 1
                                    If "[" & Dta(0, Cnt) & "]" = BlkElv.Text Then
                                        If Not SupExtStrings.IsValid(Dta(Rec, Cnt)) Then Exit For
                                        BrElv = SupExtStrings.ToDouble(Dta(Rec, Cnt)) : Exit For
                                    End If
                                Next
                            End If
                            ' Unlike the coordinates, scale, rotation, layer and color take the
                            ' column cell without a validity check, whatever it contains.
                            Dim BrScl As Double = SupExtStrings.ToDouble(BlkScl.Text)
                            If BlkScl.Text.StartsWith("[") Then
                                For Cnt As Integer = 0 To Wid Step 1
                                    If "[" & Dta(0, Cnt) & "]" = BlkScl.Text Then BrScl = SupExtStrings.ToDouble(Dta(Rec, Cnt)) : Exit For
                                Next
                            End If
                            ' Rotation, literal or from a column, goes through
                            ' SupGenDouble.ToRadians before it reaches AddInsert.
                            Dim BrRot As Double = SupGenDouble.ToRadians((SupExtStrings.ToDouble(BlkRot.Text)))
                            If BlkRot.Text.StartsWith("[") Then
                                For Cnt As Integer = 0 To Wid Step 1
                                    If "[" & Dta(0, Cnt) & "]" = BlkRot.Text Then BrRot = SupGenDouble.ToRadians((SupExtStrings.ToDouble(Dta(Rec, Cnt)))) : Exit For
                                Next
                            End If
                            Dim BrLay As String = BlkLay.Text
                            If BlkLay.Text.StartsWith("[") Then
                                For Cnt As Integer = 0 To Wid Step 1
                                    If "[" & Dta(0, Cnt) & "]" = BlkLay.Text Then BrLay = Dta(Rec, Cnt) : Exit For
                                Next
                            End If
                            Dim BrCol As Integer = SupExtColorAcd.String2Index(BlkCol.Text)
                            If BlkCol.Text.StartsWith("[") Then
                                For Cnt As Integer = 0 To Wid Step 1
                                    If "[" & Dta(0, Cnt) & "]" = BlkCol.Text Then BrCol = SupExtColorAcd.String2Index(Dta(Rec, Cnt)) : Exit For
                                Next
                            End If
                            ' Builds the attribute values. Each tag of the block definition is
                            ' matched case-insensitively to a column name, and that record's cell
                            ' becomes the tag value. If the tag list repeats a name, only its
                            ' first value is kept.
                            Dim BrTgs As List(Of String) = SupExtBlockRec.TagList(BrRec)
                            Dim TagDic As New Dictionary(Of String, String)
                            For Each Tag As String In BrTgs
                                For Cnt As Integer = 0 To Wid Step 1
                                    If Dta(0, Cnt).ToUpper = Tag.ToUpper Then
                                        Dim TagVal As String = Dta(Rec, Cnt)
                                        If Not TagDic.ContainsKey(Tag) Then TagDic.Add(Tag, TagVal)
                                        Exit For
                                    End If
                                Next
                            Next
                            ' The insertion point is (horizontal, vertical, elevation), each
                            ' resolved above for this record.
                            Dim NewBlk As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, BrRec,
                                                                                 New Point3d(BrOrg, BrVer, BrElv), BrScl, BrRot, TagDic)
                            ' LayerAdd is given both the layer name and the color. The same color
                            ' index is then also set on the reference itself.
                            NewBlk.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, BrLay, BrCol)
                            NewBlk.ColorIndex = BrCol
                        End If
                        ' Bumped once per record, placed or skipped.
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                    Trs.Commit()
                End Using
                ' Stopped only after the commit, so the progress display covers the whole
                ' transaction.
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                Me.Close()
            End If
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only fills FilNam. Tables are listed when TblRet is clicked.
    ''' </summary>
    Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click
        Dim FilDlg As New OpenFileDialog
        ' The filter of accepted data-source types comes from SupGenDatabase. The dialog starts in
        ' the drawing's folder.
        FilDlg.Filter = SupGenDatabase.DbExtFilter
        FilDlg.InitialDirectory = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
        FilDlg.Title = "Select Data Source"
        If FilDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            FilNam.Text = FilDlg.FileName
        End If
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub

    ''' <summary>
    ''' Load runs before Shown. When the drawing has no blocks, it disables Accept, and Shown uses
    ''' that flag to warn the user.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Using Trs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The block list is read inside a transaction, which is committed even though nothing
            ' is changed.
            Dim AllBlks As List(Of String) = SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False)
            If AllBlks.Count > 0 Then
                BlkNam.Items.AddRange(AllBlks.ToArray)
            Else
                Accept.Enabled = False
            End If
            Trs.Commit()
        End Using
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Accept.Enabled doubles as the "no blocks" flag set during Load.
        If Not Accept.Enabled Then MsgBox("No Blocks Found!", MsgBoxStyle.Exclamation, Me.Text)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Lists the tables of the chosen file. "Sheet1" is preferred when present, otherwise the first
    ''' table is selected.
    ''' </summary>
    Private Sub TblRet_Click(sender As Object, e As EventArgs) Handles TblRet.Click
        If SupExtStrings.IsValid(FilNam.Text) Then
            TblLst.Items.Clear()
            ' Clearing and reloading the items fires TblLst_SelectedIndexChanged once a selection
            ' is set, which rebuilds the field boxes.
            TblLst.Items.AddRange(SupGenDatabase.DbGetTableList(FilNam.Text).ToArray)
            If TblLst.Items.Contains("Sheet1") Then
                TblLst.Text = "Sheet1"
            ElseIf TblLst.Items.Count > 0 Then
                TblLst.SelectedIndex = 0
            End If
        Else
            MsgBox("Specify Filename First", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every input box for the selected table. Drawing blocks and layers come first as
    ''' literal choices, then each field of the table is added as "[Field]".
    ''' </summary>
    Private Sub TblLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TblLst.SelectedIndexChanged
        If SupExtStrings.IsValid(TblLst.Text) Then
            BlkNam.Items.Clear()
            BlkHor.Items.Clear()
            BlkVer.Items.Clear()
            BlkElv.Items.Clear()
            BlkScl.Items.Clear()
            BlkRot.Items.Clear()
            BlkLay.Items.Clear()
            BlkCol.Items.Clear()
            Using Trs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                BlkNam.Items.AddRange(SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False).ToArray)
                ' Defaults to the first block and first layer, and sets color to "BYLAYER". A
                ' matching field name below can replace these defaults.
                BlkNam.SelectedIndex = 0
                BlkLay.Items.AddRange(SupExtDatabase.LayerList(SupExtDatabase.ActDbs, False).ToArray)
                BlkLay.SelectedIndex = 0
                BlkCol.Text = "BYLAYER"
                Trs.Commit()
            End Using
            Dim FldLst As String() = SupGenDatabase.DbGetFieldList(FilNam.Text, TblLst.Text).ToArray
            If FldLst IsNot Nothing Then
                ' Guesses a field for each box from its name, compared in upper case. Because each
                ' match overwrites the box text, the last matching field wins. With fields XCOORD
                ' then EASTING, for example, BlkHor ends on "[EASTING]".
                For Each Fld As String In FldLst
                    BlkNam.Items.Add("[" & Fld & "]")
                    BlkHor.Items.Add("[" & Fld & "]")
                    If Fld.ToUpper = "BLOCKNAME" Then BlkNam.Text = "[" & Fld & "]"
                    ' The horizontal position matches names starting with XCO or containing EAST
                    ' or INSPTX. The vertical and elevation boxes follow the same pattern with
                    ' Y/NORTH and Z/ELEV.
                    If Fld.ToUpper.StartsWith("XCO") Or
                        Fld.ToUpper.Contains("EAST") Or
                        Fld.ToUpper.Contains("INSPTX") Then BlkHor.Text = "[" & Fld & "]"
                    BlkVer.Items.Add("[" & Fld & "]")
                    If Fld.ToUpper.StartsWith("YCO") Or
                        Fld.ToUpper.Contains("NORTH") Or
                        Fld.ToUpper.Contains("INSPTY") Then BlkVer.Text = "[" & Fld & "]"
                    BlkElv.Items.Add("[" & Fld & "]")
                    If Fld.ToUpper.StartsWith("ZCO") Or
                        Fld.ToUpper.Contains("ELEV") Or
                        Fld.ToUpper.Contains("INSPTZ") Then BlkElv.Text = "[" & Fld & "]"
                    BlkScl.Items.Add("[" & Fld & "]")
                    ' Scale, rotation, layer and color are matched on a name fragment alone
                    ' (SCALE, ROTAT, LAYER, COLOR).
                    If Fld.ToUpper.Contains("SCALE") Then BlkScl.Text = "[" & Fld & "]"
                    BlkRot.Items.Add("[" & Fld & "]")
                    If Fld.ToUpper.Contains("ROTAT") Then BlkRot.Text = "[" & Fld & "]"
                    BlkLay.Items.Add("[" & Fld & "]")
                    If Fld.ToUpper.Contains("LAYER") Then BlkLay.Text = "[" & Fld & "]"
                    BlkCol.Items.Add("[" & Fld & "]")
                    If Fld.ToUpper.Contains("COLOR") Then BlkCol.Text = "[" & Fld & "]"
                Next
            End If
        End If
    End Sub

End Class
