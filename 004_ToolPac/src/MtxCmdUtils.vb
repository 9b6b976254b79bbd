' Provides commands that work on MTEXT in the active drawing. The main group links an MTEXT to an
' external .txt or .rtf file by storing the file path in extended data under ExtApp. That link is
' always a pair of entries: a 1001 application-name entry followed by a 1000 string holding the
' path. ExtLink and ExtPlace create the link, and ExtChange, ExtReplace and ExtUpdSub read the
' path back from index 1. ExtRemove strips the link, and ExtUpdSub is the shared refresh step that
' reloads the text from the linked file. JoinLines, Modify and Update edit MTEXT directly inside
' AutoCAD transactions and do not use the link.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module MtxCmdUtils

    ''' <summary>
    ''' Registered application name used in two places: as the 1001 xdata tag and as the 1001
    ''' selection-filter value. Because of that, the selection commands below only ever return MTEXT
    ''' that ExtLink or ExtPlace has tagged.
    ''' </summary>
    Const ExtApp = "DSTP_EXTMTXT"

    ''' <summary>
    ''' Points an already linked MTEXT at a different file. The file dialog opens only when the
    ''' picked object carries ExtApp xdata, so picking an unlinked MTEXT does nothing. The chosen
    ''' file goes to ExtUpdSub as NewFil, which reloads the text from it and then rewrites the
    ''' stored path.
    ''' </summary>
    Public Sub ExtChange()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim ObjHnd As Long = Nothing
        Dim Msg0 As String = "DS> Select MTEXT Object: "
        Dim InpPnt As New GenTypeDef.PointXYZ
        Dim VarTyp As String = "MTEXT"
        Dim VarStr As String = ""
        If AcdApp.PmtGetObject(Msg0, ObjHnd, InpPnt, VarTyp, VarStr) Then
            Dim MtxObj As New GenTypeDef.DsMtextX
            Call GenOther.MtextGetX(ObjHnd, MtxObj)
            Dim XdtTyp As Short() = Nothing
            Dim XdtVal As Object() = Nothing
            If GenOther.ObjXdataGetX(ObjHnd, ExtApp, XdtTyp, XdtVal) Then
                ' Index 1 is the 1000 string entry that follows the 1001 application name, as
                ' ExtLink and ExtPlace write it.
                Dim FilNam As String = CStr(XdtVal(1))
                Using FilDlg As New OpenFileDialog
                    FilDlg.Filter = "All Supported Formats|*.rtf;*.txt|Rich Text Format (*.rtf)|*.rtf|Plain Text Format (*.txt)|*.txt"
                    FilDlg.Title = "Select Document"
                    ' The dialog starts in the folder of the currently linked file, with that file
                    ' preselected.
                    FilDlg.InitialDirectory = IO.Path.GetDirectoryName(FilNam)
                    FilDlg.FileName = FilNam
                    If Windows.Forms.DialogResult.OK = FilDlg.ShowDialog() Then
                        Call ExtUpdSub(ObjHnd, FilDlg.FileName)
                    End If
                End Using
            End If
        End If

    End Sub

    ''' <summary>
    ''' Exports the picked MTEXT's current text to a new UTF-8 .txt file and links the object to it.
    ''' The file is written before the xdata is attached, so the link only ever names a file that
    ''' exists at that moment.
    ''' </summary>
    Public Sub ExtLink()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim ObjHnd As Long = Nothing
        Dim Msg0 As String = "DS> Select MTEXT Object: "
        Dim InpPnt As New GenTypeDef.PointXYZ
        Dim VarTyp As String = "MTEXT"
        Dim VarStr As String = ""
        If AcdApp.PmtGetObject(Msg0, ObjHnd, InpPnt, VarTyp, VarStr) Then
            Dim MtxObj As New GenTypeDef.DsMtextX
            Call GenOther.MtextGetX(ObjHnd, MtxObj)
            Dim CreTxt As String = MtxObj.Text
            Using SavDlg As New SaveFileDialog
                SavDlg.Filter = "Text Files (*.txt)|*.txt"
                SavDlg.Title = "Select Text File"
                If Windows.Forms.DialogResult.OK = SavDlg.ShowDialog() Then
                    IO.File.WriteAllText(SavDlg.FileName, CreTxt, System.Text.Encoding.UTF8)
                    ' VB array bounds are upper bounds, so each array holds two entries: index 0
                    ' is the 1001 application-name entry and index 1 is the 1000 path string.
                    Dim XdtTyp(1) As Short : Dim XdtVal(1) As Object
                    XdtTyp(0) = 1001 : XdtVal(0) = ExtApp
                    XdtTyp(1) = 1000 : XdtVal(1) = SavDlg.FileName
                    ' The application name is taken from XdtVal(0) so that it matches the 1001
                    ' entry written above.
                    Call GenOther.ObjXdataAddX(ObjHnd, CStr(XdtVal(0)), XdtTyp, XdtVal)
                    ' NewFil is non-empty here, so ExtUpdSub reads the file just written back into
                    ' the MTEXT and rewrites the xdata with the same path.
                    Call ExtUpdSub(ObjHnd, SavDlg.FileName)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Creates a new MTEXT whose text comes from a chosen file, then links it to that file. The
    ''' first point is the insertion point. The second point sets both the rotation (via AngleMath
    ''' from the first point) and the width (via DistanceX between the two points). Text height
    ''' comes from the TEXTSIZE system variable.
    ''' </summary>
    Public Sub ExtPlace()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim InsPnt As GenTypeDef.PointXYZ = Nothing
        If AcdApp.PmtGetPoint("DS> External MTEXT insertion point:", Nothing, InsPnt, False, False) Then
            ' ORTHOMODE is saved and forced to 1 so the second pick defaults to an orthogonal
            ' direction. The saved value is put back at the end of this branch, whether the second
            ' pick or the file dialog was cancelled.
            Dim SavOrt As Integer = CInt(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("ORTHOMODE"))
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("ORTHOMODE", 1)
            Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Note: Turn ortho off [F8] to drag rotation.", True)
            Dim EndPnt As GenTypeDef.PointXYZ = Nothing
            If AcdApp.PmtGetPoint("DS> Second point for rotation & width:", InsPnt, EndPnt, True, False) Then
                Using FilDlg As New OpenFileDialog
                    FilDlg.Filter = "All Supported Formats|*.rtf;*.txt|Rich Text Format (*.rtf)|*.rtf|Plain Text Format (*.txt)|*.txt"
                    FilDlg.Title = "Open Document"
                    FilDlg.InitialDirectory = SupExtEditor.Prefix(SupExtEditor.ActEdt())
                    If Windows.Forms.DialogResult.OK = FilDlg.ShowDialog() Then
                        ' The file is read with Encoding.Default, the same encoding ExtUpdSub uses
                        ' for later refreshes.
                        Dim CreTxt As String = IO.File.ReadAllText(FilDlg.FileName, System.Text.Encoding.Default)
                        Dim CreObj As GenTypeDef.DsMtextX = Nothing
                        CreObj.Text = CreTxt
                        CreObj.InsPnt = InsPnt
                        CreObj.Rotation = SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(InsPnt), GenTypeDef.XYZ2P3D(EndPnt))
                        CreObj.Width = GenMath.DistanceX(InsPnt, EndPnt, False)
                        CreObj.Height = CDbl(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("TEXTSIZE"))
                        ' MtextAddX returns the new object's handle, which is then needed to
                        ' attach the link xdata.
                        Dim ObjHnd As Long = GenOther.MtextAddX("Current", CreObj)
                        Dim XdtTyp(1) As Short : Dim XdtVal(1) As Object
                        XdtTyp(0) = 1001 : XdtVal(0) = ExtApp
                        XdtTyp(1) = 1000 : XdtVal(1) = FilDlg.FileName
                        ' No ExtUpdSub call follows, because the text was already loaded from this
                        ' same file before the object was created.
                        Call GenOther.ObjXdataAddX(ObjHnd, CStr(XdtVal(0)), XdtTyp, XdtVal)
                    End If
                End Using
            End If
            ' Restores the ORTHOMODE value captured before the second pick.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("ORTHOMODE", SavOrt)
        End If

    End Sub

    ''' <summary>
    ''' Unlinks MTEXT objects. Filter code 0 matches the entity type and code 1001 matches the xdata
    ''' application, so only linked MTEXT can be selected. The text content stays as it is; only the
    ''' ExtApp xdata is removed.
    ''' </summary>
    Public Sub ExtRemove()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim FilTyp(1) As Short : Dim FilVal(1) As String
        FilTyp(0) = 0 : FilVal(0) = "MTEXT"
        FilTyp(1) = 1001 : FilVal(1) = ExtApp
        Dim ObjIds As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Mtext Objects to Remove Links ...", FilTyp, FilVal)
        If 0 < ObjIds.Count Then
            Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Updating: ", ObjIds.Count)
            For Each ObjHnd As Long In ObjIds
                Call GenOther.ObjXdataRemoveX(ObjHnd, ExtApp)
                Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
            Next
            Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
        End If

    End Sub

    ''' <summary>
    ''' Bulk-edits the stored paths of the selected linked MTEXT. String.Replace changes every
    ''' case-sensitive occurrence. For example, find "\Old\" with replacement "\New\" turns
    ''' "C:\Old\a.txt" into "C:\New\a.txt". Only the path changes; the text is not reloaded until
    ''' ExtUpdAll or ExtUpdSel runs.
    ''' </summary>
    Public Sub ExtReplace()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim FilTyp(1) As Short : Dim FilVal(1) As String
        FilTyp(0) = 0 : FilVal(0) = "MTEXT"
        FilTyp(1) = 1001 : FilVal(1) = ExtApp
        Dim ObjIds As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Mtext Objects to Evaluate ...", FilTyp, FilVal)
        If 0 < ObjIds.Count Then
            Dim StrFnd As String = "" : Dim StrRep As String = ""
            If AcdApp.PmtGetString("DS> Find String: ", Nothing, StrFnd) AndAlso AcdApp.PmtGetString("DS> Replacement: ", Nothing, StrRep) Then
                ' Only the find string is checked by IsValid; the replacement is used as entered.
                If SupExtStrings.IsValid(StrFnd) Then
                    Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Updating: ", ObjIds.Count)
                    For Each ObjHnd As Long In ObjIds
                        Dim XdtTyp As Short() = Nothing
                        Dim XdtVal As Object() = Nothing
                        If GenOther.ObjXdataGetX(ObjHnd, ExtApp, XdtTyp, XdtVal) Then
                            Dim RepFil As String = CStr(XdtVal(1)).Replace(StrFnd, StrRep)
                            XdtVal(1) = RepFil
                            ' The whole xdata list is rewritten with its original type codes and
                            ' only index 1 changed.
                            Call GenOther.ObjXdataAddX(ObjHnd, CStr(XdtVal(0)), XdtTyp, XdtVal)
                        End If
                        Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                    Next
                    Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Refreshes every linked MTEXT in the drawing without prompting, through GetSelectSetX.
    ''' ExtUpdSub's return value is ignored here, so objects whose files are missing are skipped
    ''' without any message.
    ''' </summary>
    Public Sub ExtUpdAll()

        Dim FilTyp(1) As Short : Dim FilVal(1) As String
        FilTyp(0) = 0 : FilVal(0) = "MTEXT"
        FilTyp(1) = 1001 : FilVal(1) = ExtApp
        Dim ObjIds As List(Of Long) = AcdApp.GetSelectSetX(FilTyp, FilVal, "", Nothing)
        If 0 < ObjIds.Count Then
            For Each ObjHnd As Long In ObjIds
                Call ExtUpdSub(ObjHnd)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Interactive refresh of chosen linked MTEXT, with a progress bar and a per-object error line.
    ''' </summary>
    Public Sub ExtUpdSel()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim FilTyp(1) As Short : Dim FilVal(1) As String
        FilTyp(0) = 0 : FilVal(0) = "MTEXT"
        FilTyp(1) = 1001 : FilVal(1) = ExtApp
        Dim ObjIds As List(Of Long) = AcdApp.PmtGetSelection("DS> Select MTEXT Objects to update ...", FilTyp, FilVal)
        If 0 < ObjIds.Count Then
            Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Updating: ", ObjIds.Count)
            For Each ObjHnd As Long In ObjIds
                ' ExtUpdSub returns False when the xdata is absent, the file does not exist, or
                ' IsValid rejects the file's text; the message reports the object's handle.
                If Not ExtUpdSub(ObjHnd) Then
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Error [" & ObjHnd.ToString & "] Failed To Update.", True)
                End If
                Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
            Next
            Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
        End If

    End Sub

    ''' <summary>
    ''' Reloads an MTEXT's text from its linked file and returns True only when all three steps
    ''' succeed: the ExtApp xdata is found, the target file exists, and IsValid accepts the file's
    ''' text. When NewFil is valid it takes precedence over the stored path, and the stored path is
    ''' replaced only after the text update succeeds. When any step fails, the object is left
    ''' untouched.
    ''' </summary>
    Private Function ExtUpdSub(ByVal ObjHnd As Long, Optional ByVal NewFil As String = "") As Boolean

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        ExtUpdSub = False
        Dim MtxObj As New GenTypeDef.DsMtextX
        Call GenOther.MtextGetX(ObjHnd, MtxObj)
        Dim XdtTyp As Short() = Nothing
        Dim XdtVal As Object() = Nothing
        If GenOther.ObjXdataGetX(ObjHnd, ExtApp, XdtTyp, XdtVal) Then
            ' IIf evaluates both arguments, so XdtVal(1) is read even when NewFil wins; this is
            ' harmless because the xdata was just found.
            Dim DocFil As String = CStr(IIf(SupExtStrings.IsValid(NewFil), NewFil, XdtVal(1)))
            If System.IO.File.Exists(DocFil) Then
                Dim CreTxt As String = IO.File.ReadAllText(DocFil, System.Text.Encoding.Default)
                If SupExtStrings.IsValid(CreTxt) Then
                    MtxObj.Text = CreTxt
                    Call GenOther.MtextUpdateX(ObjHnd, MtxObj, True)
                    ' The xdata is rewritten only when a new file was supplied, so plain refreshes
                    ' never modify it.
                    If SupExtStrings.IsValid(NewFil) Then
                        XdtVal(1) = DocFil
                        Call GenOther.ObjXdataAddX(ObjHnd, CStr(XdtVal(0)), XdtTyp, XdtVal)
                    End If
                    ExtUpdSub = True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Merges other text into a base MTEXT. After a separator choice and a base pick, it loops:
    ''' each picked Text or MText has its contents appended to the base and is then erased. The loop
    ''' ends on any non-OK pick result, such as Esc or Enter. Each join commits in its own
    ''' transaction, so joins made before the loop ends are kept.
    ''' </summary>
    Public Sub JoinLines()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim PrpOpt As New PromptKeywordOptions(vbCrLf & "DS> Separate by:")
        PrpOpt.Keywords.Add("1-Return")
        PrpOpt.Keywords.Add("2-Returns")
        PrpOpt.Keywords.Add("Nothing")
        PrpOpt.Keywords.Add("Space")
        ' The last separator choice is remembered in the registry, with "Space" as the first-time
        ' default.
        PrpOpt.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "MtxJoiLin", "SepChr", "Space"))
        Dim PrpRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(PrpOpt)
        If PrpRes.Status = PromptStatus.OK Then

            Dim EntOpt As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Pick Base Mtext Object:")
            EntOpt.SetRejectMessage(vbLf & "DS> Must be an MTEXT object.")
            EntOpt.AddAllowedClass(GetType(MText), True)
            Dim TypVal As New List(Of TypedValue)
            TypVal.Add(New TypedValue(0, "MText"))
            Dim EntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntOpt)
            If EntRes.Status = PromptStatus.OK Then

                ' The separator choice is stored only once a base object has also been picked.
                Call SupExtRegistry.RegPutValue("ToolPac", "MtxJoiLin", "SepChr", PrpRes.StringResult)

                ' "\P" is the MTEXT paragraph-break code. The "Nothing" keyword matches no Case,
                ' so SepStr stays empty and the texts are joined directly. For example, base "A"
                ' plus "B" with 2-Returns gives "A\P\PB".
                Dim SepStr As String = ""
                Select Case PrpRes.StringResult
                    Case "1-Return"
                        SepStr = "\P"
                    Case "2-Returns"
                        SepStr = "\P\P"
                    Case "Space"
                        SepStr = " "
                End Select

                Dim ExtFlg As Boolean = False
                Do Until ExtFlg

                    ' This prompt sets no allowed class, so any entity can be picked. For an
                    ' entity that is neither MText nor DBText, SecLin stays "", and nothing is
                    ' joined or erased unless IsValid accepts it.
                    Dim EntOpt2 As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Pick Text/Mtext Object to Add::")
                    Dim TypVal2 As New List(Of TypedValue)
                    TypVal2.Add(New TypedValue(0, "Text,MText"))
                    Dim EntRes2 As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntOpt2)
                    If EntRes2.Status = PromptStatus.OK Then

                        ' Picking the base itself is refused, since that would append the base's
                        ' own contents and then erase it.
                        If Not EntRes2.ObjectId.Equals(EntRes.ObjectId) Then
                            Using ActTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                                Dim SecLin As String = ""
                                ' The picked entity is opened for write because it is erased after
                                ' its text is appended.
                                Dim SecEnt As Autodesk.AutoCAD.DatabaseServices.Entity = EntRes2.ObjectId.GetObject(OpenMode.ForWrite)
                                If TypeOf SecEnt Is Autodesk.AutoCAD.DatabaseServices.MText Then
                                    SecLin = CType(SecEnt, Autodesk.AutoCAD.DatabaseServices.MText).Contents
                                ElseIf TypeOf SecEnt Is Autodesk.AutoCAD.DatabaseServices.DBText Then
                                    SecLin = CType(SecEnt, Autodesk.AutoCAD.DatabaseServices.DBText).TextString
                                End If

                                If SupExtStrings.IsValid(SecLin) Then
                                    ' The base is opened for write only when there is text to add.
                                    ' MText contents keep their formatting codes, while DBText
                                    ' contributes its plain TextString.
                                    Dim BasMtx As MText = EntRes.ObjectId.GetObject(OpenMode.ForWrite) : BasMtx.Contents &= SepStr & SecLin : SecEnt.Erase()
                                End If

                                ActTrans.Commit()
                            End Using
                        Else
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Cannnot Use Base Mtext Object !!!", True)
                        End If
                    Else
                        ExtFlg = True
                    End If

                Loop
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies one of three changes to every selected MTEXT in a single transaction: an attachment
    ''' point, a rotation, or a scale. The option chosen and its value are remembered under the
    ''' ToolPac AnnMtxMod registry key and offered as defaults next time.
    ''' </summary>
    Public Sub Modify()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim TypVal As New List(Of TypedValue)
        TypVal.Add(New TypedValue(0, "MTEXT"))
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Mtext Objects ...")
        Dim MtxFil As New SelectionFilter(TypVal.ToArray)
        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(MtxFil)
        If SelRes.Status = PromptStatus.OK Then

            Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

            Dim OptCmd As New PromptKeywordOptions(vbCrLf & "DS> Option")
            OptCmd.Keywords.Add("Align")
            OptCmd.Keywords.Add("Scale")
            OptCmd.Keywords.Add("Rotate")
            OptCmd.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "AnnMtxMod", "PriOpt", "Scale"))
            Dim CmdRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(OptCmd)
            If CmdRes.Status = PromptStatus.OK Then
                Call SupExtRegistry.RegPutValue("ToolPac", "AnnMtxMod", "PriOpt", CmdRes.StringResult)
                Select Case CmdRes.StringResult
                    Case "Align"

                        Dim OptAli As New PromptKeywordOptions(vbCrLf & "DS> Option")
                        OptAli.Keywords.Add("TopLeft")
                        OptAli.Keywords.Add("TopCenter")
                        OptAli.Keywords.Add("TopRight")
                        OptAli.Keywords.Add("MidLeft")
                        OptAli.Keywords.Add("MidCenter")
                        OptAli.Keywords.Add("MidRight")
                        OptAli.Keywords.Add("BotLeft")
                        OptAli.Keywords.Add("BotCenter")
                        OptAli.Keywords.Add("BotRight")
                        OptAli.Keywords.Default = CStr(SupExtRegistry.RegGetValue("ToolPac", "AnnMtxMod", "AliOpt", "TopLeft"))
                        Dim AliRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(OptAli)
                        If AliRes.Status = PromptStatus.OK Then
                            Call SupExtRegistry.RegPutValue("ToolPac", "AnnMtxMod", "AliOpt", AliRes.StringResult)
                            Using ActTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                Dim ObjIds() As Autodesk.AutoCAD.DatabaseServices.ObjectId = SelRes.Value.GetObjectIds()
                                For Each SelObj As Autodesk.AutoCAD.DatabaseServices.ObjectId In ObjIds
                                    ' Here the arguments are openErased False and
                                    ' forceOpenOnLockedLayer True, so objects on locked layers are
                                    ' modified too.
                                    Dim MtxObj As MText = SelObj.GetObject(OpenMode.ForWrite, False, True)
                                    ' Each keyword maps one-to-one to an AttachmentPoint value;
                                    ' the Mid and Bot keywords stand for Middle and Bottom.
                                    Select Case AliRes.StringResult
                                        Case "TopLeft"
                                            MtxObj.Attachment = AttachmentPoint.TopLeft
                                        Case "TopCenter"
                                            MtxObj.Attachment = AttachmentPoint.TopCenter
                                        Case "TopRight"
                                            MtxObj.Attachment = AttachmentPoint.TopRight
                                        Case "MidLeft"
                                            MtxObj.Attachment = AttachmentPoint.MiddleLeft
                                        Case "MidCenter"
                                            MtxObj.Attachment = AttachmentPoint.MiddleCenter
                                        Case "MidRight"
                                            MtxObj.Attachment = AttachmentPoint.MiddleRight
                                        Case "BotLeft"
                                            MtxObj.Attachment = AttachmentPoint.BottomLeft
                                        Case "BotCenter"
                                            MtxObj.Attachment = AttachmentPoint.BottomCenter
                                        Case "BotRight"
                                            MtxObj.Attachment = AttachmentPoint.BottomRight
                                    End Select
                                Next
                                ActTrans.Commit()
                            End Using
                        End If

                    Case "Rotate"

                        Dim OptAng As New PromptDoubleOptions(vbCrLf & "DS> Rotation Angle")
                        ' The angle must be positive, since zero and negatives are refused.
                        ' Pressing Enter accepts the default, which is the last angle used or 90.
                        OptAng.AllowZero = False : OptAng.AllowNegative = False : OptAng.AllowNone = True : OptAng.UseDefaultValue = True
                        OptAng.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "AnnMtxMod", "RotAng", 90.0))
                        Dim AngRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(OptAng)
                        If AngRes.Status = PromptStatus.OK Then
                            Call SupExtRegistry.RegPutValue("ToolPac", "AnnMtxMod", "RotAng", AngRes.Value)
                            Using ActTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                Dim ObjIds() As Autodesk.AutoCAD.DatabaseServices.ObjectId = SelRes.Value.GetObjectIds()
                                For Each SelObj As Autodesk.AutoCAD.DatabaseServices.ObjectId In ObjIds
                                    Dim MtxObj As MText = SelObj.GetObject(OpenMode.ForWrite, False, True)
                                    ' The angle is taken in degrees and converted to radians, then
                                    ' applied about the Z axis through each object's own Location.
                                    ' For example, 90 turns every MTEXT a quarter turn about its
                                    ' insertion point.
                                    MtxObj.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(SupGenDouble.ToRadians(AngRes.Value), Vector3d.ZAxis, MtxObj.Location))
                                Next
                                ActTrans.Commit()
                            End Using
                        End If

                    Case "Scale"

                        Dim OptScl As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor")
                        OptScl.AllowZero = False : OptScl.AllowNegative = False : OptScl.AllowNone = True : OptScl.UseDefaultValue = True
                        OptScl.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "AnnMtxMod", "SclFac", 1.0))
                        Dim SclRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(OptScl)
                        If SclRes.Status = PromptStatus.OK Then
                            ' A factor of exactly 1.0 would change nothing, so no transaction is
                            ' opened and 1.0 is not saved as the new default.
                            If Not SclRes.Value.Equals(1.0) Then
                                Call SupExtRegistry.RegPutValue("ToolPac", "AnnMtxMod", "SclFac", SclRes.Value)
                                Using ActTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    Dim ObjIds() As Autodesk.AutoCAD.DatabaseServices.ObjectId = SelRes.Value.GetObjectIds()
                                    For Each SelObj As Autodesk.AutoCAD.DatabaseServices.ObjectId In ObjIds
                                        Dim MtxObj As MText = SelObj.GetObject(OpenMode.ForWrite, False, True)
                                        ' Scaling is about each object's own Location. For
                                        ' example, factor 2 doubles the text size while its
                                        ' insertion point stays fixed.
                                        MtxObj.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Scaling(SclRes.Value, MtxObj.Location))
                                    Next
                                    ActTrans.Commit()
                                End Using
                            Else
                                Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Nothing To Do !!!", True)
                            End If
                        End If

                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Replaces a picked MTEXT's contents with the clipboard text. The clipboard is checked before
    ''' any prompt, so the user is told right away when there is no text to paste.
    ''' </summary>
    Public Sub Update()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        If System.Windows.Forms.Clipboard.ContainsText Then
            Dim EntOpt As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> DS> Select MTEXT object to update:")
            EntOpt.SetRejectMessage(vbLf & "DS> Must be an MTEXT object.")
            EntOpt.AddAllowedClass(GetType(MText), True)
            Dim TypVal As New List(Of TypedValue)
            TypVal.Add(New TypedValue(0, "MText"))
            Dim EntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntOpt)
            If EntRes.Status = PromptStatus.OK Then
                Using ActTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    Dim SelMtx As Autodesk.AutoCAD.DatabaseServices.MText = EntRes.ObjectId.GetObject(OpenMode.ForWrite)
                    ' The clipboard text becomes Contents as-is, so any MTEXT formatting codes it
                    ' contains take effect.
                    SelMtx.Contents = System.Windows.Forms.Clipboard.GetText
                    ActTrans.Commit()
                End Using
            End If
        Else
            Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Clipboard does not appear to contain text!", True)
        End If

    End Sub

End Module
