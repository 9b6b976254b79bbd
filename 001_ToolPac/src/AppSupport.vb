' Holds shared application state and small helpers used across the tool set. Its public fields
' carry dialog, layer and hover settings between commands. The hover templates are read from the
' registry once, when the module first initialises, with built-in defaults. A time-seeded random
' generator backs the number helper. The other helpers convert points, swap references, report a
' version ceiling and inflate zlib files into a target file.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.BoundaryRepresentation
Imports BrxApp = Bricscad.ApplicationServices.Application
Imports BrxDbMgd = Teigha.DatabaseServices
Imports BrxGePn = Teigha.Geometry

Public Module AppSupport

	Public Const IsDemo As Boolean = False					' Demo Status

	''' <summary>
	''' Bundles a validation flag with separate area and volume totals for cut, fill and untouched
	''' regions, so one value can carry a whole volume calculation.
	''' </summary>
	Public Structure VolResults

		Public ValRes As Boolean								' Validation Result
		Public CutAra As Double									' Total Cut Area
		Public CutVol As Double									' Total Cut Volume
		Public FilAra As Double									' Total Fil Area
		Public FilVol As Double									' Total Fil Volume
		Public NonAra As Double									' Total None Area
		Public FltAra As Double									' Total Volume Area
		Public PriAra As Double									' Starting Area
		Public SecAra As Double									' Packet Area

	End Structure											' VolResults

	Public AppBlkOid As ObjectId = ObjectId.Null			' The Tools
	Public DiaRes As String									' Dialog Results
	Public FrmOpt As String									' Form Options
	Public OpnIns As Boolean								' Open Insert Editors
	Public OpnCol As New List(Of String)					' Open Layers
	Public CmdLay As Boolean								' Command Layers

	Public Const AppKey As String = "ToolPac"
	Public Const AppIni As String = "TP"
	Public Const AppSet As String = "AppGenSet"

	''' <summary>
	''' The value stored in the registry under AppKey/Hover wins over the literal shown here, which
	''' applies only when no value is stored; nothing in this module replaces the angle-bracket
	''' tokens.
	''' </summary>
	Public HovArc As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "ArcStr", "T: <ObjType>" & vbCrLf & "C: <CenterX>,<CenterY>" & vbCrLf & "R: <Radius>" & vbCrLf & "L: <Length>")
	Public HovCir As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "CirStr", "T: <ObjType>" & vbCrLf & "C: <CenterX>,<CenterY>" & vbCrLf & "R: <Radius>")
	Public HovFac As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "FacStr", "T: <ObjType>" & vbCrLf & "B: <MinElv>" & vbCrLf & "T: <MaxElv>")
	Public HovImg As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "ImgStr", "T: <ObjType>" & vbCrLf & "S: <SourceFile>")
	Public HovIns As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "InsStr", "T: <ObjType>" & vbCrLf & "N: <Name>" & vbCrLf & "L: <Layer>" & vbCrLf & "R: <Rotation>" & vbCrLf & "-----------------------------" & vbCrLf & "<AttrColl>")
	Public HovLin As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "LinStr", "T: <ObjType>" & vbCrLf & "B: <StartX>,<StartY>" & vbCrLf & "E: <EndX>,<EndY>" & vbCrLf & "A: <Angle>" & vbCrLf & "L: <Length2D>")
	Public HovLwp As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "LwpStr", "T: <ObjType>" & vbCrLf & "V: <NumVertices>" & vbCrLf & "A: <Area>" & vbCrLf & "L: <Length2D>")
	Public HovMln As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "MlnStr", "T: <ObjType>" & vbCrLf & "V: <NumVertices>")
	Public HovMtx As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "MtxStr", "T: <ObjType>" & vbCrLf & "T: <Text>")
	Public HovPl2 As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "Pl2Str", "T: <ObjType>" & vbCrLf & "A: <Area>" & vbCrLf & "L: <Length2D>")
	Public HovPl3 As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "Pl3Str", "T: <ObjType>" & vbCrLf & "A: <Area>" & vbCrLf & "B: <MinElv>" & vbCrLf & "T: <MaxElv>")
	Public HovPnt As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "PntStr", "T: <ObjType>" & vbCrLf & "C: <NodeX>,<NodY>")
	Public HovSo3 As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "So3Str", "T: <ObjType>" & vbCrLf & "A: <Area>" & vbCrLf & "V: <Volume>")
	Public HovSpl As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "SplStr", "T: <ObjType>" & vbCrLf & "A: <Area>" & vbCrLf & "B: <MinElv>" & vbCrLf & "T: <MaxElv>")
	Public HovTbl As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "TblStr", "T: <ObjType>" & vbCrLf & "R: <Rows>" & vbCrLf & "C: <Cols>")
	Public HovTxt As String = SupExtRegistry.RegGetValue(AppKey, "Hover", "TxtStr", "T: <ObjType>" & vbCrLf & "T: <Text>")
	Public HovEna As Boolean								' Hovering Enabled
	Public HovNes As Boolean								' Hovering Nested

	''' <summary>
	''' Current ticks are reduced modulo Integer.MaxValue so that CInt fits the Int32 seed
	''' constructor instead of overflowing.
	''' </summary>
	Private ObjRnd As New Random(CInt(Date.Now.Ticks Mod Integer.MaxValue))

	Public Const AidCldSig As String = "DSPC_CLDOBJSIG"

#Region "MATH SUPPORT"

	''' <summary>
	''' Random.Next excludes its upper bound, so High + 1 makes both ends inclusive; with the
	''' defaults the result lies in 1..100, and Low = High always returns Low.
	''' </summary>
	Public Function GetRandomNumber(Optional Low As Integer = 1,
									Optional High As Integer = 100) As Integer
		Return ObjRnd.Next(Low, High + 1)
	End Function 'GetRandomNumber

#End Region 'MATH SUPPORT

#Region "UNIT SUPPORT"

	''' <summary>
	''' Copies X, Y and Z field by field from the application's own point type into a Teigha
	''' Point3d.
	''' </summary>
	Public Function O2N(OldPnt As GenTypeDef.PointXYZ) As Point3d

		Return New Point3d(OldPnt.X, OldPnt.Y, OldPnt.Z)

	End Function 'O2N

#End Region 'UNIT SUPPORT

#Region "SWAP SUPPORT"

	''' <summary>
	''' Exchanges the two references. When SecObj is Nothing, PriObj is set to Nothing and SecObj
	''' takes PriObj's value.
	''' </summary>
	Public Sub SwapWith(Of T)(ByRef PriObj As T, ByRef SecObj As T)

		' The temporary is typed Object, so value types are boxed here and unboxed by CType; for a
		' value type T, SecObj Is Nothing is never true, so the exchange branch always runs.
		Dim Tmpobj As Object
		If SecObj Is Nothing Then
			SecObj = PriObj
			PriObj = Nothing
		Else
			Tmpobj = PriObj
			PriObj = SecObj
			SecObj = CType(Tmpobj, T)
		End If

	End Sub 'SwapWith

#End Region 'SWAP SUPPORT

#Region "VERSION SUPPORT"

	''' <summary>
	''' Returns the fixed value 20.99 whatever editor is passed in.
	''' </summary>
	Public Function VersionMax(CurEdt As Bricscad.EditorInput.Editor) As Single

		Dim IsV19 As Single = 0

		Return 20.99

	End Function 'VersionMax

#End Region 'VERSION SUPPORT

#Region "ZIP SUPPORT"

	''' <summary>
	''' Source bytes are read in 2000-byte chunks and pushed into a ZlibStream in Decompress mode
	''' that wraps the target stream, so the inflated output lands in TarFil. The source file must
	''' already exist, and any existing target is overwritten.
	''' </summary>
	Public Sub DecompressZlib(SrcFil As String, TarFil As String)

		Using SrcStm As New IO.FileStream(SrcFil, IO.FileMode.Open)
			Using TarStm As New IO.FileStream(TarFil, IO.FileMode.Create)
				Dim MyDecStrm As New Ionic.Zlib.ZlibStream(TarStm, Ionic.Zlib.CompressionMode.Decompress)
				Try
					Dim Buffer(1999) As Byte
					Dim ReadSize As Integer = SrcStm.Read(Buffer, 0, 2000)
					While ReadSize > 0
						MyDecStrm.Write(Buffer, 0, ReadSize)
						ReadSize = SrcStm.Read(Buffer, 0, 2000)
					End While
					' Flush, then Close in Finally, so the last inflated bytes reach the target
					' even when a write throws; the Using blocks dispose the same streams again
					' afterwards.
					MyDecStrm.Flush()
				Finally
					MyDecStrm.Close()
					TarStm.Close()
					SrcStm.Close()
				End Try ' MyDecStrm
			End Using ' TarStm
		End Using ' SrcStm

	End Sub 'DecompressZlib

#End Region 'ZIP SUPPORT

End Module 'AppSupport
