' Routes mouse clicks on the tree view by the selected node's SelectedImageKey. A right click
' opens the context menu that matches that key at the cursor. A left double click runs the StaRes
' or FltRes click handler. Option Compare Text makes every key comparison here case-insensitive.
Option Compare Text


Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    Private Sub TreVue_MouseClick(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.MouseEventArgs _
                                  ) Handles TreVue.MouseClick
        If e.Button = MouseButtons.Right Then
            ' Menus are chosen from the selected node's key, so with no selection there is nothing
            ' to match.
            If TreVue.SelectedNode Is Nothing Then Exit Sub
            If TreVue.SelectedNode.SelectedImageKey = "StaCol" Then
                ' e.X and e.Y are relative to TreVue, and passing TreVue as the owner places the
                ' menu at the cursor.
                StaCol.Show(TreVue, New Point(e.X, e.Y))
            ElseIf TreVue.SelectedNode.SelectedImageKey = "StaItm" Then
                StaItm.Show(TreVue, New Point(e.X, e.Y))
            ElseIf TreVue.SelectedNode.SelectedImageKey = "FltCol" Then
                FltCol.Show(TreVue, New Point(e.X, e.Y))
            ElseIf FltLst.Contains(TreVue.SelectedNode.SelectedImageKey) Then
                FltItm.Show(TreVue, New Point(e.X, e.Y))
            End If
        End If
    End Sub
    Private Sub TreVue_MouseDoubleClick(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.MouseEventArgs _
                                        ) Handles TreVue.MouseDoubleClick
        If e.Button = MouseButtons.Left Then
            If TreVue.SelectedNode Is Nothing Then Exit Sub
            If TreVue.SelectedNode.SelectedImageKey = "StaItm" Then
                ' The handlers receive Nothing for sender and e, so they must not depend on either
                ' argument.
                StaRes_Click(Nothing, Nothing)
            ElseIf FltLst.Contains(TreVue.SelectedNode.SelectedImageKey) Then
                FltRes_Click(Nothing, Nothing)
            End If
        End If
    End Sub
End Class
