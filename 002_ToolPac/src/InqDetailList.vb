' Builds a property report for drawing entities the user picks and shows it as HTML in the
' embedded browser. The pick button hides the form, stores the chosen object ids and sets a flag.
' When the form is shown again, its Activated handler reads each entity in one transaction and
' lists its public properties by reflection, except names in the exclusion box. It also adds extra
' geometry rows for some entity types and collects everything in one flat list of lines.
' ReportGenerate turns that list into an HTML table, writes it to a temp file and loads it into
' the browser, where the toolbar buttons save, print, copy or export it. Font, size and exclusion
' settings are read from the registry on load and written back on close.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
'-
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.Geometry
Imports IntelliCAD.EditorInput
Imports icSysVar = IntelliCAD.ApplicationServices
'-
''' <summary>
''' This form lists reflected entity properties, minus the names in the exclude box, plus extra
''' geometry for some entity types. The output is an HTML report shown in WebWin.
''' </summary>
Public Class InqDetailList
    '/// Form contains the list of Object details {Tools - User Info - List}
    '/// --------------------------------------------------------------------------------------------------
    '/// SplCon
    '/// |-----+-----------------------+-----------------------------------------------------------------|
    '/// |     |  ExcFrm               |  ResFrm                                                         | 
    '/// |     |  ----------           |  ----------                                                     |
    '/// |     |  ExcPan               |  ResPan                                                         |
    '/// |     |  ExcLst               |  WebWin                                                         |
    '/// |     |  ----------           |  ----------                                                     |
    '/// |     |  SelTbr               |  ResTbr                                                         |
    '/// |-----+-----------------------+-----------------------------------------------------------------|
    '/// |  SelTbr: ObjSel                                                                               | Tools
    '/// |-----+-----------------------------------------------------------------------------------------|
    '/// |  ResTbr: TooSav | TooPrt | TooPre ~ TbrCpy | TbrMtx | TbrExl | TbrWrd ~ HtmFnt | HtmSiz | ShoHlp | Tools
    '/// --------------------------------------------------------------------------------------------------
    Private TmpHtm As String = ""
    ''' <summary>
    ''' Stays True until MainForm_Load has filled the font and size boxes, so their selection-change
    ''' handlers do not build a report while those boxes are being set up.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Set by ObjSel_Click after a successful pick and cleared at the end of every Activated event,
    ''' so only the activation that follows a pick rebuilds the list.
    ''' </summary>
    Private GenRep As Boolean = False
    ''' <summary>
    ''' Ids of the last picked entities; read only by the Activated handler while GenRep is True.
    ''' </summary>
    Private OidCol() As ObjectId = Nothing
    ''' <summary>
    ''' Flat report lines shared by the HTML and grid outputs: either an entity type name alone, or
    ''' a property name and value joined by the broken-bar character. It stays Nothing until a first
    ''' selection is evaluated, and ReportGenerate and TbrMtx_Click return early while it is
    ''' Nothing.
    ''' </summary>
    Private RepLst As List(Of String) = Nothing
    ''' <summary>
    ''' Registry key for the saved exclusion list, also passed to ShowHelp as the help topic key.
    ''' </summary>
    Private ObjKey As String = "InqDetLst"
    '
    Private Function ExcludeDefault() As String
        ' Default exclusion text, one property name per line, used by MainForm_Load when the
        ' registry holds no saved list; the reflection loop skips every name listed here.
        ExcludeDefault = ""
        ExcludeDefault &= "AcadObject" & Environment.NewLine & _
            "AlignChange" & Environment.NewLine & _
            "AnonymousBlockTableRecord" & Environment.NewLine & _
            "AutoDelete" & Environment.NewLine & _
            "BlockBegin" & Environment.NewLine & _
            "BlockEnd" & Environment.NewLine & _
            "BlockId" & Environment.NewLine & _
            "CastShadows" & Environment.NewLine & _
            "ClassID" & Environment.NewLine & _
            "CloneMeForDragging" & Environment.NewLine & _
            "CollisionType" & Environment.NewLine & _
            "ColorChange" & Environment.NewLine & _
            "Database" & Environment.NewLine & _
            "DimstyleData" & Environment.NewLine & _
            "Drawable" & Environment.NewLine & _
            "DrawableType" & Environment.NewLine & _
            "EntityColor" & Environment.NewLine & _
            "ExtensionDictionary" & Environment.NewLine & _
            "FitData" & Environment.NewLine & _
            "FontChange" & Environment.NewLine & _
            "Id" & Environment.NewLine & _
            "IsCancelling" & Environment.NewLine & _
            "IsDisposed" & Environment.NewLine & _
            "IsEraseStatusToggled" & Environment.NewLine & _
            "IsErased" & Environment.NewLine & _
            "IsModifiedGraphics" & Environment.NewLine & _
            "IsModifiedXData" & Environment.NewLine & _
            "IsNewObject" & Environment.NewLine & _
            "IsNotifying" & Environment.NewLine & _
            "IsNotifyEnabled" & Environment.NewLine & _
            "IsObjectIdsInFlux" & Environment.NewLine & _
            "IsPersistent" & Environment.NewLine & _
            "IsReadEnabled" & Environment.NewLine & _
            "IsReallyClosing" & Environment.NewLine & _
            "IsTransactionResident" & Environment.NewLine & _
            "IsUndoing" & Environment.NewLine & _
            "IsWriteEnabled" & Environment.NewLine & _
            "HasSaveVersionOverride" & Environment.NewLine & _
            "HeightChange" & Environment.NewLine & _
            "LayerId" & Environment.NewLine & _
            "LineBreak" & Environment.NewLine & _
            "LinetypeId" & Environment.NewLine & _
            "MaterialId" & Environment.NewLine & _
            "NonBreakSpace" & Environment.NewLine & _
            "NurbsData" & Environment.NewLine & _
            "ObliqueChange" & Environment.NewLine & _
            "ObjectBirthVersion" & Environment.NewLine & _
            "OverlineOff" & Environment.NewLine & _
            "OverlineOn" & Environment.NewLine & _
            "OwnerId" & Environment.NewLine & _
            "ParagraphBreak" & Environment.NewLine & _
            "PlotStyleNameId" & Environment.NewLine & _
            "ReceiveShadows" & Environment.NewLine & _
            "Spline" & Environment.NewLine & _
            "StackStart" & Environment.NewLine & _
            "TextStyleId" & Environment.NewLine & _
            "TrackChange" & Environment.NewLine & _
            "TreatAsBlockRefForExplode" & Environment.NewLine & _
            "UnderlineOff" & Environment.NewLine & _
            "UnderlineOn" & Environment.NewLine & _
            "UnmanagedObject" & Environment.NewLine & _
            "WidthChange"
    End Function
    ''' <summary>
    ''' Rebuilds the HTML from the existing RepLst with the new font; no entity is read again.
    ''' </summary>
    Private Sub FntNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmFnt.SelectedIndexChanged
        If IsInit Then Exit Sub
        '-
        ReportGenerate()
    End Sub
    ''' <summary>
    ''' Same as the font handler, for the size choice.
    ''' </summary>
    Private Sub FntSiz_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmSiz.SelectedIndexChanged
        If IsInit Then Exit Sub
        '-
        ReportGenerate()
    End Sub
    ''' <summary>
    ''' Runs on every activation but does work only right after ObjSel_Click has stored a selection
    ''' and shown the form again.
    ''' </summary>
    Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        If (GenRep) Then
            RepLst = New List(Of String)
            ' Turns the exclusion box text into a list of names; the Contains test below matches
            ' each property name against it exactly and case-sensitively.
            Dim ExcLstAry As New List(Of String)(ExcLst.Text.Replace(vbLf, "").Split(Environment.NewLine))
            Call ProgressInit(ActEdt(), "Evaluating:", OidCol.Length)
            ' All entities are opened read-only inside one transaction on the active document's
            ' database, which is committed after the loop.
            Using TraTrn As Transaction = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                For Each Oid As ObjectId In OidCol
                    ' A sorted dictionary, so each entity's reflected properties and the extra
                    ' geometry rows below print in alphabetical key order rather than reflection
                    ' order.
                    Dim DatTbl As New SortedDictionary(Of String, String)
                    Using CurEnt As Entity = DirectCast(TraTrn.GetObject(Oid, OpenMode.ForRead, False), Entity)
                        ' Type name line with no separator; both outputs show it as a grey heading
                        ' row.
                        RepLst.Add(CurEnt.GetType().Name)
                        For Each pInfo As Reflection.PropertyInfo In CurEnt.GetType().GetProperties()
                            Dim PrpNam As String = pInfo.Name
                            ' The *ERROR* value acts as a marker. It stays when the name is
                            ' excluded, when a collection is empty or when a getter throws, and
                            ' any property still holding it is left out of the table.
                            Dim PrpVal As String = "*ERROR*"
                            If Not ExcLstAry.Contains(PrpNam) Then
                                ' Collections are expanded item by item because their ToString
                                ' gives only a type name. Each item becomes "tag: text", and
                                ' SupExtStrings.IsValid decides whether a <br> separator goes
                                ' before it.
                                If PrpNam = "AttributeCollection" Then
                                    Dim ACol As Teigha.DatabaseServices.AttributeCollection = pInfo.GetValue(CurEnt, Nothing)
                                    If ACol.Count > 0 Then
                                        PrpVal = ""
                                        For iA As Long = 1 To ACol.Count
                                            Dim CurObj As ObjectId = ACol(iA - 1)
                                            ' Each attribute is opened through its id while the
                                            ' transaction above is active.
                                            Dim CurAttr As AttributeReference = CurObj.GetObject(OpenMode.ForRead)
                                            PrpVal &= IIf(SupExtStrings.IsValid(PrpVal), "<br>", "")
                                            PrpVal &= CurAttr.Tag & ": " & CurAttr.TextString
                                        Next
                                    End If
                                ElseIf PrpNam = "DynamicBlockReferencePropertyCollection" Then
                                    ' Dynamic block properties are listed as "name: value", using
                                    ' each value's ToString.
                                    Dim dbCol As DynamicBlockReferencePropertyCollection = DirectCast(pInfo.GetValue(CurEnt, Nothing), DynamicBlockReferencePropertyCollection)
                                    If dbCol.Count > 0 Then
                                        PrpVal = ""
                                        For Each dynBlk As DynamicBlockReferenceProperty In dbCol
                                            PrpVal &= IIf(SupExtStrings.IsValid(PrpVal), "<br>", "")
                                            PrpVal &= dynBlk.PropertyName & ": " & dynBlk.Value.ToString
                                        Next
                                    End If
                                ElseIf PrpNam = "Hyperlinks" Then
                                    ' Hyperlinks are written as the description followed by the
                                    ' name in parentheses.
                                    If CurEnt.Hyperlinks.Count > 0 Then
                                        PrpVal = ""
                                        Using HlnCol As HyperLinkCollection = CurEnt.Hyperlinks
                                            For Each curLnk As HyperLink In HlnCol
                                                PrpVal &= IIf(SupExtStrings.IsValid(PrpVal), "<br>", "")
                                                PrpVal &= curLnk.Description & " (" & curLnk.Name & ")"
                                            Next
                                        End Using
                                    End If
                                Else
                                    ' Any other property is shown by its ToString. A getter that
                                    ' throws, or a Nothing value whose ToString call throws,
                                    ' leaves the marker in place, so that row is dropped.
                                    Try
                                        Dim PrpObj As Object = pInfo.GetValue(CurEnt, Nothing)
                                        PrpVal = PrpObj.ToString()
                                    Catch ex As System.Exception
                                        'do nothing
                                    End Try
                                End If
                            End If
                            If PrpVal <> "*ERROR*" Then
                                ' Strips one pair of outer parentheses, so a point printed as
                                ' (1,2,0) is shown as 1,2,0.
                                If PrpVal.StartsWith("(") AndAlso PrpVal.EndsWith(")") Then
                                    PrpVal = PrpVal.Substring(1, PrpVal.Length - 2)
                                End If
                                DatTbl.Add(PrpNam, PrpVal)
                            End If
                        Next
                        '- Additional Property information section for Entity types
                        Select Case CurEnt.GetType().Name
                            ' Extra rows are chosen by the exact runtime type name, so a type with
                            ' any other name gets none. These rows join the same sorted table as
                            ' the reflected properties.
                            Case "Face"
                                Dim pnt1 As String = ""
                                Dim flNow As Face = CType(CurEnt, Face)
                                ' A face has four corners, indexed 0 to 3, listed one per line.
                                For ii As Short = 0 To 3
                                    pnt1 &= IIf(SupExtStrings.IsValid(pnt1), "<br>", "")
                                    pnt1 &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(flNow.GetVertexAt(ii)), True)
                                Next
                                DatTbl.Add("Vertices", pnt1)
                            Case "Mline"
                                Dim pnt1 As String = ""
                                Dim clEnt As Mline = CType(CurEnt, Mline)
                                For ii As Integer = 0 To clEnt.NumberOfVertices - 1
                                    pnt1 &= IIf(SupExtStrings.IsValid(pnt1), "<br>", "")
                                    pnt1 &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(clEnt.VertexAt(ii)), False)
                                Next
                                DatTbl.Add("Vertices", pnt1)
                            Case "PolyFaceMesh"
                                Dim flNow As PolyFaceMesh = CType(CurEnt, PolyFaceMesh)
                                ' Vertices and face records are numbered separately, each starting
                                ' at 1, as the mesh's child objects are read in order.
                                Dim nbrFac As Integer = 1
                                Dim nbrVrt As Integer = 1
                                ' Zero-padded number formats sized to the digit count of the
                                ' totals. With 12 faces the format is 00, giving FaceIndex(01) to
                                ' FaceIndex(12), so the string-sorted table keeps them in numeric
                                ' order.
                                Dim faccen As String = StrDup(flNow.NumFaces.ToString().Length, "0")
                                Dim vrtcen As String = StrDup(flNow.NumVertices.ToString().Length, "0")
                                For Each ii As ObjectId In flNow
                                    ' A mesh's children are read by id; only vertices and face
                                    ' records add rows, and any other child is skipped.
                                    Dim subent As Entity = TraTrn.GetObject(ii, OpenMode.ForRead, False, True)
                                    If TypeOf (subent) Is PolyFaceMeshVertex Then
                                        Dim pfmVer As Point3d = CType(subent, PolyFaceMeshVertex).Position
                                        Dim pnt1 As String = pfmVer.ToString().Replace("(", "").Replace(")", "")
                                        DatTbl.Add("Vertex(" & nbrVrt.ToString(vrtcen) & ")", pnt1)
                                        nbrVrt += 1
                                    ElseIf TypeOf (subent) Is FaceRecord Then
                                        Dim pfmFac As FaceRecord = CType(subent, FaceRecord)
                                        Dim pfmPnt As String = ""
                                        ' Each face record lists its four vertex indexes as
                                        ' returned by GetVertexAt, separated by commas.
                                        For ipf As Integer = 0 To 3
                                            pfmPnt &= IIf(ipf > 0, ",", "")
                                            pfmPnt &= pfmFac.GetVertexAt(ipf).ToString()
                                        Next
                                        DatTbl.Add("FaceIndex(" & nbrFac.ToString(faccen) & ")", pfmPnt)
                                        nbrFac += 1
                                    End If
                                Next
                            Case "PolygonMesh"
                                Dim plymsh As PolygonMesh = CType(CurEnt, PolygonMesh)
                                ' Only simple meshes are listed; any other mesh type leaves the
                                ' Select with no extra rows.
                                If plymsh.PolyMeshType <> Teigha.DatabaseServices.PolyMeshType.SimpleMesh Then
                                    Exit Select
                                End If
                                Dim nbrVrt As Integer = 1
                                ' The padding width comes from M times N; for example, a 4 by 5
                                ' mesh has 20 vertices and the format 00.
                                Dim vrtcen As String = StrDup((plymsh.MSize * plymsh.NSize).ToString().Length, "0")
                                For Each ii As ObjectId In plymsh
                                    Dim subent As Entity = TraTrn.GetObject(ii, OpenMode.ForRead)
                                    If TypeOf (subent) Is PolygonMeshVertex Then
                                        Dim pmVer As Point3d = CType(subent, PolygonMeshVertex).Position
                                        Dim pnt1 As String = pmVer.ToString().Replace("(", "").Replace(")", "")
                                        DatTbl.Add("Vertex(" & nbrVrt.ToString(vrtcen) & ")", pnt1)
                                        nbrVrt += 1
                                    End If
                                Next
                            Case "Polyline"
                                Dim pnt1 As String = ""
                                Dim plne As Polyline = CType(CurEnt, Polyline)
                                For ii As Integer = 0 To plne.NumberOfVertices - 1
                                    pnt1 &= IIf(SupExtStrings.IsValid(pnt1), "<br>", "")
                                    pnt1 &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(plne.GetPoint3dAt(ii)), False)
                                Next
                                DatTbl.Add("Vertices", pnt1)
                            Case "Polyline2d"
                                Dim pnt1 As String = ""
                                Dim plne As Polyline2d = CType(CurEnt, Polyline2d)
                                ' 2D and 3D polylines hold their vertices as child objects, so
                                ' each is opened by id, while the Polyline case above reads points
                                ' by index.
                                For Each ii As ObjectId In plne
                                    Dim subent As Vertex2d = TraTrn.GetObject(ii, OpenMode.ForRead)
                                    pnt1 &= IIf(SupExtStrings.IsValid(pnt1), "<br>", "")
                                    pnt1 &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(subent.Position), False)
                                Next
                                DatTbl.Add("Vertices", pnt1)
                            Case "Polyline3d"
                                Dim pnt1 As String = ""
                                Dim plne As Polyline3d = CType(CurEnt, Polyline3d)
                                For Each ii As ObjectId In plne
                                    Dim subent As PolylineVertex3d = TraTrn.GetObject(ii, OpenMode.ForRead)
                                    pnt1 &= IIf(SupExtStrings.IsValid(pnt1), "<br>", "")
                                    pnt1 &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(subent.Position), True)
                                Next
                                DatTbl.Add("Vertices", pnt1)
                            Case "RasterImage"
                                Dim imgNor As RasterImage = CType(CurEnt, RasterImage)
                                ' The image definition supplies the file, pixel and resolution
                                ' data, while the image entity supplies its placement.
                                Dim imgDef As RasterImageDef = TraTrn.GetObject(imgNor.ImageDefId, OpenMode.ForRead, True)
                                DatTbl.Add("ActiveFile", imgDef.ActiveFileName)
                                DatTbl.Add("ColorDepth", imgDef.ColorDepth.ToString())
                                DatTbl.Add("FileType", imgDef.FileType)
                                ' Width and Height are the lengths of the orientation axes, in
                                ' drawing units.
                                DatTbl.Add("Height", imgNor.Orientation.Yaxis.Length.ToString())
                                DatTbl.Add("Origin", imgNor.Orientation.Origin.ToString())
                                DatTbl.Add("Organization", imgDef.Organization.ToString())
                                ' Rotation is the angle from world X to the image's X axis,
                                ' measured about Z and converted to degrees; for example, an X
                                ' axis lying along world Y gives 90.
                                DatTbl.Add("Rotation", SupGenConvert.Rad2Deg(New Teigha.Geometry.Vector3d(1, 0, 0).GetAngleTo(imgNor.Orientation.Xaxis, Teigha.Geometry.Vector3d.ZAxis)))
                                DatTbl.Add("Pixels", imgDef.Size.X.ToString() & "x" & imgDef.Size.Y.ToString())
                                DatTbl.Add("ResolutionUnits", imgDef.ResolutionUnits.ToString())
                                DatTbl.Add("SourceFile", imgDef.SourceFileName)
                                DatTbl.Add("Width", imgNor.Orientation.Xaxis.Length.ToString())
                                Dim Verts As Point3dCollection = imgNor.GetVertices()
                                ' The four boundary corners are labelled in the order GetVertices
                                ' returns them.
                                DatTbl.Add("BoundaryLL", Verts(0).ToString())
                                DatTbl.Add("BoundaryUL", Verts(1).ToString())
                                DatTbl.Add("BoundaryUR", Verts(2).ToString())
                                DatTbl.Add("BoundaryLR", Verts(3).ToString())
                            Case "Solid"
                                Dim pnt1 As String = ""
                                Dim soLid As Solid = CType(CurEnt, Solid)
                                ' Corners are read in the order 0, 1, 3, 2 so the listed points
                                ' run around the outline, because a 2D solid stores its third and
                                ' fourth corners crosswise.
                                pnt1 &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(soLid.GetPointAt(0)), True) & "<br>"
                                pnt1 &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(soLid.GetPointAt(1)), True) & "<br>"
                                pnt1 &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(soLid.GetPointAt(3)), True) & "<br>"
                                pnt1 &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(soLid.GetPointAt(2)), True)
                                DatTbl.Add("Vertices", pnt1)
                            Case "Spline"
                                Dim splne As Spline = CType(CurEnt, Spline)
                                ' Control points and fit points each get a row only when the
                                ' spline has them.
                                If (splne.NumControlPoints > 0) Then
                                    Dim pnt1 As String = ""
                                    For ii As Integer = 0 To splne.NumControlPoints - 1
                                        pnt1 &= IIf(SupExtStrings.IsValid(pnt1), "<br>", "")
                                        pnt1 &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(splne.GetControlPointAt(ii)), True)
                                    Next
                                    DatTbl.Add("ControlPoints", pnt1)
                                End If
                                If (splne.HasFitData = True) Then
                                    Dim pnt1 As String = ""
                                    For ii As Integer = 0 To splne.NumFitPoints - 1
                                        pnt1 &= IIf(SupExtStrings.IsValid(pnt1), "<br>", "")
                                        pnt1 &= GenMath.PntStringX(GenTypeDef.P3D2XYZ(splne.GetFitPointAt(ii)), True)
                                    Next
                                    DatTbl.Add("FitPoints", pnt1)
                                End If
                        End Select
                    End Using
                    '- Post Information to Table
                    For Each Rcd As KeyValuePair(Of String, String) In DatTbl
                        ' The broken-bar character separates key from value. ReportGenerate and
                        ' TbrMtx_Click split on it and read only the first two parts.
                        RepLst.Add(Rcd.Key & "¦" & Rcd.Value)
                    Next
                    ' Progress advances once per entity, matching the count given to ProgressInit.
                    Call ProgressBump(ActEdt())
                Next
                TraTrn.Commit()
            End Using
            Call ProgressStop(ActEdt())
            ' Renders the newly collected list with the current font settings.
            Call ReportGenerate()
        End If
        ' Cleared even when no selection was stored, so later activations, such as switching back
        ' from another window, leave the report alone.
        GenRep = False
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        'Registry
        Call RegPutValue("ToolPac", "AppGenSet", "HtmFnt", HtmFnt.Text)
        ' Font and size are saved under the shared AppGenSet section, and the exclusion list under
        ' this form's own key.
        Call RegPutValue("ToolPac", "AppGenSet", "HtmSiz", HtmSiz.Text)
        '-
        Call RegPutValue("ToolPac", ObjKey, "ExcLst", ExcLst.Text)
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Works from any control because MainForm_Load turns on KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        'load variables
        For Each ffName As FontFamily In FontFamily.Families
            ' Every installed font family is offered; the saved choice, or Arial, is then selected
            ' by its text.
            Call HtmFnt.Items.Add(ffName.Name)
        Next
        HtmFnt.Text = RegGetValue("ToolPac", "AppGenSet", "HtmFnt", "Arial")
        ' Size entries take the form "2 (10 pt)". ReportGenerate uses the first character as the
        ' HTML font size and characters 3 and 4 as the point size.
        HtmSiz.Text = RegGetValue("ToolPac", "AppGenSet", "HtmSiz", "2 (10 pt)")
        ExcLst.Text = RegGetValue("ToolPac", ObjKey, "ExcLst", ExcludeDefault())
        ' Places the caret at the start of the exclusion text with nothing selected.
        ExcLst.SelectionStart = 0 : ExcLst.SelectionLength = 0
        '- Define the temp file
        TmpHtm = Path.GetTempPath() + "tempfile.htm"
        '-
        KeyPreview = True
        '-
        IsInit = False
    End Sub
    ''' <summary>
    ''' Disables and hides the form so the user can pick in the drawing, then shows it again;
    ''' showing it fires Activated, which builds the report when GenRep was set.
    ''' </summary>
    Private Sub ObjSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ObjSel.Click
        Me.Enabled = False
        Me.Hide()
        '-
        Dim ED As Editor = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim UsrSel As PromptSelectionResult = Nothing
        ' A pick-first selection already active in the drawing is used without prompting;
        ' otherwise the user is asked to select objects.
        If (ED.SelectImplied.Value IsNot Nothing) Then
            UsrSel = ED.SelectImplied()
        Else
            Dim TarSet As New PromptSelectionOptions()
            TarSet.MessageForAdding = vbLf & "DS> Select Objects: "
            UsrSel = ED.GetSelection(TarSet)
        End If
        ' On cancel or a failed pick, OidCol and GenRep are left unchanged, so the earlier report
        ' stays.
        If UsrSel.Status = PromptStatus.OK Then
            OidCol = UsrSel.Value.GetObjectIds()
            GenRep = True
        End If
        '-
        SelTbr.Focus()
        '-
        Me.Enabled = True
        Me.Show()
    End Sub
    ''' <summary>
    ''' Renders RepLst as an HTML page: a title and heading built from the drawing's folder and
    ''' name, the current date and time, then a three-column table. Type names appear as grey
    ''' heading rows and properties as name : value rows.
    ''' </summary>
    Private Sub ReportGenerate()
        If RepLst Is Nothing Then Exit Sub
        ' DWGPREFIX holds the drawing's folder and DWGNAME its file name, so together they give
        ' the full path.
        Dim RepNam As String = icSysVar.Core.Application.GetSystemVariable("DWGPREFIX") & icSysVar.Core.Application.GetSystemVariable("DWGNAME")
        ' The HTML font size is the first character of the size entry, for example 2 from "2 (10
        ' pt)".
        Dim TxtAlI As String = "<font face='" & Global.System.Net.WebUtility.HtmlEncode(HtmFnt.Text) & "' size='" & Global.System.Net.WebUtility.HtmlEncode(HtmSiz.Text.Substring(0, 1)) & "'>"
        Dim TxtAlF As String = "</font>"
        Dim MemStr As New StringBuilder(100000)
        MemStr.Append("<html><body>")
        MemStr.Append("<title>" & Global.System.Net.WebUtility.HtmlEncode(RepNam) & "</title>")
        MemStr.Append("<div align='center'>")
        MemStr.Append(TxtAlI & "<h3>Object List</h3>" & TxtAlF)
        MemStr.Append(TxtAlI & "<b>" & Global.System.Net.WebUtility.HtmlEncode(RepNam) & "</b>" & TxtAlF & "<br>")
        MemStr.Append(TxtAlI & Format(Now(), "Long Date") & "  " & Format(Now(), "Long Time") & TxtAlF & "<br>")
        MemStr.Append("<br>")
        ' The CSS point size uses characters 3 and 4, trimmed: "2 (10 pt)" gives 10, and "1 (8
        ' pt)" gives "8 ", which trims to 8.
        MemStr.Append("<table border='0' cellpadding='0' bordercolor='#000000' style='border-collapse: collapse; font-family: " & Global.System.Net.WebUtility.HtmlEncode(HtmFnt.Text) & "; font-size: " & Global.System.Net.WebUtility.HtmlEncode(HtmSiz.Text.Substring(3, 2).Trim) & "pt'>")
        For Each RepLin As String In RepLst
            MemStr.Append("<tr>")
            ' A line without the separator is a type name heading that spans all three columns.
            If Not RepLin.Contains("¦") Then
                MemStr.Append("<td bgcolor='#F0F0F0' colspan='3'><b>" & HtmCellText(RepLin) & "</b></td>")
            Else
                Dim RepCol As New List(Of String)(RepLin.Split("¦"c))
                MemStr.Append("<td align='right' valign='top'>" & HtmCellText(RepCol(0)) & "</td>")
                MemStr.Append("<td valign='top'>:&nbsp;</td>")
                MemStr.Append("<td>" & HtmCellText(RepCol(1)) & "</td>")
            End If
            MemStr.Append("</tr>")
        Next
        MemStr.Append("</table>")
        MemStr.Append("</div>")
        MemStr.Append("</body></html>")
        ' Overwrites the same temp file on every call, using the system default encoding, and the
        ' browser then loads the page from disk.
        Using CurFil As New StreamWriter(TmpHtm, False, Encoding.Default) '- FileName, Append, Encoding
            CurFil.Write(MemStr.ToString)
            CurFil.Close()
        End Using
        WebWin.SuspendLayout()
        WebWin.Navigate(TmpHtm)
        ' Pumps messages until the browser finishes loading, so the new page is in place before
        ' layout resumes and before any toolbar action uses it.
        While WebWin.IsBusy
            DoEvents()
        End While
        WebWin.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Encodes text for HTML, then turns each encoded &lt;br&gt; back into a tag so cells with
    ''' several values still break lines. For example, a&lt;br&gt;b&amp;c becomes
    ''' a&lt;br&gt;b&amp;amp;c, and a literal &lt;br&gt; inside a property value is shown as a break
    ''' too.
    ''' </summary>
    Private Shared Function HtmCellText(ByVal Txt As String) As String
        '- encode the text and keep the line breaks used between multiple values
        Return Global.System.Net.WebUtility.HtmlEncode(Txt).Replace("&lt;br&gt;", "<br>")
    End Function
    Private Sub TooSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TooSav.Click
        ' Save, print, preview, copy, Excel and Word actions all act on the page loaded in WebWin,
        ' so they reflect the last rendered report.
        WebWin.ShowSaveAsDialog()
    End Sub
    Private Sub TooPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TooPrt.Click
        WebWin.ShowPrintDialog()
    End Sub
    Private Sub TooPre_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TooPre.Click
        WebWin.ShowPrintPreviewDialog()
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        Call ShowHelp(ActEdt(), ObjKey)
    End Sub
    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrCpy.Click
        WebWin.SendToClipboard()
    End Sub
    Private Sub TbrMtx_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrMtx.Click
        ' Builds a temporary two-column grid from RepLst and hands it to SendToTable. Heading rows
        ' put the type name in the first column and are tinted the same light grey as the HTML
        ' report.
        If RepLst Is Nothing Then Exit Sub
        Using curTbl As New Windows.Forms.DataGridView
            '-
            curTbl.SuspendLayout()
            '-
            curTbl.AllowUserToAddRows = False
            curTbl.ColumnHeadersVisible = False
            curTbl.RowHeadersVisible = False
            '-
            curTbl.Columns.Add("Col1", "Field")
            curTbl.Columns.Add("Col2", "Value")
            ' Adds all rows at once; ii follows the row index as RepLst is walked in order.
            curTbl.Rows.Add(RepLst.Count)
            Dim ii As Integer = 0
            For Each RepLin As String In RepLst
                Dim RowCol As Drawing.Color = Drawing.Color.White
                If Not RepLin.Contains("¦") Then
                    curTbl(0, ii).Value = RepLin
                    RowCol = Drawing.Color.FromArgb(255, 240, 240, 240)
                Else
                    Dim RepCol As New List(Of String)(RepLin.Split("¦"c))
                    curTbl(0, ii).Value = RepCol(0)
                    curTbl(1, ii).Value = RepCol(1)
                End If
                ' Both cells of a row get the same colour, so a heading row is grey across its
                ' full width.
                For iC As Integer = 0 To 1
                    curTbl(iC, ii).Style.BackColor = RowCol
                Next
                ii += 1
            Next
            '-
            curTbl.ResumeLayout()
            '-
            curTbl.SendToTable()
        End Using
    End Sub
    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click
        WebWin.SendToExcel()
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click
        WebWin.SendToWord()
    End Sub
End Class
