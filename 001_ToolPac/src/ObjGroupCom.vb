' Group tools for the active BricsCAD drawing. Group membership is backed up into each selected
' entity's xdata under the AppNam application, and groups are later rebuilt from it. Other
' routines purge, add or remove members, count, list, highlight, select, ungroup and zoom to a
' group by name. Each routine except ObjGroupMark works inside a Database and Transaction that the
' caller supplies and must commit. ObjGroupMark records the current database, space and last
' entity in the public Mrk fields.
#If BrxApp Then
Imports System.Collections.Generic

Imports Bricscad.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.DatabaseServices

Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ExpRec = Bricscad.Runtime.ExceptionExtensions
#End If

Public Module ObjGroupCom

    '_______________________________________________________________________________________________
    '
    '  Global Variables
    '
    Public MrkIds As String = ""
    ''' <summary>
    ''' ObjGroupMark sets these three together: the drawing's fingerprint GUID, the current space,
    ''' and the id of the last entity. MrkOid stays Null when SelectLast does not return exactly one
    ''' entity.
    ''' </summary>
    Public MrkOid As ObjectId = ObjectId.Null
    Public MrkSpc As ObjectId = ObjectId.Null

    '_______________________________________________________________________________________________
    '
    '  Global Constants
    '
    Const AppNam As String = "DSTP_GRPSAVE"

    '_______________________________________________________________________________________________
    '
    Public Function ObjGroupBackup(ByRef DatBas As Database, ByRef TrnAct As Transaction) As Boolean
        '
        '  Define the application if needed
        '
        '  Backup the group definitions
        '
        Dim EdrAct As Editor = SupExtEditor.ActEdt
        '
        EdrAct.WriteMessage(vbLf & "DS> Select Objects for Group Preservation ...")
        '
        Dim ResSel As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.GetSelection()
        '
        If ResSel.Status <> PromptStatus.OK Then Exit Function


        ' Every entity in this set gets its xdata rewritten below, whether or not it belongs to
        ' any group.
        Dim SelSet As SelectionSet = ResSel.Value

        ' The application name must be registered in the RegApp table before xdata tagged with it
        ' can be attached, so it is added once per drawing if missing.
        Using RegTbl As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
            If Not RegTbl.Has(AppNam) Then
                Using RegRec As RegAppTableRecord = New RegAppTableRecord()
                    RegRec.Name = AppNam
                    RegTbl.Add(RegRec)
                    TrnAct.AddNewlyCreatedDBObject(RegRec, True)
                End Using
            End If
        End Using

        ' Each entity is opened for write because its xdata for AppNam is replaced.
        Using IdCol As New ObjectIdCollection(SelSet.GetObjectIds)
            For Each ElmIds As ObjectId In IdCol
                '
                '  Find groups that this object is a member of and gather group names
                '
                Dim StrLst As New List(Of String)
                '
                Dim ObjEnt As Entity = TrnAct.GetObject(ElmIds, OpenMode.ForWrite)
                '
                Using DctDbs As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead)
                    For Each Entr As DictionaryEntry In DctDbs
                        ' Group membership is found by scanning every group in the group
                        ' dictionary. A group counts when it is a persistent reactor of the
                        ' entity, so one entity can collect several names.
                        If ObjEnt.HasPersistentReactor(CType(Entr.Value, ObjectId)) Then
                            Using CurGrp As Group = TrnAct.GetObject(CType(Entr.Value, ObjectId), OpenMode.ForRead)
                                StrLst.Add(CurGrp.Name)
                            End Using
                        End If
                    Next
                End Using
                '
                '  Attach new xData
                '
                If StrLst.Count > 0 Then
                    ' The layout is one 1001 application entry followed by one 1000 string per
                    ' group. For example, an entity in groups "A" and "*A3" stores (1001
                    ' AppNam)(1000 "A")(1000 "*A3"), replacing any earlier backup for this
                    ' application.
                    Dim NewBuf As New ResultBuffer
                    NewBuf.Add(New TypedValue(1001, AppNam))
                    For Each GrpNam As String In StrLst
                        NewBuf.Add(New TypedValue(1000, GrpNam))
                    Next
                    ObjEnt.XData = NewBuf
                Else
                    ' A buffer holding only the application name clears this application's xdata.
                    ' An entity that is no longer in any group therefore keeps no stale names from
                    ' an earlier backup.
                    ObjEnt.XData = New ResultBuffer(New TypedValue(1001, AppNam))
                End If
            Next
        End Using
        '
    End Function

    ''' <summary>
    ''' PurOpt "A" erases every group and "E" erases only groups with no members. The test is
    ''' case-sensitive, and any other value leaves every group untouched. Member entities are never
    ''' erased.
    ''' </summary>
    Public Function ObjGroupPurge(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal PurOpt As String) As Boolean
        '
        '  Purge the group definitions
        '
        Dim DbsDctr As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        For Each Entr As DictionaryEntry In DbsDctr
            Dim GrpObj As Group = TrnAct.GetObject(CType(Entr.Value, ObjectId), OpenMode.ForWrite)
            '
            If PurOpt = "A" Then
                '
                '  Purge all groups
                '
                GrpObj.Erase()
                '
            ElseIf PurOpt = "E" Then
                '
                '  Purge all empty groups
                '
                If GrpObj.NumEntities = 0 Then GrpObj.Erase()
            End If
        Next
    End Function

    ''' <summary>
    ''' Captures the database fingerprint and current space first, so they are set even when no last
    ''' entity is found.
    ''' </summary>
    Public Function ObjGroupMark() As Boolean
        '
        '  Find the last entity and mark it
        '
        MrkIds = Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
        MrkOid = ObjectId.Null
        MrkSpc = Application.DocumentManager.MdiActiveDocument.Database.CurrentSpaceId
        '
        Dim LstSel As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectLast
        '
        If LstSel.Value IsNot Nothing Then
            ' A count other than one, or a Nothing value on an empty drawing, leaves MrkOid Null
            ' and prints no message.
            If LstSel.Value.Count = 1 Then
                MrkOid = LstSel.Value(0).ObjectId
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Current Position Marked." & vbCrLf)
            End If
        End If

    End Function

    ''' <summary>
    ''' Appends user-selected entities to an existing named group. A cancelled selection returns
    ''' before the group is opened.
    ''' </summary>
    Public Function ObjGroupObjAdd(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        '
        Using DctDbs As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DctDbs.Contains(GrpNam) Then

                Dim OpnMsg As String = "DS> Select objects to add to group..."
                SupExtEditor.ActEdt.WriteMessage(vbLf & OpnMsg)

                Dim ResSel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection()

                If ResSel.Status <> PromptStatus.OK Then Exit Function

                Dim SelSet As SelectionSet = ResSel.Value

                Using IdCol As New ObjectIdCollection(SelSet.GetObjectIds)

                    Using CurGrp As Group = TrnAct.GetObject(DctDbs(GrpNam), OpenMode.ForWrite)
                        Dim OldIds() As ObjectId = CurGrp.GetAllEntityIds
                        Dim UniIds As New ObjectIdCollection
                        '
                        For Each ElmIds As ObjectId In IdCol
                            ' Only entities not already in the group are collected. For example, a
                            ' group holding {A, B} and a selection {B, C} appends only C.
                            If Array.IndexOf(OldIds, ElmIds) = -1 Then UniIds.Add(ElmIds)
                        Next
                        '
                        CurGrp.Append(UniIds)
                    End Using
                End Using

            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using

    End Function

    ''' <summary>
    ''' Returns the member count of GrpNam. Unlike its siblings it does not check Contains first, so
    ''' the caller must pass a name that exists in the group dictionary.
    ''' </summary>
    Public Function ObjGroupObjCnt(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Integer
        '
        Dim RstCnt As Integer = 0
        '
        Using DctDbs As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead)
            Using GrpObj As Group = TrnAct.GetObject(DctDbs(GrpNam), OpenMode.ForRead)
                RstCnt = GrpObj.NumEntities
            End Using
        End Using

        Return RstCnt

    End Function

    ''' <summary>
    ''' Calls List on each member entity in the order the group returns them. Members are only read.
    ''' </summary>
    Public Function ObjGroupObjList(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        '
        Using DctDbs As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DctDbs.Contains(GrpNam) Then
                '
                Using GrpObj As Group = TrnAct.GetObject(DctDbs(GrpNam), OpenMode.ForWrite)
                    Dim GrpIds() As ObjectId = GrpObj.GetAllEntityIds
                    Dim ObjEnt As Entity
                    '
                    For Each Entr As ObjectId In GrpIds
                        ObjEnt = TrnAct.GetObject(Entr, OpenMode.ForRead)
                        ObjEnt.List()
                    Next
                End Using
                '
            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using

    End Function

    ''' <summary>
    ''' Highlights every member of the named group on screen. This changes only the display, not the
    ''' selection or the drawing data.
    ''' </summary>
    Public Function ObjGroupObjLite(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        '
        Dim EdrAct As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        '
        Using DctDbs As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DctDbs.Contains(GrpNam) Then
                '
                Using GrpObj As Group = TrnAct.GetObject(DctDbs(GrpNam), OpenMode.ForWrite)
                    Dim GrpIds() As ObjectId = GrpObj.GetAllEntityIds
                    Dim ObjEnt As Entity
                    '
                    For Each Entr As ObjectId In GrpIds
                        ObjEnt = TrnAct.GetObject(Entr, OpenMode.ForRead)
                        ObjEnt.Highlight()
                    Next
                End Using
                '
            Else
                EdrAct.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using

    End Function

    Public Function ObjGroupObjRem(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        '
        Using DctDbs As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            ' PICKSTYLE 0 makes a pick select the individual entity rather than its whole group,
            ' so single members can be chosen. The old value is saved first.
            If DctDbs.Contains(GrpNam) Then
                '
                '  Point select the objects to remove
                '
                Dim KepSts As Short = CShort(Application.GetSystemVariable("PICKSTYLE"))
                Application.SetSystemVariable("PICKSTYLE", CShort(0))
                '
                Dim OpnMsg As String = "DS> Select objects to remove from group..."
                SupExtEditor.ActEdt.WriteMessage(vbLf & OpnMsg)
                '
                Dim ResSel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection()
                '
                Application.SetSystemVariable("PICKSTYLE", KepSts)
                '
                If ResSel.Status <> PromptStatus.OK Then Exit Function

                Dim SelSet As SelectionSet = ResSel.Value

                Using IdCol As New ObjectIdCollection(SelSet.GetObjectIds)
                    '
                    '  Remove the selected objects
                    '
                    Using CurGrp As Group = TrnAct.GetObject(DctDbs(GrpNam), OpenMode.ForWrite)
                        Dim OldIds() As ObjectId = CurGrp.GetAllEntityIds
                        Dim RemIds As New ObjectIdCollection
                        '
                        For Each ElmIds As ObjectId In IdCol
                            ' Only selected entities that are current members are removed.
                            ' Selecting non-members has no effect; with members {A, B, C} and
                            ' selection {C, D}, only C is removed.
                            If Array.IndexOf(OldIds, ElmIds) > -1 Then RemIds.Add(ElmIds)
                        Next
                        '
                        CurGrp.Remove(RemIds)
                    End Using
                End Using

            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using

    End Function

    ''' <summary>
    ''' Returns the names of every group containing the single picked entity, using the same
    ''' persistent-reactor test as ObjGroupBackup. The list is empty on a cancelled pick or when the
    ''' entity is in no group.
    ''' </summary>
    Public Function ObjGroupOwners(ByRef DatBas As Database, ByRef TrnAct As Transaction) As List(Of String)
        '
        Dim StrLst As New List(Of String)
        '
        Dim EntOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object:") 'Must select one object only
        Dim EntRes As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(EntOpt)
        '
        If EntRes.Status = PromptStatus.OK Then

            Dim EntId = EntRes.ObjectId
            Dim ObjEnt As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead)
            '
            Using DctDbs As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
                For Each Entr As DictionaryEntry In DctDbs
                    If ObjEnt.HasPersistentReactor(CType(Entr.Value, ObjectId)) Then
                        Using CurGrp As Group = TrnAct.GetObject(CType(Entr.Value, ObjectId), OpenMode.ForRead)
                            StrLst.Add(CurGrp.Name)
                        End Using
                    End If
                Next
            End Using
        End If

        Return StrLst

    End Function

    Public Function ObjGroupRestore(ByRef DatBas As Database,
                                    ByRef TrnAct As Transaction) As Boolean

        ' Get Objects

        ActEdt.WriteMessage(vbLf + "DS> Select Objects for Group Restoration ...")
        ' The filter keeps only entities that carry xdata for AppNam, so entities without a backup
        ' are never touched.
        Dim TypVal(0) As TypedValue
        TypVal(0) = New TypedValue(1001, AppNam)
        Dim SelFlt As New SelectionFilter(TypVal)
        Dim ObjSst As SelectionSet
        Dim ObjSsp As PromptSelectionResult = ActEdt.GetSelection(SelFlt)
        If ObjSsp.Status = PromptStatus.OK Then
            ObjSst = ObjSsp.Value
        Else
            Exit Function
        End If

        ' The answer decides whether each processed entity's backup xdata is cleared after its
        ' groups are rebuilt. Cancelling here exits before any change.
        Dim DelOpt As New PromptKeywordOptions("")
        DelOpt.Message = vbLf + "DS> Remove Group Backup Information "
        DelOpt.Keywords.Add("Yes")
        DelOpt.Keywords.Add("No")
        DelOpt.Keywords.Default = "Yes"
        DelOpt.AllowNone = False
        Dim DelRes As PromptResult = ActEdt.GetKeywords(DelOpt)
        If DelRes.Status <> PromptStatus.OK Then Exit Function

        ' Process

        ' New names of the anonymous groups made below, by the name that the entities saved.
        Dim AnoNam As New Dictionary(Of String, String)
        Using DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            Using IdnSet As New ObjectIdCollection(ObjSst.GetObjectIds)
                For Each ElmId As ObjectId In IdnSet
                    Dim ElmEnt As Entity = TrnAct.GetObject(ElmId, OpenMode.ForWrite)
                    ' The filter guarantees AppNam xdata exists. The array holds the 1001 entry
                    ' followed by the saved 1000 names.
                    Dim AppDat As Array = ElmEnt.GetXDataForApplication(AppNam).AsArray
                    If AppDat.Length > 0 Then
                        For Each TypEnt As TypedValue In AppDat
                            ' Only 1000 entries are group names; the leading 1001 application
                            ' entry is skipped.
                            If TypEnt.TypeCode = 1000 Then
                                Dim GrpNam As String = CStr(TypEnt.Value)
                                ' Trace for entities X and Y that both saved "*A2" when the
                                ' dictionary lacks it. X creates an anonymous group, say named
                                ' "*A5", and maps "*A2" to "*A5". Y then hits ContainsKey and
                                ' joins "*A5". A later entity that literally saved "*A5" fails
                                ' ContainsKey but matches ContainsValue, so it gets a new group.
                                If AnoNam.ContainsKey(GrpNam) Then
                                    GrpNam = AnoNam(GrpNam)
                                ElseIf DboDik.Contains(GrpNam) = False OrElse AnoNam.ContainsValue(GrpNam) Then
                                    ' The new group has an empty description and is created
                                    ' selectable.
                                    Using GrpObj As New Group("", True)
                                        ' A name starting with "*" marks an anonymous group.
                                        ' Storing under "*" lets the database assign a fresh
                                        ' anonymous name, and GrpNam takes that name so the lookup
                                        ' below finds the new group. The new name is kept, so the
                                        ' other entities that saved the same anonymous name join
                                        ' that group, and a saved name that a new group took
                                        ' gets a group of its own.
                                        If GrpNam.StartsWith("*") Then
                                            DboDik.SetAt("*", GrpObj)
                                            AnoNam(GrpNam) = GrpObj.Name
                                            GrpNam = GrpObj.Name
                                        Else
                                            DboDik.SetAt(GrpNam, GrpObj)
                                        End If
                                        ' The group is first given an owner through the
                                        ' dictionary, then registered with the transaction so it
                                        ' is committed or rolled back with it.
                                        TrnAct.AddNewlyCreatedDBObject(GrpObj, True)
                                    End Using
                                End If
                                ' GrpNam is either the original name or the name assigned to the
                                ' new anonymous group, so this lookup always reaches the intended
                                ' group.
                                Using GrpObj As Group = TrnAct.GetObject(DboDik.Item(GrpNam), OpenMode.ForWrite)
                                    ' Skips appending when the entity is already a member. This
                                    ' covers a name saved twice or a group that already held the
                                    ' entity.
                                    If Array.IndexOf(GrpObj.GetAllEntityIds, ElmId) = -1 Then
                                        GrpObj.Append(ElmId)
                                    End If
                                End Using
                            End If
                        Next
                        ' With "No" the backup xdata stays, so the same entities can be restored
                        ' again.
                        If DelRes.StringResult = "Yes" Then
                            ElmEnt.XData = New ResultBuffer(New TypedValue(1001, AppNam))
                        End If
                    End If
                Next
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Makes the group's members the pickfirst selection for the next command. An empty group
    ''' leaves the current selection unchanged.
    ''' </summary>
    Public Function ObjGroupSelect(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal GrpNam As String) As Boolean
        '
        Using DctDbs As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DctDbs.Contains(GrpNam) Then

                Using GrpObj As Group = TrnAct.GetObject(DctDbs(GrpNam), OpenMode.ForRead)
                    If GrpObj.NumEntities > 0 Then
                        Dim GrpIds() As ObjectId = GrpObj.GetAllEntityIds
                        SupExtEditor.ActEdt.SetImpliedSelection(GrpIds)
                    End If
                End Using

            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using

    End Function

    ''' <summary>
    ''' Merges the members of every valid name into one implied selection. Each missing name prints
    ''' its own message. The selection is set even when nothing was collected.
    ''' </summary>
    Public Function ObjGroupSelect(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal NamLst As List(Of String)) As Boolean
        '
        Dim SelLst As New List(Of ObjectId)
        Dim DctDbs As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        '
        For Each GrpNam As String In NamLst
            If DctDbs.Contains(GrpNam) Then
                Dim GrpObj As Group = TrnAct.GetObject(DctDbs(GrpNam), OpenMode.ForRead)
                If GrpObj.NumEntities > 0 Then
                    SelLst.AddRange(GrpObj.GetAllEntityIds)
                End If
            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        Next
        SupExtEditor.ActEdt.SetImpliedSelection(SelLst.ToArray)

    End Function

    ''' <summary>
    ''' Erases only the group object. Its member entities remain in the drawing.
    ''' </summary>
    Public Function ObjGroupUngroup(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        '
        Using DctDbs As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DctDbs.Contains(GrpNam) Then

                Using GrpObj As Group = TrnAct.GetObject(DctDbs(GrpNam), OpenMode.ForWrite)
                    GrpObj.Erase()
                End Using
                '
            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using

    End Function

    ''' <summary>
    ''' Zooms the current view to the combined extents of the group's members, with a 5% margin.
    ''' </summary>
    Public Function ObjGroupZoom(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        '
        Dim DctDbs As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        Dim ObjWth As Double
        Dim ObjHgt As Double
        Dim ObjPtr As Point2d
        Dim GrpObj As Group
        Dim GrpExt As Extents3d
        Dim ObjEnt As Entity
        Dim ObjIds() As ObjectId
        Dim ObjCur As ObjectId
        '
        If DctDbs.Contains(GrpNam) Then
            GrpObj = TrnAct.GetObject(DctDbs(GrpNam), OpenMode.ForWrite)
            If GrpObj.NumEntities > 0 Then
                '
                Dim MdlVue = Application.DocumentManager.MdiActiveDocument.Editor.GetCurrentView
                '
                ObjIds = GrpObj.GetAllEntityIds
                ObjEnt = TrnAct.GetObject(ObjIds(0), OpenMode.ForRead)
                ' The extents start from the first member and are then widened by every member.
                ' The first one is added again, which does not change the box.
                GrpExt = New Extents3d(ObjEnt.GeometricExtents.MinPoint, ObjEnt.GeometricExtents.MaxPoint)
                '
                For Each ObjCur In ObjIds
                    ObjEnt = TrnAct.GetObject(ObjCur, OpenMode.ForRead)
                    GrpExt.AddExtents(ObjEnt.GeometricExtents)
                Next
                '
                Dim VuePrp As Double = MdlVue.Width / MdlVue.Height
                ObjWth = GrpExt.MaxPoint.X - GrpExt.MinPoint.X
                ObjHgt = GrpExt.MaxPoint.Y - GrpExt.MinPoint.Y
                ' When the group is relatively wider than the view, the height is raised to fit
                ' the width. For example, with a view of 200 by 100 the ratio is 2. A group 300
                ' wide and 100 tall gives 300 > 200, so the height becomes 150.
                If ObjWth > ObjHgt * VuePrp Then ObjHgt = ObjWth / VuePrp
                ' The view is centred on the midpoint of the extents in X and Y; Z is ignored.
                ObjPtr = New Point2d((GrpExt.MaxPoint.X + GrpExt.MinPoint.X) / 2, (GrpExt.MaxPoint.Y + GrpExt.MinPoint.Y) / 2)
                '
                MdlVue.Height = ObjHgt * 1.05
                MdlVue.Width = ObjWth * 1.05
                MdlVue.CenterPoint = ObjPtr
                '
                SupExtEditor.ActEdt.SetCurrentView(MdlVue)
                '
            End If
        Else
            ' Nothing changes in the view when the name is not found.
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
        End If

    End Function

End Module
