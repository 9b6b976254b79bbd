' Shows a dockable pick list of layer states, layer freeze or on/off flags, layouts, named views
' or UCSs for the active drawing, and applies the user's pick or check to that drawing. ListFill
' rebuilds the visible list from the active database whenever the option changes, Refresh is
' clicked, a document is created, activated or destroyed, certain commands end, or CLAYER or a
' USERS5 variable changes. Load subscribes to application and per-document events and Disposed
' removes them. LspAct and FilAct are shared flags that stop refreshes during LISP and stop
' write-backs during filling.
Imports System.Xml.XPath
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput

Imports IntelliCAD.ApplicationServices

Public Class DisFltPickList

    ''' <summary>
    ''' Set True by LispWillStart and False by LispCancelled or LispEnded; while True,
    ''' AppCommandEnded does not rebuild the list, so commands run from a LISP routine cause no
    ''' refresh.
    ''' </summary>
    Private LspAct As Boolean = False
    ''' <summary>
    ''' True only while ListFill adds layer items to ChkBox, so any ItemCheck raised during filling
    ''' is ignored instead of being written back to a layer.
    ''' </summary>
    Private FilAct As Boolean

    ''' <summary>
    ''' Attaches the command and LISP handlers to the given document.
    ''' </summary>
    Private Sub AddDocEvents(Doc As Document)
        ' Must run for each open document at load and for each new one in DocCreated; Disposed
        ' removes these same four handlers.
        AddHandler Doc.CommandEnded, AddressOf AppCommandEnded
        AddHandler Doc.LispWillStart, AddressOf LspStarted
        AddHandler Doc.LispCancelled, AddressOf LspEnded
        AddHandler Doc.LispEnded, AddressOf LspEnded
    End Sub

    Private Sub AppCommandEnded(sender As Object, e As CommandEventArgs)
        If LspAct = False Then
            ' The command name is upper-cased, so "layer" and "LAYER" both trigger a rebuild;
            ' other commands leave the list as it is.
            If e.GlobalCommandName.ToUpper = "LAYER" Or e.GlobalCommandName.ToUpper = "LAYOUT" Or e.GlobalCommandName.ToUpper = "VIEW" Or e.GlobalCommandName.ToUpper = "U" Then
                ListFill()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes a toggled check back to the layer with the same name. Item names come from ListFill,
    ''' so the LayerTable lookup by name matches an existing layer.
    ''' </summary>
    Private Sub ChkBox_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles ChkBox.ItemCheck
        If FilAct = False Then
            ' CheckState converts to Boolean with Unchecked as False and Checked or Indeterminate
            ' as True.
            Dim State As Boolean = CBool(e.NewValue)

            Dim SelLay As String = ChkBox.Items(e.Index)

            Dim WorDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

            ' The lock is taken because this runs from a form event outside any command, and the
            ' layer record is opened for write.
            Using Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                Using WorTrn As Transaction = WorDat.TransactionManager.StartTransaction()
                    Using LayTbl As LayerTable = WorDat.LayerTableId.GetObject(OpenMode.ForRead)

                        Using LayTblRec As LayerTableRecord = WorTrn.GetObject(LayTbl(SelLay), OpenMode.ForWrite)
                            Select Case OptPop.Text
                                Case "Layer Freeze"
                                    ' In Freeze mode checked means thawed, so unchecking freezes
                                    ' the layer.
                                    If State = False Then
                                        ' The current layer cannot be frozen. The check is
                                        ' reverted by restoring CurrentValue, and the record is
                                        ' left unchanged.
                                        If LayTblRec.ObjectId = WorDat.Clayer Then
                                            e.NewValue = e.CurrentValue
                                        Else
                                            LayTblRec.IsFrozen = True
                                        End If
                                    Else
                                        LayTblRec.IsFrozen = False
                                    End If
                                Case "Layer On/Off"
                                    ' Checked means on. For example, unchecking "Walls" sets IsOff
                                    ' to True.
                                    LayTblRec.IsOff = Not State
                            End Select
                        End Using
                    End Using
                    ' The commit runs even when nothing changed, such as a refused freeze of the
                    ' current layer.
                    WorTrn.Commit()
                End Using
                ' Regen runs after the commit so the display reflects the new layer flags.
                ActEdt.Regen()
            End Using
        End If
    End Sub

    Private Sub DocActivated(sender As System.Object, e As IntelliCAD.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
    End Sub

    Private Sub DocDestroyed(sender As Object, e As IntelliCAD.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
    End Sub

    ''' <summary>
    ''' Besides refreshing, the new document gets its command and LISP handlers so its commands also
    ''' trigger rebuilds.
    ''' </summary>
    Private Sub DocCreated(sender As Object, e As IntelliCAD.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
        AddDocEvents(e.Document)
    End Sub

    ''' <summary>
    ''' Detaches everything attached in Load, including the per-document handlers on each document
    ''' still open.
    ''' </summary>
    Private Sub FloatingPickList_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        RemoveHandler Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        RemoveHandler Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        RemoveHandler Core.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        RemoveHandler Core.Application.SystemVariableChanged, AddressOf SysVarChanged
        For Each Doc As Document In Core.Application.DocumentManager
            RemoveHandler Doc.CommandEnded, AddressOf AppCommandEnded
            RemoveHandler Doc.LispWillStart, AddressOf LspStarted
            RemoveHandler Doc.LispCancelled, AddressOf LspEnded
            RemoveHandler Doc.LispEnded, AddressOf LspEnded
        Next

    End Sub

    Private Sub FloatingPickList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddHandler Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Core.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed

        AddHandler Core.Application.SystemVariableChanged, AddressOf SysVarChanged

        For Each Doc As Document In Core.Application.DocumentManager
            AddDocEvents(Doc)
        Next

        ' These strings must match the Case labels in ListFill, LstBox_SelectedIndexChanged and
        ' ChkBox_ItemCheck exactly.
        Me.OptPop.Items.Add("Layer States")
        Me.OptPop.Items.Add("Layer Freeze")
        Me.OptPop.Items.Add("Layer On/Off")
        Me.OptPop.Items.Add("Layout List")
        Me.OptPop.Items.Add("Named Views")
        Me.OptPop.Items.Add("UCS List")
        ' Restores the last saved option, passing "Layer Freeze" as RegGetValue's last argument.
        Me.OptPop.Text = RegGetValue("ToolPac", "PickList", "Option", "Layer Freeze")

        ListFill()

    End Sub

    Private Sub LspEnded(sender As Object, e As EventArgs)
        LspAct = False
    End Sub

    Private Sub LspStarted(sender As Object, e As LispWillStartEventArgs)
        LspAct = True
    End Sub
    ''' <summary>
    ''' Applies the picked entry to the active drawing according to the current option; the entry's
    ''' text is used as the lookup name.
    ''' </summary>
    Private Sub LstBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles LstBox.SelectedIndexChanged
        Select Case OptPop.Text
            Case "Layer States"
                Using LayStaMan As LayerStateManager = Core.Application.DocumentManager.MdiActiveDocument.Database.LayerStateManager

                    Using Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                        ' Restores the named layer state under a document lock, then regenerates
                        ' the display.
                        LayStaMan.RestoreLayerState(LstBox.Text, ObjectId.Null, 0, CType(1023, LayerStateMasks))
                        ActEdt.Regen()
                    End Using

                End Using
            Case "Layout List"
                Using Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                    Dim LayLstMan As LayoutManager = LayoutManager.Current
                    ' Switching layouts changes the document, so it happens inside a lock.
                    LayLstMan.CurrentLayout = LstBox.Text
                End Using

            Case "Named Views"
                Dim WorDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

                Using WorTrn As Transaction = WorDat.TransactionManager.StartTransaction()
                    Using ViwTbl As ViewTable = WorTrn.GetObject(WorDat.ViewTableId, OpenMode.ForRead)

                        ' The view record is only read. Its settings are handed to the editor as
                        ' the current view.
                        Dim ViwTblRec As ViewTableRecord = WorTrn.GetObject(ViwTbl(LstBox.Text), OpenMode.ForRead)
                        Core.Application.DocumentManager.MdiActiveDocument.Editor.SetCurrentView(ViwTblRec)

                    End Using
                End Using
            Case "UCS List"
                ' "*World*" is the entry ListFill appends after the real UCS names; it maps to the
                ' identity matrix, so the world system becomes current.
                If LstBox.Text = "*World*" Then
                    Core.Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem = Teigha.Geometry.Matrix3d.Identity
                Else

                    Dim WorDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

                    Using WorTrn As Transaction = WorDat.TransactionManager.StartTransaction()
                        Using UcsTbl As UcsTable = WorTrn.GetObject(WorDat.UcsTableId, OpenMode.ForRead)

                            Dim UcsTblRec As UcsTableRecord = WorTrn.GetObject(UcsTbl(LstBox.Text), OpenMode.ForRead)
                            ' Builds the matrix that carries the world frame onto the stored UCS,
                            ' with Z taken as X cross Y. For example, origin (10,0,0) with
                            ' world-aligned axes gives a translation of 10 along X.
                            Dim MtrOld As Matrix3d = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, UcsTblRec.Origin, UcsTblRec.XAxis, UcsTblRec.YAxis, UcsTblRec.XAxis.CrossProduct(UcsTblRec.YAxis))

                            Core.Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem = MtrOld
                        End Using
                    End Using
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Clears and repopulates the list control matching OptPop. Layer options use the checked list;
    ''' the other options use the plain list.
    ''' </summary>
    Private Sub ListFill()
        Select Case OptPop.Text

            Case "Layer Freeze", "Layer On/Off"
                ' Raised before SetupMid clears and refills the checked list, and lowered after
                ' the last item is added.
                FilAct = True
                SetupMid("C")

                Dim WorDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

                Using WorTrn As Transaction = WorDat.TransactionManager.StartTransaction()
                    Using LayTbl As LayerTable = WorDat.LayerTableId.GetObject(OpenMode.ForRead)
                        For Each LayTblId As ObjectId In LayTbl
                            Dim LayTblRec As LayerTableRecord = WorTrn.GetObject(LayTblId, OpenMode.ForRead)
                            If OptPop.Text = "Layer Freeze" Then
                                ' A layer shows checked when it is thawed (Freeze mode) or on
                                ' (On/Off mode).
                                ChkBox.Items.Add(LayTblRec.Name, Not LayTblRec.IsFrozen)
                            Else
                                ChkBox.Items.Add(LayTblRec.Name, Not LayTblRec.IsOff)
                            End If
                        Next
                    End Using
                End Using
                FilAct = False
            Case "Layer States"
                SetupMid("L")

                Dim WorDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

                Using WorTrn As Transaction = WorDat.TransactionManager.StartTransaction()
                    Try
                        ' False asks for the layer-state dictionary without creating one. Any
                        ' exception, such as a drawing with no saved states, is caught and leaves
                        ' the list empty.
                        Using LstDic As DBDictionary = WorTrn.GetObject(WorDat.LayerStateManager.LayerStatesDictionaryId(False), OpenMode.ForRead)
                            If LstDic.Count > 0 Then
                                For Each LayStaDic As DBDictionaryEntry In LstDic
                                    LstBox.Items.Add(LayStaDic.Key.ToString)
                                Next
                            End If
                        End Using
                    Catch ex As Exception
                    End Try

                End Using
            Case "Layout List"
                SetupMid("L")

                Dim WorDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

                Using WorTrn As Transaction = WorDat.TransactionManager.StartTransaction()
                    Using BlkTbl As BlockTable = WorDat.BlockTableId.GetObject(OpenMode.ForRead)

                        ' Only blocks flagged as layouts are listed, by layout name, so model
                        ' space appears alongside paper layouts.
                        For Each BtrDatID As ObjectId In BlkTbl
                            Dim BtrDat As BlockTableRecord = WorTrn.GetObject(BtrDatID, OpenMode.ForRead)
                            If BtrDat.IsLayout Then
                                Dim LayDat As Layout = WorTrn.GetObject(BtrDat.LayoutId, OpenMode.ForRead)
                                LstBox.Items.Add(LayDat.LayoutName)
                            End If
                        Next

                    End Using
                End Using
            Case "Named Views"
                SetupMid("L")

                Dim WorDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

                Using WorTrn As Transaction = WorDat.TransactionManager.StartTransaction()
                    Dim ViwTbl As ViewTable = WorDat.ViewTableId.GetObject(OpenMode.ForRead)

                    For Each ViwTblTrnId As ObjectId In ViwTbl
                        Dim ViwTblRec As ViewTableRecord = WorTrn.GetObject(ViwTblTrnId, OpenMode.ForRead)
                        LstBox.Items.Add(ViwTblRec.Name)
                    Next
                End Using
            Case "UCS List"
                SetupMid("L")
                Dim WorDat As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

                Using WorTrn As Transaction = WorDat.TransactionManager.StartTransaction()
                    Dim UcsTbl As UcsTable = WorDat.UcsTableId.GetObject(OpenMode.ForRead)
                    For Each UcsTblId As ObjectId In UcsTbl
                        Dim UcsTblRec As UcsTableRecord = WorTrn.GetObject(UcsTblId, OpenMode.ForRead)
                        LstBox.Items.Add(UcsTblRec.Name)
                    Next
                End Using

                ' Added last as a pseudo-entry for the world system, handled by name in
                ' LstBox_SelectedIndexChanged.
                LstBox.Items.Add("*World*")
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds for the new option, then stores it so the next Load restores it.
    ''' </summary>
    Private Sub OptPop_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles OptPop.SelectedIndexChanged
        ListFill()

        RegPutValue("ToolPac", "PickList", "Option", OptPop.Text)
    End Sub

    Private Sub RefBtn_Click(sender As System.Object, e As System.EventArgs) Handles RefBtn.Click
        ListFill()
    End Sub

    ''' <summary>
    ''' "L" shows and clears the plain list, and "C" shows and clears the checked list; the shown
    ''' control fills the panel. Any other value changes nothing.
    ''' </summary>
    Private Sub SetupMid(CtrOpt As String)


        Select Case CtrOpt
            Case "L"
                ChkBox.Visible = False
                ChkBox.Dock = DockStyle.None
                LstBox.Visible = True
                LstBox.Dock = DockStyle.Fill
                LstBox.Items.Clear()
            Case "C"
                LstBox.Visible = False
                LstBox.Dock = DockStyle.None
                ChkBox.Visible = True
                ChkBox.Dock = DockStyle.Fill
                ChkBox.Items.Clear()
        End Select
    End Sub

    Private Sub SysVarChanged(sender As System.Object, e As IntelliCAD.ApplicationServices.SystemVariableChangedEventArgs)
        ' A current-layer change rebuilds the list.
        If e.Name.ToUpper = "CLAYER" Then
            ListFill()
        ElseIf InStr(e.Name.ToUpper(), "USERS5") Then
            ListFill()
        End If
    End Sub

End Class
