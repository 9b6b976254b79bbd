' Lets the user pick a spreadsheet or XML file and lists its range or table names in AreNam,
' selecting the first and enabling Accept. ODS and XLSX files are read through ZipSprRead, and XML
' files are loaded into a DataSet. When the form is shown, it is recentred if it does not fit on
' any screen.
Imports System.IO
Imports System.Xml

Public Class TblMakeNew
    '
    Const ObjKey As String = "LnkSprAdd" ' handle for help file
    '
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Me.Close()
    End Sub

    Private Sub ActSel_Click(sender As Object, e As EventArgs) Handles ActSel.Click
        Using Wdw As New OpenFileDialog
            Wdw.Filter = ExtFilters(TblFmtList)
            If Wdw.ShowDialog() = DialogResult.OK Then
                ' The list is cleared before the extension check, so a file with another extension
                ' leaves it empty, yet Accept is still enabled.
                AreNam.Items.Clear() ' prepare to replace range names
                ActFil.Text = Wdw.FileName ' take this range file
                ' Upper-casing makes the match case-insensitive, e.g. "book.Xlsx" gives ".XLSX".
                Select Case IO.Path.GetExtension(ActFil.Text).ToUpper
                    Case ".ODS", ".XLSX"
                        Dim Sprs = New ZipSprRead(ActFil.Text)
                        Dim Lst As List(Of String) = Nothing
                        Try
                            Lst = Sprs.GetRangeList()
                        Finally
                            Sprs.Dispose()
                        End Try
                        For Each RngNam As String In Lst
                            AreNam.Items.Add(RngNam)
                        Next
                    Case ".XML"
                        Dim DatSet As New DataSet()
                        Dim Fn As String = ActFil.Text
                        ' A schema beside the data, e.g. "data.xsd" for "data.xml", is read first
                        ' so that it defines the tables before the data loads.
                        Dim Xsd As String = IO.Path.ChangeExtension(Fn, ".xsd")
                        If File.Exists(Xsd) Then DatSet.ReadXmlSchema(Xsd)
                        Dim XmlSet As New XmlReaderSettings()
                        ' Inline DTDs are parsed, while the null resolver stops external resources
                        ' from being fetched.
                        XmlSet.DtdProcessing = DtdProcessing.Parse
                        XmlSet.XmlResolver = Nothing ' no external entities
                        Using Rdr As XmlReader = XmlReader.Create(Fn, XmlSet)
                            DatSet.ReadXml(Rdr)
                        End Using
                        If DatSet.Tables.Count > 0 Then
                            For Each Tbl As DataTable In DatSet.Tables
                                AreNam.Items.Add(Tbl.TableName)
                            Next
                        End If
                End Select
                If AreNam.Items.Count > 0 Then
                    AreNam.SelectedIndex = 0 ' first 
                End If
                Accept.Enabled = True
            End If
        End Using
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey) ' show the relevant page
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) _
            Handles Me.FormClosing
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Visible Then ' form if on screen
            Dim Vis As Boolean = False
            For Each Scn As Screen In Screen.AllScreens
                ' Contains needs the whole rectangle inside one working area, so a form straddling
                ' two monitors counts as not visible.
                If Scn.WorkingArea.Contains(
                    New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    Vis = True
                    Exit For
                End If
            Next
            If Not Vis Then
                CenterToParent()
            End If
        End If
    End Sub
End Class
