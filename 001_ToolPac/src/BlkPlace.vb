' Places block references in the active drawing, one for each row of a tabular data source the
' user picks through this form. Choosing a file and then a table fills every setting box with the
' drawing's blocks or layers plus the table's field names in brackets, and fields are pre-selected
' by name patterns. On Accept, each setting is either a literal or a "[Field]" reference resolved
' against the header row, and all inserts for the rows are made inside one transaction. The Load
' event disables Accept when the drawing has no blocks, and the Shown event reports that case.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Class BlkPlace

#Region " Properties "

    ''' <summary>
    ''' Help topic key passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "BlkFilPlc"

#End Region

#Region " BlkFrm "

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' Check Data Source
        If FilNam.Text.IsValid AndAlso TblLst.Text.IsValid Then
            ' Row 0 of TblDat holds the field names, because every lookup below compares "[" &
            ' TblDat(0, C) & "]" with the box text; rows 1 and up are data.
            Dim TblDat As String(,) = DbGetAllData(FilNam.Text, TblLst.Text)
            ' Add Block to Plan
            If TblDat.GetUpperBound(0) > 0 Then
                Dim ObjIds As New List(Of ObjectId)
                Dim RowCount As Integer = UBound(TblDat)
                Dim ColCount As Integer = UBound(TblDat, 2)
                Dim NamVal As String ' Name
                ' The meter is sized to the data row count and bumped once for every row,
                ' including rows skipped for an empty name.
                ProgressInit(ActEdt, "Processing: ", RowCount)
                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' Starts at 1 to skip the header row.
                    For I As Integer = 1 To UBound(TblDat)
                        NamVal = BlkNam.Text
                        If BlkNam.Text.StartsWith("[") Then
                            For C As Integer = 0 To ColCount

                                If "[" & TblDat(0, C) & "]" = BlkNam.Text Then
                                    NamVal = TblDat(I, C)
                                    Exit For
                                End If

                            Next
                        End If


                        ' Rows whose name fails IsValid get no insert.
                        If NamVal.IsValid Then
                            Dim ActBlt As BlockTableRecord = BlockRecByName(ActDbs, NamVal, OpenMode.ForWrite)

                            ' X Coordinate
                            Dim HorVal As Double = SupExtStrings.ToDouble(BlkHor.Text)
                            ' The literal parse above is the fallback. A matched column replaces
                            ' it only when the row's cell passes IsValid, so an empty cell keeps
                            ' the value from the box text. Y and Z follow the same pattern.
                            If BlkHor.Text.StartsWith("[") Then
                                For C As Integer = 0 To ColCount
                                    If "[" & TblDat(0, C) & "]" = BlkHor.Text Then
                                        If TblDat(I, C).IsValid Then
                                            HorVal = SupExtStrings.ToDouble(TblDat(I, C))
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Y Coordinate
                            Dim VerVal As Double = SupExtStrings.ToDouble(BlkVer.Text)
                            If BlkVer.Text.StartsWith("[") Then
                                For C As Integer = 0 To ColCount
                                    If "[" & TblDat(0, C) & "]" = BlkVer.Text Then
                                        If TblDat(I, C).IsValid Then
                                            VerVal = SupExtStrings.ToDouble(TblDat(I, C))
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Z Coordinate
                            Dim ElvVal As Double = SupExtStrings.ToDouble(BlkElv.Text)
                            If BlkElv.Text.StartsWith("[") Then
                                For C As Integer = 0 To ColCount
                                    If "[" & TblDat(0, C) & "]" = BlkElv.Text Then
                                        If TblDat(I, C).IsValid Then
                                            ElvVal = SupExtStrings.ToDouble(TblDat(I, C))
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Scale
                            Dim ObjScl As Double = SupExtStrings.ToDouble(BlkScl.Text)
                            ' Unlike the coordinates, scale has no IsValid check, so a matched
                            ' cell is converted whatever it holds.
                            If BlkScl.Text.StartsWith("[") Then
                                For C As Integer = 0 To ColCount
                                    If "[" & TblDat(0, C) & "]" = BlkScl.Text Then
                                        ObjScl = SupExtStrings.ToDouble(TblDat(I, C))
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Rotation
                            Dim ObjRot As Double = ToRadians(SupExtStrings.ToDouble(BlkRot.Text))
                            ' Rotation is entered in degrees and converted to radians in both the
                            ' literal and column paths; for example, 90 becomes about 1.5708.
                            If BlkRot.Text.StartsWith("[") Then
                                For C As Integer = 0 To ColCount
                                    If "[" & TblDat(0, C) & "]" = BlkRot.Text Then
                                        ObjRot = ToRadians(SupExtStrings.ToDouble(TblDat(I, C)))
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Layer
                            Dim ObjLay As String = BlkLay.Text
                            ' A matched column replaces the layer name even when the cell is
                            ' empty.
                            If BlkLay.Text.StartsWith("[") Then
                                For C As Integer = 0 To ColCount
                                    If "[" & TblDat(0, C) & "]" = BlkLay.Text Then
                                        ObjLay = TblDat(I, C)
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Colour
                            Dim ObjCol As Integer = String2Index(BlkCol.Text)
                            ' The box defaults to "BYLAYER" (set when a table is chosen), and
                            ' String2Index turns that text or a cell value into the index used
                            ' below.
                            If BlkCol.Text.StartsWith("[") Then
                                For C As Integer = 0 To ColCount
                                    If "[" & TblDat(0, C) & "]" = BlkCol.Text Then
                                        ObjCol = String2Index(TblDat(I, C))
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Attributes
                            Dim TagLst As List(Of String) = TagList(ActBlt)
                            ' For each tag in the block definition, the first column whose header
                            ' matches case-insensitively supplies the value. Tags with no matching
                            ' column are left out, and ContainsKey keeps only the first entry for
                            ' a repeated tag name.
                            Dim ObjAtt As New Dictionary(Of String, String)
                            For Each Tag As String In TagLst
                                For C As Integer = 0 To ColCount
                                    If TblDat(0, C).ToUpper = Tag.ToUpper Then
                                        Dim TagVal As String = TblDat(I, C)
                                        If Not ObjAtt.ContainsKey(Tag) Then
                                            ObjAtt.Add(Tag, TagVal)
                                        End If
                                        Exit For
                                    End If
                                Next
                            Next

                            ' Inserts into the active space at the resolved point, with the
                            ' rotation already in radians and the collected attribute values.
                            Dim ObjRef As BlockReference = AddInsert(ActSpc(), ActBlt, New Point3d(HorVal, VerVal, ElvVal), ObjScl, ObjRot, ObjAtt)
                            ' The layer is looked up or added with the resolved colour, and the
                            ' reference then gets the same colour index.
                            ObjRef.LayerId = LayerAdd(ActDbs, ObjLay, ObjCol)
                            ObjRef.ColorIndex = ObjCol
                        End If
                        ' Increment Progress Meter
                        ProgressBump(ActEdt)

                    Next
                    ' Update Database
                    ActTrn.Commit()

                End Using
                ' The meter stops and the form closes only after the commit, so a failed data
                ' check leaves the form open for correction.
                ProgressStop(ActEdt)
                Close()
            End If
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        ' Closes without touching the drawing.
        Close()


    End Sub


#End Region

#Region " BtnLyo "

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ' Opens the help topic for this command.
        ShowHelp(ActEdt, ObjKey)

    End Sub

#End Region

#Region " DatFrm "

    Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click

        ' Invoke OpenFileDialouge
        Dim FilNamDlg As New OpenFileDialog()
        ' The filter comes from DbExtFilter, and browsing starts in the current drawing's folder.
        FilNamDlg.Filter = DbExtFilter()
        FilNamDlg.InitialDirectory = DwgPath(ActEdt)
        FilNamDlg.Title = "Select Data Source"

        ' Pass back to Form
        If (FilNamDlg.ShowDialog() = DialogResult.OK) Then
            ' The file name is stored only when the dialog returns OK.
            FilNam.Text = FilNamDlg.FileName
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the table list for the chosen file, preferring an entry named "Sheet1" and
    ''' otherwise taking the first one. Setting SelectedIndex raises TblLst_SelectedIndexChanged,
    ''' which fills the setting boxes.
    ''' </summary>
    Private Sub TblRet_Click(sender As Object, e As EventArgs) Handles TblRet.Click

        If FilNam.Text.IsValid Then
            TblLst.Items.Clear()
            TblLst.Items.AddRange(DbGetTableList(FilNam.Text).ToArray())
            If TblLst.Items.Contains("Sheet1") Then
                TblLst.Text = "Sheet1"
            ElseIf TblLst.Items.Count > 0 Then
                TblLst.SelectedIndex = 0
            End If
        Else
            ' Tables cannot be listed until a file name is given.
            MsgBox("Specify Filename First", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub
    ''' <summary>
    ''' Clears every setting box first, so choosing a table again does not duplicate entries.
    ''' </summary>
    Private Sub TblLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TblLst.SelectedIndexChanged

        If TblLst.Text.IsValid Then

            BlkNam.Items.Clear()
            BlkHor.Items.Clear()
            BlkVer.Items.Clear()
            BlkElv.Items.Clear()
            BlkScl.Items.Clear()
            BlkRot.Items.Clear()
            BlkLay.Items.Clear()
            BlkCol.Items.Clear()

            ' Get Layers & Blocks
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                ' Drawing blocks and layers are added before the field entries, so literal choices
                ' come first in each list.
                BlkNam.Items.AddRange(BlockList(ActDbs, False, False).ToArray())
                If BlkNam.Items.Count > 0 Then BlkNam.SelectedIndex = 0
                BlkLay.Items.AddRange(LayerList(ActDbs, False).ToArray())
                BlkLay.SelectedIndex = 0
                ' Colour starts as "BYLAYER" unless a colour field is found below.
                BlkCol.Text = "BYLAYER"
                ActTrn.Commit()

            End Using

            ' Get Fields
            Dim Flds As String() = DbGetFieldList(FilNam.Text, TblLst.Text).ToArray
            ' The field list is skipped when it is Nothing.
            If Flds IsNot Nothing Then

                For Each Fld As String In Flds

                    ' Block Name
                    BlkNam.Items.Add("[" & Fld & "]")
                    ' Every field is offered in every box, so any setting can be bound to any
                    ' column.
                    BlkHor.Items.Add("[" & Fld & "]")

                    ' Block name is auto-picked only on an exact, case-insensitive "BLOCKNAME"
                    ' match.
                    If Fld.ToUpper = "BLOCKNAME" Then
                        BlkNam.Text = "[" & Fld & "]"
                    End If

                    'X Coordinate
                    If Fld.ToUpper.StartsWith("XCO") Or
                        Fld.ToUpper.Contains("EAST") Or
                            Fld.ToUpper.Contains("INSPTX") Then
                        ' Because the loop runs through all fields, a later match overrides an
                        ' earlier one; with fields "Easting" then "InsPtX", the box ends on
                        ' "[InsPtX]".
                        BlkHor.Text = "[" & Fld & "]"
                    End If

                    ' Y Coordinate
                    BlkVer.Items.Add("[" & Fld & "]")
                    If Fld.ToUpper.StartsWith("YCO") Or
                        Fld.ToUpper.Contains("NORTH") Or
                            Fld.ToUpper.Contains("INSPTY") Then
                        ' Same rule for Y: a prefix of "YCO", or text containing "NORTH" or
                        ' "INSPTY".
                        BlkVer.Text = "[" & Fld & "]"
                    End If

                    ' Z Coordinate
                    BlkElv.Items.Add("[" & Fld & "]")
                    If Fld.ToUpper.StartsWith("ZCO") Or
                        Fld.ToUpper.Contains("ELEV") Or
                            Fld.ToUpper.Contains("INSPTZ") Then
                        ' Same rule for Z: a prefix of "ZCO", or text containing "ELEV" or
                        ' "INSPTZ".
                        BlkElv.Text = "[" & Fld & "]"
                    End If

                    ' Scale
                    BlkScl.Items.Add("[" & Fld & "]")
                    ' Any field containing "SCALE" is picked.
                    If Fld.ToUpper.Contains("SCALE") Then
                        BlkScl.Text = "[" & Fld & "]"
                    End If

                    ' Rotation
                    BlkRot.Items.Add("[" & Fld & "]")
                    ' "ROTAT" matches both "ROTATION" and "ROTATE".
                    If Fld.ToUpper.Contains("ROTAT") Then
                        BlkRot.Text = "[" & Fld & "]"
                    End If

                    'Layer
                    BlkLay.Items.Add("[" & Fld & "]")
                    If Fld.ToUpper.Contains("LAYER") Then
                        ' Any field containing "LAYER" is picked.
                        BlkLay.Text = "[" & Fld & "]"
                    End If

                    'Colour
                    BlkCol.Items.Add("[" & Fld & "]")
                    ' Only the spelling "COLOR" matches; "COLOUR" does not contain it.
                    If Fld.ToUpper.Contains("COLOR") Then
                        BlkCol.Text = "[" & Fld & "]"
                    End If

                Next

            End If

        End If

    End Sub

#End Region

#Region " Form "

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Fills the block box when the form opens, and disables Accept when the drawing holds no
    ''' blocks.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Get Blocks
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BltLst As List(Of String) = BlockList(ActDbs, False, False)
            If BltLst.Count > 0 Then
                BlkNam.Items.AddRange(BltLst.ToArray())
            Else
                Accept.Enabled = False
            End If
            ActTrn.Commit()
        End Using

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' The warning is raised here rather than in Load, so it appears once the form is on
        ' screen.
        If Accept.Enabled = False Then
            MsgBox("No Blocks Found!", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

#End Region

End Class
