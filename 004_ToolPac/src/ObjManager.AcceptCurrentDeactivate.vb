' Lets the user manage a drawing's named objects from a tree view, all inside one transaction that
' lasts as long as the dialog. Context-menu commands read the selected node's ImageKey to choose
' an action: setting a style current, or purging and erasing a whole category. After each action
' the tree is pruned to the objects that are left. Accept commits the transaction, deletes the
' queued layouts and restores any chosen UCS or view by command. Cancel aborts, so no erasure or
' purge made in the dialog takes effect.
#Region "Imports statements"
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.PlottingServices
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.GraphicsSystem
#End Region

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

#Region "Controls"
    Friend WithEvents Cancel As Button
    ''' <summary>
    ''' Each node's ImageKey decides what the context commands do with it, and item nodes carry
    ''' their ObjectId in Tag.
    ''' </summary>
    Friend WithEvents TreVue As TreeView
    Friend WithEvents ImgRea As ToolStripMenuItem
    Friend WithEvents IcoOne As ToolStripSeparator
    Friend WithEvents ImgUna As ToolStripMenuItem
    Friend WithEvents ImgOne As ToolStripSeparator
    Friend WithEvents ImgRei As ToolStripMenuItem
    Friend WithEvents ImgUni As ToolStripMenuItem
    ''' <summary>
    ''' Every purge call gets its selected index plus one as the level, so the first entry is level
    ''' 1 and no selection (-1) gives 0.
    ''' </summary>
    Friend WithEvents PurLvl As ToolStripComboBox
#End Region

#Region "Data"
    Private DatBas As Database
    ''' <summary>
    ''' The single transaction shared by every command in the dialog; only Accept_Click commits it
    ''' and only Cancel_Click aborts it, so neither may run twice.
    ''' </summary>
    Private TrnAct As Transaction
    Private AppTop, BlkTop, DicTop, DimTop As TreeNode    'Top nodes in the treeview
    Private GrpTop, LtpTop, LyoTop, MatTop, StyTop As TreeNode
    Private TblTop, UcsTop, VueTop As TreeNode
    Private DisCol As System.Drawing.Color                'Display color of default Layout
    ''' <summary>
    ''' Stored rather than applied at once, because the UCS is restored by command only after the
    ''' transaction is committed.
    ''' </summary>
    Private NewUcs As String                              'Name of UCS to be made current
    Private NewVue As String                              'Name of view to be made current
    ''' <summary>
    ''' Filled by the layout deactivate command and used only by Accept_Click, so on Cancel the
    ''' listed layouts survive.
    ''' </summary>
    Private LyoDel As New List(Of String)                 'Layouts to be deleted on Accept
#End Region

#Region "Accept and Cancel"
    ''' <summary>
    ''' Commits all purges and erasures, then applies the work that has to happen outside the
    ''' transaction, and closes with OK.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs)
        Call TrnAct.Commit()
        ' The layout manager works outside TrnAct, so deactivated layouts are deleted only here.
        For Each LyoNam As String In LyoDel
            LayoutManager.Current.DeleteLayout(LyoNam)
        Next
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' The name must still be in the UCS branch, because a UCS set current and then erased by a
        ' later deactivate no longer exists.
        If SupExtStrings.IsValid(NewUcs) AndAlso TreeNodeNames(UcsTop).Contains(NewUcs) Then
            Using rbSet As New ResultBuffer
                rbSet.Add(New TypedValue(CInt(LispDataType.Text), "_UCS"))
                rbSet.Add(New TypedValue(CInt(LispDataType.Text), "_R"))
                rbSet.Add(New TypedValue(CInt(LispDataType.Text), NewUcs))
                ' The empty string ends the command as if Enter were pressed, so the full sequence
                ' is UCS, Restore, name, Enter.
                rbSet.Add(New TypedValue(CInt(LispDataType.Text), ""))
                Call SupExtEditor.RunCommand(rbSet)
            End Using
        End If
        If SupExtStrings.IsValid(NewVue) AndAlso TreeNodeNames(VueTop).Contains(NewVue) Then
            Using rbSet As New ResultBuffer
                rbSet.Add(New TypedValue(CInt(LispDataType.Text), "_View"))
                rbSet.Add(New TypedValue(CInt(LispDataType.Text), "_R"))
                rbSet.Add(New TypedValue(CInt(LispDataType.Text), NewVue))
                rbSet.Add(New TypedValue(CInt(LispDataType.Text), ""))
                Call SupExtEditor.RunCommand(rbSet)
            End Using
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Aborting rolls back every purge and erasure made in the dialog, and queued layouts are never
    ''' deleted.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs)
        Call TrnAct.Abort()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#Region "Context menu command: Set Current"
    ''' <summary>
    ''' Dimension, linetype, text and table styles are set on the database at once from the node's
    ''' ObjectId, while UCS and view only record the node text for Accept to restore.
    ''' </summary>
    Private Sub ComCur_Click(sender As Object, e As EventArgs)
        Select Case TreVue.SelectedNode.ImageKey
            Case "DimItm"
                DatBas.Dimstyle = CType(TreVue.SelectedNode.Tag, ObjectId)
            Case "LtpItm"
                DatBas.Celtype = CType(TreVue.SelectedNode.Tag, ObjectId)
            Case "StyItm"
                DatBas.Textstyle = CType(TreVue.SelectedNode.Tag, ObjectId)
            Case "TblItm"
                DatBas.Tablestyle = CType(TreVue.SelectedNode.Tag, ObjectId)
            Case "UcsItm"
                NewUcs = TreVue.SelectedNode.Text
            Case "VueItm"
                NewVue = TreVue.SelectedNode.Text
        End Select

    End Sub
#End Region

#Region "Context menu Command: Deactivate"
    ''' <summary>
    ''' Each collection case takes the ObjectIds under its top node and passes them to a purge
    ''' routine with the chosen level. It then deletes every tree node whose id is not in the
    ''' returned collection, so the tree shows only what survived.
    ''' </summary>
    Private Sub ComDea_Click(sender As Object, e As EventArgs)

        Select Case TreVue.SelectedNode.ImageKey
            Case "AppCol"
                Dim AppIdOld As ObjectIdCollection = TreeObjectIds(AppTop)
                Dim AppIdNew As ObjectIdCollection = AppIdPurge(DatBas, TrnAct, AppIdOld, PurLvl.SelectedIndex + 1)
                Call TreeDeleteAllBut(AppTop, AppIdNew)
                Call PrcGrd_ShowRecord(Nothing, Nothing)

            Case "BlkCol"
                Dim BlkIdOld As ObjectIdCollection = TreeObjectIds(BlkTop)
                ' Purging can free more blocks, so the purge repeats until a pass removes nothing
                ' or removes everything. For example, 5 blocks give 3 after pass one and 3 after
                ' pass two; the counts match, so the loop stops.
                If BlkIdOld.Count > 0 Then
                    Dim Exit_loop As Boolean = False    'Loop termination flag
                    ' Cntr holds the count from the previous pass so the next pass can be compared
                    ' with it.
                    Dim Cntr As Integer = BlkIdOld.Count
                    Do
                        Dim BlkIdNew As ObjectIdCollection = GenOther.BlockPurgeX(DatBas, TrnAct, BlkIdOld, PurLvl.SelectedIndex + 1)
                        Call TreeDeleteAllBut(BlkTop, BlkIdNew)
                        If BlkIdNew.Count = 0 Then          'Everything was deactivated
                            Cntr = 0
                            Exit_loop = True
                        ElseIf BlkIdNew.Count = Cntr Then   'Nothing deactivated
                            Cntr = BlkIdNew.Count
                            Exit_loop = True
                        Else                                'Some things were deactivated, the rest might be also.
                            Cntr = BlkIdNew.Count
                            BlkIdOld = BlkIdNew
                        End If
                    Loop Until Exit_loop
                End If
                Call PrcGrd_ShowRecord(Nothing, Nothing)

            Case "DicCol"
                Dim DicIdOld As ObjectIdCollection = TreeObjectIds(DicTop)
                Dim DicIdNew As ObjectIdCollection = DictionaryPurge(DatBas, TrnAct, DicIdOld, PurLvl.SelectedIndex + 1)
                Call TreeDeleteAllBut(DicTop, DicIdNew)
                Call PrcGrd_ShowRecord(Nothing, Nothing)

            Case "DimCol"
                Dim DimIdOld As ObjectIdCollection = TreeObjectIds(DimTop)
                Dim DimIdNew As ObjectIdCollection = DimStylePurgeX(DatBas, TrnAct, DimIdOld, PurLvl.SelectedIndex + 1)
                Call TreeDeleteAllBut(DimTop, DimIdNew)
                Call PrcGrd_ShowRecord(Nothing, Nothing)

            Case "GrpCol"
                Dim GrpIdOld As ObjectIdCollection = TreeObjectIds(GrpTop)
                Dim GrpIdNew As ObjectIdCollection = GroupPurge(DatBas, TrnAct, GrpIdOld, PurLvl.SelectedIndex + 1)
                Call TreeDeleteAllBut(GrpTop, GrpIdNew)
                Call PrcGrd_ShowRecord(Nothing, Nothing)

            Case "LyoCol"
                ' Nodes are gathered first and removed in a second loop because LyoTop.Nodes
                ' cannot change while it is being enumerated.
                Dim LyoNoDel As New List(Of TreeNode)
                For Each Nod As TreeNode In LyoTop.Nodes
                    If Nod.ForeColor <> DisCol Then   'Layouts shown in DisCol (working layout or hidden "model" space layout) cannot be deleted
                        Dim LyoNam As String = Nod.Text
                        ' Only the name is queued here; the layout itself is deleted in
                        ' Accept_Click after the commit.
                        LyoDel.Add(LyoNam)
                        LyoNoDel.Add(Nod)
                    End If
                Next
                For Each Nod As TreeNode In LyoNoDel
                    TreVue.Nodes.Remove(Nod)
                Next
                Call PrcGrd_ShowRecord(Nothing, Nothing)

            Case "LtpCol"
                Dim LtpIdOld As ObjectIdCollection = TreeObjectIds(LtpTop)
                Dim LtpIdNew As ObjectIdCollection = LinetypePurge(DatBas, TrnAct, LtpIdOld, PurLvl.SelectedIndex + 1)
                Call TreeDeleteAllBut(LtpTop, LtpIdNew)
                Call PrcGrd_ShowRecord(Nothing, Nothing)

            Case "MatCol"
                Dim MatIdOld As ObjectIdCollection = TreeObjectIds(MatTop)
                Dim MatIdNew As ObjectIdCollection = MaterialPurge(DatBas, TrnAct, MatIdOld, PurLvl.SelectedIndex + 1)
                Call TreeDeleteAllBut(MatTop, MatIdNew)
                Call PrcGrd_ShowRecord(Nothing, Nothing)

            Case "StyCol"
                Dim StyIdOld As ObjectIdCollection = TreeObjectIds(StyTop)
                Dim StyIdNew As ObjectIdCollection = StylePurge(DatBas, TrnAct, StyIdOld, PurLvl.SelectedIndex + 1)
                Call TreeDeleteAllBut(StyTop, StyIdNew)
                Call PrcGrd_ShowRecord(Nothing, Nothing)

            Case "TblCol"
                Dim TblIdOld As ObjectIdCollection = TreeObjectIds(TblTop)
                Dim TblIdNew As ObjectIdCollection = TableStylePurgeX(DatBas, TrnAct, TblIdOld, PurLvl.SelectedIndex + 1)
                Call TreeDeleteAllBut(TblTop, TblIdNew)
                Call PrcGrd_ShowRecord(Nothing, Nothing)

            Case "UcsCol"
                Dim UcsIdOld As ObjectIdCollection = TreeObjectIds(UcsTop)
                ' Every UCS listed is erased, with no reference check, through the shared
                ' transaction, so Cancel can still undo it.
                For Each UcsId As ObjectId In UcsIdOld              'Note that UcsTableRecord cannot be purged (for a Transaction) like Ids above.
                    Call CType(TrnAct.GetObject(UcsId, OpenMode.ForWrite), UcsTableRecord).Erase()
                Next
                ' Removes exactly the nodes whose ids were erased, unlike TreeDeleteAllBut, which
                ' keeps only the listed ids.
                Call TreeDeleteNodes(UcsTop, UcsIdOld)
                Call PrcGrd_ShowRecord(Nothing, Nothing)

            Case "VueCol"
                Dim VueIdOld As ObjectIdCollection = TreeObjectIds(VueTop)
                ' Like the UCS case, every view listed is erased within TrnAct and can be rolled
                ' back by Cancel.
                For Each VueId As ObjectId In VueIdOld              'Note that ViewTableRecord cannot be purged (for a Transaction) like Ids above.
                    Call CType(TrnAct.GetObject(VueId, OpenMode.ForWrite), ViewTableRecord).Erase()
                Next
                Call TreeDeleteNodes(VueTop, VueIdOld)
                Call PrcGrd_ShowRecord(Nothing, Nothing)
        End Select

    End Sub
#End Region

End Class
