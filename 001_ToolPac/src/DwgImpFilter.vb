' Imports layer property filters and layer groups from other drawings into the active drawing.
' FilOpn_Click reads each chosen DWG into a side Database and lists the top-level entries under
' its filter tree root in PrcGrd, one row per filter or group. The user adjusts the ticks, and
' Accept_Click writes the ticked rows into the active drawing's filter tree in one transaction.
' PrcGrd is the only state shared between the two steps: column 0 holds the tick, 1 the name, 2
' the kind ("Filter" or "Group"), and 3 either the filter expression or the group's comma-joined
' layer names.
Imports System.Text.RegularExpressions
Imports System.IO
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsSystem
Imports Teigha.Geometry
Imports Teigha.LayerManager


Public Class DwgImpFilter
    ''' <summary>
    ''' Key passed to ShowHelp by ShoHlp_Click.
    ''' </summary>
    Private ObjKey As String = "DwgImpFlt"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim Adb As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using Trans As Transaction = Adb.TransactionManager.StartTransaction
            ' Opened for write because importing a group may create layers that the active drawing
            ' lacks.
            Dim LyrTbl As LayerTable = Adb.LayerTableId.GetObject(OpenMode.ForWrite)
            Dim LayerFilters As Teigha.LayerManager.LayerFilterTree = Adb.LayerFilters
            Dim Filters As LayerFilterCollection = LayerFilters.Root.NestedFilters()

            ' Upper-cased names already in the drawing, extended as rows are added, so two ticked
            ' rows named "Walls" and "WALLS" import only the first.
            Dim FilterNames As New List(Of String)
            For Each Filter As LayerFilter In Filters
                FilterNames.Add(Filter.Name.ToUpper)
            Next


            Dim I As Integer
            For I = 0 To PrcGrd.RowCount - 1
                If PrcGrd.Item(0, I).Value = True Then
                    Dim FltNam As String = PrcGrd.Item(1, I).Value
                    If Not FilterNames.Contains(FltNam.ToUpper) Then
                        ' The kind is matched case-insensitively, and rows with any other kind are
                        ' passed over.
                        If PrcGrd.Item(2, I).Value.ToString.ToUpper = "FILTER" Then
                            Dim LayerFilter As New LayerFilter
                                ' A failing row is reported and skipped, while the loop goes on
                                ' and the remaining rows are still committed.
                                Try
                                    LayerFilter.Name = PrcGrd.Item(1, I).Value
                                    LayerFilter.FilterExpression = PrcGrd.Item(3, I).Value

                                    If Not Filters.Contains(LayerFilter) Then
                                        Filters.Add(LayerFilter)
                                    End If
                                    FilterNames.Add(FltNam.ToUpper)
                                Catch ex As Exception
                                    MsgBox("Cannot add filter [" & FltNam & "]: " & ex.Message)
                                End Try
                        ElseIf PrcGrd.Item(2, I).Value.ToString.ToUpper = "GROUP" Then
                            Dim LayerGroup As New LayerGroup
                                Try
                                    LayerGroup.Name = PrcGrd.Item(1, I).Value
                                    ' Column 3 was built in FilOpn_Click by joining names with
                                    ' bare commas, so "A,B" splits back into "A" and "B"; the
                                    ' parts are not trimmed.
                                    Dim LayerNames As New List(Of String)(PrcGrd.Item(3, I).Value.ToString.Split(CChar(",")))
                                    For Each LayerName In LayerNames
                                        Dim LayerID As ObjectId = ObjectId.Null
                                        ' A missing layer is created with default properties and
                                        ' registered with the transaction before its ObjectId is
                                        ' used.
                                        If LyrTbl.Has(LayerName) = False Then
                                            Dim LayerTblRec As New LayerTableRecord
                                            LayerTblRec.Name = LayerName
                                            LyrTbl.Add(LayerTblRec)
                                            Trans.AddNewlyCreatedDBObject(LayerTblRec, True)
                                            LayerID = LayerTblRec.ObjectId
                                        Else
                                            LayerID = LyrTbl.Item(LayerName)
                                            Dim LayerTblRec As LayerTableRecord = LayerID.GetObject(OpenMode.ForRead)
                                            LayerID = LayerTblRec.ObjectId
                                        End If
                                        ' Only valid ids are put into the group's layer list.
                                        If LayerID.IsValid Then
                                            LayerGroup.LayerIds.Add(LayerID)
                                        End If
                                    Next

                                    If Not Filters.Contains(LayerGroup) Then
                                        Filters.Add(LayerGroup)
                                    End If
                                    FilterNames.Add(FltNam.ToUpper)
                                Catch ex As Exception
                                    MsgBox("Cannot add group [" & FltNam & "]: " & ex.Message)
                                End Try
                        End If
                    End If
                End If
            Next

            ' Assigning the tree back writes the edited filters into the drawing before the
            ' commit.
            Adb.LayerFilters = LayerFilters
            Trans.Commit()
        End Using
        ' The form closes once the commit finishes, even if some rows were reported as failures.
        Close()
    End Sub


    Private Sub FilOpn_Click(sender As Object, e As EventArgs) Handles FilOpn.Click
        Dim Opn As New OpenFileDialog
        With Opn
            .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            .Title = "Open Files"
            .Multiselect = True
            If .ShowDialog = DialogResult.OK Then
                ' Each load replaces the grid, and FllNams and Groups start empty, so duplicate
                ' detection spans only the files chosen this time; filters and groups are tracked
                ' separately, so a filter and a group with the same name are both ticked.
                PrcGrd.Rows.Clear()
                Dim FllNams As New List(Of String)
                Dim Groups As New List(Of String)
                ProgressInit(ActEdt, "Loading: ", Opn.FileNames.Length)
                For Each FleNam In Opn.FileNames
                    ' A file whose version number is above the one for ActEdt is not opened and is
                    ' only echoed as unreadable.
                    If DwgVersInt(FleNam) <= VersionNum(ActEdt) Then
                        ' The drawing is read into a database that is not tied to a document, so
                        ' nothing in the editor changes while it is scanned.
                        Using Adb As New Database(False, False)
                            Dim ProcFile As Boolean = True
                            Adb.ReadDwgFile(FleNam, IO.FileShare.ReadWrite, False, Nothing)
                            Dim LayerFilters As Teigha.LayerManager.LayerFilterTree = Adb.LayerFilters
                            Dim Filters As LayerFilterCollection = LayerFilters.Root.NestedFilters()
                            ' A drawing with more than 512 filters is processed only after the
                            ' user answers Yes.
                            If Filters.Count > 512 Then
                                Dim Msg As MsgBoxResult = _
                                    MsgBox("Drawing [" & IO.Path.GetFileName(FleNam) & _
                                           "] contains " & Filters.Count.ToString & _
                                           " layer filters!" & vbCrLf & "Do you want to process this file? " _
                                           , MsgBoxStyle.YesNo)
                                If Msg = MsgBoxResult.No Then ProcFile = False
                            End If
                            If ProcFile Then
                                Using Trans As Transaction = Adb.TransactionManager.StartTransaction
                                    ' These filter names are excluded, compared in upper case;
                                    ' groups are not checked against them.
                                    Dim One As New List(Of String)(New String() {"ALL USED LAYERS", "XREF"})
                                    For Each Filter As LayerFilter In Filters
                                        ' Comparing the exact runtime type name keeps filters and
                                        ' groups apart, and entries of any other type are skipped.
                                        If Filter.GetType.Name = "LayerFilter" Then
                                            If Not One.Contains(Filter.Name.ToUpper) Then
                                                If FllNams.Contains(Filter.Name.ToUpper) = False Then
                                                    FllNams.Add(Filter.Name.ToUpper)
                                                    ' The first occurrence of a name is ticked and later
                                                    ' ones are listed unticked, so "Doors" found in two
                                                    ' drawings gives one ticked row and one unticked
                                                    ' row.
                                                    PrcGrd.Rows.Add(True, Filter.Name, "Filter", Filter.FilterExpression)
                                                Else
                                                    PrcGrd.Rows.Add(False, Filter.Name, "Filter", Filter.FilterExpression)
                                                End If
                                            End If
                                        ElseIf Filter.GetType.Name = "LayerGroup" Then
                                            Dim Lids As String = ""
                                            Dim LGroup As LayerGroup = Filter
                                            ' Groups with no layers get no row.
                                            If LGroup.LayerIds.Count > 0 Then
                                                Dim LayerID As ObjectId
                                                Dim LayerTblRec As LayerTableRecord
                                                For Each LayerID In LGroup.LayerIds
                                                    LayerTblRec = LayerID.GetObject(OpenMode.ForRead)
                                                    ' Layer names are resolved inside this file's
                                                    ' transaction, because the ids belong to the side
                                                    ' database and mean nothing in the active drawing.
                                                    Lids &= IIf(SupExtStrings.IsValid(Lids), ",", "") & LayerTblRec.Name
                                                Next
                                                If Groups.Contains(LGroup.Name.ToUpper) = False Then
                                                    Groups.Add(LGroup.Name.ToUpper)
                                                    PrcGrd.Rows.Add(True, LGroup.Name, "Group", Lids)
                                                Else
                                                    PrcGrd.Rows.Add(False, LGroup.Name, "Group", Lids)
                                                End If
                                            End If
                                        End If
                                    Next
                                End Using
                            End If
                        End Using
                    Else
                        EchoString(ActEdt, _
                                   "Cannot Read (" & FleNam & ")", True)
                    End If
                    ProgressBump(ActEdt)
                Next
                ' The count includes unticked duplicate rows.
                StaLab.Text = "Total of (" & PrcGrd.RowCount.ToString & ") Filters Found"
                ProgressStop(ActEdt)

            End If
        End With
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Lets the form see Escape before the focused control does, so MainForm_KeyDown can close
        ' it.
        KeyPreview = True

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Ticks every row, whatever its kind or duplicate state.
    ''' </summary>
    Private Sub TbrAll_Click(sender As Object, e As EventArgs) Handles TbrAll.Click
        Dim I As Integer
        For I = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item(0, I).Value = True
        Next
    End Sub

    ''' <summary>
    ''' Clears every tick, so Accept_Click would then import nothing.
    ''' </summary>
    Private Sub TbrNon_Click(sender As Object, e As EventArgs) Handles TbrNon.Click
        Dim I As Integer
        For I = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item(0, I).Value = False
        Next
    End Sub


End Class
