#Region "../DevKit/Namespaces.vb"
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms

#End Region ' ..\DevKit\Namespaces.vb

#Region "ObjManager.vb"

Partial Public Class ObjManager
  Inherits Form

#Region "ObjManager.vb: Variables"
  '  ---------------------------------------------------------------------------------------------
  ' declare the database variable
  '------------------------------------------------------- Declare the transaction variable

  '====================================================================== Toplevel Tree nodes

  ' A String List named DicInv (or LtpInv or MatInv) will contain the names of Dictionaries /
  ' Linetypes / Materials which cannot be removed from the Drawing. When these objects are read,
  ' their name will be added to this list.
  ' Since the list will contain only a few objects, a List structure is expected to be actually
  ' faster than a Dictionary, where you search Key by their hash value
  ''' <summary>
  ''' LtpInv and MatInv are matched by exact name, DicInv by prefix. Each list must exist before its
  ''' branch is expanded.
  ''' </summary>
  Dim LtpInv As List(Of String)
  Dim MatInv As List(Of String)
#End Region ' ObjManager.vb: Variables

#Region "Form"

#End Region ' Form

#Region "Menu Functions"
  Private Sub TreVue_AfterExpand(sender As Object, e As TreeViewEventArgs)

    ' When e is Nothing, the selected node is expanded instead, so a node must be selected in that
    ' case.
    Dim ExpNod As TreeNode = TreVue.SelectedNode
    If e IsNot Nothing Then ExpNod = e.Node

    ' Unloaded branches hold a single "." placeholder child. Once it is removed below, a later
    ' expand finds real children or none and returns here, so entries are never read twice.
    If ExpNod.GetNodeCount(False) = 0 OrElse ExpNod.FirstNode.Text <> "." Then Exit Sub
    ExpNod.FirstNode.Remove ' Delete the "dummy" child
    Dim FstNod As TreeNode = Nothing

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Check what must be expanded
    Dim ObjLst As New SortedDictionary(Of String, ObjectId) ' *Mod 19.0.3.1* declare the sorted dictionary
    Dim LstTyp As String

    ' Every case reads through TrnAct, which must be an open transaction on DatBas; objects are
    ' only opened for read. A node whose Name is not one of the listed "XxxTop" strings adds
    ' nothing.
    Select Case ExpNod.Name
      Case "AppTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Application tree if registered apps have been modified
        ' Set a variable for the RegApp Table
        Dim RegAppTbl As RegAppTable = CType(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead), RegAppTable)
        Dim RAppRcd As RegAppTableRecord
        '------------------------------------------- Check every item contained inside the regapp table
        For Each ObjIdn As ObjectId In RegAppTbl
          ' Invalid ids are skipped before opening, so GetObject is not called on them.
          If Not ObjIdn.IsValid Then Continue For
          '--------------- Open the current application for reading, check if dependent
          RAppRcd = CType(TrnAct.GetObject(ObjIdn, OpenMode.ForRead), RegAppTableRecord)
          If RAppRcd.IsDependent Then Continue For
          '--------------- Add a new treeview node of text equal to the current regapp const name
          ObjLst.Add(RAppRcd.Name, ObjIdn)
        Next

      Case "BlkTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Block tree if block definitions have been modified
        ' Set a variable for the Block Table
        Dim BlkTbl As BlockTable = CType(DatBas.BlockTableId.GetObject(OpenMode.ForRead, False), BlockTable)
        Dim BlkRcd As BlockTableRecord
        '------------------------------------------- Check every item contained inside the block table
        For Each ObjIdn As ObjectId In BlkTbl
          ' open the block for reading
          BlkRcd = CType(TrnAct.GetObject(ObjIdn, OpenMode.ForRead), BlockTableRecord)
          '--------------- Activate only for non-dependant blocks, i.e. exclude Grips and Proxies
          If Not BlkRcd.IsLayout AndAlso Not BlkRcd.IsDependent _
            And Not BlkRcd.IsFromExternalReference _
            AndAlso Not BlkRcd.Name.StartsWith("*") Then
            ' Add the name of the block to the treeview
            ObjLst.Add(BlkRcd.Name, ObjIdn)
          End If
        Next

      Case "DicTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Dictionary tree if Dictionary objects have been modified
        Dim Ddic As DBDictionary = CType(TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForRead), DBDictionary)
        For Each DicEnt As DictionaryEntry In Ddic
          '--------------- Add a treeview node for each dictionary entry
          ObjLst.Add(CStr(DicEnt.Key), CType(DicEnt.Value, ObjectId))
        Next

      Case "DimTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Dimension tree if Dimstyles have been modified
        Dim DimSTbl As DimStyleTable = CType(DatBas.DimStyleTableId.GetObject(OpenMode.ForRead, False), DimStyleTable)
        Dim DimSnam As ObjectId
        Dim DimSrcd As DimStyleTableRecord
        '------------------------------------------- Check every item contained inside the dimstyle table
        For Each DimSnam In DimSTbl
          DimSrcd = CType(TrnAct.GetObject(DimSnam, OpenMode.ForRead), DimStyleTableRecord)
          '--------------- Proceed only for non-dependant DimStyles
          If Not DimSrcd.IsDependent Then ObjLst.Add(DimSrcd.Name, DimSnam)
        Next

      Case "GrpTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Group tree if Group objects have been modified
        Dim Ddic As DBDictionary = CType(TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
        Dim Grp As Group
        For Each DrcGrp As DictionaryEntry In Ddic
          '--------------- Add a treeview node for group
          Grp = CType(TrnAct.GetObject(CType(DrcGrp.Value, ObjectId), OpenMode.ForRead), Group)
          ObjLst.Add(Grp.Name, Grp.ObjectId)
        Next

      Case "ImgTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Image tree if a RasterImageDef object has been modified
        Dim ObjIdn As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
        ' These exits leave the branch with no children, so later expands stop at the placeholder
        ' check and the branch stays empty.
        If ObjIdn.IsNull Then Exit Sub
        Dim IDict As DBDictionary = CType(TrnAct.GetObject(ObjIdn, OpenMode.ForRead), DBDictionary)
        If IDict.Count <= 0 Then Exit Sub
        '------------------------------------------- Check every raster image definition contained inside the dictionary
        For Each IDicen As DictionaryEntry In IDict
          ObjLst.Add(IDicen.Key.ToString, CType(IDicen.Value, ObjectId))
        Next

      Case "LayTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Layer tree if validity state of Layer object has changed
        ' Set a variable for the Layer Table
        Dim LayTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead, False), LayerTable)
        Dim LayIdn As ObjectId
        Dim LayRcd As LayerTableRecord
        '------------------------------------------- Check every item contained inside the layer table
        For Each LayIdn In LayTbl
          LayRcd = CType(TrnAct.GetObject(LayIdn, OpenMode.ForRead), LayerTableRecord)
          '--------------- Layer table objects
          If Not LayRcd.IsDependent Then ObjLst.Add(LayRcd.Name, LayIdn)
        Next

      Case "LtpTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Linetype tree if linetype table has been modified
        ' Set a variable for the Linetype Table
        Dim LtpTbl As LinetypeTable = CType(DatBas.LinetypeTableId.GetObject(OpenMode.ForRead, False), LinetypeTable)
        Dim LtpIdn As ObjectId
        Dim LtpRcd As LinetypeTableRecord
        '------------------------------------------- Check every item contained inside the linetype table
        For Each LtpIdn In LtpTbl
          LtpRcd = CType(TrnAct.GetObject(LtpIdn, OpenMode.ForRead), LinetypeTableRecord)
          '--------------- Linetype table objects
          If Not LtpRcd.IsDependent Then ObjLst.Add(LtpRcd.Name, LtpIdn)
        Next

      Case "LyoTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Layout tree if layouts have been modified
        ' The layout dictionary includes "Model", which is grayed further down.
        Dim Ldic As DBDictionary = CType(TrnAct.GetObject(DatBas.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
        Dim Layo As Layout
        For Each DrcLyo As DictionaryEntry In Ldic
          Layo = CType(TrnAct.GetObject(CType(DrcLyo.Value, ObjectId), OpenMode.ForRead), Layout)
          '--------------- Add a treeview node for each layout
          ObjLst.Add(Layo.LayoutName, Layo.ObjectId)
        Next

      Case "MatTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Material tree if materials have been modified
        Dim Mdic As DBDictionary = CType(TrnAct.GetObject(DatBas.MaterialDictionaryId, OpenMode.ForRead), DBDictionary)
        Dim Matn As Material
        For Each DrcMat As DictionaryEntry In Mdic
          Matn = CType(TrnAct.GetObject(CType(DrcMat.Value, ObjectId), OpenMode.ForRead), Material)
          ObjLst.Add(Matn.Name, Matn.ObjectId) ' Add a treeview node for each material
        Next

      Case "StyTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Textstyle tree if styles have been modified
        ' Set a variable for the Text Style Table
        Dim Stbl As TextStyleTable = CType(DatBas.TextStyleTableId.GetObject(OpenMode.ForRead, False), TextStyleTable)
        Dim STitn As ObjectId
        Dim STrcd As TextStyleTableRecord
        '------------------------------------------- Check every item contained inside the textstyle table
        For Each STitn In Stbl
          STrcd = CType(TrnAct.GetObject(STitn, OpenMode.ForRead), TextStyleTableRecord)
          '--------------- Add a treeview node only for Textstyles which are not Shape file Dependents
          If Not STrcd.IsDependent AndAlso Not STrcd.IsShapeFile Then ObjLst.Add(STrcd.Name, STitn)
        Next

      Case "TblTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload Tables tree if tablestyles have been modified
        Dim Tdic As DBDictionary = CType(TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead), DBDictionary)
        Dim Tabn As TableStyle
        For Each DrcTab As DictionaryEntry In Tdic
          Tabn = CType(TrnAct.GetObject(CType(DrcTab.Value, ObjectId), OpenMode.ForRead), TableStyle)
          ObjLst.Add(Tabn.Name, Tabn.ObjectId) ' Add treeview nodes for each Tablestyles
        Next

      Case "UcsTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload ucs tree if Ucs tables have been modified
        ' Set a variable for the UCS Table
        Dim UcsTbl As UcsTable = CType(DatBas.UcsTableId.GetObject(OpenMode.ForRead), UcsTable)
        Dim UcsIdn As ObjectId
        Dim UcsRcd As UcsTableRecord
        '------------------------------------------- Check every item contained inside the UCS table
        For Each UcsIdn In UcsTbl
          UcsRcd = CType(TrnAct.GetObject(UcsIdn, OpenMode.ForRead), UcsTableRecord)
          '--------------- UCS table objects
          ObjLst.Add(UcsRcd.Name, UcsIdn)
        Next

      Case "VueTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload view tree if View tables have been modified
        ' Set a variable for the view Table
        Dim VueTbl As ViewTable = CType(DatBas.ViewTableId.GetObject(OpenMode.ForRead), ViewTable)
        Dim VueIdn As ObjectId
        Dim VueRcd As ViewTableRecord
        '------------------------------------------- Check every item contained inside the view table
        For Each VueIdn In VueTbl
          VueRcd = CType(TrnAct.GetObject(VueIdn, OpenMode.ForRead), ViewTableRecord)
          '--------------- View table objects
          ObjLst.Add(VueRcd.Name, VueIdn)
        Next

      Case "XrfTop" : '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Reload xref tree - if External references have been loaded/unloaded

        ' True includes ghost nodes, so xrefs that are no longer attached can still be listed.
        Dim Hbr As XrefGraph = DatBas.GetHostDwgXrefGraph(True)
        ' Iterate the Xref graph
        For Idx As Integer = 1 To Hbr.NumNodes - 1
          Dim Xbr As XrefGraphNode = Hbr.GetXrefNode(Idx)
          ' Only xrefs attached directly to the host are listed; nested ones are skipped.
          If Xbr.IsNested Then Continue For
          Dim Bli As ObjectId = Xbr.BlockTableRecordId
          Dim Btr As BlockTableRecord = CType(TrnAct.GetObject(Bli, OpenMode.ForRead), BlockTableRecord)
          ' Add the name of the Xref to the treeview
          ObjLst.Add(Btr.Name, Bli)
        Next
    End Select

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Add treenodes, one for each dictionary entry
    LstTyp = ExpNod.Name.Replace("Top", "Itm")
    ' SortedDictionary returns entries ordered by name. Add throws on a repeated name, which would
    ' stop the whole branch.
    For Each LstElt As Generic.KeyValuePair(Of String, ObjectId) In ObjLst
      ' The node key is the object's handle and the text is its name. Both image keys are the
      ' branch name with "Top" replaced by "Itm", e.g. "LayTop" gives "LayItm".
      FstNod = ExpNod.Nodes.Add(LstElt.Value.Handle.ToString, LstElt.Key, LstTyp, LstTyp)
      FstNod.Tag = LstElt.Value
      Select Case LstTyp ' *Mod 19.0.3.1* optimized code: the switch was performed three times
          ' for every key: I saved a 1/3rd of the functions executed by sorting the key
          ' according to the frequency of occurrence
        Case "DicItm" ' Apply gray color if the Dictionary cannot be removed
          ' Dictionaries are grayed only while PurLvl is at index 0 or 1, or has no selection
          ' (-1). At index 2 or higher none are grayed.
          If PurLvl.SelectedIndex < 2 Then
            For Each Chk As String In DicInv
              ' This is a prefix match: an entry "ABC" grays both "ABC" and "ABC_X". Linetypes and
              ' materials use exact lookups instead.
              If LstElt.Key.StartsWith(Chk) Then
                FstNod.ForeColor = DisCol
                Exit For
              End If
            Next
          End If


        Case "LayItm" ' Apply gray color if the purge of layer is denied
          If LstElt.Key = "0" Then FstNod.ForeColor = DisCol


        ' These three share the "Standard" rule. Branches with no case here (applications, blocks,
        ' groups, images, UCS, views, xrefs) are never grayed.
        Case "DimItm", "StyItm", "TblItm" ' Apply gray color if the purge of style is denied
          If LstElt.Key = "Standard" Then FstNod.ForeColor = DisCol


        Case "LtpItm" ' Apply gray color if the purge of linetype is denied
          ' List.Contains needs an exact, case-sensitive match on the full name.
          If LtpInv.Contains(LstElt.Key) Then FstNod.ForeColor = DisCol


        Case "LyoItm" ' Apply gray color if the purge of layout is denied
          If LstElt.Key = "Model" Then FstNod.ForeColor = DisCol

        Case "MatItm" ' Apply gray color if the purge of material is denied
          If MatInv.Contains(LstElt.Key) Then FstNod.ForeColor = DisCol

      End Select
    Next

  End Sub ' TreVue_AfterExpand

#End Region ' Menu Functions

End Class
#End Region ' ObjManager.vb
