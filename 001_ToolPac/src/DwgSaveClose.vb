' Lists open drawings in a grid and saves or closes the ticked ones, depending on whether FrmOpt
' is "Save" or "Close". On load, each file name from Documents(ActEdt) becomes a row holding a
' tick, a modified marker, the name and the folder. Accept rejoins name and folder and acts on
' each ticked row. FrmOpt is read at load for the title and row choice, so it must be set before
' the form loads.
Option Explicit On
Imports Bricscad.ApplicationServices
Imports Microsoft.VisualBasic.FileIO
Imports System.IO

Public Class DwgSaveClose
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        Dim i As Integer
        Dim FulNam As String
        Dim CurDir As String
        Dim DwgNam As String

        ' Only rows with the checkbox column (cell 0) ticked are acted on; any other FrmOpt value
        ' leaves every row untouched.
        For i = 0 To DwgGrd.Rows.Count - 1
            If DwgGrd.Rows(i).Cells(0).Value = True Then
                DwgNam = DwgGrd.Rows(i).Cells(2).Value 'name
                CurDir = DwgGrd.Rows(i).Cells(3).Value 'path
                ' When the path cell fails SupExtStrings.IsValid, the bare name is passed on
                ' instead of a full path.
                If SupExtStrings.IsValid(CurDir) Then FulNam = CurDir + IO.Path.DirectorySeparatorChar + DwgNam Else FulNam = DwgNam
                If FrmOpt = "Close" Then
                    DwgClose(ActEdt, FulNam, SavMod.Checked)
                ElseIf FrmOpt = "Save" Then
                    SupExtEditor.Save(ActEdt, FulNam)
                End If
            End If
        Next
        Me.Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        Dim arg As String
        ' The help page is named after the running command plus ".htm".
        arg = CStr(Application.GetSystemVariable("CMDNAMES"))
        ShowHelp(ActEdt, arg + ".htm")
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Me.Text + FrmOpt
        Dim lst As List(Of String)
        Dim sta As String
        Dim nom As String
        Dim pat As String
        Dim modif As Boolean = False

        lst = Documents(ActEdt)

        ' SavMod is hidden here because only the close branch of Accept reads it.
        If FrmOpt = "Save" Then
            SavMod.Visible = False
            For Each fname In lst
                ' A nonzero DBMOD gives the row a *** status and a tick, so only modified drawings
                ' start selected.
                If AcdApp.GetVariableX(fname, "DBMOD") <> 0 Then
                    sta = "***"
                    modif = True
                Else
                    sta = ""
                    modif = False
                End If
                nom = System.IO.Path.GetFileName(fname)
                pat = System.IO.Path.GetDirectoryName(fname)
                DwgGrd.Rows.Add(modif, sta, nom, pat)
            Next
        Else
            For Each nam In lst
                ' In Close mode the active drawing is left out, matched case-insensitively on its
                ' full name.
                If Not nam.ToUpper = FullName(ActEdt).ToUpper Then
                    If AcdApp.GetVariableX(nam, "DBMOD") <> 0 Then
                        sta = "***"
                        modif = True
                    Else
                        sta = ""
                        modif = False
                    End If
                    nom = System.IO.Path.GetFileName(nam)
                    pat = System.IO.Path.GetDirectoryName(nam)
                    DwgGrd.Rows.Add(modif, sta, nom, pat)
                End If
            Next
        End If
    End Sub
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles TbrAll.Click, MnuAll.Click

        Dim i As Int16
        For i = 0 To DwgGrd.Rows.Count - 1
            DwgGrd.Rows(i).Cells(0).Value = True
        Next
    End Sub
    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles TbrNon.Click, MnuNon.Click
        Dim i As Int16
        For i = 0 To DwgGrd.Rows.Count - 1
            DwgGrd.Rows(i).Cells(0).Value = False
        Next
    End Sub
End Class
