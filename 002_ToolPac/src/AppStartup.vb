Imports IntelliCAD
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
Imports Microsoft.Win32 'REQUIRED BY AUTO LOAD
Imports System.IO

''' <summary>
''' Plug-in entry class that the host calls through IExtensionApplication. Initialize reads a set of
''' on/off settings, and only when at least one feature is on does it hook document-collection
''' events and per-document events. The handlers then share the fields below across every open
''' drawing, so a value such as CmdOid or SnkCol describes whichever command is running, not one
''' particular document.
''' </summary>
Public Class AppStartup
    Implements Teigha.Runtime.IExtensionApplication

    ''' <summary>
    ''' Assigned only inside the hookup block of Initialize. DocBeginSave walks it only when LogMod
    ''' is on, and LogMod being on always forces that hookup.
    ''' </summary>
    Dim DocCol As ApplicationServices.DocumentCollection
    ''' <summary>
    ''' Set when a lisp routine starts and cleared when it ends. While it is True, the command start
    ''' and end handlers skip layer redirection, sinking and save counting, so commands driven from
    ''' lisp are left alone.
    ''' </summary>
    Dim LspAct As Boolean = False '... used to check for lisp active command
    Dim AutSnk As Boolean = False '... used to reference auto sink
    Dim AutSol As Boolean = False '... used to reference auto sink solids
    Dim AutImg As Boolean = False '... used to reference auto sink raster
    Dim AutHat As Boolean = False '... used to reference auto sink hatches
    ''' <summary>
    ''' Handle values, not ObjectIds, of objects appended during the current command. ObjAppended
    ''' fills the list, AppCommandStarted empties it, and AppCommandEnded turns each value back into
    ''' an ObjectId in the active database before sinking.
    ''' </summary>
    Dim SnkCol As New List(Of Long) '... used to reference objects to be pushed to bottom
    Dim BlkDuo As Boolean = False '... used to reference all data blocks auto updating
    Dim BlkDus As Boolean = False '... used to reference data blocks source database
    Dim CmdAct As Boolean = False '... used to check is command is active
    ''' <summary>
    ''' Holds the layer that was current before a redirected command began, so AppCommandEnded can
    ''' put it back. DocAddEvents also overwrites it with the active drawing's current layer.
    ''' </summary>
    Dim CmdOid As ObjectId = ObjectId.Null '.. used to restore current command
    ''' <summary>
    ''' Maps a command pattern, matched with the VB Like operator, to the layer that command should
    ''' draw on. It is filled once from the data file at startup.
    ''' </summary>
    Dim CmdDic As New Dictionary(Of String, String) '... observered commands, layers
    Dim LnkDoc As Boolean = False '... used to reference all link to be updated
    Dim LayOut As Boolean = False '... used to reference true if event assigned to layout switch
    Dim LyoBeg As Boolean = False '... used to reference layer state restoration on layout
    Dim LyoEnd As Boolean = False '... used to reference layer state saving on layout
    ''' <summary>
    ''' Name of the layout being left. LyoSwitched saves a layer state under this name, then
    ''' replaces it with the new layout name.
    ''' </summary>
    Dim LyoOld As String = "" '... used to keep track of last layout
    Dim LogMod As Boolean = False '... used to reference log minus
    ''' <summary>
    ''' Fingerprint GUIDs of drawings that have already received a new header entry this session.
    ''' Later saves of the same drawing only refresh that entry's time.
    ''' </summary>
    Dim LogLst As New List(Of String) '... used to keep track of opened files logged to header
    Dim SavDwg As Boolean = False '... used to reference saving automatically
    ''' <summary>
    ''' Commands per drawing allowed before an automatic save. Initialize replaces the 50 with the
    ''' stored setting when saving by count is on.
    ''' </summary>
    Dim SavCnt As Int32 = 50 '... used to reference number of commands before save
    ''' <summary>
    ''' Command counter per drawing, keyed by Database.FingerprintGuid. It is seeded at 0 for each
    ''' open or new document and set to -1 right after an automatic save.
    ''' </summary>
    Dim SavCol As New Dictionary(Of String, Int64) '... used to keep track if X commands are reached
    Dim SavPur As Boolean = False '... used to reference purging dwgs as they store
    Dim LodVar As Boolean = False '... used to reference loading dwg specific system variables
    Dim DwgLsp As Boolean = False '... used to reference loading dwg specific lisp programs
    Dim UpdMtx As Boolean = False '... used to reference updating text using text field values
    Dim ZomExt As Boolean = False '... used to reference auto zoom extents

    ''' <summary>
    ''' Runs once when the assembly loads, in this order: support path, autoload registration, menu,
    ''' feature flags, and finally event hookup, which happens only if some feature needs it.
    ''' </summary>
    Public Sub Initialize() Implements Teigha.Runtime.IExtensionApplication.Initialize
        Dim Appdir As String = My.Application.Info.DirectoryPath '... get DWGs folder in lieu of Win-AppData path
        If SupportPathAdd(ActEdt, My.Application.Info.DirectoryPath) = False Then
            SupExtEditor.EchoString(ActEdt, "DS>Unable to add ToolPac to the Support File Search Path !!!", True)
        End If

        'Register data for autoloading on startup
        Dim ProductDesc As String = My.Application.Info.Description
        ' The trailing backslash lets the DLL and menu file names be appended directly.
        Dim AppPath As String = My.Application.Info.DirectoryPath & "\"
        Dim AppDllPath As String = AppPath & My.Application.Info.AssemblyName & ".dll"
        Dim AppRegPath As String = ProductKeyFull(ActEdt) & "\Applications\ToolPac"

        ' Registry.GetValue returns Nothing when the key or value is missing, so only a first run
        ' creates the key. Registry value names are not case-sensitive, so the "DESCRIPTION"
        ' written below satisfies this "Description" test on the next load.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & AppRegPath, "Description", Nothing) = Nothing Then 'true to register only once
            Dim AppRegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(AppRegPath)
            AppRegKey.SetValue("DESCRIPTION", ProductDesc, RegistryValueKind.String)
            AppRegKey.SetValue("LOADER", AppDllPath, RegistryValueKind.String)
            AppRegKey.SetValue("LOADCTRLS", 2, RegistryValueKind.DWord)
            AppRegKey.SetValue("MANAGED", 1, RegistryValueKind.DWord)
            Dim RegMsg As String = vbCr & "*** ToolPac Registered for Autoloading ***" & vbCrLf
            ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(RegMsg)
        Else
            ' The key already exists. LOADER is rewritten only when the stored path differs,
            ' ignoring case, from where this DLL now lives. A change of letter case alone, such as
            ' C:\Apps versus c:\apps, causes no rewrite.
            Dim AppRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(AppRegPath, True)
            If AppRegKey.GetValue("LOADER").ToString.ToUpper <> AppDllPath.ToUpper Then
                AppRegKey.SetValue("LOADER", AppDllPath, RegistryValueKind.String)
                Dim RegMsg As String = vbCr & "*** ToolPac Autoloading Registration Updated ***" & vbCrLf
                ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(RegMsg)
            End If
        End If

        'Load Toolpac menu CUIX if not already loaded
        Dim AppName As String = My.Application.Info.ProductName
        ' Loads the menu file named after ProductName from the assembly folder, and only if no
        ' partial menu of that name is loaded yet, so a second load of the add-in does not add the
        ' menu twice.
        If Not ApplicationServices.Core.Application.IsPartialMenuLoaded(AppName) Then
            ApplicationServices.Application.LoadPartialMenu(AppPath & AppName & ".cuix")
        End If

        ' Counts the enabled reactor features. Any nonzero total, or DwgLsp or LodVar being on,
        ' causes the event handlers to be attached further down.
        Dim LogAct As Integer = 0
        ' The three sub-flags below are read only when sinking is on. Otherwise they keep their
        ' False initial values, so ObjAppended never collects anything.
        AutSnk = RegGetValue("ToolPac", "AppGenSet", "ReaAutSnk", False) 'use registry entry for auto sink initialization
        If AutSnk = True Then '... use registry to toggle auto sink function
            AutSol = RegGetValue("ToolPac", "AppGenSet", "ReaAutSol", "0")
            AutImg = RegGetValue("ToolPac", "AppGenSet", "ReaAutImg", "0")
            AutHat = RegGetValue("ToolPac", "AppGenSet", "ReaAutHat", "0")
            SupExtEditor.EchoString(ActEdt, "DS> Auto Sink Reactors Initializing", True) '... report to user
            LogAct += 1
        End If

        ' Either data-block option alone is enough to count this feature, and it counts once even
        ' when both are on.
        BlkDuo = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaBlkDuo", False)
        BlkDus = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaBlkDus", False)
        If BlkDuo = True Or BlkDus = True Then '... use registry to toggle auto update or source database change
            EchoString(ActEdt, "DS> DataBlocks Reactors Initializing", True) '... report to user
            LogAct += 1
        End If

        ' CmdLay is set here and read again in AppCommandStarted and AppCommandEnded on every
        ' command.
        CmdLay = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaCmdLay", False)
        If CmdLay = True Then '... use registry to establish if commands are being observed and redirected
            EchoString(ActEdt, "DS> Command Layers Reactors Initializing", True) '... report to user
            ' Each line of this file must hold a command pattern and a layer name separated by the
            ' ¦ character. Text after a second ¦ is ignored.
            Dim CsvFile As String = My.Application.Info.DirectoryPath & "\Data\CmdLayer.dat" '... a list of commands and layers
            If File.Exists(CsvFile) Then '... the C-L dat file exists and can be read
                ' Encoding.Default reads the file in the system's default code page, so the ¦
                ' character must be stored in that encoding to split correctly.
                Using CsvData As New StreamReader(CsvFile, System.Text.Encoding.Default) '... read file data
                    Do While CsvData.Peek >= 0
                        Dim CsvLine As String = CsvData.ReadLine 'read a line from the CSV-like file
                        Dim CsvDat() As String = CsvLine.Split("¦"c) 'read text in line at ¦ marks
                        ' For a repeated pattern the first line wins, and later duplicates are
                        ' skipped rather than throwing from Dictionary.Add.
                        If CmdDic.ContainsKey(CsvDat(0)) = False Then '... only need to change if command not already there
                            CmdDic.Add(CsvDat(0), CsvDat(1)) 'add command and layer to command-layer dictionary
                        End If
                    Loop
                    CsvData.Close() 'close the file
                End Using
                ' The feature counts only when the file exists. With no file and no other feature
                ' on, no command handlers are attached and CmdLay has no effect.
                LogAct += 1
            End If
        End If

        ' When on, saves stamp the drawing's custom properties and document closes clear LogLst.
        LogMod = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaLogMod", False)
        If LogMod = True Then '... setup reactors to track drawing creation and modifications
            EchoString(ActEdt, "DS> Log Modifications Reactors Initializing", True) '... report to user
            LogAct += 1
        End If

        ' The count is read only when saving by count is on. Otherwise SavCnt stays at 50 and
        ' SavCol stays empty.
        SavDwg = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaSavDwg", False)
        If SavDwg = True Then '... setup reactor to save drawing by command count
            SavCnt = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaSavCnt", 50)
            EchoString(ActEdt, "DS> Command Count Reactors Initializing", True) '... report to user
            LogAct += 1
        End If

        SavPur = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaSavPur", False)
        If SavPur = True Then '... setup reactor to purge drawing when saved
            EchoString(ActEdt, "DS> Save Purge Reactors Initializing", True) '... report to user
            LogAct += 1
        End If

        UpdMtx = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaUpdMtx", False)
        If UpdMtx = True Then '... setup reactor to update any nested text field
            EchoString(ActEdt, "DS> Mtext Update Reactors Initializing", True) '... report to user
            LogAct += 1
        End If

        ZomExt = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaZomExt", False)
        If ZomExt = True Then '... setup reactor to zoom extents on opened drawings
            EchoString(ActEdt, "DS> Zoom Extents Reactors Initializing", True) '... report to user
            LogAct += 1
        End If

        ' The setting is stored under the name "LnkUpd". DocCreated refreshes links in each new
        ' document when it is on.
        LnkDoc = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LnkUpd", False) 'use registry entry for auto link updating
        If LnkDoc = True Then '... use registry to toggle linked document function
            EchoString(ActEdt, "DS> Link Document Reactors Initializing", True) '... report to user
            LogAct += 1
        End If

        ' HovNes and HovEna are set here and read by HovCallBack. HovNes decides whether the
        ' tooltip describes the first or the last object on the picked path.
        If RegGetValue("ToolPac", "Hover", "HovIni", False) = True Then   'ensure autohover not override by defaut settings
            HovNes = SupExtRegistry.RegGetValue("ToolPac", "Hover", "UseNes", True) '.. get user choice
            EchoString(ActEdt, "DS> Inquiry Hover Reactors Initializing", True)
            HovEna = True
            LogAct += 1
        End If

        ' These two flags do not add to LogAct but are ORed into the hookup test, so either one
        ' alone still attaches the document handlers.
        DwgLsp = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "DwgLsp", False) 'use registry entry for auto load lisp
        LodVar = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LodVar", False) 'use registry entry for drawing sys vars

        If LogAct > 0 Or DwgLsp Or LodVar Then
            ' The collection-level handlers cover drawings opened later. The loop below covers the
            ' drawings that are already open, because DocumentCreated will not fire for them.
            DocCol = ApplicationServices.Core.Application.DocumentManager 'working document collection
            AddHandler DocCol.DocumentToBeDestroyed, AddressOf DocDestroyed 'watch for document destroyed
            AddHandler DocCol.DocumentActivated, AddressOf DocActivated 'watch for document activated
            AddHandler DocCol.DocumentCreated, AddressOf DocCreated 'watch for document created
            For Each PrcDoc As ApplicationServices.Document In DocCol
                DocAddEvents(PrcDoc) 'assign document based events to all open documents
                ' New drawings are seeded by DocCreated. Drawings open at load time need their
                ' counters seeded here, or SavCol(CurGid) in AppCommandEnded would not find them.
                If SavDwg = True Then SavCol(PrcDoc.Database.FingerprintGuid) = 0 '... count commands in drawings already open
            Next
            ' DocActivated reads neither argument, so passing Nothing lets it run once for the
            ' layout that is current at load time.
            DocActivated(Nothing, Nothing) 'assign layout events to active layout if any
        End If

        ' Builds the load banner from the assembly's major and minor version, the bit depth and
        ' the host product name.
        EchoString(ActEdt, "DS> AlreMex ToolPac " & My.Application.Info.Version.Major.ToString & "." & _
                   My.Application.Info.Version.Minor.ToString & " (" & BitDepth(ActEdt).ToString & "bit) for " & ProductName(ActEdt) & " Loaded.", True)
    End Sub

    ''' <summary>
    ''' Runs before every command in each hooked document. Clearing SnkCol first limits sinking to
    ''' objects appended during this one command.
    ''' </summary>
    Private Sub AppCommandStarted(ByVal sender As Object, ByVal e As CommandEventArgs) 'handle new commands to check and adjust
        SnkCol.Clear()

        ' REGENALL, including the one LyoSwitched sends, only triggers DrawClear and returns
        ' early, so it is never redirected to a layer.
        If e.GlobalCommandName.ToUpper = "REGENALL" Then
            DrawClear(ActEdt)
            Exit Sub
        End If

        ' Commands issued while a lisp routine runs keep the user's current layer.
        If LspAct = False Then
            If CmdLay = True Then
                Dim CmdNam As String = ""
                ' Dictionary order follows the file order, so the first matching pattern wins. For
                ' example, with "*LINE" listed before "PLINE", the PLINE command takes the layer
                ' of "*LINE".
                For Each CmdPar As KeyValuePair(Of String, String) In CmdDic
                    If e.GlobalCommandName Like CmdPar.Key Then '... match command to key value
                        CmdNam = CmdPar.Value '... match command and layer in global dictionary
                        Exit For
                    End If
                Next
                ' An empty layer name, as in a line "TEXT¦", is treated as no match, and the
                ' command runs on the current layer.
                If String.IsNullOrEmpty(CmdNam) = False Then '... we found something, put off ticker
                    Dim CurDb As Database = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                    Using CurTrn As Transaction = CurDb.TransactionManager.StartTransaction
                        ' The previous layer is captured before switching. Clayer is then set to
                        ' whatever ObjectId LayerCheckOidX returns for the configured name.
                        CmdOid = CurDb.Clayer '... remember what layer user had before
                        CurDb.Clayer = LayerCheckOidX(CurDb, CurTrn, CmdNam) '... set the assigned layer
                        CurTrn.Commit()
                    End Using
                    ' This tells AppCommandEnded to restore CmdOid. It is cleared there after the
                    ' restore, so one restore follows each redirect.
                    CmdAct = True '... send global up to confirm the action
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs after every command in each hooked document, in this order: sink collected objects,
    ''' advance the save counter, restore the layer. All three are skipped while LspAct is True.
    ''' </summary>
    Private Sub AppCommandEnded(ByVal sender As Object, e As CommandEventArgs)
        If LspAct = False Then '... if no more commands should run
            If AutSnk = True Then '... handle new entities being created for db
                ' SnkCol is non-empty only when ObjAppended matched a solid, image or hatch whose
                ' sub-flag is on during this command.
                If SnkCol.Count > 0 Then '... we put off moving any sink objects
                    Dim CurDb As Database = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                    Using CurTrn As Transaction = CurDb.TransactionManager.StartTransaction
                        ' Sinking works on the draw order table of the current space, so objects
                        ' created in another space are not looked up in this table.
                        Using CurBtr As BlockTableRecord = CurTrn.GetObject(CurDb.CurrentSpaceId, OpenMode.ForWrite)
                            Using CurDto As DrawOrderTable = CurTrn.GetObject(CurBtr.DrawOrderTableId, OpenMode.ForWrite)
                                Dim CurOid As New ObjectIdCollection '... collection of objects we will sink
                                For Each Hdl As Long In SnkCol '... each object handle collected by appload command
                                    ' GetObjectId with False does not create an id for an unknown
                                    ' handle. It turns each stored handle back into the id that
                                    ' MoveToBottom needs.
                                    CurOid.Add(CurDb.GetObjectId(False, New Handle(Hdl), 0)) '... seema silly here but need to get it
                                Next Hdl
                                ' All collected objects are moved in one call, below everything
                                ' else already in the current space.
                                CurDto.MoveToBottom(CurOid) '... slip them to bottom of the draworder stack as a good citizen
                            End Using
                        End Using
                        CurTrn.Commit()
                        ' Regen redraws the view so the new draw order is visible right away.
                        ActEdt.Regen()
                    End Using
                End If
            End If

            ' Worked example with SavCnt = 50: the counter starts at 0 and rises by 1 after each
            ' command, so the 51st command end sees 50 and saves. The counter is then set to -1
            ' and raised to 0, which starts the next cycle.
            If SavDwg = True Then '... save the drawing if number of commands reached user chosen value
                ' A stored count of 0 or less turns off saving by count, even when SavDwg is on.
                If SavCnt > 0 Then '... ensure count is not set to zero in registry
                    If SavCol.Count > 0 Then '... ensure we have something in the register
                        Dim CurGid As String = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
                        If SavCol(CurGid) >= SavCnt Then '... command count reached for current drawing?
                            ' For an unnamed drawing the counter is not reset, so it stays at or
                            ' above SavCnt and the warning box appears after every following
                            ' command until the drawing is saved under a name.
                            If SupExtEditor.Titled(ActEdt) = True Then '... check to ensure drawing has been saved or prompted for name before
                                SupExtEditor.Save(ActEdt, ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Name)
                                EchoString(ActEdt, "DS> Command Count Reached, Drawing Saved !!!", True)
                                SavCol(CurGid) = -1 'set it low so it wont keep trying to save
                            Else
                                MsgBox("Current drawing is unnamed,  " & vbCrLf & "save file or disable save by" & vbCrLf & "count in ToolPac config.", MsgBoxStyle.Exclamation, "ToolPac Save Command Count")
                            End If
                        End If
                        SavCol(CurGid) += 1 '... advance the command count
                    End If
                End If
            End If

            If CmdLay = True Then
                If CmdAct = True Then
                    ' The layer is restored only when the command end is seen with no lisp active,
                    ' because of the outer LspAct check.
                    ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.Clayer = CmdOid '... switch back to old layer
                    CmdAct = False '... command has wrapped up
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paired with AppLspStarted. Together they set and clear the flag that both command handlers
    ''' check.
    ''' </summary>
    Private Sub AppLspEnded(sender As Object, e As EventArgs)
        LspAct = False
    End Sub

    ''' <summary>
    ''' The flag stays True until LispEnded fires for the same routine.
    ''' </summary>
    Private Sub AppLspStarted(sender As Object, e As LispWillStartEventArgs)
        LspAct = True '.. show action is underway
    End Sub

    ''' <summary>
    ''' Attaches command, lisp, save and object-append handlers to one document and its database. It
    ''' is called for each open drawing at load time and for each new drawing in DocCreated.
    ''' </summary>
    Private Sub DocAddEvents(ByVal PrcDoc As ApplicationServices.Document) 'assign document based events if document activated
        AddHandler PrcDoc.CommandWillStart, AddressOf AppCommandStarted
        AddHandler PrcDoc.CommandEnded, AddressOf AppCommandEnded
        AddHandler PrcDoc.LispWillStart, AddressOf AppLspStarted
        AddHandler PrcDoc.LispEnded, AddressOf AppLspEnded
        AddHandler PrcDoc.Database.BeginSave, AddressOf DocBeginSave
        AddHandler PrcDoc.Database.ObjectAppended, AddressOf ObjAppended
        ' Seeds CmdOid with the active drawing's current layer, which is not necessarily the layer
        ' of the document being hooked.
        Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            CmdOid = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.Clayer
            CurTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Records the active layout name in LyoOld, but only when LayOut is True, so that LyoSwitched
    ''' knows which layout's layer state to save next.
    ''' </summary>
    Private Sub DocActivated(sender As Object, e As ApplicationServices.DocumentCollectionEventArgs)
        If LayOut = True Then '... assign layout reactors if user has selected them
            LyoOld = ApplicationServices.Core.Application.GetSystemVariable("CTAB") 'get active layout to close
        End If
    End Sub

    ''' <summary>
    ''' Runs as any hooked database starts saving, in this order: update the block data source,
    ''' stamp the log entry, purge.
    ''' </summary>
    Private Sub DocBeginSave(sender As Object, e As DatabaseIOEventArgs)
        If BlkDus = True Then BlkDataLinkSup.UpdateDataSource() '... update block data source if requested by user
        If LogMod = True Then '... add info to the TVF for opened and modified files
            For Each PrcDoc As ApplicationServices.Document In DocCol
                ' The open document is found by comparing its name with the save target, ignoring
                ' case. Saving under a new name matches no open document, so nothing is logged for
                ' that save.
                If PrcDoc.Name.ToUpper = e.FileName.ToUpper Then
                    Dim TimUsr As String = ApplicationServices.Core.Application.GetSystemVariable("LOGINNAME")
                    ' Date and time use the current culture's short patterns, so the text varies
                    ' with regional settings.
                    Dim TimNow As String = Format(Now, "Short Date") & " " & Format(Now, "Short Time")
                    With PrcDoc.Database
                        Using CurTrn As Transaction = .TransactionManager.StartTransaction
                            Dim TimGid As String = .FingerprintGuid
                            ' The builder holds a copy of the summary info. Changes reach the
                            ' drawing only when it is assigned back to SummaryInfo below.
                            Dim TimSmm As New DatabaseSummaryInfoBuilder(.SummaryInfo)
                            ' The first save this session of a given fingerprint adds a new
                            ' property, named after the login name and the DateTimeKey text, with
                            ' the time as its value. Later saves only refresh a value.
                            If LogLst.Contains(TimGid) = False Then
                                TimSmm.CustomPropertyTable.Add(TimUsr & " (" & DateTimeKey(Nothing) & ")", TimNow)
                                LogLst.Add(TimGid)
                            Else
                                Dim TimCtr As String = ""
                                ' Walks the whole custom property table and keeps the key of
                                ' whichever entry the enumeration yields last. That entry's value
                                ' then becomes the new save time.
                                Dim TimItr As IDictionaryEnumerator = TimSmm.CustomPropertyTable.GetEnumerator
                                While TimItr.MoveNext
                                    Dim TimEnt As DictionaryEntry = TimItr.Current
                                    TimCtr = TimEnt.Key
                                End While
                                TimSmm.CustomPropertyTable(TimCtr) = TimNow
                            End If
                            .SummaryInfo = TimSmm.ToDatabaseSummaryInfo
                            CurTrn.Commit()
                        End Using
                    End With
                    ' Stops at the first document whose name matches, so only one drawing is
                    ' stamped per save event.
                    Exit For
                End If
            Next
        End If

        If SavPur = True Then
            ' PurgeAll is run three passes in a row. Items that become unreferenced only after an
            ' earlier pass removes their users can then be removed in a later pass.
            For CurRpt As Int16 = 1 To 3
                PurgeAll(ActEdt)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies each enabled feature to a newly created or opened document. It first attaches the
    ''' per-document handlers so the new drawing's commands and saves are tracked.
    ''' </summary>
    Private Sub DocCreated(ByVal sender As Object, ByVal e As ApplicationServices.DocumentCollectionEventArgs) 'handle new documents opened in Hostcad
        If e.Document IsNot Nothing Then
            DocAddEvents(e.Document)
            If BlkDuo = True Then BlkDataLinkSup.UpdateAllBlocks()
            If UpdMtx = True Then MtxCmdUtils.ExtUpdAll()
            If SavDwg = True Then '... see if new drawing file is added
                ' The counter for this fingerprint is set to 0 whether the drawing is new to the
                ' session or opened again, so a reopened drawing starts a fresh count.
                If SavCol.ContainsKey(e.Document.Database.FingerprintGuid) = False Then
                    SavCol.Add(e.Document.Database.FingerprintGuid, 0)
                Else
                    SavCol(e.Document.Database.FingerprintGuid) = 0
                End If
            End If
            ' ZoomExtents, the link update and the lisp path below all go through ActEdt, the
            ' active editor at the time DocumentCreated fires.
            If ZomExt = True Then ZoomExtents(ActEdt)
            If LnkDoc = True Then
                LinkSupport.UpdateLinked(LinkSupport.ObtainCollection(False), True)
            End If
            'load sys var as defined by user
            If LodVar = True Then
                Dim VsvFile As String = My.Application.Info.DirectoryPath & "\Data\toolpac.vsf" '... a list of system variables and values
                If File.Exists(VsvFile) Then '... the vsf file exists and can be read
                    Using VsvData As New StreamReader(VsvFile, System.Text.Encoding.Default) '... read file data
                        Do While VsvData.Peek >= 0
                            Dim VsvLine As String = VsvData.ReadLine 'read a line from the CSV-like file
                            Dim VsvDat() As String = VsvLine.Split("¦"c) 'read text in line at ¦ marks
                            ApplicationServices.Core.Application.SetSystemVariable(VsvDat(0), VsvDat(1))
                        Loop
                        VsvData.Close() 'close the file
                    End Using
                End If
            End If
            If DwgLsp = True Then
                ' Loads a lisp file with the drawing's own path and name. For example, Plan.dwg in
                ' a job folder loads Plan.lsp from that same folder.
                LoadLisp(Path.ChangeExtension(ActEdt.FullName, ".lsp"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removing the fingerprint means that opening the same drawing again later in the session adds
    ''' a new header entry on its next save, instead of refreshing the old one.
    ''' </summary>
    Private Sub DocDestroyed(sender As Object, e As ApplicationServices.DocumentCollectionEventArgs)
        If LogMod = True Then
            If LogLst.Contains(e.Document.Database.FingerprintGuid) Then
                LogLst.Remove(e.Document.Database.FingerprintGuid)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the hover tooltip. It picks one object from the first picked path, selects the
    ''' template for its runtime type, and replaces each &lt;Token&gt; in that template with
    ''' formatted properties of the object.
    ''' </summary>
    Private Sub HovCallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        If HovEna = True Then
            Try
                ' An empty pick list leads to the Else branch below, which appends empty text.
                Dim CurFsp() As FullSubentityPath = e.Context.GetPickedEntities
                If CurFsp.Length > 0 Then
                    Dim PssFsp As FullSubentityPath = CurFsp(0)
                    Using CurTrn As Transaction = ActEdt.Document.TransactionManager.StartTransaction
                        Dim NesMin As Int32 = 0
                        ' Index 0 and the last index of the path's object ids are the two choices.
                        ' For an object that is not nested, the path has one id, both indexes are
                        ' 0, and Ctrl changes nothing.
                        Dim NesMax As Int32 = PssFsp.GetObjectIds.Length - 1
                        Dim NesInc As Int32 = 0
                        ' Only Ctrl held alone flips the choice. Ctrl+Shift, for example, does not
                        ' equal Keys.Control and leaves the default pick.
                        If System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Control Then
                            ' With HovNes True, Ctrl picks index 0 and no key picks the last
                            ' index. With HovNes False the two are swapped.
                            NesInc = IIf(HovNes = True, NesMin, NesMax)
                        Else
                            NesInc = IIf(HovNes = True, NesMax, NesMin)
                        End If
                        Dim CurOid As ObjectId = PssFsp.GetObjectIds(NesInc)
                        ' The fourth argument, forceOpenOnLockedLayer = True, lets objects on
                        ' locked layers be read for the tooltip.
                        Dim CurEnt As Entity = CurTrn.GetObject(CurOid, OpenMode.ForRead, False, True) 'using a viewporterased fails on extended find
                        Dim HovStr As String = ""
                        ' Matching is on the exact runtime class name, so any other type gets no
                        ' template, fails the IsValid check and appends nothing.
                        Select Case CurEnt.GetType.Name
                            Case "Arc" : HovStr = HovArc
                            Case "BlockReference" : HovStr = HovIns
                            Case "Circle" : HovStr = HovCir
                            Case "Face" : HovStr = HovFac
                            Case "Line" : HovStr = HovLin
                            Case "Mline" : HovStr = HovMln
                            Case "MText" : HovStr = HovMtx
                            Case "DBPoint" : HovStr = HovPnt
                            Case "Polyline" : HovStr = HovLwp
                            Case "Polyline2d" : HovStr = HovPl2
                            Case "Polyline3d" : HovStr = HovPl3
                            Case "RasterImage" : HovStr = HovImg
                            Case "Solid3d" : HovStr = HovSo3
                            Case "Spline" : HovStr = HovSpl
                            Case "Table" : HovStr = HovTbl
                            Case "DBText" : HovStr = HovTxt
                        End Select
                        If IsValid(HovStr) Then
                            ' Most numbers use three fixed decimals. For example, a radius of
                            ' 12.34567 shows as 12.346, and 2 shows as 2.000.
                            Dim HovFmt As String = "0.000"
                            ' These three tokens are replaced for every type before the
                            ' type-specific tokens below.
                            HovStr = HovStr.Replace("<ObjType>", CurEnt.GetType.Name)
                            HovStr = HovStr.Replace("<Color>", CurEnt.Color.ColorName)
                            HovStr = HovStr.Replace("<Layer>", CurEnt.Layer)
                            Select Case CurEnt.GetType.Name
                                Case "Arc"
                                    Dim CurArc As Arc = CurEnt
                                    HovStr = HovStr.Replace("<CenterX>", CurArc.Center.X.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<CenterY>", CurArc.Center.Y.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<CenterZ>", CurArc.Center.Z.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<StartX>", CurArc.StartPoint.X.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<StartY>", CurArc.StartPoint.Y.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<StartZ>", CurArc.StartPoint.Z.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<EndX>", CurArc.EndPoint.X.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<EndY>", CurArc.EndPoint.Y.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<EndZ>", CurArc.EndPoint.Z.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<StartAngle>", SupGenFormat.FmtDmsAng(CurArc.StartAngle, 0))
                                    HovStr = HovStr.Replace("<EndAngle>", SupGenFormat.FmtDmsAng(CurArc.EndAngle, 0))
                                    HovStr = HovStr.Replace("<Radius>", CurArc.Radius.ToString(HovFmt))
                                    ' Diameter is computed as twice the radius. For example, a
                                    ' radius of 1.25 shows as 2.500.
                                    HovStr = HovStr.Replace("<Diameter>", Format(CurArc.Radius * 2, HovFmt))
                                    HovStr = HovStr.Replace("<TotalAngle>", SupGenFormat.FmtDmsAng(SupGenConvert.Rad2Deg(CurArc.TotalAngle), 0))
                                    HovStr = HovStr.Replace("<Length>", CurArc.Length.ToString(HovFmt))
                                Case "BlockReference"
                                    Dim CurIns As BlockReference = CurEnt
                                    Dim CurBtr As BlockTableRecord = CurTrn.GetObject(CurIns.BlockTableRecord, OpenMode.ForRead)
                                    HovStr = HovStr.Replace("<Name>", CurBtr.Name)
                                    HovStr = HovStr.Replace("<InsertX>", CurIns.Position.X.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<InsertY>", CurIns.Position.Y.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<InsertZ>", CurIns.Position.Z.ToString(HovFmt))
                                    ' Rotation is written as the raw property value, which the API
                                    ' gives in radians, not degrees.
                                    HovStr = HovStr.Replace("<Rotation>", CurIns.Rotation.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<XScale>", CurIns.ScaleFactors.X.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<YScale>", CurIns.ScaleFactors.Y.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<ZScale>", CurIns.ScaleFactors.Z.ToString(HovFmt))
                                    ' Attributes are opened only when the template contains the
                                    ' token. Each one becomes a TAG=value line, joined by CRLF,
                                    ' for example "NO=12" followed by "ROOM=Office" on the next
                                    ' line.
                                    If InStr(HovStr, "<AttrColl>") <> 0 Then
                                        Dim AttStr As String = ""
                                        For Each AttOid As ObjectId In CurIns.AttributeCollection
                                            ' ObjectId.GetObject opens the object through the top
                                            ' transaction, which here is CurTrn, so the attribute
                                            ' is read inside that transaction's scope.
                                            Dim AttRef As AttributeReference = AttOid.GetObject(OpenMode.ForRead)
                                            AttStr = AttStr & IIf(IsValid(AttStr), vbCrLf, "")
                                            AttStr = AttStr & AttRef.Tag & "=" & AttRef.TextString
                                        Next
                                        HovStr = HovStr.Replace("<AttrColl>", AttStr)
                                    End If
                                Case "Circle"
                                    Dim CurCir As Circle = CurEnt
                                    HovStr = HovStr.Replace("<CenterX>", CurCir.Center.X.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<CenterY>", CurCir.Center.Y.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<CenterZ>", CurCir.Center.Z.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<Radius>", CurCir.Radius.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<Diameter>", Format(CurCir.Radius * 2, "0.000"))
                                Case "Face"
                                    Dim CurFac As Face = CurEnt
                                    HovStr = HovStr.Replace("<MinElv>", CurFac.GeometricExtents.MinPoint.Z.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<MaxElv>", CurFac.GeometricExtents.MaxPoint.Z.ToString(HovFmt))
                                Case "Line"
                                    Dim CurLin As Line = CurEnt
                                    HovStr = HovStr.Replace("<StartX>", CurLin.StartPoint.X.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<StartY>", CurLin.StartPoint.Y.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<StartZ>", CurLin.StartPoint.Z.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<EndX>", CurLin.EndPoint.X.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<EndY>", CurLin.EndPoint.Y.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<EndZ>", CurLin.EndPoint.Z.ToString(HovFmt))
                                    SupGenMath.AngleMath(CurLin.StartPoint, CurLin.EndPoint)
                                    ' The last argument selects flat or full distance between the
                                    ' endpoints. A line from (0,0,0) to (3,4,12) gives 5.000 for
                                    ' Length2D and 13.000 for Length3D, assuming DistanceTo
                                    ' measures this way.
                                    HovStr = HovStr.Replace("<Length2D>", Format(SupExtPoint3d.DistanceTo(CurLin.StartPoint, CurLin.EndPoint, False), "0.000"))
                                    HovStr = HovStr.Replace("<Length3D>", Format(SupExtPoint3d.DistanceTo(CurLin.StartPoint, CurLin.EndPoint, True), "0.000"))
                                Case "Mline"
                                    Dim CurMln As Mline = CurEnt
                                    HovStr = HovStr.Replace("<Closed>", CurMln.IsClosed.ToString)
                                    HovStr = HovStr.Replace("<Justification>", CurMln.Justification.ToString)
                                    HovStr = HovStr.Replace("<NumVertices>", CurMln.NumberOfVertices.ToString)
                                    HovStr = HovStr.Replace("<Scale>", CurMln.Scale.ToString(HovFmt))
                                Case "MText"
                                    Dim CurMtx As MText = CurEnt
                                    HovStr = HovStr.Replace("<Text>", CurMtx.Text)
                                    HovStr = HovStr.Replace("<Attach>", CurMtx.Attachment.ToString)
                                    HovStr = HovStr.Replace("<Position>", CurMtx.Location.ToString)
                                    HovStr = HovStr.Replace("<Height>", CurMtx.TextHeight.ToString)
                                    HovStr = HovStr.Replace("<Width>", CurMtx.Width.ToString)
                                Case "DBPoint"
                                    Dim CurPnt As DBPoint = CurEnt
                                    HovStr = HovStr.Replace("<NodeX>", CurPnt.Position.X.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<NodeY>", CurPnt.Position.Y.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<NodeZ>", CurPnt.Position.Z.ToString(HovFmt))
                                Case "Polyline"
                                    Dim CurLwp As Polyline = CurEnt
                                    HovStr = HovStr.Replace("<Area>", CurLwp.Area.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<Closed>", CurLwp.Closed.ToString)
                                    HovStr = HovStr.Replace("<Elevation>", CurLwp.Elevation.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<HasBulges>", CurLwp.HasBulges.ToString)
                                    HovStr = HovStr.Replace("<HasWidth>", CurLwp.HasWidth.ToString)
                                    HovStr = HovStr.Replace("<IsPlanar>", CurLwp.IsPlanar.ToString)
                                    ' The distance at EndParam is the full length along the
                                    ' polyline, including arc segments, not the straight distance
                                    ' between the ends.
                                    HovStr = HovStr.Replace("<Length2D>", Format(CurLwp.GetDistanceAtParameter(CurLwp.EndParam), "0.000"))
                                    HovStr = HovStr.Replace("<NumVertices>", CurLwp.NumberOfVertices.ToString)
                                    HovStr = HovStr.Replace("<PlineGen>", CurLwp.Plinegen.ToString)
                                    HovStr = HovStr.Replace("<Thickness>", CurLwp.Thickness.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<Width>", CurLwp.ConstantWidth.ToString(HovFmt))
                                Case "Polyline2d"
                                    Dim CurPl2 As Polyline2d = CurEnt
                                    HovStr = HovStr.Replace("<Area>", CurPl2.Area.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<Closed>", CurPl2.Closed.ToString)
                                    HovStr = HovStr.Replace("<Elevation>", CurPl2.Elevation.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<Length2D>", Format(CurPl2.GetDistanceAtParameter(CurPl2.EndParam), "0.000"))
                                    HovStr = HovStr.Replace("<IsPlanar>", CurPl2.IsPlanar.ToString)
                                    HovStr = HovStr.Replace("<Thickness>", CurPl2.Thickness.ToString(HovFmt))
                                Case "Polyline3d"
                                    Dim CurPl3 As Polyline3d = CurEnt
                                    HovStr = HovStr.Replace("<Area>", CurPl3.Area.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<Closed>", CurPl3.Closed.ToString)
                                    HovStr = HovStr.Replace("<IsPlanar>", CurPl3.IsPlanar.ToString)
                                    HovStr = HovStr.Replace("<Length2D>", Format(CurPl3.GetDistanceAtParameter(CurPl3.EndParam), "0.000"))
                                    HovStr = HovStr.Replace("<MinElv>", CurPl3.GeometricExtents.MinPoint.Z.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<MaxElv>", CurPl3.GeometricExtents.MaxPoint.Z.ToString(HovFmt))
                                Case "RasterImage"
                                    Dim CurImg As RasterImage = CurEnt
                                    ' The image definition is opened with openErased True, so its
                                    ' file details are read even when the definition is erased.
                                    Dim CurDef As RasterImageDef = CurTrn.GetObject(CurImg.ImageDefId, OpenMode.ForRead, True)
                                    HovStr = HovStr.Replace("<Brightness>", CurImg.Brightness.ToString)
                                    HovStr = HovStr.Replace("<Clipped>", CurImg.IsClipped.ToString)
                                    HovStr = HovStr.Replace("<Contrast>", CurImg.Contrast.ToString)
                                    HovStr = HovStr.Replace("<Fade>", CurImg.Fade.ToString)
                                    HovStr = HovStr.Replace("<ScaleX>", CurImg.Scale.X.ToString)
                                    HovStr = HovStr.Replace("<ScaleY>", CurImg.Scale.Y.ToString)
                                    HovStr = HovStr.Replace("<Transparent>", CurImg.Transparency.ToString)
                                    HovStr = HovStr.Replace("<ActiveFile>", CurDef.ActiveFileName)
                                    HovStr = HovStr.Replace("<ColorDepth>", CurDef.ColorDepth.ToString)
                                    HovStr = HovStr.Replace("<FileType>", CurDef.FileType)
                                    ' Pixel size is shown as width x height, for example 1024x768.
                                    HovStr = HovStr.Replace("<Pixels>", CurDef.Size.X.ToString & "x" & CurDef.Size.Y.ToString)
                                    HovStr = HovStr.Replace("<SourceFile>", CurDef.SourceFileName)
                                Case "Solid3d"
                                    Dim CurSo3 As Solid3d = CurEnt
                                    HovStr = HovStr.Replace("<Area>", CurSo3.Area.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<Centroid>", CurSo3.MassProperties.Centroid.ToString)
                                    HovStr = HovStr.Replace("<MomentsOfIntertia>", CurSo3.MassProperties.MomentsOfIntertia.ToString)
                                    HovStr = HovStr.Replace("<PrincipalMoments>", CurSo3.MassProperties.PrincipalMoments.ToString)
                                    HovStr = HovStr.Replace("<ProductsOfIntertia>", CurSo3.MassProperties.ProductsOfIntertia.ToString)
                                    HovStr = HovStr.Replace("<RadiiOfGyration>", CurSo3.MassProperties.RadiiOfGyration.ToString)
                                    HovStr = HovStr.Replace("<Volume>", CurSo3.MassProperties.Volume.ToString)
                                Case "Spline"
                                    Dim CurSpl As Spline = CurEnt
                                    HovStr = HovStr.Replace("<Area>", CurSpl.Area.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<Closed>", CurSpl.Closed.ToString)
                                    HovStr = HovStr.Replace("<HasFitData>", CurSpl.HasFitData.ToString)
                                    HovStr = HovStr.Replace("<IsPeriodic>", CurSpl.IsPeriodic.ToString)
                                    HovStr = HovStr.Replace("<IsPlanar>", CurSpl.IsPlanar.ToString)
                                    HovStr = HovStr.Replace("<IsRational>", CurSpl.IsRational.ToString)
                                    HovStr = HovStr.Replace("<Length2D>", Format(CurSpl.GetDistanceAtParameter(CurSpl.EndParam), "0.000"))
                                    HovStr = HovStr.Replace("<MinElv>", CurSpl.GeometricExtents.MinPoint.Z.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<MaxElv>", CurSpl.GeometricExtents.MaxPoint.Z.ToString(HovFmt))
                                    HovStr = HovStr.Replace("<NumControlPts>", CurSpl.NumControlPoints.ToString)
                                    HovStr = HovStr.Replace("<NumFitPts>", CurSpl.NumFitPoints.ToString)
                                Case "Table"
                                    Dim CurTbl As Table = CurEnt
                                    HovStr = HovStr.Replace("<Rows>", CurTbl.Rows.Count.ToString)
                                    HovStr = HovStr.Replace("<Cols>", CurTbl.Columns.Count.ToString)
                                Case "DBText"
                                    Dim CurTxt As DBText = CurEnt
                                    HovStr = HovStr.Replace("<Text>", CurTxt.TextString)
                                    HovStr = HovStr.Replace("<Position>", CurTxt.Position.ToString)
                                    HovStr = HovStr.Replace("<Height>", CurTxt.Height.ToString)
                            End Select
                            ' The tooltip is appended only when a template was found and passed
                            ' the IsValid check.
                            e.AppendToolTipText(HovStr)
                        End If
                    End Using
                Else
                    e.AppendToolTipText("")
                End If
            Catch ex As Exception
                ' Any error in building the tooltip is echoed with its stack trace instead of
                ' reaching the host's point monitor.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.Message & ex.StackTrace, True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps one layer state per layout, named after that layout. On each switch it saves the state
    ''' for the layout being left, restores the state for the layout being entered, then records the
    ''' new name. For example, going from Layout1 to Layout2 saves "Layout1" and restores "Layout2"
    ''' if that state exists.
    ''' </summary>
    Private Sub LyoSwitched(sender As Object, e As LayoutEventArgs)
        Using ldm As LayerStateManager = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.LayerStateManager
            With ldm
                If LyoEnd = True Then
                    If IsValid(LyoOld) = True Then '... remove old entry if still exists
                        If .HasLayerState(LyoOld) Then
                            .DeleteLayerState(LyoOld)
                        End If
                        ' Deleting an existing state first lets this save replace the old snapshot
                        ' of the layout being left.
                        .SaveLayerState(LyoOld, LayerStateMasks.All, ObjectId.Null) '... resave lyr state instance
                    End If
                End If
                If LyoBeg = True Then '... apply layer state on change if exists
                    If .HasLayerState(e.Name) Then '... see if state exists for current layout
                        Try
                            ' A failed restore is reported with a beep and does not stop
                            ' LyoSwitched, so LyoOld is still updated below.
                            .RestoreLayerState(e.Name, ObjectId.Null, 0, LayerStateMasks.All)
                        Catch ex As Teigha.Runtime.Exception
                            EchoString(ActEdt, vbLf & "DS> ToolPac Error Restoring [" & e.Name & "] !!!", True)
                            Beep()
                        End Try
                    End If
                End If
            End With
        End Using
        LyoOld = e.Name '... set new current layer state

        ' When LAYOUTREGENCTL reads 0, a REGENALL is queued. AppCommandStarted handles that
        ' command by calling DrawClear and returning.
        If ApplicationServices.Core.Application.GetSystemVariable("LAYOUTREGENCTL") = 0 Then
            EchoString(ActEdt, "DS> ToolPac Reactors Issuing REGENALL Command !!!", True)
            SendCommand(ActEdt, "_REGENALL" & vbCr & vbLf, False, True, False)
        End If
    End Sub

    ''' <summary>
    ''' Fires for every object appended to a hooked database. It only records handles; the actual
    ''' draw-order change waits for AppCommandEnded, once the command has finished.
    ''' </summary>
    Private Sub ObjAppended(sender As Object, e As ObjectEventArgs)
        If AutSnk = True Then
            Dim AutDrw As Boolean = False
            If e.DBObject.IsErased = False Then '... ensure we have something there
                ' Only solids, raster images and hatches are checked, and each type is collected
                ' only when its own sub-flag is on.
                If TypeOf e.DBObject Is Solid Then
                    AutDrw = AutSol
                ElseIf TypeOf e.DBObject Is RasterImage Then
                    AutDrw = AutImg
                ElseIf TypeOf e.DBObject Is Hatch Then
                    AutDrw = AutHat
                End If
                If AutDrw = True Then
                    ' The handle value stays the same for the object's life in this database,
                    ' which is why it can be stored as a Long and resolved again at command end.
                    Dim AutAdd As Long = e.DBObject.ObjectId.Handle.Value
                    ' A handle is stored once, even if the event fires for it more than once
                    ' during the command.
                    If SnkCol.Contains(AutAdd) = False Then
                        SnkCol.Add(AutAdd)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing is unhooked or released here when the host unloads the add-in.
    ''' </summary>
    Public Sub Terminate() Implements Teigha.Runtime.IExtensionApplication.Terminate

    End Sub

    ''' <summary>
    ''' Builds a new dictionary on every call, so a caller may change the result without affecting
    ''' later calls.
    ''' </summary>
    Private Function UserMacList() As Dictionary(Of String, Integer)
        'Return values must be at least 600 so that not confused by CCMCFG scales
        Return New Dictionary(Of String, Integer) From { _
                                                        {"02000000A001", 681}, _
                                                        {"02000000A002", 686}, _
                                                        {"02000000A003", 693}}
    End Function

End Class
