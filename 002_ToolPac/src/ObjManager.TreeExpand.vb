' Fills a category node of the object tree lazily, the first time it is expanded. An unfilled node
' is recognised by a first child whose text is "."; that child is removed and the node's Name
' picks which table, dictionary or xref graph of DatBas to read through the transaction TrnAct.
' Names and ObjectIds are gathered into a SortedDictionary so the children come out in
' alphabetical order. Each child is keyed by the object's handle and keeps its ObjectId in Tag.
' Some children are drawn in DisCol, depending on PurLvl, DicInv, LtpInv, MatInv or fixed names.
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Crea l'albero degli oggetti al primo accesso
    ''' </summary>
    Private Sub TreVue_AfterExpand(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreVue.AfterExpand
        ' The event's node wins over the selected node; the selected node is used only when e is
        ' Nothing, and it must not be Nothing then.
        Dim TreNod As TreeNode
        TreNod = TreVue.SelectedNode
        If e IsNot Nothing Then TreNod = e.Node
        ' Once the "." placeholder is removed, later expansions find a real child first and skip
        ' this block, so each category is read once per placeholder.
        If TreNod.GetNodeCount(False) > 0 Then
            If TreNod.FirstNode.Text = "." Then
                TreNod.FirstNode.Remove()
                Dim TreVal As TreeNode = Nothing
                ' SortedDictionary.Add throws on a duplicate key, so each case below relies on the
                ' names it collects being unique within its own source.
                Dim MapOrd As New SortedDictionary(Of String, ObjectId)
                ' A Name with no matching case still loses its placeholder and ends up with no
                ' children.
                Select Case TreNod.Name
                    Case "AppTop"
                        Dim RggTab As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead)
                        For Each RggITr As ObjectId In RggTab
                            ' Ids that are not valid are skipped before being opened.
                            If RggITr.IsValid Then
                                Dim RggRec As RegAppTableRecord = TrnAct.GetObject(RggITr, OpenMode.ForRead)
                                If Not RggRec.IsDependent Then MapOrd.Add(RggRec.Name, RggITr)
                            End If
                        Next RggITr
                    Case "BlkTop"
                        Dim BlkTab As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
                        For Each BlkITr As ObjectId In BlkTab
                            Dim BlkRec As BlockTableRecord = TrnAct.GetObject(BlkITr, OpenMode.ForRead)
                            ' Layout blocks, dependent and external reference blocks, and names
                            ' starting with "*" are left out. Only named, user-visible blocks
                            ' remain.
                            If Not BlkRec.IsLayout AndAlso
                               (Not BlkRec.IsDependent And
                               Not BlkRec.IsFromExternalReference) AndAlso
                               Not BlkRec.Name.StartsWith("*") Then MapOrd.Add(BlkRec.Name, BlkITr)
                        Next BlkITr
                    Case "DicTop"
                        Dim NamDizObj As DBDictionary = TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForRead)
                        For Each DizItm As Collections.DictionaryEntry In NamDizObj
                            ' Every entry of the named objects dictionary is listed unfiltered,
                            ' keyed by its dictionary key.
                            MapOrd.Add(DizItm.Key, DizItm.Value)
                        Next DizItm
                    Case "DimTop"
                        Dim AutDimTab As DimStyleTable = DatBas.DimStyleTableId.GetObject(OpenMode.ForRead)
                        For Each DimItm As ObjectId In AutDimTab
                            Dim DimRec As DimStyleTableRecord = TrnAct.GetObject(DimItm, OpenMode.ForRead)
                            If Not DimRec.IsDependent Then MapOrd.Add(DimRec.Name, DimItm)
                        Next DimItm
                    Case "GrpTop"
                        Dim GrpDiz As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead)
                        For Each GrpItr As Collections.DictionaryEntry In GrpDiz
                            Dim GrpOgg As Group = TrnAct.GetObject(GrpItr.Value, OpenMode.ForRead)
                            ' The key is the group's Name property rather than the dictionary key.
                            MapOrd.Add(GrpOgg.Name, GrpOgg.ObjectId)
                        Next GrpItr
                    Case "ImgTop"
                        Dim ImgDizId = RasterImageDef.GetImageDictionary(DatBas)
                        ' A drawing without an image dictionary yields a null id, and the category
                        ' stays empty.
                        If Not ImgDizId.IsNull Then
                            Dim ImgDizObj As DBDictionary = TrnAct.GetObject(ImgDizId, OpenMode.ForRead)
                            If ImgDizObj.Count > 0 Then
                                For Each ImgDefItm As DictionaryEntry In ImgDizObj
                                    MapOrd.Add(ImgDefItm.Key.ToString, ImgDefItm.Value)
                                Next ImgDefItm
                            End If
                        End If
                    Case "LayTop"
                        Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
                        For Each LayItr As ObjectId In LayTab
                            Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayItr, OpenMode.ForRead)
                            If Not LayRec.IsDependent Then MapOrd.Add(LayRec.Name, LayItr)
                        Next LayItr
                    Case "LtpTop"
                        Dim LtpTab As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
                        For Each LtpItr As ObjectId In LtpTab
                            Dim LtpRec As LinetypeTableRecord = TrnAct.GetObject(LtpItr, OpenMode.ForRead)
                            If Not LtpRec.IsDependent Then MapOrd.Add(LtpRec.Name, LtpItr)
                        Next LtpItr
                    Case "LyoTop"
                        Dim LyoDiz As DBDictionary = TrnAct.GetObject(DatBas.LayoutDictionaryId, OpenMode.ForRead)
                        For Each LyoItr As Collections.DictionaryEntry In LyoDiz
                            Dim LyoOgg As Layout = TrnAct.GetObject(LyoItr.Value, OpenMode.ForRead)
                            ' LayoutName is used as the key, so the tab name shown is independent
                            ' of the dictionary entry name.
                            MapOrd.Add(LyoOgg.LayoutName, LyoOgg.ObjectId)
                        Next LyoItr
                    Case "MatTop"
                        Dim MatDiz As DBDictionary = TrnAct.GetObject(DatBas.MaterialDictionaryId, OpenMode.ForRead)
                        For Each MatItr As Collections.DictionaryEntry In MatDiz
                            Dim MatOgg As Material = TrnAct.GetObject(MatItr.Value, OpenMode.ForRead)
                            MapOrd.Add(MatOgg.Name, MatOgg.ObjectId)
                        Next MatItr
                    Case "StyTop"
                        Dim StyTab As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
                        For Each StyItr As ObjectId In StyTab
                            Dim StyRec As TextStyleTableRecord = TrnAct.GetObject(StyItr, OpenMode.ForRead)
                            If Not StyRec.IsDependent Then
                                ' Text styles that are shape files are excluded along with
                                ' dependent ones.
                                If Not StyRec.IsShapeFile Then
                                    MapOrd.Add(StyRec.Name, StyItr)
                                End If
                            End If
                        Next StyItr
                    Case "TblTop"
                        Dim TblDiz As DBDictionary = TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead)
                        For Each TblItr As Collections.DictionaryEntry In TblDiz
                            Dim TblOgg As TableStyle = TrnAct.GetObject(TblItr.Value, OpenMode.ForRead)
                            MapOrd.Add(TblOgg.Name, TblOgg.ObjectId)
                        Next TblItr
                    Case "UcsTop"
                        Dim UcsTab As UcsTable = DatBas.UcsTableId.GetObject(OpenMode.ForRead)
                        For Each UcsItr As ObjectId In UcsTab
                            Dim UcsRec As UcsTableRecord = TrnAct.GetObject(UcsItr, OpenMode.ForRead)
                            MapOrd.Add(UcsRec.Name, UcsItr)
                        Next UcsItr
                    Case "VueTop"
                        Dim VueTab As ViewTable = DatBas.ViewTableId.GetObject(OpenMode.ForRead)
                        For Each VueItr As ObjectId In VueTab
                            Dim VueRec As ViewTableRecord = TrnAct.GetObject(VueItr, OpenMode.ForRead)
                            MapOrd.Add(VueRec.Name, VueItr)
                        Next VueItr
                    Case "XrfTop"
                        Dim TheXrfGrf As XrefGraph = DatBas.GetHostDwgXrefGraph(True)
                        ' Index 0 of the xref graph is the host drawing, so the loop starts at 1.
                        ' For example, a host referencing A, where A references B, gives NumNodes
                        ' = 3. The loop visits 1 and 2 and adds only A, because B is nested.
                        For I As Integer = 1 To TheXrfGrf.NumNodes - 1
                            Dim XrfNode As XrefGraphNode = TheXrfGrf.GetXrefNode(I)
                            If Not XrfNode.IsNested Then
                                Dim XrfBtrId As ObjectId = XrfNode.BlockTableRecordId
                                Dim XrfBtr As BlockTableRecord = TrnAct.GetObject(XrfBtrId, OpenMode.ForRead)
                                MapOrd.Add(XrfBtr.Name, XrfBtrId)
                            End If
                        Next I
                    Case Else
                End Select
                ' For example, "LayTop" becomes "LayItm". The same string serves as both image key
                ' and selected image key, so the tree's image list must hold a key for each
                ' "...Itm" name.
                Dim ItmNam As String = TreNod.Name.Replace("Top", "Itm")
                For Each Coppia As KeyValuePair(Of String, ObjectId) In MapOrd
                    ' The handle string becomes the node key, so a child can be found by handle in
                    ' the Nodes collection.
                    TreVal = TreNod.Nodes.Add(Coppia.Value.Handle.ToString, Coppia.Key, ItmNam, ItmNam)
                    ' The ObjectId kept in Tag lets later code reopen the object without looking
                    ' up its name again.
                    TreVal.Tag = Coppia.Value
                    Select Case ItmNam
                        Case "DicItm"
                            ' Dictionary prefixes from DicInv are greyed only when PurLvl's index
                            ' is 0 or 1. Exit For stops at the first matching prefix.
                            If PurLvl.SelectedIndex < 2 Then
                                For Each NomDiz As String In DicInv
                                    If Coppia.Key.StartsWith(NomDiz) Then
                                        TreVal.ForeColor = DisCol
                                        Exit For
                                    End If
                                Next NomDiz
                            End If
                        Case "DimItm", "StyItm", "TblItm"
                            ' The "Standard" dimension, text and table styles are always greyed.
                            If Coppia.Key = "Standard" Then TreVal.ForeColor = DisCol
                        Case "LayItm"
                            ' Layer "0" is greyed.
                            If Coppia.Key = "0" Then TreVal.ForeColor = DisCol
                        Case "LtpItm"
                            ' Linetypes named in LtpInv are greyed.
                            If LtpInv.Contains(Coppia.Key) Then TreVal.ForeColor = DisCol
                        Case "LyoItm"
                            ' The "Model" layout is greyed, while paper space layouts keep the
                            ' default colour.
                            If Coppia.Key = "Model" Then TreVal.ForeColor = DisCol
                        Case "MatItm"
                            ' Materials named in MatInv are greyed.
                            If MatInv.Contains(Coppia.Key) Then TreVal.ForeColor = DisCol
                        Case Else
                    End Select
                Next Coppia
            End If
        End If
    End Sub

End Class
