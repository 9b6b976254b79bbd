' Lets the user pick a DWG file, lists the named views it holds, and copies the chosen ones into
' the drawing open in the editor. Choosing a file loads it into the side database DatBas. The list
' then shows views that have no layout, or whose layout name also exists in the active drawing.
' Selecting views shows their geometry. Accept clones them across in one call, and closing the
' form disposes DatBas. A file must be loaded before Accept copies anything, since Accept only
' closes the form while DatBas is Nothing.
Imports System.Windows.Forms

Public Class DwgImpView

    ''' <summary>
    ''' Copies every selected view from the side database into the active drawing's view table in
    ''' one clone call, then closes the form.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
        If DatBas Is Nothing Then
            Me.Close()
            Exit Sub
        End If
        Using TrnSac As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction
            Dim AxiMap As New Teigha.DatabaseServices.IdMapping
            Dim VueTbl As Teigha.DatabaseServices.ViewTable = DatBas.ViewTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
            Dim ObjCol As New Teigha.DatabaseServices.ObjectIdCollection
            ' ActDbs is the drawing open in the editor and receives the clones, while DatBas is
            ' only read.
            Dim ActDbs As Teigha.DatabaseServices.Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

            For AxeInd As Integer = 0 To VueLst.Items.Count - 1 Step +1
                If VueLst.GetSelected(AxeInd) Then
                    Dim VueNam As String = CType(VueLst.Items.Item(AxeInd), String)
                    Dim VueRcd As Teigha.DatabaseServices.ViewTableRecord = TrnSac.GetObject(VueTbl.Item(VueNam), Teigha.DatabaseServices.OpenMode.ForRead)

                    ' A view tied to a paper-space layout needs its layout reference redirected.
                    ' Model-space views have no valid layout id and are cloned without a mapping.
                    If VueRcd.Layout.IsValid Then
                        Dim VueLay As Teigha.DatabaseServices.Layout = CType(TrnSac.GetObject(VueRcd.Layout, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.Layout)
                        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                        Using BlkTbl As Teigha.DatabaseServices.BlockTable = ActTrn.GetObject(ActDbs.BlockTableId, Teigha.DatabaseServices.OpenMode.ForRead)
                            For Each TblIdt As Teigha.DatabaseServices.ObjectId In BlkTbl
                                Dim TblRcd As Teigha.DatabaseServices.BlockTableRecord = ActTrn.GetObject(TblIdt, Teigha.DatabaseServices.OpenMode.ForRead)
                                If TblRcd.IsLayout Then
                                    Dim ActLay As Teigha.DatabaseServices.Layout = CType(ActTrn.GetObject(TblRcd.LayoutId, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.Layout)
                                    ' Layouts are matched by name ignoring case, so "Layout1"
                                    ' pairs with "LAYOUT1". The pair makes the clone point the
                                    ' copied view at the existing layout instead of bringing the
                                    ' source layout along.
                                    If ActLay.LayoutName.ToUpper = VueLay.LayoutName.ToUpper Then
                                        AxiMap.Add(New Teigha.DatabaseServices.IdPair(VueLay.Id, ActLay.Id, False, False, False))
                                    End If
                                End If
                            Next TblIdt
                        End Using
                        End Using
                    End If
                    ' Every selected view is queued, whether or not a matching layout was found.
                    ObjCol.Add(VueRcd.ObjectId)
                End If
            Next AxeInd

            ' Replace means a view with the same name already in the active drawing is overwritten
            ' by the incoming one.
            DatBas.WblockCloneObjects(ObjCol, ActDbs.ViewTableId, AxiMap, Teigha.DatabaseServices.DuplicateRecordCloning.Replace, False)
            TrnSac.Commit()
        End Using
        Me.Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Releases the side database whenever the form closes, whether through Accept, Cancel or the
    ''' window itself.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not DatBas Is Nothing Then DatBas.Dispose()
    End Sub
    ''' <summary>
    ''' Loads the chosen drawing into DatBas and fills the list with the names of its views that can
    ''' be placed in the active drawing.
    ''' </summary>
    Private Sub FilSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FilSel.Click
        Using FilDlg As New OpenFileDialog
            FilDlg.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            FilDlg.Title = "Select Drawing File"

            If FilDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                VueLst.Items.Clear()
                PrcFil.Text = FilDlg.FileName
                Me.Cursor = Cursors.WaitCursor
                Dim ActLay As New List(Of String)

                ' The active drawing's layout names are gathered first, because the filter below
                ' checks each view's layout against them.
                Using TrnSac As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    ActLay.AddRange(SupExtEditor.LayoutList(SupExtEditor.ActEdt).ToArray)
                    TrnSac.Commit()
                End Using

                ' Any earlier file's database is released before the new one replaces it, so only
                ' one side database is held at a time.
                If Not DatBas Is Nothing Then DatBas.Dispose()
                ' The database is built empty and then filled from disk. FileShare.ReadWrite lets
                ' a drawing that is open elsewhere still be read.
                DatBas = New Teigha.DatabaseServices.Database(False, False)
                DatBas.ReadDwgFile(FilDlg.FileName, System.IO.FileShare.ReadWrite, False, Nothing)
                Using TrnSac As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction
                    Dim VueTbl As Teigha.DatabaseServices.ViewTable = DatBas.ViewTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
                    For Each VueId As Teigha.DatabaseServices.ObjectId In VueTbl
                        Dim AddOk As Boolean = True
                        Dim VueRcd As Teigha.DatabaseServices.ViewTableRecord = TrnSac.GetObject(VueId, Teigha.DatabaseServices.OpenMode.ForRead)
                        If VueRcd.Layout.IsValid Then
                            Dim VueLay As Teigha.DatabaseServices.Layout = TrnSac.GetObject(VueRcd.Layout, Teigha.DatabaseServices.OpenMode.ForRead)
                            ' List.Contains compares strings exactly, so a view whose layout
                            ' exists in the active drawing only under a different letter case is
                            ' left out. Views without a layout keep AddOk True and are always
                            ' listed.
                            AddOk = ActLay.Contains(VueLay.LayoutName)
                        End If

                        If AddOk Then
                            VueLst.Items.Add(VueRcd.Name)
                        End If
                    Next VueId
                End Using
                Me.Cursor = Cursors.Default
            End If
        End Using
    End Sub

    Private Sub Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Shows the stored geometry of a view when exactly one is selected. With none or several
    ''' selected, each field reads "varies" and the preview is cleared.
    ''' </summary>
    Private Sub VueLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles VueLst.SelectedIndexChanged
        If VueLst.SelectedItems.Count = 1 Then
            Using TrnSac As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction
                Dim VueTbl As Teigha.DatabaseServices.ViewTable = DatBas.ViewTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
                Dim VueRcd As Teigha.DatabaseServices.ViewTableRecord = TrnSac.GetObject(VueTbl.Item(VueLst.Text), Teigha.DatabaseServices.OpenMode.ForRead)
                ' A view whose thumbnail cannot be read leaves the preview empty instead of
                ' stopping the handler.
                Try
                    PrvImg.Image = VueRcd.Thumbnail
                Catch ex As Exception
                    PrvImg.Image = Nothing
                End Try
                VueHgt.Text = VueRcd.Height.ToString
                VueWid.Text = VueRcd.Width.ToString
                CenHor.Text = VueRcd.CenterPoint.X.ToString
                CenVer.Text = VueRcd.CenterPoint.Y.ToString
                DirHor.Text = VueRcd.ViewDirection.X.ToString
                DirVer.Text = VueRcd.ViewDirection.Y.ToString
                DirElv.Text = VueRcd.ViewDirection.Z.ToString
                TarHor.Text = VueRcd.Target.X.ToString
                TarVer.Text = VueRcd.Target.Y.ToString
                TarElv.Text = VueRcd.Target.Z.ToString
            End Using
        Else
            PrvImg.Image = Nothing
            VueHgt.Text = "varies"
            VueWid.Text = "varies"
            CenHor.Text = "varies"
            CenVer.Text = "varies"
            DirHor.Text = "varies"
            DirVer.Text = "varies"
            DirElv.Text = "varies"
            TarHor.Text = "varies"
            TarVer.Text = "varies"
            TarElv.Text = "varies"
        End If
    End Sub

    Private DatBas As Teigha.DatabaseServices.Database
    ''' <summary>
    ''' Key passed to ShowHelp to pick this form's help topic.
    ''' </summary>
    Private ObjKey As String = "DwgImpVue"
End Class
