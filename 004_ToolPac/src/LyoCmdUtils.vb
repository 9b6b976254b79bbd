' Layout commands for the active drawing. One command deletes every paper-space layout except the
' current one. Two commands build new layouts by copying a user-chosen source layout and adding a
' viewport for each selected polyline or named view. One command restores a named view through the
' VIEW command. Each command calls SetCommandHelp first, reads names for a picker in one
' transaction, and makes changes in a second transaction only after the user's choice passes
' IsValid.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Module LyoCmdUtils

    Public Sub DeleteAll()
        SetCommandHelp(ActEdt, "")
        ' A TILEMODE of 0 means a layout tab is active rather than Model, so there is a current
        ' paper-space layout to keep.
        If Application.GetSystemVariable("TILEMODE") = 0 Then
            Dim layoutLis As New List(Of String)
            Using trn As Transaction = ActDbs.TransactionManager.StartTransaction
                ' Get the layout dictionary of the current database
                Dim layoutDict As DBDictionary = CType(ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
                Dim entObj As DictionaryEntry
                Dim layo As Layout
                ' Each dictionary entry's value is a layout ObjectId, and Model is skipped by an
                ' upper-case comparison, so any casing of it matches.
                For Each entObj In layoutDict
                    layo = CType(trn.GetObject(CType(entObj.Value, ObjectId), OpenMode.ForRead), Layout)
                    If layo.LayoutName.ToUpper <> "MODEL" Then
                        layoutLis.Add(layo.LayoutName)
                    End If
                Next
                Using mgr As LayoutManager = LayoutManager.Current
                    ' Example: with layouts Model, A, B and C and A current, only B and C remain
                    ' in the list and are deleted; Remove does nothing if the name is absent.
                    layoutLis.Remove(mgr.CurrentLayout)
                    For Each nam As String In layoutLis
                        mgr.DeleteLayout(nam)
                    Next
                End Using
                trn.Commit()
            End Using
            ActEdt.Regen()
            ' The message points to Undo because the deletions are committed together in the
            ' transaction above.
            MsgBox("All layouts except the current one have" & vbCrLf & "been removed.  Use the Undo command" & vbCrLf & "to restore the previous state.")
        Else
            EchoString(ActEdt, "This function is designed for use in Paper Space.", True)
        End If

    End Sub

    ''' <summary>
    ''' For each selected lightweight polyline, copies the chosen layout under the name AsString
    ''' gives for the polyline's id and adds a viewport framing the polyline's extents.
    ''' </summary>
    Public Sub RectConvert()
        SetCommandHelp(ActEdt, "")
        Dim typedValues As New List(Of TypedValue)
        ' The DxfCode.Start filter admits only LWPOLYLINE entities, so the later cast of every
        ' selected id to Polyline holds.
        typedValues.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        Dim selFilter As New SelectionFilter(typedValues.ToArray)
        Dim polSel As PromptSelectionResult = ActEdt.GetSelection(selFilter)
        If polSel.Status = PromptStatus.OK Then
            Dim lyoSrc As String = ""
            Dim lyoList As New List(Of String)
            Using trn As Transaction = ActDbs.TransactionManager.StartTransaction
                lyoList = LayoutList(ActDbs)
                ' Model is dropped so it cannot be picked as the source; the remaining names are
                ' kept and later used to skip polylines whose name already exists as a layout.
                lyoList.Remove("Model")
                lyoSrc = SelectItem("Layout Source", lyoList, False)
                trn.Commit()
            End Using
            If IsValid(lyoSrc) Then
                Using trn As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each id As ObjectId In polSel.Value.GetObjectIds
                        Dim ext As Extents3d = CType(id.GetObject(OpenMode.ForRead), Polyline).GeometricExtents
                        Dim nam As String = AsString(id)
                        ' The check is against names gathered before the loop, not against layouts
                        ' created in it.
                        If Not lyoList.Contains(nam) Then
                            LayoutManager.Current.CopyLayout(lyoSrc, nam)
                            Dim lyoId As ObjectId = LayoutManager.Current.GetLayoutId(nam)
                            Dim lay As Layout = CType(lyoId.GetObject(OpenMode.ForWrite), Layout)
                            ' CTAB makes the new copy the current layout before its viewport is
                            ' added to PapSpc.
                            Application.SetSystemVariable("CTAB", nam)
                            Using vport As New Viewport()
                                vport.SetDatabaseDefaults()
                                vport.CenterPoint = To3D(Center(lay.Limits))
                                ' The viewport takes 90% of the limits' maximum corner: with
                                ' limits up to (420,297) it is 378 by 267.3 and is centred on
                                ' Center(lay.Limits).
                                vport.Width = lay.Limits.MaxPoint.X * 0.9
                                vport.Height = lay.Limits.MaxPoint.Y * 0.9
                                PapSpc.AppendEntity(vport)
                                trn.AddNewlyCreatedDBObject(vport, True)
                                ' The model view is centred on the polyline's extents, and its
                                ' height equals their height, so the rectangle fills the viewport
                                ' vertically; the horizontal fit depends on the two aspect ratios.
                                vport.ViewCenter = To2D(Center(ext))
                                vport.ViewHeight = Height(ext)
                                vport.On = True
                            End Using
                        End If
                    Next
                    trn.Commit()
                End Using
                ActEdt.Regen()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates one layout per chosen named view by copying a chosen source layout, then adds a
    ''' viewport that reproduces the saved view's centre, target, direction and height.
    ''' </summary>
    Public Sub ViewConvert()
        SetCommandHelp(ActEdt, "")
        Dim viwD As New Dictionary(Of String, String)
        ' Layout names are compared without regard to case, so a view named "plan" is not turned
        ' into a new layout when a layout named "PLAN" already exists.
        Dim netD As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Using trn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim viewTable As ViewTable = CType(ActDbs.ViewTableId.GetObject(OpenMode.ForRead), ViewTable)
            For Each viewId As ObjectId In viewTable
                Dim viewtablerec As ViewTableRecord = CType(viewId.GetObject(OpenMode.ForRead), ViewTableRecord)
                viwD.Add(viewtablerec.Name, viewtablerec.CategoryName)
            Next
            Dim blockTable As BlockTable
            blockTable = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            For Each btrId As ObjectId In blockTable
                Dim btr As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForRead), BlockTableRecord)
                If btr.IsLayout Then
                    Dim lyt As Layout = CType(btr.LayoutId.GetObject(OpenMode.ForRead), Layout)
                    If lyt.LayoutName <> "Model" Then
                        netD.Add(lyt.LayoutName, AsString(lyt.ObjectId))
                    End If
                End If
            Next
            trn.Commit()
        End Using
        Dim lyoSrc As String = ""
        ' The source picker is offered only when at least one named view exists; otherwise lyoSrc
        ' stays empty and nothing else runs.
        If viwD.Count > 0 Then
            lyoSrc = SelectItem("Layout Source", netD, False)
        Else
            EchoString(ActEdt, "DS> No Views Defined !!!", True)
        End If
        If IsValid(lyoSrc) Then
            Dim selViws As String = SelectItem("Select Views", viwD, True)
            If IsValid(selViws) Then
                ' The multi-select result comes back as one string with names joined by ¦ and is
                ' split back into individual view names.
                Dim selViwDoc As New List(Of String)(selViws.Split("¦"c))
                Using trn As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each vNam As String In selViwDoc
                        If Not netD.ContainsKey(vNam) Then
                            LayoutManager.Current.CopyLayout(lyoSrc, vNam)
                            Dim lyoId As ObjectId = LayoutManager.Current.GetLayoutId(vNam)
                            Dim lay As Layout = CType(lyoId.GetObject(OpenMode.ForWrite), Layout)
                            Application.SetSystemVariable("CTAB", vNam)
                            Dim viewTable As ViewTable = CType(ActDbs.ViewTableId.GetObject(OpenMode.ForRead), ViewTable)
                            For Each viewId As ObjectId In viewTable
                                Using viewtablerec As ViewTableRecord = CType(viewId.GetObject(OpenMode.ForRead), ViewTableRecord)
                                    ' Names are compared upper-cased; the first matching view gets
                                    ' the viewport, and Exit For stops the scan.
                                    If viewtablerec.Name.ToUpper = vNam.ToUpper Then
                                        Using vport As New Viewport()
                                            vport.SetDatabaseDefaults()
                                            vport.CenterPoint = To3D(Center(lay.Limits))
                                            vport.Width = lay.Limits.MaxPoint.X * 0.9
                                            vport.Height = lay.Limits.MaxPoint.Y * 0.9
                                            PapSpc.AppendEntity(vport)
                                            trn.AddNewlyCreatedDBObject(vport, True)
                                            ' Copying the centre, target, direction and height
                                            ' makes the viewport show the same area and angle that
                                            ' the saved view records.
                                            vport.ViewCenter = viewtablerec.CenterPoint
                                            vport.ViewTarget = viewtablerec.Target
                                            vport.ViewDirection = viewtablerec.ViewDirection
                                            vport.ViewHeight = viewtablerec.Height
                                            vport.On = True
                                        End Using
                                        Exit For
                                    End If
                                End Using
                            Next
                        End If
                    Next
                    trn.Commit()
                End Using
                ActEdt.Regen()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick one named view and restores it in the current space by sending VIEW with
    ''' the Restore option.
    ''' </summary>
    Public Sub ViewSelect()
        SetCommandHelp(ActEdt, "")
        Dim viwD As New Dictionary(Of String, String)
        Using trn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim viewTable As ViewTable = CType(ActDbs.ViewTableId.GetObject(OpenMode.ForRead), ViewTable)
            For Each viewId As ObjectId In viewTable
                Dim viewtablerec As ViewTableRecord = CType(viewId.GetObject(OpenMode.ForRead), ViewTableRecord)
                viwD.Add(viewtablerec.Name, viewtablerec.CategoryName)
            Next
            trn.Commit()
        End Using
        If viwD.Count > 0 Then
            Dim selViws As String = SelectItem("Select View", viwD, False)
            If IsValid(selViws) Then
                ' CMDECHO 0 keeps the command's prompts off the command line while it runs; it is
                ' set to 1 again afterwards.
                Application.SetSystemVariable("CMDECHO", 0)
                Using rbf As New ResultBuffer
                    ' These values are the same as typing _VIEW, _R and the view name; the leading
                    ' underscores ask for the English command and option names.
                    rbf.Add(New TypedValue(CInt(LispDataType.Text), "_VIEW"))
                    rbf.Add(New TypedValue(CInt(LispDataType.Text), "_R"))
                    rbf.Add(New TypedValue(CInt(LispDataType.Text), selViws))
                    RunCommand(rbf)
                End Using
                Application.SetSystemVariable("CMDECHO", 1)
            End If
        Else
            EchoString(ActEdt, "DS> No Views Defined !!!", True)
        End If
    End Sub

End Module
