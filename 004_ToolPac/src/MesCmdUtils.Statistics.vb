' Computes statistics for a selected polyface or polygon mesh and shows them in a grid. The mesh
' is triangulated, TriangleList.Statistics turns the triangles into name-value pairs, and those
' pairs fill a DataGridView that PromptOutput displays.
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Partial Module MesCmdUtils

    <CommandMethod("DataSurface", "SurDrwSta", CommandFlags.UsePickSet + CommandFlags.Redraw + CommandFlags.Modal)> _
    Public Sub Statistics()

        '-- Init Command
        SupExtEditor.SetCommandHelp(ActEdt, "")

        '-- Prompt for Selecting Mesh
        Dim PrPnt1 As New PromptEntityOptions(vbLf & "DS> Select Mesh Object:")
        PrPnt1.SetRejectMessage(vbLf & "DS> Selection Error !")
        PrPnt1.AddAllowedClass(GetType(PolyFaceMesh), True)
        PrPnt1.AddAllowedClass(GetType(PolygonMesh), True)
        Dim PrRes1 As PromptEntityResult = ActEdt.GetEntity(PrPnt1)
        If PrRes1.Status <> PromptStatus.OK Then Exit Sub

        '-- Start Database Transaction
        Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

            '-- Get Triangles
            Dim SelObj As DBObject = PrRes1.ObjectId.GetObject(OpenMode.ForRead)
            Dim ColTri As List(Of Triangle)
            ' The pick only allows these two classes, so anything that is not a polyface mesh here
            ' is a polygon mesh.
            If TypeOf SelObj Is PolyFaceMesh Then
                ColTri = Triangles(CType(SelObj, PolyFaceMesh))
            Else
                ColTri = Triangles(CType(SelObj, PolygonMesh))
            End If

            '-- Compute Statistical Values
            Dim RepVal As Dictionary(Of String, String) = TriangleList.Statistics(ColTri)

            '-- Define Data Grid View
            Using DwDat As New DataGridView
                FillFromDictionary(DwDat, RepVal)
                ' The grid is disposed when the Using block ends, so PromptOutput must be finished
                ' with it before it returns.
                PromptOutput(DwDat)
            End Using

            ' The mesh was opened only for read, so committing just ends the transaction.
            ActTrn.Commit()

        End Using

    End Sub

End Module
