#Region "Imports"
Imports System.Runtime.CompilerServices
Imports Teigha.DatabaseServices
#End Region
''' <summary>
''' Converts between ObjectIds, handles, numbers and collections, and joins lines and arcs into a
''' polyline.
''' </summary>
Public Module SupExtObjectId

#Region "ObjectId Creation"
    ''' <summary>
    ''' Returns a String based on the Object's ObjectId Value
    ''' </summary>
    ''' <param name="PrcOid">The Object's ObjectId</param>
    ''' <returns>A String; the ObjectId without the surrounding parenthesis</returns>
    <Extension()> _
    Public Function AsString(ByVal PrcOid As ObjectId) As String
        ' ObjectId.ToString wraps the number in parentheses.
        AsString = PrcOid.ToString.Replace("(", "").Replace(")", "")
    End Function
#End Region

#Region "Data Conversion"
    ''' <summary>
    ''' Takes a possibly string rapresentantion of Hexadecimal values as an AutoCAD Handle and returns the numeric value
    ''' </summary>
    ''' <param name="HndStr">The String to be converted</param>
    ''' <returns>The converted number</returns>
    ''' <remarks>AutoCAD provides a Numeric Indicator string ('0x') that needs to be removed before use.</remarks>
    Public Function ObjHnd2Dec(ByVal HndStr As String) As Int64
        'Obtained Result is converted in HEX Number by using Int.Parse Sub.
        Return Int64.Parse(HndStr, Globalization.NumberStyles.HexNumber)
    End Function
    ''' <summary>
    ''' Takes a valid numeric value and converts it into the hexadecimal String of an AutoCAD Handle
    ''' </summary>
    ''' <param name="HndDec">The numeric value of the Handle</param>
    ''' <returns>The hexadecimal String of the Handle</returns>
    Public Function ObjHnd2Str(ByVal HndDec As Int64) As String
        'Returned Value comes from ToString function with "X" (apex Enclosed) as parameter.
        Return HndDec.ToString("X")
    End Function
    ''' <summary>
    ''' Returns AutoCAD Unique Handle based the given ObjectId
    ''' </summary>
    ''' <param name="PrcOid">The Object's ObjectId</param>
    ''' <returns>AutoCAD Unique Handle</returns>
    ''' <remarks>Unique handle is callable (Hexadecimal) from AutoCAD database. Use of unique handles guarantees 
    ''' Application safe based behavior.
    ''' </remarks>
    <Extension()> _
    Public Function HandleString(ByVal PrcOid As ObjectId) As String
        ' Same format as ObjHnd2Str, so the two strings can be compared.
        HandleString = PrcOid.Handle.Value.ToString("X")
    End Function
#End Region

#Region "Object Conversion"
    ''' <summary>
    ''' Returns Array of ObjectId Type which contains provided ObjectId.
    ''' </summary>
    ''' <param name="PrcOid">The Source Object ObjectId</param>
    ''' <returns>An Array with only one ObjectId (The one Provided)</returns>
    ''' <remarks>Useful when it's necessary to convert a given ObjectId into proper
    ''' ObjectId Array.</remarks>
    <Extension()> _
    Public Function ToArray(ByVal PrcOid As Teigha.DatabaseServices.ObjectId) As ObjectId()
        'ObjectId Array is created with One elemet. 
        Dim OidArr(0) As ObjectId
        ' Wraps a single id for APIs that expect an array.
        OidArr(0) = PrcOid
        Return OidArr
    End Function
    ''' <summary>
    ''' Returns an ObjectIdCollection contnining the Provided ObjectId
    ''' </summary>
    ''' <param name="PrcOid">The Source Object ObjectId</param>
    ''' <returns>An ObjectIdCollection Object</returns>
    <Extension()> _
    Public Function ToCollection(ByVal PrcOid As Teigha.DatabaseServices.ObjectId) As ObjectIdCollection
        Dim OidArr(0) As ObjectId
        'Collection based on New ObjectId array with proper ObjectId is created and returned as result. 
        OidArr(0) = PrcOid
        ' Wraps a single id for APIs that expect an ObjectIdCollection.
        ToCollection = New ObjectIdCollection(OidArr)
    End Function

    <Extension()> _
    Public Function ToList(ByVal PrcOid As Teigha.DatabaseServices.ObjectId) As List(Of ObjectId)
        'Create a Supporting Variable for the ObjectId Array
        Dim OidArr(0) As ObjectId
        OidArr(0) = PrcOid
        Return New List(Of ObjectId)(OidArr)
    End Function

    <Extension()> _
    Public Function ToInteger(ByVal PrcOid As Teigha.DatabaseServices.ObjectId) As Int64
        Return CLng(AsString(PrcOid))
    End Function

#End Region

#Region "Object Search"

    ''' <summary>
    ''' Returns the numeric value of the ObjectId found for the provided Handle value.
    ''' </summary>
    ''' <param name="HndVal">The value of the Handle</param>
    ''' <returns>The numeric value of the ObjectId</returns>
	Public Function ObjHnd2ID(ByVal HndVal As Int64) As Int64
		' Looks in the active document's database only, and does not create an id when the handle
		' is not found.
		ObjHnd2ID = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.GetObjectId(False, New Handle(HndVal), 0).ToString.Replace("(", "").Replace(")", "")
	End Function

	''' <summary>
	''' Returns an ObjectId based on HEX values.
	''' </summary>
	''' <param name="HndStr">The value of the hexadecimal Handle</param>
	''' <returns>An ObjectId if the value was found</returns>
	Public Function ObjHnd2Oid(ByVal HndStr As String) As Teigha.DatabaseServices.ObjectId
		' Same hex parsing rules as ObjHnd2Dec, in the active document's database.
		Return Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.GetObjectId(False, New Handle(Int64.Parse(HndStr, Globalization.NumberStyles.HexNumber)), 0)
	End Function

	''' <summary>
	''' Returns an ObjectId based on TypedValue values.
	''' </summary>
	''' <param name="TypVal">The TypedValue holding the Hexadecimal Handle String</param>
	''' <returns>An ObjectId if the value was found</returns>
    <Extension()> _
    Public Function TypVal2Oid(ByVal TypVal As TypedValue) As Teigha.DatabaseServices.ObjectId
		' The TypedValue must hold the handle as a hex string.
		Return ObjHnd2Oid(CType(TypVal.Value, String))
	End Function

	''' <summary>
	''' Returns an ObjectId based on its numeric value.
	''' </summary>
	''' <param name="OidInt">The numeric value of the ObjectId</param>
	''' <returns>The ObjectId</returns>
	Public Function ObjVal2Oid(ByVal OidInt As Int64) As Teigha.DatabaseServices.ObjectId
		' Builds the id straight from the number. Nothing here checks that it points to an object.
		Return New ObjectId(New IntPtr(OidInt))
	End Function

#End Region

#Region "Database Tools"

    ''' <summary>
    ''' Evaluates the source list for presence of the object Id.
    ''' </summary>
    ''' <param name="ChkLst">The source list</param>
    ''' <param name="AddOid">The object Id to verify</param>
    ''' <remarks>The object Id is added only if it is not found. This check avoids adding the same element twice.</remarks>
    <Extension()> _
    Public Sub CheckAdd(ByVal ChkLst As List(Of ObjectId), ByVal AddOid As ObjectId)
        'Key
        'AddOid (may or may not be part of the Entities/ObjectIds)
        'ChkLst (List which needs to be confirmed)
        If Not ChkLst.Contains(AddOid) Then ChkLst.Add(AddOid)
    End Sub


    ''' <summary>
    ''' Returns a Polyline based on the provided ObjectIds
    ''' </summary>
    ''' <param name="ChkLst">The ObjectIds</param>
    ''' <returns>A Polyline</returns>
    <Extension()> _
    Public Function ToPolyline(ByVal ChkLst As List(Of ObjectId)) As Polyline
        'Make sure each passage is only made once
        Dim PasLst As New List(Of Segment)
        Dim PrcEnt As Entity
        'Get Data 
        For Each PrcOid As ObjectId In ChkLst
            'Get the Object
            PrcEnt = CType(PrcOid.GetObject(OpenMode.ForRead), Entity)
            'Check the Type and Add the Data to the List of Passages
            If TypeOf PrcEnt Is Arc Then
                Dim PrcArc As Arc = CType(PrcEnt, Arc)
                PasLst.Add(New Segment(PrcArc.StartPoint, PrcArc.EndPoint, PrcArc.Bulge))
            ElseIf TypeOf PrcEnt Is Line Then
                Dim PrcLin As Line = CType(PrcEnt, Line)
                PasLst.Add(New Segment(PrcLin.StartPoint, PrcLin.EndPoint, 0))
            End If
        Next
        'Nothing to chain
        If PasLst.Count = 0 Then Return Nothing
        'Put passages in the Right Order
        Dim OrdPas As New List(Of Segment)
        'Add the starting passage
        OrdPas.Add(PasLst(0))
        PasLst.RemoveAt(0)
        'Proceed until all is back together
        Dim Complete As Boolean = False
        ' Each pass joins the first segment that touches either end of the chain, reversing it
        ' when needed. The loop stops once nothing more touches, and any segments left over are
        ' dropped.
        While Not Complete
            Dim CheckVal As Integer = -1
            Dim StaPas As Segment = OrdPas(0)
            Dim EndPas As Segment = OrdPas(OrdPas.Count - 1)
            For Idx = 0 To PasLst.Count - 1
                Dim PrcPas As Segment = PasLst(Idx)
                ' End points must be Equal to join, so small gaps keep segments apart.
                If PrcPas.EndPnt.Equals(StaPas.BegPnt) Then
                    'Insert in position 0, shift every other record
                    OrdPas.Insert(0, PrcPas)
                    CheckVal = Idx
                    Exit For
                ElseIf PrcPas.BegPnt.Equals(EndPas.EndPnt) Then
                    'Insert in last position after any other record
                    OrdPas.Add(PrcPas)
                    CheckVal = Idx
                    Exit For
                ElseIf PrcPas.BegPnt.Equals(StaPas.BegPnt) Then
                    'Reverse direction and insert in position 0
                    OrdPas.Insert(0, PrcPas.Reversed)
                    CheckVal = Idx
                    Exit For
                ElseIf PrcPas.EndPnt.Equals(EndPas.EndPnt) Then
                    'Reverse direction and insert in last position after any other record
                    OrdPas.Add(PrcPas.Reversed)
                    CheckVal = Idx
                    Exit For
                End If
            Next
            If CheckVal > -1 Then
                ' Removing the used segment makes sure every pass either shrinks PasLst or ends
                ' the loop.
                PasLst.RemoveAt(CheckVal)
                'if nothing left, make sure the loop terminates
                If PasLst.Count = 0 Then
                    Complete = True
                End If
            Else
                'Nothing significant is left in the list. exit the loop
                Complete = True
            End If
        End While
        'Create the Polyline on the basis of the List of Passages
        If OrdPas.Count > 1 Then
            ' One vertex per segment start, plus the end point of the last segment.
            ToPolyline = New Polyline(OrdPas.Count)
            ToPolyline.SetDatabaseDefaults()
            For Idx As Int32 = 0 To OrdPas.Count - 1
                Dim PrcPas As Segment = OrdPas(Idx)
                ' Each vertex carries the bulge of the segment that starts there. Z is dropped.
                ToPolyline.AddVertexAt(Idx, SupExtPoint3d.To2D(PrcPas.BegPnt), PrcPas.BulFac, 0, 0)
                If Idx = OrdPas.Count - 1 Then
                    ToPolyline.AddVertexAt(Idx + 1, SupExtPoint3d.To2D(PrcPas.EndPnt), 0, 0, 0)
                End If
            Next
            ' When the chain ends where it started, the last vertex repeats the first. It is
            ' removed and the polyline closed, so the closing segment takes the previous vertex's
            ' bulge.
            If OrdPas(OrdPas.Count - 1).EndPnt.Equals(OrdPas(0).BegPnt) Then
                'Remove last vertex
                ToPolyline.RemoveVertexAt(ToPolyline.NumberOfVertices - 1)
                'Make closed Polyline
                ToPolyline.Closed = True
            End If
            Return ToPolyline
        End If
        'Error Response
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an ObjectIdCollection based on the provided List
    ''' </summary>
    ''' <param name="ChkLst">The provided List (contains only objects of type ObjectId)</param>
    ''' <returns>A Valid ObjectIdCollection (or an empty one). It does not return Null.</returns>
    <Extension()> _
    Public Function ToCollection(ByVal ChkLst As List(Of ObjectId)) As ObjectIdCollection
        ' An empty list gives an empty collection, never Nothing.
        If ChkLst.Count > 0 Then
            Return New Teigha.DatabaseServices.ObjectIdCollection(ChkLst.ToArray)
        Else
            Return New Teigha.DatabaseServices.ObjectIdCollection
        End If
    End Function

    ''' <summary>
    ''' Returns an Array of ObjectIds from the provided ObjectIdCollection
    ''' </summary>
    ''' <param name="ChkCol">The Source Collection</param>
    ''' <returns>An Array of ObjectIds</returns>
    <Extension()> _
    Public Function ToArray(ByVal ChkCol As ObjectIdCollection) As ObjectId()
        Return ChkCol.ToList.ToArray
    End Function

    ''' <summary>
    ''' Returns a List of ObjectIds created from the provided ObjectIdCollection
    ''' </summary>
    ''' <param name="ChkCol">The source Collection</param>
    ''' <returns>A List of ObjectIds</returns>
    <Extension()> _
    Public Function ToList(ByVal ChkCol As ObjectIdCollection) As List(Of ObjectId)
        ToList = New List(Of ObjectId)
        For Each PrcOid As ObjectId In ChkCol
            ToList.Add(PrcOid)
        Next
    End Function

#End Region

End Module
