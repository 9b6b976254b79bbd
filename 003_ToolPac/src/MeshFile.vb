' Loads a triangle mesh from a Wavefront OBJ, Collada DAE, ASCII PLY or ASCII or binary STL file
' into one shared point list plus a triangle list whose entries index into it, and writes that
' mesh back out as CSV points, DXF 3DFACE entities or ASCII or binary STL. Import first fills the
' material dictionary from a same-named .mtl file if one exists, then picks a reader by file
' extension. The DAE, OBJ, PLY and STL readers append points through UpdateExtents, so the bounds
' grow with the data, and then set the validity flag from what they read. Export only reads the
' lists and looks up every triangle index in the point list, so those indices must stay within
' range of Points. Progress and timing messages go out through EchoString, each followed by
' DoEvents.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Globalization
Imports System.IO
Imports System.Xml
Public Class MeshFile
    Private _CreNam As String = ""
    Private _DesStr As String = ""
    ''' <summary>
    ''' Starts at construction time. The STL readers overwrite it with the time of reading, while
    ''' the OBJ, PLY and DAE readers leave the construction time in place.
    ''' </summary>
    Private _DatTim As DateTime = Now
    Public Property Creator As String
        Get
            Return _CreNam
        End Get
        Set(value As String)
            _CreNam = value
        End Set
    End Property
    Public Property DateTime As DateTime
        Get
            Return _DatTim
        End Get
        Set(value As DateTime)
            _DatTim = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return _DesStr
        End Get
        Set(value As String)
            _DesStr = value
        End Set
    End Property
    ''' <summary>
    ''' Builds the box on each call from the six running bounds. Assigning Points does not touch
    ''' those bounds, so after the list is replaced Extents still reports what Import saw.
    ''' </summary>
    Public ReadOnly Property Extents As Extents3d
        Get
            Dim MinPnt As Point3d
            Dim MaxPnt As Point3d
            MinPnt = New Point3d(_MinEas, _MinNor, _MinElv)
            MaxPnt = New Point3d(_MaxEas, _MaxNor, _MaxElv)
            Dim NewExt As Extents3d
            NewExt = New Extents3d(MinPnt, MaxPnt)
            Return NewExt
        End Get
    End Property
    ''' <summary>
    ''' Keys are the material names that triangles carry in Mat. Values are four comma-separated
    ''' numbers: 255 (128 only for GLASS), then red, green and blue, in the form written by both the
    ''' MTL reader and NameToString.
    ''' </summary>
    Public ReadOnly Property Materials As Dictionary(Of String, String)
        Get
            Return _MatDic
        End Get
    End Property
    ''' <summary>
    ''' Triangles refer to points by their zero-based position in this list, so reordering or
    ''' removing points breaks every triangle index. The setter swaps the list without updating the
    ''' extents or IsValid.
    ''' </summary>
    Public Property Points As List(Of Point3d)
        Get
            Return _PntLst
        End Get
        Set(value As List(Of Point3d))
            _PntLst = value
        End Set
    End Property
    ''' <summary>
    ''' Each MesTriangle holds three indices into Points and a material key into Materials. Export
    ''' indexes the point list with them directly, so an out-of-range index throws while the file is
    ''' being written.
    ''' </summary>
    Public Property Triangles As List(Of MesTriangle)
        Get
            Return _TriLst
        End Get
        Set(value As List(Of MesTriangle))
            _TriLst = value
        End Set
    End Property
    Private _TriLst As New List(Of MesTriangle)
    Private _PntLst As New List(Of Point3d)
    Private _MatDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Set True when a DAE, OBJ or PLY read yields at least one point and one triangle, or when
    ''' either STL branch finishes. Its value decides which closing message Import prints.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            Return _ValMes
        End Get
    End Property
    Private _ValMes As Boolean = False
    Private _HorUni As Integer = 0
    ''' <summary>
    ''' Only the Collada, OBJ, PLY and STL readers call UpdateExtents. Until a point passes through it, every
    ''' minimum stays above its maximum, and Extents returns them unchanged.
    ''' </summary>
    Private _MinEas As Double = Double.MaxValue
    Private _MinNor As Double = Double.MaxValue
    Private _MinElv As Double = Double.MaxValue
    Private _MaxEas As Double = Double.MinValue
    Private _MaxNor As Double = Double.MinValue
    Private _MaxElv As Double = Double.MinValue
    ''' <summary>
    ''' Works in two stages: an optional material file, then the mesh reader picked by the
    ''' extension. EMPTY is added with Dictionary.Add, so a second Import on the same instance
    ''' throws ArgumentException; use one MeshFile per file. An extension with no branch reads
    ''' nothing, leaves IsValid False and prints the error message.
    ''' </summary>
    Public Sub Import(FilNam As String)
        Dim StaTim As DateTime = Now
        Dim DefMat As String = "EMPTY"
        _MatDic.Add(DefMat, "255,128,128,128")
        Dim MatFil As String
        ' The material file is the mesh path with its extension replaced, so part.obj gives
        ' part.mtl. It is read before any mesh type, not only before OBJ.
        MatFil = System.IO.Path.ChangeExtension(FilNam, ".mtl")
        If System.IO.File.Exists(MatFil) Then
            EchoString(ActEdt(), "DS> Reading Material File ... ", False)
            DoEvents()
            Dim ColNam As String = ""
            Dim LinStr As String
            Dim SubStr As List(Of String)
            Dim RedCol As Byte
            Dim GrnCol As Byte
            Dim BluCol As Byte
            Using MatStr As New StreamReader(MatFil)
                Do While MatStr.Peek >= 0
                    ' Lines are trimmed and uppercased before being split on single spaces.
                    ' Material names therefore end up uppercase, which matches the uppercased
                    ' USEMTL names in the OBJ reader.
                    LinStr = StripDouble(MatStr.ReadLine.Trim).ToUpper
                    SubStr = LinStr.Split(" ").ToList
                    ' Only NEWMTL and KD lines count. A KD line uses the name from the latest
                    ' NEWMTL line, and keywords such as KA or KS are ignored.
                    Select Case SubStr(0)
                        Case "NEWMTL"
                            ColNam = SubStr(1)
                        Case "KD"
                            ' Each diffuse component in the range 0 to 1 is scaled to a byte.
                            ' CByte rounds, so 0.5 gives 127.5, which becomes 128, and 1 gives
                            ' 255.
                            RedCol = CByte(Double.Parse(SubStr(1), CultureInfo.InvariantCulture) * 255)
                            GrnCol = CByte(Double.Parse(SubStr(2), CultureInfo.InvariantCulture) * 255)
                            BluCol = CByte(Double.Parse(SubStr(3), CultureInfo.InvariantCulture) * 255)
                            ' Dictionary.Add throws on a repeated key, so two KD lines under one
                            ' name, or a material called EMPTY, stop the import with an
                            ' ArgumentException.
                            _MatDic.Add(ColNam, "255," & RedCol & "," & GrnCol & "," & BluCol)
                        Case Else
                            'do nothing...
                    End Select
                Loop
                MatStr.Close()
            End Using
            EchoString(ActEdt(), "DS> Reading Material File, Done.", True)
            DoEvents()
        End If
        EchoString(ActEdt(), "DS> Reading MESH File ... ", False)
        DoEvents()
        ' The extension is uppercased before the match, so .obj and .OBJ take the same branch.
        Select Case System.IO.Path.GetExtension(FilNam).ToUpper
            Case ".3DS"
                Dim TDSBin As BinaryReader
                TDSBin = New BinaryReader(System.IO.File.Open(FilNam, FileMode.Open, FileAccess.Read))
                Try
                    TDSBin.BaseStream.Seek(0, SeekOrigin.Begin)
                    Dim M3DMAGIC As UInt16
                    Dim M3DLEN As UInt32
                    M3DMAGIC = TDSBin.ReadUInt16
                    M3DLEN = TDSBin.ReadUInt32
                    Do While TDSBin.BaseStream.Position < TDSBin.BaseStream.Length
                        Dim ChnkID As UInt16
                        Dim ChnLen As UInt32
                        Dim ChnStr As String
                        ChnkID = TDSBin.ReadUInt16
                        ChnLen = TDSBin.ReadUInt32
                        ChnStr = Hex(ChnkID)
                        Select Case ChnkID
                            Case Else
                                TDSBin.BaseStream.Seek(ChnLen - 6, SeekOrigin.Current)
                        End Select
                    Loop
                    TDSBin.Close()
                Finally
                    If TDSBin IsNot Nothing Then CType(TDSBin, IDisposable).Dispose()
                End Try
                _DesStr = "Imported Binary 3DS file " & FilNam
                _DatTim = Now
            Case ".DAE"
                'This is a Collada XML file Format
                'First create a new XML Document Object and load the given file...
                Dim ColDoc As New XmlDocument
                ' With no resolver, Load does not fetch external DTDs or entities that the file
                ' refers to.
                ColDoc.XmlResolver = Nothing
                ColDoc.Load(FilNam)
                'Next, standardize the document to make sure there are no excess white spaces and consecutive txt-chunks
                ColDoc.Normalize()
                ' Holds the number of points that existed before the current mesh's positions were
                ' appended. Triangle indices are local to their mesh and are shifted by this value
                ' into the shared point list.
                Dim IdxCnt As Integer = 0
                'Find all elements beginning with tag <mesh>
                Dim MshTop As XmlElement = ColDoc.DocumentElement
                ' GetElementsByTagName searches the whole document at any depth. Every mesh in
                ' every geometry is therefore merged into one point list and one triangle list, in
                ' document order.
                Dim GrpNod As XmlNodeList = MshTop.GetElementsByTagName("mesh")
                For Each MshNod As XmlNode In GrpNod
                    ' Maps source ids to parsed points for this mesh only. Children are visited in
                    ' document order, so a source must come before the vertices element that names
                    ' it.
                    Dim InpGrp As New Dictionary(Of String, List(Of Point3d))
                    ' Only source, vertices and triangles children are read. Other primitive
                    ' elements, such as polylist, are passed over without effect.
                    For Each IntNod As XmlNode In MshNod.ChildNodes
                        If IntNod.Name = "source" Then
                            'Get all data source components, these are simply arrays of points (x, y, z)
                            If IntNod.HasChildNodes Then
                                If IntNod.FirstChild.Name = "float_array" Then
                                    Dim AppStr As String = ""
                                    ' This id is the key that a vertices input later looks up,
                                    ' once its leading '#' is removed.
                                    Dim AppSrc As String = IntNod.Attributes.GetNamedItem("id").Value
                                    If IntNod.LastChild.Name = "technique_common" Then
                                        If IntNod.LastChild.FirstChild.Name = "accessor" Then
                                            Dim AccNod As XmlNode
                                            AccNod = IntNod.LastChild.FirstChild
                                            For Each TecNod As XmlNode In AccNod
                                                ' The param names are joined together, so params X,
                                                ' Y and Z give XYZ, while a texture source with S
                                                ' and T gives ST and is skipped. Normal sources
                                                ' usually also give XYZ and get parsed, but only a
                                                ' source named by a POSITION input reaches Points.
                                                AppStr += TecNod.Attributes("name").Value
                                            Next
                                        End If
                                    End If
                                    If AppStr = "XYZ" Then
                                        'Add the complete source as string into a list of source-points
                                        'Note: This is an old format!!!
                                        Dim SrcPnt As String = StripDouble(IntNod.InnerText).Trim
                                        Dim StrLst As List(Of String) = SrcPnt.Split(" ").ToList
                                        Dim SplIdx As Integer = 0
                                        Dim AppPnt As List(Of Point3d) = New List(Of Point3d)
                                        ' The For Each only bounds the loop; SplIdx walks the
                                        ' tokens in steps of three. With 6 tokens it builds two
                                        ' points and exits when SplIdx reaches 6.
                                        For Each PntStr As String In StrLst
                                            Dim AppEas As Double = SupExtStrings.ToDouble(StrLst(SplIdx + 0))
                                            Dim AppNor As Double = SupExtStrings.ToDouble(StrLst(SplIdx + 1))
                                            Dim AppElv As Double = SupExtStrings.ToDouble(StrLst(SplIdx + 2))
                                            AppPnt.Add(New Point3d(AppEas, AppNor, AppElv))
                                            SplIdx += 3
                                            If SplIdx = StrLst.Count Then Exit For
                                        Next
                                        ' InpGrp.Add throws if two sources in the same mesh share
                                        ' an id.
                                        InpGrp.Add(AppSrc, AppPnt)
                                    End If
                                End If
                            End If
                        ElseIf IntNod.Name = "vertices" Then
                            'Get indices to correct point values
                            For Each VerNod As XmlNode In IntNod.ChildNodes
                                Dim AppSem As String = VerNod.Attributes.GetNamedItem("semantic").Value
                                Dim AppSrc As String = VerNod.Attributes.GetNamedItem("source").Value
                                ' Only a POSITION input copies points. IdxCnt is taken before the
                                ' append, so it equals the index of this source's first point in
                                ' Points. If an earlier mesh left 100 points, local index 0 of
                                ' this mesh becomes 100.
                                If AppSem = "POSITION" Then
                                    IdxCnt = _PntLst.Count
                                    'Here you have to find the right Entry from the source point data
                                    _PntLst.AddRange(InpGrp.Item(AppSrc.Substring(1)))
                                    ' The same points are walked a second time to widen the
                                    ' bounds.
                                    For Each DaePnt As Point3d In InpGrp.Item(AppSrc.Substring(1))
                                        UpdateExtents(DaePnt)
                                    Next
                                End If
                            Next
                        ElseIf IntNod.Name = "triangles" Then
                            'Get the Face information
                            '<triangles count="80312" material="2003__com_a">
                            '   <input semantic = "VERTEX" source="#polySurface44-mesh-vertices" offset="0" />
                            '   <p>
                            '      1 22339 14426 11 36446 21707 50 14695 7028 41 10368 4152 16006 405 0 169 35060 23706
                            '   </p>
                            '</triangles>
                            If IntNod.HasChildNodes Then
                                ' Counts the inputs whose semantic is not VERTEX. The p element
                                ' has no attributes and is passed over by the Count test.
                                Dim InpCnt As Integer = 0
                                For Each VerNod As XmlNode In IntNod.ChildNodes
                                    If VerNod.Attributes.Count > 0 Then
                                        If VerNod.Attributes.GetNamedItem("semantic").Value <> "VERTEX" Then
                                            InpCnt += 1
                                        End If
                                    End If
                                Next
                                ' InnerText joins the text of all children, so the index list of
                                ' the p element forms this string when the input elements carry no
                                ' text.
                                Dim CodStr As String = IntNod.InnerText.Trim
                                ' Splitting on space, CR, LF and tab, with empty entries removed,
                                ' handles indices spread over several lines. The single-space
                                ' splits used elsewhere in this file would not handle that.
                                Dim StrLst As List(Of String) = CodStr.Split(New Char() {" "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries).ToList
                                Dim SplIdx As Integer = 0
                                ' InpCnt becomes the stride between consecutive vertex indices: 1
                                ' when only VERTEX is present, 3 with VERTEX, NORMAL and TEXCOORD.
                                ' In the second case the first triangle uses tokens 0, 3 and 6.
                                ' Reading starts at token 0, so the VERTEX index is taken from the
                                ' first slot of each group.
                                InpCnt = IIf(InpCnt = 0, 1, InpCnt + 1)
                                ' Each pass consumes three groups and ends the loop exactly when
                                ' SplIdx reaches the token count; the For Each itself only bounds
                                ' the iterations.
                                For Each VerStr As String In StrLst
                                    Dim AppTri As New MesTriangle
                                    ' The local index is shifted by IdxCnt into the shared point
                                    ' list. Every Collada triangle takes the EMPTY material, and
                                    ' the material attribute of the triangles element is not read.
                                    AppTri.Id1 = SupExtStrings.ToInteger(StrLst(SplIdx)) + IdxCnt
                                    SplIdx += InpCnt
                                    AppTri.Id2 = SupExtStrings.ToInteger(StrLst(SplIdx)) + IdxCnt
                                    SplIdx += InpCnt
                                    AppTri.Id3 = SupExtStrings.ToInteger(StrLst(SplIdx)) + IdxCnt
                                    AppTri.Mat = DefMat
                                    _TriLst.Add(AppTri)
                                    SplIdx += InpCnt
                                    If SplIdx = StrLst.Count Then Exit For
                                Next
                            End If
                        End If
                    Next
                    'The mesh is now read into the system -> mission accomplished
                    _ValMes = If(_PntLst.Count > 0 AndAlso _TriLst.Count > 0, True, False)
                Next
            Case ".OBJ"
                'This is a Wavefront OBJ file...simplified...
                Using ObjStr As New StreamReader(FilNam)
                    Do While ObjStr.Peek >= 0
                        Dim LinStr As String
                        Dim SubStr As List(Of String)
                        LinStr = StripDouble(ObjStr.ReadLine.Trim).ToUpper
                        SubStr = LinStr.Split(" ").ToList
                        Select Case SubStr(0)
                            Case "V"
                                'import a new vertex as point
                                Dim NewPnt As Point3d
                                ' Only tokens 1 to 3 are read as X, Y and Z; any further values on
                                ' a V line are ignored.
                                Dim NewEas As Double = SupExtStrings.ToDouble(SubStr(1))
                                Dim NewNor As Double = SupExtStrings.ToDouble(SubStr(2))
                                Dim NewElv As Double = SupExtStrings.ToDouble(SubStr(3))
                                NewPnt = New Point3d(NewEas, NewNor, NewElv)
                                UpdateExtents(NewPnt)
                                _PntLst.Add(NewPnt)
                            Case "F"
                                'import a new face as triangle.
                                'First strip the line of all associated normals and textures
                                Dim IndCnt As Integer
                                For IndCnt = 1 To SubStr.Count - 1
                                    SubStr(IndCnt) = StripAfter(SubStr(IndCnt), "/")
                                Next
                                'Then create single triangles from all points read here
                                Dim NewTri As New MesTriangle
                                ' OBJ indices start at 1, so each one is reduced by one to index
                                ' Points; vertex 1 becomes index 0.
                                NewTri.Id1 = SupExtStrings.ToInteger(SubStr(1)) - 1
                                NewTri.Id2 = SupExtStrings.ToInteger(SubStr(2)) - 1
                                NewTri.Id3 = SupExtStrings.ToInteger(SubStr(3)) - 1
                                NewTri.Mat = DefMat
                                _TriLst.Add(NewTri)
                                ' A polygon with more than three vertices is fanned around its
                                ' first vertex: after (1,2,3), each further vertex k adds
                                ' (k-1,k,1). For f 1 2 3 4 5, SubStr has 6 entries and AppCnt is
                                ' 2. The triangles are (1,2,3), (3,4,1) and (4,5,1), stored as
                                ' (0,1,2), (2,3,0) and (3,4,0).
                                If SubStr.Count > 4 Then
                                    Dim AppCnt As Integer = SubStr.Count - 4
                                    For IndCnt = 1 To AppCnt
                                        NewTri.Id1 = SupExtStrings.ToInteger(SubStr(2 + IndCnt)) - 1
                                        NewTri.Id2 = SupExtStrings.ToInteger(SubStr(3 + IndCnt)) - 1
                                        NewTri.Id3 = SupExtStrings.ToInteger(SubStr(1)) - 1
                                        _TriLst.Add(NewTri)
                                    Next
                                End If
                            Case "USEMTL"
                                'Switch the new material to default
                                DefMat = SubStr(1)
                                If Not _MatDic.ContainsKey(DefMat) Then
                                    _MatDic.Add(DefMat, NameToString(DefMat))
                                End If
                            Case Else
                                'do nothing...
                        End Select
                    Loop
                    ObjStr.Close()
                End Using
                _ValMes = If(_PntLst.Count > 0 AndAlso _TriLst.Count > 0, True, False)
            Case ".PLY"
                'This is a Stanford Polygon File Format
                'Source:
                'http://www.dcs.ed.ac.uk/teaching/cs4/www/graphics/Web/ply.html
                Using PlyRed As New StreamReader(FilNam)
                    PlyRed.BaseStream.Seek(0, SeekOrigin.Begin)
                    Dim PlyStr As String = PlyRed.ReadLine
                    ' The first line must read ply in any letter case; otherwise nothing is parsed
                    ' and IsValid stays False.
                    If PlyStr.ToUpper = "PLY" Then
                        ' Every PLY face uses the default material. The indices on this one
                        ' triangle are overwritten for each face before it is added.
                        Dim TmpTri As New MesTriangle
                        TmpTri.Mat = DefMat
                        '-----------------------------------------------------------------------
                        'Check the ply format and extract header information
                        '-----------------------------------------------------------------------
                        Dim IntFlg As Boolean = False
                        Dim AppCol As String = ""
                        Dim SubStr As List(Of String)
                        Dim TriCnt As Integer
                        Dim TriNum As Integer
                        Dim VerCnt As Integer
                        Dim VerNum As Integer
                        ' IntFlg switches from header to data at END_HEADER. In the data, the
                        ' first VerNum lines are vertices and the next TriNum lines are faces,
                        ' counted by VerCnt and TriCnt. Lines beyond both counts are ignored.
                        Do While PlyRed.Peek >= 0
                            PlyStr = StripDouble(PlyRed.ReadLine.Trim).ToUpper
                            SubStr = PlyStr.Split(" ").ToList
                            Select Case IntFlg
                                'Here we are reading the header
                                Case False
                                    If PlyStr.StartsWith("ELEMENT FACE") Then
                                        ' Token 2 holds the count, so element face 12 sets TriNum
                                        ' to 12; element vertex lines fill VerNum the same way.
                                        TriNum = SupExtStrings.ToInteger(SubStr(2))
                                    ElseIf PlyStr.StartsWith("ELEMENT VERTEX") Then
                                        VerNum = SupExtStrings.ToInteger(SubStr(2))
                                    ElseIf PlyStr.EndsWith("RED") Then
                                        AppCol += "R"
                                    ElseIf PlyStr.EndsWith("GREEN") Then
                                        AppCol += "G"
                                    ElseIf PlyStr.EndsWith("BLUE") Then
                                        AppCol += "B"
                                    ElseIf PlyStr = "END_HEADER" Then
                                        'Skip now into data record
                                        IntFlg = True
                                    End If
                                    'Now the data sets are covered
                                Case True
                                    If VerCnt < VerNum Then
                                        'These are lines on the vertices
                                        Dim EasVal As Double = SupExtStrings.ToDouble(SubStr(0))
                                        Dim NorVal As Double = SupExtStrings.ToDouble(SubStr(1))
                                        Dim ElvVal As Double = SupExtStrings.ToDouble(SubStr(2))
                                        Dim NewPnt As New Point3d(EasVal, NorVal, ElvVal)
                                        UpdateExtents(NewPnt)
                                        _PntLst.Add(NewPnt)
                                        VerCnt += 1
                                    ElseIf TriCnt < TriNum Then
                                        ' The leading token is the vertex count of the face. PLY
                                        ' indices are already zero-based, so they go into the
                                        ' triangle unchanged. A face with any other count adds
                                        ' nothing but still uses up one of the TriNum lines.
                                        Select Case SubStr(0)
                                            Case "3"
                                                'Note:
                                                'PLY works with counter-clockwise rotation for the normals
                                                'This is not important for this routine, but for others!
                                                TmpTri.Id1 = SupExtStrings.ToInteger(SubStr(1))
                                                TmpTri.Id2 = SupExtStrings.ToInteger(SubStr(2))
                                                TmpTri.Id3 = SupExtStrings.ToInteger(SubStr(3))
                                                _TriLst.Add(TmpTri)
                                            Case "4"
                                                'Note:
                                                'PLY works with counter-clockwise rotation for the normals
                                                'This is not important for this routine, but for others!
                                                TmpTri.Id1 = SupExtStrings.ToInteger(SubStr(1))
                                                TmpTri.Id2 = SupExtStrings.ToInteger(SubStr(2))
                                                TmpTri.Id3 = SupExtStrings.ToInteger(SubStr(3))
                                                _TriLst.Add(TmpTri)
                                                'And create the fourth triangle...
                                                TmpTri.Id1 = SupExtStrings.ToInteger(SubStr(3))
                                                TmpTri.Id2 = SupExtStrings.ToInteger(SubStr(4))
                                                TmpTri.Id3 = SupExtStrings.ToInteger(SubStr(1))
                                                _TriLst.Add(TmpTri)
                                        End Select
                                        TriCnt += 1
                                    End If
                            End Select
                        Loop
                    End If
                    PlyRed.Close()
                End Using
                _ValMes = If(_PntLst.Count > 0 AndAlso _TriLst.Count > 0, True, False)
            Case ".STL"
                ' The first six characters choose the layout. If they read SOLID once trimmed and
                ' uppercased, the file goes to the ASCII branch; anything else is read as binary
                ' STL.
                Dim FilFre As Integer = FreeFile()
                FileOpen(FilFre, FilNam, OpenMode.Binary, OpenAccess.Read)
                Dim RedHdr As String = InputString(FilFre, 6)
                FileClose(FilFre)
                If RedHdr.Trim.ToUpper = "SOLID" Then
                    '-------------------------------------------------
                    'Simple ascii format
                    '-------------------------------------------------
                    _DesStr = "Imported Ascii STL file " & FilNam
                    Using StlRea As New StreamReader(FilNam, System.Text.Encoding.Default)
                        Do While StlRea.Peek >= 0
                            Dim LinStr As String = StripDouble(StlRea.ReadLine.Trim).ToUpper
                            If LinStr.StartsWith("SOLID") Then
                                ' The text after SOLID, uppercased, becomes the description and
                                ' replaces the path-based description set just above. A bare SOLID
                                ' line gives an empty description.
                                _DesStr = LinStr.Substring(5).Trim
                            ElseIf LinStr.StartsWith("ENDSOLID") Then
                                ' Reading stops at the first ENDSOLID, so only the first solid in
                                ' a file holding several is loaded.
                                Exit Do
                            ElseIf LinStr.StartsWith("OUTER LOOP") Then
                                Dim TmpTri As New MesTriangle
                                For IntCnt As Short = 1S To 3S
                                    ' The three lines after OUTER LOOP are taken as vertex lines.
                                    ' Token 0 is the VERTEX keyword and tokens 1 to 3 are X, Y and
                                    ' Z.
                                    Dim SplStr As List(Of String) = StripDouble(StlRea.ReadLine.Trim).ToUpper.Split(" ").ToList
                                    Dim TmpPnt As Point3d = New Point3d(SupExtStrings.ToDouble(SplStr(1)), SupExtStrings.ToDouble(SplStr(2)), SupExtStrings.ToDouble(SplStr(3)))
                                    ' STL repeats shared corners in every facet, so each vertex is
                                    ' looked up in Points and reused when IndexOf finds an equal
                                    ' point. Only new points are appended and widen the bounds.
                                    ' IndexOf scans the list linearly, so the time grows with the
                                    ' square of the point count.
                                    Dim TmpIdx As Integer = _PntLst.IndexOf(TmpPnt)
                                    If TmpIdx = -1 Then
                                        'create a new point and extend to extents
                                        TmpIdx = _PntLst.Count
                                        UpdateExtents(TmpPnt)
                                        _PntLst.Add(TmpPnt)
                                    End If
                                    Select Case IntCnt
                                        Case 1 : TmpTri.Id1 = TmpIdx
                                        Case 2 : TmpTri.Id2 = TmpIdx
                                        Case 3 : TmpTri.Id3 = TmpIdx
                                    End Select
                                Next IntCnt
                                TmpTri.Mat = DefMat
                                _TriLst.Add(TmpTri)
                            End If
                        Loop
                        StlRea.Close()
                    End Using
                    _DatTim = Now
                    _ValMes = True
                Else
                    '-------------------------------------------------
                    'Binary foot then
                    '-------------------------------------------------
                    _DesStr = "Imported Binary STL file " & FilNam
                    Dim StlRea As BinaryReader
                    StlRea = New BinaryReader(System.IO.File.Open(FilNam, FileMode.Open, FileAccess.Read))
                    Try
                        ' The binary layout is an 80-byte header, a 32-bit facet count, then 50
                        ' bytes per facet. Those bytes are 12 for the normal, 36 for three
                        ' vertices of three singles each, and 2 for the attribute count.
                        StlRea.BaseStream.Seek(80, SeekOrigin.Begin)
                        Dim NumFac As Integer
                        NumFac = StlRea.ReadInt32
                        For FacCnt As Integer = 0 To NumFac - 1
                            'Wind 12 bytes, here normal which is unused
                            StlRea.BaseStream.Seek(12, SeekOrigin.Current)
                            '(stl file format has three sets of X, Y and Z)
                            Dim TmpTri As New MesTriangle
                            For IntCnt As Short = 1S To 3S
                                Dim EasVal As Single = StlRea.ReadSingle
                                Dim NorVal As Single = StlRea.ReadSingle
                                Dim ElvVal As Single = StlRea.ReadSingle
                                Dim TmpPnt As Point3d = New Point3d(SupExtSingle.ToDouble(EasVal), SupExtSingle.ToDouble(NorVal), SupExtSingle.ToDouble(ElvVal))
                                Dim TmpIdx As Integer = _PntLst.IndexOf(TmpPnt)
                                If TmpIdx = -1 Then
                                    'create a new point and extend to extents
                                    TmpIdx = _PntLst.Count
                                    UpdateExtents(TmpPnt)
                                    _PntLst.Add(TmpPnt)
                                End If
                                Select Case IntCnt
                                    Case 1 : TmpTri.Id1 = TmpIdx
                                    Case 2 : TmpTri.Id2 = TmpIdx
                                    Case 3 : TmpTri.Id3 = TmpIdx
                                End Select
                            Next IntCnt
                            TmpTri.Mat = "EMPTY"
                            _TriLst.Add(TmpTri)
                            ' Skips the 2-byte attribute count so that the next read starts at the
                            ' following facet.
                            StlRea.BaseStream.Seek(2, SeekOrigin.Current)
                        Next FacCnt
                        StlRea.Close()
                    Finally
                        If StlRea IsNot Nothing Then CType(StlRea, IDisposable).Dispose()
                    End Try
                    _DesStr = "Imported Binary STL file " & FilNam
                    _DatTim = Now
                    _ValMes = True
                End If
        End Select
        If _ValMes Then
            ' Prints the time elapsed since StaTim, with three decimals.
            EchoString(ActEdt(),
                       "DS> Reading MESH File ... " & Now.Subtract(StaTim).TotalSeconds.ToString("0.000 Seconds"), True)
            DoEvents()
        Else
            EchoString(ActEdt(), "DS> Reading MESH File ... Error Occurred!", True)
            DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Writes the current lists in the format chosen by the uppercased extension and returns True
    ''' once a writer finishes. Extensions without a writer, and STL with a FilOpt other than 0, 1
    ''' or 2, write nothing and return False. An exception thrown by a writer propagates out of
    ''' Export.
    ''' </summary>
    Public Function Export(FilNam As String, Optional FilOpt As Integer = 0) As Boolean
        Dim StaTim As DateTime = Now
        Export = False
        EchoString(ActEdt(), "DS> Writing MESH File ... ", False)
        DoEvents()
        Select Case System.IO.Path.GetExtension(FilNam).ToUpper
            ' CSV holds only the points, one X,Y,Z line each; triangles and materials are not
            ' written.
            Case ".CSV"
                Using CsvWri As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    For Each PntLoc As Point3d In _PntLst
                        CsvWri.WriteLine(String.Format("{0},{1},{2}", PntLoc.X, PntLoc.Y, PntLoc.Z))
                    Next
                    CsvWri.Close()
                    Export = True
                End Using
            Case ".DXF"
                ' Writes a minimal DXF: an empty HEADER section and an ENTITIES section with one
                ' 3DFACE per triangle on layer 0.
                Using DxfWri As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    DxfWri.WriteLine("  0")
                    DxfWri.WriteLine("SECTION")
                    DxfWri.WriteLine("  2")
                    DxfWri.WriteLine("HEADER")
                    DxfWri.WriteLine("  0")
                    DxfWri.WriteLine("ENDSEC")
                    DxfWri.WriteLine("  0")
                    DxfWri.WriteLine("SECTION")
                    DxfWri.WriteLine("  2")
                    DxfWri.WriteLine("ENTITIES")
                    For Each RecTri As MesTriangle In _TriLst
                        DxfWri.WriteLine("  0")
                        DxfWri.WriteLine("3DFACE")
                        DxfWri.WriteLine("  8")
                        DxfWri.WriteLine("0")
                        ' Group codes 10/20/30 through 13/23/33 hold the X, Y and Z of the four
                        ' corners. Coordinates use the invariant culture, so the decimal separator
                        ' stays a period.
                        DxfWri.WriteLine(" 10")
                        DxfWri.WriteLine(_PntLst(RecTri.Id1).X.ToString(CultureInfo.InvariantCulture))
                        DxfWri.WriteLine(" 20")
                        DxfWri.WriteLine(_PntLst(RecTri.Id1).Y.ToString(CultureInfo.InvariantCulture))
                        DxfWri.WriteLine(" 30")
                        DxfWri.WriteLine(_PntLst(RecTri.Id1).Z.ToString(CultureInfo.InvariantCulture))
                        DxfWri.WriteLine(" 11")
                        DxfWri.WriteLine(_PntLst(RecTri.Id2).X.ToString(CultureInfo.InvariantCulture))
                        DxfWri.WriteLine(" 21")
                        DxfWri.WriteLine(_PntLst(RecTri.Id2).Y.ToString(CultureInfo.InvariantCulture))
                        DxfWri.WriteLine(" 31")
                        DxfWri.WriteLine(_PntLst(RecTri.Id2).Z.ToString(CultureInfo.InvariantCulture))
                        DxfWri.WriteLine(" 12")
                        DxfWri.WriteLine(_PntLst(RecTri.Id3).X.ToString(CultureInfo.InvariantCulture))
                        DxfWri.WriteLine(" 22")
                        DxfWri.WriteLine(_PntLst(RecTri.Id3).Y.ToString(CultureInfo.InvariantCulture))
                        DxfWri.WriteLine(" 32")
                        DxfWri.WriteLine(_PntLst(RecTri.Id3).Z.ToString(CultureInfo.InvariantCulture))
                        ' A 3DFACE always has four corners; repeating the third corner as the
                        ' fourth makes it a triangle.
                        DxfWri.WriteLine(" 13")
                        DxfWri.WriteLine(_PntLst(RecTri.Id3).X.ToString(CultureInfo.InvariantCulture))
                        DxfWri.WriteLine(" 23")
                        DxfWri.WriteLine(_PntLst(RecTri.Id3).Y.ToString(CultureInfo.InvariantCulture))
                        DxfWri.WriteLine(" 33")
                        DxfWri.WriteLine(_PntLst(RecTri.Id3).Z.ToString(CultureInfo.InvariantCulture))
                    Next
                    DxfWri.WriteLine("  0")
                    DxfWri.WriteLine("ENDSEC")
                    DxfWri.WriteLine("  0")
                    DxfWri.WriteLine("EOF")
                    DxfWri.Close()
                    Export = True
                End Using
            Case ".OBJ"
            Case ".STL"
                ' FilOpt 0 and 1 both write ASCII STL, and 2 writes binary STL.
                Select Case FilOpt
                    Case 0, 1
                        ' The solid name is the file name without extension, in lower case. It is
                        ' written after both solid and endsolid.
                        Dim SolNam As String = System.IO.Path.GetFileNameWithoutExtension(FilNam).ToLower
                        Dim StlRec As StreamWriter
                        StlRec = New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                        Try
                            StlRec.WriteLine("solid " & SolNam)
                            For FacCnt As Integer = 0 To _TriLst.Count - 1
                                'First export direction (id1 - id2) x (id2 - id3)
                                Dim StrPnt As Point3d = _PntLst(_TriLst(FacCnt).Id1)
                                Dim MidPnt As Point3d = _PntLst(_TriLst(FacCnt).Id2)
                                Dim EndPnt As Point3d = _PntLst(_TriLst(FacCnt).Id3)
                                Dim XVal As Double
                                Dim YVal As Double
                                Dim ZVal As Double
                                ' The facet normal is the cross product (Mid - Str) x (End - Str),
                                ' left unnormalized, so its length is twice the triangle's area.
                                ' For Str (0,0,0), Mid (1,0,0) and End (0,1,0) it gives (0,0,1),
                                ' and reversing the vertex order flips its sign.
                                XVal = (MidPnt.Y - StrPnt.Y) * (EndPnt.Z - StrPnt.Z) - (EndPnt.Y - StrPnt.Y) * (MidPnt.Z - StrPnt.Z)
                                YVal = (MidPnt.Z - StrPnt.Z) * (EndPnt.X - StrPnt.X) - (EndPnt.Z - StrPnt.Z) * (MidPnt.X - StrPnt.X)
                                ZVal = (MidPnt.X - StrPnt.X) * (EndPnt.Y - StrPnt.Y) - (EndPnt.X - StrPnt.X) * (MidPnt.Y - StrPnt.Y)
                                Dim TriNor As Point3d = New Point3d(XVal, YVal, ZVal)
                                StlRec.WriteLine(String.Format(CultureInfo.InvariantCulture, "  facet normal {0} {1} {2}", TriNor.X, TriNor.Y, TriNor.Z))
                                StlRec.WriteLine("    outer loop")
                                StlRec.WriteLine(String.Format(CultureInfo.InvariantCulture, "      vertex {0} {1} {2}", StrPnt.X, StrPnt.Y, StrPnt.Z))
                                StlRec.WriteLine(String.Format(CultureInfo.InvariantCulture, "      vertex {0} {1} {2}", MidPnt.X, MidPnt.Y, MidPnt.Z))
                                StlRec.WriteLine(String.Format(CultureInfo.InvariantCulture, "      vertex {0} {1} {2}", EndPnt.X, EndPnt.Y, EndPnt.Z))
                                StlRec.WriteLine("    endloop")
                                StlRec.WriteLine("  endfacet")
                            Next FacCnt
                            StlRec.WriteLine("endsolid " & SolNam)
                            StlRec.Close()
                        Finally
                            If StlRec IsNot Nothing Then CType(StlRec, IDisposable).Dispose()
                        End Try
                        Export = True
                    Case 2 'Binary foot
                        ' The target is deleted first because FileOpen in binary mode writes into
                        ' an existing file without truncating it. File.Delete does nothing if the
                        ' file is absent.
                        System.IO.File.Delete(FilNam)
                        'Note: Solid name here is max 80 characters
                        Dim SolNam As String = Mid(_DesStr & StrDup(80, " "), 1, 80)
                        Dim NumFac As Integer = _TriLst.Count
                        Dim StlFid As Integer = FreeFile()
                        FileOpen(StlFid, FilNam, OpenMode.Binary)
                        Try
                        FilePut(StlFid, SolNam, -1, False)
                        ' The Integer count is written as the 32-bit facet count that the binary
                        ' reader reads after the header.
                        FilePut(StlFid, NumFac)
                        For FacCnt As Integer = 0 To _TriLst.Count - 1
                            'First export direction (id1 - id2) x (id2 - id3)
                            Dim StrPnt As Point3d = _PntLst(_TriLst(FacCnt).Id1)
                            Dim MidPnt As Point3d = _PntLst(_TriLst(FacCnt).Id2)
                            Dim EndPnt As Point3d = _PntLst(_TriLst(FacCnt).Id3)
                            Dim XVal As Double
                            Dim YVal As Double
                            Dim ZVal As Double
                            ' The normal uses the same cross product as the ASCII branch.
                            XVal = (MidPnt.Y - StrPnt.Y) * (EndPnt.Z - StrPnt.Z) - (EndPnt.Y - StrPnt.Y) * (MidPnt.Z - StrPnt.Z)
                            YVal = (MidPnt.Z - StrPnt.Z) * (EndPnt.X - StrPnt.X) - (EndPnt.Z - StrPnt.Z) * (MidPnt.X - StrPnt.X)
                            ZVal = (MidPnt.X - StrPnt.X) * (EndPnt.Y - StrPnt.Y) - (EndPnt.X - StrPnt.X) * (MidPnt.Y - StrPnt.Y)
                            Dim TriNor As Point3d = New Point3d(XVal, YVal, ZVal)
                            ' The normal and vertices are narrowed to Single, so coordinates keep
                            ' only about seven significant digits. With the CShort attribute count
                            ' written last, each facet takes the 50 bytes the reader expects.
                            FilePut(StlFid, CSng(TriNor.X))
                            FilePut(StlFid, CSng(TriNor.Y))
                            FilePut(StlFid, CSng(TriNor.Z))
                            Dim AppPnt As Point3d
                            ' The three corners are written in Id1, Id2, Id3 order, which keeps
                            ' the winding the normal was computed from.
                            For AppCnt As Byte = 0 To 2
                                AppPnt = New Point3d()
                                Select Case AppCnt
                                    Case 0 : AppPnt = _PntLst(_TriLst(FacCnt).Id1)
                                    Case 1 : AppPnt = _PntLst(_TriLst(FacCnt).Id2)
                                    Case 2 : AppPnt = _PntLst(_TriLst(FacCnt).Id3)
                                End Select
                                FilePut(StlFid, CSng(AppPnt.X))
                                FilePut(StlFid, CSng(AppPnt.Y))
                                FilePut(StlFid, CSng(AppPnt.Z))
                            Next AppCnt
                            FilePut(StlFid, CShort(0))
                        Next FacCnt
                        Finally
                            FileClose(StlFid)
                        End Try
                        Export = True
                End Select
        End Select
        If Export Then
            EchoString(ActEdt(),
                       "DS> Writing MESH File ... " & Now.Subtract(StaTim).TotalSeconds.ToString("0.000 Seconds"), True)
            DoEvents()
        Else
            EchoString(ActEdt(), "DS> Writing MESH File ... Error Occurred!", True)
            DoEvents()
        End If
    End Function
    ''' <summary>
    ''' Maps a material name, in any letter case, to the same four-field string the MTL reader
    ''' builds. Names not listed fall back to 255,128,128,128, the same value given to EMPTY.
    ''' </summary>
    Private Function NameToString(ColNam As String) As String
        Dim RetCol As String = "255,128,128,128"
        Select Case ColNam.ToUpper
            Case "BLACK" : RetCol = "255,0,0,0"
            Case "BLUE" : RetCol = "255,0,0,255"
            Case "DKGREY" : RetCol = "255,64,64,64"
            Case "GLASS" : RetCol = "128,201,219,220"
            Case "GOLD" : RetCol = "255,255,215,0"
            Case "GREEN" : RetCol = "255,0,128,0"
            Case "ORANGE" : RetCol = "255,255,165,0"
            Case "PURPLE" : RetCol = "255,128,0,128"
            Case "RED" : RetCol = "255,255,0,0"
            Case "WHITE" : RetCol = "255,255,255,255"
            Case "YELLOW" : RetCol = "255,255,255,0"
        End Select
        Return RetCol
    End Function
    ''' <summary>
    ''' Widens each axis on its own: X for easting, Y for northing, Z for elevation. From the
    ''' initial bounds, adding (1,5,2) then (3,4,0) leaves easting 1 to 3, northing 4 to 5 and
    ''' elevation 0 to 2.
    ''' </summary>
    Private Sub UpdateExtents(AddPnt As Point3d)
        _MinNor = Math.Min(_MinNor, AddPnt.Y)
        _MaxNor = Math.Max(_MaxNor, AddPnt.Y)
        _MinEas = Math.Min(_MinEas, AddPnt.X)
        _MaxEas = Math.Max(_MaxEas, AddPnt.X)
        _MinElv = Math.Min(_MinElv, AddPnt.Z)
        _MaxElv = Math.Max(_MaxElv, AddPnt.Z)
    End Sub
End Class
