' Option Compare Text makes every = test and Select Case on strings in this file ignore case. The
' code manages layer filters and layer states for the layer editing form. Filters come from a text
' export and can be listed, renamed and applied to the layer grid. States can be created,
' described, renamed, imported, exported, deleted and restored. Filter work edits the database's
' LayerFilters tree and saves it by assigning the tree back, while state work goes through StaMgr
' and the layer states dictionary. The tree view TreVue holds filter nodes under FltTop and state
' nodes under StaTop, and handlers that act on one item take its name from the selected node's
' text. StaMsk is shared by the option boxes, StaTreeInit and StaRes_Click to choose which layer
' properties a restore applies.
Option Compare Text

Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.LayerManager

Partial Public Class LayManager
    Inherits Form
    'Form which allows user to edit the layer table

    Private Sub FltImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltImp.Click

        Using ImpDia As New OpenFileDialog
            With ImpDia
                .Filter = "Layer Filter Export (*.lfe)|*.lfe"
                .Title = "Layer Filter File"
            End With

            ' Each line of the chosen file is one filter. It is a backslash-separated path of
            ' Name<Type> segments, then a ¦, then either a filter expression or a comma list of
            ' layer names. All lines are read into FltExt first and only then applied to the
            ' drawing.
            If ImpDia.ShowDialog = DialogResult.OK Then

                'Clear list to hold new data
                FltExt.Clear()

                'Open the layer filter export
                Using fin As StreamReader = New StreamReader(ImpDia.FileName, Encoding.Default)
                    'Loop while data can be read from file
                    Do While fin.Peek() >= 0
                        Dim str As String = fin.ReadLine()

                        'Extract the layer filter information
                        FltExt.Add(str)
                    Loop
                    fin.Close()
                End Using

                'Insert the filters into the drawing
                Dim DBase As Database = Application.DocumentManager.MdiActiveDocument.Database
                ' Filters is edited in memory and reaches the drawing only when it is assigned
                ' back to DBase.LayerFilters after the loop.
                Dim Filters As LayerFilterTree = DBase.LayerFilters

                ' Lines are applied in file order, so a parent filter listed before its children
                ' is created first and the later child lines can find it.
                For Each Str As String In FltExt

                    'Split the line up
                    Dim FltNam As String = ""
                    Dim FltTyp As String = ""
                    Dim ExpStr As String = ""
                    ' A line with no ¦ leaves StrLst with one item, so reading StrLst(1) below
                    ' throws. A segment with no < makes IndexOf return -1, so the Substring calls
                    ' throw.
                    Dim StrLst As List(Of String) = New List(Of String)(Str.Split("¦"c))

                    Dim FltCol As LayerFilterCollection = Nothing
                    ' A path without a backslash names a filter at the top of the tree. Name and
                    ' type are split at the first <, so 'Walls<LayerGroup>' gives FltNam 'Walls'
                    ' and FltTyp '<LayerGroup>'.
                    If Not StrLst(0).Contains("\") Then

                        'This must be a root level layer filter
                        FltCol = Filters.Root.NestedFilters
                        FltNam = StrLst(0).Substring(0, StrLst(0).IndexOf("<"))
                        FltTyp = StrLst(0).Substring(StrLst(0).IndexOf("<"))
                        ExpStr = StrLst(1)

                    Else

                        'Find the parent filter
                        FltCol = Filters.Root.NestedFilters
                        Dim ParLst As List(Of String) = New List(Of String)(StrLst(0).Split("\"c))
                        ' Every segment except the last is a parent to descend into. For
                        ' 'Walls<LayerGroup>\Ext<LayerFilter>', Index runs only over 0, moving
                        ' FltCol into the nested filters of Walls, and the last segment then gives
                        ' FltNam 'Ext'. A parent that is not found leaves FltCol at the level
                        ' reached so far.
                        For Index As Integer = 0 To ParLst.Count - 2
                            Dim StrNam, ParNam As String
                            StrNam = ParLst(Index)
                            ParNam = StrNam.Substring(0, StrNam.IndexOf("<"))
                            For Each Par As LayerFilter In FltCol
                                If Par.Name.ToUpper = ParNam.ToUpper Then
                                    FltCol = Par.NestedFilters
                                    Exit For
                                End If
                            Next
                        Next

                        Dim StrNam2 As String = ParLst(ParLst.Count - 1)
                        FltNam = StrNam2.Substring(0, StrNam2.IndexOf("<"))
                        FltTyp = StrNam2.Substring(StrNam2.IndexOf("<"))
                        ExpStr = StrLst(1)

                    End If

                    'Find the matching filter in the existing structure
                    Dim LayFlt As Object = Nothing
                    ' An existing filter with the same name, in any case, is kept as it is, so
                    ' only names not yet present are created.
                    For Each Lay As LayerFilter In FltCol
                        If Lay.Name.ToUpper = FltNam.ToUpper Then
                            LayFlt = Lay
                            Exit For
                        End If
                    Next

                    'Must need to add new filter so create it
                    If LayFlt Is Nothing Then
                        ' LayFlt is typed Object, so the FilterExpression, LayerIds and Name calls
                        ' below are late bound and work for both filter kinds. Under Option
                        ' Compare Text the type tag matches in any case.
                        Select Case FltTyp
                            Case "<LayerFilter>"
                                LayFlt = New LayerFilter()
                                ' When SupExtStrings.IsValid rejects the expression, the property
                                ' filter is still created, just without an expression.
                                If SupExtStrings.IsValid(ExpStr) Then
                                    LayFlt.FilterExpression = ExpStr
                                End If
                            Case "<LayerGroup>"
                                LayFlt = New LayerGroup()
                                Using Trn As Transaction = DBase.TransactionManager.StartTransaction
                                    Dim LayTbl As LayerTable = DirectCast(DBase.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)
                                    ' For a group, the part after ¦ is a comma list of layer
                                    ' names. Names not in the layer table are skipped, and the
                                    ' rest are added by ObjectId.
                                    Dim StrLay As List(Of String) = New List(Of String)(ExpStr.Split(","c))
                                    For Each Lay As String In StrLay
                                        If LayTbl.Has(Lay) Then
                                            Dim LayTmp As LayerTableRecord = DirectCast(Trn.GetObject(LayTbl.Item(Lay), OpenMode.ForRead), LayerTableRecord)
                                            LayFlt.LayerIds.Add(LayTmp.ObjectId)
                                        End If
                                    Next
                                End Using
                        End Select
                        LayFlt.Name = FltNam
                        FltCol.Add(LayFlt)
                    End If
                Next

                'Write the modified filters
                DBase.LayerFilters = Filters
                ' The count is the number of lines read from the file, which includes filters that
                ' already existed and were left unchanged.
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("DS> Total of (" + FltExt.Count.ToString + ") Filters Imported or Updated.")
            End If
        End Using

        'Refresh the tree list
        FltTop.Nodes.Clear()
        ' The filter branch is rebuilt here even when the file dialog was cancelled.
        FltTreeInit()
    End Sub

    Private Sub FltRen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FltRen.Click
        'Rename the selected filter

        'Loop thru the filters and find selected
        Dim SelStr As String = TreVue.SelectedNode.Text
        Dim Filters As LayerFilterTree = DatBas.LayerFilters
        Dim FltCol As LayerFilterCollection = Filters.Root.NestedFilters
        ' Only top-level filters are searched. The first name match ends the handler, whether or
        ' not the filter was renamed.
        For Each Filt As LayerFilter In FltCol
            If Filt.Name = SelStr Then

                'Selected filter found
                If Filt.AllowRename Then
                    Dim NewNam As String = InputWindow("New Name:", Text, SelStr)
                    ' The rename is saved by reassigning the whole filter tree, then the node text
                    ' is changed and the tree resorted to keep its order.
                    If SupExtStrings.IsValid(NewNam) And NewNam <> SelStr Then
                        Filt.Name = NewNam
                        DatBas.LayerFilters = Filters
                        TreVue.SelectedNode.Text = NewNam
                        TreVue.Sort()
                    End If
                Else
                    MsgBox("Cannot rename [" + SelStr + "]", 0 + vbExclamation, Text)
                End If
                Exit Sub
            End If
        Next
    End Sub

    Private Sub FltRes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FltRes.Click
        'Show the selected filter


        'Loop thru the filters and find selected
        Dim SelStr As String = TreVue.SelectedNode.Text
        Dim Filters As LayerFilterTree = DatBas.LayerFilters
        Dim FltCol As LayerFilterCollection = Filters.Root.NestedFilters

        ' Only top-level filters are searched. When none matches, the grid rows keep their current
        ' visibility, but the label below still shows the selected name.
        For Each Filt As LayerFilter In FltCol
            If Filt.Name = SelStr Then

                'Selected filter match found
                If Not Filt.IsIdFilter Then

                    'This is the property filter so use it
                    For Ind As Integer = 0 To PrcGrd.RowCount - 1
                        ' Each grid row's Tag holds the ObjectId of its layer. A property filter
                        ' tests the layer record itself, and the row stays visible only when
                        ' Filter returns True.
                        Dim LayId As ObjectId = CType(PrcGrd.Rows(Ind).Tag, ObjectId)
                        Dim LayTbl As LayerTableRecord = DirectCast(TrnAct.GetObject(LayId, OpenMode.ForRead), LayerTableRecord)
                        PrcGrd.Rows(Ind).Visible = Filt.Filter(LayTbl)
                    Next
                Else

                    'This is group id so use it
                    Dim GrpFlt As LayerGroup = CType(Filt, LayerGroup)
                    ' A group holds an explicit list of layer ids, so a row's visibility is just
                    ' whether its id is in that list.
                    Dim LayCol As LayerCollection = GrpFlt.LayerIds
                    For Ind As Integer = 0 To PrcGrd.RowCount - 1
                        Dim LayId As ObjectId = CType(PrcGrd.Rows(Ind).Tag, ObjectId)
                        PrcGrd.Rows(Ind).Visible = LayCol.Contains(LayId)
                    Next
                End If
                Exit For
            End If
        Next
        TreLab.Text = "Filter:"
        TreVal.Text = SelStr
    End Sub

    ''' <summary>
    ''' Lists the top-level filters under FltTop in name order. Groups get the image key FltGrp and
    ''' property filters get FltPrp, so the click handlers can tell them apart.
    ''' </summary>
    Private Sub FltTreeInit()
        'Initialize the filter section of tree

        'Setup filter dictionary to accept the match key
        Dim FltDic As SortedDictionary(Of String, String) = New SortedDictionary(Of String, String)

        'Loop thru the filters
        Dim Filters As LayerFilterTree = DatBas.LayerFilters
        Dim FltCol As LayerFilterCollection = Filters.Root.NestedFilters
        ' SortedDictionary orders the names with the default string comparer, and Add throws if
        ' two filter names compare equal under it.
        For Each Filt As LayerFilter In FltCol

            'Create the match key type
            Dim FltTyp As String = IIf(Filt.GetType.Name = "LayerGroup", "FltGrp", "FltPrp")

            'Fill dictionary with the needed data
            FltDic.Add(Filt.Name, FltTyp)
        Next

        'Now loop thru the dictionary and update the tree
        For Each KvpFlt As KeyValuePair(Of String, String) In FltDic
            Dim FltNam As String = KvpFlt.Key
            Dim FltTyp As String = KvpFlt.Value
            ' The Xref filter is left out of the list, and the test ignores case under Option
            ' Compare Text.
            If FltNam = "Xref" Then
                'Skip the standard
            Else
                'Add the node
                Dim FltNod As TreeNode = FltTop.Nodes.Add(DateTimeKey(Nothing), FltNam, FltTyp, FltTyp)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes every layer state in the drawing and empties the state branch. The True argument to
    ''' LayerStatesDictionaryId has the dictionary created when the drawing has none.
    ''' </summary>
    Private Sub StaDea_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaDea.Click
        'Dispose all the layer states

        'Load the state dictionary
        Using LayDct As DBDictionary = CType(TrnAct.GetObject(DatBas.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead), DBDictionary)
            If LayDct.Count > 0 Then
                ' Names are copied out first because deleting states while enumerating the
                ' dictionary would change it mid-loop.
                Dim StaNms As New List(Of String)
                For Each Entry As DBDictionaryEntry In LayDct
                    StaNms.Add(Entry.Key.ToString)
                Next
                For Each StaNam As String In StaNms
                    StaMgr.DeleteLayerState(StaNam)
                Next
                StaTop.Nodes.Clear()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the state named by the selected node's text, then drops that node from the tree.
    ''' </summary>
    Private Sub StaDei_Click(ByVal sender As Object, ByVal e As EventArgs)
        'Remove the layer state

        Dim StaNam As String = TreVue.SelectedNode.Text
        StaMgr.DeleteLayerState(StaNam)
        TreVue.SelectedNode.Remove()
    End Sub

    Private Sub StaDes_Click(ByVal sender As Object, ByVal e As EventArgs)
        'Change the description of the selected state

        Dim NewDes As String
        Dim OldDes As String
        Dim StaNam As String = TreVue.SelectedNode.Text
        ' The node's tooltip carries the state's description, as loaded in StaTreeInit. It serves
        ' as the old value shown in the prompt and is updated to match a saved change.
        OldDes = TreVue.SelectedNode.ToolTipText
        NewDes = InputWindow(StaNam + " Description:", Text, OldDes)
        If SupExtStrings.IsValid(NewDes) And NewDes <> OldDes Then
            StaMgr.SetLayerStateDescription(StaNam, NewDes)
            TreVue.SelectedNode.ToolTipText = NewDes
        End If
    End Sub

    Private Sub StaExa_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaExa.Click
        'Export all states

        Using FolDlg As New FolderBrowserDialog
            FolDlg.SelectedPath = Prefix(ActEdt())
            If FolDlg.ShowDialog() = DialogResult.OK AndAlso SupExtStrings.IsValid(FolDlg.SelectedPath) Then
                Dim FolSel As String = FolDlg.SelectedPath
                ' Each node under StaTop is exported as the chosen folder, a backslash, the node
                ' text and .las, so for folder F a state named Plan goes to F\Plan.las.
                For Each NodChi As TreeNode In StaTop.Nodes
                    Dim LocNam As String = NodChi.Text
                    Dim OutPut As String = FolSel & "\" & LocNam & ".las"
                    StaMgr.ExportLayerState(LocNam, OutPut)
                Next
            End If
        End Using
    End Sub

    Private Sub StaExi_Click(ByVal sender As Object, ByVal e As EventArgs)
        'Export the selected layer state

        Using ExpDia As New SaveFileDialog
            With ExpDia
                .Filter = "AutoCAD Layer States (*.las)|*.las"
                .Title = "Create Layer State File"
                If .ShowDialog = DialogResult.OK Then
                    ' The exported state is the one whose node is selected when the dialog closes.
                    Dim LaySta As String = TreVue.SelectedNode.Text
                    StaMgr.ExportLayerState(LaySta, ExpDia.FileName)
                End If
            End With
        End Using
    End Sub

    Private Sub StaImp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaImp.Click
        'Import the selected layer states

        'Select the layer filter
        Dim NewSta As String = ""
        Using ImpDia As New OpenFileDialog
        With ImpDia
            .Filter = "All Supported Formats|*.las;*.lsf;*.lay|AutoCAD Layer States (*.las)|*.las|ToolPac Layer States (*.lsf)|*.lsf|Express/SurvCADD States (*.lay)|*.lay"
            .Title = "Select Layer State File"
            .Multiselect = True
            If .ShowDialog = DialogResult.OK Then

                'Varify the filter name does not allready exist
                For Each LasFil As String In .FileNames
                    ' The state name comes from the file name without its extension. A file whose
                    ' name matches an existing state is skipped with a message to the editor
                    ' instead of being imported.
                    Dim StaNam As String = Path.GetFileNameWithoutExtension(LasFil)
                    If Not StaMgr.HasLayerState(StaNam) Then

                        'Restore the state
                        Select Case Path.GetExtension(LasFil).ToUpper
                            Case ".LAS"
                                'Standard state import
                                StaMgr.ImportLayerState(LasFil)
                            Case ".LAY"
                                'This needs to be converted
                                MsgBox("Feature Not Implemented Yet", 0 + vbInformation, Text)
                                Continue For
                            Case ".LSF"
                                'This needs to be converted
                                MsgBox("Feature Not Implemented Yet", 0 + vbInformation, Text)
                                Continue For
                        End Select

                        'Add it to the tree
                        StaTop.Nodes.Add(DateTimeKey(Nothing), StaNam, "StaItm", "StaItm")
                        ' NewSta holds the last state actually imported, so it stays empty when
                        ' every file was skipped or shown only a message.
                        NewSta = StaNam
                    Else
                        EchoString(SupExtEditor.ActEdt(), "DS> Layer State [" + StaNam + "] Already Exists", True)
                    End If
                Next

                'Sort the new results
                TreVue.Sort()
                StaTop.ExpandAll()

                'Now ask if single file if user wishes to restore
                If .FileNames.Length = 1 AndAlso NewSta <> "" Then
                    ' The restore offer comes only when one file was chosen and imported. Its node
                    ' is selected before the call because StaRes_Click restores whichever node is
                    ' selected.
                    Dim RstSta As MsgBoxResult = MsgBox("Restore State [" + NewSta + "] Now?", MsgBoxStyle.YesNo, Text)
                    If RstSta = MsgBoxResult.Yes Then
                        For Each Nod As TreeNode In StaTop.Nodes
                            If Nod.Text = NewSta Then
                                TreVue.SelectedNode = Nod
                                StaRes_Click(Nothing, Nothing)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            End If
        End With
        End Using
    End Sub

    Private Sub StaNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StaNew.Click
        'Create new layer state

        Dim LtsNam As String = InputWindow("Name:", Text, "")
        If SupExtStrings.IsValid(LtsNam) Then
            If Not StaMgr.HasLayerState(LtsNam) Then
                ' 1023 is 1+2+4+...+512, every bit below 1024, so a new state saves all those
                ' properties whatever the option boxes show. StaMsk plays no part here.
                StaMgr.SaveLayerState(LtsNam, 1023, ObjectId.Null)
                StaTop.Nodes.Add(DateTimeKey(Nothing), LtsNam, "StaItm", "StaItm")

                'Sort the new results
                TreVue.Sort()

            Else
                MsgBox("State Already Exists", 0 + vbExclamation, Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds StaMsk by adding one bit per checked box: Off 1, Frz 2, Lok 4, Plt 8, Nvf 16, Col
    ''' 32, Ltp 64, Lwt 128, Pst 256 and Trn 1024, so Off, Frz and Trn checked gives 1027. Only the
    ''' six boxes in the Handles list trigger it, and nothing is recomputed while IsInit is True.
    ''' </summary>
    Private Sub StaOpt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AndLtp.CheckedChanged,
        AndLok.CheckedChanged, AndPlt.CheckedChanged, AndPst.CheckedChanged, AndTrn.CheckedChanged,
        AndNvf.CheckedChanged
        'Code an option

        If Not IsInit Then

            'Process the change
            StaMsk = 0
            If AndOff.Checked Then StaMsk = StaMsk + 1
            If AndFrz.Checked Then StaMsk = StaMsk + 2
            If AndLok.Checked Then StaMsk = StaMsk + 4
            If AndPlt.Checked Then StaMsk = StaMsk + 8
            If AndNvf.Checked Then StaMsk = StaMsk + 16
            If AndCol.Checked Then StaMsk = StaMsk + 32
            If AndLtp.Checked Then StaMsk = StaMsk + 64
            If AndLwt.Checked Then StaMsk = StaMsk + 128
            If AndPst.Checked Then StaMsk = StaMsk + 256
            If AndTrn.Checked Then StaMsk = StaMsk + 1024
        End If
    End Sub

    Private Sub StaRen_Click(ByVal sender As Object, ByVal e As EventArgs)
        'Rename the selected state

        Dim NewNam As String
        Dim OldNam As String = TreVue.SelectedNode.Text
        NewNam = InputWindow("New Name:", Text, OldNam)
        If SupExtStrings.IsValid(NewNam) And NewNam <> OldNam Then
            ' The drawing's state is renamed first and the node text then follows, so the tree
            ' keeps showing names StaMgr can find.
            StaMgr.RenameLayerState(OldNam, NewNam)
            TreVue.SelectedNode.Text = NewNam

            'Sort the new results
            TreVue.Sort()
        End If
    End Sub

    Private Sub StaRes_Click(ByVal sender As Object, ByVal e As EventArgs)

        'Show the selected state
        Dim StaNam As String = TreVue.SelectedNode.Text
        ' StaMsk chooses which saved layer properties the restore applies.
        StaMgr.RestoreLayerState(StaNam, ObjectId.Null, 0, CType(StaMsk, LayerStateMasks))

        'Turn off all parts of state need be
        If ResOff.Checked Then

            'Turn off all layers
            Dim LayTbl As LayerTable = DirectCast(DatBas.LayerTableId.GetObject(OpenMode.ForRead, False), LayerTable)
            ' With ResOff checked, every layer is switched off and the state is restored a second
            ' time, so only layers the state turns on end up on. This relies on the Off box's bit
            ' 1 being set in StaMsk; without it, the second restore leaves all layers off.
            Try
                For Each LayId As ObjectId In LayTbl
                    Dim LayTmp As LayerTableRecord = DirectCast(TrnAct.GetObject(LayId, OpenMode.ForWrite), LayerTableRecord)
                    LayTmp.IsOff = True
                Next
            Finally
                If Not LayTbl Is Nothing Then
                    LayTbl.Dispose()
                End If
            End Try
            StaMgr.RestoreLayerState(StaNam, ObjectId.Null, 0, CType(StaMsk, LayerStateMasks))
        End If

        ' The grid is reloaded to show the restored layer properties, and clearing CurrentCell
        ' leaves no cell selected afterwards.
        LayGrd_FillData(True, True)
        PrcGrd.CurrentCell = Nothing
        TreLab.Text = "State:"
        TreVal.Text = StaNam
    End Sub

    Private Sub StaTreeInit()
        'Initialize the state dictionary
        Using LayDct As DBDictionary = CType(TrnAct.GetObject(DatBas.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead), DBDictionary)
            If LayDct.Count > 0 Then
                For Each Entry As DBDictionaryEntry In LayDct
                    Dim StaNam As String = Entry.Key.ToString
                    Dim StaDes As String = ""

                    'Some states have errors in getting the description
                    Try
                        ' Reading a description can throw for some states, so failures are ignored
                        ' and the node gets an empty tooltip.
                        StaDes = StaMgr.GetLayerStateDescription(StaNam)
                    Catch ex As Exception
                    End Try

                    Dim StaNod As TreeNode = StaTop.Nodes.Add(DateTimeKey(Nothing), StaNam, "StaItm", "StaItm")
                    StaNod.ToolTipText = StaDes
                Next
            End If
        End Using
        ' The boxes are set from the saved StaMsk bits, where a nonzero And result counts as True,
        ' so StaMsk 1027 checks Off, Frz and Trn. Boxes are only ever checked here, never cleared.
        If (StaMsk And 1) Then AndOff.Checked = True
        If (StaMsk And 2) Then AndFrz.Checked = True
        If (StaMsk And 4) Then AndLok.Checked = True
        If (StaMsk And 8) Then AndPlt.Checked = True
        If (StaMsk And 16) Then AndNvf.Checked = True
        If (StaMsk And 32) Then AndCol.Checked = True
        If (StaMsk And 64) Then AndLtp.Checked = True
        If (StaMsk And 128) Then AndLwt.Checked = True
        If (StaMsk And 256) Then AndPst.Checked = True
        If (StaMsk And 1024) Then AndTrn.Checked = True
    End Sub

    Private Sub TreVue_AfterSelect(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs)
        'Show the selected item

        If StaClk.Checked AndAlso TreVue.SelectedNode.SelectedImageKey = "StaItm" Then
            StaRes_Click(Nothing, Nothing)
        ElseIf FltClk.Checked AndAlso FltLst.Contains(TreVue.SelectedNode.SelectedImageKey) Then
            FltRes_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub TreVue_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        'Use right mouse to decide which context sensitive menu to use

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The context menu follows the selected node's image key, so each collection node and
            ' each kind of item gets its own menu.
            If TreVue.SelectedNode.SelectedImageKey = "StaCol" Then
                StaCol.Show(TreVue, New Point(e.X, e.Y))
            ElseIf TreVue.SelectedNode.SelectedImageKey = "StaItm" Then
                StaItm.Show(TreVue, New Point(e.X, e.Y))
            ElseIf TreVue.SelectedNode.SelectedImageKey = "FltCol" Then
                FltCol.Show(TreVue, New Point(e.X, e.Y))
            ElseIf FltLst.Contains(TreVue.SelectedNode.SelectedImageKey) Then
                FltItm.Show(TreVue, New Point(e.X, e.Y))
            End If
        End If
    End Sub

    Private Sub TreVue_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        'Use left mouse double click to show the selected item

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' A left double click restores a state item or applies a filter item whatever StaClk
            ' and FltClk are set to.
            If TreVue.SelectedNode.SelectedImageKey = "StaItm" Then
                StaRes_Click(Nothing, Nothing)
            ElseIf FltLst.Contains(TreVue.SelectedNode.SelectedImageKey) Then
                FltRes_Click(Nothing, Nothing)
            End If
        End If
    End Sub

End Class

''' <summary>
''' Sorts DataGridView rows by the Boolean kept in the Tag of one column's cell; the column index is
''' given when the comparer is constructed.
''' </summary>
Friend Class RowComparer
    Implements System.Collections.IComparer

    Private SrtInd As Integer = 0               'Sort index

    Public Sub New(ByVal ColInd As Integer)
        SrtInd = ColInd
    End Sub

    ' Compare the Hidden cell of the two DataGridView Rows.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim GrdRow1 As DataGridViewRow = CType(x, DataGridViewRow)
        Dim Beg1 As Boolean = CBool(GrdRow1.Cells(SrtInd).Tag)
        Dim GrdRow2 As DataGridViewRow = CType(y, DataGridViewRow)
        Dim Beg2 As Boolean = CBool(GrdRow2.Cells(SrtInd).Tag)

        ' Rows whose Tag is False sort before rows whose Tag is True, and a Tag of Nothing
        ' converts to False. Comparing a True row with a False row returns 1, so the True row goes
        ' after.
        If Beg1 = Beg2 Then
            Return 0
        ElseIf Beg1 And Not Beg2 Then
            Return 1
        Else
            Return -1
        End If
    End Function 'IComparer.Compare()
End Class
