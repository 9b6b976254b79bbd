' Manages the layer filter and layer state side of the layer manager form. A tree view holds a
' states branch under StaTop and a filters branch under FltTop, and clicks, double clicks and
' context menus on those nodes apply, rename, delete, import or export AutoCAD layer states and
' layer filters. Applying a filter shows or hides rows of PrcGrd, whose row Tags carry layer
' ObjectIds, while restoring a state changes the drawing and then refills the grid. Most handlers
' rely on DatBas, StaMgr and the open transaction TrnAct being set first. Option Compare Text
' makes every string = and <> here case-insensitive.
Option Compare Text

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.LayerManager
Imports EdtSup = ToolPac.SupExtEditor

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

#Region "Data Variables"
    ''' <summary>
    ''' While True, StaOpt_Click leaves StaMsk untouched, so check boxes set during initialization
    ''' do not rebuild the mask.
    ''' </summary>
    Private IsInit As Boolean
    Private DatBas As Database
    ''' <summary>
    ''' Open transaction shared by FltRes_Click, StaDea_Click, StaRes_Click and StaTreeInit; those
    ''' handlers read and write layer objects through it and need it started before they run.
    ''' </summary>
    Private TrnAct As Transaction
    Private StaMgr As LayerStateManager
    ''' <summary>
    ''' Bit mask of layer properties passed to RestoreLayerState; it is built from the And* menu
    ''' items in StaOpt_Click and copied back to them in StaTreeInit.
    ''' </summary>
    Private StaMsk As Integer
    ''' <summary>
    ''' Root tree nodes whose children are the state names and the top-level filter names; both
    ''' rebuild routines add under them.
    ''' </summary>
    Private StaTop As TreeNode
    Private FltTop As TreeNode
#End Region

    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TreVue As System.Windows.Forms.TreeView
    Friend WithEvents TreLab As System.Windows.Forms.Label
    Friend WithEvents TreVal As System.Windows.Forms.Label
    Friend WithEvents StaItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ResOff As System.Windows.Forms.ToolStripButton
    Friend WithEvents AndOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndFrz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndLtp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndLwt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndLok As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndPlt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndPst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndTrn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndNvf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FltCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents StaClk As System.Windows.Forms.ToolStripButton
    Friend WithEvents FltClk As System.Windows.Forms.ToolStripButton
    Friend WithEvents FltItm As System.Windows.Forms.ContextMenuStrip

#Region "Data Routines"
#Region "Filters"
    ''' <summary>
    ''' Reads an .lfe file line by line into FltExt, then creates each listed filter that is not
    ''' already present. Each line has the form path¦value, where path is one or more
    ''' Name&lt;Type&gt; segments joined by "\". For example,
    ''' "Walls&lt;LayerGroup&gt;\Ext&lt;LayerFilter&gt;¦NAME==\"A*\"" adds filter Ext, with that
    ''' expression, under the existing top-level filter Walls.
    ''' </summary>
    Private Sub FltImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltImp.Click
        Using Opnfiletype As New OpenFileDialog
            Opnfiletype.Filter = "Layer Filter Export (*.lfe)|*.lfe"
            Opnfiletype.Title = "Layer Filter File"
            If Opnfiletype.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim FilStr As String
                Dim KeyStr As String
                Dim VluStr As String
                Dim CrdStr As List(Of String)
                Dim CrdAry() As String
                Dim CrdLst As List(Of String)
                Dim FilLst As LayerFilterCollection
                Dim FilObj As Object
                ' FltExt is cleared first, so it holds only the lines of the file just chosen; the
                ' message at the end reports its count, blank lines included.
                FltExt.Clear()
                Using LynRed As New StreamReader(Opnfiletype.FileName, System.Text.Encoding.Default)
                    Do While LynRed.Peek >= 0
                        FilStr = LynRed.ReadLine
                        FltExt.Add(FilStr)
                    Loop
                    LynRed.Close()
                End Using
                Dim AcaDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
                Dim AcaDat As Database = AcaDoc.Database
                Dim FilTre As LayerFilterTree = AcaDat.LayerFilters
                For Each FilStr In FltExt
                    KeyStr = ""
                    FilLst = Nothing
                    VluStr = ""
                    If FilStr.Trim.Length = 0 Then
                        Continue For
                    End If
                    ' Every key segment must contain "<", because the name is cut at its IndexOf
                    ' and the remainder becomes the type tag compared below.
                    CrdStr = New List(Of String)(FilStr.Split(CType("¦", Char)))
                    If Not CrdStr(0).Contains("\") Then
                        FilLst = FilTre.Root.NestedFilters
                        KeyStr = CrdStr(0).Substring(0, CrdStr(0).IndexOf("<"))
                        FilStr = CrdStr(0).Substring(CrdStr(0).IndexOf("<"))
                        VluStr = CrdStr(1)
                    Else
                        FilLst = FilTre.Root.NestedFilters
                        CrdAry = CrdStr(0).Split(CType("\", Char))
                        CrdLst = New List(Of String)(CrdAry)
                        ' Walks every segment but the last to reach the parent collection. When a
                        ' segment's name is not found, FilLst stays at the level reached so far
                        ' and the new filter is added there.
                        For CrdInd As Integer = 0 To CrdLst.Count - 2
                            Dim FilStrTmp As String = CrdLst(CrdInd)
                            Dim KeyStrTmp As String = FilStrTmp.Substring(0, FilStrTmp.IndexOf("<"))
                            For Each FilObjTmp As LayerFilter In FilLst
                                If FilObjTmp.Name.ToUpper = KeyStrTmp.ToUpper Then
                                    FilLst = FilObjTmp.NestedFilters
                                    Exit For
                                End If
                            Next FilObjTmp
                        Next CrdInd
                        FilStr = CrdLst(CrdLst.Count - 1)
                        KeyStr = FilStr.Substring(0, FilStr.IndexOf("<"))
                        FilStr = FilStr.Substring(FilStr.IndexOf("<"))
                        VluStr = CrdStr(1)
                    End If
                    ' A filter that already exists by name at the target level is left as is; only
                    ' missing names are created.
                    FilObj = Nothing
                    For Each FilObjTmp As LayerFilter In FilLst
                        If FilObjTmp.Name.ToUpper = KeyStr.ToUpper Then
                            FilObj = FilObjTmp
                            Exit For
                        End If
                    Next FilObjTmp
                    If IsNothing(FilObj) Then
                        If FilStr = "<LayerFilter>" Then
                            FilObj = New LayerFilter
                            If VluStr.IsValid Then
                                FilObj.FilterExpression = VluStr
                            End If
                        ElseIf FilStr = "<LayerGroup>" Then
                            ' For a group the value is a comma-separated list of layer names;
                            ' names absent from the layer table are skipped, and the ObjectIds of
                            ' the rest become the group members.
                            FilObj = New LayerGroup
                            Using TrnAct As Transaction = AcaDat.TransactionManager.StartTransaction
                                Dim LayTab As LayerTable = CType(AcaDat.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)
                                Dim LayLst As List(Of String) = New List(Of String)(VluStr.Split(CType(",", Char)))
                                For Each LayStr As String In LayLst
                                    If LayTab.Has(LayStr) Then
                                        Dim LayTblRecLay As LayerTableRecord = CType(TrnAct.GetObject(LayTab(LayStr), OpenMode.ForRead), LayerTableRecord)
                                        FilObj.LayerIds.Add(LayTblRecLay.ObjectId)
                                    End If
                                Next LayStr
                            End Using
                        End If
                        FilObj.Name = KeyStr
                        FilLst.Add(CType(FilObj, LayerFilter))
                    End If
                Next FilStr
                ' Assigning the tree back to LayerFilters is what stores the added filters in the
                ' drawing.
                AcaDat.LayerFilters = FilTre
                Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("DS> Total of (" + FltExt.Count.ToString + ") Filters Imported or Updated.")
            End If
        End Using
        ' The filter branch is rebuilt from DatBas after the dialog closes, even when it was
        ' cancelled.
        FltTop.Nodes.Clear()
        FltTreeInit()
    End Sub

    ''' <summary>
    ''' Renames the selected filter. Only top-level filters are searched, matching on the node text.
    ''' Filters that refuse renaming get a warning, and an unchanged or invalid reply ends the loop
    ''' without change.
    ''' </summary>
    Private Sub FltRen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltRen.Click
        Dim TreTxt As String = TreVue.SelectedNode.Text
        Dim FilTre As LayerFilterTree = DatBas.LayerFilters
        Dim FilLst As LayerFilterCollection = FilTre.Root.NestedFilters
        For Each FilObj As LayerFilter In FilLst
            If FilObj.Name = TreTxt Then
                If FilObj.AllowRename Then
                    Dim DlgStr As String = GenInputMod.InputWindow("New Name:", Me.Text, TreTxt)
                    If DlgStr.IsValid And DlgStr <> TreTxt Then
                        FilObj.Name = DlgStr
                        ' Writing the tree back stores the new name; the node is then renamed and
                        ' re-sorted to match.
                        DatBas.LayerFilters = FilTre
                        TreVue.SelectedNode.Text = DlgStr
                        TreVue.Sort()
                        Exit Sub
                    Else
                        Exit For
                    End If
                Else
                    MsgBox("Cannot rename [" + TreTxt + "]", MsgBoxStyle.Exclamation, Me.Text)
                    Exit Sub
                End If
            End If
        Next FilObj
    End Sub

    ''' <summary>
    ''' Applies the selected top-level filter to the grid by hiding rows. A property filter tests
    ''' each row's layer record, read through TrnAct, with LayerFilter.Filter. A group (IsIdFilter)
    ''' just checks whether the row's ObjectId is in its LayerIds.
    ''' </summary>
    Private Sub FltRes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltRes.Click
        Dim TreStr As String = TreVue.SelectedNode.Text
        Dim FilTre As LayerFilterTree = DatBas.LayerFilters
        Dim FilLst As LayerFilterCollection = FilTre.Root.NestedFilters
        For Each FilObj As LayerFilter In FilLst
            If FilObj.Name = TreStr Then
                If Not FilObj.IsIdFilter Then
                    For RowInd As Integer = 0 To PrcGrd.RowCount - 1
                        Dim LayObjId As ObjectId = CType(PrcGrd.Rows(RowInd).Tag, ObjectId)
                        Dim LayTblRecLay As LayerTableRecord = CType(TrnAct.GetObject(LayObjId, OpenMode.ForRead), LayerTableRecord)
                        PrcGrd.Rows(RowInd).Visible = FilObj.Filter(LayTblRecLay)
                    Next RowInd
                Else
                    Dim FilGrp As LayerGroup = CType(FilObj, LayerGroup)
                    Dim LayIds As LayerCollection = FilGrp.LayerIds
                    For RowInd As Integer = 0 To PrcGrd.RowCount - 1
                        Dim LayObjId As ObjectId = CType(PrcGrd.Rows(RowInd).Tag, ObjectId)
                        PrcGrd.Rows(RowInd).Visible = LayIds.Contains(LayObjId)
                    Next RowInd
                End If
                Exit For
            End If
        Next FilObj
        ' The label pair shows which filter is now applied, whether or not a filter with that name
        ' was found.
        TreLab.Text = "Filter:"
        TreVal.Text = TreStr
    End Sub

    ''' <summary>
    ''' Fills FltTop with one node per top-level filter, sorted by name through the
    ''' SortedDictionary. The image key, "FltGrp" for LayerGroup and "FltPrp" otherwise, is what the
    ''' click handlers later test through FltLst. A name equal to "Xref" in any case is left out.
    ''' </summary>
    Private Sub FltTreeInit()
        Dim FilDic As SortedDictionary(Of String, String) = New SortedDictionary(Of String, String)
        Dim FilTre As LayerFilterTree = DatBas.LayerFilters
        Dim FilLst As LayerFilterCollection = FilTre.Root.NestedFilters
        For Each FilObj As LayerFilter In FilLst
            Dim ImgStr As String = If(FilObj.GetType().Name = "LayerGroup", "FltGrp", "FltPrp")
            ' SortedDictionary.Add throws on a repeated key, so each name must appear once in its
            ' default comparison.
            FilDic.Add(FilObj.Name, ImgStr)
        Next FilObj
        For Each Kvp As KeyValuePair(Of String, String) In FilDic
            Dim KeyStr As String = Kvp.Key
            Dim NodStr As String = Kvp.Value
            If KeyStr <> "Xref" Then
                FltTop.Nodes.Add(DateTimeKey(Nothing), KeyStr, NodStr, NodStr)
            End If
        Next Kvp
    End Sub
#End Region
#Region "States"
    ''' <summary>
    ''' Deletes every layer state in the drawing and empties the states branch.
    ''' </summary>
    Private Sub StaDea_Click(sender As System.Object, e As System.EventArgs)
        Using StaDic As DBDictionary = CType(TrnAct.GetObject(DatBas.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead), DBDictionary)
            If StaDic.Count > 0 Then
                ' Keys are copied to a list first so that deleting does not change the dictionary
                ' while it is being enumerated.
                Dim DelLst As New List(Of String)
                For Each Del As DBDictionaryEntry In StaDic
                    DelLst.Add(Del.Key.ToString)
                Next Del
                For Each DelKey As String In DelLst
                    StaMgr.DeleteLayerState(DelKey)
                Next DelKey
                StaTop.Nodes.Clear()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the state named by the selected node and removes that node.
    ''' </summary>
    Private Sub StaDei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim TreTxt As String = TreVue.SelectedNode.Text
        StaMgr.DeleteLayerState(TreTxt)
        TreVue.SelectedNode.Remove()
    End Sub

    ''' <summary>
    ''' Edits a state's description. The node's ToolTipText holds the current description, which is
    ''' the dialog default, and it is updated only when the reply is valid and different.
    ''' </summary>
    Private Sub StaDes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim TreTxt As String = TreVue.SelectedNode.Text
        Dim StaNrm As String = TreVue.SelectedNode.ToolTipText
        Dim StaTxt As String = GenInputMod.InputWindow(TreTxt + " Description:", Me.Text, StaNrm)
        If StaTxt.IsValid And StaTxt <> StaNrm Then
            StaMgr.SetLayerStateDescription(TreTxt, StaTxt)
            TreVue.SelectedNode.ToolTipText = StaTxt
        End If
    End Sub

    ''' <summary>
    ''' Exports every state listed under StaTop to the chosen folder as &lt;state name&gt;.las. The
    ''' browser starts at the folder returned by EdtSup.Prefix.
    ''' </summary>
    Private Sub StaExa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim EdtObj As Editor = EdtSup.ActEdt()
        Dim PrfStr As String = EdtSup.Prefix(EdtObj)
        Using DlgObj As New FolderBrowserDialog
            DlgObj.SelectedPath = PrfStr
            If DlgObj.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso DlgObj.SelectedPath.IsValid Then
                PrfStr = DlgObj.SelectedPath
                For Each TreNod As TreeNode In StaTop.Nodes
                    Dim LayNam As String = TreNod.Text
                    Dim ExpFil As String = PrfStr + "\" + LayNam + ".las"
                    StaMgr.ExportLayerState(LayNam, ExpFil)
                Next TreNod
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Exports only the selected state to the file chosen in the save dialog.
    ''' </summary>
    Private Sub StaExi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Using DlgObj As New SaveFileDialog
            DlgObj.Filter = "AutoCAD Layer States (*.las)|*.las"
            DlgObj.Title = "Create Layer State File"
            If DlgObj.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim TreStr As String = TreVue.SelectedNode.Text
                StaMgr.ExportLayerState(TreStr, DlgObj.FileName)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Imports one or more state files, using each file name without extension as the state name.
    ''' Names that already exist are skipped with an editor message. Only .las files are imported;
    ''' .lay and .lsf only show a notice and add no node.
    ''' </summary>
    Private Sub StaImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim StaStr As String = ""
        Dim Opnfiletype As OpenFileDialog = New OpenFileDialog()
        Opnfiletype.Filter = "All Supported Formats|*.las;*.lsf;*.lay|AutoCAD Layer States (*.las)|*.las|ToolPac Layer States (*.lsf)|*.lsf|Express/SurvCADD States (*.lay)|*.lay"
        Opnfiletype.Title = "Select Layer State File"
        Opnfiletype.Multiselect = True
        If Opnfiletype.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            For Each FilStr As String In Opnfiletype.FileNames
                Dim StaNam As String = System.IO.Path.GetFileNameWithoutExtension(FilStr)
                If Not StaMgr.HasLayerState(StaNam) Then
                    Dim FilExt As String = System.IO.Path.GetExtension(FilStr).ToUpper
                    If FilExt = ".LAS" Then
                        StaMgr.ImportLayerState(FilStr)
                    ElseIf FilExt = ".LAY" Then
                        MsgBox("Feature Not Implemented Yet", MsgBoxStyle.Information, Me.Text)
                        Continue For
                    ElseIf FilExt = ".LSF" Then
                        MsgBox("Feature Not Implemented Yet", MsgBoxStyle.Information, Me.Text)
                        Continue For
                    End If
                    StaTop.Nodes.Add(DateTimeKey(Nothing), StaNam, "StaItm", "StaItm")
                    ' StaStr keeps the last name added; it is offered for restore only when
                    ' exactly one file was picked.
                    StaStr = StaNam
                Else
                    Dim EdtObj As Editor = EdtSup.ActEdt()
                    EdtSup.EchoString(EdtObj, "DS> Layer State [" + StaNam + "] Already Exists", True)
                End If
            Next FilStr
            TreVue.Sort()
            StaTop.ExpandAll()
            If Opnfiletype.FileNames.Length = 1 Then
                If MsgBox("Restore State [" + StaStr + "] Now?", MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                    ' The node must be selected before calling StaRes_Click, because that handler
                    ' reads TreVue.SelectedNode.
                    For Each Nod As TreeNode In StaTop.Nodes
                        If Nod.Text = StaStr Then
                            TreVue.SelectedNode = Nod
                            StaRes_Click(Nothing, Nothing)
                            Exit For
                        End If
                    Next Nod
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the current layer settings as a new state with the fixed mask 1023 and no viewport,
    ''' then adds and sorts its node. Existing names are refused with a warning.
    ''' </summary>
    Private Sub StaNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim StaNam As String = GenInputMod.InputWindow("Name:", Me.Text, "")
        If StaNam.IsValid Then
            If Not StaMgr.HasLayerState(StaNam) Then
                StaMgr.SaveLayerState(StaNam, CType(1023, LayerStateMasks), ObjectId.Null)
                StaTop.Nodes.Add(DateTimeKey(Nothing), StaNam, "StaItm", "StaItm")
                TreVue.Sort()
            Else
                MsgBox("State Already Exists", MsgBoxStyle.Exclamation, Me.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds StaMsk from the property menu items, adding each checked item's bit. For example,
    ''' with only AndOff and AndCol checked the mask is 1 + 32 = 33.
    ''' </summary>
    Private Sub StaOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not IsInit Then
            StaMsk = 0
            If AndOff.Checked Then
                StaMsk += 1
            End If
            If AndFrz.Checked Then
                StaMsk += 2
            End If
            If AndLok.Checked Then
                StaMsk += 4
            End If
            If AndPlt.Checked Then
                StaMsk += 8
            End If
            If AndNvf.Checked Then
                StaMsk += 16
            End If
            If AndCol.Checked Then
                StaMsk += 32
            End If
            If AndLtp.Checked Then
                StaMsk += 64
            End If
            If AndLwt.Checked Then
                StaMsk += 128
            End If
            If AndPst.Checked Then
                StaMsk += 256
            End If
            If AndTrn.Checked Then
                StaMsk += 1024
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renames the state on the selected node through StaMgr, then renames and re-sorts the node.
    ''' </summary>
    Private Sub StaRen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim TreStr As String = TreVue.SelectedNode.Text
        Dim RenStr As String = GenInputMod.InputWindow("New Name:", Me.Text, TreStr)
        If RenStr.IsValid And RenStr <> TreStr Then
            StaMgr.RenameLayerState(TreStr, RenStr)
            TreVue.SelectedNode.Text = RenStr
            TreVue.Sort()
        End If
    End Sub

    ''' <summary>
    ''' Restores the selected state with the StaMsk properties. When ResOff is checked, every layer
    ''' is switched off through TrnAct and the state is restored a second time over that all-off
    ''' table. The grid is then refilled and the label shows the state name.
    ''' </summary>
    Private Sub StaRes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim TreTxt As String = TreVue.SelectedNode.Text
        StaMgr.RestoreLayerState(TreTxt, ObjectId.Null, 0, CType(StaMsk, LayerStateMasks))
        If ResOff.Checked Then
            Using LayTab As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead, False), LayerTable)
                For Each LayId As ObjectId In LayTab
                    Dim LayTblRecLay As LayerTableRecord = CType(TrnAct.GetObject(LayId, OpenMode.ForWrite), LayerTableRecord)
                    LayTblRecLay.IsOff = True
                Next LayId
            End Using
            StaMgr.RestoreLayerState(TreTxt, ObjectId.Null, 0, CType(StaMsk, LayerStateMasks))
        End If
        LayGrd_FillData(True, True)
        ' Clearing the current cell leaves no grid row selected after the refill.
        PrcGrd.CurrentCell = Nothing
        TreLab.Text = "State:"
        TreVal.Text = TreTxt
    End Sub

    ''' <summary>
    ''' Adds one node per state in the drawing's layer-state dictionary, created if missing, with
    ''' its description as tooltip. A failed description lookup leaves the tooltip empty. The mask
    ''' bits are then copied to the menu items using the same values as StaOpt_Click.
    ''' </summary>
    Private Sub StaTreeInit()
        Using StaDic As DBDictionary = CType(TrnAct.GetObject(DatBas.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead), DBDictionary)
            If StaDic.Count > 0 Then
                For Each StaRec As DBDictionaryEntry In StaDic
                    Dim StaKey As String = StaRec.Key.ToString
                    Dim StaNrm As String = ""
                    Try
                        StaNrm = StaMgr.GetLayerStateDescription(StaKey)
                    Catch ex As Exception
                    End Try
                    StaTop.Nodes.Add(DateTimeKey(Nothing), StaKey, "StaItm", "StaItm").ToolTipText = StaNrm
                Next StaRec
            End If
        End Using
        ' Items are only set to checked here, never cleared, so items already checked stay
        ' checked. For example, StaMsk = 33 checks AndOff and AndCol.
        If (StaMsk And 1) <> 0 Then
            AndOff.Checked = True
        End If
        If (StaMsk And 2) <> 0 Then
            AndFrz.Checked = True
        End If
        If (StaMsk And 4) <> 0 Then
            AndLok.Checked = True
        End If
        If (StaMsk And 8) <> 0 Then
            AndPlt.Checked = True
        End If
        If (StaMsk And 16) <> 0 Then
            AndNvf.Checked = True
        End If
        If (StaMsk And 32) <> 0 Then
            AndCol.Checked = True
        End If
        If (StaMsk And 64) <> 0 Then
            AndLtp.Checked = True
        End If
        If (StaMsk And 128) <> 0 Then
            AndLwt.Checked = True
        End If
        If (StaMsk And 256) <> 0 Then
            AndPst.Checked = True
        End If
        If (StaMsk And 1024) <> 0 Then
            AndTrn.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Single-click apply: when StaClk is checked a state node is restored, and when FltClk is
    ''' checked a filter node, identified by an image key in FltLst, is applied. States take
    ''' precedence.
    ''' </summary>
    Private Sub TreVue_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        If StaClk.Checked Then
            If TreVue.SelectedNode.SelectedImageKey = "StaItm" Then
                StaRes_Click(Nothing, Nothing)
                Exit Sub
            End If
        End If
        If FltClk.Checked Then
            If FltLst.Contains(TreVue.SelectedNode.SelectedImageKey) Then
                FltRes_Click(Nothing, Nothing)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Right-click shows the context menu that matches the selected node's image key: the states
    ''' root, a state, the filters root, or a filter.
    ''' </summary>
    Private Sub TreVue_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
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

    ''' <summary>
    ''' A left double-click applies the state or filter whatever the StaClk and FltClk settings are.
    ''' </summary>
    Private Sub TreVue_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If TreVue.SelectedNode.SelectedImageKey = "StaItm" Then
                StaRes_Click(Nothing, Nothing)
            ElseIf FltLst.Contains(TreVue.SelectedNode.SelectedImageKey) Then
                FltRes_Click(Nothing, Nothing)
            End If
        End If
    End Sub
#End Region
#End Region
End Class

#Region "Class > RowComparer"
''' <summary>
''' Orders grid rows by a Boolean stored in the Tag of the cell at column SrtInd.
''' </summary>
Friend Class RowComparer
    Implements System.Collections.IComparer

    Private SrtInd As Integer = 0

    Public Sub New(ColInd As Integer)
        SrtInd = ColInd
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements System.Collections.IComparer.Compare

        ' Both Tags must convert to Boolean. False sorts before True: x True and y False returns
        ' 1, the reverse returns -1, and equal values return 0, so rows with equal flags compare
        ' as equal.
        Dim XAft As Boolean = CType(CType(x, DataGridViewRow).Cells(SrtInd).Tag, Boolean)
        Dim YAft As Boolean = CType(CType(y, DataGridViewRow).Cells(SrtInd).Tag, Boolean)

        If XAft = YAft Then
            Return 0
        ElseIf XAft And (Not YAft) Then
            Return 1
        Else
            Return -1
        End If
    End Function
End Class
#End Region
