' Export, import, rename and apply layer filters, and create, import, export, rename, delete and
' restore layer states, driven by the form's tree view and context menus. Filters travel through
' FltExt: export fills it by walking the filter tree recursively and writes it one line per
' filter, while import reads the file into it and rebuilds the tree line by line. Layer states go
' through StaMgr, with StaMsk as the restore mask kept in step with the And* check boxes. Tree
' nodes carry their kind in SelectedImageKey, and the mouse and selection handlers use it to
' choose which action runs. Option Compare Text makes every plain = string test here
' case-insensitive.
Option Compare Text

Imports System.IO
Imports System.IO.Compression

Imports Teigha.DatabaseServices
Imports Teigha.LayerManager
Imports Teigha.Runtime

Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.Windows
Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every filter of the active drawing to a text file, each line holding the parent path,
    ''' the name with its type in angle brackets, the ChrW(&amp;HA6) separator and the value. For
    ''' example, property filter Arch containing group Walls with layers A and B gives
    ''' "Arch&lt;LayerFilter&gt;", then the separator and the expression, followed by
    ''' "Arch&lt;LayerFilter&gt;\Walls&lt;LayerGroup&gt;", then the separator and "A,B".
    ''' </summary>
    Private Sub FltExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltExp.Click

        Using DlgSav As New SaveFileDialog

            DlgSav.Filter = "Layer Filter Export (*.lfe)|*.lfe"
            DlgSav.Title = "Layer Filter File"
            DlgSav.OverwritePrompt = False

            If DlgSav.ShowDialog = Windows.Forms.DialogResult.OK Then

                ' FltExt is shared with import, so it is emptied first; otherwise lines from an
                ' earlier run would be written again.
                FltExt.Clear()

                Dim FltCol As LayerFilterCollection = Core.Application.DocumentManager.MdiActiveDocument.Database.LayerFilters.Root.NestedFilters

                ' An empty prefix marks top-level filters; nested levels add "Name<Type>\"
                ' segments.
                FilterExtractSub("", FltCol)

                ' False truncates any existing file, so the earlier OverwritePrompt = False means
                ' a chosen file is replaced without asking. Import reads with the same
                ' Encoding.Default, so the two must stay matched.
                Using WrtFil As New StreamWriter(DlgSav.FileName, False, System.Text.Encoding.Default)
                    For Each FltStr As String In FltExt
                        WrtFil.WriteLine(FltStr)
                    Next
                    WrtFil.Close()
                End Using 'WrtFil

                ' The count is the number of lines written, including nested filters.
                Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("DS> Total of (" + FltExt.Count.ToString + ") Filters Exported")

            End If

        End Using 'DlgSav

    End Sub

    ''' <summary>
    ''' Recursive walk that appends one line per filter to FltExt. A parent's line is always added
    ''' before its children's, which import relies on when it looks up parents.
    ''' </summary>
    Private Sub FilterExtractSub(ByVal FltLev As String, ByVal FltCol As LayerFilterCollection)

        For Each FltFilter As LayerFilter In FltCol

            ' A filter named XREF is skipped together with all of its children, because Continue
            ' For also bypasses the recursion below.
            If FltFilter.Name.ToUpper = "XREF" Then
                Continue For
            End If

            ' The runtime type name decides the line format. A filter of any other type writes no
            ' line of its own, but its children are still visited.
            If FltFilter.GetType.Name = "LayerFilter" Then
                FltExt.Add(FltLev + FltFilter.Name + "<LayerFilter>" + ChrW(&HA6) + FltFilter.FilterExpression)
            ElseIf FltFilter.GetType.Name = "LayerGroup" Then
                Dim FltGrp As LayerGroup = CType(FltFilter, LayerGroup)
                Dim LayLst As New List(Of String)
                Dim MdiDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                ' The transaction only reads layer records to turn the group's ObjectIds into
                ' names. It is disposed without Commit, so nothing is saved.
                Using MdiTrn As Transaction = MdiDat.TransactionManager.StartTransaction
                    Dim LayTab As LayerTable = MdiDat.LayerTableId.GetObject(OpenMode.ForWrite)
                    For Each LayDat As ObjectId In FltGrp.LayerIds
                        Dim LayRec As LayerTableRecord = MdiTrn.GetObject(LayDat, OpenMode.ForRead)
                        LayLst.Add(LayRec.Name)
                    Next
                End Using
                ' Layer names are joined with commas, and import splits the value on commas again.
                FltExt.Add(FltLev + FltFilter.Name + "<LayerGroup>" + ChrW(&HA6) + Join(LayLst.ToArray, ","))
            End If
            If FltFilter.NestedFilters.Count > 0 Then
                ' The child prefix carries the parent's type tag too, because import strips
                ' everything from "<" onward when it matches parents.
                FilterExtractSub(FltLev + FltFilter.Name + "<" + FltFilter.GetType.Name + ">\", FltFilter.NestedFilters)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Reads a file written by FltExp_Click and adds each filter missing at its level, creating
    ''' parents first because they appear earlier in the file. A filter whose name already exists in
    ''' its target collection is left as it is.
    ''' </summary>
    Private Sub FltImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltImp.Click

        Using DlgLod As New OpenFileDialog

            DlgLod.Filter = "Layer Filter Export (*.lfe)|*.lfe"
            DlgLod.Title = "Layer Filter File"

            If DlgLod.ShowDialog = Windows.Forms.DialogResult.OK Then

                FltExt.Clear()

                ' Peek returns -1 at end of file, so the loop reads every line, blank ones
                ' included.
                Using ReaFil As New StreamReader(DlgLod.FileName, System.Text.Encoding.Default)
                    While ReaFil.Peek >= 0
                        Dim StrLin As String = ReaFil.ReadLine
                        FltExt.Add(StrLin)
                    End While
                    ReaFil.Close()
                End Using

                Dim MdiDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                Dim FltTre As LayerFilterTree = MdiDat.LayerFilters
                Dim FltCol As LayerFilterCollection = Nothing

                For Each StrLin As String In FltExt

                    Dim FltNam As String = ""
                    Dim FltTyp As String = ""
                    Dim FltVal As String = ""

                    ' Element 0 is the path with the name and type, and element 1 is the
                    ' expression or comma list. Every line needs both parts and a "<" in each path
                    ' segment for the Substring calls below.
                    Dim StrAry As List(Of String) = New List(Of String)(StrLin.Split(New Char() {ChrW(&HA6)}))

                    ' A line without a backslash belongs directly under the root collection.
                    If Not StrAry(0).Contains("\") Then
                        FltCol = FltTre.Root.NestedFilters
                        FltNam = StrAry(0).Substring(0, StrAry(0).IndexOf("<"))
                        FltTyp = StrAry(0).Substring(StrAry(0).IndexOf("<"))
                        FltVal = StrAry(1)
                    Else 'has backslash (child filter)
                        FltCol = FltTre.Root.NestedFilters
                        ' Every segment but the last names a parent. Each one narrows FltCol to
                        ' that parent's NestedFilters; if a name is not found, FltCol stays at the
                        ' last matched level.
                        Dim FltLev As List(Of String) = New List(Of String)(StrAry(0).Split(New Char() {"\"c}))
                        For FltInd As Integer = 0 To FltLev.Count - 2
                            Dim FltPatNam As String = FltLev(FltInd)
                            Dim FltPatNmCre As String = FltPatNam.Substring(0, FltPatNam.IndexOf("<"))
                            For Each FltCur As LayerFilter In FltCol
                                If FltCur.Name.ToUpper = FltPatNmCre.ToUpper Then
                                    FltCol = FltCur.NestedFilters
                                    Exit For
                                End If
                            Next
                        Next
                        ' The last segment is the filter itself. For example,
                        ' "Arch<LayerFilter>\Walls<LayerGroup>" yields name Walls and type
                        ' "<LayerGroup>".
                        Dim FltChiNam As String = FltLev(FltLev.Count - 1)
                        FltNam = FltChiNam.Substring(0, FltChiNam.IndexOf("<"))
                        FltTyp = FltChiNam.Substring(FltChiNam.IndexOf("<"))
                        FltVal = StrAry(1)
                    End If

                    ' Declared as Object so the members set below (FilterExpression, LayerIds,
                    ' Name) resolve at run time for either concrete type.
                    Dim FltFnd As Object = Nothing

                    For Each FltCur As LayerFilter In FltCol
                        If FltCur.Name.ToUpper = FltNam.ToUpper Then
                            FltFnd = FltCur
                            Exit For
                        End If
                    Next

                    If FltFnd Is Nothing Then
                        If FltTyp = "<LayerFilter>" Then
                            FltFnd = New LayerFilter()
                            ' The expression is assigned only when FltVal passes IsValid;
                            ' otherwise the new filter keeps its default expression.
                            If FltVal.IsValid Then
                                FltFnd.FilterExpression = FltVal
                            End If
                        ElseIf FltTyp = "<LayerGroup>" Then
                            FltFnd = New LayerGroup()
                            Using MdiTrn As Transaction = MdiDat.TransactionManager.StartTransaction
                                Dim LayTab As LayerTable = MdiDat.LayerTableId.GetObject(OpenMode.ForWrite)
                                ' Names not present in the drawing's layer table are dropped
                                ' silently, so the group may end up with fewer layers than were
                                ' exported.
                                Dim LayNamLst As List(Of String) = New List(Of String)(FltVal.Split(New Char() {","c}))
                                For Each LayNamCre As String In LayNamLst
                                    If LayTab.Has(LayNamCre) Then
                                        Dim LayTblRcd As LayerTableRecord = MdiTrn.GetObject(LayTab.Item(LayNamCre), OpenMode.ForRead)
                                        FltFnd.LayerIds.Add(LayTblRcd.ObjectId)
                                    End If
                                Next
                            End Using
                        End If
                        ' If the type tag matches neither known type, FltFnd is still Nothing at
                        ' this point.
                        FltFnd.Name = FltNam
                        FltCol.Add(FltFnd)
                    End If

                Next

                ' Assigning the tree back to the database is what stores the filters added above.
                MdiDat.LayerFilters = FltTre
                ' The count reports every line read, including filters that already existed and
                ' were left unchanged.
                Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("DS> Total of (" + FltExt.Count.ToString + ") Filters Imported or Updated.")

            End If

        End Using 'DlgLod

        ' The filter nodes are rebuilt whether or not a file was chosen.
        FltTop.Nodes.Clear()
        FltTreeInit()

    End Sub

    ''' <summary>
    ''' Renames the selected top-level filter by matching the node text against the root collection,
    ''' writes the tree back, and then updates and re-sorts the node.
    ''' </summary>
    Private Sub FltRen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltRen.Click

        Dim OldNam As String = TreVue.SelectedNode.Text
        Dim FltTre As LayerFilterTree = DatBas.LayerFilters
        Dim FltCol As LayerFilterCollection = FltTre.Root.NestedFilters

        For Each FltFil As LayerFilter In FltCol
            If FltFil.Name = OldNam Then
                ' Filters whose AllowRename is False get a warning and keep their name.
                If FltFil.AllowRename Then
                    Dim NewNam As String = InputWindow("New Name:", Text, OldNam)
                    If NewNam.IsValid And NewNam <> OldNam Then
                        FltFil.Name = NewNam
                        DatBas.LayerFilters = FltTre
                        TreVue.SelectedNode.Text = NewNam
                        TreVue.Sort()
                    End If
                Else
                    MsgBox("Cannot rename [" + OldNam + "]", MsgBoxStyle.Exclamation, Text)
                End If
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Applies the selected top-level filter to the layer grid by hiding rows. Each row's Tag must
    ''' hold its layer's ObjectId.
    ''' </summary>
    Private Sub FltRes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltRes.Click

        Dim FltNam As String = TreVue.SelectedNode.Text
        Dim FltTre As LayerFilterTree = DatBas.LayerFilters
        Dim FltCol As LayerFilterCollection = FltTre.Root.NestedFilters

        For Each FltObj As LayerFilter In FltCol
            If FltObj.Name = FltNam Then
                ' Property filters are evaluated against each layer record through their own
                ' Filter method.
                If Not FltObj.IsIdFilter Then
                    For PrcInd As Integer = 0 To PrcGrd.RowCount - 1
                        Dim PrcDat As ObjectId = CType(PrcGrd.Rows(PrcInd).Tag, ObjectId)
                        Dim LayTblRcd As LayerTableRecord = TrnAct.GetObject(PrcDat, OpenMode.ForRead)
                        PrcGrd.Rows(PrcInd).Visible = FltObj.Filter(LayTblRcd)
                    Next
                Else
                    ' ID-based filters are treated as groups, and a row stays visible only when
                    ' its ObjectId is in the group's LayerIds.
                    Dim LaySet As LayerCollection = CType(FltObj, LayerGroup).LayerIds
                    For PrcInd As Integer = 0 To PrcGrd.RowCount - 1
                        Dim PrcDat As ObjectId = CType(PrcGrd.Rows(PrcInd).Tag, ObjectId)
                        PrcGrd.Rows(PrcInd).Visible = LaySet.Contains(PrcDat)
                    Next
                End If
                Exit For
            End If
        Next

        TreLab.Text = "Filter:"
        TreVal.Text = FltNam

    End Sub

    ''' <summary>
    ''' Adds one node per top-level filter under FltTop, sorted by name. The image key records
    ''' whether it is a group (FltGrp) or a property filter (FltPrp).
    ''' </summary>
    Private Sub FltTreeInit()

        ' SortedDictionary orders the nodes by name. Its Add throws if two top-level filters share
        ' the exact same name.
        Dim FltSrt As SortedDictionary(Of String, String) = New SortedDictionary(Of String, String)
        Dim FltTre As LayerFilterTree = DatBas.LayerFilters
        Dim FltCol As LayerFilterCollection = FltTre.Root.NestedFilters

        For Each FltFil As LayerFilter In FltCol
            Dim FltImg As String = CStr(IIf(FltFil.GetType.Name = "LayerGroup", "FltGrp", "FltPrp"))
            FltSrt.Add(FltFil.Name, FltImg)
        Next

        For Each FltPicKvp In FltSrt
            Dim FltNam As String = FltPicKvp.Key
            Dim FltImg As String = FltPicKvp.Value
            ' Under Option Compare Text this skips a filter named Xref in any letter case.
            If FltNam = "Xref" Then
                Continue For
            End If
            Dim FltNod As TreeNode = FltTop.Nodes.Add(DateTimeKey(Nothing), FltNam, FltImg, FltImg)
        Next

    End Sub

    ''' <summary>
    ''' Deletes every layer state stored in the drawing and empties the state branch of the tree.
    ''' Passing True to LayerStatesDictionaryId asks for the dictionary to be created when it is
    ''' missing.
    ''' </summary>
    Private Sub StaDea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StaDea.Click

        Using StaDic As DBDictionary = TrnAct.GetObject(DatBas.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead)
            If StaDic.Count > 0 Then
                For Each StaKvp In StaDic
                    StaMgr.DeleteLayerState(StaKvp.Key.ToString)
                Next
                StaTop.Nodes.Clear()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Deletes the state named by the selected node, then removes that node.
    ''' </summary>
    Private Sub StaDei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StaDei.Click

        Dim StaNam As String = TreVue.SelectedNode.Text
        StaMgr.DeleteLayerState(StaNam)
        TreVue.SelectedNode.Remove()

    End Sub

    ''' <summary>
    ''' The description is shown as the node's tooltip, so the tooltip doubles as the current value
    ''' offered for editing.
    ''' </summary>
    Private Sub StaDes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StaDes.Click

        Dim OldNam As String = TreVue.SelectedNode.Text
        Dim OldDes As String = TreVue.SelectedNode.ToolTipText
        Dim NewDes As String = InputWindow(OldNam + " Description:", Text, OldDes)

        If NewDes.IsValid And NewDes <> OldDes Then
            StaMgr.SetLayerStateDescription(OldNam, NewDes)
            TreVue.SelectedNode.ToolTipText = NewDes
        End If

    End Sub

    ''' <summary>
    ''' Exports each state listed under StaTop to the chosen folder as a separate file named after
    ''' the state, with the .las extension.
    ''' </summary>
    Private Sub StaExa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StaExa.Click

        Using OutFld As New FolderBrowserDialog
            OutFld.SelectedPath = Prefix(ActEdt())
            If OutFld.ShowDialog = Windows.Forms.DialogResult.OK AndAlso OutFld.SelectedPath.IsValid Then
                Dim OutPth As String = OutFld.SelectedPath
                For Each StaNod As TreeNode In StaTop.Nodes
                    Dim StaNam As String = StaNod.Text
                    ' State names go straight into the file name, so a state with the same name as
                    ' an existing file overwrites it.
                    Dim StaFil As String = OutPth + "\" + StaNam + ".las"
                    StaMgr.ExportLayerState(StaNam, StaFil)
                Next
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Exports only the selected state to the single file the user picks.
    ''' </summary>
    Private Sub StaExi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StaExi.Click

        Using OutFil As New SaveFileDialog

            OutFil.Filter = "AutoCAD Layer States (*.las)|*.las"
            OutFil.Title = "Create Layer State File"

            If OutFil.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim StaNam As String = TreVue.SelectedNode.Text
                StaMgr.ExportLayerState(StaNam, OutFil.FileName)
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Imports one or more state files. The state is expected to be named like the file without its
    ''' extension, and that name is used to skip duplicates and to add tree nodes.
    ''' </summary>
    Private Sub StaImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StaImp.Click

        Dim NewNam As String = ""
        Dim InpWin As New OpenFileDialog

        InpWin.Filter = "All Supported Formats|*.las;*.lsf;*.lay|AutoCAD Layer States (*.las)|*.las|ToolPac Layer States (*.lsf)|*.lsf|Express/SurvCADD States (*.lay)|*.lay"
        InpWin.Title = "Select Layer State File"
        InpWin.Multiselect = True

        If InpWin.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each InpFil As String In InpWin.FileNames
                Dim InpNam As String = System.IO.Path.GetFileNameWithoutExtension(InpFil)
                ' A state whose name already exists is reported and not imported again.
                If Not StaMgr.HasLayerState(InpNam) Then
                    Dim InpExt As String = System.IO.Path.GetExtension(InpFil).ToUpper
                    ' Only .las files are imported; the other two formats just show a message.
                    If InpExt = ".LAS" Then
                        StaMgr.ImportLayerState(InpFil)
                    ElseIf InpExt = ".LAY" Then
                        MsgBox("Feature Not Implemented Yet", vbOKOnly + vbInformation, Me.Text)
                    ElseIf InpExt = ".LSF" Then
                        MsgBox("Feature Not Implemented Yet", vbOKOnly + vbInformation, Me.Text)
                    End If
                    ' A node is added only if a state with the file's name exists after the
                    ' import, so a .las holding a differently named state adds no node.
                    If StaMgr.HasLayerState(InpNam) Then
                        Dim NewNod As TreeNode = StaTop.Nodes.Add(DateTimeKey(Nothing), InpNam, "StaItm", "StaItm")
                        NewNam = InpNam
                    End If
                Else
                    EchoString(ActEdt(), "DS> Layer State [" + InpNam + "] Already Exists", True)
                End If

            Next

            TreVue.Sort()
            StaTop.ExpandAll()

            ' With one file chosen, the user is offered an immediate restore, which selects the
            ' matching node and reuses StaRes_Click.
            If InpWin.FileNames.Length = 1 Then
                If MsgBox("Restore State [" + NewNam + "] Now?", vbYesNo + vbOKOnly, Me.Text) = vbYes Then
                    For Each StaNod As TreeNode In StaTop.Nodes
                        If StaNod.Text = NewNam Then
                            TreVue.SelectedNode = StaNod
                            StaRes_Click(Nothing, Nothing)
                            Exit For
                        End If
                    Next
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Saves the drawing's current layer settings as a new named state and adds its node.
    ''' </summary>
    Private Sub StaNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StaNew.Click

        Dim StaNam As String = InputWindow("Name:", Text, "")

        If StaNam.IsValid Then

            If Not StaMgr.HasLayerState(StaNam) Then
                ' A mask of 1023 sets every bit from 1 to 512 (1+2+4+...+512), so all of those
                ' properties are saved.
                StaMgr.SaveLayerState(StaNam, CType(1023, LayerStateMasks), ObjectId.Null)
                Dim StaNod As TreeNode = StaTop.Nodes.Add(DateTimeKey(Nothing), StaNam, "StaItm", "StaItm")
                TreVue.Sort()

            Else
                MsgBox("State Already Exists", MsgBoxStyle.Exclamation + vbOKOnly, Text)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds StaMsk from the And* check boxes whenever one of them changes. StaRes_Click passes
    ''' this mask to RestoreLayerState.
    ''' </summary>
    Private Sub StaOpt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AndOff.CheckedChanged, AndFrz.CheckedChanged, AndLok.CheckedChanged, AndPlt.CheckedChanged, AndCol.CheckedChanged, AndLtp.CheckedChanged, AndLwt.CheckedChanged, AndPst.CheckedChanged, AndTrn.CheckedChanged, AndNvf.CheckedChanged

        ' StaTreeInit sets these boxes from StaMsk, and this guard returns early while IsInit is
        ' True, so those changes do not rebuild the mask.
        If IsInit Then Exit Sub

        ' Each box adds its own bit. For example, Off and Color checked gives 1 + 32 = 33.
        StaMsk = 0
        If AndOff.Checked Then StaMsk += 1
        If AndFrz.Checked Then StaMsk += 2
        If AndLok.Checked Then StaMsk += 4
        If AndPlt.Checked Then StaMsk += 8
        If AndNvf.Checked Then StaMsk += 16
        If AndCol.Checked Then StaMsk += 32
        If AndLtp.Checked Then StaMsk += 64
        If AndLwt.Checked Then StaMsk += 128
        If AndPst.Checked Then StaMsk += 256
        ' Transparency uses 1024, and bit 512 is never set from these boxes.
        If AndTrn.Checked Then StaMsk += 1024

    End Sub

    Private Sub StaRen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StaRen.Click

        Dim OldNam As String = TreVue.SelectedNode.Text
        Dim NewNam As String = InputWindow("New Name:", Text, OldNam)
        If NewNam.IsValid And NewNam <> OldNam Then
            StaMgr.RenameLayerState(OldNam, NewNam)
            TreVue.SelectedNode.Text = NewNam
            TreVue.Sort()
        End If

    End Sub

    ''' <summary>
    ''' Restores the selected state with the current mask and then reloads the layer grid. It is
    ''' also called directly, with Nothing arguments, from the import, selection and double-click
    ''' handlers.
    ''' </summary>
    Private Sub StaRes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StaRes.Click

        Dim StaNam As String = TreVue.SelectedNode.Text
        StaMgr.RestoreLayerState(StaNam, ObjectId.Null, 0, CType(StaMsk, LayerStateMasks))

        ' When ResOff is checked, every layer is first switched off and the state is then restored
        ' again, so layers the state does not turn on stay off.
        If ResOff.Checked Then
            Using LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
                For Each LayDat As ObjectId In LayTbl
                    Dim LayRcd As LayerTableRecord = TrnAct.GetObject(LayDat, OpenMode.ForWrite)
                    LayRcd.IsOff = True
                Next
            End Using
            StaMgr.RestoreLayerState(StaNam, ObjectId.Null, 0, CType(StaMsk, LayerStateMasks))
        End If

        ' The grid is reloaded so it shows the restored layer properties.
        LayGrd_FillData(True, True)
        PrcGrd.CurrentCell = Nothing

        TreLab.Text = "State:"
        TreVal.Text = StaNam

    End Sub

    ''' <summary>
    ''' Adds one node per saved state, with its description as the tooltip, and then checks the And*
    ''' boxes whose bits are set in StaMsk.
    ''' </summary>
    Private Sub StaTreeInit()

        Using StaDic As DBDictionary = TrnAct.GetObject(DatBas.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead)
            If StaDic.Count > 0 Then
                For Each StaKvp In StaDic
                    Dim StaNam As String = StaKvp.Key.ToString
                    Dim StaDes As String = ""
                    ' An error while reading a description is ignored, and the node gets an empty
                    ' tooltip.
                    Try
                        StaDes = StaMgr.GetLayerStateDescription(StaNam)
                    Catch ex As Exception
                    End Try
                    Dim StaNod As TreeNode = StaTop.Nodes.Add(DateTimeKey(Nothing), StaNam, "StaItm", "StaItm")
                    StaNod.ToolTipText = StaDes
                Next
            End If
        End Using

        ' These lines only check boxes and never uncheck them, so boxes already checked stay
        ' checked even when their bit is clear.
        If (StaMsk And 1) <> 0 Then AndOff.Checked = True
        If (StaMsk And 2) <> 0 Then AndFrz.Checked = True
        If (StaMsk And 4) <> 0 Then AndLok.Checked = True
        If (StaMsk And 8) <> 0 Then AndPlt.Checked = True
        If (StaMsk And 16) <> 0 Then AndNvf.Checked = True
        If (StaMsk And 32) <> 0 Then AndCol.Checked = True
        If (StaMsk And 64) <> 0 Then AndLtp.Checked = True
        If (StaMsk And 128) <> 0 Then AndLwt.Checked = True
        If (StaMsk And 256) <> 0 Then AndPst.Checked = True
        If (StaMsk And 1024) <> 0 Then AndTrn.Checked = True

    End Sub

    ''' <summary>
    ''' When StaClk or FltClk is checked, selecting a node restores the state or applies the filter
    ''' right away.
    ''' </summary>
    Private Sub TreVue_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreVue.AfterSelect

        Dim SelKey As String = TreVue.SelectedNode.SelectedImageKey

        ' A state node exits after restoring, so the filter branch is never tried for it.
        If StaClk.Checked Then
            If SelKey = "StaItm" Then
                StaRes_Click(Nothing, Nothing)
                Exit Sub
            End If
        End If

        If FltClk.Checked Then
            If FltLst.Contains(SelKey) Then
                FltRes_Click(Nothing, Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the context menu that matches the kind of node in the image key of the selected node,
    ''' without hit-testing the node under the pointer.
    ''' </summary>
    Private Sub TreVue_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreVue.MouseClick

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim SelKey As String = TreVue.SelectedNode.SelectedImageKey
            If SelKey = "StaCol" Then
                StaCol.Show(TreVue, New System.Drawing.Point(e.X, e.Y))
            ElseIf SelKey = "StaItm" Then
                StaItm.Show(TreVue, New System.Drawing.Point(e.X, e.Y))
            ElseIf SelKey = "FltCol" Then
                FltCol.Show(TreVue, New System.Drawing.Point(e.X, e.Y))
            ElseIf FltLst.Contains(SelKey) Then
                FltItm.Show(TreVue, New System.Drawing.Point(e.X, e.Y))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking with the left button restores a state node or applies a filter node, whether
    ''' or not the auto-apply boxes are checked.
    ''' </summary>
    Private Sub TreVue_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreVue.MouseDoubleClick

        If e.Button = Windows.Forms.MouseButtons.Left Then

            Dim SelKey As String = TreVue.SelectedNode.SelectedImageKey

            If SelKey = "StaItm" Then
                StaRes_Click(Nothing, Nothing)
            ElseIf FltLst.Contains(SelKey) Then
                FltRes_Click(Nothing, Nothing)
            End If
        End If

    End Sub

End Class
