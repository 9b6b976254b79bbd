' Reads a mesh file chosen by the user and adds it to model space as a single SubD mesh with one
' face per triangle, colouring faces by material when the file defines more than one. A MeshFile
' object parses the file and supplies points, triangles and a material table, and nothing is drawn
' when it reports the mesh invalid. Because the command runs in session context, the active
' document is locked before the transaction that writes to it.
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Partial Module MesCmdUtils

    '============================================================================

    <CommandMethod("DataSurface", "SurTolImpFile", CommandFlags.Session)> _
    Public Sub ImportMesh()

        '-- Select Text File
        Using OpenFileDlg As New OpenFileDialog
            OpenFileDlg.Filter = ExtFilters(MeshSupport.MesImportFilters)
            OpenFileDlg.Title = "Select Mesh Object File"
            If OpenFileDlg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            '-- Instantiate MeshFile Class
            Dim FlObj As New MeshFile

            '-- Parse File
            FlObj.Import(OpenFileDlg.FileName)

            '-- Check if Mesh is Valid
            If FlObj.IsValid = True Then

                '-- Initialize Progress Meter
                Dim StartTime As Date = Now
                EchoString(ActEdt, "DS> Importing Mesh Object ... ")
                DoEvents()

                Using DocLck As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                    '-- Get Current Space Object
                    Dim ActSpc As BlockTableRecord = ModelSpace(ActDbs)
                    '-- Get Vertices, Triangles and Materials from File
                    Dim ColVert As List(Of Point3d) = FlObj.Points
                    Dim ColTria As List(Of MeshSupport.MesTriangle) = FlObj.Triangles
                    Dim ColMats As Dictionary(Of String, String) = FlObj.Materials
                    '-- Add SubD Mesh to the Active Space
                    ProgressInit(ActEdt, "Progress", ColTria.Count)
                    ' SubDMesh takes a flat face list in which each face is its vertex count
                    ' followed by its vertex indices; for example, triangles (0,1,2) and (2,1,3)
                    ' give 3,0,1,2,3,2,1,3.
                    Dim ColIndx As New Int32Collection
                    For Each tria In ColTria
                        ColIndx.Add(3)
                        ColIndx.Add(tria.Id1)
                        ColIndx.Add(tria.Id2)
                        ColIndx.Add(tria.Id3)
                        ProgressBump(ActEdt)
                    Next
                    ProgressStop(ActEdt)
                    '-- Add SubDMesh
                    Dim SubMsh As New SubDMesh
                    SubMsh.SetDatabaseDefaults()
                    ' The last argument sets smoothing level 0, so the faces stay exactly as read
                    ' instead of being subdivided.
                    SubMsh.SetSubDMesh(ToCollection(ColVert), ColIndx, 0)
                    '-- Add SubDMesh
                    ActSpc.AppendEntity(SubMsh)
                    ActTrn.AddNewlyCreatedDBObject(SubMsh, True)
                    '-- Set Face Materials if More than One Materials are Defined
                    If ColMats.Count > 1 Then
                        ' Face indices follow the order in which triangles were added to the face
                        ' list, so a running counter matches each triangle to its subentity face.
                        Dim Indx As Integer = 0
                        For Each triangle As MeshSupport.MesTriangle In ColTria
                            ' Triangles tagged EMPTY keep the mesh colour; every other tag is
                            ' looked up in the material table, and its code is converted to a
                            ' colour.
                            If Not triangle.Mat.Equals("EMPTY") Then
                                Dim MatCod = ColMats(triangle.Mat)
                                Dim SubId As New SubentityId(SubentityType.Face, Indx)
                                SubMsh.SetSubentColor(SubId, String2Color(MatCod))
                            End If
                            Indx += 1
                        Next
                    End If
                    '-- Commit Transaction
                    ActTrn.Commit()
                End Using
                End Using

                '-- Terminate Progress Meter
                EchoString(ActEdt, "DS> Importing Mesh Object ... " + Now.Subtract(StartTime).TotalSeconds.ToString("0.0000 Seconds"), True)
                DoEvents()

            End If

            FlObj = Nothing

        End Using

    End Sub

End Module
