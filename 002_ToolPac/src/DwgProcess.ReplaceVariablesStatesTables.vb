' Event handlers for several tabs of a WinForms tool form that works with the IntelliCAD
' application. The find/replace tab writes ReplaceData to a line-based text file and unpacks
' packed strings into a grid. The variable tab reads system variables into a grid. The layer-state
' tab builds a list of command rows. The tables tab rebuilds TablesResGrd from records already
' stored in TablesDatLst, filtered by the chosen object type, and then exports that grid.
' TablesDatLst must be filled before an object type is chosen, or nothing is shown.
#Region "Imports Statements"
Imports System.IO

Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.DatabaseServices
Imports IntelliCAD.EditorInput
Imports IntelliCAD.Geometry
Imports IntelliCAD.Runtime
Imports IcadApp = IntelliCAD.ApplicationServices.Core.Application
#End Region

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

#Region "Replace Code"
    ''' <summary>
    ''' One find/replace entry: object type, text to find and replacement text, saved to file as
    ''' three consecutive lines.
    ''' </summary>
    Private Structure RepRec
        Dim ObjTyp As String
        Dim FndDat As String
        Dim RepDat As String
    End Structure

    ''' <summary>
    ''' Writes a count line, then three lines per record in list order, so two records give a
    ''' seven-line file; any reader must use the same layout.
    ''' </summary>
    Private Sub ReplaceSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceSave.Click
        Using SaveFileDialog As New SaveFileDialog
            SaveFileDialog.Filter = "All Supported Formats|*.frd;*.fru|Find Replace Data (*.frd)|*.frd|Find Replace Unicode (*.fru)|*.fru"
            SaveFileDialog.Title = "Create Data File"
            ' ShowDialog returns a DialogResult - see if OK was clicked
            If (SaveFileDialog.ShowDialog() = DialogResult.OK) Then
                ' create the encoding
                Dim encoding As System.Text.Encoding = System.Text.Encoding.Default
                ' The extension picks the encoding: names ending in FRU in any case get UTF-16
                ' through Encoding.Unicode, and all others use the system default code page, so
                ' only .fru files keep characters outside that code page.
                If SaveFileDialog.FileName.ToUpper.EndsWith("FRU") Then
                    encoding = System.Text.Encoding.Unicode
                End If

                ' initialize the streamwriter
                Using writer As StreamWriter = New StreamWriter(SaveFileDialog.FileName, False, encoding)
                    With writer
                        ' write to the file
                        .WriteLine(ReplaceData.Count.ToString)
                        For Each ReplaceTemp In ReplaceData
                            writer.WriteLine(ReplaceTemp.ObjTyp)
                            writer.WriteLine(ReplaceTemp.FndDat)
                            writer.WriteLine(ReplaceTemp.RepDat)
                        Next
                        ' close the file
                        .Close()
                    End With
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Sorts ReplaceData in place and then redraws the list from it; without ReplaceListUpdate the
    ''' display would keep the old order until the next refresh.
    ''' </summary>
    Private Sub ReplaceSort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceSort.Click
        ReplaceData.Sort()
        ReplaceListUpdate()
    End Sub

    ''' <summary>
    ''' Rebuilds a three-column grid from a packed string with records split by ¦ and fields by »,
    ''' so "A»B»C¦D»E»F" gives two rows. Fields past the third are ignored, a record with fewer than
    ''' three fields raises IndexOutOfRangeException, and input that fails IsValid leaves the grid
    ''' empty.
    ''' </summary>
    Private Sub ReplaceStr2Grd(ByVal GrdObj As DataGridView, ByVal DatStr As String)
        GrdObj.Rows.Clear()
        If IsValid(DatStr) Then
            For Each S As String In DatStr.Split("¦"c)
                Dim F() As String = S.Split("»"c)
                GrdObj.Rows.Add(F(0), F(1), F(2))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Commits the edit as soon as the cell turns dirty, so checkbox or combo changes reach the
    ''' cell value at once instead of when focus leaves the cell.
    ''' </summary>
    Private Sub ReplaceFndGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceFndGrd.CurrentCellDirtyStateChanged
        If ReplaceFndGrd.IsCurrentCellDirty Then
            ReplaceFndGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Same immediate commit for the replacement grid.
    ''' </summary>
    Private Sub ReplaceRepGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceRepGrd.CurrentCellDirtyStateChanged
        If ReplaceRepGrd.IsCurrentCellDirty Then
            ReplaceRepGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
#End Region
#Region "DwgEls Code"
#End Region
#Region "Plot Code"
#End Region
#Region "Variable Monitor Code"
    Private Sub VarAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarAdd.Click
        RowAdd(VarGrd)
    End Sub

    Private Sub VarGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarGrd.CurrentCellDirtyStateChanged
        If VarGrd.IsCurrentCellDirty Then
            VarGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub VarDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarDel.Click
        RowDelete(VarGrd)
    End Sub

    ''' <summary>
    ''' Looks up the system variable named in column 0 of the current row and writes its text form
    ''' into column 1 of that row.
    ''' </summary>
    Private Sub VarGet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarGet.Click
        If VarGrd.RowCount > 0 Then
            Dim StrVarVal As String = ""
            Dim SysVal As Object = IcadApp.GetSystemVariable(CStr(VarGrd(0, VarGrd.CurrentRow.Index).Value))
            ' Points become double arrays so that they are formatted by the array case below.
            If TypeOf SysVal Is Point3d Then
                SysVal = DirectCast(SysVal, Point3d).ToArray()
            ElseIf TypeOf SysVal Is Point2d Then
                SysVal = DirectCast(SysVal, Point2d).ToArray()
            End If
            ' VarType gives 5 for Double, and an array of doubles gives Array Or Double, which is
            ' 8192 + 5 = 8197 and matches the third case.
            Select Case VarType(SysVal)
                Case VariantType.Double
                    StrVarVal = FormatSig(CDbl(SysVal), 16)
                Case VariantType.Integer, VariantType.Long, VariantType.Short, VariantType.String
                    StrVarVal = CStr(SysVal)
                Case VariantType.Array Or VariantType.Double
                    StrVarVal = FormatSig(CDbl(SysVal(0)), 16) & "," & FormatSig(CDbl(SysVal(1)), 16)
                    ' An upper bound of 2 means three elements, so a Point3d yields "x,y,z" and a
                    ' Point2d yields "x,y".
                    If UBound(SysVal) = 2 Then
                        StrVarVal &= "," & FormatSig(CDbl(SysVal(2)), 16)
                    End If
                ' For any other type, such as Boolean, the message is shown and StrVarVal stays
                ' "", so the value cell is overwritten with an empty string.
                Case Else
                    MsgBox("Unrecognized Variable Type - Contact AlreMex!", vbExclamation)
            End Select
            VarGrd.Item(1, VarGrd.CurrentRow.Index).Value = StrVarVal
        End If
    End Sub

    Private Sub VarLod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarLod.Click
        ' Uses the same .tvl filter text as VarSav, so saved lists can be loaded back.
        FileLoad(VarGrd, "ToolPac Variable List (*.tvl)", "")
    End Sub

    Private Sub VarNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarNew.Click
        VarGrd.Rows.Clear()
    End Sub

    Private Sub VarPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarPrt.Click
        SendToBrowser(VarGrd)
    End Sub

    Private Sub VarSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarSav.Click
        FileSave(VarGrd, "ToolPac Variable List (*.tvl)")
    End Sub
#End Region
#Region "Layer States Code"
    ''' <summary>
    ''' Adds a row of (command, argument) to StaGrd for the command chosen in StaCmd. The argument
    ''' is a state name, a NAME=value string, a folder path or a .las file path. A cancelled dialog
    ''' or input that fails IsValid adds no row.
    ''' </summary>
    Private Sub StaAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StaAdd.Click
        Dim ReturnVal As String
        Select Case StaCmd.Text
            Case "Delete"
                ReturnVal = InputWindow("Layer State Name:", Me.Text, "")
                If IsValid(ReturnVal) Then
                    StaGrd.Rows.Add(StaCmd.Text, ReturnVal)
                End If
            Case "Describe"
                ' The text is stored whole, in the form STATENAME=Description; nothing here splits
                ' it or checks for the equals sign.
                ReturnVal = InputWindow("Enter layer state name followed by an equal" & vbCrLf & _
                                       "sign and the description to use, such as:" & vbCrLf & vbCrLf & _
                                       "STATENAME=New Description for State", Me.Text, "")
                If IsValid(ReturnVal) Then
                    StaGrd.Rows.Add(StaCmd.Text, ReturnVal)
                End If
            Case "Export"
                Dim FolderBrowserDialog As New FolderBrowserDialog()
                With FolderBrowserDialog
                    .Description = "Select Folder"
                    .ShowNewFolderButton = False
                    ' The folder dialog starts at the process's current directory.
                    .SelectedPath = CurDir()
                    If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                    StaGrd.Rows.Add(StaCmd.Text, .SelectedPath)
                End With
            Case "Import"
                Dim OpenFileDialog As New OpenFileDialog()
                OpenFileDialog.Filter = "AutoCAD Layer State Files (*.las)|*.las"
                OpenFileDialog.Title = "Select Data Files"
                OpenFileDialog.Multiselect = True
                If OpenFileDialog.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                ' With Multiselect on, each chosen file becomes its own Import row.
                For Each FileName As String In OpenFileDialog.FileNames
                    StaGrd.Rows.Add(StaCmd.Text, FileName)
                Next
            Case "Rename"
                ReturnVal = InputWindow("Enter old layer state name followed by an equal" & vbCrLf & _
                                        "sign and the new state name to use, such as:" & vbCrLf & vbCrLf & _
                                        "OLDNAME=NEWNAME", Me.Text, "")
                If IsValid(ReturnVal) Then
                    StaGrd.Rows.Add(StaCmd.Text, ReturnVal)
                End If
            Case "Restore"
                ReturnVal = InputWindow("Layer State Name:", Me.Text, "")
                If IsValid(ReturnVal) Then
                    StaGrd.Rows.Add(StaCmd.Text, ReturnVal)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Row order in StaGrd can be changed only through these move buttons or by clearing and
    ''' re-adding rows.
    ''' </summary>
    Private Sub StaMup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StaMup.Click
        MoveRowsUp(StaGrd)
    End Sub

    Private Sub StaMdn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StaMdn.Click
        MoveRowsDown(StaGrd)
    End Sub

    Private Sub StaNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StaNew.Click
        StaGrd.Rows.Clear()
    End Sub
#End Region
#Region "Tables Code"

    ''' <summary>
    ''' Runs on each object-type change. It picks the column list for the type, recreates the grid
    ''' columns, and copies in every TablesDatLst record for that type. A type with no entry below
    ''' leaves ColList empty, so the grid is left as it was.
    ''' </summary>
    Private Sub TablesObjTyp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TablesObjTyp.SelectedIndexChanged
        If TablesDatLst.Count > 0 AndAlso IsValid(TablesObjTyp.Text) Then
            Dim ColList As String = ""
            Select Case TablesObjTyp.Text
                Case "AppID" : ColList = "Name|Drawing"
                Case "Block" : ColList = "Name|HasAtt|Explodable|IsAnonymous|IsDynamicBlock|IsLayout|OriginX|OriginY|OriginZ|Description|Drawing"
                Case "DimStyle" : ColList = "Name|Drawing"
                Case "Group" : ColList = "Name|IsAnonymous|NumEntities|Selectable|Drawing"
                Case "Layer" : ColList = "Name|On|Freeze|Lock|Color|Linetype|Lineweight|PlotStyle|Plot|Description|Used|Drawing"
                Case "Layout" : ColList = "Name|CanonicalMediaName|CurrentStyleSheet|CustomPrintScale|DrawViewportsFirst|PlotAsRaster|" & _
                                     "PlotCentered|PlotConfigurationName|PlotHidden|PlotOrigin|PlotPaperMargins|PlotPaperSize|PlotPaperUnits|" & _
                                     "PlotPlotStyles|PlotRotation|PlotSettingsName|PlotWindowArea|PlotWireframe|PrintLineweights|ScaleLineweights|" & _
                                     "UseStandardScale|Drawing"
                Case "Linetype" : ColList = "Name|AsciiDescription|Comments|IsScaledToFit|NumDashes|PatternLength|Drawing"
                Case "Properties" : ColList = "Title|Subject|Author|Keywords|Comments|LastSavedBy|RevisionNumber|Custom|Drawing"
                Case "TableStyle" : ColList = "Name|FlowDirection|HorizontalCellMargin|IsHeaderSuppressed|IsTitleSuppressed|" & _
                                     "VerticalCellMargin|Description|Drawing"
                Case "TextStyle" : ColList = "Name|BigFontFileName|FileName|Font|IsShapeFile|IsVertical|ObliquingAngle|PriorSize|TextSize|Drawing"
                Case "UCS" : ColList = "Name|Origin|XAxis|YAxis|Drawing"
                Case "View" : ColList = "Name|CategoryName|IsPaperspaceView|IsUcsAssociatedToView|LayerState|LayoutName|Drawing"
                Case "Xref" : ColList = "Name|PathName|Drawing"
            End Select
            If IsValid(ColList) Then
                Cursor = Cursors.WaitCursor
                TablesResGrd.SuspendLayout()
                TablesResGrd.Rows.Clear()
                TablesResGrd.Columns.Clear()
                ' Each column gets the name "_" plus its header, so "Name" becomes "_Name"; the
                ' auto-size loop below finds columns by that key.
                Dim ColArr() As String = ColList.Split("|"c)
                For Each Col As String In ColArr
                    TablesResGrd.Columns.Add("_" & Col, Col)
                Next
                For Each Rec As String In TablesDatLst
                    ' Matching tests the start of the whole record, not an exact comparison of its
                    ' first field.
                    If Rec.StartsWith(TablesObjTyp.Text) Then
                        TablesResGrd.Rows.Add()
                        ' Field 0 holds the type, and fields 1 onward fill columns 0 onward;
                        ' "Layer¦0¦True" puts "0" under Name and "True" under On. Fewer fields
                        ' leave the trailing cells empty.
                        Dim FldArr() As String = Rec.Split("¦"c)
                        Dim RowIdx As Integer = TablesResGrd.RowCount - 1
                        For Idx As Int16 = 1 To FldArr.Length - 1
                            TablesResGrd(Idx - 1, RowIdx).Value = FldArr(Idx)
                        Next
                    End If
                Next
                ' Auto-size is set only after all rows are in, while layout is still suspended, so
                ' widths are measured against the full content.
                For Each Col As String In ColArr
                    TablesResGrd.Columns("_" & Col).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Next
                TablesResGrd.ResumeLayout()
                Cursor = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each output button acts on TablesResGrd as displayed, so it carries only the currently
    ''' selected object type's rows and columns.
    ''' </summary>
    Private Sub TablesClpCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TablesClpCpy.Click
        Copy(TablesResGrd)
    End Sub

    Private Sub TablesFilSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TablesFilSav.Click
        SendToFile(TablesResGrd)
    End Sub

    Private Sub TablesPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TablesPrint.Click
        SendToBrowser(TablesResGrd)
    End Sub

    Private Sub TablesDrwTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TablesDrwTbl.Click
        SendToTable(TablesResGrd)
    End Sub

    Private Sub TablesExpExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TablesExpExl.Click
        SendToExcel(TablesResGrd, False)
    End Sub

    Private Sub TablesExpWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TablesExpWrd.Click
        SendToWord(TablesResGrd, False)
    End Sub
#End Region
End Class
