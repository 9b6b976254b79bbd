' Lets the user rename a registered application entry in the active drawing. On load, the form
' fills the old-name list from the drawing's registered application table, leaving out "ACAD".
' Picking an entry copies it into the new-name box for editing. Accept checks both names, renames
' the table record inside a committed transaction, reports the change on the command line and
' closes the form.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.Internal
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Public Class AppIdRename
    ''' <summary>
    ''' Key handed to ShowHelp by the help button.
    ''' </summary>
    Private ObjKey As String = "GenAidRen"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' If either name fails this check, the click does nothing and the form stays open.
        If SupExtStrings.IsValid(OldNam.Text) AndAlso SupExtStrings.IsValid(NewNam.Text) Then
            ' The list omits "ACAD", so it is checked on its own; names match regardless of case. An
            ' unedited new name equals the selected old name and is refused too.
            Dim dup As Boolean = OldNam.Items.Cast(Of String)().Any(Function(s) s <> OldNam.Text AndAlso String.Equals(s, NewNam.Text, StringComparison.OrdinalIgnoreCase))
            If dup OrElse NewNam.Text = OldNam.Text OrElse String.Equals(NewNam.Text, "ACAD", StringComparison.OrdinalIgnoreCase) Then
                MsgBox("Duplicate Name Specified", MsgBoxStyle.Exclamation, Me.Text)
            Else
                With Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                    Using trn As Transaction = .TransactionManager.StartTransaction
                        ' The table itself only needs reading; only the record being renamed is
                        ' opened for write.
                        Using regTbl As RegAppTable = trn.GetObject(.RegAppTableId, OpenMode.ForRead, False),
                            regTblRec As RegAppTableRecord = trn.GetObject(regTbl(Me.OldNam.Text), OpenMode.ForWrite)
                            regTblRec.Name = Me.NewNam.Text
                        End Using
                        ' Without the commit, disposing the transaction discards the rename.
                        trn.Commit()
                    End Using
                End With
                Dim ed As Editor = ActEdt()
                EchoString(ed, "DS> AppID [" & OldNam.Text & "] renamed to [" & NewNam.Text & "]", True)
                Close()
            End If
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        With Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Dim regTbl As RegAppTable
            Using trn As Transaction = .TransactionManager.StartTransaction
                regTbl = trn.GetObject(.RegAppTableId, OpenMode.ForRead)
                For Each regTblId As ObjectId In regTbl
                    Using regTblRec As RegAppTableRecord = trn.GetObject(regTblId, OpenMode.ForRead)
                        If regTblRec.Name <> "ACAD" Then
                            OldNam.Items.Add(regTblRec.Name)
                        End If
                    End Using
                Next
                ' Setting Sorted after the loop sorts the names already added.
                OldNam.Sorted = True
            End Using
        End With
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub
    Private Sub OldNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OldNam.SelectedIndexChanged
        ' Seeds the new name with the selection, so the user edits from the current name.
        Me.NewNam.Text = OldNam.Text
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
