' Geometry, conversion and table-building helpers for AutoCAD MText and DBText entities. A DBText
' is handled by converting it to a temporary MText with ToMtext, so both kinds share the MText
' Boundary corner walk, and MultipleClusters uses those corners to group nearby texts. ToPolylines
' gives each exploded fragment to FragCallBack and passes the rotation through the module field
' CurMtxRot. Array2Table lays texts out in a DataGridView, using either a grid of line segments or
' the text positions. Code that calls ObjectId.GetObject or SupExtEditor needs an active
' transaction and editor.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms

Partial Public Module SupExtText
    ''' <summary>
    ''' Returns the four corners of the MText's actual text box. The attachment cases first bring
    ''' Location to the bottom-left corner, which is why BottomLeft has no case. The walk then goes
    ''' up by ActualHeight, along by ActualWidth and down by ActualHeight. The angles are MtxRot
    ''' plus 90, 180 or 270, so the box follows the text direction.
    ''' </summary>
    Public Function Boundary(ByVal MtxObj As MText) As List(Of Point3d)
        Boundary = New List(Of Point3d)
        Dim MtxRot As Double
        MtxRot = SupGenMath.Math2Azimuth(MtxObj.Direction.AngleOnPlane(New Plane)) 'probable error!
        Dim Pnt As Point3d = MtxObj.Location
        ' For example, MiddleCenter with ActualHeight 10 and ActualWidth 40 steps 5 along
        ' MtxRot+90 and 20 along MtxRot+180 before the walk begins.
        Select Case MtxObj.Attachment
            Case AttachmentPoint.TopLeft
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 90, MtxObj.ActualHeight, Double.MinValue)
            Case AttachmentPoint.TopCenter
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 90, MtxObj.ActualHeight, Double.MinValue)
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 180, MtxObj.ActualWidth * 0.5, Double.MinValue)
            Case AttachmentPoint.TopRight
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 90, MtxObj.ActualHeight, Double.MinValue)
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 180, MtxObj.ActualWidth, Double.MinValue)
            Case AttachmentPoint.MiddleLeft
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 90, MtxObj.ActualHeight * 0.5, Double.MinValue)
            Case AttachmentPoint.MiddleCenter
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 90, MtxObj.ActualHeight * 0.5, Double.MinValue)
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 180, MtxObj.ActualWidth * 0.5, Double.MinValue)
            Case AttachmentPoint.MiddleRight
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 90, MtxObj.ActualHeight * 0.5, Double.MinValue)
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 180, MtxObj.ActualWidth, Double.MinValue)
            Case AttachmentPoint.BottomCenter
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 180, MtxObj.ActualWidth * 0.5, Double.MinValue)
            Case AttachmentPoint.BottomRight
                Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 180, MtxObj.ActualWidth, Double.MinValue)
        End Select
        ' Corners come in the order bottom-left, top-left, top-right, bottom-right.
        ' MultipleClusters relies on this order when it pairs corner 0 with 1 and corner 3 with 2.
        Boundary.Add(Pnt)
        Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 270, MtxObj.ActualHeight, Double.MinValue)
        Boundary.Add(Pnt)
        Pnt = SupGenMath.PntPolar(Pnt, MtxRot, MtxObj.ActualWidth, Double.MinValue)
        Boundary.Add(Pnt)
        Pnt = SupGenMath.PntPolar(Pnt, MtxRot + 90, MtxObj.ActualHeight, Double.MinValue)
        Boundary.Add(Pnt)
    End Function

    ''' <summary>
    ''' Collects the field codes of the children of the MText's TEXT field, which is reached through
    ''' its extension dictionary and then the ACAD_FIELD dictionary. An MText without fields gives
    ''' an empty list.
    ''' </summary>
    Public Function FieldStrings(ByVal MtxObj As MText) As List(Of String)
        FieldStrings = New List(Of String)
        If MtxObj.HasFields = True Then
            Dim StkObj As ObjectId, FldDic As DBDictionary, TxtFld As Field
            StkObj = MtxObj.ExtensionDictionary
            FldDic = StkObj.GetObject(OpenMode.ForRead)
            StkObj = FldDic.GetAt("ACAD_FIELD")
            FldDic = StkObj.GetObject(OpenMode.ForRead)
            StkObj = FldDic.GetAt("TEXT")
            TxtFld = StkObj.GetObject(OpenMode.ForRead)
            For Each FldSeg As Field In TxtFld.GetChildren
                FieldStrings.Add(FldSeg.GetFieldCode)
            Next
        End If
    End Function

    ''' <summary>
    ''' Builds an MText inline font code. For example, FontPrefix("Arial", True, False) gives
    ''' \fArial|b1|i0; which can be placed before text in MText contents.
    ''' </summary>
    Public Function FontPrefix(ByVal FntNam As String, ByVal FntBld As Boolean, ByVal FntIta As Boolean) As String
        FontPrefix = "\f" & FntNam & "|b" & IIf(FntBld = True, 1, 0) & "|i" & IIf(FntIta = True, 1, 0) & ";"
    End Function

    '''<summary>Sets the contents of an MText, as RTF when the string starts with an RTF header, otherwise as plain contents</summary>
    '''<param name="MtxObj">The MText object content is updated to</param>
    '''<param name="ConStr">The string to be set in the MText</param>
    Public Sub SetContents(ByVal MtxObj As MText, ByVal ConStr As String)
        If SupExtStrings.IsValid(ConStr) Then
            Dim RtfStr As Boolean = False
            ' Only strings longer than five characters are tested, and only their first five
            ' characters, uppercased, must contain \RTF. A string starting {\rtf1 qualifies, while
            ' a string of five characters or fewer always goes to Contents.
            If ConStr.Length > 5 Then
                If ConStr.Substring(0, 5).ToUpper.Contains("\RTF") Then RtfStr = True
            End If
            If RtfStr Then
                MtxObj.SetContentsRtf(ConStr)
            Else
                MtxObj.Contents = ConStr
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a field from the code and evaluates it before attaching it, so the MText gets a
    ''' computed value. The new field is then registered with the transaction from
    ''' SupExtEditor.ActTrn.
    ''' </summary>
    Public Sub SetTextAsField(ByVal MtxObj As MText, ByVal FldStr As String)
        Dim FldNew As Field
        FldNew = New Field(FldStr, True)
        FldNew.Evaluate()
        MtxObj.SetField(FldNew)
        SupExtEditor.ActTrn.AddNewlyCreatedDBObject(FldNew, True)
    End Sub

    ''' <summary>
    ''' Explodes the MText into a temporary collection and keeps only the DBText pieces. This code
    ''' does not add the returned texts to any database.
    ''' </summary>
    Public Function ToText(ByVal MtxObj As MText) As List(Of DBText)
        ToText = New List(Of DBText)
        'Returns a list of the agglomerate texts that are secondary to an exploded MText
        Dim DbxCln As DBObjectCollection, ObjSec As DBObject
        DbxCln = New DBObjectCollection
        MtxObj.Explode(DbxCln)
        If DbxCln.Count > 0 Then
            For Each ObjSec In DbxCln
                If TypeOf (ObjSec) Is DBText Then ToText.Add(ObjSec)
            Next
        End If
    End Function

    Public Function ToPolylines(ByVal MtxObj As MText) As List(Of Polyline)
        ToPolylines = New List(Of Polyline)
        ' FragCallBack has no parameter for the rotation, so the rotation must be stored in
        ' CurMtxRot before ExplodeFragments calls back for each fragment.
        CurMtxRot = MtxObj.Rotation
        MtxObj.ExplodeFragments(AddressOf FragCallBack, ToPolylines)
    End Function

    Private Function FragCallBack(ByVal MtxFrg As MTextFragment, ByVal PlnLst As Object) As MTextFragmentCallbackStatus
        Dim FrgAng As Double = MtxFrg.Direction.AngleOnPlane(New Plane)
        Dim FrgTxt As String = MtxFrg.Text
        If FrgTxt.StartsWith("%<") AndAlso FrgTxt.EndsWith(">%") Then FrgTxt = FrgTxt.Substring(2, FrgTxt.Length - 4) 'Removes the field delimiters
        Dim FrgWid As Double
        ' The fragment width is the X component of the Extents vector, e.g. Extents (3, 4) gives 3.
        Dim WdtVec As Vector2d = New Vector2d(MtxFrg.Extents.X, MtxFrg.Extents.Y)
        FrgWid = WdtVec.X
        Dim ConTxf As List(Of Polyline)
        ' The fragment's text, location, caps height and width, together with the rotation of the
        ' whole MText, are passed to SupVectFont.FontPaths, which returns the outlines as
        ' polylines.
        ConTxf = SupVectFont.FontPaths(FrgTxt, MtxFrg.Location, MtxFrg.CapsHeight, FrgWid, CurMtxRot, 7)
        ' PlnLst is typed Object, so AddRange binds at run time to the List(Of Polyline) given by
        ' ToPolylines. Returning Continue moves the explode on to the next fragment.
        PlnLst.AddRange(ConTxf.ToArray)
        Return MTextFragmentCallbackStatus.Continue
    End Function

    ''' <summary> Returns the effective alignment of a DBText item.
    ''' </summary>
    ''' <returns>Returns as integer values:
    ''' Top Left = 1, Top Center = 2, Top Right = 3,
    ''' Middle Left = 4, Middle Center = 5, Middle Right = 6,
    ''' Bottom Left = 7, Bottom Center = 8, Bottom Right = 9</returns>
    ''' <param name="TxtObj">The text item</param>
    Public Function Alignment(ByVal TxtObj As DBText) As Integer
        Select Case TxtObj.VerticalMode
            Case TextVerticalMode.TextVerticalMid
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft : Return 4
                    Case TextHorizontalMode.TextCenter : Return 5
                    Case TextHorizontalMode.TextRight : Return 6
                End Select
            Case TextVerticalMode.TextTop
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft : Return 1
                    Case TextHorizontalMode.TextCenter : Return 2
                    Case TextHorizontalMode.TextRight : Return 3
                End Select
            ' Every vertical mode other than middle and top, such as baseline or bottom, counts as
            ' the bottom row, and only this row maps TextMid to center. A combination with no
            ' horizontal match, such as aligned or fit text, leaves the Select and returns 0.
            Case Else
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft : Return 7
                    Case TextHorizontalMode.TextCenter, TextHorizontalMode.TextMid : Return 8
                    Case TextHorizontalMode.TextRight : Return 9
                End Select
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Takes the corners of a temporary MText made by ToMtext, so the result has the same corner
    ''' order as the MText overload, and the Using block disposes the temporary object.
    ''' </summary>
    Public Function Boundary(ByVal TxtObj As DBText) As List(Of Point3d)
        Dim TxcBnd As New List(Of Point3d)
        Using TmpMtx As MText = ToMtext(TxtObj)
            TxcBnd = Boundary(TmpMtx)
        End Using
        Return TxcBnd
    End Function

    ''' <summary>
    ''' Builds a new MText, which this code does not add to a database, that copies the DBText's
    ''' color, layer, style, height, contents and direction. The DBText justification chooses the
    ''' attachment and location.
    ''' </summary>
    Public Function ToMtext(ByVal TxtObj As DBText) As MText
        ToMtext = New MText()
        Dim Hgt As Double = 0
        ToMtext.Color = TxtObj.Color
        ' %%d is the DBText degree control code, so it is replaced by the degree character.
        ToMtext.Contents = TxtObj.TextString.Replace("%%d", "°")
        ToMtext.Layer = TxtObj.Layer
        ToMtext.Location = TxtObj.Position
        ' DBText.Rotation is in radians, as Math.Cos and Math.Sin expect, so rotation r gives the
        ' direction (cos r, sin r, 0).
        Dim RotDeg As Double = TxtObj.Rotation
        ToMtext.Direction = New Vector3d(Math.Cos(RotDeg), Math.Sin(RotDeg), 0)  'Equivalent to .Rotation = value.
        ToMtext.TextHeight = TxtObj.Height
        ToMtext.TextStyleId = TxtObj.TextStyleId
        ToMtext.Width = 0

        Select Case TxtObj.VerticalMode
            Case TextVerticalMode.TextVerticalMid
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        ToMtext.Attachment = AttachmentPoint.MiddleLeft
                        ToMtext.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter
                        ToMtext.Attachment = AttachmentPoint.MiddleCenter
                        ToMtext.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        ToMtext.Attachment = AttachmentPoint.MiddleRight
                        ToMtext.Location = TxtObj.AlignmentPoint
                End Select
                ' Only middle vertical modes get an offset, equal to minus one eighth of
                ' ActualHeight, and it is applied after the Select. For ActualHeight 8, Hgt is -1.
                ' ActualHeight is read after Contents and TextHeight have been set.
                Hgt = -ToMtext.ActualHeight * 0.125
            Case TextVerticalMode.TextTop
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        ToMtext.Attachment = AttachmentPoint.TopLeft
                        ToMtext.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter
                        ToMtext.Attachment = AttachmentPoint.TopCenter
                        ToMtext.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        ToMtext.Attachment = AttachmentPoint.TopRight
                        ToMtext.Location = TxtObj.AlignmentPoint
                End Select
                ToMtext.Location = TxtObj.AlignmentPoint
            ' Left and unlisted horizontal modes keep Position with a BottomLeft attachment, while
            ' center and right use AlignmentPoint.
            Case Else
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        ToMtext.Attachment = AttachmentPoint.BottomLeft
                    Case TextHorizontalMode.TextCenter
                        ToMtext.Attachment = AttachmentPoint.BottomCenter
                        ToMtext.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        ToMtext.Attachment = AttachmentPoint.BottomRight
                        ToMtext.Location = TxtObj.AlignmentPoint
                    Case Else
                        ToMtext.Attachment = AttachmentPoint.BottomLeft
                End Select
        End Select
        ' The location moves by Hgt along the direction azimuth plus 270, the same angle
        ' convention Boundary uses.
        If Hgt <> 0 Then
            Dim TxtPnt As Point3d
            Dim PntRot As Double
            TxtPnt = ToMtext.Location
            PntRot = SupGenMath.Math2Azimuth(ToMtext.Direction.AngleOnPlane(New Plane))
            TxtPnt = SupGenMath.PntPolar(TxtPnt, PntRot + 270, Hgt, Double.MinValue)
            ToMtext.Location = TxtPnt
        End If
    End Function

    ''' <summary>
    ''' Builds a DataGridView table of texts. With LinMth, the vertical and horizontal segments of
    ''' the given entities form the cell grid, and each cell collects texts through crossing-window
    ''' selection. Without it, the given entities are the texts and are placed by position. With
    ''' LinMth and fewer than two distinct X or Y lines, the result is Nothing.
    ''' </summary>
    Public Function Array2Table(ByVal OidLst As List(Of ObjectId), Optional ByVal LinMth As Boolean = False) As DataGridView
        Array2Table = Nothing
        If LinMth Then
            Dim XLst As List(Of Double) = New List(Of Double), YLst As List(Of Double) = New List(Of Double)
            For Each OidSgm As ObjectId In OidLst
                For Each DbgSgm As Segment In SupExtEntity.Segments(OidSgm.GetObject(OpenMode.ForRead))
                    ' A segment whose ends differ by at most 0.01 in X adds its X as a vertical
                    ' line; otherwise one within 0.01 in Y adds its Y. Values are rounded to six
                    ' places so repeated lines collapse, and slanted segments add nothing.
                    If SupGenDouble.FuzzEqual(DbgSgm.BegPnt.X, DbgSgm.EndPnt.X, 0.01) Then
                        If Not XLst.Contains(SupGenDouble.RoundTo(DbgSgm.BegPnt.X, 6)) Then XLst.Add(SupGenDouble.RoundTo(DbgSgm.BegPnt.X, 6))
                    ElseIf SupGenDouble.FuzzEqual(DbgSgm.BegPnt.Y, DbgSgm.EndPnt.Y, 0.01) Then
                        If Not YLst.Contains(SupGenDouble.RoundTo(DbgSgm.BegPnt.Y, 6)) Then YLst.Add(SupGenDouble.RoundTo(DbgSgm.BegPnt.Y, 6))
                    End If
                Next
            Next

            ' X ascending and Y descending make row 0 the top row. N lines give N - 1 cells, so X
            ' {0, 10, 20} and Y {30, 15, 0} give a 2 by 2 grid.
            If XLst.Count > 1 AndAlso YLst.Count > 1 Then
                XLst.Sort()
                YLst.Sort()
                YLst.Reverse()
                Array2Table = New DataGridView With {.AllowUserToAddRows = False, .ColumnHeadersVisible = False}
                For ColPos As Integer = 0 To XLst.Count - 2
                    Array2Table.Columns.Add("_" & ColPos.ToString, "")
                Next
                Array2Table.Rows.Add(YLst.Count - 1)
                Dim TxtLst As New List(Of ObjectId)
                ' Each cell selects blocks, texts and mtexts that cross the window between its
                ' top-left and bottom-right grid points. In the example above, cell (0, 0) uses
                ' (0, 30) to (10, 15).
                For RowPos As Integer = 0 To YLst.Count - 2
                    For ColPos As Integer = 0 To XLst.Count - 2
                        Dim TCrLst As New List(Of TypedValue)
                        TCrLst.Add(New TypedValue(DxfCode.Start, "INSERT,TEXT,MTEXT"))  'Code = 0
                        Dim EntFlt As New SelectionFilter(TCrLst.ToArray())
                        Dim StrPnt As Point3d, EndPnt As Point3d
                        StrPnt = New Point3d(XLst(ColPos + 0), YLst(RowPos + 0), 0)
                        EndPnt = New Point3d(XLst(ColPos + 1), YLst(RowPos + 1), 0)
                        Dim DbnRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectCrossingWindow(StrPnt, EndPnt, EntFlt)
                        If DbnRes.Status = PromptStatus.OK Then
                            Dim TxcAng As New List(Of Double)
                            Dim TxcStr As New SortedDictionary(Of Double, String)
                            For Each TxcOid As ObjectId In DbnRes.Value.GetObjectIds
                                ' TxtLst keeps an entity that crosses several windows in the first
                                ' cell visited, scanning rows from the top and columns from the
                                ' left.
                                If Not TxtLst.Contains(TxcOid) Then
                                    Dim TxtEnt As Entity = TxcOid.GetObject(OpenMode.ForRead)
                                    Dim TxtExt As Point3d = TxtEnt.GeometricExtents.MinPoint
                                    If TypeOf TxtEnt Is BlockReference Then
                                        Dim DbkRef As BlockReference = TxtEnt
                                        For Each AtrOid As ObjectId In DbkRef.AttributeCollection
                                            Dim TxcTxt As AttributeReference = AtrOid.GetObject(OpenMode.ForRead)
                                            ' Attributes at exactly the same distance from StrPnt
                                            ' share one entry, one line each.
                                            Dim AtrDst As Double = SupGenMath.Distance(StrPnt, TxcTxt.Position, False)
                                            If TxcStr.ContainsKey(AtrDst) Then
                                                TxcStr(AtrDst) = TxcStr(AtrDst) & vbCrLf & TxcTxt.TextString
                                            Else
                                                TxcStr.Add(AtrDst, TxcTxt.TextString)
                                            End If
                                            TxcAng.Add(SupGenDouble.ToDegrees(TxcTxt.Rotation))
                                        Next
                                    ElseIf TypeOf TxtEnt Is MText Then
                                        Dim MtxTxt As MText = TxtEnt
                                        ' The key is the distance from the cell's top-left point
                                        ' to the extents minimum point, so the SortedDictionary
                                        ' lists the nearer texts first.
                                        TxcStr.Add(SupGenMath.Distance(StrPnt, TxtExt, False), MtxTxt.Text)
                                        TxcAng.Add(SupGenDouble.ToDegrees(MtxTxt.Rotation))
                                    ElseIf TypeOf TxtEnt Is DBText Then
                                        Dim DbxTxt As DBText = TxtEnt
                                        TxcStr.Add(SupGenMath.Distance(StrPnt, TxtExt, False), DbxTxt.TextString)
                                        TxcAng.Add(SupGenDouble.ToDegrees(DbxTxt.Rotation))
                                    End If
                                    TxtLst.Add(TxcOid)
                                End If
                            Next
                            ' Entries are joined in distance order with line breaks, and the cell
                            ' Tag holds the average rotation in degrees.
                            If TxcStr.Count > 0 Then
                                Dim TxcLst As String = ""
                                For Each TxcKvp As KeyValuePair(Of Double, String) In TxcStr
                                    TxcLst = TxcLst & IIf(SupExtStrings.IsValid(TxcLst), vbCrLf, "")
                                    TxcLst = TxcLst & TxcKvp.Value
                                Next
                                Array2Table.Item(ColPos, RowPos).Value = TxcLst
                                Array2Table.Item(ColPos, RowPos).Tag = SupGenDouble.Average(TxcAng)
                            End If
                        End If
                    Next
                Next
            End If
        ElseIf Not LinMth Then
            ' Each text gets a sortable key from its extents minimum point: 999999999 minus Y,
            ' then 999999999 plus X, each formatted with ten digits and one decimal. String order
            ' is then top to bottom, then left to right. For example, Y 100 gives 0999999899.0,
            ' which sorts before 0999999949.0 from Y 50.
            Dim STxc As New SortedDictionary(Of String, String)
            For Each TxcOid As ObjectId In OidLst
                Dim TxtEnt As Entity = TxcOid.GetObject(OpenMode.ForRead)
                If SupExtEntity.HasText(TxtEnt) Then
                    Dim TxcSta As String = SupGenDouble.Subtract(999999999.0, TxtEnt.GeometricExtents.MinPoint.Y).ToString("0000000000.0")
                    Dim TxcEta As String = SupGenDouble.Add(999999999.0, TxtEnt.GeometricExtents.MinPoint.X).ToString("0000000000.0")
                    Dim TxcPnt As String = TxcSta & "-" & TxcEta
                    Dim TxcStr As String = SupExtEntity.GetText(TxtEnt, False)
                    STxc.Add(TxcPnt, TxcStr)
                End If
            Next
            Array2Table = New DataGridView With {.AllowUserToAddRows = False, .ColumnHeadersVisible = False}
            Dim RowPos As Integer = -1, ColPos As Integer = -1
            Dim PrvSta As String = ""
            ' A key whose Y part matches the previous one goes in the next column, and a column is
            ' added when the row is the widest so far. A new Y part starts a new row, so texts
            ' share a row only when their minimum Y rounds to the same tenth.
            For Each TxcKvp As KeyValuePair(Of String, String) In STxc
                Dim TxcSe As New List(Of String)(TxcKvp.Key.Split(New Char() {"-"c}))
                If TxcSe(0) = PrvSta Then
                    ColPos = ColPos + 1
                    If ColPos > Array2Table.Columns.Count - 1 Then
                        Array2Table.Columns.Add("_" & ColPos.ToString, "")
                    End If
                Else
                    RowPos = RowPos + 1
                    ColPos = 0
                    If Array2Table.Columns.Count = 0 Then Array2Table.Columns.Add("_" & ColPos.ToString, "")
                    Array2Table.Rows.Add(1)
                End If
                Array2Table.Item(ColPos, RowPos).Value = TxcKvp.Value
                PrvSta = TxcSe(0)
            Next
        End If
    End Function

    ''' <summary>
    ''' Groups text entities into clusters of texts that lie near each other vertically, with each
    ''' cluster ordered top to bottom. Each MText or DBText becomes a Quadrangle from Boundary. A
    ''' cluster grows from a seed by testing every member's stretched box for intersection with each
    ''' remaining text.
    ''' </summary>
    Function MultipleClusters(ByVal OidLst As List(Of ObjectId), Optional ByVal OfsScl As Double = 0.6) As List(Of List(Of ObjectId))
        MultipleClusters = New List(Of List(Of ObjectId))
        If OidLst.Count > 0 Then
            Dim DicQdr As Dictionary(Of ObjectId, Quadrangle) = New Dictionary(Of ObjectId, Quadrangle)
            Dim DicHgt As List(Of Double) = New List(Of Double)
            For Each TxcOid As ObjectId In OidLst
                Dim TxcEnt As Entity = TxcOid.GetObject(OpenMode.ForRead)
                Dim TxcCrn As New List(Of Point3d)
                If TypeOf TxcEnt Is MText Then
                    Dim TxcMtx As MText = TxcEnt
                    DicHgt.Add(TxcMtx.TextHeight)
                    TxcCrn = SupExtText.Boundary(TxcMtx)
                ElseIf TypeOf TxcEnt Is DBText Then
                    Dim TxcDbt As DBText = TxcEnt
                    DicHgt.Add(TxcDbt.Height)
                    TxcCrn = SupExtText.Boundary(TxcDbt)
                End If
                DicQdr.Add(TxcOid, New Quadrangle(TxcCrn))
            Next
            ' Heights 2.5 and 3.5 with the default OfsScl of 0.6 give a stretch of 1.8.
            Dim TxcHgt As Double = SupGenDouble.Average(DicHgt) * OfsScl
            Dim KggLst As Boolean = False
            Dim WrkLst As List(Of ObjectId) = New List(Of ObjectId)(OidLst.ToArray)
            ' Each pass builds one cluster from the first remaining entity and then removes its
            ' members from WrkLst.
            Do Until KggLst
                Dim TxcCls As List(Of ObjectId) = New List(Of ObjectId)(SupExtObjectId.ToList(WrkLst(0)))
                Dim ClsFrs As List(Of ObjectId) = New List(Of ObjectId)(SupExtObjectId.ToList(WrkLst(0)))
                Dim ClsAdd As New List(Of ObjectId)
                Dim ClsCkd As Boolean = False
                ' ClsFrs holds members that are not yet expanded and ClsAdd those already
                ' expanded. The loop ends when the frontier is empty.
                Do Until ClsCkd
                    Dim FrsAdd As New List(Of ObjectId)
                    For Each FrsOid As ObjectId In ClsFrs
                        Dim WrkSel As New List(Of TypedValue)
                        Dim FrsCrn As List(Of Point3d) = DicQdr(FrsOid).Points
                        ' Each corner moves TxcHgt along its left or right edge, away from the
                        ' other corner on that edge (0 with 1, 3 with 2). The test box is
                        ' therefore taller than the text box but no wider.
                        Dim TxcQdr As New Quadrangle(SupGenMath.PntPolar(FrsCrn(0), SupGenMath.Azimuth(FrsCrn(1), FrsCrn(0)), TxcHgt, Double.MinValue),
                                                     SupGenMath.PntPolar(FrsCrn(1), SupGenMath.Azimuth(FrsCrn(0), FrsCrn(1)), TxcHgt, Double.MinValue),
                                                     SupGenMath.PntPolar(FrsCrn(2), SupGenMath.Azimuth(FrsCrn(3), FrsCrn(2)), TxcHgt, Double.MinValue),
                                                     SupGenMath.PntPolar(FrsCrn(3), SupGenMath.Azimuth(FrsCrn(2), FrsCrn(3)), TxcHgt, Double.MinValue))
                        For Each SecOid As ObjectId In WrkLst
                            If Not SecOid.Equals(FrsOid) Then
                                Dim SecQdr As Quadrangle = DicQdr(SecOid)
                                If TxcQdr.Intersects(SecQdr) Then
                                    FrsAdd.Add(SecOid)
                                End If
                            End If
                        Next
                        ClsAdd.Add(FrsOid)
                    Next
                    For Each FrsOid As ObjectId In FrsAdd
                        If Not ClsAdd.Contains(FrsOid) Then
                            SupExtObjectId.CheckAdd(TxcCls, FrsOid)
                            SupExtObjectId.CheckAdd(ClsFrs, FrsOid)
                        End If
                    Next
                    For Each ClsOid As ObjectId In ClsAdd
                        ClsFrs.Remove(ClsOid)
                    Next
                    ClsCkd = (ClsFrs.Count = 0)
                Loop
                ' Members are ordered by the raw Y of their centroid and then reversed, so the
                ' highest comes first. Members with equal Y end in the reverse of their discovery
                ' order.
                Dim YtrDct As New SortedDictionary(Of Double, List(Of ObjectId))
                For Each ClsOid As ObjectId In TxcCls
                    Dim ClsCtr As Point3d = DicQdr(ClsOid).Centroid
                    ' Members of a cluster with the same centroid Y share one entry.
                    If Not YtrDct.ContainsKey(ClsCtr.Y) Then YtrDct.Add(ClsCtr.Y, New List(Of ObjectId))
                    YtrDct(ClsCtr.Y).Add(ClsOid)
                Next
                Dim ClsLst As New List(Of ObjectId)
                For Each SrtSet As KeyValuePair(Of Double, List(Of ObjectId)) In YtrDct
                    ClsLst.AddRange(SrtSet.Value)
                Next
                ClsLst.Reverse()
                MultipleClusters.Add(ClsLst)
                For Each ClsOid As ObjectId In TxcCls
                    WrkLst.Remove(ClsOid)
                Next
                KggLst = (WrkLst.Count = 0)
            Loop
        End If
    End Function
End Module
