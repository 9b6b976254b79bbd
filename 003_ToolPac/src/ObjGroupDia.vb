' Lists the drawing's groups in a grid and edits them inside a single transaction. The transaction
' starts when the form loads, and only Accept commits it; the closing handler disposes it, so a
' close without commit drops the edits made through it. The Shown handler fills the grid and
' stores each group's dictionary key in ColKey, so that a rename typed into ColNam can still find
' the group. Edits to the name, selectable and description cells are written straight to the group
' objects. A side list shows the current group's members as "handle TypeName" strings, which can
' be reordered and written back as the group order and the draw order. Backup, restore, ungroup,
' select, mark and zoom go to ObjGroupCom, and every call except mark gets the shared database and
' transaction.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class ObjGroupDia
    ''' <summary>
    ''' PICKSTYLE as it was when the form loaded, so Cancel can undo any live change made through
    ''' GrpVar.
    ''' </summary>
    Dim OrgPsv As Integer = 0
    ''' <summary>
    ''' Stays True until the Load handler has set the checkbox and combo values, so their change
    ''' handlers do not write registry-driven values back to PICKSTYLE or the grid.
    ''' </summary>
    Dim IsLoad As Boolean = True
    ''' <summary>
    ''' While True, GrpGrd_CurrentCellChanged does nothing. It is raised around programmatic row
    ''' adds so the member list is not rebuilt for each half-filled row.
    ''' </summary>
    Dim IsInit As Boolean = True
    Dim DatBas As Autodesk.AutoCAD.DatabaseServices.Database = Nothing
    ''' <summary>
    ''' The one transaction every handler reads and writes through; it lives from Load until
    ''' FormClosing.
    ''' </summary>
    Dim TrnAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
    ''' <summary>
    ''' The entity last highlighted from the member list. It is unhighlighted when another is picked
    ''' and when the form closes.
    ''' </summary>
    Dim CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity = Nothing
    ''' <summary>
    ''' Used both as the registry subkey for saved options and as the help topic passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "ObjGrpMgr"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Committing here is the only point at which grid edits become permanent; PICKSTYLE keeps
        ' any value chosen in GrpVar.
        TrnAct.Commit()
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' GrpVar writes PICKSTYLE immediately, so Cancel must put back the value captured at load.
        ' The transaction is left uncommitted and is disposed in FormClosing.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("PICKSTYLE", OrgPsv)
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub FndNam_Click(sender As Object, e As EventArgs) Handles FndNam.Click
        ' The form is disabled while ObjGroupCom works so grid clicks cannot interleave with it.
        Enabled = False
        Dim lst As List(Of String) = ObjGroupCom.ObjGroupOwners(DatBas, TrnAct)
        ' Existing selection is cleared first, so the grid ends up selecting exactly the rows
        ' whose names match the returned list.
        For int = 0 To GrpGrd.RowCount - 1
            GrpGrd.Rows(int).Selected = False
        Next
        If lst.Count > 0 Then
            For Each str As String In lst
                For int = 0 To GrpGrd.RowCount - 1
                    ' A name that appears in no row is simply skipped.
                    If GrpGrd.Item("ColNam", int).Value = str Then
                        GrpGrd.Rows(int).Selected = True
                    End If
                Next
            Next
        End If
        Enabled = True
    End Sub

    Private Sub GrpAll_Click(sender As Object, e As EventArgs) Handles GrpAll.Click
        For int = 0 To GrpGrd.RowCount - 1
            GrpGrd.Rows(int).Selected = True
        Next
    End Sub


    Private Sub GrpBak_Click(sender As Object, e As EventArgs) Handles GrpBak.Click
        Enabled = False
        ObjGroupCom.ObjGroupBackup(DatBas, TrnAct)
        Enabled = True
    End Sub

    Private Sub GrpDel_Click(sender As Object, e As EventArgs) Handles GrpDel.Click
        ' With nothing selected the user gets a warning and no group is touched.
        If GrpGrd.SelectedRows.Count > 0 Then
            Enabled = False
            Dim lst As New List(Of DataGridViewRow)
            For Each row As DataGridViewRow In GrpGrd.SelectedRows
                ' The group is addressed by the displayed name, so this depends on ColNam matching
                ' the dictionary key, which CellEndEdit maintains by reverting a failed rename.
                Dim str As String = CStr(GrpGrd.Item("ColNam", row.Index).Value)
                ObjGroupCom.ObjGroupUngroup(DatBas, TrnAct, str)
                lst.Add(row)
            Next
            ' Rows are collected during the loop and removed afterwards, so the SelectedRows
            ' collection being enumerated does not change underneath it.
            lst.Reverse()
            For Each row As DataGridViewRow In lst
                GrpGrd.Rows.Remove(row)
            Next
            Enabled = True
        Else
            MsgBox("Select one or more rows before clicking delete.", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub GrpGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles GrpGrd.CellEndEdit
        Select Case e.ColumnIndex
            ' ColKey holds the name the group had before the edit, and ColNam holds what the user
            ' typed. If they are equal nothing is written.
            Case GrpGrd.Columns("ColNam").Index
                Dim key As String = CStr(GrpGrd.Item("ColKey", e.RowIndex).Value)
                Dim nam As String = CStr(GrpGrd.Item("ColNam", e.RowIndex).Value)
                If nam <> key Then
                    Using DctGrp As Autodesk.AutoCAD.DatabaseServices.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
                        ' A name already in the group dictionary is rejected with a message, and
                        ' the cell keeps the typed text.
                        If Not DctGrp.Contains(nam) Then
                            Try
                                ' "*" skips validation because it is the name GrpNew uses for a
                                ' new anonymous group. Any other text must pass the symbol-name
                                ' check, which throws into the Catch below.
                                If nam <> "*" Then Autodesk.AutoCAD.DatabaseServices.SymbolUtilityServices.ValidateSymbolName(nam, False)
                                Using EntGrp As Autodesk.AutoCAD.DatabaseServices.Group = TrnAct.GetObject(DctGrp.Item(key), OpenMode.ForWrite)
                                    EntGrp.Name = nam
                                    ' After the rename, both cells and the anonymous flag are
                                    ' refreshed from the group itself, so ColKey now tracks the
                                    ' new dictionary key.
                                    GrpGrd.Item("ColKey", e.RowIndex).Value = EntGrp.Name
                                    GrpGrd.Item("ColNam", e.RowIndex).Value = EntGrp.Name
                                    GrpGrd.Item("ColAno", e.RowIndex).Value = EntGrp.IsAnonymous
                                End Using
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                ' On an invalid name the displayed name goes back to the old key,
                                ' so later lookups by ColNam still find the group.
                                GrpGrd.Item("ColNam", e.RowIndex).Value = key
                                MsgBox("Invalid Group Name", MsgBoxStyle.Exclamation, Text)
                            End Try
                        Else
                            MsgBox("Group Name Already Exists", MsgBoxStyle.Exclamation, Text)
                        End If
                    End Using
                End If
            ' The checkbox value is committed immediately by CurrentCellDirtyStateChanged, so
            ' reading it here gives the new state.
            Case GrpGrd.Columns("ColSel").Index
                Dim key As String = CStr(GrpGrd.Item("ColKey", e.RowIndex).Value)
                Using DctGrp As Autodesk.AutoCAD.DatabaseServices.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
                    Using EntGrp As Autodesk.AutoCAD.DatabaseServices.Group = TrnAct.GetObject(DctGrp.Item(key), OpenMode.ForWrite)
                        EntGrp.Selectable = CBool(GrpGrd.Item("ColSel", e.RowIndex).Value)
                    End Using
                End Using
            Case GrpGrd.Columns("ColDes").Index
                Dim key As String = CStr(GrpGrd.Item("ColKey", e.RowIndex).Value)
                Using DctGrp As Autodesk.AutoCAD.DatabaseServices.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
                    Using EntGrp As Autodesk.AutoCAD.DatabaseServices.Group = TrnAct.GetObject(DctGrp.Item(key), OpenMode.ForWrite)
                        EntGrp.Description = CStr(GrpGrd.Item("ColDes", e.RowIndex).Value)
                    End Using
                End Using
        End Select
    End Sub

    Private Sub GrpNon_Click(sender As Object, e As EventArgs) Handles GrpNon.Click
        For int = 0 To GrpGrd.RowCount - 1
            GrpGrd.Rows(int).Selected = False
        Next
    End Sub

    Private Sub GrpRes_Click(sender As Object, e As EventArgs) Handles GrpRes.Click
        Enabled = False
        ' The form is hidden while ObjGroupRestore runs, and the grid is then topped up from the
        ' dictionary.
        Hide()
        ObjGroupCom.ObjGroupRestore(DatBas, TrnAct)
        Using DctGrp As Autodesk.AutoCAD.DatabaseServices.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead)
            ' Only groups whose name is not already in the grid get a row, so restoring twice does
            ' not duplicate rows. Groups that are not accessible are skipped, as at load.
            For Each Grp As DictionaryEntry In DctGrp
                Using EntGrp As Autodesk.AutoCAD.DatabaseServices.Group = TrnAct.GetObject(Grp.Value, OpenMode.ForRead)
                    If Not EntGrp.IsNotAccessible Then
                        Dim Lik As Boolean = False
                        For int = 0 To GrpGrd.RowCount - 1
                            If GrpGrd.Rows(int).Cells("ColNam").Value = EntGrp.Name Then Lik = True
                        Next
                        If Not Lik Then
                            ' IsInit brackets the add so the member list is not rebuilt for the
                            ' partial row.
                            IsInit = True
                            ' Values are passed positionally in the grid's column order. ColKey is
                            ' set again by name below.
                            GrpGrd.Rows.Add(EntGrp.Name, EntGrp.Name, EntGrp.IsAnonymous, EntGrp.Selectable, EntGrp.NumEntities, EntGrp.Description)
                            If Not IncUnn.Checked Then
                                ' Anonymous groups get a row but stay hidden while "include
                                ' unnamed" is off, so IncUnn can reveal them later without
                                ' reloading.
                                If EntGrp.IsAnonymous Then GrpGrd.Rows(GrpGrd.RowCount - 1).Visible = False
                            End If
                            GrpGrd.Item("ColKey", GrpGrd.RowCount - 1).Value = EntGrp.Name
                            IsInit = False
                        End If
                    End If
                End Using
            Next
        End Using
        Enabled = True
        Show()
    End Sub

    Private Sub GrpGrd_CurrentCellChanged(sender As Object, e As EventArgs) Handles GrpGrd.CurrentCellChanged
        ' The member list is rebuilt only after loading, only when the member panel is open, and
        ' only for exactly one selected row.
        If IsInit = False Then
            If SplCon.Panel2Collapsed = False Then
                If GrpGrd.SelectedRows.Count = 1 Then
                    If Not GrpGrd.CurrentCell Is Nothing Then
                        OrdLst.Items.Clear()
                        Dim OidCol As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                        Dim StrNam As String = CStr(GrpGrd.Item("ColNam", GrpGrd.CurrentCell.RowIndex).Value)
                        ' These opens go through ObjectId.GetObject, which uses the database's top
                        ' transaction, that is TrnAct while the form is open.
                        Dim DctGrp As Autodesk.AutoCAD.DatabaseServices.DBDictionary = DatBas.GroupDictionaryId.GetObject(OpenMode.ForRead)
                        Dim EntGrp As Autodesk.AutoCAD.DatabaseServices.Group = DctGrp.Item(StrNam).GetObject(OpenMode.ForRead)
                        Dim Oids As ObjectId() = EntGrp.GetAllEntityIds()
                        For Each Oid As ObjectId In Oids
                            Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = Oid.GetObject(OpenMode.ForRead)
                            ' Each entry is "<handle as decimal> <type name>", for example "419
                            ' Line". The order list handlers split on the space and read the first
                            ' token back as a handle.
                            OrdLst.Items.Add(Ent.ObjectId.Handle.Value & " " & Ent.GetType.Name)
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub GrpGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles GrpGrd.CurrentCellDirtyStateChanged
        ' Committing on every dirty change makes a checkbox click store its value at once rather
        ' than when the cell loses focus.
        If GrpGrd.IsCurrentCellDirty Then GrpGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub GrpMrk_Click(sender As Object, e As EventArgs) Handles GrpMrk.Click
        ObjGroupCom.ObjGroupMark()
    End Sub

    Private Sub GrpNew_Click(sender As Object, e As EventArgs) Handles GrpNew.Click
        Dim DctGrp As Autodesk.AutoCAD.DatabaseServices.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        ' Naming the dictionary entry "*" makes the new group anonymous; its real name is read
        ' back from clsGrp.Name for the grid.
        Dim clsGrp As New Autodesk.AutoCAD.DatabaseServices.Group("", True)
        Dim CntObj As Integer = 0
        DctGrp.SetAt("*", clsGrp)
        TrnAct.AddNewlyCreatedDBObject(clsGrp, True)
        'Add Selection for Marker
        If DatBas.FingerprintGuid = ObjGroupCom.MrkIds Then
            If ObjGroupCom.MrkSpc = DatBas.CurrentSpaceId Then
                ' SelectLast returns the most recently created entity, which becomes the end of
                ' the range.
                Dim Res As PromptSelectionResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectLast
                If Not (Res.Value Is Nothing) Then
                    If Res.Value.Count = 1 Then
                        Dim OidSel As ObjectId = Res.Value(0).ObjectId
                        Dim OidCol As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                        Dim bltRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TrnAct.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)
                        ' If no marker object was stored, collection starts with the first entity
                        ' in the space.
                        Dim Flag As Boolean = ObjGroupCom.MrkOid.IsNull
                        For Each Oid As ObjectId In bltRec
                            Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = TrnAct.GetObject(Oid, OpenMode.ForRead)
                            ' The add happens before the checks, so the marker itself is excluded
                            ' and the last entity is included. With space order A, M, B, C, marker
                            ' M and last entity C, the group receives B and C.
                            If Flag = True Then OidCol.Add(Oid)
                            If Oid = ObjGroupCom.MrkOid Then
                                Flag = True
                            Else
                                If Oid = OidSel Then
                                    Flag = False
                                    Exit For
                                End If
                            End If
                        Next
                        If OidCol.Count > 0 Then
                            CntObj = OidCol.Count
                            clsGrp.Append(OidCol)
                            Dim msg As String = "DS> Mark Found, Selecting (" & CntObj.ToString & ") Objects ... "
                            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(msg)
                            ' Clearing MrkIds makes the mark single-use: the next new group starts
                            ' empty unless a new mark is set.
                            ObjGroupCom.MrkIds = ""
                        End If
                    End If
                End If
            End If
        End If
        IsInit = True
        OrdLst.Items.Clear()
        ' The new row starts anonymous and selectable, with the number of objects taken from the
        ' mark, and gets an empty description.
        GrpGrd.Rows.Add(clsGrp.Name, clsGrp.Name, True, True, CntObj, "")
        GrpGrd.Rows(GrpGrd.RowCount - 1).Visible = True
        GrpGrd.CurrentCell = GrpGrd.Rows(GrpGrd.RowCount - 1).Cells("ColNam")
        ' Editing starts straight away in the name cell, so the name typed by the user goes
        ' through the rename path in CellEndEdit.
        GrpGrd.BeginEdit(True)
        IsInit = False
    End Sub

    Private Sub GrpVar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GrpVar.SelectedIndexChanged
        If IsLoad = False Then
            ' The combo's index is written as the PICKSTYLE value, so the list items must be in
            ' PICKSTYLE order starting at 0.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("PICKSTYLE", GrpVar.SelectedIndex)
        End If
    End Sub

    Private Sub IncUnn_CheckedChanged(sender As Object, e As EventArgs) Handles IncUnn.CheckedChanged
        If IsLoad = False Then
            GrpGrd.SuspendLayout()
            ' Checking shows every row, and unchecking hides only rows flagged anonymous in
            ' ColAno.
            If IncUnn.Checked Then
                For int = 0 To GrpGrd.RowCount - 1
                    GrpGrd.Rows(int).Visible = True
                Next
            Else
                For int = 0 To GrpGrd.RowCount - 1
                    If Not IncUnn.Checked Then
                        If GrpGrd.Item("ColAno", int).Value = True Then
                            GrpGrd.Rows(int).Visible = False
                        End If
                    End If
                Next
            End If
            GrpGrd.ResumeLayout()
        End If
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Options are saved only when the dialog was accepted, so settings changed before a Cancel
        ' are not kept.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncUnn", IncUnn.Checked)
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "OrdSho", OrdSho.Checked)
        End If
        If Not CurEnt Is Nothing Then
            CurEnt.Unhighlight()
            CurEnt.Dispose()
        End If
        ' Disposing runs after Accept's commit, or on its own for any other close, which leaves
        ' this transaction's changes uncommitted.
        TrnAct.Dispose()
        DatBas = Nothing
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The link button is shown only when the assembly name starts with this prefix.
        If My.Application.Info.AssemblyName.StartsWith("GroupManager") Then
            TooDot.Visible = True
        End If
        IncUnn.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncUnn", True))
        OrdSho.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OrdSho", False))
        ' The member panel starts open or collapsed to match the saved OrdSho option.
        SplCon.Panel2Collapsed = Not OrdSho.Checked
        ' PICKSTYLE is captured before GrpVar is set from it, and IsLoad is cleared only
        ' afterwards, so loading does not write PICKSTYLE back.
        OrgPsv = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("PICKSTYLE")
        DatBas = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' Started here and kept open for the form's lifetime. Every later handler assumes it is
        ' active.
        TrnAct = DatBas.TransactionManager.StartTransaction
        GrpVar.SelectedIndex = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("PICKSTYLE")
        IsLoad = False
        GrpGrd.Focus()
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Lets the form finish painting before a possibly long load.
        SupGenSystem.DoEvents()
        Dim DctGrp As Autodesk.AutoCAD.DatabaseServices.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead)
        ' True means load the grid. Declining the prompt for large dictionaries leaves the grid
        ' empty and disables Accept and both tool bars.
        Dim SkpLod As Boolean = True
        If DctGrp.Count > 1000 Then
            Dim Res As MsgBoxResult = MsgBox("Drawing contains more than 1000 groups!" & vbNewLine & vbNewLine & "Continue Loading?", MsgBoxStyle.YesNo, Text)
            If Res = MsgBoxResult.No Then
                SkpLod = False
                Accept.Enabled = False
                LftBar.Enabled = False
                RgtBar.Enabled = False
            End If
        End If
        If SkpLod Then
            ' The command-line progress bar is sized to the dictionary count and bumped once per
            ' entry, including entries that get no row.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Building:", DctGrp.Count)
            GrpGrd.SuspendLayout()
            GrpGrd.Rows.Clear()
            For Each Grp As DictionaryEntry In DctGrp
                Dim EntGrp As Autodesk.AutoCAD.DatabaseServices.Group = TrnAct.GetObject(Grp.Value, OpenMode.ForRead)
                If Not EntGrp.IsNotAccessible Then
                    GrpGrd.Rows.Add(EntGrp.Name, EntGrp.Name, EntGrp.IsAnonymous, EntGrp.Selectable, EntGrp.NumEntities, EntGrp.Description)
                    If Not IncUnn.Checked Then
                        If EntGrp.IsAnonymous Then GrpGrd.Rows(GrpGrd.RowCount - 1).Visible = False
                    End If
                    GrpGrd.Item("ColKey", GrpGrd.RowCount - 1).Value = EntGrp.Name
                End If
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
            GrpGrd.ResumeLayout()
            ' Clearing IsInit and then calling the handler directly fills the member list for the
            ' initial current row.
            IsInit = False
            GrpGrd_CurrentCellChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub ObjAdd_Click(sender As Object, e As EventArgs) Handles ObjAdd.Click
        If GrpGrd.SelectedRows.Count = 1 Then
            ' The row is taken from CurrentCell rather than from the selection, so the two are
            ' assumed to be the same row.
            Dim str As String = CStr(GrpGrd.Item("ColNam", GrpGrd.CurrentCell.RowIndex).Value)
            Enabled = False
            ObjGroupCom.ObjGroupObjAdd(DatBas, TrnAct, str)
            ' After the add, the ColItm count is re-read from the group rather than adjusted by
            ' the change.
            GrpGrd.Item("ColItm", GrpGrd.CurrentCell.RowIndex).Value = ObjGroupCom.ObjGroupObjCnt(DatBas, TrnAct, str)
            Enabled = True
        Else
            MsgBox("Select a single row before adding objects", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub ObjDel_Click(sender As Object, e As EventArgs) Handles ObjDel.Click
        If GrpGrd.SelectedRows.Count = 1 Then
            Dim str As String = CStr(GrpGrd.Item("ColNam", GrpGrd.CurrentCell.RowIndex).Value)
            Enabled = False
            ObjGroupCom.ObjGroupObjRem(DatBas, TrnAct, str)
            GrpGrd.Item("ColItm", GrpGrd.CurrentCell.RowIndex).Value = ObjGroupCom.ObjGroupObjCnt(DatBas, TrnAct, str)
            Enabled = True
        Else
            MsgBox("Select a single row before adding objects", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub ObjLit_Click(sender As Object, e As EventArgs) Handles ObjLit.Click
        If GrpGrd.SelectedRows.Count > 0 Then
            Dim OidCol As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            ' Members of all selected groups are merged with duplicates dropped, so an entity in
            ' two selected groups is highlighted once.
            Using DctGrp As Autodesk.AutoCAD.DatabaseServices.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
                For int = 0 To GrpGrd.RowCount - 1
                    If GrpGrd.Rows(int).Selected = True Then
                        Dim str As String = CStr(GrpGrd.Item("ColNam", int).Value)
                        If DctGrp.Contains(str) Then
                            Using EntGrp As Autodesk.AutoCAD.DatabaseServices.Group = TrnAct.GetObject(DctGrp.Item(str), OpenMode.ForWrite)
                                Dim Oids As ObjectId() = EntGrp.GetAllEntityIds()
                                For Each Oid As ObjectId In Oids
                                    If OidCol.Contains(Oid) = False Then
                                        OidCol.Add(Oid)
                                    End If
                                Next
                            End Using
                        End If
                    End If
                Next
            End Using
            If OidCol.Count > 0 Then
                Enabled = False
                ' The form is hidden so the highlighted entities are visible, and the command-line
                ' prompt blocks until the user answers.
                Hide()
                For Each Oid As ObjectId In OidCol
                    Dim enToBe As Entity = TrnAct.GetObject(Oid, OpenMode.ForRead)
                    enToBe.Highlight()
                Next
                Dim GetRes As PromptResult = SupExtEditor.ActEdt().GetString(vbNewLine & "DS> Press Enter to Continue:")
                ' Every entity highlighted above is unhighlighted, whatever the prompt returned.
                For Each Oid As ObjectId In OidCol
                    Dim enToBe As Entity = TrnAct.GetObject(Oid, OpenMode.ForRead)
                    enToBe.Unhighlight()
                Next
                Enabled = True
                Show()
            Else
                MsgBox("No Objects Found", MsgBoxStyle.Exclamation, Text)
            End If
        Else
            MsgBox("No Rows Selected", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        Dim lst As New List(Of String)
        For Each row As DataGridViewRow In GrpGrd.SelectedRows
            lst.Add(CStr(row.Cells("ColNam").Value))
        Next
        ' The displayed names of the selected rows are passed in SelectedRows order.
        ObjGroupCom.ObjGroupSelect(DatBas, TrnAct, lst)
    End Sub

    Private Sub OrdSho_Click(sender As Object, e As EventArgs) Handles OrdSho.Click
        SplCon.Panel2Collapsed = Not OrdSho.Checked
        ' Opening the panel rebuilds the list at once for the current row.
        GrpGrd_CurrentCellChanged(Nothing, Nothing)
    End Sub

    Private Sub ObjLst_Click(sender As Object, e As EventArgs) Handles ObjLst.Click
        Dim OidCol As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        ' Collects the distinct members of every selected group, and Entity.List then prints each
        ' one's properties on the command line.
        Dim DctGrp As Autodesk.AutoCAD.DatabaseServices.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
        For int = 0 To GrpGrd.RowCount - 1
            If GrpGrd.Rows(int).Selected = True Then
                Dim str As String = CStr(GrpGrd.Item("ColNam", int).Value)
                If DctGrp.Contains(str) Then
                    Using EntGrp As Autodesk.AutoCAD.DatabaseServices.Group = TrnAct.GetObject(DctGrp.Item(str), OpenMode.ForWrite)
                        Dim Oids As ObjectId() = EntGrp.GetAllEntityIds()
                        For Each Oid As ObjectId In Oids
                            If OidCol.Contains(Oid) = False Then
                                OidCol.Add(Oid)
                            End If
                        Next
                    End Using
                End If
            End If
        Next
        If OidCol.Count > 0 Then
            For Each Oid As ObjectId In OidCol
                Dim Ent As Entity = TrnAct.GetObject(Oid, OpenMode.ForRead)
                Ent.List()
            Next
        Else
            MsgBox("No Objects Found", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub OrdLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OrdLst.SelectedIndexChanged
        If SupExtStrings.IsValid(OrdLst.Text) Then
            ' The first token is the decimal handle written by GrpGrd_CurrentCellChanged and is
            ' turned back into an ObjectId through the database.
            Dim lst As List(Of String) = New List(Of String)(OrdLst.Text.Split(" "c))
            Dim Lng As Long = CLng(lst(0))
            Dim ent As Entity = TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(Lng), 0), OpenMode.ForRead)
            ' Only one member is highlighted at a time: the previous one is cleared before the new
            ' one is stored in CurEnt.
            If Not CurEnt Is Nothing Then CurEnt.Unhighlight()
            CurEnt = ent
            CurEnt.Highlight()
            ' Forces a redraw so the highlight shows while the dialog has focus.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
        End If
    End Sub

    Private Sub OrdMup_Click(sender As Object, e As EventArgs) Handles OrdMup.Click
        If OrdLst.SelectedIndex > 0 Then
            ' Copying the item above to just below the selection and then removing the original
            ' moves the selected item up one place. For example, [a, b, c] with b selected becomes
            ' [a, b, a, c] and then [b, a, c].
            OrdLst.Items.Insert(OrdLst.SelectedIndex + 1, OrdLst.Items.Item(OrdLst.SelectedIndex - 1))
            OrdLst.Items.RemoveAt(OrdLst.SelectedIndex - 1)
        End If
    End Sub

    Private Sub OrdMdn_Click(sender As Object, e As EventArgs) Handles OrdMdn.Click
        If OrdLst.SelectedIndex > -1 AndAlso OrdLst.SelectedIndex < OrdLst.Items.Count - 1 Then
            ' Inserting the lower neighbour at the selected position pushes the selection down one
            ' index, so SelectedIndex + 1 then points at the old copy of the neighbour. For
            ' example, [a, b, c] with b selected becomes [a, c, b, c] and then [a, c, b].
            OrdLst.Items.Insert(OrdLst.SelectedIndex, OrdLst.Items.Item(OrdLst.SelectedIndex + 1))
            OrdLst.Items.RemoveAt(OrdLst.SelectedIndex + 1)
        End If
    End Sub

    Private Sub OrdRev_Click(sender As Object, e As EventArgs) Handles OrdRev.Click
        ' Reassigning the saved text afterwards reselects the same entry in its new position.
        Dim CurSel As String = OrdLst.Text
        Dim COL As New List(Of String)
        For Each STR As String In OrdLst.Items
            COL.Add(STR)
        Next
        COL.Reverse()
        OrdLst.Items.Clear()
        For Each STR As String In COL
            OrdLst.Items.Add(STR)
        Next
        OrdLst.Text = CurSel
    End Sub

    Private Sub OrdSrt_Click(sender As Object, e As EventArgs) Handles OrdSrt.Click
        Dim CurSel As String = OrdLst.Text
        ' Keys are the numeric handle values, so the sort is numeric rather than textual: "96
        ' Circle" comes before "419 Line". SortedDictionary.Add throws if two entries share a
        ' handle.
        Dim SrtLst As New SortedDictionary(Of UInteger, String)
        For Each STR As String In OrdLst.Items
            Dim lst As List(Of String) = New List(Of String)(STR.Split(" "c))
            SrtLst.Add(CType(lst(0), UInteger), lst(1))
        Next
        OrdLst.Items.Clear()
        For Each STR As KeyValuePair(Of UInteger, String) In SrtLst
            OrdLst.Items.Add(STR.Key.ToString & " " & STR.Value)
        Next
        OrdLst.Text = CurSel
    End Sub

    Private Sub OrdUpd_Click(sender As Object, e As EventArgs) Handles OrdUpd.Click
        If GrpGrd.RowCount > 0 AndAlso OrdLst.Items.Count > 0 Then
            Dim DctGrp As Autodesk.AutoCAD.DatabaseServices.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForWrite)
            ' The group is the current row's, and the member order is taken from the list as it
            ' now stands.
            Dim GrpNam As String = CStr(GrpGrd.Item("ColNam", GrpGrd.CurrentCell.RowIndex).Value)
            If DctGrp.Contains(GrpNam) Then
                Dim EntGrp As Autodesk.AutoCAD.DatabaseServices.Group = TrnAct.GetObject(DctGrp.Item(GrpNam), OpenMode.ForWrite)
                Dim HanCol As New List(Of ObjectId)
                For Each itm As String In OrdLst.Items
                    Dim lst As List(Of String) = New List(Of String)(itm.Split(" "c))
                    Dim Lng As Long = CLng(lst(0))
                    HanCol.Add(DatBas.GetObjectId(False, New Handle(Lng), 0))
                Next

                ' Removing every listed member and appending them again rewrites the group's
                ' internal order to match the list.
                EntGrp.Remove(SupExtObjectId.ToCollection(HanCol))
                EntGrp.Append(SupExtObjectId.ToCollection(HanCol))
                ' Draw order is changed only if every member lies in model space. Working through
                ' the reversed list, each MoveToTop lifts one entity, so the first listed entity
                ' ends up topmost.
                HanCol.Reverse()

                Dim blnFlg As New List(Of Boolean)
                Dim btrId As ObjectId = SymbolUtilityServices.GetBlockModelSpaceId(DatBas)
                For Each obj As ObjectId In HanCol
                    Dim ent As Entity = obj.GetObject(OpenMode.ForRead)
                    blnFlg.Add(ent.BlockId.Equals(btrId))
                Next
                If SupExtBoolean.AllTrue(blnFlg) Then
                    Dim bltToBe As BlockTableRecord = btrId.GetObject(OpenMode.ForWrite)
                    Dim drwToBe As DrawOrderTable = bltToBe.DrawOrderTableId.GetObject(OpenMode.ForWrite)
                    For Each OID As ObjectId In HanCol
                        drwToBe.MoveToTop(New ObjectIdCollection(New ObjectId() {OID}))
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        Dim PrdNam As String = My.Application.Info.ProductName
        ' When the assembly name starts with the product name, the help page is an .htm file
        ' beside the assembly or, inside a .bundle, in the Help folder next to the assembly's
        ' folder. For example, a directory ending "Tool.bundle\Contents" gives
        ' "Tool.bundle\Help\<product>.htm". Otherwise help goes through ShowHelp with ObjKey.
        If My.Application.Info.AssemblyName.StartsWith(PrdNam) Then
            If My.Application.Info.DirectoryPath.Contains(".bundle") Then
                Dim DirPth As String = My.Application.Info.DirectoryPath
                Dim BunPth As String = DirPth.Substring(0, InStrRev(DirPth, "\"))
                Dim HlpPth As String = BunPth & "Help\" & PrdNam & ".htm"
                System.Diagnostics.Process.Start(HlpPth)
            Else
                System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath & "\" & PrdNam & ".htm")
            End If
        Else
            SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
        End If
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        If GrpGrd.RowCount > 0 Then
            ' Copies the grid's clipboard content, whose scope depends on the grid's clipboard
            ' mode, and keeps it on the clipboard after the add-in exits.
            Dim dtaObj As DataObject = GrpGrd.GetClipboardContent()
            Clipboard.SetDataObject(dtaObj, True)
        End If
    End Sub

    Private Sub TooDot_Click(sender As Object, e As EventArgs) Handles TooDot.Click
        Process.Start("http://www.alremex.com")
    End Sub

    Private Sub ZomExt_Click(sender As Object, e As EventArgs) Handles ZomExt.Click
        If GrpGrd.RowCount > 0 Then
            ' Zooms to the group in the current row by its displayed name. Nothing happens when
            ' the grid has no rows.
            ObjGroupCom.ObjGroupZoom(DatBas, TrnAct, CStr(GrpGrd.Item("ColNam", GrpGrd.CurrentCell.RowIndex).Value))
        End If
    End Sub

End Class
