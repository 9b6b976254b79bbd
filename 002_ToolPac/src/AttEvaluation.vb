' Collects numeric attribute values from block inserts in the active drawing's pickfirst selection
' and shows their count, sum, average, minimum and maximum in a grid. SelChanged runs on each
' implied-selection change, refills WrkLst inside a read transaction and then calls DisplayData.
' DisplayData groups that list into a sorted dictionary and rewrites the grid rows. Load restores
' the toggles and decimal count from the registry, hooks the selection event, and runs one pass;
' disposal saves the settings and removes the handlers.
Imports ToolPac.SupExtData
Imports ToolPac.SupExtEditor
Imports ToolPac.SupExtFile
Imports ToolPac.SupExtRegistry
Imports ToolPac.SupGenDatatype
Imports ToolPac.SupGenFile
Imports ToolPac.SupGenFormat
Imports ToolPac.SupGenMath
Imports ToolPac.SupGenString
Imports ToolPac.SupGenSystem
Imports ToolPac.SupExtDataGrid

Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices

Public Class AttEvaluation

''' <summary>
''' One numeric attribute found in a selected insert: the definition's block name, the attribute tag
''' and the parsed value.
''' </summary>
Private Structure AttRec
  Dim BlkNam As String
  Dim AttNam As String
  Dim AttVal As Double
End Structure

''' <summary>
''' Running totals for one grid row; AttAvg is recomputed from AttSum and AttCnt after each added
''' value.
''' </summary>
Private Structure AttDat
  Dim AttCnt As Integer
  Dim AttSum As Double
  Dim AttAvg As Double
  Dim AttMin As Double
  Dim AttMax As Double
End Structure

''' <summary>
''' Registry sub key for this form's settings, also passed to ShowHelp.
''' </summary>
Private ObjKey As String = "BlkAttEva"

''' <summary>
''' Records from the last non-empty selection; DisplayData rereads it, so regrouping or changing
''' decimals does not reopen drawing objects.
''' </summary>
Private WrkLst As New List(Of AttRec)

''' <summary>
''' Only the document active at load is hooked here; later documents are hooked through DocCreated.
''' </summary>
Private Sub AddDocEvents()

  AddHandler Core.Application.DocumentManager.MdiActiveDocument.ImpliedSelectionChanged, AddressOf SelChanged

End Sub

Private Sub CpyClp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CpyClp.Click

  Copy(PrcGrd)

End Sub

Private Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)

  AddHandler e.Document.ImpliedSelectionChanged, AddressOf SelChanged

End Sub

Private Sub DisplayData()

' Keys are kept sorted, so rows come out ordered by tag, or by block name then tag.
Dim SrtLst As New SortedDictionary(Of String, AttDat)
Dim Stu As String
Dim Dat As AttDat

  For Each Rec As AttRec In WrkLst

    ' With by-block grouping on, the key joins block name and tag with ChrW(166), so tag WIDTH in
    ' blocks DOOR and WIN makes two rows; otherwise every block's WIDTH merges into one.
    Stu = IIf(TogByb.Checked, Rec.BlkNam & ChrW(166) & Rec.AttNam, Rec.AttNam)

    ' The first value seeds all totals. AttDat is a structure, so the copy taken from the
    ' dictionary must be stored back after updating. Values 2, 4, 9 give count 3, sum 15, average
    ' 5, min 2, max 9.
    If SrtLst.ContainsKey(Stu) = False Then
      Dat = New AttDat
      Dat.AttCnt = 1
      Dat.AttMin = Rec.AttVal
      Dat.AttMax = Rec.AttVal
      Dat.AttSum = Rec.AttVal
      Dat.AttAvg = Rec.AttVal
      SrtLst.Add(Stu, Dat)
    Else
      Dat = SrtLst(Stu)
      Dat.AttCnt += 1
      Dat.AttMin = Math.Min(Dat.AttMin, Rec.AttVal)
      Dat.AttMax = Math.Max(Dat.AttMax, Rec.AttVal)
      Dat.AttSum += Rec.AttVal
      Dat.AttAvg = Dat.AttSum / Dat.AttCnt
      SrtLst(Stu) = Dat
    End If

  Next Rec

  PrcGrd.Rows.Clear()

  For Each Pai As KeyValuePair(Of String, AttDat) In SrtLst

  Dim BlkNam As String
  Dim AttNam As String
  Dim Fmt As String
  Dim Cnt As String
  Dim Sum As String
  Dim Avg As String
  Dim Min As String
  Dim Max As String

    ' The key is split back at the separator; ungrouped rows get an empty block cell.
    If Pai.Key.Contains(ChrW(166)) Then
      BlkNam = Pai.Key.Split(ChrW(166))(0)
      AttNam = Pai.Key.Split(ChrW(166))(1)
    Else
      BlkNam = ""
      AttNam = Pai.Key
    End If

    With Pai.Value

      ' The count stays unformatted; the four numeric totals use the decimals chosen in NumDec.
      Fmt = FormatStr(CInt(NumDec.Text), False)
      Cnt = .AttCnt.ToString
      Sum = Format(.AttSum, Fmt)
      Avg = Format(.AttAvg, Fmt)
      Min = Format(.AttMin, Fmt)
      Max = Format(.AttMax, Fmt)

    End With

    PrcGrd.Rows.Add({BlkNam, AttNam, Cnt, Sum, Avg, Min, Max})


  Next Pai

  ' Leaves no cell selected after refilling.
  PrcGrd.CurrentCell = Nothing


  DoEvents()

End Sub

Private Sub MainForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

  ' Value names match those read back in MainForm_Load.
  RegPutValue("ToolPac", ObjKey, "TogAvg", TogAvg.Checked)
  RegPutValue("ToolPac", ObjKey, "TogCnt", TogCnt.Checked)
  RegPutValue("ToolPac", ObjKey, "TogMax", TogMax.Checked)
  RegPutValue("ToolPac", ObjKey, "TogMin", TogMin.Checked)
  RegPutValue("ToolPac", ObjKey, "TogSum", TogSum.Checked)
  RegPutValue("ToolPac", ObjKey, "TogByb", TogByb.Checked)
  RegPutValue("ToolPac", ObjKey, "NumDec", NumDec.Text)

  RemoveHandler Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated

  ' Every open document is unhooked, since DocCreated may have hooked documents besides the one
  ' active at load.
  For Each Doc As Document In Core.Application.DocumentManager
    RemoveHandler Doc.ImpliedSelectionChanged, AddressOf SelChanged
  Next Doc

End Sub

Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

  TogAvg.Checked = RegGetValue("ToolPac", ObjKey, "TogAvg", True)
  TogCnt.Checked = RegGetValue("ToolPac", ObjKey, "TogCnt", True)
  TogMax.Checked = RegGetValue("ToolPac", ObjKey, "TogMax", True)
  TogMin.Checked = RegGetValue("ToolPac", ObjKey, "TogMin", True)
  TogSum.Checked = RegGetValue("ToolPac", ObjKey, "TogSum", True)
  TogByb.Checked = RegGetValue("ToolPac", ObjKey, "TogByb", True)

  ' Seeds 2 as the default passed to RegGetValue when no setting is stored.
  NumDec.Text = 2

  NumDec.Text = RegGetValue("ToolPac", ObjKey, "NumDec", NumDec.Text)

  AddHandler Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated

  AddDocEvents()

  ' Evaluates whatever is already selected when the form opens.
  SelChanged(Nothing, Nothing)


End Sub

Private Sub NumDec_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumDec.SelectedIndexChanged

  DisplayData()

End Sub

Private Sub SelChanged(ByVal sender As Object, ByVal e As System.EventArgs)

' With nothing preselected, Value is Nothing and only the grid is cleared.
Dim Psr As PromptSelectionResult = Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectImplied
Dim SelSet As SelectionSet
Dim Ids As ObjectIdCollection
Dim Io As ObjectId
Dim Ent As Entity
Dim Bri As BlockReference
Dim Dbt As DBText
Dim Btr As BlockTableRecord
Dim Ats As AttributeCollection
Dim Rec As AttRec


  If (Psr.Value Is Nothing) = False Then

    WrkLst.Clear()

    SelSet = Psr.Value
    Ids = New ObjectIdCollection(SelSet.GetObjectIds)

    ' Objects are opened only for reading, so the transaction is disposed without a commit.
    Using Trn As Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

      ' The bar advances once per selected object, inserts or not, so it ends at Ids.Count.
      ProgressInit(ActEdt, "Evaluating Inserts: ", Ids.Count)

      For Each Io In Ids

        Ent = Trn.GetObject(Io, OpenMode.ForRead)

        If TypeOf Ent Is BlockReference Then

          Bri = Ent

          ' Inserts without attributes add nothing.
          If Bri.AttributeCollection.Count > 0 Then

          Dim AtrRef As AttributeReference

          Btr = Trn.GetObject(Bri.BlockTableRecord, OpenMode.ForRead)

            Ats = Bri.AttributeCollection

            For Each Ati As ObjectId In Ats

              AtrRef = Trn.GetObject(Ati, OpenMode.ForRead)

              Dbt = AtrRef

              ' Text that IsNumeric rejects is skipped; Rec = Nothing resets the structure before
              ' it is filled.
              If IsNumeric(Dbt.TextString) Then
                Rec = Nothing
                Rec.BlkNam = Btr.Name
                Rec.AttNam = AtrRef.Tag
                Rec.AttVal = CDbl(Dbt.TextString)
                WrkLst.Add(Rec)
              End If

            Next Ati

          End If

        End If

        ProgressBump(ActEdt)

      Next Io

      ProgressStop(ActEdt)

    End Using

    DisplayData()

  Else

    PrcGrd.Rows.Clear()

  End If

End Sub

Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

  ShowHelp(ActEdt, ObjKey)

End Sub

Private Sub TogAvg_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TogAvg.CheckStateChanged

  ' The check avoids an error if the grid has no column of that name.
  If PrcGrd.Columns.Contains("_Avg") Then PrcGrd.Columns("_Avg").Visible = TogAvg.Checked

End Sub

Private Sub TogCnt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TogCnt.CheckStateChanged

  If PrcGrd.Columns.Contains("_Cnt") Then PrcGrd.Columns("_Cnt").Visible = TogCnt.Checked

End Sub

Private Sub TogMax_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TogMax.CheckStateChanged

  If PrcGrd.Columns.Contains("_Max") Then PrcGrd.Columns("_Max").Visible = TogMax.Checked

End Sub

Private Sub TogMin_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TogMin.CheckStateChanged

  If PrcGrd.Columns.Contains("_Min") Then PrcGrd.Columns("_Min").Visible = TogMin.Checked

End Sub

Private Sub TogSum_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TogSum.CheckStateChanged

  If PrcGrd.Columns.Contains("_Sum") Then PrcGrd.Columns("_Sum").Visible = TogSum.Checked

End Sub

Private Sub TogByb_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TogByb.CheckStateChanged

  ' The column is shown or hidden, and the rows are regrouped by DisplayData.
  If PrcGrd.Columns.Contains("_Block") Then PrcGrd.Columns("_Block").Visible = TogByb.Checked

  DisplayData()

End Sub

End Class
