' Click handlers for the form's external-reference buttons, each working on the ObjectId that a
' tree node keeps in its Tag. One handler switches the stored paths of the top-level xrefs under
' XrfTop between relative and absolute, then resolves the xrefs and redraws the grid. The others
' reload or unload either all XrfTop children or only the node selected in TreVue. All of them act
' through the shared TrnAct and DatBas members.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports SysCad = System.Diagnostics
Imports SysWin = System.Windows
Imports WinForm = System.Windows.Forms

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

' Declarations

    '=======================<summary>XREFERENCES TAB OBJECTS


    Private Sub XrfPta_Click(sender As Object, e As System.EventArgs) Handles XrfPta.Click
        ' The prompt defaults to "Relative"; the loop below runs only if IsValid accepts the
        ' reply.
        Dim ModPat As String = AcdApp.PmtGetKeyWord("DS> Set Paths to ", "Absolute Relative", "Relative", False)
        If SupExtStrings.IsValid(ModPat) Then
            Dim BlkRec As BlockTableRecord
            Dim CurDws As String
            For Each OldNod As WinForm.TreeNode In XrfTop.Nodes
                Dim BltRcd As ObjectId = OldNod.Tag
                ' Each record is opened for write so its PathName can be changed in place.
                BlkRec = CType(TrnAct.GetObject(BltRcd, OpenMode.ForWrite), BlockTableRecord)
                CurDws = SupExtEditor.FullName(SupExtEditor.ActEdt)
                ' Each choice converts only paths not already in that form, so running the same
                ' choice twice leaves the paths as they are.
                Select Case ModPat
                    Case "Absolute"
                        If SupGenSystem.IsRelativeName(BlkRec.PathName) Then
                            ' The current drawing's full name is the base used to rebuild the
                            ' path.
                            BlkRec.PathName = SupGenSystem.GetRelativeRev(CurDws, BlkRec.PathName)
                        End If
                    Case "Relative"
                        If Not SupGenSystem.IsRelativeName(BlkRec.PathName) Then
                            BlkRec.PathName = SupGenSystem.GetRelativePath(CurDws, BlkRec.PathName)
                        End If
                End Select
            Next

            ' Resolving runs once, after every path is changed, so that each xref is looked up
            ' through its new path before the grid is refreshed.
            DatBas.ResolveXrefs(False, False)
            ' Display Data in Grid View
            PrcGrd_ShowTable(XrfTop, XrfLst)
        End If
    End Sub

    '=================================<summary> XREF REAL LOAD REFERENCES
    Private Sub XrfRea_Click(sender As Object, e As System.EventArgs) Handles XrfRea.Click
        ' Gathers every top-level xref so that one call reloads them all.
        Dim XrfObj As ObjectIdCollection = New ObjectIdCollection
        For Each SelNod As WinForm.TreeNode In XrfTop.Nodes
            Dim BltRcd As ObjectId = SelNod.Tag
            XrfObj.Add(BltRcd)
        Next
        DatBas.ReloadXrefs(XrfObj)
    End Sub

    Private Sub XrfRei_Click(sender As Object, e As System.EventArgs) Handles XrfRei.Click
        Dim XrfObj As ObjectIdCollection
        ' Works only on the node selected in TreVue; its Tag must hold the block record's
        ' ObjectId.
        Dim SelNod As WinForm.TreeNode = TreVue.SelectedNode
        Dim BltRcd As ObjectId = SelNod.Tag
        XrfObj = New ObjectIdCollection(New ObjectId() {BltRcd})
        DatBas.ReloadXrefs(XrfObj)
    End Sub

    Private Sub XrfUna_Click(sender As Object, e As System.EventArgs) Handles XrfUna.Click
        Dim XrfObj As ObjectIdCollection = New ObjectIdCollection
        For Each SelNod As WinForm.TreeNode In XrfTop.Nodes
            Dim BltRcd As ObjectId = SelNod.Tag
            XrfObj.Add(BltRcd)
        Next
        DatBas.UnloadXrefs(XrfObj)
    End Sub

    Private Sub XrfUni_Click(sender As Object, e As System.EventArgs) Handles XrfUni.Click
        Dim XrfObj As ObjectIdCollection
        Dim SelNod As WinForm.TreeNode = TreVue.SelectedNode
        Dim BltRcd As ObjectId = SelNod.Tag
        XrfObj = New ObjectIdCollection(New ObjectId() {BltRcd})
        DatBas.UnloadXrefs(XrfObj)
        ' Only the single-unload handler refreshes the record view, passing Nothing for both
        ' arguments.
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

End Class
