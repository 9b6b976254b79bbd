' Loads triangle meshes from OBJ, PLY, ASCII or binary STL and COLLADA DAE files into one shared
' model: a point list plus a list of triangles that index into it. It writes that model back out
' as a CSV point list, an ASCII DXF of 3DFACE entities, or ASCII or binary STL. Import appends to
' the point list, the triangle list and the material dictionary, widens the running extents
' through UpdateExtents for each point it keeps, and sets the validity flag from what it read.
' Import and Export both call TrianglesInRange to confirm that every triangle corner names an
' existing point before they rely on the indices. Materials come from a .mtl file with the same
' base name as the mesh, and triangles refer to them by upper-case name.
#Region "Imports"

Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports System.IO
Imports System.Xml
Imports ToolPac.MeshSupport

#End Region

''' <summary>
''' Mesh file Reader/Writer
''' OBJ, STL, PLY and 3DS, DAE files are imported
''' CSV, DXF, STL files are exported
''' </summary>
''' <remarks></remarks>
Public Class MeshFile
#Region "Constructors/destructors/Dispose"

    ''' <summary>
    ''' Creates an empty mesh file object
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

#End Region
#Region "Delegates/events/"
#End Region
#Region "Constants, Enumerations"
    ' Not need
#End Region
#Region "Variables Private"
    Private _CreNam As String = ""
    Private _DesStr As String = ""
    ''' <summary>
    ''' Starts at construction time; Import replaces it only in the 3DS and STL branches.
    ''' </summary>
    Private _DatTim As DateTime = Now
    ''' <summary>
    ''' Each MesTriangle holds three zero-based indices into _PntLst plus a material key into
    ''' _MatDic; corner order follows the source file, and Export derives normals from that order.
    ''' </summary>
    Private _TriLst As New List(Of MesTriangle)
    Private _PntLst As New List(Of Point3d)
    ''' <summary>
    ''' Maps upper-case material names to four comma-separated byte values; when built from an MTL
    ''' Kd line, the last three are red, green and blue.
    ''' </summary>
    Private _MatDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Set by Import only; replacing Points or Triangles through their setters leaves it unchanged.
    ''' </summary>
    Private _ValMes As Boolean = False
    Private _HorUni As Integer = 0

    ''' <summary>
    ''' Minimums start at Double.MaxValue and maximums at Double.MinValue, so the first
    ''' UpdateExtents call replaces all six; until a point is added, Extents holds these opposite
    ''' extremes.
    ''' </summary>
    Private _MinEas As Double = Double.MaxValue
    Private _MinNor As Double = Double.MaxValue
    Private _MinElv As Double = Double.MaxValue
    Private _MaxEas As Double = Double.MinValue
    Private _MaxNor As Double = Double.MinValue
    Private _MaxElv As Double = Double.MinValue

#End Region
#Region "Variables SHARED"
    ' Not need
#End Region
#Region "Variables WithEvents"

#End Region
#Region "Properties"
    ''' <summary>
    ''' Nothing in Import assigns the creator; only callers fill it.
    ''' </summary>
    Public Property Creator As String
        Get
            Return _CreNam
        End Get
        Set(value As String)
            _CreNam = value
        End Set
    End Property
    Public Property DateTime As Date
        Get
            Return _DatTim
        End Get
        Set(value As Date)
            _DatTim = value
        End Set
    End Property
    ''' <summary>
    ''' Import overwrites this with file-derived text for 3DS and STL; the OBJ, PLY and DAE branches
    ''' leave it as it was.
    ''' </summary>
    Public Property Description As String
        Get
            Return _DesStr
        End Get
        Set(value As String)
            _DesStr = value
        End Set
    End Property
    ''' <summary>
    ''' Extents of Mesh
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Extents As Extents3d
        Get
            ' Only points passed to UpdateExtents count here.
            Dim MinPnt = New Point3d(_MinEas, _MinNor, _MinElv)
            Dim MaxPnt = New Point3d(_MaxEas, _MaxNor, _MaxElv)
            Dim ExtLoc As New Extents3d(MinPnt, MaxPnt)
            Return ExtLoc
        End Get
    End Property
    Public ReadOnly Property Materials As Dictionary(Of String, String)
        Get
            ' Returns the live dictionary, so entries added by a caller before Import are seen by
            ' the usemtl lookup.
            Return _MatDic
        End Get
    End Property
    ''' <summary>
    ''' Assigning a new list does not recompute Extents or IsValid; Export checks indices on its own
    ''' through TrianglesInRange.
    ''' </summary>
    Public Property Points As List(Of Point3d)
        Get
            Return _PntLst
        End Get
        Set(ByVal value As List(Of Point3d))
            _PntLst = value
        End Set
    End Property
    ''' <summary>
    ''' Assigning a new list does not revalidate; corners must index into whatever list Points holds
    ''' at export time.
    ''' </summary>
    Public Property Triangles As List(Of MesTriangle)
        Get
            Return _TriLst
        End Get
        Set(ByVal value As List(Of MesTriangle))
            _TriLst = value
        End Set
    End Property
    Public ReadOnly Property IsValid As Boolean
        Get
            Return _ValMes
        End Get
    End Property

#End Region
#Region "Methods Private"
    ''' <summary>
    ''' Maps a colour name to the same four-value format used for MTL materials, ignoring case; any
    ''' unlisted name gets the grey default that EMPTY also uses. Example: usemtl red arrives as RED
    ''' and yields 255,255,0,0.
    ''' </summary>
    Private Function NameToString(ByVal ColNam As String) As String
        Dim MatStr As String = "255,128,128,128"
        Select Case ColNam.ToUpper
            Case "BLACK" : MatStr = "255,0,0,0"
            Case "BLUE" : MatStr = "255,0,0,255"
            Case "DKGREY" : MatStr = "255,64,64,64"
            Case "GLASS" : MatStr = "128,201,219,220"
            Case "GOLD" : MatStr = "255,255,215,0"
            Case "GREEN" : MatStr = "255,0,128,0"
            Case "ORANGE" : MatStr = "255,255,165,0"
            Case "PURPLE" : MatStr = "255,128,0,128"
            Case "RED" : MatStr = "255,255,0,0"
            Case "WHITE" : MatStr = "255,255,255,255"
            Case "YELLOW" : MatStr = "255,255,255,0"
        End Select
        Return MatStr
    End Function
    ''' <summary>
    ''' Widens the six running bounds to include one point. Callers invoke it once per point
    ''' appended, so STL corners found again by IndexOf do not call it. Example: after (1,5,2) and
    ''' (3,0,4) the bounds are X 1..3, Y 0..5, Z 2..4.
    ''' </summary>
    Private Sub UpdateExtents(ByVal AddPnt As Point3d)
        ' Compute Extents
        _MinNor = Math.Min(_MinNor, AddPnt.Y)
        _MaxNor = Math.Max(_MaxNor, AddPnt.Y)
        _MinEas = Math.Min(_MinEas, AddPnt.X)
        _MaxEas = Math.Max(_MaxEas, AddPnt.X)
        _MinElv = Math.Min(_MinElv, AddPnt.Z)
        _MaxElv = Math.Max(_MaxElv, AddPnt.Z)
    End Sub
    ''' <summary>
    ''' Stops at the first corner that is negative or not below the point count, so an empty
    ''' triangle list passes. Example: with 4 points, index 3 is accepted but index 4 fails the
    ''' whole mesh.
    ''' </summary>
    Private Function TrianglesInRange() As Boolean
        Dim PntCnt As Integer = _PntLst.Count
        For Each OneTri As MesTriangle In _TriLst
            If OneTri.Id1 < 0 OrElse OneTri.Id1 >= PntCnt OrElse
               OneTri.Id2 < 0 OrElse OneTri.Id2 >= PntCnt OrElse
               OneTri.Id3 < 0 OrElse OneTri.Id3 >= PntCnt Then
                Return False
            End If
        Next
        Return True
    End Function
#End Region
#Region "Methods Public"

    ''' <summary>
    ''' Import Mesh files and retrieve unified content variables
    ''' OBJ, STL, PLY and 3DS, DAE files are imported
    ''' An optional .MTL file beside the mesh file supplies the material colors
    ''' .MTL file format is a text (ansi) file
    ''' </summary>
    ''' <param name="FilNam"></param>
    ''' <remarks></remarks>
    Public Sub Import(ByVal FilNam As String)

        ' Import adds to the existing lists rather than clearing them; StrDat is the start time
        ' for the elapsed seconds reported at the end.
        Dim StrDat As DateTime = Now

        ' Add empty material (for mesh without material defined by "usemtl" statement)
        Dim DefMat As String = "EMPTY"
        ' EMPTY is the material for triangles read before any usemtl and for formats without
        ' materials. Dictionary.Add throws on an existing key, so Import expects an object on
        ' which it has not run before.
        _MatDic.Add(DefMat, "255,128,128,128")

        ' Material FileName 
        Dim MtlFil As String = Path.ChangeExtension(FilNam, ".mtl")

        ' Read Material File
        If File.Exists(MtlFil) Then

            ' Only a file beside the mesh with the same base name and extension .mtl is read; for
            ' example part.obj looks for part.mtl.
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Reading Material File ... ", False)

            SupGenSystem.DoEvents()

            ' Load Materials ========================================================================================
            Dim MatNam As String = ""
            ' Each line is trimmed and upper-cased before splitting on single spaces, so keywords
            ' and material names compare in upper case, as the OBJ usemtl handling also does.
            Using MatFil As StreamReader = New StreamReader(MtlFil)
                Do While MatFil.Peek >= 0
                    Dim ln As String = SupExtStrings.StripDouble(MatFil.ReadLine().Trim()).ToUpper
                    Dim wsa As List(Of String) = ln.Split(" "c).ToList
                    ' Only newmtl and Kd lines are acted on. A Kd line is stored under the most
                    ' recent newmtl name, and an empty line splits into one empty token that
                    ' matches no case.
                    Select Case wsa(0)
                        Case "NEWMTL"
                            ' Material Name
                            MatNam = wsa(1)
                        Case "KD"
                            ' Kd components from 0 to 1 are scaled to bytes, and CByte rounds
                            ' halves to even: 0.5 gives 127.5 and then 128. A component whose
                            ' scaled value rounds above 255 throws OverflowException.
                            Dim red As Byte = CByte(Double.Parse(wsa(1), System.Globalization.CultureInfo.InvariantCulture) * 255)
                            Dim grn As Byte = CByte(Double.Parse(wsa(2), System.Globalization.CultureInfo.InvariantCulture) * 255)
                            Dim blu As Byte = CByte(Double.Parse(wsa(3), System.Globalization.CultureInfo.InvariantCulture) * 255)
                            ' Add throws if the name already has an entry, for example a second Kd
                            ' under one newmtl or a material itself named EMPTY.
                            _MatDic.Add(MatNam, "255," & red & "," & grn & "," & blu)
                    End Select

                Loop
                MatFil.Close()
            End Using

            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Reading Material File, Done.", True)

            SupGenSystem.DoEvents()
        End If

        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Reading MESH File ... ", False)

        SupGenSystem.DoEvents()

        ' Read Mesh Data
        Select Case Path.GetExtension(FilNam).ToUpper
            ' The root chunk's six-byte header (two-byte id, four-byte length) is read first. The
            ' loop then walks the root's direct children, reading each header and seeking past the
            ' rest of the chunk. Example: a child with length 100 leads to a seek of 94.
            Case ".3DS"
                Dim binReader As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                Using (binReader)
                    binReader.BaseStream.Seek(0, IO.SeekOrigin.Begin)
                    Dim type As UInt16 = binReader.ReadUInt16()
                    Dim length As UInt32 = binReader.ReadUInt32()
                    While (binReader.BaseStream.Position < binReader.BaseStream.Length)
                        Dim [ctype] As UInt16 = binReader.ReadUInt16()
                        Dim clength As UInt32 = binReader.ReadUInt32()
                        Dim chexType = Hex([ctype])
                        ' Every case body is empty, so no chunk changes any state and this branch
                        ' adds no points or triangles.
                        Select Case [ctype]
                            Case &H4D4D
                            Case &H3D3D
                            Case &H3D3E
                            Case &H4000
                            Case &H45D0
                            Case &H4110
                            Case &H4120
                            Case &H4630
                            Case &HAFFF
                            Case &HA000
                            Case &HA010
                            Case &HA020
                                ' Ambient - Drawing Color
                            Case &HA040
                            Case &HA050
                            Case &HA200
                            Case &HA240
                            Case &HA420
                            Case &HA30
                            Case &HA33
                            Case &HA40
                            Case &HA410
                            Case &HA84
                            Case &HA852
                            Case &H4100
                        End Select
                        ' Next sequence
                        binReader.BaseStream.Seek(clength - 6, IO.SeekOrigin.Current)
                    End While
                    binReader.Close()
                End Using
                ' IsValid is not assigned in this branch, so the report below depends on its
                ' earlier value.
                _DesStr = "Imported Binary 3DS file " & FilNam
                _DatTim = Now

            Case ".DAE"

                ' The whole XML document is loaded. Each mesh element gets its own source table,
                ' and its points are appended after those of earlier meshes.
                Dim xmlMes As XmlDocument = New XmlDocument()
                xmlMes.Load(FilNam)
                xmlMes.Normalize()
                Dim ObjCnt As Integer = 0

                Dim xRoot As XmlElement = xmlMes.DocumentElement
                Dim objLst As XmlNodeList = xRoot.GetElementsByTagName("mesh")
                For Each xMes As XmlNode In objLst
                    Dim srcDic As New Dictionary(Of String, List(Of Point3d))
                    ' Children are visited in document order, so a mesh's sources and vertices
                    ' must come before its triangles for ObjCnt to hold that mesh's point offset.
                    For Each xSou As XmlNode In xMes.ChildNodes
                        If xSou.Name = "source" Then
                            If xSou.HasChildNodes Then
                                ' Sources are kept only when their first child is float_array and
                                ' their accessor param names join to exactly XYZ. Normal arrays
                                ' can qualify as well, but only a source linked by a POSITION
                                ' input reaches the point list.
                                If xSou.FirstChild.Name = "float_array" Then
                                    Dim SouStr As String = ""
                                    ' Access
                                    Dim IdSrc As String = xSou.Attributes.GetNamedItem("id").Value
                                    If xSou.LastChild.Name = "technique_common" Then
                                        If xSou.LastChild.FirstChild.Name = "accessor" Then
                                            Dim xAccessor As XmlNode = xSou.LastChild.FirstChild
                                            For Each xNod As XmlNode In xAccessor
                                                SouStr &= xNod.Attributes("name").Value
                                            Next
                                        End If
                                    End If
                                    If SouStr = "XYZ" Then
                                        ' Data
                                        Dim warr As List(Of String) = SupExtStrings.StripDouble(xSou.InnerText).Trim().Split(" "c).ToList
                                        Dim icou As Integer = 0
                                        Dim ListPnt3D As New List(Of Point3d)
                                        For Each strsou As String In warr
                                            Dim px As Double = SupExtStrings.ToDouble(warr(icou + 0))
                                            Dim py As Double = SupExtStrings.ToDouble(warr(icou + 1))
                                            Dim pz As Double = SupExtStrings.ToDouble(warr(icou + 2))
                                            ListPnt3D.Add(New Point3d(px, py, pz))

                                            icou += 3
                                            If icou = warr.Count Then Exit For
                                        Next
                                        srcDic.Add(IdSrc, ListPnt3D)
                                    End If
                                End If
                            End If
                        ElseIf xSou.Name = "vertices" Then
                            For Each xIn As XmlNode In xSou.ChildNodes
                                Dim InpSem As String = xIn.Attributes.GetNamedItem("semantic").Value
                                Dim SrcLnk As String = xIn.Attributes.GetNamedItem("source").Value
                                ' The source attribute is a fragment reference starting with #,
                                ' which Substring(1) removes to match the stored id. The
                                ' referenced source must have been stored above, otherwise Item
                                ' throws KeyNotFoundException.
                                If InpSem = "POSITION" Then
                                    ' Records the point count before the append so this mesh's
                                    ' local indices can be moved past earlier meshes' points; with
                                    ' 8 points already present, local index 0 becomes 8.
                                    ObjCnt = _PntLst.Count
                                    _PntLst.AddRange(srcDic.Item(SrcLnk.Substring(1)))
                                    For Each DaePnt As Point3d In srcDic.Item(SrcLnk.Substring(1))
                                        UpdateExtents(DaePnt)
                                    Next
                                End If
                            Next
                        ElseIf xSou.Name = "triangles" Then
                            If xSou.HasChildNodes Then
                                ' Read faces count attribute
                                Dim InpCnt As Integer = 0
                                ' Inputs other than VERTEX are counted to find how many indices
                                ' each corner takes in the index list. Nodes without attributes,
                                ' such as the index list itself, are skipped.
                                For Each xInp As XmlNode In xSou.ChildNodes
                                    If xInp.Attributes.Count > 0 Then
                                        If xInp.Attributes.GetNamedItem("semantic").Value <> "VERTEX" Then
                                            InpCnt += 1
                                        End If
                                    End If
                                Next

                                ' InnerText joins the text of all children, which here is the
                                ' index list. Splitting on spaces, tabs and line breaks with empty
                                ' entries removed yields one token per index.
                                Dim ListIdf As List(Of String) = xSou.InnerText.Trim().Split(New Char() {" "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries).ToList
                                Dim icou As Integer = 0
                                ' The stride is 1 when only VERTEX is present, otherwise one more
                                ' than the other inputs, and the first token of each group is
                                ' used. With VERTEX and NORMAL the stride is 2, so 0 0 1 1 2 2
                                ' reads tokens 0, 2 and 4, giving corners 0, 1, 2 plus ObjCnt; the
                                ' loop exits when icou reaches 6.
                                InpCnt = IIf(InpCnt = 0, 1, InpCnt + 1)
                                For Each ListInt As String In ListIdf
                                    Dim FacIdf As New MesTriangle
                                    FacIdf.Id1 = SupExtStrings.ToInteger(ListIdf(icou)) + ObjCnt
                                    icou += InpCnt
                                    FacIdf.Id2 = SupExtStrings.ToInteger(ListIdf(icou)) + ObjCnt
                                    icou += InpCnt
                                    FacIdf.Id3 = SupExtStrings.ToInteger(ListIdf(icou)) + ObjCnt
                                    ' DefMat is never changed in this branch, so every DAE
                                    ' triangle carries EMPTY.
                                    FacIdf.Mat = DefMat
                                    _TriLst.Add(FacIdf)
                                    icou += InpCnt
                                    If icou = ListIdf.Count Then Exit For
                                Next
                            End If
                        End If
                    Next
                    ' This is set after each mesh element and reflects the totals of all meshes
                    ' read so far.
                    _ValMes = If(_PntLst.Count > 0 AndAlso _TriLst.Count > 0, True, False)
                Next

            ' Lines are trimmed, upper-cased and split on single spaces. Only V, F and USEMTL are
            ' acted on, so lines such as VN or VT pass through unmatched.
            Case ".OBJ" ' *** Only handles vertices and faces
                Using rObj = New StreamReader(FilNam)
                    Do While rObj.Peek >= 0
                        Dim lnstr As String = SupExtStrings.StripDouble(rObj.ReadLine().Trim()).ToUpper
                        Dim sparts As List(Of String) = lnstr.Split(" "c).ToList

                        If sparts(0) = "V" Then ' *** Read Vertices

                            ' Convert to double
                            Dim pox As Double = SupExtStrings.ToDouble(sparts(1))
                            Dim poy As Double = SupExtStrings.ToDouble(sparts(2))
                            Dim poz As Double = SupExtStrings.ToDouble(sparts(3))

                            ' Add point to ListVert
                            Dim pVert As New Point3d(pox, poy, poz)
                            UpdateExtents(pVert)
                            _PntLst.Add(pVert)

                        ElseIf sparts(0) = "F" Then ' *** Read Triangles

                            ' Get only index to face
                            For icou As Integer = 1 To sparts.Count - 1
                                sparts(icou) = SupExtStrings.StripAfter(sparts(icou), "/")
                            Next

                            ' Triangles
                            Dim OneFace = New MesTriangle ' Triangle array    
                            ' OBJ face indices start at 1, so one is subtracted to index _PntLst;
                            ' the first triangle uses the first three corners.
                            OneFace.Id1 = SupExtStrings.ToInteger(sparts(1)) - 1
                            OneFace.Id2 = SupExtStrings.ToInteger(sparts(2)) - 1
                            OneFace.Id3 = SupExtStrings.ToInteger(sparts(3)) - 1
                            OneFace.Mat = DefMat
                            _TriLst.Add(OneFace)

                            ' Faces with more corners are fanned: for corners c1..cn the extra
                            ' triangles are (c3,c4,c1), (c4,c5,c1) and so on. Example: F 1 2 3 4
                            ' has five tokens, so ichk is 1, and the triangles are (0,1,2) and
                            ' (2,3,0).
                            If sparts.Count > 4 Then ' *** Add other triangles in face
                                Dim ichk As Integer = sparts.Count - 4
                                For icou As Integer = 1 To ichk
                                    OneFace.Id1 = SupExtStrings.ToInteger(sparts(2 + icou)) - 1
                                    OneFace.Id2 = SupExtStrings.ToInteger(sparts(3 + icou)) - 1
                                    OneFace.Id3 = SupExtStrings.ToInteger(sparts(1)) - 1
                                    _TriLst.Add(OneFace)
                                Next
                            End If
                        ElseIf sparts(0) = "USEMTL" Then
                            ' The name is upper-cased like the MTL names, so usemtl Steel matches
                            ' newmtl steel. A name missing from the MTL file gets a colour from
                            ' NameToString, and the name stays in force for the faces that follow.
                            DefMat = sparts(1)
                            If Not _MatDic.ContainsKey(DefMat) Then
                                _MatDic.Add(DefMat, NameToString(DefMat))
                            End If
                        End If
                    Loop
                    rObj.Close()
                End Using
                ' Validity needs at least one point and one triangle; the index range is checked
                ' after the Select.
                _ValMes = If(_PntLst.Count > 0 AndAlso _TriLst.Count > 0, True, False)

            Case ".PLY"
                ' The header is read up to end_header to record the element counts; after that,
                ' body lines are parsed as space-separated text.
                Using reader = New StreamReader(FilNam)
                    reader.BaseStream.Seek(0, SeekOrigin.Begin)
                    ' The first line must be ply in any letter case, with no surrounding spaces;
                    ' otherwise nothing further is read.
                    Dim ln1 As String = reader.ReadLine()

                    If ln1.ToUpper = "PLY" Then
                        Dim iCou1 As Integer
                        Dim iCou2 As Integer
                        Dim iCou3 As Integer
                        Dim iCou4 As Integer
                        Dim OneFace = New MesTriangle ' Triangles   

                        ' DefMat is still EMPTY here, so every PLY triangle carries EMPTY.
                        OneFace.Mat = DefMat   ' Material
                        Dim IsData As Boolean = False
                        Dim PlyCol As String = ""
                        Do While reader.Peek >= 0
                            ' Read next line read was the start of the point/vertex / faces data
                            Dim ln2 As String = SupExtStrings.StripDouble(reader.ReadLine().Trim()).ToUpper
                            Dim wsa = ln2.Split(" "c).ToList

                            If (IsData) Then  ' *** Start Reading Data

                                ' iCou1 and iCou3 count the vertex and face lines read, against
                                ' the header totals iCou2 and iCou4. Vertices are consumed before
                                ' faces, and lines beyond both totals are ignored. Only the first
                                ' three columns are used, so extra properties such as colour are
                                ' skipped.
                                If iCou1 < iCou2 Then
                                    ' *** Read Vertices

                                    ' Convert to double
                                    Dim pox As Double = SupExtStrings.ToDouble(wsa(0))
                                    Dim poy As Double = SupExtStrings.ToDouble(wsa(1))
                                    Dim poz As Double = SupExtStrings.ToDouble(wsa(2))

                                    ' Add point to ListVert
                                    Dim pVert As New Point3d(pox, poy, poz)
                                    UpdateExtents(pVert)
                                    _PntLst.Add(pVert)
                                    iCou1 += 1

                                ElseIf iCou3 < iCou4 Then
                                    ' *** Read Faces Data 

                                    ' Triangle
                                    Select Case wsa(0)
                                        Case "3" ' Triangle  
                                            OneFace.Id1 = SupExtStrings.ToInteger(wsa(1))
                                            OneFace.Id2 = SupExtStrings.ToInteger(wsa(2))
                                            OneFace.Id3 = SupExtStrings.ToInteger(wsa(3))
                                            _TriLst.Add(OneFace)
                                        Case "4" ' Quad
                                            OneFace.Id1 = SupExtStrings.ToInteger(wsa(1))
                                            OneFace.Id2 = SupExtStrings.ToInteger(wsa(2))
                                            OneFace.Id3 = SupExtStrings.ToInteger(wsa(3))
                                            _TriLst.Add(OneFace)
                                            OneFace.Id1 = SupExtStrings.ToInteger(wsa(3))
                                            OneFace.Id2 = SupExtStrings.ToInteger(wsa(4))
                                            OneFace.Id3 = SupExtStrings.ToInteger(wsa(1))
                                            _TriLst.Add(OneFace)
                                    End Select

                                    iCou3 += 1
                                End If
                            Else
                                ' ********************************************************
                                ' *** Read color information faces and vertices count
                                ' ********************************************************

                                If ln2.StartsWith("ELEMENT FACE") Then
                                    ' Header lines are upper-cased and split on spaces, so element
                                    ' face 12 puts 12 in wsa(2).
                                    iCou4 = SupExtStrings.ToInteger(wsa(2))

                                ElseIf ln2.StartsWith("ELEMENT VERTEX") Then
                                    iCou2 = SupExtStrings.ToInteger(wsa(2))

                                ElseIf ln2.EndsWith("RED") Then
                                    ' Each property line ending in RED, GREEN or BLUE adds one
                                    ' letter to PlyCol, in header order.
                                    PlyCol &= "R"

                                ElseIf ln2.EndsWith("GREEN") Then
                                    PlyCol &= "G"

                                ElseIf ln2.EndsWith("BLUE") Then
                                    PlyCol &= "B"

                                ElseIf ln2 = "END_HEADER" Then
                                    ' *** Start Reading Data 
                                    IsData = True
                                End If

                            End If

                        Loop

                    End If
                    reader.Close()
                End Using
                _ValMes = If(_PntLst.Count > 0 AndAlso _TriLst.Count > 0, True, False)

            Case ".STL"

                ' The first six characters are read in VB binary mode to choose the parser, and
                ' the file is closed again before either branch reopens it. After trimming and
                ' upper-casing, only SOLID selects the text reader; for example solid part begins
                ' with solid plus a space.
                Dim intNumber = FreeFile()
                FileOpen(intNumber, FilNam, Microsoft.VisualBasic.OpenMode.Binary, OpenAccess.Read)
                Dim Header As String = InputString(intNumber, 6) ' Read first 6 characters.
                ' FileClose takes a parameter array of file numbers; a one-element array closes
                ' just this file.
                Dim solid(0) As Integer
                solid(0) = intNumber
                FileClose(solid) ' Close file.

                If Header.Trim.ToUpper = "SOLID" Then ' Read as Text

                    _DesStr = "Imported Ascii STL file " & FilNam

                    Using srSTL As New System.IO.StreamReader(FilNam, System.Text.Encoding.Default)
                        Do While srSTL.Peek >= 0
                            Dim strsta As String = SupExtStrings.StripDouble(srSTL.ReadLine().Trim()).ToUpper
                            ' The text after solid replaces the description set above. Reading
                            ' stops at the first endsolid, so only the first solid in a file is
                            ' imported.
                            If strsta.StartsWith("SOLID") Then

                                _DesStr = strsta.Substring(5).Trim

                            ElseIf strsta.StartsWith("ENDSOLID") Then

                                Exit Do

                            ElseIf strsta.StartsWith("OUTER LOOP") Then

                                ' Read Normal and Points
                                Dim NewTri As New MesTriangle
                                ' The three lines after outer loop are read as vertex lines with
                                ' coordinates in tokens 1 to 3; the facet normal line before them
                                ' is not used.
                                For icou As Short = 1 To 3
                                    Dim ptL As List(Of String) = SupExtStrings.StripDouble(srSTL.ReadLine().Trim()).ToUpper.Split(" "c).ToList
                                    Dim pt1 As New Point3d(SupExtStrings.ToDouble(ptL(1)), SupExtStrings.ToDouble(ptL(2)), SupExtStrings.ToDouble(ptL(3)))
                                    ' *** Add point to ListVert  
                                    Dim POVIdx As Integer = _PntLst.IndexOf(pt1) ' Verify point exist in the list
                                    ' IndexOf scans the whole list using Point3d equality, so a
                                    ' repeated corner reuses its first index and only new points
                                    ' widen the extents. Each lookup is linear, so import time
                                    ' grows roughly with the square of the point count.
                                    If POVIdx = -1 Then
                                        POVIdx = _PntLst.Count
                                        ' Update Extents
                                        UpdateExtents(pt1)
                                        _PntLst.Add(pt1)
                                    End If
                                    Select Case icou
                                        Case 1 : NewTri.Id1 = POVIdx
                                        Case 2 : NewTri.Id2 = POVIdx
                                        Case 3 : NewTri.Id3 = POVIdx
                                    End Select

                                Next
                                NewTri.Mat = DefMat
                                _TriLst.Add(NewTri)

                            End If

                        Loop
                        srSTL.Close()
                    End Using

                    _DatTim = Now
                    ' A text STL that reaches this point is marked valid whatever it contained;
                    ' the range check after the Select follows.
                    _ValMes = True
                Else ' Read as Binary

                    _DesStr = "Imported Binary STL file " & FilNam

                    ' The layout is an 80-byte header and a 32-bit triangle count, followed by
                    ' 50-byte records: a 12-byte normal, three vertices of three singles each, and
                    ' a 2-byte attribute count.
                    Using binReader As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                        ' Position and Skip Header -Not Used Here.
                        binReader.BaseStream.Seek(80, IO.SeekOrigin.Begin)
                        ' Read the number of triangles.
                        Dim TriangleCount As Integer = binReader.ReadInt32()
                        ' Each triangle record is 50 bytes
                        Dim MaxCount As Long = (binReader.BaseStream.Length - binReader.BaseStream.Position) \ 50
                        ' The declared count is limited to the records that fit in the remaining
                        ' bytes. Example: a 684-byte file leaves 600 bytes after the 84 already
                        ' read, so at most 12 triangles are read even if the header says 20.
                        If TriangleCount < 0 OrElse TriangleCount > MaxCount Then
                            TriangleCount = CInt(Math.Min(MaxCount, Integer.MaxValue))
                        End If
                        ' Loop through each triangle.
                        For triI As Integer = 0 To TriangleCount - 1

                            ' Read the triangles definition
                            ' *** We don't need the NORMAL (3 * 4)
                            ' Skip to vectors
                            binReader.BaseStream.Seek(12, IO.SeekOrigin.Current)

                            Dim NewTri As New MesTriangle
                            For icou As Short = 1 To 3

                                ' Read next point ==============================================================================================
                                Dim pux = binReader.ReadSingle
                                Dim puy = binReader.ReadSingle
                                Dim puz = binReader.ReadSingle
                                Dim pto As New Point3d(SupExtSingle.ToDouble(pux), SupExtSingle.ToDouble(puy), SupExtSingle.ToDouble(puz))
                                ' *** Add point to ListVert  
                                Dim POVIdx As Integer = _PntLst.IndexOf(pto) ' Verify point exist in the list
                                If POVIdx = -1 Then
                                    POVIdx = _PntLst.Count
                                    ' Update Extents
                                    UpdateExtents(pto)
                                    _PntLst.Add(pto)
                                End If
                                Select Case icou
                                    Case 1 : NewTri.Id1 = POVIdx
                                    Case 2 : NewTri.Id2 = POVIdx
                                    Case 3 : NewTri.Id3 = POVIdx
                                End Select

                            Next

                            ' The literal matches DefMat's starting value and the default entry
                            ' added at the top of Import.
                            NewTri.Mat = "EMPTY"
                            _TriLst.Add(NewTri)

                            ' Skip the next 2 bytes (Attribute bytes).
                            binReader.BaseStream.Seek(2, IO.SeekOrigin.Current)

                        Next
                        binReader.Close()
                    End Using

                    _DesStr = "Imported Binary STL file " & FilNam
                    _DatTim = Now
                    _ValMes = True
                End If

            Case Else
                ' Error

        End Select

        ' Faces must reference existing points
        If _ValMes AndAlso Not TrianglesInRange() Then _ValMes = False

        ' *** Report Done
        If _ValMes Then
            ' The elapsed seconds are formatted to three decimals; for example 2.4 prints as 2.400
            ' Seconds.
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Reading MESH File ... " & Now.Subtract(StrDat).TotalSeconds.ToString("0.000 Seconds"), True)
            SupGenSystem.DoEvents()
        Else
            ' Reached for an unknown extension, for a file that gave no points or no triangles,
            ' for out-of-range indices, and for 3DS unless IsValid was already set.
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Reading MESH File ... Error Occurred!", True)
            SupGenSystem.DoEvents()
        End If


    End Sub
    ''' <summary>
    ''' Export Mesh file data
    ''' CSV, DXF and STL files can be exported
    ''' </summary>
    ''' <param name="FilNam"></param>
    ''' <param name="FilOpt">For STL file Text (0 or 1) and Binary (2)</param>
    ''' <remarks></remarks>
    Public Function Export(ByVal FilNam As String, Optional ByVal FilOpt As Integer = 0) As Boolean

        ' Export writes whatever the current lists hold, whatever IsValid says; the return value
        ' tells whether a file was written.
        Dim StrDat As DateTime = Now

        Dim Result As Boolean = False

        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Writing MESH File ... ", False)

        SupGenSystem.DoEvents()

        ' CSV writes points only, so it skips the index check. For any other extension a failed
        ' check blanks FilExt, no case matches, and Export returns False without touching the
        ' file.
        Dim FilExt As String = Path.GetExtension(FilNam).ToUpper
        ' Faces must reference existing points
        If FilExt <> ".CSV" AndAlso Not TrianglesInRange() Then FilExt = ""

        Select Case FilExt
            Case ".CSV"
                ' Writes one x,y,z line per point using the invariant culture, so decimals always
                ' use a point and the comma separator stays unambiguous, for example 1.5,2,0.
                Using swCSV As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    ' *** Write point content
                    For Each OnePnt In _PntLst
                        swCSV.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", OnePnt.X, OnePnt.Y, OnePnt.Z))
                    Next
                    swCSV.Close()
                    Result = True
                End Using

            Case ".DXF"
                ' Writes a minimal DXF with an empty HEADER section and one ENTITIES section; each
                ' group code and its value sit on separate lines.
                Using swDxf As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    swDxf.WriteLine("  " & 0)
                    swDxf.WriteLine("SECTION")
                    swDxf.WriteLine("  " & 2)
                    swDxf.WriteLine("HEADER")
                    swDxf.WriteLine("  " & 0)
                    swDxf.WriteLine("ENDSEC")
                    swDxf.WriteLine("  " & 0)
                    swDxf.WriteLine("SECTION")
                    swDxf.WriteLine("  " & 2)
                    swDxf.WriteLine("ENTITIES")
                    ' *** Write Entities
                    For Each onefac As MesTriangle In _TriLst
                        swDxf.WriteLine("  " & 0)
                        swDxf.WriteLine("3DFACE")
                        swDxf.WriteLine("  " & 8)
                        swDxf.WriteLine("0")
                        swDxf.WriteLine(" " & 10)
                        swDxf.WriteLine(_PntLst(onefac.Id1).X.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        swDxf.WriteLine(" " & 20)
                        swDxf.WriteLine(_PntLst(onefac.Id1).Y.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        swDxf.WriteLine(" " & 30)
                        swDxf.WriteLine(_PntLst(onefac.Id1).Z.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        swDxf.WriteLine(" " & 11)
                        swDxf.WriteLine(_PntLst(onefac.Id2).X.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        swDxf.WriteLine(" " & 21)
                        swDxf.WriteLine(_PntLst(onefac.Id2).Y.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        swDxf.WriteLine(" " & 31)
                        swDxf.WriteLine(_PntLst(onefac.Id2).Z.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        swDxf.WriteLine(" " & 12)
                        swDxf.WriteLine(_PntLst(onefac.Id3).X.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        swDxf.WriteLine(" " & 22)
                        swDxf.WriteLine(_PntLst(onefac.Id3).Y.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        swDxf.WriteLine(" " & 32)
                        swDxf.WriteLine(_PntLst(onefac.Id3).Z.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        swDxf.WriteLine(" " & 13)
                        swDxf.WriteLine(_PntLst(onefac.Id3).X.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        swDxf.WriteLine(" " & 23)
                        swDxf.WriteLine(_PntLst(onefac.Id3).Y.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        swDxf.WriteLine(" " & 33)
                        swDxf.WriteLine(_PntLst(onefac.Id3).Z.ToString(System.Globalization.CultureInfo.InvariantCulture))
                    Next

                    swDxf.WriteLine("  " & 0)
                    swDxf.WriteLine("ENDSEC")
                    swDxf.WriteLine("  " & 0)
                    swDxf.WriteLine("EOF")
                    swDxf.Close()
                    Result = True
                End Using

            ' Nothing is written for OBJ, so Result stays False and the error message is echoed.
            Case ".OBJ"

            Case ".STL"
                ' Export STL File and Save to FilNam location
                Select Case FilOpt
                    ' FilOpt 0 or 1 writes ASCII and 2 writes binary; any other value matches
                    ' neither case and leaves Result False.
                    Case 0, 1

                        ' *** ASCII STL file
                        Dim solid As String = System.IO.Path.GetFileNameWithoutExtension(FilNam).ToLower
                        Using swSTL As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
                            swSTL.WriteLine("solid " & solid)

                            Dim P1 As Point3d
                            Dim P2 As Point3d
                            Dim P3 As Point3d

                            For FacIdxCou As Integer = 0 To _TriLst.Count - 1
                                ' Get the 3 point triangle
                                P1 = _PntLst(_TriLst(FacIdxCou).Id1)
                                P2 = _PntLst(_TriLst(FacIdxCou).Id2)
                                P3 = _PntLst(_TriLst(FacIdxCou).Id3)
                                ' Create normal (triangle face)               
                                Dim nx = (P2.Y - P1.Y) * (P3.Z - P1.Z) - (P3.Y - P1.Y) * (P2.Z - P1.Z)
                                Dim nz = (P2.Z - P1.Z) * (P3.X - P1.X) - (P3.Z - P1.Z) * (P2.X - P1.X)
                                Dim ny = (P2.X - P1.X) * (P3.Y - P1.Y) - (P3.X - P1.X) * (P2.Y - P1.Y)
                                Dim Normal = New Point3d(nx, nz, ny) ' Note z,y can be reverse for clockwise or ccw
                                swSTL.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "  facet normal {0} {1} {2}", Normal.X, Normal.Y, Normal.Z))
                                swSTL.WriteLine("    outer loop")
                                swSTL.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "      vertex {0} {1} {2}", P1.X, P1.Y, P1.Z))
                                swSTL.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "      vertex {0} {1} {2}", P2.X, P2.Y, P2.Z))
                                swSTL.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "      vertex {0} {1} {2}", P3.X, P3.Y, P3.Z))
                                swSTL.WriteLine("    endloop")
                                swSTL.WriteLine("  endfacet")
                            Next

                            swSTL.WriteLine("endsolid " & solid)

                            swSTL.Close()
                        End Using

                        Result = True
                    Case 2 ' *** Binary STL file
                        ' FileOpen in binary mode does not truncate an existing file, so the old
                        ' one is deleted first; otherwise a longer earlier file would leave
                        ' trailing bytes.
                        File.Delete(FilNam)
                        ' _DesStr is padded with 80 spaces and cut to its first 80 characters, so
                        ' the header is exactly 80 characters long or short; in binary mode
                        ' FilePut writes a string without a length prefix.
                        Dim Header As String = Mid(_DesStr & StrDup(80, " "), 1, 80)
                        Dim iFig As Integer = _TriLst.Count
                        Dim intFil = FreeFile()
                        ' Create binary STL file at FilNam location
                        FileOpen(intFil, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                        FilePut(intFil, Header)  ' Write header.
                        ' iFig is an Integer, so the four bytes after the header match the
                        ' ReadInt32 in Import.
                        FilePut(intFil, iFig) ' Write the number of triangles.
                        Dim P1 As Point3d
                        Dim P2 As Point3d
                        Dim P3 As Point3d
                        For FacIdxCou As Integer = 0 To _TriLst.Count - 1
                            ' Get the 3 point triangle
                            P1 = _PntLst(_TriLst(FacIdxCou).Id1)
                            P2 = _PntLst(_TriLst(FacIdxCou).Id2)
                            P3 = _PntLst(_TriLst(FacIdxCou).Id3)
                            ' Create normal (triangle face)
                            Dim nx = (P2.Y - P1.Y) * (P3.Z - P1.Z) - (P3.Y - P1.Y) * (P2.Z - P1.Z)
                            Dim nz = (P2.Z - P1.Z) * (P3.X - P1.X) - (P3.Z - P1.Z) * (P2.X - P1.X)
                            Dim ny = (P2.X - P1.X) * (P3.Y - P1.Y) - (P3.X - P1.X) * (P2.Y - P1.Y)
                            Dim Normal = New Point3d(nx, nz, ny) ' Note z,y can be reverse for clockwise or ccw
                            ' Write the normal.
                            FilePut(intFil, CSng(Normal.X))
                            FilePut(intFil, CSng(Normal.Y))
                            FilePut(intFil, CSng(Normal.Z))
                            ' Get the 3 point triangle
                            Dim pt As New Point3d
                            ' Write each point of the triangle.
                            For icou As Byte = 0 To 2
                                ' The corners are fetched again through the index list, so pt
                                ' takes the same values as P1, P2 and P3 in turn.
                                Select Case icou
                                    Case 0 : pt = _PntLst(_TriLst(FacIdxCou).Id1)
                                    Case 1 : pt = _PntLst(_TriLst(FacIdxCou).Id2)
                                    Case 2 : pt = _PntLst(_TriLst(FacIdxCou).Id3)
                                End Select
                                FilePut(intFil, CSng(pt.X))
                                FilePut(intFil, CSng(pt.Y))
                                FilePut(intFil, CSng(pt.Z))
                            Next
                            ' Write the attribute byte count and move to the next triangle.
                            FilePut(intFil, CShort(0))
                        Next

                        Dim solid(0) As Integer
                        solid(0) = intFil
                        ' As in Import, a one-element array of file numbers closes only this file.
                        FileClose(solid) ' Close file.
                        Result = True
                End Select

        End Select

        ' *** Report Done
        If Result Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Writing MESH File ... " & Now.Subtract(StrDat).TotalSeconds.ToString("0.000 Seconds"), True)
            SupGenSystem.DoEvents()
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Writing MESH File ... Error Occurred!", True)
            SupGenSystem.DoEvents()
        End If

        Return (Result)

    End Function

#End Region
#Region "Methods Shared"
    ' Not need
#End Region
End Class
