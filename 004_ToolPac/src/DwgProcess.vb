Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Geometry

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs every command in CmdLst, in list order, over each row of DwgLst.PrcLst. Each drawing is
    ''' read into a side database and worked in one transaction. It is saved, through a temporary
    ''' file, only when some command set DwgUpd. Columns 1 to 3 of each row receive the size before,
    ''' the size after and the status.
    ''' </summary>
    Private Sub DoProcess()

        'Make sure we have something to process here
        If DwgLst.PrcLst.Rows.Count > 0 And CmdLst.Items.Count > 0 Then

            ' A snapshot taken once and used, in the same order, for every drawing.
            Dim CmdAry As New List(Of String)

            For Each PrcItm As String In CmdLst.Items
                CmdAry.Add(PrcItm)
            Next

            'Do not pick up the includes and excludes unless including specials
            If PurDic.Checked _
                    AndAlso PurSpc.Checked Then

                'Pick up the include list here, needs to be parsed
                If PurInc.Text.Length = 0 Then
                    IncLst.Clear()
                Else
                    ' Entries are upper-cased and split on commas without trimming, so "A, B"
                    ' yields "A" and " B" with its leading space. These lists are rebuilt only
                    ' when PurDic and PurSpc are both checked, which is also the only case in
                    ' which Purge reads them.
                    IncLst = New List(Of String)(PurInc.Text.ToUpper.Split(","c))
                End If

                'Pick up the exclude list, also needs to be parsed
                If PurExc.Text.Length = 0 Then
                    ExcLst.Clear()
                Else
                    ExcLst = New List(Of String)(PurExc.Text.ToUpper.Split(","c))
                End If

            End If

            'Job is flagged as in process
            IsProc = True

            'Pick up a total here
            FilCtr = 0
            FilTot = DwgLst.PrcLst.Rows.Count

            'Cycle through the file list
            For PrcRow = 0 To DwgLst.PrcLst.Rows.Count - 1

                FilCtr += 1

                'Keep track of status
                Dim PrcSta As String = ""

                'If Cancelled, jump ship
                If PrcAct = False Then
                    ' PrcAct is read before each file, before each command and again inside Purge.
                    ' The DoEvents calls in this loop let a cancel click be handled between those
                    ' checks. The jump skips the column resize and the final progress value, so
                    ' IsProc is reset just before it.
                    IsProc = False
                    GoTo ExitTheSub
                End If

                'Get us some highlighting
                DwgLst.PrcLst.Rows(PrcRow).Selected = True
                DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = PrcRow

                'Let's take a peak and see if we should bother here
                SupGenSystem.DoEvents()

                'Quick reference to what's being processed a string type
                DwgFil = DwgLst.PrcLst.Rows(PrcRow).Cells(0).Value

                'Let's double check that we've got something to work with
                If System.IO.File.Exists(DwgFil) = False Then
                    ' Checks run in order and the first failure sets the status. A skipped file
                    ' still shows its size and status below.
                    PrcSta = "Skipped, Drawing File Missing!"
                ElseIf System.IO.File.Exists(System.IO.Path.ChangeExtension(DwgFil, ".dwl")) = True Then
                    ' A .dwl file beside the drawing marks it as open in another session.
                    PrcSta = "Skipped, Drawing Lock Found!"
                ElseIf (System.IO.File.GetAttributes(DwgFil) And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                    PrcSta = "Skipped, Drawing is Read Only!"
                ElseIf SupExtEditor.DwgVersInt(DwgFil) > SupExtEditor.DwgVersMax Then
                    ' Files newer than this host can write are skipped.
                    PrcSta = "Skipped, Drawing Version Higher!"
                End If

                'Get the file length
                Dim DwgLenBfr As Long = If(System.IO.File.Exists(DwgFil), FileSystem.FileLen(DwgFil), 0)
                ' Starts equal to the size before processing, so skipped or unchanged files show
                ' the same size in both columns.
                Dim DwgLenAft As Long = DwgLenBfr

                'Are we good to go?
                If PrcSta.Length = 0 Then
                    'Yep, first off set flags and things
                    Dim DwgUpd As Boolean = False

                    'Get the log file in order
                    Dim LogFil As String = System.IO.Path.ChangeExtension(DwgFil, ".log")

                    'Get the file date
                    Dim DwgDat As Date = System.IO.Directory.GetLastWriteTime(DwgFil)

                    'Open the drawing in question
                    Dim DwgDat1 As New Database(False, True)

                    Try

                    'Read the file in here
                    DwgDat1.ReadDwgFile(DwgFil, System.IO.FileShare.ReadWrite, False, Nothing)

                    'Set up a transaction here
                    Using DwgTrn = DwgDat1.TransactionManager.StartTransaction

                        'Fire up the block tables
                        Dim DwgBlkTblOpn As BlockTable = DwgDat1.BlockTableId.GetObject(OpenMode.ForRead)

                        'Fire up the layer manager
                        Dim DwgLayTblOpn As LayerTable = DwgDat1.LayerTableId.GetObject(OpenMode.ForRead)

                        'Fire up the linetype manager
                        Dim DwgLtpTblOpn As LinetypeTable = DwgDat1.LinetypeTableId.GetObject(OpenMode.ForRead)

                        'Clear out the relock array
                        LayerRelock.Clear()

                        'Cycle through the commands here
                        For Each DwgPrc As String In CmdAry

                            'Update the screen 
                            CmdLst.Text = DwgPrc

                            'If Cancelled, jump ship
                            If PrcAct = False Then
                                ' Leaving here disposes the Using transaction without Commit, so
                                ' nothing already done to this drawing reaches the file, and the
                                ' remaining rows are not visited.
                                Exit Sub
                            End If

                            'Fire this as well
                            CmdLst.SelectedIndex = CmdLst.Items.IndexOf(DwgPrc)

                            Select Case DwgPrc
                                ' Gathers data only and changes nothing in the drawing. Every
                                ' block reference in every block table record is counted,
                                ' including those nested in definitions. An insert with attributes
                                ' adds a line of the form NAME¦TAG§value¦TAG2§value2 to
                                ' BlocksDatLst.
                                Case "Blocks"

                                    'Cycle through the blocks collection 
                                    For Each DwgBlk As ObjectId In DwgBlkTblOpn

                                        'Get the block
                                        Dim DwgBlkOpn As BlockTableRecord = DwgTrn.GetObject(DwgBlk, OpenMode.ForWrite)

                                        'Cycle through the entities here
                                        For Each DwgEnt As ObjectId In DwgBlkOpn

                                            'Quick reference to the object we're working with
                                            Dim DwgObj As Entity = DwgTrn.GetObject(DwgEnt, OpenMode.ForRead)

                                            'If we've found a block reference
                                            If TypeOf DwgObj Is BlockReference Then

                                                'Object is a block
                                                Dim DwgIns As BlockReference = DwgObj

                                                'Update or add the block name 
                                                If BlocksCntDic.ContainsKey(DwgIns.Name.ToUpper) = False Then
                                                    ' Counts are keyed by upper-cased name and carry
                                                    ' across all drawings in the run.
                                                    BlocksCntDic.Add(DwgIns.Name.ToUpper, 1)
                                                Else
                                                    BlocksCntDic(DwgIns.Name.ToUpper) += 1
                                                End If

                                                'References to the block itself
                                                Dim DwgBlkDef As BlockTableRecord = DwgTrn.GetObject(DwgIns.BlockTableRecord, OpenMode.ForRead)

                                                'If we've got a block with attributes?
                                                If DwgIns.AttributeCollection.Count > 0 Then

                                                    'Track the description
                                                    Dim BlkDesTrk As String = ""

                                                    'Process the attributes here
                                                    For Each DwgAtt As ObjectId In DwgIns.AttributeCollection

                                                        'We've got to open the attribute to see what's there
                                                        Dim DwgAttRef As AttributeReference = DwgAtt.GetObject(OpenMode.ForWrite)

                                                        'Count this guy and if more than 0, get the divider
                                                        BlkDesTrk = BlkDesTrk & IIf(BlkDesTrk.IsValid, "¦", "")

                                                        'Build a description to move forward
                                                        BlkDesTrk = BlkDesTrk & DwgAttRef.Tag.ToUpper & "§" & DwgAttRef.TextString

                                                    Next

                                                    'Now add this blocks and description to the collection
                                                    BlocksDatLst.Add(DwgBlkDef.Name.ToUpper & "¦" & BlkDesTrk)

                                                End If

                                            End If

                                        Next

                                    Next

                                ' Names come one per line from DelBlkFld, upper-cased. Inserts are
                                ' erased only when DelBlkTog is checked.
                                Case "Delete"

                                    'Make this easier to work with and to handle case
                                    Dim DwgBlkAry As New List(Of String)(DelBlkFld.Text.ToUpper.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None))

                                    'Cycle through the blocks collection 
                                    For Each DwgBlk As ObjectId In DwgBlkTblOpn

                                        'Get the block
                                        Dim DwgBlkOpn As BlockTableRecord = DwgTrn.GetObject(DwgBlk, OpenMode.ForWrite)

                                        'Cycle through the entities here
                                        For Each DwgEnt As ObjectId In DwgBlkOpn

                                            'Quick reference to the object we're working with
                                            Dim DwgObj As Entity = DwgTrn.GetObject(DwgEnt, OpenMode.ForRead)

                                            'If we've found a block reference
                                            If TypeOf DwgObj Is BlockReference Then

                                                'Option needs to be checked for this to happen
                                                If DelBlkTog.Checked = True Then

                                                    'Object is a block
                                                    Dim DwgIns As BlockReference = DwgObj

                                                    'If the block name is on our list, then whack it
                                                    If DwgBlkAry.Contains(DwgIns.Name.ToUpper) = True Then
                                                        DwgIns.UpgradeOpen()
                                                        DwgIns.Erase()
                                                        DwgUpd = True
                                                    End If

                                                End If

                                            End If

                                        Next

                                    Next

                                    'Did we change something and are we still looking at purging here
                                    If DwgUpd And DwgBlkAry.Count > 0 Then

                                        'Cycle through the blocks collection and whack those unused
                                        Dim ObjIds As ObjectIdCollection = New ObjectIdCollection()

                                        ' Definitions are gathered by the listed names. DwgUpd may
                                        ' already be True from an earlier command on this drawing,
                                        ' so this pass can run even when no insert was erased
                                        ' here.
                                        For Each ObjId As ObjectId In DwgBlkTblOpn
                                            Dim BtrOpn As BlockTableRecord = ObjId.GetObject(OpenMode.ForRead)
                                            If DwgBlkAry.Contains(BtrOpn.Name.ToUpper) = True Then
                                                ObjIds.Add(ObjId)
                                            End If
                                        Next

                                        'Let's go ahead and queue up the non referenced stuff for removal
                                        DwgDat1.Purge(ObjIds)

                                        ' After Purge, the set holds only definitions that no
                                        ' remaining insert uses. Each is logged before its Erase
                                        ' is tried, and an Erase that throws is skipped.
                                        If ObjIds.Count > 0 Then
                                            For Each btrid As ObjectId In ObjIds
                                                Dim btr As BlockTableRecord = btrid.GetObject(OpenMode.ForWrite)
                                                If CreLog.Checked Then
                                                    My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Block inserts and definition {1} removed.{2}", Now.ToString, btr.Name, vbCrLf), True)
                                                End If
                                                Try
                                                    btr.Erase()
                                                Catch ex As Exception
                                                End Try
                                            Next
                                        End If
                                    End If

                                ' Output goes into ExtractResults under a header of the drawing
                                ' path between two 60-dash lines. Entity data comes from model and
                                ' paper space; dimension blocks are added when ExtDim is checked.
                                Case "Extract"

                                    'Get viewpoint
                                    ExtractResults.Text = ExtractResults.Text & StrDup(60, "-") & vbCrLf
                                    ExtractResults.Text = ExtractResults.Text & DwgFil & vbCrLf
                                    ExtractResults.Text = ExtractResults.Text & StrDup(60, "-") & vbCrLf

                                    'Cycle through the blocks collection 
                                    For Each BlkTblRecId As ObjectId In DwgBlkTblOpn

                                        'Get the block
                                        Dim DwgBlkOpn As BlockTableRecord = DwgTrn.GetObject(BlkTblRecId, OpenMode.ForWrite)

                                        'Make sure we don't try to process the model/paper spaces here
                                        Dim PrcBlk As Boolean = False
                                        ' The prefixes cover *Model_Space and every *Paper_Space
                                        ' block.
                                        If DwgBlkOpn.Name.ToUpper.StartsWith("*MODEL") Then
                                            PrcBlk = True
                                        ElseIf DwgBlkOpn.Name.ToUpper.StartsWith("*PAPER") Then
                                            ' Anonymous blocks starting with *D are walked only
                                            ' for their MText and only when ExtDim is checked;
                                            ' entities of other types inside them are not
                                            ' extracted.
                                            PrcBlk = True
                                        ElseIf DwgBlkOpn.Name.ToUpper.StartsWith("*D") = True AndAlso ExtDim.Checked = True Then

                                            'Cycle through the entities here
                                            For Each DwgEnt As ObjectId In DwgBlkOpn

                                                'Quick reference to the object we're working with
                                                Dim DwgObj As Entity = DwgTrn.GetObject(DwgEnt, OpenMode.ForRead)

                                                'If we've found a block reference
                                                If DwgObj.GetType.Name = "MText" Then

                                                    'Object is a block
                                                    Dim DwgDim As MText = DwgObj

                                                    'Pick up the text
                                                    Dim MtxCon As String = DwgDim.Contents

                                                    'Strip out the font modifier, if any
                                                    If MtxCon.StartsWith("\A1;") Then
                                                        ' Drops the leading four-character \A1; code; for
                                                        ' example, "\A1;12.50" becomes "12.50".
                                                        MtxCon = Mid(MtxCon, 5, Len(MtxCon) - 4)
                                                    End If

                                                    'Pick up the data here
                                                    ExtractResults.Text = ExtractResults.Text & MtxCon & vbCrLf

                                                End If

                                            Next

                                        End If

                                        'If we got a live one, let's go to work
                                        If PrcBlk = True Then

                                            'Cycle through the entities here
                                            For Each DwgEnt As ObjectId In DwgBlkOpn

                                                'Quick reference to the object we're working with
                                                Dim DwgObj As Entity = DwgTrn.GetObject(DwgEnt, OpenMode.ForRead)

                                                'Pick up what we've got for an object here
                                                Select Case DwgObj.GetType.Name
                                                    ' Entities are matched by exact runtime type name,
                                                    ' so a subtype with another name is not extracted.
                                                    Case "BlockReference"

                                                        'Object is a block
                                                        Dim DwgIns As BlockReference = DwgObj

                                                        'Option will restrict these
                                                        If ExtAtt.Checked = True Then
                                                            If DwgIns.AttributeCollection.Count > 0 Then

                                                                'Process the attributes here
                                                                For Each DwgAtt As ObjectId In DwgIns.AttributeCollection

                                                                    'We've got to open the attribute to see what's there
                                                                    Dim DwgAttObj As AttributeReference = DwgAtt.GetObject(OpenMode.ForWrite)

                                                                    'Pickup what's there
                                                                    ExtractResults.Text = ExtractResults.Text & DwgAttObj.TextString & vbCrLf

                                                                Next
                                                            End If
                                                        End If

                                                    Case "Leader"

                                                        'Option restricts this retrieval
                                                        If ExtLea.Checked = True Then

                                                            ' A leader whose annotation is missing or not MText
                                                            ' throws and is skipped.
                                                            Try

                                                                'Reference the leader as such
                                                                Dim BlkLea As Leader = DwgObj

                                                                'Get what's being leaded with here
                                                                Dim BlkMtx As MText = DwgTrn.GetObject(BlkLea.Annotation, OpenMode.ForRead)

                                                                'Find the leader text
                                                                ExtractResults.Text = ExtractResults.Text & BlkMtx.Text & vbCrLf

                                                            Catch ex As Exception

                                                            End Try
                                                        End If

                                                    Case "MLeader"

                                                        'Option restricts this retrieval
                                                        If ExtLea.Checked = True Then

                                                            'Reference the leader as such
                                                            Dim MulLea As MLeader = DwgObj

                                                            'Reference whatever text is there
                                                            Dim BlkMtx As MText = MulLea.MText

                                                            'Find the leader text
                                                            ExtractResults.Text = ExtractResults.Text & BlkMtx.Text & vbCrLf

                                                        End If

                                                    Case "MText"

                                                        'Option restricts this retrieval
                                                        If ExtMtx.Checked = True Then

                                                            'Object is a block
                                                            Dim BlkMtx As MText = DwgObj

                                                            'Get the data
                                                            ExtractResults.Text = ExtractResults.Text & BlkMtx.Text & vbCrLf

                                                        End If

                                                    Case "Table"

                                                        'Option restricts this retrieval
                                                        If ExtTbl.Checked = True Then

                                                            'Object is a block
                                                            Dim BlkTbl As Table = DwgObj

                                                            ' One output line per table row, with cells
                                                            ' separated by tabs and MText formatting left out.
                                                            For Row As Long = 0 To BlkTbl.Rows.Count - 1

                                                                Dim RowDat As String = ""

                                                                For Col As Long = 0 To BlkTbl.Columns.Count - 1
                                                                    RowDat = RowDat & IIf(RowDat.IsValid, vbTab, "")
                                                                    RowDat = RowDat & BlkTbl.Cells(Row, Col).GetTextString(FormatOption.IgnoreMtextFormat)
                                                                Next

                                                                'Pick up an entire row here
                                                                ExtractResults.Text = ExtractResults.Text & RowDat & vbCrLf

                                                            Next

                                                        End If

                                                    Case "DBText"

                                                        If ExtTxt.Checked = True Then

                                                            'Object is a block
                                                            Dim BlkTxt As DBText = DwgObj

                                                            'Get the data
                                                            Dim TxtVal As String = BlkTxt.TextString

                                                            'Get the data
                                                            ExtractResults.Text = ExtractResults.Text & TxtVal & vbCrLf

                                                        End If

                                                End Select

                                            Next

                                        End If

                                    Next

                                    'Cycle through the collection for a record of what's in the drawing
                                    Dim SumInf As DatabaseSummaryInfoBuilder = New DatabaseSummaryInfoBuilder(DwgDat1.SummaryInfo)

                                    'Pick up the data there
                                    If ExtTit.Checked = True Then
                                        ExtractResults.Text = ExtractResults.Text & SumInf.Title & vbCrLf
                                    End If
                                    If ExtSub.Checked = True Then
                                        ExtractResults.Text = ExtractResults.Text & SumInf.Subject & vbCrLf
                                    End If
                                    If ExtAut.Checked = True Then
                                        ExtractResults.Text = ExtractResults.Text & SumInf.Author & vbCrLf
                                    End If
                                    If ExtKey.Checked = True Then
                                        ExtractResults.Text = ExtractResults.Text & SumInf.Keywords & vbCrLf
                                    End If
                                    If ExtCom.Checked = True Then
                                        ExtractResults.Text = ExtractResults.Text & SumInf.Comments & vbCrLf
                                    End If
                                    If ExtLsb.Checked = True Then
                                        ExtractResults.Text = ExtractResults.Text & SumInf.LastSavedBy & vbCrLf
                                    End If
                                    If ExtRev.Checked = True Then
                                        ExtractResults.Text = ExtractResults.Text & SumInf.RevisionNumber & vbCrLf
                                    End If

                                    'Cycle through the dictionary info one item at a time inserting if necessary
                                    For Each CurVarIte As DictionaryEntry In SumInf.CustomPropertyTable

                                        'Set up the line and add it to the dataset
                                        Dim PrpVarLin As String = CurVarIte.Key & "=" & CurVarIte.Value
                                        ' Custom properties come out as key=value, one per line.
                                        ExtractResults.Text = ExtractResults.Text & PrpVarLin & vbCrLf

                                    Next

                                ' Grid columns: 0 layer, 1 new name, 2 on, 3 frozen, 4 locked, 5
                                ' colour, 6 linetype, 7 lineweight, 8 plot style, 9 plot, 10
                                ' description. A blank cell leaves that property as it is. Rows
                                ' naming a layer the drawing lacks are skipped, and any row that
                                ' matches sets DwgUpd even when all its cells are blank.
                                Case "Layer"

                                    'Cycle through the various layer updates here
                                    For LayIde As Integer = 0 To LayerPrcGrd.RowCount - 1

                                        'Pickup the argument
                                        Dim LayNam As String = LayerPrcGrd.Item(0, LayIde).Value
                                        Dim LayNew As String = LayerPrcGrd.Item(1, LayIde).Value
                                        Dim LayOff As String = LayerPrcGrd.Item(2, LayIde).Value
                                        Dim LayFrz As String = LayerPrcGrd.Item(3, LayIde).Value
                                        Dim LayLck As String = LayerPrcGrd.Item(4, LayIde).Value
                                        Dim LayClr As String = LayerPrcGrd.Item(5, LayIde).Value
                                        Dim LayTyp As String = LayerPrcGrd.Item(6, LayIde).Value
                                        Dim LayWgt As String = LayerPrcGrd.Item(7, LayIde).Value
                                        Dim LayPSt As String = LayerPrcGrd.Item(8, LayIde).Value
                                        Dim LayPlt As String = LayerPrcGrd.Item(9, LayIde).Value
                                        Dim LayDes As String = LayerPrcGrd.Item(10, LayIde).Value

                                        'If this layer is already on the list
                                        If DwgLayTblOpn.Has(LayNam) = True Then

                                            Dim LayTlr As LayerTableRecord = DwgTrn.GetObject(DwgLayTblOpn(LayNam), OpenMode.ForWrite)

                                            If String.IsNullOrEmpty(LayNew) = False Then
                                                ' A rename onto a name already in the table is
                                                ' refused and echoed; the row's other changes still
                                                ' apply.
                                                If DwgLayTblOpn.Has(LayNew) = False Then
                                                    LayTlr.Name = LayNew
                                                Else
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "Layer Rename [" & LayNam & "] to [" & LayNew & "] Failed", True)
                                                End If
                                            End If
                                            If String.IsNullOrEmpty(LayOff) = False Then
                                                ' Column 2 reads as "on": N turns the layer off and
                                                ' any other non-blank value turns it on.
                                                LayTlr.IsOff = IIf(LayOff = "N", True, False)
                                            End If
                                            If String.IsNullOrEmpty(LayFrz) = False Then
                                                ' Y freezes the layer, and any other non-blank value
                                                ' thaws it. The locked column works the same way.
                                                LayTlr.IsFrozen = IIf(LayFrz = "Y", True, False)
                                            End If
                                            If String.IsNullOrEmpty(LayLck) = False Then
                                                LayTlr.IsLocked = IIf(LayLck = "Y", True, False)
                                            End If
                                            If String.IsNullOrEmpty(LayClr) = False Then
                                                ' Three comma-separated parts give a true colour,
                                                ' such as 255,128,0. Each part must convert to a
                                                ' byte (0 to 255). A single number is an index
                                                ' colour, such as 7.
                                                If LayClr.Contains(",") = True Then
                                                    Dim RGBLst As List(Of String) = New List(Of String)(LayClr.Split(","c))
                                                    If RGBLst.Count = 3 Then
                                                        LayTlr.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(CType(RGBLst(0), Byte), CType(RGBLst(1), Byte), CType(RGBLst(2), Byte))
                                                    End If
                                                Else
                                                    If IsNumeric(LayClr) = True Then
                                                        LayTlr.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, CType(LayClr, Int16))
                                                    End If
                                                End If
                                            End If
                                            If String.IsNullOrEmpty(LayTyp) = False Then
                                                If Not DwgLtpTblOpn.IsWriteEnabled Then DwgLtpTblOpn.UpgradeOpen()
                                                If DwgLtpTblOpn.Has(LayTyp) = True Then
                                                    ' CONTINUOUS takes the drawing's built-in id. A
                                                    ' linetype the drawing lacks is loaded from
                                                    ' ACAD.LIN, and a failed load leaves the layer's
                                                    ' linetype unchanged.
                                                    If LayTyp.ToUpper = "CONTINUOUS" Then
                                                        LayTlr.LinetypeObjectId = SymbolUtilityServices.GetLinetypeContinuousId(DwgDat1)
                                                    Else
                                                        LayTlr.LinetypeObjectId = DwgLtpTblOpn(LayTyp)
                                                    End If
                                                Else
                                                    Try
                                                        DwgDat1.LoadLineTypeFile(LayTyp, "ACAD.LIN")
                                                        If DwgLtpTblOpn.Has(LayTyp) = True Then
                                                            LayTlr.LinetypeObjectId = DwgLtpTblOpn(LayTyp)
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            End If
                                            If String.IsNullOrEmpty(LayWgt) = False Then
                                                LayTlr.LineWeight = SupGenWeights.WeightIndex(LayWgt)
                                            End If
                                            If String.IsNullOrEmpty(LayPSt) = False Then
                                                LayTlr.PlotStyleName = LayPSt
                                            End If
                                            If String.IsNullOrEmpty(LayPlt) = False Then
                                                ' Y and N are accepted in either case; any other
                                                ' value leaves plotting unchanged.
                                                If LayPlt.ToUpper = "Y" Then
                                                    LayTlr.IsPlottable = True
                                                End If
                                                If LayPlt.ToUpper = "N" Then
                                                    LayTlr.IsPlottable = False
                                                End If
                                            End If
                                            If String.IsNullOrEmpty(LayDes) = False Then
                                                LayTlr.Description = LayDes
                                            End If

                                            'Yep, the drawing did have to change
                                            DwgUpd = True

                                        End If

                                    Next

                                ' The grid's last row is never applied. Values in column 1 go
                                ' through PrpGetString before being stored.
                                Case "PropSet"

                                    'Cycle through the collection for a record of what's in the drawing
                                    Dim SumInf As DatabaseSummaryInfoBuilder = New DatabaseSummaryInfoBuilder(DwgDat1.SummaryInfo)

                                    'Pick up the data there
                                    If PrpTit.Checked = True Then SumInf.Title = PrpGetString(PrpFL1.Text)
                                    If PrpSub.Checked = True Then SumInf.Subject = PrpGetString(PrpFL2.Text)
                                    If PrpAut.Checked = True Then SumInf.Author = PrpGetString(PrpFL3.Text)
                                    If PrpKey.Checked = True Then SumInf.Keywords = PrpGetString(PrpFL4.Text)
                                    If PrpCom.Checked = True Then SumInf.Comments = PrpGetString(PrpFL5.Text)
                                    If PrpHlb.Checked = True Then SumInf.HyperlinkBase = PrpGetString(PrpFL6.Text)
                                    If PrpLsb.Checked = True Then SumInf.LastSavedBy = PrpGetString(PrpFL7.Text)
                                    If PrpRev.Checked = True Then SumInf.RevisionNumber = PrpGetString(PrpFL8.Text)

                                    'Adjust the custom fields here
                                    If PrpGrd.RowCount > 1 Then

                                        'Set up a table here
                                        Dim PrpTbl As System.Collections.IDictionary = SumInf.CustomPropertyTable

                                        'Cycle through the grid of custom elements
                                        For PrpCnt = 0 To PrpGrd.RowCount - 2

                                            'Track whether we're requiring an update here
                                            Dim HadKey As Boolean = False

                                            'Pick up the values here
                                            Dim PrpVar As String = PrpGrd(0, PrpCnt).Value
                                            Dim PrpOld As String = PrpGrd(1, PrpCnt).Value
                                            Dim PrpNew As String = PrpGetString(PrpOld)

                                            'Take a look at the dataset available, clean up the case to match
                                            For Each CmpVar As String In PrpTbl.Keys
                                                ' A custom key that differs only in case takes the
                                                ' drawing's spelling, so the value is replaced
                                                ' instead of a second key being added.
                                                If CmpVar.ToUpper = PrpVar.ToUpper Then
                                                    PrpVar = CmpVar
                                                    HadKey = True
                                                    Exit For
                                                End If
                                            Next

                                            'Set the value here based on whether we have an existing setting or if we need it added
                                            If HadKey = True Then
                                                PrpTbl.Item(PrpVar) = PrpNew
                                            Else
                                                PrpTbl.Add(PrpVar, PrpNew)
                                            End If

                                        Next

                                    End If

                                    'Ok, apply the summary information to the drawing
                                    DwgDat1.SummaryInfo = SumInf.ToDatabaseSummaryInfo

                                    'This no matter what needs to come back as updated
                                    DwgUpd = True

                                ' Steps run in this order: dictionary entries, blank block names,
                                ' draw orders, layer filters, layer states, RAK xdata, empty text
                                ' and zero-length curves, a cancel check, groups and plot
                                ' settings. Then the symbol-table records are gathered in ObjPur
                                ' and purged repeatedly, and last the layers in a single pass.
                                Case "Purge"

                                    'Suck in the configuration dictionary and review whether for purging
                                    If PurDic.Checked = True Then

                                        'Let's see what we've got here, open the dictionary
                                        Dim DwgDicItm As DBDictionary = DwgTrn.GetObject(DwgDat1.NamedObjectsDictionaryId, OpenMode.ForWrite)

                                        'Keys to remove once the walk is done
                                        Dim PurKey As New List(Of String)

                                        'Cycle through the dictionary one item at a time
                                        For Each DicIte As DictionaryEntry In DwgDicItm

                                            'Get our answer if we should do something here
                                            Dim PurThs As Boolean = False

                                            'If we've got a global nuke, stop here
                                            If PurAll.Checked Then

                                                'Do the nuke right now
                                                PurThs = True

                                            Else

                                                'Next, do we have a special to check here none match all, check
                                                If PurSpc.Checked Then

                                                    'Cycle through the include
                                                    For Each SpcInc As String In IncLst
                                                        ' A pattern with * at both ends is a plain substring
                                                        ' test, for example *ACAD* matches any key
                                                        ' containing ACAD. Anything else is used as a
                                                        ' regular expression against the upper-cased key.
                                                        ' The first match ends the search.
                                                        If SpcInc.StartsWith("*") And SpcInc.EndsWith("*") Then
                                                            SpcInc = SpcInc.Substring(1, Math.Max(SpcInc.Length - 2, 0))
                                                            If DicIte.Key.ToString.ToUpper.Contains(SpcInc) = True Then
                                                                PurThs = True
                                                                Exit For
                                                            End If
                                                        ElseIf SpcInc.Length > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch(DicIte.Key.ToString.ToUpper, SpcInc) Then
                                                            PurThs = True
                                                            Exit For
                                                        End If
                                                    Next

                                                    'Cycle through the exclusions and override the include where appropriate
                                                    For Each SpcExc As String In ExcLst
                                                        ' Exclusions run after inclusions and win. A key
                                                        ' that matches both is kept.
                                                        If SpcExc.StartsWith("*") And SpcExc.EndsWith("*") Then
                                                            SpcExc = SpcExc.Substring(1, Math.Max(SpcExc.Length - 2, 0))
                                                            If DicIte.Key.ToString.ToUpper.Contains(SpcExc) = True Then
                                                                PurThs = False
                                                                Exit For
                                                            End If
                                                        ElseIf System.Text.RegularExpressions.Regex.IsMatch(DicIte.Key.ToString.ToUpper, SpcExc) Then
                                                            PurThs = False
                                                            Exit For
                                                        End If
                                                    Next

                                                End If
                                            End If

                                            'Did we have a match?
                                            If PurThs = True Then
                                                'Excellent score, we can queue it for removal here
                                                PurKey.Add(DicIte.Key.ToString)

                                                'Dictionary was modified
                                                DwgUpd = True
                                            End If

                                        Next

                                        'Remove the matched entries now that the walk is over
                                        For Each DicKey As String In PurKey
                                            DwgDicItm.Remove(DicKey)
                                        Next

                                    End If

                                    'Purge blocks with a blank names section properly
                                    If PurBla.Checked = True Then

                                        'Pick up the block table entry
                                        Dim BlkTblOpn As BlockTable = DwgDat1.BlockTableId.GetObject(OpenMode.ForRead)

                                        'Process thee blocks entries
                                        For Each DwgBlk As ObjectId In BlkTblOpn

                                            'Only changes for this family member of the AutoCAD Product Family
                                            Dim DwgBlkRec As BlockTableRecord = DwgTrn.GetObject(DwgBlk, OpenMode.ForRead)

                                            'If we have found a blank block, than process it properly
                                            If DwgBlkRec.Name = "" Then

                                                'Block was updated
                                                DwgBlkRec.UpgradeOpen()

                                                'Change things up
                                                DwgBlkRec.Name = "BLANK_" & SupExtDateTime.DateTimeKey(Nothing)

                                                'Drawing was updated
                                                DwgUpd = True

                                                'Log this change
                                                If CreLog.Checked Then
                                                    ' The log line is written after the rename, so it
                                                    ' shows the new BLANK_ name.
                                                    My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Blank block renamed to {1}{2}", Now.ToString, DwgBlkRec.Name, vbCrLf), True)
                                                End If

                                            End If

                                        Next

                                    End If

                                    'Get rid of draw orders properly
                                    If PurDot.Checked = True Then

                                        'Process the blocks table entries
                                        For Each DwgBlk As ObjectId In DwgBlkTblOpn

                                            'Only changes for this family member of the AutoCAD Product Family
                                            Dim DwgBlkRec As BlockTableRecord = DwgBlk.GetObject(OpenMode.ForRead)

                                            'Only dynamic blocks
                                            If DwgBlkRec.ExtensionDictionary.IsValid = True Then

                                                'Drerefence
                                                Dim DwgBlkOrd As DrawOrderTable = DwgBlkRec.DrawOrderTableId.GetObject(OpenMode.ForWrite)

                                                'Let's nuke this guy
                                                DwgBlkOrd.Erase()

                                                'We did something, yippie
                                                DwgUpd = True

                                            End If

                                        Next

                                    End If

                                    'Get rid of layer filters
                                    If PurFlt.Checked = True Then

                                        'Darn, no global cleanup? Let's see what we've got here
                                        Dim LayLst As LayerFilter = Nothing

                                        'Let's get all the filters and work through this mess
                                        Dim LayFltTre As LayerFilterTree = DwgDat1.LayerFilters

                                        'Get the rest when we need to process it
                                        Dim LayFltCol As LayerFilterCollection = LayFltTre.Root.NestedFilters

                                        'Cycle through these factors
                                        For LayIde As Integer = LayFltCol.Count - 1 To 0 Step -1

                                            'Get the layer filter here
                                            LayLst = LayFltCol(LayIde)

                                            'Well lookie here, children, we can delete
                                            If LayLst.AllowDelete = True Then

                                                'Bye bye now
                                                LayFltCol.Remove(LayLst)

                                                'Drawing was updated
                                                DwgUpd = True

                                            End If

                                        Next

                                        'Place it back in play
                                        DwgDat1.LayerFilters = LayFltTre

                                    End If

                                    'Get the unused layer states here
                                    If PurSta.Checked = True Then

                                        'Clear out the layer states
                                        Dim LayStaMgr As LayerStateManager = DwgDat1.LayerStateManager
                                        ' Passing True creates the layer-state dictionary when the
                                        ' drawing has none. Every layer state in it is deleted,
                                        ' not only unused ones.
                                        Dim LayStaCol As DBDictionary = DwgTrn.GetObject(DwgDat1.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead)

                                        'Walk through the entries here
                                        For Each DicIte As DictionaryEntry In LayStaCol

                                            'Whack this one
                                            LayStaMgr.DeleteLayerState(DicIte.Key)

                                            'And it's shot
                                            DwgUpd = True

                                        Next

                                    End If

                                    'Get rid of any layers that has nothing on them
                                    If PurLmn.Checked = True Then

                                        'Punch in this location
                                        If CType(DwgTrn.GetObject(DwgDat1.RegAppTableId, OpenMode.ForRead), RegAppTable).Has("RAK") Then

                                            'Pick up the result buffer
                                            Dim LayLckRbf As ResultBuffer = New ResultBuffer

                                            'Drop this one in
                                            LayLckRbf.Add(New TypedValue(1001, "RAK"))

                                            'Pick up the layer table
                                            Dim LayTblOpn As LayerTable = DwgDat1.LayerTableId.GetObject(OpenMode.ForRead)

                                            'If we've got it, ax it
                                            For Each LayTid As ObjectId In LayTblOpn

                                                'Reference the layer properly
                                                Dim LayTlr As LayerTableRecord = DwgTrn.GetObject(LayTid, OpenMode.ForWrite)

                                                'Now add this to the XData
                                                LayTlr.XData = LayLckRbf

                                            Next

                                            'Drawing was changed
                                            DwgUpd = True

                                        End If

                                    End If

                                    'Get rid of empty and zero length lines here
                                    If PurEmp.Checked = True Or PurZer.Checked = True Then

                                        'Process the blocks table entries
                                        For Each DwgBlk As ObjectId In DwgBlkTblOpn

                                            'Only changes for this family member of the AutoCAD Product Family
                                            Dim DwgBlkRec As BlockTableRecord = DwgTrn.GetObject(DwgBlk, OpenMode.ForWrite)

                                            'Don't want to whack these
                                            If DwgBlkRec.Name.ToUpper.StartsWith("*MODEL") = True Or DwgBlkRec.Name.ToUpper.StartsWith("*PAPER") = True Then

                                                'Process the blocks table entries
                                                For Each DwgEnt As ObjectId In DwgBlkRec

                                                    'Let's see what we've got here
                                                    Dim DwgObj As Entity = DwgTrn.GetObject(DwgEnt, OpenMode.ForRead)

                                                    'Check for a locked layer, if it is we don't play
                                                    If CType(DwgTrn.GetObject(DwgLayTblOpn(DwgObj.Layer), OpenMode.ForRead), LayerTableRecord).IsLocked = False Then

                                                        'Split these up based on what we find
                                                        Select Case DwgObj.GetType.Name

                                                            ' Only model and paper space entities on unlocked
                                                            ' layers reach here. DBText is erased only when
                                                            ' TextString is exactly empty, so text holding
                                                            ' spaces stays.
                                                            Case "DBText"
                                                                'Empty text

                                                                'Empty Text, this can be zapped
                                                                If PurEmp.Checked = True Then

                                                                    'Get at whatever it is
                                                                    Dim DwgNot As DBText = DwgObj

                                                                    'If we've found an emptry value here, get rid of it
                                                                    If DwgNot.TextString = "" Then
                                                                        ' The entity was opened ForRead and needs write
                                                                        ' access before Erase.
                                                                        DwgNot.UpgradeOpen()
                                                                        DwgNot.Erase()
                                                                        DwgUpd = True
                                                                    End If

                                                                End If

                                                            ' MText counts as empty when its contents are blank
                                                            ' or are only the four-character \A1; code.
                                                            Case "MText"
                                                                'Empty text

                                                                'Empty Text, this can be zapped
                                                                If PurEmp.Checked = True Then

                                                                    'Get at whatever it is
                                                                    Dim DwgNot As MText = DwgObj

                                                                    'If we've found an emptry value here, get rid of it
                                                                    If DwgNot.Contents = "" Or DwgNot.Contents = "\A1;" Then
                                                                        DwgNot.UpgradeOpen()
                                                                        DwgNot.Erase()
                                                                        DwgUpd = True
                                                                    End If

                                                                End If

                                                            ' Every other entity is tried as a Curve. Entities
                                                            ' that are not curves fail the cast and are skipped
                                                            ' by the Catch.
                                                            Case Else

                                                                'Zero length line, curve and geometries
                                                                If PurZer.Checked = True Then
                                                                    Try
                                                                        Dim DwgCrv As Curve = DwgObj
                                                                        Dim DwgLen As Double = DwgCrv.GetDistanceAtParameter(DwgCrv.EndParam)
                                                                        ' The test is exact equality with 0. A line whose
                                                                        ' ends coincide is erased; one only a tiny distance
                                                                        ' long is kept.
                                                                        If DwgLen = 0 Then
                                                                            DwgObj.UpgradeOpen()
                                                                            DwgObj.Erase()
                                                                            DwgUpd = True
                                                                        End If
                                                                    Catch ex As Exception
                                                                    End Try
                                                                End If

                                                        End Select

                                                    End If

                                                Next

                                            End If

                                        Next

                                    End If

                                    'If we've cancelled out, jump ship
                                    If PrcAct = False Then Exit Sub

                                    'Empty groups need removal in this drawing 
                                    If PurGrp.Checked = True Then

                                        'Grab the group dictionary here
                                        Dim GrpDic As DBDictionary = DwgTrn.GetObject(DwgDat1.GroupDictionaryId, OpenMode.ForWrite)

                                        'Return the entities here, group collection
                                        For Each GrpIte As DictionaryEntry In GrpDic

                                            'Reference the group itself
                                            Dim GrpRef As Group = DwgTrn.GetObject(GrpIte.Value, OpenMode.ForWrite)

                                            'Test for zero value
                                            If GrpRef.NumEntities = 0 Then
                                                ' A group with no members is always erased. With
                                                ' PurGrA checked, every group is erased.
                                                GrpRef.Erase()
                                                DwgUpd = True
                                            ElseIf PurGrA.Checked = True Then
                                                GrpRef.Erase()
                                                DwgUpd = True
                                            End If

                                        Next

                                    End If

                                    'How about plot style configuration settings
                                    If PurPcf.Checked = True Then

                                        'Pick up the plot style dictionary here
                                        Dim PltDic As DBDictionary = DwgTrn.GetObject(DwgDat1.PlotSettingsDictionaryId, OpenMode.ForWrite)

                                        'Walk the dictionary treee
                                        For Each PltIte As DictionaryEntry In PltDic

                                            'Using this reference
                                            Dim PltSet As PlotSettings = DwgTrn.GetObject(PltIte.Value, OpenMode.ForRead)

                                            'Erase this now
                                            PltDic.Remove(PltSet.Id)

                                            'It's been updated now
                                            DwgUpd = True

                                        Next

                                    End If

                                    'Create an array to track which items need to be purged
                                    Dim ObjPur As New ObjectIdCollection

                                    'See which RegApps can be zapped
                                    If PurAid.Checked = True Then

                                        'Pick up the reg app table
                                        Dim AppTbl As RegAppTable = DwgTrn.GetObject(DwgDat1.RegAppTableId, OpenMode.ForRead)

                                        'Process thee blocks entries
                                        For Each AppRec As ObjectId In AppTbl

                                            'Reference the app record 
                                            Dim AppObj As RegAppTableRecord = DwgTrn.GetObject(AppRec, OpenMode.ForRead)

                                            'Pick up the linetype readout
                                            If AppObj.IsDependent = False Then

                                                'Add this item to the array
                                                ObjPur.Add(AppRec)

                                            ElseIf PurDep.Checked = True Then

                                                'Add this item to the array
                                                ObjPur.Add(AppRec)

                                            End If

                                        Next

                                    End If

                                    'See which annoextion scales can be whacked
                                    If PurAnn.Checked = True Then

                                        'CLear this sucker now
                                        Dim StyCtxMgr As ObjectContextManager = DwgDat1.ObjectContextManager

                                        'Style context manager promo
                                        If StyCtxMgr IsNot Nothing Then

                                            'Now my variable assignment
                                            Dim StyCtxColl As ObjectContextCollection = StyCtxMgr.GetContextCollection("ACDB_ANNOTATIONSCALES")

                                            'Profile this item here
                                            If StyCtxColl IsNot Nothing Then

                                                'Work through the collection here
                                                For Each DwgCon As ObjectContext In StyCtxColl

                                                    ' Annotation scales join the same ObjPur set as the
                                                    ' table records, so only scales that the Purge
                                                    ' filter leaves in the set are erased.
                                                    If TypeOf DwgCon Is AnnotationScale Then

                                                        'Create our nuke list here
                                                        ObjPur.Add(New ObjectId(DwgCon.UniqueIdentifier))

                                                    End If

                                                Next
                                            End If

                                        End If

                                    End If

                                    'Get rid of any unreferenced blocks
                                    If PurBlk.Checked = True Then

                                        'Pick up the block table entry
                                        Dim BlkTblOpn As BlockTable = DwgDat1.BlockTableId.GetObject(OpenMode.ForRead)

                                        'Process the blocks table entries
                                        For Each BlkRec As ObjectId In BlkTblOpn

                                            'Reference the app record 
                                            Dim BlkObj As BlockTableRecord = DwgTrn.GetObject(BlkRec, OpenMode.ForRead)

                                            'Pick up the linetype readout
                                            If BlkObj.IsDependent = False Then

                                                'Add this item to the array
                                                ObjPur.Add(BlkRec)

                                            ElseIf PurDep.Checked = True Then

                                                'Add this item to the array
                                                ObjPur.Add(BlkRec)

                                            End If

                                        Next

                                    End If

                                    'See which dimension styles can be whacked
                                    If PurDim.Checked = True Then

                                        'Pick up the word substitution table
                                        Dim DimTyl As DimStyleTable = DwgTrn.GetObject(DwgDat1.DimStyleTableId, OpenMode.ForRead)

                                        'Cycle through each style name here
                                        For Each DimRec As ObjectId In DimTyl

                                            'Reference the app record 
                                            Dim DimRef As DimStyleTableRecord = DwgTrn.GetObject(DimRec, OpenMode.ForRead)

                                            'Pick up the linetype readout
                                            If DimRef.IsDependent = False Then

                                                'Add this item to the array
                                                ObjPur.Add(DimRec)

                                            ElseIf PurDep.Checked = True Then

                                                'Add this item to the array
                                                ObjPur.Add(DimRec)

                                            End If

                                        Next

                                    End If

                                    'Get the empty linetypes that we can expunge here
                                    If PurLtp.Checked = True Then

                                        'Pick up the word substitution table
                                        Dim LtpTbl As LinetypeTable = DwgTrn.GetObject(DwgDat1.LinetypeTableId, OpenMode.ForRead)

                                        'Cycle through each style name here
                                        For Each LtpRec As ObjectId In LtpTbl

                                            'Reference the app record 
                                            Dim LtpRef As LinetypeTableRecord = DwgTrn.GetObject(LtpRec, OpenMode.ForRead)

                                            'Pick up the linetype readout
                                            If LtpRef.IsDependent = False Then

                                                'Add this item to the array
                                                ObjPur.Add(LtpRef.Id)

                                            ElseIf PurDep.Checked = True Then

                                                'Add this item to the array
                                                ObjPur.Add(LtpRef.Id)

                                            End If

                                        Next

                                    End If

                                    'See which styles can be whacked here
                                    If PurSty.Checked = True Then

                                        'Pick up the word substitution table
                                        Dim StyTbl As TextStyleTable = DwgTrn.GetObject(DwgDat1.TextStyleTableId, OpenMode.ForRead)

                                        'Cycle through each style name here
                                        For Each StyRec As ObjectId In StyTbl

                                            'Reference the app record 
                                            Dim StyRef As TextStyleTableRecord = DwgTrn.GetObject(StyRec, OpenMode.ForRead)

                                            'Pick up the linetype readout
                                            If StyRef.IsDependent = False Then

                                                'Add this item to the array
                                                ObjPur.Add(StyRef.Id)

                                            ElseIf PurDep.Checked = True Then

                                                'Add this item to the array
                                                ObjPur.Add(StyRef.Id)

                                            End If

                                        Next

                                    End If

                                    'Let's get us an ucs release
                                    If PurUcs.Checked = True Then

                                        'Reference to the UCS table entry
                                        Dim UcsTbl As UcsTable = DwgTrn.GetObject(DwgDat1.UcsTableId, OpenMode.ForRead)

                                        'Process through the collection here
                                        For Each UcsRec As ObjectId In UcsTbl

                                            ' As for every table gathered here, independent
                                            ' records always join ObjPur and xref-dependent ones
                                            ' only when PurDep is checked.
                                            Dim UcsRef As UcsTableRecord = DwgTrn.GetObject(UcsRec, OpenMode.ForRead)

                                            'If independent then we can whack these
                                            If UcsRef.IsDependent = False Then

                                                'Add this one to the list
                                                ObjPur.Add(UcsRef.Id)

                                            ElseIf PurDep.Checked = True Then

                                                'Add this one to the list
                                                ObjPur.Add(UcsRef.Id)

                                            End If

                                        Next

                                    End If

                                    'View restrictions here
                                    If PurVue.Checked = True Then

                                        'Reference to the UCS table entry
                                        Dim VueTbl As ViewTable = DwgTrn.GetObject(DwgDat1.ViewTableId, OpenMode.ForRead)

                                        'Process through the collection here
                                        For Each VueRec As ObjectId In VueTbl

                                            Dim VueRef As ViewTableRecord = DwgTrn.GetObject(VueRec, OpenMode.ForRead)

                                            'If independent then we can whack these
                                            If VueRef.IsDependent = False Then

                                                'Add this one to the list
                                                ObjPur.Add(VueRef.Id)

                                            ElseIf PurDep.Checked = True Then

                                                'Add this one to the list
                                                ObjPur.Add(VueRef.Id)

                                            End If

                                        Next

                                    End If

                                    'Any items in our list get whacked here
                                    If ObjPur.Count > 0 Then

                                        'Route out the purge records here
                                        Dim RteCnt As Integer = 0
                                        ' Database.Purge removes from ObjPur every ID that is
                                        ' still referenced, so ObjPlt is copied first to remember
                                        ' the whole set. Erasing one pass's survivors can free
                                        ' others; for example, a style erased in pass 1 may have
                                        ' been the only user of a linetype. Each pass hands the
                                        ' unerased remainder to the next pass. The loop stops when
                                        ' Purge leaves nothing or after 25 passes. Example: 10 IDs
                                        ' go in and Purge returns 3; those 3 are erased and
                                        ' dropped from ObjPlt, so pass 2 starts with the other 7.
                                        Dim RteEnd As Boolean = False

                                        'Now using this item, hit them in sequence
                                        Do

                                            'Max the routes, not going deeper than 25 here
                                            RteCnt += 1

                                            'New route items
                                            Dim ObjPlt As New ObjectIdCollection

                                            'Track the plot item
                                            For Each ObjIte As ObjectId In ObjPur

                                                'Add the items
                                                ObjPlt.Add(ObjIte)

                                            Next

                                            'Get us a route collection here
                                            DwgDat1.Purge(ObjPur)

                                            'This is our control flag
                                            If ObjPur.Count > 0 Then

                                                'Now go ahead and delete them here
                                                For Each ObjIte As ObjectId In ObjPur

                                                    'Open the item for writing here
                                                    Dim ObjRef As DBObject = DwgTrn.GetObject(ObjIte, OpenMode.ForWrite)

                                                    'Fry them here
                                                    Try

                                                        'Erase, baby erase
                                                        ObjRef.Erase()
                                                        ' Only an ID whose Erase succeeded leaves ObjPlt, so
                                                        ' a record that throws on Erase is offered to Purge
                                                        ' again on the next pass.
                                                        ObjPlt.Remove(ObjIte)
                                                        DwgUpd = True

                                                    Catch ex As Exception

                                                    End Try

                                                Next

                                                'Clean the array out to vastly simplify things here
                                                ObjPur.Clear()

                                                'We need to take this guy into account here
                                                For Each Objid As ObjectId In ObjPlt
                                                    ' ObjPur now holds only the IDs that were not erased
                                                    ' and becomes the input of the next pass.
                                                    ObjPur.Add(Objid)
                                                Next

                                            Else

                                                'Always have to exit the loop here
                                                RteEnd = True

                                            End If

                                            'Control variable
                                            If RteCnt >= 25 Then RteEnd = True

                                        Loop Until RteEnd = True

                                    End If

                                    'Layer clean up here if we want to
                                    If PurLay.Checked = True Then

                                        'Cycle through each layer name here
                                        For Each LayRec As ObjectId In DwgLayTblOpn

                                            'Reference the app record 
                                            Dim LayRef As LayerTableRecord = DwgTrn.GetObject(LayRec, OpenMode.ForRead)

                                            'Pick up the linetype readout
                                            If LayRef.IsDependent = False Then

                                                'Add this item to the array
                                                ObjPur.Add(LayRef.Id)

                                            ElseIf PurDep.Checked = True Then

                                                'Add this item to the array
                                                ObjPur.Add(LayRef.Id)

                                            End If

                                        Next

                                        'Cycle through the blocks collection and whack those unused
                                        DwgDat1.Purge(ObjPur)

                                        'Whack these with a vengeance
                                        For Each DwgPur As ObjectId In ObjPur

                                            'Quick reference to the object being processed
                                            DwgTrn.GetObject(DwgPur, OpenMode.ForWrite).Erase()

                                            'Drawing changed
                                            DwgUpd = True

                                        Next

                                        'Slaughtered a layer, rebuild this sucker
                                        DwgUpd = True

                                    End If

                                ' Grid column 0 is the block name and column 1 the drawing it is
                                ' rebuilt from. A row whose file does not exist is skipped without
                                ' a message. Database.Insert with a block name builds that
                                ' definition from the source drawing and replaces one of the same
                                ' name. Existing inserts keep their old attribute references
                                ' unless RedIns rebuilds them below.
                                Case "Redefine"

                                    'Actually go through all the blocks and replace what we've got here
                                    For RedCnt As Integer = 0 To RedGrd.RowCount - 1

                                        'Pickup the argument
                                        Dim RedBlk As String = RedGrd.Item(0, RedCnt).Value
                                        Dim RedPat As String = RedGrd.Item(1, RedCnt).Value

                                        'If we got a good file, let's process this 
                                        If System.IO.File.Exists(RedPat) Then

                                            'Set this to null, we're going to need it
                                            Dim BlkIns As ObjectId = ObjectId.Null

                                            'Process the drawing and the
                                            Using DwgDtb = New Database(False, False)

                                                ' A read or insert failure is echoed to the editor
                                                ' and the row is skipped. BlkIns stays Null, so the
                                                ' attribute rebuild below does not run for that row.
                                                Try

                                                    'Read and pick up the drawing file here
                                                    DwgDtb.ReadDwgFile(RedPat, System.IO.FileShare.Read, True, "")

                                                    'Overwrite whatever we've got here
                                                    BlkIns = DwgDat1.Insert(RedBlk, DwgDtb, False)

                                                    'Log this event
                                                    If CreLog.Checked = True Then
                                                        My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Block {1} redefined from drawing {2}{3}", Now.ToString, RedBlk, RedPat, vbCrLf), True)
                                                    End If

                                                    ' Updated was made 
                                                    DwgUpd = True

                                                Catch ex As Exception
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Redefining [" & RedBlk & "] in [" & DwgFil & "]", True)
                                                End Try

                                            End Using

                                            'Let's go ahead and see what redefined source block has in it
                                            If BlkIns.IsValid = True AndAlso RedIns.Checked = True Then

                                                'Create a variable to track this
                                                Dim RedDef As BlockTableRecord = BlkIns.GetObject(OpenMode.ForWrite, False, True)

                                                'Grab the block references here and the definitions
                                                Dim RedRef As ObjectIdCollection = RedDef.GetBlockReferenceIds(True, False)

                                                'These provide a list of all the attributes and their
                                                For Each InsIde As ObjectId In RedRef

                                                    'Reference to the insert
                                                    Dim InsRef As BlockReference = InsIde.GetObject(OpenMode.ForWrite, False, True)

                                                    'See what kind of list we've got here
                                                    Dim AttVal As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(InsRef)

                                                    'Next, this takes anything from the original insert and goes with it in the update process
                                                    If InsRef.AttributeCollection.Count > 0 Then

                                                        'Track attributes widths here
                                                        Dim WidBlk As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
                                                        ' Width and position are keyed by tag, ignoring
                                                        ' case. A tag repeated within one insert makes Add
                                                        ' throw.
                                                        Dim PosBlk As New Dictionary(Of String, Point3d)(StringComparer.OrdinalIgnoreCase)

                                                        'We've got something to work with here, collect some values here
                                                        For Each AttIde As ObjectId In InsRef.AttributeCollection

                                                            'Open up this reference and get at the tag and value
                                                            Dim AttRef As AttributeReference = AttIde.GetObject(OpenMode.ForWrite, False, True)

                                                            'Pick up any values we've found here
                                                            If AttRef.IsMTextAttribute = True Then
                                                                ' A multiline attribute stores its MText width and
                                                                ' no position. A single-line one stores its width
                                                                ' factor and its position.
                                                                Dim AttMTx As MText = AttRef.MTextAttribute
                                                                WidBlk.Add(AttRef.Tag, AttMTx.Width)
                                                            Else
                                                                WidBlk.Add(AttRef.Tag, AttRef.WidthFactor)
                                                                PosBlk.Add(AttRef.Tag, AttRef.Position)
                                                            End If

                                                            'Get rid of this puppy, it's going to need to be replaced anyways
                                                            AttRef.Erase()

                                                        Next

                                                        'Now add the attributes we have to the new block, adding text they already have
                                                        For Each AttIde As ObjectId In RedDef

                                                            'Pick up the object here
                                                            Dim AttDef As Entity = DwgTrn.GetObject(AttIde, OpenMode.ForWrite, False, True)

                                                            'Check to see if it's a attribute definition
                                                            If TypeOf AttDef Is AttributeDefinition Then

                                                                Using DwgDtl As AttributeDefinition = AttDef

                                                                    'Create this
                                                                    Using DwgAtt As New AttributeReference

                                                                        'Set the properties of the attribute
                                                                        DwgAtt.SetDatabaseDefaults(DwgDat1)

                                                                        ' Building from the definition with the insert's
                                                                        ' BlockTransform places the new attribute where the
                                                                        ' definition sits for this insert's position, scale
                                                                        ' and rotation.
                                                                        DwgAtt.SetAttributeFromBlock(DwgDtl, InsRef.BlockTransform)

                                                                        ' Only tags that existed on the old insert with a
                                                                        ' non-null value get the old text back; the lookup
                                                                        ' uses the upper-cased tag. Other tags keep the
                                                                        ' definition's default. DwgUpd is set only in this
                                                                        ' branch.
                                                                        If AttVal.ContainsKey(DwgAtt.Tag.ToUpper) AndAlso AttVal.Item(DwgAtt.Tag.ToUpper) IsNot Nothing Then

                                                                            'Set local db before assigning the attribute text string
                                                                            Dim CurDb As Database = HostApplicationServices.WorkingDatabase
                                                                            ' TextString and AdjustAlignment work against the
                                                                            ' working database, so the working database points
                                                                            ' at this side database for these calls. The next
                                                                            ' lines put the previous one back.
                                                                            HostApplicationServices.WorkingDatabase = DwgDat1

                                                                            DwgAtt.TextString = AttVal.Item(DwgAtt.Tag.ToUpper)

                                                                            DwgAtt.AdjustAlignment(DwgDat1)

                                                                            HostApplicationServices.WorkingDatabase = CurDb

                                                                            ' For a multiline attribute the stored value goes
                                                                            ' into the MText width and is assigned back. For a
                                                                            ' single-line one it goes into WidthFactor. Which
                                                                            ' applies depends on the new attribute, not the old
                                                                            ' one.
                                                                            If RedWid.Checked = True Then

                                                                                'Attach any widths
                                                                                If WidBlk.ContainsKey(DwgAtt.Tag) Then
                                                                                    If DwgAtt.IsMTextAttribute = True Then
                                                                                        Dim DwgMTx As MText = DwgAtt.MTextAttribute
                                                                                        DwgMTx.Width = WidBlk(DwgAtt.Tag)
                                                                                        DwgAtt.MTextAttribute = DwgMTx
                                                                                    Else
                                                                                        DwgAtt.WidthFactor = WidBlk(DwgAtt.Tag)
                                                                                    End If
                                                                                End If

                                                                            End If

                                                                            ' Only single-line attributes recorded a position,
                                                                            ' so multiline attributes are never moved here.
                                                                            If RedPos.Checked = True Then

                                                                                'Match up the position on the new attribute with the old
                                                                                If PosBlk.ContainsKey(DwgAtt.Tag) AndAlso SupExtPoint3d.IsValid(PosBlk.Item(DwgAtt.Tag)) Then
                                                                                    ' Moves the new attribute by the vector from its own
                                                                                    ' position to the old one. Example: new at (10,5,0)
                                                                                    ' and old at (12,5,0) gives a displacement of
                                                                                    ' (2,0,0).
                                                                                    Dim BlkOrg As Point3d = DwgAtt.Position
                                                                                    Dim BlkVec As Vector3d = BlkOrg.GetVectorTo(PosBlk.Item(DwgAtt.Tag))
                                                                                    DwgAtt.TransformBy(Matrix3d.Displacement(BlkVec))
                                                                                End If

                                                                            End If

                                                                            'Drawing was updated
                                                                            DwgUpd = True

                                                                        End If

                                                                        'Set the tag
                                                                        InsRef.AttributeCollection.AppendAttribute(DwgAtt)
                                                                        ' The attribute must be appended to the insert
                                                                        ' before the transaction is told about it, so that
                                                                        ' it already has an owner when it becomes
                                                                        ' database-resident.
                                                                        DwgTrn.AddNewlyCreatedDBObject(DwgAtt, True)

                                                                        'Run the field update command on this
                                                                        SupExtAttributeRef.FieldUpdate(DwgAtt, InsRef.ObjectId)

                                                                        If CreLog.Checked Then
                                                                            My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Block {1}, Attribute Tag {2}, value {3} added to insert.{4}", Now.ToString, RedBlk, DwgAtt.Tag, DwgAtt.TextString, vbCrLf), True)
                                                                        End If

                                                                    End Using

                                                                End Using
                                                            End If
                                                        Next


                                                    End If

                                                Next
                                            End If
                                        End If
                                    Next

                                ' Columns are category, old name and new name. For symbol-table
                                ' categories a rename happens only when the old name exists and
                                ' the new one does not, so a row whose target name already exists
                                ' does nothing.
                                Case "Rename"

                                    'Actually go through all the blocks and replace what we've got here
                                    For RenCnt As Integer = 0 To RenGrd.RowCount - 1

                                        'Pickup the argument
                                        Dim RenCat As String = RenGrd.Item(0, RenCnt).Value
                                        Dim RenOld As String = RenGrd.Item(1, RenCnt).Value
                                        Dim RenNew As String = RenGrd.Item(2, RenCnt).Value

                                        'Block rennames here
                                        Select Case RenCat
                                            Case "Block"

                                                'Pick up the block table entry
                                                Dim BlkTblOpn As BlockTable = DwgDat1.BlockTableId.GetObject(OpenMode.ForRead)

                                                'Process the blocks table entries
                                                If BlkTblOpn.Has(RenOld) = True AndAlso BlkTblOpn.Has(RenNew) = False Then

                                                    'Only changes for this family member of the AutoCAD Product Family
                                                    Dim BlkTblRec As BlockTableRecord = DwgTrn.GetObject(BlkTblOpn(RenOld), OpenMode.ForWrite)

                                                    'Non readonly, fire away
                                                    BlkTblRec.Name = RenNew

                                                    'We've just renamed a block
                                                    DwgUpd = True

                                                End If

                                            Case "DimStyle"

                                                'Pick up the dimension style table entry
                                                Dim DimSytOpn As DimStyleTable = DwgDat1.DimStyleTableId.GetObject(OpenMode.ForRead)

                                                'Process the blocks table entries
                                                If DimSytOpn.Has(RenOld) = True AndAlso DimSytOpn.Has(RenNew) = False Then

                                                    'Only changes for this family member of the AutoCAD Product Family
                                                    Dim DimSytRec As DimStyleTableRecord = DwgTrn.GetObject(DimSytOpn(RenOld), OpenMode.ForWrite)

                                                    'Non readonly, fire away
                                                    DimSytRec.Name = RenNew

                                                    'We've just renamed a dimension style
                                                    DwgUpd = True

                                                End If

                                            ' Every group whose name matches, ignoring case, is
                                            ' renamed. A rename that throws is skipped without a
                                            ' message.
                                            Case "Group"

                                                'Grab the group dictionary here
                                                Dim GrpDic As DBDictionary = DwgTrn.GetObject(DwgDat1.GroupDictionaryId, OpenMode.ForRead)

                                                'Return the entities here, group collection
                                                For Each GrpIte As DictionaryEntry In GrpDic

                                                    'Reference the group itself
                                                    Dim GrpRef As Group = DwgTrn.GetObject(GrpIte.Value, OpenMode.ForWrite)

                                                    'Profile this to see if this is our group
                                                    If GrpRef.Name.ToUpper = RenOld.ToUpper Then
                                                        Try
                                                            GrpRef.Name = RenNew
                                                            DwgUpd = True
                                                        Catch ex As Exception
                                                        End Try
                                                    End If

                                                Next

                                            Case "Layer"

                                                'Pick up the block table entry
                                                Dim LayTblOpn As LayerTable = DwgDat1.LayerTableId.GetObject(OpenMode.ForRead)

                                                'Process the blocks table entries
                                                If LayTblOpn.Has(RenOld) = True AndAlso LayTblOpn.Has(RenNew) = False Then

                                                    'Only changes for this family member of the AutoCAD Product Family
                                                    Dim LayTblRec As LayerTableRecord = DwgTrn.GetObject(LayTblOpn(RenOld), OpenMode.ForWrite)

                                                    'Non readonly, fire away
                                                    LayTblRec.Name = RenNew

                                                    'We've just renamed a layer
                                                    DwgUpd = True

                                                End If

                                            ' Layouts are matched ignoring case. The Model layout
                                            ' is never renamed, and a rename that throws is
                                            ' skipped.
                                            Case "Layout"

                                                'Pick up the block table entry
                                                Dim BlkTblOpn As BlockTable = DwgDat1.BlockTableId.GetObject(OpenMode.ForRead)

                                                'Process thee blocks entries
                                                For Each DwgBlk As ObjectId In BlkTblOpn

                                                    'Only changes for this family member of the AutoCAD Product Family
                                                    Dim DwgBlkRec As BlockTableRecord = DwgTrn.GetObject(DwgBlk, OpenMode.ForRead)

                                                    'Is this is a layout
                                                    If DwgBlkRec.IsLayout = True Then

                                                        'Now this is what we can work with
                                                        Dim LayObj As Layout = DwgTrn.GetObject(DwgBlkRec.LayoutId, OpenMode.ForWrite)

                                                        'We don't play with models here
                                                        If LayObj.LayoutName.ToUpper <> "MODEL" AndAlso LayObj.LayoutName.ToUpper = RenOld.ToUpper Then
                                                            Try
                                                                LayObj.LayoutName = RenNew
                                                                DwgUpd = True
                                                            Catch ex As Exception
                                                            End Try
                                                        End If

                                                    End If

                                                Next

                                            Case "Linetype"

                                                'Pick up the word substitution table
                                                Dim LtpTbl As LinetypeTable = DwgDat1.LinetypeTableId.GetObject(OpenMode.ForRead)

                                                'Cycle through each style name here
                                                If LtpTbl.Has(RenOld) = True AndAlso LtpTbl.Has(RenNew) = False Then
                                                    Dim StyRef As LinetypeTableRecord = DwgTrn.GetObject(LtpTbl(RenOld), OpenMode.ForWrite)
                                                    StyRef.Name = RenNew
                                                    DwgUpd = True
                                                End If

                                            Case "TextStyle"

                                                'Pick up the word substitution table
                                                Dim StyTbl As TextStyleTable = DwgDat1.TextStyleTableId.GetObject(OpenMode.ForRead)

                                                'Cycle through each style name here
                                                If StyTbl.Has(RenOld) = True AndAlso StyTbl.Has(RenNew) = False Then
                                                    Dim StyRef As TextStyleTableRecord = DwgTrn.GetObject(StyTbl(RenOld), OpenMode.ForWrite)
                                                    StyRef.Name = RenNew
                                                    DwgUpd = True
                                                End If

                                            Case "UCS"

                                                'Pick up the word substitution table
                                                Dim UcsTbl As UcsTable = DwgDat1.UcsTableId.GetObject(OpenMode.ForRead)

                                                'Cycle through each style name here
                                                If UcsTbl.Has(RenOld) = True AndAlso UcsTbl.Has(RenNew) = False Then
                                                    Dim StyRef As UcsTableRecord = DwgTrn.GetObject(UcsTbl(RenOld), OpenMode.ForWrite)
                                                    StyRef.Name = RenNew
                                                    DwgUpd = True
                                                End If

                                            Case "View"

                                                'Pick up the word substitution table
                                                Dim VueTbl As ViewTable = DwgDat1.ViewTableId.GetObject(OpenMode.ForRead)

                                                'Cycle through each style name here
                                                If VueTbl.Has(RenOld) = True AndAlso VueTbl.Has(RenNew) = False Then
                                                    Dim VueRef As ViewTableRecord = DwgTrn.GetObject(VueTbl(RenOld), OpenMode.ForWrite)
                                                    VueRef.Name = RenNew
                                                    DwgUpd = True
                                                End If

                                        End Select

                                    Next

                                ' The four flags start False. Types in column 0 are compared with
                                ' exact case. Rows apply in grid order, each to the path left by
                                ' the row before.
                                Case "Repath"

                                    'First task, figure out what source is being used
                                    Dim RepShp As Boolean
                                    Dim RepSty As Boolean
                                    Dim RepImg As Boolean
                                    Dim RepXrf As Boolean

                                    'Go ahead and cycle through these bad boys
                                    For RepIde As Int16 = 0 To RepathPrcGrd.RowCount - 1
                                        If RepathPrcGrd.Item(0, RepIde).Value = "Shape" Then
                                            RepShp = True
                                        End If
                                        If RepathPrcGrd.Item(0, RepIde).Value = "Style" Then
                                            RepSty = True
                                        End If
                                        If RepathPrcGrd.Item(0, RepIde).Value = "Image" Then
                                            RepImg = True
                                        End If
                                        If RepathPrcGrd.Item(0, RepIde).Value = "Xref" Then
                                            RepXrf = True
                                        End If
                                    Next

                                    'Variables used here
                                    Dim BlkRef As ObjectId

                                    'update the image and xref components here
                                    If RepImg = True Or RepXrf = True Then

                                        'Process the blocks table entries
                                        For Each BlkRef In DwgBlkTblOpn

                                            'Reference to the app record 
                                            Dim BlkRec As BlockTableRecord = DwgTrn.GetObject(BlkRef, OpenMode.ForWrite)

                                            'Cycle through the entities here
                                            For Each DwgEnt As ObjectId In BlkRec

                                                'Quick reference to the object we're working with
                                                Dim DwgObj As Entity = DwgTrn.GetObject(DwgEnt, OpenMode.ForRead)

                                                Select Case DwgObj.GetType.Name

                                                    Case "BlockReference"

                                                        ' Xref rows pass column 2 as the search text, column
                                                        ' 3 as the replacement and column 1 as the last
                                                        ' argument of StrRepPos.
                                                        For RepIde As Int16 = 0 To RepathPrcGrd.RowCount - 1
                                                            If CStr(RepathPrcGrd.Item(0, RepIde).Value) = "Xref" Then
                                                                Dim DwgIns As BlockReference = DwgObj
                                                                Dim DwgBlk As BlockTableRecord = DwgTrn.GetObject(DwgIns.BlockTableRecord, OpenMode.ForWrite)
                                                                If DwgBlk.IsFromExternalReference Then
                                                                    Dim RepPct As String = RepathPrcGrd.Item(1, RepIde).Value
                                                                    Dim RepStr As String = RepathPrcGrd.Item(2, RepIde).Value
                                                                    Dim RepNew As String = RepathPrcGrd.Item(3, RepIde).Value
                                                                    Dim BlkPth As String = DwgBlk.PathName
                                                                    Dim BlkNew As String = SupExtStrings.StrRepPos(BlkPth, RepStr, RepNew, RepPct)
                                                                    ' Paths are compared ignoring case, so a result that
                                                                    ' differs only in case is not written or logged.
                                                                    If Not BlkNew.ToUpper = BlkPth.ToUpper Then
                                                                        DwgBlk.PathName = BlkNew
                                                                        If CreLog.Checked Then
                                                                            My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Xref {1}, path changed from {2} to {3}{4}", Now.ToString, DwgBlk.Name, BlkPth, BlkNew, vbCrLf), True)
                                                                        End If
                                                                        DwgUpd = True
                                                                    End If
                                                                End If
                                                            End If
                                                        Next

                                                    Case "RasterImage"

                                                        For RepIde As Int16 = 0 To RepathPrcGrd.RowCount - 1
                                                            ' The RasterImageDef is shared, so a changed source
                                                            ' path applies to every image that uses that
                                                            ' definition.
                                                            If CStr(RepathPrcGrd.Item(0, RepIde).Value) = "Image" Then

                                                                'Object is a block
                                                                Dim DwgImg As RasterImage = DwgObj

                                                                'Pick up the definition
                                                                Dim DwgDef As RasterImageDef = DwgTrn.GetObject(DwgImg.ImageDefId, OpenMode.ForWrite, False)

                                                                'Check for update to image file
                                                                Dim RepPct As String = RepathPrcGrd.Item(1, RepIde).Value
                                                                Dim RepStr As String = RepathPrcGrd.Item(2, RepIde).Value
                                                                Dim RepNew As String = RepathPrcGrd.Item(3, RepIde).Value

                                                                'Pick up the path to the image sourc
                                                                Dim ImgPth As String = DwgDef.SourceFileName

                                                                'Drop trailing 
                                                                Dim ImgNew As String = SupExtStrings.StrRepPos(ImgPth, RepStr, RepNew, RepPct)

                                                                'Use a case insensitive compare here
                                                                If ImgNew.ToUpper <> ImgPth.ToUpper Then
                                                                    DwgDef.SourceFileName = ImgNew
                                                                    If CreLog.Checked Then
                                                                        My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Image {1}, path changed from {2} to {3}{4}", Now.ToString, System.IO.Path.GetFileNameWithoutExtension(ImgNew), ImgPth, ImgNew, vbCrLf), True)
                                                                    End If
                                                                    DwgUpd = True
                                                                End If
                                                            End If
                                                        Next

                                                End Select
                                            Next

                                        Next

                                    End If

                                    'At least one was selected
                                    If RepShp = True Or RepSty = True Then

                                        'First task, established updated style names
                                        Dim StyTbl As TextStyleTable = DwgDat1.TextStyleTableId.GetObject(OpenMode.ForRead)

                                        'Process the blocks table entries
                                        For Each StyRef As ObjectId In StyTbl

                                            'Reference to the app record 
                                            Dim StyRec As TextStyleTableRecord = DwgTrn.GetObject(StyRef, OpenMode.ForWrite)

                                            'Pick up the file location
                                            For StyIde As Int16 = 0 To RepathPrcGrd.RowCount - 1
                                                ' Style and Shape rows are handled alike and run
                                                ' over every text style. Unlike Xref and Image rows,
                                                ' column 2 is the search text and column 1 the last
                                                ' argument.
                                                Dim RepTyp As String = RepathPrcGrd.Item(0, StyIde).Value
                                                If RepTyp = "Style" Or RepTyp = "Shape" Then
                                                    Dim RepShx As String = RepathPrcGrd.Item(1, StyIde).Value
                                                    Dim RepPct As String = RepathPrcGrd.Item(2, StyIde).Value
                                                    Dim RepNew As String = RepathPrcGrd.Item(3, StyIde).Value

                                                    'Pick up the path to the style
                                                    Dim StyPth As String = StyRec.FileName

                                                    'Drop trailing 
                                                    Dim StyNew As String = SupExtStrings.StrRepPos(StyPth, RepPct, RepNew, RepShx)

                                                    'Use a case insensitive compare here
                                                    If StyNew.ToUpper <> StyPth.ToUpper Then
                                                        StyRec.FileName = StyNew
                                                        If CreLog.Checked Then
                                                            My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Style {1}, path changed from {2} to {3}{4}", Now.ToString, StyRec.Name, StyPth, StyNew, vbCrLf), True)
                                                        End If
                                                        DwgUpd = True
                                                    End If
                                                End If
                                            Next

                                        Next

                                    End If

                                ' ReplaceRules("*") returns the rules tried on every entity; the
                                ' other lists are per object type. Locked layers that are not
                                ' xref-dependent are unlocked first and their names kept in
                                ' LayerRelock so they can be locked again before Commit.
                                Case "Replace"

                                    'Pick up the word substitution table
                                    Dim ReplRplDat As List(Of RepRec) = ReplaceRules("*")
                                    Dim ArcRplDat As List(Of RepRec) = ReplaceRules("ObjArc")
                                    Dim BlkRplDat As List(Of RepRec) = ReplaceRules("ObjBlockReference")
                                    Dim AttRplDat As List(Of RepRec) = ReplaceRules("ObjAttribute")
                                    Dim CirRplDat As List(Of RepRec) = ReplaceRules("ObjCircle")
                                    Dim DimRplDat As List(Of RepRec) = ReplaceRules("ObjDimension")
                                    Dim DskRplDat As List(Of RepRec) = ReplaceRules("ObjEllipse")
                                    Dim FacRplDat As List(Of RepRec) = ReplaceRules("ObjFace")
                                    Dim HatRplDat As List(Of RepRec) = ReplaceRules("ObjHatch")
                                    Dim ImgRplDat As List(Of RepRec) = ReplaceRules("ObjRasterImage")
                                    Dim LeaRplDat As List(Of RepRec) = ReplaceRules("ObjLeader")
                                    Dim LinRplDat As List(Of RepRec) = ReplaceRules("ObjLine")
                                    Dim MliRplDat As List(Of RepRec) = ReplaceRules("ObjMline")
                                    Dim MleRplDat As List(Of RepRec) = ReplaceRules("ObjMLeader")
                                    Dim TxtRplDat As List(Of RepRec) = ReplaceRules("ObjMText")
                                    Dim LinRplDat2 As List(Of RepRec) = ReplaceRules("Obj2dPolyline")
                                    Dim LinRplDat3 As List(Of RepRec) = ReplaceRules("Obj3dPolyline")
                                    Dim PlyRplDat As List(Of RepRec) = ReplaceRules("ObjPolyline")
                                    Dim PntRplDat As List(Of RepRec) = ReplaceRules("ObjPoint")
                                    Dim RayRplDat As List(Of RepRec) = ReplaceRules("ObjRay")
                                    Dim RgnRplDat As List(Of RepRec) = ReplaceRules("ObjRegion")
                                    Dim SldRplDat As List(Of RepRec) = ReplaceRules("ObjSolid")
                                    Dim S3dRplDat As List(Of RepRec) = ReplaceRules("Obj3dSolid")
                                    Dim SplRplDat As List(Of RepRec) = ReplaceRules("ObjSpline")
                                    Dim TblRplDat As List(Of RepRec) = ReplaceRules("ObjTable")
                                    Dim TxsRplDat As List(Of RepRec) = ReplaceRules("ObjText")
                                    Dim XliRplDat As List(Of RepRec) = ReplaceRules("ObjXline")

                                    'Loop through this stuff
                                    For Each LayRec As ObjectId In DwgLayTblOpn

                                        'Reference the app record 
                                        Dim LayObj As LayerTableRecord = DwgTrn.GetObject(LayRec, OpenMode.ForRead)

                                        'Shut this guy off for a bit
                                        If LayObj.IsDependent = False AndAlso LayObj.IsLocked = True Then

                                            'Add this layer to the relock list
                                            LayerRelock.Add(LayObj.Name)

                                            'Hit this object head on here
                                            LayObj.UpgradeOpen()

                                            'Good unlock now
                                            LayObj.IsLocked = False

                                        End If

                                    Next

                                    'Check to see if we have anything to add in here here
                                    For Each RepRcd In ReplaceData

                                        'Split this up over the possibilities 
                                        For Each RepVal As String In RepRcd.RepDat.Split("¦"c)

                                            'Now split this up
                                            Dim RepDat() As String = RepVal.Split("»"c)

                                            'Profile these scenarios here
                                            Select Case RepDat(0)
                                                ' Each rule's RepDat holds terms separated by ¦, and
                                                ' each term holds fields separated by ». Field 0 is
                                                ' the kind and field 2 the name. A Layer term
                                                ' creates the layer when missing, so the rule has a
                                                ' target before any entity is changed.
                                                Case "Layer"

                                                    If Not DwgLayTblOpn.Has(RepDat(2)) Then
                                                        ' The layer table is upgraded only once, however
                                                        ' many layers are added.
                                                        If Not DwgLayTblOpn.IsWriteEnabled Then DwgLayTblOpn.UpgradeOpen()
                                                        Dim LayRec As LayerTableRecord = New LayerTableRecord
                                                        LayRec.Name = RepDat(2)
                                                        DwgLayTblOpn.Add(LayRec)
                                                        DwgTrn.AddNewlyCreatedDBObject(LayRec, True)
                                                        If CreLog.Checked Then
                                                            My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Layer {1} Added{2}", Now.ToString, RepDat(2), vbCrLf), True)
                                                        End If
                                                    End If

                                                Case "Linetype"

                                                    ' A missing linetype is loaded from ACAD.LIN. A load
                                                    ' failure is ignored, so a rule that needs the
                                                    ' linetype may then find none.
                                                    If Not DwgLtpTblOpn.Has(RepDat(2)) Then
                                                        Try
                                                            DwgLtpTblOpn.Database.LoadLineTypeFile(RepDat(2), "ACAD.LIN")
                                                            If CreLog.Checked Then
                                                                My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Linetype {1} Loaded{2}", Now.ToString, RepDat(2), vbCrLf), True)
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    End If

                                            End Select

                                        Next

                                    Next

                                    'Process thee blocks entries
                                    For Each DwgBlk As ObjectId In DwgBlkTblOpn

                                        'Only changes for this family member of the AutoCAD Product Family
                                        Dim DwgBlkRec As BlockTableRecord = DwgTrn.GetObject(DwgBlk, OpenMode.ForWrite)

                                        'Process the blocks table entries
                                        For Each DwgEnt As ObjectId In DwgBlkRec

                                            'Quick reference to the object we're working with
                                            Dim DwgObj As Entity = DwgTrn.GetObject(DwgEnt, OpenMode.ForRead)

                                            'Work our way through the various replacement standards here
                                            If ReplRplDat.Count > 0 Then
                                                ' The universal rules run on every entity before its
                                                ' type-specific rules, so one entity can be changed
                                                ' by both.
                                                For Each RepDef As RepRec In ReplRplDat
                                                    If ReplaceEval(DwgObj, RepDef) Then
                                                        DwgUpd = True
                                                    End If
                                                Next
                                            End If

                                            'Cycle through the types here
                                            Select Case DwgObj.GetType.Name
                                                Case "BlockReference"

                                                    'Object is a block
                                                    Dim DwgIns As BlockReference = DwgObj
                                                    Dim DwgInsBlk As BlockTableRecord = DwgTrn.GetObject(DwgIns.BlockTableRecord, OpenMode.ForRead)

                                                    'Check for blocks on a rule by rule basis
                                                    If BlkRplDat.Count > 0 Then
                                                        For Each RepDef As RepRec In BlkRplDat
                                                            If ReplaceEval(DwgObj, RepDef) Then
                                                                DwgUpd = True
                                                            End If
                                                        Next
                                                    End If
                                                    ' Attribute rules run for this insert only if every
                                                    ' BlockName term in every attribute rule names this
                                                    ' insert's definition. The comparison ignores case.
                                                    ' One rule naming a different block stops all
                                                    ' attribute rules for this insert.
                                                    If AttRplDat.Count > 0 Then

                                                        'Do we have a potential match here
                                                        Dim PcsAtt As Boolean = True

                                                        'Take this element and see what the rules are here before processing them
                                                        For Each RepRcd In AttRplDat

                                                            'Split this up over the possibilities 
                                                            For Each RepVal As String In RepRcd.RepDat.Split("¦"c)

                                                                'Now split this up
                                                                Dim RepDat() As String = RepVal.Split("»"c)

                                                                'Profile these scenarios here
                                                                If RepDat(0) = "BlockName" Then
                                                                    If RepDat(2).ToUpper <> DwgInsBlk.Name.ToUpper Then
                                                                        PcsAtt = False
                                                                    End If
                                                                End If

                                                            Next

                                                        Next

                                                        'If we have no problems, let's go ahead and process here
                                                        If PcsAtt = True Then

                                                            'Mode this through 
                                                            If DwgIns.AttributeCollection.Count > 0 Then

                                                                'Cycle through the attributes individually here
                                                                For Each DwgAtt As ObjectId In DwgIns.AttributeCollection

                                                                    'Grab the single attribute reference 
                                                                    Dim AttRef As AttributeReference = DwgAtt.GetObject(OpenMode.ForWrite)

                                                                    'Check for attributes on a rule by rule basis
                                                                    For Each RepDef As RepRec In AttRplDat
                                                                        ' A changed attribute is realigned with this side
                                                                        ' database as the working database and the previous
                                                                        ' one restored right after. Without that, the
                                                                        ' alignment would be worked out against whichever
                                                                        ' drawing is current in the editor.
                                                                        If ReplaceEval(AttRef, RepDef) Then
                                                                            Dim CurDb As Database = HostApplicationServices.WorkingDatabase
                                                                            HostApplicationServices.WorkingDatabase = DwgDat1
                                                                            AttRef.AdjustAlignment(DwgDat1)
                                                                            HostApplicationServices.WorkingDatabase = CurDb
                                                                            DwgUpd = True
                                                                        End If
                                                                    Next

                                                                Next
                                                            End If

                                                        End If

                                                    End If

                                                ' Rules whose FndDat starts with "MText." work on
                                                ' the leader's MText with the prefix stripped. The
                                                ' changed MText is assigned back to the leader,
                                                ' since changes to the returned object alone do not
                                                ' reach it.
                                                Case "MLeader"

                                                    'Check for blocks on a rule by rule basis
                                                    If MleRplDat.Count > 0 Then

                                                        'Object is a block
                                                        Dim DwgMld As MLeader = DwgObj

                                                        'Work our way through the various mtext properties here
                                                        For Each RepDef As RepRec In MleRplDat

                                                            'This needs a little work to accomodate
                                                            If RepDef.FndDat.StartsWith("MText.") Then

                                                                ' Pick up the mtext and reference it here
                                                                Dim DwgMtx As MText = DwgMld.MText
                                                                RepDef.FndDat = RepDef.FndDat.Replace("MText.", "")
                                                                RepDef.RepDat = RepDef.RepDat.Replace("MText.", "")
                                                                If ReplaceEval(DwgMtx, RepDef) Then
                                                                    DwgMld.UpgradeOpen()
                                                                    DwgMld.MText = DwgMtx
                                                                    DwgUpd = True
                                                                End If

                                                            Else

                                                                'No work to do up here
                                                                If ReplaceEval(DwgObj, RepDef) Then
                                                                    DwgUpd = True
                                                                End If

                                                            End If

                                                        Next

                                                    End If

                                                ' Rule lists are chosen by the exact runtime type
                                                ' name. A type with no mapping gets no type-specific
                                                ' rules.
                                                Case Else

                                                    'Let's see if we can find the rule for this game here
                                                    Dim RpcKey As List(Of RepRec) = Nothing

                                                    'Let's make something work
                                                    Select Case DwgObj.GetType.Name
                                                        Case "Arc" : RpcKey = ArcRplDat
                                                        Case "Circle" : RpcKey = CirRplDat
                                                        Case "Face" : RpcKey = FacRplDat
                                                        Case "Line" : RpcKey = LinRplDat
                                                        Case "Mline" : RpcKey = MliRplDat
                                                        Case "MText" : RpcKey = TxtRplDat
                                                        Case "DBPoint" : RpcKey = PntRplDat
                                                        Case "Polyline" : RpcKey = PlyRplDat
                                                        Case "Polyline2d" : RpcKey = LinRplDat2
                                                        Case "Polyline3d" : RpcKey = LinRplDat3
                                                        Case "RasterImage" : RpcKey = ImgRplDat
                                                        Case "Ray" : RpcKey = RayRplDat
                                                        Case "Solid" : RpcKey = SldRplDat
                                                        Case "Solid3d" : RpcKey = S3dRplDat
                                                        Case "Spline" : RpcKey = SplRplDat
                                                        Case "Table" : RpcKey = TblRplDat
                                                        Case "DBText" : RpcKey = TxsRplDat
                                                        Case "Xline" : RpcKey = XliRplDat
                                                        Case Else
                                                            ' Any type whose name contains Dimension, such as
                                                            ' RotatedDimension, uses the dimension rules.
                                                            If DwgObj.GetType.Name.Contains("Dimension") Then
                                                                RpcKey = DimRplDat
                                                            End If
                                                    End Select

                                                    'At least one was selected
                                                    If RpcKey IsNot Nothing AndAlso RpcKey.Count > 0 Then

                                                        'Work our way through the various replacement standards here
                                                        For Each RepDef As RepRec In RpcKey
                                                            ' Each rule that reports a change writes one log
                                                            ' line carrying the object's type and handle.
                                                            If ReplaceEval(DwgObj, RepDef) Then
                                                                If CreLog.Checked Then
                                                                    My.Computer.FileSystem.WriteAllText(LogFil, String.Format("[{0}] Object of Type {1}, Handle {2} Processed{3}", Now.ToString, DwgObj.GetType.Name, DwgObj.Handle.Value.ToString, vbCrLf), True)
                                                                End If
                                                                DwgUpd = True
                                                            End If
                                                        Next

                                                    End If

                                            End Select

                                        Next

                                    Next

                                ' Column 0 names a Database property and column 1 holds the new
                                ' text. The grid's last row is never read. The current value's
                                ' type picks the conversion; for example, a Double property takes
                                ' "0.5" and a Point3d property takes "0,0,0".
                                Case "SetVar"

                                    'Actually go through all the blocks and replace what we've got here
                                    For VarCnt As Integer = 0 To VarGrd.RowCount - 2

                                        'Try the variable here
                                        Dim VarNam As String = VarGrd.Item(0, VarCnt).Value
                                        Dim VarNew As String = VarGrd.Item(1, VarCnt).Value
                                        ' The property is read by name at run time, outside the
                                        ' Try below, so the name must match a readable Database
                                        ' property.
                                        Dim VarOld As Object = CallByName(DwgDat1, VarNam, CallType.Get)

                                        'Let's try to snag the value from the label
                                        Try

                                            'If this is a double assign the new value
                                            If TypeOf VarOld Is System.Double Then
                                                CallByName(DwgDat1, VarNam, CallType.Set, CDbl(VarNew))
                                            ElseIf TypeOf VarOld Is Integer Then
                                                CallByName(DwgDat1, VarNam, CallType.Set, CInt(VarNew))
                                            ElseIf TypeOf VarOld Is System.Int64 Then
                                                CallByName(DwgDat1, VarNam, CallType.Set, CLng(VarNew))
                                            ElseIf TypeOf VarOld Is Point2d Then
                                                ' Points are written as comma-separated coordinates:
                                                ' two for Point2d, three for Point3d.
                                                Dim XYZ() = VarNew.Split(","c)
                                                Dim VarPnt As New Point2d(CDbl(XYZ(0)), CDbl(XYZ(1)))
                                                CallByName(DwgDat1, VarNam, CallType.Set, VarPnt)
                                            ElseIf TypeOf VarOld Is Point3d Then
                                                Dim XYZ() = VarNew.Split(","c)
                                                Dim VarPnt As New Point3d(CDbl(XYZ(0)), CDbl(XYZ(1)), CDbl(XYZ(2)))
                                                CallByName(DwgDat1, VarNam, CallType.Set, VarPnt)
                                            ElseIf TypeOf VarOld Is Int16 Then
                                                CallByName(DwgDat1, VarNam, CallType.Set, CShort(VarNew))
                                            ElseIf TypeOf VarOld Is String Then
                                                CallByName(DwgDat1, VarNam, CallType.Set, VarNew)
                                            Else
                                                CallByName(DwgDat1, VarNam, CallType.Set, VarNew)
                                            End If

                                        Catch ex As Exception
                                            ' A failed conversion or set is echoed and the next
                                            ' row still runs. DwgUpd is still set below, so the
                                            ' drawing is saved regardless.
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to set variable " & VarNam & " to " & VarNew & " in [" & DwgFil & "]", True)
                                        End Try

                                    Next

                                    'We've updated a drawing variable
                                    DwgUpd = True

                                ' Grid column 0 is the command and column 1 its argument. DwgUpd
                                ' is set whenever the grid has any rows, so this command always
                                ' leads to a save.
                                Case "States"

                                    'Process the layer states where possible here
                                    If StaGrd.RowCount > 0 Then

                                        'Build a schedule of linetypes
                                        Dim ltpLst As New List(Of String)

                                        ' Only linetypes that are neither erased nor
                                        ' xref-dependent count as present; names are upper-cased
                                        ' for the checks during import.
                                        For Each ltpDef As ObjectId In DwgLtpTblOpn

                                            'Track all available linetypes here
                                            Dim ltpRec As LinetypeTableRecord = DwgTrn.GetObject(ltpDef, OpenMode.ForRead, False)

                                            'If it's not erased and not a system defined record
                                            If ltpRec.IsErased = False AndAlso ltpRec.IsDependent = False Then

                                                'Track the name here
                                                ltpLst.Add(ltpRec.Name.ToUpper)
                                            End If

                                        Next

                                        'Get a reference to the layer state manager
                                        Dim LayStaMgr As LayerStateManager = DwgDat1.LayerStateManager

                                        'Process the commands available here
                                        For StcCtr As Integer = 0 To StaGrd.RowCount - 1

                                            'Pull the command and the assocated argument
                                            Dim StcCmd As String = StaGrd.Item(0, StcCtr).Value
                                            Dim StcArg As String = StaGrd.Item(1, StcCtr).Value

                                            'Profile the commands available here
                                            Select Case StcCmd

                                                Case "Delete"

                                                    'Delete the first argument here
                                                    If LayStaMgr.HasLayerState(StcArg) = True Then
                                                        LayStaMgr.DeleteLayerState(StcArg)
                                                    End If

                                                Case "Describe"

                                                    'Describe the layer state here based on the argument provided
                                                    Dim StcAry As String() = StcArg.Split("="c)
                                                    ' The argument has the form "name=description".
                                                    ' Without an "=", reading StcAry(1) throws.
                                                    If LayStaMgr.HasLayerState(StcAry(0)) = True Then
                                                        LayStaMgr.SetLayerStateDescription(StcAry(0), StcAry(1))
                                                    End If

                                                Case "Export"

                                                    'Export the data down
                                                    Try

                                                        'Dump all the layer states to this directry
                                                        Dim StcDic As DBDictionary = DwgTrn.GetObject(DwgDat1.LayerStateManager.LayerStatesDictionaryId(False), OpenMode.ForRead)
                                                        ' False means the dictionary is not created. A
                                                        ' drawing without one throws, and the Catch skips
                                                        ' the export.
                                                        If StcDic.Count > 0 Then
                                                            For Each StcRec As DBDictionaryEntry In StcDic
                                                                ' Writes one file per layer state into the argument
                                                                ' folder; for example, the state PLAN goes to the
                                                                ' folder plus "\PLAN.las".
                                                                Try
                                                                    LayStaMgr.ExportLayerState(StcRec.Key.ToString, StcArg & "\" & StcRec.Key.ToString & ".las")
                                                                Catch ex As Exception
                                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing [" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & "] while exporting to [" & StcArg & "]", True)
                                                                End Try
                                                            Next
                                                        End If

                                                    Catch ex As Exception
                                                    End Try

                                                Case "Import"

                                                    'Pick up the contents of the file here
                                                    Using LasRead As New System.IO.StreamReader(StcArg, System.Text.Encoding.Default)

                                                        'Set the record construct here
                                                        Dim RecKey As String = ""
                                                        Dim Linety As String = ""

                                                        'Read through the whole document here
                                                        Do While LasRead.Peek >= 0

                                                            'Pick out the record here
                                                            Linety = LasRead.ReadLine.Trim

                                                            'Profile the data we're picking up here
                                                            Select Case RecKey
                                                                ' The import file is read as alternating lines: a
                                                                ' line reading 1 is followed by a layer state name,
                                                                ' and a line reading 6 by a linetype name. An
                                                                ' existing state of that name is deleted so the
                                                                ' import can add it again.
                                                                Case "1"

                                                                    'Focus on layer states here
                                                                    If LayStaMgr.HasLayerState(Linety) Then

                                                                        'Delete this guy here
                                                                        LayStaMgr.DeleteLayerState(Linety)

                                                                    End If

                                                                ' A linetype the drawing lacks is loaded from
                                                                ' ACAD.LIN before ImportLayerState runs. CONTINUOUS
                                                                ' is left out, and load failures are ignored. ltpLst
                                                                ' gains the name so a later mention does not reload
                                                                ' it.
                                                                Case "6"

                                                                    'If we don't already have this linetype in our schedule in and it hasn't been previously identified
                                                                    'we will load the drawing
                                                                    If Linety.ToUpper <> "CONTINUOUS" AndAlso ltpLst.Contains(Linety.ToUpper) = False Then
                                                                        Try
                                                                            DwgDat1.LoadLineTypeFile(Linety, "ACAD.LIN")
                                                                            ltpLst.Add(Linety.ToUpper)
                                                                        Catch ex As Exception
                                                                        End Try
                                                                    End If

                                                            End Select

                                                            'Assign this here
                                                            RecKey = Linety

                                                        Loop

                                                        'Close up shop here
                                                        LasRead.Close()

                                                    End Using

                                                    ' The import runs after the pre-scan so that
                                                    ' replaced states and needed linetypes are already
                                                    ' in place. A failure is echoed and the next grid
                                                    ' row still runs.
                                                    Try
                                                        LayStaMgr.ImportLayerState(StcArg)
                                                    Catch ex As Exception
                                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing [" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & "] while importing [" & System.IO.Path.GetFileNameWithoutExtension(StcArg) & "]", True)
                                                    End Try

                                                Case "Rename"

                                                    ' The argument has the form "old=new". The state is
                                                    ' renamed only if the old name exists and the new
                                                    ' one does not.
                                                    Dim StcAry As String() = StcArg.Split("="c)
                                                    If LayStaMgr.HasLayerState(StcAry(0)) = True Then
                                                        If LayStaMgr.HasLayerState(StcAry(1)) = False Then
                                                            LayStaMgr.RenameLayerState(StcAry(0), StcAry(1))
                                                        End If
                                                    End If

                                                Case "Restore"

                                                    'Restore this layer state fully
                                                    If LayStaMgr.HasLayerState(StcArg) = True Then
                                                        ' Restores every listed property group, with no
                                                        ' viewport (ObjectId.Null) and restore flags 0.
                                                        LayStaMgr.RestoreLayerState(StcArg, ObjectId.Null, 0, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle)
                                                    End If

                                            End Select

                                        Next

                                        'Flag that we've got an update here since writing the record 
                                        DwgUpd = True

                                    End If

                                ' Each row is a kind followed by fields separated by ¦, with the
                                ' drawing path last. Nothing in the drawing changes.
                                Case "Tables"

                                    'Start off with the an application
                                    Using AppTbl As RegAppTable = DwgDat1.RegAppTableId.GetObject(OpenMode.ForRead)

                                        'Qualify this .Has reference
                                        For Each AppRec As ObjectId In AppTbl

                                            'Reference the app record 
                                            Using AppObj As RegAppTableRecord = DwgTrn.GetObject(AppRec, OpenMode.ForRead)

                                                'Pick up the app record readout
                                                TablesDatLst.Add(String.Format("AppID¦{0}¦{1}", AppObj.Name, DwgFil))

                                            End Using

                                        Next

                                    End Using

                                    'Now we can start using the table information here
                                    Using BlkTbl As BlockTable = DwgDat1.BlockTableId.GetObject(OpenMode.ForRead)

                                        'Qualify this .Has reference
                                        For Each BlkRec As ObjectId In BlkTbl

                                            'Reference the app record 
                                            Using BlkObj As BlockTableRecord = DwgTrn.GetObject(BlkRec, OpenMode.ForRead)

                                                'Pick up the block definition readout
                                                TablesDatLst.Add(String.Format("Block¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}", BlkObj.Name, BlkObj.HasAttributeDefinitions.ToString, BlkObj.Explodable.ToString, BlkObj.IsAnonymous.ToString, BlkObj.IsDynamicBlock.ToString, BlkObj.IsLayout.ToString, BlkObj.Origin.X.ToString, BlkObj.Origin.Y.ToString, BlkObj.Origin.Z.ToString, BlkObj.Comments, DwgFil))

                                            End Using

                                        Next

                                    End Using

                                    'Process the DimStyle entries for this drawing
                                    Using DimTbl As DimStyleTable = DwgDat1.DimStyleTableId.GetObject(OpenMode.ForRead)

                                        'Qualify this .Has reference
                                        For Each DimRec As ObjectId In DimTbl

                                            'Reference the app record 
                                            Using DimObj As DimStyleTableRecord = DwgTrn.GetObject(DimRec, OpenMode.ForRead)

                                                'Pick up the app record readout
                                                TablesDatLst.Add(String.Format("DimStyle¦{0}¦{1}", DimObj.Name, DwgFil))

                                            End Using

                                        Next

                                    End Using

                                    'Get at the groups here
                                    Using GrpDic As DBDictionary = DwgTrn.GetObject(DwgDat1.GroupDictionaryId, OpenMode.ForRead)

                                        'Return the entities here, group collection
                                        For Each GrpIte As DictionaryEntry In GrpDic

                                            'Reference the group itself
                                            Using GrpObj As Group = DwgTrn.GetObject(GrpIte.Value, OpenMode.ForRead)

                                                'Pick up the block definition readout
                                                TablesDatLst.Add(String.Format("Group¦{0}¦{1}¦{2}¦{3}¦{4}", GrpObj.Name, GrpObj.IsAnonymous.ToString, GrpObj.NumEntities.ToString, GrpObj.Selectable.ToString, DwgFil))

                                            End Using

                                        Next

                                    End Using

                                    'Next is our layers
                                    Using LayTbl As LayerTable = DwgDat1.LayerTableId.GetObject(OpenMode.ForRead)

                                        'Qualify this .Has reference
                                        For Each LayRec As ObjectId In LayTbl

                                            'Reference the app record 
                                            Using LayObj As LayerTableRecord = DwgTrn.GetObject(LayRec, OpenMode.ForRead)

                                                'Use this to pick up the linetype readout
                                                Using LtpObj As LinetypeTableRecord = DwgTrn.GetObject(LayObj.LinetypeObjectId, OpenMode.ForRead)

                                                    'Pick up the app record readout
                                                    TablesDatLst.Add(String.Format("Layer¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}¦{11}", LayObj.Name, LayObj.IsOff.ToString, LayObj.IsFrozen.ToString, LayObj.IsLocked.ToString, LayObj.Color.ColorNameForDisplay, LtpObj.Name, SupGenWeights.WeightToString(LayObj.LineWeight, -1, False), LayObj.PlotStyleName, LayObj.IsPlottable.ToString, LayObj.Description, LayObj.IsUsed.ToString, DwgFil))

                                                End Using

                                            End Using

                                        Next

                                    End Using

                                    ' Only block records that are layouts produce a Layout row.
                                    Using BlkTbl As BlockTable = DwgDat1.BlockTableId.GetObject(OpenMode.ForRead)

                                        'Qualify this .Has reference
                                        For Each BlkRec As ObjectId In BlkTbl

                                            'Reference the app record 
                                            Using BlkObj As BlockTableRecord = DwgTrn.GetObject(BlkRec, OpenMode.ForRead)

                                                'Pick up the block definition readout
                                                If BlkObj.IsLayout Then
                                                    Using LayObj As Layout = DwgTrn.GetObject(BlkObj.LayoutId, OpenMode.ForRead)
                                                        TablesDatLst.Add(String.Format("Layout¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}¦{11}¦{12}¦{13}¦{14}¦{15}¦{16}¦{17}¦{18}¦{19}¦{20}¦{21}", LayObj.LayoutName, LayObj.CanonicalMediaName, LayObj.CurrentStyleSheet, LayObj.CustomPrintScale.ToString, LayObj.DrawViewportsFirst.ToString, LayObj.PlotAsRaster.ToString, LayObj.PlotCentered.ToString, LayObj.PlotConfigurationName, LayObj.PlotHidden.ToString, LayObj.PlotOrigin.ToString, LayObj.PlotPaperMargins.ToString, LayObj.PlotPaperSize.ToString, LayObj.PlotPaperUnits.ToString, LayObj.PlotPlotStyles.ToString, LayObj.PlotRotation.ToString, LayObj.PlotSettingsName, LayObj.PlotWindowArea.ToString, LayObj.PlotWireframe.ToString, LayObj.PrintLineweights.ToString, LayObj.ScaleLineweights.ToString, LayObj.UseStandardScale.ToString, DwgFil))
                                                    End Using
                                                End If

                                            End Using

                                        Next

                                    End Using

                                    'Next is linetypes
                                    Using LtpTbl As LinetypeTable = DwgDat1.LinetypeTableId.GetObject(OpenMode.ForRead)

                                        'Qualify this .Has reference
                                        For Each LtpRec As ObjectId In LtpTbl

                                            'Reference the app record 
                                            Using LtpObj As LinetypeTableRecord = DwgTrn.GetObject(LtpRec, OpenMode.ForRead)

                                                'Pick up the app record readout
                                                TablesDatLst.Add(String.Format("Linetype¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}", LtpObj.Name, LtpObj.AsciiDescription, LtpObj.Comments, LtpObj.IsScaledToFit.ToString, LtpObj.NumDashes.ToString, LtpObj.PatternLength.ToString, DwgFil))

                                            End Using

                                        Next

                                    End Using

                                    'Document level properties
                                    Dim SumIfo As String = ""

                                    'Cycle through the collection for a record of what's in the drawing
                                    Dim SumInf As DatabaseSummaryInfoBuilder = New DatabaseSummaryInfoBuilder(DwgDat1.SummaryInfo)

                                    ' Custom properties are joined with line breaks into a single
                                    ' field of the Properties row.
                                    For Each CurVarIte As DictionaryEntry In SumInf.CustomPropertyTable
                                        SumIfo = SumIfo & IIf(SumIfo.IsValid, vbCrLf, "")
                                        SumIfo = SumIfo & CurVarIte.Key & "=" & CurVarIte.Value
                                    Next

                                    'Add the document level properties here
                                    TablesDatLst.Add(String.Format("Properties¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}", SumInf.Title, SumInf.Subject, SumInf.Author, SumInf.Keywords, SumInf.Comments, SumInf.LastSavedBy, SumInf.RevisionNumber, SumIfo, DwgFil))

                                    'Get at the TableStyles collection here
                                    Using TblSty As DBDictionary = DwgTrn.GetObject(DwgDat1.TableStyleDictionaryId, OpenMode.ForRead)

                                        'Return the entities here, translation name and read flag
                                        For Each TblStyIte As DictionaryEntry In TblSty

                                            'Reference the group itself
                                            Using TblStyObj As TableStyle = DwgTrn.GetObject(TblStyIte.Value, OpenMode.ForRead)

                                                'Add this information to the record output
                                                TablesDatLst.Add(String.Format("TableStyle¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}", TblStyObj.Name, TblStyObj.FlowDirection.ToString, TblStyObj.HorizontalCellMargin.ToString, TblStyObj.IsHeaderSuppressed.ToString, TblStyObj.IsTitleSuppressed.ToString, TblStyObj.VerticalCellMargin.ToString, TblStyObj.Description, DwgFil))

                                            End Using

                                        Next

                                    End Using

                                    'How about our text styles
                                    Using TxtSty As TextStyleTable = DwgDat1.TextStyleTableId.GetObject(OpenMode.ForRead)

                                        'Qualify this .Has reference
                                        For Each TxtRec As ObjectId In TxtSty

                                            'Reference the app record 
                                            Using TxtObj As TextStyleTableRecord = DwgTrn.GetObject(TxtRec, OpenMode.ForRead)

                                                'Pick up the app record readout
                                                TablesDatLst.Add(String.Format("TextStyle¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}", TxtObj.Name, TxtObj.BigFontFileName, TxtObj.FileName, TxtObj.Font.ToString, TxtObj.IsShapeFile.ToString, TxtObj.IsVertical.ToString, TxtObj.ObliquingAngle.ToString, TxtObj.PriorSize.ToString, TxtObj.TextSize.ToString, DwgFil))

                                            End Using

                                        Next

                                    End Using

                                    'Need the user coordinates stems
                                    Using UcsTbl As UcsTable = DwgDat1.UcsTableId.GetObject(OpenMode.ForRead)

                                        'Qualify this .Has reference
                                        For Each UcsRec As ObjectId In UcsTbl

                                            'Reference the app record 
                                            Using UcsObj As UcsTableRecord = DwgTrn.GetObject(UcsRec, OpenMode.ForRead)

                                                'Pick up the app record readout
                                                TablesDatLst.Add(String.Format("UCS¦{0}¦{1}¦{2}¦{3}¦{4}", UcsObj.Name, UcsObj.Origin.ToString, UcsObj.XAxis.ToString, UcsObj.YAxis.ToString, DwgFil))

                                            End Using

                                        Next

                                    End Using

                                    'Drawing view properties
                                    Using VueTbl As ViewTable = DwgDat1.ViewTableId.GetObject(OpenMode.ForRead)

                                        'Qualify this .Has reference
                                        For Each VueRec As ObjectId In VueTbl

                                            'Reference the app record 
                                            Using VueObj As ViewTableRecord = DwgTrn.GetObject(VueRec, OpenMode.ForRead)

                                                'Get at the layout here
                                                Dim LayNam As String = ""
                                                ' A view tied to no layout gets an empty layout
                                                ' field.
                                                If VueObj.Layout.IsValid Then LayNam = CType(DwgTrn.GetObject(VueObj.Layout, OpenMode.ForRead), Layout).LayoutName

                                                'Pick up the app record readout
                                                TablesDatLst.Add(String.Format("View¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}", VueObj.Name, VueObj.CategoryName, VueObj.IsPaperspaceView.ToString, VueObj.IsUcsAssociatedToView.ToString, VueObj.LayerState, LayNam, DwgFil))

                                            End Using

                                        Next

                                    End Using

                                    ' Drawing level references
                                    Using BlkTbl As BlockTable = DwgDat1.BlockTableId.GetObject(OpenMode.ForRead)

                                        'Qualify this .Has reference
                                        For Each BlkRec As ObjectId In BlkTbl

                                            'Reference the app record 
                                            Using BlkTblRec As BlockTableRecord = DwgTrn.GetObject(BlkRec, OpenMode.ForRead)

                                                If BlkTblRec.IsFromExternalReference Then
                                                    TablesDatLst.Add(String.Format("Xref¦{0}¦{1}¦{2}", BlkTblRec.Name, BlkTblRec.PathName, DwgFil))
                                                End If

                                            End Using

                                        Next

                                    End Using

                            End Select

                        Next

                        'Check to see if we've got anything to update here
                        If DwgUpd = True AndAlso LayerRelock.Count > 0 Then
                            ' Layers unlocked by Replace are locked again before Commit, and only
                            ' when something changed. A name that is no longer in the table is
                            ' passed over.
                            For Each LayNam As String In LayerRelock
                                If DwgLayTblOpn.Has(LayNam) Then
                                    Dim LayTbl As LayerTableRecord = DwgTrn.GetObject(DwgLayTblOpn(LayNam), OpenMode.ForWrite)
                                    LayTbl.IsLocked = True
                                End If
                            Next
                        End If

                        'Made it through the routine, let's close up
                        DwgTrn.Commit()

                        'Something was updated on the other end of the code review
                        If DwgUpd = True Then

                            'Backup file only has to be done once, so do it prior to a save
                            If DwgBak.Checked = True Then

                                'Backup this drawing
                                Dim BakFil As String = System.IO.Path.GetDirectoryName(DwgFil) & "\" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & ".bak"
                                ' The backup is copied before SaveAs, so the .bak holds the file
                                ' as it was before this run. An older .bak of the same name is
                                ' replaced.
                                System.IO.File.Delete(BakFil)
                                System.IO.File.Copy(DwgFil, BakFil)

                            End If

                            'For now we're going to turn off the thumbnailing, not sure what it costs but we might like to shave some size and time off the edit process here
                            'We'll need to see how things pan out here
                            DwgDat1.RetainOriginalThumbnailBitmap = True

                            'Now save the existing database
                            Dim TmpFil As String = System.IO.Path.GetDirectoryName(DwgFil) & "\" & System.IO.Path.GetFileNameWithoutExtension(DwgFil) & ".tmp"
                            ' SaveAs writes a separate .tmp first. The original is deleted and
                            ' replaced only after that write has returned, so a failing save
                            ' leaves the original in place. The DwgVer text picks the format: 2000
                            ' is AC1015, 2004 AC1800, 2007 AC1021, 2010 AC1024, 2013 AC1027, 2018
                            ' AC1032, and any other text the host's current format.
                            Select Case DwgVer.Text
                                Case "2000" : DwgDat1.SaveAs(TmpFil, DwgVersion.AC1015)
                                Case "2004" : DwgDat1.SaveAs(TmpFil, DwgVersion.AC1800)
                                Case "2007" : DwgDat1.SaveAs(TmpFil, DwgVersion.AC1021)
                                Case "2010" : DwgDat1.SaveAs(TmpFil, DwgVersion.AC1024)
                                Case "2013" : DwgDat1.SaveAs(TmpFil, DwgVersion.AC1027)
                                Case "2018" : DwgDat1.SaveAs(TmpFil, DwgVersion.AC1032)
                                Case Else : DwgDat1.SaveAs(TmpFil, DwgVersion.Current)
                            End Select

                            'Remove the original
                            System.IO.File.Delete(DwgFil)
                            ' The temporary file takes the original name, so the drawing keeps its
                            ' path.
                            System.IO.File.Move(TmpFil, DwgFil)

                            'Reset file information to the original
                            If PreDat.Checked = True Then
                                ' DwgDat was read before the drawing was opened, so this restores
                                ' the pre-run modified time.
                                System.IO.Directory.SetLastWriteTime(DwgFil, DwgDat)
                            End If

                            'Current file size
                            PrcSta = "Processed, Drawing File Updated!"
                            DwgLenAft = FileSystem.FileLen(DwgFil)
                        Else
                            ' The drawing was opened and committed but not saved, so the file on
                            ' disk is untouched.
                            PrcSta = "Processed, Drawing File Read!"
                        End If

                    End Using

                    Catch ex As Exception
                        IsProc = False
                        Throw
                    Finally
                        'Release the drawing database
                        DwgDat1.Dispose()
                        If PrcAct = False Then IsProc = False
                    End Try

                End If

                'Update the file statistics here
                DwgLst.PrcLst.Rows(PrcRow).Cells(1).Value = Format(DwgLenBfr / 1024, "0") & "KB"
                ' Sizes are shown in whole KB; for example, 153600 bytes shows as 150KB.
                DwgLst.PrcLst.Rows(PrcRow).Cells(2).Value = Format(DwgLenAft / 1024, "0") & "KB"
                DwgLst.PrcLst.Rows(PrcRow).Cells(3).Value = PrcSta
                ' Progress is the share of rows done; for example, the 5th of 10 rows gives 50.
                OvrBar.Value = ((PrcRow + 1) / DwgLst.PrcLst.RowCount) * 100

                'If Cancelled, jump ship
                SupGenSystem.DoEvents()

            Next

            'Take this baby down to size
            DwgLst.PrcLst.AutoResizeColumns()
            OvrBar.Value = 100

            'Please set to not in process here
            IsProc = False

        Else
            ' Shown when either the file list or the command list is empty.
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If

' The target of the cancel jump between files. IsProc is reset before the jump.
ExitTheSub:

    End Sub

End Class
