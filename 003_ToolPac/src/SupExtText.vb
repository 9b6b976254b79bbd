' Gives geometric and format helpers for AutoCAD text: outline corners of MText and single-line
' text, field codes, inline font codes, content assignment, and conversion of MText to single-line
' text or to polylines. Single-line text is measured by first rebuilding it as a temporary MText
' through ToMtext, so both Boundary overloads rest on the MText version. Array2Table and
' MultipleClusters build on these helpers to arrange selected text into a grid or into groups of
' neighbouring text. ToPolylines stores the MText rotation in a module field that its fragment
' callback reads, so that field is shared state between the two.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms

Public Module SupExtText

    ''' <summary>
    ''' Returns four corners of the MText's actual extents. The first corner is reached by undoing
    ''' the attachment offset, and the other three follow by walking the sides, so the list order is
    ''' fixed and other code here indexes into it.
    ''' </summary>
    Public Function Boundary(ByVal MtxObj As MText) As List(Of Point3d)
        Dim PntLst As New List(Of Point3d)
        Dim Dir As Double = MtxObj.Direction.AngleOnPlane(New Plane)
        Dim Azi As Double = Math2Azimuth(Dir)
        Dim Pt1 As Point3d = MtxObj.Location
        ' Each case shifts the location to the corner that a BottomLeft attachment already sits
        ' on: a full height along Azi+90 for top rows, half a height for middle rows, and a full
        ' or half width along Azi+180 for right and centre columns. For example, MiddleCenter with
        ' actual width 10 and height 4 moves 2 along Azi+90 and 5 along Azi+180.
        Select Case MtxObj.Attachment
            Case AttachmentPoint.TopLeft
                Pt1 = PntPolar(Pt1, Azi + 90, MtxObj.ActualHeight, Double.MinValue)
            Case AttachmentPoint.TopCenter
                Pt1 = PntPolar(Pt1, Azi + 90, MtxObj.ActualHeight, Double.MinValue)
                Pt1 = PntPolar(Pt1, Azi + 180, MtxObj.ActualWidth / 2, Double.MinValue)
            Case AttachmentPoint.TopRight
                Pt1 = PntPolar(Pt1, Azi + 90, MtxObj.ActualHeight, Double.MinValue)
                Pt1 = PntPolar(Pt1, Azi + 180, MtxObj.ActualWidth, Double.MinValue)
            Case AttachmentPoint.MiddleLeft
                Pt1 = PntPolar(Pt1, Azi + 90, MtxObj.ActualHeight / 2, Double.MinValue)
            Case AttachmentPoint.MiddleCenter
                Pt1 = PntPolar(Pt1, Azi + 90, MtxObj.ActualHeight / 2, Double.MinValue)
                Pt1 = PntPolar(Pt1, Azi + 180, MtxObj.ActualWidth / 2, Double.MinValue)
            Case AttachmentPoint.MiddleRight
                Pt1 = PntPolar(Pt1, Azi + 90, MtxObj.ActualHeight / 2, Double.MinValue)
                Pt1 = PntPolar(Pt1, Azi + 180, MtxObj.ActualWidth, Double.MinValue)
            ' BottomLeft needs no shift, and attachments not listed here also get none.
            Case AttachmentPoint.BottomLeft
            Case AttachmentPoint.BottomCenter
                Pt1 = PntPolar(Pt1, Azi + 180, MtxObj.ActualWidth / 2, Double.MinValue)
            Case AttachmentPoint.BottomRight
                Pt1 = PntPolar(Pt1, Azi + 180, MtxObj.ActualWidth, Double.MinValue)
        End Select
        ' From the common corner, the walk goes one height along Azi+270, one width along Azi,
        ' then one height back along Azi+90. The fourth point therefore lies one width along Azi
        ' from the first, which closes the outline.
        PntLst.Add(Pt1)
        Pt1 = PntPolar(Pt1, Azi + 270, MtxObj.ActualHeight, Double.MinValue)
        PntLst.Add(Pt1)
        Pt1 = PntPolar(Pt1, Azi, MtxObj.ActualWidth, Double.MinValue)
        PntLst.Add(Pt1)
        Pt1 = PntPolar(Pt1, Azi + 90, MtxObj.ActualHeight, Double.MinValue)
        PntLst.Add(Pt1)
        Boundary = PntLst
    End Function

    ''' <summary>
    ''' Returns the field code of each child of the MText's TEXT field, or an empty list when the
    ''' MText reports no fields.
    ''' </summary>
    Public Function FieldStrings(ByVal MtxObj As MText) As List(Of String)
        Dim RetLst As New List(Of String)
        If (MtxObj.HasFields) Then
            ' The lookup runs from the extension dictionary to its ACAD_FIELD entry and then to
            ' the TEXT field. All three are opened only for read.
            Dim XtnDb As DBDictionary = MtxObj.ExtensionDictionary.GetObject(OpenMode.ForRead)
            Dim FldDic As DBDictionary = XtnDb.GetAt("ACAD_FIELD").GetObject(OpenMode.ForRead)
            Dim FldObj As Field = FldDic.GetAt("TEXT").GetObject(OpenMode.ForRead)
            For Each SubObj As Field In FldObj.GetChildren
                RetLst.Add(SubObj.GetFieldCode)
            Next
        End If
        FieldStrings = RetLst
    End Function

    ''' <summary>
    ''' Builds an MText inline font switch. For example, ("Arial", True, False) gives \fArial|b1|i0;
    ''' because IIf yields 1 or 0 and that value is concatenated as text.
    ''' </summary>
    Public Function FontPrefix(ByVal FntNam As String, ByVal FntBld As Boolean, _
                               ByVal FntIta As Boolean) As String
        Return "\f" & FntNam & "|b" & IIf(FntBld, 1, 0) & "|i" & IIf(FntIta, 1, 0) & _
               ";"
    End Function

    ''' <summary>
    ''' Assigns the string as RTF or as plain MText contents, and does nothing when IsValid rejects
    ''' the string.
    ''' </summary>
    Public Sub SetContents(ByVal MtxObj As MText, ByVal ConStr As String)
        If (IsValid(ConStr)) Then
            Dim RtfFlg As Boolean = False
            ' Only strings longer than five characters are tested, and only their first five
            ' characters are searched case-insensitively. A string starting with {\rtf1 matches
            ' because its first five characters hold \rtf.
            If (ConStr.Length > 5) Then
                If (ConStr.Substring(0, 5).ToUpper.Contains("\RTF")) Then
                    RtfFlg = True
                End If
            End If
            If (RtfFlg) Then
                MtxObj.SetContentsRtf(ConStr)
            Else
                MtxObj.Contents = ConStr
            End If
        End If
    End Sub

    Public Sub SetTextAsField(ByVal MtxObj As MText, ByVal FldStr As String)
        '  set the TEXT field...didn't have to do this for the other properties
        '  as these are set/created with MTEXT object top level fields
        Dim FldObj As Field = New Field(FldStr, True)
        ' The field is evaluated before it is attached, so the MText shows its computed value
        ' straight away.
        FldObj.Evaluate()

        MtxObj.SetField(FldObj)

        ' Registering the new field goes through the transaction held in ActTrn, so this must run
        ' while that transaction is open.
        ActTrn.AddNewlyCreatedDBObject(FldObj, True)
    End Sub

    ''' <summary>
    ''' Explodes the MText into a new collection and keeps only the DBText pieces. Other exploded
    ''' objects are left out, and the MText itself is not changed.
    ''' </summary>
    Public Function ToText(ByVal MtxObj As MText) As List(Of DBText)
        Dim DbtLst As New List(Of DBText)
        Dim MtxSubObjs As New DBObjectCollection
        MtxObj.Explode(MtxSubObjs)
        If (MtxSubObjs.Count > 0) Then
            Dim MtxSubObj As DBObject
            For Each MtxSubObj In MtxSubObjs
                If (TypeOf (MtxSubObj) Is DBText) Then
                    DbtLst.Add(MtxSubObj)
                End If
            Next
        End If
        ToText = DbtLst
    End Function

    ''' <summary>
    ''' Holds the rotation of the MText being converted by ToPolylines. FragCallBack cannot receive
    ''' it as an argument, so it must be set before ExplodeFragments runs.
    ''' </summary>
    Private CurMtxRot As Double
    ''' <summary>
    ''' Collects polylines for every fragment. The list is passed through ExplodeFragments as the
    ''' callback's untyped argument and filled in place.
    ''' </summary>
    Public Function ToPolylines(ByVal MtxObj As MText) As List(Of Polyline)
        Dim PlnLst As New List(Of Polyline)
        CurMtxRot = MtxObj.Rotation
        MtxObj.ExplodeFragments(AddressOf FragCallBack, PlnLst)
        ToPolylines = PlnLst
    End Function
    ''' <summary>
    ''' Turns one fragment into font outline polylines placed at the fragment's location and cap
    ''' height, using the MText rotation stored in CurMtxRot. The results are added to the shared
    ''' list, which is reached late-bound through Object.
    ''' </summary>
    Private Function FragCallBack(ByVal MtxFrg As MTextFragment, ByVal PlnLst As Object) As MTextFragmentCallbackStatus
        Dim PlnAng As Double = MtxFrg.Direction.AngleOnPlane(New Plane)
        Dim Str As String = MtxFrg.Text
        ' A fragment such as %<abc>% is reduced to abc by dropping two characters from each end.
        If (Str.StartsWith("%<") AndAlso Str.EndsWith(">%")) Then
            Str = Str.Substring(2, Str.Length - 4)
        End If
        ' The width is the X of the extents vector, so extents of 3 by 4 give 3.
        Dim Wth As Double = New Vector2d(MtxFrg.Extents.X, MtxFrg.Extents.Y).X
        Dim FntLst As List(Of Polyline) = FontPaths(Str, MtxFrg.Location, MtxFrg.CapsHeight, Wth, CurMtxRot, 7)
        PlnLst.AddRange(FntLst.ToArray)
        ' Returning Continue lets ExplodeFragments go on to the next fragment, so every fragment
        ' is converted.
        Return (MTextFragmentCallbackStatus.Continue)
    End Function

#Region "Text Alignment"
    ''' <summary>
    ''' Maps the text's vertical and horizontal modes to a code from 1 to 9, reading rows top to
    ''' bottom and columns left to right.
    ''' </summary>
    Public Function Alignment(ByVal TxtObj As DBText) As Integer
        Dim VerMod As TextVerticalMode = TxtObj.VerticalMode
        Dim HorMod As TextHorizontalMode = TxtObj.HorizontalMode
        '  1 = TL, 2 = TC, 3 = TR, 4 = ML, 5 = MC, 6 = MR, 7 = BL, 8 = BC, 9 = BR
        Select Case VerMod
            Case TextVerticalMode.TextTop
                Select Case HorMod
                    Case TextHorizontalMode.TextLeft
                        Return (1)
                    Case TextHorizontalMode.TextCenter
                        Return (2)
                    Case TextHorizontalMode.TextRight
                        Return (3)
                End Select
            Case TextVerticalMode.TextVerticalMid
                Select Case HorMod
                    Case TextHorizontalMode.TextLeft
                        Return (4)
                    Case TextHorizontalMode.TextCenter
                        Return (5)
                    Case TextHorizontalMode.TextRight
                        Return (6)
                End Select
            ' In this branch TextMid is treated like TextCenter, while aligned and fit modes match
            ' no case and fall through to the end.
            Case Else
                ' this includes baseline and bottom
                Select Case HorMod
                    Case TextHorizontalMode.TextLeft
                        Return (7)
                    Case TextHorizontalMode.TextCenter, _
                         TextHorizontalMode.TextMid
                        Return (8) ' approximation of mid
                    Case TextHorizontalMode.TextRight
                        Return (9)
                End Select
        End Select
        ' Zero is returned for any combination not mapped above, for example a top vertical mode
        ' with TextMid.
        Return (0)
    End Function
    ''' <summary>
    ''' The temporary MText from ToMtext is measured and then disposed by the Using block. The
    ''' returned corners follow the MText Boundary order.
    ''' </summary>
    Public Function Boundary(ByVal TxtObj As DBText) As List(Of Point3d)
        Dim PntLst As New List(Of Point3d)
        Using MtxObj As MText = ToMtext(TxtObj)
            PntLst = Boundary(MtxObj)
        End Using
        Boundary = PntLst
    End Function
    ''' <summary>
    ''' Builds a new MText that is not in the database, copying colour, contents, layer, height and
    ''' style from the single-line text and choosing an attachment that matches its alignment.
    ''' </summary>
    Public Function ToMtext(ByVal TxtObj As DBText) As MText

        Dim MtxObj As New MText
        MtxObj.Color = TxtObj.Color
        MtxObj.Contents = TxtObj.TextString.Replace("%%d", "°") ' get around occasional hanging code
        MtxObj.Layer = TxtObj.Layer
        MtxObj.Location = TxtObj.Position
        Dim Ang As Double = TxtObj.Rotation
        ' The rotation angle is turned into a unit direction vector in the XY plane, so a rotation
        ' of 0 gives the direction (1, 0, 0).
        MtxObj.Direction = New Vector3d(Math.Cos(Ang), Math.Sin(Ang), 0)
        MtxObj.TextHeight = TxtObj.Height
        MtxObj.TextStyleId = TxtObj.TextStyleId

        ' A width of zero keeps the contents on one line instead of wrapping them.
        MtxObj.Width = 0
        Dim VerOfs As Double = 0
        Select Case TxtObj.VerticalMode
            Case TextVerticalMode.TextTop
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        MtxObj.Attachment = AttachmentPoint.TopLeft
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter
                        MtxObj.Attachment = AttachmentPoint.TopCenter
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        MtxObj.Attachment = AttachmentPoint.TopRight
                        MtxObj.Location = TxtObj.AlignmentPoint
                End Select
                ' Every top alignment, including horizontal modes not listed, is placed at
                ' AlignmentPoint.
                MtxObj.Location = TxtObj.AlignmentPoint
            Case TextVerticalMode.TextVerticalMid
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        MtxObj.Attachment = AttachmentPoint.MiddleLeft
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter
                        MtxObj.Attachment = AttachmentPoint.MiddleCenter
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        MtxObj.Attachment = AttachmentPoint.MiddleRight
                        MtxObj.Location = TxtObj.AlignmentPoint
                End Select
                ' Middle alignments are nudged by an eighth of the actual height. For example, an
                ' actual height of 8 gives VerOfs = -1, which is applied below as a distance of -1
                ' along Azi+270.
                VerOfs = -MtxObj.ActualHeight * 0.125 ' to align with baseline
            Case Else ' base line and bottom!!!
                ' Other horizontal modes here attach at the bottom left and keep Position.
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        MtxObj.Attachment = AttachmentPoint.BottomLeft
                    Case TextHorizontalMode.TextCenter
                        MtxObj.Attachment = AttachmentPoint.BottomCenter
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        MtxObj.Attachment = AttachmentPoint.BottomRight
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case Else
                        MtxObj.Attachment = AttachmentPoint.BottomLeft
                End Select

        End Select
        ' The nudge is applied only when VerOfs was set, which happens only in the middle branch.
        If (Not VerOfs = 0) Then
            Dim Pt1 As Point3d = MtxObj.Location
            Dim Azi As Double = Math2Azimuth(MtxObj.Direction.AngleOnPlane(New Plane))
            Pt1 = PntPolar(Pt1, Azi + 270, VerOfs, Double.MinValue)
            MtxObj.Location = Pt1
        End If
        ToMtext = MtxObj
    End Function

    ''' <summary>
    ''' Builds a DataGridView from text entities in one of two ways. With LinMth set, drawn lines
    ''' mark the cell borders; without it, text positions alone decide rows and columns.
    ''' </summary>
    Public Function Array2Table(ByVal OidLst As List(Of ObjectId),
                                Optional ByVal LinMth As Boolean = False) As DataGridView
        ' When LinMth is set and fewer than two distinct grid lines are found in X or in Y, the
        ' result stays Nothing.
        Array2Table = Nothing
        If (LinMth) Then
            Dim XPnts As New List(Of Double)
            Dim YPnts As New List(Of Double)
            For Each SelOid As ObjectId In OidLst
                Dim SelEnt As Entity = SelOid.GetObject(OpenMode.ForRead)
                Dim EntSegs As List(Of Segment) = Segments(SelEnt)
                For Each EntSeg As Segment In EntSegs
                    ' A segment counts as a vertical grid line when its end X values agree within
                    ' 0.01, and as a horizontal one when its Y values do. Positions are rounded to
                    ' 6 places so the same line drawn twice is kept only once.
                    If (FuzzEqual(EntSeg.BegPnt.X, EntSeg.EndPnt.X, 0.01)) Then
                        If (Not XPnts.Contains(RoundTo(EntSeg.BegPnt.X, 6))) Then
                            XPnts.Add(RoundTo(EntSeg.BegPnt.X, 6))
                        End If
                    ElseIf (FuzzEqual(EntSeg.BegPnt.Y, EntSeg.EndPnt.Y, 0.01)) Then
                        If (Not YPnts.Contains(RoundTo(EntSeg.BegPnt.Y, 6))) Then
                            YPnts.Add(RoundTo(EntSeg.BegPnt.Y, 6))
                        End If
                    End If
                Next
            Next
            If (XPnts.Count > 1 AndAlso YPnts.Count > 1) Then
                XPnts.Sort()
                ' Y lines are sorted descending so that row 0 is the topmost band.
                YPnts.Sort()
                YPnts.Reverse()
                Array2Table = New System.Windows.Forms.DataGridView
                Array2Table.AllowUserToAddRows = False
                Array2Table.ColumnHeadersVisible = False
                For X As Integer = 0 To XPnts.Count - 2
                    Array2Table.Columns.Add("_" & X.ToString, "")
                Next
                Array2Table.Rows.Add(YPnts.Count - 1)
                ' Entity ids already placed go in this list, so text crossing several cells
                ' appears only in the first cell scanned, row by row and left to right.
                Dim OccLst2 As New List(Of ObjectId)
                For Y As Integer = 0 To YPnts.Count - 2
                    For X As Integer = 0 To XPnts.Count - 2
                        Dim TypLst As New List(Of TypedValue)
                        ' Group code 0 filters the crossing selection to block references,
                        ' single-line text and MText.
                        TypLst.Add(New TypedValue(0, "INSERT,TEXT,MTEXT"))
                        Dim SelFlt As New SelectionFilter(TypLst.ToArray)
                        ' The window runs from the cell's top-left grid intersection to its
                        ' bottom-right one. With the example above, cell (0,0) spans (0,5) to
                        ' (10,0).
                        Dim Pt1 As Point3d = New Point3d(XPnts(X + 0), YPnts(Y + 0), 0)
                        Dim Pt2 As Point3d = New Point3d(XPnts(X + 1), YPnts(Y + 1), 0)
                        Dim PsrRes As PromptSelectionResult = ActEdt.SelectCrossingWindow(Pt1, Pt2, SelFlt)
                        If (PsrRes.Status = PromptStatus.OK) Then
                            Dim RotLst As New List(Of Double)
                            Dim CelLst As New SortedDictionary(Of Double, String)
                            For Each Oid3 As ObjectId In PsrRes.Value.GetObjectIds
                                If (Not OccLst2.Contains(Oid3)) Then
                                    Dim Enty As Entity = Oid3.GetObject(OpenMode.ForRead)
                                    Dim Ext As Point3d = Enty.GeometricExtents.MinPoint
                                    If (TypeOf (Enty) Is BlockReference) Then
                                        Dim BlkRef As BlockReference = Enty
                                        For Each Oid2 As ObjectId In BlkRef.AttributeCollection
                                            Dim Atr As AttributeReference = Oid2.GetObject(OpenMode.ForRead)
                                            ' Attributes at the same distance share one entry, one line each.
                                            Dim AtrDst As Double = Distance(Pt1, Atr.Position, False)
                                            If CelLst.ContainsKey(AtrDst) Then CelLst(AtrDst) &= vbCrLf & Atr.TextString Else CelLst.Add(AtrDst, Atr.TextString)
                                            RotLst.Add(ToDegrees(Atr.Rotation))
                                        Next
                                    ElseIf (TypeOf (Enty) Is MText) Then
                                        Dim MtxObj As MText = Enty
                                        ' Text within a cell is ordered by the distance of its
                                        ' extents' minimum point from the cell's top-left corner,
                                        ' because the SortedDictionary sorts on that key.
                                        CelLst.Add(Distance(Pt1, Ext, False), MtxObj.Text)
                                        RotLst.Add(ToDegrees(MtxObj.Rotation))
                                    ElseIf (TypeOf (Enty) Is DBText) Then
                                        Dim DbtObj As DBText = Enty
                                        CelLst.Add(Distance(Pt1, Ext, False), DbtObj.TextString)
                                        RotLst.Add(ToDegrees(DbtObj.Rotation))
                                    End If
                                    OccLst2.Add(Oid3)
                                End If
                            Next
                            ' Cell text is joined in key order with line breaks. The cell Tag
                            ' receives the average rotation, in degrees, of the text found in that
                            ' cell.
                            If (CelLst.Count > 0) Then
                                Dim Buf As String = ""
                                For Each Itm As KeyValuePair(Of Double, String) In CelLst
                                    Buf &= IIf(IsValid(Buf), vbCrLf, "") & Itm.Value
                                Next
                                Array2Table.Item(X, Y).Value = Buf
                                Array2Table.Item(X, Y).Tag = Average(RotLst)
                            End If
                        End If
                    Next
                Next
            End If
        ElseIf (Not LinMth) Then
            ' Without lines, each entity accepted by HasText gets a key made of a Y part and an X
            ' part, joined by a dash. Both parts are formatted to ten integer digits and one
            ' decimal, so ordinal key order follows the fixed-width numbers.
            Dim DicTmp As New SortedDictionary(Of String, String)
            For Each Oid1 As ObjectId In OidLst
                Dim SelEnt As Entity = Oid1.GetObject(OpenMode.ForRead)
                If (HasText(SelEnt)) Then
                    ' The Y part is derived from the minimum Y of the entity's extents and the X
                    ' part from the minimum X, each paired with 999999999 through Subtract and
                    ' Add.
                    Dim Y1Num As Double = Subtract(999999999, SelEnt.GeometricExtents.MinPoint.Y)
                    Dim Y1Str As String = Y1Num.ToString("0000000000.0")
                    Dim X1Num As Double = Add(999999999, SelEnt.GeometricExtents.MinPoint.X)
                    Dim X1Str As String = X1Num.ToString("0000000000.0")
                    Dim XYStr As String = Y1Str & "-" & X1Str
                    Dim DatStr As String = GetText(SelEnt, False)
                    DicTmp.Add(XYStr, DatStr)
                End If
            Next
            Array2Table = New System.Windows.Forms.DataGridView
            Array2Table.AllowUserToAddRows = False
            Array2Table.ColumnHeadersVisible = False
            Dim Row1 As Integer = -1
            Dim Col1 As Integer = -1
            Dim PriKey As String = ""
            ' Consecutive keys with the same Y part fill the columns of one row, and a new Y part
            ' starts a new row at column 0. For example, keys A-1, A-2 and B-1 fill row 0 columns
            ' 0 and 1, then row 1 column 0.
            For Each KvpItm As KeyValuePair(Of String, String) In DicTmp
                Dim CrdLst As New List(Of String)(KvpItm.Key.Split("-"c))
                If (CrdLst(0) = PriKey) Then
                    Col1 += 1
                    If (Col1 > Array2Table.Columns.Count - 1) Then
                        Array2Table.Columns.Add("_" & Col1.ToString, "")
                    End If
                Else
                    Row1 += 1
                    Col1 = 0
                    If (Array2Table.Columns.Count = 0) Then
                        Array2Table.Columns.Add("_" & Col1.ToString, "")
                    End If
                    Array2Table.Rows.Add(1)
                End If
                Array2Table.Item(Col1, Row1).Value = KvpItm.Value
                PriKey = CrdLst(0)
            Next
        End If
    End Function
    ''' <summary>
    ''' Splits text entities into groups that touch once their outlines are stretched by a fraction
    ''' of the average text height. Each group is returned ordered from the highest centroid down.
    ''' </summary>
    Public Function MultipleClusters(ByVal OidLst As List(Of ObjectId), _
                                     Optional ByVal OfsScl As Double = 0.6) As List(Of List(Of ObjectId))
        Dim RetLst As New List(Of List(Of ObjectId))
        If (OidLst.Count > 0) Then
            Dim QdrDic As New Dictionary(Of ObjectId, Quadrangle)
            Dim HgtLst As New List(Of Double)
            For Each TxtOid As ObjectId In OidLst
                Dim TxtObj As Entity = TxtOid.GetObject(OpenMode.ForRead)
                Dim PntLst As New List(Of Point3d)
                ' Entities that are neither MText nor single-line text add no height and get a
                ' quadrangle built from an empty point list.
                If (TypeOf (TxtObj) Is MText) Then
                    Dim MtxObj As MText = TxtObj
                    HgtLst.Add(MtxObj.TextHeight)
                    PntLst = Boundary(MtxObj)
                ElseIf (TypeOf (TxtObj) Is DBText) Then
                    Dim DbtObj As DBText = TxtObj
                    HgtLst.Add(DbtObj.Height)
                    PntLst = Boundary(DbtObj)
                End If
                QdrDic.Add(TxtOid, New Quadrangle(PntLst))
            Next
            ' For example, heights 2.5 and 3.5 average to 3, and with the default scale of 0.6
            ' this gives an offset of 1.8.
            Dim Ofs As Double = Average(HgtLst) * OfsScl                ' fraction of average cap height
            Dim TxtLoc As Boolean = False
            Dim TxtLst As New List(Of ObjectId)(OidLst.ToArray)
            ' Each pass seeds a cluster with the first text still unassigned and removes the
            ' finished cluster from TxtLst. Every pass therefore shrinks TxtLst by at least the
            ' seed, so the loop ends.
            While (Not TxtLoc)
                Dim ClsLst As New List(Of ObjectId)(ToList(TxtLst(0)))
                Dim RefLst As New List(Of ObjectId)(ToList(TxtLst(0)))
                Dim RmoLst As New List(Of ObjectId)
                Dim ProLst1 As Boolean = False
                ' Breadth-first growth: each text in RefLst is stretched and tested against all
                ' unassigned texts, and the hits that have not been processed become the next
                ' RefLst, until no new texts appear.
                While (Not ProLst1)
                    Dim NewLst As New List(Of ObjectId)
                    For Each TxtOid As ObjectId In RefLst
                        Dim TypVal As New List(Of TypedValue)
                        Dim PlnQdr As Quadrangle = QdrDic.Item(TxtOid)
                        Dim PntLst As List(Of Point3d) = PlnQdr.Points
                        ' Points 0 and 1, and likewise points 2 and 3, are each moved Ofs along
                        ' the azimuth between partners on the same side. With Boundary's corner
                        ' order these are the sides walked along the text height, so only the
                        ' height is stretched.
                        Dim Pt1 As Point3d = PntPolar(PntLst(0), Azimuth(PntLst(1), PntLst(0)), Ofs, Double.MinValue)
                        Dim Pt2 As Point3d = PntPolar(PntLst(1), Azimuth(PntLst(0), PntLst(1)), Ofs, Double.MinValue)
                        Dim Pt3 As Point3d = PntPolar(PntLst(2), Azimuth(PntLst(3), PntLst(2)), Ofs, Double.MinValue)
                        Dim Pt4 As Point3d = PntPolar(PntLst(3), Azimuth(PntLst(2), PntLst(3)), Ofs, Double.MinValue)
                        Dim PlnQdr2 As New Quadrangle(Pt1, Pt2, Pt3, Pt4)
                        For Each TxtOid2 As ObjectId In TxtLst
                            If (Not TxtOid2.Equals(TxtOid)) Then
                                Dim PlnQdr3 As Quadrangle = QdrDic.Item(TxtOid2)
                                If (PlnQdr2.Intersects(PlnQdr3)) Then
                                    NewLst.Add(TxtOid2)
                                End If
                            End If
                        Next
                        ' RmoLst keeps every text already tested in this cluster, which stops any
                        ' text from being tested a second time and so stops the growth from
                        ' cycling.
                        RmoLst.Add(TxtOid)
                    Next
                    For Each New1 As ObjectId In NewLst
                        If (Not RmoLst.Contains(New1)) Then
                            CheckAdd(ClsLst, New1)
                            CheckAdd(RefLst, New1)
                        End If
                    Next
                    For Each Old1 As ObjectId In RmoLst
                        RefLst.Remove(Old1)
                    Next
                    ' The cluster is complete once a round finds no text that has not been
                    ' processed yet.
                    ProLst1 = (RefLst.Count = 0)
                End While

                Dim YTxtDic As New SortedDictionary(Of Double, List(Of ObjectId))
                For Each PlnOid As ObjectId In ClsLst
                    Dim PlnQdr As Quadrangle = QdrDic.Item(PlnOid)
                    Dim QdrCtr As Point3d = PlnQdr.Centroid
                    ' Members with equal centroid Y share one entry. The list is reversed
                    ' afterwards so the highest text comes first.
                    If Not YTxtDic.ContainsKey(QdrCtr.Y) Then YTxtDic.Add(QdrCtr.Y, New List(Of ObjectId))
                    YTxtDic(QdrCtr.Y).Add(PlnOid)
                Next
                Dim TxtLst2 As New List(Of ObjectId)
                For Each YTxtKvp As KeyValuePair(Of Double, List(Of ObjectId)) In YTxtDic
                    TxtLst2.AddRange(YTxtKvp.Value)
                Next
                TxtLst2.Reverse()
                RetLst.Add(TxtLst2)
                ' Cluster members leave the unassigned list, so each id belongs to exactly one
                ' returned group.
                For Each TxtLst3 As ObjectId In ClsLst
                    TxtLst.Remove(TxtLst3)
                Next
                TxtLoc = TxtLst.Count = 0
            End While
        End If
        MultipleClusters = RetLst
    End Function

#End Region


End Module
