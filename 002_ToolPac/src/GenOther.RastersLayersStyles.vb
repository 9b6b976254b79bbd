' Wraps common lookups and edits on the active drawing's symbol tables and dictionaries: raster
' image definitions, layers, linetypes, table styles, text styles and named views. Most routines
' fetch the database of the active document, open their own transaction, and return either a name
' list or a fallback value (layer "0", the Continuous linetype, "Standard") when the requested
' item is absent. The two methods that take a database and transaction (LayerCheckOidX and
' LtypeCheckOidX) instead work inside the caller's open transaction and leave committing to the
' caller. The list builders share one rule: names containing "|", the separator used for
' xref-dependent symbols, are dropped unless IncXrf is True.
Option Explicit On
Imports System.Runtime.InteropServices
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices
Imports Teigha.Geometry
Imports IntelliCAD.Colors
Imports Teigha.Runtime
Partial Public Module GenOther

    ''' <summary>
    ''' Reloads the image definition whose source path matches FilNam, ignoring case because both
    ''' sides are upper-cased. Only the first match in the image dictionary is handled, after which
    ''' the loop exits.
    ''' </summary>
    Public Sub RasterReloadX(ByVal FilNam As String)
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim rasDictId As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If Not rasDictId.IsNull Then
                Dim rasDict As DBDictionary = CType(DatTrn.GetObject(rasDictId, OpenMode.ForRead), DBDictionary)
                If rasDict.Count > 0 Then
                    For Each ent As System.Collections.DictionaryEntry In rasDict
                        ' Each definition is opened for write up front, because the matching one
                        ' has to be unloaded and loaded again in place.
                        Dim rDef As RasterImageDef = DatTrn.GetObject(ent.Value, OpenMode.ForWrite)
                        If rDef.SourceFileName.ToUpper = FilNam.ToUpper Then
                            ' The definition is unloaded and then loaded so the file is read again
                            ' from disk. UpdateEntities then refreshes the image entities that
                            ' reference this definition so they show the new content.
                            rDef.Unload(False)
                            rDef.Load()
                            rDef.UpdateEntities()
                            Exit For
                        End If
                    Next
                End If
            End If
            ' The transaction is committed whether or not a match was found; if there was none,
            ' the drawing is unchanged.
            DatTrn.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Same search as RasterReloadX (a case-insensitive match on the source path, first match
    ''' only), but it only unloads the file and leaves it unloaded.
    ''' </summary>
    Public Sub RasterUnloadX(ByVal FilNam As String)
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim rasDictId As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If Not rasDictId.IsNull Then
                Dim rasDict As DBDictionary = CType(DatTrn.GetObject(rasDictId, OpenMode.ForRead), DBDictionary)
                If rasDict.Count > 0 Then
                    For Each ent As System.Collections.DictionaryEntry In rasDict
                        Dim rDef As RasterImageDef = DatTrn.GetObject(ent.Value, OpenMode.ForWrite)
                        If rDef.SourceFileName.ToUpper = FilNam.ToUpper Then
                            rDef.Unload(False) : Exit For
                        End If
                    Next
                End If
            End If
            DatTrn.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Makes sure a layer named LayNam exists and returns its name, adding a new layer with default
    ''' properties when the table lacks it. A Nothing name, or one that fails IsValid, returns "0"
    ''' and the drawing is left untouched.
    ''' </summary>
    Public Function LayerCheckAddX(ByVal LayNam As String) As String
        Dim LayRtn As Object = "0"
        If LayNam IsNot Nothing Then
            If LayNam.IsValid Then
                Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
                    ' The table is opened for write in every case, even when the layer already
                    ' exists and nothing is added.
                    Dim LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForWrite)
                    If LayTbl.Has(LayNam) Then
                        LayRtn = LayNam
                    Else
                        ' The new record is given to the table and then registered with the
                        ' transaction, in that order, so the transaction owns it from then on and
                        ' the commit stores it.
                        Using LayNewRec As New LayerTableRecord
                            LayNewRec.Name = LayNam
                            LayTbl.Add(LayNewRec)
                            DatTrn.AddNewlyCreatedDBObject(LayNewRec, True)
                        End Using
                        LayRtn = LayNam
                    End If
                    DatTrn.Commit()
                End Using
            End If
        End If
        Return LayRtn
    End Function
    ''' <summary>
    ''' Returns the ObjectId of layer LayNam, creating the layer inside the caller's transaction if
    ''' it is missing. The caller must commit TrnAct for a new layer to persist. A Nothing or
    ''' invalid name, or any exception while reading or adding, leaves the result as the id of layer
    ''' 0.
    ''' </summary>
    Public Function LayerCheckOidX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal LayNam As String) As ObjectId
        Dim LayOid As ObjectId = DatBas.LayerZero
        If LayNam IsNot Nothing Then
            If LayNam.IsValid Then
                Dim LayTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                If LayTbl.Has(LayNam) Then
                    Try
                        LayOid = CType(LayTbl.Item(LayNam).GetObject(OpenMode.ForRead), LayerTableRecord).ObjectId
                    Catch ex As Exception
                    End Try
                Else
                    Try
                        Using LayNewRec As New LayerTableRecord
                            LayNewRec.Name = LayNam
                            ' The table was opened for read; it is upgraded to write only on this
                            ' path, where a record is actually added.
                            LayTbl.UpgradeOpen()
                            LayTbl.Add(LayNewRec)
                            TrnAct.AddNewlyCreatedDBObject(LayNewRec, True)
                            ' The id is read only after the record has been added, so if Add
                            ' throws, LayOid still holds layer 0's id.
                            LayOid = LayNewRec.ObjectId
                        End Using
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If
        Return LayOid
    End Function
    ''' <summary>
    ''' True when the layer table contains LayNam. It only reads, so nothing is committed.
    ''' </summary>
    Public Function LayerExistsX(ByVal LayNam As String) As Boolean
        LayerExistsX = False
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Using LayTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead, False), LayerTable)
                If LayTbl.Has(LayNam) Then LayerExistsX = True
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Copies the properties of layer LayNam into the caller's LayDat and returns True only if
    ''' every field was filled. Any exception partway through is swallowed and returns False, but
    ''' fields set before the failure stay in LayDat.
    ''' </summary>
    Public Function LayerGetX(ByVal LayNam As String, ByRef LayDat As GenTypeDef.DsLayerX) As Boolean
        LayerGetX = False
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Using LayTbl As LayerTable = CType(DatTrn.GetObject(DatBas.LayerTableId, OpenMode.ForRead), LayerTable)
                If LayTbl.Has(LayNam) Then
                    Using LayRec As LayerTableRecord = CType(LayTbl.Item(LayNam).GetObject(OpenMode.ForRead), LayerTableRecord)
                        Try
                            LayDat.Name = LayRec.Name
                            LayDat.Color = Color2Value(LayRec.Color)
                            LayDat.ColorName = LayRec.Color.ColorNameForDisplay
                            LayDat.Description = LayRec.Description.ToString
                            LayDat.IsFrozen = LayRec.IsFrozen
                            LayDat.IsLocked = LayRec.IsLocked
                            LayDat.IsOff = LayRec.IsOff
                            LayDat.IsPlottable = LayRec.IsPlottable
                            LayDat.IsUsed = LayRec.IsUsed
                            LayDat.Lineweight = LayRec.LineWeight
                            ' Alpha-based transparency is turned into a percentage as (1 -
                            ' Alpha/255) * 100. For example, Alpha 255 gives 0 and Alpha 127 gives
                            ' CInt(50.2) = 50. Any transparency not set by alpha is reported as
                            ' 90.
                            If LayRec.Transparency.IsByAlpha Then
                                LayDat.Transparency = CInt((1 - (LayRec.Transparency.Alpha / 255)) * 100)
                            Else
                                LayDat.Transparency = 90
                            End If
                            LayDat.PlotStyle = LayRec.PlotStyleName.ToString
                            Dim LtpTbl As LinetypeTable = CType(DatBas.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
                            ' The linetype name is resolved by opening the record that the layer's
                            ' LinetypeObjectId points to.
                            Dim LtpRec As LinetypeTableRecord = CType(DatTrn.GetObject(LayRec.LinetypeObjectId, OpenMode.ForRead), LinetypeTableRecord)
                            LayDat.Linetype = LtpRec.Name
                            LayerGetX = True
                        Catch ex As Exception
                        End Try
                    End Using
                End If
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Lists every layer name in table order. Names containing "|" are skipped unless IncXrf is
    ''' True.
    ''' </summary>
    Public Function LayerListX(ByVal IncXrf As Boolean) As List(Of String)
        LayerListX = New List(Of String)
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim LayTbl As LayerTable
            LayTbl = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            For Each LayOid As ObjectId In LayTbl
                Using LayTblRec As LayerTableRecord = CType(DatTrn.GetObject(LayOid, OpenMode.ForRead), LayerTableRecord)
                    Dim AddTab As Boolean = True
                    If InStr(LayTblRec.Name, "|") > 0 And Not IncXrf Then AddTab = False
                    If AddTab Then LayerListX.Add(LayTblRec.Name)
                End Using
            Next
        End Using
    End Function
    ''' <summary>
    ''' Returns the layer's locked flag, or False when the layer does not exist.
    ''' </summary>
    Public Function LayerLockedX(ByVal LayNam As String) As Boolean
        LayerLockedX = False
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Using LayTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                If LayTbl.Has(LayNam) Then
                    Using LayRec As LayerTableRecord = CType(DatTrn.GetObject(LayTbl(LayNam), OpenMode.ForRead), LayerTableRecord)
                        LayerLockedX = LayRec.IsLocked
                    End Using
                End If
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Creates a linetype named after TxtStr (the text is also used as its comment) whose repeating
    ''' pattern is a 3-unit dash followed by a gap sized to the text. The text is placed in that gap
    ''' using text style StyNam. Returns True once the record has been added, after which the
    ''' transaction commits.
    ''' </summary>
    Public Function LtypeAddTextX(ByVal TxtStr As String, Optional ByVal StyNam As String = "Standard") As Boolean
        LtypeAddTextX = False
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
                Using LtpTbl As LinetypeTable = CType(DatBas.LinetypeTableId.GetObject(OpenMode.ForWrite), LinetypeTable)
                    Dim LtpRec As New LinetypeTableRecord
                    LtpRec.Name = TxtStr : LtpRec.Comments = TxtStr
                    LtpRec.NumDashes = 2
                    LtpRec.SetDashLengthAt(0, 3)
                    ' A negative length makes this element a gap, scaled at 0.185 per character.
                    ' For "GAS", the gap is -0.555.
                    LtpRec.SetDashLengthAt(1, -0.185 * TxtStr.Length)
                    ' The text is attached to element 0 and drawn at scale 0.125, shifted 0.1
                    ' along and 0.03125 down by the offset below, so it sits in the following gap.
                    LtpRec.SetTextAt(0, TxtStr)
                    LtpRec.SetShapeScaleAt(0, 0.125)
                    Using TxtTbl As TextStyleTable = CType(DatBas.TextStyleTableId.GetObject(OpenMode.ForRead), TextStyleTable)
                        ' The style is looked up by name with no existence check. If StyNam is
                        ' missing, the exception leaves the method before the record is added to
                        ' the table.
                        Using TxtSty As TextStyleTableRecord = CType(TxtTbl.Item(StyNam).GetObject(OpenMode.ForRead), TextStyleTableRecord)
                            LtpRec.SetShapeStyleAt(0, TxtSty.ObjectId)
                            LtpRec.SetShapeOffsetAt(0, New Vector2d(0.1, -0.03125))
                            ' The pattern length is the dash plus the gap's absolute size. For
                            ' "GAS", that is 3 + 0.555 = 3.555.
                            LtpRec.PatternLength = 3 + 0.185 * TxtStr.Length
                            LtpTbl.Add(LtpRec) : TrnAct.AddNewlyCreatedDBObject(LtpRec, True)
                        End Using
                    End Using
                    LtypeAddTextX = True
                End Using
                TrnAct.Commit()
            End Using
    End Function
    ''' <summary>
    ''' Returns the id of linetype LtpNam within the caller's transaction, starting from the
    ''' Continuous linetype as the fallback. If LtpNam is missing from the table, it first tries
    ''' loading it from "ACAD.LIN".
    ''' </summary>
    Public Function LtypeCheckOidX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal LtpNam As String) As ObjectId
        LtypeCheckOidX = SymbolUtilityServices.GetLinetypeContinuousId(DatBas)
        If LtpNam IsNot Nothing Then
            If LtpNam.IsValid Then
                Try
                    Dim LtpTbl As LinetypeTable = CType(TrnAct.GetObject(DatBas.LinetypeTableId, OpenMode.ForRead, False), LinetypeTable)
                    ' The table is checked a second time after the load because the file may not
                    ' define that name. In that case, the result stays Continuous.
                    If Not LtpTbl.Has(LtpNam) Then DatBas.LoadLineTypeFile(LtpNam, "ACAD.LIN")
                    If LtpTbl.Has(LtpNam) Then LtypeCheckOidX = CType(LtpTbl.Item(LtpNam).GetObject(OpenMode.ForRead), LinetypeTableRecord).ObjectId
                Catch ex As Exception
                    ' Any failure, such as the file not loading, is echoed to the editor and the
                    ' Continuous id is returned.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.ToString, True)
                End Try
            End If
        End If
    End Function
    ''' <summary>
    ''' Lists linetype names, skipping erased records and, unless IncXrf is True, names containing
    ''' "|".
    ''' </summary>
    Public Function LtypeListX(ByVal IncXrf As Boolean) As List(Of String)
        LtypeListX = New List(Of String)
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
                Using LtpTbl As LinetypeTable = CType(DatBas.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
                    For Each LtpOid As ObjectId In LtpTbl
                        ' The records are opened with erased ones included (the True argument), so
                        ' IsErased must be tested before a record is used.
                        Dim LtpRec As LinetypeTableRecord = TrnAct.GetObject(LtpOid, OpenMode.ForRead, True)
                        If Not LtpRec.IsErased Then
                            Dim AddTab As Boolean = True
                            If InStr(LtpRec.Name, "|") > 0 And Not IncXrf Then AddTab = False
                            If AddTab Then LtypeListX.Add(LtpRec.Name)
                        End If
                    Next
                End Using
            End Using
    End Function

    ''' <summary>
    ''' Collects the name of every table style in the table style dictionary, in dictionary order.
    ''' </summary>
    Public Function TableStyleListX(ByVal IncXrf As Boolean) As List(Of String)
        TableStyleListX = New List(Of String)
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
                Dim TblSty As DBDictionary = TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead)
                For Each Ent As System.Collections.DictionaryEntry In TblSty
                    Dim SymRec As TableStyle = TrnAct.GetObject(Ent.Value, OpenMode.ForRead)
                    TableStyleListX.Add(SymRec.Name)
                Next
            End Using
    End Function
    ''' <summary>
    ''' Reports whether the named table style shows a title row, by negating IsTitleSuppressed. If
    ''' no style with that name exists, the function's default Boolean value, False, is returned.
    ''' </summary>
    Public Function TableStyleHasTitleX(ByVal StyNam As String) As Boolean
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
                Dim TblSty As DBDictionary = TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead)
                If TblSty.Contains(StyNam) Then
                    Dim Sty As TableStyle = TrnAct.GetObject(TblSty.Item(StyNam), OpenMode.ForRead)
                    TableStyleHasTitleX = Not Sty.IsTitleSuppressed
                End If
            End Using
    End Function

    ''' <summary>
    ''' Finds the table style name for StyOid by scanning the whole dictionary. If no entry matches,
    ''' it returns "Standard".
    ''' </summary>
    Public Function TableStyleNameX(ByVal StyOid As ObjectId) As String
        TableStyleNameX = "Standard"
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
                Dim TblSty As DBDictionary = TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead)
                For Each Ent As System.Collections.DictionaryEntry In TblSty
                    Dim SymRec As TableStyle = TrnAct.GetObject(Ent.Value, OpenMode.ForRead)
                    If SymRec.ObjectId = StyOid Then
                        TableStyleNameX = SymRec.Name : Exit For
                    End If
                Next
            End Using
    End Function

    ''' <summary>
    ''' Lists text style names in upper case, skipping erased records, shape-file entries and,
    ''' unless IncXrf is True, names containing "|".
    ''' </summary>
    Public Function StyleListX(ByVal IncXrf As Boolean) As List(Of String)
        StyleListX = New List(Of String)
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim TxtTbl As TextStyleTable = CType(DatBas.TextStyleTableId.GetObject(OpenMode.ForRead), TextStyleTable)
            For Each StyOid As ObjectId In TxtTbl
                Dim StyRec As TextStyleTableRecord = CType(DatTrn.GetObject(StyOid, OpenMode.ForRead), TextStyleTableRecord)
                If Not StyRec.IsErased Then
                    If Not StyRec.IsShapeFile Then
                        Dim AddTab As Boolean = True
                        If InStr(StyRec.Name, "|") > 0 And Not IncXrf Then AddTab = False
                        If AddTab Then StyleListX.Add(StyRec.Name.ToUpper)
                    End If
                End If
            Next
        End Using
    End Function
    ''' <summary>
    ''' Returns the name of the text style record StyOid by opening it directly. The text style
    ''' table that is opened here is never consulted.
    ''' </summary>
    Public Function StyleNameX(ByVal StyOid As ObjectId) As String
        StyleNameX = ""
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Using TxtTbl As TextStyleTable = CType(DatBas.TextStyleTableId.GetObject(OpenMode.ForRead), TextStyleTable)
                StyleNameX = CType(DatTrn.GetObject(StyOid, OpenMode.ForRead), TextStyleTableRecord).Name
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Looks up a text style by name through the table indexer and returns its ObjectId. There is
    ''' no Has check, so a missing name raises from the indexer.
    ''' </summary>
    Public Function StyleObjectIDX(ByVal StyNam As String) As ObjectId
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using DatTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim TxtTbl As TextStyleTable = CType(DatBas.TextStyleTableId.GetObject(OpenMode.ForRead), TextStyleTable)
            StyleObjectIDX = CType(DatTrn.GetObject(TxtTbl(StyNam), OpenMode.ForRead), TextStyleTableRecord).ObjectId
        End Using
    End Function

    ''' <summary>
    ''' Lists the names of all named views in the view table, in table order, with no xref filter.
    ''' </summary>
    Public Function ViewListX() As List(Of String)
        ViewListX = New List(Of String)
        Dim DatBas As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
                Using VewTbl As ViewTable = CType(DatBas.ViewTableId.GetObject(OpenMode.ForRead), ViewTable)
                    For Each VewOid As ObjectId In VewTbl
                        Using VewRec As ViewTableRecord = CType(TrnAct.GetObject(VewOid, OpenMode.ForRead), ViewTableRecord)
                            ViewListX.Add(VewRec.Name)
                        End Using
                    Next
                End Using
            End Using
    End Function

End Module
