' Stand-in for the host's command-line API (Bricscad.EditorInput): the Editor's prompts. Each prints its message
' (with its keywords and default) and reads the answer from the next line of standard input.
Imports System.Globalization
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Namespace Bricscad.EditorInput

    Partial Public Class Editor
        Private mUcs As Matrix3d = Matrix3d.Identity
        ''' The last point answered at a prompt (UCS), the "from" point of the perpendicular snap.
        Friend LastPoint As Point3d

        Public Property CurrentUserCoordinateSystem As Matrix3d
            Get
                Return mUcs
            End Get
            Set(value As Matrix3d)
                mUcs = value
            End Set
        End Property

        ' ------------------------------------------------------------ reading an answer

        Private Enum Answer
            Cancel
            Enter
            Keyword
            Text
        End Enum

        ''' Prints the prompt and reads one line. A word matching one of the options' keywords comes back as Keyword
        ''' with its global name in text; otherwise Text with the line (trimmed).
        Private Function Ask(o As PromptOptions, ByRef text As String) As Answer
            Console.Write(Answers.Normalize(o.PromptText()) & If(o.PromptText().EndsWith(" "), "", " "))
            Dim line = HostInput.ReadLine()
            If Answers.IsCancel(line) Then Return Answer.Cancel
            text = line.Trim()
            If text = "" Then Return Answer.Enter
            Dim kw = o.Keywords.Match(text)
            If kw IsNot Nothing Then
                text = kw
                Return Answer.Keyword
            End If
            Return Answer.Text
        End Function

        Private Sub Complain(message As String)
            Console.WriteLine(message)
        End Sub

        ' ------------------------------------------------------------ points

        Public Function GetPoint(message As String) As PromptPointResult
            Return GetPoint(New PromptPointOptions(message))
        End Function

        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Do
                Dim text As String = Nothing
                Select Case Ask(options, text)
                    Case Answer.Cancel : Return New PromptPointResult(PromptStatus.Cancel, "", Point3d.Origin)
                    Case Answer.Keyword : Return New PromptPointResult(PromptStatus.Keyword, text, Point3d.Origin)
                    Case Answer.Enter
                        If options.Keywords.Default <> "" Then Return New PromptPointResult(PromptStatus.Keyword, options.Keywords.Default, Point3d.Origin)
                        If options.AllowNone Then Return New PromptPointResult(PromptStatus.None, "", Point3d.Origin)
                    Case Answer.Text
                        Dim p As Point3d
                        If Answers.TryPoint(text, LastPoint, p) Then
                            LastPoint = p
                            RaisePointMonitor(p)
                            Return New PromptPointResult(PromptStatus.OK, "", p)
                        End If
                        If options.AllowArbitraryInput Then Return New PromptPointResult(PromptStatus.Keyword, text, Point3d.Origin)
                End Select
                Complain("Point or option keyword required.")
            Loop
        End Function

        Public Function GetCorner(message As String, basePoint As Point3d) As PromptPointResult
            Return GetPoint(New PromptCornerOptions(message, basePoint))
        End Function

        Public Function GetCorner(options As PromptCornerOptions) As PromptPointResult
            Return GetPoint(options)
        End Function

        ' ------------------------------------------------------------ numbers

        Public Function GetInteger(message As String) As PromptIntegerResult
            Return GetInteger(New PromptIntegerOptions(message))
        End Function

        Public Function GetInteger(options As PromptIntegerOptions) As PromptIntegerResult
            Do
                Dim text As String = Nothing
                Select Case Ask(options, text)
                    Case Answer.Cancel : Return New PromptIntegerResult(PromptStatus.Cancel, "", 0)
                    Case Answer.Keyword : Return New PromptIntegerResult(PromptStatus.Keyword, text, 0)
                    Case Answer.Enter
                        If options.UseDefaultValue Then Return New PromptIntegerResult(PromptStatus.OK, "", options.DefaultValue)
                        If options.Keywords.Default <> "" Then Return New PromptIntegerResult(PromptStatus.Keyword, options.Keywords.Default, 0)
                        If options.AllowNone Then Return New PromptIntegerResult(PromptStatus.None, "", 0)
                        Complain("Requires an integer value.")
                    Case Answer.Text
                        Dim n As Integer
                        If Not Integer.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then
                            If options.AllowArbitraryInput Then Return New PromptIntegerResult(PromptStatus.Keyword, text, 0)
                            Complain("Requires an integer value.")
                        ElseIf NumberRefused(options, n) Then
                        ElseIf n < options.LowerLimit OrElse n > options.UpperLimit Then
                            Complain("Requires an integer between " & options.LowerLimit & " and " & options.UpperLimit & ".")
                        Else
                            Return New PromptIntegerResult(PromptStatus.OK, "", n)
                        End If
                End Select
            Loop
        End Function

        ''' Says why a number breaks AllowZero/AllowNegative, and whether it did.
        Private Function NumberRefused(options As PromptNumericalOptions, v As Double) As Boolean
            If v = 0 AndAlso Not options.AllowZero Then
                Complain(If(options.AllowNegative, "Value must be nonzero.", "Value must be positive and nonzero."))
                Return True
            End If
            If v < 0 AndAlso Not options.AllowNegative Then
                Complain(If(options.AllowZero, "Value must be positive.", "Value must be positive and nonzero."))
                Return True
            End If
            Return False
        End Function

        Public Function GetDouble(message As String) As PromptDoubleResult
            Return GetDouble(New PromptDoubleOptions(message))
        End Function

        Public Function GetDouble(options As PromptDoubleOptions) As PromptDoubleResult
            Return AskDouble(options, Function(text, ByRef v) Answers.TryNumber(text, v), "Requires numeric value.")
        End Function

        Private Delegate Function ValueReader(text As String, ByRef value As Double) As Boolean

        ''' The common loop of GetDouble, GetDistance and GetAngle: read converts an answer into the value.
        Private Function AskDouble(options As PromptDoubleOptions, read As ValueReader, invalid As String) As PromptDoubleResult
            Do
                Dim text As String = Nothing
                Select Case Ask(options, text)
                    Case Answer.Cancel : Return New PromptDoubleResult(PromptStatus.Cancel, "", 0)
                    Case Answer.Keyword : Return New PromptDoubleResult(PromptStatus.Keyword, text, 0)
                    Case Answer.Enter
                        If options.UseDefaultValue Then Return New PromptDoubleResult(PromptStatus.OK, "", options.DefaultValue)
                        If options.Keywords.Default <> "" Then Return New PromptDoubleResult(PromptStatus.Keyword, options.Keywords.Default, 0)
                        If options.AllowNone Then Return New PromptDoubleResult(PromptStatus.None, "", 0)
                        Complain(invalid)
                    Case Answer.Text
                        Dim v As Double
                        If Not read(text, v) Then
                            If options.AllowArbitraryInput Then Return New PromptDoubleResult(PromptStatus.Keyword, text, 0)
                            Complain(invalid)
                        ElseIf Not NumberRefused(options, v) Then
                            Return New PromptDoubleResult(PromptStatus.OK, "", v)
                        End If
                End Select
            Loop
        End Function

        Public Function GetDistance(message As String) As PromptDoubleResult
            Return GetDistance(New PromptDistanceOptions(message))
        End Function

        ''' A number, or a point: the distance from the base point, or from it to a second point asked for next.
        Public Function GetDistance(options As PromptDistanceOptions) As PromptDoubleResult
            Return AskDouble(options,
                Function(text, ByRef v)
                    If Answers.TryNumber(text, v) Then Return True
                    Dim p As Point3d
                    If Not Answers.TryPoint(text, p) Then Return False
                    Dim q As Point3d
                    If options.UseBasePoint Then
                        q = p
                        p = options.BasePoint
                    ElseIf Not SecondPoint(p, q) Then
                        Return False
                    End If
                    v = If(options.Only2d, Math.Sqrt((q.X - p.X) ^ 2 + (q.Y - p.Y) ^ 2), p.DistanceTo(q))
                    Return True
                End Function, "Requires numeric distance or two points.")
        End Function

        ''' Asks for the second point of a distance or angle typed as points.
        Private Function SecondPoint(first As Point3d, ByRef second As Point3d) As Boolean
            Dim r = GetPoint(New PromptPointOptions(vbLf & "Specify second point:") With {.UseBasePoint = True, .BasePoint = first})
            second = r.Value
            Return r.Status = PromptStatus.OK
        End Function

        Public Function GetAngle(message As String) As PromptDoubleResult
            Return GetAngle(New PromptAngleOptions(message))
        End Function

        ''' Degrees typed come back in radians; a point gives the angle from the base point (or to a second point).
        Public Function GetAngle(options As PromptAngleOptions) As PromptDoubleResult
            Return AskDouble(options,
                Function(text, ByRef v)
                    Dim deg As Double
                    If Answers.TryNumber(text, deg) Then
                        ' A typed number is always read as decimal degrees in this stub. The host
                        ' instead reads it in the current angular units set by AUNITS, so an
                        ' answer such as 100 gives a different angle there whenever those units
                        ' are not degrees.
                        v = deg * Math.PI / 180
                        Return True
                    End If
                    Dim p As Point3d
                    If Not Answers.TryPoint(text, p) Then Return False
                    Dim q As Point3d
                    If options.UseBasePoint Then
                        q = p
                        p = options.BasePoint
                    ElseIf Not SecondPoint(p, q) Then
                        Return False
                    End If
                    ' This stub always measures the angle counterclockwise from the x axis and
                    ' wraps it into 0 to 2π: from (0,0) to (0,-1), Atan2 gives -π/2, which becomes
                    ' 3π/2. The host measures from the ANGBASE direction, so the two agree only
                    ' while ANGBASE is 0.
                    v = Math.Atan2(q.Y - p.Y, q.X - p.X)
                    If v < 0 Then v += 2 * Math.PI
                    Return True
                End Function, "Requires valid numeric angle or second point.")
        End Function

        ' ------------------------------------------------------------ text and keywords

        Public Function GetString(message As String) As PromptResult
            Return GetString(New PromptStringOptions(message))
        End Function

        ''' Enter gives OK with the default (or an empty text); without AllowSpaces a space ends the text.
        Public Function GetString(options As PromptStringOptions) As PromptResult
            Console.Write(Answers.Normalize(options.PromptText()) & " ")
            Dim line = HostInput.ReadLine()
            If Answers.IsCancel(line) Then Return New PromptResult(PromptStatus.Cancel, "")
            Dim text = If(options.AllowSpaces, line, line.Trim().Split(" "c)(0))
            If text.Trim() = "" Then
                If options.Keywords.Default <> "" Then Return New PromptResult(PromptStatus.Keyword, options.Keywords.Default)
                Return New PromptResult(PromptStatus.OK, If(options.UseDefaultValue, options.DefaultValue, ""))
            End If
            Dim kw = options.Keywords.Match(text)
            If kw IsNot Nothing Then Return New PromptResult(PromptStatus.Keyword, kw)
            Return New PromptResult(PromptStatus.OK, text)
        End Function

        Public Function GetKeywords(message As String, ParamArray globalKeywords As String()) As PromptResult
            Dim o As New PromptKeywordOptions(message)
            For Each k In globalKeywords
                o.Keywords.Add(k)
            Next
            Return GetKeywords(o)
        End Function

        ''' A keyword answer comes back as OK with its global name; Enter gives the default keyword, or None with AllowNone.
        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Do
                Dim text As String = Nothing
                Select Case Ask(options, text)
                    Case Answer.Cancel : Return New PromptResult(PromptStatus.Cancel, "")
                    Case Answer.Keyword : Return New PromptResult(PromptStatus.OK, text)
                    Case Answer.Enter
                        If options.Keywords.Default <> "" Then Return New PromptResult(PromptStatus.OK, options.Keywords.Default)
                        If options.AllowNone Then Return New PromptResult(PromptStatus.None, "")
                    Case Answer.Text
                        If options.AllowArbitraryInput Then Return New PromptResult(PromptStatus.OK, text)
                End Select
                Complain("Invalid option keyword.")
            Loop
        End Function

        ' ------------------------------------------------------------ entities

        Public Function GetEntity(message As String) As PromptEntityResult
            Return GetEntity(New PromptEntityOptions(message))
        End Function

        ''' "handle" or "handle@x,y": an entity of the current space, of an allowed class, not on a locked layer
        ''' unless AllowObjectOnLockedLayer; otherwise the reject message and the prompt again.
        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Do
                Dim text As String = Nothing
                Select Case Ask(options, text)
                    Case Answer.Cancel : Return New PromptEntityResult(PromptStatus.Cancel, "", ObjectId.Null, Point3d.Origin)
                    Case Answer.Keyword : Return New PromptEntityResult(PromptStatus.Keyword, text, ObjectId.Null, Point3d.Origin)
                    Case Answer.Enter
                        If options.Keywords.Default <> "" Then Return New PromptEntityResult(PromptStatus.Keyword, options.Keywords.Default, ObjectId.Null, Point3d.Origin)
                        If options.AllowNone Then Return New PromptEntityResult(PromptStatus.None, "", ObjectId.Null, Point3d.Origin)
                        Complain("Nothing selected.")
                    Case Answer.Text
                        Dim ent As Entity = Nothing, picked As Point3d
                        If Not ReadPick(text, ent, picked) Then
                            Complain("Nothing selected.")
                        ElseIf Not options.Accepts(ent.GetType()) Then
                            Complain(Answers.Normalize(If(options.RejectMessage = "", "Invalid object type.", options.RejectMessage)))
                        ElseIf Not options.AllowObjectOnLockedLayer AndAlso OnLockedLayer(ent) Then
                            Complain("Object is on a locked layer.")
                        Else
                            Return New PromptEntityResult(PromptStatus.OK, "", ent.ObjectId, picked)
                        End If
                End Select
            Loop
        End Function

        ''' Reads "handle[@x,y[,z]]" naming an entity of the current space; the picked point (UCS) is the one typed,
        ''' else a point on the entity.
        Private Function ReadPick(text As String, ByRef ent As Entity, ByRef picked As Point3d) As Boolean
            Dim parts = text.Split("@"c)
            Dim h As Long
            If parts.Length > 2 OrElse Not Answers.TryHandle(parts(0), h) Then Return False
            ent = SpaceEntity(h)
            If ent Is Nothing Then Return False
            If parts.Length = 2 Then Return Answers.TryPoint(parts(1), picked)
            picked = PointOn(ent).TransformBy(mUcs.Inverse())
            Return True
        End Function

        ''' The non-erased entity of the current space with that handle, or Nothing.
        Private Function SpaceEntity(h As Long) As Entity
            Dim db = mDoc.Database
            If Not db.Objects.ContainsKey(h) Then Return Nothing
            Dim ent = TryCast(db.Objects(h), Entity)
            If ent Is Nothing OrElse ent.IsErased OrElse ent.m_Owner <> db.CurrentSpaceId.Handle.Value Then Return Nothing
            Return ent
        End Function

        Private Function OnLockedLayer(ent As Entity) As Boolean
            Dim id = ent.LayerId
            If id.IsNull Then Return False
            Return DirectCast(mDoc.Database.Objects(id.Handle.Value), LayerTableRecord).IsLocked
        End Function

        Public Function GetNestedEntity(message As String) As PromptNestedEntityResult
            Return GetNestedEntity(New PromptNestedEntityOptions(message))
        End Function

        ''' "handle[@x,y]" of an entity of the current space or an attribute of a block reference there, or a chain
        ''' "insert/.../handle" from a block reference of the current space down to an entity of its block definition.
        Public Function GetNestedEntity(options As PromptNestedEntityOptions) As PromptNestedEntityResult
            Do
                Dim text As String = Nothing
                Dim none As ObjectId() = {}
                Select Case Ask(options, text)
                    Case Answer.Cancel : Return New PromptNestedEntityResult(PromptStatus.Cancel, "", ObjectId.Null, Point3d.Origin, none, Matrix3d.Identity)
                    Case Answer.Keyword : Return New PromptNestedEntityResult(PromptStatus.Keyword, text, ObjectId.Null, Point3d.Origin, none, Matrix3d.Identity)
                    Case Answer.Enter
                        If options.Keywords.Default <> "" Then Return New PromptNestedEntityResult(PromptStatus.Keyword, options.Keywords.Default, ObjectId.Null, Point3d.Origin, none, Matrix3d.Identity)
                        If options.AllowNone Then Return New PromptNestedEntityResult(PromptStatus.None, "", ObjectId.Null, Point3d.Origin, none, Matrix3d.Identity)
                    Case Answer.Text
                        Dim r = ReadNested(text)
                        If r IsNot Nothing Then Return r
                End Select
                Complain("Nothing selected.")
            Loop
        End Function

        Private Function ReadNested(text As String) As PromptNestedEntityResult
            Dim db = mDoc.Database
            Dim at = text.Split("@"c)
            If at.Length > 2 Then Return Nothing
            Dim chain = at(0).Split("/"c)
            Dim containers As New List(Of ObjectId)
            Dim xform = Matrix3d.Identity
            Dim h As Long
            If Not Answers.TryHandle(chain(0), h) Then Return Nothing
            Dim ent = SpaceEntity(h)
            If ent Is Nothing Then
                ' an attribute of a block reference of the current space
                If Not db.Objects.ContainsKey(h) Then Return Nothing
                ent = TryCast(db.Objects(h), AttributeReference)
                If ent Is Nothing OrElse ent.IsErased OrElse SpaceEntity(ent.m_Owner) Is Nothing Then Return Nothing
                containers.Add(ent.OwnerId)
            End If
            For i = 1 To chain.Length - 1
                Dim br = TryCast(ent, BlockReference)
                If br Is Nothing OrElse Not Answers.TryHandle(chain(i), h) OrElse Not db.Objects.ContainsKey(h) Then Return Nothing
                Dim inner = TryCast(db.Objects(h), Entity)
                If inner Is Nothing OrElse inner.IsErased OrElse (inner.m_Owner <> br.BlockTableRecord.Handle.Value AndAlso inner.m_Owner <> br.HandleValue) Then Return Nothing
                containers.Insert(0, br.ObjectId)
                xform = xform.PostMultiplyBy(br.BlockTransform)
                ent = inner
            Next
            Dim picked As Point3d
            If at.Length = 2 Then
                If Not Answers.TryPoint(at(1), picked) Then Return Nothing
            Else
                picked = PointOn(ent).TransformBy(xform).TransformBy(mUcs.Inverse())
            End If
            Return New PromptNestedEntityResult(PromptStatus.OK, "", ent.ObjectId, picked, containers.ToArray(), xform)
        End Function

        ''' A point on the entity (WCS): the middle of a curve, else the centre of its extents.
        Friend Shared Function PointOn(ent As Entity) As Point3d
            Try
                Dim c = TryCast(ent, Curve)
                If c IsNot Nothing Then Return c.GetPointAtParameter((c.StartParam + c.EndParam) / 2)
            Catch ex As Exception
            End Try
            Try
                Dim e = ent.GeometricExtents
                Return New Point3d((e.MinPoint.X + e.MaxPoint.X) / 2, (e.MinPoint.Y + e.MaxPoint.Y) / 2, (e.MinPoint.Z + e.MaxPoint.Z) / 2)
            Catch ex As Exception
                Return Point3d.Origin
            End Try
        End Function

    End Class

End Namespace
