' Wraps the running AutoCAD session for the rest of the toolkit: it reads system variables,
' documents, layouts and search paths, reads DWG file headers straight from disk, draws temporary
' on-screen markers, drags and copies entities, and saves, zooms and loads LISP. Many public
' members take an Editor argument but act on the active document through ActEdt, ActDoc, ActDbs
' and the top transaction. Module-level state links several calls: MrkCol keeps every marker
' passed to DrawAdd until DrawClear erases it, and AcdPrg holds one progress meter from
' ProgressInit through ProgressBump to ProgressStop. NewLoc carries the drag base point into
' DragMoveCallback, and NewTrn/UseTrn track one transaction from TransPush through TransCommit to
' TransPop. Members that open objects by ObjectId, such as DragCopy, DragMove, Extents, LayoutList
' and VisibleLabels, need a transaction already open on the active database.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports ToolPac.SupGenMath
Imports ToolPac.SupExtDatabase
Imports ToolPac.SupGenDirectory
Imports ToolPac.SupGenSystem

''' <summary>
''' Every member is Public or Private at module level, so callers reach them without a qualifier
''' once ToolPac is imported.
''' </summary>
Public Module SupExtEditor

  '#######################################################################################################

  Public Enum ProductEnum
    ''' <summary>
    ''' Host product codes; ProductType always returns AutoCAD, so ImageFormats only ever takes its
    ''' first branch.
    ''' </summary>
    AutoCAD = 1
    BricsCAD = 2
    IntelliCAD = 3
  End Enum

  ''' <summary>
  ''' Summary properties of a drawing, filled by DwgPropDirect straight from the file bytes; every
  ''' field is text, and the dates are already formatted.
  ''' </summary>
  Public Structure DsProps
    Dim Title As String
    Dim Subject As String
    Dim Author As String
    Dim Keywords As String
    Dim Comments As String
    Dim LastSavedBy As String
    Dim RevisionNumber As String
    Dim TotalEditingTime As String
    ''' <summary>
    ''' DwgPropDirect fills Created and Modified with a local time string in the newer format branch
    ''' and with JulianToDateTime's result in the older one.
    ''' </summary>
    Dim Created As String '(GMT)
    Dim Modified As String '(GMT)
    Dim HyperlinkBase As String
    ''' <summary>
    ''' Each entry is "name=value"; any "=" inside a name or value has been turned into "-", so
    ''' splitting on the first "=" gives the pair back.
    ''' </summary>
    Dim Custom() As String
  End Structure

  ''' <summary>
  ''' Result of DwgKeyVers: VerInt is the release number used for comparisons (for example 16 for
  ''' "AC1018"), and VerStr is the display text ("2004").
  ''' </summary>
  Private Structure DwgVersData
    Dim VerInt As Integer
    Dim VerStr As String
  End Structure

  ''' <summary>
  ''' A label found by VisibleLabels: LabStr is the text and PntLoc is the point it belongs to, such
  ''' as an attribute position or a text's extents centre.
  ''' </summary>
  Public Structure PntLabType
    Dim PntLoc As Point3d
    Dim LabStr As String
  End Structure

  '#######################################################################################################

  Private HlpFil As String = ""
  ''' <summary>
  ''' Every marker handed to DrawAdd is kept here so that DrawClear can erase it from the screen and
  ''' dispose it; DrawCount reports how many are pending.
  ''' </summary>
  Private UsrInt As EditorUserInteraction
  Private MrkCol As New DBObjectCollection
  ''' <summary>
  ''' One shared progress meter: ProgressInit creates it, ProgressBump advances it and ProgressStop
  ''' disposes it and sets it to Nothing, so Bump works only between Init and Stop.
  ''' </summary>
  Private AcdPrg As ProgressMeter

  '#######################################################################################################

  <DllImport("accore.dll", CallingConvention:=CallingConvention.Cdecl)> _
  Private Function acedRedraw(ByVal name() As Long, ByVal mode As Integer) As Integer
  End Function

  ''' <summary>
  ''' Hands an unmanaged result-buffer chain to the command line; RunCommand passes
  ''' ResultBuffer.UnmanagedObject here.
  ''' </summary>
  <DllImport("accore.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl, BestFitMapping:=True)> _
  Private Function acedCmd(ByVal BufPtr As IntPtr) As Integer
  End Function

  ''' <summary>
  ''' Declared for direct calls into LISP-callable functions through a result-buffer pointer.
  ''' </summary>
  <DllImport("accore.dll", CallingConvention:=CallingConvention.Cdecl)> _
  Private Function acedInvoke(ByVal args As IntPtr, ByRef result As IntPtr) As Integer
  End Function

  ''' <summary>
  ''' Registers a help file and topic for a command name; SetCommandHelp calls it with the name
  ''' prefixed by "C:".
  ''' </summary>
  <DllImport("accore.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl)> _
  Private Function acedSetFunHelp(ByVal functionName As String, ByVal helpFile As String, ByVal helpTopic As String, ByVal cmd As Integer) As Integer
  End Function

  ''' <summary>
  ''' Converts a point between coordinate systems given as result buffers; TransPaperToModel calls
  ''' it twice with the same array as input and output.
  ''' </summary>
  <DllImport("accore.dll", CallingConvention:=CallingConvention.Cdecl)> _
  Private Function acedTrans(ByVal point() As Double, ByVal fromRb As IntPtr, ByVal toRb As IntPtr, ByVal disp As Integer, ByVal result() As Double) As Integer
  End Function

  '#######################################################################################################

  Public Function ActEdt() As Editor
    ' Throws if no document is open, because MdiActiveDocument is then Nothing; every helper that
    ' calls ActEdt shares that precondition.
    Return Application.DocumentManager.MdiActiveDocument.Editor
  End Function

  Public Function ActDoc() As Document
    Return Application.DocumentManager.MdiActiveDocument
  End Function

  Public Function ActSig() As String
    ' The fingerprint GUID is stored in the drawing and is kept on copy, so it can match two files
    ' that share an origin.
    Return Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
  End Function

  Public Function ActMod() As BlockTableRecord
    ' Opens model space for write through ObjectId.GetObject, which needs a transaction already
    ' open on the active database.
    Return CType(SymbolUtilityServices.GetBlockModelSpaceId(ActDbs()).GetObject(OpenMode.ForWrite), BlockTableRecord)
  End Function

  Public Function ActSpc() As BlockTableRecord
    ' Returns whichever space is current, model or a paper layout, opened for write, and needs an
    ' open top transaction, like ActMod.
    Return CType(ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)
  End Function

  Public Function ActTrn() As Transaction
    ' Returns Nothing when no transaction is open; DragCopy relies on a caller having started one.
    Return Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
  End Function

  Public Function ActiveColor() As Long
    ' CECOLOR holds text such as "BYLAYER" or a number, so String2Index turns it into a colour
    ' index.
    Return String2Index(CStr(Application.GetSystemVariable("CECOLOR")))
  End Function

  Public Function ActiveLayer() As String
    Return CStr(Application.GetSystemVariable("CLAYER"))
  End Function

  Public Function PapSpc() As BlockTableRecord
    Return CType(SymbolUtilityServices.GetBlockPaperSpaceId(ActDbs()).GetObject(OpenMode.ForWrite), BlockTableRecord)
  End Function

  ''' <summary>
  ''' Matches Document.Name ignoring case and stops at the first match; returns False and leaves the
  ''' active document alone when nothing matches.
  ''' </summary>
  Public Function Activate(ByVal CurEdt As Editor, ByVal DwgNam As String) As Boolean
    Dim DocCol As DocumentCollection
    Dim RtnVal As Boolean = False
    DocCol = Application.DocumentManager
    For Each Doc As Document In DocCol
      If Doc.Name.ToUpper = DwgNam.ToUpper Then
        Application.DocumentManager.MdiActiveDocument = Doc
        RtnVal = True
        Exit For
      End If
    Next
    Return RtnVal
  End Function

  ''' <summary>
  ''' Attaches the file as an external reference named after its file name without extension, for
  ''' example "C:\Dwg\Site.dwg" becomes block "Site", and inserts one reference at the origin of the
  ''' current space.
  ''' </summary>
  Public Function Attach(ByVal CurEdt As Editor, ByVal DwgNam As String) As Boolean
    Dim RtnVal As Boolean
    Dim XrfFil As String
    Dim BlkNam As String
    RtnVal = False
    XrfFil = DwgNam
    BlkNam = IO.Path.GetFileNameWithoutExtension(DwgNam)
    With Application.DocumentManager.MdiActiveDocument.Database
      Using ActTrn As Transaction = .TransactionManager.StartTransaction
        Dim DbsMod As BlockTableRecord
        Try
          DbsMod = CType(ActTrn.GetObject(.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
          Dim Location As New Point3d(0, 0, 0)
          Dim btr1 As New BlockReference(Location, .AttachXref(XrfFil, BlkNam))
          DbsMod.AppendEntity(btr1)
          ActTrn.AddNewlyCreatedDBObject(btr1, True)
          RtnVal = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        ActTrn.Commit()
      End Using
    End With
    Return RtnVal
  End Function

  ''' <summary>
  ''' Returns the name of the block being edited while the Block Editor is open, and an empty string
  ''' otherwise.
  ''' </summary>
  Public Function BlockSpace(ByVal CurEdt As Editor) As String
    Dim RtnVal As String = ""
    If Autodesk.AutoCAD.Internal.Utils.IsInBlockEditor Then
      RtnVal = Autodesk.AutoCAD.Internal.AcAeUtilities.GetBlockName
    End If
    Return RtnVal
  End Function

  Public Function BackColor(ByVal CurEdt As Editor) As Drawing.Color
    Dim RtnVal As Drawing.Color = Drawing.Color.White
    ' The preference holds an OLE colour value, which ColorTranslator.FromOle turns into a
    ' System.Drawing colour.
    RtnVal = System.Drawing.ColorTranslator.FromOle(CInt(Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor))
    Return RtnVal
  End Function

  Public Function BitDepth(ByVal CurEdt As Editor) As Short
    ' Pointer size in bytes times eight: 64 in a 64-bit process and 32 in a 32-bit one.
    Return CType(Marshal.SizeOf(GetType(IntPtr)) * 8, Short)
  End Function

  Public Function Caption(ByVal CurEdt As Editor) As String
    Return Application.MainWindow.Text
  End Function

  Public Function Center(ByVal CurEdt As Editor) As Point3d
    Return DirectCast(Application.GetSystemVariable("VIEWCTR"), Point3d)
  End Function

  Public Function ComAppString(ByVal CurEdt As Editor) As String
    ' Builds the COM ProgID from the major version only; for major version 23 this gives
    ' "AutoCAD.Application.23", which Save and SaveAll pass to GetActiveObject.
    Return "AutoCAD.Application." & Application.Version.Major.ToString.Trim
  End Function

  ''' <summary>
  ''' Starts the box at the first window corner and grows it by each corner, so the result covers
  ''' the visible view at Z 0.
  ''' </summary>
  Public Function CurrExtents(ByVal CurEdt As Editor) As Extents3d
    Dim WinPnt As List(Of Point3d) = CurrWindow(ActEdt)
    Dim DsbLst As New Extents3d(WinPnt(0), WinPnt(0))
    For Each Pnt As Point3d In WinPnt
      DsbLst.AddPoint(Pnt)
    Next
    Return DsbLst
  End Function

  ''' <summary>
  ''' VIEWSIZE is the view height in drawing units and SCREENSIZE is the viewport size in pixels, so
  ''' the width follows from the aspect ratio. For centre (50,40), height 20 and a 1600x800 screen
  ''' the width is 40, giving corners (30,30), (30,50), (70,50) and (70,30).
  ''' </summary>
  Public Function CurrWindow(ByVal CurEdt As Editor) As List(Of Point3d)
    Dim RtnLst As New List(Of Point3d)
    Dim CurCtr As Point3d = CType(Application.GetSystemVariable("VIEWCTR"), Point3d)
    Dim CurHgt As Double = CDbl(Application.GetSystemVariable("VIEWSIZE")) 'Height
    Dim CurSiz As Point2d = CType(Application.GetSystemVariable("SCREENSIZE"), Point2d)
    Dim CurWid As Double = CurHgt * (CurSiz.X / CurSiz.Y) 'Width
    ' Corners are added lower-left, upper-left, upper-right, lower-right, all at Z 0 whatever the
    ' view centre's Z.
    RtnLst.Add(New Point3d(CurCtr.X - CurWid * 0.5, CurCtr.Y - CurHgt * 0.5, 0))
    RtnLst.Add(New Point3d(CurCtr.X - CurWid * 0.5, CurCtr.Y + CurHgt * 0.5, 0))
    RtnLst.Add(New Point3d(CurCtr.X + CurWid * 0.5, CurCtr.Y + CurHgt * 0.5, 0))
    RtnLst.Add(New Point3d(CurCtr.X + CurWid * 0.5, CurCtr.Y - CurHgt * 0.5, 0))
    Return RtnLst
  End Function

  Public Function DarkTheme(ByVal CurEdt As Editor) As Boolean
    Dim RtnVal As Boolean = False
    ' Major version 18 has no COLORTHEME check here; the result is True there only while a
    ' debugger is attached.
    If Application.Version.Major = 18 AndAlso Debugger.IsAttached Then RtnVal = True
    ' From version 20.1 the COLORTHEME value decides: 0 gives True and any other value gives
    ' False.
    If SupGenSystem.ToSingle(Application.Version) >= 20.1 Then RtnVal = CBool(IIf(Application.GetSystemVariable("COLORTHEME") = 0, True, False))
    Return RtnVal
  End Function

  Public Function DocumentCount(ByVal CurEdt As Editor) As Integer
    Return Application.DocumentManager.Count
  End Function

  Public Function Decimals(ByVal CurEdt As Editor) As Integer
    Return CInt(Application.GetSystemVariable("LUPREC"))
  End Function

  Public Function Documents(ByVal CurEdt As Editor) As List(Of String)
    Dim DocCol As DocumentCollection
    Dim RtnLst As New List(Of String)
    DocCol = Application.DocumentManager
    For Each Doc As Document In DocCol
      RtnLst.Add(Doc.Name)
    Next
    Return RtnLst
  End Function

  ''' <summary>
  ''' Drags the selection from BasPnt and, on a picked point, clones each entity into the current
  ''' space moved by the base-to-pick vector. It returns the new ids, or an empty list on cancel. It
  ''' needs an open top transaction, because ActTrn and GetObject use it.
  ''' </summary>
  Public Function DragCopy(ByVal CurEdt As Editor, ByVal SelSet As SelectionSet, ByVal BasPnt As Point3d) As List(Of ObjectId)
    Dim RtnLst As New List(Of ObjectId)
    Dim RtnPnt As PromptPointResult
    ' DragMoveCallback measures every cursor sample from NewLoc, so this must be set before Drag
    ' starts.
    NewLoc = BasPnt
    RtnPnt = ActEdt.Drag(SelSet, vbLf & "DS> Copy Location: ", AddressOf DragMoveCallback)
    If RtnPnt.Status = PromptStatus.OK Then
      Dim VctMov As Matrix3d = Matrix3d.Displacement(NewLoc.GetVectorTo(RtnPnt.Value))
      Dim OldEnt As Entity
      Dim NewEnt As Entity
      Dim OldOid As ObjectId
      For Each OldOid In SelSet.GetObjectIds
        OldEnt = OldOid.GetObject(OpenMode.ForRead)
        ' The clone is appended and registered with the transaction before it is moved, so the
        ' displacement is applied to an object already in the database.
        NewEnt = CType(OldEnt.Clone, Entity)
        ActSpc.AppendEntity(NewEnt)
        ActTrn.AddNewlyCreatedDBObject(NewEnt, True)
        NewEnt.TransformBy(VctMov)
        RtnLst.Add(NewEnt.ObjectId)
      Next
    End If
    Return RtnLst
  End Function

  ''' <summary>
  ''' Like DragCopy but moves the selected entities themselves, opening each for write; returns True
  ''' only when a point was picked.
  ''' </summary>
  Public Function DragMove(ByVal CurEdt As Editor, ByVal SelSet As SelectionSet, ByVal BasPnt As Point3d) As Boolean
    Dim RtnVal As Boolean = False
    Dim RtnPnt As PromptPointResult
    NewLoc = BasPnt
    RtnPnt = ActEdt.Drag(SelSet, vbLf & "DS> New Location: ", AddressOf DragMoveCallback)
    If RtnPnt.Status = PromptStatus.OK Then
      ' The final vector uses BasPnt directly, which equals NewLoc, so the result matches what the
      ' drag preview showed.
      Dim VctMov As Vector3d = BasPnt.GetVectorTo(RtnPnt.Value)
      Dim DwgEnt As Entity
      For Each DwgOid As ObjectId In SelSet.GetObjectIds
        DwgEnt = DwgOid.GetObject(OpenMode.ForWrite)
        DwgEnt.TransformBy(Matrix3d.Displacement(VctMov))
      Next
      RtnVal = True
    End If
    Return RtnVal
  End Function

  ''' <summary>
  ''' Drag base point shared with DragMoveCallback; only DragCopy and DragMove set it.
  ''' </summary>
  Private NewLoc As Point3d = Point3d.Origin

  ''' <summary>
  ''' Jig sampler for Editor.Drag: it returns a displacement from the fixed base to the cursor, and
  ''' NoChange when the cursor sits exactly on the base, so no redraw is asked for. NewLoc is never
  ''' updated here, so each sample is measured from the base and not from the previous sample.
  ''' </summary>
  Private Function DragMoveCallback(ByVal TmpPnt As Point3d, ByRef TmpMat As Matrix3d) As SamplerStatus
    If NewLoc = TmpPnt Then Return SamplerStatus.NoChange
    TmpMat = Matrix3d.Displacement(NewLoc.GetVectorTo(TmpPnt))
    Return SamplerStatus.OK
  End Function

  ''' <summary>
  ''' Shows the entity as a transient graphic in the main drawing mode and records it in MrkCol. It
  ''' never enters the database, so it stays visible until DrawClear erases it.
  ''' </summary>
  Public Sub DrawAdd(ByVal CurEdt As Editor, ByRef DrwEnt As Entity)
    MrkCol.Add(DrwEnt)
    Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager.AddTransient(DrwEnt, Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Main, 0, New IntegerCollection())
  End Sub

  ''' <summary>
  ''' Draws a filled cyan (colour 4) arrowhead with a colour-7 outline, sized in screen pixels
  ''' through PixelUnits so it looks the same at any zoom. The tip lies one pixel-unit along ForAzi
  ''' from MrkPnt, and the base points come from PointLeft and PointRight.
  ''' </summary>
  Public Sub DrawArrow(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal ForAzi As Double, ByVal NumPix As Integer)
    Dim NumPun As Double = PixelUnits(NumPix)
    Dim NewLst As New List(Of Point3d)
    Dim NewSol As Solid
    Dim NewPly As Polyline
    NewLst.Add(PointPolar(MrkPnt, ForAzi, NumPun * 1.0))
    NewLst.Add(PointLeft(NewLst(0), MrkPnt, NumPun * 1.5, NumPun * 0.5))
    NewLst.Add(PointRight(NewLst(0), MrkPnt, NumPun * 1.5, NumPun * 0.5))
    ' A Solid with its fourth point equal to its first is drawn as a filled triangle.
    NewSol = New Solid(NewLst(0), NewLst(1), NewLst(2), NewLst(0))
    NewSol.ColorIndex = 4
    DrawAdd(ActEdt, NewSol)
    NewPly = New Polyline
    NewPly.ColorIndex = 7
    ' The outline reuses the same three points as a closed polyline; To2D drops Z.
    For PtrPnt As Integer = 0 To NewLst.Count - 1
      NewPly.AddVertexAt(PtrPnt, To2D(NewLst.Item(PtrPnt)), 0, 0, 0)
    Next
    NewPly.Closed = True
    DrawAdd(ActEdt, NewPly)
  End Sub

  Public Sub DrawCircle(ByVal CurEdt As Editor, ByVal CenPnt As Point3d, ByVal RadDis As Double, Optional ByVal DrwCol As Integer = 7)
    Dim NewCir As New Circle(CenPnt, New Vector3d(0, 0, 1), RadDis)
    NewCir.ColorIndex = DrwCol
    DrawAdd(ActEdt, NewCir)
  End Sub

  ''' <summary>
  ''' Erases every recorded transient, disposes each entity and the collection, then starts a fresh
  ''' collection; does nothing when no markers are pending.
  ''' </summary>
  Public Sub DrawClear(ByVal CurEdt As Editor)
    If MrkCol.Count > 0 Then
      For Each DrwObj As DBObject In MrkCol
        Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager.EraseTransient(DrwObj, New IntegerCollection())
        DrwObj.Dispose()
      Next
      MrkCol.Dispose()
      MrkCol = New DBObjectCollection
    End If
  End Sub

  Public Function DrawCount(ByVal CurEdt As Editor) As Integer
    Return MrkCol.Count
  End Function

  ''' <summary>
  ''' Two vertices with bulge 1 make two half-circles, so the closed polyline is a circle of radius
  ''' 0.25 pixel-units. A width of 0.5 fills it from the centre out to 0.5, giving a solid disc.
  ''' With 12 pixels on an 800-pixel screen showing 200 units, one pixel-unit is 3, so the disc
  ''' radius is 1.5.
  ''' </summary>
  Public Sub DrawDot(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal NumPix As Integer)
    Dim NumPun As Double = PixelUnits(NumPix)
    Dim NewPly As New Polyline
    Dim NewCir As Circle
    NewPly.ColorIndex = 4
    NewPly.AddVertexAt(0, New Point2d(MrkPnt.X - NumPun * 0.25, MrkPnt.Y), 1, NumPun * 0.5, NumPun * 0.5)
    NewPly.AddVertexAt(1, New Point2d(MrkPnt.X + NumPun * 0.25, MrkPnt.Y), 1, NumPun * 0.5, NumPun * 0.5)
    ' The polyline vertices are 2D, so the elevation carries the marker's Z; the outline circle
    ' below is built from the full 3D point.
    NewPly.Elevation = MrkPnt.Z
    NewPly.Closed = True
    DrawAdd(ActEdt, NewPly)
    NewCir = New Circle(MrkPnt, New Vector3d(0, 0, 1), NumPun * 0.5)
    NewCir.ColorIndex = 7
    DrawAdd(ActEdt, NewCir)
  End Sub

  Public Sub DrawLine(ByVal CurEdt As Editor, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, Optional ByVal DrwCol As Integer = 7)
    Dim NewLin As New Line(BegPnt, EndPnt)
    NewLin.ColorIndex = DrwCol
    DrawAdd(ActEdt, NewLin)
  End Sub

  ''' <summary>
  ''' Joins consecutive points, so n points give n-1 lines; a list with fewer than two points draws
  ''' nothing.
  ''' </summary>
  Public Sub DrawLines(ByVal CurEdt As Editor, ByVal PntLst As List(Of Point3d), Optional ByVal DrwCol As Integer = 7)
    For PtrPnt As Integer = 0 To PntLst.Count - 1
      If PtrPnt > 0 Then
        Dim NewLin As New Line(PntLst.Item(PtrPnt - 1), PntLst.Item(PtrPnt + 0))
        NewLin.ColorIndex = DrwCol
        DrawAdd(ActEdt, NewLin)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Two lines one pixel-unit long crossing at MrkPnt, the first along X and the second along Y,
  ''' both placed at Z 0.
  ''' </summary>
  Public Sub DrawPlus(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal NumPix As Integer)
    Dim NumPun As Double = PixelUnits(NumPix)
    Dim VerLin As Line
    Dim HorLin As Line
    VerLin = New Line
    VerLin.StartPoint = New Point3d(MrkPnt.X - NumPun * 0.5, MrkPnt.Y, 0)
    VerLin.EndPoint = New Point3d(MrkPnt.X + NumPun * 0.5, MrkPnt.Y, 0)
    VerLin.ColorIndex = 4
    DrawAdd(ActEdt, VerLin)
    HorLin = New Line
    HorLin.StartPoint = New Point3d(MrkPnt.X, MrkPnt.Y - NumPun * 0.5, 0)
    HorLin.EndPoint = New Point3d(MrkPnt.X, MrkPnt.Y + NumPun * 0.5, 0)
    HorLin.ColorIndex = 4
    DrawAdd(ActEdt, HorLin)
  End Sub

  ''' <summary>
  ''' Combines the filled dot from DrawDot, a filled arrowhead two pixel-units out along ForAzi, a
  ''' half-circle arc behind it, and an outline running from the arc ends to the arrowhead. A tiny
  ''' circle at the centre completes the marker.
  ''' </summary>
  Public Sub DrawPointer(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal ForAzi As Double, ByVal NumPix As Integer)
    Dim NumPun As Double = PixelUnits(NumPix)
    Dim BegAng As Double
    Dim EndAng As Double
    Dim NewArc As Arc
    Dim NewPly As New Polyline
    Dim NewCir As Circle
    NewPly.ColorIndex = 4
    NewPly.AddVertexAt(0, New Point2d(MrkPnt.X - NumPun * 0.25, MrkPnt.Y), 1, NumPun * 0.5, NumPun * 0.5)
    NewPly.AddVertexAt(1, New Point2d(MrkPnt.X + NumPun * 0.25, MrkPnt.Y), 1, NumPun * 0.5, NumPun * 0.5)
    NewPly.Closed = True
    DrawAdd(ActEdt, NewPly)
    Dim ArwLst As New List(Of Point3d)
    ArwLst.Add(PointPolar(MrkPnt, ForAzi, NumPun * 2))
    ArwLst.Add(PointLeft(ArwLst(0), MrkPnt, NumPun * 1.95, NumPun * 0.5))
    ArwLst.Add(PointRight(ArwLst(0), MrkPnt, NumPun * 1.95, NumPun * 0.5))

    Dim NewSol As New Solid(ArwLst(0), ArwLst(1), ArwLst(2), ArwLst(0))
    NewSol.ColorIndex = 4
    DrawAdd(ActEdt, NewSol)

    ' The arc runs from ForAzi+270 to ForAzi+90, converted by Azimuth2Math into the angle
    ' convention Arc expects.
    BegAng = Azimuth2Math(ForAzi + 270)
    EndAng = Azimuth2Math(ForAzi + 90)
    NewArc = New Arc(MrkPnt, New Vector3d(0, 0, 1), NumPun * 0.5, BegAng, EndAng)
    NewArc.ColorIndex = 7
    DrawAdd(ActEdt, NewArc)

    Dim PtnPyl As Polyline = Nothing
    PtnPyl = New Polyline(3)
    ' The outline goes arc start, one arrowhead base point, the tip, the other base point, then
    ' arc end, joining the half-circle to the arrowhead.
    PtnPyl.AddVertexAt(0, To2D(NewArc.StartPoint), 0, 0, 0)
    PtnPyl.AddVertexAt(1, To2D(ArwLst.Item(2)), 0, 0, 0)
    PtnPyl.AddVertexAt(2, To2D(ArwLst.Item(0)), 0, 0, 0)
    PtnPyl.AddVertexAt(3, To2D(ArwLst.Item(1)), 0, 0, 0)
    PtnPyl.AddVertexAt(4, To2D(NewArc.EndPoint), 0, 0, 0)
    PtnPyl.ColorIndex = 7
    DrawAdd(ActEdt, PtnPyl)

    NewCir = New Circle(MrkPnt, New Vector3d(0, 0, 1), NumPun * 0.01)
    NewCir.ColorIndex = 7
    DrawAdd(ActEdt, NewCir)
  End Sub

  ''' <summary>
  ''' Each vertex is inserted at index 0, so the final order is reversed: (CorTwo.X,CorOne.Y),
  ''' CorTwo, (CorOne.X,CorTwo.Y), CorOne. The closed outline is the same rectangle.
  ''' </summary>
  Public Sub DrawRectangle(ByVal CurEdt As Editor, ByVal CorOne As Point3d, ByVal CorTwo As Point3d, Optional ByVal DrwCol As Integer = 7)
    Dim RecPly As New Polyline(4)
    RecPly.AddVertexAt(0, To2D(CorOne), 0, 0, 0)
    RecPly.AddVertexAt(0, New Point2d(CorOne.X, CorTwo.Y), 0, 0, 0)
    RecPly.AddVertexAt(0, To2D(CorTwo), 0, 0, 0)
    RecPly.AddVertexAt(0, New Point2d(CorTwo.X, CorOne.Y), 0, 0, 0)
    RecPly.ColorIndex = DrwCol
    RecPly.Closed = True
    DrawAdd(ActEdt, RecPly)
  End Sub

  Public Sub DrawSegments(ByVal CurEdt As Editor, ByVal SegLst As List(Of Segment), Optional ByVal DrwCol As Integer = 7)
    For Each CurSeg As Segment In SegLst
      Dim NewLin As New Line(CurSeg.BegPnt, CurSeg.EndPnt)
      NewLin.ColorIndex = DrwCol
      DrawAdd(ActEdt, NewLin)
    Next
  End Sub

  ''' <summary>
  ''' Filled square one pixel-unit across with a colour-7 outline, both at Z 0.
  ''' </summary>
  Public Sub DrawSquare(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal NumPix As Integer)
    Dim NumPun As Double = PixelUnits(NumPix)
    Dim TriLst As New List(Of Point3d)
    Dim NewSol As Solid
    Dim NewPly As Polyline
    TriLst.Add(New Point3d(MrkPnt.X - NumPun * 0.5, MrkPnt.Y - NumPun * 0.5, 0))
    TriLst.Add(New Point3d(MrkPnt.X - NumPun * 0.5, MrkPnt.Y + NumPun * 0.5, 0))
    TriLst.Add(New Point3d(MrkPnt.X + NumPun * 0.5, MrkPnt.Y + NumPun * 0.5, 0))
    TriLst.Add(New Point3d(MrkPnt.X + NumPun * 0.5, MrkPnt.Y - NumPun * 0.5, 0))
    ' A Solid fills its third and fourth points crosswise, so the corners are given as lower-left,
    ' upper-left, lower-right, upper-right; passing them in ring order would draw a bow tie.
    NewSol = New Solid(TriLst(0), TriLst(1), TriLst(3), TriLst(2))
    NewSol.ColorIndex = 4
    DrawAdd(ActEdt, NewSol)
    NewPly = New Polyline()
    NewPly.ColorIndex = 7
    For PtrPnt As Integer = 0 To TriLst.Count - 1
      NewPly.AddVertexAt(PtrPnt, To2D(TriLst.Item(PtrPnt)), 0, 0, 0)
    Next
    NewPly.Closed = True
    DrawAdd(ActEdt, NewPly)
  End Sub

  ''' <summary>
  ''' MText marker centred on InsPnt, with a background mask of the drawing background colour. It is
  ''' drawn at 1.1 times the text extent so the text stays legible over other geometry.
  ''' </summary>
  Public Sub DrawText(ByVal CurEdt As Editor, ByVal InsPnt As Point3d, ByVal TxtStr As String, ByVal TxtSiz As Double, ByVal RotAng As Double, Optional ByVal DrwCol As Integer = 7)
    Dim NewTxt As New MText
    NewTxt.SetDatabaseDefaults()
    NewTxt.Attachment = AttachmentPoint.MiddleCenter
    NewTxt.ColorIndex = DrwCol
    NewTxt.TextHeight = TxtSiz
    NewTxt.Location = InsPnt
    NewTxt.Rotation = RotAng
    SetContents(NewTxt, TxtStr)
    NewTxt.BackgroundFill = True
    NewTxt.BackgroundScaleFactor = 1.1
    NewTxt.UseBackgroundColor = True
    DrawAdd(ActEdt, NewTxt)
  End Sub

  ''' <summary>
  ''' Filled triangle with its centroid at MrkPnt: the apex is 0.666 pixel-units above, and the base
  ''' corners are 0.333 below and 0.583 to each side.
  ''' </summary>
  Public Sub DrawTriangle(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal NumPix As Integer)
    Dim NumPun As Double = PixelUnits(NumPix)
    Dim TriLst As New List(Of Point3d)
    Dim NewSol As Solid
    Dim NewPly As Polyline
    TriLst.Add(New Point3d(MrkPnt.X - NumPun * 0.583, MrkPnt.Y - NumPun * 0.333, 0))
    TriLst.Add(New Point3d(MrkPnt.X, MrkPnt.Y + NumPun * 0.666, 0))
    TriLst.Add(New Point3d(MrkPnt.X + NumPun * 0.583, MrkPnt.Y - NumPun * 0.333, 0))
    NewSol = New Solid(TriLst(0), TriLst(1), TriLst(2), TriLst(0))
    NewSol.ColorIndex = 4
    DrawAdd(ActEdt, NewSol)
    NewPly = New Polyline()
    NewPly.ColorIndex = 7
    For PtrPnt As Integer = 0 To TriLst.Count - 1
      NewPly.AddVertexAt(PtrPnt, To2D(TriLst.Item(PtrPnt)), 0, 0, 0)
    Next
    NewPly.Closed = True
    DrawAdd(ActEdt, NewPly)
  End Sub

  ''' <summary>
  ''' Scales the thumbnail stored in the drawing. A factor of 1 returns a clone, and any other
  ''' factor redraws it, so 0.5 turns a 180x120 preview into 90x60. Returns Nothing when the file
  ''' has no readable preview. The source bitmap is disposed on exit, and the caller owns the
  ''' result.
  ''' </summary>
  Public Function DwgBitmap(ByVal DwgFil As String, ByVal SclFac As Single) As Bitmap
    Dim FrmBmp As Bitmap = Nothing
    Using OldBmp As Bitmap = DwgThumbImage(DwgFil)
      If Not OldBmp Is Nothing Then
        If SclFac = 1 Then
          FrmBmp = CType(OldBmp.Clone, Bitmap)
        Else
          FrmBmp = New Bitmap(CInt(OldBmp.Width * SclFac), CInt(OldBmp.Height * SclFac))
          Using NewGrf As Graphics = Graphics.FromImage(FrmBmp)
            NewGrf.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
            NewGrf.DrawImage(OldBmp, New Rectangle(0, 0, FrmBmp.Width, FrmBmp.Height), 0, 0, OldBmp.Width, OldBmp.Height, GraphicsUnit.Pixel)
          End Using
        End If
      End If
    End Using
    Return FrmBmp
  End Function

  ''' <summary>
  ''' Closes the first open document whose name matches ignoring case, saving it under its own name
  ''' when SavFil is True and discarding changes otherwise.
  ''' </summary>
  Public Function DwgClose(ByVal CurEdt As Editor, ByVal DwgNam As String, ByVal SavFil As Boolean) As Boolean
    Dim DocCol As DocumentCollection
    Dim RtnVal As Boolean = False
    DocCol = Application.DocumentManager
    For Each Doc As Document In DocCol
      If Doc.Name.ToUpper = DwgNam.ToUpper Then
        If SavFil Then
          Doc.CloseAndSave(Doc.Name)
        Else
          Doc.CloseAndDiscard()
        End If
        RtnVal = True
        Exit For
      End If
    Next
    Return RtnVal
  End Function

  ''' <summary>
  ''' Builds a tab-separated text summary of a file on disk: path, format year, size in KB and last
  ''' write date and time.
  ''' </summary>
  Public Function DwgInformation(ByVal DwgFil As String) As String
    ' Date and time are split at the first space of the culture-formatted timestamp, so DatArr(0)
    ' is the date and DatArr(1) the time.
    Dim DatArr() As String = FileDateTime(DwgFil).ToString.Split(" "c)
    Dim RtnInf As String = "Drawing: " & vbTab & DwgFil & vbCrLf
    RtnInf &= "Format: " & vbTab & DwgVersStr(DwgFil) & vbCrLf
    ' Size is shown as whole kilobytes with thousand separators, so 1,048,576 bytes is shown as
    ' "1,024KB".
    RtnInf &= "File Size: " & vbTab & Format(FileLen(DwgFil) / 1024, "###,###,###") & "KB" & vbCrLf
    RtnInf &= "File Date: " & vbTab & DatArr(0) & vbCrLf
    RtnInf &= "File Time: " & vbTab & DatArr(1) & vbCrLf
    Return RtnInf
  End Function

  ''' <summary>
  ''' Opens the drawing through the COM Documents collection, not read-only, and reports whether a
  ''' document object came back; SetAct also makes it active by name.
  ''' </summary>
  Public Function DwgOpen(ByVal CurEdt As Editor, ByVal DwgNam As String, Optional ByVal SetAct As Boolean = False) As Boolean
    Dim AcdCom As Object
    Dim RtnVal As Boolean = False
    AcdCom = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.Documents.Open(DwgNam, False)
    RtnVal = Not AcdCom Is Nothing
    If SetAct Then Activate(ActEdt, DwgNam)
    Return RtnVal
  End Function

  ''' <summary>
  ''' Reads the drawing's summary properties from the file bytes without opening it in the editor,
  ''' returning False when the file is missing or no summary block is found. The layout is chosen by
  ''' DwgVersInt: above 15 a binary summary is read, and anything else, including unrecognised files
  ''' that give 0, is searched for a text marker.
  ''' </summary>
  Public Function DwgPropDirect(ByVal DwgFil As String, ByRef SumInf As DsProps) As Boolean
    Dim RtnVal As Boolean = False
    If IO.File.Exists(DwgFil) Then
      Const HdrSiz As Integer = 512000
      Const SumAdr As Integer = 32
      Dim VrsNum As Integer = DwgVersInt(DwgFil)
      Dim CodPag As Encoding
      ' Files above version 16 store summary strings as UTF-16, so the reader is built with
      ' Unicode; older ones use the system ANSI code page. ReadChars then counts characters in
      ' that encoding.
      Dim UseUni As Boolean = CBool(IIf(VrsNum > 16, True, False))
      CodPag = CType(IIf(UseUni, Encoding.Unicode, Encoding.Default), Encoding)
      Using Fs1 As New FileStream(DwgFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Using Rd1 As New BinaryReader(Fs1, CodPag)
          Dim DwgSum As UInteger
          Dim CrtDat As DateTime
          Dim CrtDay As UInteger
          Dim CrtTim As UInteger
          Dim EdtDay As UInteger
          Dim EdtTim As UInteger
          Dim ModDat As DateTime
          Dim ModDay As UInteger
          Dim ModTim As UInteger
          Dim SumLen As Short
          Dim EdtSpn As Object
          Dim SumCnt As Integer
          Dim OfsNdx As Integer
          Dim SumNam As String
          Dim SumLib As String
          Dim SumDat As String
          Dim SumBeg As Long
          Dim SumSpc As String
          Dim CooKey As String
          Dim LenOfs As Integer
          Dim JulHld As Double
          Dim JulDat As DateTime
          Dim SumLst As List(Of String)
          Dim DatVal As Double
          Dim SumLoc As Long
          Dim ModHld As Double
          Dim ModDat2 As DateTime
          Dim TotTim As Object
          Dim ValLen As Integer
          Dim SumVal As String
          If VrsNum > 15 Then
            ' In the newer layout the 32-bit value at byte 32 is the file position of the summary
            ' block; zero means there is none.
            Fs1.Seek(SumAdr, SeekOrigin.Begin)
            DwgSum = Rd1.ReadUInt32
            If DwgSum > 0 Then
              Fs1.Seek(DwgSum, SeekOrigin.Begin)
              SumCnt = 0
              ' The summary begins with eight length-prefixed strings in fixed order, mapped by
              ' SumCnt from 0 (Title) to 7 (HyperlinkBase); the loop ends once SumCnt passes 7.
              Do
                OfsNdx = Rd1.ReadInt16
                SumNam = New String(Rd1.ReadChars(OfsNdx))
                ' Stored strings may carry trailing nulls inside their length, so these are
                ' trimmed.
                SumNam = SumNam.TrimEnd(ControlChars.NullChar)
                Select Case SumCnt
                  Case 0
                    SumInf.Title = SumNam
                  Case 1
                    SumInf.Subject = SumNam
                  Case 2
                    SumInf.Author = SumNam
                  Case 3
                    SumInf.Keywords = SumNam
                  Case 4
                    SumInf.Comments = SumNam
                  Case 5
                    SumInf.LastSavedBy = SumNam
                  Case 6
                    SumInf.RevisionNumber = SumNam
                  Case 7
                    SumInf.HyperlinkBase = SumNam
                End Select
                SumCnt += 1
              Loop Until SumCnt > 7

              EdtDay = Rd1.ReadUInt32
              EdtTim = Rd1.ReadUInt32
              ' Editing time is stored as days plus milliseconds. For example 1 day and 5,400,000
              ' ms is 25.5 hours, shown as "25 Hours, 30 Minutes".
              EdtSpn = TimeSpan.FromDays(EdtDay).Add(TimeSpan.FromMilliseconds(EdtTim))
              SumInf.TotalEditingTime = Fix(EdtSpn.TotalHours).ToString & " Hours, " & EdtSpn.Minutes.ToString & " Minutes"

              CrtDay = Rd1.ReadUInt32
              CrtTim = Rd1.ReadUInt32
              ' Dates are a Julian day number plus milliseconds. Subtracting 1721426 makes day
              ' 1721426 the first DateTime day (1 January of year 1), so day 1721427 with
              ' 43,200,000 ms is noon the next day. The value has unspecified kind, which
              ' ToLocalTime treats as UTC.
              CrtDat = New DateTime((CrtDay - 1721426) * TimeSpan.TicksPerDay + CrtTim * TimeSpan.TicksPerMillisecond)
              SumInf.Created = CrtDat.ToLocalTime.ToString '(GMT)

              ModDay = Rd1.ReadUInt32
              ModTim = Rd1.ReadUInt32
              ModDat = New DateTime((ModDay - 1721426) * TimeSpan.TicksPerDay + ModTim * TimeSpan.TicksPerMillisecond)
              SumInf.Modified = ModDat.ToLocalTime.ToString '(GMT)

              ' A 16-bit count of custom properties follows, each a length-prefixed name and a
              ' length-prefixed value.
              SumLen = Rd1.ReadInt16
              ReDim SumInf.Custom(SumLen - 1)
              For SumNdx As Short = 0 To SumLen - 1 Step 1
                SumLib = New String(Rd1.ReadChars(Rd1.ReadInt16))
                SumDat = New String(Rd1.ReadChars(Rd1.ReadInt16))
                SumLib = SumLib.TrimEnd(ControlChars.NullChar).Replace("=", "-")
                SumDat = SumDat.TrimEnd(ControlChars.NullChar).Replace("=", "-")
                SumInf.Custom(SumNdx) = SumLib & "=" & SumDat
              Next
              RtnVal = True
            End If
          Else '15
            ' In the older layout no pointer is stored, so the first HdrSiz characters are scanned
            ' for a marker string; a match at position 0 is not accepted.
            CooKey = "DWGPROPS COOKIE"
            SumSpc = New String(Rd1.ReadChars(HdrSiz))
            SumBeg = SumSpc.IndexOf(CooKey)
            If SumBeg > 0 Then
              SumLst = New List(Of String)
              ' The character index of the marker is used as a byte position, which holds while
              ' each character is read from one byte, then two bytes after the marker are skipped.
              SumLoc = SumBeg + CooKey.Length + 2
              Fs1.Seek(SumLoc, SeekOrigin.Begin)
              ' Seventeen entries follow, each a 16-bit length, one skipped byte, the text and two
              ' skipped bytes. Entries 0 to 6 fill the fixed fields, with Comments at 3 and
              ' Keywords at 4. Entries 7 to 16 become custom properties unless they are just "=".
              For SumNdx As Integer = 0 To 16
                ValLen = Rd1.ReadInt16
                Rd1.ReadBytes(1) '00
                SumVal = New String(Rd1.ReadChars(ValLen))
                Rd1.ReadBytes(2) '0000
                Select Case SumNdx
                  Case 0
                    SumInf.Title = SumVal
                  Case 1
                    SumInf.Subject = SumVal
                  Case 2
                    SumInf.Author = SumVal
                  Case 3
                    SumInf.Comments = SumVal
                  Case 4
                    SumInf.Keywords = SumVal
                  Case 5
                    SumInf.LastSavedBy = SumVal
                  Case 6
                    SumInf.RevisionNumber = SumVal
                  Case Else
                    If SumVal = "=" Then
                    Else
                      SumLst.Add(SumVal)
                    End If
                End Select
              Next
              SumInf.Custom = SumLst.ToArray

              ' Editing time here is a double in days, and the two dates are doubles converted by
              ' JulianToDateTime, each value preceded by two bytes that are skipped.
              DatVal = Rd1.ReadDouble
              TotTim = TimeSpan.FromDays(DatVal)
              SumInf.TotalEditingTime = Fix(TotTim.TotalHours).ToString & " Hours, " & TotTim.Minutes.ToString & " Minutes"
              Rd1.ReadBytes(2)
              JulHld = Rd1.ReadDouble
              JulDat = JulianToDateTime(JulHld)
              SumInf.Created = JulDat.ToString
              Rd1.ReadBytes(2)
              ModHld = Rd1.ReadDouble
              ModDat2 = JulianToDateTime(ModHld)
              SumInf.Modified = ModDat2.ToString
              Rd1.ReadBytes(2)
              LenOfs = Rd1.ReadInt16
              Rd1.ReadBytes(1)
              SumInf.HyperlinkBase = New String(Rd1.ReadChars(LenOfs))
              RtnVal = True
            End If
          End If
          Rd1.Close()
        End Using
        Fs1.Close()
      End Using
    End If
    Return RtnVal
  End Function

  ''' <summary>
  ''' Maps the six-character signature at the start of the file to display text, such as "AC1024" to
  ''' "2010", and returns "???" for unknown or unreadable files.
  ''' </summary>
  Public Function DwgVersStr(ByVal DwgFil As String) As String
    Dim VrsDat As DwgVersData
    Dim KeyHdr As String
    KeyHdr = DwgVersSig(DwgFil)
    VrsDat = DwgKeyVers(KeyHdr)
    Return VrsDat.VerStr
  End Function

  ''' <summary>
  ''' Returns the first six characters of the file, the version signature, or an empty string when
  ''' the file does not exist.
  ''' </summary>
  Public Function DwgVersSig(ByVal DwgFil As String) As String  '"AC1012"
    Dim RtnStr As String = ""
    If File.Exists(DwgFil) Then
      Using Fs1 As New FileStream(DwgFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Using Rd1 As New BinaryReader(Fs1)
          RtnStr = New String(Rd1.ReadChars(6))
          Rd1.Close()
        End Using
        Fs1.Close()
      End Using
    End If
    Return RtnStr
  End Function

  ''' <summary>
  ''' Lookup of file signatures: both AC1013 and AC1014 map to R14, and AC1010 to AC1012 to R13. Any
  ''' other key gives VerInt 0, which callers treat as older than any listed release.
  ''' </summary>
  Private Function DwgKeyVers(ByVal KeyStr As String) As DwgVersData
    Dim RtnVer As New DwgVersData
    Select Case KeyStr
      Case "AC1032"
        RtnVer.VerInt = 22
        RtnVer.VerStr = "2018"
      Case "AC1027"
        RtnVer.VerInt = 19
        RtnVer.VerStr = "2013"
      Case "AC1024"
        RtnVer.VerInt = 18
        RtnVer.VerStr = "2010"
      Case "AC1021"
        RtnVer.VerInt = 17
        RtnVer.VerStr = "2007"
      Case "AC1018"
        RtnVer.VerInt = 16
        RtnVer.VerStr = "2004"
      Case "AC1015"
        RtnVer.VerInt = 15
        RtnVer.VerStr = "2000"
      Case "AC1014"
        RtnVer.VerInt = 14
        RtnVer.VerStr = "R14"
      Case "AC1013"
        RtnVer.VerInt = 14
        RtnVer.VerStr = "R14"
      Case "AC1012"
        RtnVer.VerInt = 13
        RtnVer.VerStr = "R13"
      Case "AC1011"
        RtnVer.VerInt = 13
        RtnVer.VerStr = "R13"
      Case "AC1010"
        RtnVer.VerInt = 13
        RtnVer.VerStr = "R13"
      Case "AC1009"
        RtnVer.VerInt = 12
        RtnVer.VerStr = "R12/R11"
      Case "AC1006"
        RtnVer.VerInt = 10
        RtnVer.VerStr = "R10"
      Case "AC1004"
        RtnVer.VerInt = 9
        RtnVer.VerStr = "R9"
      Case Else
        RtnVer.VerInt = 0
        RtnVer.VerStr = "???"
    End Select
    Return RtnVer
  End Function

  ''' <summary>
  ''' Turns text such as "DWG 2010" or "2010" into a save-format value: spaces are stripped, the
  ''' text is upper-cased and "DWG" removed. Unrecognised text falls back to the 2013 format.
  ''' </summary>
  Public Function DwgVersEnum(ByVal DwgFmt As String) As DwgVersion
    Dim DwgStr As String = StripSpaces(DwgFmt.ToUpper).Replace("DWG", "")
    Select Case DwgStr
      Case "2000"
        Return DwgVersion.AC1015
      Case "2004"
        Return DwgVersion.AC1800
      Case "2007"
        Return DwgVersion.AC1021
      Case "2010"
        Return DwgVersion.AC1024
      Case "2013"
        Return DwgVersion.AC1027
      Case "2018"
        Return DwgVersion.AC1032
      Case Else
        Return DwgVersion.AC1027
    End Select
  End Function

  ''' <summary>
  ''' Numeric release from the file signature, used by DwgPropDirect and DwgThumbImage to pick a
  ''' layout; unknown files give 0.
  ''' </summary>
  Public Function DwgVersInt(ByVal DwgFil As String) As Short
    Dim VrsDat As DwgVersData
    Dim KeyHdr As String
    KeyHdr = DwgVersSig(DwgFil)
    VrsDat = DwgKeyVers(KeyHdr)
    Return CType(VrsDat.VerInt, Short)
  End Function

  ''' <summary>
  ''' Lists the file-format years the running release can write, based on the whole part of
  ''' VersionNum; releases outside 18 to 22 get an empty list.
  ''' </summary>
  Public Function DwgVersList() As List(Of String)
    Dim RtnLst As New List(Of String)
    Select Case Fix(VersionNum(ActEdt))
      Case 18
        RtnLst.AddRange({"2000", "2004", "2007", "2010"})
      Case 19, 20, 21
        RtnLst.AddRange({"2000", "2004", "2007", "2010", "2013"})
      Case 22
        RtnLst.AddRange({"2000", "2004", "2007", "2010", "2013", "2018"})
    End Select
    Return RtnLst
  End Function

  ''' <summary>
  ''' Highest format release number per product release, so 20 and 21 both give 19 and 23 gives 22;
  ''' other releases give 0.
  ''' </summary>
  Public Function DwgVersMax() As Integer
    Select Case Fix(VersionNum(ActEdt))
      Case 18
        Return 18
      Case 19, 20, 21
        Return 19
      Case 22
        Return 22
      Case 23
        Return 22
    End Select
    Return 0
  End Function

  ''' <summary>
  ''' Reads the preview image embedded in a DWG of release 14 or later without opening it in the
  ''' editor, returning Nothing when no entry decodes. Entries are read in order, and a later
  ''' decoded image replaces an earlier one.
  ''' </summary>
  Public Function DwgThumbImage(ByVal DwgFil As String) As Bitmap
    Dim BMP As Bitmap = Nothing
    Using Fs1 As New FileStream(DwgFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
      Using Rd1 As New BinaryReader(Fs1)
        Dim DwgKey As String = New String(Rd1.ReadChars(6))
        If DwgKey.StartsWith("AC") Then
          If DwgKeyVers(DwgKey).VerInt > 13 Then
            Dim FilLen As Long = Rd1.BaseStream.Length
            ' The 32-bit value at byte 13 is the file position of the image section; it and every
            ' entry are range-checked against the file length before any seek.
            Rd1.BaseStream.Seek(13, SeekOrigin.Begin)
            Dim ImgInt As Integer = Rd1.ReadInt32 ' existing thumbnail address
            If ImgInt >= 0 AndAlso CLng(ImgInt) + 21 <= FilLen Then
              Rd1.BaseStream.Seek(CLng(ImgInt) + 20, SeekOrigin.Begin)
              ' Twenty bytes past that position a count byte is followed by one entry per image: a
              ' type byte, a 32-bit data position and a 32-bit size.
              Dim NumIdx As Byte = Rd1.ReadByte
              For CtrIdx As Integer = 0 To NumIdx - 1
                Dim SelDxf As Byte = Rd1.ReadByte
                Dim AdrDat As Integer = Rd1.ReadInt32
                Dim SizDat As Integer = Rd1.ReadInt32
                ' The position after each entry header is saved so the loop can return to the next
                ' header after jumping to the image data.
                Dim CurPos As UInt32 = CType(Rd1.BaseStream.Position, UInt32)
                If AdrDat >= 0 AndAlso SizDat >= 0 AndAlso CLng(AdrDat) + CLng(SizDat) <= FilLen Then
                  Rd1.BaseStream.Seek(AdrDat, SeekOrigin.Begin)
                  Select Case SelDxf
                    Case 1 ' header section: bitmap address
                    Case 2 ' header section: bmp
                      Dim RawBuf() As Byte
                      ' Type 2 data has no file header, so a 14-byte one is put in front. "BM"
                      ' marks a bitmap, and 0x436 = 1078 = 14 + 40 + 1024 is the pixel offset for
                      ' a 40-byte info header and a 256-colour palette. The array's upper bound of
                      ' SizDat+14 gives SizDat+15 bytes.
                      Dim ImgByt() As Byte = New Byte(SizDat + 14) {}
                      ImgByt(0) = &H42
                      ImgByt(1) = &H4D ' BM
                      ImgByt(10) = &H36
                      ImgByt(11) = &H4
                      RawBuf = Rd1.ReadBytes(SizDat)
                      RawBuf.CopyTo(ImgByt, 14)
                      Dim SegStr As New MemoryStream(ImgByt)
                      Try
                        ' Data that does not decode is ignored, so BMP keeps any image found
                        ' earlier.
                        BMP = CType(Bitmap.FromStream(SegStr), Bitmap)
                      Catch ex As Autodesk.AutoCAD.Runtime.Exception
                      Catch ex As ArgumentException
                      End Try
                    ' Type 6 data is passed to Bitmap.FromStream as it is, with no header added.
                    Case 6 ' bmp
                      Dim ImgByt() As Byte
                      ImgByt = Rd1.ReadBytes(SizDat)
                      Dim SegStr As New MemoryStream(ImgByt)
                      BMP = CType(Bitmap.FromStream(SegStr), Bitmap)
                  End Select
                End If
                Rd1.BaseStream.Seek(CurPos, SeekOrigin.Begin)
              Next
            End If
          End If
        End If
        Fs1.Close()
      End Using
    End Using
    Return BMP
  End Function

  Public Function DwgPath(ByVal CurEdt As Editor) As String
    Return CStr(Application.GetSystemVariable("DWGPREFIX"))
  End Function
  Public Function DwgName(ByVal CurEdt As Editor) As String
    Return CStr(Application.GetSystemVariable("DWGNAME"))
  End Function
  Public Function DwgFull(ByVal CurEdt As Editor) As String
    Return CStr(Application.GetSystemVariable("DWGPREFIX") & Application.GetSystemVariable("DWGNAME"))
  End Function

  Public Function DwgGuid(ByVal CurEdt As Editor) As String
    Return Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
  End Function

  ''' <summary>
  ''' Writes to the command line only while a document is open. EndRet ends with a line feed so the
  ''' next output starts on a new line. Otherwise a carriage return lets the next message overwrite
  ''' this one.
  ''' </summary>
  Public Sub EchoString(ByVal CurEdt As Editor, ByVal Prompt As String, Optional ByVal EndRet As Boolean = True)
    If Application.DocumentManager.Count > 0 Then
      Dim FmtPmt As String = CStr(IIf(EndRet, vbCr & Prompt & vbLf, vbCr & Prompt & vbCr))
      CurEdt.WriteMessage(FmtPmt)
    End If
  End Sub

  Public Function EnginePath(ByVal CurEdt As Editor) As String
    Dim RegKey As String
    Dim EngPth As String = ""
    RegKey = ProductKeyFull(CurEdt)
    ' Reads AcadLocation under the product's machine registry key, the install folder recorded by
    ' the host.
    Return CStr(My.Computer.Registry.LocalMachine.OpenSubKey(RegKey).GetValue("AcadLocation"))
  End Function

  ''' <summary>
  ''' Combined geometric extents of the entities: the first one initialises the box and each later
  ''' one extends it. An empty list returns a default Extents3d. Objects are opened even on locked
  ''' layers, but not when erased.
  ''' </summary>
  Public Function Extents(ByVal CurEdt As Editor, ByVal OidLst As List(Of ObjectId)) As Extents3d
    Dim RtnLst As New Extents3d
    Dim DwgEnt As Entity
    Dim HasExt As Boolean = False
    For Each DwgOid As ObjectId In OidLst
      DwgEnt = CType(DwgOid.GetObject(OpenMode.ForRead, False, True), Entity)
      If HasExt Then RtnLst.AddExtents(DwgEnt.GeometricExtents) Else RtnLst = DwgEnt.GeometricExtents
      HasExt = True
    Next
    Return RtnLst
  End Function

  ''' <summary>
  ''' Extents of the visible window corners from CurrWindow.
  ''' </summary>
  Public Function Extents(ByVal CurEdt As Editor) As Extents3d
    Return SupExtPoint3d.Extents(CurrWindow(ActEdt))
  End Function

  ''' <summary>
  ''' Crosses the drawing along a fence from BegPnt to EndPnt and returns each crossing point with
  ''' the entity it lies on, ordered by distance from BegPnt. FltStr is a DXF type-name filter, and
  ''' the default "*" accepts every type.
  ''' </summary>
  Public Function FencePoints(ByVal CurEdt As Editor, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, Optional ByVal FltStr As String = "*") As Dictionary(Of Point3d, ObjectId)
    Dim RawPnt As New Dictionary(Of Point3d, ObjectId)
    Dim ChkPnt As List(Of Point3d)
    Dim SnpDst As SortedDictionary(Of Double, Point3d)
    Dim SnpDic As Dictionary(Of Point3d, ObjectId)
    Dim PntFlt As SelectionFilter
    Dim FltLst As New List(Of TypedValue)
    FltLst.Add(New TypedValue(DxfCode.Start, FltStr))
    PntFlt = New SelectionFilter(FltLst.ToArray)
    ChkPnt = New List(Of Point3d)({BegPnt, EndPnt})
    Dim PntSel As PromptSelectionResult = ActEdt.SelectFence(SupExtPntCollection.ToCollection(ChkPnt), PntFlt)
    If PntSel.Status = PromptStatus.OK Then
      Dim DwgEnt As Entity
      Dim DwgNam As ObjectId
      Dim SelPnt As Point3d
      Dim EntZ As Double
      For Each SelOid As SelectedObject In PntSel.Value
        DwgNam = SelOid.ObjectId
        DwgEnt = CType(DwgNam.GetObject(OpenMode.ForRead), Entity)
        EntZ = SupExtEntity.GetElevation(DwgEnt)
        Dim FncObj As FenceSelectedObject = CType(SelOid, FenceSelectedObject)
        Dim FncPts() As PickPointDescriptor = FncObj.GetIntersectionPoints
        For Each FncPnt As PickPointDescriptor In FncPts
          SelPnt = FncPnt.PointOnLine
          ' The fence reports points in the plane of the pick, so each point takes the entity's
          ' elevation as its Z; a point already found keeps its first entity.
          Dim Pt3 As New Point3d(SelPnt.X, SelPnt.Y, EntZ)
          If Not RawPnt.ContainsKey(Pt3) Then RawPnt.Add(Pt3, SelOid.ObjectId)
        Next
      Next
    End If
    ' A SortedDictionary keyed by distance orders the points, and the result dictionary is then
    ' filled in that ascending order.
    SnpDst = New SortedDictionary(Of Double, Point3d)
    For Each KeyPar As KeyValuePair(Of Point3d, ObjectId) In RawPnt
      SnpDst.Add(DistanceTo(BegPnt, KeyPar.Key, False), KeyPar.Key)
    Next
    SnpDic = New Dictionary(Of Point3d, ObjectId)
    For Each KeyPar As KeyValuePair(Of Double, Point3d) In SnpDst
      SnpDic.Add(KeyPar.Value, RawPnt.Item(KeyPar.Value))
    Next
    Return SnpDic
  End Function

  ''' <summary>
  ''' With a starting folder, searches it and all its subfolders for BasNam plus ".dwg" and returns
  ''' the first hit. Otherwise searches the support-path folders and then the drawing's own folder,
  ''' top level only, in that order. Returns an empty string when nothing is found.
  ''' </summary>
  Public Function FindDrawing(ByVal CurEdt As Editor, ByVal BasNam As String, Optional ByVal BegFol As String = "") As String
    Dim RtnVal As String = ""
    Dim FndFil() As String
    If IsValid(BegFol) Then
      If IO.Directory.Exists(BegFol) Then
        FndFil = IO.Directory.GetFiles(BegFol, BasNam & ".dwg", SearchOption.AllDirectories)
        If FndFil.Length > 0 Then RtnVal = FndFil(0)
      End If
    Else
      Dim SrcPth As String = SupportPath(ActEdt)
      Dim DwgPth As String = CStr(Application.GetSystemVariable("DWGPREFIX"))
      ' The trailing backslash is dropped so the folder matches the form of the other path entries
      ' before joining them with ";".
      If DwgPth.EndsWith("\") Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)
      SrcPth &= ";" & DwgPth
      For Each FulPth As String In SrcPth.Split(";"c)
        If IO.Directory.Exists(FulPth) Then
          FndFil = IO.Directory.GetFiles(FulPth, BasNam & ".dwg", SearchOption.TopDirectoryOnly)
          If FndFil.Length > 0 Then
            RtnVal = FndFil(0)
            Exit For
          End If
        End If
      Next
    End If
    Return RtnVal
  End Function

  ''' <summary>
  ''' Returns the full name of the first folder that holds FndFil, checking the drawing folder first
  ''' when IncDwg is True and then each support-path folder in order; empty when none does.
  ''' </summary>
  Public Function FindInPath(ByVal CurEdt As Editor, ByVal FndFil As String, Optional ByVal IncDwg As Boolean = True) As String
    Dim RtnFil As String = ""
    Dim SrcPth As New List(Of String)
    If IncDwg Then
      Dim DwgPth As String = DwgPath(ActEdt)
      If DwgPth.EndsWith("\") Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)
      SrcPth.Add(DwgPth)
    End If
    SrcPth.AddRange(SupportPaths(ActEdt).ToArray)
    For Each FulPth As String In SrcPth
      If IO.Directory.Exists(FulPth) Then
        Dim FulFil As String = FulPth & "\" & FndFil
        If IO.File.Exists(FulFil) Then
          RtnFil = FulFil
          Exit For
        End If
      End If
    Next
    Return RtnFil
  End Function

  ''' <summary>
  ''' Collects every file with the given extension from the drawing folder (if IncDwg) and the
  ''' support-path folders, top level only, in search order.
  ''' </summary>
  Public Function FindFilesInPath(ByVal CurEdt As Editor, ByVal FilExt As String, Optional ByVal IncDwg As Boolean = True) As List(Of String)
    Dim RtnLst As New List(Of String)
    Dim SrcPth As New List(Of String)
    If IncDwg Then
      Dim DwgPth As String = DwgPath(ActEdt)
      If DwgPth.EndsWith("\") Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)
      SrcPth.Add(DwgPth)
    End If
    SrcPth.AddRange(SupportPaths(ActEdt).ToArray)
    For Each FulPth As String In SrcPth
      If IO.Directory.Exists(FulPth) Then
        Dim FndFil() As String
        FndFil = IO.Directory.GetFiles(FulPth, "*." & FilExt, SearchOption.TopDirectoryOnly)
        For Each FulFil As String In FndFil
          ' A three-letter extension pattern in Directory.GetFiles also matches longer extensions
          ' that begin with it, such as ".lspx" for "*.lsp", so each name is checked again for the
          ' exact ending.
          If FulFil.ToUpper.EndsWith(FilExt.ToUpper) Then RtnLst.Add(FulFil)
        Next
      End If
    Next
    Return RtnLst
  End Function

  ''' <summary>
  ''' The form is made invisible and disabled before being hidden, and DoEvents is called
  ''' afterwards.
  ''' </summary>
  Public Sub FormHide(ByVal CurEdt As Editor, ByVal FrmObj As System.Windows.Forms.Form, Optional ByVal UseInt As Boolean = False)
    FrmObj.Visible = False
    FrmObj.Enabled = False
    FrmObj.Hide()
    DoEvents()
  End Sub

  Public Sub FormShow(ByVal CurEdt As Editor, ByVal FrmObj As System.Windows.Forms.Form, Optional ByVal UseInt As Boolean = False)
    FrmObj.Visible = True
    FrmObj.Enabled = True
    FrmObj.Show()
    DoEvents()
  End Sub

  Public Function FullName(ByVal CurEdt As Editor) As String
    Return CStr(Application.GetSystemVariable("DWGPREFIX") & Application.GetSystemVariable("DWGNAME"))
  End Function

  ''' <summary>
  ''' Deletes a layout only when its name is in LayoutList, compared case-sensitively, and reports
  ''' whether it did.
  ''' </summary>
  Public Function LayoutDelete(ByVal CurEdt As Editor, ByVal LyoNam As String) As Boolean
    Dim RtnVal As Boolean = False
    If LayoutList(ActEdt).Contains(LyoNam) Then
      Dim LayMgr As LayoutManager = LayoutManager.Current
      LayMgr.DeleteLayout(LyoNam)
      RtnVal = True
    End If
    Return RtnVal
  End Function

  ''' <summary>
  ''' Copies a layout only when the source exists and the target name is not yet used (both
  ''' case-sensitive); SetAct then makes the copy current.
  ''' </summary>
  Public Function LayoutCopy(ByVal CurEdt As Editor, ByVal SrcLyo As String, ByVal TarLyo As String, Optional ByVal SetAct As Boolean = False) As Boolean
    Dim RtnVal As Boolean = False
    Dim CurLst As List(Of String)
    CurLst = LayoutList(ActEdt)
    If CurLst.Contains(SrcLyo) AndAlso Not CurLst.Contains(TarLyo) Then
      Dim LayMgr As LayoutManager = LayoutManager.Current
      LayMgr.CopyLayout(SrcLyo, TarLyo)
      If SetAct Then LayMgr.CurrentLayout = TarLyo
      RtnVal = True
    End If
    Return RtnVal
  End Function

  ''' <summary>
  ''' Walks the block table and collects the layout name of each layout block, so model space is
  ''' included along with every paper layout. Needs an open top transaction.
  ''' </summary>
  Public Function LayoutList(ByVal CurEdt As Editor) As List(Of String)
    Dim RtnLst As New List(Of String)
    Using BlkTbl As BlockTable = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
      Dim BtrOid As ObjectId
      Dim BlkRcd As BlockTableRecord
      Dim LytObj As Layout
      For Each BtrOid In BlkTbl
        BlkRcd = CType(BtrOid.GetObject(OpenMode.ForRead), BlockTableRecord)
        If BlkRcd.IsLayout Then
          LytObj = CType(BlkRcd.LayoutId.GetObject(OpenMode.ForRead), Layout)
          RtnLst.Add(LytObj.LayoutName)
        End If
      Next
    End Using
    Return RtnLst
  End Function

  ''' <summary>
  ''' Renames a layout only when the old name exists and the new one is free, comparing
  ''' case-sensitively.
  ''' </summary>
  Public Function LayoutRename(ByVal CurEdt As Editor, ByVal OldNam As String, ByVal NewNam As String) As Boolean
    Dim RtnVal As Boolean = False
    Dim CurLst As List(Of String)
    CurLst = LayoutList(ActEdt)
    If CurLst.Contains(OldNam) AndAlso Not CurLst.Contains(NewNam) Then
      Dim LayMgr As LayoutManager = LayoutManager.Current
      LayMgr.RenameLayout(OldNam, NewNam)
      RtnVal = True
    End If
    Return RtnVal
  End Function

  ''' <summary>
  ''' Snaps BegPnt with the given object-snap modes. An empty SnpStr means the OSMODE bits are used
  ''' instead, each turned into a mode name. OSMODE 37 = 1+4+32, for example, gives
  ''' "_END,_CEN,_INT". With no modes the result is the default point (0,0,0), and a failed snap
  ''' also returns that default.
  ''' </summary>
  Public Function GetOsnap(ByVal CurEdt As Editor, ByVal BegPnt As Point3d, ByVal SnpStr As String, Optional ByVal ShoErr As Boolean = True) As Point3d
    Dim SnpPnt As New Point3d
    Dim FltErr As Boolean = False
    Dim OsnSet As Integer
    If Not IsValid(SnpStr) Then
      OsnSet = CInt(Application.GetSystemVariable("OSMODE"))
      If (OsnSet And 1).Equals(1) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_END"
      If (OsnSet And 2).Equals(2) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_MID"
      If (OsnSet And 4).Equals(4) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_CEN"
      If (OsnSet And 8).Equals(8) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_NOD"
      If (OsnSet And 16).Equals(16) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_QUA"
      If (OsnSet And 32).Equals(32) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_INT"
      If (OsnSet And 64).Equals(64) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_INS"
      If (OsnSet And 128).Equals(128) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_PER"
      If (OsnSet And 256).Equals(256) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_TAN"
      If (OsnSet And 512).Equals(512) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_NEA"
      If (OsnSet And 2048).Equals(2048) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_APP"
      If (OsnSet And 4096).Equals(4096) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_EXT"
      If (OsnSet And 8192).Equals(8192) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_PAR"
    End If
    If IsValid(SnpStr) Then
      Try
        SnpPnt = CurEdt.Snap(SnpStr, BegPnt)
      Catch SEHEx As System.Runtime.InteropServices.SEHException
        FltErr = True
      Catch e As Autodesk.AutoCAD.Runtime.Exception
        FltErr = True
      End Try
    End If
    If FltErr Then If ShoErr Then EchoString(ActEdt, "DS> Error Snapping Point at " & ToStringXYZ(BegPnt, ""), True)
    Return SnpPnt
  End Function

  ''' <summary>
  ''' Lets the user drag a circle around BasPnt and returns its radius, or 0 when cancelled. Running
  ''' object snaps are switched off during the drag and OSMODE is restored afterwards. The status
  ''' line text in MODEMACRO is cleared after the drag.
  ''' </summary>
  Public Function GetRadius(ByVal CurEdt As Editor, ByVal BasPnt As Point3d) As Double
    Dim CurOsn As Integer = CInt(Application.GetSystemVariable("OSMODE"))
    Application.SetSystemVariable("OSMODE", 0)
    Dim RtnRes As PromptResult
    Dim RdiVal As Double = 0
    Dim TmpCir As Circle = New Circle
    TmpCir.ColorIndex = 8
    TmpCir.Center = BasPnt
    TmpCir.Radius = 1
    Dim CirJig As CircleJig = New CircleJig(TmpCir)
    RtnRes = ActEdt.Drag(CirJig)
    ' The jig changes the temporary circle's radius, so its value after the drag is the answer;
    ' the circle is never added to the drawing and is disposed here.
    If RtnRes.Status = PromptStatus.OK Then RdiVal = TmpCir.Radius
    TmpCir.Dispose()
    Application.SetSystemVariable("MODEMACRO", "")
    Application.SetSystemVariable("OSMODE", CurOsn)
    Return RdiVal
  End Function

  ''' <summary>
  ''' SNAPUNIT is a 2D value, so the returned point has Z 0, and SetSnapUnit drops Z on the way in.
  ''' </summary>
  Public Function GetSnapUnit(ByVal CurEdt As Editor) As Point3d
    Dim SnpPnt2 As Point2d = CType(Application.GetSystemVariable("SNAPUNIT"), Point2d)
    Dim SnpPnt3 As New Point3d(SnpPnt2.X, SnpPnt2.Y, 0)
    Return SnpPnt3
  End Function

  Public Sub SetSnapUnit(ByVal CurEdt As Editor, ByVal UsePnt As Point3d)
    Application.SetSystemVariable("SNAPUNIT", To2D(UsePnt))
  End Sub

  ''' <summary>
  ''' Draws a temporary vector arrow sized to the view: the shaft is VIEWSIZE/20 long along
  ''' inAzimuth, and two barbs of half that length point back from the tip at 20 degrees either
  ''' side. With VIEWSIZE 100 the shaft is 5 and each barb 2.5.
  ''' </summary>
  Public Sub GrArrow(ByVal MrkPnt As Point3d, ByVal inAzimuth As Double, Optional ByVal UseCol As Integer = 1)
    Dim Siz As Double = CDbl(Application.GetSystemVariable("VIEWSIZE") / 20)
    Dim NewBeg As Point3d
    Dim NewEnd As Point3d
    NewBeg = MrkPnt
    NewEnd = SupGenMath.PntPolar(MrkPnt, inAzimuth, Siz, Double.MinValue)
    ' DrawVector graphics are not entities, so they vanish on the next regen and MrkCol does not
    ' track them.
    ActEdt.DrawVector(NewBeg, NewEnd, UseCol, False)
    NewBeg = SupGenMath.PntPolar(NewEnd, inAzimuth + 180 - 20, Siz / 2, Double.MinValue)
    ActEdt.DrawVector(NewBeg, NewEnd, UseCol, False)
    NewBeg = SupGenMath.PntPolar(NewEnd, inAzimuth + 180 + 20, Siz / 2, Double.MinValue)
    ActEdt.DrawVector(NewBeg, NewEnd, UseCol, False)
    Application.UpdateScreen()
  End Sub

  Public Sub GrDraw(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal UseCol As Short, Optional ByVal HiLite As Boolean = False)
    Dim StrPnt As New Point3d(BegPnt.X, BegPnt.Y, BegPnt.Z)
    Dim FnsPnt As New Point3d(EndPnt.X, EndPnt.Y, EndPnt.Z)
    ActEdt.DrawVector(StrPnt, FnsPnt, CInt(UseCol), HiLite)
    ActEdt.UpdateScreen()
  End Sub

  ''' <summary>
  ''' Temporary cross through MrkPnt, VIEWSIZE/100 wide in each direction, so with VIEWSIZE 200 each
  ''' arm is 2 units long.
  ''' </summary>
  Public Sub GrMarker(ByVal MrkPnt As Point3d, Optional ByVal UseCol As Integer = 1)
    Dim Siz As Double = CDbl(Application.GetSystemVariable("VIEWSIZE") / 100.0)
    Dim NewBeg As Point3d
    Dim NewEnd As Point3d
    NewBeg = SupGenMath.PntPolar(MrkPnt, 0, (Siz / 2), Double.MinValue)
    NewEnd = SupGenMath.PntPolar(MrkPnt, 180, (Siz / 2), Double.MinValue)
    ActEdt.DrawVector(NewBeg, NewEnd, UseCol, False)
    NewBeg = SupGenMath.PntPolar(MrkPnt, 90, (Siz / 2), Double.MinValue)
    NewEnd = SupGenMath.PntPolar(MrkPnt, 270, (Siz / 2), Double.MinValue)
    ActEdt.DrawVector(NewBeg, NewEnd, UseCol, False)
    ActEdt.UpdateScreen()
  End Sub

  ''' <summary>
  ''' File-type filter labels for image dialogs, sorted alphabetically. The two extra formats are
  ''' added for AutoCAD from VersionNum 19, for BricsCAD from 17 and for IntelliCAD always.
  ''' </summary>
  Public Function ImageFormats(ByVal CurEdt As Editor) As List(Of String)
    Dim RtnLst As New List(Of String)
    RtnLst.Add("Windows Bitmap (*.bmp)")
    RtnLst.Add("CompuServe Gif (*.gif)")
    RtnLst.Add("Joint Photographic Experts Group (*.jpg)")
    RtnLst.Add("Portable Network Graphics (*.png)")
    RtnLst.Add("Tagged Image File (*.tif)")
    If ProductType(ActEdt) = ProductEnum.AutoCAD And VersionNum(ActEdt) >= 19 Then
      RtnLst.Add("Jpeg 2000 Format File (*.jp2)")
      RtnLst.Add("LizardTech MrSID Images (*.sid)")
    ElseIf ProductType(ActEdt) = ProductEnum.BricsCAD And VersionNum(ActEdt) >= 17 Then
      RtnLst.Add("Jpeg 2000 Format File (*.jp2)")
      RtnLst.Add("LizardTech MrSID Images (*.sid)")
    ElseIf ProductType(ActEdt) = ProductEnum.IntelliCAD Then
      RtnLst.Add("Jpeg 2000 Format File (*.jp2)")
      RtnLst.Add("LizardTech MrSID Images (*.sid)")
    End If
    RtnLst.Sort()
    Return RtnLst
  End Function

  Public Function HasImages(ByVal CurEdt As Editor) As Boolean
    Dim ActDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
    ' Any drawing that has its raster image dictionary gives True, whether or not an image is
    ' still attached.
    Return Not RasterImageDef.GetImageDictionary(ActDbs).IsNull
  End Function

  Public Sub SetHelpFile(ByVal CurEdt As Editor, ByVal FilNam As String)
    HlpFil = FilNam
  End Sub

  ''' <summary>
  ''' Registers HelpFile and the topic for the command "C:" plus TopStr. Without a topic, the names
  ''' in CMDNAMES, the command running now, are used.
  ''' </summary>
  Public Sub SetCommandHelp(ByVal CurEdt As Editor, Optional ByVal TopStr As String = "")
    If TopStr = "" Then TopStr = CStr(Application.GetSystemVariable("CMDNAMES"))
    Dim RtnStr As String = "C:" & TopStr
    acedSetFunHelp(RtnStr, HelpFile, TopStr, 0)
  End Sub

  Public Sub ShowHelp(ByVal CurEdt As Editor, ByVal Topic As String)
    Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(HelpFile, Topic)
  End Sub

  ''' <summary>
  ''' Chooses the help file from the assembly folder. A name set through SetHelpFile gives that name
  ''' with ".chm". Otherwise ToolPac.chm beside the assembly, or inside a bundle folder "\Windows"
  ''' is removed and a Help folder used. "...\ToolPac.bundle\Contents\Windows" therefore gives
  ''' "...\ToolPac.bundle\Contents\Help\ToolPac.chm".
  ''' </summary>
  Private Function HelpFile() As String
    Dim RtnFil As String = ""
    If IsValid(HlpFil) Then
      RtnFil = My.Application.Info.DirectoryPath & "\" & HlpFil & ".chm"
    Else
      If Not My.Application.Info.DirectoryPath.Contains(".bundle") Then
        RtnFil = My.Application.Info.DirectoryPath & "\ToolPac.chm"
      Else
        RtnFil = My.Application.Info.DirectoryPath.Replace("\Windows", "") & "\Help\ToolPac.chm"
      End If
    End If
    Return RtnFil
  End Function

  ''' <summary>
  ''' Highlights each entity on screen; opening by id needs an open transaction, and the loop
  ''' variable is late-bound Object.
  ''' </summary>
  Public Sub Highlight(ByVal CurEdt As Editor, ByVal PrcLst As List(Of ObjectId))
    Dim DrwEnt As Entity
    For Each DrwOid As Object In PrcLst
      DrwEnt = DrwOid.GetObject(OpenMode.ForRead)
      DrwEnt.Highlight()
    Next
  End Sub

  Public Sub Unhighlight(ByVal CurEdt As Editor, ByVal PrcLst As List(Of ObjectId))
    Dim DrwEnt As Entity
    For Each DrwOid As Object In PrcLst
      DrwEnt = DrwOid.GetObject(OpenMode.ForRead)
      DrwEnt.Unhighlight()
    Next
  End Sub

  ''' <summary>
  ''' Gathers the text labels of the given entities together with a point for each, skipping
  ''' entities on frozen layers. It covers attribute values of block references, leader MText,
  ''' multileader MText, MText and single-line text. A progress meter advances once per entity and
  ''' is stopped at the end.
  ''' </summary>
  Public Function VisibleLabels(ByVal ChkLst As List(Of ObjectId)) As List(Of PntLabType)
    Dim RtnLst As New List(Of PntLabType)
    Dim DrwEnt As Entity
    Dim LayTbl As LayerTable
    Dim LayRcd As LayerTableRecord
    Dim LayOid As ObjectId = ActDbs.LayerTableId
    LayTbl = CType(LayOid.GetObject(OpenMode.ForRead), LayerTable)
    ProgressInit(ActEdt, "Scanning Annotations: ", ChkLst.Count)
    For Each EntOid As ObjectId In ChkLst
      DrwEnt = CType(EntOid.GetObject(OpenMode.ForRead, False), Entity)
      LayOid = DrwEnt.LayerId
      LayRcd = CType(LayOid.GetObject(OpenMode.ForRead), LayerTableRecord)
      ' Only frozen layers are skipped; entities on layers that are off are still read.
      If Not LayRcd.IsFrozen Then
        If TypeOf DrwEnt Is BlockReference Then
          Dim BlkRef As BlockReference
          BlkRef = CType(DrwEnt, BlockReference)
          Dim AttOid As ObjectId
          Dim AttRef As AttributeReference
          If BlkRef.AttributeCollection.Count > 0 Then
            For Each AttOid In BlkRef.AttributeCollection
              AttRef = CType(AttOid.GetObject(OpenMode.ForRead), AttributeReference)
              If IsValid(AttRef.TextString) Then
                Dim AnnObj As PntLabType = Nothing
                AnnObj.PntLoc = AttRef.Position
                AnnObj.LabStr = AttRef.TextString
                RtnLst.Add(AnnObj)
              End If
            Next
          End If
        ElseIf TypeOf DrwEnt Is Leader Then
          Dim LevEnt As Leader = CType(DrwEnt, Leader)
          ' An unattached Leader has an invalid annotation id, so only leaders with attached MText
          ' give a label, placed at the leader's start point.
          Dim AnnOid As ObjectId = LevEnt.Annotation
          If AnnOid.IsValid Then
            Dim MtxEdt As MText
            MtxEdt = CType(AnnOid.GetObject(OpenMode.ForRead), MText)
            If IsValid(MtxEdt.Text) Then
              Dim AnnObj As PntLabType = Nothing
              AnnObj.PntLoc = LevEnt.StartPoint
              AnnObj.LabStr = MtxEdt.Text
              RtnLst.Add(AnnObj)
            End If
          End If
        ElseIf TypeOf DrwEnt Is MLeader Then
          Dim MltLdr As MLeader = CType(DrwEnt, MLeader)
          ' Multileaders need at least one leader line and MText content; line breaks are joined
          ' with spaces, and the label sits at the first vertex of leader 0.
          If MltLdr.LeaderLineCount > 0 Then
            If MltLdr.ContentType = ContentType.MTextContent Then
              ' The MText read from the multileader is disposed once its text has been copied.
              Using MtxEdt As MText = MltLdr.MText
                If IsValid(MtxEdt.Text) Then
                  Dim AnnObj As PntLabType = Nothing
                  AnnObj.LabStr = MtxEdt.Text.Replace(vbCrLf, " ")
                  AnnObj.PntLoc = MltLdr.GetFirstVertex(0)
                  RtnLst.Add(AnnObj)
                End If
              End Using
            End If
          End If
        ElseIf TypeOf DrwEnt Is MText Then
          Dim MtxAnn As MText = CType(DrwEnt, MText)
          If IsValid(MtxAnn.Text) Then
            Dim AnnObj As PntLabType = Nothing
            AnnObj.PntLoc = SupExtExtents3d.Center(MtxAnn.GeometricExtents)
            AnnObj.LabStr = MtxAnn.Text
            RtnLst.Add(AnnObj)
          End If
        ElseIf TypeOf DrwEnt Is DBText Then
          Dim TxtAnn As DBText = CType(DrwEnt, DBText)
          If IsValid(TxtAnn.TextString.Trim) Then
            Dim AnnObj As PntLabType = Nothing
            AnnObj.PntLoc = SupExtExtents3d.Center(TxtAnn.GeometricExtents)
            AnnObj.LabStr = TxtAnn.TextString.Trim
            RtnLst.Add(AnnObj)
          End If
        End If
      End If
      ProgressBump(ActEdt)
    Next
    ProgressStop(ActEdt)
    Return RtnLst
  End Function

  ''' <summary>
  ''' Queues a LISP load of an existing file, writing the path with forward slashes so backslashes
  ''' are not read as escapes in the LISP string. SendStringToExecute runs it after the current
  ''' command returns, not during this call.
  ''' </summary>
  Public Sub LoadLisp(ByVal FilNam As String)
    If IO.File.Exists(FilNam) = True Then
      Dim StrCmd As String = "(load """ & FilNam.Replace("\", "/") & """)" & vbCr
      Application.DocumentManager.MdiActiveDocument.SendStringToExecute(StrCmd, False, True, False)
    End If
  End Sub

  ''' <summary>
  ''' Writes the LISP lines to "tempfile.lsp" in the temp folder and queues its load. With IncWrp
  ''' the lines are wrapped so command echo is off and restored. The whole run then forms a single
  ''' UNDO group, and the load returns quietly.
  ''' </summary>
  Public Sub LoadLisp(ByVal LspLst As List(Of String), Optional ByVal IncWrp As Boolean = True)
    Dim RunCmd As String
    Dim TmpFil As String = IO.Path.GetTempPath & "tempfile.lsp"
    Using FlsLsp As New StreamWriter(TmpFil, False, Encoding.Default)
      If IncWrp Then
        FlsLsp.WriteLine(";")
        FlsLsp.WriteLine("; --- You may delete this temporary file !!!")
        FlsLsp.WriteLine(";")
        FlsLsp.WriteLine("(setq cmdecho (getvar ""CMDECHO""))")
        FlsLsp.WriteLine("(setvar ""CMDECHO"" 0)")
        FlsLsp.WriteLine("(command ""_.UNDO"" ""_G"")")
      End If
      For Each StrCmd As String In LspLst
        FlsLsp.WriteLine(StrCmd)
      Next
      If IncWrp Then
        FlsLsp.WriteLine("(command ""_.UNDO"" ""_E"")")
        FlsLsp.WriteLine("(setvar ""CMDECHO"" cmdecho)")
        FlsLsp.WriteLine("(princ)")
      End If
      FlsLsp.Close()
    End Using
    RunCmd = "(load """ & TmpFil.Replace("\", "/") & """)" & vbCr
    Application.DocumentManager.MdiActiveDocument.SendStringToExecute(RunCmd, False, True, False)
  End Sub

  ''' <summary>
  ''' Prints the choices numbered from 1 and asks for a number with 1 as the default. Zero and
  ''' negatives are refused, but numbers above the list length are not, so callers check the range.
  ''' </summary>
  Public Function ListSelect(ByVal CurEdt As Editor, ByVal ShoLst As List(Of String), Optional ByVal ShoPmt As String = "Enter Choice") As PromptIntegerResult
    EchoString(ActEdt, vbLf, True)
    Dim PtnIdx As Integer = 0
    For Each ShoStr As String In ShoLst
      EchoString(ActEdt, Format(PtnIdx + 1, "") & ". " & ShoStr, True)
      PtnIdx += 1
    Next
    Dim Pio As PromptIntegerOptions = New PromptIntegerOptions("DS> " & ShoPmt & ":")
    Pio.AllowZero = False
    Pio.AllowNegative = False
    Pio.DefaultValue = 1
    Pio.UseDefaultValue = True
    Return ActEdt.GetInteger(Pio)
  End Function

  ''' <summary>
  ''' Counts the entries in model space, using TransPush and TransPop so it works with or without a
  ''' caller's transaction.
  ''' </summary>
  Public Function ModelCount(ByVal CurEdt As Editor) As UInteger
    Dim RtnVal As UInteger = 0
    TransPush(ActEdt)
    Dim RelSpc As BlockTableRecord
    RelSpc = ModelSpace(ActDbs, OpenMode.ForWrite)
    For Each RelOid As ObjectId In RelSpc
      RtnVal += 1
    Next
    TransPop(ActEdt)
    Return RtnVal
  End Function

  ''' <summary>
  ''' Folder for new files: the drawing's folder once it has been saved (DWGTITLED 1), otherwise the
  ''' Documents folder from MYDOCUMENTSPREFIX with a trailing backslash.
  ''' </summary>
  Public Function Prefix(ByVal CurEdt As Editor) As String
    Dim RtnVal As String = ""
    If Application.GetSystemVariable("DWGTITLED") = 1 Then
      RtnVal = CStr(Application.GetSystemVariable("DWGPREFIX"))
    Else
      RtnVal = CStr(Application.GetSystemVariable("MYDOCUMENTSPREFIX") & "\")
    End If
    Return RtnVal
  End Function

  Public Function ProductKeyFull(ByVal CurEdt As Editor) As String
    Return HostApplicationServices.Current.MachineRegistryProductRootKey
  End Function

  Public Function ProductName(ByVal CurEdt As Editor) As String
    Return "AutoCAD"
  End Function

  ''' <summary>
  ''' Computes a number from the product serial in _PKSER: the first three characters plus the
  ''' absolute difference of the four-character groups at positions 5 and 9. For "100-123456789"
  ''' that is 100 + (6789 - 2345) = 4544. Shorter serials make Substring throw.
  ''' </summary>
  Public Function ProductCode(ByVal CurEdt As Editor) As Integer
    Dim BegPos As Integer
    Dim StrInt As Integer
    Dim EndInt As Integer
    Dim Serial As String = CStr(Application.GetSystemVariable("_PKSER"))
    BegPos = SupExtStrings.ToInteger(Serial.Substring(0, 3))
    StrInt = SupExtStrings.ToInteger(Serial.Substring(5, 4))
    EndInt = SupExtStrings.ToInteger(Serial.Substring(9, 4))
    If StrInt > EndInt Then
      Return StrInt - EndInt + BegPos
    End If
    Return EndInt - StrInt + BegPos
  End Function

  Public Function ProductType(ByVal CurEdt As Editor) As ProductEnum
    Return ProductEnum.AutoCAD
  End Function

  ''' <summary>
  ''' APERTURE is in pixels, so PixelUnits turns it into drawing units at the current zoom.
  ''' </summary>
  Public Function PickSize(ByVal CurEdt As Editor) As Double
    'APERTURE
    Return PixelUnits(CInt(Application.GetSystemVariable("APERTURE")))
  End Function

  Public Sub ProgressInit(ByVal CurEdt As Editor, ByVal Prompt As String, ByVal CtrQty As Long)
    AcdPrg = New ProgressMeter
    AcdPrg.Start(Prompt)
    AcdPrg.SetLimit(CInt(CtrQty))
  End Sub

  Public Sub ProgressBump(ByVal CurEdt As Editor)
    AcdPrg.MeterProgress()
  End Sub

  Public Sub ProgressStop(ByVal CurEdt As Editor)
    AcdPrg.Stop()
    AcdPrg.Dispose()
    AcdPrg = Nothing
  End Sub

  Public Sub PurgeAll(ByVal CurEdt As Editor)
    Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.ActiveDocument.PurgeAll()
  End Sub

  ''' <summary>
  ''' With no Name array and mode 1 the whole viewport is redrawn.
  ''' </summary>
  Public Sub Redraw(ByVal CurEdt As Editor, Optional ByVal Name() As Long = Nothing, Optional ByVal Mode As Integer = 1)
    acedRedraw(Name, Mode)
  End Sub

  ''' <summary>
  ''' Locks the document, queues and flushes pending graphics inside a short transaction and
  ''' repaints the screen, so changes made outside a command become visible.
  ''' </summary>
  Public Sub Refresh(ByVal CurEdt As Editor)
    Using DocLck As DocumentLock = ActDoc.LockDocument
      ActDoc.TransactionManager.EnableGraphicsFlush(True)
      Using AdcTrn As Transaction = ActDbs.TransactionManager.StartTransaction
        ActDoc.TransactionManager.QueueForGraphicsFlush()
        ActDoc.TransactionManager.FlushGraphics()
        ActDoc.Editor.UpdateScreen()
        AdcTrn.Commit()
      End Using
    End Using
  End Sub

  Public Function RunCommand(ByVal ResBuf As ResultBuffer) As Integer
    Return acedCmd(ResBuf.UnmanagedObject)
  End Function

  ''' <summary>
  ''' Saves an open document through COM, looked up by file name alone, so the folder in DwgNam is
  ''' ignored; AutoCAD and COM errors give False.
  ''' </summary>
  Public Function Save(ByVal CurEdt As Editor, ByVal DwgNam As String) As Boolean
    Dim RtnVal As Boolean = False
    Dim AcdApp As Object
    Try
      AcdApp = Marshal.GetActiveObject(ComAppString(ActEdt))
      AcdApp.Documents(System.IO.Path.GetFileName(DwgNam)).Save()
      AcdApp = Nothing
      RtnVal = True
    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      RtnVal = False
    Catch ex As COMException
      RtnVal = False
    End Try
    Return RtnVal
  End Function

  ''' <summary>
  ''' Saves through COM each document that has been saved before (DWGTITLED 1) and has unsaved
  ''' changes (DBMOD above 0), and returns how many were saved.
  ''' </summary>
  Public Function SaveAll(ByVal CurEdt As Editor) As Integer
    Dim RtnVal As Integer = 0
    Dim CadApp As Object
    Dim AcdDoc As Object
    CadApp = Marshal.GetActiveObject(ComAppString(ActEdt))
    For Each AcdDoc In CadApp.Documents
      If AcdDoc.GetVariable("DwgTitled") = 1 Then
        If AcdDoc.GetVariable("DBMOD") > 0 Then
          AcdDoc.Save()
          RtnVal += 1
        End If
      End If
    Next
    CadApp = Nothing
    Return RtnVal
  End Function

  ''' <summary>
  ''' Default save-format year for each product major version from 17 to 23; any other version gives
  ''' an empty string.
  ''' </summary>
  Public Function SaveFormat(ByVal CurEdt As Editor) As String
    Dim DwgFmt As String = ""
    Select Case Application.Version.Major
      Case 17
        DwgFmt = "2007"
      Case 18
        DwgFmt = "2010"
      Case 19
        DwgFmt = "2013"
      Case 20
        DwgFmt = "2013"
      Case 21
        DwgFmt = "2013"
      Case 22
        DwgFmt = "2018"
      Case 23
        DwgFmt = "2018"
    End Select
    Return DwgFmt
  End Function
  ''' <summary>
  ''' All format years the running version can write: 2000 to 2007 always, plus newer years by major
  ''' version.
  ''' </summary>
  Public Function SaveFormats(ByVal CurEdt As Editor) As List(Of String)
    Dim VerLst As New List(Of String)({"2000", "2004", "2007"})
    Select Case Application.Version.Major
      Case 18
        VerLst.AddRange({"2010"})
      Case 19
        VerLst.AddRange({"2010", "2013"})
      Case 20
        VerLst.AddRange({"2010", "2013"})
      Case 21
        VerLst.AddRange({"2010", "2013"})
      Case 22
        VerLst.AddRange({"2010", "2013", "2018"})
      Case 23
        VerLst.AddRange({"2010", "2013", "2018"})
    End Select
    Return VerLst
  End Function

  Public Sub SendCommand(ByVal CurEdt As Editor, ByVal ComStr As String, ByVal ActApp As Boolean, ByVal WrpDoc As Boolean, ByVal CmdEch As Boolean)
    Application.DocumentManager.MdiActiveDocument.SendStringToExecute(ComStr, ActApp, WrpDoc, CmdEch)
  End Sub

  Public Sub ShowPrompt(ByVal CurEdt As Editor)
    Autodesk.AutoCAD.Internal.Utils.PostCommandPrompt()
  End Sub

  Public Sub ShowTextScreen(ByVal CurEdt As Editor)
    Autodesk.AutoCAD.Internal.Utils.ShowHideTextWindow(True)
  End Sub

  ''' <summary>
  ''' Makes the ids the implied selection, then calls GetSelection.
  ''' </summary>
  Public Sub SetSelection(ByVal CurEdt As Editor, ByVal OidLst As List(Of ObjectId))
    Dim SelSet As SelectionSet = SelectionSet.FromObjectIds(OidLst.ToArray)
    ActEdt.SetImpliedSelection(SelSet)
    ActEdt.GetSelection()
  End Sub

  ''' <summary>
  ''' MODEMACRO text appears on the status line; an empty string clears it.
  ''' </summary>
  Public Sub SetStatus(ByVal CurEdt As Editor, Optional ByVal StrVal As String = "")
    Application.SetSystemVariable("MODEMACRO", StrVal)
  End Sub

  Public Function SupportPathAdd(ByVal CurEdt As Editor, ByVal PthStr As String) As Boolean
    Dim RtnVal As Boolean = False
    Dim SrcPth As String
    SrcPth = SupportPath(ActEdt)
    ' Each entry is compared whole, ignoring case. For example, "C:\Lib" is added when only
    ' "C:\Lib2" is on the path. The result is True whether or not the path was added.
    If Not SupportPaths(ActEdt).Exists(Function(PthItm) String.Equals(PthItm, PthStr, StringComparison.OrdinalIgnoreCase)) Then
      SrcPth &= IIf(Not SrcPth.EndsWith(";"), ";", "")
      SrcPth &= PthStr
      Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Files.SupportPath = SrcPth
      RtnVal = True
    Else
      RtnVal = True
    End If
    Return RtnVal
  End Function

  ''' <summary>
  ''' Trailing semicolons are removed so that splitting does not add empty entries, for example
  ''' "C:\A;C:\B;;" becomes "C:\A;C:\B".
  ''' </summary>
  Public Function SupportPath(ByVal CurEdt As Editor) As String
    Dim SupPth As String = CStr(Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Files.SupportPath)
    While SupPth.EndsWith(";")
      SupPth = SupPth.Substring(0, SupPth.Length - 1)
    End While
    Return SupPth
  End Function

  Public Function SupportPaths(ByVal CurEdt As Editor) As List(Of String)
    Return New List(Of String)(SupportPath(CurEdt).Split(";"c))
  End Function

  Public Function TextSize(ByVal CurEdt As Editor) As Double
    Return CDbl(Application.GetSystemVariable("TEXTSIZE"))
  End Function

  Public Function Titled(ByVal CurEdt As Editor) As Boolean
    Dim RtnVal As Boolean = False
    If Application.GetSystemVariable("DWGTITLED") = 1 Then RtnVal = True
    Return RtnVal
  End Function

  ''' <summary>
  ''' One shared transaction slot: UseTrn holds the transaction in use and NewTrn records whether
  ''' TransPush started it, so only such transactions are committed and disposed here.
  ''' </summary>
  Private NewTrn As Boolean = False
  Private UseTrn As Transaction = Nothing

  ''' <summary>
  ''' Commits only a transaction started by TransPush; a caller's own transaction is left for the
  ''' caller to finish.
  ''' </summary>
  Public Sub TransCommit(ByVal CurEdt As Editor)
    If NewTrn Then UseTrn.Commit()
  End Sub

  ''' <summary>
  ''' Reuses the database's top transaction when one exists; otherwise starts one and marks it as
  ''' owned. Call TransPop afterwards.
  ''' </summary>
  Public Sub TransPush(ByVal CurEdt As Editor)
    Dim DwgDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
    UseTrn = DwgDbs.TransactionManager.TopTransaction
    If UseTrn Is Nothing Then
      UseTrn = DwgDbs.TransactionManager.StartTransaction
      NewTrn = True
    End If
  End Sub

  ''' <summary>
  ''' Disposes an owned transaction; unless TransCommit ran first, disposing it discards its
  ''' changes. NewTrn is then reset.
  ''' </summary>
  Public Sub TransPop(ByVal CurEdt As Editor)
    If NewTrn Then
      UseTrn.Dispose()
      UseTrn = Nothing
    End If
    NewTrn = False
  End Sub

  ''' <summary>
  ''' Converts a paper-space point to world coordinates in two steps: paper-space display
  ''' coordinates to the current viewport's display coordinates, then display to world. Input Z is
  ''' ignored and the result has Z 0.
  ''' </summary>
  Public Function TransPaperToModel(ByVal CurEdt As Editor, ByVal PapPnt As Point3d) As Point3d

    Dim rbFrom As ResultBuffer = New ResultBuffer( _
                        New TypedValue(5003, 3))  ' PSDCS
    Dim rbTo As ResultBuffer = New ResultBuffer( _
                        New TypedValue(5003, 2))  ' DCS
    Dim rbOrtho As ResultBuffer = New ResultBuffer( _
                        New TypedValue(5003, 0))  ' WCS
    ' The same array is passed as input and output, so each acedTrans call overwrites the point
    ' with its converted value.
    Dim ptcoord As Double() = New Double(2) {}
    ptcoord(0) = 0.0 : ptcoord(1) = 0.0 : ptcoord(2) = 0.0
    ptcoord(0) = PapPnt.X
    ptcoord(1) = PapPnt.Y
    acedTrans(ptcoord, rbFrom.UnmanagedObject, rbTo.UnmanagedObject, 0, ptcoord)
    acedTrans(ptcoord, rbTo.UnmanagedObject, rbOrtho.UnmanagedObject, 0, ptcoord)
    rbFrom.Dispose()
    rbTo.Dispose()
    rbOrtho.Dispose()
    Return New Point3d(ptcoord(0), ptcoord(1), 0.0)
  End Function

  Public Function ConvertUCS2WCS(ByVal CurEdt As Editor, ByVal CnvPnt As Point3d) As Point3d
    ' The current UCS matrix maps UCS coordinates to world coordinates, and ConvertWCS2UCS uses
    ' its inverse.
    Return CnvPnt.TransformBy(CurEdt.CurrentUserCoordinateSystem)
  End Function

  Public Function ConvertWCS2UCS(ByVal CurEdt As Editor, ByVal CnvPnt As Point3d) As Point3d
    Return CnvPnt.TransformBy(CurEdt.CurrentUserCoordinateSystem.Inverse)
  End Function

  Public Function Units(ByVal CurEdt As Editor) As Integer
    Return SupExtStrings.ToInteger(Application.GetSystemVariable("INSUNITS").ToString)
  End Function

  ''' <summary>
  ''' Returns False when the name contains any of the listed characters; an empty name passes.
  ''' </summary>
  Public Function ValidName(ByVal CurEdt As Editor, ByVal ChkNam As String) As Boolean
    Dim RtnVal As Boolean = True
    Dim DdlHld As String
    Dim DdlLst As New List(Of String)({"\", "<", ">", "/", "?", ControlChars.Quote, ":", ";", "*", "|", ",", "=", "`"})
    For Each DdlHld In DdlLst
      If ChkNam.Contains(DdlHld) Then
        RtnVal = False
        Exit For
      End If
    Next
    Return RtnVal
  End Function

  Public Function VersionTrue(ByVal CurEdt As Editor) As System.Version
    Return Application.Version
  End Function

  ''' <summary>
  ''' Major version plus minor/10, rounded to one decimal through text, so version 24.2 gives 24.2;
  ''' DwgVersList, DwgVersMax and ImageFormats compare against this value.
  ''' </summary>
  Public Function VersionNum(ByVal CurEdt As Editor) As Single
    Dim VarMaj As Single
    Dim VarMin As Single
    Dim VerNum As Single = 0
    With Application.Version
      VarMaj = .Major
      VarMin = CSng(.Minor * 0.1)
      VerNum = VarMaj + VarMin
    End With
    Return SupExtStrings.ToSingle(VerNum.ToString("0.0"))
  End Function

  ''' <summary>
  ''' Main window position and size in device-independent units, cut to whole numbers.
  ''' </summary>
  Public Function WindowsRect(ByVal CurEdt As Editor) As System.Drawing.Rectangle
    Dim AcdTop As Integer
    Dim AcdLft As Integer
    Dim AcdWid As Integer
    Dim AcdHgt As Integer
    AcdTop = CInt(Application.MainWindow.DeviceIndependentLocation.Y)
    AcdLft = CInt(Application.MainWindow.DeviceIndependentLocation.X)
    AcdWid = CInt(Application.MainWindow.DeviceIndependentSize.Width)
    AcdHgt = CInt(Application.MainWindow.DeviceIndependentSize.Height)
    Return New System.Drawing.Rectangle(AcdLft, AcdTop, AcdWid, AcdHgt)
  End Function

  Public Sub ZoomAll(ByVal CurEdt As Editor)
    Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.ZoomAll()
  End Sub

  Public Sub ZoomCenter(ByVal CurEdt As Editor, ByVal CenPnt As Point3d, Optional ByVal SclFac As Double = 0)
    ' A scale of 0 keeps the current view height from VIEWSIZE, so only the centre moves.
    If SclFac = 0 Then SclFac = CDbl(Application.GetSystemVariable("VIEWSIZE"))
    Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.ZoomCenter(New Double() {CenPnt.X, CenPnt.Y, 0.0}, SclFac)
  End Sub

  Public Sub ZoomExtents(ByVal CurEdt As Editor)
    Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.ZoomExtents()
  End Sub

  ''' <summary>
  ''' Widens the window on every side by PadPer times its width and height. Corners (0,0) and
  ''' (100,50) with PadPer 0.1 give (-10,-5) and (110,55). PadPer 0 zooms to the corners exactly.
  ''' </summary>
  Public Sub ZoomWindow(ByVal CurEdt As Editor, ByVal CorPt1 As Point3d, ByVal CorPt2 As Point3d, Optional ByVal PadPer As Single = 0)
    Dim CorX1 As Double = CorPt1.X - ((CorPt2.X - CorPt1.X) * PadPer)
    Dim CorY1 As Double = CorPt1.Y - ((CorPt2.Y - CorPt1.Y) * PadPer)
    Dim CorX2 As Double = CorPt2.X + ((CorPt2.X - CorPt1.X) * PadPer)
    Dim CorY2 As Double = CorPt2.Y + ((CorPt2.Y - CorPt1.Y) * PadPer)
    Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.ZoomWindow(New Double() {CorX1, CorY1, 0.0}, New Double() {CorX2, CorY2, 0.0})
  End Sub

  ''' <summary>
  ''' Drawing units covered by NumPix screen pixels at the current zoom: view height divided by
  ''' viewport pixel height, times NumPix. VIEWSIZE 200 on an 800-pixel viewport makes 0.25 units
  ''' per pixel, so 12 pixels are 3 units.
  ''' </summary>
  Private Function PixelUnits(ByVal NumPix As Integer) As Double
    Dim CurSiz As Point2d = CType(Application.GetSystemVariable("SCREENSIZE"), Point2d)
    Dim CurHgt As Double = CDbl(Application.GetSystemVariable("VIEWSIZE")) 'Height
    Return CurHgt / CurSiz.Y * NumPix
  End Function

  '#######################################################################################################
End Module
