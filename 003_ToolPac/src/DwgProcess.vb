' Batch-edits a list of drawing files from a form. For each path in the DwgLst grid it checks that
' the file can be processed, reads it into an in-memory Database, and runs each command named in
' CmdLst, in list order, inside one shared transaction. If any command flagged a change, it saves
' to a temporary file that then replaces the original. Results go back into the grid row as sizes
' and a status text, while report commands append to form-level collections such as BlocksCntDic,
' BlocksDatLst, TablesDatLst and the ExtractResults text. IsProc marks a run in progress, and
' PrcAct, checked between drawings and between commands, stops it.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class DwgProcess
    Inherits Form

    ''' <summary>
    ''' Walks every grid row once, top to bottom. For each drawing, WrtFlg starts False and any
    ''' command that changes the database sets it; only then are layers relocked, a backup made and
    ''' the file rewritten. A skipped drawing gets its status text without being opened. An
    ''' exception from any command aborts that drawing's transaction and is rethrown out of this
    ''' method, so the remaining rows are not processed and keep their old cells.
    ''' </summary>
    Private Sub DoProcess()

        ' Needs at least one drawing row and at least one command; otherwise only the message box
        ' at the end runs and nothing is opened or changed.
        If DwgLst.PrcLst.Rows.Count > 0 And CmdLst.Items.Count > 0 Then
            ' The command loop iterates this copy of the names while it changes CmdLst's text and
            ' selection to show which command is running.
            Dim FilCmd As List(Of String) = New List(Of String)
            For Each Cmd As String In CmdLst.Items
                FilCmd.Add(Cmd)
            Next

            ' FilSiz1 holds the size in bytes before processing and FilSiz2 the size afterwards;
            ' FilSiz2 only differs when the file was rewritten. Both are shown in the grid in
            ' whole KB.
            Dim FilSiz1 As Long
            Dim FilSiz2 As Long
            ' An empty FilRes after the checks is the only condition for opening the drawing. Both
            ' the skip checks and the final outcome write their status text into this same
            ' variable, which ends up in column 3 of the row.
            Dim FilRes As String
            Dim FilDat As DateTime
            Dim col As Integer
            Dim dbTrn As Transaction
            Dim BlkTbl As BlockTable
            Dim LayTbl As LayerTable
            Dim LinTbl As LinetypeTable
            Dim ffCmd As String
            Dim bltObjId As ObjectId
            Dim bltRcd As BlockTableRecord
            Dim objId As ObjectId
            Dim ent As Entity
            Dim blkRcd As BlockTableRecord
            Dim blkRef As BlockReference
            Dim AttStr As String
            Dim attCol As AttributeCollection
            Dim attId As ObjectId
            Dim attRef As AttributeReference
            Dim BlkLst As List(Of String)
            Dim CurObjIdCol As ObjectIdCollection
            Dim objdat As ObjectId
            Dim attent As BlockTableRecord
            Dim Objp As ObjectId
            Dim Entp As BlockTableRecord
            Dim DocIns As DatabaseSummaryInfoBuilder
            Dim MspcDpt As Boolean
            Dim objtx As ObjectId
            Dim enttx As BlockTableRecord
            Dim objEx As ObjectId
            Dim entEx As Entity
            Dim MlnTxt As MText
            Dim dnm As String
            Dim AttRef1 As AttributeReference
            Dim jbr As Leader
            Dim LdrTxt As MText
            Dim errfet As Exception
            Dim entT As DBText
            Dim CustInfo As IDictionary
            Dim acDic As DictionaryEntry
            Dim sKey As String
            Dim sUse As String
            Dim iCt As Integer
            Dim errfe3 As Exception
            Dim DocIns1 As DatabaseSummaryInfoBuilder
            Dim CustInf1 As IDictionary
            Dim PrpSetStr As String
            Dim red As Boolean
            Dim DocDic As DBDictionary
            Dim Objd As DictionaryEntry
            Dim CantPur As Boolean
            Dim FndStr As String
            Dim RptStr As String
            Dim Btr As BlockTable
            Dim btrObjId As ObjectId
            Dim btrRcd As BlockTableRecord
            Dim ban As ObjectId
            Dim boo As BlockTableRecord
            Dim myOrderTab As DrawOrderTable
            Dim sourceCollection As Autodesk.AutoCAD.LayerManager.LayerFilterCollection
            Dim filterTree As Autodesk.AutoCAD.LayerManager.LayerFilterTree
            Dim aaf As Autodesk.AutoCAD.LayerManager.LayerFilter
            Dim trfi As Integer
            Dim StaDic As DBDictionary
            Dim lsm As LayerStateManager
            Dim gcr1 As DictionaryEntry
            Dim rgt As RegAppTable
            Dim xda As ResultBuffer
            Dim lyn As LayerTable
            Dim lee As ObjectId
            Dim lyr As LayerTableRecord
            Dim lid As ObjectId
            Dim ent3 As BlockTableRecord
            Dim ObjId1 As ObjectId
            Dim lay As LayerTableRecord
            Dim entSam As Entity
            Dim entX As MText
            Dim PurCrv As Curve
            Dim TstErr1 As Exception
            Dim GblLst As DBDictionary
            Dim Gcr As DictionaryEntry
            Dim TstGrp As Group
            Dim CurPlt As PlotSettings
            Dim OblCol As ObjectIdCollection
            Dim acRegAppTbl As RegAppTable
            Dim acRegAppTblRec As RegAppTableRecord
            Dim ocm As ObjectContextManager
            Dim occ As ObjectContextCollection
            Dim occScl As ObjectContext
            Dim acBlkTbl As BlockTable
            Dim acBlkTblId As ObjectId
            Dim acBlkTblRcd As BlockTableRecord
            Dim DimStyTab As DimStyleTable
            Dim dimSty As ObjectId
            Dim dimTabRcd As DimStyleTableRecord
            Dim LinTab As LinetypeTable
            Dim linId As ObjectId
            Dim linTabRec As LinetypeTableRecord
            Dim TxtStyTab As TextStyleTable
            Dim txtSId As ObjectId
            Dim txtSTabRc As TextStyleTableRecord
            Dim UsTTab As UcsTable
            Dim ucsId As ObjectId
            Dim UtsTRec As UcsTableRecord
            Dim ViwTab As ViewTable
            Dim ViwId As ObjectId
            Dim viwTabRcd As ViewTableRecord
            ' PurEnd and PurAny control the repeated purge passes: PurAny counts passes, and
            ' PurEnd stops the loop when nothing more is purgeable or the pass limit is reached.
            Dim PurEnd As Boolean
            Dim PurAny As Integer
            Dim Obj_Del As ObjectIdCollection
            Dim ObjDl As ObjectId
            Dim acDbObj As DBObject
            Dim err As Exception
            Dim Objp3 As ObjectId
            Dim Layr4 As LayerTableRecord
            Dim TstErr As Exception
            Dim NusGrp As DBDictionary
            Dim LyrTbl As LayerTable
            Dim LyrTbRc As LayerTableRecord
            Dim acBlkTbl2 As BlockTable
            Dim acObjIdLay As ObjectId
            Dim acBlkTblR As BlockTableRecord
            Dim VtpLay As Layout
            Dim LinTbl1 As LinetypeTable
            Dim VtpLty1 As LinetypeTableRecord
            Dim SelTxtTabR As TextStyleTableRecord
            Dim PTo As String
            Dim PFr As String
            Dim TxFr As String
            Dim PPo As String
            Dim PRp As String
            Dim TxtSty1 As TextStyleTable
            Dim txtStaId1 As ObjectId
            Dim SelTxtTabR2 As TextStyleTableRecord
            Dim lyrTblRecord As LayerTableRecord
            Dim acReplc As RepRec
            Dim Fnds As String()
            Dim Splt As String()
            Dim Itm As String
            Dim FndDat As String
            Dim Btr1 As BlockTableRecord
            Dim acObjIdG As ObjectId
            Dim acBlkTbr As Entity
            Dim acRep As RepRec
            Dim acRep1 As RepRec
            ' BlkNmRpl gates attribute replacement for one block reference in the Replace command.
            ' It stays True only while every BlockName item of the attribute rules matches the
            ' reference's definition name.
            Dim BlkNmRpl As Boolean
            Dim RepLst As List(Of RepRec)
            Dim Pnt21 As Point2d
            Dim Dat1 As System.Array
            Dim pt31 As Point3d
            Dim arr1 As Array
            ' LyrExcLst collects the upper-cased names of linetypes already in the drawing during
            ' the States command, so a layer state import loads each missing linetype at most
            ' once.
            Dim LyrExcLst As List(Of String)
            Dim LyrObjId As ObjectId
            Dim Lst1 As LinetypeTableRecord
            Dim FndDat2 As String
            Dim SndDat1 As String
            Dim Fnds1 As String()
            Dim DocDic1 As DBDictionary
            Dim err1 As DBDictionaryEntry
            Dim errfe1 As Exception
            ' lyPrv and lyCur hold the previous and current trimmed line while a layer state file
            ' is pre-scanned; what a line is taken to mean depends on the line before it.
            Dim lyCur As String
            Dim lyPrv As String
            Dim errfe2 As Exception
            Dim errfe As Exception
            Dim TmpVar As String
            Dim DocIns2 As DatabaseSummaryInfoBuilder
            Dim LayNam As String
            Dim acLay1 As Layout
            Dim ThwSam As String
            Dim lyd As LayerTableRecord

            ' The include and exclude pattern lists for the named-object dictionary purge are
            ' rebuilt only when both PurDic and PurSpc are checked, which is also the only case
            ' that reads them. Each text is upper-cased and split on commas without trimming, so
            ' "*TEMP*,^ACAD" gives "*TEMP*" and "^ACAD", while "A, B" gives "A" and " B" with a
            ' leading space. An empty box clears the list.
            If PurDic.Checked = True AndAlso PurSpc.Checked = True Then
                If PurInc.Text.Length = 0 Then
                    IncLst.Clear()
                Else
                    IncLst = New List(Of String)(PurInc.Text.ToUpper.Split(","))
                End If
                If PurExc.Text.Length = 0 Then
                    ExcLst.Clear()
                Else
                    ExcLst = New List(Of String)(PurExc.Text.ToUpper.Split(","))
                End If
            End If

            ' IsProc stays True for the whole run. It is set back to False after the loop, in the
            ' Catch before rethrowing, or in Finally once PrcAct has gone False.
            IsProc = True

            ' FilCtr counts drawings from 1 as they are reached, skipped ones included, and FilTot
            ' holds the row count as it was at the start.
            FilCtr = 0
            FilTot = DwgLst.PrcLst.Rows.Count
            For col = 0 To DwgLst.PrcLst.Rows.Count - 1
                FilCtr += 1
                FilRes = ""
                ' PrcAct is read before each drawing. When it is False the method returns at once,
                ' so the remaining rows keep their old cells and the column resize and final
                ' progress update after the loop do not run.
                If PrcAct = False Then Exit Sub
                ' The current row is selected and scrolled to the top of the visible area so the
                ' grid shows which drawing is being handled, and DoEvents is called before any
                ' file work starts.
                DwgLst.PrcLst.Rows(col).Selected = True
                DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = col
                DoEvents()
                ' Column 0 of each row is taken as the drawing's full path; every check and file
                ' operation below uses this value.
                DwgFil = CStr(DwgLst.PrcLst.Rows(col).Cells(0).Value)
                ' The checks run in order and the first failure sets FilRes; any non-empty FilRes
                ' skips the drawing. The lock file path is the drawing path with its extension
                ' changed to .dwl.
                If Not System.IO.File.Exists(DwgFil) Then
                    FilRes = "Skipped, Drawing File Missing!"
                ElseIf System.IO.File.Exists(System.IO.Path.ChangeExtension(DwgFil, ".dwl")) Then
                    FilRes = "Skipped, Drawing Lock Found!"
                ElseIf (System.IO.File.GetAttributes(DwgFil) And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                    FilRes = "Skipped, Drawing is Read Only!"
                ElseIf SupExtEditor.DwgVersInt(DwgFil) > SupExtEditor.DwgVersMax() Then
                    FilRes = "Skipped, Drawing Version Higher!"
                End If
                ' The size is read whenever the file exists. A drawing skipped for a lock, the
                ' read-only flag or its version still reports its real size, and a missing file
                ' reports 0KB in both columns.
                FilSiz1 = 0
                If System.IO.File.Exists(DwgFil) Then FilSiz1 = FileLen(DwgFil)
                FilSiz2 = FilSiz1
                If FilRes.Length = 0 Then
                    ' WrtFlg is local to this drawing and shared by every command run on it; a
                    ' single True from any command causes the relock, backup and save after the
                    ' command loop.
                    Dim WrtFlg As Boolean = False
                    ' The log sits beside the drawing with the same name, so C:\Jobs\A101.dwg logs
                    ' to C:\Jobs\A101.log. Every log call below appends one timestamped line, and
                    ' only when CreLog is checked.
                    Dim LogFil As String = System.IO.Path.ChangeExtension(CStr(DwgFil), ".log")
                    ' The original write time is captured before anything touches the file, so
                    ' PreDat can restore it after the rewrite.
                    FilDat = System.IO.Directory.GetLastWriteTime(DwgFil)
                    ' Creates a database with no default contents and no associated document, then
                    ' fills it from the file, so the drawing is edited without being opened in the
                    ' editor.
                    Dim DrwDtb As New Database(False, True)

                    ' Reads the drawing with FileShare.ReadWrite, code page conversion off and no
                    ' password.
                    DrwDtb.ReadDwgFile(DwgFil, IO.FileShare.ReadWrite, False, vbNullString)
                    ' Every command below runs inside this one transaction. Objects opened with
                    ' dbTrn.GetObject belong to it, and so do those opened with
                    ' ObjectId.GetObject, which uses the database's top transaction.
                    dbTrn = DrwDtb.TransactionManager.StartTransaction()

                    Try
                        ' The block, layer and linetype tables are opened for read once and reused
                        ' by several commands; a command that needs to add to one of them calls
                        ' UpgradeOpen first.
                        BlkTbl = DrwDtb.BlockTableId.GetObject(OpenMode.ForRead)
                        LayTbl = DrwDtb.LayerTableId.GetObject(OpenMode.ForRead)
                        LinTbl = DrwDtb.LinetypeTableId.GetObject(OpenMode.ForRead)

                        ' Cleared for each drawing; only Replace fills it.
                        LayerRelock.Clear()
                        ' Commands run in the order they appear in CmdLst, and the same sequence
                        ' is applied to each drawing, so each command sees the results of the ones
                        ' before it; a block renamed by Rename, for example, is reported under its
                        ' new name by a later Tables.
                        For Each ffCmd In FilCmd
                            ' Showing the command in CmdLst lets the user follow progress. The
                            ' PrcAct check sits inside Try, so returning here passes through
                            ' Finally, which disposes the uncommitted transaction and leaves this
                            ' drawing unchanged on disk.
                            CmdLst.Text = ffCmd
                            If PrcAct = False Then Exit Sub
                            CmdLst.SelectedIndex = CmdLst.Items.IndexOf(ffCmd)
                            Select Case ffCmd
                                ' Blocks counts every BlockReference found in every block table
                                ' record, including model space, paper spaces and nested
                                ' definitions, keyed by upper-cased name in BlocksCntDic. The
                                ' dictionary is not cleared here, so counts add up across all
                                ' drawings of the run.
                                Case "Blocks"
                                    For Each bltObjId In BlkTbl
                                        bltRcd = dbTrn.GetObject(bltObjId, OpenMode.ForWrite)
                                        For Each objId In bltRcd
                                            ent = dbTrn.GetObject(objId, OpenMode.ForRead)
                                            If TypeOf (ent) Is BlockReference Then
                                                blkRef = ent
                                                If Not BlocksCntDic.ContainsKey(blkRef.Name.ToUpper) Then
                                                    BlocksCntDic.Add(blkRef.Name.ToUpper, 1)
                                                Else
                                                    BlocksCntDic(blkRef.Name.ToUpper) += 1
                                                End If
                                                blkRcd = dbTrn.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
                                                ' A reference with attributes adds one line to
                                                ' BlocksDatLst: the definition name, then each
                                                ' attribute as TAG§value, joined by ¦. A TITLE
                                                ' insert with DWGNO A1 and REV B gives
                                                ' "TITLE¦DWGNO§A1¦REV§B". The separator is added
                                                ' only once SupExtStrings.IsValid accepts the text
                                                ' built so far; tags are upper-cased but values are
                                                ' kept as they are.
                                                If blkRef.AttributeCollection.Count > 0 Then
                                                    AttStr = ""
                                                    attCol = blkRef.AttributeCollection
                                                    For Each attId In attCol
                                                        attRef = attId.GetObject(OpenMode.ForWrite)
                                                        AttStr &= IIf(SupExtStrings.IsValid(AttStr), "¦", "") & attRef.Tag.ToUpper & "§" & attRef.TextString
                                                    Next
                                                    BlocksDatLst.Add(blkRcd.Name.ToUpper & "¦" & AttStr)
                                                End If
                                            End If
                                        Next
                                    Next
                                Case "Delete"
                                    ' DelBlkFld holds one block name per line; the text is
                                    ' upper-cased and split on line breaks, and names are
                                    ' then compared as whole strings.
                                    BlkLst = New List(Of String)(DelBlkFld.Text.ToUpper.Split(New String() {vbCrLf, vbCr, vbLf}, StringSplitOptions.None))
                                    ' Each reference whose upper-cased name is in BlkLst is erased
                                    ' when DelBlkTog is checked. With it unchecked no reference is
                                    ' erased, but the definition step below can still run.
                                    For Each bltObjId In BlkTbl
                                        bltRcd = dbTrn.GetObject(bltObjId, OpenMode.ForWrite)
                                        For Each objId In bltRcd
                                            ent = dbTrn.GetObject(objId, OpenMode.ForRead)
                                            If TypeOf (ent) Is BlockReference Then
                                                If DelBlkTog.Checked = True Then
                                                    blkRef = ent
                                                    If BlkLst.Contains(blkRef.Name.ToUpper) Then
                                                        blkRef.UpgradeOpen()
                                                        blkRef.Erase()
                                                        WrtFlg = True
                                                    End If
                                                End If
                                            End If
                                        Next
                                    Next
                                    ' WrtFlg is shared by every command on this drawing, so this
                                    ' definition step also runs when an earlier command set it.
                                    ' Split always returns at least one element, so BlkLst.Count
                                    ' is at least 1, and an empty field yields one empty name.
                                    If WrtFlg = True And BlkLst.Count > 0 Then
                                        CurObjIdCol = New ObjectIdCollection
                                        ' Every definition whose name is listed is collected.
                                        ' Database.Purge then removes from the collection each id
                                        ' that is still referenced, so only definitions with no
                                        ' remaining inserts are left to be erased; a definition
                                        ' still inserted elsewhere, for example inside another
                                        ' block, survives.
                                        For Each objdat In BlkTbl
                                            attent = objdat.GetObject(OpenMode.ForRead)
                                            If BlkLst.Contains(attent.Name.ToUpper) Then CurObjIdCol.Add(objdat)
                                        Next
                                        DrwDtb.Purge(CurObjIdCol)
                                        If CurObjIdCol.Count > 0 Then
                                            For Each Objp In CurObjIdCol
                                                Entp = Objp.GetObject(OpenMode.ForWrite)
                                                ' The log line is written before the erase, so it
                                                ' appears even if the erase then fails. A failing
                                                ' erase is ignored and that definition stays in the
                                                ' drawing.
                                                If CreLog.Checked = True Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Block inserts and definition {1} removed." & vbNewLine, Now.ToString, Entp.Name), True)
                                                Try
                                                    Entp.Erase()
                                                Catch ex As Exception
                                                End Try
                                            Next
                                        End If
                                    End If
                                Case "Extract"
                                    ' Each drawing's section of ExtractResults starts with its
                                    ' path between two rules of 60 dashes, so the output of
                                    ' several drawings can be told apart.
                                    ExtractResults.Text &= StrDup(60, "-") & vbNewLine
                                    ExtractResults.Text &= DwgFil & vbNewLine
                                    ExtractResults.Text &= StrDup(60, "-") & vbNewLine
                                    ' Layout blocks, whose names start with *MODEL or *PAPER
                                    ' (which also covers numbered paper spaces such as
                                    ' *Paper_Space0), have their entities read. Names starting *D
                                    ' are scanned only for MText, and only when ExtDim is checked.
                                    ' Every other definition is ignored.
                                    For Each objtx In BlkTbl
                                        enttx = dbTrn.GetObject(objtx, OpenMode.ForWrite)
                                        MspcDpt = False
                                        If enttx.Name.ToUpper.StartsWith("*MODEL") = True Then
                                            MspcDpt = True
                                        ElseIf enttx.Name.ToUpper.StartsWith("*PAPER") = True Then
                                            MspcDpt = True
                                        ElseIf enttx.Name.ToUpper.StartsWith("*D") = True AndAlso ExtDim.Checked = True Then
                                            For Each objEx In enttx
                                                entEx = dbTrn.GetObject(objEx, OpenMode.ForRead)
                                                If entEx.GetType.Name = "MText" Then
                                                    MlnTxt = CType(entEx, MText)
                                                    dnm = MlnTxt.Contents
                                                    ' A leading \A1; is cut off before output. Mid from
                                                    ' position 5 keeps everything after the first four
                                                    ' characters, so "\A1;12.50" is written as "12.50";
                                                    ' other formatting codes stay in the text.
                                                    If dnm.StartsWith("\A1;") Then
                                                        dnm = Mid(dnm, 5, Len(dnm) - 4)
                                                    End If
                                                    ExtractResults.Text &= dnm & vbNewLine
                                                End If
                                            Next
                                        End If
                                        If MspcDpt = True Then
                                            For Each objEx In enttx
                                                entEx = dbTrn.GetObject(objEx, OpenMode.ForRead)
                                                ' Dispatch is on the exact runtime type name, so
                                                ' only the listed types are read and a subclass with
                                                ' any other name falls through unhandled.
                                                Select Case entEx.GetType.Name
                                                    Case "BlockReference"
                                                        blkRef = CType(entEx, BlockReference)
                                                        ' Only attribute values are written, one per line,
                                                        ' without their tags.
                                                        If ExtAtt.Checked = True Then
                                                            If blkRef.AttributeCollection.Count > 0 Then
                                                                attCol = blkRef.AttributeCollection
                                                                For Each attId In attCol
                                                                    AttRef1 = attId.GetObject(OpenMode.ForWrite)
                                                                    ExtractResults.Text &= AttRef1.TextString & vbNewLine
                                                                Next
                                                            End If
                                                        End If
                                                    Case "Leader"
                                                        If ExtLea.Checked = True Then
                                                            ' Any failure while opening the annotation or
                                                            ' treating it as MText, for example a leader with no
                                                            ' annotation, is ignored, and that leader adds
                                                            ' nothing.
                                                            Try
                                                                jbr = CType(entEx, Leader)
                                                                LdrTxt = dbTrn.GetObject(jbr.Annotation, OpenMode.ForRead)
                                                                ExtractResults.Text &= LdrTxt.Text & vbNewLine
                                                            Catch errfet
                                                            End Try
                                                        End If
                                                    Case "MLeader"
                                                        If ExtLea.Checked = True Then
                                                            Dim MLea As MLeader
                                                            MLea = CType(entEx, MLeader)
                                                            ' Only MLeaders with MText content are read; other
                                                            ' content adds nothing, and a Nothing MText is
                                                            ' skipped.
                                                            If MLea.ContentType = ContentType.MTextContent Then
                                                                Dim mtx As MText = MLea.MText
                                                                If Not mtx Is Nothing Then ExtractResults.Text &= mtx.Text & vbNewLine
                                                            End If
                                                        End If
                                                    Case "MText"
                                                        If ExtMtx.Checked = True Then
                                                            Dim mtx As MText = CType(entEx, MText)
                                                            ExtractResults.Text &= mtx.Text & vbNewLine
                                                        End If
                                                    Case "Table"
                                                        If ExtTbl.Checked = True Then
                                                            Dim tbl As Table = CType(entEx, Table)
                                                            Dim rwc As Int64
                                                            ' A table writes one line per row, with its cells
                                                            ' joined by tabs in column order and MText
                                                            ' formatting removed, so a table of 2 rows and 3
                                                            ' columns yields two lines of three tab-separated
                                                            ' values.
                                                            For rwc = 0 To tbl.Rows.Count - 1
                                                                Dim tblRowDat As String = ""
                                                                Dim clmCt As Int64
                                                                For clmCt = 0 To tbl.Columns.Count - 1
                                                                    tblRowDat &= IIf(SupExtStrings.IsValid(tblRowDat), vbTab, "") & tbl.Cells(rwc, clmCt).GetTextString(FormatOption.IgnoreMtextFormat)
                                                                Next
                                                                ExtractResults.Text &= tblRowDat & vbNewLine
                                                            Next
                                                        End If
                                                    Case "DBText"
                                                        If ExtTxt.Checked = True Then
                                                            entT = CType(entEx, DBText)
                                                            dnm = entT.TextString
                                                            ExtractResults.Text &= dnm & vbNewLine
                                                        End If
                                                End Select
                                            Next
                                        End If
                                    Next
                                    ' Summary information is appended after all entities, and each
                                    ' checked field adds one line even when it is empty. Custom
                                    ' properties are always appended as Key=Value lines, whatever
                                    ' the checkboxes say, so a property Project with value 42
                                    ' writes "Project=42".
                                    DocIns = New DatabaseSummaryInfoBuilder(DrwDtb.SummaryInfo)
                                    If ExtTit.Checked = True Then ExtractResults.Text &= DocIns.Title & vbNewLine
                                    If ExtSub.Checked = True Then ExtractResults.Text &= DocIns.Subject & vbNewLine
                                    If ExtAut.Checked = True Then ExtractResults.Text &= DocIns.Author & vbNewLine
                                    If ExtKey.Checked = True Then ExtractResults.Text &= DocIns.Keywords & vbNewLine
                                    If ExtCom.Checked = True Then ExtractResults.Text &= DocIns.Comments & vbNewLine
                                    If ExtLsb.Checked = True Then ExtractResults.Text &= DocIns.LastSavedBy & vbNewLine
                                    If ExtRev.Checked = True Then ExtractResults.Text &= DocIns.RevisionNumber & vbNewLine
                                    CustInfo = DocIns.CustomPropertyTable
                                    For Each acDic In CustInfo
                                        sUse = acDic.Key & "=" & acDic.Value
                                        ExtractResults.Text &= sUse & vbNewLine
                                    Next
                                ' Each LayerPrcGrd row describes one layer: column 0 names it, and
                                ' columns 1 to 10 give a new name, On, Frozen, Locked, colour,
                                ' linetype, lineweight, plot style, Plot and description. An empty
                                ' cell leaves that property as it is, and a row naming a layer not
                                ' in the drawing is skipped without a message.
                                Case "Layer"
                                    For iCt = 0 To LayerPrcGrd.RowCount - 1
                                        Dim sLayNm As String = CStr(LayerPrcGrd.Item(0, iCt).Value)
                                        Dim sRenLay As String = CStr(LayerPrcGrd.Item(1, iCt).Value)
                                        Dim sOnLay As String = CStr(LayerPrcGrd.Item(2, iCt).Value)
                                        Dim sFrLay As String = CStr(LayerPrcGrd.Item(3, iCt).Value)
                                        Dim sLoLay As String = CStr(LayerPrcGrd.Item(4, iCt).Value)
                                        Dim sClLay As String = CStr(LayerPrcGrd.Item(5, iCt).Value)
                                        Dim sLtLay As String = CStr(LayerPrcGrd.Item(6, iCt).Value)
                                        Dim sLwLay As String = CStr(LayerPrcGrd.Item(7, iCt).Value)
                                        Dim sPsLay As String = CStr(LayerPrcGrd.Item(8, iCt).Value)
                                        Dim sPrLay As String = CStr(LayerPrcGrd.Item(9, iCt).Value)
                                        Dim sDcLay As String = CStr(LayerPrcGrd.Item(10, iCt).Value)
                                        If LayTbl.Has(sLayNm) Then
                                            Dim lyrTblRcd As LayerTableRecord = dbTrn.GetObject(LayTbl.Item(sLayNm), OpenMode.ForWrite)
                                            ' The rename happens only when the new name is free.
                                            ' Otherwise a failure is echoed, and the remaining
                                            ' settings still apply to the layer under its old
                                            ' name.
                                            If Not String.IsNullOrEmpty(sRenLay) Then
                                                If Not LayTbl.Has(sRenLay) Then
                                                    lyrTblRcd.Name = sRenLay
                                                Else
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "Layer Rename [" & sLayNm & "] to [" & sRenLay & "] Failed", True)
                                                End If
                                            End If
                                            ' The flag cells are compared exactly. On set to N
                                            ' turns the layer off, and any other non-empty value
                                            ' turns it on. Frozen and Locked become True only for
                                            ' Y, so a lower-case y thaws or unlocks. Plot, below,
                                            ' upper-cases its value first, and values other than Y
                                            ' or N leave it unchanged.
                                            If Not String.IsNullOrEmpty(sOnLay) Then lyrTblRcd.IsOff = IIf(sOnLay = "N", True, False)
                                            If Not String.IsNullOrEmpty(sFrLay) Then lyrTblRcd.IsFrozen = IIf(sFrLay = "Y", True, False)
                                            If Not String.IsNullOrEmpty(sLoLay) Then lyrTblRcd.IsLocked = IIf(sLoLay = "Y", True, False)
                                            If Not String.IsNullOrEmpty(sClLay) Then
                                                ' A colour with commas must have exactly three
                                                ' parts, read as red, green and blue bytes:
                                                ' "255,128,0" sets a true colour, while "255,128"
                                                ' changes nothing. A part above 255 or not numeric
                                                ' throws and ends the run through the rethrow. A
                                                ' plain number such as "1" is used as an index
                                                ' colour.
                                                If sClLay.Contains(",") Then
                                                    Dim ColLst As List(Of String) = New List(Of String)(sClLay.Split(","))
                                                    If ColLst.Count = 3 Then lyrTblRcd.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(ColLst(0)), CByte(ColLst(1)), CByte(ColLst(2)))
                                                ElseIf IsNumeric(sClLay) Then
                                                    lyrTblRcd.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CShort(sClLay))
                                                End If
                                            End If
                                            ' The linetype table is made writable first.
                                            ' CONTINUOUS, in any case, uses the database's own
                                            ' continuous linetype id, and another name already in
                                            ' the table is assigned directly. A missing name is
                                            ' loaded from ACAD.LIN and assigned only if the load
                                            ' added it; load failures are ignored and the layer
                                            ' keeps its linetype.
                                            If Not String.IsNullOrEmpty(sLtLay) Then
                                                If Not LinTbl.IsWriteEnabled Then LinTbl.UpgradeOpen()
                                                If LinTbl.Has(sLtLay) = True Then
                                                    If sLtLay.ToUpper = "CONTINUOUS" Then
                                                        lyrTblRcd.LinetypeObjectId = SymbolUtilityServices.GetLinetypeContinuousId(DrwDtb)
                                                    Else
                                                        lyrTblRcd.LinetypeObjectId = LinTbl(sLtLay)
                                                    End If
                                                Else
                                                    Try
                                                        DrwDtb.LoadLineTypeFile(sLtLay, "ACAD.LIN")
                                                        If LinTbl.Has(sLtLay) Then lyrTblRcd.LinetypeObjectId = LinTbl(sLtLay)
                                                    Catch errfe3
                                                    End Try
                                                End If
                                            End If
                                            If Not String.IsNullOrEmpty(sLwLay) Then
                                                ' The cell text is passed through
                                                ' SupGenWeights.WeightIndex, and its result is
                                                ' assigned as the layer's lineweight.
                                                lyrTblRcd.LineWeight = SupGenWeights.WeightIndex(sLwLay)
                                            End If
                                            If Not String.IsNullOrEmpty(sPsLay) Then lyrTblRcd.PlotStyleName = sPsLay
                                            If Not String.IsNullOrEmpty(sPrLay) Then
                                                If sPrLay.ToUpper = "Y" Then lyrTblRcd.IsPlottable = True
                                                If sPrLay.ToUpper = "N" Then lyrTblRcd.IsPlottable = False
                                            End If
                                            If Not String.IsNullOrEmpty(sDcLay) Then
                                                lyrTblRcd.Description = sDcLay
                                            End If
                                            ' WrtFlg is set for every row whose layer exists, even
                                            ' when all its other cells are empty.
                                            WrtFlg = True
                                        End If
                                    Next
                                ' Each checked summary field is replaced with PrpGetString applied
                                ' to its text box; unchecked fields keep the drawing's values.
                                Case "PropSet"
                                    DocIns1 = New DatabaseSummaryInfoBuilder(DrwDtb.SummaryInfo)
                                    If PrpTit.Checked = True Then DocIns1.Title = PrpGetString(PrpFL1.Text)
                                    If PrpSub.Checked = True Then DocIns1.Subject = PrpGetString(PrpFL2.Text)
                                    If PrpAut.Checked = True Then DocIns1.Author = PrpGetString(PrpFL3.Text)
                                    If PrpKey.Checked = True Then DocIns1.Keywords = PrpGetString(PrpFL4.Text)
                                    If PrpCom.Checked = True Then DocIns1.Comments = PrpGetString(PrpFL5.Text)
                                    If PrpHlb.Checked = True Then DocIns1.HyperlinkBase = PrpGetString(PrpFL6.Text)
                                    If PrpLsb.Checked = True Then DocIns1.LastSavedBy = PrpGetString(PrpFL7.Text)
                                    If PrpRev.Checked = True Then DocIns1.RevisionNumber = PrpGetString(PrpFL8.Text)
                                    ' The loop stops before the last grid row, so a grid of one
                                    ' row adds nothing. Keys match existing custom properties
                                    ' without regard to case, and the existing spelling is kept: a
                                    ' grid key PROJECT updates a property named Project rather
                                    ' than adding a second one.
                                    If PrpGrd.RowCount > 1 Then
                                        CustInf1 = DocIns1.CustomPropertyTable
                                        For iCt = 0 To PrpGrd.RowCount - 2
                                            red = False
                                            sKey = CStr(PrpGrd.Item(0, iCt).Value)
                                            PrpSetStr = CStr(PrpGrd.Item(1, iCt).Value)
                                            sUse = PrpGetString(PrpSetStr)
                                            For Each sKey2 As String In CustInf1.Keys
                                                If sKey2.ToUpper = sKey.ToUpper Then
                                                    sKey = sKey2
                                                    red = True
                                                    Exit For
                                                End If
                                            Next
                                            If red = True Then
                                                CustInf1.Item(sKey) = sUse
                                            Else
                                                CustInf1.Add(sKey, sUse)
                                            End If
                                        Next
                                    End If
                                    ' The edited builder is converted and assigned back, which is
                                    ' what stores the changes in the database. WrtFlg is set even
                                    ' when no box is checked.
                                    DrwDtb.SummaryInfo = DocIns1.ToDatabaseSummaryInfo
                                    WrtFlg = True
                                Case "Purge"
                                    ' Every entry of the named objects dictionary is tested. With
                                    ' PurAll, all are marked. With PurSpc, a key is marked by the
                                    ' first matching include pattern and then unmarked by the
                                    ' first matching exclude pattern, so exclusion wins. A pattern
                                    ' written as *TEXT* is a plain substring test on the
                                    ' upper-cased key; any other pattern is a regular expression
                                    ' matched against it.
                                    If PurDic.Checked = True Then
                                        DocDic = dbTrn.GetObject(DrwDtb.NamedObjectsDictionaryId, OpenMode.ForWrite)
                                        '               Objd is incorporated in For Each to deal with the fact the built in dictionaries change in the collection
                                        Dim PurKey As New List(Of String)
                                        For Each Objd In DocDic
                                            CantPur = False
                                            If PurAll.Checked = True Then
                                                CantPur = True
                                            ElseIf PurSpc.Checked = True Then
                                                For Each FndStr In IncLst
                                                    ' Math.Max keeps a lone * valid: its length of 1
                                                    ' gives 1 - 2 = -1, which is raised to 0, so the
                                                    ' pattern becomes empty and Contains matches every
                                                    ' key; ** behaves the same way.
                                                    If FndStr.StartsWith("*") AndAlso FndStr.EndsWith("*") Then
                                                        FndStr = FndStr.Substring(1, Math.Max(FndStr.Length - 2, 0))
                                                        If Objd.Key.ToString.ToUpper.Contains(FndStr) Then
                                                            CantPur = True
                                                            Exit For
                                                        End If
                                                    Else
                                                        ' Empty include entries are skipped by the length
                                                        ' test, so a trailing comma in the include box adds
                                                        ' nothing.
                                                        If FndStr.Length > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch(Objd.Key.ToString.ToUpper, FndStr) Then
                                                            CantPur = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                                ' For example, with include *ACAD* and exclude
                                                ' ACAD_GROUP, key ACAD_LAYOUT contains ACAD and
                                                ' matches no exclusion, so it is removed, while
                                                ' ACAD_GROUP is matched by the exclusion and kept.
                                                For Each RptStr In ExcLst
                                                    If RptStr.StartsWith("*") AndAlso RptStr.EndsWith("*") Then
                                                        RptStr = RptStr.Substring(1, Math.Max(RptStr.Length - 2, 0))
                                                        If Objd.Key.ToString.ToUpper.Contains(RptStr) Then
                                                            CantPur = False
                                                            Exit For
                                                        End If
                                                    Else
                                                        ' Exclude entries have no length test, and
                                                        ' Regex.IsMatch with an empty pattern matches every
                                                        ' key, so an empty exclude entry keeps every key.
                                                        If System.Text.RegularExpressions.Regex.IsMatch(Objd.Key.ToString.ToUpper, RptStr) Then
                                                            CantPur = False
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            If CantPur = True Then
                                                ' Keys are gathered during the loop and removed
                                                ' afterwards, so DocDic is not changed while it is
                                                ' being enumerated. WrtFlg is set as soon as one key
                                                ' is marked.
                                                PurKey.Add(Objd.Key.ToString)
                                                WrtFlg = True
                                            End If
                                        Next
                                        For Each DelKey As String In PurKey
                                            DocDic.Remove(DelKey)
                                        Next
                                    End If

                                    ' A block table record with an empty name is renamed to BLANK_
                                    ' followed by SupExtDateTime.DateTimeKey, and the new name is
                                    ' logged.
                                    If PurBla.Checked = True Then
                                        Btr = DrwDtb.BlockTableId.GetObject(OpenMode.ForRead)
                                        For Each btrObjId In Btr
                                            btrRcd = dbTrn.GetObject(btrObjId, OpenMode.ForRead)
                                            If btrRcd.Name = "" Then
                                                btrRcd.UpgradeOpen()
                                                btrRcd.Name = "BLANK_" & SupExtDateTime.DateTimeKey
                                                WrtFlg = True
                                                If CreLog.Checked = True Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Blank block renamed to {1}" & vbNewLine, Now.ToString, btrRcd.Name), True)
                                            End If
                                        Next
                                    End If

                                    ' For each block table record that has an extension
                                    ' dictionary, the draw order table found through
                                    ' DrawOrderTableId is opened for write and erased. Records
                                    ' without an extension dictionary are not touched.
                                    If PurDot.Checked = True Then
                                        For Each ban In BlkTbl
                                            boo = ban.GetObject(OpenMode.ForRead)
                                            If boo.ExtensionDictionary.IsValid Then
                                                myOrderTab = boo.DrawOrderTableId.GetObject(OpenMode.ForWrite)
                                                myOrderTab.Erase()
                                                WrtFlg = True
                                            End If
                                        Next
                                    End If

                                    If PurFlt.Checked = True Then
                                        aaf = Nothing
                                        filterTree = DrwDtb.LayerFilters
                                        sourceCollection = filterTree.Root.NestedFilters
                                        ' The loop runs from the last nested filter to the first,
                                        ' so removing one does not shift the indexes still to be
                                        ' visited; with three filters it looks at 2, then 1, then
                                        ' 0. Only filters that report AllowDelete are removed, and
                                        ' only those directly under the root are examined.
                                        For trfi = sourceCollection.Count - 1 To 0 Step -1
                                            aaf = sourceCollection(trfi)
                                            If (aaf.AllowDelete) Then
                                                sourceCollection.Remove(aaf)
                                                WrtFlg = True
                                            End If
                                        Next
                                        ' The edited tree is assigned back to LayerFilters; the
                                        ' removals take effect through that assignment.
                                        DrwDtb.LayerFilters = filterTree
                                    End If

                                    If PurSta.Checked = True Then
                                        lsm = DrwDtb.LayerStateManager
                                        ' LayerStatesDictionaryId(True) creates the layer states
                                        ' dictionary if the drawing has none, and every state
                                        ' listed in it is deleted through the layer state manager.
                                        ' WrtFlg is set once per state, so a drawing with no
                                        ' states sets it only through other steps.
                                        StaDic = dbTrn.GetObject(DrwDtb.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead)
                                        For Each gcr1 In StaDic
                                            lsm.DeleteLayerState(CStr(gcr1.Key))
                                            WrtFlg = True
                                        Next
                                    End If

                                    If PurLmn.Checked = True Then
                                        rgt = dbTrn.GetObject(DrwDtb.RegAppTableId, OpenMode.ForRead)
                                        ' When the RAK application is registered, every layer
                                        ' receives an extended data buffer holding only that
                                        ' application name, which clears the layer's existing RAK
                                        ' data. Drawings without that registered application are
                                        ' left as they are.
                                        If rgt.Has("RAK") Then
                                            xda = New ResultBuffer
                                            xda.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "RAK"))
                                            lyn = DrwDtb.LayerTableId.GetObject(OpenMode.ForRead)
                                            For Each lee In lyn
                                                lyr = dbTrn.GetObject(lee, OpenMode.ForWrite)
                                                lyr.XData = xda
                                            Next
                                            WrtFlg = True
                                        End If
                                    End If

                                    ' Only entities owned directly by model space or a paper space
                                    ' layout are tested, and entities on locked layers are
                                    ' skipped. When PurEmp is checked, empty DBText is erased, and
                                    ' so is MText whose contents are empty or only \A1;.
                                    If PurEmp.Checked = True Or PurZer.Checked = True Then
                                        For Each lid In BlkTbl
                                            ent3 = dbTrn.GetObject(lid, OpenMode.ForWrite)
                                            If ent3.Name.ToUpper.StartsWith("*MODEL") = True Or ent3.Name.ToUpper.StartsWith("*PAPER") = True Then
                                                For Each ObjId1 In ent3
                                                    entSam = dbTrn.GetObject(ObjId1, OpenMode.ForRead)
                                                    lay = dbTrn.GetObject(LayTbl(entSam.Layer), OpenMode.ForRead)
                                                    If lay.IsLocked = False Then
                                                        Select Case entSam.GetType.Name
                                                            Case "DBText"
                                                                If PurEmp.Checked = True Then
                                                                    entT = CType(entSam, DBText)
                                                                    If entT.TextString = "" Then
                                                                        entT.UpgradeOpen()
                                                                        entT.Erase()
                                                                        WrtFlg = True
                                                                    End If
                                                                End If
                                                            Case "MText"
                                                                If PurEmp.Checked = True Then
                                                                    entX = CType(entSam, MText)
                                                                    If entX.Contents = "" Or entX.Contents = "\A1;" Then
                                                                        entX.UpgradeOpen()
                                                                        entX.Erase()
                                                                        WrtFlg = True
                                                                    End If
                                                                End If
                                                            ' With PurZer checked, every other entity is cast to
                                                            ' Curve; an entity that is not a curve throws and is
                                                            ' skipped by the empty Catch. A curve whose length
                                                            ' from its start to its end parameter is 0, such as
                                                            ' a line whose two end points coincide, is erased.
                                                            Case Else
                                                                If PurZer.Checked = True Then
                                                                    Try
                                                                        PurCrv = DirectCast(entSam, Curve)
                                                                        If PurCrv.GetDistanceAtParameter(PurCrv.EndParam) = 0 Then
                                                                            entSam.UpgradeOpen()
                                                                            entSam.Erase()
                                                                            WrtFlg = True
                                                                        End If
                                                                    Catch TstErr1
                                                                    End Try
                                                                End If
                                                        End Select
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If

                                    ' A stop request here returns through Finally, which disposes
                                    ' the transaction without Commit, so the purge steps already
                                    ' done are discarded for this drawing.
                                    If PrcAct = False Then Exit Sub

                                    ' Groups with no entities are always erased; with PurGrA,
                                    ' every group is erased.
                                    If PurGrp.Checked = True Then
                                        GblLst = dbTrn.GetObject(DrwDtb.GroupDictionaryId, OpenMode.ForWrite)
                                        '               Gcr is incorporated in For Each to deal with the fact the built in dictionaries change in the collection
                                        For Each Gcr In GblLst
                                            TstGrp = dbTrn.GetObject(CType(Gcr.Value, ObjectId), OpenMode.ForWrite)
                                            If TstGrp.NumEntities = 0 Then
                                                TstGrp.Erase()
                                                WrtFlg = True
                                            ElseIf PurGrA.Checked = True Then
                                                TstGrp.Erase()
                                                WrtFlg = True
                                            End If
                                        Next
                                    End If

                                    ' Every plot settings entry is removed from its dictionary by
                                    ' id; nothing checks whether a layout refers to it.
                                    If PurPcf.Checked = True Then
                                        GblLst = dbTrn.GetObject(DrwDtb.PlotSettingsDictionaryId, OpenMode.ForWrite)
                                        '               Gcr is incorporated in For Each to deal with the fact the built in dictionaries change in the collection
                                        For Each Gcr In GblLst
                                            CurPlt = dbTrn.GetObject(CType(Gcr.Value, ObjectId), OpenMode.ForRead)
                                            GblLst.Remove(CurPlt.Id)
                                            WrtFlg = True
                                        Next
                                    End If

                                    ' OblCol gathers candidate ids from every table selected
                                    ' below; dependent records are added only when PurDep is
                                    ' checked. Database.Purge decides later which of the
                                    ' candidates are actually unused.
                                    OblCol = New ObjectIdCollection

                                    If PurAid.Checked = True Then 'Reg Apps
                                        acRegAppTbl = dbTrn.GetObject(DrwDtb.RegAppTableId, OpenMode.ForRead)
                                        For Each lin As ObjectId In acRegAppTbl
                                            acRegAppTblRec = CType(dbTrn.GetObject(lin, OpenMode.ForRead), RegAppTableRecord)
                                            If acRegAppTblRec.IsDependent = False Then
                                                OblCol.Add(lin)
                                            Else
                                                If PurDep.Checked = True Then OblCol.Add(lin)
                                            End If
                                        Next
                                    End If
                                    ' Every annotation scale in the ACDB_ANNOTATIONSCALES context
                                    ' collection is added by turning its UniqueIdentifier into an
                                    ' ObjectId. Scales still in use are then removed by Purge like
                                    ' any other candidate.
                                    If PurAnn.Checked = True Then 'Annotation Scale
                                        ocm = DrwDtb.ObjectContextManager
                                        If Not ocm Is Nothing = True Then
                                            occ = ocm.GetContextCollection("ACDB_ANNOTATIONSCALES")
                                            If Not occ Is Nothing = True Then
                                                For Each occScl In occ
                                                    If TypeOf occScl Is AnnotationScale Then OblCol.Add(New ObjectId(occScl.UniqueIdentifier))
                                                Next
                                            End If
                                        End If
                                    End If
                                    If PurBlk.Checked = True Then
                                        acBlkTblId = DrwDtb.BlockTableId
                                        acBlkTbl = acBlkTblId.GetObject(OpenMode.ForRead)
                                        For Each ObjIdBl As ObjectId In acBlkTbl
                                            acBlkTblRcd = CType(dbTrn.GetObject(ObjIdBl, OpenMode.ForRead), BlockTableRecord)
                                            If acBlkTblRcd.IsDependent = False Then
                                                OblCol.Add(ObjIdBl)
                                            Else
                                                If PurDep.Checked = True Then OblCol.Add(ObjIdBl)
                                            End If
                                        Next
                                    End If
                                    If PurDim.Checked = True Then 'Dim Styles
                                        DimStyTab = CType(dbTrn.GetObject(DrwDtb.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                                        For Each dimSty In DimStyTab
                                            dimTabRcd = CType(dbTrn.GetObject(dimSty, OpenMode.ForRead), DimStyleTableRecord)
                                            If dimTabRcd.IsDependent = False Then
                                                OblCol.Add(dimSty)
                                            Else
                                                If PurDep.Checked = True Then OblCol.Add(dimSty)
                                            End If
                                        Next
                                    End If
                                    If PurLtp.Checked = True Then 'Line Types
                                        LinTab = CType(dbTrn.GetObject(DrwDtb.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
                                        For Each linId In LinTab
                                            linTabRec = CType(dbTrn.GetObject(linId, OpenMode.ForRead), LinetypeTableRecord)
                                            If linTabRec.IsDependent = False Then
                                                OblCol.Add(linId)
                                            Else
                                                If PurDep.Checked = True Then OblCol.Add(linId)
                                            End If
                                        Next
                                    End If
                                    If PurSty.Checked = True Then 'Text Styles
                                        TxtStyTab = CType(dbTrn.GetObject(DrwDtb.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                                        For Each txtSId In TxtStyTab
                                            txtSTabRc = CType(dbTrn.GetObject(txtSId, OpenMode.ForRead), TextStyleTableRecord)
                                            If txtSTabRc.IsDependent = False Then
                                                OblCol.Add(txtSId)
                                            Else
                                                If PurDep.Checked = True Then OblCol.Add(txtSId)
                                            End If
                                        Next
                                    End If
                                    If PurUcs.Checked = True Then 'UCSs
                                        UsTTab = CType(dbTrn.GetObject(DrwDtb.UcsTableId, OpenMode.ForRead), UcsTable)
                                        For Each ucsId In UsTTab
                                            UtsTRec = CType(dbTrn.GetObject(ucsId, OpenMode.ForRead), UcsTableRecord)
                                            If UtsTRec.IsDependent = False Then
                                                OblCol.Add(ucsId)
                                            Else
                                                If PurDep.Checked = True Then OblCol.Add(ucsId)
                                            End If
                                        Next
                                    End If
                                    If PurVue.Checked = True Then 'Views
                                        ViwTab = CType(dbTrn.GetObject(DrwDtb.ViewTableId, OpenMode.ForRead), ViewTable)
                                        For Each ViwId In ViwTab
                                            viwTabRcd = CType(dbTrn.GetObject(ViwId, OpenMode.ForRead), ViewTableRecord)
                                            If viwTabRcd.IsDependent = False Then
                                                OblCol.Add(ViwId)
                                            Else
                                                If PurDep.Checked = True Then OblCol.Add(ViwId)
                                            End If
                                        Next
                                    End If

                                    ' Purging repeats because erasing unused objects can leave
                                    ' other objects without references. Obj_Del starts as a copy
                                    ' of the candidates, and each object that Purge returns and
                                    ' that erases without error is removed from it, so what
                                    ' remains becomes the next pass's candidates. With 10
                                    ' candidates, if Purge returns 4 and they erase, 6 go on; if
                                    ' Purge then returns none, the loop ends.
                                    If OblCol.Count > 0 Then
                                        PurAny = 0
                                        PurEnd = False
                                        Do
                                            PurAny += 1
                                            Obj_Del = New ObjectIdCollection
                                            For Each ObjDl In OblCol
                                                Obj_Del.Add(ObjDl)
                                            Next
                                            DrwDtb.Purge(OblCol)
                                            If OblCol.Count > 0 Then
                                                ' I am reversing the logic of Obj_Delete here because it appears AutoDesk 2014 onwards Erase doesn't work properly on Purgeable items
                                                For Each ObjDl In OblCol
                                                    acDbObj = dbTrn.GetObject(ObjDl, OpenMode.ForWrite)
                                                    Try
                                                        acDbObj.Erase()
                                                        Obj_Del.Remove(ObjDl)
                                                        WrtFlg = True
                                                    Catch err
                                                    End Try
                                                Next
                                                OblCol.Clear()
                                                For Each ObjDl In Obj_Del
                                                    OblCol.Add(ObjDl)
                                                Next
                                            Else
                                                PurEnd = True
                                            End If
                                            ' The pass limit of 25 ends the loop even while Purge
                                            ' keeps returning objects, for example objects whose
                                            ' Erase keeps failing.
                                            If PurAny >= 25 Then PurEnd = True
                                        Loop Until PurEnd = True
                                    End If

                                    ' Layers are purged after the table loop, in a single pass
                                    ' with no repeats. They are added to OblCol, which is empty at
                                    ' this point unless the loop ended on its pass limit. Each id
                                    ' that Purge leaves is erased without a Try, so an erase
                                    ' failure propagates to the outer Catch and ends the run.
                                    ' WrtFlg is set whenever PurLay is checked.
                                    If PurLay.Checked = True Then
                                        For Each Objp3 In LayTbl
                                            Layr4 = dbTrn.GetObject(Objp3, OpenMode.ForRead)
                                            If Layr4.IsDependent = False Then
                                                OblCol.Add(Objp3)
                                            Else
                                                If PurDep.Checked = True Then OblCol.Add(Objp3)
                                            End If
                                        Next
                                        DrwDtb.Purge(OblCol)
                                        For Each ObjDl In OblCol
                                            acDbObj = dbTrn.GetObject(ObjDl, OpenMode.ForWrite)
                                            acDbObj.Erase()
                                            WrtFlg = True
                                        Next
                                        WrtFlg = True
                                    End If

                                ' Each RedGrd row names a block and a source drawing; rows whose
                                ' source file does not exist are skipped without a message.
                                Case "Redefine"
                                    For iCt = 0 To RedGrd.RowCount - 1 'Redefine Blocks from a Manifest Drawing
                                        Dim BlkNam As String = CStr(RedGrd.Item(0, iCt).Value)
                                        Dim ManDwgRedDwgFil As String = CStr(RedGrd.Item(1, iCt).Value)
                                        If System.IO.File.Exists(ManDwgRedDwgFil) Then
                                            Dim blkiddef As ObjectId = ObjectId.Null
                                            ' The source drawing is read into a second database,
                                            ' and Database.Insert copies its contents into the
                                            ' target as the definition named BlkNam, creating it
                                            ' or redefining an existing one; blkiddef is its id.
                                            ' Any failure is echoed, blkiddef stays Null and the
                                            ' insert update for that row is skipped. The source
                                            ' database is disposed in Finally either way.
                                            Dim db As New Database(False, False)
                                            Try
                                                db.ReadDwgFile(ManDwgRedDwgFil, IO.FileShare.Read, True, "")
                                                blkiddef = DrwDtb.Insert(BlkNam, db, False)
                                                If CreLog.Checked = True Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Block {1} redefined from drawing {2}" & vbNewLine, Now.ToString, BlkNam, ManDwgRedDwgFil), True)
                                                WrtFlg = True
                                            Catch TstErr
                                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Redefining [" & BlkNam & "] in [" & DwgFil & "]", True)
                                            Finally
                                                If Not db Is Nothing Then db.Dispose()
                                            End Try
                                            ' Only with RedIns checked are the existing inserts
                                            ' rebuilt so that their attributes follow the new
                                            ' definition.
                                            If blkiddef.IsValid AndAlso RedIns.Checked = True Then
                                                ' Open the definition and get its reference Ids
                                                ' (this opens each instance for write)
                                                Dim blkDef As BlockTableRecord = blkiddef.GetObject(OpenMode.ForWrite, False, True)
                                                Dim blkRefIds As ObjectIdCollection = blkDef.GetBlockReferenceIds(True, False)
                                                For Each Obji As ObjectId In blkRefIds
                                                    Dim br As BlockReference = CType(Obji.GetObject(OpenMode.ForWrite, False, True), BlockReference)
                                                    'Persevere with Attributes
                                                    Dim attValues As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(br)
                                                    If br.AttributeCollection.Count > 0 Then
                                                        ' Widths and positions are keyed without regard to
                                                        ' case, so an old tag matches the new one however it
                                                        ' is written. A tag appearing twice on one insert
                                                        ' makes Add throw, which ends the run through the
                                                        ' rethrow.
                                                        Dim attWid As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
                                                        Dim attPos As New Dictionary(Of String, Point3d)(StringComparer.OrdinalIgnoreCase)
                                                        For Each attId In br.AttributeCollection
                                                            Dim attOld As AttributeReference = attId.GetObject(OpenMode.ForWrite, False, True)
                                                            ' MText attributes record only their MText width,
                                                            ' while single-line attributes record their width
                                                            ' factor and insertion point, so a position can be
                                                            ' restored only for single-line attributes.
                                                            If attOld.IsMTextAttribute Then
                                                                Dim mt As MText = attOld.MTextAttribute()
                                                                attWid.Add(attOld.Tag, mt.Width)
                                                            Else
                                                                attWid.Add(attOld.Tag, attOld.WidthFactor)
                                                                attPos.Add(attOld.Tag, attOld.Position)
                                                            End If
                                                            ' Every old attribute reference is erased, and a
                                                            ' fresh one is created below for each attribute
                                                            ' definition of the new definition. Tags no longer
                                                            ' defined therefore disappear, and newly defined
                                                            ' tags appear with their default values.
                                                            attOld.Erase()
                                                        Next
                                                        For Each ObjID2 As ObjectId In blkDef
                                                            Dim defEnt As Entity = dbTrn.GetObject(ObjID2, OpenMode.ForWrite, False, True)
                                                            If TypeOf defEnt Is AttributeDefinition Then
                                                                Using attDef As AttributeDefinition = CType(defEnt, AttributeDefinition)
                                                                    Using attNew As New AttributeReference
                                                                        attNew.SetDatabaseDefaults(DrwDtb)
                                                                        ' AttributeDefinition has a method to create
                                                                        ' an AttributeReference for its settings
                                                                        attNew.SetAttributeFromBlock(attDef, br.BlockTransform)
                                                                        ' Set any value that may have been previously
                                                                        ' stored - or the property's default value
                                                                        If attValues.ContainsKey(attNew.Tag.ToUpper) Then
                                                                            ' The working database is switched to DrwDtb around
                                                                            ' setting the text and AdjustAlignment, so alignment
                                                                            ' is computed against this drawing, and is then
                                                                            ' switched back. Tags with no old value, or an old
                                                                            ' value of Nothing, keep the definition's default.
                                                                            If Not attValues(attNew.Tag.ToUpper) Is Nothing Then
                                                                                Dim arthld As Database = HostApplicationServices.WorkingDatabase()
                                                                                HostApplicationServices.WorkingDatabase() = DrwDtb
                                                                                attNew.TextString = attValues(attNew.Tag.ToUpper())
                                                                                attNew.AdjustAlignment(DrwDtb)
                                                                                HostApplicationServices.WorkingDatabase() = arthld
                                                                                ' With RedWid checked, the saved width replaces the
                                                                                ' one from the definition: MText width for MText
                                                                                ' attributes, width factor otherwise. For MText
                                                                                ' attributes, the MText is edited and assigned back
                                                                                ' through MTextAttribute.
                                                                                If RedWid.Checked = True AndAlso attWid.ContainsKey(attNew.Tag) Then
                                                                                    If attNew.IsMTextAttribute Then
                                                                                        Dim mt As MText = attNew.MTextAttribute()
                                                                                        mt.Width = attWid.Item(attNew.Tag)
                                                                                        attNew.MTextAttribute = mt
                                                                                    Else
                                                                                        attNew.WidthFactor = attWid.Item(attNew.Tag)
                                                                                    End If
                                                                                End If
                                                                                ' With RedPos checked, the new attribute is moved by
                                                                                ' the vector from its definition-based position to
                                                                                ' the saved one: a new attribute at (10,5,0) with an
                                                                                ' old one at (12,5,0) gets a displacement of
                                                                                ' (2,0,0). Only single-line attributes have saved
                                                                                ' positions.
                                                                                If RedPos.Checked = True AndAlso attPos.ContainsKey(attNew.Tag) Then
                                                                                    If SupExtPoint3d.IsValid(attPos.Item(attNew.Tag)) Then
                                                                                        Dim pst As Vector3d = attNew.Position.GetVectorTo(attPos.Item(attNew.Tag))
                                                                                        attNew.TransformBy(Matrix3d.Displacement(pst))
                                                                                    End If
                                                                                End If
                                                                                WrtFlg = True
                                                                            End If
                                                                        End If
                                                                        ' The new attribute is appended and added to the
                                                                        ' transaction whether or not an old value existed;
                                                                        ' WrtFlg, however, is set only when an old value was
                                                                        ' restored.
                                                                        br.AttributeCollection.AppendAttribute(attNew)
                                                                        dbTrn.AddNewlyCreatedDBObject(attNew, True)
                                                                        SupExtAttributeRef.FieldUpdate(attNew, br.ObjectId)
                                                                        ' Logs one line per attribute added, with the block
                                                                        ' name from the grid and the value finally stored.
                                                                        If CreLog.Checked = True Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Block {1}, Attribute Tag {2}, value {3} added to insert." & vbNewLine, Now.ToString, BlkNam, attNew.Tag, attNew.TextString), True)
                                                                    End Using
                                                                End Using
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            End If
                                        End If
                                    Next
                                ' Each RenGrd row gives a table kind, the current name and the new
                                ' name. For the symbol tables, the rename happens only when the
                                ' current name exists and the new name does not; otherwise the row
                                ' is skipped silently. Kinds not listed are ignored.
                                Case "Rename"
                                    For iCt = 0 To RenGrd.RowCount - 1
                                        Dim sLstTab As String = CStr(RenGrd.Item(0, iCt).Value)
                                        Dim sFndStr As String = CStr(RenGrd.Item(1, iCt).Value)
                                        Dim sRepStr As String = CStr(RenGrd.Item(2, iCt).Value)
                                        Select Case sLstTab
                                            Case "Block"
                                                acBlkTbl = DrwDtb.BlockTableId.GetObject(OpenMode.ForRead)
                                                If acBlkTbl.Has(sFndStr) = True Then
                                                    If acBlkTbl.Has(sRepStr) = False Then
                                                        Dim acBlkRcd As BlockTableRecord = dbTrn.GetObject(acBlkTbl.Item(sFndStr), OpenMode.ForWrite)
                                                        acBlkRcd.Name = sRepStr
                                                        WrtFlg = True
                                                    End If
                                                End If
                                            Case "DimStyle"
                                                DimStyTab = DrwDtb.DimStyleTableId.GetObject(OpenMode.ForRead)
                                                If DimStyTab.Has(sFndStr) = True Then
                                                    If DimStyTab.Has(sRepStr) = False Then
                                                        dimTabRcd = dbTrn.GetObject(DimStyTab.Item(sFndStr), OpenMode.ForWrite)
                                                        dimTabRcd.Name = sRepStr
                                                        WrtFlg = True
                                                    End If
                                                End If
                                            ' Groups are compared by name without regard to case,
                                            ' and every group with a matching name is renamed; a
                                            ' failing rename is ignored.
                                            Case "Group"
                                                NusGrp = dbTrn.GetObject(DrwDtb.GroupDictionaryId, OpenMode.ForRead)
                                                '               Objd is incorporated in For Each to deal with the fact the built in dictionaries change in the collection
                                                For Each Objd In NusGrp
                                                    TstGrp = CType(dbTrn.GetObject(CType(Objd.Value, ObjectId), OpenMode.ForWrite), Group)
                                                    If TstGrp.Name.ToUpper = sFndStr.ToUpper Then
                                                        Try
                                                            TstGrp.Name = sRepStr
                                                            WrtFlg = True
                                                        Catch TstErr
                                                        End Try
                                                    End If
                                                Next
                                            Case "Layer"
                                                LyrTbl = DrwDtb.LayerTableId.GetObject(OpenMode.ForRead)
                                                If LyrTbl.Has(sFndStr) = True Then
                                                    If LyrTbl.Has(sRepStr) = False Then
                                                        LyrTbRc = dbTrn.GetObject(LyrTbl.Item(sFndStr), OpenMode.ForWrite)
                                                        LyrTbRc.Name = sRepStr
                                                        WrtFlg = True
                                                    End If
                                                End If
                                            ' Layouts are reached through the block table records
                                            ' that are layouts. Model is never renamed, matching
                                            ' ignores case, and a failing rename is ignored.
                                            Case "Layout"
                                                acBlkTbl2 = DrwDtb.BlockTableId.GetObject(OpenMode.ForRead)
                                                For Each acObjIdLay In acBlkTbl2
                                                    acBlkTblR = CType(dbTrn.GetObject(acObjIdLay, OpenMode.ForRead), BlockTableRecord)
                                                    If acBlkTblR.IsLayout Then
                                                        VtpLay = dbTrn.GetObject(acBlkTblR.LayoutId, OpenMode.ForWrite)
                                                        If VtpLay.LayoutName.ToUpper <> "MODEL" Then
                                                            If VtpLay.LayoutName.ToUpper = sFndStr.ToUpper Then
                                                                Try
                                                                    VtpLay.LayoutName = sRepStr
                                                                    WrtFlg = True
                                                                Catch TstErr
                                                                End Try
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            Case "Linetype"
                                                LinTbl1 = DrwDtb.LinetypeTableId.GetObject(OpenMode.ForRead)
                                                If LinTbl1.Has(sFndStr) = True Then
                                                    If LinTbl1.Has(sRepStr) = False Then
                                                        VtpLty1 = dbTrn.GetObject(LinTbl1.Item(sFndStr), OpenMode.ForWrite)
                                                        VtpLty1.Name = sRepStr
                                                        WrtFlg = True
                                                    End If
                                                End If
                                            Case "TextStyle"
                                                TxtStyTab = DrwDtb.TextStyleTableId.GetObject(OpenMode.ForRead)
                                                If TxtStyTab.Has(sFndStr) = True Then
                                                    If TxtStyTab.Has(sRepStr) = False Then
                                                        SelTxtTabR = dbTrn.GetObject(TxtStyTab.Item(sFndStr), OpenMode.ForWrite)
                                                        SelTxtTabR.Name = sRepStr
                                                        WrtFlg = True
                                                    End If
                                                End If
                                            Case "UCS"
                                                UsTTab = DrwDtb.UcsTableId.GetObject(OpenMode.ForRead)
                                                If UsTTab.Has(sFndStr) = True Then
                                                    If UsTTab.Has(sRepStr) = False Then
                                                        UtsTRec = dbTrn.GetObject(UsTTab.Item(sFndStr), OpenMode.ForWrite)
                                                        UtsTRec.Name = sRepStr
                                                        WrtFlg = True
                                                    End If
                                                End If
                                            Case "View"
                                                ViwTab = DrwDtb.ViewTableId.GetObject(OpenMode.ForRead)
                                                If ViwTab.Has(sFndStr) = True Then
                                                    If ViwTab.Has(sRepStr) = False Then
                                                        viwTabRcd = dbTrn.GetObject(ViwTab.Item(sFndStr), OpenMode.ForWrite)
                                                        viwTabRcd.Name = sRepStr
                                                        WrtFlg = True
                                                    End If
                                                End If
                                        End Select
                                    Next
                                Case "Repath"
                                    Dim RepImg As Boolean
                                    Dim RepXrf As Boolean
                                    Dim RepShp As Boolean
                                    Dim RepSty As Boolean
                                    ' The first pass only records which kinds occur in
                                    ' RepathPrcGrd. The entity scan runs only for Image or Xref
                                    ' rows, and the text style scan only for Shape or Style rows.
                                    For ixt As Int16 = 0 To RepathPrcGrd.RowCount - 1
                                        If RepathPrcGrd.Item(0, ixt).Value = "Shape" Then
                                            RepShp = True
                                        End If
                                        If RepathPrcGrd.Item(0, ixt).Value = "Style" Then
                                            RepSty = True
                                        End If
                                        If RepathPrcGrd.Item(0, ixt).Value = "Image" Then
                                            RepImg = True
                                        End If
                                        If RepathPrcGrd.Item(0, ixt).Value = "Xref" Then
                                            RepXrf = True
                                        End If
                                    Next

                                    If RepImg = True Or RepXrf = True Then

                                        ' Every entity of every block table record is visited.
                                        ' Each grid row of the matching kind is applied in grid
                                        ' order to the path as it stands, so later rows see the
                                        ' results of earlier ones, and an xref inserted several
                                        ' times is checked once per insert.
                                        For Each acId As ObjectId In BlkTbl
                                            Dim blk_tbl_rcd_cur As BlockTableRecord = dbTrn.GetObject(acId, OpenMode.ForWrite)
                                            For Each acId2 As ObjectId In blk_tbl_rcd_cur
                                                Dim acEntT As Entity
                                                acEntT = dbTrn.GetObject(acId2, OpenMode.ForRead)
                                                Select Case acEntT.GetType.Name
                                                    Case "BlockReference"
                                                        For ixt As Int16 = 0 To RepathPrcGrd.RowCount - 1
                                                            Select Case CStr(RepathPrcGrd.Item(0, ixt).Value)
                                                                Case "Xref"
                                                                    Dim blk_ref As BlockReference = CType(acEntT, BlockReference)
                                                                    Dim tblRCD As BlockTableRecord = dbTrn.GetObject(blk_ref.BlockTableRecord, OpenMode.ForWrite)
                                                                    ' Only references whose definition comes from an
                                                                    ' external reference are changed; ordinary block
                                                                    ' references are left alone.
                                                                    If tblRCD.IsFromExternalReference Then
                                                                        ' Each kind reads the three columns into differently
                                                                        ' named variables, but all three kinds pass them to
                                                                        ' StrRepPos in the same positions after the current
                                                                        ' path: column 2, column 3, then column 1.
                                                                        PTo = CStr(RepathPrcGrd.Item(1, ixt).Value)
                                                                        PFr = CStr(RepathPrcGrd.Item(2, ixt).Value)
                                                                        TxFr = CStr(RepathPrcGrd.Item(3, ixt).Value)
                                                                        PPo = tblRCD.PathName
                                                                        PRp = SupExtStrings.StrRepPos(PPo, PFr, TxFr, PTo)
                                                                        ' The new path is stored only when it differs from
                                                                        ' the old one ignoring case, so a change in letter
                                                                        ' case alone is neither written nor logged.
                                                                        If PRp.ToUpper <> PPo.ToUpper Then
                                                                            tblRCD.PathName = PRp
                                                                            If CreLog.Checked = True Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Xref {1}, path changed from {2} to {3}" & vbNewLine, Now.ToString, tblRCD.Name, PPo, PRp), True)
                                                                            WrtFlg = True
                                                                        End If
                                                                    End If
                                                            End Select
                                                        Next
                                                    Case "RasterImage"
                                                        For ixt As Int16 = 0 To RepathPrcGrd.RowCount - 1
                                                            Select Case CStr(RepathPrcGrd.Item(0, ixt).Value)
                                                                Case "Image"
                                                                    Dim actImg As RasterImage = CType(acEntT, RasterImage)
                                                                    Dim ImgDef As RasterImageDef = dbTrn.GetObject(actImg.ImageDefId, OpenMode.ForWrite, False)
                                                                    PFr = CType(RepathPrcGrd.Item(1, ixt).Value, String)
                                                                    TxFr = CType(RepathPrcGrd.Item(2, ixt).Value, String)
                                                                    PTo = CType(RepathPrcGrd.Item(3, ixt).Value, String)
                                                                    ' For images, the path is the image definition's
                                                                    ' SourceFileName, so one change applies to every
                                                                    ' image that uses that definition.
                                                                    PPo = ImgDef.SourceFileName
                                                                    PRp = SupExtStrings.StrRepPos(PPo, TxFr, PTo, PFr)
                                                                    If PRp.ToUpper <> PPo.ToUpper Then
                                                                        ImgDef.SourceFileName = PRp
                                                                        If CreLog.Checked = True Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Image {1}, path changed from {2} to {3}" & vbNewLine, Now.ToString, System.IO.Path.GetFileNameWithoutExtension(PRp), PPo, PRp), True)
                                                                        WrtFlg = True
                                                                    End If
                                                            End Select
                                                        Next
                                                End Select
                                            Next
                                        Next

                                    End If

                                    ' Shape and Style rows are handled identically: each is
                                    ' applied to the FileName of every text style, whichever kind
                                    ' of file the style uses.
                                    If RepShp = True Or RepSty = True Then

                                        TxtSty1 = DrwDtb.TextStyleTableId.GetObject(OpenMode.ForRead)

                                        For Each txtStaId1 In TxtSty1
                                            SelTxtTabR2 = dbTrn.GetObject(txtStaId1, OpenMode.ForWrite)
                                            For ixt As Int16 = 0 To RepathPrcGrd.RowCount - 1
                                                Select Case CStr(RepathPrcGrd.Item(0, ixt).Value)
                                                    Case "Style", "Shape"
                                                        PFr = CType(RepathPrcGrd.Item(1, ixt).Value, String)
                                                        PTo = CType(RepathPrcGrd.Item(2, ixt).Value, String)
                                                        TxFr = CType(RepathPrcGrd.Item(3, ixt).Value, String)
                                                        PPo = SelTxtTabR2.FileName
                                                        PRp = SupExtStrings.StrRepPos(PPo, PTo, TxFr, PFr)
                                                        If PRp.ToUpper <> PPo.ToUpper Then
                                                            SelTxtTabR2.FileName = PRp
                                                            If CreLog.Checked = True Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Style {1}, path changed from {2} to {3}" & vbNewLine, Now.ToString, SelTxtTabR2.Name, PPo, PRp), True)
                                                            WrtFlg = True
                                                        End If
                                                End Select
                                            Next
                                        Next

                                    End If

                                Case "Replace"
                                    'Search & Replace Data Checking
                                    'ReplaceData to be searched as list class of Search & Replace Items
                                    'LayerRelock String List of locked layers to relock after processing
                                    Dim ItmCom As List(Of RepRec) = ReplaceRules("*")
                                    ' ReplaceRules is asked once per object kind. The * list is
                                    ' applied to every entity below, and each Obj key supplies the
                                    ' rules for one type; an empty list means no rules of that
                                    ' kind.
                                    Dim arcLst1 As List(Of RepRec) = ReplaceRules("ObjArc")
                                    Dim insLst As List(Of RepRec) = ReplaceRules("ObjBlockReference")
                                    Dim attLst1 As List(Of RepRec) = ReplaceRules("ObjAttribute")
                                    Dim cirLst1 As List(Of RepRec) = ReplaceRules("ObjCircle")
                                    Dim dimLst1 As List(Of RepRec) = ReplaceRules("ObjDimension")
                                    Dim elpLst1 As List(Of RepRec) = ReplaceRules("ObjEllipse")
                                    Dim facLst1 As List(Of RepRec) = ReplaceRules("ObjFace")
                                    Dim hatLst1 As List(Of RepRec) = ReplaceRules("ObjHatch")
                                    Dim imgLst1 As List(Of RepRec) = ReplaceRules("ObjRasterImage")
                                    Dim leadLst As List(Of RepRec) = ReplaceRules("ObjLeader")
                                    Dim lineLst As List(Of RepRec) = ReplaceRules("ObjLine")
                                    Dim mlinLst As List(Of RepRec) = ReplaceRules("ObjMline")
                                    Dim mleadLst As List(Of RepRec) = ReplaceRules("ObjMLeader")
                                    Dim mtexLst As List(Of RepRec) = ReplaceRules("ObjMText")
                                    Dim pt2Lst1 As List(Of RepRec) = ReplaceRules("Obj2dPolyline")
                                    Dim pt3Lst1 As List(Of RepRec) = ReplaceRules("Obj3dPolyline")
                                    Dim plyLst1 As List(Of RepRec) = ReplaceRules("ObjPolyline")
                                    Dim pntLst As List(Of RepRec) = ReplaceRules("ObjPoint")
                                    Dim rayListing As List(Of RepRec) = ReplaceRules("ObjRay")
                                    Dim regLst1 As List(Of RepRec) = ReplaceRules("ObjRegion")
                                    Dim slLst1 As List(Of RepRec) = ReplaceRules("ObjSolid")
                                    Dim slPLst1 As List(Of RepRec) = ReplaceRules("Obj3dSolid")
                                    Dim splLst1 As List(Of RepRec) = ReplaceRules("ObjSpline")
                                    Dim tblLst1 As List(Of RepRec) = ReplaceRules("ObjTable")
                                    Dim textLst As List(Of RepRec) = ReplaceRules("ObjText")
                                    Dim xlnLst1 As List(Of RepRec) = ReplaceRules("ObjXline")

                                    'Un-Lock Layers
                                    For Each Objp In LayTbl
                                        ' Every locked, non-dependent layer is unlocked and its
                                        ' name recorded in LayerRelock so that entities on it can
                                        ' be changed; the names are relocked after all commands
                                        ' only when WrtFlg is True. When nothing was changed, the
                                        ' unlock is committed but the file is not saved, so the
                                        ' drawing on disk keeps its locked layers.
                                        lyrTblRecord = dbTrn.GetObject(Objp, OpenMode.ForRead)
                                        If lyrTblRecord.IsDependent = False Then
                                            If lyrTblRecord.IsLocked Then
                                                LayerRelock.Add(lyrTblRecord.Name)
                                                lyrTblRecord.UpgradeOpen()
                                                lyrTblRecord.IsLocked = False
                                            End If
                                        End If
                                    Next

                                    For Each acReplc In ReplaceData
                                        ' Before any entity is edited, each rule's RepDat is split
                                        ' into items by ¦, and each item into parts by »; part 0
                                        ' is the kind and part 2 a name. A Layer item creates a
                                        ' layer of that name with default settings if it is
                                        ' missing, and a Linetype item loads that linetype from
                                        ' ACAD.LIN, ignoring failures. A Layer or Linetype item
                                        ' with fewer than three parts throws.
                                        Fnds = acReplc.RepDat.Split("¦"c)
                                        For Each Itm In Fnds
                                            Splt = Itm.Split("»"c)
                                            FndDat = Splt(0)
                                            Select Case FndDat
                                                Case "Layer"
                                                    If LayTbl.Has(Splt(2)) = False Then
                                                        lyrTblRecord = New LayerTableRecord
                                                        lyrTblRecord.Name = Splt(2)
                                                        If Not LayTbl.IsWriteEnabled Then LayTbl.UpgradeOpen()
                                                        LayTbl.Add(lyrTblRecord)
                                                        dbTrn.AddNewlyCreatedDBObject(lyrTblRecord, True)
                                                        If CreLog.Checked = True Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Layer {1} Added" & vbNewLine, Now.ToString, Splt(2)), True)
                                                    End If
                                                Case "Linetype"
                                                    If LinTbl.Has(Splt(2)) = False Then
                                                        Try
                                                            LinTbl.Database.LoadLineTypeFile(Splt(2), "ACAD.LIN")
                                                            If CreLog.Checked = True Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Linetype {1} Loaded" & vbNewLine, Now.ToString, Splt(2)), True)
                                                        Catch errfet
                                                        End Try
                                                    End If
                                            End Select
                                        Next
                                    Next

                                    'Check and Amend Items progressively
                                    For Each Objp In BlkTbl
                                        ' Every block table record is opened, so entities inside
                                        ' block definitions are edited as well as those in model
                                        ' and paper space.
                                        Btr1 = dbTrn.GetObject(Objp, OpenMode.ForWrite)

                                        For Each acObjIdG In Btr1
                                            acBlkTbr = dbTrn.GetObject(acObjIdG, OpenMode.ForRead)

                                            ' The wildcard rules run on every entity first, before
                                            ' the rules for its type; ReplaceEval returning True
                                            ' marks the drawing as changed.
                                            If ItmCom.Count > 0 Then
                                                For Each acRep In ItmCom
                                                    If ReplaceEval(acBlkTbr, acRep) Then WrtFlg = True
                                                Next
                                            End If

                                            Select Case acBlkTbr.GetType.Name
                                                Case "BlockReference"
                                                    blkRef = CType(acBlkTbr, BlockReference)
                                                    blkRcd = dbTrn.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
                                                    ' Block references get the insert rules first and
                                                    ' then, if any attribute rules exist, the attribute
                                                    ' rules on each of their attributes.
                                                    If insLst.Count > 0 Then
                                                        For Each acRep In insLst
                                                            If ReplaceEval(acBlkTbr, acRep) Then WrtFlg = True
                                                        Next
                                                    End If
                                                    'Replace Attributes
                                                    If attLst1.Count > 0 Then
                                                        ' The attribute rules are applied to this insert
                                                        ' only if every BlockName item across all attribute
                                                        ' rules equals the insert's definition name,
                                                        ' ignoring case; with no BlockName item at all,
                                                        ' every insert qualifies. A single rule naming TITLE
                                                        ' thus limits attribute replacement to TITLE
                                                        ' inserts.
                                                        BlkNmRpl = True
                                                        For Each acRep In attLst1
                                                            Fnds = acRep.RepDat.Split("¦"c)
                                                            For Each Itm In Fnds
                                                                Splt = Itm.Split("»"c)
                                                                If Splt(0) = "BlockName" Then If Splt(2).ToUpper <> blkRcd.Name.ToUpper Then BlkNmRpl = False
                                                            Next
                                                        Next
                                                        If BlkNmRpl = True Then
                                                            If blkRef.AttributeCollection.Count > 0 Then
                                                                attCol = blkRef.AttributeCollection
                                                                For Each attId In attCol
                                                                    attRef = attId.GetObject(OpenMode.ForWrite)
                                                                    For Each acRep In attLst1
                                                                        If ReplaceEval(attRef, acRep) Then
                                                                            ' After an attribute changes, alignment is
                                                                            ' recomputed with DrwDtb as the working database,
                                                                            ' and the previous working database is then
                                                                            ' restored.
                                                                            Dim arthld As Database = HostApplicationServices.WorkingDatabase()
                                                                            HostApplicationServices.WorkingDatabase() = DrwDtb
                                                                            attRef.AdjustAlignment(DrwDtb)
                                                                            HostApplicationServices.WorkingDatabase() = arthld
                                                                            WrtFlg = True
                                                                        End If
                                                                    Next
                                                                Next
                                                            End If
                                                        End If
                                                    End If
                                                Case "MLeader"
                                                    If mleadLst.Count > 0 Then
                                                        Dim MLea As MLeader = CType(acBlkTbr, MLeader)
                                                        For Each acRep In mleadLst
                                                            ' Rules whose FndDat starts with MText. are aimed at
                                                            ' the leader's text. The prefix is removed from the
                                                            ' rule's FndDat and RepDat, the rule is evaluated
                                                            ' against the MText read from the leader, and on a
                                                            ' change the leader is opened for write and given
                                                            ' the edited MText. Other rules are evaluated
                                                            ' against the leader itself.
                                                            If acRep.FndDat.StartsWith("MText.") Then
                                                                Dim mtx As MText = MLea.MText
                                                                acRep.FndDat = acRep.FndDat.Replace("MText.", "")
                                                                acRep.RepDat = acRep.RepDat.Replace("MText.", "")
                                                                If ReplaceEval(mtx, acRep) Then
                                                                    MLea.UpgradeOpen()
                                                                    MLea.MText = mtx
                                                                    WrtFlg = True
                                                                End If
                                                            Else
                                                                If ReplaceEval(acBlkTbr, acRep) Then WrtFlg = True
                                                            End If
                                                        Next
                                                    End If
                                                Case Else
                                                    RepLst = Nothing
                                                    ' The exact type name picks the rule list. Face,
                                                    ' Mline, Ray and Xline map to the wildcard list, so
                                                    ' those entities are evaluated against ItmCom a
                                                    ' second time. Any other name containing Dimension,
                                                    ' such as RotatedDimension, uses the dimension
                                                    ' rules, and a type matched by none is left alone.
                                                    Select Case acBlkTbr.GetType.Name
                                                        Case "Arc" : RepLst = arcLst1
                                                        Case "Circle" : RepLst = cirLst1
                                                        Case "Face" : RepLst = ItmCom
                                                        Case "Line" : RepLst = lineLst
                                                        Case "Mline" : RepLst = ItmCom
                                                        Case "MText" : RepLst = mtexLst
                                                        Case "DBPoint" : RepLst = pntLst
                                                        Case "Polyline" : RepLst = plyLst1
                                                        Case "Polyline2d" : RepLst = pt2Lst1
                                                        Case "Polyline3d" : RepLst = pt3Lst1
                                                        Case "RasterImage" : RepLst = imgLst1
                                                        Case "Ray" : RepLst = ItmCom
                                                        Case "Solid" : RepLst = slLst1
                                                        Case "Solid3d" : RepLst = slPLst1
                                                        Case "Spline" : RepLst = splLst1
                                                        Case "Table" : RepLst = tblLst1
                                                        Case "DBText" : RepLst = textLst
                                                        Case "Xline" : RepLst = ItmCom
                                                        Case Else : If acBlkTbr.GetType.Name.Contains("Dimension") Then RepLst = dimLst1
                                                    End Select
                                                    If Not RepLst Is Nothing Then
                                                        If RepLst.Count > 0 Then
                                                            For Each acRep1 In RepLst
                                                                If ReplaceEval(acBlkTbr, acRep1) Then
                                                                    ' Each successful rule on these types logs the
                                                                    ' entity's type and handle, so one entity can log
                                                                    ' several lines.
                                                                    If CreLog.Checked = True Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Object of Type {1}, Handle {2} Processed" & vbNewLine, Now.ToString, acBlkTbr.GetType.Name, acBlkTbr.Handle.Value.ToString), True)
                                                                    WrtFlg = True
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                            End Select
                                        Next
                                    Next
                                Case "SetVar"
                                    ' Each VarGrd row except the last gives a property name of the
                                    ' Database object and a text value. The current value is read
                                    ' through late binding to learn its type, and the text is
                                    ' converted to that type: "2.5" for a Double, "1,2" for a
                                    ' Point2d, "0,0,0" for a Point3d. Other types receive the text
                                    ' unchanged. Any failure, including an unknown name, is echoed
                                    ' and the next row runs.
                                    For iCt = 0 To VarGrd.RowCount - 2
                                        Dim VarNam As String = CStr(VarGrd.Item(0, iCt).Value)
                                        Dim VarVal As String = CStr(VarGrd.Item(1, iCt).Value)
                                        Dim setVal As Object
                                        Try
                                            setVal = CallByName(DrwDtb, VarNam, CallType.Get)
                                            If TypeOf setVal Is Double Then
                                                CallByName(DrwDtb, VarNam, CallType.Set, CDbl(VarVal))
                                            ElseIf TypeOf setVal Is Integer Then
                                                CallByName(DrwDtb, VarNam, CallType.Set, CInt(VarVal))
                                            ElseIf TypeOf setVal Is Long Then
                                                CallByName(DrwDtb, VarNam, CallType.Set, CLng(VarVal))
                                            ElseIf TypeOf setVal Is Point2d Then
                                                Dat1 = VarVal.Split(",")
                                                Pnt21 = New Point2d(CDbl(Dat1(0)), CDbl(Dat1(1)))
                                                CallByName(DrwDtb, VarNam, CallType.Set, Pnt21)
                                            ElseIf TypeOf setVal Is Point3d Then
                                                arr1 = VarVal.Split(",")
                                                pt31 = New Point3d(CDbl(arr1(0)), CDbl(arr1(1)), CDbl(arr1(2)))
                                                CallByName(DrwDtb, VarNam, CallType.Set, pt31)
                                            ElseIf TypeOf setVal Is Short Then
                                                CallByName(DrwDtb, VarNam, CallType.Set, CShort(VarVal))
                                            ElseIf TypeOf setVal Is String Then
                                                CallByName(DrwDtb, VarNam, CallType.Set, VarVal)
                                            Else
                                                CallByName(DrwDtb, VarNam, CallType.Set, VarVal)
                                            End If
                                        Catch errfet
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to set variable " & VarNam & " to " & VarVal & " in [" & DwgFil & "]", True)
                                        End Try
                                    Next
                                    ' WrtFlg is set after the loop even when every row failed, so
                                    ' a SetVar command always causes the drawing to be saved.
                                    WrtFlg = True
                                Case "States"
                                    ' Actions come from StaGrd rows as an action and an argument,
                                    ' and nothing runs for an empty grid. The names of existing
                                    ' linetypes are collected first so the Import pre-scan does
                                    ' not reload them.
                                    If StaGrd.RowCount > 0 Then
                                        LyrExcLst = New List(Of String)
                                        For Each LyrObjId In LinTbl
                                            Lst1 = CType(dbTrn.GetObject(LyrObjId, OpenMode.ForRead, False), LinetypeTableRecord)
                                            If Lst1.IsErased = False Then
                                                If Lst1.IsDependent = False Then
                                                    LyrExcLst.Add(Lst1.Name.ToUpper)
                                                End If
                                            End If
                                        Next
                                        lsm = DrwDtb.LayerStateManager
                                        For iCt = 0 To StaGrd.RowCount - 1
                                            FndDat2 = CStr(StaGrd.Item(0, iCt).Value)
                                            SndDat1 = CStr(StaGrd.Item(1, iCt).Value)
                                            Select Case FndDat2
                                                Case "Delete"
                                                    ' A missing state name is ignored; only an existing
                                                    ' state is deleted.
                                                    If lsm.HasLayerState(SndDat1) Then lsm.DeleteLayerState(SndDat1)
                                                Case "Describe"
                                                    ' The Describe and Rename arguments are split on
                                                    ' Chr(61) into a first and a second part. An
                                                    ' argument without that character has no second part
                                                    ' and throws, which ends the run through the
                                                    ' rethrow.
                                                    Fnds1 = SndDat1.Split(Chr(61))
                                                    If lsm.HasLayerState(Fnds1(0)) Then lsm.SetLayerStateDescription(Fnds1(0), Fnds1(1))
                                                Case "Export"
                                                    Try
                                                        ' LayerStatesDictionaryId(False) does not create the
                                                        ' dictionary, so for a drawing without layer states
                                                        ' this step fails and the empty outer Catch skips
                                                        ' the export. Each state is written to a file named
                                                        ' after it inside the folder SndDat1: folder
                                                        ' C:\States and state Plot give C:\States\Plot.las.
                                                        ' A failing export is echoed, and the next state
                                                        ' continues.
                                                        DocDic1 = CType(dbTrn.GetObject(DrwDtb.LayerStateManager.LayerStatesDictionaryId(False), OpenMode.ForRead), DBDictionary)
                                                        If DocDic1.Count > 0 Then
                                                            For Each err1 In DocDic1
                                                                Try
                                                                    lsm.ExportLayerState(err1.Key.ToString, SndDat1 & "\" & err1.Key.ToString & ".las")
                                                                Catch ExpErr As System.Exception
                                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing [" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & "] while exporting to [" & SndDat1 & "]", True)
                                                                End Try
                                                            Next
                                                        End If
                                                    Catch errfe1
                                                    End Try
                                                Case "Import"
                                                    ' The file is read line by line before importing.
                                                    ' The line that follows a line reading 1 is taken as
                                                    ' a state name, and an existing state of that name
                                                    ' is deleted. The line that follows 6 is taken as a
                                                    ' linetype name and loaded from ACAD.LIN unless it
                                                    ' is CONTINUOUS or already known; load failures are
                                                    ' ignored.
                                                    Using ilk As New System.IO.StreamReader(SndDat1, System.Text.Encoding.Default)
                                                        lyPrv = ""
                                                        lyCur = ""
                                                        Do While ilk.Peek >= 0
                                                            lyCur = ilk.ReadLine.Trim
                                                            If lyPrv = "1" Then
                                                                If lsm.HasLayerState(lyCur) Then lsm.DeleteLayerState(lyCur)
                                                            ElseIf lyPrv = "6" Then
                                                                If Not lyCur.ToUpper = "CONTINUOUS" Then
                                                                    If Not LyrExcLst.Contains(lyCur.ToUpper) Then
                                                                        Try
                                                                            DrwDtb.LoadLineTypeFile(lyCur, "ACAD.LIN")
                                                                            LyrExcLst.Add(lyCur.ToUpper)
                                                                        Catch errfe2
                                                                        End Try
                                                                    End If
                                                                End If
                                                            End If
                                                            lyPrv = lyCur
                                                        Loop
                                                        ilk.Close()
                                                    End Using
                                                    Try
                                                        ' The import itself runs after the file has been
                                                        ' closed; a failure is echoed with the drawing and
                                                        ' file names and does not stop the run.
                                                        lsm.ImportLayerState(SndDat1)
                                                    Catch errfe
                                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing [" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & "] while importing [" & System.IO.Path.GetFileNameWithoutExtension(SndDat1) & "]", True)
                                                    End Try
                                                Case "Rename"
                                                    Fnds1 = SndDat1.Split(Chr(61))
                                                    If lsm.HasLayerState(Fnds1(0)) Then
                                                        ' A state is renamed only when the old name exists
                                                        ' and the new one does not.
                                                        If Not lsm.HasLayerState(Fnds1(1)) Then lsm.RenameLayerState(Fnds1(0), Fnds1(1))
                                                    End If
                                                Case "Restore"
                                                    ' Restore applies every property the state holds,
                                                    ' using a Null viewport id and no flags.
                                                    If lsm.HasLayerState(SndDat1) Then lsm.RestoreLayerState(SndDat1, ObjectId.Null, 0, LayerStateMasks.All)
                                            End Select
                                        Next
                                        ' WrtFlg is set whenever the grid has rows, even if no
                                        ' action changed anything.
                                        WrtFlg = True
                                    End If

                                ' Tables only reads. It appends one ¦-separated line to
                                ' TablesDatLst per registered application, block, dimension style,
                                ' group, layer, layout, linetype, table style, text style, UCS,
                                ' view and xref, plus one Properties line. Each line starts with
                                ' its kind and ends with the drawing path, and each opened object
                                ' is disposed by its Using block.
                                Case "Tables"
                                    'RegApps
                                    Using acRegAppTbl1 As RegAppTable = DrwDtb.RegAppTableId.GetObject(OpenMode.ForRead)
                                        For Each obj1 As ObjectId In acRegAppTbl1
                                            Using acRegAppTblRc As RegAppTableRecord = dbTrn.GetObject(obj1, OpenMode.ForRead)
                                                TablesDatLst.Add(String.Format("AppID¦{0}¦{1}", acRegAppTblRc.Name, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    'Blocks
                                    Using acBlkTbl1 As BlockTable = DrwDtb.BlockTableId.GetObject(OpenMode.ForRead)
                                        For Each obj1 As ObjectId In acBlkTbl1
                                            Using acBlkTblRc As BlockTableRecord = dbTrn.GetObject(obj1, OpenMode.ForRead)
                                                ' Block lines hold the name, then the
                                                ' attribute-definition, explodable, anonymous,
                                                ' dynamic and layout flags, then origin X, Y and Z
                                                ' and the comments, in that order.
                                                TablesDatLst.Add(String.Format("Block¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}", acBlkTblRc.Name, acBlkTblRc.HasAttributeDefinitions.ToString, acBlkTblRc.Explodable.ToString, acBlkTblRc.IsAnonymous.ToString, acBlkTblRc.IsDynamicBlock.ToString, acBlkTblRc.IsLayout.ToString, acBlkTblRc.Origin.X.ToString, acBlkTblRc.Origin.Y.ToString, acBlkTblRc.Origin.Z.ToString, acBlkTblRc.Comments, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    'Dim Styles
                                    Using acDimStyTa1 As DimStyleTable = DrwDtb.DimStyleTableId.GetObject(OpenMode.ForRead)
                                        For Each obj1 As ObjectId In acDimStyTa1
                                            Using acDimStyTaR1 As DimStyleTableRecord = dbTrn.GetObject(obj1, OpenMode.ForRead)
                                                TablesDatLst.Add(String.Format("DimStyle¦{0}¦{1}", acDimStyTaR1.Name, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    'Groups
                                    Using acDocDic2 As DBDictionary = dbTrn.GetObject(DrwDtb.GroupDictionaryId, OpenMode.ForRead)
                                        For Each grpEnt As DictionaryEntry In acDocDic2
                                            Using TstGrp1 As Group = CType(dbTrn.GetObject(CType(grpEnt.Value, ObjectId), OpenMode.ForRead), Group)
                                                TablesDatLst.Add(String.Format("Group¦{0}¦{1}¦{2}¦{3}¦{4}", TstGrp1.Name, TstGrp1.IsAnonymous.ToString, TstGrp1.NumEntities.ToString, TstGrp1.Selectable.ToString, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    'Layers
                                    Using Lyr1 As LayerTable = DrwDtb.LayerTableId.GetObject(OpenMode.ForRead)
                                        For Each obj1 As ObjectId In Lyr1
                                            Using LyrTbRc1 As LayerTableRecord = dbTrn.GetObject(obj1, OpenMode.ForRead)
                                                ' Each layer line includes the name of the layer's
                                                ' linetype, read from its linetype record, and its
                                                ' lineweight as text from
                                                ' SupGenWeights.WeightToString.
                                                Using LyrLinTblR As LinetypeTableRecord = dbTrn.GetObject(LyrTbRc1.LinetypeObjectId, OpenMode.ForRead)
                                                    TablesDatLst.Add(String.Format("Layer¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}¦{11}", LyrTbRc1.Name, LyrTbRc1.IsOff.ToString, LyrTbRc1.IsFrozen.ToString, LyrTbRc1.IsLocked.ToString, LyrTbRc1.Color.ColorNameForDisplay, LyrLinTblR.Name, SupGenWeights.WeightToString(LyrTbRc1.LineWeight, -1, False), LyrTbRc1.PlotStyleName, LyrTbRc1.IsPlottable.ToString, LyrTbRc1.Description, LyrTbRc1.IsUsed.ToString, DwgFil))
                                                End Using
                                            End Using
                                        Next
                                    End Using
                                    'Layouts
                                    Using acBlkTbl5 As BlockTable = DrwDtb.BlockTableId.GetObject(OpenMode.ForRead)
                                        For Each acObjIdLay1 As ObjectId In acBlkTbl5
                                            Using acBlkTblR1 As BlockTableRecord = CType(dbTrn.GetObject(acObjIdLay1, OpenMode.ForRead), BlockTableRecord)
                                                If acBlkTblR1.IsLayout Then
                                                    Using VtpLay1 As Layout = dbTrn.GetObject(acBlkTblR1.LayoutId, OpenMode.ForRead)
                                                        TablesDatLst.Add(String.Format("Layout¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}¦{11}¦{12}¦{13}¦{14}¦{15}¦{16}¦{17}¦{18}¦{19}¦{20}¦{21}", VtpLay1.LayoutName, VtpLay1.CanonicalMediaName, VtpLay1.CurrentStyleSheet, VtpLay1.CustomPrintScale.ToString, VtpLay1.DrawViewportsFirst.ToString, VtpLay1.PlotAsRaster.ToString, VtpLay1.PlotCentered.ToString, VtpLay1.PlotConfigurationName, VtpLay1.PlotHidden.ToString, VtpLay1.PlotOrigin.ToString, VtpLay1.PlotPaperMargins.ToString, VtpLay1.PlotPaperSize.ToString, VtpLay1.PlotPaperUnits.ToString, VtpLay1.PlotPlotStyles.ToString, VtpLay1.PlotRotation.ToString, VtpLay1.PlotSettingsName, VtpLay1.PlotWindowArea.ToString, VtpLay1.PlotWireframe.ToString, VtpLay1.PrintLineweights.ToString, VtpLay1.ScaleLineweights.ToString, VtpLay1.UseStandardScale.ToString, DwgFil))
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                    End Using
                                    'Line Types
                                    Using LinTbl2 As LinetypeTable = DrwDtb.LinetypeTableId.GetObject(OpenMode.ForRead)
                                        For Each RadLin1 As ObjectId In LinTbl2
                                            Using VtpLty2 As LinetypeTableRecord = dbTrn.GetObject(RadLin1, OpenMode.ForRead)
                                                TablesDatLst.Add(String.Format("Linetype¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}", VtpLty2.Name, VtpLty2.AsciiDescription, VtpLty2.Comments, VtpLty2.IsScaledToFit.ToString, VtpLty2.NumDashes.ToString, VtpLty2.PatternLength.ToString, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    'Properties
                                    TmpVar = ""
                                    ' All custom properties are joined into one field, one
                                    ' Key=Value per line, so the Properties record can contain
                                    ' line breaks.
                                    DocIns2 = New DatabaseSummaryInfoBuilder(DrwDtb.SummaryInfo)
                                    CustInfo = DocIns2.CustomPropertyTable
                                    For Each acDic In CustInfo
                                        TmpVar &= IIf(SupExtStrings.IsValid(TmpVar), vbNewLine, "") & acDic.Key & "=" & acDic.Value
                                    Next
                                    TablesDatLst.Add(String.Format("Properties¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}", DocIns2.Title, DocIns2.Subject, DocIns2.Author, DocIns2.Keywords, DocIns2.Comments, DocIns2.LastSavedBy, DocIns2.RevisionNumber, TmpVar, DwgFil))
                                    Using acDocDic As DBDictionary = dbTrn.GetObject(DrwDtb.TableStyleDictionaryId, OpenMode.ForRead)
                                        For Each acDicUse As DictionaryEntry In acDocDic
                                            Using TabSty As TableStyle = CType(dbTrn.GetObject(CType(acDicUse.Value, ObjectId), OpenMode.ForRead), TableStyle)
                                                TablesDatLst.Add(String.Format("TableStyle¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}", TabSty.Name, TabSty.FlowDirection.ToString, TabSty.HorizontalCellMargin.ToString, TabSty.IsHeaderSuppressed.ToString, TabSty.IsTitleSuppressed.ToString, TabSty.VerticalCellMargin.ToString, TabSty.Description, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using TxtSty2 As TextStyleTable = DrwDtb.TextStyleTableId.GetObject(OpenMode.ForRead)
                                        For Each txtStaId2 As ObjectId In TxtSty2
                                            Using SelTxtTabR3 As TextStyleTableRecord = dbTrn.GetObject(txtStaId2, OpenMode.ForRead)
                                                TablesDatLst.Add(String.Format("TextStyle¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}", SelTxtTabR3.Name, SelTxtTabR3.BigFontFileName, SelTxtTabR3.FileName, SelTxtTabR3.Font.ToString, SelTxtTabR3.IsShapeFile.ToString, SelTxtTabR3.IsVertical.ToString, SelTxtTabR3.ObliquingAngle.ToString, SelTxtTabR3.PriorSize.ToString, SelTxtTabR3.TextSize.ToString, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using acUcsTab1 As UcsTable = DrwDtb.UcsTableId.GetObject(OpenMode.ForRead)
                                        For Each acUcsTabId1 As ObjectId In acUcsTab1
                                            Using acUcsTabRc1 As UcsTableRecord = dbTrn.GetObject(acUcsTabId1, OpenMode.ForRead)
                                                TablesDatLst.Add(String.Format("UCS¦{0}¦{1}¦{2}¦{3}¦{4}", acUcsTabRc1.Name, acUcsTabRc1.Origin.ToString, acUcsTabRc1.XAxis.ToString, acUcsTabRc1.YAxis.ToString, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using acViwTab2 As ViewTable = DrwDtb.ViewTableId.GetObject(OpenMode.ForRead)
                                        For Each acVieId2 As ObjectId In acViwTab2
                                            Using acVieTabRcd1 As ViewTableRecord = dbTrn.GetObject(acVieId2, OpenMode.ForRead)
                                                LayNam = ""
                                                ' A view that is not tied to a layout reports an
                                                ' empty layout name.
                                                If acVieTabRcd1.Layout.IsValid Then
                                                    acLay1 = CType(dbTrn.GetObject(acVieTabRcd1.Layout, OpenMode.ForRead), Layout)
                                                    LayNam = acLay1.LayoutName
                                                End If
                                                TablesDatLst.Add(String.Format("View¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}", acVieTabRcd1.Name, acVieTabRcd1.CategoryName, acVieTabRcd1.IsPaperspaceView.ToString, acVieTabRcd1.IsUcsAssociatedToView.ToString, acVieTabRcd1.LayerState, LayNam, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using acBlkTbl6 As BlockTable = DrwDtb.BlockTableId.GetObject(OpenMode.ForRead)
                                        For Each acObjIdRec1 As ObjectId In acBlkTbl6
                                            Using acBlkTblR2 As BlockTableRecord = dbTrn.GetObject(acObjIdRec1, OpenMode.ForRead)
                                                ' Only records that come from external references
                                                ' produce Xref lines, each giving the name and the
                                                ' stored path.
                                                If acBlkTblR2.IsFromExternalReference Then TablesDatLst.Add(String.Format("Xref¦{0}¦{1}¦{2}", acBlkTblR2.Name, acBlkTblR2.PathName, DwgFil))
                                            End Using
                                        Next
                                    End Using
                            End Select
                        Next

                        ' Layers unlocked by Replace are relocked only when the drawing will be
                        ' saved. A layer renamed by a later command is not found under its
                        ' recorded name and stays unlocked.
                        If WrtFlg = True Then
                            If LayerRelock.Count > 0 Then
                                For Each ThwSam In LayerRelock
                                    If LayTbl.Has(ThwSam) Then
                                        lyd = CType(dbTrn.GetObject(LayTbl.Item(ThwSam), OpenMode.ForWrite), LayerTableRecord)
                                        lyd.IsLocked = True
                                    End If
                                Next
                            End If
                        End If
                        ' All commands share this one transaction, so their edits commit together.
                        ' If an exception skips Commit, the Dispose in Finally aborts every change
                        ' to this drawing. The Catch below rethrows, so the exception then leaves DoProcess
                        ' and no file is written.
                        dbTrn.Commit()
                        ' Without a change flag nothing is written; the drawing has only been
                        ' read.
                        If WrtFlg = True Then
                            If DwgBak.Checked = True Then
                                ' The backup is the drawing's own name with .bak in the same
                                ' folder, for example C:\Jobs\A101.bak. Any earlier backup is
                                ' deleted first because File.Copy does not overwrite an existing
                                ' file.
                                Dim DwgFilBak As String = System.IO.Path.GetDirectoryName(DwgFil) & "\" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & ".bak"
                                System.IO.File.Delete(DwgFilBak)
                                System.IO.File.Copy(DwgFil, DwgFilBak)
                            End If
                            ' Keeps the drawing's existing preview image in the saved file.
                            DrwDtb.RetainOriginalThumbnailBitmap = True
                            ' Saving goes to a .tmp file next to the drawing, and the original is
                            ' deleted and replaced by the temporary file only after SaveAs has
                            ' succeeded. DwgVer picks the save format; any text not listed saves
                            ' in the same format as 2013.
                            Dim DwgFilTmp As String = System.IO.Path.GetDirectoryName(DwgFil) & "\" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & ".tmp"
                            Select Case DwgVer.Text
                                Case "2000" : DrwDtb.SaveAs(DwgFilTmp, DwgVersion.AC1015)
                                Case "2004" : DrwDtb.SaveAs(DwgFilTmp, DwgVersion.AC1800)
                                Case "2007" : DrwDtb.SaveAs(DwgFilTmp, DwgVersion.AC1021)
                                Case "2010" : DrwDtb.SaveAs(DwgFilTmp, DwgVersion.AC1024)
                                Case "2013" : DrwDtb.SaveAs(DwgFilTmp, DwgVersion.AC1027)
                                Case "2018" : DrwDtb.SaveAs(DwgFilTmp, DwgVersion.AC1032)
                                Case Else : DrwDtb.SaveAs(DwgFilTmp, DwgVersion.AC1027)
                            End Select
                            System.IO.File.Delete(DwgFil)
                            System.IO.File.Move(DwgFilTmp, DwgFil)
                            ' With PreDat checked, the file gets back the write time read before
                            ' processing.
                            If PreDat.Checked = True Then System.IO.Directory.SetLastWriteTime(DwgFil, FilDat)
                            FilRes = "Processed, Drawing File Updated!"
                            FilSiz2 = FileLen(DwgFil)
                        Else
                            FilRes = "Processed, Drawing File Read!"
                        End If
                    Catch
                        ' Any exception from the commands or the save marks the run as stopped and
                        ' is rethrown unchanged; Finally still disposes the transaction and the
                        ' database.
                        IsProc = False
                        Throw
                    Finally
                        ' Disposing a transaction that was not committed aborts it. The database
                        ' is disposed for every drawing that was read.
                        If Not dbTrn Is Nothing Then dbTrn.Dispose()
                        DrwDtb.Dispose()
                        ' Returns from a stop request inside Try also pass through here, so IsProc
                        ' is cleared on those paths too.
                        If PrcAct = False Then IsProc = False
                    End Try
                End If

                ' Sizes are shown in whole KB, so 153600 bytes becomes "150KB". Skipped drawings
                ' show the same value in both columns.
                DwgLst.PrcLst.Rows(col).Cells(1).Value = Format(FilSiz1 / 1024, "0") & "KB"
                DwgLst.PrcLst.Rows(col).Cells(2).Value = Format(FilSiz2 / 1024, "0") & "KB"
                DwgLst.PrcLst.Rows(col).Cells(3).Value = FilRes

                ' Progress is the share of rows finished: after the third of eight rows, 3 / 8 *
                ' 100 = 37.5, which CInt rounds to 38.
                OvrBar.Value = CInt(((col + 1) / DwgLst.PrcLst.RowCount) * 100)

                DoEvents()

            Next


            ' Runs only when every row was handled, because a stop request or an exception leaves
            ' the method earlier.
            DwgLst.PrcLst.AutoResizeColumns()

            OvrBar.Value = 100

            ' Clears the in-progress flag after a complete run.
            IsProc = False

        Else

            ' Reached when the grid has no rows or CmdLst holds no commands.
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)

        End If

    End Sub

End Class
