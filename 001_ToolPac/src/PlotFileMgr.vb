''' <summary>
''' Sends HPGL-style plot files to printer ports by running a hidden cmd copy for each copy of each
''' grid row, with a pause after each copy. On load, the port list is filled from the spooler's
''' EnumPorts at level 2. The grid holds file, port, copies and pause, and can be saved to or loaded
''' from a .pfd text file: a header line, a row count, then one pipe-separated row per line. Grid
''' editing goes through SupExtDataGrid, while progress and help go through SupExtEditor.ActEdt.
''' </summary>
Public Class PlotFileMgr
    ''' <summary>
    ''' Help topic key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "GenPltFil"

#Region "Form Events"

    Private Sub Accept_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Accept.Click

        ' The bar's range is the row count, and it is bumped once per row whether or not the row
        ' is sent, so it always ends full.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Sending Plot Files", PrcGrd.RowCount)
        For i As Short = 0 To PrcGrd.RowCount - 1
            Dim fil, cpy, pau, prt, cmd As String
            Dim ncpy, npau As Double
            fil = PrcGrd.Item(0, i).Value
            prt = PrcGrd.Item(1, i).Value
            cpy = PrcGrd.Item(2, i).Value
            pau = PrcGrd.Item(3, i).Value
            ' A row is skipped silently unless its file exists, its port is empty or free of cmd
            ' metacharacters, and both copies and pause parse as numbers.
            If System.IO.File.Exists(fil) AndAlso (prt Is Nothing OrElse prt.IndexOfAny("&|<>^%""".ToCharArray()) < 0) AndAlso Double.TryParse(cpy, ncpy) AndAlso Double.TryParse(pau, npau) Then
                ' The outer quotes wrap the whole command for cmd /c, for example file C:\a.plt
                ' and port LPT1 give cmd /c "copy "C:\a.plt" LPT1".
                cmd = "cmd /c " & Chr(34) & "copy " & Chr(34) & fil & Chr(34) & " " & prt & Chr(34)
                ' CInt rounds to even, so 2.5 copies send 2, and zero or a negative count sends
                ' nothing.
                For j As Short = 1 To CInt(ncpy)
                    ' Waiting for each copy keeps the sends in order.
                    Shell(cmd, AppWinStyle.Hide, True)
                    ' The pause follows every copy, including the last, and blocks the UI thread,
                    ' for example 1.5 seconds gives 1500 ms.
                    Threading.Thread.Sleep(CInt(npau * 1000))
                Next
            End If
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        Me.Close()
    End Sub

    Private Sub AddPlt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddPlt.Click
        Dim dlg As New OpenFileDialog

        dlg.Filter = "Plot Files (*.plt)|*.plt"
        dlg.Title = "Select Files"
        dlg.Multiselect = True
        If dlg.ShowDialog = DialogResult.OK Then
            For Each flnm As String In dlg.FileNames
                ' Each chosen file takes the current port, copies and pause from the controls as
                ' its row defaults.
                PrcGrd.Rows.Add(flnm, PrtLst.Text, NumCpy.Text, PauSec.Text)
            Next
        End If
    End Sub

    Private Sub Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub Copy_Click(sender As Object, e As EventArgs) Handles Copy.Click

        SupExtDataGrid.Copy(PrcGrd)

    End Sub

    Private Sub Cut_Click(sender As Object, e As EventArgs) Handles Cut.Click

        SupExtDataGrid.Cut(PrcGrd)

    End Sub

    Private Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub NewLst_Click(sender As Object, e As EventArgs) Handles NewLst.Click
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub OpnLst_Click(sender As Object, e As EventArgs) Handles OpnLst.Click

        Dim dlg As New OpenFileDialog
        Dim inpfnm As String
        Dim inplin As String
        Dim jmax As Short
        Dim j As Short
        Dim itms() As String


        dlg.Filter = "ToolPac Plot File Data (*.pfd)|*.pfd"
        dlg.Title = "Select Data Source"
        If dlg.ShowDialog = DialogResult.OK Then
            inpfnm = dlg.FileName
            ' File number 1 is also used by SavLst, and each handler closes it before returning.
            FileOpen(1, inpfnm, OpenMode.Input)
            Try
                inplin = LineInput(1)
                ' Only the 1.0 header is recognised, so any other file adds no rows.
                Select Case inplin
                    Case "ToolPac Plot File Data 1.0"
                        ' Reads the row count line that SavLst writes after the header.
                        Input(1, jmax)

                        For j = 1 To jmax
                            inplin = LineInput(1)
                            ' A line with fewer than four fields throws on indexing, and Finally
                            ' still closes the file.
                            itms = inplin.Split(CChar("|"))
                            PrcGrd.Rows.Add(itms(0), itms(1), itms(2), itms(3))
                        Next j

                End Select
            Finally
                FileClose(1)
            End Try
        End If
    End Sub

    Private Sub Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Paste.Click

        SupExtDataGrid.Paste(PrcGrd)

    End Sub

#End Region

#Region "Form Procedures"

    Private Sub MainForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim LNG As Integer
        Dim LPport As IntPtr
        Dim i As Short
        Dim RetVal As Integer
        Dim pname As String
        Dim pcreturned As Integer
        Dim pind As IntPtr
        Dim structports As PortInfo()

        pname = ""
        ' The first call passes an empty buffer only to learn the needed byte size in LNG.
        RetVal = EnumPorts(pname, 2, LPport, 0, LNG, pcreturned)
        LPport = Runtime.InteropServices.Marshal.AllocHGlobal(LNG + 1)
        Try
            pname = ""
            RetVal = EnumPorts(pname, 2, LPport, LNG, LNG, pcreturned)
            ' Exit Sub still runs the Finally block, so the buffer is freed.
            If RetVal = 0 Then Exit Sub
            ' ReDim gives pcreturned+1 slots, and index 0 stays unused because the loop runs from
            ' 1.
            ReDim structports(pcreturned)
            pind = LPport
            For i = 1 To CInt(pcreturned)
                structports(i) = Runtime.InteropServices.Marshal.PtrToStructure(pind, GetType(PortInfo))
                If Not structports(i).pPortName.Contains("\*") Then PrtLst.Items.Add(structports(i).pPortName)
                ' The returned entries are contiguous, so the pointer advances by the marshalled
                ' size of PortInfo.
                pind = New IntPtr(pind.ToInt64() + Runtime.InteropServices.Marshal.SizeOf(GetType(PortInfo)))
            Next
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(LPport)
        End Try

    End Sub

    Private Sub Print_Click(sender As Object, e As EventArgs) Handles Print.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub RowAdd_Click(sender As Object, e As EventArgs) Handles RowAdd.Click
        SupExtDataGrid.RowAdd(PrcGrd)

    End Sub

    Private Sub RowDel_Click(sender As Object, e As EventArgs) Handles RowDel.Click
        SupExtDataGrid.RowDelete(PrcGrd)
    End Sub

    Private Sub RowDown_Click(sender As Object, e As EventArgs) Handles RowDown.Click
        SupExtDataGrid.MoveRowsDown(PrcGrd)

    End Sub

    Private Sub RowIns_Click(sender As Object, e As EventArgs) Handles RowIns.Click
        SupExtDataGrid.RowInsert(PrcGrd)
    End Sub

    Private Sub RowUp_Click(sender As Object, e As EventArgs) Handles RowUp.Click
        SupExtDataGrid.MoveRowsUp(PrcGrd)
    End Sub

    Private Sub SavLst_Click(sender As Object, e As EventArgs) Handles SavLst.Click

        Dim dlg As New SaveFileDialog
        Dim outfnm As String
        Dim i As Short
        Dim d0 As String
        Dim d1 As String
        Dim d2 As String
        Dim d3 As String

        dlg.Filter = "ToolPac Plot File Data (*.pfd)|*.pfd"
        dlg.Title = "Designate Output File"
        If dlg.ShowDialog = DialogResult.OK Then
            outfnm = dlg.FileName
            FileOpen(1, outfnm, OpenMode.Output)

            PrintLine(1, "ToolPac Plot File Data 1.0")
            ' The count line tells OpnLst how many data lines follow.
            PrintLine(1, PrcGrd.RowCount.ToString)

            For i = 0 To PrcGrd.RowCount - 1

                d0 = PrcGrd.Item(0, i).Value
                d1 = PrcGrd.Item(1, i).Value
                d2 = PrcGrd.Item(2, i).Value
                d3 = PrcGrd.Item(3, i).Value
                ' An empty cell concatenates as an empty field, so each line keeps four fields.
                PrintLine(1, d0 & "|" & d1 & "|" & d2 & "|" & d3)

            Next i

            FileClose(1)
        End If
    End Sub

    Private Sub SrtAsc_Click(sender As Object, e As EventArgs) Handles SrtAsc.Click
        ' Sorts the grid on column 0, the file path.
        SupExtDataGrid.Sort(PrcGrd, 0, "A")

    End Sub
#End Region

#Region "Structures"
    ''' <summary>
    ''' The field order must match the level 2 entries that EnumPorts fills, because PtrToStructure
    ''' reads them in sequence.
    ''' </summary>
    Public Structure PortInfo
        Public pPortName As String
        Public pMonitorName As String
        Public pDescription As String
        Public fPortType As Integer
        Public Reserved As Integer
    End Structure
#End Region

    ''' <summary>
    ''' The ANSI entry point returns zero on failure, which MainForm_Load checks.
    ''' </summary>
    Public Declare Function EnumPorts Lib "winspool.drv" Alias "EnumPortsA" (ByVal pName As String, ByVal Level As Integer, ByVal lpbPorts As System.IntPtr, ByVal cbBuf As Integer, ByRef pcbNeeded As Integer, ByRef pcReturned As Integer) As Integer

End Class
