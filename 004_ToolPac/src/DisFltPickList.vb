' A floating AutoCAD pick list that shows, for the mode chosen in OptPop, either the drawing's
' layers with check boxes or a plain list of layer states, layouts, named views or UCSs, and
' applies what the user checks or picks to the active document. ListFill rebuilds the list from
' the active document's database. It runs on load, on a mode change, when RefBtn is clicked, when
' a document is created, activated or about to close, when CLAYER or a USERS5 variable changes,
' and when a LAYER, LAYOUT, VIEW or U command ends outside LISP. Load subscribes the
' application-level events, and Disposed removes them along with the per-document handlers on
' every open document. LspAct blocks command-driven refreshes while LISP runs, and FilAct stops
' check changes made during a refill from being written back to the layers.
Imports System.Windows.Forms
Imports System.Windows.Forms.Control

Imports Microsoft.Win32

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Colors

Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class DisFltPickList
    ''' <summary>
    ''' True from LispWillStart until LispEnded or LispCancelled; while set, AppCommandEnded skips
    ''' its refresh, so commands issued by a running LISP routine do not rebuild the list each time.
    ''' </summary>
    Dim LspAct As Boolean = False
    ''' <summary>
    ''' Set only while ListFill builds the check list; ChkBox_ItemCheck does nothing while it is
    ''' True, so seeding each item's check state from its layer is not written back to that layer.
    ''' </summary>
    Dim FilAct As Boolean

    ''' <summary>
    ''' Hooks the same four handlers that DocCreated attaches to new documents onto the current
    ''' document; FloatingPickList_Disposed removes them again from every open document.
    ''' </summary>
    Private Sub AddDocEvents()
        ' Adds required events to the active document
        AddHandler Application.DocumentManager.MdiActiveDocument.CommandEnded, AddressOf AppCommandEnded
        AddHandler Application.DocumentManager.MdiActiveDocument.LispWillStart, AddressOf LspStarted
        AddHandler Application.DocumentManager.MdiActiveDocument.LispCancelled, AddressOf LspEnded
        AddHandler Application.DocumentManager.MdiActiveDocument.LispEnded, AddressOf LspEnded
    End Sub

    ''' <summary>
    ''' The name test is case-insensitive through ToUpper, and U covers undo, which can bring back
    ''' earlier layer, layout or view table contents.
    ''' </summary>
    Private Sub AppCommandEnded(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
        If Not LspAct Then
            If e.GlobalCommandName.ToUpper = "LAYER" Or e.GlobalCommandName.ToUpper = "LAYOUT" Or e.GlobalCommandName.ToUpper = "VIEW" Or e.GlobalCommandName.ToUpper = "U" Then
                ListFill()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes a check change straight to the layer of the same name: checked means thawed for Layer
    ''' Freeze and on for Layer On/Off. CBool maps Unchecked to False and Checked or Indeterminate
    ''' to True. The document is locked first because the change comes from a form event rather than
    ''' from a command.
    ''' </summary>
    Private Sub ChkBox_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles ChkBox.ItemCheck
        If Not FilAct Then
            Dim State As Boolean = CBool(e.NewValue)
            Dim Itm As String = ChkBox.Items(e.Index)

            Dim db As Database
            db = Application.DocumentManager.MdiActiveDocument.Database
            Using doc As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    Using lt As LayerTable = db.LayerTableId.GetObject(OpenMode.ForRead)
                        ' lt.Item throws if no layer has this name, for example when the layer was
                        ' purged after the last refill.
                        Using ltr As LayerTableRecord = tr.GetObject(lt.Item(Itm), OpenMode.ForWrite)
                            Select Case OptPop.Text
                                Case "Layer Freeze"
                                    ' Unchecking freezes and checking thaws; for example,
                                    ' unchecking layer WALLS sets IsFrozen, and checking it again
                                    ' clears it.
                                    If Not State Then
                                        If ltr.ObjectId = db.Clayer Then
                                            ' The current layer cannot be frozen, so the box keeps its state.
                                            e.NewValue = e.CurrentValue
                                        Else
                                            ltr.IsFrozen = True
                                        End If
                                    Else
                                        ltr.IsFrozen = False
                                    End If
                                Case "Layer On/Off"
                                    ' There is no current-layer test here, so the current layer
                                    ' can be switched off.
                                    ltr.IsOff = Not State
                            End Select

                        End Using
                    End Using
                    ' Without Commit, disposing the transaction would abort the layer change.
                    tr.Commit()
                End Using
                ' Regen makes the freeze or on/off change show in the drawing.
                ActEdt.Regen()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Every mode reads MdiActiveDocument, so the list must be rebuilt for the document that just
    ''' became current.
    ''' </summary>
    Private Sub DocActivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
    End Sub

    ''' <summary>
    ''' Runs before the document closes, rebuilding from whatever MdiActiveDocument is at that
    ''' moment.
    ''' </summary>
    Private Sub DocDestroyed(ByVal Sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
    End Sub

    ''' <summary>
    ''' CommandEnded and the LISP events are raised per document, so each new document needs its own
    ''' handlers.
    ''' </summary>
    Private Sub DocCreated(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        ListFill()
        ' The handlers are attached to the document just created, which may not be active yet.
        AddHandler e.Document.CommandEnded, AddressOf AppCommandEnded
        AddHandler e.Document.LispWillStart, AddressOf LspStarted
        AddHandler e.Document.LispCancelled, AddressOf LspEnded
        AddHandler e.Document.LispEnded, AddressOf LspEnded
    End Sub

    ''' <summary>
    ''' Without these removals, the disposed form would keep receiving application and document
    ''' events.
    ''' </summary>
    Private Sub FloatingPickList_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        RemoveHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        RemoveHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        RemoveHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        RemoveHandler Application.SystemVariableChanged, AddressOf SysVarChanged
        For Each d As Document In Application.DocumentManager
            RemoveHandler d.CommandEnded, AddressOf AppCommandEnded
            RemoveHandler d.LispWillStart, AddressOf LspStarted
            RemoveHandler d.LispCancelled, AddressOf LspEnded
            RemoveHandler d.LispEnded, AddressOf LspEnded
        Next
    End Sub

    ''' <summary>
    ''' Passes Layer Freeze as the default when reading the saved mode.
    ''' </summary>
    Private Sub FloatingPickList_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        AddHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        AddHandler Application.SystemVariableChanged, AddressOf SysVarChanged

        OptPop.Items.Add("Layer States")
        OptPop.Items.Add("Layer Freeze")
        OptPop.Items.Add("Layer On/Off")
        OptPop.Items.Add("Layout List")
        OptPop.Items.Add("Named Views")
        OptPop.Items.Add("UCS List")
        OptPop.Text = RegGetValue("ToolPac", "PickList", "Option", "Layer Freeze")

        ListFill()
    End Sub

    ''' <summary>
    ''' Handles both LispEnded and LispCancelled, so a cancelled routine also lets command refreshes
    ''' resume.
    ''' </summary>
    Private Sub LspEnded(ByVal sender As Object, ByVal e As EventArgs)
        LspAct = False
    End Sub

    Private Sub LspStarted(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.LispWillStartEventArgs)
        LspAct = True
    End Sub

    ''' <summary>
    ''' Applies the picked entry according to the mode; Layer Freeze and Layer On/Off use ChkBox
    ''' instead and fall to Case Else. The selected text is used as a name key, so it must match an
    ''' entry that ListFill loaded from the same document.
    ''' </summary>
    Private Sub LstBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LstBox.SelectedIndexChanged
        Dim MtDs As Matrix3d = Matrix3d.Identity

        Select Case OptPop.Text
            Case "Layer States"
                Using Lst = Application.DocumentManager.MdiActiveDocument.Database.LayerStateManager
                    Using doc As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument
                        ' Restores the layer state whose name is selected, not tied to any
                        ' viewport (ObjectId.Null); the regen after it makes the restored layers
                        ' show.
                        Lst.RestoreLayerState(lstbox.Text, ObjectId.Null, 0, CType(1023, LayerStateMasks))
                        ActEdt.Regen()
                    End Using
                End Using
            Case "Layout List"
                Using doc As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument
                    ' Switching layout by name goes through the current LayoutManager, and it
                    ' needs the document lock like any database change made from the form.
                    Dim lystmng As LayoutManager = LayoutManager.Current
                    lystmng.CurrentLayout = lstbox.Text
                End Using
            Case "Named Views"
                Dim NVTr As ViewTableRecord

                Dim Db As Database
                Db = Application.DocumentManager.MdiActiveDocument.Database
                Using Tr As Transaction = Db.TransactionManager.StartTransaction
                    Using Nv As ViewTable = Tr.GetObject(Db.ViewTableId, OpenMode.ForRead)
                        NVTr = Tr.GetObject(Nv.Item(lstbox.Text), OpenMode.ForRead)
                        Application.DocumentManager.MdiActiveDocument.Editor.SetCurrentView(nvtr)
                    End Using
                End Using
            Case "UCS List"
                ' *World* is the entry that ListFill appends last; it maps to the identity matrix,
                ' the WCS itself.
                If lstbox.Text = "*World*" Then
                    Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem = MtDs
                Else
                    Dim Db As Database
                    Db = Application.DocumentManager.MdiActiveDocument.Database
                    Using Tr As Transaction = Db.TransactionManager.StartTransaction
                        Using UcsTab As UcsTable = Tr.GetObject(Db.UcsTableId, OpenMode.ForRead)
                            Dim Ucstr As UcsTableRecord
                            Ucstr = Tr.GetObject(UcsTab.Item(lstbox.Text), OpenMode.ForRead)
                            Dim mtx As Matrix3d
                            ' Builds the matrix that carries the world axes onto the UCS: the
                            ' origin, X and Y come from the record, and Z is X cross Y. For
                            ' example, a UCS at origin (10,0,0) with world-aligned axes gives a
                            ' pure translation, so UCS point (0,0,0) lands at world (10,0,0).
                            mtx = Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis, Ucstr.Origin, Ucstr.XAxis, Ucstr.YAxis, Ucstr.XAxis.CrossProduct(Ucstr.YAxis))
                            Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem = mtx
                        End Using
                    End Using
                End If
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Clears and repopulates the visible control for the current mode; an unknown mode leaves both
    ''' lists untouched. Each branch first calls SetupMid so that the right control is shown.
    ''' </summary>
    Private Sub ListFill()
        Select Case OptPop.Text
            Case "Layer Freeze", "Layer On/Off"
                FilAct = True
                SetupMid("C")
                Dim Db As Database
                Db = Application.DocumentManager.MdiActiveDocument.Database
                Using Tr As Transaction = Db.TransactionManager.StartTransaction
                    Using Lt As LayerTable = Db.LayerTableId.GetObject(OpenMode.ForRead)
                        Dim LtId As ObjectId
                        Dim Ltr As LayerTableRecord
                        For Each LtId In Lt
                            Ltr = CType(Tr.GetObject(LtId, OpenMode.ForRead), LayerTableRecord)
                            If OptPop.Text = "Layer Freeze" Then
                                ' Items start checked when the layer is visible, matching the
                                ' meaning ChkBox_ItemCheck gives to a check.
                                ChkBox.Items.Add(Ltr.Name, Not Ltr.IsFrozen)
                            Else
                                ChkBox.Items.Add(Ltr.Name, Not Ltr.IsOff)
                            End If
                        Next
                    End Using
                End Using
                FilAct = False
            Case "Layer States"
                SetupMid("L")
                Dim Db As Database
                Db = Application.DocumentManager.MdiActiveDocument.Database
                Using Tr As Transaction = Db.TransactionManager.StartTransaction
                    Try
                        ' False asks for the dictionary without creating it; if the lookup throws,
                        ' the empty Catch swallows the error and the list stays empty.
                        Using Lst_dict As DBDictionary = Tr.GetObject(Db.LayerStateManager.LayerStatesDictionaryId(False), OpenMode.ForRead)
                            If Lst_dict.Count > 0 Then
                                For Each entry As DBDictionaryEntry In Lst_dict
                                    lstbox.Items.Add(entry.Key.ToString)
                                Next
                            End If
                        End Using
                    Catch ex As System.Exception
                    End Try
                End Using
            Case "Layout List"
                SetupMid("L")
                Dim Db As Database
                Db = Application.DocumentManager.MdiActiveDocument.Database
                Using Tr As Transaction = Db.TransactionManager.StartTransaction
                    Using BT As BlockTable = Db.BlockTableId.GetObject(OpenMode.ForRead)
                        Dim BTEnum As ObjectId
                        For Each BTEnum In BT
                            Dim BTR As BlockTableRecord
                            BTR = Tr.GetObject(BTEnum, OpenMode.ForRead)
                            ' Only blocks that own a layout are listed, under the layout's name
                            ' rather than the block's.
                            If BTR.IsLayout Then
                                Dim ltr As Autodesk.AutoCAD.DatabaseServices.Layout
                                ltr = Tr.GetObject(BTR.LayoutId, OpenMode.ForRead)
                                lstbox.Items.Add(ltr.LayoutName)
                            End If
                        Next
                    End Using
                End Using
            Case "Named Views"
                SetupMid("L")
                Dim NVTab As ViewTable
                Dim NVTr As ViewTableRecord

                Dim Db As Database
                Db = Application.DocumentManager.MdiActiveDocument.Database
                Using Tr As Transaction = Db.TransactionManager.StartTransaction
                    NVTab = Db.ViewTableId.GetObject(OpenMode.ForRead)

                    Dim NVEnum As ObjectId
                    For Each NVEnum In NvTab
                        NVTr = Tr.GetObject(NvEnum, OpenMode.ForRead)
                        lstbox.Items.Add(NVtr.Name)
                    Next
                End Using
            Case "UCS List"
                SetupMid("L")
                Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using Tr As Transaction = Db.TransactionManager.StartTransaction
                    Dim UcsTab As UcsTable = Db.UcsTableId.GetObject(OpenMode.ForRead)
                    Dim UcsEnum As ObjectId
                    For Each UcsEnum In UcsTab
                        Dim UcsTr As UcsTableRecord
                        UcsTr = Tr.GetObject(UcsEnum, OpenMode.ForRead)
                        lstbox.Items.Add(UcsTr.Name)
                    Next
                End Using
                ' Added after the table entries so the world system can always be picked;
                ' LstBox_SelectedIndexChanged handles this name separately.
                lstbox.Items.Add("*World*")
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds first, then saves the mode under the same ToolPac, PickList and Option names that
    ''' Load reads back.
    ''' </summary>
    Private Sub OptPop_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OptPop.SelectedIndexChanged
        ListFill()
        RegPutValue("ToolPac", "PickList", "Option", OptPop.Text)
    End Sub

    Private Sub RefBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RefBtn.Click
        ListFill()
    End Sub

    ''' <summary>
    ''' C shows ChkBox filling the form and L shows lstbox; only the control being shown is cleared,
    ''' and any other value changes nothing.
    ''' </summary>
    Private Sub SetupMid(ByVal CtrOpt As String)
        Select Case CtrOpt
            Case "C"
                lstbox.Visible = False
                lstbox.Dock = DockStyle.None
                ChkBox.Visible = True
                ChkBox.Dock = DockStyle.Fill
                ChkBox.Items.Clear()
            Case "L"
                ChkBox.Visible = False
                ChkBox.Dock = DockStyle.None
                lstbox.Visible = True
                lstbox.Dock = DockStyle.Fill
                lstbox.Items.Clear()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Refills on a CLAYER change and on any variable whose name contains USERS5; all other changes
    ''' return without work.
    ''' </summary>
    Private Sub SysVarChanged(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.SystemVariableChangedEventArgs)
        Select Case e.Name.ToUpper
            Case "CLAYER"
                ListFill()
            Case Else
                ' InStr returns the 1-based position of USERS5 in the name, or 0 when it is
                ' absent, and a nonzero result counts as True; for example, USERS5 itself gives 1.
                If InStr(e.Name.ToUpper, "USERS5") Then
                    ListFill()
                Else
                    Exit Sub
                End If
        End Select
    End Sub

End Class
