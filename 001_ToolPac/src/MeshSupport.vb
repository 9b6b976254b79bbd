''' <summary>
''' Supplies the file-dialog filter labels for mesh import and export, and turns a chosen export
''' label into an output mode number; it also declares a triangle record holding three unsigned ids
''' and a material string.
''' </summary>
Public Module MeshSupport
    Public Structure MesTriangle
        Dim Id1 As UInteger
        Dim Id2 As UInteger
        Dim Id3 As UInteger
        Dim Mat As String
    End Structure

    Function MesImportFilters() As List(Of String)
        Dim S As New List(Of String)
        S.Add("Alias Wavefront Object (*.obj)")
        ' The 3ds entry is offered only while a debugger is attached, so other runs list four
        ' import filters.
        If Debugger.IsAttached Then
            S.Add("Autodesk 3dStudio Files (*.3ds)")
        End If
        S.Add("Khronos Collada Files (*.dae)")
        S.Add("Polygon File Format (*.ply)")
        S.Add("Stereolithography Surface Mesh (*.stl)")
        Return S
    End Function

    Function MesExportFilters() As List(Of String)
        Dim S As New List(Of String)
        S.Add("Alias Wavefront Object (*.obj)")
        S.Add("Polygon File Format (*.ply)")
        S.Add("Stereolithography Surface Mesh Ascii (*.stl)")
        S.Add("Stereolithography Surface Mesh Binary (*.stl)")
        Return S
    End Function

    ''' <summary>
    ''' Upper-casing makes matching case-insensitive: "Stereolithography Surface Mesh Binary
    ''' (*.stl)" yields 2, the Ascii STL label yields 1, and OBJ or PLY labels stay 0.
    ''' </summary>
    Function MesOutputOption(FltStr As String) As Integer
        Dim S As Integer = 0
        If FltStr.ToUpper.Contains("*.STL") Then
            If FltStr.ToUpper.Contains("ASCII") Then
                S = 1
            ElseIf FltStr.ToUpper.Contains("BINARY") Then
                S = 2
            End If
        End If
        Return S
    End Function
End Module
