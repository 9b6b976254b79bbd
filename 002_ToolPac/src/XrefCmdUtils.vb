' Batch and per-drawing commands for external references. One command opens each drawing picked in
' a file dialog in a side database, not in the editor. It rewrites xref paths between absolute and
' relative form and replaces the file through a backup copy and a temporary save. Another stores
' the active drawing's xref-dependent layer names in an Xrecord in the named objects dictionary,
' so a later run can compare them, remove the snapshot or overwrite it. The last one detaches
' xrefs that no INSERT entity and no direct block reference uses.
Imports Microsoft.Win32
Imports System.Windows.Forms

Imports System.Windows.Forms.Application
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.Geometry
Imports IntelliCAD.Runtime
Imports ToolPac.Initialization.LicenseSystem


Public Module XrefCmdUtils

    ''' <summary>
    ''' Only drawings whose xref paths actually change get written back. Each file is processed on
    ''' its own, so one failing drawing does not stop the batch.
    ''' </summary>
    Public Sub ChangePathType()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim fileDialog As New OpenFileDialog()
        fileDialog.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        fileDialog.Title = "Select Drawings to Change Path"
        fileDialog.Multiselect = True

        ' A cancelled file dialog ends the command before any keyword prompt or progress bar is
        ' shown.
        If fileDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' The answer is later compared with the exact strings "Absolute" and "Relative"; any other
        ' valid string reaches the loop but changes no path.
        Dim _refrencePathSetting As String = AcdApp.PmtGetKeyWord("DS> Set Paths to ", "Absolute Relative", "Relative", False)
        If Not SupExtStrings.IsValid(_refrencePathSetting) Then
            Exit Sub
        End If

        ' The progress total is the number of picked files; it is bumped once per file whether
        ' that file succeeded or not.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", fileDialog.FileNames.Length)
        For Each _fileName As String In fileDialog.FileNames
            Try
                Dim _fileUpdated As Boolean = False
                ' The database is created without a default drawing and without a document, and
                ' ReadDwgFile fills it. Disposing it at the end of each iteration releases the
                ' drawing file.
                Using _xrdb As New Database(False, True)
                ' FileShare.ReadWrite lets the read go ahead even when another process has the
                ' drawing open for writing.
                _xrdb.ReadDwgFile(_fileName, IO.FileShare.ReadWrite, False, Nothing)
                Using _xTrans As Transaction = _xrdb.TransactionManager.StartTransaction
                    Dim _xBlkTbl As BlockTable = _xrdb.BlockTableId.GetObject(OpenMode.ForRead)
                    Dim _xRefList As New List(Of ObjectId)
                    ' Every block table record is visited, but only records flagged as coming from
                    ' an external reference are touched.
                    For Each _btId As ObjectId In _xBlkTbl
                        Dim _xRefObj As BlockTableRecord = _xTrans.GetObject(_btId, OpenMode.ForWrite)
                        If _xRefObj.IsFromExternalReference Then
                            ' For Absolute, only paths that IsRelativeName reports as relative are
                            ' replaced. The replacement comes from GetRelativeRev, given the host
                            ' drawing path and the old xref path.
                            If _refrencePathSetting = "Absolute" Then
                                If SupGenSystem.IsRelativeName(_xRefObj.PathName) Then
                                    _xRefObj.PathName = SupGenSystem.GetRelativeRev(_fileName, _xRefObj.PathName)
                                    _fileUpdated = True
                                End If
                            ElseIf _refrencePathSetting = "Relative" Then
                                ' For Relative, the reverse test applies: only paths not already
                                ' relative are passed to GetRelativePath together with the host
                                ' drawing path.
                                If Not SupGenSystem.IsRelativeName(_xRefObj.PathName) Then
                                    _xRefObj.PathName = SupGenSystem.GetRelativePath(_fileName, _xRefObj.PathName)
                                    _fileUpdated = True
                                End If
                            End If
                        End If
                    Next _btId
                    ' When nothing changed, the transaction is disposed without Commit, so its
                    ' edits are discarded and the file on disk is left untouched.
                    If _fileUpdated Then
                        ' The commit comes before SaveAs so the saved database carries the new
                        ' paths.
                        _xTrans.Commit()
                        ' The backup sits next to the drawing with the same base name, e.g.
                        ' C:\Jobs\Plan.dwg gives C:\Jobs\Plan.bak. File.Delete raises no error
                        ' when no backup exists yet.
                        Dim _bakfile As String = IO.Path.GetDirectoryName(_fileName) + "\" + IO.Path.GetFileNameWithoutExtension(_fileName) + ".bak"
                        IO.File.Delete(_bakfile)
                        IO.File.Copy(_fileName, _bakfile)
                        _xrdb.RetainOriginalThumbnailBitmap = True
                        Dim _tmpFile As String = IO.Path.GetDirectoryName(_fileName) + "\" + IO.Path.GetFileNameWithoutExtension(_fileName) + ".tmp"
                        ' Saving to a .tmp file first means the original is only deleted after the
                        ' new copy has been written successfully.
                        _xrdb.SaveAs(_tmpFile, DwgVersion.Newest)
                        IO.File.Delete(_fileName)
                        IO.File.Move(_tmpFile, _fileName)
                    End If
                End Using
                End Using
            Catch ex As Exception
                ' Eat any exceptions and continue with next drawing.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing: [" + _fileName + "]", True)
            End Try
            ' This sits outside the Try, so the progress bar advances even for drawings that
            ' raised an error.
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
    End Sub
    ''' <summary>
    ''' Snapshot key shared by all three options; the stored list lives in the active drawing
    ''' itself.
    ''' </summary>
    Public Sub LayerCompare()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim _curList As List(Of String) = New List(Of String)
        Dim _preList As List(Of String) = New List(Of String)
        Dim _xRecordUid As String = "DSXREFLAY10"
        Using _trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim _layTbl As LayerTable = SupExtDatabase.ActDbs.LayerTableId.GetObject(OpenMode.ForRead)
            For Each _laytblid As ObjectId In _layTbl
                Dim _layTblRcd As LayerTableRecord = _laytblid.GetObject(OpenMode.ForRead)
                ' Only dependent layers with a "|" separator count as xref layers, e.g.
                ' "SITE|WALLS". Names are upper-cased so the comparison ignores case.
                If (_layTblRcd.IsDependent) Then
                    Dim _deplayname As String = _layTblRcd.Name.ToUpper
                    If (_deplayname.Contains("|")) Then
                        _curList.Add(_deplayname)
                    End If
                End If
            Next
            Dim _nodictId As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
            Dim _nodict As DBDictionary = _nodictId.GetObject(OpenMode.ForRead)
            ' The previous list exists only after an earlier Save. Without it, _preList stays
            ' empty and Compare and Remove are not offered.
            If _nodict.Contains(_xRecordUid) Then
                Dim _cTime As DateTime = Now
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Previous List Found, Retrieving ... ", False)
                SupGenSystem.DoEvents()
                Dim _xRecordId As ObjectId = _nodict.GetAt(_xRecordUid)
                Dim _xRecord As Xrecord = CType(_xRecordId.GetObject(OpenMode.ForRead), Xrecord)
                For Each tv As TypedValue In _xRecord.Data
                    ' Only group code 300 string entries are read back, matching how Save writes
                    ' each layer name.
                    If (tv.TypeCode = 300) Then
                        _preList.Add(tv.Value.ToString.ToUpper)
                    End If
                Next
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> DS> Previous List Found, Retrieving ... " + Now.Subtract(_cTime).TotalSeconds.ToString("0.0000 Seconds"), True)
                SupGenSystem.DoEvents()
            End If
            _trans.Commit()
        End Using
        ' With no xref layers in the current drawing, no option is offered at all, not even Remove
        ' for an old snapshot.
        If _curList.Count > 0 Then
            Dim _promptop As New PromptKeywordOptions(vbCrLf + "DS> Option:")
            If _preList.Count > 0 Then
                _promptop.Keywords.Add("Compare")
                _promptop.Keywords.Add("Remove")
            End If
            _promptop.Keywords.Add("Save")
            _promptop.Keywords.Add("eXit")
            _promptop.Keywords.Default = "eXit"
            Dim _prompt_result As PromptResult = SupExtEditor.ActEdt.GetKeywords(_promptop)
            ' Pressing Enter takes the default eXit, which falls through to Case Else.
            If (_prompt_result.Status = PromptStatus.Keyword Or _prompt_result.Status = PromptStatus.OK) Then
                Select Case _prompt_result.StringResult
                    Case "Compare"
                        Using _dialog As New DataGridView
                            _dialog.AllowUserToAddRows = False
                            _dialog.RowHeadersVisible = False
                            _dialog.Columns.Add("COL001", "Group")
                            _dialog.Columns.Add("COL002", "Layer")
                            ' Added rows are names in the current list but not in the snapshot,
                            ' and Removed rows are the reverse. Current {A|1, A|2} against saved
                            ' {A|2, A|3} gives Added A|1 and Removed A|3.
                            For Each _addedLayer As String In _curList
                                If _preList.Contains(_addedLayer) = False Then
                                    _dialog.Rows.Add(New Object() {"Added", _addedLayer})
                                End If
                            Next
                            For Each _removedLayer As String In _preList
                                If _curList.Contains(_removedLayer) = False Then
                                    _dialog.Rows.Add(New Object() {"Removed", _removedLayer})
                                End If
                            Next
                            SupExtDataGrid.PromptOutput(_dialog)
                        End Using

                    ' Erasing the Xrecord drops the snapshot, so the next run will not offer
                    ' Compare or Remove.
                    Case "Remove"
                        Using _trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim _nodictId As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
                            Dim _nodict As DBDictionary = _nodictId.GetObject(OpenMode.ForRead)
                            If _nodict.Contains(_xRecordUid) Then
                                Dim _xRecordId As ObjectId = _nodict.GetAt(_xRecordUid)
                                Dim _xRecord As Xrecord = CType(_xRecordId.GetObject(OpenMode.ForWrite), Xrecord)
                                _xRecord.Erase()
                            End If
                            _trans.Commit()
                        End Using

                    ' Each current layer name becomes one code-300 entry. An existing Xrecord has
                    ' its data replaced, otherwise a new one is added under the key and registered
                    ' with the transaction.
                    Case "Save"
                        Using _trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim _nodictId As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
                            Dim _nodict As DBDictionary = _nodictId.GetObject(OpenMode.ForWrite)
                            Using _data As ResultBuffer = New ResultBuffer
                                For Each _singleLayer As String In _curList
                                    _data.Add(New TypedValue(300, _singleLayer))
                                Next
                                Dim _xRecord As Xrecord = New Xrecord
                                If (_nodict.Contains(_xRecordUid)) Then
                                    Dim _xRecorids As ObjectId = _nodict.GetAt(_xRecordUid)
                                    _xRecord = CType(_xRecorids.GetObject(OpenMode.ForWrite), Xrecord)
                                    _xRecord.Data = _data
                                Else
                                    _xRecord.Data = _data
                                    _nodict.SetAt(_xRecordUid, _xRecord)
                                    _trans.AddNewlyCreatedDBObject(_xRecord, True)
                                End If
                                _xRecord.Dispose()
                            End Using
                            _trans.Commit()
                        End Using

                    Case Else
                        Exit Sub
                End Select
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Xref Layers Found !", True)
        End If
    End Sub
    ''' <summary>
    ''' An xref counts as used if an INSERT found by the selection scan points at it, or if it has
    ''' direct block references. Only xrefs failing both tests are detached.
    ''' </summary>
    Public Sub PurgeUnused()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim referenced As New List(Of ObjectId)
        ' ----------------------------------------------' Check using Insert'----------------------------------------------' 
        Dim _filterType(0) As Short
        _filterType(0) = 0
        Dim _filterData(0) As String
        _filterData(0) = "INSERT"
        Dim _filterList As List(Of Long) = AcdApp.GetSelectSetX(_filterType, _filterData, "", Nothing)
        ' ----------------------------------------------' Check using Insert'----------------------------------------------' 
        With IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using trans As Transaction = .TransactionManager.StartTransaction
                Dim blockTable As BlockTable = .BlockTableId.GetObject(OpenMode.ForRead)

                ' ------------ check using Insert -------------------------' 
                If _filterList.Count > 0 Then
                    For Each _eachSelect As Long In _filterList
                        ' GetSelectSetX yields handles as Long values, so each is turned back into
                        ' an ObjectId through the database before being opened.
                        Dim _eachId As ObjectId = .GetObjectId(False, New Handle(_eachSelect), 0)
                        Dim _eachBref As BlockReference = _eachId.GetObject(OpenMode.ForRead)
                        Dim _eachBrefTbl As ObjectId = _eachBref.BlockTableRecord
                        Dim btr As BlockTableRecord = _eachBrefTbl.GetObject(OpenMode.ForRead)
                        If btr.IsFromExternalReference Then
                            ' The Contains check keeps each xref block record only once, however
                            ' many inserts use it.
                            If Not referenced.Contains(btr.ObjectId) Then
                                referenced.Add(btr.ObjectId)
                            End If
                        End If
                    Next
                End If

                ' ---------- check using tables ----------- ' 
                For Each _eachId As ObjectId In blockTable
                    Using btr As BlockTableRecord = _eachId.GetObject(OpenMode.ForRead)
                        If (btr.IsFromExternalReference = True) Then
                            ' GetBlockReferenceIds with directOnly True counts only direct
                            ' references, and this check also covers inserts the selection scan
                            ' may not have returned.
                            If Not referenced.Contains(btr.ObjectId) AndAlso btr.GetBlockReferenceIds(True, False).Count = 0 Then
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Xref [" + btr.Name + "] Unreferenced ... Detaching", True)
                                ' Detaching happens inside the loop over the block table, within
                                ' the same transaction that is committed next.
                                .DetachXref(btr.ObjectId)
                            End If
                        End If
                    End Using
                Next
                ' Committing makes the detachments part of the active drawing.
                trans.Commit()
            End Using
        End With
    End Sub

End Module
