' Counts the entities in one chosen layout by their .NET type name and shows the totals in PrcGrd.
' If IncSym is checked, SymDic's entries are added as shaded rows at the top. On load the form
' restores its splitter width and checkbox state from the registry, fills LyoLst with the layout
' names and sets it to the current layout from CTAB. Choosing a layout or clicking IncSym rebuilds
' the grid. Closing the form saves both settings.
Option Explicit On
Option Infer Off
Option Strict On
Imports System.ComponentModel
Imports IntelliCAD.ApplicationServices
Imports Teigha.DatabaseServices
Partial Public Class InqDwgStatus
    ''' <summary>
    ''' Registry key under "ToolPac" for this form's settings, and the topic key passed to the help
    ''' call.
    ''' </summary>
    Private ObjKey As String = "InqDwgSta"
    ''' <summary>
    ''' Calls the layout handler directly, so the grid is rebuilt for the same layout with or
    ''' without the symbol rows.
    ''' </summary>
    Private Sub IncSym_Click(sender As Object, e As EventArgs) Handles IncSym.Click
        LyoLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Sorted by key, so its rows are inserted at the top of the grid in key order.
    ''' </summary>
    Private SymDic As New SortedDictionary(Of String, Long)
    ''' <summary>
    ''' Scans the block records flagged as layouts and uses the first whose layout name equals
    ''' LyoLst.Text. If none matches, the grid keeps its old rows.
    ''' </summary>
    Private Sub LyoLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LyoLst.SelectedIndexChanged
        Dim LayNam As String = LyoLst.Text
        Dim TmpDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As Transaction = TmpDbs.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = DirectCast(TmpDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            For Each SymOid As ObjectId In BlkTbl
                Dim TmpRcd As BlockTableRecord = DirectCast(Trans.GetObject(SymOid, OpenMode.ForRead), BlockTableRecord)
                If TmpRcd.IsLayout Then
                    Dim TmpLay As Layout = DirectCast(Trans.GetObject(TmpRcd.LayoutId, OpenMode.ForRead), Layout)
                    If TmpLay.LayoutName = LayNam Then
                        Dim RcdDic As New Dictionary(Of String, Long)
                        For Each TmpOid As ObjectId In TmpRcd
                            Dim TmpEnt As Entity = DirectCast(Trans.GetObject(TmpOid, OpenMode.ForRead), Entity)
                            ' Counts are keyed by runtime class name, so three lines and a circle
                            ' give the rows 3 Line and 1 Circle.
                            Dim CrcNam As String = TmpEnt.GetType.Name
                            If Not RcdDic.ContainsKey(CrcNam) Then
                                RcdDic.Add(CrcNam, 1)
                            Else
                                RcdDic(CrcNam) += 1
                            End If
                        Next
                        PrcGrd.SuspendLayout()
                        ' Clearing first stops rows from the previously selected layout from
                        ' remaining.
                        PrcGrd.Rows.Clear()
                        For Each KvpRcd As KeyValuePair(Of String, Long) In RcdDic
                            PrcGrd.Rows.Add(KvpRcd.Value, KvpRcd.Key)
                        Next
                        ' Sorts by the type-name column before the symbol rows go in, so those
                        ' rows stay at the top and are not mixed into the sort.
                        PrcGrd.Sort(PrcGrd.Columns(1), ListSortDirection.Ascending)
                        If IncSym.Checked Then
                            Dim KvpIdx As Integer = 0
                            For Each SymKvp As KeyValuePair(Of String, Long) In SymDic
                                ' KvpIdx starts at 0 and counts up, so the symbol rows keep
                                ' SymDic's order above the sorted counts.
                                PrcGrd.Rows.Insert(KvpIdx, SymKvp.Value, SymKvp.Key)
                                For ColIdx As Integer = 0 To 1 Step 1
                                    PrcGrd.Item(ColIdx, KvpIdx).Style.BackColor = Color.Gainsboro
                                Next
                                KvpIdx = KvpIdx + 1
                            Next
                        End If
                        PrcGrd.ResumeLayout()
                        ' Clears the current-cell selection after the rebuild.
                        PrcGrd.CurrentCell = Nothing
                        Exit For
                    End If
                End If
            Next
        End Using
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The Panel1 width saved here is restored as SplitterDistance on load.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncSym", IncSym.Checked)
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The fallback is the current width, so the layout stays unchanged when nothing has been
        ' stored yet.
        SplCon.SplitterDistance = CInt(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width))
        IncSym.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncSym", False))
        Using Trans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            LyoLst.Items.AddRange(SupExtEditor.LayoutList(SupExtEditor.ActEdt).ToArray)
            Trans.Commit()
        End Using
        TableListBuild()
        LyoLst.Text = CStr(Core.Application.GetSystemVariable("CTAB"))
        ' Lets the form receive Escape in KeyDown before the focused control, so Escape closes the
        ' form.
        Me.KeyPreview = True
    End Sub
    Private Sub ResCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResCpy.Click
        ' The result buttons pass the grid as shown, including any shaded symbol rows.
        SupExtDataGrid.Copy(PrcGrd)
    End Sub
    Private Sub ResExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub
    Private Sub ResPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub
    Private Sub ResSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResSav.Click
        SupExtDataGrid.SendToFile(PrcGrd)
    End Sub
    Private Sub ResTbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub
    Private Sub ResWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs)
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
