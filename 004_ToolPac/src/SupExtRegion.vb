' Turns an AutoCAD region into polylines by exploding it into curves and chaining open curves end
' to end. Closed curves are kept as they are, and each pass of the outer loop builds one polyline
' from the first open curve found, turning arcs into vertex bulges. Vertices are taken in a plane
' through the first curve with the region's normal, then moved back to world coordinates.
' Non-curve pieces left over are converted recursively when they are regions.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Module SupExtRegion

  Public Function ToPolylines(RegObj As Region) As DBObjectCollection

    Dim CrvSet2 As New DBObjectCollection
    Dim CrvSet1 As New DBObjectCollection
    RegObj.Explode(CrvSet1)
    Dim EndPt As Point3d
    Dim CrvObj As Curve
    Dim Pline As Polyline
    Dim Plane As Plane
    Dim Complete As Boolean
    Dim i, ArcCnt, j, PlnCnt As Integer

    For Each FirstObj As DBObject In CrvSet1
      CrvObj = TryCast(FirstObj, Curve)
      If CrvObj IsNot Nothing Then Exit For
    Next
    ' The plane starts at the first curve's start point, or at the world origin if the explode
    ' gave no curves.
    Plane = New Plane(If(CrvObj Is Nothing, Point3d.Origin, CrvObj.StartPoint), RegObj.Normal)
    Using Plane
      Complete = False

      Do Until Complete

        ArcCnt = 0
        PlnCnt = 0
        j = -1

        For i = 0 To CrvSet1.Count - 1
          ' The For bound is read once, but removing closed curves shrinks the collection, so this
          ' guard keeps the index in range.
          If i > CrvSet1.Count - 1 Then Exit For
          CrvObj = TryCast(CrvSet1(i), Curve)

          If CrvObj Is Nothing Then
            ' Entries that are not curves are counted, so the chaining below knows how many will
            ' never join a chain.
            ArcCnt += 1
          ElseIf CrvObj.Closed Then
            CrvSet2.Add(CrvObj)
            CrvSet1.Remove(CrvObj)
            i -= 1
            If CrvSet1.Count = 0 Then Exit For
          Else
            PlnCnt += 1
            ' Only the first open curve is kept as the seed of this pass's chain.
            If j = -1 Then j = i
          End If
        Next

        If j >= 0 Then
          CrvObj = CrvSet1(j)

          Pline = New Polyline
          Pline.SetPropertiesFrom(RegObj)
          Pline.AddVertexAt(Pline.NumberOfVertices,
                            CrvObj.StartPoint.Convert2d(Plane), RegionBulge(CrvObj, False), 0, 0)
          Pline.AddVertexAt(Pline.NumberOfVertices, CrvObj.EndPoint.Convert2d(Plane), 0, 0, 0)

          CrvSet1.Remove(CrvObj)
          EndPt = CrvObj.EndPoint
          CrvObj.Dispose()

          ' The count starts one above the real count so the loop runs at least once. It stops
          ' when a full scan adds no curve or only non-curves remain.
          Dim Pln1Cnt As Integer = CrvSet1.Count + 1

          Do While CrvSet1.Count > ArcCnt AndAlso CrvSet1.Count < Pln1Cnt
            Pln1Cnt = CrvSet1.Count

            For Each ObjOfSet1 As DBObject In CrvSet1
              CrvObj = TryCast(ObjOfSet1, Curve)
              If CrvObj IsNot Nothing Then
                If CrvObj.StartPoint = EndPt OrElse CrvObj.EndPoint = EndPt Then
                  ' A curve reached at its end point is walked backwards, so its bulge sign is
                  ' flipped. The bulge belongs to the last vertex, where this segment starts.
                  Dim BlgVal As Double = RegionBulge(CrvObj, CrvObj.EndPoint = EndPt)
                  If BlgVal <> 0 Then Pline.SetBulgeAt(Pline.NumberOfVertices - 1, BlgVal)
                  If CrvObj.StartPoint = EndPt Then
                    EndPt = CrvObj.EndPoint
                  Else
                    EndPt = CrvObj.StartPoint
                  End If
                  Pline.AddVertexAt(Pline.NumberOfVertices, EndPt.Convert2d(Plane), 0, 0, 0)
                  CrvSet1.Remove(CrvObj)
                  CrvObj.Dispose()
                  ' The scan restarts after each match because the collection was just changed.
                  Exit For
                End If
              End If
            Next

          Loop

          Pline.TransformBy(Matrix3d.PlaneToWorld(Plane))
          CrvSet2.Add(Pline)

          ' When only non-curve entries are left, no open chain remains to build.
          If CrvSet1.Count = ArcCnt Then Complete = True

        End If

        If ArcCnt > 0 AndAlso CrvSet1.Count > 0 Then

          For Each ObjOfSet2 As DBObject In CrvSet1
            Dim RegObj2 As Region = TryCast(ObjOfSet2, Region)
            If RegObj2 IsNot Nothing Then
              ' A nested region gives its own list of polylines, which is merged into this result.
              Dim CrvSet3 As DBObjectCollection = ToPolylines(RegObj2)

              For Each ObjOfSet As DBObject In CrvSet3
                CrvSet2.Add(ObjOfSet)
              Next

              CrvSet1.Remove(RegObj2)
              RegObj2.Dispose()
            End If
          Next

        End If

        If CrvSet1.Count = 0 Then Complete = True
      Loop
    End Using

    Return CrvSet2

  End Function

  ''' <summary>
  ''' Straight or other non-arc curves give a bulge of 0.
  ''' </summary>
  Private Function RegionBulge(CrvObj As Curve, ClkWis As Boolean) As Double
    Dim BlgVal As Double = 0
    Dim ArcObj As Arc = TryCast(CrvObj, Arc)

    If ArcObj IsNot Nothing Then
      Dim Srt As Double
      If ArcObj.StartAngle > ArcObj.EndAngle Then
        ' Atan(1)*8 is 2π, so the arc is unwrapped across zero. For a start of 3π/2 and an end of
        ' π/2, the start becomes -π/2 and the sweep is π.
        Srt = ArcObj.StartAngle - System.Math.Atan(1) * 8
      Else
        Srt = ArcObj.StartAngle
      End If

      ' Bulge is the tangent of a quarter of the sweep: a sweep of π gives tan(π/4) = 1, a
      ' semicircle.
      BlgVal = Math.Tan((ArcObj.EndAngle - Srt) / 4)
      If ClkWis Then BlgVal = -BlgVal
    End If
    Return BlgVal
  End Function
End Module
