' Builds a report of the property values of objects the user selects in the active drawing, plus
' extra geometry for several entity types, and shows it as HTML in an embedded browser.
' ObjSel_Click only collects object ids and raises a flag. The Activated handler, which runs when
' the form is shown again, reads each object by reflection inside one transaction. It fills RepLst
' with a type-name header line followed by sorted "key¦value" lines. ReportGenerate turns RepLst
' into an HTML table in a temporary file and loads it, and the font and size boxes regenerate it.
' The export tools reuse either RepLst or the loaded page, and the font, size and exclusion list
' persist in the registry between sessions.
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports acDat = Autodesk.AutoCAD.DatabaseServices
Imports acEdt = Autodesk.AutoCAD.EditorInput
Imports acGeo = Autodesk.AutoCAD.Geometry
Imports acWnd = Autodesk.AutoCAD.Windows

Public Class InqDetailList
   Private TmpHtm As String = ""                                                        ' Temporary HTML file
   ''' <summary>
   ''' Stays True until MainForm_Load has assigned the saved font and size, so the combo box change
   ''' handlers do not build a report while the form is still being filled.
   ''' </summary>
   Private IsInit As Boolean = True                                                     ' Is initializing
   ''' <summary>
   ''' Set by ObjSel_Click after a successful selection, consumed by MainForm_Activated and then
   ''' reset there, so evaluation happens once per selection rather than on every activation.
   ''' </summary>
   Private GenRep As Boolean = False                                                    ' Generate report
   Private OidCol As acDat.ObjectId() = Nothing                                         ' ObjectIDs
   ''' <summary>
   ''' Remains Nothing until the first evaluation; ReportGenerate and TbrMtx_Click both return early
   ''' in that state. Lines without "¦" are object headers, and all other lines are key/value pairs.
   ''' </summary>
   Private RepLst As List(Of String) = Nothing                                          ' List of report lines
   ''' <summary>
   ''' Serves as the registry subkey for the exclusion list and as the help topic passed to
   ''' ShowHelp.
   ''' </summary>
   Private ObjKey As String = "InqDetLst"                                               ' Registry key

   ' Default list of properties to exclude
   '
   ' Return: Newline delimited string.
   '
   Private Function ExcludeDefault() As String
      ' Each entry must match a reflected property name exactly to suppress it. The last entry has
      ' no trailing newline, so splitting the text yields no empty final item.
      Dim TMP As String = ""
      TMP &= "AcadObject" & Environment.NewLine _
         & "AlignChange" & Environment.NewLine _
         & "AnonymousBlockTableRecord" & Environment.NewLine _
         & "AutoDelete" & Environment.NewLine _
         & "BlockBegin" & Environment.NewLine _
         & "BlockEnd" & Environment.NewLine _
         & "BlockId" & Environment.NewLine _
         & "CastShadows" & Environment.NewLine _
         & "ClassID" & Environment.NewLine _
         & "CloneMeForDragging" & Environment.NewLine _
         & "CollisionType" & Environment.NewLine _
         & "ColorChange" & Environment.NewLine _
         & "Database" & Environment.NewLine _
         & "DimstyleData" & Environment.NewLine _
         & "Drawable" & Environment.NewLine _
         & "DrawableType" & Environment.NewLine _
         & "EntityColor" & Environment.NewLine _
         & "ExtensionDictionary" & Environment.NewLine _
         & "FitData" & Environment.NewLine _
         & "FontChange" & Environment.NewLine _
         & "Id" & Environment.NewLine _
         & "IsCancelling" & Environment.NewLine _
         & "IsDisposed" & Environment.NewLine _
         & "IsEraseStatusToggled" & Environment.NewLine _
         & "IsErased" & Environment.NewLine _
         & "IsModifiedGraphics" & Environment.NewLine _
         & "IsModifiedXData" & Environment.NewLine _
         & "IsNewObject" & Environment.NewLine _
         & "IsNotifying" & Environment.NewLine _
         & "IsNotifyEnabled" & Environment.NewLine _
         & "IsObjectIdsInFlux" & Environment.NewLine _
         & "IsPersistent" & Environment.NewLine _
         & "IsReadEnabled" & Environment.NewLine _
         & "IsReallyClosing" & Environment.NewLine _
         & "IsTransactionResident" & Environment.NewLine _
         & "IsUndoing" & Environment.NewLine _
         & "IsWriteEnabled" & Environment.NewLine _
         & "HasSaveVersionOverride" & Environment.NewLine _
         & "HeightChange" & Environment.NewLine _
         & "LayerId" & Environment.NewLine _
         & "LineBreak" & Environment.NewLine _
         & "LinetypeId" & Environment.NewLine _
         & "MaterialId" & Environment.NewLine _
         & "NonBreakSpace" & Environment.NewLine _
         & "NurbsData" & Environment.NewLine _
         & "ObliqueChange" & Environment.NewLine _
         & "ObjectBirthVersion" & Environment.NewLine _
         & "OverlineOff" & Environment.NewLine _
         & "OverlineOn" & Environment.NewLine _
         & "OwnerId" & Environment.NewLine _
         & "ParagraphBreak" & Environment.NewLine _
         & "PlotStyleNameId" & Environment.NewLine _
         & "ReceiveShadows" & Environment.NewLine _
         & "Spline" & Environment.NewLine _
         & "StackStart" & Environment.NewLine _
         & "TextStyleId" & Environment.NewLine _
         & "TrackChange" & Environment.NewLine _
         & "TreatAsBlockRefForExplode" & Environment.NewLine _
         & "UnderlineOff" & Environment.NewLine _
         & "UnderlineOn" & Environment.NewLine _
         & "UnmanagedObject" & Environment.NewLine _
         & "WidthChange"
      Return TMP
   End Function

   ' Handles change on selected value for the font name
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub FntNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmFnt.SelectedIndexChanged
      ' Skipped during MainForm_Load, where assigning HtmFnt.Text would otherwise trigger a report
      ' before any data exists.
      If Not IsInit Then ReportGenerate()
   End Sub

   ' Handles change on selected value for the size
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub FntSiz_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmSiz.SelectedIndexChanged
      If Not IsInit Then ReportGenerate()
   End Sub

   ' Handles activation of the form
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub MainForm_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
      ' Work happens only when ObjSel_Click has just stored a new selection. This handler is
      ' reached because ObjSel_Click calls Me.Show after the selection.
      If GenRep Then
         RepLst = New List(Of String)
         '
         ' Get exclude string
         '
         Dim ExcStr As String = ExcLst.Text.Replace(vbLf, "")
         ' One exclusion name per line of the text box; the list is rebuilt on every evaluation,
         ' so edits to the box apply to the next selection.
         Dim ExcCol As New List(Of String)(ExcStr.Split(Environment.NewLine))
         '
         ' Go trough each object
         '
         SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Evaluating:", OidCol.Length)
         Dim ThisDb As acDat.Database = acApp.DocumentManager.MdiActiveDocument.Database
         ' A single transaction covers every selected object and every sub-entity opened below,
         ' including attribute references reached through ObjectId.GetObject.
         Using ThisTrs As acDat.Transaction = ThisDb.TransactionManager.StartTransaction()
            For Each ThisOid As acDat.ObjectId In OidCol
               ' A SortedDictionary makes each object's rows come out alphabetically by key
               ' regardless of reflection order; Add throws if a key is added twice.
               Dim ObjCol As New SortedDictionary(Of String, String)
               Using ThisEnt As acDat.Entity = ThisTrs.GetObject(ThisOid, acDat.OpenMode.ForRead, False)
                  '
                  ' Add type of object
                  '
                  RepLst.Add(ThisEnt.GetType.Name)
                  '
                  ' Get property collection for this object
                  '
                  Dim PrpCol As System.Reflection.PropertyInfo() = ThisEnt.GetType.GetProperties()
                  For Each ThisPrp As System.Reflection.PropertyInfo In PrpCol
                     '
                     ' Check if this should be excluded
                     '
                     Dim Key As String = ThisPrp.Name
                     ' "*ERROR*" is a sentinel meaning "no row". It survives for excluded
                     ' properties, empty collections and getters that throw, and each of these is
                     ' left out of the report.
                     Dim Val As String = "*ERROR*"
                     Dim IsExc As Boolean = (ExcCol.Contains(Key))
                     If Not IsExc Then
                        '
                        ' Depending on type - handle object
                        '
                        Select Case Key
                           Case "AttributeCollection" ' acDat.AttributeCollection
                              ' Each attribute becomes "Tag: TextString", joined with "<br>". Two
                              ' attributes A=1 and B=2 give "A: 1<br>B: 2", which HtmText later
                              ' keeps as a real line break.
                              Dim PrpObj As acDat.AttributeCollection = ThisPrp.GetValue(ThisEnt)
                              ' An empty collection keeps the sentinel, so block references
                              ' without attributes show no AttributeCollection row.
                              If PrpObj.Count > 0 Then
                                 Val = ""
                                 For Cnt As Long = 1 To PrpObj.Count
                                    Dim AtrOid As acDat.ObjectId = PrpObj(Cnt - 1)
                                    Dim ThisAtr As acDat.AttributeReference = AtrOid.GetObject(acDat.OpenMode.ForRead)
                                    Val &= IIf(SupExtStrings.IsValid(Val), "<br>", "")
                                    Val &= ThisAtr.Tag & ": " & ThisAtr.TextString
                                 Next
                              End If
                           Case "DynamicBlockReferencePropertyCollection" ' acDat.DynamicBlockReferencePropertyCollection
                              Dim PrpObj As acDat.DynamicBlockReferencePropertyCollection = ThisPrp.GetValue(ThisEnt)
                              If PrpObj.Count > 0 Then
                                 Val = ""
                                 ' Each dynamic property is written as "Name: Value", with the
                                 ' value's ToString result, and the entries are joined with "<br>"
                                 ' like the attributes.
                                 For Each PrpDyn As acDat.DynamicBlockReferenceProperty In PrpObj
                                    Val &= IIf(SupExtStrings.IsValid(Val), "<br>", "")
                                    Val &= PrpDyn.PropertyName & ": " & PrpDyn.Value.ToString
                                 Next
                              End If
                           Case "Hyperlinks" ' acDat.HyperLinkCollection
                              ' Read through the entity's Hyperlinks property rather than
                              ' reflection; the collection is disposed when the block ends.
                              Using PrpObj As acDat.HyperLinkCollection = ThisEnt.Hyperlinks
                                 If PrpObj.Count > 0 Then
                                    Val = ""
                                    For Each PrpDyn As acDat.HyperLink In PrpObj
                                       Val &= IIf(SupExtStrings.IsValid(Val), "<br>", "")
                                       Val &= PrpDyn.Description & " (" & PrpDyn.Name & ")"
                                    Next
                                 End If
                              End Using
                           Case Else
                              ' Any exception from a getter, or from ToString, is swallowed and
                              ' leaves the sentinel. A property whose value is Nothing fails at
                              ' ToString and is therefore silently omitted.
                              Try
                                 Dim PrpVal As Object = ThisPrp.GetValue(ThisEnt)
                                 ' The value is converted to text first and disposed afterwards if
                                 ' it is disposable; the Using block accepts Nothing when the
                                 ' value is not.
                                 Using PrpDsp As IDisposable = TryCast(PrpVal, IDisposable)
                                    Val = PrpVal.ToString
                                 End Using
                              Catch ExcPrp As Exception
                              End Try
                        End Select
                     End If
                     '
                     ' Check if there was a value and add it to the collection
                     '
                     If Not Val = "*ERROR*" Then
                        ' Strips one enclosing pair of parentheses, so a point printed as
                        ' "(1,2,3)" is stored as "1,2,3".
                        If Val.StartsWith("(") AndAlso Val.EndsWith(")") Then
                           Val = Val.Substring(1, Val.Length - 2)
                        End If
                        ObjCol.Add(Key, Val)
                     End If
                  Next
                  '
                  ' Get extended selected properties
                  '
                  Select Case ThisEnt.GetType.Name
                     Case "Face" ' acDat.Face
                        Dim VtxLst As String = ""
                        Dim SthEnt As acDat.Face = ThisEnt
                        ' A Face always has four corners, indices 0 to 3, so the loop is fixed
                        ' rather than driven by a count.
                        For Vtx As Short = 0 To 3
                           VtxLst &= IIf(SupExtStrings.IsValid(VtxLst), "<br>", "")
                           VtxLst &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(SthEnt.GetVertexAt(Vtx)), True)
                        Next
                        ObjCol.Add("Vertices", VtxLst)
                     Case "Mline" ' acDat.Mline
                        Dim VtxLst As String = ""
                        Dim SthEnt As acDat.Mline = ThisEnt
                        For Vtx As Integer = 0 To SthEnt.NumberOfVertices - 1
                           VtxLst &= IIf(SupExtStrings.IsValid(VtxLst), "<br>", "")
                           VtxLst &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(SthEnt.VertexAt(Vtx)), False)
                        Next
                        ObjCol.Add("Vertices", VtxLst)
                     ' Enumerating the mesh yields ids of its vertex and face-record sub-entities.
                     ' Each kind is numbered separately and zero-padded to the digit count of its
                     ' total, so with 12 vertices the keys run Vertex(01) to Vertex(12) and sort
                     ' in numeric order.
                     Case "PolyFaceMesh" ' acDat.PolyFaceMesh
                        Dim SthEnt As acDat.PolyFaceMesh = ThisEnt
                        Dim FcCnt As Integer = 1
                        Dim VtxCnt As Integer = 1
                        Dim FcFrm As String = StrDup(SthEnt.NumFaces.ToString.Length, "0")
                        Dim VtFrm As String = StrDup(SthEnt.NumVertices.ToString.Length, "0")
                        For Each TheVoi In SthEnt
                           Dim VtxOid As acDat.ObjectId = TheVoi
                           ' Opened with openErased False and forceOpenOnLockedLayer True, so
                           ' vertices on a locked layer can still be read.
                           Dim TheEnt As acDat.Entity = ThisTrs.GetObject(VtxOid, acDat.OpenMode.ForRead, False, True)
                           If TypeOf TheEnt Is acDat.PolyFaceMeshVertex Then
                              Dim VtxEnt As acDat.PolyFaceMeshVertex = TheEnt
                              Dim VtxPos As String = VtxEnt.Position.ToString.Replace("(", "").Replace(")", "")
                              ObjCol.Add("Vertex(" & VtxCnt.ToString(VtFrm) & ")", VtxPos)
                              VtxCnt += 1
                           ElseIf TypeOf TheEnt Is acDat.FaceRecord Then
                              Dim FacEnt As acDat.FaceRecord = TheEnt
                              Dim FacStr As String = ""
                              For FacPnt As Integer = 0 To 3
                                 FacStr &= IIf(FacPnt > 0, ",", "")
                                 ' Each face record lists its four vertex indices separated by
                                 ' commas, for example "1,2,3,4".
                                 FacStr &= FacEnt.GetVertexAt(FacPnt).ToString
                              Next
                              ObjCol.Add("FaceIndex(" & FcCnt.ToString(FcFrm) & ")", FacStr)
                              FcCnt += 1
                           End If
                        Next
                     Case "PolygonMesh" ' acDat.PolygonMesh
                        Dim SthEnt As acDat.PolygonMesh = ThisEnt
                        ' Only simple meshes produce vertex rows. The padding width comes from M ×
                        ' N, so a 4 × 25 mesh has 100 vertices and keys Vertex(001) to
                        ' Vertex(100).
                        If SthEnt.PolyMeshType = acDat.PolyMeshType.SimpleMesh Then
                           Dim VtxCnt As Integer = 1
                           Dim VtxLen As Long = SthEnt.MSize * SthEnt.NSize
                           Dim VtxFrm As String = StrDup(VtxLen.ToString.Length, "0")
                           For Each TheVoi In SthEnt
                              Dim VtxOid As acDat.ObjectId = TheVoi
                              Dim TheEnt As acDat.Entity = ThisTrs.GetObject(VtxOid, acDat.OpenMode.ForRead)
                              If TypeOf TheEnt Is acDat.PolygonMeshVertex Then
                                 Dim VtxEnt As acDat.PolygonMeshVertex = TheEnt
                                 Dim VtxPos As String = VtxEnt.Position.ToString.Replace("(", "").Replace(")", "")
                                 ObjCol.Add("Vertex(" & VtxCnt.ToString(VtxFrm) & ")", VtxPos)
                                 VtxCnt += 1
                              End If
                           Next
                        End If
                     ' The lightweight polyline exposes its vertices by index, so no sub-entities
                     ' are opened, unlike the 2D and 3D polylines below.
                     Case "Polyline" ' acDat.Polyline
                        Dim VtxLst As String = ""
                        Dim SthEnt As acDat.Polyline = ThisEnt
                        For Vtx As Integer = 0 To SthEnt.NumberOfVertices - 1
                           VtxLst &= IIf(SupExtStrings.IsValid(VtxLst), "<br>", "")
                           VtxLst &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(SthEnt.GetPoint3dAt(Vtx)), False)
                        Next
                        ObjCol.Add("Vertices", VtxLst)
                     Case "Polyline2d" ' acDat.Polyline2d
                        Dim VtxLst As String = ""
                        Dim SthEnt As acDat.Polyline2d = ThisEnt
                        ' Enumerating a Polyline2d yields vertex ids that must be opened through
                        ' the transaction to read each position.
                        For Each TheVoi In SthEnt
                           Dim VtxOid As acDat.ObjectId = TheVoi
                           Dim VtxEnt As acDat.Vertex2d = ThisTrs.GetObject(VtxOid, acDat.OpenMode.ForRead)
                           VtxLst &= IIf(SupExtStrings.IsValid(VtxLst), "<br>", "")
                           VtxLst &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(VtxEnt.Position), False)
                        Next
                        ObjCol.Add("Vertices", VtxLst)
                     Case "Polyline3d" ' acDat.Polyline3d
                        Dim VtxLst As String = ""
                        Dim SthEnt As acDat.Polyline3d = ThisEnt
                        For Each TheVoi In SthEnt
                           Dim VtxOid As acDat.ObjectId = TheVoi
                           Dim VtxEnt As acDat.PolylineVertex3d = ThisTrs.GetObject(VtxOid, acDat.OpenMode.ForRead)
                           VtxLst &= IIf(SupExtStrings.IsValid(VtxLst), "<br>", "")
                           VtxLst &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(VtxEnt.Position), True)
                        Next
                        ObjCol.Add("Vertices", VtxLst)
                     Case "RasterImage" ' acDat.RasterImage
                        Dim SthEnt As acDat.RasterImage = ThisEnt
                        ' The image definition is opened with openErased True, so the definition
                        ' is read even when it is marked erased.
                        Dim SthDfn As acDat.RasterImageDef = ThisTrs.GetObject(SthEnt.ImageDefId, acDat.OpenMode.ForRead, True)
                        ObjCol.Add("ActiveFile", SthDfn.ActiveFileName)
                        ObjCol.Add("ColorDepth", SthDfn.ColorDepth.ToString)
                        ObjCol.Add("FileType", SthDfn.FileType)
                        ' Height and width are the lengths of the orientation axes, the image's
                        ' size in drawing units, while Pixels below gives the size in pixels.
                        ObjCol.Add("Height", SthEnt.Orientation.Yaxis.Length.ToString)
                        ObjCol.Add("Origin", SthEnt.Orientation.Origin.ToString)
                        ObjCol.Add("Organization", SthDfn.Organization.ToString)
                        ' GetAngleTo without a reference axis returns an unsigned angle, so the
                        ' rotation is measured from the world X axis and lies between 0 and 180
                        ' degrees.
                        ObjCol.Add("Rotation", SupGenConvert.Rad2Deg(SthEnt.Orientation.Xaxis.GetAngleTo(New acGeo.Vector3d(1, 0, 0))))
                        ObjCol.Add("Pixels", SthDfn.Size.X.ToString() & "x" & SthDfn.Size.Y.ToString())
                        ObjCol.Add("ResolutionUnits", SthDfn.ResolutionUnits.ToString)
                        ObjCol.Add("SourceFile", SthDfn.SourceFileName)
                        ObjCol.Add("Width", SthEnt.Orientation.Xaxis.Length.ToString)
                        ' The first four boundary vertices are labelled lower-left, upper-left,
                        ' upper-right and lower-right in the order returned.
                        Dim VtxCol As acGeo.Point3dCollection = SthEnt.GetVertices()
                        ObjCol.Add("BoundaryLL", VtxCol(0).ToString)
                        ObjCol.Add("BoundaryUL", VtxCol(1).ToString)
                        ObjCol.Add("BoundaryUR", VtxCol(2).ToString)
                        ObjCol.Add("BoundaryLR", VtxCol(3).ToString)
                     Case "Solid" ' acDat.Solid
                        Dim VtxLst As String = ""
                        Dim SthEnt As acDat.Solid = ThisEnt
                        ' Corners are listed in the order 0, 1, 3, 2 so they read around the
                        ' outline; a Solid stores its third and fourth corners crosswise.
                        VtxLst &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(SthEnt.GetPointAt(0)), True) & "<br>"
                        VtxLst &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(SthEnt.GetPointAt(1)), True) & "<br>"
                        VtxLst &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(SthEnt.GetPointAt(3)), True) & "<br>"
                        VtxLst &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(SthEnt.GetPointAt(2)), True)
                        ObjCol.Add("Vertices", VtxLst)
                     Case "Spline" ' acDat.Spline
                        Dim SthEnt As acDat.Spline = ThisEnt
                        '
                        ' Control points
                        '
                        If SthEnt.NumControlPoints > 0 Then
                           Dim VtxLst As String = ""
                           For Pnt As Integer = 0 To SthEnt.NumControlPoints - 1
                              VtxLst &= IIf(SupExtStrings.IsValid(VtxLst), "<br>", "")
                              VtxLst &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(SthEnt.GetControlPointAt(Pnt)), True)
                           Next
                           ObjCol.Add("ControlPoints", VtxLst)
                        End If
                        '
                        ' Fit points
                        '
                        If SthEnt.HasFitData Then
                           Dim VtxLst As String = ""
                           For Pnt As Integer = 0 To SthEnt.NumFitPoints - 1
                              VtxLst &= IIf(SupExtStrings.IsValid(VtxLst), "<br>", "")
                              VtxLst &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(SthEnt.GetFitPointAt(Pnt)), True)
                           Next
                           ObjCol.Add("FitPoints", VtxLst)
                        End If
                  End Select
               End Using
               '
               ' Add object collection to report list
               '
               For Each TheKvp As KeyValuePair(Of String, String) In ObjCol
                  ' "¦" separates key from value; ReportGenerate and TbrMtx_Click both split on it
                  ' and treat lines without it as object headers.
                  RepLst.Add(TheKvp.Key & "¦" & TheKvp.Value)
               Next
               ' Bumped after the object's rows are written, so the progress count matches
               ' completed objects.
               SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
            Next
            ' Nothing is modified; committing ends the read-only transaction normally.
            ThisTrs.Commit()
         End Using
         SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
         ' Runs only after all objects are evaluated, so the page shows the complete list in one
         ' load.
         ReportGenerate()
      End If
      ' Reset unconditionally, so later activations, such as returning from another window, do not
      ' evaluate again.
      GenRep = False
   End Sub

   ' Handles closing of the form
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
      ' Font and size go under the shared AppGenSet key, while the exclusion list is stored under
      ' this form's own key.
      SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmFnt", HtmFnt.Text)
      SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmSiz", HtmSiz.Text)
      SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ExcLst", ExcLst.Text)
   End Sub

   ' Handles key event for the form
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
      ' Works from any control because Load sets KeyPreview, which lets the form see the key
      ' before the focused control does.
      If e.KeyCode = Keys.Escape Then Me.Close()
   End Sub

   ' Handles loading of the form
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      '
      ' Add font family to combo box
      '
      For Each TheFam As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
         ' Offers every installed font family; the saved name is then assigned as text, so a font
         ' name missing from the list is still kept.
         HtmFnt.Items.Add(TheFam.Name)
      Next
      HtmFnt.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmFnt", "Arial")
      ' The size text must keep the "N (PP pt)" shape. ReportGenerate takes the first character as
      ' the HTML font size and characters 3 and 4 as the point size.
      HtmSiz.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmSiz", "2 (10 pt)")
      ' Falls back to ExcludeDefault when no exclusion list has been saved yet.
      ExcLst.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ExcLst", ExcludeDefault())
      ExcLst.SelectionStart = 0
      ExcLst.SelectionLength = 0
      ' A fixed file name in the temp folder; each report overwrites it.
      TmpHtm = System.IO.Path.GetTempPath() & "tempfile.htm"
      Me.KeyPreview = True
      ' From here on, font and size changes regenerate the report.
      IsInit = False
   End Sub

   ' Handles click on object select button
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
      ' The form is disabled and hidden so the user can pick objects in the drawing window while
      ' this form is out of the way.
      Me.Enabled = False
      Me.Hide()
      Dim TheEdt As acEdt.Editor = acApp.DocumentManager.MdiActiveDocument.Editor
      Dim TheSet As acEdt.PromptSelectionResult = Nothing
      ' A pickfirst selection made before the button was pressed is used directly; otherwise the
      ' user is prompted.
      If TheEdt.SelectImplied.Value IsNot Nothing Then
         TheSet = TheEdt.SelectImplied
      Else
         Dim SetOpt As New acEdt.PromptSelectionOptions
         SetOpt.MessageForAdding = vbLf & "DS> Select Objects: "
         TheSet = TheEdt.GetSelection(SetOpt)
      End If
      ' On cancel or an empty prompt, OidCol and GenRep keep their previous state, so the last
      ' report remains.
      If TheSet.Status = acEdt.PromptStatus.OK Then
         OidCol = TheSet.Value.GetObjectIds()
         GenRep = True
      End If
      SelTbr.Focus()
      Me.Enabled = True
      ' Showing the form raises Activated, which performs the evaluation because GenRep is now
      ' True.
      Me.Show()
   End Sub

   ' Encodes report text for HTML, keeping the line breaks of multi-line values
   '
   ' Txt: Report text.
   '
   ' Return: HTML text.
   '
   Private Function HtmText(Txt As String) As String
      ' Everything is encoded, then the encoded "<br>" markers that join multi-line values are
      ' restored. For example, "a<br>b & c" becomes "a<br>b &amp; c".
      Return System.Net.WebUtility.HtmlEncode(Txt).Replace("&lt;br&gt;", "<br>")
   End Function

   ' Generates the report
   '
   Private Sub ReportGenerate()
      If RepLst Is Nothing Then Exit Sub
      ' The title is the drawing's folder followed by its file name, encoded because paths may
      ' contain markup characters.
      Dim TitTxt As String = HtmText(acApp.GetSystemVariable("DWGPREFIX") & acApp.GetSystemVariable("DWGNAME"))
      ' With the default "2 (10 pt)", the legacy font tag gets size='2' and the table style gets
      ' font-size: 10pt from Substring(3, 2).
      Dim FntSta As String = "<font face='" & HtmFnt.Text & "' size='" & HtmSiz.Text.Substring(0, 1) & "'>"
      Dim FntEnd As String = "</font>"
      Dim StrBld As New Text.StringBuilder(100000)
      StrBld.Append("<html><body>")
      StrBld.Append("<title>" & TitTxt & "</title>")
      StrBld.Append("<div align='center'>")
      StrBld.Append(FntSta & "<h3>Object List</h3>" & FntEnd)
      StrBld.Append(FntSta & "<b>" & TitTxt & "</b>" & FntEnd & "<br>")
      ' The report carries the generation time, so each rebuild, including a font change, shows a
      ' new timestamp.
      StrBld.Append(FntSta & Format(Now(), "Long Date") & "  " & Format(Now(), "Long Time") & FntEnd & "<br>")
      StrBld.Append("<br>")
      StrBld.Append("<table border='0' cellpadding='0' bordercolor='#000000' style='border-collapse: collapse; font-family: " _
                          & HtmFnt.Text & "; font-size: " & HtmSiz.Text.Substring(3, 2).Trim & "pt'>")
      ' Header lines become grey rows spanning all three columns. Pair lines become a
      ' right-aligned key, a colon cell and the value.
      For Each KvpSgl As String In RepLst
         StrBld.Append("<tr>")
         If Not KvpSgl.Contains("¦") Then
            StrBld.Append("<td bgcolor='#F0F0F0' colspan='3'><b>" & HtmText(KvpSgl) & "</b></td>")
         Else
            Dim ValCol As New List(Of String)(KvpSgl.Split("¦"))
            StrBld.Append("<td align='right' valign='top'>" & HtmText(ValCol(0)) & "</td>")
            StrBld.Append("<td valign='top'>:&nbsp;</td>")
            StrBld.Append("<td>" & HtmText(ValCol(1)) & "</td>")
         End If
         StrBld.Append("</tr>")
      Next
      StrBld.Append("</table>")
      StrBld.Append("</div>")
      StrBld.Append("</body></html>")
      ' Overwrites the temporary file, not appending, and writes it with the default encoding.
      Using Stm As New System.IO.StreamWriter(TmpHtm, False, System.Text.Encoding.Default)
         Stm.Write(StrBld.ToString())
         Stm.Close()
      End Using
      WebWin.SuspendLayout()
      WebWin.Navigate(TmpHtm)
      ' Pumps messages until the browser finishes loading, so the save, print and export tools act
      ' on the finished page.
      While WebWin.IsBusy : SupGenSystem.DoEvents() : End While
      WebWin.ResumeLayout()
   End Sub

   ' Handles click on save tool
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub TooSav_Click(sender As Object, e As EventArgs) Handles TooSav.Click
      ' Save, print and preview all use the browser's own dialogs on the page currently loaded.
      WebWin.ShowSaveAsDialog()
   End Sub

   ' Handles click on print tool
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub TooPrt_Click(sender As Object, e As EventArgs) Handles TooPrt.Click
      WebWin.ShowPrintDialog()
   End Sub

   ' Handles click on preview tool
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub TooPre_Click(sender As Object, e As EventArgs) Handles TooPre.Click
      WebWin.ShowPrintPreviewDialog()
   End Sub

   ' Handles click on help tool
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
      SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
   End Sub

   ' Handles click on copy
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
      ' Copies from the rendered page, so it reflects the current font and size choices.
      SupExtWebBrowser.SendToClipboard(WebWin)
   End Sub

   ' Handles click on send to matrix
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub TbrMtx_Click(sender As Object, e As EventArgs) Handles TbrMtx.Click
      ' Unlike the clipboard, Excel and Word tools, the matrix is built from RepLst rather than
      ' from the rendered HTML.
      If RepLst Is Nothing Then Exit Sub
      ' The grid exists only to carry the data to SendToTable; it is never shown and is disposed
      ' afterwards.
      Using RepMtx As New DataGridView
         RepMtx.SuspendLayout()
         '
         ' Settings
         '
         RepMtx.AllowUserToAddRows = False
         RepMtx.ColumnHeadersVisible = False
         RepMtx.RowHeadersVisible = False
         RepMtx.Columns.Add("Col1", "Field")
         RepMtx.Columns.Add("Col2", "Value")
         ' One row is created per report line up front. With AllowUserToAddRows False there is no
         ' extra new-row line, so RowCnt indexes these rows directly.
         RepMtx.Rows.Add(RepLst.Count)
         '
         ' Row content
         '
         Dim RowCnt As Integer = 0
         For Each KvpSgl As String In RepLst
            Dim BacClr As System.Drawing.Color = Drawing.Color.White
            ' Header lines fill only the first column, and both cells get the same light grey as
            ' the HTML header rows (#F0F0F0).
            If Not KvpSgl.Contains("¦") Then
               RepMtx.Item(0, RowCnt).Value = KvpSgl
               BacClr = Drawing.Color.FromArgb(255, 240, 240, 240)
            Else
               Dim ValCol As New List(Of String)(KvpSgl.Split("¦"))
               RepMtx.Item(0, RowCnt).Value = ValCol(0)
               RepMtx.Item(1, RowCnt).Value = ValCol(1)
            End If
            For ColCnt As Integer = 0 To 1
               RepMtx.Item(ColCnt, RowCnt).Style.BackColor = BacClr
            Next
            RowCnt += 1
         Next
         RepMtx.ResumeLayout()
         '
         ' Send matrix to table
         '
         SupExtDataGrid.SendToTable(RepMtx)
      End Using
   End Sub

   ' Handles click on to Excel
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
      ' Sends the rendered page rather than RepLst, so the output matches what the browser shows.
      SupExtWebBrowser.SendToExcel(WebWin)
   End Sub

   ' Handles click on to Word
   '
   ' sender: Event source.
   ' e: Event arguments.
   '
   Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
      SupExtWebBrowser.SendToWord(WebWin)
   End Sub
End Class
