' Three attribute-editing commands that work on the active drawing's editor and database.
' AttrAcquire copies the nearest TEXT or MTEXT string within a search radius into a chosen
' attribute tag on each selected insert, and erases the used text when DELOBJ is above zero.
' AttrElevate sets the Z of every attribute on the selected inserts, either to a typed number or
' to the insert's own Z, and stores the answer for the next run. AttrMove lets the user drag a
' temporary text copy of a picked nested attribute and then shifts the attribute by the drag
' offset. Each command does its edits in a transaction that is committed only when the steps
' finish.
Imports AA = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AR = Autodesk.AutoCAD.ApplicationServices
Imports FM = System.Windows.Forms
Imports AE = Autodesk.AutoCAD.EditorInput
Imports AG = Autodesk.AutoCAD.Geometry
Imports AC = Autodesk.AutoCAD.Colors
Imports AD = Autodesk.AutoCAD.DatabaseServices
Imports AP = Autodesk.AutoCAD.Runtime
Imports CI = System.Globalization.CultureInfo

Public Module AttCmdUtils
    Public Sub AttrAcquire()
        ActEdt.SetCommandHelp("")
        Dim AcqTxt As New List(Of AD.TypedValue)
        ' DXF group 0 filters by entity type, and the comma-separated list matches either type.
        AcqTxt.Add(New AD.TypedValue(0, "MTEXT,TEXT"))
        Dim AcqSel = New AE.SelectionFilter(AcqTxt.ToArray)
        ' SelectAll scans the whole drawing without asking the user. If no text exists, the status
        ' is not OK and the else branch reports it.
        Dim AcqAnn = ActEdt.SelectAll(AcqSel)
        If AcqAnn.Status = AE.PromptStatus.OK Then
            Dim ObjLst As New List(Of AD.ObjectId)(AcqAnn.Value.GetObjectIds)
            Dim DelAcq As Boolean = AA.GetSystemVariable("DELOBJ") > 0
            If DelAcq Then EchoString(ActEdt, "DS> NOTICE: Acquired Annotation Will Be Deleted !!!", True)
            ' The default search radius is the current TEXTSIZE.
            Dim SchRds = New AE.PromptDistanceOptions(vbCrLf & "DS> Search Radius:") With {.DefaultValue = CDbl(AA.GetSystemVariable("TEXTSIZE"))}
            Dim SchVar = ActEdt.GetDistance(SchRds)
            If SchVar.Status = AE.PromptStatus.OK Then
                Dim InsFlt As New List(Of AD.TypedValue)
                InsFlt.Add(New AD.TypedValue(0, "INSERT"))
                ' Group 66 set to 1 is the "attributes follow" flag, so only inserts that carry
                ' attributes can be picked.
                InsFlt.Add(New AD.TypedValue(66, 1))
                ActEdt.WriteMessage(vbLf & "DS> Select Inserts ...")
                Dim InsSel = New AE.SelectionFilter(InsFlt.ToArray)
                Dim InsVar As AE.PromptSelectionResult = ActEdt.GetSelection(InsSel)
                If InsVar.Status = AE.PromptStatus.OK Then
                    Dim AllTag As New List(Of String)
                    Dim InsLst As New List(Of AD.ObjectId)(InsVar.Value.GetObjectIds)
                    ' The first pass only reads the inserts, to gather the tag names offered in
                    ' the choice below.
                    Using TrsCsc = ActDbs.TransactionManager.StartTransaction
                        For Each InrObj In InsLst
                            Dim InsRef = CType(InrObj.GetObject(AD.OpenMode.ForRead), AD.BlockReference)
                            Dim AddAtt As Dictionary(Of String, String) = InsRef.GetAttributes
                            For Each AddTag In AddAtt
                                AllTag.CheckAdd(AddTag.Key)
                            Next
                        Next
                        TrsCsc.Commit()
                    End Using

                    Dim BlkTag As String = ""
                    ' A single tag across the selection is used without prompting. Otherwise the
                    ' user picks one from the collected list.
                    If AllTag.Count = 1 Then
                        BlkTag = AllTag(0)
                    Else
                        BlkTag = GenSelectMod.SelectItem("Select Atttribute Tag", AllTag.ToDictionary(""), False)
                    End If

                    If BlkTag.IsValid Then
                        Using TrsCsc = ActDbs.TransactionManager.StartTransaction
                            ' This list records texts already assigned, so each text feeds at most
                            ' one insert. Inserts are handled in selection order, so an earlier
                            ' insert claims its nearest text first.
                            Dim AquTxt As New List(Of AD.ObjectId)
                            For Each InrObj In InsLst
                                Dim InsRef = CType(InrObj.GetObject(AD.OpenMode.ForRead), AD.BlockReference)
                                Dim InsAtt As Dictionary(Of String, String) = InsRef.GetAttributes
                                If InsAtt.ContainsKey(BlkTag) Then
                                    Dim EleTxt As AD.ObjectId = AD.ObjectId.Null
                                    Dim LstDst As Double = Double.MaxValue
                                    Dim TxtVal As String = ""
                                    Dim EleVal As String = ""
                                    ' This is a nearest-within-radius search. With radius 2, texts
                                    ' at 1.5 and 0.8 from the insert make the 0.8 one win. An
                                    ' exact tie keeps the text found first.
                                    For Each AcqOid In ObjLst
                                        If Not AquTxt.Contains(AcqOid) Then
                                            Dim AcqEnt = CType(AcqOid.GetObject(AD.OpenMode.ForRead), AD.Entity)
                                            Dim AcqLoc As AG.Point3d = Nothing
                                            If TypeOf AcqEnt Is AD.DBText Then
                                                Dim AcqDbt = CType(AcqEnt, AD.DBText)
                                                AcqLoc = AcqDbt.Position
                                                ' MText.Text is the string without formatting codes,
                                                ' whereas DBText supplies its TextString directly.
                                                TxtVal = AcqDbt.TextString
                                            ElseIf TypeOf AcqEnt Is AD.MText Then
                                                Dim AcqMtx = CType(AcqEnt, AD.MText)
                                                AcqLoc = AcqMtx.Location
                                                TxtVal = AcqMtx.Text
                                            End If
                                            ' Distance is measured from the block's insertion
                                            ' point to the text's position (DBText) or location
                                            ' (MText).
                                            Dim PntDst As Double = InsRef.Position.DistanceTo(AcqLoc, False)
                                            If PntDst <= SchVar.Value AndAlso PntDst < LstDst Then
                                                EleTxt = AcqOid
                                                LstDst = PntDst
                                                EleVal = TxtVal
                                            End If
                                        End If
                                    Next
                                    If EleTxt.IsValid Then
                                        InsAtt(BlkTag) = EleVal
                                        InsRef.SetAttributes(InsAtt)
                                        AquTxt.Add(EleTxt)
                                    End If
                                End If
                            Next

                            ' Only texts actually copied into an attribute are erased. The erase
                            ' happens in the same transaction as the attribute writes.
                            If DelAcq Then ObjectErase(ActDbs, AquTxt)
                            TrsCsc.Commit()
                        End Using
                    End If
                End If
            End If
        Else
            EchoString(ActEdt, "DS> Current Drawing Contains No Text/Mtext !!!", True)
        End If
    End Sub

    Public Sub AttrElevate()
        ActEdt.SetCommandHelp("")
        Dim CmdKey$ = "AttSetElv"
        Dim AttFlt As New List(Of AD.TypedValue)
        AttFlt.Add(New AD.TypedValue(0, "INSERT"))
        AttFlt.Add(New AD.TypedValue(66, 1))
        ActEdt.WriteMessage(vbLf & "DS> Select Inserts w/Attributes ...")
        Dim AttSel = New AE.SelectionFilter(AttFlt.ToArray)
        Dim AttVar As AE.PromptSelectionResult = ActEdt.GetSelection(AttSel)
        If AttVar.Status = AE.PromptStatus.OK Then
            ' The default answer is the one saved on the previous run, or "Block" on the first
            ' run.
            Dim AttPso = New AE.PromptStringOptions(vbCrLf & "DS> New Elevation (Enter Block for Insert Elev):") With {.DefaultValue = RegGetValue(AppKey, CmdKey, "DefVal", "Block")}
            Dim AttPsr = ActEdt.GetString(AttPso)
            If AttPsr.Status = AE.PromptStatus.OK Then
                RegPutValue(AppKey, CmdKey, "DefVal", AttPsr.StringResult)
                Using TrsCsc = ActDbs.TransactionManager.StartTransaction
                    For Each InsOid In AttVar.Value.GetObjectIds
                        Dim InsRef = CType(InsOid.GetObject(AD.OpenMode.ForRead), AD.BlockReference)
                        If InsRef.AttributeCollection.Count > 0 Then
                            For Each AttTot In InsRef.AttributeCollection
                                Dim AttOid = CType(AttTot, AD.ObjectId)
                                ' Each attribute reference is opened for write on its own, which
                                ' is why the insert itself can stay open for read.
                                Dim AttRef = CType(AttOid.GetObject(AD.OpenMode.ForWrite), AD.AttributeReference)
                                ' For example, with an insert at Z 5, the input "12.5" puts every
                                ' attribute at Z 12.5. The input "Block", or any other non-numeric
                                ' text, puts them at Z 5. X and Y are always kept.
                                If IsNumeric(AttPsr.StringResult) Then
                                    AttRef.Position = New AG.Point3d(AttRef.Position.X, AttRef.Position.Y, AttPsr.StringResult.ToDouble)
                                Else
                                    AttRef.Position = New AG.Point3d(AttRef.Position.X, AttRef.Position.Y, InsRef.Position.Z)
                                End If
                            Next
                        End If
                    Next
                    TrsCsc.Commit()
                End Using
            End If
        End If
    End Sub

    Public Sub AttrMove()
        ActEdt.SetCommandHelp("")
        ' A nested-entity prompt lets the user pick an attribute directly inside a block
        ' reference.
        Dim AttOpt = New AE.PromptNestedEntityOptions(vbCrLf & "DS> Select Attribute:")
        Dim AttVar = ActEdt.GetNestedEntity(AttOpt)
        If AttVar.Status = AE.PromptStatus.OK Then
            Using TrsCsc = ActDbs.TransactionManager.StartTransaction
                Dim AttRef = TryCast(AttVar.ObjectId.GetObject(AD.OpenMode.ForWrite), AD.AttributeReference)
                ' Returning here disposes the transaction without committing it, so nothing is
                ' changed.
                If AttRef Is Nothing Then Return

                ' A temporary DBText copies the attribute's position, height, string and style, so
                ' the drag shows what is being moved.
                Dim TxtArr = New AD.DBText
                TxtArr.SetPropertiesFrom(AttRef)
                TxtArr.Position = AttRef.Position
                TxtArr.Height = AttRef.Height
                TxtArr.TextString = AttRef.TextString
                TxtArr.TextStyleId = AttRef.TextStyleId
                ActSpc.AppendEntity(TxtArr)
                TrsCsc.AddNewlyCreatedDBObject(TxtArr, True)

                Dim BndSet As AE.SelectionSet = AE.SelectionSet.FromObjectIds(ToArray(TxtArr.ObjectId))
                Dim BasPnt As AG.Point3d = Nothing
                Dim OutVec As AG.Vector3d
                If ActEdt.DragMove(BndSet, AttVar.PickedPoint) Then
                    ' The offset runs from the attribute to where the copy ended up. For example,
                    ' (10,5,0) to (13,9,0) gives (3,4,0), which is applied as a displacement.
                    OutVec = AttRef.Position.GetVectorTo(TxtArr.Position)
                    AttRef.TransformBy(AG.Matrix3d.Displacement(OutVec))
                End If

                ' The temporary text is erased whether or not the drag succeeded, so it never
                ' remains after the commit.
                TxtArr.Erase()
                TrsCsc.Commit()
            End Using
        End If
    End Sub


End Module
