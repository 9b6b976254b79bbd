' Lists the drawing system variables that apply to the running version, shows the chosen
' variable's value, and lets the user change it or save and load values in .pvf text files.
' VarSysFill builds VarArr first, and MainForm_Load then uses it to fill the list, while the
' selection handler reads its read-only flag. Every write, whether typed or loaded from a file,
' goes through VarDoChange. That method converts the text to the type the variable currently
' holds. Load opens an undo group so the session's edits form one step, which Accept keeps and
' Cancel rolls back.
Option Explicit On

Imports Bricscad.ApplicationServices
Imports Bricscad.Runtime

Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Public Class VariableEdit
    Private HlpFil As String
    Private HlpFol As String
    ''' <summary>
    ''' Each row holds four columns: the lowest version, the highest version, a "Y"/"N" read-only
    ''' flag, and the variable name.
    ''' </summary>
    Private VarArr(,) As String
    Private ObjKey As String = "GenVarEdt"
    ''' <summary>
    ''' VarBak is set to the fetched value when a variable is selected and to the submitted text
    ''' when Change is pressed. Restore copies it back into the text box only, not into the
    ''' variable.
    ''' </summary>
    Private VarBak As String
    Private VarNam As String
    Private VarSet As String
    Private VarStr As String
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Ending the group opened in MainForm_Load keeps every change made in this session as one
        ' undoable step.
        Call SendCommand(ActEdt(), "_.UNDO _E" & vbCr, False, False, False)
        Close()
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' End closes the group first, so U then rolls back the group's changes as one step (Back with
        ' no mark would undo the whole drawing).
        Call SendCommand(ActEdt(), "_.UNDO _E" & vbCr, False, False, False)
        Call SendCommand(ActEdt(), "_.U" & vbCr, False, False, False)
        Close()
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ActVer As Single
        Dim Indx As Short
        ' When the help file is not on the search path, HlpFol takes the first support path entry
        ' ending in "HELP", compared without case, so "C:\x\Help" would match.
        HlpFil = FindInPath(ActEdt(), "acad_acr.chm", True)
        If HlpFil.Length = 0 Then
            For Each Fol As String In SupportPath(ActEdt()).Split(";")
                If Fol.ToUpper.EndsWith("HELP") Then
                    HlpFol = Fol
                    Exit For
                End If
            Next
        End If
        VarSysFill()
        ActVer = VersionNum(ActEdt())
        ' Both bounds are inclusive. With VersionNum returning 21, a row whose bounds are "19" and
        ' "22" is listed, while a row with "22" and "99" is not.
        For Indx = 0 To VarArr.GetUpperBound(0)
            If ActVer >= CSng(VarArr(Indx, 0)) AndAlso ActVer <= CSng(VarArr(Indx, 1)) Then
                VarLst.Items.Add(VarArr(Indx, 3))
            End If
        Next
        ' The group is opened only after the list is filled, so nothing before it is included.
        ' Accept and Cancel both end the group.
        Call SendCommand(ActEdt(), "_.UNDO _G" & vbCr, False, False, False)
        Return
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub
    Private Sub VarChg_Click(sender As Object, e As EventArgs) Handles VarChg.Click
        VarBak = VarVal.Text
        VarRes.Enabled = True
        VarNam = VarLst.Text
        VarSet = VarVal.Text
        ' The message appears only when conversion or SetSystemVariable throws. An unrecognized
        ' type shows its own message instead, and VarDoChange still returns True.
        If Not VarDoChange(VarNam, VarSet) Then MsgBox("Error Setting Variable", MsgBoxStyle.Exclamation, Text)
        Return
    End Sub
    ''' <summary>
    ''' Reads the variable first to learn its current type, then converts the text to match. Any
    ''' exception, such as "abc" for an integer or too few comma parts, is caught and reported as
    ''' False.
    ''' </summary>
    Private Function VarDoChange(VarNam As String, VarSet As String) As Boolean
        Dim tmpVal As Object
        VarDoChange = True
        Try
            tmpVal = Bricscad.ApplicationServices.Application.GetSystemVariable(VarNam)
            Select Case VarType(tmpVal)
                Case VariantType.Integer
                    Bricscad.ApplicationServices.Application.SetSystemVariable(VarNam, CInt(VarSet))
                Case VariantType.Long
                    Bricscad.ApplicationServices.Application.SetSystemVariable(VarNam, CLng(VarSet))
                Case VariantType.Short
                    Bricscad.ApplicationServices.Application.SetSystemVariable(VarNam, CShort(VarSet))
                ' Single and String values are passed through as the raw text.
                Case VariantType.Single, VariantType.String
                    Bricscad.ApplicationServices.Application.SetSystemVariable(VarNam, VarSet)
                Case VariantType.Double
                    Bricscad.ApplicationServices.Application.SetSystemVariable(VarNam, CDbl(VarSet))
                ' Point values reuse the array just read, filling each element from the
                ' comma-separated text. "10,20,0" on a three-element point gives (10,20,0), while
                ' "10" alone throws and returns False.
                Case VariantType.Array + VariantType.Double
                    Dim Arr() As String = VarSet.Split(",")
                    tmpVal(0) = CDbl(Arr(0))
                    tmpVal(1) = CDbl(Arr(1))
                    If UBound(tmpVal) = 2 Then
                        tmpVal(2) = CDbl(Arr(2))
                    End If
                    Bricscad.ApplicationServices.Application.SetSystemVariable(VarNam, tmpVal)
                Case Else
                    MsgBox("Unrecognized Variable Type - Contact AlreMex!", MsgBoxStyle.Exclamation)
            End Select
        Catch ex As Exception
            VarDoChange = False
        End Try
    End Function
    Private Sub VarLod_Click(sender As Object, e As EventArgs) Handles VarLod.Click
        Dim dlg As New OpenFileDialog
        Dim Lin As String
        Dim Inx As Short
        Dim Str As String
        dlg.Filter = "Program Variable Files (*.pvf)|*.pvf"
        dlg.Title = "Select File to Load"
        If dlg.ShowDialog() = DialogResult.OK Then
            Cursor = Cursors.WaitCursor
            FileOpen(1, dlg.FileName, Microsoft.VisualBasic.OpenMode.Input)
            ' The first line is the format tag. The next two header lines are skipped, matching
            ' the three lines VarSav writes.
            Lin = LineInput(1)
            Str = LineInput(1)
            Str = LineInput(1)
            Select Case Lin
                Case "PVF"
                    ' Each line is trimmed and its first and last characters are stripped. Take
                    ' ("ORTHOMODE" 1): stripping leaves "ORTHOMODE" 1, and Inx finds the closing
                    ' quote at position 11. The name is then ORTHOMODE and the value starts two
                    ' characters later, giving 1. A quoted value loses its quotes, and every
                    ' doubled backslash becomes single, since the argument 1 is the start position
                    ' and not a count.
                    Do
                        Str = LineInput(1).Trim
                        Str = Mid(Str, 2, Len(Str) - 2)
                        Inx = InStr(2, Str, Chr(34))
                        VarNam = Mid(Str, 2, Inx - 2)
                        VarStr = Mid(Str, Inx + 2, Len(Str) - Inx)
                        If Mid(VarStr, 1, 1) = Chr(34) Then
                            VarStr = Mid(VarStr, 2, Len(VarStr) - 2)
                        End If
                        VarStr = Replace(VarStr, "\\", "\", 1)
                        ' A variable that fails to set is skipped silently, and the loop goes on
                        ' to the next line.
                        Call VarDoChange(VarNam, VarStr)
                    Loop Until EOF(1)
                ' Each line is name¦value, as VarSav writes it. A tag other than PVF or PVF2
                ' applies nothing.
                Case "PVF2"
                    Do
                        Str = LineInput(1).Trim
                        Dim Arr() As String = Str.Split("¦")
                        VarNam = Arr(0)
                        VarStr = Arr(1)
                        Call VarDoChange(VarNam, VarStr)
                    Loop Until EOF(1)
            End Select
            FileClose(1)
            Cursor = Cursors.Default
        End If
        Return
    End Sub
    Private Sub VarLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles VarLst.SelectedIndexChanged
        VarNam = VarLst.Text
        ' The flag in the matching VarArr row decides the state. "Y" locks the text box and
        ' disables Change, while "N" unlocks both.
        AcdHlp.DocumentText = "Bricscad currently does not contain detailed help on system variables."
        For Indx As Integer = 0 To UBound(VarArr)
            If VarArr(Indx, 3) = VarNam Then
                Select Case VarArr(Indx, 2)
                    Case "Y"
                        VarVal.ReadOnly = True
                        VarChg.Enabled = False
                    Case "N"
                        VarVal.ReadOnly = False
                        VarChg.Enabled = True
                End Select
                Dim VarTmp As Object = Bricscad.ApplicationServices.Application.GetSystemVariable(VarNam)
                Dim VarTyp As VariantType = VarType(VarTmp)
                Select Case VarTyp
                    Case VariantType.Double
                        ' Doubles and points are formatted the same way as in VarSav and VarPrt,
                        ' so the text shown matches what a save would write.
                        VarStr = FormatSig(CDbl(VarTmp), 16)
                    Case VariantType.Integer, VariantType.Short, VariantType.Long, VariantType.String
                        VarStr = CStr(VarTmp)
                    Case VariantType.Array + VariantType.Double
                        VarStr = FormatSig(CDbl(VarTmp(0)), 16) & "," & FormatSig(CDbl(VarTmp(1)), 16)
                        If UBound(VarTmp) = 2 Then VarStr &= "," & FormatSig(CDbl(VarTmp(2)), 16)
                    Case Else
                        MsgBox("Unrecognized Variable Type - Contact AlreMex!", MsgBoxStyle.Exclamation)
                End Select
                VarBak = VarStr
                VarVal.Text = VarStr
                Exit For
            End If
        Next
        Return
    End Sub
    Private Sub VarRes_Click(sender As Object, e As EventArgs) Handles VarRes.Click
        VarVal.Text = VarBak
    End Sub
    ''' <summary>
    ''' Builds a grid with a name and a value for every listed variable and passes it to
    ''' SupExtDataGrid.SendToBrowser. Unknown types get an empty value with no message. The shared
    ''' VarNam and VarStr fields are left holding the last item.
    ''' </summary>
    Private Sub VarPrt_Click(sender As Object, e As EventArgs) Handles VarPrt.Click
        Dim Indx As Integer, Trk As Integer = 0
        Dim DtaTbl As New DataGridView
        Dim VarTmp As Object, VarTyp As VariantType
        DtaTbl.RowHeadersVisible = False
        DtaTbl.Columns.Add("_Name", "Name")
        DtaTbl.Columns.Add("_Value", "Value")
        For Indx = 0 To VarLst.Items.Count - 1
            VarNam = CStr(VarLst.Items(Indx))
            VarStr = ""
            VarTmp = Bricscad.ApplicationServices.Application.GetSystemVariable(VarNam)
            VarTyp = VarType(VarTmp)
            Select Case VarTyp
                Case VariantType.String, VariantType.Integer, VariantType.Short, VariantType.Long
                    VarStr = CStr(VarTmp)
                Case VariantType.Double
                    VarStr = FormatSig(CDbl(VarTmp), 16)
                Case VariantType.Array + VariantType.Double
                    VarStr = FormatSig(VarTmp(0), 16) & "," & FormatSig(VarTmp(1), 16)
                    If UBound(VarTmp) = 2 Then VarStr &= "," & FormatSig(VarTmp(2), 16)
            End Select
            DtaTbl.Rows.Add(VarNam, VarStr)
        Next
        SupExtDataGrid.SendToBrowser(DtaTbl)
        Return
    End Sub
    ''' <summary>
    ''' Writes the PVF2 tag and two header lines, then one name¦value line for each listed variable.
    ''' Only variables valid for the running version are saved.
    ''' </summary>
    Private Sub VarSav_Click(sender As Object, e As EventArgs) Handles VarSav.Click
        Dim dlg As New SaveFileDialog
        Dim Indx As Short
        dlg.Filter = "Program Variable Files (*.pvf)|*.pvf"
        dlg.Title = "Specify Output File"
        If dlg.ShowDialog() = DialogResult.OK Then
            Cursor = Cursors.WaitCursor
            FileOpen(1, dlg.FileName, Microsoft.VisualBasic.OpenMode.Output)
            PrintLine(1, "PVF2")
            PrintLine(1, "Program Variable File")
            PrintLine(1, "---------------------")
            Dim VarTmp As Object, VarTyp As VariantType
            For Indx = 0 To VarLst.Items.Count - 1
                VarNam = VarLst.Items(Indx)
                VarStr = ""
                VarTmp = Bricscad.ApplicationServices.Application.GetSystemVariable(VarNam)
                VarTyp = VarType(VarTmp)
                Select Case VarTyp
                    Case VariantType.String, VariantType.Integer, VariantType.Short, VariantType.Long
                        VarStr = CStr(VarTmp)
                    Case VariantType.Double
                        VarStr = FormatSig(CDbl(VarTmp), 16)
                    Case VariantType.Array + VariantType.Double
                        VarStr = FormatSig(VarTmp(0), 16) & "," & FormatSig(VarTmp(1), 16)
                        If UBound(VarTmp) = 2 Then VarStr &= "," & FormatSig(VarTmp(2), 16)
                End Select
                PrintLine(1, VarNam & "¦" & VarStr)
            Next
            FileClose(1)
            Cursor = Cursors.Default
        End If
        Return
    End Sub
    ''' <summary>
    ''' Each detail string is comma-separated. Entries whose field 3 is "D" are dropped, and fields
    ''' 0, 1, 2 and 4 are kept. For example, "19,99,N,X,ORTHOMODE" becomes the row (19, 99, N,
    ''' ORTHOMODE).
    ''' </summary>
    Private Sub VarSysFill()
        Dim VarLst As List(Of String) = DwgVariables.AllVarDetails()
        Dim TmpLst As New List(Of String)
        Dim TmpArr() As String
        Dim VarStr As String
        Dim Indx As Integer
        For Each VarStr In VarLst
            TmpArr = VarStr.Split(",")
            If Not TmpArr(3) = "D" Then TmpLst.Add(VarStr)
        Next
        ' The entries are filtered into TmpLst first because the array's row count must be known
        ' before ReDim.
        ReDim VarArr(TmpLst.Count - 1, 3)
        For Indx = 0 To TmpLst.Count - 1
            TmpArr = TmpLst(Indx).Split(",")
            VarArr(Indx, 0) = TmpArr(0)
            VarArr(Indx, 1) = TmpArr(1)
            VarArr(Indx, 2) = TmpArr(2)
            VarArr(Indx, 3) = TmpArr(4)
        Next
        Return
    End Sub
End Class
