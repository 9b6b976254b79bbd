Imports Bricscad.Runtime
Imports BrxMgd = Bricscad.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.DatabaseServices
Imports Bricscad.EditorInput
Imports Bricscad.BoundaryRepresentation
Imports Teigha.DatabaseServices
Imports Teigha.BoundaryRepresentation
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Teigha.Colors
Imports System.Math

Public Module SupExtText
    ''' <summary>
    ''' This holds the rotation of the MText being exploded, because the fragment callback has no
    ''' parameter for it. Only FragCallBack reads it.
    ''' </summary>
    Private CurMtxRot As Double

    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@   Returns the four edges of the Boundary of a MText object as (OCS) Points
    '@   - the first Point is the insertion point of the MText object ( Attachment: Top Left )
    '@ <ARGUMENTS>
    '@   MtxObj: The MText object to read
    '@ <RETURNS>
    '@   the contained Points that describe the boundaries of the MText object
    '@ <VERSION>
    '@   19.0.3.0  [2016.04.10]
    '@------------------------------------------------------------------
    '@
    Public Function Boundary(ByVal MtxObj As MText) As List(Of Point3d)
        Dim TxtLst As New List(Of Point3d)
        Dim CurPnt As Point3d
        Dim CurDgr As Double

        CurDgr = SupGenMath.Math2Azimuth(MtxObj.Direction.AngleOnPlane(New Plane))
        CurPnt = MtxObj.Location

        ' Every case moves Location to the corner that BottomLeft already sits on: Top attachments
        ' shift the full height along +90, Middle ones half of it, and Center/Right shift half or
        ' the full width back along +180. Any attachment not listed gets no shift, like
        ' BottomLeft. For a MiddleCenter text 10 wide and 4 high, the shift is 2 and 5.
        Select Case MtxObj.Attachment
            Case AttachmentPoint.TopLeft
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 90, MtxObj.ActualHeight, Double.MinValue)
            Case AttachmentPoint.TopCenter
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 90, MtxObj.ActualHeight, Double.MinValue)
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 180, MtxObj.ActualWidth * 0.5, Double.MinValue)
            Case AttachmentPoint.TopRight
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 90, MtxObj.ActualHeight, Double.MinValue)
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 180, MtxObj.ActualWidth, Double.MinValue)
            Case AttachmentPoint.MiddleLeft
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 90, MtxObj.ActualHeight * 0.5, Double.MinValue)
            Case AttachmentPoint.MiddleCenter
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 90, MtxObj.ActualHeight * 0.5, Double.MinValue)
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 180, MtxObj.ActualWidth * 0.5, Double.MinValue)
            Case AttachmentPoint.MiddleRight
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 90, MtxObj.ActualHeight * 0.5, Double.MinValue)
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 180, MtxObj.ActualWidth, Double.MinValue)
            Case AttachmentPoint.BottomLeft
            Case AttachmentPoint.BottomCenter
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 180, MtxObj.ActualWidth * 0.5, Double.MinValue)
            Case AttachmentPoint.BottomRight
                CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 180, MtxObj.ActualWidth, Double.MinValue)
        End Select
        ' The corners are added as the shifted start corner, then the height taken back along
        ' +270, then the width along the text, then the height along +90 again. MultipleClusters
        ' relies on this order, pairing corners 0-1 and 2-3 as the height edges.
        TxtLst.Add(CurPnt)
        CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 270, MtxObj.ActualHeight, Double.MinValue)
        TxtLst.Add(CurPnt)
        CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr, MtxObj.ActualWidth, Double.MinValue)
        TxtLst.Add(CurPnt)
        CurPnt = SupGenMath.PntPolar(CurPnt, CurDgr + 90, MtxObj.ActualHeight, Double.MinValue)
        TxtLst.Add(CurPnt)

        'OUTPUT: RESULT
        Boundary = TxtLst
    End Function

    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@   Returns a list with the possible fieldcodes of the text-fields contained by a MText object 
    '@ <ARGUMENTS>
    '@   MtxObj: The MText object to read
    '@ <RETURNS>
    '@   The list with the possible fieldcodes
    '@ <VERSION>
    '@   19.0.3.0  [2016.04.10]
    '@------------------------------------------------------------------
    '@ 
    Public Function FieldStrings(ByVal MtxObj As MText) As List(Of String)
        Dim FlcLst As New List(Of String)
        'STEP: GET TEXT-FIELDS
        If Not (MtxObj.HasFields) Then GoTo Proceed
        Dim EndDic As DBDictionary
        Dim StdFld As DBDictionary
        Dim TxtFld As Field
        EndDic = CType(MtxObj.ExtensionDictionary.GetObject(OpenMode.ForRead), DBDictionary)
        StdFld = CType(EndDic.GetAt("ACAD_FIELD").GetObject(OpenMode.ForRead), DBDictionary)
        ' Only the field stored under "TEXT" in the ACAD_FIELD dictionary is read. Its child field
        ' codes are returned, not its own code.
        TxtFld = CType(StdFld.GetAt("TEXT").GetObject(OpenMode.ForRead), Field)

        'STEP: CHILDREN
        Dim ChdFld As Field
        For Each ChdFld In TxtFld.GetChildren
            With ChdFld
                FlcLst.Add(.GetFieldCode)
            End With
        Next ChdFld
Proceed:
        FieldStrings = FlcLst
    End Function

    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@   Returns a font prefix that can be used as text-code prefix for an MText object
    '@ <ARGUMENTS>
    '@   FntNam: The name of the the font
    '@   FntBld: Set True for bold
    '@   FntIta: Set True for italic
    '@ <RETURNS>
    '@   The font prefix
    '@ <VERSION>
    '@   19.0.3.0  [2016.04.10]
    '@------------------------------------------------------------------
    '@
    Function FontPrefix(ByVal FntNam As String, ByVal FntBld As Boolean, ByVal FntIta As Boolean) As String
        ' For example, ("Arial", True, False) gives "\fArial|b1|i0;".
        FontPrefix = "\f" & FntNam & "|b" & IIf(FntBld, 1, 0) & "|i" & IIf(FntIta, 1, 0) & ";"
    End Function

    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@   Writes the contents string into a MText object
    '@ <ARGUMENTS>
    '@   MtxObj: The MText object to update
    '@   ConStr: The String with the content
    '@ <RETURNS>
    '@   -
    '@ <VERSION>
    '@   19.0.3.0  [2016.04.10]
    '@------------------------------------------------------------------
    '@ 
    <System.Runtime.CompilerServices.Extension> Public Sub SetContents(ByVal MtxObj As MText, ByVal ConStr As String)
        ' For a string that IsValid rejects, the MText is left unchanged.
        If Not (SupExtStrings.IsValid(ConStr)) Then GoTo WdgOut
        Dim RtfFnd As Boolean = False
        If ConStr.Length > 5 Then
            ' A string counts as RTF only if it is longer than 5 characters and its first 5
            ' characters, ignoring case, contain "\RTF", as in "{\rtf1". A string of exactly 5
            ' characters is always set as plain contents.
            If ConStr.Substring(0, 5).ToUpper.Contains("\RTF") Then RtfFnd = True
        End If
        If RtfFnd Then
            MtxObj.SetContentsRtf(ConStr)
        Else
            MtxObj.Contents = ConStr
        End If
WdgOut:
    End Sub

    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@   Writes the field string into a MText object
    '@ <ARGUMENTS>
    '@   MtxObj: The MText object to update
    '@   FldStr: The String with the fields
    '@ <RETURNS>
    '@   -
    '@ <VERSION>
    '@   19.0.3.0  [2016.04.10]
    '@------------------------------------------------------------------
    '@ 
    Public Sub SetTextAsField(ByVal MtxObj As MText, ByVal FldStr As String)
        'step: create index Field
        Using IdxFld As New Field("%<\_FldIdx 0>%", True)
            'STEP: CREATE TEXT FIELD
            Using TxtFld As New Field(FldStr, False)
                With IdxFld
                    ' Both fields are added to the database before the child list is built and
                    ' attached.
                    SupExtDatabase.ActDbs.AddDBObject(IdxFld)
                    SupExtDatabase.ActDbs.AddDBObject(TxtFld)
                    'SCRIPT: ADD TEXT AS CHILD TO INDEX FIELD
                    Dim ChiTxt As FieldCodeWithChildren
                    ChiTxt = .GetFieldCodeWithChildren
                    ' The child goes in at index 0, the slot that "\_FldIdx 0" in the index
                    ' field's code refers to.
                    ChiTxt.Add(0, TxtFld)
                    '	 SCRIPT: TEXT AS CHILD TO INDEX FIELD
                    .SetFieldCodeWithChildren(FieldCodeFlags.PreserveFields, ChiTxt)
                    '   SCRIPT: SET EVALUATION FLAGS
                    .EvaluationOption = FieldEvaluationOptions.Automatic
                    TxtFld.EvaluationOption = FieldEvaluationOptions.Automatic
                    'SCRIPT: SET MAIN FIELD
                    MtxObj.SetField("TEXT", IdxFld)
                    'SCRIPT: EVALUATE FIELDS
                    TxtFld.Evaluate(32, SupExtDatabase.ActDbs)
                    ' The index field is evaluated after its child, so it shows the child's
                    ' result.
                    IdxFld.Evaluate(32, SupExtDatabase.ActDbs)
                End With
            End Using
        End Using
    End Sub

    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@   Returns the contents of an MText object as DBText objects
    '@ <ARGUMENTS>
    '@   MtxObj: The MText object to explode
    '@ <RETURNS>
    '@   the contained DBText objects
    Public Function ToText(ByVal MtxObj As MText) As List(Of DBText)
        Dim TxtLst As New List(Of DBText)
        'STEP: SET OBJECT-CONTAINER
        Dim TxeLst As New DBObjectCollection
        'STEP: EXPLODE TEXT OBJECT
        MtxObj.Explode(TxeLst)
        'STEP: FILTER DBTEXT OBJECTS
        Dim TxeObj As DBObject
        If TxeLst.Count > 0 Then
            For Each TxeObj In TxeLst
                ' Fragments that are not DBText are dropped. The result is empty if the explode
                ' yields none.
                If TypeOf (TxeObj) Is DBText Then
                    TxtLst.Add(CType(TxeObj, DBText))
                End If
            Next
        End If
        'OUTPUT: RESULT
        ToText = TxtLst
    End Function

    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@   Returns the contents of an MText object as polygon-plane-lines
    '@ <ARGUMENTS>
    '@   MtxObj: The TText object to explode
    '@ <RETURNS>
    '@   the contained polygon-plane-lines
    '@ <VERSION>
    '@   19.0.3.0  [2016.04.10]
    '@------------------------------------------------------------------
    '@ 
    <System.Runtime.CompilerServices.Extension> Public Function ToPolylines(ByVal MtxObj As MText) As List(Of Polyline)
        Dim PlnLst As New List(Of Polyline)
        ' This must be set before ExplodeFragments, because FragCallBack reads it for every
        ' fragment.
        CurMtxRot = MtxObj.Rotation
        MtxObj.ExplodeFragments(AddressOf FragCallBack, PlnLst)
        'OUTPUT: RESULT
        ToPolylines = PlnLst
    End Function
    Private Function FragCallBack(ByVal MtxFrg As Teigha.DatabaseServices.MTextFragment, ByVal PlnLst As Object) As MTextFragmentCallbackStatus
        Dim RotDgr As Double
        RotDgr = MtxFrg.Direction.AngleOnPlane(New Plane)
        Dim StrTxt As String
        StrTxt = MtxFrg.Text
        ' Field delimiters are stripped before the text is drawn, so "%<abc>%" becomes "abc".
        If StrTxt.StartsWith("%<") AndAlso StrTxt.EndsWith(">%") Then
            StrTxt = StrTxt.Substring(2, StrTxt.Length - 4)
        End If

        'GET THE SCALE FACTOR
        Dim FrgWdt As Double = MtxFrg.Extents.X
        Dim FrgHgt As Double = MtxFrg.Extents.Y
        ' The fragment width is passed to FontPaths as its width argument. For example, extents
        ' of 3 by 4 give 3.
        Dim FrgVct As New Vector2d(FrgWdt, FrgHgt)
        Dim FrgLgt As Double = FrgVct.X

        'STEP: GET POLYLINE
        Dim AggLst As List(Of Polyline)
        AggLst = SupVectFont.FontPaths(StrTxt, MtxFrg.Location, MtxFrg.CapsHeight, FrgLgt, CurMtxRot, 1)
        ' PlnLst is typed Object, so AddRange is resolved at run time. It expects the List(Of
        ' Polyline) passed by ToPolylines.
        PlnLst.AddRange(AggLst.ToArray)

        'SCRIPT: KEEP
        FragCallBack = MTextFragmentCallbackStatus.Continue
    End Function
    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@ Alignment of the DBText (returns a value in the range 1 to 9)
    '@ <ARGUMENTS>
    '@ TxtObj: The Text object to scan
    '@ <RETURNS>
    '@ Integer value for the alignment 
    '@ <VERSION>
    '@ 19.0.4.0  [2016.05.25]
    '@------------------------------------------------------------------
    '@
    Public Function Alignment(ByVal TxtObj As DBText) As Integer

        ' The codes follow keypad order read from the top: top row 1-3, middle row 4-6, and any
        ' other vertical mode 7-9. For example, TextVerticalMid with TextRight gives 6. Any other
        ' horizontal mode, such as aligned or fit, returns 0.
        Select Case TxtObj.VerticalMode
            Case TextVerticalMode.TextTop
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft : Return 1
                    Case TextHorizontalMode.TextCenter : Return 2
                    Case TextHorizontalMode.TextRight : Return 3
                End Select

            Case TextVerticalMode.TextVerticalMid
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft : Return 4
                    Case TextHorizontalMode.TextCenter : Return 5
                    Case TextHorizontalMode.TextRight : Return 6
                End Select

            Case Else
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft : Return 7
                    ' TextMid counts as centred only in the last row. With top or middle vertical
                    ' modes it returns 0.
                    Case TextHorizontalMode.TextCenter, TextHorizontalMode.TextMid : Return 8
                    Case TextHorizontalMode.TextRight : Return 9
                End Select
        End Select
        'SCRIPT: DEFAULT
        Return 0
    End Function
    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@   Returns the four edges of the Boundary of a Text object as (OCS) Points
    '@   - the first Point is the insertion point of the Text object ( Attachment: Top Left )
    '@ <ARGUMENTS>
    '@   TxtObj: The Text object to read
    '@ <RETURNS>
    '@   the contained Points that describe the boundaries of the Text object
    '@ <VERSION>
    '@   19.0.3.0  [2016.04.16]
    '@------------------------------------------------------------------
    '@
    Public Function Boundary(ByVal TxtObj As DBText) As List(Of Point3d)
        Dim TxtLst As New List(Of Point3d)
        'STEP: CONVERT TEXT
        Dim MtxObj As MText
        ' The corner order and attachment shifts are those of the MText overload, using a
        ' converted copy that is not added to the database.
        MtxObj = ToMtext(TxtObj)
        TxtLst = Boundary(MtxObj)
        MtxObj.Dispose()
        Return TxtLst
    End Function
    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@   Returns the contents of a Text object as MText
    '@ <ARGUMENTS>
    '@   TxtObj: The TText object to convert
    '@ <RETURNS>
    '@   the contained MText object
    '@ <VERSION>
    '@   19.0.3.0  [2016.01.11]
    '@------------------------------------------------------------------
    '@ 
    <System.Runtime.CompilerServices.Extension> Public Function ToMtext(ByVal TxtObj As DBText) As MText
        Dim MtxObj As New MText

        'SCRIPT: ASSIGN
        MtxObj.Color = TxtObj.Color
        ' Only the %%d code is translated; other percent codes stay as written.
        MtxObj.Contents = TxtObj.TextString.Replace("%%d", "°")
        MtxObj.Layer = TxtObj.Layer
        ' Position is kept only for left-aligned bottom or baseline text. The other handled modes
        ' replace it with AlignmentPoint.
        MtxObj.Location = TxtObj.Position
        Dim TxtRad As Double = TxtObj.Rotation
        ' The rotation in radians becomes a unit direction, so π/2 gives (0, 1, 0).
        MtxObj.Direction = New Vector3d(System.Math.Cos(TxtRad), System.Math.Sin(TxtRad), 0)
        MtxObj.TextHeight = TxtObj.Height
        MtxObj.TextStyleId = TxtObj.TextStyleId
        ' A width of 0 keeps the text on one line, as in the DBText.
        MtxObj.Width = 0

        'SCRIPT: POSITION
        Dim MovHgt As Double = 0
        Select Case TxtObj.VerticalMode
            Case TextVerticalMode.TextTop
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft : MtxObj.Attachment = AttachmentPoint.TopLeft : MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter : MtxObj.Attachment = AttachmentPoint.TopCenter : MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight : MtxObj.Attachment = AttachmentPoint.TopRight : MtxObj.Location = TxtObj.AlignmentPoint
                End Select
                MtxObj.Location = TxtObj.AlignmentPoint

            Case TextVerticalMode.TextVerticalMid
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft : MtxObj.Attachment = AttachmentPoint.MiddleLeft : MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter : MtxObj.Attachment = AttachmentPoint.MiddleCenter : MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight : MtxObj.Attachment = AttachmentPoint.MiddleRight : MtxObj.Location = TxtObj.AlignmentPoint
                End Select
                ' Middle alignments are shifted by one eighth of the actual height, which is 1
                ' unit for a height of 8. ActualHeight depends on the Contents and TextHeight set
                ' above, so this must follow them.
                MovHgt = -MtxObj.ActualHeight * 0.125

            Case Else
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft : MtxObj.Attachment = AttachmentPoint.BottomLeft
                    Case TextHorizontalMode.TextCenter : MtxObj.Attachment = AttachmentPoint.BottomCenter : MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight : MtxObj.Attachment = AttachmentPoint.BottomRight : MtxObj.Location = TxtObj.AlignmentPoint
                    Case Else : MtxObj.Attachment = AttachmentPoint.BottomLeft
                End Select

        End Select
        If MovHgt <> 0 Then
            Dim MtxPnt As Point3d = MtxObj.Location
            Dim PntAzi As Double = SupGenMath.Math2Azimuth(MtxObj.Direction.AngleOnPlane(New Plane))
            MtxPnt = SupGenMath.PntPolar(MtxPnt, PntAzi + 270, MovHgt, Double.MinValue)
            MtxObj.Location = MtxPnt
        End If
        'OUTPUT: RESULT
        ToMtext = MtxObj
    End Function

    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@   Returns a DataGridView-List that contains the text-objects
    '@   from a list of objectid's in table format of the text-objects 
    '@ <ARGUMENTS>
    '@   OidLst: The list with objectid's to be scanned indicating the location of the table
    '@   LinMth: If set True, the text objects are assumed to lay on the table-lines; default= False
    '@ <RETURNS>
    '@   The DataGridView with the texts
    Public Function Array2Table(ByVal OidLst As List(Of ObjectId), Optional ByVal LinMth As Boolean = False) As Windows.Forms.DataGridView
        Dim AggDta As Windows.Forms.DataGridView = Nothing
        'STEP: CASE TEXT OBJECTS LAY ON LINES
        'ALTERNATIVE: BELOW OR INBETWEEN FRAME LINES
        If LinMth Then
            Dim XcrFrl As New List(Of Double)
            Dim YcrFrl As New List(Of Double)
            ' OidLst supplies the frame lines only. The texts for the cells are found afterwards
            ' by window selection in the drawing.
            For Each ObjOid As ObjectId In OidLst
                Dim TxtObj As Entity = ObjOid.GetObject(OpenMode.ForRead)
                Dim WrkSgl As List(Of Segment) = SupExtEntity.Segments(TxtObj)
                For Each SegObj As Segment In WrkSgl
                    With SegObj
                        ' Only axis-parallel segments count, within 0.01. Diagonals are ignored,
                        ' and a zero-length segment is taken as vertical. Coordinates are rounded
                        ' to 6 decimals so repeated edges of adjacent frames yield one grid line.
                        If SupGenDouble.FuzzEqual(.BegPnt.X, .EndPnt.X, 0.01) Then
                            If Not (XcrFrl.Contains(SupGenDouble.RoundTo(.BegPnt.X, 6))) Then XcrFrl.Add(SupGenDouble.RoundTo(.BegPnt.X, 6))
                        ElseIf SupGenDouble.FuzzEqual(.BegPnt.Y, .EndPnt.Y, 0.01) Then
                            If Not (YcrFrl.Contains(SupGenDouble.RoundTo(.BegPnt.Y, 6))) Then YcrFrl.Add(SupGenDouble.RoundTo(.BegPnt.Y, 6))

                        End If
                    End With
                Next
            Next
            'STEP: CHECK COLUMNS
            If XcrFrl.Count > 1 AndAlso YcrFrl.Count > 1 Then
                'STEP: SORT LISTS
                XcrFrl.Sort()
                YcrFrl.Sort()
                ' X ascends and Y descends, so column 0 is leftmost and row 0 is topmost. N grid
                ' lines give N - 1 columns or rows.
                YcrFrl.Reverse()
                'STEP: DATAGRIDVIEW
                AggDta = New Windows.Forms.DataGridView
                AggDta.AllowUserToAddRows = False
                AggDta.ColumnHeadersVisible = False
                Dim ColIdx, RowIdx, ClnIdx As Integer
                'STEP: COLUMNS
                For ColIdx = 0 To XcrFrl.Count - 2
                    AggDta.Columns.Add("_" + ColIdx.ToString, "")
                Next
                'STEP: ROWS
                AggDta.Rows.Add(YcrFrl.Count - 1)
                Dim ClnFrl As New List(Of ObjectId)
                'STEP: CHECK CELLS
                For RowIdx = 0 To YcrFrl.Count - 2
                    For ClnIdx = 0 To XcrFrl.Count - 2
                        Dim StdFlt As New List(Of TypedValue)
                        StdFlt.Add(New TypedValue(DxfCode.Start, "INSERT,TEXT,MTEXT"))
                        Dim FltCll As New SelectionFilter(StdFlt.ToArray)
                        Dim PntOne As New Point3d(XcrFrl.Item(ClnIdx + 0), YcrFrl.Item(RowIdx + 0), 0)
                        Dim Pnttwo As New Point3d(XcrFrl.Item(ClnIdx + 1), YcrFrl.Item(RowIdx + 1), 0)
                        Dim SelRes As PromptSelectionResult
                        SelRes = SupExtEditor.ActEdt.SelectCrossingWindow(PntOne, Pnttwo, FltCll)
                        'STEP: CHECK RESULT SELECTION
                        If SelRes.Status = PromptStatus.OK Then
                            Dim WrkRot As New List(Of Double)
                            Dim WrkTXT As New SortedDictionary(Of Double, String)
                            For Each ObjIdn As ObjectId In SelRes.Value.GetObjectIds
                                ' An object that crosses grid lines is caught by several cell
                                ' windows. It is kept only in the first cell that reaches it,
                                ' scanning rows from the top and cells from the left. A block
                                ' reference without attributes adds no text but is still marked as
                                ' used.
                                If Not (ClnFrl.Contains(ObjIdn)) Then
                                    Dim EntObj As Entity = ObjIdn.GetObject(OpenMode.ForRead)
                                    Dim EntPtn As Point3d = EntObj.GeometricExtents.MinPoint
                                    'STEP: CASE INSERT
                                    If TypeOf (EntObj) Is BlockReference Then
                                        Dim BrfInr As BlockReference = CType(EntObj, BlockReference)
                                        For Each AtbOid As ObjectId In BrfInr.AttributeCollection
                                            Dim AtbSdf As AttributeReference = AtbOid.GetObject(OpenMode.ForRead)
                                            With AtbSdf
                                                ' Texts in a cell are ordered by distance from
                                                ' PntOne, the cell's top-left corner. Texts at
                                                ' exactly the same distance share one entry.
                                                AddCellText(WrkTXT, SupGenMath.Distance(PntOne, .Position, False), .TextString)
                                                WrkRot.Add(SupGenDouble.ToDegrees(.Rotation))
                                            End With
                                        Next AtbOid
                                    ElseIf TypeOf (EntObj) Is MText Then
                                        Dim MtxObj As MText = CType(EntObj, MText)
                                        AddCellText(WrkTXT, SupGenMath.Distance(PntOne, EntPtn, False), MtxObj.Text)
                                        WrkRot.Add(SupGenDouble.ToDegrees(MtxObj.Rotation))
                                    ElseIf TypeOf (EntObj) Is DBText Then
                                        Dim TxtObj As DBText = CType(EntObj, DBText)
                                        AddCellText(WrkTXT, SupGenMath.Distance(PntOne, EntPtn, False), TxtObj.TextString)
                                        WrkRot.Add(SupGenDouble.ToDegrees(TxtObj.Rotation))
                                    End If
                                    ClnFrl.Add(ObjIdn)
                                End If
                            Next
                            'STEP: CHECK TEXTLIST
                            If WrkTXT.Count > 0 Then
                                Dim CllTxt As String = ""
                                For Each TxtDca As KeyValuePair(Of Double, String) In WrkTXT
                                    ' The texts in a cell are joined with CRLF in distance order.
                                    CllTxt = CllTxt & IIf(SupExtStrings.IsValid(CllTxt), vbCrLf, "") : CllTxt += TxtDca.Value
                                Next
                                AggDta.Item(ClnIdx, RowIdx).Value = CllTxt
                                ' The cell Tag holds the average text rotation in degrees, next to
                                ' the joined text in Value.
                                AggDta.Item(ClnIdx, RowIdx).Tag = SupGenDouble.Average(WrkRot)
                            End If
                        End If
                    Next
                Next
            End If
        ElseIf LinMth = False Then
            'STEP: LOCATIONLIST
            Dim LocFrl As New SortedDictionary(Of String, String)
            For Each ObjId As ObjectId In OidLst
                Dim ObjEnt As Entity = ObjId.GetObject(OpenMode.ForRead)
                If SupExtEntity.HasText(ObjEnt) Then
                    Dim PntY, PntX As String, ObjTxt As String
                    ' Each key is Y then X as fixed-width text, so string order equals position
                    ' order. Top rows come first because 999999999 - Y shrinks as Y grows, and X
                    ' ascends. For example, Y=100 gives "0999999899.0" and Y=50 gives
                    ' "0999999949.0". The order only holds while both results stay between 0 and
                    ' 9999999999.9. A negative result also puts an extra "-" into the key used by
                    ' Split below.
                    PntY = SupGenDouble.Subtract(999999999.0, ObjEnt.GeometricExtents.MinPoint.Y).ToString("0000000000.0")
                    PntX = SupGenDouble.Add(999999999.0, ObjEnt.GeometricExtents.MinPoint.X).ToString("0000000000.0")
                    Dim LocVal As String = PntY + "-" + PntX
                    ObjTxt = SupExtEntity.GetText(ObjEnt, False)
                    ' Two texts whose lower-left corners round to the same 0.1 position give the
                    ' same key, and Add throws.
                    LocFrl.Add(LocVal, ObjTxt)
                End If
            Next

            'DATAGRIDVIEW
            AggDta = New Windows.Forms.DataGridView
            AggDta.AllowUserToAddRows = False
            AggDta.ColumnHeadersVisible = False
            Dim RowNrw As Integer = -1
            Dim ColNrw As Integer = -1
            Dim PrvLvl As String = ""
            For Each ObjLoc As KeyValuePair(Of String, String) In LocFrl
                Dim ValFrl As List(Of String)
                ValFrl = New List(Of String)(ObjLoc.Key.Split("-"c))
                ' A new row starts whenever the Y part differs from the previous key, so texts
                ' share a row only if their bottoms match to 0.1. Cells fill left to right in X
                ' order and are not aligned to columns across rows.
                If ValFrl(0) = PrvLvl Then
                    ColNrw = ColNrw + 1
                    If ColNrw > AggDta.Columns.Count - 1 Then
                        AggDta.Columns.Add("_" + ColNrw.ToString, "")
                    End If
                Else
                    RowNrw = RowNrw + 1
                    ColNrw = 0
                    If AggDta.Columns.Count = 0 Then AggDta.Columns.Add("_" + ColNrw.ToString, "")
                    AggDta.Rows.Add(1)
                End If
                AggDta.Item(ColNrw, RowNrw).Value = ObjLoc.Value
                PrvLvl = ValFrl(0)
            Next
        End If

        'OUTPUT: DATAGRIDVIEW
        Array2Table = AggDta
    End Function
    Private Sub AddCellText(ByVal WrkTXT As SortedDictionary(Of Double, String), ByVal TxtDst As Double, ByVal TxtStr As String)
        If WrkTXT.ContainsKey(TxtDst) Then
            WrkTXT.Item(TxtDst) = WrkTXT.Item(TxtDst) & vbCrLf & TxtStr
        Else
            WrkTXT.Add(TxtDst, TxtStr)
        End If
    End Sub
    '@------------------------------------------------------------------
    '@
    '@ <PURPOSE>
    '@   Returns the clusters of objects
    '@ <ARGUMENTS>
    '@   OidLst: The list of objectid's to scan
    '@   OfsScl:	Inflation factor for cluster recognition; default=0.6
    '@ <RETURNS>
    '@   the clusters of labels as lists of objectid's
    '@ <VERSION>
    '@   19.0.3.0  [2016.04.04]
    '@------------------------------------------------------------------
    '@
    Public Function MultipleClusters(ByVal OidLst As List(Of ObjectId), Optional ByVal OfsScl As Double = 0.6) As List(Of List(Of ObjectId))
        Dim CldLst As New List(Of List(Of ObjectId))
        ' An empty OidLst returns an empty list.
        If OidLst.Count > 0 Then
            'STEP: COLLECTION QUADRANGLES
            Dim QadDir As New Dictionary(Of ObjectId, Quadrangle)
            Dim SclLst As New List(Of Double)
            For Each ObjOid As ObjectId In OidLst
                Dim ObjEnt As Entity = ObjOid.GetObject(OpenMode.ForRead)
                Dim TxtQad As New List(Of Point3d)
                If TypeOf (ObjEnt) Is MText Then
                    Dim MtxObj As MText = CType(ObjEnt, MText)
                    SclLst.Add(MtxObj.TextHeight)
                    TxtQad = Boundary(MtxObj)
                ElseIf TypeOf (ObjEnt) Is DBText Then
                    Dim TxtObj As DBText = CType(ObjEnt, DBText)
                    SclLst.Add(TxtObj.Height)
                    TxtQad = Boundary(TxtObj)
                End If
                ' An entity that is neither MText nor DBText gets a Quadrangle from an empty point
                ' list and adds no height to the average.
                QadDir.Add(ObjOid, New Quadrangle(TxtQad))
            Next

            'STEP: ITERATE
            Dim CldOff As Double = SupGenDouble.Average(SclLst) * OfsScl
            Dim CldFnd As Boolean = False
            Dim OidVry As New List(Of ObjectId)(OidLst.ToArray)
            ' Each pass takes the first remaining id, grows a cluster from it, and then removes
            ' the whole cluster from OidVry. Every pass removes at least that first id, so the
            ' outer loop ends.
            Do While Not CldFnd
                'STEP: COMPARE
                Dim CldTmp As New List(Of ObjectId)(SupExtObjectId.ToList(OidVry(0)))
                Dim CldTar As New List(Of ObjectId)(SupExtObjectId.ToList(OidVry(0)))
                Dim CldVfd As New List(Of ObjectId)
                Dim CldCmp As Boolean = False
                ' This is a flood fill. CldTar is the frontier still to be tested, CldVfd holds
                ' the members already tested, and CldTmp is the growing cluster. It stops when the
                ' frontier is empty.
                Do While Not CldCmp
                    Dim CldAdp As New List(Of ObjectId)
                    For Each CldOne As ObjectId In CldTar
                        'STEP: GET INFLATED RECTANGLE
                        Dim CurCnr As New List(Of TypedValue)
                        Dim GetQad As Quadrangle = QadDir.Item(CldOne)

                        'STEP: GET BOTTOMLFT POINT OF OTHER OBJECT
                        Dim CldPtb As List(Of Point3d) = GetQad.Points
                        ' Each corner is moved CldOff along the line through its partner corner,
                        ' for the pairs 0-1 and 2-3 only. The box grows across the text lines, not
                        ' along them. The grown box of the current member is tested against the
                        ' plain boxes of the others.
                        Dim Pnt1 As Point3d = SupGenMath.PntPolar(CldPtb.Item(0), SupGenMath.Azimuth(CldPtb.Item(1), CldPtb.Item(0)), CldOff, Double.MinValue)
                        Dim Pnt2 As Point3d = SupGenMath.PntPolar(CldPtb.Item(1), SupGenMath.Azimuth(CldPtb.Item(0), CldPtb.Item(1)), CldOff, Double.MinValue)
                        Dim Pnt3 As Point3d = SupGenMath.PntPolar(CldPtb.Item(2), SupGenMath.Azimuth(CldPtb.Item(3), CldPtb.Item(2)), CldOff, Double.MinValue)
                        Dim Pnt4 As Point3d = SupGenMath.PntPolar(CldPtb.Item(3), SupGenMath.Azimuth(CldPtb.Item(2), CldPtb.Item(3)), CldOff, Double.MinValue)
                        Dim LftPtb As New Quadrangle(Pnt1, Pnt2, Pnt3, Pnt4)

                        'STEP: SELECT 
                        For Each TxtOid As ObjectId In OidVry
                            If Not (TxtOid.Equals(CldOne)) Then
                                Dim RgtPtb As Quadrangle = QadDir.Item(TxtOid)
                                If LftPtb.Intersects(RgtPtb) Then CldAdp.Add(TxtOid)
                            End If
                        Next
                        CldVfd.Add(CldOne)
                    Next

                    'STEP: IF FOUND ADD TEXTS
                    For Each CldAfn As ObjectId In CldAdp
                        If Not (CldVfd.Contains(CldAfn)) Then
                            SupExtObjectId.CheckAdd(CldTmp, CldAfn)
                            SupExtObjectId.CheckAdd(CldTar, CldAfn)
                        End If
                    Next

                    'STEP: REMOVE COMPARISONS
                    For Each CldRfd As ObjectId In CldVfd
                        CldTar.Remove(CldRfd)
                    Next

                    'STEP: FINISHED
                    CldCmp = CldTar.Count = 0
                Loop

                'STEP: SORT ON HEIGHT
                Dim CldSrt As New SortedDictionary(Of Double, List(Of ObjectId))
                For Each CldSrd As ObjectId In CldTmp
                    Dim CurQad As Quadrangle = QadDir.Item(CldSrd)
                    Dim CurCen As Point3d = CurQad.Centroid
                    ' The cluster is keyed by centroid Y, so members with exactly equal
                    ' centroid Y share one entry.
                    If Not CldSrt.ContainsKey(CurCen.Y) Then CldSrt.Add(CurCen.Y, New List(Of ObjectId))
                    CldSrt.Item(CurCen.Y).Add(CldSrd)
                Next
                Dim CldRdy As New List(Of ObjectId)
                For Each CldSet As KeyValuePair(Of Double, List(Of ObjectId)) In CldSrt
                    CldRdy.AddRange(CldSet.Value)
                Next

                'REVERSE SO IT MATCHES WITH THE COLLECTION NOW ADDEN AT BOTTOM
                CldRdy.Reverse()

                CldLst.Add(CldRdy)

                'STEP: FINISHED
                For Each CldSwp As ObjectId In CldTmp
                    OidVry.Remove(CldSwp)
                Next
                CldFnd = OidVry.Count = 0
            Loop
        End If

        'OUTPUT: RESULT
        MultipleClusters = CldLst
    End Function

End Module
