' Scans a chosen folder, and optionally its subfolders, for drawing files and reports which ones
' attach any of the drawings listed in the find grid as an external reference. Each scanned
' drawing is read into a side database, and each of its xref block records is compared with every
' target row. Matches go to the result grid as a row holding the match kind, the target name and
' the scanned drawing's path. The Start/Stop button sets the PrcAct flag that the scan loop checks
' before each drawing. Toolbar handlers pass the result grid to copy and export helpers.
Imports System.ComponentModel
Imports System.IO

Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.Geometry

Partial Public Class XrefLookup

  ''' <summary>
  ''' True only while DoProcess runs; a second click on PrcTog clears it so the loop exits before
  ''' the next drawing.
  ''' </summary>
  Dim PrcAct As Boolean

  Private ObjKey As String = "XrfRevRef"

#Region "XrefLookup Procedures"

  Private Sub DoProcess()

    ' There is nothing to search without at least one target row and a valid folder.
    If FndGrd.RowCount = 0 Then Return
    If Not SupExtStrings.IsValid(SrcFol.Text) Then Return

    ResGrd.Rows.Clear()
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Drawing Files ... ", False)
    Dim srchopt = CType(If(SrcNes.Checked, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly), SearchOption)

    Dim lst As List(Of String) = New List(Of String)(IO.Directory.GetFiles(SrcFol.Text, "*.dwg", srchopt))
    ' Sorting makes results and progress follow path order.
    lst.Sort()

    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Drawing Files ... Done.", True)

    ResGrd.SuspendLayout()
    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", lst.Count)

    For Each loc In lst
      If Not PrcAct Then Exit For
      CurDwg.Text = loc
      ' Pumps UI messages so a Stop click can reach PrcTog_Click and clear PrcAct during the scan.
      SupGenSystem.DoEvents()

      Try

        Using db As New Database(False, False)
          ' FileShare.ReadWrite lets drawings that are open elsewhere still be read.
          db.ReadDwgFile(loc, FileShare.ReadWrite, False, Nothing)

          Using tx = db.TransactionManager.StartTransaction

            Using btbl = CType(tx.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

              Dim btrlist As New List(Of ObjectId)
              For Each btr In btbl
                Using rcd As BlockTableRecord = CType(tx.GetObject(btr, OpenMode.ForWrite), BlockTableRecord)
                  If rcd.IsFromExternalReference Then

                    For ndx As Integer = 0 To FndGrd.RowCount - 1
                      ' Column 1 holds the folder and column 0 the file, the order PrcAdd_Click
                      ' stores them in.
                      Dim loc1 As String = FndGrd.Item(1, ndx).Value & "\" & FndGrd.Item(0, ndx).Value
                      Dim nam1 As String = Path.GetFileNameWithoutExtension((loc1))

                      Dim loc2 As String = rcd.PathName
                      ' A relative xref path is resolved against the scanned drawing's path so it
                      ' can be compared with the absolute target path.
                      If SupGenSystem.IsRelativeName(loc2) Then loc2 = SupGenSystem.GetRelativeRev(loc, loc2)

                      ' Tests run strictest first and ignore case, and only the first that holds
                      ' adds a row. For example, target C:\A\Pump.dwg against xref D:\B\pump.dwg
                      ' gives "Name=Name", and an xref to another file whose block is named Pump
                      ' gives "Name=Block".
                      If loc1.ToUpper = loc2.ToUpper Then
                        ResGrd.Rows.Add({"Path+File", nam1, loc})
                      ElseIf Path.GetFileName(loc1).ToUpper = Path.GetFileName(loc2).ToUpper Then
                        ResGrd.Rows.Add({"Name=Name", nam1, loc})
                      ElseIf nam1.ToUpper = rcd.Name.ToUpper Then
                        ResGrd.Rows.Add({"Name=Block", nam1, loc})
                      End If

                    Next
                  End If

                End Using
              Next

            End Using
          End Using

        End Using


      Catch ex As System.Exception
        ' A drawing that fails to read is only echoed. The loop goes on and progress is still
        ' bumped.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing: [" & loc & "]", True)

      End Try

      SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

    Next

    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
    ' Layout was suspended for the whole loop, so it resumes and columns are sized once.
    ResGrd.ResumeLayout()
    ResGrd.AutoResizeColumns()

  End Sub

#End Region

#Region "Event Procedures"

  Private Sub PrcNew_Click(sender As Object, e As EventArgs) Handles PrcNew.Click
    FndGrd.Rows.Clear()
  End Sub

  Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
    Dim dlg As New OpenFileDialog
    dlg.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
    dlg.Title = "Select Drawings to Process"
    dlg.Multiselect = True

    If dlg.ShowDialog = DialogResult.OK Then
      For Each itm In dlg.FileNames
        Dim fol As String = Path.GetDirectoryName(itm)
        Dim fil As String = Path.GetFileName(itm)
        ' Rows are stored as file then folder, and DoProcess rebuilds paths from this column
        ' order.
        FndGrd.Rows.Add({fil, fol})
      Next
      FndGrd.AutoResizeColumns()

    End If

  End Sub

  Private Sub PrcTog_Click(sender As Object, e As EventArgs) Handles PrcTog.Click

    If Not PrcAct Then
      PrcTog.Text = "Stop"
      PrcAct = True
      ' DoProcess runs synchronously inside the click, so the button resets to Start once it
      ' returns, whether the scan finished or was stopped.
      DoProcess()
      PrcTog.Text = "Start"
      PrcAct = False

    Else
      PrcTog.Text = "Start"
      PrcAct = False

    End If

  End Sub

  Private Sub ShoHlp_Click(sender As Object, e As EventArgs)
    ' ObjKey selects the help topic.
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub

  Private Sub SrcSel_Click(sender As Object, e As EventArgs) Handles SrcSel.Click
    Dim dlg As New FolderBrowserDialog

    dlg.Description = "Select Compare Folder"
    dlg.ShowNewFolderButton = False

    If dlg.ShowDialog = DialogResult.OK Then
      SrcFol.Text = dlg.SelectedPath

    End If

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
    SupExtDataGrid.SendToTable(ResGrd)
  End Sub

  Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
    SupExtDataGrid.SendToWord(ResGrd, False)
  End Sub

#End Region

End Class
