' A form that stores named layer orders in the active drawing's named objects dictionary and
' applies one of them to the draw order of model space. On load, records from the DSDOBYLAYER
' dictionary are read into WrkDic as comma-joined layer strings, and the checked list is filled
' with the drawing's layers. Edits change only WrkDic, CnvLeg and DelLst, except rename, which
' writes at once. Accept removes converted legacy entries and deleted records, then rewrites every
' WrkDic entry, then moves the objects of each checked layer to the top. Cancel and Escape close
' without storing anything.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ei = IntelliCAD.EditorInput
Imports ap = IntelliCAD.ApplicationServices
Imports ted = Teigha.DatabaseServices


Public Class DisOrderByLayer
	''' <summary>
	''' Sorted names of all drawing layers, set in Load; the layer-list handlers use it to filter
	''' stored layers and to append unchecked ones.
	''' </summary>
	Private WrkLst As List(Of String)
	''' <summary>
	''' Order name mapped to its comma-separated layer names in sequence; being sorted, it makes
	''' ListRefresh show names alphabetically.
	''' </summary>
	Private WrkDic As New SortedDictionary(Of String, String)
	''' <summary>
	''' Legacy dictionary keys already converted in this session; it stops a second conversion, and
	''' Accept deletes these keys.
	''' </summary>
	Private CnvLeg As New List(Of String)
	''' <summary>
	''' Order names removed in the form; Accept deletes their stored records before writing.
	''' </summary>
	Private DelLst As New List(Of String)


	Private Const OldOne As String = "DSDOBYLAY10"
	Private Const OldTwo As String = "DSDOBYLAY"
	Private Const DicNam As String = "DSDOBYLAYER"

	''' <summary>
	''' Used as the registry section for the splitter width and as the help topic.
	''' </summary>
	Private ObjKey As String = "DisOrdLay"

#Region " - Local Methods "

	''' <summary>
	''' Converts at most one legacy format per click: OldOne first, and OldTwo only when OldOne is
	''' absent or already converted.
	''' </summary>
	Private Sub CnvOld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CnvOld.Click

		Dim WrkBse As Database = ap.Core.Application.DocumentManager.MdiActiveDocument.Database

		Using WrkTrn As Teigha.DatabaseServices.Transaction = WrkBse.TransactionManager.StartTransaction
			Dim LegDic As DBDictionary = WrkTrn.GetObject(WrkBse.NamedObjectsDictionaryId, OpenMode.ForWrite)
			If LegDic.Contains(OldOne) AndAlso Not CnvLeg.Contains(OldOne) Then
				Dim Stuff As Array = DirectCast(WrkTrn.GetObject(LegDic.GetAt(OldOne), OpenMode.ForWrite), Xrecord).Data.AsArray
				If Stuff.Length > 0 Then
					Dim GrpKey As String = ""
					Dim layKey As String = ""
					For Each Thingy As TypedValue In Stuff
						' The Xrecord is a flat stream where 300 starts a group and resets its
						' layers, 301 appends a layer, and 302 stores the group. Example: 300 "A",
						' 301 "L1", 301 "L2", 302 gives WrkDic("A") = "L1,L2"; an existing key is
						' overwritten.
						Select Case Thingy.TypeCode
							Case 300 : GrpKey = CStr(Thingy.Value) : layKey = ""
							Case 301 : layKey = layKey & IIf(IsValid(layKey), ",", "") : layKey = layKey & Thingy.Value
							Case 302
								If Not WrkDic.ContainsKey(GrpKey) Then
									WrkDic.Add(GrpKey, layKey)
								Else
									WrkDic(GrpKey) = layKey
								End If
						End Select
					Next
				End If
				' Marked even when the record held no data, so Accept still removes the legacy
				' entry.
				CnvLeg.Add(OldOne)
				ListRefresh()
			ElseIf LegDic.Contains(OldTwo) AndAlso Not CnvLeg.Contains(OldTwo) Then
				' Each record key is an order name, and only records whose first value is "2.0"
				' are converted, with the remaining values joined by commas.
				Dim Stuff As List(Of String) = XRecordKeys(ActDbs(), OldTwo)
				If Stuff.Count > 0 Then
					For Each Itm As String In Stuff
						' ListRefresh rebuilds OrdLst from WrkDic, so a name added here stays
						' listed only if its record was converted.
						OrdLst.Items.Add(Itm)
						Dim InfBuf As ResultBuffer = XRecordGet(ActDbs(), OldTwo, Itm)
						If InfBuf IsNot Nothing Then
							Dim Info() As TypedValue = InfBuf.AsArray
							If Info(0).Value.ToString = "2.0" Then
								Dim tmpStr As String = ""
								For inx As Integer = 1 To Info.Length - 1
									tmpStr = tmpStr & IIf(IsValid(tmpStr), ",", "")
									tmpStr = tmpStr & Info(inx).Value
								Next
								WrkDic(Itm) = tmpStr
							End If
						End If
					Next
					CnvLeg.Add(OldTwo)
					ListRefresh()
				End If
			Else
				MsgBox("Drawing Contains No Convertable Data", MsgBoxStyle.Exclamation, Text)
			End If
			WrkTrn.Commit()
		End Using

	End Sub

	''' <summary>
	''' Flips the check state of every layer.
	''' </summary>
	Private Sub LayInv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayInv.Click

		For inx As Integer = 0 To LayLst.Items.Count - 1
			LayLst.SetItemChecked(inx, Not LayLst.GetItemChecked(inx))
		Next

	End Sub

	''' <summary>
	''' Puts the checked layers first, in reverse order, followed by the unchecked ones in their
	''' current order. Example: A✓,B,C✓,D becomes C✓,A✓,B,D.
	''' </summary>
	Private Sub LayRev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayRev.Click

		Dim TmpChk As New List(Of String)
		Dim TmpNot As New List(Of String)
		For ItmNam As Integer = 0 To LayLst.Items.Count - 1
			If LayLst.GetItemChecked(ItmNam) Then
				TmpChk.Add(LayLst.Items(ItmNam))
			Else
				TmpNot.Add(LayLst.Items(ItmNam))
			End If
		Next
		TmpChk.Reverse()

		LayLst.Items.Clear()

		For Each CHkItm As String In TmpChk
			LayLst.Items.Add(CHkItm, True)
		Next

		For Each UnkItm As String In TmpNot
			LayLst.Items.Add(UnkItm, False)
		Next

	End Sub

	''' <summary>
	''' Lists the layers actually used by model-space entities, checked and in order of first
	''' appearance. The other drawing layers follow, unchecked. The transaction only reads and is
	''' disposed without commit.
	''' </summary>
	Private Sub LayScn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayScn.Click

		Dim objLst As New List(Of String)

		Dim WrkBse As Database = ap.Core.Application.DocumentManager.MdiActiveDocument.Database
		Using WrkTrn As Teigha.DatabaseServices.Transaction = WrkBse.TransactionManager.StartTransaction
			Dim MdlSpc As BlockTableRecord = DirectCast(WrkBse.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite)
			For Each ItmObj As ObjectId In MdlSpc
				Dim ObjLay As String = DirectCast(WrkTrn.GetObject(ItmObj, OpenMode.ForWrite), Entity).Layer
				If Not objLst.Contains(ObjLay) Then objLst.Add(ObjLay)
			Next
		End Using

		' An empty model space leaves the current list untouched.
		If objLst.Count > 0 Then
			LayLst.Items.Clear()
			For Each ItmNam As String In objLst
				LayLst.Items.Add(ItmNam, True)
			Next
			For Each LayNam As String In WrkLst
				If Not LayLst.Items.Contains(LayNam) Then LayLst.Items.Add(LayNam, False)
			Next
		Else
			MsgBox("No Objects Found", MsgBoxStyle.Exclamation, Text)
		End If

	End Sub

	Private Sub LaySrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LaySrt.Click

		' Sorting once and switching it off lets the move buttons place items freely afterwards.
		LayLst.Sorted = True
		LayLst.Sorted = False

	End Sub

	''' <summary>
	''' Rebuilds the order names from WrkDic and clears the selection. The layer list keeps its
	''' contents until another order is selected.
	''' </summary>
	Private Sub ListRefresh()

		OrdLst.Items.Clear()
		For Each ItmDat As KeyValuePair(Of String, String) In WrkDic
			OrdLst.Items.Add(ItmDat.Key)
		Next
		OrdLst.SelectedIndex = -1

	End Sub

	''' <summary>
	''' Inserts a copy at the end and removes the original, then restores its check state; an item
	''' already last is excluded.
	''' </summary>
	Private Sub MovBot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovBot.Click

		If LayLst.SelectedIndex > -1 AndAlso LayLst.SelectedIndex < LayLst.Items.Count - 1 Then
			Dim CurSta As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex)
			LayLst.Items.Insert(LayLst.Items.Count, LayLst.Items(LayLst.SelectedIndex))
			LayLst.Items.RemoveAt(LayLst.SelectedIndex)
			LayLst.SetItemChecked(LayLst.Items.Count - 1, CurSta)
		End If

	End Sub

	''' <summary>
	''' Moves the item above the selection to just below it, so the selected item rises by one and
	''' the neighbour keeps its check state.
	''' </summary>
	Private Sub MovUpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovUpp.Click

		If LayLst.SelectedIndex > 0 Then
			Dim CurSta As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex - 1)
			LayLst.Items.Insert(LayLst.SelectedIndex + 1, LayLst.Items(LayLst.SelectedIndex - 1))
			LayLst.Items.RemoveAt(LayLst.SelectedIndex - 1)
			LayLst.SetItemChecked(LayLst.SelectedIndex + 1, CurSta)
		End If

	End Sub

	''' <summary>
	''' Moves the item below the selection to just above it, so the selected item drops by one and
	''' the neighbour keeps its check state.
	''' </summary>
	Private Sub MovDnn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovDnn.Click

		If LayLst.SelectedIndex > -1 AndAlso LayLst.SelectedIndex < LayLst.Items.Count - 1 Then
			Dim CurSta As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex + 1)
			LayLst.Items.Insert(LayLst.SelectedIndex, LayLst.Items(LayLst.SelectedIndex + 1))
			LayLst.Items.RemoveAt(LayLst.SelectedIndex + 1)
			LayLst.SetItemChecked(LayLst.SelectedIndex - 1, CurSta)
		End If
	End Sub

	''' <summary>
	''' The copy at index 0 pushes the original down one place, which is why RemoveAt uses the
	''' shifted selected index.
	''' </summary>
	Private Sub MovTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovTop.Click

		If LayLst.SelectedIndex > 0 Then
			Dim CurSta As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex)
			LayLst.Items.Insert(0, LayLst.Items(LayLst.SelectedIndex))
			LayLst.Items.RemoveAt(LayLst.SelectedIndex)
			LayLst.SetItemChecked(0, CurSta)
		End If

	End Sub


#End Region

#Region " - Form Handlers "

	Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
		' Load reads this back as the splitter distance, falling back to the current panel width.
		RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
	End Sub

	Private Sub MainForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = Keys.Escape Then Close()
	End Sub

	Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		If Not Debugger.IsAttached Then Text = "ToolPac " & Text

		SplCon.SplitterDistance = RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)

		' Each record's values are joined by commas into the order's layer string; records that
		' return no buffer are skipped.
		Using WrkTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
			Dim DefLst As List(Of String) = XRecordKeys(ActDbs, DicNam)
			If DefLst.Count > 0 Then
				For Each ItmNam As String In DefLst
					Dim TmpBuf As ted.ResultBuffer = XRecordGet(ActDbs, DicNam, ItmNam)
					If TmpBuf IsNot Nothing Then
						OrdLst.Items.Add(ItmNam)
						Dim GrpStr As String = ""
						For Each TypVal As TypedValue In TmpBuf
							GrpStr = GrpStr & IIf(IsValid(GrpStr), ",", "")
							GrpStr = GrpStr & TypVal.Value
						Next
						WrkDic.Add(ItmNam, GrpStr)
					End If
				Next
				ListRefresh()
			End If
			WrkLst = LayerList(ActDbs, False)
			WrkLst.Sort()
			LayLst.Items.AddRange(WrkLst.ToArray)
			WrkTrn.Commit()
		End Using

		' Pre-fills a default name for the add, copy and rename buttons.
		AddNam.Text = DateTimeKey(Nothing)

		' Lets the form see Escape before the focused control does.
		Me.KeyPreview = True

	End Sub

#End Region

#Region " - Edit Handlers "

	''' <summary>
	''' A new order starts with no layers; its layers are set only through OrdSav.
	''' </summary>
	Private Sub OrdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdAdd.Click

		If IsValid(AddNam.Text) Then
			If Not WrkDic.ContainsKey(AddNam.Text) Then
				WrkDic.Add(AddNam.Text, "")
				ListRefresh()
			Else
				MsgBox("Name Already Exists", MsgBoxStyle.Exclamation, Text)
			End If
		Else
			MsgBox("Invalid Name Specified", MsgBoxStyle.Exclamation, Text)
		End If

	End Sub

	''' <summary>
	''' Copies the selected order's layer string under the new name.
	''' </summary>
	Private Sub OrdCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdCpy.Click

		If IsValid(AddNam.Text) Then
			If Not WrkDic.ContainsKey(AddNam.Text) Then
				If OrdLst.SelectedIndex > -1 Then
					WrkDic.Add(AddNam.Text, WrkDic(OrdLst.Text))
					ListRefresh()
				Else
					MsgBox("No Source Selected", MsgBoxStyle.Exclamation, Text)
				End If
			Else
				MsgBox("Name Already Exists", MsgBoxStyle.Exclamation, Text)
			End If
		Else
			MsgBox("Invalid Name Specified", MsgBoxStyle.Exclamation, Text)
		End If

	End Sub

	Private Sub OrdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdDel.Click
		' Only a name that actually existed is queued for deletion. Accept deletes before writing,
		' so a name deleted and then added again is stored with its new value.
		If WrkDic.Remove(OrdLst.Text) Then DelLst.Add(OrdLst.Text)
		ListRefresh()
	End Sub

	''' <summary>
	''' Shows the selected order's layers first, checked and in stored order, keeping only layers
	''' that still exist and each once. The remaining drawing layers follow, unchecked. Example:
	''' stored "B,X,A" with layers A,B,C gives B✓,A✓,C.
	''' </summary>
	Private Sub OrdLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdLst.SelectedIndexChanged
		LayLst.Items.Clear()

		For Each Itm As String In WrkDic(OrdLst.Text).Split(",")
			If WrkLst.Contains(Itm) Then
				If Not LayLst.Items.Contains(Itm) Then
					LayLst.Items.Add(Itm, True)
				End If
			End If
		Next

		For Each Itm As String In WrkLst
			If Not LayLst.Items.Contains(Itm) Then
				LayLst.Items.Add(Itm, False)
			End If
		Next

	End Sub

	Private Sub OrdRen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdRen.Click

		' An existing target name makes the click do nothing.
		If OrdLst.SelectedItems.Count = 1 AndAlso IsValid(AddNam.Text) Then
			Dim CurNam As String = OrdLst.Text
			Dim NewNam As String = AddNam.Text
			If Not WrkDic.ContainsKey(NewNam) Then

				' The stored record is renamed immediately in its own committed transaction,
				' independent of Accept.
				Using WrkTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
					XRecordRename(ActDbs, DicNam, CurNam, NewNam)
					WrkTrn.Commit()
				End Using

				SupExtDictionary.Rename(WrkDic, CurNam, NewNam)

				AddNam.Text = DateTimeKey(Nothing)
				ListRefresh()

			End If
		End If

	End Sub

	''' <summary>
	''' Saves the checked layers in their displayed order into the selected order; unchecked layers
	''' are not stored.
	''' </summary>
	Private Sub OrdSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrdSav.Click

		Dim tmpStr As String = ""
		For Each itm As String In LayLst.CheckedItems
			tmpStr = tmpStr & IIf(IsValid(tmpStr), ",", "")
			tmpStr = tmpStr & itm
		Next
		If OrdLst.SelectedIndex > -1 Then WrkDic(OrdLst.Text) = tmpStr

	End Sub

	Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

		Using WrkTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

			EchoString(ActEdt, "DS> Storing XRecord Dictionary ... ", False)
			DoEvents()

			Dim NodDic As DBDictionary = WrkTrn.GetObject(ActDbs.NamedObjectsDictionaryId, OpenMode.ForWrite)
			' Removes the legacy dictionaries that were converted, so they are not offered again.
			For Each LegNam As String In CnvLeg
				If NodDic.Contains(LegNam) Then NodDic.Remove(LegNam)
			Next
			If NodDic.Contains(DicNam) Then
				Dim OrdDic As DBDictionary = WrkTrn.GetObject(NodDic.GetAt(DicNam), OpenMode.ForWrite)
				For Each DelNam As String In DelLst
					If OrdDic.Contains(DelNam) Then OrdDic.Remove(DelNam)
				Next
			End If

			' Each order becomes one record holding one 1003 value per layer, in sequence.
			For Each WrkPrt As KeyValuePair(Of String, String) In WrkDic
				Dim GrpKey As String = WrkPrt.Key
				Dim sndInf As New List(Of String)(WrkPrt.Value.Split(","c))
				Using WrkBuf As New ted.ResultBuffer
					For Each Thingy As String In sndInf
						WrkBuf.Add(New ted.TypedValue(1003, Thingy))
					Next
					XRecordSet(ActDbs, DicNam, GrpKey, WrkBuf)
				End Using
			Next

			EchoString(ActEdt, "DS> Storing XRecord Dictionary ... Done.", True)
			DoEvents()

			' Ordering uses the live checked list, not the saved string, and needs an order
			' selected.
			If OrdLst.SelectedIndex > -1 And LayLst.CheckedItems.Count > 0 Then

				EchoString(ActEdt, "DS> Ordering Objects ... ", False)
				DoEvents()

				Dim ChkLst As New List(Of String)
				For Each MyLay As String In LayLst.CheckedItems
					ChkLst.Add(MyLay)
				Next
				' Each MoveToTop lifts its layer above everything moved before it, so the reversed
				' loop leaves the first checked layer on top. Example: checked A,B,C moves C, then
				' B, then A, and A ends uppermost.
				ChkLst.Reverse()

				Dim MdlSpc As BlockTableRecord = DirectCast(ActDbs.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite)
				Dim DrwOrd As DrawOrderTable = WrkTrn.GetObject(MdlSpc.DrawOrderTableId, OpenMode.ForWrite)

				SupExtEditor.ProgressInit(ActEdt, "Processing: ", LayLst.CheckedItems.Count)
				For Each Ordr As String In ChkLst
					' Filters on layer name (8) and layout "Model" (410), so only model-space
					' objects of that layer are moved.
					Dim SS As ei.PromptSelectionResult = ActEdt.SelectAll(New ei.SelectionFilter(New ted.TypedValue() {New ted.TypedValue(8, Ordr), New ted.TypedValue(410, "Model")}))
					' Value is Nothing when no object is on that layer, and the layer is then
					' skipped.
					If SS.Value IsNot Nothing Then DrwOrd.MoveToTop(New ObjectIdCollection(SS.Value.GetObjectIds))
					SupExtEditor.ProgressBump(ActEdt)
				Next
				SupExtEditor.ProgressStop(ActEdt)

				EchoString(ActEdt, "DS> Ordering Objects ... Done.", True)
				DoEvents()
			Else
				EchoString(ActEdt, "DS> No Order Selected or No Layers Checked.", False)
			End If

			WrkTrn.Commit()
		End Using

		Me.Close()

	End Sub

	Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
		Me.Close()
	End Sub

	Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
		For inx As Integer = 0 To LayLst.Items.Count - 1
			LayLst.SetItemChecked(inx, True)
		Next
	End Sub

	Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
		For inx As Integer = 0 To LayLst.Items.Count - 1
			LayLst.SetItemChecked(inx, False)
		Next
	End Sub

#End Region

#Region " - Button Handlers "

	Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
		SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
	End Sub

#End Region

#Region " - Box Handlers "

	Private Sub AddNam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNam.Click
		' Selects the whole text so typing replaces the default name.
		AddNam.SelectAll()
	End Sub

	Private Sub AddNam_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNam.Enter

	End Sub

#End Region

End Class
