Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

Public Class InqDwgStatus
    ''' <summary>
    ''' Used as the registry key for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "InqDwgSta"
    ''' <summary>
    ''' Sorted by key so the symbol rows come out in alphabetical order.
    ''' </summary>
    Private SymDic As New SortedDictionary(Of String, Long)

    Private Sub IncSym_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncSym.Click
        ' Reruns the layout handler so the grid is rebuilt with or without the symbol table rows.
        ' The handler never reads sender or e, so passing Nothing is enough.
        LyoLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub LyoLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LyoLst.SelectedIndexChanged
        Dim LyoTxt As String = Me.LyoLst.Text 'capture text so it isn't lost by control change
        Dim DocDbs As Database = Application.DocumentManager.MdiActiveDocument.Database 'active document database

        Using TraScp As Transaction = DocDbs.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = DocDbs.BlockTableId.GetObject(OpenMode.ForRead)
            For Each ObjIib As ObjectId In BlkTbl
                Dim ObjBtr As BlockTableRecord = TraScp.GetObject(ObjIib, OpenMode.ForRead)
                ' Only layout block records are checked. The first one whose layout name matches
                ' the list text is counted, then the loop ends.
                If ObjBtr.IsLayout Then 'if block record is a layout
                    Dim ObjLyt As Layout = TraScp.GetObject(ObjBtr.LayoutId, OpenMode.ForRead)
                    If ObjLyt.LayoutName = LyoTxt Then 'if selected layout text = layout name
                        ' Keys are the runtime class names of the entities, so every Line counts
                        ' under "Line" and every Circle under "Circle".
                        Dim LyoDic As New Generic.Dictionary(Of String, Long) 'new layout string and count dictionary

                        For Each BtrObj As ObjectId In ObjBtr 'list all entities in this layout and count
                            Dim EntObj As Entity = TraScp.GetObject(BtrObj, OpenMode.ForRead) 'get the entity from the block record
                            Dim Typ As String = EntObj.GetType.Name 'entity type string

                            If Not LyoDic.ContainsKey(Typ) Then 'if collection doesn't have a key entity add in and set count to 1
                                LyoDic.Add(Typ, 1)
                            Else : LyoDic(Typ) += 1 'item in collection just incriment by 1
                            End If
                        Next BtrObj 'finished

                        PrcGrd.SuspendLayout() 'begin process

                        PrcGrd.Rows.Clear() 'clear results grid
                        For Each Itm As KeyValuePair(Of String, Long) In LyoDic
                            PrcGrd.Rows.Add(Itm.Value, Itm.Key) 'fill results grid with collection of values.key
                        Next Itm
                        ' The sort happens before the symbol rows are inserted. The grey rows
                        ' therefore stay above the sorted entity rows instead of being mixed in by
                        ' type name.
                        PrcGrd.Sort(PrcGrd.Columns(1), System.ComponentModel.ListSortDirection.Ascending) 'sort type (entity name)
                        If IncSym.Checked Then 'if include symtbl is checked
                            Dim Cnt As Integer = 0 'set row index to zero
                            For Each Seg As KeyValuePair(Of String, Long) In SymDic 'enum symdic collection after layout sort, but before sym background
                                ' Inserting at a rising index keeps SymDic's key order.
                                ' "Application ID" goes to row 0, "Block Definitions" to row 1,
                                ' and so on.
                                PrcGrd.Rows.Insert(Cnt, Seg.Value, Seg.Key) 'fill results grid with collection of values.key
                                For Celp As Integer = 0 To 1 'for each cell in inserted row
                                    ' The grey background tells symbol table totals apart from
                                    ' entity counts on the layout.
                                    PrcGrd.Item(Celp, Cnt).Style.BackColor = Color.Gainsboro 'set colour of cell in row
                                Next Celp 'next column in row
                                Cnt += 1 'go down one row
                            Next Seg
                        End If
                        PrcGrd.ResumeLayout() 'end process
                        ' Clears the current cell so no row shows as selected after a refresh.
                        PrcGrd.CurrentCell = Nothing
                        Exit For 'that's it
                    End If
                End If
            Next ObjIib 'finished
        End Using
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Panel1 is the fixed panel, so its width is what MainForm_Load restores as
        ' SplitterDistance.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width) 'split container
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncSym", IncSym.Checked) 'include symbol tables
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close() 'if escape key close form
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With no saved value, the current panel width is kept.
        SplCon.SplitterDistance = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width) 'split container
        IncSym.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncSym", False)
        Using TraScp As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            LyoLst.Items.AddRange(SupExtEditor.LayoutList(SupExtEditor.ActEdt).ToArray)
            TraScp.Commit() 'end transaction
        End Using
        ' This must run before LyoLst.Text is set below. Setting the text fires
        ' SelectedIndexChanged, which reads SymDic when IncSym is checked. It must run only once
        ' per form, because SymDic.Add throws on a repeated key.
        TableListBuild() 'query symbol tables and add to results list
        ' CTAB holds the current layout name. Selecting it here fills the grid for that layout
        ' when the form opens.
        LyoLst.Text = Application.GetSystemVariable("CTAB")
        ' Lets the form see Escape in KeyDown even when the list or grid has focus.
        KeyPreview = True
    End Sub

    Private Sub ResCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResCpy.Click
        SupExtDataGrid.Copy(Me.PrcGrd)
    End Sub

    Private Sub ResExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResExl.Click
        SupExtDataGrid.SendToExcel(Me.PrcGrd, False)
    End Sub

    Private Sub ResPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResPrt.Click
        SupExtDataGrid.SendToBrowser(Me.PrcGrd)
    End Sub

    Private Sub ResSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResSav.Click
        SupExtDataGrid.SendToFile(Me.PrcGrd)
    End Sub

    Private Sub ResTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResTbl.Click
        SupExtDataGrid.SendToTable(Me.PrcGrd)
    End Sub

    Private Sub ResWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResWrd.Click
        SupExtDataGrid.SendToWord(Me.PrcGrd, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Fills SymDic once, when the form loads. Toggling IncSym shows these same totals again; it
    ''' does not recount them. Records that depend on an xref are left out of every count.
    ''' </summary>
    Private Sub TableListBuild()
        Dim DocDbs As Database = Application.DocumentManager.MdiActiveDocument.Database

        Using TraScp As Transaction = DocDbs.TransactionManager.StartTransaction() 'using the transaction
            Dim CntObj As Long = 0 'initialise count

            Dim LyrTbl As LayerTable = DocDbs.LayerTableId.GetObject(OpenMode.ForRead)
            For Each ObjIib As ObjectId In LyrTbl 'branch through table getting entity id's
                Dim ObjBdb As LayerTableRecord = TraScp.GetObject(ObjIib, OpenMode.ForRead) 'open entity id into transaction
                If Not ObjBdb.IsDependent Then CntObj += 1 'increment iteration (but exclude xref layers that are dependant)
            Next ObjIib 'finished
            SymDic.Add("Layers", CntObj) 'add collection item to external dictionary

            CntObj = 0 'initialise count
            Dim TxtTbl As TextStyleTable = DocDbs.TextStyleTableId.GetObject(OpenMode.ForRead)
            For Each ObjIib As ObjectId In TxtTbl 'branch through table
                Dim ObjBdb As TextStyleTableRecord = TraScp.GetObject(ObjIib, OpenMode.ForRead) 'open entity id into transaction
                If Not ObjBdb.IsDependent Then CntObj += 1 'increment iteration (but exclude xref textstyles that are dependant)
            Next ObjIib 'finished
            SymDic.Add("Text Styles", CntObj) 'add collection item to external dictionary

            CntObj = 0 'initialise count
            Dim DimTbl As DimStyleTable = DocDbs.DimStyleTableId.GetObject(OpenMode.ForRead)
            For Each ObjIib As ObjectId In DimTbl 'branch through table getting entity id's
                Dim ObjBdb As DimStyleTableRecord = TraScp.GetObject(ObjIib, OpenMode.ForRead) 'open entity id into transaction
                If Not ObjBdb.IsDependent Then CntObj += 1 'increment iteration (but exclude xref dimstyles that are dependant)
            Next ObjIib 'finished
            SymDic.Add("Dimension Styles", CntObj) 'add collection item to external dictionary

            CntObj = 0 'initialise count
            Dim LtpTbl As LinetypeTable = DocDbs.LinetypeTableId.GetObject(OpenMode.ForRead)
            For Each ObjIib As ObjectId In LtpTbl 'branch through table getting entity id's
                Dim ObjBdb As LinetypeTableRecord = TraScp.GetObject(ObjIib, OpenMode.ForRead) 'open entity id into transaction
                If Not ObjBdb.IsDependent Then CntObj += 1 'increment iteration (but exclude xref linetypes that are dependant)
            Next ObjIib 'finished
            SymDic.Add("Linetypes", CntObj) 'add collection item to external dictionary

            CntObj = 0 'initialise count
            Dim BlkTbl As BlockTable = DocDbs.BlockTableId.GetObject(OpenMode.ForRead)
            For Each ObjIib As ObjectId In BlkTbl 'branch through table getting entity id's
                Dim ObjBtb As BlockTableRecord = TraScp.GetObject(ObjIib, OpenMode.ForRead) 'open entity id into transaction
                ' Skips layout blocks and names starting with "*", such as *Model_Space,
                ' *Paper_Space and anonymous blocks. Only named block definitions are counted.
                If Not ObjBtb.IsDependent Then 'if table entry is not dependant, not a layout name and doesn't start with a "*" character
                    If Not ObjBtb.IsLayout AndAlso Not ObjBtb.Name.StartsWith("*") Then CntObj += 1 'increment iteration (but exclude xref blocks that are dependant)
                End If
            Next ObjIib 'finished
            SymDic.Add("Block Definitions", CntObj) 'add collection item to external dictionary

            CntObj = 0 'initialise count
            Dim UcsTbl As UcsTable = DocDbs.UcsTableId.GetObject(OpenMode.ForRead)
            For Each ObjIib As ObjectId In UcsTbl 'branch through table getting entity id's
                Dim ObjBdb As UcsTableRecord = TraScp.GetObject(ObjIib, OpenMode.ForRead) 'open entity id into transaction
                If Not ObjBdb.IsDependent Then CntObj += 1 'increment iteration (but exclude xref UCS systems that are dependant)
            Next ObjIib 'finished
            SymDic.Add("UCS Systems", CntObj) 'add collection item to external dictionary

            CntObj = 0 'initialise count
            Dim VptTbl As ViewTable = DocDbs.ViewTableId.GetObject(OpenMode.ForRead)
            For Each ObjIib As ObjectId In VptTbl 'branch through table getting entity id's
                Dim ObjBdb As ViewTableRecord = TraScp.GetObject(ObjIib, OpenMode.ForRead) 'open entity id into transaction
                If Not ObjBdb.IsDependent Then CntObj += 1 'increment iteration (but exclude xref named views that are dependant)
            Next ObjIib 'finished
            SymDic.Add("Named Views", CntObj) 'add collection item to external dictionary

            CntObj = 0 'initialise count
            Dim RegTbl As RegAppTable = DocDbs.RegAppTableId.GetObject(OpenMode.ForRead)
            For Each ObjIib As ObjectId In RegTbl 'branch through table getting entity id's
                Dim ObjBdb As RegAppTableRecord = TraScp.GetObject(ObjIib, OpenMode.ForRead) 'open entity id into transaction
                If Not ObjBdb.IsDependent Then CntObj += 1 'increment iteration
            Next ObjIib 'finished
            SymDic.Add("Application ID", CntObj) 'add collection item to external dictionary

            CntObj = 0 'initialise count
            ' Table styles live in a dictionary, not a symbol table, so there is no IsDependent
            ' flag. Xref-dependent names take the form "xref|name", so the pipe is checked
            ' instead.
            Dim DbsTbl As DBDictionary = TraScp.GetObject(DocDbs.TableStyleDictionaryId, OpenMode.ForRead)

            For Each Itm As System.Collections.DictionaryEntry In DbsTbl
                Dim AltTbl As TableStyle = TraScp.GetObject(Itm.Value, OpenMode.ForRead)

                If Not AltTbl.Name.Contains("|") Then CntObj += 1 'exclude table styles whose name contains a pipe "|"
            Next Itm
            SymDic.Add("Table Styles", CntObj) 'add collection item to external dictionary
        End Using
    End Sub
End Class
