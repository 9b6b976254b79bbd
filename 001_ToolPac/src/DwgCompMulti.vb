' Compares each DWG drawing under an original folder with the file at the same relative path under
' a compare folder, and lists one verdict row per file in a results grid. The Start/Stop button
' sets PrcAct and runs DoProcess. DoProcess walks the sorted original list and calls DocCompare
' for any pair whose timestamp or size differs. DoEvents inside that loop lets a second click
' clear PrcAct and end the walk early. Files found only in the compare folder are added
' afterwards, and toolbar handlers hand the finished grid to export helpers.
Imports System.Windows.Forms
Imports TD_ACAD_APP
Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.Publishing
Imports Teigha.ApplicationServices
Public Class DwgCompMulti
    ''' <summary>
    ''' Shared by StartStop_Click and DoProcess, and the only signal that ends the comparison loop
    ''' before it finishes.
    ''' </summary>
    Private PrcAct As Boolean   'If doing a process, it is true
    ''' <summary>
    ''' Key passed to the help lookup for this form.
    ''' </summary>
    Dim ObjKey As String = "DwgCmpMul"
    Private Sub CmpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmpSel.Click
        Dim Ans As System.Windows.Forms.DialogResult
        Dim FolDia As New System.Windows.Forms.FolderBrowserDialog
        FolDia.Description = "Select Compare Folder"
        FolDia.ShowNewFolderButton = False
        ' The original folder seeds the dialog only while no compare folder has been chosen, so an
        ' existing choice is not replaced as the starting point.
        If SupExtStrings.IsValid(OrgFol.Text) AndAlso CmpFol.Text.Length = 0 Then
            FolDia.SelectedPath = OrgFol.Text
        End If
        Ans = FolDia.ShowDialog
        If Ans = Windows.Forms.DialogResult.OK Then
            CmpFol.Text = FolDia.SelectedPath
        End If
    End Sub
    Private Function DocCompare(ByVal OrgFil As String, ByVal CmpFil As String) As Short
        '-1 = Error on read (unreadable, or version above current)
        '0 = matches
        '1 = does not match
        '2 = do more detailed compare
        Dim OrgVer As Short
        Dim CmpVer As Short
        Const NoMatch = 1
        DocCompare = 0

        '1. Do comparisons of files.
        'Don't try to read a drawing if higher version than this editor
        OrgVer = SupExtEditor.DwgVersInt(OrgFil)
        CmpVer = SupExtEditor.DwgVersInt(CmpFil)
        ' Both files are checked against the active editor's version before either is opened, so a
        ' newer drawing yields -1 without any read attempt.
        If OrgVer > SupExtEditor.VersionNum(SupExtEditor.ActEdt()) Or CmpVer > SupExtEditor.VersionNum(SupExtEditor.ActEdt()) Then
            DocCompare = -1
            Exit Function
        End If

        'If not same version, then do not match
        If OrgVer <> CmpVer Then
            DocCompare = 1
            Exit Function
        End If

        ' Using blocks dispose both side databases on every Exit Function below, including the
        ' early returns inside the loop.
        Using OrgDb = New Database(False, True)
            Using CmpDb = New Database(False, True)
                Try
                    ' Any failure reading either drawing is reported as -1 rather than as a
                    ' mismatch.
                    OrgDb.ReadDwgFile(OrgFil, IO.FileShare.ReadWrite, False, Nothing)
                    CmpDb.ReadDwgFile(CmpFil, IO.FileShare.ReadWrite, False, Nothing)
                Catch ex As System.Exception
                    DocCompare = -1
                    Exit Function
                End Try
                'check if have same count of items
                If OrgDb.ApproxNumObjects <> CmpDb.ApproxNumObjects Then
                    DocCompare = NoMatch
                    Exit Function
                Else
                    DocCompare = 2
                End If
                'compare selected object values
                Dim VariablesToComp As Dictionary(Of String, DwgVariables.VariableProperties) = DwgVariables.GetDbsVarNames()
                VariablesToComp.Remove("DIMSHO")             ' pseudo-variable = expects in input in PickFirst selection
                VariablesToComp.Remove("DXEVAL")             ' variable set by other variables 
                VariablesToComp.Remove("PUCSORTHOGRAPHIC")   ' obsolete, read-only  
                VariablesToComp.Remove("UCSORTHOGRAPHIC")    ' obsolete, read-only
                For Each Itm In VariablesToComp
                    Dim VariableName As String = Itm.Key
                    ' these variables not fit for comparrison
                    If Not (VariableName.ToUpper.Contains("FILENAME") OrElse VariableName = "TDINDWG" OrElse VariableName = "TDUSRTIMER") Then
                        Try
                            Dim OrgDbVal As Object = CallByName(OrgDb, VariableName, CallType.Get)
                            Dim CmpDbVal As Object = CallByName(CmpDb, VariableName, CallType.Get)
                            ' any difference between both drawings is reason for them be considered non-equal
                            If Not Equals(OrgDbVal, CmpDbVal) Then
                                DocCompare = NoMatch
                                Exit Function
                            End If
                        Catch ex As System.Exception

                        End Try
                    End If
                Next Itm
            End Using
        End Using
    End Function
    Private Sub DoProcess()
        Dim SubStr As String
        Dim OrgLen As Short
        Dim CmpLen As Short
        Dim OrgPath As String
        Dim CmpPath As String
        Dim CmpSch As System.IO.SearchOption
        Dim OrgFulLst As System.Collections.Generic.List(Of String)
        Dim CmbFulLst As System.Collections.Generic.List(Of String)
        Dim PrcCnt As Integer = 0

        If SupExtStrings.IsValid(OrgFol.Text) = False Then Exit Sub
        If SupExtStrings.IsValid(CmpFol.Text) = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        'Clear Results Grid
        PrcGrd.Rows.Clear()

        OrgFulLst = New System.Collections.Generic.List(Of String)
        CmbFulLst = New System.Collections.Generic.List(Of String)

        ' The lengths exclude any trailing separator, so Substring(Len + 1) drops the root plus
        ' one separator: root "C:\A\" trims to length 4, and "C:\A\sub\x.dwg" becomes "sub\x.dwg".
        OrgLen = Len(OrgFol.Text.TrimEnd(IO.Path.DirectorySeparatorChar))
        CmpLen = Len(CmpFol.Text.TrimEnd(IO.Path.DirectorySeparatorChar))

        ' The same search depth is applied to both folders so relative paths line up.
        CmpSch = IIf(SrcNes.Checked = True, System.IO.SearchOption.AllDirectories, System.IO.SearchOption.TopDirectoryOnly)
        CmbFulLst.AddRange(SupGenSystem.GetFiles(CmpFol.Text, "*.dwg", CmpSch))
        OrgFulLst.AddRange(SupGenSystem.GetFiles(OrgFol.Text, "*.dwg", CmpSch))
        ' Sorting orders the grid rows by path; the compare list needs no order because it is only
        ' used for existence checks.
        OrgFulLst.Sort()
        PrcGrd.SuspendLayout()
        For I As Integer = 0 To OrgFulLst.Count - 1
            'Check if Stop has been clicked
            If PrcAct = False Then Exit For
            OrgPath = OrgFulLst.Item(I)
            SubStr = OrgPath.Substring(OrgLen + 1, OrgPath.Length - OrgLen - 1)
            CmpPath = CmpFol.Text & "/" & SubStr
            If System.IO.File.Exists(OrgPath) = True Then
                If System.IO.File.Exists(CmpPath) = True Then
                    Dim OrgFI As System.IO.FileInfo = New System.IO.FileInfo(OrgPath)
                    Dim CmpFI As System.IO.FileInfo = New System.IO.FileInfo(CmpPath)
                    'check Date/Time first
                    If OrgFI.LastWriteTime = CmpFI.LastWriteTime AndAlso OrgFI.Length = CmpFI.Length Then
                        ' Each row holds a flag (Y, N, ?, !), a description and the relative path.
                        PrcGrd.Rows.Add("Y", "Same Date/Time & Size", SubStr)
                    Else
                        Select Case DocCompare(OrgPath, CmpPath)
                            Case -1 'Error Occurred
                                PrcGrd.Rows.Add("!", "Error Occurred!", SubStr)
                            Case 0 'Compared, Match
                                PrcGrd.Rows.Add("Y", "Compared, Matches", SubStr)
                            Case 1 'Compared, No Match
                                PrcGrd.Rows.Add("N", "Compared, No Match", SubStr)
                            Case 2 'Needs Detailed Compare
                                PrcGrd.Rows.Add("?", "Do Detailed Compare", SubStr)
                                'change row color
                                For J As Short = 0 To PrcGrd.Columns.Count - 1
                                    PrcGrd.Item(J, PrcGrd.RowCount - 1).Style.BackColor = System.Drawing.Color.Yellow
                                Next J
                        End Select
                    End If
                Else
                    PrcGrd.Rows.Add("?", "No Matching File.", SubStr)
                End If
            End If
            Dim PerDon As Short
            ' VB "/" divides in floating point before scaling, so file 5 of 10 gives (4+1)/10*100
            ' = 50.
            PerDon = (I + 1) / OrgFulLst.Count * 100
            ProBar.Value = PerDon
            ProLbl.Text = PerDon.ToString & "%"
            ' Processing window messages here keeps the grid and progress bar painting and lets a
            ' Stop click reach StartStop_Click.
            SupGenSystem.DoEvents()
        Next
        ' This pass runs even after an early stop, listing compare files with no counterpart in
        ' the original folder.
        For K As Integer = 0 To CmbFulLst.Count - 1
            Dim FulStr As String = CmbFulLst.Item(K)
            SubStr = FulStr.Substring(CmpLen + 1, FulStr.Length - CmpLen - 1)
            OrgPath = OrgFol.Text & "/" & SubStr
            If System.IO.File.Exists(OrgPath) = False Then
                PrcGrd.Rows.Add("?", "Extra File in Compare", SubStr)
            End If
        Next K
        PrcGrd.ResumeLayout()
        'adjust column widths to contents
        PrcGrd.AutoResizeColumns()
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Debugger.IsAttached Then
            OrgFol.Text = "D:\Temp\Data\T1"
            CmpFol.Text = "D:\Temp\Data\T2"
        End If
        ' KeyPreview lets the form receive Escape before the focused control does.
        Me.KeyPreview = True
    End Sub
    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub OrgSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrgSel.Click
        Dim Ans As System.Windows.Forms.DialogResult
        Dim FolDia As New System.Windows.Forms.FolderBrowserDialog
        FolDia.Description = "Select Original Folder"
        FolDia.ShowNewFolderButton = False
        Ans = FolDia.ShowDialog
        If Ans = Windows.Forms.DialogResult.OK Then
            OrgFol.Text = FolDia.SelectedPath
        End If
    End Sub
    ''' <summary>
    ''' DoProcess runs synchronously inside this handler. A second click arrives through DoEvents
    ''' during the run and takes the Else branch, clearing PrcAct. The first call then resets the
    ''' button once DoProcess returns.
    ''' </summary>
    Private Sub StartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartStop.Click
        If PrcAct = False Then
            StartStop.Text = "Stop"
            PrcAct = True
            DoProcess()
            'Disable Stop Button and enable Start
            StartStop.Text = "Start"
            PrcFrm.Text = "Processing"
            PrcAct = False
        Else
            StartStop.Text = "Start"
            PrcFrm.Text = "Processing"
            PrcAct = False
        End If
    End Sub
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        'Copy Results Into Clipboard
        SupExtDataGrid.Copy(PrcGrd)
    End Sub
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        ' The False argument is passed through unchanged to the Excel helper.
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        ' Sends the grid to the browser helper, which this toolbar uses for printing.
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        ' Passes the grid to the table helper as it stands.
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        'Send Results Grid to Word
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub
End Class
