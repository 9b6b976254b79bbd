' Runs one interactive command that lists, creates, edits and removes drawing groups in the active
' BricsCAD document. A single transaction is opened at the start, and a keyword prompt chooses the
' action. Each branch then either works on the group dictionary directly or hands the same
' Database and Transaction to an ObjGroup helper, so every change lands in that one transaction
' and is saved by the single Commit at the end. The Create branch also reads module-level mark
' values (MrkIds, MrkSpc, MrkOid) that are set elsewhere, so a new group can start out holding the
' entities drawn after a mark.
Imports System.Text
Imports Teigha.BoundaryRepresentation
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.DatabaseServices
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices

Public Module ObjGroupCmd
    ''' <summary>
    ''' One preformatted row of the "?" listing, stored under the group's name. Anon and Sele hold
    ''' "Y" or "N", Item holds the entity count right-aligned to five characters so it sits under
    ''' the "Items" header, and Desc holds the description as stored.
    ''' </summary>
    Private Structure LstRec
        Dim Anon As String
        Dim Sele As String
        Dim Item As String
        Dim Desc As String
    End Structure
    ''' <summary>
    ''' Leaving through Exit Sub inside the Using disposes the transaction without committing it,
    ''' which discards every change made in it up to that point, including erasures.
    ''' </summary>
    Public Sub ObjGrpCmd()
        Dim Dbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As Transaction = Dbs.TransactionManager.StartTransaction
            Using OGD As DBDictionary = Trans.GetObject(Dbs.GroupDictionaryId, OpenMode.ForWrite)
                ' The count is printed before the menu, so the user sees it even if they then
                ' cancel the option prompt.
                ActEdt.WriteMessage(vbLf & "DS> Total of (" & OGD.Count.ToString & ") Groups Currently Exist")
            End Using
            Dim PKO As New PromptKeywordOptions("")
            PKO.Message = vbLf & "DS> Option "
            PKO.Keywords.Add("?")
            PKO.Keywords.Add("Create")
            PKO.Keywords.Add("Entities")
            PKO.Keywords.Add("Find")
            PKO.Keywords.Add("Other")
            PKO.Keywords.Add("Properties")
            PKO.Keywords.Add("Ungroup")
            PKO.Keywords.Add("Zoom")
            PKO.Keywords.Default = "Create"
            PKO.AllowNone = True
            Dim Pkr As PromptResult = ActEdt.GetKeywords(PKO)
            ' Only an OK result dispatches. Any other status falls straight through to Commit with
            ' nothing changed.
            If Pkr.Status = PromptStatus.OK Then
                Select Case Pkr.StringResult
                    Case "?"
                        ' The pattern is matched with the Visual Basic Like operator, so *, ?, #
                        ' and bracketed ranges act as wildcards. The default * lists every
                        ' accessible group.
                        Dim PSO As New PromptStringOptions(vbLf & "DS> Enter group name(s) to list: ")
                        PSO.AllowSpaces = True
                        PSO.DefaultValue = "*"
                        Dim PSr As PromptResult = ActEdt.GetString(PSO)
                        If SupExtStrings.IsValid(PSr.StringResult) Then
                            ' Column widths start at the header widths ("Name" is 4 characters,
                            ' "Description" is 11), so the padding counts given to StrDup for the
                            ' header and for each row can never go negative.
                            Dim MxLgth As Integer = 4
                            Dim MxDlgth As Integer = 11
                            ' LstRec is a structure, so Lstd.Add stores a copy. Reusing this one
                            ' variable for the next group therefore does not alter rows already
                            ' added.
                            Dim Lrec As LstRec = Nothing
                            Dim Lstd As New Dictionary(Of String, LstRec)
                            Using AllGrp As DBDictionary = Trans.GetObject(Dbs.GroupDictionaryId, OpenMode.ForWrite)
                                ' Each entry's value is the ObjectId of a Group, which is opened
                                ' read-only just to read its name, flags, count and description.
                                For Each de As System.Collections.DictionaryEntry In AllGrp
                                    Using Grp As Group = Trans.GetObject(CType(de.Value, _
                                                                          ObjectId), OpenMode.ForRead)
                                        ' Both sides are upper-cased, which makes the match
                                        ' case-insensitive. Groups flagged as not accessible are
                                        ' left out even when their name matches.
                                        If Grp.Name.ToUpper Like PSr.StringResult.ToUpper AndAlso Not Grp.IsNotAccessible Then
                                            Lrec.Anon = CStr(IIf(Grp.IsAnonymous, "Y", "N"))
                                            Lrec.Sele = CStr(IIf(Grp.Selectable, "Y", "N"))
                                            Lrec.Item = Grp.NumEntities.ToString.PadLeft(5)
                                            Lrec.Desc = Grp.Description
                                            Lstd.Add(Grp.Name, Lrec)
                                            ' The widths grow to the longest matching name and
                                            ' description. Example: names "A1" and "Doors" give
                                            ' MxLgth 5, so the header gets one pad space after
                                            ' "Name" and the row for "A1" gets three.
                                            MxLgth = Math.Max(MxLgth, Grp.Name.Length)
                                            MxDlgth = Math.Max(MxDlgth, Grp.Description.Length)
                                            Dim Agv As Boolean = Grp.IsAnonymous
                                        End If
                                    End Using
                                Next
                            End Using
                            ' When no group matches, nothing is printed, not even the header.
                            If Lstd.Count > 0 Then
                                ActEdt.WriteMessage(vbLf & "Name" & StrDup(MxLgth - 4, " ") _
                                                    & "  A  S  Items  Description")
                                ' The 15 extra dashes cover the fixed columns "  A  S  Items  "
                                ' (2+1+2+1+2+5+2). For example, a longest name of 8 and a longest
                                ' description of 20 give 43 dashes.
                                ActEdt.WriteMessage(vbLf & StrDup(15 + MxLgth + MxDlgth, "-"))
                                ' Rows are written in the dictionary's enumeration order. Each
                                ' name is padded to MxLgth so the A, S, Items and Description
                                ' columns line up under the header.
                                For Each Klst As KeyValuePair(Of String, LstRec) In Lstd
                                    ActEdt.WriteMessage(vbLf & Klst.Key & StrDup(MxLgth - Klst.Key.Length, " ") _
                                                        & "  " & Klst.Value.Anon _
                                                        & "  " & Klst.Value.Sele _
                                                        & "  " & Klst.Value.Item _
                                                        & "  " & Klst.Value.Desc)
                                Next
                            End If
                        End If
                    ' Creates a group, optionally replacing one of the same name, then fills it
                    ' from a pending mark, a fresh selection, or both.
                    Case "Create"
                        Dim PSO As New PromptStringOptions(vbLf & "DS> Group Name: ")
                        PSO.AllowSpaces = True
                        Dim PSR As PromptResult = ActEdt.GetString(PSO)
                        ' The name must come back with OK status and pass SupExtStrings.IsValid
                        ' before the dictionary is touched.
                        If PSR.Status = PromptStatus.OK AndAlso SupExtStrings.IsValid(PSR.StringResult) Then
                                Dim GrpNme As String = PSR.StringResult
                                Try
                                    ' The name "*" skips validation and goes straight to SetAt.
                                    ' Any other name that ValidateSymbolName rejects throws, and
                                    ' the Catch below reports it.
                                    If GrpNme <> "*" Then SymbolUtilityServices.ValidateSymbolName(GrpNme, False)
                                    Using AllGrp As DBDictionary = Trans.GetObject(Dbs.GroupDictionaryId, OpenMode.ForWrite)
                                        If AllGrp.Contains(GrpNme) Then
                                            ActEdt.WriteMessage(vbLf & "DS> Group " & GrpNme _
                                                                & " already exists.")
                                            Dim PKO1 As New PromptKeywordOptions("")
                                            PKO1.Message = vbLf & "DS> Redefine "
                                            PKO1.Keywords.Add("Yes")
                                            PKO1.Keywords.Add("No")
                                            PKO1.Keywords.Default = "No"
                                            PKO1.AllowNone = False
                                            Dim Pkr1 As PromptResult = ActEdt.GetKeywords(PKO1)
                                            ' Contains is checked again before the entry is
                                            ' opened, so the erase only runs while the old group
                                            ' is still in the dictionary.
                                            If Pkr1.Status = PromptStatus.OK AndAlso _
                                                    Pkr1.StringResult = "Yes" _
                                                    AndAlso AllGrp.Contains(GrpNme) Then
                                                Using Grup As Group = Trans.GetObject(CType _
                                                    (AllGrp(GrpNme), ObjectId), _
                                                        OpenMode.ForWrite)
                                                    ' Only the group object is erased. Its member
                                                    ' entities stay in the drawing.
                                                    Grup.Erase()
                                                End Using
                                            Else
                                                ' Answering No, or cancelling the prompt, leaves the
                                                ' command here without committing, so the existing
                                                ' group is untouched.
                                                Exit Sub
                                            End If
                                        End If
                                        Dim PSO1 As New PromptStringOptions(vbLf & "DS> Description:")
                                        PSO1.AllowSpaces = True
                                        PSO1.DefaultValue = ""
                                        Dim PSr1 As PromptResult = ActEdt.GetString(PSO1)
                                        If PSr1.Status = PromptStatus.OK Then
                                            Dim Desc As String = PSr1.StringResult
                                            ' The constructor takes the description and the
                                            ' selectable flag, so every group created here starts
                                            ' out selectable.
                                            Using Grp As Group = New Group(Desc, True)
                                                AllGrp.SetAt(GrpNme, Grp)
                                                ' The group's own Name is read back after SetAt and
                                                ' used for the lookup further down. That lookup
                                                ' therefore uses the key the dictionary actually
                                                ' stored, not the typed text.
                                                GrpNme = Grp.Name
                                                Trans.AddNewlyCreatedDBObject(Grp, True)
                                            End Using
                                            ' The mark is used only when MrkIds equals this
                                            ' drawing's FingerprintGuid and the current space is
                                            ' the one recorded in MrkSpc. A mark set in another
                                            ' drawing or another space is ignored.
                                            If Dbs.FingerprintGuid = MrkIds AndAlso MrkSpc = Dbs.CurrentSpaceId Then
                                                Dim PSr2 As PromptSelectionResult = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.SelectLast
                                                Dim Just As ObjectId = Nothing
                                                ' The last entity added becomes the end of the
                                                ' range. If SelectLast returns nothing, or more than
                                                ' one object, no range is collected.
                                                If PSr2.Value IsNot Nothing AndAlso PSr2.Value.Count = 1 Then
                                                    Just = PSr2.Value.Item(0).ObjectId
                                                    'sets a variable OidClc to an object type ObjectidCollection
                                                    Dim OidClc As New ObjectIdCollection()
                                                    Dim Btr As BlockTableRecord = _
                                                    Trans.GetObject(Dbs.CurrentSpaceId, OpenMode.ForRead)
                                                    ' Mrpnl is True while entities are being collected.
                                                    ' When no mark object is recorded (MrkOid is null),
                                                    ' collection starts at the first entity of the
                                                    ' space; otherwise it starts only after MrkOid is
                                                    ' reached.
                                                    Dim Mrpnl As Boolean = MrkOid.IsNull
                                                    For Each Oid As ObjectId In Btr
                                                        Dim Objv As Entity = Trans.GetObject(Oid, _
                                                                            OpenMode.ForRead)
                                                        ' The add comes before the mark test below. As a
                                                        ' result the mark entity itself is never collected,
                                                        ' but the last entity is, because Mrpnl is still
                                                        ' True when it is added.
                                                        If Mrpnl Then
                                                            'Comment: adds the entities iterated to 
                                                            'the object type ObjectIdCollection
                                                            'called OidClc
                                                            OidClc.Add(Oid)
                                                        End If
                                                        ' Example: the space holds E1 to E5 in order, the
                                                        ' mark is E2 and the last entity is E5. Then E3, E4
                                                        ' and E5 are collected, giving a count of 3. If the
                                                        ' mark is never reached, nothing is collected; if
                                                        ' the last entity is never reached, collection runs
                                                        ' to the end of the space.
                                                        If Oid = MrkOid Then
                                                            Mrpnl = True
                                                        ElseIf Oid = Just Then
                                                            Mrpnl = False
                                                            Exit For
                                                        End If
                                                    Next
                                                    'Comment: if the OidClc variable gets filled 
                                                    'with some entities (if the mark exists) then
                                                    'go on and perform the given task (Selected 
                                                    'them in this case)
                                                    If OidClc.Count > 0 Then
                                                        ' SetImpliedSelection takes an array, so the
                                                        ' collection is copied element by element into an
                                                        ' array of the same size.
                                                        Dim ObjIds(OidClc.Count - 1) _
                                                        As ObjectId
                                                        For Cnt As Integer = 0 To OidClc.Count - 1
                                                            ObjIds(Cnt) = OidClc.Item(Cnt)
                                                        Next
                                                        ActEdt.WriteMessage(vbLf & "DS> Mark Found, " _
                                                              & "Selecting (" & _
                                                              ObjIds.Length.ToString _
                                                              & ") Objects ... ")
                                                        ' The marked entities become the implied selection,
                                                        ' so they are preselected when the GetSelection
                                                        ' prompt below runs.
                                                        ActEdt.SetImpliedSelection(ObjIds)
                                                        ' Clearing the stored fingerprint uses up the mark
                                                        ' once it has produced a selection. When nothing was
                                                        ' collected, the mark stays set for a later Create.
                                                        MrkIds = ""
                                                    End If
                                                End If
                                            End If
                                            ' The new group is already in the dictionary at this
                                            ' point. If this selection is cancelled the group
                                            ' stays empty, and the final Commit still saves it.
                                            Dim SetR As PromptSelectionResult = ActEdt.GetSelection
                                            If SetR.Status = PromptStatus.OK Then
                                                Dim SSt As SelectionSet = SetR.Value
                                                Using ObjIdA As ObjectIdCollection = _
                                                    New ObjectIdCollection(SSt.GetObjectIds)
                                                    Using Grp As Group = _
                                                        Trans.GetObject(CType(AllGrp(GrpNme),  _
                                                              ObjectId),  _
                                                            OpenMode.ForWrite)
                                                        ' Only ids that are not already members are
                                                        ' appended. For the group created just above, Entids
                                                        ' is empty, so every selected id passes.
                                                        Dim Entids As ObjectId() = _
                                                            Grp.GetAllEntityIds
                                                        Dim AddIds As ObjectIdCollection = _
                                                            New ObjectIdCollection
                                                        For Each Oid As ObjectId In ObjIdA
                                                            If Array.IndexOf(Entids, Oid) = -1 Then
                                                                AddIds.Add(Oid)
                                                            End If
                                                        Next
                                                        Grp.Append(AddIds)
                                                    End Using
                                                End Using
                                            End If
                                        Else
                                            ' Cancelling the description leaves without
                                            ' committing. The new group is never saved, and an old
                                            ' group erased after a Yes above is kept.
                                            Exit Sub
                                        End If
                                    End Using
                                Catch ex As Teigha.Runtime.Exception
                                    ' Any Teigha exception raised anywhere in the Try block shows
                                    ' this message, not only one from name validation. Execution
                                    ' then continues to Commit, so work done before the exception
                                    ' is kept.
                                    ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
                                End Try
                        End If
                    ' Member-level actions. Each asks for a group name and passes it, with the
                    ' shared Database and Transaction, to a helper.
                    Case "Entities"
                        Dim PKO1 As New PromptKeywordOptions("")
                        PKO1.Message = vbLf & "DS> Object "
                        PKO1.Keywords.Add("Add")
                        PKO1.Keywords.Add("Highlight")
                        PKO1.Keywords.Add("List")
                        PKO1.Keywords.Add("Remove")
                        PKO1.Keywords.Default = "Add"
                        PKO1.AllowNone = True
                        Dim Pkr1 As PromptResult = ActEdt.GetKeywords(PKO1)
                        If Pkr1.Status = PromptStatus.OK Then
                            Select Case Pkr1.StringResult
                                Case "Add"
                                    Dim xKw As String = "DS> Group Name: "
                                    Dim Pso5 As New PromptStringOptions(vbLf & xKw)
                                    Pso5.AllowSpaces = True
                                    Dim Pso6 As PromptResult = ActEdt.GetString(Pso5)
                                    ' Add goes ahead whenever SupExtStrings.IsValid accepts the
                                    ' text; the other three branches go ahead whenever their
                                    ' prompt returns OK.
                                    If SupExtStrings.IsValid(Pso6.StringResult) Then
                                        ObjGroupObjAdd(Dbs, Trans, Pso6.StringResult)
                                    End If
                                Case "Highlight"
                                    Dim xKw As String = "DS> Group Name: "
                                    Dim Pso5 As New PromptStringOptions(vbLf & xKw)
                                    Pso5.AllowSpaces = True
                                    Dim Pso6 As PromptResult = ActEdt.GetString(Pso5)
                                    If Pso6.Status = PromptStatus.OK Then
                                        ObjGroupObjLite(Dbs, Trans, Pso6.StringResult)
                                    End If
                                Case "List"
                                    Dim xKw As String = "DS> Group Name: "
                                    Dim Pso5 As New PromptStringOptions(vbLf & xKw)
                                    Pso5.AllowSpaces = True
                                    Dim Pso6 As PromptResult = ActEdt.GetString(Pso5)
                                    If Pso6.Status = PromptStatus.OK Then
                                        ObjGroupObjList(Dbs, Trans, Pso6.StringResult)
                                    End If
                                Case "Remove"
                                    Dim xKw As String = "DS> Group Name: "
                                    Dim Pso5 As New PromptStringOptions(vbLf & xKw)
                                    Pso5.AllowSpaces = True
                                    Dim Pso6 As PromptResult = ActEdt.GetString(Pso5)
                                    If Pso6.Status = PromptStatus.OK Then
                                        ObjGroupObjRem(Dbs, Trans, Pso6.StringResult)
                                    End If
                            End Select
                        End If
                    Case "Find"
                        ' ObjGroupOwners returns a list of strings, printed one per line under a
                        ' heading. An empty list prints nothing at all.
                        Dim Olst As List(Of String) = ObjGroupOwners(Dbs, Trans)
                        If Olst.Count > 0 Then
                            ActEdt.WriteMessage(vbLf & "DS> Object Found In:")
                            For Each Own As String In Olst
                                ActEdt.WriteMessage(vbLf & Own)
                            Next
                        End If
                    ' Whole-group actions. Mark takes no arguments, while the others receive the
                    ' shared Database and Transaction.
                    Case "Other"
                        Dim PKO1 As New PromptKeywordOptions("")
                        PKO1.Message = vbLf & "DS> Option "
                        PKO1.Keywords.Add("Backup")
                        PKO1.Keywords.Add("Mark")
                        PKO1.Keywords.Add("Purge")
                        PKO1.Keywords.Add("Restore")
                        PKO1.Keywords.Add("Select")
                        PKO1.Keywords.Default = "Mark"
                        PKO1.AllowNone = True
                        Dim Pkr1 As PromptResult = ActEdt.GetKeywords(PKO1)
                        If Pkr1.Status = PromptStatus.OK Then
                            Select Case Pkr1.StringResult
                                Case "Backup"
                                    ObjGroupBackup(Dbs, Trans)
                                Case "Mark"
                                    ObjGroupMark()
                                Case "Purge"
                                    Dim PKO2 As New PromptKeywordOptions("")
                                    PKO2.Message = vbLf & "DS> Purge "
                                    PKO2.Keywords.Add("All")
                                    PKO2.Keywords.Add("Empty")
                                    PKO2.Keywords.Add("None")
                                    ' None is the default and matches no Case below, so choosing
                                    ' it purges nothing. All and Empty pass the codes "A" and "E"
                                    ' to ObjGroupPurge.
                                    PKO2.Keywords.Default = "None"
                                    PKO2.AllowNone = False
                                    Dim Pkr2 As PromptResult = ActEdt.GetKeywords(PKO2)
                                    If Pkr2.Status = PromptStatus.OK Then
                                        Select Case Pkr2.StringResult
                                            Case "All"
                                                ObjGroupPurge(Dbs, Trans, "A")
                                            Case "Empty"
                                                ObjGroupPurge(Dbs, Trans, "E")
                                        End Select
                                    End If
                                Case "Restore"
                                    ObjGroupRestore(Dbs, Trans)
                                Case "Select"
                                    Dim xKw As String = "DS> Group Name: "
                                    Dim Pso5 As New PromptStringOptions(vbLf & xKw)
                                    Pso5.AllowSpaces = True
                                    Dim Pso6 As PromptResult = ActEdt.GetString(Pso5)
                                    If Pso6.Status = PromptStatus.OK Then
                                        ObjGroupSelect(Dbs, Trans, Pso6.StringResult)
                                    End If
                            End Select
                        End If
                    ' Property edits work inline on the group dictionary. Each one checks that the
                    ' group exists before opening it and prints a message when it does not.
                    Case "Properties"
                        Dim PKO1 As New PromptKeywordOptions("")
                        PKO1.Message = vbLf & "DS> Object "
                        PKO1.Keywords.Add("Name")
                        PKO1.Keywords.Add("Description")
                        PKO1.Keywords.Add("Selectable")
                        PKO1.Keywords.Default = "Name"
                        PKO1.AllowNone = True
                        Dim Pkr1 As PromptResult = ActEdt.GetKeywords(PKO1)
                        If Pkr1.Status = PromptStatus.OK Then
                            Select Case Pkr1.StringResult
                                Case "Description"
                                    Dim xKw As String = "DS> Group Name: "
                                    Dim Pso5 As New PromptStringOptions(vbLf & xKw)
                                    Pso5.AllowSpaces = True
                                    Dim Pso6 As PromptResult = ActEdt.GetString(Pso5)
                                    If SupExtStrings.IsValid(Pso6.StringResult) Then
                                        Dim GrpNme As String = Pso6.StringResult
                                        Using AllGrp As DBDictionary = Trans.GetObject(Dbs.GroupDictionaryId, OpenMode.ForWrite)
                                            If AllGrp.Contains(GrpNme) Then
                                                ' The current description is read first so it can be
                                                ' offered as the default value of the next prompt.
                                                Dim Desc As String = ""
                                                Using Grp As Group = Trans.GetObject(CType _
                                                    (AllGrp(GrpNme), ObjectId), _
                                                        OpenMode.ForWrite)
                                                    Desc = Grp.Description
                                                End Using
                                                Dim PSO1 As New PromptStringOptions(vbLf & "DS> Description:")
                                                PSO1.AllowSpaces = True
                                                PSO1.DefaultValue = Desc
                                                Dim PSr1 As PromptResult = ActEdt.GetString(PSO1)
                                                ' The group is opened a second time only to write,
                                                ' and the description is replaced only when this
                                                ' prompt returns OK.
                                                If PSr1.Status = PromptStatus.OK Then
                                                    Desc = PSr1.StringResult
                                                    Using Grp As Group = Trans.GetObject _
                                                          (CType(AllGrp(GrpNme), _
                                                              ObjectId), OpenMode.ForWrite)
                                                        Grp.Description = Desc
                                                    End Using
                                                End If
                                            Else
                                                ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
                                            End If
                                        End Using
                                    End If
                                Case "Name"
                                    Dim xKw As String = "DS> Old Group Name: "
                                    Dim Pso5 As New PromptStringOptions(vbLf & xKw)
                                    Pso5.AllowSpaces = True
                                    Dim Pso6 As PromptResult = ActEdt.GetString(Pso5)
                                    If Pso6.Status = PromptStatus.OK AndAlso SupExtStrings.IsValid(Pso6.StringResult) Then
                                        Dim GrpNme As String = Pso6.StringResult
                                        Using AllGrp As DBDictionary = Trans.GetObject(Dbs.GroupDictionaryId, OpenMode.ForWrite)
                                            ' A rename needs the old name to exist and the new one
                                            ' to be absent. Example: renaming "Doors" to "Doors"
                                            ' reports that the new name already exists, because
                                            ' the old entry is still in the dictionary.
                                            If AllGrp.Contains(GrpNme) Then
                                                xKw = "DS> New Group Name: "
                                                Pso5 = New PromptStringOptions(vbLf & xKw)
                                                Pso5.AllowSpaces = True
                                                Dim Pso7 As PromptResult = ActEdt.GetString(Pso5)
                                                If Pso7.Status = PromptStatus.OK AndAlso _
                                                SupExtStrings.IsValid(Pso7.StringResult) Then
                                                    Dim GrpNew As String = Pso7.StringResult
                                                    If Not AllGrp.Contains(GrpNew) Then
                                                        Try
                                                            ' As in Create, "*" bypasses symbol-name validation.
                                                            ' A name that is rejected throws, and the Catch
                                                            ' below reports it, leaving the group unchanged.
                                                            If GrpNew <> "*" Then
                                                                SymbolUtilityServices.ValidateSymbolName(GrpNew, False)
                                                            End If
                                                            Using Grp As Group = Trans.GetObject _
                                                                  (CType(AllGrp(GrpNme), ObjectId),  _
                                                                   OpenMode.ForWrite)
                                                                Grp.Name = GrpNew
                                                            End Using
                                                        Catch ex As Teigha.Runtime.Exception
                                                            ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
                                                        End Try
                                                    Else
                                                        ActEdt.WriteMessage(vbLf & "DS> New name already exists!")
                                                    End If
                                                End If
                                            Else
                                                ActEdt.WriteMessage(vbLf & "DS> Group doesn't exist!")
                                            End If
                                        End Using
                                    End If
                                Case "Selectable"
                                    Dim xKw As String = "DS> Group Name: "
                                    Dim Pso5 As New PromptStringOptions(vbLf & xKw)
                                    Pso5.AllowSpaces = True
                                    Dim Pso6 As PromptResult = ActEdt.GetString(Pso5)
                                    If SupExtStrings.IsValid(Pso6.StringResult) Then
                                        Dim GrpNme As String = Pso6.StringResult
                                        Using AllGrp As DBDictionary = Trans.GetObject(Dbs.GroupDictionaryId, OpenMode.ForWrite)
                                            If AllGrp.Contains(GrpNme) Then
                                                Dim Slct As Boolean = False
                                                Using Grp As Group = Trans.GetObject _
                                                      (CType(AllGrp(GrpNme), ObjectId),  _
                                                          OpenMode.ForWrite)
                                                    ' The current flag is read and shown before asking
                                                    ' whether to change it.
                                                    Slct = Grp.Selectable
                                                End Using
                                                Dim GrpMsg As String = "DS> Group " & GrpNme & " is currently "
                                                GrpMsg &= IIf(Slct, "selectable.", "non-selectable.")
                                                ActEdt.WriteMessage(vbLf & GrpMsg)
                                                Dim PKO2 As New PromptKeywordOptions("")
                                                PKO2.Message = vbLf & "DS> Change Selectable "
                                                PKO2.Keywords.Add("Yes")
                                                PKO2.Keywords.Add("No")
                                                PKO2.Keywords.Default = "No"
                                                PKO2.AllowNone = False
                                                Dim Pkr2 As PromptResult = ActEdt.GetKeywords(PKO2)
                                                If Pkr2.Status = PromptStatus.OK AndAlso _
                                                        Pkr2.StringResult = "Yes" Then
                                                    ' The flag is flipped only on an explicit Yes.
                                                    ' Example: a selectable group answered Yes becomes
                                                    ' non-selectable; answered No, it stays selectable.
                                                    Slct = Not Slct
                                                    Using Grp As Group = Trans.GetObject _
                                                          (CType(AllGrp(GrpNme), _
                                                              ObjectId),  _
                                                           OpenMode.ForWrite)
                                                        Grp.Selectable = Slct
                                                    End Using
                                                End If
                                            Else
                                                ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
                                            End If
                                        End Using
                                    End If
                            End Select
                        End If
                    ' Ungroup and Zoom pass the typed name to their helpers once the prompt
                    ' returns OK, together with the shared transaction.
                    Case "Ungroup"
                        Dim PSO As New PromptStringOptions(vbLf & "DS> Group Name: ")
                        PSO.AllowSpaces = True
                        Dim PSR As PromptResult = ActEdt.GetString(PSO)
                        If PSR.Status = PromptStatus.OK Then
                            ObjGroupUngroup(Dbs, Trans, PSR.StringResult)
                        End If
                    Case "Zoom"
                        Dim PSO As New PromptStringOptions(vbLf & "DS> Group Name: ")
                        PSO.AllowSpaces = True
                        Dim PSR As PromptResult = ActEdt.GetString(PSO)
                        If PSR.Status = PromptStatus.OK Then
                            ObjGroupZoom(Dbs, Trans, PSR.StringResult)
                        End If
                End Select
            End If
            ' Commit runs on every path except a declined redefine or cancelled description in
            ' Create, so elsewhere any change made before a later prompt was cancelled is still saved.
            Trans.Commit()
        End Using
    End Sub
End Module
