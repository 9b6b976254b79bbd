' Manages drawing groups through a database's group dictionary. It saves each selected object's
' group memberships as extended data and rebuilds groups from that data. It also adds, removes,
' lists, highlights, selects, zooms to, counts, erases and purges groups by name. Membership is
' found by testing whether an object holds a persistent reactor to a group's id, and backup data
' is stored under one registered application name so the restore step can filter for it. Each
' routine works inside a transaction the caller passes in, and the marker fields are shared state
' filled by the mark routine.
Imports IntelliCAD.ApplicationServices.Core
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput
Imports ToolPac.SupExtEditor

Public Module ObjGroupCom
    ''' <summary>
    ''' Registered application name for the backup extended data; the restore step's selection
    ''' filter matches this same name, so changing it leaves existing backups unreachable.
    ''' </summary>
    Private Const AppNam = "DSTP_GRPSAVE"
    ''' <summary>
    ''' Set by ObjGroupMark to the active database's fingerprint GUID; empty until a mark is made.
    ''' </summary>
    Public MrkIds As String = ""
    ''' <summary>
    ''' Last-created object at the time of marking, or Null when SelectLast did not return exactly
    ''' one object.
    ''' </summary>
    Public MrkOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Space that was current when the mark was made.
    ''' </summary>
    Public MrkSpc As ObjectId = ObjectId.Null
    '********************************************************************************************************************
    'backup selected objects into groups
    Public Function ObjGroupBackup(ByRef DatBas As Database, ByRef TrnAct As Transaction) As Boolean
        ' Records the names of all groups that each selected object belongs to; objects in no
        ' group are left untouched, and a cancelled selection exits before anything is written.
        ActEdt.WriteMessage(vbLf & "DS> Select Objects for Group Preservation ...")
        Dim Res As PromptSelectionResult = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetSelection
        Dim SelSet As SelectionSet
        Dim GrpLst As List(Of String)
        Dim GrpNam As String
        If Res.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
            SelSet = Res.Value
        Else
            Exit Function
        End If
        ' Extended data can only be attached under a registered application name, so the name is
        ' added to the RegApp table the first time and skipped afterwards.
        Using RegTbl As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
            If RegTbl.Has(AppNam) = False Then
                Using NewReg As New RegAppTableRecord()
                    NewReg.Name = AppNam
                    RegTbl.Add(NewReg)
                    TrnAct.AddNewlyCreatedDBObject(NewReg, True)
                End Using
            End If
        End Using
        Using SetObjId As New ObjectIdCollection(SelSet.GetObjectIds)
            For Each ObjId As ObjectId In SetObjId
                GrpLst = New List(Of String)
                ' Opened for write because its extended data may be replaced below.
                Dim Obj As Entity = TrnAct.GetObject(ObjId, OpenMode.ForWrite)
                'find out what groups will now own this object - it can only be owned by one new group
                'the object gets updated to know which group it is in
                Using GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
                    ' Membership is found by scanning every group in the dictionary and testing
                    ' for a persistent reactor to that group's id, so the work grows with objects
                    ' times groups.
                    For Each dbo As DictionaryEntry In GrpDic
                        If Obj.HasPersistentReactor(dbo.Value) Then
                            Using GrpObj As Group = TrnAct.GetObject(dbo.Value, OpenMode.ForRead)
                                GrpLst.Add(GrpObj.Name)
                            End Using
                        End If
                    Next
                End Using
                If GrpLst.Count > 0 Then
                    ' The buffer holds the application name first, then one ASCII string per
                    ' group. For example, an object in groups "DOORS" and "*A2" gets
                    ' [DSTP_GRPSAVE, "DOORS", "*A2"]. Assigning it replaces any earlier backup
                    ' under this name, so re-running refreshes the data rather than accumulating
                    ' it.
                    Dim RetBuf As New ResultBuffer()
                    RetBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                    For Each GrpNam In GrpLst
                        RetBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, GrpNam))
                    Next
                    Obj.XData = RetBuf
                End If
            Next
        End Using
    End Function
    'purge blank groups
    Public Function ObjGroupPurge(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal PurOpt As String) As Boolean
        ' Option "A" erases every group, "E" erases only groups with no members, and any other
        ' value leaves the dictionary unchanged; member objects are not erased in either case.
        Dim GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        For Each dic As DictionaryEntry In GrpDic
            ' Opened for write before the option is tested because either branch may erase it.
            Dim GrpObj As Group = TrnAct.GetObject(dic.Value, OpenMode.ForWrite)
            If PurOpt = "A" Then
                'erase the group
                GrpObj.Erase()
            ElseIf PurOpt = "E" AndAlso GrpObj.NumEntities = 0 Then
                'erase empty groups
                GrpObj.Erase()
            End If
        Next
    End Function
    'mark current position
    Public Function ObjGroupMark() As Boolean
        ' The object id is cleared before the lookup, so a failed SelectLast does not leave an
        ' object from an earlier mark alongside the new drawing and space.
        MrkIds = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
        MrkOid = ObjectId.Null
        MrkSpc = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.CurrentSpaceId
        Dim Res As PromptSelectionResult = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectLast()
        If Not Res.Value Is Nothing Then
            ' Only a single-object result counts as a mark, and the confirmation prints only then,
            ' so no message means no object was recorded.
            If Res.Value.Count = 1 Then
                MrkOid = Res.Value(0).ObjectId
                ActEdt.WriteMessage(vbLf & "DS> Current Position Marked." & vbCrLf)
            End If
        End If
    End Function
    'add object to group
    Public Function ObjGroupObjAdd(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal GrpNam As String) As Boolean
        ' The group must already exist; the user is prompted only after the name is validated, and
        ' a cancelled selection changes nothing.
        Using GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            Dim GrpObj As Group
            If GrpDic.Contains(GrpNam) Then
                Dim Msg As String = "DS> Select objects to add to group..."
                ActEdt.WriteMessage(vbLf & Msg)
                Dim SelRes As PromptSelectionResult = ActEdt.GetSelection
                Dim SelSet As SelectionSet
                If SelRes.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
                    SelSet = SelRes.Value
                    Using ObjIds As New ObjectIdCollection(SelSet.GetObjectIds)
                        GrpObj = TrnAct.GetObject(GrpDic(GrpNam), OpenMode.ForWrite)
                        Try
                            ' Existing members are read once and each selected id is checked
                            ' against them, so only new objects are appended. For example, a group
                            ' {A,B} with selection {B,C} appends just C.
                            Dim RctIds As ObjectId() = GrpObj.GetAllEntityIds
                            'put selection which are not already in the group
                            Dim DifIds As New ObjectIdCollection
                            For Each ID As ObjectId In ObjIds
                                If Array.IndexOf(RctIds, ID) = -1 Then
                                    DifIds.Add(ID)
                                End If
                            Next
                            GrpObj.Append(DifIds)
                        Finally
                            ' Disposing in Finally releases the group even if Append throws.
                            If GrpObj IsNot Nothing Then
                                GrpObj.Dispose()
                            End If
                        End Try
                    End Using
                End If
            Else
                ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using
    End Function
    'count objects in group
    Public Function ObjGroupObjCnt(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal GrpNam As String) As Integer
        ' Returns the member count without first checking the name, so the caller must pass a name
        ' that exists in the group dictionary.
        Dim CntObj As Integer = 0
        Using GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead)
            Using GrpObj As Group = TrnAct.GetObject(GrpDic(GrpNam), OpenMode.ForRead)
                CntObj = GrpObj.NumEntities
            End Using
        End Using
        Return CntObj
    End Function
    'list objects in group
    Public Function ObjGroupObjList(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal GrpNam As String) As Boolean
        ' Prints each member's properties to the command line through Entity.List; an unknown name
        ' only writes a message.
        Using GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If GrpDic.Contains(GrpNam) Then
                Using GrpObj As Group = TrnAct.GetObject(GrpDic(GrpNam), OpenMode.ForWrite)
                    Dim RctIds As ObjectId() = GrpObj.GetAllEntityIds
                    For Each RctId In RctIds
                        Dim Rct As Entity = TrnAct.GetObject(RctId, OpenMode.ForRead)
                        Rct.List()
                    Next
                End Using
            Else
                ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using
    End Function
    'highlight objects in group
    Public Function ObjGroupObjLite(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal GrpNam As String) As Boolean
        ' Takes its own reference to the active editor for the error message; highlighting is
        ' visual and changes neither the selection nor the database.
        Dim AcdEdt As Editor = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Using GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If GrpDic.Contains(GrpNam) Then
                Using GrpObj As Group = TrnAct.GetObject(GrpDic(GrpNam), OpenMode.ForWrite)
                    Dim RctIds As ObjectId() = GrpObj.GetAllEntityIds
                    For Each RctId In RctIds
                        Dim Rct As Entity = TrnAct.GetObject(RctId, OpenMode.ForRead)
                        Rct.Highlight()
                    Next
                End Using
            Else
                AcdEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using
    End Function
    'remove object from group
    Public Function ObjGroupObjRem(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal GrpNam As String) As Boolean
        Using GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If GrpDic.Contains(GrpNam) Then
                'kill pickstyle temporarily
                Dim LclPst As Short = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("PICKSTYLE")
                Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("PICKSTYLE", CShort(0))
                Dim Msg As String = "DS> Select objects to remove from group..."
                ActEdt.WriteMessage(vbLf & Msg)
                Dim SelRes As PromptSelectionResult = ActEdt.GetSelection
                Dim SelSet As SelectionSet
                'restore pickstyle
                Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("PICKSTYLE", LclPst)
                If SelRes.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
                    SelSet = SelRes.Value
                    Using ObjIds As New ObjectIdCollection(SelSet.GetObjectIds)
                        Using GrpObj As Group = TrnAct.GetObject(GrpDic(GrpNam), OpenMode.ForWrite)
                            Dim RctIds As ObjectId() = GrpObj.GetAllEntityIds
                            'put selection which are already in the group
                            Dim DifIds As New ObjectIdCollection
                            For Each ID As ObjectId In ObjIds
                                ' Only selected ids that are current members are passed to Remove.
                                ' For example, a group {A,B,C} with selection {B,D} removes just
                                ' B.
                                If Array.IndexOf(RctIds, ID) > -1 Then
                                    DifIds.Add(ID)
                                End If
                            Next
                            GrpObj.Remove(DifIds)
                        End Using
                    End Using
                End If
            Else
                ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using
    End Function
    '************************************************************************************************************
    Public Function ObjGroupOwners(ByRef DatBas As Database, ByRef TrnAct As Transaction) As List(Of String)
        ' Returns the names of every group the picked object belongs to, using the same
        ' persistent-reactor test as the backup; a cancelled pick or an ungrouped object gives an
        ' empty list.
        Dim OwnLst As New List(Of String)
        'get entity owner exit if none
        Dim PNO As New IntelliCAD.EditorInput.PromptEntityOptions(vbCrLf & "DS> Select Object:")
        Dim PNR As IntelliCAD.EditorInput.PromptEntityResult = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetEntity(PNO)
        If PNR.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
            Dim ObjId As ObjectId = PNR.ObjectId
            Dim Enti As Entity = TrnAct.GetObject(ObjId, OpenMode.ForRead)
            Using GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
                For Each dbo As DictionaryEntry In GrpDic
                    If Enti.HasPersistentReactor(dbo.Value) Then
                        Using GrpObj As Group = TrnAct.GetObject(dbo.Value, OpenMode.ForRead)
                            OwnLst.Add(GrpObj.Name)
                        End Using
                    End If
                Next
            End Using
        End If
        Return OwnLst
    End Function
    '************************************************************************************************************
    'restore group backup data
    Public Function ObjGroupRestore(ByRef DatBas As Database, ByRef TrnAct As Transaction) As Boolean
        Dim SelSet As SelectionSet
        Dim Enti As Entity
        ' Reverses ObjGroupBackup; the selection filter admits only objects carrying extended data
        ' under the backup application name.
        ActEdt.WriteMessage(vbLf & "DS> Select Objects for Group Restoration ...")
        Dim FilTyp As TypedValue() = New TypedValue(0) {}
        FilTyp(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam)
        Dim PFil As New SelectionFilter(FilTyp)
        Dim Res As PromptSelectionResult = ActEdt.GetSelection(PFil)
        If Res.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
            SelSet = Res.Value
        Else
            Exit Function
        End If
        ' The answer decides whether backup data is stripped after restoring; Yes is the default,
        ' and cancelling exits before any group is touched.
        Dim PKO As New PromptKeywordOptions("")
        PKO.Message = vbLf & "DS> Remove Group Backup Information "
        PKO.Keywords.Add("Yes")
        PKO.Keywords.Add("No")
        PKO.Keywords.Default = "Yes"
        PKO.AllowNone = False
        Dim KEY As IntelliCAD.EditorInput.PromptResult = ActEdt.GetKeywords(PKO)
        If KEY.Status <> IntelliCAD.EditorInput.PromptStatus.OK Then
            Exit Function
        End If
        ' Maps each stored anonymous group name to the name the newly created group actually
        ' received, because anonymous names are assigned by the database rather than chosen.
        Dim AnoMap As New Dictionary(Of String, String)
        Using GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            Using SetObjId As New ObjectIdCollection(SelSet.GetObjectIds)
                For Each ObjId As ObjectId In SetObjId
                    Enti = TrnAct.GetObject(ObjId, OpenMode.ForWrite)
                    ' The array starts with the application-name entry; only ASCII-string entries,
                    ' which are the stored group names, are acted on.
                    Dim ExdArr As Array = Enti.GetXDataForApplication(AppNam).AsArray
                    If ExdArr.Length > 0 Then
                        For Each dpb In ExdArr
                            Dim GrpExd As TypedValue = dpb
                            If GrpExd.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                Dim GrpNam As String = GrpExd.Value
                                ' A stored group that no longer exists, or whose anonymous name a
                                ' group made here took, is recreated as an empty, selectable
                                ' group, and the object is then appended to it.
                                If AnoMap.ContainsKey(GrpNam) Then
                                    ' Later objects from the same stored anonymous group join the
                                    ' group made for the first one. For example, with "*A3" mapped
                                    ' to "*A9", every object that stored "*A3" goes into "*A9".
                                    GrpNam = AnoMap(GrpNam)
                                ElseIf GrpDic.Contains(GrpNam) = False OrElse AnoMap.ContainsValue(GrpNam) Then
                                    Using Grp As New Group("", True)
                                        If GrpNam.StartsWith("*") Then
                                            ' Storing under the key "*" makes the dictionary
                                            ' generate a fresh anonymous name, which is read back
                                            ' from Grp.Name after SetAt.
                                            GrpDic.SetAt("*", Grp)
                                            AnoMap(GrpNam) = Grp.Name
                                            GrpNam = Grp.Name
                                        Else
                                            ' A named group is recreated under its stored name, so
                                            ' later objects that stored the same name find it in
                                            ' the dictionary and join it.
                                            GrpDic.SetAt(GrpNam, Grp)
                                        End If
                                        TrnAct.AddNewlyCreatedDBObject(Grp, True)
                                    End Using
                                End If
                                Using GrpObj As Group = TrnAct.GetObject(GrpDic(GrpNam), OpenMode.ForWrite)
                                    ' Appending is skipped for objects that are already members,
                                    ' for example when the restore is run twice on the same
                                    ' selection.
                                    If Array.IndexOf(GrpObj.GetAllEntityIds, ObjId) = -1 Then
                                        GrpObj.Append(ObjId)
                                    End If
                                End Using
                                'remove XData from object to indicate group restoration
                            End If
                        Next
                        If KEY.StringResult = "Yes" Then
                            ' A buffer holding only the application name clears this application's
                            ' data from the object, so it no longer passes the restore filter;
                            ' extended data of other applications stays.
                            Enti.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                        End If
                    End If
                Next
            End Using
        End Using
    End Function
    'select objects in group
    Public Function ObjGroupSelect(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal GrpNam As String) As Boolean
        ' Puts the group's members into the implied selection for the next command; an empty group
        ' leaves the current selection as it is.
        Using GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If GrpDic.Contains(GrpNam) Then
                Using Grp As Group = TrnAct.GetObject(GrpDic(GrpNam), OpenMode.ForRead)
                    If Grp.NumEntities > 0 Then
                        Dim ObjIds As ObjectId() = Grp.GetAllEntityIds
                        ActEdt.SetImpliedSelection(ObjIds)
                    End If
                End Using
            Else
                ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using
    End Function
    'select objects in group
    Public Function ObjGroupSelect(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal NamLst As List(Of String)) As Boolean
        ' Gathers members of every listed group into one implied selection. An unknown name is
        ' reported and skipped without stopping the rest, and an object in two listed groups
        ' appears twice.
        Dim ObjLst As New List(Of ObjectId)
        Dim GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        For Each GrpNam In NamLst
            If GrpDic.Contains(GrpNam) Then
                Dim Grp As Group = TrnAct.GetObject(GrpDic(GrpNam), OpenMode.ForRead)
                If Grp.NumEntities > 0 Then
                    ObjLst.AddRange(Grp.GetAllEntityIds)
                End If
            Else
                ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        Next
        ' Called even when nothing was gathered, in which case an empty array is passed.
        ActEdt.SetImpliedSelection(ObjLst.ToArray)
    End Function
    'ungroup objects in group
    Public Function ObjGroupUngroup(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal GrpNam As String) As Boolean
        ' Erasing the group object dissolves only the grouping; the member entities remain in the
        ' drawing.
        Using GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If GrpDic.Contains(GrpNam) Then
                Using GrpObj As Group = TrnAct.GetObject(GrpDic(GrpNam), OpenMode.ForWrite)
                    GrpObj.Erase()
                End Using
            Else
                ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using
    End Function
    'zoom object in group
    Public Function ObjGroupZoom(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal GrpNam As String) As Boolean
        Dim GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        If GrpDic.Contains(GrpNam) Then
            Dim GrpObj As Group = TrnAct.GetObject(GrpDic(GrpNam), OpenMode.ForWrite)
            ' Fits all members into the current view while keeping its width-to-height ratio; an
            ' empty group leaves the view unchanged.
            If GrpObj.NumEntities > 0 Then
                Dim AcdVew As ViewTableRecord = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetCurrentView
                Dim ObjIds As ObjectId() = GrpObj.GetAllEntityIds
                Dim Enti As Entity = TrnAct.GetObject(ObjIds(0), OpenMode.ForRead)
                ' The box starts as the first member's extents and grows by each member's extents,
                ' giving the union of all members; only X and Y are used afterwards.
                Dim ExtMax As New Extents3d(Enti.GeometricExtents.MinPoint, Enti.GeometricExtents.MaxPoint)
                For Each ObjId In ObjIds
                    Enti = TrnAct.GetObject(ObjId, OpenMode.ForRead)
                    ExtMax.AddExtents(Enti.GeometricExtents)
                Next
                Dim TgtRat As Double = AcdVew.Width / AcdVew.Height
                Dim DisWid As Double = ExtMax.MaxPoint.X - ExtMax.MinPoint.X
                Dim DisHgt As Double = ExtMax.MaxPoint.Y - ExtMax.MinPoint.Y
                ' When the box is wider than the view's ratio allows, the height is raised to
                ' match. For example, a 200×100 view (ratio 2) and a 50×10 box give height 25,
                ' then 26.25 by 52.5 after the 5% margin.
                If DisWid > DisHgt * TgtRat Then DisHgt = DisWid / TgtRat
                ' The view is centred on the middle of the box; for example, corners (0,0) and
                ' (50,10) give centre (25,5).
                Dim EmCrx As New Point2d((ExtMax.MaxPoint.X + ExtMax.MinPoint.X) / 2, (ExtMax.MaxPoint.Y + ExtMax.MinPoint.Y) / 2)
                AcdVew.Height = DisHgt * 1.05 ' ViewFact
                AcdVew.Width = DisWid * 1.05 ' ViewFact
                AcdVew.CenterPoint = EmCrx
                ActEdt.SetCurrentView(AcdVew)
            End If
        Else
            ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
        End If
    End Function
End Module
