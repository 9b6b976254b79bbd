' Registers the add-in's typed commands and LISP functions with the CAD host through
' Teigha.Runtime attributes. The host calls each Shared method by its attribute string, so method
' names are never typed by the user. Most commands first call AppLicense.SysLicValidate(0), then
' run a helper-class routine, open a modal form through Application.ShowModalDialog, or show a
' dockable palette. Palettes live in Shared PaletteSet fields that are built on first use and only
' re-shown afterwards. Several commands steer the forms they open through shared values such as
' FrmOpt, AppSupport.OpnCol or DiaRes, set before or read after the form runs. LISP functions read
' a ResultBuffer and answer T, nil, a string or a list.
Imports System
Imports System.IO
Imports System.Text
Imports System.Data
Imports IntelliCAD.ApplicationServices
Imports Teigha.DatabaseServices
Imports IntelliCAD.EditorInput
Imports IntelliCAD.Geometry
Imports IntelliCAD.Windows
''' <summary>
''' Holds only Shared members, so the host needs no instance of the class to run a command. The
''' palette fields below therefore keep their values for as long as the assembly stays loaded.
''' </summary>
Public Class AppCommands

    ''' <summary>
    ''' Each field caches one palette set for the command that builds it. Nothing means that command
    ''' has not run yet in this session. No code here sets a field back to Nothing, so later calls
    ''' reuse the same window and its panel.
    ''' </summary>
    Private Shared KeyNot As PaletteSet = Nothing
    Private Shared AttEva As PaletteSet = Nothing
    ''' <summary>
    ''' Cached by the DisFltDwg command; the field name does not follow the command name.
    ''' </summary>
    Private Shared DwgStr As PaletteSet = Nothing
    ''' <summary>
    ''' Cached by DisFltKey. This is a different field from KeyNot, which belongs to AnnKeyNot.
    ''' </summary>
    Private Shared KeyPal As PaletteSet = Nothing
    Private Shared NumPal As PaletteSet = Nothing
    Private Shared OsnPal As PaletteSet = Nothing
    Private Shared PikPal As PaletteSet = Nothing
    Private Shared RelPal As PaletteSet = Nothing
    ''' <summary>
    ''' Cached by the DisFltSta palette command, not by the DwgLaySta batch command.
    ''' </summary>
    Private Shared LaySta As PaletteSet = Nothing
    Private Shared DwgHis As PaletteSet = Nothing
    Private Shared ImgBro As PaletteSet = Nothing
    Private Shared LyoMgr As PaletteSet = Nothing
    ''' <summary>
    ''' Cached by ObjDatMgr; the name DatEdt does not follow the command name.
    ''' </summary>
    Private Shared DatEdt As PaletteSet = Nothing

#Region " Programer Use Only "

    ''' <summary>
    ''' Registered as TESTTP with an empty body, so typing it does nothing and no license check
    ''' runs.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("TESTTP")> _
    Public Shared Sub TESTTP()

    End Sub

#End Region

#Region " User Commands "

    '==============================================================================
    '*  Command:  TPCLEAR
    '*  Summary:  Clears CAD Screen, Minimizes Clutter
    '==============================================================================

    <Teigha.Runtime.CommandMethod("TPCLEAR")> _
    Public Shared Sub TPCLEAR()

        ' Runs without the license check, like every command in this group. It hands DrawClear the
        ' shared ActEdt editor reference.
        DrawClear(ActEdt)

    End Sub

    '==============================================================================
    '*  Command:  TPCUI
    '*  Summary:  Reloads the Partial Menu
    '==============================================================================

    <Teigha.Runtime.CommandMethod("TPCUI")> _
    Public Shared Sub TPCuiLod()

        ' Both parts come from the assembly's own metadata: the folder it was loaded from plus a
        ' trailing backslash, and its ProductName. ProductName serves both as the menu group name
        ' to unload and as the .cuix file stem.
        Dim DpaStr As String = My.Application.Info.DirectoryPath & "\"
        Dim CuiFil As String = My.Application.Info.ProductName

        ' Unloading comes first, so the group is not already present when the file is loaded
        ' again. With ProductName P in folder D, the load path is D\P.cuix. This only lines up
        ' when the menu's group name equals ProductName.
        Application.UnloadPartialMenu(CuiFil)
        Application.LoadPartialMenu(DpaStr & CuiFil & ".cuix")

    End Sub

    '==============================================================================
    '*  Command:  SupShoHlp
    '*  Summary:  Activates Online Help
    '==============================================================================

    <Teigha.Runtime.CommandMethod("SupShoHlp")> _
    Public Shared Sub SupShoHlp()

        ' Passes the topic with a leading @ and its .htm extension kept. dstp_showhelp strips .htm
        ' before calling the same ShowHelp.
        SupExtEditor.ShowHelp(ActEdt, "@index.htm")

    End Sub

    '==============================================================================
    '*  Command:  SupMaiPac
    '*  Summary:  Activates Mail to Tool.Pac Support Personnel
    '==============================================================================

    <Teigha.Runtime.CommandMethod("SupMaiPac")> _
    Public Shared Sub SupMaiPac()

        ' Hands a mailto URI to the shell, which opens whatever program is registered for that
        ' scheme. Nothing here checks that one exists.
        System.Diagnostics.Process.Start("mailto:support@toolsupport.example")

    End Sub

    '==============================================================================
    '*  Command:  AboutToolPac
    '*  Summary:  Calls Tool.PAC About Form
    '==============================================================================

    <Teigha.Runtime.CommandMethod("AboutToolPac")> _
    Public Shared Sub AboutToolPac()

        ' A new About form is built on each call and shown modally, so the command returns only
        ' after the user closes it.
        Application.ShowModalDialog(New AppAbout)

    End Sub

#End Region

#Region " LISP Access "

    ''' <summary>
    ''' Returns the LISP atom T for any arguments, so LISP code gets a non-nil answer whenever these
    ''' functions are registered.
    ''' </summary>
    <Teigha.Runtime.LispFunction("dstp_loaded")> _
    Public Shared Function dstp_loaded(ByVal ArgBuf As ResultBuffer) As ResultBuffer

        Return New ResultBuffer(New TypedValue(LispDataType.T_atom, True))

    End Function

    <Teigha.Runtime.LispFunction("dstp_echoline")> _
    Public Shared Function dstp_echoline(ByVal ArgBuf As ResultBuffer) As ResultBuffer

        ' Only the first argument is read. At least one must be supplied, since GetValue(0) needs
        ' an element to exist.
        Dim ArgArr As Array = ArgBuf.AsArray

        Dim TarVal As TypedValue = CType(ArgArr.GetValue(0), TypedValue)
        ' ToString lets numbers and other atoms be echoed as text, in their .NET string form under
        ' the current culture.
        Dim OutTxt As String = TarVal.Value.ToString

        ' The CR LF prefix starts the echo on a fresh command-line row instead of appending it to
        ' the prompt already shown.
        SupExtEditor.EchoString(ActEdt, Chr(13) & Chr(10) & OutTxt, True)

        ' Always answers T after echoing, whatever the argument held.
        Return New ResultBuffer(New TypedValue(LispDataType.T_atom, True))

    End Function

    <Teigha.Runtime.LispFunction("dstp_isvalid")> _
    Public Shared Function dstp_isvalid(ByVal ArgBuf As ResultBuffer) As ResultBuffer

        ' Maps the license check straight to LISP truth: T when SysLicValidate(0) passes, nil
        ' otherwise. No other gate applies to this function.
        If AppLicense.SysLicValidate(0) Then Return New ResultBuffer(New TypedValue(LispDataType.T_atom, True)) Else Return New ResultBuffer(New TypedValue(LispDataType.Nil, False))

    End Function

    ''' <summary>
    ''' Shows a multi-select open dialog and returns the path of a temporary text file listing the
    ''' picks, or an empty string on cancel. The arguments are the title, then either the extension
    ''' alone or a default folder followed by the extension.
    ''' </summary>
    <Teigha.Runtime.LispFunction("dstp_getfilem")> _
    Public Shared Function dstp_getfilem(ByVal ArgBuf As ResultBuffer) As String

        Dim ArgArr As Array = ArgBuf.AsArray

        Dim DlgTag As TypedValue = CType(ArgArr.GetValue(0), TypedValue)
        ' Both stay empty unless the argument count is exactly two or three. One argument, or four
        ' and more, leaves only the title in use.
        Dim DlgDir As String = "" : Dim DlgFil As String = ""

        If ArgArr.Length = 2 Then
            ' Two arguments: the second is taken as the bare extension, for example dwg without a
            ' dot.
            Dim FilTyp As TypedValue = CType(ArgArr.GetValue(1), TypedValue)
            DlgFil = FilTyp.Value.ToString
        ElseIf ArgArr.Length = 3 Then
            Dim DlgDef As TypedValue = CType(ArgArr.GetValue(1), TypedValue)
            Dim FilTyp As TypedValue = CType(ArgArr.GetValue(2), TypedValue)
            ' A nil default folder arrives as a Nothing value and is skipped, which leaves DlgDir
            ' empty.
            If Not DlgDef.Value Is Nothing Then DlgDir = DlgDef.Value.ToString
            DlgFil = FilTyp.Value.ToString
        End If

        Dim SltDat As New ResultBuffer

        Dim FilDlg As New OpenFileDialog
        FilDlg.Title = DlgTag.Value.ToString
        If SupExtStrings.IsValid(DlgDir) Then FilDlg.InitialDirectory = DlgDir
        ' The description and the pattern are the same text: extension dwg gives "*.dwg|*.dwg",
        ' one entry labelled by its own pattern. With no extension the filter becomes "*.|*.".
        FilDlg.Filter = "*." & DlgFil & "|*." & DlgFil
        FilDlg.Multiselect = True

        If FilDlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' GetTempFileName creates an empty, uniquely named file in the user's temp folder and
            ' returns its path. The writer below then fills it, and the file stays on disk for the
            ' caller to read.
            Dim SltFil As String = Path.GetTempFileName

            ' Append False truncates the file. Encoding.Default writes in the system code page
            ' under .NET Framework, so the LISP reader must use that encoding. Layout: the first
            ' line is the count, then one full path per line in FileNames order. For example, two
            ' picks give "2" followed by two path lines.
            Using SltWrt As New StreamWriter(SltFil, False, System.Text.Encoding.Default)
                SltWrt.WriteLine(FilDlg.FileNames.Length)
                For Each FilTmp As String In FilDlg.FileNames
                    SltWrt.WriteLine(FilTmp)
                Next
                SltWrt.Close()
            End Using

            ' Goes back to LISP as a plain string; the caller then reads the listed paths from
            ' that file.
            Return SltFil

        Else

            ' Cancel returns an empty string rather than nil, so LISP callers test for "".
            Return String.Empty

        End If

    End Function

    ''' <summary>
    ''' Lets the user pick a folder. The first argument is the prompt text and an optional second
    ''' gives the starting folder. Returns the chosen path, or an empty string on cancel.
    ''' </summary>
    <Teigha.Runtime.LispFunction("dstp_getfolder")> _
    Public Shared Function dstp_getfolder(ByVal ArgBuf As ResultBuffer) As String

        Dim StrVal As String = ""
        Dim ArgArr As Array = ArgBuf.AsArray
        Dim DlgTag As TypedValue = CType(ArgArr.GetValue(0), TypedValue)
        Dim DlgFil As String = DlgTag.Value.ToString
        Dim DlgDir As String = ""

        ' Exactly two arguments are needed for a starting folder; any other count opens the dialog
        ' without one.
        If ArgArr.Length = 2 Then
            Dim PthVar As TypedValue = CType(ArgArr.GetValue(1), TypedValue)
            DlgDir = PthVar.Value.ToString
        End If

        Dim FolDlg As New FolderBrowserDialog
        ' Hiding the new-folder button means only folders that already exist can be chosen.
        FolDlg.ShowNewFolderButton = False
        FolDlg.Description = DlgTag.Value.ToString
        ' Set before ShowDialog, so the dialog opens positioned on that folder.
        If SupExtStrings.IsValid(DlgDir) Then FolDlg.SelectedPath = DlgDir

        If FolDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            StrVal = FolDlg.SelectedPath
        End If

        Return StrVal

    End Function

    ''' <summary>
    ''' Returns the name of every installed font family as one LISP string each. Any arguments are
    ''' ignored.
    ''' </summary>
    <Teigha.Runtime.LispFunction("dstp_getfonts")> _
    Public Shared Function dstp_getfonts(ByVal ArgBuf As ResultBuffer) As ResultBuffer

        Dim FntRes As New ResultBuffer

        ' === Loads Font Names into ResultBuffer
        For Each FntFam As System.Drawing.FontFamily In Drawing.FontFamily.Families
            ' Only each family's Name is added, so bold or italic faces of one family appear as a
            ' single entry.
            FntRes.Add(New TypedValue(LispDataType.Text, FntFam.Name))
        Next

        Return FntRes

    End Function

    ''' <summary>
    ''' Opens the help topic named by the first argument, after stripping its extension.
    ''' </summary>
    <Teigha.Runtime.LispFunction("dstp_showhelp")> _
    Public Shared Function dstp_showhelp(ByVal ArgBuf As ResultBuffer) As ResultBuffer

        Dim ArgArr As Array = ArgBuf.AsArray

        Dim TarVal As TypedValue = CType(ArgArr.GetValue(0), TypedValue)
        Dim OutTxt As String = TarVal.Value.ToString

        ' Replace removes every ".htm", not only a trailing one: "page.htm" becomes "page", and
        ' "a.htm.htm" becomes "a". The match is case-sensitive, so ".HTM" stays in place.
        OutTxt = OutTxt.Replace(".htm", "")

        SupExtEditor.ShowHelp(ActEdt, OutTxt)

        ' Answers T whether or not the topic exists.
        Return New ResultBuffer(New TypedValue(LispDataType.T_atom, True))

    End Function

    ''' <summary>
    ''' Opens a modal edit box seeded with the first argument and returns the text it holds when the
    ''' dialog closes.
    ''' </summary>
    <Teigha.Runtime.LispFunction("dstp_textedit")> _
    Public Shared Function dstp_textedit(ByVal ArgBuf As ResultBuffer) As String

        Dim ArgArr As Array = ArgBuf.AsArray

        Dim TarVal As TypedValue = CType(ArgArr.GetValue(0), TypedValue)

        Dim TxtDlg As New GenTextEdit
        ' The text is set before ShowModalDialog, so the user edits the passed value. The dialog
        ' result is not inspected, so closing the box any way returns its current text.
        TxtDlg.TxtBox.Text = TarVal.Value.ToString : Application.ShowModalDialog(TxtDlg)

        Return TxtDlg.TxtBox.Text

    End Function

#End Region

#Region " Annotation Commands "

    ''' <summary>
    ''' From this group on, most bodies are guarded by SysLicValidate(0). When it returns False the
    ''' command ends with no message from this class. AlignSegment takes no arguments, so all its
    ''' input is gathered inside that routine.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("AnnAliSeg")> _
    Public Shared Sub AnnAliSeg()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.AlignSegment()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnBakMsk")> _
    Public Shared Sub AnnBakMsk()

        ' Forms opened this way are constructed fresh on each run, so their fields start over
        ' every time. ShowModalDialog blocks until the form closes.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AnnBackMask)

    End Sub

    <Teigha.Runtime.CommandMethod("AnnCpyClp")> _
    Public Shared Sub AnnCpyClp()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.CopyClip()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnChgCas")> _
    Public Shared Sub AnnChgCas()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.CaseChange()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnChgTxt")> _
    Public Shared Sub AnnChgTxt()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.EditContents()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnCntOcc")> _
    Public Shared Sub AnnCntOcc()

        ' CountOccurances and CountWords are separate parameterless routines, each behind its own
        ' command name.
        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.CountOccurances()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnCntWrd")> _
    Public Shared Sub AnnCntWrd()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.CountWords()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnEdtMul")> _
    Public Shared Sub AnnEdtMul()

        ' AnnEdtMul, AnnFindReplace and the other dialog commands in this group differ only in
        ' which form class they construct.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AnnEditMulti)

    End Sub

    <Teigha.Runtime.CommandMethod("AnnFndLin")> _
    Public Shared Sub AnnFndLin()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.FindWithLine()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnFndRep")> _
    Public Shared Sub AnnFndRep()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AnnFindReplace)

    End Sub

    <Teigha.Runtime.CommandMethod("AnnGenNot")> _
    Public Shared Sub AnnGenNot()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AnnGenNotes)

    End Sub

    <Teigha.Runtime.CommandMethod("AnnHndCpy")> _
    Public Shared Sub AnnHndCpy()

        ' AnnHndCpy and AnnHndPst call two separate AnnCmdUtils routines. Whatever links the copy
        ' to the paste is kept outside this class.
        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.HandleCopy()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnHndPst")> _
    Public Shared Sub AnnHndPst()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.HandlePaste()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnIncCpy")> _
    Public Shared Sub AnnIncCpy()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.IncrementCopy()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnIncFil")> _
    Public Shared Sub AnnIncFil()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AnnIncrFill)

    End Sub

    <Teigha.Runtime.CommandMethod("AnnKeyNot")> _
    Public Shared Sub AnnKeyNot()

        If AppLicense.SysLicValidate(0) Then

            ' The first call builds the palette set, adds one AnnKeyNotes panel under the key
            ' AnnKeyNot and sets a 200 by 500 minimum size. Later calls skip straight to showing
            ' the cached set.
            If KeyNot Is Nothing Then

                ' The Guid is a fixed identity for this palette set. Changing it makes the host
                ' treat it as a different palette set from any it saw before.
                KeyNot = New PaletteSet("AnnKeyNot", New Guid("F244E4F4-A630-41C0-867E-7E6999DBEE59"))
                Dim TmpPanel As New AnnKeyNotes : KeyNot.Add("AnnKeyNot", TmpPanel)
                KeyNot.MinimumSize = New Drawing.Size(200, 500)

            End If

            ' Setting Visible on every call reopens the palette after the user has closed it,
            ' without rebuilding the panel.
            KeyNot.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("AnnNumCnv")> _
    Public Shared Sub AnnNumCnv()

        ' NumericConv, NumericDec, NumericEval and NumericFactor are four parameterless routines,
        ' so each command's input is gathered inside its routine.
        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.NumericConv()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnNumDec")> _
    Public Shared Sub AnnNumDec()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.NumericDec()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnNumEva")> _
    Public Shared Sub AnnNumEva()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.NumericEval()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnNumFac")> _
    Public Shared Sub AnnNumFac()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.NumericFactor()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnNumWrd")> _
    Public Shared Sub AnnNumWrd()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AnnNumWords)

    End Sub

    <Teigha.Runtime.CommandMethod("AnnPreSuf")> _
    Public Shared Sub AnnPreSuf()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.PrefixSuffix()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnRedAlo")> _
    Public Shared Sub AnnRedAlo()

        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.ReadAloud()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnStyDis")> _
    Public Shared Sub AnnStyDis()

        ' StyleDisEmbed runs directly, while AnnStyMrg below opens the AnnStyleMerge form instead.
        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.StyleDisEmbed()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnStyMrg")> _
    Public Shared Sub AnnStyMrg()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AnnStyleMerge)

    End Sub

    <Teigha.Runtime.CommandMethod("AnnEncTxt")> _
    Public Shared Sub AnnEncTxt()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AnnEncrypt)

    End Sub

    <Teigha.Runtime.CommandMethod("AnnStrCod")> _
    Public Shared Sub AnnStrCod()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AnnStripCodes)

    End Sub

    <Teigha.Runtime.CommandMethod("AnnMinSiz")> _
    Public Shared Sub AnnMinSiz()

        ' SetMinSize is the last annotation routine; like the others it takes no arguments.
        If AppLicense.SysLicValidate(0) Then AnnCmdUtils.SetMinSize()

    End Sub

#End Region

#Region " Dimension Commands "

    ''' <summary>
    ''' Each dimension command either calls a parameterless DimCmdUtils routine or opens a form;
    ''' none of them passes arguments.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("DimObjJoi")> _
    Public Shared Sub DimObjJoi()

        If AppLicense.SysLicValidate(0) Then DimCmdUtils.JoinTwoDims()

    End Sub

    <Teigha.Runtime.CommandMethod("DimOvrAdd")> _
    Public Shared Sub DimOvrAdd()

        ' DimOvrAdd opens the DimOverride form, while DimOvrFlg below runs FlagOverride without a
        ' form.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DimOverride)

    End Sub

    <Teigha.Runtime.CommandMethod("DimOvrFlg")> _
    Public Shared Sub DimOvrFlg()

        If AppLicense.SysLicValidate(0) Then DimCmdUtils.FlagOverride()

    End Sub

    <Teigha.Runtime.CommandMethod("DimStyRep")> _
    Public Shared Sub DimStyRep()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DimReport)

    End Sub

#End Region

#Region " Field Commands "

    ''' <summary>
    ''' The field commands split between forms (FldLabelObj, FldEditor) and FldCmdUtils routines
    ''' (FindLink, UpdateAll). AnnFldDel only reports a notice.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("AnnFldAdd")> _
    Public Shared Sub AnnFldAdd()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New FldLabelObj)

    End Sub

    <Teigha.Runtime.CommandMethod("AnnFldDel")> _
    Public Shared Sub AnnFldDel()

        ' No license check runs before this notice, so every user gets the same message and
        ' nothing in the drawing changes.
        MsgBox("CAD engine does not support this function.", MsgBoxStyle.Exclamation, "ToolPac")

    End Sub

    <Teigha.Runtime.CommandMethod("AnnFldEdt")> _
    Public Shared Sub AnnFldEdt()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New FldEditor)

    End Sub

    <Teigha.Runtime.CommandMethod("AnnFldFnd")> _
    Public Shared Sub AnnFldFnd()

        If AppLicense.SysLicValidate(0) Then FldCmdUtils.FindLink()

    End Sub

    <Teigha.Runtime.CommandMethod("AnnFldUpd")> _
    Public Shared Sub AnnFldUpd()

        ' UpdateAll takes no arguments; which fields it covers is decided inside FldCmdUtils.
        If AppLicense.SysLicValidate(0) Then FldCmdUtils.UpdateAll()

    End Sub

#End Region

#Region " MText Commands "

    ''' <summary>
    ''' Every command in this group calls a parameterless MtxCmdUtils routine.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("MtxModCmd")> _
    Public Shared Sub MtxModCmd()

        If AppLicense.SysLicValidate(0) Then MtxCmdUtils.Modify()

    End Sub

    <Teigha.Runtime.CommandMethod("MtxJoiLin")> _
    Public Shared Sub MtxJoiLin()

        If AppLicense.SysLicValidate(0) Then MtxCmdUtils.JoinLines()

    End Sub

    <Teigha.Runtime.CommandMethod("MtxUpdClp")> _
    Public Shared Sub MtxUpdClp()

        ' MtxUpdClp maps to Update, while MtxExtUpd below maps to the separate ExtUpdSel.
        If AppLicense.SysLicValidate(0) Then MtxCmdUtils.Update()

    End Sub

    <Teigha.Runtime.CommandMethod("MtxExtChg")> _
    Public Shared Sub MtxExtChg()

        ' The MtxExt* commands map one-to-one onto ExtChange, ExtPlace, ExtLink, ExtRemove,
        ' ExtReplace and ExtUpdSel.
        If AppLicense.SysLicValidate(0) Then MtxCmdUtils.ExtChange()

    End Sub

    <Teigha.Runtime.CommandMethod("MtxExtPlc")> _
    Public Shared Sub MtxExtPlc()

        If AppLicense.SysLicValidate(0) Then MtxCmdUtils.ExtPlace()

    End Sub

    <Teigha.Runtime.CommandMethod("MtxExtLnk")> _
    Public Shared Sub MtxExtLnk()

        If AppLicense.SysLicValidate(0) Then MtxCmdUtils.ExtLink()

    End Sub

    <Teigha.Runtime.CommandMethod("MtxExtRem")> _
    Public Shared Sub MtxExtRem()

        If AppLicense.SysLicValidate(0) Then MtxCmdUtils.ExtRemove()

    End Sub

    <Teigha.Runtime.CommandMethod("MtxExtRep")> _
    Public Shared Sub MtxExtRep()

        If AppLicense.SysLicValidate(0) Then MtxCmdUtils.ExtReplace()

    End Sub

    <Teigha.Runtime.CommandMethod("MtxExtUpd")> _
    Public Shared Sub MtxExtUpd()

        If AppLicense.SysLicValidate(0) Then MtxCmdUtils.ExtUpdSel()

    End Sub

#End Region

#Region " Block Attribute Commands "

    <Teigha.Runtime.CommandMethod("BlkAttAcq")> _
    Public Shared Sub BlkAttAcq()

        ' AcquireAttr, ElevateAttr and MoveAttr run directly; the other attribute commands open
        ' forms.
        If AppLicense.SysLicValidate(0) Then AttCmdUtils.AttrAcquire()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkAttElv")> _
    Public Shared Sub BlkAttElv()

        If AppLicense.SysLicValidate(0) Then AttCmdUtils.AttrElevate()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkAttEva")> _
    Public Shared Sub BlkAttEva()

        If AppLicense.SysLicValidate(0) Then

            ' Same lazy pattern as AnnKeyNot: the first call builds the set with an AttEvaluation
            ' panel under the key BlkAttEva. Later calls only show it.
            If AttEva Is Nothing Then

                AttEva = New PaletteSet("BlkAttEva", New Guid("04754E43-85A2-4e7e-A6B8-F51A4097A1D7"))
                Dim TmpPanel As New AttEvaluation : AttEva.Add("BlkAttEva", TmpPanel)
                ' A 275 by 75 minimum size, the same floor that ObjDatMgr uses.
                AttEva.MinimumSize = New Drawing.Size(275, 75)

            End If

            ' Re-shows the cached palette without creating a new panel.
            AttEva.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("BlkAttGrd")> _
    Public Shared Sub BlkAttGrd()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AttGridEdit)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkAttMov")> _
    Public Shared Sub BlkAttMov()

        If AppLicense.SysLicValidate(0) Then AttCmdUtils.AttrMove()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkAttMul")> _
    Public Shared Sub BlkAttMul()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AttMultiline)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkAttOrd")> _
    Public Shared Sub BlkAttOrd()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AttOrder)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkAttPop")> _
    Public Shared Sub BlkAttPop()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AttPopulate)

    End Sub

#End Region

#Region " Block Insert Commands "

    <Teigha.Runtime.CommandMethod("BlkBrkIns")> _
    Public Shared Sub BlkBrkIns()

        ' The block-insert routines are called by their member names exactly as written, with no
        ' arguments.
        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.BreatAtPoint()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkCntIns")> _
    Public Shared Sub BlkCntIns()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.CountInserts()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkDatMgr")> _
    Public Shared Sub BlkDatMgr()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkDataLinkMgr)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkDatUbl")> _
    Public Shared Sub BlkDatUbl()

        ' The data-link commands call BlkDataLinkSup directly rather than a *CmdUtils class.
        ' UpdateAllBlocks and UpdateDataSource are separate routines.
        If AppLicense.SysLicValidate(0) Then BlkDataLinkSup.UpdateAllBlocks()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkDatUda")> _
    Public Shared Sub BlkDatUda()

        If AppLicense.SysLicValidate(0) Then BlkDataLinkSup.UpdateDataSource()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkDefMgr")> _
    Public Shared Sub BlkDefMgr()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkDefManager)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkDynSta")> _
    Public Shared Sub BlkDynSta()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.DynToStatic()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkExpMin")> _
    Public Shared Sub BlkExpMin()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.Minsert()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkInqRev")> _
    Public Shared Sub BlkInqRev()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkReview)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkInsInc")> _
    Public Shared Sub BlkInsInc()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkInsertIncr)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkInsObj")> _
    Public Shared Sub BlkInsObj()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkInsertOnObj)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkInsMul")> _
    Public Shared Sub BlkInsMul()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.InsertMulti()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkInsPlc")> _
    Public Shared Sub BlkInsPlc()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkPlace)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkInsPts")> _
    Public Shared Sub BlkInsPts()

        If AppLicense.SysLicValidate(0) Then

            ' Using disposes the dialog when the block ends, after DiaRes has been read and the
            ' command string queued.
            Using PntDlg As New BlkPoints

                ' Only an OK close continues. The block name is then read from the shared DiaRes,
                ' not from a property of PntDlg.
                If Application.ShowModalDialog(PntDlg) = Windows.Forms.DialogResult.OK Then

                    ' Nothing is queued when IsValid rejects DiaRes, so an OK close without a
                    ' usable name inserts nothing.
                    If SupExtStrings.IsValid(DiaRes) Then

                        ' TILEMODE 1 is model space and gives scale "1.0"; any other value, such
                        ' as 0 on a layout, gives "0.1". IIf returns an Object, which is converted
                        ' to String here.
                        Dim InsSca As String = IIf(CInt(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("TILEMODE")) = 1, "1.0", "0.1")
                        ' The block file must sit in a Data folder beside the add-in assembly and
                        ' be named after DiaRes plus .dwg.
                        Dim BlkNam As String = My.Application.Info.DirectoryPath & "\Data\" & DiaRes & ".dwg"
                        ' Each Chr(13) answers one prompt as Enter would. For DiaRes "X" in model
                        ' space the queued answers are "_-Insert", the quoted path ending "\Data\X.dwg",
                        ' "_S" and "1.0". The leading underscore selects the English command and
                        ' option names on any language build. The hyphen runs the prompt form of
                        ' Insert instead of its dialog. The string ends after the scale, so the
                        ' user still answers the insertion-point prompts.
                        Dim InsStr As String = "_-Insert" & Chr(13) & Chr(34) & BlkNam & Chr(34) & Chr(13) & "_S" & Chr(13) & InsSca & Chr(13)

                        ' === Activate Drawing, Send Command
                        AppActivate(SupExtEditor.Caption(SupExtEditor.ActEdt))
                        ' SendStringToExecute only queues the text. It runs after this handler
                        ' returns, so the Using block can dispose the dialog first without
                        ' affecting the insert. The last True echoes the queued input on the
                        ' command line.
                        IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute(InsStr, False, True, True)

                    End If

                End If

            End Using

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("BlkInsSng")> _
    Public Shared Sub BlkInsSng()

        ' InsertSingle and InsertMulti are separate routines behind BlkInsSng and BlkInsMul.
        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.InsertSingle()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkLayAtt")> _
    Public Shared Sub BlkLayAtt()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.LayerByAttr()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkLegGen")> _
    Public Shared Sub BlkLegGen()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkLegend)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkMakAno")> _
    Public Shared Sub BlkMakAno()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.MakeAnonymous()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkMulDet")> _
    Public Shared Sub BlkMulDet()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkDetach)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkMulWrt")> _
    Public Shared Sub BlkMulWrt()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkMultiWrite)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkNesLst")> _
    Public Shared Sub BlkNesLst()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.NesteList()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkRedQui")> _
    Public Shared Sub BlkRedQui()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.Redfine()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkRedPro")> _
    Public Shared Sub BlkRedPro()

        ' BlkRedPro opens the BlkRedefine form, while BlkRedQui above calls Redfine with no form.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkRedefine)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkRepIns")> _
    Public Shared Sub BlkRepIns()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.Replacement()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkSclCpy")> _
    Public Shared Sub BlkSclCpy()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.ScaleCopy()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkSelAtt")> _
    Public Shared Sub BlkSelAtt()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkSelectAtt)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkSclIns")> _
    Public Shared Sub BlkSclIns()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.Scale()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkStpIns")> _
    Public Shared Sub BlkStpIns()

        If AppLicense.SysLicValidate(0) Then

            ' Always inserts the fixed InfoBlok.dwg from the Data folder beside the assembly, with
            ' no dialog and no TILEMODE test.
            Dim BlkNam As String = My.Application.Info.DirectoryPath & "\Data\InfoBlok.dwg"
            ' The scale option and its value share one entry, "_S 1.0". At a command-line prompt a
            ' space ends an answer just as Enter does, so this queues scale 1.0 in every space.
            ' Unlike BlkInsPts, no AppActivate runs before the send.
            Dim InsStr As String = "_-Insert" & Chr(13) & Chr(34) & BlkNam & Chr(34) & Chr(13) & "_S 1.0" & Chr(13)

            ' === Send Command to Drawing
            IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute(InsStr, False, True, True)

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("BlkSumRep")> _
    Public Shared Sub BlkSumRep()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New BlkSumReport)

    End Sub

    <Teigha.Runtime.CommandMethod("BlkUpdIns")> _
    Public Shared Sub BlkUpdIns()

        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.ReInsert()

    End Sub

    <Teigha.Runtime.CommandMethod("BlkVisStd")> _
    Public Shared Sub BlkVisStd()

        ' DynVisToStd and DynToStatic above are two different routines behind BlkVisStd and
        ' BlkDynSta.
        If AppLicense.SysLicValidate(0) Then BlkCmdUtils.DynVisToStd()

    End Sub

#End Region

#Region " Draw Commands "

    ''' <summary>
    ''' Every draw command either calls a DrawCmdUtils routine or opens a form. Only LabelDirDis
    ''' takes an argument.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("DrwArcCmp")> _
    Public Shared Sub DrwArcCmp()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.Complement()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwBezSpl")> _
    Public Shared Sub DrwBezSpl()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.BezierSpline()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwBndBox")> _
    Public Shared Sub DrwBndBox()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.BoundBox()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwBndCpt")> _
    Public Shared Sub DrwBndCpt()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.BoundCenter()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwConCir")> _
    Public Shared Sub DrwConCir()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.Concentric()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwGrdGen")> _
    Public Shared Sub DrwGrdGen()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DrawGridGen)

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLabAzd")> _
    Public Shared Sub DrwLabAzd()

        ' LabelDirDis serves both DrwLabAzd and DrwLabBds. The letter "A" or "B" is the only thing
        ' that tells it which labelling to do.
        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LabelDirDis("A")

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLabBds")> _
    Public Shared Sub DrwLabBds()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LabelDirDis("B")

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLabCrd")> _
    Public Shared Sub DrwLabCrd()

        ' DrwLabCrd calls LabelCoord, while DrwLabXyz calls the separate CoordLabel.
        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LabelCoord()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLabDis")> _
    Public Shared Sub DrwLabDis()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LabelDistance()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLabDso")> _
    Public Shared Sub DrwLabDso()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LabelDisOff()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLabDsp")> _
    Public Shared Sub DrwLabDsp()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LabelDisObj()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLabXyz")> _
    Public Shared Sub DrwLabXyz()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.CoordLabel()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLeaBas")> _
    Public Shared Sub DrwLeaBas()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LeaderBasic()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLeaCrd")> _
    Public Shared Sub DrwLeaCrd()

        ' DrwLeaCrd calls LeaderCoordAdd, and DrwLeaCru further down calls LeaderCoordUpd.
        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LeaderCoordAdd()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLeaDis")> _
    Public Shared Sub DrwLeaDis()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LeaderDist()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLeaSpl")> _
    Public Shared Sub DrwLeaSpl()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LeaderSplined()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLeaCru")> _
    Public Shared Sub DrwLeaCru()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LeaderCoordUpd()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLeaTxt")> _
    Public Shared Sub DrwLeaTxt()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.LeaderText()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwLinFra")> _
    Public Shared Sub DrwLinFra()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.Fractional()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwNetBuf")> _
    Public Shared Sub DrwNetBuf()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.Buffer()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwPlnTrv")> _
    Public Shared Sub DrwPlnTrv()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.Traverse()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwPntPer")> _
    Public Shared Sub DrwPntPer()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.PointsAtPerc()

    End Sub

    <Teigha.Runtime.CommandMethod("DrwTxtOut")> _
    Public Shared Sub DrwTxtOut()

        ' DrwTxtOut is the only draw command here that opens a form besides DrwGrdGen.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DrawTextOutline)

    End Sub

    <Teigha.Runtime.CommandMethod("DrwWrpPts")> _
    Public Shared Sub DrwWrpPts()

        If AppLicense.SysLicValidate(0) Then DrawCmdUtils.ShrinkPoints()

    End Sub

#End Region

#Region " Display Commands "

    <Teigha.Runtime.CommandMethod("DisFltDwg")> _
    Public Shared Sub DisFltDwg()

        If AppLicense.SysLicValidate(0) Then

            ' The first call builds the set with a DisFltDwgStrip panel under the key DwgStr and a
            ' 200 by 25 minimum size. Later calls only show it.
            If DwgStr Is Nothing Then

                DwgStr = New PaletteSet("DisFltDwg", New Guid("64E3A05C-2F3B-44a3-8A80-78F2EB5EE6C8"))
                Dim TmpPanel As New DisFltDwgStrip : DwgStr.Add("DwgStr", TmpPanel)
                DwgStr.MinimumSize = New Drawing.Size(200, 25)

            End If

            ' Visible is set on every call, so a palette closed by the user comes back with its
            ' existing panel.
            DwgStr.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DisFltKey")> _
    Public Shared Sub DisFltKey()

        If AppLicense.SysLicValidate(0) Then

            If KeyPal Is Nothing Then

                ' The panel key is "Keyboard" and the minimum size is 415 by 105. The Guid gives
                ' this set its own identity, separate from the other palettes.
                KeyPal = New PaletteSet("DisFltKey", New Guid("F207903A-65E7-4e43-BEAF-1AA93E2DC33F"))
                Dim TmpPanel As New DisFltKeyboard : KeyPal.Add("Keyboard", TmpPanel)
                KeyPal.MinimumSize = New Drawing.Size(415, 105)

            End If

            KeyPal.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DisFltNum")> _
    Public Shared Sub DisFltNum()

        If AppLicense.SysLicValidate(0) Then

            If NumPal Is Nothing Then 'Nothing exists, so place a new one

                ' The panel key is "NumPad" and the minimum size is 130 by 105.
                NumPal = New PaletteSet("DisFltNum", New Guid("76DDEC3B-2D5B-44d1-A82B-25E62ADE542C"))
                Dim TmpPanel As New DisFltNumPad : NumPal.Add("NumPad", TmpPanel)
                NumPal.MinimumSize = New Drawing.Size(130, 105)

            End If

            NumPal.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DisFltOsn")> _
    Public Shared Sub DisFltOsn()

        If AppLicense.SysLicValidate(0) Then

            If OsnPal Is Nothing Then

                ' The panel key is "Osnaps" and the minimum size is 155 by 430, the tallest floor
                ' of the palettes built in this class.
                OsnPal = New PaletteSet("DisFltOsn", New Guid("5A9B7A7A-E9CF-4362-8009-7068445524FA"))
                Dim TmpPanel As New DisFltOsnaps : OsnPal.Add("Osnaps", TmpPanel)
                OsnPal.MinimumSize = New Drawing.Size(155, 430)

            End If

            OsnPal.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DisFltPik")> _
    Public Shared Sub DisFltPik()

        If AppLicense.SysLicValidate(0) Then

            If PikPal Is Nothing Then

                ' The panel key is "Picklist" and the minimum size is 100 by 175.
                PikPal = New PaletteSet("DisFltPik", New Guid("89A67B90-6B17-47e0-A5D6-4E434588B5B6"))
                Dim TmpPanel As New DisFltPickList : PikPal.Add("Picklist", TmpPanel)
                PikPal.MinimumSize = New Drawing.Size(100, 175)

            End If

            PikPal.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DisFltRel")> _
    Public Shared Sub DisFltRel()

        If AppLicense.SysLicValidate(0) Then

            If RelPal Is Nothing Then

                ' The panel key is "Relative" and the minimum size is 75 by 185.
                RelPal = New PaletteSet("DisFltRel", New Guid("E1A4A899-E189-401e-A249-FC5B8CF9D1B9"))
                Dim TmpPanel As New DisFltRelative : RelPal.Add("Relative", TmpPanel)
                RelPal.MinimumSize = New Drawing.Size(75, 185)

            End If

            RelPal.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DisFltSta")> _
    Public Shared Sub DisFltSta()

        If AppLicense.SysLicValidate(0) Then

            If LaySta Is Nothing Then

                ' The panel key is "LayerState" and the minimum size is 75 by 25.
                LaySta = New PaletteSet("DisFltSta", New Guid("89E239A8-C792-42e9-98E6-2D155EF29B67"))
                Dim TmpPanel As New DisFltLayerState : LaySta.Add("LayerState", TmpPanel)
                LaySta.MinimumSize = New Drawing.Size(75, 25)

            End If

            LaySta.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DisFmtScr")> _
    Public Shared Sub DisFmtScr()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DisFormatScreen)

    End Sub

    <Teigha.Runtime.CommandMethod("DisOrdLay")> _
    Public Shared Sub DisOrdLay()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DisOrderByLayer)

    End Sub

    <Teigha.Runtime.CommandMethod("DisSpcTog")> _
    Public Shared Sub DisSpcTog()

        ' SpaceToggle and ZoomCommand run directly; the other display commands here open forms or
        ' palettes.
        If AppLicense.SysLicValidate(0) Then DisCmdUtils.SpaceToggle()

    End Sub

    ''' <summary>
    ''' Typed as DisVueLyo. The method name DisVueLyoDia differs, and only the attribute string
    ''' decides what the user types.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("DisVueLyo")> _
    Public Shared Sub DisVueLyoDia()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DisVueSetLayout)

    End Sub

    <Teigha.Runtime.CommandMethod("DisVueSel")> _
    Public Shared Sub DisVueSel()

        ' Although listed with the display commands, this calls LyoCmdUtils.ViewSelect.
        If AppLicense.SysLicValidate(0) Then LyoCmdUtils.ViewSelect()

    End Sub

    <Teigha.Runtime.CommandMethod("DisZomCmd")> _
    Public Shared Sub DisZomCmd()

        If AppLicense.SysLicValidate(0) Then DisCmdUtils.ZoomCommand()

    End Sub

#End Region

#Region " Drawing Commands "

    <Teigha.Runtime.CommandMethod("DwgBakAll")> _
    Public Shared Sub DwgBakAll()

        ' BackupAll, BackupCur and BackupFol are three separate DwgCmdUtils routines.
        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.BackupAll()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgBakCur")> _
    Public Shared Sub DwgBakCur()

        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.BackupCur()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgBakFol")> _
    Public Shared Sub DwgBakFol()

        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.BackupFol()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgBlkRed")> _
    Public Shared Sub DwgBlkRed()

        ' In a single-line If, everything after Then, including the part after the colon, runs
        ' only when the condition holds. So FrmOpt is set only on licensed runs. FrmOpt is
        ' assigned before New DwgProcess is evaluated, so the form sees "Redefine" from its
        ' constructor onward.
        If AppLicense.SysLicValidate(0) Then FrmOpt = "Redefine" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgCatGen")> _
    Public Shared Sub DwgCatGen()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgCatalog)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgClsMul")> _
    Public Shared Sub DwgClsMul()

        ' The same DwgSaveClose form serves this command and DwgSavMul. FrmOpt "Close" or "Save"
        ' is the only difference between them.
        If AppLicense.SysLicValidate(0) Then FrmOpt = "Close" : Application.ShowModalDialog(New DwgSaveClose)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgCmpDet")> _
    Public Shared Sub DwgCmpDet()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgCompDetail)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgColLod")> _
    Public Shared Sub DwgColLod()

        ' CollectionLoad, CollectionQuickSave, CollectionSave, CollectionQuickLoad and
        ' CollectionAttach are separate routines behind the DwgCol* commands.
        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.CollectionLoad()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgColQui")> _
    Public Shared Sub DwgColQui()

        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.CollectionQuickSave()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgColSav")> _
    Public Shared Sub DwgColSav()

        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.CollectionSave()

    End Sub

    ''' <summary>
    ''' CommandFlags.Session runs the command in the application context rather than inside one
    ''' document, which code that opens or switches drawings depends on. DwgColLod above carries no
    ''' such flag.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("DwgColRel", Teigha.Runtime.CommandFlags.Session)> _
    Public Shared Sub DwgColRel()

        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.CollectionQuickLoad()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgColXrf")> _
    Public Shared Sub DwgColXrf()

        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.CollectionAttach()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgCmpMul")> _
    Public Shared Sub DwgCmpMul()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgCompMulti)

    End Sub

    ''' <summary>
    ''' Also session-scoped, like DwgColRel, DwgOpnNxt and DwgOpnPrv.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("DwgCnvFil", Teigha.Runtime.CommandFlags.Session)> _
    Public Shared Sub DwgCnvFil()

        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.Convert()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgDelObj")> _
    Public Shared Sub DwgDelObj()

        ' DwgProcess handles many batch commands. The FrmOpt value set just before construction,
        ' here "Delete", selects which one.
        If AppLicense.SysLicValidate(0) Then

            ' === Process Drawing
            FrmOpt = "Delete" : Application.ShowModalDialog(New DwgProcess)

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DwgEduScn")> _
    Public Shared Sub DwgEduScn()

        ' The product type and version are tested before the license. The license check therefore
        ' runs only in the one case where the scan form can open.
        If SupExtEditor.ProductType(SupExtEditor.ActEdt) = SupExtEditor.ProductEnum.AutoCAD Then

            ' A VersionNum of 20 or above gets the notice below instead of the form.
            If SupExtEditor.VersionNum(SupExtEditor.ActEdt) < 20 Then

                If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgEduScan)

            Else

                MsgBox("Educational Flag Detection Removed in AutoCAD 2015+", MsgBoxStyle.OkOnly)

            End If

        Else

            ' Any other host only gets its product name reported in a message box.
            Dim AppNam As String = SupExtEditor.ProductName(SupExtEditor.ActEdt)

            MsgBox("Not Applicable [" & AppNam & "]", MsgBoxStyle.OkOnly)

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DwgEdtMul")> _
    Public Shared Sub DwgEdtMul()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgEditor)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgExtAtt")> _
    Public Shared Sub DwgExtAtt()

        ' "Blocks", "Tables", "Extract" and "Replace" are further DwgProcess modes, each set
        ' immediately before the form is built.
        If AppLicense.SysLicValidate(0) Then FrmOpt = "Blocks" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgExtTbl")> _
    Public Shared Sub DwgExtTbl()

        If AppLicense.SysLicValidate(0) Then FrmOpt = "Tables" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgExtTxt")> _
    Public Shared Sub DwgExtTxt()

        If AppLicense.SysLicValidate(0) Then FrmOpt = "Extract" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgFndRep")> _
    Public Shared Sub DwgFndRep()

        If AppLicense.SysLicValidate(0) Then FrmOpt = "Replace" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgHisDia")> _
    Public Shared Sub DwgHisDia()

        If AppLicense.SysLicValidate(0) Then

            ' Same lazy pattern as the other palettes, with a DwgHistory panel under the key
            ' DwgHistory.
            If DwgHis Is Nothing Then 'Nothing exist so place new palette

                DwgHis = New PaletteSet("DwgHisDia", New Guid("A64DDD72-8920-4487-BBE1-73A9DFAD1BA4"))
                ' Here the minimum size is set before the panel is added, the reverse of the order
                ' the other palette commands use.
                DwgHis.MinimumSize = New Drawing.Size(180, 200)
                Dim TmpPanel As New DwgHistory : DwgHis.Add("DwgHistory", TmpPanel)

            End If

            DwgHis.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DwgImpFlt")> _
    Public Shared Sub DwgImpFlt()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgImpFilter)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgImpUcs")> _
    Public Shared Sub DwgImpUcs()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgImpUCS)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgImpVue")> _
    Public Shared Sub DwgImpVue()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgImpView)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgInsMul")> _
    Public Shared Sub DwgInsMul()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgInsMulti)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgLayRen")> _
    Public Shared Sub DwgLayRen()

        ' "Layer" and "States" select two more DwgProcess modes.
        If AppLicense.SysLicValidate(0) Then FrmOpt = "Layer" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgLaySta")> _
    Public Shared Sub DwgLaySta()

        If AppLicense.SysLicValidate(0) Then FrmOpt = "States" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgOpnBak")> _
    Public Shared Sub DwgOpnBak()

        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.OpenBackup()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgOpnFil")> _
    Public Shared Sub DwgOpnFil()

        If AppLicense.SysLicValidate(0) Then

            ' OpnCol is shared, so it is cleared first. Without the Clear, names left by an
            ' earlier DwgOpnFil, DwgSrcFil or XrfOpnDwg run would be opened again. The DwgOpen
            ' form then fills it with the chosen drawings.
            AppSupport.OpnCol.Clear() : Application.ShowModalDialog(New DwgOpen)

            ' A cancelled or empty choice leaves the count at zero, so nothing opens.
            If AppSupport.OpnCol.Count > 0 Then

                Dim DwgNam As String = ""
                ' Reusing the outer DwgNam as the loop variable leaves it holding the last name
                ' after the loop. For picks A, B and C, all three open and C is then activated.
                For Each DwgNam In AppSupport.OpnCol
                    SupExtEditor.DwgOpen(ActEdt, DwgNam, False)
                Next

                SupExtEditor.Activate(ActEdt, DwgNam)

            End If

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DwgOpnNxt", Teigha.Runtime.CommandFlags.Session)> _
    Public Shared Sub DwgOpnNxt()

        ' DwgOpnNxt and DwgOpnPrv differ only in the sign passed to OpenMove, +1 or -1. Both are
        ' session-scoped because they change which drawing is active.
        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.OpenMove(1)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgOpnPrv", Teigha.Runtime.CommandFlags.Session)> _
    Public Shared Sub DwgOpnPrv()

        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.OpenMove(-1)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgPrcMul")> _
    Public Shared Sub DwgPrcMul()

        ' FrmOpt is reset to an empty string, so a mode left by an earlier command such as
        ' DwgBlkRed does not carry into this general run.
        If AppLicense.SysLicValidate(0) Then FrmOpt = "" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgPrpCpy")> _
    Public Shared Sub DwgPrpCpy()

        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.PropsCopy()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgPrpEdt")> _
    Public Shared Sub DwgPrpEdt()

        If AppLicense.SysLicValidate(0) Then

            ' Passes the license check and then only shows a notice; no drawing is touched.
            MsgBox("New Feature Being Added ... Check Back")

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DwgPrpPst")> _
    Public Shared Sub DwgPrpPst()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgPropsPaste)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgPrpSet")> _
    Public Shared Sub DwgPrpSet()

        ' "PropSet", "Purge", "Rename", "Repath" and "SetVar" in the commands below are further
        ' DwgProcess modes, chosen the same way.
        If AppLicense.SysLicValidate(0) Then FrmOpt = "PropSet" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgPurBak")> _
    Public Shared Sub DwgPurBak()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgPurgeBak)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgPurDwl")> _
    Public Shared Sub DwgPurDwl()

        ' PurgeLocks runs directly with no form, unlike DwgPurBak, which opens DwgPurgeBak.
        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.PurgeLocks()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgPurFil")> _
    Public Shared Sub DwgPurFil()

        If AppLicense.SysLicValidate(0) Then FrmOpt = "Purge" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgPusObj")> _
    Public Shared Sub DwgPusObj()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgPushObjs)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgQueImp")> _
    Public Shared Sub DwgQueImp()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgQuery)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgRecFil")> _
    Public Shared Sub DwgRecFil()

        If AppLicense.SysLicValidate(0) Then DwgCmdUtils.Recover()

    End Sub

    <Teigha.Runtime.CommandMethod("DwgRenFil")> _
    Public Shared Sub DwgRenFil()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New DwgRename)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgRenSym")> _
    Public Shared Sub DwgRenSym()

        If AppLicense.SysLicValidate(0) Then FrmOpt = "Rename" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgRepRef")> _
    Public Shared Sub DwgRepRef()

        If AppLicense.SysLicValidate(0) Then FrmOpt = "Repath" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgSavAll")> _
    Public Shared Sub DwgSavAll()

        If AppLicense.SysLicValidate(0) Then

            ' The total is read before SaveAll runs and compared with the count SaveAll returns.
            ' With 5 drawings open and 3 saved, the echo reads "DS> 3 of 5 Drawing(s) Saved!".
            Dim DwgTot As Integer = SupExtEditor.DocumentCount(SupExtEditor.ActEdt)
            Dim CldDwg As Integer = SupExtEditor.SaveAll(SupExtEditor.ActEdt)

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> " & CldDwg.ToString & " of " & DwgTot.ToString & " Drawing(s) Saved!", True)

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("DwgSavMul")> _
    Public Shared Sub DwgSavMul()

        If AppLicense.SysLicValidate(0) Then FrmOpt = "Save" : Application.ShowModalDialog(New DwgSaveClose)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgSetVar")> _
    Public Shared Sub DwgSetVar()

        If AppLicense.SysLicValidate(0) Then FrmOpt = "SetVar" : Application.ShowModalDialog(New DwgProcess)

    End Sub

    <Teigha.Runtime.CommandMethod("DwgSrcFil")> _
    Public Shared Sub DwgSrcFil()

        If AppLicense.SysLicValidate(0) Then

            ' Same shared-collection flow as DwgOpnFil, with the DwgSearch form filling OpnCol.
            ' The last name found is the drawing left active.
            AppSupport.OpnCol.Clear() : Application.ShowModalDialog(New DwgSearch)

            If AppSupport.OpnCol.Count > 0 Then

                Dim DwgNam As String = ""
                For Each DwgNam In AppSupport.OpnCol
                    SupExtEditor.DwgOpen(ActEdt, DwgNam, False)
                Next

                SupExtEditor.Activate(ActEdt, DwgNam)

            End If

        End If

    End Sub

#End Region

#Region " Export Commands "

    <Teigha.Runtime.CommandMethod("ExpGraFil")> _
    Public Shared Sub ExpGraFil()

        ' The only export command. It calls MiscCmdUtils.SvgExport with no arguments.
        If AppLicense.SysLicValidate(0) Then MiscCmdUtils.SvgExport()

    End Sub

#End Region

#Region " Hatch Commands "

    <Teigha.Runtime.CommandMethod("HatBufOfs")> _
    Public Shared Sub HatBufOfs()

        ' Each hatch command calls a parameterless HatchCmdUtils routine.
        If AppLicense.SysLicValidate(0) Then HatchCmdUtils.BufferOffset()

    End Sub

    <Teigha.Runtime.CommandMethod("HatPatGen")> _
    Public Shared Sub HatPatGen()

        If AppLicense.SysLicValidate(0) Then HatchCmdUtils.MakePattern()

    End Sub

    <Teigha.Runtime.CommandMethod("HatResBnd")> _
    Public Shared Sub HatResBnd()

        If AppLicense.SysLicValidate(0) Then HatchCmdUtils.RestoreBounds()

    End Sub

    <Teigha.Runtime.CommandMethod("HatSetCur")> _
    Public Shared Sub HatSetCur()

        If AppLicense.SysLicValidate(0) Then HatchCmdUtils.SetCurrent()

    End Sub

#End Region

#Region " Image Commands "

    <Teigha.Runtime.CommandMethod("ImgAliFlt")> _
    Public Shared Sub ImgAliFlt()

        ' The image commands either call a parameterless ImgCmdUtils routine or open a form.
        ' ImgBndBlk and ImgLnkBro are the exceptions.
        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.AlignFloat()

    End Sub

    <Teigha.Runtime.CommandMethod("ImgAppEdt")> _
    Public Shared Sub ImgAppEdt()

        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.LaunchEditor()

    End Sub

    <Teigha.Runtime.CommandMethod("ImgBatPrc")> _
    Public Shared Sub ImgBatPrc()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ImgProcessor)

    End Sub

    <Teigha.Runtime.CommandMethod("ImgBndBlk")> _
    Public Shared Sub ImgBndBlk()

        If AppLicense.SysLicValidate(0) Then

            Using BndDlg As New ImgBindSng

                ' Only an OK close with InsBlk set queues an insert; otherwise nothing is sent
                ' after the form closes.
                If Application.ShowModalDialog(BndDlg) = Windows.Forms.DialogResult.OK Then

                    ' BlkNam is read here, inside the Using block, before the dialog is disposed.
                    If BndDlg.InsBlk = True Then

                        ' === Activate Drawing
                        AppActivate(SupExtEditor.Caption(SupExtEditor.ActEdt))

                        ' === Build Command String
                        Dim InsStr As String = "_-Insert" & Chr(13) & BndDlg.BlkNam & Chr(13) & "_S" & Chr(13) & "1.0" & Chr(13)
                        ' The block name from BndDlg.BlkNam is sent unquoted, unlike the quoted
                        ' file path in BlkInsPts. The scale is fixed at 1.0 whatever TILEMODE
                        ' holds. The insert runs after this handler returns.
                        IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute(InsStr, False, True, True)

                    End If

                End If

            End Using

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("ImgBndMul")> _
    Public Shared Sub ImgBndMul()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ImgBindMul)

    End Sub

    <Teigha.Runtime.CommandMethod("ImgCapIns")> _
    Public Shared Sub ImgCapIns()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ImgCaptureIns)

    End Sub

    <Teigha.Runtime.CommandMethod("ImgCatGen")> _
    Public Shared Sub ImgCatGen()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ImgCatalog)

    End Sub

    <Teigha.Runtime.CommandMethod("ImgClpBnd")> _
    Public Shared Sub ImgClpBnd()

        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.BoundClip()

    End Sub

    <Teigha.Runtime.CommandMethod("ImgExiEdt")> _
    Public Shared Sub ImgExiEdt()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ImgExifEditor)

    End Sub

    <Teigha.Runtime.CommandMethod("ImgFaxIns")> _
    Public Shared Sub ImgFaxIns()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ImgFax)

    End Sub

    <Teigha.Runtime.CommandMethod("ImgFltGeo")> _
    Public Shared Sub ImgFltGeo()

        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.FloatGeo()

    End Sub

    <Teigha.Runtime.CommandMethod("ImgGenBnd")> _
    Public Shared Sub ImgGenBnd()

        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.BoundGen()

    End Sub

    <Teigha.Runtime.CommandMethod("ImgJoiMul")> _
    Public Shared Sub ImgJoiMul()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ImgJoin)

    End Sub

    <Teigha.Runtime.CommandMethod("ImgLabNam")> _
    Public Shared Sub ImgLabNam()

        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.InfoLabel()

    End Sub

    <Teigha.Runtime.CommandMethod("ImgLnkBro")> _
    Public Shared Sub ImgLnkBro()

        If AppLicense.SysLicValidate(0) Then

            If ImgBro Is Nothing Then

                ' Same lazy palette pattern, with an ImgBrowse panel under the key ImageBrowse and
                ' a 100 by 100 minimum size.
                ImgBro = New PaletteSet("ImgLnkBro", New Guid("C97E6852-CCCF-4cfe-A290-4470E63F54A1"))
                Dim TmpPanel As New ImgBrowse : ImgBro.Add("ImageBrowse", TmpPanel)
                ImgBro.MinimumSize = New Drawing.Size(100, 100)

            End If

            ImgBro.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("ImgPikEdt")> _
    Public Shared Sub ImgPikEdt()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ImgEditor)

    End Sub

    <Teigha.Runtime.CommandMethod("ImgPurDef")> _
    Public Shared Sub ImgPurDef()

        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.PurgeByDefs()

    End Sub

    <Teigha.Runtime.CommandMethod("ImgSclInd")> _
    Public Shared Sub ImgSclInd()

        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.ScaleXY()

    End Sub

    <Teigha.Runtime.CommandMethod("ImgSclRot")> _
    Public Shared Sub ImgSclRot()

        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.ScaleRotate()

    End Sub

    <Teigha.Runtime.CommandMethod("ImgSplMul")> _
    Public Shared Sub ImgSplMul()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ImgSplit)

    End Sub

    <Teigha.Runtime.CommandMethod("ImgVecSng")> _
    Public Shared Sub ImgVecSng()

        ' The command name and the form class are both ImgVecSng, and likewise ImgVecMul below.
        ' New ImgVecSng here names the form type, not this method.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ImgVecSng)

    End Sub

    <Teigha.Runtime.CommandMethod("ImgVecMul")> _
    Public Shared Sub ImgVecMul()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ImgVecMul)

    End Sub

    <Teigha.Runtime.CommandMethod("ImgWldIns")> _
    Public Shared Sub ImgWldIns()

        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.WorldInsert()

    End Sub

    <Teigha.Runtime.CommandMethod("ImgWldFil")> _
    Public Shared Sub ImgWldFil()

        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.WorldMakeFile()

    End Sub

    ''' <summary>
    ''' Typed as ImgWldKey although the method is named dstp_ImgWldKey. It is a command, not a LISP
    ''' function, despite the prefix.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("ImgWldKey")> _
    Public Shared Sub dstp_ImgWldKey()

        If AppLicense.SysLicValidate(0) Then ImgCmdUtils.WorldMakeDwgs()

    End Sub

#End Region

#Region " Import Commands "

    <Teigha.Runtime.CommandMethod("ImpPdfFil")> _
    Public Shared Sub ImpPdfFil()

        ' PdfManager is shared with GenPdfMan. FrmOpt "TabIns" here and "TabToo" there are what
        ' tell the two uses apart.
        If AppLicense.SysLicValidate(0) Then FrmOpt = "TabIns" : Application.ShowModalDialog(New PdfManager)

    End Sub

    <Teigha.Runtime.CommandMethod("ImpShpFil")> _
    Public Shared Sub ImpShpFil()

        ' ShapeFile and VectorBlock are the two import routines; neither takes arguments.
        If AppLicense.SysLicValidate(0) Then ImpCmdUtils.ShapeFile()

    End Sub

    <Teigha.Runtime.CommandMethod("ImpGraFil")> _
    Public Shared Sub ImpGraFil()

        If AppLicense.SysLicValidate(0) Then ImpCmdUtils.VectorBlock()

    End Sub

#End Region

#Region " Inquiry Commands "

    ''' <summary>
    ''' CommandFlags.Transparent lets DO2 start while another command waits for input, typically
    ''' typed with a leading apostrophe. The method name dstp_disofs does not match the typed name.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("DO2", Teigha.Runtime.CommandFlags.Transparent)> _
    Public Shared Sub dstp_disofs()

        If AppLicense.SysLicValidate(0) Then InqCmdUtils.PntStaOffset()

    End Sub

    <Teigha.Runtime.CommandMethod("InqAreTwo")> _
    Public Shared Sub InqAreTwo()

        ' Most inquiry commands call a parameterless InqCmdUtils routine; the rest open report
        ' forms.
        If AppLicense.SysLicValidate(0) Then InqCmdUtils.Area2Point()

    End Sub

    <Teigha.Runtime.CommandMethod("InqColPts")> _
    Public Shared Sub InqColPts()

        If AppLicense.SysLicValidate(0) Then InqCmdUtils.CollectPoints()

    End Sub

    <Teigha.Runtime.CommandMethod("InqColUse")> _
    Public Shared Sub InqColUse()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New InqColorsUsed)

    End Sub

    <Teigha.Runtime.CommandMethod("InqCntLay")> _
    Public Shared Sub InqCntLay()

        If AppLicense.SysLicValidate(0) Then InqCmdUtils.CountBylayer()

    End Sub

    <Teigha.Runtime.CommandMethod("InqCrdPre")> _
    Public Shared Sub InqCrdPre()

        If AppLicense.SysLicValidate(0) Then InqCmdUtils.CoordPrecision()

    End Sub

    <Teigha.Runtime.CommandMethod("InqDisCal")> _
    Public Shared Sub InqDisCal()

        If AppLicense.SysLicValidate(0) Then InqCmdUtils.DistCalculator()

    End Sub

    <Teigha.Runtime.CommandMethod("InqDisHvs")> _
    Public Shared Sub InqDisHvs()

        If AppLicense.SysLicValidate(0) Then InqCmdUtils.Dist2Point()

    End Sub

    <Teigha.Runtime.CommandMethod("InqDisPre")> _
    Public Shared Sub InqDisPre()

        If AppLicense.SysLicValidate(0) Then InqCmdUtils.DistPrecision()

    End Sub

    <Teigha.Runtime.CommandMethod("InqDisObj")> _
    Public Shared Sub InqDisObj()

        If AppLicense.SysLicValidate(0) Then InqCmdUtils.DistOnObject()

    End Sub

    <Teigha.Runtime.CommandMethod("InqDotNet")> _
    Public Shared Sub InqDotNet()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New InqDotNet)

    End Sub

    <Teigha.Runtime.CommandMethod("InqDetLst")> _
    Public Shared Sub InqDetLst()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New InqDetailList)

    End Sub

    ''' <summary>
    ''' Typed as InqDwgSta; the method is named DwgSta.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("InqDwgSta")> _
    Public Shared Sub DwgSta()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New InqDwgStatus)

    End Sub

    <Teigha.Runtime.CommandMethod("InqGrdLst")> _
    Public Shared Sub InqGrdLst()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New InqGridList)

    End Sub

    <Teigha.Runtime.CommandMethod("InqObjClo")> _
    Public Shared Sub InqObjClo()

        If AppLicense.SysLicValidate(0) Then InqCmdUtils.ClosestObject()

    End Sub

    <Teigha.Runtime.CommandMethod("InqObjHov")> _
    Public Shared Sub InqObjHov()

        If AppLicense.SysLicValidate(0) Then

            ' Shows the current state of the shared HovEna and HovNes flags before asking. IIf
            ' evaluates both branches, and both are literals here.
            SupExtEditor.EchoString(ActEdt, "DS> Hover Status [" & IIf(HovEna, "Enabled", "Disabled") & "] Showing [" & IIf(HovNes, "Nested", "Primary") & "]", True)

            ' The keywords come from the space-separated list. A result matching none of the five
            ' names falls through the Select and leaves both flags unchanged.
            Select Case AcdApp.PmtGetKeyWord("DS> Hover Options ", "Disable Enable Primary Nested Settings", "", False)
                ' Each flag case sets one shared flag and leaves at once; only Settings opens a
                ' form.
                Case "Disable" : HovEna = False : Exit Sub
                ' The If on this line is a single-line If and ends at the line break. So the next
                ' line still sets HovEna True when the registry value is off; the user is only
                ' warned.
                Case "Enable" : If SupExtRegistry.RegGetValue("ToolPac", "Hover", "HovIni", False) = False Then MsgBox("Hover reactors are not turned on, use the Settings option.", MsgBoxStyle.Exclamation, "ToolPac")
                    HovEna = True : Exit Sub
                Case "Primary" : HovNes = False : Exit Sub
                Case "Nested" : HovNes = True : Exit Sub
                ' FrmOpt is set to "PagHover" before AppSettings is constructed. The hover flags
                ' are left as they were.
                Case "Settings" : FrmOpt = "PagHover" : Application.ShowModalDialog(New AppSettings)
            End Select

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("InqPntClo")> _
    Public Shared Sub InqPntClo()

        If AppLicense.SysLicValidate(0) Then InqCmdUtils.ClosestTo()

    End Sub

    <Teigha.Runtime.CommandMethod("InqProPrp")> _
    Public Shared Sub InqProPrp()

        ' Like AnnFldDel, this runs without a license check and only shows a notice.
        MsgBox("CAD engine does not support this function.", MsgBoxStyle.Exclamation, "ToolPac")

    End Sub

    <Teigha.Runtime.CommandMethod("InqPstCmp")> _
    Public Shared Sub InqPstCmp()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New InqPstComp)

    End Sub

    <Teigha.Runtime.CommandMethod("InqPstLst")> _
    Public Shared Sub InqPstLst()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New InqPstList)

    End Sub

    <Teigha.Runtime.CommandMethod("InqRecLst")> _
    Public Shared Sub InqRecLst()

        ' RectangleList is the last inquiry routine; it takes no arguments.
        If AppLicense.SysLicValidate(0) Then InqCmdUtils.RectangleList()

    End Sub

#End Region

#Region " Layer Commands "

    <Teigha.Runtime.CommandMethod("LyoBatPrc")> _
    Public Shared Sub LyoBatPrc()

        ' LyoBatPrc opens LyoBatchProc; the other layout commands call LyoCmdUtils or
        ' LyoViewPortCmds, or open a form.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LyoBatchProc)

    End Sub

    <Teigha.Runtime.CommandMethod("LyoDelAll")> _
    Public Shared Sub LyoDelAll()

        If AppLicense.SysLicValidate(0) Then LyoCmdUtils.DeleteAll()

    End Sub

    <Teigha.Runtime.CommandMethod("LyoFrmUnd")> _
    Public Shared Sub LyoFrmUnd()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LyoUnderlay)

    End Sub

    <Teigha.Runtime.CommandMethod("LyoMgrDia")> _
    Public Shared Sub LyoMgrDia()

        If AppLicense.SysLicValidate(0) Then

            If LyoMgr Is Nothing Then 'Nothing exist so place new palette

                ' The panel key is LyoMgrDia and the minimum size is 175 by 280.
                LyoMgr = New PaletteSet("LyoMgrDia", New Guid("A77E5248-43E5-4db9-BE61-2A3F091F8FCA"))
                Dim TmpPanel As New LyoManager : LyoMgr.Add("LyoMgrDia", TmpPanel)
                LyoMgr.MinimumSize = New Drawing.Size(175, 280)

            End If

            ' Re-shows the same cached palette on every later call.
            LyoMgr.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("LyoQuiSel")> _
    Public Shared Sub LyoQuiSel()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LyoSelect)

    End Sub

    <Teigha.Runtime.CommandMethod("LyoRecCnv")> _
    Public Shared Sub LyoRecCnv()

        If AppLicense.SysLicValidate(0) Then LyoCmdUtils.RectConvert()

    End Sub

    <Teigha.Runtime.CommandMethod("LyoVptTyp")> _
    Public Shared Sub LyoVptTyp()

        ' Polygonal and ToggleLock come from LyoViewPortCmds, not from LyoCmdUtils.
        If AppLicense.SysLicValidate(0) Then LyoViewPortCmds.Polygonal()

    End Sub

    <Teigha.Runtime.CommandMethod("LyoVptTog")> _
    Public Shared Sub LyoVptTog()

        If AppLicense.SysLicValidate(0) Then LyoViewPortCmds.ToggleLock()

    End Sub

    <Teigha.Runtime.CommandMethod("LyoVptVis")> _
    Public Shared Sub LyoVptVis()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LyoViewPortLayVis)

    End Sub

    <Teigha.Runtime.CommandMethod("LyoVueCnv")> _
    Public Shared Sub LyoVueCnv()

        If AppLicense.SysLicValidate(0) Then LyoCmdUtils.ViewConvert()

    End Sub

#End Region

#Region " Layer Commands Internal "

    <Teigha.Runtime.CommandMethod("LayCmdOnn")> _
    Public Shared Sub LayCmdOnn()

        ' LayCmdOnn and LayCmdOff only set the shared CmdLay flag, with no license check and no
        ' output. Their effect depends wholly on code that reads CmdLay.
        CmdLay = True

    End Sub

    <Teigha.Runtime.CommandMethod("LayCmdOff")> _
    Public Shared Sub LayCmdOff()

        CmdLay = False

    End Sub

    <Teigha.Runtime.CommandMethod("LayLitObj")> _
    Public Shared Sub LayLitObj()

        If AppLicense.SysLicValidate(0) Then LayCmdUtils.SelectObjects()

    End Sub

    <Teigha.Runtime.CommandMethod("LayStaCmp")> _
    Public Shared Sub LayStaCmp()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LayStateComp)

    End Sub

    <Teigha.Runtime.CommandMethod("LayStaQui")> _
    Public Shared Sub LayStaQui()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LayStateQsave)

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblEra")> _
    Public Shared Sub LayTblEra()

        If AppLicense.SysLicValidate(0) Then LayCmdUtils.EraseObjects()

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblFrz")> _
    Public Shared Sub LayTblFrz()

        ' TableProcess and TableRestore take the same integer codes. LayTblLok and LayTblUnl pass
        ' 1, LayTblFrz and LayTblThw pass 2, and LayTblOff and LayTblOnn pass 3.
        If AppLicense.SysLicValidate(0) Then LayCmdUtils.TableProcess(2)

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblJoi")> _
    Public Shared Sub LayTblJoi()

        ' EraseObjects, MoveObjects, SelectObjects and SetCurrent are separate LayCmdUtils
        ' routines with no arguments.
        If AppLicense.SysLicValidate(0) Then LayCmdUtils.MoveObjects()

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblLib")> _
    Public Shared Sub LayTblLib()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LayLibrarian)

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblLok")> _
    Public Shared Sub LayTblLok()

        If AppLicense.SysLicValidate(0) Then LayCmdUtils.TableProcess(1)

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblMan")> _
    Public Shared Sub LayTblMan()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LayManager)

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblOff")> _
    Public Shared Sub LayTblOff()

        If AppLicense.SysLicValidate(0) Then LayCmdUtils.TableProcess(3)

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblOnn")> _
    Public Shared Sub LayTblOnn()

        ' Code 3 is also passed to TableProcess by LayTblOff.
        If AppLicense.SysLicValidate(0) Then LayCmdUtils.TableRestore(3)

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblPrp")> _
    Public Shared Sub LayTblPrp()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LayProperties)

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblRep")> _
    Public Shared Sub LayTblRep()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LayReport)

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblSet")> _
    Public Shared Sub LayTblSet()

        If AppLicense.SysLicValidate(0) Then LayCmdUtils.SetCurrent()

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblThw")> _
    Public Shared Sub LayTblThw()

        ' Code 2 is also passed to TableProcess by LayTblFrz.
        If AppLicense.SysLicValidate(0) Then LayCmdUtils.TableRestore(2)

    End Sub

    <Teigha.Runtime.CommandMethod("LayTblUnl")> _
    Public Shared Sub LayTblUnl()

        ' Code 1 is also passed to TableProcess by LayTblLok.
        If AppLicense.SysLicValidate(0) Then LayCmdUtils.TableRestore(1)

    End Sub

#End Region

#Region " Link Commands "

    <Teigha.Runtime.CommandMethod("LnkAddDoc")> _
    Public Shared Sub LnkAddDoc()

        ' None of the link commands calls SysLicValidate; each goes straight to LinkSupport or a
        ' form.
        LinkSupport.AddDocument()

    End Sub

    <Teigha.Runtime.CommandMethod("LnkAddSpr")> _
    Public Shared Sub LnkAddSpr()

        LinkSupport.AddSpreadsheet()

    End Sub

    <Teigha.Runtime.CommandMethod("LnkAddTbl")> _
    Public Shared Sub LnkAddTbl()

        LinkSupport.AddTable()

    End Sub

    <Teigha.Runtime.CommandMethod("LnkObjPrp")> _
    Public Shared Sub LnkObjPrp()

        ' The picked id goes into the shared PrcOid. The form opens only when IsValid is True, so
        ' a pick that yields ObjectId.Null shows nothing.
        PrcOid = LinkSupport.ObtainObject
        If PrcOid.IsValid Then Application.ShowModalDialog(New ComPropEdit)

    End Sub

    <Teigha.Runtime.CommandMethod("LnkRunApp")> _
    Public Shared Sub LnkRunApp()

        LinkSupport.RunApplication()

    End Sub

    <Teigha.Runtime.CommandMethod("LnkUpdSel")> _
    Public Shared Sub LnkUpdSel()

        ' ObtainCollection(True) supplies the objects and UpdateLinked returns how many changed.
        ' Any count of zero or less takes the "already updated" message.
        Dim UpdGrp As Integer = LinkSupport.UpdateLinked(LinkSupport.ObtainCollection(True), True)
        If UpdGrp > 0 Then SupExtEditor.EchoString(ActEdt, "DS> Total of (" & UpdGrp & ") Objects Updated !!!", True) Else SupExtEditor.EchoString(ActEdt, "DS> All Selected Objects Already Updated !!!", True)

    End Sub

    <Teigha.Runtime.CommandMethod("LnkSysDef")> _
    Public Shared Sub LnkSysDef()

        ' Opens the same AppSettings form as GenSysDef, but without the license check and without
        ' setting FrmOpt.
        Application.ShowModalDialog(New AppSettings)

    End Sub

#End Region

#Region " General Commands "

    ''' <summary>
    ''' Transparent like DO2, so AU can run while another command is prompting. The method name
    ''' GenAltUni differs from the typed name.
    ''' </summary>
    <Teigha.Runtime.CommandMethod("AU", Teigha.Runtime.CommandFlags.Transparent)> _
    Public Shared Sub GenAltUni()

        If AppLicense.SysLicValidate(0) Then MiscCmdUtils.AltUnits()

    End Sub

#End Region

#Region " Conversion Commands "

    <Teigha.Runtime.CommandMethod("CnvLeaMle")> _
    Public Shared Sub CnvLeaMle()

        ' Each conversion command calls one Conversions routine; only SolidToOther takes an
        ' argument.
        If AppLicense.SysLicValidate(0) Then Conversions.LeaderToMleader()

    End Sub

    <Teigha.Runtime.CommandMethod("CnvLinLea")> _
    Public Shared Sub CnvLinLea()

        If AppLicense.SysLicValidate(0) Then Conversions.LinearToLeader()

    End Sub

    <Teigha.Runtime.CommandMethod("CnvRegPln")> _
    Public Shared Sub CnvRegPln()

        If AppLicense.SysLicValidate(0) Then Conversions.RegionToPoly()

    End Sub

    <Teigha.Runtime.CommandMethod("CnvSolFac")> _
    Public Shared Sub CnvSolFac()

        ' SolidToOther serves two commands. CnvSolFac passes 2 and CnvSolPln passes 1, and that
        ' integer is all that separates them.
        If AppLicense.SysLicValidate(0) Then Conversions.SolidToOther(2)

    End Sub

    <Teigha.Runtime.CommandMethod("CnvSolPln")> _
    Public Shared Sub CnvSolPln()

        If AppLicense.SysLicValidate(0) Then Conversions.SolidToOther(1)

    End Sub

    <Teigha.Runtime.CommandMethod("CnvTxtDef")> _
    Public Shared Sub CnvTxtDef()

        If AppLicense.SysLicValidate(0) Then Conversions.TextToAttDef()

    End Sub

    <Teigha.Runtime.CommandMethod("CnvTxtLea")> _
    Public Shared Sub CnvTxtLea()

        If AppLicense.SysLicValidate(0) Then Conversions.TextToLeader()

    End Sub

    <Teigha.Runtime.CommandMethod("CnvTxtMtx")> _
    Public Shared Sub CnvTxtMtx()

        If AppLicense.SysLicValidate(0) Then Conversions.TextToMtext()

    End Sub

#End Region

#Region " System Commands "

    <Teigha.Runtime.CommandMethod("GenAidDel")> _
    Public Shared Sub GenAidDel()

        ' AppIdDelete and AppIdRename are forms, while AppIdList runs directly through
        ' MiscCmdUtils.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AppIdDelete)

    End Sub

    <Teigha.Runtime.CommandMethod("GenAidLst")> _
    Public Shared Sub GenAidLst()

        If AppLicense.SysLicValidate(0) Then MiscCmdUtils.AppIdList()

    End Sub

    <Teigha.Runtime.CommandMethod("GenAidRen")> _
    Public Shared Sub GenAidRen()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AppIdRename)

    End Sub

    <Teigha.Runtime.CommandMethod("GenDwgNot")> _
    Public Shared Sub GenDwgNot()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New GenDwgNotes)

    End Sub

    <Teigha.Runtime.CommandMethod("GenLtpMgr")> _
    Public Shared Sub GenLtpMgr()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LtypeManager)

    End Sub

    <Teigha.Runtime.CommandMethod("GenLtpScl")> _
    Public Shared Sub GenLtpScl()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New LtypeScale)

    End Sub

    <Teigha.Runtime.CommandMethod("GenPdfMan")> _
    Public Shared Sub GenPdfMan()

        ' Same PdfManager form as ImpPdfFil, selected into its other mode by FrmOpt "TabToo".
        If AppLicense.SysLicValidate(0) Then FrmOpt = "TabToo" : Application.ShowModalDialog(New PdfManager)

    End Sub

    <Teigha.Runtime.CommandMethod("GenPtsImp")> _
    Public Shared Sub GenPtsImp()

        ' PointFile runs directly, while GenPtsExp below opens the PntExport form.
        If AppLicense.SysLicValidate(0) Then MiscCmdUtils.PointFile()

    End Sub

    <Teigha.Runtime.CommandMethod("GenPtsExp")> _
    Public Shared Sub GenPtsExp()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New PntExport)

    End Sub

    <Teigha.Runtime.CommandMethod("GenPltFil")> _
    Public Shared Sub GenPltFil()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New PlotFileMgr)

    End Sub

    <Teigha.Runtime.CommandMethod("GenPltMrg")> _
    Public Shared Sub GenPltMrg()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New PlotMailMerge)

    End Sub

    <Teigha.Runtime.CommandMethod("GenQuiKey")> _
    Public Shared Sub GenQuiKey()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New QuickKeys)

    End Sub

    <Teigha.Runtime.CommandMethod("GenSysDef")> _
    Public Shared Sub GenSysDef()

        ' Licensed path to AppSettings with whatever FrmOpt was left by an earlier command, for
        ' example "PagHover" after InqObjHov Settings.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New AppSettings)

    End Sub

    <Teigha.Runtime.CommandMethod("GenVarEdt")> _
    Public Shared Sub GenVarEdt()

        ' Hosts reporting version 19 or later run the built-in SYSVDLG instead, and that branch
        ' returns before any license check. Only older versions reach the license test and
        ' VariableEdit.
        If SupExtEditor.VersionNum(ActEdt) >= 19 Then

            ' The underscore keeps the English command name on localized builds, the dot calls the
            ' built-in command even if it has been redefined, and vbCr submits it.
            SupExtEditor.SendCommand(ActEdt, "_.SYSVDLG" & vbCr, False, True, True)

            Exit Sub

        End If

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New VariableEdit)

    End Sub

#End Region

#Region " Object Commands "

    <Teigha.Runtime.CommandMethod("ObjBrkDiv")> _
    Public Shared Sub ObjBrkDiv()

        ' Most object commands call a parameterless ObjCmdUtils routine; ObjGrpCmd uses
        ' ObjGroupCmd, and several open forms.
        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.BreakDivide()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjBrkMea")> _
    Public Shared Sub ObjBrkMea()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.BreakMeasure()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjBrkPnt")> _
    Public Shared Sub ObjBrkPnt()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.BreakAtPoint()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjCnvTyp")> _
    Public Shared Sub ObjCnvTyp()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.Convert()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjDatMgr")> _
    Public Shared Sub ObjDatMgr()

        If AppLicense.SysLicValidate(0) Then

            If DatEdt Is Nothing Then

                ' Same lazy palette pattern, with an ObjDataEdit panel under the key ObjDatMgr.
                DatEdt = New PaletteSet("ObjDatMgr", New Guid("138CB1BA-DD8A-44CA-8248-40C1DFC7D11E"))
                Dim TmpPanel As New ObjDataEdit : DatEdt.Add("ObjDatMgr", TmpPanel)
                DatEdt.MinimumSize = New Drawing.Size(275, 75)

            End If

            ' Shows the cached set again on each later call.
            DatEdt.Visible = True

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("ObjDelDup")> _
    Public Shared Sub ObjDelDup()

        ' DeleteDups, DelNullText, DelProxies and DelZeroLen are four separate clean-up routines
        ' behind the ObjDel* commands.
        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.DeleteDups()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjDelNul")> _
    Public Shared Sub ObjDelNul()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.DelNullText()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjDelPrx")> _
    Public Shared Sub ObjDelPrx()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.DelProxies()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjDelZer")> _
    Public Shared Sub ObjDelZer()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.DelZeroLen()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjElvTxt")> _
    Public Shared Sub ObjElvTxt()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.ElevateAnno()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjExpLow")> _
    Public Shared Sub ObjExpLow()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.ExplodeLow()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjGrpCmd")> _
    Public Shared Sub ObjGrpCmd()

        ' ObjGroupCmd.ObjGrpCmd shares its name with this command method but belongs to the
        ' ObjGroupCmd class.
        If AppLicense.SysLicValidate(0) Then ObjGroupCmd.ObjGrpCmd()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjGrpMgr")> _
    Public Shared Sub ObjGrpMgr()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ObjGroupDia)

    End Sub

    <Teigha.Runtime.CommandMethod("ObjHypEdt")> _
    Public Shared Sub ObjHypEdt()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ObjHyperEdit)

    End Sub

    <Teigha.Runtime.CommandMethod("ObjHypOpn")> _
    Public Shared Sub ObjHypOpn()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.HyperLaunch()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjLayCol")> _
    Public Shared Sub ObjLayCol()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.LayerByColor()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjMgrDia")> _
    Public Shared Sub ObjMgrDia()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ObjManager)

    End Sub

    <Teigha.Runtime.CommandMethod("ObjModFlt")> _
    Public Shared Sub ObjModFlt()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.Flatten()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjNudMov")> _
    Public Shared Sub ObjNudMov()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ObjNudge)

    End Sub

    <Teigha.Runtime.CommandMethod("ObjOfsTwo")> _
    Public Shared Sub ObjOfsTwo()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.OffsetsDual()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjOidCmd")> _
    Public Shared Sub ObjOidCmd()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.ObjectIdCmds()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjPurExt")> _
    Public Shared Sub ObjPurExt()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.PurgeExternals()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjRotCtr")> _
    Public Shared Sub ObjRotCtr()

        ' RotateMiddle and ScaleMiddle are separate routines; ScaleXYZ below is a third.
        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.RotateMiddle()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjSclCtr")> _
    Public Shared Sub ObjSclCtr()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.ScaleMiddle()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjSclXyz")> _
    Public Shared Sub ObjSclXyz()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.ScaleXYZ()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjSelAre")> _
    Public Shared Sub ObjSelAre()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.SelectByArea()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjSelElv")> _
    Public Shared Sub ObjSelElv()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.SelectByElev()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjSelNon")> _
    Public Shared Sub ObjSelNon()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.SelectNon()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjSetCur")> _
    Public Shared Sub ObjSetCur()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.SetCurrent()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjShrWrp")> _
    Public Shared Sub ObjShrWrp()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.ShrinkWrap()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjSnpEnd")> _
    Public Shared Sub ObjSnpEnd()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.SnapEndsToPoint()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjUcsFix")> _
    Public Shared Sub ObjUcsFix()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.FixExtrusion()

    End Sub

    <Teigha.Runtime.CommandMethod("ObjUndDel")> _
    Public Shared Sub ObjUndDel()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New ObjUnErase)

    End Sub

    <Teigha.Runtime.CommandMethod("ObjXdaStr")> _
    Public Shared Sub ObjXdaStr()

        If AppLicense.SysLicValidate(0) Then ObjCmdUtils.XDataStrip()

    End Sub

#End Region

#Region " Path Vertext Commands "

    <Teigha.Runtime.CommandMethod("PthBrkOpt")> _
    Public Shared Sub PthBrkOpt()

        ' Every command in this group calls a parameterless PathCmdUtils routine, so selection and
        ' options are handled there.
        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Break()

    End Sub

    <Teigha.Runtime.CommandMethod("PthClsOpt")> _
    Public Shared Sub PthClsOpt()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Close()

    End Sub

    <Teigha.Runtime.CommandMethod("PthCnvTyp")> _
    Public Shared Sub PthCnvTyp()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Convert()

    End Sub

    <Teigha.Runtime.CommandMethod("PthChgOrg")> _
    Public Shared Sub PthChgOrg()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Origin()

    End Sub

    <Teigha.Runtime.CommandMethod("PthDatOut")> _
    Public Shared Sub PthDatOut()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Output()

    End Sub

    <Teigha.Runtime.CommandMethod("PthDrwOfs")> _
    Public Shared Sub PthDrwOfs()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Offsets()

    End Sub

    <Teigha.Runtime.CommandMethod("PthElvOpt")> _
    Public Shared Sub PthElvOpt()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Elevations()

    End Sub

    <Teigha.Runtime.CommandMethod("PthGeoAud")> _
    Public Shared Sub PthGeoAud()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Audit()

    End Sub

    <Teigha.Runtime.CommandMethod("PthGrdElv")> _
    Public Shared Sub PthGrdElv()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Grade()

    End Sub

    <Teigha.Runtime.CommandMethod("PthMrkOpt")> _
    Public Shared Sub PthMrkOpt()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Mark()

    End Sub

    <Teigha.Runtime.CommandMethod("PthPrjSur")> _
    Public Shared Sub PthPrjSur()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Project()

    End Sub

    <Teigha.Runtime.CommandMethod("PthRemArc")> _
    Public Shared Sub PthRemArc()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.RemoveArcs()

    End Sub

    <Teigha.Runtime.CommandMethod("PthSclOpt")> _
    Public Shared Sub PthSclOpt()

        ' PathCmdUtils.Scale is a different routine from BlkCmdUtils.Scale, which BlkSclIns calls.
        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Scale()

    End Sub

    <Teigha.Runtime.CommandMethod("PthSelCmd")> _
    Public Shared Sub PthSelCmd()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.SelectBy()

    End Sub

    <Teigha.Runtime.CommandMethod("PthSegAdj")> _
    Public Shared Sub PthSegAdj()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Segment()

    End Sub

    <Teigha.Runtime.CommandMethod("PthSegRev")> _
    Public Shared Sub PthSegRev()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Reverse()

    End Sub

    <Teigha.Runtime.CommandMethod("PthSegStr")> _
    Public Shared Sub PthSegStr()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Straighten()

    End Sub

    <Teigha.Runtime.CommandMethod("PthSetClk")> _
    Public Shared Sub PthSetClk()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.SetClkWise()

    End Sub

    <Teigha.Runtime.CommandMethod("PthVtxDen")> _
    Public Shared Sub PthVtxDen()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Densify()

    End Sub

    <Teigha.Runtime.CommandMethod("PthVtxTag")> _
    Public Shared Sub PthVtxTag()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.TagEdit()

    End Sub

    <Teigha.Runtime.CommandMethod("PthVtxWed")> _
    Public Shared Sub PthVtxWed()

        If AppLicense.SysLicValidate(0) Then PathCmdUtils.Weed()

    End Sub

#End Region

#Region " Polylines Commands "

    <Teigha.Runtime.CommandMethod("PlnClsChk")> _
    Public Shared Sub PlnClsChk()

        ' Polyline commands either call a parameterless PolyCmdUtils routine or open a Poly* form.
        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.FixClose()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnCnvInt")> _
    Public Shared Sub PlnCnvInt()

        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.ConvTo3dByIsect()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnCnvNod")> _
    Public Shared Sub PlnCnvNod()

        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.ConvTo3dByNodes()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnDrwCon")> _
    Public Shared Sub PlnDrwCon()

        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.DrawContinue()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnDrwMid")> _
    Public Shared Sub PlnDrwMid()

        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.DrawMidway()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnEdtDia")> _
    Public Shared Sub PlnEdtDia()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New PolyEditor)

    End Sub

    <Teigha.Runtime.CommandMethod("PlnEdtElv")> _
    Public Shared Sub PlnEdtElv()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New PolyEditElev)

    End Sub

    <Teigha.Runtime.CommandMethod("PlnGrdRep")> _
    Public Shared Sub PlnGrdRep()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New PolyGradeRep)

    End Sub

    <Teigha.Runtime.CommandMethod("PlnMetBnd")> _
    Public Shared Sub PlnMetBnd()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New PolyMetsBnds)

    End Sub

    <Teigha.Runtime.CommandMethod("PlnOfs3dp")> _
    Public Shared Sub PlnOfs3dp()

        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.Offset3d()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnProWid")> _
    Public Shared Sub PlnProWid()

        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.Proportional()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnPrjVtx")> _
    Public Shared Sub PlnPrjVtx()

        ' PolyCmdUtils.Project is separate from PathCmdUtils.Project, which PthPrjSur uses.
        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.Project()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnPrpSla")> _
    Public Shared Sub PlnPrpSla()

        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.Slant()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnSetDir")> _
    Public Shared Sub PlnSetDir()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New PolyDirection)

    End Sub

    <Teigha.Runtime.CommandMethod("PlnSplCom")> _
    Public Shared Sub PlnSplCom()

        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.Commit()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnThrFil")> _
    Public Shared Sub PlnThrFil()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New PolyFillet3D)

    End Sub

    <Teigha.Runtime.CommandMethod("PlnVtxDel")> _
    Public Shared Sub PlnVtxDel()

        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.VertexDelete()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnVtxEdt")> _
    Public Shared Sub PlnVtxEdt()

        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.VertexEdit()

    End Sub

    <Teigha.Runtime.CommandMethod("PlnVtxIns")> _
    Public Shared Sub PlnVtxIns()

        If AppLicense.SysLicValidate(0) Then PolyCmdUtils.VertexInsert()

    End Sub

#End Region

#Region " Surfaces / Meshes Commands "

    <Teigha.Runtime.CommandMethod("SurBrkObj")> _
    Public Shared Sub SurBrkObj()

        ' This group mixes three helpers: SurCmdUtils, MesCmdUtils and FacCmdUtils.
        If AppLicense.SysLicValidate(0) Then SurCmdUtils.Break()

    End Sub

    <Teigha.Runtime.CommandMethod("SurDrwCon")> _
    Public Shared Sub SurDrwCon()

        If AppLicense.SysLicValidate(0) Then MesCmdUtils.Contour()

    End Sub

    <Teigha.Runtime.CommandMethod("SurDrwEdg")> _
    Public Shared Sub SurDrwEdg()

        If AppLicense.SysLicValidate(0) Then MesCmdUtils.Edges()

    End Sub

    <Teigha.Runtime.CommandMethod("SurFacCon")> _
    Public Shared Sub SurFacCon()

        If AppLicense.SysLicValidate(0) Then FacCmdUtils.FaceCmds()

    End Sub

    <Teigha.Runtime.CommandMethod("SurInqRep")> _
    Public Shared Sub SurInqRep()

        If AppLicense.SysLicValidate(0) Then SurCmdUtils.Report()

    End Sub

    <Teigha.Runtime.CommandMethod("SurMakNew")> _
    Public Shared Sub SurMakNew()

        If AppLicense.SysLicValidate(0) Then SurCmdUtils.Create()

    End Sub

    <Teigha.Runtime.CommandMethod("SurMesCnv")> _
    Public Shared Sub SurMesCnv()

        ' ConvertFile, ImportMesh, ExplodeMesh and Statistics all come from MesCmdUtils.
        If AppLicense.SysLicValidate(0) Then MesCmdUtils.ConvertFile()

    End Sub

    <Teigha.Runtime.CommandMethod("SurMesImp")> _
    Public Shared Sub SurMesImp()

        If AppLicense.SysLicValidate(0) Then MesCmdUtils.ImportMesh()

    End Sub

    <Teigha.Runtime.CommandMethod("SurMesFrg")> _
    Public Shared Sub SurMesFrg()

        If AppLicense.SysLicValidate(0) Then MesCmdUtils.ExplodeMesh()

    End Sub

    <Teigha.Runtime.CommandMethod("SurMesSta")> _
    Public Shared Sub SurMesSta()

        If AppLicense.SysLicValidate(0) Then MesCmdUtils.Statistics()

    End Sub

#End Region

#Region " Table Commands "

    <Teigha.Runtime.CommandMethod("TblCnvAtt")> _
    Public Shared Sub TblCnvAtt()

        ' The three TblConv* commands each open their own conversion form.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New TblConvBlock)

    End Sub

    <Teigha.Runtime.CommandMethod("TblCnvMtx")> _
    Public Shared Sub TblCnvMtx()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New TblConvMtext)

    End Sub

    <Teigha.Runtime.CommandMethod("TblCnvTxt")> _
    Public Shared Sub TblCnvTxt()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New TblConvText)

    End Sub

    <Teigha.Runtime.CommandMethod("TblExpClp")> _
    Public Shared Sub TblExpClp()

        ' The TblPrcFmt value picks the target. Export offers Clip, File, Word and Excel, while
        ' import offers Clip, File and Excel.
        If AppLicense.SysLicValidate(0) Then TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.Clip)

    End Sub

    <Teigha.Runtime.CommandMethod("TblExpFil")> _
    Public Shared Sub TblExpFil()

        If AppLicense.SysLicValidate(0) Then TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.File)

    End Sub

    <Teigha.Runtime.CommandMethod("TblExpWrd")> _
    Public Shared Sub TblExpWrd()

        If AppLicense.SysLicValidate(0) Then TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.Word)

    End Sub

    <Teigha.Runtime.CommandMethod("TblExpXls")> _
    Public Shared Sub TblExpXls()

        If AppLicense.SysLicValidate(0) Then TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.Excel)

    End Sub

    <Teigha.Runtime.CommandMethod("TblImpClp")> _
    Public Shared Sub TblImpClp()

        ' ImportFrom takes the same enum as ExportTo; no Word import command is registered here.
        If AppLicense.SysLicValidate(0) Then TblCmdUtils.ImportFrom(TblCmdUtils.TblPrcFmt.Clip)

    End Sub

    <Teigha.Runtime.CommandMethod("TblImpFil")> _
    Public Shared Sub TblImpFil()

        If AppLicense.SysLicValidate(0) Then TblCmdUtils.ImportFrom(TblCmdUtils.TblPrcFmt.File)

    End Sub

    <Teigha.Runtime.CommandMethod("TblImpXls")> _
    Public Shared Sub TblImpXls()

        If AppLicense.SysLicValidate(0) Then TblCmdUtils.ImportFrom(TblCmdUtils.TblPrcFmt.Excel)

    End Sub

    <Teigha.Runtime.CommandMethod("TblMakCal")> _
    Public Shared Sub TblMakCal()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New TblCalendar)

    End Sub

    <Teigha.Runtime.CommandMethod("TblMakNew")> _
    Public Shared Sub TblMakNew()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New TblCreateNew)

    End Sub

    <Teigha.Runtime.CommandMethod("TblModDec")> _
    Public Shared Sub TblModDec()

        ' StripCodes, JoinTwo and StyleScale run directly without forms.
        If AppLicense.SysLicValidate(0) Then TblCmdUtils.StripCodes()

    End Sub

    <Teigha.Runtime.CommandMethod("TblModJoi")> _
    Public Shared Sub TblModJoi()

        If AppLicense.SysLicValidate(0) Then TblCmdUtils.JoinTwo()

    End Sub

    <Teigha.Runtime.CommandMethod("TblSrtRow")> _
    Public Shared Sub TblSrtRow()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New TblSortRows)

    End Sub

    <Teigha.Runtime.CommandMethod("TblStyScl")> _
    Public Shared Sub TblStyScl()

        If AppLicense.SysLicValidate(0) Then TblCmdUtils.StyleScale()

    End Sub

#End Region

#Region " Xref Commands "

    <Teigha.Runtime.CommandMethod("XrfAttMul")> _
    Public Shared Sub XrfAttMul()

        ' Most Xref commands open forms; LayerCompare, ChangePathType and PurgeUnused run directly
        ' through XrefCmdUtils.
        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New XrefAttach)

    End Sub

    <Teigha.Runtime.CommandMethod("XrfDetMul")> _
    Public Shared Sub XrfDetMul()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New XrefDetach)

    End Sub

    <Teigha.Runtime.CommandMethod("XrfExtMul")> _
    Public Shared Sub XrfExtMul()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New XrefExtract)

    End Sub

    <Teigha.Runtime.CommandMethod("XrfLayCmp")> _
    Public Shared Sub XrfLayCmp()

        If AppLicense.SysLicValidate(0) Then XrefCmdUtils.LayerCompare()

    End Sub

    <Teigha.Runtime.CommandMethod("XrfRevRef")> _
    Public Shared Sub XrfRevRef()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New XrefLookup)

    End Sub

    <Teigha.Runtime.CommandMethod("XrfOpnDwg")> _
    Public Shared Sub XrfOpnDwg()

        If AppLicense.SysLicValidate(0) Then

            ' Same shared-collection flow as DwgOpnFil. The XrefOpen form fills OpnCol after it is
            ' cleared, so only the current picks are opened.
            AppSupport.OpnCol.Clear() : Application.ShowModalDialog(New XrefOpen)

            If AppSupport.OpnCol.Count > 0 Then

                Dim DwgNam As String = ""
                ' The outer DwgNam again ends holding the last name, so the last drawing opened
                ' becomes the active one.
                For Each DwgNam In AppSupport.OpnCol
                    SupExtEditor.DwgOpen(ActEdt, DwgNam, False)
                Next

                SupExtEditor.Activate(ActEdt, DwgNam)

            End If

        End If

    End Sub

    <Teigha.Runtime.CommandMethod("XrfPthTyp")> _
    Public Shared Sub XrfPthTyp()

        If AppLicense.SysLicValidate(0) Then XrefCmdUtils.ChangePathType()

    End Sub

    <Teigha.Runtime.CommandMethod("XrfPurUnu")> _
    Public Shared Sub XrfPurUnu()

        ' PurgeUnused is the last Xref routine; like the others it takes no arguments.
        If AppLicense.SysLicValidate(0) Then XrefCmdUtils.PurgeUnused()

    End Sub

    <Teigha.Runtime.CommandMethod("XrfDatRep")> _
    Public Shared Sub XrfDatRep()

        If AppLicense.SysLicValidate(0) Then Application.ShowModalDialog(New XrefReport)

    End Sub

#End Region

End Class
