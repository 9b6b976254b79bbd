Imports Autodesk.AutoCAD.DatabaseServices
Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    Dim DicInv As List(Of String)                                   'List of non purgeable but non selectable elements.

    ''' <summary>
    ''' Erases the selected raster image definitions and returns the ids that were not erased.
    ''' </summary>
    Private Function RasterPurge(ByVal DatBas As Database,
                                 ByVal TrnAct As Transaction,
                                 ByVal ImgCol As ObjectIdCollection,
                                 ByVal UseLev As Integer) As ObjectIdCollection
        'Purge raster image
        '===================
        Dim OidCol As New ObjectIdCollection                            'Collection of ids

        ' The result starts with every selected id and loses each one that gets erased, so the
        ' caller gets back the definitions that survived. For example, 3 selected with 1 still
        ' shown leaves 1.
        For Each ObjOid1 As ObjectId In ImgCol                          'Voor alle geselecteerde items
            OidCol.Add(ObjOid1)
        Next
        For Each ObjOid1 As ObjectId In ImgCol                          'Voor alle geselecteerde items
            Dim FlgRem As Boolean = True
            Dim RstDef As RasterImageDef
            ' Opened for write even on a locked layer, since Erase needs write access.
            RstDef = DirectCast(TrnAct.GetObject(ObjOid1, OpenMode.ForWrite, False, True), RasterImageDef)
            ' At level 2 and above the reference scan is skipped, and every selected definition is
            ' erased even when an image still shows it.
            If UseLev < 2 Then                                          'If necessary,
                Dim BlkTbl As BlockTable = DirectCast(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)
                                                                        'Open block table for read
                For Each ObjOid As ObjectId In BlkTbl                   'Loop through block table
                    Dim BlkTbr As BlockTableRecord = DirectCast(TrnAct.GetObject(ObjOid, OpenMode.ForRead, False, True), BlockTableRecord)
                                                                        'Open block table record for read
                    For Each ObjId2 As ObjectId In BlkTbr               'Loop through entities in block
                        Using ObjEnt As Entity = DirectCast(TrnAct.GetObject(ObjId2, OpenMode.ForRead, False, True), Entity)
                            'Open entity for read
                            If TypeOf ObjEnt Is RasterImage Then
                                Dim RstImg As RasterImage = DirectCast(ObjId2.GetObject(OpenMode.ForRead, False, True), RasterImage)
                                ' One matching image in any block is enough to keep the
                                ' definition.
                                If RstImg.ImageDefId = RstDef.ObjectId Then
                                    FlgRem = False
                                End If
                            End If
                        End Using
                    Next
                Next
            End If
            If FlgRem Then                                              'If necessary,
                RstDef.Erase()                                          'Remove element.
                OidCol.Remove(ObjOid1)
            End If
        Next
        Return OidCol
    End Function

    ''' <summary>
    ''' Erases the selected table styles that Purge allows and returns the ids that were not erased.
    ''' </summary>
    Private Function TableStylePurgeX(ByVal DatBas As Database,
                                      ByVal TrnAct As Transaction,
                                      ByVal OidCol As ObjectIdCollection,
                                      ByVal UseLev As Integer) As ObjectIdCollection
        ' The result starts as a copy because Purge changes OidCol in place. Ids leave the copy
        ' only when erased, so the caller gets back the styles that were kept.
        TableStylePurgeX = GenOther.OidCollectionCloneX(OidCol)

        ' Stays Null when no style is named Standard, and then the reassignments below set Null.
        Dim StdId As ObjectId = ObjectId.Null
'       BVn "Standard" staat OidStd op nul
        Dim TabDic As DBDictionary = DirectCast(TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead), DBDictionary)
        For Each DicEnt As DictionaryEntry In TabDic              'Looping through the objects in the dictionary
            Dim TabStl As TableStyle = DirectCast(TrnAct.GetObject(DicEnt.Value, OpenMode.ForRead), TableStyle)          'Make all elements if the right type
            If TabStl.Name = "Standard" Then
                StdId = TabStl.ObjectId
                Exit For
            End If
        Next

        If OidCol.Contains(DatBas.Tablestyle) Then DatBas.Tablestyle = StdId  'Otherwise deleting Tableystyles used by the Database will not work
'       Doorgaan op "Standard"
        If UseLev > 1 Then
            Dim BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            '                                                                   Open block table
            For Each ObjOid As ObjectId In BlkTbl                               'Loop through it
                Dim BlkTbr As BlockTableRecord = TrnAct.GetObject(ObjOid, OpenMode.ForRead, False, True)
                'Open block table record for read
                For Each ObjId2 As ObjectId In BlkTbr                           'Loop throug block
                    Dim BlkEnt As Entity = TrnAct.GetObject(ObjId2, OpenMode.ForRead, False, True)
                    'Open entity for read
                    If BlkEnt.GetType.Name = "Table" Then       'If entity is a table,
                        Dim BlkTab As Table = CType(BlkEnt, Table)
                        If OidCol.Contains(BlkTab.TableStyle) Then  'Als de tablestyle ter verwijderen ID bevat
                            BlkTab.UpgradeOpen()
                            BlkTab.TableStyle = StdId        'Then replace by Standard
                        End If
                    End If 'If table style
                Next 'Loop through Block Table Record
            Next  'Loop through Block Table
        End If
        ' Database.Purge removes from OidCol every id that is still referenced, so only
        ' unreferenced styles reach the erase loop. At level 0 or 1, a style still used by a table
        ' survives and stays in the result.
        DatBas.Purge(OidCol)                                                    'Purge the objects
        For Each ObjId As ObjectId In OidCol                                    'Loop through it
            Dim DbObj As TableStyle = TrnAct.GetObject(ObjId, OpenMode.ForWrite)
            DbObj.Erase()                                                       'Erase the entry
            TableStylePurgeX.Remove(ObjId)                          'Remove from items to be removed
        Next

    End Function

    Private Sub PurLvl_SelectedIndexChanged(sender As Object, e As EventArgs) _
    Handles PurLvl.SelectedIndexChanged
        'Verander het purge niveau
        '=========================
        If IsInit Then Exit Sub                                         'If necessary, do nothing
        ' Any level above 0 needs confirmation. Setting the index back to 0 raises this event
        ' again, which recolors the nodes for level 0 before this call continues.
        If PurLvl.SelectedIndex > 0 Then                                'If selection is for deletion
            If MsgBox("Are you sure you want to increase the purge level?",
                      MsgBoxStyle.YesNo, Text) <> MsgBoxResult.Yes Then 'Ask confirmation
                PurLvl.SelectedIndex = 0                                'If not accepted, return to initial
            End If
        End If
        For Each DicNod As TreeNode In DicTop.Nodes                     'Loop throug the nodes
            ' Below level 2, a node is disabled when its text starts with any entry of DicInv, and
            ' the first match ends the check. Nodes matching nothing keep their present color. At
            ' level 2 every node takes the top node's color.
            If PurLvl.SelectedIndex < 2 Then                            'If low level purge
                For Each DicTxt As String In DicInv                     'Loop through the elements that can not be deleted
                    If DicNod.Text.StartsWith(DicTxt) Then              'If it can not be deleted,
                        DicNod.ForeColor = DisCol                       'Disable it
                        GoTo SkpLop
                    End If
                Next
            Else                                                        'Otherwise, it can bedeleted
                DicNod.ForeColor = DicTop.ForeColor                     'Enable it
            End If
SkpLop:
        Next
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs)
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrClk_Click(sender As Object, e As EventArgs)
        MsgBox("Additional functionality is available on right click menus," & vbNewLine &
               "many functions require you to select items before initializing.",
               MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Text)
    End Sub

    Private Sub TreeDeleteAllBut(PrcTop As TreeNode, NonPur As ObjectIdCollection)
        Dim PrcNod As New List(Of TreeNode)

        ' Nodes are collected first and removed after the loop, because removing from PrcTop.Nodes
        ' while looping over it would break the enumeration. Each Tag must hold an ObjectId.
        For Each PrcSub As TreeNode In PrcTop.Nodes                     'Loop through them
            Dim ObjOid As ObjectId = DirectCast(PrcSub.Tag, ObjectId)   'Get objectid
            ' Disabled nodes are never removed, and nodes whose id is in NonPur stay; every other
            ' node goes.
            If PrcSub.ForeColor <> DisCol AndAlso
               Not NonPur.Contains(ObjOid) Then                         'If item is puchaseable and has to be purged,
                PrcNod.Add(PrcSub)                                      'Keep in mind to purge it
            End If
        Next
        For Each PrcSub In PrcNod
            TreVue.Nodes.Remove(PrcSub)                                 'Remove from the list purged items
        Next

    End Sub

    Private Sub TreeDeleteNodes(ByVal PrcTop As TreeNode, ByVal OidCol As ObjectIdCollection)
        Dim PrcNod As New List(Of TreeNode)

        For Each PrcSub As TreeNode In PrcTop.Nodes                     'Loop through them
            Dim ObjOid As ObjectId = DirectCast(PrcSub.Tag, ObjectId)   'Get objectid
            ' Only enabled nodes whose id is in OidCol are removed, the reverse selection of
            ' TreeDeleteAllBut.
            If PrcSub.ForeColor <> DisCol AndAlso
               OidCol.Contains(ObjOid) Then                             'If item is puchaseable and has to be purged,
                PrcNod.Add(PrcSub)                                      'Keep in mind to purge it
            End If
        Next
        For Each PrcSub In PrcNod
            TreVue.Nodes.Remove(PrcSub)                                 'Remove from the list purged items
        Next

    End Sub

    ''' <summary>
    ''' Returns the text of each direct child of PrcTop, in tree order.
    ''' </summary>
    Private Function TreeNodeNames(PrcTop As TreeNode) As List(Of String)
        TreeNodeNames = New List(Of String)
        For Each PrcSub As TreeNode In PrcTop.Nodes                     'Loop through all treenodes
            Dim ObjNam As String = PrcSub.Text                          'Get objectname, comment, entity label...
            TreeNodeNames.Add(PrcSub.Text)
        Next
    End Function

    Private Function TreeObjectIds(PrcTop As TreeNode) As ObjectIdCollection
        TreeObjectIds = New ObjectIdCollection
        For Each PrcSub As TreeNode In PrcTop.Nodes                     'Loop through all treenodes
            Dim OidTmp As ObjectId = DirectCast(PrcSub.Tag, ObjectId)
            ' Only valid ids of enabled nodes are returned, so disabled items are never handed on
            ' for purging.
            If OidTmp.IsValid Then
                If PrcSub.ForeColor <> DisCol Then
                    TreeObjectIds.Add(OidTmp)
                End If
            End If
        Next
    End Function

    Private Function WeightDictionary() As Dictionary(Of String, Integer)
        ' VB reads these hex literals as Integer, so ByBlock is -2, ByLayer -1 and
        ' ByLineWeightDefault -3. The others hold the number in their name, for example
        ' LineWeight025 is 25.
        Return New Dictionary(Of String, Integer) From
                {{"ByBlock", &HFFFFFFFE}, {"ByLayer", &HFFFFFFFF},
                 {"ByLineWeightDefault", &HFFFFFFFD}, {"LineWeight000", 0},
                 {"LineWeight005", 5}, {"LineWeight009", 9}, {"LineWeight013", 13},
                 {"LineWeight015", 15}, {"LineWeight018", 18}, {"LineWeight020", 20},
                 {"LineWeight025", 25}, {"LineWeight030", 30}, {"LineWeight035", 35},
                 {"LineWeight040", 40}, {"LineWeight050", 50}, {"LineWeight053", 53},
                 {"LineWeight060", 60}, {"LineWeight070", 70}, {"LineWeight080", 80},
                 {"LineWeight090", 90}, {"LineWeight100", 100}, {"LineWeight106", 106},
                 {"LineWeight120", 120}, {"LineWeight140", 140}, {"LineWeight158", 158},
                 {"LineWeight200", 200}, {"LineWeight211", 211}}
    End Function
    Private Sub PrcCpy_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub PrcExl_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub PrcExp_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.SendToFile(PrcGrd)
    End Sub

    Private Sub PrcPrt_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub PrcTbl_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub

    Private Sub PrcWrd_Click(sender As Object, e As EventArgs)
        Call SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

End Class
