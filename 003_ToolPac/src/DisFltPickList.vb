' Shows a docked panel that lists the layers, layer states, layouts, named views or UCSs of the
' active drawing, picked in OptPop, and acts on the item the user ticks or selects. ListFill is
' the one fill routine: it calls SetupMid to show either the checkbox list ChkBox (freeze, on/off)
' or the plain list LstBox (all other options), then reads the matching table in a read-only
' transaction. ChkBox_ItemCheck writes layer flags and LstBox_SelectedIndexChanged restores,
' switches or sets the picked item. Document, command and system-variable events call ListFill
' again, gated by the shared flags LspAct and FilAct. Load attaches every handler and Disposed
' detaches them.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class DisFltPickList
    ''' <summary>
    ''' Set True by LispWillStart and back to False by LispEnded or LispCancelled; while True,
    ''' AppCommandEnded does not refill, so commands run from a LISP routine do not rebuild the list
    ''' each time.
    ''' </summary>
    Private LspAct As Boolean = False
    ''' <summary>
    ''' True only while ListFill adds layer items to ChkBox, so ChkBox_ItemCheck ignores any
    ''' ItemCheck raised then instead of writing the initial ticks back to the layers.
    ''' </summary>
    Private FilAct As Boolean
    ''' <summary>
    ''' Covers only the document active at load time; documents opened later get the same four
    ''' handlers in DocCreated.
    ''' </summary>
    Private Sub AddDocEvents()
        AddHandler AcadApp.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf AppCommandEnded
        AddHandler AcadApp.DocumentManager.MdiActiveDocument.LispWillStart, AddressOf LspStarted
        AddHandler AcadApp.DocumentManager.MdiActiveDocument.LispCancelled, AddressOf LspEnded
        AddHandler AcadApp.DocumentManager.MdiActiveDocument.LispEnded, AddressOf LspEnded
    End Sub

    Private Sub AppCommandEnded(sender As Object, e As CommandEventArgs)
        If LspAct = False Then
            ' Only these four commands cause a refill, since they can change layers, layouts,
            ' views or undo earlier changes; ToUpper makes the match case-insensitive, e.g. "view"
            ' refills but "LINE" does not.
            If (e.GlobalCommandName.ToUpper = "LAYER") Or e.GlobalCommandName.ToUpper = "LAYOUT" Or e.GlobalCommandName.ToUpper = "VIEW" Or e.GlobalCommandName.ToUpper = "U" Then
                ListFill()

            End If
        End If

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the tick changes, so e.NewValue is the state about to take effect; a
    ''' tick means thawed or on, matching how ListFill set them.
    ''' </summary>
    Private Sub ChkBox_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles ChkBox.ItemCheck
        If Not FilAct Then
            Dim LayCol As Boolean
            Dim LayNam As String

            ' CBool on the CheckState gives False only for Unchecked (0); Checked and
            ' Indeterminate both give True.
            LayCol = CBool(e.NewValue)


            ' The item text is the layer name added by ListFill, so it can be looked up directly
            ' in the layer table.
            LayNam = CStr(ChkBox.Items(e.Index))


            With AcadApp.DocumentManager.MdiActiveDocument

                With .Database
                    Using TR As Transaction = .TransactionManager.StartTransaction
                        Using LayTab As LayerTable = .LayerTableId.GetObject(OpenMode.ForRead)

                            ' The lock is taken because this runs from a panel event outside a
                            ' command, and the record is then opened for write inside it.
                            Using DL As DocumentLock = AcadApp.DocumentManager.MdiActiveDocument.LockDocument
                                Using LT As LayerTableRecord = TR.GetObject(LayTab.Item(LayNam), OpenMode.ForWrite)

                                    Select Case OptPop.Text
                                        Case "Layer Freeze"
                                            If Not LayCol Then
                                                ' The current layer cannot be frozen, so the tick
                                                ' is kept.
                                                If LT.ObjectId = .Clayer Then
                                                    e.NewValue = e.CurrentValue
                                                Else
                                                    LT.IsFrozen = True
                                                End If
                                            Else
                                                LT.IsFrozen = False
                                            End If

                                        Case "Layer On/Off"
                                            ' Unticking a layer gives LayCol False, so IsOff
                                            ' becomes True and the layer is turned off.
                                            LT.IsOff = Not LayCol

                                        ' Any other option changes nothing, though the transaction
                                        ' is still committed and the drawing regenerated.
                                        Case Else

                                    End Select
                                End Using
                                ' Commit runs after the record is disposed and while the document
                                ' is locked; a transaction disposed without commit would discard
                                ' the change.
                                TR.Commit()
                                ' Regen makes the change visible in the drawing at once.
                                ActEdt.Regen()
                            End Using
                        End Using
                    End Using

                End With
            End With
        End If
    End Sub

    ''' <summary>
    ''' Refills so the list shows the drawing that just became current.
    ''' </summary>
    Private Sub DocActivated(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
    End Sub

    ''' <summary>
    ''' Refills from whichever document is MdiActiveDocument when DocumentToBeDestroyed fires.
    ''' </summary>
    Private Sub DocDestroyed(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
    End Sub

    Private Sub DocCreated(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
        ' Handlers go on the document that was just created.
        AddHandler e.Document.CommandEnded, AddressOf AppCommandEnded
        AddHandler e.Document.LispWillStart, AddressOf LspStarted
        AddHandler e.Document.LispCancelled, AddressOf LspEnded
        AddHandler e.Document.LispEnded, AddressOf LspEnded
    End Sub

    ''' <summary>
    ''' Detaches the handlers added in Load and DocCreated so a disposed panel is not called back.
    ''' </summary>
    Private Sub FloatingPickList_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler AcadApp.DocumentManager.DocumentCreated, AddressOf DocCreated
        RemoveHandler AcadApp.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        RemoveHandler AcadApp.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        RemoveHandler AcadApp.SystemVariableChanged, AddressOf SysVarChanged
        ' Walks every open document, since each one may have had handlers attached by AddDocEvents
        ' or DocCreated.
        For Each Doc As Document In AcadApp.DocumentManager
            RemoveHandler Doc.CommandEnded, AddressOf AppCommandEnded
            RemoveHandler Doc.LispWillStart, AddressOf LspStarted
            RemoveHandler Doc.LispCancelled, AddressOf LspEnded
            RemoveHandler Doc.LispEnded, AddressOf LspEnded
        Next
    End Sub


    Private Sub FloatingPickList_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Handlers are attached before the options are added and the saved option is set, and
        ' ListFill runs last, once OptPop.Text holds a valid option.
        AddHandler AcadApp.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler AcadApp.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler AcadApp.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        AddHandler AcadApp.SystemVariableChanged, AddressOf SysVarChanged
        AddDocEvents()
        OptPop.Items.Add("Layer States")
        OptPop.Items.Add("Layer Freeze")
        OptPop.Items.Add("Layer On/Off")
        OptPop.Items.Add("Layout List")
        OptPop.Items.Add("Named Views")
        OptPop.Items.Add("UCS List")
        ' Reads back the option that OptPop_SelectedIndexChanged stores through RegPutValue under
        ' the same three keys, so the panel reopens on the last option chosen.
        OptPop.Text = CStr(RegGetValue("ToolPac", "PickList", "Option", "Layer Freeze"))

        ListFill()
    End Sub

    Private Sub LspEnded(sender As Object, e As EventArgs)
        LspAct = False
    End Sub

    Private Sub LspStarted(sender As Object, e As LispWillStartEventArgs)
        LspAct = True
    End Sub

    ''' <summary>
    ''' Every case uses LstBox.Text as a record name, which ListFill took from the same table, so
    ''' the lookups by name match existing entries.
    ''' </summary>
    Private Sub LstBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles LstBox.SelectedIndexChanged
        Select Case OptPop.Text

            Case "Layer States"
                Using LSM As LayerStateManager = AcadApp.DocumentManager.MdiActiveDocument.Database.LayerStateManager
                    Using DL As DocumentLock = AcadApp.DocumentManager.MdiActiveDocument.LockDocument
                        ' The mask combines all these layer properties, so each one saved in the
                        ' state is restored; ObjectId.Null is passed as the viewport argument.
                        LSM.RestoreLayerState(LstBox.Text, ObjectId.Null, Nothing, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle Or LayerStateMasks.CurrentViewport)
                        ActEdt.Regen()
                    End Using
                End Using
            Case "Layout List"
                Using DL As DocumentLock = AcadApp.DocumentManager.MdiActiveDocument.LockDocument
                    Dim LM As LayoutManager = LayoutManager.Current
                    ' Switches by layout name, the same name ListFill listed, not by block name.
                    LM.CurrentLayout = LstBox.Text
                End Using
            Case "Named Views"

                With AcadApp.DocumentManager.MdiActiveDocument.Database
                    Using TR As Transaction = .TransactionManager.StartTransaction
                        Using ViewTbl As ViewTable = TR.GetObject(.ViewTableId, OpenMode.ForRead)
                            Dim ViewRec As ViewTableRecord = TR.GetObject(ViewTbl.Item(LstBox.Text), OpenMode.ForRead)
                            Using DL As DocumentLock = AcadApp.DocumentManager.MdiActiveDocument.LockDocument
                                AcadApp.DocumentManager.MdiActiveDocument.Editor.SetCurrentView(ViewRec)
                            End Using
                        End Using
                    End Using
                End With
            Case "UCS List"
                ' "*World*" is not a UCS table record; ListFill appends it by hand, and picking it
                ' sets the identity matrix, i.e. the world system.
                If LstBox.Text = "*World*" Then
                    Dim existing As Matrix3d = Matrix3d.Identity
                    AcadApp.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem = existing
                Else
                    With AcadApp.DocumentManager.MdiActiveDocument.Database
                        Using tr As Transaction = .TransactionManager.StartTransaction
                            Dim existing As Matrix3d

                            Using UCS As UcsTable = tr.GetObject(.UcsTableId, OpenMode.ForRead)
                                Dim UCSRec As UcsTableRecord = tr.GetObject(UCS.Item(LstBox.Text), OpenMode.ForRead)
                                ' Builds the transform from world axes at the origin to the saved
                                ' UCS origin and axes, with Z taken as X cross Y so the system is
                                ' right-handed; e.g. a UCS at origin (10,0,0) with world-aligned
                                ' axes gives a plain shift of 10 along X.
                                existing = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, UCSRec.Origin, UCSRec.XAxis, UCSRec.YAxis, UCSRec.XAxis.CrossProduct(UCSRec.YAxis))
                                AcadApp.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem = existing
                            End Using
                        End Using
                    End With
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the list for the current OptPop option; SetupMid clears the shown control first, so
    ''' repeated calls never duplicate items.
    ''' </summary>
    Private Sub ListFill()

        Select Case OptPop.Text
            Case "Layer Freeze", "Layer On/Off"
                FilAct = True

                SetupMid("C")
                With AcadApp.DocumentManager.MdiActiveDocument.Database
                    Using TR As Transaction = .TransactionManager.StartTransaction
                        Using LayTab As LayerTable = .LayerTableId.GetObject(OpenMode.ForRead)

                            For Each LayRec As ObjectId In LayTab
                                Dim LayTabRec As LayerTableRecord = TR.GetObject(LayRec, OpenMode.ForRead)
                                If OptPop.Text = "Layer Freeze" Then
                                    ' Ticked means not frozen here and not off below, the same
                                    ' meaning ChkBox_ItemCheck uses when writing the flags back.
                                    ChkBox.Items.Add(LayTabRec.Name, Not LayTabRec.IsFrozen)

                                Else
                                    ChkBox.Items.Add(LayTabRec.Name, Not LayTabRec.IsOff)
                                End If

                            Next LayRec

                        End Using
                    End Using

                End With
                FilAct = False

            Case "Layer States"
                SetupMid("L")
                With AcadApp.DocumentManager.MdiActiveDocument.Database
                    Using tr As Transaction = .TransactionManager.StartTransaction
                        Try
                            ' False asks for the layer states dictionary without creating one, so
                            ' filling the list does not add a dictionary to the drawing; if the
                            ' lookup fails, the list stays empty.
                            Using lsdict As DBDictionary = tr.GetObject(.LayerStateManager.LayerStatesDictionaryId(False), OpenMode.ForRead)
                                If lsdict.Count > 0 Then
                                    For Each LayStRec As DBDictionaryEntry In lsdict
                                        LstBox.Items.Add(LayStRec.Key.ToString)
                                    Next
                                End If
                            End Using

                        Catch ex As Exception
                            ' this catch fixes an unhandled exception when switching between non XRef drawings and close to 2010 dwg that contain XRefs, a 2013 bug
                        End Try
                    End Using
                End With

            Case "Layout List"
                SetupMid("L")
                With AcadApp.DocumentManager.MdiActiveDocument.Database
                    Using tr As Transaction = .TransactionManager.StartTransaction
                        Using BlkTbl As BlockTable = .BlockTableId.GetObject(OpenMode.ForRead)
                            For Each BlkRec As ObjectId In BlkTbl
                                Dim BTR As BlockTableRecord = tr.GetObject(BlkRec, OpenMode.ForRead)
                                ' Only layout blocks, i.e. model and paper spaces, have a layout,
                                ' and the list shows the layout name, not the block name.
                                If BTR.IsLayout Then
                                    Dim Lay As Layout = tr.GetObject(BTR.LayoutId, OpenMode.ForRead)
                                    LstBox.Items.Add(Lay.LayoutName)
                                End If
                            Next
                        End Using

                    End Using
                End With
            Case "Named Views"
                SetupMid("L")
                With AcadApp.DocumentManager.MdiActiveDocument.Database
                    Using tr As Transaction = .TransactionManager.StartTransaction
                        Dim ViewTbl As ViewTable = .ViewTableId.GetObject(OpenMode.ForRead)

                        For Each ViewRec As ObjectId In ViewTbl
                            Dim ViewTblRec As ViewTableRecord = tr.GetObject(ViewRec, OpenMode.ForRead)
                            LstBox.Items.Add(ViewTblRec.Name)
                        Next
                    End Using
                End With
            Case "UCS List"
                SetupMid("L")
                With AcadApp.DocumentManager.MdiActiveDocument.Database
                    Using tr As Transaction = .TransactionManager.StartTransaction
                        Dim UCS As UcsTable = .UcsTableId.GetObject(OpenMode.ForRead)

                        For Each UCSRec As ObjectId In UCS
                            Dim UCSTblRec As UcsTableRecord = tr.GetObject(UCSRec, OpenMode.ForRead)
                            LstBox.Items.Add(UCSTblRec.Name)
                        Next
                    End Using
                    ' Added after the table records, so "*World*" is always the last entry.
                    LstBox.Items.Add("*World*")
                End With
        End Select
    End Sub

    Private Sub OptPop_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptPop.SelectedIndexChanged
        ListFill()
        ' The list is refilled before the choice is saved, and the saved text is what Load reads
        ' back next time.
        RegPutValue("ToolPac", "PickList", "Option", OptPop.Text)
    End Sub

    Private Sub RefBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefBtn.Click
        ListFill()
    End Sub

    ''' <summary>
    ''' "C" shows ChkBox and "L" shows LstBox, each filling the panel and emptied for refilling; any
    ''' other value leaves both controls as they are.
    ''' </summary>
    Private Sub SetupMid(CtrOpt As String)

        Select Case CtrOpt
            Case "C"
                LstBox.Visible = False
                LstBox.Dock = DockStyle.None

                ChkBox.Visible = True
                ChkBox.Dock = DockStyle.Fill
                ChkBox.Items.Clear()

            Case "L"
                ChkBox.Visible = False
                ChkBox.Dock = DockStyle.None

                LstBox.Visible = True
                LstBox.Dock = DockStyle.Fill
                LstBox.Items.Clear()
        End Select
    End Sub

    Private Sub SysVarChanged(sender As Object, e As SystemVariableChangedEventArgs)
        ' A change of current layer refills the list so the layer ticks are read again from the
        ' table.
        If e.Name.ToUpper = "CLAYER" Then
            ListFill()
        Else
            ' InStr returns the 1-based position of the match, or 0 when there is none, and any
            ' nonzero value converts to True, so every variable name containing USERS5, e.g.
            ' "USERS5" at position 1, triggers a refill.
            If InStr(e.Name.ToUpper, "USERS5") Then
                ListFill()
            End If
        End If

    End Sub

End Class
