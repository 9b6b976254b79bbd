' Paper-space layout utilities for the active drawing. One command removes every layout except the
' current one. Two commands build new layouts by copying a layout the user chooses and adding a
' viewport framed on either selected polylines or named views. A fourth restores a named view
' through the command line. Each command clears command help, reads the database in a short
' transaction, passes lists to GenSelectMod.SelectItem for the user's choice, then writes in a
' second transaction and regenerates. CTAB is switched to each new layout before its viewport is
' appended through SupExtEditor.PapSpc.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.EditorInput

Imports System.Collections.Generic
Imports System.Linq

Module LyoCmdUtils

    ''' <summary>
    ''' Deletes every paper-space layout except the current one, and only when TILEMODE is 0; in
    ''' model space it only echoes a message. Names are gathered first and deleted afterwards, so
    ''' the layout dictionary is not changed while it is being enumerated.
    ''' </summary>
    Public Sub DeleteAll()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        '
        If Application.GetSystemVariable("TILEMODE") = 0 Then
            '
            Dim LayList As New List _
                (Of String)
            '
            Using Trs As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                '
                Dim LayDic As DBDictionary = _
                    CType(SupExtDatabase.ActDbs().LayoutDictionaryId.GetObject( _
                          OpenMode.ForRead), DBDictionary)
                '
                Dim dicEnt As DictionaryEntry
                '
                For Each dicEnt In LayDic
                    Dim Layout As Layout = _
                        CType(Trs.GetObject(CType(dicEnt.Value, ObjectId), OpenMode.ForRead), Layout)
                    ' The comparison ignores case, so the model layout is skipped whatever its
                    ' casing.
                    If Layout.LayoutName.ToUpper() <> "MODEL" Then
                        LayList.Add(Layout.LayoutName)
                    End If
                Next
                '
                Using LayMgr As LayoutManager = LayoutManager.Current
                    ' The current layout is taken out of the list so it survives; if it is the
                    ' only paper layout, the loop below deletes nothing.
                    LayList.Remove(LayMgr.CurrentLayout)
                    For Each lay As String In LayList
                        LayMgr.DeleteLayout(lay)
                    Next
                End Using
                '
                Trs.Commit()
            End Using
            '
            SupExtEditor.ActEdt().Regen()
            '
            MsgBox("All layouts except the current one have" & vbCrLf _
                 & "been removed.  Use the Undo command" & vbCrLf _
                 & "to restore the previous state.")
        Else
            '
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "This function is designed for use in Paper Space.", True)
        End If
        '
    End Sub

    ''' <summary>
    ''' For each selected lightweight polyline, copies a chosen source layout into a new layout
    ''' named from the polyline's ObjectId string. It then adds a viewport that frames the
    ''' polyline's extents. A polyline whose name already matches an existing layout is skipped.
    ''' </summary>
    Public Sub RectConvert()
        '
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        '
        Dim FilLst As New List(Of TypedValue)
        ' The filter limits the selection to LWPOLYLINE entities, which is why each id can later
        ' be cast to Polyline.
        FilLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        Dim selFil As New SelectionFilter(FilLst.ToArray())
        Dim selRes As PromptSelectionResult
        selRes = SupExtEditor.ActEdt().GetSelection(selFil)
        '
        If selRes.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim SrcLay As String = ""
        Dim LayPer As New List(Of String)
        '
        Using Trs As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

            '
            LayPer = _
                SupExtDatabase.LayoutList(SupExtDatabase.ActDbs())
            '
            LayPer.Remove("Model")
            ' An invalid result, such as a cancelled choice, skips all layout creation. The
            ' removal of Model just above is case-sensitive.
            SrcLay = GenSelectMod.SelectItem("Layout Source", LayPer, False)
            Trs.Commit()
            '
        End Using
        '
        If SupExtStrings.IsValid(SrcLay) Then
            '
            Using Trs As Transaction = _
                    SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                '
                Dim polE3d As Extents3d
                '
                For Each PoId As ObjectId In selRes.Value.GetObjectIds()
                    '
                    Dim pol As Polyline = _
                       CType(PoId.GetObject(OpenMode.ForRead), Polyline)
                    polE3d = pol.GeometricExtents
                    '
                    Dim LayArc As String = SupExtObjectId.AsString(PoId)
                    ' LayPer holds the names read before this loop; layouts created inside the
                    ' loop are not added to it.
                    If Not LayPer.Contains(LayArc) Then
                        '
                        Call LayoutManager.Current.CopyLayout(SrcLay, LayArc)
                        '
                        Dim LayRef As Layout = _
                            CType(LayoutManager.Current.GetLayoutId(LayArc).GetObject(OpenMode.ForWrite), Layout)
                        '
                        Application.SetSystemVariable("CTAB", LayArc)
                        '
                        Using VptLay As New Viewport
                            '
                            VptLay.SetDatabaseDefaults()
                            ' The viewport is centred on the layout limits and sized to 90% of the
                            ' limits' maximum corner. For example, limits reaching (420,297) give
                            ' a viewport 378 wide and 267.3 high.
                            VptLay.CenterPoint = SupExtPoint2d.To3D(SupExtExtents2d.Center(LayRef.Limits))
                            VptLay.Width = LayRef.Limits.MaxPoint.X * 0.9
                            VptLay.Height = LayRef.Limits.MaxPoint.Y * 0.9
                            ' The viewport is appended and registered with the transaction before
                            ' its view settings and On are assigned.
                            SupExtEditor.PapSpc().AppendEntity(VptLay)
                            Trs.AddNewlyCreatedDBObject(VptLay, True)
                            ' The model view is centred on the polyline, and its height equals the
                            ' extents height. Extents from (100,50) to (300,200) give a view
                            ' centre of (200,125) and a view height of 150.
                            VptLay.ViewCenter = SupExtPoint3d.To2D(SupExtExtents3d.Center(polE3d))
                            VptLay.ViewHeight = SupExtExtents3d.Height(polE3d)
                            VptLay.On = True
                        End Using
                    End If
                Next
                Trs.Commit()
            End Using
            ' Regenerates so the new layouts and viewports are displayed after the commit.
            SupExtEditor.ActEdt().Regen()
        End If
        '
    End Sub

    ''' <summary>
    ''' Makes one layout per selected named view by copying a chosen source layout. It adds a
    ''' viewport that reproduces the view's centre, target, direction and height. A view whose name
    ''' already matches a layout, ignoring case, is skipped.
    ''' </summary>
    Public Sub ViewConvert()
        '
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        '
        Dim VieLis As New Dictionary(Of String, String)
        Dim VieArr As Dictionary(Of String, String)
        Dim SelVie, SelLay As String
        ' Maps layout names to their ObjectId strings. The case-insensitive comparer makes the
        ' later ContainsKey test ignore case.
        VieArr = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        '
        Using Trs As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            '
            Dim BltTbl As BlockTable
            Dim VieTbl As ViewTable
            Dim BltTbrId As ObjectId = SupExtDatabase.ActDbs().ViewTableId
            '
            VieTbl = CType(BltTbrId.GetObject(OpenMode.ForRead), ViewTable)
            '
            For Each VieTblRecId As ObjectId In VieTbl
                '
                Dim VieTblRec As ViewTableRecord = _
                    CType(VieTblRecId.GetObject(OpenMode.ForRead), ViewTableRecord)
                ' Maps each view name to its category for the selection list; Add throws on a
                ' repeated name.
                VieLis.Add(VieTblRec.Name, VieTblRec.CategoryName)
            Next
            '
            BltTbrId = SupExtDatabase.ActDbs().BlockTableId
            '
            BltTbl = CType(BltTbrId.GetObject(OpenMode.ForRead), BlockTable)
            '
            For Each BltTblRecId As ObjectId In BltTbl
                '
                Dim BltTblRec As BlockTableRecord = _
                    CType(BltTblRecId.GetObject(OpenMode.ForRead), BlockTableRecord)
                '
                If BltTblRec.IsLayout Then
                    '
                    Dim Layout As Layout = _
                        CType(BltTblRec.LayoutId.GetObject(OpenMode.ForRead), Layout)
                    '
                    If Layout.LayoutName <> "Model" Then
                        '
                        VieArr.Add(Layout.LayoutName, SupExtObjectId.AsString(Layout.ObjectId))
                        '
                    End If
                End If
            Next
                Trs.Commit()
        End Using
        '
        If VieLis.Count > 0 Then
            '
            SelLay = GenSelectMod.SelectItem("Layout Source", VieArr, False)
            '
            If SupExtStrings.IsValid(SelLay) Then
                '
                SelVie = GenSelectMod.SelectItem("Select Views", VieLis, True)
                If SupExtStrings.IsValid(SelVie) Then
                    ' The multi-select result comes back as one string joined by the broken-bar
                    ' character, so A¦B yields the two names A and B.
                    Dim VieSel As List(Of String) = New List(Of String)(SelVie.Split("¦"c))
                    '
                    Using Trs As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                        '
                        For Each LayArc As String In VieSel
                            ' This test ignores case, as the view lookup below does.
                            If Not VieArr.ContainsKey(LayArc) Then
                                '
                                Call LayoutManager.Current.CopyLayout(SelLay, LayArc)
                                '
                                Dim LayRef As Layout = _
                                    CType(LayoutManager.Current.GetLayoutId(LayArc).GetObject(OpenMode.ForWrite), Layout)
                                '
                                Application.SetSystemVariable("CTAB", LayArc)
                                '
                                Dim VieTbl As ViewTable
                                Dim BltTbrId As ObjectId = SupExtDatabase.ActDbs().ViewTableId
                                '
                                VieTbl = CType(BltTbrId.GetObject(OpenMode.ForRead), ViewTable)
                                '
                                For Each VieTblRecId As ObjectId In VieTbl
                                    '
                                    Using VieTblRec As ViewTableRecord = _
                                        CType(VieTblRecId.GetObject(OpenMode.ForRead), ViewTableRecord)
                                        '
                                        If VieTblRec.Name.ToUpper() = LayArc.ToUpper() Then
                                            '
                                            Using VptLay As New Viewport
                                                '
                                                VptLay.SetDatabaseDefaults()
                                                VptLay.CenterPoint = SupExtPoint2d.To3D(SupExtExtents2d.Center(LayRef.Limits))
                                                VptLay.Width = LayRef.Limits.MaxPoint.X * 0.9
                                                VptLay.Height = LayRef.Limits.MaxPoint.Y * 0.9
                                                SupExtEditor.PapSpc().AppendEntity(VptLay)
                                                Trs.AddNewlyCreatedDBObject(VptLay, True)
                                                ' Copying the saved centre, target, direction and
                                                ' height reproduces the named view inside the new
                                                ' viewport.
                                                VptLay.ViewCenter = VieTblRec.CenterPoint
                                                VptLay.ViewTarget = VieTblRec.Target
                                                VptLay.ViewDirection = VieTblRec.ViewDirection
                                                VptLay.ViewHeight = VieTblRec.Height
                                                VptLay.On = True
                                                ' Exit For stops at the first view whose name
                                                ' matches, ignoring case, so at most one viewport is
                                                ' added to each layout.
                                                Exit For
                                            End Using
                                        End If
                                    End Using
                                Next
                            End If
                        Next
                        ' All copied layouts and their viewports are committed together after the
                        ' loop.
                        Trs.Commit()
                    End Using
                    SupExtEditor.ActEdt().Regen()
                    '
                End If
            End If
        Else
            '
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Views Defined !!!", True)
            '
        End If
        '
    End Sub

    ''' <summary>
    ''' Lists the named views, lets the user pick one, and restores it through the VIEW command's
    ''' Restore option.
    ''' </summary>
    Public Sub ViewSelect()
        '
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        '
        Dim VieLis As New Dictionary(Of String, String)
        '
        Using Trs As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            '
            Dim VieTbl As ViewTable
            Dim BltTbrId As ObjectId = SupExtDatabase.ActDbs().ViewTableId
            '
            VieTbl = CType(BltTbrId.GetObject(OpenMode.ForRead), ViewTable)
            '
            For Each VieTblRecId As ObjectId In VieTbl
                '
                Dim VieTblRec As ViewTableRecord = _
                    CType(VieTblRecId.GetObject(OpenMode.ForRead), ViewTableRecord)
                ' Maps view name to category, as in ViewConvert; a repeated name would make Add
                ' throw.
                VieLis.Add(VieTblRec.Name, VieTblRec.CategoryName)
            Next
            Trs.Commit()
        End Using
        '
        If VieLis.Count > 0 Then
            '
            Dim SelVie As String
            ' Only a single view may be picked here, because the multi-select flag is False.
            SelVie = GenSelectMod.SelectItem("Select View", VieLis, False)
            If SupExtStrings.IsValid(SelVie) Then
                '
                Application.SetSystemVariable("CMDECHO", 0)
                ' The command name and its answers are passed as string-typed values. The leading
                ' underscore keeps the English command and option names working in localized
                ' AutoCAD.
                Using rb As New ResultBuffer()
                    rb.Add(New TypedValue(5005, "_VIEW"))
                    rb.Add(New TypedValue(5005, "_R"))
                    rb.Add(New TypedValue(5005, SelVie))
                    SupExtEditor.RunCommand(rb)
                End Using
                ' CMDECHO is set back to 1, not to whatever value it held before the command ran.
                Application.SetSystemVariable("CMDECHO", 1)
                '
            End If
        Else
            '
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Views Defined !!!", True)
            '
        End If
        '
    End Sub

End Module
