' Turns a text file of vector records into a list of drawing-object descriptions. Lines starting
' with A give arcs and lines starting with C give circles; lines starting with L give line
' segments. A segment whose start matches the previous end joins the current chain of vertices.
' The chain becomes one polyline when an arc or circle arrives, when a segment does not connect,
' or at end of file. Every object gets layer "0" and color 256, and polylines also get linetype
' "Continuous".
Option Explicit On
Option Strict Off
Imports System.Collections.Generic
Imports System.IO
Imports Teigha
Imports Teigha.Runtime
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.DatabaseServices
Imports IntelliCAD.EditorInput
Imports IntelliCAD.Geometry

Public Module GenVectorize
    ''' <summary>
    ''' Returns the objects in file order; the record letter is case-insensitive, lines starting
    ''' with any other letter are skipped, and numeric text is converted implicitly when assigned.
    ''' </summary>
    Public Function ReadVectFile(ByVal FilNam As String) As List(Of Object)
        Dim ArcDat As New GenTypeDef.DsArcX
        Dim CirDat As New GenTypeDef.DsCircleX
        Dim VtxDat As String()
        ' VtxCol is a 1-based VB Collection of "x,y" strings for the chain being built, which is
        ' why every read uses I1 + 1.
        Dim VtxCol As New Collection
        Dim VerLst As New List(Of Object)
        ArcDat.Layer = "0" : ArcDat.Color = 256
        CirDat.Layer = "0" : CirDat.Color = 256
        Using ObjStr As New System.IO.StreamReader(FilNam)
            While ObjStr.Peek >= 0
                Dim LinRed As String = ObjStr.ReadLine()
                If LinRed Is Nothing Then Continue While
                If LinRed.ToUpper.StartsWith("A") Then
                    ' Flushing the pending chain first keeps polylines ahead of the arc that
                    ' followed them in the file.
                    If (VtxCol.Count > 0) Then
                        Dim ObjPly As New GenTypeDef.DsPolylineX
                        Dim linDat As String()
                        ObjPly.Layer = "0" : ObjPly.Color = 256 : ObjPly.Linetype = "Continuous"
                        PolylineResizeX(ObjPly, VtxCol.Count, False)
                        For I1 = 0 To VtxCol.Count - 1
                            linDat = VtxCol(I1 + 1).Split(",")
                            ObjPly.VtxPts(I1).X = linDat(0)
                            ObjPly.VtxPts(I1).Y = linDat(1)
                        Next I1
                        VerLst.Add(ObjPly)
                        VtxCol.Clear()
                    End If
                    ' Mid from position 2 drops the record letter; the fields are centre X, centre
                    ' Y, radius, start angle and end angle, so "A1,2,3,0,90" needs all five or
                    ' indexing fails.
                    VtxDat = Mid(LinRed, 2, 1000).Split(",")
                    ArcDat.CenPnt.X = VtxDat(0) : ArcDat.CenPnt.Y = VtxDat(1)
                    ArcDat.Radius = VtxDat(2) : ArcDat.BegAng = VtxDat(3) : ArcDat.EndAng = VtxDat(4)
                    VerLst.Add(ArcDat)
                ElseIf LinRed.ToUpper.StartsWith("C") Then
                    If (VtxCol.Count > 0) Then
                        Dim ObjPly As New GenTypeDef.DsPolylineX
                        Dim linDat As String()
                        ObjPly.Layer = "0" : ObjPly.Color = 256 : ObjPly.Linetype = "Continuous"
                        PolylineResizeX(ObjPly, VtxCol.Count, False)
                        For I1 = 0 To VtxCol.Count - 1
                            linDat = VtxCol(I1 + 1).Split(",")
                            ObjPly.VtxPts(I1).X = linDat(0)
                            ObjPly.VtxPts(I1).Y = linDat(1)
                        Next I1
                        VerLst.Add(ObjPly)
                        VtxCol.Clear()
                    End If
                    VtxDat = Mid(LinRed, 2, 1000).Split(",")
                    CirDat.CenPnt.X = VtxDat(0) : CirDat.CenPnt.Y = VtxDat(1) : CirDat.Radius = VtxDat(2)
                    VerLst.Add(CirDat)
                ElseIf LinRed.ToUpper.StartsWith("L") Then
                    Dim LinDat As String() = Mid(LinRed, 2, 1000).Split(",")
                    ' Example: "L0,0,5,0" starts a chain of 0,0 and 5,0; "L5,0,5,5" appends 5,5;
                    ' "L9,9,9,12" does not connect, so the three-vertex polyline is emitted and a
                    ' new chain starts at 9,9.
                    If VtxCol.Count = 0 Then
                        VtxCol.Add(LinDat(0) + "," + LinDat(1))
                        VtxCol.Add(LinDat(2) + "," + LinDat(3))
                    ElseIf VtxCol.Item(VtxCol.Count) = LinDat(0) + "," + LinDat(1) Then
                        VtxCol.Add(LinDat(2) + "," + LinDat(3))
                    Else
                        Dim ObjPly As New GenTypeDef.DsPolylineX
                        Dim PntDat As String()
                        ObjPly.Layer = "0" : ObjPly.Color = 256 : ObjPly.Linetype = "Continuous"
                        PolylineResizeX(ObjPly, VtxCol.Count, False)
                        For I1 = 0 To VtxCol.Count - 1
                            PntDat = VtxCol(I1 + 1).Split(",")
                            ObjPly.VtxPts(I1).X = PntDat(0)
                            ObjPly.VtxPts(I1).Y = PntDat(1)
                        Next I1
                        VerLst.Add(ObjPly)
                        VtxCol.Clear()
                        VtxCol.Add(LinDat(0) + "," + LinDat(1))
                        VtxCol.Add(LinDat(2) + "," + LinDat(3))
                    End If
                End If
            End While ' loop for all lines
            ' A chain still open when the file ends would be lost without this final flush.
            If (VtxCol.Count > 0) Then
                Dim ObjPly As New GenTypeDef.DsPolylineX
                Dim PntDat As String()
                ObjPly.Layer = "0" : ObjPly.Color = 256 : ObjPly.Linetype = "Continuous"
                PolylineResizeX(ObjPly, VtxCol.Count, False)
                For I1 = 0 To VtxCol.Count - 1
                    PntDat = VtxCol(I1 + 1).Split(",")
                    ObjPly.VtxPts(I1).X = PntDat(0)
                    ObjPly.VtxPts(I1).Y = PntDat(1)
                Next I1
                VerLst.Add(ObjPly)
                VtxCol.Clear()
            End If
            ObjStr.Close()
        End Using
        Return VerLst
    End Function
End Module
