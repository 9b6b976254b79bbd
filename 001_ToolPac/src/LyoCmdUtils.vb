' Provides four drawing commands that manage paper-space layouts and named views in the active
' document. DeleteAll removes every layout except the current one. RectConvert and ViewConvert
' copy a layout the user picks, once per selected polyline or named view, and add a viewport
' framing that geometry. ViewSelect restores one named view by scripting the VIEW command. Each
' command first reads names in one transaction, then asks the user through
' GenSelectMod.SelectItem, then writes in a second transaction before regenerating; new layouts
' are made current through CTAB before their viewport is appended to PapSpc.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.LayerServices
Imports Bricscad.Windows

Module LyoCmdUtils
    ''' <summary>
    ''' Runs only when TILEMODE is 0 and otherwise just echoes a notice; the user is told the result
    ''' can be reversed with Undo.
    ''' </summary>
    Public Sub DeleteAll()
        SetCommandHelp(ActEdt, "")
        'Get rid of all the layouts except the one in effect. This COMMAND macro is designed
        'to be run while in the layout you want to be the only one left. All layouts are
        'deleted except the one you have active.
        If Application.GetSystemVariable("TILEMODE") = 0 Then
            ' Names are gathered first and deleted afterwards, so the layout dictionary is not
            ' changed while it is being enumerated.
            Dim Layouts As New List(Of String)
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim LayoutDict As DBDictionary = ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead)
                For Each LayoutEntry As DictionaryEntry In LayoutDict
                    Dim Layout As Layout = Trans.GetObject(LayoutEntry.Value, OpenMode.ForRead)
                    ' The uppercase comparison keeps the model layout out of the list whatever its
                    ' case.
                    If Layout.LayoutName.ToUpper <> "MODEL" Then
                        Layouts.Add(Layout.LayoutName)
                    End If
                Next
                Using LayoutMgr As LayoutManager = LayoutManager.Current
                    ' List.Remove drops the first exact, case-sensitive match, so only the active
                    ' layout's name is spared from deletion.
                    Layouts.Remove(LayoutMgr.CurrentLayout)
                    For Each Layout As String In Layouts  'Remove all layouts EXCEPT this one
                        LayoutMgr.DeleteLayout(Layout)
                    Next
                End Using
                Trans.Commit()
            End Using
            ActEdt.Regen()
            MsgBox("All layouts except the current one have" & vbCrLf &
                   "been removed.  Use the Undo command" & vbCrLf &
                   "to restore the previous state.")
        Else
            EchoString(ActEdt, "This function is designed for use in Paper Space.", True)
        End If
    End Sub

    ''' <summary>
    ''' Turns each selected lightweight polyline into its own layout, copied from a chosen template
    ''' layout, with a viewport zoomed to the polyline.
    ''' </summary>
    Public Sub RectConvert()
        SetCommandHelp(ActEdt, "")
        'Convert selected rectangles to layouts with viewports
        Dim Selection As PromptSelectionResult
        Dim FilList As New List(Of TypedValue)
        ' DXF group code 0 filters on entity type, so the prompt accepts only LWPOLYLINE objects.
        FilList.Add(New TypedValue(0, "LWPOLYLINE"))
        Dim SelFlt As New SelectionFilter(FilList.ToArray)
        Selection = ActEdt.GetSelection(SelFlt)

        If Selection.Status = PromptStatus.OK Then
            Dim TemplateName As String = ""
            Dim Layouts As New List(Of String)
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Layouts = SupExtDatabase.LayoutList(ActDbs)
                ' This exact-case removal keeps "Model" out of the template choices.
                Layouts.Remove("Model")
                ' The False flag is used where one name is expected; ViewConvert passes True and
                ' splits the result on ¦.
                TemplateName = GenSelectMod.SelectItem("Layout Source", Layouts, False)
                Trans.Commit()
            End Using
            If SupExtStrings.IsValid(TemplateName) Then
                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each ObId As ObjectId In Selection.Value.GetObjectIds
                        Dim ForeGround As Polyline = ObId.GetObject(OpenMode.ForRead)
                        Dim BBox As Extents3d = ForeGround.GeometricExtents
                        ' The new layout is named after the polyline's ObjectId string, so each
                        ' selected polyline maps to a distinct name; a name already in Layouts is
                        ' skipped rather than copied again.
                        Dim LayoutName As String = AsString(ObId)
                        If Not Layouts.Contains(LayoutName) Then
                            LayoutManager.Current.CopyLayout(TemplateName, LayoutName)
                            Dim ObjId As ObjectId = LayoutManager.Current.GetLayoutId(LayoutName)
                            Dim LayoutBackGround As Layout = ObjId.GetObject(OpenMode.ForWrite)
                            Application.SetSystemVariable("CTAB", LayoutName)
                            Using ViewPort As New Viewport
                                ViewPort.SetDatabaseDefaults()
                                ' The viewport sits at the centre of the sheet limits, and its
                                ' size is 90% of the limits' max point; for example, limits ending
                                ' at (420,297) give 378 by 267.3, which is 90% of the sheet only
                                ' when the limits start at the origin.
                                ViewPort.CenterPoint = To3D(SupExtExtents2d.Center(LayoutBackGround.Limits))
                                ViewPort.Width = LayoutBackGround.Limits.MaxPoint.X * 0.9
                                ViewPort.Height = LayoutBackGround.Limits.MaxPoint.Y * 0.9
                                ' The viewport is appended and registered with the transaction
                                ' before its view properties are set.
                                PapSpc.AppendEntity(ViewPort)
                                Trans.AddNewlyCreatedDBObject(ViewPort, True)
                                ' Centres the view on the polyline's bounding box and sets the
                                ' view height to the box height, so the rectangle's height fills
                                ' the viewport; its width shows only as far as the viewport's
                                ' aspect allows.
                                ViewPort.ViewCenter = SupExtPoint3d.To2D(SupExtExtents3d.Center(BBox))
                                ViewPort.ViewHeight = SupExtExtents3d.Height(BBox)
                                ViewPort.On = True
                            End Using
                        End If
                    Next
                    Trans.Commit()
                End Using
                ActEdt.Regen()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates one layout per chosen named view, copied from a chosen template layout, with a
    ''' viewport that reproduces the saved view.
    ''' </summary>
    Public Sub ViewConvert()
        'Convert views to viewports
        SetCommandHelp(ActEdt, "")
        Dim Views As New Dictionary(Of String, String)
        ' Layout names are keyed case-insensitively, with the layout's ObjectId string as the
        ' value, so later name checks ignore case.
        Dim L2Views As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ViwTbl As ViewTable = ActDbs.ViewTableId.GetObject(OpenMode.ForRead)
            For Each ViewId As ObjectId In ViwTbl
                Dim Vu As ViewTableRecord = ViewId.GetObject(OpenMode.ForRead)
                ' Dictionary.Add throws on a repeated key, so view names are expected to be
                ' unique.
                Views.Add(Vu.Name, Vu.CategoryName)
            Next
            Dim BlkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
            For Each ObId As ObjectId In BlkTbl
                Dim BlkRec As BlockTableRecord = ObId.GetObject(OpenMode.ForRead)
                If BlkRec.IsLayout Then
                    Dim LayOut As Layout = BlkRec.LayoutId.GetObject(OpenMode.ForRead)
                    If LayOut.LayoutName <> "Model" Then
                        L2Views.Add(LayOut.LayoutName, AsString(LayOut.ObjectId))
                    End If
                End If
            Next
            Trans.Commit()
        End Using
        ' With no named views there is nothing to convert, so only a message is echoed.
        If Views.Count > 0 Then
            Dim TemplateName As String = GenSelectMod.SelectItem("Layout Source", L2Views, False)
            If SupExtStrings.IsValid(TemplateName) Then
                Dim ViewList As String = GenSelectMod.SelectItem("Select Views", Views, True)
                If SupExtStrings.IsValid(ViewList) Then
                    ' Multiple selections come back as one string joined by ¦ and are split here
                    ' into separate view names.
                    Dim ItmList As New List(Of String)(ViewList.Split("¦"c))
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        For Each ItmName As String In ItmList
                            ' A view whose name already matches a layout, in any case, is skipped,
                            ' so existing layouts are never overwritten.
                            If Not L2Views.ContainsKey(ItmName) Then
                                LayoutManager.Current.CopyLayout(TemplateName, ItmName)
                                Dim ObjId As ObjectId = LayoutManager.Current.GetLayoutId(ItmName)
                                Dim LyOut As Layout = ObjId.GetObject(OpenMode.ForWrite)
                                Application.SetSystemVariable("CTAB", ItmName)

                                Dim ViwTbl As ViewTable = ActDbs.ViewTableId.GetObject(OpenMode.ForRead)
                                For Each ViewId As ObjectId In ViwTbl
                                    Using Vu As ViewTableRecord = ViewId.GetObject(OpenMode.ForRead)
                                        ' Views are matched to the chosen name without regard to
                                        ' case.
                                        If Vu.Name.ToUpper = ItmName.ToUpper Then
                                            Using ViewPort As New Viewport
                                                ViewPort.SetDatabaseDefaults()
                                                ' The frame is placed and sized exactly as in
                                                ' RectConvert.
                                                ViewPort.CenterPoint = To3D(SupExtExtents2d.Center(LyOut.Limits))
                                                ViewPort.Width = LyOut.Limits.MaxPoint.X * 0.9
                                                ViewPort.Height = LyOut.Limits.MaxPoint.Y * 0.9
                                                PapSpc.AppendEntity(ViewPort)
                                                Trans.AddNewlyCreatedDBObject(ViewPort, True)
                                                ' Copying centre, target, direction and height makes
                                                ' the viewport show the same region and viewing
                                                ' angle the named view stored.
                                                ViewPort.ViewCenter = Vu.CenterPoint
                                                ViewPort.ViewTarget = Vu.Target
                                                ViewPort.ViewDirection = Vu.ViewDirection
                                                ViewPort.ViewHeight = Vu.Height
                                                ViewPort.On = True
                                                ' Leaves the view scan after the first match, so
                                                ' only one viewport is added per layout; the Using
                                                ' blocks still dispose on exit.
                                                Exit For
                                            End Using
                                        End If
                                    End Using
                                Next
                            End If
                        Next
                        Trans.Commit()
                    End Using
                    ActEdt.Regen()
                End If
            End If
        Else
            EchoString(ActEdt, "DS> No Views Defined !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick one named view and makes it current by running VIEW with its Restore
    ''' option.
    ''' </summary>
    Public Sub ViewSelect()
        SetCommandHelp(ActEdt, "")
        Dim Views As New Dictionary(Of String, String)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ViwTbl As ViewTable = ActDbs.ViewTableId.GetObject(OpenMode.ForRead)
            For Each ViewId As ObjectId In ViwTbl
                Dim Vu As ViewTableRecord = ViewId.GetObject(OpenMode.ForRead)
                ' Category names are collected with the view names and passed into the selection
                ' list.
                Views.Add(Vu.Name, Vu.CategoryName)
            Next
            Trans.Commit()
        End Using
        If Views.Count > 0 Then
            Dim ItmName As String = GenSelectMod.SelectItem("Select View", Views, False)
            If SupExtStrings.IsValid(ItmName) Then
                ' Hides the echo of the scripted VIEW command. Echo is set back afterwards.
                Dim EchMde As Object = Application.GetSystemVariable("CMDECHO")
                Application.SetSystemVariable("CMDECHO", 0)
                Using ResBuf As New ResultBuffer
                    ' Code 5005 marks each value as a command-line token, so the buffer plays back
                    ' as "_VIEW", "_R", then the view name; the underscore prefix asks for the
                    ' English command and option names.
                    ResBuf.Add(New TypedValue(5005, "_VIEW"))
                    ResBuf.Add(New TypedValue(5005, "_R"))
                    ResBuf.Add(New TypedValue(5005, ItmName))
                    RunCommand(ResBuf)
                End Using
                ' The saved CMDECHO value is written back, so the echo setting ends as it was
                ' before the command.
                Application.SetSystemVariable("CMDECHO", EchMde)
            End If
        Else
            EchoString(ActEdt, "DS> No Views Defined !!!", True)
        End If
    End Sub

End Module
