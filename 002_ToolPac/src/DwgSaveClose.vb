Imports System.IO

Public Class DwgSaveClose
    ''' <summary>
    ''' Walks every grid row and acts only on those whose checkbox in column 0 is ticked, using the
    ''' name in column 2 and the folder in column 3.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        For t As Integer = 0 To DwgGrd.Rows.Count - 1
            If DwgGrd.Rows(t).Cells(0).Value = True Then
                Dim DwgName As String = DwgGrd.Rows(t).Cells(2).Value
                Dim DwgPath As String = DwgGrd.Rows(t).Cells(3).Value
                ' When IsValid accepts the folder, the two are joined, so "C:\Dwg" and "a.dwg"
                ' become "C:\Dwg\a.dwg"; otherwise only the bare name is passed on.
                If IsValid(DwgPath) Then DwgName = DwgPath & "\" & DwgName
                ' Any Frmopt value other than "Save" or "Close" leaves the ticked row untouched.
                Select Case Frmopt
                    Case "Save"
                        Save(ActEdt, DwgName)
                    Case "Close"
                        ' SavMod's checked state is handed to DwgClose; the form hides SavMod when
                        ' loaded in "Save" mode.
                        DwgClose(ActEdt, DwgName, SavMod.Checked)
                End Select
            End If
        Next t
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        ' The help page is named after the CMDNAMES system variable, so a value of "FOO" opens
        ' "FOO.htm".
        Dim f As String = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("CMDNAMES")
        ShowHelp(ActEdt, f & ".htm")
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Frmopt is appended to the existing title, so the same form serves both the "Save" and
        ' "Close" modes.
        Me.Text = Me.Text & Frmopt
        Dim modif As Boolean = False
        Dim modflg As String
        Dim name As String
        Dim dirName As String
        Dim d As List(Of String) = Documents(ActEdt)
        If Frmopt = "Save" Then
            SavMod.Visible = False
            For Each itm In d
                ' A nonzero DBMOD marks the drawing with "***" and pre-ticks its row, so modified
                ' drawings start out selected.
                If AcdApp.GetVariableX(itm, "DBMOD") <> 0 Then
                    modflg = "***"
                    modif = True
                Else
                    modflg = ""
                    modif = False
                End If
                name = Path.GetFileName(itm)
                dirName = Path.GetDirectoryName(itm)
                DwgGrd.Rows.Add(modif, modflg, name, dirName)
            Next
        Else
            For Each itm In d
                ' In "Close" mode the entry matching FullName(ActEdt), compared without regard to
                ' case, is left out of the grid.
                If itm.ToUpper <> FullName(ActEdt).ToUpper Then
                    If AcdApp.GetVariableX(itm, "DBMOD") <> 0 Then
                        modflg = "***"
                        modif = True
                    Else
                        modflg = ""
                        modif = False
                    End If
                    name = Path.GetFileName(itm)
                    dirName = Path.GetDirectoryName(itm)
                    DwgGrd.Rows.Add(modif, modflg, name, dirName)
                End If
            Next
        End If

    End Sub

    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles TbrAll.Click, MnuAll.Click
        ' Ticks column 0 on every row; SelNon below clears it the same way.
        For t As Int16 = 0 To DwgGrd.Rows.Count - 1
            DwgGrd.Rows(t).Cells(0).Value = True
        Next
    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles TbrNon.Click, MnuNon.Click
        For t As Int16 = 0 To DwgGrd.Rows.Count - 1
            DwgGrd.Rows(t).Cells(0).Value = False
        Next
    End Sub

End Class
