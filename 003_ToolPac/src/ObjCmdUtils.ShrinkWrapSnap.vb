' Provides selection and editing commands for the active drawing, each a parameterless Sub that
' prompts through ActEdt and works inside a transaction. SelectByElev and SelectNon gather
' ObjectIds into a list and hand it to SetImpliedSelection. SetCurrent, SnapEndsToPoint and
' XDataStrip change the selected entities in place and then commit. ShrinkWrap uses two
' transactions: the first adds a closed outline around the selection and commits, and the second
' runs the BOUNDARY command and erases results whose area matches that outline. Each command calls
' SetCommandHelp before prompting.
Imports System
Imports System.Collections.Generic
Imports System.Reflection
Imports Microsoft.VisualBasic

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Module ObjCmdUtils
    '
#Region "Global"
    ''' <summary>
    ''' Selects the entities whose geometric extents lie wholly between two entered Z values, with
    ''' both bounds included, and passes the matches to SetImpliedSelection. The three prompts run
    ''' in sequence, and a status other than OK at any step ends the command with nothing selected.
    ''' </summary>
    Public Sub SelectByElev()
        '
        SetCommandHelp(ActEdt, "")
        '
        Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            Dim acSSPrompt As PromptSelectionResult = Nothing
            Dim acPrSelOp As New PromptSelectionOptions
            ' prompts for selecting a set of objects to look at
            acPrSelOp.MessageForAdding = ControlChars.Lf & "DS> Objects to Evaluate: "
            acSSPrompt = ActEdt.GetSelection(acPrSelOp)
            ' check to prompt status, if worked get the set
            ' acSSPrompt Status values can be:
            '    PromptStatus.OK    - All good to proceed
            '    PromptStatus.Error - Something bad happened
            '    PromptStatus.Cancel- The user has canceled the selection process
            '    PromptStatus.None  - Nothing was entered
            If acSSPrompt.Status = PromptStatus.OK Then
                ' find the minimum
                Dim mindGetMinValue As PromptDoubleOptions =
                    New PromptDoubleOptions(ControlChars.CrLf & "DS> Minimum Value:")
                ' Zero and negative values are both accepted as elevations. The default is the
                ' lowest double, but the filter below runs only when the prompt status is OK.
                mindGetMinValue.AllowZero = True
                mindGetMinValue.AllowNegative = True
                mindGetMinValue.AllowNone = True
                mindGetMinValue.DefaultValue = Double.MinValue
                ' minimum value prompt
                Dim mindMinValue As PromptDoubleResult =
                    ActEdt.GetDouble(mindGetMinValue)
                If mindMinValue.Status = PromptStatus.OK Then
                    '
                    Dim mindGetMaxValue As PromptDoubleOptions =
                        New PromptDoubleOptions(ControlChars.CrLf & "DS> Maximum Value:")
                    mindGetMaxValue.AllowZero = True
                    mindGetMaxValue.AllowNegative = True
                    mindGetMaxValue.AllowNone = True
                    ' The maximum defaults to the highest double, mirroring the minimum. Nothing
                    ' checks that the minimum is at most the maximum. If it is larger, no entity
                    ' can pass, because each entity's lowest Z is never above its highest Z.
                    mindGetMaxValue.DefaultValue = Double.MaxValue
                    ' maximum value prompt
                    Dim mindMaxValue As PromptDoubleResult =
                        ActEdt.GetDouble(mindGetMaxValue)
                    If mindMaxValue.Status = PromptStatus.OK Then
                        '
                        Dim mobjSelectedSet As New List(Of ObjectId)
                        For Each mobjId As ObjectId In acSSPrompt.Value.GetObjectIds()
                            ' Read-only access is enough because only the extents are inspected,
                            ' and the transaction is never used to change anything.
                            Dim acEnt As Entity = acTrans.GetObject(mobjId, OpenMode.ForRead, False)
                            ' determine elevation and compare
                            Try
                                ' Both Z bounds of the bounding box must fit the range. Example:
                                ' with minimum 0 and maximum 10, an entity spanning Z 2 to 8 is
                                ' kept, but one spanning 2 to 12 is not. An entity whose
                                ' GeometricExtents raises an AutoCAD runtime exception is skipped
                                ' silently and never selected.
                                Dim mdZmin As Double = acEnt.GeometricExtents.MinPoint.Z
                                Dim mdZmax As Double = acEnt.GeometricExtents.MaxPoint.Z
                                If mdZmin >= mindMinValue.Value AndAlso mdZmax <= mindMaxValue.Value Then
                                    mobjSelectedSet.Add(mobjId)
                                End If
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            End Try
                        Next mobjId
                        ' notify operator
                        If mobjSelectedSet.Count > 0 Then
                            ' make the selections
                            ActEdt.SetImpliedSelection(mobjSelectedSet.ToArray)
                            ' When no entity matches, no message is written and
                            ' SetImpliedSelection is not called.
                            ActEdt.WriteMessage(ControlChars.Cr & "DS> Total of (" & CStr(mobjSelectedSet.Count) & ") Objects Selected")
                        End If
                    End If
                End If
            End If
            '
        End Using
        '
    End Sub
    '
    Public Sub SelectNon()
        '
        SetCommandHelp(ActEdt, "")
        '
        ' build a target list
        Dim mSelectedSet As New List(Of ObjectId)
        ' Walks every ObjectId yielded by ActSpc and keeps each one whose Normal vector fails
        ' IsNormal. The resulting list becomes the implied selection after the transaction ends.
        Using mTr As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            For Each mId As ObjectId In ActSpc
                ' ActSpc must yield only entity ids, because DirectCast throws on any other object
                ' type. The object is opened read-only through the top transaction, mTr.
                Dim [mE] As Entity =
                    DirectCast(mId.GetObject(OpenMode.ForRead), Entity)
                '
                ' get the property set for the current entity
                Dim mProperties() As PropertyInfo = [mE].GetType().GetProperties()
                '
                ' iterate through the properties
                For Each mProperty As PropertyInfo In mProperties
                    '
                    ' see if this one is the normal property
                    If mProperty.Name = "Normal" Then
                        '
                        Dim mvNormal As Vector3d = CType(mProperty.GetValue([mE], Nothing), Vector3d)
                        '
                        ' collect the object if its normal is not the default
                        If Not IsNormal(mvNormal) Then
                            ' Reflection finds Normal on any entity class that exposes it as a
                            ' public property, so no type check is needed. Entities whose class
                            ' has no public Normal property are never collected.
                            mSelectedSet.Add(mId)
                        End If
                        ' Stops at the first property named Normal, so each entity is tested and
                        ' added at most once.
                        Exit For
                    End If
                    '
                Next mProperty
                '
            Next mId
            '
            mTr.Commit()
            '
        End Using
        ' notify operator
        If mSelectedSet.Count > 0 Then
            ' make the selections
            ActEdt.SetImpliedSelection(mSelectedSet.ToArray)
            ' The implied selection is replaced only when at least one id qualified. Otherwise
            ' only the not-found message is echoed.
            EchoString(ActEdt, "DS> Total of (" & CStr(mSelectedSet.Count) & ") Objects Selected", True)
            '
        Else
            EchoString(ActEdt, "DS> No Qualifying Objects Found !!!", True)
            '
        End If
        '
    End Sub
    '
    Public Sub SetCurrent()
        ' set command help
        SetCommandHelp(ActEdt, "")
        '  ask for selection set
        Dim acSSPrompt As PromptSelectionResult =
            ActEdt.GetSelection()
        '
        If acSSPrompt.Status = PromptStatus.OK Then
            ' Counts the entities skipped because their layer is locked. The count is reported
            ' only when it is non-zero.
            Dim miIgnored As Int32 = 0
            '
            Dim mlos As List(Of ObjectId) =
                New List(Of ObjectId)(acSSPrompt.Value.GetObjectIds())
            ' Each selected entity takes the drawing's current color, layer, linetype, linetype
            ' scale and lineweight, all read from ActDbs. Every change happens in one transaction,
            ' committed after the loop.
            Using mtrans As Transaction = ActDbs.TransactionManager.StartTransaction
                '
                For Each moid As ObjectId In mlos
                    '
                    Dim [me] As Entity =
                        DirectCast(moid.GetObject(OpenMode.ForWrite, False, True), Entity)
                    ' The third GetObject argument, True, forces the open on a locked layer, so
                    ' the ForWrite open above does not fail. The IsLocked test below is what keeps
                    ' those entities unchanged.
                    Dim mlt As LayerTableRecord =
                        DirectCast([me].LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
                    ' make sure we're not trying to change a locked layer
                    If Not mlt.IsLocked Then
                        [me].Color = ActDbs.Cecolor
                        ' The lock test runs before this assignment, so it checks the entity's old
                        ' layer, not the current layer it moves to.
                        [me].LayerId = ActDbs.Clayer
                        [me].LinetypeId = ActDbs.Celtype
                        [me].LinetypeScale = ActDbs.Celtscale
                        [me].LineWeight = ActDbs.Celweight
                    Else
                        miIgnored = miIgnored + 1
                    End If
                Next moid
                '
                mtrans.Commit()
            End Using
            '
            If miIgnored > 0 Then
                EchoString(ActEdt, "DS> Total of (" & CStr(miIgnored) & ") Locked Objects Ignored !!!", True)
            End If
            '
        End If
        '
    End Sub
    '
    Public Sub ShrinkWrap()
        '
        SetCommandHelp(ActEdt, "")
        '
        ActEdt.WriteMessage(ControlChars.Lf & "DS> Select Model Space Objects ...")
        ' Ask the user to select objects
        Dim acSSPrompt As PromptSelectionResult =
            ActEdt.GetSelection()
        ' Builds an outline around the selected model-space objects. A closed polyline is drawn
        ' around their enlarged extents, and BOUNDARY is run from a point inside it. That polyline
        ' and any new polyline of the same area are then erased, leaving the other new boundaries.
        If acSSPrompt.Status = PromptStatus.OK Then
            '
            Dim mExts As Extents3d = New Extents3d()
            ' mbFirst makes the first model-space entity's extents the starting box, so the
            ' default-constructed Extents3d never joins the union.
            Dim mbFirst As Boolean = True
            Dim objIdB As ObjectId = ObjectId.Null
            Using mTr As Transaction = ActDbs.TransactionManager.StartTransaction
                ' get the model space
                Dim mBTR As BlockTableRecord =
                    ModelSpace(ActDbs, OpenMode.ForWrite)
                ' sum the extents
                For Each moid As ObjectId In acSSPrompt.Value.GetObjectIds()
                    Dim [me] As Entity =
                        DirectCast(moid.GetObject(OpenMode.ForRead), Entity)
                    ' Selected entities owned by any other block table record, such as paper
                    ' space, add nothing to the extents.
                    If [me].OwnerId = mBTR.ObjectId Then
                        If mbFirst Then
                            mExts = [me].GeometricExtents
                            mbFirst = False
                        Else
                            mExts.AddExtents([me].GeometricExtents)
                        End If
                    End If
                Next moid
                ' Enlarge a extents by a specified factor
                mExts = ExpandBy(mExts, 1.1)
                ' create a closed polyline around the extents
                Dim mpPts As List(Of Point3d) =
                    Points2D(mExts)
                ' ExpandBy with factor 1.1 has already replaced mExts, so this polyline, the zoom
                ' window and the pick point all use the enlarged box. AddLwPolyline adds the
                ' polyline to model space through mBTR, and closing it gives BOUNDARY a full
                ' enclosure.
                Dim mPLine As Polyline =
                    AddLwPolyline(mBTR, mpPts, Nothing)
                ' The id is kept in objIdB and the transaction is committed. The polyline
                ' therefore exists in the database before the BOUNDARY command runs, and it can be
                ' reopened by id in the second transaction.
                mPLine.Closed = True
                ' update object id
                objIdB = mPLine.ObjectId
                ' make it so
                mTr.Commit()
            End Using
            ' drain output
            DoEvents()
            ' get the lower left corner
            Dim mptMin As Point3d = LowerLeft(mExts)
            ' offset to a point inside the polyline
            Dim mvOffSet As New Vector3d(1.0, 1.0, 0.0)
            ' The pick point is the point LowerLeft returns for the enlarged box, moved one
            ' drawing unit in both X and Y. Example: if LowerLeft gives (10,20,0), BOUNDARY is
            ' picked at (11,21,0).
            Dim mptInside As Point3d = mptMin.Add(mvOffSet)
            ' make it so
            Using mTr As Transaction = ActDbs.TransactionManager.StartTransaction
                ' zoom into the extents automatically if necessary
                If Not ActEdt.CurrExtents().Encloses(mExts, False) Then
                    ' The zoom runs only when CurrExtents does not already enclose the box, so the
                    ' view stays unchanged when the whole box is on screen.
                    ActEdt.ZoomWindow(mExts.MinPoint, mExts.MaxPoint, 0.05F)
                End If
                ' run the boundary command
                ' get the current last object Id
                Dim mLastObjId As ObjectId = LastObjectId(ActDbs)
                ' CMDECHO is put back to the user's value afterwards, even when the command fails.
                Dim mOldEcho As Object = Core.Application.GetSystemVariable("CMDECHO")
                Core.Application.SetSystemVariable("CMDECHO", 0)
                Try
                Using mresbuf As New ResultBuffer
                    ' Result type 5005 carries a string and 5009 a 3D point. The underscore and
                    ' hyphen call the command-line form of BOUNDARY, and the empty string sent
                    ' after the point ends its point prompt.
                    mresbuf.Add(New TypedValue(5005, "_-BOUNDARY"))
                    mresbuf.Add(New TypedValue(5009, mptInside))
                    mresbuf.Add(New TypedValue(5005, ""))
                    ' mLastObjId was read before this call, and NewObjectIds is given it after the
                    ' command to list what was added.
                    RunCommand(mresbuf)
                End Using
                Finally
                    Core.Application.SetSystemVariable("CMDECHO", mOldEcho)
                End Try
                ' get new object IDs
                Dim mlos As List(Of ObjectId) =
                    NewObjectIds(ActDbs, mLastObjId, Nothing)
                ' cycle the list, erase polylines of equal area to the original
                Dim mPLine2 As Polyline =
                    DirectCast(objIdB.GetObject(OpenMode.ForWrite), Polyline)
                ' Only Polyline results are tested, so new entities of other types stay. With a
                ' tolerance of 0.00000001 against the outline's area, a new polyline of area
                ' 5500.0 is erased when the outline also measures 5500.0, while one of 4800.0
                ' stays.
                For Each moid As ObjectId In mlos
                    Dim moEnt As Entity =
                        DirectCast(moid.GetObject(OpenMode.ForWrite), Entity)
                    If TypeOf moEnt Is Polyline Then
                        '
                        Dim mpl As Polyline =
                            DirectCast(moEnt, Polyline)
                        ' make sure they have equal area
                        If FuzzEqual(mpl.Area, mPLine2.Area, 0.00000001) Then
                            ' The original outline, opened as mPLine2, supplies the reference area
                            ' for every comparison and is erased on its own after the loop.
                            mpl.Erase()
                        End If
                        '
                    End If
                Next moid
                ' get rid of the original polyline
                mPLine2.Erase()
                ' make it so
                mTr.Commit()
            End Using
        End If
        '
    End Sub
    '
    Public Sub SnapEndsToPoint()
        '
        SetCommandHelp(ActEdt, "")
        '
        ' build the filter
        Dim msLineTypes As String =
            "LINE,LWPOLYLINE,MLINE,POLYLINE,SPLINE"
        ' A one-element filter on DXF group 0 restricts the selection to the listed entity type
        ' names. POLYLINE covers both the Polyline2d and the Polyline3d classes, which are handled
        ' by separate cases below.
        Dim mFilterList(0) As TypedValue
        mFilterList.SetValue(New TypedValue(0, msLineTypes), 0)
        Dim mFilter As New SelectionFilter(mFilterList)
        ' get selection set
        Dim acSSPrompt As PromptSelectionResult =
            ActEdt.GetSelection(mFilter)
        ' check to prompt status
        If acSSPrompt.Status = PromptStatus.OK Then
            ' get point
            Dim mOpt As PromptPointOptions =
                New PromptPointOptions(ControlChars.CrLf & "DS> Pick Point:")
            Dim mGp As PromptPointResult =
                ActEdt.GetPoint(mOpt)
            ' If the point prompt does not return OK, nothing is opened or changed.
            If mGp.Status = PromptStatus.OK Then
                ' collect in an object ID list
                Dim mObjIds As ObjectId() =
                    acSSPrompt.Value.GetObjectIds()
                ' process the list
                Dim mdb As Database =
                    Core.Application.DocumentManager.MdiActiveDocument.Database
                ' Every selected entity is opened for write and dispatched on its .NET class name.
                ' For each open shape, the endpoint nearer the picked point is moved onto that
                ' point, and closed shapes are left unchanged. Ties go to the end point: with the
                ' pick at (0,0) and ends at (3,0) and (-3,0), the strict comparison is false and
                ' the end moves.
                Using mTr As Transaction =
                    mdb.TransactionManager.StartTransaction
                    ProgressInit(ActEdt, "Evaluating: ", mObjIds.Length)
                    For Each mObjId As ObjectId In mObjIds
                        '
                        Dim mEnt As Entity =
                            DirectCast(mTr.GetObject(mObjId, OpenMode.ForWrite, False), Entity)
                        '
                        ' do it for lines
                        Select Case mEnt.GetType().Name
                            ' A Line has no closed state, so it is always edited.
                            Case "Line"
                                Dim mLin As Line = DirectCast(mEnt, Line)
                                ' evaluate
                                If DistanceTo(mGp.Value, mLin.StartPoint, False) <
                                DistanceTo(mGp.Value, mLin.EndPoint, False) Then
                                    mLin.StartPoint = mGp.Value
                                Else
                                    mLin.EndPoint = mGp.Value
                                End If
                            Case "Mline"
                                Dim mMl As Mline = DirectCast(mEnt, Mline)
                                ' evaluate
                                If Not mMl.IsClosed Then
                                    ' VertexAt(0) and VertexAt(NumberOfVertices - 1) are the two
                                    ' ends of an open Mline, and MoveVertexAt moves the chosen one
                                    ' to the picked point.
                                    If DistanceTo(mGp.Value, mMl.VertexAt(0), False) <
                                    DistanceTo(mGp.Value, mMl.VertexAt(mMl.NumberOfVertices - 1), False) Then
                                        mMl.MoveVertexAt(0, mGp.Value)
                                    Else
                                        mMl.MoveVertexAt(mMl.NumberOfVertices - 1, mGp.Value)
                                    End If
                                    ' The two Visible assignments always leave the Mline visible,
                                    ' whatever its earlier state.
                                    mMl.Visible = False
                                    mMl.Visible = True
                                End If
                            ' Polyline is the class behind LWPOLYLINE. SetPointAt takes a Point2d,
                            ' so the picked point's Z is dropped and the vertex keeps the
                            ' polyline's own elevation.
                            Case "Polyline"
                                Dim mP As Polyline = DirectCast(mEnt, Polyline)
                                ' evaluate
                                If Not mP.Closed Then
                                    ' check distance
                                    If DistanceTo(mGp.Value, mP.StartPoint, False) <
                                    DistanceTo(mGp.Value, mP.EndPoint, False) Then
                                        ' do first one
                                        mP.SetPointAt(0, New Point2d(mGp.Value.X, mGp.Value.Y))
                                    Else
                                        ' do last one
                                        mP.SetPointAt(mP.NumberOfVertices - 1, New Point2d(mGp.Value.X, mGp.Value.Y))
                                    End If
                                End If
                            ' Polyline2d vertices are separate Vertex2d objects, reached by
                            ' enumerating the polyline's ObjectIds. The vertex count and the
                            ' target index must therefore be found by walking them.
                            Case "Polyline2d"
                                Dim mP2d As Polyline2d = DirectCast(mEnt, Polyline2d)
                                Dim mbImHom As Boolean = False
                                If Not mP2d.Closed Then
                                    ' determine which end first
                                    If DistanceTo(mGp.Value, mP2d.StartPoint, False) <
                                    DistanceTo(mGp.Value, mP2d.EndPoint, False) Then
                                        mbImHom = True
                                    Else
                                        mbImHom = False
                                    End If
                                    ' get the first and last vertices
                                    Dim miNof As Integer = 0
                                    ' The first pass only counts vertices. Example: with 5
                                    ' vertices and the end nearer, miNof is 5 and the second pass
                                    ' moves the vertex at index 4. With the start nearer, it moves
                                    ' index 0.
                                    For Each mVOne As ObjectId In mP2d
                                        miNof = miNof + 1
                                    Next mVOne
                                    Dim miIter As Integer = 0
                                    ' Each vertex up to the target is opened for write through
                                    ' mTr. Exit For stops the walk as soon as one vertex has
                                    ' moved.
                                    For Each mVOne As ObjectId In mP2d
                                        Dim mVxOne As Vertex2d =
                                            DirectCast(mTr.GetObject(mVOne, OpenMode.ForWrite), Vertex2d)
                                        ' compare to the marker and move if necessary
                                        ' FIRST?
                                        If mbImHom And miIter = 0 Then
                                            mVxOne.Position = mGp.Value
                                            Exit For
                                        ElseIf Not mbImHom And miIter = miNof - 1 Then
                                            mVxOne.Position = mGp.Value
                                            Exit For
                                        End If
                                        miIter = miIter + 1
                                    Next mVOne
                                End If
                            ' Uses the same two-pass walk as the Polyline2d case, but with
                            ' PolylineVertex3d vertices whose Position takes the picked point
                            ' including Z.
                            Case "Polyline3d"
                                Dim mP3d As Polyline3d = DirectCast(mEnt, Polyline3d)
                                Dim mbImHom As Boolean = False
                                If Not mP3d.Closed Then
                                    ' determine which end first
                                    If DistanceTo(mGp.Value, mP3d.StartPoint, False) <
                                    DistanceTo(mGp.Value, mP3d.EndPoint, False) Then
                                        mbImHom = True
                                    Else
                                        mbImHom = False
                                    End If
                                    ' get the first and last vertices
                                    Dim miNof As Integer = 0
                                    For Each mVOne As ObjectId In mP3d
                                        miNof = miNof + 1
                                    Next mVOne
                                    Dim miIter As Integer = 0
                                    For Each mVOne As ObjectId In mP3d
                                        Dim mVxOne As PolylineVertex3d =
                                            DirectCast(mTr.GetObject(mVOne, OpenMode.ForWrite), PolylineVertex3d)
                                        ' compare to the marker and move if necessary
                                        ' FIRST?
                                        If mbImHom And miIter = 0 Then
                                            mVxOne.Position = mGp.Value
                                            Exit For
                                        ElseIf Not mbImHom And miIter = miNof - 1 Then
                                            mVxOne.Position = mGp.Value
                                            Exit For
                                        End If
                                        miIter = miIter + 1
                                    Next mVOne
                                End If
                            ' A spline defined by fit points has its first or last fit point
                            ' moved. Otherwise its first or last control point is moved instead.
                            Case "Spline"
                                Dim mSp As Spline = DirectCast(mEnt, Spline)
                                ' evaluate
                                If Not mSp.Closed Then
                                    ' check distance
                                    If DistanceTo(mGp.Value, mSp.StartPoint, False) <
                                    DistanceTo(mGp.Value, mSp.EndPoint, False) Then
                                        ' do first one
                                        If mSp.NumFitPoints > 0 Then
                                            mSp.SetFitPointAt(0, mGp.Value)
                                        Else
                                            mSp.SetControlPointAt(0, mGp.Value)
                                        End If
                                    Else
                                        ' do last one
                                        If mSp.NumFitPoints > 0 Then
                                            mSp.SetFitPointAt(mSp.NumFitPoints - 1, mGp.Value)
                                        Else
                                            mSp.SetControlPointAt(mSp.NumControlPoints - 1, mGp.Value)
                                        End If
                                    End If
                                End If
                        End Select
                        ' ProgressBump runs once for every selected id, including ids whose class
                        ' matches no Case, so it stays in step with the count given to
                        ' ProgressInit.
                        ProgressBump(ActEdt)
                    Next mObjId
                    ' ProgressStop runs before Commit, so the progress display ends before the
                    ' edits are committed.
                    ProgressStop(ActEdt)
                    ' make it so
                    mTr.Commit()
                End Using
            End If
        End If
        '
    End Sub
    '
    Public Sub XDataStrip()
        '
        SetCommandHelp(ActEdt, "")
        '
        EchoString(ActEdt, "DS Select Objects to Remove Xdata ...", True)
        ' collect the supplied list
        Dim acSSPrompt As PromptSelectionResult = ActEdt.GetSelection()
        ' Removes the extended data from each selected entity, one registered application at a
        ' time, in a single transaction committed after the loop.
        If acSSPrompt.Status = PromptStatus.OK Then
            ' make it so
            Using mTr As Transaction = ActDbs.TransactionManager.StartTransaction
                '
                For Each mObjId As ObjectId In acSSPrompt.Value.GetObjectIds()
                    ' bind entity
                    Dim mEnt As Entity =
                        DirectCast(mTr.GetObject(mObjId, OpenMode.ForWrite, False), Entity)
                    ' get X-data
                    If mEnt.XData IsNot Nothing Then
                        ' get application names
                        Dim mcAppIds As New List(Of String)
                        ' Group code 1001 starts each application's section of the XData buffer,
                        ' so collecting those values gives every application name on the entity.
                        ' The names are copied to a list before any assignment. Assigning a buffer
                        ' that holds only an application name then removes that application's
                        ' data, and an entity with no XData is skipped.
                        For Each mTyp As TypedValue In mEnt.XData
                            If mTyp.TypeCode = 1001 Then
                                mcAppIds.Add(mTyp.Value.ToString)
                            End If
                        Next mTyp
                        ' cycle them
                        For Each mcApp As String In mcAppIds
                            ' clear the data of this app name
                            mEnt.XData = New ResultBuffer(New TypedValue(1001, mcApp))
                        Next mcApp
                    End If
                Next mObjId
                ' make it so
                mTr.Commit()
            End Using
        End If
        '
    End Sub
    '
#End Region ' Global
    '
End Module
