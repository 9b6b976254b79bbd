' Maintains AutoCAD named groups in a drawing: it records group membership as XData, purges
' groups, adds and removes members, and lists, highlights, selects, zooms to or erases a named
' group. Most functions take a database and a transaction from the caller, open the group
' dictionary through it and look a group up by name, printing "Invalid Group Name!" when the name
' is absent. Changes persist only if the caller commits that transaction. An entity's groups are
' found by testing whether each group's id is among the entity's persistent reactors. ObjGroupMark
' uses no transaction and instead stores a position mark in the module's public fields.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Module ObjGroupCom
    ''' <summary>
    ''' Registered application name under which ObjGroupBackup writes each entity's group names as
    ''' XData.
    ''' </summary>
    Private Const AppNam As String = "DSTP_GRPSAVE"
    ''' <summary>
    ''' Mark set by ObjGroupMark: the drawing's fingerprint GUID, the last entity's id, and the
    ''' space that was current at marking time.
    ''' </summary>
    Public MrkIds As String = ""
    Public MrkOid As ObjectId = ObjectId.Null
    Public MrkSpc As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Prompts for a selection and writes onto each selected entity that belongs to at least one
    ''' group an XData list: a 1001 code holding AppNam, then one 1000 string per group name.
    ''' Example: an entity in groups "A" and "B" gets (1001 AppNam)(1000 "A")(1000 "B"). A cancelled
    ''' selection changes nothing.
    ''' </summary>
    Function ObjGroupBackup(ByRef DatBas As Database, ByRef TrnAct As Transaction) As Boolean
        Dim Prompt As String
        Dim ResBuf As ResultBuffer
        'Select entities
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Objects for Group Preservation ...")
        Dim ActSel As PromptSelectionResult = DocumentManager.MdiActiveDocument.Editor.GetSelection()
        'Test for OK Status
        If ActSel.Status = PromptStatus.OK Then
            Dim EntSel As SelectionSet = ActSel.Value
            'Define what registered application name for XData
            Using ReaAppTab As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
                If ReaAppTab.Has(AppNam) = False Then
                    Using ReaAppTabRec As New RegAppTableRecord()
                        ReaAppTabRec.Name = AppNam
                        ReaAppTab.Add(ReaAppTabRec)
                        TrnAct.AddNewlyCreatedDBObject(ReaAppTabRec, True)
                    End Using
                End If
            End Using
            'Selected objects loop
            Dim EntIds As ObjectId
            Using CurSpaEntCol As New ObjectIdCollection(EntSel.GetObjectIds)
                For Each EntIds In CurSpaEntCol
                    Dim GrpList As List(Of String) 'List of groups
                    Dim ObjCur As Entity
                    Dim ObjId As ObjectId
                    ObjId = EntIds 'actual entity
                    GrpList = New List(Of String)
                    ObjCur = TrnAct.GetObject(ObjId, OpenMode.ForWrite)
                    'Enumerating through the dictionary
                    Dim DicObjGrp As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
                    Using DicObjGrp 'DBDictionary

                        For Each Grp As DictionaryEntry In DicObjGrp
                            ' A group is a persistent reactor on each of its members, so this test
                            ' finds the groups containing the entity without opening every group's
                            ' member list.
                            If ObjCur.HasPersistentReactor(Grp.Value) Then
                                Using DBGrp As Group = TrnAct.GetObject(Grp.Value, OpenMode.ForRead)
                                    GrpList.Add(DBGrp.Name)
                                End Using
                            End If
                        Next
                    End Using

                    ' Entities in no group are skipped, so any XData they already carry under
                    ' AppNam is left as it was.
                    If GrpList.Count > 0 Then
                        ResBuf = New ResultBuffer
                        ResBuf.Add(New TypedValue(1001, AppNam))
                        For Each Prompt In GrpList
                            ResBuf.Add(New TypedValue(1000, Prompt))
                        Next
                        ' Assigning the buffer replaces the entity's existing data under AppNam
                        ' with the current group list.
                        ObjCur.XData = ResBuf
                    End If
                Next
            End Using
        End If
    End Function
    ''' <summary>
    ''' PurOpt "A" erases every group, and "E" erases only groups with zero members. Any other value
    ''' leaves all groups untouched.
    ''' </summary>
    Function ObjGroupPurge(ByRef DatBas As Database, ByRef TrnAct As Transaction, PurOpt As String) As Boolean
        Dim DicObjGrp As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        Dim GrpCur As Group
        For Each DicEnt As DictionaryEntry In DicObjGrp
            GrpCur = TrnAct.GetObject(DicEnt.Value, OpenMode.ForWrite)
            If PurOpt = "A" Then
                GrpCur.Erase()
            ElseIf PurOpt = "E" Then
                If GrpCur.NumEntities = 0 Then
                    GrpCur.Erase()
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Records the current drawing's fingerprint GUID and current space, and records the last
    ''' entity only when SelectLast returns exactly one object.
    ''' </summary>
    Function ObjGroupMark() As Boolean
        MrkIds = DocumentManager.MdiActiveDocument.Database.FingerprintGuid
        ' MrkOid is cleared first, so a drawing with no last entity leaves an empty mark instead
        ' of the previous drawing's entity.
        MrkOid = ObjectId.Null
        MrkSpc = DocumentManager.MdiActiveDocument.Database.CurrentSpaceId
        Dim Rslt As PromptSelectionResult = DocumentManager.MdiActiveDocument.Editor.SelectLast()
        If Not Rslt.Value Is Nothing AndAlso Rslt.Value.Count = 1 Then
            MrkOid = Rslt.Value(0).ObjectId
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Current Position Marked." & vbNewLine)
        End If
    End Function
    ''' <summary>
    ''' Prompts for objects and appends them to the named group. A cancelled selection changes
    ''' nothing.
    ''' </summary>
    Function ObjGroupObjAdd(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        Using DicObjGrp As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DicObjGrp.Contains(GrpNam) Then
                Dim PrmTxt = "DS> Select objects to add to group..."
                SupExtEditor.ActEdt.WriteMessage(vbLf & PrmTxt)
                Dim ObjSel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
                If ObjSel.Status = PromptStatus.OK Then
                    Dim EntSel As SelectionSet = ObjSel.Value
                    Using EntCol As New ObjectIdCollection(EntSel.GetObjectIds)
                        Using Objgrp As Group = TrnAct.GetObject(DicObjGrp(GrpNam), OpenMode.ForWrite)
                            Dim GrpIdsArr() As ObjectId = Objgrp.GetAllEntityIds
                            Dim EacEntOid As ObjectId
                            Dim EntNewCol As New ObjectIdCollection
                            For Each EacEntOid In EntCol
                                ' Only ids not already in the group are collected, so Append never
                                ' receives an existing member. Example: group {e1, e2} with
                                ' selection {e2, e3} appends just e3.
                                If Array.IndexOf(GrpIdsArr, EacEntOid) = -1 Then
                                    EntNewCol.Add(EacEntOid)
                                End If
                            Next
                            Objgrp.Append(EntNewCol)
                        End Using
                    End Using
                End If
            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using

    End Function
    ''' <summary>
    ''' Returns the member count of GrpNam. The name must already exist, because the dictionary
    ''' indexer is used here without a Contains check.
    ''' </summary>
    Function ObjGroupObjCnt(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Integer
        Dim GrpNum As Integer = 0
        Using DicObjGrp As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead)
            Using ObjGrp As Group = TrnAct.GetObject(DicObjGrp(GrpNam), OpenMode.ForRead)
                GrpNum = ObjGrp.NumEntities
            End Using
        End Using
        Return GrpNum
    End Function
    ''' <summary>
    ''' Runs each member's List method, which writes that entity's properties to the command line.
    ''' </summary>
    Function ObjGroupObjList(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        Using DicObjGrp As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DicObjGrp.Contains(GrpNam) Then
                Using ObjGrp As Group = TrnAct.GetObject(DicObjGrp(GrpNam), OpenMode.ForWrite)
                    Dim GrpIdsArr() As ObjectId = ObjGrp.GetAllEntityIds
                    Dim GrpCurEnt As Entity
                    Dim GrpIdCur As ObjectId
                    For Each GrpIdCur In GrpIdsArr
                        GrpCurEnt = TrnAct.GetObject(GrpIdCur, OpenMode.ForRead)
                        GrpCurEnt.List()
                    Next
                End Using
            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using
    End Function
    ''' <summary>
    ''' Highlight changes only how members are drawn on screen. It does not add them to any
    ''' selection set.
    ''' </summary>
    Function ObjGroupObjLite(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        Dim ActEdt As Editor = DocumentManager.MdiActiveDocument.Editor
        Using DicObjGrp As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DicObjGrp.Contains(GrpNam) Then
                Using DBGrp As Group = TrnAct.GetObject(DicObjGrp.Item(GrpNam), OpenMode.ForWrite)
                    Dim GrpIdsArr() As ObjectId = DBGrp.GetAllEntityIds
                    Dim ObjCur As Entity
                    Dim ObjIdCur As ObjectId
                    For Each ObjIdCur In GrpIdsArr
                        ObjCur = TrnAct.GetObject(ObjIdCur, OpenMode.ForRead)
                        ObjCur.Highlight()
                    Next
                End Using
            Else
                ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using
    End Function
    ''' <summary>
    ''' Prompts for objects and removes from the named group only those that are already members.
    ''' Selected objects outside the group are ignored.
    ''' </summary>
    Function ObjGroupObjRem(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        Using DicObjGrp As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DicObjGrp.Contains(GrpNam) Then
                ' PICKSTYLE 0 turns off group selection, so picking one member selects that entity
                ' alone instead of the whole group.
                Dim PrmPickPre As Short = GetSystemVariable("PICKSTYLE")
                SetSystemVariable("PICKSTYLE", CShort(0))
                Dim PrmTxt = "DS> Select objects to remove from group..."
                SupExtEditor.ActEdt.WriteMessage(vbLf & PrmTxt)
                Dim ObjSel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
                ' The previous PICKSTYLE value is restored straight after the prompt, before the
                ' status is checked, so a cancelled selection also gets its setting back.
                SetSystemVariable("PICKSTYLE", PrmPickPre)
                If ObjSel.Status = PromptStatus.OK Then
                    Dim EntSel As SelectionSet = ObjSel.Value
                    Using EntCol As New ObjectIdCollection(EntSel.GetObjectIds)
                        Using Objgrp As Group = TrnAct.GetObject(DicObjGrp(GrpNam), OpenMode.ForWrite)
                            Dim GrpIdsArr() As ObjectId = Objgrp.GetAllEntityIds
                            Dim EacEntOid As ObjectId
                            Dim EntSelCol As New ObjectIdCollection
                            For Each EacEntOid In EntCol
                                If Array.IndexOf(GrpIdsArr, EacEntOid) > -1 Then
                                    EntSelCol.Add(EacEntOid)
                                End If
                            Next
                            Objgrp.Remove(EntSelCol)
                        End Using
                    End Using
                End If
            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using
    End Function
    ''' <summary>
    ''' Prompts for a single entity and returns the names of every group whose id is among its
    ''' persistent reactors. Returns an empty list if the pick is cancelled or the entity is in no
    ''' group.
    ''' </summary>
    Function ObjGroupOwners(ByRef DatBas As Database, ByRef TrnAct As Transaction) As List(Of String)
        Dim Res As New List(Of String)
        Dim PrmPicEnt As New PromptEntityOptions(vbCrLf & "DS> Select Object:")
        Dim RusPicEnt As PromptEntityResult = DocumentManager.MdiActiveDocument.Editor.GetEntity(PrmPicEnt)
        If RusPicEnt.Status = PromptStatus.OK Then
            Dim ObjCur As Entity = TrnAct.GetObject(RusPicEnt.ObjectId, OpenMode.ForRead)
            'Enumerating through the dictionary
            Using DicObjGrp As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
                For Each Grp As DictionaryEntry In DicObjGrp
                    If ObjCur.HasPersistentReactor(Grp.Value) Then
                        Using DBGrp As Group = TrnAct.GetObject(Grp.Value, OpenMode.ForRead)
                            Res.Add(DBGrp.Name)
                        End Using
                    End If
                Next
            End Using
        End If
        Return Res
    End Function
    ''' <summary>
    ''' Makes the named group's members the pickfirst selection. An empty group leaves the current
    ''' selection unchanged.
    ''' </summary>
    Function ObjGroupSelect(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        Using DicObjGrp As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DicObjGrp.Contains(GrpNam) Then
                Using ObjDBGrp As Group = TrnAct.GetObject(DicObjGrp(GrpNam), OpenMode.ForRead)
                    If ObjDBGrp.NumEntities > 0 Then
                        Dim GrpIdsArr() As ObjectId = ObjDBGrp.GetAllEntityIds
                        SupExtEditor.ActEdt.SetImpliedSelection(GrpIdsArr)
                    End If
                End Using
            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using
    End Function
    ''' <summary>
    ''' Gathers the member ids of every named group into one implied selection and reports each name
    ''' that isn't found. An entity in two listed groups is added twice. The selection is set even
    ''' when nothing was collected.
    ''' </summary>
    Function ObjGroupSelect(ByRef DatBas As Database, ByRef TrnAct As Transaction, NamLst As List(Of String)) As Boolean
        Dim EnsIdsCol As New List(Of ObjectId)
        Dim DicObjGrp As DBDictionary
        Dim GrpNam As String
        Dim GrpCur As Group
        DicObjGrp = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        For Each GrpNam In NamLst
            If DicObjGrp.Contains(GrpNam) Then
                GrpCur = TrnAct.GetObject(DicObjGrp(GrpNam), OpenMode.ForRead)
                If GrpCur.NumEntities > 0 Then
                    EnsIdsCol.AddRange(GrpCur.GetAllEntityIds)
                End If
            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        Next
        SupExtEditor.ActEdt.SetImpliedSelection(EnsIdsCol.ToArray)
    End Function
    ''' <summary>
    ''' Erasing the Group object removes only the group definition. Its member entities stay in the
    ''' drawing.
    ''' </summary>
    Function ObjGroupUngroup(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        Using DicObjGrp As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            If DicObjGrp.Contains(GrpNam) Then
                Using ObjGrp As Group = TrnAct.GetObject(DicObjGrp(GrpNam), OpenMode.ForWrite)
                    ObjGrp.Erase()
                End Using
            Else
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
            End If
        End Using
    End Function
    ''' <summary>
    ''' Sets the view to the combined extents of all group members, centred on them, with a 5%
    ''' margin.
    ''' </summary>
    Function ObjGroupZoom(ByRef DatBas As Database, ByRef TrnAct As Transaction, GrpNam As String) As Boolean
        Dim DicObjGrp As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        Dim ObjGrp As Group
        If DicObjGrp.Contains(GrpNam) Then
            ObjGrp = TrnAct.GetObject(DicObjGrp(GrpNam), OpenMode.ForWrite)
            If ObjGrp.NumEntities > 0 Then
                Dim CurView As ViewTableRecord = DocumentManager.MdiActiveDocument.Editor.GetCurrentView
                Dim GrpIdsArr() As ObjectId = ObjGrp.GetAllEntityIds
                Dim EntInf As Entity = TrnAct.GetObject(GrpIdsArr(0), OpenMode.ForRead)
                Dim Gtm As Extents3d = EntInf.GeometricExtents

                ' The extents start from the first member's box, then the loop adds every member,
                ' the first included, so the result covers them all.
                Dim CurExt As Extents3d = New Extents3d(Gtm.MinPoint, EntInf.GeometricExtents.MaxPoint)

                For Each GrpIdCur As ObjectId In GrpIdsArr
                    EntInf = TrnAct.GetObject(GrpIdCur, OpenMode.ForRead)
                    CurExt.AddExtents(EntInf.GeometricExtents)
                Next
                ' Zoom
                Dim Scr As Double = CurView.Width / CurView.Height
                Dim CenPoi As Point2d
                Dim CurWid As Double
                Dim CurHit As Double
                With CurExt
                    CurWid = .MaxPoint.X - .MinPoint.X
                    CurHit = .MaxPoint.Y - .MinPoint.Y
                    ' When the extents are wider than the view's shape, the height is raised to
                    ' match the width. Example: a box 100 wide and 20 high with Scr 16/9 (about
                    ' 1.778) gives 20 × 1.778 ≈ 35.6, which is less than 100, so CurHit becomes
                    ' 100 / 1.778 = 56.25. The view height is then 59.06 and the width 105.
                    If CurWid > (CurHit * Scr) Then
                        CurHit = CurWid / Scr
                    End If
                    CenPoi = New Point2d((.MaxPoint.X + .MinPoint.X) / 2.0,
                                         (.MaxPoint.Y + .MinPoint.Y) / 2.0)
                    ' Both sizes are scaled by 1.05 so members on the edges of the extents are not
                    ' clipped.
                    CurView.Height = CurHit * 1.05
                    CurView.Width = CurWid * 1.05
                    CurView.CenterPoint = CenPoi
                    SupExtEditor.ActEdt.SetCurrentView(CurView)
                End With

            End If
        Else
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Invalid Group Name!")
        End If
    End Function
End Module
