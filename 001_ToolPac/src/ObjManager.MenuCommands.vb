' Button handlers of the object manager form act on the tree view's selected node and branch on
' its ImageKey. Keys ending in "Col" act on every node under one category's top node, and keys
' ending in "Itm" act on the single selected item. Purgeable objects go through purge functions
' that take DatBas, the shared transaction TrnAct, candidate ids and a level. The returned ids are
' treated as the objects still present, the tree is pruned to match, and PrcGrd_ShowRecord
' refreshes the grid. Accept commits TrnAct and deletes the layouts queued in LyoDel, Cancel
' aborts, and FormClosing disposes the transaction.
Imports BrxDat = Teigha.DatabaseServices
Imports BrxGeo = Teigha.Geometry
Imports BrxRun = Teigha.Runtime

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Commits every erase and purge made through TrnAct while the form was open; FormClosing
        ' later disposes the transaction, so this handler is the only place those changes become
        ' permanent.
        TrnAct.Commit()
        ' The layout manager works outside TrnAct, so deactivated layouts are deleted only here.
        For Each LytNam As String In LyoDel
            BrxDat.LayoutManager.Current.DeleteLayout(LytNam)
        Next
        ' Set before Close so that FormClosing sees OK and stores the purge level and splitter
        ' width.
        DialogResult = System.Windows.Forms.DialogResult.OK
        ' NewUcs is set only by ComCur; the name is checked against the UCS branch so that a UCS
        ' chosen as current and then deleted in the same session is not restored.
        If SupExtStrings.IsValid(NewUcs) Then
            If TreeNodeNames(UcsTop).Contains(NewUcs) Then
                ' Each entry is a text value (type code 5005) passed to RunCommand as a command
                ' token: the UCS command, the "_R" option, the UCS name, and an empty string that
                ' ends the command input.
                Using AcdRbf As New BrxDat.ResultBuffer
                    AcdRbf.Add(New BrxDat.TypedValue(5005, "_UCS"))
                    AcdRbf.Add(New BrxDat.TypedValue(5005, "_R"))
                    AcdRbf.Add(New BrxDat.TypedValue(5005, NewUcs))
                    AcdRbf.Add(New BrxDat.TypedValue(5005, ""))
                    SupExtEditor.RunCommand(AcdRbf)
                End Using
            End If
        End If
        ' The named view is handled the same way, after the UCS, and only if its node still exists
        ' under the view branch.
        If SupExtStrings.IsValid(NewVue) Then
            If TreeNodeNames(VueTop).Contains(NewVue) Then
                Using AcdRbf As New BrxDat.ResultBuffer
                    AcdRbf.Add(New BrxDat.TypedValue(5005, "_View"))
                    AcdRbf.Add(New BrxDat.TypedValue(5005, "_R"))
                    AcdRbf.Add(New BrxDat.TypedValue(5005, NewVue))
                    AcdRbf.Add(New BrxDat.TypedValue(5005, ""))
                    SupExtEditor.RunCommand(AcdRbf)
                End Using
            End If
        End If
        Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' Rolls back every erase and purge made in TrnAct; layouts queued in LyoDel are never
        ' deleted because only Accept walks that list.
        TrnAct.Abort()
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Makes the selected item current: style and linetype items set the matching database property
    ''' from the object id held in the node Tag, while UCS and view items are only remembered by
    ''' name and applied by command after Accept commits.
    ''' </summary>
    Private Sub ComCur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComCur.Click

        ' Any ImageKey not listed, such as a layer, block or category node, falls through and the
        ' click does nothing.
        Select Case TreVue.SelectedNode.ImageKey
            Case "DimItm"
                DatBas.Dimstyle = TreVue.SelectedNode.Tag
            Case "LtpItm"
                DatBas.Celtype = TreVue.SelectedNode.Tag
            Case "StyItm"
                DatBas.Textstyle = TreVue.SelectedNode.Tag
            Case "TblItm"
                DatBas.Tablestyle = TreVue.SelectedNode.Tag
            Case "UcsItm"
                NewUcs = TreVue.SelectedNode.Text
            Case "VueItm"
                NewVue = TreVue.SelectedNode.Text
        End Select

    End Sub

    ''' <summary>
    ''' Deletes as much of the selected category as the purge allows, then leaves in the tree only
    ''' the nodes the purge reported as still present.
    ''' </summary>
    Private Sub ComDea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComDea.Click

        Dim OldIds As BrxDat.ObjectIdCollection
        Dim PurIds As BrxDat.ObjectIdCollection

        Select Case TreVue.SelectedNode.ImageKey
            Case "AppCol"
                OldIds = TreeObjectIds(AppTop)
                ' PurLvl is a zero-based list, so adding 1 turns it into a level counted from 1;
                ' the second entry, for example, passes level 2.
                PurIds = AppIdPurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                ' TreeDeleteAllBut removes every node under AppTop whose id is not in PurIds, so
                ' nodes follow what the purge actually removed.
                TreeDeleteAllBut(AppTop, PurIds)
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "BlkCol"
                OldIds = TreeObjectIds(BlkTop)
                ' Purges repeatedly, each pass working only on the blocks the previous pass left,
                ' and stops when a pass leaves nothing or removes nothing.
                If OldIds.Count > 0 Then
                    Dim Repeat As Boolean
                    Repeat = False
                    Dim PreCnt As Integer
                    PreCnt = OldIds.Count
                    ' Example: 10 blocks; the first pass leaves 4, so PreCnt becomes 4 and OldIds
                    ' the 4 survivors; the second pass leaves 4 again, matching PreCnt, and the
                    ' loop ends. If the first pass removes none, 10 equals the starting PreCnt and
                    ' the loop ends after one pass.
                    Do
                        PurIds = GenOther.BlockPurgeX(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                        TreeDeleteAllBut(BlkTop, PurIds)
                        ' An empty result means every candidate was purged, so there is nothing
                        ' left to retry.
                        If PurIds.Count = 0 Then
                            PreCnt = 0
                            Repeat = True
                        ElseIf PurIds.Count = PreCnt Then
                            PreCnt = PurIds.Count
                            Repeat = True
                        Else
                            PreCnt = PurIds.Count
                            OldIds = PurIds
                        End If
                    Loop Until Repeat
                End If
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "DicCol"
                OldIds = TreeObjectIds(DicTop)
                PurIds = DictionaryPurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(DicTop, PurIds)
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "DimCol"
                OldIds = TreeObjectIds(DimTop)
                PurIds = DimStylePurgeX(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(DimTop, PurIds)
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "GrpCol"
                OldIds = TreeObjectIds(GrpTop)
                PurIds = GroupPurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(GrpTop, PurIds)
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "LyoCol"
                Dim DelNod As New List(Of TreeNode)

                ' Layouts drawn in DisCol are skipped and kept; every other layout node is queued.
                For Each TvwItm As TreeNode In LyoTop.Nodes
                    If TvwItm.ForeColor <> DisCol Then
                        Dim LytNam As String
                        LytNam = TvwItm.Text
                        ' Layouts are deleted by name through the layout manager on Accept, not
                        ' erased through TrnAct.
                        LyoDel.Add(LytNam)
                        ' Nodes are collected first and removed in a second loop because removing
                        ' them while enumerating LyoTop.Nodes would change the collection being
                        ' walked.
                        DelNod.Add(TvwItm)
                    End If
                Next

                For Each DelItm As TreeNode In DelNod
                    TreVue.Nodes.Remove(DelItm)
                Next
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "LtpCol"
                OldIds = TreeObjectIds(LtpTop)
                PurIds = LinetypePurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(LtpTop, PurIds)
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "MatCol"
                OldIds = TreeObjectIds(MatTop)
                PurIds = MaterialPurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(MatTop, PurIds)
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "StyCol"
                OldIds = TreeObjectIds(StyTop)
                PurIds = StylePurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(StyTop, PurIds)
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "TblCol"
                OldIds = TreeObjectIds(TblTop)
                PurIds = TableStylePurgeX(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(TblTop, PurIds)
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "UcsCol"
                ' UCS records are erased directly in TrnAct with no purge check, so the purge
                ' level plays no part here and every listed UCS goes.
                Dim AllIds As BrxDat.ObjectIdCollection
                AllIds = TreeObjectIds(UcsTop)
                For Each AllId As BrxDat.ObjectId In AllIds
                    Dim TblRec As BrxDat.UcsTableRecord
                    TblRec = TrnAct.GetObject(AllId, BrxDat.OpenMode.ForWrite)
                    TblRec.Erase()
                Next
                TreeDeleteNodes(UcsTop, AllIds)
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "VueCol"
                ' Named views are erased the same way as UCS records, all of them, regardless of
                ' the purge level.
                Dim AllIds As BrxDat.ObjectIdCollection
                AllIds = TreeObjectIds(VueTop)
                For Each AllId As BrxDat.ObjectId In AllIds
                    Dim TblRec As BrxDat.ViewTableRecord
                    TblRec = TrnAct.GetObject(AllId, BrxDat.OpenMode.ForWrite)
                    TblRec.Erase()
                Next
                TreeDeleteNodes(VueTop, AllIds)
                PrcGrd_ShowRecord(Nothing, Nothing)
        End Select

    End Sub

    ''' <summary>
    ''' Deletes only the selected item. The item's id is passed to the purge as a one-element
    ''' collection, and if the returned collection still contains it the item could not be removed,
    ''' so the node stays and a message is shown.
    ''' </summary>
    Private Sub ComDei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComDei.Click

        Dim CurId As BrxDat.ObjectId
        Dim OldIds As BrxDat.ObjectIdCollection
        Dim PurIds As BrxDat.ObjectIdCollection

        Select Case TreVue.SelectedNode.ImageKey
            Case "AppItm"
                CurId = TreVue.SelectedNode.Tag
                OldIds = New BrxDat.ObjectIdCollection({CurId})
                PurIds = AppIdPurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                If Not PurIds.Contains(CurId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete AppId", MsgBoxStyle.Exclamation, Text)
                End If

            Case "BlkItm"
                CurId = TreVue.SelectedNode.Tag
                OldIds = New BrxDat.ObjectIdCollection({CurId})
                PurIds = GenOther.BlockPurgeX(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                If Not PurIds.Contains(CurId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Block", MsgBoxStyle.Exclamation, Text)
                End If

            Case "DicItm"
                ' Dictionaries drawn in DisCol are refused up front; for other dictionaries a
                ' purge that leaves the id in place keeps the node without showing any message.
                If TreVue.SelectedNode.ForeColor <> DisCol Then
                    CurId = TreVue.SelectedNode.Tag
                    OldIds = New BrxDat.ObjectIdCollection({CurId})
                    PurIds = DictionaryPurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                    If Not PurIds.Contains(CurId) Then
                        TreVue.Nodes.Remove(TreVue.SelectedNode)
                        PrcGrd_ShowRecord(Nothing, Nothing)
                    End If
                Else
                    MsgBox("Can't Delete Dictionary", MsgBoxStyle.Exclamation, Text)
                End If

            Case "DimItm"
                CurId = TreVue.SelectedNode.Tag
                OldIds = New BrxDat.ObjectIdCollection({CurId})
                PurIds = DimStylePurgeX(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                If Not PurIds.Contains(CurId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete DimStyle", MsgBoxStyle.Exclamation, Text)
                End If

            Case "GrpItm"
                CurId = TreVue.SelectedNode.Tag
                OldIds = New BrxDat.ObjectIdCollection({CurId})
                PurIds = GroupPurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                If Not PurIds.Contains(CurId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Group", MsgBoxStyle.Exclamation, Text)
                End If

            Case "LyoItm"
                ' A layout is only queued by name for deletion on Accept; a layout drawn in DisCol
                ' is silently kept, though the grid is refreshed either way.
                If TreVue.SelectedNode.ForeColor <> DisCol Then
                    Dim LytNam As String
                    LytNam = TreVue.SelectedNode.Text
                    LyoDel.Add(LytNam)
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                End If
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "LtpItm"
                CurId = TreVue.SelectedNode.Tag
                OldIds = New BrxDat.ObjectIdCollection({CurId})
                PurIds = LinetypePurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                If Not PurIds.Contains(CurId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Linetype", MsgBoxStyle.Exclamation, Text)
                End If

            Case "StyItm"
                CurId = TreVue.SelectedNode.Tag
                OldIds = New BrxDat.ObjectIdCollection({CurId})
                PurIds = StylePurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                If Not PurIds.Contains(CurId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete TextStyle", MsgBoxStyle.Exclamation, Text)
                End If

            Case "TblItm"
                CurId = TreVue.SelectedNode.Tag
                OldIds = New BrxDat.ObjectIdCollection({CurId})
                PurIds = TableStylePurgeX(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                If Not PurIds.Contains(CurId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete TableStyle", MsgBoxStyle.Exclamation, Text)
                End If

            Case "UcsItm"
                ' The UCS record is opened for write and erased within TrnAct, so Cancel can still
                ' undo it.
                CurId = TreVue.SelectedNode.Tag
                Dim UcsRec As BrxDat.UcsTableRecord
                UcsRec = TrnAct.GetObject(CurId, BrxDat.OpenMode.ForWrite)
                UcsRec.Erase()
                TreVue.Nodes.Remove(TreVue.SelectedNode)
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "VueItm"
                ' The view record is erased the same way, with no purge check and no message.
                CurId = TreVue.SelectedNode.Tag
                Dim VueRec As BrxDat.ViewTableRecord
                VueRec = TrnAct.GetObject(CurId, BrxDat.OpenMode.ForWrite)
                VueRec.Erase()
                TreVue.Nodes.Remove(TreVue.SelectedNode)
                PrcGrd_ShowRecord(Nothing, Nothing)
        End Select

    End Sub

    ''' <summary>
    ''' Removes every raster image definition the purge allows and prunes the image branch to the
    ''' ids that remain.
    ''' </summary>
    Private Sub ImgDea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImgDea.Click

        Dim OldIds As BrxDat.ObjectIdCollection
        Dim PurIds As BrxDat.ObjectIdCollection

        OldIds = TreeObjectIds(ImgTop)
        PurIds = RasterPurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
        TreeDeleteAllBut(ImgTop, PurIds)
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Same single-item pattern as ComDei, using the raster purge; on success the grid is refreshed
    ''' twice, once inside the branch and once after it.
    ''' </summary>
    Private Sub ImgDei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImgDei.Click

        Dim CurId As BrxDat.ObjectId
        Dim OldIds As BrxDat.ObjectIdCollection
        Dim PurIds As BrxDat.ObjectIdCollection

        CurId = TreVue.SelectedNode.Tag
        OldIds = New BrxDat.ObjectIdCollection({CurId})
        PurIds = RasterPurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
        If Not PurIds.Contains(CurId) Then
            TreVue.Nodes.Remove(TreVue.SelectedNode)
            PrcGrd_ShowRecord(Nothing, Nothing)
        Else
            MsgBox("Can't Delete Image", MsgBoxStyle.Exclamation, Text)
        End If
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Reloads every raster image definition in the image branch: each is unloaded, loaded again,
    ''' and then UpdateEntities is called so that the entities using it are refreshed.
    ''' </summary>
    Private Sub ImgRea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImgRea.Click

        Dim RasDefId As BrxDat.ObjectId
        Dim RasDefPtr As BrxDat.RasterImageDef
        Dim AllIds As BrxDat.ObjectIdCollection
        AllIds = TreeObjectIds(ImgTop)
        For Each AllId As BrxDat.ObjectId In AllIds
            RasDefId = AllId
            RasDefPtr = TrnAct.GetObject(RasDefId, BrxDat.OpenMode.ForWrite)
            RasDefPtr.Unload(False)
            RasDefPtr.Load()
            RasDefPtr.UpdateEntities()
        Next
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Reloads only the selected image definition, in the same unload, load and update order used
    ''' for the whole branch.
    ''' </summary>
    Private Sub ImgRei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImgRei.Click

        Dim RasDefId As BrxDat.ObjectId
        Dim RasDefPtr As BrxDat.RasterImageDef
        RasDefId = TreVue.SelectedNode.Tag
        RasDefPtr = TrnAct.GetObject(RasDefId, BrxDat.OpenMode.ForWrite)
        RasDefPtr.Unload(False)
        RasDefPtr.Load()
        RasDefPtr.UpdateEntities()
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Unloads every image definition in the branch without loading it again; the definitions and
    ''' their tree nodes stay.
    ''' </summary>
    Private Sub ImgUna_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImgUna.Click

        Dim RasDefId As BrxDat.ObjectId
        Dim RasDefPtr As BrxDat.RasterImageDef
        Dim AllIds As BrxDat.ObjectIdCollection
        AllIds = TreeObjectIds(ImgTop)
        For Each AllId As BrxDat.ObjectId In AllIds
            RasDefId = AllId
            RasDefPtr = TrnAct.GetObject(RasDefId, BrxDat.OpenMode.ForWrite)
            RasDefPtr.Unload(False)
        Next
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Unloads only the selected image definition; its node stays in the tree.
    ''' </summary>
    Private Sub ImgUni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImgUni.Click

        Dim RasDefId As BrxDat.ObjectId
        Dim RasDefPtr As BrxDat.RasterImageDef
        RasDefId = TreVue.SelectedNode.Tag
        RasDefPtr = TrnAct.GetObject(RasDefId, BrxDat.OpenMode.ForWrite)
        RasDefPtr.Unload(False)
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Uses the same repeated purge as blocks: each pass gets only the layers the previous pass
    ''' left, and the loop stops when none remain or the count stops falling.
    ''' </summary>
    Private Sub LayDea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayDea.Click

        Dim OldIds As BrxDat.ObjectIdCollection = TreeObjectIds(LayTop)

        If OldIds.Count > 0 Then
            Dim Repeat As Boolean
            Repeat = False
            Dim PreCnt As Integer
            PreCnt = OldIds.Count
            Do
                Dim PurIds As BrxDat.ObjectIdCollection = LayerPurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(LayTop, PurIds)
                If PurIds.Count = 0 Then
                    PreCnt = 0
                    Repeat = True
                ElseIf PurIds.Count = PreCnt Then
                    PreCnt = PurIds.Count
                    Repeat = True
                Else
                    PreCnt = PurIds.Count
                    OldIds = PurIds
                End If
            Loop Until Repeat
        End If
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Tries to delete the selected layer alone; if the purge returns its id, the layer is still
    ''' present and the node is kept.
    ''' </summary>
    Private Sub LayDei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayDei.Click

        Dim OldIds As New BrxDat.ObjectIdCollection
        Dim CurId As BrxDat.ObjectId
        CurId = TreVue.SelectedNode.Tag
        OldIds.Add(CurId)

        Dim PurIds As BrxDat.ObjectIdCollection
        PurIds = LayerPurge(DatBas, TrnAct, OldIds, PurLvl.SelectedIndex + 1)
        If Not PurIds.Contains(CurId) Then
            TreVue.Nodes.Remove(TreVue.SelectedNode)
            PrcGrd_ShowRecord(Nothing, Nothing)
        Else
            MsgBox("Can't Delete Layer", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    ''' <summary>
    ''' Closes the transaction before saving settings. Settings are saved only when the
    ''' form closes with OK.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Any changes must be committed before this point, because disposing an uncommitted
        ' transaction aborts it.
        TrnAct.Dispose()
        ' The database reference is dropped once the transaction is gone, so no handler on this
        ' form can reach it after closing.
        DatBas = Nothing
        If DialogResult = Windows.Forms.DialogResult.OK Then
            ' Stores the zero-based list index rather than the level, together with the left panel
            ' width, under the key ObjKey.
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PurLvl", PurLvl.SelectedIndex)
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        End If

    End Sub

End Class
