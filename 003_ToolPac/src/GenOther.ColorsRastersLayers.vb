' Color helpers turn a Long code into an AutoCAD color, a System.Drawing color or display text,
' and all three split it the same way: 0, 256 and -1..-255 are palette cases, and every other
' value is split into three bytes. Raster helpers walk the drawing's image dictionary in a short
' transaction to list definitions, resolve a name to its source file, or unload and reload one by
' file path. Layer and linetype helpers either open their own transaction on the active document
' or, for the ...OidX variants, work inside the caller's transaction and leave committing to the
' caller.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Module GenOther
    ' Language     : Visual Basic
    ' Title        : GenOther
    ' Rev.Date     : 08.03.2013
    ' Description  : General routine collection
#Region "XMISC"
    '*-------- Colors
    '       Name              Description
    '       Color2Value       Wert = Color2Value(Color Col)               Autodesk.AutoCAD.Colors.Color -> Long
    '       Value2Color       Color = Value2Color(Long ColNum)            Long -> Autodesk.AutoCAD.Colors.Color
    '       Value2System      System.Drawing.Color = Value2System(ColNum) Long -> System.Drawing.Color
    '       Value2String      Value2string(ColNum)                        Long -> String

    Public Function Value2Color(ColNum As Long) As Autodesk.AutoCAD.Colors.Color
        ' The New Color() assigned here is only a placeholder; every path below returns or
        ' reassigns the result.
        Value2Color = New Autodesk.AutoCAD.Colors.Color()
        ' Zero yields ByBlock, so the check just below it never returns.
        If ColNum = 0 Then Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByBlock, 0)
        If ColNum = 0 Then Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 0)
        ' 256 stays a palette index; only -1..-255 are read as negated color indexes, so -7 gives
        ' index 7.
        If ColNum = 256 Then Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 256)
        If ColNum > -256 And ColNum < 0 Then Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(Math.Abs(ColNum)))
        ' Positive values, including 1..255, and values of -256 or lower reach the byte split.
        ' Bits above the third byte are dropped by the last Mod.
        ColNum = Math.Abs(ColNum)
        Dim B As Byte = CByte(ColNum Mod 256) : ColNum = ColNum \ 256
        Dim G As Byte = CByte(ColNum Mod 256) : ColNum = ColNum \ 256
        Dim R As Byte = CByte(ColNum Mod 256)
        ' The lowest byte (B) goes in FromRgb's red slot and the highest (R) in its blue slot.
        ' Example: 66051 = 1*65536 + 2*256 + 3 gives B=3, G=2, R=1, so FromRgb(3, 2, 1).
        Value2Color = Autodesk.AutoCAD.Colors.Color.FromRgb(B, G, R)
    End Function
    Public Function Value2System(ColNum As Long) As System.Drawing.Color
        Value2System = New System.Drawing.Color()
        ' Zero maps to palette color 7 here, not ByBlock as in Value2Color, so the two functions
        ' disagree for 0.
        If ColNum = 0 Then Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 7).ColorValue
        If ColNum = 0 Then Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 0).ColorValue
        ' 256 and -1..-255 take the system color that AutoCAD reports for that palette index.
        If ColNum = 256 Then Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 256).ColorValue
        If ColNum > -256 And ColNum < 0 Then Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(Math.Abs(ColNum))).ColorValue
        ColNum = Math.Abs(ColNum)
        Dim B As Byte = CByte(ColNum Mod 256) : ColNum = ColNum \ 256
        Dim G As Byte = CByte(ColNum Mod 256) : ColNum = ColNum \ 256
        Dim R As Byte = CByte(ColNum Mod 256)
        ' The three-argument FromArgb takes red, green, blue with full alpha, so the byte order
        ' matches Value2Color: 66051 becomes (3, 2, 1).
        Value2System = System.Drawing.Color.FromArgb(B, G, R)
    End Function
    Public Function Value2String(ColNum As Long) As String

        ' Zero is shown as palette number 7, matching Value2System.
        If ColNum = 0 Then Return CStr(7)
        If ColNum = 0 Then Return CStr(0)
        If ColNum = 256 Then Return CStr(256)

        ' Negative palette codes are shown as plain index numbers, e.g. -30 gives "30".
        If ColNum > -256 And ColNum < 0 Then Return CStr(Math.Abs(ColNum))
        ColNum = Math.Abs(ColNum)
        Dim B As Byte = CByte(ColNum Mod 256) : ColNum = ColNum \ 256
        Dim G As Byte = CByte(ColNum Mod 256) : ColNum = ColNum \ 256
        Dim R As Byte = CByte(ColNum Mod 256)
        ' Each byte is padded to three digits, lowest byte first. Example: 66051 gives
        ' "RGB:003,002,001" and -300 (abs 300 = 1*256 + 44) gives "RGB:044,001,000".
        Return "RGB:" & Format(B, "000") & "," & Format(G, "000") & "," & Format(R, "000")

    End Function

    '*---------- Raster
    '       Name              Description
    '       RasterListX       LisX = RasterListX(fXrf)        UP -> Liste der Ref.Namen von externe Bild
    '       RasterFullnameX   Full = RasterFullnameX(ImgNam)  Image Kurzname -> Ref.Name
    '       RasterReloadX     RasterReloadX(FilePath)         Update Rasterbild File + Entities
    '       RasterUnloadX     RasterUnloadX(FilePath)         Unload Rasterbild File

    Public Function RasterListX(IncXrf As Boolean) As List(Of String)
        ' The list stays empty when the drawing has no image dictionary or the dictionary has no
        ' entries.
        RasterListX = New List(Of String) ' neue Liste der Namen
        Dim DatBas As Database = DocumentManager.MdiActiveDocument.Database
        ' The transaction only reads, so it is disposed without Commit.
        Using Trans As Transaction = DatBas.TransactionManager.StartTransaction
            Dim DicId As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If DicId.IsNull = False Then
                Dim Objekt As DBDictionary = Trans.GetObject(DicId, OpenMode.ForRead)
                If Objekt.Count > 0 Then
                    For Each oDictionaryEntry As System.Collections.DictionaryEntry In Objekt
                        ' Dictionary keys are the image names, not file paths; RasterFullNameX
                        ' turns a key into its path.
                        RasterListX.Add(oDictionaryEntry.Key.ToString)
                    Next
                End If
            End If
        End Using

    End Function

    Public Function RasterFullNameX(ImgNam As String) As String
        ' The empty string is returned when there is no dictionary or no key matches.
        RasterFullNameX = "" 'Leerstring wenn nix gefunden
        Dim DatBas As Database = DocumentManager.MdiActiveDocument.Database
        Using Trans As Transaction = DatBas.TransactionManager.StartTransaction
            Dim DicId As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If DicId.IsNull = False Then
                Dim Objekt As DBDictionary = Trans.GetObject(DicId, OpenMode.ForRead)
                If Objekt.Count > 0 Then
                    For Each oDictionaryEntry As System.Collections.DictionaryEntry In Objekt
                        ' Keys are compared upper-cased, so "Plan" matches "PLAN"; the first match
                        ' wins.
                        If oDictionaryEntry.Key.ToString.ToUpper = ImgNam.ToUpper Then
                            Dim RasObj As RasterImageDef = Trans.GetObject(oDictionaryEntry.Value, OpenMode.ForRead)
                            ' Returning from inside the Using still disposes the read-only
                            ' transaction.
                            Return RasObj.SourceFileName
                        End If
                    Next
                End If
            End If
        End Using
    End Function

    Public Sub RasterReloadX(FilNam As String)
        ' Update File + Entities
        Dim DatBas As Database = DocumentManager.MdiActiveDocument.Database
        ' Unlike the list functions, this transaction writes, so it must end with Commit.
        Using Trans As Transaction = DatBas.TransactionManager.StartTransaction
            Dim DicId As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If DicId.IsNull = False Then
                Dim Objekt As DBDictionary = Trans.GetObject(DicId, OpenMode.ForRead)
                If Objekt.Count > 0 Then
                    For Each oDictionaryEntry As System.Collections.DictionaryEntry In Objekt
                        ' Each definition is opened for write before its path is tested, because
                        ' the matching one is unloaded and reloaded in place.
                        Dim RasObj As RasterImageDef = Trans.GetObject(oDictionaryEntry.Value, OpenMode.ForWrite)
                        ' The path test ignores case but not spelling, so the path must match
                        ' SourceFileName exactly apart from case, for example the text returned by
                        ' RasterFullNameX.
                        If RasObj.SourceFileName.ToUpper = FilNam.ToUpper Then
                            RasObj.Unload(False)
                            RasObj.Load()
                            ' UpdateEntities after Load lets the images that use this definition
                            ' show the reloaded file.
                            RasObj.UpdateEntities()
                            ' Only the first definition with this path is refreshed.
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Commit runs even when nothing matched, which then just closes the unchanged objects.
            Trans.Commit()
        End Using
    End Sub

    Public Sub RasterUnloadX(FilNam As String)
        Dim DatBas As Database = DocumentManager.MdiActiveDocument.Database
        Using Trans As Transaction = DatBas.TransactionManager.StartTransaction
            Dim DicId As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If DicId.IsNull = False Then
                Dim Objekt As DBDictionary = Trans.GetObject(DicId, OpenMode.ForRead)
                If Objekt.Count > 0 Then
                    For Each oDictionaryEntry As System.Collections.DictionaryEntry In Objekt
                        Dim RasObj As RasterImageDef = Trans.GetObject(oDictionaryEntry.Value, OpenMode.ForWrite)
                        If RasObj.SourceFileName.ToUpper = FilNam.ToUpper Then
                            ' Only the first definition with this path is unloaded; it stays in
                            ' the dictionary.
                            RasObj.Unload(False)
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Commit keeps the unloaded state; without it the unload would be rolled back on
            ' dispose.
            Trans.Commit()
        End Using
    End Sub


    '*---------- Layers
    '       Name              Description
    '       LayerCheckAddX    Lay = LayerCheckAddX(LayNam)           UP -> Lay als String
    '       LayerCheckOidX    Oid = LayerCheckOidX(DatBas,Trans,Lay) -> Lay Oid

    '       LayerGetX         bOk = LayerGetX(LayNam,ByRef LayDat)   UP -> LayDat
    '       LayerExistsX      bOk = LayerExistsX(LayNam)             UP -> bOk
    '       LayerListX        LisX = LayerListX(IncXrf)              UP -> Liste der Layernamen
    '       LayerLockedX      LocX = LayerLockedX(LayNam)            UP -> bOk

    Public Function LayerCheckAddX(LayNam As String) As String
        ' "0" is returned for a missing or invalid name, so callers always get a usable layer
        ' name.
        LayerCheckAddX = "0"
        If LayNam Is Nothing Then Exit Function
        If SupExtStrings.IsValid(LayNam) = False Then Exit Function
        Dim LocDb As Database = DocumentManager.MdiActiveDocument.Database
        Using LocTr As Transaction = LocDb.TransactionManager.StartTransaction
            ' ObjectId.GetObject opens through the database's top transaction, here LocTr.
            Dim LayTab As LayerTable = LocDb.LayerTableId.GetObject(OpenMode.ForWrite)
            If LayTab.Has(LayNam) = True Then
                ' An existing layer is left unchanged and the name is returned as passed.
                LayerCheckAddX = LayNam
            Else
                Dim NewLay As New LayerTableRecord
                Using NewLay
                    NewLay.Name = LayNam
                    LayTab.Add(NewLay)
                    ' The new record must be registered with the transaction before Commit so it
                    ' is kept in the database.
                    LocTr.AddNewlyCreatedDBObject(NewLay, True)
                End Using
                LayerCheckAddX = LayNam
            End If
            ' Commit runs in both branches; when the layer already existed it only closes the
            ' table.
            LocTr.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Works inside the caller's transaction and never commits; TrnAct should be the database's top
    ''' transaction because GetObject below opens through it.
    ''' </summary>
    Public Function LayerCheckOidX(ByRef DatBas As Database, ByRef TrnAct As Transaction, LayNam As String) As ObjectId
        ' Layer 0 is the fallback for a missing or invalid name and for any AutoCAD exception
        ' caught below.
        LayerCheckOidX = DatBas.LayerZero
        If LayNam Is Nothing Then Exit Function
        If SupExtStrings.IsValid(LayNam) = False Then Exit Function
        Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
        If LayTab.Has(LayNam) = True Then
            Try
                ' An AutoCAD exception here is swallowed and the layer 0 default is returned.
                Dim LayRec As LayerTableRecord = LayTab.Item(LayNam).GetObject(OpenMode.ForRead)
                Return LayRec.ObjectId
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
        Else
            Try
                Dim NewLay As New LayerTableRecord
                Using NewLay
                    NewLay.Name = LayNam
                    ' The table is opened for read and upgraded to write only when a layer must be
                    ' added.
                    LayTab.UpgradeOpen()
                    LayTab.Add(NewLay)
                    TrnAct.AddNewlyCreatedDBObject(NewLay, True)
                    ' The new id is valid once the record is in the table; it becomes permanent
                    ' only when the caller commits TrnAct.
                    Return NewLay.ObjectId
                End Using
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
        End If
    End Function

    Public Function LayerExistsX(LayNam As String) As Boolean
        Dim bOk As Boolean = False
        Dim DatBas As Database = DocumentManager.MdiActiveDocument.Database

        Using DocTrs As Transaction = DatBas.TransactionManager.StartTransaction
            ' Read-only check; the transaction is disposed without Commit.
            Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
            Using LayTab
                If LayTab.Has(LayNam) Then bOk = True
            End Using
            Return bOk
        End Using
    End Function

    ''' <summary>
    ''' Returns True and fills LayDat only when the layer exists; otherwise it returns False and
    ''' LayDat keeps whatever it held.
    ''' </summary>
    Public Function LayerGetX(LayNam As String, ByRef LayDat As GenTypeDef.DsLayerX) As Boolean
        Dim bOk As Boolean = False
        Dim DatBas As Database = DocumentManager.MdiActiveDocument.Database

        Using DocTrs As Transaction = DatBas.TransactionManager.StartTransaction
            Using LayTab As LayerTable = DocTrs.GetObject(DatBas.LayerTableId, OpenMode.ForRead)
                If LayTab.Has(LayNam) Then
                    Dim LayObj As LayerTableRecord = LayTab.Item(LayNam).GetObject(OpenMode.ForRead)
                    Using LayObj
                        LayDat.Name = LayObj.Name
                        ' Color2Value turns the layer color into a number that is stored as an
                        ' Integer.
                        LayDat.Color = CType(Color2Value(LayObj.Color), Integer)
                        LayDat.ColorName = LayObj.Color.ColorNameForDisplay
                        LayDat.Description = LayObj.Description.ToString
                        LayDat.IsFrozen = LayObj.IsFrozen
                        LayDat.IsLocked = LayObj.IsLocked
                        LayDat.IsOff = LayObj.IsOff
                        LayDat.IsPlottable = LayObj.IsPlottable
                        LayDat.IsUsed = LayObj.IsUsed
                        LayDat.Lineweight = CType(LayObj.LineWeight, Integer)
                        If LayObj.Transparency.IsByAlpha Then
                            ' Alpha is stored as a transparency percent: alpha 255 gives 0, and
                            ' alpha 128 gives (1 - 128/255)*100 = 49.8, which CType rounds to 50.
                            LayDat.Transparency = CType((1 - LayObj.Transparency.Alpha / 255) * 100, Short)
                        Else
                            ' Non-alpha transparency is recorded as 90.
                            LayDat.Transparency = 90
                        End If
                        LayDat.PlotStyle = LayObj.PlotStyleName.ToString
                        Dim ltlayTab As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
                        ' The linetype record is opened by id only to read its name.
                        Dim ltlayObj As LinetypeTableRecord = DocTrs.GetObject(LayObj.LinetypeObjectId, OpenMode.ForRead)
                        LayDat.Linetype = ltlayObj.Name
                        Return True
                    End Using
                End If
            End Using
        End Using
    End Function

    Public Function LayerListX(IncXrf As Boolean) As List(Of String)
        Dim bOk As Boolean = False
        LayerListX = New List(Of String)
        Dim DatBas As Database = DocumentManager.MdiActiveDocument.Database
        Using DocTrs As Transaction = DatBas.TransactionManager.StartTransaction
            Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            ' Every layer record is visited, including layer 0 and xref-dependent layers.
            For Each LayID As ObjectId In LayTab
                Using LayRec As LayerTableRecord = DocTrs.GetObject(LayID, OpenMode.ForRead)
                    bOk = True
                    ' Names containing "|" (xref-dependent layers such as "Base|Walls") are
                    ' skipped unless IncXrf is True.
                    If InStr(LayRec.Name, "|") > 0 And IncXrf = False Then bOk = False 'exclude Xref Layers
                    If bOk Then LayerListX.Add(LayRec.Name)
                End Using
            Next
            ' List order follows the layer table's own iteration order.
            Return LayerListX
        End Using
    End Function

    Public Function LayerLockedX(LayNam As String) As Boolean
        LayerLockedX = False
        Dim DatBas As Database = DocumentManager.MdiActiveDocument.Database
        Using DocTrs As Transaction = DatBas.TransactionManager.StartTransaction
            Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            Using LayTab
                ' An unknown layer name returns False, the same as an unlocked layer.
                If LayTab.Has(LayNam) Then
                    Using LayRec As LayerTableRecord = DocTrs.GetObject(LayTab.Item(LayNam), OpenMode.ForRead)
                        Return LayRec.IsLocked
                    End Using
                End If
            End Using
        End Using
    End Function

    '*---------- Linetypes
    '       Name                Description
    '       LtypeAddTextX       bOk = LtypeAddTextX(TxtStr,StyNam)         UP -> bOk
    '       LtypeCheckOidX      Oid = LtypeCheckOidX(DatBas,Trans,Ltp)     -> Ltp Oid

    Public Function LtypeAddTextX(TxtStr As String, Optional StyNam As String = "Standard") As Boolean
        ' Returns False without changes when a linetype with this name already exists.
        LtypeAddTextX = False
        Dim oDb As Database = DocumentManager.MdiActiveDocument.Database
        Using oTr As Transaction = oDb.TransactionManager.StartTransaction
            Dim ltypeTbl As LinetypeTable = DirectCast(oDb.LinetypeTableId.GetObject(OpenMode.ForWrite), LinetypeTable)
            Using ltypeTbl
                If ltypeTbl.Has(TxtStr) Then Return False
                ' Create our new linetype table record...
                Dim ltypeRec As LinetypeTableRecord = New LinetypeTableRecord()
                ' ... give it a name and a description(anything will work)...
                ltypeRec.Name = TxtStr
                ' The text also serves as the linetype description.
                ltypeRec.Comments = TxtStr
                ' ... and specify its properties.
                ' Add 2 elements to the line:/ make 1st a dash, and 2nd a space.
                ltypeRec.NumDashes = 2
                ' For 1st Dash:
                ltypeRec.SetDashLengthAt(0, 3.0)
                ' For 2nd Dash:
                ltypeRec.SetDashLengthAt(1, -0.185 * TxtStr.Length)
                ' Add the text...
                ltypeRec.SetTextAt(0, TxtStr)
                ' ... and define the orientation:/position of the text.
                ltypeRec.SetShapeScaleAt(0, 0.125)
                ' The text style must exist; StyNam defaults to "Standard".
                Dim TxtTab As TextStyleTable = DirectCast(oDb.TextStyleTableId.GetObject(OpenMode.ForRead), TextStyleTable)
                Using TxtTab
                    Dim TxtRec As TextStyleTableRecord = DirectCast(TxtTab(StyNam).GetObject(OpenMode.ForRead), TextStyleTableRecord)
                    Using TxtRec
                        ltypeRec.SetShapeStyleAt(0, TxtRec.ObjectId)
                        ' The offset moves the text along and below the dash it is attached to.
                        ltypeRec.SetShapeOffsetAt(0, New Autodesk.AutoCAD.Geometry.Vector2d(0.1, -0.03125))
                        ' The pattern length is the sum of the absolute dash lengths set above.
                        ltypeRec.PatternLength = 3.0 + 0.185 * TxtStr.Length
                        ' Add a new line type to the line type table...
                        ltypeTbl.Add(ltypeRec)
                        oTr.AddNewlyCreatedDBObject(ltypeRec, True)
                    End Using
                End Using

                ' True is set only after the record is added; Commit below saves it.
                LtypeAddTextX = True
            End Using
            oTr.Commit()
        End Using


    End Function

    ''' <summary>
    ''' Runs in the caller's transaction and never commits, so the caller must commit if a linetype
    ''' was loaded.
    ''' </summary>
    Public Function LtypeCheckOidX(ByRef DatBas As Database, ByRef TrnAct As Transaction, LtpNam As String) As ObjectId
        ' Continuous is returned for a missing or invalid name, when loading fails, or when the
        ' name is still absent after loading.
        LtypeCheckOidX = SymbolUtilityServices.GetLinetypeContinuousId(DatBas)
        If LtpNam Is Nothing Then Exit Function
        If SupExtStrings.IsValid(LtpNam) = False Then Exit Function
        Try
            Dim TypTab As LinetypeTable = TrnAct.GetObject(DatBas.LinetypeTableId, OpenMode.ForRead, False)
            ' A missing linetype is loaded from ACAD.LIN; the second Has check shows whether the
            ' file defined it.
            If TypTab.Has(LtpNam) = False Then DatBas.LoadLineTypeFile(LtpNam, "ACAD.LIN")
            If TypTab.Has(LtpNam) Then
                Dim TypRec As LinetypeTableRecord = TypTab.Item(LtpNam).GetObject(OpenMode.ForRead)
                Return TypRec.ObjectId
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Failures are echoed to the command line, and the Continuous default is returned.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.ToString, True)
        End Try
    End Function

#End Region



End Module
