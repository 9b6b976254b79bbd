Imports System.Windows.Forms
Imports ToolPac

''' Exports to Excel and Word: the plug-in's CreateObject makes the stand-ins (stubs/Office), which save what they are
''' given as text in the temp folder (Book1.txt, Document1.txt).
Public Class OfficeTests

    Private Shared ReadOnly Workbook As String = IO.Path.Combine(IO.Path.GetTempPath(), "Book1.txt")
    Private Shared ReadOnly Document As String = IO.Path.Combine(IO.Path.GetTempPath(), "Document1.txt")
    ' A 3-row table: its title, its column headers and one row of data.
    Private Shared ReadOnly Parts As String() = {"Table|50||Layer=0|Position=0,0,0|NumRows=3|NumColumns=2|RowHeights=1;1;1|ColumnWidths=5;5|CellTexts=Parts;;Name;Qty;bolt;4"}

    <Fact>
    Public Sub TblExpXlsWritesTheHeadersAndCellsIntoANewWorkbook()
        IO.File.Delete(Workbook)
        Using s As New HostSession(Parts, "50")
            TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.Excel)
        End Using
        Assert.Equal({"Name" & vbTab & "Qty", "bolt" & vbTab & "4"}, IO.File.ReadAllLines(Workbook))
    End Sub

    <Fact>
    Public Sub TblExpWrdWritesTheTableIntoANewDocument()
        IO.File.Delete(Document)
        Using s As New HostSession(Parts, "50")
            TblCmdUtils.ExportTo(TblCmdUtils.TblPrcFmt.Word)
        End Using
        Assert.Equal({"Name" & vbTab & "Qty", "bolt" & vbTab & "4"}, IO.File.ReadAllLines(Document))
    End Sub

    <Fact>
    Public Sub DimStyRepExcelButtonPastesTheReportsCellsIntoANewWorkbook()
        IO.File.Delete(Workbook)
        Using s As New HostSession({"DimStyleTableRecord|60|9|Name=Arch|Dimasz=0.25"})
            Try
                ReportTests.Report(Of DimReport)(Sub() Bricscad.ApplicationServices.Application.ShowModalDialog(New DimReport()),
                    Sub(f) Ctl(Of ToolStripButton)(Ctl(Of CtlDataReport)(f, "DatRep"), "TbrExl").PerformClick())
            Catch ex As Exception When TypeOf ex.InnerException Is ArgumentException
                ' Once the paste is done, Marshal.ReleaseComObject refuses the stand-in, which is no COM object.
            End Try
        End Using
        Assert.Contains("DIMASZ" & vbTab & "0.25" & vbTab & "0.18", IO.File.ReadAllLines(Workbook).Select(Function(l) l.Replace(" ", "")))
    End Sub

End Class
