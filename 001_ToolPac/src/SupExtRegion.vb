Imports Teigha.DatabaseServices
Imports Teigha.Geometry

''' <summary>
''' Decomposes Region objects into polylines
''' </summary>
Public Module SupExtRegion

  ''' <summary>
  ''' Converts a region object into a collection of polylines
  ''' </summary>
  ''' <returns>Collection of Polyline Objects</returns>
  Public Function ToPolylines(RegObj As Region) As DBObjectCollection
    Dim PlnObjCol As New DBObjectCollection         'List of polylines
    Dim NonPlnObjCol As New DBObjectCollection      'List of exploded region components
    ' Explode yields the boundary curves, plus Region objects for nested loops. The start point of
    ' the first curve anchors the plane; with no curve, no polyline here uses the plane.
    RegObj.Explode(NonPlnObjCol)                    'Extract constituent elements
    Dim CrvObj As Curve = Nothing
    For Each AnchObj As DBObject In NonPlnObjCol    'Find the first curve component
      CrvObj = TryCast(AnchObj, Curve)
      If CrvObj IsNot Nothing Then Exit For
    Next
    ' The plane passes through the region along its normal, so Convert2d gives in-plane
    ' coordinates. The finished polyline is mapped back with PlaneToWorld.
    Dim PlnObj As New Plane(If(CrvObj Is Nothing, Point3d.Origin, CrvObj.StartPoint), RegObj.Normal)  'Define plane coincident with region
    Using PlnObj                                    'Insure plane is disposed properly
      Dim IsClosed As Boolean = False               'Set when all components have been processed
      While Not IsClosed
        Dim NonClsCnt As Integer = 0                'Track open curves
        Dim OpnCnt As Integer = 0                   'Track non-curves
        Dim NonClsIdx As Integer = -1               'Track next open curve
        For CrvIdx As Integer = 0 To NonPlnObjCol.Count - 1 'Determine the geometric elements that haven't been processed
          ' The For bound is fixed on entry, so the removals below could otherwise run the index
          ' past the end.
          If CrvIdx >= NonPlnObjCol.Count Then Exit For      'Stop at the end of the shortened component list
          Dim CmpCrv As Curve = TryCast(NonPlnObjCol(CrvIdx), Curve)
          If CmpCrv Is Nothing Then
            OpnCnt += 1                                         'Track non-curves
          Else
            If CmpCrv.Closed Then                               'Closed curve detected
              PlnObjCol.Add(CmpCrv)                             'Add to the polyline list
              NonPlnObjCol.Remove(CmpCrv)                       'Remove from the component list
              ' Stepping back revisits the slot that the next element moved into after the
              ' removal.
              CrvIdx -= 1                                       'Adjust the component list count
              If NonPlnObjCol.Count = 0 Then Exit For           'Check if all edges have been processed
            Else
              NonClsCnt += 1                                    'Track open curves
              If NonClsIdx = -1 Then NonClsIdx = CrvIdx         'Find first open curve
            End If
          End If
        Next
        ' Only the first open curve seeds a polyline, and the other open curves are chained onto
        ' it by shared endpoints.
        If NonClsIdx >= 0 Then
          Dim OpnCrvObj As Curve = NonPlnObjCol(NonClsIdx)      'Track open curve
          Dim OpnPlnObj As New Polyline                         'Define polyline
          OpnPlnObj.SetPropertiesFrom(RegObj)                   'Assign properties
          ' The first vertex takes the seed curve's bulge in the curve's own direction. The second
          ' vertex gets its bulge once the next segment is found.
          OpnPlnObj.AddVertexAt(OpnPlnObj.NumberOfVertices,
               OpnCrvObj.StartPoint.Convert2d(PlnObj),
               RegionBulge(OpnCrvObj, False), 0, 0)
          OpnPlnObj.AddVertexAt(OpnPlnObj.NumberOfVertices,
               OpnCrvObj.EndPoint.Convert2d(PlnObj), 0, 0, 0)
          NonPlnObjCol.Remove(OpnCrvObj)                        'Remove from the component list
          Dim LstPnt As Point3d = OpnCrvObj.EndPoint            'Find polyline endpoint
          OpnCrvObj.Dispose()                                   'Removed from the region boundary
          ' Starting one above the count forces a first pass. The loop stops when only non-curves
          ' remain or a pass adds no segment, so an unconnected curve cannot stall it.
          Dim LstCnt As Integer = NonPlnObjCol.Count + 1        'Follow component list iteration
          Do While NonPlnObjCol.Count > OpnCnt AndAlso
                   NonPlnObjCol.Count < LstCnt                  'Find component curves
            LstCnt = NonPlnObjCol.Count
            For Each RemObj As DBObject In NonPlnObjCol         'Extract the vertices of polylines
              Dim RemCrv As Curve = TryCast(RemObj, Curve)      'Define next polyline segment
              If RemCrv IsNot Nothing Then                      'Curve segment located
                ' Point3d equality compares within the global tolerance, so endpoints only need to
                ' coincide within it.
                If RemCrv.StartPoint = LstPnt OrElse RemCrv.EndPoint = LstPnt Then  'Component curve located
                  Dim VtxBlg As Double = RegionBulge(RemCrv,
                               RemCrv.EndPoint = LstPnt)        'Convert segment to polyline vertice
                  ' A bulge belongs to the vertex that starts its segment, which is the current
                  ' last vertex.
                  If VtxBlg <> 0 Then OpnPlnObj.SetBulgeAt(OpnPlnObj.NumberOfVertices - 1, VtxBlg)
                  If RemCrv.StartPoint = LstPnt Then            'Establish vertice location
                    LstPnt = RemCrv.EndPoint
                  Else
                    LstPnt = RemCrv.StartPoint
                  End If
                  OpnPlnObj.AddVertexAt(OpnPlnObj.NumberOfVertices,
                        LstPnt.Convert2d(PlnObj), 0, 0, 0)
                  NonPlnObjCol.Remove(RemCrv)                   'Remove from the component list
                  RemCrv.Dispose()                              'and discard
                  ' Leaving the For Each after a removal avoids enumerating a changed collection,
                  ' and the outer loop rescans.
                  Exit For                                      'Begin next segment detection
                End If
              End If
            Next
          Loop
          OpnPlnObj.TransformBy(Matrix3d.PlaneToWorld(PlnObj))  'Convert ordinates to world coordinates
          PlnObjCol.Add(OpnPlnObj)                              'Add openform curve
          If NonPlnObjCol.Count = OpnCnt Then IsClosed = True
        End If
        ' Nested regions are flattened recursively, and their polylines are added to this result.
        If OpnCnt > 0 AndAlso NonPlnObjCol.Count > 0 Then
          For Each RemObj As DBObject In NonPlnObjCol        'Find nested regions
            Dim RemReg As Region = TryCast(RemObj, Region)   'Define region if nested
            If RemReg IsNot Nothing Then
              Dim RegionCol As DBObjectCollection = ToPolylines(RemReg)
              For Each RemObj2 As DBObject In RegionCol
                PlnObjCol.Add(RemObj2)
              Next 'Find nested polylines
              NonPlnObjCol.Remove(RemReg)                   'Remove from the component list
              RemReg.Dispose()                              'Discard the region under construction
            End If
          Next
        End If
        If NonPlnObjCol.Count = 0 Then IsClosed = True
      End While
    End Using
    Return PlnObjCol                                    'Return polyline collection
  End Function

  ''' <summary>
  ''' Calculates the bulge factor associated with the specified BREP region boundary
  ''' segment
  ''' </summary>
  ''' <returns>Bulge factor of the specified curve object as defined
  ''' in the polyline DXF format specification</returns>
  Private Function RegionBulge(CrvObj As Curve, ClkWis As Boolean) As Double
    Dim SgmBlg As Double = 0
    Dim ArcObj As Arc = TryCast(CrvObj, Arc)
    If ArcObj IsNot Nothing Then
      Dim StrAng As Double                              'Cumulative angle
      ' An arc that crosses angle zero has its start above its end. Shifting the start down by
      ' 2*pi (8*Atan(1)) gives a positive sweep: start 3*pi/2 and end pi/2 become -pi/2 to pi/2, a
      ' sweep of pi.
      If ArcObj.StartAngle > ArcObj.EndAngle Then
        StrAng = ArcObj.StartAngle - 8 * Math.Atan(1)   'Negative angle
      Else
        StrAng = ArcObj.StartAngle
      End If
      ' The bulge is the tangent of a quarter of the sweep, so a half circle gives tan(pi/4) = 1.
      SgmBlg = Math.Tan((ArcObj.EndAngle - StrAng) * 0.25) 'Calculate the bulge factor
      ' Walking the arc from end to start reverses the turning direction, so the sign flips.
      If ClkWis Then SgmBlg = -SgmBlg                   'Reverse direction
    End If
    Return SgmBlg
  End Function

End Module
