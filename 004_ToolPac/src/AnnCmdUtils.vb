' Implements AutoCAD commands that read and rewrite the text of annotation entities: aligning or
' moving text to a picked segment, changing case, counting words, copying and pasting text by
' handle, incrementing numbers, converting or rescaling numeric tokens, adding a prefix or suffix,
' reading text aloud, turning embedded fonts into text styles, and resizing MText. Most commands
' share one path: SelectAnnotation returns ObjectIds, a single transaction opens each one,
' SupExtEntity.GetText reads its text, the command transforms it and SupExtEntity.SetText writes
' it back before Commit. Prompt defaults persist between runs through SupExtRegistry under the
' "ToolPac" key. HandleCopy and HandlePaste share one clipboard layout: a "*handle*" line followed
' by that object's text lines.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' The module declares no fields, so it carries no state between commands; every value that
''' outlives a command is kept in the registry, and each routine works on the active editor and
''' database through SupExtEditor.ActEdt and SupExtDatabase.ActDbs.
''' </summary>
Public Module AnnCmdUtils

    '-------------------------------- AnnAliSeg --------------------------------

    Public Sub AlignSegment()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Registry subkey holding the Align and Move choices; both are read before the pick loop
        ' and written back after it, whether the loop ended by applying the changes or by
        ' cancelling.
        Dim regKey As String = "AnnAliSeg"

        '   Selection filter
        Dim sTv As New List(Of TypedValue)
        ' The DXF start names MTEXT, MULTILEADER and TEXT correspond to the MText, MLeader and
        ' DBText classes that the edit loop below branches on, so nothing else can reach that
        ' loop.
        sTv.Add(New TypedValue(CInt(DxfCode.Start), "MTEXT,MULTILEADER,TEXT"))

        '   Prompt
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Annotation Objects ...")
        Dim selFil As New SelectionFilter(sTv.ToArray)
        ' The selection is made once, before the segment loop; the same set is edited when a
        ' segment is finally picked, however many keyword rounds come first.
        Dim selSet As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selFil)
        If selSet.Status <> PromptStatus.OK Then Exit Sub

        '   Loop selecting entity
        Dim bYes As Boolean = False

        ' When nothing is stored yet, the modes default to rotating the text to the segment
        ' ("Aligned") and leaving its position alone ("Unchanged").
        Dim aliMod As String = CStr(SupExtRegistry.RegGetValue("ToolPac", regKey, "AliMod", "Aligned"))
        Dim movMod As String = CStr(SupExtRegistry.RegGetValue("ToolPac", regKey, "MovMod", "Unchanged"))
        ' Each pass either updates a mode from a keyword and prompts again, applies the edits and
        ' stops after a segment pick, or stops on cancel; any other result status simply repeats
        ' the prompt.
        While Not bYes

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Alignment [" & aliMod & "], Move [" & movMod & "]", True)

            '   Get Segment
            Dim entOpt As New PromptEntityOptions("DS> Pick Alignment Segment:")
            entOpt.Keywords.Add("Align")
            entOpt.Keywords.Add("Move")
            ' With keywords added, GetEntity can end with PromptStatus.Keyword instead of a pick;
            ' StringResult then holds the keyword, which the Select Case below matches.
            Dim entSel As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(entOpt)
            If entSel.Status = PromptStatus.Keyword Then
                Select Case entSel.StringResult
                    Case "Align"
                        '   Get Alignment method
                        Dim putOpt As New PromptKeywordOptions("DS> Alignment:")
                        putOpt.Keywords.Add("Aligned")
                        putOpt.Keywords.Add("Unchanged")
                        putOpt.Keywords.Default = aliMod
                        Dim putSel As PromptResult = SupExtEditor.ActEdt.GetKeywords(putOpt)
                        ' The mode changes only on OK, so cancelling the sub-prompt keeps the
                        ' previous value and returns to the segment prompt.
                        If putSel.Status = PromptStatus.OK Then aliMod = putSel.StringResult
                    Case "Move"
                        '   Get movement method
                        Dim putOpt As New PromptKeywordOptions("DS> Movement:")
                        putOpt.Keywords.Add("Midpoint")
                        putOpt.Keywords.Add("Perpendicular")
                        putOpt.Keywords.Add("Unchanged")
                        putOpt.Keywords.Default = movMod
                        Dim putSel As PromptResult = SupExtEditor.ActEdt.GetKeywords(putOpt)
                        If putSel.Status = PromptStatus.OK Then movMod = putSel.StringResult
                End Select

            Else

                If entSel.Status = PromptStatus.OK Then

                    ' The pick is first snapped onto the segment with the nearest-point object
                    ' snap, and that point seeds the midpoint and endpoint snaps, so all three
                    ' points come from the segment under the cursor. For a line from (0,0) to
                    ' (10,0) picked near (8,0.1): nearest gives (8,0), midpoint (5,0), endpoint
                    ' (10,0).
                    Dim perPnt As Point3d = SupExtEditor.ActEdt.Snap("_NEA", entSel.PickedPoint)
                    Dim midPnt As Point3d = SupExtEditor.ActEdt.Snap("_MID", perPnt)
                    Dim endPnt As Point3d = SupExtEditor.ActEdt.Snap("_END", perPnt)
                    ' The angle is taken from the midpoint toward the endpoint found from the
                    ' picked side, so picking the other half of the same segment hands AngleMath
                    ' the opposite endpoint.
                    Dim segAng As Double = SupGenMath.AngleMath(midPnt, endPnt)
                    '   Get selected objects and adjust alignment and location
                    Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        For Each objId As ObjectId In selSet.Value.GetObjectIds
                            ' ObjectId.GetObject without a transaction argument opens through the
                            ' top transaction, acTrans, so these edits are committed or discarded
                            ' together with it.
                            Dim ent As Entity = objId.GetObject(OpenMode.ForWrite)
                            If TypeOf ent Is MLeader Then
                                Dim mld As MLeader = CType(ent, MLeader)
                                Dim mtx As MText = mld.MText
                                If aliMod = "Aligned" Then mtx.Rotation = segAng
                                Select Case movMod
                                    Case "Midpoint" : mtx.Location = midPnt
                                    ' The perpendicular snap is computed again for each entity,
                                    ' from the same perPnt every time.
                                    Case "Perpendicular" : mtx.Location = SupExtEditor.ActEdt.Snap("_PER", perPnt)
                                End Select
                                ' The leader's MText is handled as a separate object: the rotation
                                ' and location set on mtx reach the leader only when it is
                                ' assigned back here, the same get–edit–set pattern HandlePaste
                                ' uses late-bound.
                                mld.MText = mtx
                            ElseIf TypeOf ent Is MText Then
                                Dim mtx As MText = CType(ent, MText)
                                If aliMod = "Aligned" Then mtx.Rotation = segAng
                                Select Case movMod
                                    Case "Midpoint" : mtx.Location = midPnt
                                    Case "Perpendicular" : mtx.Location = SupExtEditor.ActEdt.Snap("_PER", perPnt)
                                End Select
                            ElseIf TypeOf ent Is DBText Then
                                Dim txt As DBText = CType(ent, DBText)
                                ' DBText is rotated and placed through Rotation and Position, the
                                ' single-line text counterparts of the MText properties used
                                ' above.
                                If aliMod = "Aligned" Then txt.Rotation = segAng
                                Select Case movMod
                                    Case "Midpoint" : txt.Position = midPnt
                                    Case "Perpendicular" : txt.Position = SupExtEditor.ActEdt.Snap("_PER", perPnt)
                                End Select
                            End If
                        Next
                        ' One commit covers the whole selection, so either every selected object
                        ' gets the new rotation and location or, if an exception escapes, none
                        ' does.
                        acTrans.Commit()
                    End Using
                    bYes = True

                ElseIf entSel.Status = PromptStatus.Cancel Then

                    ' Cancelling at the segment prompt ends the loop without editing, yet the mode
                    ' choices made during the loop are still saved below.
                    bYes = True

                End If

            End If

        End While

        ' Reached on both exits of the loop, so keyword choices persist even when no segment was
        ' picked.
        SupExtRegistry.RegPutValue("ToolPac", regKey, "AliMod", aliMod)
        SupExtRegistry.RegPutValue("ToolPac", regKey, "MovMod", movMod)

    End Sub

    '-------------------------------------------------------------------------- AnnCasChg ------------------------------------------------------------------------------

    '   Purpose:    Change Case of Annotation Object Text
    '   Tool(s):    AnnCasChg
    '
    '   Select Object
    '   Pick Case
    '   Format Case of Each

    Public Sub CaseChange()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Select Dimensions or Mtext
        Dim selObjs As List(Of ObjectId) = SelectAnnotation()
        ' A cancelled or empty selection from SelectAnnotation returns an empty list, and the
        ' command ends before asking for a case.
        If selObjs.Count <= 0 Then Exit Sub

        '   Get Option
        Dim pKeyOpts As New PromptKeywordOptions(vbCrLf & "DS> Change to:")
        pKeyOpts.Keywords.Add("Upper")
        pKeyOpts.Keywords.Add("Lower")
        pKeyOpts.Keywords.Add("Sentence")
        pKeyOpts.Keywords.Add("Title")
        ' The last choice is stored under the "AnnChgCas" subkey and offered as the default
        ' keyword.
        pKeyOpts.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "AnnChgCas", "StrCas", "Upper"))
        Dim promptResult As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOpts)
        If promptResult.Status <> PromptStatus.OK Then Exit Sub
        ' The choice is saved as soon as it is made, before any entity is touched.
        SupExtRegistry.RegPutValue("ToolPac", "AnnChgCas", "StrCas", promptResult.StringResult)

        ' The keyword is turned once into the integer code that SupExtStrings.ToCase expects, then
        ' reused for every object.
        Dim theCas As Integer = SupExtStrings.CaseString(promptResult.StringResult)

        '   Change case for selected objects
        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            '   Handle each object
            For Each objId As ObjectId In selObjs
                Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForWrite), Entity)
                ' GetText is called with True here, as in EditContents and the numeric commands,
                ' while the two word-counting commands pass False.
                Dim strTxt As String = SupExtEntity.GetText(ent, True)

                ' Objects whose text IsValid rejects are left untouched and never written back.
                If SupExtStrings.IsValid(strTxt) Then
                    Dim strTmp As String = SupExtStrings.ToCase(strTxt, theCas)
                    ' Lower, sentence and title casing also alter MText format codes inside the
                    ' string; these two replacements restore the paragraph break \P and the \A1;
                    ' code. Lower case turns "ONE\PTWO" into "one\ptwo", and this line gives back
                    ' "one\Ptwo".
                    strTmp = strTmp.Replace("\p", "\P")
                    strTmp = strTmp.Replace("\a1;", "\A1;")
                    SupExtEntity.SetText(ent, strTmp)
                End If

            Next
            ' All case changes commit together in one transaction.
            acTrans.Commit()
        End Using

    End Sub

    '-------------------------------- AnnCntOcc --------------------------------

    '   Create sub-routine to count word occurances
    Public Sub CountOccurances()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Select Objects of interest
        Dim selObjs As List(Of ObjectId) = SelectAnnotation()
        ' Nothing is counted or shown when the selection is empty or cancelled.
        If selObjs.Count <= 0 Then Exit Sub

        '   Create sorted dictionary
        Dim wordDict As New SortedDictionary(Of String, Integer)

        ' The transaction only reads text, yet it is committed like the editing commands.
        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            '   Loop selected objects
            For Each objId As ObjectId In selObjs
                Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForWrite), Entity)
                Dim txtStr As String = SupExtEntity.GetText(ent, False)
                '   Check for info
                txtStr = txtStr.Trim.ToUpper
                If SupExtStrings.IsValid(txtStr) Then
                    ' Splitting on a single space keeps punctuation attached and turns double
                    ' spaces into empty tokens. "WALL  WALL, WALL" yields "WALL", "", "WALL," and
                    ' "WALL", so WALL counts 2 while "" and "WALL," count 1 each.
                    Dim strList As New List(Of String)(txtStr.Split(CChar(" ")))
                    For Each str As String In strList
                        '   Add string to dictionary if not in already
                        If Not wordDict.ContainsKey(str) Then
                            ' A word's first sighting creates its entry with count 1.
                            wordDict.Add(str, 1)
                        Else    '   Increment count if already there
                            ' Later sightings read the stored count, add one and write it back
                            ' under the same key.
                            Dim intCnt As Integer = wordDict(str)
                            intCnt += 1
                            wordDict(str) = intCnt
                        End If
                    Next
                End If
            Next
            acTrans.Commit()

        End Using

        '   Create new form for grid
        Using theGrid As New System.Windows.Forms.DataGridView

            '   Set properties
            theGrid.AllowUserToAddRows = False
            theGrid.RowHeadersVisible = False
            theGrid.Columns.Add("COL001", "Word")
            theGrid.Columns.Add("COL002", "Count")
            ' SortedDictionary enumerates in key order, so the grid lists the words alphabetically
            ' with their counts.
            For Each kvp As KeyValuePair(Of String, Integer) In wordDict
                theGrid.Rows.Add(kvp.Key, kvp.Value)
            Next

            '   Display grid and prompt for output
            SupExtDataGrid.PromptOutput(theGrid)

        End Using

        ' The grid is disposed when its Using block ends, after PromptOutput has handled it.
        Return

    End Sub

    '-------------------------------- AnnCntWrd --------------------------------

    '   Create subroutine to count words
    Public Sub CountWords()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Select Objects of interest
        Dim selObjs As List(Of ObjectId) = SelectAnnotation()
        ' An empty or cancelled selection ends the command without a report.
        If selObjs.Count <= 0 Then Exit Sub

        '   Create string list to add new words to
        Dim wordList As New List(Of String)

        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            '   Check for unique words
            For Each objId As ObjectId In selObjs
                Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForWrite), Entity)

                Dim txtStr As String = SupExtEntity.GetText(ent, False)
                ' Same normalisation as CountOccurances: ends trimmed and upper-cased, so case
                ' differences do not add words.
                txtStr = txtStr.Trim.ToUpper
                If SupExtStrings.IsValid(txtStr) Then
                    ' Tokens come from single-space splits, so punctuation stays part of a word
                    ' and runs of spaces yield empty tokens.
                    Dim strList As New List(Of String)(txtStr.Split(CChar(" ")))
                    For Each str As String In strList
                        ' The total reported below is wordList.Count, so it reflects whatever
                        ' CheckAdd keeps in the list rather than the raw number of tokens.
                        SupExtStrings.CheckAdd(wordList, str)
                    Next
                End If
            Next
            ' The transaction only reads; no entity is modified.
            acTrans.Commit()

        End Using

        '   Give report
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of " & CStr(wordList.Count) & " words", True)

    End Sub

    '-------------------------------- AnnCpyCln --------------------------------

    '   Purpose:    Copy Annotation Object Text
    '   Tool(s):    AnnCpyCln

    '   Copy Annotation Contents to Clipboard (using cln structure)
    Public Sub CopyClip()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Create clipboard string
        Dim clipStr As String = ""
        ' Loop flag: stays True while picks succeed and is cleared by the first non-OK result.
        Dim getAnnotation As Boolean = True
        ' Every picked object is recorded so its highlight can be removed once picking ends;
        ' picking the same object twice records it, and appends its text, twice.
        Dim objIds As New List(Of ObjectId)

        '   Select Objects of interest
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Pick annotation objects in order desired ...")
        ' One transaction stays open across all the picks so each entity can be read as soon as it
        ' is chosen. It is never committed; disposing it aborts it, and every open inside it is
        ' ForRead.
        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim pEntOpts As New PromptEntityOptions(vbCrLf & "DS> Select Annotation Object:")
            pEntOpts.SetRejectMessage(vbCrLf & "Select only supported annotation objects !!!")
            ' In AddAllowedClass the second argument asks for an exact class match; the other
            ' types pass True and must match exactly.
            pEntOpts.AddAllowedClass(GetType(BlockReference), True)
            ' Dimension passes False, so every class derived from Dimension, such as rotated or
            ' aligned dimensions, is accepted.
            pEntOpts.AddAllowedClass(GetType(Dimension), False)
            pEntOpts.AddAllowedClass(GetType(MText), True)
            pEntOpts.AddAllowedClass(GetType(DBText), True)
            pEntOpts.AddAllowedClass(GetType(MLeader), True)
            ' Locked layers are allowed because the objects are only read.
            pEntOpts.AllowObjectOnLockedLayer = True
            pEntOpts.AllowNone = False
            Do While getAnnotation
                ' Picks are appended in the order made, which sets the line order on the
                ' clipboard.
                Dim pEntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pEntOpts)
                If pEntRes.Status = PromptStatus.OK Then
                    Dim ent As Entity = CType(acTrans.GetObject(pEntRes.ObjectId, OpenMode.ForRead), Entity)
                    If TypeOf ent Is BlockReference Then
                        Dim ins As BlockReference = CType(ent, BlockReference)
                        ' Each attribute of a block becomes its own line, in attribute collection
                        ' order; a block without attributes adds nothing.
                        For Each attId As ObjectId In ins.AttributeCollection
                            Dim atr As AttributeReference = CType(attId.GetObject(OpenMode.ForRead), AttributeReference)
                            clipStr &= atr.TextString & vbCrLf
                        Next
                    ElseIf TypeOf ent Is Dimension Then
                        Dim dim1 As Dimension = CType(ent, Dimension)
                        ' DimensionText is the dimension's text override, not the measured value,
                        ' so a dimension without an override adds an empty line.
                        clipStr &= dim1.DimensionText & vbCrLf
                    ElseIf TypeOf ent Is MText Then
                        Dim mtxt As MText = CType(ent, MText)
                        ' MText.Text returns the plain text without inline format codes, unlike
                        ' Contents.
                        clipStr &= mtxt.Text & vbCrLf
                    ElseIf TypeOf ent Is DBText Then
                        Dim text As DBText = CType(ent, DBText)
                        clipStr &= text.TextString & vbCrLf
                    ElseIf TypeOf ent Is MLeader Then
                        Dim ldr As MLeader = CType(ent, MLeader)
                        clipStr &= ldr.MText.Text & vbCrLf
                    End If
                    ' Recorded only for successful picks, so the clean-up loop never opens an id
                    ' that was not picked.
                    objIds.Add(pEntRes.ObjectId)
                    ent.Highlight()
                Else
                    ' Any non-OK result, such as Esc, ends picking; the collected text is then
                    ' copied and the highlights cleared.
                    getAnnotation = False
                End If
            Loop
            '   Copy string annotation to clipboard
            If SupExtStrings.IsValid(clipStr) Then
                ' The clipboard is set only if some text was collected, so a run with no picks
                ' leaves it unchanged.
                My.Computer.Clipboard.SetText(clipStr)
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Annotation copied to windows clipboard, ready to paste.")
            End If
            '   Unhighlight
            For Each objId As ObjectId In objIds
                ' Objects are opened again just to remove the highlight added during picking.
                Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForRead), Entity)
                ent.Unhighlight()
            Next
        End Using

    End Sub

    '-------------------------------- AnnEdtFil --------------------------------

    '   Purpose:    Edit Annotation Object Text
    '   Tool(s):    AnnEdtFil

    '   Select Annotation
    '   Edit Contents in Dialog
    '   Modify Object Contents

    Public Sub EditContents()

        '   Select annotation object
        Dim entOpt As New PromptEntityOptions(vbLf & "DS> Pick Annotation to Edit:")
        Dim selFil As New List(Of TypedValue)
        selFil.Add(New TypedValue(CInt(DxfCode.Start), "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE"))
        ' The prompt carries no class restriction, so any entity can be picked; what follows
        ' depends on how SupExtEntity.GetText and SetText handle that type.
        Dim selObj As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(entOpt)
        If selObj.Status <> PromptStatus.OK Then Exit Sub

        '   Obtain contents
        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' Opened ForWrite through the top transaction so SetText can change it before Commit.
            Dim ent As Entity = CType(selObj.ObjectId.GetObject(OpenMode.ForWrite), Entity)

            '   Get the contents
            Dim allTxt As String = SupExtEntity.GetText(ent, True).Replace("\P", vbCrLf)

            '   Edit contents
            Dim dlg As New GenTextEdit
            ' MText paragraph codes \P were turned into CrLf so the dialog shows real lines; the
            ' reverse happens after editing. "A\PB" appears as two lines "A" and "B" and is stored
            ' back as "A\PB".
            dlg.TxtBox.Text = allTxt
            ' The modal dialog blocks until closed; the text box is then read directly.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlg)

            '   Update contents
            If SupExtStrings.IsValid(dlg.TxtBox.Text) Then
                ' An empty box leaves the object as it was; otherwise every CrLf goes back to \P
                ' before the text is written.
                allTxt = dlg.TxtBox.Text.Replace(vbCrLf, "\P")
                SupExtEntity.SetText(ent, allTxt)
            End If

            ' The edit is committed in the same transaction that opened the entity.
            acTrans.Commit()

        End Using

    End Sub

    '-------------------------------- AnnFndMrk --------------------------------

    '   Purpose:    Find Annotation Object Location Via Line
    '   Tool(s):    AnnFndMrk

    '   Find Text Based on Object Properites

    Public Sub FindWithLine()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Select objects
        Dim thePts As New GenTypeDef.PointXYZ(0, 0, 0)
        ' strFnd and thePts are passed to the AcdApp prompts below, whose Boolean results gate the
        ' whole search.
        Dim strFnd As String = ""

        ' The selection comes back as Int64 handle values rather than ObjectIds; each is turned
        ' back into an ObjectId with db.GetObjectId inside the loop.
        Dim objIds As List(Of Int64) = AcdApp.PmtGetSelection("DS> Select Annotation Objects ...",
                                                              {CShort(DxfCode.Start)}, {"DIMENSION,INSERT,MULTILEADER,MTEXT,TEXT"})
        '   Loop dimensions
        If objIds.Count > 0 Then

            '   Check for search string
            If AcdApp.PmtGetString("DS> Find String: ", "", strFnd) _
            AndAlso AcdApp.PmtGetPoint("DS> Base Point: ", New GenTypeDef.PointXYZ(0, 0, 0), thePts, False, False) Then

                '   Set prompt to monitor progress
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", objIds.Count)

                '   Start a transaction
                Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
                ' The new lines go into db.CurrentSpaceId, the current model or paper space,
                ' opened once for write before the loop.
                Dim db As Database = doc.Database
                Using acTrans As Transaction = db.TransactionManager.StartTransaction

                    '   Open BlockTable for write
                    Dim blkTblRec As BlockTableRecord = CType(acTrans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    '   Loop through entities
                    For Each objHnd As Int64 In objIds

                        '   Reset location
                        Dim ptTmp As New Point3d(0, 0, 0)

                        '   Get string to search
                        Dim strSrc As New List(Of String)

                        '   Open object
                        Dim objId As ObjectId = db.GetObjectId(False, New Handle(objHnd), 0)
                        ' Opened ForRead; only new Line entities are written, never the annotation
                        ' itself.
                        Dim ent As Entity = acTrans.GetObject(objId, OpenMode.ForRead)

                        ' For a block reference every attribute string is searched, and the line
                        ' runs to the block's insertion point rather than to the matching
                        ' attribute.
                        If TypeOf ent Is BlockReference Then

                            '   Check each attribute
                            Dim ins As BlockReference = CType(ent, BlockReference)
                            For Each attId As ObjectId In ins.AttributeCollection
                                Dim atr As AttributeReference = CType(attId.GetObject(OpenMode.ForRead), AttributeReference)
                                strSrc.Add(atr.TextString)
                            Next

                            '   Get block reference location
                            ptTmp = ins.Position

                        ElseIf TypeOf ent Is Dimension Then
                            Dim dim1 As Dimension = CType(ent, Dimension)
                            strSrc.Add(dim1.DimensionText)
                            ptTmp = dim1.TextPosition

                        ElseIf TypeOf ent Is MText Then
                            Dim mTxt As MText = CType(ent, MText)
                            strSrc.Add(mTxt.Text)
                            ptTmp = mTxt.Location

                        ElseIf TypeOf ent Is DBText Then
                            Dim txt As DBText = CType(ent, DBText)
                            strSrc.Add(txt.TextString)
                            ptTmp = txt.Position

                        Else
                            ' After the four checks above, the selection filter leaves only
                            ' MULTILEADER entities; their MText property is read late-bound with
                            ' CallByName and its location used as the target.
                            Dim mText As MText = CType(CallByName(ent, "MText", CallType.Get), MText)
                            strSrc.Add(mText.Text)
                            ptTmp = mText.Location
                        End If

                        Dim doAdd As Boolean = False
                        ' Matching is case-sensitive: searching "abc" will not find "ABC". The
                        ' first matching string of an object is enough to draw its line.
                        For Each strTmp As String In strSrc
                            ' strFnd is matched as literal text, not as a regular expression. An
                            ' empty string matches every object, so a line is drawn to each one.
                            If System.Text.RegularExpressions.Regex.IsMatch(strTmp, System.Text.RegularExpressions.Regex.Escape(strFnd)) Then
                                doAdd = True
                                Exit For
                            End If
                        Next

                        '   Add line
                        If doAdd Then
                            ' Each line runs from the chosen base point to the location found for
                            ' the matching object, one line per match.
                            Dim pt1 As New Point3d(thePts.X, thePts.Y, thePts.Z)
                            Dim pt2 As New Point3d(ptTmp.X, ptTmp.Y, ptTmp.Z)
                            Dim objLin As New Line(pt1, pt2)
                            ' SetDatabaseDefaults gives the line the database's current layer,
                            ' color, linetype and similar settings.
                            objLin.SetDatabaseDefaults(db)
                            blkTblRec.AppendEntity(objLin)
                            acTrans.AddNewlyCreatedDBObject(objLin, True)
                        End If

                        '   Bump the Progress
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                    Next

                    ' All new lines are committed at once after every object has been checked.
                    acTrans.Commit()

                End Using

                '   Reset Progress
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            End If

        End If

    End Sub

    '-------------------------------- AnnHndleTrns --------------------------------

    '   Purpose:    Copy Annotation Object Handles and Text
    '   Tool(s):    AnnHndleTrns

    Public Sub HandleCopy()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Define handle collection
        Dim objIds As New ObjectIdCollection

        '   Check type of selection
        If AcdApp.PmtGetKeyWord("DS> Selection Method ", "All Normal", "Normal", False) = "All" Then

            '   Define text type objects
            Dim txtTyp As New List(Of String)(New String() {"BlockReference",
                                                            "DBText",
                                                            "MLeader",
                                                            "MText",
                                                            "Table"})

            '   Get text type objects in drawing
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            ' The "All" branch collects from the active document's database without any selection
            ' prompt.
            Dim db As Database = doc.Database
            ' Only read here; the ids found are read again in the copy transaction below.
            Using acTrans As Transaction = db.TransactionManager.StartTransaction

                ' Open the Block table record for read
                Dim blkTbl As BlockTable = CType(acTrans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

                ' Loop through the block table
                For Each btrId As ObjectId In blkTbl
                    ' The block table holds model space, paper space layouts and block
                    ' definitions, so "All" also collects objects inside block definitions, except
                    ' records whose names start with "*D".
                    Dim blkTblRec As BlockTableRecord = CType(acTrans.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)

                    ' Avoid dynamic block elements
                    If Not blkTblRec.Name.StartsWith("*D") Then

                        ' Open block contents
                        For Each objId As ObjectId In blkTblRec

                            Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForRead), Entity)

                            ' Matching the upper-cased class name against "DIMENSION" catches
                            ' every dimension class (rotated, aligned, radial and the rest)
                            ' without listing them.
                            If ent.GetType.Name.ToUpper.Contains("DIMENSION") Then
                                objIds.Add(objId)
                            ElseIf txtTyp.Contains(ent.GetType.Name) Then
                                ' The other kinds must match one of the txtTyp class names
                                ' exactly.
                                objIds.Add(objId)
                            End If

                        Next
                    End If

                Next

            End Using

        Else

            ' The picked set is limited to the same kinds the "All" scan gathers: tables,
            ' dimensions, inserts, MText, text and multileaders.
            Dim pickFil() As TypedValue = {New TypedValue(DxfCode.Start, "ACAD_TABLE,DIMENSION,INSERT,MTEXT,TEXT,MULTILEADER")}
            Dim selFil As New SelectionFilter(pickFil)
            Dim pickSet As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selFil)
            ' Cancelling the selection ends the command before the clipboard is touched.
            If pickSet.Status <> PromptStatus.OK Then Exit Sub

            '   Get object selection
            objIds = New ObjectIdCollection(pickSet.Value.GetObjectIds)
        End If

        '   Check for good selection set
        If objIds.Count > 0 Then

            '   Define temporary string list
            Dim newStr As New List(Of String)

            '   Copy to clipboard
            Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                ' Every object adds a pair of entries, a "*handle*" marker and its text, except
                ' blocks whose attributes are blank and dimensions that IsValid rejects or whose
                ' text holds "<>".
                For Each objId As ObjectId In objIds

                    ' The third argument False means erased objects are not opened.
                    Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForRead, False), Entity)

                    '   Check entity type
                    If ent.GetType.Name = "BlockReference" Then

                        ' A block adds no entry of its own; each attribute gets its own pair,
                        ' keyed by the attribute's handle, so pasting writes the attribute
                        ' directly.
                        Dim blkData As BlockReference = CType(ent, BlockReference)

                        '   Handle attributes
                        If blkData.AttributeCollection.Count > 0 Then
                            Dim oBlk As AttributeCollection = blkData.AttributeCollection
                            For Each objIdTmp As ObjectId In oBlk
                                Dim atr As AttributeReference = CType(objIdTmp.GetObject(OpenMode.ForWrite), AttributeReference)

                                ' Make sure the attribute data is valid
                                If SupExtStrings.IsValid(atr.TextString.Trim) Then
                                    ' The marker is the handle's numeric value wrapped in
                                    ' asterisks, such as "*1234*"; HandlePaste recognises this
                                    ' shape when it rebuilds the dictionary.
                                    newStr.Add("*" & atr.Handle.Value & "*")
                                    newStr.Add(atr.TextString)
                                End If
                            Next
                        End If

                    ElseIf TypeOf ent Is Dimension Then
                        Dim tmpDim As Dimension = CType(ent, Dimension)
                        ' Only the override text is considered; the measured value never reaches
                        ' the clipboard.
                        Dim tmpStr As String = tmpDim.DimensionText
                        If SupExtStrings.IsValid(tmpStr) Then
                            ' An override containing "<>" includes the measured value, so it is
                            ' skipped; only fully replaced dimension text is copied.
                            If Not tmpStr.Contains("<>") Then
                                newStr.Add("*" & tmpDim.Handle.Value & "*")
                                newStr.Add(tmpDim.DimensionText)
                            End If
                        End If

                    ElseIf TypeOf ent Is MText Then
                        Dim mText As MText = CType(ent, MText)
                        ' Text gives the plain string without format codes; HandlePaste writes it
                        ' back to Contents with CrLf turned into \P.
                        newStr.Add("*" & mText.Handle.Value & "*")
                        newStr.Add(mText.Text)

                    ElseIf TypeOf ent Is Table Then
                        Dim tab As Table = CType(ent, Table)
                        Dim allTxt As String = ""
                        ' The table is flattened row by row: cells joined with " | ", rows joined
                        ' by CrLf. A 2×2 table holding A, B / C, D becomes "A | B" CrLf "C | D",
                        ' which HandlePaste splits back into cells.
                        Dim intRow As Integer = tab.Rows.Count
                        Dim intClm As Integer = tab.Columns.Count
                        For lngR As Long = 0 To (intRow - 1)
                            Dim newTxt As String = ""
                            For lngC As Long = 0 To (intClm - 1)
                                ' The separator is written before every cell except the first, so
                                ' a row never starts or ends with " | ".
                                If lngC > 0 AndAlso lngC < intClm Then newTxt &= " | "
                                newTxt &= tab.Cells(CInt(lngR), CInt(lngC)).GetTextString(FormatOption.FormatOptionNone)
                            Next
                            ' CrLf is placed before every row except the first, so no blank line
                            ' trails the table text.
                            allTxt &= IIf(lngR > 0, vbCrLf, "") & newTxt
                        Next
                        newStr.Add("*" & tab.Handle.Value & "*")
                        newStr.Add(allTxt)

                    ElseIf TypeOf ent Is DBText Then
                        Dim text As DBText = CType(ent, DBText)
                        newStr.Add("*" & text.Handle.Value & "*")
                        newStr.Add(text.TextString)

                    Else
                        ' Any remaining kind, in practice a multileader, is read late-bound
                        ' through its MText property but keyed by the leader's own handle.
                        Dim mText As MText = CType(CallByName(ent, "MText", CallType.Get), MText)
                        newStr.Add("*" & ent.Handle.Value & "*")
                        newStr.Add(mText.Text)
                    End If

                Next
                acTrans.Commit()

            End Using

            '   Clear clipboard
            My.Computer.Clipboard.Clear()

            ' The message below divides newStr.Count by two because every copied object adds
            ' exactly two entries.
            If newStr.Count > 0 Then
                ' The capacity is only an initial buffer size; the builder grows as needed.
                Dim clpStr As New Text.StringBuilder(10000)
                '   Compile clipBoard contents
                For Each str As String In newStr
                    ' AppendLine ends each entry with Environment.NewLine, CrLf on Windows, which
                    ' HandlePaste splits apart by removing LF and splitting on CR.
                    clpStr.AppendLine(str)
                Next
                ' The clipboard has already been cleared, so when no entry was collected it is
                ' left empty.
                Dim clpTxt As String = clpStr.ToString
                '   Copy string annotation to clipboard
                My.Computer.Clipboard.SetText(clpTxt)
            End If

            '   Provide message
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> (" & (newStr.Count \ 2).ToString & ") Annotation Objects Copied to Clipboard", True)

        End If

    End Sub

    '-------------------------------- AnnHndlePst --------------------------------

    '   Purpose:    Paste Annotation Object Text
    '   Tool(s):    AnnHndlePst

    '   Retrieve Values From Clipboard
    '   Assign Text to Entites via Handle

    Public Sub HandlePaste()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Check for text
        If My.Computer.Clipboard.ContainsText Then

            '   Get text
            Dim strPls As String = My.Computer.Clipboard.GetText.Replace(vbLf, "")
            ' LF characters are removed and the text split on CR, so both CrLf and bare CR end a
            ' line. "*12*" CrLf "A" CrLf yields "*12*", "A" and a final "".
            Dim strLst As New List(Of String)(strPls.Split(CChar(vbCr)))

            '   Build a string array for each entity
            Dim intCnt As Integer = 0
            ' Holds the text lines gathered for the handle most recently read.
            Dim allTxt As String = ""
            ' Maps each handle value to the text pasted into that object.
            Dim hndDct As New Dictionary(Of Integer, String)

            '   Count added
            For Each str As String In strLst
                ' A line that starts and ends with "*" is read as a handle marker and starts a new
                ' entry. A text line of that shape is read as a marker only if it holds an Integer.
                Dim hndVal As Integer
                If str.StartsWith("*") AndAlso str.EndsWith("*") AndAlso str.Length > 1 AndAlso Integer.TryParse(str.Substring(1, str.Length - 2), hndVal) Then
                    ' A new marker closes the previous entry, but only when a handle has been seen
                    ' and some text was gathered.
                    If intCnt > 0 AndAlso SupExtStrings.IsValid(allTxt) Then
                        hndDct.Add(intCnt, allTxt)
                        allTxt = ""
                    End If
                    ' The marker value was parsed as an Integer above.
                    intCnt = hndVal
                Else
                    ' Lines are joined with CrLf, the separator put in only once allTxt holds
                    ' text: "A" then "B" gives "A" CrLf "B".
                    allTxt &= IIf(SupExtStrings.IsValid(allTxt), vbCrLf, "") & str
                End If
            Next
            ' The last entry is stored after the loop, since no later marker closes it.
            If intCnt > 0 Then hndDct.Add(intCnt, allTxt)

            '   Count bad items
            Dim theErrCnt As Integer = 0

            '   Change value of each in dictionary
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using acTrans As Transaction = db.TransactionManager.StartTransaction
                ' Each entry is written independently inside its own Try, so one bad handle does
                ' not stop the others.
                For Each kvp As KeyValuePair(Of Integer, String) In hndDct
                    ' The Integer key is widened back to Int64 to build the AutoCAD Handle.
                    Dim lngHnd As Int64 = kvp.Key
                    Dim strTmp As String = kvp.Value
                    Try
                        ' An unknown handle, or an erased object at the GetObject below, raises an
                        ' AutoCAD runtime exception that is counted as one error; exceptions of
                        ' other types are not caught here.
                        Dim objId As ObjectId = db.GetObjectId(False, New Handle(lngHnd), 0)
                        Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForWrite, False), Entity)
                        ' The checks run from the most specific kinds to the generic late-bound
                        ' case; attribute handles written by HandleCopy land in the first branch.
                        If TypeOf ent Is AttributeReference Then
                            Dim atr As AttributeReference = CType(ent, AttributeReference)
                            atr.TextString = strTmp
                        ElseIf TypeOf ent Is Dimension Then
                            Dim dim1 As Dimension = CType(ent, Dimension)
                            dim1.DimensionText = strTmp
                        ElseIf TypeOf ent Is MText Then
                            Dim mTxt As MText = CType(ent, MText)
                            ' CrLf becomes the MText paragraph code \P, the reverse of reading
                            ' MText.Text at copy time.
                            mTxt.Contents = strTmp.Replace(vbCrLf, "\P")
                        ElseIf TypeOf ent Is Table Then
                            Dim newTab As Table = CType(ent, Table)
                            Dim intRow As Integer = newTab.Rows.Count
                            Dim intClm As Integer = newTab.Columns.Count
                            ' Rows are rebuilt by splitting on CR, and the row count is taken from
                            ' the target table, not from the text.
                            Dim strAry As New List(Of String)(strTmp.Replace(vbLf, "").Split(CChar(vbCr)))
                            For i As Integer = 0 To intRow - 1
                                ' " | " is narrowed to "|" before splitting, so "A | B" becomes
                                ' "A|B" and then the cells "A" and "B".
                                Dim newRow As String = strAry(i).Replace(" | ", "|")
                                Dim rowAry As New List(Of String)(newRow.Split(CChar("|")))
                                For j As Integer = 0 To intClm - 1
                                    ' Cells are filled left to right using the target table's
                                    ' column count.
                                    newTab.Cells(i, j).TextString = rowAry(j)
                                Next
                            Next
                        ElseIf TypeOf ent Is DBText Then
                            Using text As DBText = CType(ent, DBText)
                                text.TextString = strTmp
                            End Using
                        Else
                            ' Multileaders are written late-bound: the MText is read, changed and
                            ' assigned back, the same get–edit–set pattern AlignSegment uses.
                            Using mText As MText = CType(CallByName(ent, "MText", CallType.Get), MText)
                                mText.Contents = strTmp
                                CallByName(ent, "MText", CallType.Set, mText)
                            End Using
                        End If
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        '   Count number of errors processing entity
                        theErrCnt += 1
                    End Try
                Next
                ' Commit keeps every entry that succeeded even when others raised and were counted
                ' as errors.
                acTrans.Commit()
            End Using

            '   Show result
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> (" & theErrCnt.ToString & ") Errors Occurred During Paste !!!", True)

        Else
            ' Without text on the clipboard nothing is opened or changed.
            MsgBox("Clipboard Does Not Contain Text", MsgBoxStyle.Exclamation, "HandleTrans")
        End If

    End Sub

    '-------------------------------------------------------------------------- AnnIncCpy ------------------------------------------------------------------------------

    '   Purpose:    Increment Copy of Numeric Annotation
    '   Tool(s):    AnnIncCpy

    'Sub-routine to copy with increment
    Public Sub IncrementCopy()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Get globals
        Dim regKey As String = "AnnIncCpy"
        ' Defaults when nothing is stored: empty prefix, empty suffix, increment 1.
        Dim strPre As String = CStr(SupExtRegistry.RegGetValue("ToolPac", regKey, "PreStr", ""))
        Dim strSuf As String = CStr(SupExtRegistry.RegGetValue("ToolPac", regKey, "SufStr", ""))
        Dim intInc As Integer = CInt(SupExtRegistry.RegGetValue("ToolPac", regKey, "IncVal", 1))

        '   Display values
        SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Prefix:[{0}], Suffix:[{1}], Increment:[{2}]", strPre, strSuf, intInc), True)

        '   Get mText object
        Dim mTxtOpt As New PromptEntityOptions(vbCrLf & "DS> Select Numeric Annotation:")
        mTxtOpt.SetRejectMessage(vbCrLf & "Select only Mtext objects !!!")
        ' Only exact MText objects may be picked; text, dimensions and leaders are refused with
        ' the reject message.
        mTxtOpt.AddAllowedClass(GetType(MText), True)
        mTxtOpt.AllowNone = False
        mTxtOpt.Keywords.Add("Prefix")
        mTxtOpt.Keywords.Add("Suffix")
        mTxtOpt.Keywords.Add("Increment")
        Dim mTxtRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(mTxtOpt)
        ' A keyword only updates and stores one value; the command then ends without asking for an
        ' object, so the new value takes effect on the next run.
        If mTxtRes.Status = PromptStatus.Keyword Then
            Select Case mTxtRes.StringResult
                Case "Prefix"
                    Dim strOpt As New PromptStringOptions(vbCrLf & "DS> Prefix (Enter for none):")
                    Dim strRes As PromptResult = SupExtEditor.ActEdt.GetString(strOpt)
                    If strRes.Status = PromptStatus.OK Then
                        strPre = strRes.StringResult
                        SupExtRegistry.RegPutValue("ToolPac", regKey, "PreStr", strPre)
                    End If
                Case "Suffix"
                    Dim strOpt As New PromptStringOptions(vbCrLf & "DS> Suffix (Enter for none):")
                    Dim strRes As PromptResult = SupExtEditor.ActEdt.GetString(strOpt)
                    If strRes.Status = PromptStatus.OK Then
                        strSuf = strRes.StringResult
                        SupExtRegistry.RegPutValue("ToolPac", regKey, "SufStr", strSuf)
                    End If
                Case "Increment"
                    Dim intOpt As New PromptIntegerOptions(vbCrLf & "DS> Increment:")
                    intOpt.DefaultValue = intInc
                    Dim intRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(intOpt)
                    If intRes.Status = PromptStatus.OK Then
                        intInc = intRes.Value
                        SupExtRegistry.RegPutValue("ToolPac", regKey, "IncVal", intInc)
                    End If
            End Select
        ElseIf mTxtRes.Status = PromptStatus.OK Then

            '   Loop increment
            Dim intCnt As Integer = intInc
            ' bYes ends the placement loop when a drag is cancelled or the source text is not
            ' numeric.
            Dim bYes As Boolean = False
            ' Each pass places one copy, and the offset grows with every successful drag: with an
            ' increment of 5 the copies receive offsets 5, 10, 15 and so on.
            While Not bYes

                '   Create modified object
                Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                    '   Open object
                    Dim mTxtIn As MText = CType(mTxtRes.ObjectId.GetObject(OpenMode.ForRead), MText)

                    '   Check text
                    If IsNumeric(mTxtIn.Text) Then

                        '   Create replacement text
                        Dim mTxtOut As MText = CType(mTxtIn.Clone, MText)
                        ' The source text is read again on each pass and combined with the running
                        ' offset intCnt through SupExtInteger.Add, so each copy is numbered from
                        ' the original, not from the previous copy.
                        Dim ackCntStr As String = strPre &
                                                  SupExtInteger.Add(SupExtStrings.ToInteger(mTxtIn.Text), intCnt).ToString &
                                                  strSuf

                        ' Replacing the plain text inside Contents keeps the surrounding format
                        ' codes. With Contents "{\fArial;12}", Text "12" and prefix "A-", the copy
                        ' might read "{\fArial;A-13}".
                        mTxtOut.Contents = mTxtIn.Contents.Replace(mTxtIn.Text, ackCntStr)

                        '   Append clone to model space
                        SupExtEditor.ActSpc.AppendEntity(mTxtOut)
                        ' The clone is added to the current space and registered with the
                        ' transaction before it can be selected and dragged.
                        acTrans.AddNewlyCreatedDBObject(mTxtOut, True)

                        '   Select new annotation
                        Dim ss1 As SelectionSet = SelectionSet.FromObjectIds(SupExtObjectId.ToArray(mTxtOut.ObjectId))

                        '   Drag new mText to position and either increment or delete if canceled
                        If SupExtEditor.DragMove(SupExtEditor.ActEdt, ss1, mTxtRes.PickedPoint) Then
                            ' The offset grows only after a successful placement, so the next copy
                            ' receives the next number.
                            intCnt += intInc
                        Else
                            ' A cancelled drag erases the unplaced clone and ends the loop; the
                            ' commit below then stores the erasure.
                            mTxtOut.Erase()
                            bYes = True
                        End If

                    Else
                        ' A non-numeric source ends the loop at once, without making a copy.
                        bYes = True
                    End If

                    ' Each pass commits its own transaction, so copies already placed stay even if
                    ' a later pass is cancelled.
                    acTrans.Commit()

                End Using

            End While

        End If

    End Sub

    '-------------------------------------------------------------------------- AnnNumCnv ------------------------------------------------------------------------------

    '   Purpose:    Create subroutine to convert numeric text between different formatting systems
    '   Tool(s):    AnnNumCnv

    Public Sub NumericConv()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Get objects
        Dim selObjs As List(Of ObjectId) = SelectAnnotation()
        If selObjs.Count <= 0 Then Exit Sub

        '   Define array of formats
        Dim theOptsDct As New Dictionary(Of String, String)
        ' The leading digit of each key is the option number later parsed from the first character
        ' of the chosen key, so the keys must keep that prefix and stay below 10 options.
        theOptsDct.Add("1. Decimal to Fractional", "")
        theOptsDct.Add("2. Decimal Inches to Architectural", "")
        theOptsDct.Add("3. Decimal Feet to Architectural", "")
        theOptsDct.Add("4. Fractional to Decimal", "")
        theOptsDct.Add("5. Architectural to Decimal Inches", "")
        theOptsDct.Add("6. Architectural to Decimal Feet", "")

        '   Prompt for selection
        Dim theOption As String = GenSelectMod.SelectItem("Conversion Option", theOptsDct, False)
        ' Nothing is converted if the chooser returns no valid option.
        If Not SupExtStrings.IsValid(theOption) Then Exit Sub

        '   Get current precision
        Dim intPrec As Integer = CInt(Core.Application.GetSystemVariable("LUPREC"))

        '   Loop through objects
        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each objId As ObjectId In selObjs
                Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForWrite), Entity)
                Dim objTxt As String = SupExtEntity.GetText(ent, True)
                ' Text is split on single spaces. Tokens that IsNumeric accepts are converted, and
                ' for options 4 to 6 also fractions and feet-inches words such as 3/4, 1-1/2 or
                ' 5'-6"; the rest are rejoined unchanged.
                Dim txtAry As New List(Of String)(objTxt.Split(CChar(" ")))

                '   Modify values of selected objects
                For i As Integer = 0 To txtAry.Count - 1
                    Dim theValue As String = txtAry(i)
                    ' The pattern requires a digit at the start (optionally after a minus), then
                    ' allows a feet part like 5' with an optional dash, a whole or decimal number,
                    ' a fraction like -1/2, and a trailing inch mark. "5'-6"" matches as 5' then
                    ' -6", and "1-1/2" as 1 then -1/2.
                    If IsNumeric(theValue) OrElse (SupExtStrings.ToInteger(theOption.Substring(0, 1)) > 3 AndAlso System.Text.RegularExpressions.Regex.IsMatch(theValue, "^(?=-?\d)-?(\d+'-?)?(\d+(\.\d+)?)?(-?\d+/\d+)?""?$")) Then
                        Dim newText As String = theValue
                        Select Case SupExtStrings.ToInteger(theOption.Substring(0, 1))
                            Case 1      ' Decimal to Fractional
                                ' Each case parses the token in the source unit format and prints
                                ' it in the target format at the precision read from LUPREC.
                                newText = Autodesk.AutoCAD.Runtime.Converter.DistanceToString(
                                          Autodesk.AutoCAD.Runtime.Converter.StringToDistance(theValue, Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal),
                                          Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Fractional, intPrec)
                            Case 2      ' Decimal Inches to Architectural
                                newText = Autodesk.AutoCAD.Runtime.Converter.DistanceToString(
                                          Autodesk.AutoCAD.Runtime.Converter.StringToDistance(theValue, Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal),
                                          Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Architectural, intPrec)
                            Case 3      ' Decimal Feet to Architectural
                                ' Decimal feet are multiplied by 12 because the architectural
                                ' format works in inches: "2.5" becomes 30 inches, shown as 2'-6".
                                newText = Autodesk.AutoCAD.Runtime.Converter.DistanceToString(
                                          Autodesk.AutoCAD.Runtime.Converter.StringToDistance(theValue, Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal) * 12,
                                          Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Architectural, intPrec)
                            Case 4      ' Fractional to Decimal
                                ' Fractional input such as "3/4" parses to 0.75 and is printed as
                                ' a decimal number.
                                newText = Autodesk.AutoCAD.Runtime.Converter.DistanceToString(
                                          Autodesk.AutoCAD.Runtime.Converter.StringToDistance(theValue, Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Fractional),
                                          Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal, intPrec)
                            Case 5      ' Architectural to Decimal Inches
                                newText = Autodesk.AutoCAD.Runtime.Converter.DistanceToString(
                                          Autodesk.AutoCAD.Runtime.Converter.StringToDistance(theValue, Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Architectural),
                                          Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal, intPrec)
                            Case 6      ' Architectural to Decimal Feet
                                ' Dividing by 12 turns inches into feet: "2'-6"" parses to 30
                                ' inches and prints as 2.5.
                                newText = Autodesk.AutoCAD.Runtime.Converter.DistanceToString(
                                          Autodesk.AutoCAD.Runtime.Converter.StringToDistance(theValue, Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Architectural) / 12,
                                          Autodesk.AutoCAD.Runtime.DistanceUnitFormat.Decimal, intPrec)
                        End Select
                        ' The converted token replaces the original in place; the text is rejoined
                        ' with single spaces and written back even when no token changed.
                        txtAry(i) = newText
                    End If
                Next

                '   Write new text to object
                SupExtEntity.SetText(ent, SupExtStrings.Joined(txtAry, " "))

            Next
            ' All conversions commit together.
            acTrans.Commit()
        End Using

    End Sub

    '-------------------------------------------------------------------------- AnnNumDec ------------------------------------------------------------------------------

    '   Purpose:    Create subroutine to alter decimals of numeric text
    '   Tool(s):    AnnNumDec

    Public Sub NumericDec()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Get objects
        Dim selObjs As List(Of ObjectId) = SelectAnnotation()
        If selObjs.Count <= 0 Then Exit Sub

        '   Obtain new precision
        Dim intOpt As New PromptIntegerOptions(vbCrLf & "DS> Number of Decimal Places:")
        ' The default number of decimals comes from the LUPREC system variable.
        intOpt.DefaultValue = CInt(Core.Application.GetSystemVariable("LUPREC"))
        Dim intRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(intOpt)
        If intRes.Status <> PromptStatus.OK Then Exit Sub

        '   Check for decimal requirement
        Dim punOpt As New PromptKeywordOptions(vbCrLf & "DS> Require Decimal Point:")
        punOpt.Keywords.Add("Yes")
        punOpt.Keywords.Add("No")
        punOpt.Keywords.Default = "Yes"
        Dim punRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(punOpt)
        If punRes.Status <> PromptStatus.OK Then Exit Sub
        ' True only when the answer is "Yes".
        Dim bReqDec As Boolean = CBool(IIf(punRes.StringResult = "Yes", True, False))

        '   Start a transaction
        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            '   Loop through entities
            For Each objId As ObjectId In selObjs
                Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForWrite), Entity)
                Dim objTxt As String = SupExtEntity.GetText(ent, True)

                ' Tokens come from single-space splits; each numeric token is reformatted on its
                ' own and the rest are rejoined unchanged.
                Dim txtAry As New List(Of String)(objTxt.Split(CChar(" ")))

                '   Modify values of selected objects
                For i As Integer = 0 To txtAry.Count - 1
                    Dim theValue As String = txtAry(i)
                    If IsNumeric(theValue) Then

                        '   Check for punctuation
                        Dim isNumber As Boolean = True
                        ' With a decimal point required, whole numbers are left alone: at 2 places
                        ' "12.5" becomes "12.50" while "12" stays "12"; answering No turns "12"
                        ' into "12.00" too.
                        If bReqDec And Not theValue.Contains(".") Then
                            isNumber = False
                        End If

                        '   Adjust number
                        If isNumber Then
                            Dim newVal As Double = SupExtStrings.ToDouble(theValue)
                            ' The "N" format rounds to the requested places and inserts the
                            ' current culture's group separators, so 1234.5 at 2 places becomes
                            ' "1,234.50" under an en-US culture.
                            Dim strVal As String = newVal.ToString("N" & intRes.Value)
                            txtAry(i) = strVal
                        End If
                    End If
                Next

                '   Write new text to object
                SupExtEntity.SetText(ent, SupExtStrings.Joined(txtAry, " "))

            Next
            acTrans.Commit()
        End Using

    End Sub

    '-------------------------------------------------------------------------- AnnNumEvl ------------------------------------------------------------------------------

    '   Purpose:    Evaluate numerics of annotation
    '   Tool(s):    AnnNumEvl

    Public Sub NumericEval()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Get objects
        Dim selObjs As List(Of ObjectId) = SelectAnnotation()
        If selObjs.Count <= 0 Then Exit Sub

        '   Create variables
        Dim intCnt As Integer = 0
        Dim dblSum As Double = 0
        ' Min starts at the largest double and Max at the most negative one, so the first number
        ' replaces both. Tokens "3 7 x 5" give Cnt 3, Sum 15, Avg 5, Min 3, Max 7.
        Dim dblMin As Double = Double.MaxValue
        Dim dblMax As Double = Double.MinValue

        '   Sum lengths
        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each objId As ObjectId In selObjs
                Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForWrite), Entity)
                Dim txtStr As String = SupExtEntity.GetText(ent, True)
                Dim txtAry As New List(Of String)(txtStr.Split(CChar(" ")))
                For Each txt As String In txtAry
                    ' Only tokens that IsNumeric accepts count; words and mixed tokens such as
                    ' "5'" are skipped.
                    If IsNumeric(txt) Then
                        Dim num As Double = SupExtStrings.ToDouble(txt)
                        dblMin = Math.Min(dblMin, num)
                        dblMax = Math.Max(dblMax, num)
                        dblSum += num
                        intCnt += 1
                    End If
                Next
            Next
            ' Nothing is modified, so the commit changes no entity.
            acTrans.Commit()
        End Using

        '   Display results
        MsgBox("" &
            "Cnt: " & CStr(intCnt) & vbCrLf &
            "Sum: " & CStr(dblSum) & vbCrLf &
            "Avg: " & CStr(dblSum / intCnt) & vbCrLf &
            "Min: " & CStr(dblMin) & vbCrLf &
            "Max: " & CStr(dblMax), vbExclamation, "Numeric Evaluation")

    End Sub

    '-------------------------------------------------------------------------- AnnNumFac ------------------------------------------------------------------------------

    '   Create subroutine to alter numerica values of text
    Public Sub NumericFactor()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Select Objects of interest
        Dim selObjs As List(Of ObjectId) = SelectAnnotation()
        If selObjs.Count <= 0 Then Exit Sub

        '   Obtain operator to be used
        Dim pKeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Operator:")
        pKeyOpt.Keywords.Add("+")
        pKeyOpt.Keywords.Add("-")
        pKeyOpt.Keywords.Add("*")
        pKeyOpt.Keywords.Add("/")
        ' The last operator is the default, "+" when none is stored.
        pKeyOpt.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "AnnNumFac", "FacOpt", "+"))
        Dim prtRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOpt)
        If prtRes.Status <> PromptStatus.OK Then Exit Sub

        '   Prompt for factor
        Dim dblOpt As New PromptDoubleOptions(vbCrLf & "DS> Value:")
        ' Zero and negative values are refused, so the "/" case never divides by zero; to
        ' subtract, choose "-" with a positive value.
        dblOpt.AllowZero = False
        dblOpt.AllowNegative = False
        ' With AllowNone and UseDefaultValue on, pressing Enter accepts the stored default.
        dblOpt.AllowNone = True
        dblOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "AnnNumFac", "FacVal", 1.0))
        dblOpt.UseDefaultValue = True
        Dim prdRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dblOpt)
        If prdRes.Status <> PromptStatus.OK Then Exit Sub

        '   Prompt for decimal places
        Dim intOpt As New PromptIntegerOptions(vbCrLf & "DS> Decimals:")
        intOpt.DefaultValue = CInt(Core.Application.GetSystemVariable("LUPREC"))
        Dim intRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(intOpt)
        If intRes.Status <> PromptStatus.OK Then Exit Sub

        '   Update registry
        SupExtRegistry.RegPutValue("ToolPac", "AnnNumFac", "FacOpt", prtRes.StringResult)
        ' The operator and value are saved only after all three prompts succeed, so an early
        ' cancel keeps the old defaults.
        SupExtRegistry.RegPutValue("ToolPac", "AnnNumFac", "FacVal", prdRes.Value)

        '   Create modified object
        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            For Each objId As ObjectId In selObjs
                Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForWrite), Entity)
                Dim txtTmp As String = SupExtEntity.GetText(ent, True)

                Dim txtAry As New List(Of String)(txtTmp.Split(CChar(" ")))

                '   Modify values of selected objects
                For i As Integer = 0 To txtAry.Count - 1
                    Dim theValue As String = txtAry(i)
                    If IsNumeric(theValue) Then
                        Dim dblTmp As Double = SupExtStrings.ToDouble(theValue)
                        Dim newVal As Double = dblTmp
                        Select Case prtRes.StringResult
                            Case "+" : newVal = dblTmp + prdRes.Value
                            Case "-" : newVal = dblTmp - prdRes.Value
                            Case "*" : newVal = dblTmp * prdRes.Value
                            ' Division by the positive value: "10" with "/" and 4 gives 2.5,
                            ' printed "2.50" at 2 decimals.
                            Case "/" : newVal = dblTmp / prdRes.Value
                        End Select
                        ' Every numeric token is rounded and formatted with "N", so separators are
                        ' added and the original decimal count is lost.
                        Dim strVal As String = newVal.ToString("N" & intRes.Value)
                        txtAry(i) = strVal
                    End If
                Next

                '   Write new text to object
                SupExtEntity.SetText(ent, SupExtStrings.Joined(txtAry, " "))

            Next
            acTrans.Commit()

        End Using

    End Sub

    '-------------------------------------------------------------------------- AnnPrfSuf ------------------------------------------------------------------------------

    '   Purpose:    Add prefix and/or suffix to annotation
    '   Tool(s):    AnnPrfSuf

    Public Sub PrefixSuffix()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Select objects to edit
        Dim selObjs As List(Of ObjectId) = SelectAnnotation()
        If selObjs.Count <= 0 Then Exit Sub

        '   Get the prefix
        Dim strOpt1 As New PromptStringOptions(vbCrLf & "DS> Prefix (Enter for none):")
        ' AllowSpaces is off by default in PromptStringOptions, so a space ends the entry like
        ' Enter and the prefix cannot contain spaces.
        Dim strRes1 As PromptResult = SupExtEditor.ActEdt.GetString(strOpt1)
        If strRes1.Status <> PromptStatus.OK Then Exit Sub

        '   Get the suffix
        Dim strOpt2 As New PromptStringOptions(vbCrLf & "DS> Suffix (Enter for none):")
        Dim strRes2 As PromptResult = SupExtEditor.ActEdt.GetString(strOpt2)
        If strRes2.Status <> PromptStatus.OK Then Exit Sub

        ' When both strings are empty nothing is opened or written.
        If (strRes1.StringResult.Length + strRes2.StringResult.Length) > 0 Then

            '   Change the contents of the objects
            Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each objId As ObjectId In selObjs
                    Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForWrite), Entity)
                    Dim strTmp As String = SupExtEntity.GetText(ent, True)
                    ' The text is wrapped whole: prefix "A-", text "12" and suffix "B" give
                    ' "A-12B".
                    Dim newStr As String = strRes1.StringResult & strTmp & strRes2.StringResult
                    SupExtEntity.SetText(ent, newStr)
                Next
                acTrans.Commit()
            End Using

        Else
            ' Echoed only when both strings were empty.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Nothing To Do !!!", True)
        End If

    End Sub

    '-------------------------------------------------------------------------- AnnRdAlud ------------------------------------------------------------------------------

    '   Purpose:    Read Annotation Aloud
    '   Tool(s):    AnnRdAlud

    '   Provides text to speech using .Net speech synthesis libraries

    '   Prompt:     Pick Annotation Object to Hear
    '   Get Contents of Object
    '   Pass Text to Speech Synthesis for Vocalization

    Public Sub ReadAloud()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Select annotation to be read
        Dim entOpt As New PromptNestedEntityOptions(vbCrLf & "Select Annotation Object:")
        ' A nested pick lets the user choose an attribute or text inside a block directly, rather
        ' than the block reference.
        Dim entRes As PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(entOpt)

        If entRes.Status = PromptStatus.OK Then

            '   Read contents of entity
            Using acTrans As Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                ' The last argument forces the open on a locked layer, so annotation on locked
                ' layers can be read too.
                Dim sText As String = SupExtEntity.GetText(CType(acTrans.GetObject(entRes.ObjectId, OpenMode.ForRead, False, True), Entity), True)

                '   Use text to speech function
                If sText IsNot Nothing And SupExtStrings.IsValid(sText) Then
                    Dim oSpeech As New System.Speech.Synthesis.SpeechSynthesizer

                    ' Speech starts only when the synthesizer reports Ready; in any other state
                    ' nothing is spoken and no message is shown.
                    Select Case oSpeech.State
                        Case System.Speech.Synthesis.SynthesizerState.Ready
                            oSpeech.Rate = 0
                            oSpeech.Volume = 100
                            ' Rate 0 is the normal speaking speed and Volume 100 the maximum.
                            ' SpeakAsync returns at once, so the command finishes while speech may
                            ' still be playing.
                            oSpeech.SpeakAsync(sText)
                        Case Else
                    End Select
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select object does not appear to be an annotation!", True)
                End If
            End Using
        End If

        '   Process pending events
        SupGenSystem.DoEvents()

    End Sub

    '-------------------------------------------------------------------------- AnnStlDse ------------------------------------------------------------------------------

    '   Purpose:    Disasociate embedded style
    '   Tool(s):    AnnStlDse

    Public Sub StyleDisEmbed()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Selection filter
        Dim sTv As New List(Of TypedValue)
        ' Only dimensions and MText are selectable, since both expose an MText whose Contents may
        ' hold a \f font code.
        sTv.Add(New TypedValue(CInt(DxfCode.Start), "DIMENSION,MTEXT"))

        '   Prompt
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Dimensions or Mtext ...")
        Dim selFil As New SelectionFilter(sTv.ToArray)
        Dim selSet As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selFil)
        If selSet.Status <> PromptStatus.OK Then Exit Sub

        '   Get selected objects and remove embedded styles
        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            '   Get current text styles in drawing
            Dim txtStl As Dictionary(Of String, ObjectId) = SupExtDatabase.StyleDictionary(SupExtDatabase.ActDbs, False)

            '   Get objects in selection
            For Each objId As ObjectId In selSet.Value.GetObjectIds

                ' Opened for read; the MText is upgraded to write only once it is known.
                Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForRead, False), Entity)
                Dim theMtext As MText = Nothing
                ' For a dimension the MText comes from SupExtDimension.Mtext; changes made to it
                ' go through that object.
                If TypeOf ent Is Dimension Then theMtext = SupExtDimension.Mtext(CType(ent, Dimension))
                If TypeOf ent Is MText Then theMtext = CType(ent, MText)

                '   Take ownership of the object
                theMtext.UpgradeOpen()

                '   Get current values
                Dim oldStl As String = SupExtStrings.Extract(theMtext.Contents, "\f", ";")

                '   Check if text properties are different from style 
                If SupExtStrings.IsValid(oldStl) Then

                    ' The \f code holds the font name then pipe-separated flags.
                    ' "Arial|b1|i0|c0|p34" splits into "Arial", "b1", "i0", "c0" and "p34", giving
                    ' font Arial, bold on and italic off.
                    Dim tmpAry As New List(Of String)(oldStl.Split(CChar("|")))
                    Dim newFnt As String = tmpAry(0)
                    ' Bold and italic are on only when the exact flags "b1" and "i1" appear.
                    Dim newBld As Boolean = tmpAry.Contains("b1")
                    Dim newItl As Boolean = tmpAry.Contains("i1")
                    '   Get style name

                    Dim newNam As String = newFnt.Replace(" ", "")
                    ' The style name is the font name without spaces plus "Bold" and/or "Italic":
                    ' "Times New Roman" with b1 and i1 becomes "TimesNewRomanBoldItalic".
                    If newBld Then newNam &= "Bold"
                    If newItl Then newNam &= "Italic"

                    '   Create new style if needed
                    If Not txtStl.ContainsKey(newNam) Then
                        ' A new style is created for a name not yet known, and reused for later
                        ' objects in the same run.
                        Dim stlId As ObjectId = SupExtDatabase.StyleAdd(SupExtDatabase.ActDbs, newNam, newFnt, newBld, newItl)
                        ' Keys are stored upper-cased, and the assignment below also looks them up
                        ' upper-cased.
                        txtStl.Add(newNam.ToUpper, stlId)
                    End If

                    '   Remove embedded formatting from contents
                    theMtext.Contents = SupExtStrings.Remove(theMtext.Contents, "\f", ";", True)
                    ' The style is assigned after the \f codes are stripped, so the style now
                    ' carries the font the inline code used to set.
                    theMtext.TextStyleId = txtStl(newNam.ToUpper)

                End If

            Next
            ' All style changes and new styles commit together.
            acTrans.Commit()

        End Using

    End Sub

    '-------------------------------------------------------------------------- AnnTxtMin ------------------------------------------------------------------------------

    '   Purpose:    Set Minimum Size of Dimension Text
    '   Tool(s):    AnnTxtMin

    Public Sub SetMinSize()

        '   Set default help name
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Selection filter
        Dim sTv As New List(Of TypedValue)
        sTv.Add(New TypedValue(CInt(DxfCode.Start), "DIMENSION,MTEXT"))

        '   Prompt
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Dimensions or Mtext ...")
        Dim selFil As New SelectionFilter(sTv.ToArray)
        Dim selSet As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selFil)
        If selSet.Status <> PromptStatus.OK Then Exit Sub

        '   Get the size multiplier
        Dim dblOpt As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
        ' The scale factor defaults to 1.01 when nothing is stored.
        dblOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "AnnMinSiz", "SclFac", 1.01))
        Dim dblRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dblOpt)
        If dblRes.Status <> PromptStatus.OK Then Exit Sub
        SupExtRegistry.RegPutValue("ToolPac", "AnnMinSiz", "SclFac", dblRes.Value)

        '   Get selected objects and adjust text size
        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            For Each objId As ObjectId In selSet.Value.GetObjectIds

                ' Opened for read, then upgraded to write once the MText has been found.
                Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForRead, False), Entity)
                Dim theMtext As MText = Nothing
                If TypeOf ent Is Dimension Then theMtext = SupExtDimension.Mtext(CType(ent, Dimension))
                If TypeOf ent Is MText Then theMtext = CType(ent, MText)

                '   Take ownership of the object
                theMtext.UpgradeOpen()

                '   Set new values
                theMtext.Width = theMtext.ActualWidth * dblRes.Value
                ' Width and Height are each the measured extent times the factor: a measured width
                ' of 20 with the factor 1.01 becomes 20.2.
                theMtext.Height = theMtext.ActualHeight * dblRes.Value

            Next
            acTrans.Commit()

        End Using

    End Sub

    '-------------------------------------------------------------------------- SelectAnnotation ------------------------------------------------------------------------------

    '   Get list of annotation objects
    Public Function SelectAnnotation() As List(Of ObjectId)

        '   Define list
        Dim objIds As New List(Of ObjectId)

        '   Prepare for selection
        Dim pickFil() As TypedValue = {New TypedValue(CInt(DxfCode.Start), "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE")}
        ' The filter admits attribute definitions, dimensions, inserts, leaders, multileaders,
        ' MText, text and tolerances.
        Dim selFil As New SelectionFilter(pickFil)
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Annotation Objects ...")
        Dim pickSet As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selFil)
        ' On cancel the list comes back empty, and every caller ends on a count of zero.
        If pickSet.Status <> PromptStatus.OK Then Return objIds

        '   Define list of tags in block reference loops
        Dim tagLst As New List(Of String)
        ' Pairs every attribute's tag with its id; the same tag from several blocks gives several
        ' pairs.
        Dim allTag As New List(Of KeyValuePair(Of String, ObjectId))

        '   Add non-blockreferences to list
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using acTrans As Transaction = db.TransactionManager.StartTransaction

            '   Get objects in selection
            For Each objId As ObjectId In pickSet.Value.GetObjectIds
                Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForRead), Entity)
                ' Block references are never returned themselves; only their attributes whose tags
                ' the user picks later are returned.
                If TypeOf ent Is BlockReference Then
                    '   Add block attribute tags
                    Dim blkRef As BlockReference = CType(ent, BlockReference)
                    If blkRef.AttributeCollection.Count > 0 Then
                        Dim attCol As AttributeCollection = blkRef.AttributeCollection
                        For Each tmpId As ObjectId In attCol
                            Dim attRef As AttributeReference = CType(tmpId.GetObject(OpenMode.ForRead), AttributeReference)
                            ' tagLst feeds the tag dialog, with entries added through CheckAdd,
                            ' while allTag keeps every attribute.
                            SupExtStrings.CheckAdd(tagLst, attRef.Tag)
                            allTag.Add(New KeyValuePair(Of String, ObjectId)(attRef.Tag, tmpId))
                        Next
                    End If
                Else
                    ' Every non-block object is returned directly, in selection order.
                    objIds.Add(objId)
                End If
            Next
            acTrans.Commit()
        End Using

        '   Get tags to be edited
        If tagLst.Count > 0 Then
            ' Tags are sorted so the dialog lists them alphabetically.
            tagLst.Sort()
            Dim dctTag As Dictionary(Of String, String) = SupExtStrings.ToDictionary(tagLst, "")
            ' The tag list is offered through GenSelectMod.SelectItem, with True as the third
            ' argument where NumericConv passes False.
            Dim selTag As String = GenSelectMod.SelectItem("Select Tags", dctTag, True)
            If SupExtStrings.IsValid(selTag) Then
                '   Get the objects
                Dim selAry As New List(Of String)(selTag.Split(ChrW(166)))
                ' Every attribute whose tag was chosen is added, across all selected blocks:
                ' choosing "NUM" returns that attribute from each block carrying it.
                For Each kvp As KeyValuePair(Of String, ObjectId) In allTag
                    If selAry.Contains(kvp.Key) Then objIds.Add(kvp.Value)
                Next
            End If
        End If

        '   Return list of annotations
        Return objIds

    End Function

End Module
