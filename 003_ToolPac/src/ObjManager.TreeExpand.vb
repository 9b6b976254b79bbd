' Builds a lineweight name-to-value table, routes the process grid's export buttons to a shared
' grid helper, and fills tree category nodes with drawing objects the first time each is expanded.
' On expansion, a category node still holding a "." placeholder child loses it, and the matching
' symbol table, dictionary or xref graph is read through TrnAct and DatBas into a name-sorted map.
' One child node is then added per entry, keyed by the object's handle and tagged with its
' ObjectId. Some entries get the DisCol fore color, based on fixed names or on the DicInv, LtpInv
' and MatInv lists. TrnAct and DatBas must already be usable when a node expands.
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class ObjManager
 Inherits System.Windows.Forms.Form
#Region "Structures"
 'TreeView Nodes
 'Objects
 'Controls
#End Region
#Region "Methods"

 'WeightDictionary:private function to initialize the contents of the
 '   LineWeightTable Dictionary, which is used to translate lineweight values
 '   from numeric to text values. It returns a Dictionary object.
 Private Function WeightDictionary() As Dictionary(Of String, Integer)
  ' Lookup runs from name to number; each LineWeight value equals the digits in its name
  ' (LineWeight025 gives 25), while the three special entries are negative. Dictionary.Add throws
  ' on a repeated key, so every name here must be distinct.
  Dim MyDic As New Dictionary(Of String, Integer) 'declare a dictionary
  With MyDic                       'bind to the dictionary...
   'add lineweight fields
   .Add("ByBlock", -2) : .Add("ByLayer", -1) : .Add("ByLineWeightDefault", -3)
   .Add("LineWeight000", 0) : .Add("LineWeight005", 5) : .Add("LineWeight009", 9)
   .Add("LineWeight013", 13) : .Add("LineWeight015", 15) : .Add("LineWeight018", 18)
   .Add("LineWeight020", 20) : .Add("LineWeight025", 25) : .Add("LineWeight030", 30)
   .Add("LineWeight035", 35) : .Add("LineWeight040", 40) : .Add("LineWeight050", 50)
   .Add("LineWeight053", 53) : .Add("LineWeight060", 60) : .Add("LineWeight070", 70)
   .Add("LineWeight080", 80) : .Add("LineWeight090", 90) : .Add("LineWeight100", 100)
   .Add("LineWeight106", 106) : .Add("LineWeight120", 120) : .Add("LineWeight140", 140)
   .Add("LineWeight158", 158) : .Add("LineWeight200", 200) : .Add("LineWeight211", 211)
  End With                         'we don't want to destroy the MyDic object here,
  ' A new dictionary is built on every call, so a caller may change its copy without affecting
  ' later calls.
  Return MyDic                     'because we still need to return the contents
 End Function

 ''' <summary>
 ''' Each handler below passes the PrcGrd grid to one SupExtDataGrid routine, so whatever the grid
 ''' currently holds is what gets copied or sent out.
 ''' </summary>
 Private Sub PrcCpy_Click(ByVal sender As Object, ByVal e As EventArgs) _
  Handles PrcCpy.Click
  SupExtDataGrid.Copy(PrcGrd)
 End Sub
 Private Sub PrcExl_Click(ByVal sender As Object, ByVal e As EventArgs) _
  Handles PrcExl.Click
  SupExtDataGrid.SendToExcel(PrcGrd, False)
 End Sub
 Private Sub PrcExp_Click(ByVal sender As Object, ByVal e As EventArgs) _
  Handles PrcExp.Click
  SupExtDataGrid.SendToFile(PrcGrd)
 End Sub
 Private Sub PrcPrt_Click(ByVal sender As Object, ByVal e As EventArgs) _
  Handles PrcPrt.Click
  SupExtDataGrid.SendToBrowser(PrcGrd)
 End Sub
 Private Sub PrcTbl_Click(ByVal sender As Object, ByVal e As EventArgs) _
  Handles PrcTbl.Click
  SupExtDataGrid.SendToTable(PrcGrd)
 End Sub
 Private Sub PrcWrd_Click(ByVal sender As Object, ByVal e As EventArgs) _
  Handles PrcWrd.Click
  SupExtDataGrid.SendToWord(PrcGrd, False)
 End Sub

 'AfterExpand:at expansion, when first item is a period (placeholder), replace contents of node
 Private Sub TreVue_AfterExpand(ByVal sender As Object, _
  ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreVue.AfterExpand
  ' SelectedNode is only a fallback for when the handler is called directly with e set to Nothing.
  Dim SelNod As TreeNode = TreVue.SelectedNode 'assign selected node
  If e IsNot Nothing Then SelNod = e.Node      'reset to event node, if applicable
  ' Only a node whose first child is the "." placeholder gets filled; removing the placeholder
  ' means later expansions skip the rebuild.
  If SelNod.GetNodeCount(False) > 0 Then       'if node has any children...
   If SelNod.FirstNode.Text = "." Then         'and if first child is a period...
    SelNod.FirstNode.Remove()                  'remove the place holder
    Dim ItmTyp As String                       'and replace node with useable children
    ' The sorted map orders the new children by name using the default string comparer, and its
    ' Add throws if two entries share a name.
    Dim ObjSid As SortedDictionary(Of String, ObjectId) = _
     New SortedDictionary(Of String, ObjectId)
    Dim NewNod As TreeNode = Nothing
    ' A node name matching no case leaves the map empty, so the node ends up with no children once
    ' the placeholder is gone.
    Select Case SelNod.Name
     Case "AppTop"
      Dim CurTbl As RegAppTable = _
       TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead)
      For Each TblRcd As ObjectId In CurTbl
       ' Of the symbol table loops, only registered applications check IsValid before opening each
       ' id.
       If TblRcd.IsValid Then
        Dim CurRcd As RegAppTableRecord = TrnAct.GetObject(TblRcd, OpenMode.ForRead)
        If Not CurRcd.IsDependent Then ObjSid.Add(CurRcd.Name, TblRcd)
       End If
      Next
     Case "BlkTop"
      Dim CurTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead, False)
      For Each TblRcd As ObjectId In CurTbl
       Dim CurRcd As BlockTableRecord = TrnAct.GetObject(TblRcd, OpenMode.ForRead)
       ' Layout blocks, dependent or xref-derived blocks and names starting with "*" are all left
       ' out, so only ordinary named blocks appear.
       If Not CurRcd.IsLayout AndAlso (Not CurRcd.IsDependent And
        Not CurRcd.IsFromExternalReference) AndAlso Not CurRcd.Name.StartsWith("*") _
        Then ObjSid.Add(CurRcd.Name, TblRcd)
      Next
     Case "DicTop"
      Dim CurDic As DBDictionary = _
       TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForRead)
      ' Every named-object dictionary entry is listed as is, keyed by its dictionary key.
      For Each Itm As DictionaryEntry In CurDic
       ObjSid.Add(CStr(Itm.Key), CType(Itm.Value, ObjectId))
      Next
     Case "DimTop"
      Dim CurTbl As DimStyleTable = DatBas.DimStyleTableId.GetObject(OpenMode.ForRead, False)
      For Each TblRcd As ObjectId In CurTbl
       Dim CurRcd As DimStyleTableRecord = TrnAct.GetObject(TblRcd, OpenMode.ForRead)
       If Not CurRcd.IsDependent Then ObjSid.Add(CurRcd.Name, TblRcd)
      Next
     Case "GrpTop"
      Dim CurDic As DBDictionary = _
       TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead)
      For Each Tem As DictionaryEntry In CurDic
       ' Groups, layouts, materials and table styles are listed under the name read from the
       ' opened object, not under the dictionary key.
       Dim CurGrp As Group = TrnAct.GetObject(Tem.Value, OpenMode.ForRead)
       ObjSid.Add(CurGrp.Name, CurGrp.ObjectId)
      Next
     Case "ImgTop"
      Dim CurSid As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
      ' A drawing may have no image dictionary; the IsNull check avoids opening a null id.
      If Not CurSid.IsNull Then                            'if an image dictionary is identified...
       Dim CurDic As DBDictionary = _
        TrnAct.GetObject(CurSid, OpenMode.ForRead)         'open image dictionary...
       If CurDic.Count > 0 Then
        For Each itm As DictionaryEntry In CurDic        'loop through all dictionary items...
         ObjSid.Add(itm.Key.ToString, itm.Value)   'add each item to SortedDictionary...
        Next
       End If
      End If
     Case "LayTop"
      Dim CurTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
      For Each TblRcd As ObjectId In CurTbl
       Dim CurRcd As LayerTableRecord = TrnAct.GetObject(TblRcd, OpenMode.ForRead)
       If Not CurRcd.IsDependent Then ObjSid.Add(CurRcd.Name, TblRcd)
      Next
     Case "LtpTop"
      Dim CurTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead, False)
      For Each TblRcd As ObjectId In CurTbl
       Dim CurRcd As LinetypeTableRecord = TrnAct.GetObject(TblRcd, OpenMode.ForRead)
       If Not CurRcd.IsDependent Then ObjSid.Add(CurRcd.Name, TblRcd)
      Next
     Case "LyoTop"
      Dim CurDic As DBDictionary = _
       TrnAct.GetObject(DatBas.LayoutDictionaryId, OpenMode.ForRead)
      For Each Itm As DictionaryEntry In CurDic
       Dim CurLay As Layout = TrnAct.GetObject(Itm.Value, OpenMode.ForRead)
       ObjSid.Add(CurLay.LayoutName, CurLay.ObjectId)
      Next
     Case "MatTop"
      Dim CurDic As DBDictionary = _
       TrnAct.GetObject(DatBas.MaterialDictionaryId, OpenMode.ForRead)
      For Each Itm As DictionaryEntry In CurDic
       Dim CurMat As Material = TrnAct.GetObject(Itm.Value, OpenMode.ForRead)
       ObjSid.Add(CurMat.Name, CurMat.ObjectId)
      Next
     Case "StyTop"
      Dim CurTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead, False)
      For Each TblRcd As ObjectId In CurTbl
       Dim CurRcd As TextStyleTableRecord = TrnAct.GetObject(TblRcd, OpenMode.ForRead)
       ' Text styles that are shape files are excluded along with dependent ones.
       If Not CurRcd.IsDependent AndAlso Not CurRcd.IsShapeFile Then _
        ObjSid.Add(CurRcd.Name, TblRcd)
      Next
     Case "TblTop"
      Dim CurDic As DBDictionary = _
       TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead)
      For Each Itm As DictionaryEntry In CurDic
       Dim CurTbl As TableStyle = TrnAct.GetObject(Itm.Value, OpenMode.ForRead)
       ObjSid.Add(CurTbl.Name, CurTbl.ObjectId)
      Next
     Case "UcsTop"
      Dim CurTbl As UcsTable = DatBas.UcsTableId.GetObject(OpenMode.ForRead)
      For Each TblRcd As ObjectId In CurTbl
       Dim CurRcd As UcsTableRecord = TrnAct.GetObject(TblRcd, OpenMode.ForRead)
       ObjSid.Add(CurRcd.Name, TblRcd)
      Next
     Case "VueTop"
      Dim CurTbl As ViewTable = DatBas.ViewTableId.GetObject(OpenMode.ForRead)
      For Each TblRcd As ObjectId In CurTbl
       Dim CurRcd As ViewTableRecord = TrnAct.GetObject(TblRcd, OpenMode.ForRead)
       ObjSid.Add(CurRcd.Name, TblRcd)
      Next
     Case "XrfTop"
      Dim CurRef As XrefGraph = DatBas.GetHostDwgXrefGraph(True)
      ' Index 0 is skipped because in the host graph that node is the host drawing itself; nested
      ' xrefs are also skipped, leaving only directly attached ones.
      For ObjNdx As Integer = 1 To CurRef.NumNodes - 1
       Dim CurNod As XrefGraphNode = CurRef.GetXrefNode(ObjNdx)
       If Not CurNod.IsNested Then
        Dim CurSid As ObjectId = CurNod.BlockTableRecordId
        Dim CurBlk As BlockTableRecord = TrnAct.GetObject(CurSid, OpenMode.ForRead)
        ObjSid.Add(CurBlk.Name, CurSid)
       End If
      Next
    End Select
    ' The image key is derived from the parent name, for example "LayTop" becomes "LayItm", and
    ' the same string then picks the coloring rule below.
    ItmTyp = SelNod.Name.Replace("Top", "Itm")
    For Each AppRcd As KeyValuePair(Of String, ObjectId) In ObjSid
     ' Each child is keyed by its object's handle text, shows the name, and keeps its ObjectId in
     ' Tag for later handlers.
     NewNod = SelNod.Nodes.Add(AppRcd.Value.Handle.ToString, _
      AppRcd.Key, ItmTyp, ItmTyp)
     NewNod.Tag = AppRcd.Value
     Select Case ItmTyp
      Case "DicItm"
       ' Dictionary entries are only colored while PurLvl's index is below 2; a name is colored if
       ' it starts with any DicInv prefix, and the loop stops at the first match.
       If PurLvl.SelectedIndex < 2 Then
        For Each ItmNam As String In DicInv
         If AppRcd.Key.StartsWith(ItmNam) Then
          NewNod.ForeColor = DisCol : Exit For
         End If
        Next
       End If
      Case "DimItm", "StyItm", "TblItm"
       ' For dimension, text and table styles only the entry named exactly "Standard" is colored.
       If AppRcd.Key = "Standard" Then NewNod.ForeColor = DisCol
      Case "LayItm"
       If AppRcd.Key = "0" Then NewNod.ForeColor = DisCol
      Case "LtpItm"
       ' Linetype and material names are colored on an exact match in their lists, unlike the
       ' prefix test used for dictionaries.
       If LtpInv.Contains(AppRcd.Key) Then NewNod.ForeColor = DisCol
      Case "LyoItm"
       If AppRcd.Key = "Model" Then NewNod.ForeColor = DisCol
      Case "MatItm"
       If MatInv.Contains(AppRcd.Key) Then NewNod.ForeColor = DisCol
     End Select
    Next
   End If
  End If
 End Sub
#End Region
End Class
