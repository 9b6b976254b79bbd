Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.IO

Imports Microsoft.Win32
Imports System.Drawing

Public Class AppStartup
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

    ''' <summary>
    ''' Document collection whose Created, Activated and ToBeDestroyed events are wired in
    ''' Initialize; it is only assigned when at least one reactor feature, DwgLsp or LodVar is
    ''' enabled, and DocBeginSave walks it to find the document being saved.
    ''' </summary>
    Dim DocCol As Autodesk.AutoCAD.ApplicationServices.DocumentCollection
    ''' <summary>
    ''' True while a LISP expression runs in a document; the command handlers check it so that
    ''' commands issued from LISP skip layer switching, sinking, save counting and layer restoring
    ''' on command end.
    ''' </summary>
    Dim LspAct As Boolean = False
    ''' <summary>
    ''' Auto-sink switches: AutSnk enables the feature, and AutSol, AutImg and AutHat choose whether
    ''' 2D solids, raster images and hatches are sent to the back of the draw order.
    ''' </summary>
    Dim AutSnk As Boolean = False, AutSol As Boolean = False, AutImg As Boolean = False, AutHat As Boolean = False
    ''' <summary>
    ''' Handles of objects appended during the current command that qualify for sinking; cleared at
    ''' every command start and consumed at command end.
    ''' </summary>
    Dim SnkCol As New List(Of Long)

    ''' <summary>
    ''' BlkDuo triggers a data-block refresh when a document is created; BlkDus pushes block data
    ''' back to its source at the start of each save.
    ''' </summary>
    Dim BlkDuo As Boolean = False, BlkDus As Boolean = False
    ''' <summary>
    ''' Command-layer state: CmdDic maps a command-name Like pattern to a layer name, CmdOid
    ''' remembers the layer that was current before the switch, and CmdAct marks that a switch is
    ''' pending and must be undone when the command ends, is cancelled or fails.
    ''' </summary>
    Dim CmdAct As Boolean = False, CmdOid As ObjectId = ObjectId.Null, CmdDic As New Dictionary(Of String, String)
    Dim LnkDoc As Boolean = False

    ''' <summary>
    ''' Layout layer-state switches: LyoEnd saves a layer state for the layout being left, LyoBeg
    ''' restores one for the layout entered, and LyoOld holds the name of the layout that was
    ''' current before the switch.
    ''' </summary>
    Dim LayOut As Boolean = False, LyoBeg As Boolean = False, LyoEnd As Boolean = False, LyoOld As String = ""
    ''' <summary>
    ''' LogLst records the fingerprint GUIDs of drawings that already received a save-log custom
    ''' property in this session; LogKey maps each such GUID to the property name so later saves
    ''' update the same entry.
    ''' </summary>
    Dim LogMod As Boolean = False, LogLst As New List(Of String)
    Dim LogKey As New Dictionary(Of String, String)
    ''' <summary>
    ''' Save-by-count state: SavCol maps a drawing's fingerprint GUID to the number of commands
    ''' ended since its last automatic save, and SavCnt is the threshold, 50 unless the setting
    ''' overrides it.
    ''' </summary>
    Dim SavDwg As Boolean = False, SavCnt As Integer = 50, SavCol As New Dictionary(Of String, Long), SavPur As Boolean = False
    Dim LodVar As Boolean = False


    Dim DwgLsp As Boolean = False

    Dim UpdMtx As Boolean = False, ZomExt As Boolean = False


    ''' <summary>
    ''' Runs once when AutoCAD loads the assembly: it registers the add-in for autoloading, makes
    ''' sure its menu is loaded, reads each reactor switch from the ToolPac settings, and attaches
    ''' document and database events only if something needs them.
    ''' </summary>
    Public Sub Initialize() Implements IExtensionApplication.Initialize


        Dim ActPth As String = My.Application.Info.DirectoryPath
        Dim DlkNam As String = My.Application.Info.Description
        Dim CurDlk As String = My.Application.Info.DirectoryPath & "\", DllPth As String = CurDlk & My.Application.Info.AssemblyName & ".dll"

        ' Adds the assembly folder to the support file search path so files kept beside the DLL
        ' can be found; failure is only reported, and loading continues.
        If SupportPathAdd(ActEdt(), My.Application.Info.DirectoryPath) = False Then
            SupExtEditor.EchoString(ActEdt(), "DS>Unable to add ToolPac to the Support File Search Path !!!", True)
        End If

        ' The autoload key sits under the running product's registry key in the Applications
        ' branch, so each AutoCAD product or release gets its own entry.
        Dim RegPth As String = SupExtEditor.ProductKeyFull(ActEdt()) & "\Applications\" & "ToolPac"
        ' Registry value names are case-insensitive, so reading "Description" finds the
        ' "DESCRIPTION" value written below; when the value or key is absent the add-in has never
        ' been registered for this product.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & RegPth, "Description", Nothing) = Nothing Then
            Dim RegSet As Microsoft.Win32.RegistryKey = Nothing
            RegSet = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegPth)
            RegSet.SetValue("DESCRIPTION", DlkNam, Microsoft.Win32.RegistryValueKind.String)
            RegSet.SetValue("LOADER", DllPth, Microsoft.Win32.RegistryValueKind.String)
            ' LOADCTRLS 2 asks AutoCAD to load the application at startup, and MANAGED 1 marks the
            ' LOADER as a .NET assembly rather than an ObjectARX module.
            RegSet.SetValue("LOADCTRLS", 2, Microsoft.Win32.RegistryValueKind.DWord)
            RegSet.SetValue("MANAGED", 1, Microsoft.Win32.RegistryValueKind.DWord)
            RegSet.Close()

            Dim RegMsg As String = vbCr + "*** ToolPac Registered for Autoloading ***" + vbCrLf

            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(RegMsg)
        Else
            Dim RegSet As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegPth, True)

            ' Already registered: only LOADER is compared, case-insensitively, so moving the DLL
            ' to another folder rewrites the path while the other values stay as they were.
            If RegSet.GetValue("LOADER").ToString.ToUpper <> DllPth.ToUpper Then
                RegSet.SetValue("LOADER", DllPth, Microsoft.Win32.RegistryValueKind.String)

                Dim RegMsg As String = vbCr + "*** ToolPac Autoloading Registration Updated ***" + vbCrLf

                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(RegMsg)
            End If
            RegSet.Close()
        End If


        Dim AppNam As String = My.Application.Info.ProductName

        Dim MnuExt As Boolean = False

        ' A menu group named ToolPac (case-insensitive) counts as already loaded, which stops the
        ' CUIX from being loaded a second time on every startup.
        For Each Menu In Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.MenuGroups

            If Menu.Name.ToUpper = "ToolPac".ToUpper Then
                MnuExt = True
                Exit For
            End If
        Next

        If MnuExt = False Then
            ' The CUIX is expected in the DLL folder and named after the assembly's product name.
            Autodesk.AutoCAD.ApplicationServices.Application.MenuGroups.Load(CurDlk & AppNam & ".cuix")
        End If

        ' RegCnt counts the enabled reactor features; any nonzero value, or DwgLsp or LodVar being
        ' set, causes the document events to be attached further down.
        Dim RegCnt As Integer = 0
        AutSnk = RegGetValue("ToolPac", "AppGenSet", "ReaAutSnk", False)

        If AutSnk = True Then

            ' The three object-type switches are only read when auto-sink itself is on; otherwise
            ' they keep their False defaults, and ObjAppended ignores them anyway.
            AutSol = RegGetValue("ToolPac", "AppGenSet", "ReaAutSol", "0")
            AutImg = RegGetValue("ToolPac", "AppGenSet", "ReaAutImg", "0")
            AutHat = RegGetValue("ToolPac", "AppGenSet", "ReaAutHat", "0")

            SupExtEditor.EchoString(ActEdt(), "DS> Auto Sink Reactors Initializing", True)
            RegCnt += 1

        End If

        BlkDuo = RegGetValue("ToolPac", "AppGenSet", "ReaBlkDuo", False)
        BlkDus = RegGetValue("ToolPac", "AppGenSet", "ReaBlkDus", False)

        If BlkDuo = True Or BlkDus = True Then
            SupExtEditor.EchoString(ActEdt(), "DS> DataBlocks Reactors Initializing", True)
            RegCnt += 1
        End If

        ' AppSupport.CmdLay is shared with other code, so the command-layer switch is stored there
        ' rather than in a field of this class.
        AppSupport.CmdLay = RegGetValue("ToolPac", "AppGenSet", "ReaCmdLay", False)

        If AppSupport.CmdLay = True Then


            SupExtEditor.EchoString(ActEdt(), "DS> Command Layers Reactors Initializing", True)

            ' Each line of CmdLayer.dat is "pattern¦layer", split on the broken-bar character
            ' (U+00A6); for example "*LINE¦Lines" maps every command whose global name matches
            ' *LINE to the layer Lines.
            Dim CmdPth As String = My.Application.Info.DirectoryPath & "\Data\" & "CmdLayer.dat"

            If IO.File.Exists(CmdPth) = True Then
                ' Encoding.Default reads the file in the system's ANSI code page, so the broken
                ' bar and any accented layer names must be saved in that encoding.
                Using CmdDat As New StreamReader(CmdPth, System.Text.Encoding.Default)

                    While CmdDat.Peek >= 0
                        Dim DatLin As String = CmdDat.ReadLine

                        Dim CmdLay As String() = DatLin.Split(ChrW(166))

                        ' Lines without a separator are skipped, and only the first line for a
                        ' given pattern is kept; later duplicates are ignored.
                        If CmdLay.Length > 1 AndAlso CmdDic.ContainsKey(CmdLay(0)) = False Then
                            CmdDic.Add(CmdLay(0), CmdLay(1))
                        End If
                    End While

                    CmdDat.Close()
                End Using

                ' The command-layer feature only counts toward RegCnt when the data file exists,
                ' although CmdLay stays True either way.
                RegCnt += 1
            End If
        End If

        LayOut = RegGetValue("ToolPac", "AppGenSet", "ReaLayOut", False)

        If LayOut = True Then
            LyoBeg = RegGetValue("ToolPac", "AppGenSet", "ReaLayBeg", False)
            LyoEnd = RegGetValue("ToolPac", "AppGenSet", "ReaLayEnd", False)
            SupExtEditor.EchoString(ActEdt(), "DS> Layout Switch Reactors Initializing", True)
            ' LayoutSwitched is attached once, to the layout manager that is current at load time,
            ' rather than per document.
            AddHandler LayoutManager.Current.LayoutSwitched, AddressOf LyoSwitched

            RegCnt += 1
        End If

        LogMod = RegGetValue("ToolPac", "AppGenSet", "ReaLogMod", False)

        If LogMod = True Then
            SupExtEditor.EchoString(ActEdt(), "DS> Log Modifications Reactors Initializing", True)
            RegCnt += 1
        End If

        SavDwg = RegGetValue("ToolPac", "AppGenSet", "ReaSavDwg", False)
        If SavDwg = True Then
            ' Reads the command count that triggers an automatic save; a value of 0 or less turns
            ' the save off, since AppCommandEnded requires SavCnt > 0.
            SavCnt = RegGetValue("ToolPac", "AppGenSet", "ReaSavCnt", 50)
            SupExtEditor.EchoString(ActEdt(), "DS> Command Count Reactors Initializing", True)
            RegCnt += 1
        End If

        SavPur = RegGetValue("ToolPac", "AppGenSet", "ReaSavPur", False)
        If SavPur = True Then
            SupExtEditor.EchoString(ActEdt(), "DS> Save Purge Reactors Initializing", True)
            RegCnt += 1
        End If


        UpdMtx = RegGetValue("ToolPac", "AppGenSet", "ReaUpdMtx", False)

        If UpdMtx = True Then
            SupExtEditor.EchoString(ActEdt(), "DS> Mtext Update Reactors Initializing", True)
            RegCnt += 1
        End If

        ZomExt = RegGetValue("ToolPac", "AppGenSet", "ReaZomExt", False)

        If ZomExt = True Then
            SupExtEditor.EchoString(ActEdt(), "DS> Zoom Extents Reactors Initializing", True)
            RegCnt += 1
        End If


        LnkDoc = RegGetValue("ToolPac", "AppGenSet", "LnkUpd", False)

        If LnkDoc = True Then

            SupExtEditor.EchoString(ActEdt(), "DS> Link Document Reactors Initializing", True)


            RegCnt += 1
        End If

        ' The hover tooltip has its own settings section; HovNes decides whether, without Ctrl
        ' held, the innermost or the outermost object in a nested pick is described.
        If RegGetValue("ToolPac", "Hover", "HovIni", False) = True Then

            AppSupport.HovNes = RegGetValue("ToolPac", "Hover", "UseNes", True)
            SupExtEditor.EchoString(ActEdt(), "DS> Inquiry Hover Reactors Initializing", True)

            AppSupport.HovEna = True
            RegCnt += 1
        End If

        DwgLsp = RegGetValue("ToolPac", "AppGenSet", "DwgLsp", False)

        LodVar = RegGetValue("ToolPac", "AppGenSet", "LodVar", False)

        If RegCnt > 0 Or DwgLsp Or LodVar Then
            ' Documents opened later are handled through DocumentCreated; those already open are
            ' wired up in the loop below.
            DocCol = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

            AddHandler DocCol.DocumentToBeDestroyed, AddressOf DocDestroyed
            AddHandler DocCol.DocumentActivated, AddressOf DocActivated
            AddHandler DocCol.DocumentCreated, AddressOf DocCreated
            For Each PrcDoc As Autodesk.AutoCAD.ApplicationServices.Document In DocCol
                DocAddEvents(PrcDoc)
                ' Each open drawing starts with a command count of zero, keyed by its fingerprint
                ' GUID.
                If SavDwg = True Then SavCol(PrcDoc.Database.FingerprintGuid) = 0
            Next

            ' Called directly with no arguments to seed LyoOld from CTAB, so the first layout
            ' switch knows which layout is being left.
            DocActivated(Nothing, Nothing)
        End If


        ' Final load banner with the assembly's major.minor version, the bitness and the product
        ' name reported by SupExtEditor.
        EchoString(ActEdt(), "DS> AlreMex ToolPac " + My.Application.Info.Version.Major.ToString + "." + My.Application.Info.Version.Minor.ToString + " (" + SupExtEditor.BitDepth(ActEdt()).ToString + "bit) for " + SupExtEditor.ProductName(ActEdt()) + " Loaded.", True)

    End Sub

    ''' <summary>
    ''' Fired before each command in any wired document: it resets the sink list and, for commands
    ''' matching a command-layer pattern, makes the mapped layer current for the length of the
    ''' command.
    ''' </summary>
    Private Sub AppCommandStarted(ByVal sender As Object, ByVal e As CommandEventArgs)

        ' Clearing here limits sinking to objects appended by the command about to run; this
        ' happens even while LISP is active.
        SnkCol.Clear()


        ' REGENALL, which LyoSwitched can issue itself, only clears the transient graphics drawn
        ' by SupExtEditor and skips the layer logic.
        If e.GlobalCommandName.ToUpper = "REGENALL" Then
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            Exit Sub
        End If


        If LspAct = False Then
            If AppSupport.CmdLay = True Then

                Dim SetLay As String = ""

                ' Patterns are tested with VB's Like operator in dictionary insertion order, so
                ' the first matching line of CmdLayer.dat wins; for example, with "*LINE" listed
                ' before "PLINE", the command PLINE gets the layer mapped to *LINE.
                For Each CmdReg As KeyValuePair(Of String, String) In CmdDic
                    If e.GlobalCommandName Like CmdReg.Key Then
                        SetLay = CmdReg.Value
                        Exit For
                    End If
                Next

                If String.IsNullOrEmpty(SetLay) = False Then

                    Dim ActDbs As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                    Dim ActTrs As Transaction = ActDbs.TransactionManager.StartTransaction()

                    Using (ActTrs)

                        ' The current layer is saved before it changes so that the end, cancel and
                        ' failure handlers can put it back.
                        CmdOid = ActDbs.Clayer

                        ' LayerCheckOidX supplies the ObjectId of the named layer, which becomes
                        ' current inside the same transaction.
                        ActDbs.Clayer = LayerCheckOidX(ActDbs, ActTrs, SetLay)


                        ActTrs.Commit()

                    End Using

                    ' Marks that a restore is owed; without it the end handlers would reset CLAYER
                    ' after every command.
                    CmdAct = True
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs after each command completes outside LISP: it sends the qualifying objects appended
    ''' during the command to the back, counts commands toward an automatic save, and restores the
    ''' layer changed by the command-layer feature.
    ''' </summary>
    Private Sub AppCommandEnded(ByVal sender As Object, ByVal e As CommandEventArgs)
        If LspAct = False Then

            If AutSnk = True AndAlso SnkCol.Count > 0 Then

                Dim ActDbs As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

                Using AppTrs As Transaction = ActDbs.TransactionManager.StartTransaction()

                    ' The draw order table belongs to the current space, so sunk objects are
                    ' reordered only within the space that was active when the command ended.
                    Using CurSpace As BlockTableRecord = CType(AppTrs.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                        Using DrwOrd As DrawOrderTable = CType(AppTrs.GetObject(CurSpace.DrawOrderTableId, OpenMode.ForWrite), DrawOrderTable)

                            Dim ObjCol As New ObjectIdCollection

                            For Each HndAdd As Long In SnkCol
                                ' Handles are turned back into ObjectIds without creating new ones
                                ' (createIfMissing False); each handle was recorded by ObjAppended
                                ' for this database.
                                ObjCol.Add(ActDbs.GetObjectId(False, New Handle(HndAdd), 0))
                            Next

                            DrwOrd.MoveToBottom(ObjCol)

                        End Using
                    End Using

                    AppTrs.Commit()
                    ' A regen is needed so the new draw order shows on screen straight away.
                    ActEdt().Regen()

                End Using
            End If


#Disable Warning BC42016 ' Conversion from 'Integer' to 'Long' is implicit.
            ' The counter starts at 0 and goes up by one after each command end, and a save
            ' happens when the check sees a count of at least SavCnt; with SavCnt = 50 the 51st
            ' command end sees 50, saves, sets -1, and the increment below brings it back to 0.
            If SavDwg = True AndAlso SavCnt > 0 AndAlso SavCol.Count > 0 Then
                Dim DwgGui As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
                If SavCol.ContainsKey(DwgGui) = True Then
                    Dim SavAct As Long = SavCol(DwgGui)
                    If SavAct >= SavCnt Then
                        ' Only drawings that already have a file name are saved automatically,
                        ' under their current name; an untitled drawing shows a warning on every
                        ' command end once its count has reached the limit, because the count
                        ' keeps rising.
                        If Titled(ActEdt()) = True Then
                            SupExtEditor.Save(ActEdt(), Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Name)
                            SupExtEditor.EchoString(ActEdt(), "DS> Command Count Reached, Drawing Saved !!!", True)
                            SavCol(DwgGui) = -1
                        Else
                            MsgBox("Current drawing is unnamed,  " + vbCrLf + "save file or disable save by" + vbCrLf + "count in ToolPac config.", MsgBoxStyle.Exclamation, "ToolPac Save Command Count")
                        End If
                    End If

                    SavCol(DwgGui) += 1
                End If

            End If
#Enable Warning BC42016 ' Conversion from 'Integer' to 'Long' is implicit.

            ' The layer change is undone only when this class made it, as flagged by CmdAct, and
            ' the flag is cleared so that the next command starts fresh.
            If AppSupport.CmdLay = True AndAlso CmdAct = True Then
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.Clayer = CmdOid
                CmdAct = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Attached to both CommandCancelled and CommandFailed, so a command that does not finish
    ''' normally still gets its original layer back; unlike AppCommandEnded this ignores LspAct.
    ''' </summary>
    Private Sub AppCommandCancelled(ByVal sender As Object, ByVal e As CommandEventArgs)
        If AppSupport.CmdLay = True AndAlso CmdAct = True Then
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.Clayer = CmdOid
            CmdAct = False
        End If
    End Sub
    ''' <summary>
    ''' LispEnded and LispWillStart toggle LspAct, which gates the work in the command handlers.
    ''' </summary>
    Private Sub AppLspEnded(ByVal sender As Object, ByVal e As System.EventArgs)
        LspAct = False
    End Sub

    Private Sub AppLspStarted(ByVal sender As Object, ByVal e As LispWillStartEventArgs)
        LspAct = True
    End Sub
    ''' <summary>
    ''' Attaches every per-document and per-database handler this class uses to one document;
    ''' Initialize calls it for each open document and DocCreated calls it for each new one.
    ''' </summary>
    Private Sub DocAddEvents(ByVal PrcDoc As Autodesk.AutoCAD.ApplicationServices.Document)

        AddHandler PrcDoc.CommandWillStart, AddressOf AppCommandStarted
        AddHandler PrcDoc.CommandEnded, AddressOf AppCommandEnded
        AddHandler PrcDoc.CommandCancelled, AddressOf AppCommandCancelled
        AddHandler PrcDoc.CommandFailed, AddressOf AppCommandCancelled
        AddHandler PrcDoc.LispWillStart, AddressOf AppLspStarted
        AddHandler PrcDoc.LispEnded, AddressOf AppLspEnded

        ' BeginSave and ObjectAppended are raised by the drawing database rather than the
        ' document, so they are attached to PrcDoc.Database.
        AddHandler PrcDoc.Database.BeginSave, AddressOf DocBeginSave

        AddHandler PrcDoc.Database.ObjectAppended, AddressOf ObjAppended
        ' PointMonitor fires on every cursor move in this document's editor, which drives the
        ' hover tooltip.
        AddHandler PrcDoc.Editor.PointMonitor, AddressOf HovCallBack

        Using ActTrs As Transaction = ActDbs().TransactionManager.StartTransaction()

            ' Seeds CmdOid with the current layer of the active document inside a short
            ' transaction, before any command-layer switch has occurred.
            CmdOid = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.Clayer


            ActTrs.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Records the active layout's name from CTAB when layout switching is on, so LyoSwitched can
    ''' save a layer state under the layout being left.
    ''' </summary>
    Private Sub DocActivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)


        If LayOut = True Then

            LyoOld = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CTAB"))
        End If


    End Sub

    ''' <summary>
    ''' Raised by a drawing database when a save begins; it can push block data back to its source,
    ''' stamp a save-log custom property, and purge the active drawing.
    ''' </summary>
    Private Sub DocBeginSave(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.DatabaseIOEventArgs)
        If BlkDus = True Then
            BlkDataLinkSup.UpdateDataSource()
        End If


        If LogMod = True Then

            ' BeginSave does not carry the document, so the document is found by matching its Name
            ' against the file being saved, case-insensitively; if no document matches, nothing is
            ' logged.
            For Each AppDoc As Autodesk.AutoCAD.ApplicationServices.Document In DocCol

                If AppDoc.Name.ToUpper = e.FileName.ToUpper Then

                    Dim RegLog As String = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LOGINNAME"))
                    Dim RegDat As String = Format(Now, "Short Date") + " " + Format(Now, "Short Time")

                    Dim ActDbs As Autodesk.AutoCAD.DatabaseServices.Database = AppDoc.Database
                    Dim ActTrs As Transaction = ActDbs.TransactionManager.StartTransaction()

                    Using (ActTrs)

                        Dim DwgGui As String = ActDbs.FingerprintGuid


                        Dim DwgDSI As DatabaseSummaryInfoBuilder = New DatabaseSummaryInfoBuilder(ActDbs.SummaryInfo)

                        ' The first save of a drawing in this session adds a property named after
                        ' the login name and a DateTimeKey stamp; later saves overwrite only that
                        ' property's value with the current short date and time.
                        If LogLst.Contains(DwgGui) = False Then
                            Dim LogNam As String = RegLog & " (" & DateTimeKey(Nothing) & ")"
                            DwgDSI.CustomPropertyTable.Add(LogNam, RegDat)
                            LogLst.Add(DwgGui)
                            LogKey(DwgGui) = LogNam
                        Else
                            Dim DwgEnd As String = LogKey(DwgGui)

                            DwgDSI.CustomPropertyTable(DwgEnd) = RegDat
                        End If


                        ' SummaryInfo is replaced with a rebuilt copy, so the change made through
                        ' the builder only takes effect here.
                        ActDbs.SummaryInfo = DwgDSI.ToDatabaseSummaryInfo
                        ActTrs.Commit()
                    End Using

                    Exit For
                End If

            Next
        End If

        ' Purging only runs when the database being saved belongs to the active document; PurgeAll
        ' is run three times so that items freed by one pass can be caught by the next.
        If SavPur = True AndAlso sender Is ActEdt().Document.Database Then
            For PurCnt As Short = 1 To 3
                PurgeAll(ActEdt())
            Next
        End If

    End Sub


    ''' <summary>
    ''' Runs for each newly created or opened document: it wires its events, then applies every
    ''' enabled on-open action, in order, to the now active editor.
    ''' </summary>
    Private Sub DocCreated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        If e.Document IsNot Nothing Then
            DocAddEvents(e.Document)

            If BlkDuo = True Then
                BlkDataLinkSup.UpdateAllBlocks()
            End If

            If UpdMtx = True Then
                ExtUpdAll()
            End If

            If SavDwg = True Then

                ' Resets the command count for this drawing, whether its GUID is new or was kept
                ' from a drawing opened earlier.
                If SavCol.ContainsKey(e.Document.Database.FingerprintGuid) = False Then
                    SavCol.Add(e.Document.Database.FingerprintGuid, 0)
                Else
                    SavCol(e.Document.Database.FingerprintGuid) = 0
                End If

            End If

            If ZomExt = True Then
                SupExtEditor.ZoomExtents(ActEdt())
            End If


            If LnkDoc = True Then
                LinkSupport.UpdateLinked(LinkSupport.ObtainCollection(False), True)
            End If

            If LodVar = True Then
                ' toolpac.vsf lists system variables as "NAME¦VALUE" lines, using the same
                ' broken-bar separator as CmdLayer.dat.
                Dim VsfPth As String = My.Application.Info.DirectoryPath & "\Data\" & "toolpac.vsf"
                If IO.File.Exists(VsfPth) = True Then

                    Using VsfDat As New StreamReader(VsfPth, System.Text.Encoding.Default)

                        While VsfDat.Peek >= 0
                            Dim DatLin As String = VsfDat.ReadLine

                            Dim VsfVar As String() = DatLin.Split(ChrW(166))

                            If VsfVar.Length > 1 Then
                                Dim VsfCur As Object = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable(VsfVar(0))
                                ' The text value is converted to the type of the variable's
                                ' current value, so if the variable currently holds a Short, the
                                ' text "35" is set as the Short 35; a name the application does
                                ' not know, or text that cannot be converted, throws here.
                                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable(VsfVar(0), System.Convert.ChangeType(VsfVar(1), VsfCur.GetType()))
                            End If

                        End While

                        VsfDat.Close()
                    End Using

                End If
            End If


            If DwgLsp = True Then
                ' Loads a LISP file with the drawing's own path and name, so Plan.dwg leads to
                ' Plan.lsp in the same folder.
                Dim DwgLsp As String = Path.ChangeExtension(SupExtEditor.FullName(ActEdt()), ".lsp")
                SupExtEditor.LoadLisp(DwgLsp)


            End If

        End If


    End Sub


    ''' <summary>
    ''' Forgets the drawing's GUID in LogLst when its document closes, so reopening it in the same
    ''' session creates a new, separately stamped log property.
    ''' </summary>
    Private Sub DocDestroyed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)

        If LogMod = True Then
            If LogLst.Contains(e.Document.Database.FingerprintGuid) = True Then
                LogLst.Remove(e.Document.Database.FingerprintGuid)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Point-monitor handler that fills the cursor tooltip from a per-type template held in
    ''' AppSupport, replacing &lt;Tag&gt; placeholders with properties of the hovered entity; any
    ''' error is echoed with its stack trace instead of being thrown to AutoCAD.
    ''' </summary>
    Private Sub HovCallBack(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.EditorInput.PointMonitorEventArgs)
        If AppSupport.HovEna = True Then

            Try

                ' Only the first picked path is used; for a pick inside a block, its id array runs
                ' from the outermost reference down to the nested entity.
                Dim PicEnt As FullSubentityPath() = e.Context.GetPickedEntities()

                If PicEnt.Length > 0 Then
                    Dim HovPth = PicEnt(0)

                    Dim ActTrs As Transaction = ActEdt.Document.TransactionManager.StartTransaction

                    Using (ActTrs)

                        Dim SnlMin As Integer = 0
                        Dim SnlMax As Integer = HovPth.GetObjectIds().Length - 1

                        Dim SnlNow As Integer = 0

                        ' The equality holds only when Ctrl is the sole modifier pressed; holding
                        ' Ctrl swaps the choice, so with HovNes True the first id is used instead
                        ' of the last, and with HovNes False the last instead of the first.
                        If System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Control Then
                            SnlNow = CInt(IIf(AppSupport.HovNes = True, SnlMin, SnlMax))
                        Else
                            SnlNow = CInt(IIf(AppSupport.HovNes = True, SnlMax, SnlMin))
                        End If

                        Dim AppNow As ObjectId = HovPth.GetObjectIds()(SnlNow)

                        ' Opened read-only, excluding erased objects but allowing objects on
                        ' locked layers, since hovered entities are often on locked layers.
                        Dim HovEnt As Entity = CType(ActTrs.GetObject(AppNow, OpenMode.ForRead, False, True), Entity)
                        Dim HovTxt As String = ""

                        ' Templates are chosen by the exact runtime type name, so a type not
                        ' listed, or a subclass with another name, gets an empty template and no
                        ' tooltip.
                        Select Case HovEnt.GetType().Name
                            Case "Arc"
                                HovTxt = AppSupport.HovArc
                            Case "BlockReference"
                                HovTxt = AppSupport.HovIns
                            Case "Circle"
                                HovTxt = AppSupport.HovCir
                            Case "Face"
                                HovTxt = AppSupport.HovFac
                            Case "Line"
                                HovTxt = AppSupport.HovLin
                            Case "Mline"
                                HovTxt = AppSupport.HovMln
                            Case "MText"
                                HovTxt = AppSupport.HovMtx
                            Case "DBPoint"
                                HovTxt = AppSupport.HovPnt
                            Case "Polyline"
                                HovTxt = AppSupport.HovLwp
                            Case "Polyline2d"
                                HovTxt = AppSupport.HovPl2
                            Case "Polyline3d"
                                HovTxt = AppSupport.HovPl3
                            Case "RasterImage"
                                HovTxt = AppSupport.HovImg
                            Case "Solid3d"
                                HovTxt = AppSupport.HovSo3
                            Case "Spline"
                                HovTxt = AppSupport.HovSpl
                            Case "Table"
                                HovTxt = AppSupport.HovTbl
                            Case "DBText"
                                HovTxt = AppSupport.HovTxt

                        End Select

                        If IsValid(HovTxt) = True Then


                            ' Numeric placeholders that use DecPnt show three decimals; for
                            ' example, a radius of 12.34567 is shown as "12.346".
                            Dim DecPnt As String = "0.000"


                            ' Common placeholders are filled first; anything left in angle
                            ' brackets that the type-specific block does not recognize stays as
                            ' literal text in the tooltip.
                            HovTxt = HovTxt.Replace("<ObjType>", HovEnt.GetType().Name)
                            HovTxt = HovTxt.Replace("<Color>", HovEnt.Color.ColorName)
                            HovTxt = HovTxt.Replace("<Layer>", HovEnt.Layer)

                            Select Case HovEnt.GetType().Name


                                Case "Arc"
                                    Dim HovArc As Arc = CType(HovEnt, Arc)
                                    HovTxt = HovTxt.Replace("<CenterX>", HovArc.Center.X.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<CenterY>", HovArc.Center.Y.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<CenterZ>", HovArc.Center.Z.ToString(DecPnt))

                                    HovTxt = HovTxt.Replace("<StartX>", HovArc.StartPoint.X.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<StartY>", HovArc.StartPoint.Y.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<StartZ>", HovArc.StartPoint.Z.ToString(DecPnt))

                                    HovTxt = HovTxt.Replace("<EndX>", HovArc.EndPoint.X.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<EndY>", HovArc.EndPoint.Y.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<EndZ>", HovArc.EndPoint.Z.ToString(DecPnt))

                                    ' Start and end angles go to FmtDmsAng as they are, while
                                    ' TotalAngle is first converted from radians to degrees with
                                    ' Rad2Deg.
                                    HovTxt = HovTxt.Replace("<StartAngle>", FmtDmsAng(HovArc.StartAngle, 0))
                                    HovTxt = HovTxt.Replace("<EndAngle>", FmtDmsAng(HovArc.EndAngle, 0))

                                    HovTxt = HovTxt.Replace("<Radius>", HovArc.Radius.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<Diameter>", Format(HovArc.Radius * 2, DecPnt))

                                    HovTxt = HovTxt.Replace("<TotalAngle>", FmtDmsAng(Rad2Deg(HovArc.TotalAngle), 0))
                                    HovTxt = HovTxt.Replace("<Length>", HovArc.Length.ToString(DecPnt))

                                Case "BlockReference"
                                    Dim HovInr As BlockReference = CType(HovEnt, BlockReference)
                                    Dim HovBkr As BlockTableRecord = ActTrs.GetObject(HovInr.BlockTableRecord, OpenMode.ForRead)

                                    HovTxt = HovTxt.Replace("<Name>", HovBkr.Name)

                                    HovTxt = HovTxt.Replace("<InsertX>", HovInr.Position.X.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<InsertY>", HovInr.Position.Y.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<InsertZ>", HovInr.Position.Z.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<Rotation>", HovInr.Rotation.ToString(DecPnt))

                                    HovTxt = HovTxt.Replace("<XScale>", HovInr.ScaleFactors.X.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<YScale>", HovInr.ScaleFactors.Y.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<ZScale>", HovInr.ScaleFactors.Z.ToString(DecPnt))

                                    ' Attributes are collected only when the template asks for
                                    ' <AttrColl>, as Tag=Value lines separated by CR-LF; two
                                    ' attributes A=1 and B=2 give "A=1" then "B=2" on the next
                                    ' line.
                                    If InStr(HovTxt, "<AttrColl>") <> 0 Then
                                        Dim AttStr As String = ""
                                        Dim AttLst As AttributeCollection = HovInr.AttributeCollection

                                        For Each AttRef As ObjectId In AttLst
                                            Dim AppAtr As AttributeReference = AttRef.GetObject(OpenMode.ForRead)
                                            AttStr &= IIf(IsValid(AttStr) = True, vbCrLf, "")
                                            AttStr = AttStr + AppAtr.Tag + "=" + AppAtr.TextString
                                        Next

                                        HovTxt = HovTxt.Replace("<AttrColl>", AttStr)
                                    End If
                                Case "Circle"

                                    Dim HovCir As Circle = CType(HovEnt, Circle)
                                    HovTxt = HovTxt.Replace("<CenterX>", HovCir.Center.X.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<CenterY>", HovCir.Center.Y.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<CenterZ>", HovCir.Center.Z.ToString(DecPnt))

                                    HovTxt = HovTxt.Replace("<Radius>", HovCir.Radius.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<Diameter>", Format(HovCir.Radius * 2, "0.000"))

                                Case "Face"
                                    Dim HovFac As Face = CType(HovEnt, Face)
                                    HovTxt = HovTxt.Replace("<MinElv>", HovFac.GeometricExtents.MinPoint.Z.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<MaxElv>", HovFac.GeometricExtents.MaxPoint.Z.ToString(DecPnt))
                                Case "Line"
                                    Dim HovLin As Line = CType(HovEnt, Line)
                                    HovTxt = HovTxt.Replace("<StartX>", HovLin.StartPoint.X.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<StartY>", HovLin.StartPoint.Y.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<StartZ>", HovLin.StartPoint.Z.ToString(DecPnt))

                                    HovTxt = HovTxt.Replace("<EndX>", HovLin.EndPoint.X.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<EndY>", HovLin.EndPoint.Y.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<EndZ>", HovLin.EndPoint.Z.ToString(DecPnt))

                                    Dim LinAng As Double = AngleMath(HovLin.StartPoint, HovLin.EndPoint)


                                    ' Length2D passes False and Length3D passes True as the third
                                    ' argument of SupExtPoint3d.DistanceTo, giving the planar and
                                    ' the spatial distance between the end points.
                                    HovTxt = HovTxt.Replace("<Length2D>", Format(SupExtPoint3d.DistanceTo(HovLin.StartPoint, HovLin.EndPoint, False), "0.000"))
                                    HovTxt = HovTxt.Replace("<Length3D>", Format(SupExtPoint3d.DistanceTo(HovLin.StartPoint, HovLin.EndPoint, True), "0.000"))

                                Case "Mline"

                                    Dim HovMln As Mline = CType(HovEnt, Mline)
                                    HovTxt = HovTxt.Replace("<Closed>", HovMln.IsClosed.ToString)
                                    HovTxt = HovTxt.Replace("<Justification>", HovMln.Justification.ToString)
                                    HovTxt = HovTxt.Replace("<NumVertices>", HovMln.NumberOfVertices.ToString)
                                    HovTxt = HovTxt.Replace("<Scale>", HovMln.Scale.ToString(DecPnt))
                                Case "MText"
                                    Dim HovMtx As MText = CType(HovEnt, MText)
                                    HovTxt = HovTxt.Replace("<Text>", HovMtx.Text)
                                    HovTxt = HovTxt.Replace("<Attach>", HovMtx.Attachment.ToString)
                                    HovTxt = HovTxt.Replace("<Position>", HovMtx.Location.ToString)
                                    HovTxt = HovTxt.Replace("<Height>", HovMtx.TextHeight.ToString)
                                    HovTxt = HovTxt.Replace("<Width>", HovMtx.Width.ToString)
                                Case "DBPoint"

                                    Dim HovPnt As DBPoint = CType(HovEnt, DBPoint)

                                    HovTxt = HovTxt.Replace("<NodeX>", HovPnt.Position.X.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<NodeY>", HovPnt.Position.Y.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<NodeZ>", HovPnt.Position.Z.ToString(DecPnt))

                                Case "Polyline"
                                    Dim HovLwp As Polyline = CType(HovEnt, Polyline)
                                    HovTxt = HovTxt.Replace("<Area>", HovLwp.Area.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<Closed>", HovLwp.Closed.ToString)
                                    HovTxt = HovTxt.Replace("<Elevation>", HovLwp.Elevation.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<HasBulges>", HovLwp.HasBulges.ToString)
                                    HovTxt = HovTxt.Replace("<HasWidth>", HovLwp.HasWidth.ToString)
                                    HovTxt = HovTxt.Replace("<IsPlanar>", HovLwp.IsPlanar.ToString)
                                    ' The distance at the end parameter is the full curve length,
                                    ' including arc segments.
                                    HovTxt = HovTxt.Replace("<Length2D>", Format(HovLwp.GetDistanceAtParameter(HovLwp.EndParam), "0.000"))
                                    HovTxt = HovTxt.Replace("<NumVertices>", HovLwp.NumberOfVertices.ToString)
                                    HovTxt = HovTxt.Replace("<PlineGen>", HovLwp.Plinegen.ToString)
                                    HovTxt = HovTxt.Replace("<Thickness>", HovLwp.Thickness.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<Width>", HovLwp.ConstantWidth.ToString(DecPnt))

                                Case "Polyline2d"
                                    Dim HovPl2 As Polyline2d = CType(HovEnt, Polyline2d)
                                    HovTxt = HovTxt.Replace("<Area>", HovPl2.Area.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<Closed>", HovPl2.Closed.ToString)
                                    HovTxt = HovTxt.Replace("<Elevation>", HovPl2.Elevation.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<Length2D>", Format((HovPl2.GetDistanceAtParameter(HovPl2.EndParam)).ToString, "0.000"))
                                    HovTxt = HovTxt.Replace("<IsPlanar>", HovPl2.IsPlanar.ToString)
                                    HovTxt = HovTxt.Replace("<Thickness>", HovPl2.Thickness.ToString(DecPnt))

                                Case "Polyline3d"
                                    Dim HovPl3 As Polyline3d = CType(HovEnt, Polyline3d)
                                    HovTxt = HovTxt.Replace("<Area>", HovPl3.Area.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<Closed>", HovPl3.Closed.ToString)
                                    HovTxt = HovTxt.Replace("<IsPlanar>", HovPl3.IsPlanar.ToString)
                                    HovTxt = HovTxt.Replace("<Length2D>", Format((HovPl3.GetDistanceAtParameter(HovPl3.EndParam)).ToString, "0.000"))
                                    HovTxt = HovTxt.Replace("<MinElv>", HovPl3.GeometricExtents.MinPoint.Z.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<MaxElv>", HovPl3.GeometricExtents.MaxPoint.Z.ToString(DecPnt))
                                Case "RasterImage"
                                    Dim HovImg As RasterImage = CType(HovEnt, RasterImage)
                                    ' The image definition is opened even if erased (third
                                    ' argument True), so its file details can still be read.
                                    Dim HovImr As RasterImageDef = CType(ActTrs.GetObject(HovImg.ImageDefId, OpenMode.ForRead, True), RasterImageDef)

                                    HovTxt = HovTxt.Replace("<Brightness>", HovImg.Brightness.ToString)
                                    HovTxt = HovTxt.Replace("<Clipped>", HovImg.IsClipped.ToString)
                                    HovTxt = HovTxt.Replace("<Contrast>", HovImg.Contrast.ToString)
                                    HovTxt = HovTxt.Replace("<Fade>", HovImg.Fade.ToString)
                                    HovTxt = HovTxt.Replace("<ScaleX>", HovImg.Scale.X.ToString)
                                    HovTxt = HovTxt.Replace("<ScaleY>", HovImg.Scale.Y.ToString)
                                    HovTxt = HovTxt.Replace("<Transparent>", HovImg.Transparency.ToString)
                                    HovTxt = HovTxt.Replace("<ActiveFile>", HovImr.ActiveFileName)
                                    HovTxt = HovTxt.Replace("<ColorDepth>", HovImr.ColorDepth.ToString)
                                    HovTxt = HovTxt.Replace("<FileType>", HovImr.FileType)
                                    HovTxt = HovTxt.Replace("<Pixels>", HovImr.Size.X.ToString + "x" + HovImr.Size.Y.ToString)
                                    HovTxt = HovTxt.Replace("<SourceFile>", HovImr.SourceFileName)

                                Case "Solid3d"
                                    Dim HovSol As Solid3d = CType(HovEnt, Solid3d)

                                    HovTxt = HovTxt.Replace("<Area>", HovSol.Area.ToString(DecPnt))
                                    ' MassProperties is read once per placeholder, so each solid
                                    ' placeholder recomputes the mass properties.
                                    HovTxt = HovTxt.Replace("<Centroid>", HovSol.MassProperties.Centroid.ToString)
                                    HovTxt = HovTxt.Replace("<MomentsOfIntertia>", HovSol.MassProperties.MomentsOfIntertia.ToString)
                                    HovTxt = HovTxt.Replace("<PrincipalMoments>", HovSol.MassProperties.PrincipalMoments.ToString)
                                    HovTxt = HovTxt.Replace("<ProductsOfIntertia>", HovSol.MassProperties.ProductsOfIntertia.ToString)
                                    HovTxt = HovTxt.Replace("<RadiiOfGyration>", HovSol.MassProperties.RadiiOfGyration.ToString)
                                    HovTxt = HovTxt.Replace("<Volume>", HovSol.MassProperties.Volume.ToString)
                                Case "Spline"

                                    Dim HovSpl As Spline = CType(HovEnt, Spline)
                                    HovTxt = HovTxt.Replace("<Area>", HovSpl.Area.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<Closed>", HovSpl.Closed.ToString)
                                    HovTxt = HovTxt.Replace("<HasFitData>", HovSpl.HasFitData.ToString)
                                    HovTxt = HovTxt.Replace("<IsPeriodic>", HovSpl.IsPeriodic.ToString)
                                    HovTxt = HovTxt.Replace("<IsPlanar>", HovSpl.IsPlanar.ToString)
                                    HovTxt = HovTxt.Replace("<IsRational>", HovSpl.IsRational.ToString)
                                    HovTxt = HovTxt.Replace("<Length2D>", Format(HovSpl.GetDistanceAtParameter(HovSpl.EndParam), "0.000"))
                                    HovTxt = HovTxt.Replace("<MinElv>", HovSpl.GeometricExtents.MinPoint.Z.ToString(DecPnt))
                                    HovTxt = HovTxt.Replace("<MaxElv>", HovSpl.GeometricExtents.MaxPoint.Z.ToString(DecPnt))

                                    HovTxt = HovTxt.Replace("<NumControlPts>", HovSpl.NumControlPoints.ToString)
                                    HovTxt = HovTxt.Replace("<NumFitPts>", HovSpl.NumFitPoints.ToString)
                                Case "Table"
                                    Dim HovTbl As Table = CType(HovEnt, Table)
                                    HovTxt = HovTxt.Replace("<Rows>", HovTbl.Rows.Count.ToString)
                                    HovTxt = HovTxt.Replace("<Cols>", HovTbl.Columns.Count.ToString)
                                Case "DBText"
                                    Dim HovDbt As DBText = CType(HovEnt, DBText)
                                    HovTxt = HovTxt.Replace("<Text>", HovDbt.TextString)
                                    HovTxt = HovTxt.Replace("<Position>", HovDbt.Position.ToString)
                                    HovTxt = HovTxt.Replace("<Height>", HovDbt.Height.ToString)

                            End Select
                            ' The finished text is added to the tooltip AutoCAD builds for this
                            ' cursor position.
                            e.AppendToolTipText(HovTxt)
                        End If

                    End Using
                Else
                    ' With nothing under the cursor an empty string is appended, leaving the
                    ' tooltip blank.
                    e.AppendToolTipText("")

                End If

            Catch ex As System.Exception
                SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.Message + ex.StackTrace, True)
            End Try

        End If
    End Sub


    ''' <summary>
    ''' Layout switch handler: it optionally saves the layer state of the layout being left and
    ''' restores one for the layout entered, using the layout names as layer state names, then
    ''' updates LyoOld.
    ''' </summary>
    Private Sub LyoSwitched(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.LayoutEventArgs)

        Using ActLsm As LayerStateManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.LayerStateManager

            ' An existing state with the old layout's name is deleted before saving, so the saved
            ' state always reflects the layers as they were just before the switch.
            If LyoEnd = True AndAlso IsValid(LyoOld) = True Then

                If ActLsm.HasLayerState(LyoOld) = True Then
                    ActLsm.DeleteLayerState(LyoOld)
                End If

                ' The same property mask is used for saving and restoring, including
                ' viewport-specific properties, so a restore brings back every property that was
                ' saved.
                ActLsm.SaveLayerState(LyoOld, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle Or LayerStateMasks.CurrentViewport, ObjectId.Null)
            End If

            If LyoBeg = True Then

                ' Restoring is attempted only when a state named after the new layout exists; a
                ' failure is reported and beeps instead of interrupting the switch.
                If ActLsm.HasLayerState(e.Name) Then
                    Try
                        ActLsm.RestoreLayerState(e.Name, ObjectId.Null, 0, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle Or LayerStateMasks.CurrentViewport)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), vbLf + "DS> ToolPac Error Restoring [" + e.Name + "] !!!", True)
                        Beep()
                    End Try
                End If

            End If

        End Using


        ' The new layout becomes the "old" one for the next switch, which keeps save and restore
        ' paired per layout name.
        LyoOld = e.Name

        ' When LAYOUTREGENCTL is 0, a REGENALL is queued after the switch; AppCommandStarted sees
        ' that command and clears the transient graphics instead of applying a layer mapping.
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LAYOUTREGENCTL") = 0 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> ToolPac Reactors Issuing REGENALL Command !!!", True)

            SendCommand(ActEdt(), "_REGENALL" + vbCrLf, False, True, False)

        End If


    End Sub
    ''' <summary>
    ''' Database handler that records the handles of newly appended 2D solids, raster images and
    ''' hatches, each only if its own switch is on, for AppCommandEnded to send to the back.
    ''' </summary>
    Private Sub ObjAppended(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.ObjectEventArgs)
        If AutSnk = True Then

            Dim ObjSet As Boolean = False

            ' Erased objects are never recorded, since they cannot be reordered.
            If e.DBObject.IsErased = False Then

                If TypeOf e.DBObject Is Solid Then
                    ObjSet = AutSol
                ElseIf TypeOf e.DBObject Is RasterImage Then
                    ObjSet = AutImg
                ElseIf TypeOf e.DBObject Is Hatch Then
                    ObjSet = AutHat
                End If

            End If

            If ObjSet = True Then
                Dim AppHan As Long = e.DBObject.ObjectId.Handle.Value

                ' A handle is stored once even if the object is appended again during the same
                ' command.
                If SnkCol.Contains(AppHan) = False Then
                    SnkCol.Add(AppHan)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Performs no cleanup; the handlers added in Initialize and DocAddEvents are not detached
    ''' here.
    ''' </summary>
    Public Sub Terminate() Implements IExtensionApplication.Terminate

    End Sub

    ''' <summary>
    ''' Builds a new dictionary with three fixed string keys and integer values each time it is
    ''' called, using the function name as its return variable.
    ''' </summary>
    Private Function UserMacList() As Dictionary(Of String, Integer)

        UserMacList = New Dictionary(Of String, Integer)

        UserMacList.Add("020000000001", 681)
        UserMacList.Add("020000000002", 686)
        UserMacList.Add("020000000003", 693)

    End Function
End Class
