' Shows a preview of the image linked to whatever entity sits under the cursor in an AutoCAD
' drawing. On form load a document-created handler is registered and also called once for the
' current drawing, so that it attaches HoverCallBack to the editor's PointMonitor event. Each
' cursor move takes the first picked entity and looks for a file name with an allowed extension.
' It checks the entity's hyperlinks first and, only when there are none, the string values of its
' DSTP_LINK xdata. A relative name is resolved against the drawing, and the file is loaded into
' PicBox with its path shown in FilLbl.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Public Class ImgBrowse

    ''' <summary>
    ''' Key passed with the active editor to ShowHelp when Help_Click runs.
    ''' </summary>
    Private ObjKey As String = "ImgLnkBro"

    ''' <summary>
    ''' Entries are compared with the last three characters of a name, upper-cased and without the
    ''' dot, so only three-character uppercase entries can ever match.
    ''' </summary>
    Private ExtLst As List(Of String) = ImageExtensions() ' povolene koncovky obrazku

    ''' <summary>
    ''' Registered application name whose xdata is searched for a link when the entity has no
    ''' hyperlinks.
    ''' </summary>
    Private Const RegNam As String = "DSTP_LINK"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub DocActivated(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
    End Sub

    Private Sub DocCreated(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        ' MainForm_Load calls this with e as Nothing, so the active document also gets the hover
        ' handler, not just documents created later.
        Dim doc As Document = If(e IsNot Nothing, e.Document, Core.Application.DocumentManager.MdiActiveDocument)
        AddHandler doc.Editor.PointMonitor, AddressOf HoverCallBack
    End Sub

    Private Sub DocToBeDestroyed(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs)
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ' vycita data o hyperlinku pri najechani na zaznam
    Private Sub HoverCallBack(sender As Object, e As PointMonitorEventArgs)

        ' An exception during a hover, such as a failed image load, is caught and ignored, so the
        ' previous preview stays.
        Try

            ' Only the first picked entity is used, and only the first object id in its path.
            Dim pFullPaths() As FullSubentityPath = e.Context.GetPickedEntities
            If pFullPaths.Length > 0 Then
                Dim pFullPath As FullSubentityPath = pFullPaths(0)

                Using tr As Transaction = ActEdt.Document.TransactionManager.StartTransaction
                    Dim ent As Entity = CType(tr.GetObject(pFullPath.GetObjectIds()(0), OpenMode.ForRead), Entity)
                    Dim LnkStr As String = ""
                    ' z hyperlinku
                    If ent.Hyperlinks.Count > 0 Then
                        Using coll As HyperLinkCollection = ent.Hyperlinks
                            For Each ol As HyperLink In coll
                                ' The name must be longer than three characters. For
                                ' "C:\x\plan.jpg" the check takes "JPG", while "photo.jpeg" gives
                                ' "PEG".
                                If ol.Name.Length > 3 Then
                                    Dim ext As String = ol.Name.ToUpper.Substring(ol.Name.Length - 3, 3)
                                    If ExtLst.Contains(ext) Then
                                        LnkStr = ol.Name
                                        Exit For
                                    End If
                                End If
                            Next
                        End Using

                    Else
                        ' ziskani dat z xdat    
                        If ent.XData IsNot Nothing Then
                            ' The text of the whole xdata is checked for the application name
                            ' before that application's part is fetched.
                            If ent.XData.ToString.Contains(RegNam) Then
                                Dim myArray As Array = ent.GetXDataForApplication(RegNam).AsArray
                                If myArray.Length > 0 Then
                                    For Each tv As TypedValue In myArray
                                        ' Code 1000 marks a string value in xdata. The first
                                        ' string ending in an allowed extension becomes the link.
                                        If tv.TypeCode = 1000 Then
                                            Dim txt As String = tv.Value.ToString()
                                            If txt.Length > 3 Then
                                                Dim ext As String = txt.ToUpper.Substring(txt.Length - 3, 3)
                                                If ExtLst.Contains(ext) Then
                                                    LnkStr = txt
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If

                    If IsValid(LnkStr) Then

                        ' A relative link is passed to GetRelativeRev together with FullName of
                        ' the active editor before the existence check.
                        If IsRelativeName(LnkStr) Then
                            LnkStr = GetRelativeRev(FullName(ActEdt), LnkStr)
                        End If

                        ' When the file is missing, the previous image and label are left
                        ' unchanged.
                        If IO.File.Exists(LnkStr) Then

                            ' The old bitmap is disposed before it is replaced, so its resources
                            ' are released on every hover.
                            If PicBox.Image IsNot Nothing Then
                                PicBox.Image.Dispose()
                                PicBox.Image = Nothing
                            End If

                            If IO.Path.GetExtension(LnkStr).ToUpper = ".GIF" Then
                                ' gif ma bug MS - zamkne soubor
                                PicBox.Image = New System.Drawing.Bitmap(LnkStr)
                            Else
                                ' Image.FromStream needs its stream for the image's whole
                                ' lifetime, so the image is copied into a new Bitmap and the file
                                ' can be closed. FileShare.ReadWrite lets other programs keep
                                ' writing the file.
                                Using fs As New IO.FileStream(LnkStr, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                                    Using img As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
                                        PicBox.Image = New System.Drawing.Bitmap(img)
                                    End Using
                                End Using
                            End If

                            FilLbl.Text = LnkStr

                        End If

                    End If


                End Using

            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' This covers drawings opened later; the direct call below covers the drawing already
        ' active.
        AddHandler Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        DocCreated(Nothing, Nothing)

    End Sub
End Class
