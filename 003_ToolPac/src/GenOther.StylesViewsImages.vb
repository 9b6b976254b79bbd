' Reads and changes the active drawing's database: it lists linetype, table style, text style and
' view names, maps style ObjectIds to names and back, sets a named view's layout, finds the MText
' in a dimension's block, and adds raster images and block inserts. Each public entry point opens
' its own transaction on the MdiActiveDocument's database. The list and lookup functions end
' without Commit, so they change nothing, while ViewSetLayoutX, ImageAddX and InsertAddX commit.
' The ImageAddX overload that takes a database, transaction and block record works inside the
' caller's transaction, and the caller must commit it.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Module GenOther

    ''' <summary>
    ''' Returns linetype names in table order. Records are opened with openErased True so erased
    ''' ones can be seen and skipped, and names containing "|" (xref-dependent, such as
    ''' "PLAN|DASHED") are dropped unless IncXrf is True.
    ''' </summary>
    Public Function LtypeListX(IncXrf As Boolean) As List(Of String)

        Dim WrkLst As New List(Of String)
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            ' ObjectId.GetObject opens the table through the database's top transaction, which is
            ' TrnAct here.
            Using TypTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
                For Each TypOid As ObjectId In TypTbl
                    Dim TypRcd As LinetypeTableRecord = TrnAct.GetObject(TypOid, OpenMode.ForRead, True)
                    If TypRcd.IsErased Then Continue For
                    Dim BlnXrf As Boolean = True
                    ' The And operator evaluates both sides; a name is dropped only when it has a
                    ' "|" and IncXrf is False.
                    If InStr(TypRcd.Name, "|") > 0 And Not IncXrf Then BlnXrf = False
                    If BlnXrf Then WrkLst.Add(TypRcd.Name)
                Next TypOid
            End Using
        End Using
        Return WrkLst
    End Function

    ''' <summary>
    ''' Returns the names of every entry in the table style dictionary, in dictionary order, with no
    ''' filtering on "|".
    ''' </summary>
    Public Function TableStyleListX(IncXrf As Boolean) As List(Of String)
        Dim WrkLst As New List(Of String)
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim StyDic As DBDictionary = TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead)
            For Each Acd As DictionaryEntry In StyDic
                Dim StyRcd As TableStyle = TrnAct.GetObject(Acd.Value, OpenMode.ForRead)
                WrkLst.Add(StyRcd.Name)
            Next Acd
        End Using
        Return WrkLst
    End Function

    ''' <summary>
    ''' Returns True only when the named style exists and its title row is not suppressed. When no
    ''' style has that name, the function ends without Return, so VB returns the Boolean default
    ''' False.
    ''' </summary>
    Public Function TableStyleHasTitleX(StyNam As String) As Boolean
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim StyDic As DBDictionary = TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead)
            If StyDic.Contains(StyNam) Then
                Dim StyRcd As TableStyle = TrnAct.GetObject(StyDic(StyNam), OpenMode.ForRead)
                Return Not StyRcd.IsTitleSuppressed
            End If
        End Using
    End Function

    ''' <summary>
    ''' Finds a table style's name by walking the whole dictionary and comparing ids. It returns
    ''' "Standard" when no entry has StyOid.
    ''' </summary>
    Public Function TableStyleNameX(StyOid As ObjectId) As String
        Dim WrkNam As String = "Standard"
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim StyDic As DBDictionary = TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead)
            For Each Acd As DictionaryEntry In StyDic
                Dim StyRcd As TableStyle = TrnAct.GetObject(Acd.Value, OpenMode.ForRead)
                If StyRcd.ObjectId = StyOid Then
                    WrkNam = StyRcd.Name
                    Exit For
                End If
            Next Acd
        End Using
        Return WrkNam
    End Function

    ''' <summary>
    ''' Returns text style names in upper case, such as "Romans" becoming "ROMANS". It skips erased
    ''' records and shape-file entries, and it drops names containing "|" unless IncXrf is True.
    ''' </summary>
    Public Function StyleListX(IncXrf As Boolean) As List(Of String)
        Dim WrkLst As New List(Of String)
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim TxtTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
            For Each AciOid As ObjectId In TxtTbl
                Dim StyRcd As TextStyleTableRecord = TrnAct.GetObject(AciOid, OpenMode.ForRead)
                If StyRcd.IsErased Then Continue For
                If StyRcd.IsShapeFile Then Continue For

                Dim BlnXrf As Boolean = True
                If InStr(StyRcd.Name, "|") > 0 And Not IncXrf Then BlnXrf = False
                If BlnXrf Then WrkLst.Add(StyRcd.Name.ToUpper)
            Next AciOid
        End Using
        Return WrkLst
    End Function

    ''' <summary>
    ''' Opens the text style record directly from StyOid and returns its name as stored, without
    ''' changing the case.
    ''' </summary>
    Public Function StyleNameX(StyOid As ObjectId) As String
        Dim Retval As String = ""
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Using TxtTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
                Dim StyRcd As TextStyleTableRecord = TrnAct.GetObject(StyOid, OpenMode.ForRead)
                Retval = StyRcd.Name
            End Using
        End Using
        Return Retval
    End Function

    ''' <summary>
    ''' Looks up the record through the table's name indexer and returns its id by assigning to the
    ''' function name.
    ''' </summary>
    Public Function StyleObjectIDX(StyNam As String) As ObjectId
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim TxtTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
            Dim TxtRcd As TextStyleTableRecord = TrnAct.GetObject(TxtTbl(StyNam), OpenMode.ForRead)
            StyleObjectIDX = TxtRcd.ObjectId
        End Using
    End Function

    ''' <summary>
    ''' Returns every view name in table order, including any that contain "|".
    ''' </summary>
    Public Function ViewListX() As List(Of String)
        Dim WrkLst As New List(Of String)
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Using VueTbl As ViewTable = DatBas.ViewTableId.GetObject(OpenMode.ForRead)
                For Each VueOid As ObjectId In VueTbl
                    Using VueRcd As ViewTableRecord = TrnAct.GetObject(VueOid, OpenMode.ForRead)
                        WrkLst.Add(VueRcd.Name)
                    End Using
                Next VueOid
            End Using
        End Using
        Return WrkLst
    End Function

    ''' <summary>
    ''' Points the named view at the layout whose name matches LyoNam, ignoring case. The layout is
    ''' found by scanning block records that are layouts and reading each one's Layout object. If no
    ''' name matches, LyoOid stays the default null id and that is what gets assigned. The function
    ''' returns True once the change is committed.
    ''' </summary>
    Public Function ViewSetLayoutX(VueNam As String, LyoNam As String) As Boolean
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim LyoOid As New ObjectId
            Dim VueTbl As ViewTable = DatBas.ViewTableId.GetObject(OpenMode.ForWrite)
            Dim VueRcd As ViewTableRecord = TrnAct.GetObject(VueTbl(VueNam), OpenMode.ForWrite)
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            For Each BlkOid As ObjectId In BlkTbl
                Dim BlkRcd As BlockTableRecord = TrnAct.GetObject(BlkOid, OpenMode.ForRead)
                If BlkRcd.IsLayout Then
                    Dim LyoRcd As Layout = TrnAct.GetObject(BlkRcd.LayoutId, OpenMode.ForRead)
                    ' Both sides are upper-cased, so "Layout1" matches "LAYOUT1".
                    If LyoRcd.LayoutName.ToUpper = LyoNam.ToUpper Then
                        LyoOid = LyoRcd.ObjectId
                        Exit For
                    End If
                End If
            Next BlkOid
            VueRcd.Layout = LyoOid
            TrnAct.Commit()
            ViewSetLayoutX = True
        End Using
    End Function

    ''' <summary>
    ''' Takes a dimension's handle as a Long and turns it into an ObjectId with GetObjectId(False,
    ''' handle, 0). It then scans the dimension's anonymous block and returns the handle of the
    ''' first entity whose runtime type is named exactly "MText", or -1 if there is none.
    ''' </summary>
    Public Function DimGetMtextX(ObjHnd As Long) As Long
        Dim Retval As Long = -1
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead)
            Dim DimOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim DimEnt As Dimension = TrnAct.GetObject(DimOid, OpenMode.ForRead)
            Dim BlkRec As BlockTableRecord = TrnAct.GetObject(DimEnt.DimBlockId, OpenMode.ForRead)
            For Each TxtOid As ObjectId In BlkRec
                Dim Objt As Entity = TrnAct.GetObject(TxtOid, OpenMode.ForRead)
                If Objt.GetType.Name = "MText" Then
                    Retval = Objt.Handle.Value
                    Exit For
                End If
            Next TxtOid
        End Using
        Return Retval
    End Function

    ''' <summary>
    ''' Wrapper that gets the block record for DrwSpc through GetBlockRecordX, opened for write. It
    ''' adds the image with the overload below and commits, then returns the new image's handle as a
    ''' Long.
    ''' </summary>
    Public Function ImageAddX(DrwSpc As String,
                              WrkDat As DsImageX) As Long
        Dim Retval As Long = -1
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkRec As BlockTableRecord = GetBlockRecordX(DatBas, TrnAct, DrwSpc, OpenMode.ForWrite)
            Dim ImgOid As ObjectId = ImageAddX(DatBas, TrnAct, BlkRec, WrkDat)
            Retval = ImgOid.Handle.Value
            TrnAct.Commit()
        End Using
        Return Retval
    End Function

    ''' <summary>
    ''' Adds one raster image to BlkRec within the caller's transaction and returns its ObjectId. It
    ''' returns ObjectId.Null without touching the database when ImgFil does not exist on disk.
    ''' </summary>
    Public Function ImageAddX(ByRef DatBas As Database,
                              ByRef TrnAct As Transaction,
                              ByRef BlkRec As BlockTableRecord,
                              WrkDat As DsImageX) As ObjectId
        Dim Retval As ObjectId = ObjectId.Null
        If Not File.Exists(WrkDat.ImgFil) Then Return Retval

        Dim ImgDic As DBDictionary
        Dim ImgDoi As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
        ' A drawing has no image dictionary until the first image definition is made, so the
        ' dictionary is created on demand.
        If ImgDoi.IsNull Then ImgDoi = RasterImageDef.CreateImageDictionary(DatBas)
        ImgDic = TrnAct.GetObject(ImgDoi, OpenMode.ForWrite)

        ' The dictionary key is the upper-cased file name without extension, so "D:\a\Site.jpg"
        ' and "E:\b\site.tif" both map to "SITE". The second file then reuses the first file's
        ' definition, whatever its path.
        Dim Namki As String = UCase(Path.GetFileNameWithoutExtension(WrkDat.ImgFil))
        Dim ImgDef As RasterImageDef = Nothing
        Dim ImgDoz As ObjectId = ObjectId.Null
        If ImgDic.Contains(Namki) Then
            ImgDoz = ImgDic.GetAt(Namki)
            ImgDef = TrnAct.GetObject(ImgDoz, OpenMode.ForWrite)
        Else
            ImgDef = New RasterImageDef
            ImgDef.SourceFileName = WrkDat.ImgFil
            ImgDoz = ImgDic.SetAt(Namki, ImgDef)
            ' The definition is loaded so that its pixel size and resolution can be read for
            ' scaling below.
            ImgDef.Load()
            TrnAct.AddNewlyCreatedDBObject(ImgDef, True)
        End If

        Using ImgRst As New RasterImage
            ImgRst.ImageDefId = ImgDoz

            ' When Scale is above zero, Width and Height are worked out from the image. Pixels are
            ' divided by pixels per inch (25.4 / mm per pixel) and multiplied by Scale. For
            ' example, 1000 px at 0.254 mm/px gives 100 px per inch, so 10 units, and 20 units at
            ' Scale 2. Otherwise the given Width and Height are used.
            If WrkDat.Scale > 0 Then
                ImgDef = TrnAct.GetObject(ImgDoz, OpenMode.ForRead)
                WrkDat.Width = ImgDef.Size.X / (25.4 / ImgDef.ResolutionMMPerPixel.X) * WrkDat.Scale
                WrkDat.Height = ImgDef.Size.Y / (25.4 / ImgDef.ResolutionMMPerPixel.Y) * WrkDat.Scale
            End If

            Dim InsPnt3d As New Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
            Dim ApzX, ApzY As Vector3d
            ' The width and height vectors are rotated about the insertion point; the terms
            ' multiplied by 0 drop out. X becomes (W·cos, W·sin) and Y becomes (−H·sin, H·cos), so
            ' at 90 degrees X = (0, W) and Y = (−H, 0).
            If WrkDat.Rotate = 0 Then
                ApzX = New Vector3d(WrkDat.Width, 0, 0)
                ApzY = New Vector3d(0, WrkDat.Height, 0)
            Else
                Dim ApzRd As Double = Deg2Rad(WrkDat.Rotate)
                Dim NewXPoz As Double = System.Math.Cos(ApzRd) * WrkDat.Width - System.Math.Sin(ApzRd) * 0
                Dim NewYPoz As Double = System.Math.Sin(ApzRd) * WrkDat.Width + System.Math.Cos(ApzRd) * 0
                ApzX = New Vector3d(NewXPoz, NewYPoz, 0)
                NewXPoz = System.Math.Cos(ApzRd) * 0 - System.Math.Sin(ApzRd) * WrkDat.Height
                NewYPoz = System.Math.Sin(ApzRd) * 0 + System.Math.Cos(ApzRd) * WrkDat.Height
                ApzY = New Vector3d(NewXPoz, NewYPoz, 0)
            End If

            ' The origin is the image's insertion corner, and the two vectors set both its size
            ' and its direction in the drawing.
            ImgRst.Orientation = New CoordinateSystem3d(InsPnt3d, ApzX, ApzY)
            ' The layer id comes from LayerCheckOidX for the layer named in WrkDat.
            ImgRst.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
            ImgRst.ImageTransparency = WrkDat.UseTrn

            ' The image is made database-resident (appended and added to the transaction) before
            ' AssociateRasterDef links it to its definition.
            BlkRec.AppendEntity(ImgRst)
            TrnAct.AddNewlyCreatedDBObject(ImgRst, True)
            ImgRst.AssociateRasterDef(ImgDef)
            ImgRst.ImageTransparency = WrkDat.UseTrn
            Retval = ImgRst.ObjectId
        End Using
        Return Retval
    End Function

    ''' <summary>
    ''' Same pattern as ImageAddX for a block insert: it resolves the space, passes the optional
    ''' attribute dictionary to the overload, commits and returns the insert's handle as a Long.
    ''' </summary>
    Public Function InsertAddX(DrwSpc As String, WrkDat As DsInsertX, Optional AttDic As Dictionary(Of String, String) = Nothing) As Long
        Dim Retval As Long = -1
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkRec As BlockTableRecord = GetBlockRecordX(DatBas, TrnAct, DrwSpc, OpenMode.ForWrite)
            Dim InsOid As ObjectId = InsertAddX(DatBas, TrnAct, BlkRec, WrkDat, AttDic)
            Retval = InsOid.Handle.Value
            TrnAct.Commit()
        End Using
        Return Retval
    End Function

End Module
