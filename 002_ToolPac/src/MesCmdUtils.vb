Imports ToolPac.SupExtDataGrid
Imports ToolPac.SupExtStrings
Imports ToolPac.SupExtEditor
Imports ToolPac.SupExtRegistry
Imports ToolPac.SupExtDatabase
Imports ToolPac.SupExtMesh
Imports ToolPac.SupExtBlockRec
Imports ToolPac.SupExtPoint3d
Imports ToolPac.SupExtPntCollection
Imports ToolPac.SupExtColorAcd
Imports ToolPac.SupExtRegion

Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.Geometry

Imports IntelliCAD
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput

Module MesCmdUtils
'------------------------------------------------------------------

Public Sub Contour()
  SetCommandHelp(ActEdt(),"")                                         '--- Set Command line Help Message
  Dim cToolName As String = "SurDrwCon"                               '--- Tool Registry Key
  Dim oSelPtn As New PromptEntityOptions(vbLf & "DS> Select Mesh Object:") '--- Prepare Selection Options object with Selection Text
  Dim oSelRes As PromptEntityResult                                   '--- Create Selection Result object
  oSelPtn.SetRejectMessage(vbLf & "DS> Selection Error !")            '--- Set Rejection Text
  ' exactMatch True accepts SubDMesh itself and rejects derived classes.
  oSelPtn.AddAllowedClass(GetType(SubDMesh),True)                     '--- Add allowed Classes
  oSelRes = ActEdt.GetEntity(oSelPtn)
  If oSelRes.Status <> PromptStatus.OK Then Exit Sub                  '--- Escape Selected or Selection failed
  Dim oConPtn As New PromptDoubleOptions(vbCrLf &  "DS> Contour Interval:")   '--- Prepare Prompt object
  ' The interval must be strictly positive, since zero and negative answers are refused at the
  ' prompt.
  oConPtn.AllowZero = False                                           '--- dont allow Zero as answer
  oConPtn.AllowNegative = False                                       '--- dont allow Negative as answer
  oConPtn.AllowNone = True                                            '--- allow None as answer
  ' The last used interval is the default. It is 1.0 when nothing has been stored yet.
  oConPtn.DefaultValue = RegGetValue("ToolPac", cToolName,"ConInt",1.0)     '--- Read Default value from Registry
  Dim oConRes As PromptDoubleResult = ActEdt.GetDouble(oConPtn)       '--- Prompt for input Value
  If oConRes.Status <> PromptStatus.OK Then Exit Sub                  '--- Escape Selected or Input failed
  '--- has Control to proceed
  Dim oConIDs As New List(Of ObjectId)                                '--- List of Line object Ids
  ' The interval is saved before drawing, so it is remembered even if drawing fails later.
  RegPutValue("ToolPac", cToolName,"ConInt",oConRes.Value)            '--- Save as Default Value
  Using oTrn As Transaction = ActDbs.TransactionManager.StartTransaction '--- start the transaction
    Dim oBlkRec As BlockTableRecord = ModelSpace(ActDbs,OpenMode.ForWrite) '--- BlockTableRecord object
    Dim oSfgId As ObjectId = oSelRes.ObjectId                        '--- Get Selected Objects Id
    ' Contour accepts only SubDMesh, so the cast cannot fail here.
    Dim aTris As List(Of Triangle) = Triangles(CType(oSfgId.GetObject(OpenMode.ForRead), SubDMesh))     '--- Get the Triangles
    Dim oLin As Line
    For Each oTri As Triangle In aTris
      ' Each triangle is contoured on its own, so contours come out as separate lines per
      ' triangle, not as joined polylines.
      Dim aStrs As List(Of Segment) = oTri.Contours(oConRes.Value)            '--- Gets Contour Lines
      For Each oStr As Segment In aStrs
        oLin = AddLine(oBlkRec,oStr.BegPnt,oStr.EndPnt)               '--- Add the Line
        oConIDs.Add(oLin.ObjectId)
      Next
    Next
    oTrn.Commit()                                                     '--- Commit Transacion
  End Using                                                           '--- End the Transaction
  '--- all Done
End Sub

'------------------------------------------------------------------

'------------------------------------------------------------------
Public Sub ConvertFile()
  Using oOpnDlg As New Windows.Forms.OpenFileDialog                   '---- to open file
    oOpnDlg.Filter = ExtFilters(MeshSupport.MesImportFilters())       '---- Get Filters
    oOpnDlg.Title = "Load Cloud File"                                 '---- Set Title
    If oOpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then        '---- Get Dialog Result
      Using oSavDlg As New Windows.Forms.SaveFileDialog               '---- to save file
        oSavDlg.Filter = ExtFilters(MeshSupport.MesExportFilters())   '---- Get Filters
        oSavDlg.Title = "Save Mesh Object File"                       '---- Set Title
        If oSavDlg.ShowDialog = Windows.Forms.DialogResult.OK Then    '---- Show Dialog
          '---- Dialog OK
          Dim dStartTime As Date = Now                                  '---- Save Start Time
          Dim sTempFile As String = System.IO.Path.GetTempFileName()    '---- Get a Temporary File

          EchoString(ActEdt, "DS> Converting Mesh Object File ... ",False)                '---- Echo to user
          ' This lets the echoed message appear before the possibly long import blocks the
          ' command.
          SupGenSystem.DoEvents                                         '---- Give Control to System
          Dim oMshFil As New MeshFile                                   '---- Create Mesh File
          oMshFil.Import(oOpnDlg.FileName)                              '---- load The selected File to a MeshFile
          ' Nothing is written when the import is not valid. The elapsed time is still echoed.
          If oMshFil.IsValid Then                                       '---- Success to Import Mesh File
            Dim iOp As Integer = 0
            ' The export option is derived from the chosen save file name.
            iOp = MeshSupport.MesOutputOption(oSavDlg.FileName)
            oMshFil.Export(oSavDlg.FileName, iOp)              '---- Export Mesh file
          End If                                                        '---- End if Mesh File is valid
          oMshFil = Nothing                                             '---- Destroy Mesh File Object
          System.IO.File.Delete(sTempFile)                              '---- Remove the Temporary File
          ' Elapsed seconds are shown with four decimals. For example, 2.5 seconds prints as
          ' "2.5000 Seconds".
          EchoString(ActEdt, "DS> Converting Mesh Object File ... " & Now.Subtract(dStartTime).TotalSeconds.ToString("0.0000 Seconds"),True) '---- Echo to user
          SupGenSystem.DoEvents
        End If
      End Using
    End If
  End Using
End Sub

'------------------------------------------------------------------

'------------------------------------------------------------------
Public Sub Edges()
  SetCommandHelp(ActEdt(),"")                                         '--- Set Command line Help Message
  Dim cToolName As String = "SurDrwEdg"                               '--- Tool Registry Key
  Dim oSelPtn As New PromptEntityOptions(vbLf & "DS> Select Mesh Object:") '--- Prepare Selection Options object with Selection Text
  Dim oSelRes As PromptEntityResult                                   '--- Create Selection Result object
  oSelPtn.SetRejectMessage(vbLf & "DS> Selection Error !")            '--- Set Rejection Text
  ' Both mesh kinds are accepted. The matching Triangles overload is picked by the type checks
  ' below.
  oSelPtn.AddAllowedClass(GetType(PolyFaceMesh),True)                 '--- Add allowed Classes
  oSelPtn.AddAllowedClass(GetType(SubDMesh),True)                     '--- Add allowed Classes
  oSelRes = ActEdt.GetEntity(oSelPtn)
  If oSelRes.Status <> PromptStatus.OK Then Exit Sub                  '--- Escape Selected or Selection failed
  '--- has Control to proceed
  Dim oModPtn As New PromptKeywordOptions(vbCrLf &  "DS> Draw Edges:")           '--- Prepare Prompt object
  oModPtn.Keywords.Add("All")
  oModPtn.Keywords.Add("Dissolve")
  oModPtn.Keywords.Add("Outer")
  ' The stored value is the keyword last chosen, and "Outer" is used when none is stored.
  oModPtn.Keywords.Default = RegGetValue("ToolPac", cToolName, "DrwMth", "Outer") '--- Read Default value from Registry
  Dim oModRes As PromptResult = ActEdt.GetKeywords(oModPtn)           '--- Prompt for input Value
  If oModRes.Status <> PromptStatus.OK Then Exit Sub                  '--- Escape Selected or Input failed
  '--- User selected an input method
  RegPutValue("ToolPac", cToolName,"DrwMth",oModRes.StringResult)     '--- Save as Default Value
  Using oTrn As Transaction = ActDbs.TransactionManager.StartTransaction '--- start the transaction
    Dim oBlkRec As BlockTableRecord = ModelSpace(ActDbs,OpenMode.ForWrite)   '--- BlockTableRecord object
    Dim oMsh As Entity = oSelRes.ObjectId.GetObject(OpenMode.ForWrite)  '--- Get the mesh object
    Dim aTris As New List(Of Triangle)                                          '--- The List of Triangles
    ' aTris stays empty if the entity is neither type.
    If TypeOf oMsh Is PolyFaceMesh Then aTris = Triangles(CType(oMsh,PolyFaceMesh))
    If TypeOf oMsh Is SubDMesh Then aTris = Triangles(CType(oMsh,SubDMesh))
    ' The branch is chosen by the exact keyword text.
    Select Case oModRes.StringResult
      Case "Dissolve"
        Dim dStartTime As Date = Now                                  '---- Save Start Time
        EchoString(ActEdt, "DS> Dissolving Faces, Forming Polyline2D ... ",False)
        SupGenSystem.DoEvents()
         Dim oPlnCol As New DBObjectCollection
        For Each oTri As Triangle In aTris
          Dim oPln As New Polyline(3)
          oPln.AddVertexAt(0,To2D(oTri.PointA),0,0,0)
          oPln.AddVertexAt(1,To2D(oTri.PointB),0,0,0)
          oPln.AddVertexAt(2,To2D(oTri.PointC),0,0,0)
          oPln.Closed = True
          ' Only triangles whose 2D outline encloses area are kept. A face that collapses to a
          ' line in plan would give no region.
          If oPln.Area > 0 Then oPlnCol.Add(oPln)
        Next

        Dim oReg As DBObjectCollection = Region.CreateFromCurves(oPlnCol)
        ' The first region is the accumulator. Every other region is united into it and then
        ' disposed, because only the union is turned into polylines.
        Using oUnion As Region = CType(oReg.Item(0),Region)                 '-- create the union object
          For iRg As Integer = 1 To oReg.Count - 1
            oUnion.BooleanOperation(BooleanOperationType.BoolUnite,CType(oReg.Item(iRg),Region)) '--- Union All Regions
            oReg.Item(iRg).Dispose()
          Next
          Dim aPolys As DBObjectCollection = oUnion.ToPolylines()                 '---- Convert to Polylines
          For Each oPln As DBObject In aPolys
            ActSpc.AppendEntity(CType(oPln,Entity))
            ' The transaction takes ownership of each new polyline, so it is saved or discarded
            ' with the commit.
            oTrn.AddNewlyCreatedDBObject(oPln,True)
          Next
        End Using

        ' These triangle polylines were never added to the database, so they are disposed here
        ' once the regions have been built from them.
        For Each oPln As DBObject In oPlnCol
          oPln.Dispose                                                    '---- Dispose the Polyline
        Next
        EchoString(ActEdt, "DS> Dissolving Faces, Forming Polyline2D ... " & Now.Subtract(dStartTime).TotalSeconds.ToString("0.0000 Seconds"),True) '---- Echo to user
        SupGenSystem.DoEvents
      Case Else
        Dim Full As Boolean
        ' Full is True only for "All". "Outer" passes False.
        Full = IIf(oModRes.StringResult = "All", True, False)
        Dim aEdges As List(Of Segment) = TriangleList.GetEdges(aTris, Full)
        If oModRes.StringResult = "All" Then
          For Each seg As Segment In aEdges
            AddLine(oBlkRec, seg.BegPnt, seg.EndPnt)
          Next
        End If
        If oModRes.StringResult = "Outer" Then
          Dim Vects As List(Of List(Of Point3d)) = SegmentList.JoinVectors(aEdges)
          ' Only the first joined chain is drawn. A flat chain becomes a lightweight polyline, and
          ' any other chain becomes a 3D polyline.
          If IsFlat(Vects(0), -1) Then
            AddLwPolyline(oBlkRec, Vects(0), Nothing)
          Else
            Add3dPolyline(oBlkRec, Vects(0))
          End If
        End If
    End Select
    oTrn.Commit()                                                     '--- Commit Transacion
  End Using                                                           '--- End the Transaction
  '--- all Done
End Sub
'------------------------------------------------------------------

'------------------------------------------------------------------
Public Sub ExplodeMesh()
  SetCommandHelp(ActEdt(),"")                                      '--- Set Command line Help Message
  '--- Create Selection Filters Criteria
  Dim oFltLst As New List(Of TypedValue)                             '--- Prepare the List of Types to Filter
  ' MESH matches SubDMesh. POLYLINE matches polyface and polygon meshes as well as ordinary 2D and
  ' 3D polylines.
  oFltLst.Add(New TypedValue(CInt(DxfCode.Start),"MESH,POLYLINE"))  '--- Search for Meshes and Polylines only
  Dim oSelFlt As New SelectionFilter(oFltLst.ToArray)                '--- Create the Selecton with Filter Object
  Dim oSelRes As PromptSelectionResult = ActEdt.GetSelection(oSelFlt) '--- Get the user Selected Meshes
  If oSelRes.Status <> PromptStatus.OK Then Exit Sub                 '--- Escape Selected or Null Selection
  '--- has Control to proceed
  Dim dStartTime As Date = Now                                  '---- Save Start Time
  EchoString(ActEdt, "DS> Exploding Mesh to 3dFaces ... ",False)
  SupGenSystem.DoEvents()
  '--- Process Selection
  Using oTrn As Transaction = ActDbs.TransactionManager.StartTransaction '---- for All selected entities
    Dim oObjIds() As ObjectId = oSelRes.Value.GetObjectIds()       '--- Array of ObjectIds Selected
    For Each oObjId As ObjectId In oObjIds                         '--- for each selected mesh
      ' The third argument opens entities on locked layers too, so they can still be erased below.
      ' Erased entities are not opened.
      Dim oMsh As Entity = CType(oObjId.GetObject(OpenMode.ForWrite,False,True),Entity)
      Dim aTris As New List(Of Triangle)                                          '--- The List of Triangles
      If TypeOf oMsh Is PolyFaceMesh Then aTris = Triangles(CType(oMsh,PolyFaceMesh))
      If TypeOf oMsh Is SubDMesh Then aTris = Triangles(CType(oMsh,SubDMesh))
      For Each oTri As Triangle In aTris
        Dim oPln As New Polyline(3)
        oPln.SetDatabaseDefaults
        oPln.AddVertexAt(0,SupExtPoint3d.To2D(oTri.PointA),0,0,0)
        oPln.AddVertexAt(1,SupExtPoint3d.To2D(oTri.PointB),0,0,0)
        oPln.AddVertexAt(2,SupExtPoint3d.To2D(oTri.PointC),0,0,0)
        ' Outlines take layer, colour and other properties from the source mesh.
        oPln.SetPropertiesFrom(oMsh)
        oPln.Closed = True
        If oPln.Area > 0 Then
           ' Only outlines with area are added. Zero-area triangles are simply dropped.
           ActSpc.AppendEntity(oPln)
           oTrn.AddNewlyCreatedDBObject(oPln,True)
        End If
      Next
      ' The source is erased inside the same transaction as its outlines. Nothing changes unless
      ' the transaction commits.
      If aTris.Count > 0 Then oMsh.Erase
    Next
    oTrn.Commit
  End Using
  EchoString(ActEdt, "DS> Exploding Mesh to 3dFaces ... " & Now.Subtract(dStartTime).TotalSeconds.ToString("0.0000 Seconds"),True) '---- Echo to user
  SupGenSystem.DoEvents
  '--- all Done
End Sub
'------------------------------------------------------------------

'------------------------------------------------------------------
Public Sub ImportMesh()
  Using oOpnDlg As New Windows.Forms.OpenFileDialog                   '---- to open file
    oOpnDlg.Filter = ExtFilters(MeshSupport.MesImportFilters())       '---- Get Filters
    oOpnDlg.Title = "Select Mesh Object File"                         '---- Set Title
    ' Cancelling the dialog ends the command without touching the drawing.
    If oOpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then        '---- Get Dialog Result
      '---- Dialog OK
      Dim oMshFil As New MeshFile                                     '---- Create Mesh File
      oMshFil.Import(oOpnDlg.FileName)                                '---- load The selected File to a MeshFile
      ' An invalid file adds nothing to the drawing.
      If oMshFil.IsValid Then                                         '---- Success to Import Mesh File
        Dim dStartTime As Date = Now                                  '---- Save Start Time
        EchoString(ActEdt, "DS> Importing Mesh Object ... ",False)    '---- Echo to user
        SupGenSystem.DoEvents                                         '---- Give Control to System
        Using oTrn As Transaction = ActDbs.TransactionManager.StartTransaction '--- start the transaction
          Dim oBlkRec As BlockTableRecord = ModelSpace(ActDbs,OpenMode.ForWrite)'--- Get The BlockRecord for Modelspace
          Dim aPnts As List(Of Point3d) = oMshFil.Points
          Dim aTris As List(Of MeshSupport.MesTriangle) = oMshFil.Triangles
          Dim oMats As Dictionary(Of String, String) = oMshFil.Materials
          ' The progress bar counts triangles and is bumped once per triangle.
          ProgressInit(ActEdt,"Progress",aTris.Count)
          Dim FaceList As New Int32Collection
          For Each oTri As MeshSupport.MesTriangle In aTris
            FaceList.Add(3)
            ' Each face is its vertex count followed by that many indices into aPnts. For example,
            ' a triangle with ids 4, 7 and 9 adds 3, 4, 7, 9.
            FaceList.Add(CInt(oTri.Id1))
            FaceList.Add(CInt(oTri.Id2))
            FaceList.Add(CInt(oTri.Id3))
            ProgressBump(ActEdt)
          Next
          ProgressStop(ActEdt)
          Dim oNewMsh As SubDMesh = New SubDMesh()                                         '--- Create a new SubDMesh
          oNewMsh.SetDatabaseDefaults                                     '--- Set the Default Values to New Mesh
          ' Smoothing level 0 keeps the imported faces as they are, without subdivision.
          oNewMsh.SetSubDMesh(SupExtPntCollection.ToCollection(aPnts), FaceList, 0)                   '--- Set the Vertices
          ' The mesh must be in the database before subentity colours are set below.
          oBlkRec.AppendEntity(oNewMsh)                                     '--- Add Mesh the DB
          oTrn.AddNewlyCreatedDBObject(oNewMsh, True)                                     '--- Inform the Transaction
          ' Face colours are set only when there is more than one material. With a single
          ' material, the mesh keeps its default colour.
          If oMats.Count > 1 Then
            Dim iTri As Integer = 0
            For Each Tri As MeshSupport.MesTriangle In aTris
              If Not Tri.Mat.Equals("EMPTY") Then
                ' Every material name other than "EMPTY" must be a key in oMats. Dictionary.Item
                ' throws for a name that is not present.
                Dim sMhex As String = oMats.Item(Tri.Mat)
                ' Face indices follow the order in which triangles were added to FaceList. That
                ' order matches aTris.
                Dim oSub As New SubentityId(SubentityType.Face, New IntPtr(iTri))
                oNewMsh.SetSubentColor(oSub, String2Color(sMhex))
              End If
              ' iTri advances for every triangle, including "EMPTY" ones, so it stays aligned with
              ' the face index.
              iTri += 1
            Next
          End If
          oTrn.Commit()
        End Using
        EchoString(ActEdt, "DS> Importing Mesh Object ... " & Now.Subtract(dStartTime).TotalSeconds.ToString("0.0000 Seconds"),True) '---- Echo to user
        SupGenSystem.DoEvents
      End If
      oMshFil = Nothing
    End If
  End Using
End Sub
'------------------------------------------------------------------

'------------------------------------------------------------------
Public Sub Statistics()
  SetCommandHelp(ActEdt(),"")                                     '--- Set Command line Help Message
  Dim oSelPtn As New PromptEntityOptions(vbLf & "DS> Select Mesh Object:") '--- Prepare Selection Options object with Selection Text
  Dim oSelRes As PromptEntityResult                                   '--- Create Selection Result object
  oSelPtn.SetRejectMessage(vbLf & "DS> Selection Error !")            '--- Set Rejection Text
  ' Statistics accepts polyface and polygon meshes, not SubDMesh.
  oSelPtn.AddAllowedClass(GetType(PolyFaceMesh),True)                 '--- Add allowed Classes
  oSelPtn.AddAllowedClass(GetType(PolygonMesh),True)                  '--- Add allowed Classes
  oSelRes = ActEdt.GetEntity(oSelPtn)
  If oSelRes.Status <> PromptStatus.OK Then Exit Sub                  '--- Escape Selected or Selection failed
  '--- has Control to proceed
  Using oTrn As Transaction = ActDbs.TransactionManager.StartTransaction '--- start the transaction
    '--- Get Selected Objects
    Dim oMsh As Entity = CType(oSelRes.ObjectId.GetObject(OpenMode.ForRead),Entity)
    Dim aTris As New List(Of Triangle)                                '--- The List of Triangles
    If TypeOf oMsh Is PolyFaceMesh Then
      aTris = Triangles(CType(oMsh,PolyFaceMesh))
    ElseIf TypeOf oMsh Is PolygonMesh Then
      aTris = Triangles(CType(oMsh,PolygonMesh))
    End If
    Dim aStats As Dictionary(Of String,String) = TriangleList.Statistics(aTris) '--- Get the Mesh Statistics
    Using oTable As New Windows.Forms.DataGridView
      ' The table is filled from the statistics dictionary, one entry per name/value pair.
      FillFromDictionary(oTable,aStats)
      ' The grid is disposed when this Using ends, after output returns.
      PromptOutput(oTable)                               '--- Output Table
    End Using
    ' Nothing was changed, so committing only ends the read-only transaction.
    oTrn.Commit()                                                     '--- Commit Transacion
  End Using                                                           '--- End the Transaction
  '--- all Done
End Sub
'------------------------------------------------------------------

End Module
