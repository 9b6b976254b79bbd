' Adds AutoCAD commands that work on mesh entities. They draw contour lines or edge outlines from
' a mesh, flatten meshes into closed triangle polylines, import a mesh file as a SubDMesh, convert
' mesh files between formats, and show triangle statistics. Each drawing command first turns the
' picked entity into a list of Triangle through a Triangles overload that matches its type. It
' then adds new entities inside one transaction on the active database and commits once at the
' end. The contour interval and the edge mode are saved in the registry under "ToolPac", so the
' next run offers the previous answer as its default.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application


Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports System.IO


Friend Module MesCmdUtils

    ''' <summary>
    ''' Gets its result in two stages. First, each triangle of the picked SubDMesh returns its own
    ''' contour segments for the interval, and each segment is added as a separate Line. Second,
    ''' once the transaction has committed, the new lines are selected and a scripted PEDIT joins
    ''' them into polylines.
    ''' </summary>
    <CommandMethod("SurDrwCon")> Public Sub Contour()

        SupExtEditor.SetCommandHelp(ActEdt, "")

        Const secReg As String = "SurDrwCon"

        Dim prpMeshOpt As New PromptEntityOptions(vbLf & "DS> Select Mesh Object:")
        prpMeshOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        prpMeshOpt.AddAllowedClass(GetType(SubDMesh), True)
        Dim prrMeshRes As PromptEntityResult = ActEdt.GetEntity(prpMeshOpt)

        If prrMeshRes.Status <> PromptStatus.OK Then Exit Sub

        Dim prpContInt As New PromptDoubleOptions(vbNewLine & "DS> Contour Interval:")
        ' Only a strictly positive interval is accepted. Pressing Enter returns the default, which
        ' is read from the registry with 1.0 as the fallback when nothing has been stored yet.
        prpContInt.AllowZero = False
        prpContInt.AllowNegative = False
        prpContInt.AllowNone = True
        prpContInt.UseDefaultValue = True
        prpContInt.DefaultValue = RegGetValue("ToolPac", secReg, "ConInt", 1.0#)
        Dim prrContInt As PromptDoubleResult = ActEdt.GetDouble(prpContInt)

        If prrContInt.Status <> PromptStatus.OK Then Exit Sub

        Dim lstObjId As New List(Of ObjectId)

        ' The value is stored before any drawing starts, so the next run offers it as the default
        ' even if the drawing step fails.
        RegPutValue("ToolPac", secReg, "ConInt", prrContInt.Value)

        Using trnTrans As Transaction = ActDbs.TransactionManager.StartTransaction()

            Dim bltRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            Dim objId As ObjectId = prrMeshRes.ObjectId

            Dim sdmMesh As SubDMesh = objId.GetObject(OpenMode.ForRead)

            Dim lstTri As List(Of Triangle) = Triangles(sdmMesh)

            For Each tri As Triangle In lstTri

                Dim lstSeg As List(Of Segment) = tri.Contours(prrContInt.Value)
                For Each Seg As Segment In lstSeg
                    Dim ln As Line = AddLine(bltRec, Seg.BegPnt, Seg.EndPnt)
                    ' The ids are collected so that the same lines can be handed to PEDIT once the
                    ' transaction is done.
                    lstObjId.Add(ln.ObjectId)
                Next

            Next

            ' The commit has to happen before the selection and PEDIT below, so that the command
            ' sees the new lines in the database.
            trnTrans.Commit()

        End Using

        ' Making the new lines the current selection lets the "_P" answer in the PEDIT script
        ' below pick up exactly these lines.
        SetSelection(ActEdt, lstObjId)

        ' Both system variables are read here so they can be restored after the scripted command.
        ' They are set to 0 only while PEDIT runs, and CMDECHO at 0 keeps the scripted prompts out
        ' of the command line.
        Dim shrOld As Int16 = AcadApp.GetSystemVariable("DRAWORDERCTL")

        Dim shrEcho As Int16 = AcadApp.GetSystemVariable("CMDECHO")

        AcadApp.SetSystemVariable("CMDECHO", 0)
        AcadApp.SetSystemVariable("DRAWORDERCTL", 0)

        Using dreCom As New ResultBuffer()

            ' The script is sent to PEDIT as string tokens in this order: Multiple, Previous
            ' selection, end of selection, Yes to turn lines into polylines, Join, accept the
            ' default join distance, then finish. Adding, removing or reordering tokens shifts
            ' every answer that follows it.
            dreCom.Add(New TypedValue(5005, "_PEDIT"))
            dreCom.Add(New TypedValue(5005, "_M"))
            dreCom.Add(New TypedValue(5005, "_P"))
            dreCom.Add(New TypedValue(5005, ""))
            dreCom.Add(New TypedValue(5005, "_Y"))
            dreCom.Add(New TypedValue(5005, "_J"))
            dreCom.Add(New TypedValue(5005, ""))
            dreCom.Add(New TypedValue(5005, ""))

            RunCommand(dreCom)

        End Using

        AcadApp.SetSystemVariable("DRAWORDERCTL", shrOld)
        AcadApp.SetSystemVariable("CMDECHO", shrEcho)

    End Sub

    ''' <summary>
    ''' Shows an open dialog and then a save dialog, and returns if either one is cancelled. The
    ''' input is loaded into a MeshFile, and it is written to the chosen output only when IsValid is
    ''' true. The elapsed time is echoed either way.
    ''' </summary>
    <CommandMethod("Convert")> Public Sub ConvertFile()

        Using dlgOpen As New OpenFileDialog()

            Dim astImp As String() = MeshSupport.MesImportFilters()

            dlgOpen.Filter = ExtFilters(astImp)
            dlgOpen.Title = "Load Cloud File"

            Dim dlgRes As DialogResult = dlgOpen.ShowDialog()

            If dlgRes <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            Using dlgSave As New SaveFileDialog()

                Dim astExp As String() = MeshSupport.MesExportFilters()

                dlgSave.Filter = ExtFilters(astExp)
                dlgSave.Title = "Save Mesh Object File"

                dlgRes = dlgSave.ShowDialog()

                If dlgRes <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                Dim datNow As Date = Now

                Dim strTmp As String = Path.GetTempFileName()

                EchoString(ActEdt, "DS> Converting Mesh Object File ... ", False)

                SupGenSystem.DoEvents()

                Dim objMesFil As New MeshFile

                objMesFil.Import(dlgOpen.FileName)

                If objMesFil.IsValid Then

                    Dim intExp As Integer = 0

                    ' The export option is derived from the output file name and passed straight
                    ' to Export, so the format follows the name the user chose.
                    intExp = MeshSupport.MesOutputOption(dlgSave.FileName)

                    objMesFil.Export(dlgSave.FileName, intExp)

                End If

                objMesFil = Nothing

                File.Delete(strTmp)

                EchoString(ActEdt, "DS> Converting Mesh Object File ... " & Now.Subtract(datNow).TotalSeconds.ToString("0.0000 Seconds"), True)

                SupGenSystem.DoEvents()

            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Accepts a PolyFaceMesh or a SubDMesh and draws its edges in one of three modes. "All" adds
    ''' every edge as a Line, "Dissolve" merges the triangles in plan into outline polylines, and
    ''' "Outer" draws one joined outline.
    ''' </summary>
    <CommandMethod("SurDrwEdg")> Public Sub Edges()

        SupExtEditor.SetCommandHelp(ActEdt, "")

        Const secReg As String = "SurDrwEdg"

        Dim prpMeshOpt As New PromptEntityOptions(vbLf & "DS> Select Mesh Object:")
        prpMeshOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        prpMeshOpt.AddAllowedClass(GetType(PolyFaceMesh), True)
        prpMeshOpt.AddAllowedClass(GetType(SubDMesh), True)
        Dim prrMeshRes As PromptEntityResult = ActEdt.GetEntity(prpMeshOpt)

        If prrMeshRes.Status <> PromptStatus.OK Then Exit Sub

        Dim prpDrwMthd As New PromptKeywordOptions(vbNewLine & "DS> Draw Edges:")
        prpDrwMthd.Keywords.Add("All")
        prpDrwMthd.Keywords.Add("Dissolve")
        prpDrwMthd.Keywords.Add("Outer")
        ' The last keyword used is remembered, and "Outer" is the default on the first run.
        prpDrwMthd.Keywords.Default = RegGetValue("ToolPac", secReg, "DrwMth", "Outer")

        Dim prrDrwMthd As PromptResult = ActEdt.GetKeywords(prpDrwMthd)

        If prrDrwMthd.Status <> PromptStatus.OK Then Exit Sub

        RegPutValue("ToolPac", secReg, "DrwMth", prrDrwMthd.StringResult)

        Using trnTrans As Transaction = ActDbs.TransactionManager.StartTransaction()

            Dim bltRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            Dim entMesh As Entity = prrMeshRes.ObjectId.GetObject(OpenMode.ForWrite)

            Dim lstTri As New List(Of Triangle)

            ' The selection filter allows only these two classes, so one of the branches always
            ' fills the list.
            If TypeOf (entMesh) Is PolyFaceMesh Then

                Dim pfmPolF As PolyFaceMesh = entMesh
                lstTri = Triangles(pfmPolF)

            ElseIf TypeOf (entMesh) Is SubDMesh Then

                Dim sdmSubD As SubDMesh = entMesh
                lstTri = Triangles(sdmSubD)

            End If

            Select Case prrDrwMthd.StringResult

                ' Each triangle is projected to the XY plane as a closed three-vertex polyline.
                ' Triangles with zero area in plan are skipped, and the rest become regions.
                Case "Dissolve"

                    ' DISOLVER DUAS FACES DE UM MESMO PLANO

                    Dim datNow As Date = Now

                    EchoString(ActEdt, "DS> Dissolving Faces, Forming Polyline2D ... ", False)

                    SupGenSystem.DoEvents()

                    Dim bocBndCo As New DBObjectCollection()

                    For Each lgTri As Triangle In lstTri

                        Dim plnTri As New Polyline(3)
                        plnTri.AddVertexAt(0, lgTri.PointA.To2D, 0.0#, 0.0#, 0.0#)
                        plnTri.AddVertexAt(1, lgTri.PointB.To2D, 0.0#, 0.0#, 0.0#)
                        plnTri.AddVertexAt(2, lgTri.PointC.To2D, 0.0#, 0.0#, 0.0#)
                        plnTri.Closed = True

                        If plnTri.Area > 0.0# Then
                            bocBndCo.Add(plnTri)
                        End If

                    Next

                    Dim bocRegio As DBObjectCollection = Region.CreateFromCurves(bocBndCo)

                    ' The first region is the seed, and every other region is united into it. A
                    ' region that has been united is disposed at once because it is never added to
                    ' the database. The merged region is then split into polylines by ToPolylines
                    ' and appended to ActSpc.
                    Using regOutM As Region = bocRegio(0)

                        For lgInd As Integer = 1 To bocRegio.Count - 1

                            regOutM.BooleanOperation(BooleanOperationType.BoolUnite, bocRegio(lgInd))
                            bocRegio(lgInd).Dispose()

                        Next

                        Dim bocPecas As DBObjectCollection = regOutM.ToPolylines()

                        For Each plnBO As DBObject In bocPecas
                            ActSpc.AppendEntity(plnBO)
                            trnTrans.AddNewlyCreatedDBObject(plnBO, True)
                        Next

                    End Using

                    ' The boundary polylines only fed CreateFromCurves and were never added to the
                    ' database, so they are disposed here.
                    For Each plnBo As DBObject In bocBndCo
                        plnBo.Dispose()
                    Next

                    EchoString(ActEdt, "DS> Dissolving Faces, Forming Polyline2D ... " & Now.Subtract(datNow).TotalSeconds.ToString("0.0000 Seconds"), True)

                    SupGenSystem.DoEvents()

                Case Else

                    ' The flag is True only for "All", and it is passed to GetEdges as its second
                    ' argument. For "Outer" it is False.
                    Dim hstTri As Boolean = IIf(prrDrwMthd.StringResult = "All", True, False)

                    Dim lstSeg As List(Of Segment) = TriangleList.GetEdges(lstTri, hstTri)

                    If prrDrwMthd.StringResult = "All" Then

                        For Each seg As Segment In lstSeg

                            AddLine(bltRec, seg.BegPnt, seg.EndPnt)

                        Next

                    ElseIf prrDrwMthd.StringResult = "Outer" Then

                        ' The segments are chained into point lists, and only the first chain is
                        ' drawn. A chain for which IsFlat(-1) holds becomes a lightweight
                        ' polyline, and any other becomes a 3D polyline.
                        Dim lstPnt As List(Of Point3d) = SegmentList.JoinVectors(lstSeg)(0)

                        If lstPnt.IsFlat(-1) Then
                            AddLwPolyline(bltRec, lstPnt, Nothing)
                        Else
                            Add3dPolyline(bltRec, lstPnt)
                        End If


                    End If

            End Select

            trnTrans.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Replaces each selected mesh with closed 2D polylines, one for each triangle whose area in
    ''' plan is greater than zero. Each new polyline copies the mesh's entity properties, and the
    ''' source mesh is erased afterwards.
    ''' </summary>
    <CommandMethod("MshDwgExp")> Public Sub ExplodeMesh()

        SupExtEditor.SetCommandHelp(ActEdt, "")

        Dim lstFtr As New List(Of TypedValue)

        ' The comma-separated filter matches either type name. A POLYLINE that is not a
        ' PolyFaceMesh reaches the Continue For below and is left untouched.
        lstFtr.Add(New TypedValue(DxfCode.Start, "MESH,POLYLINE"))

        Dim sftSpo As New SelectionFilter(lstFtr.ToArray())
        Dim prsSpo As PromptSelectionResult = ActEdt.GetSelection(sftSpo)

        If prsSpo.Status <> PromptStatus.OK Then Exit Sub

        Dim datNow As Date = Now

        EchoString(ActEdt, "DS> Exploding Mesh to 3dFaces ... ", False)

        SupGenSystem.DoEvents()

        Using trnTrans As Transaction = ActDbs.TransactionManager.StartTransaction()

            For Each oID As ObjectId In prsSpo.Value.GetObjectIds()

                ' The third argument forces open objects on locked layers, so meshes on those
                ' layers can still be read and erased.
                Dim entMsh As Entity = oID.GetObject(OpenMode.ForWrite, False, True)

                Dim lstTri As New List(Of Triangle)

                If TypeOf (entMsh) Is PolyFaceMesh Then

                    Dim pfmPolF As PolyFaceMesh = entMsh
                    lstTri = Triangles(pfmPolF)

                ElseIf TypeOf (entMsh) Is SubDMesh Then

                    Dim sdmSubD As SubDMesh = entMsh
                    lstTri = Triangles(sdmSubD)

                Else

                    Continue For

                End If

                For Each lgTri As Triangle In lstTri

                    Dim plnTri As New Polyline(3)
                    plnTri.SetDatabaseDefaults()

                    plnTri.AddVertexAt(0, lgTri.PointA.To2D, 0.0#, 0.0#, 0.0#)
                    plnTri.AddVertexAt(1, lgTri.PointB.To2D, 0.0#, 0.0#, 0.0#)
                    plnTri.AddVertexAt(2, lgTri.PointC.To2D, 0.0#, 0.0#, 0.0#)

                    plnTri.SetPropertiesFrom(entMsh)

                    plnTri.Closed = True

                    If plnTri.Area > 0.0# Then
                        ActSpc.AppendEntity(plnTri)
                        trnTrans.AddNewlyCreatedDBObject(plnTri, True)
                    End If

                Next

                ' The mesh is erased even when all of its triangles were skipped for having zero
                ' area.
                entMsh.Erase()

            Next

            trnTrans.Commit()

        End Using

        EchoString(ActEdt, "DS> Exploding Mesh to 3dFaces ... " & Now.Subtract(datNow).TotalSeconds.ToString("0.0000 Seconds"), True)

        SupGenSystem.DoEvents()

    End Sub

    ''' <summary>
    ''' Reads a mesh file and builds one SubDMesh from its points and triangles with smoothing level
    ''' 0. When the file defines more than one material, faces are then colored from their
    ''' materials.
    ''' </summary>
    <CommandMethod("ImportMesh")> Public Sub ImportMesh()

        Using dlgOpen As New OpenFileDialog()

            Dim astImp As String() = MeshSupport.MesImportFilters()

            dlgOpen.Filter = ExtFilters(astImp)
            dlgOpen.Title = "Select Mesh Object File"

            Dim dlgRes As DialogResult = dlgOpen.ShowDialog()

            If dlgRes <> DialogResult.OK Then Exit Sub

            Dim objMeFi As New MeshFile
            objMeFi.Import(dlgOpen.FileName)

            If objMeFi.IsValid Then

                Dim datBeg As Date = Now

                EchoString(ActEdt, "DS> Importing Mesh Object ... ", False)

                SupGenSystem.DoEvents()

                Using trnTrans As Transaction = ActDbs.TransactionManager.StartTransaction()

                    Dim bltRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                    Dim lstPnt As List(Of Point3d) = objMeFi.Points
                    Dim lstTri As List(Of MeshSupport.MesTriangle) = objMeFi.Triangles
                    Dim dicMat As Dictionary(Of String, String) = objMeFi.Materials

                    ' The progress bar counts triangles while the face list is built, not while
                    ' the mesh is created.
                    ProgressInit(ActEdt, "Progress", lstTri.Count)

                    Dim nt3fCol As New Int32Collection()

                    For Each lgTri As MeshSupport.MesTriangle In lstTri

                        ' Each face takes four entries: its vertex count 3 and then three point
                        ' indices. A triangle on points 4, 7, 9 adds 3, 4, 7, 9.
                        nt3fCol.Add(3)

                        nt3fCol.Add(CInt(lgTri.Id1))
                        nt3fCol.Add(CInt(lgTri.Id2))
                        nt3fCol.Add(CInt(lgTri.Id3))

                        ProgressBump(ActEdt)

                    Next

                    ProgressStop(ActEdt)

                    Dim sdmSubD As New SubDMesh()
                    sdmSubD.SetDatabaseDefaults()

                    sdmSubD.SetSubDMesh(SupExtPntCollection.ToCollection(lstPnt), nt3fCol, 0)

                    bltRec.AppendEntity(sdmSubD)

                    trnTrans.AddNewlyCreatedDBObject(sdmSubD, True)

                    If dicMat.Count > 1 Then

                        ' Faces are added in the same order as lstTri, so this counter equals the
                        ' face subentity index. It still increases for "EMPTY" triangles so that
                        ' the faces after them keep the right index.
                        Dim lgFac As Integer = 0

                        For Each lgTri As MeshSupport.MesTriangle In lstTri

                            If Not lgTri.Mat.Equals("EMPTY") Then

                                ' The material key maps to a color string, which String2Color
                                ' turns into the face color.
                                Dim strMat As String = dicMat(lgTri.Mat)

                                Dim sutId As New SubentityId(SubentityType.Face, New System.IntPtr(lgFac))

                                sdmSubD.SetSubentColor(sutId, String2Color(strMat))

                            End If

                            lgFac += 1

                        Next

                    End If

                    trnTrans.Commit()

                End Using

                EchoString(ActEdt, "DS> Importing Mesh Object ... " & Now.Subtract(datBeg).TotalSeconds.ToString("0.0000 Seconds"), True)

                SupGenSystem.DoEvents()

            End If

            objMeFi = Nothing

        End Using

    End Sub

    ''' <summary>
    ''' Accepts a PolyFaceMesh or a PolygonMesh, computes statistics over its triangles, and shows
    ''' the resulting name and value pairs in a grid through PromptOutput.
    ''' </summary>
    <CommandMethod("SdmStats")> Public Sub Statistics()

        SupExtEditor.SetCommandHelp(ActEdt, "")

        Const secReg As String = "SurDrwEdg"

        Dim prpMeshOpt As New PromptEntityOptions(vbLf & "DS> Select Mesh Object:")
        prpMeshOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        prpMeshOpt.AddAllowedClass(GetType(PolyFaceMesh), True)
        prpMeshOpt.AddAllowedClass(GetType(PolygonMesh), True)
        Dim prrMeshRes As PromptEntityResult = ActEdt.GetEntity(prpMeshOpt)

        If prrMeshRes.Status <> PromptStatus.OK Then Exit Sub

        Using trnTrans As Transaction = ActDbs.TransactionManager.StartTransaction()

            Dim entMesh As Entity = prrMeshRes.ObjectId.GetObject(OpenMode.ForRead)

            Dim lstTri As List(Of Triangle)

            If TypeOf (entMesh) Is PolyFaceMesh Then
                Dim pfmPolF As PolyFaceMesh = entMesh
                lstTri = Triangles(pfmPolF)
            Else
                Dim lgMesh As PolygonMesh = entMesh
                lstTri = Triangles(lgMesh)
            End If

            Dim dicStat As Dictionary(Of String, String) = TriangleList.Statistics(lstTri)

            Using dgvStat As New DataGridView

                FillFromDictionary(dgvStat, dicStat)

                PromptOutput(dgvStat)

            End Using

            trnTrans.Commit()

        End Using

    End Sub

End Module
