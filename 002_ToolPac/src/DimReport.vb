' Shows the active drawing's dimension styles in a checkable grid and builds a side-by-side report
' of dimension variable values for the checked styles. On load the grid is filled from the
' dimension style table, sorted by name with every style checked, and a first report is generated.
' After that, each check box change and each Select All or Select None click rebuilds the report.
' GenReport makes a table with one row per entry in PrpLst and one column per checked style, reads
' each value by property name inside a read transaction, and hands the table to DatRep. The
' splitter width is restored from the registry on load and saved there on close, under ObjKey.
Imports System.Windows.Forms

Public Class DimReport


    ''' <summary>
    ''' Stays True until MainForm_Load finishes, so check values set while the grid is being filled
    ''' do not trigger extra reports.
    ''' </summary>
    Private IsInit As Boolean = True                           'IsInit Initialize Form
    ''' <summary>
    ''' Used both as the registry key for saved layout and as the base name of the help topic file.
    ''' </summary>
    Private ObjKey As String = "DimStyRep"

    ''' <summary>
    ''' Each entry must match a readable property name on DimStyleTableRecord, because CallByName
    ''' looks it up by this exact string. The list order sets the report row order.
    ''' </summary>
    Private PrpLst As New List(Of String)(New String() {"Dimadec", "Dimalt", "Dimaltd", "Dimaltf", "Dimaltrnd",
                                                        "Dimalttd", "Dimalttz", "Dimaltu", "Dimaltz", "Dimapost",
                                                        "Dimarcsym", "Dimasz", "Dimatfit", "Dimaunit", "Dimazin",
                                                        "Dimblk", "Dimblk1", "Dimblk2", "Dimcen", "Dimclrd",
                                                        "Dimclre", "Dimclrt", "Dimdec", "Dimdle", "Dimdli",
                                                        "Dimdsep", "Dimexe", "Dimexo", "Dimfrac", "Dimfxlen",
                                                        "DimfxlenOn", "Dimgap", "Dimjogang", "Dimjust", "Dimldrblk",
                                                        "Dimlfac", "Dimlim", "Dimltex1", "Dimltex2", "Dimltype",
                                                        "Dimlunit", "Dimlwd", "Dimlwe", "Dimpost", "Dimrnd",
                                                        "Dimsah", "Dimscale", "Dimsd1", "Dimsd2", "Dimse1",
                                                        "Dimse2", "Dimsoxd", "Dimtad", "Dimtdec", "Dimtfac",
                                                        "Dimtfill", "Dimtfillclr", "Dimtih", "Dimtix", "Dimtm",
                                                        "Dimtmove", "Dimtofl", "Dimtoh", "Dimtol", "Dimtolj",
                                                        "Dimtp", "Dimtsz", "Dimtvp", "Dimtxsty", "Dimtxt",
                                                        "Dimtzin", "Dimupt", "Dimzin"})

    ''' <summary>
    ''' Rebuilds the whole report from scratch on every call. It reads the current check state of
    ''' StyGrd, so any pending edit must be committed first.
    ''' </summary>
    Private Sub GenReport()

        Dim hdr As New Dictionary(Of String, String)          'Setup the report header
        hdr.Add("Drawing:", IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX") & IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME"))
        hdr.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))
        DatRep.SetHeader(hdr)

        Dim panTab As New DataTable                           'Set a data table for the pane grid
        panTab.Columns.Add("Variable", GetType(System.String))
        ' Column 0 holds the check box and column 1 the style name. Each checked style adds one
        ' column, in grid order.
        For i As Integer = 0 To StyGrd.RowCount - 1
            If StyGrd(0, i).Value = True Then
                panTab.Columns.Add(StyGrd(1, i).Value, GetType(System.String))
            End If
        Next
        ' Rows are added even when no style is checked, so the report still lists the variable
        ' names.
        For i As Integer = 0 To PrpLst.Count - 1
            panTab.Rows.Add()
            panTab.Rows(i)(0) = PrpLst(i).ToUpper
        Next
        ' For example, with three styles of which two are checked, the table has three columns and
        ' c takes the values 1 and 2.
        If panTab.Columns.Count > 1 Then                      'There are some selected styles
            Dim c As Integer = 1
            Dim acDB As Teigha.DatabaseServices.Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using acTrans As Teigha.DatabaseServices.Transaction = acDB.TransactionManager.StartTransaction()
                Dim oDimStyt As Teigha.DatabaseServices.DimStyleTable = acDB.DimStyleTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead, False)
                ' Uses the same filter and order as the column loop above, so c always points at
                ' the column made for this style.
                For i As Integer = 0 To StyGrd.RowCount - 1
                    If StyGrd(0, i).Value = True Then
                        Dim vpName As String = StyGrd(1, i).Value
                        Dim vRec As Teigha.DatabaseServices.DimStyleTableRecord = acTrans.GetObject(oDimStyt.Item(vpName), Teigha.DatabaseServices.OpenMode.ForRead)
                        For j As Integer = 0 To PrpLst.Count - 1
                            Dim result As String = ""
                            Select Case PrpLst(j)
                                ' These properties return object ids that are resolved to record
                                ' names. An invalid id leaves the cell empty.
                                Case "Dimblk", "Dimblk1", "Dimblk2", "Dimldrblk"
                                    Dim blkId As Teigha.DatabaseServices.ObjectId = CallByName(vRec, PrpLst(j), CallType.Get)
                                    If blkId.IsValid Then
                                        Dim blkRec As Teigha.DatabaseServices.BlockTableRecord = acTrans.GetObject(blkId, Teigha.DatabaseServices.OpenMode.ForRead)
                                        result = blkRec.Name
                                    End If
                                Case "Dimclrd", "Dimclre", "Dimclrt", "Dimtfillclr"
                                    ' The color property is read late-bound, and its display name
                                    ' is what goes in the cell.
                                    result = CallByName(vRec, PrpLst(j), CallType.Get).ColorNameForDisplay
                                Case "Dimtxsty"
                                    Dim txtRec As Teigha.DatabaseServices.TextStyleTableRecord = acTrans.GetObject(vRec.Dimtxsty, Teigha.DatabaseServices.OpenMode.ForRead)
                                    result = txtRec.Name
                                Case "Dimltype", "Dimltex1", "Dimltex2"
                                    Dim ltRecId As Teigha.DatabaseServices.ObjectId = CallByName(vRec, PrpLst(j), CallType.Get)
                                    If ltRecId.IsValid Then
                                        Dim ltRec As Teigha.DatabaseServices.LinetypeTableRecord = acTrans.GetObject(ltRecId, Teigha.DatabaseServices.OpenMode.ForRead)
                                        result = ltRec.Name
                                    End If
                                Case Else
                                    ' A property read that throws shows ######## in its cell
                                    ' instead of stopping the report.
                                    Try
                                        result = CallByName(vRec, PrpLst(j), CallType.Get)
                                    Catch ex As System.Exception
                                        result = "########"
                                    End Try
                            End Select
                            panTab.Rows(j)(c) = result
                        Next
                        c += 1
                    End If
                Next
            End Using
        End If

        DatRep.SetData(panTab)
        DatRep.Generate()

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Load reads this value back as SplitterDistance, and falls back to the current panel
        ' width when nothing is stored.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        SplCon.SplitterDistance = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        Dim db As Teigha.DatabaseServices.Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Teigha.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            Dim oStylT As Teigha.DatabaseServices.DimStyleTable = db.DimStyleTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead, False)
            For Each styId As Teigha.DatabaseServices.ObjectId In oStylT
                Dim oStylR As Teigha.DatabaseServices.DimStyleTableRecord = acTrans.GetObject(styId, Teigha.DatabaseServices.OpenMode.ForRead, False)
                ' Every style starts checked, so the first report covers all styles.
                StyGrd.Rows.Add(True, oStylR.Name)
            Next
        End Using
        ' Sorts by the style name column, which sets the column order of every report.
        StyGrd.Sort(StyGrd.Columns.Item(1), System.ComponentModel.ListSortDirection.Ascending)

        DatRep.SetHelpTopic(ObjKey & ".htm")
        DatRep.ShowNumerics(False)
        GenReport()
        IsInit = False

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Leaves no cell selected when the form first appears.
        StyGrd.CurrentCell = Nothing
    End Sub

    Private Sub StyGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles StyGrd.CurrentCellDirtyStateChanged

        ' A check box click only marks the cell dirty. Committing at once makes the new value
        ' visible to GenReport, which reads the cell values.
        If Not IsInit Then
            If StyGrd.IsCurrentCellDirty Then
                StyGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
                GenReport()
            End If
        End If

    End Sub

    Private Sub SelAll_Click(sender As System.Object, e As System.EventArgs) Handles SelAll.Click

        ' Clears the current cell before setting values, so a cell still being edited does not
        ' keep its own pending value.
        StyGrd.CurrentCell = Nothing
        For i As Integer = 0 To StyGrd.RowCount - 1
            StyGrd(0, i).Value = True
        Next
        GenReport()

    End Sub

    Private Sub SelNon_Click(sender As System.Object, e As System.EventArgs) Handles SelNon.Click

        ' Same as Select All, but unchecks every style. The report then keeps only the variable
        ' name column.
        StyGrd.CurrentCell = Nothing
        For i As Integer = 0 To StyGrd.RowCount - 1
            StyGrd(0, i).Value = False
        Next
        GenReport()

    End Sub

End Class
