' Lets the user pick an external DWG file, list its named views, inspect one view's geometry and
' copy the chosen views into the drawing that is active in the editor. FilSel_Click reads the file
' into DatBas, which stays open while the form is up. VueLst_SelectedIndexChanged and Accept_Click
' both read view records from DatBas, and FormClosing disposes it. Before cloning, Accept_Click
' pairs each selected view's layout with the active drawing's layout of the same name, so the
' copied views point at local layouts. OK does nothing but close if no file was loaded.
Imports System.Windows.Forms

Public Class DwgImpView
    'define object string
    Private ObjKey As String = "DwgImpVue"
    'define drawing database variable
    Private DatBas As Autodesk.AutoCAD.DatabaseServices.Database


    ''' <summary>
    ''' Gathers the selected view records from DatBas and clones them into the active drawing's view
    ''' table. DuplicateRecordCloning.Replace overwrites any view there that already has the same
    ''' name.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        'copy view names to views array

        If DatBas Is Nothing Then
            ' No file has been read yet, so there are no views to copy.
            Me.Close()
            Return
        End If
        Using ActTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction

            'link to views table of drawing
            Dim VueTbl As Autodesk.AutoCAD.DatabaseServices.ViewTable = _
                      DatBas.ViewTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            'start object id collections
            Dim RecId As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection = _
                            New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            ' The mapping is filled with layout pairs before cloning, so it already holds the
            ' source-to-target layout ids when WblockCloneObjects uses it.
            Dim VueMap As New Autodesk.AutoCAD.DatabaseServices.IdMapping

            'define active drawing database
            Dim ActDbs As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core _
                                    .Application.DocumentManager.MdiActiveDocument.Database

            'cycle through view list and look for those that are checked 
            Dim VueNam As String
            For VueInd As Integer = 0 To VueLst.Items.Count - 1
                If VueLst.GetSelected(VueInd) = True Then

                    ' The list holds view names that FilSel_Click read from this same ViewTable,
                    ' so the name lookup on VueTbl finds the record.
                    VueNam = VueLst.Items(VueInd)
                    'get view record
                    Dim VueRec As Autodesk.AutoCAD.DatabaseServices.ViewTableRecord = _
                                ActTrx.GetObject(VueTbl(VueNam), _
                                                       Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                    'get layout from view 
                    If VueRec.Layout.IsValid Then
                        ' This layout belongs to the source file, not to the active drawing.
                        Dim DwgLay As Autodesk.AutoCAD.DatabaseServices.Layout = ActTrx.GetObject(VueRec.Layout, _
                                        Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                        'define block table for active databse
                        Using BlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable = ActDbs.BlockTableId _
                                        .GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                            'cycle thru block definitions to find layouts
                            For Each ObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId In BlkTbl
                                ' Each block table record of the active drawing is checked, and
                                ' only layout blocks lead to a Layout object.
                                Dim BlkDef As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = ActTrx.GetObject(ObjId, _
                                                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                                'check for layout type and add to pair array if found
                                If BlkDef.IsLayout Then
                                    Dim DwgLa2 As Autodesk.AutoCAD.DatabaseServices.Layout = ActTrx.GetObject(BlkDef.LayoutId, _
                                                    Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                    ' Names are compared in upper case, so "Layout1" in the source
                                    ' pairs with "LAYOUT1" in the active drawing. A view whose
                                    ' layout has no match gets no pair but is still added for
                                    ' cloning.
                                    If DwgLa2.LayoutName.ToUpper = DwgLay.LayoutName.ToUpper Then
                                        VueMap.Add(New Autodesk.AutoCAD.DatabaseServices.IdPair(DwgLay.Id, _
                                                                DwgLa2.Id, False, False, False))
                                    End If
                                End If
                            Next
                        End Using
                    End If

                    'add view record to collection
                    RecId.Add(VueRec.ObjectId)
                End If
            Next

            'copy out drawing
            DatBas.WblockCloneObjects(RecId, ActDbs.ViewTableId, VueMap, _
                                        Autodesk.AutoCAD.DatabaseServices.DuplicateRecordCloning.Replace, False)

            ' Committing closes the transaction on DatBas; the cloned records are already in the
            ' active database at this point.
            ActTrx.Commit()
        End Using
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        'close out
        Me.Close()
    End Sub

    ''' <summary>
    ''' Releases the side database read from the picked file. Accept and Cancel both reach this
    ''' through Me.Close.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If DatBas IsNot Nothing Then DatBas.Dispose()
    End Sub

    ''' <summary>
    ''' Loads the chosen drawing and fills VueLst with the views that can be copied. The list is
    ''' rebuilt from scratch on each pick.
    ''' </summary>
    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click
        Using OpenDwgDia As New OpenFileDialog

            'set file type
            OpenDwgDia.Filter = "CAD Drawing Files (*.dwg)|*.dwg" 'set filter
            OpenDwgDia.Title = "Select Drawing File" 'set title of file open dialog box
            If OpenDwgDia.ShowDialog() = Windows.Forms.DialogResult.OK Then 'open dialog window

                'clear window
                VueLst.Items.Clear()
                ' The path is only shown to the user; later steps read views from DatBas, not from
                ' this text.
                PrcFil.Text = OpenDwgDia.FileName

                'get current layout list
                Me.Cursor = Cursors.WaitCursor
                Dim CurLst As New List(Of String)

                ' Gathers the active drawing's layout names, which are used below to filter the
                ' source views.
                Using ActTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    CurLst.AddRange(SupExtEditor.LayoutList(SupExtEditor.ActEdt).ToArray)
                    ActTrx.Commit()
                End Using

                'open drawing to look for view names
                If DatBas IsNot Nothing Then DatBas.Dispose()
                ' Any previous side database was disposed above, so only one file is held at a
                ' time. The first argument is False because ReadDwgFile supplies the contents.
                DatBas = New Autodesk.AutoCAD.DatabaseServices.Database(False, False)
                ' DatBas stays open after this handler because selection and OK both read from it;
                ' it is disposed when another file is picked or when the form closes.
                DatBas.ReadDwgFile(OpenDwgDia.FileName, System.IO.FileShare.ReadWrite, False, Nothing)

                Using ActTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction

                    'get views
                    Dim VueTbl As Autodesk.AutoCAD.DatabaseServices.ViewTable = _
                        DatBas.ViewTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                    'list views for checking
                    For Each TblId As Autodesk.AutoCAD.DatabaseServices.ObjectId In VueTbl

                        'start boolean for check
                        Dim ChcFlg As Boolean = True

                        'get view 
                        Dim VueRec As Autodesk.AutoCAD.DatabaseServices.ViewTableRecord = _
                                    ActTrx.GetObject(TblId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)


                        'get layout from view 
                        If VueRec.Layout.IsValid Then
                            ' This is the view's layout inside the source file.
                            Dim VueLay As Autodesk.AutoCAD.DatabaseServices.Layout = ActTrx.GetObject(VueRec.Layout, _
                                    Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                            'determine if view layout in current drawing
                            ChcFlg = CurLst.Contains(VueLay.LayoutName)
                        End If

                        ' A view with no valid layout keeps ChcFlg True and is always listed; a
                        ' view tied to a layout is listed only if that layout name exists in the
                        ' active drawing.
                        If ChcFlg Then VueLst.Items.Add(VueRec.Name)
                    Next

                End Using
                ' The cursor goes back to normal only when the load finishes without an exception.
                Me.Cursor = Cursors.Default
            End If

        End Using
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        ' ObjKey is the key passed with the help request for this form.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub VueLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VueLst.SelectedIndexChanged

        ' Exactly one selected view shows its own values. No selection or several selected views
        ' fall to the "varies" branch, so DatBas is only read when an item exists, which requires
        ' a loaded file.
        If VueLst.SelectedItems.Count = 1 Then

            ' A read-only transaction is enough because the view record is only read here.
            Using ActTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction
                'link to views table of drawing
                Dim VueTbl As Autodesk.AutoCAD.DatabaseServices.ViewTable = _
                          DatBas.ViewTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                'get view record
                Dim VueRec As Autodesk.AutoCAD.DatabaseServices.ViewTableRecord = _
                            ActTrx.GetObject(VueTbl(VueLst.Text), _
                                                   Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                'set properties
                Try
                    ' If reading the thumbnail throws, the error is swallowed and the preview
                    ' keeps the previous image.
                    PrvImg.Image = VueRec.Thumbnail
                Catch ex As Exception
                End Try
                ' Values use the default number format of the current culture, with no rounding.
                VueHgt.Text = VueRec.Height.ToString
                VueWid.Text = VueRec.Width.ToString
                CenHor.Text = VueRec.CenterPoint.X.ToString
                CenVer.Text = VueRec.CenterPoint.Y.ToString
                DirHor.Text = VueRec.ViewDirection.X.ToString
                DirVer.Text = VueRec.ViewDirection.Y.ToString
                DirElv.Text = VueRec.ViewDirection.Z.ToString
                TarHor.Text = VueRec.Target.X.ToString
                TarVer.Text = VueRec.Target.Y.ToString
                TarElv.Text = VueRec.Target.Z.ToString


            End Using

        Else

            ' The preview is cleared and every field shows "varies", both when nothing is selected
            ' and when several views are selected.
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
