' Lets the user manage the active drawing's groups inside one transaction that spans the whole
' dialog session. Load starts the transaction and records PICKSTYLE, Shown fills the grid from the
' group dictionary, and each button and cell handler then reads and writes groups through that
' same transaction. Accept commits it, while any other way of closing only disposes it, which
' discards the session's renames, membership and order changes and puts PICKSTYLE back. Each grid
' row carries the dictionary key in ColKey beside the editable ColNam so a rename can still find
' the old entry. IsLoad and IsInit stop handlers from acting while controls and rows are being set
' up by code.
Imports System.Windows.Forms
Imports _AcDb = Teigha.DatabaseServices
Imports _AcEd = Bricscad.EditorInput
Imports _AcGe = Teigha.Geometry
Imports _AcGi = Teigha.GraphicsInterface
Imports _AcGs = Bricscad.GraphicsSystem
Imports _AcRx = Teigha.Runtime
Imports _Bcd = Bricscad.ApplicationServices
Imports _Teg = Teigha.Colors

Imports System.Diagnostics
Imports System.Text.RegularExpressions

Partial Public Class ObjGroupDia
    ''' <summary>
    ''' PICKSTYLE as it was when the form loaded; FormClosing writes it back unless the dialog ends
    ''' with OK.
    ''' </summary>
    Private OrgPsv As Integer = 0
    ''' <summary>
    ''' Stays True until the end of Load so that setting GrpVar and IncUnn from the system variable
    ''' and registry does not fire their handlers' side effects.
    ''' </summary>
    Private IsLoad As Boolean = True
    ''' <summary>
    ''' While True, GrpGrd_CurrentCellChanged does nothing; it is cleared once Shown has built the
    ''' grid and set again briefly whenever rows are added by code.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Active document's database, captured in Load and dropped in FormClosing.
    ''' </summary>
    Private DatBas As _AcDb.Database = Nothing
    ''' <summary>
    ''' The single transaction every handler uses; started in Load, committed only by Accept,
    ''' disposed in FormClosing.
    ''' </summary>
    Private TrnAct As _AcDb.Transaction = Nothing
    ''' <summary>
    ''' Entity highlighted from the order list, kept so the next pick or the closing form can
    ''' unhighlight it.
    ''' </summary>
    Private CurEnt As _AcDb.Entity = Nothing
    ''' <summary>
    ''' Registry subkey for the saved check boxes and the help topic key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "ObjGrpMgr"

    Private Sub Accept_Click(sender As Object, e As EventArgs) _
      Handles Accept.Click
        ' Commits every change made through TrnAct during the session; FormClosing then disposes
        ' the committed transaction.
        TrnAct.Commit()
        ' OK tells FormClosing to save the check box settings instead of restoring PICKSTYLE.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) _
      Handles Cancel.Click
        ' No commit here, so disposing TrnAct in FormClosing discards all edits and PICKSTYLE is
        ' restored.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub FndNam_Click(sender As Object, e As EventArgs) _
      Handles FndNam.Click
        ' The form is disabled so no other handler can use the shared transaction while
        ' ObjGroupOwners runs.
        Enabled = False
        Dim Nam As List(Of String) = ObjGroupCom.ObjGroupOwners(DatBas, TrnAct)
        Dim Col As Integer
        ' Existing selection is cleared first so only the returned groups end up selected.
        For Col = 0 To GrpGrd.RowCount - 1
            GrpGrd.Rows(Col).Selected = False
        Next
        If Nam.Count > 0 Then
            Dim Str As String
            ' Every returned name is compared with every row's ColNam; a name with no matching row
            ' selects nothing.
            For Each Str In Nam
                Dim Row As Integer
                For Row = 0 To GrpGrd.RowCount - 1
                    If GrpGrd.Item("ColNam", Row).Value = Str Then
                        GrpGrd.Rows(Row).Selected = True
                    End If
                Next
            Next
        End If
        Enabled = True
    End Sub

    Private Sub GrpAll_Click(sender As Object, e As EventArgs) _
      Handles GrpAll.Click
        Dim Col As Integer
        ' Walks every row, including rows hidden because their group is anonymous.
        For Col = 0 To GrpGrd.RowCount - 1
            GrpGrd.Rows(Col).Selected = True
        Next
    End Sub

    Private Sub GrpBak_Click(sender As Object, e As EventArgs) _
      Handles GrpBak.Click
        Enabled = False
        ' Works through the shared transaction, so its effect on the drawing is kept only if the
        ' dialog is accepted.
        ObjGroupCom.ObjGroupBackup(DatBas, TrnAct)
        Enabled = True
    End Sub

    Private Sub GrpDel_Click(sender As Object, e As EventArgs) _
      Handles GrpDel.Click
        If GrpGrd.SelectedRows.Count > 0 Then
            Enabled = False
            Dim Lst As New List(Of DataGridViewRow)
            Dim SrcRow As DataGridViewRow
            ' Each selected group is ungrouped in the database by its ColNam value before any row
            ' is touched.
            For Each SrcRow In GrpGrd.SelectedRows
                Dim GrpNam As String = GrpGrd.Item("ColNam", SrcRow.Index).Value
                ObjGroupCom.ObjGroupUngroup(DatBas, TrnAct, GrpNam)
                Lst.Add(SrcRow)
            Next
            ' Rows are removed only after the loop so SelectedRows is not changed while it is
            ' being enumerated.
            Lst.Reverse()
            Dim DstRow As DataGridViewRow
            For Each DstRow In Lst
                GrpGrd.Rows.Remove(DstRow)
            Next
            Enabled = True
        Else
            MsgBox("Select one or more rows before clicking delete.",
                MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub GrpGrd_CellEndEdit(sender As Object,
      e As DataGridViewCellEventArgs) Handles GrpGrd.CellEndEdit
        ' Each editable column writes back to the group found through ColKey, the name the
        ' dictionary entry is stored under.
        Select Case e.ColumnIndex
            Case GrpGrd.Columns("ColNam").Index
                Dim KeyNam As String = GrpGrd.Item("ColKey", _
                  e.RowIndex).Value
                Dim GrpNam As String = GrpGrd.Item("ColNam", _
                  e.RowIndex).Value
                ' An unchanged name needs no database work.
                If GrpNam <> KeyNam Then
                    Using GrpDic As _AcDb.DBDictionary = TrnAct.GetObject( _
                      DatBas.GroupDictionaryId, _AcDb.OpenMode.ForWrite)
                        ' A name already in the dictionary is refused and the cell is reset from
                        ' ColKey.
                        If GrpDic.Contains(GrpNam) = False Then
                            Try
                                ' Any text other than "*" must pass ValidateSymbolName, which
                                ' throws on an invalid name and lands in the Catch below.
                                If GrpNam <> "*" Then
                                    _AcDb.SymbolUtilityServices. _
                                        ValidateSymbolName(GrpNam, False)
                                End If
                                Using Grp As _AcDb.Group = TrnAct.GetObject( _
                                  GrpDic(KeyNam), _AcDb.OpenMode.ForWrite)
                                    ' Both ColKey and ColNam take the name the group reports after
                                    ' the change, and ColAno is refreshed, so the row keeps
                                    ' matching its dictionary entry for later edits.
                                    Grp.Name = GrpNam
                                    GrpGrd.Item("ColKey", _
                                        e.RowIndex).Value = Grp.Name
                                    GrpGrd.Item("ColNam", _
                                        e.RowIndex).Value = Grp.Name
                                    GrpGrd.Item("ColAno", _
                                        e.RowIndex).Value = Grp.IsAnonymous
                                End Using
                            Catch Exc As _AcRx.Exception
                                ' Only runtime exceptions are caught here; the cell goes back to
                                ' the old name.
                                GrpGrd.Item("ColNam", e.RowIndex).Value = KeyNam
                                MsgBox("Invalid Group Name", _
                                    MsgBoxStyle.Exclamation, Text)
                            End Try
                        Else
                            GrpGrd.Item("ColNam", e.RowIndex).Value = KeyNam
                            MsgBox("Group Name Already Exists", _
                                MsgBoxStyle.Exclamation, Text)
                        End If
                    End Using
                End If

            ' The check box value reaches this point already committed by
            ' GrpGrd_CurrentCellDirtyStateChanged.
            Case GrpGrd.Columns("ColSel").Index
                Dim KeyNam As String = _
                    GrpGrd.Item("ColKey", e.RowIndex).Value
                Using GrpDic As _AcDb.DBDictionary = TrnAct.GetObject(
                    DatBas.GroupDictionaryId, _AcDb.OpenMode.ForWrite)
                    Using Grp As _AcDb.Group = TrnAct.GetObject(
                        GrpDic(KeyNam), _AcDb.OpenMode.ForWrite)
                        ' The cell value is assigned straight to Selectable through late-bound
                        ' conversion.
                        Grp.Selectable = _
                            GrpGrd.Item("ColSel", e.RowIndex).Value
                    End Using
                End Using

            ' The description text is copied unchanged, empty included.
            Case GrpGrd.Columns("ColDes").Index
                Dim KeyNam As String = _
                    GrpGrd.Item("ColKey", e.RowIndex).Value
                Using GrpDic As _AcDb.DBDictionary = TrnAct.GetObject(
                    DatBas.GroupDictionaryId, _AcDb.OpenMode.ForWrite)
                    Using Grp As _AcDb.Group = TrnAct.GetObject(
                        GrpDic(KeyNam), _AcDb.OpenMode.ForWrite)
                        Grp.Description = GrpGrd.Item( _
                            "ColDes", e.RowIndex).Value
                    End Using
                End Using
        End Select
    End Sub

    Private Sub GrpNon_Click(sender As Object, e As EventArgs) _
      Handles GrpNon.Click
        Dim Col As Integer
        ' Clears the selection on every row, visible or not.
        For Col = 0 To GrpGrd.RowCount - 1
            GrpGrd.Rows(Col).Selected = False
        Next
    End Sub

    Private Sub GrpRes_Click(sender As Object, e As EventArgs) _
      Handles GrpRes.Click
        Enabled = False
        ' The form stays hidden while ObjGroupRestore runs and until the grid has been updated.
        Hide()
        ObjGroupCom.ObjGroupRestore(DatBas, TrnAct)
        Using GrpDic As _AcDb.DBDictionary = TrnAct.GetObject( _
          DatBas.GroupDictionaryId, _AcDb.OpenMode.ForRead)
            ' Only groups whose name is not yet in the grid get a new row; existing rows are not
            ' refreshed.
            For Each GrpEnt As DictionaryEntry In GrpDic
                Using Grp As _AcDb.Group = TrnAct.GetObject( _
                  GrpEnt.Value, _AcDb.OpenMode.ForRead)
                    If Grp.IsNotAccessible = False Then
                        Dim Exs As Boolean = False
                        Dim Col As Integer
                        ' Linear scan of the whole grid for each group, so the cost grows with
                        ' rows times groups.
                        For Col = 0 To GrpGrd.RowCount - 1
                            If GrpGrd.Rows(Col).Cells("ColNam").Value = Grp.Name Then
                                Exs = True
                            End If
                        Next
                        If Exs = False Then
                            ' IsInit keeps the added row from triggering an order-list rebuild.
                            IsInit = True
                            GrpGrd.Rows.Add(Grp.Name, Grp.Name, _
              Grp.IsAnonymous, Grp.Selectable, Grp.NumEntities, _
              Grp.Description)
                            If IncUnn.Checked = False AndAlso _
                              Grp.IsAnonymous = True Then
                                ' Same rule as Shown: anonymous groups stay hidden while IncUnn is
                                ' unchecked.
                                GrpGrd.Rows(GrpGrd.RowCount - 1).Visible = False
                            End If
                            GrpGrd.Item("ColKey", GrpGrd.RowCount - 1).Value = Grp.Name
                            IsInit = False
                        End If
                    End If
                End Using
            Next
        End Using
        Enabled = True
        Show()
    End Sub

    Private Sub GrpGrd_CurrentCellChanged(sender As Object,
      e As EventArgs) Handles GrpGrd.CurrentCellChanged
        ' The order list is rebuilt only after the grid is built, while its panel is open, with
        ' exactly one row selected and a current cell present; Shown and OrdSho_Click call this
        ' with Nothing arguments to force a refresh.
        If IsInit = False AndAlso SplCon.Panel2Collapsed = False AndAlso _
          GrpGrd.SelectedRows.Count = 1 AndAlso _
          GrpGrd.CurrentCell IsNot Nothing Then
            OrdLst.Items.Clear()
            Dim Dic As _AcDb.DBDictionary
            Dim Oids As _AcDb.ObjectId()
            Dim GrpNam As String
            Dim Grp As _AcDb.Group
            Dim Ids As New _AcDb.ObjectIdCollection
            ' The group is taken from the current cell's row, not read from SelectedRows.
            GrpNam = GrpGrd.Item("ColNam", GrpGrd.CurrentCell.RowIndex).Value
            ' ObjectId.GetObject opens through the database's top transaction, which here is
            ' TrnAct.
            Dic = DatBas.GroupDictionaryId.GetObject(_AcDb.OpenMode.ForRead)
            Grp = Dic(GrpNam).GetObject(_AcDb.OpenMode.ForRead)
            Oids = Grp.GetAllEntityIds
            Dim Ent As _AcDb.Entity
            Dim Oid As _AcDb.ObjectId
            For Each Oid In Oids
                Ent = Oid.GetObject(_AcDb.OpenMode.ForRead)
                ' Each item is the handle as a decimal number and the entity type; a Line with hex
                ' handle 1A is listed as "26 Line". Items follow the group's stored entity order.
                OrdLst.Items.Add(Ent.ObjectId.Handle.Value & " " & Ent.GetType.Name)
            Next
        End If
    End Sub

    Private Sub GrpGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpGrd.CurrentCellDirtyStateChanged
        ' Check box cells otherwise hold their new value until the cell is left; committing on the
        ' dirty event makes each click take effect at once.
        If GrpGrd.IsCurrentCellDirty Then
            GrpGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub GrpMrk_Click(sender As Object, e As EventArgs) _
      Handles GrpMrk.Click
        ' Records the mark that GrpNew reads through ObjGroupCom.MrkIds, MrkSpc and MrkOid.
        ObjGroupCom.ObjGroupMark()
    End Sub

    Private Sub GrpNew_Click(sender As Object, e As EventArgs) _
      Handles GrpNew.Click
        Dim Dic As _AcDb.DBDictionary = TrnAct.GetObject( _
          DatBas.GroupDictionaryId, _AcDb.OpenMode.ForWrite)
        ' New group with an empty name and Selectable True; the key "*" asks the dictionary for an
        ' anonymous name.
        Dim Grp As New _AcDb.Group("", True)
        Dim Cnt As Integer = 0
        Dic.SetAt("*", Grp)
        ' Registering the group with TrnAct ties its fate to Accept: it disappears if the dialog
        ' is cancelled.
        TrnAct.AddNewlyCreatedDBObject(Grp, True)
        ' The mark is used only when it was taken in this drawing (matching FingerprintGuid) and
        ' in the current space.
        If DatBas.FingerprintGuid = ObjGroupCom.MrkIds AndAlso _
          ObjGroupCom.MrkSpc = DatBas.CurrentSpaceId Then
            Dim Psr As _AcEd.PromptSelectionResult = _
                _Bcd.Application.DocumentManager.MdiActiveDocument. _
                    Editor.SelectLast
            ' Exactly one last entity is needed to end the range.
            If Psr.Value IsNot Nothing AndAlso Psr.Value.Count = 1 Then
                Dim LstId As _AcDb.ObjectId = Psr.Value.Item(0).ObjectId
                Dim Ids As New _AcDb.ObjectIdCollection
                Dim Blk As _AcDb.BlockTableRecord = TrnAct.GetObject(
                    DatBas.CurrentSpaceId, _AcDb.OpenMode.ForRead)
                ' With a null mark, collection starts at the first entity in the space; otherwise
                ' it starts after the mark entity, because the add test runs before the mark test.
                ' With space A, M, B, C, L, mark M and last L, the group gets B, C and L, so Cnt
                ' is 3.
                Dim GetIt As Boolean = ObjGroupCom.MrkOid.IsNull
                For Each eid As _AcDb.ObjectId In Blk
                    Dim Ent As _AcDb.Entity = TrnAct.GetObject(
                        eid, _AcDb.OpenMode.ForRead)
                    If GetIt Then
                        Ids.Add(eid)
                    End If
                    If eid = ObjGroupCom.MrkOid Then
                        GetIt = True
                    ElseIf eid = LstId Then
                        GetIt = False
                        Exit For
                    End If
                Next
                If Ids.Count > 0 Then
                    Cnt = Ids.Count
                    Grp.Append(Ids)
                    Dim ThsStr As String = _
                        "DS> Mark Found, Selecting (" & Cnt.ToString & _
                        ") Objects ... "
                    _Bcd.Application.DocumentManager.MdiActiveDocument. _
                        Editor.WriteMessage(ThsStr)
                    ' The mark is consumed once it has produced a non-empty group.
                    ObjGroupCom.MrkIds = ""
                End If
            End If
        End If

        IsInit = True
        OrdLst.Items.Clear()
        ' The row shows the name the dictionary assigned, flagged anonymous and selectable, and is
        ' made visible even if anonymous rows are hidden.
        GrpGrd.Rows.Add(Grp.Name, Grp.Name, True, True, Cnt, "")
        GrpGrd.Rows(GrpGrd.RowCount - 1).Visible = True
        ' Editing starts in ColNam so the name typed goes through GrpGrd_CurrentCellChanged's
        ' neighbour CellEndEdit as a rename from the stored key.
        GrpGrd.CurrentCell = GrpGrd.Rows(GrpGrd.RowCount - 1).Cells("ColNam")
        GrpGrd.BeginEdit(True)
        IsInit = False
    End Sub

    Private Sub GrpVar_SelectedIndexChanged(sender As Object,
      e As EventArgs) Handles GrpVar.SelectedIndexChanged
        ' The list index is written as the PICKSTYLE value straight away; OrgPsv restores it on
        ' cancel.
        If IsLoad = False Then
            _Bcd.Application.SetSystemVariable("PICKSTYLE", _
              GrpVar.SelectedIndex)
        End If
    End Sub

    Private Sub IncUnn_CheckedChanged(sender As Object, e As EventArgs) _
      Handles IncUnn.CheckedChanged
        If IsLoad = False Then
            GrpGrd.SuspendLayout()
            Dim Row As Integer
            ' Checked shows every row; unchecked hides rows whose ColAno is True and leaves the
            ' rest as they are.
            If IncUnn.Checked = True Then
                For Row = 0 To GrpGrd.RowCount - 1
                    GrpGrd.Rows(Row).Visible = True
                Next
            Else
                For Row = 0 To GrpGrd.RowCount - 1
                    If IncUnn.Checked = False AndAlso _
                        GrpGrd.Item("ColAno", Row).Value = True Then
                        GrpGrd.Rows(Row).Visible = False
                    End If
                Next
            End If
            GrpGrd.ResumeLayout()
        End If
    End Sub

    Private Sub MainForm_FormClosing(sender As Object,
      e As FormClosingEventArgs) Handles Me.FormClosing
        ' Any close that is not OK, including the window's close box, restores PICKSTYLE instead
        ' of saving settings.
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncUnn", IncUnn.Checked)
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "OrdSho", OrdSho.Checked)
        Else
            _Bcd.Application.SetSystemVariable("PICKSTYLE", OrgPsv)
        End If
        ' Removes the order-list highlight left on screen before the entity object is released.
        If CurEnt IsNot Nothing Then
            CurEnt.Unhighlight()
            CurEnt.Dispose()
        End If
        ' Disposing without a commit drops every uncommitted change made in the session.
        TrnAct.Dispose()
        DatBas = Nothing
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) _
      Handles MyBase.Load
        ' TooDot is shown only when the assembly name starts with "GroupManager".
        If My.Application.Info.AssemblyName.StartsWith("GroupManager") _
          Then
            TooDot.Visible = True
        End If
        ' Stored values are read with defaults True and False for first use.
        IncUnn.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncUnn", True)
        OrdSho.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OrdSho", False)
        SplCon.Panel2Collapsed = Not OrdSho.Checked

        ' Captured before GrpVar can change the system variable.
        OrgPsv = _Bcd.Application.GetSystemVariable("PICKSTYLE")
        DatBas = _Bcd.Application.DocumentManager.MdiActiveDocument. _
      Database
        ' This transaction stays open until FormClosing.
        TrnAct = DatBas.TransactionManager.StartTransaction
        ' Setting the index fires GrpVar_SelectedIndexChanged, but IsLoad is still True so nothing
        ' is written.
        GrpVar.SelectedIndex = _Bcd.Application.GetSystemVariable( _
          "PICKSTYLE")
        IsLoad = False
        GrpGrd.Focus()
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) _
      Handles Me.Shown
        ' Lets the form paint before the possibly long grid build.
        SupGenSystem.DoEvents()
        Dim Dic As _AcDb.DBDictionary = TrnAct.GetObject( _
          DatBas.GroupDictionaryId, _AcDb.OpenMode.ForRead)
        Dim Load As Boolean = True
        ' Above 1000 groups the user may stop; the grid then stays empty, Accept and both bars are
        ' disabled, and IsInit stays True.
        If Dic.Count > 1000 Then
            Dim Msg As MsgBoxResult = MsgBox("Drawing contains more " & _
              "than 1000 groups!" & vbNewLine & vbNewLine & _
              "Continue Loading?", MsgBoxStyle.YesNo, Text)
            If Msg = MsgBoxResult.No Then
                Load = False
                Accept.Enabled = False
                LftBar.Enabled = False
                RgtBar.Enabled = False
            End If
        End If
        If Load = True Then
            ' Progress counts every dictionary entry, inaccessible ones included, so it ends at
            ' Dic.Count.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Building:", _
              Dic.Count)
            GrpGrd.SuspendLayout()
            GrpGrd.Rows.Clear()

            For Each GrpEnt As DictionaryEntry In Dic
                Dim Grp As _AcDb.Group = TrnAct.GetObject( _
                  GrpEnt.Value, _AcDb.OpenMode.ForRead)
                ' Inaccessible groups get no row.
                If Grp.IsNotAccessible = False Then
                    GrpGrd.Rows.Add(Grp.Name, Grp.Name, _
                      Grp.IsAnonymous, Grp.Selectable, Grp.NumEntities, Grp.Description)
                    If IncUnn.Checked = False AndAlso _
                      Grp.IsAnonymous = True Then
                        GrpGrd.Rows(GrpGrd.RowCount - 1).Visible = False
                    End If
                    ' ColKey is set by column name after the positional Add, so its value does not
                    ' depend on column order.
                    GrpGrd.Item("ColKey", GrpGrd.RowCount - 1).Value = Grp.Name
                End If
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next

            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            GrpGrd.ResumeLayout()
            IsInit = False
            ' Fills the order list for the starting current cell once IsInit is cleared.
            GrpGrd_CurrentCellChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub ObjAdd_Click(sender As Object, e As EventArgs) _
      Handles ObjAdd.Click
        ' Needs exactly one selected row; the group is read from the current cell's row.
        If GrpGrd.SelectedRows.Count = 1 Then
            Dim GrpNam As String = _
                GrpGrd.Item("ColNam", GrpGrd.CurrentCell.RowIndex).Value
            Enabled = False
            ObjGroupCom.ObjGroupObjAdd(DatBas, TrnAct, GrpNam)
            ' ColItm is refreshed from the database count rather than adjusted by hand.
            GrpGrd.Item("ColItm", GrpGrd.CurrentCell.RowIndex).Value = _
                ObjGroupCom.ObjGroupObjCnt(DatBas, TrnAct, GrpNam)
            Enabled = True
        Else
            MsgBox("Select a single row before adding objects", _
                MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub ObjDel_Click(sender As Object, e As EventArgs) _
      Handles ObjDel.Click
        If GrpGrd.SelectedRows.Count = 1 Then
            Dim GrpNam As String = _
                GrpGrd.Item("ColNam", GrpGrd.CurrentCell.RowIndex).Value
            Enabled = False
            ' Membership is removed through ObjGroupObjRem and the count refreshed the same way as
            ' in ObjAdd_Click.
            ObjGroupCom.ObjGroupObjRem(DatBas, TrnAct, GrpNam)
            GrpGrd.Item("ColItm", GrpGrd.CurrentCell.RowIndex).Value = _
                ObjGroupCom.ObjGroupObjCnt(DatBas, TrnAct, GrpNam)
            Enabled = True
        Else
            MsgBox("Select a single row before adding objects", _
                MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub ObjLit_Click(sender As Object, e As EventArgs) _
      Handles ObjLit.Click
        ' Gathers entity ids from all selected rows, skipping names not in the dictionary;
        ' Contains keeps an entity that is in several groups from being added twice.
        If GrpGrd.SelectedRows.Count > 0 Then
            Dim Ids As New _AcDb.ObjectIdCollection
            Dim Col As Integer
            Using GrpDic As _AcDb.DBDictionary = TrnAct.GetObject( _
              DatBas.GroupDictionaryId, _AcDb.OpenMode.ForWrite)
                For Col = 0 To GrpGrd.RowCount - 1
                    If GrpGrd.Rows(Col).Selected = True Then
                        Dim GrpNam As String = GrpGrd.Item( _
                            "ColNam", Col).Value
                        If GrpDic.Contains(GrpNam) = True Then
                            Using Grp As _AcDb.Group = TrnAct.GetObject( _
                              GrpDic(GrpNam), _AcDb.OpenMode.ForWrite)
                                Dim Oids As _AcDb.ObjectId() = _
                                    Grp.GetAllEntityIds
                                Dim Oid As _AcDb.ObjectId
                                For Each Oid In Oids
                                    If Ids.Contains(Oid) = False Then
                                        Ids.Add(Oid)
                                    End If
                                Next
                            End Using
                        End If
                    End If
                Next
            End Using
            If Ids.Count > 0 Then
                Enabled = False
                ' The form is hidden while entities stay highlighted; any result from GetString,
                ' Enter or cancel, ends the pause and removes the highlight.
                Hide()
                Dim Oid As _AcDb.ObjectId
                For Each Oid In Ids
                    Dim Ent As _AcDb.Entity = _
                      TrnAct.GetObject(Oid, _AcDb.OpenMode.ForRead)
                    Ent.Highlight()
                Next
                Dim PmtRes As _AcEd.PromptResult = _
                    SupExtEditor.ActEdt.GetString( _
                    vbNewLine & "DS> Press Enter to Continue:")
                For Each Oid In Ids
                    Dim Ent As _AcDb.Entity = _
                      TrnAct.GetObject(Oid, _AcDb.OpenMode.ForRead)
                    Ent.Unhighlight()
                Next
                Enabled = True
                Show()
            Else
                MsgBox("No Objects Found", _
                    MsgBoxStyle.Exclamation, Text)
            End If
        Else
            MsgBox("No Rows Selected", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) _
      Handles ObjSel.Click
        Dim Grp As New List(Of String)
        Dim Row As DataGridViewRow
        For Each Row In GrpGrd.SelectedRows
            Grp.Add(Row.Cells("ColNam").Value)
        Next
        ObjGroupCom.ObjGroupSelect(DatBas, TrnAct, Grp)
    End Sub

    Private Sub OrdSho_Click(sender As Object, e As EventArgs) _
      Handles OrdSho.Click
        ' Refreshing after the toggle fills the order list when the panel is opened.
        SplCon.Panel2Collapsed = Not OrdSho.Checked
        GrpGrd_CurrentCellChanged(Nothing, Nothing)
    End Sub

    Private Sub ObjLst_Click(sender As Object, e As EventArgs) _
      Handles ObjLst.Click
        ' Collects the same deduplicated id set as ObjLit_Click.
        Dim Ids As New _AcDb.ObjectIdCollection
        Dim Dic As _AcDb.DBDictionary = TrnAct.GetObject( _
          DatBas.GroupDictionaryId, _AcDb.OpenMode.ForWrite)
        Dim Col As Integer
        For Col = 0 To GrpGrd.RowCount - 1
            If GrpGrd.Rows(Col).Selected = True Then
                Dim GrpNam As String = GrpGrd.Item( _
                    "ColNam", Col).Value
                If Dic.Contains(GrpNam) = True Then
                    Using Grp As _AcDb.Group = TrnAct.GetObject( _
                      Dic(GrpNam), _AcDb.OpenMode.ForWrite)
                        Dim Oids As _AcDb.ObjectId() = Grp.GetAllEntityIds
                        Dim Oid As _AcDb.ObjectId
                        For Each Oid In Oids
                            If Ids.Contains(Oid) = False Then
                                Ids.Add(Oid)
                            End If
                        Next
                    End Using
                End If
            End If
        Next
        If Ids.Count > 0 Then
            Dim Oid As _AcDb.ObjectId
            For Each Oid In Ids
                Dim Ent As _AcDb.Entity = _
                  TrnAct.GetObject(Oid, _AcDb.OpenMode.ForRead)
                ' Each entity writes its own listing to the command line.
                Ent.List()
            Next
        Else
            MsgBox("No Objects Found", _
                MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub OrdLst_SelectedIndexChanged(sender As Object,
      e As EventArgs) Handles OrdLst.SelectedIndexChanged
        ' The first token of the item is the decimal handle; "26 Line" becomes Handle 26, which
        ' GetObjectId maps back to the entity.
        If SupExtStrings.IsValid(OrdLst.Text) = True Then
            Dim ThsStr As String = OrdLst.Text
            Dim Spt As New List(Of String)(ThsStr.Split(" "c))
            Dim Hdl As Long = Spt(0)
            Dim EntId As _AcDb.ObjectId = DatBas.GetObjectId(False, _
              New _AcDb.Handle(Hdl), 0)
            Dim Ent As _AcDb.Entity = _
                TrnAct.GetObject(EntId, _AcDb.OpenMode.ForRead)
            ' Only one entity is highlighted at a time; UpdateScreen redraws so the change shows
            ' while the form is open.
            If CurEnt IsNot Nothing Then CurEnt.Unhighlight()
            CurEnt = Ent
            CurEnt.Highlight()
            _Bcd.Application.UpdateScreen()
        End If
    End Sub

    Private Sub OrdMup_Click(sender As Object, e As EventArgs) _
      Handles OrdMup.Click
        ' Moves the selected item up by putting a copy of the item above just below it and then
        ' removing the original above. With A, B, C and B selected: insert A at 2 gives A, B, A,
        ' C, and removing index 0 gives B, A, C.
        If OrdLst.SelectedIndex > 0 Then
            OrdLst.Items.Insert(OrdLst.SelectedIndex + 1, OrdLst.Items.Item( _
                OrdLst.SelectedIndex - 1))
            OrdLst.Items.RemoveAt(OrdLst.SelectedIndex - 1)
        End If
    End Sub

    Private Sub OrdMdn_Click(sender As Object, e As EventArgs) _
      Handles OrdMdn.Click
        ' Copies the item below into the selected position and then removes the entry at
        ' SelectedIndex + 1 as read after the insert.
        If OrdLst.SelectedIndex > -1 AndAlso _
          OrdLst.SelectedIndex < OrdLst.Items.Count - 1 Then
            OrdLst.Items.Insert(OrdLst.SelectedIndex, OrdLst.Items.Item( _
                OrdLst.SelectedIndex + 1))
            OrdLst.Items.RemoveAt(OrdLst.SelectedIndex + 1)
        End If
    End Sub

    Private Sub OrdRev_Click(sender As Object, e As EventArgs) _
      Handles OrdRev.Click
        ' The selected text is reapplied after the list is rebuilt so the same entry stays
        ' selected.
        Dim SelVal As String = OrdLst.Text
        Dim OldLst As New List(Of String)
        Dim Strs As String
        For Each Strs In OrdLst.Items
            OldLst.Add(Strs)
        Next
        OldLst.Reverse()
        OrdLst.Items.Clear()
        Dim NewStr As String
        For Each NewStr In OldLst
            OrdLst.Items.Add(NewStr)
        Next
        OrdLst.Text = SelVal
    End Sub

    Private Sub OrdSrt_Click(sender As Object, e As EventArgs) _
      Handles OrdSrt.Click
        Dim SelVal As String = OrdLst.Text
        ' Keys are numeric handles, so "26 Line" and "9 Arc" sort as 9 then 26 rather than by
        ' text; the type name rides along as the value.
        Dim Temps As New SortedDictionary(Of UInt32, String)
        Dim Strs As String
        For Each Strs In OrdLst.Items
            Dim Split As New List(Of String)(Strs.Split(" "c))
            Temps.Add(Split(0), Split(1))
        Next
        OrdLst.Items.Clear()
        Dim Pair As KeyValuePair(Of UInt32, String)
        For Each Pair In Temps
            OrdLst.Items.Add(Pair.Key.ToString & " " & Pair.Value)
        Next
        OrdLst.Text = SelVal
    End Sub

    Private Sub OrdUpd_Click(sender As Object, e As EventArgs) _
      Handles OrdUpd.Click
        ' Rewrites the current row's group order to match the order list and, if possible, the
        ' draw order too.
        If GrpGrd.RowCount > 0 AndAlso OrdLst.Items.Count > 0 Then
            Dim GrpDic As _AcDb.DBDictionary = TrnAct.GetObject( _
              DatBas.GroupDictionaryId, _AcDb.OpenMode.ForWrite)
            Dim GrpNam As String = GrpGrd.Item("ColNam", _
                GrpGrd.CurrentCell.RowIndex).Value
            If GrpDic.Contains(GrpNam) = True Then
                Dim Grp As _AcDb.Group = TrnAct.GetObject(GrpDic(GrpNam), _
                  _AcDb.OpenMode.ForWrite)
                Dim GrpOids As New List(Of _AcDb.ObjectId)
                Dim Str As String
                For Each Str In OrdLst.Items
                    Dim Spt As New List(Of String)(Str.Split(" "c))
                    Dim Num As Long = Spt(0)
                    GrpOids.Add(DatBas.GetObjectId(False, _
                      New _AcDb.Handle(Num), 0))
                Next
                ' Removing every listed entity and appending them again leaves the group holding
                ' them in list order.
                Grp.Remove(SupExtObjectId.ToCollection(GrpOids))
                Grp.Append(SupExtObjectId.ToCollection(GrpOids))
                ' The list is walked backwards for draw order so the first list item ends on top:
                ' for A, B, C, moving C, then B, then A to top leaves A above B above C.
                GrpOids.Reverse()
                Dim InSpc As New List(Of Boolean)
                Dim LynSpc As _AcDb.ObjectId = _
                    _AcDb.SymbolUtilityServices.GetBlockModelSpaceId(DatBas)
                Dim Oid As _AcDb.ObjectId
                For Each Oid In GrpOids
                    Dim Ent As _AcDb.Entity = _
                        Oid.GetObject(_AcDb.OpenMode.ForRead)
                    InSpc.Add(Ent.BlockId.Equals(LynSpc))
                Next
                ' Draw order is changed only when every entity lives in model space; otherwise
                ' only the group order changes.
                If SupExtBoolean.AllTrue(InSpc) = True Then
                    Dim TgtSpc As _AcDb.BlockTableRecord = _
                        LynSpc.GetObject(_AcDb.OpenMode.ForWrite)
                    Dim Dro As _AcDb.DrawOrderTable = TgtSpc. _
                        DrawOrderTableId.GetObject(_AcDb.OpenMode.ForWrite)
                    For Each Oid In GrpOids
                        Dro.MoveToTop(New _AcDb.ObjectIdCollection( _
                            {Oid}))
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) _
      Handles ShoHlp.Click
        ' When the assembly name starts with the product name, the help page is opened from disk;
        ' otherwise ShowHelp is asked for the ObjKey topic.
        Dim fnm As String = My.Application.Info.ProductName
        If My.Application.Info.AssemblyName.StartsWith(fnm) Then
            If My.Application.Info.DirectoryPath.Contains(".bundle") Then
                Dim Pth As String = _
                    My.Application.Info.DirectoryPath
                ' Keeps the path up to and including the last separator. For example,
                ' "...\Name.bundle\Contents" becomes "...\Name.bundle\", and the help file is
                ' looked for in its Help folder.
                Dim Bak As String = Pth.Substring(0, _
                    InStrRev(Pth, IO.Path.DirectorySeparatorChar))
                Dim pdf As String = _
                    Bak & "Help/" & fnm & ".htm"
                Process.Start(pdf)
            Else
                ' Outside a bundle folder the help page is expected beside the assembly.
                Process.Start(My.Application.Info.DirectoryPath & "/" & fnm & ".htm")
            End If
        Else
            SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
        End If
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) _
      Handles TbrCpy.Click
        If GrpGrd.RowCount > 0 Then
            ' Copies the grid's clipboard content; passing True keeps the data on the clipboard
            ' after the application exits.
            Dim DtaObj As DataObject = GrpGrd.GetClipboardContent
            Clipboard.SetDataObject(DtaObj, True)
        End If
    End Sub

    Private Sub TooDot_Click(sender As Object, e As EventArgs) _
      Handles TooDot.Click
        ' Opens a fixed web address with the system's default handler.
        Process.Start("http://www.alremex.com")
    End Sub

    Private Sub ZomExt_Click(sender As Object, e As EventArgs) _
      Handles ZomExt.Click
        If GrpGrd.RowCount > 0 Then
            ' Zooms to the group named in the current cell's row.
            ObjGroupCom.ObjGroupZoom(DatBas, TrnAct, GrpGrd.Item("ColNam", GrpGrd.CurrentCell.RowIndex).Value)
        End If
    End Sub

End Class
