' Handles the buttons and selections on three tabs of the DwgProcess form. The variables tab keeps
' names in column 0 of VarGrd and writes each looked-up value as text into column 1. The layer
' state tab builds a list of command and argument rows in StaGrd. The tables tab rebuilds
' TablesResGrd from the delimited strings in TablesDatLst whenever the object type selection
' changes. The load, save, copy, print and export buttons hand the grids to SupExtDataGrid
' helpers.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Ribbon
Imports Bricscad.Windows
Imports System.ComponentModel
Imports System.IO
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.LayerManager
Imports Teigha.PlotConfiguration
Imports Teigha.PlottingServices
Imports Teigha.Runtime

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    Private Structure RepRec
        Dim ObjTyp As String
        Dim FndDat As String
        Dim RepDat As String
    End Structure

    ''' <summary>
    ''' Reads the system variable named in the current row and writes a text form of its value into
    ''' the same row, so the grid always shows the value as of the last click.
    ''' </summary>
    Private Sub VarGet_Click(sender As Object, e As EventArgs) Handles VarGet.Click
        If VarGrd.RowCount > 0 Then
            Dim VarNam, VarVal As String
            VarVal = ""
            VarNam = VarGrd.Item(0, VarGrd.CurrentRow.Index).Value         'Get the variable name in the list so we know which one to get
            Dim myval = Bricscad.ApplicationServices.Application.GetSystemVariable(VarNam)          'Get the system variable
            ' Point3d and Point2d are structures, so VarType would report them as user defined
            ' types and fall to Case Else; copying their coordinates into a Double array routes
            ' them to the array case below instead.
            If TypeOf myval Is Point3d Then
                myval = New Double() {myval.X, myval.Y, myval.Z}
            ElseIf TypeOf myval Is Point2d Then
                myval = New Double() {myval.X, myval.Y}
            End If
            ' Types not listed here, such as Boolean, only raise the message box and leave VarVal
            ' empty, so column 1 of the row is blanked.
            Select Case VarType(myval)
                Case VariantType.Double                     'Is it a real number? Then convert to significant digits
                    VarVal = FormatSig(myval, 16)
                Case VariantType.Short, VariantType.Integer, VariantType.Long, VariantType.String       'Is it an integer or string? No change
                    VarVal = myval
                ' vbArray + vbDouble is a one-dimensional Double array, which here only comes from
                ' the point conversion above; a Point3d of (1, 2, 3) ends up as the three
                ' FormatSig results joined by commas.
                Case Is = vbArray + vbDouble                   'Is it an array of real numbers?
                    VarVal = FormatSig(myval(0), 16) + "," + FormatSig(myval(1), 16)        'We will always get two elements for an array
                    ' An upper bound of 2 means three elements, that is, the array came from a
                    ' Point3d.
                    If UBound(myval) = 2 Then                   'Possibly 3 though. If so, add to the string
                        VarVal = VarVal + "," + FormatSig(myval(2), 16)
                    End If
                Case Else
                    MsgBox("Unrecognized Variable Type - Contact AlreMex!", vbOKOnly + vbExclamation)
            End Select
            ' Runs for every type, including the unrecognized case, so an earlier value in the row
            ' is always replaced.
            VarGrd.Item(1, VarGrd.CurrentRow.Index).Value = VarVal    'Add the result to the list
        End If
    End Sub

    ''' <summary>
    ''' Fills VarGrd from a file chosen with the .tvl filter, so a saved list of variable names can
    ''' be reused.
    ''' </summary>
    Private Sub VarLod_Click(sender As Object, e As EventArgs) Handles VarLod.Click
        SupExtDataGrid.FileLoad(VarGrd, "ToolPac Variable List (*.tvl)", "")
    End Sub

    ''' <summary>
    ''' Removes names and values alike; nothing is kept from the old list.
    ''' </summary>
    Private Sub VarNew_Click(sender As Object, e As EventArgs) Handles VarNew.Click
        VarGrd.Rows.Clear()
    End Sub

    Private Sub VarPrt_Click(sender As Object, e As EventArgs) Handles VarPrt.Click
        SupExtDataGrid.SendToBrowser(VarGrd)
    End Sub

    Private Sub VarSav_Click(sender As Object, e As EventArgs) Handles VarSav.Click
        SupExtDataGrid.FileSave(VarGrd, "ToolPac Variable List (*.tvl)")
    End Sub

    ''' <summary>
    ''' Adds rows to StaGrd, each with the command chosen in StaCmd in column 0 and its argument in
    ''' column 1. Delete and Restore store a single state name, while Describe and Rename store the
    ''' typed NAME=VALUE text as one unsplit string. Export stores a folder, and Import adds one row
    ''' per chosen .las file. Input that fails IsValid, a cancelled dialog, or a command text not
    ''' listed here adds no row.
    ''' </summary>
    Private Sub StaAdd_Click(sender As Object, e As EventArgs) Handles StaAdd.Click
        Dim DelNam As String
        Dim DscStr As String
        Select Case StaCmd.Text
            Case "Delete"                           'Delete a layer state
                DelNam = InputWindow("Layer State Name:", Me.Text, "")
                If SupExtStrings.IsValid(DelNam) Then
                    StaGrd.Rows.Add(StaCmd.Text, DelNam)
                End If
            Case "Describe"
                DscStr = InputWindow("Enter layer state name followed by an equal" + vbCrLf +
                                     "sign and the description to use, such as:" + vbCrLf + vbCrLf +
                                     "STATENAME=New Description for State", Me.Text, "")
                If SupExtStrings.IsValid(DscStr) Then
                    StaGrd.Rows.Add(StaCmd.Text, DscStr)
                End If
            Case "Export"                           'Export a layer state to a las file to be imported later
                Dim FndRes As DialogResult
                Dim ExpFnd = New FolderBrowserDialog           'Look for the folder
                ExpFnd.Description = "Select Folder"            'Throw up a prompt to select a directory
                ExpFnd.ShowNewFolderButton = False
                ' Starts browsing from the current working directory.
                ExpFnd.SelectedPath = CurDir()
                FndRes = ExpFnd.ShowDialog()
                If FndRes = DialogResult.OK Then
                    StaGrd.Rows.Add(StaCmd.Text, ExpFnd.SelectedPath)
                End If
            Case "Import"                           'Look for las files to import
                Dim FndFil As String
                Dim FndFLst As OpenFileDialog
                FndFLst = New OpenFileDialog
                FndFLst.Filter = "AutoCAD Layer State Files (*.las)|*.las"
                FndFLst.Title = "Select Data Files"
                ' Multiselect lets one click queue several imports, one row per file, in the order
                ' the dialog returns them.
                FndFLst.Multiselect = True
                If FndFLst.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    For Each FndFil In FndFLst.FileNames
                        StaGrd.Rows.Add(StaCmd.Text, FndFil)
                    Next
                End If
            Case "Rename"
                Dim RenStr As String
                RenStr = InputWindow("Enter old layer state name followed by an equal" + vbCrLf +
                                     "sign and the new state name to use, such as:" + vbCrLf + vbCrLf +
                                     "OLDNAME=NEWNAME", Me.Text, "")
                If SupExtStrings.IsValid(RenStr) Then
                    StaGrd.Rows.Add(StaCmd.Text, RenStr)
                End If
            Case "Restore"                          'Restore a layer state
                Dim ResNam As String
                ResNam = InputWindow("Layer State Name:", Me.Text, "")
                If SupExtStrings.IsValid(ResNam) Then
                    StaGrd.Rows.Add(StaCmd.Text, ResNam)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Row order is the order of the list, so these buttons reorder the queued commands.
    ''' </summary>
    Private Sub StaMup_Click(sender As Object, e As EventArgs) Handles StaMup.Click
        MoveRowsUp(StaGrd)
    End Sub

    Private Sub StaMdn_Click(sender As Object, e As EventArgs) Handles StaMdn.Click
        MoveRowsDown(StaGrd)
    End Sub
    ''' <summary>
    ''' Removes every queued command at once.
    ''' </summary>
    Private Sub StaNew_Click(sender As Object, e As EventArgs) Handles StaNew.Click
        StaGrd.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds TablesResGrd for the object type now selected. Its header fields come from the
    ''' Select below and are split on the ASCII bar. Each matching entry in TablesDatLst is split on
    ''' the broken bar, and element 0 is skipped. For example, "Xref¦Site¦site.dwg¦Main.dwg" gives
    ''' Name=Site, PathName=site.dwg and Drawing=Main.dwg. Nothing happens when the list is empty or
    ''' the selection text fails IsValid.
    ''' </summary>
    Private Sub TablesObjTyp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TablesObjTyp.SelectedIndexChanged
        If TablesDatLst.Count > 0 AndAlso SupExtStrings.IsValid(TablesObjTyp.Text) Then
            Dim HedDat As String = ""
            Dim AryHed() As String
            Dim HedNam, ResStr As String
            Dim AryRow() As String
            Dim ObjInd As Integer
            Dim JigInd As Short

            ' A type text not listed leaves HedDat empty, so the grid keeps its previous contents.
            Select Case TablesObjTyp.Text
                Case "AppID"
                    HedDat = "Name" + "|" + "Drawing"
                Case "Block"
                    HedDat = "Name" + "|" + "HasAtt" + "|" + "Explodable" + "|" + "IsAnonymous" + "|" + "IsDynamicBlock" + "|" + "IsLayout" + "|" + "OriginX" + "|" +
                            "OriginY" + "|" + "OriginZ" + "|" + "Description" + "|" + "Drawing"
                Case "DimStyle"
                    HedDat = "Name" + "|" + "Drawing"
                Case "Group"
                    HedDat = "Name" + "|" + "IsAnonymous" + "|" + "NumEntities" + "|" + "Selectable" + "|" + "Drawing"
                Case "Layer"
                    HedDat = "Name" + "|" + "On" + "|" + "Freeze" + "|" + "Lock" + "|" + "Color" + "|" + "Linetype" + "|" + "Lineweight" +
                             "|" + "PlotStyle" + "|" + "Plot" + "|" + "Description" + "|" + "Used" + "|" + "Drawing"
                Case "Layout"
                    HedDat = "Name" + "|" + "CanonicalMediaName" + "|" + "CurrentStyleSheet" + "|" + "CustomPrintScale" + "|" +
                        "DrawViewportsFirst" + "|" + "PlotAsRaster" + "|" + "PlotCentered" + "|" +
                        "PlotConfigurationName" + "|" + "PlotHidden" + "|" + "PlotOrigin" + "|" +
                        "PlotPaperMargins" + "|" + "PlotPaperSize" + "|" + "PlotPaperUnits" + "|" +
                        "PlotPlotStyles" + "|" + "PlotRotation" + "|" + "PlotSettingsName" + "|" +
                        "PlotWindowArea" + "|" + "PlotWireframe" + "|" + "PrintLineweights" + "|" + "ScaleLineweights" + "|" +
                        "UseStandardScale" + "|" + "Drawing"
                Case "Linetype"
                    HedDat = "Name" + "|" + "AsciiDescription" + "|" + "Comments" + "|" + "IsScaledToFit" + "|" +
                        "NumDashes" + "|" + "PatternLength" + "|" + "Drawing"
                Case "Properties"
                    HedDat = "Title" + "|" + "Subject" + "|" + "Author" + "|" + "Keywords" + "|" + "Comments" + "|" +
                        "LastSavedBy" + "|" + "RevisionNumber" + "|" + "Custom" + "|" + "Drawing"
                Case "TableStyle"
                    HedDat = "Name" + "|" + "FlowDirection" + "|" + "HorizontalCellMargin" + "|" + "IsHeaderSuppressed" + "|" +
                        "IsTitleSuppressed" + "|" + "VerticalCellMargin" + "|" + "Description" + "|" + "Drawing"
                Case "TextStyle"
                    HedDat = "Name" + "|" + "BigFontFileName" + "|" + "FileName" + "|" + "Font" + "|" +
                            "IsShapeFile" + "|" + "IsVertical" + "|" + "ObliquingAngle" + "|" + "PriorSize" + "|" +
                            "TextSize" + "|" + "Drawing"
                Case "UCS"
                    HedDat = "Name" + "|" + "Origin" + "|" + "XAxis" + "|" + "YAxis" + "|" + "Drawing"
                Case "View"
                    HedDat = "Name" + "|" + "CategoryName" + "|" + "IsPaperspaceView" + "|" + "IsUcsAssociatedToView" + "|" +
                        "LayerState" + "|" + "LayoutName" + "|" + "Drawing"
                Case "Xref"
                    HedDat = "Name" + "|" + "PathName" + "|" + "Drawing"
            End Select
            If SupExtStrings.IsValid(HedDat) Then
                Me.Cursor = Cursors.WaitCursor                  'Change to hourglass while processing
                ' Layout is suspended while columns and rows are replaced so the grid does not
                ' redraw on every change.
                TablesResGrd.SuspendLayout()                    'Suspend layout
                TablesResGrd.Rows.Clear()                       'Clear out the list and columns
                TablesResGrd.Columns.Clear()
                AryHed = HedDat.Split("|"c)
                For Each HedNam In AryHed                       'Set up columns
                    ' Each column's name is the header text with a leading underscore, and the
                    ' autosize loop looks it up by that same key.
                    TablesResGrd.Columns.Add("_" + HedNam, HedNam)
                Next
                For Each ResStr In TablesDatLst
                    ' The match is a prefix test on the whole entry, not a comparison of its first
                    ' field, so an entry is taken if its text merely begins with the type name.
                    If ResStr.StartsWith(TablesObjTyp.Text) Then        'Found an object of the correct type
                        TablesResGrd.Rows.Add()                         'Add a row
                        AryRow = ResStr.Split("¦"c)
                        ' The row just added is the last one, so its index is RowCount minus one.
                        ObjInd = TablesResGrd.RowCount - 1
                        ' Field n of the split entry goes to column n minus one, because field 0
                        ' is the part that was matched against the type name.
                        For JigInd = 1 To AryRow.Length - 1
                            TablesResGrd.Item(JigInd - 1, ObjInd).Value = AryRow(JigInd)
                        Next
                    End If
                Next
                ' Autosizing runs only after all rows exist, so the widths fit the full contents.
                For Each HedNam In AryHed
                    TablesResGrd.Columns.Item("_" + HedNam).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells  'Auto size columns
                Next
                TablesResGrd.ResumeLayout()                 'Resume layout
                Me.Cursor = Cursors.Default                 'Change mouse back to normal
            End If
        End If
    End Sub
    Private Sub TablesClpCpy_Click(sender As Object, e As EventArgs) Handles TablesClpCpy.Click
        ' Copies the tables result grid through SupExtDataGrid.Copy.
        SupExtDataGrid.Copy(TablesResGrd)
    End Sub

    Private Sub TablesFilSav_Click(sender As Object, e As EventArgs) Handles TablesFilSav.Click
        ' Passes the result grid to SupExtDataGrid.SendToFile.
        SupExtDataGrid.SendToFile(TablesResGrd)
    End Sub
    Private Sub TablesPrint_Click(sender As Object, e As EventArgs) Handles TablesPrint.Click
        ' Passes the result grid to SupExtDataGrid.SendToBrowser, as the variables print button
        ' does with its own grid.
        SupExtDataGrid.SendToBrowser(TablesResGrd)
    End Sub

    Private Sub TablesDrwTbl_Click(sender As Object, e As EventArgs) Handles TablesDrwTbl.Click
        ' Passes the result grid to SupExtDataGrid.SendToTable.
        SupExtDataGrid.SendToTable(TablesResGrd)
    End Sub

    Private Sub TablesExpExl_Click(sender As Object, e As EventArgs) Handles TablesExpExl.Click
        ' Passes the result grid to SupExtDataGrid.SendToExcel with False as the second argument.
        SupExtDataGrid.SendToExcel(TablesResGrd, False)
    End Sub

    Private Sub TablesExpWrd_Click(sender As Object, e As EventArgs) Handles TablesExpWrd.Click
        ' Passes the result grid to SupExtDataGrid.SendToWord with False as the second argument,
        ' as the Excel export does.
        SupExtDataGrid.SendToWord(TablesResGrd, False)
    End Sub

End Class
