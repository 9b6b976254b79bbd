' Supplies the description strings for mesh import and export file dialogs, and turns a chosen
' export description into an output mode code. MesTriangle holds one triangle as three UInt32
' vertex indices plus a material name.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Public Module MeshSupport
    Public Function MesImportFilters() As List(Of String)
        Dim RetLst As New List(Of String)
        RetLst.Add("Alias Wavefront Object (*.obj)")
        ' The 3ds entry is offered only while a debugger is attached, so the list has four entries
        ' in normal runs and five under a debugger.
        If Debugger.IsAttached Then RetLst.Add("Autodesk 3dStudio Files (*.3ds)")
        RetLst.Add("Khronos Collada Files (*.dae)")
        RetLst.Add("Polygon File Format (*.ply)")
        RetLst.Add("Stereolithography Surface Mesh (*.stl)")
        Return RetLst
    End Function
    Public Function MesExportFilters() As List(Of String)
        Return New List(Of String) From {"Alias Wavefront Object (*.obj)", "Polygon File Format (*.ply)", "Stereolithography Surface Mesh Ascii (*.stl)", "Stereolithography Surface Mesh Binary (*.stl)"}
    End Function
    ''' <summary>
    ''' Returns 0 unless the text contains "*.STL" in any letter case, then 1 when it also holds
    ''' "ASCII" and 2 when it holds "BINARY". An STL description with neither word stays 0, as do
    ''' the obj and ply entries.
    ''' </summary>
    Public Function MesOutputOption(ByVal FltStr As String) As Integer
        Dim RetVal As Integer = 0
        If FltStr.ToUpper.Contains("*.STL") Then
            If FltStr.ToUpper.Contains("ASCII") Then
                RetVal = 1
            ElseIf FltStr.ToUpper.Contains("BINARY") Then
                RetVal = 2
            End If
        End If

        Return RetVal
    End Function
    Public Structure MesTriangle
        Dim Id1 As UInt32
        Dim Id2 As UInt32
        Dim Id3 As UInt32
        Dim Mat As String
    End Structure
End Module
