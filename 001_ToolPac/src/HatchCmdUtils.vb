' Provides four hatch tools for BricsCAD. One hatches a band between a picked boundary and its
' inward offset, one writes a .pat file from segments drawn inside a unit square, one copies an
' existing hatch's settings into the hatch system variables, and one rebuilds boundary polylines
' for selected hatches. The drawing-changing tools drive built-in commands (BOUNDARY, OFFSET,
' -HATCH, -HATCHEDIT) by passing ResultBuffers to RunCommand, with CMDECHO switched off around
' them and its earlier value put back afterwards. New objects are found through NewObjectIds,
' starting from an id recorded before the command ran. MakePattern relies on HatchVect to turn
' each pair of endpoints into one pattern-line record.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices

Imports System.IO
Imports Bricscad.EditorInput
Imports Teigha.Geometry

Public Module HatchCmdUtils
    ''' <summary>
    ''' Asks once for the offset distance and the pattern settings, then repeats for each picked
    ''' interior point until the point prompt returns anything but OK. For each point, BOUNDARY
    ''' traces an outline and OFFSET copies it toward the point. The band between the outline and
    ''' the copy is hatched, and then the copy is erased, so what remains is the outline plus a
    ''' hatch strip along its inner side.
    ''' </summary>
    Public Sub BufferOffset()
        ActEdt.SetCommandHelp("")

        Dim LoopSelectOffset As Boolean
        Dim HpSname As String
        Dim HpOpts As PromptStringOptions

        Dim HpResult As PromptResult

        Dim StartTrans As Transaction
        Dim BoundId As ObjectId

        Dim BldObjVals As ResultBuffer

        Dim HpScale As Double = 1.0
        Dim HpAngle As Double = 0.0

        Dim BoundaryIds As List(Of ObjectId)

        ' OFFSETDIST can be negative when the offset Through mode is active, so its absolute value
        ' is used as the default distance.
        Dim UsrOptsOffset As New PromptDoubleOptions(vbCrLf & "DS> Offset Distance:") With {
            .DefaultValue = Math.Abs(Application.GetSystemVariable("OFFSETDIST"))
        }

        Dim UsrResOffset As PromptDoubleResult = ActEdt.GetDouble(UsrOptsOffset)
        If UsrResOffset.Status <> PromptStatus.OK Then Return

        HpSname = Application.GetSystemVariable("HPNAME")
        ' If HPNAME does not pass SupExtStrings.IsValid, the default falls back to ANSI31.
        HpOpts = New PromptStringOptions(vbCrLf & "DS> Hatch Pattern:") With {
            .DefaultValue = IIf(SupExtStrings.IsValid(HpSname), HpSname, "ANSI31")
        }

        HpResult = ActEdt.GetString(HpOpts)
        If HpResult.Status <> PromptStatus.OK Then Return

        ' The SOLID test ignores case. For a solid fill, the scale and angle prompts are skipped,
        ' and HpScale and HpAngle are never sent to -HATCH.
        If Not HpResult.StringResult.ToUpper.Equals("SOLID") Then
            Dim UsrOptsHpsca As New PromptDoubleOptions(vbCrLf & "DS> Pattern Scale:") With {
                .DefaultValue = CDbl(Application.GetSystemVariable("HPSCALE"))
            }
            ' HPANG holds radians, so it is converted for a degree prompt. The value the user
            ' enters goes to -HATCH in degrees unchanged.
            Dim UsrOptsHpAng As New PromptDoubleOptions(vbCrLf & "DS> Pattern Angle:") With {
                .DefaultValue = SupGenConvert.Rad2Deg(CDbl(Application.GetSystemVariable("HPANG")))
            }

            Dim UsrResHpScale As PromptDoubleResult = ActEdt.GetDouble(UsrOptsHpsca)
            If UsrResHpScale.Status <> PromptStatus.OK Then Return

            Dim UsrResHpAngle As PromptDoubleResult = ActEdt.GetDouble(UsrOptsHpAng)
            If UsrResHpAngle.Status <> PromptStatus.OK Then Return

            HpScale = UsrResHpScale.Value
            HpAngle = UsrResHpAngle.Value
        End If

        LoopSelectOffset = False
        ' Continue Do jumps back to this test, so a cancelled or empty point prompt ends the loop
        ' without drawing anything for that pass.
        Do While Not LoopSelectOffset
            Dim UsrOptsPtIn As New PromptPointOptions(vbCrLf & "DS> Point Inside Boundary:")
            Dim UsrResPtIn As PromptPointResult = ActEdt.GetPoint(UsrOptsPtIn)
            If UsrResPtIn.Status <> PromptStatus.OK Then
                LoopSelectOffset = True
                Continue Do
            End If

            ' Each picked point gets its own transaction, which is committed once its commands
            ' have run.
            StartTrans = ActDbs.TransactionManager.StartTransaction()
            Try

                Dim EchMde As Object = Application.GetSystemVariable("CMDECHO")
                Application.SetSystemVariable("CMDECHO", 0)

                ' The last id is recorded before BOUNDARY runs, so that NewObjectIds from this id
                ' can pick out what the command adds.
                BoundId = LastObjectId(ActDbs)

                BldObjVals = New ResultBuffer()
                Try
                    BldObjVals.Add(New TypedValue(LispDataType.Text, "_-BOUNDARY"))
                    BldObjVals.Add(New TypedValue(LispDataType.Point3d, UsrResPtIn.Value))
                    ' The empty text entry answers the next point prompt with Enter, which ends
                    ' BOUNDARY's point picking.
                    BldObjVals.Add(New TypedValue(LispDataType.Text, ""))

                    RunCommand(BldObjVals)
                Finally
                    If BldObjVals IsNot Nothing Then
                        BldObjVals.Dispose()
                    End If
                End Try

                BoundaryIds = NewObjectIds(ActDbs, BoundId, Nothing)
                ' If BOUNDARY yields zero or several objects, for example because of islands, this
                ' point gets no offset or hatch, and any outlines it did create remain.
                If BoundaryIds.Count = 1 Then
                    Dim OffsetId As ObjectId = BoundaryIds(0)

                    BldObjVals = New ResultBuffer()
                    Try

                        BldObjVals.Add(New TypedValue(LispDataType.Text, "_OFFSET"))
                        BldObjVals.Add(New TypedValue(LispDataType.Double, UsrResOffset.Value))
                        BldObjVals.Add(New TypedValue(LispDataType.ObjectId, OffsetId))
                        ' The picked point also serves as OFFSET's side point, so the copy lies on
                        ' the same side as the point, inside the outline. The empty entry closes
                        ' OFFSET's repeating prompt.
                        BldObjVals.Add(New TypedValue(LispDataType.Point3d, UsrResPtIn.Value))
                        BldObjVals.Add(New TypedValue(LispDataType.Text, ""))

                        RunCommand(BldObjVals)
                    Finally
                        If BldObjVals IsNot Nothing Then
                            BldObjVals.Dispose()
                        End If
                    End Try

                    ' The offset copy is the only object that OFFSET adds. The BOUNDARY result in
                    ' OffsetId stays in the drawing.
                    BoundaryIds = NewObjectIds(ActDbs, OffsetId, Nothing)

                    ' Nothing is hatched when OFFSET made no copy, or split the outline into
                    ' several.
                    If BoundaryIds.Count = 1 Then
                        ' BoundId is reused here to hold the offset copy, which is the object
                        ' erased after hatching.
                        BoundId = BoundaryIds(0)
                        ' The hatch is made non-associative because the offset copy it uses as an
                        ' edge is erased below; HPASSOC then gets its former value back.
                        Dim OldAssoc As Object = Application.GetSystemVariable("HPASSOC")
                        Application.SetSystemVariable("HPASSOC", 0)
                        BldObjVals = New ResultBuffer()
                        Try

                            ' The -HATCH answers are: _P for the properties option, then the
                            ' pattern name, then scale and angle only for non-solid patterns
                            ' (matching the prompts the command asks). _S selects both nested
                            ' outlines, and the two empty entries end the selection and the
                            ' command. Hatching two nested outlines fills only the band between
                            ' them.
                            BldObjVals.Add(New TypedValue(LispDataType.Text, "_-HATCH"))
                            BldObjVals.Add(New TypedValue(LispDataType.Text, "_P"))
                            BldObjVals.Add(New TypedValue(LispDataType.Text, HpResult.StringResult))
                            If Not HpResult.StringResult.ToUpper.Equals("SOLID") Then
                                BldObjVals.Add(New TypedValue(LispDataType.Double, HpScale))
                                BldObjVals.Add(New TypedValue(LispDataType.Double, HpAngle))
                            End If
                            BldObjVals.Add(New TypedValue(LispDataType.Text, "_S"))
                            BldObjVals.Add(New TypedValue(LispDataType.ObjectId, OffsetId))
                            BldObjVals.Add(New TypedValue(LispDataType.ObjectId, BoundId))
                            BldObjVals.Add(New TypedValue(LispDataType.Text, ""))
                            BldObjVals.Add(New TypedValue(LispDataType.Text, ""))

                            RunCommand(BldObjVals)
                        Finally
                            If BldObjVals IsNot Nothing Then
                                BldObjVals.Dispose()
                            End If
                        End Try
                        Application.SetSystemVariable("HPASSOC", OldAssoc)

                        ' Only the offset copy is erased. The BOUNDARY outline held in OffsetId
                        ' stays in the drawing.
                        ObjectErase(ActDbs, BoundId)
                    End If
                End If

                Application.SetSystemVariable("CMDECHO", EchMde)
                StartTrans.Commit()
            Finally
                If StartTrans IsNot Nothing Then StartTrans.Dispose()
            End Try
        Loop

    End Sub
    ''' <summary>
    ''' Runs in two modes. "Setup" prepares a 1x1 drawing area with a 0.01 snap. "Make" reads points
    ''' from the selected objects and writes one pattern-line record per segment into a .pat file
    ''' chosen by the user.
    ''' </summary>
    Public Sub MakePattern()
        ActEdt.SetCommandHelp("")

        Dim TypeOpt As String

        Dim CompKeys(0) As String
        Dim CompType(0) As Short


        Dim CompHatchVects As List(Of Long)

        Dim SaveFileDlg As System.Windows.Forms.SaveFileDialog
        Dim HatchOutVect As List(Of String)

        Dim RowStart As Long
        Dim PointLst As List(Of PointXYZ)
        Dim Ix1 As Short

        Dim FileOutName As String
        Dim RecordVal As String

        TypeOpt = PmtGetKeyWord("DS> Select Option ", "Make Setup", "", False)
        Select Case TypeOpt
            Case "Make"
                CompType(0) = 0
                CompKeys(0) = ObjPointsStr()
                CompHatchVects = PmtGetSelection("DS> Select Hatch Components ...", CompType, CompKeys)

                If CompHatchVects.Count > 0 Then
                    SaveFileDlg = New System.Windows.Forms.SaveFileDialog() With {
                        .Filter = "AutoCAD Hatch Patterns (*.pat)|*.pat",
                        .Title = "Output File"
                    }

                    If SaveFileDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        HatchOutVect = New List(Of String)

                        For Each RowStart In CompHatchVects
                            ' A single point becomes a dot record. Otherwise each consecutive pair
                            ' of points becomes one record, so n points give n-1 records; a
                            ' three-point path, for example, gives two.
                            PointLst = ObjPointsGetX(RowStart, 0.05)

                            If PointLst.Count = 1 Then
                                HatchOutVect.Add(HatchVect(PointLst(0), PointLst(0)))
                            Else
                                For Ix1 = 0 To PointLst.Count - 1
                                    If Ix1 < PointLst.Count - 1 Then
                                        HatchOutVect.Add(HatchVect(PointLst(Ix1), PointLst(Ix1 + 1)))
                                    End If
                                Next
                            End If
                        Next

                        ' Invalid-segment comment records also count here, so the file is written
                        ' as soon as any record exists.
                        If HatchOutVect.Count > 0 Then

                            ' The file name without its extension serves as both the pattern name
                            ' and its description: "Brick.pat" gives the header "*Brick,Brick
                            ' Pattern".
                            FileOutName = Path.GetFileNameWithoutExtension(SaveFileDlg.FileName)

                            Using SWriteDxf As StreamWriter = New StreamWriter(SaveFileDlg.FileName)
                                SWriteDxf.WriteLine(String.Format("*{0},{0} Pattern", FileOutName))

                                For Each RecordVal In HatchOutVect
                                    SWriteDxf.WriteLine(RecordVal)
                                Next RecordVal
                                SWriteDxf.Close()
                            End Using
                        Else
                            EchoString(ActEdt, "No valid segments generated!", True)
                        End If
                    End If
                End If

            Case "Setup"
                ' Zooms to the unit square with a 0.05 margin and draws its four edges with GrDraw
                ' in color 1. A 0.01 snap matches HatchVect, which rounds coordinates to two
                ' decimals.
                ZoomWindow(ActEdt, New Point3d(0.0, 0.0, 0.0), New Point3d(1.0, 1.0, 0.0), 0.05)

                GrDraw(New Point3d(0.0, 0.0, 0.0), New Point3d(0.0, 1.0, 0.0), 1, False)
                GrDraw(New Point3d(0.0, 1.0, 0.0), New Point3d(1.0, 1.0, 0.0), 1, False)
                GrDraw(New Point3d(1.0, 1.0, 0.0), New Point3d(1.0, 0.0, 0.0), 1, False)
                GrDraw(New Point3d(1.0, 0.0, 0.0), New Point3d(0.0, 0.0, 0.0), 1, False)

                Application.SetSystemVariable("SNAPUNIT", New Point2d(0.01, 0.01))
                Application.SetSystemVariable("SNAPMODE", 1)

                EchoString(ActEdt, "All objects must be lie on or within this 1x1 square and points must use", True)
                EchoString(ActEdt, "this snap setting, all endpoint coords will be rounded to 2 decimal points.", True)
        End Select

    End Sub
    ''' <summary>
    ''' Copies a picked hatch's pattern name, and for non-solid patterns its angle and scale, into
    ''' HPNAME, HPANG and HPSCALE, so that BufferOffset's prompts default to them. The SOLID test
    ''' here is case-sensitive, unlike the one in BufferOffset.
    ''' </summary>
    Public Sub SetCurrent()
        ActEdt.SetCommandHelp("")

        Dim HatchResult As PromptEntityResult
        Dim HatchOpts As New PromptEntityOptions(vbLf & "DS> Select Existing Hatch:")
        HatchOpts.SetRejectMessage(vbLf & "DS> Selection Error !")
        HatchOpts.AddAllowedClass(GetType(Hatch), True)
        HatchResult = ActEdt.GetEntity(HatchOpts)
        If HatchResult.Status <> PromptStatus.OK Then Return

        Using StartTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim HatchEnt As Hatch
            Dim OutputStr As String

            ' The hatch is only read, so the commit merely closes the transaction. PatternAngle is
            ' in radians, which matches HPANG and is also what gets echoed.
            HatchEnt = CType(HatchResult.ObjectId.GetObject(OpenMode.ForRead), Hatch)

            OutputStr = "DS> Name: [" & HatchEnt.PatternName & "]"

            If HatchEnt.PatternName.Equals("SOLID") Then
                Application.SetSystemVariable("HPNAME", HatchEnt.PatternName)
            Else
                Application.SetSystemVariable("HPNAME", HatchEnt.PatternName)
                Application.SetSystemVariable("HPANG", HatchEnt.PatternAngle)
                OutputStr += "  Angle: [" & HatchEnt.PatternAngle & "]"
                Application.SetSystemVariable("HPSCALE", CDbl(HatchEnt.PatternScale))
                OutputStr += "  Scale: [" & HatchEnt.PatternScale & "]"
            End If

            EchoString(ActEdt, OutputStr, True)
            StartTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' The selection is limited to entities whose DXF type is HATCH. For each selected hatch,
    ''' -HATCHEDIT is run with _B for the boundary option, _P to recreate the boundary as a
    ''' polyline, and _Y to associate it with the hatch.
    ''' </summary>
    Public Sub RestoreBounds()
        ActEdt.SetCommandHelp("")

        Dim TypeSel As New List(Of TypedValue)
        TypeSel.Add(New TypedValue(DxfCode.Start, "HATCH"))
        Dim SetFilter As New SelectionFilter(TypeSel.ToArray())

        Dim HatchResult As PromptSelectionResult = ActEdt.GetSelection(SetFilter)
        If HatchResult.Status = PromptStatus.OK Then
            Dim HatchIds = New List(Of ObjectId)(HatchResult.Value.GetObjectIds())

            Using StartTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim HatchId As ObjectId
                Dim UserVals As ResultBuffer

                ' CMDECHO is turned off for the loop and restored afterwards.
                Dim EchMde As Object = Application.GetSystemVariable("CMDECHO")
                Application.SetSystemVariable("CMDECHO", 0)
                For Each HatchId In HatchIds

                    UserVals = New ResultBuffer()
                    Try

                        UserVals.Add(New TypedValue(LispDataType.Text, "_-HATCHEDIT"))
                        UserVals.Add(New TypedValue(LispDataType.ObjectId, HatchId))
                        UserVals.Add(New TypedValue(LispDataType.Text, "_B"))
                        UserVals.Add(New TypedValue(LispDataType.Text, "_P"))
                        UserVals.Add(New TypedValue(LispDataType.Text, "_Y"))

                        RunCommand(UserVals)
                    Finally
                        If UserVals IsNot Nothing Then
                            UserVals.Dispose()
                        End If
                    End Try
                Next
                Application.SetSystemVariable("CMDECHO", EchMde)

                StartTrans.Commit()
            End Using

        End If
    End Sub
    ''' <summary>
    ''' Builds one .pat line descriptor: angle, origin x, origin y, delta-x, delta-y, dash, and then
    ''' a negative value for the gap. The offsets and gap are chosen so that the segment repeats
    ''' once per unit cell of the tile set up by MakePattern.
    ''' </summary>
    Private Function HatchVect(LinPt1 As PointXYZ, LinPt2 As PointXYZ) As String
        Dim HatchSeg As String = ""

        ' Endpoints are rounded to two decimals to match the 0.01 snap, and the rounding is
        ' written into the PointXYZ values that were passed in.
        LinPt1.X = Math.Round(LinPt1.X, 2)
        LinPt1.Y = Math.Round(LinPt1.Y, 2)
        LinPt2.X = Math.Round(LinPt2.X, 2)
        LinPt2.Y = Math.Round(LinPt2.Y, 2)

        If PntEqualX(LinPt1, LinPt2, False, 0.00000001) Then
            Dim xStr As String = FormatSig(LinPt1.X, 8)
            Dim yStr As String = FormatSig(LinPt1.Y, 8)

            HatchSeg = $"0,{xStr},{yStr},0,1,0,-1"

        Else
            Const ACCEPTABLE_ERROR As Double = 0.001

            Dim execute As Boolean = False
            Dim dist As Double = DistanceX(LinPt1, LinPt2, False)
            Dim angle As Double
            Dim ang1 As Double = AngleMath(XYZ2P3D(LinPt1), XYZ2P3D(LinPt2))
            Dim ang2 As Double = AngleMath(XYZ2P3D(LinPt2), XYZ2P3D(LinPt1))

            Dim xOffset As Double
            Dim yOffset As Double

            Dim xBinc As Double
            Dim yBinc As Double
            Dim xLenBinc As Double

            Dim segWidth As Double
            Dim segHeight As Double
            Dim overHang As Double = 0.0

            Dim incTestSeq As Double
            Dim incTestInt As Double
            Dim mult As Double
            Dim divar As Double
            Dim x1 As Double
            Dim y1 As Double
            Dim segLen As Double
            Dim xStep As Double
            Dim minFrac As Double

            Dim xStr As String
            Dim yStr As String
            Dim xLen As String
            Dim yLen As String
            Dim distStr As String
            Dim segLenStr As String

            ' For horizontal or vertical segments, the lines are spaced 1 unit apart and the gap
            ' is dist minus 1, giving a period of 1. For example, dist 0.4 gives dash 0.4 and gap
            ' -0.6.
            If FuzzEqual(LinPt1.X, LinPt2.X, 0.0001) Or FuzzEqual(LinPt1.Y, LinPt2.Y, 0.0001) Then
                xOffset = 0.0
                yOffset = 1.0
                overHang = dist - 1.0
                execute = True
            Else
                ' determine angle then get bearing
                angle = If(ang1 < Math.PI, ang1, ang2)

                ' Of the two directions, the one below pi is used for the offsets. Its octant (0
                ' to 3) decides which sine and cosine mix gives the first estimate of the offsets.
                segWidth = Math.Abs(LinPt2.X - LinPt1.X)
                segHeight = Math.Abs(LinPt2.Y - LinPt1.Y)

                incTestSeq = 1.0
                incTestInt = 1.0

                Select Case Fix(angle / (Math.PI / 4.0))
                    Case 0
                        xOffset = Math.Abs(Math.Abs(1.0 / Math.Sin(angle)) - Math.Abs(Math.Cos(angle)))
                        yOffset = Math.Abs(Math.Sin(angle))
                    Case 1
                        xOffset = Math.Abs(Math.Sin(angle))
                        yOffset = Math.Abs(Math.Cos(angle))
                    Case 2
                        xOffset = Math.Abs(Math.Abs(1.0 / Math.Cos(angle)) - Math.Abs(Math.Sin(angle)))
                        yOffset = Math.Abs(Math.Cos(angle))
                    Case 3
                        xOffset = Math.Abs(Math.Cos(angle))
                        yOffset = Math.Abs(Math.Sin(angle))
                End Select

                ' Segments at 45 degrees (equal width and height) skip this search and use the
                ' fallback further down.
                If Not FuzzEqual(segWidth, segHeight, ACCEPTABLE_ERROR) Then
                    ' define x vs y
                    mult = If(segWidth < segHeight, 1.0 / segWidth, 1.0 / segHeight)
                    divar = If(segWidth < segHeight, segHeight / segWidth, segWidth / segHeight)

                    incTestInt = divar * incTestSeq

                    If Not FuzzEqual(divar, Math.Round(divar, 0), ACCEPTABLE_ERROR) Then
                        Do While (incTestSeq <= 100.0) And (Not FuzzEqual(incTestInt, Math.Round(incTestInt, 0), ACCEPTABLE_ERROR))
                            incTestSeq += 1.0
                            incTestInt = divar * incTestSeq
                        Loop

                        ' x1 and y1 are the whole-unit run and rise after which the line comes
                        ' back onto the grid. For the 0.2 by 0.3 example they are 2 and 3, and
                        ' segLen is the square root of 13, about 3.606.
                        If incTestSeq > 1.0 And incTestSeq <= 100.0 Then
                            ' define multiple of x and y normal lengths to be the same length as the given line

                            x1 = segWidth * mult * incTestSeq
                            y1 = segHeight * mult * incTestSeq
                            segLen = Math.Sqrt(x1 * x1 + y1 * y1)

                            minFrac = 1.0
                            xStep = 1.0

                            ' Every whole step below x1 is examined for the fractional cell
                            ' distance xBinc, and the smallest value found is kept together with
                            ' its slant length. A step that lowers minFrac is tested again without
                            ' advancing, and on that second pass it advances.
                            Do While xStep < (x1 - 0.5)
                                yBinc = xStep * (segHeight / segWidth)
                                xBinc = If(angle < Math.PI / 2.0, 1.0 + Fix(yBinc) - yBinc, yBinc - Fix(yBinc))

                                If xBinc < minFrac Then
                                    xLenBinc = Math.Sqrt((xStep * xStep) + (yBinc * yBinc))

                                    minFrac = xBinc
                                Else
                                    xStep += 1.0
                                End If

                                If minFrac < 1.0 Then
                                    xOffset = (y1 * minFrac) / segLen
                                    yOffset = (x1 * minFrac) / segLen

                                    ' For the 0.2 by 0.3 example, the xStep of 1 gives yBinc 1.5,
                                    ' minFrac 0.5 and a slant length of about 1.803. That makes
                                    ' xOffset about 1.803 + 0.416 = 2.219 and yOffset about 0.277,
                                    ' and the gap is 0.361 - 3.606, about -3.245.
                                    xOffset = If(angle > Math.PI / 2.0, xLenBinc + (-xOffset), xLenBinc + xOffset)
                                    overHang = dist - segLen

                                    execute = True
                                End If
                            Loop
                        End If

                    End If
                End If

                ' This fallback covers ratios that are already whole, 45-degree segments, and
                ' cases where the ratio test passed but the search never ran, with the period
                ' taken as 1/yOffset. Examples: (0,0)-(1,1) uses offsets of 0.707 and gets a gap
                ' of 1.414 - 1.414 = 0, and (0,0)-(0.5,1) uses offsets of 0.894 and 0.447 and gets
                ' a gap of 1.118 - 2.236 = -1.118. If the multiplier search passed 100, execute
                ' stays False.
                If incTestSeq = 1.0 Then
                    overHang = dist - Math.Abs(incTestSeq * (1.0 / yOffset))
                    execute = True
                End If
            End If

            If execute Then

                ' The written angle is the first-to-second direction in degrees, not the folded
                ' angle that was used for the offsets.
                ang1 = Rad2Deg(ang1)

                ' Precision drops from 16 significant digits one step at a time until the record
                ' fits in 80 characters, the pattern file line limit, or a single digit has been
                ' tried.
                Dim cnt As Short = 16

                Dim angLen As String
                Do
                    angLen = FormatSig(ang1, cnt)
                    xStr = FormatSig(LinPt1.X, cnt)
                    yStr = FormatSig(LinPt1.Y, cnt)

                    xLen = FormatSig(xOffset, cnt)
                    yLen = FormatSig(yOffset, cnt)

                    distStr = FormatSig(dist, cnt)

                    segLenStr = FormatSig(overHang, cnt)

                    HatchSeg = $"{angLen},{xStr},{yStr},{xLen},{yLen},{distStr},{segLenStr}"

                    cnt -= 1
                Loop While HatchSeg.Length > 80 And cnt >= 1
            Else
                ' The leading semicolon makes this a comment line in the .pat file, so the segment
                ' is marked without breaking the rest of the pattern.
                HatchSeg = "; Invalid segment detected"
            End If
        End If

        Return HatchSeg
    End Function
End Module
