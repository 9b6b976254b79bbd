' Three AutoCAD commands for working with external references (xrefs). ChangePathType opens each
' chosen drawing in memory without showing it, rewrites its xref paths to relative or absolute
' form, and replaces the file on disk after keeping a .bak copy. LayerCompare collects the
' xref-dependent layer names of the active drawing and compares them with a list stored in an
' Xrecord in the named objects dictionary; it can also save or erase that list. PurgeUnused
' detaches top-level xrefs that have no block references. Each command resets the command help
' first and does its database work inside its own transaction, sharing no state with the others.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Forms
Imports System.IO
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices.Filters


Public Module XrefCmdUtils

    ''' <summary>
    ''' Batch command. Each selected drawing is opened as a side database with no document, its xref
    ''' definitions are changed in place, and the drawing is saved only when at least one path
    ''' changed.
    ''' </summary>
    Public Sub ChangePathType()

        'Reset the keywords
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")


        'Filter open file dialog for dwg files
        Dim ofd As New OpenFileDialog()
        ofd.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        ofd.Title = "Select Drawings to Change Path"
        ofd.Multiselect = True

        'Get user selection
        If (ofd.ShowDialog() = DialogResult.OK) Then

            ' Get Set Path Type Option
            Dim pst As String = AcdApp.PmtGetKeyWord("DS> Set Paths to ", "Absolute Relative", "Relative", False)

            'Is set path type option valid
            If SupExtStrings.IsValid(pst) Then

                'Initialize Progress Bar
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", ofd.FileNames.Length)

                ' A failure in one drawing is caught and reported by file name, and the loop goes
                ' on to the next file; the progress bar still advances for a failed file.
                For Each df As String In ofd.FileNames

                    Try

                        ' Stays False unless a path is rewritten, so drawings that are already in
                        ' the chosen form are never saved and their files are left as they are.
                        Dim bUpgrade As Boolean = False 'Upgrade flag

                        'Open the file into a new session
                        Using db As New Database(False, True)
                        ' Database(False, True) builds an empty database with no default drawing
                        ' contents and no document; the file is read with read/write sharing so it
                        ' can be opened even when another process has it open.
                        db.ReadDwgFile(df, IO.FileShare.ReadWrite, False, Nothing)

                        'Start of transaction
                        Using tx As Transaction = db.TransactionManager.StartTransaction

                            'Check xrefs
                            Dim bt As BlockTable = db.BlockTableId.GetObject(OpenMode.ForRead)
                            Dim xb As New List(Of ObjectId)

                            'Check all xref paths
                            For Each bid As ObjectId In bt

                                'Check if block id
                                Dim br As BlockTableRecord = tx.GetObject(bid, OpenMode.ForWrite)

                                'Is block external reference
                                If br.IsFromExternalReference Then

                                    'Is not an absolute path option
                                    If pst <> "Absolute" Then

                                        'Is a relative path
                                        If pst = "Relative" Then

                                            'Is path already relative
                                            If Not SupGenSystem.IsRelativeName(br.PathName) Then

                                                'Update path
                                                br.PathName = SupGenSystem.GetRelativePath(df, br.PathName)
                                                ' "Relative" converts only absolute paths, relative
                                                ' to the location of the drawing being processed
                                                ' (df). Paths that are already relative are skipped,
                                                ' so running the command twice changes nothing the
                                                ' second time.
                                                bUpgrade = True

                                            End If

                                        End If

                                    Else


                                        'Is path already relative
                                        If SupGenSystem.IsRelativeName(br.PathName) Then

                                            'Update path
                                            br.PathName = SupGenSystem.GetRelativeRev(df, br.PathName)
                                            ' "Absolute" turns only relative paths back into full
                                            ' paths, again resolved against the drawing's own
                                            ' location. Any other keyword value falls into the
                                            ' outer branch and changes nothing.
                                            bUpgrade = True
                                        End If

                                    End If

                                End If

                            Next

                            'Does drawing need to be upgraded
                            If bUpgrade Then


                                ' Commit the path edits before saving, so the saved database
                                ' includes them.
                                tx.Commit()


                                'Backup original
                                Dim bak As String = System.IO.Path.GetDirectoryName(df) + "\" + System.IO.Path.GetFileNameWithoutExtension(df) + ".bak"
                                ' The old backup is deleted first because File.Copy without
                                ' overwrite throws when the target exists. File.Delete does not
                                ' throw when the file is missing.
                                System.IO.File.Delete(bak) : System.IO.File.Copy(df, bak)

                                'Save drawing with new path
                                db.RetainOriginalThumbnailBitmap = True
                                ' The drawing is saved to a .tmp file next to the original. The
                                ' original is still the database's input file, so it cannot be
                                ' overwritten directly.
                                Dim tmp As String = System.IO.Path.GetDirectoryName(df) + "\" + System.IO.Path.GetFileNameWithoutExtension(df) + ".tmp"
                                ' CloseInput(True) loads every remaining object from the source
                                ' file and releases it. Without this, the later delete of the
                                ' original file would fail, or the save would be missing data that
                                ' had not yet been read.
                                db.CloseInput(True)
                                ' Saved in the current DWG format. The original file is then
                                ' deleted and the temp file is renamed into its place.
                                db.SaveAs(tmp, DwgVersion.Current)

                                'Overwrite drawing with upgraded file
                                System.IO.File.Delete(df) : System.IO.File.Move(tmp, df)

                            End If

                        End Using
                        End Using

                    Catch ex As System.Exception

                        'Process error
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing: [" & df & "]", True) : Exit Try

                    End Try

                    'Set progress bar
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                Next

                'End Editor
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            End If

        End If

    End Sub


    ''' <summary>
    ''' Tracks changes in xref layers between runs: the current list is built on each call, and the
    ''' saved list lives in the drawing itself, so it travels with the DWG.
    ''' </summary>
    Public Sub LayerCompare()

        'Reset the keywords
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Collect variables
        Dim llst As New List(Of String)
        ' Holds the layer list read back from the Xrecord stored under the key "DSXREFLAY10". It
        ' stays empty when no list has been saved.
        Dim llsx As New List(Of String)

        'Dictionary key of the saved list
        Dim lCtx As String = "DSXREFLAY10"


        'Get list of xreflayers
        Using tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim lTbl As LayerTable = SupExtDatabase.ActDbs.LayerTableId.GetObject(OpenMode.ForRead)
            For Each lid As ObjectId In lTbl
                Dim ltr As LayerTableRecord = lid.GetObject(OpenMode.ForRead)
                ' Only dependent layers whose names contain "|" (the xref-name separator) are
                ' kept. Names are upper-cased so that the later Contains checks ignore case.
                If ltr.IsDependent Then
                    Dim nme As String = ltr.Name.ToUpper
                    If nme.Contains("|") Then
                        llst.Add(nme)
                    End If
                End If
            Next
            Dim idc As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
            Dim dct As DBDictionary = idc.GetObject(OpenMode.ForRead)
            ' The saved list is only read here; nothing is written in this first transaction.
            If dct.Contains(lCtx) Then
                ' Start time, used only for the elapsed-seconds echo below.
                Dim dts As DateTime = Now
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Previous List Found, Retrieving ... ", False) : SupGenSystem.DoEvents()
                Dim lxr As Xrecord = dct.GetAt(lCtx).GetObject(OpenMode.ForRead)
                For Each lrb As TypedValue In lxr.Data
                    ' Only entries with DXF type code 300 (strings) are read, because Save writes
                    ' each layer name with that code.
                    If lrb.TypeCode = 300 Then
                        llsx.Add(lrb.Value.ToString.ToUpper)
                    End If
                Next
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> DS> Previous List Found, Retrieving ... " & Now.Subtract(dts).TotalSeconds.ToString("0.0000 Seconds"), True) : SupGenSystem.DoEvents()
            End If
            tx.Commit()
        End Using

        'Check available layers
        If llst.Count > 0 Then


            'Ask user do determine to save to current drawing
            Dim lko As New PromptKeywordOptions(vbCrLf & "DS> Option:")
            ' Compare and Remove are offered only when a saved list with at least one name exists.
            ' Save and eXit are always offered, with eXit as the default.
            If llsx.Count > 0 Then lko.Keywords.Add("Compare") : lko.Keywords.Add("Remove")
            lko.Keywords.Add("Save")
            lko.Keywords.Add("eXit")
            lko.Keywords.Default = "eXit"


            'Get selection
            Dim lkr As PromptResult = SupExtEditor.ActEdt.GetKeywords(lko)
            ' Status Keyword counts as a choice as well as OK. Cancel or any other status does
            ' nothing.
            If (lkr.Status = PromptStatus.OK) Or (lkr.Status = PromptStatus.Keyword) Then

                'Branch to selected options
                Select Case lkr.StringResult
                    Case "Compare"

                        'Compare list of modifications
                        Using dgv As New DataGridView

                            'Define Output Table
                            dgv.AllowUserToAddRows = False
                            dgv.RowHeadersVisible = False
                            dgv.Columns.Add("COL001", "Group")
                            dgv.Columns.Add("COL002", "Layer")

                            'Compare Layers
                            For Each lsx As String In llst
                                ' "Added" means the layer is in the drawing now but not in the
                                ' saved list; "Removed" is the reverse. For example, saved
                                ' {A|WALL, A|DOOR} and current {A|WALL, B|GRID} gives Added B|GRID
                                ' and Removed A|DOOR; A|WALL appears in neither group.
                                If Not llsx.Contains(lsx) Then dgv.Rows.Add("Added", lsx)
                            Next
                            For Each lsx As String In llsx
                                If Not llst.Contains(lsx) Then dgv.Rows.Add("Removed", lsx)
                            Next

                            'Output results
                            SupExtDataGrid.PromptOutput(dgv)

                        End Using


                    ' Erases the stored Xrecord, so on the next run only Save is offered until a
                    ' new list is written.
                    Case "Remove"

                        'Remove Xref list
                        Using tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim idc As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
                            Dim dct As DBDictionary = idc.GetObject(OpenMode.ForRead)
                            If dct.Contains(lCtx) Then
                                Dim llxr As Xrecord = dct.GetAt(lCtx).GetObject(OpenMode.ForWrite)
                                llxr.Erase()
                            End If
                            tx.Commit()
                        End Using

                    ' This branch runs only when llst has at least one name, so an empty list is
                    ' never saved. Every name is written as a type-300 string.
                    Case "Save"

                        'Save list of layers
                        Using tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim idc As ObjectId = SupExtDatabase.ActDbs.NamedObjectsDictionaryId
                            Dim dct As DBDictionary = idc.GetObject(OpenMode.ForRead)
                            Using llrb As New ResultBuffer
                                For Each lsx As String In llst
                                    llrb.Add(New TypedValue(300, lsx))
                                Next
                                Dim llxr As New Xrecord
                                If dct.Contains(lCtx) Then
                                    ' An existing Xrecord is reopened for write and its data is
                                    ' replaced in full, not merged with the old names.
                                    llxr = dct.GetAt(lCtx).GetObject(OpenMode.ForWrite)
                                    llxr.Data = llrb
                                Else
                                    llxr.Data = llrb
                                    ' The dictionary was opened for read, so it must be upgraded
                                    ' before the new entry is added. The new Xrecord is then
                                    ' registered with the transaction so it is committed with it.
                                    dct.UpgradeOpen()
                                    dct.SetAt(lCtx, llxr)
                                    tx.AddNewlyCreatedDBObject(llxr, True)
                                End If
                                llxr.Dispose()
                            End Using
                            tx.Commit()
                        End Using

                End Select

            End If

        Else

            'No xref layers found
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Xref Layers Found !", True)

        End If


    End Sub

    ''' <summary>
    ''' Detaches xrefs that nothing uses, judged in two ways: by INSERT entities found through the
    ''' selection helper, and by each definition's own list of block references.
    ''' </summary>
    Public Sub PurgeUnused()

        'Reset the keywords
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Collect all xrefs
        Dim xrList As New List(Of ObjectId)

        'Get list of inserts
        Dim selectSet As List(Of Long) = AcdApp.GetSelectSetX({0}, {"INSERT"}, "", Nothing)

        'Grab current database
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' Any xref definition reached by a selected INSERT is protected. Every other xref is
        ' detached only if it is not nested (nested xrefs belong to their parent xref) and
        ' GetBlockReferenceIds(True, False) returns no direct references.
        Using tx As Transaction = db.TransactionManager.StartTransaction()

            'Block table
            Dim bt As BlockTable = db.BlockTableId.GetObject(OpenMode.ForRead)

            'Retrieve references
            If selectSet.Count > 0 Then
                ' Each selection entry is a numeric handle, turned into an ObjectId through the
                ' database. An xref with several inserts is added only once, because of the
                ' Contains check.
                For Each hnd As Long In selectSet

                    'Get block reference
                    Dim br As BlockReference = db.GetObjectId(False, New Handle(hnd), 0).GetObject(OpenMode.ForRead)

                    'Get record
                    Dim btr As BlockTableRecord = br.BlockTableRecord.GetObject(OpenMode.ForRead)

                    'Is xref
                    If btr.IsFromExternalReference AndAlso Not xrList.Contains(btr.ObjectId) Then

                        'Add to list
                        xrList.Add(btr.ObjectId)

                    End If

                Next
            End If

            'Check for unused
            For Each bid As ObjectId In bt

                'Check if block id
                Using br As BlockTableRecord = bid.GetObject(OpenMode.ForRead)

                    'Is block external reference
                    If br.IsFromExternalReference AndAlso Not br.IsNested AndAlso Not xrList.Contains(br.ObjectId) AndAlso br.GetBlockReferenceIds(True, False).Count = 0 Then

                        'Unreferenced xref
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Xref [" & br.Name & "] Unreferenced ... Detaching", True)

                        'Detach xref
                        db.DetachXref(br.ObjectId)

                    End If

                End Using

            Next

            'Commit changes
            tx.Commit()

        End Using

    End Sub

End Module
