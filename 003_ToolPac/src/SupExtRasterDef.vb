' Reads, replaces and unloads the image files behind AutoCAD raster image definitions. Replacing
' content follows a fixed order: open for write, unload, change the file or source name, reload,
' then refresh the image entities that reference the definition. Unload scans an image dictionary
' and unloads each definition whose source name matches, ignoring case.
Imports Autodesk.AutoCAD.DatabaseServices
Public Module SupExtRasterDef
    Public Function GetBitmap(ByVal ImgDef As RasterImageDef) As Drawing.Bitmap
        Return SupExtImage.LoadByStream(ImgDef.ActiveFileName)
    End Function
    Public Function ReferenceCount(ByVal ImgDef As RasterImageDef) As Integer
        ReferenceCount = 0
        Dim RevBln As Boolean = False
        ReferenceCount = ImgDef.GetEntityCount(RevBln)
    End Function
    Public Sub ReferenceUpdate(ByVal ImgDef As RasterImageDef)
        ImgDef.UpdateEntities()
    End Sub
    Public Sub SetBitmap(ByVal ImgDef As RasterImageDef, ByVal NewBmp As Drawing.Bitmap)
        ImgDef.UpgradeOpen()
        ImgDef.Unload(True)
        ' The definition is unloaded first, so the new bitmap can be written over the active file
        ' before it is reloaded.
        SupExtImage.SaveByStream(NewBmp, ImgDef.ActiveFileName)
        ImgDef.Load()
        ReferenceUpdate(ImgDef)
    End Sub
    Public Sub SetBitmap(ByVal ImgDef As RasterImageDef, ByVal FilNam As String)
        ImgDef.UpgradeOpen()
        ImgDef.Unload(True)
        ImgDef.SourceFileName = FilNam
        ImgDef.Load()
        ReferenceUpdate(ImgDef)
    End Sub
    Public Sub Unload(ByRef ImgDic As DBDictionary, ByVal FilNam As String)
        If ImgDic.Count > 0 Then
            For Each CurEnt As DictionaryEntry In ImgDic
                Dim CurDef As RasterImageDef = CurEnt.Value.GetObject(OpenMode.ForWrite)
                Dim IfNam As String = CurDef.SourceFileName
                If IfNam.ToUpper = FilNam.ToUpper Then
                    CurDef.Unload(False)
                End If
            Next CurEnt
        End If
    End Sub
End Module
