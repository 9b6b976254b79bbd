' Shows drawing collections and their objects from a tree view in the property grid, and picks the
' right-click menu for the selected node. The node's SelectedImageKey acts as its type tag. A key
' ending in "Col" sends the collection's top object and its string list to PrcGrd_ShowTable. A key
' ending in "Itm" reads the ObjectId stored in the node's Tag, opens that object through the
' shared transaction TrnAct and passes it to PrcGrd_ShowRecord. The two xref menu handlers both go
' through XrfAttachOverlay with a mode string.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry
Imports System.Collections.Generic

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' XrfItm and ImgItm are the menus for xref and image item nodes, ComCol and ComItm are the
    ''' menus for the other collection and item nodes, and ComCur's Enabled state is set on each
    ''' right click over an item.
    ''' </summary>
    Friend WithEvents XrfItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImgItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ComCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ComItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ComCur As System.Windows.Forms.ToolStripMenuItem

#Region "Déclarations"

    ''' <summary>
    ''' Each list is passed as the second argument to PrcGrd_ShowTable or PrcGrd_ShowRecord for the
    ''' matching key, and CurVal is searched for item image keys to decide whether ComCur is
    ''' enabled.
    ''' </summary>
    Dim CurVal, AppLst, BlkLst, DicLst, DimLst, GrpLst, ImgLst, LayLst, LtpLst, LyoLst, MatLst, StyLst, TblLst, UcsLst, VueLst, XrfLst As List(Of String)

#End Region

#Region "TREEVUE"

    Private Sub TreVue_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        'Affichage du contenu de la collection sélectionnée
        If e.Node.SelectedImageKey.EndsWith("Col") AndAlso e.Node.Nodes.Count > 0 AndAlso e.Node.FirstNode.Text = "." Then TreVue_AfterExpand(Nothing, e)                                              'Contrôle du contenu
        ' Every "Itm" case except DicItm casts Tag to ObjectId and opens the object read-only, so
        ' the Tag must hold an ObjectId of the type named in its cast. DicItm passes Nothing for
        ' both arguments instead.
        Select Case e.Node.SelectedImageKey
            Case "AppCol" : PrcGrd_ShowTable(AppTop, AppLst) 'La sélection d'une collection affiche la table de propriétés de la 1ère instance de la collection
            Case "AppItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Apr As RegAppTableRecord = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), RegAppTableRecord) : PrcGrd_ShowRecord(Apr, AppLst)	'La sélection d'un objet affiche la table de propriétés de l'objet
            Case "BlkCol" : PrcGrd_ShowTable(BlkTop, BlkLst)
            Case "BlkItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Blk As BlockTableRecord = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), BlockTableRecord) : PrcGrd_ShowRecord(Blk, BlkLst)
            Case "DicCol" : PrcGrd_ShowTable(DicTop, DicLst)
            Case "DicItm" : PrcGrd_ShowRecord(Nothing, Nothing)
            Case "DimCol" : PrcGrd_ShowTable(DimTop, DimLst)
            Case "DimItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Dim1 As DimStyleTableRecord = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), DimStyleTableRecord) : PrcGrd_ShowRecord(Dim1, DimLst)
            Case "GrpCol" : PrcGrd_ShowTable(GrpTop, GrpLst)
            Case "GrpItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Grp As Group = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), Group) : PrcGrd_ShowRecord(Grp, GrpLst)
            Case "ImgCol" : PrcGrd_ShowTable(ImgTop, ImgLst)
            Case "ImgItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Img As RasterImageDef = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), RasterImageDef) : PrcGrd_ShowRecord(Img, ImgLst)
            Case "LayCol" : PrcGrd_ShowTable(LayTop, LayLst)
            ' For layer "0" the first grid row is made read-only, and its value cell is painted
            ' with the form's back colour so it stands out from the editable cells.
            Case "LayItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Lay As LayerTableRecord = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), LayerTableRecord) : PrcGrd_ShowRecord(Lay, LayLst) _
                          : If Lay.Name = "0" Then PrcGrd.Rows(0).ReadOnly = True : PrcGrd.Item("ValCol", 0).Style.BackColor = BackColor
            Case "LtpCol" : PrcGrd_ShowTable(LtpTop, LtpLst)
            Case "LtpItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Ltp As LinetypeTableRecord = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), LinetypeTableRecord) : PrcGrd_ShowRecord(Ltp, LtpLst)
            Case "LyoCol" : PrcGrd_ShowTable(LyoTop, LyoLst)
            Case "LyoItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Lyo As Autodesk.AutoCAD.DatabaseServices.Layout = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Layout) : PrcGrd_ShowRecord(Lyo, LyoLst)
            Case "MatCol" : PrcGrd_ShowTable(MatTop, MatLst)
            Case "MatItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Mat As Material = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), Material) : PrcGrd_ShowRecord(Mat, MatLst)
            Case "StyCol" : PrcGrd_ShowTable(StyTop, StyLst)
            Case "StyItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Sty As TextStyleTableRecord = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), TextStyleTableRecord) : PrcGrd_ShowRecord(Sty, StyLst)
            Case "TblCol" : PrcGrd_ShowTable(TblTop, TblLst)
            Case "TblItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Tbl As TableStyle = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), TableStyle) : PrcGrd_ShowRecord(Tbl, TblLst)
            Case "UcsCol" : PrcGrd_ShowTable(UcsTop, UcsLst)
            Case "UcsItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Ucs As UcsTableRecord = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), UcsTableRecord) : PrcGrd_ShowRecord(Ucs, UcsLst)
            Case "VueCol" : PrcGrd_ShowTable(VueTop, VueLst)
            Case "VueItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Vue As ViewTableRecord = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), ViewTableRecord) : PrcGrd_ShowRecord(Vue, VueLst)
            Case "XrfCol" : PrcGrd_ShowTable(XrfTop, XrfLst)
            ' Xref items are opened as BlockTableRecord, as blocks are, but are shown with XrfLst
            ' instead of BlkLst.
            Case "XrfItm" : Dim Idt As ObjectId = CType(e.Node.Tag, ObjectId) : Dim Blk As BlockTableRecord = CType(TrnAct.GetObject(Idt, OpenMode.ForRead), BlockTableRecord) : PrcGrd_ShowRecord(Blk, XrfLst)
            ' Any unknown key, such as a plain grouping node, empties the grid completely, columns
            ' included.
            Case Else : PrcGrd.Rows.Clear() : PrcGrd.Columns.Clear()

        End Select
    End Sub

    Private Sub TreVue_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then                                                         'Détection du clic droit de la sourie
            ' The menu is chosen from the currently selected node, not from a hit test at the
            ' click point.
            Select Case TreVue.SelectedNode.SelectedImageKey
                ' Image, layer and xref nodes are kept out of these generic lists because each has
                ' its own dedicated menu below.
                Case "AppCol", "BlkCol", "DicCol", "DimCol", "GrpCol", "LtpCol", "LyoCol", "MatCol", "StyCol", "TblCol", "UcsCol", "VueCol" : ComCol.Show(TreVue, e.X, e.Y)
                ' ComCur is enabled only when CurVal holds the item's key. For example, a "StyItm"
                ' node enables it only if CurVal contains "StyItm".
                Case "AppItm", "BlkItm", "DicItm", "DimItm", "GrpItm", "LtpItm", "LyoItm", "MatItm", "StyItm", "TblItm", "UcsItm", "VueItm" : ComCur.Enabled = CurVal.Contains(TreVue.SelectedNode.SelectedImageKey) : ComItm.Show(TreVue, e.X, e.Y)
                Case "ImgCol" : ImgCol.Show(TreVue, e.X, e.Y)
                Case "ImgItm" : ImgItm.Show(TreVue, e.X, e.Y)
                Case "LayCol" : LayCol.Show(TreVue, e.X, e.Y)
                Case "LayItm" : LayItm.Show(TreVue, e.X, e.Y)
                Case "XrfCol" : XrfCol.Show(TreVue, e.X, e.Y)
                Case "XrfItm" : XrfItm.Show(TreVue, e.X, e.Y)
            End Select
        End If
    End Sub

#End Region

#Region "CONTEXTE"

    ''' <summary>
    ''' Attach and Overlay share XrfAttachOverlay and differ only in the mode string they pass.
    ''' </summary>
    Private Sub XrfAtt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        XrfAttachOverlay("Attach")
    End Sub

    Private Sub XrfOvl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        XrfAttachOverlay("Overlay")
    End Sub

#End Region

End Class
