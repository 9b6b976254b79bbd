' Provides mesh commands for BricsCAD: contours from a SubDMesh, conversion between mesh file
' formats, edge and outline drawing, exploding meshes into triangular polylines, importing a mesh
' file as a coloured SubDMesh, and a statistics table. Most commands follow one path: prompt
' through the active editor, end quietly when the prompt status is not OK, turn the chosen entity
' into a list of Triangle objects with SupExtMesh.Triangles, then add new entities inside one
' transaction that is committed at the end. Prompt answers are saved in the registry under
' "ToolPac" with a per-command key, so the last answer becomes the next default. Long operations
' echo a start message, then repeat it with the elapsed seconds.
Option Explicit On
Option Infer Off

Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports Bricscad.EditorInput

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Windows.Forms.VisualStyles
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Reflection
Imports System.ComponentModel

Module MesCmdUtils

    ''' <summary>
    ''' Prefix put in front of every prompt and echo message in the module, so all of its output
    ''' carries the same tag.
    ''' </summary>
    Private Const gs_Cmd As String = "DS> "

    ''' <summary>
    ''' Draws contour lines over a SubDMesh. Each triangle is asked for its own segments at the
    ''' chosen interval, and every segment becomes a separate Line in model space.
    ''' </summary>
    Public Sub Contour()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim sRegKey As String = "SurDrwCon"                               '''Tag para Registro

        '''''''-----------------------------------------------------------------------------------------
        '''''''Người dùng Select entity
        '''''''-----------------------------------------------------------------------------------------
        Dim objEntOpt As New PromptEntityOptions(vbLf & gs_Cmd & _
            "Select Mesh Object:")                  ''"\nDS> Select Mesh Object:"
        ' The reject message is set before AddAllowedClass because the API refuses allowed classes
        ' until a reject message exists; it is shown when the pick is not a SubDMesh.
        objEntOpt.SetRejectMessage(vbLf & gs_Cmd & _
            "Selection Error !")                    ''"\nDS> Selection Error !"
        '''''--------------------------------------------------------------
        objEntOpt.AddAllowedClass(GetType(SubDMesh), True)
        '''''--------------------------------------------------------------
        Dim objEntRes As PromptEntityResult = _
            SupExtEditor.ActEdt.GetEntity(objEntOpt)
        '''''----------------------------------------------------------------
        If Not objEntRes.Status = PromptStatus.OK Then
            ' A cancel or a wrong pick ends the command before any transaction, so the drawing is
            ' untouched.
            Exit Sub
        End If

        Dim objOptions As New PromptDoubleOptions( _
            vbCrLf & gs_Cmd & "Contour Interval:")
        ''"\r\nDS> Contour Interval:")
        objOptions.AllowZero = False
        ' Together with AllowZero this keeps the interval strictly positive before it reaches
        ' Triangle.Contours.
        objOptions.AllowNegative = False
        objOptions.AllowNone = True
        ' With AllowNone and UseDefaultValue, pressing Enter returns OK with the default value, so
        ' the last interval can be reused without typing it.
        objOptions.UseDefaultValue = True
        objOptions.DefaultValue = SupExtRegistry.RegGetValue( _
            "ToolPac", sRegKey, "ConInt", 1.0)
        Dim objResult As PromptDoubleResult = _
            SupExtEditor.ActEdt.GetDouble(objOptions)
        If Not objResult.Status = PromptStatus.OK Then
            Exit Sub
        End If
        ' Saved only after a successful answer, so a cancelled prompt keeps the previous default.
        SupExtRegistry.RegPutValue(
            "ToolPac", sRegKey, "ConInt", objResult.Value)

        Dim arrIDs As New List(Of ObjectId)

        Using trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' Model space is opened for write inside the transaction because every contour line is
            ' appended there.
            Dim objMS As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim objID As ObjectId = objEntRes.ObjectId
            ' The mesh is only read; its triangles are extracted once and the source stays
            ' unchanged.
            Dim objMesh As SubDMesh = objID.GetObject(OpenMode.ForRead)
            Dim vecTrg As List(Of Triangle) = SupExtMesh.Triangles(objMesh)
            Dim vecSeg As List(Of Segment)

            For Each vecTrgObj As Triangle In vecTrg
                ' Contours are computed per triangle and never joined, so a contour that crosses
                ' five triangles comes out as five separate Line entities.
                vecSeg = vecTrgObj.Contours(objResult.Value)
                For Each vecSegObj As Segment In vecSeg
                    Dim objLine As Line = SupExtBlockRec.AddLine(
                        objMS, vecSegObj.BegPnt, vecSegObj.EndPnt)
                    arrIDs.Add(objLine.ObjectId)
                Next
            Next

            ' Without this commit, disposing the transaction at End Using aborts it, and no
            ' contour lines are kept.
            trans.Commit()

        End Using

    End Sub



    ''' <summary>
    ''' Converts a mesh file to another format without touching the drawing. The source file is
    ''' chosen with the import filters and the target with the export filters; only a valid import
    ''' is exported.
    ''' </summary>
    Public Sub ConvertFile()
        ''''----------------------------------------------------------------
        Using objDialog As New OpenFileDialog
            objDialog.Filter = SupExtStrings.ExtFilters(MeshSupport.MesImportFilters())
            objDialog.Title = "Load Cloud File"                     '''"DS> Load Cloud File"
            If objDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Using objDialog2 As New SaveFileDialog
                    objDialog2.Filter = SupExtStrings.ExtFilters(MeshSupport.MesExportFilters())
                    objDialog2.Title = "Save Mesh Object File"              '''"DS> Save Mesh Object File"
                    If objDialog2.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        ' Start time for the elapsed-time echo. The format prints four decimals,
                        ' so 2.5 seconds shows as "2.5000 Seconds".
                        Dim dblStart As Date = Now
                        SupExtEditor.EchoString(
                            SupExtEditor.ActEdt, gs_Cmd & "Converting Mesh Object File ... ", False)
                        SupGenSystem.DoEvents()
                        Dim objCloudFile As New MeshFile
                        objCloudFile.Import(objDialog.FileName)
                        ' An invalid import writes no file, but the finished message with its time
                        ' is still echoed below.
                        If objCloudFile.IsValid Then
                            Dim int_MesOpt As Integer = 0
                            ' The export format is chosen from the filter picked in the save dialog.
                            int_MesOpt = MeshSupport.MesOutputOption(SupGenForms.FilterString(objDialog2))
                            objCloudFile.Export(objDialog2.FileName, int_MesOpt)
                        End If
                        objCloudFile = Nothing
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, gs_Cmd & "Converting Mesh Object File ... " & Now.Subtract(dblStart).TotalSeconds.ToString("0.0000 Seconds"), True)
                        ''"DS> Converting Mesh Object File ... "
                        SupGenSystem.DoEvents()
                    End If
                End Using
            End If
        End Using


    End Sub

    ''' <summary>
    ''' Draws edges of a PolyFaceMesh or SubDMesh in one of three ways: all edges as lines, a
    ''' dissolved XY outline built from region unions, or the joined outer boundary as one polyline.
    ''' </summary>
    Public Sub Edges()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim sRegKey As String = "SurDrwEdg"                               '''Tag para Registry

        '''''''-----------------------------------------------------------------------------------------
        '''''''Người dùng Select entity
        '''''''-----------------------------------------------------------------------------------------
        Dim objEntOpt As New PromptEntityOptions(vbLf & gs_Cmd & _
            "Select Mesh Object:")                  ''"\nDS> Select Mesh Object:"
        objEntOpt.SetRejectMessage(vbLf & gs_Cmd & _
            "Selection Error !")                    ''"\nDS> Selection Error !"
        '''''--------------------------------------------------------------
        objEntOpt.AddAllowedClass(GetType(PolyFaceMesh), True)
        ' Both mesh types are allowed here, so the type is checked again after opening to pick the
        ' matching Triangles overload.
        objEntOpt.AddAllowedClass(GetType(SubDMesh), True)
        '''''--------------------------------------------------------------
        Dim objEntRes As PromptEntityResult = _
            SupExtEditor.ActEdt.GetEntity(objEntOpt)
        '''''----------------------------------------------------------------
        If Not objEntRes.Status = PromptStatus.OK Then
            Exit Sub
        End If

        Dim opt As New PromptKeywordOptions(
            vbCrLf & gs_Cmd & "Draw Edges:")
        ''"\r\nDS> Draw Edges:")
        opt.Keywords.Add("All")
        opt.Keywords.Add("Dissolve")
        opt.Keywords.Add("Outer")
        ' The keyword stored under DrwMth is offered as the default, with "Outer" passed as the
        ' fallback.
        opt.Keywords.Default = SupExtRegistry.RegGetValue(
            "ToolPac", sRegKey, "DrwMth", "Outer")
        Dim objResult As PromptResult = SupExtEditor.ActEdt.GetKeywords(opt)
        If Not objResult.Status = PromptStatus.OK Then
            Exit Sub
        End If
        ' The chosen keyword is saved only after an OK result and becomes the next default.
        SupExtRegistry.RegPutValue(
            "ToolPac", sRegKey, "DrwMth", objResult.StringResult)

        Using trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim ms As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim check As Entity = objEntRes.ObjectId.GetObject(OpenMode.ForRead)
            ' Starts empty, so an entity matching neither branch yields no triangles.
            Dim vecTrg As New List(Of Triangle)
            If (TypeOf check Is PolyFaceMesh) Then
                Dim polyfacemesh3d As PolyFaceMesh = check
                vecTrg = SupExtMesh.Triangles(polyfacemesh3d)
            ElseIf (TypeOf check Is SubDMesh) Then
                Dim pmsh As SubDMesh = check
                vecTrg = SupExtMesh.Triangles(pmsh)
            End If

            ' Dissolve works in the XY plane. Each triangle becomes a closed three-vertex polyline
            ' from 2D points, the polylines become regions, and the regions are united into one
            ' outline.
            If objResult.StringResult = "Dissolve" Then
                Dim dblStart As Date = Now
                SupExtEditor.EchoString(
                    SupExtEditor.ActEdt, gs_Cmd & "Dissolving Faces, Forming Polyline2D ... ", False)
                ''"DS> Dissolving Faces, Forming Polyline2D ... "
                SupGenSystem.DoEvents()

                '''''--------------------------------------------------------------
                '''''Tạo từng Polyline2d
                Dim colCurves As New DBObjectCollection
                For Each objTri As Triangle In vecTrg
                    ' Capacity is set for the three corners that are added next.
                    Dim objPl As New Polyline(3)                         ''Polyline2d ko cho gắn elev
                    objPl.AddVertexAt(0, SupExtPoint3d.To2D(objTri.PointA), 0.0, 0.0, 0.0)
                    objPl.AddVertexAt(1, SupExtPoint3d.To2D(objTri.PointB), 0.0, 0.0, 0.0)
                    objPl.AddVertexAt(2, SupExtPoint3d.To2D(objTri.PointC), 0.0, 0.0, 0.0)
                    objPl.Closed = True
                    ' The vertices are given as 2D points, so only the projected shape counts; a
                    ' face standing vertical also has zero area here and is dropped.
                    If objPl.Area > 0.0 Then                            ''Bắt lỗi 3 điểm thẳng hàng
                        colCurves.Add(objPl)
                    End If
                Next
                '''''---------------------------------------------------------------------------------------
                Dim colDBObject As DBObjectCollection    '''DBObjectCollection là vecObject
                ' CreateFromCurves returns one region per closed loop it finds, which here means
                ' one per kept triangle.
                colDBObject = Region.CreateFromCurves(colCurves)
                ' The first region collects the union; the others are merged into it one by one.
                Dim objRegion As Region = colDBObject.Item(0)
                Try
                    '''''-----------------------------------------------------------
                    '''''Phân vùng bao quanh đối tượng
                    For i As Integer = 1 To colDBObject.Count - 1
                        ' BoolUnite merges the argument into objRegion and leaves the argument
                        ' empty. It is never added to the database, so it is disposed right away.
                        objRegion.BooleanOperation(
                            BooleanOperationType.BoolUnite, colDBObject.Item(i))
                        colDBObject.Item(i).Dispose()
                    Next
                    '''''-----------------------------------------------------------
                    '''''Vẽ đường bao quanh đối tượng
                    Dim colDBOBe As DBObjectCollection = SupExtRegion.ToPolylines(objRegion)
                    For Each objDBO As DBObject In colDBOBe
                        SupExtEditor.ActSpc.AppendEntity(objDBO)
                        trans.AddNewlyCreatedDBObject(objDBO, True)
                    Next

                Finally
                    ' The region was never added to the database, so it must be disposed here;
                    ' Finally also disposes it when a union or conversion throws.
                    If objRegion IsNot Nothing Then
                        CType(objRegion, IDisposable).Dispose()
                    End If
                End Try
                '''''----------------------------------------------------
                For Each objDBO As DBObject In colCurves
                    objDBO.Dispose()
                Next
                SupExtEditor.EchoString(
                    SupExtEditor.ActEdt, gs_Cmd &
                        "Dissolving Faces, Forming Polyline2D ... " &
                        Now.Subtract(dblStart).TotalSeconds.ToString("0.0000 Seconds"), True)
                ''"DS> Dissolving Faces, Forming Polyline2D ... "
                SupGenSystem.DoEvents()
            Else

                ' True only for "All", so GetEdges receives False when Outer is chosen.
                Dim bAll As Boolean = CType(IIf(objResult.StringResult = "All", True, False), Boolean)
                Dim vecSeg As List(Of Segment) = TriangleList.GetEdges(vecTrg, bAll)

                ' Each edge segment becomes its own Line in model space, with no joining.
                If objResult.StringResult = "All" Then
                    For Each objSeg As Segment In vecSeg
                        SupExtBlockRec.AddLine(ms, objSeg.BegPnt, objSeg.EndPnt)
                    Next
                ElseIf objResult.StringResult = "Outer" Then
                    ' JoinVectors chains the segments into point lists, and only the first chain
                    ' is drawn.
                    Dim vecPnt3d As List(Of Point3d) = SegmentList.JoinVectors(vecSeg).Item(0)
                    ' A flat chain becomes a lightweight polyline; otherwise a 3D polyline keeps
                    ' each vertex's own Z.
                    If SupExtPoint3d.IsFlat(vecPnt3d, -1) Then
                        SupExtBlockRec.AddLwPolyline(ms, vecPnt3d, Nothing)
                    Else
                        SupExtBlockRec.Add3dPolyline(ms, vecPnt3d)
                    End If
                End If
            End If

            trans.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Replaces each selected mesh with closed triangular polylines that take the source's
    ''' properties. The source is erased in the same transaction.
    ''' </summary>
    Public Sub ExplodeMesh()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '''''''---------------------------------------------------------------------------------
        '''''''Select entity Mesh
        '''''''------------------------------------------------------------------------------------
        Dim objFil As SelectionFilter
        Dim colFil As New List(Of TypedValue)
        With colFil
            ' Filters on DXF type name; "POLYLINE" also matches plain 2D and 3D polylines, which
            ' match neither branch, give no triangles and are left in place.
            Dim objTyp1 As New TypedValue(System.Convert.ToInt32(DxfCode.Start), "MESH,POLYLINE")
            .Add(objTyp1)
        End With
        ' The typed values are packed into the filter, so the selection only accepts the DXF types
        ' named above.
        objFil = New SelectionFilter(colFil.ToArray)
        '''''---------------------------------------------
        Dim objEntRes As PromptSelectionResult = _
            SupExtEditor.ActEdt.GetSelection(objFil)
        '''''---------------------------------------------------------------------------------
        If Not objEntRes.Status = PromptStatus.OK Then
            Exit Sub
        End If
        Dim dblStart As Date = Now
        SupExtEditor.EchoString(
            SupExtEditor.ActEdt, gs_Cmd & "Exploding Mesh to 3dFaces ... ", False)       ''"DS> Exploding Mesh to 3dFaces ... "
        SupGenSystem.DoEvents()
        Using trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Each selected entity is handled on its own; one that gives no triangles adds nothing
            ' and is not erased.
            For Each objID As ObjectId In objEntRes.Value.GetObjectIds
                ' Opened for write so it can be erased. The last argument forces the open on a
                ' locked layer, so meshes there are still exploded.
                Dim objEnt As Entity = objID.GetObject(OpenMode.ForWrite, False, True)
                Dim vecTri As New List(Of Triangle)
                If (TypeOf objEnt Is PolyFaceMesh) Then
                    Dim polyfacemesh3d As PolyFaceMesh = objEnt
                    vecTri = SupExtMesh.Triangles(polyfacemesh3d)
                ElseIf (TypeOf objEnt Is SubDMesh) Then
                    Dim pmsh As SubDMesh = objEnt
                    vecTri = SupExtMesh.Triangles(pmsh)
                End If
                For Each objTri As Triangle In vecTri
                    Dim objPl3d As New Polyline(3)
                    ' Defaults are set first and then overwritten by SetPropertiesFrom, so each
                    ' piece takes the source's layer, colour and linetype rather than the current
                    ' ones.
                    objPl3d.SetDatabaseDefaults()
                    objPl3d.AddVertexAt(0, SupExtPoint3d.To2D(objTri.PointA), 0.0, 0.0, 0.0)
                    objPl3d.AddVertexAt(1, SupExtPoint3d.To2D(objTri.PointB), 0.0, 0.0, 0.0)
                    objPl3d.AddVertexAt(2, SupExtPoint3d.To2D(objTri.PointC), 0.0, 0.0, 0.0)
                    objPl3d.SetPropertiesFrom(objEnt)
                    objPl3d.Closed = True
                    ' Zero-area pieces, such as collinear or edge-on faces, are never appended.
                    If objPl3d.Area > 0.0 Then
                        ' Pieces go into the active space, not necessarily the space that owns the
                        ' source.
                        SupExtEditor.ActSpc.AppendEntity(objPl3d)
                        trans.AddNewlyCreatedDBObject(objPl3d, True)
                    End If
                Next
                ' The source is erased after its faces are added, in the same transaction, so a
                ' failure leaves it in place. A mesh that gives no triangles is kept.
                If vecTri.Count > 0 Then
                    objEnt.Erase()
                End If
            Next
            trans.Commit()
        End Using
        SupExtEditor.EchoString(
            SupExtEditor.ActEdt, gs_Cmd &
                "Exploding Mesh to 3dFaces ... " &
                Now.Subtract(dblStart).TotalSeconds.ToString("0.0000 Seconds"), True)      ''"DS> Exploding Mesh to 3dFaces ... "
        SupGenSystem.DoEvents()

    End Sub

    ''' <summary>
    ''' Reads a mesh file and adds it to model space as one SubDMesh. Faces are then coloured from
    ''' the file's materials when there is more than one.
    ''' </summary>
    Public Sub ImportMesh()        '''"ImportMesh" 

        '''----------------------------------------------------------------------------------
        Using objDialog As New OpenFileDialog
            objDialog.Filter = SupExtStrings.ExtFilters(MeshSupport.MesImportFilters())
            objDialog.Title = "Select Mesh Object File"                     '''"DS> Select Mesh Object File"
            If objDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                '''----------------------------------------------------------------------------------
                Dim objCldFil As New MeshFile
                objCldFil.Import(objDialog.FileName)
                '''----------------------------------------------------------------------------------
                If objCldFil.IsValid Then
                    Dim dblStart As Date = Now
                    SupExtEditor.EchoString(
                        SupExtEditor.ActEdt, gs_Cmd & "Importing Mesh Object ... ", False)             ''"DS> Importing Mesh Object ... "
                    SupGenSystem.DoEvents()

                    Using trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim objMS As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                        Dim objCol As List(Of Point3d) = objCldFil.Points
                        Dim vecMes As List(Of MeshSupport.MesTriangle) = objCldFil.Triangles
                        Dim dicMat As Dictionary(Of String, String) = objCldFil.Materials

                        ' The progress bar counts one step per triangle of the face loop below.
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Progress", vecMes.Count)

                        ' Despite its name this is the SubDMesh face array. Each face is written
                        ' as its vertex count followed by that many indices into Points; triangles
                        ' (0,1,2) and (2,1,3) give 3,0,1,2,3,2,1,3.
                        Dim intColor As New Teigha.Geometry.Int32Collection
                        For Each objMes3 As MeshSupport.MesTriangle In vecMes
                            intColor.Add(3)
                            intColor.Add(CType(objMes3.Id1, Integer))
                            intColor.Add(CType(objMes3.Id2, Integer))
                            ' The indices must refer to positions in the Points list, because that
                            ' list becomes the vertex array in the same order.
                            intColor.Add(CType(objMes3.Id3, Integer))

                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                        Dim objSub As New SubDMesh
                        objSub.SetDatabaseDefaults()
                        ' Smoothing level 0 keeps the faces exactly as read, with no subdivision.
                        objSub.SetSubDMesh(SupExtPntCollection.ToCollection(objCol), intColor, 0)
                        objMS.AppendEntity(objSub)
                        trans.AddNewlyCreatedDBObject(objSub, True)

                        ' With one or no material entries, every face keeps the mesh's default
                        ' colour.
                        If dicMat.Count > 1 Then
                            ' The face index follows the order in which triangles were written to
                            ' the face array, so the n-th triangle here is face n of the mesh.
                            Dim int_Ind As Integer = 0
                            For Each objMes3 As MeshSupport.MesTriangle In vecMes
                                If objMes3.Mat.Equals("EMPTY") Then
                                Else
                                    ' Every material name other than "EMPTY" must be a key of
                                    ' Materials; the dictionary indexer throws for a missing key,
                                    ' and the transaction is then aborted.
                                    Dim str_Hex As String = dicMat(objMes3.Mat)
                                    Dim obj_Sid As New SubentityId(SubentityType.Face, New System.IntPtr(int_Ind))
                                    objSub.SetSubentColor(obj_Sid, SupExtColorAcd.String2Color(str_Hex))
                                End If
                                ' Incremented for EMPTY faces too, so later indices stay aligned
                                ' with their faces.
                                int_Ind += 1
                            Next
                        End If

                        ' The mesh and its face colours become permanent together; an exception
                        ' before this leaves nothing behind.
                        trans.Commit()
                    End Using
                    SupExtEditor.EchoString(
                        SupExtEditor.ActEdt, gs_Cmd &
                            "Importing Mesh Object ... " &
                            Now.Subtract(dblStart).TotalSeconds.ToString("0.0000 Seconds"), True)     ''"DS> Importing Mesh Object ... "
                    SupGenSystem.DoEvents()
                End If
                objCldFil = Nothing
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Shows statistics for a PolyFaceMesh or PolygonMesh. Its triangles are summarised by
    ''' TriangleList.Statistics into name/value pairs, which are passed on through a temporary
    ''' DataGridView.
    ''' </summary>
    Public Sub Statistics()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim sRegKey As String = "SurDrwEdg"                               '''Tag para Registry

        '''''''-----------------------------------------------------------------------------------------
        '''''''Người dùng Select entity
        '''''''-----------------------------------------------------------------------------------------
        Dim objEntOpt As New PromptEntityOptions(vbLf & gs_Cmd & _
            "Select Mesh Object:")                  ''"\nDS> Select Mesh Object:"
        objEntOpt.SetRejectMessage(vbLf & gs_Cmd & _
            "Selection Error !")                    ''"\nDS> Selection Error !"
        '''''--------------------------------------------------------------
        objEntOpt.AddAllowedClass(GetType(PolyFaceMesh), True)
        ' Unlike Edges, a SubDMesh is not accepted here; PolygonMesh is accepted instead.
        objEntOpt.AddAllowedClass(GetType(PolygonMesh), True)
        '''''--------------------------------------------------------------
        Dim objEntRes As PromptEntityResult =
            SupExtEditor.ActEdt.GetEntity(objEntOpt)
        '''''----------------------------------------------------------------
        If Not objEntRes.Status = PromptStatus.OK Then
            Exit Sub
        End If

        Using trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim objEnt As Entity = objEntRes.ObjectId.GetObject(OpenMode.ForRead)
            Dim vecTrg As New List(Of Triangle)
            If (TypeOf objEnt Is PolyFaceMesh) Then
                Dim objPfMesh As PolyFaceMesh = objEnt
                vecTrg = SupExtMesh.Triangles(objPfMesh)
            ElseIf (TypeOf objEnt Is PolygonMesh) Then
                Dim objMesh As PolygonMesh = objEnt
                vecTrg = SupExtMesh.Triangles(objMesh)
            End If
            Dim dicKeyVal As Dictionary(Of String, String) = TriangleList.Statistics(vecTrg)
            ' The grid is never shown as a form. It only carries the values to PromptOutput and is
            ' disposed at End Using.
            Using objDGV As New Windows.Forms.DataGridView
                SupExtDataGrid.FillFromDictionary(objDGV, dicKeyVal)
                SupExtDataGrid.PromptOutput(objDGV)
            End Using

            ' Nothing was written, so the commit only ends the read-only transaction.
            trans.Commit()

        End Using

    End Sub

End Module
