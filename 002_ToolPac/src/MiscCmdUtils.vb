' Holds four drawing tools. The first converts a typed value from the drawing's INSUNITS unit into
' a stored alternate unit. The second lists the extended-data names on selected objects. The third
' imports points from an ASCII coordinate file into model space. The fourth exports selected
' entities to an SVG file. Each tool works on the active drawing and editor, and the alternate
' unit and the SVG scale factor persist between runs through SupExtRegistry values under ToolPac.
' The point import and the SVG export each run inside one transaction: the import commits it once
' the whole file is read, while the export aborts it, so the temporary scaling done for export
' never reaches the drawing.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput

Imports icadApp = IntelliCAD.ApplicationServices.Core.Application

Imports System.Text

Public Module MiscCmdUtils

    ''' <summary>
    ''' Works only when INSUNITS is non-zero; otherwise it just reports that the drawing is
    ''' unitless. The user either types a value, which is multiplied by the scale and sent to the
    ''' editor, or picks the Change keyword to choose and store a different alternate unit. Picking
    ''' Change does not then ask for a value.
    ''' </summary>
    Public Sub AltUnits()
        SetCommandHelp(ActEdt, "Toggle Alternate Units (Imperial/Metric)")

        'CurDwgUnits Notes:
        '       0) UnitlessSet:     [ INSUNITS=0 ]
        '       1) dimLunits:       2=INCH       16=FRACTIONALINCH
        '       2) dimAunits:       4=DEGREES    2=MINUTES/SECONDS
        '       3) LinearUnits:     2=DECIMAL    6 =ENGINERRING
        '       4) UnitOfMeasure:   2=US FEET    INSUNITS=2 
        '                           6=METERS     INSUNITS=6      <SysVariable> 
        '       5) LengthUnit:      0=INCH/FOOT  1=DECIMAL      <SysVariable> 
        '       6) AngleUnit:       0=DEGREES    3=GRADS        <SysVariable>
        ' 
        '       US:     4-2-2-2 / 4-2-0-0
        '       METRIC: 6-6-2-2 / 6-1-0-0
        '
        'A dimLunits or dimAunits setting should control report format.
        '       For metric drawings    (LinearUnits=6  & UnitOfMeasure=6 & LengthUnit=1)
        '       For 'metric' angles    (LinearUnits=UoM & AngleUnit=3)

        Dim cur As Integer = SupExtDatabase.ActDbs().Insunits
        If Not (cur = 0) Then
            ' Default alternate is Meters when the drawing is in Feet, and Feet for every other
            ' unit, so a drawing in inches defaults to Feet, not Meters. IIf evaluates both
            ' branches, which is harmless here because both are constants.
            Dim ReportUnits As Integer = CInt(IIf(cur = UnitsValue.Feet, UnitsValue.Meters, UnitsValue.Feet))
            ' A value stored by an earlier Change overrides the default; ReportUnits is only the
            ' fallback used when the registry holds no value.
            Dim ALT As Integer = CInt(SupExtRegistry.RegGetValue("ToolPac", "GenAltUni", "AltSys", ReportUnits))
            ' Factor between the alternate and the current unit. The typed value is multiplied by
            ' it, so it must be recomputed whenever ALT changes, as the Change branch does.
            Dim AltScale As Double = SupGenUnits.UnitScale(ALT, cur)

            SupExtEditor.EchoString(ActEdt, "DS> Current (" & SupGenUnits.UnitName(CType(cur, SupGenUnits.UnitEnum)) & "), " & _
                              "Alternate (" & SupGenUnits.UnitName(CType(ALT, SupGenUnits.UnitEnum)) & "), " & _
                              "Scale (" & AltScale.ToString & ")", True)

            ' The Change keyword makes GetDouble return Keyword status instead of a number, which
            ' selects the second branch below.
            Dim AltOpt As New PromptDoubleOptions(vbLf & "DS> Alternate Value:")
            AltOpt.Keywords.Add("Change")

            Dim AltRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(AltOpt)
            If (AltRes.Status = PromptStatus.OK) Then
                ' The product text ends in a carriage return, so the editor receives it like a
                ' typed value followed by Enter. With factor s and input 10, the text sent is
                ' MultiplyBy(10, s) followed by vbCr.
                Dim AltStr As String = SupGenDouble.MultiplyBy(AltRes.Value, AltScale) & vbCr
                SupExtEditor.SendCommand(ActEdt, AltStr, False, True, True)
            ElseIf (AltRes.Status = PromptStatus.Keyword) Then 'CHANGE SELECTED
                Dim Units_Kvl As New Dictionary(Of String, String)
                ' Offers every unit code from UnitMin to UnitMax except 0 (unitless) and the
                ' current unit. Keys have the form "code. name" so the code can be read back from
                ' the chosen key; values stay empty because only keys are shown.
                For i As Integer = UnitMin() To UnitMax()
                    If (i <> 0 And i <> cur) Then Units_Kvl.Add(i.ToString & ". " & SupGenUnits.UnitName(CType(i, SupGenUnits.UnitEnum)), "")
                Next i
                ' A cancelled or empty choice fails IsValid, and the stored alternate is then left
                ' unchanged.
                Dim SUnits As String = GenSelectMod.SelectItem("Alternate Unit", Units_Kvl, False)

                If IsValid(SUnits) Then
                    ' The code is the text before the first dot: "6. Meters" gives 6.
                    ALT = CInt(SUnits.Substring(0, SUnits.IndexOf(".")))
                    AltScale = SupGenUnits.UnitScale(ALT, cur)
                    SupExtEditor.EchoString(ActEdt, "DS> Current (" & SupGenUnits.UnitName(CType(cur, SupGenUnits.UnitEnum)) & "), " & _
                                      "Alternate (" & SupGenUnits.UnitName(CType(ALT, SupGenUnits.UnitEnum)) & "), " & _
                                      "Scale (" & AltScale.ToString & ")", True)
                    ' Stored only after a valid choice, so later runs start from this unit instead
                    ' of the Feet/Meters default.
                    SupExtRegistry.RegPutValue("ToolPac", "GenAltUni", "AltSys", ALT)
                End If
            End If
        Else
            ' INSUNITS 0 has no scale to any other unit, so no conversion is offered.
            SupExtEditor.EchoString(ActEdt, vbLf & "DS> Current Drawing is Unitless (INSUNITS=0) !!!", True)
        End If 'UnitOfMeasure = txt: INSUNITS=0
    End Sub

    ''' <summary>
    ''' The user selects objects, and for each object with extended data the routine echoes its ID
    ''' and the names returned by ObjXdataNamesX, then a dash rule. Objects without extended data
    ''' get a single notice line instead.
    ''' </summary>
    Public Sub AppIdList()
        'Retrieve & Review Object Data Names
        '===================================================
        Dim sTypes(0) As Short
        Dim sValues(0) As String
        ' Filter on DXF code 0 (entity type) with the wildcard "*", so entities of any type can be
        ' selected.
        sTypes(0) = CInt(Fix(DxfCode.Start))
        sValues(0) = "*"
        'Get Objects
        Dim ModObjectIDs As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Objects ...", sTypes, sValues)

        Dim XdataXNames As List(Of String)
        ' An empty selection prints nothing, not even the first rule.
        If ModObjectIDs.Count > 0 Then
            ' Forty-dash separator, echoed once before the list and again after each object's
            ' names.
            Dim linea As String = StrDup(40, "-")
            SupExtEditor.EchoString(ActEdt, linea, True)
            For Each kvItem As Long In ModObjectIDs
                XdataXNames = ObjXdataNamesX(kvItem)

                If XdataXNames.Count > 0 Then
                    SupExtEditor.EchoString(ActEdt, "ObjectID " & kvItem.ToString, True)
                    For Each xName As String In XdataXNames
                        SupExtEditor.EchoString(ActEdt, xName, True)
                    Next
                    SupExtEditor.EchoString(ActEdt, linea, True)
                Else
                    SupExtEditor.EchoString(ActEdt, "DS> Object has no extended entity data", True)
                End If
            Next
        End If
    End Sub 'END AppIdList

    ''' <summary>
    ''' Reads an ASCII coordinate file and adds one DBPoint to model space for each line that yields
    ''' exactly three fields. The filter entry the user picks, not the file contents, decides both
    ''' the separator and whether the first field is X or Y.
    ''' </summary>
    Public Sub PointFile()
        Dim dlg As New OpenFileDialog()

        ' All four entries share the same extensions and differ only in meaning. FilterIndex is
        ' 1-based and is tested below: 1 is comma X,Y,Z; 2 is space X Y Z; 3 is comma Y,X,Z; 4 is
        ' space Y X Z.
        dlg.Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt|" _
                   + "Ascii X Y Z File|*.asc;*.csv;*.txt|" _
                   + "Ascii Y,X,Z File|*.asc;*.csv;*.txt|" _
                   + "Ascii Y X Z File|*.asc;*.csv;*.txt"
        dlg.Title = "Select Data File"

        ' i is the percentage of the file read so far and Ystart is the last percentage that
        ' bumped the progress bar; both start at 0.
        Dim i, Ystart As Integer
        Dim px, py As Double
        If (dlg.ShowDialog() = DialogResult.OK) Then
            Dim xNorm As New Vector3d(0.0, 0.0, 1.0)
            Dim pz As Double
            Dim chiave As String = dlg.FileName

            ' One hundred steps, matching the whole-percent values computed from the stream
            ' position below.
            SupExtEditor.ProgressInit(ActEdt, "Reading: ", 100)

            Dim Adb As Database = icadApp.DocumentManager.MdiActiveDocument.Database
            Using Ats As Transaction = Adb.TransactionManager.StartTransaction()
                Dim bTbl As BlockTable = Adb.BlockTableId.GetObject(OpenMode.ForRead)
                ' Model space is opened for write so that each new point can be appended to it.
                Dim bTblRcd As BlockTableRecord = bTbl.Item(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite)
                Using stream As System.IO.StreamReader = New System.IO.StreamReader(chiave, System.Text.Encoding.Default)

                    ' Peek returns -1 at the end of the stream, so an empty file never enters the
                    ' loop and the percentage division below never runs with a zero length.
                    While stream.Peek() >= 0
                        Dim Stringa As String = stream.ReadLine()
                        Dim StringArr As New List(Of String)
                        Select Case dlg.FilterIndex
                            Case 1, 3 : StringArr.AddRange(Stringa.Split(","c))
                            Case 2, 4
                                ' Tabs become spaces and runs of spaces collapse to one, so "1",
                                ' two tabs, "2", three spaces, "3" splits into exactly three
                                ' fields.
                                Stringa = Stringa.Replace(vbTab, " ")
                                Do While Stringa.Contains("  ")
                                    Stringa = Stringa.Replace("  ", " ")
                                Loop
                                StringArr.AddRange(Stringa.Split(" "c))
                        End Select '(dlg.FilterIndex)

                        ' A line that does not give exactly three fields, such as a header or a
                        ' blank line, is skipped without error. A blank line splits into a single
                        ' empty field.
                        If StringArr.Count = 3 Then
                            Select Case dlg.FilterIndex
                                ' Entries 1 and 2 read X first; entries 3 and 4 swap the first two
                                ' fields so that Y comes first.
                                Case 1, 2 : py = CDbl(StringArr(1)) : px = CDbl(StringArr(0))
                                Case 3, 4 : py = CDbl(StringArr(0)) : px = CDbl(StringArr(1))
                            End Select
                            ' Z is always the third field. CDbl parses with the current culture,
                            ' and a field it cannot parse throws. Commit is then never reached, so
                            ' disposing the transaction discards every point added so far.
                            pz = CDbl(StringArr(2))

                            Using oDBpt As New DBPoint(New Point3d(px, py, pz))
                                ' Gives the point the database's current default properties, such
                                ' as layer and color.
                                oDBpt.SetDatabaseDefaults()
                                bTblRcd.AppendEntity(oDBpt)
                                ' Registers the new point with the transaction so it is kept when
                                ' the transaction commits.
                                Ats.AddNewlyCreatedDBObject(oDBpt, True)
                            End Using

                        End If

                        ' Percentage of bytes consumed. The reader fills its buffer in blocks, so
                        ' Position advances in jumps and can reach 100 before the last lines are
                        ' processed.
                        i = CInt(stream.BaseStream.Position / stream.BaseStream.Length * 100)
                        ' The bar is bumped only when the percentage rises, and only once per
                        ' rise: a jump from 3 to 7 percent gives one bump, so the bar may take
                        ' fewer than 100 steps.
                        If i > Ystart Then
                            SupExtEditor.ProgressBump(ActEdt)
                            Ystart = i
                        End If
                    End While

                    stream.Close()
                End Using
                ' Commits only after the whole file is read, so all points from the file are added
                ' to the drawing together.
                Ats.Commit()
            End Using
            SupExtEditor.ProgressStop(ActEdt)
        End If
    End Sub

    ''' <summary>
    ''' Writes the selected entities to an SVG file, optionally scaled first. The scaling is applied
    ''' to the drawing entities themselves inside a transaction that is aborted at the end, so only
    ''' the SVG sees the scaled geometry.
    ''' </summary>
    Public Sub SvgExport()
        'http://www.w3.org/Graphics/SVG/
        '-------------------------------------------------------------------------------
        'User Selects Drawing Entities
        '-------------------------------------------------------------------------------
        Dim filTyps(0) As TypedValue
        ' DXF type names map to the class names used below: INSERT becomes BlockReference, TEXT
        ' becomes DBText, POINT becomes DBPoint and LWPOLYLINE becomes Polyline. POLYLINE (2D/3D)
        ' and MLINE have no Case of their own and reach Case Else.
        Dim filStr As String = "ARC,CIRCLE,ELLIPSE,INSERT,LINE,LWPOLYLINE,MLINE,MTEXT,POINT,POLYLINE,SOLID,SPLINE,TEXT"
        filTyps.SetValue(New TypedValue(DxfCode.Start, filStr), 0)
        Dim selFilter As New SelectionFilter(filTyps)
        Dim oPrs As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(selFilter)
        If oPrs.Status = PromptStatus.OK Then
            '-------------------------------------------------------------------------------
            'Prompt User for Scale Factor
            '-------------------------------------------------------------------------------
            Dim sfUserOptions As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
            ' The last used scale factor is the default, or 1.0 when none is stored.
            sfUserOptions.DefaultValue = CDbl(SupExtRegistry.RegGetValue("ToolPac", "ExpSvgFil", "SclFac", 1.0))
            Dim sfUserResult As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(sfUserOptions)
            If (sfUserResult.Status = PromptStatus.OK) Then
                Using fileDialog As New SaveFileDialog()
                    fileDialog.Filter = "Scalable Vector Graphics (*.svg)|*.svg"
                    fileDialog.Title = "Specify Graphics File"
                    ' Under a debugger the dialog starts on a fixed path with overwrite prompting
                    ' off, so repeated test runs overwrite the same file without asking.
                    If System.Diagnostics.Debugger.IsAttached Then
                        fileDialog.OverwritePrompt = False
                        fileDialog.FileName = "D:\Temp\Test.svg"
                    End If
                    If (fileDialog.ShowDialog() = DialogResult.OK) Then
                        ' The scale is remembered only after a file is chosen; cancelling either
                        ' prompt keeps the stored value.
                        SupExtRegistry.RegPutValue("ToolPac", "ExpSvgFil", "SclFac", sfUserResult.Value)
                        '-------------------------------------------------------------------------------
                        'Save to an SVG File & Scale
                        '-------------------------------------------------------------------------------
                        Using File_Stream As New IO.StreamWriter(fileDialog.FileName, False, Text.Encoding.Default)
                            Using inTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                '-------------------------------------------------------------------------------
                                'Acquire Drawing Extents & Feed SVG ViewBox Information
                                '-------------------------------------------------------------------------------
                                Dim graficExt, viewbounds As Extents3d
                                ' Starts empty, and AddExtents grows it to cover every selected
                                ' entity.
                                graficExt = New Extents3d
                                For Each ObjecId As ObjectId In oPrs.Value.GetObjectIds()
                                    Dim adsEnti As Entity = CType(inTrans.GetObject(ObjecId, OpenMode.ForWrite, False), Entity)
                                    graficExt.AddExtents(adsEnti.GeometricExtents)
                                Next
                                ' Scaling about the minimum corner keeps that corner fixed: with
                                ' factor 2, min (10,10) and a line ending at (20,10), the end
                                ' moves to (30,10). The extents are then rebuilt from the scaled
                                ' entities, so every later coordinate and the viewBox use the
                                ' scaled sizes.
                                If Not sfUserResult.Value = 1.0 Then
                                    Dim baspunt As Point3d = graficExt.MinPoint()
                                    graficExt = New Extents3d()
                                    For Each ObjecId As ObjectId In oPrs.Value.GetObjectIds()
                                        Dim adsEnti As Entity = CType(inTrans.GetObject(ObjecId, OpenMode.ForWrite, True), Entity)
                                        ' This changes the entities in the drawing database; only
                                        ' the Abort at the end of the transaction undoes it.
                                        adsEnti.TransformBy(Matrix3d.Scaling(sfUserResult.Value, baspunt))
                                        graficExt.AddExtents(adsEnti.GeometricExtents)
                                    Next
                                End If
                                ' The viewBox starts at 0 0 and spans the width and height of the
                                ' extents; all coordinates are then written through
                                ' RelativeX/RelativeY against those same extents. Extents from
                                ' (100,50) to (400,250) give viewBox='0 0 300.000 200.000'.
                                Dim viewBox As String = "viewBox='"
                                viewbounds = SupExtExtents3d.ScaledBy(graficExt, 1.0)
                                viewBox &= "0 "
                                viewBox &= "0 "
                                viewBox &= (viewbounds.MaxPoint.X - viewbounds.MinPoint.X).ToString("F3") & " "
                                viewBox &= (viewbounds.MaxPoint.Y - viewbounds.MinPoint.Y).ToString("F3") & "'"
                                '-------------------------------------------------------------------------------
                                'Order the Entities List
                                '-------------------------------------------------------------------------------
                                Dim osOrdered As New List(Of ObjectId)
                                For Each osElement As ObjectId In oPrs.Value.GetObjectIds
                                    osOrdered.Add(osElement)
                                Next
                                ' SVG paints later elements over earlier ones, so reversing the
                                ' order writes the first selected entity last and puts it on top.
                                osOrdered.Reverse()
                                '-------------------------------------------------------------------------------
                                'Adjust PdSize to Scale
                                '-------------------------------------------------------------------------------
                                Dim PDSIZE As Double = (icadApp.GetSystemVariable("PDSIZE") * 0.5) * sfUserResult.Value
                                '-------------------------------------------------------------------------------
                                'SVG Header Settings: see http://www.w3.org/Graphics/SVG/
                                '-------------------------------------------------------------------------------
                                File_Stream.WriteLine("<?xml version='1.0' encoding='UTF-8' ?>")
                                ' Only viewBox sizes the drawing; no width or height attribute is
                                ' written.
                                File_Stream.WriteLine("<svg xmlns='http://www.w3.org/2000/svg' version='1.1' " + viewBox + ">")
                                '-------------------------------------------------------------------------------
                                'Loop Through Objects and Send to Write-to-SVG-File Functions by Type
                                '-------------------------------------------------------------------------------
                                SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing:", oPrs.Value.GetObjectIds().Length)
                                For Each oBjeId As ObjectId In osOrdered
                                    Dim adsEnti As Entity = CType(inTrans.GetObject(oBjeId, OpenMode.ForWrite, False), Entity)
                                    ' Entity color as an HTML RGB string, used for the stroke of
                                    ' every element and also for the fill of solids.
                                    Dim scolor As String = SupExtColorSys.ToHtmlRGB(SupExtEntity.TrueColor(adsEnti))
                                    ' Dispatches on the runtime class name, so any class whose
                                    ' name is not listed falls to Case Else.
                                    Select Case adsEnti.GetType.Name
                                        ' Written as an SVG elliptical-arc path: move to the start
                                        ' point, then "A r r 0 large sweep end". The large-arc
                                        ' flag is 1 when TotalAngle exceeds pi, so a 270-degree
                                        ' arc (4.712 rad) gives 1 and a 90-degree arc gives 0; the
                                        ' sweep flag is always 0.
                                        Case "Arc" : Dim arcEnt As Arc = CType(adsEnti, Arc)
                                            Dim ExportStr As String = "<path d='"
                                            ExportStr &= "M " & SupExtExtents3d.RelativeX(graficExt, arcEnt.StartPoint, False).ToString("F3")
                                            ExportStr &= " " & SupExtExtents3d.RelativeY(graficExt, arcEnt.StartPoint, True).ToString("F3") & " "
                                            ExportStr &= "A "
                                            ExportStr &= arcEnt.Radius.ToString("F3") & " "
                                            ExportStr &= arcEnt.Radius.ToString("F3") & " "
                                            ExportStr &= "0 " & CStr(IIf(arcEnt.TotalAngle > Math.PI, "1 ", "0 ")) & "0 "
                                            ExportStr &= SupExtExtents3d.RelativeX(graficExt, arcEnt.EndPoint, False).ToString("F3") & " "
                                            ExportStr &= SupExtExtents3d.RelativeY(graficExt, arcEnt.EndPoint, True).ToString("F3")
                                            ExportStr &= "' stroke='" & scolor & "' stroke-width='1' fill='none' />"
                                            ' Attributes are built with single quotes and turned
                                            ' into double quotes when written; each top-level
                                            ' element is indented two spaces.
                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & ExportStr.Replace("'"c, """"c))
                                        Case "BlockReference" : Dim inst As BlockReference = CType(adsEnti, BlockReference)
                                            ' The block is flattened into polylines and written as
                                            ' one group. Each polyline becomes a polygon when
                                            ' closed and a polyline otherwise, indented four
                                            ' spaces inside the group.
                                            Dim OCSPolyline As List(Of Polyline) = SupExtBlockRef.ToPolylines(inst)
                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & "<g id=""" & SupExtDateTime.DateTimeKey(Nothing) & """>")
                                            For Each CAD_Polyline As Polyline In OCSPolyline
                                                Dim Pnt3d As List(Of Point3d) = SupExtCurve.Points(CAD_Polyline)
                                                Dim ExportStr As String = CStr(IIf(SupExtEntity.IsClosed(CAD_Polyline), "<polygon", "<polyline"))
                                                ExportStr &= " points='"
                                                For j As Integer = 0 To Pnt3d.Count - 1
                                                    Dim Pnt As Point3d = Pnt3d(j)
                                                    ' j < Pnt3d.Count always holds inside the loop, so a
                                                    ' space goes before every pair but the first: three
                                                    ' points give "x0 y0 x1 y1 x2 y2".
                                                    ExportStr &= CStr(IIf(j > 0 And j < Pnt3d.Count, " ", "")) _
                                                              & SupExtExtents3d.RelativeX(graficExt, Pnt, False).ToString("F3") & " " _
                                                              & SupExtExtents3d.RelativeY(graficExt, Pnt, True).ToString("F3")
                                                Next
                                                ExportStr &= "' stroke='" & scolor & "' stroke-width='1' fill='none' />"
                                                File_Stream.WriteLine(Strings.StrDup(4, " ") & ExportStr.Replace("'"c, """"c))
                                            Next 'CAD_Polyline

                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & "</g>")

                                        ' The radius is written as stored; any scaling has already
                                        ' been applied to the entity.
                                        Case "Circle" : Dim circ As Circle = CType(adsEnti, Circle)
                                            Dim ExportStr As String = "<circle "
                                            ExportStr &= "cx='" & SupExtExtents3d.RelativeX(graficExt, circ.Center, False).ToString("F3") & "' "
                                            ExportStr &= "cy='" & SupExtExtents3d.RelativeY(graficExt, circ.Center, True).ToString("F3") & "' "
                                            ExportStr &= "r='" & circ.Radius.ToString("F3") & "' "
                                            ExportStr &= "stroke='" & scolor & "' stroke-width='1' fill='none' />"
                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & ExportStr.Replace("'"c, """"c))

                                        ' Written as an SVG ellipse with the major radius as rx
                                        ' and the minor radius as ry, then rotated about its own
                                        ' relative center.
                                        Case "Ellipse" : Dim elli As Ellipse = CType(adsEnti, Ellipse)
                                            Dim ExportStr As String = "<ellipse "
                                            ExportStr &= "cx='" & SupExtExtents3d.RelativeX(graficExt, elli.Center, False).ToString("F3") & "' "
                                            ExportStr &= "cy='" & SupExtExtents3d.RelativeY(graficExt, elli.Center, True).ToString("F3") & "' "
                                            ExportStr &= "rx='" & elli.MajorRadius.ToString("F3") & "' "
                                            ExportStr &= "ry='" & elli.MinorRadius.ToString("F3") & "' "
                                            ' The rotation is the major axis angle in degrees,
                                            ' negated: a major axis along (0,1) gives atan2 = 90,
                                            ' so rotate(-90.000 cx cy).
                                            ExportStr &= "transform='rotate(" & (-Math.Atan2(elli.MajorAxis.Y, elli.MajorAxis.X) * 180.0 / Math.PI).ToString("F3") & " " & SupExtExtents3d.RelativeX(graficExt, elli.Center, False).ToString("F3") & " " & SupExtExtents3d.RelativeY(graficExt, elli.Center, True).ToString("F3") & ")' "
                                            ExportStr &= "stroke='" & scolor & "' stroke-width='1' fill='none' />"
                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & ExportStr.Replace("'"c, """"c))

                                        ' Written without a fill attribute, unlike the closed
                                        ' shapes.
                                        Case "Line" : Dim lina As Line = CType(adsEnti, Line)

                                            Dim ExportStr As String = "<line "
                                            ExportStr &= "x1='" & SupExtExtents3d.RelativeX(graficExt, lina.StartPoint, False).ToString("F3") & "' "
                                            ExportStr &= "y1='" & SupExtExtents3d.RelativeY(graficExt, lina.StartPoint, True).ToString("F3") & "' "
                                            ExportStr &= "x2='" & SupExtExtents3d.RelativeX(graficExt, lina.EndPoint, False).ToString("F3") & "' "
                                            ExportStr &= "y2='" & SupExtExtents3d.RelativeY(graficExt, lina.EndPoint, True).ToString("F3") & "' "
                                            ExportStr &= "stroke='" & scolor & "' stroke-width='1' />"
                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & ExportStr.Replace("'"c, """"c))

                                        ' DBText is first converted to MText so that a single
                                        ' helper produces the outline polylines for both kinds of
                                        ' text; text is exported as outlines inside a group, not
                                        ' as SVG text elements.
                                        Case "DBText", "MText"
                                            Dim OCSPolyline As List(Of Polyline)
                                            If TypeOf adsEnti Is MText Then
                                                OCSPolyline = SupExtText.ToPolylines(CType(adsEnti, MText))
                                            Else
                                                OCSPolyline = SupExtText.ToPolylines(SupExtText.ToMtext(CType(adsEnti, DBText)))
                                            End If

                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & "<g id=""" & SupExtDateTime.DateTimeKey(Nothing) & """>")
                                            For Each CAD_Polyline As Polyline In OCSPolyline
                                                Dim Pnt3d As List(Of Point3d) = SupExtCurve.Points(CAD_Polyline)
                                                Dim ExportStr As String = CStr(IIf(SupExtEntity.IsClosed(adsEnti), "<polygon", "<polyline"))
                                                ExportStr &= " points='"
                                                For j As Integer = 0 To Pnt3d.Count - 1
                                                    Dim Pnt As Point3d = Pnt3d(j)
                                                    ExportStr &= CStr(IIf(j > 0 And j < Pnt3d.Count, " ", "")) _
                                                              & SupExtExtents3d.RelativeX(graficExt, Pnt, False).ToString("F3") & " " _
                                                              & SupExtExtents3d.RelativeY(graficExt, Pnt, True).ToString("F3")
                                                Next
                                                ExportStr &= "' stroke='" & scolor & "' stroke-width='1' fill='none' />"
                                                File_Stream.WriteLine(Strings.StrDup(4, " ") & ExportStr.Replace("'"c, """"c))
                                            Next 'CAD_Polyline
                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & "</g>")

                                        ' A point becomes a circle of radius PDSIZE, the scaled
                                        ' half PDSIZE computed before the loop.
                                        Case "DBPoint" : Dim punt As DBPoint = CType(adsEnti, DBPoint)
                                            Dim ExportStr As String = "<circle "
                                            ExportStr &= "cx='" & SupExtExtents3d.RelativeX(graficExt, punt.Position, False).ToString("F3") & "' "
                                            ExportStr &= "cy='" & SupExtExtents3d.RelativeY(graficExt, punt.Position, True).ToString("F3") & "' "
                                            ExportStr &= "r='" & PDSIZE.ToString("F3") & "' "
                                            ExportStr &= "stroke='" & scolor & "' stroke-width='1' fill='none' />"
                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & ExportStr.Replace("'"c, """"c))

                                        ' Lightweight polylines arrive here. When any vertex has a
                                        ' bulge, the polyline is written as a path of L and A
                                        ' commands; otherwise it is written as a plain point list.
                                        Case "Polyline" : Dim plyl As Polyline = CType(adsEnti, Polyline)
                                            Dim VrtxArr As List(Of Vertex3d) = SupExtFigures.GetData(adsEnti)
                                            If Vertex3dList.HasBulges(VrtxArr) Then
                                                ' For a closed polyline the first vertex is added again
                                                ' at the end, so the loop also draws the segment from the
                                                ' last vertex back to the start, using the last vertex's bulge.
                                                If plyl.Closed Then VrtxArr.Add(VrtxArr(0))
                                                ' Bulge of the previous vertex: the bulge stored on
                                                ' vertex k-1 shapes the segment from k-1 to k, so it
                                                ' is used one step late and starts at 0 for the
                                                ' initial move.
                                                Dim PrvBlg As Double = 0
                                                Dim ExportStr As String = "<path d='"
                                                ' Stroke width is a tenth of the scaled constant
                                                ' width, with a floor of 1: width 20 at scale 1
                                                ' gives 2.0, and width 0 gives 1.0.
                                                Dim SBW As Double = Math.Max((plyl.ConstantWidth * (sfUserResult.Value) * 0.1), 1.0)
                                                ExportStr &= "M " & SupExtExtents3d.RelativeX(graficExt, VrtxArr(0).Point, False).ToString("F3") & " "
                                                ExportStr &= SupExtExtents3d.RelativeY(graficExt, VrtxArr(0).Point, True).ToString("F3") & " "
                                                For k As Integer = 1 To VrtxArr.Count - 1
                                                    Dim Vrtx As Vertex3d = VrtxArr(k)
                                                    If PrvBlg = 0 Then
                                                        ExportStr &= "L "
                                                        ExportStr &= SupExtExtents3d.RelativeX(graficExt, Vrtx.Point, False).ToString("F3") & " "
                                                        ExportStr &= SupExtExtents3d.RelativeY(graficExt, Vrtx.Point, True).ToString("F3")
                                                    Else
                                                        ' A bulge b is tan(theta/4), so 2*atan(|b|) is half
                                                        ' the included angle and R = (chord/2)/sin(theta/2).
                                                        ' For chord 10 and bulge 1 (a half circle),
                                                        ' atan(1)*2 = pi/2 and sin = 1, so R = 5.000.
                                                        Dim Ra As Double = Math.Abs(SupExtPoint3d.DistanceTo(VrtxArr(k - 1).Point, VrtxArr(k).Point, False) / 2.0 / Math.Sin(Math.Atan(Math.Abs(PrvBlg)) * 2.0))
                                                        ExportStr &= "A " & Ra.ToString("F3") & " " & Ra.ToString("F3") & " "
                                                        ' The sweep flag comes from the sign of the bulge: 0
                                                        ' when it is positive and 1 when it is negative. The
                                                        ' rotation is always 0, and the large-arc flag is 1
                                                        ' when the bulge magnitude exceeds 1.
                                                        ExportStr &= "0 " & CStr(IIf(Math.Abs(PrvBlg) > 1.0, "1 ", "0 ")) & CStr(IIf(PrvBlg > 0, "0 ", "1 "))
                                                        ExportStr &= SupExtExtents3d.RelativeX(graficExt, Vrtx.Point, False).ToString("F3") & " "
                                                        ExportStr &= SupExtExtents3d.RelativeY(graficExt, Vrtx.Point, True).ToString("F3")
                                                    End If
                                                    ' Separates segments with a space, with none after
                                                    ' the last one.
                                                    ExportStr &= CStr(IIf(k < VrtxArr.Count - 1, " ", ""))

                                                    ' Saved for the next segment, since this vertex's
                                                    ' bulge shapes the segment that starts here.
                                                    PrvBlg = Vrtx.Bulge
                                                Next k

                                                ' Z marks the path as closed; the repeated first
                                                ' vertex has already drawn the last segment back to
                                                ' the start.
                                                ExportStr &= CStr(IIf(plyl.Closed, " Z", ""))
                                                ExportStr &= "' stroke='" & scolor & "' stroke-width='" & SBW.ToString("F1") & "' fill='none' />"
                                                File_Stream.WriteLine(Strings.StrDup(2, " ") & ExportStr.Replace("'"c, """"c))

                                            Else
                                                ' Without bulges, the vertex points are taken from
                                                ' SupExtEntity.Points with 0.0 as the second
                                                ' argument.
                                                Dim Pnt3d As List(Of Point3d) = SupExtEntity.Points(adsEnti, 0.0)
                                                Dim ExportStr As String = CStr(IIf(SupExtEntity.IsClosed(adsEnti), "<polygon", "<polyline"))
                                                ExportStr &= " points='"
                                                For j As Integer = 0 To Pnt3d.Count - 1
                                                    Dim Pnt As Point3d = Pnt3d(j)
                                                    ExportStr &= CStr(IIf(j > 0 And j < Pnt3d.Count, " ", "")) & SupExtExtents3d.RelativeX(graficExt, Pnt, False).ToString("F3") & " " & SupExtExtents3d.RelativeY(graficExt, Pnt, True).ToString("F3")
                                                Next
                                                ExportStr &= "' stroke='" & scolor & "' stroke-width='1' fill='none' />"
                                                File_Stream.WriteLine(Strings.StrDup(2, " ") & ExportStr.Replace("'"c, """"c))

                                            End If

                                        ' Written as a polygon filled with its stroke color.
                                        Case "Solid"
                                            Dim Pnt3d As List(Of Point3d) = SupExtEntity.Points(adsEnti, 0.0)
                                            Dim ExportStr As String = "<polygon points='"
                                            For j As Integer = 0 To Pnt3d.Count - 1
                                                Dim Pnt As Point3d = Pnt3d(j)
                                                ExportStr &= CStr(IIf(j > 0 And j < Pnt3d.Count, " ", "")) & SupExtExtents3d.RelativeX(graficExt, Pnt, False).ToString("F3") & " " & SupExtExtents3d.RelativeY(graficExt, Pnt, True).ToString("F3")
                                            Next
                                            ExportStr &= "' stroke='" & scolor & "' stroke-width='1' fill='" & scolor & "' />"
                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & ExportStr.Replace("'"c, """"c))

                                        Case "Spline" : Dim slin As Spline = CType(adsEnti, Spline)
                                            ' Passes the scale factor as the second argument,
                                            ' where every other case passes 0.0.
                                            Dim Pnt3d As List(Of Point3d) = SupExtEntity.Points(slin, sfUserResult.Value)
                                            Dim ExportStr As String = CStr(IIf(SupExtEntity.IsClosed(adsEnti), "<polygon", "<polyline"))
                                            ExportStr &= " points='"
                                            For j As Integer = 0 To Pnt3d.Count - 1
                                                Dim Pnt As Point3d = Pnt3d(j)
                                                ExportStr &= CStr(IIf(j > 0 And j < Pnt3d.Count, " ", "")) & SupExtExtents3d.RelativeX(graficExt, Pnt, False).ToString("F3") & " " & SupExtExtents3d.RelativeY(graficExt, Pnt, True).ToString("F3")
                                            Next
                                            ExportStr &= "' stroke='" & scolor & "' stroke-width='1' fill='none' />"
                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & ExportStr.Replace("'"c, """"c))

                                        ' Polyline2d, Polyline3d, Mline and any other selected
                                        ' type are written from SupExtEntity.Points, as a polygon
                                        ' or polyline according to IsClosed.
                                        Case Else
                                            Dim Pnt3d As List(Of Point3d) = SupExtEntity.Points(adsEnti, 0.0)
                                            Dim ExportStr As String = CStr(IIf(SupExtEntity.IsClosed(adsEnti), "<polygon", "<polyline"))
                                            ExportStr &= " points='"
                                            For j As Integer = 0 To Pnt3d.Count - 1
                                                Dim Pnt As Point3d = Pnt3d(j)
                                                ExportStr &= CStr(IIf(j > 0 And j < Pnt3d.Count, " ", "")) & SupExtExtents3d.RelativeX(graficExt, Pnt, False).ToString("F3") & " " & SupExtExtents3d.RelativeY(graficExt, Pnt, True).ToString("F3")
                                            Next
                                            ExportStr &= "' stroke='" & scolor & "' stroke-width='1' fill='none' />"
                                            File_Stream.WriteLine(Strings.StrDup(2, " ") & ExportStr.Replace("'"c, """"c))

                                    End Select 'adsEnti.GetType.Name
                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                                Next 'oBjeId
                                SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
                                ' Aborting discards the scaling transforms, so the entities in the
                                ' drawing are left unchanged.
                                inTrans.Abort()
                            End Using
                            ' The closing tag is written after the transaction has ended. If an
                            ' exception escapes the loop, the Using blocks close the file without
                            ' this tag.
                            File_Stream.WriteLine("</svg>")
                            File_Stream.Close()
                        End Using
                    End If 'FileDialog.ShowDialog() = DialogResult.OK
                End Using
            End If
        End If

    End Sub 'SvgExport

End Module
