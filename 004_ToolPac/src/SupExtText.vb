' Holds the MText rotation that ToPolylines shares with FragCallBack.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms

Partial Public Module SupExtText
    Dim CurMtxRot As Double
End Module
