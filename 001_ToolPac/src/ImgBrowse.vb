' Shows a preview of an image file linked to whatever entity the cursor is over in a BricsCAD
' drawing. On load, the class subscribes to document creation and hooks the active document's
' point monitor, so every drawing's editor feeds hover events into HoverCallBack. For the first
' hovered entity, the callback takes the first hyperlink whose last three letters match the image
' extension list. Extended data under the registered name is read only when the entity has no
' hyperlinks. A relative link is resolved against the drawing's full name, then the file is loaded
' into PicBox and its path is shown in FilLbl.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.Collections.Generic

Public Class ImgBrowse
    ''' <summary>
    ''' Registered application name, used both for the text check on the XData and to fetch that
    ''' application's values.
    ''' </summary>
    Private Const RegNam As String = "DSTP_LINK"
    Dim ObjKey As String = "ImgLnkBro"
    ''' <summary>
    ''' Links are matched on their last three characters in upper case, so "C:\a\plan.png" is tested
    ''' as "PNG".
    ''' </summary>
    Dim ExtLst As List(Of String) = SupExtImage.ImageExtensions
    Private Sub Help_Click(sender As Object, e As EventArgs)
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub DocCreated(
    ByVal sender As Object,
    ByVal e As DocumentCollectionEventArgs
    )
        ' A call with no event arguments, as from MainForm_Load, hooks the currently active
        ' document instead.
        Dim doc As Document = If(e IsNot Nothing, e.Document, Application.DocumentManager.MdiActiveDocument)
        AddHandler doc.Editor.PointMonitor,
                    New PointMonitorEventHandler(AddressOf HoverCallBack)
    End Sub

    Private Sub DocToBeDestroyed(
    ByVal sender As Object,
    ByVal e As DocumentCollectionEventArgs
    )
    End Sub

    Private Sub DocActivated(
    ByVal sender As Object,
    ByVal e As DocumentCollectionEventArgs
    )
    End Sub
    Private Sub HoverCallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        Try
            ' Only the first picked path is inspected, and only the first object id within it.
            Dim p_MostRecentResult() As FullSubentityPath = e.Context.GetPickedEntities
            If p_MostRecentResult.Length > 0 Then
                Dim res As FullSubentityPath = p_MostRecentResult(0)
                Using acTrans As Teigha.DatabaseServices.Transaction = SupExtEditor.ActEdt.Document.TransactionManager.StartTransaction()
                    Dim acEnt As Teigha.DatabaseServices.Entity = CType(acTrans.GetObject(res.GetObjectIds()(0),
                        OpenMode.ForRead),
                        Teigha.DatabaseServices.Entity)
                    Dim strPath As String = ""
                    ' Hyperlinks take priority, and XData is consulted only when the entity has
                    ' none.
                    If acEnt.Hyperlinks.Count > 0 Then
                        Using hls As HyperLinkCollection = acEnt.Hyperlinks
                            For Each hyp As HyperLink In hls
                                ' The length check keeps Substring in range; for "a.png", with
                                ' length 5, it reads from index 2 and yields "PNG".
                                If hyp.Name.Length > 3 Then
                                    Dim Ext = hyp.Name.ToUpper.Substring(hyp.Name.Length - 3, 3)
                                    If ExtLst.Contains(Ext) Then
                                        strPath = hyp.Name ' set it to the first one found
                                        Exit For
                                    End If
                                End If
                            Next
                        End Using
                    ElseIf acEnt.XData IsNot Nothing Then
                        If acEnt.XData.ToString.Contains(RegNam) Then
                            Dim acArr As Array = acEnt.GetXDataForApplication(RegNam).AsArray
                            If acArr.Length > 0 Then
                                For Each typVal As TypedValue In acArr
                                    ' Group code 1000 marks a string value in XData, the only kind
                                    ' tested as a link.
                                    If typVal.TypeCode = 1000 Then
                                        Dim LnkStr As String = typVal.Value.ToString
                                        If LnkStr.Length > 3 Then
                                            Dim Ext = LnkStr.ToUpper.Substring(LnkStr.Length - 3, 3)
                                            If ExtLst.Contains(Ext) Then
                                                strPath = LnkStr ' set it to the first one found
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If

                    If SupExtStrings.IsValid(strPath) Then
                        If SupGenSystem.IsRelativeName(strPath) Then
                            ' A relative link is rebuilt from the active drawing's full file name.
                            strPath = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt), strPath)
                        End If
                        If IO.File.Exists(strPath) Then
                            ' The previous image is disposed before being replaced, so each hover
                            ' does not accumulate bitmaps.
                            If PicBox.Image IsNot Nothing Then
                                PicBox.Image.Dispose()
                                PicBox.Image = Nothing
                            End If
                            If IO.Path.GetExtension(strPath).ToUpper = ".GIF" Then
                                PicBox.Image = New Bitmap(strPath)
                            Else
                                ' Non-GIF files are read through a shared-read stream and copied
                                ' into a new Bitmap, so the file is no longer held once both Using
                                ' blocks close.
                                Using fs As New IO.FileStream(strPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                                    Using img As Image = Bitmap.FromStream(fs)
                                        PicBox.Image = New Bitmap(img)
                                    End Using
                                End Using
                            End If
                            FilLbl.Text = strPath
                        End If
                    End If
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' New drawings get their point monitor hooked through DocCreated.
        AddHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        ' DocCreated hooks the active document when called without event arguments, so this direct
        ' call covers the drawing already open at load.
        DocCreated(Nothing, Nothing)
    End Sub

    Private Sub ImgBrowse_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        ' Only the document-creation subscription is removed here.
        RemoveHandler Application.DocumentManager.DocumentCreated, AddressOf DocCreated
    End Sub

End Class
