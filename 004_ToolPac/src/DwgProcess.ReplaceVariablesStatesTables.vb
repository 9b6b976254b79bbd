' Handles the form's replace, variable, layer-state and tables tabs, with each button handler
' filling a DataGridView from a file, a user prompt, the running AutoCAD session or cached text
' records, or passing a grid to shared row and output helpers. The replace tab writes the
' ReplaceData list to a line-based file and expands delimited strings into three-column grid rows.
' The variables tab reads the system variable named in the current row and writes its formatted
' value back into that row. The tables tab rebuilds its result grid's columns from a field list
' for each type, then fills rows from the TablesDatLst records that start with the chosen type
' name.
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Result grid for the tables tab; its rows and columns are discarded and recreated every time
    ''' an object type is chosen.
    ''' </summary>
    Friend WithEvents TablesResGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TablesObjTyp As System.Windows.Forms.ToolStripComboBox
    ''' <summary>
    ''' Layer state command list: column 0 holds the command name taken from StaCmd, and column 1
    ''' holds that command's argument text.
    ''' </summary>
    Friend WithEvents StaGrd As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Column 0 holds a system variable name and column 1 holds the value text that VarGet_Click
    ''' writes.
    ''' </summary>
    Friend WithEvents VarGrd As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Its Text selects the StaAdd_Click branch; text matching none of the six names there adds no
    ''' row.
    ''' </summary>
    Friend WithEvents StaCmd As System.Windows.Forms.ToolStripComboBox

    ''' <summary>
    ''' Writes the entry count on the first line, then three lines per entry (object type, find
    ''' text, replace text), so a reader can take the count and then read exactly that many triples.
    ''' </summary>
    Private Sub ReplaceSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Using SavFilDlg As New SaveFileDialog
            SavFilDlg.Filter = "All Supported Formats|*.frd;*.fru|Find Replace Data (*.frd)|*.frd|Find Replace Unicode (*.fru)|*.fru"
            SavFilDlg.Title = "Create Data File"
            If SavFilDlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            Dim FilEncoding As System.Text.Encoding = System.Text.Encoding.Default
            ' A name ending in FRU, in any letter case, is written as UTF-16 Unicode, and every
            ' other name, including .frd, uses Encoding.Default.
            If SavFilDlg.FileName.ToUpper.EndsWith("FRU") Then FilEncoding = System.Text.Encoding.Unicode
            Using CmdFile As New System.IO.StreamWriter(SavFilDlg.FileName, False, FilEncoding)
                With CmdFile
                    .WriteLine(ReplaceData.Count.ToString)
                    For Each ReplaceTemp In ReplaceData
                        CmdFile.WriteLine(ReplaceTemp.ObjTyp)
                        CmdFile.WriteLine(ReplaceTemp.FndDat)
                        CmdFile.WriteLine(ReplaceTemp.RepDat)
                    Next
                End With
                CmdFile.Close()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Sorts ReplaceData with its default ordering, then refreshes the list display so it shows the
    ''' new order.
    ''' </summary>
    Private Sub ReplaceSort_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ReplaceData.Sort()
        ReplaceListUpdate()
    End Sub
    ''' <summary>
    ''' Splits DatStr on ¦ into records and each record on » into fields, and only fields 0 to 2 are
    ''' read, so every record needs at least three. For example, "TEXT»A»B¦MTEXT»C»D" gives two
    ''' rows.
    ''' </summary>
    Private Sub ReplaceStr2Grd(ByVal GrdObj As DataGridView, ByVal DatStr As String)
        GrdObj.Rows.Clear()
        ' The grid is cleared first, so a string that IsValid rejects leaves it empty.
        If IsValid(DatStr) = False Then Exit Sub
        Dim StrAry() As String = DatStr.Split("¦"c)
        Dim StrRec() As String
        For Cnt As Integer = 0 To StrAry.Length - 1
            StrRec = StrAry(Cnt).Split("»"c)
            GrdObj.Rows.Add(StrRec(0), StrRec(1), StrRec(2))
        Next
    End Sub
    ''' <summary>
    ''' Commits each edit as soon as the cell becomes dirty, so a checkbox or combo change reaches
    ''' the cell value at once instead of when the cell loses focus.
    ''' </summary>
    Private Sub ReplaceFndGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        If ReplaceFndGrd.IsCurrentCellDirty Then ReplaceFndGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
    ''' <summary>
    ''' Immediate commit for the replace grid, as for the find grid.
    ''' </summary>
    Private Sub ReplaceRepGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        If ReplaceRepGrd.IsCurrentCellDirty Then ReplaceRepGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub VarAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RowAdd(VarGrd)
    End Sub
    ''' <summary>
    ''' Immediate commit for the variable grid, so a typed name is in the cell value before
    ''' VarGet_Click reads it.
    ''' </summary>
    Private Sub VarGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        If VarGrd.IsCurrentCellDirty Then VarGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
    Private Sub VarDel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RowDelete(VarGrd)
    End Sub
    Private Sub VarGet_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' An empty grid has no current row to read a name from.
        If VarGrd.RowCount <= 0 Then Exit Sub
        Dim VarDatTyp As VariantType
        Dim VarDatStr As String = ""
        Dim VariableVal As Object = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(VarGrd.Item(0, VarGrd.CurrentRow.Index).Value)
        ' Points become Double arrays so that they reach the array branch below.
        If TypeOf VariableVal Is Point3d Then
            VariableVal = DirectCast(VariableVal, Point3d).ToArray()
        ElseIf TypeOf VariableVal Is Point2d Then
            VariableVal = DirectCast(VariableVal, Point2d).ToArray()
        End If
        ' VarType of a Double array is Double Or Array (5 + 8192 = 8197), which is the value the
        ' third Case matches.
        VarDatTyp = VarType(VariableVal)
        Select Case VarDatTyp
            Case VariantType.Double
                VarDatStr = FormatSig(CDbl(VariableVal), 16)
            Case VariantType.Short, VariantType.Integer, VariantType.String, VariantType.Long
                VarDatStr = CStr(VariableVal)
            Case (VariantType.Double Or VariantType.Array)
                VarDatStr = FormatSig(CDbl(VariableVal(0)), 16) & "," & _
                            FormatSig(CDbl(VariableVal(1)), 16)
                ' An upper bound of 2 means a three-element array from a Point3d, so Z is
                ' appended; a Point2d gives only X and Y, such as "1,2".
                If UBound(VariableVal) = 2 Then
                    VarDatStr = VarDatStr & "," & FormatSig(CDbl(VariableVal(2)), 16)
                End If
            ' Any other type, such as Boolean, leaves VarDatStr empty after the message, so column
            ' 1 is blanked.
            Case Else
                MsgBox("Unrecognized Variable Type - Contact AlreMex!", MsgBoxStyle.Exclamation)
        End Select
        VarGrd.Item(1, VarGrd.CurrentRow.Index).Value = VarDatStr
    End Sub
    ''' <summary>
    ''' Loads a .tvl list into the variable grid, using the same filter text that VarSav_Click saves
    ''' with.
    ''' </summary>
    Private Sub VarLod_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FileLoad(VarGrd, "ToolPac Variable List (*.tvl)", "")
    End Sub
    Private Sub VarNew_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        VarGrd.Rows.Clear()
    End Sub
    Private Sub VarPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SendToBrowser(VarGrd)
    End Sub
    Private Sub VarSav_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FileSave(VarGrd, "ToolPac Variable List (*.tvl)")
    End Sub
    ''' <summary>
    ''' Adds one row pairing StaCmd.Text with its argument; Describe and Rename store the NAME=value
    ''' text exactly as typed, with no check that it contains an equal sign.
    ''' </summary>
    Private Sub StaAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case StaCmd.Text
            Case "Delete"
                Dim StaNamStr As String = InputWindow("Layer State Name:", Me.Text, "")
                If IsValid(StaNamStr) = False Then Exit Sub
                StaGrd.Rows.Add(StaCmd.Text, StaNamStr)
            Case "Describe"
                Dim DscRecStr As String = InputWindow("Enter layer state name followed by an equal" & vbCrLf &
                                                      "sign and the description to use, such as:" & vbCrLf & vbCrLf &
                                                      "STATENAME=New Description for State", Me.Text, "")
                If IsValid(DscRecStr) = False Then Exit Sub
                StaGrd.Rows.Add(StaCmd.Text, DscRecStr)
            Case "Export"
                ' Export stores a folder path, and the browser opens at the current directory.
                Dim FolDlg As New FolderBrowserDialog
                With FolDlg
                    .Description = "Select Folder"
                    .ShowNewFolderButton = False
                    .SelectedPath = CurDir()
                    If .ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
                    StaGrd.Rows.Add(StaCmd.Text, .SelectedPath)
                End With
            ' Import adds one row for each chosen .las file, so a multi-select can add several
            ' rows at once.
            Case "Import"
                Dim OpnFilDlg As New OpenFileDialog
                OpnFilDlg.Filter = "AutoCAD Layer State Files (*.las)|*.las"
                OpnFilDlg.Title = "Select Data Files"
                OpnFilDlg.Multiselect = True
                If OpnFilDlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
                For Each FilNam As String In OpnFilDlg.FileNames
                    StaGrd.Rows.Add(StaCmd.Text, FilNam)
                Next
            Case "Rename"
                Dim NamStr As String = InputWindow("Enter old layer state name followed by an equal" & vbCrLf &
                                                   "sign and the new state name to use, such as:" & vbCrLf & vbCrLf &
                                                   "OLDNAME=NEWNAME", Me.Text, "")
                If IsValid(NamStr) = False Then Exit Sub
                StaGrd.Rows.Add(StaCmd.Text, NamStr)
            Case "Restore"
                Dim StaNamStr As String = InputWindow("Layer State Name:", Me.Text, "")
                If IsValid(StaNamStr) = False Then Exit Sub
                StaGrd.Rows.Add(StaCmd.Text, StaNamStr)
        End Select
    End Sub
    Private Sub StaMup_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MoveRowsUp(StaGrd)
    End Sub
    Private Sub StaMdn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MoveRowsDown(StaGrd)
    End Sub
    Private Sub StaNew_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        StaGrd.Rows.Clear()
    End Sub
    'Beginning of Tables Menu tab management subroutines
    Private TablesDatLst As List(Of String)
    ''' <summary>
    ''' Maps the chosen type to a pipe-separated field list, creates one column per field (named
    ''' with a leading underscore so it can be found again later), then adds a row for each matching
    ''' TablesDatLst record.
    ''' </summary>
    Private Sub TablesObjTyp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Nothing happens until records are loaded and a type is chosen.
        If TablesDatLst.Count <= 0 OrElse IsValid(TablesObjTyp.Text) = False Then Exit Sub
        Dim FldLst As String = ""
        Select Case TablesObjTyp.Text
            Case "AppID"
                FldLst = "Name|Drawing"
            Case "Block"
                FldLst = "Name|HasAtt|Explodable|IsAnonymous|IsDynamicBlock|IsLayout|OriginX|OriginY|OriginZ|Description|Drawing"
            Case "DimStyle"
                FldLst = "Name|Drawing"
            Case "Group"
                FldLst = "Name|IsAnonymous|NumEntities|Selectable|Drawing"
            Case "Layer"
                FldLst = "Name|On|Freeze|Lock|Color|Linetype|Lineweight|PlotStyle|Plot|Description|Used|Drawing"
            Case "Layout"
                FldLst = "Name|CanonicalMediaName|CurrentStyleSheet|CustomPrintScale|DrawViewportsFirst|PlotAsRaster|PlotCentered|PlotConfigurationName|" &
                         "PlotHidden|PlotOrigin|PlotPaperMargins|PlotPaperSize|PlotPaperUnits|PlotPlotStyles|PlotRotation|PlotSettingsName|PlotWindowArea|" &
                         "PlotWireframe|PrintLineweights|ScaleLineweights|UseStandardScale|Drawing"
            Case "Linetype"
                FldLst = "Name|AsciiDescription|Comments|IsScaledToFit|NumDashes|PatternLength|Drawing"
            Case "Properties"
                FldLst = "Title|Subject|Author|Keywords|Comments|LastSavedBy|RevisionNumber|Custom|Drawing"
            Case "TableStyle"
                FldLst = "Name|FlowDirection|HorizontalCellMargin|IsHeaderSuppressed|IsTitleSuppressed|VerticalCellMargin|Description|Drawing"
            Case "TextStyle"
                FldLst = "Name|BigFontFileName|FileName|Font|IsShapeFile|IsVertical|ObliquingAngle|PriorSize|TextSize|Drawing"
            Case "UCS"
                FldLst = "Name|Origin|XAxis|YAxis|Drawing"
            Case "View"
                FldLst = "Name|CategoryName|IsPaperspaceView|IsUcsAssociatedToView|LayerState|LayoutName|Drawing"
            Case "Xref"
                FldLst = "Name|PathName|Drawing"
        End Select
        ' A type missing from the Select Case leaves FldLst empty and the grid unchanged.
        If IsValid(FldLst) Then
            Cursor = Cursors.WaitCursor
            ' Layout is suspended while rows are added in bulk, and the wait cursor shows during
            ' the rebuild.
            TablesResGrd.SuspendLayout()
            TablesResGrd.Rows.Clear()
            TablesResGrd.Columns.Clear()
            Dim FldAry() As String = FldLst.Split("|"c)
            For Each FldStr As String In FldAry
                TablesResGrd.Columns.Add("_" & FldStr, FldStr)
            Next
            For Each StrRowDat As String In TablesDatLst
                ' Field 0 of a record is the type name and is skipped, and field n goes into
                ' column n-1, so "Layer¦0¦True" puts 0 under Name and True under On.
                If StrRowDat.StartsWith(TablesObjTyp.Text) Then
                    TablesResGrd.Rows.Add()
                    Dim RowDatAry() As String = StrRowDat.Split("¦"c)
                    ' The row is added empty first and then filled by addressing the last row
                    ' index.
                    Dim LstIdx As Integer = TablesResGrd.RowCount - 1
                    For Idx As Int16 = 1 To RowDatAry.Length - 1
                        TablesResGrd.Item(Idx - 1, LstIdx).Value = RowDatAry(Idx)
                    Next
                End If
            Next
            ' Autosizing is set after the fill so that column widths fit the loaded text.
            For Each FldStr As String In FldAry
                TablesResGrd.Columns.Item("_" & FldStr).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Next
            TablesResGrd.ResumeLayout()
            Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Each tables output button passes the same result grid to a shared helper, so whatever type
    ''' is currently shown is what gets copied or exported.
    ''' </summary>
    Private Sub TablesClpCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Copy(TablesResGrd)
    End Sub
    Private Sub TablesFilSav_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SendToFile(TablesResGrd)
    End Sub
    Private Sub TablesPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SendToBrowser(TablesResGrd)
    End Sub
    Private Sub TablesDrwTbl_Click(sender As Object, e As EventArgs)
        SendToTable(TablesResGrd)
    End Sub
    Private Sub TablesExpExl_Click(sender As Object, e As EventArgs)
        SendToExcel(TablesResGrd, False)
    End Sub
    Private Sub TablesExpWrd_Click(sender As Object, e As EventArgs)
        SendToWord(TablesResGrd, False)
    End Sub

    ''' <summary>
    ''' Holds one replace entry's object type, find text and replace text, under the same three
    ''' field names that ReplaceSave_Click writes for each entry.
    ''' </summary>
    Private Structure RepRec
        Public ObjTyp As String
        Public FndDat As String
        Public RepDat As String
    End Structure

End Class
