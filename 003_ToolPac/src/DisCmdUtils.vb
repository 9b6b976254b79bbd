' Two editor commands for view control. SpaceToggle reads TILEMODE and CVPORT to decide whether to
' send MSPACE or PSPACE to the active editor. When a layout is not current, it only prints a hint.
' ZoomCommand asks for a keyword and stores the answer in the registry as the next default. It
' then builds a min/max corner pair from the drawing extents, the drawing limits or a selection
' set, and passes that pair to the shared ZoomWindow helper with the same 0.05 argument in every
' branch.
Imports ACAP = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Aco = Autodesk.AutoCAD.Colors
Imports Adb = Autodesk.AutoCAD.DatabaseServices
Imports Ae = Autodesk.AutoCAD.EditorInput
Imports Agi = Autodesk.AutoCAD.GraphicsInterface
Imports Ag = Autodesk.AutoCAD.Geometry
Imports Apl = Autodesk.AutoCAD.PlottingServices
Imports Apr = Autodesk.AutoCAD.Runtime
Imports Asm = Autodesk.AutoCAD.ApplicationServices
Imports Asi = Autodesk.AutoCAD.Interop

Imports ACSD = SupExtDatabase
Imports ACSE = SupExtEditor
Imports ACSG = SupExtPoint2d

Public Module DisCmdUtils

    Public Sub SpaceToggle()

        ACSE.SetCommandHelp(ACSE.ActEdt, "")

        ' TILEMODE 0 means a layout tab is current. Any other value is treated as the model tab,
        ' where paper space cannot be entered, so only a message is shown.
        Select Case ACAP.GetSystemVariable("TILEMODE")
            Case 0

                ' CVPORT 1 is the paper space viewport itself, so the toggle goes into model
                ' space. Any other viewport number means a floating viewport is active, so the
                ' toggle returns to paper space.
                Select Case ACAP.GetSystemVariable("CVPORT")
                    Case 1
                        ACSE.SendCommand(ACSE.ActEdt, "_.MSPACE", False, True, True)
                        ACSE.EchoString(ACSE.ActEdt, "DS> Switching to Model Space", True)
                    Case Else
                        ACSE.SendCommand(ACSE.ActEdt, "_.PSPACE", False, True, True)
                        ACSE.EchoString(ACSE.ActEdt, "DS> Switching to Paper Space", True)
                End Select

            Case Else
                ACSE.EchoString(ACSE.ActEdt, "DS> Set TILEMODE Variable to 0 to enable Paper Space", True)

        End Select

    End Sub
    Public Sub ZoomCommand()

        ' Registry key under ToolPac where the last chosen keyword is kept between runs.
        Const RegKey As String = "DisZomCmd"

        ACSE.SetCommandHelp(ACSE.ActEdt, "")

        Dim PrtOpt As Ae.PromptKeywordOptions = New Ae.PromptKeywordOptions(vbCrLf _
                             & "DS> Option:")
        PrtOpt.Keywords.Add("Extents") : PrtOpt.Keywords.Add("Limits") : PrtOpt.Keywords.Add("Objects")
        ' The default keyword is the previously stored answer, falling back to Objects the first
        ' time the command runs.
        PrtOpt.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", RegKey, "PriOpt", "Objects")
        Dim PrtRes As Ae.PromptResult = ACSE.ActEdt.GetKeywords(PrtOpt)
        If PrtRes.Status = Ae.PromptStatus.OK Then
            ' The answer is saved only on OK, so a cancelled prompt leaves the previous default
            ' unchanged.
            SupExtRegistry.RegPutValue("ToolPac", RegKey, "PriOpt", PrtRes.StringResult)
            Select Case PrtRes.StringResult

                Case "Extents"
                    Dim MinPnt As Ag.Point3d : Dim MaxPnt As Ag.Point3d

                    ' EXTMIN and EXTMAX come back as Point3d values and go straight to ZoomWindow.
                    MinPnt = Asm.Core.Application.GetSystemVariable("EXTMIN")
                    MaxPnt = Asm.Core.Application.GetSystemVariable("EXTMAX")
                    ACSE.ZoomWindow(ACSE.ActEdt, MinPnt, MaxPnt, 0.05F)

                Case "Limits"
                    Dim MinPnt As Ag.Point2d : Dim MaxPnt As Ag.Point2d

                    ' LIMMIN and LIMMAX are 2D, so each corner is lifted to 3D through ACSG.To3D
                    ' before the zoom call.
                    MinPnt = Asm.Core.Application.GetSystemVariable("LIMMIN")
                    MaxPnt = Asm.Core.Application.GetSystemVariable("LIMMAX")
                    ACSE.ZoomWindow(ACSE.ActEdt, ACSG.To3D(MinPnt), ACSG.To3D(MaxPnt), 0.05F)

                Case "Objects"
                    Dim TypLst As New List(Of Adb.TypedValue)
                    ' A DxfCode.Start filter of "*" matches every entity type, so the filter does
                    ' not narrow the user's selection.
                    TypLst.Add(New Adb.TypedValue(Adb.DxfCode.Start, "*"))
                    Dim SelFil As Ae.SelectionFilter = New Ae.SelectionFilter(TypLst.ToArray)
                    Dim SelRes As Ae.PromptSelectionResult = ACSE.ActEdt.GetSelection(SelFil)
                    If SelRes.Status = Ae.PromptStatus.OK Then
                        Dim ObjIds As List(Of Adb.ObjectId) = New List(Of Adb.ObjectId)(SelRes.Value.GetObjectIds)
                        ' All selected entities are opened read-only inside one transaction, and
                        ' the Finally block disposes it even if reading an entity throws.
                        Dim ActTrn As Adb.Transaction = ACSD.ActDbs.TransactionManager.StartTransaction
                        Try
                            Dim AllExt As New Adb.Extents3d
                            ' HasExt makes the first entity's box the starting value. Adding to a
                            ' default Extents3d would pull the origin into the union: one entity
                            ' spanning (10,10)-(20,20) would wrongly become (0,0)-(20,20).
                            Dim HasExt As Boolean = False
                            For Each ObjId As Adb.ObjectId In ObjIds
                                Dim ActEnt As Adb.Entity = ActTrn.GetObject(ObjId, Adb.OpenMode.ForRead)
                                If HasExt Then
                                    AllExt.AddExtents(ActEnt.GeometricExtents)
                                Else
                                    AllExt = ActEnt.GeometricExtents : HasExt = True
                                End If
                            Next
                            ' The zoom runs before Commit. Nothing was opened for write, so
                            ' committing changes no drawing data.
                            ACSE.ZoomWindow(ACSE.ActEdt, AllExt.MinPoint, AllExt.MaxPoint, 0.05F)
                            ActTrn.Commit()
                        Finally
                            If ActTrn IsNot Nothing Then
                                ActTrn.Dispose()
                            End If
                        End Try
                    End If

            End Select
        End If

    End Sub

End Module
