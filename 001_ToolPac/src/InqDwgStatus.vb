' Reports what a drawing holds: for the layout chosen in LyoLst it counts the entities in that
' layout's block by their runtime type name and lists the counts in PrcGrd, optionally topped by
' shaded rows with counts of symbol-table records and table styles. On load the splitter width and
' IncSym state are read from the registry and the layout list is filled. TableListBuild then
' gathers the symbol counts into SymDic once, and LyoLst is set to the current layout (CTAB), so
' the selection handler fills the grid. Ticking IncSym reruns that handler. The Res buttons hand
' the grid, as shown, to export helpers, and closing the form stores the splitter width and
' checkbox back to the registry.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Public Class InqDwgStatus

    ''' <summary>
    ''' Registry subkey for this form's saved settings, and the topic passed to the help call.
    ''' </summary>
    Dim ObjKey As String = "InqDwgSta"
    ''' <summary>
    ''' Label-to-count pairs, kept sorted by label so the symbol rows come out alphabetical. They
    ''' are filled once at load; because TableListBuild uses Add, a second call would throw on the
    ''' duplicate keys.
    ''' </summary>
    Dim SymDic As New SortedDictionary(Of String, Long)

    Private Sub IncSym_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncSym.Click
        ' Rebuilds the grid with or without the symbol rows by rerunning the layout handler; it
        ' ignores its arguments.
        Call LyoLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub LyoLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LyoLst.SelectedIndexChanged
        ' This is matched against Layout.LayoutName. If no layout matches, for example on empty
        ' text, the loop ends without touching the grid and the old rows stay.
        Dim ObjNam As String = LyoLst.Text
        Dim ObjOid As ObjectId
        Dim ActDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim CurDrw As Database = ActDoc.Database
        ' The work only reads, so the transaction is disposed without a commit.
        Using ActTrn As Transaction = CurDrw.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = CurDrw.BlockTableId.GetObject(OpenMode.ForRead)
            For Each ActOid As ObjectId In BlkTbl
                Dim BlkRec As BlockTableRecord = ActTrn.GetObject(ActOid, OpenMode.ForRead)
                ' Only layout blocks, meaning model space and the paper space layouts, can match
                ' the name.
                If BlkRec.IsLayout Then
                    Dim LayOut As Layout = ActTrn.GetObject(BlkRec.LayoutId, OpenMode.ForRead)
                    If LayOut.LayoutName = ObjNam Then
                        Dim TypDic As New Dictionary(Of String, Long)
                        Dim Typ As String
                        For Each ObjOid In BlkRec
                            Dim Obj As Entity = ActTrn.GetObject(ObjOid, OpenMode.ForRead)
                            ' The counting key is the .NET type name. Two lines and a circle, for
                            ' example, give Line=2 and Circle=1.
                            Typ = Obj.GetType.Name
                            If Not TypDic.ContainsKey(Typ) Then
                                TypDic.Add(Typ, 1)
                            Else
                                TypDic(Typ) += 1
                            End If
                        Next
                        PrcGrd.SuspendLayout()
                        ' Clearing first stops rows from an earlier layout from mixing with the
                        ' new counts.
                        PrcGrd.Rows.Clear()
                        For Each DicItm As KeyValuePair(Of String, Long) In TypDic
                            PrcGrd.Rows.Add(New Object() {DicItm.Value, DicItm.Key})
                        Next
                        ' Sorts the entity rows by type name (column 1). This happens before the
                        ' symbol rows are inserted, so those rows stay at the top and keep their
                        ' own order.
                        PrcGrd.Sort(PrcGrd.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                        If IncSym.Checked Then
                            Dim Row As Int32 = 0
                            For Each DicItm As KeyValuePair(Of String, Long) In SymDic
                                ' Inserting at rows 0, 1, 2 and so on keeps SymDic's alphabetical
                                ' order above the entity rows. The gray back colour marks these
                                ' rows as drawing-wide counts, not entities of the layout.
                                PrcGrd.Rows.Insert(Row, New Object() {DicItm.Value, DicItm.Key})
                                For Col As Int32 = 0 To 1
                                    PrcGrd.Item(Col, Row).Style.BackColor = Color.Gainsboro
                                Next
                                Row += 1
                            Next
                        End If
                        PrcGrd.ResumeLayout()
                        ' Leaves no cell highlighted after the rebuild.
                        PrcGrd.CurrentCell = Nothing
                        ' Stops at the first layout whose name matches.
                        Exit For
                    End If
                End If
            Next
        End Using
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncSym", IncSym.Checked)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When nothing is stored yet, the current panel width is the default, so the splitter does
        ' not move.
        SplCon.SplitterDistance = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        IncSym.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncSym", False)
        Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The layout names fill the list before CTAB is applied below, so the current layout
            ' is already there to be selected.
            LyoLst.Items.AddRange(SupExtEditor.LayoutList(SupExtEditor.ActEdt).ToArray)
            ActTrn.Commit()
        End Using
        ' SymDic must be filled before the grid is first built, because the handler reads it when
        ' IncSym is ticked.
        Call TableListBuild()
        LyoLst.Text = Application.GetSystemVariable("CTAB")
        ' Makes Escape reach MainForm_KeyDown whichever control has focus.
        KeyPreview = True
    End Sub

    Private Sub ResCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResCpy.Click
        SupExtDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub ResExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub ResPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub ResSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResSav.Click
        SupExtDataGrid.SendToFile(PrcGrd)
    End Sub

    Private Sub ResTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub

    Private Sub ResWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TableListBuild()
        ' A single counter is reset to zero before each table and stored under that table's label.
        Dim ObjCnt As Int64
        Dim CurDrw As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using ActTrn As Transaction = CurDrw.TransactionManager.StartTransaction
            ObjCnt = 0
            Dim LayTbl As LayerTable = CurDrw.LayerTableId.GetObject(OpenMode.ForRead)
            For Each ActOid As ObjectId In LayTbl
                Dim LayRec As LayerTableRecord = ActTrn.GetObject(ActOid, OpenMode.ForRead)
                ' Skips records that depend on an external reference, so each count covers only
                ' definitions native to this drawing. The same test is used for the other tables.
                If Not LayRec.IsDependent Then
                    ObjCnt += 1
                End If
            Next
            SymDic.Add("Layers", ObjCnt)

            ObjCnt = 0
            Dim TxtTbl As TextStyleTable = CurDrw.TextStyleTableId.GetObject(OpenMode.ForRead)
            For Each ActOid As ObjectId In TxtTbl
                Dim TxtRec As TextStyleTableRecord = ActTrn.GetObject(ActOid, OpenMode.ForRead)
                If Not TxtRec.IsDependent Then
                    ObjCnt += 1
                End If
            Next
            SymDic.Add("Text Styles", ObjCnt)

            ObjCnt = 0
            Dim DimTbl As DimStyleTable = CurDrw.DimStyleTableId.GetObject(OpenMode.ForRead)
            For Each ActOid As ObjectId In DimTbl
                Dim DimRec As DimStyleTableRecord = ActTrn.GetObject(ActOid, OpenMode.ForRead)
                If Not DimRec.IsDependent Then
                    ObjCnt += 1
                End If
            Next
            SymDic.Add("Dimension Styles", ObjCnt)

            ObjCnt = 0
            Dim ltpTbl As LinetypeTable = CurDrw.LinetypeTableId.GetObject(OpenMode.ForRead)
            For Each ActOid As ObjectId In ltpTbl
                Dim ltpRec As LinetypeTableRecord = ActTrn.GetObject(ActOid, OpenMode.ForRead)
                If Not ltpRec.IsDependent Then
                    ObjCnt += 1
                End If
            Next
            SymDic.Add("Linetypes", ObjCnt)

            ObjCnt = 0
            Dim BlkTbl As BlockTable = CurDrw.BlockTableId.GetObject(OpenMode.ForRead)
            For Each ActOid As ObjectId In BlkTbl
                Dim BlkRec As BlockTableRecord = ActTrn.GetObject(ActOid, OpenMode.ForRead)
                ' Block definitions also exclude layout blocks and names starting with "*", such
                ' as *Model_Space and anonymous blocks, so only named user blocks are counted.
                If Not BlkRec.IsDependent AndAlso Not BlkRec.IsLayout AndAlso Not BlkRec.Name.StartsWith("*") Then
                    ObjCnt += 1
                End If
            Next
            SymDic.Add("Block Definitions", ObjCnt)

            ObjCnt = 0
            Dim UcsTbl As UcsTable = CurDrw.UcsTableId.GetObject(OpenMode.ForRead)
            For Each ActOid As ObjectId In UcsTbl
                Dim UcsRec As UcsTableRecord = ActTrn.GetObject(ActOid, OpenMode.ForRead)
                If Not UcsRec.IsDependent Then
                    ObjCnt += 1
                End If
            Next
            SymDic.Add("UCS Systems", ObjCnt)

            ObjCnt = 0
            Dim VueTbl As ViewTable = CurDrw.ViewTableId.GetObject(OpenMode.ForRead)
            For Each ActOid As ObjectId In VueTbl
                Dim VueRec As ViewTableRecord = ActTrn.GetObject(ActOid, OpenMode.ForRead)
                If Not VueRec.IsDependent Then
                    ObjCnt += 1
                End If
            Next
            SymDic.Add("Named Views", ObjCnt)

            ObjCnt = 0
            Dim RegTbl As RegAppTable = CurDrw.RegAppTableId.GetObject(OpenMode.ForRead)
            For Each ActOid As ObjectId In RegTbl
                Dim RegRec As RegAppTableRecord = ActTrn.GetObject(ActOid, OpenMode.ForRead)
                If Not RegRec.IsDependent Then
                    ObjCnt += 1
                End If
            Next
            SymDic.Add("Application ID", ObjCnt)

            ObjCnt = 0
            ' Table styles are kept in a dictionary rather than a symbol table, so there is no
            ' IsDependent test. Instead, a "|" in the name marks an xref-dependent style and
            ' leaves it out.
            Dim ActDcv As DBDictionary = ActTrn.GetObject(CurDrw.TableStyleDictionaryId, OpenMode.ForRead)
            For Each ActItr As DictionaryEntry In ActDcv
                Dim CurTbl As TableStyle = ActTrn.GetObject(ActItr.Value, OpenMode.ForRead)
                If Not CurTbl.Name.Contains("|") Then
                    ObjCnt += 1
                End If
            Next
            SymDic.Add("Table Styles", ObjCnt)

        End Using
    End Sub

End Class
