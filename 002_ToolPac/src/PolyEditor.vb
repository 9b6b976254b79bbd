' A dialog for editing a polyline's vertices in a grid and writing them back to the drawing,
' either as a new entity or as an update to one picked from the drawing. Picking an existing
' polyline fills the grid with its vertex, width and bulge data, then chooses a 2D or 3D layout
' depending on whether the points are flat. The New buttons clear the grid and choose the layout
' directly. ObjHnd carries the chosen entity from loading to saving, and SetColVis decides whether
' saving takes Z from the single elevation field or from each row.
Option Explicit On
Option Infer Off

Imports A_TD = ToolPac.AcdApp
Imports E_GM = ToolPac.GenMath
Imports G_TD = ToolPac.GenOther
Imports S_TD = ToolPac.AppSupport
Imports X_GF = ToolPac.SupGenFormat
Imports X_GS = ToolPac.SupGenSystem
Imports X_TD = ToolPac.SupExtEditor
Imports X_XD = ToolPac.SupExtDataGrid
Imports Z_TD = ToolPac.GenTypeDef

Public Class PolyEditor

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' -1 tells PlnSav_Click to add a new entity; after a successful add it holds the new handle,
    ''' so later saves update that entity instead of adding another.
    ''' </summary>
    Dim ObjHnd As Long = -1                             'Currently Selected Polyline Handle
    ''' <summary>
    ''' True until the form's Load event runs, so RowsAdded skips default filling for any rows added
    ''' before then, such as during InitializeComponent.
    ''' </summary>
    Dim IsLoad As Boolean = True                        'Loading Flag
    ''' <summary>
    ''' Reused across loads and saves; PlnSav_Click resizes it to the grid's vertex count and
    ''' overwrites its fields before adding or updating.
    ''' </summary>
    Dim PlnObj As Z_TD.DsPolylineX = Nothing            'Polyline Data
    Dim ObjKey As String = "PlnEdtDia"                  'Dialog Box Key

    '=======================================================================================
    'FORM LOAD
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load
        ' Lets the form see Escape before the focused control does, so MainForm_KeyDown can close
        ' the dialog from any control.
        KeyPreview = True
        IsLoad = False
    End Sub

    'FORM SHOWN
    Private Sub MainForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Shown
        ' Opens in 2D new-polyline mode once the form is visible.
        New2DP_Click(Nothing, Nothing)
    End Sub

    'KEYBOARD
    Private Sub MainForm_KeyDown(ByVal sender As Object,
                                 ByVal e As System.Windows.Forms.KeyEventArgs) _
                                 Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    'NEW BUTTON - 2D
    Private Sub New2DP_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles New2DP.Click
        ' Resetting the handle makes the next save add a new entity; elevation defaults to 0.00
        ' because 2D mode applies one elevation to every vertex.
        ObjHnd = -1
        PrcGrd.Rows.Clear()
        ElvFld.Text = "0.00"
        SetColVis(2)
    End Sub

    'NEW BUTTON - 3D
    Private Sub New3DP_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles New3DP.Click
        ObjHnd = -1
        PrcGrd.Rows.Clear()
        ' In 3D mode the elevation field is disabled and ignored; each row's Z column is read
        ' instead.
        ElvFld.Text = ""
        SetColVis(3)
    End Sub

    'ENSURE CONTROL AUTO-CR
    Private Sub PlnGrd_KeyDown(ByVal sender As Object,
                               ByVal e As System.Windows.Forms.KeyEventArgs) _
                               Handles PrcGrd.KeyDown
        ' Ctrl+Enter jumps to the first column of the next row, and does nothing on the last row.
        If e.Control AndAlso e.KeyCode = Keys.Enter Then
            If PrcGrd.CurrentCell IsNot Nothing AndAlso PrcGrd.CurrentCell.RowIndex + 1 < PrcGrd.RowCount Then
                PrcGrd.CurrentCell = PrcGrd(0, PrcGrd.CurrentCell.RowIndex + 1)
            End If
        End If
    End Sub

    'ROW ADDED - DEFAULT VALUES
    Private Sub PlnGrd_RowsAdded(ByVal sender As System.Object,
                                 ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) _
                                 Handles PrcGrd.RowsAdded
        If IsLoad Then Exit Sub
        ' Gives each row added after loading zero widths and a zero bulge, which is a straight
        ' segment, unless edited.
        PrcGrd("BegWid", e.RowIndex).Value = 0.0 'Default Widths
        PrcGrd("EndWid", e.RowIndex).Value = 0.0 '
        PrcGrd("BulFac", e.RowIndex).Value = 0.0 'Default Bulge Factor
    End Sub

    '=======================================================================================
    'OPEN EXISTING
    Private Sub PlnLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles PlnLod.Click
        ' The dialog is disabled and hidden so the drawing window can take the selection prompt;
        ' it is re-enabled and shown at the end whether or not an entity was picked.
        Enabled = False                                 'Activate Host
        Hide()                                          'Hide Dialog
        ' Only POLYLINE and LWPOLYLINE entities are accepted.
        If A_TD.PmtGetObject("Select Polyline: ", ObjHnd, Nothing,
                             "POLYLINE,LWPOLYLINE", "") Then
            X_GS.DoEvents()                                     'Switch to Map
            If G_TD.PolyGetX(ObjHnd, PlnObj) Then                     'M1 Get Object Data
                PrcGrd.Rows.Clear()                         'Clear Table
                PrcGrd.SuspendLayout()                      'Suspend Drawing
                ' Each vertex becomes one row with X, Y and Z in the first three columns.
                For Each VtxNew As Z_TD.PointXYZ In PlnObj.VtxPts    'M1 Populate
                    PrcGrd.Rows.Add(New Object() {VtxNew.X, VtxNew.Y, VtxNew.Z})
                Next
                For Row As Integer = 0 To PlnObj.VtxPts.Length - 1
                    ' Set after the add loop because each Rows.Add fires RowsAdded, which would
                    ' zero these cells. Each width column holds its own end, as in the save.
                    PrcGrd("BegWid", Row).Value = PlnObj.WidBeg(Row)
                    PrcGrd("EndWid", Row).Value = PlnObj.WidEnd(Row)
                    PrcGrd("BulFac", Row).Value = PlnObj.HorBul(Row)
                Next
                PrcGrd.ResumeLayout()                       'Resume Drawing
                ' A flat polyline shows the 2D layout, with the first vertex's Z as the shared
                ' elevation. A non-flat one shows Z per row and hides widths and bulges.
                If E_GM.PntIsFlatX(PlnObj.VtxPts) Then             'Planar
                    SetColVis(2)                        '-Mask Z Column
                    ElvFld.Text = X_GF.FormatSig(PlnObj.VtxPts(0).Z, 16)  '-Set Elevation
                Else                                    'Spatial
                    SetColVis(3)                        '-Z Visible
                    ElvFld.Text = ""                    '-Reset Elevation
                End If
            End If
        End If
        Enabled = True                                  'Deactivate Host
        ' Nudging the width forces the grid to repaint after it was filled while the dialog was
        ' hidden.
        PrcGrd.Width += 1                               'Force Refresh Drawing
        PrcGrd.Width -= 1                               '
        Show()                                          'Show Dialog
    End Sub

    'EXPORT
    Private Sub PlnSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles PlnSav.Click
        ' The last grid row is left out of the save, so more than two rows means at least two
        ' vertices. For example, with 4 rows the polyline is resized to 3 and rows 0 to 2 are
        ' copied.
        If PrcGrd.RowCount > 2 Then
            Dim Elv As Double = 0
            ' Elevation is parsed only in 2D mode; in 3D mode Elv stays 0 and is not used.
            If ElvFld.Enabled AndAlso Not Double.TryParse(ElvFld.Text, Elv) Then
                MsgBox("Invalid Elevation", MsgBoxStyle.Exclamation, Text)
                Exit Sub
            End If
            ' Resizing before the loop ensures the vertex, width and bulge arrays have one slot
            ' per copied row.
            GenPolyline.PolylineResizeX(PlnObj, PrcGrd.RowCount - 1, False)
            For Row As Integer = 0 To PrcGrd.RowCount - 2
                PlnObj.VtxPts(Row).X = PrcGrd("VtxHor", Row).Value
                PlnObj.VtxPts(Row).Y = PrcGrd("VtxVer", Row).Value
                If ElvFld.Enabled Then
                    PlnObj.VtxPts(Row).Z = Elv
                Else
                    PlnObj.VtxPts(Row).Z = PrcGrd("VtxElv", Row).Value
                End If
                ' Each width column maps to its own field, the same way as in the load.
                PlnObj.WidEnd(Row) = PrcGrd("EndWid", Row).Value
                PlnObj.WidBeg(Row) = PrcGrd("BegWid", Row).Value
                PlnObj.HorBul(Row) = PrcGrd("BulFac", Row).Value
            Next
            ' A new polyline takes the active layer and colour; the returned handle is kept so
            ' saving again updates it.
            If ObjHnd = -1 Then
                PlnObj.Layer = X_TD.ActiveLayer
                PlnObj.Color = X_TD.ActiveColor
                ObjHnd = G_TD.PolyAddX("Current", PlnObj)
            Else
                G_TD.PolyUpdateX(ObjHnd, PlnObj)
            End If
        Else
            MsgBox("Insufficient Number of Points", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    'PICK POINT
    Private Sub PntPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles PntPik.Click
        Dim PntLst, PntPkd As Z_TD.PointXYZ
        ' The picked point's X and Y replace the current row's coordinates; its Z and the other
        ' columns are left unchanged.
        If A_TD.PmtGetPoint("Point Location: ", PntLst, PntPkd, False, False) Then
            PrcGrd("VtxHor", PrcGrd.CurrentCell.RowIndex).Value = PntPkd.X
            PrcGrd("VtxVer", PrcGrd.CurrentCell.RowIndex).Value = PntPkd.Y
        End If
    End Sub

    'ADD ROW
    Private Sub RowAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles RowAdd.Click
        X_XD.RowAdd(PrcGrd)
    End Sub

    'DELETE ROW
    Private Sub RowDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles RowDel.Click
        X_XD.RowDelete(PrcGrd)
    End Sub

    'INSERT ROW
    Private Sub RowIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles RowIns.Click
        X_XD.RowInsert(PrcGrd)
    End Sub

    'SET COLUNM VISIBILITY
    Private Sub SetColVis(ByVal PlnDim As Integer)
        ' PlnDim 2 enables the elevation field and shows widths and bulge. Any other value shows
        ' per-vertex Z and hides widths and bulge, though saving still copies those hidden
        ' columns.
        If PlnDim = 2 Then
            ElvLab.Enabled = True
            ElvFld.Enabled = True
            PrcGrd.Columns("VtxElv").Visible = False
            PrcGrd.Columns("BegWid").Visible = True
            PrcGrd.Columns("EndWid").Visible = True
            PrcGrd.Columns("BulFac").Visible = True
        Else
            ElvLab.Enabled = False
            ElvFld.Enabled = False
            PrcGrd.Columns("VtxElv").Visible = True
            PrcGrd.Columns("BegWid").Visible = False
            PrcGrd.Columns("EndWid").Visible = False
            PrcGrd.Columns("BulFac").Visible = False
        End If
    End Sub

    'SHOW HELP
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ShoHlp.Click
        ' Passes this dialog's key to the help call.
        X_TD.ShowHelp(X_TD.ActEdt, ObjKey)
    End Sub

    'TOOLBAR - EXCEL
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TbrExl.Click
        ' Each toolbar button hands the whole grid to a shared data-grid helper; only the target
        ' differs.
        X_XD.SendToExcel(PrcGrd, False)
    End Sub

    'TOOLBAR - PRINT
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TbrPrt.Click
        X_XD.SendToBrowser(PrcGrd)
    End Sub

    'TOOLBAR - SAV
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TbrSav.Click
        X_XD.SendToFile(PrcGrd)
    End Sub

    'TOOLBAR - TABLE
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TbrTbl.Click
        X_XD.SendToTable(PrcGrd)
    End Sub

    'TOOLBAR - WORD
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TbrWrd.Click
        X_XD.SendToWord(PrcGrd, False)
    End Sub

    'FLASH MARKER ON VERTEX
    Private Sub VtxSho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles VtxSho.Click
        ' Flashes a marker at the current row's X and Y; Z keeps the default of a new PointXYZ.
        Dim PntOrg As New Z_TD.PointXYZ
        PntOrg.X = PrcGrd("VtxHor", PrcGrd.CurrentCell.RowIndex).Value
        PntOrg.Y = PrcGrd("VtxVer", PrcGrd.CurrentCell.RowIndex).Value
        X_TD.GrMarker(S_TD.O2N(PntOrg), 1)
    End Sub

End Class
