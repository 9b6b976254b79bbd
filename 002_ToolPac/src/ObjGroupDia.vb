' Lets the user manage the groups of the active drawing from a grid, all inside one transaction.
' MainForm_Load saves PICKSTYLE and starts that transaction, and MainForm_Shown adds one row for
' each accessible group in the group dictionary. Each later handler works through the same TrnAct,
' either directly or through the ObjGroupCom helpers: renaming, selectability, descriptions,
' ungrouping, member changes, new groups and member order. Accept commits the transaction.
' Otherwise the Dispose in FormClosing abandons the uncommitted work, and Cancel also puts back
' the saved PICKSTYLE. The hidden ColKey column keeps each group's current dictionary name so that
' edits to ColNam can be checked against it or undone.
#Region "Namespaces"
Imports DialogResult = System.Windows.Forms.DialogResult
Imports MessageBox = System.Windows.Forms.MessageBox
Imports CADApp = IntelliCAD.ApplicationServices.Core.Application
Imports CADDoc = IntelliCAD.ApplicationServices.Document
Imports CADDbx = Teigha.DatabaseServices
Imports CADEdt = IntelliCAD.EditorInput
Imports CADRtm = Teigha.Runtime
Imports CADGem = Teigha.Geometry
#End Region

Public Class ObjGroupDia

#Region "Variables"
    ''' <summary>
    ''' PICKSTYLE value read in MainForm_Load. Cancel writes it back; Accept leaves whatever GrpVar
    ''' last set.
    ''' </summary>
    Private OrgPsv As Integer = 0
    ''' <summary>
    ''' Stays True until MainForm_Load finishes, so GrpVar and IncUnn ignore the change events
    ''' raised while their starting values are assigned.
    ''' </summary>
    Private IsLoad As Boolean = True
    ''' <summary>
    ''' True while rows are added from code. GrpGrd_CurrentCellChanged does nothing while it is set,
    ''' so the member list is not rebuilt for a half-filled row.
    ''' </summary>
    Private IsInit As Boolean = True
    Private DatBas As CADDbx.Database = Nothing
    ''' <summary>
    ''' Single transaction started in MainForm_Load and shared by every handler and helper call.
    ''' Only Accept commits it, and FormClosing disposes it.
    ''' </summary>
    Private TrnAct As CADDbx.Transaction = Nothing
    ''' <summary>
    ''' Entity currently highlighted from the member list. It is unhighlighted when another entry is
    ''' picked and when the form closes.
    ''' </summary>
    Private CurEnt As CADDbx.Entity = Nothing
    ''' <summary>
    ''' Registry key for the saved check box states, also passed as the help topic.
    ''' </summary>
    Private ObjKey As String = "ObjGrpMgr"
#End Region

#Region "Events"
  Private Sub Accept_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles Accept.Click

      ' Committing before Close means the Dispose in FormClosing finds a finished transaction, so
      ' every grid edit is kept.
      TrnAct.Commit()
      DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles Cancel.Click

      ' Only PICKSTYLE needs restoring by hand; the database edits are dropped when FormClosing
      ' disposes the uncommitted transaction.
      CADApp.SetSystemVariable("PICKSTYLE", OrgPsv)
      DialogResult = Windows.Forms.DialogResult.Cancel
      Close()
    End Sub

    Private Sub FndNam_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles FndNam.Click

        Dim Nams As List(Of String)
        Dim ndx As Integer
        ' Form is disabled while the helper runs so the grid cannot change under it.
        Me.Enabled = False

        ' Every row is cleared first, so afterwards only rows whose ColNam equals one of the
        ' returned names are selected.
        Nams = ObjGroupCom.ObjGroupOwners(DatBas, TrnAct)

        For ndx = 0 To GrpGrd.RowCount - 1
            GrpGrd.Rows(ndx).Selected = False
        Next

        If Nams.Count > 0 Then
            For Each Nam As String In Nams
                For ndx = 0 To GrpGrd.RowCount - 1
                    If GrpGrd("ColNam", ndx).Value = Nam Then
                        GrpGrd.Rows(ndx).Selected = True
                    End If
                Next
            Next
        End If

        Me.Enabled = True
    End Sub

    Private Sub GrpAll_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles GrpAll.Click

        Dim Ndx As Integer

        For Ndx = 0 To (GrpGrd.RowCount - 1)

            GrpGrd.Rows(Ndx).Selected = True

        Next

    End Sub

    Private Sub GrpBak_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles GrpBak.Click

        Me.Enabled = False
        ObjGroupCom.ObjGroupBackup(DatBas, TrnAct)
        Me.Enabled = True

    End Sub

    Private Sub GrpDel_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles GrpDel.Click

        Dim Rws As List(Of DataGridViewRow)
        Dim Rtf As IEnumerator
        Dim Grp As DataGridViewRow
        Dim Nam As String

    ' Without a selection nothing is ungrouped and only a warning is shown.
    If GrpGrd.SelectedRows.Count > 0 Then
      Me.Enabled = False
      Rws = New List(Of DataGridViewRow)
      ' Rows are gathered while walking SelectedRows and removed only afterwards, because removing
      ' rows from the grid during the walk would change the collection being enumerated.
      Rtf = GrpGrd.SelectedRows.GetEnumerator
            While Rtf.MoveNext
                Grp = Rtf.Current
                Nam = GrpGrd("ColNam", Grp.Index).Value
                ' Each group is ungrouped by its displayed name inside the shared transaction
                ' before its row is dropped.
                ObjGroupCom.ObjGroupUngroup(DatBas, TrnAct, Nam)
                Rws.Add(Grp)
            End While
            Rws.Reverse()
            For Each Rw As DataGridViewRow In Rws
                GrpGrd.Rows.Remove(Rw)
            Next
            Me.Enabled = True
        Else
            MsgBox("Select one or more rows before clicking delete.", _
                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        End If

    End Sub

  Private Sub GrpGrd_CellEndEdit(ByVal sender As Object, _
       ByVal e As DataGridViewCellEventArgs) _
       Handles GrpGrd.CellEndEdit

    Dim intCol As Integer
    Dim strKey As String
    Dim strNam As String
    Dim objGrp As CADDbx.Group
    Dim objCol As CADDbx.ObjectIdCollection

    intCol = e.ColumnIndex

    ' A ColNam edit renames the group. ColKey still holds the old name, which is the key the
    ' dictionary knows it by.
    If intCol = GrpGrd.Columns("ColNam").Index Then

      strKey = GrpGrd("ColKey", e.RowIndex).Value
      strNam = GrpGrd("ColNam", e.RowIndex).Value

      ' An unchanged name touches nothing in the database.
      If strNam <> strKey Then
        Using objDic As CADDbx.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, _
                                                               CADDbx.OpenMode.ForWrite)

          ' A name already in the dictionary is refused, and the cell goes back to the old key.
          If objDic.Contains(strNam) = False Then
            Try
              ' The literal "*" skips symbol-name validation and is handed straight to Group.Name.
              ' It is the same key GrpNew uses to add an anonymous group.
              If strNam <> "*" Then
                CADDbx.SymbolUtilityServices.ValidateSymbolName(strNam, False)
              End If
              ' The group is opened through its old key, since the dictionary has not been told
              ' about the new name yet.
              objGrp = TrnAct.GetObject(objDic(strKey), _
                                                CADDbx.OpenMode.ForWrite)
              Using objGrp
                With objGrp
                  .Name = strNam
                  ' ColKey and ColNam are both read back from .Name so they hold what the database
                  ' stored, and ColAno is refreshed.
                  GrpGrd("ColKey", e.RowIndex).Value = .Name
                  GrpGrd("ColNam", e.RowIndex).Value = .Name
                  GrpGrd("ColAno", e.RowIndex).Value = .IsAnonymous
                End With
              End Using
            Catch ex As CADRtm.Exception
              ' A validation or rename failure puts the old name back in the cell, leaving ColKey
              ' and the group unchanged.
              GrpGrd("ColNam", e.RowIndex).Value = strKey
              MsgBox("Invalid Group Name", _
                     MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
            End Try
          Else
            GrpGrd("ColNam", e.RowIndex).Value = strKey
            MsgBox("Group Name Already Exists", _
                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
          End If

        End Using
      End If

    ElseIf intCol = GrpGrd.Columns("ColSel").Index Then

      ' The ColSel check box maps straight onto Group.Selectable for the group keyed by ColKey.
      strKey = GrpGrd("ColKey", e.RowIndex).Value

      Using objDic As CADDbx.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, _
                                                             CADDbx.OpenMode.ForWrite)
        Using grpObj As CADDbx.Group = TrnAct.GetObject(objDic(strKey), CADDbx.OpenMode.ForWrite)

          With grpObj
            .Selectable = CBool(GrpGrd("ColSel", e.RowIndex).Value)
          End With
        End Using
      End Using

    ElseIf intCol = GrpGrd.Columns("ColDes").Index Then

      ' Description edits are written to the group found by ColKey.
      strKey = GrpGrd("ColKey", e.RowIndex).Value

      Using objDic As CADDbx.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, _
                                                             CADDbx.OpenMode.ForWrite)
        Using grpObj As CADDbx.Group = TrnAct.GetObject(objDic(strKey), CADDbx.OpenMode.ForWrite)
          With grpObj
            .Description = GrpGrd("ColDes", e.RowIndex).Value
          End With
        End Using
      End Using

    End If
  End Sub

    Private Sub GrpNon_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles GrpNon.Click

        Dim Ndx As Integer

        For Ndx = 0 To (GrpGrd.RowCount - 1)

            GrpGrd.Rows(Ndx).Selected = False

        Next

    End Sub

    Private Sub GrpRes_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles GrpRes.Click

        Dim Grp As CADDbx.Group
        Dim Flg As Boolean

        ' The form is disabled and hidden while the restore helper runs, and shown again once the
        ' grid has caught up.
        Me.Enabled = False
        Me.Hide()
        ObjGroupCom.ObjGroupRestore(DatBas, TrnAct)

        Using GrpDic As CADDbx.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, _
                                                               CADDbx.OpenMode.ForRead)
          ' After the restore, any accessible group whose name matches no ColNam cell is appended
          ' as a new row. Groups already listed are left as they are.
          For Each Itm As DictionaryEntry In GrpDic
            Grp = TrnAct.GetObject(Itm.Value, _
                                   CADDbx.OpenMode.ForRead)

            Using Grp
              With Grp
                If .IsNotAccessible = False Then
                  Flg = False
                  For Ndx As Integer = 0 To GrpGrd.RowCount - 1
                    If GrpGrd.Rows(Ndx).Cells("ColNam").Value = Grp.Name Then
                      Flg = True
                    End If
                  Next
                  If Flg Then
                  Else
                    ' IsInit covers each Rows.Add so the new current row does not trigger a
                    ' member-list rebuild.
                    IsInit = True
                    GrpGrd.Rows.Add(.Name, .Name, .IsAnonymous, .Selectable, .NumEntities, .Description)
                    ' A new anonymous row is hidden when IncUnn is unchecked, the same rule
                    ' MainForm_Shown applies.
                    If IncUnn.Checked = False AndAlso Grp.IsAnonymous = True Then
                      GrpGrd.Rows(GrpGrd.RowCount - 1).Visible = False
                    End If
                    GrpGrd("ColKey", GrpGrd.RowCount - 1).Value = .Name
                    IsInit = False
                  End If
                End If
              End With
            End Using
          Next
        End Using

        Me.Enabled = True
        Me.Show()
    End Sub

    Private Sub GrpGrd_CurrentCellChanged(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles GrpGrd.CurrentCellChanged

        Dim strNam As String
        Dim objIds As Teigha.DatabaseServices.ObjectIdCollection

    ' The member list is rebuilt only after loading, while its panel is visible, with exactly one
    ' row selected and a current cell present.
    If IsInit = False AndAlso SplCon.Panel2Collapsed = False AndAlso GrpGrd.SelectedRows.Count = 1 AndAlso Not GrpGrd.CurrentCell Is Nothing Then
      OrdLst.Items.Clear()
      objIds = New Teigha.DatabaseServices.ObjectIdCollection
      strNam = GrpGrd("ColNam", GrpGrd.CurrentCell.RowIndex).Value
      ' ObjectId.GetObject opens through the database's top transaction, which here is TrnAct. The
      ' ColNam text is used as the dictionary key.
      For Each objId As CADDbx.ObjectId In DirectCast(DirectCast(DatBas.GroupDictionaryId.GetObject(CADDbx.OpenMode.ForRead), CADDbx.DBDictionary)(strNam) _
                                            .GetObject(CADDbx.OpenMode.ForRead), CADDbx.Group).GetAllEntityIds
        With DirectCast(objId.GetObject(CADDbx.OpenMode.ForRead), CADDbx.Entity)
          ' Entries take the form "handle TypeName", for example "1234 Line".
          ' OrdLst_SelectedIndexChanged, OrdSrt and OrdUpd all parse the decimal handle before the
          ' first space.
          OrdLst.Items.Add(.ObjectId.Handle.Value & " " & .GetType.Name)
        End With
      Next
    End If

    End Sub

    Private Sub GrpGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles GrpGrd.CurrentCellDirtyStateChanged

        ' A pending edit, such as a check box click, is committed to the cell value at once
        ' instead of waiting until the cell is left.
        If GrpGrd.IsCurrentCellDirty = True Then
            GrpGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

    End Sub

    Private Sub GrpMrk_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles GrpMrk.Click
        ObjGroupCom.ObjGroupMark()

    End Sub

    Private Sub GrpNew_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles GrpNew.Click

        Dim objDic As CADDbx.DBDictionary
        Dim objGrp As CADDbx.Group
        Dim objRes As CADEdt.PromptSelectionResult
        Dim objSle As CADDbx.SelectionSet
        Dim objIds As CADDbx.ObjectIdCollection
        Dim objBak As CADDbx.ObjectId
        Dim objSpc As CADDbx.BlockTableRecord
        Dim intCnt As Integer
        Dim blnAdd As Boolean

        ' The group dictionary is opened for write because a new group is added to it.
        objDic = TrnAct.GetObject(DatBas.GroupDictionaryId, _
                                  CADDbx.OpenMode.ForWrite)
        ' An empty-named, selectable group is stored under the key "*", which makes the dictionary
        ' give it a generated anonymous name. That generated name is then read back for the new
        ' row.
        objGrp = New CADDbx.Group("", True)
        intCnt = 0
        objDic.SetAt("*", objGrp)
        TrnAct.AddNewlyCreatedDBObject(objGrp, True)

        ' If there is a marker set, collect everything between the marked
        ' object and the last object added, and add those to the group.

        If DatBas.FingerprintGuid = ObjGroupCom.MrkIds AndAlso ObjGroupCom.MrkSpc = DatBas.CurrentSpaceId Then

      ' The marker is only used when MrkIds matches this database's fingerprint and the marked
      ' space is the current space. SelectLast supplies the newest entity, which ends the range.
      objRes = CADApp.DocumentManager.MdiActiveDocument.Editor.SelectLast()

      If objRes.Value IsNot Nothing Then

        If objRes.Value.Count = 1 Then

          objBak = objRes.Value(0).ObjectId
          objSle = objRes.Value
          objIds = New Teigha.DatabaseServices.ObjectIdCollection
          objSpc = TrnAct.GetObject(DatBas.CurrentSpaceId, _
                                    Teigha.DatabaseServices.OpenMode.ForRead)

          ' With a null marker id, collection starts at the first entity in the space. Otherwise
          ' it starts at the entity after the marker, because the flag is set only after the add
          ' check. Example: space A,B,C,D with mark B and last D collects C and D.
          blnAdd = ObjGroupCom.MrkOid.IsNull
          For Each objEdr As CADDbx.ObjectId In objSpc
            Dim objEnt As CADDbx.Entity = TrnAct.GetObject(objEdr, _
                                                           CADDbx.OpenMode.ForRead)
            If blnAdd Then
              objIds.Add(objEdr)
            End If

            If objEdr = ObjGroupCom.MrkOid Then
              blnAdd = True
            ElseIf objEdr = objBak Then
              blnAdd = False
              Exit For
            End If
          Next

                    If objIds.Count > 0 Then
                        intCnt = objIds.Count
                        objGrp.Append(objIds)
                        CADApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage("DS> Mark Found, Selecting (" _
                                                                                     & intCnt.ToString _
                                                                                     & ") Objects ... ")
                        ' MrkIds is cleared once members are added, so the same marker is not used
                        ' by a second new group.
                        ObjGroupCom.MrkIds = ""
                    End If

                End If

            End If

        End If

        ' The row is added under IsInit, then the name cell is made current and put into edit
        ' mode. Typing a name there leads to GrpGrd_CurrentCellChanged's sibling, the CellEndEdit
        ' rename away from the generated key.
        IsInit = True
        OrdLst.Items.Clear()
        GrpGrd.Rows.Add(objGrp.Name, objGrp.Name, True, True, intCnt, "")
        GrpGrd.Rows(GrpGrd.RowCount - 1).Visible = True
        GrpGrd.CurrentCell = GrpGrd.Rows(GrpGrd.RowCount - 1).Cells("ColNam")
        GrpGrd.BeginEdit(True)
        IsInit = False

    End Sub

    Private Sub GrpVar_SelectedIndexChanged(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles GrpVar.SelectedIndexChanged

        If IsLoad = False Then
            ' The list index is written straight to PICKSTYLE, so the GrpVar items must follow
            ' PICKSTYLE's values in order.
            CADApp.SetSystemVariable("PICKSTYLE", GrpVar.SelectedIndex)
        End If

    End Sub

    Private Sub IncUnn_CheckedChanged(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles IncUnn.CheckedChanged

        Dim Ndx As Integer

        If IsLoad = False Then

            GrpGrd.SuspendLayout()

            ' Checking shows every row. Unchecking hides only rows whose ColAno is True and leaves
            ' the visibility of other rows alone.
            If IncUnn.Checked Then
                For Ndx = 0 To (GrpGrd.RowCount - 1)
                    GrpGrd.Rows(Ndx).Visible = True
                Next
            Else
                For Ndx = 0 To (GrpGrd.RowCount - 1)
                    If IncUnn.Checked Then
                    Else
                        If GrpGrd("ColAno", Ndx).Value = True Then
                            GrpGrd.Rows(Ndx).Visible = False
                        End If
                    End If
                Next
            End If

            GrpGrd.ResumeLayout()

        End If

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) _
        Handles MyBase.FormClosing

        ' Check box preferences are saved only when the dialog closes with OK.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncUnn", IncUnn.Checked)
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "OrdSho", OrdSho.Checked)
        End If
        ' Any entity still highlighted from the member list is unhighlighted before the form goes.
        If CurEnt Is Nothing = False Then
            CurEnt.Unhighlight()
            CurEnt.Dispose()
        End If
        ' Disposing an uncommitted transaction discards its changes. This is what makes Cancel, or
        ' closing the window, throw away every grid edit.
        TrnAct.Dispose()
        DatBas = Nothing
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles MyBase.Load

        If My.Application.Info.AssemblyName.StartsWith("GroupManager") Then
            TooDot.Visible = True
        End If

        ' With nothing stored, the defaults are anonymous groups shown and the order panel hidden.
        IncUnn.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncUnn", _
                                                                True)
        OrdSho.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OrdSho", _
                                                                False)
        SplCon.Panel2Collapsed = Not OrdSho.Checked

        ' PICKSTYLE is saved before GrpVar is set. The SelectedIndex assignment below raises its
        ' change event while IsLoad is still True, so the value is not written back.
        OrgPsv = CADApp.GetSystemVariable("PICKSTYLE")

        DatBas = CADApp.DocumentManager.MdiActiveDocument.Database
        ' This transaction stays open for the life of the form.
        TrnAct = DatBas.TransactionManager.StartTransaction()

        GrpVar.SelectedIndex = CADApp.GetSystemVariable("PICKSTYLE")

        IsLoad = False

        GrpGrd.Focus()

    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles MyBase.Shown

        Dim Grp As CADDbx.Group
        Dim Chk As Boolean = True

        ' Pending messages are processed so the form paints before a possibly long grid fill.
        SupGenSystem.DoEvents()

        Dim GrpDic As CADDbx.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, _
                                                             CADDbx.OpenMode.ForRead)

      ' With over 1000 groups the user may decline. The grid then stays empty, and Accept and both
      ' toolbars are disabled, so only Cancel remains.
      If GrpDic.Count > 1000 AndAlso MsgBox("Drawing contains more than 1000 groups!" & vbCrLf & vbCrLf & _
                           "Continue Loading?", _
                           MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.No Then

        Chk = False
        Accept.Enabled = False
        LftBar.Enabled = False
        RgtBar.Enabled = False

      End If

      If Chk Then

        ' The progress meter is advanced once for each dictionary entry, including entries that
        ' are skipped.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Building:", GrpDic.Count)

        GrpGrd.SuspendLayout()
        GrpGrd.Rows.Clear()

        For Each Itm As DictionaryEntry In GrpDic
          Grp = TrnAct.GetObject(Itm.Value, _
                                 CADDbx.OpenMode.ForRead)

          With Grp
            ' Groups that are not accessible get no row.
            If .IsNotAccessible = False Then
              GrpGrd.Rows.Add(.Name, .Name, .IsAnonymous, .Selectable, .NumEntities, .Description)
              If IncUnn.Checked = False AndAlso Grp.IsAnonymous = True Then
                GrpGrd.Rows(GrpGrd.RowCount - 1).Visible = False
              End If
              GrpGrd("ColKey", GrpGrd.RowCount - 1).Value = .Name
            End If
          End With

          SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
        Next

        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

        GrpGrd.ResumeLayout()
        ' IsInit is cleared before the direct call so the member list is built for whichever row
        ' ends up current.
        IsInit = False
        GrpGrd_CurrentCellChanged(Nothing, Nothing)

      End If
  End Sub

    Private Sub ObjAdd_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles ObjAdd.Click

        Dim Str As String

        ' Exactly one selected row is required, and the group is taken from the current cell's
        ' row.
        If GrpGrd.SelectedRows.Count = 1 Then

            Str = GrpGrd("ColNam", GrpGrd.CurrentCell.RowIndex).Value

            Me.Enabled = False
            ObjGroupCom.ObjGroupObjAdd(DatBas, TrnAct, Str)
            ' The ColItm count is read back from the database after the helper changes membership.
            GrpGrd("ColItm", GrpGrd.CurrentCell.RowIndex).Value = ObjGroupCom.ObjGroupObjCnt(DatBas, TrnAct, Str)
            Me.Enabled = True

        Else

            MsgBox("Select a single row before adding objects", _
                   MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)

        End If

    End Sub

    Private Sub ObjDel_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles ObjDel.Click

        Dim Str As String

        If GrpGrd.SelectedRows.Count = 1 Then

            ' Removal follows the same single-row rule, and the count is refreshed afterwards.
            Str = GrpGrd("ColNam", GrpGrd.CurrentCell.RowIndex).Value

            Me.Enabled = False
            ObjGroupCom.ObjGroupObjRem(DatBas, TrnAct, Str)
            GrpGrd("ColItm", GrpGrd.CurrentCell.RowIndex).Value = ObjGroupCom.ObjGroupObjCnt(DatBas, TrnAct, Str)
            Me.Enabled = True

        Else

            MsgBox("Select a single row before adding objects", _
                   MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)

        End If

    End Sub

    Private Sub ObjLit_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles ObjLit.Click

        Dim Ids As CADDbx.ObjectIdCollection
        Dim Grp As CADDbx.Group
        Dim Str As String

        If GrpGrd.SelectedRows.Count > 0 Then
            Ids = New CADDbx.ObjectIdCollection

            Using GrpDic As CADDbx.DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, _
                                                                   CADDbx.OpenMode.ForWrite)

                ' The member ids of all selected rows are merged, and an entity shared by several
                ' groups is kept once.
                For Ndx As Integer = 0 To GrpGrd.RowCount - 1
                    If GrpGrd.Rows(Ndx).Selected Then
                        Str = GrpGrd("ColNam", Ndx).Value
                        If GrpDic.Contains(Str) Then
                            Grp = TrnAct.GetObject(GrpDic(Str), _
                                                   CADDbx.OpenMode.ForWrite)
                            Using Grp
                                With Grp
                                    For Each Id As CADDbx.ObjectId In .GetAllEntityIds
                                        If Ids.Contains(Id) Then
                                        Else
                                            Ids.Add(Id)
                                        End If
                                    Next
                                End With
                            End Using
                        End If
                    End If
                Next

            End Using

            If Ids.Count > 0 Then
                Me.Enabled = False
                ' The form is hidden while members stay highlighted. The editor prompt blocks
                ' until Enter, and then every entity is unhighlighted and the form returns.
                Me.Hide()

                For Each Id As CADDbx.ObjectId In Ids
                    DirectCast(TrnAct.GetObject(Id, CADDbx.OpenMode.ForRead), CADDbx.Entity).Highlight()
                Next

                SupExtEditor.ActEdt.GetString(vbNewLine _
                                              & "DS> Press Enter to Continue:")

                For Each Id As CADDbx.ObjectId In Ids
                    DirectCast(TrnAct.GetObject(Id, CADDbx.OpenMode.ForRead), CADDbx.Entity).Unhighlight()
                Next

                Me.Enabled = True
                Me.Show()
            Else
                MsgBox("No Objects Found", _
                       MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
            End If
        Else
            MsgBox("No Rows Selected", _
                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        End If

    End Sub

    Private Sub ObjSel_Click(ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles ObjSel.Click

    Dim Nams As New List(Of String)

    For Each Dgr As DataGridViewRow In GrpGrd.SelectedRows
      Nams.Add(Dgr.Cells("ColNam").Value)
    Next

    ' Names of every selected row are passed together to the selection helper.
    ObjGroupCom.ObjGroupSelect(DatBas, TrnAct, Nams)

  End Sub

    Private Sub OrdSho_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles OrdSho.Click

        ' GrpGrd_CurrentCellChanged is called afterwards so the list fills when the panel opens.
        ' It ignores the call while the panel is collapsed.
        SplCon.Panel2Collapsed = Not OrdSho.Checked
        GrpGrd_CurrentCellChanged(Nothing, Nothing)

    End Sub

    Private Sub ObjLst_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles ObjLst.Click

        Dim Ids As CADDbx.ObjectIdCollection
        Dim Dic As CADDbx.DBDictionary
        Dim Grp As CADDbx.Group
        Dim Str As String

        Ids = New CADDbx.ObjectIdCollection
        Dic = TrnAct.GetObject(DatBas.GroupDictionaryId, _
                                     CADDbx.OpenMode.ForWrite)

        ' The members of the selected groups are merged without duplicates, as in ObjLit_Click,
        ' and each entity's List output goes to the command line.
        For Ndx As Integer = 0 To GrpGrd.RowCount - 1
            If GrpGrd.Rows(Ndx).Selected Then
                Str = GrpGrd("ColNam", Ndx).Value
                If Dic.Contains(Str) Then
                    Grp = TrnAct.GetObject(Dic(Str), _
                                           CADDbx.OpenMode.ForWrite)
                    Using Grp
                        With Grp
                            For Each Id As CADDbx.ObjectId In .GetAllEntityIds
                                If Ids.Contains(Id) Then
                                Else
                                    Ids.Add(Id)
                                End If
                            Next
                        End With
                    End Using
                End If
            End If
        Next

        If Ids.Count > 0 Then

            For Each Id As CADDbx.ObjectId In Ids
                DirectCast(TrnAct.GetObject(Id, CADDbx.OpenMode.ForRead), CADDbx.Entity).List()
            Next

        Else

            MsgBox("No Objects Found", _
                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)

        End If

    End Sub

    Private Sub OrdLst_SelectedIndexChanged(ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles OrdLst.SelectedIndexChanged

        Dim Str As String

        ' Blank or invalid text is ignored, which covers the case where nothing is selected.
        If SupExtStrings.IsValid(OrdLst.Text) = False Then
        Else

            Str = OrdLst.Text
            Dim Hnd As Long
            Dim Dta As New List(Of String)(Str.Split(New Char() {" "c}))
            Dim Ids As CADDbx.ObjectId
            ' The text before the first space is converted to a Long handle. GetObjectId is called
            ' with False, so a missing handle is not created.
            Hnd = Dta(0)
            Ids = DatBas.GetObjectId(False, New CADDbx.Handle(Hnd), 0)
            Dim Obj As CADDbx.Entity = TrnAct.GetObject(Ids, CADDbx.OpenMode.ForRead)

            ' The earlier entity is unhighlighted first so only one member is lit at a time.
            ' UpdateScreen then redraws.
            If CurEnt IsNot Nothing Then
                CurEnt.Unhighlight()
            End If

            CurEnt = Obj
            CurEnt.Highlight()
            CADApp.UpdateScreen()

        End If

    End Sub

    Private Sub OrdMup_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles OrdMup.Click

        ' The item above the selected one is copied below it and the original removed. For
        ' example, [A,B,C] with B selected becomes [B,A,C].
        If OrdLst.SelectedIndex > 0 Then
            OrdLst.Items.Insert(OrdLst.SelectedIndex + 1, _
                                OrdLst.Items(OrdLst.SelectedIndex - 1))
            OrdLst.Items.RemoveAt(OrdLst.SelectedIndex - 1)
        End If

    End Sub

    Private Sub OrdMdn_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles OrdMdn.Click

        ' The item below the selected one is copied above it and the copy below removed, so
        ' [A,B,C] with B selected becomes [A,C,B]. The last item cannot move down.
        If OrdLst.SelectedIndex > -1 AndAlso OrdLst.SelectedIndex < OrdLst.Items.Count - 1 Then
            OrdLst.Items.Insert(OrdLst.SelectedIndex, _
                                OrdLst.Items(OrdLst.SelectedIndex + 1))
            OrdLst.Items.RemoveAt(OrdLst.SelectedIndex + 1)
        End If

    End Sub

    Private Sub OrdRev_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles OrdRev.Click

        Dim Fnd As String
        Dim Lst As List(Of String)

        ' The selected text is saved so the same entry can be selected again after the list is
        ' rebuilt in reverse.
        Fnd = OrdLst.Text

        Lst = New List(Of String)

        For Each Str As String In OrdLst.Items
            Lst.Add(Str)
        Next

        Lst.Reverse()

        OrdLst.Items.Clear()

        For Each Str As String In Lst
            OrdLst.Items.Add(Str)
        Next

        OrdLst.Text = Fnd

    End Sub

    Private Sub OrdSrt_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles OrdSrt.Click

    Dim Fnd As String
    ' Keys are handles as UInteger, so sorting is numeric and "99 Line" comes before "100 Arc".
    ' Add would throw on a repeated handle.
    Dim Lst As New SortedDictionary(Of UInteger, String)

    Fnd = OrdLst.Text

    For Each Str As String In OrdLst.Items
      Dim Dta As New List(Of String)(Str.Split(New Char() {" "c}))
      Lst.Add(Dta(0), Dta(1))
    Next

    OrdLst.Items.Clear()

    For Each Kvp As KeyValuePair(Of UInteger, String) In Lst
      OrdLst.Items.Add(Kvp.Key.ToString & " " & Kvp.Value)
    Next

    OrdLst.Text = Fnd

  End Sub

  Private Sub OrdUpd_Click(ByVal sender As System.Object, _
      ByVal e As System.EventArgs) _
      Handles OrdUpd.Click

    Dim Lst As List(Of CADDbx.ObjectId)
    Dim Bok As List(Of Boolean)
    Dim Bak As CADDbx.ObjectId
    Dim Spc As CADDbx.ObjectId
    Dim Ent As CADDbx.Entity
    Dim Otb As CADDbx.DrawOrderTable
    Dim Dbd As CADDbx.DBDictionary
    Dim Grp As CADDbx.Group
    Dim Str As String
    Dim Lng As Long

    If GrpGrd.RowCount > 0 AndAlso OrdLst.Items.Count > 0 Then
      Dbd = TrnAct.GetObject(DatBas.GroupDictionaryId, _
                             Teigha.DatabaseServices.OpenMode.ForWrite)
      ' The target group is the one in the current cell's row. Its members are rebuilt in list
      ' order by removing every listed id and appending them again.
      Str = GrpGrd("ColNam", GrpGrd.CurrentCell.RowIndex).Value
      If Dbd.Contains(Str) Then
        Grp = TrnAct.GetObject(Dbd(Str), _
                               Teigha.DatabaseServices.OpenMode.ForWrite)

        Lst = New List(Of CADDbx.ObjectId)
        For Each Str In OrdLst.Items
          Dim Dta As New List(Of String)(Str.Split(New Char() {" "c}))
          Lng = Dta(0)
          Lst.Add(DatBas.GetObjectId(False, New CADDbx.Handle(Lng), 0))
        Next

        Grp.Remove(SupExtObjectId.ToCollection(Lst))
        Grp.Append(SupExtObjectId.ToCollection(Lst))

        ' The list is reversed and each entity is moved to the top in turn. The first list entry
        ' is moved last and ends topmost: [A,B,C] draws A above B above C.
        Lst.Reverse()
        Bok = New List(Of Boolean)
        Bak = Teigha.DatabaseServices.SymbolUtilityServices.GetBlockModelSpaceId(DatBas)
        For Each Bjt As CADDbx.ObjectId In Lst
          Ent = Bjt.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
          Bok.Add(Ent.BlockId.Equals(Bak))
        Next

        ' Draw order is changed only when every member lives in model space. Otherwise only the
        ' group's member order is updated.
        If SupExtBoolean.AllTrue(Bok) Then
          Spc = DirectCast(Bak.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite), CADDbx.BlockTableRecord).DrawOrderTableId
          Otb = Spc.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
          For Each Bjt As CADDbx.ObjectId In Lst
            Otb.MoveToTop(New Teigha.DatabaseServices.ObjectIdCollection(New Teigha.DatabaseServices.ObjectId() {Bjt}))
          Next
        End If

      End If
    End If

  End Sub

  Private Sub ShoHlp_Click(ByVal sender As System.Object, _
      ByVal e As System.EventArgs) _
      Handles ShoHlp.Click

    Dim ProNam As String = My.Application.Info.ProductName

    ' Inside a ".bundle" folder the help file is taken from a Help folder beside the assembly's
    ' folder. For example, the directory "D:\X.bundle\Contents" gives "D:\X.bundle\Help\" plus the
    ' product name and ".htm".
    If My.Application.Info.AssemblyName.StartsWith(ProNam) Then
      If My.Application.Info.DirectoryPath.Contains(".bundle") Then
        Dim BldLoc As String = My.Application.Info.DirectoryPath
        System.Diagnostics.Process.Start(BldLoc.Substring(0, InStrRev(BldLoc, "\")) _
                                          & "Help\" & ProNam & ".htm")
      Else
        System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath _
                                         & "\" & ProNam & ".htm")
      End If
    Else
      ' An assembly whose name does not start with the product name uses the editor's help with
      ' ObjKey as the topic.
      SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End If

  End Sub

  Private Sub TbrCpy_Click(ByVal sender As System.Object, _
      ByVal e As System.EventArgs) _
      Handles TbrCpy.Click

    If GrpGrd.RowCount > 0 Then
      ' Grid clipboard content is placed on the clipboard, with True keeping it there after the
      ' application exits.
      Clipboard.SetDataObject(GrpGrd.GetClipboardContent, True)
    End If

  End Sub

  Private Sub TooDot_Click(ByVal sender As System.Object, _
      ByVal e As System.EventArgs) _
      Handles TooDot.Click

    Process.Start("http://www.alremex.com")

  End Sub

  Private Sub ZomExt_Click(ByVal sender As System.Object, _
      ByVal e As System.EventArgs) _
      Handles ZomExt.Click

    If GrpGrd.RowCount > 0 Then
      ' The zoom target is the group named in the current cell's row.
      ObjGroupCom.ObjGroupZoom(DatBas, TrnAct, CType(GrpGrd("ColNam", GrpGrd.CurrentCell.RowIndex).Value, String))
    End If

  End Sub

#End Region

End Class
