' Runs an interactive group-management command on the active drawing inside one transaction. A
' keyword prompt picks an action. Each branch either works on the group dictionary directly or
' passes the database, the open transaction and a typed group name to ObjGroupCom helpers.
' Listing, creating, renaming, describing and toggling selectability happen here; entity edits,
' find, backup, mark, purge, restore, select, ungroup and zoom are handed to the helpers. Every
' path, including a cancelled prompt, ends at one label that commits the transaction, so changes
' made before a later cancel are kept. Create also uses mark values kept in ObjGroupCom to
' preselect the objects added after that mark.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Exception = Autodesk.AutoCAD.Runtime.Exception
Imports ODA = Autodesk.AutoCAD.DatabaseServices
Public Module ObjGroupCmd
    ''' <summary>
    ''' Holds one row of the "?" listing with each column already as text: the anonymous and
    ''' selectable flags as "Y"/"N", the entity count padded to five places, and the description.
    ''' </summary>
    Private Structure LstRec
        Public Anon, Sele, Item, Desc As String
    End Structure
    ''' <summary>
    ''' Reads an action from the user and applies it to the drawing's group dictionary; results show
    ''' only as editor messages and database changes.
    ''' </summary>
    Public Sub ObjGrpCmd()
        Dim AcDocDb As Database = DocumentManager.MdiActiveDocument.Database
        ' The transaction stays open through every branch and is passed to the helpers, so nothing
        ' they change is saved until the Commit at Progress_Exit.
        Using Tr As Transaction = AcDocDb.TransactionManager.StartTransaction()
            Using AcDbDic As DBDictionary = Tr.GetObject(AcDocDb.GroupDictionaryId, OpenMode.ForWrite)
                ' The count covers every entry in the group dictionary, anonymous and
                ' not-accessible groups included, so it can exceed the number of rows the "?"
                ' listing prints.
                ActEdt.WriteMessage(vbLf & "DS> Total of (" & AcDbDic.Count.ToString & ") Groups Currently Exist")
            End Using

            Dim AcOpt1 As New PromptKeywordOptions("") With {
                .Message = vbLf & "DS> Option "
            }
            AcOpt1.Keywords.Add("?")
            AcOpt1.Keywords.Add("Create")
            AcOpt1.Keywords.Add("Entities")
            AcOpt1.Keywords.Add("Find")
            AcOpt1.Keywords.Add("Other")
            AcOpt1.Keywords.Add("Properties")
            AcOpt1.Keywords.Add("Ungroup")
            AcOpt1.Keywords.Add("Zoom")
            ' Any status other than OK jumps straight to the commit without changing anything.
            AcOpt1.Keywords.Default = "Create"
            AcOpt1.AllowNone = True
            Dim AcRes1 As PromptResult = ActEdt.GetKeywords(AcOpt1)
            If AcRes1.Status <> PromptStatus.OK Then GoTo Progress_Exit
            Select Case AcRes1.StringResult
                Case "?" 'List
                    Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Enter group name(s) to list: ") With {
                        .AllowSpaces = True,
                        .DefaultValue = "*"
                    }
                    Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                    ' Only the text is checked here, not the prompt status. The default "*"
                    ' matches every name under VB's Like operator.
                    If IsValid(AcStrRes.StringResult) = False Then GoTo Progress_Exit
                    ' Widths start at the lengths of the headers "Name" (4) and "Description"
                    ' (11), so a column is never narrower than its header. The loop widens them to
                    ' the longest matching name and description.
                    Dim NamSpc As Integer = 4
                    Dim DesSpc As Integer = 11
                    ' LstRec is a Structure, so reusing one variable is fine: each Add stores a
                    ' copy of its fields as they are at that moment.
                    Dim lrec As LstRec
                    Dim lstlst As New Dictionary(Of String, LstRec)
                    Using adbdict As DBDictionary = Tr.GetObject(AcDocDb.GroupDictionaryId, OpenMode.ForWrite)
                        For Each item As DictionaryEntry In adbdict
                            Using grp As Group = Tr.GetObject(item.Value, OpenMode.ForRead)
                                ' Both sides are upper-cased so the Like pattern ignores case; for
                                ' example "door*" matches "DOOR_A". Groups flagged not accessible
                                ' are left out of both the rows and the width calculation.
                                If (grp.Name.ToUpper Like AcStrRes.StringResult.ToUpper) AndAlso grp.IsNotAccessible = False Then
                                    lrec.Anon = CStr(IIf(grp.IsAnonymous, "Y", "N"))
                                    lrec.Sele = CStr(IIf(grp.Selectable, "Y", "N"))
                                    lrec.Item = grp.NumEntities.ToString.PadLeft(5)
                                    lrec.Desc = grp.Description
                                    lstlst.Add(grp.Name, lrec)
                                    NamSpc = Math.Max(NamSpc, grp.Name.Length)
                                    DesSpc = Math.Max(DesSpc, grp.Description.Length)
                                    If grp.IsAnonymous Then
                                    End If
                                End If
                            End Using
                        Next
                    End Using
                    ' When nothing matches, nothing is printed, not even the header.
                    If lstlst.Count <= 0 Then GoTo Progress_Exit
                    ' The name column is padded to NamSpc. The fixed text after it, "  A  S  Items
                    ' ", is 15 characters, which is why the rule below is 15 + NamSpc + DesSpc
                    ' dashes long. For example, a longest name of 10 and a longest description of
                    ' 20 give a 45-dash rule.
                    ActEdt.WriteMessage(vbLf & "Name" & New String(" "c, NamSpc - 4) & "  A  S  Items  Description")
                    ActEdt.WriteMessage(vbLf & New String("-"c, 15 + NamSpc + DesSpc))
                    For Each lentry As KeyValuePair(Of String, LstRec) In lstlst
                        ' Each name is padded to NamSpc so the A, S and Items columns line up
                        ' under the header. Item already holds five characters, so it sits under
                        ' "Items".
                        ActEdt.WriteMessage(vbLf & lentry.Key & New String(" "c, NamSpc - lentry.Key.Length) _
                                            & "  " & lentry.Value.Anon & "  " & lentry.Value.Sele _
                                            & "  " & lentry.Value.Item & "  " & lentry.Value.Desc)
                    Next
                Case "Create"
                    Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Group Name: ") With {
                        .AllowSpaces = True
                    }
                    Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                    ' A cancel, or a name that IsValid rejects, ends the command before anything
                    ' is changed.
                    If AcStrRes.Status <> PromptStatus.OK OrElse IsValid(AcStrRes.StringResult) = False Then GoTo Progress_Exit
                    Try
                        Dim GpNam As String
                        GpNam = AcStrRes.StringResult
                        ' ValidateSymbolName throws on an unusable name; the Catch at the end of
                        ' this Try reports it as an invalid name. A lone "*" is let through
                        ' without this check.
                        If GpNam <> "*" Then
                            ODA.SymbolUtilityServices.ValidateSymbolName(GpNam, False)
                        End If
                        Using AcDbdic As DBDictionary = Tr.GetObject(AcDocDb.GroupDictionaryId, OpenMode.ForWrite)
                            ' For an existing name the user must confirm. A Yes erases the old
                            ' group before the new one takes its name, so the old members are not
                            ' carried over.
                            If AcDbdic.Contains(GpNam) Then
                                ActEdt.WriteMessage(vbLf & "DS> Group " & GpNam & " already exists.")
                                Dim AcOpt3 As New PromptKeywordOptions("") With {
                                        .Message = vbLf & "DS> Redefine "
                                    }
                                AcOpt3.Keywords.Add("Yes")
                                AcOpt3.Keywords.Add("No")
                                AcOpt3.Keywords.Default = "No"
                                AcOpt3.AllowNone = False
                                Dim AcRes3 As PromptResult = ActEdt.GetKeywords(AcOpt3)
                                ' Only an explicit "Yes" erases the old group. On "No" or a cancel
                                ' Create ends and the existing group is left as it was.
                                If AcRes3.Status = PromptStatus.OK AndAlso AcRes3.StringResult = "Yes" Then
                                    If AcDbdic.Contains(GpNam) Then
                                        Using AcGrp As Group = Tr.GetObject(AcDbdic(GpNam), OpenMode.ForWrite)
                                            AcGrp.Erase()
                                        End Using
                                    End If

                                Else
                                    ' Exit Select leaves the whole Create case, but control still
                                    ' reaches the commit at Progress_Exit.
                                    Exit Select
                                End If
                            End If
                            ' Description the group
                            Dim AcStrOpt1 As New PromptStringOptions(vbLf & "DS> Description:") With {
                                .AllowSpaces = True,
                                .DefaultValue = ""
                            }
                            Dim AcStrRes1 As PromptResult = ActEdt.GetString(AcStrOpt1)
                            ' A cancel here also ends Create through the commit. An old group
                            ' already erased after a Yes stays erased, and no new group is made.
                            If AcStrRes1.Status <> PromptStatus.OK Then Exit Select
                            Dim GpDes As String
                            GpDes = AcStrRes1.StringResult
                            ' The constructor takes the description and True for selectable. SetAt
                            ' registers the group under GpNam before AddNewlyCreatedDBObject hands
                            ' it to the transaction.
                            Using Idgrp As New Group(GpDes, True)
                                AcDbdic.SetAt(GpNam, Idgrp)
                                ' The name is read back from the group so the later AcDbdic(GpNam)
                                ' lookup uses the key the group actually holds. This matters for
                                ' the unchecked "*" entry, whose stored name can differ from what
                                ' was typed.
                                GpNam = Idgrp.Name
                                Tr.AddNewlyCreatedDBObject(Idgrp, True)
                            End Using
                            ' The mark is used only when ObjGroupCom.MrkIds equals this drawing's
                            ' FingerprintGuid and MrkSpc is the current space. A mark recorded for
                            ' another drawing or another space is ignored.
                            If AcDocDb.FingerprintGuid = ObjGroupCom.MrkIds AndAlso ObjGroupCom.MrkSpc = AcDocDb.CurrentSpaceId Then
                                ' SelectLast returns the most recently added entity; only a result
                                ' of exactly one object is used as the end of the range.
                                Dim Asws1 As PromptSelectionResult = DocumentManager.MdiActiveDocument.Editor.SelectLast
                                If Asws1.Value IsNot Nothing AndAlso Asws1.Value.Count = 1 Then
                                    Dim EntOid As ObjectId = Asws1.Value.Item(0).ObjectId
                                    Dim EntOids As New ObjectIdCollection
                                    Dim BTblR As BlockTableRecord = Tr.GetObject(AcDocDb.CurrentSpaceId, OpenMode.ForRead)
                                    ' When no mark object is stored, collecting starts at the
                                    ' first entity in the space.
                                    Dim MrkFnd As Boolean = ObjGroupCom.MrkOid.IsNull
                                    ' Walks the current space in its stored order. An id is added
                                    ' only if MrkFnd is already set at the top of the pass, so the
                                    ' mark itself is excluded while the last entity is included
                                    ' before the loop stops. Example: order A, M (mark), B, C
                                    ' (last) gives B and C; with MrkOid null it gives A, M, B, C.
                                    For Each oid As ObjectId In BTblR
                                        Dim objr As Entity = Tr.GetObject(oid, OpenMode.ForRead)
                                        If MrkFnd Then EntOids.Add(oid)
                                        If oid = ObjGroupCom.MrkOid Then
                                            MrkFnd = True
                                        ElseIf oid = EntOid Then
                                            MrkFnd = False
                                            Exit For
                                        End If
                                    Next
                                    If EntOids.Count > 0 Then
                                        ' The ids are copied into an array because
                                        ' SetImpliedSelection takes an ObjectId array; the array
                                        ' has exactly EntOids.Count slots.
                                        Dim Entoid1(EntOids.Count - 1) As ObjectId
                                        For x As Integer = 0 To EntOids.Count - 1
                                            Entoid1(x) = EntOids.Item(x)
                                        Next
                                        ActEdt.WriteMessage(vbLf & "DS> Mark Found, Selecting (" & Entoid1.Length.ToString & ") Objects ... ")
                                        ActEdt.SetImpliedSelection(Entoid1)
                                        ' Clearing MrkIds makes the mark single-use: the next
                                        ' Create fails the FingerprintGuid test until the mark
                                        ' values are set again.
                                        ObjGroupCom.MrkIds = ""
                                    End If

                                End If
                            End If
                            ' The user is asked to pick objects whether or not a mark preselected
                            ' some. A cancelled selection leaves the new group empty but still in
                            ' the dictionary.
                            Dim AcSelRes As PromptSelectionResult = ActEdt.GetSelection()
                            If AcSelRes.Status = PromptStatus.OK Then
                                Dim AcSelSet As SelectionSet = AcSelRes.Value
                                Using AcCol As New ObjectIdCollection(AcSelSet.GetObjectIds())
                                    ' The group is looked up by the read-back name, so this opens
                                    ' the group created above.
                                    Using AcGrp As Group = Tr.GetObject(AcDbdic(GpNam), OpenMode.ForWrite)
                                        Dim GrpIds() As ObjectId = AcGrp.GetAllEntityIds()
                                        Dim AddOids As New ObjectIdCollection
                                        For Each EntOid As ObjectId In AcCol
                                            ' Ids already in the group are skipped so none is
                                            ' appended twice. For a freshly made group GrpIds is
                                            ' empty, so every picked id is added.
                                            If Array.IndexOf(GrpIds, EntOid) = -1 Then
                                                AddOids.Add(EntOid)
                                            End If
                                        Next
                                        AcGrp.Append(AddOids)
                                    End Using
                                End Using
                            End If
                        End Using
                    Catch ex As Exception
                        ' Exception is aliased to the AutoCAD runtime type, so only AutoCAD
                        ' exceptions are caught here. Any of them raised in the block, not just a
                        ' failed name check, prints this message.
                        ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
                    End Try
                Case "Entities"
                    Dim AcSubOpt As New PromptKeywordOptions("") With {
                            .Message = vbLf & "DS> Object "
                        }
                    AcSubOpt.Keywords.Add("Add")
                    AcSubOpt.Keywords.Add("Highlight")
                    AcSubOpt.Keywords.Add("List")
                    AcSubOpt.Keywords.Add("Remove")
                    AcSubOpt.Keywords.Default = "Add"
                    AcSubOpt.AllowNone = True
                    Dim AcSubRes As PromptResult = ActEdt.GetKeywords(AcSubOpt)
                    If AcSubRes.Status <> PromptStatus.OK Then GoTo Progress_Exit
                    ' Entity edits are delegated: each helper receives the database, the open
                    ' transaction and the typed group name, and does its own lookup.
                    Select Case AcSubRes.StringResult
                        Case "Add"
                            Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Group Name: ") With {
                                .AllowSpaces = True
                            }
                            Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                            ' Add checks the text with IsValid. The other three sub-options check
                            ' only that the prompt returned OK and pass the name on as typed.
                            If IsValid(AcStrRes.StringResult) = False Then GoTo Progress_Exit
                            ObjGroupCom.ObjGroupObjAdd(AcDocDb, Tr, AcStrRes.StringResult)
                        Case "Highlight"
                            Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Group Name: ") With {
                                .AllowSpaces = True
                            }
                            Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                            If AcStrRes.Status <> PromptStatus.OK Then GoTo Progress_Exit
                            ObjGroupCom.ObjGroupObjLite(AcDocDb, Tr, AcStrRes.StringResult)
                        Case "List"
                            Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Group Name: ") With {
                                .AllowSpaces = True
                            }
                            Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                            If AcStrRes.Status <> PromptStatus.OK Then GoTo Progress_Exit
                            ObjGroupCom.ObjGroupObjList(AcDocDb, Tr, AcStrRes.StringResult)
                        Case "Remove"
                            Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Group Name: ") With {
                                .AllowSpaces = True
                            }
                            Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                            If AcStrRes.Status <> PromptStatus.OK Then GoTo Progress_Exit
                            ObjGroupCom.ObjGroupObjRem(AcDocDb, Tr, AcStrRes.StringResult)
                    End Select
                Case "Find"
                    ' The helper returns group names; an empty list ends the command with no
                    ' output.
                    Dim GpNams As List(Of String) = ObjGroupCom.ObjGroupOwners(AcDocDb, Tr)
                    If GpNams.Count <= 0 Then GoTo Progress_Exit
                    ActEdt.WriteMessage(vbLf & "DS> Object Found In:")
                    For Each GpNam As String In GpNams
                        ActEdt.WriteMessage(vbLf & GpNam)
                    Next
                Case "Other"
                    Dim AcSubOpt As New PromptKeywordOptions("") With {
                            .Message = vbLf & "DS> Option "
                        }
                    AcSubOpt.Keywords.Add("Backup")
                    AcSubOpt.Keywords.Add("Mark")
                    AcSubOpt.Keywords.Add("Purge")
                    AcSubOpt.Keywords.Add("Restore")
                    AcSubOpt.Keywords.Add("Select")
                    AcSubOpt.Keywords.Default = "Mark"
                    AcSubOpt.AllowNone = True
                    Dim AcSubRes As PromptResult = ActEdt.GetKeywords(AcSubOpt)
                    If AcSubRes.Status <> PromptStatus.OK Then GoTo Progress_Exit
                    Select Case AcSubRes.StringResult
                        Case "Backup"
                            ' Backup and Restore receive only the database and transaction; Mark
                            ' takes no arguments.
                            ObjGroupCom.ObjGroupBackup(AcDocDb, Tr)
                        Case "Mark"
                            ObjGroupCom.ObjGroupMark()
                        Case "Purge"
                            Dim AcOpt2 As New PromptKeywordOptions("") With {
                                .Message = vbLf & "DS> Purge "
                            }
                            AcOpt2.Keywords.Add("All")
                            AcOpt2.Keywords.Add("Empty")
                            AcOpt2.Keywords.Add("None")
                            AcOpt2.Keywords.Default = "None"
                            ' None is the default and has no Case below, so choosing it ends the
                            ' command with nothing purged. All and Empty pass the one-letter codes
                            ' "A" and "E".
                            AcOpt2.AllowNone = False
                            Dim AcRes2 As PromptResult = ActEdt.GetKeywords(AcOpt2)
                            If AcRes2.Status <> PromptStatus.OK Then GoTo Progress_Exit
                            Select Case AcRes2.StringResult
                                Case "All"
                                    ObjGroupCom.ObjGroupPurge(AcDocDb, Tr, "A")
                                Case "Empty"
                                    ObjGroupCom.ObjGroupPurge(AcDocDb, Tr, "E")
                            End Select
                        Case "Restore"
                            ObjGroupCom.ObjGroupRestore(AcDocDb, Tr)
                        Case "Select"
                            Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Group Name: ") With {
                                .AllowSpaces = True
                            }
                            Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                            If AcStrRes.Status <> PromptStatus.OK Then GoTo Progress_Exit
                            ObjGroupCom.ObjGroupSelect(AcDocDb, Tr, AcStrRes.StringResult)
                    End Select
                Case "Properties"
                    Dim AcSubOpt As New PromptKeywordOptions("") With {
                            .Message = vbLf & "DS> Object "
                        }
                    AcSubOpt.Keywords.Add("Name")
                    AcSubOpt.Keywords.Add("Description")
                    AcSubOpt.Keywords.Add("Selectable")
                    AcSubOpt.Keywords.Default = "Name"
                    AcSubOpt.AllowNone = True
                    Dim AcSubRes As PromptResult = ActEdt.GetKeywords(AcSubOpt)
                    If AcSubRes.Status <> PromptStatus.OK Then GoTo Progress_Exit
                    Select Case AcSubRes.StringResult
                        Case "Description"
                            Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Group Name: ") With {
                                .AllowSpaces = True
                            }
                            Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                            If IsValid(AcStrRes.StringResult) = False Then GoTo Progress_Exit
                            Dim GpNam As String = AcStrRes.StringResult
                            Using AcDbdic As DBDictionary = Tr.GetObject(AcDocDb.GroupDictionaryId, OpenMode.ForWrite)
                                ' An unknown name prints the invalid-name message instead of
                                ' prompting for a description.
                                If AcDbdic.Contains(GpNam) Then
                                    Dim GpDes As String = ""
                                    ' The current description is read first so it can be offered
                                    ' as the prompt's default. The group is opened a second time
                                    ' to write the reply.
                                    Using AcGrp As Group = Tr.GetObject(AcDbdic(GpNam), OpenMode.ForWrite)
                                        GpDes = AcGrp.Description
                                    End Using
                                    Dim AcStrOpt1 As New PromptStringOptions(vbLf & "DS> Description:") With {
                                        .AllowSpaces = True,
                                        .DefaultValue = GpDes
                                    }
                                    Dim AcStrRes1 As PromptResult = ActEdt.GetString(AcStrOpt1)
                                    ' Exit Select leaves only the Properties sub-select; the outer
                                    ' case then ends and the commit runs.
                                    If AcStrRes1.Status <> PromptStatus.OK Then Exit Select
                                    GpDes = AcStrRes1.StringResult
                                    Using AcGrp As Group = Tr.GetObject(AcDbdic(GpNam), OpenMode.ForWrite)
                                        AcGrp.Description = GpDes
                                    End Using
                                Else
                                    ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
                                End If
                            End Using
                        Case "Name"
                            Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Old Group Name: ") With {
                                .AllowSpaces = True
                            }
                            Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                            ' The rename checks run in order: the old name must exist, the new one
                            ' must not, and the new one must pass ValidateSymbolName unless it is
                            ' "*". Each failure prints its own message and leaves the group
                            ' unchanged.
                            If AcStrRes.Status <> PromptStatus.OK OrElse IsValid(AcStrRes.StringResult) = False Then GoTo Progress_Exit
                            Dim GpOld As String = AcStrRes.StringResult
                            Using AcDbdic As DBDictionary = Tr.GetObject(AcDocDb.GroupDictionaryId, OpenMode.ForWrite)
                                If AcDbdic.Contains(GpOld) Then
                                    Dim AcStrOpt1 As New PromptStringOptions(vbLf & "DS> New Group Name: ") With {
                                        .AllowSpaces = True
                                    }
                                    Dim AcStrRes1 As PromptResult = ActEdt.GetString(AcStrOpt1)
                                    ' GoTo Progress_Exit from inside the Using still disposes the
                                    ' dictionary wrapper, because Using ends in a Finally, and
                                    ' then the commit runs.
                                    If AcStrRes1.Status <> PromptStatus.OK OrElse IsValid(AcStrRes1.StringResult) = False Then GoTo Progress_Exit
                                    Dim GpNew As String = AcStrRes1.StringResult
                                    If AcDbdic.Contains(GpNew) = False Then
                                        Try
                                            If GpNew <> "*" Then
                                                ODA.SymbolUtilityServices.ValidateSymbolName(GpNew, False)
                                            End If
                                            Using AcGrp As Group = Tr.GetObject(AcDbdic(GpOld), OpenMode.ForWrite)
                                                ' The rename is done only by assigning Name on the
                                                ' group; no dictionary entry is edited directly
                                                ' here.
                                                AcGrp.Name = GpNew
                                            End Using
                                        Catch exs As Exception
                                            ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
                                        End Try
                                    Else
                                        ActEdt.WriteMessage(vbLf & "DS> New name already exists!")
                                    End If
                                Else
                                    ActEdt.WriteMessage(vbLf & "DS> Group doesn't exist!")
                                End If
                            End Using
                        Case "Selectable"
                            Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Group Name: ") With {
                                .AllowSpaces = True
                            }
                            Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                            If IsValid(AcStrRes.StringResult) = False Then GoTo Progress_Exit
                            Dim GpNam As String = AcStrRes.StringResult
                            Using AcDbdic As DBDictionary = Tr.GetObject(AcDocDb.GroupDictionaryId, OpenMode.ForWrite)
                                If AcDbdic.Contains(GpNam) Then
                                    ' NewVal first holds the current flag for the message. A Yes
                                    ' flips it and writes it back; a No or a cancel leaves the
                                    ' group as it was.
                                    Dim NewVal As Boolean = False
                                    Using AcGrp As Group = Tr.GetObject(AcDbdic(GpNam), OpenMode.ForWrite)
                                        NewVal = AcGrp.Selectable
                                    End Using
                                    Dim Msg As String = "DS> Group " & GpNam & " is currently "
                                    Msg &= IIf(NewVal, "selectable.", "non-selectable.")
                                    ActEdt.WriteMessage(vbLf & Msg)
                                    Dim AcOpt2 As New PromptKeywordOptions("") With {
                                                .Message = vbLf & "DS> Change Selectable "
                                            }
                                    AcOpt2.Keywords.Add("Yes")
                                    AcOpt2.Keywords.Add("No")
                                    AcOpt2.Keywords.Default = "No"
                                    AcOpt2.AllowNone = False
                                    Dim AcRes2 As PromptResult = ActEdt.GetKeywords(AcOpt2)
                                    If AcRes2.Status = PromptStatus.OK AndAlso AcRes2.StringResult = "Yes" Then
                                        NewVal = Not NewVal
                                        Using AcGrp As Group = Tr.GetObject(AcDbdic(GpNam), OpenMode.ForWrite)
                                            AcGrp.Selectable = NewVal
                                        End Using
                                    End If
                                Else
                                    ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
                                End If
                            End Using
                    End Select
                Case "Ungroup"
                    Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Group Name: ") With {
                        .AllowSpaces = True
                    }
                    Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                    If AcStrRes.Status <> PromptStatus.OK Then GoTo Progress_Exit
                    ' Ungroup and Zoom pass the name as typed, with no IsValid check here.
                    ObjGroupCom.ObjGroupUngroup(AcDocDb, Tr, AcStrRes.StringResult)
                Case "Zoom"
                    Dim AcStrOpt As New PromptStringOptions(vbLf & "DS> Group Name: ") With {
                        .AllowSpaces = True
                    }
                    Dim AcStrRes As PromptResult = ActEdt.GetString(AcStrOpt)
                    If AcStrRes.Status <> PromptStatus.OK Then GoTo Progress_Exit
                    ObjGroupCom.ObjGroupZoom(AcDocDb, Tr, AcStrRes.StringResult)
            End Select
Progress_Exit:
            ' Every path reaches this label, including cancels and GoTo jumps out of nested Using
            ' blocks, so whatever changed before the jump is committed. The enclosing Using then
            ' disposes the transaction.
            Tr.Commit()
        End Using
    End Sub
End Module
