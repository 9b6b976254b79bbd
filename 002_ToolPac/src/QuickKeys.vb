' Lets the user edit a table of quick-key aliases (key, command, description) and turn it into a
' LISP file that the CAD host then loads. On load, the grid is filled from a user data file or,
' failing that, a source data file. Import merges rows from external files, and the toolbar
' buttons pass the grid to shared helper routines. Accept saves the rows back to the user file,
' writes one LISP defun per row, and sends a load command to the active editor. It uses
' GetCommands to decide how each row's command text is emitted.
Imports System.IO
Imports System.Reflection
Imports IcSys = IntelliCAD.ApplicationServices.Core.Application
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Teigha.Runtime
Imports VectorMath
Imports VectorMath.Vector3d
Imports Bricscad = BricscadApp.AcadApplication
Imports Gcad = GrxCAD.ApplicationServices.Application
Imports Ic = IntelliCAD.ApplicationServices.Core.Application
Imports IcDb = IntelliCAD.DatabaseServices
Imports SW = SharpenWrapper
Imports Tcad = Teigha.Runtime.HostApplicationServices
Imports Teigha.DatabaseServices

Public Class QuickKeys

   ''' <summary>
   ''' Path of the data file; after a successful load it always points at quikusr.dat, so saves
   ''' never overwrite quiksrc.dat.
   ''' </summary>
   Private KeyFil As String = ""
   ''' <summary>
   ''' Kept between Find clicks so the input box reopens with the last search text.
   ''' </summary>
   Private FndStr As String = ""
   ''' <summary>
   ''' Key passed to ShowHelp to pick this dialog's help topic.
   ''' </summary>
   Private ObjKey As String = "GenQuiKey"


   Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click

      ' The data file holds a record count line followed by three lines per row (key, command,
      ' description), which is the layout MainForm_Load reads back.
      If IsValid(KeyFil) Then
         FileOpen(1, KeyFil, OpenMode.Output)
         PrintLine(1, Format(PrcGrd.RowCount))
         For Rcd As Short = 0 To PrcGrd.RowCount - 1
            PrintLine(1, Trim(PrcGrd.Item(0, Rcd).Value))
            PrintLine(1, Trim(PrcGrd.Item(1, Rcd).Value))
            PrintLine(1, Trim(PrcGrd.Item(2, Rcd).Value))
         Next
         ' File number 1 is reused for the LISP file below, so it must be closed first.
         FileClose(1)
      Else
         MsgBox("Source List Not Saved!", vbExclamation)
      End If
      ' Build LISP File
      Dim CmdAss As Assembly = Assembly.GetExecutingAssembly
      ' Command names registered in this assembly; rows whose first word matches one are sent
      ' through (command ...) rather than called as a LISP function.
      Dim CstCmd As New List(Of String)(GetCommands(CmdAss, False))                          ' Get Exported Methods
      Dim LspFil As String = My.Application.Info.DirectoryPath & "\quikrun.lsp"
      FileOpen(1, LspFil, OpenMode.Output)
      PrintLine(1, ";------------------------------------")
      PrintLine(1, ";     QuickKeys Generated Code")
      PrintLine(1, ";  Copyright (C) 1994-2018, AlreMex")
      PrintLine(1, ";      All Rights Reserved")
      PrintLine(1, ";------------------------------------")
      PrintLine(1, "")
      For Rcd As Integer = 0 To PrcGrd.RowCount - 1
         Dim Key As String = CStr(PrcGrd.Item(0, Rcd).Value)
         Dim Cmd As String = CStr(PrcGrd.Item(1, Rcd).Value)
         Dim Des As String = CStr(PrcGrd.Item(2, Rcd).Value)
         Dim FstWrd As String = SplitFirst(Cmd, " ")
         ' Text that neither starts with "(" nor begins with a registered command is treated as a
         ' LISP command function, e.g. "ZOOMX 2" becomes "(c:ZOOMX 2)".
         If Not SupExtStrings.Contains(CstCmd, FstWrd, True) AndAlso Mid(Cmd, 1, 1) <> "(" Then
            Cmd = "(c:" & Cmd & ")"
         End If
         ' Expressions, including the ones wrapped just above, are placed directly in the defun
         ' body; the trailing (princ) suppresses the return value echo.
         If Mid(Cmd, 1, 1) = "(" Then
            PrintLine(1, "(defun C:" & Key & " ()")
            PrintLine(1, "  " & Cmd)
            PrintLine(1, "  (princ)")
            PrintLine(1, ")")
         Else
            Dim Arg As Integer = 0
            ' Each space-separated word becomes one quoted argument, e.g. "MYCMD A B" gives
            ' (command "MYCMD" "A" "B").
            Dim Str() As String = Cmd.Split(" "c)
            PrintLine(1, "(defun C:" & Key & " ()")
            Print(1, "  (command ")
            For Each Pcs As String In Str
               Print(1, """" & Pcs & """")
               ' Words are separated by a space, and the last one closes the (command list.
               If Arg < UBound(Str) Then : Print(1, " ") : Else : PrintLine(1, ")") : End If
               Arg += 1
            Next
            PrintLine(1, "  (princ)")
            PrintLine(1, ")")
         End If
      Next
      FileClose(1)
      ' Loads the generated quikrun.lsp into the active editor so the new aliases are available at
      ' once.
      SendCommand(ActEdt, "(load " & Chr(34) & "quikrun" & Chr(34) & ")(princ)" & vbCr, False, False, False)
      Me.Close()
   End Sub

   Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click

      ' Resets USERI5 to 0 when the dialog is cancelled.
      IcSys.SetSystemVariable("USERI5", 0)
      Me.Close()
   End Sub

   Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

      PrcGrd.AllowUserToAddRows = False
      PrcGrd.AllowUserToDeleteRows = False
      Dim Fld As String = My.Application.Info.DirectoryPath & "\"
      ' The user file takes priority, so the source file is read only when no user copy exists
      ' yet.
      If File.Exists(Fld & "quikusr.dat") Then
         KeyFil = Fld & "quikusr.dat"
      ElseIf File.Exists(Fld & "quiksrc.dat") Then
         KeyFil = Fld & "quiksrc.dat"
      End If
      If IsValid(KeyFil) Then
         FileOpen(1, KeyFil, OpenMode.Input)
         ' The first line is the record count; all rows are added at once and then filled three
         ' input lines at a time.
         Dim RcdCnt As Short = CShort(CInt(LineInput(1)))
         If RcdCnt > 0 Then PrcGrd.Rows.Add(CInt(RcdCnt))
         For Rcd As Short = 1 To RcdCnt
            PrcGrd.Item(0, Rcd - 1).Value = CStr(LineInput(1))
            PrcGrd.Item(1, Rcd - 1).Value = CStr(LineInput(1))
            PrcGrd.Item(2, Rcd - 1).Value = CStr(LineInput(1))
         Next
         FileClose(1)
         Me.Text = "ToolPac Quick Keys [" & KeyFil & "]"
         ' The read-only attribute is checked on the file that was actually loaded, before KeyFil
         ' is redirected below.
         If (GetAttr(KeyFil) And FileAttribute.ReadOnly) <> 0 Then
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
            ' Cells can still be set from code but the user cannot edit them.
            PrcGrd.EditMode = DataGridViewEditMode.EditProgrammatically
            Me.Text = Me.Text & " (READ ONLY)"
         End If
         ' Saves always target the user file, even when the source file was loaded.
         KeyFil = Fld & "quikusr.dat"
      Else
         MsgBox("Quick Keys Source File Not Found! ", vbExclamation)
         Accept.Enabled = False
      End If
   End Sub

   Private Sub RowAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RowAdd.Click

      SupExtDataGrid.RowAdd(PrcGrd)
      PrcGrd.Focus()
   End Sub

   Private Sub RowDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RowDel.Click

      RowDelete(PrcGrd)
   End Sub

   Private Sub RowDnn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RowDnn.Click

      MoveRowsDown(PrcGrd)
   End Sub

   Private Sub RowIns_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RowIns.Click

      RowInsert(PrcGrd)
   End Sub

   Private Sub RowUpp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RowUpp.Click

      MoveRowsUp(PrcGrd)
   End Sub

   Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click

      ShowHelp(ActEdt, ObjKey)
   End Sub

   Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrCpy.Click

      Clipboard.SetDataObject(PrcGrd.GetClipboardContent)
   End Sub

   Private Sub TbrCut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrCut.Click

      Cut(PrcGrd)
   End Sub

   Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click

      SendToExcel(PrcGrd, False)
   End Sub

   Private Sub TbrFnd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrFnd.Click

      FndStr = InputWindow("Find:", Me.Text, FndStr)
      If IsValid(FndStr) Then
         Dim StrRow As Integer = 0
         Dim Fnd As Boolean = False
         ' The search starts on the row after the current cell and runs to the end without
         ' wrapping, so repeated clicks step through successive matches.
         If PrcGrd.CurrentCell IsNot Nothing Then : StrRow = PrcGrd.CurrentCell.RowIndex + 1 : End If
         For Rcd As Int32 = StrRow To PrcGrd.RowCount - 1
            Dim StrCmd As String = CStr(PrcGrd.Item(1, Rcd).Value)
            Dim StrDes As String = CStr(PrcGrd.Item(2, Rcd).Value)
            ' Only the command and description columns are searched, matching either as a Like
            ' pattern or as a plain substring, both case-sensitive under default comparison.
            If StrCmd Like FndStr OrElse StrDes Like FndStr _
            OrElse StrCmd.Contains(FndStr) OrElse StrDes.Contains(FndStr) Then
               ' Scrolls the match to the top, then makes it the current and selected row.
               PrcGrd.FirstDisplayedScrollingRowIndex = Rcd
               PrcGrd.CurrentCell = PrcGrd.Item(0, Rcd)
               PrcGrd.Rows(Rcd).Selected = True
               Fnd = True
               Exit For
            End If
         Next
         If Not Fnd Then : MsgBox("String Not Found", vbExclamation, Me.Text) : End If
      End If
   End Sub

   Private Sub TbrImp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrImp.Click

      Dim OpnFle As New OpenFileDialog With {
         .Filter = "QuickKeys Import File (*.qk?)|*.qk?",
         .Title = "Select File to Import",
         .InitialDirectory = My.Application.Info.DirectoryPath & "\Data"
      }
      If OpnFle.ShowDialog = DialogResult.OK Then
         Dim FleNam As String = OpnFle.FileName
         FileOpen(1, FleNam, OpenMode.Input)
         Try
         ' Header lines: the first is a format code, and the next two are read only to move past
         ' them.
         Dim AppCod As String = LineInput(1)
         Dim Tag As String = LineInput(1)
         Dim Kwn As String = LineInput(1)
         Dim ImpCnt As Integer = CInt(LineInput(1))                                                                                    ' Number of quick commands for importing
         For Rcd As Integer = 1 To ImpCnt
            Dim NewKey As String = LineInput(1)                                                                                        ' Quickkey alias
            Dim NewCmd As String = LineInput(1)                                                                                        ' AutoCAD command string
            Dim NewDes As String
            ' Only the QK2 format stores a description line per record; other formats import with
            ' an empty description.
            If AppCod = "QK2" Then
               NewDes = LineInput(1)                                                                                         ' Description
            Else
               NewDes = ""
            End If
            Dim Chg As Boolean = False
            For Exs As Integer = 0 To PrcGrd.RowCount - 1
               ' Aliases are compared case-insensitively against the key column of each existing
               ' row.
               If UCase(CStr(PrcGrd.Item(0, Exs).Value)) = NewKey.ToUpper Then
                  Dim Ans As Integer = MsgBox("Overwrite Alias [" & NewKey & "]", MsgBoxStyle.YesNo, "QuickKeys Alias Found")
                  If Ans = vbYes Then
                     PrcGrd.Item(0, Exs).Value = NewKey
                     PrcGrd.Item(1, Exs).Value = NewCmd
                     PrcGrd.Item(2, Exs).Value = NewDes
                  End If
                  ' Set whether or not the user agreed, so a declined duplicate is skipped rather
                  ' than appended as a second row.
                  Chg = True
                  Exit For
               End If
            Next
            If Not Chg Then : PrcGrd.Rows.Add(New Object() {NewKey, NewCmd, NewDes}) : End If
         Next
         Finally
         ' Closes the import file even if a line is missing or the count is not numeric.
         FileClose(1)
         End Try
      End If
      ' Runs whether or not a file was chosen.
      Accept.Focus()
   End Sub

   Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPrt.Click

      SendToBrowser(PrcGrd)
   End Sub

   Private Sub TbrPst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPst.Click

      Paste(PrcGrd)
   End Sub

   Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSav.Click

      SendToFile(PrcGrd)
   End Sub

   Private Sub TbrSrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSrt.Click

      ' Sorts on the key column (column 0).
      Sort(PrcGrd, 0, "A")
   End Sub

   Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrTbl.Click

      SendToTable(PrcGrd)
   End Sub

   Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click

      SendToWord(PrcGrd, False)
   End Sub

   ''' <summary>
   ''' Collects the global names from every CommandMethod attribute on the public methods of the
   ''' chosen types. When the assembly declares CommandClass attributes, only those classes are
   ''' scanned. Otherwise, markedOnly decides between no types and all exported types.
   ''' </summary>
   Private Function GetCommands(ByVal asm As Assembly, ByVal markedOnly As Boolean) As String()

      Dim coll As New Specialized.StringCollection
      Dim attrs As Object() = asm.GetCustomAttributes(GetType(CommandClassAttribute), True)
      Dim clsTypes() As Type
      If attrs.Length > 0 Then
         ReDim clsTypes(attrs.Length - 1)
         For i As Integer = 0 To attrs.Length - 1
            Dim attr As CommandClassAttribute = TryCast(attrs(i), CommandClassAttribute)
            If attr IsNot Nothing Then
               clsTypes(i) = attr.Type
            End If
         Next
      Else
         If markedOnly Then
            ' An upper bound of -1 gives an empty array, so the result is an empty list.
            ReDim clsTypes(-1)
         Else
            clsTypes = asm.GetExportedTypes()
         End If
      End If
      For Each type As Type In clsTypes
         Dim meths As MethodInfo() = type.GetMethods
         For Each mi As MethodInfo In meths
            ' The attrs array from the assembly level is reused here for each method's attributes.
            attrs = mi.GetCustomAttributes(GetType(CommandMethodAttribute), True)
            For Each cma As CommandMethodAttribute In attrs
               coll.Add(cma.GlobalName)
            Next
         Next
      Next
      ' With an empty collection the bound is -1, giving an empty result array rather than
      ' Nothing.
      Dim res(coll.Count - 1) As String
      coll.CopyTo(res, 0)
      Return res
   End Function

End Class
