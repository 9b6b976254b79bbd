Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.IO


Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    Friend WithEvents RepObjTyp As System.Windows.Forms.ComboBox
    Friend WithEvents ReplacePrcLst As System.Windows.Forms.ListBox
    Friend WithEvents ReplaceFndGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ReplaceRepGrd As System.Windows.Forms.DataGridView
    Friend WithEvents RepathPrcGrd As System.Windows.Forms.DataGridView

    '  Form Level Variant Declarations
    '  Rename Variant Declarations
    Private RenameDwgScn As Boolean                                        ' Flag to show that the drawings have been scanned
    ''' <summary>
    ''' Name lists collect names from every scanned drawing, with each name stored once. They are
    ''' filled by RenSel_Click and back the selection list for each object type.
    ''' </summary>
    Private RenameBlkLst As List(Of String)                                ' Collection of Block Name
    Private RenameDimLst As List(Of String)                                ' Collection of Dim Style Name
    Private RenameGrpLst As List(Of String)                                ' Collection of Group Name
    Private RenameLayLst As List(Of String)                                ' Collection of Layer Name
    Private RenameLtpLst As List(Of String)                                ' Collection of Linetype Name
    Private RenameLyoLst As List(Of String)                                ' Collection of Layout Name
    Private RenameTxtLst As List(Of String)                                ' Collection of Text Style Name
    Private RenameUcsLst As List(Of String)                                ' Collection of UCS Name
    Private RenameVueLst As List(Of String)                                ' Collection of View Name
    '   Add and/or Replace Variant Declarations
    Private ReplaceTemp As RepRec                                          ' Replacement Data gathering record
    ''' <summary>
    ''' True while a replace record is being entered. Cleared when ReplaceAdd_Click adds the record.
    ''' </summary>
    Private ReplaceEdit As Boolean                                         ' Indicates that an edit is in process

    ''' <summary>
    ''' Records are kept in the order they were added. ReplacePrcLst positions map onto this list by
    ''' index.
    ''' </summary>
    Private ReplaceData As List(Of RepRec)                                 ' Replace record collection

    Private Sub RenSel_Click(sender As Object, e As EventArgs)
        '  Start off by scanning all of the drawings to obtain all of the components that exist in them
        If RenameDwgScn = False AndAlso DwgLst.PrcLst.RowCount > 0 Then
            Cursor = Cursors.WaitCursor
            ProgressInit(ActEdt, "Evaluating Drawings", DwgLst.PrcLst.RowCount)
            For indx As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1
                DwgFil = CStr(DwgLst.PrcLst.Rows(indx).Cells(0).Value)
                ' The database is built empty (buildDefaultDrawing False) and has no document, so
                ' each file is read without opening it in the editor. FileShare.ReadWrite lets
                ' drawings that are open elsewhere still be read.
                Using DwgBse As New Database(False, False)
                    Using DwgTra As Transaction = DwgBse.TransactionManager.StartTransaction
                        DwgBse.ReadDwgFile(DwgFil, IO.FileShare.ReadWrite, False, vbNullString)
                        '  Start off by scanning all of the Blocks
                        Dim DwgBlk As BlockTable
                        ' ObjectId.GetObject opens through the top transaction, which is DwgTra,
                        ' so this table is released with it as well as by the Using block.
                        DwgBlk = CType(DwgBse.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                        Using DwgBlk
                            For Each DwgId As ObjectId In DwgBlk
                                Using DwgBpr As BlockTableRecord = CType(DwgTra.GetObject(DwgId, OpenMode.ForRead), BlockTableRecord)
                                    ' Names starting with "*" are the model and paper space blocks
                                    ' and anonymous blocks, which cannot be renamed, so they are
                                    ' left out of the list.
                                    If Not DwgBpr.Name.StartsWith("*") AndAlso Not RenameBlkLst.Contains(DwgBpr.Name) Then
                                        RenameBlkLst.Add(DwgBpr.Name)
                                    End If
                                End Using                                                      ' Release the Block Table Properties
                            Next DwgId
                        End Using
                        '   Then scan all of the Dim Style
                        Using DwgDim As DimStyleTable = CType(DwgBse.DimStyleTableId.GetObject(OpenMode.ForRead), DimStyleTable)
                            For Each DimSty As ObjectId In DwgDim
                                Using DwgDpr As DimStyleTableRecord = CType(DwgTra.GetObject(DimSty, OpenMode.ForRead), DimStyleTableRecord)
                                    If Not RenameDimLst.Contains(DwgDpr.Name) Then
                                        RenameDimLst.Add(DwgDpr.Name)
                                    End If
                                End Using                                                      ' Release the Dim Style Table Properties
                            Next DimSty
                        End Using
                        ' Next scan all of the Group Dictionary
                        Using DwgGrd As DBDictionary = CType(DwgTra.GetObject(DwgBse.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
                            ' Group dictionary entries carry the group's ObjectId in Value, so it
                            ' must be cast before the Group can be opened.
                            For Each DidSet As DictionaryEntry In DwgGrd                               ' Determine each of the Dictionary Entry
                                Using DwgGpr As Group = CType(DwgTra.GetObject(CType(DidSet.Value, ObjectId), OpenMode.ForRead), Group)
                                    If Not RenameGrpLst.Contains(DwgGpr.Name) Then               ' Place only new Group Names in the list
                                        RenameGrpLst.Add(DwgGpr.Name)
                                    End If
                                End Using                                                        ' Release the Group Dictionary Record Properties
                            Next DidSet                                                          ' End of Dictionary Entry
                        End Using                                                                ' Release the Group Dictionary Properties
                        '   Next step is to scan the Layer Properties file
                        Using DwgLay As LayerTable = CType(DwgBse.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                            For Each DidLay As ObjectId In DwgLay
                                Using DwgLpr As LayerTableRecord = CType(DwgTra.GetObject(DidLay, OpenMode.ForRead), LayerTableRecord)
                                    ' Layer "0" cannot be renamed in AutoCAD, so it is never
                                    ' offered.
                                    If Not DwgLpr.Name = "0" Then
                                        If Not RenameLayLst.Contains(DwgLpr.Name) Then
                                            RenameLayLst.Add(DwgLpr.Name)
                                        End If
                                    End If
                                End Using
                            Next DidLay
                        End Using
                        '   Next step is to scan the Block Properties file
                        Using DwgLyt As BlockTable = CType(DwgBse.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                            For Each DidLyt As ObjectId In DwgLyt
                                Using DwgBpr As BlockTableRecord = CType(DwgTra.GetObject(DidLyt, OpenMode.ForRead), BlockTableRecord)
                                    ' Layout names are not stored on the block record, so only
                                    ' records flagged IsLayout are followed to their Layout
                                    ' object. LayoutName is the tab name users see, unlike block
                                    ' names such as *Paper_Space0.
                                    If DwgBpr.IsLayout Then
                                        Using DwgLpr As Layout = CType(DwgTra.GetObject(DwgBpr.LayoutId, OpenMode.ForRead), Layout)
                                            ' The model tab is skipped whatever its case ("Model",
                                            ' "MODEL"). Other names are compared as written.
                                            If Not DwgLpr.LayoutName.ToUpper = "MODEL" Then
                                                If Not RenameLyoLst.Contains(DwgLpr.LayoutName) Then
                                                    RenameLyoLst.Add(DwgLpr.LayoutName)
                                                End If
                                            End If
                                        End Using                                    ' Release the Layout Dictionary Properties
                                    End If
                                End Using                                            ' Release the Block Table Properties
                            Next DidLyt
                        End Using
                        '   And step the remainder scanning the Linetype Properties file
                        Using DwgLtp As LinetypeTable = CType(DwgBse.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
                            For Each DidLtp As ObjectId In DwgLtp
                                Using DwgLpr As LinetypeTableRecord = CType(DwgTra.GetObject(DidLtp, OpenMode.ForRead), LinetypeTableRecord)
                                    ' BYBLOCK and BYLAYER are pseudo linetypes that cannot be
                                    ' renamed, so both are skipped in any case.
                                    If Not DwgLpr.Name.ToUpper = "BYBLOCK" And Not DwgLpr.Name.ToUpper = "BYLAYER" Then
                                        If Not RenameLtpLst.Contains(DwgLpr.Name) Then
                                            RenameLtpLst.Add(DwgLpr.Name)
                                        End If
                                    End If
                                End Using                                ' Release the Linetype Table Properties
                            Next DidLtp
                        End Using  ' Stop scanning the Linetype Properties
                        '   lastly scan the Text Properties file
                        Using DwgTxt As TextStyleTable = CType(DwgBse.TextStyleTableId.GetObject(OpenMode.ForRead), TextStyleTable)
                            For Each DidTxt As ObjectId In DwgTxt
                                Using DwgTpr As TextStyleTableRecord = CType(DwgTra.GetObject(DidTxt, OpenMode.ForRead), TextStyleTableRecord)
                                    If Not RenameTxtLst.Contains(DwgTpr.Name) Then
                                        RenameTxtLst.Add(DwgTpr.Name)
                                    End If
                                End Using
                            Next DidTxt
                        End Using
                        '   1 of 3 reusable properties are the UCS DataFile records
                        Using DwgUcs As UcsTable = CType(DwgBse.UcsTableId.GetObject(OpenMode.ForRead), UcsTable)
                            For Each DidUcs As ObjectId In DwgUcs
                                Using DwgUpr As UcsTableRecord = CType(DwgTra.GetObject(DidUcs, OpenMode.ForRead), UcsTableRecord)
                                    If Not RenameUcsLst.Contains(DwgUpr.Name) Then
                                        RenameUcsLst.Add(DwgUpr.Name)
                                    End If
                                End Using
                            Next DidUcs
                        End Using
                        '   2 of 3 reusable properties are the Views DataFile records
                        Using DwgViw As ViewTable = CType(DwgBse.ViewTableId.GetObject(OpenMode.ForRead), ViewTable)
                            For Each DidViw As ObjectId In DwgViw
                                Using DwgVpr As ViewTableRecord = CType(DwgTra.GetObject(DidViw, OpenMode.ForRead), ViewTableRecord)
                                    If Not RenameVueLst.Contains(DwgVpr.Name) Then
                                        RenameVueLst.Add(DwgVpr.Name)
                                    End If
                                End Using
                            Next DidViw
                        End Using
                    End Using
                End Using
                ' One step per drawing, matching the count given to ProgressInit.
                ProgressBump(ActEdt)                             ' Increment progress bar
            Next indx

            ProgressStop(ActEdt)                                                    ' Close progress bar
            Cursor = Cursors.Default
            ' Set only after every drawing has been read, so a scan stopped part way runs again
            ' from the start on the next click.
            RenameDwgScn = True
        End If

        '  Place the selected item in the Grid Field common enhancement all for the
        '  rest of the code
        Dim Selections As List(Of String) = Nothing
        ' This needs a current row in RenGrd. Its first cell must hold one of the type names
        ' below, spelled exactly as in the Case lines.
        Select Case CStr(RenGrd(0, RenGrd.CurrentRow.Index).Value)
            Case "Block" : Selections = RenameBlkLst
            Case "DimStyle" : Selections = RenameDimLst
            Case "Group" : Selections = RenameGrpLst
            Case "Layer" : Selections = RenameLayLst
            Case "Layout" : Selections = RenameLyoLst
            Case "Linetype" : Selections = RenameLtpLst
            Case "TextStyle" : Selections = RenameTxtLst
            Case "UCS" : Selections = RenameUcsLst
            Case "View" : Selections = RenameVueLst
        End Select
        If Selections Is Nothing Then Exit Sub
        '  sorts the list in an alphabetical order.
        Selections.Sort()
        '  Create a Selection list
        Dim Selection As String = SelectItem("Select",
                                             ToDictionary(Selections, ""),
                                             False)
        '  Check to see if the user selected an item from the selection
        If IsValid(Selection) Then RenGrd(1, RenGrd.CurrentRow.Index).Value = Selection
    End Sub

    Private Sub RenLod_Click(sender As Object, e As EventArgs)
        '  Create file open dialog
        Dim DgnOpen As New OpenFileDialog With {.Filter = "Replace Data Ascii (*.rda)|*.rda",
                                                .Title = "Load Data File"}
        If DgnOpen.ShowDialog = DialogResult.OK Then
            '  Open the file for use
            Const FilInp As Short = 1
            Dim RowMax As Short
            ' File number 1 is fixed. FileOpen throws if that number is already open.
            FileOpen(FilInp, DgnOpen.FileName, Microsoft.VisualBasic.OpenMode.Input)      ' Create an input file channel, Overwriting, global Scope, basic file for ascii data storage
            Try
            '  Input the number of rows and loop for each line from file
            RowMax = CShort(LineInput(FilInp))                                 ' Pick up the maximal number of rows to input
            RenGrd.Rows.Clear()                                                ' Clear the rows
            ' Rows.Add(count) throws when the count is below 1, so a file whose count line is 0
            ' fails here.
            RenGrd.Rows.Add(RowMax)                                            ' Add the correct size of Rows
            For C As Int16 = 0 To RowMax - 1S
                Dim TmpAry() As String = LineInput(FilInp).Split(CChar("¦"))  ' Pick up the line with the delimited information
                For R As Int16 = 0 To 2S                                       ' Do 3 sets of data on each
                    ' A line with fewer than three "¦" fields makes TmpAry(R) throw. Extra fields
                    ' are ignored.
                    RenGrd(R, C).Value = TmpAry(R)
                Next R
            Next C
            Finally
                FileClose(FilInp)
            End Try
            ReplaceListUpdate()
        End If

    End Sub

    Private Sub RenSav_Click(sender As Object, e As EventArgs)
        '  Request the file for the save location
        Dim DgnSav As New SaveFileDialog With {.Filter = "Rename Data Ascii (*.rda)|*.rda",
                                               .Title = "Create Data File"}
        If DgnSav.ShowDialog = DialogResult.OK Then
            '  Open the file for use
            Const FilOut As Short = 1
            Dim SavTmp As String
            FileOpen(FilOut, DgnSav.FileName, Microsoft.VisualBasic.OpenMode.Output)      ' Create an output file channel, Overwriting, global Scope, basic file for ascii data storage
            ' The count line written here is what RenLod_Click reads back as RowMax.
            PrintLine(FilOut, RenGrd.RowCount.ToString)                        ' Get the number of lines that are going to be created
            ' With no rows the loop runs from 0 to -1 and writes only the count line.
            For Y As Int16 = 0 To CShort(RenGrd.RowCount - 1)
                Dim Rd1 As String = CStr(RenGrd(0, Y).Value)
                Dim Rd2 As String = CStr(RenGrd(1, Y).Value)
                Dim Rd3 As String = CStr(RenGrd(2, Y).Value)
                ' A cell value containing "¦" adds a field, and the row misaligns when reloaded.
                ' Empty cells give Nothing, and CStr turns that into an empty string.
                SavTmp = Rd1 & "¦" & Rd2 & "¦" & Rd3
                PrintLine(FilOut, SavTmp)                                      ' Print the line with the lines delimited.
            Next Y
            FileClose(FilOut)
        End If
    End Sub

    Private Sub RenAdd_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.RowAdd(RenGrd)
    End Sub

    Private Sub RenDel_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.RowDelete(RenGrd)
    End Sub
    '   Repath Processing

    Private Sub RepathFilLod_Click(sender As Object, e As EventArgs)               ' Load the repath array list
        Dim DgnOpen As New OpenFileDialog With {.Filter = "Repath Assignment List (*.ral)|*.ral",
                                                .Title = "Load Data File"}
        If DgnOpen.ShowDialog = DialogResult.OK Then
            '   Open the file for use
            Const FilInp As Short = 1
            Dim RowMax As Short
            FileOpen(FilInp, DgnOpen.FileName, Microsoft.VisualBasic.OpenMode.Input)             ' Create an input file channel, Overwriting, global Scope, basic file for ascii data storage
            Try
            '   Input the number of rows And loop for each line from file
            RowMax = CShort(LineInput(FilInp))                                        ' Pick up the maximal number of rows to input
            RepathPrcGrd.Rows.Clear()                                                 ' Clear the rows
            ' As with the rename list, a count of 0 makes Rows.Add throw.
            RepathPrcGrd.Rows.Add(RowMax)                                             ' Add the correct size of Rows
            For Y As Int16 = 0 To RowMax - 1S
                ' The column count comes from the grid as it is now. A file saved from a grid with
                ' a different number of columns is read back shifted.
                For X As Int16 = 0 To CShort(RepathPrcGrd.ColumnCount - 1)
                    RepathPrcGrd(X, Y).Value = LineInput(FilInp)
                Next X
            Next Y
            Finally
                FileClose(FilInp)
            End Try
            ReplaceListUpdate()
        End If
    End Sub                                                                             ' Request location for the load of the data structure

    Private Sub RepathFilSav_Click(sender As Object, e As EventArgs)               ' Save the data repath list
        '   Request the file for the save location
        Dim DgnSav As New SaveFileDialog With {.Filter = "Repath Assignment List (*.ral)|*.ral",
                                               .Title = "Create Data File"}
        If DgnSav.ShowDialog = DialogResult.OK Then
            '  Open the file for use
            Const FilOut As Short = 1
            FileOpen(FilOut, DgnSav.FileName, Microsoft.VisualBasic.OpenMode.Output)             ' Create an output file channel, Overwriting, global Scope, basic file for ascii data storage
            ' The count is written first so the loader can size the grid before reading cells.
            PrintLine(FilOut, RepathPrcGrd.RowCount.ToString)
            For Y As Int16 = 0 To CShort(RepathPrcGrd.RowCount - 1)
                For X As Int16 = 0 To CShort(RepathPrcGrd.ColumnCount - 1)
                    ' Each cell takes a line of its own, so a value that contains a line break
                    ' splits into two lines and shifts every later cell on reload.
                    PrintLine(FilOut, RepathPrcGrd(X, Y).Value)
                Next X
            Next Y
            FileClose(FilOut)
        End If
    End Sub                                                                             ' Save point for the save of the data structure

    Private Sub RepathRowClr_Click(sender As Object, e As EventArgs)               ' Clear the rows of the grid view
        RepathPrcGrd.Rows.Clear()
    End Sub

    Private Sub RepathRowAdd_Click(sender As Object, e As EventArgs)               ' Add rows to the grid view
        SupExtDataGrid.RowAdd(RepathPrcGrd)
    End Sub

    Private Sub RepathRowDel_Click(sender As Object, e As EventArgs)               ' Delete rows in the grid view
        SupExtDataGrid.RowDelete(RepathPrcGrd)
    End Sub

    Private Sub ReplaceAdd_Click(sender As Object, e As EventArgs)                   ' Allows adding or updates to the list
        ' The record is filled from the current entry controls. The fields are set again on every
        ' add.
        ReplaceTemp.ObjTyp = RepObjTyp.Text                                                                   ' Set the Temp Object Type
        ReplaceTemp.FndDat = ReplaceGrd2Str(ReplaceFndGrd)                                                    ' Set the Temp Finding String
        ReplaceTemp.RepDat = ReplaceGrd2Str(ReplaceRepGrd)                                                    ' Set the Temp Replacement String
        ReplaceData.Add(ReplaceTemp)                                                                          ' Add the replacement data to the record set
        ReplaceListUpdate()                                                                                   ' Update the item list
        ' Resetting to "*" and clearing both grids readies the controls for the next record.
        RepObjTyp.Text = "*"                                                                                  ' Clear the Object Type
        ReplaceFndGrd.Rows.Clear()                                                                            ' Clear the Finding Grid
        ReplaceRepGrd.Rows.Clear()                                                                            ' Clear the Replacing Grid
        ' Marks that no record is being edited, since the record has just been added.
        ReplaceEdit = False                                                                                   ' Flag that the edit has been completed
    End Sub

    Private Sub ReplaceClear_Click(sender As Object, e As EventArgs)               ' Clear the item list
        ' This empties the records and refreshes ReplacePrcLst to match.
        ReplaceData.Clear()                                                                                   ' Clear the items in the replace data
        ReplaceListUpdate()                                                                                   ' Update the item list
        RepObjTyp.Text = "*"                                                                                  ' Clear the Object Type
        ReplaceFndGrd.Rows.Clear()                                                                            ' Clear the Finding Grid
        ReplaceRepGrd.Rows.Clear()                                                                            ' Clear the Replacing Grid
    End Sub

    Private Sub ReplaceDelete_Click(sender As Object, e As EventArgs)             ' Set the item to be deleted
        ' SelectedIndex is -1 when nothing is selected, so both checks are needed before removing.
        If ReplacePrcLst.Items.Count > 0 AndAlso ReplacePrcLst.SelectedIndex >= 0 Then
            ' Removal by list position only works while ReplacePrcLst shows ReplaceData in the
            ' same order, with one item per record.
            ReplaceData.RemoveAt(ReplacePrcLst.SelectedIndex)
            ReplaceListUpdate()
        End If
    End Sub
End Class
