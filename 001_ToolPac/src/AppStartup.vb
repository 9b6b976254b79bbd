Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports Bricscad.EditorInput

Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports System.IO

Imports System.Text
Imports System.Text.RegularExpressions

Imports syswf = System.Windows.Forms

''' <summary>
''' Wires the extension into BricsCAD when the assembly loads. Initialize registers the DLL for
''' autoloading, makes sure its menu group is loaded and reads feature switches from the registry.
''' When any feature is on, it attaches document, command, Lisp, database and point-monitor
''' handlers. Those handlers share the private fields as state: command start and end work through
''' LspAct, SnkCol, CmdOid and CmdAct, save events through SavCol, LogLst and LogKey, and layout
''' switches through LyoOld. Every document gets its handlers from DocAddEvents, either in the
''' Initialize loop over documents already open or later from DocCreated.
''' </summary>
Public Class AppStartup
    Implements Teigha.Runtime.IExtensionApplication

    ''' <summary>
    ''' Assigned only inside the handler-attachment branch of Initialize. DocBeginSave loops over it
    ''' when logging, and that handler is attached in the same branch, so it is set before it is
    ''' read.
    ''' </summary>
    Private DocCol As DocumentCollection

    ''' <summary>
    ''' Set by LispWillStart and cleared by LispEnded or LispCancelled. While it is True, command
    ''' starts switch no layers, and command ends skip sinking, save counting and layer restore.
    ''' </summary>
    Private LspAct As Boolean = False                     'ACTIVE LISP INDICATOR
    ''' <summary>
    ''' Master switch for sinking. The three creation switches below are read from the registry only
    ''' when it is True, and both ObjAppended and AppCommandEnded test it before doing anything.
    ''' </summary>
    Private AutSnk As Boolean = False                     'AUTO SINKSOLIDS AT STARTING
    Private AutSol As Boolean = False                     'AUTO SINKSOLIDS AT CREATION REACTOR (SOLID OBJECT)
    Private AutImg As Boolean = False                     'AUTO SINKSOLIDS AT CREATION REACTOR (REFERENCED IMAGE OBJECT)
    Private AutHat As Boolean = False                     'AUTO SINKSOLIDS AT CREATION REACTOR (HATCH OBJECT)     
    ''' <summary>
    ''' Handle values of objects appended during the current command, kept as Long instead of
    ''' ObjectId. The list is cleared at every command start, duplicates are refused in ObjAppended,
    ''' and AppCommandEnded turns the values back into ids.
    ''' </summary>
    Private SnkCol As New List(Of Long)                 'SINKSOLIDS COLLECTION

    Private BlkDuo As Boolean = False                     'DATA BLOCK DUPLICATION REACTOR
    Private BlkDus As Boolean = False                     'DATA BLOCK DUSCONNECTION REACTOR

    Private CmdAct As Boolean = False                     'COMMAND LAYER ACTIVATION INDICATOR
    ''' <summary>
    ''' Layer to return to after a command-layer switch. DocAddEvents also overwrites it with the
    ''' active document's current layer.
    ''' </summary>
    Private CmdOid As ObjectId = ObjectId.Null            'OBJECT ID OF ORIGINAL CURRENT LAYER
    ''' <summary>
    ''' Keys are Like patterns matched against the global command name and values are layer names.
    ''' It is filled once from CmdLayer.dat, and the first occurrence of a repeated key wins.
    ''' </summary>
    Private CmdDic As New Dictionary(Of String, String)   'COMMAND LAYER COLLECTION LIST
    Private LnkDoc As Boolean = False                     'UPDATED LINKED FILES AT STARTUP           

    Private LayOut As Boolean = False                     'LAYER SWITCH REACTOR
    Private LyoBeg As Boolean = False                     'LAYOUT BEGIN USE LAYER SET
    Private LyoEnd As Boolean = False                     'LAYOUT END USE LAYER SET
    ''' <summary>
    ''' Holds the CTAB value captured on document activation or after the last switch, so
    ''' LyoSwitched can save the layer state under the layout being left.
    ''' </summary>
    Private LyoOld As String = ""                         'PREVIOUS LAYOUT NAME USED AS LAYER SET ID WHEN SWITCHING OUT

    Private LogMod As Boolean = False                     'LOG USER MODIFIED DRAWING REACTOR
    ''' <summary>
    ''' GUIDs of drawings that already have a log property in this session. DocDestroyed removes a
    ''' drawing from the list, so reopening that drawing adds a fresh property with a new date-time
    ''' key.
    ''' </summary>
    Private LogLst As New List(Of String)                 'LOG MODIFIED DRAWING GUID LIST
    ''' <summary>
    ''' Property name made of the login name and a date-time key. It is created at the first logged
    ''' save of a drawing and reused at later saves, so they overwrite one value instead of adding
    ''' properties.
    ''' </summary>
    Private LogKey As New Dictionary(Of String, String)   'LOG PROPERTY NAME OF THIS SESSION PER DRAWING GUID

    Private SavDwg As Boolean = False                     'AUTO COMMAND COUNT SAVE DRAWING REACTOR
    ''' <summary>
    ''' Threshold compared in AppCommandEnded. It is replaced from the registry only when SavDwg is
    ''' on, and a value of zero or less stops saving through the SavCnt &gt; 0 test.
    ''' </summary>
    Private SavCnt As Integer = 50                        'SAVE DRAWING AT 'X' COMMANDS AMOUNT
    ''' <summary>
    ''' Per-drawing command counter keyed by FingerprintGuid. It starts at 0 for documents open at
    ''' load time, in Initialize, and for new or reopened ones, in DocCreated.
    ''' </summary>
    Private SavCol As New Dictionary(Of String, Long)     'SAVE DRAWING DICTIONARY

    Private SavPur As Boolean = False                     'PURGE ALL BEFORE SAVING REACTOR

    Private LodVar As Boolean = False                     'LOAD ALREMEX SYSTEM VARIABLES FROM ASCII FILE

    Private DwgLsp As Boolean = False                     'AUTO LOAD LISP SUPPORT DRAWING FILE

    Private UpdMtx As Boolean = False                     'UPDATE MTEXT AT LOAD DOCUMENT REACTOR
    Private ZomExt As Boolean = False                     'ZOOM EXTENTS AT LOAD DOCUMENT REACTOR

    ''' <summary>
    ''' Runs once when the host loads the assembly. Order matters here: the handler-attachment block
    ''' near the end depends on every switch read above it. TotRea only counts enabled feature
    ''' groups, to decide whether handlers are needed at all.
    ''' </summary>
    Public Sub Initialize() Implements IExtensionApplication.Initialize

        ' Counts feature groups that need document handlers. It is not used once the attachment
        ' decision has been made.
        Dim TotRea As Integer                           'TOTAL REACTORS LOADED COUNTER

        'ADD TOOLPAC DIRECTORY TO SUPPORT LIST PATH
        Dim ToolPth As String = My.Application.Info.DirectoryPath
        ' Puts the assembly folder on the host support path so files beside the DLL can be found.
        ' A failure is only echoed, and loading continues.
        If Not SupExtEditor.SupportPathAdd(SupExtEditor.ActEdt, My.Application.Info.DirectoryPath) Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS>Unable to add ToolPac to the Support File Search Path !!!", True)
        End If

        'WRITE REGISTRY CU-SOFTWARE-BRX-APPLICATIONS-TOOLPAC FOR AUTOLOAD
        Dim ToolDes As String = My.Application.Info.Description                    'SET APPLICATION DESCRIPTION (MAX 32 CHARS)
        ' Folder with a forward slash appended. Both the LOADER value and the .cui path below are
        ' built from it.
        Dim ToolDir As String = My.Application.Info.DirectoryPath & "/"
        Dim ToolAss As String = ToolDir &
                                My.Application.Info.AssemblyName & ".dll"          'SET APPLICATION ASSEMBLY FILE NAME

        ' Key under the host product's registry branch. HKEY_CURRENT_USER is prefixed for
        ' My.Computer.Registry.GetValue but not for the CurrentUser calls, which are already
        ' rooted there.
        Dim ToolReg As String = SupExtEditor.ProductKeyFull(SupExtEditor.ActEdt) &
                                "\Applications\" & "ToolPac"                       'SET APPLICATION FULL REGISTRY KEY

        ' A missing DESCRIPTION value is taken to mean no registration at all, so the whole key is
        ' created and all four values are written. Otherwise only the loader path is checked.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & ToolReg, "DESCRIPTION", Nothing) = Nothing Then
            '--- NO REGISTRATION FOUND, REGISTER IN AUTOLOAD ---
            Dim regKey As Microsoft.Win32.RegistryKey = Nothing
            regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(ToolReg)
            regKey.SetValue("DESCRIPTION", ToolDes, Microsoft.Win32.RegistryValueKind.String)
            regKey.SetValue("LOADER", ToolAss, Microsoft.Win32.RegistryValueKind.String)
            ' The load-control and managed flags are written as DWORD values, the description and
            ' loader as strings.
            regKey.SetValue("LOADCTRLS", 2, Microsoft.Win32.RegistryValueKind.DWord)
            regKey.SetValue("MANAGED", 1, Microsoft.Win32.RegistryValueKind.DWord)
            regKey.Close()
            Dim AuoMsg As String = vbCr & "*** ToolPac Registered for Autoloading ***" & vbCrLf     'VBCRLF IS IMPORTANT
            ' The message goes to the editor of the document active at load time.
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(AuoMsg)

        Else

            '--- CHECK CURRENT ASSEMBLY ---
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ToolReg, True)

            ' The comparison ignores case, so the entry is rewritten only when the DLL now loads
            ' from another location, for example after the folder was moved. A change in letter
            ' case alone is ignored.
            If regKey.GetValue("LOADER").ToString.ToUpper <> ToolAss.ToUpper Then
                regKey.SetValue("LOADER", ToolAss, Microsoft.Win32.RegistryValueKind.String)
                Dim AuoMsg As String = vbCr & "*** ToolPac Autoloading Registration Updated ***" & vbCrLf     'VBCRLF IS IMPORTANT
                ' Reported only when the stored loader path actually changed, so a normal load
                ' prints nothing here.
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(AuoMsg)
            End If
            regKey.Close()

        End If

        'CHECK TOOLPAC CUI LOADING
        Dim ProNam As String = My.Application.Info.ProductName
        Dim FndPac As Boolean = False           'TOOLPAC GROUP FOUND IN CUI LIST
        ' MenuGroups is reached through late binding, hence the Object loop variable. Names are
        ' compared upper-cased, so any casing of the group name counts as already loaded.
        For Each CuiGro As Object In Application.AcadApplication.MenuGroups     'BricsCAD MenuGroups
            If CuiGro.Name.ToUpper = "ToolPac".ToUpper Then
                FndPac = True
                Exit For
            End If
        Next
        If FndPac = False Then
            ' The group name checked is the literal ToolPac, while the file loaded is named after
            ' the assembly ProductName and sits in the assembly folder.
            Application.AcadApplication.MenuGroups.Load(ToolDir & ProNam & ".cui")
        End If

        '*** READ AND PARSE REGISTRY GENERAL SETTINGS ***

        TotRea = 0

        '-GENERAL SETTINGS PARAMETERS-
        AutSnk = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaAutSnk", False)   'AUTO SINKSOLIDS AT STARTING
        If AutSnk = True Then
            ' The string default "0" becomes False when converted to Boolean, so a missing value
            ' leaves that object type out of sinking.
            AutSol = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaAutSol", "0") 'AUTO SINKSOLIDS AT CREATION REACTOR (SOLID OBJECT)
            AutImg = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaAutImg", "0") 'AUTO SINKSOLIDS AT CREATION REACTOR (REFERENCED IMAGE OBJECT)
            AutHat = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaAutHat", "0") 'AUTO SINKSOLIDS AT CREATION REACTOR (HATCH OBJECT)
            ' The sink feature counts as one reactor group however many of the three object types
            ' are enabled.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Auto Sink Reactors Initializing", True)
            TotRea += 1
        End If

        '-DATA BLOCK-
        BlkDuo = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaBlkDuo", False)   'DATA BLOCK DUPLICATION REACTOR
        BlkDus = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaBlkDus", False)   'DATA BLOCK DISCONNECT REACTOR
        ' Either data-block switch counts as one reactor group. Each switch is still tested on its
        ' own, BlkDuo in DocCreated and BlkDus in DocBeginSave.
        If BlkDuo = True Or BlkDus = True Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> DataBlocks Reactors Initializing", True)
            TotRea += 1
        End If

        '-COMMAND LAYERS-
        AppSupport.CmdLay = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaCmdLay", False)
        ' The switch lives on AppSupport, not in this class, and the command handlers read it from
        ' there on every command.
        If AppSupport.CmdLay = True Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Command Layers Reactors Initializing", True)
            'READ CSV FILE AND FILL DICTIONARY
            Dim CsvPth As String = My.Application.Info.DirectoryPath & "/Data/CmdLayer.dat"
            ' TotRea grows only when the file exists, so an enabled feature without its data file
            ' does not by itself cause handlers to be attached.
            If File.Exists(CsvPth) Then
                Dim FilStr As New IO.StreamReader(CsvPth, System.Text.Encoding.Default)
                Dim RowTmp As String
                Dim RowCol() As String
                Using FilStr
                    While FilStr.Peek >= 0
                        RowTmp = FilStr.ReadLine
                        ' Each line is split on the character with code 166. For a line holding
                        ' *DIM*, the separator and DIMS, the key *DIM* maps to layer DIMS. Lines
                        ' with one field are skipped, fields past the second are ignored, and a
                        ' repeated key keeps its first layer.
                        RowCol = RowTmp.Split(ChrW(166))
                        If RowCol.Length > 1 AndAlso Not CmdDic.ContainsKey(RowCol(0)) Then
                            CmdDic.Add(RowCol(0), RowCol(1))
                        End If
                    End While
                    FilStr.Close()
                End Using
                TotRea += 1
            End If
        End If

        '-LAYOUT LAYERS-
        LayOut = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaLayOut", False)    'LAYOUT REACTOR
        ' The begin and end switches are read only inside this branch, so they stay False while
        ' layout switching is off.
        If LayOut = True Then
            LyoBeg = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaLayBeg", False)
            LyoEnd = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaLayEnd", False)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Layout Switch Reactors Initializing", True)
            ' This handler is attached once to the layout manager, not per document, so
            ' LyoSwitched acts on whichever document is active when a switch fires.
            AddHandler LayoutManager.Current.LayoutSwitched, New LayoutEventHandler(AddressOf LyoSwitched)
            TotRea += 1
        End If

        '-LOG USER DRAWING MODIFICATIONS-
        LogMod = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaLogMod", False)    'LOG USER DRAWING MODIFICATIONS
        If LogMod = True Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Log Modifications Reactors Initializing", True)
            TotRea += 1
        End If

        '-SAVE DRAWING AT 'X' COMMAND COUNT-
        SavDwg = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaSavDwg", False)    'AUTO COMMAND COUNT SAVE DRAWING REACTOR
        If SavDwg = True Then
            ' The default of 50 matches the field initializer and is used when the registry holds
            ' no count.
            SavCnt = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaSavCnt", 50)   'SAVE DRAWING AT 'X' COMMANDS AMOUNT
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Command Count Reactors Initializing", True)
            TotRea += 1
        End If

        '-SAVE DRAWING PREVIOUS PURGE ALL-
        SavPur = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaSavPur", False)    'PURGE ALL BEFORE SAVING REACTOR
        If SavPur = True Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Save Purge Reactors Initializing", True)
            TotRea += 1
        End If

        '-UPDATE ALL MTEXT AT LOAD DOCUMENT REACTOR-
        UpdMtx = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaUpdMtx", False)
        ' The Mtext update itself runs in DocCreated for each new or opened document.
        If UpdMtx = True Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Mtext Update Reactors Initializing", True)
            TotRea += 1
        End If

        '-ZOOM EXTENTS AT LOAD DOCUMENT REACTOR-
        ZomExt = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaZomExt", False)
        If ZomExt = True Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Zoom Extents Reactors Initializing", True)
            TotRea += 1
        End If

        '-LINK UPDATE AT STARTUP-
        LnkDoc = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LnkUpd", False)
        ' The link update runs in DocCreated, so documents already open at load time are not
        ' updated by this switch.
        If LnkDoc = True Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Link Document Reactors Initializing", True)
            TotRea += 1
        End If

        '-INQUIRY INFORMATION HOVER TOOL-
        If SupExtRegistry.RegGetValue("ToolPac", "Hover", "HovIni", False) = True Then
            ' HovNes defaults to True. HovEna is set on AppSupport, and HovCallBack tests it on
            ' every point-monitor event.
            AppSupport.HovNes = SupExtRegistry.RegGetValue("ToolPac", "Hover", "UseNes", True)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Inquiry Hover Reactors Initializing", True)
            AppSupport.HovEna = True
            TotRea += 1
        End If

        'INITIALIZE SETTING VARIABLES
        DwgLsp = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "DwgLsp", False)       'LOAD LISP SUPPORT DRAWING DWG FILE
        ' These two switches are not counted in TotRea but are tested in the next condition,
        ' because DocCreated does both tasks and needs the collection handlers.
        LodVar = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LodVar", False)       'LOAD ALREMEX SYSTEM VARIABLES

        ' Handlers are attached only if at least one reactor group counted or drawing Lisp or
        ' variable loading is wanted. Otherwise no document, command or hover handler runs at all.
        If TotRea > 0 Or DwgLsp Or LodVar Then
            'ADD APPLICATION EVENTS HANDLERS, PER DatabaseOpen
            DocCol = Application.DocumentManager
            AddHandler DocCol.DocumentToBeDestroyed, New DocumentCollectionEventHandler(AddressOf DocDestroyed)
            AddHandler DocCol.DocumentActivated, New DocumentCollectionEventHandler(AddressOf DocActivated)
            AddHandler DocCol.DocumentCreated, New DocumentCollectionEventHandler(AddressOf DocCreated)
            'ADD EVENT HANDLER FOR OPEN DOCUMENTS
            Dim PrcDoc As Document
            ' Documents already open at load time never raise DocumentCreated, so they get their
            ' handlers and a zero save counter here. The direct DocActivated call that follows
            ' takes the place of the activation event the current document will not raise, and it
            ' reads only CTAB, so its Nothing arguments are never touched.
            For Each PrcDoc In DocCol
                DocAddEvents(PrcDoc)
                If SavDwg Then SavCol(PrcDoc.Database.FingerprintGuid) = 0
            Next
            'ACTIVATE DOCUMENT
            DocActivated(Nothing, Nothing)
        End If

        '*** END SETTINGS READ AND PARSE ***

        'ADVANCED EDITOR INITIALIZING MESSAGE
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> AlreMex ToolPac " &
            My.Application.Info.Version.Major.ToString & "." &
            My.Application.Info.Version.Minor.ToString & " (" &
             SupExtEditor.BitDepth(SupExtEditor.ActEdt).ToString & "bit) for " &
            SupExtEditor.ProductName(SupExtEditor.ActEdt) & " Loaded.", True)

    End Sub

    'VERIFY IF EITHER A COMMAND OR LISP IS ACTIVE TO MASK THE SINKSOLIDS, OTHERWISE TRY TO SINK!!!
    Private Sub AppCommandStarted(sender As Object, e As CommandEventArgs)
        ' Clearing at every start limits sinking to objects appended from this point on, which is
        ' the command whose end is handled next. It runs before the Lisp test, so it also happens
        ' while Lisp is active.
        SnkCol.Clear()                              'RESET SNKCOL DURING ANY OTHER COMMAND

        '*** FIX REGEN COMMAND CRASH ***
        If e.GlobalCommandName.ToUpper = "REGENALL" Then
            ' REGENALL is the command LyoSwitched queues itself. For it, the drawing is cleared
            ' and the layer switch is skipped.
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            Exit Sub
        End If

        '*** LAYER COMMAND SWITCH ***
        If Not LspAct Then                          'NO COMMAND IF LISP IS RUNNING (LAYER LOB WON'T CHANGE)
            If AppSupport.CmdLay Then               'COMMAND LAYERS REATOR 
                'GET MATCHING LAYER FROM COMMAND
                Dim SetLay As String = ""
                ' The loop stops at the first pattern the name matches. For example, for command
                ' BHATCH a key *HATCH* matches and supplies its layer, and later keys are not
                ' checked.
                For Each CmdIte As KeyValuePair(Of String, String) In CmdDic
                    If e.GlobalCommandName Like CmdIte.Key Then
                        SetLay = CmdIte.Value
                        Exit For
                    End If
                Next
                'SET CURRENT LAYER
                If Not String.IsNullOrEmpty(SetLay) Then
                    Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
                    ' The transaction wraps LayerCheckOidX, whose returned id becomes the current
                    ' layer.
                    Using CurTra As Teigha.DatabaseServices.Transaction = CurDwg.TransactionManager.StartTransaction
                        ' The previous layer is captured before the switch so AppCommandEnded can
                        ' put it back.
                        CmdOid = CurDwg.Clayer
                        CurDwg.Clayer = GenOther.LayerCheckOidX(CurDwg, CurTra, SetLay)
                        CurTra.Commit()
                    End Using
                    ' Marks that a switch happened, so only commands that matched a pattern
                    ' trigger the restore.
                    CmdAct = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles ended, cancelled and failed commands alike, because DocAddEvents wires all three
    ''' here. The tasks run in the order sink, save count, layer restore.
    ''' </summary>
    Private Sub AppCommandEnded(sender As Object, e As CommandEventArgs)
        'DO NOTHING IF LISP IS RUNNING
        If LspAct Then Exit Sub

        '*** SINK SOLIDS REACTOR ***
        If AutSnk Then
            ' Nothing is opened when no matching object was appended during the command.
            If SnkCol.Count > 0 Then
                Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using CurTra As Transaction = CurDwg.TransactionManager.StartTransaction
                    Using CurSpa As BlockTableRecord = CurTra.GetObject(CurDwg.CurrentSpaceId, OpenMode.ForWrite)
                        ' Draw order belongs to the current space, so the collected objects are
                        ' moved to the bottom of that space's order.
                        Using CurDro As DrawOrderTable = CurTra.GetObject(CurSpa.DrawOrderTableId, OpenMode.ForWrite)
                            Dim SnkIdc As New ObjectIdCollection
                            For Each SnkEnt As Long In SnkCol
                                ' Each Long value is rebuilt into a Handle and then into an
                                ' ObjectId in the active database. The False argument asks not to
                                ' create an id for a handle that is unknown.
                                SnkIdc.Add(CurDwg.GetObjectId(False, New Handle(SnkEnt), 0))
                            Next
                            ' All collected ids are moved in one call, so they keep their relative
                            ' order below everything else.
                            CurDro.MoveToBottom(SnkIdc)
                        End Using
                    End Using
                    CurTra.Commit()
                    ' The regen runs after the commit so the new draw order is shown at once.
                    SupExtEditor.ActEdt.Regen()     'EASTERN ASIA MINOR ISSUE
                End Using
            End If
        End If

        '*** REACTOR AUTO SAVE AFTER X COMMAND ***
        If SavDwg Then
            ' A count of zero or less turns saving off even when SavDwg is on.
            If SavCnt > 0 Then                  'CONFIG: SAVED AFTER USER CONFIGURED COMMAND COUNT
                If SavCol.Count > 0 Then        'DICTIONARY: SAVED AFTER DICTIONARY VALUE
                    ' The counter is looked up by the active drawing's FingerprintGuid and added
                    ' at zero if the drawing was never registered.
                    Dim CurKey As String = Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
                    If Not SavCol.ContainsKey(CurKey) Then SavCol.Add(CurKey, 0)
                    Dim CurVal As Long = SavCol.Item(CurKey)
                    ' Worked example with SavCnt 50: the counter starts at 0 and is tested before
                    ' it is raised. The command end that finds 50 is therefore the 51st one; it
                    ' saves, and the value goes from -1 back to 0.
                    If CurVal >= SavCnt Then
                        ' An untitled drawing is not saved and its counter is not reset, so the
                        ' warning comes back at every later command end until the drawing is saved
                        ' or the option is turned off.
                        If SupExtEditor.Titled(SupExtEditor.ActEdt) Then
                            SupExtEditor.Save(SupExtEditor.ActEdt, Application.DocumentManager.MdiActiveDocument.Name)
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Command Count Reached, Drawing Saved !!!", True)
                            ' The increment below turns -1 into 0, so counting starts over after
                            ' the save.
                            SavCol(CurKey) = -1         'REDO AND - FOR RESET
                        Else
                            MsgBox("Current drawing is unnamed,  " & vbCrLf &
                                   "save file or disable save by" & vbCrLf &
                                   "count in ToolPac config.", MsgBoxStyle.Exclamation, "ToolPac Save Command Count")
                        End If
                    End If
                    ' Runs in the saved, unsaved and below-threshold cases alike, and for
                    ' cancelled or failed commands too, since they share this handler.
                    SavCol(CurKey) += 1             'INCLUDE ERROR COMMAND
                End If
            End If
        End If

        '*** RESTORE LAYER ***
        '   NO LISP? NO COMMAND? LAYER SET?
        If AppSupport.CmdLay Then
            ' The layer is assigned directly, without a transaction. Clearing CmdAct means a later
            ' command that matched no pattern leaves the layer alone.
            If CmdAct Then
                Application.DocumentManager.MdiActiveDocument.Database.Clayer = CmdOid
                CmdAct = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lisp cancellation is routed here as well, so an aborted expression also clears the flag.
    ''' </summary>
    Private Sub AppLspEnded(sender As Object, e As EventArgs)
        LspAct = False
    End Sub

    Private Sub AppLspStarted(sender As Object, e As LispWillStartEventArgs)
        LspAct = True
    End Sub
    'ADD ALL APPLICATION EVENTS, PER DatabaseOpen
    Private Sub DocAddEvents(ByVal PrcDoc As Document)
        ' Runs once per document. Command ended, cancelled and failed all go to the same handler,
        ' so counting, sinking and layer restore run however a command finishes. The point monitor
        ' is attached even when hover is off, because HovCallBack checks HovEna itself.
        AddHandler PrcDoc.CommandWillStart, New CommandEventHandler(AddressOf AppCommandStarted)
        AddHandler PrcDoc.CommandEnded, New CommandEventHandler(AddressOf AppCommandEnded)
        AddHandler PrcDoc.CommandCancelled, New CommandEventHandler(AddressOf AppCommandEnded)
        AddHandler PrcDoc.CommandFailed, New CommandEventHandler(AddressOf AppCommandEnded)
        AddHandler PrcDoc.LispWillStart, New LispWillStartEventHandler(AddressOf AppLspStarted)
        AddHandler PrcDoc.LispEnded, New EventHandler(AddressOf AppLspEnded)
        AddHandler PrcDoc.LispCancelled, New EventHandler(AddressOf AppLspEnded)
        AddHandler PrcDoc.Database.BeginSave, New Teigha.DatabaseServices.DatabaseIOEventHandler(AddressOf DocBeginSave)
        ' Database-level handlers: BeginSave does block update, logging and purging, and
        ' ObjectAppended collects objects to sink.
        AddHandler PrcDoc.Database.ObjectAppended, New Teigha.DatabaseServices.ObjectEventHandler(AddressOf ObjAppended)
        AddHandler PrcDoc.Editor.PointMonitor, New Bricscad.EditorInput.PointMonitorEventHandler(AddressOf HovCallBack)
        'GET CURRENT LAYER
        Using Ta As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Reads the active document's layer, which need not be PrcDoc when this is called from
            ' the Initialize loop or from DocCreated.
            CmdOid = Application.DocumentManager.MdiActiveDocument.Database.Clayer
            Ta.Commit()
        End Using
    End Sub

    'SAVE INITIAL LAYOUT
    Private Sub DocActivated(sender As Object, e As DocumentCollectionEventArgs)
        ' Kept only when layout switching is on. The value seeds LyoOld for the first save in
        ' LyoSwitched.
        If LayOut Then LyoOld = CStr(Application.GetSystemVariable("CTAB"))
    End Sub

    ''' <summary>
    ''' Runs before each save of any database that has handlers. The three tasks are independent,
    ''' and each is guarded by its own switch.
    ''' </summary>
    Private Sub DocBeginSave(sender As Object, e As Teigha.DatabaseServices.DatabaseIOEventArgs)
        'BUILT-IN LIBRARY UPDATE
        If BlkDus Then
            BlkDataLinkSup.UpdateDataSource()
        End If

        'APPEND LOG
        If LogMod Then
            For Each ForDoc As Document In DocCol
                ' The document is found by comparing its name with the target file name, ignoring
                ' case, so the log is written only when the save goes to the document's current
                ' file.
                If ForDoc.Name.ToUpper = e.FileName.ToUpper Then
                    Dim LogUsr As String = CStr(Application.GetSystemVariable("LOGINNAME"))
                    Dim LogDat As String = Format(Now, "Short Date") & " " & Format(Now, "Short Time")
                    Dim ActDbs As Database = ForDoc.Database
                    Using ActTra As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                        ' The GUID is read from the database itself, so it matches the keys used
                        ' by SavCol and DocDestroyed.
                        Dim CurGuid As String = ActDbs.FingerprintGuid
                        Dim ActSum As New Teigha.DatabaseServices.DatabaseSummaryInfoBuilder(ActDbs.SummaryInfo)
                        If Not LogLst.Contains(CurGuid) Then
                            ' The first logged save of a drawing in this session adds a custom
                            ' property named after the login and a date-time key, holding the
                            ' short date and time. Later saves in the same session overwrite that
                            ' value.
                            LogKey(CurGuid) = LogUsr & " (" & SupExtDateTime.DateTimeKey & ")"
                            ActSum.CustomPropertyTable.Add(LogKey(CurGuid), LogDat)
                            LogLst.Add(CurGuid)
                        Else
                            ActSum.CustomPropertyTable(LogKey(CurGuid)) = LogDat
                        End If
                        ' The builder copy is edited and then assigned back as a whole summary.
                        ' Only that assignment changes the database.
                        ActDbs.SummaryInfo = ActSum.ToDatabaseSummaryInfo
                        ActTra.Commit()
                        Exit For
                    End Using
                End If
            Next
        End If

        '   CHECK AND PURGE LOOP THREE TIME (PASS 1: FIRST LEVEL, PASS 2:SECOND LEVEL, PASS 3: SAFE MARGIN)
        If SavPur AndAlso sender Is Application.DocumentManager.MdiActiveDocument.Database Then
            ' Runs only when the saving database is, by reference, the active document's database.
            ' Each pass calls the same PurgeAll, so items freed by one pass can go in the next.
            For Loo As Int16 = 1 To 3
                SupExtEditor.PurgeAll(SupExtEditor.ActEdt)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Raised for new and opened documents. The steps after DocAddEvents run in a fixed order, and
    ''' the drawing's Lisp file is loaded last, after the system variables have been set.
    ''' </summary>
    Private Sub DocCreated(sender As Object, e As DocumentCollectionEventArgs)

        'INITIALIZE NEW CREATED DOCUMENT
        If Not e.Document Is Nothing Then
            ' Handlers come first, so the later steps already run with layer, save and sink
            ' handling in place for this document.
            DocAddEvents(e.Document)

            '*** REGISTER DATABLOCK RETOR ***

            If BlkDuo Then BlkDataLinkSup.UpdateAllBlocks()      'UPDATE ALL BLOCKS

            '*** UPDATE MTEXT ON OPEN DOCUMENT ***
            If UpdMtx Then MtxCmdUtils.ExtUpdAll()

            '*** REGISTER AUTOSAVE COUNT ***
            If SavDwg Then
                ' Keyed by FingerprintGuid, so reopening a drawing finds its old entry and resets
                ' it to 0 instead of adding a second one.
                If Not SavCol.ContainsKey(e.Document.Database.FingerprintGuid) Then         'KEY AND VALUE ADDITION FOR NEW DOCUMENT
                    SavCol.Add(e.Document.Database.FingerprintGuid, 0)
                Else
                    SavCol(e.Document.Database.FingerprintGuid) = 0                         'VALUE RESET FOR OPEN EXISTING DOCUMENT
                End If
            End If

            '*** REGISTER ZOOM EXTENTS ***
            If ZomExt Then SupExtEditor.ZoomExtents(SupExtEditor.ActEdt)

            '*** REGISTER DOCUMENT LINK ***
            If LnkDoc Then LinkSupport.UpdateLinked(LinkSupport.ObtainCollection(False), True)

            '***  LOAD EMBEDDED ALREMEX SYSTEM CONFIG VARIABLES ***
            Dim VarCfg As String  'SYSTEM VARIABLES FILE
            ' Each line holds a variable name and a value split on the character with code 166,
            ' and lines with one field are skipped. The text value is converted with
            ' Convert.ChangeType to the runtime type the variable currently returns, and passed as
            ' plain text when the current value is Nothing.
            If LodVar Then
                VarCfg = My.Application.Info.DirectoryPath & "/Data/toolpac.vsf"
                If File.Exists(VarCfg) Then
                    Dim FilStr As New IO.StreamReader(VarCfg, System.Text.Encoding.Default)
                    Dim RowTmp As String
                    Dim RowCol() As String
                    Using FilStr
                        While FilStr.Peek >= 0
                            RowTmp = FilStr.ReadLine
                            RowCol = RowTmp.Split(ChrW(166))
                            If RowCol.Length > 1 Then
                                Dim CurVal As Object = Application.GetSystemVariable(RowCol(0))
                                ' For example, a line with an integer variable and the text 35
                                ' turns 35 into the same integer type before SetSystemVariable, so
                                ' the host receives the type it already holds.
                                Application.SetSystemVariable(RowCol(0), If(CurVal Is Nothing, RowCol(1), System.Convert.ChangeType(RowCol(1), CurVal.GetType())))
                            End If
                        End While
                        FilStr.Close()
                    End Using
                End If
            End If

            '***  LOAD ALREMEX LISP SUPPORT FILE IF DWG EXISTS***
            Dim DwgFil As String    'LISP SUPPORT FILE
            If DwgLsp Then
                ' The Lisp path is the drawing's full name with its extension swapped, so plan.dwg
                ' gives plan.lsp in the same folder.
                DwgFil = System.IO.Path.ChangeExtension(SupExtEditor.FullName(SupExtEditor.ActEdt), ".lsp")
                ' No existence test is made here. Whatever LoadLisp does with a missing file
                ' decides the result.
                SupExtEditor.LoadLisp(DwgFil)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only the session list entry is removed. The LogKey entry stays and is overwritten if the
    ''' drawing is logged again.
    ''' </summary>
    Private Sub DocDestroyed(sender As Object, e As DocumentCollectionEventArgs)
        If LogMod Then
            If LogLst.Contains(e.Document.Database.FingerprintGuid) Then
                LogLst.Remove(e.Document.Database.FingerprintGuid)
            End If
        End If
    End Sub

    'CALLBACK ROUTINE FOR INQUIRY INFO HOVER TOOL
    Private Sub HovCallBack(sender As Object, e As PointMonitorEventArgs)
        ' Every point-monitor event tests the flag again, so hover can be switched through
        ' AppSupport.HovEna without detaching the handler.
        If AppSupport.HovEna = True Then    'SINGLE EVENT CONSUMER TO INSTANTIATE TRANSACTION MANAGER ONLY ONCE
            Try
                'GET PICKED HOVER ENTITY
                Dim PickEnt() As FullSubentityPath = e.Context.GetPickedEntities()
                ' Only the first picked path is used. With nothing picked, the tooltip is reset in
                ' the Else branch.
                If PickEnt.Length > 0 Then
                    ' The path's ObjectIds are read again below, first to size the index range and
                    ' then to fetch the chosen id.
                    Dim HovPth As FullSubentityPath = PickEnt(0)
                    'START OBJECT TRANSACTION
                    Using HovTra As Transaction = SupExtEditor.ActEdt.Document.TransactionManager.StartTransaction
                        'GET NEST OBJECT POSITION
                        Dim HovNes0 As Integer = 0
                        ' Index of the last id in the path, with index 0 being the first. For
                        ' example, a path of three ids gives HovNesX 2.
                        Dim HovNesX As Integer = PickEnt(0).GetObjectIds.Length - 1
                        Dim HovNesS As Integer = 0
                        ' Ctrl alone reverses the HovNes choice. With HovNes True, plain hovering
                        ' takes the last id and Ctrl takes the first; with HovNes False it is the
                        ' other way round. Ctrl held together with another modifier does not equal
                        ' Keys.Control and counts as plain hovering.
                        If System.Windows.Forms.Control.ModifierKeys = syswf.Keys.Control Then
                            HovNesS = IIf(AppSupport.HovNes = True, HovNes0, HovNesX)
                        Else
                            HovNesS = IIf(AppSupport.HovNes = True, HovNesX, HovNes0)
                        End If
                        'GET NEST OBJECID
                        Dim HovOid As ObjectId = HovPth.GetObjectIds(HovNesS)
                        'OBJECT FROM ObjectId
                        Dim HovRec As Entity = HovTra.GetObject(HovOid, OpenMode.ForRead, False, True)

                        '*** SELECT INQUIRY STRING BY OBJECTT TYPE ***
                        Dim HovStr As String = ""
                        ' Matching uses the exact runtime class name, so a derived type finds no
                        ' template and shows nothing. An AttributeReference, for example, does not
                        ' match the DBText case.
                        Select Case HovRec.GetType.Name

                            Case "Arc"
                                HovStr = AppSupport.HovArc
                            Case "BlockReference"
                                HovStr = AppSupport.HovIns
                            Case "Circle"
                                HovStr = AppSupport.HovCir
                            Case "Face"
                                HovStr = AppSupport.HovFac
                            Case "Line"
                                HovStr = AppSupport.HovLin
                            Case "Mline"
                                HovStr = AppSupport.HovMln
                            Case "MText"
                                HovStr = AppSupport.HovMtx
                            Case "DBPoint"
                                HovStr = AppSupport.HovPnt
                            Case "Polyline"
                                HovStr = AppSupport.HovLwp
                            Case "Polyline2d"
                                HovStr = AppSupport.HovPl2
                            Case "Polyline3d"
                                HovStr = AppSupport.HovPl3
                            Case "RasterImage"
                                HovStr = AppSupport.HovImg
                            Case "Solid3d"
                                HovStr = AppSupport.HovSo3
                            Case "Spline"
                                HovStr = AppSupport.HovSpl
                            Case "Table"
                                HovStr = AppSupport.HovTbl
                            Case "DBText"
                                HovStr = AppSupport.HovTxt
                        End Select

                        '*** SHOW INQUIRY STRING ***
                        If SupExtStrings.IsValid(HovStr) Then

                            ' Placeholders are replaced with String.Replace, so a token the type's
                            ' case does not fill stays in the text literally. Numbers formatted
                            ' with this pattern get three decimals, so 12.3456 shows as 12.346.
                            Dim HovCon As String = "0.000"      'HOVER FORMAT FOR REAL CONVERSION [BAU]

                            '   ENTITY GENERIC PROPERTIES TO DATA FROM COMMON TO ALL DB ENTITIES
                            HovStr = HovStr.Replace("<ObjType>", HovRec.GetType.Name)
                            ' These three tokens are filled for every template before the
                            ' type-specific ones.
                            HovStr = HovStr.Replace("<Color>", HovRec.Color.ColorName)
                            HovStr = HovStr.Replace("<Layer>", HovRec.Layer)

                            '   FILL INQUIRY STRING BY OBJECT TYPES
                            Select Case HovRec.GetType.Name
                                Case "Arc"
                                    Dim HovArc As Arc = HovRec
                                    HovStr = HovStr.Replace("<CenterX>", HovArc.Center.X.ToString(HovCon))
                                    HovStr = HovStr.Replace("<CenterY>", HovArc.Center.Y.ToString(HovCon))
                                    HovStr = HovStr.Replace("<CenterZ>", HovArc.Center.Z.ToString(HovCon))
                                    HovStr = HovStr.Replace("<StartX>", CType(HovArc, Curve).StartPoint.X.ToString(HovCon))
                                    HovStr = HovStr.Replace("<StartY>", CType(HovArc, Curve).StartPoint.Y.ToString(HovCon))
                                    HovStr = HovStr.Replace("<StartZ>", CType(HovArc, Curve).StartPoint.Z.ToString(HovCon))
                                    HovStr = HovStr.Replace("<EndX>", CType(HovArc, Curve).EndPoint.X.ToString(HovCon))
                                    HovStr = HovStr.Replace("<EndY>", CType(HovArc, Curve).EndPoint.Y.ToString(HovCon))
                                    HovStr = HovStr.Replace("<EndZ>", CType(HovArc, Curve).EndPoint.Z.ToString(HovCon))
                                    ' Arc angles are converted from radians to degrees and
                                    ' formatted by FmtDmsAng, while length-type values use the
                                    ' three-decimal pattern.
                                    HovStr = HovStr.Replace("<StartAngle>", SupGenFormat.FmtDmsAng(SupGenConvert.Rad2Deg(HovArc.StartAngle), 0))   'TOTAL ANGLE FLOATING POINT
                                    HovStr = HovStr.Replace("<EndAngle>", SupGenFormat.FmtDmsAng(SupGenConvert.Rad2Deg(HovArc.EndAngle), 0))       'TOTAL ANGLE FLOATING POINT
                                    HovStr = HovStr.Replace("<Radius>", HovArc.Radius.ToString(HovCon))
                                    HovStr = HovStr.Replace("<Diameter>", Format(HovArc.Radius * 2, HovCon))
                                    HovStr = HovStr.Replace("<TotalAngle>", SupGenFormat.FmtDmsAng(SupGenConvert.Rad2Deg(HovArc.TotalAngle), 0))
                                    HovStr = HovStr.Replace("<Length>", HovArc.Length.ToString(HovCon))

                                Case "BlockReference"
                                    Dim HovIns As BlockReference = HovRec
                                    ' The block name comes from the referenced block table record,
                                    ' opened in the same hover transaction.
                                    Dim InsBtr As BlockTableRecord = HovTra.GetObject(HovIns.BlockTableRecord, OpenMode.ForRead)
                                    HovStr = HovStr.Replace("<Name>", InsBtr.Name)
                                    HovStr = HovStr.Replace("<InsertX>", HovIns.Position.X.ToString(HovCon))
                                    HovStr = HovStr.Replace("<InsertY>", HovIns.Position.Y.ToString(HovCon))
                                    HovStr = HovStr.Replace("<InsertZ>", HovIns.Position.Z.ToString(HovCon))
                                    ' Rotation is shown as the raw stored value; it is not passed
                                    ' through Rad2Deg as the arc angles are.
                                    HovStr = HovStr.Replace("<Rotation>", HovIns.Rotation.ToString(HovCon))
                                    HovStr = HovStr.Replace("<XScale>", HovIns.ScaleFactors.X.ToString(HovCon))
                                    HovStr = HovStr.Replace("<YScale>", HovIns.ScaleFactors.Y.ToString(HovCon))
                                    HovStr = HovStr.Replace("<ZScale>", HovIns.ScaleFactors.Z.ToString(HovCon))

                                    ' InStr returns the 1-based position or 0, which VB reads as
                                    ' True or False. The attributes are therefore collected only
                                    ' when the template asks for them.
                                    If InStr(HovStr, "<AttrColl>") Then
                                        Dim AttStr As String = ""
                                        Dim InsCol As AttributeCollection = HovIns.AttributeCollection
                                        For Each InsAss As ObjectId In InsCol
                                            ' Opened through the ObjectId rather than through
                                            ' HovTra directly, inside the hover transaction's
                                            ' scope.
                                            Dim InsArf As AttributeReference = InsAss.GetObject(OpenMode.ForRead)
                                            ' A line break goes before every entry after the
                                            ' first, giving one Tag=Value pair per line.
                                            AttStr &= IIf(SupExtStrings.IsValid(AttStr), vbCrLf, "")
                                            AttStr &= InsArf.Tag & "=" & CType(InsArf, DBText).TextString
                                        Next
                                        ' An insert with no attributes replaces the token with an
                                        ' empty string.
                                        HovStr = HovStr.Replace("<AttrColl>", AttStr)
                                    End If

                                Case "Circle"
                                    Dim HovCir As Circle = HovRec
                                    HovStr = HovStr.Replace("<CenterX>", HovCir.Center.X.ToString(HovCon))
                                    HovStr = HovStr.Replace("<CenterY>", HovCir.Center.Y.ToString(HovCon))
                                    HovStr = HovStr.Replace("<CenterZ>", HovCir.Center.Z.ToString(HovCon))
                                    HovStr = HovStr.Replace("<Radius>", HovCir.Radius.ToString(HovCon))
                                    HovStr = HovStr.Replace("<Diameter>", Format(HovCir.Radius * 2, "0.000"))

                                Case "Face"
                                    Dim HovFac As Face = HovRec
                                    ' Faces expose only elevation range, taken from the Z values
                                    ' of their geometric extents.
                                    HovStr = HovStr.Replace("<MinElv>", CType(HovFac, Entity).GeometricExtents.MinPoint.Z.ToString(HovCon))
                                    HovStr = HovStr.Replace("<MaxElv>", CType(HovFac, Entity).GeometricExtents.MaxPoint.Z.ToString(HovCon))

                                Case "Line"
                                    Dim HovLin As Line = HovRec
                                    HovStr = HovStr.Replace("<StartX>", HovLin.StartPoint.X.ToString(HovCon))
                                    HovStr = HovStr.Replace("<StartY>", HovLin.StartPoint.Y.ToString(HovCon))
                                    HovStr = HovStr.Replace("<StartZ>", HovLin.StartPoint.Z.ToString(HovCon))
                                    HovStr = HovStr.Replace("<EndX>", HovLin.EndPoint.X.ToString(HovCon))
                                    HovStr = HovStr.Replace("<EndY>", HovLin.EndPoint.Y.ToString(HovCon))
                                    HovStr = HovStr.Replace("<EndZ>", HovLin.EndPoint.Z.ToString(HovCon))
                                    Dim LinAng As Double = SupGenMath.AngleMath(HovLin.StartPoint, HovLin.EndPoint)
                                    ' The same DistanceTo helper fills both tokens; only its last
                                    ' argument differs between them.
                                    HovStr = HovStr.Replace("<Length2D>", Format(SupExtPoint3d.DistanceTo(HovLin.StartPoint, HovLin.EndPoint, False), "0.000"))
                                    HovStr = HovStr.Replace("<Length3D>", Format(SupExtPoint3d.DistanceTo(HovLin.StartPoint, HovLin.EndPoint, True), "0.000"))
                                Case "Mline"
                                    Dim HovMln As Mline = HovRec
                                    HovStr = HovStr.Replace("<Closed>", HovMln.IsClosed.ToString)
                                    ' The justification value is cast to the enum so ToString
                                    ' gives its name instead of a number.
                                    HovStr = HovStr.Replace("<Justification>", CType(HovMln.Justification, Teigha.DatabaseServices.MlineJustification).ToString)
                                    HovStr = HovStr.Replace("<NumVertices>", HovMln.NumberOfVertices.ToString)
                                    HovStr = HovStr.Replace("<Scale>", HovMln.Scale.ToString(HovCon))

                                Case "MText"
                                    Dim HovMtx As MText = HovRec
                                    HovStr = HovStr.Replace("<Text>", HovMtx.Text)
                                    ' The cast gives the attachment point its enum name in the
                                    ' tooltip.
                                    HovStr = HovStr.Replace("<Attach>", CType(HovMtx.Attachment, AttachmentPoint).ToString)
                                    HovStr = HovStr.Replace("<Position>", HovMtx.Location.ToString)
                                    HovStr = HovStr.Replace("<Height>", HovMtx.TextHeight.ToString)
                                    HovStr = HovStr.Replace("<Width>", HovMtx.Width.ToString)

                                Case "DBPoint"
                                    Dim HovPnt As DBPoint = HovRec
                                    HovStr = HovStr.Replace("<NodeX>", HovPnt.Position.X.ToString(HovCon))
                                    HovStr = HovStr.Replace("<NodeY>", HovPnt.Position.Y.ToString(HovCon))
                                    HovStr = HovStr.Replace("<NodeZ>", HovPnt.Position.Z.ToString(HovCon))

                                Case "Polyline"
                                    Dim HovLwp As Polyline = HovRec
                                    HovStr = HovStr.Replace("<Area>", CType(HovLwp, Curve).Area.ToString(HovCon))
                                    HovStr = HovStr.Replace("<Closed>", HovLwp.Closed.ToString)
                                    HovStr = HovStr.Replace("<Elevation>", HovLwp.Elevation.ToString(HovCon))
                                    HovStr = HovStr.Replace("<HasBulges>", HovLwp.HasBulges.ToString)
                                    HovStr = HovStr.Replace("<HasWidth>", HovLwp.HasWidth.ToString)
                                    HovStr = HovStr.Replace("<IsPlanar>", CType(HovLwp, Entity).IsPlanar.ToString)
                                    ' The length is the distance at the end parameter, that is,
                                    ' along the whole curve, including any arcs.
                                    HovStr = HovStr.Replace("<Length2D>", Format(CType(HovLwp, Curve).GetDistanceAtParameter(CType(HovLwp, Curve).EndParam), "0.000"))
                                    HovStr = HovStr.Replace("<NumVertices>", HovLwp.NumberOfVertices.ToString)
                                    HovStr = HovStr.Replace("<PlineGen>", HovLwp.Plinegen.ToString)
                                    HovStr = HovStr.Replace("<Thickness>", HovLwp.Thickness.ToString(HovCon))
                                    HovStr = HovStr.Replace("<Width>", HovLwp.ConstantWidth.ToString(HovCon))

                                Case "Polyline2d"
                                    Dim HovPl2 As Polyline2d = HovRec
                                    HovStr = HovStr.Replace("<Area>", CType(HovPl2, Curve).Area.ToString(HovCon))
                                    HovStr = HovStr.Replace("<Closed>", HovPl2.Closed.ToString)
                                    HovStr = HovStr.Replace("<Elevation>", HovPl2.Elevation.ToString(HovCon))
                                    HovStr = HovStr.Replace("<Length2D>", Format(CType(HovPl2, Curve).GetDistanceAtParameter(CType(HovPl2, Curve).EndParam), "0.000"))
                                    HovStr = HovStr.Replace("<IsPlanar>", CType(HovPl2, Entity).IsPlanar.ToString)
                                    HovStr = HovStr.Replace("<Thickness>", HovPl2.Thickness.ToString(HovCon))

                                Case "Polyline3d"
                                    Dim HovPl3 As Polyline3d = HovRec
                                    HovStr = HovStr.Replace("<Area>", CType(HovPl3, Curve).Area.ToString(HovCon))
                                    HovStr = HovStr.Replace("<Closed>", HovPl3.Closed.ToString)
                                    HovStr = HovStr.Replace("<IsPlanar>", CType(HovPl3, Entity).IsPlanar.ToString)
                                    HovStr = HovStr.Replace("<Length2D>", Format(CType(HovPl3, Curve).GetDistanceAtParameter(CType(HovPl3, Curve).EndParam), "0.000"))
                                    HovStr = HovStr.Replace("<MinElv>", CType(HovPl3, Entity).GeometricExtents.MinPoint.Z.ToString(HovCon))
                                    HovStr = HovStr.Replace("<MaxElv>", CType(HovPl3, Entity).GeometricExtents.MaxPoint.Z.ToString(HovCon))

                                Case "RasterImage"
                                    Dim HovIma As RasterImage = HovRec
                                    ' The image definition is opened with openErased True, so its
                                    ' file details can be read even if the definition is erased.
                                    Dim ImaDef As RasterImageDef = HovTra.GetObject(HovIma.ImageDefId, OpenMode.ForRead, True)
                                    HovStr = HovStr.Replace("<Brightness>", HovIma.Brightness.ToString)
                                    HovStr = HovStr.Replace("<Clipped>", HovIma.IsClipped.ToString)
                                    HovStr = HovStr.Replace("<Contrast>", HovIma.Contrast.ToString)
                                    HovStr = HovStr.Replace("<Fade>", HovIma.Fade.ToString)
                                    HovStr = HovStr.Replace("<ScaleX>", HovIma.Scale.X.ToString)
                                    HovStr = HovStr.Replace("<ScaleY>", HovIma.Scale.Y.ToString)
                                    ' Brightness, contrast, fade, scale and transparency use their
                                    ' default ToString rather than the three-decimal pattern.
                                    HovStr = HovStr.Replace("<Transparent>", CType(HovIma, Entity).Transparency.ToString)

                                    HovStr = HovStr.Replace("<ActiveFile>", ImaDef.ActiveFileName)
                                    HovStr = HovStr.Replace("<ColorDepth>", ImaDef.ColorDepth.ToString)
                                    HovStr = HovStr.Replace("<FileType>", ImaDef.FileType)
                                    HovStr = HovStr.Replace("<Pixels>", ImaDef.Size.X.ToString & "x" & ImaDef.Size.Y.ToString)
                                    HovStr = HovStr.Replace("<SourceFile>", ImaDef.SourceFileName)

                                Case "Solid3d"
                                    Dim HovSo3 As Solid3d = HovRec
                                    HovStr = HovStr.Replace("<Area>", HovSo3.Area.ToString(HovCon))
                                    ' Point, vector and volume values use their default ToString,
                                    ' not the three-decimal pattern used for area.
                                    HovStr = HovStr.Replace("<Centroid>", HovSo3.MassProperties.Centroid.ToString)
                                    HovStr = HovStr.Replace("<MomentsOfIntertia>", HovSo3.MassProperties.MomentsOfIntertia.ToString)
                                    HovStr = HovStr.Replace("<PrincipalMoments>", HovSo3.MassProperties.PrincipalMoments.ToString)
                                    HovStr = HovStr.Replace("<ProductsOfIntertia>", HovSo3.MassProperties.ProductsOfIntertia.ToString)
                                    HovStr = HovStr.Replace("<RadiiOfGyration>", HovSo3.MassProperties.RadiiOfGyration.ToString)
                                    HovStr = HovStr.Replace("<Volume>", HovSo3.MassProperties.Volume.ToString)

                                Case "Spline"
                                    Dim HovSpl As Spline = HovRec
                                    HovStr = HovStr.Replace("<Area>", CType(HovSpl, Curve).Area.ToString(HovCon))
                                    HovStr = HovStr.Replace("<Closed>", CType(HovSpl, Curve).Closed.ToString)
                                    HovStr = HovStr.Replace("<HasFitData>", HovSpl.HasFitData.ToString)
                                    HovStr = HovStr.Replace("<IsPeriodic>", CType(HovSpl, Curve).IsPeriodic.ToString)
                                    HovStr = HovStr.Replace("<IsPlanar>", HovSpl.IsPlanar.ToString)
                                    HovStr = HovStr.Replace("<IsRational>", HovSpl.IsRational.ToString)
                                    HovStr = HovStr.Replace("<Length2D>", Format(CType(HovSpl, Curve).GetDistanceAtParameter(CType(HovSpl, Curve).EndParam), "0.000"))
                                    HovStr = HovStr.Replace("<MinElv>", CType(HovSpl, Entity).GeometricExtents.MinPoint.Z.ToString(HovCon))
                                    HovStr = HovStr.Replace("<MaxElv>", CType(HovSpl, Entity).GeometricExtents.MaxPoint.Z.ToString(HovCon))
                                    HovStr = HovStr.Replace("<NumControlPts>", HovSpl.NumControlPoints.ToString)
                                    HovStr = HovStr.Replace("<NumFitPts>", HovSpl.NumFitPoints.ToString)

                                Case "Table"
                                    Dim HovTbl As Table = HovRec
                                    ' Only the row and column counts are filled for tables; cell
                                    ' contents are not read.
                                    HovStr = HovStr.Replace("<Rows>", HovTbl.Rows.Count.ToString)
                                    HovStr = HovStr.Replace("<Cols>", HovTbl.Columns.Count.ToString)

                                Case "DBText"
                                    Dim HovTxt As DBText = HovRec
                                    'DBText
                                    HovStr = HovStr.Replace("<Text>", HovTxt.TextString)
                                    HovStr = HovStr.Replace("<Position>", HovTxt.Position.ToString)
                                    HovStr = HovStr.Replace("<Height>", HovTxt.Height.ToString)

                            End Select

                            ' The filled template is added to the cursor tooltip for this monitor
                            ' event only.
                            e.AppendToolTipText(HovStr)

                        End If
                    End Using
                Else
                    ' Appending an empty string is how an empty pick clears the previous tooltip
                    ' text.
                    e.AppendToolTipText("")  'NOTHING PICKED -> RESET HOVER
                End If
            Catch ex As System.Exception
                ' Any failure prints the message and stack trace to the command line, and the
                ' tooltip gets no text for that event.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.Message & ex.StackTrace, True)
            End Try

        End If
    End Sub

    'RESET REACTOR AFTER LAYER SWITCHING (CAD ONLY ISSUE)
    Private Sub LyoSwitched(sender As Object, e As Teigha.DatabaseServices.LayoutEventArgs)
        'RESTORE LAYER CONFIGURATION AT STARTUP
        Using LayMan As LayerStateManager = Application.DocumentManager.MdiActiveDocument.Database.LayerStateManager

            '*** DELETE OLD LAYOUT MEMORY SET ***
            If LyoEnd Then
                ' Example: switching from Layout1 to Model saves the current layers as state
                ' Layout1, replacing any older state of that name, then restores state Model if it
                ' exists. An empty LyoOld skips the save.
                If SupExtStrings.IsValid(LyoOld) Then
                    If LayMan.HasLayerState(LyoOld) Then LayMan.DeleteLayerState(LyoOld)        'CLEAN
                    LayMan.SaveLayerState(LyoOld, LayerStateMasks.All, ObjectId.Null)           'SAVE LAYER SET
                End If
            End If

            '*** RESTORE LAYOUT MEMORY SET ***
            If LyoBeg Then
                ' A restore failure is reported with a beep instead of stopping the handler, so
                ' LyoOld is still updated below.
                If LayMan.HasLayerState(e.Name) Then
                    Try
                        LayMan.RestoreLayerState(e.Name, ObjectId.Null, 0, LayerStateMasks.All)    'RESTORE LAYER SET
                    Catch ex As Teigha.Runtime.Exception
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> ToolPac Error Restoring [" & e.Name & "] !!!", True)
                        Beep()
                    End Try
                End If
            End If

        End Using

        ' Updated after both steps, so the save step at the next switch uses the layout being left
        ' at that time.
        LyoOld = e.Name     '   LAST USED LAYOUT

        '*** FIX LAYOUT REACTOR STOP ***
        If Application.GetSystemVariable("LAYOUTREGENCTL") = 0 Then         'REACTOR STOP
            ' When LAYOUTREGENCTL is 0, a REGENALL is queued. AppCommandStarted recognizes that
            ' command, clears the drawing and returns early.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> ToolPac Reactors Issuing REGENALL Command !!!", True)
            SupExtEditor.SendCommand(SupExtEditor.ActEdt, "_REGENALL" & vbCrLf, False, True, False)
        End If
    End Sub

    'VERIFY SOURCE APPENDED OBJECT TO MASK IT TO TRIGGER SINK
    Private Sub ObjAppended(sender As Object, e As Teigha.DatabaseServices.ObjectEventArgs)
        ' Fires for every object appended while the feature is on, including objects added by Lisp
        ' or by code. Only the type tests below decide what is collected.
        If AutSnk Then
            Dim CurMas As Boolean = False           'CHECK AUTO SINKSOLIDS REACTOR MASKING
            ' Objects already erased when appended are ignored, so they never reach the draw-order
            ' move.
            If e.DBObject.IsErased = False Then
                'SOLID OBJECT
                If TypeOf e.DBObject Is Solid Then
                    ' Solid here is the 2D solid entity class; Solid3d objects match none of the
                    ' three branches.
                    CurMas = AutSol
                ElseIf TypeOf e.DBObject Is RasterImage Then
                    CurMas = AutImg
                ElseIf TypeOf e.DBObject Is Hatch Then
                    CurMas = AutHat
                End If
                'ADD OBJECT TO SINK COLLECTION
                If CurMas = True Then
                    ' The handle value is kept as a Long and rebuilt into a Handle in
                    ' AppCommandEnded.
                    Dim CurSnk As Long = e.DBObject.ObjectId.Handle.Value       'MAKE SINK CONDITION COMPATIBLE WITH 32bit
                    ' A handle appended twice in one command is stored once, so the move receives
                    ' each id a single time.
                    If Not SnkCol.Contains(CurSnk) Then
                        SnkCol.Add(CurSnk)
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub

    ''' <summary>
    ''' Builds a new dictionary of three fixed string keys with integer values on every call, so
    ''' each caller gets its own copy.
    ''' </summary>
    Private Function UserMacList() As Dictionary(Of String, Integer)
        Dim MacLst As New Dictionary(Of String, Integer)
        MacLst.Add("0200000000A1", 681)
        MacLst.Add("0200000000A2", 686)
        MacLst.Add("0200000000A3", 693)
        Return MacLst
    End Function

End Class
