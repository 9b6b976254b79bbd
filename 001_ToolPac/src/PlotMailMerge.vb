' Runs a dialog that sets up a plot mail merge. On load it restores saved settings and lists the
' names of block definitions whose inserts in the current space carry attributes. On close it
' saves the settings again under the same key. The user opens a data source file, which fills the
' table list, and picking a table loads that table into the grid and lists its columns as plot
' fields. FilNam links the open-file handler to the table handler, so a table can only load after
' a file has been chosen.
Imports System.IO
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices

Public Class PlotMailMerge
    ''' <summary>
    ''' Path of the chosen data source. It stays empty until TbrOpn_Click sets it, and
    ''' TblLst_SelectedIndexChanged reads it.
    ''' </summary>
    Dim FilNam As String = ""
    ''' <summary>
    ''' Settings section shared by the load and close handlers, and also passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "GenPltMrg"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Accept.Click
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Cancel.Click
        Close()
    End Sub

    Private Sub FolSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles FolSel.Click
        Dim DLGRES As DialogResult
        Dim FOLDIA As New FolderBrowserDialog With {
            .Description = "Select Folder",
            .ShowNewFolderButton = False}

        ' The browser starts in the current folder only when the text passes IsValid; otherwise it
        ' opens at its own default.
        If PltFol.Text.IsValid Then
            FOLDIA.SelectedPath = PltFol.Text
        End If

        DLGRES = FOLDIA.ShowDialog

        If DLGRES = Windows.Forms.DialogResult.OK Then
            PltFol.Text = FOLDIA.SelectedPath
        End If
    End Sub

    Private Sub InsSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles InsSel.Click
        Dim PEOSS As New PromptEntityOptions(vbCrLf & "DS> Insert Object:")

        ' The reject message is set before the allowed class, as the prompt API requires. Passing
        ' True admits BlockReference itself but not types derived from it.
        PEOSS.SetRejectMessage(vbCrLf & "Select only INSERT objects !!!")
        PEOSS.AddAllowedClass(GetType(BlockReference), True)

        Dim PERES As PromptEntityResult = ActEdt.GetEntity(PEOSS)

        If PERES.Status = PromptStatus.OK Then
            Dim DWGDBS As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

            Using CURTRN As Transaction = DWGDBS.TransactionManager.StartTransaction()

                Dim ACTBLKREC As BlockTableRecord
                Dim ACTBLKREF As BlockReference

                ' Reads the picked reference and then its definition, so BlkLst gets the
                ' definition name, the same kind of name the load handler lists.
                ACTBLKREF = CType(CURTRN.GetObject(PERES.ObjectId, OpenMode.ForRead), BlockReference)
                ACTBLKREC = CType(CURTRN.GetObject(ACTBLKREF.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)

                BlkLst.Text = ACTBLKREC.Name
            End Using
        End If
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles MyBase.FormClosing
        ' Runs on every close, Cancel included. PltFil is stored as a Boolean and the other
        ' settings as text.
        RegPutValue("ToolPac", ObjKey, "PltFil", PltFil.Checked)
        RegPutValue("ToolPac", ObjKey, "PltFol", PltFol.Text)
        RegPutValue("ToolPac", ObjKey, "PltExt", PltExt.Text)
        RegPutValue("ToolPac", ObjKey, "PauSec", PauSec.Text)
        RegPutValue("ToolPac", ObjKey, "NumCpy", NumCpy.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load
        ' When nothing is stored yet, the defaults are: plot to file on, the temp folder, "pdf", a
        ' pause of "0" and "1" copy.
        PltFil.Checked = CBool(RegGetValue("ToolPac", ObjKey, "PltFil", True))
        PltFol.Text = CStr(RegGetValue("ToolPac", ObjKey, "PltFol", IO.Path.GetTempPath))
        PltExt.Text = CStr(RegGetValue("ToolPac", ObjKey, "PltExt", "pdf"))
        PauSec.Text = CStr(RegGetValue("ToolPac", ObjKey, "PauSec", "0"))
        NumCpy.Text = CStr(RegGetValue("ToolPac", ObjKey, "NumCpy", "1"))

        Dim DWGDBS As Database =
                Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using CURTRN As Transaction = DWGDBS.TransactionManager.StartTransaction

            ' Scans only the current space, not every layout.
            Dim BLKTBLREC As BlockTableRecord = CType(CURTRN.GetObject(DWGDBS.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)

            For Each ENTOBJ As ObjectId In BLKTBLREC
                Dim CURENT As Entity = CType(CURTRN.GetObject(ENTOBJ, OpenMode.ForRead), Entity)

                If TypeOf CURENT Is BlockReference Then
                    Dim CURINS As BlockReference = CType(CURENT, BlockReference)

                    ' Only inserts with at least one attribute count. Three inserts of one block
                    ' add a single name, because duplicates are skipped.
                    If CURINS.AttributeCollection.Count > 0 Then

                        Dim BLKREF As BlockTableRecord =
                            CType(CURTRN.GetObject(CURINS.BlockTableRecord, OpenMode.ForRead, False), BlockTableRecord)

                        If Not BlkLst.Items.Contains(BLKREF.Name) Then
                            BlkLst.Items.Add(BLKREF.Name)
                        End If
                    End If
                End If
            Next
        End Using
    End Sub

    Private Sub PlotParameters_Shown(sender As Object, e As System.EventArgs) _
        Handles Me.Shown
        ' Shown fires after Load, so the list is already filled here. With no names, Accept stays
        ' disabled.
        If BlkLst.Items.Count > 0 Then
            BlkLst.SelectedIndex = 0
        Else
            Accept.Enabled = False
            MsgBox("No inserts with attributes found", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub PltFil_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles PltFil.CheckedChanged
        ' Folder, field and extension apply only when plotting to file; pause and copy count apply
        ' only when not.
        PltFol.Enabled = PltFil.Checked
        FolSel.Enabled = PltFil.Checked
        PltFld.Enabled = PltFil.Checked
        PltExt.Enabled = PltFil.Checked
        PauSec.Enabled = Not PltFil.Checked
        NumCpy.Enabled = Not PltFil.Checked
    End Sub

    Private Sub TblLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TblLst.SelectedIndexChanged
        ' Cleared first so that switching tables does not mix field names from two tables.
        PltFld.Items.Clear()
        EchoString(ActEdt, "DS> Extracting Table ...", False)

        Dim DTATBL As DataTable = DbGetDataTable(FilNam, TblLst.Text)

        EchoString(ActEdt, "DS> Extracting Table ... Done.", True)
        PrcGrd.SuspendLayout()
        ' Old columns are dropped before rebinding, so the grid rebuilds its columns from the new
        ' table.
        PrcGrd.Columns.Clear()
        PrcGrd.DataSource = DTATBL

        ' PltFld receives every grid column name in grid order, then index 0 picks the first one.
        For Each COLDAT As DataGridViewColumn In PrcGrd.Columns
            PltFld.Items.Add(COLDAT.Name)
            COLDAT.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
        Next

        PrcGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        PrcGrd.ResumeLayout()
        PltFld.SelectedIndex = 0

        ' With a debugger attached, the field is forced to "WellName" instead of the first column.
        If Diagnostics.Debugger.IsAttached Then

            PltFld.Text = "WellName"

        End If
    End Sub

    Private Sub TbrOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TbrOpn.Click
        Dim OPNFIL As New OpenFileDialog With {
            .Filter = DbExtFilter(),
            .Title = "Select Data Source"}
        Dim OPNRES As DialogResult = OPNFIL.ShowDialog

        If OPNRES = Windows.Forms.DialogResult.OK Then
            FilNam = OPNFIL.FileName

            EchoString(ActEdt, "DS> Obtaining Tables ...", False)

            Dim TBLNAM As List(Of String) = DbGetTableList(FilNam)

            EchoString(ActEdt, "DS> Obtaining Tables ... Done.", True)

            ' After Clear the list index is -1, so setting it to 0 raises the index-changed event
            ' and loads the first table at once. An empty result disables the list but keeps its
            ' old items.
            If TBLNAM.Count > 0 Then

                TblLst.Enabled = True
                TblLst.Items.Clear()
                TblLst.Items.AddRange(TBLNAM.ToArray)
                TblLst.SelectedIndex = 0

            Else
                TblLst.Enabled = False
            End If
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
