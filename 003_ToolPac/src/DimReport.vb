' Builds a side-by-side report of dimension style settings for the active AutoCAD drawing, with
' one column per style ticked in a grid and one row per variable name in a fixed list. On load the
' form fills the grid with each dimension style name, sorts it, ticks all of them and builds the
' first report. Ticking a style, Select All and Select None each rebuild the report. GenReport
' opens each ticked style record for read and turns object references into names before passing a
' header dictionary and a DataTable to DatRep. The splitter width is saved to the registry on
' close and restored on load.
Imports Autodesk.AutoCAD.DatabaseServices
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class DimReport

    ''' <summary>
    ''' Stays True until Load has built the first report, so the dirty-state handler does not
    ''' rebuild while the grid is being filled.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Serves as both the registry subkey and the help topic file name.
    ''' </summary>
    Private ObjKey As String = "DimStyRep"
    ''' <summary>
    ''' Each entry is a report row label, shown upper-cased, and is also read by name from
    ''' DimStyleTableRecord through CallByName, so its spelling must match a property.
    ''' </summary>
    Private PrpLst As New List(Of String)({"Dimadec", "Dimalt", "Dimaltd", "Dimaltf", "Dimaltrnd", "Dimalttd", "Dimalttz", "Dimaltu", "Dimaltz", _
                                           "Dimapost", "Dimarcsym", "Dimasz", "Dimatfit", "Dimaunit", "Dimazin", "Dimblk", "Dimblk1", "Dimblk2", "Dimcen", _
                                           "Dimclrd", "Dimclre", "Dimclrt", "Dimdec", "Dimdle", "Dimdli", "Dimdsep", "Dimexe", "Dimexo", "Dimfrac", "Dimfxlen", "DimfxlenOn", _
                                           "Dimgap", "Dimjogang", "Dimjust", "Dimldrblk", "Dimlfac", "Dimlim", "Dimltex1", "Dimltex2", "Dimltype", _
                                           "Dimlunit", "Dimlwd", "Dimlwe", "Dimpost", "Dimrnd", "Dimsah", "Dimscale", "Dimsd1", "Dimsd2", "Dimse1", "Dimse2", "Dimsoxd", _
                                           "Dimtad", "Dimtdec", "Dimtfac", "Dimtfill", "Dimtfillclr", "Dimtih", "Dimtix", "Dimtm", "Dimtmove", _
                                           "Dimtofl", "Dimtoh", "Dimtol", "Dimtolj", "Dimtp", "Dimtsz", "Dimtvp", _
                                           "Dimtxsty", "Dimtxt", "Dimtzin", "Dimupt", "Dimzin"})

    ''' <summary>
    ''' Rebuilds the whole report on each call. Grid column 0 holds the tick box and column 1 holds
    ''' the style name.
    ''' </summary>
    Private Sub GenReport()
        '
        ' Set up the Drawing/date header table
        Dim HdrDat As New Dictionary(Of String, String)
        HdrDat.Add("Drawing:", AcApp.GetSystemVariable("DWGPREFIX") & AcApp.GetSystemVariable("DWGNAME"))
        HdrDat.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))
        DatRep.SetHeader(HdrDat)
        '
        ' Set up a table for the report data (datagridview)
        Dim DatTab As New DataTable()
        DatTab.Columns.Add("Variable", GetType(String))
        ' Adds one DataTable column per ticked style, named after that style.
        For Stp As Integer = 0 To (StyGrd.RowCount - 1)
            If StyGrd(0, Stp).Value = True Then
                DatTab.Columns.Add(StyGrd(1, Stp).Value, GetType(String))
            End If
        Next
        ' Rows are created for every variable even when no style is ticked, so the report then
        ' shows only the Variable column.
        For Rpc As Integer = 0 To (PrpLst.Count - 1)
            DatTab.Rows.Add()
            DatTab.Rows(Rpc)(0) = PrpLst(Rpc).ToUpper
        Next
        '
        ' Gather the report data
        If DatTab.Columns.Count > 1 Then
            ' Advances only for ticked rows, matching the order in which columns were added. For
            ' example, if style A is unticked and B and C are ticked, B fills column 1 and C fills
            ' column 2.
            Dim ColCnt As Integer = 1
            Dim Db As Database = AcApp.DocumentManager.MdiActiveDocument.Database
            Using Tr As Transaction = Db.TransactionManager.StartTransaction()
                Dim DimSt As DimStyleTable = Db.DimStyleTableId.GetObject(OpenMode.ForRead, False)
                For Stp As Integer = 0 To (StyGrd.RowCount - 1)
                    If StyGrd(0, Stp).Value = True Then
                        Dim StyNam As String = StyGrd(1, Stp).Value
                        Dim DimStb As DimStyleTableRecord = Tr.GetObject(DimSt(StyNam), OpenMode.ForRead)
                        '
                        ' Cycle from PrpLst through the datatable
                        For Rpc As Integer = 0 To (PrpLst.Count - 1)
                            Dim ValStg As String = ""
                            Dim FldNam As String = PrpLst(Rpc)
                            Select Case FldNam
                                ' These properties hold ObjectIds. An invalid id leaves the cell
                                ' empty; otherwise the block record's name is shown.
                                Case "Dimblk", "Dimblk1", "Dimblk2", "Dimldrblk"
                                    Dim BlkId As ObjectId = CallByName(DimStb, FldNam, CallType.Get)
                                    If (BlkId.IsValid) Then
                                        Dim BlkTb As BlockTableRecord = Tr.GetObject(BlkId, OpenMode.ForRead)
                                        ValStg = BlkTb.Name
                                    End If
                                ' The property returns a colour object, and the report shows its
                                ' display name.
                                Case "Dimclrd", "Dimclre", "Dimclrt", "Dimtfillclr"
                                    Dim ColObj As Object = CallByName(DimStb, FldNam, CallType.Get)
                                    ValStg = ColObj.ColorNameForDisplay
                                Case "Dimtxsty"
                                    Dim TxtTb As TextStyleTableRecord = Tr.GetObject(DimStb.Dimtxsty, OpenMode.ForRead)
                                    ValStg = TxtTb.Name
                                ' Linetype ids are handled the same way as the arrowhead blocks: a
                                ' name when the id is valid, an empty cell otherwise.
                                Case "Dimltype", "Dimltex1", "Dimltex2"
                                    Dim LteId As ObjectId = CallByName(DimStb, FldNam, CallType.Get)
                                    If (LteId.IsValid) Then
                                        Dim LteTb As LinetypeTableRecord = Tr.GetObject(LteId, OpenMode.ForRead)
                                        ValStg = LteTb.Name
                                    End If
                                ' Remaining properties are converted to text through late binding.
                                ' Any exception while reading or converting shows ######## instead
                                ' of stopping the report.
                                Case Else
                                    Try
                                        ValStg = CallByName(DimStb, PrpLst(Rpc), CallType.Get)
                                    Catch ex As Exception
                                        ValStg = "########"
                                    End Try
                            End Select
                            ' Row index Rpc lines up with PrpLst because the rows were added in
                            ' list order.
                            DatTab.Rows(Rpc)(ColCnt) = ValStg
                        Next
                        ColCnt += 1
                    End If
                Next
            End Using
        End If
        '
        ' Send the report data & generate the report
        DatRep.SetData(DatTab)
        DatRep.Generate()
        '
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                     Handles Me.FormClosing
        '
        ' Store the grid width
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        '
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        ' Get the stored system settings
        SplCon.SplitterDistance = CInt(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width))
        '
        ' Load the style names
        Dim Db As Database = AcApp.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim DimSt As DimStyleTable = Db.DimStyleTableId.GetObject(OpenMode.ForRead, False)
            For Each StyId As ObjectId In DimSt
                Dim DimStb As DimStyleTableRecord = Tr.GetObject(StyId, OpenMode.ForRead, False)
                StyGrd.Rows.Add(True, DimStb.Name)
            Next
        End Using
        ' Sorting happens after the grid is filled, so report columns appear in alphabetical order
        ' of style name.
        StyGrd.Sort(StyGrd.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        '
        ' display the reporting form
        DatRep.SetHelpTopic(ObjKey & ".htm")
        DatRep.ShowNumerics(False)
        ' The first report is built while IsInit is still True, and IsInit is cleared only
        ' afterwards.
        GenReport()
        IsInit = False
        '
    End Sub

    ''' <summary>
    ''' Clears the current cell so that no cell shows as selected when the form first appears.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        '
        StyGrd.CurrentCell = Nothing
        '
    End Sub

    Private Sub StyGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StyGrd.CurrentCellDirtyStateChanged
        '
        If (Not IsInit) Then
            ' A tick box change reaches Value only after it is committed. Committing here lets
            ' GenReport see the new tick at once instead of waiting for the cell to lose focus.
            If (StyGrd.IsCurrentCellDirty) Then
                'Commit the value to the datagridview
                StyGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
                GenReport()
            End If
        End If
        '
    End Sub

    Private Sub SelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelAll.Click
        '
        StyGrd.CurrentCell = Nothing
        For Stp As Integer = 0 To (StyGrd.RowCount - 1)
            StyGrd(0, Stp).Value = True
        Next
        GenReport()
        '
    End Sub

    Private Sub SelNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelNon.Click
        '
        StyGrd.CurrentCell = Nothing
        For Stp As Integer = 0 To (StyGrd.RowCount - 1)
            StyGrd(0, Stp).Value = False
        Next
        GenReport()
        '
    End Sub

End Class
