' Holds module-wide settings, hover-tip templates and small helpers used across the add-in.
' Module-level field initialisers run once, when the module is first used, so the hover templates
' are read from the registry at that moment, under the AppKey root in the "Hover" section. The
' helpers do not depend on each other: a zlib file decompressor, an inclusive random-number
' wrapper over one shared Random, a point conversion, a generic swap and a fixed version value.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO
Imports Ionic.Zlib
Imports System.Drawing
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Colors

Public Module AppSupport
    Public Const IsDemo As Boolean = False
    Public DiaRes As String
    Public FrmOpt As String
    Public OpnIns As Boolean
    Public CmdLay As Boolean
    ''' <summary>
    ''' Registry root passed to RegGetValue and RegPutValue, both here and in the attribute
    ''' commands.
    ''' </summary>
    Public Const AppKey As String = "ToolPac"
    Public Const AppIni As String = "TP"
    Public Const AppSet As String = "AppGenSet"
    Public Const AidCldSig As String = "DSPC_CLDOBJSIG"

#Region "Application Support - Options"
    Public OpnCol As New List(Of String)

#End Region

#Region "Hover Options"
    Public HovEna As Boolean
    Public HovNes As Boolean

    ''' <summary>
    ''' One hover template per object kind, each a multi-line string of angle-bracket tokens such as
    ''' &lt;ObjType&gt;. Each is read from the registry value named after its kind (ArcStr, CirStr
    ''' and so on), with the literal template passed as the last argument.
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
#End Region

    ''' <summary>
    ''' Structure - Defines Volume Results
    ''' </summary>
    Public Structure VolResults
        Dim ValRes As Boolean
        Dim CutAra As Double
        Dim CutVol As Double
        Dim FilAra As Double
        Dim FilVol As Double
        Dim NonAra As Double
        Dim FltAra As Double
        Dim PriAra As Double
        Dim SecAra As Double
    End Structure

    ''' <summary>
    ''' Application Options - Draw Objects
    ''' </summary>
    Public AppBlkOid As ObjectId = ObjectId.Null

    ''' <summary>
    ''' Updates File from Zip using ZLib Library.
    ''' </summary>
    ''' <param name="SrcFil"></param><param name="TarFil"></param>
    Public Sub DecompressZlib(SrcFil As String, TarFil As String)
        ' Streams the compressed source through a ZlibStream that wraps the output in decompress
        ' mode, so bytes written to it come out inflated in the target file. FileMode.Create
        ' creates the target or truncates an existing one.
        Using InpStm As FileStream = New FileStream(SrcFil, FileMode.Open)
            Using OutStm As FileStream = New FileStream(TarFil, FileMode.Create)
                Dim ZlbStm As New ZlibStream(OutStm, CompressionMode.Decompress)
                Try
                    Dim Cnt As Integer
                    ' Reads 2000 bytes at a time. Read returns 0 only at end of file, which ends
                    ' the loop. The last chunk may be shorter, which is why Cnt bytes are written
                    ' rather than the full buffer length.
                    Dim Buffer As Byte() = New Byte(1999) {}
                    Cnt = InpStm.Read(Buffer, 0, 2000)
                    While (Cnt > 0)
                        ZlbStm.Write(Buffer, 0, Cnt)
                        Cnt = InpStm.Read(Buffer, 0, 2000)
                    End While
                    ' Flush pushes any inflated bytes still held inside the zlib stream out to the
                    ' target before the streams are closed.
                    ZlbStm.Flush()
                Finally
                    ZlbStm.Close()
                    OutStm.Close()
                    InpStm.Close()
                End Try
            End Using 'OutStm
        End Using 'InpStm
    End Sub

#Region "ModuleRandom"
    ''' <summary>
    ''' Ticks is a Long, so taking it modulo 2147483647 keeps the seed between 0 and 2147483646.
    ''' That range fits in an Integer, so the narrowing to the Random constructor cannot overflow.
    ''' </summary>
    Private ObjRnd As New Random(DateTime.Now.Ticks Mod 2147483647)
    Public Function GetRandomNumber(Optional Low As Integer = 1, Optional High As Integer = 100) As Integer
        ' Random.Next excludes its upper bound, so adding 1 makes High inclusive: the defaults
        ' return values from 1 through 100.
        Return ObjRnd.Next(Low, High + 1)
    End Function
#End Region

#Region "ModulePoint3d"
    ''' <summary>
    ''' Transverion - GenTypeDef.PointXYZ to Point3d
    ''' </summary>
    ''' <param name="OldPnt"></param><returns></returns>
    Public Function O2N(OldPnt As GenTypeDef.PointXYZ) As Point3d
        Return New Point3d(OldPnt.X, OldPnt.Y, OldPnt.Z)
    End Function
#End Region

#Region "ModuleGeneric"
    ''' <summary>
    ''' Genertic Swap Procedure.
    ''' </summary>
    ''' <typeparam name="T"></typeparam><param name="PriObj"></param><param name="SecObj"></param>
    Public Sub SwapWith(Of T)(ByRef PriObj As T, ByRef SecObj As T)
        ' For a reference type with SecObj empty, PriObj's value moves across and PriObj is
        ' cleared. For value types Is Nothing is always False, so the general swap through an
        ' Object temporary runs.
        If SecObj Is Nothing Then
            SecObj = PriObj
            PriObj = Nothing
        Else
            Dim TmpObj As Object = PriObj
            PriObj = SecObj
            SecObj = TmpObj
        End If
    End Sub
#End Region

#Region "ModuleVersion"
    ''' <summary>
    ''' Test - Version
    ''' </summary>
    ''' <param name="CurEdt"></param><returns></returns>
    Public Function VersionMax(CurEdt As Editor) As Single
        ' Returns the constant 23.1 whatever editor is passed; the argument is never read.
        Return 23.1
    End Function

#End Region

End Module
