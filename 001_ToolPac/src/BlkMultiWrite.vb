' Exports chosen block definitions of the active drawing, each to its own drawing file in a chosen
' folder. On load the form fills a checked list with block names and restores the last used folder
' from the registry, falling back to the active drawing's folder. Accept runs Wblock on each
' checked block, fits the new drawing's active viewport to its extents when model space is
' current, keeps a .bak of any file it replaces, then saves. Closing the form writes the folder
' back to the registry under ObjKey.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors


Public Class BlkMultiWrite
    ''' <summary>
    ''' Shared key naming both this form's registry values and its help topic.
    ''' </summary>
    Dim ObjKey As String = "BlkMulWrt"

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' A separator is needed so the concatenation below lands inside the folder, e.g. "C:\Out"
        ' becomes "C:\Out/" and block "Door" gives "C:\Out/Door.dwg".
        If Not FolNam.Text.EndsWith(IO.Path.DirectorySeparatorChar) Then FolNam.Text &= "/" 'Add / at end if Required
        If ObjLst.CheckedItems.Count > 0 Then

            Dim tmpFil As String

            With Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                ' One transaction on the active drawing serves every checked block; the block
                ' table and records are only read.
                Using AcTrans As Transaction = .TransactionManager.StartTransaction
                    Dim intCnt As Integer = 0 'Set Example Default

                    For Each ItmNam As String In ObjLst.CheckedItems
                        tmpFil = FolNam.Text & ItmNam & ".dwg"


                        Using BlkTbl As BlockTable = .BlockTableId.GetObject(OpenMode.ForRead)
                            Using BlkRec As BlockTableRecord = AcTrans.GetObject(BlkTbl.Item(ItmNam), OpenMode.ForRead)

                                ' Wblock builds a new in-memory database from the block's
                                ' contents; it is disposed once saved.
                                Using tmpDwg As Teigha.DatabaseServices.Database = .Wblock(BlkRec.ObjectId)

                                    tmpDwg.Regenmode = True
                                    ' Carries the block's preview over as the file thumbnail when
                                    ' one exists.
                                    If BlkRec.PreviewIcon IsNot Nothing Then tmpDwg.ThumbnailBitmap = BlkRec.PreviewIcon

                                    Using DwgTrans As Transaction = tmpDwg.TransactionManager.StartTransaction
                                        ' The viewport is fitted only while model space is
                                        ' current.
                                        If tmpDwg.TileMode Then 'True for Model, False for Paper
                                            tmpDwg.UpdateExt(True) 'Update Extents

                                            Dim pMax As Point2d, pMin As Point2d
                                            Dim oVPTbl As ViewportTable

                                            Dim iniVPt As ViewportTableRecord
                                            oVPTbl = DwgTrans.GetObject(tmpDwg.ViewportTableId, OpenMode.ForRead)
                                            iniVPt = DwgTrans.GetObject(oVPTbl.Item("*Active"), OpenMode.ForWrite)

                                            pMax = New Point2d(tmpDwg.Extmax.X, tmpDwg.Extmax.Y)
                                            pMin = New Point2d(tmpDwg.Extmin.X, tmpDwg.Extmin.Y)
                                            ' With extents (0,0) to (10,4) this gives centre
                                            ' (5,2), height 4.4 and width 11, a 10% margin on each
                                            ' size.
                                            iniVPt.CenterPoint = pMin + (pMax - pMin) / 2
                                            iniVPt.Height = (pMax.Y - pMin.Y) * 1.1 'Add Little Margin
                                            iniVPt.Width = (pMax.X - pMin.X) * 1.1 'Add Little Margin
                                        End If
                                        DwgTrans.Commit()
                                    End Using


                                    ' An old .bak is deleted first because File.Copy without
                                    ' overwrite fails when the target exists; File.Delete does
                                    ' nothing if it is absent.
                                    If System.IO.File.Exists(tmpFil) Then
                                        Dim bakFil As String = System.IO.Path.ChangeExtension(tmpFil, "bak")
                                        System.IO.File.Delete(bakFil) 'Remove Backup File if Exists
                                        System.IO.File.Copy(tmpFil, bakFil) 'Create new Backup from current file
                                    End If

                                    ' SaveAs then overwrites the existing drawing, whose previous
                                    ' contents survive in the .bak.
                                    tmpDwg.SaveAs(tmpFil, DwgVersion.Current)
                                End Using
                            End Using
                        End Using

                        intCnt += 1 'Increment Progress Counter
                        ' VB "/" divides as Double and the result is rounded on assignment, so 1
                        ' of 3 items gives 33.
                        ProBar.Value = (intCnt / ObjLst.CheckedItems.Count) * 100 'Update Progress Bar
                        SupGenSystem.DoEvents() 'Let Drawings Open Between Frames
                    Next ItmNam
                    ProBar.Value = 100 'Set to Finished
                    SupGenSystem.DoEvents()

                End Using
            End With
            ' Closing also raises FormClosing, which stores the folder.
            Me.Close() 'Normally Completed
        Else
            ' The form's caption is used as the message title.
            MsgBox("No Items Selected", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    Private Sub FolSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolSel.Click
        Using SubFolObj As New System.Windows.Forms.FolderBrowserDialog
            SubFolObj.Description = "Select Folder"
            SubFolObj.ShowNewFolderButton = False
            ' The dialog starts in the current folder only when that text passes IsValid.
            If ToolPac.SupExtStrings.IsValid(FolNam.Text) Then SubFolObj.SelectedPath = FolNam.Text
            Dim ResFra As DialogResult = SubFolObj.ShowDialog 'Run Dialog Returning to OK or Cancel
            ' On Cancel the folder text stays as it was; the chosen path has no trailing
            ' separator, which Accept adds later.
            If ResFra = Windows.Forms.DialogResult.OK Then FolNam.Text = SubFolObj.SelectedPath
        End Using
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including Cancel, so the last folder is always remembered.
        Call ToolPac.SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FolNam", FolNam.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' DWGPREFIX is the active drawing's folder, used only when no stored value exists.
        Dim tmpStr As String = Bricscad.ApplicationServices.Application.GetSystemVariable("DWGPREFIX")
        FolNam.Text = ToolPac.SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FolNam", tmpStr)


        With Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Using AcTrans As Transaction = .TransactionManager.StartTransaction
                Using BlkTbl As BlockTable = .BlockTableId.GetObject(OpenMode.ForRead)
                    Dim tblId As ObjectId
                    For Each tblId In BlkTbl
                        Dim BlkRec As BlockTableRecord = AcTrans.GetObject(tblId, OpenMode.ForRead)
                        ' Excludes xref-dependent blocks, layout blocks and names starting with
                        ' "*", such as anonymous and space blocks, so only named, exportable
                        ' definitions are listed.
                        If BlkRec.IsDependent = False Then
                            If Not BlkRec.IsLayout Then 'Not Layout Block
                                If Not BlkRec.Name.StartsWith("*") Then 'Not Model or Paper Space
                                    ObjLst.Items.Add(BlkRec.Name)
                                End If
                            End If
                        End If
                    Next tblId
                End Using
            End Using
        End With

    End Sub

    Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
        For intCnt As Integer = 0 To ObjLst.Items.Count - 1
            ObjLst.SetItemChecked(intCnt, True)
        Next
    End Sub

    Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
        For intCnt As Integer = 0 To ObjLst.Items.Count - 1
            ObjLst.SetItemChecked(intCnt, False)
        Next
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens the help topic keyed by ObjKey in the active editor.
        Call ToolPac.SupExtEditor.ShowHelp(ToolPac.SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
