''' <summary>
''' A dialog that keeps named layer orders in the drawing and uses one of them to restack model
''' space objects by layer. Each order lives in WrkDic as a name mapped to a comma-joined list of
''' layers. MainForm_Load fills WrkDic from the DicNam records, and CnvOld_Click can also import
''' legacy stores into it. OrdLst shows the order names, and LayLst shows the layers for the chosen
''' order, checked and arranged; OrdSav_Click copies LayLst back into the selected order.
''' Accept_Click does all the writing: it removes the queued legacy stores and deleted records,
''' stores every order, then moves objects layer by layer. Only OrdRen_Click writes to the drawing
''' straight away.
''' </summary>
Public Class DisOrderByLayer

    ''' <summary>
    ''' Holds the drawing's layer names, sorted and filled at Load. It decides which saved layers an
    ''' order can show and supplies the unchecked layers that follow. LayScn_Click declares a local
    ''' with the same name, so code there must use Me.WrkLst to reach this field.
    ''' </summary>
    Dim WrkLst As List(Of String)
    ''' <summary>
    ''' Maps each order name to its layers joined by commas in stacking order, e.g. "L3,L1".
    ''' ListRefresh lists the sorted keys in OrdLst, and every edit stays here until Accept_Click
    ''' writes it.
    ''' </summary>
    Dim WrkDic As New SortedDictionary(Of String, String)
    ''' <summary>
    ''' Legacy entries converted and stored sets deleted here; OK removes them from the drawing.
    ''' </summary>
    Dim CnvLeg As New List(Of String)
    Dim DelLst As New List(Of String)

    Private Const OldOne As String = "DSDOBYLAY10" 'Obsolete Vers 10.0
    Private Const OldTwo As String = "DSDOBYLAY" 'Obsolete Current Vers

    Public Sub New()

        InitializeComponent()

        ' Accept_Click has no Handles clause, so it is attached here, after InitializeComponent
        ' has created the button.
        AddHandler Accept.Click, AddressOf Accept_Click

    End Sub

    ''' <summary>
    ''' Closing here skips Accept_Click, so WrkDic edits, conversions and queued deletions are
    ''' dropped; only a rename has already reached the drawing.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Imports one legacy store per click into WrkDic. OldOne is tried first; once it is in CnvLeg,
    ''' a second click moves on to OldTwo. Nothing is removed from the drawing here, so Cancel
    ''' leaves the legacy data in place.
    ''' </summary>
    Private Sub CnvOld_Click(sender As Object, e As EventArgs) Handles CnvOld.Click

        With Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

            Using Trans = .TransactionManager.StartTransaction

                Dim dBDictionary As Teigha.DatabaseServices.DBDictionary = Trans.GetObject(.NamedObjectsDictionaryId, Teigha.DatabaseServices.OpenMode.ForWrite)

                If dBDictionary.Contains(OldOne) AndAlso Not CnvLeg.Contains(OldOne) Then

                    Dim xRecord As Teigha.DatabaseServices.Xrecord = Trans.GetObject(dBDictionary.GetAt(OldOne), Teigha.DatabaseServices.OpenMode.ForWrite)

                    Dim xRecBuf = xRecord.Data
                    Dim xRecTvc = xRecBuf.AsArray
                    Dim xRecLen = xRecTvc.Length

                    If xRecLen > 0 Then

                        Dim CurNam As String = ""
                        Dim CurVal As String = ""

                        ' The record is a flat run of groups: 300 opens a name, each 301 adds a
                        ' layer, and 302 stores the pair. E.g. 300 "A", 301 "L1", 301 "L2", 302
                        ' gives WrkDic("A") = "L1,L2"; a name with no closing 302 is not stored.
                        For Each TvCurr In xRecTvc

                            With TvCurr

                                Select Case .TypeCode
                                    Case 300
                                        CurNam = .Value
                                        CurVal = ""
                                    Case 301
                                        CurVal &= IIf(CurVal.IsValid, ",", "")
                                        CurVal &= .Value
                                    Case 302
                                        If Not WrkDic.ContainsKey(CurNam) Then
                                            WrkDic.Add(CurNam, CurVal)
                                        Else
                                            WrkDic(CurNam) = CurVal
                                        End If
                                End Select

                            End With

                        Next

                    End If

                    ' The old entry is removed at OK, even when its record is empty.
                    CnvLeg.Add(OldOne)

                    ListRefresh()

                ElseIf dBDictionary.Contains(OldTwo) AndAlso Not CnvLeg.Contains(OldTwo) Then

                    ' In this format each order is its own record under the OldTwo dictionary,
                    ' named by the key.
                    Dim KeyLst = XRecordKeys(ActDbs, OldTwo)

                    If KeyLst.Count > 0 Then

                        For Each NamStr In KeyLst

                            ' These entries are temporary: ListRefresh below rebuilds OrdLst from
                            ' WrkDic, so the name of a skipped record disappears again.
                            OrdLst.Items.Add(NamStr)

                            Dim xRecBuf = SupExtDatabase.XRecordGet(ActDbs, OldTwo, NamStr)

                            If Not xRecBuf Is Nothing Then

                                Dim xRecTvc = xRecBuf.AsArray
                                ' Only records whose first value reads "2.0" are converted; that
                                ' first value is a marker, so copying starts at index 1.
                                If xRecTvc(0).Value.ToString = "2.0" Then

                                    Dim ValStr = ""
                                    For Itm = 1 To xRecTvc.Length - 1
                                        ValStr &= IIf(ValStr.IsValid, ",", "")
                                        ValStr &= xRecTvc(Itm).Value
                                    Next

                                    ' Like the 302 case above, a name already in WrkDic is
                                    ' overwritten.
                                    WrkDic(NamStr) = ValStr

                                End If
                            End If

                        Next

                        ' When the OldTwo dictionary has no keys, nothing is queued or refreshed
                        ' and no message is shown.
                        CnvLeg.Add(OldTwo)

                        ListRefresh()

                    End If

                Else

                    MsgBox("Drawing Contains No Convertable Data", vbExclamation, Me.Text)

                End If

                ' This transaction only read data; the legacy entries are removed later by
                ' Accept_Click.
                Trans.Commit()

            End Using

        End With

    End Sub

    Private Sub LayInv_Click(sender As Object, e As EventArgs) Handles LayInv.Click

        For Inx = 0 To LayLst.Items.Count - 1

            LayLst.SetItemChecked(Inx, Not LayLst.GetItemChecked(Inx))

        Next

    End Sub

    ''' <summary>
    ''' Reverses the checked layers among themselves and puts them first, with unchecked layers
    ''' following in their existing order. E.g. A checked, B, C checked, D becomes C checked, A
    ''' checked, B, D.
    ''' </summary>
    Private Sub LayRev_Click(sender As Object, e As EventArgs) Handles LayRev.Click

        Dim WrkCec As New List(Of String) 'Checked List
        Dim WrkUcl As New List(Of String) 'Unchecked List

        For Inx = 0 To LayLst.Items.Count - 1
            If LayLst.GetItemChecked(Inx) Then
                WrkCec.Add(LayLst.Items(Inx))
            Else
                WrkUcl.Add(LayLst.Items(Inx))
            End If
        Next

        WrkCec.Reverse()

        LayLst.Items.Clear()

        For Each LayChk In WrkCec
            LayLst.Items.Add(LayChk, True)
        Next
        For Each LayUcl In WrkUcl
            LayLst.Items.Add(LayUcl, False)
        Next

    End Sub

    ''' <summary>
    ''' Checks the layers that hold objects in model space, in the order their objects are met, and
    ''' lists them first. The rest of the drawing's layers follow unchecked, in the field's sorted
    ''' order.
    ''' </summary>
    Private Sub LayScn_Click(sender As Object, e As EventArgs) Handles LayScn.Click

        ' This local list shadows the field, which is why the loop further down uses Me.WrkLst.
        Dim WrkLst As New List(Of String)

        With Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

            ' The transaction is never committed, so it ends aborted; it is only used for reading
            ' entities.
            Using Trans = .TransactionManager.StartTransaction

                Dim BloTab As Teigha.DatabaseServices.BlockTable = .BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
                Dim BloRec As Teigha.DatabaseServices.BlockTableRecord = BloTab(Teigha.DatabaseServices.BlockTableRecord.ModelSpace).GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)

                For Each ObjIdr In BloRec

                    Dim Objrec As Teigha.DatabaseServices.Entity = Trans.GetObject(ObjIdr, Teigha.DatabaseServices.OpenMode.ForRead)

                    Dim LayNam = Objrec.Layer

                    If Not WrkLst.Contains(LayNam) Then
                        WrkLst.Add(LayNam)
                    End If

                Next

            End Using

        End With

        If WrkLst.Count > 0 Then

            LayLst.Items.Clear()

            For Each LayItm In WrkLst
                LayLst.Items.Add(LayItm, True)
            Next

            For Each LayWrk In Me.WrkLst
                If Not LayLst.Items.Contains(LayWrk) Then
                    LayLst.Items.Add(LayWrk, False)
                End If
            Next

        Else

            ' LayLst is left unchanged when model space holds no objects.
            MsgBox("No Objects Found", vbExclamation, Me.Text)

        End If


    End Sub

    Private Sub LaySrt_Click(sender As Object, e As EventArgs) Handles LaySrt.Click

        ' Turning Sorted on sorts the current items alphabetically once. Turning it off again lets
        ' the move buttons insert items at the positions they ask for.
        LayLst.Sorted = True
        LayLst.Sorted = False

    End Sub

    ''' <summary>
    ''' Rebuilds OrdLst from WrkDic's sorted keys and clears the selection. With SelectedIndex at
    ''' -1, OrdLst_SelectedIndexChanged returns early, so LayLst keeps what it shows.
    ''' </summary>
    Private Sub ListRefresh()

        OrdLst.Items.Clear()

        For Each StrKey In WrkDic
            OrdLst.Items.Add(StrKey.Key)
        Next

        OrdLst.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Copies the selected item to the end, removes the original and reapplies its check, because
    ''' Insert adds items unchecked. The last item is excluded, since it is already at the bottom.
    ''' </summary>
    Private Sub MovBot_Click(sender As Object, e As EventArgs) Handles MovBot.Click

        If LayLst.SelectedIndex > -1 AndAlso LayLst.SelectedIndex < LayLst.Items.Count - 1 Then

            Dim WrkStr As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex)

            LayLst.Items.Insert(LayLst.Items.Count, LayLst.Items.Item(LayLst.SelectedIndex))
            LayLst.Items.RemoveAt(LayLst.SelectedIndex)
            LayLst.SetItemChecked(LayLst.Items.Count - 1, WrkStr)

        End If

    End Sub

    ''' <summary>
    ''' Moves the selection up by moving its upper neighbour down. E.g. A, B, C with B selected at
    ''' 1: A is inserted at 2, giving A, B, A, C, then index 0 is removed, giving B, A, C. The
    ''' selection follows B to 0, so the copied A is at SelectedIndex + 1 and gets its check back
    ''' there.
    ''' </summary>
    Private Sub MovUpp_Click(sender As Object, e As EventArgs) Handles MovUpp.Click

        If LayLst.SelectedIndex > 0 Then

            Dim WrkStr As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex - 1)

            LayLst.Items.Insert(LayLst.SelectedIndex + 1, LayLst.Items.Item(LayLst.SelectedIndex - 1))
            LayLst.Items.RemoveAt(LayLst.SelectedIndex - 1)
            LayLst.SetItemChecked(LayLst.SelectedIndex + 1, WrkStr)

        End If

    End Sub

    ''' <summary>
    ''' Moves the lower neighbour up instead. E.g. A, B, C with A selected at 0: B is inserted at 0,
    ''' giving B, A, B, C, and the selection shifts to 1. Removing SelectedIndex + 1 drops the old
    ''' B, and the copy at SelectedIndex - 1 gets B's check back.
    ''' </summary>
    Private Sub MovDnn_Click(sender As Object, e As EventArgs) Handles MovDnn.Click

        If LayLst.SelectedIndex > -1 AndAlso LayLst.SelectedIndex < LayLst.Items.Count - 1 Then

            Dim WrkStr As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex + 1)

            LayLst.Items.Insert(LayLst.SelectedIndex, LayLst.Items.Item(LayLst.SelectedIndex + 1))

            LayLst.Items.RemoveAt(LayLst.SelectedIndex + 1)

            LayLst.SetItemChecked(LayLst.SelectedIndex - 1, WrkStr)

        End If

    End Sub

    ''' <summary>
    ''' Inserting the copy at 0 pushes the selection down one place, so the following RemoveAt drops
    ''' the original. E.g. C selected at 2 in A, B, C gives C, A, B, C with the selection at 3, then
    ''' C, A, B.
    ''' </summary>
    Private Sub MovTop_Click(sender As Object, e As EventArgs) Handles MovTop.Click

        If LayLst.SelectedIndex > 0 Then

            Dim WrkStr As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex)

            LayLst.Items.Insert(0, LayLst.Items.Item(LayLst.SelectedIndex))
            LayLst.Items.RemoveAt(LayLst.SelectedIndex)
            LayLst.SetItemChecked(0, WrkStr)

        End If

    End Sub

    '============================================================= DICTIONARY

    Private Const DicNam As String = "DSDOBYLAYER"
    ''' <summary>
    ''' DicNam is the named-object dictionary that holds one record per order; ObjKey names this
    ''' dialog's registry values and its help topic.
    ''' </summary>
    Private ObjKey As String = "DisOrdLay"

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' The splitter position is saved as the left panel's width and restored in MainForm_Load.
        RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If Not Debugger.IsAttached Then Me.Text = "ToolPac " & Me.Text

        ' The current width is the fallback when no value has been saved yet.
        SplCon.SplitterDistance = CInt(RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width))

        '===== LOAD SAVED LIST

        Using Trans = ActDbs.TransactionManager.StartTransaction

            ' Each key under DicNam is one order. Its record's values are joined back into the
            ' comma form WrkDic keeps, so values L3 and L1 become "L3,L1".
            Dim KeyAry = XRecordKeys(ActDbs, DicNam)

            If KeyAry.Count > 0 Then

                For Each KeyWrd In KeyAry

                    Dim xRecBuf = SupExtDatabase.XRecordGet(ActDbs, DicNam, KeyWrd)

                    If Not xRecBuf Is Nothing Then

                        ' Replaced by ListRefresh below, which lists WrkDic's keys in sorted
                        ' order.
                        OrdLst.Items.Add(KeyWrd)


                        Dim ValStr = ""

                        For Each xRecTyp In xRecBuf

                            ValStr &= IIf(ValStr.IsValid, ",", "")
                            ValStr &= xRecTyp.Value

                        Next

                        WrkDic.Add(KeyWrd, ValStr)

                    End If

                Next

                ListRefresh()

            End If

            ' Keeps the drawing's sorted layer names in the field for later rebuilds of LayLst;
            ' every layer starts unchecked.
            WrkLst = LayerList(ActDbs, False)

            WrkLst.Sort()

            LayLst.Items.AddRange(WrkLst.ToArray)

            Trans.Commit()


        End Using

        '=====

        AddNam.Text = DateTimeKey(Nothing)

        ' Lets the form see Escape in MainForm_KeyDown before the focused control does.
        Me.KeyPreview = True

    End Sub

    ''' <summary>
    ''' Adds an order with no layers; it stays empty until OrdSav_Click copies checked layers into
    ''' it.
    ''' </summary>
    Private Sub OrdAdd_Click(sender As Object, e As EventArgs) Handles OrdAdd.Click

        If AddNam.Text.IsValid Then

            If Not WrkDic.ContainsKey(AddNam.Text) Then

                WrkDic.Add(AddNam.Text, "")

                ListRefresh()

            Else

                MsgBox("Name Already Exists", vbExclamation, Me.Text)

            End If

        Else

            MsgBox("Invalid Name Specified", vbExclamation, Me.Text)

        End If


    End Sub

    ''' <summary>
    ''' Copies the selected order's layer string under the name in AddNam, using OrdLst.Text as the
    ''' source key.
    ''' </summary>
    Private Sub OrdCpy_Click(sender As Object, e As EventArgs) Handles OrdCpy.Click

        If AddNam.Text.IsValid Then

            If Not WrkDic.ContainsKey(AddNam.Text) Then

                If OrdLst.SelectedIndex > -1 Then

                    WrkDic.Add(AddNam.Text, WrkDic(OrdLst.Text))

                    ListRefresh()

                Else

                    MsgBox("No Source Selected", vbExclamation, Me.Text)

                End If

            Else

                MsgBox("Name Already Exists", vbExclamation, Me.Text)

            End If

        Else

            MsgBox("Invalid Name Specified", vbExclamation, Me.Text)

        End If


    End Sub

    ''' <summary>
    ''' DelLst only gets names that were really removed from WrkDic, so nothing is queued when no
    ''' order is selected.
    ''' </summary>
    Private Sub OrdDel_Click(sender As Object, e As EventArgs) Handles OrdDel.Click

        ' The drawing record is removed at OK.
        If WrkDic.Remove(OrdLst.Text) Then DelLst.Add(OrdLst.Text)
        ListRefresh()

    End Sub

    ''' <summary>
    ''' Rebuilds LayLst for the chosen order: saved layers come first, checked and in saved order,
    ''' then every other drawing layer unchecked in sorted order. Check changes not yet saved with
    ''' OrdSav_Click are lost.
    ''' </summary>
    Private Sub OrdLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OrdLst.SelectedIndexChanged

        If OrdLst.SelectedIndex < 0 Then Exit Sub

        LayLst.Items.Clear()

        Dim StrAry() As String

        Dim CurStr As String = WrkDic(OrdLst.Text)

        '===== LOAD SAVED ITEMS

        StrAry = CurStr.Split({","c})

        For Each LayStr In StrAry

            ' Saved names missing from the drawing's layer list, and repeats, are dropped. E.g.
            ' "L3,Gone,L1" with layers L1, L2, L3 lists L3 and L1 checked, then L2.
            If WrkLst.Contains(LayStr) AndAlso Not LayLst.Items.Contains(LayStr) Then
                LayLst.Items.Add(LayStr, True)
            End If

        Next

        '===== LOAD REMAINING

        For Each LayWrk In Me.WrkLst
            If Not LayLst.Items.Contains(LayWrk) Then
                LayLst.Items.Add(LayWrk, False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Needs exactly one selected order and a valid, unused name; otherwise it does nothing and
    ''' shows no message. Unlike the other edits, the rename is committed to the drawing at once, so
    ''' Cancel does not undo it.
    ''' </summary>
    Private Sub OrdRen_Click(sender As Object, e As EventArgs) Handles OrdRen.Click

        If OrdLst.SelectedItems.Count = 1 Then

            If AddNam.Text.IsValid Then

                Dim OldNam As String = OrdLst.Text
                Dim NewNam As String = AddNam.Text

                If Not WrkDic.ContainsKey(NewNam) Then

                    Using Trans = ActDbs.TransactionManager.StartTransaction

                        XRecordRename(ActDbs, DicNam, OldNam, NewNam)

                        Trans.Commit()

                    End Using

                    SupExtDictionary.Rename(WrkDic, OldNam, NewNam)

                    ' A freshly generated name is put in place for the next add.
                    AddNam.Text = DateTimeKey(Nothing)

                    ListRefresh()

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Stores the checked layers, in list order, as the selected order's string. E.g. L3 checked,
    ''' L2, L1 checked gives "L3,L1". Without a selection the result is discarded, and only WrkDic
    ''' changes.
    ''' </summary>
    Private Sub OrdSav_Click(sender As Object, e As EventArgs) Handles OrdSav.Click

        Dim PutStr As String = ""

        For Each LayItm As String In LayLst.CheckedItems

            PutStr &= IIf(PutStr.IsValid, ",", "")
            PutStr &= LayItm

        Next

        If OrdLst.SelectedIndex > -1 Then WrkDic(OrdLst.Text) = PutStr

    End Sub

    ''' <summary>
    ''' Stores every order (one 1003 entry a layer) and moves the objects of the checked layers to
    ''' the top in model space, the first checked layer last so it ends topmost.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs)

        Using Trans = ActDbs.TransactionManager.StartTransaction

            EchoString(ActEdt, "DS> Storing XRecord Dictionary ... ", False)
            Dim NodDic As Teigha.DatabaseServices.DBDictionary = Trans.GetObject(ActDbs.NamedObjectsDictionaryId, Teigha.DatabaseServices.OpenMode.ForWrite)
            ' Legacy stores converted by CnvOld_Click are removed now.
            For Each LegNam In CnvLeg
                If NodDic.Contains(LegNam) Then NodDic.Remove(LegNam)
            Next
            If NodDic.Contains(DicNam) Then
                Dim OrdDic As Teigha.DatabaseServices.DBDictionary = Trans.GetObject(NodDic.GetAt(DicNam), Teigha.DatabaseServices.OpenMode.ForWrite)
                ' Deletions run before the writes below, so an order deleted and then added again
                ' under the same name is written back rather than lost.
                For Each DelNam In DelLst
                    If OrdDic.Contains(DelNam) Then OrdDic.Remove(DelNam)
                Next
            End If
            For Each WrkPrt In WrkDic
                Using WrkBuf As New Teigha.DatabaseServices.ResultBuffer
                    ' Each comma part becomes one 1003 value. An empty order splits into a single
                    ' empty string and is stored as one empty entry.
                    For Each LayNam In WrkPrt.Value.Split(","c)
                        WrkBuf.Add(New Teigha.DatabaseServices.TypedValue(1003, LayNam))
                    Next
                    SupExtDatabase.XRecordSet(ActDbs, DicNam, WrkPrt.Key, WrkBuf)
                End Using
            Next
            EchoString(ActEdt, "DS> Storing XRecord Dictionary ... Done.", True)

            ' Restacking uses LayLst's current checked items rather than the stored string, so
            ' unsaved check changes still take effect. A selected order is only required to be
            ' present.
            If OrdLst.SelectedIndex > -1 And LayLst.CheckedItems.Count > 0 Then

                EchoString(ActEdt, "DS> Ordering Objects ... ", False)
                Dim ChkLst As New List(Of String)
                For Each LayItm As String In LayLst.CheckedItems
                    ChkLst.Add(LayItm)
                Next
                ' MoveToTop places each batch above everything moved before it, so working in
                ' reverse leaves the first checked layer on top. E.g. checked L3, L1: L1 is moved
                ' first, then L3 over it.
                ChkLst.Reverse()

                Dim BloTab As Teigha.DatabaseServices.BlockTable = ActDbs.BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
                Dim BloRec As Teigha.DatabaseServices.BlockTableRecord = BloTab(Teigha.DatabaseServices.BlockTableRecord.ModelSpace).GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
                Dim DrwOrd As Teigha.DatabaseServices.DrawOrderTable = Trans.GetObject(BloRec.DrawOrderTableId, Teigha.DatabaseServices.OpenMode.ForWrite)

                ProgressInit(ActEdt, "Processing: ", ChkLst.Count)
                For Each LayNam In ChkLst
                    ' Group 8 selects by layer, and group 410 "Model" limits the selection to
                    ' model space, matching the block record whose draw order table is changed.
                    Dim SelRes = ActEdt.SelectAll(New Bricscad.EditorInput.SelectionFilter(New Teigha.DatabaseServices.TypedValue() {New Teigha.DatabaseServices.TypedValue(8, SupExtLayer.EscWild(LayNam)), New Teigha.DatabaseServices.TypedValue(410, "Model")}))
                    ' When nothing matches, Value is Nothing and the layer is skipped, though
                    ' progress still advances.
                    If SelRes.Value IsNot Nothing Then DrwOrd.MoveToTop(New Teigha.DatabaseServices.ObjectIdCollection(SelRes.Value.GetObjectIds))
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
                EchoString(ActEdt, "DS> Ordering Objects ... Done.", True)

            Else
                EchoString(ActEdt, "DS> No Order Selected or No Layers Checked.", False)
            End If

            Trans.Commit()

        End Using

        Me.Close()

    End Sub

    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click

        For Inx = 0 To LayLst.Items.Count - 1

            LayLst.SetItemChecked(Inx, True)

        Next

    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click

        For Inx = 0 To LayLst.Items.Count - 1

            LayLst.SetItemChecked(Inx, False)

        Next

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' Selecting the whole text on click lets a typed name replace the generated one.
    ''' </summary>
    Private Sub AddNam_Click(sender As Object, e As EventArgs) Handles AddNam.Click

        AddNam.SelectAll()

    End Sub

    Private Sub AddNam_Enter(sender As Object, e As EventArgs) Handles AddNam.Enter

    End Sub

End Class
