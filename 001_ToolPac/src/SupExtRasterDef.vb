' Reads and replaces the image behind a raster image definition and refreshes the image entities
' that use it. SetBitmap unloads the definition, changes its file or its source name, reloads it
' and then calls ReferenceUpdate. ReferenceCount and ReferenceUpdate find those entities by
' selecting every IMAGE entity in the active document and matching their ImageDefId. Unload works
' on a whole image dictionary by file name.
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports System.Drawing
Imports Teigha.Runtime
Imports System.Collections
Public Module SupExtRasterDef

    Public Function GetBitmap(ByVal ImgDef As RasterImageDef) As Bitmap
        GetBitmap = SupExtImage.LoadByStream(ImgDef.ActiveFileName)
    End Function
    ''' <summary>
    ''' Returns 0 when the selection fails, including when the drawing has no IMAGE entities.
    ''' Opening the selected objects needs an active transaction.
    ''' </summary>
    Public Function ReferenceCount(ByVal ImgDef As RasterImageDef) As Integer
        Dim SltFil As Bricscad.EditorInput.SelectionFilter
        Dim SltRes As Bricscad.EditorInput.PromptSelectionResult
        Dim SltTvs As System.Collections.Generic.List(Of Teigha.DatabaseServices.TypedValue)
        Dim SltObj As ObjectId
        Dim ImgObj As RasterImage
        Dim RtnVal As Integer

        RtnVal = 0
        SltTvs = New System.Collections.Generic.List(Of Teigha.DatabaseServices.TypedValue)
        SltTvs.Add(New Teigha.DatabaseServices.TypedValue(DxfCode.Start, "IMAGE"))
        SltFil = New Bricscad.EditorInput.SelectionFilter(SltTvs.ToArray)
        SltRes = SupExtEditor.ActEdt().SelectAll(SltFil)
        If SltRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
            For Each SltObj In SltRes.Value.GetObjectIds
                ImgObj = SltObj.GetObject(OpenMode.ForRead)
                If ImgObj.ImageDefId.Equals(ImgDef.ObjectId) Then
                    RtnVal += 1
                End If
            Next
        End If
        Return RtnVal
    End Function

    Public Sub ReferenceUpdate(ByVal ImgDef As RasterImageDef)
        Dim SltFil As Bricscad.EditorInput.SelectionFilter
        Dim SltRes As Bricscad.EditorInput.PromptSelectionResult
        Dim SltTvs As System.Collections.Generic.List(Of Teigha.DatabaseServices.TypedValue)
        Dim SltObj As ObjectId
        Dim ImgObj As RasterImage

        SltTvs = New System.Collections.Generic.List(Of Teigha.DatabaseServices.TypedValue)
        SltTvs.Add(New Teigha.DatabaseServices.TypedValue(DxfCode.Start, "IMAGE"))
        SltFil = New Bricscad.EditorInput.SelectionFilter(SltTvs.ToArray)
        SltRes = SupExtEditor.ActEdt().SelectAll(SltFil)
        If SltRes.Status = Bricscad.EditorInput.PromptStatus.OK Then
            For Each SltObj In SltRes.Value.GetObjectIds
                ImgObj = SltObj.GetObject(OpenMode.ForRead)
                If ImgObj.ImageDefId.Equals(ImgDef.ObjectId) Then
                    ' A reference on a locked layer is opened too, so that it also shows the
                    ' reloaded file.
                    ImgObj = SltObj.GetObject(OpenMode.ForWrite, False, True)
                    ' Turning the image and the entity off and on again forces a redraw from the
                    ' reloaded file. Afterwards the reference is shown and visible, whatever its
                    ' state was before.
                    ImgObj.ShowImage = False
                    ImgObj.Visible = False
                    ImgObj.Visible = True
                    ImgObj.ShowImage = True
                    SupExtEntity.Update(ImgObj)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The definition is unloaded before its file is overwritten and loaded again afterwards, so
    ''' that it reads the new content. Only after that are the references redrawn.
    ''' </summary>
    Public Sub SetBitmap(ByVal ImgDef As RasterImageDef, ByVal NewBmp As Bitmap)
        ImgDef.UpgradeOpen()
        ImgDef.Unload(True)
        SupExtImage.SaveByStream(NewBmp, ImgDef.ActiveFileName)
        ImgDef.Load()
        SupExtRasterDef.ReferenceUpdate(ImgDef)
    End Sub
    ''' <summary>
    ''' Points the definition at another file instead of rewriting its current file.
    ''' </summary>
    Public Sub SetBitmap(ByVal ImgDef As RasterImageDef, ByVal FilNam As String)
        ImgDef.UpgradeOpen()
        ImgDef.Unload(True)
        ImgDef.SourceFileName = FilNam
        ImgDef.Load()
        SupExtRasterDef.ReferenceUpdate(ImgDef)
    End Sub

    ''' <summary>
    ''' Unloads every definition in the dictionary whose stored source name equals FilNam, ignoring
    ''' case. A relative and an absolute path to the same file do not match.
    ''' </summary>
    Public Sub Unload(ByRef ImgDic As DBDictionary,
                             ByVal FilNam As String)
        Dim ImgEnt As DictionaryEntry
        Dim ImgDef As RasterImageDef

        If ImgDic.Count > 0 Then
            Using ImgDicItr As DbDictionaryEnumerator = ImgDic.GetEnumerator()
                While ImgDicItr.MoveNext
                    ImgEnt = ImgDicItr.Current
                    ' Every entry is opened for write, even one that turns out not to match, and
                    ' each value is cast to a raster image definition.
                    ImgDef = ImgEnt.Value.GetObject(OpenMode.ForWrite)
                    If ImgDef.SourceFileName.ToUpper = FilNam.ToUpper Then
                        ImgDef.Unload(False)
                    End If
                End While
            End Using
        End If
    End Sub

End Module
