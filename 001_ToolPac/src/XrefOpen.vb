' Lists the external references and overlays inserted in the active drawing and lets the user
' choose which ones to open. On load, each such block definition with at least one insert becomes
' a grid row holding a tick box, its name, its insert count and its path. The tick boxes can be
' set by hand, all at once, cleared, or set by picking inserts in the drawing. Accept copies the
' paths of ticked rows into OpnCol, records the UseNew choice in OpnIns, and closes the form.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Bricscad.EditorInput

Public Class XrefOpen
    ''' <summary>
    ''' Comma-joined names of the listed references, built on load and used as the block-name filter
    ''' when picking inserts.
    ''' </summary>
    Private BlkStr As String = ""
    Private ObjKey As String = "XrfOpnDwg"

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Actdb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Acttrans As Transaction = Actdb.TransactionManager.StartTransaction
            Using BlkTbl As BlockTable = Actdb.BlockTableId.GetObject(OpenMode.ForRead)
                For Each BtrId As ObjectId In BlkTbl
                    Dim btr As BlockTableRecord = Acttrans.GetObject(BtrId, OpenMode.ForRead)
                    ' Layout blocks are skipped so only block definitions are tested for the
                    ' reference flags.
                    If Not btr.IsLayout Then
                        If btr.IsFromExternalReference Or btr.IsFromOverlayReference Then
                            ' Filter codes 0 and 2 restrict the search to INSERT entities whose
                            ' block name equals this reference's name.
                            Dim FldSsts() As Short = {0, 2}
                            Dim FldVals() As String = {"INSERT", btr.Name}
                            Dim InsHnds As List(Of Long) = AcdApp.GetSelectSetX(FldSsts, FldVals, "", Nothing)
                            ' Unplaced references are left out, so a reference inserted 3 times
                            ' shows a count of "3" and one never inserted gets no row.
                            If InsHnds.Count > 0 Then
                                Dim idTmp As ObjectId = Actdb.GetObjectId(False, New Handle(InsHnds.Item(0)), 0)
                                Dim InsRef As BlockReference = Acttrans.GetObject(idTmp, OpenMode.ForRead)
                                PrcGrd.Rows.Add(False, btr.Name, InsHnds.Count.ToString, btr.PathName)
                                ' Puts a comma between names so a single filter string can match
                                ' any listed reference.
                                BlkStr &= IIf(BlkStr.IsValid, ",", "")
                                BlkStr &= btr.Name
                            End If
                        End If
                    End If
                Next
            End Using
        End Using
        ' With no inserted references there is nothing to tick or accept, so the selection and
        ' accept buttons are disabled.
        If BlkStr.Length = 0 Then
            Accept.Enabled = False
            DwgSel.Enabled = False
            SelAll.Enabled = False
            SelNon.Enabled = False
        End If
    End Sub

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim RowInd As Int16
        OpnCol.Clear()
        For RowInd = 0 To PrcGrd.RowCount - 1
            ' Only ticked rows contribute, and what is collected is the reference path, not its
            ' name.
            If PrcGrd.Item("_Select", RowInd).Value = True Then OpnCol.Add(PrcGrd.Item("_Path", RowInd).Value)
        Next
        OpnIns = UseNew.Checked
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DwgSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DwgSel.Click
        If BlkStr.IsValid Then
            Dim FldSsts() As Short = {0, 2}
            ' Using the joined names lets the user pick only inserts of listed references.
            Dim FldVals() As String = {"INSERT", BlkStr}
            Dim InsHnds As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Xrefs ...", FldSsts, FldVals)
            If InsHnds.Count > 0 Then
                Dim Actdb = Application.DocumentManager.MdiActiveDocument.Database
                Using Acttrans As Transaction = Actdb.TransactionManager.StartTransaction
                    For Each InsHnd As Long In InsHnds
                        Dim idTmp As ObjectId = Actdb.GetObjectId(False, New Handle(InsHnd), 0)
                        Dim InsRef As BlockReference = Acttrans.GetObject(idTmp, OpenMode.ForRead)
                        Dim TstBtr As BlockTableRecord = Acttrans.GetObject(InsRef.BlockTableRecord, OpenMode.ForRead)
                        For RowInd As Int16 = 0 To PrcGrd.RowCount - 1
                            ' Names are compared in upper case so a pick ticks its row regardless
                            ' of letter case.
                            If PrcGrd.Item("_Name", RowInd).Value.ToString.ToUpper = TstBtr.Name.ToUpper Then
                                PrcGrd.Item("_Select", RowInd).Value = True
                            End If
                        Next
                    Next
                End Using
            End If
        End If
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
        For RowInd As Int16 = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item("_Select", RowInd).Value = True
        Next
    End Sub

    Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
        For RowInd As Int16 = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item("_Select", RowInd).Value = False
        Next
    End Sub
End Class
