Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Reflection

Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime

''' <summary>
''' Module-level helpers for dialog controls. CtrCol is shared by every SetDark call and is only
''' filled by GetControls.
''' </summary>
Public Module SupGenForms

	''' <summary>
	''' List of controls in form and sub-controls
	''' </summary>
	''' 
	Private CtrCol As New List(Of Control)

	'''	<summary>
	'''	Add a string to combobox if it is not one of it's choices
	'''	</summary>
	Sub CheckAdd(ByRef ComBox As ComboBox, ChkStr As String)

		'If string is not in current list, add it
		'-----------------------------------------------------------------------
		If ComBox.Items.IndexOf(ChkStr) = -1 Then
			' Items.IndexOf compares items with Equals, so this check is case-sensitive, unlike
			' Includes. "abc" is added even when "ABC" is already listed.
			ComBox.Items.Add(ChkStr)
		End If

	End Sub

	'''	<summary>
	'''	Add to file name a type that matches filter
	'''	</summary>
	Function FilterString(ByRef FilDia As SaveFileDialog) As String

		Dim FilStr As String
		Dim FilLst As List(Of String)

		'Find open file dialogue box filter string corresponly to current setting
		'-----------------------------------------------------------------------
		FilStr = FilDia.Filter
		' The Filter is a flat list of description|pattern pairs. "Text|*.txt|All|*.*" splits into
		' four parts, so each entry takes two slots.
		FilLst = New List(Of String)(FilStr.Split("|"c))
		' FilterIndex counts from 1, so FilterIndex 2 gives (2-1)*2 = 2, which is "All". The
		' description part is returned, not the pattern. A FilterIndex of 0 or one past the last
		' pair indexes outside the list, and the list throws.
		Return FilLst(((FilDia.FilterIndex - 1) * 2))

	End Function

	'''	<summary>
	'''	Check if combobox has given string, ignoring case
	'''	</summary>
	Function Includes(ByRef ComBox As ComboBox, FndStr As String) As Boolean

		Dim ChkStr As String

		'Loop through combobox items
		'-----------------------------------------------------------------------
		ChkStr = FndStr.ToUpper
		' Each item is cast to String, so a combo box that holds non-string objects throws here.
		For Each TxtStr As String In ComBox.Items

			'Return true if current item matches string
			If TxtStr.ToUpper = ChkStr Then
				Return True
			End If

		Next

		'Return false
		'-----------------------------------------------------------------------
		Return False

	End Function

	'''	<summary>
	'''	Move splitter on property grid
	'''	</summary>
	Sub MoveSplitter(ByRef PrpGrd As PropertyGrid, NewPos As Integer)

		Dim GrdVew As Object
		Dim GrdTyp As Type

		'Move the splitter by calling the method private method
		'-----------------------------------------------------------------------
		GrdVew = GetType(PropertyGrid).InvokeMember("gridView", BindingFlags.GetField Or BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, PrpGrd, Nothing)
		GrdTyp = GrdVew.GetType
		GrdTyp.InvokeMember("MoveSplitterTo", BindingFlags.InvokeMethod Or BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, GrdVew, New Object() {NewPos})

	End Sub

	'''	<summary>
	'''	Select entries on list box
	'''	</summary>
	Sub SelectAll(ByRef LstBox As ListBox)

		'Select all items in listbox
		'-----------------------------------------------------------------------
		For NxtItm As Integer = 0 To LstBox.Items.Count - 1
			' SetSelected throws when SelectionMode is None. With SelectionMode One, each call
			' replaces the previous selection, so only the last item stays selected.
			LstBox.SetSelected(NxtItm, True)
		Next

	End Sub

	'''	<summary>
	'''	Invert select of entries on list box
	'''	</summary>
	Sub SelectInvert(ByRef LstBox As ListBox)

		'Select all not selected and not selected all selected
		'-----------------------------------------------------------------------
		For NxtItm As Integer = 0 To LstBox.Items.Count - 1
			' The same SelectionMode rules as SelectAll apply here.
			LstBox.SetSelected(NxtItm, Not LstBox.GetSelected(NxtItm))
		Next

	End Sub

	'''	<summary>
	'''	Deselect entries on list box
	'''	</summary>
	Sub SelectNone(ByRef LstBox As ListBox)

		'Deselect all items in listbox
		'-----------------------------------------------------------------------
		For NxtItm As Integer = 0 To LstBox.Items.Count - 1
			LstBox.SetSelected(NxtItm, False)
		Next

	End Sub

	'''	<summary>
	'''	Set the value of the progress bar
	'''	</summary>
	Sub SetValue(ByRef PrgBar As ProgressBar, NewVal As Integer)
		' At the maximum there is no room for NewVal + 1, so Maximum is raised by one for the step
		' and then put back. Lowering Maximum pulls Value down with it. For example, with Maximum
		' 100 and NewVal 100, the steps are Maximum 101, Value 101, Maximum 100.
		If NewVal = PrgBar.Maximum Then
			PrgBar.Maximum = NewVal + 1
			PrgBar.Value = NewVal + 1
			PrgBar.Maximum = NewVal
		Else
			' The value is first set one higher and then stepped back, because a backward step is
			' drawn at once rather than animated. NewVal must lie between Minimum and Maximum, or
			' setting Value throws.
			PrgBar.Value = NewVal + 1
		End If
		PrgBar.Value = NewVal
	End Sub
	''' <summary>
	''' This is the same sequence for a tool strip progress bar. Keep both overloads in step.
	''' </summary>
	Sub SetValue(ByRef PrgBar As ToolStripProgressBar, NewVal As Integer)
		If NewVal = PrgBar.Maximum Then
			PrgBar.Maximum = NewVal + 1
			PrgBar.Value = NewVal + 1
			PrgBar.Maximum = NewVal
		Else
			PrgBar.Value = NewVal + 1
		End If
		PrgBar.Value = NewVal
	End Sub

	'''	<summary>
	'''	Set dark theme for controls passed through form
	'''	</summary>
	Sub SetDark(ByRef PrcFrm As Control)

		Dim ClrBck As Color
		Dim ClrPnl As Color
		Dim ClrFrg As Color

		ClrBck = Color.FromArgb(50, 50, 50)
		' This lighter grey is used only for grid headers and tool strips.
		ClrPnl = Color.FromArgb(96, 96, 96)
		ClrFrg = Color.FromArgb(240, 240, 240)

		'Set form
		'-----------------------------------------------------------------------
		PrcFrm.BackColor = ClrBck
		PrcFrm.ForeColor = ClrFrg

		'Get controls to dark theme
		'-----------------------------------------------------------------------
		CtrCol.Clear()
		' The list is cleared first, so controls from an earlier call are not themed again.
		' GetControls walks only the children, which is why the form itself is set above.
		GetControls(PrcFrm.Controls)

		'Assign to all controls
		'-----------------------------------------------------------------------
		For Each ChgCtl As Control In CtrCol

			'Assign button control
			'-----------------------------------------------------------------------
			If TypeOf ChgCtl Is Button Then
				' TypeOf also matches derived types and only the first matching branch runs.
				' CheckedListBox must therefore stay above ListBox.
				DirectCast(ChgCtl, Button).BackColor = ClrBck
				DirectCast(ChgCtl, Button).ForeColor = ClrFrg

			'Assign check box
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is CheckBox Then
				DirectCast(ChgCtl, CheckBox).BackColor = ClrBck
				DirectCast(ChgCtl, CheckBox).ForeColor = ClrFrg

			'Assign check list box
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is CheckedListBox Then
				DirectCast(ChgCtl, CheckedListBox).BackColor = ClrBck
				DirectCast(ChgCtl, CheckedListBox).ForeColor = ClrFrg

			'Assign combobox
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is ComboBox Then
				DirectCast(ChgCtl, ComboBox).BackColor = ClrBck
				DirectCast(ChgCtl, ComboBox).ForeColor = ClrFrg

			'Assign data grid view
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is DataGridView Then
				Dim GrdVew As DataGridView = DirectCast(ChgCtl, DataGridView)
				' Header cell colours are ignored while header visual styles are enabled.
				GrdVew.EnableHeadersVisualStyles = False
				GrdVew.ColumnHeadersDefaultCellStyle.BackColor = ClrPnl
				GrdVew.ColumnHeadersDefaultCellStyle.ForeColor = ClrFrg
				GrdVew.RowHeadersDefaultCellStyle.BackColor = ClrPnl
				GrdVew.DefaultCellStyle.BackColor = ClrBck
				GrdVew.DefaultCellStyle.ForeColor = ClrFrg
				GrdVew.BackgroundColor = ClrBck

			'Assign form
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is Form Then
				' This is reached only for forms nested as child controls, since PrcFrm itself is
				' not in the list.
				DirectCast(ChgCtl, Form).BackColor = ClrBck
				DirectCast(ChgCtl, Form).ForeColor = ClrFrg

			'Assign group box
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is GroupBox Then
				DirectCast(ChgCtl, GroupBox).BackColor = ClrBck
				DirectCast(ChgCtl, GroupBox).ForeColor = ClrFrg

			'Assign label
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is Label Then
				DirectCast(ChgCtl, Label).BackColor = ClrBck
				DirectCast(ChgCtl, Label).ForeColor = ClrFrg

			'Assign list box
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is ListBox Then
				DirectCast(ChgCtl, ListBox).BackColor = ClrBck
				DirectCast(ChgCtl, ListBox).ForeColor = ClrFrg

			'Assign list view
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is ListView Then
				DirectCast(ChgCtl, ListView).BackColor = ClrBck
				DirectCast(ChgCtl, ListView).ForeColor = ClrFrg

			'Assign numeric up down
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is NumericUpDown Then
				DirectCast(ChgCtl, NumericUpDown).BackColor = ClrBck
				DirectCast(ChgCtl, NumericUpDown).ForeColor = ClrFrg

			'Assign panel
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is Panel Then
				' TabPage, TableLayoutPanel and SplitterPanel derive from Panel, so this branch
				' handles them. A different colour for any of them would need its test placed
				' above this one.
				DirectCast(ChgCtl, Panel).BackColor = ClrBck
				DirectCast(ChgCtl, Panel).ForeColor = ClrFrg

			'Assign picture box
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is PictureBox Then
				DirectCast(ChgCtl, PictureBox).BackColor = ClrBck
				DirectCast(ChgCtl, PictureBox).ForeColor = ClrFrg

			'Assign property grid
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is PropertyGrid Then
				Dim GrdPrp As PropertyGrid = DirectCast(ChgCtl, PropertyGrid)
				GrdPrp.BackColor = ClrBck
				GrdPrp.ForeColor = ClrFrg
				GrdPrp.CommandsBackColor = ClrBck
				GrdPrp.CommandsForeColor = ClrFrg
				GrdPrp.ViewBackColor = ClrBck
				GrdPrp.ViewForeColor = ClrFrg
				GrdPrp.LineColor = ClrFrg

			'Assign radio button
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is RadioButton Then
				DirectCast(ChgCtl, RadioButton).BackColor = ClrBck
				DirectCast(ChgCtl, RadioButton).ForeColor = ClrFrg

			'Assign split container
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is SplitContainer Then
				DirectCast(ChgCtl, SplitContainer).BackColor = ClrBck
				DirectCast(ChgCtl, SplitContainer).ForeColor = ClrFrg

			'Assign split panel
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is SplitterPanel Then
				DirectCast(ChgCtl, SplitterPanel).BackColor = ClrBck
				DirectCast(ChgCtl, SplitterPanel).ForeColor = ClrFrg

			'Assign tab control
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is TabControl Then
				DirectCast(ChgCtl, TabControl).BackColor = ClrBck
				DirectCast(ChgCtl, TabControl).ForeColor = ClrFrg

			'Assign table layout panel
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is TableLayoutPanel Then
				DirectCast(ChgCtl, TableLayoutPanel).BackColor = ClrBck
				DirectCast(ChgCtl, TableLayoutPanel).ForeColor = ClrFrg

			'Assign table page
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is TabPage Then
				DirectCast(ChgCtl, TabPage).BackColor = ClrBck
				DirectCast(ChgCtl, TabPage).ForeColor = ClrFrg

			'Assign textbox
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is TextBox Then
				DirectCast(ChgCtl, TextBox).BackColor = ClrBck
				DirectCast(ChgCtl, TextBox).ForeColor = ClrFrg

			'Assign tree view
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is TreeView Then
				DirectCast(ChgCtl, TreeView).BackColor = ClrBck
				DirectCast(ChgCtl, TreeView).ForeColor = ClrFrg

			'Assign tool strip
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is ToolStrip Then
				' StatusStrip derives from ToolStrip, so status strips also get the lighter grey.
				DirectCast(ChgCtl, ToolStrip).BackColor = ClrPnl
				DirectCast(ChgCtl, ToolStrip).ForeColor = ClrFrg

			'Assign web browser
			'-----------------------------------------------------------------------
			ElseIf TypeOf ChgCtl Is WebBrowser Then
				DirectCast(ChgCtl, WebBrowser).BackColor = ClrBck
				DirectCast(ChgCtl, WebBrowser).ForeColor = ClrFrg
			End If

		Next
		CtrCol.Clear()

	End Sub

	'''	<summary>
	'''	Recursive procedure to get all controls from table layout panel
	'''	</summary>
	Private Sub GetControls(ByVal CtlCol As Control.ControlCollection)

		'Loop over each control in collection
		'-----------------------------------------------------------------------
		For Each CurCtl As Control In CtlCol

			'Determine control type, if it has child controls call this routine. If it is single control, add to list
			'-----------------------------------------------------------------------
			Select Case CurCtl.GetType.Name

				'Buttons, label and single controls
				'-----------------------------------------------------------------------
				Case = "Button", "CheckBox", "CheckedListBox", "ComboBox", "DateTimePicker", "Label", _
					"LinkLabel", "ListBox", "ListView", "MaskedTextBox", "MonthCalendar", "NumericUpDown", _
					"PictureBox", "ProgressBar", "RadioButton", "RichTextBox", "TextBox", "WebBrowser"
					' Matching is on the exact runtime type name. A derived class with another
					' name falls to Case Else and has its children walked.
					CtrCol.Add(CurCtl)

				'Group, panel and layout panel
				'-----------------------------------------------------------------------
				Case = "FlowLayoutPanel", "GroupBox", "Panel", "TableLayoutPanel"
					CtrCol.Add(CurCtl)
					GetControls(CurCtl.Controls)

				'Split container
				'-----------------------------------------------------------------------
				Case = "SplitContainer"
					CtrCol.Add(CurCtl)
					' The two panels themselves are not added to the list, only the controls
					' inside them.
					GetControls(DirectCast(CurCtl, SplitContainer).Panel1.Controls)
					GetControls(DirectCast(CurCtl, SplitContainer).Panel2.Controls)

				'Tab control
				'-----------------------------------------------------------------------
				Case = "TabControl"
					CtrCol.Add(CurCtl)
					' Tab pages are added so they receive the theme, and then their contents are
					' walked.
					For Each TabPge As TabPage In DirectCast(CurCtl, TabControl).TabPages
						CtrCol.Add(TabPge)
						GetControls(TabPge.Controls)
					Next

				'Tree view
				'-----------------------------------------------------------------------
				Case = "TreeView"
					' Tree views and strips are added without walking their children.
					CtrCol.Add(CurCtl)

				'Tool and status strips
				'-----------------------------------------------------------------------
				Case = "StatusStrip", "ToolStrip"
					CtrCol.Add(CurCtl)

				'For all other ignore and get children
				'-----------------------------------------------------------------------
				Case Else
					' Other controls, such as user controls, property grids and data grids, are
					' added and their inner child controls are walked too. Those inner controls
					' are themed only if they match one of the branches in SetDark.
					CtrCol.Add(CurCtl)
					GetControls(CurCtl.Controls)

			End Select

		Next

	End Sub

End Module
