' Provides layout commands for a drawing: deleting every paper space layout except the current
' one, creating one layout per selected rectangle or per chosen named view, and restoring a named
' view. Each command clears the command help, reads the active database (ActDbs) inside a
' transaction, then asks the user to choose through SelectItem. For each new page, a source layout
' is copied, CTAB is switched to the copy, and a viewport sized to 90% of the page limits is
' appended to PapSpc. A name that already exists as a layout is skipped, so rerunning a command
' does not duplicate pages.
Imports Microsoft.VisualBasic.FileIO.FileSystem

Imports IntelliCAD.ApplicationServices.Core
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Module LyoCmdUtils

#Region "Layout Utilities"

    ''' <summary>
    ''' Runs only when TILEMODE is 0, meaning paper space is active; in model space it just echoes a
    ''' warning.
    ''' </summary>
    Public Sub DeleteAll()

        Call SetCommandHelp(ActEdt, "")

        ' not ModelSpace
        '
        If Application.GetSystemVariable("TILEMODE") = 0 Then

            ' Eliminate extra PaperSpace layouts
            '
            Dim PageLayouts As New List(Of String)
            ' First pass only collects the layout names, so nothing is deleted while the layout
            ' dictionary is being enumerated.
            Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim CurrentLayoutId As ObjectId = ActDbs.LayoutDictionaryId
                Dim CurrentLayoutDict As DBDictionary = CurrentLayoutId.GetObject(OpenMode.ForRead)

                For Each Item As DictionaryEntry In CurrentLayoutDict
                    Dim CurrentLayout As Layout = trans.GetObject(Item.Value, OpenMode.ForRead)
                    ' Comparing in upper case excludes the model layout whatever its letter case,
                    ' because the model layout can't be deleted.
                    If Not CurrentLayout.LayoutName.ToUpper = "MODEL" Then
                        PageLayouts.Add(CurrentLayout.LayoutName)
                    End If
                Next

                Using LayoutMgr As LayoutManager = LayoutManager.Current
                    ' Dropping the current layout from the list keeps the active page; List.Remove
                    ' returns False without error if the name is absent.
                    PageLayouts.Remove(LayoutMgr.CurrentLayout)
                    For Each PageLayout As String In PageLayouts
                        LayoutMgr.DeleteLayout(PageLayout)
                    Next
                End Using

                ' Committing keeps the deletions as one step that Undo can reverse, as the message
                ' below tells the user.
                trans.Commit()
            End Using

            Call ActEdt.Regen()

            ' Report
            '
            MsgBox("All layouts except the current one have" & vbCrLf &
                   "been removed.  Use the Undo command" & vbCrLf &
                   "to restore the previous state.")
            ' Leaving here means the paper space warning below is echoed only when TILEMODE isn't
            ' 0.
            Exit Sub
        End If

        ' Verify Paper Space only
        Call EchoString(ActEdt, "This function is designed for use in Paper Space.", True)
    End Sub

    '
    Public Sub RectConvert()
        ' copy detail from model view page orientation

        Call SetCommandHelp(ActEdt, "")

        ' selection filters
        Dim FltList As New List(Of TypedValue)
        ' Only lightweight polylines can be selected, which is what makes the Polyline cast in the
        ' loop below hold.
        FltList.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        Dim SSFlt As New SelectionFilter(FltList.ToArray)
        Dim itmResult As PromptSelectionResult = ActEdt.GetSelection(SSFlt)
        If itmResult.Status = PromptStatus.OK Then

            Dim LayoutName As String = ""
            Dim LayoutNames As New List(Of String)
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                LayoutNames = LayoutList(ActDbs)
                ' This removal is case-sensitive, so a model entry spelled differently would stay
                ' in the list offered to the user.
                LayoutNames.Remove("Model")
                ' get layout name
                LayoutName = SelectItem("Layout Source", LayoutNames, False)
                Trans.Commit()
            End Using
            ' An empty or cancelled choice makes no pages.
            If IsValid(LayoutName) Then

                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each SSId As ObjectId In itmResult.Value.GetObjectIds
                        Dim BBox As Extents3d = CType(SSId.GetObject(OpenMode.ForRead), Polyline).GeometricExtents

                        ' Each new page is named after the polyline's object id string, so each
                        ' rectangle gets its own name, and a rerun skips the ones already in
                        ' LayoutNames.
                        Dim NewLayout As String = AsString(SSId)

                        ' create page from Page Template
                        If Not LayoutNames.Contains(NewLayout) Then

                            ' The chosen layout acts as a page template; copying keeps its plot
                            ' settings and limits.
                            LayoutManager.Current.CopyLayout(LayoutName, NewLayout)

                            ' new method of getting layoutid
                            Dim LayoutId As ObjectId = LayoutManager.Current.GetLayoutId(NewLayout)
                            ' The layout is opened for write only to read its Limits, which place
                            ' the viewport.
                            Dim NewPage As Layout = CType(LayoutId.GetObject(OpenMode.ForWrite), Layout)

                            ' use CTAB
                            Application.SetSystemVariable("CTAB", NewLayout)

                            ' size VPort to page
                            Using VPort As New Viewport
                                VPort.SetDatabaseDefaults()
                                VPort.CenterPoint = To3D(NewPage.Limits.Center)
                                ' Size comes from MaxPoint alone, for example limits 0,0 to
                                ' 420,297 give a 378 by 267.3 viewport centred at 210,148.5.
                                VPort.Width = NewPage.Limits.MaxPoint.X * 0.9
                                VPort.Height = NewPage.Limits.MaxPoint.Y * 0.9
                                PapSpc.AppendEntity(VPort)
                                Trans.AddNewlyCreatedDBObject(VPort, True)
                                ' The model view is centred on the rectangle's extents, and
                                ' ViewHeight equal to the rectangle's height fits it vertically in
                                ' the viewport.
                                VPort.ViewCenter = To2D(BBox.Center)
                                VPort.ViewHeight = BBox.Height
                                VPort.On = True

                            End Using

                        End If

                    Next

                    Trans.Commit()

                End Using

                Call ActEdt.Regen()

            End If
        End If

    End Sub
    '
    Public Sub ViewConvert()
        ' create pages from views

        Call SetCommandHelp(ActEdt, "")

        ' get views (sort of?)
        Dim ViewDictionary As New Dictionary(Of String, String)
        ' Case-insensitive keys let the ContainsKey test below catch an existing layout whose name
        ' differs from the view only in case.
        Dim LayoutDictionary As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' for each record
            ' add record to dictionary
            Dim ViewTableId As ObjectId = ActDbs.ViewTableId
            Dim ViewTable As ViewTable = ViewTableId.GetObject(OpenMode.ForRead)
            For Each Id As ObjectId In ViewTable
                Dim DR As ViewTableRecord = CType(Id.GetObject(OpenMode.ForRead), ViewTableRecord)
                ' Key is the view name and value its category, the pair shown to the user by
                ' SelectItem.
                ViewDictionary.Add(DR.Name, DR.CategoryName)
            Next
            Dim BlockTableId As ObjectId = ActDbs.BlockTableId
            Dim BlockTable As BlockTable = BlockTableId.GetObject(OpenMode.ForRead)
            For Each BRId As ObjectId In BlockTable
                Dim BR As BlockTableRecord = CType(BRId.GetObject(OpenMode.ForRead), BlockTableRecord)
                ' Model space's block is also a layout, hence the name check that follows.
                If BR.IsLayout Then
                    Dim LO As Layout = CType(BR.LayoutId.GetObject(OpenMode.ForRead), Layout)
                    If Not LO.LayoutName = "Model" Then
                        ' The value is the layout's object id as a string, and the chosen key is
                        ' passed to CopyLayout as the source name.
                        LayoutDictionary.Add(LO.LayoutName, AsString(LO.ObjectId))
                    End If
                End If
            Next
            Trans.Commit()
        End Using
        If ViewDictionary.Count > 0 Then
            ' select layout source
            Dim SourceLayout As String = SelectItem("Layout Source", LayoutDictionary, False)
            If IsValid(SourceLayout) Then
                ' select items
                Dim ViewSelections As String = SelectItem("Select Views", ViewDictionary, True)
                If IsValid(ViewSelections) Then
                    ' With multi-select on, SelectItem returns the names joined by a broken bar,
                    ' for example "North¦South" splits into North and South, each becoming a page
                    ' name.
                    Dim ViewSelectList As New List(Of String)(ViewSelections.Split(CType("¦", Char)))
                    ' add each layout for each selection 
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        ' create new layout instance from model layout
                        For Each VSL As String In ViewSelectList

                            ' create page from Page Template
                            If Not LayoutDictionary.ContainsKey(VSL) Then

                                ' add pages from views
                                LayoutManager.Current.CopyLayout(SourceLayout, VSL)

                                ' new method for getting layoutid
                                Dim LayoutId As ObjectId = LayoutManager.Current.GetLayoutId(VSL)
                                Dim NewPage As Layout = CType(LayoutId.GetObject(OpenMode.ForWrite), Layout)
                                ' Making the copy current before appending is needed so the
                                ' viewport lands on the new page.
                                Application.SetSystemVariable("CTAB", VSL)

                                ' add vport from view parameters
                                ' use instance of viewtable not alias
                                ' get view details from views 
                                Dim ViewTableid1 As ObjectId = ActDbs.ViewTableId
                                ' The view table is read again for each selection to fetch the
                                ' full record whose name matches the page name.
                                Dim ViewTable1 As ViewTable = ViewTableid1.GetObject(OpenMode.ForRead)
                                For Each Id As ObjectId In ViewTable1
                                    Dim VTR As ViewTableRecord = Id.GetObject(OpenMode.ForRead)
                                    ' The record is disposed after each check, whether or not it
                                    ' matched.
                                    Using VTR
                                        ' use ToUpper for string comparison 
                                        If VTR.Name.ToUpper = VSL.ToUpper Then
                                            Using VPort As New Viewport
                                                VPort.SetDatabaseDefaults()
                                                VPort.CenterPoint = To3D(NewPage.Limits.Center)
                                                VPort.Width = NewPage.Limits.MaxPoint.X * 0.9
                                                VPort.Height = NewPage.Limits.MaxPoint.Y * 0.9
                                                PapSpc.AppendEntity(VPort)
                                                Trans.AddNewlyCreatedDBObject(VPort, True)
                                                ' get view size
                                                VPort.ViewCenter = VTR.CenterPoint
                                                VPort.ViewTarget = VTR.Target
                                                VPort.ViewDirection = VTR.ViewDirection
                                                VPort.ViewHeight = VTR.Height
                                                VPort.On = True
                                                ' Stops at the first matching view, so only one
                                                ' viewport is added per page.
                                                Exit For ' only one view
                                            End Using
                                        End If
                                    End Using
                                Next

                            End If

                        Next
                        ' All pages and viewports are committed together; if this commit is not
                        ' reached, the transaction is disposed without it.
                        Trans.Commit()
                    End Using

                    Call ActEdt.Regen()

                End If
            End If
        Else
            Call EchoString(ActEdt, "DS> No Views Defined !!!", True)
        End If

    End Sub
    ''' <summary>
    ''' Lists the named views, lets the user pick one, then restores it through the VIEW command's
    ''' Restore option.
    ''' </summary>
    Public Sub ViewSelect()

        Call SetCommandHelp(ActEdt, "")

        ' get views (sort of?)
        Dim ViewDictionary As New Dictionary(Of String, String)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' for each record
            ' add record to dictionary
            Dim ViewTableid As ObjectId = ActDbs.ViewTableId
            Dim ViewTable1 As ViewTable = ViewTableid.GetObject(OpenMode.ForRead)
            For Each Id As ObjectId In ViewTable1
                Dim DR As ViewTableRecord = CType(Id.GetObject(OpenMode.ForRead), ViewTableRecord)
                ViewDictionary.Add(DR.Name, DR.CategoryName)
            Next
            Trans.Commit()
        End Using

        If ViewDictionary.Count > 0 Then
            ' select view
            Dim SourceView As String = SelectItem("Select View", ViewDictionary, False)
            If IsValid(SourceView) Then
                ' Command echo is switched off so the scripted VIEW call does not clutter the
                ' command line, and it is set back to 1 afterwards.
                Application.SetSystemVariable("CMDECHO", 0)
                Using Buffer As New ResultBuffer
                    ' The buffer holds the command and its answers in prompt order: command name,
                    ' Restore option, then view name.
                    Buffer.Add(New TypedValue(LispDataType.Text, "_VIEW"))
                    Buffer.Add(New TypedValue(LispDataType.Text, "_R"))
                    Buffer.Add(New TypedValue(LispDataType.Text, SourceView))
                    Call RunCommand(Buffer)
                End Using
                Application.SetSystemVariable("CMDECHO", 1)
            End If
        Else
            ' No named views means nothing to restore, so only a message is echoed.
            Call EchoString(ActEdt, "DS> No Views Defined !!!", True)
        End If

    End Sub

#End Region

End Module
