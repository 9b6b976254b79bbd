' Manages the active drawing's external references from the form's tree view: it attaches or
' overlays picked DWG files, and it binds, detaches, reloads or unloads them, either all at once
' or just the selected one, and switches their stored paths between absolute and relative. Each
' handler reads the xref's ObjectId from the Tag of a node under XrfTop and passes it to the
' matching Database method on DatBas. The handlers that bind or detach also remove the nodes.
' Objects are opened through TrnAct, so these handlers rely on that transaction being usable when
' they run.
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PrcOpt is matched case-insensitively against "ATTACH" and "OVERLAY" to choose between
    ''' AttachXref and OverlayXref.
    ''' </summary>
    Private Sub XrfAttachOverlay(ByVal PrcOpt As String)

        Using DlgBox As New OpenFileDialog
            DlgBox.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            DlgBox.Title = "Select Drawings to Attach"
            DlgBox.Multiselect = True

            If (DlgBox.ShowDialog = DialogResult.OK) Then
                ' The keyword prompt defaults to Relative, and nothing happens unless IsValid
                ' accepts the answer.
                Dim DlgOpt As String = AcdApp.PmtGetKeyWord("DS> Set Paths to ", "Absolute Relative", "Relative", False)
                If SupExtStrings.IsValid(DlgOpt) Then

                    Dim InsPnt As New GenTypeDef.PointXYZ()
                    Dim InsScl As Double = 1.0
                    Dim InsRot As Double = 0.0
                    Dim PmtSts As Boolean = True

                    ' Point, scale and rotation are asked for only when exactly one file is
                    ' picked. With several files, every reference uses the PointXYZ as
                    ' constructed, scale 1 and rotation 0. Cancelling any prompt clears PmtSts and
                    ' aborts the whole command.
                    If (DlgBox.FileNames.Length = 1) Then
                        If AcdApp.PmtGetPoint("DS> Insertion Point: ", Nothing, InsPnt, False, False) Then
                            If AcdApp.PmtGetReal("DS> Scale Factor: ", InsScl, InsScl) Then
                                PmtSts = AcdApp.PmtGetReal("DS> Rotation Angle: ", InsRot, InsRot)
                            Else
                                PmtSts = False
                            End If
                        Else
                            PmtSts = False
                        End If
                    End If

                    If (PmtSts) Then

                        Dim NewRef As ObjectId
                        Dim NewLst As New ObjectIdCollection()
                        Dim NewSpc As BlockTableRecord

                        For Each XrfDwg In DlgBox.FileNames

                            Dim XrfNam As String = Path.GetFileNameWithoutExtension(XrfDwg)
                            Dim XrfPrs As Boolean = False

                            ' Duplicates are found by comparing file names without extension,
                            ' case-insensitively, against the existing node texts. Each new node
                            ' is added with that text, so a second file with the same name later
                            ' in the same selection is also skipped, even if it sits in another
                            ' folder.
                            For Each TrvNod As TreeNode In XrfTop.Nodes
                                If (TrvNod.Text.ToUpper = XrfNam.ToUpper) Then
                                    XrfPrs = True
                                    Exit For
                                End If
                            Next

                            If (Not XrfPrs) Then
                                NewRef = ObjectId.Null

                                Select Case PrcOpt.ToUpper()
                                    Case "ATTACH"
                                        NewRef = DatBas.AttachXref(XrfDwg, XrfNam)
                                    Case "OVERLAY"
                                        NewRef = DatBas.OverlayXref(XrfDwg, XrfNam)
                                End Select

                                ' The relative path is worked out from the active drawing's full
                                ' file name, and it replaces the absolute path that was stored on
                                ' attach.
                                If (DlgOpt = "Relative") AndAlso (Not NewRef.IsNull) Then
                                    Dim XrfDef As BlockTableRecord = TrnAct.GetObject(NewRef, OpenMode.ForWrite)
                                    XrfDef.PathName = SupGenSystem.GetRelativePath(SupExtEditor.FullName(SupExtEditor.ActEdt()), XrfDwg)
                                End If

                                ' The node key is the id's string and the Tag holds the ObjectId
                                ' itself. Every other handler reads the id back from this Tag.
                                XrfTop.Nodes.Add(NewRef.ToString, XrfNam, "XrfItm", "XrfItm").Tag = NewRef
                                NewLst.Add(NewRef)
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Xref (" & XrfNam & ") Skipped, Name Already Exists !!!", True)
                            End If
                        Next

                        ' Only newly added xrefs are resolved (doNewOnly True), and this happens
                        ' before the block references are created.
                        DatBas.ResolveXrefs(False, True)
                        NewSpc = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForWrite)

                        For Each XrfId As ObjectId In NewLst
                            ' All new references share the one insertion point.
                            Dim XrfRef As New BlockReference(New Point3d(InsPnt.X, InsPnt.Y, InsPnt.Z), XrfId)

                            XrfRef.SetDatabaseDefaults(DatBas)
                            XrfRef.ColorIndex = ColorByLayer
                            ' The rotation is entered in degrees and stored in radians, so 90
                            ' becomes about 1.5708.
                            XrfRef.Rotation = InsRot * Math.PI / 180
                            XrfRef.ScaleFactors = New Scale3d(InsScl, InsScl, InsScl)

                            NewSpc.AppendEntity(XrfRef)
                            ' The entity is appended to the current space first and then
                            ' registered with the transaction, so it is committed together with
                            ' the rest of the work.
                            TrnAct.AddNewlyCreatedDBObject(XrfRef, True)
                        Next

                        TreVue.Sort()

                    End If
                End If
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Binds every xref under XrfTop with insert-style binding, then refreshes the record grid.
    ''' </summary>
    Private Sub XrfBna_Click(sender As Object, e As EventArgs)

        Dim BnaLst As New ObjectIdCollection

        ' ToList takes a snapshot, because removing nodes while enumerating the live collection
        ' would break the loop.
        For Each XrfNod As TreeNode In XrfTop.Nodes.Cast(Of TreeNode)().ToList()
            Dim XrfId As ObjectId = XrfNod.Tag
            BnaLst.Add(XrfId)
            TreVue.Nodes.Remove(XrfNod)
        Next

        DatBas.BindXrefs(BnaLst, True)
        Call PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Works on the selected node, whose Tag must hold an xref ObjectId.
    ''' </summary>
    Private Sub XrfBni_Click(sender As Object, e As EventArgs)

        Dim XrfId As ObjectId = TreVue.SelectedNode.Tag
        Dim XrfLst As New ObjectIdCollection(New ObjectId() {XrfId})

        DatBas.BindXrefs(XrfLst, True)
        TreVue.Nodes.Remove(TreVue.SelectedNode)
        Call PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Detaches every xref, iterating over a snapshot for the same reason as the bind-all handler.
    ''' </summary>
    Private Sub XrfDea_Click(sender As Object, e As EventArgs)

        For Each XrfNod As TreeNode In XrfTop.Nodes.Cast(Of TreeNode)().ToList()
            Dim XrfId As ObjectId = XrfNod.Tag
            DatBas.DetachXref(XrfId)
            TreVue.Nodes.Remove(XrfNod)
        Next

        Call PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    Private Sub XrfDei_Click(sender As Object, e As EventArgs)

        Dim XrfId As ObjectId = TreVue.SelectedNode.Tag

        DatBas.DetachXref(XrfId)
        TreVue.Nodes.Remove(TreVue.SelectedNode)
        Call PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Converts each stored path only when it is not already in the chosen form. Absolute paths are
    ''' rebuilt with GetRelativeRev against the active drawing's full name.
    ''' </summary>
    Private Sub XrfPta_Click(sender As Object, e As EventArgs)

        Dim DlgOpt As String = AcdApp.PmtGetKeyWord("DS> Set Paths to ", "Absolute Relative", "Relative", False)

        If SupExtStrings.IsValid(DlgOpt) Then
            For Each XrfNod As TreeNode In XrfTop.Nodes
                Dim XrfId As ObjectId = XrfNod.Tag
                Dim XrfDef As BlockTableRecord = TrnAct.GetObject(XrfId, OpenMode.ForWrite)
                Dim XrfAbs As String = SupExtEditor.FullName(SupExtEditor.ActEdt())

                Select Case DlgOpt
                    Case "Absolute"
                        If (SupGenSystem.IsRelativeName(XrfDef.PathName)) Then
                            XrfDef.PathName = SupGenSystem.GetRelativeRev(XrfAbs, XrfDef.PathName)
                        End If
                    Case "Relative"
                        If (Not SupGenSystem.IsRelativeName(XrfDef.PathName)) Then
                            XrfDef.PathName = SupGenSystem.GetRelativePath(XrfAbs, XrfDef.PathName)
                        End If
                End Select
            Next

            ' Resolves all xrefs, not only new ones, so that the changed paths are picked up, then
            ' redraws the table from XrfTop and XrfLst.
            DatBas.ResolveXrefs(False, False)
            Call PrcGrd_ShowTable(XrfTop, XrfLst)
        End If

    End Sub

    ''' <summary>
    ''' Reloads every listed xref. The tree and grid are left as they are.
    ''' </summary>
    Private Sub XrfRea_Click(sender As Object, e As EventArgs)

        Dim XrfLst As New ObjectIdCollection

        For Each XrfNod As TreeNode In XrfTop.Nodes
            Dim XrfId As ObjectId = XrfNod.Tag
            XrfLst.Add(XrfId)
        Next

        DatBas.ReloadXrefs(XrfLst)

    End Sub

    Private Sub XrfRei_Click(sender As Object, e As EventArgs)

        Dim XrfId As ObjectId = TreVue.SelectedNode.Tag
        Dim XrfLst As New ObjectIdCollection(New ObjectId() {XrfId})

        DatBas.ReloadXrefs(XrfLst)

    End Sub

    ''' <summary>
    ''' Unloads every listed xref without removing nodes or refreshing the grid.
    ''' </summary>
    Private Sub XrfUna_Click(sender As Object, e As EventArgs)

        Dim XrfLst As New ObjectIdCollection

        For Each XrfNod As TreeNode In XrfTop.Nodes
            Dim XrfId As ObjectId = XrfNod.Tag
            XrfLst.Add(XrfId)
        Next

        DatBas.UnloadXrefs(XrfLst)

    End Sub

    ''' <summary>
    ''' Unloads only the selected xref and then refreshes the record grid.
    ''' </summary>
    Private Sub XrfUni_Click(sender As Object, e As EventArgs)

        Dim XrfId As ObjectId = TreVue.SelectedNode.Tag
        Dim XrfLst As New ObjectIdCollection(New ObjectId() {XrfId})

        DatBas.UnloadXrefs(XrfLst)
        Call PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

End Class
