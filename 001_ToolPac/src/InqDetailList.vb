' Shows a dialog that reports the properties of picked drawing entities as an HTML table in an
' embedded browser. ObjSel_Click hides the form, takes the pickfirst set or prompts for one,
' stores the ids and sets GenRep. Showing the form again raises Activated, which reads each entity
' by reflection, skips names in the exclusion box, adds geometry rows for some entity types, and
' fills RepLst. ReportGenerate then turns RepLst into HTML in a temp file and loads it; font and
' size changes rebuild the page from the same RepLst without reading the drawing again. Font, size
' and exclusion settings come from the registry on Load and are written back on closing, and the
' toolbar buttons pass the page or the rows on to save, print, copy and export helpers.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.IO
Imports System.Text

Public Class InqDetailList

    ''' <summary>
    ''' Temp HTML path, set in Load; ReportGenerate overwrites this one file on every call and the
    ''' browser loads it from there.
    ''' </summary>
    Private TmpHtm As String = ""
    ''' <summary>
    ''' Stays True until Load has finished, so setting HtmFnt.Text and HtmSiz.Text there does not
    ''' fire a report before any data exists.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Set by ObjSel_Click only after a successful selection, and read then cleared by the next
    ''' Activated, so a report is built once per selection rather than on every activation.
    ''' </summary>
    Private GenRep As Boolean = False
    ''' <summary>
    ''' Ids of the last successful selection, read by Activated.
    ''' </summary>
    Private OidCol() As ObjectId = Nothing
    ''' <summary>
    ''' Nothing until the first report is built, and ReportGenerate and TbrMtx return early while it
    ''' is. Entries without "¦" are entity type headers; entries with it are "name¦value" rows that
    ''' belong to the header above them.
    ''' </summary>
    Private RepLst As List(Of String) = Nothing

    ''' <summary>
    ''' Registry key for the exclusion list and the topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "InqDetLst"

    ''' <summary>
    ''' Default exclusion list used when the registry has no ExcLst value, one property name per
    ''' line; the last name has no trailing newline, so splitting it leaves no empty entry.
    ''' </summary>
    Private Function ExcludeDefault() As String
        Dim TmpStr As String = ""
        TmpStr &= "AcadObject" & System.Environment.NewLine
        TmpStr &= "AlignChange" & System.Environment.NewLine
        TmpStr &= "AnonymousBlockTableRecord" & System.Environment.NewLine
        TmpStr &= "AutoDelete" & System.Environment.NewLine
        TmpStr &= "BlockBegin" & System.Environment.NewLine
        TmpStr &= "BlockEnd" & System.Environment.NewLine
        TmpStr &= "BlockId" & System.Environment.NewLine
        TmpStr &= "CastShadows" & System.Environment.NewLine
        TmpStr &= "ClassID" & System.Environment.NewLine
        TmpStr &= "CloneMeForDragging" & System.Environment.NewLine
        TmpStr &= "CollisionType" & System.Environment.NewLine
        TmpStr &= "ColorChange" & System.Environment.NewLine
        TmpStr &= "Database" & System.Environment.NewLine
        TmpStr &= "DimstyleData" & System.Environment.NewLine
        TmpStr &= "Drawable" & System.Environment.NewLine
        TmpStr &= "DrawableType" & System.Environment.NewLine
        TmpStr &= "EntityColor" & System.Environment.NewLine
        TmpStr &= "ExtensionDictionary" & System.Environment.NewLine
        TmpStr &= "FitData" & System.Environment.NewLine
        TmpStr &= "FontChange" & System.Environment.NewLine
        TmpStr &= "Id" & System.Environment.NewLine
        TmpStr &= "IsCancelling" & System.Environment.NewLine
        TmpStr &= "IsDisposed" & System.Environment.NewLine
        TmpStr &= "IsEraseStatusToggled" & System.Environment.NewLine
        TmpStr &= "IsErased" & System.Environment.NewLine
        TmpStr &= "IsModifiedGraphics" & System.Environment.NewLine
        TmpStr &= "IsModifiedXData" & System.Environment.NewLine
        TmpStr &= "IsNewObject" & System.Environment.NewLine
        TmpStr &= "IsNotifying" & System.Environment.NewLine
        TmpStr &= "IsNotifyEnabled" & System.Environment.NewLine
        TmpStr &= "IsObjectIdsInFlux" & System.Environment.NewLine
        TmpStr &= "IsPersistent" & System.Environment.NewLine
        TmpStr &= "IsReadEnabled" & System.Environment.NewLine
        TmpStr &= "IsReallyClosing" & System.Environment.NewLine
        TmpStr &= "IsTransactionResident" & System.Environment.NewLine
        TmpStr &= "IsUndoing" & System.Environment.NewLine
        TmpStr &= "IsWriteEnabled" & System.Environment.NewLine
        TmpStr &= "HasSaveVersionOverride" & System.Environment.NewLine
        TmpStr &= "HeightChange" & System.Environment.NewLine
        TmpStr &= "LayerId" & System.Environment.NewLine
        TmpStr &= "LineBreak" & System.Environment.NewLine
        TmpStr &= "LinetypeId" & System.Environment.NewLine
        TmpStr &= "MaterialId" & System.Environment.NewLine
        TmpStr &= "NonBreakSpace" & System.Environment.NewLine
        TmpStr &= "NurbsData" & System.Environment.NewLine
        TmpStr &= "ObliqueChange" & System.Environment.NewLine
        TmpStr &= "ObjectBirthVersion" & System.Environment.NewLine
        TmpStr &= "OverlineOff" & System.Environment.NewLine
        TmpStr &= "OverlineOn" & System.Environment.NewLine
        TmpStr &= "OwnerId" & System.Environment.NewLine
        TmpStr &= "ParagraphBreak" & System.Environment.NewLine
        TmpStr &= "PlotStyleNameId" & System.Environment.NewLine
        TmpStr &= "ReceiveShadows" & System.Environment.NewLine
        TmpStr &= "Spline" & System.Environment.NewLine
        TmpStr &= "StackStart" & System.Environment.NewLine
        TmpStr &= "TextStyleId" & System.Environment.NewLine
        TmpStr &= "TrackChange" & System.Environment.NewLine
        TmpStr &= "TreatAsBlockRefForExplode" & System.Environment.NewLine
        TmpStr &= "UnderlineOff" & System.Environment.NewLine
        TmpStr &= "UnderlineOn" & System.Environment.NewLine
        TmpStr &= "UnmanagedObject" & System.Environment.NewLine
        TmpStr &= "WidthChange"
        Return TmpStr
    End Function

    ''' <summary>
    ''' Redraws the existing report in the new font; IsInit blocks the change raised while Load
    ''' restores the saved value.
    ''' </summary>
    Private Sub FntNam_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmFnt.SelectedIndexChanged
        If IsInit = True Then
            Return
        End If
        ReportGenerate()
    End Sub

    Private Sub FntSiz_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmSiz.SelectedIndexChanged
        If IsInit = True Then
            Return
        End If
        ReportGenerate()
    End Sub

    ''' <summary>
    ''' Runs on every activation but only does work when ObjSel_Click has just set GenRep; the
    ''' form's reappearance after picking is what starts the report.
    ''' </summary>
    Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If GenRep = True Then
            RepLst = New List(Of String)
            ' With CR LF line endings, dropping the LF characters and splitting on the first
            ' character of NewLine turns "Id" CR LF "Spline" into {"Id", "Spline"}.
            Dim ExcStr As String = ExcLst.Text.Replace(Chr(Keys.LineFeed), "")
            Dim ExcNam As New List(Of String)(ExcStr.Split(CChar(System.Environment.NewLine)))
            ' The progress bar is sized to the selection count, bumped once per entity after its
            ' rows are added, and stopped before the page is built.
            Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Evaluating:", OidCol.Length)
            Dim DwgDbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            ' One transaction covers all entities and their sub-objects. Everything is opened for
            ' read, and the commit only closes it.
            Using DwgTrs As Transaction = DwgDbs.TransactionManager.StartTransaction
                For Each DwgOid As ObjectId In OidCol
                    ' A sorted dictionary per entity, so its rows come out ordered by property
                    ' name whatever order reflection gives.
                    Dim PrpLst As New SortedDictionary(Of String, String)
                    Using DwgEnt As Entity = DwgTrs.GetObject(DwgOid, OpenMode.ForRead, False)
                        ' The runtime type name becomes the header row for the rows that follow.
                        RepLst.Add(DwgEnt.GetType.Name)
                        For Each Prp As Reflection.PropertyInfo In DwgEnt.GetType().GetProperties
                            Dim PrpNam As String = Prp.Name
                            ' The marker stays in place for excluded names, for empty collections
                            ' and for getters or ToString calls that throw, and such properties
                            ' are then left out of the report.
                            Dim PrpVal As String = "*ERROR*"
                            If Not ExcNam.Contains(PrpNam) Then
                                Select Case PrpNam
                                    ' Attribute references are joined as "Tag: TextString" with
                                    ' "<br>" between them, giving one multi-line cell; HtmText
                                    ' later keeps these breaks while escaping the rest.
                                    Case "AttributeCollection"
                                        Dim AttCol As AttributeCollection = CType(Prp.GetValue(DwgEnt, Nothing), AttributeCollection)
                                        If AttCol.Count > 0 Then
                                            PrpVal = ""
                                            ' The loop counts from 1 and the indexer from 0, so
                                            ' AttNdx - 1 reads every attribute once.
                                            For AttNdx As Long = 1 To AttCol.Count
                                                Dim AttOid As ObjectId = AttCol(AttNdx - 1)
                                                Dim attRef As AttributeReference = AttOid.GetObject(OpenMode.ForRead)
                                                PrpVal &= IIf(SupExtStrings.IsValid(PrpVal), "<br>", "")
                                                PrpVal &= attRef.Tag & ": " & attRef.TextString
                                            Next
                                        End If
                                    ' Dynamic block properties are joined the same way, as "Name:
                                    ' Value".
                                    Case "DynamicBlockReferencePropertyCollection"
                                        Dim DynCol As DynamicBlockReferencePropertyCollection = CType(Prp.GetValue(DwgEnt, Nothing), DynamicBlockReferencePropertyCollection)
                                        If DynCol.Count > 0 Then
                                            PrpVal = ""
                                            For Each DynPrp As DynamicBlockReferenceProperty In DynCol
                                                PrpVal &= IIf(SupExtStrings.IsValid(PrpVal), "<br>", "")
                                                PrpVal &= DynPrp.PropertyName & ": " & DynPrp.Value.ToString
                                            Next
                                        End If
                                    ' Hyperlinks are read from the entity rather than through
                                    ' reflection, and the collection is disposed when the block
                                    ' ends.
                                    Case "Hyperlinks"
                                        Using HypCol As HyperLinkCollection = DwgEnt.Hyperlinks
                                            If HypCol.Count > 0 Then
                                                PrpVal = ""
                                                For Each HypLnk As HyperLink In HypCol
                                                    PrpVal &= IIf(SupExtStrings.IsValid(PrpVal), "<br>", "")
                                                    PrpVal &= HypLnk.Description & " (" & HypLnk.Name & ")"
                                                Next
                                            End If
                                        End Using
                                    Case Else
                                        ' A Nothing value makes ToString throw, which is caught
                                        ' here, so properties that have no value are dropped like
                                        ' failing ones.
                                        Try
                                            Dim objInst As Object = Prp.GetValue(DwgEnt, Nothing)
                                            PrpVal = objInst.ToString()
                                        Catch ex As System.Exception
                                            ' Nothing here
                                        End Try
                                End Select
                            End If
                            If PrpVal <> "*ERROR*" Then
                                ' One pair of enclosing parentheses is stripped, so a point
                                ' "(1,2,3)" shows as "1,2,3".
                                If PrpVal.StartsWith("(") AndAlso PrpVal.EndsWith(")") Then PrpVal = PrpVal.Substring(1, PrpVal.Length - 2)
                                PrpLst.Add(PrpNam, PrpVal)
                            End If
                        Next
                        ' Extra geometry rows are chosen by the exact runtime type name, so a
                        ' subclass with another name gets only the reflected rows.
                        Select Case DwgEnt.GetType.Name
                            Case "Face"
                                Dim FacVal As String = ""
                                Dim ent As Face = DwgEnt
                                ' A Face always has four corners, 0 to 3, listed one per line.
                                For i As Short = 0 To 3
                                    FacVal &= IIf(SupExtStrings.IsValid(FacVal), "<br>", "")
                                    FacVal &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(ent.GetVertexAt(i)), True)
                                Next
                                PrpLst.Add("Vertices", FacVal)
                            Case "Mline"
                                Dim FacVal As String = ""
                                Dim ent As Mline = DwgEnt
                                For i As Integer = 0 To ent.NumberOfVertices - 1
                                    FacVal &= IIf(SupExtStrings.IsValid(FacVal), "<br>", "")
                                    FacVal &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(ent.VertexAt(i)), False)
                                Next
                                PrpLst.Add("Vertices", FacVal)
                            Case "PolyFaceMesh"
                                Dim ent As PolyFaceMesh = DwgEnt
                                Dim fNdx As Integer = 1
                                Dim vNdx As Integer = 1
                                ' Index labels are zero-padded to the digit count of the total so
                                ' that they sort in numeric order in the dictionary; with 12 faces
                                ' the format is "00", so FaceIndex(02) comes before FaceIndex(10).
                                Dim fFmt As String = StrDup(ent.NumFaces.ToString.Length, "0")
                                Dim vFmt As String = StrDup(ent.NumVertices.ToString.Length, "0")
                                ' Enumerating the mesh yields both vertex and face-record
                                ' sub-entities, so the two separate counters number each kind from
                                ' 1.
                                For Each VtxOid As ObjectId In ent
                                    ' Sub-entities are opened even on locked layers, which the
                                    ' fourth argument allows.
                                    Dim vSub As Entity = DwgTrs.GetObject(VtxOid, OpenMode.ForRead, False, True)
                                    If TypeOf vSub Is PolyFaceMeshVertex Then
                                        Dim vInst As PolyFaceMeshVertex = CType(vSub, PolyFaceMeshVertex)
                                        Dim pVal As String = vInst.Position.ToString.Replace("(", "").Replace(")", "")
                                        PrpLst.Add("Vertex(" & vNdx.ToString(vFmt) & ")", pVal)
                                        vNdx += 1
                                    ElseIf TypeOf vSub Is FaceRecord Then
                                        Dim fInst As FaceRecord = CType(vSub, FaceRecord)
                                        Dim fVal As String = ""
                                        ' The face record's four vertex indices are joined with
                                        ' commas into one value.
                                        For i As Integer = 0 To 3
                                            fVal &= IIf(i > 0, ",", "")
                                            fVal &= fInst.GetVertexAt(i).ToString
                                        Next
                                        PrpLst.Add("FaceIndex(" & fNdx.ToString(fFmt) & ")", fVal)
                                        fNdx += 1
                                    End If
                                Next
                            Case "PolygonMesh"
                                Dim ent As PolygonMesh = DwgEnt
                                ' Only simple meshes get vertex rows. Padding comes from M times
                                ' N, computed as Long so the product cannot overflow Integer; for
                                ' 20 by 30 that is 600, giving format "000".
                                If ent.PolyMeshType = PolyMeshType.SimpleMesh Then
                                    Dim vNdx As Integer = 1
                                    Dim vLnt As Long = CLng(ent.MSize) * ent.NSize
                                    Dim vFmt As String = StrDup(vLnt.ToString.Length, "0")
                                    For Each VtxOid As ObjectId In ent
                                        Dim vSub As Entity = DwgTrs.GetObject(VtxOid, OpenMode.ForRead)
                                        If TypeOf vSub Is PolygonMeshVertex Then
                                            Dim vInst As PolygonMeshVertex = CType(vSub, PolygonMeshVertex)
                                            Dim pVal As String = vInst.Position.ToString.Replace("(", "").Replace(")", "")
                                            PrpLst.Add("Vertex(" & vNdx.ToString(vFmt) & ")", pVal)
                                            vNdx += 1
                                        End If
                                    Next
                                End If
                            ' Lightweight polyline vertices are read by index rather than as
                            ' sub-entities.
                            Case "Polyline"
                                Dim PlyVal As String = ""
                                Dim ent As Polyline = DwgEnt
                                For i As Integer = 0 To ent.NumberOfVertices - 1
                                    PlyVal &= IIf(SupExtStrings.IsValid(PlyVal), "<br>", "")
                                    PlyVal &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(ent.GetPoint3dAt(i)), False)
                                Next
                                PrpLst.Add("Vertices", PlyVal)
                            Case "Polyline2d"
                                Dim PlyVal As String = ""
                                Dim ent As Polyline2d = DwgEnt
                                ' 2D polyline vertices are separate objects and are opened through
                                ' the transaction one by one.
                                For Each VtxOid As ObjectId In ent
                                    Dim vSub As Vertex2d = DwgTrs.GetObject(VtxOid, OpenMode.ForRead)
                                    PlyVal &= IIf(SupExtStrings.IsValid(PlyVal), "<br>", "")
                                    PlyVal &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(vSub.Position), False)
                                Next
                                PrpLst.Add("Vertices", PlyVal)
                            Case "Polyline3d"
                                Dim PlyVal As String = ""
                                Dim ent As Polyline3d = DwgEnt
                                ' 3D polyline vertices are opened the same way, with the point
                                ' string's second argument True, as for Face, Solid and Spline.
                                For Each VtxOid As ObjectId In ent
                                    Dim vSub As PolylineVertex3d = DwgTrs.GetObject(VtxOid, OpenMode.ForRead)
                                    PlyVal &= IIf(SupExtStrings.IsValid(PlyVal), "<br>", "")
                                    PlyVal &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(vSub.Position), True)
                                Next
                                PrpLst.Add("Vertices", PlyVal)
                            Case "RasterImage"
                                Dim imgEnt As RasterImage = DwgEnt
                                ' The image definition is opened even if erased, which the third
                                ' argument allows.
                                Dim imgDef As RasterImageDef = DwgTrs.GetObject(imgEnt.ImageDefId, OpenMode.ForRead, True)
                                PrpLst.Add("ActiveFile", imgDef.ActiveFileName)
                                PrpLst.Add("ColorDepth", imgDef.ColorDepth.ToString)
                                PrpLst.Add("FileType", imgDef.FileType)
                                PrpLst.Add("Height", imgEnt.Orientation.Yaxis.Length.ToString)
                                PrpLst.Add("Origin", imgEnt.Orientation.Origin.ToString)
                                PrpLst.Add("Organization", imgDef.Organization.ToString)
                                ' This is the angle from the world X axis to the image X axis,
                                ' counterclockwise about Z, between 0 and 360 degrees.
                                PrpLst.Add("Rotation", SupGenConvert.Rad2Deg(New Vector3d(1, 0, 0).GetAngleTo(imgEnt.Orientation.Xaxis, Vector3d.ZAxis)))
                                ' Pixel dimensions appear as "XxY", for example "640x480".
                                PrpLst.Add("Pixels", imgDef.Size.X.ToString & "x" & imgDef.Size.Y.ToString)
                                PrpLst.Add("ResolutionUnits", imgDef.ResolutionUnits.ToString)
                                PrpLst.Add("SourceFile", imgDef.SourceFileName)
                                PrpLst.Add("Width", imgEnt.Orientation.Xaxis.Length.ToString)
                                ' The corners are reordered to 0, 3, 2, 1 and copied back, so
                                ' original corner 0 becomes BoundaryLL, 3 becomes BoundaryUL, 2
                                ' becomes BoundaryUR and 1 becomes BoundaryLR.
                                Dim tmpCol As Point3dCollection = imgEnt.GetVertices
                                Dim accCol As New Point3dCollection
                                accCol.Add(tmpCol(0))
                                accCol.Add(tmpCol(3))
                                accCol.Add(tmpCol(2))
                                accCol.Add(tmpCol(1))
                                tmpCol.Clear()
                                For ndx As Integer = 0 To 3
                                    tmpCol.Add(accCol(ndx))
                                Next
                                PrpLst.Add("BoundaryLL", tmpCol(0).ToString)
                                PrpLst.Add("BoundaryUL", tmpCol(1).ToString)
                                PrpLst.Add("BoundaryUR", tmpCol(2).ToString)
                                PrpLst.Add("BoundaryLR", tmpCol(3).ToString)
                            Case "Solid"
                                Dim SolVal As String = ""
                                Dim ent As Solid = DwgEnt
                                ' The four corners are written in the order 0, 1, 3, 2 as one
                                ' multi-line value.
                                SolVal &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(ent.GetPointAt(0)), True) & "<br>"
                                SolVal &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(ent.GetPointAt(1)), True) & "<br>"
                                SolVal &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(ent.GetPointAt(3)), True) & "<br>"
                                SolVal &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(ent.GetPointAt(2)), True)
                                PrpLst.Add("Vertices", SolVal)
                            Case "Spline"
                                Dim ent As Spline = DwgEnt
                                ' Control points are listed only when there are any, and fit
                                ' points only when the spline carries fit data.
                                If ent.NumControlPoints > 0 Then
                                    Dim resVal As String = ""
                                    For i As Integer = 0 To ent.NumControlPoints - 1
                                        resVal &= IIf(SupExtStrings.IsValid(resVal), "<br>", "")
                                        resVal &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(ent.GetControlPointAt(i)), True)
                                    Next
                                    PrpLst.Add("ControlPoints", resVal)
                                End If
                                If ent.HasFitData Then
                                    Dim ftsVal As String = ""
                                    For i As Integer = 0 To ent.NumFitPoints - 1
                                        ftsVal &= IIf(SupExtStrings.IsValid(ftsVal), "<br>", "")
                                        ftsVal &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(ent.GetFitPointAt(i)), True)
                                    Next
                                    PrpLst.Add("FitPoints", ftsVal)
                                End If
                        End Select
                    End Using
                    ' Rows follow the type header in key order. "¦" separates name and value for
                    ' ReportGenerate and TbrMtx, which show only the first two parts if a value
                    ' also contains "¦".
                    For Each PrpDct As KeyValuePair(Of String, String) In PrpLst
                        RepLst.Add(PrpDct.Key & "¦" & PrpDct.Value)
                    Next
                    Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                Next
                ' The transaction only read objects, so the commit just ends it.
                DwgTrs.Commit()
            End Using
            Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
            ReportGenerate()
        End If
        ' Cleared outside the If, so any later activation without a new selection does nothing.
        GenRep = False
    End Sub

    ''' <summary>
    ''' Font and size go to a shared AppGenSet key, and the exclusion list goes under this tool's
    ''' own key.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmFnt", HtmFnt.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmSiz", HtmSiz.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ExcLst", ExcLst.Text)
    End Sub

    ''' <summary>
    ''' This works for the whole form because Load sets KeyPreview, so Escape reaches the form
    ''' before the focused control.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills the font list, restores the saved settings with defaults, fixes the temp file path,
    ''' and clears IsInit last so the restores do not trigger a report.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim MyFam As FontFamily
        For Each MyFam In FontFamily.Families
            HtmFnt.Items.Add(MyFam.Name)
        Next
        HtmFnt.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmFnt", "Arial")
        ' The size text must start with the HTML size digit and carry the point size at positions
        ' 3 and 4; ReportGenerate reads "2 (10 pt)" as size "2" and "10" points.
        HtmSiz.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmSiz", "2 (10 pt)")
        ExcLst.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ExcLst", ExcludeDefault())
        ' Clears the selection the restored text leaves in the box.
        ExcLst.SelectionStart = 0
        ExcLst.SelectionLength = 0
        TmpHtm = Path.GetTempPath & "tempfile.htm"
        Me.KeyPreview = True
        IsInit = False
    End Sub

    Private Sub ObjSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ObjSel.Click
        ' Hiding the form lets the user pick in the drawing and keeps this handler from running again
        ' until the pick ends. (Not disabled as well: Mono then never deactivates the hidden modal
        ' dialog, so showing it again raises no Activated.)
        Me.Hide()
        Dim ed As Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim objSet As PromptSelectionResult = Nothing
        ' Any pickfirst selection is used as is; only when there is none is the user prompted.
        If ed.SelectImplied().Value Is Nothing Then
            Dim opt As New PromptSelectionOptions()
            opt.MessageForAdding = vbLf & "DS> Select Objects: "
            objSet = ed.GetSelection(opt)
        Else
            objSet = ed.SelectImplied
        End If
        ' A cancelled or empty pick leaves OidCol and GenRep as they were, so no new report is
        ' built.
        If objSet.Status = PromptStatus.OK Then
            OidCol = objSet.Value.GetObjectIds
            GenRep = True
        End If
        ' Showing the form raises Activated, which builds the report from the new ids.
        SelTbr.Focus()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole page from RepLst on every call, so it can serve both new data and font or
    ''' size changes.
    ''' </summary>
    Private Sub ReportGenerate()
        If RepLst Is Nothing Then Return
        ' The drawing path from DWGPREFIX and DWGNAME is used, HTML-encoded, as both the title and
        ' the heading.
        Dim filNam As String = Bricscad.ApplicationServices.Application.GetSystemVariable("DWGPREFIX") & Bricscad.ApplicationServices.Application.GetSystemVariable("DWGNAME")
        Dim BodTag As String = "<font face='" & HtmFnt.Text & "' size='" & HtmSiz.Text.Substring(0, 1) & "'>"
        Dim BodEnd As String = "</font>"
        Dim HtmStr As New StringBuilder(100000)
        HtmStr.Append("<html><body>")
        HtmStr.Append("<title>" & System.Net.WebUtility.HtmlEncode(filNam) & "</title>")
        HtmStr.Append("<div align='center'>")
        HtmStr.Append(BodTag & "<h3>Object List</h3>" & BodEnd)
        HtmStr.Append(BodTag & "<b>" & System.Net.WebUtility.HtmlEncode(filNam) & "</b>" & BodEnd & "<br>")
        ' The date and time are taken when the page is built, so a font change also updates them.
        HtmStr.Append(BodTag & Format(Now(), "Long Date") & "  " & Format(Now(), "Long Time") & BodEnd & "<br>")
        HtmStr.Append("<br>")
        ' Substring(3, 2).Trim takes the point size: "2 (10 pt)" gives "10", and "1 (8 pt)" gives
        ' "8 " trimmed to "8".
        HtmStr.Append("<table border='0' cellpadding='0' bordercolor='#000000' style='border-collapse: collapse; font-family: " & HtmFnt.Text & "; font-size: " & HtmSiz.Text.Substring(3, 2).Trim & "pt'>")
        For Each s As String In RepLst
            HtmStr.Append("<tr>")
            ' Header rows span all three columns on a grey background; property rows put the name
            ' right-aligned, a colon, and then the value.
            If Not s.Contains("¦") Then
                HtmStr.Append("<td bgcolor='#F0F0F0' colspan='3'><b>" & HtmText(s) & "</b></td>")
            Else
                Dim PrpLst As New List(Of String)(s.Split("¦"))
                HtmStr.Append("<td align='right' valign='top'>" & HtmText(PrpLst(0)) & "</td>")
                HtmStr.Append("<td valign='top'>:&nbsp;</td>")
                HtmStr.Append("<td>" & HtmText(PrpLst(1)) & "</td>")
            End If
            HtmStr.Append("</tr>")
        Next
        HtmStr.Append("</table>")
        HtmStr.Append("</div>")
        HtmStr.Append("</body></html>")
        ' The temp file is overwritten, not appended, in the system default encoding.
        Using sw As New StreamWriter(TmpHtm, False, System.Text.Encoding.Default)
            sw.Write(HtmStr.ToString) : sw.Close()
        End Using
        WebWin.SuspendLayout()
        WebWin.Navigate(TmpHtm)
        ' Messages are pumped until the browser finishes loading, so layout resumes on a complete
        ' page.
        While WebWin.IsBusy = True
            SupGenSystem.DoEvents()
        End While
        WebWin.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Each segment between "&lt;br&gt;" is encoded on its own, so the breaks added while gathering
    ''' values survive while other markup is escaped; "a&lt;b" then "&lt;br&gt;" then "c" becomes
    ''' "a&amp;lt;b&lt;br&gt;c".
    ''' </summary>
    Private Function HtmText(ByVal TxtVal As String) As String
        Dim TxtPrt() As String = TxtVal.Split(New String() {"<br>"}, StringSplitOptions.None)
        For ndx As Integer = 0 To TxtPrt.Length - 1
            TxtPrt(ndx) = System.Net.WebUtility.HtmlEncode(TxtPrt(ndx))
        Next
        Return String.Join("<br>", TxtPrt)
    End Function

    Private Sub TooSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TooSav.Click
        ' Save, print and preview all act on the page currently in the browser.
        WebWin.ShowSaveAsDialog()
    End Sub

    Private Sub TooPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TooPrt.Click
        WebWin.ShowPrintDialog()
    End Sub

    Private Sub TooPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TooPre.Click
        WebWin.ShowPrintPreviewDialog()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' The help topic is chosen by ObjKey.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        ' The copy and the Excel and Word exports all take the rendered page from the browser, not
        ' RepLst.
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub

    Private Sub TbrMtx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrMtx.Click
        ' Builds a temporary two-column grid that mirrors RepLst row for row and hands it to
        ' SupExtDataGrid.SendToTable; the grid is disposed afterwards.
        If RepLst Is Nothing Then Return
        Using tb As New DataGridView
            tb.SuspendLayout()
            tb.AllowUserToAddRows = False
            tb.ColumnHeadersVisible = False
            tb.RowHeadersVisible = False
            tb.Columns.Add("Col1", "Field")
            tb.Columns.Add("Col2", "Value")
            ' All rows are created up front so the loop can fill them by index.
            tb.Rows.Add(RepLst.Count)
            Dim row As Integer = 0
            For Each s As String In RepLst
                Dim clr As Color = Color.White
                If Not s.Contains("¦") Then
                    tb(0, row).Value = s
                    ' Header rows get the same grey as #F0F0F0 in the HTML page, and their value
                    ' cell stays empty.
                    clr = Color.FromArgb(255, 240, 240, 240)
                Else
                    Dim PrpLst As New List(Of String)(s.Split("¦"))
                    tb(0, row).Value = PrpLst(0)
                    ' Values are copied raw, so multi-line values keep their literal "<br>" text
                    ' here.
                    tb(1, row).Value = PrpLst(1)
                End If
                For col As Integer = 0 To 1
                    tb(col, row).Style.BackColor = clr
                Next
                row += 1
            Next
            tb.ResumeLayout()
            SupExtDataGrid.SendToTable(tb)
        End Using
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub

End Class
