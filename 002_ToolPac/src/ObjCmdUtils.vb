' Three editor commands split a picked curve into pieces and differ only in how they choose the
' break points. BreakAtPoint takes one point from the pick, optionally snapped to an end or
' midpoint, and remembers its mode in the registry. BreakDivide places points by segment count and
' BreakMeasure by segment length. Each passes the entity and its point list to Break and erases
' the original only when Break returns pieces, inside one transaction that is committed either
' way. All share the module-level editor ActEdt and database ActDbs.
Imports System.Math
Imports Teigha.Core
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
Imports Teigha.GraphicsSystem
Imports Teigha.Runtime
Imports Teigha.Colors
Imports IntelliCAD.EditorInput

Partial Public Module ObjCmdUtils
    '****
    Public Sub BreakAtPoint()
        '------------------------------
        'Break Selected Object at Specified Point Option  (Pick, Mid, End.)
        '------------------------------
        Dim PntLst As New List(Of Point3d)

        SetCommandHelp(ActEdt, "")
        Dim RegKey As String = "ObjBrkPnt"
        Dim ObjPO As New PromptKeywordOptions(vbCrLf & "DS> Specify Break Point:")
        ObjPO.Keywords.Add("Delete")
        ObjPO.Keywords.Add("Pick")
        ObjPO.Keywords.Add("End")
        ObjPO.Keywords.Add("Mid")
        ' The default keyword is the mode saved by the last successful run, falling back to "Pick"
        ' when nothing is stored.
        ObjPO.Keywords.Default = RegGetValue("ToolPac", RegKey, "PriOpt", "Pick")
        Dim ObjPR As PromptResult = ActEdt.GetKeywords(ObjPO)
        If ObjPR.Status <> PromptStatus.OK Then
            Exit Sub
        Else
            ' The choice is saved only after an OK result, so a cancelled prompt leaves the stored
            ' default unchanged.
            RegPutValue("ToolPac", RegKey, "PriOpt", ObjPR.StringResult)
        End If
        '
        Dim ObjEO As New PromptEntityOptions(vbCrLf & "DS> Select Object to Break:")
        ObjEO.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
        Dim ObjER As PromptEntityResult = ActEdt.GetEntity(ObjEO)
        If ObjER.Status <> PromptStatus.OK Then Exit Sub
        '
        ' Break the Selected Object at the Specified Point
        '
        Using NewTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            ' "Delete" breaks at the raw pick point just as "Pick" does, and differs only in the
            ' second prompt below. "End" and "Mid" pass the pick point through ActEdt.Snap with
            ' the matching object snap mode.
            Select Case ObjPR.StringResult
                Case "Pick", "Delete"
                    PntLst.Add(ObjER.PickedPoint)
                Case "End"
                    PntLst.Add(ActEdt.Snap("_END", ObjER.PickedPoint))
                Case "Mid"
                    PntLst.Add(ActEdt.Snap("_MID", ObjER.PickedPoint))
            End Select
            ' The original entity is erased only when Break returns at least one piece; otherwise
            ' a message is shown and the entity is left as it was.
            If Break(ObjER.ObjectId.GetObject(OpenMode.ForWrite), PntLst, False).Count = 0 Then
                EchoString(ActEdt, "DS> Error Breaking Selected Object !!!", True)
            Else
                ObjectErase(ActDbs, ObjER.ObjectId)
            End If
            ' The commit runs on both outcomes, so the new pieces are in the database before the
            ' Delete prompt asks for one of them.
            NewTrs.Commit()
        End Using
        '
        ' Select the New Portion to Delete
        '
        If ObjPR.StringResult = "Delete" Then
            Dim ObjEOP As New PromptEntityOptions(vbCrLf & "DS> Select Portion to Delete:")
            ObjEOP.SetRejectMessage(vbCrLf & "Delect only linear objects !!!")
            Dim ObjERP As PromptEntityResult = ActEdt.GetEntity(ObjEOP)
            If ObjERP.Status <> PromptStatus.OK Then Exit Sub
            '
            ' Delete Portion of Selected Object
            '
            Using NewTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                ObjectErase(ActDbs, ObjERP.ObjectId)
                NewTrs.Commit()
            End Using
        End If
    End Sub

    '****
    Public Sub BreakDivide()
        '------------------------------
        'Break Selected Object by Dividing to Number of Segments
        '------------------------------

        SetCommandHelp(ActEdt, "")
        Dim ObjEO As New PromptEntityOptions(vbCrLf & "DS> Select Object to Break:")
        ObjEO.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
        Dim ObjER As PromptEntityResult = ActEdt.GetEntity(ObjEO)
        If ObjER.Status <> PromptStatus.OK Then Exit Sub
        Dim IntOpt As New PromptIntegerOptions(vbCrLf & "DS> Number of Segments:")
        IntOpt.DefaultValue = 10
        Dim IntRes As PromptIntegerResult = ActEdt.GetInteger(IntOpt)
        If IntRes.Status <> PromptStatus.OK Then Exit Sub
        '
        ' Using a New Transaction to get the selected Object's Data
        '
        Using NewTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Obj As Entity = ObjER.ObjectId.GetObject(OpenMode.ForWrite)
            ' Non-linear entities are rejected here before the entity is treated as a Curve.
            If IsLinear(Obj) Then
                Dim PntLst As New List(Of Point3d)
                Dim ObjCrv As Curve = Obj
                ' The spacing comes from the 2D length. For example, a length of 100 with 10
                ' segments gives Stp 10, and d = 1 to 9 yields points at 10 through 90. The ends
                ' are not included, so Break gets 9 interior points, and a count of 1 yields no
                ' points.
                Dim Dst As Double = Length2D(ObjCrv)
                Dim Stp As Double = Dst / IntRes.Value
                For d As Integer = 1 To IntRes.Value - 1
                    PntLst.Add(ObjCrv.GetPointAtDist(d * Stp))
                Next
                If Break(Obj, PntLst, False).Count > 0 Then
                    Obj.Erase()
                Else
                    EchoString(ActEdt, "DS> Error Breaking Selected Object !!!", True)
                End If
            Else
                EchoString(ActEdt, "DS> Select Object Was Not Linear !!!", True)
            End If
            NewTrs.Commit()
        End Using
    End Sub
    '****
    Public Sub BreakMeasure()
        '------------------------------
        'Break Selected Object by Measure Value to Segments
        '------------------------------

        SetCommandHelp(ActEdt, "")
        Dim ObjEO As New PromptEntityOptions(vbCrLf & "DS> Select Object to Break:")
        ObjEO.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
        Dim ObjER As PromptEntityResult = ActEdt.GetEntity(ObjEO)
        If ObjER.Status <> PromptStatus.OK Then Exit Sub
        Dim DblOpt As New PromptDoubleOptions(vbCrLf & "DS> Length of Segments:")
        DblOpt.DefaultValue = 10.0
        Dim DblRes As PromptDoubleResult = ActEdt.GetDouble(DblOpt)
        If DblRes.Status <> PromptStatus.OK Then Exit Sub
        '
        ' Using a New Transaction to get the selected Object's Data
        '
        Using NewTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Obj As Entity = ObjER.ObjectId.GetObject(OpenMode.ForWrite)
            If IsLinear(Obj) Then
                Dim PntLst As New List(Of Point3d)
                Dim ObjCrv As Curve = Obj
                Dim Dst As Double = Length2D(ObjCrv)
                Dim Stp As Double = DblRes.Value
                ' A zero step is skipped because a For loop with Step 0 would never advance.
                If DblRes.Value <> 0 Then
                    ' Points start one step in and stop once d passes the length. For example, a
                    ' length of 25 with a step of 10 gives points at 10 and 20. A length of
                    ' exactly 30 would also add a point at 30, the curve's end.
                    For d As Double = Stp To Dst Step DblRes.Value
                        PntLst.Add(ObjCrv.GetPointAtDist(d))
                    Next
                End If
                ' As in BreakDivide, the original is erased only when Break returns pieces, and
                ' the commit below runs in every case.
                If Break(Obj, PntLst, False).Count > 0 Then
                    Obj.Erase()
                Else
                    EchoString(ActEdt, "DS> Error Breaking Selected Object !!!", True)
                End If
            Else
                EchoString(ActEdt, "DS> Select Object Was Not Linear !!!", True)
            End If
            NewTrs.Commit()
        End Using
    End Sub
    '****


End Module
