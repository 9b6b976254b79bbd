Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.IO
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices
Imports Bricscad.DatabaseServices
Imports Bricscad.Geometry
Imports Teigha.Runtime
Imports Bricscad.GraphicsInterface
Imports Teigha.Colors
Imports Teigha.GraphicsSystem
Imports Teigha.DatabaseServices

''' <summary>
''' Every member is Shared and is called directly by the host through its attribute, so the class
''' keeps no per-instance state. The only state it holds itself is the palette-set fields below.
''' Option strings, file lists and flags go to dialogs and helpers through shared members of
''' AppSupport and LinkSupport. Almost every command first calls AppLicense.SysLicValidate(0) and
''' does nothing more when that returns False.
''' </summary>
Public Class AppCommands

    ''' <summary>
    ''' Each palette set is built by its command on the first call and then kept in one of these
    ''' Shared fields for the rest of the session. Each field belongs to exactly one command: KeyNot
    ''' to AnnKeyNot, AttEva to BlkAttEva, DwgStr to DisFltDwg, KeyPal to DisFltKey, NumPal to
    ''' DisFltNum and OsnPal to DisFltOsn. A field that is Nothing means that palette has not been
    ''' built yet.
    ''' </summary>
    Private Shared KeyNot As Bricscad.Windows.PaletteSet
    Private Shared AttEva As Bricscad.Windows.PaletteSet
    Private Shared DwgStr As Bricscad.Windows.PaletteSet
    Private Shared KeyPal As Bricscad.Windows.PaletteSet
    Private Shared NumPal As Bricscad.Windows.PaletteSet
    Private Shared OsnPal As Bricscad.Windows.PaletteSet
    ''' <summary>
    ''' The pattern goes on: PikPal belongs to DisFltPik, RelPal to DisFltRel, LaySta to DisFltSta,
    ''' DwgHis to DwgHisDia, ImgBro to ImgLnkBro, LyoMgr to LyoMgrDia and DatEdt to ObjDatMgr.
    ''' Because the instance is stored, a second call reuses it rather than building another palette
    ''' set with the same GUID.
    ''' </summary>
    Private Shared PikPal As Bricscad.Windows.PaletteSet
    Private Shared RelPal As Bricscad.Windows.PaletteSet
    Private Shared LaySta As Bricscad.Windows.PaletteSet
    Private Shared DwgHis As Bricscad.Windows.PaletteSet
    Private Shared ImgBro As Bricscad.Windows.PaletteSet
    Private Shared LyoMgr As Bricscad.Windows.PaletteSet
    Private Shared DatEdt As Bricscad.Windows.PaletteSet

    <CommandMethod("TESTTP")>
    Public Shared Sub TESTTP()
    End Sub

    ''' <summary>
    ''' TPCLEAR runs without a license check and hands the clearing work to SupExtEditor.DrawClear
    ''' for the active editor.
    ''' </summary>
    <CommandMethod("TPCLEAR")>
    Public Shared Sub TPCLEAR()
        ' Every SupExtEditor helper in this class takes SupExtEditor.ActEdt as its first argument,
        ' so each call targets the editor that ActEdt holds at the moment of the call.
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
    End Sub

    ''' <summary>
    ''' TPCUI runs without a license check, so the menu can be reloaded whatever the validation
    ''' state is.
    ''' </summary>
    <CommandMethod("TPCUI")>
    Public Shared Sub TPCuiLod()
        ' The menu file is expected beside the assembly and named after the product. For product
        ' name P, the group P is unloaded and "<assembly folder>/P.cuix" is loaded.
        Dim DpaStr As String = My.Application.Info.DirectoryPath & "/"
        ' The trailing "/" is added on the line above. The load call therefore builds "<folder>/"
        ' + product name + ".cuix"; for product name P in folder F the path is "F/P.cuix".
        Dim CuiFil As String = My.Application.Info.ProductName

        ' Unloading first makes the following load read the .cuix file from disk again instead of
        ' keeping the group already loaded.
        Application.UnloadPartialMenu(CuiFil)
        Application.LoadPartialMenu(DpaStr & CuiFil & ".cuix")
    End Sub

    <CommandMethod("SupShoHlp")>
    Public Shared Sub SupShoHlp()
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "@index.htm")
    End Sub

    ''' <summary>
    ''' Hands a mailto URI to the operating system so the user's mail handler opens a new message;
    ''' no license check is made.
    ''' </summary>
    <CommandMethod("SupMaiPac")>
    Public Shared Sub SupMaiPac()
        Dim DotCor As String = "mailto:support@toolpac.example"
        ' Mono 6.8 finds the desktop's opener (xdg-open) for a link or a document but never starts it, so on
        ' Unix what Mono can't start goes to xdg-open by name.
        Try
            ' Process.Start with a bare URI leaves the choice of program to the system's handler
            ' for the scheme. The filter on the Catch means a Win32Exception on any platform other
            ' than Unix is not caught here and goes back to the host.
            Diagnostics.Process.Start(DotCor)
        Catch ex As System.ComponentModel.Win32Exception When Environment.OSVersion.Platform = PlatformID.Unix
            ' The URI is wrapped in double quotes so xdg-open receives it as a single argument.
            Diagnostics.Process.Start("xdg-open", """" & DotCor & """")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the About dialog modally, without a license check.
    ''' </summary>
    <CommandMethod("AboutToolPac")>
    Public Shared Sub AboutToolPac()
        Application.ShowModalDialog(New AppAbout())
    End Sub

    ''' <summary>
    ''' Lisp code can call this to test whether the assembly is loaded. ArgBuf is ignored, and every
    ''' call returns a one-element buffer holding type code 5021 with the value True.
    ''' </summary>
    <LispFunctionAttribute("dstp_loaded")>
    Public Shared Function dstp_loaded(ByVal ArgBuf As ResultBuffer) As ResultBuffer
        ' VarVal(0) declares a one-element array (upper bound 0), which ResultBuffer's constructor
        ' takes here. dstp_echoline, dstp_isvalid and dstp_showhelp use the same three-line
        ' pattern to return their fixed values.
        Dim VarVal(0) As TypedValue
        VarVal(0) = New TypedValue(5021, True)
        Return New ResultBuffer(VarVal)
    End Function

    <LispFunctionAttribute("dstp_echoline")>
    Public Shared Function dstp_echoline(ByVal ArgBuf As ResultBuffer) As ResultBuffer
        ' Needs at least one argument. Only args(0) is read, and its Value goes through ToString,
        ' so a number or other typed value is echoed in its string form and any extra arguments
        ' are ignored.
        Dim args As Array = ArgBuf.AsArray()
        Dim VarStr As String : Dim VarAtt As TypedValue = args.GetValue(0)
        VarStr = VarAtt.Value.ToString
        ' vbCrLf is put in front so the text starts on a fresh command-line row instead of running
        ' on after the current prompt. The result returned below does not depend on what
        ' EchoString does.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf & VarStr, True)
        Dim VarVal(0) As TypedValue
        VarVal(0) = New TypedValue(5021, True)
        Return New ResultBuffer(VarVal)
    End Function

    <LispFunctionAttribute("dstp_isvalid")>
    Public Shared Function dstp_isvalid(ByVal ArgBuf As ResultBuffer) As ResultBuffer
        ' Exposes the same SysLicValidate(0) call that gates the commands. A valid license gives
        ' type code 5021 with True; anything else gives type code 5019 with False, so Lisp gets
        ' two distinct results.
        If AppLicense.SysLicValidate(0) = True Then
            Dim VarVal(0) As TypedValue
            VarVal(0) = New TypedValue(5021, True)
            Return New ResultBuffer(VarVal)
        Else
            Dim VarVal(0) As TypedValue
            VarVal(0) = New TypedValue(5019, False)
            Return New ResultBuffer(VarVal)
        End If
    End Function

    ''' <summary>
    ''' Lisp-callable multi-file picker taking (title), (title ext) or (title folder ext). With one
    ''' argument, or any count other than 2 or 3, the extension stays "*" and no starting folder is
    ''' set. It returns the path of a temporary file listing the selection, or String.Empty when the
    ''' dialog is not closed with OK.
    ''' </summary>
    <LispFunctionAttribute("dstp_getfilem")>
    Public Shared Function dstp_getfilem(ByVal ArgBuf As ResultBuffer) As String
        Dim args As Array = ArgBuf.AsArray()
        Dim VarTit As String : Dim VarAtt As TypedValue = args.GetValue(0)
        VarTit = VarAtt.Value.ToString : Dim VarPat As String = ""
        ' With the default "*" the filter built below becomes "*.*|*.*".
        Dim VarExt As String = "*"
        If args.Length = 2 Then
            Dim VarAtt02 As TypedValue = args.GetValue(1)
            VarExt = VarAtt02.Value.ToString
        ElseIf args.Length = 3 Then
            Dim VarAt02 As TypedValue = args.GetValue(1)
            Dim VarAt03 As TypedValue = args.GetValue(2)
            ' In the three-argument form the folder slot may hold Nothing. VarPat then stays "",
            ' which fails the IsValid check below, so the dialog opens at its own default folder.
            If VarAt02.Value Is Nothing = False Then VarPat = VarAt02.Value.ToString
            VarExt = VarAt03.Value.ToString
        End If
        Dim VarRes As New ResultBuffer
        Dim FileDialog As New OpenFileDialog
        FileDialog.Title = VarTit
        ' A starting folder is applied only when SupExtStrings.IsValid accepts it.
        If SupExtStrings.IsValid(VarPat) = True Then FileDialog.InitialDirectory = VarPat
        ' The same text serves as the filter's description and its pattern. Extension "dwg" gives
        ' "*.dwg|*.dwg". The extension is expected without a dot: ".dwg" would produce "*..dwg".
        FileDialog.Filter = "*." & VarExt & "|*." & VarExt
        ' With Multiselect on, FileNames may hold several paths, and all of them are written to
        ' the temporary file below.
        FileDialog.Multiselect = True
        Dim Result As DialogResult = FileDialog.ShowDialog()
        If Result = DialogResult.OK Then
            ' GetTempFileName creates a new, uniquely named empty file in the user's temp folder
            ' and returns its path. The writer opens it with append False. Nothing in this method
            ' deletes the file afterwards; it stays on disk for the Lisp caller.
            Dim TmpFil As String = Path.GetTempFileName
            Using SW As New StreamWriter(TmpFil, False, System.Text.Encoding.Default)
                ' File layout: the first line is the count, then one full path per line in
                ' FileNames order. Picking two drawings writes "2" followed by the two paths, so a
                ' reader can loop for the stated count. The text is written in Encoding.Default,
                ' so the reader must decode with the same encoding for paths with non-ASCII
                ' characters.
                SW.WriteLine(FileDialog.FileNames.Length)
                For Each FilStr As String In FileDialog.FileNames
                    SW.WriteLine(FilStr)
                Next
                SW.Close()
            End Using
            Return TmpFil
        Else
            ' The caller can tell "nothing picked" from a result by the empty string; no temporary
            ' file is created on this path.
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Lisp-callable folder picker taking (title) or (title start-folder). It returns the chosen
    ''' folder, or "" when the dialog is not confirmed with OK. Any argument count other than 2
    ''' leaves the starting folder unset.
    ''' </summary>
    <LispFunctionAttribute("dstp_getfolder")>
    Public Shared Function dstp_getfolder(ByVal ArgBuf As ResultBuffer) As String
        Dim FolSel As String = ""

        Dim args As Array = ArgBuf.AsArray()
        Dim VarTit As String : Dim VarAtt As TypedValue = args.GetValue(0)
        VarTit = VarAtt.Value.ToString : Dim VarPat As String = ""
        If args.Length = 2 Then
            Dim VarAt02 As TypedValue = args.GetValue(1)
            VarPat = VarAt02.Value.ToString
        End If
        Dim FolDialog As New FolderBrowserDialog
        ' Hiding the new-folder button keeps the user from creating a folder from inside this
        ' dialog.
        FolDialog.ShowNewFolderButton = False
        ' The description reads the first argument again rather than VarTit; both hold the same
        ' text.
        FolDialog.Description = VarAtt.Value.ToString
        ' Setting SelectedPath before ShowDialog makes the dialog open with that folder selected.
        ' A start string that IsValid rejects is skipped.
        If SupExtStrings.IsValid(VarPat) = True Then FolDialog.SelectedPath = VarPat

        Dim Result As DialogResult = FolDialog.ShowDialog()
        If Result = DialogResult.OK Then
            FolSel = FolDialog.SelectedPath
        End If

        ' FolSel keeps its "" starting value when the dialog is cancelled, so the Lisp side
        ' receives an empty string.
        Return FolSel
    End Function

    ''' <summary>
    ''' Returns one entry per installed font family from System.Drawing, each paired with type code
    ''' 5005, in the order FontFamily.Families lists them. ArgBuf is ignored. If no families are
    ''' listed the buffer comes back empty.
    ''' </summary>
    <LispFunctionAttribute("dstp_getfonts")>
    Public Shared Function dstp_getfonts(ByVal ArgBuf As ResultBuffer) As ResultBuffer
        Dim VarRes As New ResultBuffer
        For Each Objs As FontFamily In FontFamily.Families
            VarRes.Add(New TypedValue(5005, Objs.Name))
        Next
        Return VarRes
    End Function

    ''' <summary>
    ''' Lisp-callable help: shows the topic named by the first argument after removing ".htm", then
    ''' returns the fixed True result whatever ShowHelp did.
    ''' </summary>
    <LispFunctionAttribute("dstp_showhelp")>
    Public Shared Function dstp_showhelp(ByVal ArgBuf As ResultBuffer) As ResultBuffer
        Dim args As Array = ArgBuf.AsArray()
        Dim VarHep As String : Dim VarAtt As TypedValue = args.GetValue(0)
        VarHep = VarAtt.Value.ToString
        ' Replace removes every occurrence of ".htm", not only a trailing one. "page.htm" becomes
        ' "page", and "page.html" becomes "pagel".
        VarHep = VarHep.Replace(".htm", "")
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, VarHep)
        Dim VarVal(0) As TypedValue
        VarVal(0) = New TypedValue(5021, True)
        Return New ResultBuffer(VarVal)
    End Function

    ''' <summary>
    ''' Opens the GenTextEdit dialog filled with the first argument's text and returns the box's
    ''' text once the dialog closes. The dialog result is not examined, so the returned text is
    ''' whatever the box holds at close, whichever way the dialog was closed.
    ''' </summary>
    <LispFunctionAttribute("dstp_textedit")>
    Public Shared Function dstp_textedit(ByVal ArgBuf As ResultBuffer) As String
        Dim args As Array = ArgBuf.AsArray()
        Dim VarVal As TypedValue = args.GetValue(0)
        Dim DiaBox As New GenTextEdit
        DiaBox.TxtBox.Text = VarVal.Value.ToString()
        Application.ShowModalDialog(DiaBox)
        Return DiaBox.TxtBox.Text
    End Function

    ''' <summary>
    ''' From here most commands follow one shape: validate the license, then call one helper method
    ''' or show one modal dialog, which does all prompting and drawing. The validation runs on every
    ''' invocation, not once at load, so a license change takes effect on the next command.
    ''' Exceptions to the shape are noted where they occur.
    ''' </summary>
    <CommandMethod("AnnAliSeg")>
    Public Shared Sub AnnAliSeg()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.AlignSegment()
    End Sub

    ''' <summary>
    ''' Application.ShowModalDialog blocks the command until the dialog closes, so anything placed
    ''' after it in a command runs only after the user is done with the dialog.
    ''' </summary>
    <CommandMethod("AnnBakMsk")>
    Public Shared Sub AnnBakMsk()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New AnnBackMask())
    End Sub

    <CommandMethod("AnnCpyClp")>
    Public Shared Sub AnnCpyClp()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.CopyClip()
    End Sub

    <CommandMethod("AnnChgCas")>
    Public Shared Sub AnnChgCas()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.CaseChange()
    End Sub

    <CommandMethod("AnnChgTxt")>
    Public Shared Sub AnnChgTxt()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.EditContents()
    End Sub

    <CommandMethod("AnnCntOcc")>
    Public Shared Sub AnnCntOcc()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.CountOccurances()
    End Sub

    <CommandMethod("AnnCntWrd")>
    Public Shared Sub AnnCntWrd()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.CountWords()
    End Sub

    ''' <summary>
    ''' The block form of If used here behaves the same as the single-line form elsewhere: the
    ''' dialog opens only when validation returns True.
    ''' </summary>
    <CommandMethod("AnnEdtMul")>
    Public Shared Sub AnnEdtMul()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New AnnEditMulti())
        End If
    End Sub

    <CommandMethod("AnnFndLin")>
    Public Shared Sub AnnFndLin()
        If AppLicense.SysLicValidate(0) = True Then
            AnnCmdUtils.FindWithLine()
        End If
    End Sub

    <CommandMethod("AnnFndRep")>
    Public Shared Sub AnnFndRep()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New AnnFindReplace())
        End If
    End Sub

    <CommandMethod("AnnGenNot")>
    Public Shared Sub AnnGenNot()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New AnnGenNotes())
        End If
    End Sub

    <CommandMethod("AnnHndCpy")>
    Public Shared Sub AnnHndCpy()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.HandleCopy()
    End Sub

    <CommandMethod("AnnHndPst")>
    Public Shared Sub AnnHndPst()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.HandlePaste()
    End Sub

    <CommandMethod("AnnIncCpy")>
    Public Shared Sub AnnIncCpy()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.IncrementCopy()
    End Sub

    <CommandMethod("AnnIncFil")>
    Public Shared Sub AnnIncFil()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New AnnIncrFill())
        End If
    End Sub

    ''' <summary>
    ''' The first call builds the palette set, adds a new AnnKeyNotes control under the name
    ''' "AnnKeyNot" and sets the minimum size; every call then sets Visible. Later calls skip the
    ''' build, so the same control instance, with whatever state it holds, is shown again.
    ''' </summary>
    <CommandMethod("AnnKeyNot")>
    Public Shared Sub AnnKeyNot()
        If AppLicense.SysLicValidate(0) = True Then
            If KeyNot Is Nothing Then
                ' The name and GUID passed here identify the palette set to the host. Keeping the
                ' instance in KeyNot avoids building a second set with the same GUID.
                KeyNot = New Bricscad.Windows.PaletteSet("AnnKeyNot", New Guid("F244E4F4-A630-41C0-867E-7E6999DBEE59"))
                Dim KeyUse As New AnnKeyNotes
                KeyNot.Add("AnnKeyNot", KeyUse)
                ' Sets the smallest size, 200 by 500, that the palette can be given.
                KeyNot.MinimumSize = New Size(200, 500)
            End If
            ' Visible is set on every call, so running the command again brings back a palette the
            ' user has closed, without rebuilding it.
            KeyNot.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Each AnnNum command reaches a different AnnCmdUtils method (NumericConv, NumericDec,
    ''' NumericEval, NumericFactor); AnnNumWrd below opens a dialog instead.
    ''' </summary>
    <CommandMethod("AnnNumCnv")>
    Public Shared Sub AnnNumCnv()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.NumericConv()
    End Sub

    <CommandMethod("AnnNumDec")>
    Public Shared Sub AnnNumDec()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.NumericDec()
    End Sub

    <CommandMethod("AnnNumEva")>
    Public Shared Sub AnnNumEva()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.NumericEval()
    End Sub

    <CommandMethod("AnnNumFac")>
    Public Shared Sub AnnNumFac()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.NumericFactor()
    End Sub

    <CommandMethod("AnnNumWrd")>
    Public Shared Sub AnnNumWrd()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New AnnNumWords())
        End If
    End Sub

    <CommandMethod("AnnPreSuf")>
    Public Shared Sub AnnPreSuf()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.PrefixSuffix()
    End Sub

    <CommandMethod("AnnRedAlo")>
    Public Shared Sub AnnRedAlo()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.ReadAloud()
    End Sub

    <CommandMethod("AnnStyDis")>
    Public Shared Sub AnnStyDis()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.StyleDisEmbed()
    End Sub

    ''' <summary>
    ''' The style commands are split: AnnStyDis calls a helper directly, while AnnStyMrg opens the
    ''' AnnStyleMerge dialog.
    ''' </summary>
    <CommandMethod("AnnStyMrg")>
    Public Shared Sub AnnStyMrg()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New AnnStyleMerge())
        End If
    End Sub

    <CommandMethod("AnnEncTxt")>
    Public Shared Sub AnnEncTxt()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New AnnEncrypt())
        End If
    End Sub

    <CommandMethod("AnnStrCod")>
    Public Shared Sub AnnStrCod()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New AnnStripCodes())
        End If
    End Sub

    <CommandMethod("AnnMinSiz")>
    Public Shared Sub AnnMinSiz()
        If AppLicense.SysLicValidate(0) = True Then AnnCmdUtils.SetMinSize()
    End Sub

    ''' <summary>
    ''' The dimension commands: DimObjJoi and DimOvrFlg call DimCmdUtils directly, while DimOvrAdd
    ''' and DimStyRep open the DimOverride and DimReport dialogs.
    ''' </summary>
    <CommandMethod("DimObjJoi")>
    Public Shared Sub DimObjJoi()
        If AppLicense.SysLicValidate(0) = True Then DimCmdUtils.JoinTwoDims()
    End Sub

    <CommandMethod("DimOvrAdd")>
    Public Shared Sub DimOvrAdd()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New DimOverride())
        End If
    End Sub

    <CommandMethod("DimOvrFlg")>
    Public Shared Sub DimOvrFlg()
        If AppLicense.SysLicValidate(0) = True Then DimCmdUtils.FlagOverride()
    End Sub

    <CommandMethod("DimStyRep")>
    Public Shared Sub DimStyRep()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New DimReport())
        End If
    End Sub

    ''' <summary>
    ''' The field commands: AnnFldAdd and AnnFldEdt open dialogs, and AnnFldFnd and AnnFldUpd call
    ''' FldCmdUtils.
    ''' </summary>
    <CommandMethod("AnnFldAdd")>
    Public Shared Sub AnnFldAdd()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New FldLabelObj)
    End Sub

    ''' <summary>
    ''' Shows only a warning message box titled "ToolPac" and changes nothing in the drawing; no
    ''' license check is made first.
    ''' </summary>
    <CommandMethod("AnnFldDel")>
    Public Shared Sub AnnFldDel()
        MsgBox("CAD engine does not support this function.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ToolPac")
    End Sub

    <CommandMethod("AnnFldEdt")>
    Public Shared Sub AnnFldEdt()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New FldEditor)
    End Sub

    <CommandMethod("AnnFldFnd")>
    Public Shared Sub AnnFldFnd()
        If AppLicense.SysLicValidate(0) = True Then FldCmdUtils.FindLink()
    End Sub

    <CommandMethod("AnnFldUpd")>
    Public Shared Sub AnnFldUpd()
        If AppLicense.SysLicValidate(0) = True Then FldCmdUtils.UpdateAll()
    End Sub

    ''' <summary>
    ''' The Mtx commands each call one MtxCmdUtils method. The six MtxExt commands are separate
    ''' entry points into the Ext* methods, and each checks the license on its own.
    ''' </summary>
    <CommandMethod("MtxModCmd")>
    Public Shared Sub MtxModCmd()
        If AppLicense.SysLicValidate(0) = True Then MtxCmdUtils.Modify()
    End Sub

    <CommandMethod("MtxJoiLin")>
    Public Shared Sub MtxJoiLin()
        If AppLicense.SysLicValidate(0) = True Then MtxCmdUtils.JoinLines()
    End Sub

    <CommandMethod("MtxUpdClp")>
    Public Shared Sub MtxUpdClp()
        If AppLicense.SysLicValidate(0) = True Then MtxCmdUtils.Update()
    End Sub

    <CommandMethod("MtxExtChg")>
    Public Shared Sub MtxExtChg()
        If AppLicense.SysLicValidate(0) = True Then MtxCmdUtils.ExtChange()
    End Sub

    <CommandMethod("MtxExtPlc")>
    Public Shared Sub MtxExtPlc()
        If AppLicense.SysLicValidate(0) = True Then MtxCmdUtils.ExtPlace()
    End Sub

    <CommandMethod("MtxExtLnk")>
    Public Shared Sub MtxExtLnk()
        If AppLicense.SysLicValidate(0) = True Then MtxCmdUtils.ExtLink()
    End Sub

    <CommandMethod("MtxExtRem")>
    Public Shared Sub MtxExtRem()
        If AppLicense.SysLicValidate(0) = True Then MtxCmdUtils.ExtRemove()
    End Sub

    <CommandMethod("MtxExtRep")>
    Public Shared Sub MtxExtRep()
        If AppLicense.SysLicValidate(0) = True Then MtxCmdUtils.ExtReplace()
    End Sub

    <CommandMethod("MtxExtUpd")>
    Public Shared Sub MtxExtUpd()
        If AppLicense.SysLicValidate(0) = True Then MtxCmdUtils.ExtUpdSel()
    End Sub

    ''' <summary>
    ''' The block attribute commands: BlkAttAcq, BlkAttElv and BlkAttMov call AttCmdUtils, while
    ''' BlkAttGrd, BlkAttMul, BlkAttOrd and BlkAttPop open dialogs. BlkAttEva uses a persistent
    ''' palette instead.
    ''' </summary>
    <CommandMethod("BlkAttAcq")>
    Public Shared Sub BlkAttAcq()
        If AppLicense.SysLicValidate(0) = True Then AttCmdUtils.AttrAcquire()
    End Sub

    <CommandMethod("BlkAttElv")>
    Public Shared Sub BlkAttElv()
        If AppLicense.SysLicValidate(0) = True Then AttCmdUtils.AttrElevate()
    End Sub

    <CommandMethod("BlkAttEva")>
    Public Shared Sub BlkAttEva()
        ' Same build-once-then-show sequence as AnnKeyNot: the AttEvaluation control is added
        ' under "BlkAttEva" with a minimum size of 275 by 75, and later calls only make the
        ' existing palette visible.
        If AppLicense.SysLicValidate(0) = True Then
            If AttEva Is Nothing Then
                AttEva = New Bricscad.Windows.PaletteSet("BlkAttEva", New Guid("04754E43-85A2-4e7e-A6B8-F51A4097A1D7"))
                Dim AttEdt As New AttEvaluation
                AttEva.Add("BlkAttEva", AttEdt)
                AttEva.MinimumSize = New Size(275, 75)
            End If
            AttEva.Visible = True
        End If
    End Sub

    <CommandMethod("BlkAttGrd")>
    Public Shared Sub BlkAttGrd()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New AttGridEdit)
    End Sub

    <CommandMethod("BlkAttMov")>
    Public Shared Sub BlkAttMov()
        If AppLicense.SysLicValidate(0) = True Then AttCmdUtils.AttrMove()
    End Sub

    <CommandMethod("BlkAttMul")>
    Public Shared Sub BlkAttMul()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New AttMultiline)
    End Sub

    <CommandMethod("BlkAttOrd")>
    Public Shared Sub BlkAttOrd()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New AttOrder)
    End Sub

    <CommandMethod("BlkAttPop")>
    Public Shared Sub BlkAttPop()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New AttPopulate)
    End Sub

    <CommandMethod("BlkBrkIns")>
    Public Shared Sub BlkBrkIns()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.BreatAtPoint()
    End Sub

    <CommandMethod("BlkCntIns")>
    Public Shared Sub BlkCntIns()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.CountInserts()
    End Sub

    ''' <summary>
    ''' BlkDatMgr opens the data-link manager dialog, while BlkDatUbl and BlkDatUda call
    ''' BlkDataLinkSup directly to update all blocks or the data source without a dialog.
    ''' </summary>
    <CommandMethod("BlkDatMgr")>
    Public Shared Sub BlkDatMgr()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New BlkDataLinkMgr)
    End Sub

    <CommandMethod("BlkDatUbl")>
    Public Shared Sub BlkDatUbl()
        If AppLicense.SysLicValidate(0) = True Then BlkDataLinkSup.UpdateAllBlocks()
    End Sub

    <CommandMethod("BlkDatUda")>
    Public Shared Sub BlkDatUda()
        If AppLicense.SysLicValidate(0) = True Then BlkDataLinkSup.UpdateDataSource()
    End Sub

    <CommandMethod("BlkDefMgr")>
    Public Shared Sub BlkDefMgr()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New BlkDefManager)
    End Sub

    <CommandMethod("BlkDynSta")>
    Public Shared Sub BlkDynSta()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.DynToStatic()
    End Sub

    <CommandMethod("BlkExpMin")>
    Public Shared Sub BlkExpMin()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.Minsert()
    End Sub

    <CommandMethod("BlkInqRev")>
    Public Shared Sub BlkInqRev()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New BlkReview())
    End Sub

    <CommandMethod("BlkInsInc")>
    Public Shared Sub BlkInsInc()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New BlkInsertIncr)
    End Sub

    <CommandMethod("BlkInsObj")>
    Public Shared Sub BlkInsObj()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New BlkInsertOnObj)
    End Sub

    <CommandMethod("BlkInsMul")>
    Public Shared Sub BlkInsMul()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.InsertMulti()
    End Sub

    <CommandMethod("BlkInsPlc")>
    Public Shared Sub BlkInsPlc()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New BlkPlace)
    End Sub

    ''' <summary>
    ''' BlkInsPts lets the user choose a drawing in the BlkPoints dialog, then queues a command-line
    ''' INSERT of that drawing from the Data folder beside the assembly. The insertion scale depends
    ''' on the current space.
    ''' </summary>
    <CommandMethod("BlkInsPts")>
    Public Shared Sub BlkInsPts()
        ' The same license gate as elsewhere, written as an early Return so the rest of the method
        ' is not nested.
        If AppLicense.SysLicValidate(0) = False Then Return
        ' The Using block disposes the dialog once the command is done with it, after the DiaRes
        ' check and the command queueing have run.
        Using DiaBox As New BlkPoints
            Dim DiaInf As Windows.Forms.DialogResult = Application.ShowModalDialog(DiaBox)
            ' Only OK continues; any other dialog result ends the command without inserting
            ' anything.
            If DiaInf = Windows.Forms.DialogResult.OK Then
                ' The dialog's choice is read from the shared AppSupport.DiaRes rather than from
                ' the dialog object. A value that IsValid rejects skips the insert even after OK.
                If SupExtStrings.IsValid(AppSupport.DiaRes) = True Then
                    ' TILEMODE is read as an integer; the next line treats 1 as model space and
                    ' any other value as paper space.
                    Dim VarTil As Integer = CInt(Application.GetSystemVariable("TILEMODE"))
                    ' The scale is "1.0" when TILEMODE is 1 and "0.1" otherwise. IIf returns an
                    ' Object, which is converted to String on assignment.
                    Dim VarSca As String = IIf(VarTil = 1, "1.0", "0.1")
                    ' The block drawing is "<assembly folder>/Data/<DiaRes>.dwg". With DiaRes
                    ' "Tree" the path ends in "/Data/Tree.dwg".
                    Dim DrgPat As String = My.Application.Info.DirectoryPath & "/Data/" & AppSupport.DiaRes & ".dwg"
                    ' Each vbCr answers one prompt of the dash form of INSERT in turn: the quoted
                    ' path (quotes keep spaces inside it), the "_S" scale option, then the scale
                    ' value. With TILEMODE 0 the text is "_-Insert", CR, the quoted path, CR,
                    ' "_S", CR, "0.1", CR. The underscore prefixes select the English command and
                    ' option names.
                    Dim VarCmd As String = "_-Insert" & vbCr & """" & DrgPat & """" & vbCr & "_S" & vbCr & VarSca & vbCr
                    ' Brings the main window, found by the caption SupExtEditor reports, to the
                    ' foreground so the queued input goes to the drawing window.
                    AppActivate(SupExtEditor.Caption(SupExtEditor.ActEdt))
                    ' SendStringToExecute only queues the text; the INSERT runs after this command
                    ' method returns, not inside it. The arguments ask it not to activate the
                    ' document, to wrap up an inactive document, and to echo the command.
                    Application.DocumentManager.MdiActiveDocument.SendStringToExecute(VarCmd, False, True, True)
                End If
            End If
        End Using
    End Sub

    <CommandMethod("BlkInsSng")>
    Public Shared Sub BlkInsSng()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.InsertSingle()
    End Sub

    <CommandMethod("BlkLayAtt")>
    Public Shared Sub BlkLayAtt()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.LayerByAttr()
    End Sub

    <CommandMethod("BlkLegGen")>
    Public Shared Sub BlkLegGen()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New BlkLegend())
    End Sub

    <CommandMethod("BlkMakAno")>
    Public Shared Sub BlkMakAno()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.MakeAnonymous()
    End Sub

    <CommandMethod("BlkMulDet")>
    Public Shared Sub BlkMulDet()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New BlkDetach())
    End Sub

    <CommandMethod("BlkMulWrt")>
    Public Shared Sub BlkMulWrt()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New BlkMultiWrite())
    End Sub

    <CommandMethod("BlkNesLst")>
    Public Shared Sub BlkNesLst()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.NesteList()
    End Sub

    <CommandMethod("BlkRedQui")>
    Public Shared Sub BlkRedQui()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.Redfine()
    End Sub

    <CommandMethod("BlkRedPro")>
    Public Shared Sub BlkRedPro()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New BlkRedefine())
    End Sub

    <CommandMethod("BlkRepIns")>
    Public Shared Sub BlkRepIns()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.Replacement()
    End Sub

    <CommandMethod("BlkSclCpy")>
    Public Shared Sub BlkSclCpy()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.ScaleCopy()
    End Sub

    <CommandMethod("BlkSelAtt")>
    Public Shared Sub BlkSelAtt()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New BlkSelectAtt())
    End Sub

    <CommandMethod("BlkSclIns")>
    Public Shared Sub BlkSclIns()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.Scale()
    End Sub

    ''' <summary>
    ''' BlkStpIns queues an INSERT of Data/InfoBlok.dwg from the assembly folder with the scale
    ''' fixed at 1.0. Unlike BlkInsPts it opens no dialog, ignores TILEMODE and does not call
    ''' AppActivate first.
    ''' </summary>
    <CommandMethod("BlkStpIns")>
    Public Shared Sub BlkStpIns()
        If AppLicense.SysLicValidate(0) = True Then
            Dim DocPat As String = My.Application.Info.DirectoryPath & "/Data/InfoBlok.dwg"
            ' The scale option and its value are sent together as "_S 1.0" before a single CR.
            Dim CadCmd As String = "_-Insert" & vbCr & """" & DocPat & """" & vbCr & "_S 1.0" & vbCr
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(CadCmd, False, True, True)
        End If
    End Sub

    <CommandMethod("BlkSumRep")>
    Public Shared Sub BlkSumRep()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New BlkSumReport())
        End If
    End Sub

    <CommandMethod("BlkUpdIns")>
    Public Shared Sub BlkUpdIns()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.ReInsert()
    End Sub

    <CommandMethod("BlkVisStd")>
    Public Shared Sub BlkVisStd()
        If AppLicense.SysLicValidate(0) = True Then BlkCmdUtils.DynVisToStd()
    End Sub

    ''' <summary>
    ''' The drawing commands each call one DrawCmdUtils method; DrwGrdGen and DrwTxtOut open dialogs
    ''' instead.
    ''' </summary>
    <CommandMethod("DrwArcCmp")>
    Public Shared Sub DrwArcCmp()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.Complement()
    End Sub

    <CommandMethod("DrwBezSpl")>
    Public Shared Sub DrwBezSpl()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.BezierSpline()
    End Sub

    <CommandMethod("DrwBndBox")>
    Public Shared Sub DrwBndBox()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.BoundBox()
    End Sub

    <CommandMethod("DrwBndCpt")>
    Public Shared Sub DrwBndCpt()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.BoundCenter()
    End Sub

    <CommandMethod("DrwConCir")>
    Public Shared Sub DrwConCir()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.Concentric()
    End Sub

    <CommandMethod("DrwGrdGen")>
    Public Shared Sub DrwGrdGen()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New DrawGridGen())
    End Sub

    ''' <summary>
    ''' DrwLabAzd and DrwLabBds share LabelDirDis and differ only in the letter passed: "A" here and
    ''' "B" in the next command.
    ''' </summary>
    <CommandMethod("DrwLabAzd")>
    Public Shared Sub DrwLabAzd()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LabelDirDis("A")
    End Sub

    <CommandMethod("DrwLabBds")>
    Public Shared Sub DrwLabBds()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LabelDirDis("B")
    End Sub

    <CommandMethod("DrwLabCrd")>
    Public Shared Sub DrwLabCrd()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LabelCoord()
    End Sub

    <CommandMethod("DrwLabDis")>
    Public Shared Sub DrwLabDis()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LabelDistance()
    End Sub

    <CommandMethod("DrwLabDso")>
    Public Shared Sub DrwLabDso()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LabelDisOff()
    End Sub

    <CommandMethod("DrwLabDsp")>
    Public Shared Sub DrwLabDsp()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LabelDisObj()
    End Sub


    ''' <summary>
    ''' DrwLabXyz calls CoordLabel, while DrwLabCrd above calls LabelCoord; they are two separate
    ''' DrawCmdUtils methods.
    ''' </summary>
    <CommandMethod("DrwLabXyz")>
    Public Shared Sub DrwLabXyz()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.CoordLabel()
    End Sub

    <CommandMethod("DrwLeaBas")>
    Public Shared Sub DrwLeaBas()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LeaderBasic()
    End Sub

    ''' <summary>
    ''' The leader commands DrwLeaCrd and DrwLeaCru call two different DrawCmdUtils methods,
    ''' LeaderCoordAdd and LeaderCoordUpd.
    ''' </summary>
    <CommandMethod("DrwLeaCrd")>
    Public Shared Sub DrwLeaCrd()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LeaderCoordAdd()
    End Sub

    <CommandMethod("DrwLeaDis")>
    Public Shared Sub DrwLeaDis()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LeaderDist()
    End Sub

    <CommandMethod("DrwLeaSpl")>
    Public Shared Sub DrwLeaSpl()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LeaderSplined()
    End Sub

    <CommandMethod("DrwLeaCru")>
    Public Shared Sub DrwLeaCru()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LeaderCoordUpd()
    End Sub

    <CommandMethod("DrwLeaTxt")>
    Public Shared Sub DrwLeaTxt()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.LeaderText()
    End Sub

    <CommandMethod("DrwLinFra")>
    Public Shared Sub DrwLinFra()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.Fractional()
    End Sub

    <CommandMethod("DrwNetBuf")>
    Public Shared Sub DrwNetBuf()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.Buffer()
    End Sub

    <CommandMethod("DrwPlnTrv")>
    Public Shared Sub DrwPlnTrv()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.Traverse()
    End Sub

    <CommandMethod("DrwPntPer")>
    Public Shared Sub DrwPntPer()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.PointsAtPerc()
    End Sub

    <CommandMethod("DrwTxtOut")>
    Public Shared Sub DrwTxtOut()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New DrawTextOutline())
        End If
    End Sub

    <CommandMethod("DrwWrpPts")>
    Public Shared Sub DrwWrpPts()
        If AppLicense.SysLicValidate(0) = True Then DrawCmdUtils.ShrinkPoints()
    End Sub

    ''' <summary>
    ''' The palette is built once with a DisFltDwgStrip control added under the name "DwgStr"; the
    ''' tab name differs from the palette name "DisFltDwg". The minimum height of 25 allows a
    ''' strip-shaped palette.
    ''' </summary>
    <CommandMethod("DisFltDwg")>
    Public Shared Sub DisFltDwg()
        If AppLicense.SysLicValidate(0) = True Then
            If DwgStr Is Nothing Then
                DwgStr = New Bricscad.Windows.PaletteSet("DisFltDwg", New Guid("64E3A05C-2F3B-44a3-8A80-78F2EB5EE6C8"))
                Dim DwgTol As New DisFltDwgStrip
                DwgStr.Add("DwgStr", DwgTol)
                DwgStr.MinimumSize = New Size(200, 25)
            End If
            DwgStr.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same build-once pattern, with the DisFltKeyboard control added under "Keyboard" and a
    ''' minimum size of 415 by 105.
    ''' </summary>
    <CommandMethod("DisFltKey")>
    Public Shared Sub DisFltKey()
        If AppLicense.SysLicValidate(0) = True Then
            If KeyPal Is Nothing Then
                KeyPal = New Bricscad.Windows.PaletteSet("DisFltKey", New Guid("F207903A-65E7-4e43-BEAF-1AA93E2DC33F"))
                Dim KeyDsp As New DisFltKeyboard
                KeyPal.Add("Keyboard", KeyDsp)
                KeyPal.MinimumSize = New Size(415, 105)
            End If
            KeyPal.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same build-once pattern, with the DisFltNumPad control added under "NumPad" and a minimum
    ''' size of 130 by 105.
    ''' </summary>
    <CommandMethod("DisFltNum")>
    Public Shared Sub DisFltNum()
        If AppLicense.SysLicValidate(0) = True Then
            If NumPal Is Nothing Then
                NumPal = New Bricscad.Windows.PaletteSet("DisFltNum", New Guid("76DDEC3B-2D5B-44d1-A82B-25E62ADE542C"))
                Dim NumUse As New DisFltNumPad
                NumPal.Add("NumPad", NumUse)
                NumPal.MinimumSize = New Size(130, 105)
            End If
            NumPal.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same build-once pattern, with the DisFltOsnaps control added under "Osnaps" and a minimum
    ''' size of 155 by 430.
    ''' </summary>
    <CommandMethod("DisFltOsn")>
    Public Shared Sub DisFltOsn()
        If AppLicense.SysLicValidate(0) = True Then
            If OsnPal Is Nothing Then
                OsnPal = New Bricscad.Windows.PaletteSet("DisFltOsn", New Guid("5A9B7A7A-E9CF-4362-8009-7068445524FA"))
                Dim OsnDis As New DisFltOsnaps
                OsnPal.Add("Osnaps", OsnDis)
                OsnPal.MinimumSize = New Size(155, 430)
            End If
            OsnPal.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same build-once pattern, with the DisFltPickList control added under "Picklist" and a
    ''' minimum size of 100 by 175.
    ''' </summary>
    <CommandMethod("DisFltPik")>
    Public Shared Sub DisFltPik()
        If AppLicense.SysLicValidate(0) = True Then
            If PikPal Is Nothing Then
                PikPal = New Bricscad.Windows.PaletteSet("DisFltPik", New Guid("89A67B90-6B17-47e0-A5D6-4E434588B5B6"))
                Dim PikLst As New DisFltPickList
                PikPal.Add("Picklist", PikLst)
                PikPal.MinimumSize = New Size(100, 175)
            End If
            PikPal.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same build-once pattern, with the DisFltRelative control added under "Relative" and a
    ''' minimum size of 75 by 185.
    ''' </summary>
    <CommandMethod("DisFltRel")>
    Public Shared Sub DisFltRel()
        If AppLicense.SysLicValidate(0) = True Then
            If RelPal Is Nothing Then
                RelPal = New Bricscad.Windows.PaletteSet("DisFltRel", New Guid("E1A4A899-E189-401e-A249-FC5B8CF9D1B9"))
                Dim RelMod As New DisFltRelative
                RelPal.Add("Relative", RelMod)
                RelPal.MinimumSize = New Size(75, 185)
            End If
            RelPal.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Same build-once pattern, with the DisFltLayerState control added under "LayerState" and a
    ''' minimum size of 75 by 25.
    ''' </summary>
    <CommandMethod("DisFltSta")>
    Public Shared Sub DisFltSta()
        If AppLicense.SysLicValidate(0) = True Then
            If LaySta Is Nothing Then
                LaySta = New Bricscad.Windows.PaletteSet("DisFltSta", New Guid("89E239A8-C792-42e9-98E6-2D155EF29B67"))
                Dim LayUse As New DisFltLayerState
                LaySta.Add("LayerState", LayUse)
                LaySta.MinimumSize = New Size(75, 25)
            End If
            LaySta.Visible = True
        End If
    End Sub

    <CommandMethod("DisFmtScr")>
    Public Shared Sub DisFmtScr()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New DisFormatScreen())
        End If
    End Sub

    <CommandMethod("DisOrdLay")>
    Public Shared Sub DisOrdLay()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New DisOrderByLayer())
        End If
    End Sub

    <CommandMethod("DisSpcTog")>
    Public Shared Sub DisSpcTog()
        If AppLicense.SysLicValidate(0) = True Then DisCmdUtils.SpaceToggle()
    End Sub

    <CommandMethod("DisVueLyo")>
    Public Shared Sub DisVueLyoDia()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New DisVueSetLayout())
        End If
    End Sub

    ''' <summary>
    ''' Despite the Dis prefix of its command name, DisVueSel calls LyoCmdUtils.ViewSelect, not
    ''' DisCmdUtils.
    ''' </summary>
    <CommandMethod("DisVueSel")>
    Public Shared Sub DisVueSel()
        If AppLicense.SysLicValidate(0) = True Then LyoCmdUtils.ViewSelect()
    End Sub

    <CommandMethod("DisZomCmd")>
    Public Shared Sub DisZomCmd()
        If AppLicense.SysLicValidate(0) = True Then DisCmdUtils.ZoomCommand()
    End Sub

    ''' <summary>
    ''' The three backup commands share DwgCmdUtils and differ by method: BackupAll, BackupCur and
    ''' BackupFol.
    ''' </summary>
    <CommandMethod("DwgBakAll")>
    Public Shared Sub DwgBakAll()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.BackupAll()
    End Sub

    <CommandMethod("DwgBakCur")>
    Public Shared Sub DwgBakCur()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.BackupCur()
    End Sub

    <CommandMethod("DwgBakFol")>
    Public Shared Sub DwgBakFol()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.BackupFol()
    End Sub

    ''' <summary>
    ''' DwgProcess is one dialog shared by many commands. Each sets the shared AppSupport.FrmOpt to
    ''' its own mode string ("Redefine" here) before the dialog is constructed, and that string is
    ''' all that tells these commands apart. The assignment must come before the New.
    ''' </summary>
    <CommandMethod("DwgBlkRed")>
    Public Shared Sub DwgBlkRed()
        If AppLicense.SysLicValidate(0) = True Then
            AppSupport.FrmOpt = "Redefine"
            Application.ShowModalDialog(New DwgProcess)
        End If
    End Sub

    <CommandMethod("DwgCatGen")>
    Public Shared Sub DwgCatGen()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New DwgCatalog())
        End If
    End Sub

    ''' <summary>
    ''' The same mode-string scheme for DwgSaveClose: "Close" here and "Save" in DwgSavMul. The
    ''' colon runs both statements inside the single-line If, so neither runs when validation fails.
    ''' </summary>
    <CommandMethod("DwgClsMul")>
    Public Shared Sub DwgClsMul()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "Close" : Application.ShowModalDialog(New DwgSaveClose)
    End Sub

    <CommandMethod("DwgCmpDet")>
    Public Shared Sub DwgCmpDet()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New DwgCompDetail())
    End Sub

    ''' <summary>
    ''' The collection commands (Load, QuickSave, Save, QuickLoad, Attach) each go to their own
    ''' DwgCmdUtils method. DwgColRel is mapped to CollectionQuickLoad.
    ''' </summary>
    <CommandMethod("DwgColLod")>
    Public Shared Sub DwgColLod()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.CollectionLoad()
    End Sub

    <CommandMethod("DwgColQui")>
    Public Shared Sub DwgColQui()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.CollectionQuickSave()
    End Sub

    <CommandMethod("DwgColSav")>
    Public Shared Sub DwgColSav()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.CollectionSave()
    End Sub

    ''' <summary>
    ''' CommandFlags.UsePickSet lets the command see objects the user selected before starting it,
    ''' instead of the host clearing that selection when the command begins.
    ''' </summary>
    <CommandMethod("DwgColRel", CommandFlags.UsePickSet)>
    Public Shared Sub DwgColRel()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.CollectionQuickLoad()
    End Sub

    <CommandMethod("DwgColXrf")>
    Public Shared Sub DwgColXrf()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.CollectionAttach()
    End Sub

    <CommandMethod("DwgCmpMul")>
    Public Shared Sub DwgCmpMul()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New DwgCompMulti())
    End Sub

    ''' <summary>
    ''' DwgCnvFil also takes UsePickSet, so objects already selected are available to
    ''' DwgCmdUtils.Convert.
    ''' </summary>
    <CommandMethod("DwgCnvFil", CommandFlags.UsePickSet)>
    Public Shared Sub DwgCnvFil()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.Convert()
    End Sub

    ''' <summary>
    ''' Mode "Delete" for DwgProcess. The extraction commands below use "Blocks", "Tables" and
    ''' "Extract", and DwgFndRep uses "Replace".
    ''' </summary>
    <CommandMethod("DwgDelObj")>
    Public Shared Sub DwgDelObj()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "Delete" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgEduScn")>
    Public Shared Sub DwgEduScn()
        ' The checks are nested in the order product type, version, license, so a user of another
        ' product, or of version 20 or higher, sees a message without any license check.
        ' VersionNum 19 on the matching product reaches the license check and the DwgEduScan
        ' dialog; VersionNum 20 only shows the message.
        If SupExtEditor.ProductType(SupExtEditor.ActEdt) = SupExtEditor.ProductEnum.AutoCAD Then
            If SupExtEditor.VersionNum(SupExtEditor.ActEdt) < 20 Then
                If AppLicense.SysLicValidate(0) = True Then
                    Application.ShowModalDialog(New DwgEduScan())
                End If
            Else
                MsgBox("Educational Flag Detection Removed in AutoCAD 2015+")
            End If
        Else
            ' The message includes the running product's name as SupExtEditor reports it.
            MsgBox("Not Applicable [" & SupExtEditor.ProductName(SupExtEditor.ActEdt) & "]")
        End If
    End Sub

    <CommandMethod("DwgEdtMul")>
    Public Shared Sub DwgEdtMul()
        ' Writing the Boolean test without "= True" behaves the same as in the other commands.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgEditor())
    End Sub

    <CommandMethod("DwgExtAtt")>
    Public Shared Sub DwgExtAtt()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "Blocks" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgExtTbl")>
    Public Shared Sub DwgExtTbl()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "Tables" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgExtTxt")>
    Public Shared Sub DwgExtTxt()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "Extract" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgFndRep")>
    Public Shared Sub DwgFndRep()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "Replace" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgHisDia")>
    Public Shared Sub DwgHisDia()
        ' Same build-once pattern, except that MinimumSize (180 by 200) is set before the
        ' DwgHistory control is added under "DwgHistory".
        If AppLicense.SysLicValidate(0) Then
            If DwgHis Is Nothing Then
                DwgHis = New Bricscad.Windows.PaletteSet("DwgHisDia", New Guid("A64DDD72-8920-4487-BBE1-73A9DFAD1BA4"))
                DwgHis.MinimumSize = New Size(180, 200)
                Dim DwgLst As New DwgHistory
                DwgHis.Add("DwgHistory", DwgLst)
            End If
            DwgHis.Visible = True
        End If
    End Sub

    <CommandMethod("DwgImpFlt")>
    Public Shared Sub DwgImpFlt()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New DwgImpFilter())
    End Sub

    <CommandMethod("DwgImpUcs")>
    Public Shared Sub DwgImpUcs()
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgImpUCS())
    End Sub

    <CommandMethod("DwgImpVue")>
    Public Shared Sub DwgImpVue()
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgImpView())
    End Sub

    <CommandMethod("DwgInsMul")>
    Public Shared Sub DwgInsMul()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New DwgInsMulti())
    End Sub

    ''' <summary>
    ''' Modes "Layer" and "States" select the layer-rename and layer-state behaviour of DwgProcess.
    ''' </summary>
    <CommandMethod("DwgLayRen")>
    Public Shared Sub DwgLayRen()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "Layer" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgLaySta")>
    Public Shared Sub DwgLaySta()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "States" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgOpnBak")>
    Public Shared Sub DwgOpnBak()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.OpenBackup()
    End Sub

    ''' <summary>
    ''' DwgOpnFil lets the DwgOpen dialog fill the shared list AppSupport.OpnCol, then opens each
    ''' listed drawing in turn and activates the last one.
    ''' </summary>
    <CommandMethod("DwgOpnFil")>
    Public Shared Sub DwgOpnFil()
        If AppLicense.SysLicValidate(0) = True Then
            ' The list is cleared before the dialog opens so paths left by an earlier DwgOpnFil,
            ' DwgSrcFil or XrfOpnDwg run are not opened again.
            AppSupport.OpnCol.Clear()
            Application.ShowModalDialog(New DwgOpen)
            ' When the dialog adds nothing, for example on cancel, no drawing is opened and no
            ' activation is attempted.
            If AppSupport.OpnCol.Count > 0 Then
                Dim OneFil As String = ""
                ' OneFil is declared outside the For Each, so after the loop it still holds the
                ' last path. With OpnCol holding A then B, both are opened with the False flag and
                ' B is the one activated.
                For Each OneFil In AppSupport.OpnCol
                    SupExtEditor.DwgOpen(SupExtEditor.ActEdt, OneFil, False)
                Next
                ' Activation runs once, after all the opens, so only the last drawing in the list
                ' is brought to the front.
                SupExtEditor.Activate(SupExtEditor.ActEdt, OneFil)
            End If
        End If
    End Sub

    ''' <summary>
    ''' DwgOpnNxt and DwgOpnPrv share OpenMove and differ only by the step passed, 1 or -1. Both
    ''' accept a pickfirst selection.
    ''' </summary>
    <CommandMethod("DwgOpnNxt", CommandFlags.UsePickSet)>
    Public Shared Sub DwgOpnNxt()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.OpenMove(1)
    End Sub

    <CommandMethod("DwgOpnPrv", CommandFlags.UsePickSet)>
    Public Shared Sub DwgOpnPrv()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.OpenMove(-1)
    End Sub

    ''' <summary>
    ''' Setting FrmOpt to an empty string stops a mode left by an earlier command from reaching this
    ''' general DwgProcess session.
    ''' </summary>
    <CommandMethod("DwgPrcMul")>
    Public Shared Sub DwgPrcMul()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgPrpCpy")>
    Public Shared Sub DwgPrpCpy()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.PropsCopy()
    End Sub

    <CommandMethod("DwgPrpEdt")>
    Public Shared Sub DwgPrpEdt()
        ' After a successful license check this shows a notice and does nothing else.
        If AppLicense.SysLicValidate(0) = True Then MsgBox("New Feature Being Added ... Check Back")
    End Sub

    <CommandMethod("DwgPrpPst")>
    Public Shared Sub DwgPrpPst()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New DwgPropsPaste())
    End Sub

    ''' <summary>
    ''' The remaining DwgProcess modes follow the same scheme: "PropSet", "Purge", "Rename",
    ''' "Repath" and "SetVar".
    ''' </summary>
    <CommandMethod("DwgPrpSet")>
    Public Shared Sub DwgPrpSet()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "PropSet" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgPurBak")>
    Public Shared Sub DwgPurBak()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New DwgPurgeBak())
    End Sub

    <CommandMethod("DwgPurDwl")>
    Public Shared Sub DwgPurDwl()
        ' DwgPurDwl calls DwgCmdUtils.PurgeLocks directly, while DwgPurBak above opens the
        ' DwgPurgeBak dialog.
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.PurgeLocks()
    End Sub

    <CommandMethod("DwgPurFil")>
    Public Shared Sub DwgPurFil()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "Purge" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgPusObj")>
    Public Shared Sub DwgPusObj()
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgPushObjs())
    End Sub

    <CommandMethod("DwgQueImp")>
    Public Shared Sub DwgQueImp()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New DwgQuery)
    End Sub

    <CommandMethod("DwgRecFil")>
    Public Shared Sub DwgRecFil()
        If AppLicense.SysLicValidate(0) = True Then DwgCmdUtils.Recover()
    End Sub

    <CommandMethod("DwgRenFil")>
    Public Shared Sub DwgRenFil()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New DwgRename())
        End If
    End Sub

    <CommandMethod("DwgRenSym")>
    Public Shared Sub DwgRenSym()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "Rename" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgRepRef")>
    Public Shared Sub DwgRepRef()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "Repath" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    <CommandMethod("DwgSavAll")>
    Public Shared Sub DwgSavAll()
        If AppLicense.SysLicValidate(0) = True Then
            ' The document count is taken before saving so the message can compare saved against
            ' open drawings.
            Dim Tot As Integer = SupExtEditor.DocumentCount(SupExtEditor.ActEdt)
            Dim Sav As Integer = SupExtEditor.SaveAll(SupExtEditor.ActEdt)
            ' With three drawings open and two saved the line reads "DS> 2 of 3 Drawing(s)
            ' Saved!". The numbers come straight from DocumentCount and SaveAll.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> " & Sav.ToString & " of " & Tot.ToString & " Drawing(s) Saved!", True)
        End If
    End Sub

    <CommandMethod("DwgSavMul")>
    Public Shared Sub DwgSavMul()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "Save" : Application.ShowModalDialog(New DwgSaveClose)
    End Sub

    <CommandMethod("DwgSetVar")>
    Public Shared Sub DwgSetVar()
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "SetVar" : Application.ShowModalDialog(New DwgProcess)
    End Sub

    ''' <summary>
    ''' The same clear, fill, open and activate sequence as DwgOpnFil, with the list filled by the
    ''' DwgSearch dialog instead.
    ''' </summary>
    <CommandMethod("DwgSrcFil")>
    Public Shared Sub DwgSrcFil()
        If AppLicense.SysLicValidate(0) = True Then
            AppSupport.OpnCol.Clear()
            Application.ShowModalDialog(New DwgSearch)
            If AppSupport.OpnCol.Count > 0 Then
                Dim OneFil As String = ""
                For Each OneFil In AppSupport.OpnCol
                    ' Each path is opened with the False flag, and the loop leaves OneFil on the
                    ' last entry for the Activate call below.
                    SupExtEditor.DwgOpen(SupExtEditor.ActEdt, OneFil, False)
                Next
                SupExtEditor.Activate(SupExtEditor.ActEdt, OneFil)
            End If
        End If
    End Sub

    <CommandMethod("ExpGraFil")>
    Public Shared Sub ExpGraFil()
        If AppLicense.SysLicValidate(0) = True Then MiscCmdUtils.SvgExport()
    End Sub

    ''' <summary>
    ''' The hatch commands each call one HatchCmdUtils method with no dialog.
    ''' </summary>
    <CommandMethod("HatBufOfs")>
    Public Shared Sub HatBufOfs()
        If AppLicense.SysLicValidate(0) = True Then HatchCmdUtils.BufferOffset()
    End Sub

    <CommandMethod("HatPatGen")>
    Public Shared Sub HatPatGen()
        If AppLicense.SysLicValidate(0) = True Then HatchCmdUtils.MakePattern()
    End Sub

    <CommandMethod("HatResBnd")>
    Public Shared Sub HatResBnd()
        If AppLicense.SysLicValidate(0) = True Then HatchCmdUtils.RestoreBounds()
    End Sub

    <CommandMethod("HatSetCur")>
    Public Shared Sub HatSetCur()
        If AppLicense.SysLicValidate(0) = True Then HatchCmdUtils.SetCurrent()
    End Sub

    ''' <summary>
    ''' The image commands split between ImgCmdUtils methods and dialogs; ImgLnkBro keeps a
    ''' persistent palette and ImgBndBlk follows its dialog with a queued insert.
    ''' </summary>
    <CommandMethod("ImgAliFlt")>
    Public Shared Sub ImgAliFlt()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.AlignFloat()
    End Sub

    <CommandMethod("ImgAppEdt")>
    Public Shared Sub ImgAppEdt()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.LaunchEditor()
    End Sub

    <CommandMethod("ImgBatPrc")>
    Public Shared Sub ImgBatPrc()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ImgProcessor())
        End If
    End Sub

    ''' <summary>
    ''' ImgBndBlk shows the ImgBindSng dialog and, when it closes with OK and its InsBlk flag is
    ''' True, queues an INSERT of the block named by BlkNam at scale 1.0.
    ''' </summary>
    <CommandMethod("ImgBndBlk")>
    Public Shared Sub ImgBndBlk()
        If AppLicense.SysLicValidate(0) = True Then
            Using DiaBox As New ImgBindSng
                Dim DiaInf As Windows.Forms.DialogResult = Application.ShowModalDialog(DiaBox)
                If DiaInf = Windows.Forms.DialogResult.OK Then
                    ' OK alone is not enough: InsBlk must also be True, otherwise nothing is
                    ' inserted.
                    If DiaBox.InsBlk = True Then
                        ' The main window is brought forward by caption first, as in BlkInsPts, so
                        ' the queued input reaches the drawing.
                        Microsoft.VisualBasic.AppActivate(SupExtEditor.Caption(SupExtEditor.ActEdt))
                        ' The block name is sent without quotes, unlike the file path in
                        ' BlkInsPts. Each vbCr answers one prompt: name, the "_S" option, then
                        ' "1.0".
                        Dim CadCmd As String = "_-Insert" & vbCr & DiaBox.BlkNam & vbCr & "_S" & vbCr & "1.0" & vbCr
                        ' The INSERT runs after this command ends. The Using block has already
                        ' disposed the dialog by then, but BlkNam was copied into the string
                        ' first.
                        Application.DocumentManager.MdiActiveDocument.SendStringToExecute(CadCmd, False, True, True)
                    End If
                End If
            End Using
        End If
    End Sub

    <CommandMethod("ImgBndMul")>
    Public Shared Sub ImgBndMul()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ImgBindMul())
        End If
    End Sub

    <CommandMethod("ImgCapIns")>
    Public Shared Sub ImgCapIns()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ImgCaptureIns())
        End If
    End Sub

    <CommandMethod("ImgCatGen")>
    Public Shared Sub ImgCatGen()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ImgCatalog())
        End If
    End Sub

    <CommandMethod("ImgClpBnd")>
    Public Shared Sub ImgClpBnd()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.BoundClip()
    End Sub

    <CommandMethod("ImgExiEdt")>
    Public Shared Sub ImgExiEdt()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ImgExifEditor())
        End If
    End Sub

    <CommandMethod("ImgFaxIns")>
    Public Shared Sub ImgFaxIns()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ImgFax())
        End If
    End Sub

    <CommandMethod("ImgFltGeo")>
    Public Shared Sub ImgFltGeo()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.FloatGeo()
    End Sub

    <CommandMethod("ImgGenBnd")>
    Public Shared Sub ImgGenBnd()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.BoundGen()
    End Sub

    <CommandMethod("ImgJoiMul")>
    Public Shared Sub ImgJoiMul()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ImgJoin())
        End If
    End Sub

    <CommandMethod("ImgLabNam")>
    Public Shared Sub ImgLabNam()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.InfoLabel()
    End Sub

    <CommandMethod("ImgLnkBro")>
    Public Shared Sub ImgLnkBro()
        If AppLicense.SysLicValidate(0) = True Then
            ' Same build-once pattern, with the ImgBrowse control added under "ImageBrowse" and a
            ' minimum size of 100 by 100.
            If ImgBro Is Nothing Then
                ImgBro = New Bricscad.Windows.PaletteSet("ImgLnkBro", New Guid("C97E6852-CCCF-4cfe-A290-4470E63F54A1"))
                Dim DwgBro As New ImgBrowse
                ImgBro.Add("ImageBrowse", DwgBro)
                ImgBro.MinimumSize = New Size(100, 100)
            End If
            ImgBro.Visible = True
        End If
    End Sub

    <CommandMethod("ImgPikEdt")>
    Public Shared Sub ImgPikEdt()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ImgEditor())
        End If
    End Sub

    <CommandMethod("ImgPurDef")>
    Public Shared Sub ImgPurDef()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.PurgeByDefs()
    End Sub

    <CommandMethod("ImgSclInd")>
    Public Shared Sub ImgSclInd()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.ScaleXY()
    End Sub

    <CommandMethod("ImgSclRot")>
    Public Shared Sub ImgSclRot()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.ScaleRotate()
    End Sub

    <CommandMethod("ImgSplMul")>
    Public Shared Sub ImgSplMul()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ImgSplit())
        End If
    End Sub

    ''' <summary>
    ''' Inside this method, "New ImgVecSng" names the form type, because New needs a type, even
    ''' though the method has the same name. ImgVecMul below works the same way.
    ''' </summary>
    <CommandMethod("ImgVecSng")>
    Public Shared Sub ImgVecSng()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New ImgVecSng)
    End Sub

    <CommandMethod("ImgVecMul")>
    Public Shared Sub ImgVecMul()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New ImgVecMul)
    End Sub

    <CommandMethod("ImgWldIns")>
    Public Shared Sub ImgWldIns()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.WorldInsert()
    End Sub

    <CommandMethod("ImgWldFil")>
    Public Shared Sub ImgWldFil()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.WorldMakeFile()
    End Sub

    ''' <summary>
    ''' The host registers the command name "ImgWldKey", not the method name dstp_ImgWldKey, so
    ''' renaming the method would not change the command.
    ''' </summary>
    <CommandMethod("ImgWldKey")>
    Public Shared Sub dstp_ImgWldKey()
        If AppLicense.SysLicValidate(0) = True Then ImgCmdUtils.WorldMakeDwgs()
    End Sub

    <CommandMethod("ImpPdfFil")>
    Public Shared Sub ImpPdfFil()
        ' PdfManager reads the mode from FrmOpt as well: "TabIns" here and "TabToo" in GenPdfMan.
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "TabIns" : Application.ShowModalDialog(New PdfManager)
    End Sub

    <CommandMethod("ImpShpFil")>
    Public Shared Sub ImpShpFil()
        If AppLicense.SysLicValidate(0) = True Then ImpCmdUtils.ShapeFile()
    End Sub

    <CommandMethod("ImpGraFil")>
    Public Shared Sub ImpGraFil()
        If AppLicense.SysLicValidate(0) = True Then ImpCmdUtils.VectorBlock()
    End Sub

    ''' <summary>
    ''' CommandFlags.Transparent lets DO2 run while another command is in progress, so a
    ''' station/offset point can be supplied in the middle of a prompt.
    ''' </summary>
    <CommandMethod("DO2", CommandFlags.Transparent)>
    Public Shared Sub dstp_disofs()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.PntStaOffset()
    End Sub

    <CommandMethod("InqAreTwo")>
    Public Shared Sub InqAreTwo()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.Area2Point()
    End Sub

    <CommandMethod("InqColPts")>
    Public Shared Sub InqColPts()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.CollectPoints()
    End Sub

    <CommandMethod("InqColUse")>
    Public Shared Sub InqColUse()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New InqColorsUsed())
        End If
    End Sub

    <CommandMethod("InqCntLay")>
    Public Shared Sub InqCntLay()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.CountBylayer()
    End Sub

    <CommandMethod("InqCrdPre")>
    Public Shared Sub InqCrdPre()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.CoordPrecision()
    End Sub

    <CommandMethod("InqDisCal")>
    Public Shared Sub InqDisCal()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.DistCalculator()
    End Sub

    <CommandMethod("InqDisHvs")>
    Public Shared Sub InqDisHvs()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.Dist2Point()
    End Sub

    <CommandMethod("InqDisPre")>
    Public Shared Sub InqDisPre()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.DistPrecision()
    End Sub

    <CommandMethod("InqDisObj")>
    Public Shared Sub InqDisObj()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.DistOnObject()
    End Sub

    <CommandMethod("InqDotNet")>
    Public Shared Sub InqDotNet()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New InqDotNet())
        End If
    End Sub

    <CommandMethod("InqDetLst")>
    Public Shared Sub InqDetLst()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New InqDetailList())
        End If
    End Sub

    ''' <summary>
    ''' The command is "InqDwgSta"; the method is named DwgSta.
    ''' </summary>
    <CommandMethod("InqDwgSta")>
    Public Shared Sub DwgSta()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New InqDwgStatus)
        End If
    End Sub

    <CommandMethod("InqGrdLst")>
    Public Shared Sub InqGrdLst()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New InqGridList)
        End If
    End Sub

    <CommandMethod("InqObjClo")>
    Public Shared Sub InqObjClo()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.ClosestObject()
    End Sub

    <CommandMethod("InqObjHov")>
    Public Shared Sub InqObjHov()
        ' InqObjHov reports the two hover flags, AppSupport.HovEna and HovNes, then lets the user
        ' change one of them or open the hover settings page.
        If AppLicense.SysLicValidate(0) = True Then
            ' IIf picks each word from a flag. With HovEna True and HovNes False the line reads
            ' "DS> Hover Status [Enabled] Showing [Primary]".
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Hover Status [" & IIf(AppSupport.HovEna, "Enabled", "Disabled") & "] Showing [" & IIf(AppSupport.HovNes, "Nested", "Primary") & "]", True)
            ' The options are passed as a space-separated keyword list; the empty third argument
            ' and False are passed through as given.
            Dim HovSit As String = AcdApp.PmtGetKeyWord("DS> Hover Options ", "Disable Enable Primary Nested Settings", "", False)
            ' Any returned value that matches none of the five cases leaves both flags and FrmOpt
            ' unchanged.
            Select Case HovSit
                Case "Disable"
                    AppSupport.HovEna = False
                Case "Enable"
                    ' When RegGetValue returns False for the "HovIni" value, the user is warned,
                    ' but HovEna is still set True on the next line, so the flag can be on while
                    ' the registry value is off.
                    If SupExtRegistry.RegGetValue("ToolPac", "Hover", "HovIni", False) = False Then MsgBox("Hover reactors are not turned on, use the Settings option.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "ToolPac")
                    AppSupport.HovEna = True
                Case "Primary"
                    AppSupport.HovNes = False
                Case "Nested"
                    AppSupport.HovNes = True
                Case "Settings"
                    ' "PagHover" is set before AppSettings is built, in the same way the
                    ' DwgProcess modes are.
                    AppSupport.FrmOpt = "PagHover"
                    Application.ShowModalDialog(New AppSettings)
            End Select
        End If
    End Sub

    <CommandMethod("InqPntClo")>
    Public Shared Sub InqPntClo()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.ClosestTo()
    End Sub

    <CommandMethod("InqProPrp")>
    Public Shared Sub InqProPrp()
        ' Like AnnFldDel, this shows only a warning titled "ToolPac", with no license check.
        MsgBox("CAD engine does not support this function.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ToolPac")
    End Sub

    <CommandMethod("InqPstCmp")>
    Public Shared Sub InqPstCmp()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New InqPstComp)
        End If
    End Sub

    <CommandMethod("InqPstLst")>
    Public Shared Sub InqPstLst()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New InqPstList)
        End If
    End Sub

    <CommandMethod("InqRecLst")>
    Public Shared Sub InqRecLst()
        If AppLicense.SysLicValidate(0) = True Then InqCmdUtils.RectangleList()
    End Sub

    ''' <summary>
    ''' The layout commands split between dialogs and LyoCmdUtils methods; LyoMgrDia keeps a
    ''' persistent palette, and the viewport commands go to LyoViewPortCmds.
    ''' </summary>
    <CommandMethod("LyoBatPrc")>
    Public Shared Sub LyoBatPrc()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New LyoBatchProc())
        End If
    End Sub

    <CommandMethod("LyoDelAll")>
    Public Shared Sub LyoDelAll()
        If AppLicense.SysLicValidate(0) = True Then LyoCmdUtils.DeleteAll()
    End Sub

    <CommandMethod("LyoFrmUnd")>
    Public Shared Sub LyoFrmUnd()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New LyoUnderlay())
        End If
    End Sub

    <CommandMethod("LyoMgrDia")>
    Public Shared Sub LyoMgrDia()
        ' Same build-once pattern, with the LyoManager control added under "LyoMgrDia" and a
        ' minimum size of 175 by 280.
        If AppLicense.SysLicValidate(0) = True Then
            If LyoMgr Is Nothing Then
                LyoMgr = New Bricscad.Windows.PaletteSet("LyoMgrDia", New Guid("A77E5248-43E5-4db9-BE61-2A3F091F8FCA"))
                Dim LayUse As New LyoManager
                LyoMgr.Add("LyoMgrDia", LayUse)
                LyoMgr.MinimumSize = New Size(175, 280)
            End If
            LyoMgr.Visible = True
        End If
    End Sub

    <CommandMethod("LyoQuiSel")>
    Public Shared Sub LyoQuiSel()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New LyoSelect())
        End If
    End Sub

    <CommandMethod("LyoRecCnv")>
    Public Shared Sub LyoRecCnv()
        If AppLicense.SysLicValidate(0) = True Then LyoCmdUtils.RectConvert()
    End Sub

    <CommandMethod("LyoVptTyp")>
    Public Shared Sub LyoVptTyp()
        If AppLicense.SysLicValidate(0) = True Then LyoViewPortCmds.Polygonal()
    End Sub

    <CommandMethod("LyoVptTog")>
    Public Shared Sub LyoVptTog()
        If AppLicense.SysLicValidate(0) = True Then LyoViewPortCmds.ToggleLock()
    End Sub

    <CommandMethod("LyoVptVis")>
    Public Shared Sub LyoVptVis()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New LyoViewPortLayVis())
        End If
    End Sub

    <CommandMethod("LyoVueCnv")>
    Public Shared Sub LyoVueCnv()
        If AppLicense.SysLicValidate(0) = True Then LyoCmdUtils.ViewConvert()
    End Sub

    ''' <summary>
    ''' LayCmdOnn and LayCmdOff only set or clear the shared AppSupport.CmdLay flag, with no license
    ''' check. Whatever reads the flag sees the change from the next read on.
    ''' </summary>
    <CommandMethod("LayCmdOnn")>
    Public Shared Sub LayCmdOnn()
        AppSupport.CmdLay = True
    End Sub

    <CommandMethod("LayCmdOff")>
    Public Shared Sub LayCmdOff()
        AppSupport.CmdLay = False
    End Sub

    <CommandMethod("LayLitObj")>
    Public Shared Sub LayLitObj()
        If AppLicense.SysLicValidate(0) = True Then LayCmdUtils.SelectObjects()
    End Sub

    <CommandMethod("LayStaCmp")>
    Public Shared Sub LayStaCmp()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New LayStateComp())
        End If
    End Sub

    <CommandMethod("LayStaQui")>
    Public Shared Sub LayStaQui()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New LayStateQsave())
        End If
    End Sub

    <CommandMethod("LayTblEra")>
    Public Shared Sub LayTblEra()
        If AppLicense.SysLicValidate(0) = True Then LayCmdUtils.EraseObjects()
    End Sub

    <CommandMethod("LayTblFrz")>
    Public Shared Sub LayTblFrz()
        ' TableProcess and TableRestore take matching codes: LayTblLok and LayTblUnl both pass 1,
        ' LayTblFrz and LayTblThw pass 2, and LayTblOff and LayTblOnn pass 3. A change to a code
        ' must be made in both members of the pair.
        If AppLicense.SysLicValidate(0) = True Then LayCmdUtils.TableProcess(2)
    End Sub

    <CommandMethod("LayTblJoi")>
    Public Shared Sub LayTblJoi()
        ' LayTblJoi calls MoveObjects, and LayTblEra calls EraseObjects; both are LayCmdUtils
        ' methods.
        If AppLicense.SysLicValidate(0) = True Then LayCmdUtils.MoveObjects()
    End Sub

    <CommandMethod("LayTblLib")>
    Public Shared Sub LayTblLib()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New LayLibrarian())
        End If
    End Sub

    <CommandMethod("LayTblLok")>
    Public Shared Sub LayTblLok()
        If AppLicense.SysLicValidate(0) = True Then LayCmdUtils.TableProcess(1)
    End Sub

    <CommandMethod("LayTblMan")>
    Public Shared Sub LayTblMan()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New LayManager())
        End If
    End Sub

    <CommandMethod("LayTblOff")>
    Public Shared Sub LayTblOff()
        If AppLicense.SysLicValidate(0) = True Then LayCmdUtils.TableProcess(3)
    End Sub

    <CommandMethod("LayTblOnn")>
    Public Shared Sub LayTblOnn()
        If AppLicense.SysLicValidate(0) = True Then LayCmdUtils.TableRestore(3)
    End Sub

    <CommandMethod("LayTblPrp")>
    Public Shared Sub LayTblPrp()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New LayProperties())
        End If
    End Sub

    <CommandMethod("LayTblRep")>
    Public Shared Sub LayTblRep()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New LayReport())
        End If
    End Sub

    <CommandMethod("LayTblSet")>
    Public Shared Sub LayTblSet()
        If AppLicense.SysLicValidate(0) = True Then LayCmdUtils.SetCurrent()
    End Sub

    <CommandMethod("LayTblThw")>
    Public Shared Sub LayTblThw()
        If AppLicense.SysLicValidate(0) = True Then LayCmdUtils.TableRestore(2)
    End Sub

    <CommandMethod("LayTblUnl")>
    Public Shared Sub LayTblUnl()
        If AppLicense.SysLicValidate(0) = True Then LayCmdUtils.TableRestore(1)
    End Sub

    ''' <summary>
    ''' The Lnk commands make no license check of their own and call LinkSupport directly.
    ''' </summary>
    <CommandMethod("LnkAddDoc")>
    Public Shared Sub LnkAddDoc()
        LinkSupport.AddDocument()
    End Sub

    <CommandMethod("LnkAddSpr")>
    Public Shared Sub LnkAddSpr()
        LinkSupport.AddSpreadsheet()
    End Sub

    <CommandMethod("LnkAddTbl")>
    Public Shared Sub LnkAddTbl()
        LinkSupport.AddTable()
    End Sub

    <CommandMethod("LnkObjPrp")>
    Public Shared Sub LnkObjPrp()
        ' The picked object's id is stored in the shared LinkSupport.PrcOid before ComPropEdit is
        ' built, so the dialog works on that object. The dialog opens only when the id is valid.
        LinkSupport.PrcOid = LinkSupport.ObtainObject()
        If LinkSupport.PrcOid.IsValid = True Then
            Application.ShowModalDialog(New ComPropEdit)
        End If
    End Sub

    <CommandMethod("LnkRunApp")>
    Public Shared Sub LnkRunApp()
        LinkSupport.RunApplication()
    End Sub

    <CommandMethod("LnkUpdSel")>
    Public Shared Sub LnkUpdSel()
        ' ObtainCollection(True) gathers the objects, and UpdateLinked returns how many it
        ' updated. A count above zero is reported; zero or less gives the "already updated"
        ' message.
        Dim RunCnt As Integer = LinkSupport.UpdateLinked(LinkSupport.ObtainCollection(True), True)
        If RunCnt > 0 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & RunCnt & ") Objects Updated !!!", True)
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> All Selected Objects Already Updated !!!", True)
        End If
    End Sub

    <CommandMethod("LnkSysDef")>
    Public Shared Sub LnkSysDef()
        ' Opens AppSettings without a license check and without setting FrmOpt, so the dialog is
        ' built with whatever mode the last command left there. GenSysDef below does the same
        ' after a license check.
        Application.ShowModalDialog(New AppSettings)
    End Sub

    ''' <summary>
    ''' Transparent like DO2, so AU can be entered during another command's prompt.
    ''' </summary>
    <CommandMethod("AU", CommandFlags.Transparent)>
    Public Shared Sub GenAltUni()
        If AppLicense.SysLicValidate(0) = True Then MiscCmdUtils.AltUnits()
    End Sub

    <CommandMethod("CnvLeaMle")>
    Public Shared Sub CnvLeaMle()
        If AppLicense.SysLicValidate(0) = True Then Conversions.LeaderToMleader()
    End Sub

    <CommandMethod("CnvLinLea")>
    Public Shared Sub CnvLinLea()
        If AppLicense.SysLicValidate(0) = True Then Conversions.LinearToLeader()
    End Sub

    <CommandMethod("CnvRegPln")>
    Public Shared Sub CnvRegPln()
        If AppLicense.SysLicValidate(0) = True Then Conversions.RegionToPoly()
    End Sub

    ''' <summary>
    ''' CnvSolFac and CnvSolPln share SolidToOther and differ only by the code passed, 2 or 1.
    ''' </summary>
    <CommandMethod("CnvSolFac")>
    Public Shared Sub CnvSolFac()
        If AppLicense.SysLicValidate(0) = True Then Conversions.SolidToOther(2)
    End Sub

    <CommandMethod("CnvSolPln")>
    Public Shared Sub CnvSolPln()
        If AppLicense.SysLicValidate(0) = True Then Conversions.SolidToOther(1)
    End Sub

    <CommandMethod("CnvTxtDef")>
    Public Shared Sub CnvTxtDef()
        If AppLicense.SysLicValidate(0) = True Then Conversions.TextToAttDef()
    End Sub

    <CommandMethod("CnvTxtLea")>
    Public Shared Sub CnvTxtLea()
        If AppLicense.SysLicValidate(0) = True Then Conversions.TextToLeader()
    End Sub

    <CommandMethod("CnvTxtMtx")>
    Public Shared Sub CnvTxtMtx()
        If AppLicense.SysLicValidate(0) = True Then Conversions.TextToMtext()
    End Sub

    <CommandMethod("GenAidDel")>
    Public Shared Sub GenAidDel()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New AppIdDelete())
        End If
    End Sub

    <CommandMethod("GenAidLst")>
    Public Shared Sub GenAidLst()
        If AppLicense.SysLicValidate(0) = True Then MiscCmdUtils.AppIdList()
    End Sub

    <CommandMethod("GenAidRen")>
    Public Shared Sub GenAidRen()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New AppIdRename())
        End If
    End Sub

    <CommandMethod("GenDwgNot")>
    Public Shared Sub GenDwgNot()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New GenDwgNotes())
        End If
    End Sub

    <CommandMethod("GenLtpMgr")>
    Public Shared Sub GenLtpMgr()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New LtypeManager())
        End If
    End Sub

    <CommandMethod("GenLtpScl")>
    Public Shared Sub GenLtpScl()
        If AppLicense.SysLicValidate(0) = True Then Application.ShowModalDialog(New LtypeScale)
    End Sub

    <CommandMethod("GenPdfMan")>
    Public Shared Sub GenPdfMan()
        ' The tool-tab mode of the same PdfManager dialog used by ImpPdfFil.
        If AppLicense.SysLicValidate(0) = True Then AppSupport.FrmOpt = "TabToo" : Application.ShowModalDialog(New PdfManager)
    End Sub

    <CommandMethod("GenPtsImp")>
    Public Shared Sub GenPtsImp()
        If AppLicense.SysLicValidate(0) = True Then MiscCmdUtils.PointFile()
    End Sub

    <CommandMethod("GenPtsExp")>
    Public Shared Sub GenPtsExp()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New PntExport())
        End If
    End Sub

    ''' <summary>
    ''' GenPltFil and GenPltMrg show only an unsupported-function notice after the license check.
    ''' </summary>
    <CommandMethod("GenPltFil")>
    Public Shared Sub GenPltFil()
        If AppLicense.SysLicValidate(0) = True Then
            MsgBox("Function Currently Unsupported on BricsCAD !!!")
        End If
    End Sub

    <CommandMethod("GenPltMrg")>
    Public Shared Sub GenPltMrg()
        If AppLicense.SysLicValidate(0) = True Then MsgBox("Function Currently Unsupported on BricsCAD !!!")
    End Sub

    <CommandMethod("GenQuiKey")>
    Public Shared Sub GenQuiKey()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New QuickKeys())
        End If
    End Sub

    <CommandMethod("GenSysDef")>
    Public Shared Sub GenSysDef()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New AppSettings())
        End If
    End Sub

    <CommandMethod("GenVarEdt")>
    Public Shared Sub GenVarEdt()
        ' At version 19 or above the built-in SYSVDLG command is queued instead. The "_." prefix
        ' asks for the English, built-in command even if it has been redefined. This branch makes
        ' no license check; the check happens only on the ElseIf path that opens VariableEdit.
        If SupExtEditor.VersionNum(SupExtEditor.ActEdt) >= 19 Then
            SupExtEditor.SendCommand(SupExtEditor.ActEdt, "_." & "SYSVDLG" & vbCr, False, True, True)
        ElseIf AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New VariableEdit())
        End If
    End Sub

    ''' <summary>
    ''' The object commands each call one ObjCmdUtils method, except those that open a dialog and
    ''' ObjDatMgr with its palette.
    ''' </summary>
    <CommandMethod("ObjBrkDiv")>
    Public Shared Sub ObjBrkDiv()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.BreakDivide()
    End Sub

    <CommandMethod("ObjBrkMea")>
    Public Shared Sub ObjBrkMea()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.BreakMeasure()
    End Sub

    <CommandMethod("ObjBrkPnt")>
    Public Shared Sub ObjBrkPnt()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.BreakAtPoint()
    End Sub

    <CommandMethod("ObjCnvTyp")>
    Public Shared Sub ObjCnvTyp()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.Convert()
    End Sub

    <CommandMethod("ObjDatMgr")>
    Public Shared Sub ObjDatMgr()
        If AppLicense.SysLicValidate(0) = True Then
            If DatEdt Is Nothing Then
                ' Same build-once pattern, with the ObjDataEdit control added under "ObjDatMgr"
                ' and a minimum size of 275 by 75.
                DatEdt = New Bricscad.Windows.PaletteSet("ObjDatMgr", New Guid("138CB1BA-DD8A-44CA-8248-40C1DFC7D11E"))
                Dim ObjUse As New ObjDataEdit
                DatEdt.Add("ObjDatMgr", ObjUse)
                DatEdt.MinimumSize = New Size(275, 75)
                ' KeepFocus is set True only for this palette among those built here.
                DatEdt.KeepFocus = True
            End If
            DatEdt.Visible = True
        End If
    End Sub

    <CommandMethod("ObjDelDup")>
    Public Shared Sub ObjDelDup()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.DeleteDups()
    End Sub

    <CommandMethod("ObjDelNul")>
    Public Shared Sub ObjDelNul()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.DelNullText()
    End Sub

    <CommandMethod("ObjDelPrx")>
    Public Shared Sub ObjDelPrx()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.DelProxies()
    End Sub

    <CommandMethod("ObjDelZer")>
    Public Shared Sub ObjDelZer()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.DelZeroLen()
    End Sub

    <CommandMethod("ObjElvTxt")>
    Public Shared Sub ObjElvTxt()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.ElevateAnno()
    End Sub

    <CommandMethod("ObjExpLow")>
    Public Shared Sub ObjExpLow()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.ExplodeLow()
    End Sub

    <CommandMethod("ObjGrpCmd")>
    Public Shared Sub ObjGrpCmd()
        ' ObjGrpCmd calls a method of the same name on ObjGroupCmd; ObjGrpMgr below opens the
        ' ObjGroupDia dialog.
        If AppLicense.SysLicValidate(0) = True Then ObjGroupCmd.ObjGrpCmd()
    End Sub

    <CommandMethod("ObjGrpMgr")>
    Public Shared Sub ObjGrpMgr()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ObjGroupDia())
        End If
    End Sub

    <CommandMethod("ObjHypEdt")>
    Public Shared Sub ObjHypEdt()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ObjHyperEdit())
        End If
    End Sub

    <CommandMethod("ObjHypOpn")>
    Public Shared Sub ObjHypOpn()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.HyperLaunch()
    End Sub

    <CommandMethod("ObjLayCol")>
    Public Shared Sub ObjLayCol()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.LayerByColor()
    End Sub

    <CommandMethod("ObjMgrDia")>
    Public Shared Sub ObjMgrDia()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ObjManager())
        End If
    End Sub

    <CommandMethod("ObjModFlt")>
    Public Shared Sub ObjModFlt()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.Flatten()
    End Sub

    <CommandMethod("ObjNudMov")>
    Public Shared Sub ObjNudMov()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ObjNudge())
        End If
    End Sub

    <CommandMethod("ObjOfsTwo")>
    Public Shared Sub ObjOfsTwo()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.OffsetsDual()
    End Sub

    <CommandMethod("ObjOidCmd")>
    Public Shared Sub ObjOidCmd()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.ObjectIdCmds()
    End Sub

    <CommandMethod("ObjPurExt")>
    Public Shared Sub ObjPurExt()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.PurgeExternals()
    End Sub

    <CommandMethod("ObjRotCtr")>
    Public Shared Sub ObjRotCtr()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.RotateMiddle()
    End Sub

    <CommandMethod("ObjSclCtr")>
    Public Shared Sub ObjSclCtr()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.ScaleMiddle()
    End Sub

    <CommandMethod("ObjSclXyz")>
    Public Shared Sub ObjSclXyz()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.ScaleXYZ()
    End Sub

    <CommandMethod("ObjSelAre")>
    Public Shared Sub ObjSelAre()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.SelectByArea()
    End Sub

    <CommandMethod("ObjSelElv")>
    Public Shared Sub ObjSelElv()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.SelectByElev()
    End Sub

    <CommandMethod("ObjSelNon")>
    Public Shared Sub ObjSelNon()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.SelectNon()
    End Sub

    <CommandMethod("ObjSetCur")>
    Public Shared Sub ObjSetCur()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.SetCurrent()
    End Sub

    <CommandMethod("ObjShrWrp")>
    Public Shared Sub ObjShrWrp()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.ShrinkWrap()
    End Sub

    <CommandMethod("ObjSnpEnd")>
    Public Shared Sub ObjSnpEnd()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.SnapEndsToPoint()
    End Sub

    <CommandMethod("ObjUcsFix")>
    Public Shared Sub ObjUcsFix()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.FixExtrusion()
    End Sub

    <CommandMethod("ObjUndDel")>
    Public Shared Sub ObjUndDel()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New ObjUnErase())
        End If
    End Sub

    <CommandMethod("ObjXdaStr")>
    Public Shared Sub ObjXdaStr()
        If AppLicense.SysLicValidate(0) = True Then ObjCmdUtils.XDataStrip()
    End Sub

    ''' <summary>
    ''' The path commands each call one PathCmdUtils method, with no dialog between the license
    ''' check and the call.
    ''' </summary>
    <CommandMethod("PthBrkOpt")>
    Public Shared Sub PthBrkOpt()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Break()
    End Sub

    <CommandMethod("PthClsOpt")>
    Public Shared Sub PthClsOpt()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Close()
    End Sub

    <CommandMethod("PthCnvTyp")>
    Public Shared Sub PthCnvTyp()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Convert()
    End Sub

    <CommandMethod("PthChgOrg")>
    Public Shared Sub PthChgOrg()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Origin()
    End Sub

    <CommandMethod("PthDatOut")>
    Public Shared Sub PthDatOut()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Output()
    End Sub

    <CommandMethod("PthDrwOfs")>
    Public Shared Sub PthDrwOfs()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Offsets()
    End Sub

    <CommandMethod("PthElvOpt")>
    Public Shared Sub PthElvOpt()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Elevations()
    End Sub

    <CommandMethod("PthGeoAud")>
    Public Shared Sub PthGeoAud()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Audit()
    End Sub

    <CommandMethod("PthGrdElv")>
    Public Shared Sub PthGrdElv()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Grade()
    End Sub

    <CommandMethod("PthMrkOpt")>
    Public Shared Sub PthMrkOpt()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Mark()
    End Sub

    <CommandMethod("PthPrjSur")>
    Public Shared Sub PthPrjSur()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Project()
    End Sub

    <CommandMethod("PthRemArc")>
    Public Shared Sub PthRemArc()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.RemoveArcs()
    End Sub

    <CommandMethod("PthSclOpt")>
    Public Shared Sub PthSclOpt()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Scale()
    End Sub

    <CommandMethod("PthSelCmd")>
    Public Shared Sub PthSelCmd()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.SelectBy()
    End Sub

    <CommandMethod("PthSegAdj")>
    Public Shared Sub PthSegAdj()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Segment()
    End Sub

    <CommandMethod("PthSegRev")>
    Public Shared Sub PthSegRev()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Reverse()
    End Sub

    <CommandMethod("PthSegStr")>
    Public Shared Sub PthSegStr()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Straighten()
    End Sub

    <CommandMethod("PthSetClk")>
    Public Shared Sub PthSetClk()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.SetClkWise()
    End Sub

    <CommandMethod("PthVtxDen")>
    Public Shared Sub PthVtxDen()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Densify()
    End Sub

    <CommandMethod("PthVtxTag")>
    Public Shared Sub PthVtxTag()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.TagEdit()
    End Sub

    <CommandMethod("PthVtxWed")>
    Public Shared Sub PthVtxWed()
        If AppLicense.SysLicValidate(0) = True Then PathCmdUtils.Weed()
    End Sub

    ''' <summary>
    ''' The polyline commands split between PolyCmdUtils methods and Poly dialogs (PolyEditor,
    ''' PolyEditElev, PolyGradeRep, PolyMetsBnds, PolyDirection, PolyFillet3D).
    ''' </summary>
    <CommandMethod("PlnClsChk")>
    Public Shared Sub PlnClsChk()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.FixClose()
    End Sub

    <CommandMethod("PlnCnvInt")>
    Public Shared Sub PlnCnvInt()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.ConvTo3dByIsect()
    End Sub

    <CommandMethod("PlnCnvNod")>
    Public Shared Sub PlnCnvNod()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.ConvTo3dByNodes()
    End Sub

    <CommandMethod("PlnDrwCon")>
    Public Shared Sub PlnDrwCon()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.DrawContinue()
    End Sub

    <CommandMethod("PlnDrwMid")>
    Public Shared Sub PlnDrwMid()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.DrawMidway()
    End Sub

    <CommandMethod("PlnEdtDia")>
    Public Shared Sub PlnEdtDia()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New PolyEditor())
        End If
    End Sub

    <CommandMethod("PlnEdtElv")>
    Public Shared Sub PlnEdtElv()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New PolyEditElev())
        End If
    End Sub

    <CommandMethod("PlnGrdRep")>
    Public Shared Sub PlnGrdRep()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New PolyGradeRep())
        End If
    End Sub

    <CommandMethod("PlnMetBnd")>
    Public Shared Sub PlnMetBnd()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New PolyMetsBnds())
        End If
    End Sub

    <CommandMethod("PlnOfs3dp")>
    Public Shared Sub PlnOfs3dp()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.Offset3d()
    End Sub

    <CommandMethod("PlnProWid")>
    Public Shared Sub PlnProWid()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.Proportional()
    End Sub

    <CommandMethod("PlnPrjVtx")>
    Public Shared Sub PlnPrjVtx()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.Project()
    End Sub

    <CommandMethod("PlnPrpSla")>
    Public Shared Sub PlnPrpSla()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.Slant()
    End Sub

    <CommandMethod("PlnSetDir")>
    Public Shared Sub PlnSetDir()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New PolyDirection())
        End If
    End Sub

    <CommandMethod("PlnSplCom")>
    Public Shared Sub PlnSplCom()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.Commit()
    End Sub

    <CommandMethod("PlnThrFil")>
    Public Shared Sub PlnThrFil()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New PolyFillet3D())
        End If
    End Sub

    <CommandMethod("PlnVtxDel")>
    Public Shared Sub PlnVtxDel()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.VertexDelete()
    End Sub

    <CommandMethod("PlnVtxEdt")>
    Public Shared Sub PlnVtxEdt()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.VertexEdit()
    End Sub

    <CommandMethod("PlnVtxIns")>
    Public Shared Sub PlnVtxIns()
        If AppLicense.SysLicValidate(0) = True Then PolyCmdUtils.VertexInsert()
    End Sub

    ''' <summary>
    ''' The surface commands call three helper classes: SurCmdUtils for break, report and create,
    ''' MesCmdUtils for the mesh and contour work, and FacCmdUtils for faces.
    ''' </summary>
    <CommandMethod("SurBrkObj")>
    Public Shared Sub SurBrkObj()
        If AppLicense.SysLicValidate(0) = True Then SurCmdUtils.Break()
    End Sub

    <CommandMethod("SurDrwCon")>
    Public Shared Sub SurDrwCon()
        If AppLicense.SysLicValidate(0) = True Then MesCmdUtils.Contour()
    End Sub

    <CommandMethod("SurDrwEdg")>
    Public Shared Sub SurDrwEdg()
        If AppLicense.SysLicValidate(0) = True Then MesCmdUtils.Edges()
    End Sub

    <CommandMethod("SurFacCon")>
    Public Shared Sub SurFacCon()
        If AppLicense.SysLicValidate(0) = True Then FacCmdUtils.FaceCmds()
    End Sub

    <CommandMethod("SurInqRep")>
    Public Shared Sub SurInqRep()
        If AppLicense.SysLicValidate(0) = True Then SurCmdUtils.Report()
    End Sub

    <CommandMethod("SurMakNew")>
    Public Shared Sub SurMakNew()
        If AppLicense.SysLicValidate(0) = True Then SurCmdUtils.Create()
    End Sub

    <CommandMethod("SurMesCnv")>
    Public Shared Sub SurMesCnv()
        If AppLicense.SysLicValidate(0) = True Then MesCmdUtils.ConvertFile()
    End Sub

    <CommandMethod("SurMesImp")>
    Public Shared Sub SurMesImp()
        If AppLicense.SysLicValidate(0) = True Then MesCmdUtils.ImportMesh()
    End Sub

    <CommandMethod("SurMesFrg")>
    Public Shared Sub SurMesFrg()
        If AppLicense.SysLicValidate(0) = True Then MesCmdUtils.ExplodeMesh()
    End Sub

    <CommandMethod("SurMesSta")>
    Public Shared Sub SurMesSta()
        If AppLicense.SysLicValidate(0) = True Then MesCmdUtils.Statistics()
    End Sub

    <CommandMethod("TblCnvAtt")>
    Public Shared Sub TblCnvAtt()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New TblConvBlock())
        End If
    End Sub

    <CommandMethod("TblCnvMtx")>
    Public Shared Sub TblCnvMtx()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New TblConvMtext())
        End If
    End Sub

    <CommandMethod("TblCnvTxt")>
    Public Shared Sub TblCnvTxt()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New TblConvText())
        End If
    End Sub

    <CommandMethod("TblExpClp")>
    Public Shared Sub TblExpClp()
        ' The export commands pass a TblPrcFmt value to ExportTo: Clip, File, Word or Excel.
        If AppLicense.SysLicValidate(0) = True Then TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.Clip)
    End Sub

    <CommandMethod("TblExpFil")>
    Public Shared Sub TblExpFil()
        If AppLicense.SysLicValidate(0) = True Then TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.File)
    End Sub

    <CommandMethod("TblExpWrd")>
    Public Shared Sub TblExpWrd()
        If AppLicense.SysLicValidate(0) = True Then TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.Word)
    End Sub

    <CommandMethod("TblExpXls")>
    Public Shared Sub TblExpXls()
        If AppLicense.SysLicValidate(0) = True Then TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.Excel)
    End Sub

    <CommandMethod("TblImpClp")>
    Public Shared Sub TblImpClp()
        ' Import uses the same enumeration, but only Clip, File and Excel have commands; there is
        ' no Word import.
        If AppLicense.SysLicValidate(0) = True Then TblCmdUtils.ImportFrom(TblCmdUtils.TblPrcFmt.Clip)
    End Sub

    <CommandMethod("TblImpFil")>
    Public Shared Sub TblImpFil()
        If AppLicense.SysLicValidate(0) = True Then TblCmdUtils.ImportFrom(TblCmdUtils.TblPrcFmt.File)
    End Sub

    <CommandMethod("TblImpXls")>
    Public Shared Sub TblImpXls()
        If AppLicense.SysLicValidate(0) = True Then TblCmdUtils.ImportFrom(TblCmdUtils.TblPrcFmt.Excel)
    End Sub

    <CommandMethod("TblMakCal")>
    Public Shared Sub TblMakCal()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New TblCalendar())
        End If
    End Sub

    <CommandMethod("TblMakNew")>
    Public Shared Sub TblMakNew()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New TblCreateNew())
        End If
    End Sub

    <CommandMethod("TblModDec")>
    Public Shared Sub TblModDec()
        ' TblModDec calls StripCodes on TblCmdUtils.
        If AppLicense.SysLicValidate(0) = True Then TblCmdUtils.StripCodes()
    End Sub

    <CommandMethod("TblModJoi")>
    Public Shared Sub TblModJoi()
        If AppLicense.SysLicValidate(0) = True Then TblCmdUtils.JoinTwo()
    End Sub

    <CommandMethod("TblSrtRow")>
    Public Shared Sub TblSrtRow()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New TblSortRows())
        End If
    End Sub

    <CommandMethod("TblStyScl")>
    Public Shared Sub TblStyScl()
        If AppLicense.SysLicValidate(0) = True Then TblCmdUtils.StyleScale()
    End Sub

    ''' <summary>
    ''' The Xref commands are mostly dialogs; LayerCompare, ChangePathType and PurgeUnused go to
    ''' XrefCmdUtils.
    ''' </summary>
    <CommandMethod("XrfAttMul")>
    Public Shared Sub XrfAttMul()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New XrefAttach())
        End If
    End Sub

    <CommandMethod("XrfDetMul")>
    Public Shared Sub XrfDetMul()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New XrefDetach())
        End If
    End Sub

    <CommandMethod("XrfExtMul")>
    Public Shared Sub XrfExtMul()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New XrefExtract())
        End If
    End Sub

    <CommandMethod("XrfLayCmp")>
    Public Shared Sub XrfLayCmp()
        If AppLicense.SysLicValidate(0) = True Then XrefCmdUtils.LayerCompare()
    End Sub

    <CommandMethod("XrfRevRef")>
    Public Shared Sub XrfRevRef()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New XrefLookup())
        End If
    End Sub

    <CommandMethod("XrfOpnDwg")>
    Public Shared Sub XrfOpnDwg()
        If AppLicense.SysLicValidate(0) = True Then
            ' The same clear, fill, open and activate sequence as DwgOpnFil, with the list filled
            ' by the XrefOpen dialog.
            AppSupport.OpnCol.Clear()
            Application.ShowModalDialog(New XrefOpen())
            If AppSupport.OpnCol.Count > 0 Then
                Dim OneFil As String = ""
                For Each OneFil In AppSupport.OpnCol
                    SupExtEditor.DwgOpen(SupExtEditor.ActEdt, OneFil, False)
                Next
                ' OneFil holds the last path in OpnCol, so only that drawing is activated after
                ' all of them are opened.
                SupExtEditor.Activate(SupExtEditor.ActEdt, OneFil)
            End If
        End If
    End Sub

    <CommandMethod("XrfPthTyp")>
    Public Shared Sub XrfPthTyp()
        If AppLicense.SysLicValidate(0) = True Then XrefCmdUtils.ChangePathType()
    End Sub

    <CommandMethod("XrfPurUnu")>
    Public Shared Sub XrfPurUnu()
        If AppLicense.SysLicValidate(0) = True Then XrefCmdUtils.PurgeUnused()
    End Sub

    <CommandMethod("XrfDatRep")>
    Public Shared Sub XrfDatRep()
        If AppLicense.SysLicValidate(0) = True Then
            Application.ShowModalDialog(New XrefReport())
        End If
    End Sub

End Class
