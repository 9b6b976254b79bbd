' Provides three AutoCAD commands for external references. ChangePathType opens each chosen
' drawing in a side database, switches xref paths between absolute and relative form, and rewrites
' only drawings that changed, after keeping a .bak copy. LayerCompare collects the xref-dependent
' layer names of the active drawing, then compares them with, saves or removes a list stored as an
' Xrecord under a fixed key in the named objects dictionary. PurgeUnused detaches xref definitions
' that have no insert in the user's selection and are not nested in another block definition,
' using IsNestedRef for the nested check. Each command does its database work in its own
' transaction.
Imports ToolPac.SupGenStrings
Public Module XrefCmdUtils

    ' Change Xref path type !
    Public Sub ChangePathType()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' Create open file dialog
        Dim ofg As New System.Windows.Forms.OpenFileDialog
        ofg.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        ofg.Title = "Select Drawings to Change Path"
        ofg.Multiselect = True
        ' Show dialog box
        If (ofg.ShowDialog = Windows.Forms.DialogResult.OK) Then
            ' The keyword prompt defaults to Relative; nothing is processed unless IsValid accepts
            ' the answer.
            Dim strInp As String = ToolPac.AcdApp.PmtGetKeyWord("DS> Set Paths to ", "Absolute Relative", "Relative", False)
            If SupExtStrings.IsValid(strInp) Then
                ' The progress bar is sized by file count and bumped once per file after its Try
                ' block, so failed files still advance it.
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", ofg.FileNames.Length)
                For Each strFle As String In ofg.FileNames
                    Try
                        Dim bolDwg As Boolean = False
                        ' Creates an empty database not tied to an open document, which
                        ' ReadDwgFile then fills from the file on disk, so drawings are changed
                        ' without opening them in the editor.
                        Using xDb As New Autodesk.AutoCAD.DatabaseServices.Database(False, True)
                        xDb.ReadDwgFile(strFle, System.IO.FileShare.ReadWrite, False, vbNullString)
                        Using xTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = xDb.TransactionManager.StartTransaction()
                            Dim xBlt As Autodesk.AutoCAD.DatabaseServices.BlockTable = _
                                xDb.BlockTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            Dim objLst As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
                            Using iteBlt As Autodesk.AutoCAD.DatabaseServices.SymbolTableEnumerator = xBlt.GetEnumerator
                                While iteBlt.MoveNext
                                    ' Every block table record is opened ForWrite, not only xrefs,
                                    ' because PathName may be assigned below.
                                    Dim xBlk As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = xTrx.GetObject(iteBlt.Current(), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                    If xBlk.IsFromExternalReference Then
                                        ' The answer is matched case-sensitively against the
                                        ' keyword names. Paths already in the requested form are
                                        ' left alone and do not set bolDwg, so a drawing with
                                        ' nothing to convert is never saved.
                                        Select Case strInp
                                            Case "Absolute"
                                                If SupGenSystem.IsRelativeName(xBlk.PathName) Then
                                                    ' The drawing's own file path is the base used to
                                                    ' turn the relative xref path back into an absolute
                                                    ' one.
                                                    xBlk.PathName = SupGenSystem.GetRelativeRev(strFle, xBlk.PathName)
                                                    bolDwg = True
                                                End If
                                            Case "Relative"
                                                If Not SupGenSystem.IsRelativeName(xBlk.PathName) Then
                                                    xBlk.PathName = SupGenSystem.GetRelativePath(strFle, xBlk.PathName)
                                                    bolDwg = True
                                                End If
                                        End Select
                                    End If
                                End While
                            End Using
                            ' When nothing changed, the transaction is disposed without Commit,
                            ' which aborts it, and the file on disk is left untouched.
                            If bolDwg Then
                                xTrx.Commit()
                                ' The backup sits beside the drawing with the same base name, e.g.
                                ' C:\P\A.dwg gives C:\P\A.bak.
                                Dim strBak As String = IO.Path.GetDirectoryName(strFle) & "\" & IO.Path.GetFileNameWithoutExtension(strFle) & ".bak"
                                ' File.Delete does not throw when the file is missing, and
                                ' File.Copy without overwrite throws if the target exists, so the
                                ' old backup is removed first.
                                IO.File.Delete(strBak)
                                IO.File.Copy(strFle, strBak)
                                ' Keeps the drawing's existing preview image rather than
                                ' generating a new one on save.
                                xDb.RetainOriginalThumbnailBitmap = True
                                Dim strTmp As String = IO.Path.GetDirectoryName(strFle) & "\" & IO.Path.GetFileNameWithoutExtension(strFle) & ".tmp"
                                ' The drawing is written to a .tmp name first; the original is
                                ' deleted and replaced only after this save returns, so a failed
                                ' save leaves the original in place.
                                xDb.SaveAs(strTmp, Autodesk.AutoCAD.DatabaseServices.DwgVersion.Current)
                                IO.File.Delete(strFle)
                                IO.File.Move(strTmp, strFle)
                            End If
                        End Using
                        End Using
                    Catch ex As System.Exception
                        ' Any exception for one file is reported and the loop moves on to the next
                        ' file; a .bak written before the failure stays on disk.
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing: [" & strFle & "]", True)
                    End Try
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            End If
        End If
    End Sub

    ' Layer management!
    Public Sub LayerCompare()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim layLstTmp As New List(Of String)     ' Temp List
        Dim layLstRev As New List(Of String)     ' Previous List
        ' Key of the Xrecord in the named objects dictionary that holds the saved layer list;
        ' Save, Remove and the lookup below all use it.
        Dim xDic As String = "DSXREFLAY10"
        Using xTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = _
            SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Xref layer names
            Dim xLay As Autodesk.AutoCAD.DatabaseServices.LayerTable = _
                SupExtDatabase.ActDbs.LayerTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Using iteLay As Autodesk.AutoCAD.DatabaseServices.SymbolTableEnumerator = xLay.GetEnumerator
                While iteLay.MoveNext
                    Dim xRec As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord = _
                        iteLay.Current.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' Only xref-dependent layers whose names contain a bar are kept, upper-cased
                    ' so later comparisons ignore case, e.g. Base|Walls is stored as BASE|WALLS.
                    If xRec.IsDependent Then
                        Dim strName As String = xRec.Name.ToUpper
                        If strName.Contains("|") Then
                            layLstTmp.Add(strName)
                        End If
                    End If
                End While
            End Using
            ' Get Previous List if any
            Dim xObj As Autodesk.AutoCAD.DatabaseServices.DBDictionary = _
                SupExtDatabase.ActDbs.NamedObjectsDictionaryId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            If xObj.Contains(xDic) Then
                ' Start time for the elapsed seconds echoed once the saved list has been read.
                Dim datBeg As Date = Now
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Previous List Found, Retrieving ... ", False)
                SupGenSystem.DoEvents()
                Dim xRes As Autodesk.AutoCAD.DatabaseServices.Xrecord = _
                    xObj.GetAt(xDic).GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim xResBuf As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = _
                    xRes.Data
                Dim iteLay As Autodesk.AutoCAD.DatabaseServices.ResultBufferEnumerator = xResBuf.GetEnumerator
                While iteLay.MoveNext
                    Dim xVal As Autodesk.AutoCAD.DatabaseServices.TypedValue = iteLay.Current()
                    ' Only group code 300 string entries are read, matching what the Save option
                    ' writes.
                    If xVal.TypeCode = 300 Then
                        layLstRev.Add(xVal.Value.ToString.ToUpper)
                    End If
                End While
                SupExtEditor.EchoString( _
                    SupExtEditor.ActEdt, _
                    "DS> DS> Previous List Found, Retrieving ... " & Now.Subtract(datBeg).TotalSeconds.ToString("0.0000 Seconds"), _
                    True)
                SupGenSystem.DoEvents()
            End If
            ' The transaction only read objects; committing it ends it without changes.
            xTrx.Commit()
        End Using
        ' Xref layer names
        If layLstTmp.Count > 0 Then
            Dim prmPnt As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Option:")
            ' Compare and Remove are offered only when a saved list was found and held at least
            ' one name.
            If layLstRev.Count > 0 Then
                prmPnt.Keywords.Add("Compare")
                prmPnt.Keywords.Add("Remove")
            End If
            prmPnt.Keywords.Add("Save")
            prmPnt.Keywords.Add("eXit")
            prmPnt.Keywords.Default = "eXit"
            Dim prmRes As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(prmPnt)
            ' Pressing Enter takes the eXit default; both OK and Keyword statuses are accepted so
            ' either way of answering reaches the Select Case.
            If prmRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Or prmRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then
                Select Case prmRes.StringResult
                    Case "Compare"
                        Using datGrd As New System.Windows.Forms.DataGridView
                            datGrd.AllowUserToAddRows = False
                            datGrd.RowHeadersVisible = False
                            datGrd.Columns.Add("COL001", "Group")
                            datGrd.Columns.Add("COL002", "Layer")
                            ' Rows are a two-way difference: current {A|X, A|Y} against saved
                            ' {A|Y, A|Z} gives Added A|X and Removed A|Z.
                            For Each strNam As String In layLstTmp
                                If Not layLstRev.Contains(strNam) Then
                                    datGrd.Rows.Add("Added", strNam)
                                End If
                            Next
                            For Each strNam As String In layLstRev
                                If Not layLstTmp.Contains(strNam) Then
                                    datGrd.Rows.Add("Removed", strNam)
                                End If
                            Next
                            SupExtDataGrid.PromptOutput(datGrd)
                        End Using

                    Case "Remove"
                        Using xTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = _
                            SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim xObj As Autodesk.AutoCAD.DatabaseServices.DBDictionary = _
                                SupExtDatabase.ActDbs.NamedObjectsDictionaryId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            If xObj.Contains(xDic) Then
                                Dim xRes As Autodesk.AutoCAD.DatabaseServices.Xrecord = _
                                    xObj.GetAt(xDic).GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                ' Erasing the Xrecord drops the saved list, so the next run offers
                                ' only Save and eXit.
                                xRes.Erase()
                            End If
                            xTrx.Commit()
                        End Using

                    Case "Save"
                        Using xTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = _
                            SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim xObj As Autodesk.AutoCAD.DatabaseServices.DBDictionary = _
                                SupExtDatabase.ActDbs.NamedObjectsDictionaryId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                            ' The whole saved list is replaced by the current names, each as one
                            ' code 300 entry, so names no longer present are dropped.
                            Using xRes As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                                For Each lypFrz As String In layLstTmp
                                    xRes.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(300, lypFrz))
                                Next
                                Dim xCds As Autodesk.AutoCAD.DatabaseServices.Xrecord
                                ' An existing record has its data overwritten; otherwise a new
                                ' Xrecord is added to the dictionary under the key and registered
                                ' with the transaction so it is written on Commit.
                                If xObj.Contains(xDic) Then
                                    xCds = xObj.GetAt(xDic).GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                    xCds.Data = xRes
                                Else
                                    xCds = New Autodesk.AutoCAD.DatabaseServices.Xrecord
                                    xCds.Data = xRes
                                    xObj.SetAt(xDic, xCds)
                                    xTrx.AddNewlyCreatedDBObject(xCds, True)
                                End If
                                xCds.Dispose()
                            End Using
                            xTrx.Commit()
                        End Using
                End Select
            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Xref Layers Found !", True)
        End If
    End Sub

    Public Sub PurgeUnused()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim xLst As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)

        Dim nseLst As List(Of Long)
        ' A single filter pair, DXF group code 0 with value INSERT, restricts the selection to
        ' block references.
        Dim dxfInt(0) As Short
        Dim dxfStr(0) As String
        dxfInt(0) = 0
        dxfStr(0) = "INSERT"
        nseLst = AcdApp.GetSelectSetX(dxfInt, dxfStr, "", Nothing)
        Dim xDbs As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using xTrx As Autodesk.AutoCAD.DatabaseServices.Transaction = _
            xDbs.TransactionManager.StartTransaction
            Dim xBlt As Autodesk.AutoCAD.DatabaseServices.BlockTable = _
                xDbs.BlockTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            ' Each returned value is treated as a handle and resolved to an ObjectId in the active
            ' drawing; inserts of xref blocks add that definition's id once, so xLst ends up with
            ' each xref that has an insert in the selection.
            If nseLst.Count > 0 Then
                For Each xIdf As Long In nseLst
                    Dim xObj As Autodesk.AutoCAD.DatabaseServices.ObjectId = xDbs.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(xIdf), 0)
                    Dim xRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = xObj.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    Dim xBlk As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = xRef.BlockTableRecord.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If xBlk.IsFromExternalReference Then
                        If Not xLst.Contains(xBlk.ObjectId) Then
                            xLst.Add(xBlk.ObjectId)
                        End If
                    End If
                Next
            End If
            ' Walks every block definition in the drawing, so an xref with no selected insert and
            ' no nested reference is detached even if it was never selected.
            Using iteBlk As Autodesk.AutoCAD.DatabaseServices.SymbolTableEnumerator = _
                xBlt.GetEnumerator
                While iteBlk.MoveNext
                    Using xBlk As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = iteBlk.Current.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If xBlk.IsFromExternalReference Then
                            ' An xref definition with no insert found in the selection, and
                            ' none nested in another block definition, is detached.
                            If Not xLst.Contains(xBlk.ObjectId) AndAlso Not IsNestedRef(xBlk) Then
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Xref [" & xBlk.Name & "] Unreferenced ... Detaching", True)
                                ' Each detach is echoed first, so the command line lists every
                                ' xref removed.
                                xDbs.DetachXref(xBlk.ObjectId)
                            End If
                        End If
                    End Using
                End While
            End Using
            xTrx.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns True when any direct reference to the definition is owned by a block that is not a
    ''' layout, meaning it sits inside another block definition; references placed in model or paper
    ''' space return False, as does a definition with no references.
    ''' </summary>
    Private Function IsNestedRef(ByVal xBlk As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord) As Boolean
        For Each refId As Autodesk.AutoCAD.DatabaseServices.ObjectId In xBlk.GetBlockReferenceIds(True, False)
            Dim xRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = refId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim xOwn As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = xRef.OwnerId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            If Not xOwn.IsLayout Then Return True
        Next
        Return False
    End Function

End Module
