' Finds which drawings in a chosen folder attach a given list of drawings as external references.
' The user adds lookup drawings to FndGrd, picks a source folder, and presses Start, which runs
' DoProcess. DoProcess opens each folder drawing without displaying it, walks its block table for
' xref records, and tests each one against every lookup row, adding matches to ResGrd. PrcAct is
' shared between the Start/Stop button and the loop, and DoEvents lets a second click clear it.
' The toolbar handlers export whatever ResGrd holds.
Imports System.Windows.Forms
Imports System.IO
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Bricscad.ApplicationServices

Public Class XrefLookup
    Private PrcAct As Boolean
    ''' <summary>
    ''' Key handed to ShowHelp to choose the help topic.
    ''' </summary>
    Private ObjKey As String = "XrfRevRef"

#Region "Handles"
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.Copy(ResGrd)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(ResGrd, False)
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(ResGrd)
    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SendToTable(ResGrd)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(ResGrd, False)
    End Sub

    ''' <summary>
    ''' A click while running only clears PrcAct; the loop notices on its next drawing, and the
    ''' first click's handler then resets the text and flag after DoProcess returns.
    ''' </summary>
    Private Sub PrcTog_Click(sender As Object, e As EventArgs) Handles PrcTog.Click
        If Not PrcAct Then
            PrcTog.Text = "Stop"
            PrcAct = True
            DoProcess()
            PrcTog.Text = "Start"
            PrcAct = False
        Else
            PrcTog.Text = "Start"
            PrcAct = False
        End If
    End Sub
    Private Sub SrcSel_Click(sender As Object, e As EventArgs) Handles SrcSel.Click
        Dim Fdb As New FolderBrowserDialog
        Dim Rst As DialogResult

        With Fdb
            .Description = "Select Compare Folder"
            .ShowNewFolderButton = False
            Rst = .ShowDialog
        End With
        If Rst = DialogResult.OK Then SrcFol.Text = Fdb.SelectedPath
    End Sub
    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
        Dim Ofd As New OpenFileDialog
        With Ofd
            .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            .Title = "Select Drawings to Process"
            .Multiselect = True
        End With

        If Ofd.ShowDialog = DialogResult.OK Then
            Dim Fol As String
            Dim Fil As String

            For Each Xrf As String In Ofd.FileNames
                Fol = Path.GetDirectoryName(Xrf)
                Fil = Path.GetFileName(Xrf)
                ' Column 0 holds the file name and column 1 its folder; DoProcess rebuilds the
                ' full path from both.
                FndGrd.Rows.Add(Fil, Fol)
            Next
            FndGrd.AutoResizeColumns()
        End If
    End Sub
    Private Sub PrcNew_Click(sender As Object, e As EventArgs) Handles PrcNew.Click
        FndGrd.Rows.Clear()
    End Sub
#End Region
#Region "Methods"
    Private Sub DoProcess()
        'Get the drawings in the Source folder
        'Place them in a list and sort them ...

        If FndGrd.RowCount <= 0 Then Exit Sub
        ' Both guards return before ResGrd is cleared, so an empty lookup list or folder leaves
        ' earlier results showing.
        If Not SupExtStrings.IsValid(SrcFol.Text) Then Exit Sub

        'Clear the result grid
        ResGrd.Rows.Clear()

        EchoString(ActEdt, "DS> Obtaining Drawing Files ... ", False)
        Dim Opt As IO.SearchOption
        Opt = IIf(SrcNes.Checked, IO.SearchOption.AllDirectories, IO.SearchOption.TopDirectoryOnly)

        Dim SrcFls As New List(Of String)(SupGenSystem.GetFiles(SrcFol.Text, "*.dwg", Opt))
        ' Sorting makes drawings, and so result rows, follow path order.
        SrcFls.Sort()

        EchoString(ActEdt, "DS> Obtaining Drawing Files ... Done.", True)
        ResGrd.SuspendLayout()
        ProgressInit(ActEdt, "Processing: ", SrcFls.Count)
        For Each SrcFil As String In SrcFls
            ' Checked once per drawing, so Stop takes effect only between files.
            If Not PrcAct Then Exit For
            CurDwg.Text = SrcFil
            ' Lets a Stop click and the CurDwg repaint be handled mid-loop.
            DoEvents()
            Try
                ' The database is created empty, not bound to an open document; ReadDwgFile then
                ' loads the file, and FileShare.ReadWrite lets drawings open elsewhere still be
                ' read.
                Using Db As New Database(False, False)
                    Db.ReadDwgFile(SrcFil, FileShare.ReadWrite, False, Nothing)
                    Using Trx As Transaction = Db.TransactionManager.StartTransaction()
                        Using Btr As BlockTable = DirectCast(Trx.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
                            Dim Ddc As New List(Of ObjectId)
                            For Each Bld As ObjectId In Btr
                                ' Nothing is changed and the transaction is never committed, so
                                ' disposing it discards any write opening.
                                Using Dwg As BlockTableRecord = DirectCast(Trx.GetObject(Bld, OpenMode.ForWrite), BlockTableRecord)
                                    If Dwg.IsFromExternalReference Then
                                        'The block table record is from an xref
                                        For Ndx As Integer = 0 To FndGrd.RowCount - 1
                                            Dim SrcLup As String = FndGrd(1, Ndx).Value & IO.Path.DirectorySeparatorChar & FndGrd(0, Ndx).Value
                                            Dim LupFnm As String = IO.Path.GetFileNameWithoutExtension(SrcLup)
                                            Dim TgtPth As String = Dwg.PathName
                                            'Attempt a rev substitution if needed
                                            If IsRelativeName(TgtPth) Then TgtPth = GetRelativeRev(SrcFil, TgtPth)
                                            ' Tests run case-insensitively and the first hit wins:
                                            ' lookup C:\A\Plan.dwg against xref D:\B\PLAN.dwg
                                            ' gives Name=Name; an xref path ending Other.dwg whose
                                            ' block is named Plan gives Name=Block.
                                            If SrcLup.ToUpper = TgtPth.ToUpper Then
                                                ResGrd.Rows.Add("Path+File", LupFnm, SrcFil)
                                            ElseIf Path.GetFileName(SrcLup).ToUpper = Path.GetFileName(TgtPth).ToUpper Then
                                                ResGrd.Rows.Add("Name=Name", LupFnm, SrcFil)
                                            ElseIf LupFnm.ToUpper = Dwg.Name.ToUpper Then
                                                ResGrd.Rows.Add("Name=Block", LupFnm, SrcFil)
                                            End If
                                        Next
                                    End If
                                End Using
                            Next
                        End Using
                    End Using
                End Using
            Catch ex As System.Exception
                ' A drawing that fails to load is reported and skipped, and the loop moves on.
                EchoString(ActEdt, "DS> Error Processing: [" & SrcFil & "]", True)
            End Try
            ' Runs for failed drawings too, so progress reaches the file count.
            ProgressBump(ActEdt)
        Next SrcFil
        ProgressStop(ActEdt)
        ' Layout was suspended for the loop; resizing once at the end fits all added rows.
        ResGrd.ResumeLayout()
        ResGrd.AutoResizeColumns()
    End Sub
#End Region
End Class
