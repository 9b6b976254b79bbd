' Wraps AutoCAD editor prompts and view and system-variable queries behind small functions that
' return plain values. Most prompt helpers start the prompt on a new line and send their options
' to the shared editor ActEdt. They copy the result into a PointXYZ or primitive ByRef argument
' only on an accepted status, and report success as a Boolean. CurrWindowX rebuilds the visible
' rectangle from view system variables. GetVariableX reads a variable from a named or full-path
' drawing through the running application's COM object instead of the managed API.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices

Public Module AcdApp

    ''' <summary>
    ''' Restituisce 4 vertici del riquadro della finestra grafica corrente
    ''' </summary>
    Public Function CurrWindowX() As List(Of PointXYZ)
        ' Corners are added in the order lower-left, upper-left, upper-right, lower-right, all at
        ' Z = 0, so callers can treat the list as a closed rectangle.
        Dim RetVal As New List(Of PointXYZ)
        Dim varVSMIN As Point3d = Application.GetSystemVariable("VSMIN")
        Dim varVSMAX As Point3d = Application.GetSystemVariable("VSMAX")
        Dim varVIEWCTR As Point3d = Application.GetSystemVariable("VIEWCTR")
        Dim dblVIEWSIZE As Double = Application.GetSystemVariable("VIEWSIZE")
        ' VIEWSIZE is the view height, so the width is that height times the screen aspect ratio
        ' taken from VSMIN/VSMAX. Example: VIEWSIZE 10 with an X span of 200 and a Y span of 100
        ' gives a width of 20; with VIEWCTR (50,50) the corners are (40,45), (40,55), (60,55),
        ' (60,45).
        Dim dblVIEWWDT As Double = dblVIEWSIZE * Math.Abs(varVSMAX.X - varVSMIN.X) / Math.Abs(varVSMAX.Y - varVSMIN.Y)
        RetVal.Add(GenTypeDef.XYZ2PNT(varVIEWCTR.X - dblVIEWWDT * 0.5, varVIEWCTR.Y - dblVIEWSIZE * 0.5, 0))
        RetVal.Add(GenTypeDef.XYZ2PNT(varVIEWCTR.X - dblVIEWWDT * 0.5, varVIEWCTR.Y + dblVIEWSIZE * 0.5, 0))
        RetVal.Add(GenTypeDef.XYZ2PNT(varVIEWCTR.X + dblVIEWWDT * 0.5, varVIEWCTR.Y + dblVIEWSIZE * 0.5, 0))
        RetVal.Add(GenTypeDef.XYZ2PNT(varVIEWCTR.X + dblVIEWWDT * 0.5, varVIEWCTR.Y - dblVIEWSIZE * 0.5, 0))
        Return RetVal
    End Function

    ''' <summary>
    ''' Restituisce il Valore di una variabile di Sistema
    ''' </summary>
    ''' <param name="DwgNam">Nome del disegno di appartenenza o percorso completo</param>
    ''' <param name="VarNam">Nome della Variabile</param>
    Public Function GetVariableX(ByVal DwgNam As String, ByVal VarNam As String) As Object
        Dim RetVal As Object = Nothing
        Dim AcApp As Object
        ' Late-bound COM access to the running application, so Documents and GetVariable are
        ' resolved at run time.
        AcApp = Marshal.GetActiveObject(ComAppString(ActEdt))
        ' A backslash is taken to mean a full path, matched case-insensitively against each open
        ' document's FullName. If no document matches, Nothing is returned.
        If DwgNam.Contains("\") Then
            For Each AcDoc As Object In AcApp.Documents
                If UCase(AcDoc.FullName) = DwgNam.ToUpper Then
                    RetVal = AcDoc.GetVariable(VarNam)
                    Exit For
                End If
            Next
        Else
            ' Without a backslash the name indexes the Documents collection directly; an unknown
            ' name fails inside the COM call rather than returning Nothing.
            RetVal = AcApp.Documents(DwgNam).GetVariable(VarNam)
        End If
        AcApp = Nothing
        Return RetVal
    End Function

    ''' <summary>
    ''' Rubber-bands a rectangle from BasPnt. RetPnt is written only when a corner is picked; Enter,
    ''' cancel or a runtime exception all return False and leave RetPnt as it was.
    ''' </summary>
    Public Function PmtGetCorner(Prompt As String, BasPnt As PointXYZ, ByRef RetPnt As PointXYZ) As Boolean
        Dim RetVal = False
        Try
            Dim BasPnt3d As New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
            Dim Objprtopt As New PromptCornerOptions(vbCrLf & Prompt, BasPnt3d)
            Objprtopt.AllowNone = True
            Dim Objprtres As PromptPointResult = ActEdt.GetCorner(Objprtopt)
            If Objprtres.Status = PromptStatus.OK Then
                RetPnt.X = Objprtres.Value.X
                RetPnt.Y = Objprtres.Value.Y
                RetPnt.Z = Objprtres.Value.Z
                RetVal = True
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            RetVal = False
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Turns the editor's angle into a surveying azimuth in degrees, measured clockwise from the +Y
    ''' (north) direction. UseAngleBase = False ties the input to the X axis, counter-clockwise, in
    ''' radians.
    ''' </summary>
    Public Function PmtGetDirection(Prompt As String, BasPnt As PointXYZ, ByRef RetAzi As Double, UseBas As Boolean) As Boolean
        Dim RetVal As Boolean = False 'valore di ritorno della funzione
        Dim Objdosopt As New PromptAngleOptions(vbCrLf & Prompt)
        If UseBas Then
            Dim BasPoi As New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
            Objdosopt.BasePoint = BasPoi
            Objdosopt.UseBasePoint = True
        End If
        Objdosopt.AllowArbitraryInput = True
        Objdosopt.AllowZero = True
        Objdosopt.AllowNone = False
        Objdosopt.UseAngleBase = False
        Dim ObjdosRes As PromptDoubleResult = ActEdt.GetAngle(Objdosopt)
        If ObjdosRes.Status = PromptStatus.OK Then
            Dim dDirection As Double = ObjdosRes.Value
            ' Quadrant by quadrant: 0 (east) gives 90, π/2 (north) gives 0, 3π/4 gives 270 + 45 =
            ' 315, π gives 270, and 3π/2 gives 180. At a shared boundary such as π/2 the first
            ' matching branch wins, so north gives 0 rather than 360.
            If dDirection >= 0 AndAlso dDirection <= Math.PI / 2 Then
                RetAzi = 90.0 - (ObjdosRes.Value / Math.PI * 180)
            ElseIf dDirection >= Math.PI / 2 AndAlso dDirection <= Math.PI Then
                RetAzi = 270.0 + ((Math.PI - ObjdosRes.Value) / Math.PI * 180)
            ElseIf dDirection >= Math.PI AndAlso dDirection <= 3 * Math.PI / 2 Then
                RetAzi = 270 - ((ObjdosRes.Value - Math.PI) / Math.PI * 180)
            ElseIf dDirection >= 3 * Math.PI / 2 AndAlso dDirection <= 2 * Math.PI Then
                RetAzi = 90.0 + ((2 * Math.PI - ObjdosRes.Value) / Math.PI * 180)
            End If
            RetVal = True
        ElseIf ObjdosRes.Status = PromptStatus.Keyword Then
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' RetDis is both the default shown to the user and the output. Pressing Enter (status None)
    ''' returns True with RetDis unchanged, which accepts the default.
    ''' </summary>
    Public Function PmtGetDistance(Prompt As String, BasPnt As PointXYZ, ByRef RetDis As Double, UseBas As Boolean) As Boolean
        Dim RetVal As Boolean = False
        Dim Objdisopt As New PromptDistanceOptions(vbCrLf & Prompt)
        If UseBas Then
            Dim BasPoi As New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
            Objdisopt.BasePoint = BasPoi
            Objdisopt.UseBasePoint = True
        End If
        Objdisopt.AllowNone = True
        Objdisopt.AllowZero = True
        Objdisopt.DefaultValue = RetDis
        ' Only2d makes distances picked on screen ignore Z differences.
        Objdisopt.Only2d = True
        Dim ObjdisRes As PromptDoubleResult = ActEdt.GetDistance(Objdisopt)
        If ObjdisRes.Status = PromptStatus.OK Then
            RetDis = ObjdisRes.Value
            RetVal = True
        ElseIf ObjdisRes.Status = PromptStatus.None Then
            RetVal = True
        End If
        Return RetVal
    End Function

    Public Function PmtGetKeyWord(Prompt As String, KeyStr As String, Optional DefKey As String = "", Optional ArbInp As Boolean = False) As String
        Dim RetVal As String = ""
        Dim PtkRes As PromptResult
        ' KeyStr is space-separated and is shown slash-separated in brackets, e.g. "Si No" becomes
        ' "[Si/No] : ".
        Dim Ptkopt As New PromptKeywordOptions(Environment.NewLine & Prompt & "[" & Replace(KeyStr, " ", "/") & "] : ", KeyStr)
        Ptkopt.AllowNone = True
        Ptkopt.AllowArbitraryInput = ArbInp
        ' The default keyword is set only if it is an exact, case-sensitive member of KeyStr;
        ' otherwise no default is offered.
        If IsValid(DefKey) Then
            Dim lstKeys As New List(Of String)(KeyStr.Split(" "c))
            If lstKeys.Contains(DefKey) Then
                Ptkopt.Keywords.Default = DefKey
            End If
        End If
        ' Any status other than OK, including cancel, yields an empty string.
        PtkRes = ActEdt.GetKeywords(Ptkopt)
        If PtkRes.Status = PromptStatus.OK Then
            RetVal = PtkRes.StringResult
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Zero is rejected by the editor and negatives are accepted. RetVal is written only on OK, so
    ''' the caller's value survives a cancel.
    ''' </summary>
    Public Function PmtGetInteger(Prompt As String, DefVal As Integer, ByRef RetVal As Integer) As Boolean
        Dim ObjintSts As PromptStatus
        Dim Objintopt As PromptIntegerOptions
        Dim Objintres As PromptIntegerResult
        Dim RetBoo As Boolean = False
        Objintopt = New PromptIntegerOptions(vbCrLf & Prompt)
        Objintopt.AllowZero = False
        Objintopt.AllowNegative = True
        Objintopt.DefaultValue = DefVal
        Objintres = ActEdt.GetInteger(Objintopt)
        ObjintSts = Objintres.Status
        If ObjintSts = PromptStatus.OK Then
            RetVal = Objintres.Value
            RetBoo = True
        End If
        Return RetBoo
    End Function

    ''' <summary>
    ''' TypFlt is a comma-separated list of entity names, compared upper-case; names not listed
    ''' below are ignored. KeyStr is ByRef: on keyword input it is replaced by the chosen keyword
    ''' and PikHnd is set to 0.
    ''' </summary>
    Public Function PmtGetObject(Prompt As String, ByRef PikHnd As Long, ByRef PikPnt As PointXYZ, Optional TypFlt As String = "", _
                               Optional ByRef KeyStr As String = "") As Boolean
        Dim RetVal As Boolean = False
        Try
            Dim ObjentSts As PromptStatus
            Dim Objentopt As PromptEntityOptions
            Dim Objentres As PromptEntityResult

            Objentopt = New PromptEntityOptions(vbCrLf & Prompt)
            If IsValid(TypFlt) Then
                Objentopt.SetRejectMessage(vbCrLf & "Select only " & TypFlt & " objects !!!")
                Dim lstFlt As New List(Of String)(TypFlt.Split(","c)) : For Each TypSin As String In lstFlt
                    Select Case TypSin.ToUpper
                        ' The True argument allows only the exact class.
                        Case Is = "3DFACE" : Objentopt.AddAllowedClass(GetType(Face), True)
                        Case Is = "3DPOLYLINE" : Objentopt.AddAllowedClass(GetType(Polyline3d), True)
                        Case Is = "ARC" : Objentopt.AddAllowedClass(GetType(Arc), True)
                        Case Is = "CIRCLE" : Objentopt.AddAllowedClass(GetType(Circle), True)
                        ' False also admits classes derived from Dimension, so every dimension
                        ' kind qualifies.
                        Case Is = "DIMENSION" : Objentopt.AddAllowedClass(GetType(Dimension), False)
                        Case Is = "ELLIPSE" : Objentopt.AddAllowedClass(GetType(Ellipse), True)
                        Case Is = "IMAGE" : If HasImages(ActEdt) Then Objentopt.AddAllowedClass(GetType(RasterImage), True)
                        Case Is = "INSERT" : Objentopt.AddAllowedClass(GetType(BlockReference), True)
                        Case Is = "LINE" : Objentopt.AddAllowedClass(GetType(Line), True)
                        Case Is = "LWPOLYLINE" : Objentopt.AddAllowedClass(GetType(Polyline), True)
                        Case Is = "MLINE" : Objentopt.AddAllowedClass(GetType(Mline), True)
                        Case Is = "MTEXT" : Objentopt.AddAllowedClass(GetType(MText), True)
                        Case Is = "POINT" : Objentopt.AddAllowedClass(GetType(DBPoint), True)
                        ' POLYLINE covers both the 2D and 3D heavy polyline classes.
                        Case Is = "POLYLINE" : Objentopt.AddAllowedClass(GetType(Polyline2d), True) : Objentopt.AddAllowedClass(GetType(Polyline3d), True)
                        Case Is = "REGION" : Objentopt.AddAllowedClass(GetType(Region), True)
                        Case Is = "SOLID" : Objentopt.AddAllowedClass(GetType(Solid), True)
                        Case Is = "SPLINE" : Objentopt.AddAllowedClass(GetType(Spline), True)
                        Case Is = "TABLE" : Objentopt.AddAllowedClass(GetType(Table), True)
                        Case Is = "TEXT" : Objentopt.AddAllowedClass(GetType(DBText), True)
                        Case Is = "VIEWPORT" : Objentopt.AddAllowedClass(GetType(Viewport), True)
                    End Select
                Next
            End If
            If IsValid(KeyStr) Then
                ' This replaces the message set by the constructor, so the prompt has no leading
                ' line break when keywords are used.
                Objentopt.SetMessageAndKeywords(Prompt & "[" & Replace(KeyStr, " ", "/") & "] : ", KeyStr)
            End If
            Objentopt.AllowNone = True
            Objentopt.AllowObjectOnLockedLayer = True
            Objentres = ActEdt.GetEntity(Objentopt)
            ObjentSts = Objentres.Status
            If ObjentSts = PromptStatus.OK Then
                ' The caller receives the raw handle value as a Long rather than an ObjectId, and
                ' must resolve it back in the drawing.
                PikHnd = Objentres.ObjectId.Handle.Value
                PikPnt.X = Objentres.PickedPoint.X
                PikPnt.Y = Objentres.PickedPoint.Y
                PikPnt.Z = Objentres.PickedPoint.Z
                RetVal = True
            ElseIf ObjentSts = PromptStatus.Keyword Then
                PikHnd = 0
                KeyStr = Objentres.StringResult
                RetVal = True
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Runtime errors are echoed to the command line and the function returns False. The
            ' Finally block always ends the prompt with a new line.
            EchoString(ActEdt, ex.ToString, True)
        Finally
            ActEdt.WriteMessage(vbCrLf)
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Prompt obsoleto di "Inserimento in blocco annidato"
    ''' </summary>
    Public Function PmtGetObjNested(Prompt As String, ByRef PikHnd As Long, ByRef PikPnt As PointXYZ) As Boolean
        ' Picks an entity possibly nested inside block references, with no type filter. Runtime
        ' exceptions are not caught here; they propagate after the closing new line is written.
        Dim RetVal As Boolean = False
        Try
            Dim Objentres As PromptNestedEntityResult = ActEdt.GetNestedEntity(vbCrLf & Prompt)
            If Objentres.Status = PromptStatus.OK Then
                PikHnd = Objentres.ObjectId.Handle.Value
                PikPnt.X = Objentres.PickedPoint.X
                PikPnt.Y = Objentres.PickedPoint.Y
                PikPnt.Z = Objentres.PickedPoint.Z
                RetVal = True
            End If
        Finally
            ActEdt.WriteMessage(vbCrLf)
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' With AllNon True, pressing Enter counts as success and RetPnt is filled with NaN, so the
    ''' caller can tell "no point" from a cancel. With AllNon False, Enter returns False.
    ''' </summary>
    Public Function PmtGetPoint(Prompt As String, BasPnt As PointXYZ, ByRef RetPnt As PointXYZ, UseBas As Boolean, Optional AllNon As Boolean = False) As Boolean
        Dim RetVal As Boolean = False
        Dim Objptores As PromptPointResult
        Dim Objptoopt As PromptPointOptions
        Try
            Objptoopt = New PromptPointOptions(vbCrLf & Prompt)
            If UseBas Then
                Dim BasPoi As New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)
                Objptoopt.BasePoint = BasPoi
                Objptoopt.UseBasePoint = True
            End If
            Objptoopt.AllowNone = True 'Messo prima per la gestione del "cancel"
            Objptores = ActEdt.GetPoint(Objptoopt)
            If Objptores.Status = PromptStatus.OK Then
                RetPnt.X = Objptores.Value.X
                RetPnt.Y = Objptores.Value.Y
                RetPnt.Z = Objptores.Value.Z
                RetVal = True
            ElseIf AllNon And Objptores.Status = PromptStatus.None Then
                RetPnt.X = Double.NaN
                RetPnt.Y = Double.NaN
                RetPnt.Z = Double.NaN
                RetVal = True
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            RetVal = False
        End Try
        Return RetVal
    End Function

    Public Function PmtGetReal(Prompt As String, DefVal As Double, ByRef RetDbl As Double) As Boolean
        'Parametri
        'Prompt: Stringa di prompt del comando
        Dim RetVal = False
        Dim ObjdblSts As PromptStatus
        Dim Objdblopt As PromptDoubleOptions
        Dim Objdblres As PromptDoubleResult
        Objdblopt = New PromptDoubleOptions(vbCrLf & Prompt)
        Objdblopt.AllowZero = True
        Objdblopt.AllowNegative = True
        Objdblopt.AllowNone = True
        ' Passing Double.MinValue as DefVal means no default is offered. Enter then yields None
        ' and the function returns False.
        If DefVal > Double.MinValue Then Objdblopt.DefaultValue = DefVal
        Objdblres = ActEdt.GetDouble(Objdblopt)
        ObjdblSts = Objdblres.Status
        If ObjdblSts = PromptStatus.OK Then
            RetDbl = Objdblres.Value
            RetVal = True
        End If
        Return RetVal
    End Function

    Public Function PmtGetString(Prompt As String, DefVal As String, ByRef RetVal As String) As Boolean
        Dim ObjstrSts As PromptStatus
        Dim Objstropt As PromptStringOptions
        Dim Objstrres As PromptResult
        Dim RetBoo = False
        Objstropt = New PromptStringOptions(vbCrLf & Prompt)
        Objstropt.DefaultValue = DefVal
        ' RetVal is updated only on OK; otherwise the caller's string is left untouched.
        Objstrres = ActEdt.GetString(Objstropt)
        ObjstrSts = Objstrres.Status
        If ObjstrSts = PromptStatus.OK Then
            RetVal = Objstrres.StringResult
            RetBoo = True
        End If
        Return RetBoo
    End Function

End Module
