' Reads and edits drawing data in the active AutoCAD document: it converts numeric color codes to
' colors and text, lists and reloads raster image definitions, creates or queries layers and
' linetypes, and lists table styles. Most methods open the active document's database, start their
' own transaction and read symbol tables or dictionaries. Methods that change data commit before
' the Using block ends, while read-only ones let disposal end the transaction without a commit.
' The two methods that take a database and transaction work inside the caller's transaction, so
' the caller must commit for new layers to persist.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports ToolPac.SupExtEditor
Imports ToolPac.SupExtStrings
Partial Module GenOther

#Region "Colors and linetypes"
    ' group Colors and linetypes 

    ' Converts a 24-bit “True Color” color code to a System color.
    ''' <summary>
    ''' Converts a 24-bit “True Color” color code to a System color.
    ''' </summary>
    ''' <param name="ColNum"></param>
    ''' <returns></returns>
    Public Function Value2System(ByVal ColNum As Long) As System.Drawing.Color
        ' The default Color is only a placeholder; every branch below assigns the result.
        Value2System = New System.Drawing.Color
        If ColNum = 0 Then
            ' Zero maps to ACI 7, and 256 maps to ACI 256 (ByLayer). A negative value from -1 to
            ' -255 is read as an ACI index, so -5 gives ACI 5.
            Value2System = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 7).ColorValue
        ElseIf ColNum = 0 Then
            Value2System = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 0).ColorValue
        ElseIf ColNum = 256 Then
            Value2System = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 256).ColorValue
        ElseIf ColNum > -256 And ColNum < 0 Then
            Value2System = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, Math.Abs(ColNum)).ColorValue
        Else
            ' Any other value, including positive values from 1 to 255, is taken as packed bytes
            ' with the lowest byte first.
            Dim byt1, byt2, byt3 As Byte
            ' Taking the absolute value keeps every Mod result in 0..255, so each result fits in a
            ' Byte. Bits above the third byte are dropped by the final Mod.
            ColNum = Math.Abs(ColNum)
            byt1 = ColNum Mod 256
            ColNum = ColNum \ 256
            byt2 = ColNum Mod 256
            ColNum = ColNum \ 256
            byt3 = ColNum Mod 256
            ' The lowest byte becomes red. For example, 1056816 (hex 102030) splits into 48, 32
            ' and 16 and gives FromArgb(48, 32, 16).
            Value2System = System.Drawing.Color.FromArgb(byt1, byt2, byt3)
        End If
    End Function
    ' Converts a 24-bit “True Color” color code to a string.

    ''' <summary>
    ''' Converts a 24-bit “True Color” color code to a string.
    ''' </summary>
    ''' <param name="ColNum"></param>
    ''' <returns></returns>
    Public Function Value2String(ByVal ColNum As Long) As String
        ' Uses the same value ranges as Value2System, but returns text. Zero gives "7", 256 gives
        ' "256", and -1 to -255 give the index as digits.
        If ColNum = 0 Then
            Value2String = "7"
        ElseIf ColNum = 0 Then
            Value2String = "0"
        ElseIf ColNum = 256 Then
            Value2String = "256"
        ElseIf ColNum > -256 And ColNum < 0 Then
            ' The Long absolute value is turned into a String implicitly, so -12 gives "12".
            Value2String = Math.Abs(ColNum)
        Else
            ' Bytes are taken lowest first, as in Value2System. The variable names do not decide
            ' the output order; the order of the Format calls does.
            Dim RedVal, GrnVal, BluVal As Long
            ColNum = Math.Abs(ColNum)
            BluVal = ColNum Mod 256
            ColNum = ColNum \ 256
            GrnVal = ColNum Mod 256
            ColNum = ColNum \ 256
            RedVal = ColNum Mod 256
            ' Each byte is zero-padded to three digits, with the lowest byte first. For example,
            ' 1056816 gives "RGB:048,032,016".
            Value2String = "RGB:" & Format(BluVal, "000") & "," & Format(GrnVal, "000") & "," & Format(RedVal, "000")
        End If
    End Function
#End Region

#Region "Raster"
    ''' <summary>
    ''' List Raster Definitions
    ''' </summary>
    ''' <param name="IncXrf"></param>
    ''' <returns></returns>
    Public Function RasterListX(ByVal IncXrf As Boolean) As List(Of String)
        ' Returns the keys of the named-object image dictionary, which are the image definition
        ' names. The list is empty when the dictionary is absent or empty.
        RasterListX = New List(Of String)
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' Only reads take place here, so the transaction is disposed without a commit.
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        Using TrnAct
            ' GetImageDictionary returns a null id when the drawing has no image dictionary. That
            ' is why the null check comes before GetObject.
            Dim dictobj As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If Not dictobj.IsNull Then
                Dim objdict As DBDictionary = DirectCast(TrnAct.GetObject(dictobj, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), DBDictionary)
                If objdict.Count > 0 Then
                    For Each entry As System.Collections.DictionaryEntry In objdict
                        RasterListX.Add(entry.Key.ToString())
                    Next
                End If
            End If
        End Using
    End Function
    ''' <summary>
    ''' Raster Find File Full Name
    ''' </summary>
    ''' <param name="ImgNam"></param>
    ''' <returns></returns>
    Public Function RasterFullNameX(ByVal ImgNam As String) As String
        ' Returns an empty string when no definition name matches.
        RasterFullNameX = ""
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        Using TrnAct
            Dim dictobj As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If Not dictobj.IsNull Then
                Dim objdict As DBDictionary = DirectCast(TrnAct.GetObject(dictobj, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), DBDictionary)
                If objdict.Count > 0 Then
                    For Each entry As System.Collections.DictionaryEntry In objdict
                        ' The ToUpper comparison makes the name match case-insensitive, and the
                        ' loop stops at the first match.
                        If entry.Key.ToString.ToUpper = ImgNam.ToUpper Then
                            ' Returns SourceFileName, which is the path as stored in the
                            ' definition and may not be fully resolved.
                            RasterFullNameX = DirectCast(TrnAct.GetObject(CType(entry.Value, ObjectId), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), RasterImageDef).SourceFileName
                            Exit For
                        End If
                    Next
                End If
            End If
        End Using
    End Function
    ''' <summary>
    ''' Raster Reload
    ''' </summary>
    ''' <param name="FilNam"></param>
    Public Sub RasterReloadX(ByVal FilNam As String)
        ' Unlike RasterFullNameX, this method matches on the stored source path, not the
        ' dictionary key. It compares case-insensitively and acts only on the first match.
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        Using TrnAct
            Dim dictobj As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If Not dictobj.IsNull Then
                Dim objdict As DBDictionary = DirectCast(TrnAct.GetObject(dictobj, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), DBDictionary)
                If objdict.Count > 0 Then
                    For Each entry As System.Collections.DictionaryEntry In objdict
                        ' Each definition is opened for write while the loop scans, because the
                        ' matching one is changed in place.
                        Dim imagedef As RasterImageDef = DirectCast(TrnAct.GetObject(CType(entry.Value, ObjectId), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), RasterImageDef)
                        If imagedef.SourceFileName.ToUpper = FilNam.ToUpper Then
                            ' Unloading and then loading re-reads the image file. UpdateEntities
                            ' then refreshes the image entities that reference this definition so
                            ' they show the new content.
                            imagedef.Unload(False)
                            imagedef.Load()
                            imagedef.UpdateEntities()
                            Exit For
                        End If
                    Next
                End If
            End If
            ' The commit is what keeps the reload; without it, disposal would roll the changes
            ' back.
            TrnAct.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Raster Unload
    ''' </summary>
    ''' <param name="FilNam"></param>
    Public Sub RasterUnloadX(ByVal FilNam As String)
        ' Uses the same source-path matching as RasterReloadX, but only unloads the image, leaving
        ' the definition in the drawing.
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        Using TrnAct
            Dim dictobj As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If Not dictobj.IsNull Then
                Dim objdict As DBDictionary = DirectCast(TrnAct.GetObject(dictobj, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), DBDictionary)
                If objdict.Count > 0 Then
                    For Each entry As System.Collections.DictionaryEntry In objdict
                        Dim imagedef As RasterImageDef = DirectCast(TrnAct.GetObject(CType(entry.Value, ObjectId), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), RasterImageDef)
                        If imagedef.SourceFileName.ToUpper = FilNam.ToUpper Then
                            imagedef.Unload(False)
                            Exit For
                        End If
                    Next
                End If
            End If
            ' The commit keeps the unloaded state.
            TrnAct.Commit()
        End Using
    End Sub
#End Region

#Region "Layer"
    ' group Layer

    ''' <summary>
    ''' Layer Check Add. Return Name
    ''' </summary>
    ''' <param name="LayNam">Name of layer</param>
    ''' <returns></returns>
    Public Function LayerCheckAddX(ByVal LayNam As String) As String
        ' Returns the name of layer "0" when the name is Nothing or fails IsValid. In those cases
        ' no transaction is started.
        LayerCheckAddX = "0"
        If LayNam IsNot Nothing Then
            If IsValid(LayNam) = True Then
                Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
                Using TrnAct
                    ' The layer table is opened for write before the check, so a new record can be
                    ' added in the same pass.
                    Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForWrite)
                    If LayTab.Has(LayNam) Then
                        ' An existing layer returns the name exactly as passed in, not the stored
                        ' spelling, because Has matches regardless of case.
                        LayerCheckAddX = LayNam
                    Else
                        ' The new layer takes default properties; only its name is set.
                        Using LayRcd As New LayerTableRecord
                            LayRcd.Name = LayNam
                            LayTab.Add(LayRcd)
                            TrnAct.AddNewlyCreatedDBObject(LayRcd, True)
                        End Using
                        LayerCheckAddX = LayNam
                    End If
                    ' The commit is needed so the newly added layer persists.
                    TrnAct.Commit()
                End Using
            End If
        End If
    End Function ' Layer Check Add

    ''' <summary>
    ''' Layer Check Add
    ''' </summary>
    ''' <param name="DatBas">Working database</param>
    ''' <param name="TrnAct">Transaction number</param>
    ''' <param name="LayNam">Name of layer</param>
    ''' <returns></returns>
    Public Function LayerCheckOidX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal LayNam As String) As ObjectId
        ' Works inside the caller's database and transaction and never commits. It returns layer
        ' zero's id when the name is Nothing, invalid, or when an AutoCAD exception is swallowed.
        LayerCheckOidX = DatBas.LayerZero
        If LayNam IsNot Nothing Then
            If IsValid(LayNam) Then
                ' The table is first opened for read, and is only upgraded to write when a layer
                ' must be added.
                Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
                If LayTab.Has(LayNam) Then
                    Try
                        LayerCheckOidX = DirectCast(LayTab(LayNam).GetObject(OpenMode.ForRead), LayerTableRecord).ObjectId
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                Else
                    Try
                        Using LayRcd As New LayerTableRecord
                            LayRcd.Name = LayNam
                            ' UpgradeOpen is required before Add, because the table was opened for
                            ' read.
                            LayTab.UpgradeOpen()
                            LayTab.Add(LayRcd)
                            TrnAct.AddNewlyCreatedDBObject(LayRcd, True)
                            ' The id is valid once the record has been added to the table. The
                            ' caller must commit its transaction for the layer to remain.
                            LayerCheckOidX = LayRcd.ObjectId
                        End Using
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                End If
            End If
        End If
    End Function ' Layer Check Add OID

    ''' <summary>
    ''' Layer Exists ?
    ''' </summary>
    ''' <param name="LayNam">Layer name</param>
    ''' <returns></returns>
    Public Function LayerExistsX(ByVal LayNam As String) As Boolean
        ' Returns True only when the layer table contains the name; the lookup ignores case. The
        ' transaction is read-only and ends without a commit.
        LayerExistsX = False
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        Using TrnAct
            Using LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
                If LayTab.Has(LayNam) Then LayerExistsX = True
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Return layer attributes
    ''' </summary>
    ''' <param name="LayNam">Name of Layer</param>
    ''' <param name="LayDat"></param>
    ''' <returns></returns>
    Public Function LayerGetX(ByVal LayNam As String, ByRef LayDat As GenTypeDef.DsLayerX) As Boolean
        ' Fills LayDat only when the layer exists and returns True only then. Otherwise LayDat is
        ' left untouched and the function returns False.
        LayerGetX = False
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        Using TrnAct
            Dim LayTab As LayerTable = TrnAct.GetObject(DatBas.LayerTableId, OpenMode.ForRead)
            Using LayTab
                If LayTab.Has(LayNam) Then
                    Dim LayTabRcd As LayerTableRecord = DirectCast(LayTab(LayNam).GetObject(OpenMode.ForRead), LayerTableRecord)
                    Using LayTabRcd
                        ' get layer attributes
                        LayDat.Name = LayTabRcd.Name
                        LayDat.Color = Color2Value(LayTabRcd.Color)
                        LayDat.ColorName = LayTabRcd.Color.ColorNameForDisplay
                        LayDat.Description = LayTabRcd.Description.ToString
                        LayDat.IsFrozen = LayTabRcd.IsFrozen
                        LayDat.IsLocked = LayTabRcd.IsLocked
                        LayDat.IsOff = LayTabRcd.IsOff
                        LayDat.IsPlottable = LayTabRcd.IsPlottable
                        LayDat.IsUsed = LayTabRcd.IsUsed
                        LayDat.Lineweight = LayTabRcd.LineWeight
                        If LayTabRcd.Transparency.IsByAlpha = True Then
                            ' Converts alpha (0..255) to a transparency percentage. Alpha 255
                            ' gives 0, and alpha 127 gives (1 - 0.498) * 100 = 50.2, which rounds
                            ' to 50.
                            LayDat.Transparency = CInt((1 - LayTabRcd.Transparency.Alpha / 255) * 100)
                        Else
                            ' Transparency that is not set by alpha is reported as 90.
                            LayDat.Transparency = 90
                        End If
                        LayDat.PlotStyle = LayTabRcd.PlotStyleName.ToString

                        Dim LineTab As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
                        ' The layer stores only the linetype id, so the record is opened to read
                        ' its name.
                        Dim LinTypRcd As LinetypeTableRecord = DirectCast(TrnAct.GetObject(LayTabRcd.LinetypeObjectId, OpenMode.ForRead), LinetypeTableRecord)
                        LayDat.Linetype = LinTypRcd.Name
                        LayerGetX = True
                    End Using
                End If
            End Using
        End Using
    End Function ' Layer Get attributes

    ''' <summary>
    ''' Layer List
    ''' </summary>
    ''' <param name="IncXrf">Include Xref layers</param>
    ''' <returns></returns>
    Public Function LayerListX(ByVal IncXrf As Boolean) As List(Of String)
        ' Adda decides for each layer whether its name is added.
        Dim Adda As Boolean = False
        LayerListX = New List(Of String)
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
        Using TrnAct
            Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            For Each LayIdd As ObjectId In LayTab
                Using LayRcd As LayerTableRecord = TrnAct.GetObject(LayIdd, OpenMode.ForRead)
                    Adda = True
                    ' A "|" in a layer name marks a layer that depends on an external reference.
                    ' Such layers are skipped unless IncXrf is True.
                    If InStr(LayRcd.Name, "|") > 0 And IncXrf = False Then Adda = False ' Check for Xref layer
                    If Adda = True Then LayerListX.Add(LayRcd.Name)
                End Using
            Next
        End Using
    End Function ' Layer List

    ''' <summary>
    ''' Is Layer Locked
    ''' </summary>
    ''' <param name="LayNam"></param>
    ''' <returns></returns>
    Public Function LayerLockedX(ByVal LayNam As String) As Boolean
        ' Returns False both when the layer is unlocked and when no layer has that name.
        LayerLockedX = False
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
        Using TrnAct
            Using LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
                If LayTab.Has(LayNam) Then
                    Using LayRcd As LayerTableRecord = TrnAct.GetObject(LayTab(LayNam), OpenMode.ForRead)
                        LayerLockedX = LayRcd.IsLocked
                    End Using
                End If
            End Using
        End Using
    End Function ' Check if Layer Locked
#End Region

#Region "Linetype"
    ' group Linetype

    ''' <summary>
    ''' Linetype add (for continuous text)
    ''' </summary>
    ''' <param name="TxtStr">Text to add</param>
    ''' <param name="StyNam">text to add</param>
    ''' <returns></returns>
    Public Function LtypeAddTextX(ByVal TxtStr As String, Optional ByVal StyNam As String = "Standard") As Boolean

        ' Builds a two-element pattern: a 3.0-unit dash that carries the text, then a gap scaled
        ' to the text length. The linetype takes the text itself as its name and comment.
        LtypeAddTextX = False
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
                Using LinTab As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForWrite)
                    Dim LinRcd As New LinetypeTableRecord
                    LinRcd.Name = TxtStr
                    LinRcd.Comments = TxtStr
                    LinRcd.NumDashes = 2
                    LinRcd.SetDashLengthAt(0, 3.0)
                    ' A negative length marks a gap. For example, "GAS" (3 characters) gives a gap
                    ' of -0.555.
                    LinRcd.SetDashLengthAt(1, -0.185 * TxtStr.Length)
                    LinRcd.SetTextAt(0, TxtStr)
                    ' The text is drawn at 1/8 scale in the given text style and offset by (0.1,
                    ' -1/32) from the dash start.
                    LinRcd.SetShapeScaleAt(0, 1.0 / 8.0)
                    Dim TxtStyId As ObjectId = DatBas.TextStyleTableId
                    Using txtstyTab As TextStyleTable = TxtStyId.GetObject(OpenMode.ForRead)
                        ' The indexer looks up StyNam, which is "Standard" by default, in the text
                        ' style table.
                        Using txtstyRcd As TextStyleTableRecord = txtstyTab(StyNam).GetObject(OpenMode.ForRead)
                            LinRcd.SetShapeStyleAt(0, txtstyRcd.ObjectId)
                            LinRcd.SetShapeOffsetAt(0, New Vector2d(0.1, -1 / 32))
                            ' The pattern length equals the sum of the absolute dash lengths. For
                            ' "GAS" that is 3.0 + 0.555 = 3.555.
                            LinRcd.PatternLength = 3.0 + 0.185 * TxtStr.Length
                            LinTab.Add(LinRcd)
                            TrnAct.AddNewlyCreatedDBObject(LinRcd, True)
                        End Using
                    End Using
                    ' True is set once the record has been added. The Commit that follows is what
                    ' keeps the new linetype.
                    LtypeAddTextX = True
                End Using

                TrnAct.Commit()
            End Using

    End Function ' Linetype add (for continuous text)

    ''' <summary>
    ''' Linetype Get OID
    ''' </summary>
    ''' <param name="DatBas">Working database</param>
    ''' <param name="TrnAct">Transaction number</param>
    ''' <param name="LtpNam">Linetype name</param>
    ''' <returns></returns>
    Public Function LtypeCheckOidX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal LtpNam As String) As ObjectId
        ' Defaults to the Continuous linetype id, which is returned for a Nothing or invalid name,
        ' an unfound linetype, or a caught exception.
        LtypeCheckOidX = SymbolUtilityServices.GetLinetypeContinuousId(DatBas)
        If LtpNam IsNot Nothing Then
            If IsValid(LtpNam) Then
                Try
                    Dim LtyTab As LinetypeTable = TrnAct.GetObject(DatBas.LinetypeTableId, OpenMode.ForRead, False)

                    ' A linetype that is missing is loaded from ACAD.LIN into the caller's
                    ' database. The table is then checked again, because the file may not define
                    ' the name.
                    If LtyTab.Has(LtpNam) = False Then DatBas.LoadLineTypeFile(LtpNam, "ACAD.LIN")

                    If LtyTab.Has(LtpNam) Then
                        LtypeCheckOidX = DirectCast(LtyTab(LtpNam).GetObject(OpenMode.ForRead), LinetypeTableRecord).ObjectId
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' AutoCAD exceptions are echoed to the editor instead of being raised, and the
                    ' Continuous id is returned.
                    EchoString(ActEdt, ex.ToString, True)
                End Try
            End If
        End If
    End Function ' Linetype Get OID

    ''' <summary>
    ''' Linetype List
    ''' </summary>
    ''' <param name="IncXrf">Include Xref linetypes</param>
    ''' <returns></returns>
    Public Function LtypeListX(ByVal IncXrf As Boolean) As List(Of String)
        LtypeListX = New List(Of String)
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
                Using LyTips As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
                    For Each LypLnk As ObjectId In LyTips
                        ' The record is opened with openErased set to True, so erased records can
                        ' be read. They are then skipped by the IsErased test.
                        Dim Lyprc As LinetypeTableRecord = TrnAct.GetObject(LypLnk, OpenMode.ForRead, True)
                        If Lyprc.IsErased = False Then
                            Dim Adda As Boolean = True
                            ' Xref-dependent linetypes, whose names contain "|", are left out
                            ' unless IncXrf is True.
                            If InStr(Lyprc.Name, "|") > 0 And IncXrf = False Then Adda = False ' Check for Xref linetype
                            If Adda = True Then LtypeListX.Add(Lyprc.Name)
                        End If
                    Next
                End Using
            End Using

    End Function ' List Linetypes
#End Region

#Region "Other"
    ''' <summary>
    ''' Lists the Name property of each table style in the table style dictionary, opening every
    ''' entry inside one read-only transaction.
    ''' </summary>
    Public Function TableStyleListX(ByVal IncXrf As Boolean) As List(Of String)
        TableStyleListX = New List(Of String)
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
                Dim objdict As DBDictionary = DirectCast(TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead), DBDictionary)
                For Each entry As System.Collections.DictionaryEntry In objdict
                    ' Each dictionary value is an ObjectId, which is opened and cast to TableStyle
                    ' to read its name.
                    Dim trab As Autodesk.AutoCAD.DatabaseServices.TableStyle = DirectCast(TrnAct.GetObject(CType(entry.Value, ObjectId), OpenMode.ForRead), TableStyle)
                    TableStyleListX.Add(trab.Name)
                Next
            End Using
    End Function
#End Region

End Module
