Imports System.Text
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module ObjCmdUtils

    '-----------------------------------------------------------------------------------------------'
    Public Sub HyperLaunch()

        SetCommandHelp(ActEdt, "")

        Dim pHnd As Long = 0
        Dim pMsg As String = "DS> Select Object: "
        Dim pPnt As GenTypeDef.PointXYZ = Nothing
        Dim pFlt As String = "*"
        Dim pKwd As String = ""

        ' The command ends here if this helper returns False. pHnd starts at 0 and is turned into
        ' a Handle below, so the code relies on this call to fill it.
        If Not AcdApp.PmtGetObject(pMsg, pHnd, pPnt, pFlt, pKwd) Then Exit Sub

        Dim pDbs As Database
        ' The database comes from the active document directly, not from ActDbs as in the other
        ' commands in this module.
        pDbs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using pT = pDbs.TransactionManager.StartTransaction

            Dim pOid As ObjectId
            ' The False argument means no object ID is created for a handle that is not in the
            ' database.
            pOid = pDbs.GetObjectId(False, New Handle(pHnd), 0)

            Dim pEnt As Entity
            pEnt = pT.GetObject(pOid, OpenMode.ForWrite)

            ' Only an entity with at least one hyperlink reaches the loop. Without hyperlinks the
            ' Using block ends with no commit, and nothing has been changed.
            If pEnt.Hyperlinks.Count > 0 Then
                For Each pHyp As HyperLink In pEnt.Hyperlinks
                    Dim pNam As String = pHyp.Name
                    ' A relative link name is resolved with GetRelativeRev against the full name
                    ' of the current drawing. An absolute name is used as it stands.
                    If IsRelativeName(pHyp.Name) Then
                        pNam = GetRelativeRev(FullName(ActEdt), pNam)
                    End If
                    ActEdt.WriteMessage(vbLf & "DS> [" & pNam & "]")
                    ' Each hyperlink is echoed and then passed to Process.Start, in collection
                    ' order, so an entity with several links opens every one of them.
                    Process.Start(pNam)
                Next
                ' Leaving from inside the Using block disposes the transaction without a commit.
                ' This is harmless here because the entity was only read.
                Exit Sub
            End If

        End Using

    End Sub
    '-----------------------------------------------------------------------------------------------'
    Public Sub ObjectIdCmds()

        SetCommandHelp(ActEdt, "")

        ' The mode and option keys name the registry value under "ToolPac" that holds the last
        ' keyword picked. Next time that keyword is offered as the default.
        Dim strModeKey As String = "ObjOidCmd"
        Const strPriKey As String = "PriOpt"
        Const strDefOpt As String = "Zoom"

        Dim pKeys As PromptKeywordOptions
        pKeys = New PromptKeywordOptions(vbCrLf & "DS> ObjectID:")
        pKeys.Keywords.Add("Convert")
        pKeys.Keywords.Add("Highlight")
        pKeys.Keywords.Add("Obtain")
        pKeys.Keywords.Add("Swap")
        pKeys.Keywords.Add("Zoom")
        ' "Zoom" is the default until a choice has been stored.
        pKeys.Keywords.Default = RegGetValue("ToolPac", strModeKey, strPriKey, strDefOpt)

        Dim pKeyr As PromptResult
        pKeyr = ActEdt.GetKeywords(pKeys)
        ' Both OK and Keyword count as answers. A cancel leaves the stored default unchanged.
        If Not (pKeyr.Status = PromptStatus.OK Or pKeyr.Status = PromptStatus.Keyword) Then Exit Sub

        ' The choice is saved before its branch runs, so it is remembered even if a later prompt
        ' in that branch is cancelled.
        RegPutValue("ToolPac", strModeKey, strPriKey, pKeyr.StringResult)

        Select Case pKeyr.StringResult
            Case "Convert"
                Dim pStrO As PromptStringOptions
                pStrO = New PromptStringOptions(vbCrLf & "DS> Enter Handle:")
                Dim pStrR As PromptResult
                pStrR = ActEdt.GetString(pStrO)
                If pStrR.Status <> PromptStatus.OK Then Exit Sub

                Dim pOid As ObjectId
                ' The typed handle text is converted by ObjHnd2Oid, and the result is only echoed.
                ' No object is opened.
                pOid = SupExtObjectId.ObjHnd2Oid(pStrR.StringResult)
                EchoString(ActEdt, "DS> ObjectID: " & AsString(pOid), True)
                Exit Sub

            Case "Highlight"
                Dim pStrO As PromptStringOptions
                pStrO = New PromptStringOptions(vbCrLf & "DS> Enter ObjectID:")
                Dim pStrR As PromptResult
                pStrR = ActEdt.GetString(pStrO)
                If pStrR.Status <> PromptStatus.OK Then Exit Sub

                Dim pVal As Integer
                ' The typed text goes through ToInteger. The integer is then mapped back to an
                ' ObjectId by ObjVal2Oid inside the transaction.
                pVal = ToInteger(pStrR.StringResult)

                Using pT = ActDbs.TransactionManager.StartTransaction
                    Dim pOid As ObjectId
                    pOid = ObjVal2Oid(pVal)
                    ' The entity is highlighted on screen only. The commit saves no change to its
                    ' data.
                    DirectCast(pOid.GetObject(OpenMode.ForWrite), Entity).Highlight()
                    pT.Commit()
                End Using
                Exit Sub

            Case "Obtain"
                Dim pEnts As PromptEntityOptions
                pEnts = New PromptEntityOptions(vbCrLf & "DS> Select Object:")
                Dim pEntr As PromptEntityResult
                pEntr = ActEdt.GetEntity(pEnts)
                If pEntr.Status <> PromptStatus.OK Then Exit Sub

                EchoString(ActEdt, "DS> ObjectID: " & AsString(pEntr.ObjectId), True)
                Exit Sub

            Case "Swap"
                Dim pEnts As PromptEntityOptions
                pEnts = New PromptEntityOptions(vbCrLf & "DS> First Object:")
                Dim pFirs As PromptEntityResult
                pFirs = ActEdt.GetEntity(pEnts)
                If pFirs.Status <> PromptStatus.OK Then Exit Sub

                pEnts = New PromptEntityOptions(vbCrLf & "DS> Second Object:")
                Dim pSecd As PromptEntityResult
                pSecd = ActEdt.GetEntity(pEnts)
                If pSecd.Status <> PromptStatus.OK Then Exit Sub

                ' The IDs are echoed before the swap, so the message shows which two entities were
                ' involved.
                EchoString(ActEdt, "DS> ObjectIDs: " & AsString(pFirs.ObjectId) & " <> " & AsString(pSecd.ObjectId), True)
                Using pT = ActDbs.TransactionManager.StartTransaction
                    Dim pEn1 As Entity
                    Dim pEn2 As Entity
                    pEn1 = DirectCast(pFirs.ObjectId.GetObject(OpenMode.ForWrite), Entity)
                    pEn2 = DirectCast(pSecd.ObjectId.GetObject(OpenMode.ForWrite), Entity)
                    ' SwapIdWith exchanges the object IDs of the two entities. The two True
                    ' arguments also swap their extended data and extension dictionaries.
                    pEn1.SwapIdWith(pEn2.ObjectId, True, True)
                    pT.Commit()
                End Using
                Exit Sub

            Case "Zoom"
                Dim pStrO As PromptStringOptions
                pStrO = New PromptStringOptions(vbCrLf & "DS> Enter ObjectID:")
                Dim pStrR As PromptResult
                pStrR = ActEdt.GetString(pStrO)
                If pStrR.Status <> PromptStatus.OK Then Exit Sub

                Dim pVal As Integer
                pVal = ToInteger(pStrR.StringResult)

                Using pT = ActDbs.TransactionManager.StartTransaction
                    Dim pOid As ObjectId
                    pOid = ObjVal2Oid(pVal)
                    Dim pExt As Extents3d
                    pExt = DirectCast(pOid.GetObject(OpenMode.ForWrite), Entity).GeometricExtents
                    ZoomWindow(ActEdt, pExt.MinPoint, pExt.MaxPoint, 0.05F)

                    pT.Commit()
                End Using
                Exit Sub

            Case Else
        End Select

    End Sub
    '-----------------------------------------------------------------------------------------------'
    Public Sub LayerByColor()

        SetCommandHelp(ActEdt, "")

        Dim pSsR As PromptSelectionResult
        pSsR = ActEdt.GetSelection()
        If pSsR.Status <> PromptStatus.OK Then Exit Sub

        Dim pLst As List(Of ObjectId)
        ' The IDs are copied so the selection result is not needed once the next prompts run.
        pLst = New List(Of ObjectId)(pSsR.Value.GetObjectIds)

        Dim pPsO As PromptStringOptions
        pPsO = New PromptStringOptions(vbCrLf & "DS> Prefix (Enter for none):")
        Dim pPsR As PromptResult
        pPsR = ActEdt.GetString(pPsO)
        ' An empty prefix is allowed, and the layer names are then the color number alone.
        If pPsR.Status <> PromptStatus.OK Then Exit Sub

        ' The prefix is checked before the transaction, so a bad character stops the command
        ' before any layer is created.
        Dim pRsv As Boolean = ValidName(ActEdt, pPsR.StringResult)
        If Not pRsv Then
            EchoString(ActEdt, "DS> Invalid Character in Specified Prefix !!!", True)
            Exit Sub

        End If

        ' The start time is kept for the elapsed-time message at the end.
        Dim pDat As Date = Now
        Dim pDic As Dictionary(Of String, ObjectId)
        pDic = New Dictionary(Of String, ObjectId)
        EchoString(ActEdt, "DS> Processing Objects ... ", False)
        ' DoEvents lets the waiting message be shown before the long loop starts.
        DoEvents()

        Dim pNam As String

        Using pT = ActDbs.TransactionManager.StartTransaction

            Dim pLti As ObjectId
            pLti = ActDbs.LayerTableId

            Dim pLyt As LayerTable
            pLyt = pLti.GetObject(OpenMode.ForRead)

            ' The dictionary is filled with every existing layer, so an existing name is reused
            ' rather than created a second time.
            For Each pLyr As ObjectId In pLyt

                Dim pLtr As LayerTableRecord
                pLtr = pLyr.GetObject(OpenMode.ForRead)
                pDic.Add(pLtr.Name, pLtr.ObjectId)

            Next

            For Each pOid As ObjectId In pLst

                Dim pEnt As Entity
                pEnt = pT.GetObject(pOid, OpenMode.ForWrite)

                ' The color index is padded to three digits. For example, prefix "C-" with color 5
                ' gives "C-005", and an entity set ByLayer (index 256) gives "C-256".
                pNam = pPsR.StringResult & pEnt.ColorIndex.ToString("000")
                If Not pDic.ContainsKey(pNam) Then
                    ' A missing layer is made once with the entity's color index and then cached.
                    ' Later entities with the same color reuse that layer.
                    pDic.Add(pNam, LayerAdd(ActDbs, pNam, pEnt.ColorIndex))
                End If

                ' After the entity moves to the new layer, its color is set to ByLayer, so it
                ' still shows the same color, now taken from the layer.
                pEnt.LayerId = pDic.Item(pNam)
                pEnt.ColorIndex = ColorByLayer

            Next

            pT.Commit()
        End Using

        ' The elapsed time is shown with four decimals. For example, 1.23456 seconds prints as
        ' "1.2346 Seconds".
        EchoString(ActEdt, "DS> Processing Objects ... " & Now.Subtract(pDat).TotalSeconds.ToString("0.0000 Seconds"), True)
        DoEvents()

    End Sub
    '-----------------------------------------------------------------------------------------------'
    Public Sub OffsetsDual()

        SetCommandHelp(ActEdt, "")

        Const strMODE As String = "ObjOfsTwo"
        Const strOFSD As String = "OffDis"
        Const strOFSL As String = "OffLay"

        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim pFls As List(Of TypedValue)
        pFls = New List(Of TypedValue)
        ' Only these curve types can be selected, which is what allows each object to be read as a
        ' Curve in the loop below.
        pFls.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim pFlt As SelectionFilter
        pFlt = New SelectionFilter(pFls.ToArray)
        Dim pSsR As PromptSelectionResult
        pSsR = ActEdt.GetSelection(pFlt)
        If pSsR.Status <> PromptStatus.OK Then Exit Sub

        Dim pOfsD As PromptDistanceOptions
        pOfsD = New PromptDistanceOptions(vbCrLf & "DS> Offset Distance:")
        ' The last distance used is read from the registry, with 10.0 offered the first time.
        pOfsD.DefaultValue = RegGetValue("ToolPac", strMODE, strOFSD, 10.0)
        Dim pOfsR As PromptDoubleResult
        pOfsR = ActEdt.GetDistance(pOfsD)
        If pOfsR.Status <> PromptStatus.OK Then Exit Sub

        Dim pOpts As PromptKeywordOptions
        Dim pOptr As PromptResult
        pOpts = New PromptKeywordOptions(vbCrLf & "DS> Offset Layer:")
        pOpts.Keywords.Add("Current")
        pOpts.Keywords.Add("Object")
        pOpts.Keywords.Default = RegGetValue("ToolPac", strMODE, strOFSL, "Object")
        pOptr = ActEdt.GetKeywords(pOpts)
        ' Only the OK status continues here. Any other status ends the command before any value is
        ' saved or any object is created.
        If pOptr.Status <> PromptStatus.OK Then Exit Sub

        Dim pLst As List(Of ObjectId)
        pLst = New List(Of ObjectId)

        ' Both settings are stored only after all three prompts succeed.
        RegPutValue("ToolPac", strMODE, strOFSD, pOfsR.Value)
        RegPutValue("ToolPac", strMODE, strOFSL, pOptr.StringResult)
        Using pT = ActDbs.TransactionManager.StartTransaction

            Dim pOid As ObjectId
            Dim pCrv As Curve
            For Each pOid In pSsR.Value.GetObjectIds
                pCrv = pOid.GetObject(OpenMode.ForRead)
                ' Offsets is called twice per curve with the same distance, differing only in its
                ' second argument. The IDs returned by both calls are gathered in pLst.
                pLst.AddRange(Offsets(pCrv, "N", pOfsR.Value, 0))
                pLst.AddRange(Offsets(pCrv, "R", pOfsR.Value, 0))
            Next

            ' With "Current", every new object is moved to the current layer. With "Object", they
            ' keep whatever layer Offsets gave them.
            If pOptr.StringResult = "Current" Then
                Dim pEnt As Entity
                Dim pLid As ObjectId
                For Each pLid In pLst
                    pEnt = pLid.GetObject(OpenMode.ForWrite)
                    pEnt.LayerId = ActDbs.Clayer
                Next
            End If

            pT.Commit()

        End Using
    End Sub
    '-----------------------------------------------------------------------------------------------'
    Public Sub PurgeExternals()

        ' No is the default button, and any answer other than Yes ends the command with nothing
        ' changed.
        If MessageBox.Show("The current drawing should be saved before continuing because" & vbCrLf &
                           "the actions of this command cannot be undone with UNDO !!!" & vbCrLf & vbCrLf &
                           "Are you sure you want to continue?", "ToolPac Strip Dependencies", MessageBoxButtons.YesNo,
                           MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub

        Dim pDbs As Database
        pDbs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using pT = pDbs.TransactionManager.StartTransaction

            'Get the Block Table Id
            Dim pBti As ObjectId
            pBti = pDbs.BlockTableId

            'Open the Block Table
            Using pBtb As BlockTable = pBti.GetObject(OpenMode.ForRead)

                'Enumerate table entries: Blocks
                For Each pBid As ObjectId In pBtb
                    Dim pBtr As BlockTableRecord
                    pBtr = pT.GetObject(pBid, OpenMode.ForWrite)

                    ' Both attached and overlaid external references are detached. Ordinary blocks
                    ' are left alone, though every record is opened for write.
                    If pBtr.IsFromExternalReference OrElse pBtr.IsFromOverlayReference Then
                        pDbs.DetachXref(pBtr.ObjectId)
                    End If
                Next

            End Using

            'Enumerate Named Objects Dictionary entries
            Dim pPdb As DBDictionary
            pPdb = pT.GetObject(pDbs.NamedObjectsDictionaryId, OpenMode.ForWrite)

            ' These named dictionaries hold underlay and image definitions. Each one found is
            ' emptied and then erased itself.
            Const strIMG_DICT As String = "ACAD_IMAGE_DICT"
            Const strDGN_DEFS As String = "ACAD_DGNDEFINITIONS"
            Const strDWF_DEFS As String = "ACAD_DWFDEFINITIONS"
            Const strPDF_DEFS As String = "ACAD_PDFDEFINITIONS"

            Dim pKeys As List(Of String)
            pKeys = New List(Of String)
            pKeys.Add(strDGN_DEFS)
            pKeys.Add(strDWF_DEFS)
            pKeys.Add(strPDF_DEFS)
            pKeys.Add(strIMG_DICT)

            For Each pKey As String In pKeys

                ' A key that is absent is skipped, so drawings holding only some of these
                ' dictionaries are handled.
                If Not pPdb.Contains(pKey) Then Continue For

                Dim pOid As ObjectId
                pOid = pPdb.GetAt(pKey)
                Dim pDic As DBDictionary
                pDic = pT.GetObject(pOid, OpenMode.ForWrite)

                For Each pDde As DBDictionaryEntry In pDic
                    ' Every entry is erased before its dictionary, so no definition is left behind
                    ' in an erased container.
                    pT.GetObject(pDde.Value, OpenMode.ForWrite).Erase()
                Next

                pDic.Erase()

            Next

            pT.Commit()
        End Using

        ' The regeneration redraws the drawing after the references and definitions are gone.
        ActEdt.Regen()
    End Sub
    '-----------------------------------------------------------------------------------------------'
    Public Sub RotateMiddle()

        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim pFls As List(Of TypedValue)
        pFls = New List(Of TypedValue)
        pFls.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim pFlt As SelectionFilter
        pFlt = New SelectionFilter(pFls.ToArray)
        Dim pSsR As PromptSelectionResult
        pSsR = ActEdt.GetSelection(pFlt)
        If pSsR.Status <> PromptStatus.OK Then Exit Sub

        Dim pRotD As PromptDoubleOptions
        pRotD = New PromptDoubleOptions(vbCrLf & "DS> Rotation Angle:")
        Dim pRotR As PromptDoubleResult
        pRotR = ActEdt.GetDouble(pRotD)
        If pRotR.Status <> PromptStatus.OK Then Exit Sub
        ' Only an angle of exactly zero is refused. Any other value, including 360, is applied.
        If pRotR.Value.Equals(0.0) Then
            EchoString(ActEdt, "DS> Nothing To Do, Zero Rotation Angle !!!", True)
            Exit Sub
        End If

        Using pT = ActDbs.TransactionManager.StartTransaction

            Dim pEnt As Entity
            Dim pPnt As Point3d
            Dim pMat As Matrix3d
            For Each pOid As ObjectId In pSsR.Value.GetObjectIds
                pEnt = pOid.GetObject(OpenMode.ForWrite)
                ' The pivot is the center of each entity's own extents, so every object turns in
                ' place rather than about one common point.
                pPnt = Center(pEnt.GeometricExtents)
                ' The entered value passes through ToRadians, and the rotation is about the Z
                ' axis. For example, a line from (0,0,0) to (10,0,0) with 90 turns about (5,0,0)
                ' and ends at (5,-5,0) to (5,5,0).
                pMat = Matrix3d.Rotation(ToRadians(pRotR.Value), New Vector3d(0, 0, 1), pPnt)
                pEnt.TransformBy(pMat)
            Next

            pT.Commit()

        End Using
    End Sub
    '-----------------------------------------------------------------------------------------------'
    Public Sub ScaleMiddle()

        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim pFls As List(Of TypedValue)
        pFls = New List(Of TypedValue)
        pFls.Add(New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim pFlt As SelectionFilter
        pFlt = New SelectionFilter(pFls.ToArray)
        Dim pSsR As PromptSelectionResult
        pSsR = ActEdt.GetSelection(pFlt)
        If pSsR.Status <> PromptStatus.OK Then Exit Sub

        Dim pSclD As PromptDoubleOptions
        pSclD = New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
        Dim pSclR As PromptDoubleResult
        pSclR = ActEdt.GetDouble(pSclD)
        If pSclR.Status <> PromptStatus.OK Then Exit Sub
        ' Only a factor of exactly one is refused. Every other value is passed on to the scaling
        ' matrix.
        If pSclR.Value.Equals(1.0) Then
            EchoString(ActEdt, "DS> Nothing To Do, Scale Factor One !!!", True)
            Exit Sub
        End If

        Using pT = ActDbs.TransactionManager.StartTransaction

            Dim pEnt As Entity
            Dim pPnt As Point3d
            Dim pMat As Matrix3d
            For Each pOid As ObjectId In pSsR.Value.GetObjectIds
                pEnt = pOid.GetObject(OpenMode.ForWrite)
                ' The base point is the center of each entity's own extents. For example, a line
                ' from (0,0,0) to (10,0,0) scaled by 2 about (5,0,0) becomes (-5,0,0) to (15,0,0).
                pPnt = Center(pEnt.GeometricExtents)
                pMat = Matrix3d.Scaling(pSclR.Value, pPnt)
                pEnt.TransformBy(pMat)
            Next

            pT.Commit()

        End Using
    End Sub
    '-----------------------------------------------------------------------------------------------'
End Module
