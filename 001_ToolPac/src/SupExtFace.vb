Option Strict Off
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.GraphicsInterface
#If ZcadAps = False Then
Imports Bricscad.ApplicationServices
Imports Multicad.Runtime
Imports Multicad.DatabaseServices
Imports Multicad.Geometry
#ElseIf GstarCad = False Then
Imports Application = Gcad.ApplicationServices.Core.Application
Imports Gstarsoft
Imports Microsoft.VisualBasic.Compatibility
Imports Teigha.EditorInput
Imports Teigha.Colors
#Else
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
#End If
Public Module SupExtFace
	<System.Runtime.CompilerServices.Extension()>
	Public Function Area2D(ByVal FacObj As Face) As Double
		' Splitting along diagonal 0-2 covers a quad. For a triangle stored with vertex 3 equal to
		' vertex 2, Tri1 is degenerate and adds nothing.
		Dim Tri0 As New Triangle(
			FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), 0)
		Dim Tri1 As New Triangle(
			FacObj.GetVertexAt(0), FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), 0)
		Return Tri0.Area2D + Tri1.Area2D
	End Function

	'''<summary>Subdivide the face into smaller triangles because face is planar not necessarily 3 point
	'''When subdividing, always divide the sides relative to the length of the side</summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function Area3D(ByVal FacObj As Face) As Double
		Dim Area As Double = 0.0
		Dim PP As List(Of Point3d) = UniquePoints(FacObj)
		' With fewer than three distinct corners the area stays 0.
		If PP.Count = 3 Then
			Dim Tri0 As New Triangle(PP(0), PP(1), PP(2), 0)
			Area = Tri0.Area3D
		ElseIf PP.Count = 4 Then
			' A non-planar quad is approximated by 100 x 100 cells, each split into two triangles
			' along diagonal 0-2.
			Dim Fac As List(Of Face) = SubDivide(FacObj, 100)
			For Each Fa As Face In Fac
				Dim Tri0 As New Triangle(
					Fa.GetVertexAt(0), Fa.GetVertexAt(1), Fa.GetVertexAt(2), 0)
				Dim Tri1 As New Triangle(
					Fa.GetVertexAt(0), Fa.GetVertexAt(2), Fa.GetVertexAt(3), 0)
				Area += Tri0.Area3D + Tri1.Area3D
			Next
			' These faces are built in memory only, so they are disposed here once measured.
			For Each Fa As Face In Fac
				Fa.Dispose()
			Next
		End If
		Return Area
	End Function

	'''<summary>average elevation of the three corners of a triangle
	'''The average of all the elevations divided by number of elevations</summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function Average(ByVal FacObj As Face) As Double
		If IsTriangle(FacObj) Then
			' The three distinct corners are averaged, whichever slot holds the repeated one.
			Dim U0 As List(Of Point3d) = UniquePoints(FacObj)
			Return (U0(0).Z + U0(1).Z + U0(2).Z) / 3.0
		Else
			Return (FacObj.GetVertexAt(0).Z +
					FacObj.GetVertexAt(1).Z +
					FacObj.GetVertexAt(2).Z +
					FacObj.GetVertexAt(3).Z) / 4.0
		End If
	End Function

	'''<summary>Center Point in a triangle is the intersection of the two medians of the triangle</summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function Centroid(ByVal FacObj As Face) As Point3d
		' A four-corner face skips this block and returns the default Point3d, which is the
		' origin.
		If IsTriangle(FacObj) Then
			Dim U0 As List(Of Point3d) = UniquePoints(FacObj)
			Dim V0 As Double = (U0(0).X + U0(1).X + U0(2).X) / 3.0
			Dim V1 As Double = (U0(0).Y + U0(1).Y + U0(2).Y) / 3.0
			Dim V2 As Double = (U0(0).Z + U0(1).Z + U0(2).Z) / 3.0
			Dim Cnt As New Point3d(V0, V1, V2)
			Return Cnt
		End If
	End Function

	'''<summary>Perpendicular to the slope of a rectangle in plane view adjusted for clockwise rotation.</summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function Direction(ByVal FacObj As Face) As Double
		Dim Pnt1 As Point3d = Centroid(FacObj)
		Dim Nrm As Vector3d = Normal(FacObj)
		If Not IsTriangle(FacObj) Then
			Pnt1 = FacObj.GetVertexAt(0)
			Nrm = (FacObj.GetVertexAt(2) - FacObj.GetVertexAt(0)).CrossProduct(FacObj.GetVertexAt(3) - FacObj.GetVertexAt(1))
		End If
		' This point lies along the normal, so its azimuth from Pnt1 is the plan
		' direction the face tilts toward.
		Dim Pnt2 As Point3d = Pnt1.Add(Nrm)
		Return SupGenMath.Azimuth(Pnt1, Pnt2)
	End Function

	'''<summary>Repairs the face so that all the corners are at the same elevation</summary>
	'''<param name="SetElv">Elevation of all the corners of the face</param>
	<System.Runtime.CompilerServices.Extension()>
	Public Sub Flatten(ByRef FacObj As Face, ByVal SetElv As Double)
		Dim PP As Point3d
		Dim NewPP As Point3d
		' All four slots are set, including a repeated triangle corner.
		For n0 As Integer = 0 To 3
			PP = FacObj.GetVertexAt(n0)
			NewPP = New Point3d(PP.X, PP.Y, SetElv)
			FacObj.SetVertexAt(n0, NewPP)
		Next
	End Sub

	<System.Runtime.CompilerServices.Extension()>
	Public Function IsClockwise(ByVal FacObj As Face) As Boolean
		' Duplicates are purged first, so a triangle is tested on its three distinct corners.
		Return UniquePoints(FacObj).Clockwise
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Function IsTriangle(ByVal FacObj As Face) As Boolean
		Return UniquePoints(FacObj).Count = 3
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Function Lengths2D(ByVal FacObj As Face,
						Optional ByVal IncZer As Boolean = False) As List(Of Double)
		Lengths2D = New List(Of Double)
		Dim Dis As Double
		Dim MaxElm As Integer
		Dim Elm As Integer
		' This list only sets the count, so edges 0-1, 1-2, 2-3 and 3-0 are measured. Zero lengths are
		' dropped unless IncZer is set.
		Dim ConcList As New List(Of Integer)(New Integer() {0, 1, 2, 0})
		MaxElm = ConcList.Count - 1
		For Elm = 0 To MaxElm
			Dis = SupGenMath.Distance(FacObj.GetVertexAt(Elm + 0), FacObj.GetVertexAt((Elm + 1) Mod 4), False)
			If Dis > 0.0 Then
				Lengths2D.Add(Dis)
			ElseIf IncZer Then
				Lengths2D.Add(Dis)
			End If
		Next
	End Function

	'''<summary>Derived from normals of triangle (Three.js add-on publishing code 3.14.2018 8AM)</summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function Normal(ByVal FacObj As Face) As Vector3d
		' A four-corner face keeps this zero vector.
		Normal = New Vector3d
		If IsTriangle(FacObj) Then
			Dim PP As List(Of Point3d)
			Dim Ba As Double
			Dim Bb As Double
			Dim Bc As Double
			Dim Bd As Double
			PP = UniquePoints(FacObj)
			' This is the cross product of (P1 - P0) and (P2 - P0). Ba is X, Bc is Y and Bb is Z,
			' which is why Bc comes second in the vector below.
			Ba = (PP(1).Y - PP(0).Y) * (PP(2).Z - PP(0).Z) - (PP(2).Y - PP(0).Y) * (PP(1).Z - PP(0).Z)
			Bc = (PP(1).Z - PP(0).Z) * (PP(2).X - PP(0).X) - (PP(2).Z - PP(0).Z) * (PP(1).X - PP(0).X)
			Bb = (PP(1).X - PP(0).X) * (PP(2).Y - PP(0).Y) - (PP(2).X - PP(0).X) * (PP(1).Y - PP(0).Y)
			Bd = ((Ba ^ 2 + Bc ^ 2 + Bb ^ 2) ^ 0.5)
			Ba /= Bd
			Bc /= Bd
			Bb /= Bd
			Normal = New Vector3d(Ba, Bc, Bb)
		End If
	End Function

	'''<summary>Perimeter length of a triangle or rectangle in plane view</summary>
	<System.Runtime.CompilerServices.Extension()>
	Public Function Perimeter2D(ByVal FacObj As Face) As Double
		Perimeter2D = 0.0
		Dim SegLen As Double
		' The False flag is what separates this from Perimeter3D. On a triangle, segment 2-3 adds
		' zero and segment 3-0 closes the outline.
		SegLen = SupGenMath.Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), False)
		Perimeter2D += SegLen
		SegLen = SupGenMath.Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), False)
		Perimeter2D += SegLen
		SegLen = SupGenMath.Distance(FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), False)
		Perimeter2D += SegLen
		SegLen = SupGenMath.Distance(FacObj.GetVertexAt(3), FacObj.GetVertexAt(0), False)
		Perimeter2D += SegLen
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Function Perimeter3D(ByVal FacObj As Face) As Double
		Perimeter3D = 0.0
		Dim SegLen As Double
		SegLen = SupGenMath.Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), True)
		Perimeter3D += SegLen
		SegLen = SupGenMath.Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), True)
		Perimeter3D += SegLen
		SegLen = SupGenMath.Distance(FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), True)
		Perimeter3D += SegLen
		SegLen = SupGenMath.Distance(FacObj.GetVertexAt(3), FacObj.GetVertexAt(0), True)
		Perimeter3D += SegLen
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Function Points(ByVal FacObj As Face) As List(Of Point3d)
		Dim PP As New List(Of Point3d)
		For n1 As Integer = 0 To 3
			PP.Add(FacObj.GetVertexAt(n1))
		Next
		Return PP
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Sub Reverse(ByVal FacObj As Face)
		Dim PP As New List(Of Point3d)
		For n1 As Integer = 0 To 3
			PP.Add(FacObj.GetVertexAt(n1))
		Next
		' On a triangle with vertex 3 equal to vertex 2, the repeated corner moves to slots 0 and
		' 1.
		PP.Reverse()
		For n1 As Integer = 0 To 3
			FacObj.SetVertexAt(n1, PP(n1))
		Next
	End Sub

	<System.Runtime.CompilerServices.Extension()>
	Public Function Slope(ByVal FacObj As Face) As Double
		Dim PP As List(Of Point3d)
		Dim Ba As Double
		Dim Bb As Double
		Dim Bc As Double
		PP = UniquePoints(FacObj)
		If PP.Count <> 3 Then
			Return 0.0 'This is not a triangle
		End If

		'Following code adapted from three.js add-on publishing code 3.14.2018 8AM
		Ba = (PP(1).Y - PP(0).Y) * (PP(2).Z - PP(0).Z) - (PP(2).Y - PP(0).Y) * (PP(1).Z - PP(0).Z)
		Bc = (PP(1).Z - PP(0).Z) * (PP(2).X - PP(0).X) - (PP(2).Z - PP(0).Z) * (PP(1).X - PP(0).X)
		Bb = (PP(1).X - PP(0).X) * (PP(2).Y - PP(0).Y) - (PP(2).X - PP(0).X) * (PP(1).Y - PP(0).Y)
		' Percent slope is the horizontal size of the normal divided by its vertical part. For the
		' plane z = 0.5x this gives 0.5 / 1 * 100 = 50. The sign of Bb, and so of the result,
		' follows the winding of the corners.
		Return 100 * ((Ba ^ 2 + Bc ^ 2) ^ 0.5 / Bb)
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Function SubDivide(ByVal FacObj As Face, Optional ByVal NumDiv As Integer = 100) As List(Of Face)
		Dim T1 As List(Of Point3d)
		Dim RowNum As Integer
		Dim ColNum As Integer
		Dim LenOfSubLn As Double
		Dim DisInSubLn As Double
		Dim IncInSubLn As Double
		' Both bounds are NumDiv, so each index runs 0 to NumDiv and holds NumDiv + 1 points per
		' side. The cell loop below reads n1 + 1 and n2 + 1, which reach index NumDiv.
		Dim PntLst(NumDiv, NumDiv) As Object
		SubDivide = New List(Of Face)
		Dim PP As New List(Of Point3d)
		' Points are spaced along edge 1-2 and along edge 0-3. Each grid row n1 is then split
		' along the line from T1(n1) to PP(n1). An upright edge or row has no plan length, so its
		' true length is used and PntOnLine steps along it vertically.
		DisInSubLn = SupGenMath.Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), False)
		If SupGenMath.PntEqual(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), False) Then DisInSubLn = SupGenMath.Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), True)
		IncInSubLn = DisInSubLn / NumDiv
		LenOfSubLn = 0.0
		Do
			PP.Add(SupGenMath.PntOnLine(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), LenOfSubLn))
			LenOfSubLn += IncInSubLn
		Loop While PP.Count <= NumDiv
		T1 = New List(Of Point3d)
		DisInSubLn = SupGenMath.Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), False)
		If SupGenMath.PntEqual(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), False) Then DisInSubLn = SupGenMath.Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), True)
		IncInSubLn = DisInSubLn / NumDiv
		LenOfSubLn = 0.0
		Do
			T1.Add(SupGenMath.PntOnLine(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), LenOfSubLn))
			LenOfSubLn += IncInSubLn
		Loop While T1.Count <= NumDiv
		' The grid is filled only when both edges produced the same number of points.
		If T1.Count = PP.Count Then
			For n1 As Integer = 0 To T1.Count - 1
				Dim pp0 As Point3d = T1(n1)
				Dim pp1 As Point3d = PP(n1)
				DisInSubLn = SupGenMath.Distance(pp0, pp1, False)
				If SupGenMath.PntEqual(pp0, pp1, False) Then DisInSubLn = SupGenMath.Distance(pp0, pp1, True)
				IncInSubLn = DisInSubLn / NumDiv
				LenOfSubLn = 0.0
				RowNum = 0
				Do
					PntLst(n1, RowNum) = SupGenMath.PntOnLine(pp0, pp1, LenOfSubLn)
					LenOfSubLn += IncInSubLn
					RowNum += 1
				Loop While RowNum <= NumDiv
			Next
		End If
		For n1 As Integer = 0 To NumDiv - 1
			For n2 As Integer = 0 To NumDiv - 1
				Dim NewFac As New Face
				NewFac.SetVertexAt(0, CType(PntLst(n1 + 0, n2 + 0), Point3d))
				NewFac.SetVertexAt(1, CType(PntLst(n1 + 0, n2 + 1), Point3d))
				NewFac.SetVertexAt(2, CType(PntLst(n1 + 1, n2 + 1), Point3d))
				NewFac.SetVertexAt(3, CType(PntLst(n1 + 1, n2 + 0), Point3d))
				SubDivide.Add(NewFac)
			Next
		Next
	End Function

	<System.Runtime.CompilerServices.Extension()>
	Public Function UniquePoints(ByVal FacObj As Face) As List(Of Point3d)
		Dim PP As New List(Of Point3d)
		For n1 As Integer = 0 To 3
			PP.Add(FacObj.GetVertexAt(n1))
		Next
		SupExtPoint3d.PurgeDups(PP, False)
		Return PP
	End Function

End Module
