' Keeps the drawing's named and anonymous object groups editable from the command line. It can
' save each selected entity's group names into its own extended data under one registered
' application name, and later rebuild those groups from that data. It can also add or remove
' picked objects, list, highlight, select or zoom to a group's members, erase groups, and report
' which groups own a picked object. Most routines take the caller's open Database and Transaction,
' so nothing here commits; ObjGroupMark instead fills the three public Mrk fields from the active
' document.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime


Public Module ObjGroupCom

    ''' <summary>
    ''' Application name registered in the RegApp table and written as the 1001 header of every
    ''' group backup; ObjGroupRestore filters its selection on this same name, so both routines must
    ''' agree on it.
    ''' </summary>
    Private Const AppNam As String = "DSTP_GRPSAVE"
    ''' <summary>
    ''' MrkIds, MrkOid and MrkSpc are assigned only by ObjGroupMark within this module and stay
    ''' public so other code can read the marked state.
    ''' </summary>
    Public MrkIds As String = ""
    Public MrkOid As ObjectId = ObjectId.Null
    Public MrkSpc As ObjectId = ObjectId.Null

    '**********************************************************************************************
    '*
    '* Support Code
    '*
    '**********************************************************************************************

    Public Function ObjGroupBackup(ByRef DatBas As Database,
                                   ByRef TrnAct As Transaction) As Boolean

        ' Get Objects

        ActEdt.WriteMessage(vbLf + "DS> Select Objects for Group Preservation ...")
        Dim ObjSst As SelectionSet
        ' A cancelled or empty selection leaves the routine before the RegApp table is touched, so
        ' nothing is written.
        Dim ObjSsp As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.GetSelection()
        If ObjSsp.Status = PromptStatus.OK Then
            ObjSst = ObjSsp.Value
        Else
            Exit Function
        End If

        ' Add AppDok

        Using AppDok As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
            ' Extended data can only be attached under a registered application name, so the name
            ' is added once per drawing before any entity is written.
            If Not AppDok.Has(AppNam) Then
                Using AppMod As New RegAppTableRecord
                    AppMod.Name = AppNam
                    AppDok.Add(AppMod)
                    TrnAct.AddNewlyCreatedDBObject(AppMod, True)
                End Using
            End If
        End Using

        ' Process

        Using IdnSet As New ObjectIdCollection(ObjSst.GetObjectIds)
            For Each ElmId As ObjectId In IdnSet
                Dim GrpNams As New List(Of String)
                ' Entities are opened for write because their XData may be replaced below.
                Dim ElmEnt As Entity = TrnAct.GetObject(ElmId, OpenMode.ForWrite)
                Using DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
                    For Each DikEnt As DictionaryEntry In DboDik
                        ' Group membership is found by asking whether each group in the dictionary
                        ' is a persistent reactor on the entity. This is one scan of the whole
                        ' group dictionary per selected entity.
                        If ElmEnt.HasPersistentReactor(DikEnt.Value) Then
                            Using GrpOdk As Group = TrnAct.GetObject(DikEnt.Value, OpenMode.ForRead)
                                GrpNams.Add(GrpOdk.Name)
                            End Using
                        End If
                    Next
                End Using
                ' Entities in no group keep their existing extended data untouched.
                If GrpNams.Count > 0 Then
                    Dim SavXdt As New ResultBuffer
                    ' The buffer is 1001 with the application name, then one 1000 string per
                    ' owning group. For example, an entity in groups "Doors" and "*A3" gets (1001
                    ' app, 1000 "Doors", 1000 "*A3"). Assigning XData replaces any earlier backup
                    ' under this application.
                    SavXdt.Add(New TypedValue(1001, AppNam))
                    For Each GrpNam As String In GrpNams
                        SavXdt.Add(New TypedValue(1000, GrpNam))
                    Next
                    ElmEnt.XData = SavXdt
                End If
            Next
        End Using

    End Function


    Public Function ObjGroupPurge(ByRef DatBas As Database,
                                  ByRef TrnAct As Transaction,
                                  ByVal PurOpt As String) As Boolean

        ' Find empty groups
        Dim DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        ' PurOpt "A" erases every group and "E" erases only groups with zero members; any other
        ' value leaves all groups in place.
        For Each DikEnt As DictionaryEntry In DboDik
            Dim GrpOdk As Group = TrnAct.GetObject(DikEnt.Value, OpenMode.ForWrite)
            If PurOpt = "A" Then
                GrpOdk.Erase()
            ElseIf PurOpt = "E" Then
                If GrpOdk.NumEntities = 0 Then
                    GrpOdk.Erase()
                End If
            End If
        Next

    End Function


    Public Function ObjGroupMark() As Boolean

        ' The database fingerprint GUID records which drawing the mark belongs to, and
        ' CurrentSpaceId records the space that was current when it was taken.
        MrkIds = Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
        ' Cleared first so that a failed mark leaves a null id instead of one from an earlier
        ' call.
        MrkOid = ObjectId.Null
        MrkSpc = Application.DocumentManager.MdiActiveDocument.Database.CurrentSpaceId
        ' SelectLast returns the most recently created visible entity, and the mark is kept only
        ' when exactly one object comes back.
        Dim FndSel As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectLast
        If FndSel.Value IsNot Nothing Then
            If FndSel.Value.Count = 1 Then
                MrkOid = FndSel.Value(0).ObjectId
                ActEdt.WriteMessage(vbLf & "DS> Current Position Marked." + vbCrLf)
            End If
        End If

    End Function


    Public Function ObjGroupObjAdd(ByRef DatBas As Database,
                                   ByRef TrnAct As Transaction,
                                   ByVal GrpNam As String) As Boolean

        ' Open DicNam

        Using DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)

            ' Get DicSel

            If DboDik.Contains(GrpNam) Then
                Dim SelMsg As String = "DS> Select objects to add to group..."
                ActEdt.WriteMessage(vbLf + SelMsg)
                Dim ObjSst As SelectionSet
                ' This prompt runs with PICKSTYLE unchanged, unlike ObjGroupObjRem, which drops
                ' group selection before prompting.
                Dim ObjSsp As PromptSelectionResult = ActEdt.GetSelection
                If ObjSsp.Status = PromptStatus.OK Then
                    ObjSst = ObjSsp.Value
                Else
                    Exit Function
                End If
                ' Add Selection
                Using GrpSel As New ObjectIdCollection(ObjSst.GetObjectIds())
                    Dim GrpObj As Group = TrnAct.GetObject(DboDik.Item(GrpNam), OpenMode.ForWrite)
                    Try
                        Dim GrpIds As ObjectId() = GrpObj.GetAllEntityIds
                        Dim GrpAdd As New ObjectIdCollection
                        For Each ObjId As ObjectId In GrpSel
                            ' Objects already in the group are skipped, so Append only receives
                            ' new ids and duplicates are avoided.
                            If Array.IndexOf(GrpIds, ObjId) = -1 Then
                                GrpAdd.Add(ObjId)
                            End If
                        Next
                        GrpObj.Append(GrpAdd)
                    Finally
                        If GrpObj IsNot Nothing Then
                            ' The group is disposed here explicitly because it was opened with
                            ' Dim, not with Using.
                            GrpObj.Dispose()
                        End If
                    End Try
                End Using
            Else
                ActEdt.WriteMessage(vbLf + "DS> Invalid Group Name!")
            End If
        End Using

    End Function


    Public Function ObjGroupObjCnt(ByRef DatBas As Database,
                                   ByRef TrnAct As Transaction,
                                   ByVal GrpNam As String) As Integer

        ' Open DicNam

        Dim ObjCnt As Integer = 0

        ' GrpNam must name an existing group, because the Item lookup runs without a Contains
        ' check.
        Using DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead)

            ' Open Group

            Using GrpObj As Group = TrnAct.GetObject(DboDik.Item(GrpNam), OpenMode.ForRead)

                ' Count Entities

                ObjCnt = GrpObj.NumEntities
            End Using

        End Using

        ' Return Count

        Return ObjCnt

    End Function


    Public Function ObjGroupObjList(ByRef DatBas As Database,
                                    ByRef TrnAct As Transaction,
                                    ByVal GrpNam As String) As Boolean

        ' Open DicNam

        Using DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)

            ' List Group Entities

            If DboDik.Contains(GrpNam) Then
                Using GrpObj As Group = TrnAct.GetObject(DboDik.Item(GrpNam), OpenMode.ForWrite)
                    For Each GrpId As ObjectId In GrpObj.GetAllEntityIds
                        Dim ElmEnt As Entity = TrnAct.GetObject(GrpId, OpenMode.ForRead)
                        ' Each member's List call writes that entity's properties to the command
                        ' line.
                        ElmEnt.List()
                    Next
                End Using
            Else
                ActEdt.WriteMessage(vbLf + "DS> Invalid Group Name!")
            End If
        End Using

    End Function


    Public Function ObjGroupObjLite(ByRef DatBas As Database,
                                    ByRef TrnAct As Transaction,
                                    ByVal GrpNam As String) As Boolean

        ' Starts

        Dim ObjEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        ' Open DicNam

        Using DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)

            ' List Group Entities

            If DboDik.Contains(GrpNam) Then
                Using GrpObj As Group = TrnAct.GetObject(DboDik.Item(GrpNam), OpenMode.ForWrite)
                    For Each GrpId As ObjectId In GrpObj.GetAllEntityIds
                        Dim ElmEnt As Entity = TrnAct.GetObject(GrpId, OpenMode.ForRead)
                        ' Highlight changes only the on-screen display of each member; the
                        ' entities themselves stay opened for read.
                        ElmEnt.Highlight()
                    Next
                End Using
            Else
                ObjEdt.WriteMessage(vbLf + "DS> Invalid Group Name!")
            End If
        End Using

    End Function


    Public Function ObjGroupObjRem(ByRef DatBas As Database,
                                   ByRef TrnAct As Transaction,
                                   ByVal GrpNam As String) As Boolean

        ' Open DicNam

        Using DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)

            ' Get DicSel

            If DboDik.Contains(GrpNam) Then

                ' Set STV Pickstyle to Circumvent Group Select

                Dim CurVal As Short = CShort(Application.GetSystemVariable("PICKSTYLE"))
                ' With PICKSTYLE 0, picking one member selects only that object instead of the
                ' whole group, so single members can be chosen for removal.
                Application.SetSystemVariable("PICKSTYLE", CShort(0))

                Dim SelMsg As String = "DS> Select objects to remove from group..."
                ActEdt.WriteMessage(vbLf + SelMsg)
                Dim ObjSst As SelectionSet
                Dim ObjSsp As PromptSelectionResult = ActEdt.GetSelection
                ' PICKSTYLE is restored before the status is checked, so a cancelled prompt still
                ' puts the setting back.
                Application.SetSystemVariable("PICKSTYLE", CurVal)

                If ObjSsp.Status = PromptStatus.OK Then
                    ObjSst = ObjSsp.Value
                Else
                    Exit Function
                End If

                'Remove Selection

                Using GrpSel As New ObjectIdCollection(ObjSst.GetObjectIds())
                    Dim GrpObj As Group = TrnAct.GetObject(DboDik.Item(GrpNam), OpenMode.ForWrite)
                    Try
                        Dim GrpIds As ObjectId() = GrpObj.GetAllEntityIds
                        Dim GrpRem As New ObjectIdCollection
                        For Each ObjId As ObjectId In GrpSel
                            ' Only ids that are current members are passed to Remove, and picked
                            ' objects outside the group are ignored.
                            If Array.IndexOf(GrpIds, ObjId) > -1 Then
                                GrpRem.Add(ObjId)
                            End If
                        Next
                        GrpObj.Remove(GrpRem)
                    Finally
                        If GrpObj IsNot Nothing Then
                            GrpObj.Dispose()
                        End If
                    End Try
                End Using
            Else
                ActEdt.WriteMessage(vbLf + "DS> Invalid Group Name!")
            End If
        End Using

    End Function


    Public Function ObjGroupOwners(ByRef DatBas As Database,
                                   ByRef TrnAct As Transaction) As List(Of String)

        Dim GrpNams As New List(Of String)

        Dim ObjOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object:")
        Dim ObjRes As PromptEntityResult = Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(ObjOpt)
        ' When the pick is cancelled, the list returned is empty.
        If ObjRes.Status = PromptStatus.OK Then
            Dim ElmId As ObjectId = ObjRes.ObjectId
            Dim ElmEnt As Entity = TrnAct.GetObject(ElmId, OpenMode.ForRead)
            Using DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
                For Each DikEnt As DictionaryEntry In DboDik
                    ' Ownership is tested the same way as in ObjGroupBackup, so the names listed
                    ' match what a backup would store for this object.
                    If ElmEnt.HasPersistentReactor(DikEnt.Value) Then
                        Using GrpOdk As Group = TrnAct.GetObject(DikEnt.Value, OpenMode.ForRead)
                            GrpNams.Add(GrpOdk.Name)
                        End Using
                    End If
                Next
            End Using
        End If

        Return GrpNams

    End Function


    Public Function ObjGroupRestore(ByRef DatBas As Database,
                                    ByRef TrnAct As Transaction) As Boolean

        ' Get Objects

        ActEdt.WriteMessage(vbLf + "DS> Select Objects for Group Restoration ...")
        Dim TypVal(0) As TypedValue
        TypVal(0) = New TypedValue(1001, AppNam)
        ' The filter on the 1001 application name admits only entities that carry a group backup,
        ' so every selected entity has extended data for AppNam.
        Dim SelFlt As New SelectionFilter(TypVal)
        Dim ObjSst As SelectionSet
        Dim ObjSsp As PromptSelectionResult = ActEdt.GetSelection(SelFlt)
        If ObjSsp.Status = PromptStatus.OK Then
            ObjSst = ObjSsp.Value
        Else
            Exit Function
        End If

        Dim DelOpt As New PromptKeywordOptions("")
        DelOpt.Message = vbLf + "DS> Remove Group Backup Information "
        DelOpt.Keywords.Add("Yes")
        DelOpt.Keywords.Add("No")
        DelOpt.Keywords.Default = "Yes"
        DelOpt.AllowNone = False
        ' The Yes/No answer is read before any group is touched; cancelling here changes nothing.
        Dim DelRes As PromptResult = ActEdt.GetKeywords(DelOpt)
        If DelRes.Status <> PromptStatus.OK Then Exit Function

        ' Process

        Using DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            ' AnoMap maps a saved anonymous name to the new anonymous name created for it during
            ' this run, so later entities with the same saved name rejoin that same new group.
            Dim AnoMap As New Dictionary(Of String, String)
            Using IdnSet As New ObjectIdCollection(ObjSst.GetObjectIds)
                For Each ElmId As ObjectId In IdnSet
                    Dim ElmEnt As Entity = TrnAct.GetObject(ElmId, OpenMode.ForWrite)
                    Dim AppDat As Array = ElmEnt.GetXDataForApplication(AppNam).AsArray
                    If AppDat.Length > 0 Then
                        For Each TypEnt As TypedValue In AppDat
                            ' Only 1000 strings hold group names; the 1001 header is skipped.
                            If TypEnt.TypeCode = 1000 Then
                                Dim GrpNam As String = CStr(TypEnt.Value)
                                ' Example: entity A saved "*A1" and no group "*A1" exists, so a
                                ' group is created and, say, gets the name "*A7", and
                                ' AnoMap("*A1") becomes "*A7". Entity B, also saved as "*A1", then
                                ' takes this branch and joins "*A7".
                                If GrpNam.StartsWith("*") AndAlso AnoMap.ContainsKey(GrpNam) Then
                                    GrpNam = AnoMap(GrpNam)
                                ElseIf DboDik.Contains(GrpNam) = False OrElse
                                       (GrpNam.StartsWith("*") AndAlso AnoMap.ContainsValue(GrpNam)) Then
                                    Using GrpObj As New Group("", True)
                                        ' A name starting with "*" marks an anonymous group.
                                        ' Storing under "*" lets the database assign a fresh
                                        ' anonymous name, and GrpNam takes that name so the lookup
                                        ' below finds the new group. Entities that share a saved
                                        ' anonymous name that no longer exists share one new group.
                                        If GrpNam.StartsWith("*") Then
                                            Dim SavNam As String = GrpNam
                                            DboDik.SetAt("*", GrpObj)
                                            GrpNam = GrpObj.Name
                                            AnoMap(SavNam) = GrpNam
                                        Else
                                            ' Named groups are created under their saved name, so
                                            ' later entities with the same name find the group
                                            ' through DboDik.Contains.
                                            DboDik.SetAt(GrpNam, GrpObj)
                                        End If
                                        TrnAct.AddNewlyCreatedDBObject(GrpObj, True)
                                    End Using
                                End If
                                Using GrpObj As Group = TrnAct.GetObject(DboDik.Item(GrpNam), OpenMode.ForWrite)
                                    ' The membership check keeps an entity from being appended
                                    ' twice, for example when a named group already exists and
                                    ' still holds it.
                                    If Array.IndexOf(GrpObj.GetAllEntityIds, ElmId) = -1 Then
                                        GrpObj.Append(ElmId)
                                    End If
                                End Using
                            End If
                        Next
                        ' Writing a buffer with only the application header replaces this
                        ' application's stored group names, so a later restore selection no longer
                        ' finds them.
                        If DelRes.StringResult = "Yes" Then
                            ElmEnt.XData = New ResultBuffer(New TypedValue(1001, AppNam))
                        End If
                    End If
                Next
            End Using
        End Using

    End Function


    Public Function ObjGroupSelect(ByRef DatBas As Database,
                                   ByRef TrnAct As Transaction,
                                   ByVal GrpNam As String) As Boolean

        ' Open DicNam

        Using DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DboDik.Contains(GrpNam) Then
                Using GrpObj As Group = TrnAct.GetObject(DboDik.Item(GrpNam), OpenMode.ForRead)
                    ' Empty groups leave the current implied selection unchanged.
                    If GrpObj.NumEntities > 0 Then
                        Dim GrpIds As ObjectId() = GrpObj.GetAllEntityIds
                        ActEdt.SetImpliedSelection(GrpIds)
                    End If
                End Using
            Else
                ActEdt.WriteMessage(vbLf + "DS> Invalid Group Name!")
            End If
        End Using

    End Function
    Public Function ObjGroupSelect(ByRef DatBas As Database,
                                   ByRef TrnAct As Transaction,
                                   ByVal NamLst As List(Of String)) As Boolean

        ' Ids from all listed groups are gathered into one list, and an entity in two listed
        ' groups appears twice.
        Dim SelIdn As New List(Of ObjectId)

        ' Open DicNam

        Dim DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        For Each GrpNam As String In NamLst
            If DboDik.Contains(GrpNam) Then
                Dim GrpObj As Group = TrnAct.GetObject(DboDik.Item(GrpNam), OpenMode.ForRead)
                If GrpObj.NumEntities > 0 Then
                    SelIdn.AddRange(GrpObj.GetAllEntityIds)
                End If
            Else
                ' An unknown name only prints a message, and the remaining names are still
                ' processed.
                ActEdt.WriteMessage(vbLf + "DS> Invalid Group Name!")
            End If
        Next

        ' Set Selection

        ActEdt.SetImpliedSelection(SelIdn.ToArray())

    End Function


    Public Function ObjGroupUngroup(ByRef DatBas As Database,
                                    ByRef TrnAct As Transaction,
                                    ByVal GrpNam As String) As Boolean

        ' Open DicNam

        Using DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DboDik.Contains(GrpNam) Then
                Using GrpObj As Group = TrnAct.GetObject(DboDik.Item(GrpNam), OpenMode.ForWrite)
                    ' Erasing the group removes only the group object; its member entities stay in
                    ' the drawing.
                    GrpObj.Erase()
                End Using
            Else
                ActEdt.WriteMessage(vbLf + "DS> Invalid Group Name!")
            End If
        End Using

    End Function


    Public Function ObjGroupZoom(ByRef DatBas As Database,
                                 ByRef TrnAct As Transaction,
                                 ByVal GrpNam As String) As Boolean

        ' Open DicNam

        Dim DboDik As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        If DboDik.Contains(GrpNam) Then
            Dim GrpObj As Group = TrnAct.GetObject(DboDik.Item(GrpNam), OpenMode.ForWrite)
            If GrpObj.NumEntities > 0 Then
                Dim NewVew As ViewTableRecord = Application.DocumentManager.MdiActiveDocument.Editor.GetCurrentView
                Dim GrpIdn As ObjectId() = GrpObj.GetAllEntityIds
                ' The extents start from the first member's box, and the loop then widens them
                ' with every member, the first included.
                Dim ObjEnt As Entity = TrnAct.GetObject(GrpIdn(0), OpenMode.ForRead)
                Dim GrpExt As New Extents3d(ObjEnt.GeometricExtents.MinPoint, ObjEnt.GeometricExtents.MaxPoint)
                For Each GrpId As ObjectId In GrpIdn
                    ObjEnt = TrnAct.GetObject(GrpId, OpenMode.ForRead)
                    GrpExt.AddExtents(ObjEnt.GeometricExtents)
                Next
                ' Example: a view 200 wide and 100 high gives AspRat 2. Members spanning 100 in X
                ' and 30 in Y give GrpHgt 100 and GrpWdt 30; since 100 > 30*2, GrpWdt becomes 50.
                Dim AspRat As Double = NewVew.Width / NewVew.Height
                Dim GrpHgt As Double = GrpExt.MaxPoint.X - GrpExt.MinPoint.X
                Dim GrpWdt As Double = GrpExt.MaxPoint.Y - GrpExt.MinPoint.Y
                If GrpHgt > (GrpWdt * AspRat) Then GrpWdt = GrpHgt / AspRat
                Dim GrpCen As New Point2d(((GrpExt.MaxPoint.X + GrpExt.MinPoint.X) / 2.0),
                                          ((GrpExt.MaxPoint.Y + GrpExt.MinPoint.Y) / 2.0))
                ' Continuing the example, the new view height is 50*1.05 = 52.5 and its width is
                ' 100*1.05 = 105, keeping the 2:1 ratio with a 5 percent margin.
                NewVew.Height = GrpWdt * 1.05
                NewVew.Width = GrpHgt * 1.05
                ' The view is centred on the midpoint of the combined X and Y extents.
                NewVew.CenterPoint = GrpCen
                ActEdt.SetCurrentView(NewVew)
            End If
        Else
            ActEdt.WriteMessage(vbLf + "DS> Invalid Group Name!")
        End If

    End Function

End Module
