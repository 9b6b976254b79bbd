' Provides four hatch routines and one private helper that builds hatch pattern definition lines.
' BufferOffset and RestoreBounds pass scripted command sequences to SupExtEditor.RunCommand.
' BufferOffset finds the entities each command created by listing ids added after one recorded
' beforehand. MakePattern turns geometry drawn inside a 1x1 square into a .pat file, calling
' HatchVect once per segment, and its Setup option prepares that square and a 0.01 snap.
' SetCurrent copies an existing hatch's pattern settings into HPNAME, HPANG and HPSCALE, which
' BufferOffset then offers as prompt defaults.
Imports System.IO
Imports System.Windows.Forms

Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.LayerManager
Imports Teigha.GraphicsInterface

Imports IntelliCAD.ApplicationServices.Core
Imports IntelliCAD.ApplicationServices.DocumentManager
Imports IntelliCAD.Geometry
Imports IntelliCAD.EditorInput
Imports IntelliCAD.Runtime

Public Module HatchCmdUtils

    ''' <summary>
    ''' For each picked point, traces the enclosing boundary, offsets it toward the picked point by
    ''' the given distance, hatches with both curves selected, then erases the offset curve. The
    ''' traced boundary stays in the drawing.
    ''' </summary>
    Public Sub BufferOffset()

        ' Set current Help File Indicator
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")


        ' Scale 1 and angle 0 are used when the pattern is SOLID or when either the scale or the
        ' angle prompt is cancelled. Both are overwritten only when both prompts succeed.
        Dim AFact As Double = 1
        Dim APhase As Double = 0

        ' The absolute value keeps the default positive even when OFFSETDIST holds a negative
        ' value.
        Dim PromptDouble As New PromptDoubleOptions(ControlChars.CrLf & "DS> Offset Distance:") With {
            .DefaultValue = Math.Abs(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("OFFSETDIST"))
        }
        ' Cancelling the distance prompt ends the routine with nothing drawn.
        Dim rPromptDouble As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PromptDouble)
        If rPromptDouble.Status = PromptStatus.OK Then


            ' The last hatch name is offered as the default, falling back to ANSI31 when
            ' SupExtStrings.IsValid rejects it.
            Dim LastName As String = CStr(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("HPNAME"))
            Dim psOptions As New PromptStringOptions(ControlChars.CrLf & "DS> Hatch Pattern:") With {
                .DefaultValue = IIf(SupExtStrings.IsValid(LastName), LastName, "ANSI31")
            }
            Dim PatResult As PromptResult = SupExtEditor.ActEdt.GetString(psOptions)
            If PatResult.Status = PromptStatus.OK Then
                ' Get active pattern scale
                If Not PatResult.StringResult.ToUpper.Equals("SOLID") Then

                    ' Scale and angle are asked only for non-SOLID patterns, and ToUpper makes
                    ' that test ignore case.
                    Dim PromptScale As New PromptDoubleOptions(ControlChars.CrLf & "DS> Pattern Scale:") With {
                        .DefaultValue = CType(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("HPSCALE"), Double)
                    }
                    Dim PromptScaleResult As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PromptScale)
                    If PromptScaleResult.Status = PromptStatus.OK Then

                        ' Get active pattern angle
                        Dim PromptAngle As New PromptDoubleOptions(ControlChars.CrLf & "DS> Pattern Angle:") With {
                            .DefaultValue = CType(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("HPANG"), Double)
                        }
                        Dim PromptAngleResult As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PromptAngle)
                        If PromptAngleResult.Status = PromptStatus.OK Then

                            ' Build Parameters
                            AFact = PromptScaleResult.Value
                            ' Entering scale 2 and angle 45 gives AFact 2 and APhase 45, and these
                            ' values are reused for every point picked below.
                            APhase = PromptAngleResult.Value

                        End If
                    End If
                End If

                ' Get inner point
                Dim GoLoop As Boolean = False
                ' Keeps asking for interior points, handling each one in its own transaction,
                ' until a pick returns anything other than OK.
                Do While Not GoLoop

                    Dim PtOptions As New PromptPointOptions(ControlChars.CrLf & "DS> Point Inside Boundary:")
                    Dim PointResult As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PtOptions)

                    If PointResult.Status = PromptStatus.OK Then

                        ' Set inner point
                        Using DsTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                            ' Set initial values
                            Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("CMDECHO", 0)

                            ' Load last id int
                            Dim ActObjId As ObjectId = SupExtDatabase.LastObjectId(SupExtDatabase.ActDbs)

                            ' Create boundary
                            Using DsBuffer As ResultBuffer = New ResultBuffer
                                ' 5005 marks a string argument and 5009 a point, and the trailing
                                ' empty string ends the BOUNDARY command.
                                DsBuffer.Add(New TypedValue(5005, "_-BOUNDARY"))
                                DsBuffer.Add(New TypedValue(5009, PointResult.Value))
                                DsBuffer.Add(New TypedValue(5005, ""))
                                ' Only entities added after the id saved before the command are
                                ' listed, so exactly the objects BOUNDARY produced are found.
                                Call SupExtEditor.RunCommand(DsBuffer)
                            End Using

                            ' Get new object
                            Dim LisEnts As List(Of ObjectId) = SupExtDatabase.NewObjectIds(SupExtDatabase.ActDbs, ActObjId, Nothing)

                            ' boundary has created only 1 temp object for all segments
                            If LisEnts.Count = 1 Then

                                ' Set reference object
                                Dim PreBoundary As ObjectId = LisEnts(0)

                                ' Run Offset
                                Dim BufferObject As ObjectId
                                ' Offsets the traced boundary, selected by entity name (5006), by
                                ' the typed real distance (5001). The interior point is used as
                                ' the side point, so the copy lands inside the boundary.
                                Using DsBuffer As ResultBuffer = New ResultBuffer
                                    DsBuffer.Add(New TypedValue(5005, "_OFFSET"))
                                    DsBuffer.Add(New TypedValue(5001, rPromptDouble.Value))
                                    DsBuffer.Add(New TypedValue(5006, PreBoundary))
                                    DsBuffer.Add(New TypedValue(5009, PointResult.Value))
                                    DsBuffer.Add(New TypedValue(5005, ""))
                                    ' New entities are now counted from PreBoundary, the last
                                    ' object that existed before OFFSET ran.
                                    Call SupExtEditor.RunCommand(DsBuffer)
                                End Using
                                ' Get new object
                                LisEnts = SupExtDatabase.NewObjectIds(SupExtDatabase.ActDbs, PreBoundary, Nothing)
                                ' Nothing to hatch when the offset produced no new object, or
                                ' several.
                                If LisEnts.Count = 1 Then
                                ' The offset curve serves as the second hatch loop and is erased
                                ' once the hatch exists.
                                BufferObject = LisEnts(0)

                                ' Dismiss hatch association
                                Dim PrevHpAssoc As Object = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("HPASSOC")
                                ' The hatch is created non-associative because its inner curve is
                                ' erased right after. The previous HPASSOC value is put back once
                                ' hatching is done.
                                Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("HPASSOC", 0)

                                ' Run Hatch
                                Using DsBuffer As ResultBuffer = New ResultBuffer
                                    ' The Properties option takes the pattern name, then scale and
                                    ' angle only for non-SOLID patterns, mirroring the prompts
                                    ' skipped above.
                                    DsBuffer.Add(New TypedValue(5005, "_-HATCH"))
                                    DsBuffer.Add(New TypedValue(5005, "_P"))
                                    DsBuffer.Add(New TypedValue(5005, PatResult.StringResult))
                                    If Not PatResult.StringResult.ToUpper.Equals("SOLID") Then
                                        DsBuffer.Add(New TypedValue(5001, AFact))
                                        DsBuffer.Add(New TypedValue(5001, APhase))
                                    End If
                                    ' The Select option receives both the traced boundary and the
                                    ' offset curve, so the hatch is bounded by the two. The first
                                    ' empty string closes the selection and the second ends the
                                    ' command.
                                    DsBuffer.Add(New TypedValue(5005, "_S"))
                                    DsBuffer.Add(New TypedValue(5006, PreBoundary))
                                    DsBuffer.Add(New TypedValue(5006, BufferObject))
                                    DsBuffer.Add(New TypedValue(5005, ""))
                                    DsBuffer.Add(New TypedValue(5005, ""))
                                    Call SupExtEditor.RunCommand(DsBuffer)
                                End Using

                                ' Restore window settings
                                Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("HPASSOC", PrevHpAssoc)

                                ' Delete Buffer Object
                                Call SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, BufferObject)
                                End If

                            End If

                            ' Restore window settings
                            Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("CMDECHO", 1)

                            ' Commits the transaction opened for this pick, inside which all
                            ' scripted commands and the erase ran.
                            DsTrans.Commit()
                        End Using

                    Else
                        ' Enter or Esc at the point prompt ends the loop.
                        GoLoop = True
                    End If

                Loop

            End If

        End If

    End Sub

    ''' <summary>
    ''' Make writes one pattern line per segment of the selected objects to a chosen .pat file.
    ''' Setup only prepares the 1x1 drawing square and a snap matching the rounding HatchVect
    ''' applies.
    ''' </summary>
    Public Sub MakePattern()

        Dim ActDwg As Editor = SupExtEditor.ActEdt()

        ' Set current Help File Indicator
        Call SupExtEditor.SetCommandHelp(ActDwg, "")

        ' Any response other than Make or Setup, a cancel included, matches no case and does
        ' nothing.
        Dim strResp As String = AcdApp.PmtGetKeyWord("DS> Select Option ", "Make Setup", "", False)
        Select Case strResp

            Case "Make"

                ' Get Segments
                Dim ObjTypes() As Short = New Short(0) {}
                ' A single group-0 (entity type) filter entry, taken from GenOther.ObjPointsStr,
                ' limits the selection to the types it names.
                Dim ObjValues() As String = New String(0) {}
                ObjTypes(0) = 0
                ObjValues(0) = GenOther.ObjPointsStr
                ' An empty list, meaning nothing was selected, ends the routine silently.
                Dim GrpSegments As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Hatch Components ...", ObjTypes, ObjValues)
                If GrpSegments.Count > 0 Then

                    ' Get output path
                    Dim FileDialog As New SaveFileDialog With {
                        .Filter = "AutoCAD Hatch Patterns (*.pat)|*.pat",
                        .Title = "Output File"
                    }
                    ' Cancelling the save dialog writes nothing.
                    If FileDialog.ShowDialog = DialogResult.OK Then

                        ' Build Segments
                        Dim Segments As New List(Of String)
                        For Each blockId As Long In GrpSegments
                            ' Each selected object is reduced to its list of points, with 0.05
                            ' passed through as given.
                            Dim LisPoints As List(Of GenTypeDef.PointXYZ) = GenOther.ObjPointsGetX(blockId, 0.05)
                            ' A single point
                            If LisPoints.Count = 1 Then
                                ' A lone point becomes a dot line in the pattern.
                                Segments.Add(HatchVect(LisPoints(0), LisPoints(0)))

                            Else
                                ' Now walk the points - except the last
                                For InxPts As Short = 0 To LisPoints.Count - 1 Step +1

                                    ' Make the line segment
                                    If InxPts < LisPoints.Count - 1 Then
                                        ' Each consecutive pair of points becomes one pattern
                                        ' line, so n points give n-1 lines; for example, 4
                                        ' vertices yield 3 lines. An empty point list adds
                                        ' nothing.
                                        Segments.Add(HatchVect(LisPoints(InxPts), LisPoints(InxPts + 1)))

                                    End If
                                Next

                            End If

                        Next

                        ' Save data
                        If Segments.Count > 0 Then

                            ' The pattern name comes from the file name, so BRICK.pat gets the
                            ' header "*BRICK,BRICK Pattern".
                            Dim FileName As String = System.IO.Path.GetFileNameWithoutExtension(FileDialog.FileName)

                            ' Any existing file at that path is overwritten.
                            Using streamWriter As New StreamWriter(FileDialog.FileName)
                                streamWriter.WriteLine(String.Format("*{0},{0} Pattern", FileName))
                                ' Lines HatchVect returns as "; Invalid segment detected" are
                                ' written too, and a leading semicolon makes them comment lines in
                                ' a .pat file.
                                For Each strLine As String In Segments
                                    streamWriter.WriteLine(strLine)

                                Next

                                streamWriter.Close()
                            End Using
                        Else
                            ' Reached when no selected object yielded any point.
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "No valid segments generated!", True)

                        End If

                    End If

                End If

            ' Zooms to the square from 0,0 to 1,1 and draws it with GrDraw in color 1, then sets a
            ' 0.01 snap.
            Case "Setup"


                ' Zoom window
                Call SupExtEditor.ZoomWindow(ActDwg, New Point3d(0, 0, 0), New Point3d(1, 1, 0), 0.05F)

                ' draw square
                Call SupExtEditor.GrDraw(New Point3d(0, 0, 0), New Point3d(0, 1, 0), 1, False)
                Call SupExtEditor.GrDraw(New Point3d(0, 1, 0), New Point3d(1, 1, 0), 1, False)
                Call SupExtEditor.GrDraw(New Point3d(1, 1, 0), New Point3d(1, 0, 0), 1, False)
                Call SupExtEditor.GrDraw(New Point3d(1, 0, 0), New Point3d(0, 0, 0), 1, False)

                ' Set snap
                Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("SNAPUNIT", New Point2d(0.01, 0.01))
                ' A 0.01 snap matches HatchVect's rounding to hundredths, so snapped endpoints
                ' lose nothing when rounded.
                Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("SNAPMODE", 1)

                ' Echo prompts
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "All objects must be lie on or within this 1x1 square and points must use", True)
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "this snap setting, all endpoint coords will be rounded to 2 decimal points.", True)

        End Select

    End Sub

    ''' <summary>
    ''' Copies a picked hatch's pattern name, plus its angle and scale when the pattern is not
    ''' SOLID, into HPNAME, HPANG and HPSCALE, then echoes the values.
    ''' </summary>
    Public Sub SetCurrent()

        ' Set current Help File Indicator
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Prompt for an object
        Dim oPromptOptions As New PromptEntityOptions(ControlChars.Lf & "DS> Select Existing Hatch:")
        oPromptOptions.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
        ' Only Hatch entities pass, derived classes included. Any other pick shows the reject
        ' message set above.
        oPromptOptions.AddAllowedClass(GetType(Hatch), True)

        Dim oPromptResult As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(oPromptOptions)

        If oPromptResult.Status = PromptStatus.OK Then

            ' The hatch is only read, so the commit ends the transaction without changing the
            ' drawing.
            Using ActTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                ' Get hatch
                Dim CurentHatch As Hatch = CType(oPromptResult.ObjectId.GetObject(OpenMode.ForRead), Hatch)

                ' Build message
                Dim MsgString As String = "DS> Name: " & "[" & CurentHatch.PatternName & "]"
                ' This test is case-sensitive, and only an exact "SOLID" skips angle and scale.
                If CurentHatch.PatternName.Equals("SOLID") Then

                    ' Set data
                    Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("HPNAME", CurentHatch.PatternName)

                Else

                    ' Set data
                    Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("HPNAME", CurentHatch.PatternName)
                    ' The hatch's PatternAngle is written to HPANG and echoed exactly as stored,
                    ' with no unit conversion.
                    Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("HPANG", CurentHatch.PatternAngle)
                    MsgString &= "  Angle: " & "[" & CurentHatch.PatternAngle & "]"
                    Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("HPSCALE", CurentHatch.PatternScale)
                    MsgString &= "  Scale: " & "[" & CurentHatch.PatternScale & "]"

                End If

                ' Echo results
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, MsgString, True)

                ActTrans.Commit()
            End Using

        End If

    End Sub

    ''' <summary>
    ''' For each selected hatch, runs HATCHEDIT's Boundary option to recreate its boundary as
    ''' polylines, answering Yes to the association prompt.
    ''' </summary>
    Public Sub RestoreBounds()

        ' Set current Help File Indicator
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Get objects
        Dim Types As New List(Of TypedValue)
        ' A group-0 value of HATCH keeps only hatch entities in the selection.
        Types.Add(New TypedValue(0, "HATCH"))
        Dim oSelectionFilter As SelectionFilter = New SelectionFilter(Types.ToArray)

        Dim ActSelected As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oSelectionFilter)
        If ActSelected.Status = PromptStatus.OK Then

            ' The ids are copied into a list before any scripted edit starts.
            Dim ListIds As List(Of ObjectId) = New List(Of ObjectId)(ActSelected.Value.GetObjectIds)
            Using ActTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                ' Initialize variables
                Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("CMDECHO", 0)

                ' Get and string display data
                For Each oId As ObjectId In ListIds

                    ' Set bounds around the islands
                    Using oResultBuffer As ResultBuffer = New ResultBuffer
                        ' Each command selects one hatch by entity name (5006), then takes
                        ' Boundary, Polyline and Yes as string arguments (5005).
                        oResultBuffer.Add(New TypedValue(5005, "_-HATCHEDIT"))
                        oResultBuffer.Add(New TypedValue(5006, oId))
                        oResultBuffer.Add(New TypedValue(5005, "_B"))
                        oResultBuffer.Add(New TypedValue(5005, "_P"))
                        oResultBuffer.Add(New TypedValue(5005, "_Y"))
                        Call SupExtEditor.RunCommand(oResultBuffer)
                    End Using

                Next

                ' CMDECHO is set to 1 rather than to whatever value it held before.
                Call IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("CMDECHO", 1)

                ActTrans.Commit()

            End Using
        End If

    End Sub

    ''' <summary>
    ''' Builds one pattern line of the form "angle,x-origin,y-origin,delta-x,delta-y,dash,gap" from
    ''' a segment's two endpoints. The layout is chosen so the segment repeats in every 1x1 tile.
    ''' When no repeat layout is found, it returns a semicolon comment line instead.
    ''' </summary>
    Private Function HatchVect(ByVal LinPt1 As GenTypeDef.PointXYZ, ByVal LinPt2 As GenTypeDef.PointXYZ) As String

        ' Initialize base string
        Dim ResString As String = ""

        ' Round input data for 2 decimal unit - inch/cm/mm
        LinPt1.X = Math.Round(LinPt1.X, 2)
        ' Rounding to hundredths leaves whole multiples of 0.01. A delta ratio then always becomes
        ' whole after at most 100 repeats, provided both points lie in the unit square.
        LinPt1.Y = Math.Round(LinPt1.Y, 2)
        LinPt2.X = Math.Round(LinPt2.X, 2)
        LinPt2.Y = Math.Round(LinPt2.Y, 2)


        'correct point
        If GenMath.PntEqualX(LinPt1, LinPt2, False, 0.00000001) Then

            ' Points that coincide after rounding give angle 0, offsets 0 and 1, dash 0 and gap
            ' -1. That yields one dot at that spot in every unit tile; for example, (0.25,0.5)
            ' puts a dot there in each tile.
            Dim xStr As String = SupGenFormat.FormatSig(LinPt1.X, 8)
            Dim yStr As String = SupGenFormat.FormatSig(LinPt1.Y, 8)
            'Get Autocad Format
            ResString = $"0,{xStr},{yStr},0,1,0,-1"

        Else

            ' This stays False unless a branch below computes a full layout, in which case the
            ' comment line from the end is returned instead.
            Dim Res1 As Boolean = False

            ' Distance between the initial and final point
            Dim TotDis As Double = GenMath.DistanceX(LinPt1, LinPt2, False)

            ' All vertexs like defined in Autocad
            Dim Vertex1 As Double = SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(LinPt1), GenTypeDef.XYZ2P3D(LinPt2)) ' is the line base angle
            Dim Vertex2 As Double = SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(LinPt2), GenTypeDef.XYZ2P3D(LinPt1)) ' is the vertex1 opposite 180 degree 

            ' TotDeltaX is the pattern's shift along the line, TotDeltaY the spacing between
            ' parallel lines, and OffRef the negative gap after the dash of length TotDis.
            Dim TotDeltaX As Double
            Dim TotDeltaY As Double
            Dim LenRef As Double
            Dim OffRef As Double

            ' Correct value for small delta in X and Y
            If SupGenDouble.FuzzEqual(LinPt1.X, LinPt2.X, 0.0001) Or SupGenDouble.FuzzEqual(LinPt1.Y, LinPt2.Y, 0.0001) Then

                TotDeltaX = 0
                TotDeltaY = 1
                OffRef = TotDis - 1
                Res1 = True

            Else

                ' Get deltaXY
                Dim vAngle As Double = CType(IIf(Vertex1 < Math.PI, Vertex1, Vertex2), Double)
                ' Neither delta is zero here: axis-aligned segments were caught above, and after
                ' rounding any nonzero delta is at least 0.01.
                Dim DeltaX As Double = Math.Abs(LinPt2.X - LinPt1.X)
                Dim DeltaY As Double = Math.Abs(LinPt2.Y - LinPt1.Y)

                '  Init factor and tentative
                Dim CountTent As Double = 1
                Dim Mult As Double = 1
                Dim TentaX As Double


                ' Create reference length
                Dim Quadrant As Double = Fix(vAngle / (Math.PI / 4))
                ' Quadrant is the 45-degree sector of vAngle, 0 to 3 because vAngle is below π,
                ' and it picks starting values for delta-x and delta-y. These values are kept only
                ' when CountTent stays 1 below.
                If Quadrant = 0 Then
                    ' For (0,0) to (0.2,0.1), vAngle is 26.57 degrees and falls in sector 0. With
                    ' sin 0.4472 and cos 0.8944, TotDeltaX = |2.2361 - 0.8944| = 1.3416 and
                    ' TotDeltaY = 0.4472.
                    TotDeltaX = Math.Abs(Math.Abs(1 / Math.Sin(vAngle)) - Math.Abs(Math.Cos(vAngle)))
                    TotDeltaY = Math.Abs(Math.Sin(vAngle))
                ElseIf Quadrant = 1 Then
                    ' At exactly 45 degrees the sector is 1, and both values are 0.7071.
                    TotDeltaX = Math.Abs(Math.Sin(vAngle))
                    TotDeltaY = Math.Abs(Math.Cos(vAngle))
                ElseIf Quadrant = 2 Then
                    TotDeltaX = Math.Abs(Math.Abs(1 / Math.Cos(vAngle)) - Math.Abs(Math.Sin(vAngle)))
                    TotDeltaY = Math.Abs(Math.Cos(vAngle))
                ElseIf Quadrant = 3 Then
                    TotDeltaX = Math.Abs(Math.Cos(vAngle))
                    TotDeltaY = Math.Abs(Math.Sin(vAngle))
                End If

                ' For diagonals that are not at 45 degrees, searches for how many repeats bring
                ' the line back onto whole-unit lattice points.
                If Not SupGenDouble.FuzzEqual(DeltaX, DeltaY, 0.001) Then

                    ' are not same values
                    Dim X1 As Double
                    Dim Y1 As Double
                    If DeltaX < DeltaY Then
                        X1 = 1 / DeltaX
                        Y1 = DeltaY / DeltaX
                    Else
                        X1 = 1 / DeltaY
                        Y1 = DeltaX / DeltaY
                    End If


                    ' X1 scales the smaller delta to 1 and Y1 is the larger delta divided by the
                    ' smaller. For example, deltas 0.3 and 0.2 give X1 = 5 and Y1 = 1.5.
                    X1 = CType(IIf(DeltaX < DeltaY, 1 / DeltaX, 1 / DeltaY), Double)
                    Y1 = CType(IIf(DeltaX < DeltaY, DeltaY / DeltaX, DeltaX / DeltaY), Double)
                    TentaX = Y1 * CountTent
                    ' A whole-number ratio needs no search and leaves CountTent at 1.
                    If Not SupGenDouble.FuzzEqual(Y1, Math.Round(Y1), 0.001) Then

                        ' Finds the smallest multiplier that makes Y1 times CountTent whole, so Y1
                        ' = 1.5 stops at CountTent 2 with TentaX 3. Passing 100 leaves CountTent
                        ' at 101, which fails both checks below, so the invalid comment line is
                        ' returned.
                        Do Until CountTent > 100 Or SupGenDouble.FuzzEqual(TentaX, Math.Round(TentaX), 0.001)
                            CountTent += 1
                            TentaX = Y1 * CountTent
                        Loop

                        If CountTent > 1 And CountTent <= 100 Then

                            'compute all new variables
                            Dim NewDeltaX As Double = DeltaX * X1 * CountTent
                            ' The scaled deltas are the whole-unit run and rise of one full
                            ' repeat. In the example they are 3 and 2, so NewDiag is √13, about
                            ' 3.6056.
                            Dim NewDeltaY As Double = DeltaY * X1 * CountTent
                            Dim NewDiag As Double = Math.Sqrt(NewDeltaX * NewDeltaX + NewDeltaY * NewDeltaY)

                            'init variables for tangent line
                            Dim CountDelta As Double = 1
                            Dim ActTent As Double

                            'find tangent line
                            Do Until CountDelta >= NewDeltaX - 0.5
                                ' ActTent is the line's height at whole x step CountDelta. ActMult
                                ' is the fractional distance to the next lattice row: 1 minus the
                                ' fraction for rising lines, the fraction itself otherwise.
                                ActTent = CountDelta * (DeltaY / DeltaX)
                                Dim ActMult As Double = CType(IIf(vAngle < Math.PI / 2, 1 + Fix(ActTent) - ActTent, ActTent - Fix(ActTent)), Double)
                                ' The smallest fraction is kept, with LenRef as the length to that
                                ' step. CountDelta advances only when there is no improvement, so
                                ' an improving step is evaluated again before moving on. In the
                                ' example, step 1 gives ActTent 0.6667, Mult 0.3333 and LenRef
                                ' 1.2019.
                                If ActMult < Mult Then
                                    'new mult and len
                                    LenRef = Math.Sqrt(CountDelta * CountDelta + ActTent * ActTent)
                                    Mult = ActMult
                                Else
                                    CountDelta += 1
                                End If
                                If Mult < 1 Then

                                    'factor less the elementary quadrant
                                    'create vector
                                    Dim PerNewX As Double = NewDeltaY * Mult / NewDiag
                                    ' Splits the perpendicular offset along the repeat direction;
                                    ' in the example PerNewX is 0.1849 and PerNewY is 0.2774.
                                    Dim PerNewY As Double = NewDeltaX * Mult / NewDiag

                                    'evaluatio Real
                                    TotDeltaX = CType(IIf(vAngle > Math.PI / 2, LenRef + -PerNewX, LenRef + PerNewX), Double)
                                    ' Rising lines add PerNewX to delta-x and others subtract it,
                                    ' so the example gets TotDeltaX 1.3868 and TotDeltaY 0.2774.
                                    ' Its gap is 0.3606 - 3.6056 = -3.245. The loop stops once
                                    ' CountDelta reaches NewDeltaX - 0.5, and if that bound is 1
                                    ' or less it never runs and Res1 stays False.
                                    TotDeltaY = PerNewY
                                    OffRef = TotDis - NewDiag
                                    Res1 = True

                                End If
                            Loop
                        End If
                    End If
                End If
                ' CountTent still at 1 means a 45-degree slope or a whole-number ratio. The sector
                ' values then stand, with a gap of TotDis minus 1/TotDeltaY: for (0,0) to
                ' (0.2,0.1) that is 0.2236 - 2.2361 = -2.0125.
                If CountTent = 1 Then
                    OffRef = TotDis - Math.Abs(CountTent * (1 / TotDeltaY))
                    Res1 = True
                End If
            End If

            ' Set string
            If Res1 Then

                ' Converting angle from radians to degrees
                Vertex1 = SupGenConvert.Rad2Deg(Vertex1)


                ' Writes the angle, now in degrees, and the other values with 16 significant
                ' digits, dropping one digit at a time until the line fits 80 characters, the
                ' pattern file line limit. If even 1 digit is too long, the 1-digit line is
                ' returned.
                Dim Inx As Short = 16
                Do
                    Dim tAngle As String = SupGenFormat.FormatSig(Vertex1, Inx)
                    Dim tLinPtx As String = SupGenFormat.FormatSig(LinPt1.X, Inx)
                    Dim tLinPty As String = SupGenFormat.FormatSig(LinPt1.Y, Inx)
                    Dim tTotDeltaX As String = SupGenFormat.FormatSig(TotDeltaX, Inx)
                    Dim tTotDeltaY As String = SupGenFormat.FormatSig(TotDeltaY, Inx)
                    Dim TotDis1 As String = SupGenFormat.FormatSig(TotDis, Inx)
                    Dim tOffRef As String = SupGenFormat.FormatSig(OffRef, Inx)
                    ResString = $"{tAngle},{tLinPtx},{tLinPty},{tTotDeltaX},{tTotDeltaY},{TotDis1},{tOffRef}"
                    If ResString.Length <= 80 Then Exit Do
                    Inx -= 1
                Loop While Inx >= 1


            Else
                ' A leading semicolon makes this a comment line in the .pat file, so MakePattern
                ' can write it without breaking the pattern.
                ResString = "; Invalid segment detected"

            End If
        End If

        Return ResString

    End Function

End Module
