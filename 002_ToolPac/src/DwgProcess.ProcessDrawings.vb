' Runs a batch of command actions over every drawing listed in the process grid, opening each file
' with the Teigha database engine and applying the chosen actions in command-list order inside one
' transaction per drawing. A drawing is saved back only when some action changed it. Form controls
' supply every option: the command list picks the actions, and grids, text boxes and check boxes
' hold their parameters. Report-style actions (Blocks, Extract, Tables) add text to shared lists
' or to the results box and leave the drawing alone. Each file's outcome, old and new size, and
' overall progress are written to the grid and the progress bar as that file finishes.
Imports System.Drawing.Printing

Imports gcad=Teigha.GraphicsInterface
Imports gi=Teigha.GraphicsInterface
Imports gs=Teigha.GraphicsSystem

Imports td=Teigha.DatabaseServices
Imports tg=Teigha.Geometry

Imports lm=Teigha.LayerManager
Imports se=Teigha.Runtime
Imports tc=Teigha.Colors

Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions


Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Drives the whole batch. If there is not at least one drawing row and one command, it only
    ''' shows a message. Otherwise it walks the rows from top to bottom. PrcAct is tested before
    ''' each file, before each command and again midway through Purge, so clearing it stops the run
    ''' at the next check. The drawing in progress is then left unsaved, because its transaction is
    ''' disposed without Commit.
    ''' </summary>
    Private Sub DoProcess()

        ' Both lists must be non-empty; And evaluates both sides, which costs nothing here since
        ' both are plain count reads.
        If DwgLst.PrcLst.Rows.Count > 0 And CmdLst.Items.Count > 0 Then
            ' The command names are copied into a separate list because the loop below writes
            ' CmdLst.Text and SelectedIndex to highlight the current step, and iterating a
            ' snapshot keeps that UI update apart from the enumeration.
            Dim CmdTmp As New List(Of String)
            For Each CmdStr As String In CmdLst.Items
                CmdTmp.Add(CmdStr)
            Next
            ' The include and exclude patterns for dictionary purging are parsed once per run, not
            ' once per drawing. Each comma-separated item is upper-cased so it can be compared
            ' with upper-cased dictionary keys, and an empty text box clears the list instead of
            ' producing one empty pattern. Example: *XREF*,^ACAD_ becomes the two items *XREF* and
            ' ^ACAD_.
            If PurDic.Checked AndAlso PurSpc.Checked Then
                If PurInc.Text.Length = 0 Then IncLst.Clear() Else IncLst = New List(Of String)(PurInc.Text.ToUpper.Split(","c))
                If PurExc.Text.Length = 0 Then ExcLst.Clear() Else ExcLst = New List(Of String)(PurExc.Text.ToUpper.Split(","c))
            End If
            ' IsProc marks the run as active; FilCtr counts files as they are reached, and FilTot
            ' is fixed to the row count at the start.
            IsProc = True
            FilCtr = 0 : FilTot = DwgLst.PrcLst.Rows.Count
            ' Each pass handles one grid row. Act collects the status text shown in column 3, and
            ' an Act still empty after the checks means the drawing may be opened.
            For Fx As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1
                FilCtr += 1 : Dim Act As String = "" : Dim DwgNew As Long
                ' When PrcAct is False the run ends here, before the next file is touched.
                ' Otherwise the row is selected and scrolled to the top of the view before
                ' DoEvents is called, so the grid shows which drawing is current.
                If Not PrcAct Then Exit Sub Else DwgLst.PrcLst.Rows(Fx).Selected = True : DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = Fx : DoEvents()
                ' Column 0 of each row holds the full drawing path. DwgFil is not a local, so its
                ' value is visible outside this loop while the file is processed.
                DwgFil = DwgLst.PrcLst.Rows(Fx).Cells(0).Value
                ' The pre-checks run in this order and the first match decides the skip reason:
                ' missing file, then a .dwl lock file beside the drawing, then the read-only
                ' attribute, then a version check. Example: for Jobs\A.dwg the lock check looks
                ' for Jobs\A.dwl.
                If Not IO.File.Exists(DwgFil) Then
                    Act = "Skipped, Drawing File Missing!"
                ElseIf IO.File.Exists(IO.Path.ChangeExtension(DwgFil, ".dwl")) Then
                    Act = "Skipped, Drawing Lock Found!"
                ElseIf (IO.File.GetAttributes(DwgFil) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                    Act = "Skipped, Drawing is Read Only!"
                ElseIf SupExtEditor.DwgVersInt(DwgFil) > SupExtEditor.DwgVersMax() Then
                    Act = "Skipped, Drawing Version Higher!"
                End If
                ' The starting size is read even for skipped files so both size columns can always
                ' be filled; a missing file reports 0. DwgNew starts equal to DwgOld and changes
                ' only after a successful save.
                Dim DwgOld As Long = If(IO.File.Exists(DwgFil), FileLen(DwgFil), 0) : DwgNew = DwgOld
                ' Only a file that passed every check reaches the engine. RewFlg starts False for
                ' each drawing and any action that changes the drawing sets it; it alone decides
                ' whether the drawing is saved.
                If Act.Length = 0 Then
                    Dim RewFlg As Boolean = False
                    ' Log lines go to a .log file with the drawing's base name in the same folder,
                    ' appended one line per logged change and only while CreLog is checked.
                    Dim LogFil As String = IO.Path.ChangeExtension(DwgFil, ".log")
                    ' The last-write time is captured before the file is read so it can be
                    ' restored after saving when PreDat is checked; Directory.GetLastWriteTime
                    ' also accepts a file path.
                    Dim DwgDat As DateTime = IO.Directory.GetLastWriteTime(DwgFil)
                    ' The database is created empty, with no default drawing and no document,
                    ' because ReadDwgFile fills it from disk. The Finally block disposes it on
                    ' every path, including an early Exit Sub.
                    Dim DwgObj As New td.Database(False, True)
                    Try
                    ' The file is opened with sharing that lets others read and write, with no
                    ' code-page conversion and no password.
                    DwgObj.ReadDwgFile(DwgFil, IO.FileShare.ReadWrite, False, Nothing)
                    ' Every action for this drawing shares this one transaction, so all changes
                    ' are committed together at the end. Leaving through Exit Sub or an exception
                    ' disposes it uncommitted and discards the changes.
                    Using DwgTrn As Teigha.DatabaseServices.Transaction = DwgObj.TransactionManager.StartTransaction
                        'Get the block table for this drawing
                        Dim DwgBlkTbl As td.BlockTable = DwgObj.BlockTableId.GetObject(td.OpenMode.ForRead)
                        ' The layer and linetype tables are opened once here and reused by the
                        ' Layer, Purge, Replace and States actions and by the relock step at the
                        ' end.
                        Dim DwgLayTbl As td.LayerTable = DwgObj.LayerTableId.GetObject(td.OpenMode.ForRead)
                        Dim DwgLinTbl As td.LinetypeTable = DwgObj.LinetypeTableId.GetObject(td.OpenMode.ForRead)
                        'Cycle through the command actions loaded into the listbox
                        LayerRelock.Clear()
                        ' Commands run in the order they appear in the command list. For example,
                        ' a Rename placed before a Purge renames first, and the purge then sees
                        ' the new names.
                        For Each CmdStr As String In CmdTmp
                            ' Setting the list text and index highlights the command being
                            ' applied. PrcAct is checked once per command, so a stop takes effect
                            ' between actions.
                            CmdLst.Text = CmdStr : If Not PrcAct Then Exit Sub
                            CmdLst.SelectedIndex = CmdLst.Items.IndexOf(CmdStr)
                            Select Case CmdStr
                                ' Blocks counts every block reference in every block table record.
                                ' That includes references nested inside other block definitions,
                                ' not only those in model and paper space. Counts build up in
                                ' BlocksCntDic across all drawings in the run, keyed by upper-case
                                ' name: two inserts of door in one file and one of DOOR in the
                                ' next leave DOOR at 3. This action never sets RewFlg.
                                Case "Blocks"
                                    For Each DwgBlkTblID As td.ObjectId In DwgBlkTbl
                                        Dim DwgBlkTblRec As td.BlockTableRecord = DwgTrn.GetObject(DwgBlkTblID, td.OpenMode.ForWrite)
                                        For Each DwgBlkRecID As td.ObjectId In DwgBlkTblRec
                                            Dim Dwgent As td.Entity = DwgTrn.GetObject(DwgBlkRecID, td.OpenMode.ForRead)
                                            If TypeOf Dwgent Is td.BlockReference Then
                                                Dim Dwgblk As td.BlockReference = CType(Dwgent, td.BlockReference)
                                                If Not BlocksCntDic.ContainsKey(Dwgblk.Name.ToUpper) Then
                                                    BlocksCntDic.Add(Dwgblk.Name.ToUpper, 1)
                                                Else
                                                    BlocksCntDic(Dwgblk.Name.ToUpper) += 1
                                                End If
                                                ' The definition record supplies the block name
                                                ' written at the start of the data line.
                                                Dim Dwgblkdef As td.BlockTableRecord = DwgTrn.GetObject(Dwgblk.BlockTableRecord, td.OpenMode.ForRead)
                                                ' For an insert that carries attributes, one line is
                                                ' added to BlocksDatLst: the upper-cased definition
                                                ' name, then each attribute as TAG§value, with pairs
                                                ' separated by ¦. SupExtStrings.IsValid on the text
                                                ' gathered so far decides whether a ¦ goes before
                                                ' the next pair.
                                                If Dwgblk.AttributeCollection.Count > 0 Then
                                                    Dim Blkatt As td.AttributeCollection = Dwgblk.AttributeCollection
                                                    Dim Sepstr As String = ""
                                                    For Each attID As td.ObjectId In Blkatt
                                                        Dim Dwgatt As td.AttributeReference = attID.GetObject(td.OpenMode.ForWrite)
                                                        Sepstr &= IIf(SupExtStrings.IsValid(Sepstr), "¦", "") : Sepstr &= Dwgatt.Tag.ToUpper & "§" & Dwgatt.TextString
                                                    Next
                                                    BlocksDatLst.Add(Dwgblkdef.Name.ToUpper & "¦" & Sepstr)
                                                End If
                                            End If
                                        Next
                                    Next
                                ' Delete takes the names to remove from DelBlkFld, one per line
                                ' and upper-cased. Splitting on both CR and LF with
                                ' RemoveEmptyEntries drops blank lines. Example: Door, CR LF,
                                ' Window, CR LF yields DOOR and WINDOW.
                                Case "Delete"
                                    Dim FndLst As New List(Of String)(DelBlkFld.Text.ToUpper.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))
                                    For Each DwgBlkTblID As td.ObjectId In DwgBlkTbl
                                        Dim DwgBlkTblRec As td.BlockTableRecord = DwgTrn.GetObject(DwgBlkTblID, td.OpenMode.ForWrite)
                                        For Each DwgBlkRecID As td.ObjectId In DwgBlkTblRec
                                            Dim Dwgent As td.Entity = DwgTrn.GetObject(DwgBlkRecID, td.OpenMode.ForRead)
                                            If TypeOf Dwgent Is td.BlockReference Then
                                                ' Inserts are erased only while DelBlkTog is
                                                ' checked. Without it nothing is erased here, though
                                                ' the definition purge below still runs if an
                                                ' earlier command already set RewFlg.
                                                If DelBlkTog.Checked Then
                                                    Dim Dwgblk As td.BlockReference = CType(Dwgent, td.BlockReference)
                                                    If FndLst.Contains(Dwgblk.Name.ToUpper) Then
                                                        ' Matching uses the insert's upper-cased name
                                                        ' against the list. The reference was opened for
                                                        ' read, so it is upgraded before Erase.
                                                        Dwgblk.UpgradeOpen() : Dwgblk.Erase() : RewFlg = True
                                                    End If
                                                End If
                                            End If
                                        Next
                                    Next
                                    ' Once the inserts are gone, the matching definitions are
                                    ' gathered and passed to Purge. Purge keeps in the collection
                                    ' only ids that nothing references any more, so a definition
                                    ' still in use, for example nested in another block, drops out
                                    ' and stays in the drawing.
                                    If RewFlg And FndLst.Count > 0 Then
                                        Dim BlkPrg As New td.ObjectIdCollection
                                        For Each DwgBlkTblID As td.ObjectId In DwgBlkTbl
                                            Dim DwgBlkRec As td.BlockTableRecord = DwgBlkTblID.GetObject(td.OpenMode.ForRead)
                                            If FndLst.Contains(DwgBlkRec.Name.ToUpper) Then BlkPrg.Add(DwgBlkTblID)
                                        Next
                                        DwgObj.Purge(BlkPrg)
                                        If BlkPrg.Count > 0 Then
                                            ' Each definition left after Purge is logged and
                                            ' erased. An erase that throws is ignored, so one
                                            ' failure does not stop the rest.
                                            For Each DwgBlkRecID As td.ObjectId In BlkPrg
                                                Dim DwgBlkPrg As td.BlockTableRecord = DwgBlkRecID.GetObject(td.OpenMode.ForWrite)
                                                If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Block inserts and definition {1} removed." & vbCrLf, Now.ToString, DwgBlkPrg.Name), True)
                                                Try
                                                    DwgBlkPrg.Erase()
                                                Catch Ex As System.Exception
                                                End Try
                                            Next
                                        End If
                                    End If
                                ' Extract writes a header of 60 dashes, the drawing path and
                                ' another 60 dashes to ExtractResults, then the text found in the
                                ' drawing, one item per line. Nothing in the drawing is changed.
                                Case "Extract"
                                    ExtractResults.Text &= StrDup(60, "-") & vbCrLf
                                    ExtractResults.Text &= DwgFil & vbCrLf
                                    ExtractResults.Text &= StrDup(60, "-") & vbCrLf
                                    ' Every block record is visited; the name tests below decide
                                    ' what, if anything, is read from each one.
                                    For Each DwgBlkTblID As td.ObjectId In DwgBlkTbl
                                        Dim DwgBlkTblRec As td.BlockTableRecord = DwgTrn.GetObject(DwgBlkTblID, td.OpenMode.ForWrite)
                                        Dim DwgBlkPap As Boolean = False
                                        ' Records whose upper-cased names start with *MODEL or
                                        ' *PAPER are the model and paper space blocks, and their
                                        ' contents are scanned for text. Records starting with *D
                                        ' are read only when ExtDim is checked, and only the MText
                                        ' inside them is taken.
                                        If DwgBlkTblRec.Name.ToUpper.StartsWith("*MODEL") Then
                                            DwgBlkPap = True
                                        ElseIf DwgBlkTblRec.Name.ToUpper.StartsWith("*PAPER") Then
                                            DwgBlkPap = True
                                        ElseIf DwgBlkTblRec.Name.ToUpper.StartsWith("*D") AndAlso ExtDim.Checked Then
                                            For Each DwgBlkRecID As td.ObjectId In DwgBlkTblRec
                                                Dim Dwgent As td.Entity = DwgTrn.GetObject(DwgBlkRecID, td.OpenMode.ForRead)
                                                If Dwgent.GetType.Name = "MText" Then
                                                    Dim DimTxt As String = CType(Dwgent, td.MText).Contents
                                                    ' A leading \A1; is cut off with Mid, which keeps
                                                    ' the characters from position 5 on. Example:
                                                    ' \A1;125 mm has length 11, so Mid(…, 5, 7) returns
                                                    ' 125 mm.
                                                    If DimTxt.StartsWith("\A1;") Then DimTxt = Mid(DimTxt, 5, Len(DimTxt) - 4)
                                                    ExtractResults.Text &= DimTxt & vbCrLf
                                                End If
                                            Next
                                        End If
                                        If DwgBlkPap Then
                                            For Each DwgBlkRecID As td.ObjectId In DwgBlkTblRec
                                                Dim Dwgent As td.Entity = DwgTrn.GetObject(DwgBlkRecID, td.OpenMode.ForRead)
                                                ' Entities are told apart by their exact runtime
                                                ' type name. A type with any other name falls
                                                ' through and adds nothing.
                                                Select Case Dwgent.GetType.Name
                                                    Case "BlockReference"
                                                        Dim BlkRef As td.BlockReference = Dwgent
                                                        If ExtAtt.Checked Then
                                                            ' With ExtAtt checked, every attributed insert
                                                            ' writes each attribute's value on its own line,
                                                            ' without its tag.
                                                            If BlkRef.AttributeCollection.Count > 0 Then
                                                                For Each dwtid As td.ObjectId In BlkRef.AttributeCollection
                                                                    Dim DwgTxt As td.AttributeReference = dwtid.GetObject(td.OpenMode.ForWrite)
                                                                    ExtractResults.Text &= DwgTxt.TextString & vbCrLf
                                                                Next
                                                            End If
                                                        End If
                                                    Case "Leader"
                                                        If ExtLea.Checked Then
                                                            ' The leader's annotation is read as MText. A leader
                                                            ' with no annotation, or with an annotation of
                                                            ' another type, throws, and the empty Catch skips
                                                            ' it.
                                                            Try
                                                                Dim Lea As td.Leader = Dwgent
                                                                Dim Dwtxt As td.MText = DwgTrn.GetObject(Lea.Annotation, td.OpenMode.ForRead)
                                                                ExtractResults.Text &= Dwtxt.Text & vbCrLf
                                                            Catch ex As System.Exception
                                                            End Try
                                                        End If
                                                    Case "MLeader"
                                                        If ExtLea.Checked Then
                                                            ' MLeader and MText write their Text property, which
                                                            ' is the plain text without formatting codes, unlike
                                                            ' Contents.
                                                            Dim Dwtxt As td.MText = CType(Dwgent, td.MLeader).MText
                                                            ExtractResults.Text &= Dwtxt.Text & vbCrLf
                                                        End If
                                                    Case "MText"
                                                        If ExtMtx.Checked Then
                                                            Dim Dwtxt As td.MText = CType(Dwgent, td.MText)
                                                            ExtractResults.Text &= Dwtxt.Text & vbCrLf
                                                        End If
                                                    Case "Table"
                                                        If ExtTbl.Checked Then
                                                            Dim Dwtxt As td.Table = CType(Dwgent, td.Table)
                                                        End If
                                                    Case "DBText"
                                                        If ExtTxt.Checked Then
                                                            ' Single-line text contributes its raw TextString.
                                                            Dim Dwtxt As String = CType(Dwgent, td.DBText).TextString
                                                            ExtractResults.Text &= Dwtxt & vbCrLf
                                                        End If
                                                End Select
                                            Next
                                        End If
                                    Next
                                    ' Summary info is read through a builder so each field is
                                    ' available as a property. Each checked box adds one line, in
                                    ' this fixed order. Every custom property follows as
                                    ' key=value, whatever the boxes say.
                                    Dim DwgInf As New td.DatabaseSummaryInfoBuilder(DwgObj.SummaryInfo)
                                    If ExtTit.Checked Then ExtractResults.Text &= DwgInf.Title & vbCrLf
                                    If ExtSub.Checked Then ExtractResults.Text &= DwgInf.Subject & vbCrLf
                                    If ExtAut.Checked Then ExtractResults.Text &= DwgInf.Author & vbCrLf
                                    If ExtKey.Checked Then ExtractResults.Text &= DwgInf.Keywords & vbCrLf
                                    If ExtCom.Checked Then ExtractResults.Text &= DwgInf.Comments & vbCrLf
                                    If ExtLsb.Checked Then ExtractResults.Text &= DwgInf.LastSavedBy & vbCrLf
                                    If ExtRev.Checked Then ExtractResults.Text &= DwgInf.RevisionNumber & vbCrLf
                                    For Each CusPrp As Collections.DictionaryEntry In DwgInf.CustomPropertyTable
                                        Dim CusPrpStr As String = CusPrp.Key & "=" & CusPrp.Value
                                        ExtractResults.Text &= CusPrpStr & vbCrLf
                                    Next
                                ' Layer reads one LayerPrcGrd row per existing layer: the layer
                                ' name is in column 0 and the changes are in columns 1 to 10. An
                                ' empty cell leaves that property alone, and a row naming a layer
                                ' absent from this drawing is skipped.
                                Case "Layer"
                                    For Rx As Integer = 0 To LayerPrcGrd.RowCount - 1
                                        ' Column meanings: 1 new name, 2 on state, 3 frozen, 4
                                        ' locked, 5 colour, 6 linetype, 7 lineweight, 8 plot style
                                        ' name, 9 plottable, 10 description.
                                        Dim OldLayNam As String = LayerPrcGrd(0, Rx).Value
                                        Dim NewLayNam As String = LayerPrcGrd(1, Rx).Value
                                        Dim NewLayStt As String = LayerPrcGrd(2, Rx).Value
                                        Dim NewLayFre As String = LayerPrcGrd(3, Rx).Value
                                        Dim NewLayLck As String = LayerPrcGrd(4, Rx).Value
                                        Dim NewLayCol As String = LayerPrcGrd(5, Rx).Value
                                        Dim NewLayLtp As String = LayerPrcGrd(6, Rx).Value
                                        Dim NewLayLwt As String = LayerPrcGrd(7, Rx).Value
                                        Dim NewLayPst As String = LayerPrcGrd(8, Rx).Value
                                        Dim Npp As String = LayerPrcGrd(9, Rx).Value
                                        Dim Ndt As String = LayerPrcGrd(10, Rx).Value
                                        If DwgLayTbl.Has(OldLayNam) Then
                                            ' The layer record is opened for write once, and all
                                            ' requested changes are applied to it in column order.
                                            Dim DwgLaySet As td.LayerTableRecord = DwgTrn.GetObject(DwgLayTbl.Item(OldLayNam), td.OpenMode.ForWrite)
                                            ' A rename goes ahead only when no layer already has
                                            ' the new name. Otherwise a failure line is echoed,
                                            ' and the remaining columns are still applied to the
                                            ' layer under its old name.
                                            If Not String.IsNullOrEmpty(NewLayNam) Then
                                                If Not DwgLayTbl.Has(NewLayNam) Then
                                                    DwgLaySet.Name = NewLayNam
                                                Else
                                                    EchoString(ActEdt, "Layer Rename [" & OldLayNam & "] to [" & NewLayNam & "] Failed", True)
                                                End If
                                            End If
                                            ' Column 2 holds the desired visibility: N turns the
                                            ' layer off and any other non-empty text turns it on.
                                            ' Columns 3 and 4 read the other way round: Y freezes
                                            ' or locks, and any other text thaws or unlocks.
                                            If Not String.IsNullOrEmpty(NewLayStt) Then DwgLaySet.IsOff = IIf(NewLayStt = "N", True, False)
                                            If Not String.IsNullOrEmpty(NewLayFre) Then DwgLaySet.IsFrozen = IIf(NewLayFre = "Y", True, False)
                                            If Not String.IsNullOrEmpty(NewLayLck) Then DwgLaySet.IsLocked = IIf(NewLayLck = "Y", True, False)
                                            ' A colour containing commas is read as red,green,blue
                                            ' and applied only when there are exactly three parts;
                                            ' CByte requires each part to be in 0 to 255. A plain
                                            ' number is taken as an index colour. Example:
                                            ' 255,128,0 sets a true colour, 7 sets index colour 7,
                                            ' and 255,128 is ignored.
                                            If Not String.IsNullOrEmpty(NewLayCol) Then
                                                If NewLayCol.Contains(",") Then
                                                    Dim Rgbary As New List(Of String)(NewLayCol.Split(","))
                                                    If Rgbary.Count = 3 Then DwgLaySet.Color = tc.Color.FromRgb(CByte(Rgbary(0)), CByte(Rgbary(1)), CByte(Rgbary(2)))
                                                ElseIf IsNumeric(NewLayCol) Then
                                                    DwgLaySet.Color = tc.Color.FromColorIndex(tc.ColorMethod.ByAci, CShort(NewLayCol))
                                                End If
                                            End If
                                            ' The linetype table is upgraded to write, because
                                            ' loading a linetype adds a record to it. CONTINUOUS
                                            ' is fetched through SymbolUtilityServices, and any
                                            ' other name already in the table is used directly.
                                            If Not String.IsNullOrEmpty(NewLayLtp) Then
                                                If Not DwgLinTbl.IsWriteEnabled Then DwgLinTbl.UpgradeOpen()
                                                If DwgLinTbl.Has(NewLayLtp) Then
                                                    If NewLayLtp.ToUpper = "CONTINUOUS" Then
                                                        DwgLaySet.LinetypeObjectId = td.SymbolUtilityServices.GetLinetypeContinuousId(DwgObj)
                                                    Else
                                                        DwgLaySet.LinetypeObjectId = DwgLinTbl.Item(NewLayLtp)
                                                    End If
                                                Else
                                                    ' A linetype missing from the drawing is loaded by
                                                    ' name from ACAD.LIN and assigned if the load added
                                                    ' it. Any load error is ignored, so an unknown name
                                                    ' leaves the layer's linetype unchanged.
                                                    Try
                                                        DwgObj.LoadLineTypeFile(NewLayLtp, "ACAD.LIN")
                                                        If DwgLinTbl.Has(NewLayLtp) Then DwgLaySet.LinetypeObjectId = DwgLinTbl.Item(NewLayLtp)
                                                    Catch ex As System.Exception
                                                    End Try
                                                End If
                                            End If
                                            ' The grid text goes through WeightIndex and the
                                            ' result is cast to td.LineWeight.
                                            If Not String.IsNullOrEmpty(NewLayLwt) Then DwgLaySet.LineWeight = CType(WeightIndex(NewLayLwt), td.LineWeight)
                                            If Not String.IsNullOrEmpty(NewLayPst) Then DwgLaySet.PlotStyleName = NewLayPst
                                            ' Only Y or N, in either case, changes the plot
                                            ' setting; any other text leaves it as it was.
                                            If Not String.IsNullOrEmpty(Npp) Then
                                                If Npp.ToUpper = "Y" Then DwgLaySet.IsPlottable = True
                                                If Npp.ToUpper = "N" Then DwgLaySet.IsPlottable = False
                                            End If
                                            If Not String.IsNullOrEmpty(Ndt) Then
                                                DwgLaySet.Description = Ndt
                                            End If
                                            ' The drawing is marked as changed for every matched
                                            ' row, even one whose cells were all empty.
                                            RewFlg = True
                                        End If
                                    Next
                                ' PropSet overwrites each summary field whose box is checked with
                                ' the text from its box, after passing it through PrpGetString.
                                ' Fields whose box is unchecked keep their current values.
                                Case "PropSet"
                                    Dim DwgInf As New td.DatabaseSummaryInfoBuilder(DwgObj.SummaryInfo)
                                    If PrpTit.Checked Then DwgInf.Title = PrpGetString(PrpFL1.Text)
                                    If PrpSub.Checked Then DwgInf.Subject = PrpGetString(PrpFL2.Text)
                                    If PrpAut.Checked Then DwgInf.Author = PrpGetString(PrpFL3.Text)
                                    If PrpKey.Checked Then DwgInf.Keywords = PrpGetString(PrpFL4.Text)
                                    If PrpCom.Checked Then DwgInf.Comments = PrpGetString(PrpFL5.Text)
                                    If PrpHlb.Checked Then DwgInf.HyperlinkBase = PrpGetString(PrpFL6.Text)
                                    If PrpLsb.Checked Then DwgInf.LastSavedBy = PrpGetString(PrpFL7.Text)
                                    If PrpRev.Checked Then DwgInf.RevisionNumber = PrpGetString(PrpFL8.Text)
                                    ' Custom properties come from PrpGrd. The loop stops one row
                                    ' short of RowCount, so the grid's last row is never read, and
                                    ' the block runs only when there is more than one row.
                                    If PrpGrd.RowCount > 1 Then
                                        Dim CusPrt As System.Collections.IDictionary = DwgInf.CustomPropertyTable
                                        For Vx As Integer = 0 To PrpGrd.RowCount - 2
                                            Dim Flg As Boolean = False
                                            Dim VarNam As String = PrpGrd(0, Vx).Value
                                            Dim VarVal As String = PrpGrd(1, Vx).Value
                                            VarVal = PrpGetString(VarVal)
                                            ' Names are matched without regard to case, so an
                                            ' existing property keeps its stored spelling.
                                            ' Example: with Client already present, a row named
                                            ' CLIENT updates Client instead of adding a second
                                            ' entry.
                                            For Each Str As String In CusPrt.Keys
                                                If Str.ToUpper = VarNam.ToUpper Then VarNam = Str : Flg = True : Exit For
                                            Next
                                            If Flg Then
                                                CusPrt(VarNam) = VarVal
                                            Else
                                                CusPrt.Add(VarNam, VarVal)
                                            End If
                                        Next
                                    End If
                                    ' The builder's changes reach the drawing only when a new
                                    ' summary object is built from it and assigned back to
                                    ' SummaryInfo.
                                    DwgObj.SummaryInfo = DwgInf.ToDatabaseSummaryInfo
                                    RewFlg = True
                                ' Purge runs each checked option in the order written below, all
                                ' inside this drawing's transaction. Direct erasures come first.
                                ' Table records to purge are then gathered into OldCol and purged
                                ' together in repeated passes, and layers come last.
                                Case "Purge"
                                    ' Named-object dictionary entries are chosen either all at
                                    ' once (PurAll) or by pattern (PurSpc). Keys are collected
                                    ' first and removed after the loop, because the dictionary
                                    ' cannot change while it is being enumerated.
                                    If PurDic.Checked Then
                                        Dim DwgDic As td.DBDictionary = DwgTrn.GetObject(DwgObj.NamedObjectsDictionaryId, td.OpenMode.ForWrite)
                                        Dim DelKey As New List(Of String)
                                        For Each devent As System.Collections.DictionaryEntry In DwgDic
                                            Dim Flg As Boolean = False
                                            If PurAll.Checked Then
                                                Flg = True
                                            ElseIf PurSpc.Checked Then
                                                ' An item wrapped in asterisks is a plain substring
                                                ' test; any other item is a regular expression
                                                ' matched against the upper-cased key. Example:
                                                ' *XREF* trims to XREF and matches MY_XREF_DATA by
                                                ' substring, while ^ACAD_ matches keys starting with
                                                ' ACAD_. A lone * trims to an empty string, which
                                                ' every key contains.
                                                For Each Fnd As String In IncLst
                                                    If Fnd.StartsWith("*") AndAlso Fnd.EndsWith("*") Then
                                                        Fnd = Fnd.Substring(1, Math.Max(Fnd.Length - 2, 0))
                                                        If devent.Key.ToString.ToUpper.Contains(Fnd) Then Flg = True : Exit For
                                                    Else
                                                        ' Empty items, such as those from a doubled comma,
                                                        ' are skipped, because an empty regular expression
                                                        ' would match every key.
                                                        If Fnd.Length > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch(devent.Key.ToString.ToUpper, Fnd) Then Flg = True : Exit For
                                                    End If
                                                Next
                                                ' Exclusions are tested after inclusions and
                                                ' override them, so a key caught by both is kept.
                                                For Each Fnd As String In ExcLst
                                                    If Fnd.StartsWith("*") AndAlso Fnd.EndsWith("*") Then
                                                        Fnd = Fnd.Substring(1, Math.Max(Fnd.Length - 2, 0))
                                                        If devent.Key.ToString.ToUpper.Contains(Fnd) Then Flg = False : Exit For
                                                    Else
                                                        If System.Text.RegularExpressions.Regex.IsMatch(devent.Key.ToString.ToUpper, Fnd) Then Flg = False : Exit For
                                                    End If
                                                Next
                                            End If
                                            If Flg Then DelKey.Add(devent.Key.ToString)
                                        Next
                                        For Each DelStr As String In DelKey
                                            DwgDic.Remove(DelStr) : RewFlg = True
                                        Next
                                    End If
                                    ' Block records with an empty name are renamed to BLANK_
                                    ' followed by the DateTimeKey result, and each rename is
                                    ' logged when CreLog is checked.
                                    If PurBla.Checked Then
                                        Dim BlaBlkTbl As td.BlockTable = DwgObj.BlockTableId.GetObject(td.OpenMode.ForRead)
                                        For Each DwgBlkTblID As td.ObjectId In BlaBlkTbl
                                            Dim DwgBlkTrc As td.BlockTableRecord = DwgTrn.GetObject(DwgBlkTblID, td.OpenMode.ForRead)
                                            If DwgBlkTrc.Name = "" Then
                                                DwgBlkTrc.UpgradeOpen()
                                                DwgBlkTrc.Name = "BLANK_" & DateTimeKey(Nothing)
                                                RewFlg = True
                                                If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Blank block renamed to {1}" & vbCrLf, Now.ToString, DwgBlkTrc.Name), True)
                                            End If
                                        Next
                                    End If
                                    ' For each block record that has an extension dictionary, its
                                    ' draw-order table is erased, which drops any custom display
                                    ' order in that space.
                                    If PurDot.Checked Then
                                        For Each DwgBlkTblID As td.ObjectId In DwgBlkTbl
                                            Dim DwgBlkTblRec As td.BlockTableRecord = DwgBlkTblID.GetObject(td.OpenMode.ForRead)
                                            If Not DwgBlkTblRec.ExtensionDictionary.IsValid Then Continue For
                                            Dim DwgDirTbl As td.DrawOrderTable = DwgBlkTblRec.DrawOrderTableId.GetObject(td.OpenMode.ForWrite)
                                            DwgDirTbl.Erase() : RewFlg = True
                                        Next
                                    End If
                                    ' Layer filters are removed from the top level of the filter
                                    ' tree. The index runs backwards so that removing one filter
                                    ' does not shift those still to be visited, and filters that
                                    ' do not allow deletion stay. The tree is assigned back to
                                    ' LayerFilters so the removals are stored in the drawing.
                                    If PurFlt.Checked Then
                                        Dim LayFil As lm.LayerFilter = Nothing
                                        Dim LayFlt As lm.LayerFilterTree = DwgObj.LayerFilters
                                        Dim LayFcl As lm.LayerFilterCollection = LayFlt.Root.NestedFilters
                                        For Ix As Integer = LayFcl.Count - 1 To 0 Step -1
                                            LayFil = LayFcl.Item(Ix)
                                            If LayFil.AllowDelete Then LayFcl.Remove(LayFil) : RewFlg = True
                                        Next
                                        DwgObj.LayerFilters = LayFlt
                                    End If
                                    ' Every saved layer state is deleted by key.
                                    ' LayerStatesDictionaryId(True) creates the dictionary if the
                                    ' drawing has none, and the loop then simply finds no entries.
                                    If PurSta.Checked Then
                                        Dim MngLyr As td.LayerStateManager = DwgObj.LayerStateManager
                                        Dim DwgDct As td.DBDictionary = DwgTrn.GetObject(DwgObj.LayerStateManager.LayerStatesDictionaryId(True), td.OpenMode.ForRead)
                                        For Each LayDic As Collections.DictionaryEntry In DwgDct
                                            MngLyr.DeleteLayerState(LayDic.Key) : RewFlg = True
                                        Next
                                    End If
                                    ' When the registered application RAK exists, every layer's
                                    ' XData is set to a buffer holding only that application name,
                                    ' which clears any data stored under it on each layer.
                                    If PurLmn.Checked Then
                                        Dim RegApp As td.RegAppTable = DwgTrn.GetObject(DwgObj.RegAppTableId, td.OpenMode.ForRead)
                                        If RegApp.Has("RAK") Then
                                            Dim AppBuf As td.ResultBuffer = New td.ResultBuffer()
                                            AppBuf.Add(New td.TypedValue(CInt(td.DxfCode.ExtendedDataRegAppName), "RAK"))
                                            Dim LayTbl As td.LayerTable = DwgObj.LayerTableId.GetObject(td.OpenMode.ForRead)
                                            For Each LayID As td.ObjectId In LayTbl
                                                Dim LayTblRec As td.LayerTableRecord = DwgTrn.GetObject(LayID, td.OpenMode.ForWrite)
                                                LayTblRec.XData = AppBuf
                                            Next
                                            RewFlg = True
                                        End If
                                    End If
                                    ' Only entities directly in model and paper space are checked,
                                    ' and any entity on a locked layer is passed over. PurEmp
                                    ' erases empty text; PurZer tries every other entity as a
                                    ' curve.
                                    If PurEmp.Checked Or PurZer.Checked Then
                                        For Each DwgBlkTblID As td.ObjectId In DwgBlkTbl
                                            Dim DwgBlkTblRec As td.BlockTableRecord = DwgTrn.GetObject(DwgBlkTblID, td.OpenMode.ForWrite)
                                            If DwgBlkTblRec.Name.ToUpper.StartsWith("*MODEL") Or DwgBlkTblRec.Name.ToUpper.StartsWith("*PAPER") Then
                                                For Each DwgBlkRecID As td.ObjectId In DwgBlkTblRec
                                                    Dim Dwgent As td.Entity = DwgTrn.GetObject(DwgBlkRecID, td.OpenMode.ForRead)
                                                    ' The entity's layer is looked up by name. This
                                                    ' check comes before the type test, so content on
                                                    ' locked layers is never erased by either option.
                                                    If CType(DwgTrn.GetObject(DwgLayTbl.Item(Dwgent.Layer), td.OpenMode.ForRead), td.LayerTableRecord).IsLocked Then Continue For
                                                    Select Case Dwgent.GetType.Name
                                                        Case "DBText"
                                                            If PurEmp.Checked Then
                                                                Dim DwgTxt As td.DBText = Dwgent
                                                                If DwgTxt.TextString = "" Then DwgTxt.UpgradeOpen() : DwgTxt.Erase() : RewFlg = True
                                                            End If
                                                        Case "MText"
                                                            If PurEmp.Checked Then
                                                                Dim MtxTxt As td.MText = Dwgent
                                                                ' MText counts as empty when its contents are empty
                                                                ' or consist only of the \A1; prefix.
                                                                If MtxTxt.Contents = "" Or MtxTxt.Contents = "\A1;" Then MtxTxt.UpgradeOpen() : MtxTxt.Erase() : RewFlg = True
                                                            End If
                                                        Case Else
                                                            If PurZer.Checked Then
                                                                Try
                                                                    ' An entity that is not a curve makes the cast
                                                                    ' throw, and the empty Catch skips it. A curve whose
                                                                    ' length at its end parameter is zero is erased; for
                                                                    ' example, a line that starts and ends at 10,10,0
                                                                    ' has length 0.
                                                                    Dim Curve As td.Curve = CType(Dwgent, td.Curve)
                                                                    If Curve.GetDistanceAtParameter(Curve.EndParam) = 0 Then Dwgent.UpgradeOpen() : Dwgent.Erase() : RewFlg = True
                                                                Catch ex As System.Exception
                                                                End Try
                                                            End If
                                                    End Select
                                                Next
                                            End If
                                        Next
                                    End If
                                    ' A stop request is honoured here, between the direct erasures
                                    ' and the group, page-setup and table purges.
                                    If Not PrcAct Then Exit Sub
                                    ' Groups with no members are erased whenever PurGrp is
                                    ' checked; PurGrA extends this to every group.
                                    If PurGrp.Checked Then
                                        Dim DwgGrpDic As td.DBDictionary = DwgTrn.GetObject(DwgObj.GroupDictionaryId, td.OpenMode.ForWrite)
                                        For Each DwgDicEnt As Collections.DictionaryEntry In DwgGrpDic
                                            Dim DwgGrpEnt As td.Group = DwgTrn.GetObject(DwgDicEnt.Value, td.OpenMode.ForWrite)
                                            If DwgGrpEnt.NumEntities = 0 Then
                                                DwgGrpEnt.Erase() : RewFlg = True
                                            ElseIf PurGrA.Checked Then
                                                DwgGrpEnt.Erase() : RewFlg = True
                                            End If
                                        Next
                                    End If
                                    ' Every page setup in the plot-settings dictionary is removed.
                                    ' Their ids are collected first so the dictionary is not
                                    ' changed while it is enumerated.
                                    If PurPcf.Checked Then
                                        Dim PcfDic As td.DBDictionary = DwgTrn.GetObject(DwgObj.PlotSettingsDictionaryId, td.OpenMode.ForWrite)
                                        Dim PcfIds As New List(Of td.ObjectId)
                                        For Each DwgDicEnt As Collections.DictionaryEntry In PcfDic
                                            Dim DwgPsc As td.PlotSettings = DwgTrn.GetObject(DwgDicEnt.Value, td.OpenMode.ForRead)
                                            PcfIds.Add(DwgPsc.Id)
                                        Next
                                        For Each PcfId As td.ObjectId In PcfIds
                                            PcfDic.Remove(PcfId) : RewFlg = True
                                        Next
                                    End If
                                    ' OldCol gathers the table records to purge from each checked
                                    ' table.
                                    Dim OldCol As New td.ObjectIdCollection
                                    If PurAid.Checked Then
                                        Dim RegApp As td.RegAppTable = DwgTrn.GetObject(DwgObj.RegAppTableId, td.OpenMode.ForRead)
                                        For Each RegAppId As td.ObjectId In RegApp
                                            Dim RegRec As td.RegAppTableRecord = DwgTrn.GetObject(RegAppId, td.OpenMode.ForRead)
                                            ' Dependent records are those that come from external
                                            ' references. They join the set only when PurDep is
                                            ' also checked, and the same rule applies to blocks,
                                            ' dimension styles, linetypes, text styles, UCSs and
                                            ' views below.
                                            If Not RegRec.IsDependent Then
                                                OldCol.Add(RegAppId)
                                            Else
                                                If PurDep.Checked Then OldCol.Add(RegAppId)
                                            End If
                                        Next
                                    End If
                                    ' Annotation scales come from the ACDB_ANNOTATIONSCALES
                                    ' context collection. Each scale's UniqueIdentifier is turned
                                    ' into an ObjectId so it can join the purge set.
                                    If PurAnn.Checked Then
                                        Dim AntMng As td.ObjectContextManager = DwgObj.ObjectContextManager
                                        If AntMng IsNot Nothing Then
                                            Dim AntCol As td.ObjectContextCollection = AntMng.GetContextCollection("ACDB_ANNOTATIONSCALES")
                                            If AntCol IsNot Nothing Then
                                                For Each AntRec As td.ObjectContext In AntCol
                                                    If TypeOf AntRec Is td.AnnotationScale Then
                                                        OldCol.Add(New td.ObjectId(AntRec.UniqueIdentifier))
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                    ' Every block record is offered; Purge later drops from the
                                    ' set any that are still referenced.
                                    If PurBlk.Checked Then
                                        Dim BlkTbl As td.BlockTable = DwgObj.BlockTableId.GetObject(td.OpenMode.ForRead)
                                        For Each BlkId As td.ObjectId In BlkTbl
                                            Dim BlkRec As td.BlockTableRecord = DwgTrn.GetObject(BlkId, td.OpenMode.ForRead)
                                            If Not BlkRec.IsDependent Then
                                                OldCol.Add(BlkId)
                                            Else
                                                If PurDep.Checked Then OldCol.Add(BlkId)
                                            End If
                                        Next
                                    End If
                                    If PurDim.Checked Then
                                        Dim DimTbl As td.DimStyleTable = DwgTrn.GetObject(DwgObj.DimStyleTableId, td.OpenMode.ForRead)
                                        For Each DimSid As td.ObjectId In DimTbl
                                            Dim DimSrc As td.DimStyleTableRecord = DwgTrn.GetObject(DimSid, td.OpenMode.ForRead)
                                            If Not DimSrc.IsDependent Then
                                                OldCol.Add(DimSid)
                                            Else
                                                If PurDep.Checked Then OldCol.Add(DimSid)
                                            End If
                                        Next
                                    End If
                                    If PurLtp.Checked Then
                                        Dim LtpTbl As td.LinetypeTable = DwgTrn.GetObject(DwgObj.LinetypeTableId, td.OpenMode.ForRead)
                                        For Each LtpDid As td.ObjectId In LtpTbl
                                            Dim LtpDsc As td.LinetypeTableRecord = DwgTrn.GetObject(LtpDid, td.OpenMode.ForRead)
                                            If Not LtpDsc.IsDependent Then
                                                OldCol.Add(LtpDid)
                                            Else
                                                If PurDep.Checked Then OldCol.Add(LtpDid)
                                            End If
                                        Next
                                    End If
                                    If PurSty.Checked Then
                                        Dim StyTbl As td.TextStyleTable = DwgTrn.GetObject(DwgObj.TextStyleTableId, td.OpenMode.ForRead)
                                        For Each StyDid As td.ObjectId In StyTbl
                                            Dim StyDsc As td.TextStyleTableRecord = DwgTrn.GetObject(StyDid, td.OpenMode.ForRead)
                                            If Not StyDsc.IsDependent Then
                                                OldCol.Add(StyDid)
                                            Else
                                                If PurDep.Checked Then OldCol.Add(StyDid)
                                            End If
                                        Next
                                    End If
                                    If PurUcs.Checked Then
                                        Dim UcsTbl As td.UcsTable = DwgTrn.GetObject(DwgObj.UcsTableId, td.OpenMode.ForRead)
                                        For Each LucID As td.ObjectId In UcsTbl
                                            Dim UcsSid As td.UcsTableRecord = DwgTrn.GetObject(LucID, td.OpenMode.ForRead)
                                            If Not UcsSid.IsDependent Then
                                                OldCol.Add(LucID)
                                            Else
                                                If PurDep.Checked Then OldCol.Add(LucID)
                                            End If
                                        Next
                                    End If
                                    If PurVue.Checked Then
                                        Dim VueTbl As td.ViewTable = DwgTrn.GetObject(DwgObj.ViewTableId, td.OpenMode.ForRead)
                                        For Each VueDid As td.ObjectId In VueTbl
                                            Dim VueDsc As td.ViewTableRecord = DwgTrn.GetObject(VueDid, td.OpenMode.ForRead)
                                            If Not VueDsc.IsDependent Then
                                                OldCol.Add(VueDid)
                                            Else
                                                If PurDep.Checked Then OldCol.Add(VueDid)
                                            End If
                                        Next
                                    End If
                                    ' Purging runs in passes, because erasing one record can leave
                                    ' another unreferenced; for example, a text style used only by
                                    ' a dimension style purged in the same pass. Each pass copies
                                    ' the candidates, lets Purge cut the set down to unreferenced
                                    ' ids, erases those, drops them from the copy, and retries
                                    ' with what is left. The loop ends when a pass finds nothing
                                    ' purgeable or after 25 passes.
                                    If OldCol.Count > 0 Then
                                        Dim PgeCnt As Integer = 0 : Dim PgeSkp As Boolean = False
                                        Do
                                            PgeCnt += 1
                                            Dim PgeTmp As New td.ObjectIdCollection
                                            For Each PgeID As td.ObjectId In OldCol
                                                PgeTmp.Add(PgeID)
                                            Next
                                            ' Purge changes OldCol in place, leaving only ids that
                                            ' nothing references.
                                            DwgObj.Purge(OldCol)
                                            If OldCol.Count > 0 Then
                                                For Each DwgEntID As td.ObjectId In OldCol
                                                    Dim DwgEnt As td.DBObject = DwgTrn.GetObject(DwgEntID, td.OpenMode.ForWrite)
                                                    ' An erase that throws is ignored. That id stays in
                                                    ' PgeTmp and is offered again in the next pass.
                                                    Try
                                                        DwgEnt.Erase() : PgeTmp.Remove(DwgEntID) : RewFlg = True
                                                    Catch Ex As System.Exception
                                                    End Try
                                                Next
                                                ' The next pass starts from the ids not yet erased:
                                                ' those Purge held back and those whose erase
                                                ' failed.
                                                OldCol.Clear()
                                                For Each DwgEntID As td.ObjectId In PgeTmp
                                                    OldCol.Add(DwgEntID)
                                                Next
                                            Else
                                                PgeSkp = True
                                            End If
                                            ' The 25-pass cap bounds the loop even when the same
                                            ' ids keep failing to erase.
                                            If PgeCnt >= 25 Then PgeSkp = True
                                        Loop Until PgeSkp
                                    End If
                                    ' Layers are purged last, so layers freed by the erasures
                                    ' above can go too. The layer ids are appended to OldCol and
                                    ' purged once, and each id Purge leaves is erased.
                                    If PurLay.Checked Then
                                        For Each LayId As td.ObjectId In DwgLayTbl
                                            Dim LayRec As td.LayerTableRecord = DwgTrn.GetObject(LayId, td.OpenMode.ForRead)
                                            If Not LayRec.IsDependent Then
                                                OldCol.Add(LayId)
                                            Else
                                                If PurDep.Checked Then OldCol.Add(LayId)
                                            End If
                                        Next
                                        DwgObj.Purge(OldCol)
                                        For Each LayId As td.ObjectId In OldCol
                                            DwgTrn.GetObject(LayId, td.OpenMode.ForWrite).Erase() : RewFlg = True
                                        Next
                                        RewFlg = True
                                    End If
                                ' Redefine reads one RedGrd row per block: column 0 is the block
                                ' name and column 1 a drawing path, and rows whose file is missing
                                ' are skipped silently. The source drawing is read into a separate
                                ' database and inserted under that block name, replacing the
                                ' block's definition in this drawing.
                                Case "Redefine"
                                    For Rx As Integer = 0 To RedGrd.RowCount - 1
                                        Dim BlkNam As String = RedGrd(0, Rx).Value
                                        Dim Drw As String = RedGrd(1, Rx).Value
                                        If IO.File.Exists(Drw) Then
                                            Dim InsIdc As td.ObjectId = td.ObjectId.Null
                                            ' Using disposes the source database as soon as the
                                            ' insert is done. A failure to read or insert is
                                            ' echoed and leaves InsIdc as Null, so the attribute
                                            ' rebuild below does not run for that row.
                                            Using DwgSub As New td.Database(False, False)
                                                Try
                                                    DwgSub.ReadDwgFile(Drw, IO.FileShare.Read, True, "")
                                                    ' The returned id is the block definition named
                                                    ' BlkNam in this drawing, used below to reach its
                                                    ' references.
                                                    InsIdc = DwgObj.Insert(BlkNam, DwgSub, False)
                                                    If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Block {1} redefined from drawing {2}" & vbCrLf, Now.ToString, BlkNam, Drw), True)
                                                    RewFlg = True
                                                Catch Ex As System.Exception
                                                    EchoString(ActEdt, "DS> Error Redefining [" & BlkNam & "] in [" & DwgFil & "]", True)
                                                End Try
                                            End Using
                                            ' With RedIns checked, every reference to the new
                                            ' definition has its attributes rebuilt from the
                                            ' definition's attribute definitions. Old values carry
                                            ' over by tag, and old widths and positions optionally
                                            ' carry over too.
                                            If InsIdc.IsValid AndAlso RedIns.Checked Then
                                                Dim InsRec As td.BlockTableRecord = InsIdc.GetObject(td.OpenMode.ForWrite, False, True)
                                                ' Only references to this exact definition are
                                                ' returned. The False, True arguments to GetObject
                                                ' refuse erased objects and allow opening on locked
                                                ' layers.
                                                Dim RedIdc As td.ObjectIdCollection = InsRec.GetBlockReferenceIds(True, False)
                                                For Each RedId As td.ObjectId In RedIdc
                                                    Dim RedRec As td.BlockReference = RedId.GetObject(td.OpenMode.ForWrite, False, True)
                                                    ' GetAttributes captures the current values before
                                                    ' the old attribute references are erased; lookups
                                                    ' into it below use upper-case tags.
                                                    Dim BlkAtt As Dictionary(Of String, String) = GetAttributes(RedRec)
                                                    ' Only inserts that already had attributes are
                                                    ' rebuilt. An insert with none gets no attributes,
                                                    ' even if the new definition defines some.
                                                    If RedRec.AttributeCollection.Count > 0 Then
                                                        ' Width and position are remembered per tag,
                                                        ' ignoring case: the MText width for MText
                                                        ' attributes, and the width factor and insertion
                                                        ' point for single-line ones. A repeated tag on one
                                                        ' insert makes Add throw.
                                                        Dim BlkWid As New Dictionary(Of String, Double)(System.StringComparer.OrdinalIgnoreCase)
                                                        Dim BlkPos As New Dictionary(Of String, tg.Point3d)(System.StringComparer.OrdinalIgnoreCase)
                                                        For Each AttId As td.ObjectId In RedRec.AttributeCollection
                                                            Dim AttRef As td.AttributeReference = AttId.GetObject(td.OpenMode.ForWrite, False, True)
                                                            If AttRef.IsMTextAttribute Then
                                                                Dim Mtx As td.MText = AttRef.MTextAttribute
                                                                BlkWid.Add(AttRef.Tag, Mtx.Width)
                                                            Else
                                                                BlkWid.Add(AttRef.Tag, AttRef.WidthFactor)
                                                                BlkPos.Add(AttRef.Tag, AttRef.Position)
                                                            End If
                                                            ' Every old attribute reference is erased, so the
                                                            ' insert is rebuilt only from the new definition's
                                                            ' attributes.
                                                            AttRef.Erase()
                                                        Next
                                                        ' Each attribute definition in the new block becomes
                                                        ' a fresh attribute reference placed through the
                                                        ' insert's BlockTransform, so it follows the
                                                        ' insert's position, scale and rotation.
                                                        For Each EntId As td.ObjectId In InsRec
                                                            Dim Ent As td.Entity = DwgTrn.GetObject(EntId, td.OpenMode.ForWrite, False, True)
                                                            If TypeOf Ent Is td.AttributeDefinition Then
                                                                Using AtdRec As td.AttributeDefinition = CType(Ent, td.AttributeDefinition)
                                                                    Using AtrRec As New td.AttributeReference
                                                                        ' Database defaults are set first so the new
                                                                        ' reference starts from this drawing's defaults
                                                                        ' before copying from the definition.
                                                                        AtrRec.SetDatabaseDefaults(DwgObj)
                                                                        AtrRec.SetAttributeFromBlock(AtdRec, RedRec.BlockTransform)
                                                                        ' An old value is restored only when one exists for
                                                                        ' the tag; otherwise the new attribute keeps the
                                                                        ' definition's default text.
                                                                        If BlkAtt.ContainsKey(AtrRec.Tag.ToUpper) AndAlso BlkAtt(AtrRec.Tag.ToUpper) IsNot Nothing Then
                                                                            ' The host's working database is switched to this
                                                                            ' drawing while the text is set and the alignment
                                                                            ' adjusted, then switched back, so those steps run
                                                                            ' against the drawing that owns the attribute.
                                                                            Dim OldDwg As td.Database = td.HostApplicationServices.WorkingDatabase
                                                                            td.HostApplicationServices.WorkingDatabase = DwgObj
                                                                            AtrRec.TextString = BlkAtt(AtrRec.Tag.ToUpper)
                                                                            AtrRec.AdjustAlignment(DwgObj)
                                                                            td.HostApplicationServices.WorkingDatabase = OldDwg
                                                                            ' With RedWid checked, the old width is put back:
                                                                            ' the MText width for MText attributes and the width
                                                                            ' factor otherwise. Example: an old width factor of
                                                                            ' 0.8 replaces the definition's 1.0.
                                                                            If RedWid.Checked Then
                                                                                If BlkWid.ContainsKey(AtrRec.Tag) Then
                                                                                    If AtrRec.IsMTextAttribute Then
                                                                                        Dim Mtx As td.MText = AtrRec.MTextAttribute
                                                                                        Mtx.Width = BlkWid(AtrRec.Tag)
                                                                                        AtrRec.MTextAttribute = Mtx
                                                                                    Else
                                                                                        AtrRec.WidthFactor = BlkWid(AtrRec.Tag)
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                            ' With RedPos checked, the new attribute is moved by
                                                                            ' the vector from its computed position to the old
                                                                            ' one. Only single-line attributes stored a
                                                                            ' position, and SupExtPoint3d.IsValid must accept
                                                                            ' it. Example: new at 5,2,0 and old at 6,2,0 gives a
                                                                            ' move of 1,0,0.
                                                                            If RedPos.Checked Then
                                                                                If BlkPos.ContainsKey(AtrRec.Tag) AndAlso SupExtPoint3d.IsValid(BlkPos(AtrRec.Tag)) Then
                                                                                    Dim NewPnt As tg.Point3d = AtrRec.Position
                                                                                    Dim Vct As tg.Vector3d = NewPnt.GetVectorTo(BlkPos(AtrRec.Tag))
                                                                                    AtrRec.TransformBy(tg.Matrix3d.Displacement(Vct))
                                                                                End If
                                                                            End If
                                                                            RewFlg = True
                                                                        End If
                                                                        ' The attribute is appended to the insert and
                                                                        ' registered with the transaction, then its fields
                                                                        ' are updated against the insert. The log line
                                                                        ' records the final tag and text.
                                                                        RedRec.AttributeCollection.AppendAttribute(AtrRec)
                                                                        DwgTrn.AddNewlyCreatedDBObject(AtrRec, True)
                                                                        AtrRec.FieldUpdate(RedRec.ObjectId)
                                                                        If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Block {1}, Attribute Tag {2}, value {3} added to insert." & vbCrLf, Now.ToString, BlkNam, AtrRec.Tag, AtrRec.TextString), True)
                                                                    End Using
                                                                End Using
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            End If

                                        End If
                                    Next
                                ' Rename reads one RenGrd row per object: the type, the old name
                                ' and the new name. For symbol tables the rename happens only when
                                ' the old name exists and the new one is free, so a clash is
                                ' skipped silently. Groups and layouts are matched without regard
                                ' to case, and any error from their rename is ignored.
                                Case "Rename"
                                    For Rx As Integer = 0 To RenGrd.RowCount - 1
                                        Dim RenTyp As String = RenGrd(0, Rx).Value
                                        Dim OldNam As String = RenGrd(1, Rx).Value
                                        Dim NewNam As String = RenGrd(2, Rx).Value
                                        Select Case RenTyp
                                            Case "Block"
                                                Dim BlkTbl As td.BlockTable = DwgObj.BlockTableId.GetObject(td.OpenMode.ForRead)
                                                If BlkTbl.Has(OldNam) Then
                                                    If Not BlkTbl.Has(NewNam) Then
                                                        Dim BlkRec As td.BlockTableRecord = CType(DwgTrn.GetObject(BlkTbl(OldNam), td.OpenMode.ForWrite), td.BlockTableRecord)
                                                        BlkRec.Name = NewNam : RewFlg = True
                                                    End If
                                                End If
                                            Case "DimStyle"
                                                Dim DimTbl As td.DimStyleTable = DwgObj.DimStyleTableId.GetObject(td.OpenMode.ForRead)
                                                If DimTbl.Has(OldNam) Then
                                                    If Not DimTbl.Has(NewNam) Then
                                                        Dim DimRec As td.DimStyleTableRecord = CType(DwgTrn.GetObject(DimTbl(OldNam), td.OpenMode.ForWrite), td.DimStyleTableRecord)
                                                        DimRec.Name = NewNam : RewFlg = True
                                                    End If
                                                End If
                                            Case "Group"
                                                Dim DwgGrpDwg As td.DBDictionary = DwgTrn.GetObject(DwgObj.GroupDictionaryId, td.OpenMode.ForRead)
                                                For Each DwgDicEnt As Collections.DictionaryEntry In DwgGrpDwg
                                                    Dim DwgGrp As td.Group = DwgTrn.GetObject(DwgDicEnt.Value, td.OpenMode.ForWrite)
                                                    If DwgGrp.Name.ToUpper = OldNam.ToUpper Then
                                                        Try
                                                            DwgGrp.Name = NewNam
                                                            RewFlg = True
                                                        Catch Ex As System.Exception
                                                        End Try
                                                    End If
                                                Next
                                            Case "Layer"
                                                Dim LayTbl As td.LayerTable = DwgObj.LayerTableId.GetObject(td.OpenMode.ForRead)
                                                If LayTbl.Has(OldNam) Then
                                                    If Not LayTbl.Has(NewNam) Then
                                                        Dim LayRec As td.LayerTableRecord = CType(DwgTrn.GetObject(LayTbl(OldNam), td.OpenMode.ForWrite), td.LayerTableRecord)
                                                        LayRec.Name = NewNam : RewFlg = True
                                                    End If
                                                End If
                                            ' Layouts are reached through block records flagged
                                            ' IsLayout, and the Model layout is never renamed.
                                            Case "Layout"
                                                Dim BlkTbl As td.BlockTable = DwgObj.BlockTableId.GetObject(td.OpenMode.ForRead)
                                                For Each BlkTblRec As td.ObjectId In BlkTbl
                                                    Dim BlkRec As td.BlockTableRecord = CType(DwgTrn.GetObject(BlkTblRec, td.OpenMode.ForRead), td.BlockTableRecord)
                                                    If BlkRec.IsLayout Then
                                                        Dim LayOut As td.Layout = CType(DwgTrn.GetObject(BlkRec.LayoutId, td.OpenMode.ForWrite), td.Layout)
                                                        If Not LayOut.LayoutName.ToUpper = "MODEL" Then
                                                            If LayOut.LayoutName.ToUpper = OldNam.ToUpper Then
                                                                Try
                                                                    LayOut.LayoutName = NewNam
                                                                    RewFlg = True
                                                                Catch ex As System.Exception
                                                                End Try
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            Case "Linetype"
                                                Dim LinTbl As td.LinetypeTable = DwgObj.LinetypeTableId.GetObject(td.OpenMode.ForRead)
                                                If LinTbl.Has(OldNam) Then
                                                    If Not LinTbl.Has(NewNam) Then
                                                        Dim LinRec As td.LinetypeTableRecord = CType(DwgTrn.GetObject(LinTbl(OldNam), td.OpenMode.ForWrite), td.LinetypeTableRecord)
                                                        LinRec.Name = NewNam : RewFlg = True
                                                    End If
                                                End If
                                            Case "TextStyle"
                                                Dim StyTbl As td.TextStyleTable = DwgObj.TextStyleTableId.GetObject(td.OpenMode.ForRead)
                                                If StyTbl.Has(OldNam) Then
                                                    If Not StyTbl.Has(NewNam) Then
                                                        Dim StyRec As td.TextStyleTableRecord = CType(DwgTrn.GetObject(StyTbl(OldNam), td.OpenMode.ForWrite), td.TextStyleTableRecord)
                                                        StyRec.Name = NewNam : RewFlg = True
                                                    End If
                                                End If
                                            Case "UCS"
                                                Dim UcsTbl As td.UcsTable = DwgObj.UcsTableId.GetObject(td.OpenMode.ForRead)
                                                If UcsTbl.Has(OldNam) Then
                                                    If Not UcsTbl.Has(NewNam) Then
                                                        Dim UcsRec As td.UcsTableRecord = CType(DwgTrn.GetObject(UcsTbl(OldNam), td.OpenMode.ForWrite), td.UcsTableRecord)
                                                        UcsRec.Name = NewNam : RewFlg = True
                                                    End If
                                                End If
                                            Case "View"
                                                Dim ViwTbl As td.ViewTable = DwgObj.ViewTableId.GetObject(td.OpenMode.ForRead)
                                                If ViwTbl.Has(OldNam) Then
                                                    If Not ViwTbl.Has(NewNam) Then
                                                        Dim ViwRec As td.ViewTableRecord = CType(DwgTrn.GetObject(ViwTbl(OldNam), td.OpenMode.ForWrite), td.ViewTableRecord)
                                                        ViwRec.Name = NewNam : RewFlg = True
                                                    End If
                                                End If
                                        End Select
                                    Next
                                ' Repath first notes which resource kinds (Shape, Style, Image,
                                ' Xref) appear in column 0 of RepathPrcGrd, then rewrites paths
                                ' only for those kinds. In each row, column 1 is the new path and
                                ' columns 2 and 3 are the search and replace texts handed to
                                ' StrRepPos.
                                Case "Repath"
                                    Dim DwgShp As Boolean, DwgSty As Boolean, DwgImg As Boolean, DwgXrf As Boolean
                                    For Rx As Short = 0 To RepathPrcGrd.RowCount - 1
                                        If RepathPrcGrd(0, Rx).Value = "Shape" Then DwgShp = True
                                        If RepathPrcGrd(0, Rx).Value = "Style" Then DwgSty = True
                                        If RepathPrcGrd(0, Rx).Value = "Image" Then DwgImg = True
                                        If RepathPrcGrd(0, Rx).Value = "Xref" Then DwgXrf = True
                                    Next
                                    If DwgImg Or DwgXrf Then
                                        ' Image and Xref paths are found by visiting every entity
                                        ' in every block record. An xref is reached through each
                                        ' of its inserts, and each matching grid row is applied in
                                        ' turn, so several rows can change the same path one after
                                        ' another.
                                        For Each BlkID As td.ObjectId In DwgBlkTbl
                                            Dim BlkTrc As td.BlockTableRecord = DwgTrn.GetObject(BlkID, td.OpenMode.ForWrite)
                                            For Each EntID As td.ObjectId In BlkTrc
                                                Dim Ent As td.Entity = DwgTrn.GetObject(EntID, td.OpenMode.ForRead)
                                                Select Case Ent.GetType.Name
                                                    Case "BlockReference"
                                                        For Rx As Short = 0 To RepathPrcGrd.RowCount - 1
                                                            If CStr(RepathPrcGrd(0, Rx).Value) = "Xref" Then
                                                                Dim Xrf As td.BlockReference = CType(Ent, td.BlockReference)
                                                                Dim BrcTrc As td.BlockTableRecord = DwgTrn.GetObject(Xrf.BlockTableRecord, td.OpenMode.ForWrite)
                                                                If BrcTrc.IsFromExternalReference Then
                                                                    Dim NewPth As String = RepathPrcGrd(1, Rx).Value
                                                                    Dim SrcStr As String = RepathPrcGrd(2, Rx).Value
                                                                    Dim RepStr As String = RepathPrcGrd(3, Rx).Value
                                                                    Dim BrcSrc As String = BrcTrc.PathName
                                                                    Dim BrcDst As String = StrRepPos(BrcSrc, SrcStr, RepStr, NewPth)
                                                                    ' The new path is stored only when it differs from
                                                                    ' the old one ignoring case, so a row that changes
                                                                    ' nothing neither logs nor marks the drawing for
                                                                    ' saving.
                                                                    If Not BrcDst.ToUpper = BrcSrc.ToUpper Then
                                                                        BrcTrc.PathName = BrcDst
                                                                        If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Xref {1}, path changed from {2} to {3}" & vbCrLf, Now.ToString, BrcTrc.Name, BrcSrc, BrcDst), True)
                                                                        RewFlg = True
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                    Case "RasterImage"
                                                        For Rx As Short = 0 To RepathPrcGrd.RowCount - 1
                                                            If CStr(RepathPrcGrd(0, Rx).Value) = "Image" Then
                                                                Dim IMG As td.RasterImage = CType(Ent, td.RasterImage)
                                                                Dim IMD As td.RasterImageDef = DwgTrn.GetObject(IMG.ImageDefId, td.OpenMode.ForWrite, False)
                                                                Dim NewPth As String = RepathPrcGrd(1, Rx).Value
                                                                Dim SrcStr As String = RepathPrcGrd(2, Rx).Value
                                                                Dim RepStr As String = RepathPrcGrd(3, Rx).Value
                                                                Dim IMGsrc As String = IMD.SourceFileName
                                                                Dim IMGDst As String = StrRepPos(IMGsrc, SrcStr, RepStr, NewPth)
                                                                If Not IMGDst.ToUpper = IMGsrc.ToUpper Then
                                                                    IMD.SourceFileName = IMGDst
                                                                    If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Image {1}, path changed from {2} to {3}" & vbCrLf, Now.ToString, System.IO.Path.GetFileNameWithoutExtension(IMGDst), IMGsrc, IMGDst), True)
                                                                    RewFlg = True
                                                                End If
                                                            End If
                                                        Next
                                                End Select
                                            Next
                                        Next
                                    End If
                                    ' Style and Shape rows both apply to every text style's font
                                    ' file name. IsShapeFile is not consulted, so both row kinds
                                    ' treat all styles alike.
                                    If DwgShp Or DwgSty Then
                                        Dim TxtTbl As td.TextStyleTable = DwgObj.TextStyleTableId.GetObject(td.OpenMode.ForRead)
                                        For Each TxtId As td.ObjectId In TxtTbl
                                            ' Each text style is opened for write once, and all
                                            ' Style and Shape rows are applied to it in grid
                                            ' order.
                                            Dim TxtRec As td.TextStyleTableRecord = DwgTrn.GetObject(TxtId, td.OpenMode.ForWrite)
                                            For Rx As Short = 0 To RepathPrcGrd.RowCount - 1
                                                Dim StyTyp As String = RepathPrcGrd(0, Rx).Value
                                                If StyTyp = "Style" Or StyTyp = "Shape" Then
                                                    Dim NewPth As String = RepathPrcGrd(1, Rx).Value
                                                    Dim SrcStr As String = RepathPrcGrd(2, Rx).Value
                                                    Dim RepStr As String = RepathPrcGrd(3, Rx).Value
                                                    Dim StxSrc As String = TxtRec.FileName
                                                    Dim StxDst As String = StrRepPos(StxSrc, SrcStr, RepStr, NewPth)
                                                    If Not StxDst.ToUpper = StxSrc.ToUpper Then
                                                        TxtRec.FileName = StxDst
                                                        If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Style {1}, path changed from {2} to {3}" & vbCrLf, Now.ToString, TxtRec.Name, StxSrc, StxDst), True)
                                                        RewFlg = True
                                                    End If
                                                End If
                                            Next
                                        Next

                                    End If
                                ' Replace gets the rule list for each object kind from
                                ' ReplaceRules, where * holds the rules applied to every entity.
                                ' Before any rule runs, locked layers are unlocked and recorded in
                                ' LayerRelock. Any layer or linetype a rule names is then created
                                ' or loaded.
                                Case "Replace"
                                    Dim RprAll As List(Of RepRec) = ReplaceRules("*")
                                    Dim RprArc As List(Of RepRec) = ReplaceRules("ObjArc")
                                    Dim RprBrf As List(Of RepRec) = ReplaceRules("ObjBlockReference")
                                    Dim RprAtt As List(Of RepRec) = ReplaceRules("ObjAttribute")
                                    Dim RprCir As List(Of RepRec) = ReplaceRules("ObjCircle")
                                    Dim RprDim As List(Of RepRec) = ReplaceRules("ObjDimension")
                                    Dim RprEll As List(Of RepRec) = ReplaceRules("ObjEllipse")
                                    Dim RprFac As List(Of RepRec) = ReplaceRules("ObjFace")
                                    Dim RprHtc As List(Of RepRec) = ReplaceRules("ObjHatch")
                                    Dim RprIMG As List(Of RepRec) = ReplaceRules("ObjRasterImage")
                                    Dim RprLea As List(Of RepRec) = ReplaceRules("ObjLeader")
                                    Dim RprLin As List(Of RepRec) = ReplaceRules("ObjLine")
                                    Dim RprMln As List(Of RepRec) = ReplaceRules("ObjMline")
                                    Dim RprMle As List(Of RepRec) = ReplaceRules("ObjMLeader")
                                    Dim RprMtx As List(Of RepRec) = ReplaceRules("ObjMText")
                                    Dim RprPl2 As List(Of RepRec) = ReplaceRules("Obj2dPolyline")
                                    Dim RprPl3 As List(Of RepRec) = ReplaceRules("Obj3dPolyline")
                                    Dim RprPol As List(Of RepRec) = ReplaceRules("ObjPolyline")
                                    Dim RprPnt As List(Of RepRec) = ReplaceRules("ObjPoint")
                                    Dim RprRay As List(Of RepRec) = ReplaceRules("ObjRay")
                                    Dim RprReg As List(Of RepRec) = ReplaceRules("ObjRegion")
                                    Dim RprSld As List(Of RepRec) = ReplaceRules("ObjSolid")
                                    Dim RprSl3 As List(Of RepRec) = ReplaceRules("Obj3dSolid")
                                    Dim RprSpl As List(Of RepRec) = ReplaceRules("ObjSpline")
                                    Dim RprTbl As List(Of RepRec) = ReplaceRules("ObjTable")
                                    Dim RprTxt As List(Of RepRec) = ReplaceRules("ObjText")
                                    Dim RprXln As List(Of RepRec) = ReplaceRules("ObjXline")
                                    'if a layer is locked
                                    For Each LayId As td.ObjectId In DwgLayTbl
                                        Dim LayRec As td.LayerTableRecord = DwgTrn.GetObject(LayId, td.OpenMode.ForRead)
                                        ' Dependent layers stay locked. Unlocked names are
                                        ' relocked just before commit, but only if the drawing
                                        ' changed; an unchanged drawing is never saved, so the
                                        ' unlocking never reaches the file.
                                        If Not LayRec.IsDependent AndAlso LayRec.IsLocked Then
                                            LayerRelock.Add(LayRec.Name)
                                            LayRec.UpgradeOpen()
                                            LayRec.IsLocked = False
                                        End If
                                    Next
                                    ' Each rule's RepDat holds entries separated by ¦, and each
                                    ' entry has parts separated by ». Part 0 names the property
                                    ' and part 2 holds the target value. Example: Layer»x»WALLS
                                    ' asks for layer WALLS, which is created with default settings
                                    ' if it is missing.
                                    For Each ReplaceEntry As RepRec In ReplaceData
                                        For Each RepEntry As String In ReplaceEntry.RepDat.Split("¦")
                                            Dim RepCmps As String() = RepEntry.Split("»")
                                            Select Case RepCmps(0)
                                                Case "Layer"
                                                    If Not DwgLayTbl.Has(RepCmps(2)) Then
                                                        Dim NewLayer As New td.LayerTableRecord
                                                        NewLayer.Name = RepCmps(2)
                                                        If Not DwgLayTbl.IsWriteEnabled Then DwgLayTbl.UpgradeOpen()
                                                        DwgLayTbl.Add(NewLayer)
                                                        DwgTrn.AddNewlyCreatedDBObject(NewLayer, True)
                                                        If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Layer {1} Added" & vbCrLf, Now.ToString, RepCmps(2)), True)
                                                    End If
                                                ' A missing linetype is loaded by name from
                                                ' ACAD.LIN, and a failed load is ignored.
                                                Case "Linetype"
                                                    If Not DwgLinTbl.Has(RepCmps(2)) Then
                                                        Try
                                                            DwgLinTbl.Database.LoadLineTypeFile(RepCmps(2), "ACAD.LIN")
                                                            If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Linetype {1} Loaded" & vbCrLf, Now.ToString, RepCmps(2)), True)
                                                        Catch ex As System.Exception
                                                        End Try
                                                    End If
                                            End Select
                                        Next
                                    Next
                                    ' Every entity in every block record is tested, which covers
                                    ' block definitions as well as model and paper space. Rules
                                    ' under * run first for every entity; then the entity's
                                    ' runtime type name selects a type-specific list.
                                    For Each DwgBlkTblID As td.ObjectId In DwgBlkTbl
                                        Dim DwgBlkTblRec As td.BlockTableRecord = DwgTrn.GetObject(DwgBlkTblID, td.OpenMode.ForWrite)
                                        'process changes on objects inside blocks and paperspaces
                                        For Each DwgBlkRecID As td.ObjectId In DwgBlkTblRec
                                            Dim Dwgent As td.Entity = DwgTrn.GetObject(DwgBlkRecID, td.OpenMode.ForRead)
                                            If RprAll.Count > 0 Then
                                                For Each RepObj As RepRec In RprAll
                                                    If ReplaceEval(Dwgent, RepObj) Then RewFlg = True
                                                Next
                                            End If
                                            Select Case Dwgent.GetType.Name
                                                Case "BlockReference"
                                                    Dim DwgBlkEnt As td.BlockReference = CType(Dwgent, td.BlockReference)
                                                    Dim DwgBlkDef As td.BlockTableRecord = DwgTrn.GetObject(DwgBlkEnt.BlockTableRecord, td.OpenMode.ForRead)
                                                    If RprBrf.Count > 0 Then
                                                        For Each RepObj As RepRec In RprBrf
                                                            If ReplaceEval(Dwgent, RepObj) Then RewFlg = True
                                                        Next
                                                    End If
                                                    ' Attribute rules may name a block. If any BlockName
                                                    ' entry in any attribute rule differs from this
                                                    ' insert's definition name, all attribute rules are
                                                    ' skipped for this insert. Example: rules limited to
                                                    ' TITLE leave the attributes of a DOOR insert
                                                    ' untouched.
                                                    If RprAtt.Count > 0 Then
                                                        Dim AttFlg As Boolean = True
                                                        For Each RepObj As RepRec In RprAtt
                                                            For Each RepEntry As String In RepObj.RepDat.Split("¦")
                                                                Dim RepCmps As String() = RepEntry.Split("»")
                                                                If RepCmps(0) = "BlockName" Then
                                                                    If RepCmps(2).ToUpper <> DwgBlkDef.Name.ToUpper Then AttFlg = False
                                                                End If
                                                            Next
                                                        Next
                                                        If AttFlg Then
                                                            If DwgBlkEnt.AttributeCollection.Count > 0 Then
                                                                Dim RepAtt As td.AttributeCollection = DwgBlkEnt.AttributeCollection
                                                                For Each RepAttID As td.ObjectId In RepAtt
                                                                    Dim RepAttRef As td.AttributeReference = RepAttID.GetObject(td.OpenMode.ForWrite)
                                                                    For Each RepObj As RepRec In RprAtt
                                                                        ' After a rule changes an attribute, its alignment
                                                                        ' is recomputed with this drawing as the working
                                                                        ' database, and the previous working database is
                                                                        ' then restored.
                                                                        If ReplaceEval(RepAttRef, RepObj) Then
                                                                            Dim OldDwg As td.Database = td.HostApplicationServices.WorkingDatabase
                                                                            td.HostApplicationServices.WorkingDatabase = DwgObj
                                                                            RepAttRef.AdjustAlignment(DwgObj)
                                                                            td.HostApplicationServices.WorkingDatabase = OldDwg
                                                                            RewFlg = True
                                                                        End If
                                                                    Next
                                                                Next
                                                            End If
                                                        End If
                                                    End If
                                                ' MLeader rules whose FndDat begins with MText.
                                                ' apply to the leader's MText after that prefix is
                                                ' removed from both FndDat and RepDat. The MText
                                                ' taken from the leader is written back after a
                                                ' change. All other MLeader rules apply to the
                                                ' leader itself.
                                                Case "MLeader"
                                                    If RprMle.Count > 0 Then
                                                        Dim DwgMle As td.MLeader = CType(Dwgent, td.MLeader)
                                                        For Each RepObj As RepRec In RprMle
                                                            If RepObj.FndDat.StartsWith("MText.") Then
                                                                Dim DwgMtx As td.MText = DwgMle.MText
                                                                RepObj.FndDat = RepObj.FndDat.Replace("MText.", "")
                                                                RepObj.RepDat = RepObj.RepDat.Replace("MText.", "")
                                                                If ReplaceEval(DwgMtx, RepObj) Then
                                                                    DwgMle.UpgradeOpen()
                                                                    DwgMle.MText = DwgMtx
                                                                    RewFlg = True
                                                                End If
                                                            Else
                                                                If ReplaceEval(Dwgent, RepObj) Then RewFlg = True
                                                            End If
                                                        Next
                                                    End If
                                                ' Remaining entities pick their rule list by exact
                                                ' runtime type name. Any other type whose name
                                                ' contains Dimension, such as RotatedDimension or
                                                ' AlignedDimension, uses the dimension rules, and
                                                ' unlisted types get no rules.
                                                Case Else
                                                    Dim TstLst As List(Of RepRec) = Nothing
                                                    Select Case Dwgent.GetType.Name
                                                        Case "Arc" : TstLst = RprArc
                                                        Case "Circle" : TstLst = RprCir
                                                        Case "Ellipse" : TstLst = RprEll
                                                        Case "Face" : TstLst = RprFac
                                                        Case "Hatch" : TstLst = RprHtc
                                                        Case "Leader" : TstLst = RprLea
                                                        Case "Line" : TstLst = RprLin
                                                        Case "Mline" : TstLst = RprMln
                                                        Case "MText" : TstLst = RprMtx
                                                        Case "DBPoint" : TstLst = RprPnt
                                                        Case "Polyline" : TstLst = RprPol
                                                        Case "Polyline2d" : TstLst = RprPl2
                                                        Case "Polyline3d" : TstLst = RprPl3
                                                        Case "RasterImage" : TstLst = RprIMG
                                                        Case "Ray" : TstLst = RprRay
                                                        Case "Region" : TstLst = RprReg
                                                        Case "Solid" : TstLst = RprSld
                                                        Case "Solid3d" : TstLst = RprSl3
                                                        Case "Spline" : TstLst = RprSpl
                                                        Case "Table" : TstLst = RprTbl
                                                        Case "DBText" : TstLst = RprTxt
                                                        Case "Xline" : TstLst = RprXln
                                                        Case Else
                                                            If Dwgent.GetType.Name.Contains("Dimension") Then TstLst = RprDim
                                                    End Select
                                                    If TstLst IsNot Nothing AndAlso TstLst.Count > 0 Then
                                                        For Each RepObj As RepRec In TstLst
                                                            ' A True result from ReplaceEval marks the drawing
                                                            ' as changed and, with logging on, records the
                                                            ' entity's type name and handle.
                                                            If ReplaceEval(Dwgent, RepObj) Then
                                                                If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Object of Type {1}, Handle {2} Processed" & vbCrLf, Now.ToString, Dwgent.GetType.Name, Dwgent.Handle.Value.ToString), True)
                                                                RewFlg = True
                                                            End If
                                                        Next
                                                    End If
                                            End Select
                                        Next
                                    Next
                                ' SetVar reads one VarGrd row per setting: a property name of the
                                ' database and the text to set, with the grid's last row not read.
                                ' The current value is fetched by name first so the text can be
                                ' converted to the same type. Example: a Double property given 2.5
                                ' is set with CDbl; a Point3d property given 1,2,0 is split into
                                ' three coordinates.
                                Case "SetVar"
                                    For Vx As Integer = 0 To VarGrd.RowCount - 2
                                        Dim VarNamStr As String = VarGrd(0, Vx).Value
                                        Dim VarValStr As String = VarGrd(1, Vx).Value
                                        Try
                                            Dim VarCur As Object = CallByName(DwgObj, VarNamStr, CallType.Get)
                                            If TypeOf VarCur Is Double Then
                                                CallByName(DwgObj, VarNamStr, CallType.Set, CDbl(VarValStr))
                                            ElseIf TypeOf VarCur Is Integer Then
                                                CallByName(DwgObj, VarNamStr, CallType.Set, CInt(VarValStr))
                                            ElseIf TypeOf VarCur Is Long Then
                                                CallByName(DwgObj, VarNamStr, CallType.Set, CLng(VarValStr))
                                            ElseIf TypeOf VarCur Is tg.Point2d Then
                                                Dim BasAry As Array = VarValStr.Split(","c)
                                                Dim BasPnt As New tg.Point2d(BasAry(0), BasAry(1))
                                                CallByName(DwgObj, VarNamStr, CallType.Set, BasPnt)
                                            ElseIf TypeOf VarCur Is tg.Point3d Then
                                                Dim BasAry As Array = VarValStr.Split(","c)
                                                Dim BasPnt As New tg.Point3d(BasAry(0), BasAry(1), BasAry(2))
                                                CallByName(DwgObj, VarNamStr, CallType.Set, BasPnt)
                                            ElseIf TypeOf VarCur Is Short Then
                                                CallByName(DwgObj, VarNamStr, CallType.Set, CShort(VarValStr))
                                            ElseIf TypeOf VarCur Is String Then
                                                CallByName(DwgObj, VarNamStr, CallType.Set, VarValStr)
                                            Else
                                                ' Types not listed here are set with the raw text,
                                                ' leaving the conversion to late binding.
                                                CallByName(DwgObj, VarNamStr, CallType.Set, VarValStr)
                                            End If
                                        Catch ex As System.Exception
                                            ' Unknown names, unconvertible text and refused values
                                            ' all end here. The failure is echoed and the
                                            ' remaining rows still run.
                                            EchoString(ActEdt, "DS> Unable to set variable " & VarNamStr & " to " & VarValStr & " in [" & DwgFil & "]", True)
                                        End Try
                                    Next
                                    ' The drawing is marked as changed even when every row failed.
                                    RewFlg = True
                                ' States runs one named-layer-state operation per StaGrd row:
                                ' column 0 is Delete, Describe, Export, Import, Rename or Restore,
                                ' and column 1 holds its argument.
                                Case "States"
                                    If StaGrd.RowCount > 0 Then
                                        Dim CurStr As New List(Of String)
                                        ' CurStr lists the upper-cased names of linetypes already
                                        ' in the drawing, leaving out erased and dependent
                                        ' records, so Import loads only the ones it lacks.
                                        For Each LinId As td.ObjectId In DwgLinTbl
                                            Dim LinRec As td.LinetypeTableRecord = DwgTrn.GetObject(LinId, td.OpenMode.ForRead, False)
                                            If Not LinRec.IsErased Then
                                                If Not LinRec.IsDependent Then CurStr.Add(LinRec.Name.ToUpper)
                                            End If
                                        Next
                                        Dim LayStaMgm As td.LayerStateManager = DwgObj.LayerStateManager
                                        For State As Integer = 0 To StaGrd.RowCount - 1
                                            Dim StaCmd As String = StaGrd(0, State).Value
                                            Dim NamStr As String = StaGrd(1, State).Value
                                            Select Case StaCmd
                                                Case "Delete"
                                                    If LayStaMgm.HasLayerState(NamStr) Then LayStaMgm.DeleteLayerState(NamStr)
                                                Case "Describe"
                                                    Dim DsrAry() As String = NamStr.Split("="c)
                                                    ' The argument is Name=Description, split at the
                                                    ' equals sign, and a state that does not exist is
                                                    ' ignored. Example: Plot=For printing gives state
                                                    ' Plot the description For printing.
                                                    If LayStaMgm.HasLayerState(DsrAry(0)) Then LayStaMgm.SetLayerStateDescription(DsrAry(0), DsrAry(1))
                                                ' The argument is a folder, and every layer state is
                                                ' written there as its name plus .las. A failure on
                                                ' one state is echoed and the others continue; a
                                                ' failure to reach the states dictionary is ignored.
                                                Case "Export"
                                                    Try
                                                        Dim LayDic As td.DBDictionary = DwgTrn.GetObject(DwgObj.LayerStateManager.LayerStatesDictionaryId(False), td.OpenMode.ForRead)
                                                        If LayDic.Count > 0 Then
                                                            For Each LayDte As td.DBDictionaryEntry In LayDic
                                                                Try
                                                                    LayStaMgm.ExportLayerState(LayDte.Key.ToString, NamStr & "\" & LayDte.Key.ToString & ".las")
                                                                Catch ExpErr As System.Exception
                                                                    EchoString(ActEdt, "DS> Error Processing [" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & "] while exporting to [" & NamStr & "]", True)
                                                                End Try
                                                            Next
                                                        End If
                                                    Catch Ex As System.Exception
                                                    End Try
                                                ' Before importing, the file is scanned line by
                                                ' line, with the previous trimmed line held in Rec.
                                                ' A line that follows a group code 1 line is a state
                                                ' name, and an existing state of that name is
                                                ' deleted so the import replaces it. A line that
                                                ' follows a group code 6 line is a linetype name,
                                                ' loaded from ACAD.LIN when it is neither CONTINUOUS
                                                ' nor already present.
                                                Case "Import"
                                                    Using RdrLay As New IO.StreamReader(NamStr, System.Text.Encoding.Default)
                                                        Dim Rec As String = "" : Dim Pky As String = ""
                                                        While RdrLay.Peek >= 0
                                                            Pky = RdrLay.ReadLine.Trim
                                                            If Rec = "1" Then
                                                                If LayStaMgm.HasLayerState(Pky) Then LayStaMgm.DeleteLayerState(Pky)
                                                            ElseIf Rec = "6" Then
                                                                If Not Pky.ToUpper = "CONTINUOUS" Then
                                                                    If Not CurStr.Contains(Pky.ToUpper) Then
                                                                        Try
                                                                            DwgObj.LoadLineTypeFile(Pky, "ACAD.LIN")
                                                                            CurStr.Add(Pky.ToUpper)
                                                                        Catch ex As System.Exception
                                                                        End Try
                                                                    End If
                                                                End If
                                                            End If
                                                            ' Each trimmed line becomes the code against which
                                                            ' the next line is judged.
                                                            Rec = Pky
                                                        End While
                                                        RdrLay.Close()
                                                    End Using
                                                    Try
                                                        ' The import itself runs after the file has been
                                                        ' read and closed. An error is echoed with the
                                                        ' drawing and file base names.
                                                        LayStaMgm.ImportLayerState(NamStr)
                                                    Catch Ex As System.Exception
                                                        EchoString(ActEdt, "DS> Error Processing [" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & "] while importing [" & System.IO.Path.GetFileNameWithoutExtension(NamStr) & "]", True)
                                                    End Try
                                                Case "Rename"
                                                    ' The argument is Old=New. The rename runs only when
                                                    ' the old state exists and the new name is not
                                                    ' taken.
                                                    Dim RenAry() As String = NamStr.Split("="c)
                                                    If LayStaMgm.HasLayerState(RenAry(0)) Then
                                                        If Not LayStaMgm.HasLayerState(RenAry(1)) Then LayStaMgm.RenameLayerState(RenAry(0), RenAry(1))
                                                    End If
                                                Case "Restore"
                                                    If LayStaMgm.HasLayerState(NamStr) Then
                                                        ' Restore applies every part of the saved state
                                                        ' (LayerStateMasks.All) to the drawing's layers,
                                                        ' with no viewport given.
                                                        LayStaMgm.RestoreLayerState(NamStr, td.ObjectId.Null, 0, td.LayerStateMasks.All)
                                                    End If
                                            End Select
                                        Next
                                        ' The drawing is marked as changed whenever the grid has
                                        ' rows, even for Export, which only writes files.
                                        RewFlg = True
                                    End If
                                ' Tables appends one ¦-separated line per symbol to TablesDatLst:
                                ' the record kind first, then its properties, then the drawing
                                ' path last. Nothing in the drawing is changed. Each record is
                                ' wrapped in Using so it is disposed once its line is written.
                                Case "Tables"
                                    Using ReaIds As td.RegAppTable = DwgObj.RegAppTableId.GetObject(td.OpenMode.ForRead)
                                        For Each ReaId As td.ObjectId In ReaIds
                                            Using RegIds As td.RegAppTableRecord = DwgTrn.GetObject(ReaId, td.OpenMode.ForRead)
                                                TablesDatLst.Add(String.Format("AppID¦{0}¦{1}", RegIds.Name, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using BlkIds As td.BlockTable = DwgObj.BlockTableId.GetObject(td.OpenMode.ForRead)
                                        For Each BlkId As td.ObjectId In BlkIds
                                            Using BlkRec As td.BlockTableRecord = DwgTrn.GetObject(BlkId, td.OpenMode.ForRead)
                                                ' Block lines hold the name; the attribute,
                                                ' explodable, anonymous, dynamic and layout flags;
                                                ' the origin X, Y and Z; and the comments.
                                                TablesDatLst.Add(String.Format("Block¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}",
                                                                BlkRec.Name,
                                                                BlkRec.HasAttributeDefinitions.ToString,
                                                                BlkRec.Explodable.ToString,
                                                                BlkRec.IsAnonymous.ToString,
                                                                BlkRec.IsDynamicBlock.ToString,
                                                                BlkRec.IsLayout.ToString,
                                                                BlkRec.Origin.X.ToString,
                                                                BlkRec.Origin.Y.ToString,
                                                                BlkRec.Origin.Z.ToString,
                                                                BlkRec.Comments,
                                                                DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using DimIds As td.DimStyleTable = DwgObj.DimStyleTableId.GetObject(td.OpenMode.ForRead)
                                        For Each DimId As td.ObjectId In DimIds
                                            Using DimRec As td.DimStyleTableRecord = DwgTrn.GetObject(DimId, td.OpenMode.ForRead)
                                                TablesDatLst.Add(String.Format("DimStyle¦{0}¦{1}", DimRec.Name, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using GrpDic As td.DBDictionary = DwgTrn.GetObject(DwgObj.GroupDictionaryId, td.OpenMode.ForRead)
                                        For Each GrpEnt As Collections.DictionaryEntry In GrpDic
                                            Using GrpSym As td.Group = DwgTrn.GetObject(GrpEnt.Value, td.OpenMode.ForRead)
                                                ' Group lines give the name, anonymous flag, member
                                                ' count and selectable flag.
                                                TablesDatLst.Add(String.Format("Group¦{0}¦{1}¦{2}¦{3}¦{4}", GrpSym.Name, GrpSym.IsAnonymous.ToString, GrpSym.NumEntities.ToString, GrpSym.Selectable.ToString, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using LayIds As td.LayerTable = DwgObj.LayerTableId.GetObject(td.OpenMode.ForRead)
                                        For Each LayId As td.ObjectId In LayIds
                                            Using LayRec As td.LayerTableRecord = DwgTrn.GetObject(LayId, td.OpenMode.ForRead)
                                                ' Each layer's linetype record is opened to supply
                                                ' its name, and the lineweight is formatted by
                                                ' WeightToString with the -1 and False arguments
                                                ' shown.
                                                Using LinRec As td.LinetypeTableRecord = DwgTrn.GetObject(LayRec.LinetypeObjectId, td.OpenMode.ForRead)
                                                    TablesDatLst.Add(String.Format("Layer¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}¦{11}",
                                                                    LayRec.Name,
                                                                    LayRec.IsOff.ToString,
                                                                    LayRec.IsFrozen.ToString,
                                                                    LayRec.IsLocked.ToString,
                                                                    LayRec.Color.ColorNameForDisplay,
                                                                    LinRec.Name,
                                                                    WeightToString(CInt(LayRec.LineWeight), -1, False),
                                                                    LayRec.PlotStyleName,
                                                                    LayRec.IsPlottable.ToString,
                                                                    LayRec.Description,
                                                                    LayRec.IsUsed.ToString,
                                                                    DwgFil))
                                                End Using
                                            End Using
                                        Next
                                    End Using
                                    ' Layouts are reached through block records flagged IsLayout.
                                    ' Each line lists the layout name followed by its plot
                                    ' settings in a fixed order.
                                    Using LytIds As td.BlockTable = DwgObj.BlockTableId.GetObject(td.OpenMode.ForRead)
                                        For Each LytId As td.ObjectId In LytIds
                                            Using LytRec As td.BlockTableRecord = DwgTrn.GetObject(LytId, td.OpenMode.ForRead)
                                                If LytRec.IsLayout Then
                                                    Using LytSet As td.Layout = DwgTrn.GetObject(LytRec.LayoutId, td.OpenMode.ForRead)
                                                        TablesDatLst.Add(String.Format("Layout¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}¦{11}¦{12}¦{13}¦{14}¦{15}¦{16}¦{17}¦{18}¦{19}¦{20}¦{21}",
                                                                        LytSet.LayoutName,
                                                                        LytSet.CanonicalMediaName,
                                                                        LytSet.CurrentStyleSheet,
                                                                        LytSet.CustomPrintScale.ToString,
                                                                        LytSet.DrawViewportsFirst.ToString,
                                                                        LytSet.PlotAsRaster.ToString,
                                                                        LytSet.PlotCentered.ToString,
                                                                        LytSet.PlotConfigurationName,
                                                                        LytSet.PlotHidden.ToString,
                                                                        LytSet.PlotOrigin.ToString,
                                                                        LytSet.PlotPaperMargins.ToString,
                                                                        LytSet.PlotPaperSize.ToString,
                                                                        LytSet.PlotPaperUnits.ToString,
                                                                        LytSet.PlotPlotStyles.ToString,
                                                                        LytSet.PlotRotation.ToString,
                                                                        LytSet.PlotSettingsName,
                                                                        LytSet.PlotWindowArea.ToString,
                                                                        LytSet.PlotWireframe.ToString,
                                                                        LytSet.PrintLineweights.ToString,
                                                                        LytSet.ScaleLineweights.ToString,
                                                                        LytSet.UseStandardScale.ToString,
                                                                        DwgFil))
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                    End Using
                                    Using ItpIds As td.LinetypeTable = DwgObj.LinetypeTableId.GetObject(td.OpenMode.ForRead)
                                        For Each ItpId As td.ObjectId In ItpIds
                                            Using LinRec As td.LinetypeTableRecord = DwgTrn.GetObject(ItpId, td.OpenMode.ForRead)
                                                TablesDatLst.Add(String.Format("Linetype¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}",
                                                                LinRec.Name,
                                                                LinRec.AsciiDescription,
                                                                LinRec.Comments,
                                                                LinRec.IsScaledToFit.ToString,
                                                                LinRec.NumDashes.ToString,
                                                                LinRec.PatternLength.ToString,
                                                                DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    ' Custom properties are packed into one field as key=value
                                    ' pairs separated by CR LF. SupExtStrings.IsValid on the text
                                    ' so far decides whether a separator goes first.
                                    Dim PrpStr As String = ""
                                    Dim PrpInf As New td.DatabaseSummaryInfoBuilder(DwgObj.SummaryInfo)
                                    For Each PrpVal As Collections.DictionaryEntry In PrpInf.CustomPropertyTable
                                        PrpStr &= IIf(SupExtStrings.IsValid(PrpStr), vbCrLf, "") : PrpStr &= PrpVal.Key & "=" & PrpVal.Value
                                    Next
                                    TablesDatLst.Add(String.Format("Properties¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}",
                                                    PrpInf.Title,
                                                    PrpInf.Subject,
                                                    PrpInf.Author,
                                                    PrpInf.Keywords,
                                                    PrpInf.Comments,
                                                    PrpInf.LastSavedBy,
                                                    PrpInf.RevisionNumber,
                                                    PrpStr,
                                                    DwgFil))
                                    Using TblSty As td.DBDictionary = DwgTrn.GetObject(DwgObj.TableStyleDictionaryId, td.OpenMode.ForRead)
                                        For Each TblDntr As Collections.DictionaryEntry In TblSty
                                            Using TblSyn As td.TableStyle = DwgTrn.GetObject(TblDntr.Value, td.OpenMode.ForRead)
                                                TablesDatLst.Add(String.Format("TableStyle¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}",
                                                                TblSyn.Name,
                                                                TblSyn.FlowDirection.ToString,
                                                                TblSyn.HorizontalCellMargin.ToString,
                                                                TblSyn.IsHeaderSuppressed.ToString,
                                                                TblSyn.IsTitleSuppressed.ToString,
                                                                TblSyn.VerticalCellMargin.ToString,
                                                                TblSyn.Description,
                                                                DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using TxtIds As td.TextStyleTable = DwgObj.TextStyleTableId.GetObject(td.OpenMode.ForRead)
                                        For Each TxtId As td.ObjectId In TxtIds
                                            Using TxtRec As td.TextStyleTableRecord = DwgTrn.GetObject(TxtId, td.OpenMode.ForRead)
                                                TablesDatLst.Add(String.Format("TextStyle¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}",
                                                                TxtRec.Name,
                                                                TxtRec.BigFontFileName,
                                                                TxtRec.FileName,
                                                                TxtRec.Font.ToString,
                                                                TxtRec.IsShapeFile.ToString,
                                                                TxtRec.IsVertical.ToString,
                                                                TxtRec.ObliquingAngle.ToString,
                                                                TxtRec.PriorSize.ToString,
                                                                TxtRec.TextSize.ToString,
                                                                DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using UcsIds As td.UcsTable = DwgObj.UcsTableId.GetObject(td.OpenMode.ForRead)
                                        For Each LucID As td.ObjectId In UcsIds
                                            Using UcsRec As td.UcsTableRecord = DwgTrn.GetObject(LucID, td.OpenMode.ForRead)
                                                TablesDatLst.Add(String.Format("UCS¦{0}¦{1}¦{2}¦{3}¦{4}",
                                                                UcsRec.Name,
                                                                UcsRec.Origin.ToString,
                                                                UcsRec.XAxis.ToString,
                                                                UcsRec.YAxis.ToString,
                                                                DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using ViwIds As td.ViewTable = DwgObj.ViewTableId.GetObject(td.OpenMode.ForRead)
                                        For Each VueId As td.ObjectId In ViwIds
                                            Using VueRec As td.ViewTableRecord = DwgTrn.GetObject(VueId, td.OpenMode.ForRead)
                                                ' A view tied to a layout reports that layout's
                                                ' name; otherwise the field is empty.
                                                Dim VueLay As String = ""
                                                If VueRec.Layout.IsValid Then
                                                    Dim ViewLay As td.Layout = DwgTrn.GetObject(VueRec.Layout, td.OpenMode.ForRead)
                                                    VueLay = ViewLay.LayoutName
                                                End If
                                                TablesDatLst.Add(String.Format("View¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}",
                                                                VueRec.Name,
                                                                VueRec.CategoryName,
                                                                VueRec.IsPaperspaceView.ToString,
                                                                VueRec.IsUcsAssociatedToView.ToString,
                                                                VueRec.LayerState,
                                                                VueLay,
                                                                DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    Using XrtIds As td.BlockTable = DwgObj.BlockTableId.GetObject(td.OpenMode.ForRead)
                                        For Each XrtId As td.ObjectId In XrtIds
                                            Using XrtRec As td.BlockTableRecord = DwgTrn.GetObject(XrtId, td.OpenMode.ForRead)
                                                ' Only external-reference block records produce an
                                                ' Xref line, giving the name and the stored path.
                                                If XrtRec.IsFromExternalReference Then
                                                    TablesDatLst.Add(String.Format("Xref¦{0}¦{1}¦{2}", XrtRec.Name, XrtRec.PathName, DwgFil))
                                                End If
                                            End Using
                                        Next
                                    End Using
                            End Select
                        Next
                        ' Layers unlocked for Replace are locked again only when the drawing is to
                        ' be saved. A recorded name that no longer exists, for example after a
                        ' Rename, is skipped.
                        If RewFlg Then
                            If LayerRelock.Count > 0 Then
                                For Each LayWrk As String In LayerRelock
                                    If DwgLayTbl.Has(LayWrk) Then
                                        Dim LayRec As td.LayerTableRecord = DwgTrn.GetObject(DwgLayTbl(LayWrk), td.OpenMode.ForWrite)
                                        LayRec.IsLocked = True
                                    End If
                                Next
                            End If
                        End If
                        ' The transaction is committed for every drawing that got this far,
                        ' read-only actions included. Whether anything is written to disk depends
                        ' on RewFlg alone.
                        DwgTrn.Commit()
                        If RewFlg Then
                            ' With DwgBak checked, the original is copied to a .bak file beside it
                            ' before saving, replacing any older .bak.
                            If DwgBak.Checked Then
                                Dim BacFil As String = System.IO.Path.GetDirectoryName(DwgFil) & "\" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & ".bak"
                                IO.File.Delete(BacFil)
                                IO.File.Copy(DwgFil, BacFil)
                            End If
                            ' The drawing's existing preview image is kept rather than
                            ' regenerated.
                            DwgObj.RetainOriginalThumbnailBitmap = True
                            ' The drawing is first written to a .tmp file in the same folder and
                            ' only then moved into the original's place. The original is therefore
                            ' deleted only after the save has completed.
                            Dim TmpFil As String = System.IO.Path.GetDirectoryName(DwgFil) & "\" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & ".tmp"
                            ' DwgVer selects the output format: 2000, 2004, 2007, 2010, 2013 and
                            ' 2018 map to AC1015, AC1018, AC1021, AC1024, AC1027 and AC1032. Any
                            ' other text saves as AC1032.
                            Select Case DwgVer.Text
                                Case "2000" : DwgObj.SaveAs(TmpFil, td.DwgVersion.AC1015)
                                Case "2004" : DwgObj.SaveAs(TmpFil, td.DwgVersion.AC1018)
                                Case "2007" : DwgObj.SaveAs(TmpFil, td.DwgVersion.AC1021)
                                Case "2010" : DwgObj.SaveAs(TmpFil, td.DwgVersion.AC1024)
                                Case "2013" : DwgObj.SaveAs(TmpFil, td.DwgVersion.AC1027)
                                Case "2018" : DwgObj.SaveAs(TmpFil, td.DwgVersion.AC1032)
                                Case Else : DwgObj.SaveAs(TmpFil, td.DwgVersion.AC1032)
                            End Select
                            IO.File.Delete(DwgFil)
                            IO.File.Move(TmpFil, DwgFil)
                            ' With PreDat checked, the file gets back the last-write time read
                            ' before processing, so the batch leaves its modification time as it
                            ' was.
                            If PreDat.Checked Then IO.Directory.SetLastWriteTime(DwgFil, DwgDat)
                            Act = "Processed, Drawing File Updated!"
                            ' The new size is read from the replaced file for the size column.
                            DwgNew = FileLen(DwgFil)
                        Else
                            Act = "Processed, Drawing File Read!"
                        End If
                    End Using
                    Finally
                    ' The database is disposed whether the actions finished, failed or were
                    ' stopped.
                    DwgObj.Dispose()
                    End Try
                End If
                ' Sizes are shown in whole kilobytes: 153600 bytes / 1024 = 150, shown as 150KB.
                ' Format rounds, so 1536 bytes (1.5) shows as 2KB.
                DwgLst.PrcLst.Rows(Fx).Cells(1).Value = Format(DwgOld / 1024, "0") & "KB"
                DwgLst.PrcLst.Rows(Fx).Cells(2).Value = Format(DwgNew / 1024, "0") & "KB"
                DwgLst.PrcLst.Rows(Fx).Cells(3).Value = Act
                ' Progress is the share of rows done, rounded by CInt. Example: after row index 2
                ' of 8 rows, (3 / 8) * 100 = 37.5, which CInt rounds to the even 38.
                OvrBar.Value = CInt(((Fx + 1) / DwgLst.PrcLst.RowCount) * 100) : DoEvents()
            Next
            ' After the last row the columns are resized to fit the new status text, the bar is
            ' set to 100 and IsProc is cleared.
            DwgLst.PrcLst.AutoResizeColumns() : OvrBar.Value = 100 : IsProc = False
        Else
            ' Reached when either the drawing list or the command list is empty.
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If
    End Sub

End Class
