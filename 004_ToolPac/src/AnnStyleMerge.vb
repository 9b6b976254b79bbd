' Merges text styles in the active drawing: the user picks one or more source styles and one
' target style, and accepting repoints every reference to a source at the target, then can erase
' the sources. References are changed in dimension styles, table styles, the current text style,
' DIMTXSTY and the entities of every block. Load fills both lists from the text style table and
' restores the purge checkbox from the registry; FormClosing saves it back. Accept does all its
' work in one transaction that is committed only at the end, so an early exit leaves the drawing
' unchanged.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class AnnStyleMerge
    ''' <summary>
    ''' Key used both for this form's registry values and for its help topic.
    ''' </summary>
    Private ObjKey As String = "AnnStyMrg"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Entity text style property name used with CallByName further down: "TextStyle" when the
        ' AutoCAD major version is 17, "TextStyleId" otherwise.
        Dim PrpNam As String = CStr(IIf(Autodesk.AutoCAD.ApplicationServices.Core.Application.Version.Major = 17, "TextStyle", "TextStyleId"))

        'Trap invalid entry operations
        If SrcLst.SelectedItems.Contains(TarLst.Text) Then
            MsgBox("Target Style Included in Source List", vbOKOnly + vbExclamation, Text)
            Exit Sub
        End If

        'Iterate through Layers and unlock locked ones
        Dim LckLayers As New List(Of String)
        With DocumentManager.MdiActiveDocument.Database
            Using Trans = .TransactionManager.StartTransaction
                Using LayTab = CType(.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                    For Each objId As ObjectId In LayTab
                        With CType(Trans.GetObject(objId, OpenMode.ForRead), LayerTableRecord)
                            ' Xref-dependent layers are skipped. Names are recorded so that only
                            ' layers unlocked here are relocked later, letting entities on locked
                            ' layers be opened for write.
                            If Not .IsDependent AndAlso .IsLocked Then
                                LckLayers.Add(.Name)
                                .UpgradeOpen()
                                .IsLocked = False
                            End If
                        End With
                    Next
                End Using

                ' ObjectIds of the source styles, used both to test references and as the set
                ' handed to Database.Purge.
                Dim Purge As New ObjectIdCollection
                Dim TarSty As ObjectId = ObjectId.Null

                Using StyTab = CType(.TextStyleTableId.GetObject(OpenMode.ForRead, False), TextStyleTable)
                    ' This check runs after the layers are unlocked, but Exit Sub disposes the
                    ' transaction without Commit, which aborts those unlocks.
                    If TarLst.Text = "" OrElse Not StyTab.Has(TarLst.Text) Then
                        MsgBox("Target Style Not Found", vbOKOnly + vbExclamation, Text)
                        Exit Sub
                    End If
                    For Each Sel As String In SrcLst.SelectedItems
                        ' StyTab.Item throws for a name not in the table; the names come from the
                        ' lists filled in Load.
                        With CType(Trans.GetObject(StyTab.Item(Sel), OpenMode.ForRead), TextStyleTableRecord)
                            Purge.Add(.ObjectId)
                        End With
                    Next
                    TarSty = CType(Trans.GetObject(StyTab.Item(TarLst.Text), OpenMode.ForRead), TextStyleTableRecord).ObjectId
                End Using

                'Iterate through DimStyles
                Using DimTab = CType(Trans.GetObject(.DimStyleTableId, OpenMode.ForRead, False), DimStyleTable)
                    For Each DimSty As ObjectId In DimTab
                        Using DimRec = CType(Trans.GetObject(DimSty, OpenMode.ForWrite), DimStyleTableRecord)
                            ' Dependent dimension styles are left untouched even if they use a
                            ' source style.
                            If Not DimRec.IsDependent AndAlso Purge.Contains(DimRec.Dimtxsty) Then
                                DimRec.Dimtxsty = TarSty
                            End If
                        End Using
                    Next
                End Using

                'Iterate through TableStyles
                Using TabTab = CType(Trans.GetObject(.TableStyleDictionaryId, OpenMode.ForRead, False), DBDictionary)
                    With TabTab
                        For Each DicEnt As DBDictionaryEntry In TabTab
                            Using TabRec = CType(Trans.GetObject(CType(TabTab.Item(DicEnt.Key), ObjectId), OpenMode.ForWrite), TableStyle)
                                ' Each row type is tested on its own; for example, a header row
                                ' using a source style and a data row using the target results in
                                ' only the header row being changed.
                                If Purge.Contains(TabRec.TextStyle(RowType.DataRow)) Then TabRec.SetTextStyle(TarSty, RowType.DataRow)
                                If Purge.Contains(TabRec.TextStyle(RowType.HeaderRow)) Then TabRec.SetTextStyle(TarSty, RowType.HeaderRow)
                                If Purge.Contains(TabRec.TextStyle(RowType.TitleRow)) Then TabRec.SetTextStyle(TarSty, RowType.TitleRow)
                                If Purge.Contains(TabRec.TextStyle(RowType.[Unknown])) Then TabRec.SetTextStyle(TarSty, RowType.[Unknown])
                            End Using
                        Next
                    End With
                End Using

                'Check current text style and dimension text style
                If Purge.Contains(.Textstyle) Then .Textstyle = TarSty
                ' Compared by style name, not ObjectId, and the target is also set by name.
                If SrcLst.SelectedItems.Contains(GetSystemVariable("DIMTXSTY").ToString) Then SetSystemVariable("DIMTXSTY", TarLst.Text)

                'Iterate though Blocks
                Dim ChgLst As New List(Of String)({"AttributeDefinition", "DBText", "FeatureControlFrame",
                                                   "MLeader", "MText"})
                ' Block table records include the model and paper space layouts, so this visits
                ' every entity in the drawing, not only block definitions.
                Dim BlkTable = CType(Trans.GetObject(.BlockTableId, OpenMode.ForRead, False), BlockTable)
                For Each ID1 As ObjectId In BlkTable
                    Dim BlkRec = CType(Trans.GetObject(ID1, OpenMode.ForRead, False), BlockTableRecord)
                    For Each ID2 As ObjectId In BlkRec
                        Using Ent = CType(Trans.GetObject(ID2, OpenMode.ForWrite, False), Entity)
                            ' Dispatch is on the runtime type name string, so a subclass with
                            ' another name matches none of the named cases and goes to Case Else.
                            Select Case Ent.GetType.Name
                                Case "BlockReference"
                                    ' Attribute references belong to the block reference rather
                                    ' than the block record, so they are reached only through this
                                    ' collection.
                                    For Each Attref In CType(Ent, BlockReference).AttributeCollection
                                        With CType(CType(Attref, ObjectId).GetObject(OpenMode.ForWrite), AttributeReference)
                                            If Purge.Contains(.TextStyleId) Then .TextStyleId = TarSty
                                        End With
                                    Next
                                ' Feature control frames hold their text style in Dimtxsty.
                                Case "FeatureControlFrame"
                                    Using Fcf = CType(Ent, FeatureControlFrame)
                                        If Purge.Contains(Fcf.Dimtxsty) Then Fcf.Dimtxsty = TarSty
                                    End Using
                                Case "Table"
                                    Using Tbl = CType(Ent, Table)
                                        ' Cells whose TextStyleId has no value take their style
                                        ' from the table style, which was remapped above.
                                        For Rx As Long = 0 To Tbl.Rows.Count - 1
                                            For Cx As Long = 0 To Tbl.Columns.Count - 1
                                                If Tbl.Cells(CInt(Rx), CInt(Cx)).TextStyleId.HasValue Then
                                                    If Purge.Contains(Tbl.Cells(CInt(Rx), CInt(Cx)).TextStyleId.Value) Then
                                                        Tbl.Cells(CInt(Rx), CInt(Cx)).TextStyleId = TarSty
                                                    End If
                                                End If
                                            Next
                                        Next
                                    End Using
                                Case Else
                                    If ChgLst.Contains(Ent.GetType.Name) Then
                                        ' Late-bound read of the style property named by PrpNam,
                                        ' so the same code serves both property names.
                                        Dim CurSty As ObjectId = CType(CallByName(Ent, PrpNam, CallType.Get), ObjectId)
                                        If Purge.Contains(CurSty) Then CallByName(Ent, PrpNam, CallType.Set, TarSty)
                                    End If
                            End Select
                        End Using
                    Next
                Next

                'Relock layers
                If LckLayers.Count > 0 Then
                    ' Relocking happens in the same transaction before Commit, so layer lock
                    ' states end up as they started.
                    For Each lay In LckLayers
                        Using RelTab = CType(.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                            CType(Trans.GetObject(RelTab.Item(lay), OpenMode.ForWrite), LayerTableRecord).IsLocked = True
                        End Using
                    Next
                End If

                'Purge source styles
                If PurSty.Checked Then
                    ' Database.Purge removes from the collection any id that is still referenced,
                    ' so only unreferenced source styles are erased below.
                    .Purge(Purge)
                    For Each ent As ObjectId In Purge
                        With CType(Trans.GetObject(ent, OpenMode.ForWrite), TextStyleTableRecord)
                            ' Deselecting each purged name leaves selected only the styles that
                            ' could not be purged, which are then reported.
                            SrcLst.SelectedItems.Remove(.Name)
                            .Erase()
                        End With
                    Next
                    If SrcLst.SelectedItems.Count > 0 Then
                        Dim PurLst As String = "Unable to purge these styles:" & vbCrLf
                        For Each Rpt As String In SrcLst.SelectedItems
                            PurLst &= vbCrLf & Rpt
                        Next
                        MsgBox(PurLst, vbOKOnly + vbInformation, Text)
                    End If
                End If
                ' Nothing above is saved to the drawing until this commit.
                Trans.Commit()
            End Using
        End With

        ' Closing raises FormClosing, which saves the checkbox state.
        Close()
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PurSty", PurSty.Checked)
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The checkbox defaults to checked when no value has been stored yet.
        PurSty.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PurSty", True), Boolean)
        With DocumentManager.MdiActiveDocument.Database
            Using Trans As Transaction = .TransactionManager.StartTransaction
                Using StyTab = CType(.TextStyleTableId.GetObject(OpenMode.ForRead, False), TextStyleTable)
                    For Each entry As ObjectId In StyTab
                        Using StyRec = CType(Trans.GetObject(entry, OpenMode.ForRead), TextStyleTableRecord)
                            ' Erased, shape-file and xref-dependent styles appear in neither list.
                            If Not StyRec.IsErased AndAlso Not StyRec.IsShapeFile AndAlso
                                Not StyRec.IsDependent Then
                                TarLst.Items.Add(StyRec.Name)
                                ' STANDARD, matched case-insensitively, can be a target but never
                                ' a source.
                                If StyRec.Name.ToUpper <> "STANDARD" Then
                                    SrcLst.Items.Add(StyRec.Name)
                                End If
                            End If
                        End Using
                    Next
                End Using
            End Using
        End With
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Opens help for the active editor under this form's key.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
End Class
