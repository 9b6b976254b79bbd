Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Partial Public Module ObjCmdUtils

    '-------------------------------------------------------------------------------------- NEW #34 11.0.1
    Public Sub HyperLaunch()
        ' Clears the command help for this command before any prompt is shown.
        SetCommandHelp(ActEdt, "")
        '-----------------------------------------
        Dim mode As Long = 0L
        Dim message As String = "DS> Select Object: "
        ' ptg stays Nothing and is only used to give base its starting value.
        Dim ptg As PointXYZ = Nothing
        Dim base As PointXYZ = ptg
        Dim desired As String = "*"
        Dim cursor As String = ""
        '
        If PmtGetObject(message, mode, base, desired, cursor) Then
            ' Uses the database of the active document, so the handle below is looked up in the
            ' drawing the user is working in.
            Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' After PmtGetObject returns True, the value left in mode is read as a handle and
                ' turned into an ObjectId. Passing False means no new id is created for a handle
                ' that isn't found.
                Dim oid As ObjectId = db.GetObjectId(False, New Handle(mode), 0)
                ' The cast to Entity is what gives access to Hyperlinks.
                Dim obj As Entity = CType(tr.GetObject(oid, OpenMode.ForWrite), Entity)
                ' An object without hyperlinks ends the command with no message.
                If obj.Hyperlinks.Count > 0 Then
                    Dim name As String
                    For Each ht As HyperLink In obj.Hyperlinks
                        name = ht.Name
                        ' Only a relative link name is rewritten, using GetRelativeRev with
                        ' FullName(ActEdt). Absolute names are launched as they are stored.
                        If IsRelativeName(ht.Name) Then name = GetRelativeRev(FullName(ActEdt), name)
                        ' Each name is echoed before it is started, so the user sees it even when
                        ' the launch below fails.
                        ActEdt.WriteMessage(vbLf & "DS> [" & name & "]")
                        ' Mono 6.8 finds the desktop's opener (xdg-open) for a link or a document but never
                        ' starts it, so on Unix what Mono can't start goes to xdg-open by name.
                        Try
                            System.Diagnostics.Process.Start(name)
                        Catch ex As System.ComponentModel.Win32Exception When Environment.OSVersion.Platform = PlatformID.Unix
                            ' The name is wrapped in double quotes so a path with spaces reaches
                            ' xdg-open as one argument. The When filter means this fallback runs
                            ' only on Unix; on other platforms the Win32Exception is not caught
                            ' here.
                            System.Diagnostics.Process.Start("xdg-open", """" & name & """")
                        End Try
                    Next ht
                End If
            End Using 'transaction
        End If
    End Sub

    '-------------------------------------------------------------------------------- NEW #34 11.0.1
    Public Sub ObjectIdCmds()
        SetCommandHelp(ActEdt, "")
        '---------------------------------------
        Dim kwks As New PromptKeywordOptions(vbCrLf & "DS> ObjectID:")
        kwks.Keywords.Add("Convert")                    'change handle to objectid
        kwks.Keywords.Add("Highlight")                  'highlight by objectid
        kwks.Keywords.Add("Obtain")                     'obtain objectid by selection
        kwks.Keywords.Add("Swap")                       'swap objectids of two objects
        kwks.Keywords.Add("Zoom")                       'zoom window by objectid
        ' The default keyword is the last option stored in the registry, or Zoom when nothing has
        ' been stored yet.
        kwks.Keywords.Default = CStr(RegGetValue("ToolPac", "ObjOidCmd", "PriOpt", "Zoom"))
        With ActEdt.GetKeywords(kwks)
            ' A keyword pick returns Keyword and Enter returns OK with the default in
            ' StringResult, so both go on. Any other status ends the command.
            If .Status = PromptStatus.OK Or .Status = PromptStatus.Keyword Then
                ' The choice is stored before the option runs, so it is kept as the next default
                ' even if a later prompt in that option is cancelled.
                RegPutValue("ToolPac", "ObjOidCmd", "PriOpt", .StringResult)
                '------------------------------------------------------------
                Select Case .StringResult
                    Case "Convert"
                        Dim opts As New PromptStringOptions(vbCrLf & "DS> Enter Handle:")
                        Dim strr As PromptResult = ActEdt.GetString(opts)
                        If strr.Status = PromptStatus.OK Then
                            Dim oid As ObjectId = ObjHnd2Oid(strr.StringResult)
                            EchoString(ActEdt, "DS> ObjectID: " & AsString(oid), True)
                        End If
                    Case "Highlight"
                        Dim hopts As New PromptStringOptions(vbCrLf & "DS> Enter ObjectID:")
                        With ActEdt.GetString(hopts)
                            If .Status = PromptStatus.OK Then
                                ' The typed text goes through SupExtStrings.ToInteger and then
                                ' ObjVal2Oid, so this option takes an ObjectId value, not a
                                ' handle.
                                Dim val As Integer = SupExtStrings.ToInteger(.StringResult)
                                Dim tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                                Using tr
                                    Dim oid As ObjectId = ObjVal2Oid(val)
                                    ' oid.GetObject opens the entity through the top transaction
                                    ' tr, which is why the open happens inside the Using block.
                                    Dim onb As Entity = CType(oid.GetObject(OpenMode.ForWrite), Entity)
                                    onb.Highlight()
                                    tr.Commit()
                                End Using 'transaction
                            End If
                        End With
                    Case "Obtain"
                        Dim eopts As New PromptEntityOptions(vbCrLf & "DS> Select Object:")
                        Dim eres As PromptEntityResult = ActEdt.GetEntity(eopts)
                        If eres.Status = PromptStatus.OK Then
                            ' Only reports the id of the picked entity, so no transaction is
                            ' started.
                            EchoString(ActEdt, "DS> ObjectID: " & AsString(eres.ObjectId), True)
                        End If
                    Case "Swap"
                        Dim opt1 As New PromptEntityOptions(vbCrLf & "DS> First Object:")
                        Dim res1 As PromptEntityResult = ActEdt.GetEntity(opt1)
                        If res1.Status = PromptStatus.OK Then
                            Dim opt2 As New PromptEntityOptions(vbCrLf & "DS> Second Object:")
                            Dim res2 As PromptEntityResult = ActEdt.GetEntity(opt2)
                            If res2.Status = PromptStatus.OK Then
                                ' The ids are echoed before the swap, so the message shows them as
                                ' they were before the exchange.
                                EchoString(ActEdt, "DS> ObjectIDs: " & AsString(res1.ObjectId) & " <> " & AsString(res2.ObjectId), True)
                                Dim tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                                Using tr
                                    Dim en1 As Entity = CType(res1.ObjectId.GetObject(OpenMode.ForWrite), Entity)
                                    Dim en2 As Entity = CType(res2.ObjectId.GetObject(OpenMode.ForWrite), Entity)
                                    ' Both True arguments make the swap carry the xdata and
                                    ' extension dictionaries along with the ids.
                                    en1.SwapIdWith(en2.ObjectId, True, True)
                                    tr.Commit()
                                End Using 'transaction
                            End If
                        End If
                    Case "Zoom"
                        Dim hopts As New PromptStringOptions(vbCrLf & "DS> Enter ObjectID:")
                        With ActEdt.GetString(hopts)
                            If .Status = PromptStatus.OK Then
                                Dim val As Integer = SupExtStrings.ToInteger(.StringResult)
                                Dim tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                                Using tr
                                    Dim oid As ObjectId = ObjVal2Oid(val)
                                    Dim enb As Entity = CType(oid.GetObject(OpenMode.ForRead), Entity)
                                    Dim ext As Extents3d = enb.GeometricExtents
                                    ' The zoom window is the entity's extents from its minimum to
                                    ' its maximum corner.
                                    ZoomWindow(ActEdt, ext.MinPoint, ext.MaxPoint, 0.05F)
                                    tr.Commit()
                                End Using 'transaction
                            End If
                        End With
                End Select
            End If
        End With
    End Sub

    '-------------------------------------------------------------------------------- NEW #37 11.0.1
    Public Sub LayerByColor()
        SetCommandHelp(ActEdt, "")
        '---------------------------------------
        Dim cpsr As PromptSelectionResult = ActEdt.GetSelection()
        If cpsr.Status = PromptStatus.OK Then
            Dim objs As New List(Of ObjectId)(cpsr.Value.GetObjectIds)
            Dim pmto As New PromptStringOptions(vbCrLf & "DS> Prefix (Enter for none):")
            ' Enter returns OK with an empty string, which gives names made of the colour number
            ' alone.
            Dim pres As PromptResult = ActEdt.GetString(pmto)
            If pres.Status = PromptStatus.OK Then
                Dim invs As List(Of String) = New List(Of String)(New String() {"\", "<", ">", "/", "?", """", ":", ";", "*", "|", ",", "=", "`"})
                ' A prefix that fails ValidName stops the command before any object is opened.
                If ValidName(ActEdt, pres.StringResult) Then
                    ' Start time for the elapsed seconds reported after the commit.
                    Dim intm As DateTime = Now
                    ' rets maps layer names to layer ids. It is filled with every existing layer
                    ' first, so a name that already exists is reused instead of being created
                    ' again.
                    Dim rets As New Dictionary(Of String, ObjectId)
                    EchoString(ActEdt, "DS> Processing Objects ... ", False)
                    DoEvents()
                    '----- processing
                    Dim tr As Transaction = ActDbs.TransactionManager.StartTransaction()
                    Using tr
                        Dim ltab As LayerTable = CType(ActDbs.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                        For Each oid As ObjectId In ltab
                            Dim ltbr As LayerTableRecord = CType(oid.GetObject(OpenMode.ForRead), LayerTableRecord)
                            rets.Add(ltbr.Name, ltbr.ObjectId)
                        Next 'record
                        For Each oid As ObjectId In objs
                            Dim enb As Entity = CType(tr.GetObject(oid, OpenMode.ForWrite), Entity)
                            ' Objects coloured ByBlock or ByLayer are skipped and stay on their
                            ' layer.
                            If enb.ColorIndex = ColorByBlock OrElse enb.ColorIndex = ColorByLayer Then Continue For
                            ' The name is the prefix plus the colour index padded to three digits.
                            ' For example, prefix "C-" with colour 5 gives "C-005", and with
                            ' colour 142 gives "C-142".
                            Dim nam As String = pres.StringResult & enb.ColorIndex.ToString("000")
                            ' A missing layer is created once by LayerAdd with that colour index
                            ' and added to rets, so later objects of the same colour reuse its id.
                            If Not rets.ContainsKey(nam) Then rets.Add(nam, LayerAdd(ActDbs, nam, enb.ColorIndex))
                            enb.LayerId = rets(nam)
                            ' Set after the layer move, so the object's colour is taken from its
                            ' new layer from then on.
                            enb.ColorIndex = ColorByLayer
                        Next 'oid
                        tr.Commit()
                    End Using 'transaction
                    '----- 
                    EchoString(ActEdt, "DS> Processing Objects ... " & Now.Subtract(intm).TotalSeconds.ToString("0.0000 Seconds"), True)
                    DoEvents()
                Else
                    EchoString(ActEdt, "DS> Invalid Character in Specified Prefix !!!", True)
                End If
            End If
        End If
    End Sub

    '-------------------------------------------------------------------------------- NEW #68 11.0.1
    Public Sub OffsetsDual()
        SetCommandHelp(ActEdt, "")
        '---------------------------------------
        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim fltrs As New List(Of TypedValue)
        ' DXF code 0 is the entity type, so only these curve types can be selected.
        fltrs.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim fltr As New SelectionFilter(fltrs.ToArray)
        Dim cpsr As PromptSelectionResult = ActEdt.GetSelection(fltr)
        If cpsr.Status = PromptStatus.OK Then
            '----- get distance
            Dim dopt As New PromptDistanceOptions(vbCrLf & "DS> Offset Distance:")
            ' The last distance stored in the registry is offered, or 10.0 when none is stored.
            dopt.DefaultValue = CDbl(RegGetValue("ToolPac", "ObjOfsTwo", "OffDis", 10.0R))
            Dim dres As PromptDoubleResult = ActEdt.GetDistance(dopt)
            If dres.Status = PromptStatus.OK Then
                '-----
                Dim popt As New PromptKeywordOptions(vbCrLf & "DS> Offset Layer:")
                popt.Keywords.Add("Current")                'set offsets on current layer
                popt.Keywords.Add("Object")                 'new offsets on object layer
                popt.Keywords.Default = CStr(RegGetValue("ToolPac", "ObjOfsTwo", "OffLay", "Object"))
                Dim pres As PromptResult = ActEdt.GetKeywords(popt)
                If pres.Status = PromptStatus.OK Then
                    Dim objs As New List(Of ObjectId)
                    '-----
                    RegPutValue("ToolPac", "ObjOfsTwo", "OffDis", dres.Value)
                    RegPutValue("ToolPac", "ObjOfsTwo", "OffLay", pres.StringResult)
                    '-----
                    Dim tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    Using tr
                        For Each oid As ObjectId In cpsr.Value.GetObjectIds
                            Dim crv As Curve = CType(oid.GetObject(OpenMode.ForRead), Curve)
                            ' Each curve gets two Offsets calls, one with "N" and one with "R".
                            ' Every id they return is gathered in objs for the layer step below.
                            objs.AddRange(crv.Offsets("N", dres.Value, 0.0R))
                            objs.AddRange(crv.Offsets("R", dres.Value, 0.0R))
                        Next 'oid
                        ' Only with Current are the new objects moved to the current layer. With
                        ' Object they keep the layer Offsets gave them.
                        If pres.StringResult = "Current" Then
                            For Each oid As ObjectId In objs
                                Dim onb As Entity = CType(oid.GetObject(OpenMode.ForWrite), Entity)
                                onb.LayerId = ActDbs.Clayer
                            Next 'oid
                        End If
                        tr.Commit()
                    End Using 'transaction
                End If
            End If
        End If
    End Sub

    '-------------------------------------------------------------------------------- NEW #162 12.0.2
    Public Sub PurgeExternals()
        Dim mids As String = "The current drawing should be saved before continuing because" & vbNewLine _
                             & "the actions of this command cannot be undone with UNDO !!!" & vbNewLine & vbNewLine _
                             & "Are you sure you want to continue?"
        ' Any answer other than Yes ends the command. Button2 makes No the default, so pressing
        ' Enter also exits.
        If MessageBox.Show(mids, "ToolPac Strip Dependencies", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Using bt As BlockTable = CType(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                For Each oid As ObjectId In bt
                    Dim btr As BlockTableRecord = CType(tr.GetObject(oid, OpenMode.ForWrite), BlockTableRecord)
                    ' Every block table record that comes from an external or overlay reference is
                    ' detached.
                    If btr.IsFromExternalReference OrElse btr.IsFromOverlayReference Then db.DetachXref(btr.ObjectId)
                Next 'oid
            End Using
            Dim nod As DBDictionary = CType(tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForWrite), DBDictionary)
            ' For each of these named object dictionary entries that exists, all its entries are
            ' erased first and then the dictionary itself.
            Dim dats As New List(Of String)(New String() {"ACAD_DGNDEFINITIONS", "ACAD_DWFDEFINITIONS", "ACAD_PDFDEFINITIONS", "ACAD_IMAGE_DICT"})
            For Each dnam As String In dats
                If nod.Contains(dnam) Then
                    Dim onod As DBDictionary = CType(tr.GetObject(nod.GetAt(dnam), OpenMode.ForWrite), DBDictionary)
                    For Each entr As DBDictionaryEntry In onod
                        ' onb is declared as Object, so Erase is a late-bound call resolved at run
                        ' time, which needs Option Strict Off in this file.
                        Dim onb As Object = tr.GetObject(entr.Value, OpenMode.ForWrite)       'ambiguous methods so do
                        onb.Erase()                                                         'onb: application, autodesk
                    Next 'entry
                    ' The container is erased only after every entry inside it has been erased.
                    onod.Erase()
                End If
            Next 'dnam
            tr.Commit()
        End Using 'transaction
        ' The display is regenerated after the commit so the detached and erased items no longer
        ' show.
        ActEdt.Regen()
    End Sub

    '-------------------------------------------------------------------------------- NEW #219 12.0.4
    Public Sub RotateMiddle()
        SetCommandHelp(ActEdt, "")
        '---------------------------------------
        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim fltrs As New List(Of TypedValue)
        fltrs.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim fltr As New SelectionFilter(fltrs.ToArray)
        Dim cpsr As PromptSelectionResult = ActEdt.GetSelection(fltr)
        If cpsr.Status = PromptStatus.OK Then
            Dim dopt As New PromptDoubleOptions(vbCrLf & "DS> Rotation Angle:")
            ' The angle is taken in degrees and converted by ToRadians before rotating, for
            ' example 90 becomes about 1.5708.
            Dim dres As PromptDoubleResult = ActEdt.GetDouble(dopt)
            If dres.Status = PromptStatus.OK Then
                ' Only an angle of exactly zero is skipped, so a tiny angle such as 0.0001 still
                ' rotates every object.
                If Not dres.Value.Equals(0.0R) Then
                    Dim tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim pt3 As Point3d, obj As Entity
                    Using tr
                        For Each oid As ObjectId In cpsr.Value.GetObjectIds
                            obj = CType(oid.GetObject(OpenMode.ForWrite), Entity)
                            ' Each object turns about the centre of its own extents, so objects in
                            ' one selection each rotate in place and not about a shared point.
                            pt3 = obj.GeometricExtents.Center
                            ' The axis is world Z. For example, a line from (0,0,0) to (10,0,0)
                            ' rotated 90 about its centre (5,0,0) ends from (5,-5,0) to (5,5,0).
                            obj.TransformBy(Matrix3d.Rotation(ToRadians(dres.Value), New Vector3d(0.0R, 0.0R, 1.0R), pt3))
                        Next 'obj
                        tr.Commit()
                    End Using 'transaction
                Else
                    EchoString(ActEdt, "DS> Nothing To Do, Zero Rotation Angle !!!", True)
                End If
            End If
        End If
    End Sub

    '-------------------------------------------------------------------------------- NEW #219 12.0.4
    Public Sub ScaleMiddle()
        SetCommandHelp(ActEdt, "")
        '---------------------------------------
        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim fltrs As New List(Of TypedValue)
        fltrs.Add(New TypedValue(0, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim fltr As New SelectionFilter(fltrs.ToArray)
        Dim cpsr As PromptSelectionResult = ActEdt.GetSelection(fltr)
        If cpsr.Status = PromptStatus.OK Then
            Dim dopt As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
            ' AllowZero False makes the prompt refuse a factor of 0.
            dopt.AllowZero = False
            Dim dres As PromptDoubleResult = ActEdt.GetDouble(dopt)
            If dres.Status = PromptStatus.OK Then
                ' Only a factor of exactly 1 is skipped, as it would change nothing.
                If Not dres.Value.Equals(1.0R) Then
                    Dim tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim pt3 As Point3d, obj As Entity
                    Using tr
                        For Each oid As ObjectId In cpsr.Value.GetObjectIds
                            obj = CType(oid.GetObject(OpenMode.ForWrite), Entity)
                            pt3 = obj.GeometricExtents.Center
                            ' Scales about each object's own extents centre. For example, a line
                            ' from (0,0,0) to (10,0,0) with factor 2 about (5,0,0) becomes
                            ' (-5,0,0) to (15,0,0).
                            obj.TransformBy(Matrix3d.Scaling(dres.Value, pt3))
                        Next 'obj
                        tr.Commit()
                    End Using 'transaction
                Else
                    EchoString(ActEdt, "DS> Nothing To Do, Scale Factor One !!!", True)
                End If
            End If
        End If
    End Sub

End Module
