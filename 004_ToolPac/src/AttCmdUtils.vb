' Block-attribute editing commands that work on the active editor, database and current space
' (ActEdt, ActDbs, ActSpc). AttrAcquire pairs each selected insert with the nearest unused Text or
' MText within a radius and copies that string into a chosen attribute. AttrElevate sets the Z of
' every attribute on the selected inserts, and AttrMove drags one nested attribute by way of a
' temporary text proxy. Each command gathers all prompt input first and makes its database writes
' inside one transaction committed at the end, so cancelling a prompt leaves the drawing
' untouched.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core

Public Module AttCmdUtils

#Region "ATTACQ - Text to Attributes"
    ''' <summary>
    ''' Defines Selection Set of Annotation (MText, or Text) Objects and Attaches (Moves) to Nearest Block with selected Attribute.
    ''' </summary>
    Public Sub AttrAcquire()
        SetCommandHelp(ActEdt, "")
        '________________COLLECTION OF TEXT | MTEXT OBJECTS
        Dim ObjFil As New List(Of TypedValue)
        ' Comma-separated type names in DxfCode.Start match either entity type.
        ObjFil.Add(New TypedValue(DxfCode.Start, "MTEXT,TEXT"))
        Dim ObjShp As New SelectionFilter(ObjFil.ToArray)
        ' SelectAll scans the whole drawing with no user picking, so every Text and MText becomes
        ' a candidate; a non-OK status means nothing matched.
        Dim AllTxt As PromptSelectionResult = ActEdt.SelectAll(ObjShp)
        If AllTxt.Status <> PromptStatus.OK Then
            EchoString(ActEdt, "DS> Current Drawing Contains No Text/Mtext !!!", True)
        Else
            '+++ SET IDs
            Dim DelIds As New List(Of ObjectId)
            Dim ObjIds As New List(Of ObjectId)(AllTxt.Value.GetObjectIds)

            '+++ QUERY ERASE ANNOTATION
            Dim QryDel As Boolean = CBool(Application.GetSystemVariable("DELOBJ") > 0)
            If QryDel Then EchoString(ActEdt, "DS> NOTICE: Acquired Annotation Will Be Deleted !!!", True)

            '________________QUERY SEARCH RADIUS
            Dim DisOpt As New PromptDistanceOptions(vbCrLf & "DS> Search Radius:")
            ' The current TEXTSIZE is offered as the default search radius.
            DisOpt.DefaultValue = Application.GetSystemVariable("TEXTSIZE")
            Dim DisRes As PromptDoubleResult = ActEdt.GetDistance(DisOpt)
            If DisRes.Status = PromptStatus.OK Then

                '________________SELECT INSERTS
                Dim InsFil As New List(Of TypedValue)
                InsFil.Add(New TypedValue(DxfCode.Start, "INSERT"))
                ' HasAttributes = 1 keeps only inserts that carry attributes.
                InsFil.Add(New TypedValue(DxfCode.HasAttributes, 1))
                ActEdt.WriteMessage(vbLf & "DS> Select Inserts ...")
                Dim ObjShp2 As New SelectionFilter(InsFil.ToArray)
                Dim SelRes2 As PromptSelectionResult = ActEdt.GetSelection(ObjShp2)
                If SelRes2.Status = PromptStatus.OK Then
                    '+++ TEST - KNOWN TAGS
                    Dim SelTmp As New List(Of String)
                    Dim SelIns As New List(Of ObjectId)(SelRes2.Value.GetObjectIds)
                    ' This first pass only reads each insert to collect the tag names offered for
                    ' selection; the commit writes nothing.
                    Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction
                        For Each SelIds As ObjectId In SelIns
                            Dim InsRef As BlockReference = SelIds.GetObject(OpenMode.ForRead)
                            Dim InsAtt As Dictionary(Of String, String) = GetAttributes(InsRef)
                            For Each AttPar As KeyValuePair(Of String, String) In InsAtt
                                CheckAdd(SelTmp, AttPar.Key)
                            Next
                        Next
                        TrnAct.Commit()
                    End Using 'TrnAct

                    '+++ SELECT ATTRIBUTE
                    Dim AttTag As String = ""
                    ' With a single tag no dialog is shown; otherwise the user picks from all the
                    ' gathered tags.
                    If SelTmp.Count = 1 Then
                        AttTag = SelTmp(0)
                    Else
                        AttTag = GenSelectMod.SelectItem("Select Atttribute Tag", ToDictionary(SelTmp, ""), False)
                    End If
                    ' Continues only when IsValid accepts the chosen tag.
                    If IsValid(AttTag) Then
                        Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction
                            For Each SelIds As ObjectId In SelIns
                                Dim InsRef As BlockReference = SelIds.GetObject(OpenMode.ForRead)
                                Dim InsAtt As Dictionary(Of String, String) = GetAttributes(InsRef)
                                ' Inserts that lack the chosen tag are left alone.
                                If InsAtt.ContainsKey(AttTag) Then
                                    '+++ DEFINE VARIABLES
                                    Dim SelTxt As ObjectId = ObjectId.Null
                                    ' Starting at Double.MaxValue lets the first text inside the
                                    ' radius win. After that only strictly closer text replaces
                                    ' it, so on a tie the earlier text is kept.
                                    Dim NewDis As Double = Double.MaxValue
                                    Dim TxtStr As String = ""
                                    Dim SelStr As String = ""
                                    '+++ GET CLOSEST TEXT
                                    For Each TxtId As ObjectId In ObjIds
                                        ' Text already given to an earlier insert is skipped, so
                                        ' each text fills at most one attribute and the order of
                                        ' selection settles conflicts. Example: a text 0.5 from
                                        ' insert A and 0.8 from insert B, with radius 1 and A
                                        ' processed first, goes to A; B then takes its next
                                        ' nearest text or stays unchanged.
                                        If Not DelIds.Contains(TxtId) Then
                                            Dim TxtEnt As Entity = TxtId.GetObject(OpenMode.ForRead)
                                            Dim TxtLoc As New Point3d
                                            ' DBText is measured from its Position. MText is
                                            ' measured from its Location and contributes its Text,
                                            ' which is the string without formatting codes.
                                            If TypeOf (TxtEnt) Is DBText Then
                                                Dim TxtObj As DBText = TxtEnt
                                                TxtLoc = TxtObj.Position
                                                TxtStr = TxtObj.TextString
                                            ElseIf TypeOf (TxtEnt) Is MText Then
                                                Dim TxtObj As MText = TxtEnt
                                                TxtLoc = TxtObj.Location
                                                TxtStr = TxtObj.Text
                                            End If
                                            '+++ TEST
                                            Dim ObjDis As Double = DistanceTo(InsRef.Position, TxtLoc, False)
                                            If ObjDis <= DisRes.Value AndAlso ObjDis < NewDis Then
                                                SelTxt = TxtId
                                                NewDis = ObjDis
                                                SelStr = TxtStr
                                            End If
                                        End If
                                    Next
                                    ' SelTxt stays Null when no unused text lies within the
                                    ' radius, so the insert keeps its current value.
                                    If SelTxt.IsValid Then
                                        ' The whole attribute dictionary is written back with only
                                        ' the chosen tag changed.
                                        InsAtt(AttTag) = SelStr
                                        SetAttributes(InsRef, InsAtt)
                                        DelIds.Add(SelTxt)
                                    End If
                                End If
                            Next
                            ' Erasure runs after every insert has been processed, so DelIds is
                            ' complete. It happens in the same transaction, so it takes effect
                            ' only when the commit is reached.
                            If QryDel Then ObjectErase(ActDbs, DelIds)
                            TrnAct.Commit()
                        End Using 'TrnAct
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "ATTSEL - Move to Nearest Object"
    ''' <summary>
    ''' Sets the Attribute Elevations of Selected Inserts to a Given Value or to the Insert Elevation.
    ''' </summary>
    Public Sub AttrElevate()
        SetCommandHelp(ActEdt, "")
        ' Registry section that remembers the last elevation answer between runs.
        Dim RegTag As String = "AttSetElv"
        '________________SELECT INSERTS
        Dim InsFil As New List(Of TypedValue)
        InsFil.Add(New TypedValue(DxfCode.Start, "INSERT"))
        InsFil.Add(New TypedValue(DxfCode.HasAttributes, 1))
        ActEdt.WriteMessage(vbLf & "DS> Select Inserts w/Attributes ...")
        Dim ObjShp As New SelectionFilter(InsFil.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(ObjShp)

        If SelRes.Status = PromptStatus.OK Then
            '+++ GET DEFAULT
            Dim DefVal As String = RegGetValue(AppKey, RegTag, "DefVal", "Block")
            Dim ElvOpt As New PromptStringOptions(vbCrLf & "DS> New Elevation (Enter Block for Insert Elev):")
            ElvOpt.DefaultValue = DefVal
            Dim ElvRes As PromptResult = ActEdt.GetString(ElvOpt)
            If ElvRes.Status = PromptStatus.OK Then
                ' The answer is stored before it is applied, so it becomes the next run's default.
                RegPutValue(AppKey, RegTag, "DefVal", ElvRes.StringResult)
                '+++ MOVE ATTRIBUTES BY CORRESPONDING ELEVATION
                Using AttTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each ObjId As ObjectId In SelRes.Value.GetObjectIds()
                        Dim InsRef As BlockReference = ObjId.GetObject(OpenMode.ForRead)
                        If InsRef.AttributeCollection.Count > 0 Then
                            '++++ ITERATE ATTRIBUTES
                            Dim AttCol As AttributeCollection = InsRef.AttributeCollection
                            For Each AttId As ObjectId In AttCol
                                Dim AttObj As AttributeReference = AttId.GetObject(OpenMode.ForWrite)
                                ' A numeric answer is used as an absolute Z for every attribute;
                                ' any other text, including the default Block, uses the insert's
                                ' own Z. Example: 12.5 moves an attribute at (3,4,0) to
                                ' (3,4,12.5), while X and Y never change.
                                If IsNumeric(ElvRes.StringResult) Then
                                    '+++ BLOCK - USER DEFINED
                                    DirectCast(AttObj, DBText).Position = New Point3d(AttObj.Position.X, AttObj.Position.Y, ToDouble(ElvRes.StringResult))
                                Else
                                    '+++ BLOCK - INSERT ELEVATION
                                    DirectCast(AttObj, DBText).Position = New Point3d(AttObj.Position.X, AttObj.Position.Y, InsRef.Position.Z)
                                End If
                            Next
                        End If
                    Next
                    AttTrn.Commit()
                End Using 'AttTrn
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves Selected Attribute to Nearest Object in Any Coordinate System
    ''' </summary>
    Public Sub AttrMove()
        SetCommandHelp(ActEdt, "")
        ' A nested pick lets the user choose an attribute inside a block reference directly.
        Dim NstOpt As New PromptNestedEntityOptions(vbCrLf & "DS> Select Attribute:")
        Dim SelRes As PromptEntityResult = ActEdt.GetNestedEntity(NstOpt)
        If SelRes.Status = PromptStatus.OK Then
            Using AttTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                '+++ GET SOURCE ATTRIBUTE
                Dim AttObj As AttributeReference = TryCast(SelRes.ObjectId.GetObject(OpenMode.ForWrite), AttributeReference)
                ' A pick that is not an attribute ends the command; leaving the Using block
                ' disposes the transaction without committing it.
                If AttObj Is Nothing Then Exit Sub
                ' A plain DBText copy of the attribute, taking its entity properties, position,
                ' height, string and style, serves as the drag proxy. It is appended and
                ' registered with the transaction so that it has an ObjectId for the selection
                ' set.
                Dim AttTmp As New DBText
                AttTmp.SetPropertiesFrom(AttObj)
                AttTmp.Position = AttObj.Position()
                AttTmp.Height = AttObj.Height()
                AttTmp.TextString = AttObj.TextString
                AttTmp.TextStyleId = AttObj.TextStyleId
                ActSpc.AppendEntity(AttTmp)
                AttTrn.AddNewlyCreatedDBObject(AttTmp, True)
                Dim AttSet As SelectionSet = SelectionSet.FromObjectIds(ToArray(AttTmp.ObjectId))
                ' DragMove moves the proxy from the picked point. On success, the offset from the
                ' attribute to the proxy's new position is applied to the attribute. Example: an
                ' attribute at (10,5,0) with the proxy dropped at (12,8,0) is displaced by
                ' (2,3,0).
                If DragMove(ActEdt, AttSet, SelRes.PickedPoint) Then
                    '+++ COMMIT CHANGES
                    Dim MovVec As Vector3d = AttObj.Position().GetVectorTo(AttTmp.Position)
                    AttObj.TransformBy(Matrix3d.Displacement(MovVec))
                End If
                ' The proxy is erased whether or not the drag succeeded, so only the attribute's
                ' change survives the commit.
                AttTmp.Erase()
                AttTrn.Commit()
            End Using
        End If
    End Sub
#End Region

End Module
