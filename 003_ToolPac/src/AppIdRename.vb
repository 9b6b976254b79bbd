' Lets the user rename a registered application name in the active drawing's RegApp table. On load
' it fills the OldNam list with every record name except ACAD, sorted, and picking an entry copies
' it into NewNam for editing. Accept validates the new name, refuses one already listed or equal
' to ACAD, renames the record inside a transaction, echoes the change to the command line and
' closes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Linq


Public Class AppIdRename

    ''' <summary>
    ''' Key passed to ShowHelp when the help button is clicked.
    ''' </summary>
    Dim ObjKey As String = "GenAidRen"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        If Not IsValid(Me.NewNam.Text) Then Exit Sub
        ' A name typed in the box that does not exactly match a listed entry ends the click here
        ' without a message.
        If Not OldNam.Items.Contains(Me.OldNam.Text) Then Exit Sub

        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
        ' Duplicates are checked against the other listed names and the reserved name, ignoring
        ' case; the unedited old name is refused too, a change of its case is not.
        If Not OldNam.Items.Contains(Me.NewNam.Text) AndAlso Not OldNam.Items.Cast(Of String)().Any(Function(s) s <> Me.OldNam.Text AndAlso String.Equals(s, Me.NewNam.Text, StringComparison.OrdinalIgnoreCase)) AndAlso Not String.Equals(Me.NewNam.Text, "ACAD", StringComparison.OrdinalIgnoreCase) Then
            acCurDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using acLyrTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                Using acRegAppTbl As RegAppTable = acLyrTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead, False)

                    ' The old name matched an entry loaded at form start, so the lookup expects
                    ' that record to exist; opening it for write lets the new Name be saved by the
                    ' Commit below.
                    Using acRegAppRcd As RegAppTableRecord = acLyrTrans.GetObject(acRegAppTbl.Item(Me.OldNam.Text), OpenMode.ForWrite)

                        acRegAppRcd.Name = Me.NewNam.Text
                    End Using
                End Using
                ' Save changes and dispose of the transaction
                acLyrTrans.Commit()
            End Using
            Dim Objeditor As Editor = ActEdt()
            ' OldNam.Text still holds the original name here, since only the table record was
            ' renamed, not the list entry.
            EchoString(Objeditor, "DS> AppID [" + Me.OldNam.Text + "] renamed to [" + Me.NewNam.Text + "]", True)
            Me.Close()
        Else
            Dim msg As String = "Duplicate Name Specified"
            MsgBox(msg, MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim acCurDb As Database
        acCurDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim acRegAppTbl As RegAppTable
        Dim acRegAppId As ObjectId
        Dim acRegAppRcd As RegAppTableRecord
        Using acLyrTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            acRegAppTbl = acLyrTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

            For Each acRegAppId In acRegAppTbl
                acRegAppRcd = acLyrTrans.GetObject(acRegAppId, OpenMode.ForRead)
                Using acRegAppRcd
                    ' This comparison is exact and case-sensitive, so only the entry spelled
                    ' exactly ACAD is kept out of the list.
                    If acRegAppRcd.Name <> "ACAD" Then
                        OldNam.Items.Add(acRegAppRcd.Name)
                    End If
                End Using

            Next
            ' Setting Sorted after the list is filled reorders all items alphabetically.
            OldNam.Sorted = True
        End Using

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub OldNam_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OldNam.SelectedIndexChanged
        ' Prefills the new name so the user edits from the current spelling, for example to change
        ' only its case.
        NewNam.Text = OldNam.Text
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub
End Class
