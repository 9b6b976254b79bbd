' Lists the drawing's paper-space layouts in PrcGrd and runs commands on the checked rows, such as
' create, copy, rename, delete, reorder, plot, page setup, viewport lock, zoom, field update and
' report. Each row has a check box mirroring TabSelected, a zero-padded tab order, the name and an
' optional thumbnail. ListFill rebuilds the grid from the layout dictionary, and SetButtons
' enables commands from SelCnt. Drawing changes run under a document lock, mostly inside a
' transaction, and are followed by a refresh and a Regen. IsInit is raised around those loops so
' the layout event handlers attached in Load do not rebuild the grid mid-loop, and Disposed
' detaches those handlers.
Imports System.Windows.Forms
Imports Teigha
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Bricscad
Imports Bricscad.ApplicationServices
Imports Application = Bricscad.ApplicationServices.Application
Imports Layout = Teigha.DatabaseServices.Layout
Imports LayoutEventArgs = Teigha.DatabaseServices.LayoutEventArgs

Public Class LyoManager

    ''' <summary>
    ''' Number of checked rows in PrcGrd, from which SetButtons enables the commands. ListFill
    ''' zeroes it and counts the checked layouts again.
    ''' </summary>
    Private SelCnt As Integer = 0
    ''' <summary>
    ''' Name of the layout being processed, shared by many loops. PrcGrd_CellBeginEdit stores the
    ''' pre-edit name here so the end of the edit can rename from it. Several methods declare a
    ''' local of the same name that hides this field.
    ''' </summary>
    Private OldNam As String = ""
    ''' <summary>
    ''' True while the panel loads or while its own loops change layouts; LyoChanged and
    ''' ShoPre_Click do nothing while it is set. It starts True, and Load clears it once the grid
    ''' has first been filled.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Layout opened by UpdFld, LyoGrdOrder and VptProcess inside their transactions; DetRep and
    ''' the list methods use locals of the same name instead.
    ''' </summary>
    Private LyoObj As Layout = Nothing
    ''' <summary>
    ''' FingerprintGuid of each drawing whose CommandEnded event is hooked. DocCreated uses it to
    ''' add the handler once per drawing, and DocDestroyed and Disposed remove only hooks recorded
    ''' here.
    ''' </summary>
    Private KeyLst As New List(Of String)
    ''' <summary>
    ''' Key used both for the registry section holding ShoPre and PreScl and for the help topic that
    ''' ShoHlp opens.
    ''' </summary>
    Private ObjKey As String = "LyoMgrDia"

#Region " Event Subs "

    ''' <summary>
    ''' Copies the first checked layout as many times as entered. Copy numbers start at (2), with
    ''' the source counted as the first: source Sheet with 3 copies gives Sheet (2), Sheet (3) and
    ''' Sheet (4).
    ''' </summary>
    Private Sub CreCpy_Click(sender As Object, e As EventArgs) Handles CreCpy.Click

        Dim CpyNum As String = GenInputMod.InputWindow("Enter the number of layout copies to create:", Me.Text, "1")

        If SupExtStrings.IsValid(CpyNum) Then

            ' The source is the first checked name in grid order. SetButtons enables this button
            ' only when SelCnt is above zero.
            Dim BasNam As String = LyoGrdSelected()(0)

            ' An entered 0 runs no iterations, but the drawing is still regenerated and the grid
            ' refilled.
            For i = 1 To SupExtStrings.ToInteger(CpyNum)
                Dim LyoNam As String = BasNam & " (" & (i + 1).ToString & ")"
                ' Each copy takes its own lock and its own Try. A failed copy is echoed to the
                ' command line and the loop goes on with the next number.
                Try
                    Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
                        LayoutManager.Current.CopyLayout(BasNam, LyoNam)
                    End Using
                Catch ex As System.Exception
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to create layout " & LyoNam, True)
                End Try
            Next

            ' The grid is rebuilt rather than patched, which also recounts SelCnt from the
            ' layouts' TabSelected values.
            SupExtEditor.ActEdt.Regen()
            ListFill()

        End If

    End Sub

    ''' <summary>
    ''' Creates numbered layouts from the LyoMgrNew dialog's base name, start number and count,
    ''' inside one transaction under the document lock. An empty base name creates nothing, but the
    ''' transaction is still committed.
    ''' </summary>
    Private Sub CreNew_Click(sender As Object, e As EventArgs) Handles CreNew.Click

        'Custom Command
        Using CmdFrm As New LyoMgrNew

            Dim FrmRes As DialogResult = Application.ShowModalDialog(CmdFrm)

            If FrmRes = DialogResult.OK Then

                'Collect Data
                Using DocLck As DocumentLock = SupExtEditor.ActDoc.LockDocument()
                    Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                        If SupExtStrings.IsValid(CmdFrm.BasNam.Text) Then
                            ' MakCnt names are tried, numbered from BegNum. BegNum 1 and MakCnt 2
                            ' give "(1)" and "(2)". Names already in the drawing are skipped without
                            ' notice.
                            For i = SupExtStrings.ToInteger(CmdFrm.BegNum.Text) To SupExtStrings.ToInteger(CmdFrm.BegNum.Text) + SupExtStrings.ToInteger(CmdFrm.MakCnt.Text) - 1
                                Dim LyoNam As String = CmdFrm.BasNam.Text & " (" & i.ToString & ")"
                                If Not SupExtEditor.LayoutList(SupExtEditor.ActEdt()).Contains(LyoNam) Then
                                    'Create New Layout
                                    Using LyoMng As LayoutManager = LayoutManager.Current ' 2015 Support
                                        LyoMng.CreateLayout(LyoNam)
                                    End Using
                                End If
                            Next
                        End If

                        DbsTrn.Commit()

                    End Using
                End Using

                ' Regen and ListFill run after the lock and transaction are released, so the
                ' refilled grid reads the committed layouts with their tab orders.
                SupExtEditor.ActEdt().Regen()
                ListFill()

            End If

        End Using


    End Sub

    ''' <summary>
    ''' Builds a report of the checked layouts in a DataGridView that is never shown, turns it into
    ''' HTML and displays it in a modal GenReport window. Rows follow grid order and hold tab order,
    ''' name, media, plot configuration, paper units, origin, rotation and plot type, plus the
    ''' thumbnail when ShoPre is checked.
    ''' </summary>
    Private Sub DetRep_Click(sender As Object, e As EventArgs) Handles DetRep.Click

        Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()

            Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                Dim LyoMng As LayoutManager = LayoutManager.Current  ' 2015 Support

                ' The preview scale is read from PreScl as ListFill reads it, so report images are
                ' sized the same way as the grid's.
                Dim ImgScl As Double = SupExtStrings.ToDouble(PreScl.Text)

                Using DetGrd As New DataGridView
                    DetGrd.RowHeadersVisible = False
                    DetGrd.AllowUserToAddRows = False

                    ' The image column exists only with ShoPre checked, so the LyoPre cell is
                    ' written only under the same test further down.
                    If ShoPre.Checked Then
                        DetGrd.Columns.Add(New DataGridViewImageColumn)
                        DetGrd.Columns(0).Name = "LyoPre"
                        DetGrd.Columns(0).HeaderText = "Preview"
                    End If

                    DetGrd.Columns.Add("LyoTab", "Tab")
                    DetGrd.Columns.Add("LyoNam", "Layout")
                    DetGrd.Columns.Add("LyoMed", "Media")
                    DetGrd.Columns.Add("LyoCfg", "Config")
                    DetGrd.Columns.Add("LyoUni", "Units")
                    DetGrd.Columns.Add("LyoOrg", "Origin")
                    DetGrd.Columns.Add("LyoRot", "Rotation")
                    DetGrd.Columns.Add("LyoTyp", "Type")

                    ' IsInit is raised for the loop and cleared before the HTML is built; this
                    ' local LyoObj hides the field.
                    IsInit = True
                    For i As Integer = 0 To PrcGrd.RowCount - 1

                        If PrcGrd(0, i).Value = True Then

                            OldNam = CType(PrcGrd(2, i).Value, String)

                            Dim LyoId As ObjectId = LyoMng.GetLayoutId(OldNam)
                            Dim LyoObj As Layout = DbsTrn.GetObject(LyoId, OpenMode.ForWrite)

                            Dim Row As DataGridViewRow = DetGrd.Rows(DetGrd.Rows.Add)

                            If ShoPre.Checked Then

                                Dim RszBmp As Bitmap = Nothing

                                ' A missing thumbnail or a failed resize is swallowed. The cell
                                ' then gets Nothing or the unscaled image, whichever RszBmp held
                                ' when the exception occurred.
                                Try
                                    RszBmp = LyoObj.Thumbnail

                                    ' Resizing works as in ListFill: a new bitmap of the scaled
                                    ' size is drawn with bilinear interpolation, and the source is
                                    ' disposed once copied.
                                    If Not ImgScl.Equals(1) Then
                                        Dim BmpObj As New Bitmap(CType(RszBmp.Width * ImgScl, Int32), CType(RszBmp.Height * ImgScl, Int32))
                                        Using GrdObj As Graphics = Graphics.FromImage(BmpObj)
                                            GrdObj.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                                            GrdObj.DrawImage(RszBmp, New Rectangle(0, 0, BmpObj.Width, BmpObj.Height), _
                                                             0, 0, RszBmp.Width, RszBmp.Height, GraphicsUnit.Pixel)
                                        End Using
                                        RszBmp.Dispose()
                                        RszBmp = BmpObj
                                    End If

                                Catch ex As System.Exception

                                End Try

                                Row.Cells("LyoPre").Value = RszBmp

                            End If

                            Row.Cells("LyoTab").Value = LyoObj.TabOrder.ToString
                            Row.Cells("LyoNam").Value = LyoObj.LayoutName
                            Row.Cells("LyoMed").Value = LyoObj.CanonicalMediaName
                            Row.Cells("LyoCfg").Value = LyoObj.PlotConfigurationName
                            Row.Cells("LyoUni").Value = LyoObj.PlotPaperUnits
                            Row.Cells("LyoOrg").Value = LyoObj.PlotOrigin
                            Row.Cells("LyoRot").Value = LyoObj.PlotRotation
                            Row.Cells("LyoTyp").Value = LyoObj.PlotType
                        End If

                    Next
                    IsInit = False

                    ' WebHeader takes the title with the current time and sizes the report text
                    ' from the grid's default cell font. The lines after it add the drawing's full
                    ' name and the long date and time.
                    Dim RepStr As String = SupExtWebBrowser.WebHeader("Layout Report " & Now.ToString, _
                                                                      DetGrd.DefaultCellStyle.Font.Name, _
                                                                      CType(DetGrd.DefaultCellStyle.Font.Size, Integer))

                    RepStr &= "<b>" & SupExtEditor.FullName(SupExtEditor.ActEdt) & "</b><br>"
                    RepStr &= Format(Now(), "Long Date") & "  " & Format(Now(), "Long Time") & "<br>"
                    RepStr &= "<br>"

                    RepStr &= SupExtDataGrid.GridToHtml(DetGrd, "", 0, Nothing)
                    RepStr &= SupExtWebBrowser.WebFooter()

                    'Launch Browser
                    Using DetFrm As New GenReport
                        DetFrm.SetContents(RepStr)
                        DetFrm.ShowDialog()
                    End Using

                    SupGenSystem.DoEvents()

                End Using

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' The four case buttons share EdtCasProcess; the letter passed selects upper, lower, sentence
    ''' or title case.
    ''' </summary>
    Private Sub EdtCau_Click(sender As Object, e As EventArgs) Handles EdtCau.Click
        EdtCasProcess("U")
    End Sub

    Private Sub EdtCal_Click(sender As Object, e As EventArgs) Handles EdtCal.Click
        EdtCasProcess("L")
    End Sub

    Private Sub EdtCas_Click(sender As Object, e As EventArgs) Handles EdtCas.Click
        EdtCasProcess("S")
    End Sub

    Private Sub EdtCat_Click(sender As Object, e As EventArgs) Handles EdtCat.Click
        EdtCasProcess("T")
    End Sub

    ''' <summary>
    ''' Deletes each checked layout under its own lock. The guard keeps at least one layout: with 4
    ''' rows all checked, SelCnt equals RowCount, so the message is shown and nothing is deleted.
    ''' </summary>
    Private Sub EdtDel_Click(sender As Object, e As EventArgs) Handles EdtDel.Click

        If SelCnt < PrcGrd.RowCount Then

            Dim ChgFlg As Boolean = False

            ' IsInit keeps each LayoutRemoved event from rebuilding the grid while this loop still
            ' reads its rows by index. The grid is rebuilt once at the end, and only if something
            ' was deleted.
            IsInit = True
            For row As Integer = 0 To PrcGrd.RowCount - 1
                If PrcGrd(0, row).Value = True Then
                    OldNam = CType(PrcGrd(2, row).Value, String)
                    Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
                        LayoutManager.Current.DeleteLayout(OldNam)
                        ChgFlg = True
                    End Using
                End If
            Next
            IsInit = False

            If ChgFlg Then
                ListFill()
                SupExtEditor.ActEdt.Regen()
            End If
        Else
            MsgBox("You cannot delete all layouts, remove one from the list", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    ''' <summary>
    ''' Adds the dialog's prefix and suffix to each checked name: prefix A- and suffix -X turn
    ''' Sheet1 into A-Sheet1-X. A new name that matches an existing layout, ignoring case, is
    ''' skipped, and one message after the refresh says some were skipped.
    ''' </summary>
    Private Sub EdtPre_Click(sender As Object, e As EventArgs) Handles EdtPre.Click

        Using CmdFrm As New LyoMgrPreSuf

            Dim FrmRes As DialogResult = Application.ShowModalDialog(CmdFrm)

            If FrmRes = DialogResult.OK Then

                Dim ExrFlg As Boolean = False

                Using DocLck As DocumentLock = SupExtEditor.ActDoc.LockDocument()
                    Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                        IsInit = True
                        For row As Integer = 0 To PrcGrd.RowCount - 1
                            If PrcGrd(0, row).Value = True Then
                                ' This local hides the OldNam field, so the field keeps its
                                ' previous value through this loop.
                                Dim OldNam As String = CType(PrcGrd(2, row).Value, String)
                                Dim NewNam As String = CmdFrm.PreStr.Text & OldNam & CmdFrm.SufStr.Text
                                Dim RenFlg As Boolean = False
                                ' The layout list is read again for each row. A new name equal to
                                ' the old one, as when prefix and suffix are both empty, also
                                ' counts as taken and is reported.
                                For Each LogNam As String In SupExtEditor.LayoutList(SupExtEditor.ActEdt)
                                    If LogNam.ToUpper = NewNam.ToUpper Then
                                        RenFlg = True
                                        ExrFlg = True
                                        Exit For
                                    End If
                                Next
                                If Not RenFlg Then
                                    Using LyoMng As LayoutManager = LayoutManager.Current ' 2015 Support
                                        LyoMng.RenameLayout(OldNam, NewNam)
                                    End Using
                                End If
                            End If
                        Next
                        IsInit = False
                        DbsTrn.Commit()
                    End Using
                End Using

                ' ListFill recounts SelCnt from TabSelected, and SetButtons then matches the
                ' buttons to that count; the message comes only after the refresh.
                SelCnt = 0
                ListFill()
                SetButtons()
                SupExtEditor.ActEdt.Regen()

                If ExrFlg = True Then
                    MsgBox("One or more Layouts were not" & vbNewLine & _
                           "renamed because the proposed" & vbNewLine & _
                           "name already existed.", MsgBoxStyle.Exclamation)
                End If

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Renames the last checked row in grid order, using an input window that starts with the
    ''' current name. The row's check is cleared in the grid only, and RenProcess ignores an empty
    ''' name or a change of letter case alone.
    ''' </summary>
    Private Sub EdtRen_Click(sender As Object, e As EventArgs) Handles EdtRen.Click

        'Get Selected        
        Dim OldRow As Integer = -1
        For row As Integer = 0 To PrcGrd.RowCount - 1
            If PrcGrd(0, row).Value = True Then
                OldRow = row
            End If
        Next

        'Process Rename
        If OldRow > -1 Then
            OldNam = CType(PrcGrd(2, OldRow).Value, String)
            Dim NewNam As String = GenInputMod.InputWindow("Enter the new name for this layout:", Me.Text, OldNam)
            PrcGrd(0, OldRow).Value = False
            RenProcess(OldNam, NewNam)
            SupExtEditor.ActEdt.Regen()
        End If

    End Sub

    ''' <summary>
    ''' Replaces FndStr by RepStr in each checked name with VB Replace, which compares
    ''' case-sensitively by default. Plan 01 with find 01 and replace 02 becomes Plan 02, while find
    ''' PLAN leaves it as it is. Names left unchanged or already taken are skipped and reported, as
    ''' in EdtPre_Click.
    ''' </summary>
    Private Sub EdtRep_Click(sender As Object, e As EventArgs) Handles EdtRep.Click

        Using CmdFrm As New LyoMgrFndRep

            Dim FrmRes As DialogResult = Application.ShowModalDialog(CmdFrm)

            If FrmRes = DialogResult.OK Then

                Dim ExrFlg As Boolean = False

                Using DocLck As DocumentLock = SupExtEditor.ActDoc.LockDocument()
                    Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                        IsInit = True
                        For row As Integer = 0 To PrcGrd.RowCount - 1
                            If PrcGrd(0, row).Value = True Then
                                Dim OldNam As String = CType(PrcGrd(2, row).Value, String)
                                Dim NewNam As String = Replace(OldNam, CmdFrm.FndStr.Text, CmdFrm.RepStr.Text)
                                Dim RenFlg As Boolean = False
                                For Each LogNam As String In SupExtEditor.LayoutList(SupExtEditor.ActEdt)
                                    If LogNam.ToUpper = NewNam.ToUpper Then
                                        RenFlg = True
                                        ExrFlg = True
                                        Exit For
                                    End If
                                Next
                                If Not RenFlg Then
                                    Using LyoMng As LayoutManager = LayoutManager.Current    ' 2015 Support
                                        LyoMng.RenameLayout(OldNam, NewNam)
                                    End Using
                                End If
                            End If
                        Next
                        IsInit = False
                        DbsTrn.Commit()
                    End Using
                End Using

                SelCnt = 0
                ListFill()
                SetButtons()
                SupExtEditor.ActEdt.Regen()

                If ExrFlg = True Then
                    MsgBox("One or more Layouts were not" & vbNewLine & _
                           "renamed because the proposed" & vbNewLine & _
                           "name already existed.", MsgBoxStyle.Exclamation)
                End If

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Renames the checked rows in grid order to prefix, base name, zero-padded counter and suffix.
    ''' The digit count is the RgtSet index plus one: index 2 gives format 000, so start 5, step 10
    ''' and base Sht with no prefix or suffix give Sht005, Sht015 and Sht025.
    ''' </summary>
    Private Sub EdtSeq_Click(sender As Object, e As EventArgs) Handles EdtSeq.Click

        Using CmdFrm As New LyoMgrRenSeq

            Dim FrmRes As DialogResult = Application.ShowModalDialog(CmdFrm)

            If FrmRes = DialogResult.OK Then

                Dim ExrFlg As Boolean = False

                Dim SeqVal As Integer = SupExtStrings.ToInteger(CmdFrm.BegVal.Text)
                Dim IncVal As Integer = SupExtStrings.ToInteger(CmdFrm.IncVal.Text)
                Dim ValFmt As String = StrDup(CmdFrm.RgtSet.SelectedIndex + 1, "0")

                Using DocLck As DocumentLock = SupExtEditor.ActDoc.LockDocument()
                    Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                        IsInit = True
                        For row As Integer = 0 To PrcGrd.RowCount - 1
                            If PrcGrd(0, row).Value = True Then
                                Dim RenFlg As Boolean = False
                                Dim OldNam As String = CType(PrcGrd(2, row).Value, String)
                                Dim NewNam As String = CmdFrm.PreStr.Text & CmdFrm.BasNam.Text & _
                                                       Format(SeqVal, ValFmt) & CmdFrm.SufStr.Text

                                For Each LogNam As String In SupExtEditor.LayoutList(SupExtEditor.ActEdt)
                                    If LogNam.ToUpper = NewNam.ToUpper Then
                                        RenFlg = True
                                        ExrFlg = True
                                        Exit For
                                    End If
                                Next

                                If Not RenFlg Then
                                    Using LyoMng As LayoutManager = LayoutManager.Current ' 2015 Support
                                        LyoMng.RenameLayout(OldNam, NewNam)
                                    End Using
                                End If

                                ' The counter advances even when a name is skipped, so each row
                                ' keeps the number that its position gives it.
                                SeqVal += IncVal

                            End If
                        Next
                        IsInit = False
                        DbsTrn.Commit()
                    End Using
                End Using

                SelCnt = 0
                ListFill()
                SetButtons()
                SupExtEditor.ActEdt.Regen()

                If ExrFlg = True Then
                    MsgBox("One or more Layouts were not" & vbNewLine & _
                           "renamed because the proposed" & vbNewLine & _
                           "name already existed.", MsgBoxStyle.Exclamation)
                End If

            End If

        End Using

    End Sub

    ''' <summary>
    ''' SetTabControl writes the grid's check boxes into each layout's TabSelected before ListFill
    ''' reads them back, so checks made in the grid survive the refresh.
    ''' </summary>
    Private Sub GrdRef_Click(sender As Object, e As EventArgs) Handles GrdRef.Click

        'Get Layout Tab Settings
        SelCnt = 0
        SetTabControl()
        ListFill()
        SetButtons()

    End Sub

    ''' <summary>
    ''' Only the grid cells change here. The layouts' TabSelected values are written later, by
    ''' SetTabControl on refresh, or one row at a time by PrcGrd_CellMouseUp.
    ''' </summary>
    Private Sub LstClr_Click(sender As Object, e As EventArgs) Handles LstClr.Click

        For i = 0 To PrcGrd.RowCount - 1
            PrcGrd(0, i).Value = False
        Next
        SelCnt = 0
        SetButtons()

    End Sub

    Private Sub LstSel_Click(sender As Object, e As EventArgs) Handles LstSel.Click

        For i = 0 To PrcGrd.RowCount - 1
            PrcGrd(0, i).Value = True
        Next
        ' SelCnt becomes the row count, so EdtDel refuses to run until at least one row is
        ' unchecked.
        SelCnt = PrcGrd.RowCount
        SetButtons()

    End Sub

    Private Sub MainForm_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed

        ' Settings are saved when the panel is disposed, and the events Load attached are detached.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoPre", ShoPre.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PreScl", PreScl.Text)

        'Disable Events
        RemoveHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        RemoveHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        RemoveHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        With LayoutManager.Current
            RemoveHandler .LayoutCreated, AddressOf LyoChanged
            RemoveHandler .LayoutRenamed, AddressOf LyoRenamed
            RemoveHandler .LayoutRemoved, AddressOf LyoChanged
            RemoveHandler .LayoutSwitched, AddressOf LyoChanged
            RemoveHandler .LayoutsReordered, AddressOf LyoReordered
        End With
        ' CommandEnded is removed only from open drawings whose fingerprint is in KeyLst.
        For Each Doc As Document In Application.DocumentManager
            If KeyLst.Contains(Doc.Database.FingerprintGuid) Then RemoveHandler Doc.CommandEnded, AddressOf CommandEnded
        Next

    End Sub

    ''' <summary>
    ''' Restores ShoPre and PreScl from the registry, with defaults of unchecked and 1.0, before the
    ''' first fill, so ListFill uses them.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ShoPre.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoPre", False), Boolean)
        PreScl.Text = CType(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PreScl", "1.0"), String)

        'Install Doc Changed Detector
        AddHandler Application.DocumentManager.DocumentCreated, New Bricscad.ApplicationServices.DocumentCollectionEventHandler(AddressOf DocCreated)
        AddHandler Application.DocumentManager.DocumentBecameCurrent, New Bricscad.ApplicationServices.DocumentCollectionEventHandler(AddressOf DocActivated)
        AddHandler Application.DocumentManager.DocumentToBeDestroyed, New Bricscad.ApplicationServices.DocumentCollectionEventHandler(AddressOf DocDestroyed)

        ' Layout events are bound to the LayoutManager current at load. Renames and reorders are
        ' routed through LyoRenamed and LyoReordered only because their event arguments differ.
        With LayoutManager.Current
            AddHandler .LayoutCreated, AddressOf LyoChanged
            AddHandler .LayoutRenamed, AddressOf LyoRenamed
            AddHandler .LayoutRemoved, AddressOf LyoChanged
            AddHandler .LayoutSwitched, AddressOf LyoChanged
            AddHandler .LayoutsReordered, AddressOf LyoReordered
        End With

        ' The drawing already open gets its CommandEnded handler, as later drawings do.
        DocCreated(Nothing, Nothing)
        'Populate
        DocActivated(Nothing, Nothing)
        ' IsInit has been True from field initialisation until here, so layout events and ShoPre
        ' clicks during loading were ignored.
        IsInit = False

    End Sub

    Private Sub MnuRef_Click(sender As Object, e As EventArgs) Handles MnuRef.Click
        GrdRef_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Each ordering button moves grid rows first; LyoGrdOrder then writes the resulting row
    ''' positions back as tab orders.
    ''' </summary>
    Private Sub OrdBot_Click(sender As Object, e As EventArgs) Handles OrdBot.Click
        SupExtDataGrid.MoveRowsToBottom(PrcGrd)
        LyoGrdOrder()
    End Sub

    Private Sub OrdMdn_Click(sender As Object, e As EventArgs) Handles OrdMdn.Click
        SupExtDataGrid.MoveRowsDown(PrcGrd)
        LyoGrdOrder()
    End Sub

    Private Sub OrdMup_Click(sender As Object, e As EventArgs) Handles OrdMup.Click
        SupExtDataGrid.MoveRowsUp(PrcGrd)
        LyoGrdOrder()
    End Sub

    Private Sub OrdTop_Click(sender As Object, e As EventArgs) Handles OrdTop.Click
        SupExtDataGrid.MoveRowsToTop(PrcGrd)
        LyoGrdOrder()
    End Sub

    Private Sub OrdRev_Click(sender As Object, e As EventArgs) Handles OrdRev.Click
        SupExtDataGrid.Reverse(PrcGrd)
        LyoGrdOrder()
    End Sub

    ''' <summary>
    ''' Sorts by the name column as text, so Sheet10 comes before Sheet2, and that order becomes the
    ''' tab order.
    ''' </summary>
    Private Sub OrdSrt_Click(sender As Object, e As EventArgs) Handles OrdSrt.Click
        PrcGrd.Sort(PrcGrd.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
        LyoGrdOrder()
    End Sub

    ''' <summary>
    ''' PSLTSCALE is set to 0 by PlsOff and to 1 by PlsOnn for each checked layout.
    ''' </summary>
    Private Sub PlsOff_Click(sender As Object, e As EventArgs) Handles PlsOff.Click
        PlsProcess(0)
    End Sub

    Private Sub PlsOnn_Click(sender As Object, e As EventArgs) Handles PlsOnn.Click
        PlsProcess(1)
    End Sub

    ''' <summary>
    ''' Stores the name before editing so CellEndEdit knows which layout to rename. Edits in other
    ''' columns leave OldNam unchanged.
    ''' </summary>
    Private Sub PrcGrd_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles PrcGrd.CellBeginEdit

        If e.ColumnIndex = 2 Then
            OldNam = CType(PrcGrd(2, e.RowIndex).Value, String)
        End If

    End Sub

    Private Sub PrcGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit

        If e.ColumnIndex = 2 Then
            ' The new value and OldNam are copied into locals, so the deferred call uses this
            ' edit's names even if OldNam changes before it runs.
            Dim NewNam As Object = PrcGrd(2, e.RowIndex).Value
            Dim RenNam As String = OldNam
            ' The rename waits until the grid has ended its edit: its LayoutRenamed event rebuilds the grid, and
            ' Mono's EndEdit reads the removed current cell after this event.
            BeginInvoke(Sub()
                            RenProcess(RenNam, CType(NewNam, String))
                            ' A rename that was refused or failed leaves the layout under its old
                            ' name, and so does the cell.
                            If SupExtEditor.LayoutList(SupExtEditor.ActEdt).Contains(RenNam) Then PrcGrd(2, e.RowIndex).Value = RenNam
                            SupExtEditor.ActEdt.Regen()
                        End Sub)
        End If

    End Sub

    ''' <summary>
    ''' A click in the check column recounts SelCnt and stores the clicked row's state directly in
    ''' its layout's TabSelected. The layout is found through the ObjectId kept in the row's Tag.
    ''' Header clicks (row index -1) are ignored.
    ''' </summary>
    Private Sub PrcGrd_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles PrcGrd.CellMouseUp

        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            SelCnt = 0
            ' EndEdit commits the pending check-box edit. Without it, the clicked cell still holds
            ' its old value, and both the count and TabSelected would lag one click behind.
            PrcGrd.EndEdit()

            For row As Integer = 0 To PrcGrd.RowCount - 1
                If PrcGrd(0, row).Value = True Then
                    SelCnt += 1
                End If
            Next

            Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
                Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                    ' ObjectId.GetObject opens the layout through the transaction just started,
                    ' which the commit then saves.
                    Dim LyoObj As Layout = CType(PrcGrd.Rows(e.RowIndex).Tag, ObjectId).GetObject(OpenMode.ForWrite)
                    LyoObj.TabSelected = CType(PrcGrd(0, e.RowIndex).Value, Boolean)
                    DbsTrn.Commit()
                End Using
            End Using

            SetButtons()
        End If

    End Sub

    ''' <summary>
    ''' Makes each checked layout current in turn and opens the plot preview through the host
    ''' application's COM object. That object is found with the ProgID that
    ''' SupExtEditor.ComAppString returns, and the call is late-bound. The layout that was current
    ''' beforehand is restored at the end.
    ''' </summary>
    Private Sub PltPre_Click(sender As Object, e As EventArgs) Handles PltPre.Click
        Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using LyoMng As LayoutManager = LayoutManager.Current  ' 2015 Support
                Dim CurLyo As String = LyoMng.CurrentLayout
                ' IsInit keeps LayoutSwitched from rebuilding the grid while this loop switches
                ' layouts and reads rows by index.
                IsInit = True
                For i = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, i).Value = True Then
                        OldNam = CType(PrcGrd(2, i).Value, String)
                        LyoMng.CurrentLayout = OldNam
                        ' The COM application is looked up again for each layout, and the
                        ' reference is dropped after each preview.
                        Dim AcdApp As Object = System.Runtime.InteropServices.Marshal.GetActiveObject(SupExtEditor.ComAppString(SupExtEditor.ActEdt))
                        AcdApp.ActiveDocument.Plot.DisplayPlotPreview(1)
                        AcdApp = Nothing
                    End If
                Next
                IsInit = False
                LyoMng.CurrentLayout = CurLyo
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Plots each checked layout to its configured device by the same COM route. A failure is
    ''' echoed with the layout name and the loop goes on; DoEvents runs pending messages before and
    ''' after each plot.
    ''' </summary>
    Private Sub PltPlt_Click(sender As Object, e As EventArgs) Handles PltPlt.Click
        Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using LyoMng As LayoutManager = LayoutManager.Current '2015
                Dim CurLyo As String = LyoMng.CurrentLayout
                IsInit = True
                For i = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, i).Value = True Then
                        OldNam = CType(PrcGrd(2, i).Value, String)

                        'Process Plot
                        LyoMng.CurrentLayout = OldNam
                        Try
                            SupGenSystem.DoEvents()
                            Dim AcdApp As Object = System.Runtime.InteropServices.Marshal.GetActiveObject(SupExtEditor.ComAppString(SupExtEditor.ActEdt))
                            AcdApp.ActiveDocument.Plot.PlotToDevice()
                            AcdApp = Nothing
                            SupGenSystem.DoEvents()
                        Catch ex As System.Exception
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Plotting Layout [" & OldNam & "]", True)
                        End Try
                    End If
                Next
                IsInit = False
                LyoMng.CurrentLayout = CurLyo
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Offers the PlotConfigurationName of every entry in the plot settings dictionary, sorted, and
    ''' copies the chosen entry's settings into each checked layout with CopyFrom. If the dictionary
    ''' is empty, a message is shown instead.
    ''' </summary>
    Private Sub PltSet_Click(sender As Object, e As EventArgs) Handles PltSet.Click

        Dim SetLst As List(Of String) = New List(Of String)
        Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim SetDic As DBDictionary = SupExtDatabase.ActDbs.PlotSettingsDictionaryId.GetObject(OpenMode.ForRead)
            For Each SetEnt As System.Collections.DictionaryEntry In SetDic
                Dim SetMdl As PlotSettings = DbsTrn.GetObject(CType(SetEnt.Value, ObjectId), OpenMode.ForRead)
                SetLst.Add(SetMdl.PlotConfigurationName)
            Next
            If SetLst.Count > 0 Then
                SetLst.Sort()
                Dim CurSet As String = GenSelectMod.SelectItem("Select Setup", SupExtStrings.ToDictionary(SetLst, ""), False)
                If SupExtStrings.IsValid(CurSet) Then
                    ' The first entry in dictionary order whose configuration name matches is
                    ' applied, and Exit For ends the search, so when two entries share that name
                    ' only the first is used.
                    For Each SetEnt As System.Collections.DictionaryEntry In SetDic
                        Dim SetMdl As PlotSettings = DbsTrn.GetObject(CType(SetEnt.Value, ObjectId), OpenMode.ForRead)
                        If SetMdl.PlotConfigurationName = CurSet Then
                            Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
                                Using LyoMng As LayoutManager = LayoutManager.Current ' 2015 Support
                                    IsInit = True
                                    For i = 0 To PrcGrd.RowCount - 1
                                        If PrcGrd(0, i).Value = True Then
                                            OldNam = CType(PrcGrd(2, i).Value, String)
                                            Dim LyoPtr As ObjectId = LyoMng.GetLayoutId(OldNam)
                                            Dim LyoMdl As Layout = DbsTrn.GetObject(LyoPtr, OpenMode.ForWrite)
                                            LyoMdl.CopyFrom(SetMdl)
                                        End If
                                    Next
                                    IsInit = False
                                    Exit For
                                End Using
                            End Using
                        End If
                    Next
                End If
            Else
                MsgBox("No Plot Setups Found!", MsgBoxStyle.Exclamation, "ToolPac Layout Manager")
            End If
            ' The commit saves the layouts changed by CopyFrom; when nothing was chosen, it
            ' commits an unchanged transaction.
            DbsTrn.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Acts on the row of the grid's current cell, not on the check boxes; with no current cell
    ''' nothing happens.
    ''' </summary>
    Private Sub SetCur_Click(sender As Object, e As EventArgs) Handles SetCur.Click
        If PrcGrd.CurrentCell IsNot Nothing Then
            OldNam = CType(PrcGrd(2, PrcGrd.CurrentCell.RowIndex).Value, String)
            Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
                LayoutManager.Current.CurrentLayout = OldNam        ' 2015 Support
            End Using
        End If
    End Sub

    ''' <summary>
    ''' ListFill always loads thumbnails into the grid; ShoPre only decides whether the column is
    ''' visible and whether rows are sized to the images.
    ''' </summary>
    Private Sub ShoPre_Click(sender As Object, e As EventArgs) Handles ShoPre.Click
        If Not IsInit Then
            PrcGrd.Columns("ColPre").Visible = ShoPre.Checked
            ListFill()
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Re-evaluates field text in every entity of each checked layout's paper-space block, inside
    ''' one transaction.
    ''' </summary>
    Private Sub UpdFld_Click(sender As Object, e As EventArgs) Handles UpdFld.Click
        Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                Dim LyoDic As DBDictionary = DbsTrn.GetObject(SupExtDatabase.ActDbs.LayoutDictionaryId, OpenMode.ForRead)
                IsInit = True
                For i As Integer = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, i).Value = True Then

                        OldNam = CType(PrcGrd(2, i).Value, String)
                        LyoObj = DbsTrn.GetObject(LyoDic(OldNam), OpenMode.ForRead)

                        'GetEntityList                        
                        For Each EntPtr As ObjectId In CType(DbsTrn.GetObject(LyoObj.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                            ' Entities are opened for write, including those on locked layers
                            ' (last argument), but erased ones are not opened.
                            Dim EntTmp As Entity = DbsTrn.GetObject(EntPtr, OpenMode.ForWrite, False, True)
                            '** Update Regular Fields
                            If EntTmp.HasFields Then
                                ' Field text is reached through the entity's extension dictionary,
                                ' then its ACAD_FIELD dictionary and the TEXT entry; only that
                                ' entry is evaluated.
                                Dim EntDic As DBDictionary = DbsTrn.GetObject(EntTmp.ExtensionDictionary, OpenMode.ForRead)
                                Dim FldDic As DBDictionary = DbsTrn.GetObject(EntDic.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                                Dim FldObj As Teigha.DatabaseServices.Field = DbsTrn.GetObject(FldDic.GetAt("TEXT"), OpenMode.ForWrite)
                                EntTmp.Visible = False
                                FldObj.Evaluate()
                                EntTmp.Visible = True
                            End If
                        Next
                    End If
                Next
                IsInit = False
                DbsTrn.Commit()

            End Using
        End Using
    End Sub

    Private Sub VptLok_Click(sender As Object, e As EventArgs) Handles VptLok.Click
        VptProcess(True)
    End Sub

    Private Sub VptUnl_Click(sender As Object, e As EventArgs) Handles VptUnl.Click
        VptProcess(False)
    End Sub

    Private Sub ZomAll_Click(sender As Object, e As EventArgs) Handles ZomAll.Click
        ZomProcess("A")
    End Sub

    Private Sub ZomExt_Click(sender As Object, e As EventArgs) Handles ZomExt.Click
        ZomProcess("E")
    End Sub

#End Region

#Region " Doc Changed Events "

    ''' <summary>
    ''' After the LAYOUT_CONTROL command, the grid's check boxes are read back from the layouts'
    ''' TabSelected values.
    ''' </summary>
    Private Sub CommandEnded(sender As Object, e As Bricscad.ApplicationServices.CommandEventArgs)
        If e.GlobalCommandName = "LAYOUT_CONTROL" Then
            GetTabControl()
        End If
    End Sub

    ''' <summary>
    ''' A drawing switch rebuilds the grid from the newly current drawing's layouts. Load calls this
    ''' with Nothing arguments for the first fill.
    ''' </summary>
    Private Sub DocActivated(sender As Object, e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)
        'Load Layout List
        ListFill()
        SetButtons()
    End Sub

    ''' <summary>
    ''' Removes the CommandEnded hook and the KeyLst entry for the drawing that
    ''' SupExtDatabase.ActDbs and SupExtEditor.ActDoc return at the moment this runs.
    ''' </summary>
    Private Sub DocDestroyed(sender As Object, e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)
        If KeyLst.Contains(SupExtDatabase.ActDbs.FingerprintGuid) Then
            RemoveHandler SupExtEditor.ActDoc.CommandEnded, AddressOf CommandEnded
            KeyLst.Remove(SupExtDatabase.ActDbs.FingerprintGuid)
        End If
    End Sub

    ''' <summary>
    ''' Hooks CommandEnded once per drawing, keyed by FingerprintGuid; a repeated call for the same
    ''' drawing adds nothing.
    ''' </summary>
    Private Sub DocCreated(sender As Object, e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)
        If Not KeyLst.Contains(SupExtDatabase.ActDbs.FingerprintGuid) Then
            AddHandler SupExtEditor.ActDoc.CommandEnded, AddressOf CommandEnded
            KeyLst.Add(SupExtDatabase.ActDbs.FingerprintGuid)
        End If
    End Sub

#End Region

#Region " Edit Sub(s) "

    ''' <summary>
    ''' Sentence case uppercases only the first letter, so FLOOR PLAN becomes Floor plan; title case
    ''' uses ProperCase, so floor PLAN becomes Floor Plan. Each rename takes its own lock, and the
    ''' grid cell is updated in place instead of refilling the grid.
    ''' </summary>
    Private Sub EdtCasProcess(CasOpt As String)

        Dim ChgFlg As Boolean = False

        IsInit = True
        For row As Integer = 0 To PrcGrd.RowCount - 1
            If PrcGrd(0, row).Value = True Then
                Dim NewNam As String = ""                       'Reset Layout
                Dim OldNam As String = CType(PrcGrd(2, row).Value, String)
                Select Case CasOpt                          'Change Letter case
                    Case "U"
                        NewNam = StrConv(OldNam, VbStrConv.Uppercase)               'To Upper
                    Case "L"
                        NewNam = StrConv(OldNam, VbStrConv.Lowercase)               'To Lower
                    Case "S"
                        NewNam = OldNam.Substring(0, 1).ToUpper & OldNam.Substring(1).ToLower     'Sentence
                    Case "T"
                        NewNam = StrConv(OldNam, VbStrConv.ProperCase)              'Title Case
                End Select
                Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
                    LayoutManager.Current.RenameLayout(OldNam, NewNam)      ' 2015 Support
                    ChgFlg = True
                End Using
                PrcGrd(2, row).Value = NewNam
            End If
        Next
        ' IsInit has kept LayoutRenamed from rebuilding the grid, so rows and checks stay as they
        ' are, and only Regen follows.
        IsInit = False

        If ChgFlg Then
            SupExtEditor.ActEdt.Regen()
        End If

    End Sub

#End Region

#Region " List View Methods "

    ''' <summary>
    ''' Copies each layout's TabSelected into the check box of the row with exactly the same name.
    ''' Model is skipped, and layouts without a row are ignored.
    ''' </summary>
    Private Sub GetTabControl()

        Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim LyoDic As DBDictionary = SupExtDatabase.ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead)
            For Each LyoEnt As System.Collections.DictionaryEntry In LyoDic

                'Get Layout
                Dim LyoObj As Layout = DbsTrn.GetObject(CType(LyoEnt.Value, ObjectId), OpenMode.ForRead)

                'Get TabSelect Status
                If LyoObj.LayoutName.ToUpper <> "MODEL" Then
                    IsInit = True
                    For row As Integer = 0 To PrcGrd.RowCount - 1
                        If PrcGrd(2, row).Value = LyoObj.LayoutName Then
                            PrcGrd(0, row).Value = LyoObj.TabSelected
                            Exit For
                        End If
                    Next
                    IsInit = False
                End If
            Next
        End Using
        SupGenSystem.DoEvents()

    End Sub

    Private Sub ListFill()

        ' SelCnt restarts at zero and grows by one for each layout whose TabSelected is set.
        PrcGrd.Rows.Clear()
        SelCnt = 0

        'Set Scale
        Dim ImgScl As Double = SupExtStrings.ToDouble(PreScl.Text)

        'Get Layouts
        Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim LyoDic As DBDictionary = SupExtDatabase.ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead)
            For Each LyoEnt As System.Collections.DictionaryEntry In LyoDic

                'Get Layout
                Dim LyoObj As Layout = DbsTrn.GetObject(CType(LyoEnt.Value, ObjectId), OpenMode.ForRead)

                'Ignore Model
                If LyoObj.LayoutName.ToUpper <> "MODEL" Then
                    Dim RszBmp As Bitmap = Nothing
                    Try
                        RszBmp = LyoObj.Thumbnail
                        ' A PreScl of 0.5 turns a 180x120 thumbnail into 90x60; a scale of exactly
                        ' 1 keeps the original bitmap.
                        If Not ImgScl.Equals(1) Then
                            Dim BmpObj As New Bitmap(CType(RszBmp.Width * ImgScl, Int32), CType(RszBmp.Height * ImgScl, Int32))
                            Using GrdObj As Graphics = Graphics.FromImage(BmpObj)
                                GrdObj.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                                GrdObj.DrawImage(RszBmp, New Rectangle(0, 0, BmpObj.Width, BmpObj.Height), _
                                                 0, 0, RszBmp.Width, RszBmp.Height, GraphicsUnit.Pixel)
                            End Using
                            RszBmp.Dispose()
                            RszBmp = BmpObj
                        End If
                    Catch ex As System.Exception

                    End Try

                    'Store Data
                    Dim idx As Integer = PrcGrd.Rows.Add(LyoObj.TabSelected, Format(LyoObj.TabOrder, "000"), LyoObj.LayoutName, RszBmp)
                    SelCnt += IIf(LyoObj.TabSelected = True, 1, 0)
                    ' The row Tag keeps the layout's ObjectId so PrcGrd_CellMouseUp can open the
                    ' layout without a name lookup.
                    PrcGrd.Rows(idx).Tag = LyoObj.ObjectId()

                    ' The preview column widens to the widest thumbnail, and each row takes its
                    ' image's height; with ShoPre off, rows keep the default height.
                    If ShoPre.Checked AndAlso RszBmp IsNot Nothing Then
                        PrcGrd.Columns("ColPre").Width = Math.Max(PrcGrd.Columns("ColPre").Width, RszBmp.Width)
                        PrcGrd.Rows(idx).Height = RszBmp.Height
                    End If
                End If

            Next
        End Using
        SupGenSystem.DoEvents()

        PrcGrd.Sort(PrcGrd.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        ' The current layout's row is selected, and the grid scrolls to the current cell only if
        ' one is set.
        PrcGrd.CurrentCell = Nothing
        Using LyoMng As LayoutManager = LayoutManager.Current
            'Select Current Layout
            IsInit = True
            For i As Integer = 0 To PrcGrd.RowCount - 1
                If PrcGrd(2, i).Value = LyoMng.CurrentLayout Then
                    PrcGrd.Rows(i).Selected = True
                    If PrcGrd.CurrentCell IsNot Nothing Then PrcGrd.FirstDisplayedCell = PrcGrd.CurrentCell
                    Exit For
                End If
            Next
            IsInit = False
        End Using
    End Sub

    ''' <summary>
    ''' Any layout create, remove, switch, rename or reorder refreshes the grid, except while IsInit
    ''' is True.
    ''' </summary>
    Private Sub LyoChanged(sender As Object, e As LayoutEventArgs)
        If Not IsInit Then
            ListFill()
            SetButtons()
        End If
    End Sub

    Private Sub LyoRenamed(sender As Object, e As LayoutRenamedEventArgs)
        LyoChanged(Nothing, Nothing)
    End Sub

    Private Sub LyoReordered(sender As Object, e As EventArgs)
        LyoChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Returns the names of the checked rows in grid order; CreCpy_Click takes its source from the
    ''' first one.
    ''' </summary>
    Private Function LyoGrdSelected() As List(Of String)

        LyoGrdSelected = New List(Of String)
        IsInit = True
        For row As Integer = 0 To PrcGrd.RowCount - 1
            If PrcGrd(0, row).Value = True Then
                LyoGrdSelected.Add(CType(PrcGrd(2, row).Value, String))
            End If
        Next
        IsInit = False

    End Function

    ''' <summary>
    ''' Returns the index of the first checked row, or -1 when no row is checked.
    ''' </summary>
    Private Function LyoGrdChecked() As Integer
        LyoGrdChecked = -1
        IsInit = True
        For row As Integer = 0 To PrcGrd.RowCount - 1
            If PrcGrd(0, row).Value = True Then
                LyoGrdChecked = row
                Exit For
            End If
        Next
        IsInit = False
    End Function

    ''' <summary>
    ''' Writes each row's position as its TabOrder, counting from one: rows B, A, C give B 1, A 2
    ''' and C 3, and the tab-order cells become 001, 002 and 003. All checks and SelCnt are cleared
    ''' in the grid only.
    ''' </summary>
    Private Sub LyoGrdOrder()
        Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                Dim LyoDic As DBDictionary = SupExtDatabase.ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead)
                IsInit = True
                For Ndx As Integer = 0 To PrcGrd.RowCount - 1
                    PrcGrd(0, Ndx).Value = False
                    PrcGrd(1, Ndx).Value = Format(Ndx + 1, "000")
                    OldNam = CType(PrcGrd(2, Ndx).Value, String)
                    ' Layouts are found by name through the layout dictionary's indexer.
                    LyoObj = DbsTrn.GetObject(LyoDic(OldNam), OpenMode.ForWrite)
                    LyoObj.TabOrder = Ndx + 1
                Next
                SelCnt = 0
                SetButtons()
                IsInit = False
                DbsTrn.Commit()
                SupExtEditor.ActEdt.Regen()
            End Using
        End Using
    End Sub

#End Region

#Region " Utility Function(s) "

    ''' <summary>
    ''' Sets PSLTSCALE to SetVal while each checked layout is current, then makes the previously
    ''' current layout current again.
    ''' </summary>
    Private Sub PlsProcess(SetVal As Integer)
        Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using LyoMng As LayoutManager = LayoutManager.Current   ' 2015 Support
                Dim CurLyo As String = LyoMng.CurrentLayout
                IsInit = True
                For Ndx As Integer = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, Ndx).Value = True Then
                        OldNam = CType(PrcGrd(2, Ndx).Value, String)
                        LyoMng.CurrentLayout = OldNam
                        Application.SetSystemVariable("PSLTSCALE", CType(SetVal, String))
                    End If
                Next
                IsInit = False
                LyoMng.CurrentLayout = CurLyo
            End Using
        End Using
    End Sub

    Private Sub PreScl_Click(sender As Object, e As EventArgs) Handles PreScl.Click
    End Sub

    ''' <summary>
    ''' Renames only when both names are non-empty and differ by more than letter case, so Plan to
    ''' PLAN is ignored. A rename that throws shows a message and leaves the name as it was; callers
    ''' regenerate afterwards.
    ''' </summary>
    Private Sub RenProcess(OldNam As String, NewNam As String)

        If SupExtStrings.IsValid(OldNam) AndAlso SupExtStrings.IsValid(NewNam) AndAlso NewNam.ToUpper <> OldNam.ToUpper Then
            Using LyoMng As LayoutManager = LayoutManager.Current  ' 2015 Support
                Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
                    Try
                        LyoMng.RenameLayout(OldNam, NewNam)
                    Catch ex As System.Exception
                        MsgBox("Error Renaming Layout", MsgBoxStyle.Exclamation, "ToolPac")
                    End Try
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' With no checked rows, every command listed is disabled. One checked row enables all of them,
    ''' including rename; more than one enables all but rename. OrdRev is set only in the enabling
    ''' branch, and the other ordering and create buttons are not touched here.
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
    ''' Works the opposite way to GetTabControl: writes each row's check into its layout's
    ''' TabSelected, matching by exact name and skipping Model, then commits and regenerates.
    ''' </summary>
    Private Sub SetTabControl()

        Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
        Using DbsTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim LyoDic As DBDictionary = SupExtDatabase.ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead)
            For Each LyoEnt As System.Collections.DictionaryEntry In LyoDic

                'Get Layout
                Dim LyoObj As Layout = DbsTrn.GetObject(CType(LyoEnt.Value, ObjectId), OpenMode.ForWrite)

                'Get TabSelect Status
                If LyoObj.LayoutName.ToUpper <> "MODEL" Then
                    IsInit = True
                    For row As Integer = 0 To PrcGrd.RowCount - 1
                        If PrcGrd(2, row).Value = LyoObj.LayoutName Then
                            LyoObj.TabSelected = CType(PrcGrd(0, row).Value, Boolean)
                            Exit For
                        End If
                    Next
                    IsInit = False
                End If
            Next
            DbsTrn.Commit()
        End Using
        End Using
        SupExtEditor.ActEdt.Regen()

    End Sub

    ''' <summary>
    ''' Sets Locked on every viewport in each checked layout's paper-space block. Entities are
    ''' opened even on locked layers, so the layer is tested with GenOther.LayerLockedX, and
    ''' viewports on locked layers are left unchanged and reported.
    ''' </summary>
    Private Sub VptProcess(LokVal As Boolean)

        Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()

            'Get Database
            Dim DbcObj As Database = Application.DocumentManager.MdiActiveDocument.Database

            Using DbsTrn As Transaction = DbcObj.TransactionManager.StartTransaction
                Dim LyoDic As DBDictionary = DbsTrn.GetObject(DbcObj.LayoutDictionaryId, OpenMode.ForRead)
                IsInit = True
                For Ndx As Integer = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, Ndx).Value = True Then
                        OldNam = CType(PrcGrd(2, Ndx).Value, String)
                        LyoObj = DbsTrn.GetObject(LyoDic(OldNam), OpenMode.ForRead)

                        'GetEntityList
                        For Each EntPtr As ObjectId In CType(DbsTrn.GetObject(LyoObj.BlockTableRecordId, OpenMode.ForRead), BlockTableRecord)
                            Dim EntTmp As Entity = DbsTrn.GetObject(EntPtr, OpenMode.ForWrite, False, True)

                            'Update viewports
                            If TypeOf EntTmp Is Viewport Then
                                Dim VptTmp As Viewport = CType(EntTmp, Viewport)

                                If Not GenOther.LayerLockedX(VptTmp.Layer) Then
                                    VptTmp.Locked = LokVal
                                Else
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                                            "DS> Cannot change viewport, layer " & VptTmp.Layer & " is locked!", True)
                                End If

                            End If
                        Next

                    End If
                Next
                IsInit = False
                DbsTrn.Commit()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Makes each checked layout current and zooms it to all (A) or to extents (E), then restores
    ''' the previously current layout. Any other letter only switches layouts.
    ''' </summary>
    Private Sub ZomProcess(ZomTyp As String)
        Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()
            Using LyoMng As LayoutManager = LayoutManager.Current      ' 2015 Support
                Dim CurLyo As String = LyoMng.CurrentLayout
                IsInit = True
                For i = 0 To PrcGrd.RowCount - 1
                    If PrcGrd(0, i).Value = True Then
                        OldNam = CType(PrcGrd(2, i).Value, String)
                        LyoMng.CurrentLayout = OldNam
                        Select Case ZomTyp
                            Case "A"
                                SupExtEditor.ZoomAll(SupExtEditor.ActEdt)
                            Case "E"
                                SupExtEditor.ZoomExtents(SupExtEditor.ActEdt)
                        End Select
                    End If
                Next
                IsInit = False
                LyoMng.CurrentLayout = CurLyo
            End Using
        End Using
    End Sub

#End Region

End Class
