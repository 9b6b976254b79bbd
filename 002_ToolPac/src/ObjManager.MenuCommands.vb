' Handles the commands of a form that browses a drawing's named objects in a tree, where each
' node's ImageKey picks the action, its Tag holds an ObjectId and its Text holds a name. The form
' shares one transaction, TrnAct: purges and erasures go through it, Accept commits it and Cancel
' aborts it. ComCur makes the selected style or linetype current at once, but only records a
' chosen UCS or view, which Accept restores after the commit by sending command tokens to
' RunCommand. ComDea purges every item under a collection node, and ComDei deletes only the
' selected item. Both then prune the tree and call PrcGrd_ShowRecord to refresh the property
' display.
Imports System.Drawing
Imports System.Windows.Forms
Imports Teigha.Core
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Commits first, then restores the UCS or view picked through ComCur. A name is restored only
    ''' if it is valid and still listed under its tree node, so a UCS picked and then deleted in the
    ''' same session is skipped.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        TrnAct.Commit()
        DialogResult = System.Windows.Forms.DialogResult.OK
        If IsValid(NewUcs) Then
            If TreeNodeNames(UcsTop).Contains(NewUcs) Then
                Using AcdRbf As New ResultBuffer
                    ' Each token is a string typed value (5005): the command, its Restore option
                    ' and the UCS name, followed by an empty token.
                    AcdRbf.Add(New TypedValue(5005, "_UCS"))
                    AcdRbf.Add(New TypedValue(5005, "_R"))
                    AcdRbf.Add(New TypedValue(5005, NewUcs))
                    AcdRbf.Add(New TypedValue(5005, ""))
                    RunCommand(AcdRbf)
                End Using
            End If
        End If
        ' Same as the UCS case, but restores a named view.
        If IsValid(NewVue) Then
            If TreeNodeNames(VueTop).Contains(NewVue) Then
                Using AcdRbf As New ResultBuffer
                    AcdRbf.Add(New TypedValue(5005, "_View"))
                    AcdRbf.Add(New TypedValue(5005, "_R"))
                    AcdRbf.Add(New TypedValue(5005, NewVue))
                    AcdRbf.Add(New TypedValue(5005, ""))
                    RunCommand(AcdRbf)
                End Using
            End If
        End If
        ' The dialog result is set before closing so the caller sees OK.
        Close()
    End Sub

    ''' <summary>
    ''' Aborting discards every purge and erasure made through TrnAct during this session.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        TrnAct.Abort()
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Dimension styles, linetypes, text styles and table styles are set on DatBas at once from the
    ''' node's ObjectId. UCS and view names are only stored here and are applied by Accept_Click.
    ''' </summary>
    Private Sub ComCur_Click(sender As Object, e As EventArgs) Handles ComCur.Click
        Select Case TreVue.SelectedNode.ImageKey
            Case Is = "DimItm"
                DatBas.Dimstyle = TreVue.SelectedNode.Tag
            Case Is = "LtpItm"
                DatBas.Celtype = TreVue.SelectedNode.Tag
            Case Is = "StyItm"
                DatBas.Textstyle = TreVue.SelectedNode.Tag
            Case Is = "TblItm"
                DatBas.Tablestyle = TreVue.SelectedNode.Tag
            Case Is = "UcsItm"
                NewUcs = TreVue.SelectedNode.Text
            Case Is = "VueItm"
                NewVue = TreVue.SelectedNode.Text
        End Select
    End Sub

    ''' <summary>
    ''' PurLvl.SelectedIndex + 1 turns the zero-based list index into a purge level that starts at
    ''' 1. Each purge routine returns the ids it kept, and TreeDeleteAllBut removes every child node
    ''' whose id is not in that list.
    ''' </summary>
    Private Sub ComDea_Click(sender As Object, e As EventArgs) Handles ComDea.Click
        Select Case TreVue.SelectedNode.ImageKey
            Case Is = "AppCol"
                Dim AppNodLst As ObjectIdCollection = TreeObjectIds(AppTop)
                Dim AppDelLst As ObjectIdCollection = AppIdPurge(DatBas, TrnAct, AppNodLst, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(AppTop, AppDelLst)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case Is = "BlkCol"
                Dim BlkNodLst As ObjectIdCollection = TreeObjectIds(BlkTop)
                ' Blocks are purged in repeated passes over the survivors, because one pass may
                ' leave more blocks purgeable. Example: 10 blocks, the first pass keeps 6, the
                ' next pass on those 6 keeps 6 again, so the counts match and the loop stops.
                If BlkNodLst.Count > 0 Then
                    Dim BlkBol As Boolean = False
                    ' BlkCnt starts at the full count, so if the first pass purges nothing the
                    ' loop ends after one pass.
                    Dim BlkCnt As Integer = BlkNodLst.Count
                    Do
                        Dim BlkDelLst As ObjectIdCollection = BlockPurgeX(DatBas, TrnAct, BlkNodLst, PurLvl.SelectedIndex + 1)
                        TreeDeleteAllBut(BlkTop, BlkDelLst)
                        ' All blocks purged: nothing is left to try.
                        If BlkDelLst.Count = 0 Then
                            BlkCnt = 0
                            BlkBol = True
                        ElseIf BlkDelLst.Count = BlkCnt Then
                            BlkCnt = BlkDelLst.Count
                            BlkBol = True
                        Else
                            BlkCnt = BlkDelLst.Count
                            ' Only the survivors are passed to the next pass.
                            BlkNodLst = BlkDelLst
                        End If
                    Loop Until BlkBol
                End If
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case Is = "DicCol"
                Dim DicNodLst As ObjectIdCollection = TreeObjectIds(DicTop)
                Dim DicDelLst As ObjectIdCollection = DictionaryPurge(DatBas, TrnAct, DicNodLst, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(DicTop, DicDelLst)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case Is = "DimCol"
                Dim DimNodLst As ObjectIdCollection = TreeObjectIds(DimTop)
                Dim DimDelLst As ObjectIdCollection = DimStylePurgeX(DatBas, TrnAct, DimNodLst, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(DimTop, DimDelLst)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case Is = "GrpCol"
                Dim GrpNodLst As ObjectIdCollection = TreeObjectIds(GrpTop)
                Dim GrpDelLst As ObjectIdCollection = GroupPurge(DatBas, TrnAct, GrpNodLst, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(GrpTop, GrpDelLst)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case Is = "LyoCol"
                ' Layouts are deleted by name through LayoutManager, not through TrnAct. Nodes
                ' drawn in DisCol are skipped. Deleted nodes are collected first and removed after
                ' the loop, so LyoTop.Nodes is not changed while it is being enumerated.
                Dim LyoNodLst As New List(Of TreeNode)
                For Each AcdNod As TreeNode In LyoTop.Nodes
                    If AcdNod.ForeColor <> DisCol Then
                        Dim LyoNamStr As String = AcdNod.Text
                        LayoutManager.Current.DeleteLayout(LyoNamStr)
                        LyoNodLst.Add(AcdNod)
                    End If
                Next
                For Each NodAcd As TreeNode In LyoNodLst
                    TreVue.Nodes.Remove(NodAcd)
                Next
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case Is = "LtpCol"
                Dim LtpNodLst As ObjectIdCollection = TreeObjectIds(LtpTop)
                Dim LtpDelLst As ObjectIdCollection = LinetypePurge(DatBas, TrnAct, LtpNodLst, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(LtpTop, LtpDelLst)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case Is = "MatCol"
                Dim MatNodLst As ObjectIdCollection = TreeObjectIds(MatTop)
                Dim MatDelLst As ObjectIdCollection = MaterialPurge(DatBas, TrnAct, MatNodLst, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(MatTop, MatDelLst)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case Is = "StyCol"
                Dim StyNodLst As ObjectIdCollection = TreeObjectIds(StyTop)
                Dim StyDelLst As ObjectIdCollection = StylePurge(DatBas, TrnAct, StyNodLst, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(StyTop, StyDelLst)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case Is = "TblCol"
                Dim TblNodLst As ObjectIdCollection = TreeObjectIds(TblTop)
                Dim TblDelLst As ObjectIdCollection = TableStylePurgeX(DatBas, TrnAct, TblNodLst, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(TblTop, TblDelLst)
                PrcGrd_ShowRecord(Nothing, Nothing)
            ' UCS records get no purge check: every record under UcsTop is opened for write and
            ' erased, then all of their nodes are removed.
            Case Is = "UcsCol"
                Dim UcsNodLst As ObjectIdCollection = TreeObjectIds(UcsTop)
                For Each UcsIdAcd As ObjectId In UcsNodLst
                    Dim AcdTbr As UcsTableRecord = CType(TrnAct.GetObject(UcsIdAcd, OpenMode.ForWrite), UcsTableRecord)
                    AcdTbr.Erase()
                Next
                TreeDeleteNodes(UcsTop, UcsNodLst)
                PrcGrd_ShowRecord(Nothing, Nothing)
            ' View records are erased in the same way as UCS records, with no purge check.
            Case Is = "VueCol"
                Dim VueNodLst As ObjectIdCollection = TreeObjectIds(VueTop)
                For Each VueIdAcd As ObjectId In VueNodLst
                    Dim AcdTbr As ViewTableRecord = CType(TrnAct.GetObject(VueIdAcd, OpenMode.ForWrite), ViewTableRecord)
                    AcdTbr.Erase()
                Next
                TreeDeleteNodes(VueTop, VueNodLst)
                PrcGrd_ShowRecord(Nothing, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Deletes the selected item only. Its id is wrapped in a one-element collection and passed to
    ''' the same purge routines ComDea uses. If the id is missing from the returned list, it was
    ''' purged and its node is removed; otherwise a message says it can't be deleted.
    ''' </summary>
    Private Sub ComDei_Click(sender As Object, e As EventArgs) Handles ComDei.Click
        Select Case TreVue.SelectedNode.ImageKey
            Case Is = "AppItm"
                Dim AppIdNod As ObjectId = TreVue.SelectedNode.Tag
                ' The purge routines take collections, so the single id is wrapped in one.
                Dim AppIdLst As New ObjectIdCollection({AppIdNod})
                Dim AppIdDel As ObjectIdCollection = AppIdPurge(DatBas, TrnAct, AppIdLst, PurLvl.SelectedIndex + 1)
                If Not AppIdDel.Contains(AppIdNod) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete AppId", MsgBoxStyle.Exclamation, Text)
                End If
            Case Is = "BlkItm"
                Dim BlkIdNod As ObjectId = TreVue.SelectedNode.Tag
                Dim BlkIdLst As New ObjectIdCollection({BlkIdNod})
                Dim BlkIdDel As ObjectIdCollection = BlockPurgeX(DatBas, TrnAct, BlkIdLst, PurLvl.SelectedIndex + 1)
                If Not BlkIdDel.Contains(BlkIdNod) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Block", MsgBoxStyle.Exclamation, Text)
                End If
            Case Is = "DicItm"
                ' Dictionaries drawn in DisCol are refused before any purge is tried. If the purge
                ' keeps a dictionary, no message is shown and the node stays.
                If TreVue.SelectedNode.ForeColor <> DisCol Then
                    Dim DicIdNod As ObjectId = TreVue.SelectedNode.Tag
                    Dim DicIdLst As New ObjectIdCollection({DicIdNod})
                    Dim DicIdDel As ObjectIdCollection = DictionaryPurge(DatBas, TrnAct, DicIdLst, PurLvl.SelectedIndex + 1)
                    If Not DicIdDel.Contains(DicIdNod) Then
                        TreVue.Nodes.Remove(TreVue.SelectedNode)
                        PrcGrd_ShowRecord(Nothing, Nothing)
                    End If
                Else
                    MsgBox("Can't Delete Dictionary", MsgBoxStyle.Exclamation, Text)
                End If
            Case Is = "DimItm"
                Dim DimIdNod As ObjectId = TreVue.SelectedNode.Tag
                Dim DimIdLst As New ObjectIdCollection({DimIdNod})
                Dim DimIdDel As ObjectIdCollection = DimStylePurgeX(DatBas, TrnAct, DimIdLst, PurLvl.SelectedIndex + 1)
                If Not DimIdDel.Contains(DimIdNod) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete DimStyle", MsgBoxStyle.Exclamation, Text)
                End If
            Case Is = "GrpItm"
                Dim GrpIdNod As ObjectId = TreVue.SelectedNode.Tag
                Dim GrpIdLst As New ObjectIdCollection({GrpIdNod})
                Dim GrpIdDel As ObjectIdCollection = GroupPurge(DatBas, TrnAct, GrpIdLst, PurLvl.SelectedIndex + 1)
                If Not GrpIdDel.Contains(GrpIdNod) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Group", MsgBoxStyle.Exclamation, Text)
                End If
            Case Is = "LyoItm"
                ' Layouts drawn in DisCol are skipped silently. The property display is refreshed
                ' in either case.
                If TreVue.SelectedNode.ForeColor <> DisCol Then
                    Dim LyoNamStr As String = TreVue.SelectedNode.Text
                    LayoutManager.Current.DeleteLayout(LyoNamStr)
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                End If
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case Is = "LtpItm"
                Dim LtpIdNod As ObjectId = TreVue.SelectedNode.Tag
                Dim LtpIdLst As New ObjectIdCollection({LtpIdNod})
                Dim LtpIdDel As ObjectIdCollection = LinetypePurge(DatBas, TrnAct, LtpIdLst, PurLvl.SelectedIndex + 1)
                If Not LtpIdDel.Contains(LtpIdNod) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Linetype", MsgBoxStyle.Exclamation, Text)
                End If
            Case Is = "StyItm"
                Dim StyIdNod As ObjectId = TreVue.SelectedNode.Tag
                Dim StyIdLst As New ObjectIdCollection({StyIdNod})
                Dim StyIdDel As ObjectIdCollection = StylePurge(DatBas, TrnAct, StyIdLst, PurLvl.SelectedIndex + 1)
                If Not StyIdDel.Contains(StyIdNod) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete TextStyle", MsgBoxStyle.Exclamation, Text)
                End If
            Case Is = "TblItm"
                Dim TblIdNod As ObjectId = TreVue.SelectedNode.Tag
                Dim TblIdLst As New ObjectIdCollection({TblIdNod})
                Dim TblIdDel As ObjectIdCollection = TableStylePurgeX(DatBas, TrnAct, TblIdLst, PurLvl.SelectedIndex + 1)
                If Not TblIdDel.Contains(TblIdNod) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete TableStyle", MsgBoxStyle.Exclamation, Text)
                End If
            ' The selected UCS is erased without a purge check and its node removed. Because of
            ' this, ComCur's pending UCS name no longer matches a node, and Accept skips restoring
            ' it.
            Case Is = "UcsItm"
                Dim UcsIdNod As ObjectId = TreVue.SelectedNode.Tag
                Dim AcdTbr As UcsTableRecord = CType(TrnAct.GetObject(UcsIdNod, OpenMode.ForWrite), UcsTableRecord)
                AcdTbr.Erase()
                TreVue.Nodes.Remove(TreVue.SelectedNode)
                PrcGrd_ShowRecord(Nothing, Nothing)
            ' Views are erased the same way as UCS records, which also stops Accept from restoring
            ' a pending view with this name.
            Case Is = "VueItm"
                Dim VueIdNod As ObjectId = TreVue.SelectedNode.Tag
                Dim AcdTbr As ViewTableRecord = CType(TrnAct.GetObject(VueIdNod, OpenMode.ForWrite), ViewTableRecord)
                AcdTbr.Erase()
                TreVue.Nodes.Remove(TreVue.SelectedNode)
                PrcGrd_ShowRecord(Nothing, Nothing)
        End Select
    End Sub
End Class
