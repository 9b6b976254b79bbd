' Merges a set of selected text styles into one target text style in the active drawing. The
' form's Load handler fills the target and source lists from the drawing's text style table and
' restores the purge option from the registry. The Accept handler then does all of its work in one
' transaction. It unlocks locked layers, repoints every reference to a source style at the target,
' relocks those layers, and can purge the source styles. Closing the form saves the purge option,
' and the help button opens help under the same key.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime

Public Class AnnStyleMerge
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' CHECK THAT TARGET NOT INCLUDED IN SOURCE STYLES

        Dim ObjPrp As String = "TextStyle"
        ' Picking the same style as both source and target is refused here, before any transaction
        ' starts. For example, with "Notes" selected in the source list and typed as the target,
        ' only the warning shows.
        If Not SrcLst.SelectedItems.Contains(TarLst.Text) Then

            ' SET UP DATABASE AND TRANSACTION

            Dim CurDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim CurDwg As Database = CurDoc.Database
            Using Trn As Transaction = CurDwg.TransactionManager.StartTransaction

                ' UPGRADE AND UNLOCK LOCKED LAYERS, SAVE LAYER NAMES
                Dim LckLyr As New List(Of String)
                ' Locked layers are unlocked so that entities on them can later be opened for
                ' write. Xref-dependent layers are skipped, and the unlocked names are kept so
                ' they can be relocked below.
                Using Lyrs As LayerTable = CurDwg.LayerTableId.GetObject(OpenMode.ForRead)
                    For Each LyrIdx As ObjectId In Lyrs
                        Dim Lyr As LayerTableRecord = Trn.GetObject(LyrIdx, OpenMode.ForRead)
                        If Not Lyr.IsDependent AndAlso Lyr.IsLocked Then
                            LckLyr.Add(Lyr.Name)
                            Lyr.UpgradeOpen()
                            Lyr.IsLocked = False
                        End If
                    Next
                End Using

                ' GET SOURCE AND TARGET STYLES
                Dim SrcLyr As New ObjectIdCollection
                Dim TarLyr As ObjectId = ObjectId.Null
                Using Stys As TextStyleTable = CurDwg.TextStyleTableId.GetObject(OpenMode.ForRead, False)
                    ' Selected names are resolved through the table's name indexer into ObjectIds,
                    ' so later matches compare ids, not names.
                    For Each Str As String In SrcLst.SelectedItems
                        Dim Sty As TextStyleTableRecord = Trn.GetObject(Stys(Str), OpenMode.ForRead)
                        SrcLyr.Add(Sty.ObjectId)
                    Next
                    ' Leaving here disposes the transaction without a commit, which aborts it, so
                    ' the layer unlocks made above are rolled back as well.
                    If Not Stys.Has(TarLst.Text) Then
                        MsgBox("Select a Target Style", vbExclamation + vbOKOnly, Me.Text)
                        Exit Sub
                    End If
                    Dim Dim0 As TextStyleTableRecord = Trn.GetObject(Stys(TarLst.Text), OpenMode.ForRead)
                    TarLyr = Dim0.ObjectId
                End Using

                ' UPDATE DIMSTYLE TEXT STYLES

                Using Dims As DimStyleTable = Trn.GetObject(CurDwg.DimStyleTableId, OpenMode.ForRead, False)
                    For Each Dimn As ObjectId In Dims
                        Using Dim1 As DimStyleTableRecord = Trn.GetObject(Dimn, OpenMode.ForWrite)
                            ' Only non-dependent dimension styles are changed, and only those
                            ' whose dimension text style is one of the sources.
                            If Not Dim1.IsDependent AndAlso SrcLyr.Contains(Dim1.Dimtxsty) Then
                                Dim1.Dimtxsty = TarLyr
                            End If
                        End Using
                    Next
                End Using

                ' UPDATE TABLE STYLES

                Using TabStys As DBDictionary = Trn.GetObject(CurDwg.TableStyleDictionaryId, OpenMode.ForRead, False)
                    For Each TabdctEnt As DBDictionaryEntry In TabStys
                        Using TabStyEnt As TableStyle = Trn.GetObject(TabStys(TabdctEnt.Key), OpenMode.ForWrite)
                            ' Each of the four row types holds its own text style, so each one is
                            ' checked and replaced separately.
                            If SrcLyr.Contains(TabStyEnt.TextStyle(RowType.TitleRow)) Then
                                TabStyEnt.SetTextStyle(TarLyr, RowType.TitleRow)
                            End If
                            If SrcLyr.Contains(TabStyEnt.TextStyle(RowType.HeaderRow)) Then
                                TabStyEnt.SetTextStyle(TarLyr, RowType.HeaderRow)
                            End If
                            If SrcLyr.Contains(TabStyEnt.TextStyle(RowType.DataRow)) Then
                                TabStyEnt.SetTextStyle(TarLyr, RowType.DataRow)
                            End If
                            If SrcLyr.Contains(TabStyEnt.TextStyle(RowType.UnknownRow)) Then
                                TabStyEnt.SetTextStyle(TarLyr, RowType.UnknownRow)
                            End If
                        End Using
                    Next
                End Using

                ' SET TEXTSTYLE

                If SrcLyr.Contains(CurDwg.Textstyle) Then
                    CurDwg.Textstyle = TarLyr
                End If
                ' DIMTXSTY returns a style name rather than an id, so it is matched against the
                ' selected names and set by the target's name.
                If SrcLst.SelectedItems.Contains(Application.GetSystemVariable("DIMTXSTY").ToString) Then
                    Application.SetSystemVariable("DIMTXSTY", TarLst.Text)
                End If

                ' UPDATE ENTITIES

                Dim AnoEntTyp As New List(Of String)({"AttributeDefinition", "DBText",
                                                      "FeatureControlFrame", "MLeader", "MText"})
                ' Every block table record is walked, including model space, paper space layouts
                ' and block definitions, so text inside block definitions is updated too.
                Dim BlkTab As BlockTable = Trn.GetObject(CurDwg.BlockTableId, OpenMode.ForRead, False)
                For Each BlkIdx As ObjectId In BlkTab
                    Dim Bdr As BlockTableRecord = Trn.GetObject(BlkIdx, OpenMode.ForRead, False)
                    For Each EntIdx As ObjectId In Bdr
                        Using Ent As Entity = Trn.GetObject(EntIdx, OpenMode.ForWrite, False)
                            ' Dispatch uses the runtime class name as a string, so a type only
                            ' matches when its name equals a case label exactly.
                            Select Case Ent.GetType.Name

                                ' UPDATE ENTITIES WITH ATTRIBUTES

                                Case "BlockReference"

                                    Dim BrfEnt As BlockReference = Ent
                                    Dim AtrCol As AttributeCollection = BrfEnt.AttributeCollection
                                    For Each ColIdx As ObjectId In AtrCol
                                        ' Attribute references belong to the block reference
                                        ' rather than the block record, so they are reached
                                        ' through its attribute collection and opened here for
                                        ' write.
                                        Dim AtrEnt As AttributeReference = ColIdx.GetObject(OpenMode.ForWrite)
                                        Dim SrcCmp As ObjectId = AtrEnt.TextStyleId
                                        If SrcLyr.Contains(SrcCmp) Then
                                            AtrEnt.TextStyleId = TarLyr
                                        End If
                                    Next

                                    ' UPDATE FEATURE CONTROL FRAMES

                                Case "FeatureControlFrame"

                                    Using FcfEnt As FeatureControlFrame = Ent
                                        If SrcLyr.Contains(FcfEnt.Dimtxsty) Then
                                            FcfEnt.Dimtxsty = TarLyr
                                        End If
                                    End Using

                                    ' UPDATE TABLES

                                Case "Table"

                                    Using TabEnt As Table = Ent
                                        ' Every cell is visited by row and column index, and only
                                        ' cells whose style id is a source are repointed.
                                        For tblRw As Long = 0 To TabEnt.Rows.Count - 1
                                            For TblCol As Long = 0 To TabEnt.Columns.Count - 1
                                                If TabEnt.Cells(tblRw, TblCol).TextStyleId IsNot Nothing Then
                                                    If SrcLyr.Contains(TabEnt.Cells(tblRw, TblCol).TextStyleId) Then
                                                        TabEnt.Cells(tblRw, TblCol).TextStyleId = TarLyr
                                                    End If
                                                End If
                                            Next
                                        Next
                                    End Using

                                    ' UPDATE REMAINING ENTITIES

                                Case Else

                                    ' The remaining listed types are handled by late binding,
                                    ' reading and writing the property named in ObjPrp, so they
                                    ' need no per-type casts.
                                    If AnoEntTyp.Contains(Ent.GetType.Name) Then
                                        Dim SrcCmp As ObjectId = CallByName(Ent, ObjPrp, CallType.Get)
                                        If SrcLyr.Contains(SrcCmp) Then
                                            CallByName(Ent, ObjPrp, CallType.Set, TarLyr)
                                        End If
                                    End If

                            End Select

                        End Using
                    Next
                Next

                ' RESTORE LOCKED LAYERS

                If LckLyr.Count > 0 Then
                    ' The layer table is opened again for each saved name, and each layer that was
                    ' unlocked above is locked again before the purge and the commit.
                    For Each Lyr As String In LckLyr
                        Using Lyrs As LayerTable = CurDwg.LayerTableId.GetObject(OpenMode.ForRead)
                            Dim Lyr1 As LayerTableRecord = Trn.GetObject(Lyrs(Lyr), OpenMode.ForWrite)
                            Lyr1.IsLocked = True
                        End Using
                    Next
                End If

                ' PURGE SOURCE STYLES IF SELECTED

                If PurSty.Checked Then
                    ' Database.Purge removes from the collection any ids that are still
                    ' referenced, so only unreferenced source styles are left to erase.
                    CurDwg.Purge(SrcLyr)
                    For Each SrcEnt As ObjectId In SrcLyr
                        Dim Styl As TextStyleTableRecord = Trn.GetObject(SrcEnt, OpenMode.ForWrite)
                        ' Each erased style's name is taken out of the selection, so the names
                        ' left selected afterwards are exactly the ones that could not be purged.
                        SrcLst.SelectedItems.Remove(Styl.Name)
                        Styl.Erase()
                    Next
                    If SrcLst.SelectedItems.Count > 0 Then
                        Dim EntStr As String = "Unable to purge these styles:" & vbCrLf
                        For Each Str As String In SrcLst.SelectedItems
                            EntStr &= vbCrLf & Str
                        Next
                        MsgBox(EntStr, vbInformation, Me.Text)
                    End If
                End If

                ' None of the changes above take effect in the drawing until this commit.
                Trn.Commit()
            End Using

            ' CLOSE FORM

            Me.Close()
        Else
            MsgBox("Target Style Included in Source List", vbExclamation + vbOKOnly, Me.Text)
        End If

    End Sub

    ' CANCEL AND CLOSE

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' This one key names both the registry subkey for saved settings and the help topic.
    ''' </summary>
    Private ObjKey As String = "AnnStyMrg"

    ' SAVE FORM SETTINGS ON CLOSING

    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The purge checkbox state is saved each time the form closes, whether it was accepted or
        ' cancelled.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PurSty", PurSty.Checked)
    End Sub

    ' LOAD FORM SETTINGS AND POPULATE SOURCE/TARGET STYLE LIST

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' If no value has been saved yet, purging defaults to on.
        PurSty.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PurSty", True))

        Dim CurDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim CurDwg As Database = CurDoc.Database
        Using Trn As Transaction = CurDwg.TransactionManager.StartTransaction

            Using Stys As TextStyleTable = CurDwg.TextStyleTableId.GetObject(OpenMode.ForRead, False)
                For Each StyIdx As ObjectId In Stys
                    Using Sty As TextStyleTableRecord = Trn.GetObject(StyIdx, OpenMode.ForRead)
                        ' Erased styles, shape-file styles and xref-dependent styles are left out
                        ' of both lists.
                        If Not Sty.IsErased AndAlso Not Sty.IsShapeFile AndAlso Not Sty.IsDependent Then
                            TarLst.Items.Add(Sty.Name)
                            ' STANDARD, matched case-insensitively, can be chosen as a target but
                            ' never as a source to merge away.
                            If Sty.Name.ToUpper <> "STANDARD" Then
                                SrcLst.Items.Add(Sty.Name)
                            End If
                        End If
                    End Using
                Next
            End Using
        End Using
    End Sub

    ' HELP

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Help is shown for the active editor under this form's key.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
End Class
