' Provides four AutoCAD commands: converting a typed value from a remembered alternate unit into
' the drawing's insertion units, listing extended-data names on picked objects, importing points
' from a delimited text file into model space, and exporting selected entities as an SVG file.
' Each command runs on its own against the active editor and database, with its own prompts,
' dialogs and transaction. The unit and SVG commands keep the user's last choice (alternate unit,
' scale factor) through RegGetValue and RegPutValue, so the next run starts from it. The SVG
' export does its work inside a transaction that it aborts at the end, so any scaling it applies
' for output is not kept in the drawing.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Module MiscCmdUtils

    ''' <summary>
    ''' DS_ALTV either converts one typed value and passes it on to the command line, or, on the
    ''' Change keyword, only lets the user pick and store a new alternate unit without converting
    ''' anything.
    ''' </summary>
    <CommandMethod("DS_ALTV")> _
    Public Sub AltUnits()

    ' Based on the drawing's insunits and an alternate unit stored in the registry,
    ' sends the value converted to the alternate unit to the command line

        ' Clear that old command text
        ActEdt.SetCommandHelp("")

        ' Idx1 is the INSUNITS code; zero means unitless, so no scale can be derived and the
        ' command ends after the notice.
        Dim Idx1 As Integer = ActDbs.Insunits
        If Idx1 = 0 Then ActEdt.EchoString(vbLf & "DS> Current Drawing is Unitless (INSUNITS=0) !!!", True) : Exit Sub

        ' Get the target system
        '---------------------------------------
        ' Based on current drawing's unit type
        Dim Idx2 As Integer
        ' The default alternate is meters when the drawing is in feet and feet for any other unit;
        ' the registry lookup receives this default as its last argument.
        Idx2 = IIf(Idx1 = UnitsValue.Feet, UnitsValue.Meters, UnitsValue.Feet)
        Idx2 = RegGetValue("ToolPac", "GenAltUni", "AltSys", Idx2)


        ' UnitScale takes the alternate unit first and the drawing unit second; the typed
        ' alternate value is multiplied by this factor, so if it returned 3.28 for meters to feet,
        ' typing 2 would send 6.56.
        Dim FudgeFactor As Double
        ' Get the ultimate multiply by factor
        FudgeFactor = SupGenUnits.UnitScale(Idx2, Idx1)

        ' Echoing both unit names and the factor lets the user check the conversion before typing
        ' a value.
        ActEdt.EchoString("DS> Current (" _
            & SupGenUnits.UnitName(Idx1) & "), Alternate (" _
          & SupGenUnits.UnitName(Idx2) & "), Scale (" & FudgeFactor.ToString & ")", True)

        ' Get the value to update with
        '------------------------------
        Dim kOpts As New PromptDoubleOptions(Chr(10) & "DS> Alternate Value:")
        ' Typing Change instead of a number returns Keyword status and leads to the unit picker
        ' branch rather than a conversion.
        kOpts.Keywords.Add("Change")
        Dim kDist = ActEdt.GetDouble(kOpts)

        ' Value from user
        If kDist.Status = PromptStatus.OK Then

            ' Start
            Dim kIns = SupGenDouble.MultiplyBy(kDist.Value, FudgeFactor) & vbCr
            ' The trailing carriage return submits the converted value as if typed and entered, so
            ' it lands as input at whatever prompt is active.
            ActEdt.SendCommand(kIns, False, True, True)

            ' Change
        ElseIf kDist.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then

            ' Keys take the form "N. Name" so that the unit number can be read back from the text
            ' before the first period; the dictionary values are left empty.
            Dim kDictVals As New Generic.Dictionary(Of String, String)
            ' Unitless (0) and the drawing's own unit are left out, since converting to either
            ' would be meaningless.
            For i As Integer = SupGenUnits.UnitMin() To SupGenUnits.UnitMax()
                If i <> 0 And i <> Idx1 Then kDictVals.Add(i.ToString & ". " & SupGenUnits.UnitName(i), "")
            Next

            ' Ask the user to select an alternate unit
            '--------------------------------------------
            Dim kSel = SelectItem("Alternate Unit", kDictVals, False)
            ' A cancelled or empty pick leaves the stored alternate unit unchanged.
            If Not SupExtStrings.IsValid(kSel) Then Exit Sub

            ' Get the indicies
            '---------------------------
            Idx2 = kSel.Substring(0, kSel.IndexOf(".")) ' Index Alternate
            ' Idx2 was just parsed from the text before the first period, so a key starting "6."
            ' gives 6 through implicit string-to-Integer conversion; the factor is recomputed only
            ' to echo it.
            FudgeFactor = SupGenUnits.UnitScale(Idx2, Idx1)
            ActEdt.EchoString("DS> Current (" _
              & SupGenUnits.UnitName(Idx1) & "), Alternate (" & SupGenUnits.UnitName(Idx2) & "), Scale (" & FudgeFactor.ToString & ")", True)
            ' Storing the pick makes it the default alternate for later runs of DS_ALTV.
            RegPutValue("ToolPac", "GenAltUni", "AltSys", Idx2)

        End If

    End Sub

    ''' <summary>
    ''' DS_APPIDLIST selects with group code 0 set to "*", matching any entity type, then echoes
    ''' each object's id followed by the names ObjXdataNamesX returns, with dashed separators.
    ''' </summary>
    <CommandMethod("DS_APPIDLIST")> _
    Public Sub AppIdList()

        ' Prompt the user to select the AutoCAD objects
        Dim kAppIds = AcdApp.PmtGetSelection("DS> Select Objects ...", New Short() {0}, New String() {"*"})

        ' If something was selected
        If kAppIds.Count > 0 Then

            ' Separator
            '-----------
            ActEdt.EchoString(StrDup(40, "-"), True)

            ' Loop thru'
            For Each kAppId As Long In kAppIds

                Dim kXdaId = GenOther.ObjXdataNamesX(kAppId)
                ' When no names come back, only the one-line notice is echoed and no separator
                ' follows it.
                If kXdaId.Count > 0 Then
                    ' Echo the ObjectID
                    ActEdt.EchoString("ObjectID " & kAppId, True)
                    For Each kStr As String In kXdaId
                        ActEdt.EchoString(kStr, True)
                    Next
                    ' Separator
                    '-----------
                    ActEdt.EchoString(StrDup(40, "-"), True)

                Else
                    ActEdt.EchoString("DS> Object has no extended entity data", True)
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' DS_PNTFIL turns each file line with exactly three fields into a DBPoint at (east, north,
    ''' elevation) in model space; all points are committed together at the end.
    ''' </summary>
    <CommandMethod("DS_PNTFIL")> _
    Public Sub PointFile()

        ' Read a user specified text file and convert into points
        ' --------------------------------------------------------

        ' Open the file browser
        Dim kFilDlg As New OpenFileDialog
        ' The four filters share the same extensions and only tell the parser the layout;
        ' FilterIndex is 1-based, so 1 and 3 are comma separated, 2 and 4 space or tab separated,
        ' 1 and 2 list X first, and 3 and 4 list Y first.
        kFilDlg.Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt|Ascii X Y Z File|*.asc;*.csv;*.txt|Ascii Y,X,Z File|*.asc;*.csv;*.txt|Ascii Y X Z File|*.asc;*.csv;*.txt"
        kFilDlg.Title = "Select Data File"

        ' If the user selects an EXISTING file
        If kFilDlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Get the file name
            Dim kVctr As New Vector3d(0, 0, 1)
            Dim kFilSpc = kFilDlg.FileName

            ' Initialize the progress meter
            '--------------------------------------
            ActEdt.ProgressInit("Reading: ", 100L)
            ' ----------------------------------------------
            Dim kDat As Integer = 0
            ' kPerc is the share of the file read so far, and kDat holds the last percentage
            ' reported, so the bar is bumped only when the share grows.
            Dim kPerc As Integer
            ' kNth, kEst and kRes hold the north, east and elevation values of the current line.
            Dim kRes, kNth, kEst As Double
            ' Use the current drawing's database
            Dim kDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

            ' Start a transaction
            '------------------------
            Using kTrs = kDbs.TransactionManager.StartTransaction

                ' Open a table for read
                Dim kTbl As BlockTable
                Dim kTblRec As BlockTableRecord
                ' The block table is only read; just the model space record is opened for write,
                ' because the points are appended there.
                kTbl = kDbs.BlockTableId.GetObject(OpenMode.ForRead)

                ' Open a model space for write
                kTblRec = kTbl(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite)

                ' Read line by line
                Using kRdr As New System.IO.StreamReader(kFilSpc, System.Text.Encoding.Default)

                    ' Peek returns -1 at end of stream, which ends the loop; blank lines still
                    ' pass through and are dropped by the field count check, since splitting an
                    ' empty string gives one field.
                    While kRdr.Peek >= 0
                        ' Read a string
                        Dim kStr = kRdr.ReadLine
                        Dim kLst As New List(Of String)

                        ' Separated string units
                        Select Case kFilDlg.FilterIndex
                            Case 1, 3
                                ' "1.5,2.5,3" gives three fields, while a trailing comma adds an
                                ' empty fourth field and the line is skipped.
                                kLst.AddRange(kStr.Split(","))
                            Case 2, 4
                                ' Replace tabs by spaces
                                kStr = kStr.Replace(vbTab, " ")
                                ' Repair more than one space
                                While kStr.Contains("  ")
                                    ' Collapsing runs of spaces makes "1  2   3" split into
                                    ' exactly three fields; a leading or trailing space still
                                    ' leaves an empty field, making four, so such a line is
                                    ' skipped.
                                    kStr = kStr.Replace("  ", " ")
                                End While
                                kLst.AddRange(kStr.Split(" "))
                        End Select

                        ' Check
                        If kLst.Count = 3 Then

                            ' Get the values
                            ' -------------------
                            Select Case kFilDlg.FilterIndex
                                Case 1, 2
                                    ' In X-first layouts column 0 is east and column 1 is north;
                                    ' the Y-first layouts swap them, and the point is always built
                                    ' as (east, north, elevation).
                                    kNth = CDbl(kLst(1)) ' North
                                    kEst = CDbl(kLst(0)) ' East
                                Case 3, 4
                                    kNth = CDbl(kLst(0))
                                    kEst = CDbl(kLst(1))

                            End Select

                            ' CDbl reads the text with the current culture and throws on a
                            ' non-numeric field such as a header "X,Y,Z"; the exception leaves the
                            ' transaction without Commit, so none of the file's points are kept.
                            kRes = CDbl(kLst(2))
                            ' Add a point
                            '------------------------------
                            Using kPt As New Autodesk.AutoCAD.DatabaseServices.DBPoint(New Autodesk.AutoCAD.Geometry.Point3d(kEst, kNth, kRes))

                                ' Initialize the properties
                                kPt.SetDatabaseDefaults()

                                ' Add the entity
                                kTblRec.AppendEntity(kPt)
                                ' SetDatabaseDefaults gives the point the current layer, colour
                                ' and similar settings, and registering it with the transaction
                                ' ties its fate to Commit.
                                kTrs.AddNewlyCreatedDBObject(kPt, True)

                            End Using

                        End If

                        ' For example, 5,000 of 20,000 bytes gives 25; StreamReader reads ahead
                        ' into a buffer, so Position moves in buffer-sized jumps, and a jump of
                        ' several percent still bumps the bar only once.
                        kPerc = kRdr.BaseStream.Position / kRdr.BaseStream.Length * 100
                        If kPerc > kDat Then ' One Percent Loop
                            ActEdt.ProgressBump() : kDat = kPerc
                        End If
                    End While

                    kRdr.Close()

                End Using

                ' Commit the changes
                kTrs.Commit()

            End Using

            ' Remove the progress bar
            ActEdt.ProgressStop()

        End If

    End Sub

    ''' <summary>
    ''' DS_SVGEXP selects entities of the listed types, asks for a scale factor, writes an SVG whose
    ''' viewBox spans their extents and one element per entity, then aborts its transaction.
    ''' </summary>
    <CommandMethod("DS_SVGEXP")> _
    Public Sub SvgExport()

        ' Export selected DWG objects as SVG

        ' Selected objects to export
        Dim kTypName = "ARC,CIRCLE,ELLIPSE,INSERT,LINE,LWPOLYLINE,MLINE,MTEXT,POINT,POLYLINE,SOLID,SPLINE,TEXT"
        ' A single group 0 filter holding a comma-separated list matches an entity of any of the
        ' listed types.
        Dim kValsVry = New TypedValue(0) {}
        kValsVry.SetValue(New TypedValue(CInt(DxfCode.Start), kTypName), 0)
        Dim kSlcFlt = New SelectionFilter(kValsVry)
        Dim kPmt = ActEdt.GetSelection(kSlcFlt)

        If kPmt.Status <> PromptStatus.OK Then Exit Sub

        ' Drawing scale factor
        Dim kPmtOpt = New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
        ' The default is the scale from the last export whose file was confirmed.
        kPmtOpt.DefaultValue = CDbl(RegGetValue("ToolPac", "ExpSvgFil", "SclFac", 1.0))
        Dim kPmtRes = ActEdt.GetDouble(kPmtOpt)
        If kPmtRes.Status <> PromptStatus.OK Then Exit Sub

        ' At this point use a dialog box to save the file
        Using kSvgDlg = New SaveFileDialog

            ' File type
            kSvgDlg.Filter = "Scalable Vector Graphics (*.svg)|*.svg"
            kSvgDlg.Title = "Specify Graphics File"

            ' When in debug mode
            If Debugger.IsAttached Then
                ' With a debugger attached, the dialog is preset to a fixed file and does not ask
                ' before overwriting it.
                kSvgDlg.OverwritePrompt = False
                kSvgDlg.FileName = "D:\Temp\Test.svg"
            End If

            If kSvgDlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

            ' The scale is stored only after a file is chosen, so cancelling the dialog keeps the
            ' previous default.
            RegPutValue("ToolPac", "ExpSvgFil", "SclFac", kPmtRes.Value)

            ' Open up a stream writer to write the svg file
            Using kSw = New System.IO.StreamWriter(kSvgDlg.FileName, False, System.Text.Encoding.Default)
                ' Start a transaction in the target database
                Using kTrs = ActDbs.TransactionManager.StartTransaction

                    ' Get the drawing extens
                    Dim kXtsDwg = New Extents3d

                    ' Calculate the drawing extents
                    For Each kSetId As ObjectId In kPmt.Value.GetObjectIds
                        ' This first pass unions the geometric extents of all selected entities;
                        ' those extents are the reference for every coordinate written later.
                        Dim kEnt As Entity = kTrs.GetObject(kSetId, OpenMode.ForWrite, False)
                        kXtsDwg.AddExtents(kEnt.GeometricExtents)
                    Next

                    ' Scale down
                    If kPmtRes.Value <> 1 Then

                        ' Get the minimum point
                        Dim kMinPnt = kXtsDwg.MinPoint
                        ' Scaling about the extents' minimum point keeps that corner fixed, so
                        ' scale 2 with minimum (10,10) moves (15,20) to (20,30); the extents are
                        ' rebuilt from the transformed entities, and the transformation lasts only
                        ' until the transaction is aborted after writing.
                        kXtsDwg = New Extents3d

                        ' Process each selected object
                        For Each kSetId As ObjectId In kPmt.Value.GetObjectIds
                            Dim kEnt As Entity = kTrs.GetObject(kSetId, OpenMode.ForWrite, True)
                            kEnt.TransformBy(Matrix3d.Scaling(kPmtRes.Value, kMinPnt))
                            kXtsDwg.AddExtents(kEnt.GeometricExtents)
                        Next

                    End If

                    ' The drawing's dimension
                    ' -------------------------
                    Dim kStr As String

                    ' Write scaled extends
                    '------------------------------
                    kStr = "viewBox='"
                    ' Width and height of the extents are written with three decimals after "0 0",
                    ' so extents from (10,10) to (110,60) give "0 0 100.000 50.000"; element
                    ' coordinates come from RelativeX and RelativeY against the same extents.
                    Dim kScaXts = SupExtExtents3d.ScaledBy(kXtsDwg, 1)
                    kStr &= "0 0 "
                    kStr &= (kScaXts.MaxPoint.X - kScaXts.MinPoint.X).ToString("F3") & " "
                    kStr &= (kScaXts.MaxPoint.Y - kScaXts.MinPoint.Y).ToString("F3") & "'"

                    ' Store Ids in array
                    '-------------------------
                    Dim kLstIds As New List(Of ObjectId)

                    ' Ids are copied so the order can be reversed; SVG paints later elements over
                    ' earlier ones, so entities earlier in the selection set end up drawn on top.
                    For Each kSetId As ObjectId In kPmt.Value.GetObjectIds
                        kLstIds.Add(kSetId)
                    Next

                    ' Process in reverse
                    kLstIds.Reverse()

                    ' Point radius from the point display size
                    '----------------------------------------------------------------------------------
                    Dim kWdtDot As Double = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("PDSIZE") * 0.5 * kPmtRes.Value

                    ' Write header and view box
                    kSw.WriteLine("<?xml version='1.0' encoding='UTF-8' ?>")
                    ' DBPoints are later drawn as circles whose radius is half of PDSIZE times the
                    ' scale, so PDSIZE 2 with scale 10 gives r 10.000.
                    kSw.WriteLine("<svg xmlns='http://www.w3.org/2000/svg' version='1.1' " & kStr & ">")

                    ' Initialize the progress meter
                    '--------------------------------------
                    ActEdt.ProgressInit("Processing:", kPmt.Value.GetObjectIds.Length)

                    For Each kSetId As ObjectId In kLstIds

                        ' Each entity's true colour is turned into HTML RGB text and used as the
                        ' stroke of whatever element it becomes.
                        Dim kEnt As Entity = kTrs.GetObject(kSetId, OpenMode.ForWrite, False)
                        ' Get the entity color
                        Dim kColSvg = SupExtColorSys.ToHtmlRGB(SupExtEntity.TrueColor(kEnt))

                        ' Case labels are .NET class names such as DBText, DBPoint and
                        ' BlockReference, not the DXF names in the filter; LWPOLYLINE arrives as
                        ' Polyline, while MLINE and old-style POLYLINE fall to Case Else.
                        Select Case kEnt.GetType.Name

                            Case "Arc"

                                Dim kArc = CType(kEnt, Arc)

                                ' Arc as XML path
                                kStr = "<path d='"
                                ' The path moves to the start point, then writes A with both
                                ' radii, rotation 0, large-arc flag 1 only when TotalAngle exceeds
                                ' half a turn (270 degrees gives 1), sweep flag 0, and the end
                                ' point.
                                kStr &= "M " & SupExtExtents3d.RelativeX(kXtsDwg, kArc.StartPoint, False).ToString("F3")
                                kStr &= " " & SupExtExtents3d.RelativeY(kXtsDwg, kArc.StartPoint, True).ToString("F3") & " "
                                kStr &= "A " & kArc.Radius.ToString("F3") & " "
                                kStr &= kArc.Radius.ToString("F3") & " "
                                kStr &= "0 " & IIf(kArc.TotalAngle > Math.PI, "1 ", "0 ") & "0 "
                                kStr &= SupExtExtents3d.RelativeX(kXtsDwg, kArc.EndPoint, False).ToString("F3") & " "
                                kStr &= SupExtExtents3d.RelativeY(kXtsDwg, kArc.EndPoint, True).ToString("F3")
                                kStr &= "' stroke='" & kColSvg & "' stroke-width='1' fill='none' />"
                                ' Attributes are built with single quotes and swapped to double
                                ' quotes on output, so every written attribute value is
                                ' double-quoted.
                                kSw.WriteLine(StrDup(2, " ") & kStr.Replace("'", Chr(&H22)))

                            Case "BlockReference"

                                ' The reference is turned into polylines by ToPolylines, and each
                                ' one is written as a member of a single group element.
                                Dim kBlkRef = CType(kEnt, BlockReference)
                                ' Explode the block reference
                                Dim kCrvs = SupExtBlockRef.ToPolylines(kBlkRef)
                                ' Way to start and close the group
                                kSw.WriteLine(StrDup(2, " ") & "<g id=" & Chr(&H22) & SupExtDateTime.DateTimeKey(Nothing) & Chr(&H22) & ">")

                                ' Process each resulting entity
                                For Each kCrv As Polyline In kCrvs

                                    ' Entity as XML polyline
                                    Dim kVrts = SupExtCurve.Points(kCrv)

                                    ' Entity as XML polyline
                                    kStr = IIf(SupExtEntity.IsClosed(kEnt), "<polygon", "<polyline")
                                    ' Polygon or polyline follows IsClosed of the block reference
                                    ' itself, not of each curve, so every member of the group gets
                                    ' the same element type.
                                    kStr &= " points='"
                                    For j = 0 To kVrts.Count - 1
                                        Dim kVrt = kVrts(j)
                                        ' Inside the loop j is always below Count, so this puts a
                                        ' space before every coordinate pair except the first,
                                        ' giving "1.000 2.000 3.000 4.000".
                                        kStr &= IIf(j > 0 And j < kVrts.Count, " ", "")
                                        kStr &= SupExtExtents3d.RelativeX(kXtsDwg, kVrt, False).ToString("F3")
                                        kStr &= " " & SupExtExtents3d.RelativeY(kXtsDwg, kVrt, True).ToString("F3")

                                    Next
                                    kStr &= "' stroke='" & kColSvg & "' stroke-width='1' fill='none' />"
                                    kSw.WriteLine(StrDup(4, " ") & kStr.Replace("'", Chr(&H22)))

                                Next

                                ' Closes the group opened for this block reference.
                                kSw.WriteLine(StrDup(2, " ") & "</g>")

                            Case "Circle"
                                Dim kCrc = CType(kEnt, Circle)
                                ' Circle on XML
                                kStr = "<circle "
                                kStr &= "cx='" & SupExtExtents3d.RelativeX(kXtsDwg, kCrc.Center, False).ToString("F3") & "' "
                                kStr &= "cy='" & SupExtExtents3d.RelativeY(kXtsDwg, kCrc.Center, True).ToString("F3") & "' "
                                ' The radius is written as stored, with no offset; only the centre
                                ' is placed relative to the extents.
                                kStr &= "r='" & kCrc.Radius.ToString("F3") & "' "
                                kStr &= "stroke='" & kColSvg & "' stroke-width='1' fill='none' />"
                                kSw.WriteLine(StrDup(2, " ") & kStr.Replace("'", Chr(&H22)))

                            Case "Ellipse"
                                Dim kElps = CType(kEnt, Ellipse)
                                ' Ellipse as XML ellipse
                                kStr = "<ellipse "
                                kStr &= "cx='" & SupExtExtents3d.RelativeX(kXtsDwg, kElps.Center, False).ToString("F3") & "' "
                                kStr &= "cy='" & SupExtExtents3d.RelativeY(kXtsDwg, kElps.Center, True).ToString("F3") & "' "
                                ' rx takes the major radius when the major axis points more along
                                ' X than along Y, otherwise the minor one; with MajorAxis (3,4),
                                ' |3| is below |4|, so rx is the minor radius and ry the major.
                                kStr &= "rx='" & If(Math.Abs(kElps.MajorAxis.X) >= Math.Abs(kElps.MajorAxis.Y), kElps.MajorRadius, kElps.MinorRadius).ToString("F3") & "' "
                                kStr &= "ry='" & If(Math.Abs(kElps.MajorAxis.X) >= Math.Abs(kElps.MajorAxis.Y), kElps.MinorRadius, kElps.MajorRadius).ToString("F3") & "' "
                                kStr &= "stroke='" & kColSvg & "' stroke-width='1' fill='none' />"
                                kSw.WriteLine(StrDup(2, " ") & kStr.Replace("'", Chr(&H22)))

                            Case "Line"
                                Dim kLin = CType(kEnt, Line)
                                kStr = "<line "
                                ' 2D Line as SVG
                                kStr &= "x1='" & SupExtExtents3d.RelativeX(kXtsDwg, kLin.StartPoint, False).ToString("F3") & "' "
                                kStr &= "y1='" & SupExtExtents3d.RelativeY(kXtsDwg, kLin.StartPoint, True).ToString("F3") & "' "
                                kStr &= "x2='" & SupExtExtents3d.RelativeX(kXtsDwg, kLin.EndPoint, False).ToString("F3") & "' "
                                kStr &= "y2='" & SupExtExtents3d.RelativeY(kXtsDwg, kLin.EndPoint, True).ToString("F3") & "' "
                                ' A line element gets no fill attribute, just the coloured stroke.
                                kStr &= "stroke='" & kColSvg & "' stroke-width='1' />"
                                kSw.WriteLine(StrDup(2, " ") & kStr.Replace("'", Chr(&H22)))

                            ' DBText is first converted to MText, so both text kinds reach
                            ' polylines through the same MText routine.
                            Case "DBText", "MText"

                                Dim kCrvs As List(Of Polyline)
                                If TypeOf kEnt Is MText Then
                                    kCrvs = SupExtText.ToPolylines(CType(kEnt, MText))
                                Else
                                    kCrvs = SupExtText.ToPolylines(SupExtText.ToMtext(CType(kEnt, DBText)))
                                End If


                                ' Way to start and close the group
                                kSw.WriteLine(StrDup(2, " ") & "<g id=" & Chr(&H22) & SupExtDateTime.DateTimeKey(Nothing) & Chr(&H22) & ">")

                                ' Process each resulting entity
                                For Each kCrv As Polyline In kCrvs

                                    ' Entity as XML polyline
                                    Dim kVrts = SupExtCurve.Points(kCrv)

                                    ' Entity as XML polyline
                                    kStr = IIf(SupExtEntity.IsClosed(kEnt), "<polygon", "<polyline")
                                    ' As with blocks, the element type follows IsClosed of the
                                    ' text entity, and the points are space-separated pairs.
                                    kStr &= " points='"
                                    For j = 0 To kVrts.Count - 1
                                        Dim kVrt = kVrts(j)
                                        kStr &= IIf(j > 0 And j < kVrts.Count, " ", "")
                                        kStr &= SupExtExtents3d.RelativeX(kXtsDwg, kVrt, False).ToString("F3")
                                        kStr &= " " & SupExtExtents3d.RelativeY(kXtsDwg, kVrt, True).ToString("F3")

                                    Next
                                    kStr &= "' stroke='" & kColSvg & "' stroke-width='1' fill='none' />"
                                    kSw.WriteLine(StrDup(4, " ") & kStr.Replace("'", Chr(&H22)))

                                Next

                                kSw.WriteLine(StrDup(2, " ") & "</g>")

                            Case "DBPoint"

                                Dim kPt = CType(kEnt, DBPoint)
                                ' Point as XML circle
                                kStr = "<circle "
                                kStr &= "cx='" & SupExtExtents3d.RelativeX(kXtsDwg, kPt.Position, False).ToString("F3") & "' "
                                kStr &= "cy='" & SupExtExtents3d.RelativeY(kXtsDwg, kPt.Position, True).ToString("F3") & "' "
                                ' The point's radius is the PDSIZE-based value computed once
                                ' before the loop, so all points share one size.
                                kStr &= "r='" & kWdtDot.ToString("F3") & "' "
                                kStr &= "stroke='" & kColSvg & "' stroke-width='1' fill='none' />"
                                kSw.WriteLine(StrDup(2, " ") & kStr.Replace("'", Chr(&H22)))

                            Case "Polyline"

                                Dim kPln = CType(kEnt, Polyline)
                                ' When HasBulges reports bulges in the vertex data, the polyline
                                ' is written as a path of L and A commands; otherwise it becomes a
                                ' polyline or polygon from its points.
                                Dim kVss = SupExtFigures.GetData(kEnt)

                                If Vertex3dList.HasBulges(kVss) Then

                                    ' Close a closed polyline back to its start
                                    If kPln.Closed Then kVss.Add(kVss(0))
                                    ' A closed polyline gets its first vertex appended so the loop
                                    ' also draws the closing segment with the last vertex's bulge;
                                    ' kLstBlg holds the previous vertex's bulge, which governs the
                                    ' segment from that vertex to the next.
                                    Dim kLstBlg As Double = 0

                                    ' Open the SVG path
                                    kStr = "<path d='"

                                    ' Thicknes
                                    Dim kThk = System.Math.Max(kPln.ConstantWidth * kPmtRes.Value * 0.1, 1)

                                    ' Add start point
                                    kStr &= "M "
                                    kStr &= SupExtExtents3d.RelativeX(kXtsDwg, kVss(0).Point, False).ToString("F3") & " "
                                    kStr &= SupExtExtents3d.RelativeY(kXtsDwg, kVss(0).Point, True).ToString("F3") & " "

                                    ' Each vertex after the first ends one segment: a straight L
                                    ' when the previous bulge is 0, otherwise an A arc.
                                    For j = 1 To kVss.Count - 1

                                        Dim kVrt = kVss(j)
                                        Dim kChd As Double

                                        If kLstBlg = 0 Then

                                            ' Create a path with a line
                                            kStr &= "L "
                                            kStr &= SupExtExtents3d.RelativeX(kXtsDwg, kVrt.Point, False).ToString("F3") & " "
                                            kStr &= SupExtExtents3d.RelativeY(kXtsDwg, kVrt.Point, True).ToString("F3")

                                        Else

                                            kChd = System.Math.Abs(kLstBlg)
                                            ' A bulge is the tangent of a quarter of the included
                                            ' angle, so 2*atan(|bulge|) is half the angle and
                                            ' radius = half chord / sin(half angle); bulge 1 with
                                            ' chord 10 gives 45 degrees doubled to 90, sin 1,
                                            ' radius 5, a semicircle.
                                            kChd = SupExtPoint3d.DistanceTo(kVss(j - 1).Point, kVss(j).Point, False) / 2 / Math.Sin(Math.Atan(Math.Abs(kChd)) * 2)
                                            kChd = System.Math.Abs(kChd)

                                            kStr &= "A " & kChd.ToString("F3") & " " & kChd.ToString("F3") & " "
                                            ' The large-arc flag is written as 0; the sweep flag
                                            ' is 0 for a positive (counterclockwise) bulge and 1
                                            ' for a negative one.
                                            kStr &= "0 0 " & IIf(kLstBlg > 0, "0 ", "1 ")
                                            kStr &= SupExtExtents3d.RelativeX(kXtsDwg, kVrt.Point, False).ToString("F3") & " "
                                            kStr &= SupExtExtents3d.RelativeY(kXtsDwg, kVrt.Point, True).ToString("F3")

                                        End If

                                        ' Space if not the last segment
                                        kStr &= IIf(j < kVss.Count - 1, " ", "")

                                        ' Bring the new bulge
                                        kLstBlg = kVrt.Bulge

                                    Next

                                    ' Close the path
                                    '-----------------
                                    kStr &= IIf(kPln.Closed, " Z", "")

                                    ' Stroke width is ConstantWidth times scale times 0.1 with a
                                    ' floor of 1, so width 20 at scale 1 gives 2.0 and width 0
                                    ' gives 1.0.
                                    kStr &= "' stroke='" & kColSvg & "' stroke-width='" & kThk.ToString("F1") & "' fill='none' />"
                                    kSw.WriteLine(StrDup(2, " ") & kStr.Replace("'", Chr(&H22)))

                                Else

                                    ' Entity as XML polyline
                                    Dim kPts = SupExtEntity.Points(kEnt, 0)

                                    ' Entity as XML polyline
                                    kStr = IIf(SupExtEntity.IsClosed(kEnt), "<polygon", "<polyline")
                                    ' Without bulges the vertices come from Points with 0 as the
                                    ' second argument, written as a polygon when the polyline is
                                    ' closed.
                                    kStr &= " points='"
                                    For j = 0 To kPts.Count - 1
                                        Dim kPt = kPts(j)
                                        kStr &= IIf(j > 0 And j < kPts.Count, " ", "")
                                        kStr &= SupExtExtents3d.RelativeX(kXtsDwg, kPt, False).ToString("F3")
                                        kStr &= " " & SupExtExtents3d.RelativeY(kXtsDwg, kPt, True).ToString("F3")
                                    Next
                                    kStr &= "' stroke='" & kColSvg & "' stroke-width='1' fill='none' />"
                                    kSw.WriteLine(StrDup(2, " ") & kStr.Replace("'", Chr(&H22)))
                                End If

                            ' A solid becomes a polygon filled with the same colour as its stroke.
                            Case "Solid"

                                ' Entity as XML polygon
                                Dim kVrts = SupExtEntity.Points(kEnt, 0)

                                ' Entity as XML polygon
                                kStr = "<polygon points='"
                                For j = 0 To kVrts.Count - 1
                                    Dim kVrt = kVrts(j)
                                    kStr &= IIf(j > 0 And j < kVrts.Count, " ", "")
                                    kStr &= SupExtExtents3d.RelativeX(kXtsDwg, kVrt, False).ToString("F3")
                                    kStr &= " " & SupExtExtents3d.RelativeY(kXtsDwg, kVrt, True).ToString("F3")

                                Next
                                kStr &= "' stroke='" & kColSvg & "' stroke-width='1' fill='" & kColSvg & "' />"
                                kSw.WriteLine(StrDup(2, " ") & kStr.Replace("'", Chr(&H22)))

                            Case "Spline"

                                Dim kSpl = CType(kEnt, Spline)
                                ' A spline's points are fetched with the scale factor as the
                                ' second argument, where the other cases pass 0.
                                Dim kVrts = SupExtEntity.Points(kSpl, kPmtRes.Value)

                                kStr = IIf(SupExtEntity.IsClosed(kEnt), "<polygon", "<polyline")
                                kStr &= " points='"
                                For j = 0 To kVrts.Count - 1
                                    Dim kVrt = kVrts(j)
                                    kStr &= IIf(j > 0 And j < kVrts.Count, " ", "")
                                    kStr &= SupExtExtents3d.RelativeX(kXtsDwg, kVrt, False).ToString("F3")
                                    kStr &= " " & SupExtExtents3d.RelativeY(kXtsDwg, kVrt, True).ToString("F3")
                                Next
                                kStr &= "' stroke='" & kColSvg & "' stroke-width='1' fill='none' />"
                                kSw.WriteLine(StrDup(2, " ") & kStr.Replace("'", Chr(&H22)))

                            ' Remaining filtered types, such as MLINE and old-style polylines, are
                            ' written through their points as a polyline or polygon.
                            Case Else
                                ' Entity as XML polyline
                                Dim kVrts = SupExtEntity.Points(kEnt, 0)

                                kStr = IIf(SupExtEntity.IsClosed(kEnt), "<polygon", "<polyline")
                                kStr &= " points='"
                                For j = 0 To kVrts.Count - 1
                                    Dim kVrt = kVrts(j)
                                    kStr &= IIf(j > 0 And j < kVrts.Count, " ", "")
                                    kStr &= SupExtExtents3d.RelativeX(kXtsDwg, kVrt, False).ToString("F3")
                                    kStr &= " " & SupExtExtents3d.RelativeY(kXtsDwg, kVrt, True).ToString("F3")
                                Next
                                kStr &= "' stroke='" & kColSvg & "' stroke-width='1' fill='none' />"
                                kSw.WriteLine(StrDup(2, " ") & kStr.Replace("'", Chr(&H22)))

                        End Select

                        ' Bump the progress bar
                        ActEdt.ProgressBump()

                    Next

                    ' Remove the progress bar
                    ActEdt.ProgressStop()
                    ' Rollback references
                    kTrs.Abort()

                End Using
                ' Closing way
                kSw.WriteLine("</svg>")
                ' The closing tag is written only after the transaction has been aborted and
                ' disposed, then Close flushes the file before the writer is disposed.
                kSw.Close()

            End Using

        End Using

    End Sub

End Module
