' Fills the property grid PrcGrd from tree view selections and opens context menus from
' right-clicks in the object manager form. Each node's SelectedImageKey acts as its type: keys
' ending in "Col" show a whole table through PrcGrd_ShowTable, and keys ending in "Itm" open one
' object read-only through TrnAct, using the ObjectId held in the node's Tag, and pass it to
' PrcGrd_ShowRecord. A right-click first makes the node under the pointer the selected node, which
' raises AfterSelect when the selection changes, then picks a menu by the same key. The two xref
' menu items share XrfAttachOverlay and differ only in the mode string they pass.
Imports System.Drawing
Imports System.Windows.Forms

Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Imports Ic = Teigha.Colors
Imports Td = Teigha.DatabaseServices

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

#Region " Selected Nodes "

    Private Sub TreVue_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreVue.AfterSelect

        ' A collection node whose first child is the "." placeholder is treated as not yet filled
        ' and is handed to TreVue_AfterExpand, with Nothing as sender, before its grid is built.
        If e.Node.SelectedImageKey.EndsWith("Col") Then
            If e.Node.Nodes.Count > 0 Then
                If e.Node.FirstNode.Text = "." Then
                    TreVue_AfterExpand(Nothing, e)
                End If
            End If
        End If

        ' Every "Itm" branch except dictionaries casts Tag to ObjectId, so an item node must carry
        ' an ObjectId there or the cast throws.
        Select Case e.Node.SelectedImageKey

            Case "AppCol"
                PrcGrd_ShowTable(AppTop, AppLst)

            Case "AppItm"
                ' The record is opened ForRead on TrnAct, so TrnAct must be an open transaction
                ' whenever a node can be selected.
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim rat = CType(TrnAct.GetObject(idt, OpenMode.ForRead), RegAppTableRecord)
                PrcGrd_ShowRecord(rat, AppLst)

            Case "BlkCol"
                PrcGrd_ShowTable(BlkTop, BlkLst)

            Case "BlkItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim btr = CType(TrnAct.GetObject(idt, OpenMode.ForRead), BlockTableRecord)
                PrcGrd_ShowRecord(btr, BlkLst)                                                  'object refers to the row/blockname from treevue.

            Case "DicCol"
                PrcGrd_ShowTable(DicTop, DicLst)

            Case "DicItm"
                ' Dictionary items have no record or list, so Nothing is passed for both
                ' arguments.
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "DimCol"
                PrcGrd_ShowTable(DimTop, DimLst)

            Case "DimItm"
                Dim idt = CType(e.Node.Tag, ObjectId)                                           'object refers to the Dimstyle instance
                Dim dtr = CType(TrnAct.GetObject(idt, OpenMode.ForRead), DimStyleTableRecord)
                PrcGrd_ShowRecord(dtr, DimLst)

            Case "GrpCol"
                PrcGrd_ShowTable(GrpTop, GrpLst)

            Case "GrpItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim grp = CType(TrnAct.GetObject(idt, OpenMode.ForRead), Group)
                PrcGrd_ShowRecord(grp, GrpLst)

            Case "ImgCol"
                PrcGrd_ShowTable(ImgTop, ImgLst)

            Case "ImgItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim rid = CType(TrnAct.GetObject(idt, OpenMode.ForRead), RasterImageDef)
                PrcGrd_ShowRecord(rid, ImgLst)

            Case "LayCol"
                PrcGrd_ShowTable(LayTop, LayLst)

            Case "LayItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim ltr = CType(TrnAct.GetObject(idt, OpenMode.ForRead), LayerTableRecord)
                PrcGrd_ShowRecord(ltr, LayLst)


                ' This runs after PrcGrd_ShowRecord has built the grid, so it overrides that grid
                ' for layer "0" only: the first row becomes read-only and its ValCol cell takes
                ' the form's back colour to look disabled.
                If ltr.Name = "0" Then
                    PrcGrd.Rows.Item(0).ReadOnly = True   'makes the zero layer cell(s) Read only.
                    PrcGrd.Item("ValCol", 0).Style.BackColor = Me.BackColor
                End If

            Case "LtpCol"
                PrcGrd_ShowTable(LtpTop, LtpLst)

            Case "LtpItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim ltr = CType(TrnAct.GetObject(idt, OpenMode.ForRead), LinetypeTableRecord)
                PrcGrd_ShowRecord(ltr, LtpLst)

            Case "LyoCol"
                PrcGrd_ShowTable(LyoTop, LyoLst)

            Case "LyoItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim lyo = CType(TrnAct.GetObject(idt, OpenMode.ForRead), Layout)
                PrcGrd_ShowRecord(lyo, LyoLst)

            Case "MatCol"
                PrcGrd_ShowTable(MatTop, MatLst)

            Case "MatItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim mtl = CType(TrnAct.GetObject(idt, OpenMode.ForRead), Material)
                PrcGrd_ShowRecord(mtl, MatLst)

            Case "StyCol"
                PrcGrd_ShowTable(StyTop, StyLst)

            Case "StyItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim tsr = CType(TrnAct.GetObject(idt, OpenMode.ForRead), TextStyleTableRecord)
                PrcGrd_ShowRecord(tsr, StyLst)

            Case "TblCol"
                PrcGrd_ShowTable(TblTop, TblLst)

            Case "TblItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim clr = CType(TrnAct.GetObject(idt, OpenMode.ForRead), TableStyle)
                PrcGrd_ShowRecord(clr, TblLst)

            Case "UcsCol"
                PrcGrd_ShowTable(UcsTop, UcsLst)

            Case "UcsItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim ucs = CType(TrnAct.GetObject(idt, OpenMode.ForRead), UcsTableRecord)
                PrcGrd_ShowRecord(ucs, UcsLst)

            Case "VueCol"
                PrcGrd_ShowTable(VueTop, VueLst)

            Case "VueItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim vtr = CType(TrnAct.GetObject(idt, OpenMode.ForRead), ViewTableRecord)
                PrcGrd_ShowRecord(vtr, VueLst)

            Case "XrfCol"
                PrcGrd_ShowTable(XrfTop, XrfLst)

            Case "XrfItm"
                Dim idt = CType(e.Node.Tag, ObjectId)
                Dim btr = CType(TrnAct.GetObject(idt, OpenMode.ForRead), BlockTableRecord)
                PrcGrd_ShowRecord(btr, XrfLst)

            Case Else
                ' Any key not listed, such as a root node, clears both rows and columns so no
                ' earlier table or record stays on screen.
                PrcGrd.Rows.Clear()
                PrcGrd.Columns.Clear()

        End Select

    End Sub

    ''' <summary>
    ''' The right-click path leads into AfterSelect only through the SelectedNode assignment, so the
    ''' grid matches the node whose menu is shown.
    ''' </summary>
    Private Sub TreVue_MouseClick(sender As Object, e As MouseEventArgs) Handles TreVue.MouseClick

        'ContextMenu initiate Here!

        If e.Button = MouseButtons.Right Then

            ' The node under the pointer is selected first, and the menu is picked from it.
            Dim nod = TreVue.GetNodeAt(e.X, e.Y)
            ' A click on empty space leaves the selection unchanged and shows no menu.
            If nod Is Nothing Then Exit Sub
            TreVue.SelectedNode = nod
            Select Case TreVue.SelectedNode.SelectedImageKey
                ' These collections share the ComCol menu; images, layers and xrefs are matched
                ' below with menus of their own.
                Case "AppCol", "BlkCol", "DicCol", "DimCol", "GrpCol", "LtpCol", "LyoCol", "MatCol", "StyCol", "TblCol", "UcsCol", "VueCol"
                    ComCol.Show(TreVue, New Point(e.X, e.Y))

                Case "AppItm", "BlkItm", "DicItm", "DimItm", "GrpItm", "LtpItm", "LyoItm", "MatItm", "StyItm", "TblItm", "UcsItm", "VueItm"
                    ' The ComCur entry is enabled only when CurVal contains this node's image key,
                    ' for example "LyoItm".
                    ComCur.Enabled = CurVal.Contains(TreVue.SelectedNode.SelectedImageKey)
                    ComItm.Show(TreVue, New Point(e.X, e.Y))

                Case "ImgCol"
                    ImgCol.Show(TreVue, New Point(e.X, e.Y))
                Case "ImgItm"
                    ImgItm.Show(TreVue, New Point(e.X, e.Y))

                Case "LayCol"
                    LayCol.Show(TreVue, New Point(e.X, e.Y))
                Case "LayItm"
                    LayItm.Show(TreVue, New Point(e.X, e.Y))

                Case "XrfCol"
                    XrfCol.Show(TreVue, New Point(e.X, e.Y))
                Case "XrfItm"
                    XrfItm.Show(TreVue, New Point(e.X, e.Y))

            End Select

        End If

    End Sub

#End Region
#Region " Xref Context Menu "

    ''' <summary>
    ''' Both xref menu items go through XrfAttachOverlay; this one passes "Attach".
    ''' </summary>
    Private Sub XrfAtt_Click(sender As Object, e As EventArgs) Handles XrfAtt.Click

        XrfAttachOverlay("Attach")

    End Sub

    ''' <summary>
    ''' This item passes "Overlay"; everything else is the same as XrfAtt_Click.
    ''' </summary>
    Private Sub XrfOvl_Click(sender As Object, e As EventArgs) Handles XrfOvl.Click

        XrfAttachOverlay("Overlay")

    End Sub

#End Region

End Class
