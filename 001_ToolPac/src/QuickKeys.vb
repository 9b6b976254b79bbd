' Lets the user edit a grid of quick-key aliases, each row holding an alias in column 0, command
' text in column 1 and a description in column 2, and turns that grid into a LISP file of short
' commands. On load the grid is filled from the user key file if it exists, otherwise from the
' source key file. Accept writes the grid back to the user file, generates quikrun.lsp with one
' defun per row and asks the active editor to load it. GetCommands supplies the names of commands
' registered in this assembly, which decides how each row is written as LISP.
Imports Teigha.DatabaseServices
Imports Bricscad.ApplicationServices
Imports Teigha.Runtime
Imports System.Collections.Specialized

Public Class QuickKeys

    ''' <summary>
    ''' Key file path; empty until a key file is found on load, then switched to the user file so
    ''' Accept never writes over the source file.
    ''' </summary>
    Private KeyFil As String = ""
    ''' <summary>
    ''' Last search text, kept so the next Find prompt opens with it as the default.
    ''' </summary>
    Private FndStr As String = ""
    Private ObjKey As String = "GenQuiKey"

    ''' <summary>
    ''' Writes the grid to KeyFil as a row count followed by three trimmed lines per row, the same
    ''' layout MainForm_Load reads back, then writes and loads the LISP file.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        'Create Source File
        If SupExtStrings.IsValid(KeyFil) Then
            FileOpen(1, KeyFil, Microsoft.VisualBasic.OpenMode.Output)
            PrintLine(1, Format(PrcGrd.RowCount))
            For idx As Short = 0 To PrcGrd.RowCount - 1
                PrintLine(1, Trim(PrcGrd.Item(0, idx).Value))
                PrintLine(1, Trim(PrcGrd.Item(1, idx).Value))
                PrintLine(1, Trim(PrcGrd.Item(2, idx).Value))
            Next
            FileClose(1)
        Else
            MsgBox("Source List Not Saved!", MsgBoxStyle.Exclamation)
        End If

        'Get Comamnds
        Dim asm As System.Reflection.Assembly
        asm = System.Reflection.Assembly.GetExecutingAssembly()
        ' Command names exported by this assembly, used below to decide whether a row is sent as a
        ' (command ...) call.
        Dim comList As New List(Of String)(GetCommands(asm, False))

        'Create the QuickKeys run file
        Dim [Alias] As String
        Dim cmdStr As String
        Dim Dsc As String
        Dim cmdNam As String
        Dim cnt As Integer
        Dim DefFil As String = My.Application.Info.DirectoryPath & "/quikrun.lsp"

        FileOpen(1, DefFil, Microsoft.VisualBasic.OpenMode.Output)
        PrintLine(1, ";------------------------------------")
        PrintLine(1, ";     QuickKeys Generated Code")
        PrintLine(1, ";  Copyright (C) 1994-2018, AlreMex")
        PrintLine(1, ";      All Rights Reserved")
        PrintLine(1, ";------------------------------------")
        PrintLine(1, "")

        For idx As Integer = 0 To PrcGrd.RowCount - 1
            [Alias] = PrcGrd.Item(0, idx).Value
            cmdStr = PrcGrd.Item(1, idx).Value
            Dsc = PrcGrd.Item(2, idx).Value
            ' cmdNam is the leading part of the entry as returned by SplitFirst, checked against
            ' the assembly's command names.
            cmdNam = SplitFirst(cmdStr, " ")

            ' If cmdNam is not a command of this assembly and the entry is not already a LISP
            ' expression, it is wrapped as a call to the LISP function c:<command>. The text then
            ' starts with "(" and takes the defun branch below.
            If SupExtStrings.Contains(comList, cmdNam, True) Then
                'Nothing
            ElseIf Mid(cmdStr, 1, 1) <> "(" Then
                cmdStr = "(c:" & cmdStr & ")"
            End If

            ' Example: alias ZE with entry "ZOOM E" is not an assembly command, so it becomes
            ' "(c:ZOOM E)" and is written as (defun C:ZE () (c:ZOOM E) (princ)).
            If Mid(cmdStr, 1, 1) = "(" Then
                PrintLine(1, "(defun C:" & [Alias] & " ()")
                PrintLine(1, "  " & cmdStr)
                PrintLine(1, "  (princ)")
                PrintLine(1, ")")

            Else
                ' Only assembly commands not already written as LISP reach here; each
                ' space-separated word is quoted as one (command ...) argument.
                cnt = 0
                Dim portions As String() = cmdStr.Split(New Char() {" "c})
                PrintLine(1, "(defun C:" & [Alias] & " ()")
                Print(1, "  (command ")
                For Each elem As String In portions
                    Print(1, """" & elem & """")
                    ' For "CMD 5" the array has UBound 1: the first word (cnt 0) is followed by a
                    ' space, the last (cnt 1) closes the call with ")".
                    If cnt < (UBound(portions)) Then
                        Print(1, " ")
                    Else
                        PrintLine(1, ")")
                    End If
                    cnt = cnt + 1
                Next
                PrintLine(1, "  (princ)")
                PrintLine(1, ")")
            End If
        Next

        FileClose(1)
        ' The file written above is loaded by name in the active editor so the new aliases can be
        ' used at once.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "(load ""quikrun"")(princ)" & vbCr, False, False, False)

        Me.Close()
    End Sub
    ''' <summary>
    ''' Closes without writing either file, after setting USERI5 to 0.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        '---------------------------
        'Exit No Save
        '---------------------------

        Bricscad.ApplicationServices.Application.SetSystemVariable("USERI5", 0)

        Me.Close()
    End Sub

    ''' <summary>
    ''' Grid rows are only added or removed through the toolbar handlers, so the grid's own add and
    ''' delete are turned off.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        PrcGrd.AllowUserToAddRows = False
        PrcGrd.AllowUserToDeleteRows = False
        Dim SrcFolder As String = My.Application.Info.DirectoryPath & "/"

        ' The user file, when present, takes precedence over the source file.
        If System.IO.File.Exists(SrcFolder & "quikusr.dat") Then
            KeyFil = SrcFolder & "quikusr.dat"
        ElseIf System.IO.File.Exists(SrcFolder & "quiksrc.dat") Then
            KeyFil = SrcFolder & "quiksrc.dat"
        End If

        If SupExtStrings.IsValid(KeyFil) Then
            FileOpen(1, KeyFil, Microsoft.VisualBasic.OpenMode.Input)
            ' The first line holds the row count; Rows.Add(Cnt) creates that many empty rows,
            ' which are then filled three lines per row.
            Dim Cnt As Short = CInt(LineInput(1))
            If Cnt > 0 Then PrcGrd.Rows.Add(Cnt)
            For idx As Short = 1 To Cnt
                PrcGrd.Item(0, idx - 1).Value = LineInput(1)
                PrcGrd.Item(1, idx - 1).Value = LineInput(1)
                PrcGrd.Item(2, idx - 1).Value = LineInput(1)
            Next
            FileClose(1)

            Me.Text = "ToolPac Quick Keys [" & KeyFil & "]"

            ' A read-only key file locks the grid and disables every editing and import control
            ' plus Accept.
            If (GetAttr(KeyFil) And vbReadOnly) <> 0 Then
                Accept.Enabled = False
                TbrImp.Enabled = False
                RowAdd.Enabled = False
                RowIns.Enabled = False
                RowDel.Enabled = False
                RowUpp.Enabled = False
                RowDnn.Enabled = False
                TbrSrt.Enabled = False
                TbrCut.Enabled = False
                TbrCpy.Enabled = False
                TbrPst.Enabled = False
                PrcGrd.EditMode = DataGridViewEditMode.EditProgrammatically
                Me.Text = Me.Text & " (READ ONLY)"
            End If

            ' Later saves always go to the user file, leaving the source file as it is.
            KeyFil = SrcFolder & "quikusr.dat"

        Else
            ' With no key file at all the grid stays empty and Accept is disabled.
            MsgBox("Quick Keys Source File Not Found! ", MsgBoxStyle.Exclamation)
            Accept.Enabled = False
        End If

    End Sub

    Private Sub RowAdd_Click(sender As Object, e As EventArgs) Handles RowAdd.Click
        SupExtDataGrid.RowAdd(PrcGrd)
        PrcGrd.Focus()
    End Sub
    Private Sub RowDel_Click(sender As Object, e As EventArgs) Handles RowDel.Click
        RowDelete(PrcGrd)
    End Sub
    Private Sub RowDnn_Click(sender As Object, e As EventArgs) Handles RowDnn.Click
        MoveRowsDown(PrcGrd)
    End Sub
    Private Sub RowIns_Click(sender As Object, e As EventArgs) Handles RowIns.Click
        RowInsert(PrcGrd)
    End Sub
    Private Sub RowUpp_Click(sender As Object, e As EventArgs) Handles RowUpp.Click
        MoveRowsUp(PrcGrd)
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        Clipboard.SetDataObject(PrcGrd.GetClipboardContent())
    End Sub
    Private Sub TbrCut_Click(sender As Object, e As EventArgs) Handles TbrCut.Click
        Cut(PrcGrd)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub
    ''' <summary>
    ''' Searches downward from the row after the current cell to the last row, without wrapping, and
    ''' selects the first match.
    ''' </summary>
    Private Sub TbrFnd_Click(sender As Object, e As EventArgs) Handles TbrFnd.Click
        FndStr = GenInputMod.InputWindow("Find:", Me.Text, FndStr)
        If SupExtStrings.IsValid(FndStr) Then
            Dim line As Integer = 0
            Dim match As Boolean = False
            If PrcGrd.CurrentCell IsNot Nothing Then
                line = PrcGrd.CurrentCell.RowIndex + 1
            End If

            For idx As Integer = line To PrcGrd.RowCount - 1
                Dim des As String = PrcGrd.Item(1, idx).Value
                Dim cmd As String = PrcGrd.Item(2, idx).Value

                ' Columns 1 and 2 are tried first as Like patterns, so wildcards in the search
                ' text work, then as plain substrings.
                If des Like FndStr Then
                ElseIf cmd Like FndStr Then
                ElseIf des.Contains(FndStr) Then
                ElseIf cmd.Contains(FndStr) Then
                Else
                    Continue For
                End If

                PrcGrd.FirstDisplayedScrollingRowIndex = idx
                PrcGrd.CurrentCell = PrcGrd.Item(0, idx)
                PrcGrd.Rows(idx).Selected = True

                match = True
                Exit For
            Next

            If Not match Then
                MsgBox("String Not Found", MsgBoxStyle.Exclamation, Me.Text)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Merges a *.qk? file into the grid: an ID line, two header lines, an entry count, then per
    ''' entry an alias and a line for column 1, plus a column 2 line only when the ID is QK2.
    ''' </summary>
    Private Sub TbrImp_Click(sender As Object, e As EventArgs) Handles TbrImp.Click
        Dim fileDlg As New OpenFileDialog
        fileDlg.Filter = "QuickKeys Import File (*.qk?)|*.qk?"
        fileDlg.Title = "Select File to Import"
        fileDlg.InitialDirectory = My.Application.Info.DirectoryPath & "/Data"

        Dim DatStr As String
        Dim impFil As String
        Dim [Alias] As String
        Dim Dsc As String
        Dim cmdNam As String
        Dim kFil As Integer
        Dim xFil As String
        Dim idx As Integer
        Dim OptStr As String

        If fileDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            impFil = fileDlg.FileName

            FileOpen(1, impFil, Microsoft.VisualBasic.OpenMode.Input)
            Try
            OptStr = LineInput(1)   'File ID
            DatStr = LineInput(1)   'Date
            DatStr = LineInput(1)
            kFil = LineInput(1)     'Number of Lines

            Dim rfound As Boolean
            Dim ridx As Integer
            Dim Ans As MsgBoxResult
            For idx = 1 To kFil
                [Alias] = LineInput(1)
                Dsc = LineInput(1)
                ' For files whose ID is not QK2 there is no third line per entry, so column 2 is
                ' left empty.
                If OptStr = "QK2" Then
                    cmdNam = LineInput(1)
                Else
                    cmdNam = ""
                End If
                rfound = False
                For ridx = 0 To PrcGrd.RowCount - 1
                    ' Aliases match without regard to case; on Yes the existing row is
                    ' overwritten, on No it is kept, and in both cases the entry is not appended.
                    If PrcGrd.Item(0, ridx).Value.ToString.ToUpper = [Alias].ToUpper Then
                        xFil = "Overwrite Alias [" & [Alias] & "]"
                        Ans = MsgBox(xFil, MsgBoxStyle.YesNo, "QuickKeys Alias Found")
                        If Ans = MsgBoxResult.Yes Then
                            PrcGrd.Item(0, ridx).Value = [Alias]
                            PrcGrd.Item(1, ridx).Value = Dsc
                            PrcGrd.Item(2, ridx).Value = cmdNam
                        End If
                        rfound = True
                        Exit For
                    End If
                Next

                If Not rfound Then
                    PrcGrd.Rows.Add(New Object() {[Alias], Dsc, cmdNam})
                End If
            Next
            Finally
            ' Closing in Finally releases file number 1 even if a read fails, since Accept and
            ' MainForm_Load reuse that number.
            FileClose(1)
            End Try
        End If
        Accept.Focus()
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub
    Private Sub TbrPst_Click(sender As Object, e As EventArgs) Handles TbrPst.Click
        Paste(PrcGrd)
    End Sub
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        SendToFile(PrcGrd)
    End Sub
    Private Sub TbrSrt_Click(sender As Object, e As EventArgs) Handles TbrSrt.Click
        ' Orders rows by the alias column.
        SupExtDataGrid.Sort(PrcGrd, 0, "A")
    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SendToTable(PrcGrd)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

    ''' <summary>
    ''' Returns the GlobalName of every CommandMethod attribute on the public methods of the chosen
    ''' types. If the assembly declares CommandClass attributes, only those classes are scanned.
    ''' Otherwise all exported types are scanned, or none when markedOnly is True. Accept calls it
    ''' with False.
    ''' </summary>
    Private Function GetCommands(ByVal asm As System.Reflection.Assembly, ByVal markedOnly As Boolean) As String()
        Dim VarArgTypes As Object()

        Dim sc As New StringCollection
        VarArgTypes = asm.GetCustomAttributes(GetType(Teigha.Runtime.CommandClassAttribute), True)

        Dim typeCount As Integer = VarArgTypes.Length
        Dim types As Type()

        If typeCount > 0 Then
            types = New Type(typeCount - 1) {}

            Dim i As Integer

            For i = 0 To typeCount - 1
                ' An entry whose cast fails leaves its slot in types as Nothing.
                Dim cca As CommandClassAttribute = TryCast(VarArgTypes(i), CommandClassAttribute)

                If cca IsNot Nothing Then
                    types(i) = cca.Type
                End If
            Next
        Else
            If markedOnly = True Then
                types = New Type(-1) {}
            Else
                types = asm.GetExportedTypes()
            End If
        End If
        For Each t As Type In types
            Dim mis As System.Reflection.MethodInfo() = t.GetMethods()

            For Each mi As System.Reflection.MethodInfo In mis
                VarArgTypes = mi.GetCustomAttributes(GetType(Teigha.Runtime.CommandMethodAttribute), True)

                For Each o As Object In VarArgTypes
                    Dim cma As CommandMethodAttribute = DirectCast(o, CommandMethodAttribute)
                    sc.Add(cma.GlobalName)
                Next
            Next
        Next

        ' Copies the collected names into a plain array; with no commands found this is an empty
        ' array.
        Dim strs As String() = New String(sc.Count - 1) {}
        sc.CopyTo(strs, 0)
        Return strs
    End Function

End Class
