' Stand-in for the host's API (Teigha.DatabaseServices): groups, draw order, layouts, layer states, summary info,
' cloning between drawings, table styles and the extra members of the symbol table records. Data in m_ fields (see DrawingFile.vb).
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.Runtime

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- symbol table records

    Partial Public Class BlockTableRecord
        Friend m_Origin As Point3d
        Friend m_Comments As String = ""
        Friend m_PathName As String = ""
        Friend m_Explodable As Boolean = True
        Friend m_IsDynamic As Boolean
        Friend m_DrawOrder As Long
        Public Property Origin As Point3d
            Get
                Return m_Origin
            End Get
            Set(value As Point3d)
                m_Origin = value
            End Set
        End Property
        Public Property Comments As String
            Get
                Return m_Comments
            End Get
            Set(value As String)
                m_Comments = value
            End Set
        End Property
        Public Property PathName As String
            Get
                Return m_PathName
            End Get
            Set(value As String)
                m_PathName = value
            End Set
        End Property
        Public Property Explodable As Boolean
            Get
                Return m_Explodable
            End Get
            Set(value As Boolean)
                m_Explodable = value
            End Set
        End Property
        Public ReadOnly Property IsFromExternalReference As Boolean
            Get
                Return m_PathName <> ""
            End Get
        End Property
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return m_IsDynamic
            End Get
        End Property
        Public ReadOnly Property HasAttributeDefinitions As Boolean
            Get
                Return m_Entities.Any(Function(h) Db.Objects.ContainsKey(h) AndAlso Not Db.Objects(h).IsErased AndAlso TypeOf Db.Objects(h) Is AttributeDefinition)
            End Get
        End Property
        ''' The block references of this block in the drawing (directOnly: also those nested in other blocks, as the host does).
        Public Function GetBlockReferenceIds(directOnly As Boolean, forceValidity As Boolean) As ObjectIdCollection
            ' Both flags are ignored: only references whose own block is this record are
            ' collected. In the host, directOnly set to False also returns references to the
            ' blocks that nest this one.
            Dim ids As New ObjectIdCollection
            For Each obj In Db.Objects.Values
                Dim r = TryCast(obj, BlockReference)
                If r IsNot Nothing AndAlso Not r.IsErased AndAlso r.m_BlockTableRecord = HandleValue Then ids.Add(r.ObjectId)
            Next
            Return ids
        End Function
        Public Function GetAnonymousBlockIds() As ObjectIdCollection
            Dim ids As New ObjectIdCollection
            For Each obj In Db.Objects.Values
                Dim r = TryCast(obj, BlockReference)
                If r IsNot Nothing AndAlso Not r.IsErased AndAlso r.m_DynamicBlock = HandleValue AndAlso Not ids.Contains(r.BlockTableRecord) Then ids.Add(r.BlockTableRecord)
            Next
            Return ids
        End Function
        ''' The draw order of this block's entities, made on first use (kept in the block's extension dictionary as ACAD_SORTENTS).
        Public ReadOnly Property DrawOrderTableId As ObjectId
            Get
                If m_DrawOrder = 0 OrElse Not Db.Objects.ContainsKey(m_DrawOrder) Then
                    Dim dot As New DrawOrderTable()
                    Db.Put(Db.NextHandle, dot, HandleValue)
                    m_DrawOrder = dot.HandleValue
                End If
                Return New ObjectId(Db, m_DrawOrder)
            End Get
        End Property
    End Class

    Partial Public Class LayerTableRecord
        Friend m_Color As Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
        Friend m_Linetype As Long = Database.ContinuousHandle
        Friend m_LineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Friend m_IsHidden As Boolean
        Friend m_ViewportVisibilityDefault As Boolean
        Public Property Color As Color
            Get
                Return m_Color
            End Get
            Set(value As Color)
                m_Color = value
            End Set
        End Property
        Public Property LinetypeObjectId As ObjectId
            Get
                Return New ObjectId(Db, m_Linetype)
            End Get
            Set(value As ObjectId)
                m_Linetype = value.Handle.Value
            End Set
        End Property
        Public Property LineWeight As LineWeight
            Get
                Return m_LineWeight
            End Get
            Set(value As LineWeight)
                m_LineWeight = value
            End Set
        End Property
        Public Property IsHidden As Boolean
            Get
                Return m_IsHidden
            End Get
            Set(value As Boolean)
                m_IsHidden = value
            End Set
        End Property
        Public Property ViewportVisibilityDefault As Boolean
            Get
                Return m_ViewportVisibilityDefault
            End Get
            Set(value As Boolean)
                m_ViewportVisibilityDefault = value
            End Set
        End Property
        ''' In use when an entity of the drawing is on it, or it is layer 0 or the current layer.
        Public ReadOnly Property IsUsed As Boolean
            Get
                Return m_Name = "0" OrElse Db.Clayer.Handle.Value = HandleValue OrElse
                    Db.Objects.Values.Any(Function(o) TypeOf o Is Entity AndAlso Not o.IsErased AndAlso String.Equals(DirectCast(o, Entity).m_Layer, m_Name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Partial Public Class TextStyleTableRecord
        Friend m_FileName As String = "txt"
        Friend m_BigFontFileName As String = ""
        Friend m_TextSize As Double
        Friend m_XScale As Double = 1.0
        Friend m_ObliquingAngle As Double
        Public Property FileName As String
            Get
                Return m_FileName
            End Get
            Set(value As String)
                m_FileName = value
            End Set
        End Property
        Public Property BigFontFileName As String
            Get
                Return m_BigFontFileName
            End Get
            Set(value As String)
                m_BigFontFileName = value
            End Set
        End Property
        Public Property TextSize As Double
            Get
                Return m_TextSize
            End Get
            Set(value As Double)
                m_TextSize = value
            End Set
        End Property
        Public Property XScale As Double
            Get
                Return m_XScale
            End Get
            Set(value As Double)
                m_XScale = value
            End Set
        End Property
        Public Property ObliquingAngle As Double
            Get
                Return m_ObliquingAngle
            End Get
            Set(value As Double)
                m_ObliquingAngle = value
            End Set
        End Property
    End Class

    Partial Public Class DimStyleTableRecord
        ' suppress first/second extension line, first/second dimension line; text above the line (0 centred);
        ' text inside/outside horizontal; text fill (0 none, 1 background, 2 Dimtfillclr) and its colour; text style
        Friend m_Dimse1 As Boolean
        Friend m_Dimse2 As Boolean
        Friend m_Dimsd1 As Boolean
        Friend m_Dimsd2 As Boolean
        Friend m_Dimtad As Integer
        Friend m_Dimtih As Boolean = True
        Friend m_Dimtoh As Boolean = True
        Friend m_Dimtfill As Integer
        Friend m_Dimtfillclr As Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
        Friend m_Dimtxsty As Long = Database.StandardStyleHandle
        Public Property Dimtxsty As ObjectId
            Get
                Return New ObjectId(Db, m_Dimtxsty)
            End Get
            Set(value As ObjectId)
                m_Dimtxsty = value.Handle.Value
            End Set
        End Property
        Friend m_Dimdec As Integer = 4
        Friend m_Dimscale As Double = 1.0
        Friend m_Dimtxt As Double = 0.18
        Friend m_Dimasz As Double = 0.18
        Public Property Dimdec As Integer
            Get
                Return m_Dimdec
            End Get
            Set(value As Integer)
                m_Dimdec = value
            End Set
        End Property
        Public Property Dimscale As Double
            Get
                Return m_Dimscale
            End Get
            Set(value As Double)
                m_Dimscale = value
            End Set
        End Property
        Public Property Dimtxt As Double
            Get
                Return m_Dimtxt
            End Get
            Set(value As Double)
                m_Dimtxt = value
            End Set
        End Property
        Public Property Dimasz As Double
            Get
                Return m_Dimasz
            End Get
            Set(value As Double)
                m_Dimasz = value
            End Set
        End Property
        ' arrow blocks (0 = the built-in arrow), dimension/extension line and text colours, dimension/extension linetypes (0 = none)
        Friend m_Dimblk, m_Dimblk1, m_Dimblk2, m_Dimldrblk, m_Dimltype, m_Dimltex1, m_Dimltex2 As Long
        Friend m_Dimclrd As Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
        Friend m_Dimclre As Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
        Friend m_Dimclrt As Color = Color.FromColorIndex(ColorMethod.ByBlock, 0)
        Public ReadOnly Property Dimblk As ObjectId
            Get
                Return IdOf(Me, m_Dimblk)
            End Get
        End Property
        Public ReadOnly Property Dimblk1 As ObjectId
            Get
                Return IdOf(Me, m_Dimblk1)
            End Get
        End Property
        Public ReadOnly Property Dimblk2 As ObjectId
            Get
                Return IdOf(Me, m_Dimblk2)
            End Get
        End Property
        Public ReadOnly Property Dimldrblk As ObjectId
            Get
                Return IdOf(Me, m_Dimldrblk)
            End Get
        End Property
        Public ReadOnly Property Dimltype As ObjectId
            Get
                Return IdOf(Me, m_Dimltype)
            End Get
        End Property
        Public ReadOnly Property Dimltex1 As ObjectId
            Get
                Return IdOf(Me, m_Dimltex1)
            End Get
        End Property
        Public ReadOnly Property Dimltex2 As ObjectId
            Get
                Return IdOf(Me, m_Dimltex2)
            End Get
        End Property
        Public ReadOnly Property Dimclrd As Color
            Get
                Return m_Dimclrd
            End Get
        End Property
        Public ReadOnly Property Dimclre As Color
            Get
                Return m_Dimclre
            End Get
        End Property
        Public ReadOnly Property Dimclrt As Color
            Get
                Return m_Dimclrt
            End Get
        End Property
        Public ReadOnly Property Dimtfillclr As Color
            Get
                Return m_Dimtfillclr
            End Get
        End Property
        ' the other dimension variables, with the host's defaults (Dimjogang in radians)
        Friend m_Dimadec As Integer
        Friend m_Dimalt As Boolean
        Friend m_Dimaltd As Integer = 2
        Friend m_Dimaltf As Double = 25.4
        Friend m_Dimaltrnd As Double
        Friend m_Dimalttd As Integer = 2
        Friend m_Dimalttz As Integer
        Friend m_Dimaltu As Integer = 2
        Friend m_Dimaltz As Integer
        Friend m_Dimapost As String = ""
        Friend m_Dimarcsym As Integer
        Friend m_Dimatfit As Integer = 3
        Friend m_Dimaunit As Integer
        Friend m_Dimazin As Integer
        Friend m_Dimcen As Double = 0.09
        Friend m_Dimdle As Double
        Friend m_Dimdli As Double = 0.38
        Friend m_Dimdsep As Char = "."c
        Friend m_Dimexe As Double = 0.18
        Friend m_Dimexo As Double = 0.0625
        Friend m_Dimfrac As Integer
        Friend m_Dimfxlen As Double = 1.0
        Friend m_DimfxlenOn As Boolean
        Friend m_Dimgap As Double = 0.09
        Friend m_Dimjogang As Double = Math.PI / 4
        Friend m_Dimjust As Integer
        Friend m_Dimlfac As Double = 1.0
        Friend m_Dimlim As Boolean
        Friend m_Dimlunit As Integer = 2
        Friend m_Dimlwd As LineWeight = LineWeight.ByBlock
        Friend m_Dimlwe As LineWeight = LineWeight.ByBlock
        Friend m_Dimpost As String = ""
        Friend m_Dimrnd As Double
        Friend m_Dimsah As Boolean
        Friend m_Dimsoxd As Boolean
        Friend m_Dimtdec As Integer = 4
        Friend m_Dimtfac As Double = 1.0
        Friend m_Dimtix As Boolean
        Friend m_Dimtm As Double
        Friend m_Dimtmove As Integer
        Friend m_Dimtofl As Boolean
        Friend m_Dimtol As Boolean
        Friend m_Dimtolj As Integer = 1
        Friend m_Dimtp As Double
        Friend m_Dimtsz As Double
        Friend m_Dimtvp As Double
        Friend m_Dimtzin As Integer
        Friend m_Dimupt As Boolean
        Friend m_Dimzin As Integer
        Public Property Dimadec As Integer
            Get
                Return m_Dimadec
            End Get
            Set(value As Integer)
                m_Dimadec = value
            End Set
        End Property
        Public Property Dimalt As Boolean
            Get
                Return m_Dimalt
            End Get
            Set(value As Boolean)
                m_Dimalt = value
            End Set
        End Property
        Public Property Dimaltd As Integer
            Get
                Return m_Dimaltd
            End Get
            Set(value As Integer)
                m_Dimaltd = value
            End Set
        End Property
        Public Property Dimaltf As Double
            Get
                Return m_Dimaltf
            End Get
            Set(value As Double)
                m_Dimaltf = value
            End Set
        End Property
        Public Property Dimaltrnd As Double
            Get
                Return m_Dimaltrnd
            End Get
            Set(value As Double)
                m_Dimaltrnd = value
            End Set
        End Property
        Public Property Dimalttd As Integer
            Get
                Return m_Dimalttd
            End Get
            Set(value As Integer)
                m_Dimalttd = value
            End Set
        End Property
        Public Property Dimalttz As Integer
            Get
                Return m_Dimalttz
            End Get
            Set(value As Integer)
                m_Dimalttz = value
            End Set
        End Property
        Public Property Dimaltu As Integer
            Get
                Return m_Dimaltu
            End Get
            Set(value As Integer)
                m_Dimaltu = value
            End Set
        End Property
        Public Property Dimaltz As Integer
            Get
                Return m_Dimaltz
            End Get
            Set(value As Integer)
                m_Dimaltz = value
            End Set
        End Property
        Public Property Dimapost As String
            Get
                Return m_Dimapost
            End Get
            Set(value As String)
                m_Dimapost = value
            End Set
        End Property
        Public Property Dimarcsym As Integer
            Get
                Return m_Dimarcsym
            End Get
            Set(value As Integer)
                m_Dimarcsym = value
            End Set
        End Property
        Public Property Dimatfit As Integer
            Get
                Return m_Dimatfit
            End Get
            Set(value As Integer)
                m_Dimatfit = value
            End Set
        End Property
        Public Property Dimaunit As Integer
            Get
                Return m_Dimaunit
            End Get
            Set(value As Integer)
                m_Dimaunit = value
            End Set
        End Property
        Public Property Dimazin As Integer
            Get
                Return m_Dimazin
            End Get
            Set(value As Integer)
                m_Dimazin = value
            End Set
        End Property
        Public Property Dimcen As Double
            Get
                Return m_Dimcen
            End Get
            Set(value As Double)
                m_Dimcen = value
            End Set
        End Property
        Public Property Dimdle As Double
            Get
                Return m_Dimdle
            End Get
            Set(value As Double)
                m_Dimdle = value
            End Set
        End Property
        Public Property Dimdli As Double
            Get
                Return m_Dimdli
            End Get
            Set(value As Double)
                m_Dimdli = value
            End Set
        End Property
        Public Property Dimdsep As Char
            Get
                Return m_Dimdsep
            End Get
            Set(value As Char)
                m_Dimdsep = value
            End Set
        End Property
        Public Property Dimexe As Double
            Get
                Return m_Dimexe
            End Get
            Set(value As Double)
                m_Dimexe = value
            End Set
        End Property
        Public Property Dimexo As Double
            Get
                Return m_Dimexo
            End Get
            Set(value As Double)
                m_Dimexo = value
            End Set
        End Property
        Public Property Dimfrac As Integer
            Get
                Return m_Dimfrac
            End Get
            Set(value As Integer)
                m_Dimfrac = value
            End Set
        End Property
        Public Property Dimfxlen As Double
            Get
                Return m_Dimfxlen
            End Get
            Set(value As Double)
                m_Dimfxlen = value
            End Set
        End Property
        Public Property DimfxlenOn As Boolean
            Get
                Return m_DimfxlenOn
            End Get
            Set(value As Boolean)
                m_DimfxlenOn = value
            End Set
        End Property
        Public Property Dimgap As Double
            Get
                Return m_Dimgap
            End Get
            Set(value As Double)
                m_Dimgap = value
            End Set
        End Property
        Public Property Dimjogang As Double
            Get
                Return m_Dimjogang
            End Get
            Set(value As Double)
                m_Dimjogang = value
            End Set
        End Property
        Public Property Dimjust As Integer
            Get
                Return m_Dimjust
            End Get
            Set(value As Integer)
                m_Dimjust = value
            End Set
        End Property
        Public Property Dimlfac As Double
            Get
                Return m_Dimlfac
            End Get
            Set(value As Double)
                m_Dimlfac = value
            End Set
        End Property
        Public Property Dimlim As Boolean
            Get
                Return m_Dimlim
            End Get
            Set(value As Boolean)
                m_Dimlim = value
            End Set
        End Property
        Public Property Dimlunit As Integer
            Get
                Return m_Dimlunit
            End Get
            Set(value As Integer)
                m_Dimlunit = value
            End Set
        End Property
        Public Property Dimlwd As LineWeight
            Get
                Return m_Dimlwd
            End Get
            Set(value As LineWeight)
                m_Dimlwd = value
            End Set
        End Property
        Public Property Dimlwe As LineWeight
            Get
                Return m_Dimlwe
            End Get
            Set(value As LineWeight)
                m_Dimlwe = value
            End Set
        End Property
        Public Property Dimpost As String
            Get
                Return m_Dimpost
            End Get
            Set(value As String)
                m_Dimpost = value
            End Set
        End Property
        Public Property Dimrnd As Double
            Get
                Return m_Dimrnd
            End Get
            Set(value As Double)
                m_Dimrnd = value
            End Set
        End Property
        Public Property Dimsah As Boolean
            Get
                Return m_Dimsah
            End Get
            Set(value As Boolean)
                m_Dimsah = value
            End Set
        End Property
        Public Property Dimsd1 As Boolean
            Get
                Return m_Dimsd1
            End Get
            Set(value As Boolean)
                m_Dimsd1 = value
            End Set
        End Property
        Public Property Dimsd2 As Boolean
            Get
                Return m_Dimsd2
            End Get
            Set(value As Boolean)
                m_Dimsd2 = value
            End Set
        End Property
        Public Property Dimse1 As Boolean
            Get
                Return m_Dimse1
            End Get
            Set(value As Boolean)
                m_Dimse1 = value
            End Set
        End Property
        Public Property Dimse2 As Boolean
            Get
                Return m_Dimse2
            End Get
            Set(value As Boolean)
                m_Dimse2 = value
            End Set
        End Property
        Public Property Dimsoxd As Boolean
            Get
                Return m_Dimsoxd
            End Get
            Set(value As Boolean)
                m_Dimsoxd = value
            End Set
        End Property
        Public Property Dimtad As Integer
            Get
                Return m_Dimtad
            End Get
            Set(value As Integer)
                m_Dimtad = value
            End Set
        End Property
        Public Property Dimtdec As Integer
            Get
                Return m_Dimtdec
            End Get
            Set(value As Integer)
                m_Dimtdec = value
            End Set
        End Property
        Public Property Dimtfac As Double
            Get
                Return m_Dimtfac
            End Get
            Set(value As Double)
                m_Dimtfac = value
            End Set
        End Property
        Public Property Dimtfill As Integer
            Get
                Return m_Dimtfill
            End Get
            Set(value As Integer)
                m_Dimtfill = value
            End Set
        End Property
        Public Property Dimtih As Boolean
            Get
                Return m_Dimtih
            End Get
            Set(value As Boolean)
                m_Dimtih = value
            End Set
        End Property
        Public Property Dimtix As Boolean
            Get
                Return m_Dimtix
            End Get
            Set(value As Boolean)
                m_Dimtix = value
            End Set
        End Property
        Public Property Dimtm As Double
            Get
                Return m_Dimtm
            End Get
            Set(value As Double)
                m_Dimtm = value
            End Set
        End Property
        Public Property Dimtmove As Integer
            Get
                Return m_Dimtmove
            End Get
            Set(value As Integer)
                m_Dimtmove = value
            End Set
        End Property
        Public Property Dimtofl As Boolean
            Get
                Return m_Dimtofl
            End Get
            Set(value As Boolean)
                m_Dimtofl = value
            End Set
        End Property
        Public Property Dimtoh As Boolean
            Get
                Return m_Dimtoh
            End Get
            Set(value As Boolean)
                m_Dimtoh = value
            End Set
        End Property
        Public Property Dimtol As Boolean
            Get
                Return m_Dimtol
            End Get
            Set(value As Boolean)
                m_Dimtol = value
            End Set
        End Property
        Public Property Dimtolj As Integer
            Get
                Return m_Dimtolj
            End Get
            Set(value As Integer)
                m_Dimtolj = value
            End Set
        End Property
        Public Property Dimtp As Double
            Get
                Return m_Dimtp
            End Get
            Set(value As Double)
                m_Dimtp = value
            End Set
        End Property
        Public Property Dimtsz As Double
            Get
                Return m_Dimtsz
            End Get
            Set(value As Double)
                m_Dimtsz = value
            End Set
        End Property
        Public Property Dimtvp As Double
            Get
                Return m_Dimtvp
            End Get
            Set(value As Double)
                m_Dimtvp = value
            End Set
        End Property
        Public Property Dimtzin As Integer
            Get
                Return m_Dimtzin
            End Get
            Set(value As Integer)
                m_Dimtzin = value
            End Set
        End Property
        Public Property Dimupt As Boolean
            Get
                Return m_Dimupt
            End Get
            Set(value As Boolean)
                m_Dimupt = value
            End Set
        End Property
        Public Property Dimzin As Integer
            Get
                Return m_Dimzin
            End Get
            Set(value As Integer)
                m_Dimzin = value
            End Set
        End Property
    End Class

    ' ---------------------------------------------------------------- groups and draw order

    Partial Public Class Entity
        ' Persistent reactors here are the groups that hold the entity.
        Public Function HasPersistentReactor(reactorId As ObjectId) As Boolean
            Dim grp = TryCast(If(reactorId.IsValid, reactorId.Db.Objects(reactorId.Handle.Value), Nothing), Group)
            Return grp IsNot Nothing AndAlso grp.m_Entities.Contains(HandleValue)
        End Function
    End Class

    Partial Public Class Group
        Inherits DBObject
        Friend m_Name As String = ""
        Friend m_Description As String = ""
        Friend m_Selectable As Boolean = True
        ' A group's name is its key in the dictionary that holds it; renaming it renames that key.
        Public Property Name As String
            Get
                Dim d = TryCast(If(Db IsNot Nothing AndAlso Db.Objects.ContainsKey(m_Owner), Db.Objects(m_Owner), Nothing), DBDictionary)
                Return If(d?.NameAt(ObjectId), m_Name)
            End Get
            Set(value As String)
                Dim d = TryCast(If(Db IsNot Nothing AndAlso Db.Objects.ContainsKey(m_Owner), Db.Objects(m_Owner), Nothing), DBDictionary)
                If d?.NameAt(ObjectId) IsNot Nothing Then d.SetName(d.NameAt(ObjectId), value)
                m_Name = value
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
        Public Property Selectable As Boolean
            Get
                Return m_Selectable
            End Get
            Set(value As Boolean)
                m_Selectable = value
            End Set
        End Property
        Friend m_Entities As New List(Of Long)
        Public Sub New()
        End Sub
        Public Sub New(description As String, selectable As Boolean)
            m_Description = description
            m_Selectable = selectable
        End Sub
        Public Sub Append(id As ObjectId)
            If Not m_Entities.Contains(id.Handle.Value) Then m_Entities.Add(id.Handle.Value)
        End Sub
        Public Sub Append(ids As ObjectIdCollection)
            For Each oid In ids
                Append(oid)
            Next
        End Sub
        Public Sub Remove(ids As ObjectIdCollection)
            For Each one In ids
                Remove(one)
            Next
        End Sub
        ' A group outside the drawing's group dictionary (one that came with an xref) can't be edited.
        Public ReadOnly Property IsNotAccessible As Boolean
            Get
                Return m_Owner <> Database.GroupDictHandle
            End Get
        End Property
        Public Sub Remove(id As ObjectId)
            m_Entities.Remove(id.Handle.Value)
        End Sub
        Public Function Has(ent As Entity) As Boolean
            Return m_Entities.Contains(ent.HandleValue)
        End Function
        Public Sub Clear()
            m_Entities.Clear()
        End Sub
        Public Function GetAllEntityIds() As ObjectId()
            Return m_Entities.Where(Function(h) Db.Objects.ContainsKey(h) AndAlso Not Db.Objects(h).IsErased).Select(Function(h) New ObjectId(Db, h)).ToArray()
        End Function
        Public ReadOnly Property NumEntities As Integer
            Get
                Return GetAllEntityIds().Length
            End Get
        End Property
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return m_Name.StartsWith("*")
            End Get
        End Property
        Public Sub SetAnonymous()
            Dim dict = DirectCast(Db.Objects(Database.GroupDictHandle), DBDictionary)
            Dim n = 1
            While dict.Contains("*A" & n)
                n += 1
            End While
            Dim old = dict.NameAt(ObjectId)
            If old IsNot Nothing Then dict.SetName(old, "*A" & n)
            m_Name = "*A" & n
        End Sub
    End Class

    ''' The draw order of a block's entities: the handles in drawing order, back to front. Entities not listed follow in the block's order.
    Partial Public Class DrawOrderTable
        Inherits DBObject
        Friend m_Order As New List(Of Long)
        Public Sub New()
        End Sub
        Private Function FullOrder() As List(Of Long)
            Dim blk = DirectCast(Db.Objects(m_Owner), BlockTableRecord)
            Dim live = blk.m_Entities.Where(Function(h) Db.Objects.ContainsKey(h) AndAlso Not Db.Objects(h).IsErased).ToList()
            Dim order = m_Order.Where(Function(h) live.Contains(h)).ToList()
            order.AddRange(live.Where(Function(h) Not order.Contains(h)))
            Return order
        End Function
        Public Function GetFullDrawOrder(honorSortentsMask As Byte) As ObjectIdCollection
            Return New ObjectIdCollection(FullOrder().Select(Function(h) New ObjectId(Db, h)).ToArray())
        End Function
        Private Sub Move(ids As ObjectIdCollection, toTop As Boolean)
            Dim order = FullOrder()
            Dim moved = order.Where(Function(h) ids.Any(Function(i) i.Handle.Value = h)).ToList()
            order.RemoveAll(Function(h) moved.Contains(h))
            If toTop Then order.AddRange(moved) Else order.InsertRange(0, moved)
            m_Order = order
        End Sub
        Public Sub MoveToTop(ids As ObjectIdCollection)
            Move(ids, True)
        End Sub
        Public Sub MoveToBottom(ids As ObjectIdCollection)
            Move(ids, False)
        End Sub
        Public Sub MoveAbove(ids As ObjectIdCollection, target As ObjectId)
            Dim order = FullOrder()
            Dim moved = order.Where(Function(h) ids.Any(Function(i) i.Handle.Value = h)).ToList()
            order.RemoveAll(Function(h) moved.Contains(h))
            order.InsertRange(order.IndexOf(target.Handle.Value) + 1, moved)
            m_Order = order
        End Sub
        Public Sub MoveBelow(ids As ObjectIdCollection, target As ObjectId)
            Dim order = FullOrder()
            Dim moved = order.Where(Function(h) ids.Any(Function(i) i.Handle.Value = h)).ToList()
            order.RemoveAll(Function(h) moved.Contains(h))
            order.InsertRange(Math.Max(0, order.IndexOf(target.Handle.Value)), moved)
            m_Order = order
        End Sub
    End Class

    ' ---------------------------------------------------------------- table styles

    Public Enum FlowDirection
        TopToBottom = 0
        BottomToTop = 1
    End Enum

    Partial Public Class TableStyle
        Inherits DBObject
        Friend m_Name As String = ""
        Friend m_IsTitleSuppressed As Boolean
        Friend m_IsHeaderSuppressed As Boolean
        Friend m_HorizontalCellMargin As Double = 0.06
        Friend m_VerticalCellMargin As Double = 0.06
        Friend m_FlowDirection As FlowDirection
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property
        Public Property IsTitleSuppressed As Boolean
            Get
                Return m_IsTitleSuppressed
            End Get
            Set(value As Boolean)
                m_IsTitleSuppressed = value
            End Set
        End Property
        Public Property IsHeaderSuppressed As Boolean
            Get
                Return m_IsHeaderSuppressed
            End Get
            Set(value As Boolean)
                m_IsHeaderSuppressed = value
            End Set
        End Property
        Public Property HorizontalCellMargin As Double
            Get
                Return m_HorizontalCellMargin
            End Get
            Set(value As Double)
                m_HorizontalCellMargin = value
            End Set
        End Property
        Public Property VerticalCellMargin As Double
            Get
                Return m_VerticalCellMargin
            End Get
            Set(value As Double)
                m_VerticalCellMargin = value
            End Set
        End Property
        Public Property FlowDirection As FlowDirection
            Get
                Return m_FlowDirection
            End Get
            Set(value As FlowDirection)
                m_FlowDirection = value
            End Set
        End Property
        Friend m_TextHeights As New List(Of Double) From {0.18, 0.25, 0.18}
        ' text styles of data, title and header rows
        Friend m_TextStyles As New List(Of Long) From {Database.StandardStyleHandle, Database.StandardStyleHandle, Database.StandardStyleHandle}
        Public Sub New()
        End Sub
        Private Shared Function Slot(rowType As RowType) As Integer
            Return If((rowType And RowType.TitleRow) <> 0, 1, If((rowType And RowType.HeaderRow) <> 0, 2, 0))
        End Function
        Public Function TextHeight(rowType As RowType) As Double
            Return m_TextHeights(Slot(rowType))
        End Function
        Public Sub SetTextHeight(height As Double, rowTypes As Integer)
            For Each t In {RowType.DataRow, RowType.TitleRow, RowType.HeaderRow}
                If (rowTypes And t) <> 0 Then m_TextHeights(Slot(t)) = height
            Next
        End Sub
        Public Function TextStyle(rowType As RowType) As ObjectId
            Return New ObjectId(Db, m_TextStyles(Slot(rowType)))
        End Function
        ''' Sets the text style of the given row types (UnknownRow, 0: all of them).
        Public Sub SetTextStyle(id As ObjectId, rowTypes As Integer)
            For Each t In {RowType.DataRow, RowType.TitleRow, RowType.HeaderRow}
                If rowTypes = 0 OrElse (rowTypes And t) <> 0 Then m_TextStyles(Slot(t)) = id.Handle.Value
            Next
        End Sub
    End Class

    ' ---------------------------------------------------------------- plot settings

    Public Enum PlotPaperUnit
        Inches = 0
        Millimeters = 1
        Pixels = 2
    End Enum

    Public Enum PlotRotation
        Degrees000 = 0
        Degrees090 = 1
        Degrees180 = 2
        Degrees270 = 3
    End Enum

    Public Structure CustomScale
        Public ReadOnly Property Numerator As Double
        Public ReadOnly Property Denominator As Double
        Public Sub New(numerator As Double, denominator As Double)
            Me.Numerator = numerator : Me.Denominator = denominator
        End Sub
        Public ReadOnly Property Scale As Double
            Get
                Return Numerator / Denominator
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return "(" & Numerator.ToString() & "," & Denominator.ToString() & ")"
        End Function
    End Structure

    ''' A page setup: the plotter, paper and scale settings that a layout plots with (Layout inherits them).
    Partial Public Class PlotSettings
        Inherits DBObject
        Friend m_CanonicalMediaName As String = ""
        Friend m_CurrentStyleSheet As String = ""
        Friend m_DrawViewportsFirst As Boolean
        Friend m_PlotAsRaster As Boolean
        Friend m_PlotCentered As Boolean
        Friend m_PlotConfigurationName As String = "None"
        Friend m_PlotHidden As Boolean
        Friend m_PlotOrigin As Point2d
        Friend m_PlotPaperSize As Point2d
        Friend m_PlotPaperUnits As PlotPaperUnit
        Friend m_PlotPlotStyles As Boolean = True
        Friend m_PlotRotation As PlotRotation
        Friend m_PlotSettingsName As String = ""
        Friend m_PlotWireframe As Boolean
        Friend m_PrintLineweights As Boolean = True
        Friend m_ScaleLineweights As Boolean
        Friend m_UseStandardScale As Boolean = True
        Friend m_PlotViewportBorders As Boolean
        Friend m_StdScale As Double = 1.0
        Public ReadOnly Property PlotViewportBorders As Boolean
            Get
                Return m_PlotViewportBorders
            End Get
        End Property
        Public ReadOnly Property StdScale As Double
            Get
                Return m_StdScale
            End Get
        End Property
        Friend m_ScaleNumerator As Double = 1.0
        Friend m_ScaleDenominator As Double = 1.0
        Friend m_MarginsMin As Point2d
        Friend m_MarginsMax As Point2d
        Friend m_WindowMin As Point2d
        Friend m_WindowMax As Point2d
        Public ReadOnly Property CanonicalMediaName As String
            Get
                Return m_CanonicalMediaName
            End Get
        End Property
        Public ReadOnly Property CurrentStyleSheet As String
            Get
                Return m_CurrentStyleSheet
            End Get
        End Property
        Public ReadOnly Property DrawViewportsFirst As Boolean
            Get
                Return m_DrawViewportsFirst
            End Get
        End Property
        Public ReadOnly Property PlotAsRaster As Boolean
            Get
                Return m_PlotAsRaster
            End Get
        End Property
        Public ReadOnly Property PlotCentered As Boolean
            Get
                Return m_PlotCentered
            End Get
        End Property
        Public ReadOnly Property PlotConfigurationName As String
            Get
                Return m_PlotConfigurationName
            End Get
        End Property
        Public ReadOnly Property PlotHidden As Boolean
            Get
                Return m_PlotHidden
            End Get
        End Property
        Public ReadOnly Property PlotOrigin As Point2d
            Get
                Return m_PlotOrigin
            End Get
        End Property
        Public ReadOnly Property PlotPaperSize As Point2d
            Get
                Return m_PlotPaperSize
            End Get
        End Property
        Public ReadOnly Property PlotPaperUnits As PlotPaperUnit
            Get
                Return m_PlotPaperUnits
            End Get
        End Property
        Public ReadOnly Property PlotPlotStyles As Boolean
            Get
                Return m_PlotPlotStyles
            End Get
        End Property
        Public ReadOnly Property PlotRotation As PlotRotation
            Get
                Return m_PlotRotation
            End Get
        End Property
        Public ReadOnly Property PlotSettingsName As String
            Get
                Return m_PlotSettingsName
            End Get
        End Property
        Public ReadOnly Property PlotWireframe As Boolean
            Get
                Return m_PlotWireframe
            End Get
        End Property
        Public ReadOnly Property PrintLineweights As Boolean
            Get
                Return m_PrintLineweights
            End Get
        End Property
        Public ReadOnly Property ScaleLineweights As Boolean
            Get
                Return m_ScaleLineweights
            End Get
        End Property
        Public ReadOnly Property UseStandardScale As Boolean
            Get
                Return m_UseStandardScale
            End Get
        End Property
        Public ReadOnly Property CustomPrintScale As CustomScale
            Get
                Return New CustomScale(m_ScaleNumerator, m_ScaleDenominator)
            End Get
        End Property
        Public ReadOnly Property PlotPaperMargins As Extents2d
            Get
                Return New Extents2d(m_MarginsMin, m_MarginsMax)
            End Get
        End Property
        Public ReadOnly Property PlotWindowArea As Extents2d
            Get
                Return New Extents2d(m_WindowMin, m_WindowMax)
            End Get
        End Property
        ''' Takes over every plot setting of the other page setup or layout (not its name, block or tab).
        Public Sub CopyFrom(other As DBObject)
            Dim src = DirectCast(other, PlotSettings)
            Db?.TransactionManager.TopTransaction?.Remember(Me)
            For Each f In GetType(PlotSettings).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly)
                If f.Name.StartsWith("m_") Then f.SetValue(Me, f.GetValue(src))
            Next
        End Sub
    End Class

    ' ---------------------------------------------------------------- annotation scales

    ''' The drawing's annotation scales: one Xrecord a scale in the ACAD_SCALELIST dictionary.
    Partial Public Class ObjectContextManager
        Private ReadOnly mDb As Database
        Friend Sub New(db As Database)
            mDb = db
        End Sub
        Public Function GetContextCollection(name As String) As ObjectContextCollection
            If name <> "ACDB_ANNOTATIONSCALES" Then Return Nothing
            Return New ObjectContextCollection(mDb, "ACAD_SCALELIST")
        End Function
    End Class

    Partial Public Class ObjectContextCollection
        Implements IEnumerable(Of ObjectContext)
        Private ReadOnly mDb As Database, mKey As String
        Friend Sub New(db As Database, key As String)
            mDb = db : mKey = key
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of ObjectContext) Implements IEnumerable(Of ObjectContext).GetEnumerator
            Dim lst As New List(Of ObjectContext)
            Dim nod = DirectCast(mDb.Objects(Database.NamedDictHandle), DBDictionary)
            If nod.Contains(mKey) Then
                For Each e As DBDictionaryEntry In DirectCast(mDb.Objects(nod.GetAt(mKey).Handle.Value), DBDictionary)
                    Dim x = TryCast(mDb.Objects(e.Value.Handle.Value), Xrecord)
                    If x IsNot Nothing AndAlso Not x.IsErased Then lst.Add(New AnnotationScale(x))
                Next
            End If
            Return lst.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Partial Public Class ObjectContext
        Protected ReadOnly Rec As Xrecord
        Friend Sub New(rec As Xrecord)
            Me.Rec = rec
        End Sub
        ''' The handle of the record that holds the context.
        Public ReadOnly Property UniqueIdentifier As Long
            Get
                Return Rec.HandleValue
            End Get
        End Property
    End Class

    Partial Public Class AnnotationScale
        Inherits ObjectContext
        Friend Sub New(rec As Xrecord)
            MyBase.New(rec)
        End Sub
    End Class

    ' ---------------------------------------------------------------- layouts

    Public Delegate Sub LayoutEventHandler(sender As Object, e As LayoutEventArgs)

    Public Class LayoutEventArgs
        Inherits EventArgs
        Public ReadOnly Property Name As String
        Public ReadOnly Property Id As ObjectId
        Public Sub New(name As String, id As ObjectId)
            Me.Name = name
            Me.Id = id
        End Sub
    End Class

    Public Delegate Sub LayoutRenamedEventHandler(sender As Object, e As LayoutRenamedEventArgs)

    Public Class LayoutRenamedEventArgs
        Inherits EventArgs
        Public ReadOnly Property OldName As String
        Public ReadOnly Property NewName As String
        Public ReadOnly Property Id As ObjectId
        Public Sub New(oldName As String, newName As String, id As ObjectId)
            Me.OldName = oldName
            Me.NewName = newName
            Me.Id = id
        End Sub
    End Class

    ''' The layouts of the active drawing; the current one is the CTAB variable of the drawing.
    Partial Public Class LayoutManager
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Private Shared ReadOnly mCurrent As New LayoutManager()
        Public Event LayoutSwitched As LayoutEventHandler
        Public Event LayoutCreated As LayoutEventHandler
        Public Event LayoutRemoved As LayoutEventHandler
        Public Event LayoutRenamed As LayoutRenamedEventHandler
        Public Event LayoutsReordered As EventHandler
        Public Shared ReadOnly Property Current As LayoutManager
            Get
                Return mCurrent
            End Get
        End Property
        Private ReadOnly Property Db As Database
            Get
                Return Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            End Get
        End Property
        Private ReadOnly Property Dict As DBDictionary
            Get
                Return DirectCast(Db.Objects(Database.LayoutDictHandle), DBDictionary)
            End Get
        End Property
        Public ReadOnly Property LayoutCount As Integer
            Get
                Return Dict.Count
            End Get
        End Property
        Public Function GetLayoutId(name As String) As ObjectId
            Return If(Dict.Contains(name), Dict.GetAt(name), ObjectId.Null)
        End Function
        Public Function LayoutExists(name As String) As Boolean
            Return Dict.Contains(name)
        End Function
        Public Property CurrentLayout As String
            Get
                If Db.Tilemode Then Return "Model"
                Dim name As Object = Nothing
                If Db.Vars.TryGetValue("CTAB", name) AndAlso Dict.Contains(CStr(name)) Then Return CStr(name)
                Return DirectCast(Db.Objects(Database.PaperLayoutHandle), Layout).LayoutName
            End Get
            Set(value As String)
                If Not Dict.Contains(value) Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound")
                Dim lay = DirectCast(Db.Objects(Dict.GetAt(value).Handle.Value), Layout)
                Db.Vars("CTAB") = lay.LayoutName
                Db.Tilemode = lay.ModelType
                RaiseEvent LayoutSwitched(Me, New LayoutEventArgs(lay.LayoutName, lay.ObjectId))
            End Set
        End Property
        ''' A new paper space layout with its own block.
        Public Function CreateLayout(name As String) As ObjectId
            If Dict.Contains(name) Then Throw New Teigha.Runtime.Exception(ErrorStatus.DuplicateRecordName, "eDuplicateRecordName")
            Dim bt = DirectCast(Db.Objects(Database.BlockTableHandle), BlockTable)
            Dim n = 0
            While bt.Has("*Paper_Space" & n)
                n += 1
            End While
            Dim blk As New BlockTableRecord() With {.m_Name = "*Paper_Space" & n}
            Db.AddObject(blk, bt.ObjectId)
            Dim lay As New Layout() With {.m_Name = name, .m_BlockTableRecord = blk.HandleValue, .m_TabOrder = Dict.Count}
            Dim id = Dict.SetAt(name, lay)
            blk.m_Layout = lay.HandleValue
            RaiseEvent LayoutCreated(Me, New LayoutEventArgs(name, id))
            Return id
        End Function
        Public Sub DeleteLayout(name As String)
            Dim id = GetLayoutId(name)
            If id.IsNull OrElse name = "Model" Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput")
            Dim lay = DirectCast(Db.Objects(id.Handle.Value), Layout)
            If CurrentLayout = lay.LayoutName Then CurrentLayout = "Model"
            Dim blk = Db.Objects(lay.m_BlockTableRecord)
            For Each h In DirectCast(blk, BlockTableRecord).m_Entities
                Db.Objects(h).Erase()
            Next
            If lay.m_BlockTableRecord <> Database.PaperSpaceHandle Then blk.Erase()
            lay.Erase()
            Dict.Remove(name)
            RaiseEvent LayoutRemoved(Me, New LayoutEventArgs(name, id))
        End Sub
        Public Sub RenameLayout(oldName As String, newName As String)
            Dim id = GetLayoutId(oldName)
            If id.IsNull Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound")
            If Dict.Contains(newName) AndAlso Not String.Equals(oldName, newName, StringComparison.OrdinalIgnoreCase) Then Throw New Teigha.Runtime.Exception(ErrorStatus.DuplicateRecordName, "eDuplicateRecordName")
            Dim wasCurrent = CurrentLayout = oldName
            Dict.SetName(oldName, newName)
            DirectCast(Db.Objects(id.Handle.Value), Layout).m_Name = newName
            If wasCurrent Then Db.Vars("CTAB") = newName
            RaiseEvent LayoutRenamed(Me, New LayoutRenamedEventArgs(oldName, newName, id))
        End Sub
        ''' A new layout holding copies of the source layout's entities.
        Public Sub CopyLayout(copyName As String, newName As String)
            Dim src = GetLayoutId(copyName)
            If src.IsNull Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound")
            Dim id = CreateLayout(newName)
            Dim srcBlk = DirectCast(Db.Objects(DirectCast(Db.Objects(src.Handle.Value), Layout).m_BlockTableRecord), BlockTableRecord)
            Dim newBlk = DirectCast(Db.Objects(DirectCast(Db.Objects(id.Handle.Value), Layout).m_BlockTableRecord), BlockTableRecord)
            Dim ids As New ObjectIdCollection(srcBlk.Cast(Of ObjectId)().ToArray())
            Db.DeepCloneObjects(ids, newBlk.ObjectId, New IdMapping(), False)
        End Sub
    End Class

    ' ---------------------------------------------------------------- layer states

    <Flags> Public Enum LayerStateMasks
        None = 0
        [On] = 1
        Frozen = 2
        Locked = 4
        Plot = 8
        NewViewport = 16
        NewViewportFrozen = 16
        Color = 32
        LineType = 64
        LineWeight = 128
        PlotStyle = 256
        CurrentViewport = 512
        Transparency = 1024
        All = 65535
    End Enum

    ''' Layer states kept in the drawing's named objects dictionary: ACAD_LAYERSTATES holds one Xrecord a state,
    ''' with for each layer its name (8), flags off/frozen/locked/not plotted (70), colour index (62) and linetype handle (330).
    Partial Public Class LayerStateManager
        Implements IDisposable
        Private ReadOnly mDb As Database
        Friend Sub New(db As Database)
            mDb = db
        End Sub
        Private Function States(create As Boolean) As DBDictionary
            Dim nod = DirectCast(mDb.Objects(Database.NamedDictHandle), DBDictionary)
            ' In the host, ACAD_LAYERSTATES lives in the extension dictionary of the layer table.
            ' Here it sits straight under the named objects dictionary.
            If nod.Contains("ACAD_LAYERSTATES") Then Return DirectCast(mDb.Objects(nod.GetAt("ACAD_LAYERSTATES").Handle.Value), DBDictionary)
            If Not create Then Return Nothing
            Dim d As New DBDictionary()
            nod.SetAt("ACAD_LAYERSTATES", d)
            Return d
        End Function
        Public Function HasLayerState(name As String) As Boolean
            Dim d = States(False)
            Return d IsNot Nothing AndAlso d.Contains(name)
        End Function
        Public Sub SaveLayerState(name As String, mask As LayerStateMasks, viewportId As ObjectId)
            ' viewportId is ignored, and only on/frozen/locked/plot flags, colour index and
            ' linetype are stored. The host also saves lineweight, plot style, transparency and
            ' viewport overrides in a layer state.
            Dim data As New List(Of TypedValue) From {New TypedValue(90, CInt(mask))}
            For Each h In DirectCast(mDb.Objects(Database.LayerTableHandle), LayerTable).m_Records
                Dim lay = TryCast(mDb.Objects(h), LayerTableRecord)
                If lay Is Nothing OrElse lay.IsErased Then Continue For
                Dim flags = If(lay.m_IsOff, 1, 0) Or If(lay.m_IsFrozen, 2, 0) Or If(lay.m_IsLocked, 4, 0) Or If(lay.m_IsPlottable, 0, 8)
                data.Add(New TypedValue(8, lay.Name))
                data.Add(New TypedValue(70, CShort(flags)))
                data.Add(New TypedValue(62, lay.m_Color.ColorIndex))
                data.Add(New TypedValue(330, New ObjectId(mDb, lay.m_Linetype)))
            Next
            Dim d = States(True)
            If d.Contains(name) Then
                Dim x = DirectCast(mDb.Objects(d.GetAt(name).Handle.Value), Xrecord)
                mDb.TransactionManager.TopTransaction?.Remember(x)
                x.m_Data = data
            Else
                d.SetAt(name, New Xrecord() With {.m_Data = data})
            End If
        End Sub
        Public Sub RestoreLayerState(name As String, viewportId As ObjectId, restoreFlags As Integer, mask As LayerStateMasks)
            If Not HasLayerState(name) Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound")
            Dim x = DirectCast(mDb.Objects(States(False).GetAt(name).Handle.Value), Xrecord)
            Dim layers = DirectCast(mDb.Objects(Database.LayerTableHandle), LayerTable)
            ' restoreFlags and viewportId are ignored. Mask bits other than On, Frozen, Locked,
            ' Plot, Color and LineType restore nothing, because nothing else was saved. The host
            ' restores those other properties too.
            Dim i = 1
            While i + 3 < x.m_Data.Count + 1 AndAlso i < x.m_Data.Count
                Dim lname = CStr(x.m_Data(i).Value), flags = CInt(x.m_Data(i + 1).Value)
                Dim aci = CShort(x.m_Data(i + 2).Value), lt = DirectCast(x.m_Data(i + 3).Value, ObjectId)
                i += 4
                If Not layers.Has(lname) Then Continue While
                Dim lay = DirectCast(mDb.Objects(layers(lname).Handle.Value), LayerTableRecord)
                mDb.TransactionManager.TopTransaction?.Remember(lay)
                If (mask And LayerStateMasks.On) <> 0 Then lay.m_IsOff = (flags And 1) <> 0
                If (mask And LayerStateMasks.Frozen) <> 0 Then lay.m_IsFrozen = (flags And 2) <> 0
                If (mask And LayerStateMasks.Locked) <> 0 Then lay.m_IsLocked = (flags And 4) <> 0
                If (mask And LayerStateMasks.Plot) <> 0 Then lay.m_IsPlottable = (flags And 8) = 0
                If (mask And LayerStateMasks.Color) <> 0 Then lay.m_Color = Color.FromColorIndex(ColorMethod.ByAci, aci)
                If (mask And LayerStateMasks.LineType) <> 0 AndAlso mDb.Objects.ContainsKey(lt.Handle.Value) Then lay.m_Linetype = lt.Handle.Value
            End While
        End Sub
        Public Sub DeleteLayerState(name As String)
            If Not HasLayerState(name) Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound")
            Dim d = States(False)
            mDb.Objects(d.GetAt(name).Handle.Value).Erase()
            d.Remove(name)
        End Sub
        Public Sub RenameLayerState(oldName As String, newName As String)
            States(True).SetName(oldName, newName)
        End Sub
        ''' The ACAD_LAYERSTATES dictionary; made when absent and createIfNonExist is set, else Null.
        Public Function LayerStatesDictionaryId(createIfNonExist As Boolean) As ObjectId
            Dim d = States(createIfNonExist)
            Return If(d Is Nothing, ObjectId.Null, d.ObjectId)
        End Function
        ' A state's description is the state Xrecord's last item, code 301, after the layers' groups of four.
        Private Function StateRecord(name As String) As Xrecord
            If Not HasLayerState(name) Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound")
            Return DirectCast(mDb.Objects(States(False).GetAt(name).Handle.Value), Xrecord)
        End Function
        Public Function GetLayerStateDescription(name As String) As String
            Dim x = StateRecord(name)
            Return If(x.m_Data.Count > 0 AndAlso x.m_Data.Last().TypeCode = 301, CStr(x.m_Data.Last().Value), "")
        End Function
        Public Sub SetLayerStateDescription(name As String, description As String)
            Dim x = StateRecord(name)
            mDb.TransactionManager.TopTransaction?.Remember(x)
            If x.m_Data.Count > 0 AndAlso x.m_Data.Last().TypeCode = 301 Then x.m_Data.RemoveAt(x.m_Data.Count - 1)
            x.m_Data.Add(New TypedValue(301, description))
        End Sub
        ''' A layer state file: group code and value on alternate lines; the state's name (1), mask (91), description (301),
        ''' then for each layer its name (8), flags (90), colour (62) and linetype name (6).
        Public Sub ExportLayerState(stateName As String, fileName As String)
            Dim x = StateRecord(stateName)
            Dim lines As New List(Of String) From {"0", "LAYERSTATE", "1", stateName, "91", CStr(x.m_Data(0).Value), "301", GetLayerStateDescription(stateName)}
            Dim i = 1
            While i + 3 < x.m_Data.Count
                Dim lt = DirectCast(x.m_Data(i + 3).Value, ObjectId)
                Dim ltName = If(mDb.Objects.ContainsKey(lt.Handle.Value), DirectCast(mDb.Objects(lt.Handle.Value), LinetypeTableRecord).Name, "Continuous")
                lines.AddRange({"8", CStr(x.m_Data(i).Value), "90", CStr(x.m_Data(i + 1).Value), "62", CStr(x.m_Data(i + 2).Value), "6", ltName})
                i += 4
            End While
            IO.File.WriteAllLines(fileName, lines)
        End Sub
        ''' Reads a file that ExportLayerState wrote into a new state of the name it holds (else the file's name).
        Public Sub ImportLayerState(fileName As String)
            Dim lines = IO.File.ReadAllLines(fileName)
            Dim name = "", desc = ""
            Dim data As New List(Of TypedValue) From {New TypedValue(90, 0)}
            Dim lts = DirectCast(mDb.Objects(Database.LinetypeTableHandle), LinetypeTable)
            For i = 0 To lines.Length - 2 Step 2
                Dim v = lines(i + 1)
                Select Case lines(i).Trim()
                    Case "1" : name = v
                    Case "91" : data(0) = New TypedValue(90, CInt(v))
                    Case "301" : desc = v
                    Case "8" : data.Add(New TypedValue(8, v))
                    Case "90" : data.Add(New TypedValue(70, CShort(v)))
                    Case "62" : data.Add(New TypedValue(62, CShort(v)))
                    Case "6" : data.Add(New TypedValue(330, If(lts.Has(v), lts(v), lts("Continuous"))))
                End Select
            Next
            If name = "" Then name = IO.Path.GetFileNameWithoutExtension(fileName)
            If HasLayerState(name) Then Throw New Teigha.Runtime.Exception(ErrorStatus.DuplicateRecordName, "eDuplicateRecordName")
            If desc <> "" Then data.Add(New TypedValue(301, desc))
            States(True).SetAt(name, New Xrecord() With {.m_Data = data})
        End Sub
        Public Function GetLayerStateNames(includeHidden As Boolean, includeXref As Boolean) As String()
            ' includeHidden and includeXref are ignored, so every key in the dictionary is
            ' returned. The host uses these flags to filter out hidden and xref-dependent states.
            Dim d = States(False)
            If d Is Nothing Then Return New String() {}
            Return d.Cast(Of DBDictionaryEntry)().Select(Function(e) e.Key).ToArray()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' ---------------------------------------------------------------- summary info

    Partial Public Class DatabaseSummaryInfo
        Public Property Title As String = ""
        Public Property Subject As String = ""
        Public Property Author As String = ""
        Public Property Keywords As String = ""
        Public Property Comments As String = ""
        Public Property LastSavedBy As String = ""
        Public Property RevisionNumber As String = ""
        Public Property HyperlinkBase As String = ""
        Friend ReadOnly Custom As New System.Collections.Specialized.OrderedDictionary()
        Public ReadOnly Property CustomProperties As IDictionaryEnumerator
            Get
                Return Custom.GetEnumerator()
            End Get
        End Property
        Public ReadOnly Property NumCustomInfo As Integer
            Get
                Return Custom.Count
            End Get
        End Property
        Public Function GetCustomSummaryInfo(key As String) As String
            Return CStr(Custom(key))
        End Function
    End Class

    Partial Public Class DatabaseSummaryInfoBuilder
        Public Property Title As String = ""
        Public Property Subject As String = ""
        Public Property Author As String = ""
        Public Property Keywords As String = ""
        Public Property Comments As String = ""
        Public Property LastSavedBy As String = ""
        Public Property RevisionNumber As String = ""
        Public Property HyperlinkBase As String = ""
        Public ReadOnly Property CustomPropertyTable As IDictionary = New System.Collections.Specialized.OrderedDictionary()
        Public Sub New()
        End Sub
        Public Sub New(info As DatabaseSummaryInfo)
            Title = info.Title : Subject = info.Subject : Author = info.Author : Keywords = info.Keywords
            Comments = info.Comments : LastSavedBy = info.LastSavedBy : RevisionNumber = info.RevisionNumber : HyperlinkBase = info.HyperlinkBase
            For Each k In info.Custom.Keys
                CustomPropertyTable.Add(k, info.Custom(k))
            Next
        End Sub
        Public Function ToDatabaseSummaryInfo() As DatabaseSummaryInfo
            Dim info As New DatabaseSummaryInfo With {.Title = Title, .Subject = Subject, .Author = Author, .Keywords = Keywords,
                .Comments = Comments, .LastSavedBy = LastSavedBy, .RevisionNumber = RevisionNumber, .HyperlinkBase = HyperlinkBase}
            For Each k In CustomPropertyTable.Keys
                info.Custom.Add(k, CustomPropertyTable(k))
            Next
            Return info
        End Function
    End Class

    ' ---------------------------------------------------------------- cloning

    Public Enum DuplicateRecordCloning
        NotApplicable = 0
        Ignore = 1
        Replace = 2
        XrefMangleName = 3
        MangleName = 4
    End Enum

    Partial Public Class IdPair
        Public ReadOnly Property Key As ObjectId
        Public ReadOnly Property Value As ObjectId
        Public ReadOnly Property IsCloned As Boolean
        Public ReadOnly Property IsPrimary As Boolean
        Public ReadOnly Property IsOwnerXlated As Boolean
        Public Sub New(key As ObjectId, value As ObjectId, isCloned As Boolean, isPrimary As Boolean, isOwnerXlated As Boolean)
            Me.Key = key : Me.Value = value : Me.IsCloned = isCloned : Me.IsPrimary = isPrimary : Me.IsOwnerXlated = isOwnerXlated
        End Sub
    End Class

    Partial Public Class IdMapping
        Inherits DisposableWrapper
        Implements IEnumerable(Of IdPair)
        Private ReadOnly mPairs As New List(Of IdPair)
        Public Sub New()
        End Sub
        Public Sub Add(p As IdPair)
            mPairs.Add(p)
        End Sub
        Default Public ReadOnly Property Item(key As ObjectId) As IdPair
            Get
                Dim p = mPairs.FirstOrDefault(Function(x) x.Key = key)
                If p Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound")
                Return p
            End Get
        End Property
        Public Function Lookup(key As ObjectId) As IdPair
            Return mPairs.FirstOrDefault(Function(x) x.Key = key)
        End Function
        Public Function GetEnumerator() As IEnumerator(Of IdPair) Implements IEnumerable(Of IdPair).GetEnumerator
            Return mPairs.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Partial Public Class Database
        ' ---- styles and variables of this family
        Private Function EnsureDict(key As String) As DBDictionary
            Dim nod = DirectCast(Objects(NamedDictHandle), DBDictionary)
            If nod.Contains(key) Then Return DirectCast(Objects(nod.GetAt(key).Handle.Value), DBDictionary)
            Dim d As New DBDictionary()
            Put(NextHandle, d, NamedDictHandle)
            nod.Store(key, d.HandleValue)
            Return d
        End Function
        ''' The page setups (PlotSettings) of the drawing, by name.
        Public ReadOnly Property PlotSettingsDictionaryId As ObjectId
            Get
                Return EnsureDict("ACAD_PLOTSETTINGS").ObjectId
            End Get
        End Property
        Public ReadOnly Property ObjectContextManager As ObjectContextManager
            Get
                Return New ObjectContextManager(Me)
            End Get
        End Property
        ''' The table style dictionary, made with its Standard style on first use.
        Public ReadOnly Property TableStyleDictionaryId As ObjectId
            Get
                Dim d = EnsureDict("ACAD_TABLESTYLE")
                If d.Count = 0 Then
                    Dim st As New TableStyle() With {.m_Name = "Standard"}
                    Put(NextHandle, st, d.HandleValue)
                    d.Store("Standard", st.HandleValue)
                End If
                Return d.ObjectId
            End Get
        End Property
        Public Property Tablestyle As ObjectId
            Get
                Dim d = DirectCast(Objects(TableStyleDictionaryId.Handle.Value), DBDictionary)
                Dim h As Object = Nothing
                If Vars.TryGetValue("CTABLESTYLE", h) AndAlso Objects.ContainsKey(CLng(h)) Then Return New ObjectId(Me, CLng(h))
                Return d.GetAt("Standard")
            End Get
            Set(value As ObjectId)
                Vars("CTABLESTYLE") = value.Handle.Value
            End Set
        End Property
        Public Property Dimscale As Double
            Get
                Dim v As Object = Nothing
                Return If(Vars.TryGetValue("DIMSCALE", v), CDbl(v), 1.0)
            End Get
            Set(value As Double)
                Vars("DIMSCALE") = value
            End Set
        End Property
        Public ReadOnly Property LayerStateManager As LayerStateManager
            Get
                Return New LayerStateManager(Me)
            End Get
        End Property

        ' ---- summary info, kept as an Xrecord SUMMARYINFO in the named objects dictionary:
        ' (1 title)(2 subject)(3 author)(4 keywords)(5 comments)(6 last saved by)(7 revision)(8 hyperlink base), then (300 key)(301 value) pairs
        Public Property SummaryInfo As DatabaseSummaryInfo
            Get
                Dim info As New DatabaseSummaryInfo()
                Dim nod = DirectCast(Objects(NamedDictHandle), DBDictionary)
                If Not nod.Contains("SUMMARYINFO") Then Return info
                Dim data = DirectCast(Objects(nod.GetAt("SUMMARYINFO").Handle.Value), Xrecord).m_Data
                Dim key As String = Nothing
                For Each tv In data
                    Dim s = CStr(tv.Value)
                    Select Case tv.TypeCode
                        Case 1 : info.Title = s
                        Case 2 : info.Subject = s
                        Case 3 : info.Author = s
                        Case 4 : info.Keywords = s
                        Case 5 : info.Comments = s
                        Case 6 : info.LastSavedBy = s
                        Case 7 : info.RevisionNumber = s
                        Case 8 : info.HyperlinkBase = s
                        Case 300 : key = s
                        Case 301 : info.Custom(key) = s
                    End Select
                Next
                Return info
            End Get
            Set(value As DatabaseSummaryInfo)
                Dim data As New List(Of TypedValue) From {New TypedValue(1, value.Title), New TypedValue(2, value.Subject), New TypedValue(3, value.Author),
                    New TypedValue(4, value.Keywords), New TypedValue(5, value.Comments), New TypedValue(6, value.LastSavedBy),
                    New TypedValue(7, value.RevisionNumber), New TypedValue(8, value.HyperlinkBase)}
                For Each k In value.Custom.Keys
                    data.Add(New TypedValue(300, CStr(k)))
                    data.Add(New TypedValue(301, CStr(value.Custom(k))))
                Next
                Dim nod = DirectCast(Objects(NamedDictHandle), DBDictionary)
                If nod.Contains("SUMMARYINFO") Then
                    Dim x = DirectCast(Objects(nod.GetAt("SUMMARYINFO").Handle.Value), Xrecord)
                    TransactionManager.TopTransaction?.Remember(x)
                    x.m_Data = data
                Else
                    Dim x As New Xrecord() With {.m_Data = data}
                    Put(NextHandle, x, NamedDictHandle)
                    nod.Store("SUMMARYINFO", x.HandleValue)
                End If
            End Set
        End Property

        ' ---- cloning
        ''' Copies the objects into owner (a block of this drawing); a block reference's attributes come along.
        Public Sub DeepCloneObjects(identifiers As ObjectIdCollection, id As ObjectId, mapping As IdMapping, deferXlation As Boolean)
            ' deferXlation is ignored and no translation pass runs. In the host, setting it to
            ' True postpones translating the copies' references through the mapping.
            For Each src In identifiers
                CloneInto(Me, Objects(src.Handle.Value), id.Handle.Value, mapping, True)
            Next
        End Sub
        ''' Copies the objects into owner of another drawing, bringing the layers, linetypes, text styles and blocks they use.
        Public Sub WblockCloneObjects(identifiers As ObjectIdCollection, id As ObjectId, mapping As IdMapping, cloning As DuplicateRecordCloning, deferTranslation As Boolean)
            ' deferTranslation is ignored. Only Replace differs from Ignore here: MangleName and
            ' XrefMangleName keep the existing record and map the source to it. In the host, those
            ' two modes add the source record under a new, mangled name instead.
            Dim target = id.Db
            For Each src In identifiers
                ' The objects come from their own drawing, whichever database the call is made on.
                Dim obj = src.Db.Objects(src.Handle.Value)
                If TypeOf obj Is SymbolTableRecord AndAlso TypeOf target.Objects(id.Handle.Value) Is SymbolTable Then
                    Dim rec = DirectCast(obj, SymbolTableRecord)
                    Dim tbl = DirectCast(target.Objects(id.Handle.Value), SymbolTable)
                    If tbl.Has(rec.Name) Then
                        Dim existing = tbl(rec.Name)
                        If cloning = DuplicateRecordCloning.Replace Then
                            Dim old = target.Objects(existing.Handle.Value)
                            DrawingFile.WriteData(old, RecordData(rec))
                            If TypeOf rec Is BlockTableRecord Then CopyBlockContents(DirectCast(rec, BlockTableRecord), DirectCast(old, BlockTableRecord), mapping)
                        End If
                        mapping.Add(New IdPair(src, existing, False, True, True))
                        Continue For
                    End If
                End If
                CloneInto(target, obj, id.Handle.Value, mapping, True)
            Next
        End Sub
        Private Shared Function RecordData(rec As DBObject) As Dictionary(Of String, String)
            Dim d = DrawingFile.ReadData(rec)
            For Each k In {"Owner", "Erased", "XData", "ExtDict", "Entities", "Layout", "DrawOrder", "Records", "Keys", "Values", "Attributes"}
                d.Remove(k)
            Next
            Return d
        End Function
        Private Shared Sub CopyBlockContents(src As BlockTableRecord, dst As BlockTableRecord, mapping As IdMapping)
            For Each h In dst.m_Entities.ToList()
                dst.Db.Objects(h).m_Erased = True
            Next
            For Each h In src.m_Entities
                If Not src.Db.Objects(h).IsErased Then CloneInto(dst.Db, src.Db.Objects(h), dst.HandleValue, mapping, False)
            Next
        End Sub
        ''' Copies one object into target under owner; returns the copy's handle.
        Friend Shared Function CloneInto(target As Database, obj As DBObject, owner As Long, mapping As IdMapping, primary As Boolean) As Long
            Dim copy = DirectCast(obj.Clone(), DBObject)
            copy.m_Erased = False
            Dim ent = TryCast(copy, Entity)
            If target IsNot obj.Db AndAlso ent IsNot Nothing Then
                EnsureRecord(target, obj.Db, Database.LayerTableHandle, ent.m_Layer, mapping)
                If ent.m_Linetype <> "ByLayer" AndAlso ent.m_Linetype <> "ByBlock" Then EnsureRecord(target, obj.Db, Database.LinetypeTableHandle, ent.m_Linetype, mapping)
            End If
            Dim br = TryCast(copy, BlockReference)
            If br IsNot Nothing Then
                br.m_Attributes = New List(Of Long)
                If target IsNot obj.Db Then
                    Dim blk = DirectCast(obj.Db.Objects(br.m_BlockTableRecord), BlockTableRecord)
                    br.m_BlockTableRecord = EnsureRecord(target, obj.Db, Database.BlockTableHandle, blk.Name, mapping)
                    br.m_DynamicBlock = 0
                End If
            End If
            If TypeOf copy Is BlockTableRecord Then
                DirectCast(copy, BlockTableRecord).m_Entities = New List(Of Long)
                DirectCast(copy, BlockTableRecord).m_DrawOrder = 0
                DirectCast(copy, BlockTableRecord).m_Layout = 0
            End If
            If TypeOf copy Is DBText AndAlso target IsNot obj.Db Then
                Dim t = DirectCast(copy, DBText)
                If t.m_TextStyle <> 0 Then t.m_TextStyle = EnsureRecord(target, obj.Db, Database.TextStyleTableHandle, DirectCast(obj.Db.Objects(t.m_TextStyle), SymbolTableRecord).Name, mapping)
            End If
            Dim h = target.AddObject(copy, New ObjectId(target, owner)).Handle.Value
            If TypeOf target.Objects(owner) Is DBDictionary Then
                Dim d = DirectCast(target.Objects(owner), DBDictionary)
                Dim key = If(obj.Db.Objects.ContainsKey(obj.m_Owner) AndAlso TypeOf obj.Db.Objects(obj.m_Owner) Is DBDictionary, DirectCast(obj.Db.Objects(obj.m_Owner), DBDictionary).NameAt(obj.ObjectId), Nothing)
                If key IsNot Nothing Then d.Store(key, h)
            End If
            mapping.Add(New IdPair(obj.ObjectId, New ObjectId(target, h), True, primary, True))
            If TypeOf obj Is BlockReference Then
                For Each a In DirectCast(obj, BlockReference).m_Attributes
                    If Not obj.Db.Objects(a).IsErased Then CloneInto(target, obj.Db.Objects(a), h, mapping, False)
                Next
            End If
            If TypeOf obj Is BlockTableRecord Then
                For Each e In DirectCast(obj, BlockTableRecord).m_Entities
                    If Not obj.Db.Objects(e).IsErased Then CloneInto(target, obj.Db.Objects(e), h, mapping, False)
                Next
            End If
            Return h
        End Function
        ''' The record of that name in target's table, copied from source's when target lacks it.
        Private Shared Function EnsureRecord(target As Database, source As Database, tableHandle As Long, name As String, mapping As IdMapping) As Long
            Dim tbl = DirectCast(target.Objects(tableHandle), SymbolTable)
            If tbl.Has(name) Then Return tbl(name).Handle.Value
            Dim srcTbl = DirectCast(source.Objects(tableHandle), SymbolTable)
            If Not srcTbl.Has(name) Then Return 0
            Return CloneInto(target, source.Objects(srcTbl(name).Handle.Value), tableHandle, mapping, False)
        End Function

        ''' Makes a block named blockName of the source drawing's model space; returns its id.
        Public Function Insert(blockName As String, dataBase As Database, preserveSourceDatabase As Boolean) As ObjectId
            Dim bt = DirectCast(Objects(BlockTableHandle), BlockTable)
            Dim blk As BlockTableRecord
            If bt.Has(blockName) Then
                blk = DirectCast(Objects(bt(blockName).Handle.Value), BlockTableRecord)
            Else
                blk = New BlockTableRecord() With {.m_Name = blockName}
                AddObject(blk, bt.ObjectId)
            End If
            Dim src = DirectCast(dataBase.Objects(ModelSpaceHandle), BlockTableRecord)
            Dim ins As Object = Nothing
            If dataBase.Vars.TryGetValue("INSBASE", ins) Then blk.m_Origin = Point3d.FromText(CStr(ins))
            CopyBlockContents(src, blk, New IdMapping())
            Return blk.ObjectId
        End Function
        ''' A new drawing whose model space holds copies of the block's entities (placed about the block's origin).
        Public Function Wblock(blockId As ObjectId) As Database
            Dim db As New Database(True, True)
            Dim blk = DirectCast(Objects(blockId.Handle.Value), BlockTableRecord)
            CopyBlockContents(blk, DirectCast(db.Objects(ModelSpaceHandle), BlockTableRecord), New IdMapping())
            db.Vars("INSBASE") = blk.m_Origin.ToText()
            Return db
        End Function
        Public Function Wblock() As Database
            ' This copies only the model space entities into a new drawing. In the host, Wblock()
            ' without a block id returns a copy of the whole drawing, layouts included.
            Return Wblock(ModelSpaceId)
        End Function
        ''' Keeps in ids only the objects nothing in the drawing uses (layers, linetypes, text and dimension styles, blocks, application ids).
        Public Sub Purge(ids As ObjectIdCollection)
            Dim used As New HashSet(Of Long)
            For Each obj In Objects.Values
                If obj.IsErased Then Continue For
                Dim ent = TryCast(obj, Entity)
                If ent IsNot Nothing Then
                    Dim lt = DirectCast(Objects(LayerTableHandle), SymbolTable)
                    If lt.Has(ent.m_Layer) Then used.Add(lt(ent.m_Layer).Handle.Value)
                    Dim ltt = DirectCast(Objects(LinetypeTableHandle), SymbolTable)
                    If ltt.Has(ent.m_Linetype) Then used.Add(ltt(ent.m_Linetype).Handle.Value)
                    used.Add(ent.m_Material)
                End If
                If TypeOf obj Is Material AndAlso {"ByBlock", "ByLayer", "Global"}.Contains(DirectCast(obj, Material).m_Name) Then used.Add(obj.HandleValue)
                If TypeOf obj Is BlockReference Then used.Add(DirectCast(obj, BlockReference).m_BlockTableRecord) : used.Add(DirectCast(obj, BlockReference).m_DynamicBlock)
                If TypeOf obj Is DBText Then used.Add(DirectCast(obj, DBText).m_TextStyle)
                If TypeOf obj Is MText Then used.Add(DirectCast(obj, MText).m_TextStyle)
                If TypeOf obj Is Dimension Then used.Add(DirectCast(obj, Dimension).m_DimStyle)
                If TypeOf obj Is LayerTableRecord Then used.Add(DirectCast(obj, LayerTableRecord).m_Linetype)
                Dim rat = DirectCast(Objects(RegAppTableHandle), SymbolTable)
                For Each tv In obj.m_XData.Where(Function(t) t.TypeCode = 1001 AndAlso rat.Has(CStr(t.Value)))
                    used.Add(rat(CStr(tv.Value)).Handle.Value)
                Next
            Next
            ' Only entity layers, linetypes and materials, block references, text and dimension
            ' styles, layer linetypes and XData application names count as uses. The host also
            ' counts references held by other records, such as a dimension style's text style or
            ' arrow blocks.
            For Each h In {Layer0Handle, ByBlockHandle, AcadAppHandle, ByLayerHandle, ContinuousHandle, StandardStyleHandle, StandardDimHandle, ModelSpaceHandle, PaperSpaceHandle,
                           Clayer.Handle.Value, Celtype.Handle.Value, Textstyle.Handle.Value, Dimstyle.Handle.Value}
                used.Add(h)
            Next
            For Each id In ids.ToList()
                Dim blk = TryCast(If(Objects.ContainsKey(id.Handle.Value), Objects(id.Handle.Value), Nothing), BlockTableRecord)
                If used.Contains(id.Handle.Value) OrElse (blk IsNot Nothing AndAlso blk.IsLayout) Then ids.Remove(id)
            Next
        End Sub
    End Class

End Namespace

Namespace Teigha.DatabaseServices
    Partial Public Class HostApplicationServices
        Private Shared ReadOnly mCurrent As New HostApplicationServices()
        Public Shared ReadOnly Property Current As HostApplicationServices
            Get
                Return mCurrent
            End Get
        End Property
        Private Shared mWorking As Database
        ''' The database that defaults and lookups resolve against: the one last set, else the active drawing's.
        ''' Setting the active drawing's database (or Nothing) goes back to following the active drawing.
        Public Shared Property WorkingDatabase As Database
            Get
                Return If(mWorking, Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument?.Database)
            End Get
            Set(value As Database)
                mWorking = If(value Is Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument?.Database, Nothing, value)
            End Set
        End Property
        ''' The registry key under HKEY_CURRENT_USER where the host keeps its settings.
        Public ReadOnly Property RegistryProductRootKey As String
            Get
                ' This is a fixed string. The host returns the key of the installation that is
                ' running.
                Return "Software\Bricsys\BricsCAD\V19x64\en_US"
            End Get
        End Property
    End Class
End Namespace

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- more record members

    Partial Public Class BlockTableRecord
        Friend m_IsOverlay As Boolean
        ''' the block's preview image (not kept in the drawing file)
        Friend Preview As System.Drawing.Bitmap
        Public Property PreviewIcon As System.Drawing.Bitmap
            Get
                Return Preview
            End Get
            Set(value As System.Drawing.Bitmap)
                Preview = value
            End Set
        End Property
        Public ReadOnly Property HasPreviewIcon As Boolean
            Get
                Return Preview IsNot Nothing
            End Get
        End Property
        Public Property IsFromOverlayReference As Boolean
            Get
                Return m_IsOverlay
            End Get
            Set(value As Boolean)
                m_IsOverlay = value
            End Set
        End Property
    End Class

    Partial Public Class LayerTableRecord
        Friend m_Transparency As New Transparency(CByte(255))
        Friend m_PlotStyleName As String = "Normal"
        Public Property Transparency As Transparency
            Get
                Return m_Transparency
            End Get
            Set(value As Transparency)
                m_Transparency = value
            End Set
        End Property
        Public Property PlotStyleName As String
            Get
                Return m_PlotStyleName
            End Get
            Set(value As String)
                m_PlotStyleName = value
            End Set
        End Property
    End Class

    Partial Public Class LayerTable
        ''' The host marks each layer used or unused here; IsUsed is worked out on each call, so nothing is left to do.
        Public Sub GenerateUsageData()
        End Sub
    End Class

    Partial Public Class TextStyleTableRecord
        Friend m_Font As New Teigha.GraphicsInterface.FontDescriptor("", False, False, 0, 0)
        Friend m_IsShapeFile As Boolean
        Friend m_IsVertical As Boolean
        Friend m_PriorSize As Double
        Public Property IsVertical As Boolean
            Get
                Return m_IsVertical
            End Get
            Set(value As Boolean)
                m_IsVertical = value
            End Set
        End Property
        Public Property PriorSize As Double
            Get
                Return m_PriorSize
            End Get
            Set(value As Double)
                m_PriorSize = value
            End Set
        End Property
        Public Property Font As Teigha.GraphicsInterface.FontDescriptor
            Get
                Return m_Font
            End Get
            Set(value As Teigha.GraphicsInterface.FontDescriptor)
                m_Font = value
            End Set
        End Property
        Public Property IsShapeFile As Boolean
            Get
                Return m_IsShapeFile
            End Get
            Set(value As Boolean)
                m_IsShapeFile = value
            End Set
        End Property
    End Class

    ''' A linetype's pattern: for each dash its length (negative = gap, 0 = dot) and any text or shape on it.
    Partial Public Class LinetypeTableRecord
        Friend m_PatternLength As Double
        Friend m_AsciiDescription As String = ""
        Friend m_IsScaledToFit As Boolean
        Public Property AsciiDescription As String
            Get
                Return m_AsciiDescription
            End Get
            Set(value As String)
                m_AsciiDescription = value
            End Set
        End Property
        Public Property IsScaledToFit As Boolean
            Get
                Return m_IsScaledToFit
            End Get
            Set(value As Boolean)
                m_IsScaledToFit = value
            End Set
        End Property
        Friend m_DashLengths As New List(Of Double)
        Friend m_DashTexts As New List(Of String)
        Friend m_ShapeScales As New List(Of Double)
        Friend m_ShapeStyles As New List(Of Long)
        Friend m_ShapeOffsets As New List(Of Point2d)
        Friend m_ShapeRotations As New List(Of Double)
        Public Property NumDashes As Integer
            Get
                Return m_DashLengths.Count
            End Get
            Set(value As Integer)
                While m_DashLengths.Count < value
                    m_DashLengths.Add(0) : m_DashTexts.Add("") : m_ShapeScales.Add(0) : m_ShapeStyles.Add(0) : m_ShapeOffsets.Add(New Point2d(0, 0)) : m_ShapeRotations.Add(0)
                End While
                While m_DashLengths.Count > value
                    Dim i = m_DashLengths.Count - 1
                    m_DashLengths.RemoveAt(i) : m_DashTexts.RemoveAt(i) : m_ShapeScales.RemoveAt(i) : m_ShapeStyles.RemoveAt(i) : m_ShapeOffsets.RemoveAt(i) : m_ShapeRotations.RemoveAt(i)
                End While
            End Set
        End Property
        Public Property PatternLength As Double
            Get
                Return m_PatternLength
            End Get
            Set(value As Double)
                m_PatternLength = value
            End Set
        End Property
        Public Function DashLengthAt(index As Integer) As Double
            Return m_DashLengths(index)
        End Function
        Public Sub SetDashLengthAt(index As Integer, value As Double)
            m_DashLengths(index) = value
        End Sub
        Public Function TextAt(index As Integer) As String
            Return m_DashTexts(index)
        End Function
        Public Sub SetTextAt(index As Integer, value As String)
            m_DashTexts(index) = value
        End Sub
        Public Function ShapeScaleAt(index As Integer) As Double
            Return m_ShapeScales(index)
        End Function
        Public Sub SetShapeScaleAt(index As Integer, value As Double)
            m_ShapeScales(index) = value
        End Sub
        Public Function ShapeStyleAt(index As Integer) As ObjectId
            Return If(m_ShapeStyles(index) = 0, ObjectId.Null, New ObjectId(Db, m_ShapeStyles(index)))
        End Function
        Public Sub SetShapeStyleAt(index As Integer, value As ObjectId)
            m_ShapeStyles(index) = value.Handle.Value
        End Sub
        Public Function ShapeOffsetAt(index As Integer) As Vector2d
            Return New Vector2d(m_ShapeOffsets(index).X, m_ShapeOffsets(index).Y)
        End Function
        Public Sub SetShapeOffsetAt(index As Integer, value As Vector2d)
            m_ShapeOffsets(index) = New Point2d(value.X, value.Y)
        End Sub
        Public Function ShapeRotationAt(index As Integer) As Double
            Return m_ShapeRotations(index)
        End Function
        Public Sub SetShapeRotationAt(index As Integer, value As Double)
            m_ShapeRotations(index) = value
        End Sub
    End Class

    Partial Public Class ViewportTableRecord
        Friend m_CenterPoint As Point2d
        Friend m_Height As Double = 9
        Friend m_Width As Double = 12
        Public Property CenterPoint As Point2d
            Get
                Return m_CenterPoint
            End Get
            Set(value As Point2d)
                m_CenterPoint = value
            End Set
        End Property
        Public Property Height As Double
            Get
                Return m_Height
            End Get
            Set(value As Double)
                m_Height = value
            End Set
        End Property
        Public Property Width As Double
            Get
                Return m_Width
            End Get
            Set(value As Double)
                m_Width = value
            End Set
        End Property
    End Class

    Partial Public Class Database
        ''' the drawing's preview image (not kept in the drawing file)
        Friend Thumbnail As System.Drawing.Bitmap
        Public Property ThumbnailBitmap As System.Drawing.Bitmap
            Get
                Return Thumbnail
            End Get
            Set(value As System.Drawing.Bitmap)
                Thumbnail = value
            End Set
        End Property
        Private Function VarPoint(name As String) As Point3d
            Dim v As Object = Nothing
            Return If(Vars.TryGetValue(name, v), Point3d.FromText(CStr(v)), Point3d.Origin)
        End Function
        Public Property Extmin As Point3d
            Get
                Return VarPoint("EXTMIN")
            End Get
            Set(value As Point3d)
                Vars("EXTMIN") = value.ToText()
            End Set
        End Property
        Public Property Extmax As Point3d
            Get
                Return VarPoint("EXTMAX")
            End Get
            Set(value As Point3d)
                Vars("EXTMAX") = value.ToText()
            End Set
        End Property
        ''' Sets EXTMIN and EXTMAX to the extents of the model space's entities.
        Public Sub UpdateExt(bestFit As Boolean)
            Dim ms = DirectCast(Objects(ModelSpaceHandle), BlockTableRecord)
            Dim pts As New List(Of Point3d)
            For Each h In ms.m_Entities
                Dim ent = TryCast(Objects(h), Entity)
                If ent IsNot Nothing AndAlso Not ent.IsErased Then pts.AddRange(ent.BoundingPoints())
            Next
            If pts.Count = 0 Then Return
            Dim ext = BoxOf(pts)
            Extmin = ext.MinPoint
            Extmax = ext.MaxPoint
        End Sub
        ''' Loads the named linetype (or all, for "*") from a .lin file found by its path, the host's folder or the search path.
        Public Sub LoadLineTypeFile(ltName As String, filename As String)
            Dim path = FindSupportFile(filename)
            If path Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.FileNotFound, "eFileNotFound")
            Dim tbl = DirectCast(Objects(LinetypeTableHandle), LinetypeTable)
            Dim lines = IO.File.ReadAllLines(path)
            Dim found = False
            For i = 0 To lines.Length - 2
                If Not lines(i).StartsWith("*") Then Continue For
                Dim head = lines(i).Substring(1).Split(New Char() {","c}, 2)
                Dim name = head(0).Trim()
                If ltName <> "*" AndAlso Not String.Equals(name, ltName, StringComparison.OrdinalIgnoreCase) Then Continue For
                found = True
                If tbl.Has(name) Then Continue For
                Dim rec As New LinetypeTableRecord() With {.m_Name = name, .m_Comments = If(head.Length > 1, head(1).Trim(), "")}
                Dim parts = lines(i + 1).Split(","c).Skip(1).Select(Function(s) s.Trim()).ToList()
                For Each p In parts
                    Dim d As Double
                    If Double.TryParse(p, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
                        rec.NumDashes += 1
                        rec.SetDashLengthAt(rec.NumDashes - 1, d)
                        rec.m_PatternLength += Math.Abs(d)
                    ElseIf p.StartsWith("[") AndAlso rec.NumDashes > 0 Then
                        ' Only the text of a text segment is kept. Its style, scale, rotation and
                        ' offsets are dropped, and shape segments load nothing. The host loads
                        ' complex linetypes with all of these.
                        Dim t = p.TrimStart("["c).Split(","c)(0).Trim(""""c)
                        rec.SetTextAt(rec.NumDashes - 1, t)
                    End If
                Next
                tbl.Add(rec)
            Next
            If Not found Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, "eUndefinedLineType")
        End Sub
        Private Function FindSupportFile(filename As String) As String
            If IO.File.Exists(filename) Then Return IO.Path.GetFullPath(filename)
            Dim dirs As New List(Of String) From {AppDomain.CurrentDomain.BaseDirectory, IO.Directory.GetCurrentDirectory()}
            If mFilename <> "" Then dirs.Add(IO.Path.GetDirectoryName(mFilename))
            Dim sp = TryCast(Bricscad.ApplicationServices.Application.GetSystemVariable("SRCHPATH"), String)
            If sp IsNot Nothing Then dirs.AddRange(sp.Split(";"c))
            For Each d In dirs
                If d = "" Then Continue For
                Dim p = IO.Path.Combine(d, IO.Path.GetFileName(filename))
                If IO.File.Exists(p) Then Return p
                Dim hit = If(IO.Directory.Exists(d), IO.Directory.GetFiles(d).FirstOrDefault(Function(f) String.Equals(IO.Path.GetFileName(f), IO.Path.GetFileName(filename), StringComparison.OrdinalIgnoreCase)), Nothing)
                If hit IsNot Nothing Then Return hit
            Next
            Return Nothing
        End Function
        ''' An external reference: a block named blockName whose entities are read from the drawing at path.
        Public Function AttachXref(path As String, blockName As String) As ObjectId
            If Not IO.File.Exists(path) Then Throw New Teigha.Runtime.Exception(ErrorStatus.FileNotFound, "eFileNotFound")
            Dim src As New Database(False, True)
            src.ReadDwgFile(path, IO.FileShare.Read, True, "")
            Dim id = Insert(blockName, src, False)
            DirectCast(Objects(id.Handle.Value), BlockTableRecord).m_PathName = path
            Return id
        End Function
        Public Function OverlayXref(path As String, blockName As String) As ObjectId
            Dim id = AttachXref(path, blockName)
            DirectCast(Objects(id.Handle.Value), BlockTableRecord).m_IsOverlay = True
            Return id
        End Function
        ''' The stand-in keeps drawings in its own text form and reads no DXF.
        Public Sub DxfIn(fileName As String, logFilename As String)
            Throw New Teigha.Runtime.Exception(ErrorStatus.NotImplementedYet, "stand-in: DXF files are not read")
        End Sub
    End Class

    ' ---------------------------------------------------------------- table cell data

    Public Enum DataType
        Unknown = 0
        [Long] = 1
        [Double] = 2
        [String] = 4
        [Date] = 8
        Point = 16
        Point3d = 32
        ObjectId = 64
        Buffer = 128
        ResultBuffer = 256
        General = 512
    End Enum
    Public Enum UnitType
        Unitless = 0
        Distance = 1
        Angle = 2
        Area = 4
        Volume = 8
        Currency = 16
        Percentage = 32
    End Enum
    <Flags> Public Enum CellBorderType
        Top = 1
        Right = 2
        Bottom = 4
        Left = 8
        Horizontal = 16
        Vertical = 32
        Outline = 15
        Inner = 48
        All = 63
    End Enum

    Partial Public Class DataTypeParameter
        Public ReadOnly Property DataType As DataType
        Public ReadOnly Property UnitType As UnitType
        Public Sub New(dataType As DataType, unitType As UnitType)
            Me.DataType = dataType
            Me.UnitType = unitType
        End Sub
    End Class

    Partial Public Class TableStyle
        Friend m_GridVisible As New List(Of Boolean) From {True, True, True}
        Friend m_Description As String = ""
        Public Property Description As String
            Get
                Return m_Description
            End Get
            Set(value As String)
                m_Description = value
            End Set
        End Property
        Public Sub SetGridVisibility(visible As Boolean, borders As CellBorderType, rowTypes As RowType)
            For Each t In {RowType.DataRow, RowType.TitleRow, RowType.HeaderRow}
                If (rowTypes And t) <> 0 Then m_GridVisible({RowType.DataRow, RowType.TitleRow, RowType.HeaderRow}.ToList().IndexOf(t)) = visible
            Next
        End Sub
        Public Function GridVisibility(border As CellBorderType, rowType As RowType) As Boolean
            Return m_GridVisible(If((rowType And RowType.TitleRow) <> 0, 1, If((rowType And RowType.HeaderRow) <> 0, 2, 0)))
        End Function
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- external references

    Public Enum XrefStatus
        NotAnXref = 0
        Resolved = 1
        Unloaded = 2
        Unreferenced = 3
        FileNotFound = 4
        Unresolved = 5
    End Enum

    Partial Public Class BlockTableRecord
        Friend m_XrefUnloaded As Boolean
        Public ReadOnly Property XrefStatus As XrefStatus
            Get
                If m_PathName = "" Then Return XrefStatus.NotAnXref
                If m_XrefUnloaded Then Return XrefStatus.Unloaded
                Return If(IO.File.Exists(m_PathName), XrefStatus.Resolved, XrefStatus.FileNotFound)
            End Get
        End Property
    End Class

    ''' One drawing of an xref graph: node 0 is the host drawing, the others its xref blocks.
    Partial Public Class XrefGraphNode
        Public ReadOnly Property Name As String
        Public ReadOnly Property BlockTableRecordId As ObjectId
        Public ReadOnly Property XrefStatus As XrefStatus
        ''' True for an xref that is referenced only from inside other xrefs.
        Public ReadOnly Property IsNested As Boolean
        Private ReadOnly mPath As String
        Private mDb As Database
        Friend Sub New(name As String, blockId As ObjectId, status As XrefStatus, nested As Boolean, path As String, db As Database)
            Me.Name = name : BlockTableRecordId = blockId : XrefStatus = status : IsNested = nested : mPath = path : mDb = db
        End Sub
        ''' The node's drawing: the host's own, or the xref's file read on first use (Nothing when not resolved).
        Public ReadOnly Property Database As Database
            Get
                If mDb Is Nothing AndAlso XrefStatus = XrefStatus.Resolved Then
                    mDb = New Database(False, True)
                    mDb.ReadDwgFile(mPath, IO.FileShare.Read, True, "")
                End If
                Return mDb
            End Get
        End Property
    End Class

    Partial Public Class XrefGraph
        Private ReadOnly mNodes As List(Of XrefGraphNode)
        Friend Sub New(nodes As List(Of XrefGraphNode))
            mNodes = nodes
        End Sub
        Public ReadOnly Property NumNodes As Integer
            Get
                Return mNodes.Count
            End Get
        End Property
        Public Function GetXrefNode(index As Integer) As XrefGraphNode
            Return mNodes(index)
        End Function
    End Class

    Partial Public Class Database
        Private Function XrefBlock(id As ObjectId) As BlockTableRecord
            Dim blk = TryCast(Objects(id.Handle.Value), BlockTableRecord)
            If blk Is Nothing OrElse blk.m_PathName = "" Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eNotAnXref")
            TransactionManager.TopTransaction?.Remember(blk)
            Return blk
        End Function
        Private Sub EraseContents(blk As BlockTableRecord)
            For Each h In blk.m_Entities
                TransactionManager.TopTransaction?.Remember(Objects(h))
                Objects(h).m_Erased = True
            Next
        End Sub
        Private Sub LoadXref(blk As BlockTableRecord)
            EraseContents(blk)
            Dim src As New Database(False, True)
            src.ReadDwgFile(blk.m_PathName, IO.FileShare.Read, True, "")
            Insert(blk.m_Name, src, False)
            blk.m_XrefUnloaded = False
        End Sub
        ''' Removes the xref: its references, its entities and its block.
        Public Sub DetachXref(xrefId As ObjectId)
            Dim blk = XrefBlock(xrefId)
            For Each id As ObjectId In blk.GetBlockReferenceIds(False, False)
                TransactionManager.TopTransaction?.Remember(Objects(id.Handle.Value))
                Objects(id.Handle.Value).m_Erased = True
            Next
            EraseContents(blk)
            blk.m_Erased = True
        End Sub
        ''' Makes the xrefs ordinary blocks holding what they show now.
        Public Sub BindXrefs(xrefIds As ObjectIdCollection, insertBind As Boolean)
            ' insertBind is ignored, and binding only clears the path and overlay flag. In the
            ' host, a bind with insertBind False renames the xref's dependent symbols with a $0$
            ' infix, while True merges them as an insert does.
            For Each id As ObjectId In xrefIds
                Dim blk = XrefBlock(id)
                blk.m_PathName = ""
                blk.m_IsOverlay = False
            Next
        End Sub
        Public Sub UnloadXrefs(xrefIds As ObjectIdCollection)
            For Each id As ObjectId In xrefIds
                Dim blk = XrefBlock(id)
                EraseContents(blk)
                blk.m_XrefUnloaded = True
            Next
        End Sub
        ''' Reads the xrefs' drawings again.
        Public Sub ReloadXrefs(xrefIds As ObjectIdCollection)
            For Each id As ObjectId In xrefIds
                LoadXref(XrefBlock(id))
            Next
        End Sub
        ''' Loads every loaded xref whose file is found (doNewOnly: only those not read yet, i.e. still empty).
        Public Sub ResolveXrefs(useThreadEngine As Boolean, doNewOnly As Boolean)
            For Each blk In Objects.Values.OfType(Of BlockTableRecord)().Where(Function(b) Not b.IsErased AndAlso b.m_PathName <> "" AndAlso Not b.m_XrefUnloaded).ToList()
                If Not IO.File.Exists(blk.m_PathName) Then Continue For
                If doNewOnly AndAlso blk.m_Entities.Any(Function(h) Not Objects(h).IsErased) Then Continue For
                TransactionManager.TopTransaction?.Remember(blk)
                LoadXref(blk)
            Next
        End Sub
        ''' The host drawing (node 0) and its xref blocks; an xref is nested when no layout holds a reference to it.
        Public Function GetHostDwgXrefGraph(includeGhosts As Boolean) As XrefGraph
            Dim nodes As New List(Of XrefGraphNode) From {New XrefGraphNode(IO.Path.GetFileNameWithoutExtension(mFilename), ObjectId.Null, XrefStatus.Resolved, False, mFilename, Me)}
            For Each blk In Objects.Values.OfType(Of BlockTableRecord)().Where(Function(b) Not b.IsErased AndAlso b.m_PathName <> "")
                Dim direct = blk.GetBlockReferenceIds(True, False).Cast(Of ObjectId)().Any(Function(r) TypeOf Objects(Objects(r.Handle.Value).m_Owner) Is BlockTableRecord AndAlso DirectCast(Objects(Objects(r.Handle.Value).m_Owner), BlockTableRecord).IsLayout)
                Dim status = blk.XrefStatus
                If status = XrefStatus.Resolved AndAlso Not blk.GetBlockReferenceIds(False, False).Cast(Of ObjectId)().Any() Then status = XrefStatus.Unreferenced
                If status = XrefStatus.Unreferenced AndAlso Not includeGhosts Then Continue For
                nodes.Add(New XrefGraphNode(blk.m_Name, blk.ObjectId, status, Not direct AndAlso status <> XrefStatus.Unreferenced, blk.m_PathName, Nothing))
            Next
            Return New XrefGraph(nodes)
        End Function
    End Class

End Namespace

Namespace Teigha.DatabaseServices
    ''' A material, kept in the ACAD_MATERIAL dictionary.
    Partial Public Class Material
        Inherits DBObject
        Friend m_Name As String = ""
        Friend m_Description As String = ""
        Public Property Name As String
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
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

    Partial Public Class Database
        ''' The material dictionary, made with its ByBlock, ByLayer and Global materials on first use.
        Public ReadOnly Property MaterialDictionaryId As ObjectId
            Get
                Dim d = EnsureDict("ACAD_MATERIAL")
                For Each n In {"ByBlock", "ByLayer", "Global"}
                    If d.Contains(n) Then Continue For
                    Dim m As New Material() With {.m_Name = n}
                    Put(NextHandle, m, d.HandleValue)
                    d.Store(n, m.HandleValue)
                Next
                Return d.ObjectId
            End Get
        End Property
    End Class

    Partial Public Class Entity
        Friend m_Material As Long
        ''' The entity's material; one never set is the ByLayer material.
        Public Property MaterialId As ObjectId
            Get
                If m_Material <> 0 Then Return New ObjectId(Db, m_Material)
                Return DirectCast(Db.Objects(Db.MaterialDictionaryId.Handle.Value), DBDictionary).GetAt("ByLayer")
            End Get
            Set(value As ObjectId)
                m_Material = value.Handle.Value
            End Set
        End Property
    End Class

    ''' An entity of a class the host does not know; the drawing keeps it as it came.
    Partial Public Class ProxyEntity
        Inherits Entity
    End Class

    Partial Public Class DBObject
        ''' <summary>
        ''' Only ProxyEntity counts here. In the host, non-entity proxy objects also report True.
        ''' </summary>
        Public ReadOnly Property IsAProxy As Boolean
            Get
                Return TypeOf Me Is ProxyEntity
            End Get
        End Property
    End Class
End Namespace
