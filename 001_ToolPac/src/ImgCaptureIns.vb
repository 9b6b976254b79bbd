' Tiles a rectangular drawing area into view-sized windows, zooms to each one, saves a screenshot
' of it to a numbered image file, then inserts every saved image back into the drawing at the
' place it came from. The user sets the target rectangle by typing, picking corners, taking the
' drawing extents or limits, or using an object's bounding box. Every route ends in ResWinCalc,
' which works out the row and column count and a centred result window. Accept_Click then captures
' the tiles through ScreenToFile and inserts them. Format, layer and pause settings are saved to
' the registry when the form closes and read back when it loads.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Application = Bricscad.ApplicationServices.Application
Imports Exception = System.Exception

Public Class ImgCaptureIns
    ''' <summary>
    ''' One captured tile: the image file path, the tile's lower-left drawing point, and its size in
    ''' drawing units.
    ''' </summary>
    Private Structure ImgRec
        Public FilNam As String
        Public InsPnt As GenTypeDef.PointXYZ
        Public InsWid As Double
        Public InsHgt As Double
    End Structure

    ''' <summary>
    ''' Win32 call that shifts a window-client point by that window's screen origin, in place.
    ''' </summary>
    Private Declare Function ClientToScreen Lib "user32.dll" (hWnd As IntPtr, ByRef pt As Drawing.Point) As Boolean
    ''' <summary>
    ''' Starts True so that ResWinCalc does nothing while the form loads, and is set True while the
    ''' target boxes are being filled so they are treated as one update.
    ''' </summary>
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' Registry subkey and help topic for this tool.
    ''' </summary>
    Dim ObjKey As String = "ImgCapIns"
    ''' <summary>
    ''' Read once when the form is created; items 0 and 2 are used as opposite corners of the
    ''' current view, which sets the tile size.
    ''' </summary>
    Dim CurWin As List(Of GenTypeDef.PointXYZ) = AcdApp.CurrWindowX()
    ''' <summary>
    ''' The form is hidden before any capture because CopyFromScreen copies whatever is visible in
    ''' the rectangle, including an open form.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Me.Hide()

        Dim cmb As String
        Dim ima As New List(Of ImgRec)
        Dim ird As New ImgRec

        ' Strips the last four characters, meant for the extension, from the active drawing's
        ' path; "plan.dwg" gives tiles such as "plan-0001-0002.png" for row 1, column 2.
        cmb = SupExtEditor.FullName(SupExtEditor.ActEdt).Substring(0, SupExtEditor.FullName(SupExtEditor.ActEdt).Length - 4)
        Dim PntOne As GenTypeDef.PointXYZ
        Dim PntTwo As GenTypeDef.PointXYZ
        ' Rows go upward from the result window's lower-left Y in steps of the view height. Within
        ' each row, X restarts at the lower-left X and steps right by the view width.
        For rw = 1 To CInt(ResRow.Text)
            If rw = 1 Then PntOne.Y = CDbl(ResLLY.Text) Else PntOne.Y = PntOne.Y + CDbl(VueHgt.Text)
            For ci = 1 To CInt(ResCol.Text)
                Dim fln As String = cmb & "-" & Format(rw, "0000") & "-" & Format(ci, "0000") & "." & ImgFmt.Text.ToLower
                If ci = 1 Then PntOne.X = CDbl(ResLLX.Text) Else PntOne.X = PntOne.X + CDbl(VueWid.Text)
                PntTwo.X = PntOne.X + CDbl(VueWid.Text)
                PntTwo.Y = PntOne.Y + CDbl(VueHgt.Text)
                SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, New Point3d(PntOne.X, PntOne.Y, 0), New Point3d(PntTwo.X, PntTwo.Y, 0), 0)
                ' With the pause option on, the user can check each zoomed view before it is
                ' captured.
                If FrmPau.Checked Then
                    Dim Tst As String = ""
                    AcdApp.PmtGetString("DS> Press Any Key To Continue", Nothing, Tst)
                End If
                ScreenToFile(PntOne, PntTwo, fln)
                ' Lets pending window messages run so the display settles before the next zoom.
                SupGenSystem.DoEvents()
                ird.FilNam = fln
                ird.InsPnt = PntOne
                ird.InsHgt = CDbl(VueHgt.Text)
                ird.InsWid = CDbl(VueWid.Text)
                ' ImgRec is a structure, so Add stores a copy and reusing ird for the next tile
                ' does not change earlier entries.
                ima.Add(ird)
            Next
        Next
        ' Zooms out to the whole result window before inserting, so the inserted images are shown
        ' together.
        PntOne.X = CDbl(ResLLX.Text)
        PntOne.Y = CDbl(ResLLY.Text)
        PntTwo.X = CDbl(ResURX.Text)
        PntTwo.Y = CDbl(ResURY.Text)
        SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, New Point3d(PntOne.X, PntOne.Y, 0), New Point3d(PntTwo.X, PntTwo.Y, 0), 0)
        SupGenSystem.DoEvents()
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Inserting Collected Images ... ", False)
        For Each ird In ima
            ' Tiles whose file was not written are skipped. Each remaining image is placed at its
            ' tile's lower-left point, at tile size, on the chosen layer.
            If File.Exists(ird.FilNam) Then
                Dim udxi As New GenTypeDef.DsImageX
                udxi.ImgFil = ird.FilNam
                udxi.Height = ird.InsHgt
                udxi.Width = ird.InsWid
                udxi.InsPnt = ird.InsPnt
                udxi.Layer = UseLay.Text
                ZalvaVio.GenOther.ImageAddX("", udxi)
            End If
        Next
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Inserting Collected Images ... Done.", True)
        Me.Close
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close
    End Sub

    ''' <summary>
    ''' Saves format, layer and pause choice whether the form is closed by Accept, Cancel or the
    ''' window itself.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImgFmt", ImgFmt.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "UseLay", UseLay.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FrmPau", FrmPau.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = My.Application.Info.ProductName & " Capture & Insert"

        ImgFmt.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ImgFmt", "PNG")
        UseLay.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "UseLay", SupExtEditor.ActiveLayer)
        FrmPau.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FrmPau", False)

        ' The default tile size is the size of the current view in drawing units.
        VueHgt.Text = Format(CurWin(2).Y - CurWin(0).Y, "")
        VueWid.Text = Format(CurWin(2).X - CurWin(0).X, "")
        UseLay.Items.AddRange(GenOther.LayerListX(False).ToArray)
        ' The guard is cleared before the extents are loaded, so the first calculation runs and
        ' sets Accept's state.
        IsInit = False
        TarExt_Click(Nothing, Nothing)
    End Sub

    Private Sub ResWinCalc()
        If Not IsInit Then
            ' When the lower-left X box holds exactly this text, or a target box holds no number,
            ' Accept is disabled and the result fields are left unchanged.
            If TarLLX.Text <> "1E+20" AndAlso IsNumeric(TarLLX.Text) AndAlso IsNumeric(TarLLY.Text) AndAlso
               IsNumeric(TarURX.Text) AndAlso IsNumeric(TarURY.Text) Then
                Dim DwgHgt As Double = CDbl(TarURY.Text) - CDbl(TarLLY.Text)
                Dim DwgWid As Double = CDbl(TarURX.Text) - CDbl(TarLLX.Text)
                ' Worked case: a target 25 high with a view height of 10 gives Fix(2.5)+1 = 3
                ' rows. An exact multiple still adds one, so a height of 20 also gives 3 rows.
                ResRow.Text = Fix(DwgHgt / CDbl(VueHgt.Text)) + 1
                ResCol.Text = Fix(DwgWid / CDbl(VueWid.Text)) + 1
                Dim CovHgt As Double = CInt(ResRow.Text) * CDbl(VueHgt.Text)
                Dim CovWid As Double = CInt(ResCol.Text) * CDbl(VueWid.Text)
                ' The extra covered size is split evenly on both sides. With 3 rows of 10 over a
                ' height of 25, the window grows by 2.5 below and 2.5 above the target.
                ResLLX.Text = CDbl(TarLLX.Text) - (CovWid - DwgWid) * 0.5
                ResLLY.Text = CDbl(TarLLY.Text) - (CovHgt - DwgHgt) * 0.5
                ResURX.Text = CDbl(TarURX.Text) + (CovWid - DwgWid) * 0.5
                ResURY.Text = CDbl(TarURY.Text) + (CovHgt - DwgHgt) * 0.5
                Accept.Enabled = True
            Else
                Accept.Enabled = False
            End If
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TarPik_Click(sender As Object, e As EventArgs) Handles TarPik.Click
        Dim PntOne As GenTypeDef.PointXYZ
        Dim PntTwo As GenTypeDef.PointXYZ
        Dim PntBas As GenTypeDef.PointXYZ
        ' The two corners may be picked in any order; Min and Max turn them into lower-left and
        ' upper-right.
        If AcdApp.PmtGetPoint("First Corner: ", PntBas, PntOne, False, False) Then
            If AcdApp.PmtGetCorner("Other Corner: ", PntOne, PntTwo) Then
                IsInit = True
                TarLLX.Text = CStr(Math.Min(PntOne.X, PntTwo.X))
                TarLLY.Text = CStr(Math.Min(PntOne.Y, PntTwo.Y))
                TarURX.Text = CStr(Math.Max(PntOne.X, PntTwo.X))
                TarURY.Text = CStr(Math.Max(PntOne.Y, PntTwo.Y))
                IsInit = False
                ResWinCalc()
            End If
        End If
    End Sub

    Private Sub TarExt_Click(sender As Object, e As EventArgs) Handles TarExt.Click
        IsInit = True
        ' Uses the drawing's extent system variables, keeping only their X and Y parts.
        Dim MinExt As Object = Application.GetSystemVariable("EXTMIN")
        Dim MaxExt As Object = Application.GetSystemVariable("EXTMAX")
        TarLLX.Text = MinExt(0).ToString
        TarLLY.Text = MinExt(1).ToString
        TarURX.Text = MaxExt(0).ToString
        TarURY.Text = MaxExt(1).ToString
        IsInit = False
        ResWinCalc()
    End Sub

    Private Sub TarLim_Click(sender As Object, e As EventArgs) Handles TarLim.Click
        IsInit = True
        ' Same as TarExt_Click, but with the drawing limits.
        Dim MinLim As Object = Application.GetSystemVariable("LIMMIN")
        Dim MaxLim As Object = Application.GetSystemVariable("LIMMAX")
        TarLLX.Text = MinLim(0).ToString
        TarLLY.Text = MinLim(1).ToString
        TarURX.Text = MaxLim(0).ToString
        TarURY.Text = MaxLim(1).ToString
        IsInit = False
        ResWinCalc()
    End Sub

    Private Sub TarObj_Click(sender As Object, e As EventArgs) Handles TarObj.Click
        ' The form is disabled and hidden during selection so the user can pick in the drawing.
        Me.Enabled = False
        Me.Hide()
        Dim objId As Long = 0
        Dim prtPnt As GenTypeDef.PointXYZ, minPnt As GenTypeDef.PointXYZ, maxPnt As GenTypeDef.PointXYZ
        If AcdApp.PmtGetObject("DS> Select Object: ", objId, prtPnt, "*", "") Then
            IsInit = True
            GenOther.ObjBoundingBoxX(objId, minPnt, maxPnt)
            TarLLX.Text = minPnt.X.ToString
            TarLLY.Text = minPnt.Y.ToString
            TarURX.Text = maxPnt.X.ToString
            TarURY.Text = maxPnt.Y.ToString
            IsInit = False
            ResWinCalc()
        End If
        ' The form comes back whether or not an object was selected; when none was, the target
        ' boxes keep their values.
        Me.Enabled = True
        Me.Show()
    End Sub

    ''' <summary>
    ''' Typing in any target box recalculates the grid when focus leaves that box.
    ''' </summary>
    Private Sub TarWinValidating(sender As Object, e As CancelEventArgs) Handles TarLLX.Validating, TarLLY.Validating, TarURX.Validating, TarURY.Validating
        ResWinCalc()
    End Sub

    ''' <summary>
    ''' Maps both drawing corners to screen pixels and copies that screen rectangle into a bitmap.
    ''' The file format comes from the file name's extension. The result is True once the save
    ''' returns.
    ''' </summary>
    Public Function ScreenToFile(PntOne As GenTypeDef.PointXYZ, PntTwo As GenTypeDef.PointXYZ, FilNam As String) As Boolean
        Dim Res As Boolean = False
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ScnOne As Drawing.Point
        Dim Vport = CInt(Application.GetSystemVariable("CVPORT"))
        Dim TopLft As Drawing.Point
        Dim ScnSiz As Size
        Dim ScnTwo As Drawing.Point
        ScnOne = ScreenFromDrawingPoint(SupExtEditor.ActEdt, Doc.Window.Handle, GenTypeDef.XYZ2P3D(PntOne), Vport, True)
        ScnTwo = ScreenFromDrawingPoint(SupExtEditor.ActEdt, Doc.Window.Handle, GenTypeDef.XYZ2P3D(PntTwo), Vport, True)
        ' Screen Y grows downward, so the top-left pixel is taken from the minimum of each axis
        ' rather than from either corner.
        TopLft = New Drawing.Point(Math.Min(ScnOne.X, ScnTwo.X), Math.Min(ScnOne.Y, ScnTwo.Y))
        ScnSiz = New Size(Math.Abs(ScnOne.X - ScnTwo.X), Math.Abs(ScnOne.Y - ScnTwo.Y))
        Using BmpBmp As New Bitmap(ScnSiz.Width, ScnSiz.Height)
            Using BmpGrf As Graphics = Graphics.FromImage(BmpBmp)
                BmpGrf.CopyFromScreen(TopLft.X, TopLft.Y, 0, 0, ScnSiz, CopyPixelOperation.SourceCopy)
                BmpBmp.Save(FilNam, SupExtImage.FormatByExt(Path.GetExtension(FilNam)))
                Res = True
            End Using
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Converts a drawing point to a screen pixel for the given viewport number.
    ''' </summary>
    Private Function ScreenFromDrawingPoint(ed As Editor, hWnd As IntPtr, pt As Point3d, vpNum As Short, useUcs As Boolean) As Drawing.Point
        ' When useUcs is set, the point is first transformed by the current UCS matrix before it
        ' is projected.
        Dim screenPt = ed.PointToScreen(CType(IIf(useUcs, pt.TransformBy(ed.CurrentUserCoordinateSystem), pt), Point3d), vpNum)
        ' The point returned by PointToScreen is then offset by the document window's screen
        ' origin.
        ClientToScreen(hWnd, screenPt)
        Return screenPt
    End Function
End Class
