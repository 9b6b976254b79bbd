' Keeps MTEXT contents tied to external text files, and adds a few MTEXT editing commands. The
' link is an xdata record stored on the MTEXT: slot 0 holds the application name and slot 1 holds
' the file path. ExtLink and ExtPlace write that record. ExtChange and ExtReplace change the
' stored path, and ExtRemove deletes the record. ExtChange, ExtLink, ExtUpdAll and ExtUpdSel all
' reload text through ExtUpdSub, which reads the path from slot 1. JoinLines, Modify and Update
' work on MTEXT through transactions, and the last options the user chose are saved in the
' registry as defaults.
Imports System.Text
Imports System.IO
Imports TD = Teigha.DatabaseServices
Imports TG = Teigha.Geometry
Imports BE = Bricscad.EditorInput
Imports BA = Bricscad.ApplicationServices
Imports CH = ToolPac.GenTypeDef

Public Module MtxCmdUtils

    ''' <summary>
    ''' Application name that marks a linked MTEXT. It goes in group 1001 of the xdata record, and
    ''' the selection filters below pair it with entity type MTEXT so that only linked objects can
    ''' be picked.
    ''' </summary>
    Private Const ExtApp As String = "DSTP_EXTMTXT"

    ''' <summary>
    ''' Points a linked MTEXT at a different file. The dialog opens on the path already stored.
    ''' Passing the chosen name to ExtUpdSub reloads the text and also rewrites slot 1, because that
    ''' routine only rewrites xdata when a new file is given.
    ''' </summary>
    Public Sub ExtChange()
        SetCommandHelp(ActEdt, "")
        Dim SelObjHnd As Long = 0
        Dim SelMessage As String = "DS> Select MTEXT Object: "
        Dim SelKeywords As String = ""
        Dim MtxDat As CH.DsMtextX
        Dim ObjDat() As Object
        Dim ObjTyp() As Short
        Dim FilVal As String
        If PmtGetObject(SelMessage, SelObjHnd, Nothing, "MTEXT", SelKeywords) Then
            MtxDat = New CH.DsMtextX
            MtextGetX(SelObjHnd, MtxDat)
            ObjTyp = Nothing
            ObjDat = Nothing
            ' Nothing happens unless the record exists. ObjDat(1) is read as the path, which
            ' assumes the two-slot layout written by ExtLink and ExtPlace.
            Dim ResXDat As Boolean = ObjXdataGetX(SelObjHnd, ExtApp, ObjTyp, ObjDat)
            If ResXDat Then
                FilVal = ObjDat(1)
                Using ObjFD As New System.Windows.Forms.OpenFileDialog
                    With ObjFD
                        .Filter = "All Supported Formats|*.rtf;*.txt|Rich Text Format (*.rtf)|*.rtf|Plain Text Format (*.txt)|*.txt"
                        .Title = "Select Document"
                        .InitialDirectory = IO.Path.GetDirectoryName(FilVal)
                        .FileName = FilVal
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            ExtUpdSub(SelObjHnd, ObjFD.FileName)
                        End If
                    End With
                End Using
            End If
        End If
    End Sub



    ''' <summary>
    ''' Exports the current MTEXT text to a file the user names, attaches the link record, and then
    ''' reloads the text from that file through ExtUpdSub.
    ''' </summary>
    Public Sub ExtLink()
        SetCommandHelp(ActEdt, "")
        Dim SelObjHnd As Long = 0
        Dim SelMessage As String = "DS> Select MTEXT Object: "
        Dim SelKeywords As String = ""
        Dim MtxDat As CH.DsMtextX
        Dim ObjDat() As Object
        Dim ObjTyp() As Short
        If PmtGetObject(SelMessage, SelObjHnd, Nothing, "MTEXT", SelKeywords) Then
            MtxDat = New CH.DsMtextX
            MtextGetX(SelObjHnd, MtxDat)
            Dim EntStr As String = MtxDat.Text
            Using ObjFD As New System.Windows.Forms.SaveFileDialog
                With ObjFD
                    .Filter = "Text Files (*.txt)|*.txt"
                    .Title = "Select Text File"
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Writes UTF-8 with a byte order mark. File.ReadAllText detects the mark,
                        ' so the file reads back as UTF-8 even though the readers in this module
                        ' pass Encoding.Default.
                        IO.File.WriteAllText(.FileName, EntStr, New UTF8Encoding(True))
                        ' Builds the record as types {1001, 1000} and data {ExtApp, chosen path}.
                        ' Other code finds the path by index 1, so the order matters.
                        ReDim ObjTyp(1)
                        ReDim ObjDat(1)
                        ObjTyp(0) = 1001
                        ObjDat(0) = ExtApp
                        ObjTyp(1) = 1000
                        ObjDat(1) = .FileName
                        ObjXdataAddX(SelObjHnd, ObjDat(0), ObjTyp, ObjDat)
                        ' Given the new path, ExtUpdSub reads the file just written into the MTEXT
                        ' and writes the same record again.
                        ExtUpdSub(SelObjHnd, .FileName)
                    End If
                End With
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Creates a new linked MTEXT from a file. The user picks an insertion point and then a second
    ''' point, and the second point sets both the rotation and the width. Ortho is forced on while
    ''' the second point is picked.
    ''' </summary>
    Public Sub ExtPlace()
        SetCommandHelp(ActEdt, "")
        Dim InsPnt As CH.PointXYZ
        If PmtGetPoint("DS> External MTEXT insertion point:", Nothing, InsPnt, False, False) Then
            ' Saves the current ORTHOMODE so it can be restored after the second point.
            Dim OrtMod As Integer = BA.Application.GetSystemVariable("ORTHOMODE")
            BA.Application.SetSystemVariable("ORTHOMODE", 1)
            EchoString(ActEdt, "DS> Note: Turn ortho off [F8] to drag rotation.", True)
            Dim SecPnt As CH.PointXYZ
            If PmtGetPoint("DS> Second point for rotation & width:", InsPnt, SecPnt, True, False) Then
                Using ObjFD As New System.Windows.Forms.OpenFileDialog
                    With ObjFD
                        .Filter = "All Supported Formats|*.rtf;*.txt|Rich Text Format (*.rtf)|*.rtf|Plain Text Format (*.txt)|*.txt"
                        .Title = "Open Document"
                        .InitialDirectory = Prefix(ActEdt)

                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            ' Without a byte order mark the file is decoded with the system
                            ' default code page. A file saved by ExtLink is read as UTF-8 because
                            ' of its mark.
                            Dim EntStr As String = IO.File.ReadAllText(.FileName, Encoding.Default)
                            Dim MtxDat As New CH.DsMtextX
                            With MtxDat
                                .Text = EntStr
                                .InsPnt = InsPnt
                                ' Rotation is the angle from the insertion point to the second
                                ' point, and width is the distance between them. A second point
                                ' farther away gives a wider MTEXT at the same angle.
                                .Rotation = AngleMath(CH.XYZ2P3D(InsPnt), CH.XYZ2P3D(SecPnt))
                                .Width = DistanceX(InsPnt, SecPnt, False)
                                ' Text height follows the TEXTSIZE system variable, not the two
                                ' points.
                                .Height = BA.Application.GetSystemVariable("TEXTSIZE")
                            End With
                            ' The returned handle identifies the new entity, and the link record
                            ' is attached to it.
                            Dim MtxHnd As Long = MtextAddX("Current", MtxDat)
                            Dim ObjTyp(1) As Short
                            Dim ObjDat(1) As Object
                            ObjTyp(0) = 1001
                            ObjDat(0) = ExtApp
                            ObjTyp(1) = 1000
                            ObjDat(1) = .FileName
                            ObjXdataAddX(MtxHnd, ObjDat(0), ObjTyp, ObjDat)
                        End If
                    End With
                End Using
            End If
            ' Runs whether or not the second point or the file was given, so ortho is always put
            ' back once the first point was accepted.
            BA.Application.SetSystemVariable("ORTHOMODE", OrtMod)
        End If
    End Sub

    ''' <summary>
    ''' Strips the link record from the chosen MTEXT. The text already in the drawing stays as it
    ''' is; it just no longer updates.
    ''' </summary>
    Public Sub ExtRemove()
        SetCommandHelp(ActEdt, "")
        ' The two arrays pair up by position: group 0 must be MTEXT and group 1001 must be ExtApp.
        Dim SelList As List(Of Long) = PmtGetSelection("DS> Select Mtext Objects to Remove Links ...",
         {0, 1001},
         {"MTEXT", ExtApp})
        If SelList.Count > 0 Then
            ProgressInit(ActEdt, "Updating: ", SelList.Count)
            For Each ObjHnd As Long In SelList
                ObjXdataRemoveX(ObjHnd, ExtApp)
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
        End If
    End Sub


    ''' <summary>
    ''' Edits the stored path on each selected MTEXT by plain substring replacement. For example,
    ''' find "Old" and replace with "New" turns "…\Old\a.txt" into "…\New\a.txt". The MTEXT text is
    ''' not reloaded here.
    ''' </summary>
    Public Sub ExtReplace()
        SetCommandHelp(ActEdt, "")
        Dim SelList As List(Of Long) = PmtGetSelection("DS> Select Mtext Objects to Evaluate ...",
         {0, 1001},
         {"MTEXT", ExtApp})
        If SelList.Count > 0 Then
            Dim FndTxt As String = ""
            Dim RepTxt As String = ""
            If PmtGetString("DS> Find String: ", Nothing, FndTxt) Then
                If PmtGetString("DS> Replacement: ", Nothing, RepTxt) Then
                    ' An empty find string stops the command. An empty replacement is allowed and
                    ' deletes each occurrence.
                    If SupExtStrings.IsValid(FndTxt) Then
                        ProgressInit(ActEdt, "Updating: ", SelList.Count)
                        For Each ObjHnd As Long In SelList
                            Dim ObjTyp() As Short = Nothing
                            Dim ObjDat() As Object = Nothing
                            ' Objects whose record cannot be read are skipped, but the progress
                            ' count still advances for them.
                            If ObjXdataGetX(ObjHnd, ExtApp, ObjTyp, ObjDat) Then
                                Dim OldFil As String = ObjDat(1)
                                Dim NewFil As String = OldFil.Replace(FndTxt, RepTxt)
                                ObjDat(1) = NewFil
                                ' Rewrites the whole record with slot 0 and the types unchanged
                                ' and only slot 1 replaced.
                                ObjXdataAddX(ObjHnd, ObjDat(0), ObjTyp, ObjDat)
                            End If
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads every linked MTEXT that GetSelectSetX returns, without prompting. Failures are
    ''' ignored here, unlike in ExtUpdSel.
    ''' </summary>
    Public Sub ExtUpdAll()
        Dim SelList As List(Of Long) = GetSelectSetX({0, 1001},
         {"MTEXT", ExtApp}, "", Nothing)
        If SelList.Count > 0 Then
            For Each ObjHnd As Long In SelList
                ExtUpdSub(ObjHnd, "")
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reloads only the picked linked MTEXT and reports each failed object by its handle.
    ''' </summary>
    Public Sub ExtUpdSel()
        SetCommandHelp(ActEdt, "")
        Dim SelList As List(Of Long) = PmtGetSelection("DS> Select MTEXT Objects to update ...",
         {0, 1001},
         {"MTEXT", ExtApp})
        If SelList.Count > 0 Then
            ProgressInit(ActEdt, "Updating: ", SelList.Count)
            For Each ObjHnd As Long In SelList
                If Not ExtUpdSub(ObjHnd, "") Then
                    EchoString(ActEdt, "DS> Error [" & ObjHnd.ToString & "] Failed To Update.", True)
                End If
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
        End If
    End Sub

    ''' <summary>
    ''' Shared refresh routine. It reads the MTEXT's current properties, then its link record, and
    ''' picks the file path. It returns False, with the entity untouched, when there is no record,
    ''' the file is missing, or the file text is empty. On success it replaces only Text and returns
    ''' True.
    ''' </summary>
    Private Function ExtUpdSub(ObjHnd As Long, Optional NewFil As String = "") As Boolean
        SetCommandHelp(ActEdt, "")
        Dim ObjUpd As Boolean = False
        ' Loads the existing properties first so that the update keeps position, size and rotation
        ' and changes only the text.
        Dim MtxDat As New CH.DsMtextX
        MtextGetX(ObjHnd, MtxDat)
        Dim ObjDat() As Object = Nothing
        Dim ObjTyp() As Short = Nothing
        Dim RetXdt As Boolean = ObjXdataGetX(ObjHnd, ExtApp, ObjTyp, ObjDat)
        If RetXdt Then
            ' A valid NewFil overrides the stored path. Otherwise slot 1 is used.
            Dim FilVal As String = IIf(SupExtStrings.IsValid(NewFil), NewFil, ObjDat(1))
            If IO.File.Exists(FilVal) Then
                Dim TxtStr As String = IO.File.ReadAllText(FilVal, Encoding.Default)
                If SupExtStrings.IsValid(TxtStr) Then
                    MtxDat.Text = TxtStr
                    MtextUpdateX(ObjHnd, MtxDat, True)
                    ' The record is rewritten only when a new path was supplied. A plain refresh
                    ' leaves the xdata alone.
                    If SupExtStrings.IsValid(NewFil) Then
                        ObjDat(1) = FilVal
                        ObjXdataAddX(ObjHnd, ObjDat(0), ObjTyp, ObjDat)
                    End If
                    ObjUpd = True
                End If
            End If
        End If
        ExtUpdSub = ObjUpd
    End Function

    ''' <summary>
    ''' Appends the text of picked Text or MTEXT objects to a base MTEXT and erases each source
    ''' object. The separator is chosen first. Picking repeats until a pick returns anything other
    ''' than OK, such as Enter or Escape.
    ''' </summary>
    Public Sub JoinLines()
        SetCommandHelp(ActEdt, "")
        Dim PKO As New BE.PromptKeywordOptions(vbCrLf & "DS> Separate by:")
        PKO.Keywords.Add("1-Return")
        PKO.Keywords.Add("2-Returns")
        PKO.Keywords.Add("Nothing")
        PKO.Keywords.Add("Space")
        PKO.Keywords.Default = RegGetValue("ToolPac", "MtxJoiLin", "SepChr", "Space")
        Dim PKR As BE.PromptResult = ActEdt.GetKeywords(PKO)
        If PKR.Status = BE.PromptStatus.OK Then
            Dim PEO As New BE.PromptEntityOptions(vbLf & "DS> Pick Base Mtext Object:")
            PEO.SetRejectMessage(vbLf & "DS> Object must be Mtext.")
            PEO.AddAllowedClass(GetType(TD.MText), True)
            Dim SelTyp As New List(Of TD.TypedValue)
            SelTyp.Add(New TD.TypedValue(CInt(TD.DxfCode.Start), "MText"))
            Dim PEO_Res As BE.PromptEntityResult = ActEdt.GetEntity(PEO)
            If PEO_Res.Status = BE.PromptStatus.OK Then
                ' The separator choice is saved only after a base object has been picked.
                RegPutValue("ToolPac", "MtxJoiLin", "SepChr", PKR.StringResult)
                Dim SepStr As String = ""
                ' "Nothing" matches no case and leaves SepStr empty, so texts join directly. For
                ' example, base "A" plus "B" with 1-Return gives "A\PB", and with Space gives "A
                ' B".
                Select Case PKR.StringResult
                    Case "1-Return"
                        SepStr = "\P" '"\P" is one "Return" in Mtext.
                    Case "2-Returns"
                        SepStr = "\P\P"
                    Case "Space"
                        SepStr = " " 'one space.
                End Select
                Dim IsExit As Boolean = False
                While IsExit = False
                    Dim PEO_B As New BE.PromptEntityOptions(vbLf & "DS> Pick Text/Mtext Object to Add::")
                    Dim BseTyp As New List(Of TD.TypedValue)
                    BseTyp.Add(New TD.TypedValue(CInt(TD.DxfCode.Start), "Text,MText"))
                    Dim PEO_B_Res As BE.PromptEntityResult = ActEdt.GetEntity(PEO_B)
                    If PEO_B_Res.Status = BE.PromptStatus.OK Then
                        ' Picking the base again is refused, since it would append the base to
                        ' itself and then erase it.
                        If Not PEO_B_Res.ObjectId.Equals(PEO_Res.ObjectId) Then
                            ' Each pick uses its own transaction, so earlier appends stay
                            ' committed if a later pick is cancelled.
                            Using DS_Tx As TD.Transaction = ActDbs.TransactionManager.StartTransaction
                                Dim NewStr As String = ""
                                ' Opened for write because it is erased once its text has been
                                ' appended.
                                Dim TmpEnt As TD.Entity = PEO_B_Res.ObjectId.GetObject(TD.OpenMode.ForWrite)
                                If TypeOf TmpEnt Is TD.MText Then
                                    Dim TmpMxt As TD.MText = TmpEnt
                                    NewStr = TmpMxt.Contents
                                ElseIf TypeOf TmpEnt Is TD.DBText Then
                                    Dim TmpDbt As TD.DBText = TmpEnt
                                    NewStr = TmpDbt.TextString
                                End If
                                ' A source with empty text is neither appended nor erased, but the
                                ' transaction is still committed.
                                If SupExtStrings.IsValid(NewStr) Then
                                    Dim OldMtx As TD.MText = PEO_Res.ObjectId.GetObject(TD.OpenMode.ForWrite)
                                    OldMtx.Contents += SepStr & NewStr
                                    TmpEnt.Erase()
                                End If
                                DS_Tx.Commit()
                            End Using
                        Else
                            EchoString(ActEdt, "DS> Cannnot Use Base Mtext Object !!!", True)
                        End If
                    Else
                        IsExit = True
                    End If
                End While
            End If
        End If
    End Sub


    ''' <summary>
    ''' Applies one change to every selected MTEXT: attachment point, rotation or scale. Both the
    ''' main option and each sub-option are remembered in the registry as the next default.
    ''' </summary>
    Public Sub Modify()
        SetCommandHelp(ActEdt, "")
        Dim SelTyp As New List(Of TD.TypedValue)
        SelTyp.Add(New TD.TypedValue(CInt(TD.DxfCode.Start), "MTEXT"))
        ActEdt.WriteMessage(vbLf & "DS> Select Mtext Objects ...")
        Dim PSR As BE.PromptSelectionResult = ActEdt.GetSelection(New BE.SelectionFilter(SelTyp.ToArray))
        If PSR.Status = BE.PromptStatus.OK Then
            SetCommandHelp(ActEdt, "")
            Dim KWO As New BE.PromptKeywordOptions(vbCrLf & "DS> Option")
            KWO.Keywords.Add("Align")
            KWO.Keywords.Add("Scale")
            KWO.Keywords.Add("Rotate")
            KWO.Keywords.Default = RegGetValue("ToolPac", "AnnMtxMod", "PriOpt", "Scale")
            Dim KWO_Res As BE.PromptResult = ActEdt.GetKeywords(KWO)
            If KWO_Res.Status = BE.PromptStatus.OK Then
                RegPutValue("ToolPac", "AnnMtxMod", "PriOpt", KWO_Res.StringResult)
                Select Case KWO_Res.StringResult
                    Case "Align"
                        Dim KWO_Ali As New BE.PromptKeywordOptions(vbCrLf & "DS> Option")
                        KWO_Ali.Keywords.Add("TopLeft")
                        KWO_Ali.Keywords.Add("TopCenter")
                        KWO_Ali.Keywords.Add("TopRight")
                        KWO_Ali.Keywords.Add("MidLeft")
                        KWO_Ali.Keywords.Add("MidCenter")
                        KWO_Ali.Keywords.Add("MidRight")
                        KWO_Ali.Keywords.Add("BotLeft")
                        KWO_Ali.Keywords.Add("BotCenter")
                        KWO_Ali.Keywords.Add("BotRight")
                        KWO_Ali.Keywords.Default = RegGetValue("ToolPac", "AnnMtxMod", "AliOpt", "TopLeft")
                        Dim KWO_Ali_Res As BE.PromptResult = ActEdt.GetKeywords(KWO_Ali)
                        If KWO_Ali_Res.Status = BE.PromptStatus.OK Then
                            RegPutValue("ToolPac", "AnnMtxMod", "AliOpt", KWO_Ali_Res.StringResult)
                            Using DS_Tx As TD.Transaction = ActDbs.TransactionManager.StartTransaction
                                For Each MT_Id As TD.ObjectId In PSR.Value.GetObjectIds
                                    ' The third argument forces the object open even when its
                                    ' layer is locked, so objects on locked layers are changed as
                                    ' well.
                                    Dim MT_Mtx As TD.MText = MT_Id.GetObject(TD.OpenMode.ForWrite, False, True)
                                    ' Each short keyword maps to an AttachmentPoint member. For
                                    ' example, TopCenter maps to TopMid and BotCenter maps to
                                    ' BottomCenter.
                                    Select Case KWO_Ali_Res.StringResult
                                        Case "TopLeft"
                                            MT_Mtx.Attachment = TD.AttachmentPoint.TopLeft
                                        Case "TopCenter"
                                            MT_Mtx.Attachment = TD.AttachmentPoint.TopMid
                                        Case "TopRight"
                                            MT_Mtx.Attachment = TD.AttachmentPoint.TopRight
                                        Case "MidLeft"
                                            MT_Mtx.Attachment = TD.AttachmentPoint.MiddleLeft
                                        Case "MidCenter"
                                            MT_Mtx.Attachment = TD.AttachmentPoint.MiddleCenter
                                        Case "MidRight"
                                            MT_Mtx.Attachment = TD.AttachmentPoint.MiddleRight
                                        Case "BotLeft"
                                            MT_Mtx.Attachment = TD.AttachmentPoint.BottomLeft
                                        Case "BotCenter"
                                            MT_Mtx.Attachment = TD.AttachmentPoint.BottomCenter
                                        Case "BotRight"
                                            MT_Mtx.Attachment = TD.AttachmentPoint.BottomRight
                                    End Select
                                Next
                                DS_Tx.Commit()
                            End Using
                        End If
                    Case "Rotate"
                        Dim PDO As New BE.PromptDoubleOptions(vbCrLf & "DS> Rotation Angle")
                        ' Zero and negative angles are rejected, so only positive angles in
                        ' degrees are accepted. The default comes from the registry, or 90.
                        PDO.AllowZero = False
                        PDO.AllowNegative = False
                        PDO.AllowNone = True
                        PDO.DefaultValue = RegGetValue("ToolPac", "AnnMtxMod", "RotAng", 90.0)
                        Dim PDO_Res As BE.PromptDoubleResult = ActEdt.GetDouble(PDO)
                        If PDO_Res.Status = BE.PromptStatus.OK Then
                            RegPutValue("ToolPac", "AnnMtxMod", "RotAng", PDO_Res.Value)
                            Using DS_Tx As TD.Transaction = ActDbs.TransactionManager.StartTransaction
                                For Each MT_Id As TD.ObjectId In PSR.Value.GetObjectIds
                                    Dim MT_Mtx As TD.MText = MT_Id.GetObject(TD.OpenMode.ForWrite, False, True)
                                    Dim DS_Vct As New TG.Vector3d(0, 0, 1)
                                    ' Rotates about each MTEXT's own Location around the Z axis,
                                    ' after converting degrees to radians. With 90, each object
                                    ' turns a quarter turn in place.
                                    MT_Mtx.TransformBy(TG.Matrix3d.Rotation(ToRadians(PDO_Res.Value), DS_Vct, MT_Mtx.Location))
                                Next
                                DS_Tx.Commit()
                            End Using
                        End If
                    Case "Scale"
                        Dim PDO As New BE.PromptDoubleOptions(vbCrLf & "DS> Scale Factor")
                        PDO.AllowZero = False
                        PDO.AllowNegative = False
                        PDO.AllowNone = True
                        PDO.DefaultValue = RegGetValue("ToolPac", "AnnMtxMod", "SclFac", 1.0)
                        Dim PDO_Res As BE.PromptDoubleResult = ActEdt.GetDouble(PDO)
                        If PDO_Res.Status = BE.PromptStatus.OK Then
                            ' A factor of exactly 1 changes nothing, so it is reported and
                            ' skipped, and it is not saved as the new default.
                            If Not PDO_Res.Value.Equals(1.0) Then
                                RegPutValue("ToolPac", "AnnMtxMod", "SclFac", PDO_Res.Value)
                                Using DS_Tx As TD.Transaction = ActDbs.TransactionManager.StartTransaction
                                    For Each MT_Id As TD.ObjectId In PSR.Value.GetObjectIds
                                        Dim MT_Mtx As TD.MText = MT_Id.GetObject(TD.OpenMode.ForWrite, False, True)
                                        ' Scales about each object's own Location, so each MTEXT
                                        ' grows or shrinks around its anchor instead of a shared
                                        ' base point.
                                        MT_Mtx.TransformBy(TG.Matrix3d.Scaling(PDO_Res.Value, MT_Mtx.Location))
                                    Next
                                    DS_Tx.Commit()
                                End Using
                            Else
                                EchoString(ActEdt, "DS> Nothing To Do !!!", True)
                            End If
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the whole contents of one picked MTEXT with the clipboard text. The clipboard is
    ''' checked first, so no prompt appears when it holds no text.
    ''' </summary>
    Public Sub Update()
        SetCommandHelp(ActEdt, "")
        If Windows.Forms.Clipboard.ContainsText Then
            Dim PEO As New BE.PromptEntityOptions(vbLf & "DS> DS> Select MTEXT object to update:")
            PEO.SetRejectMessage(vbLf & "DS> Object must be Mtext.")
            PEO.AddAllowedClass(GetType(TD.MText), True)
            Dim SelTyp As New List(Of TD.TypedValue)
            SelTyp.Add(New TD.TypedValue(CInt(TD.DxfCode.Start), "MText"))
            Dim PEO_Res As BE.PromptEntityResult = ActEdt.GetEntity(PEO)
            If PEO_Res.Status = BE.PromptStatus.OK Then
                Using DS_Tx As TD.Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim TgtMxt As TD.MText = PEO_Res.ObjectId.GetObject(TD.OpenMode.ForWrite)
                    ' Assigns the clipboard string as Contents, which discards all previous text
                    ' and inline formatting.
                    TgtMxt.Contents = Windows.Forms.Clipboard.GetText
                    DS_Tx.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt, "DS> Clipboard does not appear to contain text!", True)
        End If
    End Sub

End Module
