' Button handlers that reload or unload external references in DatBas through Teigha's
' DatabaseServices API, each reading ObjectIds from tree node Tags and passing them as an
' ObjectIdCollection.
Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    Private Sub XrfRei_Click(sender As Object, e As EventArgs) Handles XrfRei.Click
        ' Requires a selected node whose Tag holds an ObjectId.
        Dim IdXrf As Teigha.DatabaseServices.ObjectId = CType(TreVue.SelectedNode.Tag, Teigha.DatabaseServices.ObjectId)
        Dim IdArr(0) As Teigha.DatabaseServices.ObjectId
        IdArr(0) = IdXrf
        Dim IdCol As New Teigha.DatabaseServices.ObjectIdCollection(IdArr)
        DatBas.ReloadXrefs(IdCol)
    End Sub

    Private Sub XrfUna_Click(sender As Object, e As EventArgs) Handles XrfUna.Click
        Dim IdCol As New Teigha.DatabaseServices.ObjectIdCollection()
        ' Takes every direct child of XrfTop, so all listed xrefs are unloaded in one call.
        For Each XrfTre As TreeNode In XrfTop.Nodes
            Dim IdXrf As Teigha.DatabaseServices.ObjectId = CType(XrfTre.Tag, Teigha.DatabaseServices.ObjectId)
            IdCol.Add(IdXrf)
        Next
        DatBas.UnloadXrefs(IdCol)
    End Sub

    Private Sub XrfUni_Click(sender As Object, e As EventArgs) Handles XrfUni.Click
        Dim IdXrf As Teigha.DatabaseServices.ObjectId = CType(TreVue.SelectedNode.Tag, Teigha.DatabaseServices.ObjectId)
        Dim IdArr(0) As Teigha.DatabaseServices.ObjectId
        IdArr(0) = IdXrf
        Dim IdCol As New Teigha.DatabaseServices.ObjectIdCollection(IdArr)
        DatBas.UnloadXrefs(IdCol)
        ' Only this handler then calls PrcGrd_ShowRecord, passing Nothing for both arguments.
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

End Class
