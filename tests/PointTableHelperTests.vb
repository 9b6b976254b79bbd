Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Jobs that run through the point and table helpers (SupExtPoint3d, TblSortRows).
Public Class PointTableHelperTests

    ' the node at 5,-5 adds up to 0 but is not the origin
    <Fact>
    Public Sub DrwLabDsoDimensionsANodeWhoseCoordinatesAddUpToZero()
        Using s As New HostSession({"Line|20||Layer=0|StartPoint=0,0,0|EndPoint=10,0,0", "DBPoint|22||Layer=0|Position=5,-5,0"}, "20", "22")
            DrawCmdUtils.LabelDisOff()
            Dim dm = ModelSpace(s.Database).OfType(Of AlignedDimension)().Single()
            Assert.Equal(New Point3d(5, -5, 0), dm.XLine1Point)
        End Using
    End Sub

    ' the style suppresses the title, so the header is row 0
    <Fact>
    Public Sub TblSrtRowSortsEveryDataRowBelowAHeaderWithoutTitle()
        Using s As New HostSession({"TableStyle|60||Name=NoTitle|IsTitleSuppressed=True",
                                    "Table|50||Layer=0|Position=0,0,0|TableStyle=60|NumRows=4|NumColumns=2|RowHeights=1;1;1;1|ColumnWidths=5;5|CellTexts=Name;Qty;b;2;c;3;a;1"}, "50"),
              f As New TblSortRows()
            f.Show()
            Ctl(Of Button)(f, "TblSel").PerformClick()
            Ctl(Of ComboBox)(f, "Sp1Val").SelectedIndex = 0
            Ctl(Of RadioButton)(f, "Sp1Asc").Checked = True
            Ctl(Of Button)(f, "Accept").PerformClick()
            Dim t = Obj(Of Table)(s.Database, &H50)
            Assert.Equal({"Name", "a", "b", "c"}, {t.TextString(0, 0), t.TextString(1, 0), t.TextString(2, 0), t.TextString(3, 0)})
        End Using
    End Sub
End Class
