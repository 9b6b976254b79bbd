' Manages the layer filters and layer states of the active drawing from the layer manager form,
' showing them in a tree view under FltTop and StaTop. Filters are exported to a text file with
' one line per filter: a path of name<type> parts joined by backslashes, then ¦, then the filter
' expression or a comma list of group layer names. Import reads the same lines back and creates
' any filter missing at its path. Applying a filter hides PrcGrd rows, and restoring a state uses
' the mask StaMsk, which the option check boxes keep in step. Option Compare Text makes every =
' and <> on strings here ignore case.
Option Compare Text

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.LayerManager

Partial Public Class LayManager
    Inherits Form

#Region "Filter"

    ''' <summary>
    ''' Deletes the selected filter, searching only the top-level collection by node text, so a
    ''' nested filter with that name is not matched. The first match ends the search whether or not
    ''' the filter may be deleted.
    ''' </summary>
    Private Sub FltDei_Click(sender As Object, e As EventArgs) Handles FltDei.Click

        Dim myName As String = TreVue.SelectedNode.Text

        Dim myFilTre As LayerFilterTree = DatBas.LayerFilters
        Dim myFilCol As LayerFilterCollection = myFilTre.Root.NestedFilters

        ' The loop runs backwards so that removing an item does not shift the indexes still to be
        ' visited.
        For n As Integer = myFilCol.Count - 1 To 0 Step -1
            If myFilCol(n).Name = myName Then
                If myFilCol(n).AllowDelete Then
                    myFilCol.Remove(myFilCol(n))
                    TreVue.SelectedNode.Remove()
                Else
                    MsgBox("Cannot remove [" & myName & "]", MsgBoxStyle.Exclamation, Text)
                End If
                Exit For
            End If
        Next n

        ' The tree is written back even when no filter matched or the removal was refused.
        DatBas.LayerFilters = myFilTre

    End Sub

    ''' <summary>
    ''' Writes every filter except Xref to the chosen file, one line each. FltExt is cleared first,
    ''' then filled by FilterExtractSub, which recurses through nested filters.
    ''' </summary>
    Private Sub FltExp_Click(sender As Object, e As EventArgs) Handles FltExp.Click

        Using Dlg As New SaveFileDialog
            Dlg.Filter = "Layer Filter Export (*.lfe)|*.lfe"
            Dlg.Title = "Layer Filter File"
            Dlg.OverwritePrompt = False

            ' Cancelling jumps past the export to the end of the method.
            If Dlg.ShowDialog <> DialogResult.OK Then GoTo Final


            FltExt.Clear()

            Dim myDBS As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim myFilCol As LayerFilterCollection = myDBS.LayerFilters.Root.NestedFilters
            FilterExtractSub("", myFilCol)

            ' The file is overwritten, not appended. Import reads with the same encoding, so the ¦
            ' separator survives the round trip.
            Using sw As New IO.StreamWriter(Dlg.FileName, False, System.Text.Encoding.Default)
                For Each Mem As String In FltExt
                    sw.WriteLine(Mem)
                Next Mem
                sw.Close()
            End Using

            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("DS> Total of (" & FltExt.Count.ToString & ") Filters Exported")
        End Using

Final:

    End Sub

    ''' <summary>
    ''' Adds one line to FltExt per filter in FltCol and then descends into its children, passing
    ''' the parent's path as the new prefix. For example, group Walls holding layers A and B under
    ''' property filter Arch gives "Arch&lt;LayerFilter&gt;\Walls&lt;LayerGroup&gt;¦A,B".
    ''' </summary>
    Private Sub FilterExtractSub(FltLev As String, FltCol As LayerFilterCollection)

        For Each Flt As LayerFilter In FltCol
            ' Xref and its children are skipped at any depth; under Option Compare Text this match
            ' ignores case.
            If Flt.Name.ToUpper = "XREF" Then Continue For
            ' The exact runtime type name is compared, so a LayerGroup takes the second branch
            ' even though it is also a LayerFilter. A filter of any other type writes no line of
            ' its own, though its children are still visited.
            If Flt.GetType.Name = "LayerFilter" Then
                FltExt.Add(FltLev & Flt.Name & "<LayerFilter>" & "¦" & Flt.FilterExpression)

            ElseIf Flt.GetType.Name = "LayerGroup" Then
                Dim Grp As LayerGroup = Flt
                Dim Lyr As New List(Of String)
                Dim myDBS As Database = Application.DocumentManager.MdiActiveDocument.Database
                ' The layer names of the group are read through a short transaction opened on the
                ' active document's database.
                Using myTrn As Transaction = myDBS.TransactionManager.StartTransaction
                    Dim myLtb As LayerTable = myDBS.LayerTableId.GetObject(OpenMode.ForWrite)
                    Dim myLtr As LayerTableRecord
                    For Each Rec As ObjectId In Grp.LayerIds
                        myLtr = myTrn.GetObject(Rec, OpenMode.ForRead)
                        Lyr.Add(myLtr.Name)
                    Next Rec
                End Using
                ' Group layers are joined with commas, so a group with no layers produces an empty
                ' text after ¦.
                FltExt.Add(FltLev & Flt.Name & "<LayerGroup>" & "¦" & Join(Lyr.ToArray, ","))
            End If

            If Flt.NestedFilters.Count > 0 Then
                ' The prefix grows by one name<type> segment and a backslash at each level of
                ' nesting.
                FilterExtractSub(FltLev & Flt.Name & "<" & Flt.GetType.Name & ">\", Flt.NestedFilters)
            End If

        Next Flt

    End Sub

    ''' <summary>
    ''' Reads a filter file and creates each listed filter that does not yet exist at its path, then
    ''' rebuilds the filter tree nodes. A filter whose name is already present keeps its current
    ''' content.
    ''' </summary>
    Private Sub FltImp_Click(sender As Object, e As EventArgs) Handles FltImp.Click

        Using Dlg As New OpenFileDialog
            Dlg.Filter = "Layer Filter Export (*.lfe)|*.lfe"
            Dlg.Title = "Layer Filter File"
            If Dlg.ShowDialog <> DialogResult.OK Then GoTo Final

            FltExt.Clear()
            Using inpFile As New IO.StreamReader(Dlg.FileName, System.Text.Encoding.Default)
                While inpFile.Peek() >= 0
                    Dim FltFil As String = inpFile.ReadLine()
                    FltExt.Add(FltFil)
                End While
                inpFile.Close()
            End Using

            Dim myDBS As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim myFilTre As LayerFilterTree = myDBS.LayerFilters

            For Each Mem As String In FltExt

                ' A blank line, such as a trailing empty one, holds no filter and is skipped.
                If Mem.Trim.Length = 0 Then Continue For
                Dim fltFilPnt As String = ""
                Dim fltFilKey As String = ""
                Dim fltFilStr As String = ""
                ' Splitting on ¦ gives the path with its type in part 0 and the expression or
                ' layer list in part 1.
                Dim fltFilScn As New List(Of String)(Mem.Split(CChar("¦")))
                Dim fltFilCol As LayerFilterCollection = Nothing

                ' A path without a backslash is a top-level filter. Its name is the text before
                ' the first "<", and its key is the rest, such as "<LayerGroup>".
                If Not fltFilScn(0).Contains("\") Then  'Main Level
                    fltFilCol = myFilTre.Root.NestedFilters
                    fltFilPnt = fltFilScn(0).Substring(0, fltFilScn(0).IndexOf("<"))
                    fltFilKey = fltFilScn(0).Substring(fltFilScn(0).IndexOf("<"))
                    fltFilStr = fltFilScn(1)

                Else    'Nested Name
                    fltFilCol = myFilTre.Root.NestedFilters
                    ' For a nested path, every segment but the last names a parent to walk into.
                    ' "Arch<LayerFilter>\Walls<LayerGroup>" walks into Arch, then creates or finds
                    ' Walls there.
                    Dim fltFilLvl As New List(Of String)(fltFilScn(0).Split(CChar("\")))
                    For m As Integer = 0 To fltFilLvl.Count - 2
                        Dim fltFilSel As String = fltFilLvl(m)
                        Dim fltFilsel_Nam As String = fltFilSel.Substring(0, fltFilSel.IndexOf("<"))
                        ' When a parent name is not found, the walk stays at the last collection
                        ' that was matched.
                        For Each Flt As LayerFilter In fltFilCol
                            If Flt.Name.ToUpper = fltFilsel_Nam.ToUpper Then
                                fltFilCol = Flt.NestedFilters
                                Exit For
                            End If
                        Next Flt
                    Next m
                    ' The last segment gives the name and type key of the filter itself.
                    Dim fltFilFir As String = fltFilLvl(fltFilLvl.Count - 1)
                    fltFilPnt = fltFilFir.Substring(0, fltFilFir.IndexOf("<"))
                    fltFilKey = fltFilFir.Substring(fltFilFir.IndexOf("<"))
                    fltFilStr = fltFilScn(1)
                End If

                Dim New_Flt As Object = Nothing

                'Scan base level for name
                For Each Flt As LayerFilter In fltFilCol
                    ' Names are compared in upper case, so an existing filter is found regardless
                    ' of case.
                    If Flt.Name.ToUpper = fltFilPnt.ToUpper Then
                        New_Flt = Flt
                        Exit For
                    End If
                Next Flt

                'Create the Layer Filter
                If New_Flt Is Nothing Then
                    ' An invalid or empty expression leaves the new filter's default expression in
                    ' place.
                    If fltFilKey = "<LayerFilter>" Then
                        New_Flt = New LayerFilter
                        If SupExtStrings.IsValid(fltFilStr) Then New_Flt.FilterExpression = fltFilStr
                    ElseIf fltFilKey = "<LayerGroup>" Then
                        New_Flt = New LayerGroup

                        Using myTrn As Transaction = myDBS.TransactionManager.StartTransaction
                            Dim myLtb As LayerTable = myDBS.LayerTableId.GetObject(OpenMode.ForWrite)
                            ' Listed layers missing from this drawing's layer table are silently
                            ' left out of the group.
                            Dim myLyr As List(Of String) = New List(Of String)(fltFilStr.Split(CChar(",")))

                            For Each Mem1 As String In myLyr
                                If myLtb.Has(Mem1) Then
                                    Dim myLtr As LayerTableRecord = myTrn.GetObject(myLtb(Mem1), OpenMode.ForRead)
                                    New_Flt.LayerIds.Add(myLtr.ObjectId)
                                End If
                            Next Mem1
                        End Using

                    End If
                    ' When the key is neither type, New_Flt is still Nothing at this point.
                    New_Flt.Name = fltFilPnt
                    fltFilCol.Add(New_Flt)
                End If

            Next Mem

            ' All additions are stored by assigning the edited tree back once after the loop.
            myDBS.LayerFilters = myFilTre

            ' The reported count is the number of lines read, including blank lines and filters
            ' that already existed.
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("DS> Total of (" & FltExt.Count.ToString & ") Filters Imported or Updated.")
        End Using

' Both a cancelled dialog and a finished import reach here, so the tree is rebuilt in either case.
Final:

        'Reload the tree
        FltTop.Nodes.Clear()
        FltTreeInit()

    End Sub

    ''' <summary>
    ''' Renames the selected top-level filter when the filter allows it. The rename stops when the
    ''' new name is empty, invalid or unchanged.
    ''' </summary>
    Private Sub FltRen_Click(sender As Object, e As EventArgs) Handles FltRen.Click

        Dim myName As String = TreVue.SelectedNode.Text

        Dim myFilTre As LayerFilterTree = DatBas.LayerFilters
        Dim myFilCol As LayerFilterCollection = myFilTre.Root.NestedFilters

        For Each Flt As LayerFilter In myFilCol
            If Flt.Name = myName Then

                If Flt.AllowRename Then
                    Dim NewNam As String = InputWindow("New Name:", Text, myName)
                    If Not (SupExtStrings.IsValid(NewNam) And NewNam <> myName) Then Exit Sub
                    Flt.Name = NewNam
                    ' The edited tree is assigned back so the new name is stored in the drawing.
                    DatBas.LayerFilters = myFilTre
                    TreVue.SelectedNode.Text = NewNam
                    ' Sorting keeps the renamed node in alphabetical order among its siblings.
                    TreVue.Sort()
                Else
                    MsgBox("Cannot rename [" & myName & "]", MsgBoxStyle.Exclamation, Text)
                End If

                Exit For

            End If
        Next Flt
    End Sub

    ''' <summary>
    ''' Applies the selected top-level filter to the layer grid. Each row's Tag holds the ObjectId
    ''' of its layer, and rows are shown or hidden in place.
    ''' </summary>
    Private Sub FltRes_Click(sender As Object, e As EventArgs) Handles FltRes.Click

        Dim myName As String = TreVue.SelectedNode.Text

        Dim myFilTre As LayerFilterTree = DatBas.LayerFilters
        Dim myFilCol As LayerFilterCollection = myFilTre.Root.NestedFilters

        For Each Flt As LayerFilter In myFilCol
            If Flt.Name = myName Then


                ' A property filter is tested against each layer record through Filter, which
                ' reads the records in TrnAct.
                If Not Flt.IsIdFilter Then
                    Dim myRec As LayerTableRecord
                    For b As Integer = 0 To PrcGrd.RowCount - 1
                        Dim myId As ObjectId = CType(PrcGrd.Rows(b).Tag, ObjectId)
                        myRec = TrnAct.GetObject(myId, OpenMode.ForRead)
                        PrcGrd.Rows(b).Visible = Flt.Filter(myRec)
                    Next b
                Else
                    ' An id filter is treated as a group, and a row stays visible only when its
                    ' layer id is in the group's list.
                    Dim myGrp As LayerGroup = Flt
                    Dim myLis As LayerCollection = myGrp.LayerIds
                    For b As Integer = 0 To PrcGrd.RowCount - 1
                        Dim myId As ObjectId = CType(PrcGrd.Rows(b).Tag, ObjectId)
                        PrcGrd.Rows(b).Visible = myLis.Contains(myId)
                    Next b
                End If

                Exit For
            End If
        Next Flt

        'Refresh the browser
        TreLab.Text = "Filter:"
        TreVal.Text = myName

    End Sub

    ''' <summary>
    ''' Adds a node under FltTop for each top-level filter, using FltGrp as the icon key for groups
    ''' and FltPrp for the rest. TreVue_AfterSelect checks these keys against FltLst.
    ''' </summary>
    Private Sub FltTreeInit()

        ' A sorted dictionary puts the nodes in name order; two filters with the same name would
        ' make Add throw.
        Dim TypDic As New SortedDictionary(Of String, String)

        Dim myFilTre As LayerFilterTree = DatBas.LayerFilters
        Dim myFilCol As LayerFilterCollection = myFilTre.Root.NestedFilters

        For Each Flt As LayerFilter In myFilCol
            Dim Typ1 As String = CType(IIf(Flt.GetType.Name = "LayerGroup", "FltGrp", "FltPrp"), String)
            TypDic.Add(Flt.Name, Typ1)
        Next Flt

        For Each f As KeyValuePair(Of String, String) In TypDic
            Dim Key1 As String = f.Key
            Dim Typ1 As String = f.Value
            ' Under Option Compare Text this check skips Xref in any case.
            If Key1 = "Xref" Then Continue For
            FltTop.Nodes.Add(DateTimeKey(Nothing), Key1, Typ1, Typ1)
        Next f

    End Sub

#End Region

#Region "State"

    ''' <summary>
    ''' Deletes every layer state in the drawing and clears the state nodes.
    ''' </summary>
    Private Sub StaDea_Click(sender As Object, e As EventArgs) Handles StaDea.Click

        Using myDic As DBDictionary = TrnAct.GetObject(DatBas.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead)
            If myDic.Count > 0 Then
                ' The names are taken first, since each deletion changes the dictionary.
                Dim myNms As New List(Of String)
                For Each myEnt As DBDictionaryEntry In myDic
                    myNms.Add(myEnt.Key.ToString)
                Next myEnt
                For Each myNam As String In myNms
                    StaMgr.DeleteLayerState(myNam)
                Next myNam
                StaTop.Nodes.Clear()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Deletes the layer state named by the selected node and removes that node.
    ''' </summary>
    Private Sub StaDei_Click(sender As Object, e As EventArgs) Handles StaDei.Click

        Dim myState As String = TreVue.SelectedNode.Text
        StaMgr.DeleteLayerState(myState)
        TreVue.SelectedNode.Remove()

    End Sub

    ''' <summary>
    ''' Sets a state's description, which the tree node keeps as its tooltip. An empty, invalid or
    ''' unchanged entry leaves both untouched.
    ''' </summary>
    Private Sub StaDes_Click(sender As Object, e As EventArgs) Handles StaDes.Click

        Dim myState As String = TreVue.SelectedNode.Text
        Dim myLabel As String = TreVue.SelectedNode.ToolTipText
        Dim NewDes As String = InputWindow(myState & " Description:", Text, myLabel)
        If Not (SupExtStrings.IsValid(NewDes) And NewDes <> myLabel) Then Exit Sub
        StaMgr.SetLayerStateDescription(myState, NewDes)
        TreVue.SelectedNode.ToolTipText = NewDes

    End Sub

    ''' <summary>
    ''' Exports every state listed under StaTop into the chosen folder as name.las. The folder
    ''' dialog starts at the path given by SupExtEditor.Prefix.
    ''' </summary>
    Private Sub StaExa_Click(sender As Object, e As EventArgs) Handles StaExa.Click

        Using Dlg As New FolderBrowserDialog
            Dlg.SelectedPath = SupExtEditor.Prefix(SupExtEditor.ActEdt)
            If Dlg.ShowDialog() = DialogResult.OK AndAlso SupExtStrings.IsValid(Dlg.SelectedPath) Then
                Dim FilPat As String = Dlg.SelectedPath
                For Each Nod As TreeNode In StaTop.Nodes
                    Dim FilNam As String = Nod.Text
                    Dim FilStr As String = FilPat & "/" & FilNam & ".las"
                    StaMgr.ExportLayerState(FilNam, FilStr)
                Next Nod
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Exports only the selected state to a file the user picks.
    ''' </summary>
    Private Sub StaExi_Click(sender As Object, e As EventArgs) Handles StaExi.Click

        Using Dlg As New SaveFileDialog
            Dlg.Filter = "AutoCAD Layer States (*.las)|*.las"
            Dlg.Title = "Create Layer State File"
            If Dlg.ShowDialog <> DialogResult.OK Then Exit Sub
            Dim FilNam As String = TreVue.SelectedNode.Text
            StaMgr.ExportLayerState(FilNam, Dlg.FileName)
        End Using

    End Sub

    ''' <summary>
    ''' Imports each chosen file as a layer state, keying on the file name without its extension. A
    ''' name that already exists is reported and skipped, and only .las files are actually imported.
    ''' </summary>
    Private Sub StaImp_Click(sender As Object, e As EventArgs) Handles StaImp.Click

        Dim myLat As String = ""

        Using Dlg As New OpenFileDialog

        Dlg.Filter = "All Supported Formats|*.las;*.lsf;*.lay|AutoCAD Layer States (*.las)|*.las|ToolPac Layer States (*.lsf)|*.lsf|Express/SurvCADD States (*.lay)|*.lay"
        Dlg.Title = "Select Layer State File"
        Dlg.Multiselect = True
        If Dlg.ShowDialog <> DialogResult.OK Then Exit Sub

        For Each myFil As String In Dlg.FileNames
            Dim myNam As String = IO.Path.GetFileNameWithoutExtension(myFil)
            ' The duplicate check runs before the file is read, so an existing state is never
            ' overwritten.
            If StaMgr.HasLayerState(myNam) Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Layer State [" & myNam & "] Already Exists", True)
                Continue For
            End If
            Dim mySuf As String = IO.Path.GetExtension(myFil).ToUpper
            If mySuf = ".LAS" Then      'Standard AutoCAD Layer State
                StaMgr.ImportLayerState(myFil)
            ElseIf mySuf = ".LAY" Then  'Express/SurvCADD Format
                MsgBox("Feature Not Implemented Yet", MsgBoxStyle.Information, Text)
                Continue For
            ElseIf mySuf = ".LSF" Then  'ToolPac Format
                MsgBox("Feature Not Implemented Yet", MsgBoxStyle.Information, Text)
                Continue For
            End If
            ' A .las file whose stored state name differs from its file name makes no state of
            ' this name, so no node is added for it.
            If Not StaMgr.HasLayerState(myNam) Then Continue For
            ' myLat keeps the last imported name for the restore prompt below.
            StaTop.Nodes.Add(DateTimeKey(Nothing), myNam, "StaItm", "StaItm")
            myLat = myNam
        Next myFil

        TreVue.Sort()
        StaTop.ExpandAll()

        ' The restore offer appears only when exactly one file was picked and it produced a state.
        ' The offer selects the node and runs StaRes_Click, as a click would.
        If Dlg.FileNames.Length = 1 AndAlso myLat <> "" Then
            Dim StaAns As MsgBoxResult = MsgBox("Restore State [" & myLat & "] Now?", MsgBoxStyle.YesNo, Text)
            If StaAns = MsgBoxResult.Yes Then
                For Each TreNod As TreeNode In StaTop.Nodes
                    If TreNod.Text = myLat Then
                        TreVue.SelectedNode = TreNod
                        StaRes_Click(Nothing, Nothing)
                        Exit For
                    End If
                Next TreNod
            End If
        End If

        End Using

    End Sub

    ''' <summary>
    ''' Saves the drawing's current layer settings as a new named state with a fixed mask, not
    ''' StaMsk. ObjectId.Null means no viewport is given.
    ''' </summary>
    Private Sub StaNew_Click(sender As Object, e As EventArgs) Handles StaNew.Click

        Dim NewStb As String = InputWindow("Name:", Text, "")
        If Not SupExtStrings.IsValid(NewStb) Then Exit Sub

        If Not StaMgr.HasLayerState(NewStb) Then
            StaMgr.SaveLayerState(NewStb, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or
                LayerStateMasks.Plot Or LayerStateMasks.NewViewportFrozen Or LayerStateMasks.Color Or
                LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle Or
                LayerStateMasks.CurrentViewport, ObjectId.Null)
            StaTop.Nodes.Add(DateTimeKey(Nothing), NewStb, "StaItm", "StaItm")
            TreVue.Sort()
        Else
            MsgBox("State Already Exists", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds StaMsk from the option check boxes whenever any of them changes. The flags are
    ''' distinct bits, so adding them equals OR-ing them: Off and Frozen checked gives On + Frozen.
    ''' </summary>
    Private Sub StaOpt_Click(sender As Object, e As EventArgs) Handles AndCol.CheckedChanged, AndFrz.CheckedChanged,
            AndLok.CheckedChanged, AndLtp.CheckedChanged, AndNvf.CheckedChanged, AndOff.CheckedChanged,
            AndPlt.CheckedChanged, AndPst.CheckedChanged, AndTrn.CheckedChanged, AndLwt.CheckedChanged

        ' While IsInit is true, StaMsk is left alone; StaTreeInit checks boxes from StaMsk, and
        ' each check raises this event.
        If IsInit Then Exit Sub
        StaMsk = 0
        If AndOff.Checked Then StaMsk += LayerStateMasks.On
        If AndFrz.Checked Then StaMsk += LayerStateMasks.Frozen
        If AndLok.Checked Then StaMsk += LayerStateMasks.Locked
        If AndPlt.Checked Then StaMsk += LayerStateMasks.Plot
        If AndNvf.Checked Then StaMsk += LayerStateMasks.NewViewportFrozen
        If AndCol.Checked Then StaMsk += LayerStateMasks.Color
        If AndLtp.Checked Then StaMsk += LayerStateMasks.LineType
        If AndLwt.Checked Then StaMsk += LayerStateMasks.LineWeight
        If AndPst.Checked Then StaMsk += LayerStateMasks.PlotStyle
        If AndTrn.Checked Then StaMsk += LayerStateMasks.Transparency

    End Sub

    ''' <summary>
    ''' Renames the selected layer state. An empty, invalid or unchanged name leaves the state as it
    ''' was.
    ''' </summary>
    Private Sub StaRen_Click(sender As Object, e As EventArgs) Handles StaRen.Click

        Dim myState As String = TreVue.SelectedNode.Text
        Dim NewStb As String = InputWindow("New Name:", Text, myState)
        If Not (SupExtStrings.IsValid(NewStb) And NewStb <> myState) Then Exit Sub

        StaMgr.RenameLayerState(myState, NewStb)
        TreVue.SelectedNode.Text = NewStb
        TreVue.Sort()

    End Sub

    ''' <summary>
    ''' Restores the selected state using only the properties chosen in StaMsk, then refills the
    ''' layer grid and clears its current cell.
    ''' </summary>
    Private Sub StaRes_Click(sender As Object, e As EventArgs) Handles StaRes.Click

        Dim myState As String = TreVue.SelectedNode.Text

        StaMgr.RestoreLayerState(myState, ObjectId.Null, 0, CType(StaMsk, LayerStateMasks))
        ' With ResOff checked, every layer is switched off and the state is restored a second
        ' time. Layers the state does not list therefore stay off, while listed layers take their
        ' stored settings.
        If ResOff.Checked Then
            Using myLtb As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
                For Each myId As ObjectId In myLtb
                    Dim myLtr As LayerTableRecord = TrnAct.GetObject(myId, OpenMode.ForWrite)
                    myLtr.IsOff = True
                Next myId
            End Using

            StaMgr.RestoreLayerState(myState, ObjectId.Null, 0, CType(StaMsk, LayerStateMasks))

        End If

        LayGrd_FillData(True, True)
        PrcGrd.CurrentCell = Nothing

        TreLab.Text = "State:"
        TreVal.Text = myState

    End Sub

    ''' <summary>
    ''' Adds a node under StaTop for each saved state, with its description as the tooltip. It then
    ''' checks the option boxes for each bit set in StaMsk.
    ''' </summary>
    Private Sub StaTreeInit()

        Using myDic As DBDictionary = TrnAct.GetObject(DatBas.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead)
            If myDic.Count > 0 Then
                For Each myEnt As DBDictionaryEntry In myDic
                    Dim myNam As String = myEnt.Key.ToString
                    Dim myDes As String = ""
                    ' A description that cannot be read leaves the tooltip empty instead of
                    ' stopping the fill.
                    Try
                        myDes = StaMgr.GetLayerStateDescription(myNam)
                    Catch ex As Exception
                    End Try
                    Dim myNod As TreeNode = StaTop.Nodes.Add(DateTimeKey(Nothing), myNam, "StaItm", "StaItm")
                    myNod.ToolTipText = myDes
                Next myEnt
            End If
        End Using

        ' Boxes are only ever checked here, never cleared, so a box for an unset bit keeps
        ' whatever value it already had.
        If (StaMsk And LayerStateMasks.On) <> 0 Then AndOff.Checked = True
        If (StaMsk And LayerStateMasks.Frozen) <> 0 Then AndFrz.Checked = True
        If (StaMsk And LayerStateMasks.Locked) <> 0 Then AndLok.Checked = True
        If (StaMsk And LayerStateMasks.Plot) <> 0 Then AndPlt.Checked = True
        If (StaMsk And LayerStateMasks.NewViewportFrozen) <> 0 Then AndNvf.Checked = True
        If (StaMsk And LayerStateMasks.Color) <> 0 Then AndCol.Checked = True
        If (StaMsk And LayerStateMasks.LineType) <> 0 Then AndLtp.Checked = True
        If (StaMsk And LayerStateMasks.LineWeight) <> 0 Then AndLwt.Checked = True
        If (StaMsk And LayerStateMasks.PlotStyle) <> 0 Then AndPst.Checked = True
        If (StaMsk And LayerStateMasks.Transparency) <> 0 Then AndTrn.Checked = True

    End Sub

#End Region

#Region "Tree View"

    ''' <summary>
    ''' When the auto options are on, selecting a node applies it at once: StaClk governs state
    ''' items and FltClk governs filter nodes whose icon key is in FltLst.
    ''' </summary>
    Private Sub TreVue_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreVue.AfterSelect

        If StaClk.Checked AndAlso TreVue.SelectedNode.SelectedImageKey = "StaItm" Then
            StaRes_Click(Nothing, Nothing)
        ElseIf FltClk.Checked AndAlso FltLst.Contains(TreVue.SelectedNode.SelectedImageKey) Then
            FltRes_Click(Nothing, Nothing)
        End If

    End Sub

#End Region

End Class
