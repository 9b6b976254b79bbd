' Drives a tree of drawing-database collections and a property grid, and handles the xref commands
' on that tree. Selecting a node dispatches on its SelectedImageKey: keys ending in "Col" show a
' whole collection through PrcGrd_ShowTable, and keys ending in "Itm" open the record whose
' ObjectId is in the node's Tag and show it through PrcGrd_ShowRecord. A right-click selects the
' node under the pointer and shows the context menu for that key. The xref handlers read ObjectIds
' from the children of XrfTop, act on them through DatBas and the shared transaction TrnAct, and
' then update the tree and grid to match.
Imports System.Windows.Forms

Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.LayerManager
Imports ToolPac.SupExtEditor
Imports ToolPac.SupGenMessages
Imports ToolPac.SupGenSystem
Imports ToolPac.SupExtStrings

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    '*************************************************************************
    '***   Event Handlers
    '*************************************************************************
    Private Sub TreVue_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreVue.AfterSelect
        'Populate Collection Nodes on First Mouse Event
        If e.Node.SelectedImageKey.EndsWith("Col") AndAlso e.Node.Nodes.Count > 0 AndAlso e.Node.FirstNode.Text = "." Then
            ' A collection node whose first child has the text "." has not been filled yet.
            ' Calling the expand handler directly with these event args loads its real children
            ' before the grid is built.
            TreVue_AfterExpand(Nothing, e)
        End If

        'Populate Grid
        Select Case e.Node.SelectedImageKey
            Case Is = "AppCol"
                PrcGrd_ShowTable(AppTop, AppLst)
            Case Is = "AppItm"
                ' The Tag holds the record's ObjectId. The record is opened read-only in TrnAct,
                ' so nothing is committed or disposed here.
                Dim AppRec As RegAppTableRecord = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(AppRec, AppLst)
            Case Is = "BlkCol"
                PrcGrd_ShowTable(BlkTop, BlkLst)
            Case Is = "BlkItm"
                Dim BlkRec As BlockTableRecord = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(BlkRec, BlkLst)
            Case Is = "DicCol"
                PrcGrd_ShowTable(DicTop, DicLst)
            Case Is = "DicItm"
                ' Dictionary items open no record. PrcGrd_ShowRecord gets Nothing for both
                ' arguments, the same call the bind and detach handlers use after removing nodes.
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case Is = "DimCol"
                PrcGrd_ShowTable(DimTop, DimLst)
            Case Is = "DimItm"
                Dim DimRec As DimStyleTableRecord = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(DimRec, DimLst)
            Case Is = "GrpCol"
                PrcGrd_ShowTable(GrpTop, GrpLst)
            Case Is = "GrpItm"
                Dim GrpRec As Group = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(GrpRec, GrpLst)
            Case Is = "ImgCol"
                PrcGrd_ShowTable(ImgTop, ImgLst)
            Case Is = "ImgItm"
                Dim ImgRec As RasterImageDef = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(ImgRec, ImgLst)
            Case Is = "LayCol"
                PrcGrd_ShowTable(LayTop, LayLst)
            Case Is = "LayItm"
                Dim LayRec As LayerTableRecord = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(LayRec, LayLst)
                ' Layer "0" is still shown, but its first grid row is set read-only and its value
                ' cell is painted in the form's back colour.
                If LayRec.Name = "0" Then
                    PrcGrd.Rows(0).ReadOnly = True
                    PrcGrd.Item("ValCol", 0).Style.BackColor = Me.BackColor
                End If
            Case Is = "LtpCol"
                PrcGrd_ShowTable(LtpTop, LtpLst)
            Case Is = "LtpItm"
                Dim LtpRec As LinetypeTableRecord = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(LtpRec, LtpLst)
            Case Is = "LyoCol"
                PrcGrd_ShowTable(LyoTop, LyoLst)
            Case Is = "LyoItm"
                Dim LyoRec As Layout = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(LyoRec, LyoLst)
            Case Is = "MatCol"
                PrcGrd_ShowTable(MatTop, MatLst)
            Case Is = "MatItm"
                Dim MatRec As Material = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(MatRec, MatLst)
            Case Is = "StyCol"
                PrcGrd_ShowTable(StyTop, StyLst)
            Case Is = "StyItm"
                Dim StyRec As TextStyleTableRecord = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(StyRec, StyLst)
            Case Is = "TblCol"
                PrcGrd_ShowTable(TblTop, TblLst)
            Case Is = "TblItm"
                Dim TblRec As TableStyle = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(TblRec, TblLst)
            Case Is = "UcsCol"
                PrcGrd_ShowTable(UcsTop, UcsLst)
            Case Is = "UcsItm"
                Dim UcsRec As UcsTableRecord = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(UcsRec, UcsLst)
            Case Is = "VueCol"
                PrcGrd_ShowTable(VueTop, VueLst)
            Case Is = "VueItm"
                Dim VueRec As ViewTableRecord = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(VueRec, VueLst)
            Case Is = "XrfCol"
                PrcGrd_ShowTable(XrfTop, XrfLst)
            Case Is = "XrfItm"
                ' Xref items are block table records, so they are opened the same way as BlkItm
                ' nodes but shown with XrfLst.
                Dim XrfRec As BlockTableRecord = TrnAct.GetObject(e.Node.Tag, OpenMode.ForRead)
                PrcGrd_ShowRecord(XrfRec, XrfLst)
            Case Else
                ' Clearing both rows and columns leaves an empty grid for nodes such as roots that
                ' have no table.
                PrcGrd.Rows.Clear()
                PrcGrd.Columns.Clear()
        End Select
    End Sub

    Private Sub TreVue_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreVue.MouseClick
        If e.Button = MouseButtons.Right Then
            ' The node under the pointer is selected first, and the menu is picked from it.
            Dim ClkNod As TreeNode = TreVue.GetNodeAt(e.X, e.Y)
            ' A click on empty space does nothing. Otherwise SelectedNode is set before any menu
            ' opens, so the menu handlers below can act on TreVue.SelectedNode.
            If ClkNod Is Nothing Then Exit Sub
            TreVue.SelectedNode = ClkNod
            Select Case TreVue.SelectedNode.SelectedImageKey
                ' Most collections share the generic ComCol menu. Images, layers and xrefs have
                ' their own menus.
                Case Is = "AppCol", "BlkCol", "DicCol", "DimCol", "GrpCol", "LtpCol", "LyoCol", "MatCol", "StyCol", "TblCol", "UcsCol", "VueCol"
                    ComCol.Show(TreVue, New Point(e.X, e.Y))
                Case Is = "AppItm", "BlkItm", "DicItm", "DimItm", "GrpItm", "LtpItm", "LyoItm", "MatItm", "StyItm", "TblItm", "UcsItm", "VueItm"
                    ' ComCur is enabled only for item kinds whose image key is found in CurVal.
                    ComCur.Enabled = CurVal.Contains(TreVue.SelectedNode.SelectedImageKey)
                    ComItm.Show(TreVue, New Point(e.X, e.Y))
                Case Is = "ImgCol"
                    ImgCol.Show(TreVue, New Point(e.X, e.Y))
                Case Is = "ImgItm"
                    ImgItm.Show(TreVue, New Point(e.X, e.Y))
                Case Is = "LayCol"
                    LayCol.Show(TreVue, New Point(e.X, e.Y))
                Case Is = "LayItm"
                    LayItm.Show(TreVue, New Point(e.X, e.Y))
                Case Is = "XrfCol"
                    XrfCol.Show(TreVue, New Point(e.X, e.Y))
                Case Is = "XrfItm"
                    XrfItm.Show(TreVue, New Point(e.X, e.Y))
            End Select
        End If
    End Sub

    Private Sub XrfAtt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XrfAtt.Click
        XrfAttachOverlay("Attach")
    End Sub

    Private Sub XrfOvl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XrfOvl.Click
        XrfAttachOverlay("Overlay")
    End Sub

    ''' <summary>
    ''' PrcOpt is matched in upper case, so "Attach" selects AttachXref and "Overlay" selects
    ''' OverlayXref.
    ''' </summary>
    Private Sub XrfAttachOverlay(ByVal PrcOpt As String)
        Using FilDlg As New OpenFileDialog
            'Select Drawings
            With FilDlg
                .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
                .Title = "Select Drawings to Attach"
                .Multiselect = True
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Nothing more happens unless the keyword returned passes IsValid. "Relative"
                    ' is offered as the default.
                    Dim SrcPth As String = AcdApp.PmtGetKeyWord("DS> Set Paths to ", "Absolute Relative", "Relative", False)
                    If SupExtStrings.IsValid(SrcPth) Then
                        ' The scale factor defaults to 1 and the rotation to 0 degrees.
                        Dim TrgPos As New GenTypeDef.PointXYZ, TrgSfx As Double = 1, TrgSrc As Double = 0
                        Dim GetSav As Boolean = True
                        ' Point, scale and rotation are asked for only when one file is chosen.
                        ' With several files, every reference uses the defaults. Declining any
                        ' prompt leaves GetSav False, and no file is attached.
                        If .FileNames.Length = 1 Then
                            If AcdApp.PmtGetPoint("DS> Insertion Point: ", Nothing, TrgPos, False, False) Then
                                If AcdApp.PmtGetReal("DS> Scale Factor: ", TrgSfx, TrgSfx) Then
                                    GetSav = AcdApp.PmtGetReal("DS> Rotation Angle: ", TrgSrc, TrgSrc)
                                Else
                                    GetSav = False
                                End If
                            Else
                                GetSav = False
                            End If
                        End If
                        If GetSav Then
                            Dim TrgIds As New ObjectIdCollection
                            For Each FilNam As String In .FileNames
                                Dim XrfNam As String = IO.Path.GetFileNameWithoutExtension(FilNam)
                                'Check for existing Xref
                                Dim XrfExt As Boolean = False
                                ' Names are compared case-insensitively with the existing xref
                                ' nodes. For example, picking "PLAN.dwg" when a node "plan" exists
                                ' gives the name PLAN, so that file is skipped with a message. A
                                ' node is added for each attached file, so a second file with the
                                ' same name in the same selection is skipped too.
                                For Each XrfNod As TreeNode In XrfTop.Nodes
                                    If XrfNod.Text.ToUpper = XrfNam.ToUpper Then
                                        XrfExt = True : Exit For
                                    End If
                                Next
                                If Not XrfExt Then
                                    Dim CurXrf As ObjectId = ObjectId.Null
                                    Select Case PrcOpt.ToUpper
                                        Case Is = "ATTACH" : CurXrf = DatBas.AttachXref(FilNam, XrfNam)
                                        Case Is = "OVERLAY" : CurXrf = DatBas.OverlayXref(FilNam, XrfNam)
                                    End Select
                                    ' The node key is the ObjectId's string form. The Tag holds
                                    ' the ObjectId itself, which every other xref handler reads
                                    ' back.
                                    Dim XrfNod As TreeNode = XrfTop.Nodes.Add(CurXrf.ToString, XrfNam, "XrfItm", "XrfItm")
                                    XrfNod.Tag = CurXrf
                                    TrgIds.Add(CurXrf)
                                    ' The stored path is made relative to the active drawing's
                                    ' full name. The record is opened for write in TrnAct.
                                    If SrcPth = "Relative" Then
                                        Dim XrfRec As BlockTableRecord = TrnAct.GetObject(CurXrf, OpenMode.ForWrite)
                                        XrfRec.PathName = GetRelativePath(FullName(ActEdt), FilNam)
                                    End If
                                Else
                                    ActEdt.EchoString("DS> Xref (" & XrfNam & ") Skipped, Name Already Exists !!!", True)
                                End If
                            Next
                            ' Xrefs are resolved once, after all files are attached and before any
                            ' block reference to them is created.
                            DatBas.ResolveXrefs(False, True)
                            ' The references are placed in the current space, which is opened for
                            ' write so entities can be appended.
                            Dim CurSpc As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForWrite)
                            For Each CurXrf As ObjectId In TrgIds
                                ' Every new reference gets the same insertion point, scale and
                                ' rotation. For example, a rotation of 90 entered at the prompt
                                ' becomes PI/2 radians below.
                                Dim CurBrf As New BlockReference(New Point3d(TrgPos.X, TrgPos.Y, TrgPos.Z), CurXrf)
                                CurBrf.SetDatabaseDefaults(DatBas)
                                CurBrf.ColorIndex = ColorByLayer
                                ' The rotation value is entered in degrees and converted, since
                                ' the Rotation property is in radians.
                                CurBrf.Rotation = TrgSrc * Math.PI / 180 : CurBrf.ScaleFactors = New Scale3d(TrgSfx, TrgSfx, TrgSfx)
                                ' Appending the entity and registering it with TrnAct ties it to
                                ' the same transaction as the rest of this command.
                                CurSpc.AppendEntity(CurBrf) : TrnAct.AddNewlyCreatedDBObject(CurBrf, True)
                            Next
                            ' Sorting places the newly added nodes in order among their siblings.
                            TreVue.Sort()
                        End If
                    End If
                End If
            End With
        End Using
    End Sub

    Private Sub XrfBna_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XrfBna.Click
        Dim TrgIds As New ObjectIdCollection
        ' The nodes are copied to a list first, because each node is removed inside the loop and
        ' the live collection would change under the enumeration.
        For Each CurNod As TreeNode In XrfTop.Nodes.Cast(Of TreeNode).ToList()
            Dim CurId As ObjectId = CurNod.Tag
            TrgIds.Add(CurId) : TreVue.Nodes.Remove(CurNod)
        Next
        ' All collected ids are bound in a single call, and then the grid is reset because the
        ' nodes it showed are gone.
        DatBas.BindXrefs(TrgIds, True) : PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    Private Sub XrfBni_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XrfBni.Click
        ' This works on the selected node, which the right-click handler set before showing the
        ' XrfItm menu.
        Dim CurId As ObjectId = TreVue.SelectedNode.Tag
        Dim TrgIds As New ObjectIdCollection(New ObjectId() {CurId})
        DatBas.BindXrefs(TrgIds, True) : TreVue.Nodes.Remove(TreVue.SelectedNode)
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    Private Sub XrfDea_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XrfDea.Click
        ' Each xref is detached by itself, and its node is removed right after. The grid is reset
        ' once the loop ends.
        For Each CurNod As TreeNode In XrfTop.Nodes.Cast(Of TreeNode).ToList()
            Dim CurId As ObjectId = CurNod.Tag
            DatBas.DetachXref(CurId) : TreVue.Nodes.Remove(CurNod)
        Next : PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    Private Sub XrfDei_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XrfDei.Click
        Dim CurId As ObjectId = TreVue.SelectedNode.Tag
        ' Removing the node by SelectedNode keeps the tree in step with the single detached xref.
        DatBas.DetachXref(CurId) : TreVue.Nodes.Remove(TreVue.SelectedNode)
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    Private Sub XrfPta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XrfPta.Click
        ' This uses the same keyword prompt as attach, and nothing changes unless the answer
        ' passes IsValid.
        Dim TrgPth As String = AcdApp.PmtGetKeyWord("DS> Set Paths to ", "Absolute Relative", "Relative", False)
        If SupExtStrings.IsValid(TrgPth) Then
            For Each CurNod As TreeNode In XrfTop.Nodes
                Dim CurId As ObjectId = CurNod.Tag
                ' Each xref record is opened for write in TrnAct so its PathName can be rewritten.
                Dim CurBrf As BlockTableRecord = TrnAct.GetObject(CurId, OpenMode.ForWrite)
                Dim MacPth As String = FullName(ActEdt)
                Select Case TrgPth
                    ' Only paths in the other form are converted. Running the command twice with
                    ' the same choice therefore leaves the paths unchanged.
                    Case Is = "Absolute" : If IsRelativeName(CurBrf.PathName) Then CurBrf.PathName = GetRelativeRev(MacPth, CurBrf.PathName)
                    Case Is = "Relative" : If Not IsRelativeName(CurBrf.PathName) Then CurBrf.PathName = GetRelativePath(MacPth, CurBrf.PathName)
                End Select
            Next
            ' The xrefs are resolved again under their new paths, and the xref table is redrawn in
            ' the grid.
            DatBas.ResolveXrefs(False, False) : PrcGrd_ShowTable(XrfTop, XrfLst)
        End If
    End Sub

    Private Sub XrfRea_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles XrfRea.Click
        ' Ids are gathered from the XrfTop children only. Tree nodes and the grid are not changed
        ' by the reload.
        Dim TrgIds As New ObjectIdCollection
        For Each CurNod As TreeNode In XrfTop.Nodes
            Dim CurId As ObjectId = CurNod.Tag
            TrgIds.Add(CurId)
        Next
        ' All collected xrefs are reloaded in one call.
        DatBas.ReloadXrefs(TrgIds)
    End Sub

End Class
