' Provides drawing-editor commands that read and rewrite the text of annotation objects such as
' text, multiline text, multileaders, dimensions, block attributes and tables. Most commands
' follow one path: SelectAnnotation gathers object ids, asking which attribute tags to use when
' blocks are picked. A run of prompts then gathers the options, and one transaction opens each
' object, rewrites its text through SupExtEntity.GetText and SetText, and commits. HandleCopy and
' HandlePaste share a clipboard format of "*handle*" marker lines, each followed by text, so text
' can be edited elsewhere and written back by handle. Several commands keep their last options in
' the registry under the ToolPac key, so the next run offers them as defaults.
Imports Bricscad.EditorInput
Imports Bricscad.Runtime
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.Text.RegularExpressions
Imports System.Text

''' <summary>
''' The module holds no fields, so nothing carries over between commands except registry values.
''' Prompts go through SupExtEditor.ActEdt or AcdApp, and transactions are opened on
''' SupExtDatabase.ActDbs or on the active document's database.
''' </summary>
Public Module AnnCmdUtils

  ''' <summary>
  ''' Rotates, and can also move, a selection of text, multiline text and multileaders to match a
  ''' picked segment. The selection is taken first. The segment prompt then loops, so the Align and
  ''' Move keywords can change the two modes before a pick. Those modes are saved to the registry
  ''' when the loop ends, whether by a pick or a cancel. A successful pick applies the modes to the
  ''' selected objects in one transaction and ends the command.
  ''' </summary>
  Public Sub AlignSegment()
    '//
    ' This command aligns and moves selected annotation objects
    ' relative to a picked segment.
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim strSubKey As String = "AnnAliSeg"
    '//
    ' Create filter for entities
    Dim acSelFil As SelectionFilter
    '//
    Dim acTypFil As New List(Of TypedValue)
    ' DxfCode.Start filters by DXF entity name. TEXT maps to DBText and MULTILEADER to MLeader in
    ' the type tests below, so each selected object falls into one of the three branches.
    acTypFil.Add(New TypedValue(DxfCode.Start, "MTEXT,MULTILEADER,TEXT"))
    '//
    ' Request objects to be selected in the drawing area
    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Annotation Objects ...")
    acSelFil = New SelectionFilter(acTypFil.ToArray)
    ' Only the three filtered types can be selected. Any status other than OK ends the command
    ' before the segment prompt or any registry read.
    Dim acSelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(acSelFil)
    '//
    If acSelRes.Status <> PromptStatus.OK Then Exit Sub
    '//
    Dim blnDone As Boolean = False
    ' Modes saved by earlier runs are read back, with Aligned and Unchanged as defaults. They are
    ' kept as the exact keyword strings because the Select Case tests and the keyword Default
    ' below compare against those strings.
    Dim strAliMod As String = CStr(SupExtRegistry.RegGetValue("ToolPac", strSubKey, "AliMod", "Aligned"))
    Dim strMovMod As String = CStr(SupExtRegistry.RegGetValue("ToolPac", strSubKey, "MovMod", "Unchanged"))
    '//
    Do Until blnDone
      '//
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Alignment [" & strAliMod & "], Move [" & strMovMod & "]", True)
      '//
      Dim acSegEnt As New PromptEntityOptions("DS> Pick Alignment Segment:")
      ' Keywords on the entity prompt let the user type Align or Move instead of picking.
      ' GetEntity then returns PromptStatus.Keyword with the chosen word in StringResult.
      acSegEnt.Keywords.Add("Align")
      acSegEnt.Keywords.Add("Move")
      Dim acSegRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(acSegEnt)
      '//
      If acSegRes.Status = PromptStatus.Keyword Then
        '//
        Select Case acSegRes.StringResult
          '//
          Case "Align"
            '//
            Dim acOptKey As New PromptKeywordOptions("DS> Alignment:")
            acOptKey.Keywords.Add("Aligned")
            acOptKey.Keywords.Add("Unchanged")
            ' The current mode is offered as the default, so Enter keeps it. A prompt that does
            ' not return OK leaves the mode as it was, and the loop asks for the segment again.
            acOptKey.Keywords.Default = strAliMod
            Dim acResKey As PromptResult = SupExtEditor.ActEdt.GetKeywords(acOptKey)
            If acResKey.Status = PromptStatus.OK Then strAliMod = acResKey.StringResult
            '//
          Case "Move"
            '//
            Dim acOptKey As New PromptKeywordOptions("DS> Movement:")
            acOptKey.Keywords.Add("Midpoint")
            acOptKey.Keywords.Add("Perpendicular")
            ' Unchanged matches no Case in the movement branches below, so objects keep their
            ' location while still being rotated if alignment is on.
            acOptKey.Keywords.Add("Unchanged")
            acOptKey.Keywords.Default = strMovMod
            Dim acResKey As PromptResult = SupExtEditor.ActEdt.GetKeywords(acOptKey)
            If acResKey.Status = PromptStatus.OK Then strMovMod = acResKey.StringResult
            '//
        End Select
        '//
      ElseIf acSegRes.Status = PromptStatus.OK Then
        '//
        Dim pntBeg As Point3d
        Dim pntMid As Point3d
        Dim pntEnd As Point3d
        ' The angle is computed by SupGenMath.AngleMath from the midpoint and the snapped
        ' endpoint. It becomes the Rotation of every processed object when the alignment mode is
        ' Aligned.
        Dim dblAng As Double
        '//
        pntEnd = SupExtEditor.ActEdt.Snap("_NEA", acSegRes.PickedPoint)
        pntMid = SupExtEditor.ActEdt.Snap("_MID", pntEnd)
        pntBeg = SupExtEditor.ActEdt.Snap("_END", pntEnd)
        '//
        ' Get segment angle
        dblAng = SupGenMath.AngleMath(pntMid, pntBeg)
        '//
        ' Start the transaction
        '//
        Dim acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        '//
        Using acTrx
          '//
          Dim acObjId As ObjectId
          ' The selected ids were collected before the segment loop and are reused here. Each is
          ' opened for write through the transaction started just above.
          Dim acEntity As Entity
          '//
          ' Get selected objects...
          For Each acObjId In acSelRes.Value.GetObjectIds
            '//
            ' Create an entity from the objectid...
            acEntity = acObjId.GetObject(OpenMode.ForWrite)
            '//
            If TypeOf (acEntity) Is MLeader Then
              ' Get properties
              Dim acMLeader As MLeader = acEntity
              ' The multileader's MText is changed and then assigned back to the MText property
              ' further down. That assignment is what puts the new rotation and location onto the
              ' leader.
              Dim acMText As MText = acMLeader.MText
              ' Make updates to MLeader MText
              If strAliMod = "Aligned" Then acMText.Rotation = dblAng
              ' Handle move option
              Select Case strMovMod
                Case "Midpoint"
                  ' Move entity to segment midpoint
                  acMText.Location = pntMid
                ' Midpoint reuses the single midpoint computed for the segment. Perpendicular asks
                ' Snap for a _PER point from the on-segment point instead.
                Case "Perpendicular"
                  ' Move entity to segment perpendicular
                  acMText.Location = SupExtEditor.ActEdt.Snap("_PER", pntEnd)
              End Select
              'Update MLeader
              acMLeader.MText = acMText
            ElseIf TypeOf (acEntity) Is MText Then
              ' Get properties
              Dim acMText As MText = acEntity
              ' Make updates to Info text
              If strAliMod = "Aligned" Then acMText.Rotation = dblAng
              ' Multiline text is changed in place, and its Location is the point that gets moved.
              Select Case strMovMod
                Case "Midpoint"
                  acMText.Location = pntMid
                Case "Perpendicular"
                  acMText.Location = SupExtEditor.ActEdt.Snap("_PER", pntEnd)
              End Select
            ElseIf TypeOf (acEntity) Is DBText Then
              ' Get properties
              Dim acDBText As DBText = acEntity
              ' Make updates to Info text
              If strAliMod = "Aligned" Then acDBText.Rotation = dblAng
              ' Single-line text is moved through Position rather than Location, and its Rotation
              ' takes the same segment angle.
              Select Case strMovMod
                Case "Midpoint"
                  acDBText.Position = pntMid
                Case "Perpendicular"
                  acDBText.Position = SupExtEditor.ActEdt.Snap("_PER", pntEnd)
              End Select
            End If
            '//
          Next
          ' One commit covers all selected objects. An exception before this point leaves the
          ' Using block without a commit, so no object is changed.
          acTrx.Commit()
          '//
        End Using
        ' A completed pick ends the loop. Any status other than Keyword, OK or Cancel leaves
        ' blnDone false, so the segment prompt appears again.
        blnDone = True
        '//
      ElseIf acSegRes.Status = PromptStatus.Cancel Then
        blnDone = True
      End If
      '//
    Loop
    '//
    SupExtRegistry.RegPutValue("ToolPac", strSubKey, "AliMod", strAliMod)
    SupExtRegistry.RegPutValue("ToolPac", strSubKey, "MovMod", strMovMod)
    '//
  End Sub

  ''' <summary>
  ''' Changes the letter case of the text of objects chosen through SelectAnnotation, offering
  ''' Upper, Lower, Sentence and Title. The last choice is stored under AnnChgCas as the next
  ''' default. SupExtStrings.CaseString turns the keyword into a method number, which ToCase then
  ''' applies to each object's text in a single transaction.
  ''' </summary>
  Public Sub CaseChange()
    '//
    ' This command supports changing the case of selected annotation objects
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim lstIdsSelected As List(Of ObjectId) = SelectAnnotation()
    '//
    If lstIdsSelected.Count = 0 Then Exit Sub
    '//
    Dim acOptKey As New PromptKeywordOptions(vbCrLf & "DS> Change to:")
    acOptKey.Keywords.Add("Upper")
    acOptKey.Keywords.Add("Lower")
    acOptKey.Keywords.Add("Sentence")
    acOptKey.Keywords.Add("Title")
    acOptKey.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "AnnChgCas", "StrCas", "Upper"))
    Dim acResKey As PromptResult = SupExtEditor.ActEdt.GetKeywords(acOptKey)
    If acResKey.Status <> PromptStatus.OK Then Exit Sub
    ' The choice is saved as soon as it is made, before any object is changed, so it persists even
    ' if a later step fails.
    SupExtRegistry.RegPutValue("ToolPac", "AnnChgCas", "StrCas", acResKey.StringResult)
    Dim intCasMth As Integer = SupExtStrings.CaseString(acResKey.StringResult)
    '//
    ' Now get annotation objects and handle case
    '//
    Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      '//
      For Each acObjId As ObjectId In lstIdsSelected
        '//
        Dim acEntity As Entity = acTrx.GetObject(acObjId, OpenMode.ForWrite)
        '//
        Dim strText As String = SupExtEntity.GetText(acEntity, True)
        '//
        If SupExtStrings.IsValid(strText) Then
          Dim strResult As String = SupExtStrings.ToCase(strText, intCasMth)
          ' Case conversion runs over the whole string, formatting codes included, so it may fold
          ' the paragraph code \P to \p and \A1; to \a1;. These two replacements put just those
          ' codes back in upper case. For example, "LINE\PTWO" lowered to "line\ptwo" comes back
          ' as "line\Ptwo".
          strResult = strResult.Replace("\p", "\P")
          strResult = strResult.Replace("\a1;", "\A1;")
          ' SetText writes the converted string back to the entity it was read from. Objects whose
          ' text fails SupExtStrings.IsValid are not rewritten.
          SupExtEntity.SetText(acEntity, strResult)
        End If
      Next
      '//
      acTrx.Commit()
      '//
    End Using
    '//
  End Sub

  ''' <summary>
  ''' Counts how often each word appears across the selected annotation and shows the tally in a
  ''' two-column grid. Text is trimmed and upper-cased before it is split on single spaces, so
  ''' "Door" and "DOOR" count as the same word. The SortedDictionary returns the words in sorted
  ''' order. For example, "WALL DOOR DOOR" gives DOOR 2 followed by WALL 1.
  ''' </summary>
  Public Sub CountOccurances()
    '//
    ' This command supports counting of individual words in selected annotation objects
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim lstIdsSelected As List(Of ObjectId) = SelectAnnotation()
    '//
    If lstIdsSelected.Count = 0 Then Exit Sub
    '//
    Dim dctWordCnt As New SortedDictionary(Of String, Integer)
    '//
    Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      '//
      For Each acObjId As ObjectId In lstIdsSelected
        '//
        Dim acEntity As Entity = acTrx.GetObject(acObjId, OpenMode.ForWrite)
        '//
        Dim strText As String = SupExtEntity.GetText(acEntity, False).Trim.ToUpper
        '//
        If SupExtStrings.IsValid(strText) Then
          '//
          Dim lstWords As New List(Of String)(strText.Split(" "c))
          '//
          For Each strWord As String In lstWords
            ' A word seen for the first time starts at 1, and later sightings read, increment and
            ' store its count. The dictionary therefore holds one entry for each distinct
            ' upper-cased word.
            If Not dctWordCnt.ContainsKey(strWord) Then
              dctWordCnt.Add(strWord, 1)
            Else
              Dim intCount As Integer = dctWordCnt(strWord)
              intCount += 1
              dctWordCnt(strWord) = intCount
            End If
          Next
          '//
        End If
      Next
      '//
      acTrx.Commit()
      '//
    End Using
    '//
    Using dgvTable As New DataGridView
      '//
      With dgvTable
        '//
        .AllowUserToAddRows = False
        ' The grid only carries rows to SupExtDataGrid.PromptOutput. User-added rows and row
        ' headers are switched off, so it holds just the word and count columns, and the Using
        ' block disposes it once output returns.
        .RowHeadersVisible = False
        '//
        .Columns.Add("COL001", "Word")
        .Columns.Add("COL002", "Count")
        '//
        For Each kvp As KeyValuePair(Of String, Integer) In dctWordCnt
          ' Rows are added in the dictionary's sorted key order, so the output is ordered by word
          ' rather than by count.
          .Rows.Add(kvp.Key, kvp.Value)
        Next
        '//
        SupExtDataGrid.PromptOutput(dgvTable)
        '//
      End With
      '//
    End Using
    '//
  End Sub

  ''' <summary>
  ''' Reports a word total for the selection, gathering every word, repeats included, into one list.
  ''' </summary>
  Public Sub CountWords()
    '//
    ' This command supports counting of total words in selected annotation objects
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim lstIdsSelected As List(Of ObjectId) = SelectAnnotation()
    '//
    If lstIdsSelected.Count = 0 Then Exit Sub
    '//
    Dim lstWordCnt As New List(Of String)
    '//
    Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      '//
      For Each acObjId As ObjectId In lstIdsSelected
        '//
        Dim acEntity As Entity = acTrx.GetObject(acObjId, OpenMode.ForWrite)
        '//
        Dim strText As String = SupExtEntity.GetText(acEntity, False).Trim.ToUpper
        '//
        If SupExtStrings.IsValid(strText) Then
          '//
          Dim lstWords As New List(Of String)(strText.Split(" "c))
          '//
          For Each strWord As String In lstWords
            ' Every token from the split is added, duplicates included, so the reported total is
            ' the sum of tokens over all objects. For example, "A B" and "A C D" give a total of
            ' 5.
            lstWordCnt.Add(strWord)
          Next
          '//
        End If
      Next
      '//
      acTrx.Commit()
      '//
    End Using
    '//
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of " & CStr(lstWordCnt.Count) & " words", True)
    '//
  End Sub

  ''' <summary>
  ''' Copies the text of annotation objects to the Windows clipboard in the order they are picked,
  ''' one line per object or per block attribute. A single read transaction stays open across the
  ''' pick loop, so each picked object can be highlighted as it is taken and unhighlighted at the
  ''' end. Picking stops at the first prompt that returns anything other than OK.
  ''' </summary>
  Public Sub CopyClip()
    '//
    ' This sub supports user selection of 
    ' Dimension
    ' MText
    ' MLeader
    ' DBText and AttributeReference objects
    ' to be written to windows clipboard in order picked
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim strText As String = ""
    '//
    Dim blnContinue As Boolean = True
    ' The ids of picked objects are kept only so they can be unhighlighted once picking ends.
    Dim lstIdsPicked As New List(Of ObjectId)
    '//
    ' Request objects to be selecte in the drawing area
    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Pick annotation objects in order desired ...")
    '//
    Using acTrx1 As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      '//
      ' Request for object to be selected in the drawing area
      Dim acObjEnt As New PromptEntityOptions(vbCrLf & "DS> Select Annotation Object:")
      acObjEnt.SetRejectMessage(vbCrLf & "Select only supported annotation objects !!!")
      ' BlockReference, MText, DBText and MLeader are allowed only as exact classes. Dimension is
      ' passed with False, so derived kinds such as rotated and aligned dimensions are accepted as
      ' well. Other objects get the reject message set above.
      acObjEnt.AddAllowedClass(GetType(BlockReference), True)
      acObjEnt.AddAllowedClass(GetType(Teigha.DatabaseServices.Dimension), False)
      acObjEnt.AddAllowedClass(GetType(MText), True)
      acObjEnt.AddAllowedClass(GetType(DBText), True)
      acObjEnt.AddAllowedClass(GetType(MLeader), True)
      ' Objects on locked layers may be picked, since this command only reads them.
      acObjEnt.AllowObjectOnLockedLayer = True
      acObjEnt.AllowNone = False
      '//
      Do While blnContinue
        Dim acSelRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(acObjEnt)
        If acSelRes.Status = PromptStatus.OK Then
          '//
          Dim acObjRec As Teigha.DatabaseServices.Entity = acTrx1.GetObject(acSelRes.ObjectId, _
                                                                            OpenMode.ForRead)
          '//
          If TypeOf (acObjRec) Is BlockReference Then
            '//
            Dim acPrtRef As BlockReference = acObjRec
            ' Each attribute of the block adds its own line, in attribute-collection order. A
            ' block without attributes adds no text but is still highlighted and recorded.
            For Each acAttRef In acPrtRef.AttributeCollection
              Dim acAttId As ObjectId = acAttRef
              Dim acAttObj As AttributeReference = acAttId.GetObject(OpenMode.ForRead)
              strText &= acAttObj.TextString & vbCrLf
            Next
            '//
          ElseIf TypeOf (acObjRec) Is Dimension Then
            '//
            Dim acDimObj As Teigha.DatabaseServices.Dimension = acObjRec
            ' DimensionText is the dimension's override text rather than its measured value, so a
            ' dimension without an override adds an empty line.
            strText &= acDimObj.DimensionText & vbCrLf
            '//
          ElseIf TypeOf (acObjRec) Is MText Then
            '//
            Dim acMtxObj As MText = acObjRec
            ' MText.Text is the text without formatting codes, unlike Contents, so the clipboard
            ' receives plain text.
            strText &= acMtxObj.Text & vbCrLf
            '//
          ElseIf TypeOf (acObjRec) Is DBText Then
            '//
            Dim acAttRef As DBText = acObjRec
            strText &= acAttRef.TextString & vbCrLf
            '//
          ElseIf TypeOf (acObjRec) Is MLeader Then
            '//
            Dim acMldObj As MLeader = acObjRec
            ' A multileader adds the plain text of its MText content.
            strText &= acMldObj.MText.Text & vbCrLf
            '//
          End If
          '//
          lstIdsPicked.Add(acSelRes.ObjectId)
          '//
          acObjRec.Highlight()
          '//
        Else
          ' Any non-OK result ends picking, and the text gathered so far is still copied.
          blnContinue = False
        End If
      Loop
      '//
      If SupExtStrings.IsValid(strText) Then
        ' The clipboard is written only when the gathered text passes SupExtStrings.IsValid;
        ' otherwise it keeps its previous content.
        My.Computer.Clipboard.SetText(strText)
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Annotation copied to windows clipboard, ready to paste.")
      End If
      '//
      ' Unhighlight previously selected objects
      For Each acObjId As ObjectId In lstIdsPicked
        ' Unhighlighting runs inside the same transaction that read the objects, after the
        ' clipboard step, so every picked object returns to normal display.
        Dim acPrevSel As Entity = acTrx1.GetObject(acObjId, OpenMode.ForRead)
        acPrevSel.Unhighlight()
      Next
      '//
    End Using
  End Sub

  ''' <summary>
  ''' Opens the text of one picked object in the GenTextEdit dialog and writes the edited text back.
  ''' Paragraph codes \P become CrLf for the text box and are restored on return, so "A\PB" shows as
  ''' two lines and returns as "A\PB". When the box content fails IsValid the object is left
  ''' unchanged, although the transaction still commits.
  ''' </summary>
  Public Sub EditContents()
    '//
    ' This command supports editing the contents/characteristics of selected
    ' annotation objects.
    '//
    Dim acObjEnt As New PromptEntityOptions(vbLf & "DS> Pick Annotation to Edit:")
    '//
    Dim acTypFil As New List(Of TypedValue)
    acTypFil.Add(New TypedValue(DxfCode.Start, "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE"))
    '//
    Dim acEntSel As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(acObjEnt)
    If acEntSel.Status = PromptStatus.OK Then
      '//
      Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        '//
        Dim acEntity As Entity = acEntSel.ObjectId.GetObject(OpenMode.ForWrite)
        '//
        Dim strText As String = SupExtEntity.GetText(acEntity, True).Replace("\P", vbCrLf)
        '//
        Dim frmTxtMln As New GenTextEdit
        frmTxtMln.TxtBox.Text = strText
        ' The dialog is shown modally, so the text box is read only after it has closed.
        Bricscad.ApplicationServices.Application.ShowModalDialog(frmTxtMln)
        If SupExtStrings.IsValid(frmTxtMln.TxtBox.Text) Then
          strText = frmTxtMln.TxtBox.Text.Replace(vbCrLf, "\P")
          SupExtEntity.SetText(acEntity, strText)
        End If
        '//
        acTrx.Commit()
        '//
      End Using
      '//
    End If
    '//
  End Sub

  ''' <summary>
  ''' Draws a line from a picked base point to each selected annotation whose text contains the find
  ''' string. The selection returns handles as Long values, which are turned back into ObjectIds
  ''' inside the transaction. Each object supplies its text lines and a reference point, and a match
  ''' appends a new Line to the current space. A progress counter advances once per object, matched
  ''' or not.
  ''' </summary>
  Public Sub FindWithLine()
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    ' Request objects to be selected in the drawing area
    Dim lngIds As List(Of Long) = _
      AcdApp.PmtGetSelection("DS> Select Annotation Objects ...", New Short() {0}, _
                       New String() {"DIMENSION,INSERT,MULTILEADER,MTEXT,TEXT"})
    '//
    If lngIds.Count = 0 Then Exit Sub
    '//
    ' Request Find String
    Dim strSearch As String = ""
    ' Cancelling the find string or the base point ends the command before any object is opened or
    ' the progress display starts.
    If Not AcdApp.PmtGetString("DS> Find String: ", "", strSearch) Then Exit Sub
    '//
    ' Get Base Point 
    Dim pntBseRef As New GenTypeDef.PointXYZ
    Dim pntBasePt As New GenTypeDef.PointXYZ
    If Not AcdApp.PmtGetPoint("DS> Base Point: ", pntBseRef, pntBasePt, False, False) Then Exit Sub
    '//
    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", lngIds.Count)
    '//
    ' Start the transaction
    '//
    Dim acDbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    ' The current space record is opened for write once, so every connecting line lands in the
    ' space that was current when the command ran.
    Using acTrx As Transaction = acDbs.TransactionManager.StartTransaction
      '//
      Dim acBlkTblRec As BlockTableRecord = _
      acTrx.GetObject(acDbs.CurrentSpaceId, OpenMode.ForWrite)
      '//
      For Each longId As Long In lngIds
        '//
        Dim pntSbjPnt As New Point3d
        ' These are created fresh for each object, so text from one object never counts toward
        ' another object's match.
        Dim lstMthLns As New List(Of String)
        '//
        Dim acObjId As ObjectId
        Dim acEntity As Entity
        ' The Long handle from the selection is resolved to an ObjectId in the active database.
        ' False asks that no id be created when the handle is not found.
        acObjId = acDbs.GetObjectId(False, New Handle(longId), 0)
        acEntity = acTrx.GetObject(acObjId, OpenMode.ForRead)
        '//
        If TypeOf (acEntity) Is BlockReference Then
          Dim acPrtRef As BlockReference = acEntity
          ' A block matches if any of its attributes contains the find string. The line then runs
          ' to the block's insertion point, not to the attribute.
          For Each acAttRef In acPrtRef.AttributeCollection
            Dim acAttId As ObjectId = acAttRef
            Dim acAttObj As AttributeReference = acAttId.GetObject(OpenMode.ForRead)
            lstMthLns.Add(acAttObj.TextString)
          Next
          pntSbjPnt = acPrtRef.Position
        ElseIf TypeOf (acEntity) Is Dimension Then
          Dim acDimObj As Teigha.DatabaseServices.Dimension = acEntity
          lstMthLns.Add(acDimObj.DimensionText)
          ' For dimensions only the override text is searched, and the line ends at the text
          ' position.
          pntSbjPnt = acDimObj.TextPosition
        ElseIf TypeOf (acEntity) Is MText Then
          Dim acMtxEnt As MText = acEntity
          lstMthLns.Add(acMtxEnt.Text)
          pntSbjPnt = acMtxEnt.Location
        ElseIf TypeOf (acEntity) Is DBText Then
          Dim acAttEnt As DBText = acEntity
          lstMthLns.Add(acAttEnt.TextString)
          pntSbjPnt = acAttEnt.Position
        Else  ' Assuming Mleader
          ' Anything not handled above is read through a late-bound MText property. With the
          ' selection filter, that leaves MULTILEADER objects.
          Dim acMldObj As MText = CallByName(acEntity, "MText", CallType.Get, Nothing)
          lstMthLns.Add(acMldObj.Text)
          pntSbjPnt = acMldObj.Location
        End If
        '//
        ' Evaluate entity
        Dim blnMatch As Boolean = False
        ' The first matching line stops the search, so an object gets at most one connecting line
        ' however many attributes match. Regex.IsMatch with default options is case-sensitive, so
        ' "Door" does not find "DOOR".
        For Each strMthLn As String In lstMthLns
          ' The find string is matched as plain text, not as a regular expression.
          If Regex.IsMatch(strMthLn, Regex.Escape(strSearch)) Then
            blnMatch = True
            Exit For
          End If
        Next
        '//
        If blnMatch Then
          ' Draw connecting line
          Dim pntSid1 As New Point3d(pntBasePt.X, pntBasePt.Y, pntBasePt.Z)
          ' The line runs from the picked base point to the subject's reference point, copying the
          ' PointXYZ fields into a Point3d.
          Dim pntSid2 As New Point3d(pntSbjPnt.X, pntSbjPnt.Y, pntSbjPnt.Z)
          Dim acLinEnt As New Line(pntSid1, pntSid2)
          ' SetDatabaseDefaults gives the new line the database's current layer, color and similar
          ' settings. The line must then be appended to the space and registered with the
          ' transaction so the commit keeps it.
          acLinEnt.SetDatabaseDefaults(acDbs)
          acBlkTblRec.AppendEntity(acLinEnt)
          acTrx.AddNewlyCreatedDBObject(acLinEnt, True)
        End If
        '//
        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        '//
      Next
      '//
      acTrx.Commit()
      '//
    End Using
    '//
    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
    '//
  End Sub

  ''' <summary>
  ''' Writes the text of annotation objects to the clipboard in the marker format that HandlePaste
  ''' reads back: a line "*handle*" holding the decimal handle value, followed by the object's text.
  ''' The All keyword scans the block table records. Normal uses a filtered selection instead. The
  ''' echoed count is half the number of list entries, because each object or attribute adds one
  ''' marker and one text entry.
  ''' </summary>
  Public Sub HandleCopy()
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim acObjIdCol As New ObjectIdCollection
    '//
    Dim strSelMth As String = AcdApp.PmtGetKeyWord("DS> Selection Method ", "All Normal", "Normal", False)
    '//
    If strSelMth = "All" Then
      ' These names are compared exactly with GetType.Name. Dimensions are caught separately below
      ' by any type name containing DIMENSION, such as RotatedDimension or AlignedDimension.
      Dim strAnnCol As New List(Of String)(New String() _
        {"BlockReference", "DBText", "MLeader", "MText", "Table"})
      '//
      Dim acDbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
      '//
      Using acTrx As Transaction = acDbs.TransactionManager.StartTransaction
        '//
        ' Collect all blockreference contained annotation
        Dim acBlkTbl As BlockTable = acDbs.BlockTableId.GetObject(OpenMode.ForRead)
        '//
        For Each acObjId As ObjectId In acBlkTbl
          Dim acBlkTblRec As BlockTableRecord = acTrx.GetObject(acObjId, OpenMode.ForRead)
          ' Block records whose names start with *D are skipped, since those are the anonymous
          ' blocks holding dimension geometry. Model space, paper spaces and named block
          ' definitions are all scanned, so annotation inside block definitions is collected too.
          If Not acBlkTblRec.Name.StartsWith("*D") Then
            For Each acEntId As ObjectId In acBlkTblRec
              Dim acEnt As Entity = acTrx.GetObject(acEntId, OpenMode.ForRead)
              If acEnt.GetType.Name.ToUpper.Contains("DIMENSION") Then
                acObjIdCol.Add(acEntId)
              ElseIf strAnnCol.Contains(acEnt.GetType.Name) Then
                acObjIdCol.Add(acEntId)
              End If
            Next
          End If
        Next
        '//
      End Using
      '//
    Else
      ' Normal mode filters on DXF names that mirror the All list, with ACAD_TABLE standing for
      ' tables. A selection that does not return OK leaves the collection empty, so nothing is
      ' copied and no count is echoed.
      Dim acSelFilTyp(0) As TypedValue
      Dim strObjTypLst As String = "ACAD_TABLE,DIMENSION,INSERT,MTEXT,TEXT,MULTILEADER"
      acSelFilTyp.SetValue(New TypedValue(CInt(DxfCode.Start), strObjTypLst), 0)
      Dim acSelFil As New SelectionFilter(acSelFilTyp)
      Dim acSetRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(acSelFil)
      If acSetRes.Status = PromptStatus.OK Then
        acObjIdCol = New ObjectIdCollection(acSetRes.Value.GetObjectIds)
      End If
    End If
    '//
    If acObjIdCol.Count > 0 Then
      Dim lstClpStr As New List(Of String)
      '//
      Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        For Each acObjId As ObjectId In acObjIdCol
          Dim acEnt As Entity = acTrx.GetObject(acObjId, OpenMode.ForRead, False)
          ' Table derives from BlockReference, so this exact name test is what sends tables on to
          ' their own branch. Each attribute with non-blank text gets a marker carrying the
          ' attribute's own handle, so HandlePaste writes back to the attribute rather than to the
          ' block.
          If acEnt.GetType.Name = "BlockReference" Then
            Dim acBlkRef As BlockReference = acEnt
            If acBlkRef.AttributeCollection.Count > 0 Then
              For Each acAttRefId As ObjectId In acBlkRef.AttributeCollection
                Dim acAttRef As AttributeReference = acAttRefId.GetObject(OpenMode.ForWrite)
                If SupExtStrings.IsValid(acAttRef.TextString.Trim) Then
                  lstClpStr.Add("*" & acAttRef.Handle.Value & "*")
                  lstClpStr.Add(acAttRef.TextString)
                End If
              Next
            End If
          ElseIf TypeOf (acEnt) Is Teigha.DatabaseServices.Dimension Then
            Dim acDim As Teigha.DatabaseServices.Dimension = acEnt
            Dim strDim As String = acDim.DimensionText
            If SupExtStrings.IsValid(strDim) Then
              ' Text containing <>, the placeholder for the measured value, is skipped, as is
              ' override text failing IsValid. Only dimensions whose text fully replaces the
              ' measurement are copied.
              If Not strDim.Contains("<>") Then
                lstClpStr.Add("*" & acDim.Handle.Value & "*")
                lstClpStr.Add(acDim.DimensionText)
              End If
            End If
          ElseIf TypeOf (acEnt) Is MText Then
            Dim acMtxEnt As MText = acEnt
            ' MText is copied as plain Text, so formatting codes are not carried over. On paste,
            ' HandlePaste turns CrLf back into \P.
            lstClpStr.Add("*" & acMtxEnt.Handle.Value & "*")
            lstClpStr.Add(acMtxEnt.Text)
          ElseIf TypeOf (acEnt) Is Table Then
            ' A table is flattened into one entry, with the cells of a row joined by " | " and the
            ' rows joined by CrLf. For example, a 2 by 2 table A,B / C,D becomes "A | B" and "C |
            ' D" on two lines. HandlePaste splits the text the same way, reading cell text
            ' unformatted through FormatOptionNone.
            Dim acTbl As Table = acEnt
            '//
            Dim strTblTxt As String = ""
            '//
            Dim intRowQty As Integer = acTbl.Rows.Count
            Dim intColQty As Integer = acTbl.Columns.Count
            '//
            For r As Long = 0 To intRowQty - 1
              '//
              Dim strRowTxt As String = ""
              '//
              For c As Long = 0 To intColQty - 1
                '//
                If c > 0 AndAlso c < intColQty Then strRowTxt &= " | "
                '//
                strRowTxt &= acTbl.Cells(r, c).GetTextString(FormatOption.FormatOptionNone)
                '//
              Next
              '//
              strTblTxt &= IIf(r > 0, vbCrLf, "")
              ' The CrLf goes before every row except the first, so the entry ends without a
              ' trailing line break.
              strTblTxt &= strRowTxt
              '//
            Next
            lstClpStr.Add("*" & acTbl.Handle.Value & "*")
            lstClpStr.Add(strTblTxt)
          ElseIf TypeOf (acEnt) Is DBText Then
            Dim acDbt As DBText = acEnt
            lstClpStr.Add("*" & acDbt.Handle.Value & "*")
            lstClpStr.Add(acDbt.TextString)
          Else
            ' Anything not handled above is read through a late-bound MText property; in both
            ' selection modes that leaves multileaders. The marker uses the multileader's own
            ' handle.
            Dim acMtxEnt As MText = CallByName(acEnt, "MText", CallType.Get, Nothing)
            lstClpStr.Add("*" & acEnt.Handle.Value & "*")
            lstClpStr.Add(acMtxEnt.Text)
          End If
        Next
        '//
        acTrx.Commit()
        '//
      End Using
      '//
      My.Computer.Clipboard.Clear()
      '//
      If lstClpStr.Count > 0 Then
        ' The clipboard was cleared just above, even when nothing is copied. AppendLine ends each
        ' entry with Environment.NewLine, which HandlePaste normalizes when it splits.
        Dim strCnt As New StringBuilder(10000)
        For Each strLine As String In lstClpStr
          strCnt.AppendLine(strLine)
        Next
        '//
        Dim strTmp As String = strCnt.ToString
        My.Computer.Clipboard.SetText(strTmp)
        '//
      End If
      '//
      SupExtEditor.EchoString(SupExtEditor.ActEdt, _
          "DS> (" & (lstClpStr.Count \ 2).ToString & ") Annotation Objects Copied to Clipboard", True)
      '//
    End If
    '//
  End Sub

  ''' <summary>
  ''' Reads clipboard text in the HandleCopy format and writes each block of text back to the object
  ''' whose handle precedes it. The text is first parsed into a handle-to-text dictionary. One
  ''' transaction then resolves each handle and sets the text according to the object's type. An
  ''' object that fails to resolve or update is counted as an error and skipped, while the others
  ''' are still committed.
  ''' </summary>
  Public Sub HandlePaste()
    '//
    ' Press CTL-Z to undo this operation immediately if this type of change is not desired
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    If My.Computer.Clipboard.ContainsText Then
      '//
      Dim strClpBd As String = My.Computer.Clipboard.GetText.TrimEnd(CChar(vbCr), CChar(vbLf)).Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
      '//
      Dim lstClpBd As New List(Of String)(strClpBd.Split(CChar(vbCr)))
      '//
      Dim intObjId As Integer = 0
      ' Line endings were normalized to CR before the split, so CrLf, LF or CR clipboard text all
      ' yield the same lines. Trailing breaks were trimmed, so no empty last line is added.
      ' intObjId holds the handle being collected and strHdlTxt its text so far.
      Dim strHdlTxt As String = ""
      Dim dctHndTxt As New Dictionary(Of Integer, String)
      '//
      For Each strLine As String In lstClpBd
        ' Clipboard text from HandleCopy arrives as marker lines "*handle*", each followed by that
        ' object's text lines. A line that both starts and ends with an asterisk is read as a
        ' marker only if it holds an Integer; any other such line is text.
        Dim intHdlVal As Integer
        If strLine.StartsWith("*") AndAlso strLine.EndsWith("*") AndAlso strLine.Length > 1 AndAlso Integer.TryParse(strLine.Substring(1, strLine.Length - 2), intHdlVal) Then
          ' A new marker closes the text gathered for the previous handle, so each handle receives
          ' the lines that follow its marker up to the next marker, joined with CrLf.
          If intObjId > 0 AndAlso SupExtStrings.IsValid(strHdlTxt) Then
            dctHndTxt.Add(intObjId, strHdlTxt)
            strHdlTxt = ""
          End If
          ' From here on, text lines are attributed to this handle.
          intObjId = intHdlVal
        Else
          strHdlTxt &= IIf(SupExtStrings.IsValid(strHdlTxt), vbCrLf, "")
          strHdlTxt &= strLine
        End If
      Next
      ' The last object is stored after the loop, because no further marker closes it.
      If intObjId > 0 Then dctHndTxt.Add(intObjId, strHdlTxt)
      '//
      Dim intErrCnt As Integer = 0
      '//
      Dim acDbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
      Using acTrx As Transaction = acDbs.TransactionManager.StartTransaction
        '//
        For Each kvp As KeyValuePair(Of Integer, String) In dctHndTxt
          ' Keys were parsed as Integer and are widened to Long here for the Handle constructor.
          Dim lngHdlId As Long = kvp.Key
          Dim strPstTxt As String = kvp.Value
          ' The Try covers resolving and updating a single object. A handle that does not resolve,
          ' an erased object (openErased is False) or text that does not fit a table only adds to
          ' intErrCnt.
          Try
            Dim acObjId As ObjectId = acDbs.GetObjectId(False, New Handle(lngHdlId), 0)
            Dim acEntity As Entity = acTrx.GetObject(acObjId, OpenMode.ForWrite, False)
            ' Attribute handles come from HandleCopy's block branch, so attributes are updated
            ' directly rather than through their block.
            If TypeOf (acEntity) Is AttributeReference Then
              ' AttributeReference of BlockReference
              Dim acAttRef As AttributeReference = acEntity
              acAttRef.TextString = strPstTxt
            ElseIf TypeOf (acEntity) Is Teigha.DatabaseServices.Dimension Then
              Dim acDimEnt As Teigha.DatabaseServices.Dimension = acEntity
              ' The pasted text becomes the dimension's override text, replacing any override that
              ' was there.
              acDimEnt.DimensionText = strPstTxt
            ElseIf TypeOf (acEntity) Is MText Then
              Dim acMtxEnt As MText = acEntity
              ' CrLf is turned into \P, so multi-line text keeps its paragraph breaks in Contents.
              acMtxEnt.Contents = strPstTxt.Replace(vbCrLf, "\P")
            ElseIf TypeOf (acEntity) Is Table Then
              Dim acTbl As Table = acEntity
              Dim intRowQty As Integer = acTbl.Rows.Count
              Dim intColQty As Integer = acTbl.Columns.Count
              '//
              Dim lstInsTxt As New List(Of String)(strPstTxt.Split(New String() {vbCrLf}, StringSplitOptions.None))
              '//
              For r As Integer = 0 To intRowQty - 1
                ' Rows come from the CrLf-joined lines, and cells from "|" once " | " is
                ' collapsed. Text with fewer rows or cells than the table makes the index throw,
                ' and the object is counted as an error.
                Dim strInpTxt As String = lstInsTxt(r).Replace(" | ", "|")
                Dim lstChar As New List(Of String)(strInpTxt.Split(CChar("|")))
                For c As Integer = 0 To intColQty - 1
                  ' Extra lines or cells beyond the table's size are ignored, because the loops
                  ' run over the table's own row and column counts.
                  acTbl.SetTextString(r, c, lstChar(c))
                Next
              Next
            ElseIf TypeOf (acEntity) Is DBText Then
              Using acAttRef As DBText = acEntity
                ' Single-line text takes the pasted text as it is, with no \P conversion.
                acAttRef.TextString = strPstTxt
              End Using
            Else
              Using acMtxEnt As MText = CallByName(acEntity, "MText", CallType.Get, Nothing)
                acMtxEnt.Contents = strPstTxt
                ' The changed MText is assigned back through the same late-bound property, so the
                ' multileader takes the new content.
                CallByName(acEntity, "MText", CallType.Let, acMtxEnt)
              End Using
            End If
          Catch ex As Exception
            ' The exception is discarded once it is counted, and the echo below reports only the
            ' total.
            intErrCnt += 1
          End Try
        Next
        '//
        acTrx.Commit()
        '//
      End Using
      '//
      SupExtEditor.EchoString(SupExtEditor.ActEdt, _
        "DS> (" & intErrCnt.ToString & ") Errors Occurred During Paste !!!", True)
      '//
    Else
      ' Clipboard content that is not text stops the command with a message box and changes
      ' nothing.
      MsgBox("Clipboard Does Not Contain Text", MsgBoxStyle.Exclamation, "HandleTrans")
    End If
    '//
  End Sub

  ''' <summary>
  ''' Places repeated copies of a numeric multiline text, each showing the original number plus a
  ''' growing offset, wrapped in a stored prefix and suffix. One run either changes a setting
  ''' through the Prefix, Suffix or Increment keyword and ends, or, after a pick, loops
  ''' copy-and-drag. The loop ends when a drag is not completed or the text is not numeric. Settings
  ''' live in the registry under AnnIncCpy.
  ''' </summary>
  Public Sub IncrementCopy()
    '//
    ' This command supports decrementing or incrementing of selected numeric annotation objects
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim strRegKey As String = "AnnIncCpy"
    ' The stored defaults are an empty prefix, an empty suffix and an increment of 1.
    Dim strPreStr As String = CStr(SupExtRegistry.RegGetValue("ToolPac", strRegKey, "PreStr", ""))
    Dim strSufStr As String = CStr(SupExtRegistry.RegGetValue("ToolPac", strRegKey, "SufStr", ""))
    Dim intIncVal As Integer = CInt(SupExtRegistry.RegGetValue("ToolPac", strRegKey, "IncVal", 1))
    SupExtEditor.EchoString(SupExtEditor.ActEdt, _
        String.Format("DS> Prefix:[{0}], Suffix:[{1}], Increment:[{2}]", strPreStr, strSufStr, intIncVal), True)
    '//
    ' Create new prompt options
    Dim acObjEnt As New PromptEntityOptions(vbCrLf & "DS> Select Numeric Annotation:")
    acObjEnt.SetRejectMessage(vbCrLf & "Select only Mtext objects !!!")
    acObjEnt.AddAllowedClass(GetType(MText), True)
    acObjEnt.AllowNone = False
    '//
    acObjEnt.Keywords.Add("Prefix")
    acObjEnt.Keywords.Add("Suffix")
    acObjEnt.Keywords.Add("Increment")
    '//
    Dim acObjRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(acObjEnt)
    ' A keyword answer changes one setting and the command ends without copying. The new value is
    ' saved and applies to the next run.
    If acObjRes.Status = PromptStatus.Keyword Then
      '//
      Select Case acObjRes.StringResult
        '//
        Case "Prefix"
          Dim acPromptStringOptions1 As New PromptStringOptions(vbCrLf & "DS> Prefix (Enter for none):")
          Dim acPromptStringResult1 As PromptResult = SupExtEditor.ActEdt.GetString(acPromptStringOptions1)
          ' Only an OK result stores the new prefix. Pressing Enter returns an empty string, which
          ' clears the prefix.
          If acPromptStringResult1.Status = PromptStatus.OK Then
            strPreStr = acPromptStringResult1.StringResult
            SupExtRegistry.RegPutValue("ToolPac", strRegKey, "PreStr", strPreStr)
          End If
          '//
        Case "Suffix"
          Dim acPromptStringOptions As New PromptStringOptions(vbCrLf & "DS> Suffix (Enter for none):")
          Dim acPromptStringResult As PromptResult = SupExtEditor.ActEdt.GetString(acPromptStringOptions)
          If acPromptStringResult.Status = PromptStatus.OK Then
            strSufStr = acPromptStringResult.StringResult
            SupExtRegistry.RegPutValue("ToolPac", strRegKey, "SufStr", strSufStr)
          End If
          '//
        Case "Increment"
          Dim acPromptIntegerOptions As New PromptIntegerOptions(vbCrLf & "DS> Increment:")
          ' The current increment is offered as the default. A negative increment makes later
          ' copies count down, since each copy adds it once more.
          acPromptIntegerOptions.DefaultValue = intIncVal
          Dim acPromptIntegerResult As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(acPromptIntegerOptions)
          If acPromptIntegerResult.Status = PromptStatus.OK Then
            intIncVal = acPromptIntegerResult.Value
            SupExtRegistry.RegPutValue("ToolPac", strRegKey, "IncVal", intIncVal)
          End If
          '//
      End Select
      '//
    ElseIf acObjRes.Status = PromptStatus.OK Then
      '//
      Dim intCntVal As Integer = intIncVal
      ' intCntVal is the offset for the next copy: it starts at one increment and grows by another
      ' after each placed copy. For example, a picked 12 with increment 2 and prefix A gives A14,
      ' then A16, then A18.
      Dim blnDone As Boolean = False
      ' Each pass opens its own transaction, so every placed copy is committed before the next
      ' drag starts.
      Do Until blnDone
        '//
        Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          '//
          ' Get the MText of interest
          Dim acMtxObj As MText = acObjRes.ObjectId.GetObject(OpenMode.ForRead)
          ' IsNumeric tests the plain Text, so text that is not numeric ends the loop without
          ' making a copy.
          If IsNumeric(acMtxObj.Text) Then
            '//
            ' Create text objects
            '//
            Dim acMtxNew As MText = acMtxObj.Clone
            '//
            Dim strTmpStr As String = strPreStr & SupExtInteger.Add(SupExtStrings.ToInteger(acMtxObj.Text), intCntVal).ToString & strSufStr
            ' The number is replaced inside Contents, so formatting codes around it stay on the
            ' copy, which is a Clone of the original.
            acMtxNew.Contents = acMtxObj.Contents.Replace(acMtxObj.Text, strTmpStr)
            ' The copy is added to SupExtEditor.ActSpc and registered with the transaction before
            ' it is dragged.
            SupExtEditor.ActSpc.AppendEntity(acMtxNew)
            acTrx.AddNewlyCreatedDBObject(acMtxNew, True)
            '//
            Dim selSet As SelectionSet = SelectionSet.FromObjectIds(SupExtObjectId.ToArray(acMtxNew.ObjectId))
            ' DragMove moves the new copy starting from the original pick point. When it returns
            ' True the offset advances; otherwise this copy is erased and the loop stops.
            If SupExtEditor.DragMove(SupExtEditor.ActEdt, selSet, acObjRes.PickedPoint) Then
              intCntVal += intIncVal
            Else
              acMtxNew.Erase()
              blnDone = True
            End If
            '//
          Else
            blnDone = True
          End If
          '//
          acTrx.Commit()
          '//
        End Using
        '//
      Loop
      '//
    End If
    '//
  End Sub

  ''' <summary>
  ''' Converts numeric words in the selected annotation between decimal, fractional and
  ''' architectural forms, using the LUPREC system variable as output precision. The option label is
  ''' chosen through SelectItem, and its leading digit picks the conversion. Text is split on spaces
  ''' and matching words are replaced. The words are then joined with single spaces and written
  ''' back.
  ''' </summary>
  Public Sub NumericConv()
    '//
    ' This command supports conversion of dimensions from one method to another
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim lstIdsSelected As List(Of ObjectId) = SelectAnnotation()
    '//
    If lstIdsSelected.Count = 0 Then Exit Sub
    '//
    Dim dctOptns As New Dictionary(Of String, String)
    ' The keys are the labels shown to the user. Only their first character is used later, so the
    ' numbering must stay in step with the Case numbers below.
    dctOptns.Add("1. Decimal to Fractional", "")
    dctOptns.Add("2. Decimal Inches to Architectural", "")
    dctOptns.Add("3. Decimal Feet to Architectural", "")
    dctOptns.Add("4. Fractional to Decimal", "")
    dctOptns.Add("5. Architectural to Decimal Inches", "")
    dctOptns.Add("6. Architectural to Decimal Feet", "")
    ' A choice that fails IsValid ends the command before any transaction starts.
    Dim strMethod As String = SelectItem("Conversion Option", dctOptns, False)
    If Not SupExtStrings.IsValid(strMethod) Then Exit Sub
    '//
    Dim intLup As Integer = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("LUPREC"))
    '//
    ' Now get annotation objects and convert numbers
    '//
    Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      '//
      For Each acObjId As ObjectId In lstIdsSelected
        '//
        Dim acEntity As Entity = acTrx.GetObject(acObjId, OpenMode.ForWrite)
        '//
        Dim strText As String = SupExtEntity.GetText(acEntity, True)
        '//
        Dim lstWords As New List(Of String)(strText.Split(" "c))
        '//
        For i As Integer = 0 To lstWords.Count - 1
          '//
          Dim strWord As String = lstWords.Item(i)
          '//
          ' Options 4 to 6 also read fractions and feet-inches words such as 3/4, 1-1/2 or 5'-6".
          If IsNumeric(strWord) OrElse (SupExtStrings.ToInteger(strMethod.Substring(0, 1)) > 3 AndAlso Regex.IsMatch(strWord, "^(?=-?\d)-?(\d+'-?)?(\d+(\.\d+)?)?(-?\d+/\d+)?""?$")) Then
            '//
            Dim strResult As String = strWord
            '//
            Select Case SupExtStrings.ToInteger(strMethod.Substring(0, 1))
              '//
              Case 1  '"1. Decimal to Fractional"
                ' Options 1 and 2 parse the same decimal value; they differ only in the output
                ' format, fractional or architectural.
                Dim dblDec As Double = Converter.StringToDistance(strWord, DistanceUnitFormat.Decimal)
                strResult = Converter.DistanceToString(dblDec, DistanceUnitFormat.Fractional, intLup)
                '//
              Case 2  ' "2. Decimal Inches to Architectural"
                Dim dblDec As Double = Converter.StringToDistance(strWord, DistanceUnitFormat.Decimal)
                strResult = Converter.DistanceToString(dblDec, DistanceUnitFormat.Architectural, intLup)
                '//
              Case 3  ' "3. Decimal Feet to Architectural"
                Dim dblDec As Double = Converter.StringToDistance(strWord, DistanceUnitFormat.Decimal)
                ' The value is multiplied by 12 because architectural output is in inches. For
                ' example, 2.5 feet becomes 30 inches and formats as 2'-6".
                strResult = Converter.DistanceToString((dblDec * 12), DistanceUnitFormat.Architectural, intLup)
                '//
              Case 4  ' "4. Fractional to Decimal"
                ' Fractional text such as 1-1/2 reads as 1.5 before it is written in decimal form.
                Dim dblFrc As Double = Converter.StringToDistance(strWord, DistanceUnitFormat.Fractional)
                strResult = Converter.DistanceToString(dblFrc, DistanceUnitFormat.Decimal, intLup)
                '//
              Case 5  ' "5. Architectural to Decimal Inches"
                Dim dblArc As Double = Converter.StringToDistance(strWord, DistanceUnitFormat.Architectural)
                strResult = Converter.DistanceToString(dblArc, DistanceUnitFormat.Decimal, intLup)
                '//
              Case 6  ' "6. Architectural to Decimal Feet"
                Dim dblArc As Double = Converter.StringToDistance(strWord, DistanceUnitFormat.Architectural)
                ' The inch value is divided by 12. For example, 5'-6" reads as 66 inches and
                ' becomes 5.5 before it is formatted at LUPREC places.
                strResult = Converter.DistanceToString((dblArc / 12), DistanceUnitFormat.Decimal, intLup)
                '//
            End Select
            '//
            lstWords.Item(i) = strResult
            '//
          End If
        Next
        '//
        SupExtEntity.SetText(acEntity, SupExtStrings.Joined(lstWords, " "))
        '//
      Next
      ' All selected objects are rewritten and saved in one commit, including those in which no
      ' word changed.
      acTrx.Commit()
    End Using
  End Sub

  ''' <summary>
  ''' Rewrites numeric words in the selected annotation to a fixed number of decimal places, with
  ''' LUPREC as the default. When Require Decimal Point is Yes, whole numbers such as 12 are left
  ''' alone and only words containing a period are reformatted.
  ''' </summary>
  Public Sub NumericDec()
    '//
    ' This command supports adjustment of numbers to desired number of decimal places.
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim lstIdsSelected As List(Of ObjectId) = SelectAnnotation()
    '//
    If lstIdsSelected.Count = 0 Then Exit Sub
    '//
    Dim acPrmOpt As New PromptIntegerOptions(vbCrLf & "DS> Number of Decimal Places:")
    acPrmOpt.DefaultValue = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("LUPREC"))
    Dim intDecPlcs As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(acPrmOpt)
    If intDecPlcs.Status <> PromptStatus.OK Then Exit Sub
    '//
    Dim acKwdOpt As New PromptKeywordOptions(vbCrLf & "DS> Require Decimal Point:")
    acKwdOpt.Keywords.Add("Yes")
    acKwdOpt.Keywords.Add("No")
    acKwdOpt.Keywords.Default = "Yes"
    Dim acKwdRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(acKwdOpt)
    If acKwdRes.Status <> PromptStatus.OK Then Exit Sub
    '//
    Dim blnNeedDcm As Boolean = CBool(IIf(acKwdRes.StringResult = "Yes", True, False))
    '//
    ' Now get annotation objects and adjust decimals
    '//
    Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      '//
      For Each acObjId As ObjectId In lstIdsSelected
        '//
        Dim acEntity As Entity = acTrx.GetObject(acObjId, OpenMode.ForWrite)
        '//
        Dim strText As String = SupExtEntity.GetText(acEntity, True)
        '//
        Dim lstWords As New List(Of String)(strText.Split(" "c))
        '//
        For i As Integer = 0 To lstWords.Count - 1
          '//
          Dim strWord As String = lstWords.Item(i)
          '//
          If IsNumeric(strWord) Then
            ' blnOkay turns false for words without a period when a decimal point is required. The
            ' test looks only for ".", whatever separator the current culture uses.
            Dim blnOkay As Boolean = True
            '//
            If blnNeedDcm And Not strWord.Contains(".") Then blnOkay = False
            '//
            If blnOkay Then
              Dim dblNumVal As Double = SupExtStrings.ToDouble(strWord)
              ' The N format rounds to the requested places and adds the culture's group
              ' separators. Under a culture with comma grouping, 1234.5 with 2 places becomes
              ' 1,234.50.
              Dim strDecVal As String = dblNumVal.ToString("N" & CStr(intDecPlcs.Value))
              lstWords.Item(i) = strDecVal
            End If
          End If
        Next
        '//
        SupExtEntity.SetText(acEntity, SupExtStrings.Joined(lstWords, " "))
        '//
      Next
      '//
      acTrx.Commit()
      '//
    End Using
    '//
  End Sub

  ''' <summary>
  ''' Reports the count, sum, average, minimum and maximum of the numeric words in the selected
  ''' annotation in a message box. Each object's text is split on spaces, only words passing
  ''' IsNumeric are counted, and no text is changed.
  ''' </summary>
  Public Sub NumericEval()
    '//
    ' This command supports evaluating selected annotation objects
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim lstIdsSelected As List(Of ObjectId) = SelectAnnotation()
    '//
    If lstIdsSelected.Count = 0 Then Exit Sub
    '//
    Dim intCnt As Integer = 0
    Dim dblSum As Double = 0
    ' Min starts at Double.MaxValue and Max at Double.MinValue, the most negative double, so the
    ' first number read replaces both. For example, the values 3, 8 and 5 give min 3, max 8, sum
    ' 16 and an average of about 5.33.
    Dim dblMin As Double = Double.MaxValue
    Dim dblMax As Double = Double.MinValue
    '//
    Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      '//
      For Each acObjId As ObjectId In lstIdsSelected
        '//
        Dim acEntity As Entity = acTrx.GetObject(acObjId, OpenMode.ForWrite)
        '//
        Dim strText As String = SupExtEntity.GetText(acEntity, True)
        '//
        Dim lstWords As New List(Of String)(strText.Split(" "c))
        '//
        For i As Integer = 0 To lstWords.Count - 1
          '//
          Dim strWord As String = lstWords.Item(i)
          '//
          If IsNumeric(strWord) Then
            '//
            Dim dblNumVal As Double = SupExtStrings.ToDouble(strWord)
            dblMin = Math.Min(dblMin, dblNumVal)
            dblMax = Math.Max(dblMax, dblNumVal)
            dblSum += dblNumVal
            intCnt += 1
            '//
          End If
        Next
        '//
      Next
      acTrx.Commit()
    End Using
    '//
    Dim strReport As String = ""
    strReport &= "Cnt: " & CStr(intCnt) & vbCrLf
    strReport &= "Sum: " & CStr(dblSum) & vbCrLf
    strReport &= "Avg: " & CStr(dblSum / intCnt) & vbCrLf
    strReport &= "Min: " & CStr(dblMin) & vbCrLf
    strReport &= "Max: " & CStr(dblMax)
    '//
    MsgBox(strReport, MsgBoxStyle.Exclamation, "Numeric Evaluation")
    '//
  End Sub

  ''' <summary>
  ''' Applies one arithmetic operation with a fixed value to every numeric word in the selected
  ''' annotation, writing each result with a chosen number of decimals. The operator and value are
  ''' saved under AnnNumFac only after all three prompts succeed, so a cancelled run keeps the
  ''' previous defaults.
  ''' </summary>
  Public Sub NumericFactor()
    '//
    ' This command supports decrementing or incrementing of selected numeric annotation objects
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim lstIdsSelected As List(Of ObjectId) = SelectAnnotation()
    '//
    If lstIdsSelected.Count = 0 Then Exit Sub
    '//
    ' Create new prompt options
    Dim acKywOpts As New PromptKeywordOptions(vbCrLf & "DS> Operator:")
    acKywOpts.Keywords.Add("+")
    acKywOpts.Keywords.Add("-")
    acKywOpts.Keywords.Add("*")
    acKywOpts.Keywords.Add("/")
    acKywOpts.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "AnnNumFac", "FacOpt", "+"))
    Dim acKywRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(acKywOpts)
    If acKywRes.Status <> PromptStatus.OK Then Exit Sub
    '//
    Dim acDblOpt As New PromptDoubleOptions(vbCrLf & "DS> Value:")
    ' The prompt refuses zero and negative values, so division never divides by zero and lowering
    ' a value is done with the - operator.
    acDblOpt.AllowZero = False
    acDblOpt.AllowNegative = False
    ' With AllowNone, pressing Enter accepts the stored value shown as the default.
    acDblOpt.AllowNone = True
    acDblOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "AnnNumFac", "FacVal", 1.0))
    Dim acDblRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(acDblOpt)
    If acDblRes.Status <> PromptStatus.OK Then Exit Sub
    '//
    Dim acIntOpt As New PromptIntegerOptions(vbCrLf & "DS> Decimals:")
    acIntOpt.DefaultValue = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("LUPREC"))
    Dim acIntRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(acIntOpt)
    If acIntRes.Status <> PromptStatus.OK Then Exit Sub
    '//
    SupExtRegistry.RegPutValue("ToolPac", "AnnNumFac", "FacOpt", acKywRes.StringResult)
    SupExtRegistry.RegPutValue("ToolPac", "AnnNumFac", "FacVal", acDblRes.Value)
    '//
    Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      '//
      For Each acObjId As ObjectId In lstIdsSelected
        '//
        Dim acEntity As Entity = acTrx.GetObject(acObjId, OpenMode.ForWrite)
        '//
        Dim strText As String = SupExtEntity.GetText(acEntity, True)
        '//
        Dim lstWords As New List(Of String)(strText.Split(" "c))
        '//
        For i As Integer = 0 To lstWords.Count - 1
          '//
          Dim strWord As String = lstWords.Item(i)
          '//
          If IsNumeric(strWord) Then
            '//
            Dim dblVal As Double = SupExtStrings.ToDouble(strWord)
            Dim dblRes As Double = dblVal
            '//
            Select Case acKywRes.StringResult
              ' For example, the word 10 with / and value 4 gives 2.5, written as 2.50 when 2
              ' decimals are asked for. The N format also adds group separators for values of a
              ' thousand or more.
              Case "+"
                dblRes = dblVal + acDblRes.Value
              Case "-"
                dblRes = dblVal - acDblRes.Value
              Case "*"
                dblRes = dblVal * acDblRes.Value
              Case "/"
                dblRes = dblVal / acDblRes.Value
            End Select
            '//
            Dim strNewVal As String = dblRes.ToString("N" & CStr(acIntRes.Value))
            '//
            lstWords.Item(i) = strNewVal
            '//
          End If
        Next
        '//
        SupExtEntity.SetText(acEntity, SupExtStrings.Joined(lstWords, " "))
        '//
      Next
      '//
      acTrx.Commit()
      '//
    End Using
    '//
  End Sub

  ''' <summary>
  ''' Adds a prefix and a suffix around the whole text of each selected annotation object. If both
  ''' strings are empty, nothing is changed. For example, prefix "(" and suffix ")" turn "A-1" into
  ''' "(A-1)".
  ''' </summary>
  Public Sub PrefixSuffix()
    '//
    ' This command supports prepending or appending of text to text for
    ' selected annotation objects.
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim lstIdsSelected As List(Of ObjectId) = SelectAnnotation()
    '//
    If lstIdsSelected.Count = 0 Then Exit Sub
    '//
    ' Prompt for String to be prepended or appended
    '//
    Dim acPstStop As New PromptStringOptions(vbCrLf & "DS> Prefix (Enter for none):")
    Dim acPstRstP As PromptResult = SupExtEditor.ActEdt.GetString(acPstStop)
    ' Cancelling either prompt ends the command. Pressing Enter gives an empty string, which is
    ' allowed for one of the two.
    If acPstRstP.Status <> PromptStatus.OK Then Exit Sub
    '//
    Dim acPstStos As New PromptStringOptions(vbCrLf & "DS> Suffix (Enter for none):")
    Dim acPstRstS As PromptResult = SupExtEditor.ActEdt.GetString(acPstStos)
    If acPstRstS.Status <> PromptStatus.OK Then Exit Sub
    '//
    If (acPstRstP.StringResult.Length + acPstRstS.StringResult.Length) = 0 Then
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Nothing To Do !!!", True)
      Exit Sub
    End If
    '//
    Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      '//
      For Each acObjId As ObjectId In lstIdsSelected
        '//
        Dim acEntity As Entity = acTrx.GetObject(acObjId, OpenMode.ForWrite)
        '//
        Dim strExist As String = SupExtEntity.GetText(acEntity, True)
        '//
        Dim strResult As String = acPstRstP.StringResult & strExist & acPstRstS.StringResult
        '//
        SupExtEntity.SetText(acEntity, strResult)
        '//
      Next
      '//
      acTrx.Commit()
      '//
    End Using
    '//
  End Sub

  ''' <summary>
  ''' Speaks the text of one picked object with the system speech synthesizer. A nested pick is
  ''' used, so text or attributes inside a block can be chosen directly. Objects without readable
  ''' text get a message instead.
  ''' </summary>
  Public Sub ReadAloud()
    '//
    ' This command reads the text of selected objects using
    ' voice synthesis.
    ' It's primarily intended purpose is for checking the spelling of 
    ' words when a spellchecker is not available.
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    Dim blnVoicePlaying As Boolean = False
    '//
    ' Request for object to be selected in the drawing area
    Dim acNstEnt As New PromptNestedEntityOptions(vbCrLf & "Select Annotation Object:")
    Dim acNstRes As PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(acNstEnt)
    If acNstRes.Status = PromptStatus.OK Then
      '//
      ' Test if has text for reading ...
      Dim acDbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
      '//
      Using acTrx As Transaction = acDbs.TransactionManager.StartTransaction
        '//
        Dim acEnt As Entity = acTrx.GetObject(acNstRes.ObjectId, OpenMode.ForRead, False, True)
        ' The object was opened read-only, with the last argument forcing it open even on a locked
        ' layer.
        Dim strText As String = SupExtEntity.GetText(acEnt, True)
        If (strText IsNot Nothing) And SupExtStrings.IsValid(strText) Then
          Dim spkVoice As New System.Speech.Synthesis.SpeechSynthesizer
          ' Speech starts only when the synthesizer reports Ready. A rate of 0 is normal speed,
          ' and a volume of 100 is the maximum.
          If spkVoice.State = System.Speech.Synthesis.SynthesizerState.Ready Then
            spkVoice.Rate = 0
            spkVoice.Volume = 100
            ' SpeakAsync returns at once, so the command finishes while the speech continues.
            spkVoice.SpeakAsync(strText)
            '//
          End If
          '//
        Else
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select object does not appear to be an annotation!", True)
        End If
        '//
      End Using
      '//
    End If
    SupGenSystem.DoEvents()
    '//
  End Sub
  '//
  Public Sub StyleDisEmbed()
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    ' Create filter for entities
    Dim acSelFil As SelectionFilter
    '//
    Dim acTypFil As New List(Of TypedValue)
    ' Replaces the font embedded in the contents of selected multiline text and dimension text
    ' with a text style named after that font. The first \f font code is split on | into a
    ' typeface and flags, and b1 and i1 add Bold and Italic to the style name. A missing style is
    ' created once and cached by upper-cased name. The font codes are then removed and the style
    ' is assigned.
    acTypFil.Add(New TypedValue(DxfCode.Start, "DIMENSION,MTEXT"))
    '//
    ' Request objects to be selected in the drawing area
    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Dimensions or Mtext ...")
    acSelFil = New SelectionFilter(acTypFil.ToArray)
    Dim acSelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(acSelFil)
    '//
    If acSelRes.Status <> PromptStatus.OK Then Exit Sub
    '//
    ' Start the transaction
    '//
    Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      '//
      Dim acTxt As Teigha.DatabaseServices.MText
      Dim acCnt As Teigha.DatabaseServices.Entity
      ' Existing styles are keyed by upper-case name, so lookups use strStyNam.ToUpper. A style
      ' created for one object is added to this dictionary and reused by later objects in the same
      ' run.
      Dim dctTxtSty As Dictionary(Of String, ObjectId) = SupExtDatabase.StyleDictionary(SupExtDatabase.ActDbs, False)
      '//
      ' Get selected objects...
      For Each acObjId As ObjectId In acSelRes.Value.GetObjectIds
        '//
        ' Create an entity from the objectid...
        acCnt = acTrx.GetObject(acObjId, OpenMode.ForRead, False)
        '//
        acTxt = Nothing
        '//
        If TypeOf (acCnt) Is Teigha.DatabaseServices.Dimension Then
          Dim acDim As Teigha.DatabaseServices.Dimension = acCnt
          ' For a dimension, the MText to change comes from SupExtDimension.Mtext.
          acTxt = SupExtDimension.Mtext(acDim)
        ElseIf TypeOf (acCnt) Is MText Then
          ' Objects were opened for read, so UpgradeOpen below switches to write before Contents
          ' or TextStyleId change.
          acTxt = acCnt
        End If
        '//
        With acTxt
          '//
          .UpgradeOpen()
          '//
          Dim strFnt As String = SupExtStrings.Extract(acTxt.Contents, "\f", ";")
          '//
          If SupExtStrings.IsValid(strFnt) Then
            '//
            Dim lstFntOpt As New List(Of String)(strFnt.Split(CChar("|")))
            '
            Dim strTypFac As String = lstFntOpt(0)
            ' For example, \fArial Narrow|b1|i0|c0|p34; yields the typeface "Arial Narrow" with
            ' bold on and italic off, so the style name becomes ArialNarrowBold.
            Dim blnBld As Boolean = lstFntOpt.Contains("b1")
            Dim blnIta As Boolean = lstFntOpt.Contains("i1")
            '
            Dim strStyNam As String = strTypFac.Replace(" ", "")
            If blnBld Then strStyNam &= "Bold"
            If blnIta Then strStyNam &= "Italic"
            '//
            If Not dctTxtSty.ContainsKey(strStyNam.ToUpper) Then
              ' StyleAdd receives the spaceless style name, the typeface and both flags, and
              ' returns the id that is cached for reuse.
              Dim acStyId As ObjectId = SupExtDatabase.StyleAdd(SupExtDatabase.ActDbs, strStyNam, strTypFac, blnBld, blnIta)
              dctTxtSty.Add(strStyNam.ToUpper, acStyId)
            End If
            '//
            .Contents = SupExtStrings.Remove(.Contents, "\f", ";", True)
            ' Only objects with a font code get a new style; the others are left as they were.
            .TextStyleId = dctTxtSty.Item(strStyNam.ToUpper)
            '//
          End If
          '//
        End With
        '//
      Next
      '//
      acTrx.Commit()
      '//
    End Using
    '//
  End Sub

  ''' <summary>
  ''' Sets the Width and Height of selected MText and dimension MText from their ActualWidth and
  ''' ActualHeight times the Scale Factor asked for.
  ''' </summary>
  Public Sub SetMinSize()
    '//
    ' Set Command Displayt String
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    '//
    ' Create filter for entities
    Dim acSelFil As SelectionFilter
    '//
    Dim acTypFil As New List(Of TypedValue)
    ' Only dimensions and multiline text are selectable. For a dimension, the MText is obtained
    ' through SupExtDimension.Mtext and resized there.
    acTypFil.Add(New TypedValue(DxfCode.Start, "DIMENSION,MTEXT"))
    '//
    ' Request objects to be selected in the drawing area
    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Dimensions or Mtext ...")
    acSelFil = New SelectionFilter(acTypFil.ToArray)
    Dim acSelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(acSelFil)
    '//
    If acSelRes.Status <> PromptStatus.OK Then Exit Sub
    '//
    ' Prompt for scale factor
    Dim acPdbOpt As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
    ' The factor defaults to 1.01 and is saved as soon as it is entered. At that factor, text
    ' measuring 50 by 10 gets a Width of 50.5 and a Height of 10.1.
    acPdbOpt.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "AnnMinSiz", "SclFac", 1.01))
    Dim acPdbRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(acPdbOpt)
    If acPdbRes.Status <> PromptStatus.OK Then Exit Sub
    SupExtRegistry.RegPutValue("ToolPac", "AnnMinSiz", "SclFac", acPdbRes.Value)
    '//
    ' Start the transaction
    '//
    Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      '//
      Dim acTxt As Teigha.DatabaseServices.MText
      Dim acCnt As Teigha.DatabaseServices.Entity
      '//
      ' Get selected objects...
      For Each acObjId As ObjectId In acSelRes.Value.GetObjectIds
        '//
        ' Create an entity from the objectid...
        acCnt = acTrx.GetObject(acObjId, OpenMode.ForRead, False)
        '//
        acTxt = Nothing
        '//
        If TypeOf (acCnt) Is Teigha.DatabaseServices.Dimension Then
          Dim acDim As Teigha.DatabaseServices.Dimension = acCnt
          acTxt = SupExtDimension.Mtext(acDim)
        ElseIf TypeOf (acCnt) Is MText Then
          acTxt = acCnt
        End If
        '//
        With acTxt
          ' UpgradeOpen is needed because the object was read with OpenMode.ForRead.
          .UpgradeOpen()
          '//
          .Width = .ActualWidth * acPdbRes.Value
          ' Height here is the MText box height, not the character height.
          .Height = .ActualHeight * acPdbRes.Value
          '//
        End With
        '//
      Next
      '//
      acTrx.Commit()
      '//
    End Using
    '//
  End Sub

  ''' <summary>
  ''' Asks for annotation objects and returns the ids for the text-changing commands to work on.
  ''' Objects other than block references are returned as picked. Block references are replaced by
  ''' their attributes: when any are found, the user picks tags in SelectItem, and only attributes
  ''' whose tag was chosen are added. A selection that does not return OK yields an empty list,
  ''' which callers test before going on.
  ''' </summary>
  Public Function SelectAnnotation() As List(Of ObjectId)
    '//
    ' This func supports selecting annotation objects
    '//
    Dim lstObjIds As New List(Of ObjectId)
    '//
    ' Create filter for entities
    Dim acSelFil As SelectionFilter
    '//
    Dim acTypFil As New List(Of TypedValue)
    acTypFil.Add(New TypedValue(DxfCode.Start, "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE"))
    '//
    ' Request objects to be selected in the drawing area
    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Annotation Objects ...")
    acSelFil = New SelectionFilter(acTypFil.ToArray)
    Dim acSelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(acSelFil)
    '//
    If acSelRes.Status = PromptStatus.OK Then
      '//
      ' Create collection for attribute tags and a list of tag word -> objectid
      '//
      Dim lstTagNam As New List(Of String)
      ' Each attribute is kept with its tag, including repeated tags across blocks, so choosing
      ' one tag returns that attribute from every picked block. For example, two blocks with tags
      ' NO and DESC and the choice NO give two attribute ids.
      Dim lstTagOId As New List(Of KeyValuePair(Of String, ObjectId))
      '//
      ' Start the transaction
      '//
      Using acTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        '//
        ' Get selected objects...
        For Each acObjId As ObjectId In acSelRes.Value.GetObjectIds
          '//
          ' Create an entity from the objectid...
          Dim acEnt As Entity = acTrx.GetObject(acObjId, OpenMode.ForRead)
          '//
          If TypeOf (acEnt) Is BlockReference Then
            Dim acPrtRef As BlockReference = acEnt
            If acPrtRef.AttributeCollection.Count > 0 Then
              For Each acAttRef In acPrtRef.AttributeCollection
                Dim acAttId As ObjectId = acAttRef
                Dim acAttObj As AttributeReference = acAttId.GetObject(OpenMode.ForRead)
                ' lstTagNam feeds the tag picker, while lstTagOId is searched afterwards to map
                ' the chosen tags back to attribute ids.
                SupExtStrings.CheckAdd(lstTagNam, acAttObj.Tag)
                lstTagOId.Add(New KeyValuePair(Of String, ObjectId)(acAttObj.Tag, acAttId))
              Next
            End If
          Else
            ' Objects that are not blocks go straight into the result, ahead of any attribute ids
            ' added later.
            lstObjIds.Add(acObjId)
          End If
        Next
        '//
        ' Done with the current transaction
        acTrx.Commit()
        '//
      End Using
      '//
      ' Display options
      If lstTagNam.Count > 0 Then
        ' Tags are sorted for display, and multiple choices are allowed. The chosen tags come back
        ' as one string separated by ¦ and are split on that character.
        lstTagNam.Sort()
        Dim strSelect As String = SelectItem("Select Tags", SupExtStrings.ToDictionary(lstTagNam, ""), True)
        If SupExtStrings.IsValid(strSelect) Then
          Dim lstSelect As New List(Of String)(strSelect.Split("¦"c))
          For Each kvp As KeyValuePair(Of String, ObjectId) In lstTagOId
            ' Tags are matched with List.Contains, an exact, case-sensitive string comparison.
            If lstSelect.Contains(kvp.Key) Then lstObjIds.Add(kvp.Value)
          Next
        End If
      End If
      '//
    End If
    '//
    Return lstObjIds
    '//
  End Function

End Module
'//
