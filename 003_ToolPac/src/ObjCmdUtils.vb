' Three editor commands that split one picked linear entity into separate pieces. Each command
' prompts for its options and the entity, then builds a list of break points on the curve. It
' opens the entity for write inside a transaction and hands the entity and points to
' SupExtEntity.Break. The original is erased only when Break returns at least one new segment.
' BreakAtPoint uses one point from the pick or an object snap; BreakDivide and BreakMeasure space
' points along the curve by segment count or by segment length.
#Region "Imports directives"
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports ToolPac.SupExtDatabase
Imports ToolPac.SupExtEditor
Imports ToolPac.SupExtEntity
Imports ToolPac.SupExtRegistry
Imports ToolPac.SupExtString
Imports ToolPac.SupExtTransaction
Imports ToolPac.SupExtCurve
Imports ToolPac.SupExtMath
Imports ToolPac.CallBackUtils
#End Region

Partial Public Module ObjCmdUtils
    Public Sub BreakAtPoint()
        SetCommandHelp(ActEdt, "") : Dim strSec As String = "ObjBrkPnt"
        Dim KwdOptObj As New PromptKeywordOptions(vbLf & "DS> Specify Break Point:")
        KwdOptObj.Keywords.Add("Delete") : KwdOptObj.Keywords.Add("Pick")
        KwdOptObj.Keywords.Add("End") : KwdOptObj.Keywords.Add("Mid")
        ' The default keyword is read from the registry section ObjBrkPnt and falls back to
        ' "Pick". After an accepted answer, the choice is written back, so the next run offers the
        ' last option used.
        KwdOptObj.Keywords.Default = RegGetValue("ToolPac", strSec, "PriOpt", "Pick")
        Dim KwdResObj As PromptResult = ActEdt.GetKeywords(KwdOptObj)
        If KwdResObj.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("ToolPac", strSec, "PriOpt", KwdResObj.StringResult)
        Dim EntOptObj As New PromptEntityOptions(vbLf & "DS> Select Object to Break:")
        EntOptObj.SetRejectMessage(vbLf & "Select only linear objects !!!")
        Dim EntResObj As PromptEntityResult = ActEdt.GetEntity(EntOptObj)
        If EntResObj.Status <> PromptStatus.OK Then Exit Sub
        Using TrnMng As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BrkPnt As New List(Of Point3d)
            ' "Pick" and "Delete" break at the raw pick point. "End" and "Mid" run the pick point
            ' through the editor's endpoint or midpoint object snap first.
            Select Case KwdResObj.StringResult
                Case "Pick", "Delete" : BrkPnt.Add(EntResObj.PickedPoint)
                Case "End" : BrkPnt.Add(ActEdt.Snap("_END", EntResObj.PickedPoint))
                Case "Mid" : BrkPnt.Add(ActEdt.Snap("_MID", EntResObj.PickedPoint))
            End Select
            Dim Ent As Entity = EntResObj.ObjectId.GetObject(OpenMode.ForWrite)
            Dim SegObj As List(Of ObjectId) = SupExtEntity.Break(Ent, BrkPnt, False)
            If SegObj.Count = 0 Then EchoString(ActEdt, "DS> Error Breaking Selected Object !!!", True)
            ' The original is erased only if Break produced segments, so a failed break leaves the
            ' entity unchanged.
            If SegObj.Count > 0 Then ObjectErase(ActDbs, EntResObj.ObjectId)
            TrnMng.Commit()
        End Using
        ' This second prompt runs after the first transaction has committed, so the new segments
        ' already exist in the database and one of them can be picked and erased.
        If KwdResObj.StringResult = "Delete" Then
            Dim EntOptObj2 As New PromptEntityOptions(vbLf & "DS> Select Portion to Delete:")
            EntOptObj2.SetRejectMessage(vbLf & "Delect only linear objects !!!")
            Dim EntResObj2 As PromptEntityResult = ActEdt.GetEntity(EntOptObj2)
            If EntResObj2.Status <> PromptStatus.OK Then Exit Sub
            Using TrnMng As Transaction = ActDbs.TransactionManager.StartTransaction
                ObjectErase(ActDbs, EntResObj2.ObjectId)
                TrnMng.Commit()
            End Using
        End If
    End Sub
    Public Sub BreakDivide()
        SetCommandHelp(ActEdt, "") : Dim EntOptObj As New PromptEntityOptions(vbLf & "DS> Select Object to Break:")
        EntOptObj.SetRejectMessage(vbLf & "Select only linear objects !!!")
        Dim EntResObj As PromptEntityResult = ActEdt.GetEntity(EntOptObj)
        If EntResObj.Status <> PromptStatus.OK Then Exit Sub
        Dim IntOptObj As New PromptIntegerOptions(vbLf & "DS> Number of Segments:")
        IntOptObj.DefaultValue = 10 : Dim IntResObj As PromptIntegerResult = ActEdt.GetInteger(IntOptObj)
        If IntResObj.Status <> PromptStatus.OK Then Exit Sub
        Using TrnMng As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Ent As Entity = EntResObj.ObjectId.GetObject(OpenMode.ForWrite)
            If SupExtEntity.IsLinear(Ent) = True Then
                Dim BrkPnt As New List(Of Point3d)
                Dim CvtObj As Curve = Ent : Dim Stp As Double, Dst As Double : Dim Len As Double = SupExtCurve.Length2D(CvtObj)
                ' The step is the 2D length divided by the segment count. For example, a length of
                ' 100 with 4 segments gives a step of 25.
                Stp = Len / IntResObj.Value
                ' The loop stops at count minus one, so no point is placed at the curve's end.
                ' With the example above, points fall at distances 25, 50 and 75, giving four
                ' pieces. A count of 1 leaves the list empty.
                For I As Integer = 1 To IntResObj.Value - 1
                    Dst = Stp * I
                    BrkPnt.Add(CvtObj.GetPointAtDist(Dst))
                Next
                Dim SegObj As List(Of ObjectId) = SupExtEntity.Break(Ent, BrkPnt, False)
                ' Ent was opened for write in this transaction, so it can be erased directly once
                ' Break has returned segments.
                If SegObj.Count > 0 Then Ent.Erase() Else EchoString(ActEdt, "DS> Error Breaking Selected Object !!!", True)
            Else
                EchoString(ActEdt, "DS> Select Object Was Not Linear !!!", True)
            End If
            TrnMng.Commit()
        End Using
    End Sub
    Public Sub BreakMeasure()
        SetCommandHelp(ActEdt, "") : Dim EntOptObj As New PromptEntityOptions(vbLf & "DS> Select Object to Break:")
        EntOptObj.SetRejectMessage(vbLf & "Select only linear objects !!!")
        Dim EntResObj As PromptEntityResult = ActEdt.GetEntity(EntOptObj)
        If EntResObj.Status <> PromptStatus.OK Then Exit Sub
        Dim DblOptObj As New PromptDoubleOptions(vbLf & "DS> Length of Segments:")
        DblOptObj.DefaultValue = 10 : DblOptObj.AllowZero = False
        Dim DblResObj As PromptDoubleResult = ActEdt.GetDouble(DblOptObj)
        If DblResObj.Status <> PromptStatus.OK Then Exit Sub
        Using TrnMng As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Ent As Entity = EntResObj.ObjectId.GetObject(OpenMode.ForWrite)
            If SupExtEntity.IsLinear(Ent) = True Then
                Dim BrkPnt As New List(Of Point3d)
                Dim CvtObj As Curve = Ent : Dim Stp As Double, Dst As Double : Dim Len As Double = SupExtCurve.Length2D(CvtObj)
                ' Zero is refused by the prompt, which keeps the loop below from having a zero
                ' step.
                Stp = DblResObj.Value
                ' Points are placed at every multiple of the step up to and including the 2D
                ' length. For a length of 35 and a step of 10, points fall at 10, 20 and 30,
                ' leaving a last piece 5 long.
                For Dst = Stp To Len Step Stp
                    BrkPnt.Add(CvtObj.GetPointAtDist(Dst))
                Next
                Dim SegObj As List(Of ObjectId) = SupExtEntity.Break(Ent, BrkPnt, False)
                If SegObj.Count > 0 Then Ent.Erase() Else EchoString(ActEdt, "DS> Error Breaking Selected Object !!!", True)
            Else
                EchoString(ActEdt, "DS> Select Object Was Not Linear !!!", True)
            End If
            TrnMng.Commit()
        End Using
    End Sub
End Module
