' Shows a preview of the image linked to the drawing entity under the cursor. On load, the form
' subscribes to document creation and attaches a point-monitor handler to the current drawing and
' to each new one. On every cursor move, the handler reads the first picked entity and looks for a
' hyperlink, or a string in its extended data, that ends in a listed image extension. It resolves
' relative paths against the drawing's name, then shows the image in PicBox and its path in
' FilLbl.
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class ImgBrowse

    Private ObjKey As String = "ImgLnkBro"
    ''' <summary>
    ''' Entries are compared with the last three characters of a link, upper-cased, so "plan.jpeg"
    ''' is tested as "PEG".
    ''' </summary>
    Private ExtLst As List(Of String) = SupExtImage.ImageExtensions
    ''' <summary>
    ''' Registered application name whose extended data is searched when an entity has no
    ''' hyperlinks.
    ''' </summary>
    Private Const RegNam As String = "DSTP_LINK"

    Private Sub DocActivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
    End Sub

    Private Sub DocCreated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        ' When called with Nothing from the load handler, it falls back to the active document, so
        ' the drawing already open also gets the hover handler.
        Dim Doc As Autodesk.AutoCAD.ApplicationServices.Document = If(e IsNot Nothing, e.Document, Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        AddHandler Doc.Editor.PointMonitor, New Autodesk.AutoCAD.EditorInput.PointMonitorEventHandler(AddressOf HoverCallBack)
    End Sub

    Private Sub DocToBeDestroyed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The help topic is selected by ObjKey.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub HoverCallBack(ByVal sender As System.Object, ByVal e As Autodesk.AutoCAD.EditorInput.PointMonitorEventArgs)
        Try
            ' Only the first picked entity is examined.
            Dim Res() As FullSubentityPath = e.Context.GetPickedEntities
            If Res.Length > 0 Then
                Dim SubPat As FullSubentityPath = Res(0)
                Using Tr As Transaction = SupExtEditor.ActEdt.Document.TransactionManager.StartTransaction
                    Dim LinkFile As String
                    Dim Ent As Entity = Tr.GetObject(SubPat.GetObjectIds()(0), OpenMode.ForRead)
                    LinkFile = ""
                    ' Hyperlinks take priority; extended data is read only when the entity has no
                    ' hyperlinks at all. The first matching link ends the search.
                    If Ent.Hyperlinks.Count > 0 Then
                        Using Lnks As HyperLinkCollection = Ent.Hyperlinks
                            For Each Lnk As HyperLink In Lnks
                                ' Requiring more than three characters keeps the Substring start
                                ' index positive and skips names that are only an extension.
                                If Lnk.Name.Length > 3 Then
                                    Dim Ext As String = Lnk.Name.ToUpper.Substring(Lnk.Name.Length - 3, 3)
                                    If ExtLst.Contains(Ext) Then
                                        LinkFile = Lnk.Name
                                        Exit For
                                    End If
                                End If
                            Next
                        End Using
                    ElseIf Ent.XData IsNot Nothing Then
                        If Ent.XData.ToString.Contains(RegNam) Then
                            Dim XDatSet As Array = Ent.GetXDataForApplication(RegNam).AsArray
                            If XDatSet.Length > 0 Then
                                For Each TypVal As TypedValue In XDatSet
                                    ' 1000 is the DXF group code for an extended-data string.
                                    If TypVal.TypeCode = 1000 Then
                                        Dim Str As String = TypVal.Value.ToString
                                        If Str.Length > 3 Then
                                            Dim Ext As String = Str.ToUpper.Substring(Str.Length - 3, 3)
                                            If ExtLst.Contains(Ext) Then
                                                LinkFile = Str
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                    If SupExtStrings.IsValid(LinkFile) Then
                        ' A relative link is resolved against the active drawing's full file name.
                        If SupGenSystem.IsRelativeName(LinkFile) Then LinkFile = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt), LinkFile)
                        If IO.File.Exists(LinkFile) Then
                            ' The previous image is disposed before it is replaced, so its
                            ' resources are released on each hover.
                            If PicBox.Image IsNot Nothing Then
                                PicBox.Image.Dispose()
                                PicBox.Image = Nothing
                            End If
                            If IO.Path.GetExtension(LinkFile).ToUpper = ".GIF" Then
                                PicBox.Image = New Bitmap(LinkFile)
                            Else
                                ' Opening with ReadWrite sharing lets files that another process
                                ' holds open be read. Copying into a new Bitmap lets the stream
                                ' and the decoded image be closed right away.
                                Using fs As IO.FileStream = New IO.FileStream(LinkFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                                    Using Img As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
                                        PicBox.Image = New Bitmap(Img)
                                    End Using
                                End Using
                            End If
                            ' Shows the resolved path, not the raw link text.
                            FilLbl.Text = LinkFile
                        End If
                    End If
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set DocumentManager event handlers
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        ' The direct call covers the document that was already open before the event was
        ' subscribed.
        DocCreated(Nothing, Nothing)
    End Sub

End Class
