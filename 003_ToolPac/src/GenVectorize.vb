' Reads a text file of vector records and turns each into a drawing object on layer 0 with color
' 256. The first letter of each line picks the record: A for an arc, C for a circle, L for a line
' segment, and lines starting with anything else are skipped. Consecutive L segments are gathered
' in a Collection and emitted as one polyline. That pending polyline is flushed when an arc or
' circle arrives, when a segment breaks the chain, or at end of file, so output follows file
' order.
Imports Syn = Autodesk.AutoCAD.Internal.Utils
Imports System
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports ed = Autodesk.AutoCAD.EditorInput
Imports ap = Autodesk.AutoCAD.ApplicationServices

Public Module GenVectorize


  ''' <summary>
  ''' Returns the objects in file order. Numeric fields are converted from text implicitly, so a
  ''' missing or non-numeric field raises an error.
  ''' </summary>
  Public Function ReadVectFile(ByVal FilNam As String) As List(Of Object)
    'each vector is listed as object type :
    ' Arc
    'Circle
    'Polyline

    Dim DsArc As New DsArcX
    With DsArc
      .Layer = "0"
      .Color = 256
    End With
    Dim DsCir As New DsCircleX
    With DsCir
      .Layer = "0"
      .Color = 256
    End With

    ' Holds the pending polyline vertices as "x,y" strings. The Collection is 1-based, which is
    ' why the vertex loops read Index2 + 1.
    Dim Coll As New Collection
    Dim Typ, Elems() As String
    Dim Chunks() As String
    Dim Index2 As Integer
    Dim DsPol As DsPolylineX
    Dim DatLst As New List(Of Object)
    Using Reader As StreamReader = New StreamReader(FilNam)
      Dim LinInp As String
      While Reader.Peek >= 0
        LinInp = Reader.ReadLine
        If LinInp Is Nothing Then Continue While
        Typ = LinInp.ToUpper
        ' Matching is case-insensitive through the upper-cased copy, while the fields are taken
        ' from the original line after its first character.
        If Typ.StartsWith("A") Then
          If Coll.Count > 0 Then
            DsPol = New DsPolylineX
            With DsPol
              .Layer = "0"
              .Color = 256
              .Linetype = "Continuous"
            End With
            GenPolyline.PolylineResizeX(DsPol, Coll.Count, False)
            For Index2 = 0 To Coll.Count - 1
              Chunks = Coll(Index2 + 1).Split(",")
              DsPol.VtxPts(Index2).X = Chunks(0)
              DsPol.VtxPts(Index2).Y = Chunks(1)
            Next Index2
            DatLst.Add(DsPol)
            Coll.Clear()
          End If
          ' Arc fields in order: center X, center Y, radius, begin angle, end angle.
          Elems = (Mid(LinInp, 2, 1000)).Split(",")
          DsArc.CenPnt.X = Elems(0)
          DsArc.CenPnt.Y = Elems(1)
          DsArc.Radius = Elems(2)
          DsArc.BegAng = Elems(3)
          DsArc.EndAng = Elems(4)
          DatLst.Add(DsArc)
        ElseIf Typ.StartsWith("C") Then
          If Coll.Count > 0 Then
            DsPol = New DsPolylineX
            With DsPol
              .Layer = "0"
              .Color = 256
              .Linetype = "Continuous"
            End With
            GenPolyline.PolylineResizeX(DsPol, Coll.Count, False)
            For Index2 = 0 To Coll.Count - 1
              Chunks = Coll(Index2 + 1).Split(",")
              DsPol.VtxPts(Index2).X = Chunks(0)
              DsPol.VtxPts(Index2).Y = Chunks(1)
            Next Index2
            DatLst.Add(DsPol)
            Coll.Clear()
          End If
          ' Circle fields in order: center X, center Y, radius; any further fields are ignored.
          Elems = (Mid(LinInp, 2, 1000)).Split(",")
          DsCir.CenPnt.X = Elems(0)
          DsCir.CenPnt.Y = Elems(1)
          DsCir.Radius = Elems(2)
          DatLst.Add(DsCir)
        ElseIf Typ.StartsWith("L") Then
          Elems = (Mid(LinInp, 2, 1000)).Split(",")
          ' Segment fields are X1,Y1,X2,Y2, and a new chain stores both ends.
          If Coll.Count = 0 Then
            Coll.Add(Elems(0) & "," & Elems(1))
            Coll.Add(Elems(2) & "," & Elems(3))
          Else
            ' The chain continues only when the start text equals the last stored vertex text
            ' exactly. For example, after L0,0,1,0 the line L1,0,1,1 adds "1,1", but L1.0,0,2,0
            ' starts a new polyline because "1.0,0" differs from "1,0".
            If Coll(Coll.Count) = (Elems(0) & "," & Elems(1)) Then
              Coll.Add(Elems(2) & "," & Elems(3))
            Else
              DsPol = New DsPolylineX
              With DsPol
                .Layer = "0"
                .Color = 256
                .Linetype = "Continuous"
              End With
              GenPolyline.PolylineResizeX(DsPol, Coll.Count, False)
              For Index2 = 0 To Coll.Count - 1
                Chunks = Coll(Index2 + 1).Split(",")
                DsPol.VtxPts(Index2).X = Chunks(0)
                DsPol.VtxPts(Index2).Y = Chunks(1)
              Next Index2
              DatLst.Add(DsPol)
              Coll.Clear()
              Coll.Add(Elems(0) & "," & Elems(1))
              Coll.Add(Elems(2) & "," & Elems(3))
            End If
          End If
        End If
      End While
      ' Flushes the last chain, which no A or C line followed.
      If Coll.Count > 0 Then
        DsPol = New DsPolylineX
        With DsPol
          .Layer = "0"
          .Color = 256
          .Linetype = "Continuous"
        End With
        GenPolyline.PolylineResizeX(DsPol, Coll.Count, False)
        For Index2 = 0 To Coll.Count - 1
          Chunks = Coll(Index2 + 1).Split(",")
          DsPol.VtxPts(Index2).X = Chunks(0)
          DsPol.VtxPts(Index2).Y = Chunks(1)
        Next Index2
        DatLst.Add(DsPol)
        Coll.Clear()
      End If
      Reader.Close()
    End Using
    Return DatLst
  End Function


End Module
