Imports Autodesk.AutoCAD.ApplicationServices			'Application

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    Friend WithEvents TablesResGrd As DataGridView
    Friend WithEvents TablesObjTyp As ToolStripComboBox
    Friend WithEvents StaGrd As DataGridView
    Friend WithEvents StaCmd As ToolStripComboBox

#Region "Dialogs"
    Private Structure RepRec	'Define Replacement Array List Structure
		Dim ObjTyp, FndDat, RepDat As String				'Object type, Find Data, and Replacement Data Fields
	End Structure											'Replacement Structure
#End Region
#Region "Tables"
    Private Sub TablesObjTyp_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
		' The table data list must be assigned before a type is chosen, since its count is read
		' first.
		If TablesDatLst.Count > 0 AndAlso IsValid(TablesObjTyp.Text) Then								'Have Valid Data
			Dim FldNam As String = ""							'Start with No Fields
			Select Case TablesObjTyp.Text
				Case "AppID"										'AppID
					FldNam = "Name|Drawing"
				Case "Block"										'Block
					FldNam = "Name|HasAtt|Explodable|IsAnonymous|IsDynamicBlock|IsLayout|OriginX|OriginY|OriginZ|Description|Drawing"
				Case "DimStyle"										'DimStyle
					FldNam = "Name|Drawing"
				Case "Group"										'Group
					FldNam = "Name|IsAnonymous|NumEntities|Selectable|Drawing"
				Case "Layer"										'Layer
					FldNam = "Name|On|Freeze|Lock|Color|Linetype|Lineweight|PlotStyle|Plot|Description|Used|Drawing"
				Case "Layout"										'Layout
					FldNam = "Name|CanonicalMediaName|CurrentStyleSheet|CustomPrintScale|DrawViewportsFirst|PlotAsRaster|PlotCentered" _
					 & "|PlotConfigurationName|PlotHidden|PlotOrigin|PlotPaperMargins|PlotPaperSize|PlotPaperUnits|PlotPlotStyles|PlotRotation" _
					 & "|PlotSettingsName|PlotWindowArea|PlotWireframe|PrintLineweights|ScaleLineweights|UseStandardScale|Drawing"
				Case "Linetype"										'Linetype
					FldNam = "Name|AsciiDescription|Comments|IsScaledToFit|NumDashes|PatternLength|Drawing"
				Case "Properties"									'Properties
					FldNam = "Title|Subject|Author|Keywords|Comments|LastSavedBy|RevisionNumber|Custom|Drawing"
				Case "TableStyle"									'TableStyle
					FldNam = "Name|FlowDirection|HorizontalCellMargin|IsHeaderSuppressed|IsTitleSuppressed|VerticalCellMargin|Description|Drawing"
				Case "TextStyle"									'TextStyle
					FldNam = "Name|BigFontFileName|FileName|Font|IsShapeFile|IsVertical|ObliquingAngle|PriorSize|TextSize|Drawing"
				Case "UCS"											'UCS
					FldNam = "Name|Origin|XAxis|YAxis|Drawing"
				Case "View"											'View
					FldNam = "Name|CategoryName|IsPaperspaceView|IsUcsAssociatedToView|LayerState|LayoutName|Drawing"
				Case "Xref"											'Xref
					FldNam = "Name|PathName|Drawing"
			End Select										'End Selector
			' A type not listed above leaves the field list empty, and the grid keeps its previous
			' contents.
			If IsValid(FldNam) Then									'Have Fields
				Cursor = System.Windows.Forms.Cursors.WaitCursor	'Wait Cursor
				TablesResGrd.SuspendLayout()								'Suspend layout
				TablesResGrd.Rows.Clear()									'Clear rows
				TablesResGrd.Columns.Clear()								'Clear columns
				Dim Fld() As String = FldNam.Split("|"c)		'Get Fields
				For Each FldAct As String In Fld							'Cycle through fields
					' The column key is the field name with a leading underscore. The autosize
					' loop below looks columns up by the same key, so both must change together.
					TablesResGrd.Columns.Add("_" & FldAct, FldAct)				'Add this column including original text for field name
				Next											'Add each field
				For Each LinAct As String In TablesDatLst				'Cycle through saved lines
					' Lines are matched by prefix, not by comparing the whole first token, so each
					' type name must not begin another type's name.
					If LinAct.StartsWith(TablesObjTyp.Text) Then				'Have Valid Data
						TablesResGrd.Rows.Add()										'Add a New Row
						' Each saved line holds the object type first and then its values, split
						' on the broken bar "¦". For example "Layer¦0¦True¦..." puts "0" under
						' Name, so token N fills column N-1.
						Dim Tok() As String = LinAct.Split("¦"c)						'Tokenize the line
						With TablesResGrd.Rows(TablesResGrd.RowCount - 1)				'Current row
							' A line needs no more values than the type has columns, or the cell
							' index runs past the last column. A line holding only the type token
							' still adds an empty row.
							For Cnt As Short = 1 To CShort(Tok.Length - 1)					'Cycle through data values
								.Cells(Cnt - 1).Value = Tok(Cnt)									'Set value
							Next Cnt													'Next data value
						End With													'with current row
					End If
				Next LinAct												'Next line
				For Each FldAct As String In Fld						'Cycle through fields
					' Autosize is set after all rows are in, so widths are measured once over the
					' full data rather than on every added row.
					TablesResGrd.Columns("_" & FldAct).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells		'Set autosize mode
				Next FldAct												'Next field
				TablesResGrd.ResumeLayout()								'Resume layout
				Cursor = System.Windows.Forms.Cursors.Default		'Normal cursor
			End If												'Have fields
		End If													'Have valid data
    End Sub
    Private Sub TablesClpCpy_Click(ByVal sender As Object, ByVal e As EventArgs)
        Copy(TablesResGrd)																		'Copy to clipboard
    End Sub
    Private Sub TablesFilSav_Click(ByVal sender As Object, ByVal e As EventArgs)
        SendToFile(TablesResGrd)																'Export to file
    End Sub
    Private Sub TablesPrint_Click(ByVal sender As Object, ByVal e As EventArgs)
        SendToBrowser(TablesResGrd)																'Send to browser
    End Sub
    Private Sub TablesDrwTbl_Click(ByVal sender As Object, ByVal e As EventArgs)	'Draw As Table
        SendToTable(TablesResGrd)																'Draw as table
    End Sub
    Private Sub TablesExpExl_Click(ByVal sender As Object, ByVal e As EventArgs)	'Export to Excel
        SendToExcel(TablesResGrd, False)													'Export to excel
    End Sub
    Private Sub TablesExpWrd_Click(ByVal sender As Object, ByVal e As EventArgs)	'Export to Word
        SendToWord(TablesResGrd, False)														'Export to word
    End Sub
#End Region
#Region "Variables"
    Private Sub VarGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If VarGrd.RowCount > 0 Then												'Have Variable
            Dim VarNam, AllVal As String										'Variable name and all values
			Dim Res As Object													'Result value
            AllVal = ""														'Start with empty string
            ' Column 0 holds the variable name and column 1 receives its value, both on the
            ' current row.
            VarNam = VarGrd(0, VarGrd.CurrentRow.Index).Value				'Get current cell
            Res = Core.Application.GetSystemVariable(VarNam)				'Get the system variable value
            If TypeOf Res Is Autodesk.AutoCAD.Geometry.Point3d Then
                Res = DirectCast(Res, Autodesk.AutoCAD.Geometry.Point3d).ToArray()
            ElseIf TypeOf Res Is Autodesk.AutoCAD.Geometry.Point2d Then
                Res = DirectCast(Res, Autodesk.AutoCAD.Geometry.Point2d).ToArray()
            End If
            Select Case VarType(Res)										'Case Select Variable Type
                Case vbDouble													'Double value
                    ' Doubles are shown to 16 significant digits so the stored precision is kept.
                    AllVal = FormatSig(CDbl(Res), 16)							'Get length value
                Case VariantType.Short, vbLong, vbString, vbInteger				'One Value
                    AllVal = CStr(Res)											'String Value
                ' Point variables come back as a Double array. An upper bound of 2 means three
                ' values, so "1.5,2" becomes "1.5,2,0" for a 3D point.
                Case vbDouble + vbArray											'Array Variable
                    AllVal = FormatSig(CDbl(Res(0)), 16) & "," & FormatSig(CDbl(Res(1)), 16)				'First two values
                    If UBound(Res) = 2 Then												'Have Three values
                        AllVal = AllVal & "," & FormatSig(CDbl(Res(2)), 16)								'Add third value
                    End If
                Case Else														'Unsupported variable type
                    ' For an unsupported type the value stays empty, and the cell below is still
                    ' cleared.
                    MsgBox("Unrecognized Variable Type - Contact AlreMex!", MsgBoxStyle.Exclamation)	'Inform user
            End Select
            VarGrd(1, VarGrd.CurrentRow.Index).Value = AllVal				'Set value
        End If														'Have variable
    End Sub					'Get Variable Results
    Private Sub VarLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Load and save use the same .tvl filter, so saved lists can be reloaded.
        FileLoad(VarGrd, "ToolPac Variable List (*.tvl)", "")
    End Sub	'Load Lists
    Private Sub VarNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        VarGrd.Rows.Clear()							   'Clear
    End Sub	'New Lists
    Private Sub VarPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SendToBrowser(VarGrd)
    End Sub	'Print Lists
    Private Sub VarSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FileSave(VarGrd, "ToolPac Variable List (*.tvl)")
    End Sub	'Save Lists
#End Region
#Region "States"
    Private Sub StaAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim sI As String														'Selected item
        Select Case StaCmd.Text													'Case Select
            Case "Delete"														'Delete
                ' Each state row pairs the command with its single argument. Empty input adds
                ' nothing.
                Dim delStaNam As String = InputWindow("Layer State Name:", Text, "")								'Input required for delete
                If IsValid(delStaNam) Then												'Provided valid name
                    StaGrd.Rows.Add(StaCmd.Text, delStaNam)									'Add command to state grid
                End If
            Case "Describe"														'Describe
                ' The NAME=description text is stored as typed and is not split or checked here.
                Dim desStaNam As String = InputWindow("Enter layer state name followed by an equal" & vbCrLf _		'Input required for Describe
                 & "sign and the description to use, such as:" & vbCrLf & vbCrLf & "STATENAME=New Description for State", Text, "")
                If IsValid(desStaNam) Then												'Provided valid name
                    StaGrd.Rows.Add(StaCmd.Text, desStaNam)									'Add command to state grid
                End If
            Case "Export"														'Export
                Dim expFolDlg As New FolderBrowserDialog								'Folder browser dialog
                With expFolDlg											'Folder browser dialog
                    .Description = "Select Folder"							'Folder explanation
                    .ShowNewFolderButton = False							'Hide the new folder button
                    ' Browsing starts in the current directory.
                    .SelectedPath = CurDir()								'Start with default directory
                    Select Case .ShowDialog()								'Case Select
                        ' Cancelling the dialog adds no row.
                        Case Windows.Forms.DialogResult.OK						'Select file button pressed
                            StaGrd.Rows.Add(StaCmd.Text, .SelectedPath)				'Add command to state grid
                    End Select												'Select file button
                End With												'With dialog
            Case "Import"														'Import
                Dim impFlsDlg As New OpenFileDialog										'Open file dialog
                With impFlsDlg											'Open file dialog
                    .Filter = "AutoCAD Layer State Files (*.las)|*.las"		'Filter to las files
                    .Title = "Select Data Files"							'Title
                    .Multiselect = True										'Enable mutliple selections
                    Select Case .ShowDialog()								'Case Select
                        Case Windows.Forms.DialogResult.OK						'Select file button pressed
                            ' Each selected layer state file becomes its own Import row, in the
                            ' order the dialog returns them.
                            For Each sI In .FileNames								'Cycle through selected items
                                StaGrd.Rows.Add(StaCmd.Text, sI)							'Add command to state grid
                            Next sI													'Next Select item
                    End Select												'Select file button
                End With												'With dialog
            Case "Rename"														'Rename
                ' As with Describe, OLDNAME=NEWNAME is kept as one argument.
                Dim renStaNam As String = InputWindow("Enter old layer state name followed by an equal" & vbCrLf _	'Input required for Rename
                 & "sign and the new state name to use, such as:" & vbCrLf & vbCrLf & "OLDNAME=NEWNAME", Text, "")
                If IsValid(renStaNam) Then												'Provided valid name
                    StaGrd.Rows.Add(StaCmd.Text, renStaNam)									'Add command to state grid
                End If
            Case "Restore"														'Restore
                Dim reaStaNam As String = InputWindow("Layer State Name:", Text, "")								'Input required for Restore
                If IsValid(reaStaNam) Then												'Provided valid name
                    StaGrd.Rows.Add(StaCmd.Text, reaStaNam)									'Add command to state grid
                End If
        End Select																'End Select
    End Sub			'Add State
    Private Sub StaMup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MoveRowsUp(StaGrd)									'Move rows up
    End Sub				'Move Selected Commands List Up
    Private Sub StaMdn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MoveRowsDown(StaGrd)								'Move rows down
    End Sub				'Move Selected Commands List Down
    Private Sub StaNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        StaGrd.Rows.Clear()							   'Clear Command
    End Sub				'New Commands List
#End Region
End Class
