' Provides interactive commands for hatches in the active drawing. BufferOffset hatches the region
' formed by a picked boundary and its offset copy. MakePattern turns selected segments into a
' hatch pattern file. SetCurrent copies an existing hatch's pattern into the current hatch
' defaults, and RestoreBounds rebuilds hatch boundaries. The editing commands send ResultBuffer
' token sequences through RunCommand, then find the created objects by comparing against an object
' id recorded before the call. MakePattern's Setup option sets up the unit square and 0.01 snap
' that HatchVect's two-decimal rounding expects.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Module HatchCmdUtils
    ''' <summary>
    ''' Repeats for each picked point until the point prompt is cancelled: trace a boundary with
    ''' -BOUNDARY, offset it toward the picked point, hatch with both curves selected, then erase
    ''' the offset copy so the traced boundary and the hatch remain. Distance, pattern, scale and
    ''' angle are asked once and reused for every point.
    ''' </summary>
    Public Sub BufferOffset()
        'Purpose: method will create hatch boundary at an offset from a selected point
        'Added: 12/14/2020
        SetCommandHelp(ActEdt, "")

        Dim PatScale As Double = 1.0
        Dim PatAngle As Double = 0.0
        Dim KeepGoing As Boolean

        Dim DistPmtOpts As New PromptDoubleOptions("" & vbCrLf & "DS> Offset Distance:")
        ' The absolute value keeps the default distance positive even when OFFSETDIST holds a
        ' negative value.
        DistPmtOpts.DefaultValue = Math.Abs(Application.GetSystemVariable("OFFSETDIST"))
        Dim DistRslt As PromptDoubleResult = ActEdt.GetDouble(DistPmtOpts)
        If DistRslt.Status <> PromptStatus.OK Then Exit Sub

        Dim CrntPattern As String = CStr(Application.GetSystemVariable("HPNAME"))
        Dim PatternPmtOpts As New PromptStringOptions("" & vbCrLf & "DS> Hatch Pattern:")
        ' Falls back to ANSI31 when the current HPNAME fails IsValid.
        PatternPmtOpts.DefaultValue = IIf(IsValid(CrntPattern), CrntPattern, "ANSI31")
        Dim PatternRslt As PromptResult = ActEdt.GetString(PatternPmtOpts)
        If PatternRslt.Status <> PromptStatus.OK Then Exit Sub

        ' SOLID takes no scale or angle, so these prompts are skipped and the -HATCH call below
        ' leaves them out; ToUpper makes the test case-insensitive.
        If PatternRslt.StringResult.ToUpper.Equals("SOLID") = False Then
            Dim ScalePmtOpts As New PromptDoubleOptions("" & vbCrLf & "DS> Pattern Scale:")
            ScalePmtOpts.DefaultValue = CDbl(Application.GetSystemVariable("HPSCALE"))
            Dim ScaleRslt As PromptDoubleResult = ActEdt.GetDouble(ScalePmtOpts)
            ' Scale and angle are applied only if both prompts succeed; cancelling either keeps
            ' 1.0 and 0.0 rather than ending the command.
            If ScaleRslt.Status = PromptStatus.OK Then
                Dim AnglePmtOpts As New PromptDoubleOptions("" & vbCrLf & "DS> Pattern Angle:")
                AnglePmtOpts.DefaultValue = CDbl(Application.GetSystemVariable("HPANG"))
                Dim AngleRslt As PromptDoubleResult = ActEdt.GetDouble(AnglePmtOpts)
                If AngleRslt.Status = PromptStatus.OK Then
                    PatScale = ScaleRslt.Value
                    PatAngle = AngleRslt.Value
                End If
            End If
        End If

        KeepGoing = False
        ' KeepGoing marks the exit: it turns True only when the point prompt returns anything
        ' other than OK.
        Do Until KeepGoing = True
            Dim PointPmtOpts As New PromptPointOptions("" & vbCrLf & "DS> Point Inside Boundary:")
            Dim PointRslt As PromptPointResult = ActEdt.GetPoint(PointPmtOpts)
            If PointRslt.Status <> PromptStatus.OK Then
                KeepGoing = True
            Else
                Using dbTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Application.SetSystemVariable("CMDECHO", 0)
                    ' Recording the last object id before -BOUNDARY lets NewObjectIds pick out
                    ' only what that command created.
                    Dim LastId As ObjectId = LastObjectId(ActDbs)
                    Using NewBuffer As New ResultBuffer
                        NewBuffer.Add(New TypedValue(LispDataType.Text, "_-BOUNDARY"))
                        NewBuffer.Add(New TypedValue(LispDataType.Point3d, PointRslt.Value))
                        ' The empty string answers the next prompt with Enter, ending the pick
                        ' sequence after the single point.
                        NewBuffer.Add(New TypedValue(LispDataType.Text, ""))
                        RunCommand(NewBuffer)
                    End Using

                    Dim NewEntsId As List(Of ObjectId) = NewObjectIds(ActDbs, LastId, Nothing)
                    ' Continues only when -BOUNDARY produced exactly one object; otherwise this
                    ' point is skipped and the loop asks for the next one.
                    If NewEntsId.Count = 1 Then
                        Dim BoundaryId As ObjectId = NewEntsId.Item(0)
                        Dim BufferId As ObjectId

                        Using NewBuffer As New ResultBuffer
                            NewBuffer.Add(New TypedValue(LispDataType.Text, "_OFFSET"))
                            NewBuffer.Add(New TypedValue(LispDataType.Double, DistRslt.Value))
                            NewBuffer.Add(New TypedValue(LispDataType.ObjectId, BoundaryId))
                            ' Reusing the picked interior point as the side point places the copy
                            ' toward that point; for a 10x10 square and distance 1 the copy is an
                            ' 8x8 square.
                            NewBuffer.Add(New TypedValue(LispDataType.Point3d, PointRslt.Value))
                            NewBuffer.Add(New TypedValue(LispDataType.Text, ""))
                            RunCommand(NewBuffer)
                        End Using
                        ' The offset copy is taken to be the only object that OFFSET adds.
                        Dim BufferIds As List(Of ObjectId) = NewObjectIds(ActDbs, BoundaryId, Nothing)
                        ' If OFFSET yields no object or several, no hatch is made for this point
                        ' and the traced boundary stays in the drawing.
                        If BufferIds.Count = 1 Then
                        BufferId = BufferIds.Item(0)

                        Dim OldAssoc As Object = Application.GetSystemVariable("HPASSOC")
                        ' HPASSOC is forced to 0 so the hatch is not left associated with the
                        ' offset copy that is erased at the end of this block.
                        Application.SetSystemVariable("HPASSOC", 0)
                        Using NewBuffer As New ResultBuffer
                            NewBuffer.Add(New TypedValue(LispDataType.Text, "_-HATCH"))
                            NewBuffer.Add(New TypedValue(LispDataType.Text, "_P"))
                            NewBuffer.Add(New TypedValue(LispDataType.Text, PatternRslt.StringResult))
                            If PatternRslt.StringResult.ToUpper.Equals("SOLID") = False Then
                                NewBuffer.Add(New TypedValue(LispDataType.Double, PatScale))
                                NewBuffer.Add(New TypedValue(LispDataType.Double, PatAngle))
                            End If
                            ' After _S both curves are selected; the first empty string closes
                            ' object selection and the second ends -HATCH.
                            NewBuffer.Add(New TypedValue(LispDataType.Text, "_S"))
                            NewBuffer.Add(New TypedValue(LispDataType.ObjectId, BoundaryId))
                            NewBuffer.Add(New TypedValue(LispDataType.ObjectId, BufferId))
                            NewBuffer.Add(New TypedValue(LispDataType.Text, ""))
                            NewBuffer.Add(New TypedValue(LispDataType.Text, ""))
                            RunCommand(NewBuffer)
                        End Using
                        ' Puts back the value read before the change, so the user's HPASSOC
                        ' setting survives the command.
                        Application.SetSystemVariable("HPASSOC", OldAssoc)

                        ' Only the offset copy is erased; the traced boundary is kept.
                        ObjectErase(ActDbs, BufferId)
                        End If

                    End If
                    ' CMDECHO is set to 1, not to its earlier value, and the transaction commits
                    ' even when no hatch was made.
                    Application.SetSystemVariable("CMDECHO", 1)
                    dbTrans.Commit()

                End Using
            End If
        Loop
    End Sub
    Public Sub MakePattern()
        'Purpose: method transforms a set of existing line segments (AutoCAD POLYLINEs) and
        '         converts them to a AutoCAD HATCH pattern file (*.pat).
        '         Note user is expected to complete the pattern ID line.
        '         Pattern file is NOT added to SpPat Data Table!!
        'Added: 12/21/2020
        SetCommandHelp(ActEdt, "")

        Dim UsrOption As String = AcdApp.PmtGetKeyWord("DS> Select Option ", "Make Setup", "", False)
        ' Any result other than Make or Setup, such as a cancelled prompt, falls through and does
        ' nothing.
        If UsrOption = "Make" Then
            ' Filter code 0 is the DXF entity-type code, so selection is limited to the type names
            ' returned by ObjPointsStr.
            Dim FilterTypes() As Short = New Short() {0}
            Dim FilterVals() As String = New String() {ObjPointsStr()}
            Dim SetRslts As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Hatch Components ...", FilterTypes, FilterVals)

            If SetRslts.Count > 0 Then
                Dim PatFileDlog As New System.Windows.Forms.SaveFileDialog
                Dim VectStr As String
                Dim PatDefs As New List(Of String)

                PatFileDlog.Filter = "AutoCAD Hatch Patterns (*.pat)|*.pat"
                PatFileDlog.Title = "Output File"
                If PatFileDlog.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                For Each SegEntId As Long In SetRslts
                    ' A single returned point is written as a dot line; otherwise each consecutive
                    ' pair becomes one pattern line, so n vertices give n-1 lines and an empty
                    ' list adds nothing.
                    Dim SegPnts As List(Of GenTypeDef.PointXYZ) = ObjPointsGetX(SegEntId, 0.05)
                    If SegPnts.Count = 1 Then
                        VectStr = HatchVect(SegPnts.Item(0), SegPnts.Item(0))
                        PatDefs.Add(VectStr)
                    Else
                        For I As Short = 0 To SegPnts.Count - 1 Step 1
                            ' The guard stops before the last index, where I + 1 would run past
                            ' the list.
                            If I < SegPnts.Count - 1 Then
                                VectStr = HatchVect(SegPnts.Item(I), SegPnts.Item(I + 1))
                                PatDefs.Add(VectStr)
                            End If
                        Next
                    End If

                Next

                If PatDefs.Count > 0 Then
                    Dim PatName As String = System.IO.Path.GetFileNameWithoutExtension(PatFileDlog.FileName)
                    Using PatFile As New System.IO.StreamWriter(PatFileDlog.FileName)
                        ' The chosen file is overwritten; saving as Brick.pat writes the header
                        ' "*Brick,Brick Pattern" followed by one line per entry in PatDefs.
                        PatFile.WriteLine(String.Format("*{0},{0} Pattern", PatName))
                        For Each VectStr In PatDefs
                            PatFile.WriteLine(VectStr)
                        Next
                        PatFile.Close()
                    End Using
                Else
                    EchoString(ActEdt, "No valid segments generated!", True)
                End If
            End If
        ElseIf UsrOption = "Setup" Then
            ' Zooms to the square from (0,0) to (1,1) and outlines it with four GrDraw calls, one
            ' per side.
            ZoomWindow(ActEdt, New Point3d(0, 0, 0), New Point3d(1.0, 1.0, 0), 0.05)
            GrDraw(New Point3d(0, 0, 0), New Point3d(0, 1.0, 0), 1, False)
            GrDraw(New Point3d(0, 1.0, 0), New Point3d(1.0, 1.0, 0), 1, False)
            GrDraw(New Point3d(1.0, 1.0, 0), New Point3d(1.0, 0, 0), 1, False)
            GrDraw(New Point3d(1.0, 0, 0), New Point3d(0, 0, 0), 1, False)
            ' A 0.01 snap with snap mode on keeps picked coordinates on the grid that HatchVect
            ' rounds to, so rounding does not move the points.
            Application.SetSystemVariable("SNAPUNIT", New Point2d(0.01, 0.01))
            Application.SetSystemVariable("SNAPMODE", 1)
            EchoString(ActEdt, "All objects must be lie on or within this 1x1 square and points must use", True)
            EchoString(ActEdt, "this snap setting, all endpoint coords will be rounded to 2 decimal points.", True)
        End If
    End Sub
    ''' <summary>
    ''' Copies the pattern of a picked hatch into HPNAME, HPANG and HPSCALE and echoes what was set;
    ''' a SOLID hatch updates only HPNAME.
    ''' </summary>
    Public Sub SetCurrent()
        SetCommandHelp(ActEdt, "")

        Dim SelNewOpts As New PromptEntityOptions(vbLf & "DS> Select Existing Hatch:")
        SelNewOpts.SetRejectMessage(vbLf & "DS> Selection Error !")
        SelNewOpts.AddAllowedClass(GetType(Hatch), True)

        Dim SelResult As PromptEntityResult = ActEdt.GetEntity(SelNewOpts)
        If SelResult.Status <> PromptStatus.OK Then Exit Sub

        Using dbTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The hatch is opened for read only; the transaction just scopes that read.
            Dim SelHatch As Hatch = SelResult.ObjectId.GetObject(OpenMode.ForRead)
            Dim OutStr As String = "DS> Name: [" & SelHatch.PatternName & "]"
            ' This comparison is exact-case, unlike the ToUpper test in BufferOffset.
            If SelHatch.PatternName.Equals("SOLID") Then
                Application.SetSystemVariable("HPNAME", SelHatch.PatternName)
            Else
                Application.SetSystemVariable("HPNAME", SelHatch.PatternName)
                Application.SetSystemVariable("HPANG", SelHatch.PatternAngle)
                OutStr &= "  Angle: [" & SelHatch.PatternAngle & "]"
                Application.SetSystemVariable("HPSCALE", SelHatch.PatternScale)
                OutStr &= "  Scale: [" & SelHatch.PatternScale & "]"
            End If
            EchoString(ActEdt, OutStr, True)
            dbTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Runs the boundary option of -HATCHEDIT on every selected hatch; the DXF type filter lets
    ''' only HATCH entities into the selection.
    ''' </summary>
    Public Sub RestoreBounds()
        SetCommandHelp(ActEdt, "")

        Dim SearchPrams As New List(Of TypedValue)
        SearchPrams.Add(New TypedValue(DxfCode.Start, "HATCH"))
        Dim PickFilter As New SelectionFilter(SearchPrams.ToArray)
        Dim SelResult As PromptSelectionResult = ActEdt.GetSelection(PickFilter)

        If SelResult.Status = PromptStatus.OK Then
            ' Ids are copied into a list so each hatch gets its own -HATCHEDIT call in turn.
            Dim ReInits As New List(Of ObjectId)(SelResult.Value.GetObjectIds)
            Using dbTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Application.SetSystemVariable("CMDECHO", 0)
                For Each ObjId As ObjectId In ReInits
                    ' Each buffer carries the hatch id and the option answers, making one complete
                    ' command per hatch.
                    Using NewBuffer As New ResultBuffer
                        NewBuffer.Add(New TypedValue(LispDataType.Text, "_-HATCHEDIT"))
                        NewBuffer.Add(New TypedValue(LispDataType.ObjectId, ObjId))
                        NewBuffer.Add(New TypedValue(LispDataType.Text, "_B")) 'BOUNDARY
                        NewBuffer.Add(New TypedValue(LispDataType.Text, "_P")) 'POINT
                        NewBuffer.Add(New TypedValue(LispDataType.Text, "_Y")) 'YES
                        RunCommand(NewBuffer)
                    End Using
                Next
                Application.SetSystemVariable("CMDECHO", 1)
                dbTrans.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Turns one segment into one .pat line: a dash as long as the segment starting at LinPt1, with
    ''' the family offset and gap chosen so the dash repeats; returns a line starting with ';' when
    ''' no offsets are found.
    ''' </summary>
    Private Function HatchVect(ByVal LinPt1 As GenTypeDef.PointXYZ, ByVal LinPt2 As GenTypeDef.PointXYZ) As String
        Dim RetStr As String = ""

        ' Two-decimal rounding matches the 0.01 snap that Setup turns on.
        LinPt1.X = Math.Round(LinPt1.X, 2)
        LinPt1.Y = Math.Round(LinPt1.Y, 2)
        LinPt2.X = Math.Round(LinPt2.X, 2)
        LinPt2.Y = Math.Round(LinPt2.Y, 2)

        If GenMath.PntEqualX(LinPt1, LinPt2, False, 0.00000001) Then
            'Line segment is Drawn in PLAN and has no elevation; treat contour poit as a dot (point)
            'FORMAT: ANGLE, X, Y, DeltaX, DeltaY, DASH, GAP
            'e.g. Top tick mark plotted at the origin in AutoCad
            '     0,0,0,0,1,0,-1 
            Dim X1 As String = SupGenFormat.FormatSig(LinPt1.X, 8)
            Dim Y1 As String = SupGenFormat.FormatSig(LinPt1.Y, 8)
            ' A point at (0.25,0.5) gives angle 0, origin (0.25,0.5), offsets 0 and 1, a zero dash
            ' and a gap of -1.
            RetStr = String.Format("0,{0},{1},0,1,0,-1", X1, Y1)
        Else

            'INPUT: PT1=(X1,Y1), PT2=(X2,Y2), ERROR=E
            '   Find: DELTA_X, DELTA_Y and APPROX_DIST

            Dim CrackCalced As Boolean = False
            ' DistApprox becomes the dash length; every crack value below is this length minus the
            ' repeat period.
            Dim DistApprox As Double = GenMath.DistanceX(LinPt1, LinPt2, False) 'Estimated segment length
            ' AngSeg, from LinPt1 to LinPt2, is what gets written as the angle; AngSegRev is used
            ' only to fold the angle below pi for the offset math.
            Dim AngSeg As Double = SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(LinPt1), GenTypeDef.XYZ2P3D(LinPt2))
            Dim AngSegRev As Double = SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(LinPt2), GenTypeDef.XYZ2P3D(LinPt1))
            Dim X_Krack As Double           'X-Crack value
            Dim Delta_X As Double          'X Offset
            Dim Delta_Y As Double          'Y Offset
            Dim DistApprox_Seg As Double

            ' Horizontal and vertical segments need no search: offset (0,1) stacks copies one unit
            ' apart and the gap repeats the dash every unit, so (0,0)-(0.4,0) gives dash 0.4 and
            ' gap -0.6.
            If SupGenDouble.FuzzEqual(LinPt1.X, LinPt2.X, 0.0001) Or SupGenDouble.FuzzEqual(LinPt1.Y, LinPt2.Y, 0.0001) Then
                Delta_X = 0
                Delta_Y = 1
                X_Krack = DistApprox - 1
                CrackCalced = True
            Else
                ' Both directions describe the same line, so whichever has an angle below pi is
                ' used.
                Dim AngRad As Double = IIf(AngSeg < Math.PI, AngSeg, AngSegRev)

                Dim Scale_Mnr As Double     'Scale to a unit MINOR axis

                Dim X_Exp As Double = Math.Abs(LinPt2.X - LinPt1.X)
                Dim Y_Exp As Double = Math.Abs(LinPt2.Y - LinPt1.Y)

                Dim Ratio_MjrMnr As Double = 1
                Dim Y_Coef0 As Double = 1
                Dim Y_CoefYs As Double
                ' The angle over 45 degrees, truncated, picks octant 0 to 3; cases 0 and 2 use a
                ' reciprocal form, cases 1 and 3 plain sine and cosine.
                Dim Nu_Axis As Double = Fix(AngRad / (Math.PI / 4))
                ' For (0,0)-(0.5,0.25), about 26.57 degrees, case 0 gives Delta_X = |2.236 -
                ' 0.894| = 1.342 and Delta_Y = 0.447; the extent ratio 2 is whole, so the crack is
                ' 0.559 - 1/0.447 = -1.677.
                Select Case Nu_Axis
                    Case 0
                        'X-axis is major; y-axis is minor
                        Delta_X = Math.Abs(Math.Abs(1 / Math.Sin(AngRad)) - Math.Abs(Math.Cos(AngRad)))
                        Delta_Y = Math.Abs(Math.Sin(AngRad))
                    Case 1
                        ' Y-axis is major; x-axis is minor
                        Delta_X = Math.Abs(Math.Sin(AngRad))
                        Delta_Y = Math.Abs(Math.Cos(AngRad))
                    Case 2
                        Delta_X = Math.Abs(Math.Abs(1 / Math.Cos(AngRad)) - Math.Abs(Math.Sin(AngRad)))
                        Delta_Y = Math.Abs(Math.Cos(AngRad))
                    Case 3
                        Delta_X = Math.Abs(Math.Cos(AngRad))
                        Delta_Y = Math.Abs(Math.Sin(AngRad))
                End Select
                ' Equal extents mean a 45 degree segment; Ratio_MjrMnr stays 1 and the final crack
                ' uses the octant deltas directly.
                If SupGenDouble.FuzzEqual(X_Exp, Y_Exp, 0.001) Then
                    'No adjustments needed; segment is at a 45 degree angle
                Else
                    'Find nearest round number for the ratio of each coefficient
                    If X_Exp < Y_Exp Then
                        Scale_Mnr = 1 / X_Exp
                        Y_CoefYs = Y_Exp / X_Exp
                    Else
                        Scale_Mnr = 1 / Y_Exp
                        Y_CoefYs = X_Exp / Y_Exp
                    End If

                    ' Gives the same values as the If block above: the reciprocal of the shorter
                    ' extent and the long-to-short ratio.
                    Scale_Mnr = IIf(X_Exp < Y_Exp, 1 / X_Exp, 1 / Y_Exp)
                    Y_CoefYs = IIf(X_Exp < Y_Exp, Y_Exp / X_Exp, X_Exp / Y_Exp)

                    Y_Coef0 = Y_CoefYs * Ratio_MjrMnr
                    ' A whole-number ratio (within 0.001) already repeats cleanly, so Ratio_MjrMnr
                    ' stays 1.
                    If SupGenDouble.FuzzEqual(Y_CoefYs, Math.Round(Y_CoefYs, 0), 0.001) = True Then
                        'No further adjustments are needed
                    Else
                        'Find smallest integer greater than 1:
                        Do Until Ratio_MjrMnr > 100 Or SupGenDouble.FuzzEqual(Y_Coef0, Math.Round(Y_Coef0, 0), 0.001) = True
                            ' Tries multipliers 2, 3, ... until the ratio times the multiplier is
                            ' whole; 1.5 stops at 2 with Y_Coef0 = 3. If none up to 100 fits,
                            ' Ratio_MjrMnr ends at 101, CrackCalced stays False and the segment is
                            ' reported invalid.
                            Ratio_MjrMnr += 1
                            Y_Coef0 = Y_CoefYs * Ratio_MjrMnr
                        Loop

                        'Found the round ratio for the two axis to be scaled;
                        'determine the coefficients to the Y Crack that makes for the nearest square corner
                        If Ratio_MjrMnr > 1 And Ratio_MjrMnr <= 100 Then
                            'Nudge the MINOR from the INTEGER Y_Coef0 value until a (nearly) VERTICAL
                            ' fractional Crack is obtained or the X_Crackj value exceeds (1.0 - X_Crackj)
                            Dim X_Mjr As Double = X_Exp * Scale_Mnr * Ratio_MjrMnr
                            ' For (0,0)-(0.3,0.2), Scale_Mnr 5 and multiplier 2 give X_Mjr 3,
                            ' Y_Mnr 2 and X_Coef = sqrt(13) = 3.606, the period written as dash
                            ' minus gap.
                            Dim Y_Mnr As Double = Y_Exp * Scale_Mnr * Ratio_MjrMnr
                            Dim X_Coef As Double = Math.Sqrt(X_Mjr * X_Mjr + Y_Mnr * Y_Mnr)

                            Dim X_Coefj As Double = 1
                            Dim Y_Coefj As Double = 1
                            ' Keeps the smallest fractional offset seen in X_Coefj; Y_Coefj
                            ' advances only when a step brings no improvement. In the example,
                            ' Y_Coefj 1 gives 0.333, 2 gives 0.667, and the loop ends at 3.
                            Do Until Y_Coefj >= X_Mjr - 0.5
                                Dim Y_Coef As Double = Y_Coefj * (Y_Exp / X_Exp)
                                ' Below 90 degrees the distance up to the next whole number is
                                ' used, otherwise the fractional part itself.
                                Dim X_Krackj As Double = IIf(AngRad < Math.PI / 2, 1 + Fix(Y_Coef) - Y_Coef, Y_Coef - Fix(Y_Coef))
                                If X_Krackj < X_Coefj Then
                                    'This point is closer to the MAJOR axis; update X and Y offsets
                                    DistApprox_Seg = Math.Sqrt(Y_Coefj * Y_Coefj + Y_Coef * Y_Coef)
                                    X_Coefj = X_Krackj
                                Else
                                    Y_Coefj += 1
                                End If
                                ' Deltas are recomputed from the best X_Coefj on each pass. In the
                                ' example, Delta_X = 1.202 + 0.185 = 1.387, Delta_Y = 0.277 and
                                ' the crack is 0.361 - 3.606 = -3.245.
                                If X_Coefj < 1 Then
                                    ' Determine value for Deltas
                                    Dim Y_CrJmdU As Double = Y_Mnr * X_Coefj / X_Coef   'coefficient along the MINOR axis
                                    Dim X_CrJmdU As Double = X_Mjr * X_Coefj / X_Coef   'coefficient along the MAJOR axis
                                    ' Above 90 degrees the minor component is subtracted instead
                                    ' of added.
                                    Delta_X = IIf(AngRad > Math.PI / 2, DistApprox_Seg + (-Y_CrJmdU), DistApprox_Seg + Y_CrJmdU)
                                    Delta_Y = X_CrJmdU
                                    X_Krack = DistApprox - X_Coef
                                    CrackCalced = True
                                End If
                            Loop
                        End If
                    End If
                End If

                ' Covers the 45 degree and whole-ratio cases: the crack makes dash minus gap equal
                ' 1/Delta_Y.
                If Ratio_MjrMnr = 1 Then
                    X_Krack = DistApprox - Math.Abs(Ratio_MjrMnr * (1 / Delta_Y))
                    CrackCalced = True
                End If
            End If
            ' CrackCalced stays False when the multiplier search fails or the step search never
            ' finds an offset below 1.
            If CrackCalced = True Then
                'FORMAT: ANGLE, X, Y, DeltaX, DeltaY, DASH, GAP
                AngSeg = SupGenConvert.Rad2Deg(AngSeg)
                ' Keeps the highest precision, from 16 significant digits down, whose line fits in
                ' 80 characters; if none fits, the 1-digit line is returned.
                For CrntPrecision As Short = 16 To 1 Step -1
                    Dim Ang As String = SupGenFormat.FormatSig(AngSeg, CrntPrecision)
                    Dim XK As String = SupGenFormat.FormatSig(LinPt1.X, CrntPrecision)
                    Dim YK As String = SupGenFormat.FormatSig(LinPt1.Y, CrntPrecision)
                    Dim DeltaX As String = SupGenFormat.FormatSig(Delta_X, CrntPrecision)
                    Dim DeltaY As String = SupGenFormat.FormatSig(Delta_Y, CrntPrecision)
                    Dim DistMlt As String = SupGenFormat.FormatSig(DistApprox, CrntPrecision)
                    Dim CrckD As String = SupGenFormat.FormatSig(X_Krack, CrntPrecision)
                    RetStr = String.Format("{0},{1},{2},{3},{4},{5},{6}", Ang, XK, YK, DeltaX, DeltaY, DistMlt, CrckD)
                    If RetStr.Length <= 80 Then Exit For
                Next

            Else
                'Error: error msg does not start with either a numeric or alpha char
                RetStr = "; Invalid segment detected"
            End If
        End If
        ' Returns the dot line, the formatted pattern line or the ';' line.
        Return RetStr
    End Function


End Module
