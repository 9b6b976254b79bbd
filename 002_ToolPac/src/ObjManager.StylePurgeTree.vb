' Purge helpers remove unused materials, raster image definitions and table styles from a Teigha
' database inside a transaction the caller supplies. Each helper returns the ids it did not erase.
' A purge level taken from PurLvl decides how forceful they are. Above level 1, the material and
' table style purges first move referencing entities onto the "ByLayer" material or the "Standard"
' style, and the raster purge stops checking references at all. Tree helpers build id collections
' from child nodes and prune nodes, treating nodes drawn in DisCol as disabled and leaving them
' alone.
Imports TD = Teigha.DatabaseServices
Imports TG = Teigha.Geometry
Imports TDG = Teigha.GraphicsInterface

Imports System.Environment
Imports Teigha.DatabaseServices

Partial Public Class ObjManager
    Inherits Form

    ''' <summary>
    ''' Returns the ids from OidCol that were not erased. Database.Purge trims OidCol in place, so
    ''' the caller's collection ends up holding only the materials that were erased.
    ''' </summary>
    Private Function MaterialPurge(ByVal DatBas As TD.Database, ByVal TrnAct As TD.Transaction,
                                   ByVal OidCol As TD.ObjectIdCollection,
                                   ByVal UseLev As Integer) As TD.ObjectIdCollection

        ' NewCol starts as a copy of OidCol so that removing each erased id leaves exactly the
        ' survivors.
        Dim NewCol As New TD.ObjectIdCollection

        For Each Oid As TD.ObjectId In OidCol
            NewCol.Add(Oid)
        Next

        ' Stays Null when no material is named "ByLayer", so any entity reassigned below then gets
        ' a null material id.
        Dim LayOid As TD.ObjectId = TD.ObjectId.Null

        For Each dicEnt As DictionaryEntry In DirectCast(TrnAct.GetObject(DatBas.MaterialDictionaryId, TD.OpenMode.ForRead), TD.DBDictionary)

            With DirectCast(TrnAct.GetObject(dicEnt.Value, TD.OpenMode.ForRead), TD.Material)

                If .Name = "ByLayer" Then
                    LayOid = .ObjectId
                    Exit For
                End If

            End With

        Next

        ' At levels 2 and above, every entity in every block record that uses a doomed material is
        ' moved onto ByLayer first, so Purge no longer counts those materials as referenced.
        If UseLev > 1 Then

            For Each BlkOid As TD.ObjectId In DirectCast(TrnAct.GetObject(DatBas.BlockTableId,
                                                                          TD.OpenMode.ForRead, False), TD.BlockTable)

                Dim BlkRec As TD.BlockTableRecord =
                    DirectCast(TrnAct.GetObject(BlkOid, TD.OpenMode.ForRead, False, True), TD.BlockTableRecord)

                For Each entOid As TD.ObjectId In BlkRec

                    ' The False, True arguments skip erased objects and still open entities on
                    ' locked layers, so locked geometry is reassigned too.
                    Dim modEnt As TD.Entity =
                        DirectCast(TrnAct.GetObject(entOid, TD.OpenMode.ForRead, False, True), TD.Entity)

                    If OidCol.Contains(modEnt.MaterialId) = True Then

                        ' Entities are scanned read-only and promoted to write only when their
                        ' material actually has to change.
                        modEnt.UpgradeOpen()
                        modEnt.MaterialId = LayOid

                    End If

                Next

            Next

        End If

        ' Purge drops from OidCol every id still referenced. For example, with three materials
        ' requested at level 1 and one still in use, two are erased and NewCol returns the one
        ' that remains.
        DatBas.Purge(OidCol)

        For Each Oid As TD.ObjectId In OidCol

            Dim delMat As TD.Material =
                DirectCast(TrnAct.GetObject(Oid, TD.OpenMode.ForWrite), TD.Material)

            delMat.Erase()
            NewCol.Remove(Oid)

        Next

        Return NewCol

    End Function

    ''' <summary>
    ''' Erases each raster image definition in ImgCol that no RasterImage entity references and
    ''' returns the ids it kept. Unlike the other purges it checks references itself rather than
    ''' calling Purge, so ImgCol is left as passed.
    ''' </summary>
    Private Function RasterPurge(ByVal DatBas As TD.Database, ByVal TrnAct As TD.Transaction,
                                 ByVal ImgCol As TD.ObjectIdCollection,
                                 ByVal UseLev As Integer) As TD.ObjectIdCollection

        Dim NewCol As New TD.ObjectIdCollection

        For Each Oid As TD.ObjectId In ImgCol
            NewCol.Add(Oid)
        Next

        For Each Oid As TD.ObjectId In ImgCol

            ' Each definition is assumed unused until the scan finds an image that points at it.
            Dim IsUnused As Boolean = True

            Dim IdeObj As TD.RasterImageDef = DirectCast(TrnAct.GetObject(Oid, TD.OpenMode.ForWrite, False, True), TD.RasterImageDef)

            ' Only levels 0 and 1 scan for references. At level 2 and above IsUnused stays True,
            ' so every definition in ImgCol is erased even while images still use it.
            If UseLev < 2 Then

                For Each BlkOid As TD.ObjectId In DirectCast(TrnAct.GetObject(DatBas.BlockTableId,
                                                                              TD.OpenMode.ForRead, False), TD.BlockTable)

                    Dim BlkRec As TD.BlockTableRecord =
                        DirectCast(TrnAct.GetObject(BlkOid, TD.OpenMode.ForRead, False, True), TD.BlockTableRecord)

                    For Each EntOid As TD.ObjectId In BlkRec

                        Using DocEnt As TD.Entity =
                            DirectCast(TrnAct.GetObject(EntOid, TD.OpenMode.ForRead, False, True), TD.Entity)

                            If TypeOf (DocEnt) Is TD.RasterImage Then

                                ' A single image anywhere in any block whose ImageDefId matches
                                ' keeps the definition.
                                If DirectCast(EntOid.GetObject(TD.OpenMode.ForRead, False, True), TD.RasterImage _
                                                ).ImageDefId = IdeObj.ObjectId Then
                                    IsUnused = False
                                End If

                            End If

                        End Using

                    Next

                Next

            End If

            If IsUnused = True Then

                IdeObj.Erase()
                NewCol.Remove(Oid)

            End If

        Next

        Return NewCol

    End Function

    ''' <summary>
    ''' Works like MaterialPurge for table styles, with "Standard" as the replacement. In addition,
    ''' the database's current table style is moved off a style that is about to be purged.
    ''' </summary>
    Private Function TableStylePurgeX(ByVal DatBas As TD.Database, ByVal TrnAct As TD.Transaction,
                                      ByVal OidCol As TD.ObjectIdCollection,
                                      ByVal UseLev As Integer) As TD.ObjectIdCollection

        Dim NewCol As TD.ObjectIdCollection = GenOther.OidCollectionCloneX(OidCol)

        Dim TabOid As TD.ObjectId = TD.ObjectId.Null

        For Each dicEnt As DictionaryEntry In DirectCast(TrnAct.GetObject(DatBas.TableStyleDictionaryId, TD.OpenMode.ForRead), TD.DBDictionary)

            With DirectCast(TrnAct.GetObject(dicEnt.Value, TD.OpenMode.ForRead), TD.TableStyle)

                If .Name = "Standard" Then
                    TabOid = .ObjectId
                    Exit For
                End If

            End With

        Next

        ' This check runs at every level, so the current table style setting is never left
        ' pointing at an erased style. TabOid is Null if no "Standard" style exists.
        If OidCol.Contains(DatBas.Tablestyle) = True Then
            DatBas.Tablestyle = TabOid
        End If

        If UseLev > 1 Then

            For Each BlkOid As TD.ObjectId In DirectCast(TrnAct.GetObject(DatBas.BlockTableId,
                                                                          TD.OpenMode.ForRead, False), TD.BlockTable)

                Dim BlkRec As TD.BlockTableRecord =
                    DirectCast(TrnAct.GetObject(BlkOid, TD.OpenMode.ForRead, False, True), TD.BlockTableRecord)

                For Each entOid As TD.ObjectId In BlkRec

                    Dim modEnt As TD.Entity =
                        DirectCast(TrnAct.GetObject(entOid, TD.OpenMode.ForRead, False, True), TD.Entity)

                    ' Matches the exact runtime type name, so a subclass of Table whose type has
                    ' another name is not retargeted.
                    If modEnt.GetType.Name = "Table" Then

                        Dim Tab As TD.Table = DirectCast(modEnt, TD.Table)

                        If OidCol.Contains(Tab.TableStyle) = True Then

                            Tab.UpgradeOpen()
                            Tab.TableStyle = TabOid

                        End If

                    End If

                Next

            Next

        End If

        ' As in MaterialPurge, Purge trims OidCol to the unreferenced styles, and only those are
        ' erased and removed from NewCol.
        DatBas.Purge(OidCol)

        For Each Oid As TD.ObjectId In OidCol

            Dim delTab As TD.TableStyle =
                DirectCast(TrnAct.GetObject(Oid, TD.OpenMode.ForWrite), TD.TableStyle)

            delTab.Erase()
            NewCol.Remove(Oid)

        Next

        Return NewCol

    End Function

    Private Sub PurLvl_SelectedIndexChanged(ByVal sender As System.Object,
                                            ByVal e As System.EventArgs) _
                                            Handles PurLvl.SelectedIndexChanged

        ' IsInit suppresses the confirmation prompt and the recolouring while the form is still
        ' filling in the list.
        If IsInit = True Then
            Exit Sub
        End If

        ' Raising the level above 0 needs confirmation. Declining sets the index back to 0, which
        ' raises this event again at index 0, so the tree is recoloured for level 0 before this
        ' call carries on.
        If PurLvl.SelectedIndex > 0 Then

            Dim SetRes As MsgBoxResult =
                MsgBox("Are you sure you want to increase the purge level?",
                       MsgBoxStyle.YesNo, Me.Text)

            If SetRes <> MsgBoxResult.Yes Then

                PurLvl.SelectedIndex = 0

            End If

        End If

        ' At levels 0 and 1, top dictionary nodes whose text starts with any DicInv prefix are
        ' painted DisCol, which makes the tree helpers skip them. At level 2 and above all nodes
        ' get the tree's normal colour, which re-enables them.
        For Each OldNod As TreeNode In DicTop.Nodes

            If PurLvl.SelectedIndex < 2 Then

                For Each Invalid As String In DicInv

                    If OldNod.Text.StartsWith(Invalid) = True Then
                        OldNod.ForeColor = DisCol
                        Exit For
                    End If

                Next

            Else

                OldNod.ForeColor = DicTop.ForeColor

            End If

        Next

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) _
                             Handles ShoHlp.Click

        ' Opens help for this tool's ObjKey in the active editor.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)

    End Sub

    Private Sub TbrClk_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) _
                             Handles TbrClk.Click

        ' The tip only explains the right-click menus and changes no state.
        MsgBox("Additional functionality is available on right click menus," & vbCrLf &
               "many functions require you to select items before initializing.", MsgBoxStyle.Information, Me.Text)

    End Sub

    ''' <summary>
    ''' Removes children of PrcTop that are enabled and whose id is not in NonPur, keeping disabled
    ''' nodes and the objects that survived a purge. Nodes are gathered first because the Nodes
    ''' collection cannot change while a For Each loop walks it.
    ''' </summary>
    Private Sub TreeDeleteAllBut(ByVal PrcTop As TreeNode, ByVal NonPur As TD.ObjectIdCollection)

        Dim DelNodes As New List(Of TreeNode)

        For Each ChdNod As TreeNode In PrcTop.Nodes

            Dim ChiOid As TD.ObjectId = ChdNod.Tag

            If ChdNod.ForeColor <> DisCol AndAlso Not NonPur.Contains(ChiOid) Then
                DelNodes.Add(ChdNod)
            End If

        Next

        For Each ChdNod As TreeNode In DelNodes
            TreVue.Nodes.Remove(ChdNod)
        Next

    End Sub


    ''' <summary>
    ''' Does the opposite selection to TreeDeleteAllBut: enabled children whose id is in OidCol are
    ''' removed.
    ''' </summary>
    Private Sub TreeDeleteNodes(ByVal PrcTop As TreeNode, ByVal OidCol As TD.ObjectIdCollection)

        Dim DelNodes As New List(Of TreeNode)

        For Each ChdNod As TreeNode In PrcTop.Nodes

            Dim ChiOid As TD.ObjectId = ChdNod.Tag

            If ChdNod.ForeColor <> DisCol AndAlso OidCol.Contains(ChiOid) Then
                DelNodes.Add(ChdNod)
            End If

        Next

        For Each ChdNod As TreeNode In DelNodes
            TreVue.Nodes.Remove(ChdNod)
        Next

    End Sub

    ''' <summary>
    ''' Includes disabled nodes, unlike TreeObjectIds.
    ''' </summary>
    Private Function TreeNodeNames(ByVal PrcTop As TreeNode) As List(Of String)

        Dim NamLst As New List(Of String)

        For Each OldNod As TreeNode In PrcTop.Nodes

            NamLst.Add(OldNod.Text)

        Next

        Return NamLst

    End Function

    ''' <summary>
    ''' Collects the ids of enabled children whose Tag holds a valid ObjectId, giving the set a
    ''' purge is allowed to act on.
    ''' </summary>
    Private Function TreeObjectIds(ByVal PrcTop As TreeNode) As TD.ObjectIdCollection

        Dim OidCol As New TD.ObjectIdCollection

        For Each OldNod As TreeNode In PrcTop.Nodes

            Dim TmpOid As TD.ObjectId = OldNod.Tag

            If TmpOid.IsValid = True AndAlso OldNod.ForeColor <> DisCol Then
                OidCol.Add(TmpOid)
            End If

        Next

        Return OidCol

    End Function

    ''' <summary>
    ''' Maps lineweight names to their integer values in hundredths of a millimetre, plus the
    ''' negative specials ByBlock -2, ByLayer -1 and default -3. For example, "LineWeight025" gives
    ''' 25, which is 0.25 mm. A new dictionary is built on each call.
    ''' </summary>
    Private Function WeightDictionary() As Dictionary(Of String, Integer)

        Dim WgtDic As New Dictionary(Of String, Integer) _
            From {{"ByBlock", -2}, {"ByLayer", -1}, {"ByLineWeightDefault", -3}, {"LineWeight000", 0},
                  {"LineWeight005", 5}, {"LineWeight009", 9}, {"LineWeight013", 13}, {"LineWeight015", 15},
                  {"LineWeight018", 18}, {"LineWeight020", 20}, {"LineWeight025", 25}, {"LineWeight030", 30},
                  {"LineWeight035", 35}, {"LineWeight040", 40}, {"LineWeight050", 50}, {"LineWeight053", 53},
                  {"LineWeight060", 60}, {"LineWeight070", 70}, {"LineWeight080", 80}, {"LineWeight090", 90},
                  {"LineWeight100", 100}, {"LineWeight106", 106}, {"LineWeight120", 120}, {"LineWeight140", 140},
                  {"LineWeight158", 158}, {"LineWeight200", 200}, {"LineWeight211", 211}}

        Return WgtDic

    End Function

    ''' <summary>
    ''' Each of the grid handlers below passes PrcGrd as it stands to one SupExtDataGrid routine, so
    ''' the results grid is the single source for copy, file, print, table, Excel and Word output.
    ''' </summary>
    Private Sub PrcCpy_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) _
                             Handles PrcCpy.Click

        SupExtDataGrid.Copy(PrcGrd)

    End Sub

    Private Sub PrcExl_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) _
                             Handles PrcExl.Click

        SupExtDataGrid.SendToExcel(PrcGrd, False)

    End Sub

    Private Sub PrcExp_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) _
                             Handles PrcExp.Click

        SupExtDataGrid.SendToFile(PrcGrd)

    End Sub

    Private Sub PrcPrt_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) _
                             Handles PrcPrt.Click

        SupExtDataGrid.SendToBrowser(PrcGrd)

    End Sub

    Private Sub PrcTbl_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) _
                             Handles PrcTbl.Click

        SupExtDataGrid.SendToTable(PrcGrd)

    End Sub

    Private Sub PrcWrd_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) _
                             Handles PrcWrd.Click

        SupExtDataGrid.SendToWord(PrcGrd, False)

    End Sub

End Class
