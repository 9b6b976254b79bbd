' Merges text styles in the active drawing: every object that uses one of the source styles chosen
' in the form is moved onto a single target style, and the source styles can then be purged. The
' Load handler fills both lists from the text style table. The Accept handler does the whole merge
' inside one transaction. It first unlocks layers, then repoints dimension styles, table styles,
' the current style settings and every entity in every block table record, then relocks the layers
' and optionally purges. Closing the form saves the purge checkbox to the registry, and loading
' reads it back.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

Public Class AnnStyleMerge
    ''' <summary>
    ''' Used both as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "AnnStyMrg"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' Names the property that the late-bound calls further down read and write: TextStyle when
        ' the host's major version is 17, otherwise TextStyleId.
        Dim StyFld As String = IIf(Application.Version.Major = 17, "TextStyle", "TextStyleId")

        If String.IsNullOrEmpty(TarLst.Text) Then
            MsgBox("No Target Style Selected",
                   MsgBoxStyle.Exclamation, FindForm.Text)
            Exit Sub
        End If

        ' If the target were also a source, it would be repointed onto itself and could then be
        ' erased by the purge step.
        If SrcLst.SelectedItems.Contains(TarLst.Text) Then
            MsgBox("Target Style Included in Source List",
                   MsgBoxStyle.Exclamation, FindForm.Text)
            Exit Sub
        End If

        Dim CADDB As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' Every change below is made in this one transaction. If an exception escapes before
        ' Commit, disposing the transaction aborts it, which also rolls back the temporary layer
        ' unlocking.
        Using CADTrn As Transaction = CADDB.TransactionManager.StartTransaction

            ' Names of layers unlocked here, so they can be relocked after editing. Entities on
            ' locked layers cannot be opened for write, and the block table loop below opens every
            ' entity for write. Dependent (xref) layers are left alone.
            Dim LckLst As New List(Of String)
            Using LayTbl As LayerTable = CADDB.LayerTableId.GetObject(OpenMode.ForRead)
                For Each LayId As ObjectId In LayTbl
                    Dim LayTRG As LayerTableRecord = CADTrn.GetObject(LayId, OpenMode.ForRead)
                    With LayTRG
                        If Not .IsDependent AndAlso .IsLocked Then
                            LckLst.Add(.Name)
                            .UpgradeOpen()
                            .IsLocked = False
                        End If
                    End With
                Next
            End Using

            ' Holds the ObjectIds of the source styles, which every later step compares against.
            ' The style names come from the Load lists, so the table indexer can find them.
            Dim StyIdCol As New ObjectIdCollection
            Dim TarId As ObjectId = ObjectId.Null
            Using TxtTbL As TextStyleTable = CADDB.TextStyleTableId.GetObject(OpenMode.ForRead, False)
                For Each SrcStr As String In SrcLst.SelectedItems
                    Dim SrcSty As TextStyleTableRecord = CADTrn.GetObject(TxtTbL(SrcStr), OpenMode.ForRead)
                    StyIdCol.Add(SrcSty.ObjectId)
                Next

                Dim TarSty As TextStyleTableRecord = CADTrn.GetObject(TxtTbL(TarLst.Text), OpenMode.ForRead)
                TarId = TarSty.ObjectId
            End Using

            Using DirTbl As DimStyleTable = CADTrn.GetObject(CADDB.DimStyleTableId, OpenMode.ForRead, False)
                For Each DirId As ObjectId In DirTbl
                    ' Only non-dependent dimension styles whose dimension text style is a source
                    ' are repointed to the target.
                    Using DirRec As DimStyleTableRecord = CADTrn.GetObject(DirId, OpenMode.ForWrite)
                        With DirRec
                            If Not .IsDependent Then
                                If StyIdCol.Contains(.Dimtxsty) Then
                                    .Dimtxsty = TarId
                                End If
                            End If
                        End With
                    End Using
                Next
            End Using

            Using TblDic As DBDictionary = CADTrn.GetObject(CADDB.TableStyleDictionaryId, OpenMode.ForRead, False)
                ' Each table style keeps a separate text style per row type. Each of the four row
                ' types is checked and replaced on its own.
                For Each TblEry As DBDictionaryEntry In TblDic
                    Using TblRec As TableStyle =
                        CADTrn.GetObject(TblDic(TblEry.Key), OpenMode.ForWrite)
                        With TblRec
                            If StyIdCol.Contains(.TextStyle(RowType.TitleRow)) Then
                                .SetTextStyle(TarId, RowType.TitleRow)
                            End If
                            If StyIdCol.Contains(.TextStyle(RowType.HeaderRow)) Then
                                .SetTextStyle(TarId, RowType.HeaderRow)
                            End If
                            If StyIdCol.Contains(.TextStyle(RowType.DataRow)) Then
                                .SetTextStyle(TarId, RowType.DataRow)
                            End If
                            If StyIdCol.Contains(.TextStyle(RowType.UnknownRow)) Then
                                .SetTextStyle(TarId, RowType.UnknownRow)
                            End If
                        End With
                    End Using
                Next
            End Using

            ' Replaces the drawing's current text style if it is one of the sources.
            If StyIdCol.Contains(CADDB.Textstyle) Then CADDB.Textstyle = TarId

            ' DIMTXSTY is compared and set by style name rather than by ObjectId.
            If SrcLst.SelectedItems.Contains(Application.GetSystemVariable("DIMTXSTY").ToString) Then
                Application.SetSystemVariable("DIMTXSTY", TarLst.Text)
            End If

            ' Type names of entities whose style is reached through the property chosen in StyFld,
            ' using late binding.
            Dim LdrStr As New List(Of String)(
                {"AttributeDefinition", "DBText", "FeatureControlFrame", "MLeader", "MText"})

            Dim BlkTbl As BlockTable = CADTrn.GetObject(CADDB.BlockTableId, OpenMode.ForRead, False)
            ' Walks every block table record, including model space, paper space layouts and block
            ' definitions. This means attribute definitions and text inside block definitions are
            ' repointed as well.
            For Each BtrId As ObjectId In BlkTbl
                Dim BlkTRG As BlockTableRecord = CADTrn.GetObject(BtrId, OpenMode.ForRead, False)

                For Each EntId As ObjectId In BlkTRG

                    Using EntTRG As Entity = CADTrn.GetObject(EntId, OpenMode.ForWrite, False)

                        ' The match is on the exact runtime type name, so a derived class with a
                        ' different name falls into Case Else. There it is only handled if its
                        ' name is in LdrStr.
                        Select Case EntTRG.GetType.Name
                            Case "BlockReference"
                                Dim BleTRG As BlockReference = EntTRG
                                Dim AttCol As AttributeCollection = BleTRG.AttributeCollection
                                For Each AttId As ObjectId In AttCol
                                    ' Attribute references belong to the block reference rather
                                    ' than the block table record, so they are opened separately
                                    ' through the top transaction.
                                    Dim AttRef As AttributeReference = AttId.GetObject(OpenMode.ForWrite)
                                    Dim RefStyId As ObjectId = AttRef.TextStyleId
                                    If StyIdCol.Contains(RefStyId) Then
                                        AttRef.TextStyleId = TarId
                                    End If
                                Next
                            Case "FeatureControlFrame"
                                Using FcfTRG As FeatureControlFrame = CType(EntTRG, FeatureControlFrame)
                                    If StyIdCol.Contains(FcfTRG.Dimtxsty) Then
                                        FcfTRG.Dimtxsty = TarId
                                    End If
                                End Using
                            Case "Table"
                                Using TabTRG As Table = CType(EntTRG, Table)
                                    With TabTRG
                                        ' Every cell is visited by row and column index, and only
                                        ' cells whose text style is a source are changed.
                                        For L_y As Long = 0 To .Rows.Count - 1
                                            For L_x As Long = 0 To .Columns.Count - 1
                                                If .Cells(L_y, L_x).TextStyleId IsNot Nothing Then
                                                    If StyIdCol.Contains(.Cells(L_y, L_x).TextStyleId) Then
                                                        .Cells(L_y, L_x).TextStyleId = TarId
                                                    End If
                                                End If
                                            Next
                                        Next
                                    End With
                                End Using
                            Case Else
                                If LdrStr.Contains(EntTRG.GetType.Name) Then
                                    ' For example, for an MText entity on a host with major
                                    ' version 17, this reads the TextStyle property. On any other
                                    ' version it reads TextStyleId.
                                    Dim StyId As ObjectId = CallByName(EntTRG, StyFld, CallType.Get)
                                    If StyIdCol.Contains(StyId) Then
                                        CallByName(EntTRG, StyFld, CallType.Set, TarId)
                                    End If
                                End If
                        End Select
                    End Using
                Next
            Next

            '*******************************************************************************************************************************
            '*    Reset the original layers to locked.
            If LckLst.Count > 0 Then
                ' Each recorded layer is looked up again by name and relocked before the commit,
                ' so the layer lock states end up as they were.
                For Each Str As String In LckLst
                    Using LayTbl As LayerTable = CADDB.LayerTableId.GetObject(OpenMode.ForRead)
                        Dim LayTRG As LayerTableRecord = CADTrn.GetObject(LayTbl(Str), OpenMode.ForWrite)
                        LayTRG.IsLocked = True
                    End Using
                Next
            End If
            '*******************************************************************************************************************************

            '*******************************************************************************************************************************
            ' Purge the text styles
            If PurSty.Checked Then
                ' Purge removes from StyIdCol any ids that are still referenced, leaving only
                ' styles that can be erased. Each of those is erased, and its name is dropped from
                ' the source selection. Whatever remains selected is therefore the set of styles
                ' that could not be purged.
                CADDB.Purge(StyIdCol)
                For Each StyId As ObjectId In StyIdCol
                    Dim StyRec As TextStyleTableRecord = CADTrn.GetObject(StyId, OpenMode.ForWrite)
                    SrcLst.SelectedItems.Remove(StyRec.Name)
                    StyRec.Erase()
                Next

                ' For example, if three sources were selected and two were purged, one name is
                ' left and it is reported here.
                If SrcLst.SelectedItems.Count > 0 Then
                    Dim UnaPur As String = "Unable to purge these styles:" & vbNewLine
                    For Each Str As String In SrcLst.SelectedItems
                        UnaPur += vbNewLine & Str
                    Next
                    MsgBox(UnaPur, MsgBoxStyle.Information, Me.Text)
                End If
            End If
            '*******************************************************************************************************************************

            CADTrn.Commit()

        End Using

        ' Closing raises FormClosing, which saves the purge checkbox state.
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the checkbox under ToolPac and this form's key, so the next Load restores it.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PurSty", PurSty.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Defaults to purging when no value has been saved yet.
        PurSty.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PurSty", True)

        Dim CADDB As Database = Application.DocumentManager.MdiActiveDocument.Database

        Using CADTrn As Transaction = CADDB.TransactionManager.StartTransaction

            Using TxtTbL As TextStyleTable = CADDB.TextStyleTableId.GetObject(OpenMode.ForRead, False)
                For Each StyId As ObjectId In TxtTbL
                    Using StyRec As TextStyleTableRecord = CADTrn.GetObject(StyId, OpenMode.ForRead)
                        With StyRec
                            ' Erased styles, shape-file styles and xref-dependent styles are never
                            ' offered. STANDARD can be a target but is never listed as a source.
                            ' The comparison is case-insensitive, so STANDARD is never merged away
                            ' or purged.
                            If Not .IsErased AndAlso Not .IsShapeFile AndAlso Not .IsDependent Then
                                TarLst.Items.Add(.Name)
                                If StyRec.Name.ToUpper <> "STANDARD" Then
                                    SrcLst.Items.Add(.Name)
                                End If
                            End If
                        End With
                    End Using
                Next
            End Using
        End Using
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Opens help for this tool in the active editor, keyed by ObjKey.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
