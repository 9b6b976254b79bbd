Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Internal


Public Module SupExtEditor

#Region "Variables"
   Private HlpFil As String = ""                            ' Default no help file
   Private MrkCol As New DBObjectCollection                 ' Markers Collection
   Private NewLoc As Point3d = Point3d.Origin               ' Drag New Location

   Private UsrInt As EditorUserInteraction                  ' User input entries
   Private NewTrn As Boolean = False                        ' New transaction flag
   Private UseTrn As Transaction = Nothing                  ' Transaction
   Private AcdPrg As ProgressMeter                          ' Acad Progressmeter counter
#End Region

#Region "DSProps Strucure"
   ' Drawing Summary Properties storage type
   Public Structure DsProps
      Dim Title As String                                   ' Summary Property
      Dim Subject As String                                 ' Summary Property
      Dim Author As String                                  ' Summary Property
      Dim Keywords As String                                ' Summary Property
      Dim Comments As String                                ' Summary Property
      Dim LastSavedBy As String                             ' Summary Property
      Dim RevisionNumber As String                          ' Summary Property
      Dim TotalEditingTime As String                        ' Summary Property
      Dim Created As String                                 ' Summary Property
      Dim Modified As String                                ' Summary Property
      Dim HyperlinkBase As String                           ' Summary Property
      Dim Custom() As String                                ' Summary Property
   End Structure
#End Region

#Region "DwgVersData Structure"
   ' Drawing Version enumeration storage type
   Private Structure DwgVersData
      Dim VerInt As Integer                                 ' Version integer
      Dim VerStr As String                                  ' Version String
   End Structure
#End Region

#Region "PntLabType Structure"
   ' Label and its location storage type
   Public Structure PntLabType
      Dim PntLoc As Point3d                                 ' Label location
      Dim LabStr As String                                  ' Label string
   End Structure
#End Region

   ' --- AutoCAD Engine Functions
#Region "DatabaseServices / ApplicationServices"
   Public Function ActEdt() As Editor
      Return Application.DocumentManager.MdiActiveDocument.Editor
   End Function
   Public Function ActDoc() As Document
      Return Application.DocumentManager.MdiActiveDocument
   End Function
   Public Function ActSig() As String
      Return Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
   End Function
   Public Function ActMod() As BlockTableRecord
      Return SymbolUtilityServices.GetBlockModelSpaceId(ActDbs).GetObject(OpenMode.ForWrite)
   End Function
   Public Function ActSpc() As BlockTableRecord
      Return ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite)
   End Function
   Public Function ActTrn() As Transaction
      Return Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
   End Function
   Public Function ActiveColor() As Long
      Return SupExtColorAcd.String2Index(Application.GetSystemVariable("CECOLOR"))
   End Function
   Public Function ActiveLayer() As String
      Return Application.GetSystemVariable("CLAYER")
   End Function
   Public Function PapSpc() As BlockTableRecord
      Return SymbolUtilityServices.GetBlockPaperSpaceId(ActDbs).GetObject(OpenMode.ForWrite)
   End Function
#End Region

   ' --- Document Activate
   Public Function Activate(ByVal CurEdt As Editor, ByVal DwgNam As String) As Boolean
      ' Function will switch to and make the open drawing active
      ' Returns False if the drawing is not found
      ' Accepts Drawings by Name or Fullname
      Dim RetVal As Boolean = False                                                                     ' Default to drawing not found

      For Each CurDwg As Document In Application.DocumentManager
         If CurDwg.Name.ToUpper = DwgNam.ToUpper Then
            Application.DocumentManager.MdiActiveDocument = CurDwg                                      ' Set the drawing active
            RetVal = True                                                                               ' Drawing was found
            Exit For
         End If
      Next
      Return RetVal
   End Function

   ' --- Document Attach
   Public Function Attach(ByVal CurEdt As Editor, ByVal DwgNam As String) As Boolean
      ' Function will attach the selected drawing file to the current drawing
      Dim RetVal As Boolean = False                                                                     ' Default to drawing not attached
      Dim RfrFil As String = DwgNam                                                                     ' Attach Full Filename
      Dim RfrNam As String = Path.GetFileNameWithoutExtension(DwgNam)                                   ' Attach Reference Name
      Dim BasDbs As Database = Application.DocumentManager.MdiActiveDocument.Database                   ' Base Drawing

      Using AcdTrn As Transaction = BasDbs.TransactionManager.StartTransaction()                        ' Start the Transaction
         Try
            Dim BasBlk As BlockTableRecord = AcdTrn.GetObject(BasDbs.CurrentSpaceId, OpenMode.ForWrite) ' Current Space
            Dim RefBlk As New BlockReference(New Point3d(0, 0, 0), BasDbs.AttachXref(RfrFil, RfrNam))   ' Attach the Drawing
            BasBlk.AppendEntity(RefBlk)                                                                 ' Add RefBlk to BasBlk
            AcdTrn.AddNewlyCreatedDBObject(RefBlk, True)                                                ' Add RefBlk to AcdTrn
            RetVal = True                                                                               ' Drawing Attached
         Catch Exp As Exception
         End Try
         AcdTrn.Commit()                                                                                ' Complete the Transaction
      End Using

      Return RetVal
   End Function

   ' --- Block Space Name
   Public Function BlockSpace(ByVal CurEdt As Editor) As String
      ' Returns the name of the current active block
      Dim RetVal As String = ""                                               ' Default no active block
      If Utils.IsInBlockEditor() Then RetVal = AcAeUtilities.GetBlockName()
      Return RetVal
   End Function
   ' --- Back Ground Color
   Public Function BackColor(ByVal CurEdt As Editor) As System.Drawing.Color
      ' Returns the background color of the CAD application
      Dim CadBak As Drawing.Color = Drawing.Color.White                                    ' Default to White
      Return ColorTranslator.FromOle(Application.Preferences.Display.GraphicsWinModelBackgrndColor)
   End Function
   ' --- Bit Depth
   Public Function BitDepth(ByVal CurEdt As Editor) As Short
      ' Returns the bit depth of the current process
      Return Marshal.SizeOf(GetType(IntPtr)) * 8
   End Function
   ' --- Caption
   Public Function Caption(ByVal CurEdt As Editor) As String
      ' Returns the window caption and header
      Return Application.MainWindow.Text
   End Function
   ' --- Center
   Public Function Center(ByVal CurEdt As Editor) As Point3d
      ' Returns the attached editor center
      Return Application.GetSystemVariable("VIEWCTR")
   End Function
   ' --- COM App
   Public Function ComAppString(ByVal CurEdt As Editor) As String
      ' Returns the COM application Name
      Return "AutoCAD.Application" & "." & Application.Version.Major.ToString.Trim
   End Function

   ' --- Current Drawing Extents
   Public Function CurrExtents(ByVal CurEdt As Editor) As Extents3d
      ' Returns the extents of the current window area
      Dim WinPnt As List(Of Point3d) = CurrWindow(ActEdt)          ' Window corners
      Dim RetVal As New Extents3d(WinPnt(0), WinPnt(0))            ' New extents
      For Each Loc As Point3d In WinPnt
         RetVal.AddPoint(Loc)
      Next
      Return RetVal
   End Function
   ' --- Current Drawing Window
   Public Function CurrWindow(ByVal CurEdt As Editor) As List(Of Point3d)
      ' Returns 4 Points which is the boundary of the current window extents. 
      ' Half the width of diangonal positioned to the right, left, bottom and top of centerpoint
      Dim RetVal As New List(Of Point3d)                                                                     ' Return value variable
      Dim Loc As Point3d = Application.GetSystemVariable("VIEWCTR")                                          ' Window Center
      Dim Siz As Double = Application.GetSystemVariable("VIEWSIZE")                                          ' Window height
      Dim Swp As Point2d = CType(Application.GetSystemVariable("SCREENSIZE"), Autodesk.AutoCAD.Geometry.Point2d)   ' Screen size
      Dim Wid As Double = Siz * (Swp.X / Swp.Y)                                                              ' Width divide by height

      RetVal.Add(New Point3d(Loc.X - (Wid * 0.5), Loc.Y - (Siz * 0.5), 0))   ' LV
      RetVal.Add(New Point3d(Loc.X - (Wid * 0.5), Loc.Y + (Siz * 0.5), 0))   ' UV
      RetVal.Add(New Point3d(Loc.X + (Wid * 0.5), Loc.Y + (Siz * 0.5), 0))   ' UR
      RetVal.Add(New Point3d(Loc.X + (Wid * 0.5), Loc.Y - (Siz * 0.5), 0))   ' LR
      Return RetVal
   End Function

   ' --- Dark Theme
   Public Function DarkTheme(ByVal CurEdt As Editor) As Boolean
      ' Returns True if Editor Theme is Dark
      Dim RetVal As Boolean = False                                                                        ' Default no dark theme support
      If Application.Version.Major = 18 AndAlso System.Diagnostics.Debugger.IsAttached Then RetVal = True  ' IDE Developer Version
      If SupGenSystem.ToSingle(Application.Version) >= 20.1 Then RetVal = _
         CType(IIf(Application.GetSystemVariable("COLORTHEME") = 0, True, False), Boolean)                 ' Version 2015+
      Return RetVal
   End Function

   ' --- Document Count
   Public Function DocumentCount(ByVal CurEdt As Editor) As Integer
      ' Returns the number of currently opened documents
      Return Application.DocumentManager.Count      ' Number of opened drawings
   End Function
   ' --- Number of Decimals
   Public Function Decimals(ByVal CurEdt As Editor) As Integer
      ' Returns the number of decimals in the UNITS system settings
      Return Application.GetSystemVariable("LUPREC")
   End Function
   ' --- Documents
   Public Function Documents(ByVal CurEdt As Editor) As List(Of String)
      Dim CurLst As New List(Of String)
      For Each CurDwg As Document In Application.DocumentManager
         CurLst.Add(CurDwg.Name)
      Next
      Return CurLst
   End Function
   ' --- DragCopy List of Objects
   Public Function DragCopy(ByVal CurEdt As Editor, ByVal SelSet As SelectionSet, ByVal BasPnt As Point3d) As List(Of ObjectId)
      Dim RetVal As New List(Of ObjectId)                                                                       ' Return variable
      Dim Resp As PromptPointResult                                                                             ' Drag Response
      NewLoc = BasPnt                                                                                           ' Set to center location
      Resp = ActEdt.Drag(SelSet, vbLf & "DS> Copy Location: ", AddressOf DragMoveCallback)                      ' Get the location
      If Resp.Status = PromptStatus.OK Then
         Dim BasMtx As Matrix3d = Matrix3d.Displacement(NewLoc.GetVectorTo(Resp.Value))                         ' New Location matrix

         For Each Oid As ObjectId In SelSet.GetObjectIds
            Dim CurEnt As Entity = CType(Oid.GetObject(OpenMode.ForRead), Entity).Clone                         ' Entity copy

            ActSpc.AppendEntity(CurEnt)                                                                         ' Add new Entity to Space
            ActTrn.AddNewlyCreatedDBObject(CurEnt, True)                                                        ' Add new Entity to Transaction

            CurEnt.TransformBy(BasMtx)                                                                          ' Transform the copy
            RetVal.Add(CurEnt.ObjectId)                                                                         ' Return the new Oid
         Next
      End If
      Return RetVal
   End Function
   ' --- DragMove Entities
   Public Function DragMove(ByVal CurEdt As Editor, ByVal SelSet As SelectionSet, ByVal BasPnt As Point3d) As Boolean
      Dim RetVal As Boolean = False                                                                               ' Default the execution
      Dim Resp As PromptPointResult                                                                               ' Drag response
      NewLoc = BasPnt                                                                                             ' DragMove Group
      Resp = ActEdt.Drag(SelSet, vbLf & "DS> New Location: ", AddressOf DragMoveCallback)                         ' Drag to new location
      If Resp.Status = PromptStatus.OK Then
         Dim Dis As Vector3d = BasPnt.GetVectorTo(Resp.Value)                                                     ' Move the distance
         For Each CurOid As ObjectId In SelSet.GetObjectIds
            Dim CurDbo As Entity = CurOid.GetObject(OpenMode.ForWrite)                                            ' Obtain the Entity in Write Mode
            CurDbo.TransformBy(Matrix3d.Displacement(Dis))                                                        ' Move to the new location
         Next
         RetVal = True                                                                                            ' Confirm Move
      End If
      Return RetVal
   End Function
   Private Function DragMoveCallback(ByVal TmpPnt As Point3d, ByRef TmpMat As Matrix3d) As SamplerStatus
      ' Callback Function for DragMove
      ' Move entities together in unison with point movement and matrix translation
      ' Return beginning point, Moved Point and MoveMatrix
      Dim RetVal As SamplerStatus                                                                                 ' Sampling Status
      If NewLoc = TmpPnt Then                                                                                     ' Compare the two points
         RetVal = SamplerStatus.NoChange                                                                          ' No Change, No need to Refresh
      Else
         TmpMat = Matrix3d.Displacement(NewLoc.GetVectorTo(TmpPnt))                                               ' Get the displacement Matrix
         RetVal = SamplerStatus.OK                                                                                ' Point changed successful
      End If
      Return RetVal
   End Function

   ' --- Drawing
   '  Drawing object information is stored within the MrkCol (DBObjectCollection)
#Region "Draw"
   Public Sub DrawAdd(ByVal CurEdt As Editor, ByRef DrwEnt As Entity)
      ' Add drawing marker to the collection
      ' General Use without causing a Regeneration effect when used in long processes
      MrkCol.Add(DrwEnt)                                                                                ' Add Marker to list
      TransientManager.CurrentTransientManager.AddTransient(DrwEnt, TransientDrawingMode.Main, 0, New IntegerCollection())  ' Draw to screen
   End Sub
   Public Sub DrawArrow(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal ForAzi As Double, ByVal NumPix As Integer)
      ' Draw indicator arrow to MrkPnt
      Dim PntLst As New List(Of Point3d)                                                                ' Point List
      Dim PixSiz As Double = PixelUnits(NumPix)                                                         ' Pixel Size Screen Factor
      PntLst.Add(PointPolar(MrkPnt, ForAzi, PixSiz * 1.00))
      PntLst.Add(PointLeft(PntLst(0), MrkPnt, PixSiz * 1.50, PixSiz * 0.5))
      PntLst.Add(PointRight(PntLst(0), MrkPnt, PixSiz * 1.50, PixSiz * 0.5))

      Dim HatSol As New Solid(PntLst(0), PntLst(1), PntLst(2), PntLst(0))                               ' Fill the Arrow
      HatSol.ColorIndex = 4                                                                             ' Color Green
      DrawAdd(ActEdt, HatSol)

      Dim TriLop As New Polyline                                                                        ' Line Looping List
      TriLop.ColorIndex = 7                                                                             ' Set Color to white
      For I As Integer = 0 To PntLst.Count - 1                                                          ' Loop through triangle to draw
         TriLop.AddVertexAt(I, SupExtPoint3d.To2D(PntLst(I)), 0, 0, 0)
      Next
      TriLop.Closed = True
      DrawAdd(ActEdt, TriLop)
   End Sub
   Public Sub DrawCircle(ByVal CurEdt As Editor, ByVal CenPnt As Point3d, ByVal RadDis As Double, Optional ByVal DrwCol As Integer = 7)
      ' Draw a Circle on the screen
      Dim NewCir As Circle                                                                              ' Circle on Screen
      NewCir = New Circle(CenPnt, New Vector3d(0, 0, 1), RadDis)
      NewCir.ColorIndex = DrwCol                                                                        ' Set to requested Color
      DrawAdd(ActEdt, NewCir)
   End Sub
   Public Sub DrawClear(ByVal CurEdt As Editor)
      ' Erase any visible markers
      If MrkCol.Count > 0 Then
         For Each DbsObj As DBObject In MrkCol
            TransientManager.CurrentTransientManager.EraseTransient(DbsObj, New IntegerCollection) ' Erase the object from screen
            DbsObj.Dispose()                                                                        ' Releaase the object
         Next
         MrkCol.Dispose()                                                                           ' Release List
         MrkCol = New DBObjectCollection                                                            ' Reset the Marker list
      End If
   End Sub
   Public Function DrawCount(ByVal CurEdt As Editor) As Integer
      ' Display the Marker Count
      Return MrkCol.Count
   End Function
   Public Sub DrawDot(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal NumPix As Integer)
      ' Draw a Dot on the screen
      Dim PixSiz As Double = PixelUnits(NumPix)                                                         ' Pixel Size Screen Factor

      Dim HatDot As Polyline                                                                            ' Hatch Dot
      HatDot = New Polyline
      HatDot.ColorIndex = 4
      HatDot.AddVertexAt(0, New Point2d(MrkPnt.X - (PixSiz * 0.25), MrkPnt.Y), 1, (PixSiz * 0.5), (PixSiz * 0.5))
      HatDot.AddVertexAt(1, New Point2d(MrkPnt.X + (PixSiz * 0.25), MrkPnt.Y), 1, (PixSiz * 0.5), (PixSiz * 0.5))
      HatDot.Elevation = MrkPnt.Z
      HatDot.Closed = True
      DrawAdd(ActEdt, HatDot)                                                                           ' Add to marker list

      Dim CirDot As Circle                                                                              ' Circle on Screen
      CirDot = New Circle(MrkPnt, New Vector3d(0, 0, 1), PixSiz * 0.5)
      CirDot.ColorIndex = 7                                                                             ' Set to white Color
      DrawAdd(ActEdt, CirDot)                                                                           ' Add to marker list
   End Sub
   Public Sub DrawLine(ByVal CurEdt As Editor, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, Optional ByVal DrwCol As Integer = 7)
      ' Draw a line on the screen
      Dim NewLin As Line                                                                                ' Line on Screen
      NewLin = New Line(BegPnt, EndPnt)
      NewLin.ColorIndex = DrwCol                                                                        ' Set to requested Color
      DrawAdd(ActEdt, NewLin)
   End Sub
   Public Sub DrawLines(ByVal CurEdt As Editor, ByVal PntLst As List(Of Point3d), Optional ByVal DrwCol As Integer = 7)
      ' Draw a list of Lines on the screen
      Dim NewLin As Line                                                                                ' Line on Screen
      For I As Integer = 0 To PntLst.Count - 1
         If I > 0 Then
            NewLin = New Line(PntLst(I - 1), PntLst(I + 0))
            NewLin.ColorIndex = DrwCol                                                                        ' Set to requested Color
            DrawAdd(ActEdt, NewLin)
         End If
      Next
   End Sub

   Public Sub DrawPlus(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal NumPix As Integer)
      ' Draw a Plus sign on the screen
      Dim PixSiz As Double = PixelUnits(NumPix)                                                         ' Pixel Size Screen Factor
      Dim HatLin As Line                                                                                ' Hatch Line

      HatLin = New Line()
      HatLin.StartPoint = New Point3d(MrkPnt.X - (PixSiz * 0.5), MrkPnt.Y, 0)
      HatLin.EndPoint = New Point3d(MrkPnt.X + (PixSiz * 0.5), MrkPnt.Y, 0)
      HatLin.ColorIndex = 4
      DrawAdd(ActEdt, HatLin)                                                                           ' Add to marker list

      HatLin = New Line()
      HatLin.StartPoint = New Point3d(MrkPnt.X, MrkPnt.Y - (PixSiz * 0.5), 0)
      HatLin.EndPoint = New Point3d(MrkPnt.X, MrkPnt.Y + (PixSiz * 0.5), 0)
      HatLin.ColorIndex = 4
      DrawAdd(ActEdt, HatLin)                                                                           ' Add to marker list
   End Sub
   Public Sub DrawPointer(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal ForAzi As Double, ByVal NumPix As Integer)
      ' Draw a Pointer on the screen
      Dim PixSiz As Double = PixelUnits(NumPix)                                                         ' Pixel Size Screen Factor
      Dim HatDot As Polyline                                                                            ' Hatch Dot

      HatDot = New Polyline
      HatDot.ColorIndex = 4
      HatDot.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(MrkPnt.X - (PixSiz * 0.25), MrkPnt.Y), 1, (PixSiz * 0.5), (PixSiz * 0.5))
      HatDot.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(MrkPnt.X + (PixSiz * 0.25), MrkPnt.Y), 1, (PixSiz * 0.5), (PixSiz * 0.5))
      HatDot.Closed = True
      DrawAdd(ActEdt, HatDot)                                                                           ' Add to marker list

      Dim PntLst As New List(Of Point3d)                                                                ' Point List
      PntLst.Add(PointPolar(MrkPnt, ForAzi, PixSiz * 2.00))
      PntLst.Add(PointLeft(PntLst(0), MrkPnt, PixSiz * 1.95, PixSiz * 0.5))
      PntLst.Add(PointRight(PntLst(0), MrkPnt, PixSiz * 1.95, PixSiz * 0.5))

      Dim HatSol As New Solid(PntLst(0), PntLst(1), PntLst(2), PntLst(0))                               ' Fill the Arrow
      HatSol.ColorIndex = 4                                                                             ' Color Green
      DrawAdd(ActEdt, HatSol)

      Dim StaAng As Double = Azimuth2Math(ForAzi + 270)                                                 ' Start Angle
      Dim EndAng As Double = Azimuth2Math(ForAzi + 90)                                                  ' End Angle
      Dim HatArc As Arc                                                                                 ' Pointer arc

      HatArc = New Arc(MrkPnt, New Vector3d(0, 0, 1), PixSiz * 0.5, StaAng, EndAng)                     ' Circular Arc
      HatArc.ColorIndex = 7                                                                             ' Set to white Color
      DrawAdd(ActEdt, HatArc)

      Dim TriLop As New Polyline(3)                                                                     ' Triangle Looping List
      TriLop.AddVertexAt(0, SupExtPoint3d.To2D(HatArc.StartPoint), 0, 0, 0)
      TriLop.AddVertexAt(1, SupExtPoint3d.To2D(PntLst(2)), 0, 0, 0)
      TriLop.AddVertexAt(2, SupExtPoint3d.To2D(PntLst(0)), 0, 0, 0)
      TriLop.AddVertexAt(3, SupExtPoint3d.To2D(PntLst(1)), 0, 0, 0)
      TriLop.AddVertexAt(4, SupExtPoint3d.To2D(HatArc.EndPoint), 0, 0, 0)
      TriLop.ColorIndex = 7                                                                             ' Set Color to white
      DrawAdd(ActEdt, TriLop)

      Dim CirDot As Circle                                                                              ' Circle on Screen
      CirDot = New Circle(MrkPnt, New Vector3d(0, 0, 1), PixSiz * 0.01)
      CirDot.ColorIndex = 7                                                                             ' Set to white Color
      DrawAdd(ActEdt, CirDot)
   End Sub
   Public Sub DrawRectangle(ByVal CurEdt As Editor, ByVal CorOne As Point3d, ByVal CorTwo As Point3d, Optional ByVal DrwCol As Integer = 7)
      ' Draw a rectangle on the screen
      Dim HatPly As Polyline
      HatPly = New Polyline(4)
      HatPly.AddVertexAt(0, SupExtPoint3d.To2D(CorOne), 0, 0, 0)
      HatPly.AddVertexAt(0, New Point2d(CorOne.X, CorTwo.Y), 0, 0, 0)
      HatPly.AddVertexAt(0, SupExtPoint3d.To2D(CorTwo), 0, 0, 0)
      HatPly.AddVertexAt(0, New Point2d(CorTwo.X, CorOne.Y), 0, 0, 0)
      HatPly.ColorIndex = DrwCol
      HatPly.Closed = True
      DrawAdd(ActEdt, HatPly)                                                                           ' Add to marker list
   End Sub
   Public Sub DrawSegments(ByVal CurEdt As Editor, ByVal SegLst As List(Of Segment), Optional ByVal DrwCol As Integer = 7)
      ' Draw a list of Segments on the screen
      Dim NewLin As Line                                                                                ' Line on Screen
      For Each Seg As Segment In SegLst
         NewLin = New Line(Seg.BegPnt, Seg.EndPnt)
         NewLin.ColorIndex = DrwCol                                                                        ' Set to requested Color
         DrawAdd(ActEdt, NewLin)
      Next
   End Sub

   Public Sub DrawSquare(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal NumPix As Integer)
      ' Draw a Square on the screen
      Dim PixSiz As Double = PixelUnits(NumPix)                                                         ' Pixel Size Screen Factor

      Dim PntLst As New List(Of Point3d)                                                                ' Point List
      PntLst.Add(New Point3d(MrkPnt.X - (PixSiz * 0.5), MrkPnt.Y - (PixSiz * 0.5), 0))
      PntLst.Add(New Point3d(MrkPnt.X - (PixSiz * 0.5), MrkPnt.Y + (PixSiz * 0.5), 0))
      PntLst.Add(New Point3d(MrkPnt.X + (PixSiz * 0.5), MrkPnt.Y + (PixSiz * 0.5), 0))
      PntLst.Add(New Point3d(MrkPnt.X + (PixSiz * 0.5), MrkPnt.Y - (PixSiz * 0.5), 0))

      Dim FilSol As New Solid(PntLst(0), PntLst(1), PntLst(3), PntLst(2))                               ' Fill the Square
      FilSol.ColorIndex = 4                                                                             ' Color Green
      DrawAdd(ActEdt, FilSol)

      Dim SqrLop As New Polyline                                                                        ' Line Looping List
      SqrLop.ColorIndex = 7                                                                             ' Set Color to white
      For I As Integer = 0 To PntLst.Count - 1                                                          ' Loop through square to draw
         SqrLop.AddVertexAt(I, SupExtPoint3d.To2D(PntLst(I)), 0, 0, 0)
      Next
      SqrLop.Closed = True
      DrawAdd(ActEdt, SqrLop)
   End Sub
   Public Sub DrawText(ByVal CurEdt As Editor, ByVal InsPnt As Point3d, ByVal TxtStr As String, ByVal TxtSiz As Double,
                       ByVal RotAng As Double, Optional ByVal DrwCol As Integer = 7)
      ' Draw a Text Entry on the screen
      Dim NewTxt As MText                                                                               ' Text on Screen
      NewTxt = New MText
      NewTxt.SetDatabaseDefaults()
      NewTxt.Attachment = AttachmentPoint.MiddleCenter
      NewTxt.ColorIndex = DrwCol                                                                        ' Set to requested Color
      NewTxt.TextHeight = TxtSiz                                                                        ' Set to requested Text Height
      NewTxt.Location = InsPnt                                                                          ' Set at correct insertion location
      NewTxt.Rotation = RotAng
      SupExtText.SetContents(NewTxt, TxtStr)
      NewTxt.BackgroundFill = True
      NewTxt.BackgroundScaleFactor = 1.1
      NewTxt.UseBackgroundColor = True
      DrawAdd(ActEdt, NewTxt)                                                                           ' Add to marker list
   End Sub

   Public Sub DrawTriangle(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ByVal NumPix As Integer)
      ' Draw a Triangle on the screen
      Dim PixSiz As Double = PixelUnits(NumPix)                                                         ' Pixel Size Screen Factor

      Dim PntLst As New List(Of Point3d)                                                                ' Point List
      PntLst.Add(New Point3d(MrkPnt.X - (PixSiz * 0.583), MrkPnt.Y - (PixSiz * 0.333), 0))
      PntLst.Add(New Point3d(MrkPnt.X, MrkPnt.Y + (PixSiz * 0.666), 0))
      PntLst.Add(New Point3d(MrkPnt.X + (PixSiz * 0.583), MrkPnt.Y - (PixSiz * 0.333), 0))

      Dim HatTri As New Solid(PntLst(0), PntLst(1), PntLst(2), PntLst(0))                               ' Fill the Triangle
      HatTri.ColorIndex = 4                                                                             ' Color Green
      DrawAdd(ActEdt, HatTri)

      Dim TriLop As New Polyline                                                                        ' Line Looping List
      TriLop.ColorIndex = 7                                                                             ' Set Color to white
      For I As Integer = 0 To PntLst.Count - 1                                                          ' Loop through triangle to draw
         TriLop.AddVertexAt(I, SupExtPoint3d.To2D(PntLst(I)), 0, 0, 0)
      Next
      TriLop.Closed = True
      DrawAdd(ActEdt, TriLop)
   End Sub
#End Region

   ' --- Document Size
   Public Function DwgBitmap(ByVal DwgFil As String, ByVal SclFac As Single) As Bitmap
      ' Returns a CType(casted) Drawing from the Preview bitmap of the dwg file
      ' SclFac Zoom of the Image
      Dim RetVal As Bitmap = Nothing
      Using DwgImg = DwgThumbImage(DwgFil)
         If DwgImg IsNot Nothing Then
            If SclFac = 1 Then
               RetVal = CType(DwgImg.Clone, Bitmap)
            Else
               RetVal = New Bitmap(CType(DwgImg.Width * SclFac, Integer), CType(DwgImg.Height * SclFac, Integer))
               Using NewGrp = Graphics.FromImage(RetVal)
                  NewGrp.InterpolationMode = InterpolationMode.HighQualityBilinear
                  NewGrp.DrawImage(DwgImg, New Rectangle(0, 0, RetVal.Width, RetVal.Height), 0, 0, DwgImg.Width, DwgImg.Height, GraphicsUnit.Pixel)
               End Using
            End If
         End If
      End Using
      Return RetVal
   End Function
   ' --- Document Close
   Public Function DwgClose(ByVal CurEdt As Editor, ByVal DwgNam As String, ByVal SavFil As Boolean) As Boolean
      ' Function will close the open drawing
      ' Returns False if the drawing is not found
      ' Accepts Drawings by Name or Fullname
      Dim RetVal As Boolean = False                                                                     ' Default to drawing not found

      For Each CurDwg As Document In Application.DocumentManager
         If CurDwg.Name.ToUpper = DwgNam.ToUpper Then
            If SavFil Then
               CurDwg.CloseAndSave(CurDwg.Name)
            Else
               CurDwg.CloseAndDiscard()
            End If
            RetVal = True                                                                               ' Drawing was found
            Exit For
         End If
      Next
      Return RetVal
   End Function
   ' --- Document Information
   Public Function DwgInformation(ByVal DwgFil As String) As String
      ' Returns the drawing information string of the DwgFil
      Dim RetVal As String = ""                                                                         ' Return value variable
      Dim ModDat$() = FileDateTime(DwgFil).ToString.Split(" "c)                                         ' Modified Date & Time

      RetVal = "Drawing: " & Chr(9) & DwgFil & vbCrLf                                                   ' Storage of drawing name
      RetVal = RetVal & "Format: " & Chr(9) & DwgVersStr(DwgFil) & vbCrLf                              ' Acad Version
      RetVal = RetVal & "File Size: " & Chr(9) & Format(FileLen(DwgFil) / 1024, "###,###,###") & "KB" & vbCrLf       ' File Size in KB
      RetVal = RetVal & "File Date: " & Chr(9) & ModDat$(0) & vbCrLf                                   ' Last Modified Date
      RetVal = RetVal & "File Time: " & Chr(9) & ModDat$(1) & vbCrLf                                    ' Last Modified Time
      Return RetVal
   End Function
   ' --- Document Open
   Public Function DwgOpen(ByVal CurEdt As Editor, ByVal DwgNam As String, Optional ByVal SetAct As Boolean = False) As Boolean
      ' Function will open the requested drawing file name
      Dim RetVal As Boolean = False                                                                     ' Drawing not found
      Dim RetDwg As Object                                                                              ' Return Value Drawing
      RetDwg = Application.AcadApplication.Documents.Open(DwgNam, False)
      If RetDwg IsNot Nothing Then RetVal = True                                                        ' Drawing opened
      If SetAct Then Activate(ActEdt, DwgNam)                                                           ' Set the drawing active
      Return RetVal
   End Function

   '#### Summary Properties

   ' --- DSProps Direct Load
   Public Function DwgPropDirect(ByVal DwgFil As String, ByRef SumInf As DsProps) As Boolean
      ' Passes SumInf by Reference populates SumInf with the drawing summary properties
      Dim RetVal As Boolean = False                                                                     ' Drawing was not found

      If File.Exists(DwgFil) Then
         Dim NumVer As Integer = DwgVersInt(DwgFil)
         Dim EncDwg As Encoding = CType((IIf(IIf(NumVer > 16, True, False), Encoding.Unicode, Encoding.Default)), Encoding)
         Using StrDwg As New FileStream(DwgFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using ReaDwg As New BinaryReader(StrDwg, EncDwg)

               If NumVer > 15 Then
                  ' New Format
                  StrDwg.Seek(32, SeekOrigin.Begin)                                                     ' Navigate to Directory location
                  Dim DirPos As UInteger = ReaDwg.ReadUInt32                                            ' Summary Info Directory
                  If DirPos > 0 Then
                     StrDwg.Seek(DirPos, SeekOrigin.Begin)                                              ' Navigate to Directory location

                     For I As Integer = 0 To 7
                        Dim StrLen As Integer = ReaDwg.ReadInt16
                        Dim StrVal As String = New String(ReaDwg.ReadChars(StrLen))
                        Dim OutStr As String = StrVal.TrimEnd(ControlChars.NullChar)
                        Select Case I
                           Case 0
                              SumInf.Title = OutStr
                           Case 1
                              SumInf.Subject = OutStr
                           Case 2
                              SumInf.Author = OutStr
                           Case 3
                              SumInf.Keywords = OutStr
                           Case 4
                              SumInf.Comments = OutStr
                           Case 5
                              SumInf.LastSavedBy = OutStr
                           Case 6
                              SumInf.RevisionNumber = OutStr
                           Case 7
                              SumInf.HyperlinkBase = OutStr
                        End Select

                     Next

                     Dim TotDay As UInteger = ReaDwg.ReadUInt32
                     Dim TotMSe As UInteger = ReaDwg.ReadUInt32
                     Dim TimSpn As Object = TimeSpan.FromDays(TotDay).Add(TimeSpan.FromMilliseconds(TotMSe))
                     SumInf.TotalEditingTime = Fix(TimSpn.TotalHours).ToString & " Hours, " & TimSpn.Minutes.ToString & " Minutes"

                     Dim CreHig As UInteger = ReaDwg.ReadUInt32
                     Dim CreLow As UInteger = ReaDwg.ReadUInt32
                     Dim CreDat As Date = New Date(((CLng(CreHig) - 1721426) * TimeSpan.TicksPerDay + CLng(CreLow) * TimeSpan.TicksPerMillisecond))
                     SumInf.Created = CreDat.ToLocalTime.ToString

                     Dim ModHig As UInteger = ReaDwg.ReadUInt32
                     Dim ModLow As UInteger = ReaDwg.ReadUInt32
                     Dim ModDat As Date = New Date(((CLng(ModHig) - 1721426) * TimeSpan.TicksPerDay + CLng(ModLow) * TimeSpan.TicksPerMillisecond))
                     SumInf.Modified = ModDat.ToLocalTime.ToString

                     Dim PrpCnt As Int16 = ReaDwg.ReadInt16
                     ReDim SumInf.Custom(PrpCnt - 1)
                     For I As Int16 = 0 To PrpCnt - 1
                        Dim KeyLen As Int16 = ReaDwg.ReadInt16
                        Dim KeyStr As String = New String(ReaDwg.ReadChars(KeyLen))
                        Dim VarLen As Int16 = ReaDwg.ReadInt16
                        Dim VarStr As String = New String(ReaDwg.ReadChars(VarLen))
                        Dim KeyOut As String = KeyStr.TrimEnd(ControlChars.NullChar).Replace("=", "-")
                        Dim VarOut As String = VarStr.TrimEnd(ControlChars.NullChar).Replace("=", "-")
                        SumInf.Custom(I) = KeyOut & "=" & VarOut
                     Next

                     RetVal = True                                                                        ' return valid result
                  End If

               Else
                  ' Traditional Format
                  Dim DwsTag As String = "DWGPROPS COOKIE"
                  Dim FilStr As String = New String(ReaDwg.ReadChars(512000))
                  Dim SumPos As Long = FilStr.IndexOf(DwsTag)
                  If SumPos > 0 Then
                     Dim LstCus As New List(Of String)
                     Dim RedPos As Long = SumPos + DwsTag.Length + 2
                     StrDwg.Seek(RedPos, SeekOrigin.Begin)
                     For I As Integer = 0 To 16
                        Dim StrLen As Integer = ReaDwg.ReadInt16
                        ReaDwg.ReadBytes(1)
                        Dim StrVal As String = New String(ReaDwg.ReadChars(StrLen))
                        ReaDwg.ReadBytes(2)
                        Select Case I
                           Case 0
                              SumInf.Title = StrVal
                           Case 1
                              SumInf.Subject = StrVal
                           Case 2
                              SumInf.Author = StrVal
                           Case 3
                              SumInf.Comments = StrVal
                           Case 4
                              SumInf.Keywords = StrVal
                           Case 5
                              SumInf.LastSavedBy = StrVal
                           Case 6
                              SumInf.RevisionNumber = StrVal
                           Case Else
                              If StrVal <> "=" Then LstCus.Add(StrVal)
                        End Select
                     Next
                     SumInf.Custom = LstCus.ToArray

                     Dim TotTim As Object = TimeSpan.FromDays(ReaDwg.ReadDouble)
                     SumInf.TotalEditingTime = Fix(TotTim.TotalHours).ToString & " Hours, " & TotTim.Minutes.ToString & " Minutes"
                     ReaDwg.ReadBytes(2)
                     Dim CreDat As Date = JulianToDateTime(ReaDwg.ReadDouble)
                     SumInf.Created = CreDat.ToString
                     ReaDwg.ReadBytes(2)
                     Dim ModDat As Date = JulianToDateTime(ReaDwg.ReadDouble)
                     SumInf.Modified = ModDat.ToString

                     ReaDwg.ReadBytes(2)
                     Dim HypLen As Integer = ReaDwg.ReadInt16
                     ReaDwg.ReadBytes(1)
                     SumInf.HyperlinkBase = New String(ReaDwg.ReadChars(HypLen))

                     RetVal = True
                  End If
               End If
               ReaDwg.Close()
            End Using
            StrDwg.Close()
         End Using
      End If

      Return RetVal
   End Function

   ' --- Drawing Version String Format
   ' Holds the string equivalent of the version number "2013"
   Public Function DwgVersStr(ByVal DwgFil As String) As String
      ' Pass the drawing file name and receive the key version number
      Return DwgKeyVers(DwgVersSig(DwgFil)).VerStr
   End Function
   ' --- Drawing Version Signature
   ' Holds in the drawing header as the version signature
   Public Function DwgVersSig(ByVal DwgFil As String) As String
      ' pass the drawing file name and receive the key version number
      Dim RetVal As String = ""                                                                         ' Default version key value
      If IO.File.Exists(DwgFil) Then
         Using DwgStr As New FileStream(DwgFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using DwgRdr As New BinaryReader(DwgStr)
               RetVal = New String(DwgRdr.ReadChars(6))                                                 ' Code numerical equivalent
               DwgRdr.Close()
            End Using
            DwgStr.Close()
         End Using
      End If
      Return RetVal
   End Function
   ' --- Drawing Version Key
   ' Holds the integer equivalent of the version number "2013"

   Private Function DwgKeyVers(ByVal KeyStr As String) As DwgVersData
      ' Returns the local drawing file version (AacDbDwgVersion) enumeration equivalent of the drawing header version number
      ' KeyStr Version number located in the dwg file header.

      Dim RetVal As New DwgVersData
      Select Case KeyStr
         Case "AC1032"
            RetVal.VerInt = 22                                                 ' AutoCAD 2018
            RetVal.VerStr = "2018"                                             ' 2018 Version String
         Case "AC1027"
            RetVal.VerInt = 19                                                 ' AutoCAD 2013
            RetVal.VerStr = "2013"                                             ' 2013 Version String
         Case "AC1024"
            RetVal.VerInt = 18                                                 ' AutoCAD 2010
            RetVal.VerStr = "2010"                                             ' 2010 Version String
         Case "AC1021"
            RetVal.VerInt = 17                                                 ' AutoCAD 2007
            RetVal.VerStr = "2007"                                             ' 2007 Version String
         Case "AC1018"
            RetVal.VerInt = 16                                                 ' AutoCAD 2004
            RetVal.VerStr = "2004"                                             ' 2004 Version String
         Case "AC1015"
            RetVal.VerInt = 15                                                 ' AutoCAD 2000
            RetVal.VerStr = "2000"                                             ' 2000 Version String
         Case "AC1014"
            RetVal.VerInt = 14
            RetVal.VerStr = "R14"
         Case "AC1013"
            RetVal.VerInt = 14
            RetVal.VerStr = "R14"
         Case "AC1012"
            RetVal.VerInt = 13
            RetVal.VerStr = "R13"
         Case "AC1011"
            RetVal.VerInt = 13
            RetVal.VerStr = "R13"
         Case "AC1010"
            RetVal.VerInt = 13
            RetVal.VerStr = "R13"
         Case "AC1009"
            RetVal.VerInt = 12
            RetVal.VerStr = "R12/R11"
         Case "AC1006"
            RetVal.VerInt = 10
            RetVal.VerStr = "R10"
         Case "AC1004"
            RetVal.VerInt = 9
            RetVal.VerStr = "R9"
         Case Else
            RetVal.VerInt = 0
            RetVal.VerStr = "???"
      End Select
      Return RetVal
   End Function

   ' --- Save as Formats ------------------------------------------------
   Public Function DwgVersEnum(ByVal DwgFmt As String) As Autodesk.AutoCAD.DatabaseServices.DwgVersion
      Dim RetVal As DwgVersion                                                          ' Return data type
      Dim CvtStr As String = StripSpaces(DwgFmt.ToUpper).Replace("DWG", "")             ' String conversion
      Select Case CvtStr
         Case "2000"
            RetVal = DwgVersion.AC1500
         Case "2004"
            RetVal = DwgVersion.AC1800
         Case "2007"
            RetVal = DwgVersion.AC1021
         Case "2010"
            RetVal = DwgVersion.AC1024
         Case "2013"
            RetVal = DwgVersion.AC1027
         Case "2018"
            RetVal = DwgVersion.AC1032
         Case Else
            RetVal = DwgVersion.Newest                                                  ' Default to newest format
      End Select
      Return RetVal
   End Function
   ' --- Drawing Version Integer
   Public Function DwgVersInt(ByVal DwgFil As String) As Short
      ' Pass the drawing file name and receive the key version number
      Return DwgKeyVers(DwgVersSig(DwgFil)).VerInt
   End Function
   ' --- Drawing Version List
   Public Function DwgVersList() As List(Of String)
      Dim Reply As New List(Of String)                                                              ' Default reply
      Dim CurVer As Single = Fix(VersionNum(ActEdt))                                                ' Working Version
      Select Case CurVer
         Case 18
            Reply.AddRange(New String() {"2000", "2004", "2007", "2010"})                           ' Level 2010
         Case 19, 20, 21
            Reply.AddRange(New String() {"2000", "2004", "2007", "2010", "2013"})                   ' Level 2013
         Case 22
            Reply.AddRange(New String() {"2000", "2004", "2007", "2010", "2013", "2018"})           ' Level 2018
      End Select
      Return Reply
   End Function
   ' --- Drawing Version Max
   Public Function DwgVersMax() As Integer
      Dim RetVal As Integer                                                                         ' CAD Version level
      Dim CurVer As Single = Fix(VersionNum(ActEdt))                                                ' Working Version
      Select Case CurVer
         Case 18                                                                                    ' 2010
            RetVal = 18
         Case 19                                                                                    ' 2013
            RetVal = 19
         Case 20                                                                                    ' BricsCAD Ghi
            RetVal = 19
         Case 21                                                                                    ' 2016
            RetVal = 19
         Case 22                                                                                    ' 2018
            RetVal = 22
         Case 23                                                                                    ' Native CAD 2019
            RetVal = 22
         Case Else
            RetVal = 0
      End Select
      Return RetVal
   End Function

   ' --- Drawing ThumbNail
   Public Function DwgThumbImage(ByVal DwgFil As String) As Bitmap
      ' Returns the preview image from saved drawing file.
      Dim RetVal As Bitmap = Nothing
      Using DwgStr As New FileStream(DwgFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
         Using DwgRdr As New BinaryReader(DwgStr)
            Dim SigHed As String = New String(DwgRdr.ReadChars(6))                                   ' Format Version Signature
            Dim NumVer As Integer = DwgKeyVers(SigHed).VerInt                                        ' Integer Equivalent Version
            If SigHed.StartsWith("AC") AndAlso NumVer > 13 Then                                      ' Supported versions AC1014+
               DwgRdr.BaseStream.Seek(13, SeekOrigin.Begin)                                          ' BMP Table beginning
               Dim BmpPos As Integer = DwgRdr.ReadInt32                                              ' BMP Table
               Dim StmLen As Long = DwgRdr.BaseStream.Length                                         ' File length
               Dim ImgCnt As Integer = 0                                                             ' Number of images
               If BmpPos >= 0 AndAlso CLng(BmpPos) + 20 < StmLen Then
                  DwgRdr.BaseStream.Seek(BmpPos + 20, SeekOrigin.Begin)                              ' BMP Table beginning
                  ImgCnt = DwgRdr.ReadByte
               End If

               For I As Integer = 0 To ImgCnt - 1
                  Dim ImgTyp As Byte = DwgRdr.ReadByte                                               ' Image type 1=BMP 2=WMF 3=PNG 6=JPEG
                  Dim ImgStr As Integer = DwgRdr.ReadInt32                                           ' BMP starting point
                  Dim ImgLen As Integer = DwgRdr.ReadInt32                                           ' BMP Block
                  Dim ImgEnd As UInt32 = DwgRdr.BaseStream.Position                                  ' Temporary save the ending point
                  If ImgStr >= 0 AndAlso ImgLen >= 0 AndAlso CLng(ImgStr) + ImgLen <= StmLen Then
                     ' Collect Image
                     DwgRdr.BaseStream.Seek(ImgStr, SeekOrigin.Begin)

                     Select Case ImgTyp
                        Case 2
                           ' ImgStr +14 To offset Bmp Header - File only no image
                           ' to Offset Image Header - File Image
                           ' Microsoft Windows bitmap image file: BITMAPFILEHEADER
                           Dim ImgBmp(ImgLen) As Byte
                           Dim BmpHdr(ImgLen + 14) As Byte
                           BmpHdr(0) = &H42                                                                                    ' Offset(0) 'B'
                           BmpHdr(1) = &H4D                                                                                    ' Offset(1) 'M'
                           BmpHdr(10) = &H36                                                                                   ' Offset(10)
                           BmpHdr(11) = &H4                                                                                    ' Offset(11)
                           DwgRdr.ReadBytes(ImgLen).CopyTo(BmpHdr, 14)

                           ' Read Image from Stream
                           Dim BmpStr As New MemoryStream(BmpHdr)                                                              ' Create memory stream
                           Try
                              RetVal = CType(Bitmap.FromStream(BmpStr), Bitmap)                                                ' Read the stream
                           Catch Exp As Exception
                              ' do nothing
                           End Try
                        Case 6
                           ' JPEG Image: Empty Array and Memory Stream Definition
                           Dim JpgImg(ImgLen) As Byte
                           JpgImg = DwgRdr.ReadBytes(ImgLen)
                           RetVal = CType(Bitmap.FromStream(New MemoryStream(JpgImg)), Bitmap)             ' Read the stream
                        Case 1
                           ' nothing
                     End Select
                  End If
                  DwgRdr.BaseStream.Seek(ImgEnd, SeekOrigin.Begin)                                   ' Reset Ending Position
               Next
            End If
            DwgStr.Close()
         End Using
      End Using

      Return RetVal
   End Function

   ' --- Drawing Name
   Public Function DwgPath(ByVal CurEdt As Editor) As String
      ' Returns drawing path of the current drawing, no file name
      Return Application.GetSystemVariable("DWGPREFIX")
   End Function
   Public Function DwgName(ByVal CurEdt As Editor) As String
      ' Returns drawing filename, no path
      Return Application.GetSystemVariable("DWGNAME")
   End Function
   Public Function DwgFull(ByVal CurEdt As Editor) As String
      ' Returns drawing fully qualified name
      Return Application.GetSystemVariable("DWGPREFIX") & Application.GetSystemVariable("DWGNAME")
   End Function

   ' --- Document GUID String
   Public Function DwgGuid(ByVal CurEdt As Editor) As String
      ' Returns the active documents GUID string
      Return Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid        ' concatenated Guid String
   End Function

   ' --- Echo String to Command Line
   Public Sub EchoString(ByVal CurEdt As Editor, ByVal Prompt As String, Optional ByVal EndRet As Boolean = True)
      ' Echo the string (Prompt) to the AutoCAD command line and begin a new line at the end if EndRet            
      ' EndRet = (True) Only to begin new lines, (False) carriage return only, waiting on more.
      If Application.DocumentManager.Count > 0 Then                                        ' ActDoc to test drawing is active
         Dim CurStr As String = IIf(EndRet, vbCr & Prompt & vbLf, vbCr & Prompt & vbCr)
         CurEdt.WriteMessage(CurStr)                                                       '  Internal message
      End If
   End Sub

   ' --- Engine Path
   Public Function EnginePath(ByVal CurEdt As Editor) As String
      Dim RetVal As String                        ' Return value variable
      Dim ProKey$ = "Software\Autodesk\AutoCAD"   ' Autodesk Product Key
      Dim ProStr$ = ProductKeyFull(CurEdt)        ' Product key string
      RetVal = My.Computer.Registry.LocalMachine.OpenSubKey(ProStr).GetValue("AcadLocation")
      Return RetVal
   End Function
   ' --- Extents
   Public Function Extents(ByVal CurEdt As Editor, ByVal OidLst As List(Of ObjectId)) As Extents3d
      ' Returns objects extents
      Dim RetVal As New Extents3d()
      Dim CurEnt As Entity
      Dim FstExt As Boolean = True
      For Each Oid As ObjectId In OidLst
         CurEnt = CType(Oid.GetObject(OpenMode.ForRead, False, True), Entity)
         If FstExt Then
            RetVal = CurEnt.GeometricExtents
            FstExt = False
         Else
            RetVal.AddExtents(CurEnt.GeometricExtents)
         End If
      Next
      Return RetVal
   End Function
   Public Function Extents(ByVal CurEdt As Editor) As Extents3d
      Return SupExtPoint3d.Extents(CurrWindow(ActEdt))
   End Function

   ' --- Find First Drawing File found in ...Support and/or Drawing Path
   Public Function FindDrawing(ByVal CurEdt As Editor, ByVal BasNam As String, Optional ByVal BegFol As String = "") As String
      ' Locate the Document in the list of CAD Path Locations
      ' Search by Drawing Support Paths for the first located name only if BegFol is not populated
      ' Search by Drawing if BegFol is not IsValid 
      ' Returns the first found file name
      Dim RetVal As String = ""                                                                         ' Default to not found
      Dim FilLst() As String                                                                            ' File list
      Dim FndBeg As Boolean = IsValid(BegFol)                                                           ' Search By Drawing BegFol list

      If FndBeg Then
         ' Search by Beginning Folder
         If Directory.Exists(BegFol) Then                                                               ' Path exists on computer
            FilLst = Directory.GetFiles(BegFol, BasNam & ".dwg", SearchOption.AllDirectories)           ' Search cursory folder
            If FilLst.Length > 0 Then RetVal = FilLst(0)                                                ' Drawing found
         End If

      Else
         ' Search by Support Path List
         Dim Pths$ = SupportPath(ActEdt)                                                                ' Beginning Search Paths
         Dim DwgPth$ = CStr(Application.GetSystemVariable("DWGPREFIX"))                                 '   Add Current Drawing Path
         If DwgPth.EndsWith("\") Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)                   ' Strip off Slash and then
         Dim PthArr As Array = (Pths & ";" & DwgPth).Split(";")                                         ' Make an array of path
         For Each PthItm As String In PthArr                                                            ' Iterate through folder names
            If Directory.Exists(PthItm) Then                                                            ' Path exists on computer
               FilLst = Directory.GetFiles(PthItm, BasNam & ".dwg", SearchOption.TopDirectoryOnly)      ' Search cursory folder
               If FilLst.Length > 0 Then                                                                ' List contains linked drawings
                  RetVal = FilLst(0)
                  Exit For                                                                              ' Exit Loop, File found
               End If
            End If
         Next
      End If

      Return RetVal
   End Function
   ' --- Find file in Path
   Public Function FindInPath(ByVal CurEdt As Editor, ByVal FndFil As String, Optional ByVal IncDwg As Boolean = True) As String
      ' Locate the File in the list of CAD Path Location
      ' Returns the path string as a string or empty string as default
      Dim RetVal As String = ""                                                                         ' Default to not found
      Dim SeaPth As New List(Of String)
      Dim DwgPth As String

      If IncDwg Then
         ' Current Drawing Path first
         DwgPth = DwgPath(ActEdt)
         If DwgPth.EndsWith("\") Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)                                  ' Strip off Slash
         SeaPth.Add(DwgPth)                                                                             ' Add current drawing folder
      End If
      SeaPth.AddRange(SupportPaths(ActEdt).ToArray)

      For Each PthItm As String In SeaPth                                                               ' Iterate through folder path
         If Directory.Exists(PthItm) Then                                                               ' Path exists on computer
            Dim KeyPth$ = PthItm & "\" & FndFil                                                         ' Combination Path and File
            If File.Exists(KeyPth) Then
               RetVal = KeyPth
               Exit For
            End If
         End If
      Next
      Return RetVal
   End Function
   ' --- Find file list in Path
   Public Function FindFilesInPath(ByVal CurEdt As Editor, ByVal FilExt As String, Optional ByVal IncDwg As Boolean = True) As List(Of String)
      ' Locate all files in the list of CAD Path Location
      ' Returns the list of found files
      Dim RetVal As New List(Of String)                                                                 ' Default no list
      Dim SeaPth As New List(Of String)

      Dim DwgPth As String                                                                              ' Drawing name
      If IncDwg Then
         ' Current Drawing Path first
         DwgPth = DwgPath(ActEdt)
         If DwgPth.EndsWith("\") Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)                  ' Strip off Slash
         SeaPth.Add(DwgPth)                                                                             ' Add current drawing folder
      End If
      SeaPth.AddRange(SupportPaths(ActEdt).ToArray)

      For Each PthItm As String In SeaPth                                                               ' Iterate through folder path
         If Directory.Exists(PthItm) Then                                                               ' Path exists on computer
            Dim FilArr() As String = Directory.GetFiles(PthItm, "*" & "." & FilExt, SearchOption.TopDirectoryOnly)
            For Each FilItm As String In FilArr
               If FilItm.ToUpper.EndsWith(FilExt.ToUpper) Then RetVal.Add(FilItm)
            Next
         End If
      Next
      Return RetVal
   End Function

   ' --- Form Control
   Public Sub FormHide(ByVal CurEdt As Editor, ByVal FrmObj As Form, Optional ByVal UseInt As Boolean = False)
      ' Hide Form from the AutoCAD editor
      FrmObj.Visible = False
      FrmObj.Enabled = False
      FrmObj.Hide()
      DoEvents()
   End Sub
   Public Sub FormShow(ByVal CurEdt As Editor, ByVal FrmObj As Form, Optional ByVal UseInt As Boolean = False)
      ' Display form to the AutoCAD editor
      FrmObj.Visible = True
      FrmObj.Enabled = True
      FrmObj.Show()
      DoEvents()
   End Sub

   ' --- Full Name
   Public Function FullName(ByVal CurEdt As Editor) As String
      ' Returns the fully qualified file name of the current drawing
      Return Application.GetSystemVariable("DWGPREFIX") & Application.GetSystemVariable("DWGNAME")
   End Function

   ' --- Layout
   Public Function LayoutDelete(ByVal CurEdt As Editor, ByVal LyoNam As String) As Boolean
      ' Delete specified layout by name
      ' Returns True if successful
      Dim RetVal As Boolean = False
      If LayoutList(ActEdt).Contains(LyoNam) Then
         LayoutManager.Current.DeleteLayout(LyoNam)
         RetVal = True
      End If
      Return RetVal
   End Function
   Public Function LayoutCopy(ByVal CurEdt As Editor, ByVal SrcLyo As String, ByVal TarLyo As String, Optional ByVal SetAct As Boolean = False) As Boolean
      ' Create copy of source layout to target layout name
      ' Returns True if successful
      Dim RetVal As Boolean = False                                                                     ' No layout copied
      Dim LstLyo As List(Of String) = LayoutList(ActEdt)                                                ' Retrieve list of current layouts
      If LstLyo.Contains(SrcLyo) AndAlso Not LstLyo.Contains(TarLyo) Then                               ' Source exists but target does not
         Dim CurLym As LayoutManager = LayoutManager.Current                                            ' Layout manager variable
         CurLym.CopyLayout(SrcLyo, TarLyo)
         If SetAct Then CurLym.CurrentLayout = TarLyo                                                   ' Set target to active
         RetVal = True
      End If
      Return RetVal
   End Function
   Public Function LayoutList(ByVal CurEdt As Editor) As List(Of String)
      ' Returns a list of available layout names in the drawing
      Dim RetVal As New List(Of String)                                                                 ' Default list to empty
      Using TblBlk As BlockTable = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)   ' Get the blocktable
         For Each BlkOid As ObjectId In TblBlk                                                          ' Iterate through each layout record
            Dim BlkRcd As BlockTableRecord = CType(BlkOid.GetObject(OpenMode.ForRead), BlockTableRecord)   ' Block table record definition
            If BlkRcd.IsLayout Then                                                                     ' Layout entity
               Dim CurLyt As Layout = CType(BlkRcd.LayoutId.GetObject(OpenMode.ForRead), Layout)        ' Create Layout type
               RetVal.Add(CurLyt.LayoutName)                                                            ' Add the name to the list
            End If
         Next
      End Using
      Return RetVal
   End Function
   Public Function LayoutRename(ByVal CurEdt As Editor, ByVal OldNam As String, ByVal NewNam As String) As Boolean
      ' Rename source to new name
      ' Returns True if successful
      Dim RetVal As Boolean = False                                                                     ' No layout renamed
      Dim LstLyo As List(Of String) = LayoutList(ActEdt)                                                ' Retrieve list of current layouts
      If LstLyo.Contains(OldNam) AndAlso Not LstLyo.Contains(NewNam) Then                               ' Old exists and New does not exist
         LayoutManager.Current.RenameLayout(OldNam, NewNam)                                             ' Layout manager rename
         RetVal = True
      End If
      Return RetVal
   End Function

   ' --- Object Snap
   Public Function GetOsnap(ByVal CurEdt As Editor, ByVal BegPnt As Point3d, ByVal SnpStr As String, Optional ByVal ShoErr As Boolean = True) As Point3d
      ' Returns the snapped point of BegPnt using the snap modes in SnpStr
      ' If SnpStr is empty, the current OSMODE settings are used
      Dim RetVal As New Point3d                                                                         ' Default point
      Dim SnpErr As Boolean = False                                                                     ' Snap error flag
      If Not IsValid(SnpStr) Then
         Dim SnpMod As Integer = CInt(Application.GetSystemVariable("OSMODE"))                          ' Current snap modes
         If (SnpMod And 1).Equals(1) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_END"
         If (SnpMod And 2).Equals(2) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_MID"
         If (SnpMod And 4).Equals(4) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_CEN"
         If (SnpMod And 8).Equals(8) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_NOD"
         If (SnpMod And 16).Equals(16) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_QUA"
         If (SnpMod And 32).Equals(32) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_INT"
         If (SnpMod And 64).Equals(64) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_INS"
         If (SnpMod And 128).Equals(128) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_PER"
         If (SnpMod And 256).Equals(256) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_TAN"
         If (SnpMod And 512).Equals(512) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_NEA"
         If (SnpMod And 2048).Equals(2048) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_APP"
         If (SnpMod And 4096).Equals(4096) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_EXT"
         If (SnpMod And 8192).Equals(8192) Then SnpStr &= IIf(IsValid(SnpStr), ",", "") & "_PAR"
      End If
      If IsValid(SnpStr) Then
         Try
            RetVal = CurEdt.Snap(SnpStr, BegPnt)                                                        ' Snap the point
         Catch Exp As SEHException
            SnpErr = True
         Catch Exp As Exception
            SnpErr = True
         End Try
      End If
      If SnpErr Then
         If ShoErr Then EchoString(ActEdt, "DS> Error Snapping Point at " & SupExtPoint3d.ToStringXYZ(BegPnt, ""), True)
      End If
      Return RetVal
   End Function
   ' --- Radius
   Public Function GetRadius(ByVal CurEdt As Editor, ByVal BasPnt As Point3d) As Double
      ' Drag a circle from BasPnt and return the selected radius, 0 if cancelled
      Dim OsmVal As Integer = CInt(Application.GetSystemVariable("OSMODE"))                            ' Save the snap modes
      Application.SetSystemVariable("OSMODE", 0)                                                        ' Snaps off
      Dim RetVal As Double = 0
      Dim TmpCir As New Circle                                                                          ' Drag circle
      TmpCir.ColorIndex = 8
      TmpCir.Center = BasPnt
      TmpCir.Radius = 1
      Dim CirJig As New CircleJig(TmpCir)
      If ActEdt.Drag(CirJig).Status = PromptStatus.OK Then RetVal = TmpCir.Radius
      TmpCir.Dispose()
      Application.SetSystemVariable("MODEMACRO", "")                                                    ' Clear the status bar
      Application.SetSystemVariable("OSMODE", OsmVal)                                                   ' Restore the snap modes
      Return RetVal
   End Function
   ' --- Snap Unit
   Public Function GetSnapUnit(ByVal CurEdt As Editor) As Point3d
      ' Returns the snap spacing
      Dim SnpUnt As Point2d = CType(Application.GetSystemVariable("SNAPUNIT"), Point2d)
      Return New Point3d(SnpUnt.X, SnpUnt.Y, 0)
   End Function
   Public Sub SetSnapUnit(ByVal CurEdt As Editor, ByVal UsePnt As Point3d)
      ' Sets the snap spacing
      Application.SetSystemVariable("SNAPUNIT", SupExtPoint3d.To2D(UsePnt))
   End Sub

   ' --- Marker
   Public Sub GrArrow(ByVal MrkPnt As Point3d, ByVal inAzimuth As Double, Optional ByVal UseCol As Integer = ColVal.Red)
      Dim VecSta As Point3d                                                                          ' Vector start location
      Dim VecEnd As Point3d                                                                          ' Vector end location
      Dim GrpSiz As Double = Application.GetSystemVariable("VIEWSIZE") / 20                          ' Arrow length

      VecSta = MrkPnt                                                                                ' Current location
      VecEnd = PntPolar(MrkPnt, inAzimuth, GrpSiz, Double.MinValue)
      ActEdt.DrawVector(VecSta, VecEnd, UseCol, False)

      VecSta = PntPolar(VecEnd, inAzimuth + 180 - 20, GrpSiz / 2, Double.MinValue)                   ' Vector start location
      ActEdt.DrawVector(VecSta, VecEnd, UseCol, False)

      VecSta = PntPolar(VecEnd, inAzimuth + 180 + 20, GrpSiz / 2, Double.MinValue)                   ' Vector start location
      ActEdt.DrawVector(VecSta, VecEnd, UseCol, False)

      Application.UpdateScreen()
   End Sub
   Public Sub GrDraw(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal UseCol As Short, Optional ByVal HiLite As Boolean = False)
      ' Draw graphic information
      Dim NewBeg As New Point3d(BegPnt.X, BegPnt.Y, BegPnt.Z)
      Dim NewEnd As New Point3d(EndPnt.X, EndPnt.Y, EndPnt.Z)
      ActEdt.DrawVector(NewBeg, NewEnd, UseCol, HiLite)
      ActEdt.UpdateScreen()
   End Sub

   Public Sub GrMarker(ByVal MrkPnt As Point3d, Optional ByVal UseCol As Integer = ColVal.Red)
      ' Draw a cross 1/100 of the view height positioned to the right, left, bottom and top of centerpoint
      Dim VecSta As Point3d                                                                          ' Vector start location
      Dim VecEnd As Point3d                                                                          ' Vector end location
      Dim GrpSiz As Double = Application.GetSystemVariable("VIEWSIZE") / 100.0                       ' Cross width

      VecSta = PntPolar(MrkPnt, 0, GrpSiz / 2, Double.MinValue)
      VecEnd = PntPolar(MrkPnt, 180, GrpSiz / 2, Double.MinValue)
      ActEdt.DrawVector(VecSta, VecEnd, UseCol, False)

      VecSta = PntPolar(MrkPnt, 90, GrpSiz / 2, Double.MinValue)
      VecEnd = PntPolar(MrkPnt, 270, GrpSiz / 2, Double.MinValue)
      ActEdt.DrawVector(VecSta, VecEnd, UseCol, False)
      ActEdt.UpdateScreen()
   End Sub

   ' --- Image List Formats
   Public Function ImageFormats(ByVal CurEdt As Editor) As List(Of String)
      Dim RetVal As New List(Of String)                                                                 ' File extension
      RetVal.Add("Windows Bitmap (*.bmp)")                                                              ' Bitmap Format
      RetVal.Add("CompuServe Gif (*.gif)")                                                              ' Gif Format
      RetVal.Add("Joint Photographic Experts Group (*.jpg)")                                            ' Jpeg Format
      RetVal.Add("Portable Network Graphics (*.png)")                                                   ' Png Format
      RetVal.Add("Tagged Image File (*.tif)")                                                           ' Tiff Format
      If ProductType(ActEdt) = ProductEnum.AutoCAD And VersionNum(ActEdt) >= 19 Then
         RetVal.Add("Jpeg 2000 Format File (*.jp2)")                                                    ' Jpeg2000 Format Version 19+
         RetVal.Add("LizardTech MrSID Images (*.sid)")                                                  ' Jpeg2000 Format Version 19+
      ElseIf ProductType(ActEdt) = ProductEnum.BricsCAD And VersionNum(ActEdt) >= 17 Then
         RetVal.Add("Jpeg 2000 Format File (*.jp2)")                                                    ' Jpeg2000 Format Version 17+
         RetVal.Add("LizardTech MrSID Images (*.sid)")                                                  ' LizardTech MrSID Images Version 17+
      ElseIf ProductType(ActEdt) = ProductEnum.IntelliCAD Then
         RetVal.Add("Jpeg 2000 Format File (*.jp2)")                                                    ' All Versions Jpeg2000 Format
         RetVal.Add("LizardTech MrSID Images (*.sid)")                                                  ' All Versions LizardTech MrSID Images
      End If
      RetVal.Sort()
      Return RetVal
   End Function
   ' --- Has Images
   Public Function HasImages(ByVal CurEdt As Editor) As Boolean
      ' Check if the drawing contains any imaginary
      Return Not RasterImageDef.GetImageDictionary(Application.DocumentManager.MdiActiveDocument.Database).IsNull
   End Function

   ' --- Help
#Region "HelpFile"
   Public Sub SetHelpFile(ByVal CurEdt As Editor, ByVal FilNam As String)
      ' Set the requested help file name
      HlpFil = FilNam
   End Sub
#End Region
   Public Sub SetCommandHelp(ByVal CurEdt As Editor, Optional ByVal TopStr As String = "")
      ' command string (example "XX") called by DS

      ' Hooks the current command called by DS to a help topic
      ' Each time the command is called, hit F1 for contextual help
      ' TopStr Proper topic name so that the correct help page is shown
      If TopStr = "" Then TopStr = CStr(Application.GetSystemVariable("CMDNAMES"))
      acedSetFunHelp("C:" & TopStr, HelpFile, TopStr, 0)
   End Sub
   Public Sub ShowHelp(ByVal CurEdt As Editor, ByVal Topic As String)
      ' Show help for the topic "Topic" on the help file
      ' Assign the proper topic name so that the correct help page is shown

      Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(HelpFile, Topic)
   End Sub
   Private Function HelpFile() As String
      ' Returns back the fully qualified help file
      Dim RetVal As String = ""
      If IsValid(HlpFil) Then
         ' Specialized Help File
         RetVal = My.Application.Info.DirectoryPath & "\" & HlpFil & ".chm"
      ElseIf Not My.Application.Info.DirectoryPath.Contains(".bundle") Then
         ' Traditional Format
         RetVal = My.Application.Info.DirectoryPath & "\ToolPac.chm"
      Else
         ' Application bundle
         RetVal = My.Application.Info.DirectoryPath.Replace("\Windows", "") & "\Help\ToolPac.chm"
      End If
      Return RetVal
   End Function

   ' --- Highlight or UnHighlight
   Public Sub Highlight(ByVal CurEdt As Editor, ByVal PrcLst As List(Of ObjectId))
      ' Listed Objects will be highlighted
      For Each Oid As Object In PrcLst
         DirectCast(Oid.GetObject(OpenMode.ForRead), Entity).Highlight()
      Next
   End Sub
   Public Sub Unhighlight(ByVal CurEdt As Editor, ByVal PrcLst As List(Of ObjectId))
      ' Listed Objects will be unhighlighted
      For Each Oid As Object In PrcLst
         DirectCast(Oid.GetObject(OpenMode.ForRead), Entity).Unhighlight()
      Next
   End Sub

   ' --- Leader Points List
   Public Function VisibleLabels(ByVal ChkLst As List(Of ObjectId)) As List(Of PntLabType)
      ' Collect List Objects from Model that are annotative on the layer in the ChkLst Oid
      ' Returns a list of objects with labels and its location
      Dim LisLab As New List(Of PntLabType)                                                            ' Return collection in sequential order
      Dim LayTbl As LayerTable = CType(ActDbs.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)    ' List of Layers

      ProgressInit(ActEdt, "Scanning Annotations: ", ChkLst.Count)                                     ' Progress bar to show dwg collection
      For Each LabOid As ObjectId In ChkLst                                                            ' Iterate through Each Object Name
         Dim CurEnt As Entity = CType(LabOid.GetObject(OpenMode.ForRead, False), Entity)               ' Object Collected and cast to Entity type

         Dim LayOid As ObjectId = CurEnt.LayerId
         Dim CurLay As LayerTableRecord = CType(LayOid.GetObject(OpenMode.ForRead), LayerTableRecord)
         '  Exclude Frozen Layers
         If Not CurLay.IsFrozen Then                                                                   ' filter out the Frozen layers
            ' Locate and the point symbol if it exists insertion point
            If TypeOf (CurEnt) Is BlockReference Then
               Dim CurBlk As BlockReference = CType(CurEnt, BlockReference)
               If CurBlk.AttributeCollection.Count > 0 Then
                  For Each IlItem As ObjectId In CurBlk.AttributeCollection                             ' Return List
                     Dim IlEnt As AttributeReference = CType(IlItem.GetObject(OpenMode.ForRead), AttributeReference)
                     If IsValid(IlEnt.TextString) Then
                        Dim NewLab As New PntLabType
                        NewLab.PntLoc = IlEnt.Position
                        NewLab.LabStr = IlEnt.TextString
                        LisLab.Add(NewLab)
                     End If
                  Next
               End If

            ElseIf TypeOf (CurEnt) Is Leader Then
               Dim CurLdr As Leader = CType(CurEnt, Leader)            ' Leader type object
               Dim LabOcd As ObjectId = CurLdr.Annotation              ' Object Id of first located object type
               If LabOcd.IsValid Then
                  ' MText definition on the Leader
                  Dim CurTxt As MText = CType(LabOcd.GetObject(OpenMode.ForRead), MText)
                  If IsValid(CurTxt.Text) Then
                     Dim NewLab As New PntLabType
                     NewLab.PntLoc = CurLdr.StartPoint
                     NewLab.LabStr = CurTxt.Text
                     LisLab.Add(NewLab)
                  End If
               End If
            ElseIf TypeOf (CurEnt) Is MLeader Then
               Dim CurLdr As MLeader = CType(CurEnt, MLeader)
               If CurLdr.LeaderLineCount > 0 AndAlso CurLdr.ContentType = ContentType.MTextContent Then
                  Using CurTxt As MText = CurLdr.MText
                     If IsValid(CurTxt.Text) Then
                        Dim NewLab As New PntLabType
                        NewLab.LabStr = CurTxt.Text.Replace(vbCrLf, " ")
                        NewLab.PntLoc = CurLdr.GetFirstVertex(0)
                        LisLab.Add(NewLab)
                     End If
                  End Using
               End If

            ElseIf TypeOf (CurEnt) Is MText Then
               Dim CurTxt As MText = CType(CurEnt, MText)
               If IsValid(CurTxt.Text) Then
                  Dim NewLab As New PntLabType
                  NewLab.PntLoc = SupExtExtents3d.Center(CurTxt.GeometricExtents)
                  NewLab.LabStr = CurTxt.Text
                  LisLab.Add(NewLab)
               End If

            ElseIf TypeOf (CurEnt) Is DBText Then
               Dim CurTxt As DBText = CType(CurEnt, DBText)
               If IsValid(CurTxt.TextString.Trim) Then
                  Dim NewLab As New PntLabType
                  NewLab.PntLoc = SupExtExtents3d.Center(CurTxt.GeometricExtents)
                  NewLab.LabStr = CurTxt.TextString.Trim
                  LisLab.Add(NewLab)
               End If
            End If

         End If
         ProgressBump(ActEdt)
      Next
      ProgressStop(ActEdt)
      Return LisLab
   End Function

   ' --- Load Lisp File
   Public Sub LoadLisp(ByVal FilNam As String)
      ' Load the LISP file using the SendStringToExecute Method
      If IO.File.Exists(FilNam) Then                                                                    ' Load only if the file exists
         Dim Proxy As String = "(load " & Chr(34) & FilNam.Replace("\", "/") & Chr(34) & ")" & vbCr     ' SendStringToExecute Command
         Application.DocumentManager.MdiActiveDocument.SendStringToExecute(Proxy, False, True, False)
      End If
   End Sub
   ' --- Send of Lisp Strings and send for processing
   Public Sub LoadLisp(ByVal LspLst As List(Of String), Optional ByVal IncWrp As Boolean = True)
      ' Write lisp strings to file
      Dim LspFil As String = System.IO.Path.GetTempPath & "tempfile.lsp"                                ' Identify the saved file name
      Using LspTxt As New StreamWriter(LspFil, False, Encoding.Default)

         If IncWrp Then                                                                                 ' Include Autolisp Wrappers
            LspTxt.WriteLine(";")
            LspTxt.WriteLine("; --- You may delete this temporary file !!!")
            LspTxt.WriteLine(";")
            LspTxt.WriteLine("(setq cmdecho (getvar " & Chr(34) & "CMDECHO" & Chr(34) & "))")
            LspTxt.WriteLine("(setvar " & Chr(34) & "CMDECHO" & Chr(34) & " 0)")
            LspTxt.WriteLine("(command " & Chr(34) & "_.UNDO" & Chr(34) & " " & Chr(34) & "_G" & Chr(34) & ")")
         End If

         ' Add Lisp String instructions
         For Each StrItm As String In LspLst                                                            ' Add the lines to process
            LspTxt.WriteLine(StrItm)                                                                    ' Write the Lisp Lines
         Next

         If IncWrp Then                                                                                 ' Include Autolisp Wrappers
            LspTxt.WriteLine("(command " & Chr(34) & "_.UNDO" & Chr(34) & " " & Chr(34) & "_E" & Chr(34) & ")")
            LspTxt.WriteLine("(setvar " & Chr(34) & "CMDECHO" & Chr(34) & " cmdecho)")
            LspTxt.WriteLine("(princ)")
         End If
         LspTxt.Close()                                                                                 ' Close the Text file
      End Using

      ' Send Lisp Settings and Commands to AutoCAD for execution
      Dim Proxy As String = "(load " & Chr(34) & LspFil.Replace("\", "/") & Chr(34) & ")" & vbCr       ' SendStringToExecute Command
      Application.DocumentManager.MdiActiveDocument.SendStringToExecute(Proxy, False, True, False)
   End Sub

   ' --- List Selection ---
   Public Function ListSelect(ByVal CurEdt As Editor, ByVal ShoLst As List(Of String),
                              Optional ByVal ShoPmt As String = "Enter Choice") As PromptIntegerResult
      ' Display list of items and return the selected number
      EchoString(ActEdt, vbLf)                                                                          ' Carriage return
      Dim LinSeq As Integer = 0                                                                         ' Line sequence number
      For Each LetItm As String In ShoLst                                                               ' Get the Stirng
         EchoString(ActEdt, Format(LinSeq + 1, "") & ". " & LetItm)                                     ' Echo the string
         LinSeq += 1                                                                                    ' Add One to line sequence
      Next
      Dim UsrAsk As New PromptIntegerOptions("DS> " & ShoPmt & ":")                                     ' Get User Input
      UsrAsk.AllowZero = False                                                                          ' Does not allow zero input
      UsrAsk.AllowNegative = False                                                                      ' Does not allow negative input
      UsrAsk.DefaultValue = 1                                                                           ' Default Value
      UsrAsk.UseDefaultValue = True                                                                     ' User Default Logic
      Return ActEdt.GetInteger(UsrAsk)                                                                  ' User entry
   End Function

   ' --- Model Objects
   Public Function ModelCount(ByVal CurEdt As Editor) As UInteger
      ' Determine the number of objects in the active model space drawing
      Dim RetVal As UInteger = 0                                                                        ' Default object count
      TransPush(ActEdt)                                                                                 ' Push transaction stack
      Dim MdlSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
      For Each AcdObj As ObjectId In MdlSpc
         RetVal += 1
      Next
      TransPop(ActEdt)                                                                                  ' Release stack Transaction
      Return RetVal
   End Function
   ' --- My document prefix with Docs First
   Public Function Prefix(ByVal CurEdt As Editor) As String
      ' The MYDOCUMENTSPREFIX system variable may not be accurate when the OneDrive User Files option is active
      ' This will force the Documents Path First. ActDoc.Database.Filename is accurate, but not immediately if IniFil was just executed
      ' If IniFil Prefix was just performed, the untitled drawing will have the correct D1 path and modified name later that session
      Dim RetVal As String = ""
      If Application.GetSystemVariable("DWGTITLED") = 1 Then
         RetVal = Application.GetSystemVariable("DWGPREFIX")
      Else
         RetVal = Application.GetSystemVariable("MYDOCUMENTSPREFIX") & "\"
      End If
      Return RetVal
   End Function

   ' --- Product Key ---
   Public Function ProductKeyFull(ByVal CurEdt As Editor) As String
      ' Current application product key
      Return HostApplicationServices.Current.MachineRegistryProductRootKey
   End Function
   ' --- Product Name ---
   Public Function ProductName(ByVal CurEdt As Editor) As String
      ' Current application product name
      Return "AutoCAD"
   End Function
   ' --- Product Code ---
   Public Function ProductCode(ByVal CurEdt As Editor) As Integer
      ' Returns the AutoCAD confirmed variation number - Enterprise, Education, etc.
      Dim PkySer = CStr(Application.GetSystemVariable("_PKSER"))
      Dim RetVal As Integer                              ' Default confirmation code
      Dim KeyVal As Integer = CInt(SupExtStrings.ToInteger(PkySer.Substring(0, 3)))    ' Acquire KeyInteger
      Dim StaVal As Integer = CInt(SupExtStrings.ToInteger(PkySer.Substring(5, 4)))    ' Acquire StartInteger
      Dim EndVal As Integer = CInt(SupExtStrings.ToInteger(PkySer.Substring(9, 4)))    ' Acquire EndInteger

      If StaVal > EndVal Then
         RetVal = StaVal - EndVal + KeyVal
      Else
         RetVal = EndVal - StaVal + KeyVal
      End If
      Return RetVal
   End Function

   ' --- Product Type ---
   Public Enum ProductEnum
      AutoCAD = 1            ' AutoCAD
      BricsCAD = 2           ' BricsCAD Nano, Premier and Platinum
      IntelliCAD = 3         ' IntelliCAD
   End Enum
   Public Function ProductType(ByVal CurEdt As Editor) As ProductEnum
      Return ProductEnum.AutoCAD
   End Function

   ' --- Pick Size ---
   Public Function PickSize(ByVal CurEdt As Editor) As Double
      ' Returns the pixel size within the library
      Return PixelUnits(Application.GetSystemVariable("APERTURE"))                                   ' Pixel Size Point
   End Function

   ' --- Progress Bar ---
#Region "Progress Bar"
   Public Sub ProgressInit(ByVal CurEdt As Editor, ByVal Prompt As String, ByVal CtrQty As Long)
      ' Initiate the progress bare
      AcdPrg = New ProgressMeter
      AcdPrg.Start(Prompt)                                                                          ' Prompt on the status bar
      AcdPrg.SetLimit(CtrQty)                                                                       ' Number of loops
   End Sub
   Public Sub ProgressBump(ByVal CurEdt As Editor)
      ' Increment the next loop of the progress bare
      AcdPrg.MeterProgress()                                                                        ' Bump next progress loop
   End Sub
   Public Sub ProgressStop(ByVal CurEdt As Editor)
      ' Complete the progress of the progress bare
      AcdPrg.Stop()                                                                                 ' Complete
      AcdPrg.Dispose()                                                                              ' Release process
      AcdPrg = Nothing
   End Sub
#End Region

   ' --- Purge ---
   Public Sub PurgeAll(ByVal CurEdt As Editor)
      ' purge all items
      Application.AcadApplication.ActiveDocument.PurgeAll()
   End Sub
   ' --- Redraw ---
   Public Sub Redraw(ByVal CurEdt As Editor, Optional ByVal Name() As Long = Nothing,
      Optional ByVal Mode As Integer = 1)
      ' Redraw the specified ObjectId.  If Null valued is specified, then redraw all
      ' Mode = True: No need to beginning transaction, requires long array directly.
      ' inMode = False: Requires beginning transaction, Transaction need to be ended to update.
      acedRedraw(Name, Mode)
   End Sub
#Region "acedRedraw"
   <DllImport("accore.dll", EntryPoint:="acedRedraw", CallingConvention:=CallingConvention.Cdecl)>
   Private Function acedRedraw(ByVal name() As Long, ByVal mode As Integer) As Integer
   End Function
#End Region

#Region "acedInvoke"
   <DllImport("accore.dll", EntryPoint:="acedInvoke", CallingConvention:=CallingConvention.Cdecl)>
   Private Function acedInvoke(ByVal args As IntPtr, ByRef result As IntPtr) As Integer
   End Function
#End Region

#Region "acedSetFunHelp"
   <DllImport("accore.dll", EntryPoint:="acedSetFunHelp", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl)>
   Private Function acedSetFunHelp(ByVal functionName As String, ByVal helpFile As String, ByVal helpTopic As String, ByVal cmd As Integer) As Integer
   End Function
#End Region

#Region "acedTrans"
   <DllImport("accore.dll", EntryPoint:="acedTrans", CallingConvention:=CallingConvention.Cdecl)>
   Private Function acedTrans(ByVal point() As Double, ByVal fromRb As IntPtr, ByVal toRb As IntPtr, ByVal disp As Integer, ByVal result() As Double) As Integer
   End Function
#End Region

   ' --- Refresh ---
   Public Sub Refresh(ByVal CurEdt As Editor)
      ' Refresh AutoCAD
      Using ActDoc.LockDocument()
         ActDoc.TransactionManager.EnableGraphicsFlush(True)
         Using etm As Transaction = ActDbs.TransactionManager.StartTransaction()
            ActDoc.TransactionManager.QueueForGraphicsFlush()
            ActDoc.TransactionManager.FlushGraphics()
            ActDoc.Editor.UpdateScreen()
            etm.Commit()
         End Using
      End Using
   End Sub

   ' --- Run Command ---
#Region "acedCmdS used in RunCommand"
   <DllImport("accore.dll", EntryPoint:="acedCmdS", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl)>
   Private Function acedCmdS(ByVal bufPtr As IntPtr) As Integer
   End Function
#End Region
   Public Function RunCommand(ByVal ResBuf As ResultBuffer) As Integer
      ' Send through the message buffer
      Return acedCmdS(ResBuf.UnmanagedObject)
   End Function

   ' --- Save ------------------------------------------------
   Public Function Save(ByVal CurEdt As Editor, ByVal DwgNam As String) As Boolean
      Dim RetVal As Boolean = False                                                                     ' Default does not save
      Try
         Dim ExtAcd As Object = Marshal.GetActiveObject(ComAppString(ActEdt))
         ExtAcd.Documents(Path.GetFileName(DwgNam)).Save()
         RetVal = True                                                                                  ' Drawing saved
      Catch Exp As Exception
         RetVal = False
      End Try
      Return RetVal
   End Function
   Public Function SaveAll(ByVal CurEdt As Editor) As Integer
      ' Save all open drawings that have changes and return success if all documents were not opened for read only
      Dim RetVal As Integer = 0                                                                         ' Return value variable
      Dim ActAcd As Object = Marshal.GetActiveObject(ComAppString(ActEdt))                              ' Return Application object
      For Each ExtDwg In ActAcd.Documents                                                               ' Iterate through documents
         If ExtDwg.GetVariable("DwgTitled") = 1 AndAlso ExtDwg.GetVariable("DBMOD") > 0 Then
            ExtDwg.Save
            RetVal += 1                                                                                 ' Add one to document save Qty
         End If
      Next
      ActAcd = Nothing                                                                                  ' release memory
      Return RetVal
   End Function
   ' --- Save Format
   Public Function SaveFormat(ByVal CurEdt As Editor) As String
      Dim RetVal = ""                                                                                   ' Version format
      Select Case Application.Version.Major
         Case 17                                                                                        ' AutoCAD 2007
            RetVal = "2007"
         Case 18                                                                                        ' AutoCAD 2010
            RetVal = "2010"
         Case 19                                                                                        ' AutoCAD 2013
            RetVal = "2013"
         Case 20                                                                                        ' BricsCAD Ghi
            RetVal = "2013"
         Case 21
            RetVal = "2013"
         Case 22                                                                                        ' AutoCAD 2018
            RetVal = "2018"
         Case 23                                                                                        ' AutoCAD 2019
            RetVal = "2018"
      End Select
      Return RetVal
   End Function
   ' --- Save Formats
   Public Function SaveFormats(ByVal CurEdt As Editor) As List(Of String)
      ' Return current available format
      Dim RetVal As New List(Of String)({"2000", "2004", "2007"})                                       ' Result list
      Select Case Application.Version.Major
         Case 18                                                                                        ' AutoCAD 2010
            RetVal.AddRange(New String() {"2010"})
         Case 19                                                                                        ' AutoCAD 2013
            RetVal.AddRange(New String() {"2010", "2013"})
         Case 20                                                                                        ' BricsCAD Ghi
            RetVal.AddRange(New String() {"2010", "2013"})
         Case 21                                                                                        ' AutoCAD 2016-17
            RetVal.AddRange(New String() {"2010", "2013"})
         Case 22                                                                                        ' AutoCAD 2018
            RetVal.AddRange(New String() {"2010", "2013", "2018"})
         Case 23                                                                                        ' AutoCAD 2019
            RetVal.AddRange(New String() {"2010", "2013", "2018"})
      End Select
      Return RetVal
   End Function

   ' --- Send Command to AutoCAD Environment ---
   Public Sub SendCommand(ByVal CurEdt As Editor, ByVal ComStr As String,
                          ByVal ActApp As Boolean, ByVal WrpDoc As Boolean, ByVal CmdEch As Boolean)
      ' Begin the send command process for execution
      Application.DocumentManager.MdiActiveDocument.SendStringToExecute(ComStr, ActApp, WrpDoc, CmdEch)
   End Sub

   ' --- Show Prompt
   Public Sub ShowPrompt(ByVal CurEdt As Editor)
      ' Show the Command prompt
      Utils.PostCommandPrompt()
   End Sub
   ' --- Show Text Screen
   Public Sub ShowTextScreen(ByVal CurEdt As Editor)
      ' Show the Text Screen to the user o conclude processing output
      Utils.ShowHideTextWindow(True)
   End Sub

   ' --- Object Selection
   Public Sub SetSelection(ByVal CurEdt As Editor, ByVal OidLst As List(Of ObjectId))
      ' Send the list of object ids to the implied selection list
      Dim SelSet As SelectionSet = SelectionSet.FromObjectIds(OidLst.ToArray)                           ' Create selectionset
      ActEdt.SetImpliedSelection(SelSet)                                                                ' Dispatch list to selection set
      Dim AcdRes As PromptSelectionResult = ActEdt.GetSelection()                                       ' Update
   End Sub

   ' --- Set Status Bar
   Public Sub SetStatus(ByVal CurEdt As Editor, Optional ByVal StrVal As String = "")
      ' Set the AutoCAD Status bar message, Default to blank
      Application.SetSystemVariable("MODEMACRO", StrVal)                                                ' Update Status Bar to blank or a message
   End Sub

   ' --- Add to Aoutodesk Support Path
   Public Function SupportPathAdd(ByVal CurEdt As Editor, ByVal PthStr As String) As Boolean
      ' Add string path to the autodesk support path list

      Dim RetVal As Boolean = False
      Dim CurPth As String = SupportPath(ActEdt)                                                        ' Current Support Paths
      If Not SupportPaths(ActEdt).Exists(Function(PthItm) String.Equals(PthItm, PthStr, StringComparison.OrdinalIgnoreCase)) Then   ' Compares Case Insensitive, Paths exists, do nothing
         CurPth &= IIf(Not CurPth.EndsWith(";"), ";", "")                                               ' Paths need to be separated by ";"
         CurPth &= PthStr                                                                               ' Add the path location
         Application.Preferences.Files.SupportPath = CurPth                                              ' Write the path string
         RetVal = True                                                                                  ' String added
      Else
         RetVal = True                                                                                  ' String exists
      End If

      Return RetVal
   End Function

   ' --- Support Path
   Public Function SupportPath(ByVal CurEdt As Editor) As String
      ' Retrieve the Autodesk Support Path String
      Dim RetVal As String = Application.Preferences.Files.SupportPath                                 ' Get the path string
      While RetVal.EndsWith(";")
         RetVal = RetVal.Substring(0, RetVal.Length - 1)                                                ' Remove the trailing ";"
      End While
      Return RetVal
   End Function
   ' --- Support Path String List
   Public Function SupportPaths(ByVal CurEdt As Editor) As List(Of String)
      Return New List(Of String)(SupportPath(CurEdt).Split(";"))
   End Function

   ' --- Text Size
   Public Function TextSize(ByVal CurEdt As Editor) As Double
      ' Returns the Textsize
      Return Application.GetSystemVariable("TEXTSIZE")                                             ' TextSize
   End Function

   ' --- Titled
   Public Function Titled(ByVal CurEdt As Editor) As Boolean
      ' Returns if the document is titled (has been saved)
      Dim RetVal As Boolean = False                                                                ' Drawing has not been saved
      If Application.GetSystemVariable("DWGTITLED") = 1 Then RetVal = True
      Return RetVal
   End Function

   ' --- Transaction Services
#Region "Transaction Services"
   Public Sub TransCommit(ByVal CurEdt As Editor)
      ' Commit the transaction
      If NewTrn Then UseTrn.Commit()
   End Sub
   Public Sub TransPush(ByVal CurEdt As Editor)
      ' Starting a new transaction to complete a task with all the changes
      ' and not to have changes commited there may be an explicit commit
      Dim CurDbs As Database = Application.DocumentManager.MdiActiveDocument.Database                        ' Current Database
      UseTrn = CurDbs.TransactionManager.TopTransaction

      ' use currently running transaction, unless one does not exist
      If UseTrn Is Nothing Then
         UseTrn = CurDbs.TransactionManager.StartTransaction()
         NewTrn = True
      End If
   End Sub
   Public Sub TransPop(ByVal CurEdt As Editor)
      ' Release the temporary transaction after all activities were performed.
      ' dispose of this transaction if being instance was for goal related process change
      If NewTrn Then
         UseTrn.Dispose()
         UseTrn = Nothing
      End If
      NewTrn = False
   End Sub
#End Region

   ' --- Transform
   Public Function TransPaperToModel(ByVal CurEdt As Editor, ByVal PapPnt As Point3d) As Point3d
      ' Convert an X and Y coordinate from Paper to Model Space format
      Dim FrmWlt As ResultBuffer = New ResultBuffer(New TypedValue(5003, 3))                         ' Paper Space DCS
      Dim FrmUlt As ResultBuffer = New ResultBuffer(New TypedValue(5003, 2))                         ' Display Coordinate System
      Dim FrmDlt As ResultBuffer = New ResultBuffer(New TypedValue(5003, 0))                         ' WCS
      Dim CovArr(2) As Double

      CovArr(0) = PapPnt.X
      CovArr(1) = PapPnt.Y
      acedTrans(CovArr, FrmWlt.UnmanagedObject, FrmUlt.UnmanagedObject, 0, CovArr)                   ' Convert PSDCS to DCS
      acedTrans(CovArr, FrmUlt.UnmanagedObject, FrmDlt.UnmanagedObject, 0, CovArr)                   ' Convert DCS to WCS
      FrmWlt.Dispose()
      FrmUlt.Dispose()
      FrmDlt.Dispose()

      Return New Point3d(CovArr(0), CovArr(1), 0)
   End Function
   Public Function ConvertUCS2WCS(ByVal CurEdt As Editor, ByVal CnvPnt As Point3d) As Point3d
      ' Convert the User Coordinates to the World Coordinates using the current UCS
      ' CnvPnt Vector position in the UCS
      Dim TmpPnt As Point3d
      TmpPnt = CnvPnt.TransformBy(CurEdt.CurrentUserCoordinateSystem)
      Return TmpPnt
   End Function
   Public Function ConvertWCS2UCS(ByVal CurEdt As Editor, ByVal CnvPnt As Point3d) As Point3d
      ' Convert the World Coordinates to the UserCoordinates using the current UCS
      ' CnvPnt Vector position in the WCS
      Dim TmpPnt As Point3d
      TmpPnt = CnvPnt.TransformBy(CurEdt.CurrentUserCoordinateSystem.Inverse())
      Return TmpPnt
   End Function

   ' --- Units ------------------------------------------------------
   Public Function Units(ByVal CurEdt As Editor) As Integer
      ' Return the drawing units
      Return SupExtStrings.ToInteger(Application.GetSystemVariable("INSUNITS").ToString)
   End Function

   ' --- Valid Name ------------------------------------------------
   Public Function ValidName(ByVal CurEdt As Editor, ByVal ChkNam As String) As Boolean
      ' The characters < > / \ " ; : ? * | , = ` are invalid
      ' ChkNam    Word to check for invalid characters

      Dim RetVal As Boolean = True
      Dim ResLst As New List(Of String)({"\", "<", ">", "/", "?", ChrW(&H22), ":", ";", "*", "|", ",", "=", "`"})
      For Each ChrStr As String In ResLst
         If ChkNam.Contains(ChrStr) Then
            RetVal = False
            Exit For
         End If
      Next
      Return RetVal
   End Function

   ' --- Version ------------------------------------------------
   Public Function VersionTrue(ByVal CurEdt As Editor) As Version
      Return Application.Version                                                                     ' Specific CAD Version
   End Function
   Public Function VersionNum(ByVal CurEdt As Editor) As Single
      Dim RetVal As Single = 0.0
      Dim VerNum As Version = Application.Version
      Dim VerVal As Single = CType(VerNum.Major, Single)
      Dim VerSub As Single = CType(VerNum.Minor * 0.1, Single)
      RetVal = VerVal + VerSub
      Return SupExtStrings.ToSingle(RetVal.ToString("0.0"))
   End Function

   ' --- Acad Rectangle ---
   Public Function WindowsRect(ByVal CurEdt As Editor) As Drawing.Rectangle
      ' Get the rectangle of the Acad Editor
      Dim IniPos As Integer = CInt(Application.MainWindow.DeviceIndependentLocation.Y)
      Dim IniSta As Integer = CInt(Application.MainWindow.DeviceIndependentLocation.X)
      Dim IniWid As Integer = CInt(Application.MainWindow.DeviceIndependentSize.Width)
      Dim IniHig As Integer = CInt(Application.MainWindow.DeviceIndependentSize.Height)
      Return New Drawing.Rectangle(IniSta, IniPos, IniWid, IniHig)
   End Function

   ' --- Zoom Combined Zoom Services
   Public Sub ZoomAll(ByVal CurEdt As Editor)
      ' Zoom the current window to all objects in the drawing
      Application.AcadApplication.ZoomAll()
   End Sub
   Public Sub ZoomCenter(ByVal CurEdt As Editor, ByVal CenPnt As Point3d, Optional ByVal SclFac As Double = 0)
      ' Zoom to Window at the proper location and view height
      If SclFac = 0 Then SclFac = CType(Application.GetSystemVariable("VIEWSIZE"), Double)
      Application.AcadApplication.ZoomCenter(New Double() {CenPnt.X, CenPnt.Y, 0}, SclFac)
   End Sub
   Public Sub ZoomExtents(ByVal CurEdt As Editor)
      ' Zoom the current window to the limits
      Application.AcadApplication.ZoomExtents()
   End Sub
   Public Sub ZoomWindow(ByVal CurEdt As Editor, ByVal CorPt1 As Point3d, ByVal CorPt2 As Point3d, Optional ByVal PadPer As Single = 0)
      ' Zoom the current Window without regeneration
      Dim XMin As Double = CorPt1.X - ((CorPt2.X - CorPt1.X) * PadPer)
      Dim YMin As Double = CorPt1.Y - ((CorPt2.Y - CorPt1.Y) * PadPer)
      Dim XMax As Double = CorPt2.X + ((CorPt2.X - CorPt1.X) * PadPer)
      Dim YMax As Double = CorPt2.Y + ((CorPt2.Y - CorPt1.Y) * PadPer)
      Application.AcadApplication.ZoomWindow(New Double() {XMin, YMin, 0}, New Double() {XMax, YMax, 0})
   End Sub

#Region " Private Services to Module"
   ' Drawing units of a number of screen pixels
   Private Function PixelUnits(ByVal NumPix As Integer) As Double
      Dim SizScr As Autodesk.AutoCAD.Geometry.Point2d = CType(Application.GetSystemVariable("SCREENSIZE"), Autodesk.AutoCAD.Geometry.Point2d)    ' Screen Size
      Dim FacPix As Double = Application.GetSystemVariable("VIEWSIZE")                               ' Screen Height
      Return FacPix / SizScr.Y * NumPix
   End Function
#End Region

End Module
