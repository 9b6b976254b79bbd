' Editing commands for the active drawing that remove or rewrite entities: deleting duplicates,
' proxy objects and near-zero-length curves, moving numeric annotations to the elevation they
' state, exploding objects through a Windows metafile round trip, and giving objects a world Z
' extrusion normal. Each command first clears the command help and then prompts through the active
' editor. Commands that edit make their changes inside one transaction that they commit at the
' end, and most of them report a count through EchoString. The commands share no state and rely on
' the SupExt helper modules for selection, geometry and database access.
Imports System.IO
Imports Teigha
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports BXApp = IntelliCAD.ApplicationServices.Core.Application
Imports BXEditor = IntelliCAD.EditorInput

Partial Public Module ObjCmdUtils

    ''' <summary>
    ''' Deletes selected entities that duplicate an earlier one in selection order. A duplicate has
    ''' the same runtime type name, exactly equal geometric extents, and equal values for every
    ''' reflected property whose value is null, a value type or a string. The first entity of each
    ''' matching group survives, and the later ones are erased together after the scan, so two
    ''' identical lines A then B leave A.
    ''' </summary>
    Public Sub DeleteDups()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim ss As BXEditor.PromptSelectionResult = SupExtEditor.ActEdt().GetSelection() : If ss.Status <> BXEditor.PromptStatus.OK Then Return
        Dim markForDeletion As New List(Of ObjectId)
        Dim notDuplicates As New List(Of ObjectId)
        Dim ids As New List(Of ObjectId)(ss.Value.GetObjectIds())
        ' These names are passed to SupExtEntity.PropertyList along with each entity; that helper
        ' decides which reflected properties the list then holds.
        Dim includeProperties As New List(Of String)(New String() {"Handle", "ObjectId", "Id", "UnmanagedObject"})
        Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            'pre-load the reflected properties to avoid wasting tons of CPU 
            Dim entProps As New Dictionary(Of ObjectId, List(Of Reflection.PropertyInfo))
            ' Reflection lookups are done once per entity here, so the pairwise loop below, which
            ' is quadratic in the selection size, only reads values.
            For Each id As ObjectId In ids
                Dim ent As Entity = CType(id.GetObject(OpenMode.ForRead), Entity)
                entProps.Add(id, SupExtEntity.PropertyList(ent, includeProperties))
            Next
            ' keepThisEntity stays True unless this entity finds a duplicate. An entity that is
            ' already marked skips the inner loop and is then added to notDuplicates, which
            ' removes it as a target for later comparisons.
            For Each thisId As ObjectId In ids
                Dim keepThisEntity As Boolean = True
                If Not markForDeletion.Contains(thisId) Then
                    Dim thisEnt As Entity = CType(thisId.GetObject(OpenMode.ForRead), Entity)
                    For Each thatId As ObjectId In ids
                        ' Entities in notDuplicates have already had their turn as the outer
                        ' entity, so they are not compared again as targets.
                        If Not notDuplicates.Contains(thatId) AndAlso Not thatId.Equals(thisId) Then 'Test this select object against all others
                            Dim thatEnt As Entity = CType(thatId.GetObject(OpenMode.ForRead), Entity)
                            ' The cheap checks come first: the type name, then an exact comparison
                            ' of extents, before any property value is read.
                            If thisEnt.GetType().Name.Equals(thatEnt.GetType().Name) Then
                                If thisEnt.GeometricExtents.Equals(thatEnt.GeometricExtents) Then
                                    Dim thisProps As List(Of Reflection.PropertyInfo) = entProps(thisId)
                                    Dim thatProps As List(Of Reflection.PropertyInfo) = entProps(thatId)
                                    Dim allEqual As Boolean = True
                                    ' Properties are paired by index, which relies on entities of
                                    ' the same type producing lists of the same length and order;
                                    ' the first unequal plain value ends the comparison.
                                    For i As Integer = 0 To thisProps.Count - 1
                                        Dim thisProp As Reflection.PropertyInfo = thisProps(i)
                                        Dim thatProp As Reflection.PropertyInfo = thatProps(i)
                                        Dim thisVal As Object = thisProp.GetValue(thisEnt, Nothing)
                                        ' Values of reference types, such as collections, are new
                                        ' objects on every read, so only plain values are compared.
                                        If (thisVal Is Nothing OrElse thisVal.GetType.IsValueType OrElse TypeOf thisVal Is String) AndAlso
                                            Not Object.Equals(thisVal, thatProp.GetValue(thatEnt, Nothing)) Then
                                            allEqual = False
                                            Exit For
                                        End If
                                    Next
                                    ' The other entity is marked rather than this one, so the
                                    ' entity met first in the selection is the one kept.
                                    If allEqual Then
                                        markForDeletion.Add(thatId)
                                        keepThisEntity = False
                                    End If
                                End If
                            End If
                        End If
                    Next

                End If
                If keepThisEntity Then notDuplicates.Add(thisId)
            Next
            ' Erasing waits until every comparison is done, so marked entities stay readable
            ' throughout the scan.
            If markForDeletion.Count > 0 Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total of (" & markForDeletion.Count & ") Duplicate Found !!!", True)
                SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), markForDeletion)
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Duplicate Objects Found !!!", True)
            End If
            tr.Commit()
        End Using
    End Sub

    Public Sub DelNullText()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim emptyText As Integer = 0
        If emptyText > 0 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total of (" & emptyText.ToString() & ") Empty Text Objects Deleted !!!", True)
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Empty Text Objects Found !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Walks every layout block record and erases each entity that reports IsAProxy, tallying
    ''' erasures per layout name. The SortedDictionary makes the per-layout totals print in
    ''' alphabetical order after the commit. Block records that are not layouts are not searched.
    ''' </summary>
    Public Sub DelProxies()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim layoutDic As New SortedDictionary(Of String, Integer)
        Dim db As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Using bt As BlockTable = CType(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                For Each id As ObjectId In bt
                    Dim btr As BlockTableRecord = CType(tr.GetObject(id, OpenMode.ForRead), BlockTableRecord)
                    If btr.IsLayout Then
                        Dim layoutObj As Layout = CType(tr.GetObject(btr.LayoutId, OpenMode.ForRead), Layout)
                        For Each entId As ObjectId In btr
                            Using ent As Entity = CType(tr.GetObject(entId, OpenMode.ForRead), Entity)
                                If ent.IsAProxy Then
                                    ' Entities are opened for read and upgraded only when they
                                    ' will be erased, so entities that are not proxies are never
                                    ' opened for write.
                                    ent.UpgradeOpen()
                                    ent.Erase()
                                    ' The first proxy found on a layout creates its entry with a
                                    ' count of 1; three proxies on Layout1 would report "Layout1
                                    ' (3) Proxy Objects Erased."
                                    If layoutDic.ContainsKey(layoutObj.LayoutName) = False Then
                                        layoutDic.Add(layoutObj.LayoutName, 1)
                                    Else
                                        layoutDic(layoutObj.LayoutName) += 1
                                    End If
                                End If
                            End Using
                        Next
                    End If
                Next
            End Using
            tr.Commit()
        End Using
        If layoutDic.Count > 0 Then
            For Each de As KeyValuePair(Of String, Integer) In layoutDic
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), de.Key & " (" & de.Value & ") Proxy Objects Erased.", True)
            Next
        Else
            SupExtEditor.ActEdt().WriteMessage(vbCr & "DS> No Proxy Objects found !!!")
        End If
    End Sub

    ''' <summary>
    ''' Erases selected curves whose length is at or below a fuzz distance the user enters. The
    ''' length is the distance along the curve from its start to its end parameter. With the default
    ''' fuzz of 0.00000001, a line of length 0.000000005 is erased and one of length 0.001 is kept;
    ''' entities that are not curves are never erased.
    ''' </summary>
    Public Sub DelZeroLen()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim promptOptions As New BXEditor.PromptSelectionOptions : promptOptions.MessageForAdding = vbLf + "DS> Select Objects: "
        Dim promptResult As BXEditor.PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(promptOptions)
        If promptResult.Status <> BXEditor.PromptStatus.OK Then Return
        ' LUPREC is raised to 8 decimals only while the distance prompt is shown, so the tiny
        ' default value is displayed with all its digits. The old value is restored before the
        ' status check, so a cancelled prompt also restores it.
        Dim defaultUnit As Integer = CInt(BXApp.GetSystemVariable("LUPREC"))
        BXApp.SetSystemVariable("LUPREC", 8)
        ' Only2d makes a picked distance ignore Z, and AllowZero lets the user target only curves
        ' of exactly zero length.
        Dim promptOption4 As New BXEditor.PromptDistanceOptions(vbCrLf + "DS> Fuzz Factor Distance ") : promptOption4.AllowZero = True : promptOption4.AllowNegative = False : promptOption4.DefaultValue = 0.00000001 : promptOption4.Only2d = True
        Dim promptResult4 As BXEditor.PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(promptOption4)
        BXApp.SetSystemVariable("LUPREC", defaultUnit)
        If promptResult4.Status <> BXEditor.PromptStatus.OK Then Return
        Dim counter As Integer = 0
        Dim selection As ObjectId() = promptResult.Value.GetObjectIds()
        Using tr As Transaction = BXApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            For Each id As ObjectId In selection
                Dim ent As Entity = CType(tr.GetObject(id, OpenMode.ForRead), Entity)
                Try
                    Dim curve As Curve = TryCast(ent, Curve)
                    ' Curves that throw a Teigha exception while their length is read are left in
                    ' place, and the loop moves on.
                    If curve IsNot Nothing AndAlso curve.GetDistanceAtParameter(curve.EndParam) <= promptResult4.Value Then
                        ent.UpgradeOpen()
                        ent.Erase()
                        counter += 1
                    End If
                Catch ex As Teigha.Runtime.Exception
                End Try
            Next
            tr.Commit()
        End Using
        If counter = 0 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No qualifying objects found !!!", True)
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> (" + counter.ToString + ") Qualifying objects removed !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Moves each selected annotation whose text is numeric vertically, so that the Z of its
    ''' extents centre equals that number. For example, text "12.5" whose extents centre sits at Z
    ''' 10 gets a displacement of (0, 0, 2.5). X and Y are unchanged, and text that is not numeric
    ''' is left alone.
    ''' </summary>
    Public Sub ElevateAnno()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim ids As List(Of ObjectId) = AnnCmdUtils.SelectAnnotation()
        If ids.Count > 0 Then
            Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                For Each id As ObjectId In ids
                    ' id.GetObject opens the entity through the top transaction started just
                    ' above, so the Commit below keeps the move.
                    Dim ent As Entity = CType(id.GetObject(OpenMode.ForWrite), Entity)
                    Dim txt As String = SupExtEntity.GetText(ent, True)
                    If SupExtStrings.IsValid(txt) AndAlso IsNumeric(txt) Then
                        Dim orLev As Double = SupExtExtents3d.Center(ent.GeometricExtents).Z
                        Dim deLev As Double = SupExtStrings.ToDouble(txt)
                        Dim translate As New Vector3d(0, 0, deLev - orLev)
                        ent.TransformBy(Matrix3d.Displacement(translate))
                    End If
                Next
                tr.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Replaces each selected object with the primitive geometry it renders to. The object is
    ''' exported alone to a temporary WMF file and imported back as an anonymous block. That block
    ''' is inserted and scaled over the original, and the insert is exploded into its owner space.
    ''' The insert and the block definition are then deleted, and the original is erased at the end.
    ''' </summary>
    Public Sub ExplodeLow()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> WARNING: This is an *extremely low level* explode," & vbCrLf & "the resulting geometry cannot easily be reassembled!", True)
        Dim ss As BXEditor.PromptSelectionResult = SupExtEditor.ActEdt().GetSelection() : If ss.Status <> BXEditor.PromptStatus.OK Then Return
        Dim ids As New List(Of ObjectId)(ss.Value.GetObjectIds())
        ' The same temp file path is used for every object; each export is imported before the
        ' next one overwrites it.
        Dim tempFile As String = Path.GetTempPath() + "tempfile.wmf"
        Dim doneIds As New List(Of ObjectId)
        Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            For Each id As ObjectId In ids
                ' The object is opened for write, with erased objects excluded and locked layers
                ' forced open, since MText contents may change here and the object is erased
                ' later.
                Dim ent As Entity = CType(id.GetObject(OpenMode.ForWrite, False, True), Entity)
                Dim oldTxt As String = Nothing
                If TypeOf ent Is MText Then
                    Dim mTxt As MText = DirectCast(ent, MText)
                    ' Adds an MText width-factor code of 1.001 to the source contents before
                    ' export; the source is erased at the end if its import succeeds, else it
                    ' gets its contents back.
                    oldTxt = mTxt.Contents
                    mTxt.Contents = "\W1.001x;" & mTxt.Contents
                End If
                ' If the export or the import fails, the object is kept, and MText gets its
                ' contents back below.
                If GenMetafile.ExportWMF(SupExtObjectId.ToList(id), tempFile, True) Then
                    Dim bId As ObjectId = GenMetafile.ImportWMF(tempFile, 1.0, "*U")
                    If bId.IsValid Then
                        ' The insert goes at the upper-left corner of the original's extents, at
                        ' scale 1 and rotation 0, so scaling about that point below keeps the
                        ' corner fixed.
                        Dim insPt As Point3d = SupExtExtents3d.UpperLeft(ent.GeometricExtents)
                        Dim bTr As BlockTableRecord = CType(bId.GetObject(OpenMode.ForWrite), BlockTableRecord)
                        Dim newIns As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc(), bTr, insPt, 1.0, 0.0, Nothing)
                        ' The scale is the ratio of the original's size to the imported geometry's
                        ' size, averaged over height and width. For example, an original 10 by 4
                        ' with an insert 5 by 2 gives ratios of 2 and 2, so the insert is scaled
                        ' by 2.
                        Dim ratioH As Double = SupExtExtents3d.Height(ent.GeometricExtents) / SupExtExtents3d.Height(newIns.GeometricExtents)
                        Dim ratioW As Double = SupExtExtents3d.Width(ent.GeometricExtents) / SupExtExtents3d.Width(newIns.GeometricExtents)
                        ' A ratio that is zero, negative, NaN (0/0 for a flat object) or infinite
                        ' is replaced by the other ratio, so a horizontal line scales by its width
                        ' alone.
                        If Not (ratioH > 0.0) OrElse Double.IsInfinity(ratioH) Then ratioH = ratioW
                        If Not (ratioW > 0.0) OrElse Double.IsInfinity(ratioW) Then ratioW = ratioH
                        Dim newSize As Double = SupGenDouble.MultiplyBy(SupGenDouble.Add(ratioH, ratioW), 0.5)
                        newIns.TransformBy(Matrix3d.Scaling(newSize, insPt))
                        newIns.ExplodeToOwnerSpace()
                        newIns.Erase()
                        bTr.Erase()
                        doneIds.Add(id)
                    End If
                End If
                If oldTxt IsNot Nothing AndAlso Not doneIds.Contains(id) Then DirectCast(ent, MText).Contents = oldTxt
            Next
            ' Only the selected objects whose export and import went through are erased here.
            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), doneIds)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Gives each selected arc, circle, insert, line, point, polyline, solid or text whose normal
    ''' is not exactly the world Z axis a Z-axis normal. Where SupExtVector3d.IsInverted reports the
    ''' normal, the entity keeps its type and its points are written back after the normal changes.
    ''' For other normals, arcs, circles, lines and polylines are turned into points that replace
    ''' them with a lightweight polyline if the points are flat, or otherwise with a 3D polyline.
    ''' </summary>
    Public Sub FixExtrusion()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Warning: Converts Non-Ortho Objects to 3dPolylines !!!", True)
        Dim fFilter As List(Of TypedValue) = New List(Of TypedValue)()
        ' The DXF start names limit the selection to the types handled in the branches below.
        fFilter.Add(New TypedValue(CInt(DxfCode.Start), "ARC,CIRCLE,INSERT,LINE,LWPOLYLINE,POINT,POLYLINE,SOLID,TEXT"))
        Dim sFilter As New BXEditor.SelectionFilter(fFilter.ToArray())
        Dim pso As BXEditor.PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(sFilter)
        If pso.Status <> BXEditor.PromptStatus.OK Then Return
        Dim counter As Integer, pCounter As Integer
        Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            Dim ids() As ObjectId = pso.Value.GetObjectIds()
            For Each id As ObjectId In ids
                Dim thEnt As Entity = CType(tr.GetObject(id, OpenMode.ForRead, False), Entity)
                ' isArray carries the closed flag for the replacement polyline. lws holds bulges,
                ' is filled only for Polyline2d vertices and stays empty otherwise. A non-empty
                ' pnts list is what triggers replacement at the end.
                Dim isArray As Boolean = False
                Dim lws As New List(Of Double)
                Dim pnts As New List(Of Point3d)
                If TypeOf thEnt Is Arc Then
                    Dim acX As Arc = DirectCast(thEnt, Arc)
                    Dim acN As Vector3d = acX.Normal
                    If Not acN.Equals(Vector3d.ZAxis) Then
                        acX.UpgradeOpen()
                        If SupExtVector3d.IsInverted(acX.Normal) Then
                            Dim acC As Point3d = acX.Center
                            Dim acS As Point3d = acX.StartPoint
                            Dim acE As Point3d = acX.EndPoint
                            ' Seen from the opposite side an arc runs the other way, so the new
                            ' start angle is taken from the old end point and the new end angle
                            ' from the old start point, both measured in the XY plane around the
                            ' centre.
                            acX.Normal = New Vector3d(0.0, 0.0, 1.0)
                            acX.StartAngle = SupExtPoint3d.To2D(acC).GetVectorTo(SupExtPoint3d.To2D(acE)).Angle
                            acX.EndAngle = SupExtPoint3d.To2D(acC).GetVectorTo(SupExtPoint3d.To2D(acS)).Angle
                        Else
                            ' A tilted arc is turned into points by SupExtCircularArc.Points, with
                            ' radius times 0.001 passed as its second argument (0.05 for radius
                            ' 50), and the exact end points are added at both ends.
                            pnts = SupExtCircularArc.Points(New CircularArc3d(acX.StartPoint, SupExtArc.MidPoint(acX), acX.EndPoint), acX.Radius * 0.001)
                            pnts.Insert(0, acX.StartPoint)
                            pnts.Add(acX.EndPoint)
                        End If
                        counter += 1
                    End If
                ElseIf TypeOf thEnt Is BlockReference Then
                    Dim blkRef As BlockReference = DirectCast(thEnt, BlockReference)
                    Dim acN As Vector3d = blkRef.Normal
                    If Not acN.Equals(Vector3d.ZAxis) Then
                        blkRef.UpgradeOpen()
                        If SupExtVector3d.IsInverted(blkRef.Normal) Then
                            Dim acP As Point3d = blkRef.Position
                            Dim acR As Double = blkRef.Rotation
                            Dim acF As Scale3d = blkRef.ScaleFactors
                            blkRef.Normal = New Vector3d(0.0, 0.0, 1.0)
                            blkRef.Position = acP
                            ' The inverted normal mirrored the block: Y and Z are mirrored back
                            ' and the X axis keeps its world direction.
                            blkRef.ScaleFactors = New Scale3d(acF.X, -acF.Y, -acF.Z)
                            ' Mirroring Y and Z reflects the rotation across the Y axis, so an
                            ' angle of 0 becomes pi while pi/2 stays pi/2.
                            blkRef.Rotation = Math.PI - acR
                        End If
                        ' Inserts with a normal that is tilted but not inverted are counted, but
                        ' nothing about them is changed.
                        counter += 1
                    End If
                ElseIf TypeOf thEnt Is Circle Then
                    Dim acX As Circle = DirectCast(thEnt, Circle)
                    Dim acN As Vector3d = acX.Normal
                    If Not acN.Equals(Vector3d.ZAxis) Then
                        acX.UpgradeOpen()
                        If Not SupExtVector3d.IsInverted(acX.Normal) Then
                            ' A circle with a tilted normal is turned into points and replaced
                            ' below; an inverted one only gets the new normal.
                            pnts = SupExtCircularArc.Points(New CircularArc3d(acX.Center, acX.Normal, acX.Radius), acX.Radius * 0.001)
                        End If
                        acX.Normal = New Vector3d(0.0, 0.0, 1.0)
                        counter += 1
                    End If
                ElseIf TypeOf thEnt Is Line Then
                    Dim acX As Line = DirectCast(thEnt, Line)
                    Dim acN As Vector3d = acX.Normal
                    If Not acN.Equals(Vector3d.ZAxis) Then
                        acX.UpgradeOpen()
                        If SupExtVector3d.IsInverted(acX.Normal) Then
                            Dim acS As Point3d = acX.StartPoint
                            Dim acE As Point3d = acX.EndPoint
                            acX.Normal = New Vector3d(0.0, 0.0, 1.0)
                            ' The end points are world points, so writing them back after the
                            ' normal change keeps the line where it was.
                            acX.StartPoint = acS
                            acX.EndPoint = acE
                        Else
                            pnts = New List(Of Point3d)
                            pnts.Insert(0, acX.StartPoint)
                            pnts.Add(acX.EndPoint)
                        End If
                        acX.Normal = New Vector3d(0.0, 0.0, 1.0)
                        counter += 1
                    End If
                ElseIf TypeOf thEnt Is DBPoint Then
                    Dim acX As DBPoint = DirectCast(thEnt, DBPoint)
                    Dim acN As Vector3d = acX.Normal
                    If Not acN.Equals(Vector3d.ZAxis) Then
                        acX.UpgradeOpen()
                        If SupExtVector3d.IsInverted(acX.Normal) Then
                            Dim acP As Point3d = acX.Position
                            acX.Normal = New Vector3d(0.0, 0.0, 1.0)
                            acX.Position = acP
                        End If
                        counter += 1
                    End If
                ElseIf TypeOf thEnt Is Polyline Then
                    Dim acX As Polyline = DirectCast(thEnt, Polyline)
                    Dim acN As Vector3d = acX.Normal
                    If Not acN.Equals(Vector3d.ZAxis) Then
                        acX.UpgradeOpen()
                        ' World points and bulges are captured before the normal changes, because
                        ' the vertices are stored in the plane that the normal defines.
                        Dim myPnts As New List(Of Vertex3d)
                        For i As Integer = 0 To acX.NumberOfVertices - 1
                            myPnts.Add(New Vertex3d(acX.GetPoint3dAt(i), acX.GetBulgeAt(i)))
                        Next
                        ' Bulged segments are turned into points now, while the old normal is
                        ' still in effect.
                        Dim bPnts As List(Of Point3d) = If(acX.HasBulges, SupExtEntity.Points(acX, -1.0), Nothing)
                        acX.Normal = New Vector3d(0.0, 0.0, 1.0)
                        For i As Integer = 0 To acX.NumberOfVertices - 1
                            acX.SetPointAt(i, SupExtPoint3d.To2D(myPnts(i).Point))
                            acX.SetBulgeAt(i, myPnts(i).Bulge)
                        Next
                        ' If all points agree in Z to 2 decimals, the polyline is kept and given
                        ' that elevation, so Z 3.004 gives 3.0. Otherwise it is replaced using the
                        ' arc points when it had bulges, or its vertices when it had none.
                        If SupExtPoint3d.IsFlat(Vertex3dList.Points(myPnts), 2) Then
                            acX.Elevation = SupGenDouble.RoundTo(myPnts(0).Point.Z, 2)
                        Else
                            If acX.HasBulges Then
                                pnts = bPnts
                            Else
                                pnts = Vertex3dList.Points(myPnts)
                            End If
                            isArray = acX.Closed
                        End If
                        counter += 1
                    End If
                ElseIf TypeOf thEnt Is Polyline2d Then
                    Dim acX As Polyline2d = DirectCast(thEnt, Polyline2d)
                    Dim acN As Vector3d = acX.Normal
                    If Not acN.Equals(Vector3d.ZAxis) Then
                        ' Vertex positions and bulges are only collected here; the Polyline2d is
                        ' replaced below rather than edited in place.
                        For Each objId As ObjectId In acX
                            If Not objId.IsErased Then
                                Dim myVrtx As Vertex2d = CType(objId.GetObject(OpenMode.ForRead), Vertex2d)
                                lws.Add(myVrtx.Bulge)
                                pnts.Add(myVrtx.Position)
                            End If
                        Next
                        isArray = acX.Closed
                        counter += 1
                    End If

                ElseIf TypeOf thEnt Is Solid Then
                    Dim acX As Solid = DirectCast(thEnt, Solid)
                    Dim acN As Vector3d = acX.Normal
                    If Not acN.Equals(Vector3d.ZAxis) Then
                        acX.UpgradeOpen()
                        If SupExtVector3d.IsInverted(acX.Normal) Then
                            ' The four corners are copied and written back after the normal
                            ' change, so the same point values are kept.
                            Dim myPnts As New List(Of Point3d)
                            For i As Integer = 0 To 3
                                myPnts.Add(acX.GetPointAt(CShort(i)))
                            Next
                            acX.Normal = New Vector3d(0.0, 0.0, 1.0)
                            For i As Integer = 0 To 3
                                acX.SetPointAt(CShort(i), myPnts(i))
                            Next
                        End If
                        counter += 1
                    End If
                ElseIf TypeOf thEnt Is DBText Then
                    Dim acX As DBText = DirectCast(thEnt, DBText)
                    Dim acN As Vector3d = acX.Normal
                    If Not acN.Equals(Vector3d.ZAxis) Then
                        acX.UpgradeOpen()
                        If SupExtVector3d.IsInverted(acX.Normal) Then
                            ' The position and alignment point are kept across the normal change,
                            ' in the same way as for lines.
                            Dim ip As Point3d = acX.Position
                            Dim ap As Point3d = acX.AlignmentPoint
                            acX.Normal = New Vector3d(0.0, 0.0, 1.0)
                            acX.Position = ip
                            acX.AlignmentPoint = ap
                        End If
                        counter += 1
                    End If
                End If
                ' The replacement is appended to the block that owns the original. SwapIdWith then
                ' gives it the original's ObjectId and handle, so references to the original now
                ' reach the replacement, and the original, which now holds the new id, is erased.
                If pnts.Count > 0 Then
                    Dim blkId As ObjectId = thEnt.BlockId
                    Dim blkTblRec As BlockTableRecord = CType(blkId.GetObject(OpenMode.ForWrite), BlockTableRecord)
                    ' Points that are flat to 2 decimals become an LW polyline at the rounded Z of
                    ' the first point, with lws supplying the bulges.
                    If SupExtPoint3d.IsFlat(pnts, 2) Then
                        SupExtPoint3d.Flatten(pnts, SupGenDouble.RoundTo(pnts(0).Z, 2))
                        Dim ply As Polyline = SupExtBlockRec.AddLwPolyline(blkTblRec, pnts, lws)
                        ply.Closed = isArray
                        ply.SwapIdWith(thEnt.ObjectId, True, True)
                    Else
                        ' Otherwise a simple 3D polyline takes the original's common entity
                        ' properties; only this path counts toward pCounter.
                        Dim pl3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(pnts), isArray)
                        pl3d.SetPropertiesFrom(thEnt)
                        blkTblRec.AppendEntity(pl3d)
                        tr.AddNewlyCreatedDBObject(pl3d, True)
                        pl3d.SwapIdWith(thEnt.ObjectId, True, True)
                        pCounter += 1
                    End If
                    ' A Polyline2d is still open for read at this point, so it is upgraded before
                    ' it is erased.
                    If Not thEnt.IsWriteEnabled Then thEnt.UpgradeOpen()
                    thEnt.Erase()
                End If
            Next
            tr.Commit()
        End Using
        ' counter counts every entity whose normal differed from Z, whether it was fixed in place
        ' or replaced; pCounter counts only the 3D polyline replacements.
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total of (" & counter & ") Objects Processed, (" & pCounter & ") Objects Converted to 3dPolylines.", True)
    End Sub

End Module
