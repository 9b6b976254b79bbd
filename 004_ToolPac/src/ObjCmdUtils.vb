' Provides three AutoCAD break commands that split a picked curve into pieces: at one picked or
' snapped point, into a given number of equal parts, or into parts of a given length. Each command
' prompts through the active editor, opens the entity for write inside a transaction on ActDbs,
' and builds a list of Point3d break points. It then passes the list to Break and erases the
' original entity only when the collection Break returns is non-empty. BreakAtPoint also stores
' its last option in the registry, and for Delete it asks for a piece to erase in a second
' transaction.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime

Public Module ObjCmdUtils


#Region "Break Commands"

    Public Sub BreakAtPoint()
        SetCommandHelp(ActEdt, "")
        Dim RegAppName As String = "ObjBrkPnt"
        Dim Opts As New PromptKeywordOptions(vbCrLf + "DS> Specify Break Point:")
        Opts.Keywords.Add("Delete")
        Opts.Keywords.Add("Pick")
        Opts.Keywords.Add("End")
        Opts.Keywords.Add("Mid")
        ' The default keyword is read from the ToolPac/ObjBrkPnt/PriOpt registry value and falls
        ' back to "Pick". The chosen keyword is written back straight after, so the next run
        ' offers it as the default.
        Opts.Keywords.Default = CStr(RegGetValue("ToolPac", RegAppName, "PriOpt", "Pick"))
        Dim Resp As PromptResult = ActEdt.GetKeywords(Opts)
        If Resp.Status = PromptStatus.OK Then
            RegPutValue("ToolPac", RegAppName, "PriOpt", Resp.StringResult)
            Dim PEntOpts As New PromptEntityOptions(vbCrLf + "DS> Select Object to Break:")
            PEntOpts.SetRejectMessage(vbCrLf + "Select only linear objects !!!")
            Dim PEntRes As PromptEntityResult = ActEdt.GetEntity(PEntOpts)
            If PEntRes.Status = PromptStatus.OK Then
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim BrkPnts As New List(Of Point3d)
                    ' Pick and Delete break at the raw pick point. End and Mid send the pick point
                    ' through Snap with the _END or _MID mode string, so the break lands there and
                    ' not where the cursor was.
                    Select Case Resp.StringResult
                        Case "Pick", "Delete"
                            BrkPnts.Add(PEntRes.PickedPoint)
                        Case "End"
                            BrkPnts.Add(ActEdt.Snap("_END", PEntRes.PickedPoint))
                        Case "Mid"
                            BrkPnts.Add(ActEdt.Snap("_MID", PEntRes.PickedPoint))
                    End Select
                    ' The list holds exactly one point here. The original is erased only if Break
                    ' produced something; on failure it is left in place and an error is echoed.
                    If Break(PEntRes.ObjectId.GetObject(OpenMode.ForWrite), BrkPnts, False).Count = 0 Then
                        EchoString(ActEdt, "DS> Error Breaking Selected Object !!!", True)
                    Else
                        ObjectErase(ActDbs, PEntRes.ObjectId)
                    End If
                    Trans.Commit()
                End Using
                ' This prompt runs only after the break transaction has committed, so the user
                ' picks from what the break left in the drawing.
                If Resp.StringResult = "Delete" Then
                    Dim PEnt2Opts As New PromptEntityOptions(vbCrLf + "DS> Select Portion to Delete:")
                    PEnt2Opts.SetRejectMessage(vbCrLf + "Delect only linear objects !!!")
                    Dim PEnt2Res As PromptEntityResult = ActEdt.GetEntity(PEnt2Opts)
                    If PEnt2Res.Status = PromptStatus.OK Then
                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                            ObjectErase(ActDbs, PEnt2Res.ObjectId)
                            Trans.Commit()
                        End Using
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub BreakDivide()
        SetCommandHelp(ActEdt, "")
        Dim PEntOpts As New PromptEntityOptions(vbCrLf + "DS> Select Object to Break:")
        PEntOpts.SetRejectMessage(vbCrLf + "Select only linear objects !!!")
        Dim PEntRes As PromptEntityResult = ActEdt.GetEntity(PEntOpts)
        If PEntRes.Status = PromptStatus.OK Then
            Dim PIntOpts As New PromptIntegerOptions(vbCrLf + "DS> Number of Segments:")
            PIntOpts.DefaultValue = 10
            Dim PIntRes As PromptIntegerResult = ActEdt.GetInteger(PIntOpts)
            If PIntRes.Status = PromptStatus.OK Then
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim BrkEnt As Entity = PEntRes.ObjectId.GetObject(OpenMode.ForWrite)
                    If IsLinear(BrkEnt) Then
                        Dim BrkPnts As New List(Of Point3d)
                        Dim BrkCrv As Curve = BrkEnt
                        ' The curve length is the distance at its end parameter, so this works for
                        ' any Curve that IsLinear accepts.
                        Dim SegEntLen As Double = BrkCrv.GetDistanceAtParameter(BrkCrv.EndParam)
                        ' Example: a 100-unit curve with 10 segments gives a gap of 10 and break
                        ' points at 10, 20 … 90, which is nine points and ten pieces. A count of 1
                        ' or less leaves the loop empty.
                        Dim Gap As Double = SegEntLen / PIntRes.Value
                        For Index As Integer = 1 To PIntRes.Value - 1
                            BrkPnts.Add(BrkCrv.GetPointAtDist(Index * Gap))
                        Next
                        If Break(BrkEnt, BrkPnts, False).Count > 0 Then
                            BrkEnt.Erase()
                        Else
                            EchoString(ActEdt, "DS> Error Breaking Selected Object !!!", True)
                        End If
                    Else
                        EchoString(ActEdt, "DS> Select Object Was Not Linear !!!", True)
                    End If
                    ' The commit runs on every branch, including the not-linear and failed-break
                    ' cases, where nothing was changed.
                    Trans.Commit()
                End Using
            End If
        End If
    End Sub

    Public Sub BreakMeasure()
        SetCommandHelp(ActEdt, "")
        Dim PEntOpts As New PromptEntityOptions(vbCrLf + "DS> Select Object to Break:")
        PEntOpts.SetRejectMessage(vbCrLf + "Select only linear objects !!!")
        Dim PEntRes As PromptEntityResult = ActEdt.GetEntity(PEntOpts)
        If PEntRes.Status = PromptStatus.OK Then
            Dim PDblOpts As New PromptDoubleOptions(vbCrLf + "DS> Length of Segments:")
            PDblOpts.DefaultValue = 10
            ' Zero is refused because a zero step would keep the loop below from ever advancing.
            PDblOpts.AllowZero = False
            Dim PDblRes As PromptDoubleResult = ActEdt.GetDouble(PDblOpts)
            If PDblRes.Status = PromptStatus.OK Then
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim BrkEnt As Entity = PEntRes.ObjectId.GetObject(OpenMode.ForWrite)
                    If IsLinear(BrkEnt) Then
                        Dim BrkPnts As New List(Of Point3d)
                        Dim BrkCrv As Curve = BrkEnt
                        Dim BrkCrvLen As Double = BrkCrv.GetDistanceAtParameter(BrkCrv.EndParam)
                        ' Points start one segment length in and repeat up to the total length.
                        ' Example: a 35-unit curve with length 10 gets points at 10, 20 and 30,
                        ' giving pieces of 10, 10, 10 and 5. A length equal to the total puts a
                        ' point at the curve's end.
                        For Index As Double = PDblRes.Value To BrkCrvLen Step PDblRes.Value
                            BrkPnts.Add(BrkCrv.GetPointAtDist(Index))
                        Next
                        If Break(BrkEnt, BrkPnts, False).Count > 0 Then
                            BrkEnt.Erase()
                        Else
                            EchoString(ActEdt, "DS> Error Breaking Selected Object !!!", True)
                        End If
                    Else
                        EchoString(ActEdt, "DS> Select Object Was Not Linear !!!", True)
                    End If
                    Trans.Commit()
                End Using
            End If
        End If
    End Sub


#End Region
End Module
