' Three commands that split a picked curve at computed points through the drawing editor. Each one
' prompts for an entity and its settings, opens the entity for write inside a transaction on
' SupExtDatabase.ActDbs, and builds a list of Point3d break points. That list goes to
' SupExtEntity.Break, and the original entity is erased only when Break returns at least one
' ObjectId. BreakAtPoint uses one point taken from the pick, BreakDivide uses equal fractions of
' the length and BreakMeasure uses a fixed step length. All prompts go through
' SupExtEditor.ActEdt, and BreakAtPoint keeps its last chosen option in the registry between runs.
Imports sysBrx = Bricscad.ApplicationServices.Application
Imports Bricscad.ApplicationServices
Imports Bricscad.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.GraphicsInterface
Imports BrxDb = Bricscad.DatabaseServices
Imports BrxGe = Bricscad.Geometry
Imports Bricscad
Imports Bricscad.Windows
Imports Bricscad.EditorInput

Imports csUtils = cadwc.CadUtils
Imports csRegDB = cadwc.CsRegistry


Partial Public Module ObjCmdUtils

'==========================================================

    Public Sub BreakAtPoint()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Registry key under "ToolPac" that holds the option chosen last time, written back after
        ' a successful keyword prompt.
        Dim sKey As String = "ObjBrkPnt"

        Dim KeywordsToUse As New PromptKeywordOptions("" & vbCrLf & "DS> Specify Break Point:")

        KeywordsToUse.Keywords.Add("Delete")
        KeywordsToUse.Keywords.Add("Pick")
        KeywordsToUse.Keywords.Add("End")
        KeywordsToUse.Keywords.Add("Mid")

        ' The default keyword is read from the value stored further down, so the option used in
        ' the previous run is offered again.
        KeywordsToUse.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", sKey, "PriOpt", "Pick"))

        Dim resultKeyword As PromptResult = _
            SupExtEditor.ActEdt.GetKeywords(KeywordsToUse)

        If resultKeyword.Status = PromptStatus.OK Then

            ' Stored only when the keyword prompt returns OK, so a cancelled prompt keeps the
            ' earlier choice.
            SupExtRegistry.RegPutValue("ToolPac", sKey, "PriOpt", resultKeyword.StringResult)

            Dim optPFS = New PromptEntityOptions("" & vbCrLf & "DS> Select Object to Break:")

            optPFS.SetRejectMessage(vbCrLf & "Select only linear objects !!!")

            Dim resultPFS As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(optPFS)

            If resultPFS.Status = PromptStatus.OK Then

                Using actTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    Dim bPntCllD As New List(Of Point3d)

                    ' Pick and Delete break exactly at the picked point; End and Mid pass that
                    ' point through Snap with the _END or _MID mode, so the break lands on the
                    ' snapped location near the pick.
                    Select Case resultKeyword.StringResult

                        Case "Pick", "Delete"

                            bPntCllD.Add(resultPFS.PickedPoint)

                        Case "End"

                            bPntCllD.Add(SupExtEditor.ActEdt.Snap("_END", resultPFS.PickedPoint))

                        Case "Mid"

                            bPntCllD.Add(SupExtEditor.ActEdt.Snap("_MID", resultPFS.PickedPoint))

                    End Select

                    Dim objTmp As Entity = resultPFS.ObjectId.GetObject(OpenMode.ForWrite)
                    ' Only one break point is ever passed here, taken from the Select Case above.
                    Dim brkObjTmpId As List(Of ObjectId) = SupExtEntity.Break(objTmp, bPntCllD, False)

                    ' An empty id list is the only failure signal checked; in that case the
                    ' original entity is left in place.
                    If brkObjTmpId.Count = 0 Then

                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Breaking Selected Object !!!", True)

                    Else

                        SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, resultPFS.ObjectId)

                    End If

                    ' Commit runs on both paths, so the write-open and any erase are kept whether
                    ' or not Break succeeded.
                    actTrans.Commit()

                End Using

                ' The Delete option runs only after the break transaction has committed, so the
                ' second pick sees the drawing as the break left it. Whatever entity is picked
                ' then is erased in its own transaction.
                If resultKeyword.StringResult = "Delete" Then

                    optPFS = New PromptEntityOptions("" & vbCrLf & "DS> Select Portion to Delete:")

                    optPFS.SetRejectMessage(vbCrLf & "Delect only linear objects !!!")

                    resultPFS = SupExtEditor.ActEdt.GetEntity(optPFS)

                    If resultPFS.Status = PromptStatus.OK Then

                        Using actTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, resultPFS.ObjectId)

                            actTrans.Commit()

                        End Using

                    End If

                End If

            End If

        End If

    End Sub
    '==========================================================
    Public Sub BreakDivide()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim optPFS = New PromptEntityOptions("" & vbCrLf & "DS> Select Object to Break:")

        optPFS.SetRejectMessage(vbCrLf & "Select only linear objects !!!")

        Dim resultPFS As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(optPFS)

        If resultPFS.Status = PromptStatus.OK Then

            Dim optInt = New PromptIntegerOptions("" & vbCrLf & "DS> Number of Segments:")

            ' No lower bound is set, so a value of 1 gives no interior points because the loop
            ' below runs from 1 to 0.
            optInt.DefaultValue = 10

            Dim resultInt As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(optInt)

            If resultInt.Status = PromptStatus.OK Then

                Using actTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    Dim objTmp As Entity = resultPFS.ObjectId.GetObject(OpenMode.ForWrite)

                    ' The cast to Curve below relies on this check; non-linear picks only get a
                    ' message.
                    If SupExtEntity.IsLinear(objTmp) Then

                        Dim PntCllD As New List(Of Point3d)

                        Dim crvTmp As Curve = objTmp
                        ' Total length is taken as the distance at the end parameter, which is the
                        ' arc length of the whole curve.
                        Dim dLen As Double = crvTmp.GetDistanceAtParameter(crvTmp.EndParam)
                        Dim dIntLen As Double = dLen / resultInt.Value

                        ' Each step is one nth of the length, and the loop stops one step short
                        ' of the end, giving n-1 interior break points; e.g. length 100 with 4
                        ' segments gives points at 25, 50 and 75.
                        For ii As Integer = 1 To resultInt.Value - 1

                            PntCllD.Add(crvTmp.GetPointAtDist(dIntLen * ii))

                        Next

                        Dim brkObjTmpId As List(Of ObjectId) = SupExtEntity.Break(objTmp, PntCllD, False)

                        If brkObjTmpId.Count > 0 Then

                            ' Here the opened entity is erased directly, unlike BreakAtPoint,
                            ' which erases by ObjectId through SupExtDatabase.ObjectErase.
                            objTmp.Erase()

                        Else

                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Breaking Selected Object !!!", True)

                        End If

                    Else

                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Object Was Not Linear !!!", True)

                    End If

                    ' Committed on every path, including a non-linear pick or a failed break.
                    actTrans.Commit()

                End Using

            End If

        End If

    End Sub
    '==========================================================
    Public Sub BreakMeasure()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim optPFS = New PromptEntityOptions("" & vbCrLf & "DS> Select Object to Break:")

        optPFS.SetRejectMessage(vbCrLf & "Select only linear objects !!!")

        Dim resultPFS As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(optPFS)

        If resultPFS.Status = PromptStatus.OK Then

            Dim optDbl = New PromptDoubleOptions("" & vbCrLf & "DS> Length of Segments:")

            optDbl.DefaultValue = 10
            ' Zero is refused because the For loop below steps by this value, and a step of zero
            ' would never reach the end.
            optDbl.AllowZero = False

            Dim resultDbl As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(optDbl)

            If resultDbl.Status = PromptStatus.OK Then

                Using actTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    Dim objTmp As Entity = resultPFS.ObjectId.GetObject(OpenMode.ForWrite)

                    If SupExtEntity.IsLinear(objTmp) Then

                        Dim PntCllD As New List(Of Point3d)

                        Dim crvTmp As Curve = objTmp
                        ' Same length measure as BreakDivide, taken at the curve's end parameter.
                        Dim dLen As Double = crvTmp.GetDistanceAtParameter(crvTmp.EndParam)

                        ' Break points fall at every multiple of the segment length up to the
                        ' length; e.g. length 100 with segments of 30 gives points at 30, 60 and
                        ' 90. A segment length longer than the object gives no points.
                        For dd As Double = resultDbl.Value To dLen Step resultDbl.Value

                            ' When the length is an exact multiple of the step, the last point
                            ' lies at the very end; e.g. length 100 with step 25 gives 25, 50, 75
                            ' and 100.
                            PntCllD.Add(crvTmp.GetPointAtDist(dd))

                        Next

                        Dim brkObjTmpId As List(Of ObjectId) = SupExtEntity.Break(objTmp, PntCllD, False)

                        ' As in BreakDivide, the source entity is erased only when Break returns
                        ' at least one id.
                        If brkObjTmpId.Count > 0 Then

                            objTmp.Erase()

                        Else

                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Breaking Selected Object !!!", True)

                        End If

                    Else

                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Object Was Not Linear !!!", True)

                    End If

                    ' The commit happens whatever the outcome, matching the other two commands.
                    actTrans.Commit()

                End Using

            End If

        End If

    End Sub
    '==========================================================

End Module
