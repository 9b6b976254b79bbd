' Small Windows Forms helpers: combo-box and list-box item work, a file-dialog filter lookup,
' progress-bar updates, a reflection call that moves a PropertyGrid splitter, and a dark colour
' scheme. SetDark drives the only shared state. It clears CtrCol, has the recursive GetControls
' collect the control tree below the given control into it, colours each collected control by
' type, and clears it again. Because CtrCol is module-wide, SetDark calls must not overlap.
Imports System.Reflection


Public Module SupGenForms

    ''' <summary>
    ''' GetControls fills this list for one SetDark call, which clears it before and after
    ''' use.
    ''' </summary>
    Private CtrCol As New List(Of Windows.Forms.Control)

    ''' <summary>
    ''' IndexOf uses the items' equality, so for strings the check is case-sensitive, unlike
    ''' Includes below: "abc" is added even when "ABC" is present.
    ''' </summary>
    Public Sub CheckAdd(ByRef ComBox As ComboBox, ByVal ChkStr As String)
        If ComBox.Items.IndexOf(ChkStr) = -1 Then ComBox.Items.Add(ChkStr)
    End Sub
    ''' <summary>
    ''' Filter holds description|pattern pairs and FilterIndex counts from 1, so (FilterIndex - 1) *
    ''' 2 lands on the chosen pair's description. With "Text|*.txt|All|*.*" and FilterIndex 2, it
    ''' returns item 2, "All".
    ''' </summary>
    Public Function FilterString(ByRef FilDia As SaveFileDialog) As String
        Dim FilCol As New List(Of String)(FilDia.Filter.Split("|"))
        FilterString = FilCol.Item((FilDia.FilterIndex - 1) * 2)
    End Function
    ''' <summary>
    ''' Each item is read as a String and compared upper-cased, so the items must be strings; "abc"
    ''' matches "ABC".
    ''' </summary>
    Public Function Includes(ByRef ComBox As ComboBox, ByVal FndStr As String) As Boolean
        Dim FndUpr As String = FndStr.ToUpper
        For Each CmbStr As String In ComBox.Items
            If CmbStr.ToUpper = FndUpr Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' PropertyGrid has no public splitter setter, so reflection fetches its non-public gridView
    ''' field and invokes that object's non-public MoveSplitterTo with NewPos. If either member is
    ''' not found, InvokeMember throws.
    ''' </summary>
    Public Sub MoveSplitter(ByRef PrpGrd As PropertyGrid, ByVal NewPos As Integer)
        Dim gridView = GetType(System.Windows.Forms.PropertyGrid).InvokeMember("gridView", BindingFlags.GetField Or BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, PrpGrd, Nothing)
        gridView.GetType.InvokeMember("MoveSplitterTo", BindingFlags.Instance Or BindingFlags.InvokeMethod Or BindingFlags.NonPublic, Nothing, gridView, New Object() {NewPos})
    End Sub
    Public Sub SelectAll(ByRef LstBox As ListBox)
        For Ndx As Integer = 0 To LstBox.Items.Count - 1
            LstBox.SetSelected(Ndx, True)
        Next
    End Sub
    ''' <summary>
    ''' Reads each item's state before setting it, so selected and unselected items swap in one
    ''' pass.
    ''' </summary>
    Public Sub SelectInvert(ByRef LstBox As ListBox)
        For Ndx As Integer = 0 To LstBox.Items.Count - 1
            LstBox.SetSelected(Ndx, Not LstBox.GetSelected(Ndx))
        Next
    End Sub
    Public Sub SelectNone(ByRef LstBox As ListBox)
        For Ndx As Integer = 0 To LstBox.Items.Count - 1
            LstBox.SetSelected(Ndx, False)
        Next
    End Sub

    ''' <summary>
    ''' Setting Value above the target and then back down makes the bar show the new value at once,
    ''' without animating toward it. A Value above Maximum would throw, so when NewVal is the
    ''' maximum, Maximum is raised by one for the overshoot and then restored, which pulls Value
    ''' back. With Maximum 100 and NewVal 100: Maximum 101, Value 101, Maximum 100, Value 100.
    ''' NewVal must lie between Minimum and Maximum.
    ''' </summary>
    Public Sub SetValue(ByRef PrgBar As ProgressBar, ByVal NewVal As Integer)
        If NewVal = PrgBar.Maximum Then
            PrgBar.Maximum = NewVal + 1
            PrgBar.Value = NewVal + 1
            PrgBar.Maximum = NewVal
        Else
            PrgBar.Value = NewVal + 1
        End If
        PrgBar.Value = NewVal
    End Sub

    ''' <summary>
    ''' Uses the same overshoot-and-return steps as the ProgressBar overload, applied to a
    ''' ToolStripProgressBar.
    ''' </summary>
    Public Sub SetValue(ByRef PrgBar As ToolStripProgressBar, ByVal NewVal As Integer)
        If NewVal = PrgBar.Maximum Then
            PrgBar.Maximum = NewVal + 1
            PrgBar.Value = NewVal + 1
            PrgBar.Maximum = NewVal
        Else
            PrgBar.Value = NewVal + 1
        End If
        PrgBar.Value = NewVal
    End Sub

    ''' <summary>
    ''' The given control is coloured directly because GetControls collects only its descendants.
    ''' Most controls get DrkGrd behind LghTxt, while tool strips and grid headers get the lighter
    ''' DrkBtn.
    ''' </summary>
    Public Sub SetDark(ByRef PrcFrm As Windows.Forms.Control)

        Dim DrkGrd As Color = Color.FromArgb(50, 50, 50)
        Dim DrkBtn As Color = Color.FromArgb(96, 96, 96)
        Dim LghTxt As Color = Color.FromArgb(240, 240, 240)

        PrcFrm.BackColor = DrkGrd
        PrcFrm.ForeColor = LghTxt
        CtrCol.Clear()
        GetControls(PrcFrm.Controls)

        ' Branches are tried in order, and a control takes the first type it derives from. A
        ' StatusStrip takes the ToolStrip branch, a LinkLabel the Label branch and a
        ' FlowLayoutPanel the Panel branch, and CheckedListBox is tested before ListBox. Collected
        ' controls that match no branch keep their colours.
        For Each Ctr As Windows.Forms.Control In CtrCol
            If TypeOf (Ctr) Is Windows.Forms.Button Then
                CType(Ctr, Windows.Forms.Button).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.Button).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.CheckBox Then
                CType(Ctr, Windows.Forms.CheckBox).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.CheckBox).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.CheckedListBox Then
                CType(Ctr, Windows.Forms.CheckedListBox).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.CheckedListBox).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.ComboBox Then
                CType(Ctr, Windows.Forms.ComboBox).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.ComboBox).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.DataGridView Then
                Dim DtgCtr As Windows.Forms.DataGridView = CType(Ctr, Windows.Forms.DataGridView)
                ' Header styles are ignored while visual styles drive the headers, so those are
                ' switched off before the header colours are set.
                DtgCtr.EnableHeadersVisualStyles = False
                DtgCtr.ColumnHeadersDefaultCellStyle.BackColor = DrkBtn
                DtgCtr.ColumnHeadersDefaultCellStyle.ForeColor = LghTxt
                DtgCtr.RowHeadersDefaultCellStyle.BackColor = DrkBtn
                DtgCtr.DefaultCellStyle.BackColor = DrkGrd
                DtgCtr.DefaultCellStyle.ForeColor = LghTxt
                DtgCtr.BackgroundColor = DrkGrd

            ElseIf TypeOf (Ctr) Is Windows.Forms.Form Then
                CType(Ctr, Windows.Forms.Form).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.Form).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.GroupBox Then
                CType(Ctr, Windows.Forms.GroupBox).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.GroupBox).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.Label Then
                CType(Ctr, Windows.Forms.Label).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.Label).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.ListBox Then
                CType(Ctr, Windows.Forms.ListBox).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.ListBox).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.ListView Then
                CType(Ctr, Windows.Forms.ListView).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.ListView).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.NumericUpDown Then
                CType(Ctr, Windows.Forms.NumericUpDown).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.NumericUpDown).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.Panel Then
                CType(Ctr, Windows.Forms.Panel).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.Panel).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.PictureBox Then
                CType(Ctr, Windows.Forms.PictureBox).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.PictureBox).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.PropertyGrid Then
                Dim PrpGrd As Windows.Forms.PropertyGrid = CType(Ctr, Windows.Forms.PropertyGrid)
                PrpGrd.BackColor = DrkGrd
                PrpGrd.ForeColor = LghTxt
                ' The command, view and line colours are set apart from BackColor and ForeColor,
                ' which do not cover the grid's property area.
                PrpGrd.CommandsBackColor = DrkGrd
                PrpGrd.CommandsForeColor = LghTxt
                PrpGrd.ViewBackColor = DrkGrd
                PrpGrd.ViewForeColor = LghTxt
                PrpGrd.LineColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.RadioButton Then
                CType(Ctr, Windows.Forms.RadioButton).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.RadioButton).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.SplitContainer Then
                CType(Ctr, Windows.Forms.SplitContainer).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.SplitContainer).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.SplitterPanel Then
                CType(Ctr, Windows.Forms.SplitterPanel).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.SplitterPanel).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.TabControl Then
                CType(Ctr, Windows.Forms.TabControl).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.TabControl).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.TableLayoutPanel Then
                CType(Ctr, Windows.Forms.TableLayoutPanel).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.TableLayoutPanel).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.TabPage Then
                CType(Ctr, Windows.Forms.TabPage).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.TabPage).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.TextBox Then
                CType(Ctr, Windows.Forms.TextBox).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.TextBox).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.TreeView Then
                CType(Ctr, Windows.Forms.TreeView).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.TreeView).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.ToolStrip Then
                CType(Ctr, Windows.Forms.ToolStrip).BackColor = DrkBtn
                CType(Ctr, Windows.Forms.ToolStrip).ForeColor = LghTxt

            ElseIf TypeOf (Ctr) Is Windows.Forms.WebBrowser Then
                CType(Ctr, Windows.Forms.WebBrowser).BackColor = DrkGrd
                CType(Ctr, Windows.Forms.WebBrowser).ForeColor = LghTxt

            End If
        Next
        ' Emptied again so the list holds no references to the form's controls after the call.
        CtrCol.Clear()

    End Sub

    ''' <summary>
    ''' Matching is on the exact type name, so a derived control with its own class name falls to
    ''' Case Else. Leaf controls are added without descending, and containers are added before their
    ''' children are searched, so a parent always precedes its children in CtrCol.
    ''' </summary>
    Private Sub GetControls(ByVal CtlCol As Windows.Forms.Control.ControlCollection)
        For Each Ctl As Windows.Forms.Control In CtlCol
            Select Case Ctl.GetType.Name
                Case "Button", "CheckBox", "CheckedListBox", "ComboBox", "DateTimePicker", "Label", "LinkLabel", "ListBox",
                     "ListView", "MaskedTextBox", "MonthCalendar", "NumericUpDown", "PictureBox", "ProgressBar", "RadioButton",
                     "RichTextBox", "TextBox", "WebBrowser"
                    CtrCol.Add(Ctl)
                Case "FlowLayoutPanel", "GroupBox", "Panel", "TableLayoutPanel"
                    CtrCol.Add(Ctl)
                    GetControls(Ctl.Controls)
                ' The SplitContainer itself is added and both panels' children are searched, but
                ' the two SplitterPanel objects are not added.
                Case "SplitContainer"
                    Dim SplCtn As Windows.Forms.SplitContainer = Ctl
                    CtrCol.Add(Ctl)
                    GetControls(SplCtn.Panel1.Controls)
                    GetControls(SplCtn.Panel2.Controls)
                Case "TabControl"
                    CtrCol.Add(Ctl)
                    ' Each TabPage is added before its own children, since pages are reached
                    ' through TabPages and not through Controls.
                    For Each TabPge As Windows.Forms.TabPage In CType(Ctl, Windows.Forms.TabControl).TabPages
                        CtrCol.Add(TabPge)
                        GetControls(TabPge.Controls)
                    Next
                Case "TreeView"
                    CtrCol.Add(Ctl)
                ' Strips are added without descending, because their items are ToolStripItems and
                ' not child controls.
                Case "StatusStrip", "ToolStrip"
                    CtrCol.Add(Ctl)
                ' Any other control, including user controls and derived classes, is added and its
                ' children are searched.
                Case Else
                    CtrCol.Add(Ctl)
                    GetControls(Ctl.Controls)
            End Select
        Next

    End Sub

End Module
