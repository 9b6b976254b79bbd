' Compares the drawing files in an original folder with those of the same relative path in a
' compare folder, optionally through subfolders, and lists one result row per file in PrcGrd.
' StartStop_Click sets PrcAct and runs DoProcess, which pairs files by relative path and calls
' DocCompare for pairs whose date or size differ. DocCompare opens both drawings side by side and
' checks version, object count and database variables. A second pass then lists files that exist
' only in the compare folder. The toolbar handlers pass the finished grid to the export routines.
Imports System.IO
Imports Teigha.DatabaseServices

Public Class DwgCompMulti

    ''' <summary>
    ''' True while a comparison runs; DoProcess checks it before each file so a second Start/Stop
    ''' click can end the loop.
    ''' </summary>
    Private PrcAct As Boolean
    Private ObjKey As String = "DwgCmpMul"

    Private Sub CmpSel_Click(sender As Object, e As EventArgs) Handles CmpSel.Click

        Dim ObjFBD As New FolderBrowserDialog
        With ObjFBD
            .Description = "Select Compare Folder"
            .ShowNewFolderButton = False
            ' Starts the browser at the original folder only when no compare folder has been
            ' chosen yet.
            If IsValid(OrgFol.Text) AndAlso CmpFol.Text.Length = 0 Then
                .SelectedPath = OrgFol.Text
            End If
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then CmpFol.Text = .SelectedPath
        End With

    End Sub

    ''' <summary>
    ''' Sets -1 when a file's version exceeds VersionNum(ActEdt) or a file fails to read, 1 on
    ''' different versions, object counts or any compared variable, and 2 when every readable
    ''' variable matches.
    ''' </summary>
    Private Function DocCompare(OrgFil As String, CmpFil As String) As Short

        Dim VarNams As Dictionary(Of String, DwgVariables.VariableProperties)        'List to hold variable names
        Dim VarVal1 As Object
        Dim VarVal2 As Object
        Dim OrgVer As Short
        Dim CmpVer As Short
        Dim RetVal As Short

        RetVal = 0
        OrgVer = DwgVersInt(OrgFil)
        CmpVer = DwgVersInt(CmpFil)
        'First check to make sure files can be read so version number
        If OrgVer > VersionNum(ActEdt) Or CmpVer > VersionNum(ActEdt) Then
            RetVal = -1
        Else
            If OrgVer <> CmpVer Then
                RetVal = 1
            Else
                'Check number of Objects
                Using ObjDbs1 As New Database(False, True)
                    Using ObjDbs2 As New Database(False, True)
                        Try
                            ' Sharing ReadWrite lets files that are open elsewhere still be read.
                            ObjDbs1.ReadDwgFile(OrgFil, FileShare.ReadWrite, False, Nothing)
                            ObjDbs2.ReadDwgFile(CmpFil, FileShare.ReadWrite, False, Nothing)
                        Catch ExcRd As Exception
                            Return -1
                        End Try
                        If ObjDbs1.ApproxNumObjects <> ObjDbs2.ApproxNumObjects Then
                            RetVal = 1
                            GoTo CleanUp
                        End If
                        RetVal = 2
                        VarNams = DwgVariables.GetDbsVarNames
                        For Each KvpVar In VarNams
                            With KvpVar
                                Dim VarNam As String = .Key
                                ' Variables whose name contains FILENAME, and TDINDWG and
                                ' TDUSRTIMER, are left out, so files differing only in these can
                                ' still come out as 2.
                                If VarNam.ToUpper.Contains("FILENAME") = False AndAlso VarNam <> "TDINDWG" AndAlso VarNam <> "TDUSRTIMER" Then
                                    ' A variable that cannot be read by name through CallByName on
                                    ' either database is skipped rather than failing the whole
                                    ' compare.
                                    Try
                                        VarVal1 = CallByName(ObjDbs1, VarNam, CallType.Get)
                                        VarVal2 = CallByName(ObjDbs2, VarNam, CallType.Get)
                                        If Object.Equals(VarVal1, VarVal2) = False Then
                                            RetVal = 1
                                            GoTo CleanUp
                                        End If
                                    Catch ExcVb As Exception
                                    End Try
                                End If
                            End With
                        Next
                    End Using
                End Using

            End If

        End If

CleanUp:
        Return RetVal

    End Function

    Private Sub DoProcess()

        If IsValid(OrgFol.Text) AndAlso IsValid(CmpFol.Text) Then
            Me.Cursor = Cursors.WaitCursor
            PrcGrd.Rows.Clear()
            Dim CmpGrp As New List(Of String)
            Dim OrgGrp As New List(Of String)
            ' The folder length without a trailing backslash, plus one for the separator, is cut
            ' from each file path to get its relative path: folder "Root\" trims to length 4, so
            ' "Root\Sub\A.dwg" becomes "Sub\A.dwg".
            Dim OrgLen As Short = Len(OrgFol.Text.TrimEnd("\"c))
            Dim CmpLen As Short = Len(CmpFol.Text.TrimEnd("\"c))
            ' IIf returns Object, so the chosen option is converted back before use.
            Dim SrcOpt As SearchOption = CInt(IIf(SrcNes.Checked, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
            CmpGrp.AddRange(System.IO.Directory.GetFiles(CmpFol.Text, "*.dwg", SrcOpt))
            OrgGrp.AddRange(System.IO.Directory.GetFiles(OrgFol.Text, "*.dwg", SrcOpt))
            OrgGrp.Sort()
            PrcGrd.SuspendLayout()
            'Now match everything, then compare
            For I = 0 To OrgGrp.Count - 1
                If PrcAct = False Then Exit For
                Dim SrcFil As String = OrgGrp(I)
                ' Despite the names, SrcFil lies in the original folder and OrgFil is the same
                ' relative path under the compare folder.
                Dim RepFil As String = SrcFil.Substring(OrgLen + 1, SrcFil.Length - OrgLen - 1)
                Dim OrgFil As String = CmpFol.Text & "\" & RepFil
                If File.Exists(SrcFil) Then
                    If File.Exists(OrgFil) Then
                        Dim ObjSrc As New FileInfo(SrcFil)
                        Dim ObjOrg As New FileInfo(OrgFil)
                        ' Equal last-write time and length are taken as identical, and neither
                        ' drawing is opened.
                        If ObjSrc.LastWriteTime = ObjOrg.LastWriteTime AndAlso ObjSrc.Length = ObjOrg.Length Then
                            PrcGrd.Rows.Add("Y", "Same Date/Time & Size", RepFil)
                        Else
                            Select Case DocCompare(SrcFil, OrgFil)
                                Case -1
                                    PrcGrd.Rows.Add("!", "Error Occurred!", RepFil)
                                Case 0
                                    PrcGrd.Rows.Add("Y", "Compared, Matches", RepFil)
                                Case 1
                                    PrcGrd.Rows.Add("N", "Compared, No Match", RepFil)
                                Case 2
                                    PrcGrd.Rows.Add("?", "Do Detailed Compare", RepFil)
                                    ' Rows that need a detailed compare are painted yellow across
                                    ' every column.
                                    For A As Short = 0 To PrcGrd.Columns.Count - 1
                                        PrcGrd.Item(A, PrcGrd.RowCount - 1).Style.BackColor = Color.Yellow
                                    Next

                            End Select
                        End If
                    Else
                        PrcGrd.Rows.Add("?", "No Matching File.", RepFil)
                    End If
                End If
                ' Percent of original files processed: file 3 of 8 gives 37.5, which CShort rounds
                ' to 38.
                Dim PctCmp As Short = CShort((I + 1) / OrgGrp.Count * 100)
                ProBar.Value = PctCmp
                ProLbl.Text = PctCmp.ToString & "%"
                ' DoEvents lets the Stop click run and clear PrcAct while this loop is still
                ' going.
                DoEvents()
            Next

            ' Second pass over the compare folder adds rows for files that have no counterpart in
            ' the original folder.
            For I = 0 To CmpGrp.Count - 1
                Dim SrcFil As String = CmpGrp(I)
                Dim RepFil As String = SrcFil.Substring(CmpLen + 1, SrcFil.Length - CmpLen - 1)
                Dim OrgFil As String = OrgFol.Text & "\" & RepFil
                If File.Exists(OrgFil) = False Then
                    PrcGrd.Rows.Add("?", "Extra File in Compare", RepFil)
                End If
            Next

            PrcGrd.ResumeLayout()
            PrcGrd.AutoResizeColumns()
            Me.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If Debugger.IsAttached Then
            OrgFol.Text = "D:\Temp\Data\T1"
            CmpFol.Text = "D:\Temp\Data\T2"
        End If
        ' Lets the form see Escape before the focused control does.
        Me.KeyPreview = True
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub OrgSel_Click(sender As Object, e As EventArgs) Handles OrgSel.Click

        Dim ObjFBD As New FolderBrowserDialog

        With ObjFBD
            .Description = "Select Original Folder"
            .ShowNewFolderButton = False

            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                OrgFol.Text = .SelectedPath
            End If
        End With

    End Sub

    Private Sub StartStop_Click(sender As Object, e As EventArgs) Handles StartStop.Click

        ' DoProcess runs on the UI thread, so a click during the run reaches the Else branch
        ' through DoEvents and clears PrcAct.
        If PrcAct = False Then
            StartStop.Text = "Stop"
            PrcAct = True
            DoProcess()
            StartStop.Text = "Start"
            PrcFrm.Text = "Processing"
            PrcAct = False
        Else
            StartStop.Text = "Start"
            PrcFrm.Text = "Processing"
            PrcAct = False
        End If

    End Sub

    ''' <summary>
    ''' The toolbar handlers hand the result grid to the shared copy, Excel, browser, table and Word
    ''' routines.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        Copy(PrcGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SendToTable(PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SendToWord(PrcGrd, False)
    End Sub

End Class
