' Manages the drawing's external references from the ObjManager form, using the Teigha database
' DatBas and the open transaction TrnAct. Each xref appears as a child node of XrfTop whose Tag
' holds the ObjectId of its block definition, and every handler reads that Tag to find the xref to
' act on. Attaching or overlaying prompts for files and a path style, creates the definitions and
' tree nodes, rewrites their paths, resolves them, and then places references in the current
' space. Handlers ending in "a" act on every node under XrfTop, while those ending in "i" act on
' TreVue.SelectedNode; most of them then refresh the grid.
Imports ToolPac.Get_Data

Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports MgdComp = Teigha

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

#Region " Declarations "

#End Region

#Region " Xref Functions "

    ''' <summary>
    ''' Only "ATTACH" or "OVERLAY" in PrcOpt, compared case-insensitively, picks a creation method.
    ''' </summary>
    Private Sub XrfAttachOverlay(ByVal PrcOpt As String)
        Using XrfDlg = New OpenFileDialog
            With XrfDlg
                .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
                .Title = "Select Drawings to Attach"
                .Multiselect = True
            End With
            If XrfDlg.ShowDialog <> DialogResult.OK Then Exit Sub
            ' The path keyword defaults to Relative, and an invalid reply ends the command before
            ' anything is created.
            Dim PthOpt As String = AcdApp.PmtGetKeyWord("DS> Set Paths to ",
                                                              "Absolute Relative",
                                                              "Relative", False)
            If Not SupExtStrings.IsValid(PthOpt) Then Exit Sub
            Dim PrsTrg = New GenTypeDef.PointXYZ
            Dim NewScl As Double = 1
            Dim NewRot As Double = 0
            Dim PmtSta = True
            ' Placement is asked for only when exactly one file is chosen; with several files
            ' every reference gets PrsTrg as built, scale 1 and rotation 0.
            If XrfDlg.FileNames.Length = 1 Then
                ' A cancel at any of the three prompts leaves PmtSta False, so the command ends
                ' before any xref is created.
                If AcdApp.PmtGetPoint("DS> Insertion Point: ", New GenTypeDef.PointXYZ, PrsTrg, False, False) Then
                    If AcdApp.PmtGetReal("DS> Scale Factor: ", NewScl, NewScl) Then
                        PmtSta = AcdApp.PmtGetReal("DS> Rotation Angle: ", NewRot, NewRot)
                    Else
                        PmtSta = False
                    End If
                Else
                    PmtSta = False
                End If
            End If
            If Not PmtSta Then Exit Sub
            Dim NewXrf As ObjectId
            Dim XrfAry As New ObjectIdCollection
            Dim XrfNam As String
            For Each NewDwg In XrfDlg.FileNames
                XrfNam = System.IO.Path.GetFileNameWithoutExtension(NewDwg)
                Dim XrfFnd As Boolean = False
                ' Names match case-insensitively against existing nodes, so "Site.dwg" is skipped
                ' if a node "SITE" exists. Nodes are added inside this loop, so a second selected
                ' file with the same name from another folder is also skipped.
                For Each XrfNde As TreeNode In XrfTop.Nodes
                    If XrfNde.Text.ToUpper = XrfNam.ToUpper Then
                        XrfFnd = True
                        Exit For
                    End If
                Next
                If Not XrfFnd Then
                    NewXrf = ObjectId.Null
                    Select Case PrcOpt.ToUpper
                        Case "ATTACH" : NewXrf = DatBas.AttachXref(NewDwg, XrfNam)
                        Case "OVERLAY" : NewXrf = DatBas.OverlayXref(NewDwg, XrfNam)
                    End Select
                    ' The node key is the ObjectId text, and the Tag keeps the ObjectId that the
                    ' other handlers read back.
                    With XrfTop.Nodes.Add(NewXrf.ToString, XrfNam, "XrfItm", "XrfItm")
                        .Tag = NewXrf
                    End With
                    XrfAry.Add(NewXrf)
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Xref (" & XrfNam & ") Skipped, Name Already Exists !!!", True)
                End If
            Next
            ' Paths are rewritten against the active drawing's full name, and only for the xrefs
            ' created in this run.
            Dim CurPth As String = SupExtEditor.FullName(SupExtEditor.ActEdt)
            For Each XrfId As ObjectId In XrfAry
                Dim XrfBtr As BlockTableRecord = TrnAct.GetObject(XrfId, OpenMode.ForWrite)
                Select Case PthOpt
                    Case "Absolute" : If SupGenSystem.IsRelativeName(XrfBtr.PathName) Then XrfBtr.PathName = SupGenSystem.GetRelativeRev(CurPth, XrfBtr.PathName)
                    Case "Relative" : If Not SupGenSystem.IsRelativeName(XrfBtr.PathName) Then XrfBtr.PathName = SupGenSystem.GetRelativePath(CurPth, XrfBtr.PathName)
                End Select
            Next
            ' With doNewOnly set to True, only the newly added xrefs are resolved, so their
            ' definitions are loaded before any reference to them is placed.
            DatBas.ResolveXrefs(False, True)
            Dim MspBtr As BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForWrite)
            For Each XrfId As ObjectId In XrfAry
                Dim PlcIdx As New BlockReference(New Point3d(PrsTrg.X, PrsTrg.Y, PrsTrg.Z), XrfId)
                PlcIdx.SetDatabaseDefaults(DatBas)
                ' ColorByLayer makes the reference take its colour from its layer.
                PlcIdx.ColorIndex = SupExtColorAcd.ColorByLayer
                ' The rotation value is entered in degrees and converted, since
                ' BlockReference.Rotation is in radians.
                PlcIdx.Rotation = NewRot * Math.PI / 180
                ' The single factor is applied to X, Y and Z, so 2 gives (2, 2, 2).
                PlcIdx.ScaleFactors = New Scale3d(NewScl, NewScl, NewScl)
                MspBtr.AppendEntity(PlcIdx)
                ' Registering the entity with TrnAct makes it commit or roll back with that
                ' transaction.
                TrnAct.AddNewlyCreatedDBObject(PlcIdx, True)
            Next
            TreVue.Sort()
        End Using
    End Sub

    ''' <summary>
    ''' ToArray copies the node list, because nodes are removed inside the loop. The True argument
    ''' to BindXrefs asks for insert-style binding.
    ''' </summary>
    Private Sub XrfBna_Click(sender As Object, e As EventArgs) Handles XrfBna.Click
        Dim XrfAry = New ObjectIdCollection
        For Each XrfNde As TreeNode In XrfTop.Nodes.Cast(Of TreeNode).ToArray
            Dim XrfId As ObjectId = XrfNde.Tag
            XrfAry.Add(XrfId)
            TreVue.Nodes.Remove(XrfNde)
        Next
        DatBas.BindXrefs(XrfAry, True)
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' This needs a selected node whose Tag holds an xref ObjectId.
    ''' </summary>
    Private Sub XrfBni_Click(sender As Object, e As EventArgs) Handles XrfBni.Click
        Dim XrfId As ObjectId = TreVue.SelectedNode.Tag
        Dim XrfAry = New ObjectIdCollection({XrfId})
        DatBas.BindXrefs(XrfAry, True)
        TreVue.Nodes.Remove(TreVue.SelectedNode)
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Each xref is detached and its node removed one at a time, working over a copied node array.
    ''' </summary>
    Private Sub XrfDea_Click(sender As Object, e As EventArgs) Handles XrfDea.Click
        For Each XrfNde As TreeNode In XrfTop.Nodes.Cast(Of TreeNode).ToArray
            Dim XrfId As ObjectId = XrfNde.Tag
            DatBas.DetachXref(XrfId)
            TreVue.Nodes.Remove(XrfNde)
        Next
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    Private Sub XrfDei_Click(sender As Object, e As EventArgs) Handles XrfDei.Click
        Dim XrfId As ObjectId = TreVue.SelectedNode.Tag
        DatBas.DetachXref(XrfId)
        TreVue.Nodes.Remove(TreVue.SelectedNode)
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    Private Sub XrfPta_Click(sender As Object, e As EventArgs) Handles XrfPta.Click
        ' The keyword is asked for once and then applied to every xref listed under XrfTop.
        Dim AryOpt As String = AcdApp.PmtGetKeyWord("DS> Set Paths to ", "Absolute Relative", "Relative", False)
        If Not SupExtStrings.IsValid(AryOpt) Then Exit Sub
        For Each XrfNde As TreeNode In XrfTop.Nodes
            Dim XrfId As ObjectId = XrfNde.Tag
            Dim XrfBtr As BlockTableRecord = TrnAct.GetObject(XrfId, OpenMode.ForWrite)
            Dim CurPth As String = SupExtEditor.FullName(SupExtEditor.ActEdt)
            Select Case AryOpt
                Case "Absolute" : If SupGenSystem.IsRelativeName(XrfBtr.PathName) Then XrfBtr.PathName = SupGenSystem.GetRelativeRev(CurPth, XrfBtr.PathName)
                Case "Relative" : If Not SupGenSystem.IsRelativeName(XrfBtr.PathName) Then XrfBtr.PathName = SupGenSystem.GetRelativePath(CurPth, XrfBtr.PathName)
            End Select
        Next
        ' Passing False for doNewOnly resolves all xrefs after their paths change, and then the
        ' xref table is redrawn.
        DatBas.ResolveXrefs(False, False)
        PrcGrd_ShowTable(XrfTop, XrfLst)
    End Sub

    Private Sub XrfRea_Click(sender As Object, e As EventArgs) Handles XrfRea.Click
        Dim XrfAry = New ObjectIdCollection
        For Each XrfNde As TreeNode In XrfTop.Nodes
            Dim XrfId As ObjectId = XrfNde.Tag
            XrfAry.Add(XrfId)
        Next
        ' All listed xrefs are reloaded in one call, and their nodes stay in the tree.
        DatBas.ReloadXrefs(XrfAry)
    End Sub

    Private Sub XrfRei_Click(sender As Object, e As EventArgs) Handles XrfRei.Click
        Dim XrfId As ObjectId = TreVue.SelectedNode.Tag
        Dim XrfAry = New ObjectIdCollection({XrfId})
        DatBas.ReloadXrefs(XrfAry)
    End Sub

    Private Sub XrfUna_Click(sender As Object, e As EventArgs) Handles XrfUna.Click
        Dim XrfAry = New ObjectIdCollection
        For Each XrfNde As TreeNode In XrfTop.Nodes
            Dim XrfId As ObjectId = XrfNde.Tag
            XrfAry.Add(XrfId)
        Next
        ' All listed xrefs are unloaded in one call, and their nodes are kept so they can be
        ' reloaded later.
        DatBas.UnloadXrefs(XrfAry)
    End Sub

    Private Sub XrfUni_Click(sender As Object, e As EventArgs) Handles XrfUni.Click
        ' The selected node's Tag must be an xref ObjectId.
        Dim XrfId As ObjectId = TreVue.SelectedNode.Tag
        Dim XrfAry = New ObjectIdCollection({XrfId})
        DatBas.UnloadXrefs(XrfAry)
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

#End Region

End Class
