' Windows Forms helpers for combo box membership, the chosen save-dialog filter, moving a
' PropertyGrid splitter through reflection, bulk list box selection, progress bars that show a new
' value at once, and a dark theme. SetDark works in two passes. GetControls first walks the
' control tree into the module-level CtrCol list, then SetDark recolours each collected control by
' type. CtrCol is cleared at the start of every SetDark call.
Imports System.Windows.Forms

Public Module SupGenForms
  Private CtrCol As New List(Of Control) 'Collection used by SetDark

  ''' <summary>
  ''' IndexOf matches exactly and case-sensitively, unlike Includes below, so "abc" is still added
  ''' when "ABC" is present.
  ''' </summary>
  Public Sub CheckAdd(ByRef ComBox As System.Windows.Forms.ComboBox, ByVal ChkStr As String) 'CExcCmdVar.CheckAdd
    'Checks whether the second string is in the combo box and adds the item if not
    If ComBox.Items.IndexOf(ChkStr) = -1 Then ComBox.Items.Add(ChkStr)
  End Sub

  Public Function FilterString(ByRef FilDia As System.Windows.Forms.SaveFileDialog) As String
    'Obtains the filter text
    Dim FilTxt As String = FilDia.Filter
    ' The Filter text alternates descriptions and patterns separated by "|", and FilterIndex is
    ' 1-based. So (FilterIndex - 1) * 2 selects the description of the chosen pair: with
    ' "Text|*.txt|CSV|*.csv" and FilterIndex 2, element 2 is "CSV".
    Dim FilLst As New List(Of String)(FilTxt.Split("|"c))
    FilterString = FilLst(((FilDia.FilterIndex - 1) * 2))
  End Function

  Public Function Includes(ByRef ComBox As System.Windows.Forms.ComboBox, ByVal FndStr As String) As Boolean 'CExcCmdVar.Includes
    'Checks whether a combobox contains the string
    Dim FlsCls As String = FndStr.ToUpper

    ' Each item is read as a String and compared after ToUpper on both sides, so the match ignores
    ' case. The first match returns True.
    For Each SmpObj As String In ComBox.Items
      If SmpObj.ToUpper = FlsCls Then
        Return True
      End If
    Next SmpObj

    Return False

  End Function

  Public Sub MoveSplitter(ByRef PrpGrd As System.Windows.Forms.PropertyGrid, ByVal NewPos As Integer)
    'Moves the divider between the columns
    Dim GrdVew As Object
    ' Reflection reads the PropertyGrid's non-public gridView field, then invokes that object's
    ' non-public MoveSplitterTo with NewPos. This relies on those internal member names in the
    ' framework's PropertyGrid.
    GrdVew = GetType(System.Windows.Forms.PropertyGrid).InvokeMember("gridView", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.GetField, Nothing, PrpGrd, Nothing)
    GrdVew.GetType().InvokeMember("MoveSplitterTo", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.NonPublic, Nothing, GrdVew, New Object() {NewPos})
  End Sub

  Public Sub SelectAll(ByRef LstBox As ListBox) 'CExcCmdVar.SelectAll
    'Selects all the items in the listbox
    Dim SmpInt As Integer

    ' Items are selected one index at a time. In single-selection mode each call replaces the
    ' previous selection, so only the last item stays selected.
    For SmpInt = 0 To LstBox.Items.Count - 1
      LstBox.SetSelected(SmpInt, True)
    Next SmpInt

  End Sub

  Public Sub SelectInvert(ByRef LstBox As ListBox) 'CExcCmdVar.SelectInvert
    'Inverts the seletions in a listbox
    Dim SmpInt As Integer

    For SmpInt = 0 To LstBox.Items.Count - 1
      LstBox.SetSelected(SmpInt, Not LstBox.GetSelected(SmpInt))
    Next SmpInt

  End Sub

  Public Sub SelectNone(ByRef LstBox As ListBox) 'CExcCmdVar.SelectNone
    'Sets all the items in the listbox to not selected
    Dim SmpInt As Integer

    For SmpInt = 0 To LstBox.Items.Count - 1
      LstBox.SetSelected(SmpInt, False)
    Next SmpInt

  End Sub

  Public Sub SetValue(ByRef PrgBar As System.Windows.Forms.ProgressBar, ByVal NewVal As Integer)
    'Handles setting the value of a progressbar
    If NewVal = PrgBar.Maximum Then
      PrgBar.Maximum = NewVal + 1
      PrgBar.Value = NewVal + 1
      PrgBar.Maximum = NewVal
    Else
      PrgBar.Value = NewVal + 1
    End If
    PrgBar.Value = NewVal
  End Sub

  Public Sub SetValue(ByRef PrgBar As System.Windows.Forms.ToolStripProgressBar, ByVal NewVal As Integer)
    'Handles setting the value of a progressbar
    If NewVal = PrgBar.Maximum Then
      PrgBar.Maximum = NewVal + 1
      PrgBar.Value = NewVal + 1
      PrgBar.Maximum = NewVal
    Else
      PrgBar.Value = NewVal + 1
    End If
    PrgBar.Value = NewVal
  End Sub

  Public Sub SetDark(ByRef PrcFrm As System.Windows.Forms.Control)
    'Sets a form and all of its components to a dark theme
    Dim ColDrk As Color = Color.FromArgb(50, 50, 50)
    Dim ColBkg As Color = Color.FromArgb(96, 96, 96)
    Dim ColFnt As Color = Color.FromArgb(240, 240, 240)
    Dim DtaGrd As DataGridView
    Dim PrpGrd As PropertyGrid

    PrcFrm.BackColor = ColDrk
    PrcFrm.ForeColor = ColFnt
    CtrCol.Clear()
    ' The passed control is coloured directly above and is never added to CtrCol; only its
    ' descendants are collected.
    GetControls(PrcFrm.Controls)

    For Each SmpCtl As Control In CtrCol
      ' TypeOf also matches derived types and the first matching branch wins, so a LinkLabel takes
      ' the Label colours and a StatusStrip the ToolStrip colours. Collected controls with no
      ' branch, such as a ProgressBar or DateTimePicker, keep their colours.
      If TypeOf SmpCtl Is Button Then
        CType(SmpCtl, Button).BackColor = ColDrk
        CType(SmpCtl, Button).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is CheckBox Then
        CType(SmpCtl, CheckBox).BackColor = ColDrk
        CType(SmpCtl, CheckBox).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is CheckedListBox Then
        CType(SmpCtl, CheckedListBox).BackColor = ColDrk
        CType(SmpCtl, CheckedListBox).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is ComboBox Then
        CType(SmpCtl, ComboBox).BackColor = ColDrk
        CType(SmpCtl, ComboBox).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is DataGridView Then
        DtaGrd = CType(SmpCtl, DataGridView)
        ' Header visual styles must be off, or the header cell style colours set below are not
        ' used.
        DtaGrd.EnableHeadersVisualStyles = False
        DtaGrd.ColumnHeadersDefaultCellStyle.BackColor = ColBkg
        DtaGrd.ColumnHeadersDefaultCellStyle.ForeColor = ColFnt
        DtaGrd.RowHeadersDefaultCellStyle.BackColor = ColBkg
        DtaGrd.DefaultCellStyle.BackColor = ColDrk
        DtaGrd.DefaultCellStyle.ForeColor = ColFnt
        DtaGrd.BackgroundColor = ColDrk
      ElseIf TypeOf SmpCtl Is Form Then
        CType(SmpCtl, Form).BackColor = ColDrk
        CType(SmpCtl, Form).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is GroupBox Then
        CType(SmpCtl, GroupBox).BackColor = ColDrk
        CType(SmpCtl, GroupBox).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is Label Then
        CType(SmpCtl, Label).BackColor = ColDrk
        CType(SmpCtl, Label).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is ListBox Then
        CType(SmpCtl, ListBox).BackColor = ColDrk
        CType(SmpCtl, ListBox).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is ListView Then
        CType(SmpCtl, ListView).BackColor = ColDrk
        CType(SmpCtl, ListView).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is NumericUpDown Then
        CType(SmpCtl, NumericUpDown).BackColor = ColDrk
        CType(SmpCtl, NumericUpDown).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is Panel Then
        CType(SmpCtl, Panel).BackColor = ColDrk
        CType(SmpCtl, Panel).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is PictureBox Then
        CType(SmpCtl, PictureBox).BackColor = ColDrk
        CType(SmpCtl, PictureBox).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is PropertyGrid Then
        PrpGrd = CType(SmpCtl, PropertyGrid)
        PrpGrd.BackColor = ColDrk
        PrpGrd.ForeColor = ColFnt
        PrpGrd.CommandsBackColor = ColDrk
        PrpGrd.CommandsForeColor = ColFnt
        PrpGrd.ViewBackColor = ColDrk
        PrpGrd.ViewForeColor = ColFnt
        PrpGrd.LineColor = ColFnt
      ElseIf TypeOf SmpCtl Is RadioButton Then
        CType(SmpCtl, RadioButton).BackColor = ColDrk
        CType(SmpCtl, RadioButton).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is SplitContainer Then
        CType(SmpCtl, SplitContainer).BackColor = ColDrk
        CType(SmpCtl, SplitContainer).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is SplitterPanel Then
        CType(SmpCtl, SplitterPanel).BackColor = ColDrk
        CType(SmpCtl, SplitterPanel).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is TabControl Then
        CType(SmpCtl, TabControl).BackColor = ColDrk
        CType(SmpCtl, TabControl).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is TableLayoutPanel Then
        CType(SmpCtl, TableLayoutPanel).BackColor = ColDrk
        CType(SmpCtl, TableLayoutPanel).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is TabPage Then
        CType(SmpCtl, TabPage).BackColor = ColDrk
        CType(SmpCtl, TabPage).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is TextBox Then
        CType(SmpCtl, TextBox).BackColor = ColDrk
        CType(SmpCtl, TextBox).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is TreeView Then
        CType(SmpCtl, TreeView).BackColor = ColDrk
        CType(SmpCtl, TreeView).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is ToolStrip Then
        CType(SmpCtl, ToolStrip).BackColor = ColBkg
        CType(SmpCtl, ToolStrip).ForeColor = ColFnt
      ElseIf TypeOf SmpCtl Is WebBrowser Then
        CType(SmpCtl, WebBrowser).BackColor = ColDrk
        CType(SmpCtl, WebBrowser).ForeColor = ColFnt
      Else
      End If
    Next SmpCtl

  End Sub

  Private Sub GetControls(ByVal CtlCol As System.Windows.Forms.Control.ControlCollection)
    'Obtains all the controls and their children
    Dim NowTyp As String

    For Each SmpCtr As Control In CtlCol
      ' Matching uses the exact runtime class name rather than TypeOf. A class derived from Panel,
      ' for example, has a different name and falls to Case Else.
      NowTyp = SmpCtr.GetType.Name

      Select Case NowTyp
        ' Leaf controls are collected without visiting their child controls.
        Case "Button", "CheckBox", "CheckedListBox", "ComboBox"
          CtrCol.Add(SmpCtr)
        Case "DateTimePicker", "Label", "LinkLabel", "ListBox"
          CtrCol.Add(SmpCtr)
        Case "ListView", "MaskedTextBox", "MonthCalendar", "NumericUpDown"
          CtrCol.Add(SmpCtr)
        Case "PictureBox", "ProgressBar", "RadioButton", "RichTextBox"
          CtrCol.Add(SmpCtr)
        Case "TextBox", "WebBrowser"
          CtrCol.Add(SmpCtr)
        Case "FlowLayoutPanel", "GroupBox", "Panel", "TableLayoutPanel"
          CtrCol.Add(SmpCtr)

          ' Plain containers are collected and then searched recursively for their children.
          GetControls(SmpCtr.Controls)
        Case "SplitContainer"
          CtrCol.Add(SmpCtr)

          ' The two SplitterPanels themselves are not collected; only their children are searched.
          With CType(SmpCtr, SplitContainer)
            GetControls(.Panel1.Controls)
            GetControls(.Panel2.Controls)
          End With
        Case "TabControl"
          CtrCol.Add(SmpCtr)

          ' Each TabPage is collected explicitly, and then its own controls are searched.
          For Each SmpPag As TabPage In CType(SmpCtr, TabControl).TabPages
            CtrCol.Add(SmpPag)

            GetControls(SmpPag.Controls)
          Next SmpPag
        ' TreeView and the strip types below are collected without visiting any child controls.
        Case "TreeView"
          CtrCol.Add(SmpCtr)
        Case "StatusStrip", "ToolStrip"
          CtrCol.Add(SmpCtr)
        Case Else
          ' Any other type, including Form, DataGridView, PropertyGrid and user controls, is
          ' collected and its children searched. The inner controls of such composites therefore
          ' also reach SetDark's type chain.
          CtrCol.Add(SmpCtr)
          GetControls(SmpCtr.Controls)
      End Select
    Next SmpCtr

  End Sub

End Module
