' A dialog that loads a drawing file into a separate database, lists that file's UCS records,
' shows the origin and axes of a single selected record, and copies the selected records into the
' active document's UCS table. FilSel_Click fills DatBas and the list. Accept_Click and the
' selection handler both read from DatBas. Closing the form disposes it. Accept only copies after
' a file has been loaded; otherwise it just closes the form.
Imports System.IO
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices

Public Class DwgImpUCS
    ''' <summary>
    ''' Passed to ShowHelp to pick this form's help topic.
    ''' </summary>
    Dim ObjKey As String = "DwgImpUcs"
    ''' <summary>
    ''' Side database read from the chosen file. The form owns it and disposes it when another file
    ''' is loaded or when the form closes.
    ''' </summary>
    Dim DatBas As Database

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' No file loaded means there is nothing to copy from.
        If DatBas Is Nothing Then
            Me.Close()
            Return
        End If
        Using trx As Transaction = DatBas.TransactionManager.StartTransaction()
            Dim IdMap As New IdMapping

            Dim UcsTable As UcsTable = DatBas.UcsTableId.GetObject(OpenMode.ForRead)
            Dim idsCopy As New ObjectIdCollection()

            ' Looks up each highlighted name in the source UCS table to collect its object ID.
            For i As Integer = 0 To UcsLst.Items.Count - 1

                If UcsLst.GetSelected(i) Then
                    Dim ucsname As String = UcsLst.Items(i)
                    Dim uct As UcsTableRecord = trx.GetObject(UcsTable(ucsname), OpenMode.ForRead)
                    idsCopy.Add(uct.ObjectId)
                End If
            Next

            Dim idb As Database = Application.DocumentManager.MdiActiveDocument.Database
            ' Copies the records across databases into the active drawing's UCS table. Replace
            ' overwrites a record of the same name already there. IdMap receives the
            ' source-to-clone ID pairs. If nothing is selected, the collection is empty.
            DatBas.WblockCloneObjects(idsCopy, idb.UcsTableId, IdMap, DuplicateRecordCloning.Replace, False)
            trx.Commit()
        End Using
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DwgImportUCS_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DatBas IsNot Nothing Then
            DatBas.Dispose()
        End If
    End Sub

    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click
        Using FD As New OpenFileDialog
            FD.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            FD.Title = "Select Drawing File"
            If FD.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Clearing first keeps names from a previously loaded file out of the list.
                UcsLst.Items.Clear()
                PrcFil.Text = FD.FileName
                If DatBas IsNot Nothing Then
                    DatBas.Dispose()
                End If
                ' Creates an empty database with no default objects and not bound to a document,
                ' so ReadDwgFile can fill it. ReadWrite sharing lets the file open even while
                ' others hold it.
                DatBas = New Database(False, False)
                DatBas.ReadDwgFile(FD.FileName, FileShare.ReadWrite, False, Nothing)

                Using trx As Transaction = DatBas.TransactionManager.StartTransaction()
                    Dim UcsTableId As ObjectId = DatBas.UcsTableId
                    Dim UcsTable As UcsTable = CType(UcsTableId.GetObject(OpenMode.ForRead), UcsTable)

                    For Each UcsId As ObjectId In UcsTable
                        Dim Ucs As UcsTableRecord = CType(trx.GetObject(UcsId, OpenMode.ForRead), UcsTableRecord)
                        UcsLst.Items.Add(Ucs.Name)
                    Next
                End Using
            End If
        End Using
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub UcsLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UcsLst.SelectedIndexChanged
        ' Only exactly one selection shows values. Zero or several selections, for example two,
        ' set all nine boxes to "varies".
        If UcsLst.SelectedItems.Count = 1 Then
            Using trx As Transaction = DatBas.TransactionManager.StartTransaction()
                Dim UcsTable As UcsTable = CType(DatBas.UcsTableId.GetObject(OpenMode.ForRead), UcsTable)
                ' With one item selected, UcsLst.Text is that item's name, which is used as the
                ' table key.
                Dim Ucs As UcsTableRecord = trx.GetObject(UcsTable.Item(UcsLst.Text), OpenMode.ForRead)
                ' The Hor, Ver and Elv boxes take the X, Y and Z components.
                OrgHor.Text = Ucs.Origin.X.ToString
                OrgVer.Text = Ucs.Origin.Y.ToString
                OrgElv.Text = Ucs.Origin.Z.ToString
                XaxHor.Text = Ucs.XAxis.X.ToString
                XaxVer.Text = Ucs.XAxis.Y.ToString
                XaxElv.Text = Ucs.XAxis.Z.ToString
                YaxHor.Text = Ucs.YAxis.X.ToString
                YaxVer.Text = Ucs.YAxis.Y.ToString
                YaxElv.Text = Ucs.YAxis.Z.ToString
            End Using
        Else
            OrgHor.Text = "varies"
            OrgVer.Text = "varies"
            OrgElv.Text = "varies"
            XaxHor.Text = "varies"
            XaxVer.Text = "varies"
            XaxElv.Text = "varies"
            YaxHor.Text = "varies"
            YaxVer.Text = "varies"
            YaxElv.Text = "varies"
        End If
    End Sub

End Class
