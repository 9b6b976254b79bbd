' Provides annotation-editing commands for the active drawing, each run as a public Sub that
' prompts through the editor, opens a transaction on the drawing database, reads or rewrites the
' text of text, mtext, multileader, dimension, attribute or table entities, and then commits.
' Several commands get their input from SelectAnnotation, which returns the picked non-block
' entities plus the attribute references whose tags the user chooses. Option values are read with
' RegGetValue and saved with RegPutValue under "ToolPac" keys, so each command offers its last
' used settings on the next run. HandleCopy and HandlePaste work as a pair: the copy writes a
' "*handle*" marker line and the text for each object to the clipboard, and the paste parses that
' same layout back and writes the text to the entity with that handle.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Speech.Synthesis ' See Project Reference for Setting And Path

Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports IntelliCAD.Runtime
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Public Module AnnCmdUtils

    ''' <summary>
    ''' Rotates and/or moves the selected text, mtext and multileader text to follow a picked
    ''' segment. The pick prompt repeats so that the Align and Move keywords can change the modes
    ''' first. A successful pick applies the changes once and ends the command, and a cancel ends it
    ''' without changes.
    ''' </summary>
    Public Sub AlignSegment()
        SetCommandHelp(ActEdt(), "")

        Dim sModKey As String = "AnnAliSeg"

        '   Build Selection Filter
        Dim oesTypes As New List(Of TypedValue)
        ' A DxfCode.Start value that is a comma list matches any of the named DXF types, so the
        ' selection rejects every other entity.
        oesTypes.Add(New TypedValue(CInt(DxfCode.Start), "MTEXT,MULTILEADER,TEXT"))

        ActEdt().WriteMessage(vbLf + "DS> Select Annotation Objects ...")
        Dim selFilter As New SelectionFilter(oesTypes.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt().GetSelection(selFilter)
        ' A cancelled or empty selection leaves before any stored mode is read or written.
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim endCmd As Boolean = False
        ' "Aligned" and "Unchanged" are the values used when nothing is stored yet under the
        ' "AnnAliSeg" key.
        Dim sAliMod As String = RegGetValue("ToolPac", sModKey, "AliMod", "Aligned")
        Dim sMovMod As String = RegGetValue("ToolPac", sModKey, "MovMod", "Unchanged")
        ' Only an OK pick or a cancel sets endCmd. A keyword or any other status loops back and
        ' echoes the current modes again.
        Do Until endCmd
            EchoString(ActEdt(), "DS> Alignment [" + sAliMod + "], Move [" + sMovMod + "]", True)

            Dim peoBase As New PromptEntityOptions("DS> Pick Alignment Segment:")
            peoBase.Keywords.Add("Align")
            peoBase.Keywords.Add("Move")

            Dim perBase As PromptEntityResult = ActEdt().GetEntity(peoBase)
            ' A typed keyword arrives as Keyword status with its text in StringResult, in place of
            ' a picked entity.
            If perBase.Status = PromptStatus.Keyword Then
                Dim sRes = perBase.StringResult
                If sRes = "Align" Then
                    '   get alignment mode option
                    Dim pkoMod As New PromptKeywordOptions("DS> Alignment:")
                    pkoMod.Keywords.Add("Aligned")
                    pkoMod.Keywords.Add("Unchanged")
                    ' The current mode is the default, so pressing Enter keeps it.
                    pkoMod.Keywords.Default = sAliMod

                    Dim prkComp As PromptResult = ActEdt().GetKeywords(pkoMod)
                    ' A cancelled keyword prompt leaves the mode as it was.
                    If prkComp.Status = PromptStatus.OK Then sAliMod = prkComp.StringResult
                ElseIf sRes = "Move" Then
                    '   get movement mode option
                    Dim pkoMod As New PromptKeywordOptions("DS> Movement:")
                    pkoMod.Keywords.Add("Midpoint")
                    pkoMod.Keywords.Add("Perpendicular")
                    pkoMod.Keywords.Add("Unchanged")
                    pkoMod.Keywords.Default = sMovMod
                    Dim prkComp As PromptResult = ActEdt().GetKeywords(pkoMod)
                    If prkComp.Status = PromptStatus.OK Then sMovMod = prkComp.StringResult

                End If
            ElseIf (perBase.Status = PromptStatus.OK) Then
                ' The snaps chain from the pick: the nearest point on the picked segment, then
                ' that segment's midpoint and endpoint found from the nearest point. The rotation
                ' is measured from the midpoint toward the endpoint.
                Dim pt3dRes As Point3d = ActEdt().Snap("_NEA", perBase.PickedPoint)
                Dim pt3dMid As Point3d = ActEdt().Snap("_MID", pt3dRes)
                Dim pt3dEnd As Point3d = ActEdt().Snap("_END", pt3dRes)

                ' One angle, computed by AngleMath from the midpoint to the endpoint, is applied
                ' as the rotation to every selected entity.
                Dim dAng As Double = AngleMath(pt3dMid, pt3dEnd)
                Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each entId As ObjectId In selRes.Value.GetObjectIds
                        ' Each entity is opened ForWrite inside the transaction so that its
                        ' rotation and position can be changed.
                        Dim ent = CType(entId.GetObject(OpenMode.ForWrite), Entity)
                        If TypeOf (ent) Is MLeader Then
                            '   need to fetch attached mtext for processing
                            Dim mLead As MLeader = CType(ent, MLeader)
                            ' The leader's text is read through its MText property and then
                            ' assigned back below. The leader only receives the new rotation and
                            ' location through that write-back.
                            Dim mText As MText = mLead.MText

                            '   modify mtext aligntment and position as necessary
                            If sAliMod = "Aligned" Then mText.Rotation = dAng

                            If sMovMod = "Midpoint" Then
                                mText.Location = pt3dMid
                            ElseIf sMovMod = "Perpendicular" Then
                                ' The perpendicular position is computed again for each entity
                                ' with a "_PER" snap from the nearest point.
                                mText.Location = ActEdt().Snap("_PER", pt3dRes)
                            End If

                            '   write back new values to mleader
                            mLead.MText = mText

                        ElseIf TypeOf (ent) Is MText Then
                            Dim mText As MText = CType(ent, MText)

                            '   modify mtext aligntment and position as necessary
                            If sAliMod = "Aligned" Then mText.Rotation = dAng

                            If sMovMod = "Midpoint" Then
                                mText.Location = pt3dMid
                            ElseIf sMovMod = "Perpendicular" Then
                                mText.Location = ActEdt().Snap("_PER", pt3dRes)
                            End If

                        ElseIf TypeOf (ent) Is DBText Then
                            Dim dbText As DBText = CType(ent, DBText)

                            '   modify text aligntment and position as necessary
                            If sAliMod = "Aligned" Then dbText.Rotation = dAng

                            If sMovMod = "Midpoint" Then
                                dbText.Position = pt3dMid
                            ElseIf sMovMod = "Perpendicular" Then
                                dbText.Position = ActEdt().Snap("_PER", pt3dRes)
                            End If

                        End If
                    Next

                    '   Commit changes and dispose of the transaction
                    trans.Commit()
                End Using
                ' One successful pick is the whole job; the loop ends after the commit.
                endCmd = True
            ElseIf perBase.Status = PromptStatus.Cancel Then
                ' A cancel ends the loop without touching the drawing, but the modes are still
                ' saved below.
                endCmd = True
            End If
        Loop

        ' Both modes are saved after the loop, so keyword changes made before a cancel still
        ' become the next defaults.
        RegPutValue("ToolPac", sModKey, "AliMod", sAliMod)
        RegPutValue("ToolPac", sModKey, "MovMod", sMovMod)
    End Sub

    ''' <summary>
    ''' Converts the selected annotation text to upper, lower, sentence or title case. The last used
    ''' choice is the default.
    ''' </summary>
    Public Sub CaseChange()
        SetCommandHelp(ActEdt(), "")

        Dim lId As List(Of ObjectId)
        lId = SelectAnnotation()

        ' SelectAnnotation returns an empty list on cancel, so this test covers both a cancel and
        ' an empty selection.
        If lId.Count < 1 Then Exit Sub

        Dim pkoCas As New PromptKeywordOptions(vbCrLf + "DS> Change to:")
        pkoCas.Keywords.Add("Upper")
        pkoCas.Keywords.Add("Lower")
        pkoCas.Keywords.Add("Sentence")
        pkoCas.Keywords.Add("Title")
        pkoCas.Keywords.Default = RegGetValue("ToolPac", "AnnChgCas", "StrCas", "Upper")

        Dim prkMode As PromptResult = ActEdt().GetKeywords(pkoCas)
        If prkMode.Status <> PromptStatus.OK Then Exit Sub

        ' The choice is saved before any entity is changed, so it is kept even if the conversion
        ' below fails.
        RegPutValue("ToolPac", "AnnChgCas", "StrCas", prkMode.StringResult)
        ' The keyword is turned once into a mode number, and ToCase uses that number for every
        ' entity.
        Dim vModId As Integer = SupExtStrings.CaseString(prkMode.StringResult)

        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each objId As ObjectId In lId
                ' TryCast gives Nothing for an object that is not an Entity instead of throwing.
                Dim ent As Entity = TryCast(trans.GetObject(objId, OpenMode.ForWrite), Entity)
                Dim sText As String = SupExtEntity.GetText(ent, True)
                ' Entities whose text fails IsValid are skipped and keep their contents.
                If IsValid(sText) = False Then Continue For

                Dim sModText As String = SupExtStrings.ToCase(sText, vModId)
                ' Changing the case also changes MText format codes inside the string. These
                ' replaces turn \p and \a1; back into the \P paragraph break and the \A1;
                ' alignment code, for example after a Lower conversion.
                sModText = sModText.Replace("\p", "\P")
                sModText = sModText.Replace("\a1;", "\A1;")
                SupExtEntity.SetText(ent, sModText)
            Next
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Counts how often each word appears across the selected annotation and shows the counts in a
    ''' two-column table.
    ''' </summary>
    Public Sub CountOccurances()
        SetCommandHelp(ActEdt(), "")

        Dim lId As List(Of ObjectId)
        lId = SelectAnnotation()

        If lId.Count < 1 Then Exit Sub

        ' A SortedDictionary keeps the words ordered by key, so the table rows come out sorted
        ' without a separate sort step.
        Dim dCnt As New SortedDictionary(Of String, Integer)

        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each objId As ObjectId In lId
                ' The text is trimmed and upper-cased before it is split, so "Pipe" and "PIPE"
                ' count as the same word.
                Dim sText As String = SupExtEntity.GetText(trans.GetObject(objId, OpenMode.ForWrite), False).Trim.ToUpper
                If IsValid(sText) = False Then Continue For

                ' The text is split on single spaces, so two spaces in a row produce an empty
                ' word. For example, "A  B" gives "A", "" and "B".
                Dim lWords As New List(Of String)(sText.Split(" "))
                For Each sWord As String In lWords
                    ' The first occurrence of a word adds it with a count of 1, and each later
                    ' occurrence reads, increments and stores the count. For example, "PIPE VALVE
                    ' PIPE" gives PIPE 2 and VALVE 1.
                    If dCnt.ContainsKey(sWord) = False Then
                        dCnt.Add((sWord), 1)
                    Else
                        Dim iVal As Integer = dCnt.Item(sWord)
                        iVal += 1
                        dCnt.Item(sWord) = iVal
                    End If
                Next
            Next
            trans.Commit()
        End Using

        ' The grid exists only to pass the results to PromptOutput. The Using block disposes it
        ' once that call returns.
        Using dgvRes As New DataGridView
            dgvRes.AllowUserToAddRows = False
            dgvRes.RowHeadersVisible = False
            dgvRes.Columns.Add("COL001", "Word")
            dgvRes.Columns.Add("COL002", "Count")
            For Each kvp As KeyValuePair(Of String, Integer) In dCnt
                dgvRes.Rows.Add(kvp.Key, kvp.Value)
            Next
            PromptOutput(dgvRes)
        End Using
    End Sub

    ''' <summary>
    ''' Reports the total number of space-separated words in the selected annotation text.
    ''' </summary>
    Public Sub CountWords()
        SetCommandHelp(ActEdt(), "")

        Dim lId As List(Of ObjectId)
        lId = SelectAnnotation()
        If lId.Count < 1 Then Exit Sub

        Dim lWord As New List(Of String)

        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each objId As ObjectId In lId
                Dim sText As String = SupExtEntity.GetText(trans.GetObject(objId, OpenMode.ForWrite), False).Trim.ToUpper
                If IsValid(sText) = False Then Continue For

                ' Duplicate words are all kept, so "A B A" counts as 3. Empty pieces from double
                ' spaces are counted as well.
                Dim lWords As New List(Of String)(sText.Split(" "))
                For Each sWord As String In lWords
                    lWord.Add(sWord)
                Next
            Next
            trans.Commit()
        End Using

        ' The total is the size of lWord after each word has been added to it.
        EchoString(ActEdt(), "DS> Total of " + CStr(lWord.Count) + " words", True)
    End Sub

    ''' <summary>
    ''' Collects the text of annotation objects in the order they are picked and copies it to the
    ''' clipboard as one string. Picking continues until a prompt returns anything other than OK.
    ''' </summary>
    Public Sub CopyClip()
        SetCommandHelp(ActEdt(), "")

        Dim sText As String = ""

        Dim bLoop As Boolean = True
        Dim lObjId As New List(Of ObjectId)
        ActEdt().WriteMessage(vbLf + "DS> Pick annotation objects in order desired ...")
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            '   create entity options
            Dim entOpt As New PromptEntityOptions(vbCrLf + "DS> Select Annotation Object:")
            With entOpt
                .SetRejectMessage(vbCrLf + "Select only supported annotation objects !!!")
                ' The True flag accepts only that exact class. Dimension is registered with False,
                ' so every class derived from Dimension can be picked too.
                .AddAllowedClass(GetType(BlockReference), True)
                .AddAllowedClass(GetType(Dimension), False)
                .AddAllowedClass(GetType(MText), True)
                .AddAllowedClass(GetType(DBText), True)
                .AddAllowedClass(GetType(MLeader), True)
                ' Locked-layer objects are accepted because the command only reads them.
                .AllowObjectOnLockedLayer = True
                .AllowNone = False
            End With

            Do Until bLoop = False
                '   pick entity using options
                Dim entRes As PromptEntityResult = ActEdt().GetEntity(entOpt)
                If entRes.Status = PromptStatus.OK Then
                    ' Read access is enough, since the text is only copied.
                    Dim ent As Entity = trans.GetObject(entRes.ObjectId, OpenMode.ForRead)

                    If TypeOf (ent) Is BlockReference Then
                        Dim bRef As BlockReference = CType(ent, BlockReference)

                        ' Each attribute's text is added on its own line. A block without
                        ' attributes adds nothing but is still highlighted.
                        For Each aID As ObjectId In bRef.AttributeCollection
                            Dim aRef As AttributeReference = CType(aID.GetObject(OpenMode.ForRead), AttributeReference)
                            sText += aRef.TextString + vbCrLf
                        Next

                    ElseIf TypeOf (ent) Is Dimension Then
                        Dim dimEnt As Dimension = CType(ent, Dimension)
                        sText += dimEnt.DimensionText + vbCrLf

                    ElseIf TypeOf (ent) Is MText Then
                        Dim mEnt As MText = CType(ent, MText)
                        sText += mEnt.Text + vbCrLf

                    ElseIf TypeOf (ent) Is DBText Then
                        Dim txEnt As DBText = CType(ent, DBText)
                        sText += txEnt.TextString + vbCrLf

                    ElseIf TypeOf (ent) Is MLeader Then
                        Dim mlEnt As MLeader = CType(ent, MLeader)
                        sText += mlEnt.MText.Text + vbCrLf

                    End If

                    ' The id is kept so the highlight can be removed at the end. Picking the same
                    ' object twice appends its text twice.
                    lObjId.Add(entRes.ObjectId)
                    ent.Highlight()
                Else
                    '   exit loop to continue processing
                    bLoop = False
                End If
            Loop

            '   output contents of list to user
            If IsValid(sText) Then
                ' The clipboard is replaced only when some text was collected. Otherwise it keeps
                ' its previous contents.
                My.Computer.Clipboard.SetText(sText)
                ActEdt().WriteMessage(vbLf + "DS> Annotation copied to windows clipboard, ready to paste.")
            End If

            ' Highlights are removed only after the clipboard step, so picked objects stay marked
            ' for the whole picking session.
            For Each objId As ObjectId In lObjId
                Dim ent As Entity = trans.GetObject(objId, OpenMode.ForRead)
                ent.Unhighlight()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Opens the text of one picked annotation in the GenTextEdit dialog and writes the edited text
    ''' back.
    ''' </summary>
    Public Sub EditContents()

        Dim entOpt As New PromptEntityOptions(vbLf + "DS> Pick Annotation to Edit:")
        Dim oesTypes As New List(Of TypedValue)
        oesTypes.Add(New TypedValue(CInt(DxfCode.Start), "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE"))

        Dim entRes As PromptEntityResult = ActEdt().GetEntity(entOpt)
        If entRes.Status = PromptStatus.OK Then
            Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
                ' The entity is opened ForWrite before the dialog is shown, so SetText can update
                ' it after the dialog closes.
                Dim ent As Entity = entRes.ObjectId.GetObject(OpenMode.ForWrite)
                Dim sText As String = SupExtEntity.GetText(ent, True).Replace("\P", vbCrLf)

                Dim fText As New GenTextEdit
                fText.TxtBox.Text = sText
                ' ShowModalDialog blocks until the dialog closes; the text box contents are read
                ' afterwards.
                IntelliCAD.ApplicationServices.Application.ShowModalDialog(fText)

                ' When the edited text fails IsValid, the entity keeps its old text.
                If IsValid(fText.TxtBox.Text) Then
                    sText = fText.TxtBox.Text.Replace(vbCrLf, "\P")
                    SupExtEntity.SetText(ent, sText)
                End If

                trans.Commit()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Draws a line from a chosen base point to each selected annotation whose text contains a
    ''' given string. A progress indicator advances once per object.
    ''' </summary>
    Public Sub FindWithLine()
        SetCommandHelp(ActEdt(), "")

        ' The filter is passed as parallel arrays of one DXF code and one comma-separated type
        ' list.
        Dim iObjT(0) As Short
        Dim sObjV(0) As String
        iObjT(0) = DxfCode.Start
        sObjV(0) = "DIMENSION,INSERT,MULTILEADER,MTEXT,TEXT"

        Dim lObjId As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Annotation Objects ...", iObjT, sObjV)
        If lObjId.Count < 1 Then Exit Sub

        Dim sPat As String = ""
        ' A False return means the string prompt was cancelled.
        If AcdApp.PmtGetString("DS> Find String: ", "", sPat) = False Then Exit Sub

        Dim pt3dBase As New GenTypeDef.PointXYZ
        ' The base point comes back as a PointXYZ and is converted to a Point3d when each line is
        ' built.
        If AcdApp.PmtGetPoint("DS> Base Point: ", New GenTypeDef.PointXYZ, pt3dBase, False, False) = False Then Exit Sub

        '   initialize progress indicator
        ProgressInit(ActEdt(), "Processing: ", lObjId.Count)

        '   process each selected annotation object
        Dim db As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction
            ' The current space, model or paper, is opened for write so the new lines can be
            ' appended to it.
            Dim btrSpc As BlockTableRecord = trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            For Each objId As Long In lObjId

                Dim pt3dPos As New Point3d
                Dim lTxt As New List(Of String)
                ' GetObjectId with False does not create an id for a handle that is not found.
                Dim objHandleId As ObjectId = db.GetObjectId(False, New Teigha.DatabaseServices.Handle(objId), 0)
                Dim ent As Entity = trans.GetObject(objHandleId, OpenMode.ForRead)

                If TypeOf (ent) Is BlockReference Then
                    Dim bRef As BlockReference = CType(ent, BlockReference)
                    For Each aID As ObjectId In bRef.AttributeCollection
                        Dim aRef As AttributeReference = CType(aID.GetObject(OpenMode.ForRead), AttributeReference)
                        lTxt.Add(aRef.TextString)
                    Next
                    ' The line for a block goes to its insertion point, whichever attribute
                    ' matched.
                    pt3dPos = bRef.Position

                ElseIf TypeOf (ent) Is Dimension Then
                    Dim dimEnt As Dimension = CType(ent, Dimension)
                    lTxt.Add(dimEnt.DimensionText)
                    ' For a dimension, the line goes to the text position rather than to the
                    ' measured points.
                    pt3dPos = dimEnt.TextPosition

                ElseIf TypeOf (ent) Is MText Then
                    Dim mEnt As MText = CType(ent, MText)
                    lTxt.Add(mEnt.Text)
                    pt3dPos = mEnt.Location

                ElseIf TypeOf (ent) Is DBText Then
                    Dim txEnt As DBText = CType(ent, DBText)
                    lTxt.Add(txEnt.TextString)
                    pt3dPos = txEnt.Position

                Else
                    ' Any other selected type (MULTILEADER from the filter) is read through its
                    ' late-bound MText property.
                    Dim mlEnt As MText = CallByName(ent, "MText", CallType.Get)
                    lTxt.Add(mlEnt.Text)
                    pt3dPos = mlEnt.Location
                End If

                Dim bMat As Boolean = False
                For Each sItem As String In lTxt
                    ' The find string is matched as plain text, not as a regular expression.
                    If Regex.IsMatch(sItem, Regex.Escape(sPat)) = True Then
                        bMat = True
                        Exit For
                    End If
                Next

                If bMat = True Then
                    Dim pt3dTmp As New Point3d(pt3dBase.X, pt3dBase.Y, pt3dBase.Z)
                    Dim pt3dPnt As New Point3d(pt3dPos.X, pt3dPos.Y, pt3dPos.Z)
                    ' The line runs from the base point to the annotation's position.
                    Dim entLine As New Line(pt3dTmp, pt3dPnt)
                    ' SetDatabaseDefaults gives the line the drawing's current layer, color and
                    ' other default properties.
                    entLine.SetDatabaseDefaults(db)
                    btrSpc.AppendEntity(entLine)
                    ' AddNewlyCreatedDBObject lets the transaction take charge of the new line, so
                    ' the line is written when the transaction commits.
                    trans.AddNewlyCreatedDBObject(entLine, True)
                End If

                ' The progress bar advances for every object, matched or not, so it ends at
                ' lObjId.Count.
                ProgressBump(ActEdt())
            Next

            trans.Commit()
        End Using

        ' The progress indicator is stopped only after the commit, once all lines exist.
        ProgressStop(ActEdt())

    End Sub

    ''' <summary>
    ''' Copies annotation text to the clipboard, with each object's text preceded by a "*handle*"
    ''' marker line, so HandlePaste can write edited text back to the same objects. Text comes
    ''' either from every block record in the drawing or from a user selection.
    ''' </summary>
    Public Sub HandleCopy()
        SetCommandHelp(ActEdt(), "")

        Dim lObjId As New ObjectIdCollection()
        ' The keyword list "All Normal" offers two choices, with Normal as the default.
        Dim selOpt As String = AcdApp.PmtGetKeyWord("DS> Selection Method ", "All Normal", "Normal", False)
        ' All walks every block table record, including model space, paper space and block
        ' definitions, and skips records whose names start with "*D", which hold dimension
        ' geometry.
        If selOpt = "All" Then
            '   copy all annotation to clipboard
            '   build list of annotation types to collect
            Dim lAnno As New List(Of String)({"BlockReference", "DBText", "MLeader", "MText", "Table"})

            Dim db As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim bloc As ObjectId = db.BlockTableId
                Dim block As BlockTable = bloc.GetObject(OpenMode.ForRead)
                For Each recobid As ObjectId In block 'ID de cade  blockrecord
                    Dim blockrec As BlockTableRecord = trans.GetObject(recobid, OpenMode.ForRead)
                    If blockrec.Name.StartsWith("*D") = False Then
                        For Each eObjetId As ObjectId In blockrec
                            Dim elm As Entity = trans.GetObject(eObjetId, OpenMode.ForRead)

                            ' Any class whose name contains DIMENSION is collected, which covers
                            ' every dimension subtype. Other types must match a name in lAnno
                            ' exactly.
                            If elm.GetType.Name.ToUpper.Contains("DIMENSION") Then
                                lObjId.Add(eObjetId)

                            ElseIf lAnno.Contains(elm.GetType.Name) Then
                                lObjId.Add(eObjetId)
                            End If
                        Next
                    End If
                Next

            End Using

        Else
            ' Normal mode uses a typed selection filter limited to these DXF type names.
            Dim typValArr(0) As TypedValue
            Dim acType As String = "ACAD_TABLE,DIMENSION,INSERT,MTEXT,TEXT,MULTILEADER"
            typValArr.SetValue(New TypedValue(DxfCode.Start, acType), 0)
            Dim selTips As New SelectionFilter(typValArr)
            Dim selRes As PromptSelectionResult = ActEdt().GetSelection(selTips)

            If selRes.Status = PromptStatus.OK Then
                lObjId = New ObjectIdCollection(selRes.Value.GetObjectIds())
            Else
                Exit Sub
            End If
        End If

        ' Nothing found, or an empty selection, ends the command without touching the clipboard.
        If lObjId.Count < 1 Then Exit Sub

        Dim lText As New List(Of String)

        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each obj As ObjectId In lObjId
                Dim ent As Entity = trans.GetObject(obj, OpenMode.ForRead, False)

                ' Testing the exact type name, rather than using TypeOf, sends only plain block
                ' references here. Objects of any derived type fall through to the later tests.
                If ent.GetType.Name = "BlockReference" Then
                    Dim br As BlockReference = DirectCast(ent, BlockReference)
                    If br.AttributeCollection.Count > 0 Then
                        Dim acAttColl As AttributeCollection = br.AttributeCollection
                        For Each AttId As ObjectId In acAttColl
                            Dim attref As AttributeReference = DirectCast(AttId.GetObject(OpenMode.ForWrite), AttributeReference)
                            If IsValid(attref.TextString.Trim) = True Then
                                ' Every attribute with text gets its own marker holding the
                                ' attribute's handle, not the block's. For example, an attribute
                                ' with handle value 420 writes "*420*" and then its text.
                                lText.Add("*" + CStr(attref.Handle.Value) + "*")
                                lText.Add(attref.TextString)
                            End If
                        Next
                    End If

                ElseIf TypeOf (ent) Is Dimension Then
                    Dim dimEnt As Dimension = CType(ent, Dimension)
                    Dim sDimStr As String = dimEnt.DimensionText
                    If IsValid(sDimStr) = False Then Continue For
                    ' Dimensions with no override text, or with "<>", the placeholder for the
                    ' measured value, are skipped. Only fixed override text is copied.
                    If sDimStr.Contains("<>") = True Then Continue For

                    lText.Add("*" + CStr(dimEnt.Handle.Value) + "*")
                    lText.Add(dimEnt.DimensionText)

                ElseIf TypeOf (ent) Is MText Then
                    Dim mtxEnt As MText = CType(ent, MText)

                    lText.Add("*" + CStr(mtxEnt.Handle.Value) + "*")
                    lText.Add(mtxEnt.Text)

                ElseIf TypeOf (ent) Is Table Then
                    Dim tblEnt As Table = CType(ent, Table)
                    Dim sText As String = ""

                    Dim nRows As Integer = tblEnt.Rows.Count
                    Dim nCols As Integer = tblEnt.Columns.Count
                    ' The table is flattened with " | " between cells and a line break between
                    ' rows. For example, a 2 by 2 table gives "A | B" then "C | D", the same
                    ' layout HandlePaste splits apart again.
                    For nRowIdx As Long = 0 To nRows - 1
                        Dim sLine As String = ""
                        For nColIdx As Long = 0 To nCols - 1
                            If nColIdx > 0 AndAlso nColIdx < nCols Then sLine += " | "
                            sLine += tblEnt.Cells.Item(nRowIdx, nColIdx).GetTextString(FormatOption.FormatOptionNone)
                        Next
                        sText += IIf(nRowIdx > 0, vbCrLf, "") + sLine
                    Next

                    lText.Add("*" + CStr(tblEnt.Handle.Value) + "*")
                    lText.Add(sText)

                ElseIf TypeOf (ent) Is DBText Then
                    Dim txtEnt As DBText = CType(ent, DBText)

                    lText.Add("*" + CStr(txtEnt.Handle.Value) + "*")
                    lText.Add(txtEnt.TextString)

                Else
                    '   fall back to late binding for mleader object
                    Dim txtEnt As MText = CallByName(ent, "MText", CallType.Get)
                    lText.Add("*" + CStr(ent.Handle.Value) + "*")
                    lText.Add(txtEnt.Text)

                End If
            Next

            trans.Commit()
        End Using

        ' The clipboard is cleared even when no text was collected.
        My.Computer.Clipboard.Clear()
        If lText.Count > 0 Then
            '   Write to the clipboad
            Dim sbClip As New StringBuilder(10000)
            For Each sItem In lText
                sbClip.AppendLine(sItem)
            Next
            Dim sClip As String = sbClip.ToString
            My.Computer.Clipboard.SetText(sClip)
        End If

        ' Every object adds exactly two entries, a marker and a text, so half the list size is the
        ' object count. Attributes are counted one by one.
        EchoString(ActEdt(), "DS> (" + (lText.Count \ 2).ToString + ") Annotation Objects Copied to Clipboard", True)

    End Sub

    ''' <summary>
    ''' Reads clipboard text in the HandleCopy layout, groups the lines under each "*handle*"
    ''' marker, and writes each group back to the entity with that handle. Failures are counted
    ''' instead of stopping the paste.
    ''' </summary>
    Public Sub HandlePaste()
        SetCommandHelp(ActEdt(), "")

        If My.Computer.Clipboard.ContainsText = True Then
            ' Line feeds are removed and the text is split on carriage returns, giving one item
            ' per line. For example, "*420*", CRLF, "HELLO", CRLF gives "*420*", "HELLO" and "".
            Dim sClip As String = My.Computer.Clipboard.GetText.Replace(vbLf, "")
            Dim aClip As New List(Of String)(sClip.Split(ControlChars.Cr))
            Dim iObjId As Integer = 0
            Dim sContent As String = ""
            Dim dText As New Dictionary(Of Integer, String)
            '   group content for given object id
            For Each sItem In aClip
                '   check for object id declaration; a starred line without an Integer is text
                Dim iHndVal As Integer
                ' A line counts as a marker only if it starts and ends with "*" and the text
                ' between the stars parses as an Integer. For example, "*ABC*" or "**" is kept as
                ' text, and so is a handle value too large for Integer.
                If sItem.StartsWith("*") AndAlso sItem.EndsWith("*") AndAlso sItem.Length > 1 AndAlso Integer.TryParse(sItem.Substring(1, sItem.Length - 2), iHndVal) Then
                    '   save existing content if exists
                    If iObjId > 0 AndAlso IsValid(sContent) = True Then
                        dText.Add(iObjId, sContent)
                        sContent = ""
                    End If
                    iObjId = iHndVal
                Else
                    '   add to content
                    sContent += IIf(IsValid(sContent), vbCrLf, "") + sItem
                End If
            Next
            ' The last group is added here, since no later marker triggers the store above.
            If iObjId > 0 Then dText.Add(iObjId, sContent)

            '   write updated contents to objects
            Dim nErr As Integer = 0
            Dim db As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                For Each kvp As KeyValuePair(Of Integer, String) In dText
                    ' The Integer key is widened to Long to build the Handle.
                    Dim iHandle As Long = kvp.Key
                    Dim sText As String = kvp.Value

                    ' Any exception for one object is counted in nErr, and the loop goes on.
                    ' Changes to the other objects are still committed.
                    Try
                        Dim objHandleId As ObjectId = db.GetObjectId(False, New Teigha.DatabaseServices.Handle(iHandle), 0)
                        Dim ent As Entity = trans.GetObject(objHandleId, OpenMode.ForWrite, False)

                        If TypeOf (ent) Is AttributeReference Then
                            Dim aRef As AttributeReference = CType(ent, AttributeReference)
                            ' Attribute handles arrive here directly, because HandleCopy writes a
                            ' marker for each attribute rather than for its block.
                            aRef.TextString = sText

                        ElseIf TypeOf (ent) Is Dimension Then
                            Dim dimEnt As Dimension = CType(ent, Dimension)
                            dimEnt.DimensionText = sText

                        ElseIf TypeOf (ent) Is MText Then
                            Dim mEnt As MText = CType(ent, MText)
                            ' Line breaks become MText \P paragraph codes again, reversing the
                            ' plain text form.
                            mEnt.Contents = sText.Replace(vbCrLf, "\P")

                        ElseIf TypeOf (ent) Is Table Then
                            Dim tEnt As Table = CType(ent, Table)
                            Dim nRows As Integer = tEnt.Rows.Count
                            Dim nCols As Integer = tEnt.Columns.Count
                            ' The row and column layout follows HandleCopy's " | " format. For
                            ' example, the row "A | B" splits into the cells A and B. Text with
                            ' fewer rows or cells than the table throws, which counts as one
                            ' error; cells written before that stay changed.
                            Dim aRows As New List(Of String)(sText.Replace(vbLf, "").Split(ControlChars.Cr))

                            For nRowIdx As Integer = 0 To nRows - 1
                                Dim sRow As String = aRows.Item(nRowIdx).Replace(" | ", "|")
                                Dim aCols As New List(Of String)(sRow.Split("|"c))
                                For nColIdx As Integer = 0 To nCols - 1
                                    tEnt.SetTextString(nRowIdx, nColIdx, aCols(nColIdx))
                                Next

                            Next

                        ElseIf TypeOf (ent) Is DBText Then
                            Using txEnt As DBText = CType(ent, DBText)
                                txEnt.TextString = sText
                            End Using

                        Else
                            ' The multileader text is read late-bound, changed, and assigned back
                            ' through the same property so the leader receives it.
                            Using mlEnt As MText = CallByName(ent, "MText", CallType.Get)
                                mlEnt.Contents = sText
                                CallByName(ent, "MText", CallType.Set, mlEnt)
                            End Using

                        End If
                    Catch ex As Exception
                        nErr += 1

                    End Try

                Next

                trans.Commit()
            End Using

            ' The error count is echoed every time, including 0.
            EchoString(ActEdt(), "DS> (" + nErr.ToString + ") Errors Occurred During Paste !!!", True)

        Else
            MsgBox("Clipboard Does Not Contain Text", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "HandleTrans")
        End If
    End Sub

    ''' <summary>
    ''' Places copies of a numeric MText, each holding the original number plus a growing increment,
    ''' wrapped in a stored prefix and suffix. Choosing a keyword only changes that setting and ends
    ''' the command.
    ''' </summary>
    Public Sub IncrementCopy()
        SetCommandHelp(ActEdt(), "")

        Dim sLogo = "AnnIncCpy"
        Dim sPreStr As String = RegGetValue("ToolPac", sLogo, "PreStr", "")
        Dim sSufStr As String = RegGetValue("ToolPac", sLogo, "SufStr", "")
        ' The increment defaults to 1 when none is stored.
        Dim iIncrV As Integer = RegGetValue("ToolPac", sLogo, "IncVal", 1)
        EchoString(ActEdt(), String.Format("DS> Prefix:[{0}], Suffix:[{1}], Increment:[{2}]", sPreStr, sSufStr, iIncrV), True)

        Dim entOpt As New PromptEntityOptions(vbCrLf + "DS> Select Numeric Annotation:")
        entOpt.SetRejectMessage(vbcrlf + "Select only Mtext objects !!!")
        entOpt.AddAllowedClass(GetType(MText), True)
        entOpt.AllowNone = False
        entOpt.Keywords.Add("Prefix")
        entOpt.Keywords.Add("Suffix")
        entOpt.Keywords.Add("Increment")

        Dim entRes As PromptEntityResult = ActEdt().GetEntity(entOpt)
        ' Each keyword branch stores one setting and exits, so the user runs the command again to
        ' place copies.
        If entRes.Status = PromptStatus.Keyword Then
            Dim sOption As String = entRes.StringResult
            If sOption = "Prefix" Then
                Dim pstrPre As New PromptStringOptions(vbcrlf + "DS> Prefix (Enter for none):")
                Dim prsPre As PromptResult = ActEdt().GetString(pstrPre)
                If prsPre.Status <> PromptStatus.OK Then Exit Sub
                sPreStr = prsPre.StringResult
                RegPutValue("ToolPac", sLogo, "PreStr", sPreStr)
                Exit Sub

            ElseIf sOption = "Suffix" Then
                Dim pstrSuf As New PromptStringOptions(vbcrlf + "DS> Suffix (Enter for none):")
                Dim prsSuf As PromptResult = ActEdt().GetString(pstrSuf)
                If prsSuf.Status <> PromptStatus.OK Then Exit Sub
                sSufStr = prsSuf.StringResult
                RegPutValue("ToolPac", sLogo, "SufStr", sSufStr)
                Exit Sub

            ElseIf sOption = "Increment" Then
                Dim pintIncr As New PromptIntegerOptions(vbCrLf + "DS> Increment:")
                pintIncr.DefaultValue = iIncrV
                Dim pirIncr As PromptIntegerResult = ActEdt().GetInteger(pintIncr)
                If pirIncr.Status <> PromptStatus.OK Then Exit Sub
                iIncrV = pirIncr.Value
                RegPutValue("ToolPac", sLogo, "IncVal", iIncrV)
                Exit Sub

            End If
        ElseIf entRes.Status = PromptStatus.OK Then
            ' The first copy shows base plus increment, and each placed copy raises the next value
            ' by the increment. For example, base 10 and increment 2 give 12, 14 and 16.
            Dim iVal As Integer = iIncrV
            Dim bExit As Boolean = False
            Do Until bExit = True
                '   declare start of transaction
                Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim mTxBase As MText = entRes.ObjectId.GetObject(OpenMode.ForRead)
                    ' Only a base whose plain text is numeric is copied. Otherwise the loop ends
                    ' without adding anything.
                    If IsNumeric(mTxBase.Text) Then

                        '   build cloned mtext object to allow postioning without effecting original mtext object
                        Dim mTxCln As MText = mTxBase.Clone

                        '   clone original entity then modify content and add to drawing
                        Dim sText As String = sPreStr + SupExtInteger.Add(SupExtStrings.ToInteger(mTxBase.Text), iVal).ToString + sSufStr
                        ' Only the plain number inside Contents is replaced, so the format codes
                        ' around it carry over to the copy.
                        mTxCln.Contents = mTxBase.Contents.Replace(mTxBase.Text, sText)
                        ActSpc.AppendEntity(mTxCln)
                        trans.AddNewlyCreatedDBObject(mTxCln, True)

                        '   create new collection containing drawing copy of entity
                        Dim ssetCopy As SelectionSet = SelectionSet.FromObjectIds(SupExtObjectId.ToArray(mTxCln.ObjectId))
                        ' DragMove moves the copy from the picked point. A True result means it
                        ' was placed; otherwise the copy is erased and the command ends.
                        If DragMove(ActEdt(), ssetCopy, entRes.PickedPoint) = True Then
                            iVal += iIncrV
                        Else
                            mTxCln.Erase()
                            bExit = True
                        End If
                    Else
                        bExit = True
                    End If
                    trans.Commit()
                End Using
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Converts numeric words in the selected annotation between decimal, fractional and
    ''' architectural forms, using the LUPREC precision.
    ''' </summary>
    Public Sub NumericConv()
        SetCommandHelp(ActEdt(), "")

        Dim lId As List(Of ObjectId)
        lId = SelectAnnotation()
        If lId.Count < 1 Then Exit Sub

        '   get user options for conversion
        Dim dOpt As New Dictionary(Of String, String)
        ' Each key begins with its option number, which the code later reads from the first
        ' character. The values are unused placeholders.
        dOpt.Add("1. Decimal to Fractional", "")
        dOpt.Add("2. Decimal Inches to Architectural", "")
        dOpt.Add("3. Decimal Feet to Architectural", "")
        dOpt.Add("4. Fractional to Decimal", "")
        dOpt.Add("5. Architectural to Decimal Inches", "")
        dOpt.Add("6. Architectural to Decimal Feet", "")
        Dim sOpt As String = SelectItem("Conversion Option", dOpt, False)
        If IsValid(sOpt) = False Then Exit Sub

        '   get current decimal settings
        Dim iDecP As Integer = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("LUPREC")

        '   convert mtext string for each selected entity
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each obj As ObjectId In lId
                Dim ent As Entity = trans.GetObject(obj, OpenMode.ForWrite)
                Dim sText As String = SupExtEntity.GetText(ent, True)

                '   split mtext into workable parts
                Dim lParts As New List(Of String)(sText.Split(" "c))
                For iNum As Integer = 0 To lParts.Count - 1
                    Dim sNum As String = lParts(iNum)
                    ' Options 4 to 6 also read fractions and feet-inches words such as 3/4, 1-1/2 or 5'-6".
                    If IsNumeric(sNum) = False AndAlso Not (SupExtStrings.ToInteger(sOpt.Substring(0, 1)) > 3 AndAlso Regex.IsMatch(sNum, "^(?=-?\d)-?(\d+'-?)?(\d+(\.\d+)?)?(-?\d+/\d+)?""?$")) Then Continue For
                    Dim sTmp As String = sNum

                    ' The option number is the first character of the chosen key, for example 3
                    ' from "3. Decimal Feet to Architectural".
                    Select Case SupExtStrings.ToInteger(sOpt.Substring(0, 1))
                        Case 1
                            '   decimal to fractional 
                            sTmp = IntelliCAD.Runtime.Converter.DistanceToString(IntelliCAD.Runtime.Converter.StringToDistance(sNum, DistanceUnitFormat.Decimal), DistanceUnitFormat.Fractional, iDecP)

                        Case 2
                            '   decimal inches to architectural
                            sTmp = IntelliCAD.Runtime.Converter.DistanceToString(IntelliCAD.Runtime.Converter.StringToDistance(sNum, DistanceUnitFormat.Decimal), DistanceUnitFormat.Architectural, iDecP)

                        Case 3
                            '   decimal feet to architectural
                            sTmp = IntelliCAD.Runtime.Converter.DistanceToString(IntelliCAD.Runtime.Converter.StringToDistance(sNum, DistanceUnitFormat.Decimal) * 12, DistanceUnitFormat.Architectural, iDecP)

                        Case 4
                            '   fractional to decimal
                            sTmp = IntelliCAD.Runtime.Converter.DistanceToString(IntelliCAD.Runtime.Converter.StringToDistance(sNum, DistanceUnitFormat.Fractional), DistanceUnitFormat.Decimal, iDecP)

                        Case 5
                            '   architectural to decimal inches
                            sTmp = IntelliCAD.Runtime.Converter.DistanceToString(IntelliCAD.Runtime.Converter.StringToDistance(sNum, DistanceUnitFormat.Architectural), DistanceUnitFormat.Decimal, iDecP)

                        Case 6
                            '   architectural to decimal feet 
                            sTmp = IntelliCAD.Runtime.Converter.DistanceToString(IntelliCAD.Runtime.Converter.StringToDistance(sNum, DistanceUnitFormat.Architectural) / 12, DistanceUnitFormat.Decimal, iDecP)

                    End Select
                    lParts(iNum) = sTmp
                Next

                '   rebuild content and place back into entity
                sText = Joined(lParts, " ")
                ' Every entity is written back, even when no word in it changed.
                SupExtEntity.SetText(ent, sText)
            Next
            trans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Reformats numeric words in the selected annotation to a chosen number of decimal places,
    ''' optionally only where a decimal point is already present.
    ''' </summary>
    Public Sub NumericDec()
        SetCommandHelp(ActEdt(), "")

        Dim lId As List(Of ObjectId)
        lId = SelectAnnotation()
        If lId.Count < 1 Then Exit Sub

        '   Get Number of Decimal Places
        Dim pintDec As New PromptIntegerOptions(vbCrLf + "DS> Number of Decimal Places:")
        ' The default precision is the LUPREC system variable.
        pintDec.DefaultValue = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("LUPREC")
        Dim pirDec As PromptIntegerResult = ActEdt().GetInteger(pintDec)
        If pirDec.Status <> PromptStatus.OK Then Exit Sub

        '   Get Require Decimal Point
        Dim pkoDec As New PromptKeywordOptions(vbCrLf + "DS> Require Decimal Point:")
        pkoDec.Keywords.Add("Yes")
        pkoDec.Keywords.Add("No")
        pkoDec.Keywords.Default = "Yes"
        Dim prkDec As PromptResult = ActEdt().GetKeywords(pkoDec)
        If prkDec.Status <> PromptStatus.OK Then Exit Sub
        Dim bDec As Boolean = IIf(prkDec.StringResult = "Yes", True, False)

        '   Apply Decimal Rules to Selected Annotation Entities
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each entId As ObjectId In lId
                Dim ent As Entity = trans.GetObject(entId, OpenMode.ForWrite)
                Dim sText As String = SupExtEntity.GetText(ent, True)

                '   split mtext into workable parts
                Dim lParts As New List(Of String)(sText.Split(" "c))
                For iNum As Integer = 0 To lParts.Count - 1
                    Dim sNum As String = lParts(iNum)
                    If IsNumeric(sNum) = False Then Continue For

                    '   check for valid decimal point processing
                    Dim bProc As Boolean = True
                    ' With Yes, whole numbers such as "12" are left alone and only words like
                    ' "12.5" are changed. With No, every numeric word is reformatted.
                    If bDec = True And sNum.Contains(".") = False Then bProc = False

                    '   convert string to numeric value
                    If bProc = True Then
                        Dim dVal As Double = ToDouble(sNum)
                        ' The "N" format rounds to the given decimals and adds group separators
                        ' for the current culture. For example, 1234.5 with 2 decimals becomes
                        ' "1,234.50" under an English culture.
                        Dim sVal As String = dVal.ToString("N" + CStr(pirDec.Value))
                        lParts(iNum) = sVal
                    End If
                Next

                '   rebuild content and place back into entity
                sText = Joined(lParts, " ")
                SupExtEntity.SetText(ent, sText)
            Next
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Shows count, sum, average, minimum and maximum of all numeric words in the selected
    ''' annotation.
    ''' </summary>
    Public Sub NumericEval()
        SetCommandHelp(ActEdt(), "")

        Dim lId As List(Of ObjectId)
        lId = SelectAnnotation()
        If lId.Count < 1 Then Exit Sub

        Dim iCount As Integer = 0
        Dim dSum As Double = 0.0
        ' The minimum starts at Double.MaxValue and the maximum at Double.MinValue, so the first
        ' value found replaces both.
        Dim dMin As Double = Double.MaxValue
        Dim dMax As Double = Double.MinValue

        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each obj As ObjectId In lId
                Dim ent As Entity = trans.GetObject(obj, OpenMode.ForWrite)
                Dim sText As String = SupExtEntity.GetText(ent, True)
                Dim lParts As New List(Of String)(sText.Split(" "c))
                For iNum As Integer = 0 To lParts.Count - 1
                    Dim sNum As String = lParts(iNum)
                    ' Only whole space-separated words that IsNumeric accepts are included;
                    ' numbers inside other words are ignored.
                    If IsNumeric(sNum) = False Then Continue For
                    Dim dVal As Double = ToDouble(sNum)
                    dMin = Math.Min(dMin, dVal)
                    dMax = Math.Max(dMax, dVal)
                    dSum += dVal
                    iCount += 1
                Next
            Next
            trans.Commit()
        End Using

        ' The average is the sum divided by the count. For example, the words 2, 4 and 9 give Cnt
        ' 3, Sum 15, Avg 5, Min 2 and Max 9.
        MsgBox("" + _
               "Cnt: " + CStr(iCount) + vbCrLf + _
               "Sum: " + CStr(dSum) + vbCrLf + _
               "Avg: " + CStr(dSum / iCount) + vbCrLf + _
               "Min: " + CStr(dMin) + vbCrLf + _
               "Max: " + CStr(dMax), vbOKOnly + MsgBoxStyle.Exclamation, "Numeric Evaluation")
    End Sub

    ''' <summary>
    ''' Applies an arithmetic operator and value to every numeric word in the selected annotation
    ''' and formats the result to a chosen number of decimals.
    ''' </summary>
    Public Sub NumericFactor()
        SetCommandHelp(ActEdt(), "")

        Dim lId As List(Of ObjectId)
        lId = SelectAnnotation()
        If lId.Count < 1 Then Exit Sub


        '   Get Number of Operator/Decimal Settings
        Dim pkoOper As New PromptKeywordOptions(vbCrLf + "DS> Operator:")
        pkoOper.Keywords.Add("+")
        pkoOper.Keywords.Add("-")
        pkoOper.Keywords.Add("*")
        pkoOper.Keywords.Add("/")
        pkoOper.Keywords.Default = RegGetValue("ToolPac", "AnnNumFac", "FacOpt", "+")
        Dim prkOper As PromptResult = ActEdt().GetKeywords(pkoOper)
        If prkOper.Status <> PromptStatus.OK Then Exit Sub

        Dim pdoFac As New PromptDoubleOptions(vbCrLf + "DS> Value:")
        ' Zero and negative values are refused, so "/" never divides by zero, and subtraction
        ' comes from the "-" operator instead.
        pdoFac.AllowZero = False
        pdoFac.AllowNegative = False
        pdoFac.AllowNone = True
        ' The last used value is the default, with 1.0 when none is stored.
        pdoFac.DefaultValue = RegGetValue("ToolPac", "AnnNumFac", "FacVal", 1.0)
        Dim pdrFac As PromptDoubleResult = ActEdt().GetDouble(pdoFac)
        If pdrFac.Status <> PromptStatus.OK Then Exit Sub

        Dim pintDec As New PromptIntegerOptions(vbCrLf + "DS> Decimals:")
        pintDec.DefaultValue = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("LUPREC")
        Dim pirDec As PromptIntegerResult = ActEdt().GetInteger(pintDec)
        If pirDec.Status <> PromptStatus.OK Then Exit Sub

        ' The operator and value are saved only after all three prompts succeed. The decimal count
        ' is not stored and always starts from LUPREC.
        RegPutValue("ToolPac", "AnnNumFac", "FacOpt", prkOper.StringResult)
        RegPutValue("ToolPac", "AnnNumFac", "FacVal", pdrFac.Value)

        '   Apply Factor to All Numeric Text Items Found 
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each entId As ObjectId In lId
                Dim ent As Entity = trans.GetObject(entId, OpenMode.ForWrite)
                Dim sText As String = SupExtEntity.GetText(ent, True)

                '   split mtext into workable parts
                Dim lParts As New List(Of String)(sText.Split(" "c))
                For iNum As Integer = 0 To lParts.Count - 1
                    Dim sNum As String = lParts(iNum)
                    If IsNumeric(sNum) = False Then Continue For

                    '   convert string to numeric value
                    Dim dTmp As Double = ToDouble(sNum)
                    Dim dVal As Double = dTmp
                    ' For example, the word "10" with "*", value 1.5 and 2 decimals becomes
                    ' "15.00".
                    Select Case prkOper.StringResult
                        Case "+"
                            dVal = dTmp + pdrFac.Value

                        Case "-"
                            dVal = dTmp - pdrFac.Value

                        Case "*"
                            dVal = dTmp * pdrFac.Value

                        Case "/"
                            dVal = dTmp / pdrFac.Value

                    End Select
                    ' Every numeric word is rewritten in "N" format, so integers also gain
                    ' decimals and group separators.
                    Dim sVal As String = dVal.ToString("N" + CStr(pirDec.Value))
                    lParts(iNum) = sVal
                Next

                '   rebuild content and place back into entity
                sText = Joined(lParts, " ")
                SupExtEntity.SetText(ent, sText)
            Next
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Adds a prefix and/or suffix to the whole text of each selected annotation.
    ''' </summary>
    Public Sub PrefixSuffix()
        SetCommandHelp(ActEdt(), "")

        Dim lId As List(Of ObjectId)
        lId = SelectAnnotation()
        If lId.Count < 1 Then Exit Sub

        Dim pstrPre As New PromptStringOptions(vbcrlf + "DS> Prefix (Enter for none):")
        Dim prsPre As PromptResult = ActEdt().GetString(pstrPre)
        If prsPre.Status <> PromptStatus.OK Then Exit Sub

        Dim pstrSuf As New PromptStringOptions(vbcrlf + "DS> Suffix (Enter for none):")
        Dim prsSuf As PromptResult = ActEdt().GetString(pstrSuf)
        If prsSuf.Status <> PromptStatus.OK Then Exit Sub

        ' When both strings are empty there is nothing to add, so the command ends.
        If prsPre.StringResult.Length + prsSuf.StringResult.Length <= 0 Then
            EchoString(ActEdt(), "DS> Nothing To Do !!!", True)
            Exit Sub

        End If

        '   Apply Prefix and Suffix to Selected Annotation Object
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each entId As ObjectId In lId
                Dim ent = DirectCast(trans.GetObject(entId, OpenMode.ForWrite), Entity)
                Dim sText = SupExtEntity.GetText(ent, True)

                ' For example, prefix "A-" and suffix "-01" turn "PUMP" into "A-PUMP-01".
                Dim sPreSuf As String = prsPre.StringResult + sText + prsSuf.StringResult
                SupExtEntity.SetText(ent, sPreSuf)
            Next
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Speaks the text of one picked annotation with the speech synthesizer.
    ''' </summary>
    Public Sub ReadAloud()
        SetCommandHelp(ActEdt(), "")

        '   Build Nested Selection Options
        Dim nesOptions As New PromptNestedEntityOptions(vbcrlf + "Select Annotation Object:")
        ' A nested pick allows text or attributes inside a block reference to be chosen directly.
        Dim nesResults As PromptNestedEntityResult = ActEdt().GetNestedEntity(nesOptions)
        If nesResults.Status = PromptStatus.OK Then
            '   Retrieve Entity Content
            Using trans As Transaction = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                ' The last argument opens the object even on a locked layer; only reading is
                ' needed.
                Dim ent As Entity = trans.GetObject(nesResults.ObjectId, OpenMode.ForRead, False, True)
                Dim sText As String = SupExtEntity.GetText(ent, True)

                If (sText IsNot Nothing) And IsValid(sText) Then
                    Dim ss As New SpeechSynthesizer
                    ' The text is spoken only when the synthesizer is idle. SpeakAsync returns at
                    ' once while the speech plays, at normal rate and full volume.
                    If ss.State = SynthesizerState.Ready Then
                        ss.Rate = 0
                        ss.Volume = 100
                        ss.SpeakAsync(sText)
                    End If
                Else
                    EchoString(ActEdt(), "DS> Select object does not appear to be an annotation!", True)
                End If

            End Using
        End If

        '   Allows test input system to produce screen event
        Call SupGenSystem.DoEvents()

    End Sub

    ''' <summary>
    ''' Replaces inline font overrides in the selected dimension or mtext with a matching text
    ''' style, creating the style when needed.
    ''' </summary>
    Public Sub StyleDisEmbed()
        SetCommandHelp(ActEdt(), "")

        '   Build Selection Filter
        Dim oesTypes As New List(Of TypedValue)
        oesTypes.Add(New TypedValue(CInt(DxfCode.Start), "DIMENSION,MTEXT"))

        ActEdt().WriteMessage(vbLf + "DS> Select Dimensions or Mtext ...")
        Dim selFilter As New SelectionFilter(oesTypes.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt().GetSelection(selFilter)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            '   Gather existing text style names
            Dim doName As Dictionary(Of String, ObjectId) = StyleDictionary(ActDbs, False)

            '   Process each selected object
            For Each entId As ObjectId In selRes.Value.GetObjectIds
                Dim ent As Entity = trans.GetObject(entId, OpenMode.ForRead, False)
                Dim exTxt As MText = Nothing
                If TypeOf (ent) Is Dimension Then
                    ' A dimension's text is edited through the MText returned by
                    ' SupExtDimension.Mtext.
                    exTxt = SupExtDimension.Mtext(CType(ent, Dimension))
                ElseIf TypeOf (ent) Is MText Then
                    exTxt = CType(ent, MText)
                End If
                ' UpgradeOpen switches the text to write access, since the entity was opened
                ' ForRead.
                exTxt.UpgradeOpen()

                ' The text between "\f" and ";" is the MText font override, with the font name,
                ' then flags separated by "|". For example, "Arial Narrow|b1|i0" gives font Arial
                ' Narrow, bold and not italic.
                Dim sText As String = Extract(exTxt.Contents, "\f", ";")
                If IsValid(sText) = True Then
                    Dim aText As List(Of String) = New List(Of String)(sText.Split(CChar("|")))
                    Dim sFont As String = aText.Item(0)
                    Dim bBold As Boolean = aText.Contains("b1")
                    Dim bPic As Boolean = aText.Contains("i1")
                    ' Spaces are removed and Bold or Italic appended, so the example above gives
                    ' the style name "ArialNarrowBold".
                    Dim sStyleName As String = sFont.Replace(" ", "")
                    If bBold = True Then sStyleName += "Bold"
                    If bPic = True Then sStyleName += "Italic"

                    ' A new style is created only once per name, and its id is cached so later
                    ' entities with the same font reuse it.
                    If doName.ContainsKey(sStyleName.ToUpper) = False Then doName.Add(sStyleName.ToUpper, StyleAdd(ActDbs, sStyleName, sFont, bBold, bPic))

                    '   Remove Font Override and Apply Text Style ID
                    exTxt.Contents = SupExtStrings.Remove(exTxt.Contents, "\f", ";", True)
                    exTxt.TextStyleId = doName.Item(sStyleName.ToUpper)
                End If
            Next

            '   Commit changes and dispose of the transaction
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Resizes the defined width and height of the selected mtext, including dimension text, to the
    ''' measured text extents times a scale factor.
    ''' </summary>
    Public Sub SetMinSize()
        SetCommandHelp(ActEdt(), "")

        '   Build Selection Filter
        Dim oesTypes As New List(Of TypedValue)
        oesTypes.Add(New TypedValue(CInt(DxfCode.Start), "DIMENSION,MTEXT"))

        ActEdt().WriteMessage(vbLf + "DS> Select Dimensions or Mtext ...")
        Dim selFilter As New SelectionFilter(oesTypes.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt().GetSelection(selFilter)
        If selRes.Status <> PromptStatus.OK Then Exit Sub


        '   Get Scale Factor
        Dim pddSca As New PromptDoubleOptions(vbCrLf + "DS> Scale Factor:")
        ' The default factor of 1.01 leaves a 1% margin. For example, an actual width of 10 gives
        ' a width of 10.1.
        pddSca.DefaultValue = RegGetValue("ToolPac", "AnnMinSiz", "SclFac", 1.01)
        Dim pdrSca As PromptDoubleResult = ActEdt().GetDouble(pddSca)
        If pdrSca.Status <> PromptStatus.OK Then Exit Sub
        ' The factor is saved before any entity changes, so it becomes the next default.
        RegPutValue("ToolPac", "AnnMinSiz", "SclFac", pdrSca.Value)

        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            '   Process each selected object
            For Each entId As ObjectId In selRes.Value.GetObjectIds
                Dim ent As Entity = trans.GetObject(entId, OpenMode.ForRead, False)
                Dim exTxt As MText = Nothing
                If TypeOf (ent) Is Dimension Then
                    exTxt = SupExtDimension.Mtext(CType(ent, Dimension))
                ElseIf TypeOf (ent) Is MText Then
                    exTxt = CType(ent, MText)
                End If
                ' UpgradeOpen is needed because the entity was opened ForRead.
                exTxt.UpgradeOpen()

                ' The defined width and height are set to the measured extents times the scale
                ' factor, so the MText box fits its content.
                exTxt.Width = exTxt.ActualWidth * pdrSca.Value
                exTxt.Height = exTxt.ActualHeight * pdrSca.Value
            Next

            '   Commit changes and dispose of the transaction
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Prompts for annotation objects and returns ids for the non-block ones, followed by the
    ''' attribute references carrying tags the user picks from the selected blocks. Returns an empty
    ''' list on cancel.
    ''' </summary>
    Public Function SelectAnnotation() As List(Of ObjectId)
        Dim lId As New List(Of ObjectId)

        '   Build Selection Filter
        Dim oesTypes As New List(Of TypedValue)
        oesTypes.Add(New TypedValue(CInt(DxfCode.Start), "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE"))

        ActEdt().WriteMessage(vbLf + "DS> Select Annotation Objects ...")
        Dim selFilter As New SelectionFilter(oesTypes.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt().GetSelection(selFilter)
        ' Returning an empty list, not Nothing, lets callers simply test Count.
        If selRes.Status <> PromptStatus.OK Then Return lId


        '   gather All attributes
        Dim lTag As New List(Of String)
        Dim lTagObjId As New List(Of KeyValuePair(Of String, ObjectId))
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each entId As ObjectId In selRes.Value.GetObjectIds
                Dim ent As Entity = trans.GetObject(entId, OpenMode.ForWrite)

                If TypeOf (ent) Is BlockReference Then
                    Dim bRef As BlockReference = CType(ent, BlockReference)
                    ' A block reference without attributes contributes nothing and is not in the
                    ' result.
                    If bRef.AttributeCollection.Count > 0 Then
                        Dim aColl As AttributeCollection = bRef.AttributeCollection
                        For Each aId As ObjectId In aColl
                            Dim aRef As AttributeReference = CType(aId.GetObject(OpenMode.ForRead), AttributeReference)
                            ' The tag list for the choice goes through CheckAdd, while lTagObjId
                            ' keeps every attribute with its tag. Picking one tag therefore brings
                            ' in that attribute from every selected block.
                            CheckAdd(lTag, aRef.Tag)
                            lTagObjId.Add(New KeyValuePair(Of String, ObjectId)(aRef.Tag, aId))
                        Next
                    End If
                Else
                    lId.Add(entId)
                End If
            Next

            trans.Commit()
        End Using

        If lTag.Count > 0 Then
            ' The tags are sorted so the choice list appears in alphabetical order.
            lTag.Sort()
            Dim sSel As String = SelectItem("Select Tags", ToDictionary(lTag, ""), True)
            If IsValid(sSel) = True Then
                ' Chosen tags come back as one string separated by "¦". For example, "NUM¦DESC"
                ' selects both tags.
                Dim aSel As List(Of String) = New List(Of String)(sSel.Split("¦"c))
                For Each kvp As KeyValuePair(Of String, ObjectId) In lTagObjId
                    ' Tags must match exactly, since List.Contains compares whole strings with
                    ' case.
                    If aSel.Contains(kvp.Key) = False Then Continue For
                    lId.Add(kvp.Value)
                Next
            End If

        End If

        ' Non-block entities come first, then attributes in the order their blocks were selected.
        ' Cancelling the tag choice returns only the non-block ids.
        Return lId
    End Function


End Module
