' Provides AutoCAD commands that link MTEXT objects to external .txt/.rtf files and edit MTEXT in
' bulk. A link is stored as xdata under the ExtApp name: the app name at index 0 and the file path
' at index 1. ExtPlace and ExtLink create the link. ExtChange and ExtReplace change the stored
' path. ExtChange, ExtUpdSel and ExtUpdAll reload the text through ExtUpdSub, and ExtRemove drops
' the link. JoinLines, Modify and Update edit MText directly inside database transactions, and
' they remember the user's last choices in the registry under the "ToolPac" key.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Public Module MtxCmdUtils

    'App
    Private Const ExtApp As String = "DSTP_EXTMTXT"

    ''' <summary>
    ''' Re-points an existing link to a different file. The dialog opens on the currently linked
    ''' path. On OK, ExtUpdSub reloads the text from the new file and writes the new path into the
    ''' xdata. If the picked MText has no link xdata, nothing happens.
    ''' </summary>
    Public Sub ExtChange()

        SetCommandHelp(ActEdt, "")

        Dim objHnd As Long = 0
        If PmtGetObject("DS> Select MTEXT Object: ", objHnd, Nothing, "MTEXT", "") Then

            Dim mtxStr As DsMtextX = Nothing
            Call MtextGetX(objHnd, mtxStr)

            Dim xdType() As Short = Nothing
            Dim xdValu() As Object = Nothing
            If ObjXdataGetX(objHnd, ExtApp, xdType, xdValu) Then

                ' Index 1 holds the linked path because ExtLink and ExtPlace always write the app
                ' name first and the path second.
                Dim fil As String = xdValu(1)

                Using dlg As New OpenFileDialog
                    dlg.Filter = "All Supported Formats|*.rtf;*.txt|" & _
                                 "Rich Text Format (*.rtf)|*.rtf|" & _
                                 "Plain Text Format (*.txt)|*.txt"
                    dlg.Title = "Select Document"
                    ' Starts browsing in the folder of the stored path, with that file
                    ' preselected.
                    dlg.InitialDirectory = IO.Path.GetDirectoryName(fil)
                    dlg.FileName = fil
                    If dlg.ShowDialog = DialogResult.OK Then
                        ExtUpdSub(objHnd, dlg.FileName)
                    End If
                End Using

            End If

        End If

    End Sub

    ''' <summary>
    ''' Creates a link from an existing MText by exporting its current text to a new .txt file and
    ''' attaching xdata that points at that file. ExtUpdSub is then called with the file name, so
    ''' the text is read back from the file and the xdata is written again with the same path.
    ''' </summary>
    Public Sub ExtLink()

        SetCommandHelp(ActEdt, "")

        Dim objHnd As Long = 0
        If PmtGetObject("DS> Select MTEXT Object: ", objHnd, Nothing, "MTEXT", "") Then

            Dim mtxStr As DsMtextX = Nothing
            Call MtextGetX(objHnd, mtxStr)
            Dim txt As String = mtxStr.Text

            Using dlg As New SaveFileDialog
                dlg.Filter = "Text Files (*.txt)|*.txt"
                dlg.Title = "Select Text File"
                If dlg.ShowDialog = DialogResult.OK Then
                    ' UTF8Encoding(True) makes WriteAllText emit a UTF-8 byte order mark at the
                    ' start of the file.
                    File.WriteAllText(dlg.FileName, txt, New UTF8Encoding(True))
                    ' Group code 1001 carries the registered app name and 1000 a plain string. The
                    ' order matters because every reader takes the file path from index 1.
                    Dim xdType(1) As Short
                    Dim xdValu(1) As Object
                    xdType(0) = 1001 'Application name
                    xdValu(0) = ExtApp
                    xdType(1) = 1000 'link to document filename
                    xdValu(1) = dlg.FileName
                    Call ObjXdataAddX(objHnd, xdValu(0), xdType, xdValu)
                    Call ExtUpdSub(objHnd, dlg.FileName)
                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Places a new MText whose contents come from a chosen file, then links it. The first point is
    ''' the insertion point, and the second point sets both rotation and width. ORTHOMODE is forced
    ''' on for the second pick and restored afterwards.
    ''' </summary>
    Public Sub ExtPlace()

        SetCommandHelp(ActEdt, "")

        Dim pS1 As PointXYZ
        Dim pS2 As PointXYZ
        If PmtGetPoint("DS> External MTEXT insertion point:", Nothing, pS1, False, False) Then

            ' Saves the current ORTHOMODE so it can be put back at the end. Restoration happens
            ' whenever the first point was given, even if the second pick or the file dialog is
            ' cancelled.
            Dim ortho As Integer = CInt(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("ORTHOMODE"))
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("ORTHOMODE", 1)

            EchoString(ActEdt, "DS> Note: Turn ortho off [F8] to drag rotation.", True)
            If PmtGetPoint("DS> Second point for rotation & width:", pS1, pS2, True, False) Then

                Using dlg As New OpenFileDialog
                    dlg.Filter = "All Supported Formats|*.rtf;*.txt|" & _
                                 "Rich Text Format (*.rtf)|*.rtf|" & _
                                 "Plain Text Format (*.txt)|*.txt"
                    dlg.Title = "Open Document"
                    dlg.InitialDirectory = Prefix(ActEdt)
                    If dlg.ShowDialog = DialogResult.OK Then
                        ' Reads the file with Encoding.Default, the same encoding ExtUpdSub uses
                        ' on later reloads.
                        Dim txt As String = File.ReadAllText(dlg.FileName, System.Text.Encoding.Default)
                        Dim mtxStr As New DsMtextX
                        mtxStr.Text = txt
                        mtxStr.InsPnt = pS1
                        ' Rotation follows the direction from the first point to the second, and
                        ' width is their distance. For example, picking (0,0,0) then (10,0,0)
                        ' gives a 10-unit-wide MText running along +X.
                        mtxStr.Rotation = AngleMath(XYZ2P3D(pS1), XYZ2P3D(pS2))
                        mtxStr.Width = DistanceX(pS1, pS2, False)
                        ' Text height comes from the TEXTSIZE system variable, not from the file.
                        mtxStr.Height = CDbl(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("TEXTSIZE"))
                        ' The handle returned for the new MText is the target of the link xdata
                        ' below.
                        Dim objHnd As Long = MtextAddX("Current", mtxStr)
                        Dim xdType(1) As Short
                        Dim xdValu(1) As Object
                        xdType(0) = 1001 'Application name
                        xdValu(0) = ExtApp
                        xdType(1) = 1000 'link to document filename
                        xdValu(1) = dlg.FileName
                        Call ObjXdataAddX(objHnd, xdValu(0), xdType, xdValu)
                    End If
                End Using
            End If

            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("ORTHOMODE", ortho)
        End If

    End Sub

    ''' <summary>
    ''' Removes links from the selected MText while leaving their text as it is. Code 0 restricts
    ''' the selection to the MTEXT entity type and code 1001 to objects carrying ExtApp xdata, so
    ''' unlinked MText cannot be selected.
    ''' </summary>
    Public Sub ExtRemove()

        SetCommandHelp(ActEdt, "")

        'pickset
        Dim buildList(1) As Short
        Dim buildValu(1) As String
        buildList(0) = 0
        buildValu(0) = "MTEXT"
        buildList(1) = 1001
        buildValu(1) = ExtApp

        ' An empty list, for example after a cancelled selection, skips all work.
        Dim bss As List(Of Long) = PmtGetSelection("DS> Select Mtext Objects to Remove Links ...", buildList, buildValu)
        If bss.Count > 0 Then

            ProgressInit(ActEdt, "Updating: ", bss.Count)
            For Each objHnd As Long In bss
                Call ObjXdataRemoveX(objHnd, ExtApp)
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)

        End If

    End Sub

    ''' <summary>
    ''' Rewrites part of the stored file path on many linked MText at once, for example after a
    ''' folder move. For example, the path "D:\Proj\Old\a.txt" with find "Old" and replacement "New"
    ''' becomes "D:\Proj\New\a.txt". Only the xdata changes; the displayed text is not reloaded.
    ''' </summary>
    Public Sub ExtReplace()

        SetCommandHelp(ActEdt, "")

        'pickset
        Dim buildList(1) As Short
        Dim buildValu(1) As String
        buildList(0) = 0
        buildValu(0) = "MTEXT"
        buildList(1) = 1001
        buildValu(1) = ExtApp

        Dim bss As List(Of Long) = PmtGetSelection("DS> Select Mtext Objects to Evaluate ...", buildList, buildValu)
        If bss.Count > 0 Then

            Dim fndStr As String = ""
            Dim repStr As String = ""
            If PmtGetString("DS> Find String: ", Nothing, fndStr) Then
                If PmtGetString("DS> Replacement: ", Nothing, repStr) Then
                    ' Only the find string is checked with IsValid, so the replacement may be left
                    ' empty to delete the found part.
                    If IsValid(fndStr) Then

                        ProgressInit(ActEdt, "Updating: ", bss.Count)
                        For Each objHnd As Long In bss

                            Dim xdType() As Short = Nothing
                            Dim xdValu() As Object = Nothing
                            If ObjXdataGetX(objHnd, ExtApp, xdType, xdValu) Then
                                Dim fil As String = xdValu(1)
                                ' String.Replace is case-sensitive and replaces every occurrence,
                                ' so a find string that appears twice in the path changes both
                                ' places.
                                Dim txt As String = fil.Replace(fndStr, repStr)
                                xdValu(1) = txt
                                Call ObjXdataAddX(objHnd, xdValu(0), xdType, xdValu)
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
    ''' Reloads the text of every linked MText returned by GetSelectSetX without prompting the user.
    ''' The success result of each ExtUpdSub call is ignored here.
    ''' </summary>
    Public Sub ExtUpdAll()

        'pickset
        Dim buildList(1) As Short
        Dim buildValu(1) As String
        buildList(0) = 0
        buildValu(0) = "MTEXT"
        buildList(1) = 1001
        buildValu(1) = ExtApp

        Dim bss As List(Of Long) = GetSelectSetX(buildList, buildValu, "", Nothing)
        If bss.Count > 0 Then
            For Each objHnd As Long In bss
                Call ExtUpdSub(objHnd)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reloads the selected linked MText from their files. It echoes the handle of each object
    ''' whose reload failed, such as when the file is missing or its text does not pass IsValid.
    ''' </summary>
    Public Sub ExtUpdSel()

        SetCommandHelp(ActEdt, "")

        'pickset
        Dim buildList(1) As Short
        Dim buildValu(1) As String
        buildList(0) = 0
        buildValu(0) = "MTEXT"
        buildList(1) = 1001
        buildValu(1) = ExtApp

        Dim bss As List(Of Long) = PmtGetSelection("DS> Select MTEXT Objects to update ...", buildList, buildValu)
        If bss.Count > 0 Then

            ProgressInit(ActEdt, "Updating: ", bss.Count)
            For Each objHnd As Long In bss
                If Not ExtUpdSub(objHnd) Then
                    EchoString(ActEdt, "DS> Error [" & objHnd.ToString & "] Failed To Update.", True)
                End If
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)

        End If

    End Sub

    ''' <summary>
    ''' Reloads one linked MText from its file and returns True only on success. Success needs link
    ''' xdata on the object, an existing file, and file text that passes IsValid. When NewFil is
    ''' given, it overrides the stored path and is written into the xdata, but only after the reload
    ''' succeeded. Without NewFil, the stored path is used and the xdata is left untouched. On any
    ''' failure, the MText is not changed.
    ''' </summary>
    Private Function ExtUpdSub(ByVal ObjHnd As Long, Optional ByVal NewFil As String = "") As Boolean

        SetCommandHelp(ActEdt, "")

        Dim retVal As Boolean = False

        Dim mtxStr As New DsMtextX
        Call MtextGetX(ObjHnd, mtxStr)

        Dim xdType() As Short = Nothing
        Dim xdValu() As Object = Nothing
        If ObjXdataGetX(ObjHnd, ExtApp, xdType, xdValu) Then
            ' IIf evaluates both branches, so xdValu(1) is always read, which is fine because the
            ' xdata is known to exist here. For example, if NewFil is "", the stored path is used.
            Dim fil As String = IIf(IsValid(NewFil), NewFil, xdValu(1))
            If File.Exists(fil) Then
                Dim txt As String = File.ReadAllText(fil, System.Text.Encoding.Default)
                If IsValid(txt) Then
                    mtxStr.Text = txt
                    Call MtextUpdateX(ObjHnd, mtxStr, True)
                    ' The xdata is rewritten only when a new file was supplied, which keeps plain
                    ' reloads from touching the link.
                    If IsValid(NewFil) Then
                        xdValu(1) = fil
                        Call ObjXdataAddX(ObjHnd, xdValu(0), xdType, xdValu)
                    End If
                    retVal = True
                End If
            End If
        End If

        Return retVal

    End Function

    ''' <summary>
    ''' Merges Text and MText objects into one base MText. The user picks a separator and a base,
    ''' then keeps picking source objects. Each source's text is appended to the base with the
    ''' separator, and the source is erased. The loop ends when a pick is cancelled or fails.
    ''' </summary>
    Public Sub JoinLines()

        SetCommandHelp(ActEdt, "")

        'get global text separator
        Dim sepPrt As New PromptKeywordOptions(vbCrLf & "DS> Separate by:")
        sepPrt.Keywords.Add("1-Return")
        sepPrt.Keywords.Add("2-Returns")
        sepPrt.Keywords.Add("Nothing")
        sepPrt.Keywords.Add("Space")
        ' The last separator choice from the registry becomes the default, falling back to "Space"
        ' the first time.
        sepPrt.Keywords.Default = CStr(RegGetValue("ToolPac", "MtxJoiLin", "SepChr", "Space"))
        Dim sepRes As PromptResult = ActEdt.GetKeywords(sepPrt)
        If sepRes.Status = PromptStatus.OK Then

            'get destination mtext
            Dim basPrt As New PromptEntityOptions(vbLf & "DS> Pick Base Mtext Object:")
            basPrt.SetRejectMessage(vbLf & "DS> Object must be MTEXT.")
            basPrt.AddAllowedClass(GetType(MText), True)
            Dim MtextFilter As New List(Of TypedValue)
            MtextFilter.Add(New TypedValue(CInt(DxfCode.Start), "MText"))
            Dim basRes As PromptEntityResult = ActEdt.GetEntity(basPrt)
            If basRes.Status = PromptStatus.OK Then

                'save new separator for next time
                RegPutValue("ToolPac", "MtxJoiLin", "SepChr", sepRes.StringResult)

                'set separator characters
                Dim sepChr As String = ""
                ' "\P" is the MText paragraph-break code, and "Nothing" leaves sepChr empty so
                ' texts run together. For example, base "A", source "B" and "2-Returns" give
                ' "A\P\PB".
                Select Case sepRes.StringResult
                    Case "1-Return" : sepChr = "\P"
                    Case "2-Returns" : sepChr = "\P\P"
                    Case "Space" : sepChr = " "
                End Select

                'get first object
                Dim done As Boolean = False
                Do Until done
                    Dim sorPrt As New PromptEntityOptions(vbLf & "DS> Pick Text/Mtext Object to Add::")
                    Dim TextFilter As New List(Of TypedValue)
                    TextFilter.Add(New TypedValue(CInt(DxfCode.Start), "Text,MText"))
                    ' This prompt allows any entity class. Picking a non-text entity leaves srcStr
                    ' empty, so nothing is appended or erased.
                    Dim sorRes As PromptEntityResult = ActEdt.GetEntity(sorPrt) 'this one disappears
                    If sorRes.Status = PromptStatus.OK Then

                        'protect against self destruction !!!
                        If Not sorRes.ObjectId.Equals(basRes.ObjectId) Then

                            'copy text
                            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                                Dim srcStr As String = ""
                                ' Opened for write because the source is erased after a successful
                                ' copy.
                                Dim ent As Entity = sorRes.ObjectId.GetObject(OpenMode.ForWrite)
                                If TypeOf ent Is MText Then
                                    Dim mtx As MText = ent
                                    srcStr = mtx.Contents
                                ElseIf TypeOf ent Is DBText Then
                                    Dim txt As DBText = ent
                                    srcStr = txt.TextString
                                End If

                                ' Sources without text are neither appended nor erased.
                                If IsValid(srcStr) Then

                                    'append to base
                                    Dim dstMtx As MText = basRes.ObjectId.GetObject(OpenMode.ForWrite)
                                    dstMtx.Contents &= sepChr & srcStr

                                    ent.Erase()
                                End If

                                ' Each pick commits its own transaction, so joins already made
                                ' persist even if the loop is later cancelled.
                                tr.Commit()

                            End Using

                        Else
                            EchoString(ActEdt, "DS> Cannnot Use Base Mtext Object !!!", True)
                        End If

                    Else
                        done = True
                    End If

                Loop

            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies one of three edits to every selected MText: attachment point, rotation, or uniform
    ''' scale. The chosen option and its value are remembered in the registry and offered as
    ''' defaults next time.
    ''' </summary>
    Public Sub Modify()

        SetCommandHelp(ActEdt, "")

        'get selectionset
        Dim fltLst As New List(Of TypedValue)
        fltLst.Add(New TypedValue(CInt(DxfCode.Start), "MTEXT"))
        Dim selPrt As PromptSelectionResult
        ActEdt.WriteMessage(vbLf & "DS> Select Mtext Objects ...")
        Dim selFlt As New SelectionFilter(fltLst.ToArray)
        selPrt = ActEdt.GetSelection(selFlt)
        If selPrt.Status = PromptStatus.OK Then

            'get option
            SetCommandHelp(ActEdt, "")
            Dim optKey As New PromptKeywordOptions(vbCrLf & "DS> Option")
            optKey.Keywords.Add("Align")
            optKey.Keywords.Add("Scale")
            optKey.Keywords.Add("Rotate")
            ' The option used last time becomes the default, falling back to "Scale".
            optKey.Keywords.Default = CType(RegGetValue("ToolPac", "AnnMtxMod", "PriOpt", "Scale"), String)
            Dim ovwRes As PromptResult = ActEdt.GetKeywords(optKey)

            If ovwRes.Status = PromptStatus.OK Then
                RegPutValue("ToolPac", "AnnMtxMod", "PriOpt", ovwRes.StringResult)

                Select Case ovwRes.StringResult
                    Case "Align"

                        'get attachemnt
                        Dim ctrKey As New PromptKeywordOptions(vbCrLf & "DS> Option")
                        ctrKey.Keywords.Add("TopLeft")
                        ctrKey.Keywords.Add("TopCenter")
                        ctrKey.Keywords.Add("TopRight")
                        ctrKey.Keywords.Add("MidLeft")
                        ctrKey.Keywords.Add("MidCenter")
                        ctrKey.Keywords.Add("MidRight")
                        ctrKey.Keywords.Add("BotLeft")
                        ctrKey.Keywords.Add("BotCenter")
                        ctrKey.Keywords.Add("BotRight")
                        ctrKey.Keywords.Default = CType(RegGetValue("ToolPac", "AnnMtxMod", "AliOpt", "TopLeft"), String)
                        Dim ctrRes As PromptResult = ActEdt.GetKeywords(ctrKey)

                        If ctrRes.Status = PromptStatus.OK Then

                            'save new position for next time
                            RegPutValue("ToolPac", "AnnMtxMod", "AliOpt", ctrRes.StringResult)

                            'do it ...
                            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

                                ' All selected objects are changed inside a single transaction, so
                                ' they are committed together.
                                For Each objHnd As ObjectId In selPrt.Value.GetObjectIds

                                    ' The third argument forces objects on locked layers to open,
                                    ' so MText on locked layers is changed too. Erased objects are
                                    ' not opened.
                                    Dim mtx As MText = objHnd.GetObject(OpenMode.ForWrite, False, True)
                                    ' Maps each keyword onto its AttachmentPoint value. For
                                    ' example, "TopCenter" maps to TopMid and "MidCenter" to
                                    ' MiddleCenter.
                                    Select Case ctrRes.StringResult
                                        Case "TopLeft" : mtx.Attachment = AttachmentPoint.TopLeft
                                        Case "TopCenter" : mtx.Attachment = AttachmentPoint.TopMid
                                        Case "TopRight" : mtx.Attachment = AttachmentPoint.TopRight
                                        Case "MidLeft" : mtx.Attachment = AttachmentPoint.MiddleLeft
                                        Case "MidCenter" : mtx.Attachment = AttachmentPoint.MiddleCenter
                                        Case "MidRight" : mtx.Attachment = AttachmentPoint.MiddleRight
                                        Case "BotLeft" : mtx.Attachment = AttachmentPoint.BottomLeft
                                        Case "BotCenter" : mtx.Attachment = AttachmentPoint.BottomCenter
                                        Case "BotRight" : mtx.Attachment = AttachmentPoint.BottomRight
                                    End Select

                                Next

                                'close transaction
                                tr.Commit()

                            End Using


                        End If

                    Case "Rotate"

                        'get angle
                        Dim angPrt As New PromptDoubleOptions(vbCrLf & "DS> Rotation Angle")
                        ' Only positive angles are accepted. Pressing Enter takes the remembered
                        ' default, which is 90 when nothing was saved.
                        angPrt.AllowZero = False
                        angPrt.AllowNegative = False
                        angPrt.AllowNone = True
                        angPrt.UseDefaultValue = True
                        angPrt.DefaultValue = CDbl(RegGetValue("ToolPac", "AnnMtxMod", "RotAng", 90.0))
                        Dim angDbl As PromptDoubleResult = ActEdt.GetDouble(angPrt)

                        If angDbl.Status = PromptStatus.OK Then

                            'save new angle for next time
                            RegPutValue("ToolPac", "AnnMtxMod", "RotAng", angDbl.Value)

                            'do it ...
                            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

                                For Each objHnd As ObjectId In selPrt.Value.GetObjectIds

                                    Dim mtx As MText = objHnd.GetObject(OpenMode.ForWrite, False, True)
                                    ' The entered value goes through ToRadians before the rotation
                                    ' matrix is built. Each MText turns about the Z axis through
                                    ' its own Location, not about a shared center.
                                    mtx.TransformBy(Matrix3d.Rotation(ToRadians(angDbl.Value), New Vector3d(0, 0, 1), mtx.Location))

                                Next

                                'close transaction
                                tr.Commit()

                            End Using

                        End If

                    Case "Scale"

                        'get scale factor
                        Dim sclPrt As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor")
                        sclPrt.AllowZero = False
                        sclPrt.AllowNegative = False
                        sclPrt.AllowNone = True
                        sclPrt.UseDefaultValue = True
                        ' Enter accepts the remembered factor, which is 1.0 when nothing was
                        ' saved; zero and negative factors are refused.
                        sclPrt.DefaultValue = CDbl(RegGetValue("ToolPac", "AnnMtxMod", "SclFac", 1.0))
                        Dim sclDbl As PromptDoubleResult = ActEdt.GetDouble(sclPrt)
                        If sclDbl.Status = PromptStatus.OK Then
                            ' A factor of exactly 1.0 would change nothing, so it is reported and
                            ' not saved to the registry.
                            If Not sclDbl.Value.Equals(1.0) Then

                                'save new factor for next time
                                RegPutValue("ToolPac", "AnnMtxMod", "SclFac", sclDbl.Value)

                                'do it ...
                                Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                                    For Each objHnd As ObjectId In selPrt.Value.GetObjectIds
                                        Dim mtx As MText = objHnd.GetObject(OpenMode.ForWrite, False, True)
                                        ' Scaling is centred on each MText's own Location. For
                                        ' example, a factor of 2 doubles the object's size while
                                        ' its location stays fixed.
                                        mtx.TransformBy(Matrix3d.Scaling(sclDbl.Value, mtx.Location))
                                    Next

                                    'close transaction
                                    tr.Commit()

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
    ''' Replaces the contents of one picked MText with the clipboard text. The clipboard is checked
    ''' before prompting, so nothing is asked when it holds no text.
    ''' </summary>
    Public Sub Update()

        SetCommandHelp(ActEdt, "")
        If Clipboard.ContainsText Then

            'get object to update
            Dim basPrt As New PromptEntityOptions(vbLf & "DS> DS> Select MTEXT object to update:")
            basPrt.SetRejectMessage(vbLf & "DS> Object must be MTEXT.")
            basPrt.AddAllowedClass(GetType(MText), True)
            Dim MtextFilter As New List(Of TypedValue)
            MtextFilter.Add(New TypedValue(CInt(DxfCode.Start), "MText"))
            Dim basRes As PromptEntityResult = ActEdt.GetEntity(basPrt)

            If basRes.Status = PromptStatus.OK Then

                'update contents
                Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim mtx As MText = basRes.ObjectId.GetObject(OpenMode.ForWrite)
                    ' The clipboard text is assigned verbatim as Contents, so any MText format
                    ' codes it contains, such as "\P", are interpreted rather than shown
                    ' literally.
                    mtx.Contents = Clipboard.GetText
                    tr.Commit()
                End Using

            End If

        Else
            EchoString(ActEdt, "DS> Clipboard does not appear to contain text!", True)
        End If

    End Sub

End Module
