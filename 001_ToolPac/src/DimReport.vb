' Builds a comparison table of dimension-style settings for the active drawing, with one row per
' variable and one column per style ticked in StyGrd. Load fills the grid with every style name
' (all ticked), sorts it and draws the first report. Each checkbox change, Select All or Select
' None then rebuilds the whole table through GenReport. Values come from late-bound property reads
' on each DimStyleTableRecord, and block, colour, text-style and linetype references are turned
' into readable names. The splitter position is kept in the registry under ObjKey between
' sessions.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices

Public Class DimReport
    ' Flag to prevent code firing during initialization
    Private IsInit As Boolean = True
    ' Registry Object Key
    Private ObjKey As String = "DimStyRep"
    ' Property list for reporting
    Private PrpLst As New List(Of String) From {"Dimadec", "Dimalt", "Dimaltd", "Dimaltf", _
    "Dimaltrnd", "Dimalttd", "Dimalttz", "Dimaltu", "Dimaltz", "Dimapost", "Dimarcsym", _
    "Dimasz", "Dimatfit", "Dimaunit", "Dimazin", "Dimblk", "Dimblk1", "Dimblk2", "Dimcen", _
    "Dimclrd", "Dimclre", "Dimclrt", "Dimdec", "Dimdle", "Dimdli", "Dimdsep", "Dimexe", _
    "Dimexo", "Dimfrac", "Dimfxlen", "DimfxlenOn", "Dimgap", "Dimjogang", "Dimjust", _
    "Dimldrblk", "Dimlfac", "Dimlim", "Dimltex1", "Dimltex2", "Dimltype", "Dimlunit", _
    "Dimlwd", "Dimlwe", "Dimpost", "Dimrnd", "Dimsah", "Dimscale", "Dimsd1", "Dimsd2", _
    "Dimse1", "Dimse2", "Dimsoxd", "Dimtad", "Dimtdec", "Dimtfac", "Dimtfill", "Dimtfillclr", _
    "Dimtih", "Dimtix", "Dimtm", "Dimtmove", "Dimtofl", "Dimtoh", "Dimtol", "Dimtolj", _
    "Dimtp", "Dimtsz", "Dimtvp", "Dimtxsty", "Dimtxt", "Dimtzin", "Dimupt", "Dimzin"}
    ''' <summary>
    ''' Rebuilds the header and the whole DataTable from the current checkbox states every time it
    ''' runs, then passes both to DatRep.
    ''' </summary>
    Private Sub GenReport()
        ' Initialize for reporting
        Dim HdrTxt As New Dictionary(Of String, String)
        HdrTxt.Add("Drawing:", Application.GetSystemVariable("DWGPREFIX") & Application.GetSystemVariable("DWGNAME"))
        HdrTxt.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))
        DatRep.SetHeader(HdrTxt)
        Dim DimTab As New DataTable
        DimTab.Columns.Add("Variable", GetType(System.String))
        Dim Fr As Integer = 0
        Dim Fc As Integer
        Dim Pr As Integer
        ' Add a column for each selected style
        For Fr = 0 To StyGrd.RowCount - 1
            If StyGrd.Item(0, Fr).Value = True Then
                DimTab.Columns.Add(StyGrd.Item(1, Fr).Value, GetType(System.String))
            End If
        Next Fr
        ' Report variable names
        For Pr = 0 To PrpLst.Count - 1
            ' Row index Pr lines up with PrpLst index Pr, so later writes can go straight to
            ' DimTab.Rows(Pr).
            DimTab.Rows.Add()
            DimTab.Rows(Pr).Item(0) = PrpLst(Pr).ToUpper
        Next
        ' With no style ticked the table keeps only the Variable column. It is still sent to
        ' DatRep, which gives a list of names with no values.
        If DimTab.Columns.Count > 1 Then
            ' At least 1 style selected for reporting
            Dim Fc0 As Integer
            ' Column 0 is Variable, so the first ticked style writes to column 1. For example, if
            ' only rows 0 and 2 are ticked, they fill columns 1 and 2.
            Fc = 1
            Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim Tr As Transaction = Db.TransactionManager.StartTransaction()
            Using Tr
                Dim Dst As DimStyleTable = CType(Db.DimStyleTableId.GetObject(OpenMode.ForRead, False), DimStyleTable)
                For Fc0 = 0 To StyGrd.RowCount - 1
                    If StyGrd.Item(0, Fc0).Value = True Then
                        ' Style selected
                        Dim StyNam As String = CStr(StyGrd.Item(1, Fc0).Value)
                        ' Looks the record up in the style table by its name, as read from the
                        ' grid.
                        Dim Dsr As DimStyleTableRecord = CType(Tr.GetObject(Dst(StyNam), OpenMode.ForRead), DimStyleTableRecord)
                        ' Output each property
                        For Pr = 0 To PrpLst.Count - 1
                            Dim Rtn As String = ""
                            Dim Xpr As String = PrpLst(Pr)
                            Select Case Xpr
                                ' These properties hold ObjectIds of arrow blocks. An invalid id,
                                ' such as the default arrow, leaves the cell empty.
                                Case "Dimblk", "Dimblk1", "Dimblk2", "Dimldrblk"
                                    Dim Bid As ObjectId = CType(CallByName(Dsr, Xpr, CallType.Get), ObjectId)
                                    If Bid.IsValid Then
                                        Dim Btr As BlockTableRecord = CType(Tr.GetObject(Bid, OpenMode.ForRead), BlockTableRecord)
                                        Rtn = Btr.Name
                                    End If
                                ' Colour values are read late-bound so that ColorNameForDisplay
                                ' can be shown instead of the raw object's text.
                                Case "Dimclrd", "Dimclre", "Dimclrt", "Dimtfillclr"
                                    Dim Dbc As Object = CallByName(Dsr, Xpr, CallType.Get)
                                    Rtn = Dbc.ColorNameForDisplay
                                Case "Dimtxsty"
                                    Dim Tsr As TextStyleTableRecord = CType(Tr.GetObject(Dsr.Dimtxsty, OpenMode.ForRead), TextStyleTableRecord)
                                    Rtn = Tsr.Name
                                Case "Dimltype", "Dimltex1", "Dimltex2"
                                    Dim Lid As ObjectId = CType(CallByName(Dsr, Xpr, CallType.Get), ObjectId)
                                    If Lid.IsValid Then
                                        Dim Ltr As LinetypeTableRecord = CType(Tr.GetObject(Lid, OpenMode.ForRead), LinetypeTableRecord)
                                        Rtn = Ltr.Name  ' This will get the linetype name
                                    End If
                                Case Else
                                    ' General or unwritten variable
                                    Try
                                        ' Any property that CallByName cannot read or CStr cannot
                                        ' convert is shown as ######## rather than stopping the
                                        ' report.
                                        Rtn = CStr(CallByName(Dsr, PrpLst(Pr), CallType.Get))
                                    Catch ex As Exception
                                        Rtn = "########"
                                    End Try
                            End Select
                            DimTab.Rows(Pr).Item(Fc) = Rtn
                        Next
                        ' Advances only for ticked rows, keeping style columns packed with no
                        ' gaps.
                        Fc += 1
                    End If
                Next Fc0
            End Using
        End If
        DatRep.SetData(DimTab)
        DatRep.Generate()
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the left panel width so the next Load can restore the splitter.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The current width is passed as the fallback for a first run with no stored value.
        SplCon.SplitterDistance = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Dim0 As ObjectId = Db.DimStyleTableId
            Dim Dst As DimStyleTable = CType(Dim0.GetObject(OpenMode.ForRead, False), DimStyleTable)
            For Each Dim1 As ObjectId In Dst
                Dim Ldr As DimStyleTableRecord = CType(Tr.GetObject(Dim1, OpenMode.ForRead, False), DimStyleTableRecord)
                StyGrd.Rows.Add(True, Ldr.Name)
            Next
        End Using
        ' Sorts by style name after all rows are added.
        StyGrd.Sort(StyGrd.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        DatRep.SetHelpTopic(ObjKey & ".htm")
        DatRep.ShowNumerics(False)
        ' Runs while IsInit is still True; the flag is cleared only after the first report is
        ' built.
        GenReport()
        IsInit = False
    End Sub
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Prevents 1st check box from being checked by default
        StyGrd.CurrentCell = Nothing
    End Sub
    Private Sub StyGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles StyGrd.CurrentCellDirtyStateChanged
        If Not IsInit Then
            If StyGrd.IsCurrentCellDirty Then
                ' Commits the checkbox edit at once, so GenReport reads the new tick state rather
                ' than the value from before the click.
                StyGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
                GenReport()
            End If
        End If
    End Sub
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        ' Clears the current cell so no cell is being edited while column 0 is rewritten in code.
        StyGrd.CurrentCell = Nothing
        For Idx As Integer = 0 To StyGrd.RowCount - 1
            StyGrd.Item(0, Idx).Value = True
        Next
        ' The loop sets values in code, so the report is rebuilt once here after all ticks are
        ' set.
        GenReport()
    End Sub
    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        StyGrd.CurrentCell = Nothing
        For Idx As Integer = 0 To StyGrd.RowCount - 1
            StyGrd.Item(0, Idx).Value = False
        Next
        GenReport()
    End Sub
End Class
