' Wraps BricsCAD editor prompts, selections and view queries in functions that work with the
' program's PointXYZ values and Long handle numbers instead of Point3d and ObjectId. Most prompt
' functions follow one pattern: build an options object, call the editor held in ActEdt, and on OK
' status copy the result into a ByRef argument and return True, leaving that argument as it was
' otherwise. The selection functions turn paired type and value arrays into a SelectionFilter and
' collect the handle values of the chosen entities. GetVariableX reaches open drawings through a
' late-bound COM application object instead of the managed document list.
Imports System.Runtime.InteropServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Public Module AcdApp
    '-----------------------------------------------------BricsCAD Change
    Public Function CurrWindowX() As List(Of PointXYZ)
        '----------------------------------------------------------------------------------------
        ' Returns the corners of the Drawing Window at the Current View 
        '----------------------------------------------------------------------------------------
        CurrWindowX = New List(Of PointXYZ)

        Dim LowerLeft As Point3d
        Dim UpperRight As Point3d
        Dim Center As Point3d
        Dim ViewHeight As Double

        Dim VSMIN As Point3d
        Dim VSMAX As Point3d

        ' VSMIN and VSMAX are used only for the width-to-height ratio of their box; the window's
        ' actual size and position come from VIEWSIZE, which is the height, and VIEWCTR, which is
        ' the center.
        VSMIN = Application.GetSystemVariable("VSMIN")
        LowerLeft = VSMIN

        VSMAX = Application.GetSystemVariable("VSMAX")
        UpperRight = VSMAX

        Center = Application.GetSystemVariable("VIEWCTR")
        ViewHeight = Application.GetSystemVariable("VIEWSIZE")

        Dim ViewWidth As Double

        ' The width is the view height scaled by the box's aspect ratio. For example, VIEWSIZE 100
        ' with a box 300 wide and 150 high gives a width of 200.
        ViewWidth = ViewHeight * Math.Abs(UpperRight.X - LowerLeft.X) / Math.Abs(UpperRight.Y - LowerLeft.Y)

        ' Corners are added lower-left, upper-left, upper-right, lower-right, all at Z = 0. With
        ' center (50,50) and the sizes above, they are (-50,0), (-50,100), (150,100) and (150,0).
        CurrWindowX.Add(XYZ2PNT(Center.X - ViewWidth * 0.5, Center.Y - ViewHeight * 0.5, 0.0))
        CurrWindowX.Add(XYZ2PNT(Center.X - ViewWidth * 0.5, Center.Y + ViewHeight * 0.5, 0.0))
        CurrWindowX.Add(XYZ2PNT(Center.X + ViewWidth * 0.5, Center.Y + ViewHeight * 0.5, 0.0))
        CurrWindowX.Add(XYZ2PNT(Center.X + ViewWidth * 0.5, Center.Y - ViewHeight * 0.5, 0.0))
    End Function
    Public Function GetSelectSetX(TypKey As Array, TypVal As Array, Optional PntMth As String = "", Optional PntCol As PointXYZ() = Nothing) As List(Of Long)
        '-----------------------------------------------------------------'-----------------------------------------------------------------
        'To return a list of handle of object for TypeValue with their value
        '-----------------------------------------------------------------'-----------------------------------------------------------------
        Dim TpVl As TypedValue()
        Dim Fltr As SelectionFilter
        ' PtRs is assigned only when PntMth is empty or is one of the five codes handled below.
        Dim PtRs As PromptSelectionResult = Nothing

        GetSelectSetX = New List(Of Long)

        ' TypKey and TypVal are paired by index, so TypVal needs at least as many entries as
        ' TypKey. Each pair becomes one filter term, such as a group code with the value it must
        ' match.
        ReDim TpVl(TypKey.Length - 1)
        For i As Long = 0 To TypKey.Length - 1
            TpVl(i) = New TypedValue(TypKey(i), TypVal(i))
        Next

        Fltr = New SelectionFilter(TpVl)
        ' An empty PntMth selects from the whole drawing through the filter, and PntCol is then
        ' ignored.
        If PntMth = "" Then
            PtRs = ActEdt.SelectAll(Fltr)
        Else
            ' The points are copied into a Point3dCollection because the polygon and fence
            ' selections take the whole collection at once.
            Dim TrtCol As New Point3dCollection
            For Each Pt As PointXYZ In PntCol
                TrtCol.Add(New Point3d(Pt.X, Pt.Y, Pt.Z))
            Next

            Select Case PntMth
                ' "C" and "W" use only the first two points, as opposite window corners. "CP", "F"
                ' and "WP" use every point, in order, as polygon or fence vertices.
                Case "C"
                    PtRs = ActEdt.SelectCrossingWindow(TrtCol(0), TrtCol(1), Fltr)
                Case "CP"
                    PtRs = ActEdt.SelectCrossingPolygon(TrtCol, Fltr)
                Case "F"
                    PtRs = ActEdt.SelectFence(TrtCol, Fltr)
                Case "W"
                    PtRs = ActEdt.SelectWindow(TrtCol(0), TrtCol(1), Fltr)
                Case "WP"
                    PtRs = ActEdt.SelectWindowPolygon(TrtCol, Fltr)
            End Select
        End If

        ' A selection that finds nothing yields a Nothing value, and the empty list is then
        ' returned.
        If Not (PtRs.Value Is Nothing) Then

            Dim SetSel As SelectionSet = PtRs.Value
            Using ObjIdColl = New ObjectIdCollection(SetSel.GetObjectIds())
                For Each ObjId As ObjectId In ObjIdColl
                    ' Only valid ids contribute, each stored as its handle's Long value, so
                    ' callers get handle numbers rather than session ObjectIds.
                    If ObjId.IsValid Then
                        GetSelectSetX.Add(ObjId.Handle.Value)
                    End If
                Next
            End Using
        End If

    End Function
    '-----------------------------------------------------BricsCAD Change
    Public Function GetVariableX(ByVal DwgNam As String, ByVal VarNam As String) As Object
        '----------------------------------------------------------------------------------------
        ' Returns the System Variable Value of the given Drawing
        '----------------------------------------------------------------------------------------
        GetVariableX = Nothing
        ' GetActiveObject attaches to the running object registered under the string ComAppString
        ' returns for ActEdt. Documents, FullName and GetVariable below are all late-bound calls
        ' on it.
        Dim BrxApp As Object = Marshal.GetActiveObject(ComAppString(ActEdt))
        ' A name containing a folder separator is taken as a full path and compared ignoring case; if no
        ' open drawing matches, Nothing is returned.
        If DwgNam.Contains(IO.Path.DirectorySeparatorChar) Then
            For Each Doc In BrxApp.Documents
                If UCase(Doc.FullName) = DwgNam.ToUpper Then
                    GetVariableX = Doc.GetVariable(VarNam)
                    Exit For
                End If
            Next
        Else
            ' A name without a folder separator indexes the Documents collection directly, so the
            ' lookup depends on the name that collection gives the drawing.
            GetVariableX = BrxApp.Documents(DwgNam).GetVariable(VarNam)
        End If
        ' Only the local reference is dropped; no explicit COM release call is made.
        BrxApp = Nothing
    End Function
    '-----------------------------------------------------BricsCAD Change
    Public Function PmtGetCorner(ByVal Prompt As String, ByVal BasPnt As PointXYZ, ByRef RetPnt As PointXYZ) As Boolean
        '----------------------------------------------------------------------------------------
        ' Prompts the user for Corner Input with Rubber Band effect and returns the Value
        '----------------------------------------------------------------------------------------
        PmtGetCorner = False
        ' Any Teigha exception raised during the prompt turns into a False result.
        Try
            Dim PmtBasPnt As New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
            Dim CorOpt As Bricscad.EditorInput.PromptCornerOptions
            ' The vbCrLf prefix starts the prompt on a fresh line, and the rubber-band rectangle
            ' is drawn from BasPnt to the cursor.
            CorOpt = New Bricscad.EditorInput.PromptCornerOptions(vbCrLf & Prompt, PmtBasPnt)
            ' Enter gives a None status, which returns False just as cancel does, and RetPnt is
            ' left unchanged.
            CorOpt.AllowNone = True
            Dim GetCor As Bricscad.EditorInput.PromptPointResult
            GetCor = ActEdt.GetCorner(CorOpt)
            If GetCor.Status = Bricscad.EditorInput.PromptStatus.OK Then
                RetPnt.X = GetCor.Value.X
                RetPnt.Y = GetCor.Value.Y
                RetPnt.Z = GetCor.Value.Z
                PmtGetCorner = True
            End If
        Catch ex As Teigha.Runtime.Exception
            PmtGetCorner = False
        End Try
    End Function
    '-----------------------------------------------------BricsCAD Change
    Public Function PmtGetDirection(ByVal Prompt As String, ByVal BasPnt As PointXYZ, ByRef RetAzi As Double, ByVal UseBas As Boolean) As Boolean
        '----------------------------------------------------------------------------------------
        ' Prompts the user for Direction Input with Rubber Band effect and returns the Value
        '----------------------------------------------------------------------------------------
        Dim DirOpt As Bricscad.EditorInput.PromptAngleOptions
        ' Cancel or a keyword answer returns False and leaves RetAzi unchanged. Enter is refused
        ' because AllowNone is False.
        PmtGetDirection = False
        DirOpt = New Bricscad.EditorInput.PromptAngleOptions(vbCrLf & Prompt)
        If UseBas Then
            Dim PmtBasPnt = New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
            DirOpt.BasePoint = PmtBasPnt
            DirOpt.UseBasePoint = True
        End If
        DirOpt.AllowArbitraryInput = True
        DirOpt.AllowZero = True
        DirOpt.AllowNone = False
        ' The branches below treat the returned radians as counterclockwise from the X axis. They
        ' convert that angle to an azimuth in degrees, measured clockwise from north.
        DirOpt.UseAngleBase = False
        Dim GetDir As Bricscad.EditorInput.PromptDoubleResult
        GetDir = ActEdt.GetAngle(DirOpt)
        If GetDir.Status = Bricscad.EditorInput.PromptStatus.OK Then
            Dim PmtDis = GetDir.Value
            ' Each branch equals 90 minus the angle in degrees, wrapped into 0..360. For example,
            ' 0 gives 90, π/2 gives 0, 3π/4 gives 270 + 45 = 315, π gives 270, and 1.5π gives 180.
            ' Shared boundaries go to the earlier branch, so north comes back as 0. A value
            ' outside 0..2π leaves RetAzi unchanged, yet the function still returns True.
            If PmtDis >= 0 AndAlso PmtDis <= Math.PI / 2 Then
                RetAzi = 90.0 - GetDir.Value / Math.PI * 180
            ElseIf PmtDis >= Math.PI / 2 AndAlso PmtDis <= Math.PI Then
                RetAzi = 270.0 + (Math.PI - GetDir.Value) / Math.PI * 180
            ElseIf PmtDis >= Math.PI AndAlso PmtDis <= Math.PI * 1.5 Then
                RetAzi = 270.0 - (GetDir.Value - Math.PI) / Math.PI * 180
            ElseIf PmtDis >= Math.PI * 1.5 AndAlso PmtDis <= Math.PI * 2 Then
                RetAzi = 90.0 + (Math.PI * 2 - GetDir.Value) / Math.PI * 180
            End If
            PmtGetDirection = True
        ElseIf GetDir.Status = Bricscad.EditorInput.PromptStatus.Keyword Then
            Return False
        End If
    End Function
    '-----------------------------------------------------BricsCAD Change
    Public Function PmtGetDistance(ByVal Prompt As String, ByVal BasPnt As PointXYZ, ByRef RetDis As Double, ByVal UseBas As Boolean) As Boolean
        '----------------------------------------------------------------------------------------
        ' Prompts the user for Distance Input with Rubber Band effect and returns the Value
        '----------------------------------------------------------------------------------------
        Dim DisOpt As Bricscad.EditorInput.PromptDistanceOptions
        PmtGetDistance = False
        DisOpt = New Bricscad.EditorInput.PromptDistanceOptions(vbCrLf & Prompt)
        If UseBas Then
            Dim PmtBasPnt As New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
            DisOpt.BasePoint = PmtBasPnt
            DisOpt.UseBasePoint = True
        End If
        DisOpt.AllowNone = True
        DisOpt.AllowZero = True
        ' The incoming RetDis is offered as the default. Enter returns True without touching
        ' RetDis, so the caller's value is kept either way.
        DisOpt.DefaultValue = RetDis
        ' Only2d measures a picked distance in the XY plane and ignores Z differences.
        DisOpt.Only2d = True
        Dim distanceRes As Bricscad.EditorInput.PromptDoubleResult = ActEdt.GetDistance(DisOpt)
        If distanceRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
            RetDis = distanceRes.Value
            PmtGetDistance = True
        ElseIf distanceRes.Status = Bricscad.EditorInput.PromptStatus.None Then
            PmtGetDistance = True
        End If
    End Function
    '----------------------------------------------------------------------------------------
    Public Function PmtGetKeyWord(ByVal Prompt As String, ByVal KeyStr As String, Optional ByVal DefKey As String = "",
                                  Optional ByVal ArbInp As Boolean = False) As String
        '-----------------------------------------------------BricsCAD Change
        ' Prompts the user for Key Words
        '----------------------------------------------------------------------------------------
        PmtGetKeyWord = ""
        Dim KeyOpt As Bricscad.EditorInput.PromptKeywordOptions
        ' KeyStr holds space-separated keywords, which are shown slash-separated in brackets. For
        ' example, "Yes No" becomes "[Yes/No] : " after the prompt text.
        KeyOpt = New Bricscad.EditorInput.PromptKeywordOptions(Environment.NewLine & Prompt & "[" & Replace(KeyStr, " ", "/") & "] : ", KeyStr)
        KeyOpt.AllowNone = True
        KeyOpt.AllowArbitraryInput = ArbInp
        ' DefKey becomes the default only when it exactly matches one of the keywords, since
        ' List.Contains compares case-sensitively.
        If SupExtStrings.IsValid(DefKey) Then
            Dim KeyList As New List(Of String)(KeyStr.Split(" "))
            If KeyList.Contains(DefKey) Then KeyOpt.Keywords.Default = DefKey
        End If
        Dim StrRes As Bricscad.EditorInput.PromptResult = ActEdt.GetKeywords(KeyOpt)
        ' OK and Enter both return the editor's StringResult, while cancel and other statuses
        ' return the empty string. With ArbInp set, an OK result can be text that is not one of
        ' the keywords.
        If StrRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
            PmtGetKeyWord = StrRes.StringResult
        ElseIf StrRes.Status = Bricscad.EditorInput.PromptStatus.None Then
            PmtGetKeyWord = StrRes.StringResult
        End If
    End Function
    '-----------------------------------------------------BricsCAD Change
    Public Function PmtGetInteger(ByVal Prompt As String, ByVal DefVal As Integer, ByRef RetVal As Integer) As Boolean
        '----------------------------------------------------------------------------------------
        ' Prompts the user for Integer Input and returns the Value
        '----------------------------------------------------------------------------------------
        PmtGetInteger = False
        Dim IntOpt As Bricscad.EditorInput.PromptIntegerOptions
        IntOpt = New Bricscad.EditorInput.PromptIntegerOptions(vbCrLf & Prompt)
        ' The editor refuses zero and accepts negatives, and DefVal is offered as the default.
        IntOpt.AllowZero = False
        IntOpt.AllowNegative = True
        IntOpt.DefaultValue = DefVal
        Dim IntRes As Bricscad.EditorInput.PromptIntegerResult = ActEdt.GetInteger(IntOpt)
        ' Any status other than OK, Enter included, returns False and leaves RetVal unchanged.
        If IntRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
            RetVal = IntRes.Value
            PmtGetInteger = True
        End If
    End Function
    '-----------------------------------------------------BricsCAD Change
    Public Function PmtGetObject(ByVal Prompt As String, ByRef PikHnd As Long, ByRef PikPnt As PointXYZ, _
                                 Optional ByVal TypFlt As String = "", Optional ByRef KeyStr As String = "") As Boolean
        ' Returns the Object Handle, and the Pick Point, of the Object picked by the user.
        ' If the user cancels the Input, Returns PikHnd = 0L
        ' Optionally a Type Filter can be defined
        '
        PmtGetObject = False
        Try
            Dim EntOpt As Bricscad.EditorInput.PromptEntityOptions
            EntOpt = New Bricscad.EditorInput.PromptEntityOptions(vbCrLf & Prompt)
            ' TypFlt is a comma-separated list of entity type names, compared case-insensitively,
            ' e.g. "line,ARC". Names not listed below add nothing.
            If SupExtStrings.IsValid(TypFlt) Then
                ' The reject message is set before any AddAllowedClass call, which is the order
                ' the editor requires once allowed classes are restricted.
                EntOpt.SetRejectMessage(vbCrLf & "Select only " & TypFlt & " objects !!!")
                Dim TypStr = New List(Of String)(TypFlt.Split(","))
                For Each Typ As String In TypStr
                    Select Case Typ.ToUpper
                        Case "3DFACE" : EntOpt.AddAllowedClass(GetType(Face), True)
                        Case "3DPOLYLINE" : EntOpt.AddAllowedClass(GetType(Polyline3d), True)
                        Case "ARC" : EntOpt.AddAllowedClass(GetType(Arc), True)
                        Case "CIRCLE" : EntOpt.AddAllowedClass(GetType(Circle), True)
                        ' Dimension is added with exact-match False, so every derived dimension
                        ' type passes; every other name here matches its class exactly.
                        Case "DIMENSION" : EntOpt.AddAllowedClass(GetType(Dimension), False)
                        Case "ELLIPSE" : EntOpt.AddAllowedClass(GetType(Ellipse), True)
                        ' Raster images are allowed only when HasImages(ActEdt) is true, and
                        ' otherwise "IMAGE" adds nothing.
                        Case "IMAGE" : If HasImages(ActEdt) Then EntOpt.AddAllowedClass(GetType(RasterImage), True)
                        Case "INSERT" : EntOpt.AddAllowedClass(GetType(BlockReference), True)
                        Case "LINE" : EntOpt.AddAllowedClass(GetType(Line), True)
                        Case "LWPOLYLINE" : EntOpt.AddAllowedClass(GetType(Polyline), True)
                        Case "MLINE" : EntOpt.AddAllowedClass(GetType(Mline), True)
                        Case "MTEXT" : EntOpt.AddAllowedClass(GetType(MText), True)
                        Case "POINT" : EntOpt.AddAllowedClass(GetType(DBPoint), True)
                        ' POLYLINE admits both the 2D and 3D polyline classes, while LWPOLYLINE
                        ' maps to the Polyline class.
                        Case "POLYLINE" : EntOpt.AddAllowedClass(GetType(Polyline2d), True) : EntOpt.AddAllowedClass(GetType(Polyline3d), True)
                        Case "REGION" : EntOpt.AddAllowedClass(GetType(Region), True)
                        Case "SOLID" : EntOpt.AddAllowedClass(GetType(Solid), True)
                        Case "SPLINE" : EntOpt.AddAllowedClass(GetType(Spline), True)
                        Case "TABLE" : EntOpt.AddAllowedClass(GetType(Table), True)
                        Case "TEXT" : EntOpt.AddAllowedClass(GetType(DBText), True)
                        Case "VIEWPORT" : EntOpt.AddAllowedClass(GetType(Viewport), True)
                    End Select
                Next
            End If
            ' When keywords are given, the prompt is replaced by one that lists them
            ' slash-separated in brackets, and the same string is accepted as keyword input.
            If SupExtStrings.IsValid(KeyStr) Then EntOpt.SetMessageAndKeywords(Prompt & "[" & Replace(KeyStr, " ", "/") & "] : ", KeyStr)
            EntOpt.AllowNone = True
            ' Objects on locked layers can still be picked.
            EntOpt.AllowObjectOnLockedLayer = True
            Dim PikRes As Bricscad.EditorInput.PromptEntityResult
            PikRes = ActEdt.GetEntity(EntOpt)
            If PikRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
                PikHnd = PikRes.ObjectId.Handle.Value
                PikPnt.X = PikRes.PickedPoint.X
                PikPnt.Y = PikRes.PickedPoint.Y
                PikPnt.Z = PikRes.PickedPoint.Z
                PmtGetObject = True
            ElseIf PikRes.Status = Bricscad.EditorInput.PromptStatus.Keyword Then
                PikHnd = 0L
                KeyStr = PikRes.StringResult
                PmtGetObject = True
            End If
        Catch ex As Teigha.Runtime.Exception
            ' Teigha exceptions are echoed to the command line, and the function then returns
            ' False.
            EchoString(ActEdt, ex.ToString, True)
        Finally
            ' The trailing newline is written whatever the outcome, so later output starts on its
            ' own line.
            ActEdt.WriteMessage(vbCrLf)
        End Try
    End Function
    '-----------------------------------------------------BricsCAD Change
    Public Function PmtGetObjNested(ByVal Prompt As String, ByRef PikHnd As Long, ByRef PikPnt As PointXYZ) As Boolean
        '----------------------------------------------------------------------------------------
        ' Returns the Object Handle, and the Pick Point, of the Object picked by the user.
        ' If the user cancels the Input, Returns PikHnd = 0L
        '----------------------------------------------------------------------------------------
        PmtGetObjNested = False
        Try
            Dim EntOpt As Bricscad.EditorInput.PromptNestedEntityResult
            ' The handle returned is that of the innermost entity under the pick, which may lie
            ' inside a block definition rather than in the current space.
            EntOpt = ActEdt.GetNestedEntity(vbCrLf & Prompt)
            If EntOpt.Status = Bricscad.EditorInput.PromptStatus.OK Then
                PikHnd = EntOpt.ObjectId.Handle.Value
                PikPnt.X = EntOpt.PickedPoint.X
                PikPnt.Y = EntOpt.PickedPoint.Y
                PikPnt.Z = EntOpt.PickedPoint.Z
                PmtGetObjNested = True
            End If
        Finally
            ' There is no Catch here, so an exception still gets the newline and then propagates
            ' to the caller.
            ActEdt.WriteMessage(vbCrLf)
        End Try
    End Function
    '-----------------------------------------------------BricsCAD Change
    Public Function PmtGetPoint(ByVal Prompt As String, ByVal BasPnt As PointXYZ, ByRef RetPnt As PointXYZ, ByVal UseBas As Boolean,
                                Optional ByVal AllNon As Boolean = False) As Boolean
        '----------------------------------------------------------------------------------------
        ' Prompts the user for Point Input and returns the Value
        '----------------------------------------------------------------------------------------
        PmtGetPoint = False
        Try
            Dim PntOpt As Bricscad.EditorInput.PromptPointOptions
            PntOpt = New Bricscad.EditorInput.PromptPointOptions(vbCrLf & Prompt)
            If UseBas Then
                Dim PmtBasPnt As New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
                PntOpt.BasePoint = PmtBasPnt
                PntOpt.UseBasePoint = True
            End If
            PntOpt.AllowNone = True
            Dim PntRes As Bricscad.EditorInput.PromptPointResult
            PntRes = ActEdt.GetPoint(PntOpt)
            If PntRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
                RetPnt.X = PntRes.Value.X
                RetPnt.Y = PntRes.Value.Y
                RetPnt.Z = PntRes.Value.Z
                PmtGetPoint = True
            ElseIf AllNon And PntRes.Status = Bricscad.EditorInput.PromptStatus.None Then
                RetPnt.X = Double.NaN
                RetPnt.Y = Double.NaN
                RetPnt.Z = Double.NaN
                PmtGetPoint = True
            End If
        Catch ex As Teigha.Runtime.Exception
            ' A Teigha exception returns False and leaves RetPnt as it was.
            PmtGetPoint = False
        End Try
    End Function
    '-----------------------------------------------------BricsCAD Change
    Public Function PmtGetReal(ByVal Prompt As String, ByVal DefVal As Double, ByRef RetDbl As Double) As Boolean
        '----------------------------------------------------------------------------------------
        ' Prompts the user for Double Input and returns the Value
        '----------------------------------------------------------------------------------------
        PmtGetReal = False
        Dim DblOpt As Bricscad.EditorInput.PromptDoubleOptions
        DblOpt = New Bricscad.EditorInput.PromptDoubleOptions(vbCrLf & Prompt)
        DblOpt.AllowZero = True
        DblOpt.AllowNegative = True
        DblOpt.AllowNone = True
        ' Passing Double.MinValue means no default is offered at the prompt.
        If DefVal > Double.MinValue Then DblOpt.DefaultValue = DefVal
        Dim DblRes As Bricscad.EditorInput.PromptDoubleResult = ActEdt.GetDouble(DblOpt)
        ' Any status other than OK, Enter included, returns False and leaves RetDbl unchanged.
        If DblRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
            RetDbl = DblRes.Value
            PmtGetReal = True
        End If
    End Function
    Public Function PmtGetSelection(Prompt As String, SelTyp As Array, SelDat As Array) As List(Of Long)

        '-----------------------------------------------------------------
        'To create a selection set and return a list of handle of the entity selected
        '-----------------------------------------------------------------
        Dim SelHnd As New List(Of Long)

        ' This function uses the active document's editor directly rather than ActEdt, and it
        ' writes the prompt as a separate message before the selection starts.
        Dim Edt As Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Edt.WriteMessage(vbCrLf & Prompt & vbCr)

        ' The filter array is sized from SelTyp's upper bound, so SelDat must have entries up to
        ' the same index.
        Dim TpVl(UBound(SelTyp, 1)) As TypedValue
        For j As Long = 0 To UBound(SelTyp, 1)
            TpVl(j) = New TypedValue(SelTyp(j), SelDat(j))
        Next

        Dim Fltr = New SelectionFilter(TpVl)
        Dim RetObj As PromptSelectionResult = Edt.GetSelection(Fltr)

        ' Nothing selected, or a cancelled selection, gives an empty list. Ids are added without
        ' the IsValid test that GetSelectSetX applies.
        If Not (IsNothing(RetObj.Value)) Then
            Dim SetSel As SelectionSet = RetObj.Value
            Dim ObjIdColl = New ObjectIdCollection(SetSel.GetObjectIds())
            For Each ObjId As ObjectId In ObjIdColl
                SelHnd.Add(ObjId.Handle.Value)
            Next
        End If

        PmtGetSelection = SelHnd
    End Function
    '-----------------------------------------------------BricsCAD Change
    Public Function PmtGetString(ByVal Prompt As String, ByVal DefVal As String, ByRef RetVal As String) As Boolean
        '----------------------------------------------------------------------------------------
        ' Prompts the user for String Input and returns the Value
        '----------------------------------------------------------------------------------------
        PmtGetString = False
        Dim StrOpt As Bricscad.EditorInput.PromptStringOptions
        StrOpt = New Bricscad.EditorInput.PromptStringOptions(vbCrLf & Prompt)
        ' DefVal is offered as the default. A result other than OK returns False and leaves RetVal
        ' unchanged.
        StrOpt.DefaultValue = DefVal
        Dim StrRes As Bricscad.EditorInput.PromptResult = ActEdt.GetString(StrOpt)
        If StrRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
            RetVal = StrRes.StringResult
            PmtGetString = True
        End If
    End Function

End Module
