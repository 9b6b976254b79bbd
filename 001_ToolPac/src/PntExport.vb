' Exports the points of picked drawing objects to a text file, one line per point. The select
' button hides the form, prompts for any kind of object and keeps the handles, enabling Accept.
' Accept fills the template in FmtStr for every point of every object, replacing [X], [Y] and [Z]
' with coordinates formatted by NumDec. The template and decimals are loaded from and saved to the
' registry, and the file name defaults to the active drawing's name with a .csv extension.
Imports System.IO
Imports System.Windows.Forms
Imports System.Text
Imports Teigha.DatabaseServices
Public Class PntExport
  ''' <summary>
  ''' Each new selection replaces this list, so earlier picks are dropped.
  ''' </summary>
  Dim HndCol As New List(Of Long)
  Dim ObjKey As String = "GenPntExp"
  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
    Dim FmtLcl As String
    If HndCol.Count > 0 Then
      If SupExtStrings.IsValid(FilNam.Text) Then
        FmtLcl = ""
        ' "TrimZero" leaves FmtLcl empty, giving default ToString output; any other NumDec value
        ' must parse as an integer.
        If NumDec.Text <> "TrimZero" Then
          FmtLcl = SupGenFormat.FormatStr(CInt(NumDec.Text), False)
        End If
        ' The file is overwritten, not appended to.
        Using IOWrt As New StreamWriter(FilNam.Text, False, Encoding.Default)
          SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", HndCol.Count)
          For Each Hnd As Long In HndCol
            ' Each point of an object yields one line; e.g. template "[X];[Y]" with point (1.5, 2,
            ' 0) under TrimZero writes "1.5;2".
            For Each PntLcl As GenTypeDef.PointXYZ In GenOther.ObjPointsGetX(Hnd, -1)
              Dim WrtLin As String
              WrtLin = FmtStr.Text
              WrtLin = WrtLin.Replace("[X]", PntLcl.X.ToString(FmtLcl))
              WrtLin = WrtLin.Replace("[Y]", PntLcl.Y.ToString(FmtLcl))
              WrtLin = WrtLin.Replace("[Z]", PntLcl.Z.ToString(FmtLcl))
              IOWrt.WriteLine(WrtLin)
            Next
            ' Progress advances once per object, matching the count given to ProgressInit.
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
          Next
          SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
          IOWrt.Close()
        End Using
        Me.Close()
      Else
        MsgBox("No File Name Specified", MsgBoxStyle.Exclamation, Me.Text)
      End If
    Else
      MsgBox("No Objects Selected", MsgBoxStyle.Exclamation, Me.Text)
    End If
  End Sub

  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click
    Using SelDlg As New SaveFileDialog
      SelDlg.Filter = "Comma Separated Values File (*.csv)|*.csv"
      SelDlg.Title = "Create Data File"
      If SelDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
        FilNam.Text = SelDlg.FileName
      End If
    End Using
  End Sub

  Private Sub PntExport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    SupExtRegistry.RegPutValue("ToolPac", "PntExport", "FmtStr", FmtStr.Text)
    SupExtRegistry.RegPutValue("ToolPac", "PntExport", "NumDec", NumDec.Text)
  End Sub

  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    FmtStr.Text = SupExtRegistry.RegGetValue("ToolPac", "PntExport", "FmtStr", "[X],[Y],[Z]")
    NumDec.Text = SupExtRegistry.RegGetValue("ToolPac", "PntExport", "NumDec", "TrimZero")
    ' e.g. plan.dwg becomes plan.csv in the same folder.
    FilNam.Text = Path.ChangeExtension(SupExtEditor.FullName(SupExtEditor.ActEdt), ".csv")
  End Sub

  Private Sub SelObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelObj.Click
    Me.Hide()
    Dim TypVal(0) As Short
    Dim FltVal(0) As String
    ' Filtering on DxfCode.Start with "*" matches every entity type.
    TypVal(0) = DxfCode.Start
    FltVal(0) = "*"
    HndCol = AcdApp.PmtGetSelection("DS> Select Objects ...", TypVal, FltVal)
    SelRes.Text = "(" & HndCol.Count.ToString & ") Objects Selected"
    ' Accept stays enabled after an empty reselection, so Accept_Click rechecks the count.
    If HndCol.Count > 0 Then
      Accept.Enabled = True
    End If
    Me.Show()
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
  End Sub
End Class
