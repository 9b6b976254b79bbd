' Copies named views from a drawing on disk into the active drawing through a Windows form.
' Picking a file reads it into a side database held in DatBas and fills VueLst with the names of
' its views. A view is listed only when it has no layout, or when its layout's name appears in the
' list returned by SupExtEditor.LayoutList. Selecting one name shows that view's thumbnail and
' geometry, and any other selection count shows "varies". Accept clones the selected views into
' the active drawing's view table, and closing the form disposes DatBas.
Imports System.Windows.Forms
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports BrxIo = Teigha.BoundaryRepresentation
Imports Teigha.Geometry

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Internal

Imports _
    System.IO,
    System.Environment,
    System.Runtime.InteropServices,
    System.Reflection

''' <summary>
''' Lets the user pick views from another drawing and copy them into the active drawing. DatBas
''' holds the source drawing from file selection until another file is picked or the form closes.
''' </summary>
Public Class DwgImpView
    ''' <summary>
    ''' Key passed to ShowHelp from Help_Click.
    ''' </summary>
    Dim ObjKey As String = "DwgImpVue"
    Dim DatBas As Database

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' With no file picked there is nothing to copy, so Accept just closes the form.
        If DatBas Is Nothing Then
            Me.Close()
            Exit Sub
        End If

        Dim Idx As Integer

        Using TxBas As Transaction = DatBas.TransactionManager.StartTransaction
            ' IdxMap is filled with source-layout to target-layout pairs before cloning, so
            ' references from cloned views to those layouts are translated to the current
            ' drawing's layouts.
            Dim IdxMap As IdMapping = New IdMapping
            Dim ScnVueTbl As ViewTable = DatBas.ViewTableId.GetObject(OpenMode.ForRead)
            Dim VueIds As New ObjectIdCollection
            Dim CurDb As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

            ' Only selected indexes are used, and their names came from this same view table in
            ' FilSel_Click, so the Item lookup below finds them.
            For Idx = 0 To VueLst.Items.Count - 1

                If VueLst.GetSelected(Idx) Then

                    Dim VueNam As String = VueLst.Items(Idx)
                    Dim VueRcd As ViewTableRecord = TxBas.GetObject(ScnVueTbl.Item(VueNam), OpenMode.ForRead)
                    '<(Select)

                    If VueRcd.Layout.IsValid Then

                        Dim FrmLay As Layout = TxBas.GetObject(VueRcd.Layout, OpenMode.ForRead)

                        Using TxCur As Transaction = CurDb.TransactionManager.StartTransaction
                        Using CurBlkTbl As BlockTable = CurDb.BlockTableId.GetObject(OpenMode.ForRead)

                            ' Scans every layout block in the current drawing for a layout of the
                            ' same name, compared without case, so a source "Layout1" matches a
                            ' target "LAYOUT1".
                            For Each BlkId As ObjectId In CurBlkTbl
                                Dim BlkRcd As BlockTableRecord = TxCur.GetObject(BlkId, OpenMode.ForRead)

                                If BlkRcd.IsLayout Then
                                    Dim TarLay As Layout = TxCur.GetObject(BlkRcd.LayoutId, OpenMode.ForRead)

                                    If TarLay.LayoutName.ToUpper = FrmLay.LayoutName.ToUpper Then
                                        IdxMap.Add(New IdPair(FrmLay.Id, TarLay.Id, False, False, False))
                                    End If

                                End If

                            Next

                        End Using
                        TxCur.Commit()
                        End Using

                    End If

                    ' Views without a layout are still collected for copying, and only the layout
                    ' pairing is skipped for them.
                    VueIds.Add(VueRcd.ObjectId)

                End If

            Next

            ' All collected views are cloned in one call, and Replace overwrites a view of the
            ' same name already in the current drawing.
            DatBas.WblockCloneObjects(VueIds, CurDb.ViewTableId, IdxMap, DuplicateRecordCloning.Replace, False)
            TxBas.Commit()

        End Using

        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' DatBas stays open from file selection until the form closes, so it is released here.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If DatBas IsNot Nothing Then

            DatBas.Dispose()

        End If
    End Sub

    Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click

        Using ODlg As OpenFileDialog = New OpenFileDialog()

            ODlg.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            ODlg.Title = "Select Drawing File"

            If ODlg.ShowDialog() = DialogResult.OK Then

                ' Clearing first keeps view names from a previously picked file out of the list.
                VueLst.Items.Clear()
                PrcFil.Text = ODlg.FileName
                Me.Cursor = Cursors.WaitCursor

                Dim LayNams As New List(Of String)

                Using TRns As Transaction = ActDbs.TransactionManager.StartTransaction

                    ' These names filter the views below, and unlike the case-blind match in
                    ' Accept_Click, Contains compares them with case.
                    LayNams.AddRange(SupExtEditor.LayoutList(ActEdt).ToArray)
                    TRns.Commit()

                End Using

                ' Only one source drawing is kept, so the previous one is disposed before it is
                ' replaced.
                If DatBas IsNot Nothing Then
                    DatBas.Dispose()
                End If
                ' The first False builds the database without a default drawing, and ReadDwgFile
                ' then fills it from the file, sharing it for read and write with other openers.
                DatBas = New Database(False, False)
                DatBas.ReadDwgFile(ODlg.FileName, IO.FileShare.ReadWrite, False, Nothing)

                Using TxBas As Transaction = DatBas.TransactionManager.StartTransaction

                    Dim ScnVueTbl As ViewTable = DatBas.ViewTableId.GetObject(OpenMode.ForRead)
                    Dim CanAdd As Boolean

                    For Each VueId As ObjectId In ScnVueTbl
                        ' CanAdd is reset for each view, so a view without a layout is always
                        ' listed and an earlier rejection does not carry over.
                        CanAdd = True
                        Dim VueRcd As ViewTableRecord = TxBas.GetObject(VueId, OpenMode.ForRead)

                        If VueRcd.Layout.IsValid Then

                            Dim FrmLay As Layout = TxBas.GetObject(VueRcd.Layout, OpenMode.ForRead)

                            CanAdd = LayNams.Contains(FrmLay.LayoutName)

                        End If

                        If CanAdd Then

                            VueLst.Items.Add(VueRcd.Name)

                        End If

                    Next

                End Using

                ' Restores the cursor set to waiting before the file was read.
                Me.Cursor = Cursors.Default

            End If

        End Using
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub VueLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles VueLst.SelectedIndexChanged

        ' Only a single selection has one set of values to show, and VueLst.Text is then that
        ' view's name.
        If VueLst.SelectedItems.Count = 1 Then

            Using TxBas As Transaction = DatBas.TransactionManager.StartTransaction

                Dim ScnVueTbl As ViewTable = DatBas.ViewTableId.GetObject(OpenMode.ForRead)
                Dim VueRcd As ViewTableRecord = TxBas.GetObject(ScnVueTbl.Item(VueLst.Text), OpenMode.ForRead)

                ' A thumbnail that can't be read clears the preview, and the numeric details still
                ' show.
                Try
                    PrvImg.Image = VueRcd.Thumbnail
                Catch ex As System.Exception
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

            ' With zero or several views selected, each field shows "varies" in place of values
            ' from an earlier selection.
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

End Class
