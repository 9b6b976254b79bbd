' Renames a registered application entry in the active drawing's RegApp table. On load, OldNam is
' filled with every entry except ACAD, sorted. Picking one copies its name into NewNam for
' editing. Accept checks the new name and rejects one already in the list. It then renames the
' record inside a transaction, echoes the change and closes.
Imports Teigha.DatabaseServices

Public Class AppIdRename
    Dim ObjKey As String = "GenAidRen" ' Holds the help file keyword
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' Nothing happens unless an old name is chosen and IsValid accepts the new one; this
        ' handler shows no message for either failure.
        If OldNam.Text <> "" AndAlso IsValid(NewNam.Text) Then
            ' Uses the names loaded into the list, which leaves out ACAD, and compares them
            ' case-sensitively.
            If Not OldNam.Items.Contains(NewNam.Text) Then
                Dim CurDwg As Teigha.DatabaseServices.Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using CurTrs As Teigha.DatabaseServices.Transaction = CurDwg.TransactionManager.StartTransaction
                    Using AppTab As RegAppTable = CType(CurTrs.GetObject(CurDwg.RegAppTableId, OpenMode.ForRead, False), RegAppTable)
                        ' The table indexer finds the record by its old name, and it is opened for
                        ' write so Name can be changed.
                        Using AppRec As RegAppTableRecord = CType(CurTrs.GetObject(AppTab(OldNam.Text), OpenMode.ForWrite), RegAppTableRecord)
                            AppRec.Name = NewNam.Text
                        End Using
                    End Using
                    ' Without Commit, disposing the transaction throws away the rename.
                    CurTrs.Commit()
                End Using
                EchoString(ActEdt, "DS> AppID [" & OldNam.Text & "] renamed to [" & NewNam.Text & "]", True)
                Me.Close()
            Else
                MsgBox("Duplicate Name Specified", MsgBoxStyle.Exclamation, Me.Text)
            End If
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CurDwg As Teigha.DatabaseServices.Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using CurTrs As Teigha.DatabaseServices.Transaction = CurDwg.TransactionManager.StartTransaction
            Dim AppTab As RegAppTable = CurTrs.GetObject(CurDwg.RegAppTableId, Teigha.DatabaseServices.OpenMode.ForRead)
            For Each AppId As Teigha.DatabaseServices.ObjectId In AppTab
                Using AppRec As RegAppTableRecord = CurTrs.GetObject(AppId, OpenMode.ForRead)
                    ' Leaving out ACAD keeps it from being offered for renaming.
                    If AppRec.Name <> "ACAD" Then OldNam.Items.Add(AppRec.Name)
                End Using
            Next
            OldNam.Sorted = True
        End Using
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub OldNam_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OldNam.SelectedIndexChanged
        ' Starts the new name as a copy of the old one, ready for editing.
        NewNam.Text = OldNam.Text
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
