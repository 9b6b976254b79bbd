' Converts the text of a picked MText entity into a grid of cells and hands it to a table builder.
' ObjSel_Click stores the entity's raw text in TotStr, and UpdateTextBox fills the title and text
' boxes from it and enables Accept, which stays disabled from load until then. Accept_Click splits
' each line on the chosen separator into a DataGridView and passes it, titled, to
' SupExtDataGrid.SendToTable. The title-first choice is kept in the registry between uses.
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices

Public Class TblConvMtext

    ''' <summary>
    ''' Raw MText contents with "\P" paragraph codes, kept so toggling the title option can re-split
    ''' it without reselecting.
    ''' </summary>
    Dim TotStr As String = ""
    ''' <summary>
    ''' Shared key for the registry settings and the help topic.
    ''' </summary>
    Dim ObjKey As String = "TblCnvMtx"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click

        Dim ColCnt As Integer = 0

        ' Get Splitting Character ..

        If SplChr.Text = "(Tab)" Then
            ' Tag holds the literal separator; "(Tab)" and "(Space)" map to their characters, any
            ' other entry is used as typed.
            SplChr.Tag = ControlChars.Tab
        ElseIf SplChr.Text = "(Space)" Then
            SplChr.Tag = " "
        Else : SplChr.Tag = SplChr.Text
        End If

        Me.Opacity = 0  ' Make Invisible

        ' Start Data Grid ...

        Using tbl As New DataGridView

            With tbl

                ' With no blank new-user row, RowCount - 1 below is always the row just added.
                .AllowUserToAddRows = False
                .ColumnHeadersVisible = False

                ' Get Mtext Rows .. Repair Values on Mtext Split Line Start ..

                Dim LinLst As New List(Of String)(TxtBox.Text.Split(New String() {vbCrLf}, StringSplitOptions.None))
                For ix As Integer = 0 To LinLst.Count - 1
                    ' A line lacking the separator gets only its first ". " turned into "." plus
                    ' the separator, so with Tab "1. Wall" becomes cells "1." and "Wall".
                    If Not LinLst(ix).Contains(CStr(SplChr.Tag)) Then
                        LinLst(ix) = Replace(LinLst(ix), ". ", "." & SplChr.Tag, , 1)
                    End If

                    ' Create Column Splits ..

                    Dim ColLst As New List(Of String)(LinLst(ix).Split(CChar(SplChr.Tag)))
                    ' The widest line sets the column count; shorter lines leave trailing cells
                    ' empty.
                    ColCnt = Math.Max(ColCnt, ColLst.Count)
                Next

                For ix As Integer = 0 To ColCnt - 1 : .Columns.Add("_" & ix.ToString, "") : Next

                For ix As Integer = 0 To LinLst.Count - 1
                    .Rows.Add()
                    Dim Spllst As New List(Of String)(LinLst(ix).Split(CChar(SplChr.Tag)))
                    For jx As Integer = 0 To Spllst.Count - 1
                        .Item(jx, .RowCount - 1).Value = Spllst(jx)
                    Next
                Next

                ' The title reaches SendToTable through the grid's Tag.
                .Tag = TblTit.Text
                SupExtDataGrid.SendToTable(tbl)

            End With

        End Using

        Me.Close()

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Save Values ...

        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TitFst", TitFst.Checked)

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Recover Saved Values ..

        TitFst.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "TitFst", TitFst.Checked)

        ' Set Enables ...

        Me.Accept.Enabled = False
    End Sub

    Private Sub ObjSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ObjSel.Click

        Dim Opts As New PromptEntityOptions(vbLf & "DS> Select Mtext Object:")

        Opts.SetRejectMessage(vbLf + "DS> Selection Error !")
        Opts.AddAllowedClass(GetType(MText), True)

        Dim Res As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Opts)

        ' A cancelled or rejected pick leaves the form as it was.
        If Res.Status <> PromptStatus.OK Then Exit Sub

        Using myTran As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim MTx As MText = Res.ObjectId.GetObject(OpenMode.ForRead)
            TotStr = MTx.Text

            UpdateTextBox()

            myTran.Commit()

        End Using

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TitFst_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TitFst.CheckedChanged
        UpdateTextBox()
    End Sub

    Private Sub UpdateTextBox()

        If TitFst.Checked Then
            Dim ix As Integer = TotStr.IndexOf("\P")
            ' Only a "\P" after the first character splits off a title; otherwise both boxes keep
            ' their previous contents.
            If ix > 0 Then
                TblTit.Text = TotStr.Substring(0, ix).Trim
                TxtBox.Text = TotStr.Substring(ix + 2).Trim.Replace("\P", vbNewLine)
            End If
        Else
            TblTit.Text = "Table Title"
            TxtBox.Text = TotStr.Replace("\P", vbNewLine)
        End If

        ' Set Enable ...

        Me.Accept.Enabled = True

    End Sub

End Class
