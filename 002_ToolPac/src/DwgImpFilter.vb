' Imports layer filters and layer groups from other drawings into the active drawing in two steps.
' Picking files reads each drawing into a side database and fills the grid PrcGrd with one row per
' filter or group: a checkbox, the name, the kind ("Filter" or "Group"), and either the filter
' expression or a comma-separated list of layer names. Accepting walks the checked rows and adds
' those whose names the active drawing lacks, creating any layers a group needs, all in one
' transaction committed before the form closes. The grid is the only state the two steps share, so
' rows checked or unchecked between them decide what is imported.
Option Explicit On
Imports Teigha.DatabaseServices
Imports Teigha.LayerManager
Imports System.IO
Public Class DwgImpFilter
    ''' <summary>
    ''' Name checks are case-insensitive because FltLst holds upper-cased names and grows as rows
    ''' are added. If two checked rows share a name, only the first is imported. A row named Walls
    ''' is skipped when WALLS already exists. A failure on one row is reported, and the loop goes on
    ''' to the next row.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim ThsDbs As Teigha.DatabaseServices.Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim LayTbl As Teigha.DatabaseServices.LayerTable
        Dim FltTre As Teigha.LayerManager.LayerFilterTree
        Dim LayFtr As Teigha.LayerManager.LayerFilterCollection
        Dim FltLst As List(Of String)
        Dim FtrIdx As Integer
        Dim FilNam As String
        '
        Using Trasct As Teigha.DatabaseServices.Transaction = ThsDbs.TransactionManager.StartTransaction
            ' The layer table is opened for write because group rows may add new layer records.
            LayTbl = ThsDbs.LayerTableId.GetObject(OpenMode.ForWrite)
            '
            FltTre = ThsDbs.LayerFilters
            ' Only direct children of the root are read and extended; filters nested inside other
            ' filters are not examined.
            LayFtr = FltTre.Root.NestedFilters
            ' names of filters already in drawing
            FltLst = New List(Of String)
            For Each ExsFlt As Teigha.LayerManager.LayerFilter In LayFtr
                FltLst.Add(ExsFlt.Name.ToUpper)
            Next
            For FtrIdx = 0 To PrcGrd.RowCount - 1 Step 1
                '
                If PrcGrd.Item(0, FtrIdx).Value = True Then
                    FilNam = PrcGrd.Item(1, FtrIdx).Value
                    If Not FltLst.Contains(FilNam.ToUpper) Then
                        ' process accepted filters
                        If PrcGrd.Item(2, FtrIdx).Value.ToString.ToUpper = "FILTER" Then
                            '
                            Dim LayFlt As New Teigha.LayerManager.LayerFilter
                                '
                                Try
                                    LayFlt.Name = PrcGrd.Item(1, FtrIdx).Value
                                    ' The expression is taken verbatim from column 3. If the
                                    ' setter rejects it, the Catch reports the row and no filter
                                    ' is added.
                                    LayFlt.FilterExpression = PrcGrd.Item(3, FtrIdx).Value
                                    '
                                    ' add filter to list (x not currently in list)
                                    If LayFtr.Contains(LayFlt) = False Then
                                        LayFtr.Add(LayFlt)
                                        FltLst.Add(FilNam.ToUpper)
                                    End If
                                    '
                                Catch Exc As System.Exception
                                    EchoString(ActEdt, "Cannot create filter (" & FilNam & "): " & Exc.Message, True)
                                End Try
                            ' process accepted groups
                        ElseIf PrcGrd.Item(2, FtrIdx).Value.ToString.ToUpper = "GROUP" Then
                            ' create layers in current drawing
                            Dim LayGrp As New Teigha.LayerManager.LayerGroup
                                '
                                Try
                                    LayGrp.Name = PrcGrd.Item(1, FtrIdx).Value
                                    ' Column 3 holds names joined by commas, so "WALLS,DOORS"
                                    ' gives two entries. Names are not trimmed, so a space after a
                                    ' comma becomes part of the name.
                                    Dim GrpLsr As New List(Of String)(PrcGrd.Item(3, FtrIdx).Value.ToString.Split(","))
                                    '
                                    For Each LayNam As String In GrpLsr
                                        Dim ObjId As Teigha.DatabaseServices.ObjectId
                                        ObjId = Teigha.DatabaseServices.ObjectId.Null
                                        ' add new layer to current database
                                        If Not LayTbl.Has(LayNam) Then
                                            Dim LayRcd As New Teigha.DatabaseServices.LayerTableRecord
                                            LayRcd.Name = LayNam
                                            LayTbl.Add(LayRcd)
                                            Trasct.AddNewlyCreatedDBObject(LayRcd, True)
                                            ObjId = LayRcd.ObjectId
                                        Else ' is valid, get ID
                                            ' For an existing layer, its record is opened only to
                                            ' read its id.
                                            ObjId = CType(LayTbl(LayNam).GetObject(OpenMode.ForRead), LayerTableRecord).ObjectId
                                        End If
                                        '
                                        ' add layer to group
                                        If ObjId.IsValid Then LayGrp.LayerIds.Add(ObjId)
                                    Next
                                    '
                                    ' add group to list (x not currently in list)
                                    If LayFtr.Contains(LayGrp) = False Then
                                        LayFtr.Add(LayGrp)
                                        FltLst.Add(FilNam.ToUpper)
                                    End If
                                    '
                                Catch Exc As System.Exception
                                    EchoString(ActEdt, "Cannot create group (" & FilNam & "): " & Exc.Message, True)
                                End Try
                        End If
                    End If
                End If
                '
            Next
            ' The edited tree is assigned back so the changes are stored in the database before
            ' the commit.
            ThsDbs.LayerFilters = FltTre
            Trasct.Commit()
        End Using
        ' The form closes after the commit even when no row was added.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each run replaces the grid contents. Filter names go into NamLst and group names into
    ''' GrpLst, upper-cased, across all chosen files. The first occurrence of a name is checked, and
    ''' later ones are added unchecked. A filter and a group with the same name are tracked apart,
    ''' so both start checked.
    ''' </summary>
    Private Sub FilOpn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilOpn.Click
        Dim OpnFdg As New Windows.Forms.OpenFileDialog
        Dim FilNam As String
        '
        With OpnFdg
            .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            .Title = "Open Files"
            .Multiselect = True
            '
            If .ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            '
            PrcGrd.Rows.Clear()
            Dim NamLst As New List(Of String)
            Dim GrpLst As New List(Of String)
            ' The progress count is the number of files, and every path through the loop reaches
            ' BumpOne, so it advances once per file, skipped files included.
            ProgressInit(ActEdt, "Loading: ", .FileNames.Length)
            '
            For Each FilNam In .FileNames
                ' A file whose DwgVersInt value exceeds VersionNum for the editor is reported and
                ' skipped without being opened.
                If DwgVersInt(FilNam) > VersionNum(ActEdt) Then
                    EchoString(ActEdt, "Cannot Read (" & FilNam & ")", True)
                    GoTo BumpOne
                End If
                ' The side database is built empty, with no default drawing and no document, so
                ' ReadDwgFile can fill it. Using disposes it once its filters are read.
                Using ImpDbs As New Teigha.DatabaseServices.Database(False, False)
                    Dim Procit As Boolean = True
                    '
                    ImpDbs.ReadDwgFile(FilNam, System.IO.FileShare.ReadWrite, False, Nothing)
                    Dim LayFtc As LayerFilterCollection = ImpDbs.LayerFilters.Root.NestedFilters
                    '
                    If LayFtc.Count > 512 Then
                        If MsgBox("Drawing [" & Path.GetFileName(FilNam) & "] contains " & LayFtc.Count.ToString & " layer filters!" & vbCrLf & "Do you want to process this file? ", vbYesNo) = vbNo Then
                            Procit = False
                        End If
                    End If
                    '
                    If Procit Then
                        ' A transaction is needed to open layer records by id for groups below.
                        Using DwgTrn As Transaction = ImpDbs.TransactionManager.StartTransaction
                            ' Reserved names are compared upper-cased and never listed.
                            Dim RsvNam As New List(Of String) From {"ALL USED LAYERS", "XREF"}
                            '
                            For Each FltObj As Teigha.LayerManager.LayerFilter In LayFtc
                                '
                                If FltObj.GetType.Name = "LayerFilter" Then
                                    ' ignore system layer
                                    If RsvNam.Contains(FltObj.Name.ToUpper) Then GoTo Skipper
                                    ' add full filter
                                    If Not NamLst.Contains(FltObj.Name.ToUpper) Then
                                        NamLst.Add(FltObj.Name.ToUpper)
                                        PrcGrd.Rows.Add(True, FltObj.Name, "Filter", FltObj.FilterExpression)
                                    Else
                                        PrcGrd.Rows.Add(False, FltObj.Name, "Filter", FltObj.FilterExpression)
                                    End If
                                    '
                                ElseIf FltObj.GetType.Name = "LayerGroup" Then
                                    Dim GrpTxt As String = ""
                                    Dim LayGrp As Teigha.LayerManager.LayerGroup = FltObj
                                    '
                                    If LayGrp.LayerIds.Count > 0 Then
                                        For Each LayId As ObjectId In LayGrp.LayerIds
                                            '
                                            Dim LayRcd As LayerTableRecord = LayId.GetObject(OpenMode.ForRead)
                                            ' Names are joined with commas, and IsValid on the
                                            ' text built so far decides whether a separator is
                                            ' added; Accept_Click splits this same format.
                                            GrpTxt &= IIf(IsValid(GrpTxt), ",", "") & LayRcd.Name
                                        Next
                                        '
                                        If Not GrpLst.Contains(FltObj.Name.ToUpper) Then
                                            GrpLst.Add(FltObj.Name.ToUpper)
                                            PrcGrd.Rows.Add(True, LayGrp.Name, "Group", GrpTxt)
                                        Else
                                            PrcGrd.Rows.Add(False, LayGrp.Name, "Group", GrpTxt)
                                        End If
                                    End If
                                End If
' This label is the jump target for reserved names, so they add nothing.
Skipper:                        '
                            Next
                        End Using
                    End If
                End Using
BumpOne:        ProgressBump(ActEdt)
            Next
            ' The total counts every row, including unchecked duplicates.
            StaLab.Text = "Total of (" & PrcGrd.RowCount.ToString & ") Filters Found"
            ProgressStop(ActEdt)
        End With
    End Sub
    ''' <summary>
    ''' Escape closes the form from any control because Load sets KeyPreview.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '
        If e.KeyCode = Windows.Forms.Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        Me.KeyPreview = True
    End Sub
    '
    Dim ObjKey As String = "DwgImpFlt"
    '
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        '
        ShowHelp(ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Checks every row, so Accept_Click will consider all of them, duplicates included.
    ''' </summary>
    Private Sub TbrAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrAll.Click
        With PrcGrd
            Dim RowIdx As Integer
            '
            For RowIdx = 0 To .RowCount - 1 Step 1
                .Item(0, RowIdx).Value = True
            Next
        End With
    End Sub
    ''' <summary>
    ''' Unchecks every row, so accepting then imports nothing.
    ''' </summary>
    Private Sub TbrNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrNon.Click
        With PrcGrd
            Dim RowIdx As Integer
            '
            For RowIdx = 0 To .RowCount - 1 Step 1
                .Item(0, RowIdx).Value = False
            Next
        End With
    End Sub
End Class
