' Shows a docked picker for the active drawing that lists layers, layer states, layouts, named
' views or UCSs, and applies the entry the user picks or checks. ListFill rebuilds the list for
' the mode in OptPop. It uses SetupMid to switch between a checked list (layer modes) and a plain
' list (other modes). The selection and check handlers write the choice back to the drawing. Load
' attaches document-manager, system-variable and per-document command and LISP events that trigger
' refills, and Disposed detaches them. The chosen mode is saved to the registry.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Class DisFltPickList

    ''' <summary>
    ''' True between a LispWillStart and the next LispEnded or LispCancelled of any document; while
    ''' it is set, AppCommandEnded does not refill, so commands run by LISP do not refill the list.
    ''' </summary>
    Dim LspAct As Boolean = False
    ''' <summary>
    ''' Set only while ListFill fills the checked list, so ChkBox_ItemCheck changes no layers during
    ''' that time.
    ''' </summary>
    Dim FilAct As Boolean

    ''' <summary>
    ''' Detaches the handlers added in Load, AddDocEvents and DocCreated, for the documents open
    ''' when the form is disposed.
    ''' </summary>
    Private Sub FloatingPickList_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        RemoveHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        RemoveHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        RemoveHandler Application.SystemVariableChanged, AddressOf SysVarChanged
        For Each Dc As Document In Application.DocumentManager
            RemoveHandler Dc.CommandEnded, AddressOf AppCommandEnded
            RemoveHandler Dc.LispWillStart, AddressOf LspStarted
            RemoveHandler Dc.LispCancelled, AddressOf LspEnded
            RemoveHandler Dc.LispEnded, AddressOf LspEnded
        Next
    End Sub

    ''' <summary>
    ''' Handlers are attached before the first ListFill, so drawing changes made after loading reach
    ''' the list.
    ''' </summary>
    Private Sub FloatingPickList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AddHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed

        AddHandler Application.SystemVariableChanged, AddressOf SysVarChanged
        AddDocEvents()

        OptPop.Items.Add("Layer States")
        OptPop.Items.Add("Layer Freeze")
        OptPop.Items.Add("Layer On/Off")
        OptPop.Items.Add("Layout List")
        OptPop.Items.Add("Named Views")
        OptPop.Items.Add("UCS List")
        ' Falls back to Layer Freeze, so a first run opens on the layer checklist; a saved text
        ' matching no Case in ListFill leaves the list empty.
        OptPop.Text = RegGetValue("ToolPac", "PickList", "Option", "Layer Freeze")

        ListFill()
    End Sub
    Private Sub RefBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefBtn.Click
        ListFill()
    End Sub
    ''' <summary>
    ''' Refills when the current layer changes. It also refills for any variable whose upper-cased
    ''' name contains USERS5, because InStr returns a position above zero, which counts as True.
    ''' </summary>
    Private Sub SysVarChanged(ByVal sender As Object, ByVal e As SystemVariableChangedEventArgs)
        If e.Name.ToUpper = "CLAYER" Then
            ListFill()
        ElseIf InStr(e.Name.ToUpper, "USERS5") Then
            ListFill()
        End If
    End Sub

    ''' <summary>
    ''' The list is refilled before the new mode is stored, so the registry always holds the mode
    ''' last shown.
    ''' </summary>
    Private Sub OptPop_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptPop.SelectedIndexChanged
        ListFill()
        RegPutValue("ToolPac", "PickList", "Option", OptPop.Text)
    End Sub

    ''' <summary>
    ''' Each branch first calls SetupMid, which clears only the control it shows, then adds names in
    ''' table order from the active document's database.
    ''' </summary>
    Private Sub ListFill()
        Dim Sy As ObjectId

        Select Case OptPop.Text
            Case "Layer Freeze", "Layer On/Off"
                FilAct = True
                SetupMid("C")
                Dim AcDb As Database = Application.DocumentManager.MdiActiveDocument.Database()
                Using AcTrans As Transaction = AcDb.TransactionManager.StartTransaction()
                    Using AcLayTab As LayerTable = AcDb.LayerTableId.GetObject(OpenMode.ForRead)
                        For Each Sy In AcLayTab
                            Dim LyTabRec As LayerTableRecord = AcTrans.GetObject(Sy, OpenMode.ForRead)
                            If OptPop.Text = "Layer Freeze" Then
                                ' A checked box means thawed in Freeze mode and on in On/Off mode;
                                ' ChkBox_ItemCheck reads the box the same way.
                                ChkBox.Items.Add(LyTabRec.Name, Not LyTabRec.IsFrozen)
                            Else
                                ChkBox.Items.Add(LyTabRec.Name, Not LyTabRec.IsOff)
                            End If
                        Next
                    End Using
                End Using
                FilAct = False

            Case "Layer States"
                SetupMid("L")
                Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using Trn As Transaction = Db.TransactionManager.StartTransaction()
                    Try
                        ' False asks for the dictionary without creating it: a drawing without layer
                        ' states leaves the list empty.
                        Using LstDic As DBDictionary = Trn.GetObject(Db.LayerStateManager.LayerStatesDictionaryId(False), OpenMode.ForRead)
                            ' The keys are the layer state names that LstBox_SelectedIndexChanged
                            ' later passes to RestoreLayerState.
                            For Each LayStaDic As DBDictionaryEntry In LstDic
                                LstBox.Items.Add(LayStaDic.Key.ToString)
                            Next
                        End Using
                    Catch ex As Exception
                    End Try
                End Using
            Case "Layout List"
                SetupMid("L")
                Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using Trn As Transaction = Db.TransactionManager.StartTransaction()
                    Using BtrTab As BlockTable = Db.BlockTableId.GetObject(OpenMode.ForRead)
                        For Each Sy In BtrTab
                            Dim Btr As BlockTableRecord = Trn.GetObject(Sy, OpenMode.ForRead)
                            ' The model space record is also a layout, so Model is listed along
                            ' with the paper layouts.
                            If Btr.IsLayout Then
                                Dim Lyt As Layout = Trn.GetObject(Btr.LayoutId, OpenMode.ForRead)
                                LstBox.Items.Add(Lyt.LayoutName)
                            End If
                        Next Sy
                    End Using
                End Using
            Case "Named Views"
                SetupMid("L")
                Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using Trn As Transaction = Db.TransactionManager.StartTransaction()
                    Dim AcViewTbl As ViewTable = Db.ViewTableId.GetObject(OpenMode.ForRead)
                    For Each Sy In AcViewTbl
                        Dim AcViewTr As ViewTableRecord = Trn.GetObject(Sy, OpenMode.ForRead)
                        LstBox.Items.Add(AcViewTr.Name)
                    Next
                End Using
            Case "UCS List"
                SetupMid("L")
                Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using Trn As Transaction = Db.TransactionManager.StartTransaction()
                    Dim UcsTbl As UcsTable = Db.UcsTableId.GetObject(OpenMode.ForRead)
                    For Each Sy In UcsTbl
                        Dim UcstblRec As UcsTableRecord = Trn.GetObject(Sy, OpenMode.ForRead)
                        LstBox.Items.Add(UcstblRec.Name)
                    Next
                End Using
                ' The UCS table has no record for the world system, so this entry is added last;
                ' the selection handler turns it into the identity matrix.
                LstBox.Items.Add("*World*")
        End Select

    End Sub
    ''' <summary>
    ''' Applies the selected name in the current mode. The name is looked up again in the same table
    ''' ListFill read, so it must still exist in the drawing.
    ''' </summary>
    Private Sub LstBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstBox.SelectedIndexChanged

        ' Clearing the list for a refill leaves no name to apply.
        If LstBox.Text = "" Then Exit Sub
        Select Case OptPop.Text
            Case "Layer States"
                Using LayStaMan As LayerStateManager = Application.DocumentManager.MdiActiveDocument.Database.LayerStateManager
                    Using Application.DocumentManager.MdiActiveDocument.LockDocument()
                        ' The layer state is restored for no particular viewport, with the mask
                        ' value passed as it stands; the regen shows the result.
                        LayStaMan.RestoreLayerState(LstBox.Text, ObjectId.Null, 0, CType(1023, LayerStateMasks))
                        SupExtEditor.ActEdt().Regen()
                    End Using
                End Using
            Case "Layout List"
                Using Doc As Bricscad.ApplicationServices.DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument
                    ' Switching layouts changes the document from a modeless form, so it runs
                    ' inside the document lock.
                    Dim ThisLayoutManager As LayoutManager = LayoutManager.Current
                    ThisLayoutManager.CurrentLayout = LstBox.Text
                End Using
            Case "Named Views"
                Dim AcDB As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using TRCUR As Transaction = AcDB.TransactionManager.StartTransaction()
                    Using VTR As ViewTable = TRCUR.GetObject(AcDB.ViewTableId, OpenMode.ForRead)
                        ' The view table indexer looks the record up by the listed name.
                        Dim VTRNew As ViewTableRecord = TRCUR.GetObject(VTR(LstBox.Text), OpenMode.ForRead)
                        Using Application.DocumentManager.MdiActiveDocument.LockDocument()
                            Application.DocumentManager.MdiActiveDocument.Editor().SetCurrentView(VTRNew)
                        End Using
                    End Using
                End Using
            Case "UCS List"
                ' The identity matrix puts the current UCS back on the world axes.
                If LstBox.Text = "*World*" Then
                    Dim mat As Matrix3d = Matrix3d.Identity
                    Application.DocumentManager.MdiActiveDocument.Editor().CurrentUserCoordinateSystem = mat
                Else
                    Dim AcDB As Database = Application.DocumentManager.MdiActiveDocument.Database
                    Using TRCUR As Transaction = AcDB.TransactionManager.StartTransaction()
                        Using UTR As UcsTable = TRCUR.GetObject(AcDB.UcsTableId, OpenMode.ForRead)
                            Dim UTRNew As UcsTableRecord = TRCUR.GetObject(UTR(LstBox.Text), OpenMode.ForRead)
                            Dim M As Matrix3d
                            ' Builds the transform that carries the world origin and axes onto the
                            ' record's origin and axes, with Z taken as X cross Y so the system
                            ' stays right-handed. For example, a UCS at (10,0,0) with
                            ' world-aligned axes gives a pure translation of 10 along X.
                            M = Matrix3d.AlignCoordinateSystem( _
                                Point3d.Origin, _
                                Vector3d.XAxis, _
                                Vector3d.YAxis, _
                                Vector3d.ZAxis, _
                                UTRNew.Origin, _
                                UTRNew.XAxis, _
                                UTRNew.YAxis, _
                                UTRNew.XAxis.CrossProduct(UTRNew.YAxis))
                            Application.DocumentManager.MdiActiveDocument.Editor().CurrentUserCoordinateSystem = M
                        End Using
                    End Using
                End If
        End Select

    End Sub
    ''' <summary>
    ''' ItemCheck fires before the box changes, so e.NewValue is the state about to be shown, and
    ''' setting it back to e.CurrentValue cancels the change.
    ''' </summary>
    Private Sub ChkBox_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ChkBox.ItemCheck
        If Not FilAct Then
            Dim NewState As Boolean, LyrName As String

            ' CBool of a CheckState gives False for Unchecked and True for Checked or
            ' Indeterminate.
            NewState = CBool(e.NewValue)
            LyrName = ChkBox.Items(e.Index)
            Dim AcDb As Database = Application.DocumentManager.MdiActiveDocument.Database()
            Using Doc As Bricscad.ApplicationServices.DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument
                Using AcTrans As Transaction = AcDb.TransactionManager.StartTransaction()
                    Using AcLayTab As LayerTable = AcDb.LayerTableId.GetObject(OpenMode.ForRead)
                        Using LyTabRec As LayerTableRecord = AcTrans.GetObject(AcLayTab.Item(LyrName), OpenMode.ForWrite)
                            Select Case OptPop.Text
                                Case "Layer Freeze"
                                    If NewState = False Then
                                        ' The current layer is not frozen; restoring the old value
                                        ' keeps its box checked, so the list still matches the
                                        ' drawing. The commit and regen still run.
                                        If LyTabRec.ObjectId = AcDb.Clayer Then
                                            e.NewValue = e.CurrentValue
                                        Else
                                            LyTabRec.IsFrozen = True
                                        End If
                                    Else
                                        LyTabRec.IsFrozen = False
                                    End If
                                Case "Layer On/Off"
                                    ' Unchecking turns a layer off, with no check against the
                                    ' current layer.
                                    LyTabRec.IsOff = Not NewState
                            End Select

                        End Using
                    End Using
                    ' Commit runs after the record's Using block; the record was opened for write
                    ' through this transaction, which holds the change.
                    AcTrans.Commit()
                    ' Regen makes the change show in the drawing.
                    SupExtEditor.ActEdt().Regen()
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Refills from whichever document is MdiActiveDocument when the event fires.
    ''' </summary>
    Private Sub DocDestroyed(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
    End Sub

    Private Sub DocActivated(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
    End Sub

    ''' <summary>
    ''' Each new drawing gets a refill and the same per-document handlers that AddDocEvents gave the
    ''' drawings open at load time.
    ''' </summary>
    Private Sub DocCreated(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
        ' Per-document events are attached to the document that was created.
        AddHandler e.Document.CommandEnded, AddressOf AppCommandEnded
        AddHandler e.Document.LispWillStart, AddressOf LspStarted
        AddHandler e.Document.LispCancelled, AddressOf LspEnded
        AddHandler e.Document.LispEnded, AddressOf LspEnded
    End Sub
    Private Sub AddDocEvents()
        ' Every drawing already open gets the per-document events; later ones get them in DocCreated.
        For Each Dc As Document In Application.DocumentManager
            AddHandler Dc.CommandEnded, AddressOf AppCommandEnded
            AddHandler Dc.LispWillStart, AddressOf LspStarted
            AddHandler Dc.LispCancelled, AddressOf LspEnded
            AddHandler Dc.LispEnded, AddressOf LspEnded
        Next
    End Sub

    ''' <summary>
    ''' Handles both LispEnded and LispCancelled, so a cancelled routine also clears LspAct.
    ''' </summary>
    Private Sub LspEnded(ByVal sender As Object, ByVal e As System.EventArgs)
        LspAct = False
    End Sub
    Private Sub LspStarted(ByVal sender As Object, ByVal e As LispWillStartEventArgs)
        LspAct = True
    End Sub
    ''' <summary>
    ''' Refills only after the LAYER, LAYOUT, VIEW and U commands, compared by upper-cased global
    ''' name, and only when no LISP routine is running; other commands leave the list as it is.
    ''' </summary>
    Private Sub AppCommandEnded(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.CommandEventArgs)
        If LspAct = False Then
            If e.GlobalCommandName.ToUpper = "LAYER" Or e.GlobalCommandName.ToUpper = "LAYOUT" _
                Or e.GlobalCommandName.ToUpper = "VIEW" Or e.GlobalCommandName.ToUpper = "U" Then
                ListFill()
            End If
        End If
    End Sub

    ''' <summary>
    ''' "C" shows the checked list and "L" the plain list. The hidden control is undocked so the
    ''' shown one fills the area, and only the shown control is cleared. Any other argument changes
    ''' nothing.
    ''' </summary>
    Private Sub SetupMid(ByVal CtrOpt As String)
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

End Class
