' Helpers for AutoCAD raster image definitions: loading the image file as a bitmap, counting the
' entities that reference it, swapping its content or source file, and unloading definitions by
' file name. Both SetBitmap overloads follow the same order: upgrade to write, unload, change the
' file or path, reload, then refresh the referencing images.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Drawing

Public Module SupExtRasterDef

    Public Function GetBitmap(ByVal ImgDef As RasterImageDef) As Bitmap

        GetBitmap = SupExtImage.LoadByStream(ImgDef.ActiveFileName)

    End Function

    Public Function ReferenceCount(ByVal ImgDef As RasterImageDef) As Integer

        Dim EntCnt As Boolean
        ReferenceCount = ImgDef.GetEntityCount(EntCnt)

    End Function
    Public Sub ReferenceUpdate(ByVal ImgDef As RasterImageDef)

        ImgDef.UpdateEntities()

    End Sub
    Public Sub SetBitmap(ByVal ImgDef As RasterImageDef, ByVal NewBmp As Bitmap)

        ImgDef.UpgradeOpen()
        ImgDef.Unload(True)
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

            ' Every definition in the dictionary is opened for write, including those that do not
            ' match. Names are compared case-insensitively through ToUpper.
            For Each DicEnt As DictionaryEntry In ImgDic
                Dim ImgDef As RasterImageDef = DicEnt.Value.GetObject(OpenMode.ForWrite)
                If ImgDef.SourceFileName.ToUpper = FilNam.ToUpper Then
                    ImgDef.Unload(False)
                Else

                End If
            Next

        End If

    End Sub

End Module
