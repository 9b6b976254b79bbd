' A dialog that gathers layer filters and layer groups from chosen drawing files into a grid, then
' writes the checked entries into the active drawing. FilOpn_Click reads each selected file into a
' side database and adds one row per filter or group: check box, name, kind, then the filter
' expression or a comma-joined list of layer names. Accept_Click reads those same four columns
' back, skips names the active drawing already has, creates any missing group layers, and assigns
' the filter tree back before committing. The check-all and clear-all buttons only toggle column
' 0, and Escape closes the form because Load turns on KeyPreview.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.IO

Public Class DwgImpFilter

    '------------------------------------------- Accept Changes & Exit
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' The layer table is opened for write because importing a group can add layers that its
        ' member list names.
        Dim MyDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using MyTrans As Transaction = MyDb.TransactionManager.StartTransaction
            Dim DwgLayTbl As LayerTable = MyDb.LayerTableId.GetObject(OpenMode.ForWrite)
            Dim DwgFltTre As LayerFilterTree = MyDb.LayerFilters
            Dim Filters As LayerFilterCollection = DwgFltTre.Root.NestedFilters

            ' Names are upper-cased so the check ignores case, e.g. a grid row "Walls" matches an
            ' existing "WALLS". Only filters directly under the root are gathered.
            Dim CurList As New List(Of String)
            For Each F As LayerFilter In Filters
                CurList.Add(F.Name.ToUpper)
            Next

            ' Columns are read as FilOpn_Click fills them: 0 check, 1 name, 2 "Filter" or "Group",
            ' 3 expression or layer list.
            For Ix As Integer = 0 To PrcGrd.RowCount - 1
                If PrcGrd.Item(0, Ix).Value = True Then
                    Dim FltNam As String = PrcGrd.Item(1, Ix).Value
                    If Not CurList.Contains(FltNam.ToUpper) Then
                        If PrcGrd.Item(2, Ix).Value.ToString.ToUpper = "FILTER" Then
                            Using NewFlt As New LayerFilter
                                ' Any exception while setting the name or expression is swallowed,
                                ' so that row is silently dropped and the loop goes on to the next
                                ' row.
                                Try
                                    NewFlt.Name = PrcGrd.Item(1, Ix).Value
                                    NewFlt.FilterExpression = PrcGrd.Item(3, Ix).Value
                                    If Not Filters.Contains(NewFlt) Then Filters.Add(NewFlt)
                                Catch ex As Exception

                                End Try
                            End Using
                        ElseIf PrcGrd.Item(2, Ix).Value.ToString.ToUpper = "GROUP" Then
                            Using NewFlt As New LayerGroup
                                Try
                                    NewFlt.Name = PrcGrd.Item(1, Ix).Value
                                    ' The layer list is split on commas, so "A-WALL,A-DOOR" gives
                                    ' two layer names to resolve.
                                    Dim LayersCol As New List(Of String)(PrcGrd.Item(3, Ix).Value.ToString.Split(","c))
                                    For Each CurLay As String In LayersCol
                                        Dim LayId As ObjectId = ObjectId.Null
                                        ' A layer the group names but the drawing lacks is created
                                        ' with default properties so the group can hold its id.
                                        If Not DwgLayTbl.Has(CurLay) Then
                                            Dim Ltr As New LayerTableRecord With {.Name = CurLay}
                                            DwgLayTbl.Add(Ltr)
                                            ' Registering the new record ties it to this
                                            ' transaction, so it is saved or discarded along with
                                            ' the filter changes.
                                            MyTrans.AddNewlyCreatedDBObject(Ltr, True)
                                            LayId = Ltr.ObjectId
                                        Else
                                            Dim Ltr As LayerTableRecord = DwgLayTbl.Item(CurLay).GetObject(OpenMode.ForRead)
                                            LayId = Ltr.ObjectId
                                        End If
                                        If LayId.IsValid Then NewFlt.LayerIds.Add(LayId)
                                    Next
                                    If Not Filters.Contains(NewFlt) Then Filters.Add(NewFlt)
                                Catch ex As Exception

                                End Try
                            End Using
                        End If
                    End If
                End If
            Next

            'UPDATE FILTERS
            MyDb.LayerFilters = DwgFltTre
            ' The filter tree was changed in place and assigned back just above; the commit then
            ' saves the new layers and filters together, and the form closes afterwards.
            MyTrans.Commit()
        End Using
        Me.Close()
    End Sub
    '------------------------------------------- File Open
    Private Sub FilOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilOpn.Click
        ' Several drawings can be picked at once and merged into one list; the grid is cleared
        ' first, so only the latest selection shows.
        Dim OpnFil As New OpenFileDialog
        With OpnFil
            .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            .Title = "Open Files"
            .Multiselect = True
            If OpnFil.ShowDialog() = DialogResult.OK Then
                PrcGrd.Rows.Clear()
                ' Separate upper-cased name lists for filters and groups mean a filter and a group
                ' with the same name are both checked.
                Dim FilTot As New List(Of String)
                Dim GrpTot As New List(Of String)
                ProgressInit(ActEdt, "Loading: ", .FileNames.Length)
                For Each FilNam As String In .FileNames
                    ' Files whose DwgVersInt result exceeds VersionNum for the editor are not
                    ' opened and are only reported through EchoString.
                    If DwgVersInt(FilNam) <= VersionNum(ActEdt) Then
                        ' The side database starts empty and is filled by ReadDwgFile;
                        ' FileShare.ReadWrite lets a file that is open elsewhere still be read,
                        ' and Using disposes it per file.
                        Using MyTmpDwg As New Database(False, False)
                            Dim PrcDwg As Boolean = True
                            MyTmpDwg.ReadDwgFile(FilNam, FileShare.ReadWrite, False, Nothing)
                            Dim MyTmpFlt As LayerFilterTree = MyTmpDwg.LayerFilters
                            Dim TmpFlt As LayerFilterCollection = MyTmpFlt.Root.NestedFilters
                            ' More than 512 filters triggers a prompt; answering No skips the
                            ' file, though progress is still advanced.
                            If TmpFlt.Count > 512 Then
                                Select Case MsgBox("Drawing [" & Path.GetFileName(FilNam) & "] contains " & _
                                               TmpFlt.Count.ToString & " layer filters!" & vbNewLine & _
                                               "Do you want to process this file? ", MsgBoxStyle.YesNo)
                                    Case MsgBoxResult.No
                                        PrcDwg = False
                                End Select
                            End If
                            If PrcDwg Then
                                Using MyTmpTrn As Transaction = MyTmpDwg.TransactionManager.StartTransaction
                                    ' These two names are compared after upper-casing, so any
                                    ' casing of "All Used Layers" or "Xref" is left out.
                                    Dim SkpLst As New List(Of String)(New String() {"ALL USED LAYERS", "XREF"})
                                    For Each Flt As LayerFilter In TmpFlt
                                        ' The exact runtime type name picks the branch, so any
                                        ' filter type named other than LayerFilter or LayerGroup
                                        ' is ignored.
                                        If Flt.GetType.Name = "LayerFilter" Then
                                            If Not SkpLst.Contains(Flt.Name.ToUpper) Then
                                                ' The first file to list a name gets a checked row
                                                ' and later duplicates come in unchecked, e.g.
                                                ' "Walls" in two drawings gives one checked and one
                                                ' unchecked row.
                                                If Not FilTot.Contains(Flt.Name.ToUpper) Then
                                                    FilTot.Add(Flt.Name.ToUpper)
                                                    PrcGrd.Rows.Add(New Object() {True, Flt.Name, "Filter", Flt.FilterExpression})
                                                Else
                                                    PrcGrd.Rows.Add(New Object() {False, Flt.Name, "Filter", Flt.FilterExpression})
                                                End If
                                            End If
                                        ElseIf Flt.GetType.Name = "LayerGroup" Then
                                            Dim GrpLst As String = ""
                                            Dim Grp As LayerGroup = Flt
                                            ' Groups with no layers produce no row at all.
                                            If Grp.LayerIds.Count > 0 Then
                                                For Each LayObj In Grp.LayerIds
                                                    Dim LayId As ObjectId = LayObj
                                                    ' Layer records are opened through the side
                                                    ' database's transaction to get their names.
                                                    Dim LayRec As LayerTableRecord = LayId.GetObject(OpenMode.ForRead)
                                                    ' Names are joined with commas into the text that
                                                    ' Accept_Click later splits back into layers.
                                                    GrpLst &= IIf(IsValid(GrpLst), ",", "")
                                                    GrpLst &= LayRec.Name
                                                Next
                                                If Not GrpTot.Contains(Grp.Name.ToUpper) Then
                                                    GrpTot.Add(Grp.Name.ToUpper)
                                                    PrcGrd.Rows.Add(New Object() {True, Grp.Name, "Group", GrpLst})
                                                Else
                                                    PrcGrd.Rows.Add(New Object() {False, Grp.Name, "Group", GrpLst})
                                                End If
                                            End If
                                        End If
                                    Next
                                End Using
                            End If
                        End Using
                    Else
                        EchoString(ActEdt, "Cannot Read (" & FilNam & ")", True)
                    End If
                    ' Progress advances once per file, whether it was read, declined or refused on
                    ' version.
                    ProgressBump(ActEdt)
                Next
                ' The count includes unchecked duplicate rows and groups as well as filters.
                StaLab.Text = "Total of (" & PrcGrd.RowCount.ToString & ") Filters Found"
                ProgressStop(ActEdt)
            End If
        End With
    End Sub

    '------------------------------------------- EVENT: KEY PRESSED
    Private Sub MainForm_KeyDown(ByVal sender As Object, _
                            ByVal e As System.Windows.Forms.KeyEventArgs) _
                            Handles MyBase.KeyDown
        ' Escape reaches the form even when a control has focus, since Load sets KeyPreview.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    '------------------------------------------- FORM LOADED
    Private Sub MainForm_Load(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load
        Me.KeyPreview = True
    End Sub

    '------------------------------------------- SHOW HELP
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey is the key passed to ShowHelp.
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private ObjKey As String = "DwgImpFlt"

    '------------------------------------------- CHECK LAYERS
    Private Sub TbrAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrAll.Click
        ' Only column 0 changes; Accept_Click imports only rows whose check is True.
        With PrcGrd
            For Ix As Integer = 0 To .RowCount - 1
                .Item(0, Ix).Value = True
            Next
        End With
    End Sub
    '------------------------------------------- CLEAR ALL
    Private Sub TbrNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrNon.Click
        With PrcGrd
            For Ix As Integer = 0 To .RowCount - 1
                .Item(0, Ix).Value = False
            Next
        End With
    End Sub
End Class
