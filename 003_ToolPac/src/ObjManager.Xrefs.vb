' Handles the object manager's tree selection, its right-click menus and the xref commands those
' menus offer. Selecting a node switches on its SelectedImageKey: collection keys ending in "Col"
' fill PrcGrd through PrcGrd_ShowTable, and item keys ending in "Itm" open the ObjectId kept in
' the node's Tag read-only through TrnAct and pass it to PrcGrd_ShowRecord. The xref handlers
' change DatBas by attaching, overlaying, binding or detaching. They keep the XrfTop subtree in
' step by adding or removing nodes whose Tag holds the xref's ObjectId, so later selections and
' menu clicks can reopen the record.
#Region "Imports"
Imports System
Imports System.IO
Imports System.Data
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Collections.Generic

' Imports ACAD Related DLLs
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

#End Region

Partial Public Class ObjManager
    Inherits Form

#Region "TreVue Events"

    ''' <summary>
    ''' Shows the selected node in the property grid, choosing the table view or the record view
    ''' from the node's image key.
    ''' </summary>
    Private Sub TreVue_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreVue.AfterSelect
        Dim APLrid As ObjectId
        Dim BKTrcd As ObjectId
        Dim DMTrcd As ObjectId
        Dim GPTrcd As ObjectId
        Dim IMTrcd As ObjectId
        Dim LTTrcd As ObjectId
        Dim LYTrcd As ObjectId
        Dim LOTrcd As ObjectId
        Dim MTTrcd As ObjectId
        Dim TXTrcd As ObjectId
        Dim TBTrcd As ObjectId
        Dim UCTrcd As ObjectId
        Dim VWTrcd As ObjectId
        Dim XFTrcd As ObjectId

        ' A collection whose first child is "." has not been filled yet, so the expand handler is
        ' run directly with these event args, loading it the same way a user expansion would
        ' before the grid is drawn.
        If e.Node.SelectedImageKey.EndsWith("Col") Then
            If e.Node.Nodes.Count > 0 AndAlso e.Node.FirstNode.Text = "." Then
                TreVue_AfterExpand(Nothing, e)
            End If
        End If

        ' Each object kind has a "Col" key for its collection node and an "Itm" key for a single
        ' record, and the matching Top node and Lst list are passed together.
        Select Case e.Node.SelectedImageKey

            Case "AppCol"
                PrcGrd_ShowTable(AppTop, AppLst)

            Case "AppItm"
                ' The Tag must hold an ObjectId, or the CType conversion throws before anything is
                ' shown.
                APLrid = CType(e.Node.Tag, ObjectId)
                Dim APLrcd As RegAppTableRecord = TrnAct.GetObject(APLrid, OpenMode.ForRead)
                PrcGrd_ShowRecord(APLrcd, AppLst)

            Case "BlkCol"
                PrcGrd_ShowTable(BlkTop, BlkLst)

            Case "BlkItm"
                BKTrcd = CType(e.Node.Tag, ObjectId)
                Dim BKTrcd1 As BlockTableRecord = TrnAct.GetObject(BKTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(BKTrcd1, BlkLst)

            Case "DicCol"
                PrcGrd_ShowTable(DicTop, DicLst)

            Case "DicItm"
                ' Dictionary items are not opened, so the grid is reset with no record.
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "DimCol"
                PrcGrd_ShowTable(DimTop, DimLst)

            Case "DimItm"
                DMTrcd = CType(e.Node.Tag, ObjectId)
                Dim DMTrcd1 As DimStyleTableRecord = TrnAct.GetObject(DMTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(DMTrcd1, DimLst)

            Case "GrpCol"
                PrcGrd_ShowTable(GrpTop, GrpLst)

            Case "GrpItm"
                GPTrcd = CType(e.Node.Tag, ObjectId)
                Dim GPTrcd1 As Group = TrnAct.GetObject(GPTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(GPTrcd1, GrpLst)

            Case "ImgCol"
                PrcGrd_ShowTable(ImgTop, ImgLst)

            Case "ImgItm"
                IMTrcd = CType(e.Node.Tag, ObjectId)
                Dim irdf As RasterImageDef = TrnAct.GetObject(IMTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(irdf, ImgLst)

            Case "LayCol"
                PrcGrd_ShowTable(LayTop, LayLst)

            Case "LayItm"
                LYTrcd = CType(e.Node.Tag, ObjectId)
                Dim LYTrcd1 As LayerTableRecord = TrnAct.GetObject(LYTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(LYTrcd1, LayLst)
                ' For layer "0", the first grid row is made read-only and its value cell is
                ' painted in the form's colour so it reads as locked.
                If LYTrcd1.Name = "0" Then
                    PrcGrd.Rows(0).ReadOnly = True
                    PrcGrd("ValCol", 0).Style.BackColor = Me.BackColor
                End If

            Case "LtpCol"
                PrcGrd_ShowTable(LtpTop, LtpLst)

            Case "LtpItm"
                LTTrcd = CType(e.Node.Tag, ObjectId)
                Dim LTTrcd1 As LinetypeTableRecord = TrnAct.GetObject(LTTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(LTTrcd1, LtpLst)

            Case "LyoCol"
                PrcGrd_ShowTable(LyoTop, LyoLst)

            Case "LyoItm"
                LOTrcd = CType(e.Node.Tag, ObjectId)
                Dim LOTrcd1 As Layout = TrnAct.GetObject(LOTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(LOTrcd1, LyoLst)

            Case "MatCol"
                PrcGrd_ShowTable(MatTop, MatLst)

            Case "MatItm"
                MTTrcd = CType(e.Node.Tag, ObjectId)
                Dim MTTrcd1 As Material = TrnAct.GetObject(MTTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(MTTrcd1, MatLst)

            Case "StyCol"
                PrcGrd_ShowTable(StyTop, StyLst)

            Case "StyItm"
                TXTrcd = CType(e.Node.Tag, ObjectId)
                Dim TXTrcd1 As TextStyleTableRecord = TrnAct.GetObject(TXTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(TXTrcd1, StyLst)

            Case "TblCol"
                PrcGrd_ShowTable(TblTop, TblLst)

            Case "TblItm"
                TBTrcd = CType(e.Node.Tag, ObjectId)
                Dim TBTrcd1 As TableStyle = TrnAct.GetObject(TBTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(TBTrcd1, TblLst)

            Case "UcsCol"
                PrcGrd_ShowTable(UcsTop, UcsLst)

            Case "UcsItm"
                UCTrcd = CType(e.Node.Tag, ObjectId)
                Dim UCTrcd1 As UcsTableRecord = TrnAct.GetObject(UCTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(UCTrcd1, UcsLst)

            Case "VueCol"
                PrcGrd_ShowTable(VueTop, VueLst)

            Case "VueItm"
                VWTrcd = CType(e.Node.Tag, ObjectId)
                Dim VWTrcd1 As ViewTableRecord = TrnAct.GetObject(VWTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(VWTrcd1, VueLst)

            Case "XrfCol"
                PrcGrd_ShowTable(XrfTop, XrfLst)

            ' Xrefs are BlockTableRecords like blocks, but they are listed separately with their
            ' own field list.
            Case "XrfItm"
                XFTrcd = CType(e.Node.Tag, ObjectId)
                Dim XFTrcd1 As BlockTableRecord = TrnAct.GetObject(XFTrcd, OpenMode.ForRead)
                PrcGrd_ShowRecord(XFTrcd1, XrfLst)

            Case Else
                ' Any other key, such as a root node, leaves the grid empty by dropping both rows
                ' and columns.
                PrcGrd.Rows.Clear()
                PrcGrd.Columns.Clear()

        End Select

    End Sub

    ''' <summary>
    ''' Right-click opens the context menu for the currently selected node, chosen by that node's
    ''' image key.
    ''' </summary>
    Private Sub TreVue_MouseClick(sender As Object, e As MouseEventArgs) Handles TreVue.MouseClick

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Select Case TreVue.SelectedNode.SelectedImageKey
                ' These twelve collection kinds share one generic menu, while images, layers and
                ' xrefs have menus of their own.
                Case "AppCol", "BlkCol", "DicCol", "DimCol", "GrpCol", "LtpCol", "LyoCol", "MatCol", "StyCol", "TblCol", "UcsCol", "VueCol"
                    ComCol.Show(TreVue, New Point(e.X, e.Y))
                Case "AppItm", "BlkItm", "DicItm", "DimItm", "GrpItm", "LtpItm", "LyoItm", "MatItm", "StyItm", "TblItm", "UcsItm", "VueItm"
                    ' The "current" entry is enabled only for item kinds listed in CurVal.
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

#Region "XrfItm Events"

    Private Sub XrfAtt_Click(sender As Object, e As EventArgs) Handles XrfAtt.Click
        XrfAttachOverlay("Attach")
    End Sub

    Private Sub XrfOvl_Click(sender As Object, e As EventArgs) Handles XrfOvl.Click
        XrfAttachOverlay("Overlay")
    End Sub

    ''' <summary>
    ''' Shared by Attach and Overlay: PrcOpt is matched without regard to case, and only "ATTACH" or
    ''' "OVERLAY" gives a record id.
    ''' </summary>
    Private Sub XrfAttachOverlay(PrcOpt As String)
        Dim BasPnt As GenTypeDef.PointXYZ
        Using OpnDlg As New OpenFileDialog
            OpnDlg.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            OpnDlg.Title = "Select Drawings to Attach"
            OpnDlg.Multiselect = True
            If OpnDlg.ShowDialog() = DialogResult.OK Then
                ' Asks for the path style with "Relative" as the default, and a result that fails
                ' IsValid ends the command before any change.
                Dim PthTyp As String = AcdApp.PmtGetKeyWord("DS> Set Paths to ", "Absolute Relative", "Relative", False)
                If SupExtStrings.IsValid(PthTyp) Then
                    Dim InsPnt As GenTypeDef.PointXYZ = Nothing
                    Dim RotAng As Double
                    ' Scale 1 and rotation 0 are the values used when several files are picked,
                    ' because the prompts below run only for a single file.
                    Dim SclFac As Double = 1
                    RotAng = 0
                    Dim PrcFlg As Boolean = True
                    ' With one file, the insertion point, scale and rotation are asked in turn,
                    ' and a cancel at any prompt clears PrcFlg so nothing is attached.
                    If OpnDlg.FileNames.Length = 1 Then
                        If AcdApp.PmtGetPoint("DS> Insertion Point: ", BasPnt, InsPnt, False, False) Then
                            If AcdApp.PmtGetReal("DS> Scale Factor: ", SclFac, SclFac) Then
                                PrcFlg = AcdApp.PmtGetReal("DS> Rotation Angle: ", RotAng, RotAng)
                            Else
                                PrcFlg = False
                            End If
                        Else
                            PrcFlg = False
                        End If
                    End If
                    If PrcFlg Then
                        Dim CurSpc As BlockTableRecord
                        Dim XrfIDs As New ObjectIdCollection
                        Dim XrfNam, XrfPth As String
                        Dim NamExs As Boolean
                        Dim xNode, NewNod As TreeNode
                        Dim xRecId As ObjectId
                        Dim BlkRef As BlockReference
                        Dim xRefId As ObjectId
                        For Each XrfPth In OpnDlg.FileNames
                            XrfNam = Path.GetFileNameWithoutExtension(XrfPth)
                            NamExs = False
                            ' Names are compared in upper case against existing xref nodes, so
                            ' picking "plan.dwg" when a node "PLAN" exists skips that file.
                            For Each xNode In XrfTop.Nodes
                                If xNode.Text.ToUpper() = XrfNam.ToUpper() Then
                                    NamExs = True
                                    Exit For
                                End If
                            Next
                            If Not NamExs Then
                                xRecId = ObjectId.Null
                                Select Case PrcOpt.ToUpper()
                                    Case "ATTACH"
                                        xRecId = DatBas.AttachXref(XrfPth, XrfNam)
                                    Case "OVERLAY"
                                        xRecId = DatBas.OverlayXref(XrfPth, XrfNam)
                                End Select
                                ' For a relative path, the stored PathName is recomputed from the
                                ' active drawing's full file name to the picked file, which needs
                                ' a write open of the new record.
                                If PthTyp.ToUpper() = "RELATIVE" AndAlso Not xRecId.IsNull Then
                                    Dim XrfRec As BlockTableRecord = TrnAct.GetObject(xRecId, OpenMode.ForWrite)
                                    XrfRec.PathName = SupGenSystem.GetRelativePath(SupExtEditor.FullName(SupExtEditor.ActEdt()), XrfPth)
                                End If
                                ' The node key is the id's string and the image key is "XrfItm",
                                ' so selecting it or right-clicking it reaches the xref item
                                ' branches above.
                                NewNod = XrfTop.Nodes.Add(xRecId.ToString(), XrfNam, "XrfItm", "XrfItm")
                                NewNod.Tag = xRecId
                                XrfIDs.Add(xRecId)
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Xref (" & XrfNam & ") Skipped, Name Already Exists !!!", True)
                            End If
                        Next
                        ' All new xrefs are resolved together once the loop ends, so their block
                        ' references below have content to display.
                        DatBas.ResolveXrefs(False, True)
                        ' The references go into whichever space is current, opened for write once
                        ' for the whole batch.
                        CurSpc = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForWrite)
                        For Each xRefId In XrfIDs
                            ' Every attached file gets one reference at the same insertion point,
                            ' scale and rotation.
                            BlkRef = New BlockReference(New Point3d(InsPnt.X, InsPnt.Y, InsPnt.Z), xRefId)
                            BlkRef.SetDatabaseDefaults(DatBas)
                            ' Colour index 256 means ByLayer.
                            BlkRef.ColorIndex = 256
                            ' The prompt takes degrees and Rotation wants radians: 90 becomes 90 ×
                            ' π / 180 ≈ 1.5708.
                            BlkRef.Rotation = RotAng * Math.PI / 180.0
                            BlkRef.ScaleFactors = New Scale3d(SclFac, SclFac, SclFac)
                            CurSpc.AppendEntity(BlkRef)
                            TrnAct.AddNewlyCreatedDBObject(BlkRef, True)
                        Next
                        ' Sorting puts the new xref nodes among the existing ones in name order.
                        TreVue.Sort()
                    End If
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Binds every listed xref in one call, with True asking for insert-style binding.
    ''' </summary>
    Private Sub XrfBna_Click(sender As Object, e As EventArgs) Handles XrfBna.Click
        Dim XrfIDs As New ObjectIdCollection
        ' The child nodes are copied to a list first, because removing nodes from the collection
        ' being iterated would break the loop.
        For Each xNode As TreeNode In XrfTop.Nodes.Cast(Of TreeNode)().ToList()
            Dim xRecId As ObjectId = xNode.Tag
            XrfIDs.Add(xRecId)
            TreVue.Nodes.Remove(xNode)
        Next
        DatBas.BindXrefs(XrfIDs, True)
        ' The grid is cleared since the node it showed may no longer exist.
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Binds only the selected node, which is an xref item because this entry sits on the xref item
    ''' menu.
    ''' </summary>
    Private Sub XrfBni_Click(sender As Object, e As EventArgs) Handles XrfBni.Click
        Dim xRecId As ObjectId = TreVue.SelectedNode.Tag
        Dim XrfIDs As New ObjectIdCollection({xRecId})
        DatBas.BindXrefs(XrfIDs, True)
        TreVue.Nodes.Remove(TreVue.SelectedNode)
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Detaches each xref one at a time and drops its node, again iterating over a copied list of
    ''' nodes.
    ''' </summary>
    Private Sub XrfDea_Click(sender As Object, e As EventArgs) Handles XrfDea.Click
        For Each xNode As TreeNode In XrfTop.Nodes.Cast(Of TreeNode)().ToList()
            Dim xRecId As ObjectId = xNode.Tag
            DatBas.DetachXref(xRecId)
            TreVue.Nodes.Remove(xNode)
        Next
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Detaches the selected xref, then removes its node and clears the grid that was showing it.
    ''' </summary>
    Private Sub XrfDei_Click(sender As Object, e As EventArgs) Handles XrfDei.Click
        Dim xRecId As ObjectId = TreVue.SelectedNode.Tag
        DatBas.DetachXref(xRecId)
        TreVue.Nodes.Remove(TreVue.SelectedNode)
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

#End Region

End Class
