' Four separate command routines live here. One converts a typed value from a remembered alternate
' unit into the drawing's INSUNITS unit and sends the result as command input. One lists the
' extended-data application names on selected objects. One reads an ASCII coordinate file into
' model-space points, and one writes selected entities to an SVG file. The unit and SVG routines
' keep their settings between runs through RegGetValue and RegPutValue under the "ToolPac" key,
' and the import and export routines call ProgressInit, then ProgressBump repeatedly, then
' ProgressStop; the import commits its transaction while the export always aborts its own.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.PlottingServices
Imports Bricscad.Runtime
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.PlottingServices

Imports System.Drawing
Imports System.Runtime.InteropServices

Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Xml
Imports System.Net

Imports System.Windows.Forms
Imports System.Attribute

Public Module MiscCmdUtils

    ''' <summary>
    ''' Prompts for a value in the alternate unit and sends it, scaled into the current drawing
    ''' unit, as command-line input; the "Change" keyword instead lets the user pick a new alternate
    ''' unit, which is stored for later runs without converting any value.
    ''' </summary>
    Public Sub AltUnits()

        Dim locCrnUni As Integer = 0
        Dim locAltUni As Integer = 0
        Dim locScaUni As Double = 0

        Dim locPtoOpt As PromptDoubleOptions = Nothing
        Dim locPtoRes As PromptDoubleResult = Nothing
        Dim locCmdNam As String = ""
        Dim locDicSet As Dictionary(Of String, String) = Nothing
        Dim locUniIdx As Integer = 0
        Dim locSelVal As String = ""

        SetCommandHelp(ActEdt(), "")

        'UNITS
        locCrnUni = ActDbs.Insunits

        ' INSUNITS 0 gives no unit to convert into, so the command stops before any prompt.
        If locCrnUni = 0 Then
            EchoString(ActEdt, vbLf & "DS> Current Drawing is Unitless (INSUNITS=0) !!!", True)
            Exit Sub
        End If

        ' The default alternate is meters when INSUNITS is 2 and feet for any other nonzero value;
        ' it is only a fallback, because the next line lets a stored choice replace it.
        locAltUni = IIf(locCrnUni = 2, UnitsValue.Meters, UnitsValue.Feet)
        ' Reads the same registry value that the Change branch writes, so a unit picked once stays
        ' the alternate in later runs.
        locAltUni = CInt(RegGetValue("ToolPac", "GenAltUni", "AltSys", locAltUni))

        ' The alternate unit is passed first and the current unit second; the Change branch keeps
        ' the same order, so both echoes report the factor computed the same way.
        locScaUni = UnitScale(locAltUni, locCrnUni)

        EchoString(ActEdt, "DS> Current (" + UnitName(locCrnUni) + "), Alternate (" + UnitName(locAltUni) + "), Scale (" + locScaUni.ToString() + ")", True)

        locPtoOpt = New PromptDoubleOptions(vbLf & "DS> Alternate Value:")
        locPtoOpt.Keywords.Add("Change")

        locPtoRes = ActEdt.GetDouble(locPtoOpt)

        If locPtoRes.Status = PromptStatus.OK Then

            ' The entered value and the scale are combined by MultiplyBy, and the trailing
            ' carriage return ends the input line passed to SendCommand.
            locCmdNam = CStr(MultiplyBy(locPtoRes.Value, locScaUni)) + vbCr
            SendCommand(ActEdt, locCmdNam, False, True, True)

        ElseIf locPtoRes.Status = PromptStatus.Keyword Then

            ' Keys carry the unit index before a period, for example "6. " followed by
            ' UnitName(6); the index is read back from that prefix after the pick, and the values
            ' stay empty.
            locDicSet = New Dictionary(Of String, String)

            For locUniIdx = UnitMin() To UnitMax()
                ' Index 0 and the current unit are left out of the list; each remaining index
                ' appears once, so Add never meets a duplicate key.
                If locUniIdx <> 0 And locUniIdx <> locCrnUni Then
                    locDicSet.Add(locUniIdx.ToString + ". " + UnitName(locUniIdx), "")
                End If
            Next

            locSelVal = SelectItem("Alternate Unit", locDicSet, False)

            ' Only a selection accepted by IsValid is parsed and saved; otherwise the stored
            ' alternate is left as it was.
            If SupExtStrings.IsValid(locSelVal) Then

                ' Takes the text before the first period, so "6. ..." yields "6", which is
                ' converted to the Integer on assignment.
                locAltUni = locSelVal.Substring(0, locSelVal.IndexOf("."))
                locScaUni = UnitScale(locAltUni, locCrnUni)
                EchoString(ActEdt, "DS> Current (" + UnitName(locCrnUni) + "), Alternate (" + UnitName(locAltUni) + "), Scale (" + locScaUni.ToString() + ")", True)

                ' No value is converted in this branch; the new choice takes effect on the next
                ' run, through the registry read above.
                RegPutValue("ToolPac", "GenAltUni", "AltSys", locAltUni)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Lets the user select objects and echoes, for each one that carries extended data, its object
    ''' id followed by every application name returned by ObjXdataNamesX, closing each block with a
    ''' dashed separator.
    ''' </summary>
    Public Sub AppIdList()

        Dim locEntIdx        As Long = 0

        Dim locLstEnt        As List(Of Long)      = Nothing
        Dim locLstXda        As List(Of String)    = Nothing
        Dim locAppNam        As String             = ""

        'Entity
        locLstEnt = AcdApp.PmtGetSelection("DS> Select Objects ...", New Short() {0}, New String() {"*"})

        If locLstEnt.Count > 0 Then

            EchoString(ActEdt, StrDup(40, "-"), True)

            For Each locEntIdx In locLstEnt

                'Application List
                locLstXda = GenOther.ObjXdataNamesX(locEntIdx)

                ' An object without xdata names gets a single notice line instead of an id block.
                If locLstXda.Count > 0 Then

                    EchoString(ActEdt, "ObjectID " & locEntIdx, True)

                    For Each locAppNam In locLstXda
                        EchoString(ActEdt, locAppNam, True)
                    Next

                    EchoString(ActEdt, StrDup(40, "-"), True)

                Else
                    EchoString(ActEdt, "DS> Object has no extended entity data", True)
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Reads a text file of three coordinates per line, in the column order and separator chosen
    ''' through the dialog's filter, and appends one DBPoint per usable line to model space in a
    ''' single transaction that is committed at the end.
    ''' </summary>
    Public Sub PointFile()

        Dim locFilDlg As OpenFileDialog = New OpenFileDialog()

        Dim locProVal As Integer = Nothing
        Dim locCntLin As Integer = Nothing

        Dim locPntDbx As Database = Nothing
        Dim locActTrs As Transaction = Nothing
        Dim locBlkTbl As BlockTable = Nothing
        Dim locBlkMsp As BlockTableRecord = Nothing
        Dim locDbPoint As DBPoint = Nothing
        Dim locPntFil As StreamReader = Nothing
        Dim locStrLin As String = Nothing
        Dim locStrPar As String = Nothing
        Dim locLstCrd As List(Of String) = Nothing

        Dim locPntNew As Point3d = Nothing
        Dim locPntNor As Vector3d = Nothing

        ' The four filters share the same extensions and differ only in meaning: FilterIndex 1 and
        ' 3 split on commas, 2 and 4 on runs of spaces or tabs, while 1 and 2 read X first and 3
        ' and 4 read Y first.
        locFilDlg.Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt" _
                         + "|Ascii X Y Z File|*.asc;*.csv;*.txt" _
                         + "|Ascii Y,X,Z File|*.asc;*.csv;*.txt" _
                         + "|Ascii Y X Z File|*.asc;*.csv;*.txt"

        locFilDlg.Title = "Select Data File"

        If locFilDlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        'plane
        locPntNor = New Vector3d(0, 0, 1)

        locStrPar = locFilDlg.FileName

        ' Progress is counted in percent of the file, so the bar gets at most 100 bumps whatever
        ' the line count.
        ProgressInit(ActEdt, "Reading: ", 100)

        locPntDbx = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        locActTrs = locPntDbx.TransactionManager.StartTransaction
        Using locActTrs

            locBlkTbl = locPntDbx.BlockTableId.GetObject(OpenMode.ForRead)

            ' Model space is opened for write once and reused for every point appended below.
            locBlkMsp = locBlkTbl(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite)

            ' Encoding.Default decodes the file in the system code page unless a byte-order mark
            ' says otherwise.
            locPntFil = New StreamReader(locStrPar, System.Text.Encoding.Default)
            Using locPntFil

                While (locPntFil.Peek() >= 0)

                    locStrLin = locPntFil.ReadLine()

                    locLstCrd = New List(Of String)

                    Select Case locFilDlg.FilterIndex
                        Case 1, 3
                            locLstCrd.AddRange(locStrLin.Split(New Char() {","c}))
                        Case 2, 4
                            ' Tabs become spaces and doubled spaces are collapsed until none
                            ' remain, so "1<tab><tab>2   3" ends as "1 2 3" and splits into three
                            ' fields; a leading or trailing space still leaves an empty field and
                            ' makes the count four.
                            locStrLin = locStrLin.Replace(vbTab, " ")
                            While locStrLin.Contains("  ")
                                locStrLin = locStrLin.Replace("  ", " ")
                            End While
                            locLstCrd.AddRange(locStrLin.Split(New Char() {" "c}))
                    End Select

                    ' Lines that don't split into exactly three fields, such as blank lines, are
                    ' skipped without a message; a three-field line whose fields aren't numbers
                    ' makes CDbl throw, and the transaction is then disposed without Commit, so no
                    ' points are kept.
                    If locLstCrd.Count = 3 Then

                        Dim locY_Crd As Double
                        Dim locX_Crd As Double

                        Dim locZ_Crd As Double

                        ' Only the first two fields trade places between the layouts; Z is always
                        ' the third field.
                        If locFilDlg.FilterIndex = 1 _
                        Or locFilDlg.FilterIndex = 2 Then

                            locY_Crd = CDbl(locLstCrd(1))
                            locX_Crd = CDbl(locLstCrd(0))

                        ElseIf locFilDlg.FilterIndex = 3 _
                        Or locFilDlg.FilterIndex = 4 Then

                            locY_Crd = CDbl(locLstCrd(0))
                            locX_Crd = CDbl(locLstCrd(1))

                        End If

                        locZ_Crd = CDbl(locLstCrd(2))

                        locPntNew = New Point3d(locX_Crd, locY_Crd, locZ_Crd)

                        locDbPoint = New DBPoint(locPntNew)

                        ' After AddNewlyCreatedDBObject the transaction tracks the point, and it
                        ' is committed together with all the others.
                        Using locDbPoint

                            ' SetDatabaseDefaults gives the point the database's current layer,
                            ' color and other default properties before it is appended.
                            locDbPoint.SetDatabaseDefaults()

                            locBlkMsp.AppendEntity(locDbPoint)
                            locActTrs.AddNewlyCreatedDBObject(locDbPoint, True)

                        End Using

                    End If

                    ' Progress is the stream position over the file length in percent, so byte
                    ' 2500 of 10000 gives 25; because StreamReader reads ahead in blocks, the
                    ' position rises in steps, and a bump is issued only when the percent exceeds
                    ' the last value kept in locCntLin. An empty file never enters the loop, so
                    ' the zero length is never divided by.
                    locProVal = CInt(CDbl(locPntFil.BaseStream.Position) / CDbl(locPntFil.BaseStream.Length) * 100)

                    If locProVal > locCntLin Then
                        ProgressBump(ActEdt)
                        locCntLin = locProVal
                    End If

                End While
                locPntFil.Close()
            End Using
            ' Commit runs only after the whole file has been read; a failure before it leaves the
            ' drawing without any of the new points.
            locActTrs.Commit()
        End Using

        ProgressStop(ActEdt)

    End Sub

    ''' <summary>
    ''' Exports the selected entities to SVG. It takes the selection's extents and, if the factor
    ''' isn't 1, scales the entities about the extents' lower-left corner. It then writes one
    ''' element or group per entity with coordinates measured from that box, and finally aborts the
    ''' transaction so the scaling never reaches the drawing.
    ''' </summary>
    Public Sub SvgExport()

        ' Registry value name under "ExpSvgFil" that holds the last scale factor.
        Const cScaFac As String = "SclFac"

        Dim locAttLst(0) As TypedValue
        Dim locAttFlt As SelectionFilter = Nothing
        Dim locSelSet As PromptSelectionResult = Nothing

        Dim locAttNam As String = ""
        Dim locScaPdo As PromptDoubleOptions = Nothing
        Dim locScaPdr As PromptDoubleResult = Nothing

        Dim locSvgDlg As SaveFileDialog = Nothing
        Dim locStrWrt As StreamWriter = Nothing
        Dim locActTrs As Transaction = Nothing
        Dim locCdbBox As Extents3d = Nothing
        Dim locVewBox As Extents3d = Nothing

        Dim locRadCrc As Double = 0
        Dim locTxtBox As String = ""
        Dim locObjLst As List(Of ObjectId) = Nothing
        Dim locObjIds As ObjectId = Nothing
        Dim locEntLst As Entity = Nothing

        Dim locObjIde As ObjectId = Nothing
        Dim locEntIte As Entity = Nothing
        Dim locColSvg As String = Nothing
        Dim locArcEnt As Arc = Nothing
        Dim locLinHbr As String = Nothing

        Dim locDbfRef As BlockReference = Nothing
        Dim locPlyLst As List(Of Polyline) = Nothing
        Dim locPlyEnt As Polyline = Nothing
        Dim locPntLst As List(Of Point3d) = Nothing
        Dim locLinPly As String = Nothing
        Dim locPntIdx As Integer = Nothing
        Dim locPntDbf As Point3d = Nothing

        Dim locCircEnt As Circle = Nothing
        Dim locEllLin As String = Nothing

        Dim locEllEnt As Ellipse = Nothing
        Dim locElpLin As String = Nothing

        Dim locLinEnt As Line = Nothing
        Dim locLinLin As String = Nothing

        Dim locMtxPck As List(Of Polyline) = Nothing
        Dim locPtxEnt As Polyline = Nothing
        Dim locPntMlw As List(Of Point3d) = Nothing
        Dim locPntTxt As String = Nothing
        Dim locPtxIdx As Integer = Nothing
        Dim locPntTxt3d As Point3d = Nothing

        Dim locPdsDia As Double = 0

        Dim locLstVrs As List(Of Vertex3d) = Nothing

        Dim locBulPrv As Double = 0
        Dim locChdLen As Double = 0
        Dim locCrdSeg As Double = 0
        Dim locVrtLin As String = ""
        Dim locLwpVrt As Vertex3d = Nothing
        Dim locVrtIdx As Integer = Nothing

        Dim locLstSol As List(Of Point3d) = Nothing
        Dim locSolLin As String = Nothing
        Dim locVrtSol As Integer = Nothing
        Dim locPntSol As Point3d = Nothing

        Dim locSltEnt As Spline = Nothing
        Dim locLstSlt As List(Of Point3d) = Nothing
        Dim locLinSlt As String = Nothing
        Dim locVrtSlt As Integer = Nothing
        Dim locPtsSlt As Point3d = Nothing

        Dim locPntDef As List(Of Point3d) = Nothing
        Dim locLinDef As String = Nothing
        Dim locDefPts As Integer = Nothing
        Dim locPtdDef As Point3d = Nothing

        ' Only these DXF type names pass the selection filter; each is matched below by its .NET
        ' type name, and those without a named Case go to Case Else.
        locAttNam = "ARC,CIRCLE,ELLIPSE,INSERT,LINE,LWPOLYLINE,MLINE,MTEXT,POINT,POLYLINE,SOLID,SPLINE,TEXT"
        locAttLst.SetValue(New TypedValue(DxfCode.Start, locAttNam), 0)

        locAttFlt = New SelectionFilter(locAttLst)
        locSelSet = ActEdt().GetSelection(locAttFlt)

        If locSelSet.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        locScaPdo = New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
        ' The default comes from the last export's stored factor, falling back to 1.
        locScaPdo.DefaultValue = CDbl(RegGetValue("ToolPac", "ExpSvgFil", cScaFac, CDbl(1)))

        locScaPdr = ActEdt.GetDouble(locScaPdo)
        If locScaPdr.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        locSvgDlg = New SaveFileDialog
        Using locSvgDlg

            locSvgDlg.Filter = "Scalable Vector Graphics (*.svg)|*.svg"
            locSvgDlg.Title = "Specify Graphics File"
            ' With a debugger attached the dialog is preset to a fixed file name and won't ask
            ' before overwriting it.
            If Debugger.IsAttached Then
                locSvgDlg.OverwritePrompt = False
                locSvgDlg.FileName = "D:\Temp\Test.svg"
            End If

            If locSvgDlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            ' The factor is stored only after the file dialog is accepted, so cancelling either
            ' prompt leaves the previous default in place.
            RegPutValue("ToolPac", "ExpSvgFil", cScaFac, locScaPdr.Value)

            locStrWrt = New StreamWriter(locSvgDlg.FileName, False, System.Text.Encoding.Default)

            Using locStrWrt

                locActTrs = ActDbs.TransactionManager.StartTransaction()
                Using locActTrs

                    ' The union of all GeometricExtents is the box that every coordinate below is
                    ' measured against.
                    locCdbBox = New Extents3d
                    For Each locObjIds In locSelSet.Value.GetObjectIds()
                        locEntLst = locActTrs.GetObject(locObjIds, OpenMode.ForWrite, False)
                        locCdbBox.AddExtents(locEntLst.GeometricExtents)
                    Next

                    ' A factor of exactly 1 skips this block and leaves the entities untouched;
                    ' otherwise the box is rebuilt from the transformed entities so the viewBox
                    ' and every offset match the scaled geometry.
                    If locScaPdr.Value <> 1 Then

                        Dim locMinPnt As Point3d = locCdbBox.MinPoint

                        locCdbBox = New Extents3d
                        For Each locObjIds In locSelSet.Value.GetObjectIds()
                            locEntLst = locActTrs.GetObject(locObjIds, OpenMode.ForWrite, True)
                            ' Scaling about the box's minimum point keeps that corner fixed. The
                            ' transform changes the database entities themselves inside this
                            ' transaction, so every radius, width and point read later already
                            ' includes the factor.
                            locEntLst.TransformBy(Matrix3d.Scaling(locScaPdr.Value, locMinPnt))
                            locCdbBox.AddExtents(locEntLst.GeometricExtents)
                        Next

                    End If

                    'extents box: the elements are written from its corner, so it starts at 0 0
                    locTxtBox = "viewBox='0 0 "
                    ' Width and height come from ScaledBy(box, 1) with three decimals; a box from
                    ' (10,20) to (110,70) gives viewBox='0 0 100.000 50.000'.
                    locVewBox = ScaledBy(locCdbBox, 1)
                    locTxtBox += CDbl(locVewBox.MaxPoint.X - locVewBox.MinPoint.X).ToString("F3") + " "
                    locTxtBox += CDbl(locVewBox.MaxPoint.Y - locVewBox.MinPoint.Y).ToString("F3") + "'"

                    locObjLst = New List(Of ObjectId)

                    For Each locObjIds In locSelSet.Value.GetObjectIds()
                        locObjLst.Add(locObjIds)
                    Next

                    ' SVG paints later elements over earlier ones, so this order decides which
                    ' entities end up on top.
                    locObjLst.Reverse()

                    ' Point entities become circles whose radius is half of PDSIZE times the
                    ' factor, for example PDSIZE 2 with factor 3 gives r 3.000; PDSIZE is not
                    ' geometry, so the earlier transform doesn't cover it.
                    locPdsDia = CDbl(Bricscad.ApplicationServices.Application.GetSystemVariable("PDSIZE") * 0.5 * locScaPdr.Value)

                    locStrWrt.WriteLine("<?xml version='1.0' encoding='UTF-8' ?>")
                    locStrWrt.WriteLine("<svg xmlns='http://www.w3.org/2000/svg' version='1.1' " + locTxtBox + ">")

                    ' The bar is sized by the number of selected objects and bumped once per
                    ' object after its element is written.
                    ProgressInit(ActEdt, "Processing:", locSelSet.Value.GetObjectIds.Length)

                    For Each locObjIde In locObjLst
                        ' last object in db set first
                        locEntIte = locActTrs.GetObject(locObjIde, OpenMode.ForWrite, False)

                        ' Every element of an entity uses this color string as its stroke, and
                        ' Solid also uses it as its fill.
                        locColSvg = SupExtColorSys.ToHtmlRGB(TrueColor(locEntIte))

                        Select Case locEntIte.GetType.Name

                            Case "Arc"

                                locArcEnt = locEntIte

                                locLinHbr = "<path d='"

                                ' Coordinates always pair RelativeX with False and RelativeY with
                                ' True against the same box; any new case must keep that pairing
                                ' so all elements share one frame.
                                locLinHbr += "M " + RelativeX(locCdbBox, locArcEnt.StartPoint, False).ToString("F3") + " " _
                                                        + RelativeY(locCdbBox, locArcEnt.StartPoint, True).ToString("F3") + " "

                                locLinHbr += "A " + CDbl(locArcEnt.Radius).ToString("F3") + " " _
                                                        + CDbl(locArcEnt.Radius).ToString("F3") + " "

                                ' These flags are x-axis rotation, large-arc and sweep, in
                                ' that order. The large-arc flag is 1 when the arc spans more
                                ' than half a circle.
                                locLinHbr += "0 " + IIf(locArcEnt.TotalAngle > Math.PI, "1 ", "0 ") + "0 "

                                ' The path runs from start to end with sweep flag 0, matching the
                                ' counterclockwise run of an Arc in a Y-up plane once Y is
                                ' flipped.
                                locLinHbr += RelativeX(locCdbBox, locArcEnt.EndPoint, False).ToString("F3") + " " _
                                                        + RelativeY(locCdbBox, locArcEnt.EndPoint, True).ToString("F3")

                                locLinHbr += "' stroke='" + locColSvg + "' stroke-width='1' fill='none' />"

                                ' Attributes are built with single quotes that become double
                                ' quotes only here, so any apostrophe inside a value would be
                                ' converted too.
                                locStrWrt.WriteLine(StrDup(2, " ") + locLinHbr.Replace("'", Chr(34)))

                            Case "BlockReference" 'INSERT

                                locDbfRef = locEntIte

                                ' The block reference is reduced to polylines by
                                ' SupExtBlockRef.ToPolylines and written as one group, each child
                                ' a polygon when closed and a polyline otherwise.
                                locPlyLst = SupExtBlockRef.ToPolylines(locDbfRef)

                                ' The group id is whatever DateTimeKey returns.
                                locStrWrt.WriteLine(StrDup(2, " ") + "<g id=" + Chr(34) + DateTimeKey(Nothing) + Chr(34) + ">")

                                For Each locPlyEnt In locPlyLst
                                    locPntLst = SupExtCurve.Points(locPlyEnt)

                                    locLinPly = IIf(SupExtEntity.IsClosed(locPlyEnt), "<polygon", "<polyline")
                                    locLinPly += " points='"
                                    For locPntIdx = 0 To locPntLst.Count - 1
                                        locPntDbf = locPntLst(locPntIdx)
                                        ' A space goes before every point but the first, so three
                                        ' points give "x0 y0 x1 y1 x2 y2".
                                        locLinPly &= IIf(locPntIdx > 0 And locPntIdx < locPntLst.Count, " ", "")
                                        locLinPly += locCdbBox.RelativeX(locPntDbf, False).ToString("F3") _
                                                    + " " + locCdbBox.RelativeY(locPntDbf, True).ToString("F3")
                                    Next
                                    locLinPly += "' stroke='" + locColSvg + "' stroke-width='1' fill='none' />"
                                    ' Children of a group are indented four spaces, top-level
                                    ' elements two.
                                    locStrWrt.WriteLine(StrDup(4, " ") + locLinPly.Replace("'", Chr(34)))
                                Next

                                locStrWrt.WriteLine(StrDup(2, " ") + "</g>")

                            Case "Circle"

                                locCircEnt = locEntIte

                                locEllLin = "<circle "

                                locEllLin += "cx='" + locCdbBox.RelativeX(locCircEnt.Center, False).ToString("F3") + "' "
                                locEllLin += "cy='" + locCdbBox.RelativeY(locCircEnt.Center, True).ToString("F3") + "' "

                                ' The radius is written as read; it already carries the factor
                                ' from the earlier transform.
                                locEllLin += "r='" + locCircEnt.Radius.ToString("F3") + "' "

                                locEllLin += "stroke='" + locColSvg + "' stroke-width='1' fill='none' />"

                                locStrWrt.WriteLine(StrDup(2, " ") + locEllLin.Replace("'", Chr(34)))

                            Case "Ellipse"

                                locEllEnt = locEntIte

                                locElpLin = "<ellipse "

                                locElpLin += "cx='" + locCdbBox.RelativeX(locEllEnt.Center, False).ToString("F3") + "' "
                                locElpLin += "cy='" + locCdbBox.RelativeY(locEllEnt.Center, True).ToString("F3") + "' "

                                ' Atan2 of the major axis gives its angle from +X in degrees, so
                                ' an axis of (0,1) gives 90 and is written as rotate(-90.000 cx
                                ' cy); rotating about the written center keeps the ellipse in
                                ' place.
                                locElpLin += "rx='" + CDbl(locEllEnt.MajorRadius).ToString("F3") + "' "
                                locElpLin += "ry='" + CDbl(locEllEnt.MinorRadius).ToString("F3") + "' "
                                ' rx lies along the major axis; SVG's Y points down, so the angle
                                ' turns the other way.
                                locElpLin += "transform='rotate(" + (-Math.Atan2(locEllEnt.MajorAxis.Y, locEllEnt.MajorAxis.X) * 180.0 / Math.PI).ToString("F3") + " " _
                                             + locCdbBox.RelativeX(locEllEnt.Center, False).ToString("F3") + " " _
                                             + locCdbBox.RelativeY(locEllEnt.Center, True).ToString("F3") + ")' "

                                locElpLin += "stroke='" + locColSvg + "' stroke-width='1' fill='none' />"

                                locStrWrt.WriteLine(StrDup(2, " ") + locElpLin.Replace("'", Chr(34)))

                            Case "Line"

                                locLinEnt = locEntIte

                                locLinLin = "<line "
                                locLinLin += "x1='" + locCdbBox.RelativeX(locLinEnt.StartPoint, False).ToString("F3") + "' "
                                locLinLin += "y1='" + locCdbBox.RelativeY(locLinEnt.StartPoint, True).ToString("F3") + "' "
                                locLinLin += "x2='" + locCdbBox.RelativeX(locLinEnt.EndPoint, False).ToString("F3") + "' "
                                locLinLin += "y2='" + locCdbBox.RelativeY(locLinEnt.EndPoint, True).ToString("F3") + "' "
                                locLinLin += "stroke='" + locColSvg + "' stroke-width='1' />"
                                locStrWrt.WriteLine(StrDup(2, " ") + locLinLin.Replace("'", Chr(34)))

                            Case "DBText", "MText" 'TEXT, MTEXT

                                ' DBText is first converted to MText, so both kinds go through the
                                ' same SupExtText.ToPolylines path, each outline becoming one
                                ' child of a group.
                                If TypeOf locEntIte Is MText Then
                                    locMtxPck = SupExtText.ToPolylines(locEntIte)
                                Else
                                    locMtxPck = SupExtText.ToPolylines(SupExtText.ToMtext(locEntIte))
                                End If

                                locStrWrt.WriteLine(StrDup(2, " ") + "<g id=" + Chr(34) + DateTimeKey(Nothing) + Chr(34) + ">")

                                For Each locPtxEnt In locMtxPck
                                    locPntMlw = SupExtCurve.Points(locPtxEnt)

                                    locPntTxt = IIf(SupExtEntity.IsClosed(locEntIte), "<polygon", "<polyline")
                                    locPntTxt += " points='"
                                    For locPtxIdx = 0 To locPntMlw.Count - 1
                                        locPntTxt3d = locPntMlw(locPtxIdx)
                                        locPntTxt &= IIf(locPtxIdx > 0 And locPtxIdx < locPntMlw.Count, " ", "")
                                        locPntTxt += locCdbBox.RelativeX(locPntTxt3d, False).ToString("F3") + " " _
                                                    + locCdbBox.RelativeY(locPntTxt3d, True).ToString("F3")
                                    Next
                                    locPntTxt += "' stroke='" + locColSvg + "' stroke-width='1' fill='none' />"
                                    locStrWrt.WriteLine(StrDup(4, " ") + locPntTxt.Replace("'", Chr(34)))
                                Next

                                locStrWrt.WriteLine(StrDup(2, " ") + "</g>")

                            Case "DBPoint"

                                Dim locPntEnt As DBPoint = locEntIte

                                locEllLin = "<circle "

                                locEllLin += "cx='" + locCdbBox.RelativeX(locPntEnt.Position, False).ToString("F3") + "' "
                                locEllLin += "cy='" + locCdbBox.RelativeY(locPntEnt.Position, True).ToString("F3") + "' "
                                locEllLin += "r='" + locPdsDia.ToString("F3") + "' "
                                locEllLin += "stroke='" + locColSvg + "' stroke-width='1' fill='none' />"

                                locStrWrt.WriteLine(StrDup(2, " ") + locEllLin.Replace("'", Chr(34)))

                            Case "Polyline"

                                Dim locLwpEnt As Polyline = locEntIte

                                ' If any vertex has a bulge, the polyline becomes one path with L
                                ' and A commands; otherwise it is written as a plain point list
                                ' below.
                                locLstVrs = SupExtFigures.GetData(locEntIte)

                                If Vertex3dList.HasBulges(locLstVrs) Then

                                    ' For a closed polyline, repeating the first vertex at the
                                    ' end lets the last vertex's bulge produce the segment back
                                    ' to the start.
                                    If locLwpEnt.Closed Then locLstVrs.Add(locLstVrs(0))

                                    ' locBulPrv holds the bulge read at the end of the previous
                                    ' iteration; zero produces a straight L segment to the current
                                    ' vertex, anything else an A arc.
                                    locBulPrv = 0

                                    locVrtLin = "<path d='"
                                    ' Stroke width is a tenth of the constant width times the
                                    ' factor, but never below 1: width 50 at factor 1 gives 5.0,
                                    ' width 0 gives 1.0.
                                    locChdLen = Math.Max(locLwpEnt.ConstantWidth * locScaPdr.Value * CDbl(0.1), CDbl(1))

                                    locVrtLin += "M "
                                    locVrtLin += locCdbBox.RelativeX(locLstVrs(0).Point, False).ToString("F3") + " "
                                    locVrtLin += locCdbBox.RelativeY(locLstVrs(0).Point, True).ToString("F3") + " "

                                    For locVrtIdx = 1 To locLstVrs.Count - 1

                                        locLwpVrt = locLstVrs(locVrtIdx)

                                        If locBulPrv = 0 Then

                                            locVrtLin += "L "
                                            locVrtLin += locCdbBox.RelativeX(locLwpVrt.Point, False).ToString("F3") + " "
                                            locVrtLin += locCdbBox.RelativeY(locLwpVrt.Point, True).ToString("F3")

                                        Else

                                            ' A bulge is the tangent of a quarter of the included
                                            ' angle, so Atan(|bulge|)*2 is half that angle and the
                                            ' radius is half the chord over its sine; a bulge of 1
                                            ' over a chord of 10 gives sin(90°)=1 and radius 5, a
                                            ' semicircle.
                                            locCrdSeg = SupExtPoint3d.DistanceTo(locLstVrs(locVrtIdx - 1).Point, locLstVrs(locVrtIdx).Point, False)
                                            locRadCrc = Math.Abs(locCrdSeg / 2 / Math.Sin(Math.Atan(Math.Abs(locBulPrv)) * 2))

                                            ' The sweep flag is 0 for a positive bulge and 1 for a
                                            ' negative one, so counterclockwise bulges in the Y-up
                                            ' drawing stay on their side once Y is flipped.
                                            locVrtLin += "A " + locRadCrc.ToString("F3") + " " + locRadCrc.ToString("F3") + " "
                                            ' The large-arc flag is 1 when the bulge magnitude
                                            ' exceeds 1, an arc of more than half a circle.
                                            locVrtLin &= "0 " & IIf(Math.Abs(locBulPrv) > 1, "1 ", "0 ") & IIf(locBulPrv > 0, "0 ", "1 ")
                                            locVrtLin += locCdbBox.RelativeX(locLwpVrt.Point, False).ToString("F3") + " "
                                            locVrtLin += locCdbBox.RelativeY(locLwpVrt.Point, True).ToString("F3")

                                        End If

                                        ' Commands are separated by spaces except after the last
                                        ' vertex, so the Z below adds its own leading space.
                                        locVrtLin &= IIf(locVrtIdx < locLstVrs.Count - 1, " ", "")
                                        locBulPrv = locLwpVrt.Bulge

                                    Next

                                    ' The closing segment already came from the repeated first
                                    ' vertex, so Z only joins the path's ends.
                                    locVrtLin &= IIf(locLwpEnt.Closed, " Z", "")

                                    locVrtLin += "' stroke='" + locColSvg + "' stroke-width='" + locChdLen.ToString("F1") + "' fill='none' />"

                                    locStrWrt.WriteLine(StrDup(2, " ") + locVrtLin.Replace("'", Chr(34)))

                                Else

                                    ' Without bulges, the points from SupExtEntity.Points are
                                    ' written as a polygon or polyline like the block case, with
                                    ' stroke width 1 instead of the constant width.
                                    locPntLst = SupExtEntity.Points(locEntIte, 0)

                                    locLinPly = IIf(SupExtEntity.IsClosed(locEntIte), "<polygon", "<polyline")
                                    locLinPly += " points='"
                                    For locPntIdx = 0 To locPntLst.Count - 1
                                        locPntDbf = locPntLst(locPntIdx)
                                        locLinPly &= IIf(locPntIdx > 0 And locPntIdx < locPntLst.Count, " ", "")
                                        locLinPly += locCdbBox.RelativeX(locPntDbf, False).ToString("F3") + " " _
                                                    + locCdbBox.RelativeY(locPntDbf, True).ToString("F3")
                                    Next
                                    locLinPly += "' stroke='" + locColSvg + "' stroke-width='1' fill='none' />"
                                    locStrWrt.WriteLine(StrDup(2, " ") + locLinPly.Replace("'", Chr(34)))

                                End If

                            Case "Solid"

                                ' A Solid is always written as a filled polygon in its entity
                                ' color, in the order SupExtEntity.Points returns its points.
                                locLstSol = SupExtEntity.Points(locEntIte, 0)

                                locSolLin = "<polygon points='"
                                For locVrtSol = 0 To locLstSol.Count - 1
                                    locPntSol = locLstSol(locVrtSol)
                                    locSolLin &= IIf(locVrtSol > 0 And locVrtSol < locLstSol.Count, " ", "")
                                    locSolLin += locCdbBox.RelativeX(locPntSol, False).ToString("F3") + " " _
                                                + locCdbBox.RelativeY(locPntSol, True).ToString("F3")
                                Next
                                locSolLin += "' stroke='" + locColSvg + "' stroke-width='1' fill='" + locColSvg + "' />"

                                locStrWrt.WriteLine(StrDup(2, " ") + locSolLin.Replace("'", Chr(34)))

                            Case "Spline"

                                locSltEnt = locEntIte

                                ' Unlike the other calls to SupExtEntity.Points, this one passes
                                ' the export factor instead of 0.
                                locLstSlt = SupExtEntity.Points(locSltEnt, locScaPdr.Value)

                                locLinSlt = IIf(SupExtEntity.IsClosed(locEntIte), "<polygon", "<polyline")
                                locLinSlt += " points='"
                                For locVrtSlt = 0 To locLstSlt.Count - 1
                                    locPtsSlt = locLstSlt(locVrtSlt)
                                    locLinSlt &= IIf(locVrtSlt > 0 And locVrtSlt < locLstSlt.Count, " ", "")
                                    locLinSlt += locCdbBox.RelativeX(locPtsSlt, False).ToString("F3") + " " _
                                                + locCdbBox.RelativeY(locPtsSlt, True).ToString("F3")
                                Next
                                locLinSlt += "' stroke='" + locColSvg + "' stroke-width='1' fill='none' />"
                                locStrWrt.WriteLine(StrDup(2, " ") + locLinSlt.Replace("'", Chr(34)))

                            Case Else

                                ' Filtered types without their own Case land here and are written
                                ' from SupExtEntity.Points as a polygon or polyline.
                                locPntDef = SupExtEntity.Points(locEntIte, 0)

                                locLinDef = IIf(SupExtEntity.IsClosed(locEntIte), "<polygon", "<polyline")
                                locLinDef += " points='"

                                For locDefPts = 0 To locPntDef.Count - 1
                                    locPtdDef = locPntDef(locDefPts)
                                    locLinDef &= IIf(locDefPts > 0 And locDefPts < locPntDef.Count, " ", "")
                                    locLinDef += locCdbBox.RelativeX(locPtdDef, False).ToString("F3") + " " _
                                                + locCdbBox.RelativeY(locPtdDef, True).ToString("F3")
                                Next
                                locLinDef += "' stroke='" + locColSvg + "' stroke-width='1' fill='none' />"
                                locStrWrt.WriteLine(StrDup(2, " ") + locLinDef.Replace("'", Chr(34)))
                        End Select

                        ProgressBump(ActEdt)
                    Next
                    ProgressStop(ActEdt)

                    ' Abort rolls back the scaling done to the entities opened for write, so the
                    ' drawing is left as it was, while the SVG was written from the scaled state.
                    locActTrs.Abort()
                End Using

                ' The closing tag is written after the transaction is gone but still inside the
                ' writer's Using, and Close flushes the file before the writer is disposed.
                locStrWrt.WriteLine("</svg>")

                locStrWrt.Close()
            End Using

        End Using

    End Sub

End Module
