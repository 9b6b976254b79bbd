' Wraps the active BricsCAD session for the rest of the program. It offers shortcuts to the active
' document, editor, database, transaction and spaces, readers for system variables, and operations
' on documents, layouts, xrefs, saving and zooming. It also searches files along the support path
' and draws temporary on-screen markers. Markers are added as transients, tracked in the shared
' MrkCol collection and removed together by DrawClear. Drawing files can be read without opening
' them: DwgVersSig and DwgKeyVers turn the header signature into a release number, which
' DwgPropDirect and DwgThumbImage use to pick a parsing layout, with FitsStream guarding each
' offset taken from the file. The transaction slot, progress meter and help file name are
' module-wide, so paired calls such as TransPush/TransPop and ProgressInit/ProgressStop must run
' in order.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Reflection

Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.GraphicsInterface
Imports Teigha.ApplicationServices

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Application = Bricscad.ApplicationServices.Application

Public Module SupExtEditor
    '-----------------------------------------------------------------------------------------------------
    Enum ProductEnum
        AutoCAD = 1
        BricsCAD = 2
        IntelliCAD = 3
    End Enum
    '-----------------------------------------------------------------------------------------------------
    'Structure definitions
    '-----------------------------------------------------------------------------------------------------
    Structure PntLabType
        Dim PntLoc As Point3d
        Dim LabStr As String
    End Structure
    '-----------------------------------------------------------------------------------------------------
    Structure DsProps
        Dim Title As String
        Dim Subject As String
        Dim Author As String
        Dim Keywords As String
        Dim Comments As String
        Dim LastSavedBy As String
        Dim RevisionNumber As String
        Dim TotalEditingTime As String
        ''' <summary>
        ''' Created and Modified hold DateTime.ToString results. They are converted to local time on
        ''' the locator path of DwgPropDirect and kept as stored on the cookie-scan path.
        ''' </summary>
        Dim Created As String
        Dim Modified As String
        Dim HyperlinkBase As String
        Dim Custom() As String
    End Structure
    '-----------------------------------------------------------------------------------------------------
    Private Structure DwgVersData
        Dim VerInt As Integer, VerStr As String
    End Structure
    '-----------------------------------------------------------------------------------------------------
    'Ads commands
    '-----------------------------------------------------------------------------------------------------
    <DllImport("brx19.dll", EntryPoint:="acedSetFunHelp", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl)>
    Private Function acedSetFunHelp(ByVal functionName As String, ByVal helpFile As String, ByVal helpTopic As String, ByVal cmd As Integer) As Integer
    End Function

    <DllImport("brx19.dll", EntryPoint:="acedInvoke", CallingConvention:=CallingConvention.Cdecl)>
    Private Function acedInvoke(ByVal args As IntPtr, ByRef result As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Native command call used by RunCommand. It receives the unmanaged pointer of a ResultBuffer,
    ''' so the managed buffer must stay alive until the call returns.
    ''' </summary>
    <DllImport("brx19.dll", EntryPoint:="acedCmd", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl, BestFitMapping:=True)>
    Private Function acedCmd(ByVal BufPtr As IntPtr) As Integer
    End Function

    <DllImport("brx19.dll", EntryPoint:="acedTrans", CallingConvention:=CallingConvention.Cdecl)>
    Private Function acedTrans(ByVal point() As Double, ByVal fromRb As IntPtr, ByVal toRb As IntPtr, ByVal disp As Integer, ByVal result() As Double) As Integer
    End Function

    ''' <summary>
    ''' Native redraw used by Redraw. The entity name is passed as an array of Long together with an
    ''' integer mode.
    ''' </summary>
    <DllImport("brx19.dll", EntryPoint:="acedRedraw", CallingConvention:=CallingConvention.Cdecl)>
    Private Function acedRedraw(ByVal name() As Long, ByVal mode As Integer) As Integer
    End Function
    '-----------------------------------------------------------------------------------------------------
    Private UsrInt As EditorUserInteraction
    ''' <summary>
    ''' The single progress meter behind ProgressInit, ProgressBump and ProgressStop. Init replaces
    ''' it and Stop disposes it and sets it to Nothing, so a Bump after Stop and before the next
    ''' Init fails on Nothing.
    ''' </summary>
    Private AcdPrg As ProgressMeter
    ''' <summary>
    ''' Help file base name, without folder or extension, set by SetHelpFile. While it is empty,
    ''' HelpFile falls back to ToolPac.chm.
    ''' </summary>
    Private HlpFil As String = ""
    '-----------------------------------------------------------------------------------------------------
    Private MrkCol As DBObjectCollection = New DBObjectCollection
    '-----------------------------------------------------------------------------------------------------
    Private UseTrn As Transaction = Nothing
    ''' <summary>
    ''' Records whether TransPush started UseTrn itself. Only in that case do TransCommit and
    ''' TransPop act on it, so a transaction that was already open is left to its owner. The slot is
    ''' shared by all callers.
    ''' </summary>
    Private NewTrn As Boolean = False
    ''' <summary>
    ''' Reference point for DragMoveCallback; each sampled displacement is measured from it.
    ''' </summary>
    Private NewLoc As Point3d = Point3d.Origin
    '-----------------------------------------------------------------------------------------------------
    Public Function ActEdt() As Editor
        ' These accessors all read MdiActiveDocument. With no document open that property is
        ' Nothing, so the member access throws.
        Return Application.DocumentManager.MdiActiveDocument.Editor
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ActDoc() As Document
        Return Application.DocumentManager.MdiActiveDocument
    End Function
    '---------------------------------------------------------------------------------------------
    Public Function ActSig() As String
        ' Returns the database FingerprintGuid as text, the same value DwgGuid returns.
        Return Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
    End Function
    '---------------------------------------------------------------------------------------------
    Public Function ActMod() As BlockTableRecord
        ' ObjectId.GetObject opens through the current top transaction, so the caller must have
        ' one open. The block is opened ForWrite so entities can be appended at once.
        Dim CurBlk As ObjectId = SymbolUtilityServices.GetBlockModelSpaceId(ActDbs)
        Return CurBlk.GetObject(OpenMode.ForWrite)
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ActSpc() As BlockTableRecord
        ' CurrentSpaceId is model space or the active layout's paper block, depending on where the
        ' user works. DragCopy appends its clones here, and each call reopens the record.
        Dim CurBlk As ObjectId = ActDbs.CurrentSpaceId
        Return CurBlk.GetObject(OpenMode.ForWrite)
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ActTrn() As Transaction
        ' Returns Nothing when no transaction is open. Callers such as DragCopy use the result
        ' without a check, so they need an enclosing transaction.
        Return Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ActiveColor() As Long
        ' Converts the CECOLOR text to an index with SupExtColorAcd.String2Index.
        Return SupExtColorAcd.String2Index(Application.GetSystemVariable("CECOLOR"))
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ActiveLayer() As String
        ' CLAYER holds the name of the current layer.
        Return Application.GetSystemVariable("CLAYER")
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function PapSpc() As Teigha.DatabaseServices.BlockTableRecord
        ' Same rule as ActMod: it needs an open transaction and returns the record opened
        ' ForWrite.
        Dim PapId As ObjectId = SymbolUtilityServices.GetBlockPaperSpaceId(ActDbs)
        Return PapId.GetObject(OpenMode.ForWrite)
    End Function

    '-----------------------------------------------------------------------------------------------------
    Public Function Activate(CurEdt As Editor, DwgNam As String) As Boolean
        'Change active document
        Dim DocEnu As System.Collections.IEnumerator
        ' Walks every open document and compares the whole Document.Name with DwgNam, ignoring
        ' case. The first match becomes active. With no match it returns False and leaves the
        ' active document as it was.
        Dim DocObj As Document, Success As Boolean = False
        Dim DocMgr As DocumentCollection = Application.DocumentManager
        DocEnu = DocMgr.GetEnumerator
        While DocEnu.MoveNext
            DocObj = CType(DocEnu.Current, Document)
            If DocObj.Name.ToUpper = DwgNam.ToUpper Then
                Application.DocumentManager.MdiActiveDocument = DocObj
                Success = True
                Exit While
            End If
        End While
        Return Success
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function Attach(CurEdt As Editor, DwgNam As String) As Boolean
        ' The xref block is named after the file name without its extension; "Site.dwg" in any
        ' folder becomes "Site". The reference is inserted at the origin of the current space.
        Dim FulPth As String = DwgNam, DwgNtr As String = Path.GetFileNameWithoutExtension(DwgNam), Succes As Boolean = False
        Dim CurDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using CurTrn As Transaction = CurDbs.TransactionManager.StartTransaction
            'Insert xref
            Try
                ' Each step can throw a Teigha exception, for example when the file cannot be
                ' attached. The catch below then leaves Succes False.
                Dim BlkTbl As BlockTableRecord = CType(CurTrn.GetObject(CurDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim BlkRef As New BlockReference(New Point3d(0, 0, 0), CurDbs.AttachXref(FulPth, DwgNtr))
                BlkTbl.AppendEntity(BlkRef)
                CurTrn.AddNewlyCreatedDBObject(BlkRef, True)
                Succes = True
            Catch excpt As Teigha.Runtime.Exception
            End Try
            ' Commit runs in both outcomes. After a failure nothing was appended, so committing
            ' only closes the transaction.
            CurTrn.Commit()
        End Using
        Return Succes
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function BlockSpace(CurEdt As Editor) As String
        ' REFEDITNAME holds the name of the reference being edited in place and is empty
        ' otherwise.
        Return Application.GetSystemVariable("REFEDITNAME")
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function BackColor(CurEdt As Editor) As System.Drawing.Color
        Dim ColInd As Short, NewCol As Teigha.Colors.Color, RetVal As System.Drawing.Color = System.Drawing.Color.White
        ' BKGCOLOR is read as an ACI index and turned into a System.Drawing color through the
        ' Teigha color object.
        ColInd = Application.GetSystemVariable("BKGCOLOR")
        NewCol = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, ColInd)
        RetVal = NewCol.ColorValue
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function BitDepth(CurEdt As Editor) As Short
        ' Pointer size in bytes times 8: a 64-bit process gives 8 × 8 = 64, a 32-bit process gives
        ' 32.
        Return Marshal.SizeOf(GetType(IntPtr)) * 8
    End Function
    '-----------------------------------------------------------------------------------------------------
    <System.Runtime.CompilerServices.Extension> Public Function Caption(CurEdt As Editor) As String
        Return Application.MainWindow.Text
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function Center(CurEdt As Editor) As Point3d
        ' VIEWCTR is the centre of the current view; CurrWindow builds the view rectangle around
        ' it.
        Return DirectCast(Application.GetSystemVariable("VIEWCTR"), Point3d)
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ComAppString(CurEdt As Editor) As String
        ' ProgID that Save and SaveAll pass to Marshal.GetActiveObject to reach the running
        ' application over COM.
        Return "BricscadApp.AcadApplication"
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function CurrExtents(CurEdt As Editor) As Extents3d
        ' The box is seeded with the first corner rather than left at its default, so the origin
        ' is not pulled in. It then grows over all four corners from CurrWindow, which always
        ' returns four points.
        Dim WinPnt As List(Of Point3d) = CurrWindow(ActEdt)
        Dim RetVal As New Extents3d(WinPnt(0), WinPnt(0))
        Dim WrkPnt As Point3d
        For Each WrkPnt In WinPnt
            RetVal.AddPoint(WrkPnt)
        Next
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function CurrWindow(CurEdt As Editor) As List(Of Point3d)
        ' Builds the visible view rectangle from VIEWCTR and VIEWSIZE, the view height in drawing
        ' units. The width comes from the screen's aspect ratio.
        Dim Working As Point3d = Application.GetSystemVariable("VIEWCTR"), Height As Double =
            Application.GetSystemVariable("VIEWSIZE"), ScnSiz As Point2d
        Dim Wndth As Double
        Dim ChkVer As System.Version = VersionTrue(ActEdt)
        Dim Comp2 As New Version(19, 2, 7)
        ' Below version 19.2.7, SCREENSIZE arrives as a Point3d and is flattened; later versions
        ' return a Point2d directly. PixelUnits applies the same test.
        If ChkVer.CompareTo(Comp2) < 0 Then
            Dim scrpt As Point3d = Application.GetSystemVariable("SCREENSIZE")
            ScnSiz = SupExtPoint3d.To2D(scrpt)
        Else
            ScnSiz = Application.GetSystemVariable("SCREENSIZE")
        End If
        ' Example: VIEWSIZE 100 on a 1600×800 pixel screen gives a width of 100 × 2 = 200.
        Wndth = Height * (ScnSiz.X / ScnSiz.Y)
        '
        Dim RetVal As New List(Of Point3d)
        ' Corners are added lower-left, upper-left, upper-right, lower-right, all at Z 0. With
        ' centre (50,50), height 100 and width 200 they are (-50,0), (-50,100), (150,100) and
        ' (150,0).
        RetVal.Add(New Point3d(Working.X - (Wndth * 0.5), Working.Y - (Height * 0.5), 0))
        RetVal.Add(New Point3d(Working.X - (Wndth * 0.5), Working.Y + (Height * 0.5), 0))
        RetVal.Add(New Point3d(Working.X + (Wndth * 0.5), Working.Y + (Height * 0.5), 0))
        RetVal.Add(New Point3d(Working.X + (Wndth * 0.5), Working.Y - (Height * 0.5), 0))
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DarkTheme(CurEdt As Editor) As Boolean
        Dim RetVal As Boolean = False
        ' Before release 20 it always returns False. From release 20 on, a COLORTHEME of 0 is
        ' reported as dark.
        If SupGenSystem.ToSingle(Application.Version) >= 20.0 Then
            RetVal = IIf(Application.GetSystemVariable("COLORTHEME") = 0, True, False)
        End If
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DocumentCount(CurEdt As Editor) As Integer
        Return Application.DocumentManager.Count
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function Decimals(CurEdt As Editor) As Integer
        ' LUPREC is the number of decimal places shown for linear units.
        Return Application.GetSystemVariable("LUPREC")
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function Documents(CurEdt As Editor) As List(Of String)
        ' Lists every open document's Name in the order of the document collection.
        Dim RetVal As New List(Of String), CurDoc As Document, CurDcs As DocumentCollection
        CurDcs = Application.DocumentManager
        For Each CurDoc In CurDcs
            RetVal.Add(CurDoc.Name)
        Next
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DragCopy(CurEdt As Editor, SelSet As SelectionSet, BasPnt As Point3d) As List(Of ObjectId)
        ' Copies each selected entity by the vector from BasPnt to a picked point and returns the
        ' new ids, or an empty list if the pick is cancelled. The caller must hold an open
        ' transaction, because the clones are added through ActTrn and ActSpc.
        Dim RetVal As New List(Of ObjectId)
        '
        Dim JigOpt As PromptPointOptions
        Dim JigRes As PromptPointResult
        JigOpt = New PromptPointOptions(vbCrLf & "DS> Copy Location:")
        JigRes = ActEdt.GetPoint(JigOpt)
        'Modify entities
        If JigRes.Status = PromptStatus.OK Then
            Dim VecTor As Vector3d = BasPnt.GetVectorTo(JigRes.Value)
            Dim NewEnt As Entity, CurEnt As Entity, NxtEnt As ObjectId, Trnfrm As Matrix3d = Matrix3d.Displacement(VecTor)
            Dim SelIds As ObjectId() = SelSet.GetObjectIds()
            For Each NxtEnt In SelIds
                CurEnt = NxtEnt.GetObject(OpenMode.ForRead)
                ' The clone is appended and registered with the transaction before TransformBy, so
                ' it is a database-resident entity when it is moved.
                NewEnt = CType(CurEnt.Clone(), Entity)
                ActSpc.AppendEntity(NewEnt)
                ActTrn.AddNewlyCreatedDBObject(NewEnt, True)
                NewEnt.TransformBy(Trnfrm)
                RetVal.Add(NewEnt.ObjectId)
            Next
        End If
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    <System.Runtime.CompilerServices.Extension> Public Function DragMove(CurEdt As Editor, SelSet As SelectionSet, BasPnt As Point3d) As Boolean
        '
        Dim JigOpt As PromptPointOptions
        Dim JigRes As PromptPointResult
        Dim RetVal As Boolean = False
        JigOpt = New PromptPointOptions(vbCrLf & "DS> New Location:")
        ' Setting a base point makes the prompt draw a rubber band from BasPnt while the user
        ' picks.
        JigOpt.UseBasePoint = True
        JigOpt.BasePoint = BasPnt
        JigRes = ActEdt.GetPoint(JigOpt)
        'Modify entities
        If JigRes.Status = PromptStatus.OK Then
            Dim VecTor As Vector3d = BasPnt.GetVectorTo(JigRes.Value)
            Dim CurEnt As Entity, NxtEnt As ObjectId
            Dim SelIds As ObjectId() = SelSet.GetObjectIds()
            For Each NxtEnt In SelIds
                ' Each entity is opened ForWrite and moved in place, which needs an open
                ' transaction. The result is True only when a point was picked, whatever the
                ' selection held.
                CurEnt = NxtEnt.GetObject(OpenMode.ForWrite)
                CurEnt.TransformBy(Matrix3d.Displacement(VecTor))
            Next
            RetVal = True
        End If
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Private Function DragMoveCallback(TmpPnt As Point3d, ByRef TmpMat As Matrix3d) As SamplerStatus
        ' Jig sampler: returns NoChange when the sample equals NewLoc; otherwise it returns the
        ' displacement from NewLoc to the sampled point.
        If NewLoc = TmpPnt Then Return SamplerStatus.NoChange
        TmpMat = Matrix3d.Displacement(NewLoc.GetVectorTo(TmpPnt))
        Return SamplerStatus.OK
    End Function

    ''' <summary>
    ''' Every marker goes through here. Keeping it in MrkCol lets DrawClear later erase and dispose
    ''' it; a marker not tracked here would stay on screen.
    ''' </summary>
    Public Sub DrawAdd(ByVal CurEdt As Editor, ByRef DrwEnt As Entity)
        'Add entities to marker collection
        MrkCol.Add(DrwEnt)
        ' DirectShortTerm transients are shown without being added to the drawing database.
        TransientManager.CurrentTransientManager.AddTransient(DrwEnt, TransientDrawingMode.DirectShortTerm, 0, New IntegerCollection())
        ActEdt.UpdateScreen()
    End Sub
    Public Sub DrawArrow(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ForAzi As Double, NumPix As Integer)
        ' ColPnt is the marker size in drawing units for NumPix screen pixels, so markers keep the
        ' same on-screen size at any zoom.
        Dim PntLst As New List(Of Point3d), ColPnt As Double = PixelUnits(NumPix)
        ' The lead point lies one marker unit from MrkPnt along ForAzi. The two side points are
        ' derived from it and MrkPnt by SupExtPoint3d.PointLeft and PointRight, using 1.5 and 0.5
        ' units.
        PntLst.Add(SupExtPoint3d.PointPolar(MrkPnt, ForAzi, ColPnt * 1.0))              'Lead point
        PntLst.Add(SupExtPoint3d.PointLeft(PntLst(0), MrkPnt, ColPnt * 1.5, ColPnt * 0.5))
        PntLst.Add(SupExtPoint3d.PointRight(PntLst(0), MrkPnt, ColPnt * 1.5, ColPnt * 0.5))
        ' A Solid with its fourth point equal to the first fills a triangle.
        Dim ArwSol As New Teigha.DatabaseServices.Solid(PntLst(0), PntLst(1), PntLst(2), PntLst(0))
        ArwSol.ColorIndex = 4                                                                           'Color Blue
        DrawAdd(ActEdt, ArwSol)

        ' The white closed polyline over the same three points draws an outline around the filled
        ' head.
        Dim ArwPly As New Teigha.DatabaseServices.Polyline
        ArwPly.ColorIndex = 7                                                                           'Color White
        For IdxVtx = 0 To PntLst.Count - 1
            ArwPly.AddVertexAt(IdxVtx, SupExtPoint3d.To2D(PntLst(IdxVtx)), 0, 0, 0)
        Next
        ArwPly.Closed = True
        DrawAdd(ActEdt, ArwPly)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub DrawCircle(CurEdt As Editor, CenPnt As Point3d, RadDis As Double, Optional DrwCol As Integer = 7)
        'Circle
        Dim DscCir As New Circle(CenPnt, New Vector3d(0, 0, 1), RadDis)
        DscCir.ColorIndex = DrwCol                                                               'Color
        DrawAdd(ActEdt, DscCir)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub DrawClear(ByVal CurEdt As Editor)
        Dim CurEnt As DBObject
        ' Each marker is erased from the transient manager before it is disposed. The collection
        ' is then replaced, so later DrawAdd calls start empty and DrawCount returns 0.
        If MrkCol.Count > 0 Then                                                                'May have reentrancy issue with transient (so put conditional)
            For Each CurEnt In MrkCol
                TransientManager.CurrentTransientManager.EraseTransient(CType(CurEnt, Teigha.GraphicsInterface.Drawable), New IntegerCollection())
                CurEnt.Dispose()
            Next
            MrkCol.Dispose()
            MrkCol = New DBObjectCollection
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Function DrawCount(CurEdt As Editor) As Integer
        ' Number of markers currently tracked; this is a count of entities, not of calls, since
        ' one DrawArrow adds two.
        Return MrkCol.Count
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Sub DrawDot(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, NumPix As Integer)
        ' Draws a filled dot with a white rim. Example: NumPix 16 at 0.125 units per pixel gives
        ' ColPnt 2, so the disc and the rim circle both have radius 1.
        Dim ColPnt As Double = PixelUnits(NumPix)
        Dim CirPnt As New Teigha.DatabaseServices.Polyline
        CirPnt.ColorIndex = 4                                                                           'Color Blue
        ' Two vertices with bulge 1 make two half circles of radius 0.25·ColPnt. With width
        ' 0.5·ColPnt the band covers from the centre out to 0.5·ColPnt, which gives a solid disc.
        CirPnt.AddVertexAt(0, New Point2d(MrkPnt.X - ColPnt * 0.25, MrkPnt.Y), 1, ColPnt * 0.5, ColPnt * 0.5)
        CirPnt.AddVertexAt(1, New Point2d(MrkPnt.X + ColPnt * 0.25, MrkPnt.Y), 1, ColPnt * 0.5, ColPnt * 0.5)
        ' Elevation lifts the polyline to the marker's Z; the rim circle takes its Z from its
        ' centre point.
        CirPnt.Elevation = MrkPnt.Z
        CirPnt.Closed = True
        DrawAdd(ActEdt, CirPnt)

        Dim DscCir As New Teigha.DatabaseServices.Circle(MrkPnt, New Vector3d(0, 0, 1), ColPnt * 0.5)
        DscCir.ColorIndex = 7                                                                       'Color White
        DrawAdd(ActEdt, DscCir)
    End Sub
    Public Sub DrawLine(CurEdt As Editor, BegPnt As Point3d, EndPnt As Point3d, Optional DrwCol As Integer = 7)
        Dim NxtLin As New Teigha.DatabaseServices.Line(BegPnt, EndPnt)
        NxtLin.ColorIndex = DrwCol                                                               'Color
        DrawAdd(ActEdt, NxtLin)
    End Sub
    Public Sub DrawLines(CurEdt As Editor, PntLst As List(Of Point3d), Optional DrwCol As Integer = 7)
        ' Joins consecutive points, so N points give N-1 lines. A list with fewer than two points
        ' draws nothing.
        For IdxPnt = 0 To PntLst.Count - 1
            If IdxPnt > 0 Then
                Dim NxtLin As New Teigha.DatabaseServices.Line(PntLst(IdxPnt - 1), PntLst(IdxPnt))
                NxtLin.ColorIndex = DrwCol                                                      'Color
                DrawAdd(ActEdt, NxtLin)
            End If
        Next
    End Sub
    Public Sub DrawPlus(CurEdt As Editor, MrkPnt As Point3d, NumPix As Integer)
        ' Two blue arms, each ColPnt long, centred on MrkPnt. Z is forced to 0 whatever the
        ' marker's elevation.
        Dim ColPnt As Double = PixelUnits(NumPix)
        'Drawing symbol
        Dim StpBsv As New Teigha.DatabaseServices.Line()
        StpBsv.StartPoint = New Point3d(MrkPnt.X - (ColPnt * 0.5), MrkPnt.Y, 0)                          'Point 1
        StpBsv.EndPoint = New Point3d(MrkPnt.X + (ColPnt * 0.5), MrkPnt.Y, 0)                            'Point 2
        StpBsv.ColorIndex = 4                                                                           'Color Blue
        DrawAdd(ActEdt, StpBsv)

        Dim StpRsv As New Teigha.DatabaseServices.Line()
        StpRsv.StartPoint = New Point3d(MrkPnt.X, MrkPnt.Y - (ColPnt * 0.5), 0)                          'Point 1
        StpRsv.EndPoint = New Point3d(MrkPnt.X, MrkPnt.Y + (ColPnt * 0.5), 0)                            'Point 2
        StpRsv.ColorIndex = 4                                                                           'Color Blue
        DrawAdd(ActEdt, StpRsv)
    End Sub
    Public Sub DrawPointer(ByVal CurEdt As Editor, ByVal MrkPnt As Point3d, ForAzi As Double, NumPix As Integer)
        ' Shows a position and a direction: a filled dot, an arrow head two marker units out along
        ' ForAzi, a white outline joining them, and a tiny white circle at the exact point.
        Dim ColPnt As Double = PixelUnits(NumPix)
        'Circle at origin
        Dim CirPnt As New Teigha.DatabaseServices.Polyline
        CirPnt.ColorIndex = 4                                                                           'Color Blue
        CirPnt.AddVertexAt(0, New Point2d(MrkPnt.X - ColPnt * 0.25, MrkPnt.Y), 1, ColPnt * 0.5, ColPnt * 0.5)
        CirPnt.AddVertexAt(1, New Point2d(MrkPnt.X + ColPnt * 0.25, MrkPnt.Y), 1, ColPnt * 0.5, ColPnt * 0.5)
        CirPnt.Closed = True
        DrawAdd(ActEdt, CirPnt)

        'Arrow indicating direction
        Dim PntLst As New List(Of Point3d)      'Start point, left point, right point
        ' The lead point is twice as far out as in DrawArrow; the side points use a depth of 1.95
        ' units, so the head sits near the tip.
        PntLst.Add(SupExtPoint3d.PointPolar(MrkPnt, ForAzi, ColPnt * 2.0))
        PntLst.Add(SupExtPoint3d.PointLeft(PntLst(0), MrkPnt, ColPnt * 1.95, ColPnt * 0.5))
        PntLst.Add(SupExtPoint3d.PointRight(PntLst(0), MrkPnt, ColPnt * 1.95, ColPnt * 0.5))
        Dim ArwSol As New Teigha.DatabaseServices.Solid(PntLst(0), PntLst(1), PntLst(2), PntLst(0))
        ArwSol.ColorIndex = 4                                                                           'Color Blue
        DrawAdd(ActEdt, ArwSol)

        'Arc behind
        Dim StpAng As Double = SupGenMath.Azimuth2Math(ForAzi + 270)
        Dim EndAng As Double = SupGenMath.Azimuth2Math(ForAzi + 90)
        Dim DscAcr As New Teigha.DatabaseServices.Arc(MrkPnt, New Vector3d(0, 0, 1), ColPnt * 0.5, StpAng, EndAng)
        DscAcr.ColorIndex = 7                                                                           'Color White
        DrawAdd(ActEdt, DscAcr)
        ' The outline runs from the arc's start, through the right point, the tip and the left
        ' point, to the arc's end, closing the shape around the head.
        Dim DasLin As New Polyline(3)
        DasLin.AddVertexAt(0, SupExtPoint3d.To2D(DscAcr.StartPoint), 0, 0, 0)
        DasLin.AddVertexAt(1, SupExtPoint3d.To2D(PntLst(2)), 0, 0, 0)
        DasLin.AddVertexAt(2, SupExtPoint3d.To2D(PntLst(0)), 0, 0, 0)
        DasLin.AddVertexAt(3, SupExtPoint3d.To2D(PntLst(1)), 0, 0, 0)
        DasLin.AddVertexAt(4, SupExtPoint3d.To2D(DscAcr.EndPoint), 0, 0, 0)
        DasLin.ColorIndex = 7                                                                           'Color White
        DrawAdd(ActEdt, DasLin)

        ' A circle of 0.01·ColPnt marks the exact point under the dot.
        Dim OrgCir As New Teigha.DatabaseServices.Circle(MrkPnt, New Vector3d(0, 0, 1), ColPnt * 0.01)
        OrgCir.ColorIndex = 7                                                                       'Color White
        DrawAdd(ActEdt, OrgCir)
    End Sub
    '--------------------------------------------------------------------------------------------
    Public Sub DrawRectangle(CurEdt As Editor, CorOne As Point3d, CorTwo As Point3d, Optional DrwCol As Integer = 7)
        ' Each vertex is inserted at index 0, so the final order is the reverse of insertion. The
        ' four corners still follow the edge, and Closed supplies the last side.
        Dim RecLin As New Teigha.DatabaseServices.Polyline(4)
        RecLin.AddVertexAt(0, SupExtPoint3d.To2D(CorOne), 0, 0, 0)
        RecLin.AddVertexAt(0, New Point2d(CorOne.X, CorTwo.Y), 0, 0, 0)
        RecLin.AddVertexAt(0, SupExtPoint3d.To2D(CorTwo), 0, 0, 0)
        RecLin.AddVertexAt(0, New Point2d(CorTwo.X, CorOne.Y), 0, 0, 0)
        RecLin.ColorIndex = DrwCol                                                               'Color
        RecLin.Closed = True
        DrawAdd(ActEdt, RecLin)
    End Sub
    Public Sub DrawSegments(CurEdt As Editor, SegLst As List(Of Segment), Optional DrwCol As Integer = 7)
        ' Draws one line for each Segment, from its BegPnt to its EndPnt, all in the same colour.
        For Each SegDat In SegLst
            Dim NxtLin As New Teigha.DatabaseServices.Line(SegDat.BegPnt, SegDat.EndPnt)
            NxtLin.ColorIndex = DrwCol                                                               'Color
            DrawAdd(ActEdt, NxtLin)
        Next
    End Sub
    Public Sub DrawSquare(CurEdt As Editor, MrkPnt As Point3d, NumPix As Integer)
        Dim ColPnt As Double = PixelUnits(NumPix)
        'Draw filled in square
        Dim PntLst As New List(Of Point3d)
        ' Corners go lower-left, upper-left, upper-right, lower-right. The solid takes them as
        ' 0,1,3,2, following the solid's crosswise vertex order so the square fills instead of
        ' forming a bow tie. The outline uses the natural order.
        PntLst.Add(New Point3d(MrkPnt.X - ColPnt * 0.5, MrkPnt.Y - ColPnt * 0.5, 0))            'Point 1
        PntLst.Add(New Point3d(MrkPnt.X - ColPnt * 0.5, MrkPnt.Y + ColPnt * 0.5, 0))            'Point 2
        PntLst.Add(New Point3d(MrkPnt.X + ColPnt * 0.5, MrkPnt.Y + ColPnt * 0.5, 0))            'Point 3
        PntLst.Add(New Point3d(MrkPnt.X + ColPnt * 0.5, MrkPnt.Y - ColPnt * 0.5, 0))            'Point 4
        'Drawing symbol
        Dim MrkSol As New Teigha.DatabaseServices.Solid(PntLst(0), PntLst(1), PntLst(3), PntLst(2))
        MrkSol.ColorIndex = 4                                                                           'Color Blue
        DrawAdd(ActEdt, MrkSol)
        'Draw symbol outline
        Dim MrkPly As New Teigha.DatabaseServices.Polyline
        MrkPly.ColorIndex = 7                                                                           'Color White
        For IdxVtx = 0 To PntLst.Count - 1
            MrkPly.AddVertexAt(IdxVtx, SupExtPoint3d.To2D(PntLst(IdxVtx)), 0, 0, 0)
        Next
        MrkPly.Closed = True
        DrawAdd(ActEdt, MrkPly)
    End Sub
    Public Sub DrawText(CurEdt As Editor, InsPnt As Point3d, TxtStr As String, TxtSiz As Double,
                        RotAng As Double, Optional DrwCol As Integer = 7)
        ' MText centred on InsPnt. SetDatabaseDefaults runs first so that the properties set after
        ' it are kept.
        Dim AddTxt As New Teigha.DatabaseServices.MText
        AddTxt.SetDatabaseDefaults()
        AddTxt.Attachment = AttachmentPoint.MiddleCenter
        AddTxt.ColorIndex = DrwCol
        AddTxt.TextHeight = TxtSiz
        AddTxt.Location = InsPnt
        AddTxt.Rotation = RotAng
        SupExtText.SetContents(AddTxt, TxtStr)
        ' The background fill with a 1.1 scale masks a small margin around the text so it stays
        ' readable over other markers.
        AddTxt.BackgroundFill = True
        AddTxt.BackgroundScaleFactor = 1.1
        AddTxt.UseBackgroundColor = True
        DrawAdd(ActEdt, AddTxt)
    End Sub
    Public Sub DrawTriangle(CurEdt As Editor, MrkPnt As Point3d, NumPix As Integer)
        ' The corner offsets give a triangle whose centroid is MrkPnt: the y offsets -0.333,
        ' -0.333 and +0.666 average to 0. With ColPnt 12, the corners lie about (-7,-4), (0,+8)
        ' and (+7,-4) from the marker.
        Dim ColPnt As Double = PixelUnits(NumPix)
        'Draw filled in triangle
        Dim PntLst As New List(Of Point3d)
        PntLst.Add(New Point3d(MrkPnt.X - ColPnt * 0.583, MrkPnt.Y - ColPnt * 0.333, 0))        'Point 1
        PntLst.Add(New Point3d(MrkPnt.X, MrkPnt.Y + ColPnt * 0.666, 0))                         'Point 2
        PntLst.Add(New Point3d(MrkPnt.X + ColPnt * 0.583, MrkPnt.Y - ColPnt * 0.333, 0))        'Point 3
        'Drawing symbol
        Dim MrkSol As New Teigha.DatabaseServices.Solid(PntLst(0), PntLst(1), PntLst(2), PntLst(0))
        MrkSol.ColorIndex = 4                                                                           'Color Blue
        DrawAdd(ActEdt, MrkSol)
        'Draw symbol outline
        Dim MrkPly As New Teigha.DatabaseServices.Polyline
        MrkPly.ColorIndex = 7                                                                           'Color White
        For IdxVtx = 0 To PntLst.Count - 1
            MrkPly.AddVertexAt(IdxVtx, SupExtPoint3d.To2D(PntLst(IdxVtx)), 0, 0, 0)
        Next
        MrkPly.Closed = True
        DrawAdd(ActEdt, MrkPly)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Function DwgBitmap(DwgFil As String, SclFac As Single) As Drawing.Bitmap
        ' Returns Nothing when DwgThumbImage finds no preview. The source bitmap is disposed by
        ' the Using block, so the result is always a separate copy or a newly drawn bitmap.
        Dim RetVal As Drawing.Bitmap = Nothing
        Using CurMap As Drawing.Bitmap = DwgThumbImage(DwgFil)
            If CurMap IsNot Nothing Then
                If SclFac = 1.0 Then
                    RetVal = CType(CurMap.Clone, System.Drawing.Bitmap)
                Else
                    'Stretch bitmap by the scale factor
                    RetVal = New Drawing.Bitmap(CType(CurMap.Width * SclFac, Integer), CType(CurMap.Height * SclFac, Integer))
                    ' Example: a 180×120 preview at SclFac 0.5 becomes 90×60. The new size is
                    ' CType-rounded to whole pixels and drawn with bilinear interpolation over the
                    ' full target rectangle.
                    Using CurGrf As Drawing.Graphics = Drawing.Graphics.FromImage(RetVal)
                        CurGrf.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
                        CurGrf.DrawImage(CurMap, New System.Drawing.Rectangle(0, 0, RetVal.Width, RetVal.Height),
                                         0, 0, CurMap.Width, CurMap.Height, Drawing.GraphicsUnit.Pixel)
                    End Using
                End If
            End If
        End Using
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DwgClose(CurEdt As Editor, DwgNam As String, SavFil As Boolean) As Boolean
        'Close a drawing
        Dim DocEnu As System.Collections.IEnumerator
        ' Matches the document by whole name, ignoring case, and closes only the first match. It
        ' returns False when no document matches.
        Dim DocObj As Document, Success As Boolean = False

        Dim DocMgr As DocumentCollection = Application.DocumentManager
        DocEnu = DocMgr.GetEnumerator
        While DocEnu.MoveNext
            DocObj = CType(DocEnu.Current, Document)
            If DocObj.Name.ToUpper = DwgNam.ToUpper Then
                ' AcadDocument is the COM document object; Close is late-bound and SavFil decides
                ' whether changes are saved.
                Dim NewObj As Object = DocObj.AcadDocument
                NewObj.Close(SavFil)                                                        'Close drawing
                Success = True
                Exit While
            End If
        End While
        Return Success
    End Function
    '-----------------------------------------------------------------------------------------------------
    ''' <summary>Get drawing information from file.</summary>
    '''<param name="DwgFil">Drawing file to search</param>
    '''<returns>Returns formated text</returns>
    Public Function DwgInformation(DwgFil As String) As String
        ' The file time's ToString text is split on spaces, with part 0 taken as the date and part
        ' 1 as the time. Anything after the second part, such as an AM/PM marker in some cultures,
        ' is dropped.
        Dim dtstring As String = FileDateTime(DwgFil).ToString
        Dim dtparts As String() = dtstring.Split(CType(" ", Char))
        Dim RetVal As String = "Drawing: " & vbTab & DwgFil & vbCrLf
        RetVal &= "Format: " & vbTab & DwgVersStr(DwgFil) & vbCrLf
        ' Example: 2,560,000 bytes / 1024 = 2500, shown as "2,500KB". A file under 512 bytes
        ' rounds to nothing and shows only "KB".
        RetVal &= "File Size: " & vbTab & Format((FileLen(DwgFil) / 1024), "###,###,###") & "KB" & vbCrLf
        RetVal &= "File Date: " & vbTab & dtparts(0) & vbCrLf
        RetVal &= "File Time: " & vbTab & dtparts(1) & vbCrLf
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------
    Public Function DwgOpen(CurEdt As Editor, DwgNam As String, Optional SetAct As Boolean = False) As Boolean
        '
        Dim SucFul As Boolean = False, NewDoc As Object
        ' Opens the file through the COM document collection; the False argument is passed as the
        ' read-only flag, so the file opens for editing. Success only means a document object came
        ' back.
        NewDoc = Application.AcadApplication.Documents.Open(DwgNam, False)
        SucFul = NewDoc IsNot Nothing
        ' Activation looks the document up by DwgNam, so it succeeds only if the opened document's
        ' Name matches the given text, ignoring case.
        If SetAct Then Activate(ActEdt, DwgNam)
        Return SucFul
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DwgPropDirect(DwgFil As String, ByRef SumInf As DsProps) As Boolean
        ' Fills SumInf straight from the file's bytes without opening it in the editor. It returns
        ' True only when a summary section was found and parsed to the end. A missing file or a
        ' failed bounds check returns False, with any fields read so far already set in SumInf.
        Dim SumRes As Boolean = False
        If File.Exists(DwgFil) Then
            Dim DwgVer As Integer = DwgVersInt(DwgFil)                                       'Get returned values
            ' Release numbers above 16 store summary text as UTF-16, read with Encoding.Unicode;
            ' older ones are read with the system default code page.
            Dim Success As Boolean = IIf(DwgVer > 16, True, False)
            Dim Encode As Encoding = IIf(Success, Encoding.Unicode, Encoding.Default)
            '--------------------------------------------------------- File permission
            Using AcdStr As System.IO.FileStream = New FileStream(DwgFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                'access decided by dwgVersion above------------------------
                Using AcdBar As BinaryReader = New BinaryReader(AcdStr, Encode)
                    If DwgVer > 15 Then                                                         'Code should handle up to 2019
                        ' For releases 16 and above, a 4-byte locator at offset 32 gives the
                        ' summary section's position. Zero, or a value past the end of the file,
                        ' means there is no section.
                        AcdStr.Seek(32, SeekOrigin.Begin)                                       'Summary info starts at byte 32
                        Dim SumSek As UInt32 = AcdBar.ReadUInt32                                'Read the section locator
                        If SumSek > 0 AndAlso SumSek < AcdStr.Length Then                       'If non-zero, there is a summary info section
                            AcdStr.Seek(SumSek, SeekOrigin.Begin)                               'File section at Locator
                            ' Eight length-prefixed strings follow in a fixed order: title,
                            ' subject, author, keywords, comments, last saved by, revision number
                            ' and hyperlink base. Each begins with a 16-bit character count,
                            ' checked by FitsStream before reading.
                            For RecNum As Integer = 0 To 7
                                Dim RecLen As Integer = AcdBar.ReadInt16
                                If Not FitsStream(AcdStr, AcdStr.Position, RecLen) Then Return SumRes
                                ' Stored strings carry a trailing null terminator, which is
                                ' trimmed off.
                                Dim RecVal As String = New String(AcdBar.ReadChars(RecLen)).TrimEnd(CType("" & vbNullChar, Char()))
                                Select Case RecNum                                              'Get length (at Locator), value (at locator + 2)
                                    Case 0 : SumInf.Title = RecVal
                                    Case 1 : SumInf.Subject = RecVal
                                    Case 2 : SumInf.Author = RecVal
                                    Case 3 : SumInf.Keywords = RecVal
                                    Case 4 : SumInf.Comments = RecVal
                                    Case 5 : SumInf.LastSavedBy = RecVal
                                    Case 6 : SumInf.RevisionNumber = RecVal
                                    Case 7 : SumInf.HyperlinkBase = RecVal
                                End Select
                            Next
                            Dim TotalDays As UInt32 = AcdBar.ReadUInt32
                            Dim TotalMilliseconds As UInt32 = AcdBar.ReadUInt32
                            Dim ts As TimeSpan = TimeSpan.FromDays(CType(TotalDays, Double)).Add(TimeSpan.FromMilliseconds(CType(TotalMilliseconds, Double)))
                            ' Editing time is two 32-bit values, days and milliseconds. Example: 2
                            ' days and 5,400,000 ms make 49.5 hours, shown as "49 Hours, 30
                            ' Minutes".
                            SumInf.TotalEditingTime = Fix(ts.TotalHours).ToString & " Hours, " &
                                ts.Minutes.ToString & " Minutes"                                'Get totaltime
                            Dim JulnDays As UInt32 = AcdBar.ReadUInt32
                            Dim JulnMsec As UInt32 = AcdBar.ReadUInt32
                            ' The day count less 1721426 is multiplied by 864,000,000,000 ticks
                            ' per day, and the milliseconds by 10,000 ticks per millisecond.
                            ' Example: day 1721427 with 0 ms gives one day of ticks. A day value
                            ' below the constant gives negative ticks, and the DateTime
                            ' constructor throws.
                            Dim dtCreate As DateTime = New DateTime((JulnDays - 1721426) * 864000000000 + JulnMsec * 10000)
                            SumInf.Created = dtCreate.ToLocalTime.ToString                      'Get Create Day (GMT), convert to local
                            Dim ModDays As UInt32 = AcdBar.ReadUInt32
                            Dim ModMsec As UInt32 = AcdBar.ReadUInt32
                            Dim dtModify As DateTime = New DateTime((ModDays - 1721426) * 864000000000 + ModMsec * 10000)
                            SumInf.Modified = dtModify.ToLocalTime.ToString                     'Get Save Date (GMT), convert to local
                            ' A 16-bit count of user fields follows the two timestamps. A negative
                            ' count ends the parse with False.
                            Dim FldCnt As Short = AcdBar.ReadInt16                              'Get number of Custom fields
                            If FldCnt < 0 Then Return SumRes
                            ' ReDim to FldCnt-1 yields an empty array when the count is 0.
                            ReDim SumInf.Custom(FldCnt - 1)
                            For FldIdx As Short = 0 To FldCnt - 1
                                Dim KeyLen As Integer = AcdBar.ReadInt16
                                If Not FitsStream(AcdStr, AcdStr.Position, KeyLen) Then Return SumRes
                                ' Any "=" inside a key or value becomes "-", so the single "="
                                ' joining them stays the only separator. Example: key "A=B", value
                                ' "1" → "A-B=1".
                                Dim SumKey As String = New String(AcdBar.ReadChars(KeyLen)).TrimEnd(CType("" & vbNullChar, Char())).Replace("=", "-")
                                Dim ValLen As Integer = AcdBar.ReadInt16
                                If Not FitsStream(AcdStr, AcdStr.Position, ValLen) Then Return SumRes
                                Dim SumVal As String = New String(AcdBar.ReadChars(ValLen)).TrimEnd(CType("" & vbNullChar, Char())).Replace("=", "-")
                                SumInf.Custom(FldIdx) = SumKey & "=" & SumVal
                            Next
                            SumRes = True
                        End If
                    Else                                                                        'Code should handle 2000 and 2004
                        ' Releases up to 15, including unknown signatures that map to 0, are
                        ' scanned for a text marker instead of using a locator.
                        Dim SumTag As String = "DWGPROPS COOKIE"                                'Start of Dwg properties
                        ' Reads up to 512,000 characters into one string for IndexOf. The
                        ' character index found is then used directly as a byte offset when
                        ' seeking.
                        Dim DataStr As String = New String(AcdBar.ReadChars(512000))            'Read 512000 characters
                        Dim SumSek As Long = DataStr.IndexOf(SumTag)                            'Get pointer to Summary Section
                        ' A marker at index 0 counts as not found, the same as -1.
                        If SumSek > 0 Then                                                      'If non-zero section exists
                            Dim CustList As New List(Of String)
                            ' Two bytes after the marker are skipped before the first record.
                            Dim Target As Long = SumSek + SumTag.Length + 2
                            If Not FitsStream(AcdStr, Target, 0) Then Return SumRes
                            AcdStr.Seek(Target, SeekOrigin.Begin)                               'Advance to file section
                            ' Seventeen records follow: indices 0–6 are fixed fields, and here
                            ' comments come before keywords, unlike the newer layout. Indices 7–16
                            ' are user fields, and a lone "=" marks an empty slot.
                            For TagIdx As Integer = 0 To 16                                     'Parse recrds in section
                                Dim RecLen As Integer = AcdBar.ReadInt16
                                ' Each record is a 16-bit length, one skipped byte, the text, and
                                ' two trailing bytes skipped after it.
                                AcdBar.ReadBytes(1)
                                If Not FitsStream(AcdStr, AcdStr.Position, RecLen) Then Return SumRes
                                Dim RecVal As String = New String(AcdBar.ReadChars(RecLen))
                                AcdBar.ReadBytes(2)
                                Select Case TagIdx
                                    Case 0 : SumInf.Title = RecVal
                                    Case 1 : SumInf.Subject = RecVal
                                    Case 2 : SumInf.Author = RecVal
                                    Case 3 : SumInf.Comments = RecVal
                                    Case 4 : SumInf.Keywords = RecVal
                                    Case 5 : SumInf.LastSavedBy = RecVal
                                    Case 6 : SumInf.RevisionNumber = RecVal
                                    Case Else
                                        If RecVal <> "=" Then CustList.Add(RecVal)      'Ignore blanks
                                End Select
                            Next
                            SumInf.Custom = CustList.ToArray                                    'Get custom values
                            ' Editing time is stored as a double in days. Example: 1.25 days shows
                            ' as "30 Hours, 0 Minutes".
                            Dim TotalDays As Double = AcdBar.ReadDouble
                            Dim ts As TimeSpan = TimeSpan.FromDays(TotalDays)
                            SumInf.TotalEditingTime = Fix(ts.TotalHours).ToString & " Hours, " &
                                ts.Minutes.ToString & " Minutes"                                'Get totaltime
                            ' Two bytes separate each stored double, and the created and modified
                            ' dates are converted by JulianToDateTime.
                            AcdBar.ReadBytes(2)
                            Dim CreatDay As Double = AcdBar.ReadDouble
                            Dim dtCreate As DateTime = JulianToDateTime(CreatDay)
                            SumInf.Created = dtCreate.ToString                                  'Get Create Day
                            AcdBar.ReadBytes(2)
                            Dim ModifyDay As Double = AcdBar.ReadDouble
                            Dim dtModify As DateTime = JulianToDateTime(ModifyDay)
                            SumInf.Modified = dtModify.ToString                                 'Get Save Date
                            AcdBar.ReadBytes(2)
                            ' The hyperlink base closes the section: a 16-bit length and one
                            ' skipped byte, then the text.
                            Dim LenHpr As Integer = AcdBar.ReadInt16
                            AcdBar.ReadBytes(1)
                            If Not FitsStream(AcdStr, AcdStr.Position, LenHpr) Then Return SumRes
                            SumInf.HyperlinkBase = New String(AcdBar.ReadChars(LenHpr))         'Get hyperlink
                            SumRes = True
                        End If
                    End If
                    AcdBar.Close()
                End Using
                AcdStr.Close()
            End Using
        End If
        Return SumRes
    End Function
    '-----------------------------------------------------------------------------------------------------
    ''' <summary>Get a drawing format string from filename.</summary>
    ''' <param name="DwgFil">Drawing file to parse</param>
    ''' <returns>Returns the drawing version specified in the format of the drawing signature</returns>
    Public Function DwgVersStr(DwgFil As String) As String
        ' Combines the 6-character header read with the signature lookup; unknown or missing files
        ' give "???".
        Dim VerSig As String = DwgVersSig(DwgFil)
        Dim DgkVer As DwgVersData = DwgKeyVers(VerSig)
        Return DgkVer.VerStr
    End Function
    '-----------------------------------------------------------------------------------------------------
    ''' <summary>Gets the drawing version signature from the file.</summary>
    '''<param name="DwgFil">Drawing file to check</param>
    '''<returns>Returns the drawing version from the header of dwg version file</returns>
    Public Function DwgVersSig(DwgFil As String) As String
        ' Reads the first six characters of the file with the reader's default UTF-8 decoding. It
        ' returns an empty string when the file does not exist; DwgKeyVers maps that to 0.
        Dim RetVal As String = ""
        If File.Exists(DwgFil) Then
            Using GetVer As New FileStream(DwgFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using VerSig As New BinaryReader(GetVer)
                    RetVal = New String(VerSig.ReadChars(6))
                    VerSig.Close()
                End Using
                GetVer.Close()
            End Using
        End If
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    ''' <summary>Convert the dwg version number into a string.</summary>
    '''<param name="KeyStr">Signature from dwg to parse</param>
    ''' <returns>Returns six digit string of the drawing version</returns>
    ''' <remarks>DwgVersSig</remarks>
    Private Function DwgKeyVers(KeyStr As String) As DwgVersData
        ' Several signatures share one release number; R13 and R14 each have more than one.
        ' Anything not listed gives 0 and "???", which DwgThumbImage and DwgPropDirect treat as an
        ' old release.
        Dim RetVal As New DwgVersData
        Select Case KeyStr
            Case "AC1032" : RetVal.VerInt = 22 : RetVal.VerStr = "2018"
            Case "AC1027" : RetVal.VerInt = 19 : RetVal.VerStr = "2013"
            Case "AC1024" : RetVal.VerInt = 18 : RetVal.VerStr = "2010"
            Case "AC1021" : RetVal.VerInt = 17 : RetVal.VerStr = "2007"
            Case "AC1018" : RetVal.VerInt = 16 : RetVal.VerStr = "2004"
            Case "AC1015" : RetVal.VerInt = 15 : RetVal.VerStr = "2000"
            Case "AC1014" : RetVal.VerInt = 14 : RetVal.VerStr = "R14"
            Case "AC1013" : RetVal.VerInt = 14 : RetVal.VerStr = "R14"
            Case "AC1012" : RetVal.VerInt = 13 : RetVal.VerStr = "R13"
            Case "AC1011" : RetVal.VerInt = 13 : RetVal.VerStr = "R13"
            Case "AC1010" : RetVal.VerInt = 13 : RetVal.VerStr = "R13"
            Case "AC1009" : RetVal.VerInt = 12 : RetVal.VerStr = "R12/R11"
            Case "AC1006" : RetVal.VerInt = 10 : RetVal.VerStr = "R10"
            Case "AC1004" : RetVal.VerInt = 9 : RetVal.VerStr = "R9"
            Case Else : RetVal.VerInt = 0 : RetVal.VerStr = "???"
        End Select
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    ''' <summary>Convert a version string to the drawing version number.</summary>
    '''<param name="DwgFmt">String to parse</param>
    '''<returns>Returns drawing version number for enum</returns>
    Public Function DwgVersEnum(DwgFmt As String) As DwgVersion
        ' Normalises the text before matching. Example: "dwg 2010" → "DWG 2010" → "2010" after
        ' StripSpaces and removing "DWG" → AC1024.
        Dim NewFmt As String = StripSpaces(DwgFmt.ToUpper).Replace("DWG", "")
        If NewFmt = "2000" Then Return DwgVersion.AC1015
        If NewFmt = "2004" Then Return DwgVersion.AC1018
        If NewFmt = "2007" Then Return DwgVersion.AC1021
        If NewFmt = "2010" Then Return DwgVersion.AC1024
        If NewFmt = "2013" Then Return DwgVersion.AC1027
        If NewFmt = "2018" Then Return DwgVersion.AC1032
        ' Any text not matched above, including empty text, falls back to the newest format in the
        ' list.
        Return DwgVersion.AC1032
    End Function
    '-----------------------------------------------------------------------------------------------------
    ''' <summary>Get the drawing version from the file.</summary>
    ''' <param name="DwgFil">Drawing file to check</param>
    ''' <returns>Returns the drawinf version from the file</returns>
    Public Function DwgVersInt(DwgFil As String) As Short
        ' Same lookup as DwgVersStr, but it returns the release number used in comparisons. It is
        ' 0 for missing or unknown files.
        Dim VerSig As String = DwgVersSig(DwgFil)
        Dim DgkVer As DwgVersData = DwgKeyVers(VerSig)
        Return DgkVer.VerInt
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DwgVersList() As List(Of String)
        'Return a list of drawing versions that can be saved
        Dim RetVal As New List(Of String)
        ' VersionNum is truncated with Fix, so 19.2 becomes 19 before the Select below.
        Dim CurVer As Single = Fix(VersionNum(ActEdt))
        'use range of versions for backwards compatibility
        Select Case CurVer
            ' Releases 15 to 17 list formats up to 2013; 18 and 19 add 2018. Any other release
            ' returns an empty list.
            Case 15, 16, 17
                RetVal.AddRange({"2000", "2004", "2007", "2010", "2013"})
            Case 18, 19
                RetVal.AddRange({"2000", "2004", "2007", "2010", "2013", "2018"})
        End Select
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DwgVersMax() As Integer
        'Return the highest version number that can be saved out. Cannot save a future version
        Dim CurVer As Single = Fix(VersionNum(ActEdt))
        ' The returned numbers are DwgKeyVers release numbers: 19 is 2013 and 22 is 2018, matching
        ' the lists in DwgVersList. Unmatched releases fall through to 0.
        Select Case CurVer
            Case 15 : Return 19
            Case 16 : Return 19
            Case 17 : Return 19
            Case 18, 19 : Return 22
        End Select
        Return 0
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DwgThumbImage(DwgFil As String) As Drawing.Bitmap
        ' Reads the embedded preview image straight from the file. The file must exist, since the
        ' FileStream constructor throws otherwise. It returns Nothing when the file is not an "AC"
        ' drawing, is release 13 or older, or holds no decodable image.
        Dim RetBmp As Drawing.Bitmap = Nothing
        Using AcdStr As FileStream = New FileStream(DwgFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using AcdReader As BinaryReader = New BinaryReader(AcdStr)
                Dim VerSig As String = New String(AcdReader.ReadChars(6))       'Convert byte array to string
                If VerSig.StartsWith("AC") Then
                    If DwgKeyVers(VerSig).VerInt > 13 Then                      'Version for which the thumbnail exists
                        ' A 32-bit pointer at offset 13 locates the image section; the entry table
                        ' starts 20 bytes past that pointer.
                        AcdReader.BaseStream.Seek(13, SeekOrigin.Begin)         'Start of thumbnail pointer
                        Dim TmpInt As Integer = AcdReader.ReadInt32             'Get the thumbnail pointer
                        If Not FitsStream(AcdStr, CLng(TmpInt) + 20, 1) Then Return RetBmp
                        AcdReader.BaseStream.Seek(CLng(TmpInt) + 20, SeekOrigin.Begin)'Move to file pointer
                        ' One count byte precedes the entries. Each entry is 9 bytes: a 1-byte
                        ' type code, a 4-byte offset and a 4-byte size.
                        Dim NumPnt As Byte = AcdReader.ReadByte                 'Get the number of pointers
                        For IdxPtr As Integer = 0 To NumPnt - 1                 'Cycle through all sections in the file
                            If Not FitsStream(AcdStr, AcdStr.Position, 9) Then Exit For
                            Dim ImgCod As Byte = AcdReader.ReadByte
                            Dim ImgPtr As Integer = AcdReader.ReadInt32         'Get image pointer
                            Dim ImgSiz As Integer = AcdReader.ReadInt32         'Get image size
                            ' Entries whose data would run past the end of the file are skipped,
                            ' and the rest are still read.
                            If Not FitsStream(AcdStr, ImgPtr, ImgSiz) Then Continue For
                            ' The position after the 9-byte entry is saved and restored after
                            ' reading the image data, so the loop continues with the next entry.
                            Dim KepLoc As UInt32 = CType(AcdReader.BaseStream.Position, UInt32)
                            AcdReader.BaseStream.Seek(ImgPtr, SeekOrigin.Begin)
                            Select Case ImgCod                                  'Keep for future reference
                                Case 1 '-------------------------------------- Header code, no need to process now
                                Case 2 '-------------------------------------- BMP image
                                    'The stored image lacks the bitmap file header,
                                    'so a 14 byte header is prepended before the image data.
                                    Dim ByteAry(ImgSiz) As Byte
                                    ' The stored BMP lacks its 14-byte file header, so one is
                                    ' built in front of the data: "BM", then the pixel-data offset
                                    ' at bytes 10–11. Little-endian 54 + 4×256 gives 1078. The
                                    ' size fields stay zero.
                                    Dim ByteHdr(ImgSiz + 14) As Byte 'total byte width needed to contain image byte array and prepend array
                                    ByteHdr(0) = &H42                       'B
                                    ByteHdr(1) = &H4D                       'M
                                    ByteHdr(10) = 54                        'Offset to pixel data (1078)
                                    ByteHdr(11) = 4
                                    ByteAry = AcdReader.ReadBytes(ImgSiz)
                                    ByteAry.CopyTo(ByteHdr, 14)
                                    Dim CurStr As New MemoryStream(ByteHdr)
                                    Try
                                        ' Image.FromStream throws ArgumentException for data it
                                        ' cannot decode; the catch leaves RetBmp as it was.
                                        RetBmp = CType(Drawing.Image.FromStream(CurStr), Drawing.Bitmap)
                                    Catch ex As ArgumentException
                                        'Unreadable thumbnail
                                    End Try
                                ' PNG data is decoded as stored. Each decoded entry overwrites
                                ' RetBmp, so the last decodable image in the table is returned.
                                Case 6 '-------------------------------------- PNG image
                                    Dim ByteAry(ImgSiz) As Byte
                                    ByteAry = AcdReader.ReadBytes(ImgSiz)
                                    Dim CurStr As New MemoryStream(ByteAry)
                                    RetBmp = CType(Drawing.Image.FromStream(CurStr), Drawing.Bitmap)
                            End Select
                            'Seek back to next Image Code
                            AcdReader.BaseStream.Seek(KepLoc, SeekOrigin.Begin)
                        Next
                    End If
                End If
                AcdStr.Close()
            End Using
        End Using
        Return RetBmp
    End Function
    '-----------------------------------------------------------------------------------------------------
    Private Function FitsStream(CurStr As Stream, BegPos As Long, ReqLen As Long) As Boolean
        'Check that a region given by a file header lies within the file
        Return BegPos >= 0 AndAlso ReqLen >= 0 AndAlso BegPos <= CurStr.Length - ReqLen
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DwgPath(CurEdt As Editor) As String
        ' DWGPREFIX ends with a directory separator; FindInPath and FindFilesInPath trim it before
        ' use.
        Return Application.GetSystemVariable("DWGPREFIX")
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DwgName(CurEdt As Editor) As String
        Return Application.GetSystemVariable("DWGNAME")
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DwgFull(CurEdt As Editor) As String
        ' Folder plus file name of the active drawing; the same result as FullName.
        Return Application.GetSystemVariable("DWGPREFIX") & Application.GetSystemVariable("DWGNAME")
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function DwgGuid(CurEdt As Editor) As String
        Return Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid
    End Function
    '-----------------------------------------------------------------------------------------------------
    <System.Runtime.CompilerServices.Extension> Public Sub EchoString(CurEdt As Editor, Prompt As String, Optional EndRet As Boolean = True)
        ' It writes only while at least one document is open. EndRet True ends the line with a
        ' line feed; False ends it with a carriage return instead, so the line is not advanced.
        If Application.DocumentManager.Count > 0 Then
            Dim CmdStr As String = IIf(EndRet = True, vbCr & Prompt & vbLf, vbCr & Prompt & vbCr)
            CurEdt.WriteMessage(CmdStr)
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Function EnginePath(CurEdt As Editor) As String
        ' Takes the first process named BRICSCAD. With none running, the index throws
        ' IndexOutOfRangeException.
        Dim AppStr As String = System.Diagnostics.Process.GetProcessesByName("BRICSCAD")(0).MainModule.FileName
        Return System.IO.Path.GetDirectoryName(AppStr)
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function Extents(CurEdt As Editor, OidLst As List(Of ObjectId)) As Extents3d
        Dim RetVal As New Extents3d, CurEnt As Entity, HasExt As Boolean = False
        For Each NxtOid In OidLst
            ' Opens each id ForRead without erased objects, but forcing objects on locked layers
            ' open. The first entity's box starts the result and later boxes are added to it. An
            ' empty list returns a default Extents3d.
            CurEnt = NxtOid.GetObject(OpenMode.ForRead, False, True)
            'Here is the method for geometric extents: the first object's box starts it, so the origin is not taken in.
            If HasExt Then RetVal.AddExtents(CurEnt.GeometricExtents) Else RetVal = CurEnt.GeometricExtents
            HasExt = True
        Next
        Return RetVal
    End Function
    Public Function Extents(CurEdt As Editor) As Extents3d
        ' Bounding box of the current view window from CurrWindow.
        Return SupExtPoint3d.Extents(CurrWindow(ActEdt))
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function FencePoints(CurEdt As Editor, BegPnt As Point3d, EndPnt As Point3d, Optional FltStr As String = "*") As Dictionary(Of Point3d, ObjectId)
        '============================================================================================= Sorted fence points
        Dim RetVal As New Dictionary(Of Point3d, ObjectId)
        '============================================================================================= Selection filter on entity type
        Dim FltLst As New List(Of TypedValue)
        ' Group code 0 filters on entity type; the default "*" lets every type through.
        FltLst.Add(New TypedValue(0, FltStr))
        Dim SelFlt As New SelectionFilter(FltLst.ToArray)
        '============================================================================================= Find intersections with NEA snap
        Dim FncLst As List(Of Point3d) = New List(Of Point3d)(New Point3d() {BegPnt, EndPnt}) 'Fence List
        ' The fence is the single segment from BegPnt to EndPnt.
        Dim CurSet As PromptSelectionResult = ActEdt().SelectFence(SupExtPntCollection.ToCollection(FncLst), SelFlt)  'Find objects within fence
        Dim FncEnt As Entity, FncTmp As Entity, FncLin As Teigha.DatabaseServices.Line, IntSct As New Teigha.Geometry.Point3dCollection
        Dim BumFact As Double, BasPnt As Point3d
        If CurSet.Status = PromptStatus.OK Then                                                             'User input a point
            For Each FncSld As SelectedObject In CurSet.Value                                               'Iterate through a selection of objects
                FncEnt = FncSld.ObjectId.GetObject(OpenMode.ForRead)
                BumFact = GetElevation(FncEnt)                                                              'Elevation shift factor
                ' Each selected entity is cloned and the clone moved to elevation 0, so
                ' intersections with the fence line are found in plan. The original is not
                ' modified.
                FncTmp = CType(FncEnt.Clone, Entity)                                                        'Level the clone
                SupExtEntity.SetElevation(FncTmp, 0)
                IntSct = New Teigha.Geometry.Point3dCollection                                              'Intersect at elevation of 0
                SupExtPoint3d.SetElevAbsolute(BegPnt, 0)
                SupExtPoint3d.SetElevAbsolute(EndPnt, 0)
                FncLin = New Teigha.DatabaseServices.Line(BegPnt, EndPnt)
                ' OnBothOperands keeps only crossings that lie within both the fence segment and
                ' the entity.
                FncLin.IntersectWith(FncTmp, Intersect.OnBothOperands, IntSct, IntPtr.Zero, IntPtr.Zero)
                If IntSct.Count > 0 Then
                    For Each IntPnt As Point3d In IntSct
                        ' Each intersection is snapped to the nearest point on the drawing's
                        ' entity. A point already present keeps the first entity that produced it.
                        BasPnt = ActEdt.Snap("_NEA", IntPnt)
                        If Not RetVal.ContainsKey(BasPnt) Then
                            RetVal.Add(BasPnt, FncSld.ObjectId)                                             'Add TmpPts to output
                        End If
                    Next
                End If
                FncTmp.Dispose()
                FncLin.Dispose()
            Next
        End If
        '============================================================================================= Sorted output dictionary
        Dim SrtLst As New SortedDictionary(Of Double, Point3d)                                              'Hold sorted distance list
        ' Points are reordered by distance from BegPnt through a SortedDictionary keyed on that
        ' distance. Each point must lie at a distinct distance, because an equal distance makes
        ' Add throw.
        For Each RetPair As KeyValuePair(Of Point3d, ObjectId) In RetVal
            SrtLst.Add(SupExtPoint3d.DistanceTo(BegPnt, RetPair.Key, False), RetPair.Key)                   'Pairs are sorted lowest to highest on key
        Next
        Dim SrtRet As New Dictionary(Of Point3d, ObjectId)                                                  'Hold sorted result values
        For Each SrtKey As KeyValuePair(Of Double, Point3d) In SrtLst
            ' Dictionary keeps insertion order in practice, so the rebuilt result runs from
            ' nearest to farthest.
            SrtRet.Add(SrtKey.Value, RetVal(SrtKey.Value))
        Next
        Return SrtRet
    End Function
    ''' <summary>
    ''' Returns the full path of the first file named BasNam.dwg, or an empty string.
    ''' </summary>
    Public Function FindDrawing(CurEdt As Editor, BasNam As String, Optional BegFol As String = "") As String
        Dim DwgFil As String = ""
        ' When BegFol passes IsValid, only that folder tree is searched, recursively; otherwise
        ' the support folders and the drawing's folder are searched one level deep.
        If BegFol.IsValid Then           'Verify the path exists
            If Directory.Exists(BegFol) Then
                'Find all the file with the dwg name in any directory
                Dim Files As String() = SupGenSystem.GetFiles(BegFol, BasNam & ".dwg", SearchOption.AllDirectories)
                If Files.Length > 0 Then DwgFil = Files(0)
            End If
        Else
            Dim SupPth As String = SupportPath(ActEdt)                            'Get the current support folders
            Dim DwgPth As String = Application.GetSystemVariable("DWGPREFIX")    'Get the folder of the current drawing
            ' The trailing separator is removed so the folder compares like the other entries in
            ' the list.
            If DwgPth.EndsWith(IO.Path.DirectorySeparatorChar) Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)
            SupPth &= ";" & DwgPth                                                'Add the folder of the drawing to the search
            ' The drawing's folder is appended last, so a match in any support folder wins over
            ' one beside the drawing.
            Dim SupAry As Array = SupPth.Split(";")                               'Covert support path to array
            For Each PthVal As String In SupAry
                'Find all files with the dwg name
                If Directory.Exists(PthVal) Then                                  'Verify folder exists
                    Dim Files As String() = Directory.GetFiles(PthVal, BasNam & ".dwg", SearchOption.TopDirectoryOnly)
                    If Files.Length > 0 Then             'Array not empty
                        DwgFil = Files(0)
                        Exit For
                    End If
                End If
            Next
        End If
        Return DwgFil
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function FindInPath(CurEdt As Editor, FndFil As String, Optional IncDwg As Boolean = True) As String
        ' Returns the first existing path built as folder + "/" + FndFil, or an empty string.
        Dim RetVal As String = ""
        '
        'Get support path and active drawing
        Dim SupLst As New List(Of String)
        If IncDwg Then
            Dim DwgPth As String = DwgPath(ActEdt)                                  'Get the folder of the current drawing
            If DwgPth.EndsWith(IO.Path.DirectorySeparatorChar) Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)
            SupLst.Add(DwgPth)                                                      'Always add the active drawing path to searcrh list
        End If
        ' The drawing folder, when IncDwg is True, goes first, so a copy there wins over copies in
        ' the support folders.
        SupLst.AddRange(SupportPaths(ActEdt).ToArray)
        '
        For Each PthVal As String In SupLst
            If Directory.Exists(PthVal) Then
                Dim FndStr As String = PthVal & "/" & FndFil
                If File.Exists(FndStr) Then
                    RetVal = FndStr
                    Exit For
                End If
            End If
        Next
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function FindFilesInPath(CurEdt As Editor, FilExt As String, Optional IncDwg As Boolean = True) As List(Of String)
        Dim RetVal As New List(Of String)
        '
        'Get support path and active drawing
        Dim SupLst As New List(Of String)
        If IncDwg Then
            Dim DwgPth As String = DwgPath(ActEdt)                                  'Get the folder of the current drawing
            If DwgPth.EndsWith(IO.Path.DirectorySeparatorChar) Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)
            SupLst.Add(DwgPth)                                                      'Always add the active drawing path to searcrh list
        End If
        SupLst.AddRange(SupportPaths(ActEdt).ToArray)
        '
        For Each PthVal As String In SupLst
            If Directory.Exists(PthVal) Then
                ' A 3-character extension pattern in Directory.GetFiles also matches longer
                ' extensions, such as "*.lsp" matching ".lspx". The EndsWith test drops those. A
                ' folder listed twice contributes its files twice.
                Dim FndLst() As String = Directory.GetFiles(PthVal, "*." & FilExt, SearchOption.TopDirectoryOnly)
                For Each FndFil As String In FndLst
                    If FndFil.ToUpper.EndsWith(FilExt.ToUpper) Then
                        RetVal.Add(FndFil)
                    End If
                Next
            End If
        Next
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Sub FormHide(CurEdt As Editor, FrmObj As Form, Optional UseInt As Boolean = False)
        ' After hiding, DoEvents lets pending window messages run so the editor repaints before
        ' the caller continues.
        FrmObj.Visible = False
        FrmObj.Enabled = False
        FrmObj.Hide()
        SupGenSystem.DoEvents()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub FormShow(CurEdt As Editor, FrmObj As Form, Optional UseInt As Boolean = False)
        FrmObj.Visible = True
        FrmObj.Enabled = True
        FrmObj.Show()
        SupGenSystem.DoEvents()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    <System.Runtime.CompilerServices.Extension> Public Function FullName(CurEdt As Editor) As String
        Return Application.GetSystemVariable("DWGPREFIX") & Application.GetSystemVariable("DWGNAME")
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function LayoutDelete(CurEdt As Editor, LyoNam As String) As Boolean
        ' The name must appear in LayoutList, a case-sensitive comparison, before the layout
        ' manager is asked to delete it.
        Dim Success As Boolean = False
        If LayoutList(ActEdt).Contains(LyoNam) Then
            With LayoutManager.Current
                .DeleteLayout(LyoNam)
                Success = True
            End With
        End If
        Return Success
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function LayoutCopy(CurEdt As Editor, SrcLyo As String, TarLyo As String, Optional SetAct As Boolean = False) As Boolean
        ' It copies only when the source exists and the target name is unused; SetAct then makes
        ' the copy current.
        Dim Success As Boolean = False, LytLst As List(Of String) = LayoutList(ActEdt)
        If LytLst.Contains(SrcLyo) AndAlso Not LytLst.Contains(TarLyo) Then
            With LayoutManager.Current
                .CopyLayout(SrcLyo, TarLyo)
                If SetAct Then .CurrentLayout = TarLyo
                Success = True
            End With
        End If
        Return Success
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function LayoutList(CurEdt As Editor) As List(Of String)
        ' Reads the block table and collects the layout name of every block record flagged as a
        ' layout, model space included. ObjectId.GetObject needs an open transaction.
        Dim RetVal As New List(Of String)
        'Get the block table
        Using CurTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
            'Walk the blocktable; for each blocktable entry, get Blockrecord
            For Each NxtBlk As ObjectId In CurTbl
                Dim BlkRec As BlockTableRecord = NxtBlk.GetObject(OpenMode.ForRead)
                If BlkRec.IsLayout Then
                    Dim TmpLyo As Layout = BlkRec.LayoutId.GetObject(OpenMode.ForRead)
                    RetVal.Add(TmpLyo.LayoutName)
                End If
            Next
        End Using
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function LayoutRename(CurEdt As Editor, OldNam As String, NewNam As String) As Boolean
        ' It renames only when OldNam exists and NewNam is not yet used, with the same
        ' case-sensitive matching as LayoutList.
        Dim Success As Boolean = False, LytLst As List(Of String) = LayoutList(ActEdt)
        If LytLst.Contains(OldNam) AndAlso Not LytLst.Contains(NewNam) Then
            With LayoutManager.Current
                .RenameLayout(OldNam, NewNam)
                Success = True
            End With
        End If
        Return Success
    End Function
    '-----------------------------------------------------------------------------------------------------
    ''' <summary>Get a snap point.</summary>
    ''' <param name="CurEdt">Current editor object</param>
    ''' <param name="SnpStr">The snap object to query</param>
    ''' <param name="BegPnt">Point to search from</param>
    ''' <returns>Returns to snap point</returns>
    Public Function GetOsnap(CurEdt As Editor, BegPnt As Point3d, SnpStr As String, Optional ShoErr As Boolean = True) As Point3d
        ' An empty SnpStr is built from OSMODE bits. Example: OSMODE 37 = 1+4+32 gives
        ' "_END,_CEN,_INT". Bit 1024 has no entry here.
        Dim RetVal As New Point3d, ErrFnd As Boolean = False, MltBit As Integer
        If SnpStr.IsValid = False Then                                                              'Add support for existing object snap
            MltBit = Application.GetSystemVariable("OSMODE")
            If (MltBit And &H1).Equals(1) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_END"      'Endpoint
            If (MltBit And &H2).Equals(2) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_MID"      'Midpoint
            If (MltBit And &H4).Equals(4) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_CEN"      'Center
            If (MltBit And &H8).Equals(8) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_NOD"      'Node
            If (MltBit And &H10).Equals(16) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_QUA"     'Quadrant
            If (MltBit And &H20).Equals(32) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_INT"     'Intersection
            If (MltBit And &H40).Equals(64) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_INS"     'Insert
            If (MltBit And &H80).Equals(128) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_PER"    'Perpendicular
            If (MltBit And &H100).Equals(256) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_TAN"   'Tangent
            If (MltBit And &H200).Equals(512) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_NEA"   'Nearest
            If (MltBit And &H800).Equals(2048) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_APP"  'Apparent intersection
            If (MltBit And &H1000).Equals(4096) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_EXT" 'Extension
            If (MltBit And &H2000).Equals(8192) Then SnpStr &= IIf(SnpStr.IsValid = True, ",", "") & "_PAR" 'Parallel
        End If
        '============================================================================================= Call multiple snap points and test against current
        If SnpStr.IsValid Then
            Try
                ' On an SEH or Teigha exception the result stays a default Point3d, the origin.
                ' When ShoErr is set, a message naming the start point is echoed.
                RetVal = CurEdt.Snap(SnpStr, BegPnt)
            Catch Seh As System.Runtime.InteropServices.SEHException
                ErrFnd = True
            Catch Vlx As Teigha.Runtime.Exception
                ErrFnd = True
            End Try
        End If
        '============================================================================================= Handle error trapping
        If ErrFnd Then
            If ShoErr Then
                EchoString(ActEdt, "DS> Error Snapping Point at " & SupExtPoint3d.ToStringXYZ(BegPnt, ""), True)
            End If
        End If
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    ''' <summary>Get a radius by dragging a circle from a base point.</summary>
    ''' <param name="CurEdt">Editor object</param>
    ''' <returns>Returns the radius of the dragged circle</returns>
    Public Function GetRadius(CurEdt As Editor, BasPnt As Point3d) As Double
        ' OSMODE is saved and set to 0 during the drag so object snaps do not pull the radius,
        ' then restored at the end.
        Dim OsnVal As Integer
        OsnVal = Application.GetSystemVariable("OSMODE")
        Application.SetSystemVariable("OSMODE", 0)
        'Setup circle to drag on screen
        Dim JigRes As PromptResult, RetVal As Double = 0
        Dim DscCir As New Circle
        DscCir.ColorIndex = 8                                                                           'Color Graphite
        DscCir.Center = BasPnt
        DscCir.Radius = 1
        Dim CirJig As New CircleJig(DscCir)
        ' CircleJig resizes DscCir while dragging. The radius is read back only when the drag ends
        ' OK; otherwise 0 is returned.
        JigRes = ActEdt.Drag(CirJig)
        If JigRes.Status = PromptStatus.OK Then RetVal = DscCir.Radius
        'Clean up
        DscCir.Dispose()
        ' MODEMACRO is cleared after the drag, leaving the status text empty.
        Application.SetSystemVariable("MODEMACRO", "")
        Application.SetSystemVariable("OSMODE", OsnVal)
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function GetSnapUnit(CurEdt As Editor) As Point3d
        ' SNAPUNIT holds the X and Y snap spacing and is read and written as a point.
        Return Application.GetSystemVariable("SNAPUNIT")
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Sub SetSnapUnit(CurEdt As Editor, UsePnt As Point3d)
        Application.SetSystemVariable("SNAPUNIT", UsePnt)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub GrArrow(MrkPnt As Point3d, inAzimuth As Double, Optional UseCol As Integer = 1)
        'Size relative to the view
        Dim dRds As Double = Application.GetSystemVariable("VIEWSIZE") / 20
        ' Size scales with the view. Example: VIEWSIZE 200 gives a 10-unit shaft and two 5-unit
        ' barbs.
        Dim StrPnt As Point3d, EndPnt As Point3d
        'Create arrow head
        StrPnt = MrkPnt
        ' The shaft runs from MrkPnt out along inAzimuth; the barbs start from its far end.
        EndPnt = SupGenMath.PntPolar(MrkPnt, inAzimuth, dRds, Double.MinValue)
        ActEdt.DrawVector(StrPnt, EndPnt, UseCol, False)

        ' Each barb points back along the reverse direction, turned 20 degrees to either side.
        StrPnt = SupGenMath.PntPolar(EndPnt, inAzimuth + 180 - 20, (dRds / 2), Double.MinValue)
        ActEdt.DrawVector(StrPnt, EndPnt, UseCol, False)

        StrPnt = SupGenMath.PntPolar(EndPnt, inAzimuth + 180 + 20, (dRds / 2), Double.MinValue)
        ActEdt.DrawVector(StrPnt, EndPnt, UseCol, False)

        ' DrawVector graphics are temporary and not stored in the drawing.
        Application.UpdateScreen()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub GrDraw(BegPnt As Point3d, EndPnt As Point3d, UseCol As Short, Optional HiLite As Boolean = False)
        ' The points are copied into new Point3d values before drawing; HiLite draws the vector
        ' highlighted.
        Dim GrTop As New Point3d(BegPnt.X, BegPnt.Y, BegPnt.Z), GrBot As New Point3d(EndPnt.X, EndPnt.Y, EndPnt.Z)
        ActEdt.DrawVector(GrTop, GrBot, UseCol, HiLite)
        ActEdt.UpdateScreen()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub GrMarker(MrkPnt As Point3d, Optional UseCol As Integer = 1)
        'Size relative to the view
        Dim dRds As Double = Application.GetSystemVariable("VIEWSIZE") / 100.0
        ' The cross spans VIEWSIZE/100. Example: VIEWSIZE 200 gives arms of 1 unit on each side of
        ' MrkPnt.
        Dim StrPnt As Point3d, EndPnt As Point3d
        'Create cross marker
        StrPnt = SupGenMath.PntPolar(MrkPnt, 0, dRds / 2, Double.MinValue)
        EndPnt = SupGenMath.PntPolar(MrkPnt, 180, dRds / 2, Double.MinValue)
        ActEdt.DrawVector(StrPnt, EndPnt, UseCol, False)
        StrPnt = SupGenMath.PntPolar(MrkPnt, 90, dRds / 2, Double.MinValue)
        EndPnt = SupGenMath.PntPolar(MrkPnt, 270, dRds / 2, Double.MinValue)
        ActEdt.DrawVector(StrPnt, EndPnt, UseCol, False)
        ActEdt.UpdateScreen()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Function ImageFormats(CurEdt As Editor) As List(Of String)
        'Expected bricscad values
        Dim RetVal As New List(Of String)
        ' Five common raster formats are always listed.
        RetVal.Add("Windows Bitmap (*.bmp)")
        RetVal.Add("CompuServe Gif (*.gif)")
        RetVal.Add("Joint Photographic Experts Group (*.jpg)")
        RetVal.Add("Portable Network Graphics (*.png)")
        RetVal.Add("Tagged Image File (*.tif)")
        ' ProductType always returns BricsCAD, so only the release-17 test decides whether the two
        ' extra formats are added.
        If ProductType(ActEdt) = ProductEnum.AutoCAD And VersionNum(ActEdt) >= 19 Then
            RetVal.Add("Jpeg 2000 Format File (*.jp2)")
            RetVal.Add("LizardTech MrSID Images (*.sid)")
        ElseIf ProductType(ActEdt) = ProductEnum.BricsCAD And VersionNum(ActEdt) >= 17 Then
            RetVal.Add("Jpeg 2000 Format File (*.jp2)")
            RetVal.Add("LizardTech MrSID Images (*.sid)")
        ElseIf ProductType(ActEdt) = ProductEnum.IntelliCAD Then
            RetVal.Add("Jpeg 2000 Format File (*.jp2)")
            RetVal.Add("LizardTech MrSID Images (*.sid)")
        End If
        ' Sorting orders the descriptions alphabetically, so the extra formats do not sit at the
        ' end.
        RetVal.Sort()
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function HasImages(CurEdt As Editor) As Boolean
        ' True when the database has a raster image dictionary.
        Dim Database As Database = Application.DocumentManager.MdiActiveDocument.Database
        Return Not Teigha.DatabaseServices.RasterImageDef.GetImageDictionary(Database).IsNull
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Sub SetHelpFile(CurEdt As Editor, FilNam As String)
        ' Only the base name is stored; HelpFile adds the application folder and the .chm
        ' extension.
        HlpFil = FilNam
    End Sub
    '-----------------------------------------------------------------------------------------------------
    ''' <summary>Set the help link for a function call in the rx command.</summary>
    ''' <param name="CurEdt">Editor object</param>
    ''' <param name="TopStr">Primary key to the help text</param>
    <System.Runtime.CompilerServices.Extension> Public Sub SetCommandHelp(CurEdt As Editor, Optional TopStr As String = "")
        ' With no topic given, CMDNAMES supplies the running command's name, which becomes both
        ' the topic and the "C:" function name.
        If TopStr = "" Then TopStr = Application.GetSystemVariable("CMDNAMES")      'Oither CMDNAMES or CMDNAME
        Dim CmdStr As String = "C:" & TopStr                                        'Commands proefix with C:
        ' Registers the help link for the "C:" function through the native call; the integer
        ' result is discarded.
        acedSetFunHelp(CmdStr, HelpFile(), TopStr, 0)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    <System.Runtime.CompilerServices.Extension> Public Sub ShowHelp(CurEdt As Editor, Topic As String)
        ' Opens the resolved help file at the given topic.
        Application.InvokeHelp(HelpFile(), Topic)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Function HelpFile() As String
        ' Resolution order: a set HlpFil gives <app folder>/<HlpFil>.chm. Otherwise, outside a
        ' ".bundle" folder it gives <app folder>/ToolPac.chm. Inside a bundle, "\Windows" is
        ' removed from the folder and Help/ToolPac.chm is used.
        Dim RetVal As String = ""
        If HlpFil.IsValid Then
            RetVal = My.Application.Info.DirectoryPath & "/" & HlpFil & ".chm"
        ElseIf Not My.Application.Info.DirectoryPath.Contains(".bundle") Then
            RetVal = My.Application.Info.DirectoryPath & "/ToolPac.chm"
        Else
            RetVal = My.Application.Info.DirectoryPath.Replace(IO.Path.DirectorySeparatorChar & "Windows", "") & "/Help/ToolPac.chm"
        End If
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Sub Highlight(CurEdt As Editor, PrcLst As List(Of ObjectId))
        '=================================================================================== Highlight drawing entities
        Dim AcdEnt As Entity
        ' Highlight and Unhighlight open each id through ObjectId.GetObject, so they need an open
        ' transaction.
        For Each AcdId In PrcLst
            AcdEnt = AcdId.GetObject(OpenMode.ForRead)
            AcdEnt.Highlight()
        Next
    End Sub
    Public Sub Unhighlight(CurEdt As Editor, PrcLst As List(Of ObjectId))
        '=================================================================================== Unhightlight drawing entities
        Dim AcdEnt As Entity
        For Each AcdId In PrcLst
            AcdEnt = AcdId.GetObject(OpenMode.ForRead)
            AcdEnt.Unhighlight()
        Next
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Function VisibleLabels(ChkLst As List(Of ObjectId)) As List(Of PntLabType)
        '================================================================================================= Collect label text and locations
        Dim RetVal As New List(Of PntLabType)
        ' Collects text and a location from annotation entities on layers that are not frozen.
        ' Block attributes, leaders, multileaders, MText and DBText are handled; other types are
        ' skipped. A progress meter advances once per id.
        Dim IdxEnt As Entity
        Dim IdxDef As LayerTableRecord
        Dim LytTbl As LayerTable = ActDbs.LayerTableId.GetObject(OpenMode.ForRead)
        ' ProgressInit and ProgressStop bracket the loop, so VisibleLabels replaces any meter
        ' already running.
        ProgressInit(ActEdt, "Scanning Annotations: ", ChkLst.Count)
        For Each CurOid As ObjectId In ChkLst
            IdxEnt = CurOid.GetObject(OpenMode.ForRead, False)
            IdxDef = IdxEnt.LayerId.GetObject(OpenMode.ForRead)
            ' Frozen layers are checked through the layer record; entities on them add nothing.
            If Not IdxDef.IsFrozen Then
                'Attribute reference set display by block attribute definition point style, orientation snd scale factor in drawing work space.
                If TypeOf (IdxEnt) Is Teigha.DatabaseServices.BlockReference Then
                    ' Each attribute with IsValid text adds its Position, so one block can give
                    ' several labels.
                    Dim IdxBrf As BlockReference, IdxTmp As PntLabType, IdxOid As ObjectId, IdxTxt As AttributeReference
                    IdxBrf = CType(IdxEnt, BlockReference)
                    If IdxBrf.AttributeCollection.Count > 0 Then
                        For Each IdxOid In IdxBrf.AttributeCollection
                            IdxTxt = CType(IdxOid.GetObject(OpenMode.ForRead), AttributeReference)
                            If IdxTxt.TextString.IsValid Then
                                IdxTmp = New PntLabType
                                IdxTmp.PntLoc = IdxTxt.Position                     'Aligned text starting location
                                IdxTmp.LabStr = IdxTxt.TextString
                                RetVal.Add(IdxTmp)
                            End If
                        Next
                    End If
                ElseIf TypeOf (IdxEnt) Is Teigha.DatabaseServices.Leader Then
                    ' Uses the leader's start point with the text of its annotation. The
                    ' annotation must be MText, or the CType cast throws.
                    Dim IdxLdr As Teigha.DatabaseServices.Leader, AtnOid As ObjectId, IdxTmp As PntLabType, AtgVal As MText
                    IdxLdr = CType(IdxEnt, Teigha.DatabaseServices.Leader)
                    AtnOid = IdxLdr.Annotation
                    If AtnOid.IsValid Then
                        AtgVal = CType(AtnOid.GetObject(OpenMode.ForRead), MText)
                        If AtgVal.Text.IsValid Then
                            IdxTmp = New PntLabType
                            IdxTmp.PntLoc = IdxLdr.StartPoint
                            IdxTmp.LabStr = AtgVal.Text
                            RetVal.Add(IdxTmp)
                        End If
                    End If
                ElseIf TypeOf (IdxEnt) Is Teigha.DatabaseServices.MLeader Then
                    ' Only multileaders with leader lines and MText content count. The label sits
                    ' at the first vertex of leader 0.
                    Dim IdxLdr As Teigha.DatabaseServices.MLeader, IdxTyp As Teigha.DatabaseServices.ContentType, IdxMtx As MText
                    IdxLdr = CType(IdxEnt, Teigha.DatabaseServices.MLeader)
                    If IdxLdr.GetLeaderIndexes().Count > 0 Then
                        IdxTyp = IdxLdr.ContentType
                        If IdxTyp = Teigha.DatabaseServices.ContentType.MTextContent Then
                            IdxMtx = IdxLdr.MText
                            Using IdxMtx
                                If IdxMtx.Text.IsValid Then
                                    Dim IdxTmp As PntLabType
                                    IdxTmp = New PntLabType
                                    ' CRLF pairs become spaces so a multi-line label is one line.
                                    IdxTmp.LabStr = IdxMtx.Text.Replace(vbCrLf, " ")
                                    IdxTmp.PntLoc = IdxLdr.GetFirstVertex(0)
                                    RetVal.Add(IdxTmp)
                                End If
                            End Using
                        End If
                    End If
                ElseIf TypeOf (IdxEnt) Is Teigha.DatabaseServices.MText Then        'Ignor any entitys within xref frozen layers
                    ' MText and DBText labels are placed at the centre of their geometric extents.
                    Dim IdxMtx As Teigha.DatabaseServices.MText, IdxTmp As PntLabType
                    IdxMtx = CType(IdxEnt, Teigha.DatabaseServices.MText)
                    If IdxMtx.Text.IsValid Then
                        IdxTmp = New PntLabType
                        IdxTmp.PntLoc = IdxMtx.GeometricExtents.Center
                        IdxTmp.LabStr = IdxMtx.Text
                        RetVal.Add(IdxTmp)
                    End If
                ElseIf TypeOf (IdxEnt) Is Teigha.DatabaseServices.DBText Then       'Ignor any entitys within xref frozen layers
                    Dim IdxMtx As Teigha.DatabaseServices.DBText, IdxTmp As PntLabType
                    IdxMtx = CType(IdxEnt, Teigha.DatabaseServices.DBText)
                    ' DBText is trimmed before the IsValid test, so whitespace-only text is
                    ' skipped.
                    If IdxMtx.TextString.Trim.IsValid Then
                        IdxTmp = New PntLabType
                        IdxTmp.PntLoc = IdxMtx.GeometricExtents.Center
                        IdxTmp.LabStr = IdxMtx.TextString.Trim
                        RetVal.Add(IdxTmp)
                    End If
                End If
            End If
            ProgressBump(ActEdt)
        Next
        ProgressStop(ActEdt)
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Sub LoadLisp(FilNam As String)
        '======================================================================================================= Load a file
        If File.Exists(FilNam) Then
            ' Backslashes become forward slashes because LISP strings treat a backslash as an
            ' escape character. Missing files are ignored without a message.
            Dim NewStr As String = "(load " & Chr(34) & FilNam.Replace("\", "/") & Chr(34) & ")" & vbCr
            'Call base routine with all commands
            Call Application.DocumentManager.MdiActiveDocument.SendStringToExecute(NewStr, False, True, False)
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub LoadLisp(LspLst As List(Of String), Optional IncWrp As Boolean = True)
        'Write the commands to a lisp file
        'The ultimate solution is to use low level lisp code to load. However this does not work well for the targeted editor
        'despite the fact it does work in autocad. Unless there is a strong technical advantage to the new direction only low level commands
        'in plain old lsp files should be used until another editor is considered. A fall back would be to write all commands to an lsp file
        'and load that back in. It could be called tempfile.lsp and included by the standard cleanup tool.
        Dim FilNam As String = Path.GetTempPath() & "tempfile.lsp"
        ' The same temp file is overwritten on each call. SendStringToExecute queues the load, so
        ' the file must still be there when the queued command runs.
        Using CurWrt As StreamWriter = New StreamWriter(FilNam, False, Encoding.Default)
            ' The wrapper saves CMDECHO, turns echo off and opens an UNDO group. The closing lines
            ' end the group and restore echo, so the whole list undoes as one step.
            If IncWrp Then
                CurWrt.WriteLine(";")
                CurWrt.WriteLine("; --- You may delete this temporary file !!!")
                CurWrt.WriteLine(";")
                CurWrt.WriteLine("(setq cmdecho (getvar " & Chr(34) & "CMDECHO" & Chr(34) & "))")
                CurWrt.WriteLine("(setvar " & Chr(34) & "CMDECHO" & Chr(34) & " 0)")
                CurWrt.WriteLine("(command " & Chr(34) & "_.UNDO" & Chr(34) & " " & Chr(34) & "_G" & Chr(34) & ")")
            End If
            For Each CmdStr In LspLst
                CurWrt.WriteLine(CmdStr)
            Next
            If IncWrp Then
                CurWrt.WriteLine("(command " & Chr(34) & "_.UNDO" & Chr(34) & " " & Chr(34) & "_E" & Chr(34) & ")")
                CurWrt.WriteLine("(setvar " & Chr(34) & "CMDECHO" & Chr(34) & " cmdecho)")
                CurWrt.WriteLine("(princ)")
            End If
            CurWrt.Close()
        End Using
        'Call base routine to load file
        Dim NewStr As String = "(load " & Chr(34) & FilNam.Replace("\", "/") & Chr(34) & ")" & vbCr
        Call Application.DocumentManager.MdiActiveDocument.SendStringToExecute(NewStr, False, True, False)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Function ListSelect(CurEdt As Editor, ShoLst As List(Of String), Optional ShoPmt As String = "Enter Choice") As PromptIntegerResult
        'Show list of prompts in a list vased form
        'Display prompts
        EchoString(ActEdt, "" & vbLf, True)
        ' Echoes the choices numbered from 1, then asks for a positive integer with 1 as the
        ' default. No upper bound is set, so the caller must check the answer against the list's
        ' count.
        Dim IdxInt As Integer = 0
        For Each NxtStr In ShoLst
            EchoString(ActEdt, Format(IdxInt + 1, "") & ". " & NxtStr, True)
            IdxInt += 1
        Next
        '
        Dim PmtInt As New PromptIntegerOptions("DS> " & ShoPmt & ":")
        PmtInt.AllowZero = False
        PmtInt.AllowNegative = False
        PmtInt.DefaultValue = 1
        PmtInt.UseDefaultValue = True
        Return ActEdt.GetInteger(PmtInt)
    End Function
    '-----------------------------------------------------------------------------------------------------
    ''' <summary>Return the total number of entities in model space.</summary>
    ''' <param name="CurEdt">Editor object</param>
    ''' <returns>Returns the number of entities in model space</returns>
    Public Function ModelCount(CurEdt As Editor) As UInteger
        Dim RetEnt As UInteger = 0
        ' TransPush and TransPop bracket the count, so it works whether or not the caller already
        ' holds a transaction.
        TransPush(ActEdt)
        'Setup block
        Dim CurBlk As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
        For Each AcdOid As ObjectId In CurBlk
            RetEnt += 1
        Next
        TransPop(ActEdt)
        Return RetEnt
    End Function
    '-----------------------------------------------------------------------------------------------------
    <System.Runtime.CompilerServices.Extension> Public Function Prefix(CurEdt As Editor) As String
        Return Application.GetSystemVariable("DWGPREFIX")
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ProductKeyFull(CurEdt As Editor) As String
        Return HostApplicationServices.Current.RegistryProductRootKey
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ProductName(CurEdt As Editor) As String
        Return "BricsCAD"
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ProductCode(CurEdt As Editor) As Integer
        Return 0
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ProductType(CurEdt As Editor) As ProductEnum
        ' ProductName, ProductCode and ProductType return fixed values for BricsCAD, whatever the
        ' editor passed.
        Return ProductEnum.BricsCAD
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function PickSize(CurEdt As Editor) As Double
        ' APERTURE is given in pixels; PixelUnits turns it into drawing units at the current zoom.
        Return SupExtEditor.PixelUnits(Application.GetSystemVariable("APERTURE"))
    End Function
    '-----------------------------------------------------------------------------------------------------
    <System.Runtime.CompilerServices.Extension> Public Sub ProgressInit(CurEdt As Editor, Prompt As String, CtrQty As Long)
        ' Creates a fresh meter each time. SetLimit gives the number of ProgressBump calls that
        ' make up the full bar.
        AcdPrg = New ProgressMeter
        AcdPrg.Start(Prompt)
        AcdPrg.SetLimit(CtrQty)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    <System.Runtime.CompilerServices.Extension> Public Sub ProgressBump(CurEdt As Editor)
        AcdPrg.MeterProgress()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    <System.Runtime.CompilerServices.Extension> Public Sub ProgressStop(CurEdt As Editor)
        ' Stops and disposes the meter and clears the field, so the next run must start with
        ' ProgressInit.
        AcdPrg.Stop()
        AcdPrg.Dispose()
        AcdPrg = Nothing
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub PurgeAll(CurEdt As Editor)
        ' Purges the active document through its COM object.
        Application.AcadApplication.ActiveDocument.PurgeAll
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub Redraw(CurEdt As Editor, Optional ByVal Name As Long() = Nothing, Optional ByVal Mode As Integer = 1)
        ' Passes the optional name array and mode straight to acedRedraw; the integer result is
        ' discarded.
        acedRedraw(Name, Mode)
    End Sub
    '==========================================================================================================
    Public Sub Refresh(CurEdt As Editor)
        ' Locks the document and flushes queued graphics inside a short transaction, then updates
        ' the screen so pending changes become visible.
        Using ActDoc.LockDocument()
            ActDoc.TransactionManager.EnableGraphicsFlush(True)
            Using CurTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                ActDoc.TransactionManager.QueueForGraphicsFlush()
                ActDoc.TransactionManager.FlushGraphics()
                ActDoc.Editor.UpdateScreen()
                CurTrn.Commit()
            End Using
        End Using
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Function RunCommand(ResBuf As ResultBuffer) As Integer
        ' The ResultBuffer's unmanaged pointer is handed to the native command call and its
        ' integer status returned.
        Return acedCmd(ResBuf.UnmanagedObject)
    End Function
    '==========================================================================================================
    Public Function Save(CurEdt As Editor, DwgNam As String) As Boolean
        Dim AcaApp As Object, Succes As Boolean = False
        Try
            ' The running application is reached over COM, and the document is found by file name
            ' only, without its folder.
            AcaApp = Marshal.GetActiveObject(ComAppString(ActEdt))
            AcaApp.Documents(Path.GetFileName(DwgNam)).Save
            Succes = True
            AcaApp = Nothing
        Catch ex As Teigha.Runtime.Exception
            ' Teigha and COM failures both give False; other exceptions propagate.
            Succes = False
        Catch ex As COMException
            Succes = False
        End Try
        Return Succes
    End Function
    '-----------------------------------------------------------------------------------------------
    Public Function SaveAll(CurEdt As Editor) As Integer
        Dim AcaApp As Object, AcaDwg As Object, PrcCnt As Integer = 0
        AcaApp = Marshal.GetActiveObject(ComAppString(ActEdt))
        For Each AcaDwg In AcaApp.Documents
            ' Saves only drawings that have been named (DwgTitled 1) and have unsaved changes
            ' (DBMOD above 0). It returns how many were saved.
            If AcaDwg.GetVariable("DwgTitled") = 1 Then                             'Drawing must be previously named
                If AcaDwg.GetVariable("DBMOD") > 0 Then                             'Drawing must have unsaved changes
                    AcaDwg.Save
                    PrcCnt += 1
                End If
            End If
        Next
        AcaApp = Nothing
        Return PrcCnt
    End Function
    '-----------------------------------------------------------------------------------------------------
    ''' <summary>Return the format string for Bricscad as a Name (Bricscad acad format and format key).</summary>
    ''' <param name="CurEdt">Editor object</param>
    ''' <returns>Returns the name of the file format</returns>
    Public Function SaveFormat(CurEdt As Editor) As String
        Return "????"
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function SaveFormats(CurEdt As Editor) As List(Of String)
        ' A fixed list of format names, independent of the running release.
        Dim RetVal As New List(Of String)({"2000", "2004", "2007", "2010", "2013"})
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Sub SendCommand(CurEdt As Editor, ComStr As String, ActApp As Boolean, WrpDoc As Boolean, CmdEch As Boolean)
        'Call base routine with all commands
        Call Application.DocumentManager.MdiActiveDocument.SendStringToExecute(ComStr, ActApp, WrpDoc, CmdEch)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    <System.Runtime.CompilerServices.Extension> Public Sub ShowPrompt(CurEdt As Editor)
        ' Character 27 is the Escape character, sent to the command line.
        SendCommand(ActEdt, ChrW(27), False, True, False)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub ShowTextScreen(CurEdt As Editor)
        ' Switches the application to show its text window.
        Application.AcadApplication.DisplayTextScreen = True
    End Sub
    Public Sub SetSelection(CurEdt As Editor, OidLst As List(Of ObjectId))
        'Output handled parts to the finder
        Dim ResSet As Bricscad.EditorInput.SelectionSet = SelectionSet.FromObjectIds(OidLst.ToArray)
        ' The ids become the implied selection, and GetSelection then picks them up so they appear
        ' selected.
        ActEdt.SetImpliedSelection(OidLst.ToArray)
        ActEdt.GetSelection()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub SetStatus(CurEdt As Editor, Optional StrVal As String = "")
        ' MODEMACRO text appears in the status bar; the default empty string clears it.
        Application.SetSystemVariable("MODEMACRO", StrVal)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Function SupportPathAdd(CurEdt As Editor, PthStr As String) As Boolean
        '
        Dim SupPth As String, Success As Boolean = False
        '
        'Get the current setting in the editor
        SupPth = SupportPath(ActEdt)
        ' Each entry is compared whole, ignoring case. Example: "C:\Lib" is added when only
        ' "C:\Lib\Blocks" is listed. True is returned in both cases.
        If Not SupportPaths(ActEdt).Exists(Function(PthItm) String.Equals(PthItm, PthStr, StringComparison.OrdinalIgnoreCase)) Then 'Does not exist
            'Add the new path
            SupPth &= IIf(SupPth.EndsWith(";") = False, ";", "")
            SupPth &= PthStr
            'Write back the search path
            Application.SetSystemVariable("SRCHPATH", SupPth)
            ' The ";" is added only when the current text does not already end with one. Example:
            ' "C:\A" plus "C:\B" becomes "C:\A;C:\B".
            Success = True
        Else
            Success = True
        End If
        Return Success
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function SupportPath(CurEdt As Editor) As String
        ' ACADPREFIX holds the semicolon-separated support folders. Trailing semicolons are
        ' removed, so "C:\A;C:\B;;" becomes "C:\A;C:\B".
        Dim RetVal As String = Application.GetSystemVariable("ACADPREFIX")
        Do While RetVal.EndsWith(";")                                               'Ebsure no terminating ;
            RetVal = RetVal.Substring(0, RetVal.Length - 1)
        Loop
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function SupportPaths(CurEdt As Editor) As List(Of String)
        ' Splits on ";". An empty ACADPREFIX gives a list with one empty entry, which
        ' Directory.Exists rejects in the search helpers.
        Return New List(Of String)(SupportPath(CurEdt).Split(CType(";", Char)))
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function TextSize(CurEdt As Editor) As Double
        ' TEXTSIZE is the default text height for new text.
        Return Application.GetSystemVariable("TEXTSIZE")
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function Titled(CurEdt As Editor) As Boolean
        Dim RetVal As Boolean = False
        ' DWGTITLED is 1 once the drawing has been saved under a name.
        If Application.GetSystemVariable("DWGTITLED") = 1 Then
            RetVal = True
        End If
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Sub TransCommit(CurEdt As Editor)
        ' Commits only a transaction that TransPush started. It must come before TransPop, since
        ' TransPop disposes it without committing and that discards its changes.
        If NewTrn Then UseTrn.Commit()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub TransPush(CurEdt As Editor)
        ' Reuses the database's top transaction when one is open; otherwise it starts one and
        ' marks it as owned. There is one module-wide slot shared by all callers.
        Dim CurDbs As Database = Application.DocumentManager.MdiActiveDocument.Database  'used in multied function
        UseTrn = CurDbs.TransactionManager.TopTransaction
        If UseTrn Is Nothing Then
            UseTrn = CurDbs.TransactionManager.StartTransaction()
            NewTrn = True
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub TransPop(CurEdt As Editor)
        ' Disposes UseTrn only if TransPush started it, then clears the ownership flag.
        If NewTrn Then
            UseTrn.Dispose()
            UseTrn = Nothing
        End If
        NewTrn = False
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Function TransPaperToModel(CurEdt As Editor, PapPnt As Point3d) As Point3d
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ConvertUCS2WCS(CurEdt As Editor, CnvPnt As Point3d) As Point3d
        ' The current UCS matrix maps UCS coordinates to world coordinates; its inverse, used in
        ' ConvertWCS2UCS, maps the other way.
        Return CnvPnt.TransformBy(CurEdt.CurrentUserCoordinateSystem)
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ConvertWCS2UCS(CurEdt As Editor, CnvPnt As Point3d) As Point3d
        Return CnvPnt.TransformBy(CurEdt.CurrentUserCoordinateSystem.Inverse)
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function Units(CurEdt As Editor) As Integer
        ' INSUNITS is the drawing's insertion unit code, returned as an integer.
        Return Application.GetSystemVariable("INSUNITS").ToString.ToInteger
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function ValidName(CurEdt As Editor, ChkNam As String) As Boolean
        Dim IsValid As Boolean = True
        ' Rejects the name if it contains any listed character. Example: "Plan:A" returns False
        ' and "Plan-A" returns True. Empty names pass.
        Dim BadLst As New List(Of String)({"\", "<", ">", "/", "?", Chr(34), ":", ";", "*", "|", ",", "=", "`"})
        For Each BadChr In BadLst
            If ChkNam.Contains(BadChr) Then
                IsValid = False
                Exit For
            End If
        Next
        Return IsValid
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function VersionTrue(CurEdt As Editor) As System.Version
        ' _VERNUM with letters stripped by StripAlpha is parsed into a System.Version. CurrWindow
        ' and PixelUnits compare it with 19.2.7.
        Return New System.Version(Application.GetSystemVariable("_VERNUM").ToString.StripAlpha(True))
    End Function
    Public Function VersionNum(CurEdt As Editor) As Single
        Dim TmpVal As Single = 0
        ' Val stops at the second dot, so "19.2.07" becomes 19.2. Formatting as "0.0" and parsing
        ' again keeps one decimal place.
        TmpVal = Val(Application.GetSystemVariable("_VERNUM"))
        Return TmpVal.ToString("0.0").ToSingle
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Function WindowsRect(CurEdt As Editor) As System.Drawing.Rectangle
        ' Position and size of the main window in screen pixels.
        Dim RetVal As New System.Drawing.Rectangle(Application.MainWindow.GetLocation, Application.MainWindow.GetSize)  'Dimensions of main window
        Return RetVal
    End Function
    '-----------------------------------------------------------------------------------------------------
    Public Sub ZoomAll(CurEdt As Editor)
        Application.AcadApplication.ZoomAll()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub ZoomCenter(CurEdt As Editor, CenPnt As Point3d, Optional SclFac As Double = 0)
        ' A scale of 0 means the current VIEWSIZE is kept, so the view only recentres. The Z of
        ' the centre is forced to 0.
        If SclFac = 0 Then SclFac = Application.GetSystemVariable("VIEWSIZE")
        Application.AcadApplication.ZoomCenter({CenPnt.X, CenPnt.Y, 0}, SclFac)
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub ZoomExtents(CurEdt As Editor)
        Application.AcadApplication.ZoomExtents()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Public Sub ZoomWindow(CurEdt As Editor, CorPt1 As Point3d, CorPt2 As Point3d, Optional PadPer As Single = 0)
        ' Pads each side by PadPer times the window's extent. Example: corners (0,0) and (10,20)
        ' with 0.1 give (-1,-2) to (11,22).
        Dim ExtMin1 As Double = CorPt1.X - ((CorPt2.X - CorPt1.X) * PadPer)
        Dim ExtMin2 As Double = CorPt1.Y - ((CorPt2.Y - CorPt1.Y) * PadPer)
        Dim ExtMax1 As Double = CorPt2.X + ((CorPt2.X - CorPt1.X) * PadPer)
        Dim ExtMax2 As Double = CorPt2.Y + ((CorPt2.Y - CorPt1.Y) * PadPer)

        ' Below 0.5 units on either side, the view centres on the middle of the padded window with a
        ' view height of 1.
        If (ExtMax1 - ExtMin1 < 0.5 OrElse ExtMax2 - ExtMin2 < 0.5) Then            'Window too small, zoom on center
            Application.AcadApplication.ZoomCenter({(ExtMin1 + ExtMax1) / 2, (ExtMin2 + ExtMax2) / 2}, 1.0)
        Else
            Application.AcadApplication.ZoomWindow({ExtMin1, ExtMin2}, {ExtMax1, ExtMax2})
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------------
    Private Function PixelUnits(NumPix As Integer) As Double
        ' Converts a pixel count to drawing units: VIEWSIZE over the screen height in pixels,
        ' times NumPix. Example: VIEWSIZE 100 on an 800-pixel-high screen gives 0.125 per pixel,
        ' so 16 pixels are 2 units.
        Dim ScnSiz As New Point2d
        Dim ChkVer As System.Version = VersionTrue(ActEdt)
        Dim Comp2 As New Version(19, 2, 7)
        If ChkVer.CompareTo(Comp2) < 0 Then
            Dim scrpt As Point3d = Application.GetSystemVariable("SCREENSIZE")
            ScnSiz = SupExtPoint3d.To2D(scrpt)
        Else
            ScnSiz = Application.GetSystemVariable("SCREENSIZE")
        End If
        Dim VwpSiz As Double = Application.GetSystemVariable("VIEWSIZE")
        Return VwpSiz / ScnSiz.Y * NumPix
    End Function
End Module
