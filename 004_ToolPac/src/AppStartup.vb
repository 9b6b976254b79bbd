Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' AutoCAD add-in entry point. Initialize reads one switch per feature from the ToolPac registry
''' settings and attaches document, database, editor and layout event handlers. The private handlers
''' below then act on those switches. All state lives in instance fields shared by every open
''' document, so values such as the saved layer or the sink list describe whichever drawing raised
''' the most recent event.
''' </summary>
Public Class AppStartup
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

    ''' <summary>
    ''' Stays Nothing unless at least one reactor feature, DwgLsp or LodVar is enabled. DocBeginSave
    ''' walks this collection to find the drawing being saved.
    ''' </summary>
    Private DocCol As Autodesk.AutoCAD.ApplicationServices.DocumentCollection
    ''' <summary>
    ''' Set by LispWillStart and cleared by LispEnded or LispCancelled. While True, the command
    ''' handlers skip layer switching, sinking, save counting and layer restoring, so commands run
    ''' from a lisp routine are left alone.
    ''' </summary>
    Private LspAct As Boolean = False 'Flag Lisp Active
    Private AutSnk As Boolean = False 'Flag Automatic Sink Active
    Private AutSol As Boolean = False 'Flag Automatic Solid Sink Active
    Private AutImg As Boolean = False 'Flag Automatic Image Sink Active
    Private AutHat As Boolean = False 'Flag Automatic Hatch Sink Active
    ''' <summary>
    ''' Holds handle values rather than ObjectIds. ObjAppended fills it, every command start empties
    ''' it, and AppCommandEnded consumes it.
    ''' </summary>
    Private SnkCol As New List(Of Long) 'Collection of new objects for sink
    ''' <summary>
    ''' Checked by DocCreated, which refreshes all data blocks when a document is created.
    ''' </summary>
    Private BlkDuo As Boolean = False 'Flag Blocks -> Drawing Active
    ''' <summary>
    ''' Checked by DocBeginSave, which updates the data source before every save.
    ''' </summary>
    Private BlkDus As Boolean = False 'Flag Blocks -> Drawing Active
    Private CmdAct As Boolean = False 'Active Command Layer Modification
    ''' <summary>
    ''' Layer that was current before a command switched it. There is a single value for all
    ''' documents, written at command start and read back at command end.
    ''' </summary>
    Private CmdOid As ObjectId = ObjectId.Null 'Id current Command Layer
    ''' <summary>
    ''' Keys are command-name patterns tested with the Like operator and values are layer names,
    ''' both loaded from CmdLayer.dat.
    ''' </summary>
    Private CmdDic As New Dictionary(Of String, String) 'Dictionary Associate Command and Layer
    Private LnkDoc As Boolean = False 'Flag Update Link Doc Reactor Active
    Private LayOut As Boolean = False 'Flag Layout Switch Active
    Private LyoBeg As Boolean = False 'Flag Layout start switch Active
    Private LyoEnd As Boolean = False 'Flag Layout end switch Active
    ''' <summary>
    ''' Name of the layout being left on the next switch; LyoSwitched uses it as the name of the
    ''' layer state to save.
    ''' </summary>
    Private LyoOld As String = "" 'Variable Closing Layout
    Private LogMod As Boolean = False 'Flag Drawing Modification Log Active
    ''' <summary>
    ''' Fingerprints of drawings that already received a log entry in this session; DocDestroyed
    ''' removes the entry when the document closes.
    ''' </summary>
    Private LogLst As New List(Of String) 'List Fingerprint Drawings with Log
    Private SavDwg As Boolean = False 'Flag Save Drawing after # command
    Private SavCnt As Integer = 50 'Count for Save Drawing
    ''' <summary>
    ''' Keyed by database FingerprintGuid; each value counts command ends since the last automatic
    ''' save of that drawing.
    ''' </summary>
    Private SavCol As New Dictionary(Of String, Long) 'Collection of count save for drawings
    Private SavPur As Boolean = False 'Flag Automatic Save Purge Active
    Private LodVar As Boolean = False 'Flag Loading System Variables
    Private DwgLsp As Boolean = False 'Flag Loading Lisp File with dwg name
    Private UpdMtx As Boolean = False 'Flag Update Mtext
    Private ZomExt As Boolean = False 'Flag Zoom Extents

    Public Sub Initialize() Implements IExtensionApplication.Initialize

        'Add the ToolPac Home Path to the Support File Search Path
        Dim TpoHom As String = My.Application.Info.DirectoryPath
        ' A failure here only prints a message; startup carries on with registration and menu
        ' loading.
        Dim ResAdd As Boolean = SupExtEditor.SupportPathAdd(SupExtEditor.ActEdt, TpoHom)
        If Not ResAdd Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS>Unable to add ToolPac to the Support File Search Path !!!", True)

        'Register ToolPac Application for Autoloading
        Dim TpoDsc As String = My.Application.Info.Description
        Dim TpoDrc As String = My.Application.Info.DirectoryPath + "\"
        Dim TpoApp As String = TpoDrc + My.Application.Info.AssemblyName + ".dll"
        ' The autoload key is placed under the running product's key in HKEY_CURRENT_USER, so
        ' registration is per user and per product release.
        Dim TpoPath As String = SupExtEditor.ProductKeyFull(SupExtEditor.ActEdt) + "\Applications\ToolPac"

        ' The Description value serves as the test for an existing registration; a missing value
        ' yields Nothing and leads to a full registration.
        Dim RegTst As Object = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" + TpoPath, "Description", Nothing)

        If RegTst = Nothing Then
            Dim RegHnd As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(TpoPath)
            RegHnd.SetValue("DESCRIPTION", TpoDsc, Microsoft.Win32.RegistryValueKind.String)
            RegHnd.SetValue("LOADER", TpoApp, Microsoft.Win32.RegistryValueKind.String)
            ' In AutoCAD's demand-load registry values, LOADCTRLS 2 loads the module at startup
            ' and MANAGED 1 marks it as a .NET assembly.
            RegHnd.SetValue("LOADCTRLS", 2, Microsoft.Win32.RegistryValueKind.DWord)
            RegHnd.SetValue("MANAGED", 1, Microsoft.Win32.RegistryValueKind.DWord)
            RegHnd.Close()
            Dim EdtMsg As String = vbCr + "*** ToolPac Registered for Autoloading ***" + vbCrLf
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(EdtMsg)
        Else
            ' When already registered, only LOADER is compared, ignoring case. Moving the DLL to
            ' another folder therefore rewrites the path, while DESCRIPTION and the load flags are
            ' left as found.
            Dim RegHnd As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(TpoPath, True)
            If RegHnd.GetValue("LOADER").ToString.ToUpper <> TpoApp.ToUpper Then
                RegHnd.SetValue("LOADER", TpoApp, Microsoft.Win32.RegistryValueKind.String)
                Dim EdtMsg As String = vbCr + "*** ToolPac Autoloading Registration Updated ***" + vbCrLf
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(EdtMsg)
            End If
            RegHnd.Close()
        End If

        'Menu installation
        Dim AcoHdl As Object = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim MenNam As String = My.Application.Info.ProductName
        Dim MenFnd As Boolean = False
        ' Groups are matched by name ignoring case. The file loaded when no match is found is
        ' named after ProductName in the DLL folder, so the loaded group must carry the name
        ' ToolPac for this check to find it on the next start.
        For Each Item In AcoHdl.MenuGroups
            If Item.Name.ToUpper = "ToolPac".ToUpper Then
                MenFnd = True
                Exit For
            End If
        Next
        If Not MenFnd Then Autodesk.AutoCAD.ApplicationServices.Application.MenuGroups.Load(TpoDrc + MenNam + ".cuix")

        'Reactors
        Dim ReaCnt As Integer = 0

        'Auto Sink
        AutSnk = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaAutSnk", False))
        If AutSnk Then
            ' Each type flag is read only when the master switch is on; otherwise it keeps its
            ' False default and ObjAppended never collects that type.
            AutSol = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaAutSol", "0"))
            AutImg = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaAutImg", "0"))
            AutHat = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaAutHat", "0"))
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Auto Sink Reactors Initializing", True)
            ReaCnt += 1
        End If

        'Blocks > Drawing
        BlkDuo = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaBlkDuo", False))
        BlkDus = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaBlkDus", False))
        ' Either direction alone is enough to count. DocCreated checks BlkDuo and DocBeginSave
        ' checks BlkDus.
        If BlkDuo Or BlkDus Then 'Set Flags for Data Link Drawing and Blocks
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> DataBlocks Reactors Initializing", True)
            ReaCnt += 1
        End If

        'Command Layer Modification
        AppSupport.CmdLay = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaCmdLay", False))
        If AppSupport.CmdLay Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Command Layers Reactors Initializing", True)
            'Loading Command Layer
            Dim PthDat As String = My.Application.Info.DirectoryPath + "\Data\CmdLayer.dat"
            If System.IO.File.Exists(PthDat) Then
                Using DatRea As New StreamReader(PthDat, Encoding.Default)
                    ' Peek returns -1 at the end of the stream, which ends the loop.
                    While DatRea.Peek >= 0
                        Dim DatReq() As String = DatRea.ReadLine.Split("¦"c)
                        ' If a pattern appears twice, the first layer read for it is kept.
                        If Not CmdDic.ContainsKey(DatReq(0)) Then CmdDic.Add(DatReq(0), DatReq(1))
                    End While
                    DatRea.Close()
                End Using
                ReaCnt += 1
            End If
        End If

        'Layout switch control
        LayOut = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaLayOut", False))
        If LayOut Then
            LyoBeg = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaLayBeg", False))
            LyoEnd = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaLayEnd", False))
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Layout Switch Reactors Initializing", True)
            ' The layout switch handler is attached once to the global layout manager, not per
            ' document, and is added even when the document handlers below are not.
            AddHandler Autodesk.AutoCAD.DatabaseServices.LayoutManager.Current.LayoutSwitched, AddressOf LyoSwitched
            ReaCnt += 1
        End If

        'Drawing modification log
        LogMod = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaLogMod", False))
        If LogMod Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Log Modifications Reactors Initializing", True)
            ReaCnt += 1
        End If

        'Drawing save per command
        SavDwg = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaSavDwg", False))
        If SavDwg Then
            ' The threshold comes from settings with a default of 50. A value of 0 or less turns
            ' saving off in AppCommandEnded even when SavDwg is True.
            SavCnt = CInt(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaSavCnt", 50))
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Command Count Reactors Initializing", True)
            ReaCnt += 1
        End If

        'Automatic save purge
        SavPur = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaSavPur", False))
        If SavPur Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Save Purge Reactors Initializing", True)
            ReaCnt += 1
        End If

        'Automatic update Mtext
        UpdMtx = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaUpdMtx", False))
        If UpdMtx Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Mtext Update Reactors Initializing", True)
            ReaCnt += 1
        End If

        'Automatic zoom extents
        ZomExt = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "ReaZomExt", False))
        If ZomExt Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Zoom Extents Reactors Initializing", True)
            ReaCnt += 1
        End If

        'Set Flags for update linked document on current drawing
        LnkDoc = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LnkUpd", False))
        If LnkDoc Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Link Document Reactors Initializing", True)
            ReaCnt += 1
        End If

        'Inquiry hover reactors
        If SupExtRegistry.RegGetValue("ToolPac", "Hover", "HovIni", False) = True Then
            ' Hover settings live in a separate Hover section. HovNes decides which end of a
            ' nested pick path is shown without Ctrl, and HovEna gates every call of HovCallBack.
            AppSupport.HovNes = CBool(SupExtRegistry.RegGetValue("ToolPac", "Hover", "UseNes", True))
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Inquiry Hover Reactors Initializing", True)
            AppSupport.HovEna = True
            ReaCnt += 1
        End If

        'Loading lisp with file name and variable system
        DwgLsp = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "DwgLsp", False))
        LodVar = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LodVar", False))

        'Instantiate Global Reactors for all documents
        If ReaCnt > 0 Or DwgLsp Or LodVar Then
            DocCol = Application.DocumentManager
            ' Collection-level handlers cover later documents; DocCreated then attaches the
            ' per-document ones.
            AddHandler DocCol.DocumentToBeDestroyed, AddressOf DocDestroyed
            AddHandler DocCol.DocumentActivated, AddressOf DocActivated
            AddHandler DocCol.DocumentCreated, AddressOf DocCreated
            ' Documents already open at load time get their handlers here, because DocumentCreated
            ' will not fire for them.
            For Each Doc As Autodesk.AutoCAD.ApplicationServices.Document In DocCol
                DocAddEvents(Doc)
                ' Assigning through Item either adds the key or resets an existing one to 0.
                If SavDwg Then SavCol.Item(Doc.Database.FingerprintGuid) = 0
            Next
            ' Called directly with Nothing arguments so that LyoOld holds the current layout of
            ' the drawing active at load time, before any switch happens.
            DocActivated(Nothing, Nothing) 'Load for Initial Document
        End If

        ' Only the major and minor parts of the assembly version are shown.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> AlreMex ToolPac " + My.Application.Info.Version.Major.ToString + "." + My.Application.Info.Version.Minor.ToString + " (" + SupExtEditor.BitDepth(SupExtEditor.ActEdt).ToString + "bit) for " + SupExtEditor.ProductName(SupExtEditor.ActEdt) + " Loaded.", True)

    End Sub

    'HANDLERS REACTORS ----------------------------------------------------------------

    Private Sub AppCommandStarted(ByVal sender As Object, ByVal e As CommandEventArgs)

        'Clear Editor
        SnkCol.Clear()

        ' SnkCol was emptied just before, so only objects appended during this command are sunk
        ' when it ends. REGENALL clears temporary graphics through DrawClear and returns early, so
        ' no layer switch happens for it.
        If e.GlobalCommandName.ToUpper = "REGENALL" Then SupExtEditor.DrawClear(SupExtEditor.ActEdt) : Return

        'Reactor Change Layer for Command
        If Not LspAct AndAlso AppSupport.CmdLay Then
            ' Patterns are tried in dictionary order and the first Like match wins. For example, a
            ' key "*LINE" matches both LINE and PLINE.
            Dim NamCmd As String = ""
            For Each LayCmn As KeyValuePair(Of String, String) In CmdDic
                If e.GlobalCommandName Like LayCmn.Key Then NamCmd = LayCmn.Value : Exit For
            Next
            If Not String.IsNullOrEmpty(NamCmd) Then
                Dim DbsTmp As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using TrsTmp As Transaction = DbsTmp.TransactionManager.StartTransaction
                    ' The previous current layer is stored before it is replaced, so
                    ' AppCommandEnded can restore it. LayerCheckOidX supplies the ObjectId of the
                    ' named layer, which then becomes current.
                    CmdOid = DbsTmp.Clayer
                    DbsTmp.Clayer = GenOther.LayerCheckOidX(DbsTmp, TrsTmp, NamCmd)
                    TrsTmp.Commit()
                End Using
                ' Marks that a restore is pending; AppCommandEnded clears it after putting CmdOid
                ' back.
                CmdAct = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Shared by CommandEnded, CommandCancelled and CommandFailed, so sinking, counting and layer
    ''' restoring happen however the command finishes.
    ''' </summary>
    Private Sub AppCommandEnded(ByVal sender As Object, ByVal e As CommandEventArgs)

        ' All three sections are skipped while a lisp routine runs, matching the skip in
        ' AppCommandStarted.
        If Not LspAct Then

            'Automatic Placement Below
            If AutSnk AndAlso SnkCol.Count > 0 Then
                ' The collected handles are turned back into ObjectIds of the active database and
                ' moved to the bottom of the current space's draw order table. Regen then redraws
                ' so the new order is visible.
                Dim DbsTmp As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using TrsTmp As Transaction = DbsTmp.TransactionManager.StartTransaction
                    Using BtrTmp As BlockTableRecord = TrsTmp.GetObject(DbsTmp.CurrentSpaceId, OpenMode.ForWrite)
                        Using DwoTmp As DrawOrderTable = TrsTmp.GetObject(BtrTmp.DrawOrderTableId, OpenMode.ForWrite)
                            Dim OidCol As New ObjectIdCollection
                            ' GetObjectId with False only looks the handle up and does not create
                            ' an id; 0 is passed as the identifier argument.
                            For Each Lhd As Long In SnkCol : OidCol.Add(DbsTmp.GetObjectId(False, New Handle(Lhd), 0)) : Next
                            DwoTmp.MoveToBottom(OidCol)
                        End Using
                    End Using
                    TrsTmp.Commit()
                    SupExtEditor.ActEdt.Regen()
                End Using
            End If

            'Save Count reactor and save drawing section
            If SavDwg AndAlso SavCnt > 0 AndAlso SavCol.Count > 0 Then
                Dim DwgKey As String = Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
                If SavCol.ContainsKey(DwgKey) Then
                    ' With SavCnt 50 the counter goes from 0 to 50 over fifty command ends. At the
                    ' fifty-first, the check sees 50, the drawing is saved, and the value is set
                    ' to -1, which the increment below turns back into 0.
                    If SavCol.Item(DwgKey) >= SavCnt Then
                        ' An unnamed drawing is not saved. Its counter keeps rising past the
                        ' threshold, so the message box appears after every later command until
                        ' the drawing is saved with a name or the feature is disabled.
                        If SupExtEditor.Titled(SupExtEditor.ActEdt) Then
                            SupExtEditor.Save(SupExtEditor.ActEdt, Application.DocumentManager.MdiActiveDocument.Name)
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Command Count Reached, Drawing Saved !!!", True)
                            SavCol.Item(DwgKey) = -1
                        Else
                            Dim StrMsg As String = "Current drawing is unnamed,  " + vbCrLf + "save file or disable save by" + vbCrLf + "count in ToolPac config."
                            Dim StrTit As String = "ToolPac Save Command Count"
                            MsgBox(StrMsg, vbExclamation, StrTit)
                        End If
                    End If
                    SavCol.Item(DwgKey) += 1
                End If
            End If

            'Command Layer Modification
            If AppSupport.CmdLay AndAlso CmdAct Then
                Application.DocumentManager.MdiActiveDocument.Database.Clayer = CmdOid
                CmdAct = False
            End If

        End If

    End Sub
    ''' <summary>
    ''' Also bound to LispCancelled, so a cancelled routine releases the command handlers too.
    ''' </summary>
    Private Sub AppLspEnded(ByVal sender As Object, ByVal e As System.EventArgs)

        LspAct = False

    End Sub
    Private Sub AppLspStarted(ByVal sender As System.Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.LispWillStartEventArgs)

        LspAct = True

    End Sub
    ''' <summary>
    ''' Called once per document, either from Initialize for drawings already open or from
    ''' DocCreated. Command handlers are bound to the document, while save and append handlers are
    ''' bound to its database.
    ''' </summary>
    Private Sub DocAddEvents(ByVal PrcDoc As Autodesk.AutoCAD.ApplicationServices.Document)

        'Command and Database Reactors
        AddHandler PrcDoc.CommandWillStart, AddressOf AppCommandStarted
        ' Ended, cancelled and failed commands all share one handler.
        AddHandler PrcDoc.CommandEnded, AddressOf AppCommandEnded
        AddHandler PrcDoc.CommandCancelled, AddressOf AppCommandEnded
        AddHandler PrcDoc.CommandFailed, AddressOf AppCommandEnded
        AddHandler PrcDoc.LispWillStart, AddressOf AppLspStarted
        AddHandler PrcDoc.LispEnded, AddressOf AppLspEnded
        AddHandler PrcDoc.LispCancelled, AddressOf AppLspEnded
        AddHandler PrcDoc.Database.BeginSave, AddressOf DocBeginSave
        AddHandler PrcDoc.Database.ObjectAppended, AddressOf ObjAppended

        'Hover Window Reactor
        AddHandler PrcDoc.Editor.PointMonitor, AddressOf HovCallBack

        'Command Layer Modification
        Using TrsDoc As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Reads the current layer of the active document. The transaction from ActDbs only
            ' wraps this read.
            CmdOid = Application.DocumentManager.MdiActiveDocument.Database.Clayer
            TrsDoc.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Records CTAB on every activation, so the first layout switch in the newly active drawing
    ''' saves a layer state under the layout that was current on arrival.
    ''' </summary>
    Private Sub DocActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)

        'Save Layout Name for close event
        If LayOut Then LyoOld = CStr(GetSystemVariable("CTAB"))

    End Sub
    ''' <summary>
    ''' Runs in order: data source update, then log entry, then purge. The purge therefore happens
    ''' after the custom property has been written.
    ''' </summary>
    Private Sub DocBeginSave(ByVal sender As Object, ByVal e As DatabaseIOEventArgs)

        'Update external references before drawing save
        If BlkDus Then BlkDataLinkSup.UpdateDataSource()

        'Drawing Modification Log
        If LogMod Then
            For Each Doc As Autodesk.AutoCAD.ApplicationServices.Document In DocCol
                ' Finds the saved document by comparing its Name with e.FileName, ignoring case.
                ' If no document matches, no log entry is written.
                If Doc.Name.ToUpper = e.FileName.ToUpper Then
                    Dim LogInf As String = CStr(GetSystemVariable("LOGINNAME"))
                    ' Short Date and Short Time follow the current culture settings.
                    Dim LogDte As String = Format(Now, "Short Date") + " " + Format(Now, "Short Time")
                    Using TrsLog As Transaction = Doc.Database.TransactionManager.StartTransaction
                        Dim DbsKey As String = Doc.Database.FingerprintGuid
                        Dim SumBld As New DatabaseSummaryInfoBuilder(Doc.Database.SummaryInfo)
                        ' On the first save of this drawing in the session, a new custom property
                        ' is added, named after the login plus a DateTimeKey stamp and holding the
                        ' date and time. Later saves overwrite the value of the last property
                        ' enumerated.
                        If Not LogLst.Contains(DbsKey) Then
                            SumBld.CustomPropertyTable.Add(LogInf + " (" + SupExtDateTime.DateTimeKey(Nothing) + ")", LogDte)
                            LogLst.Add(DbsKey)
                        Else
                            Dim StrTmp As String = ""
                            ' The loop keeps only the final key enumerated; that key's value is
                            ' then replaced with the new date and time.
                            For Each Item As Object In SumBld.CustomPropertyTable
                                Dim DicEnt As DictionaryEntry = CType(Item, DictionaryEntry)
                                StrTmp = CStr(DicEnt.Key)
                            Next
                            SumBld.CustomPropertyTable.Item(StrTmp) = LogDte
                        End If
                        ' The builder works on a copy, so the summary must be assigned back to the
                        ' database before the save writes it.
                        Doc.Database.SummaryInfo = SumBld.ToDatabaseSummaryInfo
                        TrsLog.Commit()
                    End Using
                    Exit For
                End If
            Next
        End If

        'Purge Drawings for Save
        If SavPur Then
            ' Three purge passes, so items left unreferenced only after an earlier pass can be
            ' removed by a later one.
            For I As Int16 = 1 To 3
                SupExtEditor.PurgeAll(SupExtEditor.ActEdt)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Runs in this order for each new or opened document: attach handlers, refresh blocks, update
    ''' mtext, reset the save counter, zoom extents, update links, load system variables, then load
    ''' the matching lisp file.
    ''' </summary>
    Private Sub DocCreated(sender As Object, e As DocumentCollectionEventArgs)

        'Drawing Created Reactor
        If e.Document IsNot Nothing Then

            'Add Callback Global Reactors for new Document
            DocAddEvents(e.Document)

            'Automatic update blocks
            If BlkDuo Then BlkDataLinkSup.UpdateAllBlocks()

            'Automatic update mtext
            If UpdMtx Then MtxCmdUtils.ExtUpdAll()

            'Add Drawing to Save List
            If SavDwg Then
                ' The counter starts at 0. Reopening the same file gives the same fingerprint, so
                ' an existing entry is reset rather than added twice.
                If Not SavCol.ContainsKey(e.Document.Database.FingerprintGuid) Then
                    SavCol.Add(e.Document.Database.FingerprintGuid, 0)
                Else
                    SavCol.Item(e.Document.Database.FingerprintGuid) = 0
                End If
            End If

            'Automatic Zoom Extents
            If ZomExt Then SupExtEditor.ZoomExtents(SupExtEditor.ActEdt)

            'Update Linked Document
            If LnkDoc Then LinkSupport.UpdateLinked(LinkSupport.ObtainCollection(False), True)

            'Load System Variables
            If LodVar Then
                ' toolpac.vsf holds one variable name and value per line, separated by the broken
                ' bar. The value is passed to SetSystemVariable as a string, and the second field
                ' is read unconditionally.
                Dim PthDat As String = My.Application.Info.DirectoryPath + "\Data\toolpac.vsf"
                If System.IO.File.Exists(PthDat) Then
                    Using DatRea As New StreamReader(PthDat, Encoding.Default)
                        While DatRea.Peek >= 0
                            Dim DatReq() As String = DatRea.ReadLine.Split("¦"c)
                            SetSystemVariable(DatReq(0), DatReq(1))
                        End While
                        DatRea.Close()
                    End Using
                End If
            End If

            'Automatic load lisp with file name
            If DwgLsp Then SupExtEditor.LoadLisp(System.IO.Path.ChangeExtension(SupExtEditor.FullName(SupExtEditor.ActEdt), ".lsp"))

        End If

    End Sub
    ''' <summary>
    ''' Removing the fingerprint means that if the drawing is reopened in the same session, its
    ''' first save adds a fresh log entry.
    ''' </summary>
    Private Sub DocDestroyed(sender As Object, e As DocumentCollectionEventArgs)

        'Savings cancel for Dwg Log
        If LogMod AndAlso LogLst.Contains(e.Document.Database.FingerprintGuid) Then LogLst.Remove(e.Document.Database.FingerprintGuid)

    End Sub
    ''' <summary>
    ''' Fires as the cursor moves over the drawing; only the first picked path is used for the
    ''' tooltip.
    ''' </summary>
    Private Sub HovCallBack(sender As Object, e As PointMonitorEventArgs)

        If AppSupport.HovEna Then
            Try
                Dim FulPth() As FullSubentityPath = e.Context.GetPickedEntities()
                If FulPth.Length > 0 Then
                    Dim ObjFul As FullSubentityPath = FulPth(0)
                    Using TrsTmp As Transaction = SupExtEditor.ActEdt.Document.TransactionManager.StartTransaction
                        Dim NesIdx As Integer = 0
                        ' The pick path lists an id for each container level plus the picked
                        ' entity. For a line inside a block there are two ids: with HovNes True
                        ' the last one is shown without Ctrl and the first one with Ctrl; HovNes
                        ' False reverses this.
                        Dim TopIdx As Integer = ObjFul.GetObjectIds().Length - 1
                        Dim AccIdx As Integer = 0
                        ' Matches only when Control is the sole modifier held; Ctrl with Shift
                        ' counts as not pressed.
                        If System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Control Then
                            AccIdx = CInt(IIf(AppSupport.HovNes, NesIdx, TopIdx))
                        Else
                            AccIdx = CInt(IIf(AppSupport.HovNes, TopIdx, NesIdx))
                        End If
                        Dim PckEnt As ObjectId = ObjFul.GetObjectIds()(AccIdx)
                        ' Opened read-only, refusing erased objects and forcing the open on locked
                        ' layers.
                        Dim Ornt As Entity = TrsTmp.GetObject(PckEnt, OpenMode.ForRead, False, True)
                        Dim TipStr As String = ""
                        ' The template is chosen by the exact .NET type name. Any other type
                        ' leaves TipStr empty, so an empty tooltip is appended.
                        Select Case Ornt.GetType.Name
                            Case "Arc" : TipStr = AppSupport.HovArc
                            Case "BlockReference" : TipStr = AppSupport.HovIns
                            Case "Circle" : TipStr = AppSupport.HovCir
                            Case "Face" : TipStr = AppSupport.HovFac
                            Case "Line" : TipStr = AppSupport.HovLin
                            Case "Mline" : TipStr = AppSupport.HovMln
                            Case "MText" : TipStr = AppSupport.HovMtx
                            Case "DBPoint" : TipStr = AppSupport.HovPnt
                            Case "Polyline" : TipStr = AppSupport.HovLwp
                            Case "Polyline2d" : TipStr = AppSupport.HovPl2
                            Case "Polyline3d" : TipStr = AppSupport.HovPl3
                            Case "RasterImage" : TipStr = AppSupport.HovImg
                            Case "Solid3d" : TipStr = AppSupport.HovSo3
                            Case "Spline" : TipStr = AppSupport.HovSpl
                            Case "Table" : TipStr = AppSupport.HovTbl
                            Case "DBText" : TipStr = AppSupport.HovTxt
                        End Select
                        ' Templates use angle-bracket placeholders. ObjType, Color and Layer apply
                        ' to every type, the rest only to their own type, and a placeholder with
                        ' no match is left as typed.
                        If SupExtStrings.IsValid(TipStr) Then
                            ' Three decimals: a circle of radius 2.5 shows 2.500 for Radius and
                            ' 5.000 for Diameter.
                            Dim FrmNbr As String = "0.000"
                            TipStr = TipStr.Replace("<ObjType>", Ornt.GetType.Name)
                            TipStr = TipStr.Replace("<Color>", Ornt.Color.ColorName)
                            TipStr = TipStr.Replace("<Layer>", Ornt.Layer)
                            Select Case Ornt.GetType.Name
                                Case "Arc"
                                    Dim TmpArc As Arc = CType(Ornt, Arc)
                                    TipStr = TipStr.Replace("<CenterX>", TmpArc.Center.X.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<CenterY>", TmpArc.Center.Y.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<CenterZ>", TmpArc.Center.Z.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<StartX>", TmpArc.StartPoint.X.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<StartY>", TmpArc.StartPoint.Y.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<StartZ>", TmpArc.StartPoint.Z.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<EndX>", TmpArc.EndPoint.X.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<EndY>", TmpArc.EndPoint.Y.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<EndZ>", TmpArc.EndPoint.Z.ToString(FrmNbr))
                                    ' Angles are stored in radians, converted to degrees and
                                    ' formatted as degrees, minutes and seconds.
                                    TipStr = TipStr.Replace("<StartAngle>", SupGenFormat.FmtDmsAng(SupGenConvert.Rad2Deg(TmpArc.StartAngle), 0))
                                    TipStr = TipStr.Replace("<EndAngle>", SupGenFormat.FmtDmsAng(SupGenConvert.Rad2Deg(TmpArc.EndAngle), 0))
                                    TipStr = TipStr.Replace("<Radius>", TmpArc.Radius.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<Diameter>", Format((TmpArc.Radius * 2), FrmNbr))
                                    TipStr = TipStr.Replace("<TotalAngle>", SupGenFormat.FmtDmsAng(SupGenConvert.Rad2Deg(TmpArc.TotalAngle), 0))
                                    TipStr = TipStr.Replace("<Length>", TmpArc.Length.ToString(FrmNbr))
                                Case "BlockReference"
                                    Dim TmpBlk As BlockReference = CType(Ornt, BlockReference)
                                    Dim TmpBtr As BlockTableRecord = TrsTmp.GetObject(TmpBlk.BlockTableRecord(), OpenMode.ForRead)
                                    TipStr = TipStr.Replace("<Name>", TmpBtr.Name)
                                    TipStr = TipStr.Replace("<InsertX>", TmpBlk.Position.X.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<InsertY>", TmpBlk.Position.Y.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<InsertZ>", TmpBlk.Position.Z.ToString(FrmNbr))
                                    ' Rotation is written in radians with three decimals, unlike
                                    ' the arc angles above.
                                    TipStr = TipStr.Replace("<Rotation>", TmpBlk.Rotation.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<XScale>", TmpBlk.ScaleFactors.X.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<YScale>", TmpBlk.ScaleFactors.Y.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<ZScale>", TmpBlk.ScaleFactors.Z.ToString(FrmNbr))
                                    ' CInt(False) is 0 and InStr returns 0 when the text is
                                    ' absent. A template without <AttrColl> therefore skips the
                                    ' attribute walk and jumps straight to the append.
                                    If InStr(TipStr, "<AttrColl>") = CInt(False) Then GoTo LblTmp
                                    Dim AtrStr As String = ""
                                    For Each ObjTmp In TmpBlk.AttributeCollection
                                        Dim OidTmp As ObjectId = CType(ObjTmp, ObjectId)
                                        Dim AtrRef As AttributeReference = OidTmp.GetObject(OpenMode.ForRead)
                                        ' Each attribute becomes Tag=TextString, joined by line
                                        ' breaks. GetObject on the id uses the transaction already
                                        ' open.
                                        AtrStr = AtrStr + IIf(SupExtStrings.IsValid(AtrStr), vbCrLf, "") + AtrRef.Tag + "=" + AtrRef.TextString
                                    Next
                                    TipStr = TipStr.Replace("<AttrColl>", AtrStr)
                                Case "Circle"
                                    Dim TmpCrc As Circle = CType(Ornt, Circle)
                                    TipStr = TipStr.Replace("<CenterX>", TmpCrc.Center.X.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<CenterY>", TmpCrc.Center.Y.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<CenterZ>", TmpCrc.Center.Z.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<Radius>", TmpCrc.Radius.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<Diameter>", Format((TmpCrc.Radius * 2), "0.000"))
                                Case "Face"
                                    Dim TmpFac As Face = CType(Ornt, Face)
                                    TipStr = TipStr.Replace("<MinElv>", TmpFac.GeometricExtents.MinPoint.Z.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<MaxElv>", TmpFac.GeometricExtents.MaxPoint.Z.ToString(FrmNbr))
                                Case "Line"
                                    Dim TmpLin As Line = CType(Ornt, Line)
                                    TipStr = TipStr.Replace("<StartX>", TmpLin.StartPoint.X.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<StartY>", TmpLin.StartPoint.Y.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<StartZ>", TmpLin.StartPoint.Z.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<EndX>", TmpLin.EndPoint.X.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<EndY>", TmpLin.EndPoint.Y.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<EndZ>", TmpLin.EndPoint.Z.ToString(FrmNbr))
                                    Dim LinAng As Double = SupGenMath.AngleMath(TmpLin.StartPoint, TmpLin.EndPoint)
                                    ' The same DistanceTo helper fills <Length2D> when called with
                                    ' False and <Length3D> when called with True.
                                    TipStr = TipStr.Replace("<Length2D>", Format(SupExtPoint3d.DistanceTo(TmpLin.StartPoint, TmpLin.EndPoint, False), "0.000"))
                                    TipStr = TipStr.Replace("<Length3D>", Format(SupExtPoint3d.DistanceTo(TmpLin.StartPoint, TmpLin.EndPoint, True), "0.000"))
                                Case "Mline"
                                    Dim TmpMln As Mline = CType(Ornt, Mline)
                                    TipStr = TipStr.Replace("<Closed>", TmpMln.IsClosed.ToString)
                                    TipStr = TipStr.Replace("<Justification>", TmpMln.Justification.ToString)
                                    TipStr = TipStr.Replace("<NumVertices>", TmpMln.NumberOfVertices.ToString)
                                    TipStr = TipStr.Replace("<Scale>", TmpMln.Scale.ToString(FrmNbr))
                                Case "MText"
                                    Dim TmpMtx As MText = CType(Ornt, MText)
                                    TipStr = TipStr.Replace("<Text>", TmpMtx.Text)
                                    TipStr = TipStr.Replace("<Attach>", TmpMtx.Attachment.ToString)
                                    TipStr = TipStr.Replace("<Position>", TmpMtx.Location.ToString)
                                    TipStr = TipStr.Replace("<Height>", TmpMtx.TextHeight.ToString)
                                    TipStr = TipStr.Replace("<Width>", TmpMtx.Width.ToString)
                                Case "DBPoint"
                                    Dim TmpPnt As DBPoint = CType(Ornt, DBPoint)
                                    TipStr = TipStr.Replace("<NodeX>", TmpPnt.Position.X.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<NodeY>", TmpPnt.Position.Y.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<NodeZ>", TmpPnt.Position.Z.ToString(FrmNbr))
                                Case "Polyline"
                                    Dim TmpPol As Polyline = CType(Ornt, Polyline)
                                    TipStr = TipStr.Replace("<Area>", TmpPol.Area.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<Closed>", TmpPol.Closed.ToString)
                                    TipStr = TipStr.Replace("<Elevation>", TmpPol.Elevation.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<HasBulges>", TmpPol.HasBulges.ToString)
                                    TipStr = TipStr.Replace("<HasWidth>", TmpPol.HasWidth.ToString)
                                    TipStr = TipStr.Replace("<IsPlanar>", TmpPol.IsPlanar.ToString)
                                    ' The distance at EndParam is the full length along the
                                    ' polyline, bulge arcs included.
                                    TipStr = TipStr.Replace("<Length2D>", Format(TmpPol.GetDistanceAtParameter(TmpPol.EndParam), "0.000"))
                                    TipStr = TipStr.Replace("<NumVertices>", TmpPol.NumberOfVertices.ToString)
                                    TipStr = TipStr.Replace("<PlineGen>", TmpPol.Plinegen.ToString)
                                    TipStr = TipStr.Replace("<Thickness>", TmpPol.Thickness.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<Width>", TmpPol.ConstantWidth.ToString(FrmNbr))
                                Case "Polyline2d"
                                    Dim TmpPln2 As Polyline2d = CType(Ornt, Polyline2d)
                                    TipStr = TipStr.Replace("<Area>", TmpPln2.Area.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<Closed>", TmpPln2.Closed.ToString)
                                    TipStr = TipStr.Replace("<Elevation>", TmpPln2.Elevation.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<Length2D>", Format(TmpPln2.GetDistanceAtParameter(TmpPln2.EndParam), "0.000"))
                                    TipStr = TipStr.Replace("<IsPlanar>", TmpPln2.IsPlanar.ToString)
                                    TipStr = TipStr.Replace("<Thickness>", TmpPln2.Thickness.ToString(FrmNbr))
                                Case "Polyline3d"
                                    Dim TmpPln3 As Polyline3d = CType(Ornt, Polyline3d)
                                    TipStr = TipStr.Replace("<Area>", TmpPln3.Area.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<Closed>", TmpPln3.Closed.ToString)
                                    TipStr = TipStr.Replace("<IsPlanar>", TmpPln3.IsPlanar.ToString)
                                    TipStr = TipStr.Replace("<Length2D>", Format(TmpPln3.GetDistanceAtParameter(TmpPln3.EndParam), "0.000"))
                                    TipStr = TipStr.Replace("<MinElv>", TmpPln3.GeometricExtents.MinPoint.Z.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<MaxElv>", TmpPln3.GeometricExtents.MaxPoint.Z.ToString(FrmNbr))
                                Case "RasterImage"
                                    Dim TmpIms As RasterImage = CType(Ornt, RasterImage)
                                    ' The image definition is opened even if erased, so the file
                                    ' fields can still be read.
                                    Dim TmpRid As RasterImageDef = TrsTmp.GetObject(TmpIms.ImageDefId, OpenMode.ForRead, True)
                                    TipStr = TipStr.Replace("<Brightness>", TmpIms.Brightness.ToString)
                                    TipStr = TipStr.Replace("<Clipped>", TmpIms.IsClipped.ToString)
                                    TipStr = TipStr.Replace("<Contrast>", TmpIms.Contrast.ToString)
                                    TipStr = TipStr.Replace("<Fade>", TmpIms.Fade.ToString)
                                    TipStr = TipStr.Replace("<ScaleX>", TmpIms.Scale.X.ToString)
                                    TipStr = TipStr.Replace("<ScaleY>", TmpIms.Scale.Y.ToString)
                                    TipStr = TipStr.Replace("<Transparent>", TmpIms.Transparency.ToString)
                                    TipStr = TipStr.Replace("<ActiveFile>", TmpRid.ActiveFileName)
                                    TipStr = TipStr.Replace("<ColorDepth>", TmpRid.ColorDepth.ToString)
                                    TipStr = TipStr.Replace("<FileType>", TmpRid.FileType)
                                    TipStr = TipStr.Replace("<Pixels>", TmpRid.Size.X.ToString + "x" + TmpRid.Size.Y.ToString)
                                    TipStr = TipStr.Replace("<SourceFile>", TmpRid.SourceFileName)
                                Case "Solid3d"
                                    Dim TmpSl3 As Solid3d = CType(Ornt, Solid3d)
                                    TipStr = TipStr.Replace("<Area>", TmpSl3.Area.ToString(FrmNbr))
                                    ' Mass property values are written with their default
                                    ' ToString, without the three-decimal format.
                                    TipStr = TipStr.Replace("<Centroid>", TmpSl3.MassProperties.Centroid.ToString)
                                    TipStr = TipStr.Replace("<MomentsOfIntertia>", TmpSl3.MassProperties.MomentsOfIntertia.ToString)
                                    TipStr = TipStr.Replace("<PrincipalMoments>", TmpSl3.MassProperties.PrincipalMoments.ToString)
                                    TipStr = TipStr.Replace("<ProductsOfIntertia>", TmpSl3.MassProperties.ProductsOfIntertia.ToString)
                                    TipStr = TipStr.Replace("<RadiiOfGyration>", TmpSl3.MassProperties.RadiiOfGyration.ToString)
                                    TipStr = TipStr.Replace("<Volume>", TmpSl3.MassProperties.Volume.ToString)
                                Case "Spline"
                                    Dim TmpSpl As Spline = CType(Ornt, Spline)
                                    TipStr = TipStr.Replace("<Area>", TmpSpl.Area.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<Closed>", TmpSpl.Closed.ToString)
                                    TipStr = TipStr.Replace("<HasFitData>", TmpSpl.HasFitData.ToString)
                                    TipStr = TipStr.Replace("<IsPeriodic>", TmpSpl.IsPeriodic.ToString)
                                    TipStr = TipStr.Replace("<IsPlanar>", TmpSpl.IsPlanar.ToString)
                                    TipStr = TipStr.Replace("<IsRational>", TmpSpl.IsRational.ToString)
                                    TipStr = TipStr.Replace("<Length2D>", Format(TmpSpl.GetDistanceAtParameter(TmpSpl.EndParam), "0.000"))
                                    TipStr = TipStr.Replace("<MinElv>", TmpSpl.GeometricExtents.MinPoint.Z.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<MaxElv>", TmpSpl.GeometricExtents.MaxPoint.Z.ToString(FrmNbr))
                                    TipStr = TipStr.Replace("<NumControlPts>", TmpSpl.NumControlPoints.ToString)
                                    TipStr = TipStr.Replace("<NumFitPts>", TmpSpl.NumFitPoints.ToString)
                                Case "Table"
                                    Dim TmpTbl As Table = CType(Ornt, Table)
                                    TipStr = TipStr.Replace("<Rows>", TmpTbl.Rows.Count.ToString)
                                    TipStr = TipStr.Replace("<Cols>", TmpTbl.Columns.Count.ToString)
                                Case "DBText"
                                    Dim TmpDtx As DBText = CType(Ornt, DBText)
                                    TipStr = TipStr.Replace("<Text>", TmpDtx.TextString)
                                    TipStr = TipStr.Replace("<Position>", TmpDtx.Position.ToString)
                                    TipStr = TipStr.Replace("<Height>", TmpDtx.Height.ToString)
                            End Select
                        End If
' Reached both by falling through and by the GoTo from the attribute check, so exactly one text is
' appended per picked entity.
LblTmp:                 e.AppendToolTipText(TipStr)
                    End Using
                Else
                    ' Nothing under the cursor: an empty text is appended.
                    e.AppendToolTipText("")
                End If
            Catch ex As System.Exception
                ' Any exception prints its message and stack trace. Because this handler runs on
                ' every cursor move, a recurring error prints repeatedly.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.Message + ex.StackTrace, True)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' When a layout switch happens, the layer settings of the layout being left can be stored and
    ''' those of the arriving layout restored, each kept as a layer state named after its layout.
    ''' </summary>
    Private Sub LyoSwitched(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.LayoutEventArgs)

        'Layout Switch Reactor
        Using LayMng As LayerStateManager = Application.DocumentManager.MdiActiveDocument.Database.LayerStateManager
            If LyoEnd Then
                ' LyoOld is empty until DocActivated or a first switch sets it; in that case
                ' nothing is saved.
                If SupExtStrings.IsValid(LyoOld) Then
                    If LayMng.HasLayerState(LyoOld) Then LayMng.DeleteLayerState(LyoOld)
                    ' Any existing state of that name is deleted first, so the saved state always
                    ' reflects the settings at the moment of leaving.
                    LayMng.SaveLayerState(LyoOld, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle Or LayerStateMasks.CurrentViewport, ObjectId.Null)
                End If
            End If
            ' A restore happens only when a state named after the new layout exists, using the
            ' same mask set as the save. A failure is reported with a beep instead of stopping the
            ' switch.
            If LyoBeg AndAlso LayMng.HasLayerState(e.Name) Then
                Try
                    LayMng.RestoreLayerState(e.Name, ObjectId.Null, 0, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle Or LayerStateMasks.CurrentViewport)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf + "DS> ToolPac Error Restoring [" + e.Name + "] !!!", True)
                    Beep()
                End Try
            End If
        End Using
        ' Overwritten here so the next switch saves under the name of the layout just entered.
        LyoOld = e.Name 'Save Layout Name overwrite

        'Send REGENALL Command on multiple layout
        If GetSystemVariable("LAYOUTREGENCTL") = 0 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> ToolPac Reactors Issuing REGENALL Command !!!", True)
            SupExtEditor.SendCommand(SupExtEditor.ActEdt, "_REGENALL" + vbCrLf, False, True, False)
        End If

    End Sub
    ''' <summary>
    ''' Fires for every object appended to a database with attached handlers. Only non-erased 2D
    ''' Solid, RasterImage and Hatch objects are collected, each gated by its own flag.
    ''' </summary>
    Private Sub ObjAppended(ByVal sender As Object, e As ObjectEventArgs)

        If AutSnk Then
            Dim SnkFlg As Boolean = False
            If Not e.DBObject.IsErased Then
                If TypeOf e.DBObject Is Solid Then
                    SnkFlg = AutSol
                ElseIf TypeOf e.DBObject Is RasterImage Then
                    SnkFlg = AutImg
                ElseIf TypeOf e.DBObject Is Hatch Then
                    SnkFlg = AutHat
                End If
                If SnkFlg Then
                    ' The handle value is stored so AppCommandEnded can look the id up again;
                    ' duplicates are skipped.
                    Dim Lhd As Long = e.DBObject.ObjectId.Handle.Value
                    If Not SnkCol.Contains(Lhd) Then SnkCol.Add(Lhd)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Has no body; no handler attached in Initialize is detached here.
    ''' </summary>
    Public Sub Terminate() Implements IExtensionApplication.Terminate

    End Sub
    ''' <summary>
    ''' Builds a new dictionary on each call, holding three fixed string keys mapped to integers,
    ''' and returns it through the function name.
    ''' </summary>
    Private Function UserMacList() As Dictionary(Of String, Integer)

        UserMacList = New Dictionary(Of String, Integer)
        UserMacList.Add("989096B62C0C", 681)
        UserMacList.Add("70F1A15FD771", 686)
        UserMacList.Add("D481D77DF161", 693)

    End Function

End Class
