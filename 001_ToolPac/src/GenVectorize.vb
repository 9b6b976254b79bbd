Imports System.IO

Public Module GenVectorize

    ''' <summary>
    ''' Each record starts with a letter in either case. A is an arc "x,y,radius,begin angle,end
    ''' angle", C is a circle "x,y,radius" and L is a line "x1,y1,x2,y2". Lines starting with any
    ''' other letter are skipped. Shapes come back in file order as a mixed list, so callers must
    ''' test each item's type.
    ''' </summary>
    Public Function ReadVectFile(FilNam As String) As List(Of Object)
        '###############################################################################################
        'Reads .VEC format, in addition to standard .DXF
        '
        '   AecPlineType Files - .AEC (Original), .PLV (New),.VEC (New - Faster, easier reading)
        '###############################################################################################
        'Names references
        Dim arcX1 As New DsArcX With {.Layer = "0", .Color = ColorByLayer}
        Dim crclX1 As New DsCircleX With {.Layer = "0", .Color = ColorByLayer}
        Dim pline As DsPolylineX
        '
        Dim DsCol As New Microsoft.VisualBasic.Collection
        Dim values As String()
        Dim values2 As String()
        ReadVectFile = New List(Of Object)
        'Read the file and convert to standardized format to handle
        Using mySteamReader As New StreamReader(FilNam)
            While (mySteamReader.Peek() >= 0)
                Dim myString As String = mySteamReader.ReadLine
                If myString Is Nothing Then Exit While
                ' An arc or circle ends any open run of lines. The run is stored first so the list
                ' keeps file order.
                If myString.ToUpper.StartsWith("A") Then
                    'First, check to see if polyline has to be closed
                    'This protects the polylines from segments being inserted between same vertices
                    If DsCol.Count > 0 Then
                        pline = New DsPolylineX With {.Layer = "0", .Color = ColorByLayer, .Linetype = "Continuous"}
                        PolylineResizeX(pline, DsCol.Count, False)
                        For I1 As Integer = 0 To DsCol.Count - 1
                            values = DsCol.Item(I1 + 1).Split(",")
                            pline.VtxPts(I1).X = values(0)
                            pline.VtxPts(I1).Y = values(1)
                        Next
                        'Add to list
                        ReadVectFile.Add(pline)
                        'Clear collection for reuse
                        DsCol.Clear()
                    End If
                    'Set DsArc to the following
                    values = Mid(myString, 2, 1000).Split(",")
                    arcX1.CenPnt.X = values(0)
                    arcX1.CenPnt.Y = values(1)
                    arcX1.Radius = values(2)
                    arcX1.BegAng = values(3)
                    arcX1.EndAng = values(4)
                    'Add to list
                    ReadVectFile.Add(arcX1)
                ElseIf myString.ToUpper.StartsWith("C") Then
                    'First, check to see if polyline has to be closed
                    If DsCol.Count > 0 Then
                        pline = New DsPolylineX With {.Layer = "0", .Color = ColorByLayer, .Linetype = "Continuous"}
                        PolylineResizeX(pline, DsCol.Count, False)
                        For I1 As Integer = 0 To DsCol.Count - 1
                            values = DsCol.Item(I1 + 1).Split(",")
                            pline.VtxPts(I1).X = values(0)
                            pline.VtxPts(I1).Y = values(1)
                        Next
                        'Add to list
                        ReadVectFile.Add(pline)
                        'Clear collection for reuse
                        DsCol.Clear()
                    End If
                    'Set DsCircle to the following
                    values = Mid(myString, 2, 1000).Split(",")
                    crclX1.CenPnt.X = values(0)
                    crclX1.CenPnt.Y = values(1)
                    crclX1.Radius = values(2)
                    'Add to list
                    ReadVectFile.Add(crclX1)
                ElseIf myString.ToUpper.StartsWith("L") Then
                    'Set DsLine to the following
                    values = Mid(myString, 2, 1000).Split(",")
                    If DsCol.Count = 0 Then
                        DsCol.Add(values(0) & "," & values(1))
                        DsCol.Add(values(2) & "," & values(3))
                    Else
                        ' Lines join only when the start text matches the stored end text exactly,
                        ' so "1.0,2" and "1,2" count as a gap. For example, L0,0,5,0 then L5,0,5,5
                        ' gives one polyline 0,0 / 5,0 / 5,5.
                        If DsCol.Item(DsCol.Count) = values(0) & "," & values(1) Then
                            DsCol.Add(values(2) & "," & values(3))
                        Else 'There is a gap in the two lines.  So, store the existing and start new one.
                            pline = New DsPolylineX With {.Layer = "0", .Color = ColorByLayer, .Linetype = "Continuous"}
                            PolylineResizeX(pline, DsCol.Count, False)
                            For I1 As Integer = 0 To DsCol.Count - 1
                                values2 = DsCol.Item(I1 + 1).Split(",")
                                pline.VtxPts(I1).X = values2(0)
                                pline.VtxPts(I1).Y = values2(1)
                            Next
                            'Add to list
                            ReadVectFile.Add(pline)
                            'Clear collection for reuse
                            DsCol.Clear()
                            DsCol.Add(values(0) & "," & values(1))
                            DsCol.Add(values(2) & "," & values(3))
                        End If
                    End If
                End If
            End While
            'Store the lines still waiting at the end of the file
            If DsCol.Count > 0 Then
                pline = New DsPolylineX With {.Layer = "0", .Color = ColorByLayer, .Linetype = "Continuous"}
                PolylineResizeX(pline, DsCol.Count, False)
                For I1 As Integer = 0 To DsCol.Count - 1
                    values = DsCol.Item(I1 + 1).Split(",")
                    pline.VtxPts(I1).X = values(0)
                    pline.VtxPts(I1).Y = values(1)
                Next
                ReadVectFile.Add(pline)
                DsCol.Clear()
            End If
            mySteamReader.Close()
        End Using
    End Function

End Module
