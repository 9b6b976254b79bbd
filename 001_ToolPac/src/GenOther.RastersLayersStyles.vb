' Reads and changes the raster image definitions, layers, linetypes, table styles and text styles
' of the active drawing's database. Most helpers open their own transaction on the active
' document's database and commit only when they change something. LayerCheckOidX and
' LtypeCheckOidX instead use a database and transaction passed in by the caller, and never commit
' or dispose it. Name lookups against dictionary keys or source paths compare case-insensitively
' through ToUpper, while symbol-table lookups go through Has and the table indexer. The list
' helpers treat names containing "|" as xref-dependent and drop them unless asked to include them.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime


Imports System
Imports System.Collections.Generic
Imports System.Security.Cryptography
Imports System.Speech
Imports System.Drawing



Imports BrxDb = Teigha.DatabaseServices
Imports Bricscad.Runtime
Imports Bricscad.Windows

Partial Public Module GenOther


#Region "RasterImage"

    ''' <summary>
    ''' Returns the source file path of the image definition whose dictionary key matches ImgNam
    ''' regardless of case, or "" when the drawing has no image dictionary, the dictionary is empty,
    ''' or no key matches.
    ''' </summary>
    Public Function RasterFullNameX(ByVal ImgNam As String) As String

        Dim Result As String = ""

        Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' Nothing is written here, so the transaction is left to abort on dispose instead of being
        ' committed.
        Using tr As Transaction = curDb.TransactionManager.StartTransaction()

            Dim imgDict As ObjectId =
                    RasterImageDef.GetImageDictionary(curDb)
            If Not imgDict.IsNull Then
                Dim dict As DBDictionary =
                        DirectCast(tr.GetObject(imgDict, OpenMode.ForRead),
                                   DBDictionary)
                If dict.Count > 0 Then

                    For Each entry As DictionaryEntry In dict
                        ' Both sides are upper-cased, so "Site_Photo" matches a key stored as
                        ' "SITE_PHOTO"; the first match wins.
                        If entry.Key.ToString.ToUpper = ImgNam.ToUpper Then
                            Dim rasterDef As RasterImageDef =
                                DirectCast(tr.GetObject(DirectCast(entry.Value, ObjectId),
                                            OpenMode.ForRead),
                                            RasterImageDef)
                            Result = rasterDef.SourceFileName

                            Exit For
                        End If
                    Next
                End If
            End If
        End Using

        Return Result

    End Function

    ''' <summary>
    ''' Reloads the first image definition whose source file path equals FilNam regardless of case;
    ''' the match is on the stored path, not on the dictionary key that RasterFullNameX compares
    ''' against.
    ''' </summary>
    Public Sub RasterReloadX(ByVal FilNam As String)

        Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = curDb.TransactionManager.StartTransaction()

            Dim imgDict As ObjectId =
                    RasterImageDef.GetImageDictionary(curDb)
            If Not imgDict.IsNull Then
                Dim dict As DBDictionary =
                        DirectCast(tr.GetObject(imgDict, OpenMode.ForRead),
                                   DBDictionary)
                If dict.Count > 0 Then

                    For Each entry As DictionaryEntry In dict
                        ' Definitions are opened for write as they are visited, before their path
                        ' is compared, because a match must be unloaded and reloaded.
                        Dim rasterDef As RasterImageDef =
                            DirectCast(tr.GetObject(DirectCast(entry.Value, ObjectId),
                                        OpenMode.ForWrite),
                                        RasterImageDef)

                        If rasterDef.SourceFileName.ToUpper = FilNam.ToUpper Then
                            ' Unloading first and then loading forces the file to be read again
                            ' from disk.
                            rasterDef.Unload(False)
                            rasterDef.Load()
                            ' Refreshes the image entities that reference this definition so they
                            ' show the reloaded file.
                            rasterDef.UpdateEntities()
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Without the commit, the unload and reload would be rolled back when the transaction
            ' is disposed.
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Unloads the first image definition whose source path matches FilNam regardless of case,
    ''' using the same search as RasterReloadX; when nothing matches, the commit changes nothing.
    ''' </summary>
    Public Sub RasterUnloadX(ByVal FilNam As String)

        Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = curDb.TransactionManager.StartTransaction()

            Dim imgDict As ObjectId =
                    RasterImageDef.GetImageDictionary(curDb)
            If Not imgDict.IsNull Then
                Dim dict As DBDictionary =
                        DirectCast(tr.GetObject(imgDict, OpenMode.ForRead),
                                   DBDictionary)
                If dict.Count > 0 Then

                    For Each entry As DictionaryEntry In dict
                        Dim rasterDef As RasterImageDef =
                            DirectCast(tr.GetObject(DirectCast(entry.Value, ObjectId),
                                        OpenMode.ForWrite),
                                        RasterImageDef)

                        If rasterDef.SourceFileName.ToUpper = FilNam.ToUpper Then
                            rasterDef.Unload(False)
                            Exit For
                        End If
                    Next
                End If
            End If
            tr.Commit()
        End Using

    End Sub

#End Region

#Region "Layer"
    ''' <summary>
    ''' Ensures a layer named LayNam exists and returns that name, or returns "0" when LayNam is
    ''' Nothing or fails the IsValid check, so callers always get a layer name to use.
    ''' </summary>
    Public Function LayerCheckAddX(ByVal LayNam As String) As String
        Dim Result As Object = "0"

        If LayNam IsNot Nothing AndAlso LayNam.IsValid Then
            Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database

            Using tr As Transaction = curDb.TransactionManager.StartTransaction()
                Dim acLyrTbl As LayerTable

                ' The table is opened for write even when the layer already exists, because the
                ' same handle is used for Add.
                acLyrTbl = CType(curDb.LayerTableId.GetObject(OpenMode.ForWrite),
                                         LayerTable)

                If acLyrTbl.Has(LayNam) = False Then
                    ' The new record is disposed when the Using block ends; it was already handed
                    ' to the table and the transaction, which keep it in the database.
                    Using acLyrTblRec As New LayerTableRecord
                        acLyrTblRec.Name = LayNam
                        acLyrTbl.Add(acLyrTblRec)
                        tr.AddNewlyCreatedDBObject(acLyrTblRec, True)
                    End Using
                End If

                Result = LayNam

                ' Commits on both paths, whether the layer was created or already present.
                tr.Commit()
            End Using
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Returns the ObjectId of layer LayNam inside the caller's transaction, creating the layer if
    ''' it is missing. It falls back to layer "0" when the name is Nothing, fails IsValid, or a
    ''' Teigha exception occurs. The caller must commit TrnAct for a new layer to persist.
    ''' </summary>
    Public Function LayerCheckOidX(ByRef DatBas As Database, ByRef TrnAct As Transaction,
                                   ByVal LayNam As String) As ObjectId
        Dim LayOid As ObjectId = DatBas.LayerZero

        If LayNam IsNot Nothing AndAlso LayNam.IsValid Then
            Dim acLyrTbl As LayerTable

            ' GetObject on the id runs in the current top transaction, so it must be called while
            ' TrnAct is active.
            acLyrTbl = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead),
                                         LayerTable)

            ' An existing layer is only read, so the table stays open for read on this path.
            If acLyrTbl.Has(LayNam) = True Then
                Try
                    Dim acLyrTblRec As LayerTableRecord = CType(acLyrTbl(LayNam).GetObject(OpenMode.ForRead), LayerTableRecord)
                    LayOid = acLyrTblRec.ObjectId
                Catch ex As Teigha.Runtime.Exception
                End Try
            Else
                Try
                    Using acLyrTblRec As New LayerTableRecord
                        acLyrTblRec.Name = LayNam
                        ' The table is upgraded to write only when a layer must be added.
                        acLyrTbl.UpgradeOpen()
                        acLyrTbl.Add(acLyrTblRec)
                        TrnAct.AddNewlyCreatedDBObject(acLyrTblRec, True)
                        ' The id is taken after AddNewlyCreatedDBObject; if Add or the
                        ' registration throws, the exception is swallowed and layer "0" is
                        ' returned instead.
                        LayOid = acLyrTblRec.ObjectId
                    End Using
                Catch ex As Teigha.Runtime.Exception
                End Try
            End If
        End If

        Return LayOid
    End Function

    ''' <summary>
    ''' Reports True only when the layer table holds LayNam; nothing is changed or committed.
    ''' </summary>
    Public Function LayerExistsX(ByVal LayNam As String) As Boolean
        Dim Result As Boolean = False

        Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = curDb.TransactionManager.StartTransaction()
            Using acLyrTbl As LayerTable = curDb.LayerTableId.GetObject(OpenMode.ForRead, False)
                If acLyrTbl.Has(LayNam) = True Then
                    Result = True
                End If
            End Using
        End Using
        Return Result
    End Function

    ''' <summary>
    ''' Fills LayDat from layer LayNam and returns True; when the layer is missing it returns False
    ''' and leaves LayDat unchanged.
    ''' </summary>
    Public Function LayerGetX(ByVal LayNam As String, ByRef LayDat As DsLayerX) As Boolean
        Dim Result As Boolean = False
        Dim dwg As Database = Application.DocumentManager.MdiActiveDocument.Database

        Using thisTrans As Transaction = dwg.TransactionManager.StartTransaction
            Using symTable As LayerTable = thisTrans.GetObject(dwg.LayerTableId, OpenMode.ForRead)

                If symTable.Has(LayNam) Then
                    Using symRecord As LayerTableRecord = symTable(LayNam).GetObject(OpenMode.ForRead)
                        LayDat.Name = symRecord.Name
                        LayDat.Color = Color2Value(symRecord.Color)
                        LayDat.ColorName = symRecord.Color.ColorNameForDisplay
                        LayDat.Description = symRecord.Description.ToString
                        LayDat.IsFrozen = symRecord.IsFrozen
                        LayDat.IsLocked = symRecord.IsLocked
                        LayDat.IsOff = symRecord.IsOff
                        LayDat.IsPlottable = symRecord.IsPlottable
                        LayDat.IsUsed = symRecord.IsUsed
                        LayDat.Lineweight = symRecord.LineWeight
                        ' Alpha runs from 0 (clear) to 255 (opaque) and is turned into a percent
                        ' of transparency, so alpha 128 gives (1 - 128/255) * 100 ≈ 49.8 and alpha
                        ' 255 gives 0.
                        If symRecord.Transparency.IsByAlpha Then
                            LayDat.Transparency = (1.0 - symRecord.Transparency.Alpha / 255) * 100
                        Else
                            ' Transparency that is not set by alpha is reported as 90.
                            LayDat.Transparency = 90
                        End If
                        LayDat.PlotStyle = symRecord.PlotStyleName.ToString
                        Dim ltrecord As LinetypeTableRecord

                        Using Lttable As LinetypeTable = CType(dwg.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
                            ' The linetype name comes from the record that the layer's
                            ' LinetypeObjectId points to, so it is not looked up by name in the
                            ' linetype table.
                            ltrecord = thisTrans.GetObject(symRecord.LinetypeObjectId, OpenMode.ForRead)
                            LayDat.Linetype = ltrecord.Name
                        End Using

                        Result = True
                    End Using
                End If
            End Using
        End Using

        Return Result
    End Function

    ''' <summary>
    ''' Returns the names of all layers in table order; names containing "|" are skipped unless
    ''' IncXrf is True.
    ''' </summary>
    Public Function LayerListX(ByVal IncXrf As Boolean) As List(Of String)
        Dim Xref As Boolean = False
        Dim LyrLst As New List(Of String)

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

            Dim LypOid As ObjectId = DatBas.LayerTableId
            Dim LypTbl As LayerTable = CType(LypOid.GetObject(OpenMode.ForRead), LayerTable)

            ' The loop reuses LypOid, which first held the table's own id, as the id of each
            ' record.
            For Each LypOid In LypTbl
                Dim LypTblr As LayerTableRecord = CType(TrnAct.GetObject(LypOid,
                                        OpenMode.ForRead), LayerTableRecord)
                Try
                    Xref = True
                    ' A plain And is used here, so both sides are always evaluated; the name is
                    ' skipped only when it has a "|" and IncXrf is False.
                    If InStr(LypTblr.Name, "|") > 0 And IncXrf = False Then
                        Xref = False
                    End If
                    If Xref = True Then LyrLst.Add(LypTblr.Name)
                Finally
                    ' Each record is disposed in Finally, so it is released even if adding its
                    ' name throws.
                    If LypTblr IsNot Nothing Then
                        LypTblr.Dispose()
                    End If
                End Try
            Next
        End Using
        Return LyrLst
    End Function

    ''' <summary>
    ''' Returns the layer's IsLocked flag, or False when no layer named LayNam exists.
    ''' </summary>
    Public Function LayerLockedX(ByVal LayNam As String) As Boolean
        Dim Result As Boolean = False

        Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = curDb.TransactionManager.StartTransaction()
            Using acLyrTbl As LayerTable = curDb.LayerTableId.GetObject(OpenMode.ForRead)
                If acLyrTbl.Has(LayNam) = True Then
                    Using acLyrTblRec As LayerTableRecord = tr.GetObject(acLyrTbl(LayNam), OpenMode.ForRead)
                        Result = acLyrTblRec.IsLocked
                    End Using
                End If
            End Using
        End Using
        Return Result
    End Function
#End Region

#Region "Ltype"


    ''' <summary>
    ''' Creates a linetype that draws TxtStr as text between dashes and returns True, or False when
    ''' the name is already taken.
    ''' </summary>
    Public Function LtypeAddTextX(ByVal TxtStr As String, Optional ByVal StyNam As String = "Standard") As Boolean
        Dim Result As Boolean = False

        Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = curDb.TransactionManager.StartTransaction()
                Using acLinTbl As LinetypeTable = CType(curDb.LinetypeTableId.
                                       GetObject(OpenMode.ForWrite), LinetypeTable)
                    ' Returning here disposes the uncommitted transaction, so nothing is written
                    ' when the name exists.
                    If acLinTbl.Has(TxtStr) Then Return False

                    Dim acLinTblRec As New LinetypeTableRecord
                    ' TxtStr serves as the linetype name, the comment and the embedded text. It
                    ' must therefore be a valid symbol name; a name already in the table gives False.
                    acLinTblRec.Name = TxtStr
                    acLinTblRec.Comments = TxtStr
                    ' The pattern is one dash of 3.0 units followed by a gap that grows with the
                    ' text length; for "GAS" the gap is -0.185 * 3 = -0.555, and the negative sign
                    ' makes it a space.
                    acLinTblRec.NumDashes = 2
                    acLinTblRec.SetDashLengthAt(0, 3.0)
                    acLinTblRec.SetDashLengthAt(1, -0.185 * TxtStr.Length)
                    ' Text, scale, style and offset are all set on dash index 0: text is placed
                    ' from the end of its dash, so it goes in the gap sized for it. Keep these
                    ' indexes in step if the dash layout changes.
                    acLinTblRec.SetTextAt(0, TxtStr)
                    ' The text height scale 0.125 and the 0.185 per-character gap are set
                    ' together; if the scale changes, the gap width may no longer fit the text.
                    acLinTblRec.SetShapeScaleAt(0, 0.125)
                    Using acTextStyleTbl As TextStyleTable = DirectCast(curDb.TextStyleTableId.GetObject(OpenMode.ForRead),
                                             TextStyleTable)
                        ' The indexer is used without a Has check, so StyNam must name an existing
                        ' text style.
                        Using acTextStyleTblRec As TextStyleTableRecord = DirectCast(acTextStyleTbl(StyNam).GetObject(OpenMode.ForRead),
                                                 TextStyleTableRecord)
                            acLinTblRec.SetShapeStyleAt(0, acTextStyleTblRec.ObjectId)
                            ' Offsets the text 0.1 along the line and -0.03125 across it, from the
                            ' end of dash 0.
                            acLinTblRec.SetShapeOffsetAt(0, New Vector2d(0.1, -0.03125))
                            ' The pattern length equals the sum of the absolute dash lengths; for
                            ' "GAS" it is 3.0 + 0.555 = 3.555.
                            acLinTblRec.PatternLength = 3.0 + 0.185 * TxtStr.Length
                            acLinTbl.Add(acLinTblRec)
                            tr.AddNewlyCreatedDBObject(acLinTblRec, True)
                        End Using
                    End Using
                    Result = True
                End Using
                ' The record is added to the table and registered with the transaction first, so
                ' the commit keeps it.
                tr.Commit()
            End Using

        Return Result
    End Function

    ''' <summary>
    ''' Returns the ObjectId of linetype LtpNam, loading it from ACAD.LIN when it is missing, and
    ''' falls back to Continuous on a bad name, a failed load or an exception. Runs in the caller's
    ''' transaction, which the caller must commit to keep a loaded linetype.
    ''' </summary>
    Public Function LtypeCheckOidX(ByRef DatBas As Database, ByRef TrnAct As Transaction,
                                   ByVal LtpNam As String) As ObjectId
        Dim LtpOid As ObjectId = SymbolUtilityServices.GetLinetypeContinuousId(DatBas)

        If LtpNam IsNot Nothing AndAlso LtpNam.IsValid Then
            Try
                Dim acLineTypTbl As LinetypeTable = CType(TrnAct.GetObject(DatBas.LinetypeTableId, OpenMode.ForRead, False), LinetypeTable)
                If acLineTypTbl.Has(LtpNam) = False Then
                    ' The table is checked again after the load because the name may not be in the
                    ' file, and then Continuous is kept.
                    DatBas.LoadLineTypeFile(LtpNam, "ACAD.LIN")
                End If
                If acLineTypTbl.Has(LtpNam) = True Then
                    Dim acLineTypTblRec As LinetypeTableRecord = CType(acLineTypTbl(LtpNam).GetObject(OpenMode.ForRead), LinetypeTableRecord)
                    LtpOid = acLineTypTblRec.ObjectId
                End If
            Catch ex As Teigha.Runtime.Exception
                ' The exception text is handed to SupExtEditor.EchoString, and the Continuous id
                ' set at the start is returned.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.ToString, True)
            End Try
        End If

        Return LtpOid
    End Function

    ''' <summary>
    ''' Returns the names of all linetypes that are not erased, in table order; names containing "|"
    ''' are skipped unless IncXrf is True.
    ''' </summary>
    Public Function LtypeListX(ByVal IncXrf As Boolean) As List(Of String)
        Dim Xref As Boolean
        Dim LtpLst As New List(Of String)

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

                Dim LypTbl As LinetypeTable = CType(DatBas.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)

                Try
                    For Each LtpOid As ObjectId In LypTbl
                        ' Records are opened with openErased True so that erased entries can be
                        ' read and then skipped by the IsErased test.
                        Dim LypTblr As LinetypeTableRecord = CType(TrnAct.GetObject(LtpOid, OpenMode.ForRead, True), LinetypeTableRecord)
                        If (LypTblr.IsErased = False) Then
                            Xref = True
                            If InStr(LypTblr.Name, "|") > 0 And IncXrf = False Then
                                Xref = False
                            End If
                            If Xref = True Then LtpLst.Add(LypTblr.Name)
                        End If
                    Next
                Finally
                    ' The table is disposed in Finally, so it is released even if reading a record
                    ' throws.
                    If LypTbl IsNot Nothing Then
                        LypTbl.Dispose()
                    End If
                End Try
            End Using

        Return LtpLst
    End Function
#End Region

#Region "Style"
    ''' <summary>
    ''' Returns the name of every entry in the drawing's table-style dictionary, in dictionary
    ''' order; no name filtering is done here.
    ''' </summary>
    Public Function TableStyleListX(ByVal IncXrf As Boolean) As List(Of String)
        Dim StyLst As New List(Of String)

        Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = curDb.TransactionManager.StartTransaction()
                Dim acTblStsDic As DBDictionary = DirectCast(
                    tr.GetObject(curDb.TableStyleDictionaryId, OpenMode.ForRead),
                    DBDictionary)

                For Each entry As DictionaryEntry In acTblStsDic
                    Dim acTblSts As TableStyle = DirectCast(
                        tr.GetObject(entry.Value, OpenMode.ForRead),
                        TableStyle)
                    StyLst.Add(acTblSts.Name)
                Next entry
            End Using
        Return StyLst
    End Function

    ''' <summary>
    ''' Returns True when table style StyNam exists and does not suppress its title, and False when
    ''' the title is suppressed or the name is not a key in the dictionary.
    ''' </summary>
    Public Function TableStyleHasTitleX(ByVal StyNam As String) As Boolean
        'Table style name must be unique !  
        Dim Result As Boolean

        Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = curDb.TransactionManager.StartTransaction()
                Dim acTblStsDic As DBDictionary = DirectCast(
                    tr.GetObject(curDb.TableStyleDictionaryId, OpenMode.ForRead),
                    DBDictionary)

                If acTblStsDic.Contains(StyNam) Then
                    Dim acTblSts As TableStyle = DirectCast(
                        tr.GetObject(acTblStsDic(StyNam), OpenMode.ForRead),
                        TableStyle)
                    Result = Not (acTblSts.IsTitleSuppressed)
                End If
            End Using
        Return Result
    End Function

    ''' <summary>
    ''' Scans every table style and returns the name of the one whose ObjectId equals StyOid;
    ''' "Standard" is returned when none matches, including for a null id.
    ''' </summary>
    Public Function TableStyleNameX(ByVal StyOid As ObjectId) As String
        'Table style name must be unique !  
        Dim Result As String = "Standard"

        Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = curDb.TransactionManager.StartTransaction()
                Dim acTblStsDic As DBDictionary = DirectCast(
                    tr.GetObject(curDb.TableStyleDictionaryId, OpenMode.ForRead),
                    DBDictionary)

                For Each entry As DictionaryEntry In acTblStsDic
                    Dim acTblSts As TableStyle = DirectCast(
                        tr.GetObject(entry.Value, OpenMode.ForRead),
                        TableStyle)
                    If acTblSts.ObjectId = StyOid Then
                        Result = acTblSts.Name
                        Exit For
                    End If
                Next
            End Using
        Return Result
    End Function

    ''' <summary>
    ''' Returns the upper-cased names of text styles, in table order, that are neither erased nor
    ''' shape files; names containing "|" are dropped unless IncXrf is True.
    ''' </summary>
    Public Function StyleListX(ByVal IncXrf As Boolean) As List(Of String)
        Dim Xref As Boolean
        Dim StyLst As New List(Of String)

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

            Dim LypOid As ObjectId = DatBas.TextStyleTableId
            Dim LypTbl As TextStyleTable = CType(LypOid.GetObject(OpenMode.ForRead),
                                                 TextStyleTable)

            For Each LypOid In LypTbl
                Dim LypTblr As TextStyleTableRecord = CType(TrnAct.GetObject(LypOid,
                                        OpenMode.ForRead), TextStyleTableRecord)
                If LypTblr.IsErased = False AndAlso Not LypTblr.IsShapeFile Then
                    Xref = True
                    If InStr(LypTblr.Name, "|") > 0 And IncXrf = False Then
                        Xref = False
                    End If
                    ' Names are upper-cased, so callers comparing against this list must
                    ' upper-case their own names too.
                    If Xref = True Then StyLst.Add(LypTblr.Name.ToUpper)
                End If
            Next
        End Using

        Return StyLst
    End Function

    ''' <summary>
    ''' Opens StyOid directly and returns its name; the cast fails with an exception if the id is
    ''' not a text style record.
    ''' </summary>
    Public Function StyleNameX(ByVal StyOid As ObjectId) As String
        Dim Result As String = ""

        Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = curDb.TransactionManager.StartTransaction()
            Using styleTable As TextStyleTable = curDb.TextStyleTableId.GetObject(OpenMode.ForRead)
                Dim StyRcd As TextStyleTableRecord =
                CType(tr.GetObject(StyOid, OpenMode.ForRead), TextStyleTableRecord)
                Result = StyRcd.Name
            End Using
        End Using
        Return Result
    End Function

    ''' <summary>
    ''' Looks up StyNam through the table indexer with no Has check, so the name must exist; the
    ''' returned id is the record's own ObjectId.
    ''' </summary>
    Public Function StyleObjectIDX(ByVal StyNam As String) As ObjectId
        Dim Result As ObjectId
        Dim curDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = curDb.TransactionManager.StartTransaction()
            Dim styleTable As TextStyleTable =
                    CType(curDb.TextStyleTableId.GetObject(OpenMode.ForRead),
                          TextStyleTable)
            Dim styleRecord As TextStyleTableRecord =
                    CType(tr.GetObject(styleTable(StyNam),
                          OpenMode.ForRead),
                          TextStyleTableRecord)

            Result = styleRecord.ObjectId

        End Using
        Return Result
    End Function

#End Region

End Module
