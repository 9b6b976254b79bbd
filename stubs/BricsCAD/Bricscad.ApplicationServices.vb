' Stand-in for the host's application API (Bricscad.ApplicationServices): the application, its documents,
' system variables, dialogs and the document and command events.
Imports System.Windows.Forms
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices

Namespace Bricscad.ApplicationServices

    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)
    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)
    Public Delegate Sub LispWillStartEventHandler(sender As Object, e As LispWillStartEventArgs)
    Public Delegate Sub SystemVariableChangedEventHandler(sender As Object, e As SystemVariableChangedEventArgs)

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs
        Public ReadOnly Property Document As Document
        Public Sub New(doc As Document)
            Document = doc
        End Sub
    End Class

    Public Class CommandEventArgs
        Inherits EventArgs
        Public ReadOnly Property GlobalCommandName As String
        Public Sub New(name As String)
            GlobalCommandName = name
        End Sub
    End Class

    Public Class LispWillStartEventArgs
        Inherits EventArgs
        Public ReadOnly Property FirstLine As String
        Public Sub New(firstLine As String)
            Me.FirstLine = firstLine
        End Sub
    End Class

    Public Class SystemVariableChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Name As String
        Public ReadOnly Property Changed As Boolean
        Public Sub New(name As String, changed As Boolean)
            Me.Name = name
            Me.Changed = changed
        End Sub
    End Class

    Public NotInheritable Class Application
        Private Shared ReadOnly mDocs As New DocumentCollection()
        Private Shared ReadOnly mVars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"OSMODE", 4133}, {"LUPREC", 4}, {"LUNITS", 2}, {"AUNITS", 0}, {"AUPREC", 0}, {"ORTHOMODE", 0}, {"SNAPMODE", 0},
            {"PICKSTYLE", 1}, {"DELOBJ", 1}, {"CMDNAMES", ""}, {"_VERNUM", "19.1.06"}, {"LOGINNAME", Environment.UserName},
            {"CVPORT", 2}, {"CTABLESTYLE", "Standard"}, {"UCSICON", 3}, {"SNAPUNIT", "1,1"}, {"RIBBONSTATE", 0},
            {"REFEDITNAME", ""}, {"PSTYLEMODE", 1}, {"PDSIZE", 0.0}, {"OSNAPZ", 0}, {"OFFSETDIST", -1.0}, {"NAVVCUBEDISPLAY", 0},
            {"NAVBARDISPLAY", 0}, {"MLEADERSCALE", 1.0}, {"MENUBAR", 0}, {"LAYOUTREGENCTL", 2}, {"HPSCALE", 1.0},
            {"HPNAME", "ANSI31"}, {"HPANG", 0.0}, {"FILLETRAD", 0.0}, {"FIELDDISPLAY", 1}, {"DYNMODE", 0}, {"DIMTXSTY", "Standard"},
            {"DIMTAD", 0}, {"DIMSCALE", 1.0}, {"COLORTHEME", 0}, {"CMLSCALE", 1.0}, {"BKGCOLOR", 0}, {"APERTURE", 10},
            {"LWUNITS", 1}, {"VPCONTROL", 1}, {"FILEDIA", 1}, {"CMDECHO", 1}, {"SCREENSIZE", New Teigha.Geometry.Point3d(800, 600, 0)}, {"VIEWSIZE", 10.0},
            {"VIEWCTR", New Teigha.Geometry.Point3d(0, 0, 0)}, {"LIMMIN", New Teigha.Geometry.Point2d(0, 0)}, {"LIMMAX", New Teigha.Geometry.Point2d(12, 9)},
            {"SRCHPATH", AppDomain.CurrentDomain.BaseDirectory}, {"MODEMACRO", ""}}

        ''' An error thrown in a dialog's or a palette's event handler is reported on the command line, as the host
        ''' does, and the session goes on.
        Shared Sub New()
            AddHandler System.Windows.Forms.Application.ThreadException, Sub(sender, e) Console.WriteLine(vbLf & "; error: " & e.Exception.Message)
        End Sub

        Public Shared Event SystemVariableChanged As SystemVariableChangedEventHandler

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return mDocs
            End Get
        End Property

        Public Shared ReadOnly Property Version As Version
            Get
                ' This stub always reports version 19.1, whereas the real property reports the
                ' version of the host that is running.
                Return New Version(19, 1)
            End Get
        End Property

        Public Shared Function GetSystemVariable(name As String) As Object
            Dim doc = mDocs.MdiActiveDocument
            Dim db = doc?.Database
            Select Case name.ToUpperInvariant()
                Case "DWGNAME" : Return IO.Path.GetFileName(doc?.Name)
                Case "DWGPREFIX" : Return IO.Path.GetDirectoryName(IO.Path.GetFullPath(doc.Name)) & IO.Path.DirectorySeparatorChar
                Case "DWGTITLED" : Return If(db IsNot Nothing AndAlso db.Filename <> "", 1, 0)
                ' DBMOD is always 0 in this stub, so edits never mark the drawing as modified; the
                ' real host sets bits in this value as the drawing changes.
                Case "DBMOD" : Return 0
                Case "ACADPREFIX" : Return GetSystemVariable("SRCHPATH")
                Case "ROAMABLEROOTPREFIX"
                    ' The host's support folder, with the plot styles folder that the host keeps in it.
                    Dim root = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
                    IO.Directory.CreateDirectory(IO.Path.Combine(root, "Plotters", "Plot Styles"))
                    Return root
                Case "MYDOCUMENTSPREFIX" : Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                Case "CLAYER" : Return RecordName(db, db.Clayer)
                Case "TEXTSTYLE" : Return RecordName(db, db.Textstyle)
                Case "CELTYPE" : Return RecordName(db, db.Celtype)
                Case "CTABLESTYLE" : If db IsNot Nothing AndAlso db.Vars.ContainsKey(name) Then Return DirectCast(db.Objects(db.Tablestyle.Handle.Value), TableStyle).Name
                Case "CTAB"
                    Return DirectCast(db.Objects(DirectCast(db.Objects(db.CurrentSpaceId.Handle.Value), BlockTableRecord).LayoutId.Handle.Value), Layout).LayoutName
                Case "EXTMIN", "EXTMAX", "VSMIN", "VSMAX"
                    Return DrawingExtents(db, name.ToUpperInvariant().EndsWith("MIN"))
            End Select
            If db IsNot Nothing AndAlso db.Vars.ContainsKey(name) Then Return db.Vars(name)
            If mVars.ContainsKey(name) Then Return mVars(name)
            ' A variable that the stand-in doesn't hold has no value (until it is set).
            Return Nothing
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            Dim db = mDocs.MdiActiveDocument?.Database
            Select Case name.ToUpperInvariant()
                Case "CLAYER" : db.Clayer = DirectCast(db.Objects(db.LayerTableId.Handle.Value), LayerTable)(CStr(value))
                Case "TEXTSTYLE" : db.Textstyle = DirectCast(db.Objects(db.TextStyleTableId.Handle.Value), TextStyleTable)(CStr(value))
                Case "CELTYPE" : db.Celtype = DirectCast(db.Objects(db.LinetypeTableId.Handle.Value), LinetypeTable)(CStr(value))
                Case "CTABLESTYLE" : db.Tablestyle = DirectCast(db.Objects(db.TableStyleDictionaryId.Handle.Value), DBDictionary).GetAt(CStr(value))
                Case "CTAB" : LayoutManager.Current.CurrentLayout = CStr(value)
                Case Else
                    If db IsNot Nothing AndAlso db.Vars.ContainsKey(name) Then
                        db.Vars(name) = value
                    Else
                        mVars(name) = value
                    End If
            End Select
            RaiseEvent SystemVariableChanged(Nothing, New SystemVariableChangedEventArgs(name, True))
        End Sub

        Private Shared Function RecordName(db As Database, id As ObjectId) As String
            Return DirectCast(db.Objects(id.Handle.Value), SymbolTableRecord).Name
        End Function

        Private Shared Function DrawingExtents(db As Database, wantMin As Boolean) As Teigha.Geometry.Point3d
            Dim ext As Extents3d? = Nothing
            For Each id In DirectCast(db.Objects(db.CurrentSpaceId.Handle.Value), BlockTableRecord)
                Try
                    Dim e = DirectCast(db.Objects(id.Handle.Value), Entity).GeometricExtents
                    If ext Is Nothing Then
                        ext = e
                    Else
                        Dim x = ext.Value
                        x.AddExtents(e)
                        ext = x
                    End If
                Catch ex As Teigha.Runtime.Exception
                End Try
            Next
            If ext Is Nothing Then Return New Teigha.Geometry.Point3d(0, 0, 0)
            Return If(wantMin, ext.Value.MinPoint, ext.Value.MaxPoint)
        End Function

        Public Shared Function ShowModalDialog(form As Form) As DialogResult
            Return form.ShowDialog()
        End Function
        Public Shared Function ShowModalDialog(owner As IWin32Window, form As Form) As DialogResult
            Return form.ShowDialog(owner)
        End Function
        ''' <summary>
        ''' The persistSizeAndPosition argument is ignored here, so the dialog opens at its default
        ''' size and place each time; the real host stores and restores the size and position when
        ''' it is set.
        ''' </summary>
        Public Shared Function ShowModalDialog(owner As IWin32Window, form As Form, persistSizeAndPosition As Boolean) As DialogResult
            Return form.ShowDialog(owner)
        End Function
        Public Shared Sub ShowModelessDialog(form As Form)
            form.Show()
        End Sub
        Public Shared Sub ShowModelessDialog(owner As IWin32Window, form As Form)
            form.Show(owner)
        End Sub
        ''' <summary>
        ''' As with the modal overload, persistSizeAndPosition is ignored here, whereas the real
        ''' host remembers the window's size and position.
        ''' </summary>
        Public Shared Sub ShowModelessDialog(owner As IWin32Window, form As Form, persistSizeAndPosition As Boolean)
            form.Show(owner)
        End Sub
        Public Shared Sub ShowAlertDialog(message As String)
            ' The message goes to the console, and the call returns at once; the real host shows a
            ' modal alert box that waits for the user.
            Console.WriteLine(message)
        End Sub
        ' Help opens no viewer here: it says which topic of which file it would show.
        Public Shared Sub InvokeHelp(helpFile As String, topic As String)
            Console.WriteLine("Help: " & helpFile & " [" & topic & "]")
        End Sub
        ''' <summary>
        ''' The body is empty in this stub, so nothing is redrawn; the real host refreshes its
        ''' display here.
        ''' </summary>
        Public Shared Sub UpdateScreen()
        End Sub
        ''' <summary>
        ''' The body is empty in this stub, so no pending window messages are handled; the real host
        ''' processes queued messages before it returns.
        ''' </summary>
        Public Shared Sub DoEvents()
        End Sub

        Public Shared ReadOnly Property MainWindow As New Window()

        ''' The host's automation object, reached late-bound by the plug-in.
        Public Shared ReadOnly Property AcadApplication As Object
            Get
                Return HostAutomation.Instance
            End Get
        End Property

        ''' Partial menus are the automation object's menu groups, each named after its file; a file that isn't there loads none.
        Public Shared Function LoadPartialMenu(menuFile As String) As Boolean
            If Not IO.File.Exists(menuFile) Then
                Console.WriteLine("Menu file not found: " & menuFile)
                Return False
            End If
            Console.WriteLine("Menu group " & HostAutomation.Instance.MenuGroups.Load(menuFile).Name & " loaded from " & menuFile)
            Return True
        End Function
        Public Shared Function UnloadPartialMenu(menuGroupName As String) As Boolean
            Return HostAutomation.Instance.MenuGroups.Remove(menuGroupName)
        End Function
    End Class

    ''' The host's main window, as far as the plug-in asks of it: a plain window with the host's title, shown from
    ''' start-up on. It stays while the host runs (the end of input ends the host).
    Public Class Window
        Private ReadOnly mForm As New Form() With {.Text = "BricsCAD", .Size = New System.Drawing.Size(1280, 1024)}
        Friend Sub New()
            AddHandler mForm.FormClosing, Sub(sender, e) e.Cancel = True
            mForm.Show()
        End Sub
        ''' The shown window, which the host's palettes float over.
        Friend ReadOnly Property HostForm As Form
            Get
                Return mForm
            End Get
        End Property
        Public Property Text As String
            Get
                Return mForm.Text
            End Get
            Set(value As String)
                mForm.Text = value
            End Set
        End Property
        Public ReadOnly Property Handle As IntPtr
            Get
                Return mForm.Handle
            End Get
        End Property
        Public Function GetSize() As System.Drawing.Size
            Return mForm.Size
        End Function
        Public Function GetLocation() As System.Drawing.Point
            Return mForm.Location
        End Function
    End Class

    ''' The host's automation (COM) object, as far as the plug-in calls it.
    Public Class HostAutomation
        Friend Shared ReadOnly Instance As New HostAutomation()
        Public ReadOnly Property MenuGroups As New HostMenuGroups()
        Public ReadOnly Property Documents As New HostAutomationDocuments()
        ''' Shows the window between two corners (x, y) in the active drawing.
        Public Sub ZoomWindow(lowerLeft As Double(), upperRight As Double())
            Application.DocumentManager.MdiActiveDocument.Editor.SetCurrentView(New Teigha.DatabaseServices.ViewTableRecord With {
                .CenterPoint = New Teigha.Geometry.Point2d((lowerLeft(0) + upperRight(0)) / 2, (lowerLeft(1) + upperRight(1)) / 2),
                .Width = Math.Abs(upperRight(0) - lowerLeft(0)), .Height = Math.Abs(upperRight(1) - lowerLeft(1))})
        End Sub
        ''' Centres the active drawing's view on a point (x, y), magnify drawing units high.
        Public Sub ZoomCenter(center As Double(), magnify As Double)
            Application.DocumentManager.MdiActiveDocument.Editor.SetCurrentView(New Teigha.DatabaseServices.ViewTableRecord With {
                .CenterPoint = New Teigha.Geometry.Point2d(center(0), center(1)), .Height = magnify})
        End Sub
    End Class

    ''' The automation object's open drawings: opening one makes it a document of the host.
    Public Class HostAutomationDocuments
        Public Function Open(fileName As String, Optional forReadOnly As Boolean = False) As Object
            Return Application.DocumentManager.Open(fileName, forReadOnly).AcadDocument
        End Function
    End Class

    Public Class HostAutomationDocument
        Private ReadOnly mDoc As Document
        Friend Sub New(doc As Document)
            mDoc = doc
        End Sub
        Public Sub Close(saveChanges As Boolean, Optional fileName As String = Nothing)
            If saveChanges Then
                mDoc.CloseAndSave(If(fileName, mDoc.Name))
            Else
                mDoc.CloseAndDiscard()
            End If
        End Sub
    End Class

    Public Class HostMenuGroups
        Implements IEnumerable
        Private ReadOnly mGroups As New List(Of HostMenuGroup)
        Public Function Load(fileName As String) As HostMenuGroup
            Dim g As New HostMenuGroup With {.Name = IO.Path.GetFileNameWithoutExtension(fileName), .MenuFileName = fileName}
            mGroups.Add(g)
            Return g
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return mGroups.Count
            End Get
        End Property
        Friend Function Remove(name As String) As Boolean
            Return mGroups.RemoveAll(Function(g) String.Equals(g.Name, name, StringComparison.OrdinalIgnoreCase)) > 0
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mGroups.GetEnumerator()
        End Function
    End Class

    Public Class HostMenuGroup
        Public Property Name As String
        Public Property MenuFileName As String
    End Class

    Partial Public Class DocumentCollection
        Implements IEnumerable
        Friend ReadOnly Docs As New List(Of Document)
        Private mActive As Document

        Public Event DocumentCreated As DocumentCollectionEventHandler
        Public Event DocumentActivated As DocumentCollectionEventHandler
        Public Event DocumentBecameCurrent As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler
        Public Event DocumentDestroyed As DocumentCollectionEventHandler

        Public Property MdiActiveDocument As Document
            Get
                Return mActive
            End Get
            Set(value As Document)
                mActive = value
                RaiseEvent DocumentActivated(Me, New DocumentCollectionEventArgs(value))
                RaiseEvent DocumentBecameCurrent(Me, New DocumentCollectionEventArgs(value))
            End Set
        End Property
        Public ReadOnly Property CurrentDocument As Document
            Get
                Return mActive
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Docs.Count
            End Get
        End Property
        Public ReadOnly Property IsApplicationContext As Boolean
            Get
                ' This stub always returns False, as if every call ran in a document context; the
                ' real property is True when code runs in the application context.
                Return False
            End Get
        End Property

        ''' Makes a document of a database and, when activate is set, makes it current.
        Friend Function Adopt(db As Database, name As String, activate As Boolean) As Document
            Dim doc As New Document(db, name)
            Docs.Add(doc)
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(doc))
            If activate Then MdiActiveDocument = doc
            Return doc
        End Function

        Public Function Open(fileName As String) As Document
            Return Open(fileName, False)
        End Function
        Public Function Open(fileName As String, forReadOnly As Boolean) As Document
            Return Open(fileName, forReadOnly, "")
        End Function
        ''' <summary>
        ''' forReadOnly only reaches the file share mode here; the document still opens writable,
        ''' and IsReadOnly stays False.
        ''' </summary>
        Public Function Open(fileName As String, forReadOnly As Boolean, password As String) As Document
            Dim db As New Database(False, True)
            db.ReadDwgFile(fileName, IO.FileShare.Read, True, password)
            Return Adopt(db, IO.Path.GetFullPath(fileName), True)
        End Function
        Public Function Add(templateFileName As String) As Document
            Dim db As New Database(True, False)
            If Not String.IsNullOrEmpty(templateFileName) AndAlso IO.File.Exists(templateFileName) Then db.ReadDwgFile(templateFileName, IO.FileShare.Read, True, "")
            Return Adopt(db, "Drawing" & (Docs.Count + 1) & ".dwg", True)
        End Function
        Public Function GetDocument(db As Database) As Document
            Return Docs.FirstOrDefault(Function(d) d.Database Is db)
        End Function
        Friend Sub Close(doc As Document)
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(doc))
            Docs.Remove(doc)
            RaiseEvent DocumentDestroyed(Me, New DocumentCollectionEventArgs(doc))
            ' With the last drawing closed, none becomes current: no document event goes out.
            If mActive Is doc Then mActive = Nothing : If Docs.Count > 0 Then MdiActiveDocument = Docs.Last()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Docs.ToList().GetEnumerator()
        End Function
    End Class

    Public Class DocumentLock
        Implements IDisposable
        ''' <summary>
        ''' Disposing releases nothing, because LockDocument takes no lock in this stub; the real
        ''' lock ends the document lock when it is disposed.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Enum DocumentLockMode
        NotLocked = 0
        Write = 1
        ProtectedAutoWrite = 2
        AutoWrite = 4
        Read = 8
        ExclusiveWrite = 16
    End Enum

    Partial Public Class Document
        ''' One host window shows every drawing in the stand-in.
        Public ReadOnly Property Window As Window
            Get
                Return Application.MainWindow
            End Get
        End Property
        Private ReadOnly mDb As Database
        Private ReadOnly mEditor As Editor
        Private mName As String
        Public ReadOnly Property UserData As New Hashtable()

        Public Event CommandWillStart As CommandEventHandler
        Public Event CommandEnded As CommandEventHandler
        Public Event CommandCancelled As CommandEventHandler
        Public Event CommandFailed As CommandEventHandler
        Public Event LispWillStart As LispWillStartEventHandler
        Public Event LispEnded As EventHandler
        Public Event LispCancelled As EventHandler

        Friend Sub New(db As Database, name As String)
            mDb = db
            mName = name
            mEditor = New Editor(Me)
        End Sub
        Public ReadOnly Property Database As Database
            Get
                Return mDb
            End Get
        End Property
        Public ReadOnly Property Editor As Editor
            Get
                Return mEditor
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return If(mDb.Filename <> "", mDb.Filename, mName)
            End Get
        End Property
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return mDb.TransactionManager
            End Get
        End Property
        Public ReadOnly Property IsReadOnly As Boolean
            Get
                ' This stub always returns False, even for a drawing opened with forReadOnly set;
                ' the real property reports how the document was opened.
                Return False
            End Get
        End Property
        Public ReadOnly Property IsActive As Boolean
            Get
                Return Application.DocumentManager.MdiActiveDocument Is Me
            End Get
        End Property
        Public Function LockDocument() As DocumentLock
            ' No lock is taken here, so any code can change the database without locking it; the
            ' real call locks the document until the returned object is disposed.
            Return New DocumentLock()
        End Function
        Public Function LockDocument(mode As DocumentLockMode, globalCommandName As String, localCommandName As String, promptIfFails As Boolean) As DocumentLock
            ' This stub ignores the mode, the command names and promptIfFails, and locks nothing;
            ' the real call requests a lock of the given mode and can fail when that lock is not
            ' available.
            Return New DocumentLock()
        End Function

        ''' Queues text for the command line, as if the user typed it.
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            ' The activate, wrapUpInactiveDoc and echoCommand flags are ignored here, so the text
            ' is queued the same way whatever document is current; the real host uses these flags
            ' to choose the target document and whether the command is echoed.
            HostInput.Queue(command)
        End Sub

        ' The document's automation (COM) object, reached late-bound by the plug-in.
        Public ReadOnly Property AcadDocument As Object
            Get
                Return New HostAutomationDocument(Me)
            End Get
        End Property

        Public Sub CloseAndDiscard()
            Application.DocumentManager.Close(Me)
        End Sub
        Public Sub CloseAndSave(fileName As String)
            mDb.SaveAs(fileName, DwgVersion.Current)
            Application.DocumentManager.Close(Me)
        End Sub

        Friend Sub RaiseCommandWillStart(name As String)
            RaiseEvent CommandWillStart(Me, New CommandEventArgs(name))
        End Sub
        Friend Sub RaiseCommandEnded(name As String)
            RaiseEvent CommandEnded(Me, New CommandEventArgs(name))
        End Sub
        Friend Sub RaiseCommandFailed(name As String)
            RaiseEvent CommandFailed(Me, New CommandEventArgs(name))
        End Sub
        Friend Sub RaiseLispWillStart(firstLine As String)
            RaiseEvent LispWillStart(Me, New LispWillStartEventArgs(firstLine))
        End Sub
        Friend Sub RaiseLispEnded()
            RaiseEvent LispEnded(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
