' Adds annotation commands to the AutoCAD editor. Each public Sub prompts for text-bearing
' objects, then reads or rewrites their text or placement inside a single transaction and commits
' it. Most commands gather their targets through SelectAnnotation, which returns plain annotation
' ids plus the ids of block attributes whose tags the user picks, and then call GetText and
' SetText on each one. Per-command settings go through RegGetValue and RegPutValue under "ToolPac"
' with one section name per command; they are read as prompt defaults and written back once the
' prompts succeed. HandleCopy and HandlePaste work as a pair through the clipboard: copy writes a
' "*handle*" line followed by the object's text, and paste parses those blocks and writes each
' text back to the object with that handle.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Text.RegularExpressions

Public Module AnnCmdUtils

    ''' <summary>
    ''' Rotates and/or moves the selected TEXT, MTEXT and multileader text to match one picked
    ''' segment. The pick prompt repeats for as long as the user answers with the Align or Move
    ''' keyword, each of which changes a mode. A pick applies both modes to the whole selection and
    ''' ends the command, and so does a cancel at that prompt.
    ''' </summary>
    Public Sub AlignSegment()
        SetCommandHelp(ActEdt, "")

        Dim sPrjNam As String = "AnnAliSeg"

        Dim oSelFlt As SelectionFilter
        Dim oFltLst As New List(Of TypedValue)

        Dim oFltVal As TypedValue
        ' DXF group 0 takes a comma-separated list of entity names, so one TypedValue admits all
        ' three types.
        oFltVal = New TypedValue(0, "MTEXT,MULTILEADER,TEXT")
        oFltLst.Add(oFltVal)

        ActEdt.WriteMessage(vbLf & "DS> Select Annotation Objects ...")
        oSelFlt = New SelectionFilter(oFltLst.ToArray)
        Dim oSelRes As PromptSelectionResult = ActEdt.GetSelection(oSelFlt)
        If oSelRes.Status <> PromptStatus.OK Then Return

        Dim bExi As Boolean = False
        ' When nothing is stored, the defaults are "Aligned" and "Unchanged". The loop below
        ' changes these two strings, and they are persisted when the command ends.
        Dim sAliMod As String = RegGetValue("ToolPac", sPrjNam, "AliMod", "Aligned")
        Dim sMovMod As String = RegGetValue("ToolPac", sPrjNam, "MovMod", "Unchanged")
        ' A keyword answer leaves bExi False, so the prompt shows again with the updated modes
        ' echoed. Only a pick or a cancel sets bExi. Any other status also repeats the prompt.
        While Not bExi
            EchoString(ActEdt, "DS> Alignment [" & sAliMod & "], " & "Move [" & sMovMod & "]", True)
            Dim oPtOpt As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions("DS> Pick Alignment Segment:")
            oPtOpt.Keywords.Add("Align")
            oPtOpt.Keywords.Add("Move")
            Dim oPtRes As Autodesk.AutoCAD.EditorInput.PromptEntityResult = ActEdt.GetEntity(oPtOpt)
            If oPtRes.Status = PromptStatus.Keyword Then
                Dim sKeyWrd As String = oPtRes.StringResult
                Select Case sKeyWrd
                    Case "Align"
                        Dim oKwoOpt As PromptKeywordOptions
                        oKwoOpt = New PromptKeywordOptions("DS> Alignment:")
                        oKwoOpt.Keywords.Add("Aligned")
                        oKwoOpt.Keywords.Add("Unchanged")
                        ' The current mode is the default keyword, so pressing Enter keeps it. A
                        ' cancelled keyword prompt leaves the mode unchanged because the result is
                        ' only taken on OK.
                        oKwoOpt.Keywords.Default = sAliMod
                        Dim oKwoRes As PromptResult = ActEdt.GetKeywords(oKwoOpt)
                        If oKwoRes.Status = PromptStatus.OK Then sAliMod = oKwoRes.StringResult

                    Case "Move"
                        Dim oKwoOpt As PromptKeywordOptions
                        oKwoOpt = New PromptKeywordOptions("DS> Movement:")
                        oKwoOpt.Keywords.Add("Midpoint")
                        oKwoOpt.Keywords.Add("Perpendicular")
                        oKwoOpt.Keywords.Add("Unchanged")
                        oKwoOpt.Keywords.Default = sMovMod
                        Dim oKwoRes As PromptResult = ActEdt.GetKeywords(oKwoOpt)
                        If oKwoRes.Status = PromptStatus.OK Then sMovMod = oKwoRes.StringResult

                End Select
            ElseIf oPtRes.Status = PromptStatus.OK Then
                ' Three object snaps: the nearest point on the picked entity, then the segment's
                ' midpoint and an endpoint, both found from that nearest point. The angle handed
                ' to AngleMath runs between the midpoint and the snapped endpoint, so which
                ' endpoint the snap finds sets the direction the text takes.
                Dim p4PerBase As Point3d = ActEdt.Snap("_NEA", oPtRes.PickedPoint)
                Dim p4MidBase As Point3d = ActEdt.Snap("_MID", p4PerBase)
                Dim p4EndBase As Point3d = ActEdt.Snap("_END", p4PerBase)
                Dim dBseAng As Double = AngleMath(p4MidBase, p4EndBase)
                Using TransAct As Transaction = ActDbs.TransactionManager.StartTransaction()
                    Dim oObjId As ObjectId
                    For Each oObjId In oSelRes.Value.GetObjectIds
                        ' GetObject on the ObjectId goes through the transaction just started, so
                        ' every change below is committed or dropped together with it.
                        Dim oEntTrg As Entity = oObjId.GetObject(OpenMode.ForWrite)
                        If TypeOf oEntTrg Is MLeader Then

                            Dim oElm As MLeader = oEntTrg
                            ' The MText read from a multileader is not the entity itself. After it
                            ' is rotated or moved it has to be assigned back to the MText
                            ' property, as the next lines do, or the change is lost.
                            Dim oElmTxt As MText = oElm.MText
                            If sAliMod = "Aligned" Then oElmTxt.Rotation = dBseAng
                            Select Case sMovMod
                                Case "Midpoint" : oElmTxt.Location = p4MidBase
                                ' For "Perpendicular" the location comes from a "_PER" snap at the
                                ' nearest point. It is recomputed for each object, while the
                                ' "Midpoint" case reuses the one midpoint.
                                Case "Perpendicular" : oElmTxt.Location = ActEdt.Snap("_PER", p4PerBase)
                            End Select
                            oElm.MText = oElmTxt
                        ElseIf TypeOf oEntTrg Is MText Then
                            Dim oMtx As MText = oEntTrg
                            If sAliMod = "Aligned" Then oMtx.Rotation = dBseAng
                            Select Case sMovMod
                                Case "Midpoint" : oMtx.Location = p4MidBase
                                Case "Perpendicular" : oMtx.Location = ActEdt.Snap("_PER", p4PerBase)
                            End Select
                        ElseIf TypeOf oEntTrg Is DBText Then
                            ' For TEXT, rotation and move work on Rotation and Position, the
                            ' counterparts of MText's Rotation and Location.
                            Dim oDbt As DBText = oEntTrg
                            If sAliMod = "Aligned" Then oDbt.Rotation = dBseAng
                            Select Case sMovMod
                                Case "Midpoint" : oDbt.Position = p4MidBase
                                Case "Perpendicular" : oDbt.Position = ActEdt.Snap("_PER", p4PerBase)
                            End Select
                        End If
                    Next

                    ' One commit covers every object in the selection, so all of them are aligned
                    ' to the same segment at once.
                    TransAct.Commit()
                End Using
                bExi = True
            ElseIf oPtRes.Status = PromptStatus.Cancel Then
                bExi = True
            End If
        End While
        ' Modes are saved even when the segment prompt was cancelled, because a cancel only ends
        ' the loop. Only a cancelled initial selection returns before this point.
        RegPutValue("ToolPac", sPrjNam, "AliMod", sAliMod)
        RegPutValue("ToolPac", sPrjNam, "MovMod", sMovMod)
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub CaseChange()
        ' Changes the letter case of every annotation SelectAnnotation returns. The chosen mode is
        ' stored before any text is touched.
        SetCommandHelp(ActEdt, "")
        Dim oAntLst As List(Of ObjectId) = SelectAnnotation()
        If oAntLst.Count <= 0 Then Return

        Const sPrjNam As String = "AnnChgCas"
        Const sKeyNam As String = "StrCas"

        ' "Upper" is the fallback when no mode has been stored. The stored mode becomes the
        ' keyword default, so Enter repeats the last choice.
        Dim sMod As String = RegGetValue("ToolPac", sPrjNam, sKeyNam, "Upper")

        Dim oKwoOpt As New PromptKeywordOptions(vbNewLine & "DS> Change to:")
        oKwoOpt.Keywords.Add("Upper")
        oKwoOpt.Keywords.Add("Lower")
        oKwoOpt.Keywords.Add("Sentence")
        oKwoOpt.Keywords.Add("Title")
        oKwoOpt.Keywords.Default = sMod

        Dim oKwoRes As PromptResult = ActEdt.GetKeywords(oKwoOpt)
        If oKwoRes.Status <> PromptStatus.OK Then Return

        RegPutValue("ToolPac", sPrjNam, sKeyNam, oKwoRes.StringResult)

        ' CaseString turns the keyword into the method value that ToCase expects for every object
        ' in the loop.
        Dim sMethod As Integer = CaseString(oKwoRes.StringResult)
        Using TransAct As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim sStrOri As String
            For Each oObjId As ObjectId In oAntLst
                Dim oEnt As Entity = TransAct.GetObject(oObjId, OpenMode.ForWrite)
                ' GetText with True gives text that can carry MText format codes, as the two
                ' replacements below show. Lowering case turns the paragraph code \P into \p and
                ' \A1; into \a1;, and both are put back in upper case before the text is written.
                sStrOri = GetText(oEnt, True)
                ' Objects whose text IsValid rejects keep their text unchanged.
                If IsValid(sStrOri) Then
                    Dim sStrMod As String = ToCase(sStrOri, sMethod)
                    sStrMod = sStrMod.Replace("\p", "\P") '-- fix: lower arg
                    sStrMod = sStrMod.Replace("\a1;", "\A1;") '-- fix: lower arg
                    SetText(oEnt, sStrMod)
                End If
            Next
            TransAct.Commit()
        End Using
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub CountOccurances()
        ' Counts how often each space-separated word occurs across the selected annotations and
        ' shows the counts in a two-column grid.
        SetCommandHelp(ActEdt, "")
        Dim oAntLst As List(Of ObjectId) = SelectAnnotation()
        If oAntLst.Count <= 0 Then Return

        ' A SortedDictionary keeps the words ordered by key, so the grid rows come out sorted
        ' without a separate step.
        Dim oWrdLst As New SortedDictionary(Of String, Integer)
        Using TransAct As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim sStrTxt As String
            For Each oObjId As ObjectId In oAntLst
                Dim oEnt As Entity = TransAct.GetObject(oObjId, OpenMode.ForWrite)
                ' Trimming and uppercasing make the count ignore case. For example, "Pipe pipe
                ' PIPE" gives the single row PIPE with count 3.
                sStrTxt = GetText(oEnt, False).Trim.ToUpper
                If IsValid(sStrTxt) Then
                    ' The split is on single spaces, so two spaces in a row produce an empty word,
                    ' which is counted like any other key.
                    Dim sWrdLst As New List(Of String)(sStrTxt.Split(" "))
                    Dim sWrdTxt As String
                    For Each sWrdTxt In sWrdLst
                        ' A first occurrence adds the key with count 1, and each later one reads,
                        ' increments and stores the count back.
                        If Not oWrdLst.ContainsKey(sWrdTxt) Then
                            oWrdLst.Add(sWrdTxt, 1)
                        Else
                            Dim iCnt As Integer = oWrdLst.Item(sWrdTxt)
                            iCnt += 1
                            oWrdLst.Item(sWrdTxt) = iCnt
                        End If
                    Next
                End If
            Next
            TransAct.Commit()
        End Using

        ' The grid is built only to hold the results. It is disposed at End Using, so PromptOutput
        ' has to be finished with it when it returns.
        Using oDgd As New System.Windows.Forms.DataGridView
            oDgd.AllowUserToAddRows = False
            oDgd.RowHeadersVisible = False
            oDgd.Columns.Add("COL001", "Word")
            oDgd.Columns.Add("COL002", "Count")
            Dim oKvpWrd As KeyValuePair(Of String, Integer)
            For Each oKvpWrd In oWrdLst
                oDgd.Rows.Add(oKvpWrd.Key, oKvpWrd.Value)
            Next
            PromptOutput(oDgd)
        End Using
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub CountWords()
        ' Splits the text of the selected annotations into uppercased, space-separated words and
        ' echoes the size of the list that CheckAdd builds from them.
        SetCommandHelp(ActEdt, "")
        Dim oAntLst As List(Of ObjectId) = SelectAnnotation()
        If oAntLst.Count <= 0 Then Return

        Dim oWrdLst As New List(Of String)
        Using TransAct As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim sStrTxt As String
            For Each oObjId As ObjectId In oAntLst
                Dim oEnt As Entity = TransAct.GetObject(oObjId, OpenMode.ForWrite)
                sStrTxt = GetText(oEnt, False).Trim.ToUpper
                If IsValid(sStrTxt) Then
                    Dim sWrdLst As New List(Of String)(sStrTxt.Split(" "))
                    Dim sWrdTxt As String
                    For Each sWrdTxt In sWrdLst
                        ' Every word goes through CheckAdd, so the total echoed below is whatever
                        ' count CheckAdd leaves in oWrdLst, not the raw number of split pieces.
                        CheckAdd(oWrdLst, sWrdTxt)
                    Next
                End If
            Next
            TransAct.Commit()
        End Using
        EchoString(ActEdt, "DS> Total of " & oWrdLst.Count & " words", True)
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub CopyClip()
        ' Lets the user pick annotation objects one at a time and copies their text to the Windows
        ' clipboard in pick order, one line per text.
        SetCommandHelp(ActEdt, "")

        Dim sTxtBlk As String = ""
        Dim bKeepOn As Boolean = True
        Dim oObjIds As New List(Of ObjectId)
        ActEdt.WriteMessage(vbLf & "DS> Pick annotation objects in order desired ...")
        ' Objects are only read and highlighted, so the transaction ends without a commit.
        Using oDbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim oPneOpt As New PromptEntityOptions(vbNewLine & "DS> Select Annotation Object:")
            oPneOpt.SetRejectMessage(vbNewLine & "Select only supported annotation objects !!!")
            ' The second argument of AddAllowedClass is exact matching. Dimension is added with
            ' False so derived types such as rotated or aligned dimensions can be picked; the
            ' other classes must match exactly.
            oPneOpt.AddAllowedClass(GetType(BlockReference), True)
            oPneOpt.AddAllowedClass(GetType(Dimension), False)
            oPneOpt.AddAllowedClass(GetType(MText), True)
            oPneOpt.AddAllowedClass(GetType(DBText), True)
            oPneOpt.AddAllowedClass(GetType(MLeader), True)
            ' Picking on locked layers is allowed because nothing is written to the picked
            ' objects.
            oPneOpt.AllowObjectOnLockedLayer = True
            oPneOpt.AllowNone = False

            ' Any result other than OK, including a cancel, ends the picking loop; the text
            ' gathered up to that point is still copied.
            While bKeepOn
                Dim oPneRes As PromptEntityResult = ActEdt.GetEntity(oPneOpt)
                If oPneRes.Status = PromptStatus.OK Then
                    Dim oBasEnt As Entity = oDbsTrn.GetObject(oPneRes.ObjectId, OpenMode.ForRead)

                    If TypeOf (oBasEnt) Is BlockReference Then
                        Dim oBlkRef As BlockReference = oBasEnt
                        Dim oObjId As ObjectId
                        ' A block reference contributes one line per attribute, in the order of
                        ' its AttributeCollection. A block without attributes adds nothing but is
                        ' still highlighted.
                        For Each oObjId In oBlkRef.AttributeCollection
                            Dim oAttRef As AttributeReference = oObjId.GetObject(OpenMode.ForRead)
                            sTxtBlk &= oAttRef.TextString & vbNewLine
                        Next
                    ElseIf TypeOf (oBasEnt) Is Dimension Then
                        Dim oDim As Dimension = oBasEnt
                        ' DimensionText holds only override text, so a dimension that shows its
                        ' measured value adds an empty line.
                        sTxtBlk &= oDim.DimensionText & vbNewLine
                    ElseIf TypeOf (oBasEnt) Is MText Then
                        Dim oMtx As MText = oBasEnt
                        ' MText.Text is the text with its format codes stripped, so the clipboard
                        ' gets readable text rather than raw Contents.
                        sTxtBlk &= oMtx.Text & vbNewLine
                    ElseIf TypeOf (oBasEnt) Is DBText Then
                        Dim oDbt As DBText = oBasEnt
                        sTxtBlk &= oDbt.TextString & vbNewLine
                    ElseIf TypeOf (oBasEnt) Is MLeader Then
                        Dim oMld As MLeader = oBasEnt
                        sTxtBlk &= oMld.MText.Text & vbNewLine
                    End If
                    oObjIds.Add(oPneRes.ObjectId)
                    ' Highlighting marks which objects have been picked. The list in oObjIds lets
                    ' every one of them be unhighlighted after the loop.
                    oBasEnt.Highlight()
                Else
                    bKeepOn = False
                End If
            End While

            ' The clipboard is only set when text was collected; otherwise it keeps what it held
            ' before.
            If IsValid(sTxtBlk) Then
                My.Computer.Clipboard.SetText(sTxtBlk)
                ActEdt.WriteMessage(vbLf & "DS> Annotation copied to windows clipboard, ready to paste.")
            End If

            For Each oObjId As ObjectId In oObjIds
                Dim oAntObj As Entity = oDbsTrn.GetObject(oObjId, OpenMode.ForRead)
                oAntObj.Unhighlight()
            Next
        End Using
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub EditContents()
        ' Edits one picked annotation's text in a modal text box and writes the result back.
        Dim oPneOpt As New PromptEntityOptions(vbLf & "DS> Pick Annotation to Edit:")
        Dim oFltLst As New List(Of TypedValue)
        Dim oFltVal As TypedValue
        oFltVal = New TypedValue(0, "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE")
        oFltLst.Add(oFltVal)

        Dim oPneRes As PromptEntityResult = ActEdt.GetEntity(oPneOpt)

        If oPneRes.Status = PromptStatus.OK Then
            Using oDbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                ' The entity is opened for write through the transaction just started, so SetText
                ' below takes effect when that transaction commits.
                Dim oAntObj As Entity = oPneRes.ObjectId.GetObject(OpenMode.ForWrite)
                ' MText paragraph codes are turned into real line breaks for the text box and back
                ' again on save. For example, "A\PB" shows as two lines A and B and is saved as
                ' "A\PB" again.
                Dim sStrTxt As String = GetText(oAntObj, True).Replace("\P", vbNewLine)
                Dim oTxtEdt As New GenTextEdit()
                oTxtEdt.TxtBox.Text = sStrTxt
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(oTxtEdt)
                ' The edited text is written only when IsValid accepts it. Otherwise the entity
                ' keeps its text, and the commit changes nothing.
                If IsValid(oTxtEdt.TxtBox.Text) Then
                    sStrTxt = oTxtEdt.TxtBox.Text.Replace(vbNewLine, "\P")
                    SetText(oAntObj, sStrTxt)
                End If
                oDbsTrn.Commit()
            End Using
        End If
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub FindWithLine()
        ' Draws a line from a chosen base point to each selected annotation whose text contains a
        ' given string. Selected objects arrive as Long handles and are turned back into ObjectIds
        ' one by one.
        SetCommandHelp(ActEdt, "")

        ' The selection helper filters on DxfCode.Start with the given names and returns each
        ' object's handle as a Long.
        Dim oLngLst As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Annotation Objects ...",
            {DxfCode.Start}, {"DIMENSION,INSERT,MULTILEADER,MTEXT,TEXT"})

        If oLngLst.Count <= 0 Then Return

        Dim sTxtFnd As String = ""
        ' The find string is matched as plain text, not as a regular expression.
        If Not AcdApp.PmtGetString("DS> Find String: ", "", sTxtFnd) Then Return

        Dim extrPointXYZ As New GenTypeDef.PointXYZ()
        Dim p3dBas As New GenTypeDef.PointXYZ()
        ' The base point is returned in p3dBas; the command stops if the point prompt fails.
        If Not AcdApp.PmtGetPoint("DS> Base Point: ", extrPointXYZ, p3dBas, False, False) Then Return

        ' The progress meter is sized to the number of selected objects and bumped once for each
        ' of them, matched or not.
        ProgressInit(ActEdt, "Processing: ", oLngLst.Count)
        Dim oDbsCur As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using oDbsTrn As Transaction = oDbsCur.TransactionManager.StartTransaction()
            Dim BlkTblCurSpa As BlockTableRecord = oDbsTrn.GetObject(oDbsCur.CurrentSpaceId, OpenMode.ForWrite)
            For Each lHanVal As Long In oLngLst
                Dim p3dOff As New Point3d
                Dim oTxtLst As New List(Of String)

                Dim oHanRef As New Handle(lHanVal)
                ' GetObjectId with createIfNotFound False turns the stored handle back into the
                ' object's id in the current drawing.
                Dim oObjId As ObjectId = oDbsCur.GetObjectId(
                False, oHanRef, 0)
                Dim oEnt As Entity = oDbsTrn.GetObject(oObjId, OpenMode.ForRead)
                ' Each branch fills oTxtLst with the object's text and p3dOff with the point the
                ' line will reach. Block references offer one text per attribute and use their
                ' insertion point; dimensions use their text position.
                If TypeOf (oEnt) Is BlockReference Then
                    Dim oBlkRef As BlockReference = oEnt
                    For Each oAttObj As Object In oBlkRef.AttributeCollection
                        Dim oObjRef As ObjectId = oAttObj
                        Dim oAttRef As AttributeReference = oObjRef.GetObject(OpenMode.ForRead)
                        oTxtLst.Add(oAttRef.TextString)
                    Next
                    p3dOff = oBlkRef.Position
                ElseIf TypeOf (oEnt) Is Dimension Then
                    Dim oDim As Dimension = oEnt
                    oTxtLst.Add(oDim.DimensionText)
                    p3dOff = oDim.TextPosition
                ElseIf TypeOf (oEnt) Is MText Then
                    Dim oMtx As MText = oEnt
                    oTxtLst.Add(oMtx.Text)
                    p3dOff = oMtx.Location
                ElseIf TypeOf (oEnt) Is DBText Then
                    Dim oDbt As DBText = oEnt
                    oTxtLst.Add(oDbt.TextString)
                    p3dOff = oDbt.Position
                Else
                    ' The selection filter leaves only multileaders for this branch. Their MText
                    ' is read by late binding through CallByName, and its Location is used as the
                    ' end point.
                    Dim oMld As MText = CallByName(oEnt, "MText", CallType.Get)
                    oTxtLst.Add(oMld.Text)
                    p3dOff = oMld.Location
                End If

                Dim bDoMOV As Boolean = False
                For Each sTxt As String In oTxtLst
                    ' Regex.Escape makes every character literal, and matching is case sensitive.
                    ' For example, "1.5" finds "1.5" but not "1x5" or "1X5". An empty find string
                    ' matches every text, so every object gets a line.
                    If Regex.IsMatch(sTxt, Regex.Escape(sTxtFnd)) Then
                        bDoMOV = True
                        ' One match is enough, so a block with several matching attributes still
                        ' gets a single line.
                        Exit For
                    End If
                Next

                If bDoMOV Then
                    Dim p3dBse As New Point3d(p3dBas.X, p3dBas.Y, p3dBas.Z)
                    Dim p3dDes As New Point3d(p3dOff.X, p3dOff.Y, p3dOff.Z)
                    Dim oOffLin As New Line(p3dBse, p3dDes)
                    ' SetDatabaseDefaults gives the new line the drawing's current layer, color
                    ' and other defaults before it is appended to the current space.
                    oOffLin.SetDatabaseDefaults(oDbsCur)
                    BlkTblCurSpa.AppendEntity(oOffLin)
                    oDbsTrn.AddNewlyCreatedDBObject(oOffLin, True)
                End If
                ProgressBump(ActEdt)
            Next

            oDbsTrn.Commit()
        End Using
        ' The progress meter is stopped after the transaction has been committed and disposed.
        ProgressStop(ActEdt)
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub HandleCopy()
        ' Copies the text of annotations to the clipboard as pairs of lines, a "*handle*" line
        ' followed by the text, for HandlePaste to read back. "All" scans every block definition
        ' in the drawing; any other answer uses an on-screen selection.
        SetCommandHelp(ActEdt, "")
        Dim oOjbIdCol As New ObjectIdCollection
        Dim oSelMet As String = AcdApp.PmtGetKeyWord("DS> Selection Method ", "All Normal", "Normal", False)
        ' "Normal" is the default keyword, so only an explicit "All" takes the drawing-wide scan.
        If oSelMet = "All" Then
            Dim sHanLst As String() = {
                "BlockReference",
                "DBText",
                "MLeader",
                "MText",
                "Table"}

            Dim oTypLst As New List(Of String)(sHanLst)
            Dim curDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using acTrans As Transaction = curDb.TransactionManager.StartTransaction()
                ' In "All" mode every block table record is scanned, which covers model space, the
                ' paper space layouts and the contents of block definitions. This transaction only
                ' reads and is not committed.
                Dim bltTbl As BlockTable = curDb.BlockTableId.GetObject(OpenMode.ForRead)
                For Each oObjId As ObjectId In bltTbl
                    Dim bltTblRec As BlockTableRecord =
                    acTrans.GetObject(oObjId, OpenMode.ForRead)
                    ' Names starting with "*D" are the anonymous blocks AutoCAD keeps for
                    ' dimension graphics. They are skipped so their parts are not copied as
                    ' separate entities.
                    If bltTblRec.Name.StartsWith("*D") Then Continue For
                    For Each objId As ObjectId In bltTblRec
                        Dim oEntObj As Entity = acTrans.GetObject(objId, OpenMode.ForRead)
                        Dim sEntTyp As String = oEntObj.GetType().Name
                        ' Any runtime type name containing DIMENSION is accepted, which covers
                        ' every concrete dimension class. The other types must match a name in
                        ' oTypLst exactly.
                        If oEntObj.GetType().Name.ToUpper.Contains("DIMENSION") Then
                            oOjbIdCol.Add(objId)
                        Else
                            If oTypLst.Contains(sEntTyp) Then
                                oOjbIdCol.Add(objId)
                            End If
                        End If
                    Next
                Next
            End Using
        Else
            Dim sFltTyp As String = "ACAD_TABLE,DIMENSION,INSERT,MTEXT,TEXT,MULTILEADER"
            Dim oFltLst As Autodesk.AutoCAD.DatabaseServices.TypedValue() = New Autodesk.AutoCAD.DatabaseServices.TypedValue(0) {}
            oFltLst.SetValue(New TypedValue(0, sFltTyp), 0)
            Dim oTntFlt As New SelectionFilter(oFltLst)
            Dim oSstRes As PromptSelectionResult = ActEdt.GetSelection(oTntFlt)
            ' A cancelled selection leaves the collection empty, and the count check that follows
            ' ends the command.
            If oSstRes.Status = PromptStatus.OK Then oOjbIdCol = New ObjectIdCollection(oSstRes.Value.GetObjectIds)
        End If

        If oOjbIdCol.Count <= 0 Then Return

        Dim oHanLst As New List(Of String)
        Using oDbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
            For Each oObjId As ObjectId In oOjbIdCol
                Dim oObjx As Entity = oDbsTrn.GetObject(oObjId, OpenMode.ForRead, False)
                Dim sEntTyp As String = oObjx.GetType().Name
                ' The check compares the exact type name instead of using TypeOf, because Table
                ' derives from BlockReference. This way tables skip this branch and reach the
                ' Table branch below.
                If sEntTyp = "BlockReference" Then
                    Dim oBasBlk As BlockReference = oObjx
                    If oBasBlk.AttributeCollection.Count > 0 Then
                        Dim oAttCol As AttributeCollection = oBasBlk.AttributeCollection
                        For Each oAtrId As ObjectId In oAttCol
                            Dim oAttRef As AttributeReference = oAtrId.GetObject(OpenMode.ForWrite)
                            ' Only attributes whose trimmed text passes IsValid are written, each
                            ' as its own handle line and text line. The block reference itself
                            ' gets no entry.
                            If IsValid(oAttRef.TextString.Trim()) Then
                                ' Handle.Value is written in decimal between asterisks, for
                                ' example "*1234*". This is the form HandlePaste parses with
                                ' Integer.TryParse.
                                oHanLst.Add("*" & oAttRef.Handle.Value & "*")
                                oHanLst.Add(oAttRef.TextString)
                            End If
                        Next
                    End If
                ElseIf TypeOf oObjx Is Dimension Then
                    Dim oDim As Dimension = oObjx
                    Dim sDimTxt As String = oDim.DimensionText
                    ' Dimensions without valid override text, or whose override contains the "<>"
                    ' placeholder for the measured value, are left out.
                    If IsValid(sDimTxt) AndAlso Not sDimTxt.Contains("<>") Then
                        oHanLst.Add("*" & oDim.Handle.Value & "*")
                        oHanLst.Add(oDim.DimensionText)
                    End If
                ElseIf TypeOf oObjx Is MText Then
                    Dim oMtx As MText = oObjx
                    oHanLst.Add("*" & oMtx.Handle.Value & "*")
                    oHanLst.Add(oMtx.Text)
                ElseIf TypeOf oObjx Is Table Then
                    Dim oTbl As Table = oObjx
                    Dim sLinTxt As String = ""
                    Dim iRowNum As Integer = oTbl.Rows.Count
                    Dim iColNum As Integer = oTbl.Columns.Count
                    ' A table is flattened row by row: cells are joined with " | " and rows with a
                    ' line break. For example, a 2 by 2 table holding a, b, c, d becomes "a | b"
                    ' and "c | d" on two lines.
                    For ix As Long = 0 To iRowNum - 1
                        Dim sTxt As String = ""
                        For jy As Long = 0 To iColNum - 1
                            If jy > 0 AndAlso jy < iColNum Then sTxt &= " | "
                            sTxt &= oTbl.Cells(ix, jy).GetTextString(FormatOption.FormatOptionNone)
                        Next
                        sLinTxt &= IIf(ix > 0, vbNewLine, "")
                        sLinTxt &= sTxt
                    Next
                    oHanLst.Add("*" & oTbl.Handle.Value & "*")
                    oHanLst.Add(sLinTxt)
                ElseIf TypeOf oObjx Is DBText Then
                    Dim oDbt As DBText = oObjx
                    oHanLst.Add("*" & oDbt.Handle.Value & "*")
                    oHanLst.Add(oDbt.TextString)
                Else
                    ' Whatever remains, which here is a multileader, is read through its MText
                    ' property. The handle written is the multileader's own, as that MText is a copy
                    ' outside the database.
                    Dim oMld As MText = CallByName(oObjx, "MText", CallType.Get)
                    oHanLst.Add("*" & oObjx.Handle.Value & "*")
                    oHanLst.Add(oMld.Text)
                End If
            Next
            oDbsTrn.Commit()
        End Using
        ' The clipboard is cleared before anything is written, so when nothing was found it is
        ' left empty.
        My.Computer.Clipboard.Clear()

        If oHanLst.Count > 0 Then
            ' AppendLine ends each entry with a line break, so the clipboard text ends with one
            ' too.
            Dim oSB As System.Text.StringBuilder = New System.Text.StringBuilder(10000)
            For Each sLinVal As String In oHanLst
                oSB.AppendLine(sLinVal)
            Next
            Dim sTxtVal As String = oSB.ToString
            My.Computer.Clipboard.SetText(sTxtVal)
        End If
        ' Each object adds exactly two entries, a handle and one text, even when the text spans
        ' several lines. Halving the count gives the number of objects; for example, 6 entries
        ' report 3 objects.
        EchoString(ActEdt, "DS> (" & (oHanLst.Count \ 2).ToString & ") Annotation Objects Copied to Clipboard", True)

    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub HandlePaste()
        ' Writes text from the clipboard back to drawing objects by handle, reading the layout
        ' HandleCopy produces.
        SetCommandHelp(ActEdt, "")
        If Not My.Computer.Clipboard.ContainsText = True Then
            MsgBox("Clipboard Does Not Contain Text", MsgBoxStyle.Exclamation, "HandleTrans")
            Return
        End If
        ' Removing LF turns CRLF breaks into bare CRs, so splitting on CR gives one entry per
        ' line.
        Dim sClpTxt As String = My.Computer.Clipboard.GetText.Replace(vbLf, "")
        Dim oTxtLst As New List(Of String)(sClpTxt.Split(CChar(vbCr)))

        Dim lHanSav As Integer = 0
        Dim sTxtAdd As String = ""
        Dim oDicPar As New Dictionary(Of Integer, String)
        For Each sLinTxt As String In oTxtLst
            ' A line that both starts and ends with "*" is taken as a handle line only if it
            ' holds an Integer; any other such line is text.
            Dim lHanVal As Integer
            If sLinTxt.StartsWith("*") AndAlso sLinTxt.EndsWith("*") AndAlso sLinTxt.Length > 1 AndAlso Integer.TryParse(sLinTxt.Substring(1, sLinTxt.Length - 2), lHanVal) Then
                ' Each new handle line closes the text gathered for the previous handle. That text
                ' is stored only when IsValid accepts it. Dictionary.Add throws if the same handle
                ' appears twice in the clipboard text.
                If lHanSav > 0 Then
                    If IsValid(sTxtAdd) Then
                        oDicPar.Add(lHanSav, sTxtAdd)
                        sTxtAdd = ""
                    End If
                End If
                lHanSav = lHanVal
            Else
                ' Lines after a handle are joined with line breaks into one text, so multi-line
                ' MText and table rows come back as one value.
                sTxtAdd &= IIf(IsValid(sTxtAdd), vbNewLine, "")
                sTxtAdd &= sLinTxt
            End If
        Next
        If lHanSav > 0 Then
            ' The last handle is stored without the IsValid check applied to the earlier ones.
            oDicPar.Add(lHanSav, sTxtAdd)
        End If

        Dim iErrNum As Integer = 0

        Dim dbsChg As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using oDbsTrn As Transaction = dbsChg.TransactionManager.StartTransaction()

            For Each oKvpPar As KeyValuePair(Of Integer, String) In oDicPar

                Dim lHanVal As Long = oKvpPar.Key
                Dim sTxtVal As String = oKvpPar.Value

                ' An AutoCAD exception for one entry is counted and the loop moves on to the next
                ' entry. Exceptions of other types are not caught here.
                Try
                    Dim oHanRef As New Handle(lHanVal)
                    Dim oObjId As ObjectId = dbsChg.GetObjectId(
                       False, oHanRef, 0)

                    Dim oTgtObj As Entity = oDbsTrn.GetObject(oObjId, OpenMode.ForWrite,
                      False)
                    ' The branch is chosen by the runtime type of the object found through the
                    ' handle, not by anything written in the clipboard text.
                    If TypeOf oTgtObj Is AttributeReference Then
                        Dim oAttRef As AttributeReference = oTgtObj
                        oAttRef.TextString = sTxtVal

                    ElseIf TypeOf oTgtObj Is Dimension Then
                        Dim oDim As Dimension = oTgtObj
                        oDim.DimensionText = sTxtVal

                    ElseIf TypeOf oTgtObj Is MText Then
                        Dim oMtx As MText = oTgtObj
                        ' The line breaks that HandleCopy wrote in place of MText paragraphs are
                        ' turned back into \P codes.
                        oMtx.Contents = sTxtVal.Replace(vbNewLine, "\P")

                    ElseIf TypeOf oTgtObj Is Table Then
                        Dim oTbl As Table = oTgtObj
                        Dim iRowNum As Integer = oTbl.Rows.Count
                        Dim iColNum As Integer = oTbl.Columns.Count
                        ' The text is split back into rows, and in each row " | " is reduced to
                        ' "|" before splitting into cells, so "a | b" gives a and b. The text must
                        ' have at least as many lines as the table has rows, and each line at
                        ' least as many pieces as it has columns.
                        Dim oLinLst As New List(Of String)(sTxtVal.Replace(vbLf, "").Split(CChar(vbCr)))
                        For ix As Integer = 0 To iRowNum - 1
                            Dim sTxt As String = oLinLst.Item(ix).Replace(" | ", "|")
                            Dim oRowLst As New List(Of String)(sTxt.Split(CChar("|")))
                            For jy As Integer = 0 To iColNum - 1
                                oTbl.Cells(ix, jy).TextString = oRowLst(jy)
                            Next
                        Next
                    ElseIf TypeOf oTgtObj Is DBText Then
                        Using oDbt As DBText = oTgtObj
                            oDbt.TextString = sTxtVal
                        End Using
                    Else
                        ' For a multileader, a copy of its MText is read by late binding, given
                        ' the new contents and assigned back through the property setter, since
                        ' changing the copy alone would not reach the multileader.
                        Using oMld As MText = CallByName(oTgtObj, "MText", CallType.Get)
                            oMld.Contents = sTxtVal
                            CallByName(oTgtObj, "MText", CallType.Set, oMld)
                        End Using
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    iErrNum += 1
                End Try
            Next
            oDbsTrn.Commit()
        End Using

        ' The error count is echoed even when it is zero.
        EchoString(ActEdt, "DS> (" & iErrNum.ToString & ") Errors Occurred During Paste !!!", True)
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub IncrementCopy()
        ' Places copies of a numeric MText, each with its number offset by a growing multiple of
        ' the increment and wrapped in the stored prefix and suffix. A keyword answer only updates
        ' and stores that setting and then ends the command, so the command has to be run again to
        ' place copies.
        SetCommandHelp(ActEdt, "")
        Dim sCmdNam As String = "AnnIncCpy"
        Dim iIncVal As Integer

        Dim sStrPre As String = RegGetValue("ToolPac", sCmdNam, "PreStr", "")
        Dim sStrSuf As String = RegGetValue("ToolPac", sCmdNam, "SufStr", "")
        ' The stored increment is converted with CInt and defaults to 1 when nothing has been
        ' stored.
        iIncVal = CInt(RegGetValue("ToolPac", sCmdNam, "IncVal", 1))
        EchoString(ActEdt, String.Format("DS> Prefix:[{0}], Suffix:[{1}], Increment:[{2}]",
           sStrPre, sStrSuf, iIncVal), True)

        Dim oPneOpt As New PromptEntityOptions(vbNewLine & "DS> Select Numeric Annotation:")
        oPneOpt.SetRejectMessage(vbNewLine & "Select only Mtext objects !!!")
        oPneOpt.AddAllowedClass(GetType(MText), True)
        oPneOpt.AllowNone = False
        oPneOpt.Keywords.Add("Prefix")
        oPneOpt.Keywords.Add("Suffix")
        oPneOpt.Keywords.Add("Increment")
        Dim oPneRes As PromptEntityResult = ActEdt.GetEntity(oPneOpt)

        If oPneRes.Status = PromptStatus.Keyword Then
            Dim sKeyWrd As String = oPneRes.StringResult
            Select Case sKeyWrd
                Case "Prefix"
                    Dim oStrOpt As New PromptStringOptions(vbNewLine & "DS> Prefix (Enter for none):")
                    Dim oStrRes As PromptResult = ActEdt.GetString(oStrOpt)
                    If oStrRes.Status = PromptStatus.OK Then
                        sStrPre = oStrRes.StringResult
                        RegPutValue("ToolPac", sCmdNam, "PreStr", sStrPre)
                    End If
                Case "Suffix"
                    Dim oStrOpt As New PromptStringOptions(vbNewLine & "DS> Suffix (Enter for none):")
                    Dim oStrRes As PromptResult = ActEdt.GetString(oStrOpt)
                    If oStrRes.Status = PromptStatus.OK Then
                        sStrSuf = oStrRes.StringResult
                        RegPutValue("ToolPac", sCmdNam, "SufStr", sStrSuf)
                    End If
                Case "Increment"
                    Dim oIntOpt As New PromptIntegerOptions(vbNewLine & "DS> Increment:")
                    oIntOpt.DefaultValue = iIncVal
                    Dim oIntRes As PromptIntegerResult = ActEdt.GetInteger(oIntOpt)
                    If oIntRes.Status = PromptStatus.OK Then
                        iIncVal = oIntRes.Value
                        RegPutValue("ToolPac", sCmdNam, "IncVal", iIncVal)
                    End If
            End Select
        ElseIf oPneRes.Status = PromptStatus.OK Then
            ' iIniInd is the offset for the next copy. It starts at one increment and grows by one
            ' increment after each placed copy, so copies get 1, 2, 3 times the increment.
            Dim iIniInd As Integer = iIncVal
            Dim bDoEnd As Boolean = False
            While Not bDoEnd
                Using oDbsTrn As Transaction =
                ActDbs.TransactionManager.StartTransaction()
                    Dim oMtxBas As MText = oPneRes.ObjectId.GetObject(OpenMode.ForRead)
                    ' The base object is re-read on every pass, and its plain text must pass
                    ' IsNumeric. Otherwise the loop ends without making a copy.
                    If IsNumeric(oMtxBas.Text) Then
                        Dim oMtxNew As MText = oMtxBas.Clone
                        ' The new text is the prefix, then the result of Add on the base number
                        ' and the current offset, then the suffix.
                        Dim sValNew As String = sStrPre & Add(ToInteger(oMtxBas.Text), iIniInd).ToString & sStrSuf
                        ' Replacing the plain text inside Contents keeps the surrounding format
                        ' codes. If the plain text does not appear as-is in Contents, the copy
                        ' keeps the original contents.
                        oMtxNew.Contents = oMtxBas.Contents.Replace(oMtxBas.Text, sValNew)
                        ActSpc.AppendEntity(oMtxNew)
                        oDbsTrn.AddNewlyCreatedDBObject(oMtxNew, True)
                        Dim oSstNew As SelectionSet = SelectionSet.FromObjectIds(SupExtObjectId.ToArray(oMtxNew.ObjectId))
                        ' DragMove drags the new copy from the originally picked point. When it
                        ' fails, the copy is erased and the loop stops; otherwise the offset moves
                        ' on to the next step.
                        If DragMove(ActEdt, oSstNew, oPneRes.PickedPoint) Then
                            iIniInd += iIncVal
                        Else
                            oMtxNew.Erase()
                            bDoEnd = True
                        End If
                    Else
                        bDoEnd = True
                    End If
                    ' Every pass commits its own transaction, so copies already placed stay when a
                    ' later drag is cancelled.
                    oDbsTrn.Commit()
                End Using
            End While
        End If
    End Sub

    Public Sub NumericConv()
        ' Converts numbers in the selected annotations between decimal, fractional and
        ' architectural notation through AutoCAD's Converter. The chosen option is identified by
        ' the digit at the start of its dictionary key.
        SetCommandHelp(ActEdt, "")
        Dim oAntLst As List(Of ObjectId) = SelectAnnotation()
        If oAntLst.Count <= 0 Then Return

        Dim dicOpt As New Dictionary(Of String, String)
        dicOpt.Add("1. Decimal to Fractional", "")
        dicOpt.Add("2. Decimal Inches to Architectural", "")
        dicOpt.Add("3. Decimal Feet to Architectural", "")
        dicOpt.Add("4. Fractional to Decimal", "")
        dicOpt.Add("5. Architectural to Decimal Inches", "")
        dicOpt.Add("6. Architectural to Decimal Feet", "")

        ' SelectItem is called with single choice. The returned key's first character, such as "3"
        ' from "3. Decimal Feet to Architectural", selects the case below.
        Dim sConMod As String = GenSelectMod.SelectItem("Conversion Option", dicOpt, False)
        If Not IsValid(sConMod) Then Return

        ' LUPREC, the drawing's linear unit precision, sets the precision of every converted
        ' value.
        Dim iLUPREC As Integer = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LUPREC")
        Using TransAct As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim sStrTxt As String
            For Each oObjId As ObjectId In oAntLst
                Dim oEnt As Entity = TransAct.GetObject(oObjId, OpenMode.ForWrite)
                sStrTxt = GetText(oEnt, True)
                ' Text is split and rejoined on single spaces. Runs of spaces and other words come
                ' back unchanged. Tokens IsNumeric accepts are converted, and for options 4 to 6
                ' also fractions and feet-inches words such as 3/4, 1-1/2 or 5'-6".
                Dim oWrdLst As New List(Of String)(sStrTxt.Split(CChar(" ")))
                For ix As Integer = 0 To oWrdLst.Count - 1
                    Dim sWrdVal As String = oWrdLst(ix)
                    ' The pattern needs an optional minus and then a digit at the start. After
                    ' that come an optional feet part of digits, an apostrophe and an optional
                    ' dash, an optional decimal number, an optional dash and fraction, and an
                    ' optional inch mark.
                    If IsNumeric(sWrdVal) OrElse (ToInteger(sConMod.Substring(0, 1)) > 3 AndAlso Regex.IsMatch(sWrdVal, "^(?=-?\d)-?(\d+'-?)?(\d+(\.\d+)?)?(-?\d+/\d+)?""?$")) Then
                        Dim sNumNew As String = sWrdVal
                        Select Case ToInteger(sConMod.Substring(0, 1))
                                '1. Decimal to Fractional
                            Case 1
                                Dim x As Double = Converter.StringToDistance(sWrdVal, DistanceUnitFormat.Decimal)
                                sNumNew = Converter.DistanceToString(x, DistanceUnitFormat.Fractional, iLUPREC)
                                '2. Decimal Inches to Architectural
                            Case 2
                                Dim x As Double = Converter.StringToDistance(sWrdVal, DistanceUnitFormat.Decimal)
                                sNumNew = Converter.DistanceToString(x, DistanceUnitFormat.Architectural, iLUPREC)
                                '3. Decimal Feet to Architectural
                            Case 3
                                'take feet and convert to inches first
                                Dim dblFeet As Double = Converter.StringToDistance(sWrdVal, DistanceUnitFormat.Decimal)
                                ' Architectural output is in inches, so feet are multiplied by 12
                                ' first. For example, "2.5" feet becomes 30 inches, which prints
                                ' as 2'-6" at whole-inch precision.
                                sNumNew = Converter.DistanceToString(dblFeet * 12, DistanceUnitFormat.Architectural, iLUPREC)
                                '4. Fractional to Decimal
                            Case 4
                                Dim x As Double = Converter.StringToDistance(sWrdVal, DistanceUnitFormat.Fractional)
                                sNumNew = Converter.DistanceToString(x, DistanceUnitFormat.Decimal, iLUPREC)
                                '5. Architectural to Decimal Inches
                            Case 5
                                Dim x As Double = Converter.StringToDistance(sWrdVal, DistanceUnitFormat.Architectural)
                                sNumNew = Converter.DistanceToString(x, DistanceUnitFormat.Decimal, iLUPREC)
                                '6. Architectural to Decimal Feet
                            Case 6
                                ' first convert value inches from arch
                                Dim x As Double = Converter.StringToDistance(sWrdVal, DistanceUnitFormat.Architectural)
                                ' convert to feet and update
                                sNumNew = Converter.DistanceToString(x / 12, DistanceUnitFormat.Decimal, iLUPREC)
                        End Select
                        ' Only words that qualified are replaced; every other word goes back into
                        ' the list unchanged.
                        oWrdLst(ix) = sNumNew
                    End If
                Next
                ' Every selected object is rewritten through SetText, even when none of its words
                ' changed.
                SetText(oEnt, Joined(oWrdLst, " "))
            Next
            TransAct.Commit()
        End Using
    End Sub

    Public Sub NumericDec()
        ' Reformats every numeric word in the selected annotations to a chosen number of decimal
        ' places.
        SetCommandHelp(ActEdt, "")
        Dim oAntLst As List(Of ObjectId) = SelectAnnotation()
        If oAntLst.Count <= 0 Then Return

        Dim oNumOpt As New PromptIntegerOptions(vbNewLine & "DS> Number of Decimal Places:")
        ' The default number of places is the drawing's LUPREC value.
        oNumOpt.DefaultValue = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LUPREC")
        Dim oNumRes As PromptIntegerResult = ActEdt.GetInteger(oNumOpt)
        If oNumRes.Status <> PromptStatus.OK Then Return

        Dim oKwoOpt As New PromptKeywordOptions(vbNewLine & "DS> Require Decimal Point:")
        oKwoOpt.Keywords.Add("Yes")
        oKwoOpt.Keywords.Add("No")
        oKwoOpt.Keywords.Default = "Yes"
        Dim oKwoRes As PromptResult = ActEdt.GetKeywords(oKwoOpt)
        If oKwoRes.Status <> PromptStatus.OK Then Return

        Dim bReqDec As Boolean = CBool(IIf(oKwoRes.StringResult = "Yes", True, False))
        Using TransAct As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim sStrTxt As String
            For Each oObjId As ObjectId In oAntLst
                Dim oEnt As Entity = TransAct.GetObject(oObjId, OpenMode.ForWrite)
                sStrTxt = GetText(oEnt, True)
                Dim oWrdLst As New List(Of String)(sStrTxt.Split(CChar(" ")))
                For ix As Integer = 0 To oWrdLst.Count - 1
                    Dim sWrdVal As String = oWrdLst(ix)
                    If IsNumeric(sWrdVal) Then
                        Dim bNumIsVal As Boolean = True
                        ' With "Yes", only words that contain a decimal point are reformatted. For
                        ' example, "12" stays as it is and "12.5" is formatted.
                        If bReqDec And Not sWrdVal.Contains(".") Then bNumIsVal = False
                        If bNumIsVal Then
                            Dim dblVal As Double = ToDouble(sWrdVal)
                            ' The "N" format rounds to the given number of places and adds the
                            ' current culture's group separators. For example, 1234.5 with 2
                            ' places gives "1,234.50" in an English culture.
                            Dim sNumNew As String = dblVal.ToString("N" & oNumRes.Value)
                            oWrdLst(ix) = sNumNew
                        End If
                    End If
                Next
                SetText(oEnt, Joined(oWrdLst, " "))
            Next
            TransAct.Commit()
        End Using
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub NumericEval()
        ' Collects every numeric word in the selected annotations and shows count, sum, average,
        ' minimum and maximum in a message box.
        SetCommandHelp(ActEdt, "")
        Dim oAntLst As List(Of ObjectId) = SelectAnnotation()
        If oAntLst.Count <= 0 Then Return

        Dim iCnt As Integer = 0
        Dim dblSum As Double = 0.0
        ' Min starts at the largest Double and Max at the smallest, so the first number found
        ' replaces both.
        Dim dMin As Double = Double.MaxValue
        Dim dMax As Double = Double.MinValue
        Using TransAct As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim sStrTxt As String
            For Each oObjId As ObjectId In oAntLst
                Dim oEnt As Entity = TransAct.GetObject(oObjId, OpenMode.ForWrite)
                sStrTxt = GetText(oEnt, True)
                Dim oWrdLst As New List(Of String)(sStrTxt.Split(CChar(" ")))
                For ix As Integer = 0 To oWrdLst.Count - 1
                    Dim sNumVal As String = oWrdLst(ix)
                    Dim dblVal As Double
                    If IsNumeric(sNumVal) Then
                        dblVal = ToDouble(sNumVal)
                        dMin = Math.Min(dMin, dblVal)
                        dMax = Math.Max(dMax, dblVal)
                        dblSum += dblVal
                        iCnt += 1
                    End If
                Next
            Next
            TransAct.Commit()
        End Using
        Dim sMsg As String = ""
        sMsg &= "Cnt: " & iCnt & vbNewLine
        sMsg &= "Sum: " & dblSum & vbNewLine
        ' With no numeric word found, Cnt is 0, the average is 0 / 0, which a Double division
        ' gives as NaN, and Min and Max show their starting extremes.
        sMsg &= "Avg: " & dblSum / iCnt & vbNewLine
        sMsg &= "Min: " & dMin & vbNewLine
        sMsg &= "Max: " & dMax
        MsgBox(sMsg, MsgBoxStyle.Exclamation, "Numeric Evaluation")
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub NumericFactor()
        ' Applies one arithmetic operation with a fixed value to every numeric word in the
        ' selected annotations and writes the results with a chosen number of decimals.
        SetCommandHelp(ActEdt, "")
        Dim oAntLst As List(Of ObjectId) = SelectAnnotation()
        If oAntLst.Count <= 0 Then Return

        Const sPrjNam As String = "AnnNumFac"
        Const sKeyOpt As String = "FacOpt"
        Const sKeyVal As String = "FacVal"

        Dim sOperator As String = RegGetValue("ToolPac", sPrjNam, sKeyOpt, "+")
        Dim oKwoOpt As New PromptKeywordOptions(vbNewLine & "DS> Operator:")
        oKwoOpt.Keywords.Add("+")
        oKwoOpt.Keywords.Add("-")
        oKwoOpt.Keywords.Add("*")
        oKwoOpt.Keywords.Add("/")
        oKwoOpt.Keywords.Default = sOperator
        Dim oKwoRes As PromptResult = ActEdt.GetKeywords(oKwoOpt)
        If oKwoRes.Status <> PromptStatus.OK Then Return

        Dim oPdbOpt As New PromptDoubleOptions(vbNewLine & "DS> Value:")
        ' Zero and negative values are refused, so "/" never divides by zero and "-" always
        ' subtracts a positive amount. AllowNone with a default lets Enter take the stored value.
        oPdbOpt.AllowZero = False
        oPdbOpt.AllowNegative = False
        oPdbOpt.AllowNone = True
        oPdbOpt.DefaultValue = CDbl(RegGetValue("ToolPac", sPrjNam, sKeyVal, 1.0))
        Dim oPdbRes As PromptDoubleResult = ActEdt.GetDouble(oPdbOpt)
        If oPdbRes.Status <> PromptStatus.OK Then Return

        Dim oIntOpt As New PromptIntegerOptions(vbNewLine & "DS> Decimals:")
        oIntOpt.DefaultValue = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LUPREC")
        Dim oIntRes As PromptIntegerResult = ActEdt.GetInteger(oIntOpt)
        If oIntRes.Status <> PromptStatus.OK Then Return

        ' The operator and value are stored only after all three prompts have succeeded; the
        ' number of decimals is not stored.
        RegPutValue("ToolPac", sPrjNam, sKeyOpt, oKwoRes.StringResult)
        RegPutValue("ToolPac", sPrjNam, sKeyVal, oPdbRes.Value)

        Using TransAct As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim sStrTxt As String
            For Each oObjId As ObjectId In oAntLst
                Dim oEnt As Entity = TransAct.GetObject(oObjId, OpenMode.ForWrite)
                sStrTxt = GetText(oEnt, True)
                Dim oWrdLst As New List(Of String)(sStrTxt.Split(CChar(" ")))
                For ix As Integer = 0 To oWrdLst.Count - 1
                    Dim sNumVal As String = oWrdLst(ix)
                    Dim dblOld As Double
                    Dim dblNew As Double
                    Dim sNumNew As String
                    If IsNumeric(sNumVal) Then
                        dblOld = ToDouble(sNumVal)
                        dblNew = dblOld
                        ' For example, with "*", a value of 2 and 1 decimal, the word "3.5"
                        ' becomes 7, which is written as "7.0".
                        Select Case oKwoRes.StringResult
                            Case "+" : dblNew = dblOld + oPdbRes.Value
                            Case "-" : dblNew = dblOld - oPdbRes.Value
                            Case "*" : dblNew = dblOld * oPdbRes.Value
                            Case "/" : dblNew = dblOld / oPdbRes.Value
                        End Select
                        sNumNew = dblNew.ToString("N" & oIntRes.Value)
                        oWrdLst(ix) = sNumNew
                    End If
                Next
                SetText(oEnt, Joined(oWrdLst, " "))
            Next
            TransAct.Commit()
        End Using
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub PrefixSuffix()
        ' Wraps the text of every selected annotation in a prefix and a suffix, either of which
        ' can be empty.
        SetCommandHelp(ActEdt, "")
        Dim oAntLst As List(Of ObjectId) = SelectAnnotation()
        If oAntLst.Count <= 0 Then Return

        Dim oStrOpt As New PromptStringOptions(vbNewLine & "DS> Prefix (Enter for none):")
        Dim oStrRes1 As PromptResult = ActEdt.GetString(oStrOpt)
        If oStrRes1.Status <> PromptStatus.OK Then Return

        oStrOpt = New PromptStringOptions(vbNewLine & "DS> Suffix (Enter for none):")
        Dim oStrRes2 As PromptResult = ActEdt.GetString(oStrOpt)
        If oStrRes2.Status <> PromptStatus.OK Then Return

        ' The command stops when both strings are empty, because nothing would change.
        If oStrRes1.StringResult.Length + oStrRes2.StringResult.Length <= 0 Then
            EchoString(ActEdt, "DS> Nothing To Do !!!", True)
            Return
        End If

        Using TransAct As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim sStrMod As String
            Dim sStrOri As String
            For Each oObjId As ObjectId In oAntLst
                Dim oEnt As Entity = TransAct.GetObject(oObjId, OpenMode.ForWrite)
                sStrOri = GetText(oEnt, True)
                ' The prefix goes in front of the whole text as returned by GetText, before any
                ' leading format codes. For example, "(" and ")" around 25 give "(25)".
                sStrMod = oStrRes1.StringResult & sStrOri & oStrRes2.StringResult
                SetText(oEnt, sStrMod)
            Next
            TransAct.Commit()
        End Using
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub ReadAloud()
        ' Speaks the text of one picked object through the .NET speech synthesizer.
        SetCommandHelp(ActEdt, "")
        Dim bKeepOn As Boolean = False

        Dim oPneOpt As PromptNestedEntityOptions
        Dim oPneRes As PromptNestedEntityResult

        ' A nested pick lets the user choose text inside a block reference, such as an attribute,
        ' not only top-level objects.
        oPneOpt = New PromptNestedEntityOptions(vbNewLine & "Select Annotation Object:")
        oPneRes = ActEdt.GetNestedEntity(oPneOpt)
        If oPneRes.Status = PromptStatus.OK Then
            Dim oDbsCur As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using oDbsTrn As Transaction = oDbsCur.TransactionManager.StartTransaction
                ' The object is opened for read, skipping erased objects and opening it even on a
                ' locked layer, so text on locked layers can be read aloud.
                Dim oEntObj As Entity = oDbsTrn.GetObject(oPneRes.ObjectId, OpenMode.ForRead, False, True)
                Dim sStrObj As String = GetText(oEntObj, True)

                If Not sStrObj Is Nothing And IsValid(sStrObj) Then
                    Dim mySpeaker As New System.Speech.Synthesis.SpeechSynthesizer()
                    ' Text is spoken only when the synthesizer reports it is Ready; otherwise
                    ' nothing is said and no message is shown.
                    If mySpeaker.State = System.Speech.Synthesis.SynthesizerState.Ready Then
                        mySpeaker.Rate = 0
                        mySpeaker.Volume = 100
                        ' SpeakAsync returns at once, so the command ends while the speech
                        ' continues.
                        mySpeaker.SpeakAsync(sStrObj)
                    End If
                Else
                    EchoString(ActEdt, "DS> Select object does not appear to be an annotation!", True)
                End If
            End Using
        End If
        ' DoEvents lets pending Windows messages run before the command returns.
        DoEvents()
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub SetMinSize()
        ' Resizes the MText boxes of selected dimensions and MText objects to fit their text.
        SetCommandHelp(ActEdt, "")

        Dim oSelFlt As SelectionFilter
        Dim oFltLst As New List(Of TypedValue)

        Dim oFltVal As TypedValue
        oFltVal = New TypedValue(0, "DIMENSION,MTEXT")
        oFltLst.Add(oFltVal)

        ActEdt.WriteMessage(vbLf & "DS> Select Dimensions or Mtext ...")
        oSelFlt = New SelectionFilter(oFltLst.ToArray)
        Dim oSelRes As PromptSelectionResult = ActEdt.GetSelection(oSelFlt)
        If oSelRes.Status <> PromptStatus.OK Then Return

        Dim oDblOpt As New PromptDoubleOptions(vbNewLine & "DS> Scale Factor:")
        ' The default factor of 1.01 leaves 1% of room. For example, an ActualWidth of 10 becomes
        ' a Width of 10.1.
        oDblOpt.DefaultValue = CDbl(RegGetValue("ToolPac", "AnnMinSiz", "SclFac", 1.01))
        Dim oDblRes As PromptDoubleResult = ActEdt.GetDouble(oDblOpt)
        If oDblRes.Status <> PromptStatus.OK Then Return

        ' The factor is stored before the resize is applied.
        RegPutValue("ToolPac", "AnnMinSiz", "SclFac", oDblRes.Value)
        Using TransAct As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim oObjId As ObjectId
            For Each oObjId In oSelRes.Value.GetObjectIds
                ' Objects are opened for read first. UpgradeOpen switches the MText to write only
                ' when it is about to be changed.
                Dim oEntTrg As Entity = TransAct.GetObject(oObjId, OpenMode.ForRead, False)
                Dim oMtx As MText = Nothing
                If TypeOf oEntTrg Is Dimension Then
                    Dim oDim As Dimension = oEntTrg
                    ' A dimension's MText is obtained through SupExtDimension.Mtext and resized in
                    ' the same way as a plain MText.
                    oMtx = SupExtDimension.Mtext(oDim)
                ElseIf TypeOf oEntTrg Is MText Then
                    oMtx = oEntTrg
                End If
                oMtx.UpgradeOpen()
                ' Width and height are set to the actual extents times the scale factor, so the
                ' box fits its text.
                oMtx.Width = oMtx.ActualWidth * oDblRes.Value
                oMtx.Height = oMtx.ActualHeight * oDblRes.Value
            Next
            TransAct.Commit()
        End Using
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Sub StyleDisEmbed()
        ' Replaces the inline \f font code in the selected MText and dimension text with a text
        ' style that has the same font and bold and italic settings, and creates the style when it
        ' is missing.
        SetCommandHelp(ActEdt, "")

        Dim oSelFlt As SelectionFilter
        Dim oFltLst As New List(Of TypedValue)

        Dim oFltVal As TypedValue
        oFltVal = New TypedValue(0, "DIMENSION,MTEXT")
        oFltLst.Add(oFltVal)

        ActEdt.WriteMessage(vbLf & "DS> Select Dimensions or Mtext ...")
        oSelFlt = New SelectionFilter(oFltLst.ToArray)
        Dim oSelRes As PromptSelectionResult = ActEdt.GetSelection(oSelFlt)
        If oSelRes.Status = PromptStatus.OK Then
            Using TransAct As Transaction = ActDbs.TransactionManager.StartTransaction()
                ' Style names are looked up and added in upper case, so names differing only in
                ' case share one entry.
                Dim oTxtSty As Dictionary(Of String, ObjectId) = StyleDictionary(ActDbs, False)
                Dim oObjId As ObjectId
                For Each oObjId In oSelRes.Value.GetObjectIds
                    Dim oEntTrg As Entity = TransAct.GetObject(oObjId, OpenMode.ForRead, False)
                    Dim oMtx As MText = Nothing
                    If TypeOf oEntTrg Is Dimension Then
                        Dim oDim As Dimension = oEntTrg
                        oMtx = SupExtDimension.Mtext(oDim)
                    ElseIf TypeOf oEntTrg Is MText Then
                        oMtx = oEntTrg
                    End If

                    oMtx.UpgradeOpen()
                    ' Only the part between the first "\f" and the next ";" is examined. Objects
                    ' where that part fails IsValid are left unchanged.
                    Dim sStrExt As String = Extract(oMtx.Contents, "\f", ";")
                    If IsValid(sStrExt) Then
                        Dim sStrLst As New List(Of String)(sStrExt.Split(CChar("|")))
                        ' The first "|" piece is the font name, and the flags b1 and i1 mark bold
                        ' and italic. For example, "Arial Narrow|b1|i0" gives the style name
                        ' ArialNarrowBold with bold set.
                        Dim sFntNam As String = sStrLst.Item(0)
                        Dim bIsBol As Boolean = sStrLst.Contains("b1")
                        Dim bIsItl As Boolean = sStrLst.Contains("i1")
                        Dim sStyNam As String = sFntNam.Replace(" ", "")
                        If bIsBol Then sStyNam &= "Bold"
                        If bIsItl Then sStyNam &= "Italic"

                        If Not oTxtSty.ContainsKey(sStyNam.ToUpper) Then
                            Dim oStyId As ObjectId = StyleAdd(ActDbs, sStyNam, sFntNam, bIsBol, bIsItl)
                            ' A new style is added to the dictionary right away, so later objects
                            ' with the same font and flags reuse it instead of creating it again.
                            oTxtSty.Add(sStyNam.ToUpper, oStyId)
                        End If
                        ' The font codes are removed from Contents before the style is assigned,
                        ' so the text is then drawn with the style's font.
                        oMtx.Contents = Remove(oMtx.Contents, "\f", ";", True)
                        oMtx.TextStyleId = oTxtSty.Item(sStyNam.ToUpper)
                    End If
                Next
                TransAct.Commit()
            End Using
        End If
    End Sub

    '*******************************************************************
    '*******************************************************************

    Public Function SelectAnnotation() As List(Of ObjectId)
        ' Prompts for annotation objects and returns their ids. Block references are replaced by
        ' the attributes whose tags the user picks in a dialog, and every other object's id is
        ' returned as selected. A cancelled selection returns an empty list, which callers check
        ' before doing anything.
        Dim oRetLst As New List(Of ObjectId)

        Dim oSelFlt As SelectionFilter
        Dim oFltLst As New List(Of TypedValue)

        Dim oFltVal As TypedValue
        oFltVal = New TypedValue(0, "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE")
        oFltLst.Add(oFltVal)

        ActEdt.WriteMessage(vbLf & "DS> Select Annotation Objects ...")
        oSelFlt = New SelectionFilter(oFltLst.ToArray)
        Dim oSelRes As PromptSelectionResult = ActEdt.GetSelection(oSelFlt)
        If oSelRes.Status = PromptStatus.OK Then
            Dim oAttTagLst As New List(Of String)
            Dim oAttObjIds As New List(Of KeyValuePair(Of String, ObjectId))
            Using oDbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                For Each oObjId As ObjectId In oSelRes.Value.GetObjectIds
                    Dim oBasEnt As Entity = oDbsTrn.GetObject(oObjId, OpenMode.ForWrite)
                    If TypeOf oBasEnt Is BlockReference Then
                        Dim oBasBlk As BlockReference = oBasEnt
                        ' Block references without attributes add nothing to the returned list.
                        If oBasBlk.AttributeCollection.Count > 0 Then
                            Dim oAttCol As AttributeCollection = oBasBlk.AttributeCollection
                            For Each oAttId As ObjectId In oAttCol
                                Dim oAttRef As AttributeReference = oAttId.GetObject(OpenMode.ForRead)

                                ' Each tag is passed to CheckAdd for the tag list, while every
                                ' attribute is kept with its tag so that it can be matched after
                                ' the dialog.
                                CheckAdd(oAttTagLst, oAttRef.Tag)
                                oAttObjIds.Add(New KeyValuePair(Of String, ObjectId)(oAttRef.Tag, oAttId))
                            Next
                        End If
                    Else
                        oRetLst.Add(oObjId)
                    End If
                Next
                oDbsTrn.Commit()
            End Using

            If oAttTagLst.Count > 0 Then
                oAttTagLst.Sort()
                ' Tags are sorted for display and offered with multiple choice. The returned
                ' string holds the chosen tags separated by "¦", which is split on the next line.
                Dim sTagLst As String = GenSelectMod.SelectItem("Select Tags", ToDictionary(oAttTagLst, ""), True)
                If IsValid(sTagLst) Then
                    Dim oTnsLst As New List(Of String)(sTagLst.Split("¦"))
                    For Each oKvpAtt As KeyValuePair(Of String, ObjectId) In oAttObjIds
                        ' Every attribute whose tag was chosen is returned, from every block in
                        ' the selection. For example, two blocks that each have a tag NO both
                        ' contribute their NO attribute when NO is picked.
                        If oTnsLst.Contains(oKvpAtt.Key) Then
                            oRetLst.Add(oKvpAtt.Value)
                        End If
                    Next
                End If
            End If
        End If

        Return oRetLst
    End Function

End Module
