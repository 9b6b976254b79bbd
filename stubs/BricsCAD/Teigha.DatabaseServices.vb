' Stand-in for the host's drawing database API (Teigha.DatabaseServices): an in-memory drawing with handles,
' symbol tables, dictionaries and transactions that store, commit and roll back. Entities are in Teigha.Entities.vb.
Imports System.Reflection
Imports Teigha.Geometry
Imports Teigha.Runtime

Namespace Teigha.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Partial Public Structure Handle
        Public ReadOnly Property Value As Long
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
        Public Shared Operator =(a As Handle, b As Handle) As Boolean
            Return a.Value = b.Value
        End Operator
        Public Shared Operator <>(a As Handle, b As Handle) As Boolean
            Return a.Value <> b.Value
        End Operator
    End Structure

    Partial Public Structure ObjectId
        Implements IComparable(Of ObjectId)
        Public Shared ReadOnly Null As ObjectId
        Friend ReadOnly Db As Database
        Private ReadOnly mHandle As Long
        Friend Sub New(db As Database, handle As Long)
            Me.Db = db
            mHandle = handle
        End Sub
        ' From OldIdPtr: this stand-in's pointer is the handle, in the current drawing.
        Public Sub New(oldId As IntPtr)
            Me.New(Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database, oldId.ToInt64())
        End Sub
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(mHandle)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Db Is Nothing OrElse mHandle = 0
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Not IsNull AndAlso Db.Objects.ContainsKey(mHandle)
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return IsValid AndAlso Db.Objects(mHandle).IsErased
            End Get
        End Property
        ''' <summary>
        ''' IsEffectivelyErased here reports only the object's own erased flag, whereas in BricsCAD
        ''' it is also true when an owner up the ownership chain is erased.
        ''' </summary>
        Public ReadOnly Property IsEffectivelyErased As Boolean
            Get
                Return IsErased
            End Get
        End Property
        Public ReadOnly Property IsResident As Boolean
            Get
                Return IsValid
            End Get
        End Property
        Public ReadOnly Property IsWellBehaved As Boolean
            Get
                Return IsValid
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                If Not IsValid Then Return Nothing
                Return New RXClass(Db.Objects(mHandle).GetType())
            End Get
        End Property
        Public ReadOnly Property OldIdPtr As IntPtr
            Get
                Return New IntPtr(mHandle)
            End Get
        End Property
        Public Function GetObject(mode As OpenMode) As DBObject
            Return GetObject(mode, False, False)
        End Function
        Public Function GetObject(mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(mode, openErased, False)
        End Function
        Public Function GetObject(mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If IsNull Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullObjectId)
            Dim tr = Db.TransactionManager.TopTransaction
            If tr IsNot Nothing Then Return tr.GetObject(Me, mode, openErased, forceOpenOnLockedLayer)
            Return Db.Fetch(Me, openErased)
        End Function
        ''' <summary>
        ''' Open ignores mode and leaves the write flag as it was, whereas in BricsCAD Open opens
        ''' the object in the given mode until it is closed.
        ''' </summary>
        Public Function [Open](mode As OpenMode) As DBObject
            Return Db.Fetch(Me, False)
        End Function
        Public Function CompareTo(other As ObjectId) As Integer Implements IComparable(Of ObjectId).CompareTo
            Return mHandle.CompareTo(other.mHandle)
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso Me = DirectCast(obj, ObjectId)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return mHandle.GetHashCode()
        End Function
        Public Overrides Function ToString() As String
            Return "(" & mHandle.ToString() & ")"
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            If a.IsNull AndAlso b.IsNull Then Return True
            Return a.Db Is b.Db AndAlso a.mHandle = b.mHandle
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return Not a = b
        End Operator
    End Structure

    Partial Public Class ObjectIdCollection
        Inherits System.Collections.ObjectModel.Collection(Of ObjectId)
        Implements IDisposable
        Public Sub New()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Sub New(ids As ObjectId())
            For Each id In ids
                Add(id)
            Next
        End Sub
        Public Sub AddRange(ids As IEnumerable(Of ObjectId))
            For Each id In ids
                Add(id)
            Next
        End Sub
    End Class

    Partial Public Class DBObjectCollection
        Inherits System.Collections.ObjectModel.Collection(Of DBObject)
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' Base of every stored object. Fields whose names start with m_ are the object's data: the drawing file
    ''' writes them and a transaction's roll-back restores them.
    Partial Public Class DBObject
        Inherits DisposableWrapper
        Friend Db As Database
        Friend HandleValue As Long
        Friend m_Owner As Long
        Friend m_Erased As Boolean
        Friend m_XData As New List(Of TypedValue)
        Friend m_ExtDict As Long
        Friend OpenedForWrite As Boolean = True

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(Db Is Nothing, ObjectId.Null, New ObjectId(Db, HandleValue))
            End Get
        End Property
        Public ReadOnly Property Id As ObjectId
            Get
                Return ObjectId
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(HandleValue)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property
        Public Property OwnerId As ObjectId
            Get
                Return If(Db Is Nothing OrElse m_Owner = 0, ObjectId.Null, New ObjectId(Db, m_Owner))
            End Get
            Set(value As ObjectId)
                m_Owner = value.Handle.Value
            End Set
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return m_Erased
            End Get
        End Property
        Public ReadOnly Property IsNewObject As Boolean
            Get
                Return Db Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return OpenedForWrite
            End Get
        End Property
        ''' <summary>
        ''' Fixed at True here, whereas BricsCAD reports False for an object that is not open.
        ''' </summary>
        Public ReadOnly Property IsReadEnabled As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property ExtensionDictionary As ObjectId
            Get
                Return If(m_ExtDict = 0, ObjectId.Null, New ObjectId(Db, m_ExtDict))
            End Get
        End Property
        Public Sub CreateExtensionDictionary()
            If m_ExtDict <> 0 Then Return
            Dim dic As New DBDictionary()
            Dim id = Db.AddObject(dic, ObjectId)
            m_ExtDict = id.Handle.Value
        End Sub
        Public Overridable Sub [Erase]()
            [Erase](True)
        End Sub
        ''' <summary>
        ''' Only the flag is set here: there is no check that the object is open for write and no
        ''' ObjectErased event is raised, both of which BricsCAD does.
        ''' </summary>
        Public Overridable Sub [Erase](erasing As Boolean)
            m_Erased = erasing
        End Sub
        Public Sub UpgradeOpen()
            OpenedForWrite = True
        End Sub
        Public Sub DowngradeOpen()
            OpenedForWrite = False
        End Sub
        ''' <summary>
        ''' Close does nothing here; in BricsCAD it closes an object opened with Open.
        ''' </summary>
        Public Sub Close()
        End Sub
        Public Property XData As ResultBuffer
            Get
                If m_XData.Count = 0 Then Return Nothing
                Return New ResultBuffer(m_XData.ToArray())
            End Get
            Set(value As ResultBuffer)
                If value Is Nothing Then Return
                ' an application's new xdata replaces only that application's group
                Dim incoming = value.AsArray()
                Dim i = 0
                While i < incoming.Length
                    Dim app = CStr(incoming(i).Value)
                    Dim grp As New List(Of TypedValue)
                    grp.Add(incoming(i))
                    i += 1
                    While i < incoming.Length AndAlso incoming(i).TypeCode <> 1001
                        grp.Add(incoming(i))
                        i += 1
                    End While
                    RemoveXDataGroup(app)
                    If grp.Count > 1 Then m_XData.AddRange(grp)
                End While
            End Set
        End Property
        Private Sub RemoveXDataGroup(app As String)
            Dim start = m_XData.FindIndex(Function(t) t.TypeCode = 1001 AndAlso String.Equals(CStr(t.Value), app, StringComparison.OrdinalIgnoreCase))
            If start < 0 Then Return
            Dim fin = start + 1
            While fin < m_XData.Count AndAlso m_XData(fin).TypeCode <> 1001
                fin += 1
            End While
            m_XData.RemoveRange(start, fin - start)
        End Sub
        Public Function GetXDataForApplication(app As String) As ResultBuffer
            Dim start = m_XData.FindIndex(Function(t) t.TypeCode = 1001 AndAlso String.Equals(CStr(t.Value), app, StringComparison.OrdinalIgnoreCase))
            If start < 0 Then Return Nothing
            Dim fin = start + 1
            While fin < m_XData.Count AndAlso m_XData(fin).TypeCode <> 1001
                fin += 1
            End While
            Return New ResultBuffer(m_XData.GetRange(start, fin - start).ToArray())
        End Function
        Public Overridable Function Clone() As Object
            Dim copy = DirectCast(MemberwiseClone(), DBObject)
            copy.Db = Nothing
            copy.HandleValue = 0
            copy.m_ExtDict = 0
            DrawingFile.CopyData(Me, copy)
            Return copy
        End Function
        ''' <summary>
        ''' swapXdata and swapExtDict are ignored, so only the handles swap and each object keeps
        ''' its own xdata and extension dictionary, whereas BricsCAD moves them with the id when
        ''' those flags are set.
        ''' </summary>
        Public Overridable Sub SwapIdWith(otherId As ObjectId, swapXdata As Boolean, swapExtDict As Boolean)
            Dim other = Db.Objects(otherId.Handle.Value)
            Db.Objects(otherId.Handle.Value) = Me
            Db.Objects(HandleValue) = other
            Dim h = other.HandleValue
            other.HandleValue = HandleValue
            HandleValue = h
        End Sub
        Public Function GetRXClass() As RXClass
            Return New RXClass(Me.GetType())
        End Function
        Public Overridable Sub HandOverTo(newObject As DBObject, keepXData As Boolean, keepExtDict As Boolean)
            newObject.Db = Db
            newObject.HandleValue = HandleValue
            newObject.m_Owner = m_Owner
            If keepXData Then newObject.m_XData = New List(Of TypedValue)(m_XData)
            If keepExtDict Then newObject.m_ExtDict = m_ExtDict
            Db.Objects(HandleValue) = newObject
        End Sub
    End Class

    ' ---------------------------------------------------------------- the database

    Public Delegate Sub ObjectEventHandler(sender As Object, e As ObjectEventArgs)
    Public Delegate Sub DatabaseIOEventHandler(sender As Object, e As DatabaseIOEventArgs)

    Public Class ObjectEventArgs
        Inherits EventArgs
        Public ReadOnly Property DBObject As DBObject
        Public Sub New(obj As DBObject)
            DBObject = obj
        End Sub
    End Class

    Public Class DatabaseIOEventArgs
        Inherits EventArgs
        Public ReadOnly Property FileName As String
        Public Sub New(fileName As String)
            Me.FileName = fileName
        End Sub
    End Class

    Public Enum DwgVersion
        Current = 0
        AC1015 = 23
        AC1018 = 25
        AC1800 = 25
        AC1021 = 27
        AC1024 = 29
        AC1027 = 31
        AC1032 = 33
        Newest = 33
    End Enum

    Public Enum FileOpenMode
        OpenForReadAndReadShare = 1
        OpenForReadAndWriteNoShare = 2
        OpenForReadAndAllShare = 3
        OpenTryForReadShare = 4
    End Enum

    Partial Public Class Database
        Inherits DisposableWrapper
        Friend ReadOnly Objects As New SortedDictionary(Of Long, DBObject)
        Friend NextHandle As Long = &H20
        Friend ReadOnly Vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly mTm As TransactionManager
        Private mFilename As String = ""

        Public Event ObjectAppended As ObjectEventHandler
        Public Event ObjectErased As ObjectEventHandler
        Public Event ObjectModified As ObjectEventHandler
        Public Event BeginSave As DatabaseIOEventHandler
        Public Event SaveComplete As DatabaseIOEventHandler

        Friend Const BlockTableHandle As Long = 1, LayerTableHandle As Long = 2, TextStyleTableHandle As Long = 3,
            LinetypeTableHandle As Long = 4, ViewTableHandle As Long = 5, UcsTableHandle As Long = 6, ViewportTableHandle As Long = 7,
            RegAppTableHandle As Long = 8, DimStyleTableHandle As Long = 9, NamedDictHandle As Long = &HA,
            ModelSpaceHandle As Long = &HB, PaperSpaceHandle As Long = &HC, Layer0Handle As Long = &HD,
            ByBlockHandle As Long = &HE, ByLayerHandle As Long = &HF, ContinuousHandle As Long = &H10,
            StandardStyleHandle As Long = &H11, StandardDimHandle As Long = &H12, AcadAppHandle As Long = &H13,
            GroupDictHandle As Long = &H14, LayoutDictHandle As Long = &H15, ModelLayoutHandle As Long = &H16,
            PaperLayoutHandle As Long = &H17, ActiveVportHandle As Long = &H18

        Public Sub New()
            Me.New(True, False)
        End Sub

        ''' <summary>
        ''' noDocument is ignored here.
        ''' </summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            mTm = New TransactionManager(Me)
            If buildDefaultDrawing Then BuildDefaults()
        End Sub

        Friend Sub BuildDefaults()
            Put(BlockTableHandle, New BlockTable(), 0)
            Put(LayerTableHandle, New LayerTable(), 0)
            Put(TextStyleTableHandle, New TextStyleTable(), 0)
            Put(LinetypeTableHandle, New LinetypeTable(), 0)
            Put(ViewTableHandle, New ViewTable(), 0)
            Put(UcsTableHandle, New UcsTable(), 0)
            Put(ViewportTableHandle, New ViewportTable(), 0)
            Put(RegAppTableHandle, New RegAppTable(), 0)
            Put(DimStyleTableHandle, New DimStyleTable(), 0)
            Put(NamedDictHandle, New DBDictionary(), 0)
            Put(ModelSpaceHandle, New BlockTableRecord() With {.m_Name = BlockTableRecord.ModelSpace, .m_Layout = ModelLayoutHandle}, BlockTableHandle)
            Put(PaperSpaceHandle, New BlockTableRecord() With {.m_Name = BlockTableRecord.PaperSpace, .m_Layout = PaperLayoutHandle}, BlockTableHandle)
            Put(Layer0Handle, New LayerTableRecord() With {.m_Name = "0"}, LayerTableHandle)
            Put(ByBlockHandle, New LinetypeTableRecord() With {.m_Name = "ByBlock"}, LinetypeTableHandle)
            Put(ByLayerHandle, New LinetypeTableRecord() With {.m_Name = "ByLayer"}, LinetypeTableHandle)
            Put(ContinuousHandle, New LinetypeTableRecord() With {.m_Name = "Continuous", .m_Comments = "Solid line"}, LinetypeTableHandle)
            Put(StandardStyleHandle, New TextStyleTableRecord() With {.m_Name = "Standard"}, TextStyleTableHandle)
            Put(StandardDimHandle, New DimStyleTableRecord() With {.m_Name = "Standard"}, DimStyleTableHandle)
            Put(AcadAppHandle, New RegAppTableRecord() With {.m_Name = "ACAD"}, RegAppTableHandle)
            Put(ActiveVportHandle, New ViewportTableRecord() With {.m_Name = "*Active"}, ViewportTableHandle)
            Put(GroupDictHandle, New DBDictionary(), NamedDictHandle)
            Put(LayoutDictHandle, New DBDictionary(), NamedDictHandle)
            Put(ModelLayoutHandle, New Layout() With {.m_Name = "Model", .m_BlockTableRecord = ModelSpaceHandle, .m_TabOrder = 0}, LayoutDictHandle)
            Put(PaperLayoutHandle, New Layout() With {.m_Name = "Layout1", .m_BlockTableRecord = PaperSpaceHandle, .m_TabOrder = 1}, LayoutDictHandle)
            DirectCast(Objects(NamedDictHandle), DBDictionary).Store("ACAD_GROUP", GroupDictHandle)
            DirectCast(Objects(NamedDictHandle), DBDictionary).Store("ACAD_LAYOUT", LayoutDictHandle)
            DirectCast(Objects(LayoutDictHandle), DBDictionary).Store("Model", ModelLayoutHandle)
            DirectCast(Objects(LayoutDictHandle), DBDictionary).Store("Layout1", PaperLayoutHandle)
            Vars("CLAYER") = Layer0Handle
            Vars("CELTYPE") = ByLayerHandle
            Vars("TEXTSTYLE") = StandardStyleHandle
            Vars("DIMSTYLE") = StandardDimHandle
            Vars("TILEMODE") = 1
            Vars("TEXTSIZE") = 0.2
            Vars("CECOLOR") = "BYLAYER"
            Vars("LTSCALE") = 1.0
            Vars("INSUNITS") = 0
            Vars("CMLSCALE") = 1.0
            Vars("CMLJUST") = 0
            Vars("CMLSTYLE") = 0L
            Vars("CELWEIGHT") = CInt(LineWeight.ByLayer)
            Vars("CELTSCALE") = 1.0
            Vars("DIMTAD") = 0
            Vars("REGENMODE") = 1
            Vars("FINGERPRINTGUID") = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}"
        End Sub

        ''' Stores an object under a given handle and enters it in its owner's container.
        Friend Sub Put(handle As Long, obj As DBObject, owner As Long)
            obj.Db = Me
            obj.HandleValue = handle
            obj.m_Owner = owner
            Objects(handle) = obj
            If handle >= NextHandle Then NextHandle = handle + 1
            If owner <> 0 AndAlso Objects.ContainsKey(owner) Then Objects(owner).AdoptChild(handle)
        End Sub

        ''' Gives a new object a handle in this database, owned by owner.
        Friend Function AddObject(obj As DBObject, owner As ObjectId) As ObjectId
            If obj.Db Is Me AndAlso obj.HandleValue <> 0 Then Return obj.ObjectId
            Put(NextHandle, obj, owner.Handle.Value)
            obj.MakeTextField()
            RaiseEvent ObjectAppended(Me, New ObjectEventArgs(obj))
            Dim tr = mTm.TopTransaction
            If tr IsNot Nothing Then tr.Created.Add(obj)
            Return obj.ObjectId
        End Function

        Friend Function Fetch(id As ObjectId, openErased As Boolean) As DBObject
            Dim obj As DBObject = Nothing
            If id.Db IsNot Me OrElse Not Objects.TryGetValue(id.Handle.Value, obj) Then
                Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidObjectId")
            End If
            If obj.IsErased AndAlso Not openErased Then Throw New Teigha.Runtime.Exception(ErrorStatus.WasErased, "eWasErased")
            Return obj
        End Function

        Friend Sub RaiseErased(obj As DBObject)
            RaiseEvent ObjectErased(Me, New ObjectEventArgs(obj))
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return mTm
            End Get
        End Property

        Private Function IdOf(h As Long) As ObjectId
            Return New ObjectId(Me, h)
        End Function
        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return IdOf(BlockTableHandle)
            End Get
        End Property
        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return IdOf(LayerTableHandle)
            End Get
        End Property
        Public ReadOnly Property TextStyleTableId As ObjectId
            Get
                Return IdOf(TextStyleTableHandle)
            End Get
        End Property
        Public ReadOnly Property LinetypeTableId As ObjectId
            Get
                Return IdOf(LinetypeTableHandle)
            End Get
        End Property
        Public ReadOnly Property ViewTableId As ObjectId
            Get
                Return IdOf(ViewTableHandle)
            End Get
        End Property
        Public ReadOnly Property UcsTableId As ObjectId
            Get
                Return IdOf(UcsTableHandle)
            End Get
        End Property
        Public ReadOnly Property ViewportTableId As ObjectId
            Get
                Return IdOf(ViewportTableHandle)
            End Get
        End Property
        Public ReadOnly Property RegAppTableId As ObjectId
            Get
                Return IdOf(RegAppTableHandle)
            End Get
        End Property
        Public ReadOnly Property DimStyleTableId As ObjectId
            Get
                Return IdOf(DimStyleTableHandle)
            End Get
        End Property
        Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
            Get
                Return IdOf(NamedDictHandle)
            End Get
        End Property
        Public ReadOnly Property GroupDictionaryId As ObjectId
            Get
                Return IdOf(GroupDictHandle)
            End Get
        End Property
        Public ReadOnly Property LayoutDictionaryId As ObjectId
            Get
                Return IdOf(LayoutDictHandle)
            End Get
        End Property
        Public ReadOnly Property ContinuousLinetype As ObjectId
            Get
                Return IdOf(ContinuousHandle)
            End Get
        End Property
        Public ReadOnly Property ByLayerLinetype As ObjectId
            Get
                Return IdOf(ByLayerHandle)
            End Get
        End Property
        Public ReadOnly Property ByBlockLinetype As ObjectId
            Get
                Return IdOf(ByBlockHandle)
            End Get
        End Property
        Public ReadOnly Property LayerZero As ObjectId
            Get
                Return IdOf(Layer0Handle)
            End Get
        End Property
        Public ReadOnly Property ModelSpaceId As ObjectId
            Get
                Return IdOf(ModelSpaceHandle)
            End Get
        End Property
        ''' The block of the current paper space layout (CTAB), which the host names *Paper_Space.
        Public ReadOnly Property PaperSpaceId As ObjectId
            Get
                Dim name As Object = Nothing, d = DirectCast(Objects(LayoutDictHandle), DBDictionary)
                If Vars.TryGetValue("CTAB", name) AndAlso d.Contains(CStr(name)) Then
                    Dim lay = DirectCast(Objects(d.GetAt(CStr(name)).Handle.Value), Layout)
                    If Not lay.ModelType Then Return IdOf(lay.m_BlockTableRecord)
                End If
                Return IdOf(PaperSpaceHandle)
            End Get
        End Property
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return If(Tilemode, ModelSpaceId, PaperSpaceId)
            End Get
        End Property
        Public Property Tilemode As Boolean
            Get
                Return CInt(Vars("TILEMODE")) = 1
            End Get
            Set(value As Boolean)
                Vars("TILEMODE") = If(value, 1, 0)
            End Set
        End Property
        Public Property Clayer As ObjectId
            Get
                Return IdOf(CLng(Vars("CLAYER")))
            End Get
            Set(value As ObjectId)
                Vars("CLAYER") = value.Handle.Value
            End Set
        End Property
        Public Property Celtype As ObjectId
            Get
                Return IdOf(CLng(Vars("CELTYPE")))
            End Get
            Set(value As ObjectId)
                Vars("CELTYPE") = value.Handle.Value
            End Set
        End Property
        Public Property Textstyle As ObjectId
            Get
                Return IdOf(CLng(Vars("TEXTSTYLE")))
            End Get
            Set(value As ObjectId)
                Vars("TEXTSTYLE") = value.Handle.Value
            End Set
        End Property
        Public Property Dimstyle As ObjectId
            Get
                Return IdOf(CLng(Vars("DIMSTYLE")))
            End Get
            Set(value As ObjectId)
                Vars("DIMSTYLE") = value.Handle.Value
            End Set
        End Property
        Public Property Textsize As Double
            Get
                Return CDbl(Vars("TEXTSIZE"))
            End Get
            Set(value As Double)
                Vars("TEXTSIZE") = value
            End Set
        End Property
        Public Property Ltscale As Double
            Get
                Return CDbl(Vars("LTSCALE"))
            End Get
            Set(value As Double)
                Vars("LTSCALE") = value
            End Set
        End Property
        Public Property Cmlscale As Double
            Get
                Return CDbl(Vars("CMLSCALE"))
            End Get
            Set(value As Double)
                Vars("CMLSCALE") = value
            End Set
        End Property
        Public Property Cmljust As Integer
            Get
                Return CInt(Vars("CMLJUST"))
            End Get
            Set(value As Integer)
                Vars("CMLJUST") = value
            End Set
        End Property
        Public Property CmlstyleID As ObjectId
            Get
                Return If(CLng(Vars("CMLSTYLE")) = 0, ObjectId.Null, IdOf(CLng(Vars("CMLSTYLE"))))
            End Get
            Set(value As ObjectId)
                Vars("CMLSTYLE") = value.Handle.Value
            End Set
        End Property
        Public Property Cecolor As Teigha.Colors.Color
            Get
                Return Teigha.Colors.Color.FromText(CStr(Vars("CECOLOR")))
            End Get
            Set(value As Teigha.Colors.Color)
                Vars("CECOLOR") = value.ToText()
            End Set
        End Property
        Public Property Celweight As LineWeight
            Get
                Return CType(CInt(Vars("CELWEIGHT")), LineWeight)
            End Get
            Set(value As LineWeight)
                Vars("CELWEIGHT") = CInt(value)
            End Set
        End Property
        Public Property Celtscale As Double
            Get
                Return CDbl(Vars("CELTSCALE"))
            End Get
            Set(value As Double)
                Vars("CELTSCALE") = value
            End Set
        End Property
        Public Property Insunits As UnitsValue
            Get
                Return CType(CInt(Vars("INSUNITS")), UnitsValue)
            End Get
            Set(value As UnitsValue)
                Vars("INSUNITS") = CInt(value)
            End Set
        End Property
        Public Property Dimtad As Integer
            Get
                Return CInt(Vars("DIMTAD"))
            End Get
            Set(value As Integer)
                Vars("DIMTAD") = value
            End Set
        End Property
        Public Property Regenmode As Boolean
            Get
                Return CInt(Vars("REGENMODE")) <> 0
            End Get
            Set(value As Boolean)
                Vars("REGENMODE") = If(value, 1, 0)
            End Set
        End Property
        ' Thumbnails are not drawn by this stand-in; the setting is kept.
        Public Property RetainOriginalThumbnailBitmap As Boolean
        Public ReadOnly Property ApproxNumObjects As Integer
            Get
                Return Objects.Count
            End Get
        End Property

        Public ReadOnly Property FingerprintGuid As String
            Get
                Return CStr(Vars("FINGERPRINTGUID"))
            End Get
        End Property
        Public ReadOnly Property Filename As String
            Get
                Return mFilename
            End Get
        End Property
        Public ReadOnly Property OriginalFileName As String
            Get
                Return mFilename
            End Get
        End Property
        ''' <summary>
        ''' Always Current here, not the version of the file that was read.
        ''' </summary>
        Public ReadOnly Property OriginalFileVersion As DwgVersion
            Get
                Return DwgVersion.Current
            End Get
        End Property

        ''' <summary>
        ''' createIfNotFound and identifier are ignored, so an unknown handle always throws, whereas
        ''' BricsCAD can make an id for it when createIfNotFound is True.
        ''' </summary>
        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            If Objects.ContainsKey(objHandle.Value) Then Return IdOf(objHandle.Value)
            Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eUnknownHandle")
        End Function

        Public Function TryGetObjectId(objHandle As Handle, ByRef id As ObjectId) As Boolean
            If Not Objects.ContainsKey(objHandle.Value) Then Return False
            id = IdOf(objHandle.Value)
            Return True
        End Function

        ''' <summary>
        ''' Any mode is treated as read sharing, and allowCPConversion and password are not used.
        ''' </summary>
        Public Sub ReadDwgFile(fileName As String, mode As FileOpenMode, allowCPConversion As Boolean, password As String)
            ReadDwgFile(fileName, IO.FileShare.Read, allowCPConversion, password)
        End Sub

        Public Sub ReadDwgFile(fileName As String, share As IO.FileShare, allowCPConversion As Boolean, password As String)
            If Not IO.File.Exists(fileName) Then Throw New Teigha.Runtime.Exception(ErrorStatus.FileNotFound, "eFileNotFound")
            DrawingFile.Load(Me, fileName)
            mFilename = IO.Path.GetFullPath(fileName)
        End Sub

        ''' <summary>
        ''' version is ignored here, whereas BricsCAD writes the file in the requested DWG version.
        ''' </summary>
        Public Sub SaveAs(fileName As String, version As DwgVersion)
            RaiseEvent BeginSave(Me, New DatabaseIOEventArgs(fileName))
            DrawingFile.Save(Me, fileName)
            mFilename = IO.Path.GetFullPath(fileName)
            RaiseEvent SaveComplete(Me, New DatabaseIOEventArgs(fileName))
        End Sub

        ''' <summary>
        ''' bBakAndRename and security are ignored.
        ''' </summary>
        Public Sub SaveAs(fileName As String, bBakAndRename As Boolean, version As DwgVersion, security As Object)
            SaveAs(fileName, version)
        End Sub

        ''' <summary>
        ''' CloseInput does nothing here; in BricsCAD it finishes reading the drawing and releases
        ''' the file.
        ''' </summary>
        Public Sub CloseInput(closeFile As Boolean)
        End Sub
    End Class

    ' ---------------------------------------------------------------- transactions

    Partial Public Class TransactionManager
        Private ReadOnly mDb As Database
        Friend ReadOnly Stack As New List(Of Transaction)
        Friend Sub New(db As Database)
            mDb = db
        End Sub
        Public Overridable Function StartTransaction() As Transaction
            Dim tr As New Transaction(mDb, Me)
            Stack.Add(tr)
            Return tr
        End Function
        ''' <summary>
        ''' Returns an ordinary transaction here, whereas BricsCAD's open-close transaction opens
        ''' and closes objects directly.
        ''' </summary>
        Public Function StartOpenCloseTransaction() As Transaction
            Return StartTransaction()
        End Function
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(Stack.Count = 0, Nothing, Stack(Stack.Count - 1))
            End Get
        End Property
        Public ReadOnly Property NumberOfActiveTransactions As Integer
            Get
                Return Stack.Count
            End Get
        End Property
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode, openErased, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            Dim tr = TopTransaction
            If tr Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "eNoActiveTransactions")
            Return tr.GetObject(id, mode, openErased, forceOpenOnLockedLayer)
        End Function
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            Dim tr = TopTransaction
            If tr IsNot Nothing Then tr.AddNewlyCreatedDBObject(obj, add)
        End Sub
        ''' <summary>
        ''' The graphics flush members have empty bodies here.
        ''' </summary>
        Public Sub QueueForGraphicsFlush()
        End Sub
        Public Sub FlushGraphics()
        End Sub
        Public Sub EnableGraphicsFlush(doEnable As Boolean)
        End Sub
    End Class

    Partial Public Class Transaction
        Inherits DisposableWrapper
        Implements IDisposable
        Private ReadOnly mDb As Database
        Private ReadOnly mTm As TransactionManager
        Private mDone As Boolean
        ''' state of each object at its first opening in this transaction, to restore on roll-back
        Friend ReadOnly Saved As New Dictionary(Of DBObject, Dictionary(Of String, String))
        Friend ReadOnly Created As New List(Of DBObject)

        Friend Sub New(db As Database, tm As TransactionManager)
            mDb = db
            mTm = tm
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return mTm
            End Get
        End Property

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode, openErased, False)
        End Function
        ''' <summary>
        ''' forceOpenOnLockedLayer is ignored and there is no locked-layer check, so an entity on a
        ''' locked layer opens for write here, where BricsCAD refuses unless that flag is set.
        ''' </summary>
        Public Overridable Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If id.IsNull Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullObjectId, "eNullObjectId")
            Dim obj = id.Db.Fetch(id, openErased)
            Remember(obj)
            obj.OpenedForWrite = (mode = OpenMode.ForWrite)
            Return obj
        End Function

        Friend Sub Remember(obj As DBObject)
            If Not Saved.ContainsKey(obj) AndAlso Not Created.Contains(obj) Then Saved(obj) = DrawingFile.ReadData(obj)
        End Sub

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If Not add Then Return
            If obj.Db Is Nothing Then mDb.AddObject(obj, ObjectId.Null)
            If Not Created.Contains(obj) Then Created.Add(obj)
        End Sub

        Public Sub Commit()
            If mDone Then Return
            mDone = True
            mTm.Stack.Remove(Me)
            Dim outer = mTm.TopTransaction
            If outer Is Nothing Then Return
            For Each kv In Saved
                If Not outer.Saved.ContainsKey(kv.Key) AndAlso Not outer.Created.Contains(kv.Key) Then outer.Saved(kv.Key) = kv.Value
            Next
            outer.Created.AddRange(Created)
        End Sub

        Public Sub Abort()
            If mDone Then Return
            mDone = True
            mTm.Stack.Remove(Me)
            For Each kv In Saved
                DrawingFile.WriteData(kv.Key, kv.Value)
            Next
            For Each obj In Created
                If obj.Db IsNot Nothing Then
                    If obj.m_Owner <> 0 AndAlso obj.Db.Objects.ContainsKey(obj.m_Owner) Then obj.Db.Objects(obj.m_Owner).DropChild(obj.HandleValue)
                    obj.Db.Objects.Remove(obj.HandleValue)
                End If
            Next
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            If Not mDone Then Abort()
        End Sub
    End Class

    ' ---------------------------------------------------------------- containers

    Partial Public Class DBObject
        ''' Enters a child handle in this container (a block's entities, a table's records).
        Friend Overridable Sub AdoptChild(handle As Long)
        End Sub
        Friend Overridable Sub DropChild(handle As Long)
        End Sub
    End Class

    Partial Public Class SymbolTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)
        Friend m_Records As New List(Of Long)

        Friend Overrides Sub AdoptChild(handle As Long)
            If Not m_Records.Contains(handle) Then m_Records.Add(handle)
        End Sub
        Friend Overrides Sub DropChild(handle As Long)
            m_Records.Remove(handle)
        End Sub
        Private Function Find(name As String) As SymbolTableRecord
            For Each h In m_Records
                Dim r = TryCast(Db.Objects(h), SymbolTableRecord)
                If r IsNot Nothing AndAlso Not r.IsErased AndAlso String.Equals(r.m_Name, name, StringComparison.OrdinalIgnoreCase) Then Return r
            Next
            Return Nothing
        End Function
        Public Function Has(name As String) As Boolean
            Return Find(name) IsNot Nothing
        End Function
        Public Function Has(id As ObjectId) As Boolean
            Return id.Db Is Db AndAlso m_Records.Contains(id.Handle.Value) AndAlso Not id.IsErased
        End Function
        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Dim r = Find(name)
                If r Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound")
                Return r.ObjectId
            End Get
        End Property
        Public Function Add(record As SymbolTableRecord) As ObjectId
            If String.IsNullOrEmpty(record.m_Name) Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput")
            ' A block named "*U" gets the next free anonymous name "*U<n>", as the host gives it.
            If TypeOf Me Is BlockTable AndAlso String.Equals(record.m_Name, "*U", StringComparison.OrdinalIgnoreCase) Then
                record.m_Name = "*U" & Enumerable.Range(1, m_Records.Count + 1).First(Function(n) Not Has("*U" & n))
            End If
            If Has(record.m_Name) Then Throw New Teigha.Runtime.Exception(ErrorStatus.DuplicateRecordName, "eDuplicateRecordName")
            Return Db.AddObject(record, ObjectId)
        End Function
        ''' <summary>
        ''' Returns the same table, so enumeration still skips erased records, whereas in BricsCAD
        ''' IncludingErased lists them too.
        ''' </summary>
        Public ReadOnly Property IncludingErased As SymbolTable
            Get
                Return Me
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Dim ids As New List(Of ObjectId)
            For Each h In m_Records
                If Db.Objects.ContainsKey(h) AndAlso Not Db.Objects(h).IsErased Then ids.Add(New ObjectId(Db, h))
            Next
            Return ids.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Partial Public Class SymbolTableRecord
        Inherits DBObject
        Friend m_Name As String = ""
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                ' Entities name their layer and linetype, so a renamed layer or linetype takes its entities along.
                If Db IsNot Nothing AndAlso (TypeOf Me Is LayerTableRecord OrElse TypeOf Me Is LinetypeTableRecord) Then
                    For Each ent In Db.Objects.Values.OfType(Of Entity)().ToList()
                        Dim isLayer = TypeOf Me Is LayerTableRecord
                        If Not String.Equals(If(isLayer, ent.m_Layer, ent.m_Linetype), m_Name, StringComparison.OrdinalIgnoreCase) Then Continue For
                        Db.TransactionManager.TopTransaction?.Remember(ent)
                        If isLayer Then ent.m_Layer = value Else ent.m_Linetype = value
                    Next
                End If
                m_Name = value
            End Set
        End Property
        Public ReadOnly Property IsDependent As Boolean
            Get
                Return m_Name.Contains("|")
            End Get
        End Property
        ''' <summary>
        ''' Always True here, whereas BricsCAD reports False for an xref-dependent record whose xref
        ''' is unresolved.
        ''' </summary>
        Public ReadOnly Property IsResolved As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Partial Public Class BlockTable
        Inherits SymbolTable
    End Class
    Partial Public Class LayerTable
        Inherits SymbolTable
    End Class
    Partial Public Class TextStyleTable
        Inherits SymbolTable
    End Class
    Partial Public Class LinetypeTable
        Inherits SymbolTable
    End Class
    Partial Public Class ViewTable
        Inherits SymbolTable
    End Class
    Partial Public Class UcsTable
        Inherits SymbolTable
    End Class
    Partial Public Class ViewportTable
        Inherits SymbolTable
    End Class
    Partial Public Class RegAppTable
        Inherits SymbolTable
    End Class
    Partial Public Class DimStyleTable
        Inherits SymbolTable
    End Class

    Partial Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable(Of ObjectId)
        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"
        Friend m_Entities As New List(Of Long)
        Friend m_Layout As Long

        Friend Overrides Sub AdoptChild(handle As Long)
            ' Only entities are the block's contents; its draw order table is owned by it too.
            If TypeOf Db.Objects(handle) Is Entity AndAlso Not m_Entities.Contains(handle) Then m_Entities.Add(handle)
        End Sub
        Friend Overrides Sub DropChild(handle As Long)
            m_Entities.Remove(handle)
        End Sub
        Public Function AppendEntity(ent As Entity) As ObjectId
            If Db Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "eNoDatabase")
            Return Db.AddObject(ent, ObjectId)
        End Function
        Public ReadOnly Property IsLayout As Boolean
            Get
                Return m_Layout <> 0
            End Get
        End Property
        Public ReadOnly Property LayoutId As ObjectId
            Get
                Return If(m_Layout = 0, ObjectId.Null, New ObjectId(Db, m_Layout))
            End Get
        End Property
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return m_Name.StartsWith("*") AndAlso Not IsLayout
            End Get
        End Property
        Private WithErased As Boolean
        ''' The same block, enumerating its erased entities too.
        Public ReadOnly Property IncludingErased As BlockTableRecord
            Get
                Dim view = DirectCast(MemberwiseClone(), BlockTableRecord)
                view.WithErased = True
                Return view
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Dim ids As New List(Of ObjectId)
            For Each h In m_Entities
                If Db.Objects.ContainsKey(h) AndAlso (WithErased OrElse Not Db.Objects(h).IsErased) Then ids.Add(New ObjectId(Db, h))
            Next
            Return ids.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Partial Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Friend m_IsOff As Boolean
        Friend m_IsFrozen As Boolean
        Friend m_IsLocked As Boolean
        Friend m_IsPlottable As Boolean = True
        Friend m_Description As String = ""
        Public Property IsOff As Boolean
            Get
                Return m_IsOff
            End Get
            Set(value As Boolean)
                m_IsOff = value
            End Set
        End Property
        Public Property IsFrozen As Boolean
            Get
                Return m_IsFrozen
            End Get
            Set(value As Boolean)
                m_IsFrozen = value
            End Set
        End Property
        Public Property IsLocked As Boolean
            Get
                Return m_IsLocked
            End Get
            Set(value As Boolean)
                m_IsLocked = value
            End Set
        End Property
        Public Property IsPlottable As Boolean
            Get
                Return m_IsPlottable
            End Get
            Set(value As Boolean)
                m_IsPlottable = value
            End Set
        End Property
        Public Property Description As String
            Get
                Return m_Description
            End Get
            Set(value As String)
                m_Description = value
            End Set
        End Property
    End Class

    Partial Public Class LinetypeTableRecord
        Inherits SymbolTableRecord
        Friend m_Comments As String = ""
        Public Property Comments As String
            Get
                Return m_Comments
            End Get
            Set(value As String)
                m_Comments = value
            End Set
        End Property
    End Class
    Partial Public Class TextStyleTableRecord
        Inherits SymbolTableRecord
    End Class
    Partial Public Class ViewTableRecord
        Inherits SymbolTableRecord
    End Class
    Partial Public Class UcsTableRecord
        Inherits SymbolTableRecord
        Friend m_Origin As Point3d
        Friend m_XAxis As Vector3d = Vector3d.XAxis
        Friend m_YAxis As Vector3d = Vector3d.YAxis
        Public Property Origin As Point3d
            Get
                Return m_Origin
            End Get
            Set(value As Point3d)
                m_Origin = value
            End Set
        End Property
        Public Property XAxis As Vector3d
            Get
                Return m_XAxis
            End Get
            Set(value As Vector3d)
                m_XAxis = value
            End Set
        End Property
        Public Property YAxis As Vector3d
            Get
                Return m_YAxis
            End Get
            Set(value As Vector3d)
                m_YAxis = value
            End Set
        End Property
    End Class
    Partial Public Class ViewportTableRecord
        Inherits SymbolTableRecord
    End Class
    Partial Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class
    Partial Public Class DimStyleTableRecord
        Inherits SymbolTableRecord
    End Class

    Public Structure DBDictionaryEntry
        Public ReadOnly Property Key As String
        Public ReadOnly Property Value As ObjectId
        Public Sub New(key As String, value As ObjectId)
            Me.Key = key
            Me.Value = value
        End Sub
        Public Shared Widening Operator CType(e As DBDictionaryEntry) As DictionaryEntry
            Return New DictionaryEntry(e.Key, e.Value)
        End Operator
    End Structure

    ' Walks a list of items, as the host's dictionary and result-buffer enumerators do.
    Public Class ListEnumerator(Of T)
        Implements IEnumerator(Of T)
        Private ReadOnly mItems As List(Of T)
        Private mIndex As Integer = -1
        Friend Sub New(items As List(Of T))
            mItems = New List(Of T)(items)
        End Sub
        Public ReadOnly Property Current As T Implements IEnumerator(Of T).Current
            Get
                Return mItems(mIndex)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            mIndex += 1
            Return mIndex < mItems.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            mIndex = -1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DbDictionaryEnumerator
        Inherits ListEnumerator(Of DBDictionaryEntry)
        Friend Sub New(items As List(Of DBDictionaryEntry))
            MyBase.New(items)
        End Sub
    End Class

    Public Class ResultBufferEnumerator
        Inherits ListEnumerator(Of TypedValue)
        Friend Sub New(items As List(Of TypedValue))
            MyBase.New(items)
        End Sub
    End Class

    Partial Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable(Of DBDictionaryEntry)
        Friend m_Keys As New List(Of String)
        Friend m_Values As New List(Of Long)

        Friend Sub Store(key As String, handle As Long)
            Dim i = IndexOf(key)
            If i >= 0 Then
                m_Values(i) = handle
            Else
                m_Keys.Add(key)
                m_Values.Add(handle)
            End If
        End Sub
        Private Function IndexOf(key As String) As Integer
            Return m_Keys.FindIndex(Function(k) String.Equals(k, key, StringComparison.OrdinalIgnoreCase))
        End Function
        Friend Overrides Sub DropChild(handle As Long)
            Dim i = m_Values.IndexOf(handle)
            If i >= 0 Then
                m_Keys.RemoveAt(i)
                m_Values.RemoveAt(i)
            End If
        End Sub
        Public Function Contains(key As String) As Boolean
            Dim i = IndexOf(key)
            Return i >= 0 AndAlso Not New ObjectId(Db, m_Values(i)).IsErased
        End Function
        Public Function Contains(id As ObjectId) As Boolean
            Return m_Values.Contains(id.Handle.Value)
        End Function
        Public Function GetAt(key As String) As ObjectId
            Dim i = IndexOf(key)
            If i < 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound")
            Return New ObjectId(Db, m_Values(i))
        End Function
        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Return GetAt(key)
            End Get
        End Property
        Public Function SetAt(key As String, value As DBObject) As ObjectId
            Dim id = Db.AddObject(value, ObjectId)
            value.m_Owner = HandleValue
            Store(key, id.Handle.Value)
            Return id
        End Function
        Public Sub Remove(key As String)
            Dim i = IndexOf(key)
            If i < 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound")
            m_Keys.RemoveAt(i)
            m_Values.RemoveAt(i)
        End Sub
        Public Sub Remove(id As ObjectId)
            DropChild(id.Handle.Value)
        End Sub
        Public Function NameAt(id As ObjectId) As String
            Dim i = m_Values.IndexOf(id.Handle.Value)
            Return If(i < 0, Nothing, m_Keys(i))
        End Function
        Public Sub SetName(oldName As String, newName As String)
            Dim i = IndexOf(oldName)
            If i < 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound")
            m_Keys(i) = newName
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return m_Keys.Count
            End Get
        End Property
        Public Function GetEnumerator() As DbDictionaryEnumerator
            Dim list As New List(Of DBDictionaryEntry)
            For i = 0 To m_Keys.Count - 1
                If Not New ObjectId(Db, m_Values(i)).IsErased Then list.Add(New DBDictionaryEntry(m_Keys(i), New ObjectId(Db, m_Values(i))))
            Next
            Return New DbDictionaryEnumerator(list)
        End Function
        Private Function GetEnumerator2() As IEnumerator(Of DBDictionaryEntry) Implements IEnumerable(Of DBDictionaryEntry).GetEnumerator
            Return GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Partial Public Class Xrecord
        Inherits DBObject
        Friend m_Data As New List(Of TypedValue)
        Public Property Data As ResultBuffer
            Get
                Return New ResultBuffer(m_Data.ToArray())
            End Get
            Set(value As ResultBuffer)
                m_Data = If(value Is Nothing, New List(Of TypedValue), New List(Of TypedValue)(value.AsArray()))
            End Set
        End Property
    End Class

    Partial Public Class Layout
        Inherits PlotSettings
        Friend m_Name As String = ""
        Friend m_BlockTableRecord As Long
        Friend m_TabOrder As Integer
        Public Property LayoutName As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property
        Public ReadOnly Property BlockTableRecordId As ObjectId
            Get
                Return New ObjectId(Db, m_BlockTableRecord)
            End Get
        End Property
        Public Property TabOrder As Integer
            Get
                Return m_TabOrder
            End Get
            Set(value As Integer)
                m_TabOrder = value
            End Set
        End Property
        Public ReadOnly Property ModelType As Boolean
            Get
                Return m_BlockTableRecord = Database.ModelSpaceHandle
            End Get
        End Property
    End Class

    ' ---------------------------------------------------------------- typed values

    Public Enum DxfCode
        Invalid = -9999
        Start = 0
        Text = 1
        XRefPath = 1
        AttributeTag = 2
        ShapeName = 3
        LinetypeName = 6
        TextStyleName = 7
        LayerName = 8
        CLShapeText = 9
        XCoordinate = 10
        Real = 40
        TxtSize = 40
        Int16 = 70
        Int32 = 90
        Handle = 5
        Color = 62
        HasSubentities = 66
        LayoutName = 410
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataBinaryChunk = 1004
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataWorldXCoordinate = 1011
        ExtendedDataReal = 1040
        ExtendedDataDist = 1041
        ExtendedDataScale = 1042
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
        [Operator] = -4
        BlockName = 2
        SoftPointerId = 330
        HardPointerId = 340
        Comment = 999
    End Enum

    Public Enum LispDataType
        None = 5000
        [Double] = 5001
        Point2d = 5002
        Int16 = 5003
        Angle = 5004
        Text = 5005
        ObjectId = 5006
        SelectionSet = 5007
        Orientation = 5008
        Point3d = 5009
        Int32 = 5010
        Void = 5014
        ListBegin = 5016
        ListEnd = 5017
        DottedPair = 5018
        Nil = 5019
        DxfGroup = 5020
        T_atom = 5021
    End Enum

    Partial Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode)
            Me.Value = value
        End Sub
        Public Sub New(typeCode As Integer)
            Me.New(typeCode, Nothing)
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & TypeCode & "," & Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Partial Public Class ResultBuffer
        Inherits DisposableWrapper
        Implements IEnumerable(Of TypedValue)
        Private ReadOnly mList As New List(Of TypedValue)
        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As TypedValue())
            mList.AddRange(values)
        End Sub
        Public Sub Add(value As TypedValue)
            mList.Add(value)
        End Sub
        Public Function AsArray() As TypedValue()
            Return mList.ToArray()
        End Function
        Public Function GetEnumerator() As ResultBufferEnumerator
            Return New ResultBufferEnumerator(mList)
        End Function
        Private Function GetEnumerator2() As IEnumerator(Of TypedValue) Implements IEnumerable(Of TypedValue).GetEnumerator
            Return GetEnumerator()
        End Function
        ' The native buffer the host's C API takes; this stand-in has no native side.
        Public ReadOnly Property UnmanagedObject As IntPtr
            Get
                Return IntPtr.Zero
            End Get
        End Property
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Public Overrides Function ToString() As String
            Return "(" & String.Join(",", mList.Select(Function(t) t.ToString())) & ")"
        End Function
    End Class

End Namespace
