' Two command handlers for the AutoCAD command line: one switches between model space and paper
' space inside a layout, and the other zooms to the drawing extents, the drawing limits or the
' combined bounds of selected objects. Both first clear the dynamic help text and then work
' through the shared editor ActEdt. The zoom handler also reads ActDbs and remembers the last
' chosen option through RegGetValue and RegPutValue.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Public Module DisCmdUtils

    '-----------GLOBAL-COMMAND-FUNCTIONS(For AC Commandline)-------------'
    Public Sub SpaceToggle()

        ' Clear the Dynamic help section text
        SetCommandHelp(ActEdt, "")

        ' TILEMODE 0 means a layout tab is active; on the Model tab (TILEMODE 1) there is no paper
        ' space to switch to, so only a message is echoed.
        If Application.GetSystemVariable("TILEMODE") = 0 Then
            ' CVPORT 1 is the paper space viewport itself, so the user is moved into model space;
            ' any other viewport number means model space is current, so the command returns to
            ' paper space.
            If Application.GetSystemVariable("CVPORT") = 1 Then
                SendCommand(ActEdt, "_.MSPACE", False, True, True)
                EchoString(ActEdt, "DS> Switching to Model Space", True)
            Else
                SendCommand(ActEdt, "_.PSPACE", False, True, True)
                EchoString(ActEdt, "DS> Switching to Paper Space", True)
            End If
        Else
            EchoString(ActEdt, "DS> Set TILEMODE Variable to 0 to enable Paper Space", True)
        End If
    End Sub

    Public Sub ZoomCommand()

        ' Clear the Dynamic help section text
        SetCommandHelp(ActEdt, "")

        Dim cmdName As String = "DisZomCmd"
        Dim promOption As New PromptKeywordOptions(vbNewLine + "DS> Option:")

        promOption.Keywords.Add("Extents")
        promOption.Keywords.Add("Limits")
        promOption.Keywords.Add("Objects")

        ' The default keyword comes from RegGetValue with "Objects" as the fallback; RegPutValue
        ' writes the same keys after a successful pick, so the last accepted option is offered
        ' next time.
        promOption.Keywords.Default = RegGetValue("ToolPac", cmdName, "PriOpt", "Objects")

        Dim okKey As PromptResult = ActEdt.GetKeywords(promOption)

        If okKey.Status = PromptStatus.OK Then
            RegPutValue("ToolPac", cmdName, "PriOpt", okKey.StringResult)
            Select Case okKey.StringResult
                Case "Extents"
                    Dim minPnt As Point3d = Application.GetSystemVariable("EXTMIN")
                    Dim maxPnt As Point3d = Application.GetSystemVariable("EXTMAX")
                    ZoomWindow(ActEdt, minPnt, maxPnt, 0.05F)
                Case "Limits"
                    ' LIMMIN and LIMMAX are 2D points, so they are lifted with To3D before being
                    ' passed to ZoomWindow.
                    Dim minPnt As Point2d = Application.GetSystemVariable("LIMMIN")
                    Dim maxPnt As Point2d = Application.GetSystemVariable("LIMMAX")
                    ZoomWindow(ActEdt, To3D(minPnt), To3D(maxPnt), 0.05F)
                Case "Objects"
                    '-       Select all drawing objects
                    Dim sTyp As New List(Of TypedValue)
                    ' Group code 0 is the entity type and "*" matches every type, so the filter
                    ' lets any kind of entity through.
                    sTyp.Add(New TypedValue(0, "*"))
                    Dim selFil As New SelectionFilter(sTyp.ToArray)

                    Dim okSel As PromptSelectionResult = ActEdt.GetSelection(selFil)

                    If okSel.Status = PromptStatus.OK Then
                        Dim edtSet As New List(Of ObjectId)(okSel.Value.GetObjectIds())

                        ' The entities are only opened for read, so nothing is changed and the
                        ' commit only ends the transaction.
                        Using edTran As Transaction = ActDbs.TransactionManager.StartTransaction()
                            ' The extents start from the first selected entity and grow to hold every other one.
                            Dim sldExt As New Extents3d
                            Dim extSet As Boolean = False
                            For Each objId As ObjectId In edtSet
                                Dim edtEnt As Entity = edTran.GetObject(objId, OpenMode.ForRead)
                                If extSet Then
                                    sldExt.AddExtents(edtEnt.GeometricExtents)
                                Else
                                    sldExt = edtEnt.GeometricExtents
                                    extSet = True
                                End If
                            Next
                            ZoomWindow(ActEdt, sldExt.MinPoint, sldExt.MaxPoint, 0.05F)
                            edTran.Commit()
                        End Using
                    End If
            End Select
        End If
    End Sub

End Module    'DisCmdUtils
