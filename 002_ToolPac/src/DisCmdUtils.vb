' Provides two interactive view commands for IntelliCAD. SpaceToggle flips between model and paper
' space inside a layout. ZoomCommand zooms the active editor to the drawing extents, the drawing
' limits, or the combined extents of selected objects. Both use ActEdt for prompts, messages and
' zooming, and ZoomCommand also opens a read-only transaction on ActDbs to read entity extents.
' ZoomCommand saves the last accepted option through RegPutValue and offers it again as the
' default on the next call, so consecutive zooms keep the user's preferred mode without
' re-selecting it.
Imports IntelliCAD.ApplicationServices.Core
Public Module DisCmdUtils
#Region "Display Zoom Utilities"

    Public Sub SpaceToggle()
        'Switches btw Space & PSpace
        ActEdt.SetCommandHelp("")
        ' TILEMODE 0 means a layout tab is current. On the Model tab there is no paper space to
        ' switch to, so only a hint is echoed and no command is sent.
        If Application.GetSystemVariable("TILEMODE") = 0 Then
            ' CVPORT 1 is the paper-space viewport itself, so the user is in paper space and is
            ' sent into a model-space viewport. Any other viewport number means a model-space
            ' viewport is active, so the else branch returns to paper space.
            If Application.GetSystemVariable("CVPORT") = 1 Then
                ActEdt.SendCommand("_.MSPACE", False, True, True)
                ActEdt.EchoString("DS> Switching to Model Space", True)
            Else
                ActEdt.SendCommand("_.PSPACE", False, True, True)
                ActEdt.EchoString("DS> Switching to Paper Space", True)
            End If
        Else
            ActEdt.EchoString("DS> Set TILEMODE Variable to 0 to enable Paper Space", True)
        End If
    End Sub
    Public Sub ZoomCommand()
        'Zoom command can be input from a routine, so no need for a class wrapper
        ActEdt.SetCommandHelp("")
        Const RegSct As String = "DisZomCmd"
        Dim PriOpt As New IntelliCAD.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Option:")
        PriOpt.Keywords.Add("Extents")
        PriOpt.Keywords.Add("Limits")
        PriOpt.Keywords.Add("Objects")
        ' The previous choice, stored under section DisZomCmd, becomes the default keyword, and
        ' Objects is passed to RegGetValue as the fallback value.
        PriOpt.Keywords.Default = RegGetValue("ToolPac", RegSct, "PriOpt", "Objects")
        Dim PriRes As IntelliCAD.EditorInput.PromptResult = ActEdt.GetKeywords(PriOpt)
        If PriRes.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
            ' Only an accepted answer is saved, so cancelling the prompt keeps the earlier default
            ' for the next run.
            RegPutValue("ToolPac", RegSct, "PriOpt", PriRes.StringResult)
            Select Case PriRes.StringResult
                Case "Extents"  'Zoom to data Extents
                    ' EXTMIN and EXTMAX come back as 3D points and go straight to ZoomWindow with
                    ' the same 0.05 factor used by the other two options.
                    Dim MinPt As Teigha.Geometry.Point3d = Application.GetSystemVariable("EXTMIN")
                    Dim MaxPt As Teigha.Geometry.Point3d = Application.GetSystemVariable("EXTMAX")
                    ActEdt.ZoomWindow(MinPt, MaxPt, 0.05F)
                Case "Limits"   'Zoom to Drawing Limits
                    Dim MinPt As Teigha.Geometry.Point2d = Application.GetSystemVariable("LIMMIN")
                    Dim MaxPt As Teigha.Geometry.Point2d = Application.GetSystemVariable("LIMMAX")
                    ' The limits are 2D points, so To3D lifts them to Z = 0 because ZoomWindow
                    ' takes Point3d corners.
                    ActEdt.ZoomWindow(MinPt.To3D, MaxPt.To3D, 0.05F)
                Case "Objects"  'Zoom to Selected Objects Extents
                    Dim ObjFil As New List(Of Teigha.DatabaseServices.TypedValue)
                    ' Group code 0 with the wildcard * matches every entity type, so the filter
                    ' lets any drawing entity be picked.
                    ObjFil.Add(New Teigha.DatabaseServices.TypedValue(0, "*"))
                    Dim ObjSel As New IntelliCAD.EditorInput.SelectionFilter(ObjFil.ToArray)
                    Dim SelRes As IntelliCAD.EditorInput.PromptSelectionResult = ActEdt.GetSelection(ObjSel)
                    If SelRes.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
                        Dim SelIds As New List(Of Teigha.DatabaseServices.ObjectId)(SelRes.Value.GetObjectIds)
                        Using myT As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                            Dim ObjExtnt As New Teigha.DatabaseServices.Extents3d
                            Dim HasExt As Boolean = False
                            For Each SelId In SelIds
                                Dim SelEnt As Teigha.DatabaseServices.Entity = myT.GetObject(SelId, Teigha.DatabaseServices.OpenMode.ForRead)
                                ' The first entity seeds ObjExtnt and later ones are unioned into
                                ' it, so the starting value of ObjExtnt never enters the result.
                                ' For example, boxes (0,0)-(1,1) and (5,5)-(6,7) give (0,0)-(6,7).
                                If HasExt Then
                                    ObjExtnt.AddExtents(SelEnt.GeometricExtents)
                                Else
                                    ObjExtnt = SelEnt.GeometricExtents
                                    HasExt = True
                                End If
                            Next
                            ActEdt.ZoomWindow(ObjExtnt.MinPoint, ObjExtnt.MaxPoint, 0.05F)
                            ' The entities were only opened for read, so committing changes
                            ' nothing in the drawing and just ends the transaction.
                            myT.Commit()
                        End Using
                    End If
            End Select
        End If
    End Sub


#End Region
End Module
