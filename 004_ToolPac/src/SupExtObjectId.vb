Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
''' <summary>
''' Conversions between ObjectIds, handles, typed values and ObjectId containers. Handle lookups
''' read the active document's database, so a drawing must be open.
''' </summary>
Public Module SupExtObjectId
    ''' <summary>
    '''  ObjectId as string
    ''' </summary>
    ''' <param name="PrcOid">ObjectId to convert to sting</param>
    ''' <returns>The ObjectId as a string</returns>
    ''' <remarks>Use this to get the value fot a table dictionary search</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function AsString(ByVal PrcOid As ObjectId) As String
        ' Removes the parentheses from the ObjectId text so the bare value can serve as a
        ' dictionary key.
        Return PrcOid.ToString.Replace("(", "").Replace(")", "")
    End Function
    ''' <summary>
    ''' Recover the decimal value of a hexadecimal ObjectId handle
    ''' </summary>
    ''' <param name="HndStr">Handle hexadecimal string</param>
    ''' <returns>Handle decimal value</returns>
    ''' <remarks>Get decimal value of hexadecimal string</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ObjHnd2Dec(ByVal HndStr As String) As Long
        ' The hex string takes no prefix, and values above eight hex digits throw. Values from
        ' 80000000 up parse as negative Integers before widening, so "FFFFFFFF" gives -1. "1A"
        ' gives 26.
        Return Integer.Parse(HndStr, Globalization.NumberStyles.HexNumber)
    End Function
    ''' <summary>
    ''' Convert a decimal ObjectId handle to a hexadecimal handle string
    ''' </summary>
    ''' <param name="HndDec">Handle decimal value</param>
    ''' <returns>Handle as a hexadecimal value in a string</returns>
    ''' <remarks>Converting a Handle decimal value into a hexadecimal handle</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ObjHnd2Str(ByVal HndDec As Long) As String
        ' Uppercase hex without prefix or leading zeros, so 26 gives "1A". HandleString uses the
        ' same format.
        Return HndDec.ToString("X")
    End Function
    ''' <summary>
    ''' Recover Handle of an ObjectId as a String 
    ''' </summary>
    ''' <param name="PrcOid">ObjectId</param>
    ''' <returns>Handle string</returns>
    ''' <remarks>Use this to get the Handle of an ObjectId as a hexadecimal handle as a string</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function HandleString(ByVal PrcOid As ObjectId) As String
        Return PrcOid.Handle.Value.ToString("X")
    End Function
    ''' <summary>
    ''' ObjectId as an ObjectId array
    ''' </summary>
    ''' <param name="PrcOid">ObjectId to add to the array</param>
    ''' <returns>Array of ObjectIds containing the selected ObjectId</returns>
    ''' <remarks>Add an ObjectId to an ObjectId list</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToArray(ByVal PrcOid As ObjectId) As ObjectId()
        'Make the ObjectId into an array
        Return New ObjectId() {PrcOid}
    End Function
    ''' <summary>
    ''' ObjectId as an ObjectIdCollection
    ''' </summary>
    ''' <param name="PrcOid">ObjectId to add to the collection</param>
    ''' <returns>ObjectId Collection containing the selected ObjectId</returns>
    ''' <remarks>Add an ObjectId to an ObjectIdCollection</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToCollection(ByVal PrcOid As ObjectId) As ObjectIdCollection
        'Make the ObjectId into a collection
        Return New ObjectIdCollection(New ObjectId() {PrcOid})
    End Function
    ''' <summary>
    ''' ObjectId as an ObjectId List
    ''' </summary>
    ''' <param name="PrcOid">ObjectId to add to the list</param>
    ''' <returns>List of ObjectIds with the selected ObjectId</returns>
    ''' <remarks>Add one ObjectId to a new list of ObjectIds</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToList(ByVal PrcOid As ObjectId) As List(Of ObjectId)
        'Make the ObjectId into a list
        Return New List(Of ObjectId)(New ObjectId() {PrcOid})
    End Function
    ''' <summary>
    ''' ObjectId value as an integer
    ''' </summary>
    ''' <param name="PrcOid">ObjectId to convert</param>
    ''' <returns>Integer value of the ObjectId</returns>
    ''' <remarks>Get the integer value of an ObjectId</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToInteger(ByVal PrcOid As ObjectId) As Long
        'Convert the ObjectId to an integer
        Return PrcOid.OldIdPtr.ToInt64()
    End Function
    ''' <summary>
    ''' Convert a decimal Handle value to the ObjectId value as a long
    ''' </summary>
    ''' <param name="HndVal">Decimal Handle value</param>
    ''' <returns>ObjectId value as a long</returns>
    ''' <remarks>Get the ObjectId value from a decimal Handle value</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ObjHnd2ID(ByVal HndVal As Long) As Long
        ' Looks the handle up in the active document and strips the parentheses from the ObjectId
        ' text, as AsString does, before converting.
        Return CLng(DocumentManager.MdiActiveDocument.Database.GetObjectId(False, New Handle(HndVal), 0).ToString.Replace("(", "").Replace(")", ""))
    End Function
    ''' <summary>
    ''' Handle string to ObjectId
    ''' </summary>
    ''' <param name="HndStr">Handle string</param>
    ''' <returns>ObjectId of the Handle</returns>
    ''' <remarks>Get the ObjectId of the Handle</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ObjHnd2Oid(ByVal HndStr As String) As ObjectId
        ' Same 32-bit hex parse as ObjHnd2Dec, and the lookup runs only in the active document's
        ' database.
        Return DocumentManager.MdiActiveDocument.Database.GetObjectId(False, New Handle(Integer.Parse(HndStr, Globalization.NumberStyles.HexNumber)), 0)
    End Function
    ''' <summary>
    ''' ObjectId of a typevalue
    ''' </summary>
    ''' <param name="TypVal">Typevalue of the Object Id</param>
    ''' <returns>ObjectId of the type value</returns>
    ''' <remarks>Get the ObjectId from a typevalue</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function TypVal2Oid(ByVal TypVal As TypedValue) As ObjectId
        'Convert TypeValue value to ObjectId
        Return ObjHnd2Oid(TypVal.Value)
    End Function
    ''' <summary>
    ''' ObjectId value as an ObjectId
    ''' </summary>
    ''' <param name="OidInt">ObjectId stored as a Long</param>
    ''' <returns>ObjectId</returns>
    ''' <remarks>Get an ObjectId from a stored ObjectId that is a Long</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ObjVal2Oid(ByVal OidInt As Long) As ObjectId
        'Convert ObjectId Long value to ObjectId
        Return New ObjectId(New IntPtr(OidInt))
    End Function
    ''' <summary>
    ''' Check and Add ObjectId to List
    ''' </summary>
    ''' <param name="ChkLst">List to check and add to</param>
    ''' <param name="AddOid">ObjectId to ad</param>
    ''' <remarks>Check is an ObjectId is in a list and add it if it isn't</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Sub CheckAdd(ByVal ChkLst As List(Of ObjectId), ByVal AddOid As ObjectId)
        ' Contains is a linear scan. The list stays free of repeats only if every add goes through
        ' here.
        If ChkLst.Contains(AddOid) = False Then
            ChkLst.Add(AddOid)
        End If
    End Sub
    ''' <summary>
    ''' List of ObjectIds into a Polyline
    ''' </summary>
    ''' <param name="ChkLst">List of ObjectIds</param>
    ''' <returns>Polyline</returns>
    ''' <remarks>Convert an outline of entities to a boundary polyline</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToPolyline(ByVal ChkLst As List(Of ObjectId)) As Polyline
        ' Chains the Line and Arc entities of the list into one polyline; entities of any other
        ' type are skipped. Segments that share no end point with the growing chain are left out
        ' without notice.
        Dim SeglLst As New List(Of Segment)
        For Each Oid As ObjectId In ChkLst
            ' GetObject needs an open transaction on the entity's database, so callers must run
            ' this inside one.
            Dim LocEnt As Entity = Oid.GetObject(OpenMode.ForRead)
            If TypeOf LocEnt Is Arc Then
                Dim LocArc As Arc = LocEnt
                SeglLst.Add(New Segment(LocArc.StartPoint, LocArc.EndPoint, LocArc.Bulge))
            ElseIf TypeOf LocEnt Is Line Then
                Dim LocLin As Line = LocEnt
                SeglLst.Add(New Segment(LocLin.StartPoint, LocLin.EndPoint, 0.0))
            End If
        Next
        ' The chain starts from the first Line or Arc. If the list holds none, SeglLst(0) throws
        ' instead of returning Nothing.
        Dim AllSeg As New List(Of Segment)
        'Start the entity order list with the first segment
        AllSeg.Add(SeglLst(0))
        'and delete it from the other entityn list
        SeglLst.RemoveAt(0)
        'Start a loop to set the direction and order the entities
        Dim SortDon As Boolean = False
        ' Each pass attaches at most one segment, at the front or the back, and reverses it when
        ' its shared point sits on the wrong end. The loop stops when every segment is used or
        ' none touches either end.
        Do Until SortDon
            ' Stays -1 when no remaining segment touches either end of the chain.
            Dim Indx As Integer = -1
            'Set first entity of the ordered list
            Dim FrtSeg As Segment = AllSeg(0)
            'Set last entity of the ordered List
            Dim LstSeg As Segment = AllSeg(AllSeg.Count - 1)
            'Find neighbors
            For SegCnt As Integer = 0 To SeglLst.Count - 1
                'Set a testing segment
                Dim ChkSeg As Segment = SeglLst(SegCnt)
                'Check for next segment in the sequence
                If ChkSeg.EndPnt.Equals(FrtSeg.BegPnt) = True Then
                    'Next Segment start point in end of list match the first segment of the ordered list start point
                    'Append the segment to the begginning of the ordered list
                    AllSeg.Insert(0, ChkSeg)
                    'Set the next segment loop index
                    Indx = SegCnt
                    'End the for loop
                    Exit For
                ElseIf ChkSeg.BegPnt.Equals(LstSeg.EndPnt) = True Then
                    'Next Segment end point in start of list match the last segment of the ordered list end point
                    'Append the segment to the bottom of the ordered list
                    AllSeg.Add(ChkSeg)
                    'Set the next segment loop index
                    Indx = SegCnt
                    'End the for loop
                    Exit For
                ElseIf ChkSeg.BegPnt.Equals(FrtSeg.BegPnt) = True Then
                    'Next Segment start point matches the first segment of the ordered list start point
                    'Append the reversed segment to the begginning of the ordered list
                    AllSeg.Insert(0, ChkSeg.Reversed)
                    'Set the next segment loop index
                    Indx = SegCnt
                    'End the for loop
                    Exit For
                ElseIf ChkSeg.EndPnt.Equals(LstSeg.EndPnt) = True Then
                    'Next Segment end point matches the last segment of the ordered list end point
                    'Append the reversed segment to the bottom of the ordered list
                    AllSeg.Add(ChkSeg.Reversed)
                    'Set the next segment loop index
                    Indx = SegCnt
                    'End the for loop
                    Exit For
                End If
            Next
            'If the next segment loop was found
            If Indx > -1 Then
                'Remove it the duplicate entity order list
                SeglLst.RemoveAt(Indx)
                'Test if the work list is empty
                If SeglLst.Count = 0 Then
                    'Set the order work got
                    SortDon = True
                End If
            Else
                'Set the order work got
                SortDon = True
            End If
        Loop
        'Test if there is any entities ordered
        If AllSeg.Count > 1 Then
            'Create polyline
            Dim OldPly As New Polyline(AllSeg.Count)
            ' The polyline is not added to any database; the caller owns it.
            OldPly.SetDatabaseDefaults()
            ' Each segment adds its start vertex with its own bulge, and the last one also adds
            ' its end vertex with bulge 0. Three segments give four vertices.
            For Ind As Integer = 0 To AllSeg.Count - 1
                Dim LocAllSeg As Segment = AllSeg(Ind)
                ' To2D drops Z, so the source entities' elevation is lost.
                OldPly.AddVertexAt(Ind, LocAllSeg.BegPnt.To2D, LocAllSeg.BulFac, 0, 0)
                If Ind = AllSeg.Count - 1 Then
                    OldPly.AddVertexAt(Ind + 1, LocAllSeg.EndPnt.To2D, 0, 0, 0)
                End If
            Next
            'Behavior for a closed polyline
            If AllSeg(AllSeg.Count - 1).EndPnt.Equals(AllSeg(0).BegPnt) Then
                ' A chain that ends where it starts would repeat its first point. The last vertex
                ' is removed and Closed draws the final span instead, using the bulge of the last
                ' remaining vertex. A four-segment square drops from five vertices to four.
                OldPly.RemoveVertexAt(OldPly.NumberOfVertices - 1)
                OldPly.Closed = True
            End If
            'Return the polyline
            Return OldPly
        Else
            ' Only one chained segment gives Nothing, so callers must test the result.
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' List of ObjectIds as an ObjectIdCollection
    ''' </summary>
    ''' <param name="ChkLst">List of ObjectId to convert</param>
    ''' <returns>ObjectIdCollection</returns>
    ''' <remarks>Convert a list to a collection</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToCollection(ByVal ChkLst As List(Of ObjectId)) As ObjectIdCollection
        ' Both branches return a new collection and never Nothing.
        If ChkLst.Count > 0 Then
            Return New ObjectIdCollection(ChkLst.ToArray)
        Else
            Return New ObjectIdCollection
        End If
    End Function
    ''' <summary>
    ''' Convert ObjectIdCollection to an array of ObjectIds
    ''' </summary>
    ''' <param name="ChkCol">ObjectIdCollection to convert</param>
    ''' <returns>ObjectId array</returns>
    ''' <remarks>Make an array of ObjectIds from an ObjectIdCollection</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToArray(ByVal ChkCol As ObjectIdCollection) As ObjectId()
        Return ToList(ChkCol).ToArray
    End Function
    ''' <summary>
    ''' Convert ObjectIdCollection to a List of ObjectIds
    ''' </summary>
    ''' <param name="ChkCol">ObjectIdCollection to convert</param>
    ''' <returns>ObjectId List</returns>
    ''' <remarks>Make a list of ObjectIds from an ObjectIdCollection</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToList(ByVal ChkCol As ObjectIdCollection) As List(Of ObjectId)
        'Create new list
        Dim FabLst As New List(Of ObjectId)
        For Each FabObj As ObjectId In ChkCol
            'Add the ObjectId to the list
            FabLst.Add(FabObj)
        Next
        'Return the list
        Return FabLst
    End Function
End Module
