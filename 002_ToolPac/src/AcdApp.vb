' Wraps the IntelliCAD editor for the rest of the tool set. It works out the corners of the
' current view from system variables, builds filtered selection sets and returns entity handles as
' Long values, reads a drawing's system variable through the running COM application object, and
' puts simple calls over the editor prompts. The prompt helpers mostly return a Boolean for
' success and pass the entered value back through a ByRef argument, which is only written when the
' prompt succeeds. Coordinates are moved between PointXYZ and Point3d one component at a time.
Imports System.Collections.Generic
Imports GenTypeDef
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports SupExt.SupExtEditor
Imports IntelliCAD.EditorInput
Imports IntelliCAD
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.Runtime
Imports SupExt
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Public Module AcdApp

    ''' <summary>
    ''' The view height comes from VIEWSIZE and the width is scaled by the screen aspect ratio
    ''' (VSMAX minus VSMIN), so the four corners enclose what is on screen around VIEWCTR, with Z
    ''' set to 0.
    ''' </summary>
    Public Function CurrWindowX() As List(Of PointXYZ)
        '-----------------------------------------------------------------
        'Report the current graph corners coordinates
        '-----------------------------------------------------------------
        Dim CrWdVl As New List(Of PointXYZ)

        Dim VsMn As Point3d = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("VSMIN")
        Dim VsMx As Point3d = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("VSMAX")
        Dim VwCn As Point3d = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("VIEWCTR")
        Dim VwSz As Double = CDbl(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("VIEWSIZE"))
        ' Example: VIEWSIZE 100 with VSMIN (0,0) and VSMAX (300,200) gives width 100*300/200 =
        ' 150.
        Dim VwDw As Double = VwSz * Math.Abs(VsMx.X - VsMn.X) / Math.Abs(VsMx.Y - VsMn.Y)

        ' Corners are added as lower-left, upper-left, upper-right, lower-right. With centre
        ' (50,50) and the sizes above this gives (-25,0), (-25,100), (125,100), (125,0).
        CrWdVl.Add(XYZ2PNT(VwCn.X - VwDw * 0.5, VwCn.Y - VwSz * 0.5, 0))
        CrWdVl.Add(XYZ2PNT(VwCn.X - VwDw * 0.5, VwCn.Y + VwSz * 0.5, 0))
        CrWdVl.Add(XYZ2PNT(VwCn.X + VwDw * 0.5, VwCn.Y + VwSz * 0.5, 0))
        CrWdVl.Add(XYZ2PNT(VwCn.X + VwDw * 0.5, VwCn.Y - VwSz * 0.5, 0))

        CurrWindowX = CrWdVl
    End Function
    ''' <summary>
    ''' TypKey and TypVal are parallel arrays of group codes and values that are combined into a
    ''' SelectionFilter. With no PntMth the whole drawing is searched; otherwise PntCol supplies the
    ''' points for a window (W), crossing (C), window polygon (WP), crossing polygon (CP) or fence
    ''' (F). Handles of the valid selected objects are returned, and the list is empty when nothing
    ''' matches.
    ''' </summary>
    Public Function GetSelectSetX(TypKey As Array, TypVal As Array, Optional PntMth As String = "", Optional PntCol As PointXYZ() = Nothing) As List(Of Long)
        '-----------------------------------------------------------------'-----------------------------------------------------------------
        'To return a list of handle of object for TypeValue with their value
        '-----------------------------------------------------------------'-----------------------------------------------------------------
        Dim TpVl As TypedValue()
        Dim Fltr As SelectionFilter
        Dim PtRs As PromptSelectionResult = Nothing

        GetSelectSetX = New List(Of Long)

        ' The filter is sized from TypKey, so TypVal must hold at least as many entries, pair by
        ' pair.
        ReDim TpVl(TypKey.Length - 1)
        For i As Long = 0 To TypKey.Length - 1
            TpVl(i) = New TypedValue(TypKey(i), TypVal(i))
        Next

        Fltr = New SelectionFilter(TpVl)
        If PntMth = "" Then
            PtRs = ActEdt.SelectAll(Fltr)
        Else
            Dim TrtCol As New Point3dCollection
            ' PntCol must be supplied whenever PntMth is not empty.
            For Each Pt As PointXYZ In PntCol
                TrtCol.Add(New Point3d(Pt.X, Pt.Y, Pt.Z))
            Next

            ' W and C read only the first two points as opposite corners; WP, CP and F use every
            ' point in order.
            Select Case PntMth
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

        ' Value is Nothing when the selection finds nothing, so the empty list is returned.
        If Not (PtRs.Value Is Nothing) Then

            Dim SetSel As SelectionSet = PtRs.Value
            Using ObjIdColl = New ObjectIdCollection(SetSel.GetObjectIds())
                For Each ObjId As ObjectId In ObjIdColl
                    ' Ids that are not valid are skipped, so the count can be lower than the
                    ' selection set's count.
                    If ObjId.IsValid Then
                        GetSelectSetX.Add(ObjId.Handle.Value)
                    End If
                Next
            End Using
        End If

    End Function
    ''' <summary>
    ''' The variable is read through late-bound COM on the application that ComAppString gives for
    ''' the active editor, so it can target any open drawing, not only the active one. Nothing is
    ''' returned when a full path matches no open document.
    ''' </summary>
    Public Function GetVariableX(DwgNam As String, VarNam As String) As Object
        '-----------------------------------------------------------------
        ' to report the value of a specific variable
        '-----------------------------------------------------------------

        Dim RetObj As Object = Nothing
        Dim AcdApp As Object = GetActiveObject(ComAppString(ActEdt))
        Dim Drw As Object
        ' A name containing a backslash is treated as a full path and compared case-insensitively
        ' with each document's FullName. Otherwise it is used directly as the key into the
        ' Documents collection.
        If DwgNam.Contains("\") Then
            For Each Drw In AcdApp.Documents
                If UCase(Drw.FullName) = DwgNam.ToUpper Then
                    RetObj = Drw.GetVariable(VarNam)
                    Exit For
                End If
            Next
        Else
            RetObj = AcdApp.Documents(DwgNam).GetVariable(VarNam)
        End If

        ' Only drops the local reference to the application object; the late-bound result is kept
        ' in RetObj.
        AcdApp = Nothing

        GetVariableX = RetObj

    End Function
    ''' <summary>
    ''' Shows a rubber-band rectangle from BasPnt and returns the opposite corner. Enter, cancel or
    ''' any exception gives False and leaves RetPnt unchanged.
    ''' </summary>
    Public Function PmtGetCorner(Prompt As String, BasPnt As PointXYZ, ByRef RetPnt As PointXYZ) As Boolean
        '-----------------------------------------------------------------
        ' to provide an information and return a point
        '-----------------------------------------------------------------
        Dim RetVal As Boolean = False
        Try
            Dim Bas As Point3d = New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
            Dim OptPtr As New PromptCornerOptions("" & vbCrLf & Prompt, Bas) With {.AllowNone = True}
            Dim PtrRes As PromptPointResult = ActEdt.GetCorner(OptPtr)
            If PtrRes.Status = PromptStatus.OK Then
                RetPnt.X = PtrRes.Value.X
                RetPnt.Y = PtrRes.Value.Y
                RetPnt.Z = PtrRes.Value.Z
                RetVal = True
            End If
        Catch ex As Exception
            RetVal = False
        End Try

        Return RetVal
    End Function
    ''' <summary>
    ''' GetAngle returns radians counterclockwise from the X axis. These are turned into an azimuth
    ''' in degrees, clockwise from north, which works out to (90 - degrees) wrapped into 0..360.
    ''' Enter on its own is not accepted, and zero is.
    ''' </summary>
    Public Function PmtGetDirection(Prompt As String, BasPnt As PointXYZ, ByRef RetAzi As Double, UseBas As Boolean) As Boolean
        '-----------------------------------------------------------------
        ' to provide an information and return a angle
        '-----------------------------------------------------------------
        Dim PtrRes As PromptDoubleResult
        Dim RetVal As Boolean = False
        Dim OptPtr As New PromptAngleOptions("" & vbCrLf & Prompt)
        If UseBas Then
            Dim Bas As Point3d = New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
            OptPtr.BasePoint = Bas
            OptPtr.UseBasePoint = True
        End If
        OptPtr.AllowArbitraryInput = True
        OptPtr.AllowZero = True
        OptPtr.AllowNone = False
        OptPtr.UseAngleBase = 0

        PtrRes = ActEdt.GetAngle(OptPtr)

        If PtrRes.Status = PromptStatus.OK Then
            ' The shared boundaries are taken by the earlier branch. Example: pi/6 (30 degrees)
            ' gives 90-30 = 60; 3pi/4 falls in the second branch, 270+45 = 315; pi gives 270;
            ' 3pi/2 gives 270-90 = 180.
            If PtrRes.Value >= 0 AndAlso PtrRes.Value <= Math.PI / 2 Then
                RetAzi = 90 - PtrRes.Value / Math.PI * 180
            ElseIf PtrRes.Value >= Math.PI / 2 AndAlso PtrRes.Value <= Math.PI Then
                RetAzi = 270 + (Math.PI - PtrRes.Value) / Math.PI * 180
            ElseIf PtrRes.Value >= Math.PI AndAlso PtrRes.Value <= 3 * Math.PI / 2 Then
                RetAzi = 270 - ((PtrRes.Value - Math.PI) / Math.PI * 180)
            ElseIf PtrRes.Value >= 3 * Math.PI / 2 AndAlso PtrRes.Value <= 2 * Math.PI Then
                RetAzi = 90 + ((2 * Math.PI - PtrRes.Value) / Math.PI * 180)
            End If
            RetVal = True
        End If

        Return RetVal
    End Function
    ''' <summary>
    ''' RetDis acts as both the default shown and the result. Only2d measures in the XY plane when
    ''' two points are picked.
    ''' </summary>
    Public Function PmtGetDistance(Prompt As String, BasPnt As PointXYZ, ByRef RetDis As Double, UseBas As Boolean) As Boolean
        '-----------------------------------------------------------------
        ' to provide an information and return a Double value
        '-----------------------------------------------------------------
        Dim RetVal As Boolean = False
        Dim PtrRes As PromptDoubleResult
        Dim OptPtr As New PromptDistanceOptions("" & vbCrLf & Prompt)

        If UseBas Then
            Dim Bas As Point3d = New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
            OptPtr.BasePoint = Bas
            OptPtr.UseBasePoint = True
        End If

        OptPtr.AllowNone = True
        OptPtr.AllowZero = True
        ' The incoming RetDis is offered as the default.
        OptPtr.DefaultValue = RetDis
        OptPtr.Only2d = True

        PtrRes = ActEdt.GetDistance(OptPtr)

        If PtrRes.Status = PromptStatus.OK Then
            RetDis = PtrRes.Value
            RetVal = True
        ElseIf PtrRes.Status = PromptStatus.None Then
            RetVal = True
        End If

        Return RetVal
    End Function
    ''' <summary>
    ''' KeyStr is a space-separated keyword list that is shown as a bracketed choice. For example,
    ''' "Yes No" displays "[Yes/No] : ". An empty string is returned when no keyword is given or the
    ''' prompt is cancelled.
    ''' </summary>
    Public Function PmtGetKeyWord(Prompt As String, KeyStr As String, Optional DefKey As String = "", Optional ArbInp As Boolean = False) As String
        '-----------------------------------------------------------------
        ' to provide an information and return the selected keyword
        '-----------------------------------------------------------------
        Dim RetStr As String = ""
        Dim PmtKey As New PromptKeywordOptions(Environment.NewLine & Prompt & "[" & Replace(KeyStr, " ", "/") & "] : ", KeyStr)
        PmtKey.AllowNone = True
        PmtKey.AllowArbitraryInput = ArbInp
        ' The default is set only when DefKey exactly matches (case included) one of the
        ' space-separated keywords; otherwise no default is offered.
        If IsValid(DefKey) AndAlso New List(Of String)(KeyStr.Split(" "c)).Contains(DefKey) Then
            PmtKey.Keywords.Default = DefKey
        End If

        Dim PtrRes As PromptResult = ActEdt.GetKeywords(PmtKey)

        If PtrRes.Status = PromptStatus.OK Then
            RetStr = PtrRes.StringResult
        End If

        PmtGetKeyWord = RetStr
    End Function
    ''' <summary>
    ''' Zero is rejected, negatives are accepted and DefVal is offered as the default. RetVal is
    ''' only written when the status is OK.
    ''' </summary>
    Public Function PmtGetInteger(Prompt As String, DefVal As Integer, ByRef RetVal As Integer) As Boolean
        '-----------------------------------------------------------------
        ' to provide an information and return a integer value
        '-----------------------------------------------------------------
        Dim RetValue As Boolean = False
        Dim PmtIpt As New PromptIntegerOptions("" & vbCrLf & Prompt) With {.AllowZero = False, .AllowNegative = True, .DefaultValue = DefVal}

        Dim PtrRes As PromptIntegerResult = ActEdt.GetInteger(PmtIpt)

        If PtrRes.Status = PromptStatus.OK Then
            RetVal = PtrRes.Value
            RetValue = True
        End If

        PmtGetInteger = RetValue
    End Function

    ''' <summary>
    ''' TypFlt is a comma-separated list of entity type names, each mapped to a managed class that
    ''' the pick accepts. Names that match no case are ignored. KeyStr is both input and output:
    ''' when the user enters a keyword, it is replaced by that keyword, PikHnd is set to 0 and True
    ''' is returned, so callers tell a keyword from a pick by PikHnd.
    ''' </summary>
    Public Function PmtGetObject(Prompt As String, ByRef PikHnd As Long, ByRef PikPnt As PointXYZ, Optional TypFlt As String = "", Optional ByRef KeyStr As String = "") As Boolean
        '-----------------------------------------------------------------
        ' to provide an information and return the handle of the selected entity and the point
        'on the object where the entity was selected, using the current UCS.
        '-----------------------------------------------------------------
        Dim RetValue As Boolean = False

        Try
            Dim PmtObj As New PromptEntityOptions("" & vbCrLf & Prompt)

            If IsValid(TypFlt) Then
                PmtObj.SetRejectMessage(vbCrLf & "Select only " & TypFlt & " objects !!!")
                ' Entries are split on commas without trimming, so they must be written without
                ' surrounding spaces to match a case.
                Dim TypList As New List(Of String)(TypFlt.Split(","))
                For Each Typ In TypList
                    Select Case Typ.ToUpper()
                        Case "3DFACE"
                            ' True asks for an exact class match; only DIMENSION passes False, so
                            ' every class derived from Dimension is accepted too.
                            PmtObj.AddAllowedClass(GetType(Face), True)
                        Case "3DPOLYLINE"
                            PmtObj.AddAllowedClass(GetType(Polyline3d), True)
                        Case "ARC"
                            PmtObj.AddAllowedClass(GetType(Arc), True)
                        Case "CIRCLE"
                            PmtObj.AddAllowedClass(GetType(Circle), True)
                        Case "DIMENSION"
                            PmtObj.AddAllowedClass(GetType(Dimension), False)
                        Case "ELLIPSE"
                            PmtObj.AddAllowedClass(GetType(Ellipse), True)
                        Case "IMAGE"
                            ' Raster images are only allowed when HasImages reports them for the
                            ' active editor.
                            If HasImages(ActEdt) Then
                                PmtObj.AddAllowedClass(GetType(RasterImage), True)
                            End If
                        Case "INSERT"
                            PmtObj.AddAllowedClass(GetType(BlockReference), True)
                        Case "LINE"
                            PmtObj.AddAllowedClass(GetType(Line), True)
                        Case "LWPOLYLINE"
                            PmtObj.AddAllowedClass(GetType(Polyline), True)
                        Case "MLINE"
                            PmtObj.AddAllowedClass(GetType(Mline), True)
                        Case "MTEXT"
                            PmtObj.AddAllowedClass(GetType(MText), True)
                        Case "POINT"
                            PmtObj.AddAllowedClass(GetType(DBPoint), True)
                        Case "POLYLINE"
                            ' POLYLINE accepts both 2D and 3D heavy polylines, while 3DPOLYLINE
                            ' accepts only the 3D kind.
                            PmtObj.AddAllowedClass(GetType(Polyline2d), True)
                            PmtObj.AddAllowedClass(GetType(Polyline3d), True)
                        Case "REGION"
                            PmtObj.AddAllowedClass(GetType(Region), True)
                        Case "SOLID"
                            PmtObj.AddAllowedClass(GetType(Solid), True)
                        Case "SPLINE"
                            PmtObj.AddAllowedClass(GetType(Spline), True)
                        Case "TABLE"
                            PmtObj.AddAllowedClass(GetType(Table), True)
                        Case "TEXT"
                            PmtObj.AddAllowedClass(GetType(DBText), True)
                        Case "VIEWPORT"
                            PmtObj.AddAllowedClass(GetType(Viewport), True)
                    End Select
                Next
            End If

            If IsValid(KeyStr) Then
                PmtObj.SetMessageAndKeywords(Prompt & "[" & (Replace(KeyStr, " ", "/")) & "] : ", KeyStr)
            End If

            PmtObj.AllowNone = True
            ' Entities on locked layers can still be picked.
            PmtObj.AllowObjectOnLockedLayer = True

            Dim PtrRes As PromptEntityResult = ActEdt.GetEntity(PmtObj)

            If PtrRes.Status = PromptStatus.OK Then
                PikHnd = PtrRes.ObjectId.Handle.Value
                PikPnt.X = PtrRes.PickedPoint.X
                PikPnt.Y = PtrRes.PickedPoint.Y
                PikPnt.Z = PtrRes.PickedPoint.Z
                RetValue = True
            ElseIf PtrRes.Status = PromptStatus.Keyword Then
                PikHnd = 0
                KeyStr = PtrRes.StringResult
                RetValue = True
            End If
        Catch ex As Exception
            ' Exceptions are echoed to the command line and the function returns False.
            ActEdt.EchoString(ex.ToString, True)
        Finally
            ' A new line is always written, so the next prompt starts on a clean line even after
            ' an error.
            ActEdt.WriteMessage(vbCrLf)
        End Try

        PmtGetObject = RetValue
    End Function
    ''' <summary>
    ''' GetNestedEntity picks through block references, so the handle is that of the entity inside
    ''' the block definition rather than the insert. There is no Catch here: exceptions reach the
    ''' caller after the trailing new line is written.
    ''' </summary>
    Public Function PmtGetObjNested(Prompt As String, ByRef PikHnd As Long, ByRef PikPnt As PointXYZ) As Boolean
        '-----------------------------------------------------------------
        'to provide an information and return the handle of the selected entity and the point
        'on the object where the entity was selected, using the current UCS.
        '->report only the internal object, not the block
        '-----------------------------------------------------------------
        Dim RetValue As Boolean = False
        Try
            Dim PtrRes As PromptNestedEntityResult = ActEdt.GetNestedEntity(vbCrLf & Prompt)
            If PtrRes.Status = PromptStatus.OK Then
                PikHnd = PtrRes.ObjectId.Handle.Value
                PikPnt.X = PtrRes.PickedPoint.X
                PikPnt.Y = PtrRes.PickedPoint.Y
                PikPnt.Z = PtrRes.PickedPoint.Z
                RetValue = True
            End If
        Finally
            ActEdt.WriteMessage(vbCrLf)
        End Try

        PmtGetObjNested = RetValue
    End Function
    ''' <summary>
    ''' AllowNone is always on. Without AllNon, Enter returns False; with AllNon, Enter returns True
    ''' and all three coordinates set to NaN, which callers can test with Double.IsNaN.
    ''' </summary>
    Public Function PmtGetPoint(Prompt As String, BasPnt As PointXYZ, ByRef RetPnt As PointXYZ, UseBas As Boolean, Optional AllNon As Boolean = False) As Boolean
        '-----------------------------------------------------------------
        ' to provide an information and return a point
        ' returned value are defined by the current UCS
        '-----------------------------------------------------------------
        Dim RetVal As Boolean = False
        Try
            Dim OptPtr As New PromptPointOptions("" & vbCrLf & Prompt)
            If UseBas Then
                Dim Bas As Point3d = New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
                OptPtr.BasePoint = Bas
                OptPtr.UseBasePoint = True
            End If
            OptPtr.AllowNone = True

            Dim PtrRes As PromptPointResult = ActEdt.GetPoint(OptPtr)

            If PtrRes.Status = PromptStatus.OK Then
                RetPnt.X = PtrRes.Value.X
                RetPnt.Y = PtrRes.Value.Y
                RetPnt.Z = PtrRes.Value.Z
                RetVal = True
            ElseIf AllNon And PtrRes.Status = PromptStatus.None Then
                RetPnt.X = Double.NaN
                RetPnt.Y = Double.NaN
                RetPnt.Z = Double.NaN
                RetVal = True
            End If

        Catch ex As Exception
            RetVal = False
        End Try

        Return RetVal
    End Function
    ''' <summary>
    ''' Zero and negatives are accepted, and Enter is allowed. RetDbl is only written when the
    ''' status is OK.
    ''' </summary>
    Public Function PmtGetReal(Prompt As String, DefVal As Double, ByRef RetDbl As Double) As Boolean
        '-----------------------------------------------------------------
        ' to provide an information and return a real number
        '-----------------------------------------------------------------
        Dim RetVal As Boolean = False
        Dim PmtDbl As New PromptDoubleOptions("" & vbCrLf & Prompt) With {.AllowZero = True, .AllowNegative = True, .AllowNone = True}
        ' Passing Double.MinValue means no default is offered.
        If DefVal > Double.MinValue Then
            PmtDbl.DefaultValue = DefVal
        End If

        Dim PtrDbl As PromptDoubleResult = ActEdt.GetDouble(PmtDbl)

        If PtrDbl.Status = PromptStatus.OK Then
            RetDbl = PtrDbl.Value
            RetVal = True
        End If

        PmtGetReal = RetVal
    End Function
    ''' <summary>
    ''' Uses the editor of the MDI active document rather than ActEdt, prints Prompt as a message
    ''' and lets the user build a selection restricted by the parallel SelTyp and SelDat arrays.
    ''' Unlike GetSelectSetX, ids are not checked for validity.
    ''' </summary>
    Public Function PmtGetSelection(Prompt As String, SelTyp As Array, SelDat As Array) As List(Of Long)

        '-----------------------------------------------------------------
        'To create a selection set and return a list of handle of the entity selected
        '-----------------------------------------------------------------
        Dim SelHnd As New List(Of Long)

        Dim Edt As Editor = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Edt.WriteMessage(vbCrLf & Prompt & vbCr)

        ' The filter is sized from the upper bound of SelTyp, so SelDat needs a value at each of
        ' those indexes.
        Dim TpVl(UBound(SelTyp, 1)) As TypedValue
        For j As Long = 0 To UBound(SelTyp, 1)
            TpVl(j) = New TypedValue(SelTyp(j), SelDat(j))
        Next

        Dim Fltr = New SelectionFilter(TpVl)
        Dim RetObj As PromptSelectionResult = Edt.GetSelection(Fltr)

        ' An empty or cancelled selection leaves Value as Nothing and returns an empty list.
        If Not (IsNothing(RetObj.Value)) Then
            Dim SetSel As SelectionSet = RetObj.Value
            Dim ObjIdColl = New ObjectIdCollection(SetSel.GetObjectIds())
            For Each ObjId As ObjectId In ObjIdColl
                SelHnd.Add(ObjId.Handle.Value)
            Next
        End If

        PmtGetSelection = SelHnd
    End Function
    ''' <summary>
    ''' DefVal is offered as the default. RetVal is only written when the status is OK, otherwise
    ''' False is returned.
    ''' </summary>
    Public Function PmtGetString(Prompt As String, DefVal As String, ByRef RetVal As String) As Boolean
        '-----------------------------------------------------------------
        'to provide an information and return a string value
        '-----------------------------------------------------------------
        Dim RetValue As Boolean = False
        Dim PmtStr As New PromptStringOptions("" & vbCrLf & Prompt) With {.DefaultValue = DefVal}

        Dim PtrStr As PromptResult = ActEdt.GetString(PmtStr)

        If PtrStr.Status = PromptStatus.OK Then
            RetVal = PtrStr.StringResult
            RetValue = True
        End If

        PmtGetString = RetValue
    End Function

End Module
