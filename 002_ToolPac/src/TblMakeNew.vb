' A dialog that lets the user pick a spreadsheet or XML file and lists its named ranges or tables.
' Choosing a file fills the AreNam list and enables Accept. Accept only closes the form, leaving
' the path in ActFil and the choice in AreNam. Whenever the form becomes visible, it is moved back
' on screen if it lies off every display.
Imports System.IO
Imports System.Windows.Forms

Public Class TblMakeNew
    Private Const ObjKey As String = "LnkSprAdd"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Me.Close()
    End Sub

    Private Sub ActSel_Click(sender As Object, e As EventArgs) Handles ActSel.Click

        Using Browse As New OpenFileDialog()
            ' The filter is built from the list of supported table formats.
            Browse.Filter = SupExtStrings.ExtFilters(LinkSupport.TblFmtList())
            If (Browse.ShowDialog = DialogResult.OK) Then
                ' Clears the list so entries from a previously chosen file do not linger.
                AreNam.Items.Clear()
                ActFil.Text = Browse.FileName
                ' Upper-casing makes ".xlsx" and ".XLSX" match. Any other extension leaves the
                ' list empty but still enables Accept.
                Select Case Path.GetExtension(ActFil.Text).ToUpper
                    Case ".ODS", ".XLSX"
                        Dim SprObj As New ZipSprRead(ActFil.Text)
                        Dim SprLst As List(Of String) = Nothing
                        Try
                            SprLst = SprObj.GetRangeList
                        Finally
                            SprObj.Dispose()
                        End Try
                        For Each SprNam As String In SprLst
                            AreNam.Items.Add(SprNam)
                        Next
                    Case ".XML"
                        Dim ActDst As New DataSet
                        Dim ActTbl As System.Data.DataTable
                        Dim ActXsd As String
                        ' This local shadows the ActFil text box, so the box is reached through
                        ' Me.
                        Dim ActFil As String

                        ActFil = Me.ActFil.Text
                        ActXsd = Path.ChangeExtension(ActFil, ".xsd")
                        ' A matching .xsd beside the file is loaded first so ReadXml uses its
                        ' table definitions. Without one, the tables are inferred from the data.
                        If File.Exists(ActXsd) Then
                            ActDst.ReadXmlSchema(ActXsd)
                        End If
                        ActDst.ReadXml(ActFil)
                        If ActDst.Tables.Count > 0 Then
                            For Each ActTbl In ActDst.Tables
                                AreNam.Items.Add(ActTbl.TableName)
                            Next
                        End If
                End Select
                ' Selects the first entry; an empty list leaves nothing selected.
                If AreNam.Items.Count > 0 Then
                    AreNam.SelectedIndex = 0
                End If
                Accept.Enabled = True
            End If
        End Using

    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' nothing to do now
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' nothing to do now
    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Dim SelScr As Boolean = False
            For Each ActScr In Screen.AllScreens
                ' The form counts as placed only if its whole rectangle fits inside one screen's
                ' working area.
                If ActScr.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    SelScr = True
                    Exit For
                End If
            Next
            If Not SelScr Then
                Me.CenterToParent()
            End If
        End If
    End Sub

End Class
