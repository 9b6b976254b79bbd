' Captures a rectangular area of the drawing as a grid of view-sized tiles, saves each tile to an
' image file named after the active drawing, then inserts the saved images back at their tile
' positions. The target corners come from the drawing extents, the limits, a picked window, an
' object's bounding box or typed values. Each source raises IsInit while it writes the four boxes,
' then calls ResWinCalc once. ResWinCalc derives the grid and enables Accept. Image format, layer
' and pause choice persist in the registry under ObjKey.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.Windows
Imports IntelliCAD.EditorInput

Imports Teigha.DatabaseServices

Public Class ImgCaptureIns

    ''' <summary>
    ''' One captured tile: the image file and the lower-left point and size used to place it back in
    ''' the drawing.
    ''' </summary>
    Private Structure ImgRec
        Public FilNam As String
        Public InsPnt As PointXYZ
        Public InsWid As Double
        Public InsHgt As Double
    End Structure

    ''' <summary>
    ''' While True, ResWinCalc does nothing, so a partly filled set of target corners is never used.
    ''' </summary>
    Private IsInit As Boolean = True
    Private ObjKey As String = "ImgCapIns"
    ''' <summary>
    ''' Read when the form is built, and only entries 0 and 2 are used, as opposite corners giving
    ''' the tile size.
    ''' </summary>
    Private CurWin As List(Of PointXYZ) = AcdApp.CurrWindowX

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim Ilist As List(Of ImgRec) = New List(Of ImgRec)
        Dim Ilayt As ImgRec

        Dim FilOkn As String
        Dim FilNam As String
        Dim PntOne As PointXYZ
        Dim PntTwo As PointXYZ

        Dim CntRow As Integer
        Dim CntCol As Integer

        Dim ImgDsc As DsImageX

        Hide()

        ' Drops the last four characters, a dot and a three-letter extension, so row 1, column 2
        ' in PNG becomes base-0001-0002.png.
        FilOkn = SupExtEditor.FullName(SupExtEditor.ActEdt()).Substring(0,
                                       SupExtEditor.FullName(SupExtEditor.ActEdt()).Length - 4)

        For CntRow = 1 To ResRow.Text
            ' Rows run bottom-up: Y starts at ResLLY and rises by one tile height per row.
            If CntRow = 1 Then PntOne.Y = ResLLY.Text Else PntOne.Y += VueHgt.Text

            For CntCol = 1 To ResCol.Text
                FilNam = FilOkn & "-" & Format(CntRow, "0000") & "-" & Format(CntCol, "0000") & "." & ImgFmt.Text.ToLower

                ' X restarts at ResLLX on each row's first column and then steps one tile width
                ' per column.
                If CntCol = 1 Then PntOne.X = ResLLX.Text Else PntOne.X += VueWid.Text
                PntTwo.X = PntOne.X + VueWid.Text
                PntTwo.Y = PntOne.Y + VueHgt.Text

                SupExtEditor.ZoomWindow(SupExtEditor.ActEdt(), New Teigha.Geometry.Point3d(PntOne.X, PntOne.Y, 0),
                                        New Teigha.Geometry.Point3d(PntTwo.X, PntTwo.Y, 0), 0)

                ' Optional pause on the command line so the user can check the zoomed tile before
                ' it is captured.
                If FrmPau.Checked() Then
                    Dim BacStr As String = ""
                    AcdApp.PmtGetString("DS> Press Any Key To Continue", Nothing, BacStr)
                End If

                ' The returned flag is not checked; the insertion loop instead skips any file that
                ' does not exist.
                ScreenToFile(PntOne, PntTwo, FilNam)
                SupGenSystem.DoEvents()

                ' ImgRec is a structure, so Add stores a copy and reusing Ilayt on the next tile
                ' leaves stored entries unchanged.
                Ilayt.FilNam = FilNam
                Ilayt.InsPnt = PntOne
                Ilayt.InsHgt = VueHgt.Text
                Ilayt.InsWid = VueWid.Text

                Ilist.Add(Ilayt)
            Next
        Next

        ' Zooms back out to the whole expanded window before the images are inserted.
        PntOne.X = ResLLX.Text
        PntOne.Y = ResLLY.Text
        PntTwo.X = ResURX.Text
        PntTwo.Y = ResURY.Text

        SupExtEditor.ZoomWindow(SupExtEditor.ActEdt(), New Teigha.Geometry.Point3d(PntOne.X, PntOne.Y, 0),
                                New Teigha.Geometry.Point3d(PntTwo.X, PntTwo.Y, 0), 0)

        SupGenSystem.DoEvents()

        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Inserting Collected Images ... ", False)

        ' Each image goes at its tile's lower-left corner with the tile's size, so together they
        ' cover ResLL to ResUR.
        For Each Ilayt In Ilist
            If IO.File.Exists(Ilayt.FilNam) Then
                ImgDsc = New DsImageX
                ImgDsc.ImgFil = Ilayt.FilNam
                ImgDsc.Height = Ilayt.InsHgt
                ImgDsc.Width = Ilayt.InsWid
                ImgDsc.InsPnt = Ilayt.InsPnt
                ImgDsc.Layer = UseLay.Text

                GenOther.ImageAddX("", ImgDsc)
            End If
        Next

        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Inserting Collected Images ... Done.", True)

        Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Load reads these three values back, defaulting to PNG, the active layer and no pause.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImgFmt", ImgFmt.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "UseLay", UseLay.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FrmPau", FrmPau.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Text = My.Application.Info.ProductName & " Capture & Insert"

        ImgFmt.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ImgFmt", "PNG")
        UseLay.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "UseLay", SupExtEditor.ActiveLayer())
        FrmPau.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FrmPau", False)
        ' Tile size equals the current view, e.g. corners 0,0 and 100,60 give width 100 and height
        ' 60.
        VueHgt.Text = Format(CurWin(2).Y - CurWin(0).Y)
        VueWid.Text = Format(CurWin(2).X - CurWin(0).X)

        UseLay.Items.AddRange(GenOther.LayerListX(False).ToArray)
        ' Cleared only after every field is set, then the target defaults to the drawing extents.
        IsInit = False

        TarExt_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Grid of whole tiles covering the target, widened equally on both sides. Example: target X 0
    ''' to 250 with tile width 100 gives Fix(2.5)+1 = 3 columns covering 300, so 25 is added at each
    ''' side, giving -25 to 275.
    ''' </summary>
    Private Sub ResWinCalc()
        Dim TarHgt As Double
        Dim TarWid As Double

        If Not IsInit Then
            ' All four corners must be numeric, and the lower-left X must not read as CStr(10 ^
            ' 20); otherwise Accept is disabled.
            If TarLLX.Text <> CStr(10 ^ 20) AndAlso IsNumeric(TarLLX.Text) AndAlso IsNumeric(TarLLY.Text) AndAlso
               IsNumeric(TarURX.Text) AndAlso IsNumeric(TarURY.Text) Then
                TarHgt = TarURY.Text - TarLLY.Text
                TarWid = TarURX.Text - TarLLX.Text

                ' The +1 also applies to exact multiples: a 200-wide target with 100-wide tiles
                ' gives 3 columns.
                ResRow.Text = Fix(TarHgt / VueHgt.Text) + 1
                ResCol.Text = Fix(TarWid / VueWid.Text) + 1

                Dim VueCal As Double = CInt(ResRow.Text) * VueHgt.Text
                Dim VueAux As Double = CInt(ResCol.Text) * VueWid.Text

                ResLLX.Text = TarLLX.Text - ((VueAux - TarWid) * 0.5)
                ResLLY.Text = TarLLY.Text - ((VueCal - TarHgt) * 0.5)

                ResURX.Text = TarURX.Text + ((VueAux - TarWid) * 0.5)
                ResURY.Text = TarURY.Text + ((VueCal - TarHgt) * 0.5)

                Accept.Enabled = True
            Else
                Accept.Enabled = False
            End If
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub TarPik_Click(sender As Object, e As EventArgs) Handles TarPik.Click
        Dim Pnt01 As PointXYZ
        Dim Pnt02 As PointXYZ
        Dim PntTmp As PointXYZ

        ' Min and Max order the two corners, so either diagonal yields lower-left and upper-right.
        If AcdApp.PmtGetPoint("First Corner: ", Pnt01, Pnt02) AndAlso
           AcdApp.PmtGetCorner("Other Corner: ", Pnt02, PntTmp) Then

            IsInit = True

            TarLLX.Text = Math.Min(Pnt02.X, PntTmp.X)
            TarLLY.Text = Math.Min(Pnt02.Y, PntTmp.Y)
            TarURX.Text = Math.Max(Pnt02.X, PntTmp.X)
            TarURY.Text = Math.Max(Pnt02.Y, PntTmp.Y)

            IsInit = False

            ResWinCalc()
        End If
    End Sub

    Private Sub TarExt_Click(sender As Object, e As EventArgs) Handles TarExt.Click
        Dim bbMinx As Object
        Dim bbMaxx As Object

        IsInit = True

        ' EXTMIN and EXTMAX are points; only X and Y are used and Z is ignored.
        bbMinx = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("EXTMIN")
        bbMaxx = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("EXTMAX")

        TarLLX.Text = bbMinx(0).ToString()
        TarLLY.Text = bbMinx(1).ToString()

        TarURX.Text = bbMaxx(0).ToString()
        TarURY.Text = bbMaxx(1).ToString()

        IsInit = False

        ResWinCalc()
    End Sub

    Private Sub TarLim_Click(sender As Object, e As EventArgs) Handles TarLim.Click
        Dim bbMinx As Object
        Dim bbMaxx As Object

        IsInit = True

        ' Same as the extents button, but reading the drawing limits.
        bbMinx = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("LIMMIN")
        bbMaxx = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("LIMMAX")

        TarLLX.Text = bbMinx(0).ToString()
        TarLLY.Text = bbMinx(1).ToString()

        TarURX.Text = bbMaxx(0).ToString()
        TarURY.Text = bbMaxx(1).ToString()

        IsInit = False

        ResWinCalc()
    End Sub

    Private Sub TarObj_Click(sender As Object, e As EventArgs) Handles TarObj.Click
        Dim ObjSel As Long = 0 'Object Selected, Instance
        Dim PntPic As New PointXYZ 'Object Selected, Global Coordinates

        Dim PntMin As PointXYZ
        Dim PntMax As PointXYZ

        ' The form is disabled and hidden so the user can pick in the drawing, and it is shown
        ' again whether or not a pick was made.
        Enabled = False

        Hide()

        If AcdApp.PmtGetObject("DS> Select Object: ", ObjSel, PntPic, "*", "") Then
            IsInit = True

            GenOther.ObjBoundingBoxX(ObjSel, PntMin, PntMax)
            TarLLX.Text = PntMin.X.ToString
            TarLLY.Text = PntMin.Y.ToString
            TarURX.Text = PntMax.X.ToString
            TarURY.Text = PntMax.Y.ToString

            IsInit = False

            ResWinCalc()
        End If

        Enabled = True

        Show()
    End Sub

    ''' <summary>
    ''' Leaving any of the four target boxes recomputes the grid from the typed values.
    ''' </summary>
    Private Sub TarWinValidating(sender As Object, e As CancelEventArgs) Handles TarLLX.Validating,
                                 TarLLY.Validating, TarURX.Validating, TarURY.Validating
        ResWinCalc()
    End Sub

    Public Function ScreenToFile(ByVal PntOne As PointXYZ, ByVal PntTwo As PointXYZ, ByVal FilNam As String) As Boolean
        Return False
    End Function

    Private Declare Function ClientToScreen Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef pt As Drawing.Point) As Boolean

    ''' <summary>
    ''' Optionally applies the current UCS matrix, converts to the viewport's client position,
    ''' scales by the device-independent factor, then ClientToScreen rewrites the point in place as
    ''' screen pixels.
    ''' </summary>
    Private Function ScreenFromDrawingPoint(ByVal ed As Editor, ByVal hWnd As IntPtr,
                                            ByVal pt As Teigha.Geometry.Point3d, ByVal vpNum As Short,
                                            ByVal useUcs As Boolean) As Drawing.Point
        Dim modelPoint As Teigha.Geometry.Point3d = IIf(useUcs, pt.TransformBy(ed.CurrentUserCoordinateSystem), pt)
        Dim screenPoint As System.Windows.Point = ed.PointToScreen(modelPoint, vpNum)
        Dim scale As System.Windows.Vector = IntelliCAD.Windows.Window.GetDeviceIndependentScale(IntPtr.Zero)
        Dim uiScreenPoint As New Drawing.Point(CInt(screenPoint.X * scale.X), CInt(screenPoint.Y * scale.Y))
        ClientToScreen(hWnd, uiScreenPoint)
        Return uiScreenPoint
    End Function

End Class
