' Provides interactive inquiry commands for BricsCAD. Each public Sub prompts through the editor,
' reads geometry from the active drawing inside short transactions, and reports results as
' command-line echoes or in a data grid. Measurements come from picked points, box extents, and
' curve projection, parameter and distance queries. The distance calculator keeps a running total
' and sign across repeated keyword choices. The two commands that change OSMODE put the saved
' value back in a Finally block. AreaDimensions keeps its box size in the registry between runs.
Imports System.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Geometry
Imports Bricscad.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Teigha.ApplicationServices
Imports Teigha.Colors
Imports System.Windows.Forms
Imports ToolPac.GlobalDecs


Public Module InqCmdUtils

#Region "Distance Commands"

    ''' <summary>
    ''' Reports the width, height and plan area of the box spanned by two picked corners. When
    ''' LUNITS is 4, the sizes go through the architectural formatter and the area is shown twice:
    ''' as the raw value labelled square inches, and divided by 144 as square feet. Any other unit
    ''' setting prints plain N2 and N3 numbers. Cancelling either prompt ends the command with no
    ''' output.
    ''' </summary>
    Public Sub Area2Point()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim m_Opt1 As PromptPointOptions
        Dim m_Res1 As PromptPointResult
        ' LUNITS is read once, before prompting. Only the value 4 selects the architectural branch
        ' below.
        Dim m_Luni As Integer = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("LUNITS"))

        m_Opt1 = New PromptPointOptions(vbCrLf & "DS> First Corner):")
        m_Res1 = SupExtEditor.ActEdt.GetPoint(m_Opt1)
        If m_Res1.Status = PromptStatus.OK Then

            ' The corner prompt uses the first pick as its base, so the user drags a rectangle out
            ' to the second corner.
            Dim m_Opt2 As New PromptCornerOptions(vbCrLf & "DS> Other Corner): ", m_Res1.Value)
            Dim m_Res2 As PromptPointResult = SupExtEditor.ActEdt.GetCorner(m_Opt2)
            If m_Res2.Status = PromptStatus.OK Then

                ' Adding both points to empty extents sorts them into minimum and maximum corners.
                ' The result is therefore the same whichever diagonal or pick order is used.
                Dim m_Extn As Extents3d
                m_Extn = New Extents3d()
                m_Extn.AddPoint(m_Res1.Value)
                m_Extn.AddPoint(m_Res2.Value)

                If m_Luni = 4 Then

                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Size= " & _
                        Bricscad.Runtime.Converter.DistanceToString(SupExtExtents3d.Width(m_Extn), Bricscad.Runtime.DistanceUnitFormat.Architectural, 2) & _
                        " width, " & _
                        Bricscad.Runtime.Converter.DistanceToString(SupExtExtents3d.Height(m_Extn), Bricscad.Runtime.DistanceUnitFormat.Architectural, 2) & _
                        " height.", True)

                    ' 144 is 12 × 12 square inches per square foot. An area of 7200 gives 7200 /
                    ' 144 = 50 square feet.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Area= " & _
                        SupExtExtents3d.Area2D(m_Extn).ToString("N2") & _
                        " square in. (" & _
                        SupGenDouble.DivideBy(SupExtExtents3d.Area2D(m_Extn), 144.0).ToString("N3") & _
                        " square ft.)", True)

                Else

                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Size= " & _
                        SupExtExtents3d.Width(m_Extn).ToString("N2") & _
                        " width, " & _
                        SupExtExtents3d.Height(m_Extn).ToString("N2") & _
                        " height.", True)

                    ' Outside architectural units the area is printed as a bare number with no
                    ' unit label.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Area= " & SupExtExtents3d.Area2D(m_Extn).ToString("N3"), True)

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Reports the horizontal, vertical and slope distances between two picked points, one echo
    ''' line each. Cancelling either prompt ends the command silently.
    ''' </summary>
    Public Sub Dist2Point()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim m_Opt1 As PromptPointOptions
        Dim m_Res1 As PromptPointResult
        Dim m_Luni As Integer = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("LUNITS"))

        m_Opt1 = New PromptPointOptions(vbCrLf & "DS> From Point:")
        m_Res1 = SupExtEditor.ActEdt.GetPoint(m_Opt1)
        If m_Res1.Status = PromptStatus.OK Then

            Dim m_Opt2 As New PromptPointOptions(vbCrLf & "DS> To Point:")
            ' Using the first pick as the base point draws a rubber-band line while the second
            ' point is chosen.
            m_Opt2.UseBasePoint = True
            m_Opt2.BasePoint = m_Res1.Value
            Dim m_Res2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_Opt2)
            If m_Res2.Status = PromptStatus.OK Then

                Dim m_Fact As Double
                ' The horizontal figure comes from the SupExtPoint3d helper called with False. The
                ' slope figure below uses Point3d.DistanceTo, the full 3D distance between the
                ' picks. The vertical figure is the Z difference of the second pick against the
                ' first, so its sign follows the pick order.
                Dim m_Horz As Double = SupExtPoint3d.DistanceTo(m_Res1.Value, m_Res2.Value, False)
                Dim m_Slop As Double
                Dim m_Vert As Double = SupGenDouble.Subtract(m_Res2.Value.Z, m_Res1.Value.Z)
                m_Slop = m_Res1.Value.DistanceTo(m_Res2.Value)

                ' Distances are formatted unscaled; architectural formatting (LUNITS 4) reads them
                ' as inches, so 120 shows as 10 feet.
                m_Fact = 1.0

                ' The single-argument converter call takes its distance format from the current
                ' drawing settings rather than from an explicit format.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Horz: " & Bricscad.Runtime.Converter.DistanceToString(SupGenDouble.DivideBy(m_Horz, m_Fact)), True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Vert: " & Bricscad.Runtime.Converter.DistanceToString(SupGenDouble.DivideBy(m_Vert, m_Fact)), True)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Slope: " & Bricscad.Runtime.Converter.DistanceToString(SupGenDouble.DivideBy(m_Slop, m_Fact)), True)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Prints the distance between two picks in decimal format with 16 places, whatever the
    ''' drawing's unit settings, so digits beyond the normal display precision become visible.
    ''' </summary>
    Public Sub DistPrecision()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim m_fPt1 As Point3d
        ' Holds the measured distance from the first pick to the second.
        Dim m_fPt2 As Double

        Dim m_Opt1 As New PromptPointOptions(vbCrLf & "DS> From Point:")
        Dim m_Res1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_Opt1)
        If m_Res1.Status = PromptStatus.OK Then
            m_fPt1 = m_Res1.Value

            Dim m_Opt2 As New PromptPointOptions(vbCrLf & "DS> To Point:")
            m_Opt2.UseBasePoint = True
            m_Opt2.BasePoint = m_Res1.Value
            Dim m_Res2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_Opt2)
            If m_Res2.Status = PromptStatus.OK Then

                m_fPt2 = SupExtPoint3d.DistanceTo(m_fPt1, m_Res2.Value, False)

                Dim str As String = "DS> Distance: " & Bricscad.Runtime.Converter.DistanceToString(m_fPt2, Bricscad.Runtime.DistanceUnitFormat.[Decimal], 16)

                SupExtEditor.EchoString(SupExtEditor.ActEdt, str, True)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Measures the length along a selected curve between two picked points. Each pick is projected
    ''' onto the curve, turned into a curve parameter, and then into a distance from the curve's
    ''' start. The absolute difference is reported, so picks that land 4.0 and 12.5 along the curve
    ''' report 8.5 in either order. If the object fails SupExtEntity.IsLinear, nothing is reported.
    ''' </summary>
    Public Sub DistOnObject()

        Dim m_Opt1 As New Bricscad.EditorInput.PromptEntityOptions(vbCrLf & "DS> Select Object to Measure:")
        m_Opt1.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
        Dim m_Res1 As Bricscad.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(m_Opt1)
        If m_Res1.Status = Bricscad.EditorInput.PromptStatus.OK Then

            ' The current OSMODE is saved and a fixed mode is set for the two point picks. The
            ' Finally block puts the saved value back even when a prompt is cancelled or the
            ' measurement throws, so the user's snap setting survives the command.
            Dim m_OsSet As Integer = Bricscad.ApplicationServices.Application.GetSystemVariable("OSMODE")
            Bricscad.ApplicationServices.Application.SetSystemVariable("OSMODE", 544)
            Try

            Dim m_Pnt1Opt As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> Pick 1st Point on Object:")
            Dim m_Pnt1Res As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_Pnt1Opt)
            If m_Pnt1Res.Status = Bricscad.EditorInput.PromptStatus.OK Then

                Dim m_Pnt2Opt As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> Pick 2nd Point on Object:")
                Dim m_Pnt2Res As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_Pnt2Opt)
                If m_Pnt2Res.Status = Bricscad.EditorInput.PromptStatus.OK Then

                    ' The Decimals result is appended to "F" to build a fixed-point .NET format
                    ' string. A value of 3 gives "F3", so 8.5 prints as 8.500.
                    Dim m_Disp As String = "F" & SupExtEditor.Decimals(SupExtEditor.ActEdt)

                    Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

                        Dim m_Ent01 As Teigha.DatabaseServices.Entity = m_Res1.ObjectId.GetObject(OpenMode.ForRead)
                        Dim m_StrtPnt As Double
                        Dim m_FnshPnt As Double
                        Dim m_DltPnt As Double

                        If SupExtEntity.IsLinear(m_Ent01) Then

                            Dim m_Curve As Teigha.DatabaseServices.Curve = m_Ent01
                            ' With extend set to False, the projected point stays on the curve
                            ' itself, so GetParameterAtPoint receives a point the curve actually
                            ' contains.
                            Dim m_StrtPrm As Double = m_Curve.GetParameterAtPoint(m_Curve.GetClosestPointTo(m_Pnt1Res.Value, False))
                            Dim m_FnshPrm As Double = m_Curve.GetParameterAtPoint(m_Curve.GetClosestPointTo(m_Pnt2Res.Value, False))
                            m_StrtPnt = m_Curve.GetDistanceAtParameter(m_StrtPrm)
                            m_FnshPnt = m_Curve.GetDistanceAtParameter(m_FnshPrm)
                            ' Math.Abs makes the reported length independent of which point was
                            ' picked first.
                            m_DltPnt = Math.Abs(SupGenDouble.Subtract(m_FnshPnt, m_StrtPnt))

                            Dim str As String = "DS> Distance Between Points: " & m_DltPnt.ToString(m_Disp)

                            SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & str, True)

                        End If

                        ' The transaction only reads, but committing it ends it normally instead
                        ' of aborting it.
                        myTr.Commit()

                    End Using

                End If

            End If

            Finally
            Bricscad.ApplicationServices.Application.SetSystemVariable("OSMODE", m_OsSet)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Runs an adding-machine loop over distances. Each pass echoes the running total and offers
    ''' keywords. Add and Subtract only switch the sign. Between, Fragment, Objects, Points and
    ''' Radial each measure one amount, which is multiplied by the current sign and added to the
    ''' total. The loop ends on eXit, which is also the default keyword, or on any prompt status
    ''' other than OK or Keyword. The total is only echoed and is not kept after the command ends.
    ''' </summary>
    Public Sub DistCalculator()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Set up variables

        Dim m_Curr As String = "Add"
        ' m_Nmbr is the running total and m_Oper is +1 or -1. Every measured amount is multiplied
        ' by m_Oper before it is added. Example: with a total of 10, choosing Subtract and then a
        ' Between distance of 3 leaves 10 + 3 × -1 = 7.
        Dim m_Nmbr As Double = 0
        Dim m_Oper As Double = 1
        Dim m_Done As Boolean = False
        Dim m_Disp As String = "F" & SupExtEditor.Decimals(SupExtEditor.ActEdt)

        Do Until m_Done = True

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Running Distance Value: " & m_Nmbr.ToString(m_Disp), True)

            Dim m_Kopt As New Bricscad.EditorInput.PromptKeywordOptions(vbCrLf & "DS> (" & m_Curr & "):")

            ' Only the opposite of the current mode is offered, so this keyword toggles between
            ' Add and Subtract. The current mode itself appears in the prompt text.
            m_Kopt.Keywords.Add(CStr(IIf(m_Curr = "Add", "Subtract", "Add")))
            m_Kopt.Keywords.Add("Between")
            m_Kopt.Keywords.Add("Fragment")
            m_Kopt.Keywords.Add("Objects")
            m_Kopt.Keywords.Add("Points")
            m_Kopt.Keywords.Add("Radial")
            m_Kopt.Keywords.Add("Value")
            m_Kopt.Keywords.Add("eXit")
            m_Kopt.Keywords.Default = "eXit"

            Dim m_Kres As Bricscad.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(m_Kopt)

            ' Both OK and Keyword count as a valid keyword answer. Cancelling or any other status
            ' ends the loop through the Else branch.
            If m_Kres.Status = Bricscad.EditorInput.PromptStatus.OK _
                Or m_Kres.Status = Bricscad.EditorInput.PromptStatus.Keyword Then

                Select Case m_Kres.StringResult

                    Case "Add"
                        m_Curr = m_Kres.StringResult
                        m_Oper = 1
                    Case "Between"

                        '   Add the distance between two picked points

                        Dim m_EoptB As New Bricscad.EditorInput.PromptEntityOptions(vbCrLf & "DS> Select Object to Measure:")
                        m_EoptB.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
                        Dim m_EresB As Bricscad.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(m_EoptB)
                        If m_EresB.Status = Bricscad.EditorInput.PromptStatus.OK Then

                            Dim m_OsSet As Integer = Bricscad.ApplicationServices.Application.GetSystemVariable("OSMODE")
                            ' Uses the same save, set and restore of OSMODE as DistOnObject, kept
                            ' inside this case so each pass of the calculator loop returns with
                            ' the user's setting.
                            Bricscad.ApplicationServices.Application.SetSystemVariable("OSMODE", 544)
                            Try

                            Dim m_Pnt1OptB As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> Pick 1st Point on Object:")
                            Dim m_Pnt1ResB As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_Pnt1OptB)
                            If m_Pnt1ResB.Status = Bricscad.EditorInput.PromptStatus.OK Then

                                Dim m_Pnt2OptB As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> Pick 2nd Point on Object:")
                                Dim m_Pnt2ResB As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_Pnt2OptB)
                                If m_Pnt2ResB.Status = Bricscad.EditorInput.PromptStatus.OK Then

                                    Dim m_StrtPB As Double
                                    Dim m_FnshPB As Double
                                    Dim m_DltPB As Double

                                    Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

                                        Dim m_Ent01B As Teigha.DatabaseServices.Entity = m_EresB.ObjectId.GetObject(OpenMode.ForRead)
                                        If SupExtEntity.IsLinear(m_Ent01B) Then

                                            Dim m_CurveB As Teigha.DatabaseServices.Curve = m_Ent01B
                                            Dim m_StrtPrmB As Double = m_CurveB.GetParameterAtPoint(m_CurveB.GetClosestPointTo(m_Pnt1ResB.Value, False))
                                            Dim m_FnshPrmB As Double = m_CurveB.GetParameterAtPoint(m_CurveB.GetClosestPointTo(m_Pnt2ResB.Value, False))

                                            m_StrtPB = m_CurveB.GetDistanceAtParameter(m_StrtPrmB)
                                            m_FnshPB = m_CurveB.GetDistanceAtParameter(m_FnshPrmB)
                                            m_DltPB = Math.Abs(SupGenDouble.Subtract(m_FnshPB, m_StrtPB))

                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Distance Along Object: " & m_DltPB.ToString(m_Disp), True)

                                            ' The along-curve length is added only when the object
                                            ' is linear. Otherwise the total is untouched and
                                            ' nothing is echoed.
                                            m_Nmbr += m_DltPB * m_Oper
                                        End If

                                        myTr.Commit()

                                    End Using
                                End If
                            End If

                            Finally
                            Bricscad.ApplicationServices.Application.SetSystemVariable("OSMODE", m_OsSet)
                            End Try

                        End If
                    Case "Fragment"

                        '   Add the length of a picked polyline segment

                        Dim myCollection As New List(Of TypedValue)
                        Dim myTypedValue As TypedValue = New TypedValue(DxfCode.Start, "LWPOLYLINE")
                        myCollection.Add(myTypedValue)

                        ' The prompt names the current mode, so the user sees whether the segment
                        ' will be added or subtracted.
                        Dim m_EoptF As New PromptEntityOptions(vbLf & "DS> Select Polyline Segment to " & m_Curr & ":")
                        m_EoptF.SetRejectMessage(vbCrLf & "Select only polylines !!!")
                        ' Allowing only Polyline, with exact matching, rejects other entity types
                        ' at the pick and shows the reject message instead.
                        m_EoptF.AddAllowedClass(GetType(Polyline), True)
                        Dim m_EresF As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(m_EoptF)

                        If m_EresF.Status = PromptStatus.OK Then

                            Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

                                Dim iSegment As Integer
                                Dim myLwPolyline As Polyline = m_EresF.ObjectId.GetObject(OpenMode.ForWrite)
                                ' The pick point is projected onto the polyline so that its
                                ' parameter identifies the segment under the cursor.
                                Dim myClosestPoint As Point3d = myLwPolyline.GetClosestPointTo(m_EresF.PickedPoint, False)
                                ' A polyline parameter counts vertices: 2.4 lies between vertex 2
                                ' and vertex 3. Its whole part indexes the segment.
                                iSegment = Fix(myLwPolyline.GetParameterAtPoint(myClosestPoint))

                                ' Only Arc and Line segments change the total. Any other segment
                                ' type falls through the Select with no echo and no change.
                                Select Case myLwPolyline.GetSegmentType(iSegment)
                                    Case SegmentType.Arc
                                        Dim m_ArSg As CircularArc2d = myLwPolyline.GetArcSegment2dAt(iSegment)
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Arc Segment Length: " & SupExtCircularArc.ArcLength(m_ArSg).ToString(m_Disp), True)
                                        ' Arc segments add their arc length, not the chord between
                                        ' their two vertices.
                                        m_Nmbr += SupExtCircularArc.ArcLength(m_ArSg) * m_Oper
                                    Case SegmentType.Line
                                        Dim m_LnSg As LineSegment2d = myLwPolyline.GetLineSegment2dAt(iSegment)
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Line Segment Length: " & m_LnSg.Length.ToString(m_Disp), True)
                                        m_Nmbr += m_LnSg.Length * m_Oper
                                End Select

                                myTr.Commit()

                            End Using

                        End If

                    Case "Objects"

                        '   Add the value of any linear entities

                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Objects to " & m_Curr & "...", True)
                        Dim m_Coll As New List(Of TypedValue)
                        ' The start filter "*" lets any entity type into the selection. Linearity
                        ' and planarity are checked per object in the loop below.
                        Dim m_Type As TypedValue = New TypedValue(DxfCode.Start, "*")
                        m_Coll.Add(m_Type)
                        Dim m_Sopt As New Bricscad.EditorInput.SelectionFilter(m_Coll.ToArray)

                        Dim m_Sres As Bricscad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(m_Sopt)

                        If m_Sres.Status = Bricscad.EditorInput.PromptStatus.OK Then

                            Dim m_Ttl As Integer = 0
                            Dim m_Len As Double = 0

                            Dim m_Sset As New List(Of Teigha.DatabaseServices.ObjectId)(m_Sres.Value.GetObjectIds)

                            Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

                                For Each m_Soid As Teigha.DatabaseServices.ObjectId In m_Sset

                                    Dim m_EntC As Teigha.DatabaseServices.Entity = m_Soid.GetObject(OpenMode.ForRead)
                                    ' An object counts only if it is both linear and planar. Its
                                    ' Length2D is then added to m_Len and m_Ttl counts it.
                                    If SupExtEntity.IsLinear(m_EntC) Then
                                        If m_EntC.IsPlanar Then
                                            m_Len += SupExtCurve.Length2D(m_EntC)
                                            m_Ttl += 1
                                        End If
                                    End If

                                Next

                                myTr.Commit()

                            End Using

                            ' The sum is all or nothing. If 3 objects are selected and only 2
                            ' qualify, m_Ttl is 2 rather than 3, so a message box is shown and the
                            ' total stays as it was.
                            If m_Ttl = m_Sset.Count Then

                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Sum of Object Distances: " & m_Len.ToString(m_Disp), True)
                                m_Nmbr += m_Len * m_Oper
                            Else

                                MsgBox("One or more objects was not linear or planar," & vbCrLf & _
                                       "the current total was not changed !!!", MsgBoxStyle.Exclamation, "ToolPac")
                            End If

                        End If

                    Case "Points"

                        '   Add the value of multiple picked points

                        Dim m_Pnts As Double = 0

                        Dim m_FrtOpt As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> Pick 1st Point:")
                        Dim m_FrtRes As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_FrtOpt)

                        If m_FrtRes.Status = Bricscad.EditorInput.PromptStatus.OK Then

                            Dim m_Done01 As Boolean = False
                            ' A temporary triangle marks the start, and each accepted leg is drawn
                            ' as a temporary line. DrawClear below removes them after the sum has
                            ' been handled.
                            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, m_FrtRes.Value, 5)
                            Dim m_BasePnt As Point3d = m_FrtRes.Value

                            Do Until m_Done01 = True

                                Dim m_CncOpt As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> Pick Next Point:")
                                m_CncOpt.UseBasePoint = True
                                ' The base point moves to each new pick, so the sum is a chain of
                                ' legs. Picks at (0,0), (3,4) and (3,10) add 5 + 6 = 11.
                                m_CncOpt.BasePoint = m_BasePnt
                                ' AllowNone lets Enter finish the chain and keep its sum.
                                m_CncOpt.AllowNone = True
                                Dim m_CncRes As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_CncOpt)

                                If m_CncRes.Status = Bricscad.EditorInput.PromptStatus.OK Then

                                    SupExtEditor.DrawLine(SupExtEditor.ActEdt, m_BasePnt, m_CncRes.Value, 7)

                                    m_Pnts += SupExtPoint3d.DistanceTo(m_BasePnt, m_CncRes.Value, False)
                                    m_BasePnt = m_CncRes.Value

                                ElseIf m_CncRes.Status = Bricscad.EditorInput.PromptStatus.Cancel Then
                                    ' Cancel discards the whole chain, so a zero sum reaches the
                                    ' check below and nothing is added to the total.
                                    m_Pnts = 0
                                    m_Done01 = True
                                Else
                                    m_Done01 = True
                                End If

                            Loop

                        End If

                        ' Only a positive sum changes the total. An empty or cancelled chain shows
                        ' the message box instead.
                        If m_Pnts > 0 Then

                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Sum of Picked Distances: " & m_Pnts.ToString(m_Disp), True)
                            m_Nmbr += m_Pnts * m_Oper
                        Else
                            MsgBox("One or more objects was not linear or planar," & vbCrLf & _
                                   "the current total was not changed !!!", MsgBoxStyle.Exclamation, "ToolPac")
                        End If

                        ' The temporary graphics are cleared whether or not the sum was used.
                        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                    ' Unlike Points, every distance here is measured from the fixed hub, and
                    ' nothing is drawn. Picks 5 and 7 units from the hub add 12.
                    Case "Radial"

                        '   Add the distances from a hub point to multiple picked points

                        Dim m_Radl As Double = 0

                        Dim m_HubOpt As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> Pick Hub Point:")
                        Dim m_HubRes As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_HubOpt)

                        If m_HubRes.Status = Bricscad.EditorInput.PromptStatus.OK Then

                            Dim m_Done01 As Boolean = False
                            Do Until m_Done01 = True

                                Dim m_CncOpt As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> Pick Next Point:")
                                m_CncOpt.UseBasePoint = True
                                m_CncOpt.BasePoint = m_HubRes.Value
                                m_CncOpt.AllowNone = True
                                Dim m_CncRes As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_CncOpt)

                                If m_CncRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
                                    m_Radl += SupExtPoint3d.DistanceTo(m_HubRes.Value, m_CncRes.Value, False)
                                ElseIf m_CncRes.Status = Bricscad.EditorInput.PromptStatus.Cancel Then
                                    ' Cancel zeroes the radial sum so nothing is added. Enter ends
                                    ' the picks and keeps the sum.
                                    m_Radl = 0
                                    m_Done01 = True
                                Else
                                    m_Done01 = True
                                End If

                            Loop

                        End If

                        If m_Radl > 0 Then

                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Sum of Picked Distances: " & m_Radl.ToString(m_Disp), True)
                            m_Nmbr += m_Radl * m_Oper
                        Else
                            MsgBox("One or more objects was not linear or planar," & vbCrLf & _
                                   "the current total was not changed !!!", MsgBoxStyle.Exclamation, "ToolPac")
                        End If

                    Case "Value"
                        ' Value only echoes the total. The loop head echoes it again on the next
                        ' pass.
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Value: " & m_Nmbr.ToString(m_Disp), True)
                    Case "eXit"
                        m_Done = True
                    Case "Subtract"
                        m_Curr = m_Kres.StringResult
                        m_Oper = -1
                End Select
            Else
                m_Done = True
            End If

        Loop

    End Sub

#End Region

#Region "Miscellaneous Commands"

    ''' <summary>
    ''' Point-monitor handler that appends a tooltip for the first entity under the cursor when that
    ''' entity is a curve. The tooltip shows the curve's type name, the distance along it from its
    ''' start to the point nearest the cursor, the Z of that point after a nearest object snap, and
    ''' the raw curve parameter labelled Segment. When no entity is under the cursor, or it is not a
    ''' curve, the tooltip is left unchanged.
    ''' </summary>
    Private Sub DistHoverCallBack(ByVal sender As Object, ByVal e As Bricscad.EditorInput.PointMonitorEventArgs)

        Dim ent As FullSubentityPath

        Dim pickedpaths() As FullSubentityPath = e.Context.GetPickedEntities()
        If pickedpaths.Length > 0 Then
            ent = pickedpaths(0)
            Dim [Id] As ObjectId = ent.GetObjectIds()(0)
            Using tr As Teigha.DatabaseServices.Transaction = SupExtEditor.ActEdt.Document.TransactionManager.StartTransaction

                ' The extra arguments skip erased objects and force the open on locked layers, so
                ' hovering over a curve on a locked layer still produces a tooltip.
                Dim enty As Teigha.DatabaseServices.Entity = DirectCast(tr.GetObject([Id], OpenMode.ForRead, False, True), Teigha.DatabaseServices.Entity)

                Dim curve As Teigha.DatabaseServices.Curve = TryCast(enty, Teigha.DatabaseServices.Curve)

                If curve IsNot Nothing Then

                    Dim rawPoint As Point3d = e.Context.RawPoint
                    Dim cpoint As Point3d = curve.GetClosestPointTo(rawPoint, False)
                    Dim param As Double = curve.GetParameterAtPoint(cpoint)
                    ' Parameter and distance are both taken at the projected point. On a polyline,
                    ' a parameter of 2.4 lies within the segment after vertex 2, and the distance
                    ' is the length from the start up to that point.
                    Dim dist As Double = curve.GetDistanceAtParameter(param)
                    Dim loc As Point3d = curve.GetPointAtParameter(param)
                    ' The reported elevation comes from snapping the curve point with the nearest
                    ' mode, not from the curve point itself.
                    Dim clp As Point3d = SupExtEditor.ActEdt.Snap("_NEA", loc)
                    Dim sb As String = ""
                    sb += "Object: " & enty.[GetType]().Name & vbCr & vbLf
                    sb += "Distance: " & dist.ToString("0.00") & vbCr & vbLf
                    sb += "Elevation: " & clp.Z.ToString("0.00") & vbCr & vbLf
                    sb += "Segment: " & param.ToString("0.00") & vbCr & vbLf
                    e.AppendToolTipText(sb)

                End If

                tr.Commit()

            End Using

        End If
    End Sub


#End Region

#Region "Pnt-Sta-Offset"

    ''' <summary>
    ''' Computes the point at a given distance along a selected object, shifted sideways by a given
    ''' offset. It sends that point to the command line as typed X,Y,Z coordinates.
    ''' </summary>
    Public Sub PntStaOffset()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Passing Parameters

        Dim l_Done As Long = 0
        ' l_Done is passed to PmtGetObject and later to ObjPointsAtDistX, which samples the chosen
        ' object.
        Dim l_In01 As GenTypeDef.PointXYZ = Nothing

        ' In01 Prompt:
        Dim m_Call As String = "Select Linear Object: "
        ' In01 Nongraphical Objects:
        Dim m_Exls As String = GenOther.ObjPointsStr

        Dim x_Dist As Double
        Dim x_Ofst As Double

        Dim m_In01 As String = ""
        ' The prompts are nested, so cancelling the object, distance or offset prompt ends the
        ' command with nothing sent.
        If AcdApp.PmtGetObject(m_Call, l_Done, l_In01, m_Exls, m_In01) Then

            If AcdApp.PmtGetReal("Distance: ", 0, x_Dist) Then

                If AcdApp.PmtGetReal("Offset: ", 0, x_Ofst) Then

                    '-    User Code     -

                    ' Obtain two points close to the parameter
                    ' Calculate the azimuth of the LINE with that two points (this will be the azimuth of the alignement in the p1)

                    Dim i_Dsts As List(Of Double) = New List(Of Double)

                    ' Two samples 0.001 apart, the second at the requested distance, form a short
                    ' chord. The azimuth of that chord stands for the object's direction at the
                    ' station. Item 1 of the result is the station point itself.
                    i_Dsts.Add(x_Dist - 0.001)
                    i_Dsts.Add(x_Dist)

                    Dim p_Pnts As List(Of GenTypeDef.PointXYZ) = _
                    GenOther.ObjPointsAtDistX(l_Done, i_Dsts)

                    Dim x_Azmt As Double = GenMath.AzimuthX(p_Pnts.Item(1), p_Pnts.Item(0))

                    ' The offset point is placed from the station point along the azimuth plus
                    ' 270, a quarter turn from the local direction, at the offset distance.
                    Dim p_Ofst As GenTypeDef.PointXYZ = GenMath.PntPolarX(p_Pnts.Item(1), x_Azmt + 270.0, x_Ofst)

                    '-    End of User Code    -

                    Dim m_Comm As String
                    ' The invariant culture makes the decimal mark a period, so it cannot clash
                    ' with the commas that separate X, Y and Z. The trailing carriage return
                    ' submits the entry.
                    m_Comm = p_Ofst.X.ToString(System.Globalization.CultureInfo.InvariantCulture) + "," + p_Ofst.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) + "," + p_Ofst.Z.ToString(System.Globalization.CultureInfo.InvariantCulture) + vbCr
                    SupExtEditor.SendCommand(SupExtEditor.ActEdt, m_Comm, False, True, True)

                End If

            End If

        End If

    End Sub

#End Region

#Region "Alignment Stations"

    Public Sub ProfileProps()

    End Sub

#End Region

#Region "Rectangle List"
    ''' <summary>
    ''' Lists selected lightweight polylines that pass a rectangle test in a grid. The grid shows
    ''' centroid, area, perimeter, rotation, width, height and closed flag. The user can choose to
    ''' number each rectangle and place an MText label with that number at its centroid. Polylines
    ''' without exactly four points are reported on the command line, while four-point shapes that
    ''' fail the test are skipped.
    ''' </summary>
    Public Sub RectangleList()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim myCollection As New List(Of TypedValue)
        Dim myTypedValue As TypedValue = New TypedValue(DxfCode.Start, "LWPOLYLINE")
        myCollection.Add(myTypedValue)

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select rectangles to evaluate ...", True)
        Dim m_Prmt As New Bricscad.EditorInput.SelectionFilter(myCollection.ToArray)
        Dim m_Slst As Bricscad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(m_Prmt)

        ' Cancelling the selection, or the label question below, ends the command before any grid
        ' is built.
        If m_Slst.Status <> Bricscad.EditorInput.PromptStatus.OK Then Exit Sub

        Dim m_Oopt As New Bricscad.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Label Reported Items:")
        m_Oopt.Keywords.Add("Yes")
        m_Oopt.Keywords.Add("No")
        m_Oopt.Keywords.Default = "No"
        Dim m_Ores As Bricscad.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(m_Oopt)
        If m_Ores.Status <> Bricscad.EditorInput.PromptStatus.OK _
        And m_Ores.Status <> Bricscad.EditorInput.PromptStatus.Keyword Then Exit Sub

        Dim m_Item As Integer = 1
        '   Create a new data grid
        Using myGrid As New System.Windows.Forms.DataGridView

            myGrid.AllowUserToAddRows = False
            myGrid.RowHeadersVisible = False
            ' The ID column exists only when labelling. That is why the two Rows.Add calls below
            ' pass 8 or 7 values, matching the column count.
            If m_Ores.StringResult = "Yes" Then
                myGrid.Columns.Add("COL000", "ID")
            End If
            myGrid.Columns.Add("COL001", "Centroid")
            myGrid.Columns.Add("COL002", "Area")
            myGrid.Columns.Add("COL003", "Perimeter")
            myGrid.Columns.Add("COL004", "Rotation")
            myGrid.Columns.Add("COL005", "Width")
            myGrid.Columns.Add("COL006", "Height")
            myGrid.Columns.Add("COL007", "Closed")

            Dim m_Oset As New List(Of Teigha.DatabaseServices.ObjectId)(m_Slst.Value.GetObjectIds)

            Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

                For Each m_Oid As Teigha.DatabaseServices.ObjectId In m_Oset

                    Dim m_Poly As Teigha.DatabaseServices.Polyline = m_Oid.GetObject(OpenMode.ForRead)
                    Dim m_Pnts As List(Of Point3d) = SupExtEntity.GetPoints(m_Poly)
                    Dim m_Cntr As Point3d = SupExtPoint3d.Centroid(m_Pnts, SupExtPoint3d.CentroidMethod.Standard)

                    '   Make sure this is a rectangle

                    If m_Pnts.Count = 4 Then

                        '   Check to see the distances in the points are near or equal

                        Dim m_Dis1 As Double = SupGenMath.Distance(m_Pnts.Item(0), m_Pnts.Item(1), False)
                        Dim m_Dis2 As Double = SupGenMath.Distance(m_Pnts.Item(1), m_Pnts.Item(2), False)
                        Dim m_Dis3 As Double = SupGenMath.Distance(m_Pnts.Item(2), m_Pnts.Item(3), False)
                        Dim m_Dis4 As Double = SupGenMath.Distance(m_Pnts.Item(3), m_Pnts.Item(0), False)

                        ' Opposite side lengths must agree within 1e-8 before the stricter vector
                        ' test is tried.
                        If SupGenDouble.FuzzEqual(m_Dis1, m_Dis3, 0.00000001) And SupGenDouble.FuzzEqual(m_Dis2, m_Dis4, 0.00000001) Then

                            '   Compute vectors between X1-X2, X2-X3 / X4-X3, X1-X4

                            Dim m_Vex1 As Vector2d = SupExtPoint3d.To2D(m_Pnts.Item(0)).GetVectorTo(SupExtPoint3d.To2D(m_Pnts.Item(1)))
                            Dim m_Vex2 As Vector2d = SupExtPoint3d.To2D(m_Pnts.Item(1)).GetVectorTo(SupExtPoint3d.To2D(m_Pnts.Item(2)))
                            Dim m_Vex3 As Vector2d = SupExtPoint3d.To2D(m_Pnts.Item(3)).GetVectorTo(SupExtPoint3d.To2D(m_Pnts.Item(2)))
                            Dim m_Vex4 As Vector2d = SupExtPoint3d.To2D(m_Pnts.Item(0)).GetVectorTo(SupExtPoint3d.To2D(m_Pnts.Item(3)))

                            ' Edge 0→1 must equal edge 3→2, and edge 1→2 must equal edge 0→3, so
                            ' opposite sides are equal and run the same way, and the first two
                            ' edges must be perpendicular. Shapes that fail are
                            ' skipped without a message.
                            If m_Vex1.Equals(m_Vex3) And m_Vex2.Equals(m_Vex4) And m_Vex1.IsPerpendicularTo(m_Vex2) Then

                                '   Gather Information

                                Dim m_Item1 As String = m_Item.ToString
                                Dim m_Cntr1 As String = SupExtPoint3d.ToStringXYZ(m_Cntr, "0.00")
                                Dim m_Area1 As String = m_Poly.Area.ToString("0.000")
                                Dim m_Length As String = m_Poly.Length.ToString("0.000")
                                ' Rotation is the angle of the first edge in degrees. Width is
                                ' the first edge and Height the second.
                                Dim m_Theta As String = SupGenDouble.ToDegrees(m_Vex1.Angle).ToString("0.0000")
                                Dim m_Width As String = m_Vex1.Length.ToString("0.00")
                                Dim m_Height As String = m_Vex2.Length.ToString("0.00")
                                Dim m_Closd As String = CStr(IIf(m_Poly.Closed, "Y", "N"))

                                If m_Ores.StringResult = "Yes" Then
                                    myGrid.Rows.Add(m_Item1, m_Cntr1, m_Area1, m_Length, m_Theta, m_Width, m_Height, m_Closd)
                                    ' The label sits at the centroid, rotated to the first edge's
                                    ' angle, so it lines up with the rectangle.
                                    SupExtBlockRec.AddMtext(SupExtEditor.ActSpc, m_Cntr, m_Vex1.Angle, AttachmentPoint.MiddleCenter, m_Item.ToString)
                                Else
                                    myGrid.Rows.Add(m_Cntr1, m_Area1, m_Length, m_Theta, m_Width, m_Height, m_Closd)
                                End If
                                ' The counter advances only for accepted rectangles, so grid IDs
                                ' and labels run 1, 2, 3 without gaps.
                                m_Item += 1
                            End If
                        End If
                    Else
                        ' The centroid of the vertices locates the offending polyline in the
                        ' message.
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Polyline at (" & SupExtPoint3d.ToStringXYZ(SupExtPoint3d.Centroid(m_Pnts, SupExtPoint3d.CentroidMethod.Standard), "") & ") has more or less than 4 points !!!", True)
                    End If
                Next

                myTr.Commit()

            End Using

            '   Display the final data grid

            SupExtDataGrid.PromptOutput(myGrid)

        End Using

    End Sub

#End Region

#Region "Measure & Location Point Identification"

    ''' <summary>
    ''' Echoes the raw X, Y and Z of a picked point with 16 fixed decimals, bypassing the drawing's
    ''' unit formatting.
    ''' </summary>
    Public Sub CoordPrecision()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim m_Opt1 As New PromptPointOptions(vbCrLf & "DS> Point to Indentify:")
        Dim m_Res1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_Opt1)
        If m_Res1.Status = PromptStatus.OK Then

            Dim str As String = "DS>"
            str = str & " X: " & m_Res1.Value.X.ToString("F16")
            str = str & " Y: " & m_Res1.Value.Y.ToString("F16")
            str = str & " Z: " & m_Res1.Value.Z.ToString("F16")

            SupExtEditor.EchoString(SupExtEditor.ActEdt, str, True)

        End If

    End Sub

#End Region

#Region "Area Dimensioning"

    '   Identify Area Dimensions
    Public Sub AreaDimensions()

        ' Loops on an interior point prompt that also offers Height and Width keywords. The
        ' keywords set the maximum box size and save it to the registry. A picked point builds a
        ' box of that size centred on the pick and fences the listed curve types between its south
        ' and north points. Enter or Cancel ends the loop.
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '   Set up registry variables

        Dim m_Key01 As String = "InqAreDim"
        ' The stored maxima are read with 150 as the fallback, so a first run uses a 150 by 150
        ' box.
        Dim m_Chgh As Double = SupExtRegistry.RegGetValue( _
        "ToolPac", m_Key01, "MaxHgt", 150.0)
        Dim m_Cwid As Double = SupExtRegistry.RegGetValue( _
        "ToolPac", m_Key01, "MaxWid", 150.0)

        '   Create a falsey variable to loop

        Dim m_Done As Boolean = False

        Do While m_Done = False

            '   Display current maximum height/width

            SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Width:{0}, Height:{1}", m_Cwid.ToString("0.00"), m_Chgh.ToString("0.00")), True)

            Dim m_Opt1 As New Bricscad.EditorInput.PromptPointOptions(vbCrLf & "DS> Interior Point:")
            m_Opt1.Keywords.Add("Height")
            m_Opt1.Keywords.Add("Width")
            ' AllowNone lets Enter return status None, which ends the loop below just like Cancel.
            m_Opt1.AllowNone = True
            Dim m_Res1 As Bricscad.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_Opt1)
            If m_Res1.Status = Bricscad.EditorInput.PromptStatus.OK Then

                ' Half the height goes north and south of the pick, and half the width west and
                ' east. With a height of 150, e01 and e02 lie 75 units on either side of the pick.
                Dim e01 As Point3d = SupExtPoint3d.North(m_Res1.Value, SupGenDouble.MultiplyBy(m_Chgh, 0.5))
                Dim e02 As Point3d = SupExtPoint3d.South(m_Res1.Value, SupGenDouble.MultiplyBy(m_Chgh, 0.5))
                Dim e03 As Point3d = SupExtPoint3d.West(m_Res1.Value, SupGenDouble.MultiplyBy(m_Cwid, 0.5))
                Dim e04 As Point3d = SupExtPoint3d.East(m_Res1.Value, SupGenDouble.MultiplyBy(m_Cwid, 0.5))

                Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

                    Dim m_Bss0 As New Dictionary(Of Point3d, ObjectId)
                    ' The fence runs from the south point to the north point and is limited to the
                    ' listed entity types. The result maps points to the ids of the objects they
                    ' belong to.
                    m_Bss0 = SupExtEditor.FencePoints(SupExtEditor.ActEdt(), e02, e01, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE")

                    For Each m_Bss1 As KeyValuePair(Of Point3d, ObjectId) In m_Bss0
                    Next

                    myTr.Commit()

                End Using

            ElseIf m_Res1.Status = Bricscad.EditorInput.PromptStatus.Keyword Then

                Select Case m_Res1.StringResult

                    Case "Height"

                        Dim m_Opt2 As New Bricscad.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Maximum Height:")
                        m_Opt2.DefaultValue = m_Chgh
                        Dim m_Res2 As Bricscad.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(m_Opt2)
                        If m_Res2.Status = Bricscad.EditorInput.PromptStatus.OK Then
                            m_Chgh = m_Res2.Value
                            ' The new value is written to the registry at once, so it becomes the
                            ' default the next time the command runs.
                            SupExtRegistry.RegPutValue("ToolPac", m_Key01, "MaxHgt", m_Res2.Value)
                        End If

                    Case "Width"

                        Dim m_Opt2 As New Bricscad.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Maximum Width:")
                        m_Opt2.DefaultValue = m_Cwid
                        Dim m_Res2 As Bricscad.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(m_Opt2)
                        If m_Res2.Status = Bricscad.EditorInput.PromptStatus.OK Then
                            m_Cwid = m_Res2.Value
                            SupExtRegistry.RegPutValue("ToolPac", m_Key01, "MaxWid", m_Res2.Value)
                        End If

                End Select

            ElseIf m_Res1.Status = Bricscad.EditorInput.PromptStatus.Cancel Then
                m_Done = True
            ElseIf m_Res1.Status = Bricscad.EditorInput.PromptStatus.None Then
                m_Done = True
            End If

        Loop

    End Sub

#End Region

#Region "Find object closest to point"

    ''' <summary>
    ''' Among selected block inserts, finds the one whose insertion point lies nearest to a selected
    ''' linear object. A grid lists every insert that carries the chosen attribute tag, with its tag
    ''' value, distance and position, sorted on the ID column. A temporary line and two dots mark
    ''' the nearest insert and its projection. They are drawn before the grid output and cleared
    ''' after it returns.
    ''' </summary>
    Public Sub ClosestTo()

        Dim m_Clos As Point3d
        Dim m_Proj As Point3d

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim m_Eopt As New Bricscad.EditorInput.PromptEntityOptions(vbCrLf & "DS> Select linear object to project to:")
        m_Eopt.SetRejectMessage(vbCrLf & "Select only linear objects !!!")
        Dim m_Eres As Bricscad.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(m_Eopt)
        If m_Eres.Status = Bricscad.EditorInput.PromptStatus.OK Then

            Dim myCollection As New List(Of TypedValue)
            Dim myTypedValue As TypedValue = New TypedValue(DxfCode.Start, "INSERT")
            myCollection.Add(myTypedValue)

            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Inserts ...")
            Dim m_Sopt As New Bricscad.EditorInput.SelectionFilter(myCollection.ToArray)
            Dim m_Sres As Bricscad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(m_Sopt)
            If m_Sres.Status = Bricscad.EditorInput.PromptStatus.OK Then

                Dim m_Tags As New List(Of String)
                ' The object ids are copied once and reused by both passes below, so the tag scan
                ' and the distance pass see the same inserts.
                Dim m_Oids As New List(Of Teigha.DatabaseServices.ObjectId)(m_Sres.Value.GetObjectIds)

                '   Gather the attribute tags of the selected inserts

                Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

                    Dim m_Entt As Teigha.DatabaseServices.Entity = m_Eres.ObjectId.GetObject(OpenMode.ForRead)
                    ' Tags are gathered only when the selected object is linear. Otherwise the tag
                    ' list stays empty and only a message is shown here.
                    If SupExtEntity.IsLinear(m_Entt) Then

                        For Each m_Oid As Teigha.DatabaseServices.ObjectId In m_Oids
                            Dim m_Bref As Teigha.DatabaseServices.BlockReference = m_Oid.GetObject(OpenMode.ForRead)
                            Dim m_Atts As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(m_Bref)
                            For Each m_Attr As KeyValuePair(Of String, String) In m_Atts
                                SupExtStrings.CheckAdd(m_Tags, m_Attr.Key)
                            Next
                        Next

                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Object Was Not Linear !!!", True)
                    End If

                    myTr.Commit()

                End Using

                Dim m_Tag As String = ""
                ' A single tag is used without asking. Otherwise the user picks one from a list,
                ' and IsValid below stops the command if no usable tag comes back.
                If m_Tags.Count = 1 Then
                    m_Tag = m_Tags.Item(0)
                Else
                    m_Tag = GenSelectMod.SelectItem("Select ID Tag Name", SupExtStrings.ToDictionary(m_Tags, ""), False)
                End If

                If SupExtStrings.IsValid(m_Tag) Then

                    Using m_Grid As New System.Windows.Forms.DataGridView

                        m_Grid.AllowUserToAddRows = False
                        m_Grid.RowHeadersVisible = False
                        m_Grid.Columns.Add("COL001", "ID")
                        m_Grid.Columns.Add("COL002", "Distance")
                        m_Grid.Columns.Add("COL003", "X-Value")
                        m_Grid.Columns.Add("COL004", "Y-Value")
                        m_Grid.Columns.Add("COL005", "Z-Value")

                        ' Starting at Double.MaxValue guarantees that the first insert becomes the
                        ' nearest one.
                        Dim m_Dist As Double = Double.MaxValue
                        Dim m_Disp As String = "F" & SupExtEditor.Decimals(SupExtEditor.ActEdt)

                        Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

                            Dim m_Curv As Teigha.DatabaseServices.Curve = m_Eres.ObjectId.GetObject(OpenMode.ForRead)

                            For Each m_Oid As Teigha.DatabaseServices.ObjectId In m_Oids

                                Dim m_Bref As Teigha.DatabaseServices.BlockReference = m_Oid.GetObject(OpenMode.ForRead)
                                Dim m_Atts As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(m_Bref)
                                ' Extend True measures to the curve's extension, so an insert
                                ' beyond a line's end is measured square to the extended line
                                ' rather than to the end point.
                                Dim m_Pnt1 As Point3d = m_Curv.GetClosestPointTo(m_Bref.Position, True)
                                Dim m_Dst1 As Double = SupExtPoint3d.DistanceTo(m_Bref.Position, m_Pnt1, False)

                                ' The nearest insert is tracked over all inserts, including those
                                ' without the chosen tag, so the drawn marker can point at an
                                ' insert that has no grid row.
                                If m_Dst1 < m_Dist Then
                                    m_Clos = m_Bref.Position
                                    m_Proj = m_Pnt1
                                    m_Dist = m_Dst1
                                End If

                                If m_Atts.ContainsKey(m_Tag) Then
                                    m_Grid.Rows.Add(m_Atts.Item(m_Tag), m_Dst1.ToString(m_Disp), m_Bref.Position.X.ToString(m_Disp), m_Bref.Position.Y.ToString(m_Disp), m_Bref.Position.Z.ToString(m_Disp))
                                End If

                            Next

                            myTr.Commit()

                        End Using

                        ' Sorts the rows on column 0, the tag value, with "A" as the direction
                        ' argument.
                        SupExtDataGrid.Sort(m_Grid, 0, "A")

                        SupExtEditor.DrawLine(SupExtEditor.ActEdt, m_Clos, m_Proj, 7)
                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, m_Clos, 5)
                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, m_Proj, 5)

                        SupExtDataGrid.PromptOutput(m_Grid)

                        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                    End Using

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Finds the nearest point on any linear object in a selection to a picked point. It marks that
    ''' point with temporary graphics, reports the distance, and stores the point in LASTPOINT.
    ''' </summary>
    Public Sub ClosestObject()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim m_Opt1 As New PromptPointOptions(vbCrLf & "DS> Pick point to measure from:")
        Dim m_Res1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_Opt1)
        If m_Res1.Status <> PromptStatus.OK Then Exit Sub

        Dim myCollection As New List(Of TypedValue)
        ' "*" admits every entity type. Non-linear entities are skipped in the loop below.
        Dim myTypedValue As TypedValue = New TypedValue(DxfCode.Start, "*")
        myCollection.Add(myTypedValue)

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select linear objects to evaluate ...", True)
        Dim m_Sopt As New Bricscad.EditorInput.SelectionFilter(myCollection.ToArray)
        Dim m_Sres As Bricscad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(m_Sopt)
        If m_Sres.Status <> Bricscad.EditorInput.PromptStatus.OK Then Exit Sub

        Dim m_ClPt As Point3d = Nothing
        ' Starting at Double.MaxValue lets the first linear object always set the nearest point.
        Dim m_Dist As Double = Double.MaxValue

        Dim m_Oids As New List(Of Teigha.DatabaseServices.ObjectId)(m_Sres.Value.GetObjectIds)

        Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

            For Each m_Oid As Teigha.DatabaseServices.ObjectId In m_Oids

                Dim m_Entt As Teigha.DatabaseServices.Entity = m_Oid.GetObject(OpenMode.ForRead)
                If SupExtEntity.IsLinear(m_Entt) Then

                    '   Keep the closest point found on the objects

                    Dim m_Curv As Teigha.DatabaseServices.Curve = m_Entt
                    ' Extend False keeps the nearest point on the object itself, unlike ClosestTo,
                    ' which measures to the extended curve.
                    Dim m_Pnt1 As Point3d = m_Curv.GetClosestPointTo(m_Res1.Value, False)
                    Dim m_Dst1 As Double = SupExtPoint3d.DistanceTo(m_Res1.Value, m_Pnt1, False)

                    If m_Dst1 < m_Dist Then
                        m_ClPt = m_Pnt1
                        m_Dist = m_Dst1
                    End If

                End If
            Next

            myTr.Commit()

        End Using

        '   Set Last Point Variable, Draw Line, Draw Triangle, Draw Point

        If SupExtPoint3d.IsValid(m_ClPt) Then

            ' LASTPOINT holds the found point, so a following command can refer to it, for example
            ' through relative @ input.
            Bricscad.ApplicationServices.Application.SetSystemVariable("LASTPOINT", m_ClPt)

            SupExtEditor.DrawLine(SupExtEditor.ActEdt, m_Res1.Value, m_ClPt, 7)
            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, m_Res1.Value, 5)
            SupExtEditor.DrawDot(SupExtEditor.ActEdt, m_ClPt, 5)

            Dim m_Disp As String = "F" & SupExtEditor.Decimals(SupExtEditor.ActEdt)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Closest Object: " & m_Dist.ToString(m_Disp), True)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> LASTPOINT Variable Set to Location", True)

        End If

    End Sub

#End Region

#Region "Collect Points"

    '   Collect Points in sequence

    Public Sub CollectPoints()

        ' Collects numbered points. Each pick places a GeoMarker labelled with the next number and
        ' records the number and location. Enter finishes and shows the points in a grid. Cancel
        ' erases every marker placed in this run and shows nothing.
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim m_Dict As New Dictionary(Of Integer, Point3d)

        Dim m_Bopt As New PromptIntegerOptions(vbCrLf & "DS> Begin Number:")
        m_Bopt.DefaultValue = 1
        Dim m_Bres As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(m_Bopt)
        If m_Bres.Status <> PromptStatus.OK Then Exit Sub

        Dim m_Item As Integer

        Dim m_Done As Boolean = False
        Dim m_Oset As New List(Of Teigha.DatabaseServices.ObjectId)

        ' Numbering starts at the entered value and rises by one per accepted point. A start of 5
        ' with three picks gives 5, 6 and 7, so dictionary keys never repeat.
        m_Item = m_Bres.Value

        Do Until m_Done = True

            '   Collect Point

            Dim m_Opt2 As New PromptPointOptions(vbCrLf & "DS> Point (" & m_Item.ToString & ") Location:")
            m_Opt2.AllowNone = True

            Dim m_Res2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(m_Opt2)

            If m_Res2.Status = PromptStatus.OK Then

                Dim m_Circ As ObjectId = ObjectId.Null
                ' Each marker is added in its own committed transaction, so earlier markers stay
                ' visible in the drawing while later points are still being picked.
                Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim m_Mark As New GeoMarker.MarkerData
                    m_Mark.InsPnt = m_Res2.Value
                    m_Mark.TxtStr = m_Item.ToString
                    m_Mark.NotStr = ""
                    m_Circ = GeoMarker.Add(m_Mark)
                    myTr.Commit()
                End Using

                ' The marker id is kept so a later Cancel can erase everything placed so far.
                m_Oset.Add(m_Circ)
                m_Dict.Add(m_Item, m_Res2.Value)

                m_Item += 1

            ElseIf m_Res2.Status = PromptStatus.Cancel Then
                Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                    ' Erasing the markers and clearing the dictionary make Cancel undo the whole
                    ' run. The empty dictionary then skips the grid below.
                    SupExtDatabase.ObjectErase(ActDbs, m_Oset)
                    myTr.Commit()
                    m_Dict.Clear()
                End Using
                m_Done = True
            ElseIf m_Res2.Status = PromptStatus.None Then
                m_Done = True
            End If

        Loop

        If m_Dict.Count > 0 Then

            Using m_Grid As New System.Windows.Forms.DataGridView

                m_Grid.AllowUserToAddRows = False
                m_Grid.RowHeadersVisible = False
                m_Grid.Columns.Add("COL001", "ID")
                m_Grid.Columns.Add("COL002", "X-Value")
                m_Grid.Columns.Add("COL003", "Y-Value")
                m_Grid.Columns.Add("COL004", "Z-Value")
                ' Coordinates use the same F-plus-Decimals format as the other reports, so 3
                ' decimals prints 2.5 as 2.500.
                Dim m_Disp As String = "F" & SupExtEditor.Decimals(SupExtEditor.ActEdt)

                For Each m_Keyp As KeyValuePair(Of Integer, Point3d) In m_Dict
                    m_Grid.Rows.Add(m_Keyp.Key, m_Keyp.Value.X.ToString(m_Disp), m_Keyp.Value.Y.ToString(m_Disp), m_Keyp.Value.Z.ToString(m_Disp))
                Next

                SupExtDataGrid.PromptOutput(m_Grid)

            End Using

        End If

    End Sub

#End Region

#Region "Count by layer"

    ''' <summary>
    ''' Counts model-space entities per layer and type. It shows a grid of layer, type and count,
    ''' ordered by layer name and then type name, and echoes the scan time. Each layer triggers a
    ''' full pass over model space, so the work grows with layers times entities. Layers with no
    ''' entities add no rows.
    ''' </summary>
    Public Sub CountBylayer()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Using m_Grid As New System.Windows.Forms.DataGridView

            m_Grid.AllowUserToAddRows = False
            m_Grid.RowHeadersVisible = False
            m_Grid.Columns.Add("COL001", "Layer")
            m_Grid.Columns.Add("COL002", "Type")
            m_Grid.Columns.Add("COL003", "Count")

            ' The start time is taken before the scan so the echo afterwards can report elapsed
            ' seconds.
            Dim m_Strt As Date = Now

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Scanning Model Space ... ", False)
            ' DoEvents lets the scanning message appear before the long scan takes over.
            SupGenSystem.DoEvents()

            Using myTr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

                Dim m_Lytr As Teigha.DatabaseServices.LayerTable = CType(ActDbs.LayerTableId.GetObject(OpenMode.ForRead), Teigha.DatabaseServices.LayerTable)

                ' A SortedDictionary keyed by layer name sets the grid's layer order. Names are
                ' unique within the layer table, so Add never meets a duplicate key.
                Dim m_Lset As New SortedDictionary(Of String, ObjectId)

                For Each m_Loid As Teigha.DatabaseServices.ObjectId In m_Lytr
                    Dim m_Ltrc As Teigha.DatabaseServices.LayerTableRecord = CType(myTr.GetObject(m_Loid, OpenMode.ForRead), Teigha.DatabaseServices.LayerTableRecord)
                    m_Lset.Add(m_Ltrc.Name, m_Loid)
                Next

                Dim m_Sptr As Teigha.DatabaseServices.BlockTableRecord = _
                SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
                For Each m_Items As KeyValuePair(Of String, ObjectId) In m_Lset

                    ' Types are counted in a SortedDictionary, so each layer's rows come out
                    ' ordered by type name. It is rebuilt for every layer.
                    Dim m_Othr As New SortedDictionary(Of String, Integer)
                    For Each m_Oids As Teigha.DatabaseServices.ObjectId In m_Sptr

                        Dim m_Entt As Teigha.DatabaseServices.Entity = m_Oids.GetObject(OpenMode.ForRead)
                        ' Comparing LayerId rather than layer names ties each entity to exactly
                        ' one entry of m_Lset.
                        If m_Entt.LayerId = m_Items.Value Then
                            Dim m_Type As String = SupExtStrings.SplitLast(m_Entt.GetType.Name, "")
                            If m_Othr.ContainsKey(m_Type) Then
                                m_Othr.Item(m_Type) += 1
                            Else
                                m_Othr.Add(m_Type, 1)
                            End If
                        End If

                    Next

                    For Each m_Counts As KeyValuePair(Of String, Integer) In m_Othr
                        m_Grid.Rows.Add(m_Items.Key, m_Counts.Key, m_Counts.Value)
                    Next

                Next

                myTr.Commit()

            End Using

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Scanning Model Space ... " & Now.Subtract(m_Strt).TotalSeconds.ToString("0.0000 Seconds"), True)
            SupGenSystem.DoEvents()

            ' An empty grid means no model-space entity was found on any layer, and an error line
            ' is shown instead of the grid.
            If m_Grid.RowCount > 0 Then
                SupExtDataGrid.PromptOutput(m_Grid)
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: No Qualifying Items Found !!!", True)
            End If

        End Using

    End Sub

#End Region

End Module
