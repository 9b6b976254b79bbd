' Lets the user pick a drawing file, reads it into a separate database, lists that file's UCS
' names, shows the origin and axes of a single selected UCS, and copies the selected UCS records
' into the active document's UCS table. DatBas is the shared state: the file button creates it,
' the list and accept handlers read it, and it is disposed when another file is picked or the form
' closes. Records are looked up by the names shown in the list, so the list text must match the
' table's record names.
Imports Teigha.DatabaseServices

Public Class DwgImpUCS
#Region "Variables"
    ''' <summary>
    ''' Key handed to the help call to choose this form's help topic.
    ''' </summary>
    Dim ObjKey As String = "DwgImpUcs"
    ''' <summary>
    ''' Side database for the chosen file; it stays Nothing until a file is read, which Accept
    ''' checks before copying.
    ''' </summary>
    Dim DatBas As Database
#End Region

#Region "Execution"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' With no file read there is nothing to copy, so the form just closes.
        If DatBas Is Nothing Then
            Me.Close()
            Exit Sub
        End If

        Using Trans = DatBas.TransactionManager.StartTransaction
            Dim UcsTbl As Teigha.DatabaseServices.UcsTable = DatBas.UcsTableId.GetObject(OpenMode.ForRead)

            Dim idc As New ObjectIdCollection
            ' Gathers the ids of every selected name from the source table, so several selections
            ' are copied together in one clone call.
            For I01 = 0 To UcsLst.Items.Count - 1
                If UcsLst.GetSelected(I01) Then
                    Dim UcsNam As String = UcsLst.Items(I01)
                    Dim Ucs As UcsTableRecord = Trans.GetObject(UcsTbl.Item(UcsNam), OpenMode.ForRead)
                    idc.Add(Ucs.ObjectId)
                End If
            Next

            Dim ActDb As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            ' Replace makes a UCS with the same name already in the active drawing take the values
            ' from the file instead of being kept.
            DatBas.WblockCloneObjects(idc, ActDb.UcsTableId, New IdMapping, DuplicateRecordCloning.Replace, False)
            Trans.Commit()
        End Using
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DwgImportUCS_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close path, including Accept and Cancel, so the side database is released
        ' once the form goes away.
        If DatBas IsNot Nothing Then DatBas.Dispose()
    End Sub

    Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click
        Using FolDlg As OpenFileDialog = New OpenFileDialog
            FolDlg.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            FolDlg.Title = "Select Drawing File"
            If FolDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Clearing first keeps names from an earlier file out of the list.
                UcsLst.Items.Clear()
                PrcFil.Text = FolDlg.FileName
                ' Only one side database is held at a time; the previous file's one is freed
                ' before the new one is read.
                If DatBas IsNot Nothing Then DatBas.Dispose()
                DatBas = New Database(False, False)
                DatBas.ReadDwgFile(FolDlg.FileName, IO.FileShare.ReadWrite, False, Nothing)
                Using Trans As Transaction = DatBas.TransactionManager.StartTransaction
                    Dim UcsTblId As ObjectId = DatBas.UcsTableId
                    Dim UcsTbl As UcsTable = UcsTblId.GetObject(OpenMode.ForRead)
                    For Each ObjId As ObjectId In UcsTbl
                        Dim UcsTblRec As UcsTableRecord = Trans.GetObject(ObjId, OpenMode.ForRead)
                        UcsLst.Items.Add(UcsTblRec.Name)
                    Next
                End Using
            End If
        End Using
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub UcsLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UcsLst.SelectedIndexChanged
        ' Values are shown only when exactly one name is selected; with zero or several selected,
        ' every field reads "varies".
        Dim I01 As Integer = UcsLst.SelectedItems.Count
        If I01 = 1 Then
            Using Trans As Transaction = DatBas.TransactionManager.StartTransaction
                Dim UcsTbl As Teigha.DatabaseServices.UcsTable = DatBas.UcsTableId.GetObject(OpenMode.ForRead)
                Dim Ucs As UcsTableRecord = Trans.GetObject(UcsTbl.Item(UcsLst.Text), OpenMode.ForRead)
                Me.OrgHor.Text = Ucs.Origin.X.ToString
                Me.OrgVer.Text = Ucs.Origin.Y.ToString
                Me.OrgElv.Text = Ucs.Origin.Z.ToString
                Me.XaxHor.Text = Ucs.XAxis.X.ToString
                Me.XaxVer.Text = Ucs.XAxis.Y.ToString
                Me.XaxElv.Text = Ucs.XAxis.Z.ToString
                Me.YaxHor.Text = Ucs.YAxis.X.ToString
                Me.YaxVer.Text = Ucs.YAxis.Y.ToString
                Me.YaxElv.Text = Ucs.YAxis.Z.ToString
            End Using
        Else
            Me.OrgHor.Text = "varies"
            Me.OrgVer.Text = "varies"
            Me.OrgElv.Text = "varies"
            Me.XaxHor.Text = "varies"
            Me.XaxVer.Text = "varies"
            Me.XaxElv.Text = "varies"
            Me.YaxHor.Text = "varies"
            Me.YaxVer.Text = "varies"
            Me.YaxElv.Text = "varies"
        End If
    End Sub

#End Region

End Class
