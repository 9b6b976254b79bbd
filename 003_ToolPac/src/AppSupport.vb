' Shared state and helpers for the ToolPac add-in. It holds global flags and message strings, the
' registry names AppKey, AppIni and AppSet, an XData signature, and hover-text templates that are
' read at module initialisation. It also provides small utilities: a file-to-file zlib
' decompressor, an inclusive random integer, a point conversion, a generic swap and a fixed
' version value. Each hover template is fetched through RegGetValue under AppKey and the "Hover"
' section, with the literal template passed as the last argument.
Imports AA = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AR = Autodesk.AutoCAD.ApplicationServices
Imports FM = System.Windows.Forms
Imports AE = Autodesk.AutoCAD.EditorInput
Imports AG = Autodesk.AutoCAD.Geometry
Imports AC = Autodesk.AutoCAD.Colors
Imports AD = Autodesk.AutoCAD.DatabaseServices
Imports AP = Autodesk.AutoCAD.Runtime
Imports CI = System.Globalization.CultureInfo

''' <summary>
''' As a Module, every Public member here can be used anywhere in the project without qualifying it
''' by the module name.
''' </summary>
Public Module AppSupport
    '' VERSION ''
    Public Const IsDemo As Boolean = False

    ''Global Messages''
    Public DiaRes As String
    Public FrmOpt As String

    'Class Specifications 
    Public Structure VolResults
        ''' <summary>
        ''' A plain value container: one Boolean and eight Double totals, which start as False and 0
        ''' until a caller fills them.
        ''' </summary>
        Public ValRes As Boolean
        Public CutAra As Double
        Public CutVol As Double
        Public FilAra As Double
        Public FilVol As Double
        Public NonAra As Double
        Public FltAra As Double
        Public PriAra As Double
        Public SecAra As Double
    End Structure

    '' GLOBAL APPLICATION PARAMATERS ''

    Public OpnIns As Boolean
    Public CmdLay As Boolean

    ''' <summary>
    ''' The seed is Ticks Mod Integer.MaxValue, so it always fits the Integer constructor. One
    ''' shared instance keeps repeated calls drawing from a single sequence.
    ''' </summary>
    Private ReadOnly ObjRnd As Random = New Random(DateTime.Now.Ticks Mod Integer.MaxValue)
    
    '' COLLECTIONS
    Public OpnCol As New List(Of String)

    '' VARIABLES
    Public AppBlkOid As AD.ObjectId = AD.ObjectId.Null

    '' REGISTRY SETTINGS
    Public Const AppKey As String = "ToolPac"
    Public Const AppIni As String = "TP"
    Public Const AppSet As String = "AppGenSet"

    '' XDATA SIGNATURES
    Public Const AidCldSig As String = "DSPC_CLDOBJSIG"

    '' OBJECT HOVER STRINGS
    Public HovEna As Boolean
    Public HovNes As Boolean

    ''' <summary>
    ''' Lines inside a template are separated with vbCrLf. Each placeholder such as &lt;Radius&gt;
    ''' is kept as literal text in the string.
    ''' </summary>
    Public HovArc As String = RegGetValue(AppKey, "Hover", "ArcStr", "T: <ObjType>" & vbCrLf & "C: <CenterX>,<CenterY>" & vbCrLf & "R: <Radius>" & vbCrLf & "L: <Length>")

    Public HovCir As String = RegGetValue(AppKey, "Hover", "CirStr", "T: <ObjType>" & vbCrLf & "C: <CenterX>,<CenterY>" & vbCrLf & "R: <Radius>")

    Public HovFac As String = RegGetValue(AppKey, "Hover", "FacStr", "T: <ObjType>" & vbCrLf & "B: <MinElv>" & vbCrLf & "T: <MaxElv>")

    Public HovImg As String = RegGetValue(AppKey, "Hover", "ImgStr", "T: <ObjType>" & vbCrLf & "S: <SourceFile>")

    Public HovIns As String = RegGetValue(AppKey, "Hover", "InsStr", "T: <ObjType>" & vbCrLf & "N: <Name>" & vbCrLf & "L: <Layer>" & vbCrLf & "R: <Rotation>" & vbCrLf & "-----------------------------" & vbCrLf & "<AttrColl>")

    Public HovLin As String = RegGetValue(AppKey, "Hover", "LinStr", "T: <ObjType>" & vbCrLf & "B: <StartX>,<StartY>" & vbCrLf & "E: <EndX>,<EndY>" & vbCrLf & "A: <Angle>" & vbCrLf & "L: <Length2D>")

    Public HovLwp As String = RegGetValue(AppKey, "Hover", "LwpStr", "T: <ObjType>" & vbCrLf & "V: <NumVertices>" & vbCrLf & "A: <Area>" & vbCrLf & "L: <Length2D>")

    Public HovMln As String = RegGetValue(AppKey, "Hover", "MlnStr", "T: <ObjType>" & vbCrLf & "V: <NumVertices>")

    Public HovMtx As String = RegGetValue(AppKey, "Hover", "MtxStr", "T: <ObjType>" & vbCrLf & "T: <Text>")

    Public HovPl2 As String = RegGetValue(AppKey, "Hover", "Pl2Str", "T: <ObjType>" & vbCrLf & "A: <Area>" & vbCrLf & "L: <Length2D>")

    Public HovPl3 As String = RegGetValue(AppKey, "Hover", "Pl3Str", "T: <ObjType>" & vbCrLf & "A: <Area>" & vbCrLf & "B: <MinElv>" & vbCrLf & "T: <MaxElv>")

    Public HovPnt As String = RegGetValue(AppKey, "Hover", "PntStr", "T: <ObjType>" & vbCrLf & "C: <NodeX>,<NodY>")

    Public HovSo3 As String = RegGetValue(AppKey, "Hover", "So3Str", "T: <ObjType>" & vbCrLf & "A: <Area>" & vbCrLf & "V: <Volume>")

    Public HovSpl As String = RegGetValue(AppKey, "Hover", "SplStr", "T: <ObjType>" & vbCrLf & "A: <Area>" & vbCrLf & "B: <MinElv>" & vbCrLf & "T: <MaxElv>")

    Public HovTbl As String = RegGetValue(AppKey, "Hover", "TblStr", "T: <ObjType>" & vbCrLf & "R: <Rows>" & vbCrLf & "C: <Cols>")

    Public HovTxt As String = RegGetValue(AppKey, "Hover", "TxtStr", "T: <ObjType>" & vbCrLf & "T: <Text>")

    '' SYSTEM FUNCTIONS ''
    Public Sub DecompressZlib(ByVal SrcFil As String, ByVal TarFil As String)
        Using OrgStm As New IO.FileStream(SrcFil, IO.FileMode.Open)
            Using DecStm As New IO.FileStream(TarFil, IO.FileMode.Create)
                ' The wrapper is in Decompress mode around the target stream, so compressed bytes
                ' written into it come out decompressed in TarFil.
                Dim ZibStm As New Ionic.Zlib.ZlibStream(DecStm, Ionic.Zlib.CompressionMode.Decompress)
                Try
                    Dim Buffer(1999) As Byte
                    ' The source is copied in 2000-byte chunks. Read returns 0 at end of file,
                    ' which ends the loop.
                    Dim Length = OrgStm.Read(Buffer, 0, 2000)
                    Do While (Length > 0)
                        ZibStm.Write(Buffer, 0, Length)
                        Length = OrgStm.Read(Buffer, 0, 2000)
                    Loop
                    ZibStm.Flush()
                Finally
                    ' Closing the zlib stream first lets it finish writing its output before the
                    ' file streams are closed.
                    ZibStm.Close()
                    DecStm.Close()
                    OrgStm.Close()
                End Try
            End Using
        End Using
    End Sub

    '' APPLICATION FUNCTIONS ''
    Public Function GetRandomNumber(Optional ByVal Low As Integer = 1, Optional ByVal High As Integer = 100) As Integer
        ' Random.Next excludes its upper bound, so High + 1 makes High itself reachable. With the
        ' defaults the result lies in 1..100. Low greater than High + 1 makes Next throw.
        Return ObjRnd.Next(Low, High + 1)
    End Function

    Public Function O2N(ByVal OldPnt As GenTypeDef.PointXYZ) As AG.Point3d
        Return (New AG.Point3d(OldPnt.X, OldPnt.Y, OldPnt.Z))
    End Function

    ''' <summary>
    ''' When SecObj is not Nothing, the values are exchanged through an Object temporary. For
    ''' example, PriObj "a" and SecObj "b" become "b" and "a".
    ''' </summary>
    Public Sub SwapWith(Of T)(ByRef PriObj As T,
                               ByRef SecObj As T)
        ' A Nothing in SecObj clears PriObj and hands its value to SecObj.
        If SecObj Is Nothing Then
            SecObj = PriObj
            PriObj = Nothing
        Else
            Dim TmpObj As Object = PriObj
            PriObj = SecObj
            SecObj = TmpObj
        End If
    End Sub

    ''' <summary>
    ''' The result is the constant 23.1 whatever editor is passed.
    ''' </summary>
    Public Function VersionMax(ByVal CurEdt As AE.Editor) As Single
        Dim VerNme As Single = 0
        Return 23.1F
    End Function
End Module
