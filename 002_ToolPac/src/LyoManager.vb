' Lets the user manage the paper-space layouts of the active drawing from a grid. ListFill reads
' the layout dictionary into PrcGrd, one row per layout other than Model. Column 0 holds the
' checkbox, which mirrors TabSelected. Column 1 holds the tab order as zero-padded text, column 2
' the name and column 3 an optional thumbnail. Button handlers walk the checked rows and act
' through LayoutManager.Current or on Layout objects, inside a document lock and usually a
' transaction. They then call ListFill, SetButtons and Regen to resync. Most batch handlers hold
' IsInit True while they work, so the layout events hooked in MainForm_Load do not rebuild the
' grid under the loop.
Imports _IcadApplication = IntelliCAD.ApplicationServices.Core.Application
Imports _IcadDatabase = Teigha.DatabaseServices.Database

Imports _IcadDocument = IntelliCAD.ApplicationServices.Document
Imports _IcadDocumentCollectionEventArgs = IntelliCAD.ApplicationServices.DocumentCollectionEventArgs

Imports _IcadEditor = Teigha.EditorInput.Editor

Imports _IcadEntity = Teigha.DatabaseServices.Entity

Imports _IcadException = Teigha.Runtime.Exception

Imports _IcadObjectId = Teigha.DatabaseServices.ObjectId

Imports _IcadViewport = Teigha.DatabaseServices.Viewport

Imports LayoutManager = Teigha.DatabaseServices.LayoutManager

Public Class LyoManager
    ''' <summary>
    ''' Number of checked rows. CellMouseUp and ListFill recount it, and the select and clear
    ''' buttons set it directly. SetButtons reads it: 0 disables the action buttons and 1 also
    ''' enables single rename. EdtDel compares it with RowCount to refuse deleting every layout.
    ''' </summary>
    Private SelCnt As Integer = 0
    ''' <summary>
    ''' Name of the layout being processed. CellBeginEdit stores the pre-edit name here so
    ''' CellEndEdit can rename from it and restore it. The batch loops overwrite it with each row's
    ''' name as they go.
    ''' </summary>
    Private OldNam As String = ""
    ''' <summary>
    ''' Suppression flag. While it is True, LyoChanged and ShoPre_Click do nothing. It starts True
    ''' so nothing refreshes before MainForm_Load has wired events and filled the grid.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Layout last opened by UpdFld, LyoGrdOrder or VptProcess. It is only meaningful inside the
    ''' transaction that opened it.
    ''' </summary>
    Private LyoObj As Teigha.DatabaseServices.Layout = Nothing
    ''' <summary>
    ''' FingerprintGuid values of databases whose document already has CommandEnded attached.
    ''' DocCreated and DocDestroyed check it so the handler is added or removed once per drawing.
    ''' </summary>
    Private KeyLst As New List(Of String)
    ''' <summary>
    ''' Registry subkey under "ToolPac" for the preview settings, and the help topic passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = "LyoMgrDia"
    ''' <summary>
    ''' Copies the first checked layout, in grid order, as many times as the user enters. A failed
    ''' copy is echoed to the command line and the loop goes on to the next name.
    ''' </summary>
    Private Sub CreCpy_Click(sender As System.Object, e As System.EventArgs) Handles CreCpy.Click
        ' SupExtStrings.IsValid decides whether the answer is used at all. ToInteger then gives
        ' the loop count, with "1" offered as the default.
        Dim LyoCnt As String = GenInputMod.InputWindow("Enter the number of layout copies to create:", Text, "1")
        If SupExtStrings.IsValid(LyoCnt) Then
            'we copy the layout [selected] LyoCnt times
            Dim LyoNam As String = LyoGrdSelected()(0)
            For LcpIdx As Integer = 1 To SupExtStrings.ToInteger(LyoCnt)
                ' Suffixes start at 2 so the source keeps the plain name: copying "Plan" 3 times
                ' gives "Plan (2)", "Plan (3)" and "Plan (4)".
                Dim NewNam As String = LyoNam & " (" & (LcpIdx + 1).ToString & ")"
                Try
                    ' The lock is taken per copy, so copies made before a failure stay in the
                    ' drawing.
                    Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
                        LayoutManager.Current.CopyLayout(LyoNam, NewNam)
                    End Using
                Catch ex As System.Exception
                    EchoString(ActEdt, "DS> Unable to create layout " & NewNam, True)
                End Try
            Next
            ' Regen redraws the tabs, and ListFill then adds rows for the new layouts.
            ActEdt.Regen()
            ListFill()
        End If
    End Sub
    ''' <summary>
    ''' Creates MakCnt new layouts named from a base name and a starting number entered in
    ''' LyoMgrNew. Nothing happens unless the dialog returns OK.
    ''' </summary>
    Private Sub CreNew_Click(sender As System.Object, e As System.EventArgs) Handles CreNew.Click
        Using XFrm As New LyoMgrNew
            If IntelliCAD.ApplicationServices.Application.ShowModalDialog(XFrm) = DialogResult.OK Then
                Using ActDoc.LockDocument
                    Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                        If IsValid(XFrm.BasNam.Text) Then
                            ' The loop bounds are inclusive. BegNum 1 and MakCnt 3 give LayNum 1
                            ' to 3, so the names run from "Sheet (2)" to "Sheet (4)".
                            Dim LngEnd As Integer = ToInteger(XFrm.BegNum.Text) + ToInteger(XFrm.MakCnt.Text) - 1
                            For LayNum As Integer = ToInteger(XFrm.BegNum.Text) To LngEnd
                                Dim LayNam As String = XFrm.BasNam.Text & " (" & (LayNum + 1).ToString & ")"
                                ' LayoutList is queried again for each name, so a name that
                                ' already exists is skipped rather than created a second time.
                                If Not LayoutList(ActEdt).Contains(LayNam) Then
                                    Using XLay As LayoutManager = LayoutManager.Current
                                        XLay.CreateLayout(LayNam)
                                    End Using
                                End If
                            Next
                        End If
                        ' The commit runs even when the base name was invalid and the loop never
                        ' ran.
                        XTrn.Commit()
                    End Using
                End Using
                ActEdt.Regen()
                ListFill()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Builds a report of the checked layouts. An off-screen DataGridView holds one row per layout
    ''' with its tab order, name, media, plot device, units, origin, rotation and plot type.
    ''' GridToHtml turns the grid into HTML, which is shown in GenReport. Layouts are only opened
    ''' ForRead.
    ''' </summary>
    Private Sub DetRep_Click(sender As System.Object, e As System.EventArgs) Handles DetRep.Click
        Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
            Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                ' PreScl scales the thumbnails. For example, 0.5 turns a 200x150 thumbnail into
                ' 100x75.
                Dim PreFct As Double = ToDouble(PreScl.Text)
                Dim XLay As LayoutManager = LayoutManager.Current
                Using RepGrd As New System.Windows.Forms.DataGridView
                    RepGrd.RowHeadersVisible = False
                    RepGrd.AllowUserToAddRows = False
                    ' The image column is added only when previews are on. The "LyoPre" cell is
                    ' written under the same test, so the two stay in step.
                    If ShoPre.Checked Then
                        RepGrd.Columns.Add(New System.Windows.Forms.DataGridViewImageColumn)
                        RepGrd.Columns(0).Name = "LyoPre"
                        RepGrd.Columns(0).HeaderText = "Preview"
                    End If
                    RepGrd.Columns.Add("LyoTab", "Tab")
                    RepGrd.Columns.Add("LyoNam", "Layout")
                    RepGrd.Columns.Add("LyoMed", "Media")
                    RepGrd.Columns.Add("LyoCfg", "Config")
                    RepGrd.Columns.Add("LyoUni", "Units")
                    RepGrd.Columns.Add("LyoOrg", "Origin")
                    RepGrd.Columns.Add("LyoRot", "Rotation")
                    RepGrd.Columns.Add("LyoTyp", "Type")
                    ' Held True for the loop so any layout event raised while reading does not
                    ' rebuild PrcGrd.
                    IsInit = True
                    For RowNum As Integer = 0 To PrcGrd.RowCount - 1
                        If PrcGrd(0, RowNum).Value = True Then
                            OldNam = PrcGrd(2, RowNum).Value
                            Dim XLoi As _IcadObjectId = XLay.GetLayoutId(OldNam)
                            Dim XLyt As Teigha.DatabaseServices.Layout = XTrn.GetObject(XLoi, Teigha.DatabaseServices.OpenMode.ForRead)
                            Dim RowIdx As Integer = RepGrd.Rows.Add
                            Dim RepRow As DataGridViewRow = RepGrd.Rows(RowIdx)
                            If ShoPre.Checked Then
                                Dim LybMap As System.Drawing.Bitmap = Nothing
                                ' A thumbnail that cannot be read or scaled is swallowed. The row
                                ' is still added with whatever LybMap held at that point, possibly
                                ' Nothing.
                                Try
                                    LybMap = XLyt.Thumbnail
                                    If Not PreFct.Equals(1.0) Then
                                        ' CInt rounds the scaled size. A factor near zero can
                                        ' round a side down to 0.
                                        Dim SclBmp As New Bitmap(CInt(LybMap.Width * PreFct), CInt(LybMap.Height * PreFct))
                                        Using XGph As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(SclBmp)
                                            XGph.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
                                            XGph.DrawImage(LybMap, New Rectangle(0, 0, SclBmp.Width, SclBmp.Height), 0, 0, LybMap.Width, LybMap.Height, GraphicsUnit.Pixel)
                                        End Using
                                        ' The clone is stored in the row, so the report does not
                                        ' hold the bitmap drawn on by the disposed Graphics.
                                        LybMap = CType(SclBmp.Clone, System.Drawing.Bitmap)
                                    End If
                                Catch ex As System.Exception
                                End Try
                                RepRow.Cells("LyoPre").Value = LybMap
                            End If
                            RepRow.Cells("LyoTab").Value = XLyt.TabOrder.ToString
                            RepRow.Cells("LyoNam").Value = XLyt.LayoutName
                            RepRow.Cells("LyoMed").Value = XLyt.CanonicalMediaName
                            RepRow.Cells("LyoCfg").Value = XLyt.PlotConfigurationName
                            RepRow.Cells("LyoUni").Value = XLyt.PlotPaperUnits
                            RepRow.Cells("LyoOrg").Value = XLyt.PlotOrigin
                            RepRow.Cells("LyoRot").Value = XLyt.PlotRotation
                            RepRow.Cells("LyoTyp").Value = XLyt.PlotType
                        End If
                    Next
                    IsInit = False
                    ' WebHeader takes the grid's default font name and size, so the HTML matches
                    ' the grid's look.
                    Dim RepTxt As String = WebHeader("Layout Report " & Now.ToString, RepGrd.DefaultCellStyle.Font.Name, CInt(RepGrd.DefaultCellStyle.Font.Size))
                    RepTxt &= "<b>" & FullName(ActEdt) & "</b><br>"
                    RepTxt &= Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "<br>"
                    RepTxt &= "<br>"
                    ' The grid is converted after every row is filled. Its column order is the
                    ' report's column order.
                    RepTxt &= SupExtDataGrid.GridToHtml(RepGrd, "", 0, Nothing)
                    RepTxt &= WebFooter()
                    Using ShoGen As New GenReport
                        ShoGen.SetContents(RepTxt)
                        ShoGen.ShowDialog()
                    End Using
                    ' Lets pending window messages run after the modal report closes, before the
                    ' grid is disposed.
                    SupGenSystem.DoEvents()
                End Using
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' The four case buttons share EdtCasProcess. The letter picks the conversion: U upper, L
    ''' lower, S sentence, T title.
    ''' </summary>
    Private Sub EdtCau_Click(sender As System.Object, e As System.EventArgs) Handles EdtCau.Click
        EdtCasProcess("U")
    End Sub
    Private Sub EdtCal_Click(sender As System.Object, e As System.EventArgs) Handles EdtCal.Click
        EdtCasProcess("L")
    End Sub
    Private Sub EdtCas_Click(sender As System.Object, e As System.EventArgs) Handles EdtCas.Click
        EdtCasProcess("S")
    End Sub
    Private Sub EdtCat_Click(sender As System.Object, e As System.EventArgs) Handles EdtCat.Click
        EdtCasProcess("T")
    End Sub
    ''' <summary>
    ''' Deletes every checked layout. It refuses when SelCnt is not below RowCount: with 4 rows all
    ''' checked, SelCnt 4 is not below 4, so the message appears and nothing is deleted.
    ''' </summary>
    Private Sub EdtDel_Click(sender As System.Object, e As System.EventArgs) Handles EdtDel.Click
        If SelCnt < PrcGrd.RowCount Then
            ' Records whether any deletion ran, so the grid is refilled and the drawing
            ' regenerated only when something changed.
            Dim CldSav As Boolean = False
            ' Each DeleteLayout raises a layout event. IsInit keeps those from refilling the grid
            ' while the loop still reads rows from it.
            IsInit = True
            For RowNum As Integer = 0 To PrcGrd.RowCount - 1
                If PrcGrd(0, RowNum).Value = True Then
                    OldNam = PrcGrd(2, RowNum).Value
                    Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
                        LayoutManager.Current.DeleteLayout(OldNam)
                        CldSav = True
                    End Using
                End If
            Next
            IsInit = False
            If CldSav Then
                ListFill()
                ActEdt.Regen()
            End If
        Else
            MsgBox("You cannot delete all layouts, remove one from the list", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    ''' <summary>
    ''' Adds the prefix and suffix from LyoMgrPreSuf around each checked name. Targets are compared
    ''' with the current layout names ignoring case. A clash is skipped, and one warning follows the
    ''' batch.
    ''' </summary>
    Private Sub EdtPre_Click(sender As System.Object, e As System.EventArgs) Handles EdtPre.Click
        Using XFrm As New LyoMgrPreSuf
            If IntelliCAD.ApplicationServices.Application.ShowModalDialog(XFrm) = DialogResult.OK Then
                Dim RenErr As Boolean = False
                Using ActDoc.LockDocument
                    Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                        IsInit = True
                        For RowNum As Integer = 0 To PrcGrd.RowCount - 1
                            If PrcGrd(0, RowNum).Value = True Then
                                Dim XLNam As String = PrcGrd(2, RowNum).Value
                                Dim NewNam As String = XFrm.PreStr.Text & XLNam & XFrm.SufStr.Text
                                Dim XRen As Boolean = False
                                ' LayoutList is read again for each row, so names produced by
                                ' earlier renames in the same pass also count as clashes.
                                For Each LNam As String In LayoutList(ActEdt)
                                    If LNam.ToUpper = NewNam.ToUpper Then
                                        XRen = True
                                        RenErr = True
                                        Exit For
                                    End If
                                Next
                                If Not XRen Then
                                    Using XLay As LayoutManager = LayoutManager.Current
                                        XLay.RenameLayout(XLNam, NewNam)
                                    End Using
                                End If
                            End If
                        Next
                        IsInit = False
                        XTrn.Commit()
                    End Using
                End Using
                ' ListFill recounts SelCnt from each layout's TabSelected, so the buttons follow
                ' the refreshed tab selection.
                SelCnt = 0
                ListFill()
                SetButtons()
                ActEdt.Regen()
                If RenErr Then
                    MsgBox("One or more Layouts were not" & vbCrLf &
                           "renamed because the proposed" & vbCrLf &
                           "name already existed.",
                           MsgBoxStyle.Exclamation)
                End If
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Renames one layout through an input box. If several rows were checked it uses the last
    ''' checked row, but SetButtons enables this button only when SelCnt is 1.
    ''' </summary>
    Private Sub EdtRen_Click(sender As System.Object, e As System.EventArgs) Handles EdtRen.Click
        'must sync the current record
        Dim GetRow As Integer = -1
        For RowNum As Integer = 0 To PrcGrd.RowCount - 1
            If PrcGrd(0, RowNum).Value = True Then GetRow = RowNum
        Next
        If GetRow > -1 Then
            OldNam = PrcGrd(2, GetRow).Value
            Dim NewNam As String = GenInputMod.InputWindow("Enter the new name for this layout:", Text, OldNam)
            ' The row is unchecked before the rename. The grid itself is not refilled here, so any
            ' refresh comes from LyoRenamed once IsInit is False.
            PrcGrd(0, GetRow).Value = False
            RenProcess(OldNam, NewNam)
            ActEdt.Regen()
        End If
    End Sub
    ''' <summary>
    ''' Runs a find and replace over each checked name with VB Replace, which matches case by
    ''' default. For example, "Plan A" with find "A" and replace "B" becomes "Plan B". A target that
    ''' matches an existing name, ignoring case, is skipped and reported once.
    ''' </summary>
    Private Sub EdtRep_Click(sender As System.Object, e As System.EventArgs) Handles EdtRep.Click
        Using XFrm As New LyoMgrFndRep
            If IntelliCAD.ApplicationServices.Application.ShowModalDialog(XFrm) = DialogResult.OK Then
                Dim RenErr As Boolean = False
                Using ActDoc.LockDocument
                    Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                        IsInit = True
                        For RowNum As Integer = 0 To PrcGrd.RowCount - 1
                            If PrcGrd(0, RowNum).Value = True Then
                                Dim XLNam As String = PrcGrd(2, RowNum).Value
                                ' A name without the search text comes back unchanged. It then
                                ' matches itself in LayoutList, is left alone and sets RenErr.
                                Dim NewNam As String = Replace(XLNam, XFrm.FndStr.Text, XFrm.RepStr.Text)
                                Dim XRen As Boolean = False
                                For Each LNam As String In LayoutList(ActEdt)
                                    If LNam.ToUpper = NewNam.ToUpper Then
                                        XRen = True
                                        RenErr = True
                                        Exit For
                                    End If
                                Next
                                If Not XRen Then
                                    Using XLay As LayoutManager = LayoutManager.Current
                                        XLay.RenameLayout(XLNam, NewNam)
                                    End Using
                                End If
                            End If
                        Next
                        IsInit = False
                        XTrn.Commit()
                    End Using
                End Using
                SelCnt = 0
                ListFill()
                SetButtons()
                ActEdt.Regen()
                If RenErr Then
                    MsgBox("One or more Layouts were not" & vbCrLf &
                           "renamed because the proposed" & vbCrLf &
                           "name already existed.",
                           MsgBoxStyle.Exclamation)
                End If
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Gives the checked layouts sequential names: prefix, base name, zero-padded number, suffix.
    ''' Numbers start at BegVal and step by IncVal in grid order.
    ''' </summary>
    Private Sub EdtSeq_Click(sender As System.Object, e As System.EventArgs) Handles EdtSeq.Click
        Using XFrm As New LyoMgrRenSeq
            If IntelliCAD.ApplicationServices.Application.ShowModalDialog(XFrm) = DialogResult.OK Then
                Dim RenErr As Boolean = False
                Dim BegVal As Integer = ToInteger(XFrm.BegVal.Text)
                Dim IncVal As Integer = ToInteger(XFrm.IncVal.Text)
                ' RgtSet's index sets the digit count. Index 2 gives "000", so BegVal 5 formats as
                ' "005", and prefix "A-" with base "Sht" yields "A-Sht005".
                Dim FmtStr As String = StrDup(XFrm.RgtSet.SelectedIndex + 1, "0")
                Using ActDoc.LockDocument
                    Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                        IsInit = True
                        For RowNum As Integer = 0 To PrcGrd.RowCount - 1
                            If PrcGrd(0, RowNum).Value = True Then
                                Dim OldRen As Boolean = False
                                Dim XLNam As String = PrcGrd(2, RowNum).Value
                                Dim NewNam As String = XFrm.PreStr.Text & XFrm.BasNam.Text & Format(BegVal, FmtStr) & XFrm.SufStr.Text
                                For Each LNam As String In LayoutList(ActEdt)
                                    If LNam.ToUpper = NewNam.ToUpper Then
                                        OldRen = True
                                        RenErr = True
                                        Exit For
                                    End If
                                Next
                                If Not OldRen Then
                                    Using XLay As LayoutManager = LayoutManager.Current
                                        XLay.RenameLayout(XLNam, NewNam)
                                    End Using
                                End If
                                ' The number advances even for a skipped row, so each row's number
                                ' keeps its position in the sequence.
                                BegVal += IncVal
                            End If
                        Next
                        IsInit = False
                        XTrn.Commit()
                    End Using
                End Using
                SelCnt = 0
                ListFill()
                SetButtons()
                ActEdt.Regen()
                If RenErr Then
                    MsgBox("One or more Layouts were not" & vbCrLf &
                           "renamed because the proposed" & vbCrLf &
                           "name already existed.",
                           MsgBoxStyle.Exclamation)
                End If
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Writes the checkboxes into each layout's TabSelected first, then reloads. The reload reads
    ''' that selection back, so the grid and the tabs agree afterwards.
    ''' </summary>
    Private Sub GrdRef_Click(sender As System.Object, e As System.EventArgs) Handles GrdRef.Click
        SelCnt = 0
        SetTabControl()
        ListFill()
        SetButtons()
    End Sub
    ''' <summary>
    ''' Clears only the grid checkboxes. Layout TabSelected is unchanged until SetTabControl writes
    ''' it, and a refill brings the old selection back.
    ''' </summary>
    Private Sub LstClr_Click(sender As System.Object, e As System.EventArgs) Handles LstClr.Click
        For RowNum As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd(0, RowNum).Value = False
        Next
        SelCnt = 0
        SetButtons()
    End Sub
    ''' <summary>
    ''' Checks every row in the grid and sets SelCnt to the row count. The layouts' own selection is
    ''' not changed here.
    ''' </summary>
    Private Sub LstSel_Click(sender As System.Object, e As System.EventArgs) Handles LstSel.Click
        For RowNum As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd(0, RowNum).Value = True
        Next
        SelCnt = PrcGrd.RowCount
        SetButtons()
    End Sub
    ''' <summary>
    ''' Saves the preview settings and removes each handler that MainForm_Load added, using the same
    ''' event and method pairs so no handler is left pointing at a disposed form.
    ''' </summary>
    Private Sub MainForm_Disposed(sender As System.Object, e As System.EventArgs) Handles Me.Disposed
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoPre", ShoPre.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PreScl", PreScl.Text)
        RemoveHandler _IcadApplication.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        RemoveHandler _IcadApplication.DocumentManager.DocumentCreated, AddressOf DocCreated
        RemoveHandler _IcadApplication.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        With Teigha.DatabaseServices.LayoutManager.Current
            RemoveHandler .LayoutCreated, AddressOf LyoChanged
            RemoveHandler .LayoutRenamed, AddressOf LyoRenamed
            RemoveHandler .LayoutRemoved, AddressOf LyoChanged
            RemoveHandler .LayoutSwitched, AddressOf LyoChanged
            RemoveHandler .LayoutsReordered, AddressOf LyoChanged
        End With
    End Sub
    ''' <summary>
    ''' Restores the preview settings, hooks document and layout events, then fills the grid through
    ''' DocActivated. IsInit is still True from its initialiser while the events are being wired.
    ''' </summary>
    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ShoPre.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoPre", False)
        PreScl.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PreScl", "1.0")
        AddHandler _IcadApplication.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler _IcadApplication.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler _IcadApplication.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        With Teigha.DatabaseServices.LayoutManager.Current
            AddHandler .LayoutCreated, AddressOf LyoChanged
            AddHandler .LayoutRenamed, AddressOf LyoRenamed
            AddHandler .LayoutRemoved, AddressOf LyoChanged
            AddHandler .LayoutSwitched, AddressOf LyoChanged
            AddHandler .LayoutsReordered, AddressOf LyoChanged
        End With
        ' Called with Nothing arguments, since DocActivated does not use them.
        DocActivated(Nothing, Nothing)

        ' ListFill already leaves IsInit False. This line keeps that state explicit at the end of
        ' the load.
        IsInit = False
    End Sub

    Private Sub MnuRef_Click(sender As System.Object, e As System.EventArgs) Handles MnuRef.Click
        GrdRef_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Each ordering button rearranges PrcGrd rows with a SupExtDataGrid helper. LyoGrdOrder then
    ''' writes the new row positions into the layouts' TabOrder.
    ''' </summary>
    Private Sub OrdBot_Click(sender As System.Object, e As System.EventArgs) Handles OrdBot.Click
        SupExtDataGrid.MoveRowsToBottom(PrcGrd)
        LyoGrdOrder()
    End Sub
    Private Sub OrdMdn_Click(sender As System.Object, e As System.EventArgs) Handles OrdMdn.Click
        SupExtDataGrid.MoveRowsDown(PrcGrd)
        LyoGrdOrder()
    End Sub
    Private Sub OrdMup_Click(sender As System.Object, e As System.EventArgs) Handles OrdMup.Click
        SupExtDataGrid.MoveRowsUp(PrcGrd)
        LyoGrdOrder()
    End Sub
    Private Sub OrdTop_Click(sender As System.Object, e As System.EventArgs) Handles OrdTop.Click
        SupExtDataGrid.MoveRowsToTop(PrcGrd)
        LyoGrdOrder()
    End Sub
    Private Sub OrdRev_Click(sender As System.Object, e As System.EventArgs) Handles OrdRev.Click
        SupExtDataGrid.Reverse(PrcGrd)
        LyoGrdOrder()
    End Sub
    Private Sub OrdSrt_Click(sender As System.Object, e As System.EventArgs) Handles OrdSrt.Click
        ' Sorts by the name column as text, so "Sheet 10" lands before "Sheet 2". That order then
        ' becomes the tab order.
        PrcGrd.Sort(PrcGrd.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
        LyoGrdOrder()
    End Sub

    ''' <summary>
    ''' Sets PSLTSCALE to 0 or 1 while each checked layout is current.
    ''' </summary>
    Private Sub PlsOff_Click(sender As System.Object, e As System.EventArgs) Handles PlsOff.Click
        PlsProcess(0)
    End Sub
    Private Sub PlsOnn_Click(sender As System.Object, e As System.EventArgs) Handles PlsOnn.Click
        PlsProcess(1)
    End Sub
    Private Sub PrcGrd_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles PrcGrd.CellBeginEdit
        'when editing started, save the current value of the cell
        If e.ColumnIndex = 2 Then OldNam = PrcGrd(2, e.RowIndex).Value
    End Sub
    ''' <summary>
    ''' Renames using the name captured in CellBeginEdit. If that old name still exists afterwards,
    ''' the cell is put back. For example, "Sheet1" edited to "SHEET1" is skipped by RenProcess as a
    ''' case-only change, so the cell returns to "Sheet1".
    ''' </summary>
    Private Sub PrcGrd_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        If e.ColumnIndex = 2 Then
            Dim NewNam As Object = PrcGrd(2, e.RowIndex).Value
            RenProcess(OldNam, CStr(NewNam))
            If LayoutList(ActEdt).Contains(OldNam) Then PrcGrd(2, e.RowIndex).Value = OldNam
            ActEdt.Regen()
        End If
    End Sub
    ''' <summary>
    ''' Runs only for clicks on the checkbox column below the header. EndEdit commits the clicked
    ''' value first, so the recount and the TabSelected write use the new state.
    ''' </summary>
    Private Sub PrcGrd_CellMouseUp(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PrcGrd.CellMouseUp
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            SelCnt = 0
            PrcGrd.EndEdit()
            For RowIdx As Integer = 0 To PrcGrd.RowCount - 1
                If PrcGrd(0, RowIdx).Value = True Then SelCnt += 1
            Next
            Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
                Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                    ' Tag holds the layout's ObjectId, set by ListFill. That lets the row reach
                    ' its layout without a name lookup.
                    Dim ObjTag As Object = PrcGrd.Rows(e.RowIndex).Tag
                    Dim LoiId As _IcadObjectId = CType(ObjTag, _IcadObjectId)
                    Dim LytObj As Teigha.DatabaseServices.Layout = DirectCast(LoiId.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite), Teigha.DatabaseServices.Layout)
                    LytObj.TabSelected = PrcGrd(0, e.RowIndex).Value
                    XTrn.Commit()
                End Using
            End Using
            SetButtons()
        End If
    End Sub
    ''' <summary>
    ''' Makes each checked layout current in turn, opens the host's plot preview through a
    ''' late-bound COM call, then restores the layout that was current before. IsInit stops each
    ''' switch from refilling the grid mid-loop.
    ''' </summary>
    Private Sub PltPre_Click(sender As System.Object, e As System.EventArgs) Handles PltPre.Click
        Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
            Using LyoMgr As LayoutManager = LayoutManager.Current
                Dim ActLyt As String = LyoMgr.CurrentLayout
                IsInit = True
                For ActRow As Integer = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, ActRow).Value = True Then
                        OldNam = PrcGrd(2, ActRow).Value
                        LyoMgr.CurrentLayout = OldNam
                        System.Runtime.InteropServices.Marshal.GetActiveObject(ComAppString(ActEdt)).ActiveDocument.Plot.DisplayPlotPreview(1)
                    End If
                Next
                IsInit = False
                LyoMgr.CurrentLayout = ActLyt
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Plots each checked layout by making it current and calling PlotToDevice through COM. A
    ''' failure is echoed with the layout name and the loop continues. The original current layout
    ''' is restored at the end.
    ''' </summary>
    Private Sub PltPlt_Click(sender As System.Object, e As System.EventArgs) Handles PltPlt.Click
        Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
            Using LyoMgr As LayoutManager = LayoutManager.Current
                Dim ActLyt As String = LyoMgr.CurrentLayout
                IsInit = True
                For ActRow As Integer = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, ActRow).Value = True Then
                        OldNam = PrcGrd(2, ActRow).Value
                        LyoMgr.CurrentLayout = OldNam
                        Try
                            ' DoEvents before and after the plot call lets the host finish the
                            ' layout switch and the plot before the next row.
                            SupGenSystem.DoEvents()
                            System.Runtime.InteropServices.Marshal.GetActiveObject(ComAppString(ActEdt)).ActiveDocument.Plot.PlotToDevice
                            SupGenSystem.DoEvents()
                        Catch ex As System.Exception
                            EchoString(ActEdt, "DS> Error Plotting Layout [" & OldNam & "]", True)
                        End Try
                    End If
                Next
                IsInit = False
                LyoMgr.CurrentLayout = ActLyt
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Lists the named page setups in the plot settings dictionary, sorted, and lets the user pick
    ''' one. The chosen setup is copied into every checked layout with CopyFrom. If no setups exist,
    ''' only a message is shown.
    ''' </summary>
    Private Sub PltSet_Click(sender As System.Object, e As System.EventArgs) Handles PltSet.Click
        Dim PltSup As New List(Of String)
        Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim XDbt As Teigha.DatabaseServices.DBDictionary = ActDbs.PlotSettingsDictionaryId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
            For Each PlotItr As System.Collections.DictionaryEntry In XDbt
                Dim XCfg As Teigha.DatabaseServices.PlotSettings = XTrn.GetObject(PlotItr.Value, Teigha.DatabaseServices.OpenMode.ForRead)
                PltSup.Add(XCfg.PlotConfigurationName)
            Next
            If PltSup.Count > 0 Then
                PltSup.Sort()
                Dim PltNam As String = SelectItem("Select Setup", ToDictionary(PltSup, ""), False)
                If IsValid(PltNam) Then
                    ' The dictionary is scanned again to find the entry with the chosen name. Exit
                    ' For means the first match in dictionary order wins if two entries share a
                    ' name.
                    For Each PlotItr As System.Collections.DictionaryEntry In XDbt
                        Dim XCfg As Teigha.DatabaseServices.PlotSettings = XTrn.GetObject(PlotItr.Value, Teigha.DatabaseServices.OpenMode.ForRead)
                        If XCfg.PlotConfigurationName = PltNam Then
                            Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
                                Using LyoMgr As LayoutManager = LayoutManager.Current
                                    IsInit = True
                                    For ActRow As Integer = 0 To PrcGrd.RowCount - 1
                                        If PrcGrd(0, ActRow).Value = True Then
                                            OldNam = PrcGrd(2, ActRow).Value
                                            Dim LoiId As _IcadObjectId = LyoMgr.GetLayoutId(OldNam)
                                            Dim XLyt As Teigha.DatabaseServices.Layout =
                                                DirectCast(XTrn.GetObject(LoiId, Teigha.DatabaseServices.OpenMode.ForWrite),
                                                           Teigha.DatabaseServices.Layout)
                                            XLyt.CopyFrom(XCfg)
                                        End If
                                    Next
                                    IsInit = False
                                End Using
                            End Using
                            Exit For
                        End If
                    Next
                End If
            Else
                MsgBox("No Plot Setups Found!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "ToolPac Layout Manager")
            End If
            XTrn.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Makes the layout on the current cell's row the active one. ListFill clears CurrentCell, so
    ''' this does nothing until a cell has been clicked.
    ''' </summary>
    Private Sub SetCur_Click(sender As System.Object, e As System.EventArgs) Handles SetCur.Click
        If PrcGrd.CurrentCell IsNot Nothing Then
            OldNam = CStr(PrcGrd(2, PrcGrd.CurrentCell.RowIndex).Value)
            Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
                LayoutManager.Current.CurrentLayout = OldNam
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Shows or hides the preview column and refills the grid, which recomputes its width and the
    ''' row heights. It is ignored while IsInit is True.
    ''' </summary>
    Private Sub ShoPre_Click(sender As System.Object, e As System.EventArgs) Handles ShoPre.Click
        If Not IsInit Then
            PrcGrd.Columns("ColPre").Visible = ShoPre.Checked
            ListFill()
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Re-evaluates fields on entities in each checked layout's block. For an entity reporting
    ''' HasFields, the field is taken from its extension dictionary under "ACAD_FIELD", then "TEXT",
    ''' and evaluated. Every entity in the block is opened ForWrite. The changes are kept by the
    ''' single commit at the end.
    ''' </summary>
    Private Sub UpdFld_Click(sender As System.Object, e As System.EventArgs) Handles UpdFld.Click
        Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
            Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim LytDic As Teigha.DatabaseServices.DBDictionary = XTrn.GetObject(ActDbs.LayoutDictionaryId,
                                                                                    Teigha.DatabaseServices.OpenMode.ForRead)
                IsInit = True
                For RowNum As Integer = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, RowNum).Value = True Then
                        OldNam = PrcGrd(2, RowNum).Value
                        LyoObj = XTrn.GetObject(LytDic.Item(OldNam), Teigha.DatabaseServices.OpenMode.ForRead)
                        Dim BrtObj As Teigha.DatabaseServices.BlockTableRecord = XTrn.GetObject(LyoObj.BlockTableRecordId,
                                                                                                Teigha.DatabaseServices.OpenMode.ForRead)
                        For Each EntIdn As _IcadObjectId In BrtObj
                            Dim EntObj As _IcadEntity = XTrn.GetObject(EntIdn, Teigha.DatabaseServices.OpenMode.ForWrite)
                            If EntObj.HasFields Then
                                Dim ExtDic As Teigha.DatabaseServices.DBDictionary = XTrn.GetObject(EntObj.ExtensionDictionary,
                                                                                                    Teigha.DatabaseServices.OpenMode.ForRead)
                                Dim FldDic As Teigha.DatabaseServices.DBDictionary = XTrn.GetObject(ExtDic.GetAt("ACAD_FIELD"),
                                                                                                    Teigha.DatabaseServices.OpenMode.ForRead)
                                Dim MyFld As Teigha.DatabaseServices.Field = XTrn.GetObject(CType(FldDic.GetAt("TEXT"),
                                                                                            _IcadObjectId), Teigha.DatabaseServices.OpenMode.ForWrite)
                                EntObj.Visible = False
                                MyFld.Evaluate()
                                EntObj.Visible = True
                            End If
                        Next
                    End If
                Next
                IsInit = False
                XTrn.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Lock and unlock both go through VptProcess with the target Locked value.
    ''' </summary>
    Private Sub VptLok_Click(sender As System.Object, e As System.EventArgs) Handles VptLok.Click
        VptProcess(True)
    End Sub
    Private Sub VptUnl_Click(sender As System.Object, e As System.EventArgs) Handles VptUnl.Click
        VptProcess(False)
    End Sub
    ''' <summary>
    ''' The letter picks the zoom in ZomProcess: A for ZoomAll, E for ZoomExtents.
    ''' </summary>
    Private Sub ZomAll_Click(sender As System.Object, e As System.EventArgs) Handles ZomAll.Click
        ZomProcess("A")
    End Sub
    Private Sub ZomExt_Click(sender As System.Object, e As System.EventArgs) Handles ZomExt.Click
        ZomProcess("E")
    End Sub
    ''' <summary>
    ''' Attached per document by DocCreated. It runs after each command, but only LAYOUT_CONTROL
    ''' pulls TabSelected back into the checkboxes.
    ''' </summary>
    Private Sub CommandEnded(sender As Object, e As IntelliCAD.ApplicationServices.CommandEventArgs)
        'We specifically trap the LAYOUT_CONTROL command so we can maintain synchommand line access.
        If e.GlobalCommandName = "LAYOUT_CONTROL" Then
            'We need to synchronize our list with the changes made in the app.
            GetTabControl()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the grid and buttons for the newly current drawing. MainForm_Load also calls it to
    ''' do the first fill.
    ''' </summary>
    Private Sub DocActivated(sender As Object, e As _IcadDocumentCollectionEventArgs)
        ListFill()
        SetButtons()
    End Sub
    ''' <summary>
    ''' Detaches CommandEnded from the active document only if its database fingerprint was
    ''' recorded, then drops the key, so a later DocCreated can attach it again.
    ''' </summary>
    Private Sub DocDestroyed(sender As Object, e As _IcadDocumentCollectionEventArgs)
        If KeyLst.Contains(ActDbs.FingerprintGuid) Then
            RemoveHandler ActDoc.CommandEnded, AddressOf CommandEnded
            KeyLst.Remove(ActDbs.FingerprintGuid)
        End If
    End Sub

    ''' <summary>
    ''' KeyLst guards against attaching CommandEnded twice to the same drawing when this event
    ''' repeats for a database already recorded.
    ''' </summary>
    Private Sub DocCreated(sender As Object, e As _IcadDocumentCollectionEventArgs)
        If Not KeyLst.Contains(ActDbs.FingerprintGuid) Then
            AddHandler ActDoc.CommandEnded, AddressOf CommandEnded
            KeyLst.Add(ActDbs.FingerprintGuid)
        End If
    End Sub
    ''' <summary>
    ''' Changes the case of each checked name, renames the layout and writes the new name straight
    ''' into the cell without a refill. For "north ELEVATION", U gives "NORTH ELEVATION", L "north
    ''' elevation", S "North elevation" and T "North Elevation". RenErr here means at least one
    ''' rename ran, which triggers the Regen.
    ''' </summary>
    Private Sub EdtCasProcess(ByVal CasOpt As String)
        Dim RenErr As Boolean = False
        IsInit = True
        For RowNum As Integer = 0 To PrcGrd.RowCount - 1
            If PrcGrd(0, RowNum).Value = True Then
                Dim MdfNam As String = ""
                ' This local hides the OldNam field, so the field keeps whatever value it had
                ' before the loop.
                Dim OldNam As String = PrcGrd(2, RowNum).Value
                Select Case CasOpt
                    Case "U"
                        MdfNam = StrConv(OldNam, VbStrConv.Uppercase)
                    Case "L"
                        MdfNam = StrConv(OldNam, VbStrConv.Lowercase)
                    Case "S"
                        MdfNam = OldNam.Substring(0, 1).ToUpper & OldNam.Substring(1).ToLower
                    Case "T"
                        MdfNam = StrConv(OldNam, VbStrConv.ProperCase)
                End Select
                Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
                    LayoutManager.Current.RenameLayout(OldNam, MdfNam)
                    RenErr = True
                End Using
                PrcGrd(2, RowNum).Value = MdfNam
            End If
        Next
        IsInit = False
        If RenErr Then ActEdt.Regen()
    End Sub
    ''' <summary>
    ''' Copies each paper layout's TabSelected into the checkbox of the row whose name matches
    ''' exactly. It is the reverse of SetTabControl.
    ''' </summary>
    Private Sub GetTabControl()
        'Call this routine to set the sync the tab selecgtion with the list.
        Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LytDic As Teigha.DatabaseServices.DBDictionary = ActDbs.LayoutDictionaryId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
            For Each ObjItr As System.Collections.DictionaryEntry In LytDic
                Dim MyLyt As Teigha.DatabaseServices.Layout = XTrn.GetObject(ObjItr.Value, Teigha.DatabaseServices.OpenMode.ForRead)
                If MyLyt.LayoutName.ToUpper <> "MODEL" Then
                    IsInit = True
                    For LytRow As Integer = 0 To PrcGrd.RowCount - 1
                        If PrcGrd(2, LytRow).Value = MyLyt.LayoutName Then
                            PrcGrd(0, LytRow).Value = MyLyt.TabSelected
                            Exit For
                        End If
                    Next
                    IsInit = False
                End If
            Next
        End Using
        ' Lets the grid repaint the updated checkboxes before control returns to the command loop.
        SupGenSystem.DoEvents()
    End Sub
    ''' <summary>
    ''' Rebuilds PrcGrd from the layout dictionary and recounts SelCnt from TabSelected. It sorts
    ''' the rows by tab order and selects the row of the current layout. On return IsInit is always
    ''' False, so calling this in the middle of a batch that needs IsInit True would end the
    ''' suppression early.
    ''' </summary>
    Private Sub ListFill()
        PrcGrd.Rows.Clear()
        SelCnt = 0
        Dim PreFct As Double = ToDouble(PreScl.Text)
        Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LytDic As Teigha.DatabaseServices.DBDictionary = ActDbs.LayoutDictionaryId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
            For Each ObjItr As System.Collections.DictionaryEntry In LytDic
                Dim MyLyt As Teigha.DatabaseServices.Layout = XTrn.GetObject(ObjItr.Value, Teigha.DatabaseServices.OpenMode.ForRead)
                If MyLyt.LayoutName.ToUpper <> "MODEL" Then
                    Dim LybMap As System.Drawing.Bitmap = Nothing
                    Dim RowIdx As Integer
                    Try
                        LybMap = MyLyt.Thumbnail
                        ' Scaling happens only when PreScl differs from 1.0. A factor of 2 doubles
                        ' each side using bilinear resampling.
                        If Not PreFct.Equals(1.0) Then
                            Dim SclBmp As New Bitmap(CInt(LybMap.Width * PreFct), CInt(LybMap.Height * PreFct))
                            Using XGph As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(SclBmp)
                                XGph.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
                                XGph.DrawImage(LybMap, New Rectangle(0, 0, SclBmp.Width, SclBmp.Height), 0, 0, LybMap.Width, LybMap.Height, GraphicsUnit.Pixel)
                            End Using
                            LybMap = CType(SclBmp.Clone, System.Drawing.Bitmap)
                        End If
                    Catch ex As System.Exception
                    End Try
                    ' The values map to the four columns in order. Padding TabOrder to "000" makes
                    ' the text sort match the numeric one: 2 becomes "002" and sorts before "010",
                    ' where "2" would sort after "10".
                    RowIdx = PrcGrd.Rows.Add(MyLyt.TabSelected,
                                             Format(MyLyt.TabOrder, "000"),
                                             MyLyt.LayoutName,
                                             LybMap)
                    SelCnt += IIf(MyLyt.TabSelected, 1, 0)
                    PrcGrd.Rows(RowIdx).Tag = MyLyt.ObjectId
                    If ShoPre.Checked AndAlso LybMap IsNot Nothing Then
                        ' The preview column grows to the widest thumbnail seen so far, and each
                        ' row takes its own thumbnail's height.
                        PrcGrd.Columns("ColPre").Width = Math.Max(PrcGrd.Columns("ColPre").Width, LybMap.Width)
                        PrcGrd.Rows(RowIdx).Height = LybMap.Height
                    End If
                End If
            Next
        End Using
        ' The dictionary iterates by name, so this sort puts the rows in tab order.
        PrcGrd.Sort(PrcGrd.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        PrcGrd.CurrentCell = Nothing
        Using XLay As LayoutManager = LayoutManager.Current
            IsInit = True
            For RowNum As Integer = 0 To PrcGrd.RowCount - 1
                ' The row whose name equals the current layout is highlighted, which is why the
                ' search stops at the first match.
                If PrcGrd(2, RowNum).Value = XLay.CurrentLayout Then
                    PrcGrd.Rows(RowNum).Selected = True
                    PrcGrd.FirstDisplayedCell = PrcGrd.CurrentCell
                    Exit For
                End If
            Next
            IsInit = False
        End Using
    End Sub
    ''' <summary>
    ''' Shared handler for layout create, remove, switch and reorder events. It refills the grid
    ''' unless this form's own batch has IsInit set.
    ''' </summary>
    Private Sub LyoChanged(sender As Object, e As Teigha.DatabaseServices.LayoutEventArgs)
        If Not IsInit Then
            ListFill()
            SetButtons()
        End If
    End Sub
    ''' <summary>
    ''' Ignores the event details and refreshes like any other layout change.
    ''' </summary>
    Private Sub LyoRenamed(sender As Object, e As Teigha.DatabaseServices.LayoutRenamedEventArgs)
        LyoChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Returns the names of the checked rows in grid order. The list is empty when none are
    ''' checked.
    ''' </summary>
    Private Function LyoGrdSelected() As List(Of String)
        'this function returns a string of selected layout tabs
        LyoGrdSelected = New List(Of String)
        IsInit = True
        For RowNum As Integer = 0 To PrcGrd.RowCount - 1
            If PrcGrd(0, RowNum).Value = True Then LyoGrdSelected.Add(PrcGrd(2, RowNum).Value)
        Next
        IsInit = False
    End Function
    ''' <summary>
    ''' Returns the index of the first checked row, or -1 when none is checked.
    ''' </summary>
    Private Function LyoGrdChecked() As Integer
        'this function returns index of the first seleted layout tab
        LyoGrdChecked = -1
        IsInit = True
        For RowNum As Integer = 0 To PrcGrd.RowCount - 1
            If PrcGrd(0, RowNum).Value = True Then
                LyoGrdChecked = RowNum
                Exit For
            End If
        Next
        IsInit = False
    End Function
    ''' <summary>
    ''' Writes each row's position as its layout's TabOrder, starting at 1, and rewrites column 1 to
    ''' match. For example, the top row gets "001" and TabOrder 1. Every checkbox is cleared and
    ''' SelCnt is zeroed, so the action buttons are disabled after a reorder.
    ''' </summary>
    Private Sub LyoGrdOrder()
        Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
            Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim LytDic As Teigha.DatabaseServices.DBDictionary = ActDbs.LayoutDictionaryId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
                IsInit = True
                For RowNum As Integer = 0 To PrcGrd.RowCount - 1
                    PrcGrd(0, RowNum).Value = False
                    PrcGrd(1, RowNum).Value = Format(RowNum + 1, "000")
                    OldNam = PrcGrd(2, RowNum).Value
                    LyoObj = XTrn.GetObject(LytDic.Item(OldNam), Teigha.DatabaseServices.OpenMode.ForWrite)
                    LyoObj.TabOrder = RowNum + 1
                    'at this point, the layout dictionary has been updated
                Next
                SelCnt = 0
                SetButtons()
                IsInit = False
                XTrn.Commit()
                ActEdt.Regen()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Switches to each checked layout before setting PSLTSCALE, then switches back to the layout
    ''' that was current at the start.
    ''' </summary>
    Private Sub PlsProcess(ByVal SetVal As Integer)
        Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
            Using LyoMgr As LayoutManager = LayoutManager.Current
                Dim ActLyt As String = LyoMgr.CurrentLayout
                IsInit = True
                For ActRow As Integer = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, ActRow).Value = True Then
                        OldNam = PrcGrd(2, ActRow).Value
                        LyoMgr.CurrentLayout = OldNam
                        _IcadApplication.SetSystemVariable("PSLTSCALE", CStr(SetVal))
                    End If
                Next
                IsInit = False
                LyoMgr.CurrentLayout = ActLyt
            End Using
        End Using
    End Sub
    Private Sub PreScl_Click(sender As System.Object, e As System.EventArgs) Handles PreScl.Click
    End Sub
    ''' <summary>
    ''' Renames only when both names pass IsValid and they differ by more than case. For example,
    ''' "Sheet1" to "SHEET1" is skipped. A failing RenameLayout is reported in a message box instead
    ''' of being raised. The parameter OldNam hides the field of the same name.
    ''' </summary>
    Private Sub RenProcess(ByVal OldNam As String, ByVal NewNam As String)
        If IsValid(OldNam) AndAlso
           IsValid(NewNam) AndAlso
           NewNam.ToUpper <> OldNam.ToUpper Then
            Using LyoMgr As LayoutManager = LayoutManager.Current
                Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
                    Try
                        LyoMgr.RenameLayout(OldNam, NewNam)
                    Catch ex As System.Exception
                        MsgBox("Error Renaming Layout", MsgBoxStyle.Exclamation, "ToolPac")
                    End Try
                End Using
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Enables the per-layout actions whenever at least one row is checked, and rename only when
    ''' exactly one is. Ordering buttons other than OrdRev are not changed here.
    ''' </summary>
    Private Sub SetButtons()
        If SelCnt = 0 Then
            CreCpy.Enabled = False
            EdtRen.Enabled = False
            EdtCas.Enabled = False
            EdtRep.Enabled = False
            EdtPre.Enabled = False
            EdtSeq.Enabled = False
            PltSet.Enabled = False
            PltPre.Enabled = False
            PltPlt.Enabled = False
            VptLok.Enabled = False
            VptUnl.Enabled = False
            EdtDel.Enabled = False
            PlsOnn.Enabled = False
            PlsOff.Enabled = False
            ZomAll.Enabled = False
            ZomExt.Enabled = False
        Else
            If SelCnt = 1 Then
                EdtRen.Enabled = True
            Else
                EdtRen.Enabled = False
            End If
            CreCpy.Enabled = True
            EdtCas.Enabled = True
            EdtRep.Enabled = True
            EdtPre.Enabled = True
            EdtSeq.Enabled = True
            OrdRev.Enabled = True
            PltSet.Enabled = True
            PltPre.Enabled = True
            PltPlt.Enabled = True
            VptLok.Enabled = True
            VptUnl.Enabled = True
            EdtDel.Enabled = True
            PlsOnn.Enabled = True
            PlsOff.Enabled = True
            ZomAll.Enabled = True
            ZomExt.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Writes each row's checkbox into the TabSelected of the layout with the same name. Every
    ''' layout is opened ForWrite, and Model is skipped by name. A Regen then redraws the tabs.
    ''' </summary>
    Private Sub SetTabControl()
        'Use this routine to set the Tab Selection from our list
        Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
        Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LytDic As Teigha.DatabaseServices.DBDictionary = ActDbs.LayoutDictionaryId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
            For Each ObjItr As System.Collections.DictionaryEntry In LytDic
                Dim MyLyt As Teigha.DatabaseServices.Layout = XTrn.GetObject(ObjItr.Value, Teigha.DatabaseServices.OpenMode.ForWrite)
                If MyLyt.LayoutName.ToUpper <> "MODEL" Then
                    IsInit = True
                    For LytRow As Integer = 0 To PrcGrd.RowCount - 1
                        If PrcGrd(2, LytRow).Value = MyLyt.LayoutName Then
                            MyLyt.TabSelected = CBool(PrcGrd(0, LytRow).Value)
                            Exit For
                        End If
                    Next
                    IsInit = False
                End If
            Next
            XTrn.Commit()
        End Using
        End Using
        ActEdt.Regen()
    End Sub
    ''' <summary>
    ''' Sets Locked on each Viewport entity in the block of every checked layout. A viewport on a
    ''' layer that LayerLockedX reports as locked is left as is, with a message on the command line.
    ''' The local ActDbs is taken straight from the active document and hides the member of the same
    ''' name.
    ''' </summary>
    Private Sub VptProcess(ByVal LokVal As Boolean)
        Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
            Dim ActDbs As _IcadDatabase = _IcadApplication.DocumentManager.MdiActiveDocument.Database
            Using XTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim LytDic As Teigha.DatabaseServices.DBDictionary = XTrn.GetObject(ActDbs.LayoutDictionaryId,
                                                                                    Teigha.DatabaseServices.OpenMode.ForRead)
                IsInit = True
                For RowNum As Integer = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, RowNum).Value = True Then
                        OldNam = PrcGrd(2, RowNum).Value
                        LyoObj = XTrn.GetObject(LytDic.Item(OldNam), Teigha.DatabaseServices.OpenMode.ForRead)
                        Dim BrtObj As Teigha.DatabaseServices.BlockTableRecord = XTrn.GetObject(LyoObj.BlockTableRecordId,
                                                                                                Teigha.DatabaseServices.OpenMode.ForRead)
                        For Each EntIdn As _IcadObjectId In BrtObj
                            Dim EntObj As _IcadEntity = XTrn.GetObject(EntIdn, Teigha.DatabaseServices.OpenMode.ForWrite)
                            If TypeOf EntObj Is _IcadViewport Then
                                Dim VptObj As Teigha.DatabaseServices.Viewport = CType(EntObj, Teigha.DatabaseServices.Viewport)
                                If Not LayerLockedX(VptObj.Layer) Then
                                    VptObj.Locked = LokVal
                                Else
                                    EchoString(ActEdt, "DS> Cannot change viewport, layer " & VptObj.Layer & " is locked!", True)
                                End If
                            End If
                        Next
                    End If
                Next
                IsInit = False
                XTrn.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Makes each checked layout current in turn, runs the zoom chosen by the letter, and finally
    ''' restores the layout that was current before.
    ''' </summary>
    Private Sub ZomProcess(ByVal ZomTyp As String)
        Using _IcadApplication.DocumentManager.MdiActiveDocument.LockDocument
            Using LyoMgr As LayoutManager = LayoutManager.Current
                Dim ActLyt As String = LyoMgr.CurrentLayout
                IsInit = True
                For ActRow As Integer = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, ActRow).Value = True Then
                        OldNam = PrcGrd(2, ActRow).Value
                        LyoMgr.CurrentLayout = OldNam
                        Select Case ZomTyp
                            Case "A"
                                ZoomAll(ActEdt)
                            Case "E"
                                ZoomExtents(ActEdt)
                        End Select
                    End If
                Next
                IsInit = False
                LyoMgr.CurrentLayout = ActLyt
            End Using
        End Using
    End Sub
End Class
