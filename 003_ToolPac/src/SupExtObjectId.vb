' Converts between ObjectIds, their hex handle text and numeric forms, and wraps ids in arrays,
' lists and collections. Handle lookups resolve against the database of the active drawing, and
' ToInteger and ObjHnd2ID read an id's number from its ToString text once the parentheses are
' removed. ToPolyline chains the Line and Arc entities behind a list of ids into one lightweight
' polyline, reading them through the top transaction.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports BlkRef = Autodesk.AutoCAD.DatabaseServices.BlockReference
Imports DBOpnMde = Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports ExtStr = System.String
Imports TSp = System.Windows.Forms.TabSizeMode

Public Module SupExtObjectId

    ''' <summary>
    ''' ObjectId.ToString wraps the id number in parentheses; removing them leaves the digits that
    ''' ToInteger parses.
    ''' </summary>
    Public Function AsString(PrcOid As ObjectId) As ExtStr
        '====================================================================================================

        Return PrcOid.ToString().Replace("(", "").Replace(")", "")

    End Function
    ''' <summary>
    ''' Parses hex handle text as a 32-bit Integer before widening, so "1A3" gives 419, and text
    ''' longer than eight hex digits overflows.
    ''' </summary>
    Public Function ObjHnd2Dec(HndStr As ExtStr) As Long '1.7.9
        '====================================================================================================

        Return Integer.Parse(HndStr, System.Globalization.NumberStyles.HexNumber)

    End Function
    ''' <summary>Convert Decimal ObjectId to ObjectId String</summary>
    ''' <param name="HndDec">Required ObjectId Handle Integer Value.</param>
    ''' <returns>Returns ObjectId Handle String</returns>
    ''' <remarks>Function added for returning the given ObjectId Decimal value into a String.</remarks>
    Public Function ObjHnd2Str(HndDec As Long) As ExtStr '1.7.9
        '====================================================================================================

        Return HndDec.ToString("X")

    End Function

    ''' <summary>
    ''' Formats the handle as upper-case hex without leading zeros, the same form ObjHnd2Str writes
    ''' and ObjHnd2Dec reads.
    ''' </summary>
    Public Function HandleString(PrcOid As ObjectId) As ExtStr '1.7.4
        '====================================================================================================

        Return PrcOid.Handle.Value.ToString("X")

    End Function
    Public Function ToArray(PrcOid As ObjectId) As ObjectId() '2.0.6
        Return {PrcOid}
    End Function
    Public Function ToCollection(PrcOid As ObjectId) As ObjectIdCollection
        '================================================================================

        Return New ObjectIdCollection({PrcOid})

    End Function
    Public Function ToList(PrcOid As ObjectId) As List(Of ObjectId)
        '================================================================================

        Return New List(Of ObjectId)({PrcOid})

    End Function
    Public Function ToInteger(PrcOid As ObjectId) As Long
        Return CLng(AsString(PrcOid))
    End Function
    Public Function ObjHnd2ID(HndVal As Long) As Long '1.7.9

        ' Looks up the id for the handle without creating one, then returns its number read from
        ' the ToString text as AsString does.
        Dim RtnObj As ObjectId = DocumentManager.MdiActiveDocument.Database.GetObjectId(False, New Handle(HndVal), 0)
        Dim RtnStr As String = RtnObj.ToString().Replace("(", "").Replace(")", "")

        Return CLng(RtnStr)
    End Function
    Public Function ObjHnd2Oid(HndStr As ExtStr) As ObjectId '1.7.9
        Dim TmpDec As Long
        Dim RtnObj As ObjectId
        '====================================================================================================

        TmpDec = Integer.Parse(HndStr, System.Globalization.NumberStyles.HexNumber)
        RtnObj = DocumentManager.MdiActiveDocument.Database.GetObjectId(False, New Handle(TmpDec), 0)

        Return RtnObj
    End Function
    Public Function TypVal2Oid(TypVal As TypedValue) As ObjectId '1.7.9

        ' Expects the TypedValue to hold hex handle text.
        Return ObjHnd2Oid(CStr(TypVal.Value))
    End Function
    ''' <summary>Convert Long value into Object ID</summary>
    ''' <param name="OidInt">Long value</param>
    ''' <returns>Returns Object ID Value</returns>
    ''' <remarks>Function added for returning the given long value to a ObjectID value.</remarks>
    Public Function ObjVal2Oid(OidInt As Long) As ObjectId '22-3-17
        ' Builds the id straight from a raw pointer value, with no database lookup.
        Return New ObjectId(New IntPtr(OidInt))
    End Function

    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Sub CheckAdd(ChkLst As List(Of ObjectId), AddOid As ObjectId)
        ' A linear search keeps the list free of duplicates in insertion order.
        If ChkLst.Contains(AddOid) = False Then
            ChkLst.Add(AddOid)
        End If
    End Sub

    <CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Public Function ToPolyline(ChkLst As List(Of ObjectId)) As Polyline '26.8.21
        ' Needs at least one Arc or Line; other entity types are ignored. The first segment seeds
        ' a chain, and each pass takes the first remaining segment that touches either chain end,
        ' reversed when it meets end to end or start to start. Chaining stops once nothing
        ' connects, so disconnected pieces are left out.
        Dim SegFnd As Boolean
        Dim RtnLst As List(Of Segment)
        Dim EntItm As Entity
        Dim SegLst As New List(Of Segment)
        Dim FndItm As Integer
        Dim BegSeg As Segment
        Dim EndSeg As Segment
        Dim NxtSeg As Segment
        Dim ItmCnt As Integer
        Dim RtnPlt As Polyline
        Dim PltSeg As Segment
        '====================================================================================================

        For Each AddOid As ObjectId In ChkLst
            EntItm = AddOid.GetObject(DBOpnMde.ForRead)
            If TypeOf (EntItm) Is Arc Then
                With CType(EntItm, Arc)
                    SegLst.Add(New Segment(.StartPoint, .EndPoint, SupExtArc.Bulge(CType(EntItm, Arc))))
                End With
            ElseIf TypeOf (EntItm) Is Line Then
                With CType(EntItm, Line)
                    SegLst.Add(New Segment(.StartPoint, .EndPoint, 0))
                End With
            End If
        Next

        RtnLst = New List(Of Segment)
        RtnLst.Add(SegLst(0))
        SegLst.RemoveAt(0)
        SegFnd = False
        While SegFnd = False
            FndItm = -1
            BegSeg = RtnLst(0)
            EndSeg = RtnLst(RtnLst.Count - 1)
            For ItmCnt = 0 To SegLst.Count - 1
                NxtSeg = SegLst(ItmCnt)
                If NxtSeg.EndPnt.Equals(BegSeg.BegPnt) Then
                    RtnLst.Insert(0, NxtSeg)
                    FndItm = ItmCnt
                    Exit For
                ElseIf NxtSeg.BegPnt.Equals(EndSeg.EndPnt) Then
                    RtnLst.Add(NxtSeg)
                    FndItm = ItmCnt
                    Exit For
                ElseIf NxtSeg.BegPnt.Equals(BegSeg.BegPnt) Then
                    RtnLst.Insert(0, NxtSeg.Reversed)
                    FndItm = ItmCnt
                    Exit For
                ElseIf NxtSeg.EndPnt.Equals(EndSeg.EndPnt) Then
                    RtnLst.Add(NxtSeg.Reversed)
                    FndItm = ItmCnt
                    Exit For
                End If
            Next
            If FndItm > -1 Then
                SegLst.RemoveAt(FndItm)
                If SegLst.Count = 0 Then
                    SegFnd = True
                End If
            Else
                SegFnd = True
            End If
        End While

        ' Each segment adds its start point and bulge, the last also its end point; a chain that
        ' returns to its start drops that end vertex and closes. For example A-B, C-A, B-C chain
        ' into B-C, C-A, A-B, giving a closed B, C, A triangle. A single segment gives Nothing.
        If RtnLst.Count > 1 Then
            RtnPlt = New Polyline(RtnLst.Count)
            RtnPlt.SetDatabaseDefaults()
            For ItmCnt = 0 To RtnLst.Count - 1
                PltSeg = RtnLst(ItmCnt)
                RtnPlt.AddVertexAt(ItmCnt, SupExtPoint3d.To2D(PltSeg.BegPnt), PltSeg.BulFac, 0, 0)
                If ItmCnt = RtnLst.Count - 1 Then '7.4.0
                    RtnPlt.AddVertexAt(ItmCnt + 1, SupExtPoint3d.To2D(PltSeg.EndPnt), 0, 0, 0)
                End If
            Next
            If RtnLst(RtnLst.Count - 1).EndPnt.Equals(RtnLst(0).BegPnt) Then '2.2.7
                RtnPlt.RemoveVertexAt(RtnPlt.NumberOfVertices - 1)
                RtnPlt.Closed = True
            End If
            Return RtnPlt
        End If

        Return Nothing
    End Function
    Public Function ToCollection(ChkLst As List(Of ObjectId)) As ObjectIdCollection
        If ChkLst.Count > 0 Then
            ' An empty list gives an empty collection.
            Return New ObjectIdCollection(ChkLst.ToArray)
        Else
            Return New ObjectIdCollection()
        End If
    End Function
    Public Function ToArray(ChkCol As ObjectIdCollection) As ObjectId() '2.0.6
        Return ToList(ChkCol).ToArray
    End Function

    Public Function ToList(ChkCol As ObjectIdCollection) As List(Of ObjectId)
        Dim RtnLst As New List(Of ObjectId)
        Dim AddOid As ObjectId
        '====================================================================================================

        For Each AddOid In ChkCol
            RtnLst.Add(AddOid)
        Next

        Return RtnLst
    End Function
End Module
