' Adds hatch commands that mostly work by queuing AutoCAD's own command-line commands through
' RunCommand. BufferOffset and RestoreBounds build ResultBuffers for BOUNDARY, OFFSET, -HATCH and
' -HATCHEDIT. BufferOffset then asks SupExtDatabase.NewObjectIds for the ids that come after a
' remembered one, to find what each step created. SetCurrent copies a picked hatch's settings into
' HPNAME, HPANG and HPSCALE, which BufferOffset then offers as its prompt defaults. MakePattern's
' Setup option prepares a 1x1 tile with a 0.01 snap. Its Make option writes the geometry drawn in
' that tile to a .pat file, with HatchVect turning each segment into one pattern line.
Imports System.IO
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports ToolPac.SupExtEditor
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Module HatchCmdUtils

    ''' <summary>
    ''' Hatches a band of the given width just inside a picked area, once per pick, until the point
    ''' prompt returns anything but OK. Each pick makes a boundary, offsets a copy toward the picked
    ''' point, hatches between the two loops and erases the copy, so the boundary object itself
    ''' stays in the drawing.
    ''' </summary>
    Public Sub BufferOffset()
        SetCommandHelp(ActEdt, "")
        Dim OffSetDelta As Double = 1.0
        Dim HatchAngle As Double = 0.0
        Dim Obj1 As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim Obj2 As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim Highest As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim objIds As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
        Dim CurPattern As String
        Dim Finished As Boolean

        '*** PickPoint
        Dim OffsetDist As PromptDoubleResult
        Dim PointOptions As PromptPointOptions
        Dim PickPoint As PromptPointResult

        '*** Get hatching Desires
        Dim OffsetDoubleOptions As New PromptDoubleOptions(vbCrLf + "DS> Offset Distance:")
        ' OFFSETDIST is negative while OFFSET is in Through mode, so Abs keeps the offered default
        ' a usable distance.
        OffsetDoubleOptions.DefaultValue = Abs(AcadApp.GetSystemVariable("OFFSETDIST"))
        OffsetDist = ActEdt.GetDouble(OffsetDoubleOptions)
        If OffsetDist.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Sub

        CurPattern = CStr(AcadApp.GetSystemVariable("HPNAME"))
        Dim PatternOptions As New PromptStringOptions(vbCrLf + "DS> Hatch Pattern:")
        ' Falls back to ANSI31 when HPNAME fails SupExtStrings.IsValid.
        PatternOptions.DefaultValue = CStr(IIf(SupExtStrings.IsValid(CurPattern), CurPattern, "ANSI31"))
        Dim PatternResult As PromptResult = ActEdt.GetString(PatternOptions)
        If PatternResult.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Sub

        ' The SOLID test ignores case. A solid fill takes no scale or angle, so those prompts are
        ' skipped and OffSetDelta and HatchAngle keep 1.0 and 0.0.
        If Not PatternResult.StringResult.ToUpper().Equals("SOLID") Then
            Dim ScaleOptions As New PromptDoubleOptions(vbCrLf + "DS> Pattern Scale:")
            ScaleOptions.DefaultValue = CDbl(AcadApp.GetSystemVariable("HPSCALE"))
            Dim ScaleResult As PromptDoubleResult = ActEdt.GetDouble(ScaleOptions)
            ' Scale and angle are kept only when both prompts return OK. Cancelling either one
            ' leaves the defaults of scale 1.0 and angle 0.0, and the command still goes on.
            ' OffSetDelta carries the pattern scale.
            If ScaleResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Dim AngleOptions As New PromptDoubleOptions(vbCrLf + "DS> Pattern Angle:")
                ' HPANG is stored in radians, but the prompt shows and returns degrees.
                AngleOptions.DefaultValue = SupGenConvert.Rad2Deg(CDbl(AcadApp.GetSystemVariable("HPANG")))
                Dim AngleResult As PromptDoubleResult = ActEdt.GetDouble(AngleOptions)
                If AngleResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    OffSetDelta = ScaleResult.Value
                    HatchAngle = AngleResult.Value
                End If
            End If
        End If

        Finished = False
        While Not Finished
            PointOptions = New PromptPointOptions(vbCrLf + "DS> Point Inside Boundary:")
            PickPoint = ActEdt.GetPoint(PointOptions)
            If PickPoint.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    ' Hides the echo of the queued commands. It is set back to 1 before commit.
                    AcadApp.SetSystemVariable("CMDECHO", 0)
                    ''**** boundary around the picked point
                    Highest = SupExtDatabase.LastObjectId(SupExtDatabase.ActDbs)

                    Using rbOffset As New ResultBuffer
                        rbOffset.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_-BOUNDARY"))
                        rbOffset.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Point3d, PickPoint.Value))
                        ' The empty string acts as Enter and ends BOUNDARY's point picking after
                        ' the one point.
                        rbOffset.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ""))
                        RunCommand(rbOffset)
                    End Using

                    objIds = SupExtDatabase.NewObjectIds(SupExtDatabase.ActDbs, Highest, Nothing)
                    ' Goes on only when exactly one new object appeared. If no closed area was
                    ' found, or several objects were made, this pick makes no offset or hatch, and
                    ' the loop asks again.
                    If objIds.Count = 1 Then
                        Obj1 = objIds.Item(0)

                        ''**** offset boundary
                        Using rbOffset2 As New ResultBuffer
                            rbOffset2.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_OFFSET"))
                            rbOffset2.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, OffsetDist.Value)) '  offset distance
                            rbOffset2.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, Obj1)) '  ename of entity to offset
                            ' Passing the inside pick point as the side point puts the offset copy
                            ' inside the boundary. The width of the hatched band is therefore the
                            ' offset distance.
                            rbOffset2.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Point3d, PickPoint.Value)) '  point on which side to offset
                            rbOffset2.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ""))
                            RunCommand(rbOffset2)
                        End Using

                        ''**** Hatch With assoc off
                        objIds = SupExtDatabase.NewObjectIds(SupExtDatabase.ActDbs, Obj1, Nothing)
                        If objIds.Count = 1 Then
                        Obj2 = objIds.Item(0)
                        ' Obj2 is the offset copy, the one object OFFSET made. The hatch is made
                        ' non-associative so that erasing Obj2 afterwards leaves the hatch in
                        ' place.
                        Dim OldAssoc As Object = AcadApp.GetSystemVariable("HPASSOC")
                        ' Turns associativity off here and restores the saved value right after
                        ' the hatch.
                        AcadApp.SetSystemVariable("HPASSOC", 0)

                        ' Passes _P and the pattern name, adds scale and angle only for non-solid
                        ' patterns, and selects both loops with _S. The two empty strings answer
                        ' the closing prompts with Enter.
                        Using rbHatch As New ResultBuffer
                            rbHatch.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_-HATCH"))
                            rbHatch.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_P"))
                            rbHatch.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, PatternResult.StringResult))
                            If Not PatternResult.StringResult.ToUpper().Equals("SOLID") Then 'scale and angle only for a hatch pattern
                                rbHatch.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, OffSetDelta))
                                rbHatch.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, HatchAngle))
                            End If
                            rbHatch.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_S"))
                            rbHatch.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, Obj1))
                            rbHatch.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, Obj2))
                            rbHatch.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ""))
                            rbHatch.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ""))
                            RunCommand(rbHatch)
                        End Using
                        AcadApp.SetSystemVariable("HPASSOC", OldAssoc)
                        ' Only the offset copy is erased; the boundary Obj1 stays in the drawing.
                        ObjectErase(SupExtDatabase.ActDbs, Obj2)
                        End If
                    End If

                    AcadApp.SetSystemVariable("CMDECHO", 1)
                    acTrans.Commit()
                End Using 'Transaction
            Else
                ' Any status other than OK at the point prompt, such as Enter or Esc, ends the
                ' command.
                Finished = True
            End If
        End While
    End Sub

    ''' <summary>
    ''' Copies a picked hatch's pattern into the current hatch defaults and echoes it. The angle and
    ''' scale are copied only for non-solid patterns. PatternAngle is in radians, as HPANG is, so
    ''' the echoed angle is in radians too.
    ''' </summary>
    Public Sub SetCurrent()
        SetCommandHelp(ActEdt, "")
        Dim Peo1 As New PromptEntityOptions(vbLf & "DS> Select Existing Hatch:")
        Peo1.SetRejectMessage(vbLf & "DS> Selection Error !")
        Peo1.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Hatch), True)
        Dim Per1 As PromptEntityResult
        Per1 = ActEdt.GetEntity(Peo1)
        If Per1.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Sub
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim HatchObj As Autodesk.AutoCAD.DatabaseServices.Hatch = CType(Per1.ObjectId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Hatch)
            Dim Str1 As String = "DS> Name: [" & HatchObj.PatternName & "]"
            ' This match is case-sensitive, unlike the ToUpper test in BufferOffset.
            If HatchObj.PatternName.Equals("SOLID") = True Then
                AcadApp.SetSystemVariable("HPNAME", HatchObj.PatternName)
            Else
                AcadApp.SetSystemVariable("HPNAME", HatchObj.PatternName)
                AcadApp.SetSystemVariable("HPANG", HatchObj.PatternAngle)
                Str1 = Str1 & "  Angle: [" & HatchObj.PatternAngle & "]"
                AcadApp.SetSystemVariable("HPSCALE", HatchObj.PatternScale)
                Str1 = Str1 & "  Scale: [" & HatchObj.PatternScale & "]"
            End If
            EchoString(ActEdt, Str1, True)
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Has two options. Setup draws the unit tile to work in. Make writes each picked object's
    ''' segments to a chosen .pat file, one HatchVect line per segment, under a header named after
    ''' the file.
    ''' </summary>
    Public Sub MakePattern()
        SetCommandHelp(ActEdt, "")
        Dim Option1 As String
        Option1 = AcdApp.PmtGetKeyWord("DS> Select Option ", "Make Setup", "", False)
        Select Case Option1
            Case "Make"
                Dim LayFilt(0) As Short
                Dim LayNam(0) As String
                LayFilt(0) = 0
                ' A single filter pair with group code 0, the entity-type code, matched against
                ' GenOther.ObjPointsStr.
                LayNam(0) = GenOther.ObjPointsStr
                Dim Selec1 As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Hatch Components ...", LayFilt, LayNam)
                If Selec1.Count <= 0 Then Exit Sub
                Dim SavDia As New SaveFileDialog With {.Filter = "AutoCAD Hatch Patterns (*.pat)|*.pat", .Title = "Output File"}
                If SavDia.ShowDialog <> DialogResult.OK Then Exit Sub
                Dim HatchSegments As New List(Of String)
                Dim Pline1 As List(Of GenTypeDef.PointXYZ)
                Dim Count As Short
                For Each entId As Long In Selec1
                    Pline1 = GenOther.ObjPointsGetX(entId, 0.05)
                    ' A single point becomes a dot line. Any other object becomes one line per
                    ' pair of neighbouring points, so four points give three segments.
                    If Pline1.Count = 1 Then 'it is point 
                        HatchSegments.Add(HatchVect(Pline1.Item(0), Pline1.Item(0)))
                    Else
                        For Count = 0 To Pline1.Count - 1
                            ' This guard skips the last index, whose pair would run past the end
                            ' of the list.
                            If Count < (Pline1.Count - 1) Then
                                HatchSegments.Add(HatchVect(Pline1.Item(Count), Pline1.Item(Count + 1)))
                            End If
                        Next
                    End If
                Next
                ' This stops before the save dialog's file is opened for writing, so no file is
                ' created when there are no segments.
                If HatchSegments.Count = 0 Then
                    EchoString(ActEdt, "No valid segments generated!", True)
                    Exit Sub
                End If
                Dim PatName As String = System.IO.Path.GetFileNameWithoutExtension(SavDia.FileName)
                Using StrWrite As New StreamWriter(SavDia.FileName)
                    ' The header has the form "*name,description", and both parts here come from
                    ' the chosen file name.
                    StrWrite.WriteLine(String.Format("*{0},{0} Pattern", PatName))
                    For Each HatchLine As String In HatchSegments
                        StrWrite.WriteLine(HatchLine)
                    Next
                    StrWrite.Close()
                End Using
                Exit Sub
            Case "Setup"
                ' Zooms to the unit square with a 0.05 margin and outlines it with GrDraw.
                ZoomWindow(SupExtEditor.ActEdt, New Point3d(0, 0, 0), New Point3d(1, 1, 0), 0.05)
                GrDraw(New Point3d(0, 0, 0), New Point3d(0, 1, 0), 1, False)
                GrDraw(New Point3d(0, 1, 0), New Point3d(1, 1, 0), 1, False)
                GrDraw(New Point3d(1, 1, 0), New Point3d(1, 0, 0), 1, False)
                GrDraw(New Point3d(1, 0, 0), New Point3d(0, 0, 0), 1, False)
                ' The 0.01 snap matches the two-decimal rounding in HatchVect, so snapped
                ' endpoints pass through that rounding unchanged.
                AcadApp.SetSystemVariable("SNAPUNIT", New Point2d(0.01, 0.01))
                AcadApp.SetSystemVariable("SNAPMODE", 1)

                EchoString(ActEdt, "All objects must be lie on or within this 1x1 square and points must use", True)
                EchoString(ActEdt, "this snap setting, all endpoint coords will be rounded to 2 decimal points.", True)
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Returns one .pat line in the field order angle, x-origin, y-origin, delta-x, delta-y, dash,
    ''' gap. The origin is the first point and the dash is the segment length. Delta and gap are
    ''' chosen so that copies of the segment repeat across a unit grid. When no such fit is found,
    ''' it returns a ';' comment line instead.
    ''' </summary>
    Private Function HatchVect(ByVal LinPt1 As GenTypeDef.PointXYZ, ByVal LinPt2 As GenTypeDef.PointXYZ) As String
        HatchVect = ""
        ' Only X and Y are rounded and used; Z plays no part.
        LinPt1.X = Round(LinPt1.X, 2)
        LinPt1.Y = Round(LinPt1.Y, 2)
        LinPt2.X = Round(LinPt2.X, 2)
        LinPt2.Y = Round(LinPt2.Y, 2)
        Dim LinPatX, LinPatY, LinAngle, LinDist As Double
        ' A zero-length segment becomes a dot. Its rows run at angle 0 and lie 1 apart. Each row
        ' is a dash of 0 and then a gap of 1, so there is one dot per unit tile.
        If GenMath.PntEqualX(LinPt1, LinPt2, False, 0.00000001) = True Then   '"zero" length line segment
            Dim sX As String = SupGenFormat.FormatSig(LinPt1.X, 8)
            Dim sY As String = SupGenFormat.FormatSig(LinPt1.Y, 8)
            HatchVect = String.Format("0,{0},{1},0,1,0,-1", sX, sY)
            Exit Function
        End If
        Dim DoDash1 As Boolean = False
        Dim LinPatd, Ang1, Ang2, Anga, MinAng, MinLen1, MinLen2, DeltaX, DeltaY, SideY, Rat1, InvDelta, DeltaXr, DeltaYr As Double
        LinDist = GenMath.DistanceX(LinPt1, LinPt2, False)
        Ang1 = SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(LinPt1), GenTypeDef.XYZ2P3D(LinPt2))
        Ang2 = SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(LinPt2), GenTypeDef.XYZ2P3D(LinPt1))
        '
        If SupGenDouble.FuzzEqual(LinPt1.X, LinPt2.X, 0.0001) Or SupGenDouble.FuzzEqual(LinPt1.Y, LinPt2.Y, 0.0001) Then
            LinPatX = 0.0
            LinPatY = 1.0
            LinPatd = LinDist - 1.0
            DoDash1 = True
        Else  '****** sloped line
            ' Folds the direction into [0, PI) by taking whichever of the two directions lies
            ' below PI.
            Anga = CDbl(IIf(Ang1 < PI, Ang1, Ang2))
            DeltaX = Abs(LinPt2.X - LinPt1.X)
            DeltaY = Abs(LinPt2.Y - LinPt1.Y)
            '
            Rat1 = 1.0
            DeltaYr = 1.0
            ' These default deltas per 45-degree octant are the ones kept when the run-to-rise
            ' ratio is a whole number or the deltas are equal, which is the Rat1 = 1 case.
            Select Case Fix(Anga / (PI / 4)) '45 degree sections
                Case 0
                    LinPatX = Abs(Abs(1.0 / Sin(Anga)) - Abs(Cos(Anga)))
                    LinPatY = Abs(Sin(Anga))
                    '** aligned X
                Case 1
                    LinPatX = Abs(Sin(Anga))
                    LinPatY = Abs(Cos(Anga))
                Case 2
                    LinPatX = Abs(Abs(1.0 / Cos(Anga)) - Abs(Sin(Anga)))
                    LinPatY = Abs(Cos(Anga))
                    '** aligned Y
                Case 3
                    LinPatX = Abs(Cos(Anga))
                    LinPatY = Abs(Sin(Anga))
            End Select
            '**** increments of both x and y
            If (SupGenDouble.FuzzEqual(DeltaX, DeltaY, 0.001) = False) Then
                InvDelta = CDbl(IIf(DeltaX < DeltaY, 1.0 / DeltaX, 1.0 / DeltaY))     'to make 1 the Delta Length
                DeltaXr = CDbl(IIf(DeltaX < DeltaY, DeltaY / DeltaX, DeltaX / DeltaY))
                DeltaYr = DeltaXr * Rat1
                If (SupGenDouble.FuzzEqual(DeltaXr, Math.Round(DeltaXr, 0), 0.001) = False) Then
                    ' Finds the smallest multiplier from 2 to 100 that makes the ratio nearly
                    ' whole. If none works, Rat1 ends at 101.
                    While (Rat1 <= 100.0 And (SupGenDouble.FuzzEqual(DeltaYr, Round(DeltaYr, 0), 0.001) = False))
                        Rat1 += 1.0
                        DeltaYr = DeltaXr * Rat1
                    End While
                    If (Rat1 > 1.0 And Rat1 <= 100.0) Then
                        Dim DLX, DLY, DLen, AngMin, Angle1, LineL As Double
                        ' DLX and DLY form the smallest lattice step along the line, and DLen is
                        ' its length. In the example above they are 3 and 2, and DLen is about
                        ' 3.6056.
                        DLX = DeltaX * InvDelta * Rat1
                        DLY = DeltaY * InvDelta * Rat1
                        DLen = Math.Sqrt(DLX * DLX + DLY * DLY)
                        AngMin = 1.0
                        Angle1 = 1.0
                        ' Walks whole X steps and keeps the point where the line passes closest to
                        ' the next grid row, measured vertically. A new minimum is found without
                        ' advancing, so each Angle1 is visited twice. For the example, Angle1 = 1
                        ' gives SideY 0.3333 and MinAng 1.2019.
                        While Angle1 < (DLX - 0.5)
                            LineL = Angle1 * (DeltaY / DeltaX)
                            SideY = CDbl(IIf(Anga < (PI / 2), 1.0 + Fix(LineL) - LineL, LineL - Fix(LineL)))
                            If SideY < AngMin Then
                                '**** We have a new rise
                                MinAng = Math.Sqrt(Angle1 * Angle1 + LineL * LineL)
                                AngMin = SideY
                            Else
                                'to avoid infinite loop
                                Angle1 += 1.0
                            End If
                            ' Splits the vertical gap AngMin into an along-line part and an
                            ' across-line part. For the example, this gives delta-x 1.3868,
                            ' delta-y 0.2774 (which is 1/sqrt(13)) and gap 0.7211 - 3.6056 =
                            ' -2.8844.
                            If AngMin < 1.0 Then
                                MinLen1 = DLY * AngMin / DLen
                                MinLen2 = DLX * AngMin / DLen
                                LinPatX = CDbl(IIf(Anga > (PI / 2), MinAng + (-MinLen1), MinAng + MinLen1))
                                LinPatY = MinLen2
                                LinPatd = LinDist - DLen
                                DoDash1 = True
                            End If
                        End While
                    End If    '**** rat1>1
                End If    '**** DeltaX <> Integer
            End If   '**** DeltaX/DeltaY
            ' In this case the repeat length along the line is 1/LinPatY. For (0,0)-(1,0.5), the
            ' angle is 26.57 degrees and case 0 applies. That gives LinPatX 1.3416, LinPatY 0.4472
            ' and gap 1.1180 - 2.2361 = -1.1180.
            If (Rat1 = 1.0) Then    'because the spac is 1

                LinPatd = LinDist - Abs(Rat1 * (1.0 / LinPatY))
                DoDash1 = True
            End If
        End If
        ' DoDash1 stays False when the multiplier search ran past 100. In that case Rat1 is
        ' neither 1 nor in the 2 to 100 range.
        If (DoDash1 = True) Then
            LinAngle = SupGenConvert.Rad2Deg(Ang1)
            Dim Sig2 As Short = 16
            Dim LinAngleS As String
            Dim LinPatXS As String
            Dim LinPatYS As String
            Dim LinPatdS As String
            Dim LinDistS As String
            Dim LinLenS As String
            Dim LinPatLS As String
            ' Starts at 16 significant digits and drops one digit at a time until the line fits in
            ' the 80 characters a .pat line allows. If it never fits, the one-digit attempt is
            ' kept.
            Do
                LinAngleS = SupGenFormat.FormatSig(LinAngle, Sig2)
                LinPatXS = SupGenFormat.FormatSig(LinPt1.X, Sig2)
                LinPatYS = SupGenFormat.FormatSig(LinPt1.Y, Sig2)
                LinPatdS = SupGenFormat.FormatSig(LinPatX, Sig2)
                LinDistS = SupGenFormat.FormatSig(LinPatY, Sig2)
                LinLenS = SupGenFormat.FormatSig(LinDist, Sig2)
                LinPatLS = SupGenFormat.FormatSig(LinPatd, Sig2)
                ' The fields are Ang1 in degrees, the first point, LinPatX and LinPatY as the
                ' deltas, LinDist as the dash and LinPatd as the gap.
                HatchVect = String.Format("{0},{1},{2},{3},{4},{5},{6}", LinAngleS, LinPatXS, LinPatYS, LinPatdS, LinDistS, LinLenS, LinPatLS)
                If HatchVect.Length <= 80 Then Exit Do
                Sig2 -= 1
            Loop Until Sig2 < 1
        Else
            ' The leading ';' makes the line a comment in the .pat file, so the segment is left
            ' out of the pattern.
            HatchVect = "; Invalid segment detected"    '"invisible" (to AutoCAD) comment
        End If
    End Function

    ''' <summary>
    ''' Lets the user select only HATCH entities. For each one it queues -HATCHEDIT and answers the
    ''' Boundary, Polyline and Yes prompts, which recreates a polyline boundary and associates it
    ''' with that hatch.
    ''' </summary>
    Public Sub RestoreBounds()
        SetCommandHelp(ActEdt, "")
        Dim Filt1 As SelectionFilter
        Dim Typ2 As New List(Of TypedValue)
        Typ2.Add(New TypedValue(DxfCode.Start, "HATCH"))
        Filt1 = New SelectionFilter(Typ2.ToArray())
        Dim rdSetes As PromptSelectionResult
        rdSetes = ActEdt.GetSelection(Filt1)
        If rdSetes.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Sub
        Dim entIds As List(Of ObjectId) = New List(Of ObjectId)(rdSetes.Value.GetObjectIds())
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            ' Hides the echo of the queued HATCHEDIT commands, then sets it back to 1 once all the
            ' selected hatches are done.
            AcadApp.SetSystemVariable("CMDECHO", 0)
            For Each acId As Autodesk.AutoCAD.DatabaseServices.ObjectId In entIds
                Using acResBuf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                    acResBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_-HATCHEDIT"))
                    acResBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, acId))
                    acResBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_B"))
                    acResBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_P"))
                    acResBuf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_Y"))
                    SupExtEditor.RunCommand(acResBuf)
                End Using
            Next
            AcadApp.SetSystemVariable("CMDECHO", 1)
            acTrans.Commit()
        End Using
    End Sub
End Module
