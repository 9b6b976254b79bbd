' Provides three editor commands for external references. The first rewrites xref paths in
' drawings picked from disk, switching them between absolute and relative form. The second
' compares the active drawing's xref-dependent layer names with a list saved earlier in its named
' objects dictionary. The third detaches xref definitions that nothing inserts. Each command
' starts by calling SetCommandHelp with an empty string and then works in its own transactions,
' sharing only the active editor and database. ChangePathType opens every chosen file as a
' separate side database, while the other two act on the active document.
#Region " Imports "

Imports System.IO

Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Internal
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.DatabaseServices.Filters
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
Imports Teigha.GraphicsSystem
Imports Teigha.Runtime

#End Region

Public Module XrefCmdUtils

    ''' <summary>
    ''' For each chosen file, loads it without opening a document and converts its xref paths. Only
    ''' when a path changed does it commit, make a .bak copy, save to a .tmp file and swap that in
    ''' for the original. A failing file is reported and skipped, and the progress bar still
    ''' advances for it.
    ''' </summary>
    Public Sub ChangePathType()

        Call SetCommandHelp(ActEdt, "")

        Dim DialogOpenFile As New OpenFileDialog
        Dim Response As DialogResult
        Dim DwgFil As String
        Dim MyDbs As Database
        Dim MyTrx As Transaction
        Dim MyTbl As BlockTable
        Dim MyXrf As BlockTableRecord
        Dim ModFlg As Boolean
        Dim BakFil As String
        Dim TmpFil As String

        DialogOpenFile.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        DialogOpenFile.Title = "Select Drawings to Change Path"
        DialogOpenFile.Multiselect = True
        Response = DialogOpenFile.ShowDialog()
        ' Cancelling the file dialog ends the command before the keyword prompt.
        If Response <> Windows.Forms.DialogResult.OK Then Exit Sub

        ' The reply must equal one of the exact strings tested by the Select Case below; if
        ' SupExtStrings.IsValid rejects it, no file is touched.
        Dim pnt As String = AcdApp.PmtGetKeyWord("DS> Set Paths to ", "Absolute Relative", "Relative", False)
        If Not SupExtStrings.IsValid(pnt) Then Exit Sub
        Call ProgressInit(ActEdt, "Processing: ", DialogOpenFile.FileNames.Length)

        For Each DwgFil In DialogOpenFile.FileNames
            Try
                ' Reset for each file so that a drawing is saved only when one of its own xref
                ' paths changed.
                ModFlg = False
                ' Database(False, True) creates an empty database with no document, which
                ' ReadDwgFile then fills while other processes keep read and write access to the
                ' file.
                MyDbs = New Database(False, True)
                MyDbs.ReadDwgFile(DwgFil, FileShare.ReadWrite, False, Nothing)
                MyTrx = MyDbs.TransactionManager.StartTransaction
                Using (MyTrx)
                    MyTbl = MyDbs.BlockTableId.GetObject(OpenMode.ForRead)
                    Dim AryLay As New List(Of ObjectId)
                    ' Every block table record is opened for write, but only records that come
                    ' from an external reference are changed.
                    For Each MyOid As ObjectId In MyTbl
                        MyXrf = MyTrx.GetObject(MyOid, OpenMode.ForWrite)
                        If MyXrf.IsFromExternalReference Then
                            Select Case pnt
                                Case "Absolute"
                                    ' Only paths that are currently relative are rewritten, each
                                    ' resolved against the host drawing's own path DwgFil.
                                    If (IsRelativeName(MyXrf.PathName)) Then
                                        MyXrf.PathName = GetRelativeRev(DwgFil, MyXrf.PathName)
                                        ModFlg = True
                                    End If
                                Case "Relative"
                                    ' Only absolute paths are rewritten, made relative to the host
                                    ' drawing DwgFil; paths that are already relative are left
                                    ' alone.
                                    If (Not IsRelativeName(MyXrf.PathName)) Then
                                        MyXrf.PathName = GetRelativePath(DwgFil, MyXrf.PathName)
                                        ModFlg = True
                                    End If
                            End Select
                        End If
                    Next
                    If ModFlg Then
                        ' The commit must come before SaveAs so the new path names are written.
                        ' When ModFlg stays False, the transaction is disposed without a commit
                        ' and the file is neither backed up nor rewritten.
                        MyTrx.Commit()
                        'CONSIDER BACKUP
                        BakFil = Path.GetDirectoryName(DwgFil) & "/" & Path.GetFileNameWithoutExtension(DwgFil) & ".bak"
                        Call File.Delete(BakFil)
                        Call File.Copy(DwgFil, BakFil)
                        'SAVE AND REPLACE
                        MyDbs.RetainOriginalThumbnailBitmap = True
                        TmpFil = Path.GetDirectoryName(DwgFil) & "/" & Path.GetFileNameWithoutExtension(DwgFil) & ".tmp"
                        ' CloseInput(True) reads the rest of the file into memory and releases it,
                        ' which lets the original be deleted after the save. Writing to .tmp first
                        ' keeps the original untouched if SaveAs throws.
                        MyDbs.CloseInput(True)
                        MyDbs.SaveAs(TmpFil, DwgVersion.Newest)
                        Call File.Delete(DwgFil)
                        Call File.Move(TmpFil, DwgFil)
                    End If
                End Using
            Catch exp As Exception
                ' Only the file name is reported; the loop then carries on with the next file.
                Call EchoString(ActEdt, "DS> Error Processing: [" & DwgFil & "]", True)
            Finally
                ' Setting the variable to Nothing prevents the next iteration's Finally from
                ' disposing this database again if the next New Database call throws.
                If MyDbs IsNot Nothing Then MyDbs.Dispose()
                MyDbs = Nothing
            End Try
            Call ProgressBump(ActEdt)
        Next

        Call ProgressStop(ActEdt)

    End Sub

    ''' <summary>
    ''' Gathers upper-cased names of dependent layers that contain "|" and reads any stored list
    ''' from the Xrecord under DicKey. It then offers Compare and Remove, but only when a stored
    ''' list was read, plus Save and eXit.
    ''' </summary>
    Public Sub LayerCompare()

        Call SetCommandHelp(ActEdt, "")

        Dim MyRet As PromptResult
        Dim OptLst As PromptKeywordOptions
        Dim nlist As New List(Of String)
        Dim xlist As New List(Of String)
        Dim DicKey As String
        Dim LayNam As String
        Dim jStr As String
        Dim MyNow As Date
        Dim XreLay As Xrecord
        Dim ResBuf As ResultBuffer
        Dim ResVal As TypedValue

        'SETTINGS
        DicKey = "DSXREFLAY10"
        Using MyTrx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LayTbl As LayerTable = ActDbs.LayerTableId.GetObject(OpenMode.ForRead)
            For Each LayId As ObjectId In LayTbl
                Dim LayTblRec As LayerTableRecord = LayId.GetObject(OpenMode.ForRead)
                If LayTblRec.IsDependent Then
                    LayNam = LayTblRec.Name.ToUpper
                    ' Both lists are upper-cased, so "Base|Walls" and "BASE|WALLS" count as the
                    ' same layer when compared.
                    If LayNam.Contains("|") Then nlist.Add(LayNam)
                End If
            Next
            'RETRIEVE PREVIOUS LIST 
            Dim NobDic As DBDictionary = ActDbs.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
            If (NobDic.Contains(DicKey)) Then
                MyNow = Now
                Call EchoString(ActEdt, "DS> Previous List Found, Retrieving ... ", False) : DoEvents()
                XreLay = NobDic.GetAt(DicKey).GetObject(OpenMode.ForRead)
                ResBuf = XreLay.Data
                For Each ResVal In ResBuf
                    ' Only group code 300 entries are read back, matching the code the Save branch
                    ' writes.
                    If ResVal.TypeCode = 300 Then
                        xlist.Add(ResVal.Value.ToString.ToUpper)
                    End If
                Next
                ' Reports how many seconds the retrieval took.
                Call EchoString(ActEdt, "DS> DS> Previous List Found, Retrieving ... " & Now.Subtract(MyNow).TotalSeconds.ToString("0.0000 Seconds"), True) : DoEvents()
            End If
            MyTrx.Commit()
        End Using

        'SCROLL THROUGH CURRENT LAYER NAMES
        If nlist.Count > 0 Then
            OptLst = New PromptKeywordOptions(vbCrLf & "DS> Option:")
            ' With no stored record, or one with no 300 entries, only Save and eXit are offered.
            If xlist.Count > 0 Then
                OptLst.Keywords.Add("Compare")
                OptLst.Keywords.Add("Remove")
            End If
            OptLst.Keywords.Add("Save")
            OptLst.Keywords.Add("eXit")
            OptLst.Keywords.Default = "eXit"
            MyRet = ActEdt.GetKeywords(OptLst)
            ' Pressing Enter picks the default eXit, which no Case handles, so the command ends
            ' without changes.
            If MyRet.Status = PromptStatus.OK Or MyRet.Status = PromptStatus.Keyword Then
                Select Case MyRet.StringResult
                    Case "Compare"
                        Dim dgv As New DataGridView
                        Using (dgv)
                            dgv.AllowUserToAddRows = False
                            dgv.RowHeadersVisible = False
                            dgv.Columns.Add("COL001", "Group")
                            dgv.Columns.Add("COL002", "Layer")
                            For Each vStr As String In nlist
                                ' For example, current {A|1, A|2} against stored {A|1, B|3} gives
                                ' one row "Added A|2" and one row "Removed B|3".
                                If Not xlist.Contains(vStr) Then
                                    dgv.Rows.Add("Added", vStr)
                                End If
                            Next
                            For Each vStr As String In xlist
                                If Not nlist.Contains(vStr) Then
                                    dgv.Rows.Add("Removed", vStr)
                                End If
                            Next
                            Call SupExtDataGrid.PromptOutput(dgv)
                        End Using
                    Case "Remove"
                        Using MyTrx As Transaction = ActDbs.TransactionManager.StartTransaction
                            Dim nobDic As DBDictionary = ActDbs.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
                            If (nobDic.Contains(DicKey)) Then
                                XreLay = nobDic.GetAt(DicKey).GetObject(OpenMode.ForWrite)
                                ' Erases the stored Xrecord; when the key is missing, the
                                ' transaction commits with nothing changed.
                                XreLay.Erase()
                            End If
                            MyTrx.Commit()
                        End Using
                    Case "Save"
                        Using MyTrx As Transaction = ActDbs.TransactionManager.StartTransaction
                            Dim nobDic As DBDictionary = ActDbs.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
                            ResBuf = New ResultBuffer
                            Using ResBuf
                                For Each vStr As String In nlist
                                    ResBuf.Add(New TypedValue(300, vStr))
                                Next
                                ' The whole current list replaces the stored one. An existing
                                ' record gets new data; otherwise a new Xrecord is added under
                                ' DicKey and registered with the transaction.
                                If nobDic.Contains(DicKey) Then
                                    XreLay = nobDic.GetAt(DicKey).GetObject(OpenMode.ForWrite)
                                    XreLay.Data = ResBuf
                                Else
                                    XreLay = New Xrecord
                                    XreLay.Data = ResBuf
                                    nobDic.SetAt(DicKey, XreLay)
                                    MyTrx.AddNewlyCreatedDBObject(XreLay, True)
                                End If
                                XreLay.Dispose()
                            End Using
                            MyTrx.Commit()
                        End Using
                End Select
            End If
        Else
            Call EchoString(ActEdt, "DS> No Xref Layers Found !", True)
        End If

    End Sub

    '''<summary>
    '''Purge Unused Xrefs
    '''</summary>
    Public Sub PurgeUnused()

        Call SetCommandHelp(ActEdt, "")

        Dim MyLst As New List(Of ObjectId)
        ' Group code 0 filters by entity type, so the selection asks for every INSERT.
        Dim nTyp(0) As Int16
        Dim xVal(0) As String
        Dim nSet As List(Of Long)
        nTyp(0) = 0 : xVal(0) = "INSERT"
        nSet = AcdApp.GetSelectSetX(nTyp, xVal, "", Nothing)

        Dim MyDbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using MyTrx As Transaction = MyDbs.TransactionManager.StartTransaction
            Dim MyTbl As BlockTable = MyDbs.BlockTableId.GetObject(OpenMode.ForRead)
            ' If there are no inserts, the list stays empty and every xref definition without an
            ' insert nested in another block is detached.
            If (nSet.Count > 0) Then
                For Each MyHnd As Long In nSet
                    ' Each handle is turned back into an ObjectId, then into the definition it
                    ' inserts; each xref definition is recorded once in MyLst.
                    Dim MyBid As ObjectId = MyDbs.GetObjectId(False, New Handle(MyHnd), 0)
                    Dim MyBrf As BlockReference = MyBid.GetObject(OpenMode.ForRead)
                    Dim MyBtr As BlockTableRecord = MyBrf.BlockTableRecord.GetObject(OpenMode.ForRead)
                    If MyBtr.IsFromExternalReference Then
                        If Not MyLst.Contains(MyBtr.ObjectId) Then MyLst.Add(MyBtr.ObjectId)
                    End If
                Next
            End If
            For Each MyOid As ObjectId In MyTbl
                Dim MyXrf As BlockTableRecord = MyOid.GetObject(OpenMode.ForRead)
                Try
                    ' A definition is detached only if it is an xref, none of the selected inserts
                    ' use it, and GetBlockReferenceIds(True, False) finds no direct references. An
                    ' xref with one insert in model space is kept; one with none is detached.
                    If (MyXrf.IsFromExternalReference AndAlso Not MyLst.Contains(MyXrf.ObjectId) AndAlso MyXrf.GetBlockReferenceIds(True, False).Count = 0) Then
                        Call EchoString(ActEdt, "DS> Xref [" & MyXrf.Name & "] Unreferenced ... Detaching", True)
                        MyDbs.DetachXref(MyXrf.ObjectId)
                    End If
                Finally
                    If MyXrf IsNot Nothing Then
                        CType(MyXrf, IDisposable).Dispose()
                    End If
                End Try
            Next
            ' The commit makes the detachments permanent; without it they would be rolled back
            ' when the transaction is disposed.
            MyTrx.Commit()
        End Using

    End Sub

End Module
