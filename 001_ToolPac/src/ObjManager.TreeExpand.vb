' Fills a branch of the TreVue tree on its first expansion with named objects from the drawing
' database DatBas that belong to that branch's category. The AfterExpand handler looks for a
' placeholder child whose text is ".", removes it, and picks a category from the branch node's
' Name, such as "LayTop". It then reads the matching symbol table, dictionary or xref graph,
' opening records through TrnAct, and gathers name-to-ObjectId pairs. Each pair becomes a child
' node tagged with its ObjectId, and some children get the DisCol fore colour based on fixed names
' or on the DicInv, LtpInv and MatInv lists.
Option Explicit On
Option Infer Off
Option Strict On

Imports Autodesk.AutoCAD
Imports BDB = Teigha.DatabaseServices
Imports BG = Teigha.Geometry
Imports BR = Teigha.Runtime
Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------------------------------------------------------

    '------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub TreVue_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreVue.AfterExpand

        ' Starts from the selected node so the handler can also be called directly with Nothing
        ' for e; when event args are passed, the expanded node replaces it.
        Dim BasNod As TreeNode = TreVue.SelectedNode
        Dim ItmNod As TreeNode
        Dim NodNam As String
        Dim ObjIDs As SortedDictionary(Of String, BDB.ObjectId)
        Dim StrKey As String

        ' If the base node is not specified, assume the current selected node 

        If e IsNot Nothing Then BasNod = e.Node

        ' Load the dictionary with the AutoCAD objects

        If BasNod.GetNodeCount(False) > 0 AndAlso BasNod.FirstNode.Text = "." Then

            ' Remove the dummy node and load the dictionary 

            BasNod.FirstNode.Remove()
            ' The "." placeholder is what makes a branch expandable before it is loaded, and
            ' removing it here means later expansions of the same branch skip all loading.
            ItmNod = Nothing
            ' A SortedDictionary keyed by name lists the children alphabetically with the default
            ' string comparer rather than in table order, and Add raises an exception if the same
            ' name arrives twice.
            ObjIDs = New SortedDictionary(Of String, BDB.ObjectId)

            ' Branch names end in "Top" and choose which database container is read; a name with
            ' no matching case leaves ObjIDs empty, so the branch ends up with no children.
            Select Case BasNod.Name

                Case "AppTop"

                    Dim RegApp As BDB.RegAppTable = DirectCast(TrnAct.GetObject(DatBas.RegAppTableId, BDB.OpenMode.ForRead), BDB.RegAppTable)

                    ' Ids that fail IsValid are skipped, and dependent registered applications are
                    ' left out.
                    For Each AppId As BDB.ObjectId In RegApp

                        ' Make sure that Id is good
                        If AppId.IsValid Then

                            ' Get the ApplicationTableRecord of the appId
                            Dim AppRcd As BDB.RegAppTableRecord = DirectCast(TrnAct.GetObject(AppId, BDB.OpenMode.ForRead), BDB.RegAppTableRecord)

                            If Not AppRcd.IsDependent Then ObjIDs.Add(AppRcd.Name, AppId)

                        End If

                    Next

                Case "BlkTop"

                    Dim BlkTbl As BDB.BlockTable = CType(DatBas.BlockTableId.GetObject(BDB.OpenMode.ForRead, False), BDB.BlockTable)

                    ' Only plain named blocks are kept: layouts, dependent records, xref-based
                    ' records and names starting with "*" are filtered out.
                    For Each BlkId As BDB.ObjectId In BlkTbl

                        ' Open the block table record.
                        Dim BlkRcd As BDB.BlockTableRecord = DirectCast(TrnAct.GetObject(BlkId, BDB.OpenMode.ForRead), BDB.BlockTableRecord)

                        ' Skip any layouts, dependent items, external references and anonymous blocks.
                        If (Not BlkRcd.IsLayout) AndAlso ((Not BlkRcd.IsDependent) And Not BlkRcd.IsFromExternalReference) AndAlso Not BlkRcd.Name.StartsWith("*") Then _
                            ObjIDs.Add(BlkRcd.Name, BlkId)

                    Next

                Case "DicTop"

                    Dim Dictnr As BDB.DBDictionary = DirectCast(TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, BDB.OpenMode.ForRead), BDB.DBDictionary)
                    For Each PtrEnt As DictionaryEntry In Dictnr

                        ' Every entry of the named objects dictionary is listed under its
                        ' dictionary key, with no filtering.
                        ObjIDs.Add(CType(PtrEnt.Key, String), CType(PtrEnt.Value, BDB.ObjectId))

                    Next

                Case "DimTop"

                    Dim DimTbl As BDB.DimStyleTable = CType(DatBas.DimStyleTableId.GetObject(BDB.OpenMode.ForRead, False), BDB.DimStyleTable)

                    For Each DimId As BDB.ObjectId In DimTbl

                        Dim DimRcd As BDB.DimStyleTableRecord = DirectCast(TrnAct.GetObject(DimId, BDB.OpenMode.ForRead), BDB.DimStyleTableRecord)
                        ' Dependent dimension styles are excluded, matching the treatment of the
                        ' other symbol tables.
                        If Not DimRcd.IsDependent Then ObjIDs.Add(DimRcd.Name, DimId)

                    Next

                Case "GrpTop"

                    Dim Groups As BDB.DBDictionary = DirectCast(TrnAct.GetObject(DatBas.GroupDictionaryId, BDB.OpenMode.ForRead), BDB.DBDictionary)
                    For Each delObj As DictionaryEntry In Groups

                        Dim GrpObj As BDB.Group = DirectCast(TrnAct.GetObject(CType(delObj.Value, BDB.ObjectId), BDB.OpenMode.ForRead), BDB.Group)
                        ' Groups are listed by the Group object's own Name, not by the dictionary
                        ' key.
                        ObjIDs.Add(GrpObj.Name, GrpObj.ObjectId)

                    Next

                Case "ImgTop"

                    ' A null id means the drawing has no image dictionary, so the branch stays
                    ' empty.
                    Dim ImgIDs As BDB.ObjectId = BDB.RasterImageDef.GetImageDictionary(DatBas)

                    If Not ImgIDs.IsNull Then

                        Dim ImgDic As BDB.DBDictionary = DirectCast(TrnAct.GetObject(ImgIDs, BDB.OpenMode.ForRead), BDB.DBDictionary)

                        If ImgDic.Count > 0 Then

                            For Each dicEnt As DictionaryEntry In ImgDic
                                ' Image definitions are keyed by their dictionary entry names.
                                ObjIDs.Add(dicEnt.Key.ToString(), CType(dicEnt.Value, BDB.ObjectId))
                            Next

                        End If

                    End If

                Case "LayTop"

                    Dim LayTbl As BDB.LayerTable = CType(DatBas.LayerTableId.GetObject(BDB.OpenMode.ForRead, False), BDB.LayerTable)

                    For Each LayId As BDB.ObjectId In LayTbl

                        Dim LayRcd As BDB.LayerTableRecord = DirectCast(TrnAct.GetObject(LayId, BDB.OpenMode.ForRead), BDB.LayerTableRecord)
                        ' Dependent layers are left out, so only layers defined in this drawing
                        ' appear.
                        If Not LayRcd.IsDependent Then ObjIDs.Add(LayRcd.Name, LayId)

                    Next

                Case "LtpTop"

                    Dim LtpTbl As BDB.LinetypeTable = CType(DatBas.LinetypeTableId.GetObject(BDB.OpenMode.ForRead, False), BDB.LinetypeTable)

                    For Each LtpId As BDB.ObjectId In LtpTbl

                        Dim LtpRcd As BDB.LinetypeTableRecord = DirectCast(TrnAct.GetObject(LtpId, BDB.OpenMode.ForRead), BDB.LinetypeTableRecord)
                        ' Dependent linetypes are skipped in the same way as layers.
                        If Not LtpRcd.IsDependent Then ObjIDs.Add(LtpRcd.Name, LtpId)

                    Next

                Case "LyoTop"

                    Dim Layouts As BDB.DBDictionary = DirectCast(TrnAct.GetObject(DatBas.LayoutDictionaryId, BDB.OpenMode.ForRead), BDB.DBDictionary)
                    For Each delObj As DictionaryEntry In Layouts

                        Dim Layout As BDB.Layout = DirectCast(TrnAct.GetObject(CType(delObj.Value, BDB.ObjectId), BDB.OpenMode.ForRead), BDB.Layout)
                        ' LayoutName is the key, so the model layout appears as "Model", which the
                        ' colouring step below relies on.
                        ObjIDs.Add(Layout.LayoutName, Layout.ObjectId)

                    Next

                Case "MatTop"

                    Dim Materials As BDB.DBDictionary = DirectCast(TrnAct.GetObject(DatBas.MaterialDictionaryId, BDB.OpenMode.ForRead), BDB.DBDictionary)
                    For Each delObj As DictionaryEntry In Materials

                        Dim Material As BDB.Material = DirectCast(TrnAct.GetObject(CType(delObj.Value, BDB.ObjectId), BDB.OpenMode.ForRead), BDB.Material)
                        ' Materials are keyed by the Material object's Name.
                        ObjIDs.Add(Material.Name, Material.ObjectId)

                    Next

                Case "StyTop"

                    Dim StyTbl As BDB.TextStyleTable = CType(DatBas.TextStyleTableId.GetObject(BDB.OpenMode.ForRead, False), BDB.TextStyleTable)

                    For Each TxtId As BDB.ObjectId In StyTbl

                        Dim TxtRcd As BDB.TextStyleTableRecord = DirectCast(TrnAct.GetObject(TxtId, BDB.OpenMode.ForRead), BDB.TextStyleTableRecord)
                        ' Shape-file records in the text style table are excluded along with
                        ' dependent styles.
                        If Not TxtRcd.IsDependent AndAlso Not TxtRcd.IsShapeFile Then ObjIDs.Add(TxtRcd.Name, TxtId)

                    Next

                Case "TblTop"

                    Dim TblTop As BDB.DBDictionary = DirectCast(TrnAct.GetObject(DatBas.TableStyleDictionaryId, BDB.OpenMode.ForRead), BDB.DBDictionary)
                    For Each delObj As DictionaryEntry In TblTop

                        Dim TblStl As BDB.TableStyle = DirectCast(TrnAct.GetObject(CType(delObj.Value, BDB.ObjectId), BDB.OpenMode.ForRead), BDB.TableStyle)
                        ' Table styles are keyed by their TableStyle Name.
                        ObjIDs.Add(TblStl.Name, TblStl.ObjectId)

                    Next

                Case "UcsTop"

                    Dim UcsTbl As BDB.UcsTable = CType(DatBas.UcsTableId.GetObject(BDB.OpenMode.ForRead), BDB.UcsTable)

                    For Each UcsId As BDB.ObjectId In UcsTbl

                        Dim UcsRcd As BDB.UcsTableRecord = DirectCast(TrnAct.GetObject(UcsId, BDB.OpenMode.ForRead), BDB.UcsTableRecord)
                        ' Every UCS record is listed; no dependency filter is applied here.
                        ObjIDs.Add(UcsRcd.Name, UcsId)

                    Next

                Case "VueTop"

                    Dim VueTbl As BDB.ViewTable = CType(DatBas.ViewTableId.GetObject(BDB.OpenMode.ForRead), BDB.ViewTable)

                    For Each VueId As BDB.ObjectId In VueTbl

                        Dim VueRcd As BDB.ViewTableRecord = DirectCast(TrnAct.GetObject(VueId, BDB.OpenMode.ForRead), BDB.ViewTableRecord)
                        ' Every named view is listed, also without a dependency filter.
                        ObjIDs.Add(VueRcd.Name, VueId)

                    Next

                Case "XrfTop"

                    Dim XrfGph As BDB.XrefGraph = DatBas.GetHostDwgXrefGraph(True)

                    ' The loop starts at 1, so node 0 of the graph, the host drawing, is skipped;
                    ' with NumNodes = 4 it visits nodes 1, 2 and 3.
                    For Cnt As Integer = 1 To XrfGph.NumNodes - 1

                        Dim XrfNod As BDB.XrefGraphNode = XrfGph.GetXrefNode(Cnt)

                        ' Get only the 1st level directly attached xrefs
                        If Not XrfNod.IsNested Then

                            ' Only first-level xrefs reach here, and each is listed under the name
                            ' of its block table record.
                            Dim BrtId As BDB.ObjectId = XrfNod.BlockTableRecordId
                            Dim BtRcd As BDB.BlockTableRecord = DirectCast(TrnAct.GetObject(BrtId, BDB.OpenMode.ForRead), BDB.BlockTableRecord)
                            ObjIDs.Add(BtRcd.Name, BrtId)

                        End If

                    Next

            End Select

            ' Builds the item image key from the branch name, for example "LayTop" becomes
            ' "LayItm"; it is used both for the images and for the colouring switch below.
            NodNam = BasNod.Name.Replace("Top", "Itm")

            ' Add the objects to the treenodes accordingly to the item name

            For Each ObjPtr As KeyValuePair(Of String, BDB.ObjectId) In ObjIDs

                ' The node key is the object's handle string and the text is the collected name,
                ' with the same image used for the normal and selected states.
                ItmNod = BasNod.Nodes.Add(ObjPtr.Value.Handle.ToString, ObjPtr.Key, NodNam, NodNam)
                ' Storing the ObjectId in Tag lets other handlers reach the database object
                ' without looking up the name again.
                ItmNod.Tag = ObjPtr.Value

                Select Case NodNam

                    Case "DicItm"

                        ' Dictionary entries are checked against DicInv only when PurLvl's index
                        ' is 0 or 1; at higher indices no dictionary item is recoloured.
                        If PurLvl.SelectedIndex < 2 Then
                            For Each StrKey In DicInv
                                ' Matching is by prefix, so a DicInv entry "ACAD_" would mark
                                ' "ACAD_GROUP" as well as any other key beginning with it.
                                If ObjPtr.Key.StartsWith(StrKey) Then
                                    ItmNod.ForeColor = DisCol
                                    ' The first matching prefix is enough, so the scan stops
                                    ' there.
                                    Exit For
                                End If
                            Next
                        End If

                    Case "DimItm", "StyItm", "TblItm"

                        ' For dimension, text and table styles, only the entry named exactly
                        ' "Standard" gets DisCol, and the comparison is case-sensitive.
                        If ObjPtr.Key = "Standard" Then ItmNod.ForeColor = DisCol

                    Case "LayItm"

                        ' Layer "0" is the one layer name given DisCol.
                        If ObjPtr.Key = "0" Then ItmNod.ForeColor = DisCol

                    Case "LtpItm"

                        ' Linetype names are checked for membership in LtpInv instead of against a
                        ' fixed name.
                        If LtpInv.Contains(ObjPtr.Key) Then ItmNod.ForeColor = DisCol

                    Case "LyoItm"

                        ' Only the "Model" layout is coloured; paper-space layouts keep the
                        ' default colour.
                        If ObjPtr.Key = "Model" Then ItmNod.ForeColor = DisCol

                    Case "MatItm"

                        ' Material names found in MatInv get DisCol; all other materials keep the
                        ' default colour.
                        If MatInv.Contains(ObjPtr.Key) Then ItmNod.ForeColor = DisCol

                End Select

            Next

        End If

    End Sub

End Class
