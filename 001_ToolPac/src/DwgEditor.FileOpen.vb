' Loads the chosen drawings into the editor's grids. Each selected file is screened, opened as a
' side database with no document, and its summary properties and the checked entity kinds from its
' layouts are written as rows. DwgCol holds the path of every accepted drawing. Its count at the
' moment a row is written becomes the drawing number that starts every entity key, which lets grid
' rows be traced back to a file and handle. The collection and grids are cleared together before
' loading, which keeps those numbers in step with the PrpGrd rows. Progress and messages go
' through SupExtEditor for the active editor.
Imports System.IO
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports System.Windows.Forms.DataGridView

Partial Public Class DwgEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole load runs inside this handler on the UI thread. The wait cursor and the DoEvents
    ''' calls around the loop let the form repaint before and after the long read.
    ''' </summary>
    Private Sub FilOpn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilOpn.Click

        Using dlg As New OpenFileDialog
        With dlg
            .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            .Title = "Open Files"
            .Multiselect = True 'discrete multiple drawing names only

            ' Cancelling the dialog leaves the drawings and grids already loaded untouched,
            ' because clearing only happens after OK.
            If .ShowDialog = DialogResult.OK Then 'process drawing names

                ' The path list and the grids are emptied together before any file is read, so
                ' drawing numbers restart at 1 and match the new PrpGrd rows. Clearing only one of
                ' them would leave keys pointing at the wrong file.
                Call DwgCol.Clear() 'clear drawings
                Call ClearGrids()

                Me.Cursor = Cursors.WaitCursor 'show waiting cursor
                Call SupGenSystem.DoEvents()

                ' The progress range is the number of chosen names. It is bumped once per name
                ' whether that file loads, is skipped or fails, so the count reaches its end after
                ' the last name.
                Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Loading: ", .FileNames.Length)
                For Each sDwgName In .FileNames

                    ' An empty reason means the file passed every check. The first failing check
                    ' sets the reason, and the checks after it are not evaluated.
                    Dim sSkip As String = ""
                    ' Existence is tested first because reading the attributes of a missing file
                    ' would throw.
                    If Not File.Exists(sDwgName) Then
                        sSkip = "Skipped, Drawing File Missing!"
                    ElseIf File.Exists(Path.ChangeExtension(sDwgName, "dwl")) Then
                        sSkip = "Skipped, Drawing Lock Found!"
                    ElseIf (File.GetAttributes(sDwgName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        sSkip = "Skipped, Drawing is Read Only!"
                    ElseIf SupExtEditor.DwgVersInt(sDwgName) > SupExtEditor.VersionNum(SupExtEditor.ActEdt) Then
                        sSkip = "Skipped, Drawing Version Higher!"
                    End If

                    If sSkip.Length = 0 Then

                        ' The path is added before the read, so DwgCol.Count already equals this
                        ' drawing's 1-based number when its rows are written. For the third
                        ' accepted file, every key below starts with 3|.
                        Call DwgCol.Add(sDwgName) 'collect drawing

                        Try
                        ' The database is built empty and without a document, then filled from
                        ' disk. The Using blocks dispose the transaction and database even when a
                        ' read throws.
                        Using dwgdb As Database = New Database(False, False)
                            ' FileShare.ReadWrite lets the file be read while other processes hold
                            ' it open. The False argument turns off code page conversion, and
                            ' Nothing supplies no password.
                            dwgdb.ReadDwgFile(sDwgName, FileShare.ReadWrite, False, Nothing)

                            Using tr = dwgdb.TransactionManager.StartTransaction

                                ' The property row is added before anything else is written. After
                                ' a later failure, PrpGrd.RowCount therefore equals DwgCol.Count,
                                ' which the handler below uses to tell a partial load from one
                                ' that produced no row.
                                Call PrpGrd.Rows.Add()

                                Dim dictEnt As DictionaryEntry, sCust As String = ""
                                Dim sumbld As DatabaseSummaryInfoBuilder = New DatabaseSummaryInfoBuilder(dwgdb.SummaryInfo)
                                ' Custom properties are joined one per line as key=value. The line
                                ' break is only added once sCust already has text, so two entries
                                ' A=1 and B=2 give exactly two lines with no leading break.
                                For Each dictEnt In sumbld.CustomPropertyTable
                                    sCust &= IIf(SupExtStrings.IsValid(sCust), vbCrLf, "")
                                    sCust &= dictEnt.Key & "=" & dictEnt.Value
                                Next

                                ' Column 0 holds the drawing number, which is the same value used
                                ' as the prefix of every entity key for this file.
                                PrpGrd.Item(0, PrpGrd.RowCount - 1).Value = DwgCol.Count.ToString
                                PrpGrd.Item(1, PrpGrd.RowCount - 1).Value = sumbld.Title
                                PrpGrd.Item(2, PrpGrd.RowCount - 1).Value = sumbld.Subject
                                PrpGrd.Item(3, PrpGrd.RowCount - 1).Value = sumbld.Author
                                PrpGrd.Item(4, PrpGrd.RowCount - 1).Value = sumbld.Keywords
                                PrpGrd.Item(5, PrpGrd.RowCount - 1).Value = sumbld.Comments
                                PrpGrd.Item(6, PrpGrd.RowCount - 1).Value = sumbld.LastSavedBy
                                PrpGrd.Item(7, PrpGrd.RowCount - 1).Value = sumbld.RevisionNumber
                                PrpGrd.Item(8, PrpGrd.RowCount - 1).Value = sumbld.HyperlinkBase
                                PrpGrd.Item(9, PrpGrd.RowCount - 1).Value = sCust

                                ' Every block table record is visited, but only records whose
                                ' upper-cased names start with *MODEL or *PAPER have their
                                ' entities listed. Ordinary block definitions are passed over, so
                                ' entities inside block definitions never get rows of their own.
                                Using bt As BlockTable = tr.GetObject(dwgdb.BlockTableId, OpenMode.ForRead)

                                    For Each id As ObjectId In bt
                                        Dim btr As BlockTableRecord = tr.GetObject(id, OpenMode.ForWrite)

                                        If btr.Name.ToUpper.StartsWith("*MODEL") Or btr.Name.ToUpper.StartsWith("*PAPER") Then

                                            For Each ide As ObjectId In btr
                                                Using ent As Entity = tr.GetObject(ide, OpenMode.ForRead)

                                                    ' Matching on the runtime type name selects exact
                                                    ' classes only. Any type not named in a Case falls
                                                    ' through without adding a row.
                                                    Select Case ent.GetType.Name

                                                        Case "Arc"
                                                            ' Each entity kind is gated by its own toggle.
                                                            ' Entities of an unchecked kind are still opened
                                                            ' while scanning, but no row is added for them.
                                                            If TogArc.Checked Then

                                                                Call ArcGrd.Rows.Add()
                                                                With CType(ent, Arc)
                                                                    ' The key joins the drawing number and the handle
                                                                    ' value with a bar, so drawing 2 with handle value
                                                                    ' 42 gives 2|42. Handles are only unique within one
                                                                    ' database, so the drawing number is what keeps keys
                                                                    ' distinct across files.
                                                                    ArcGrd.Item(0, ArcGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & ent.Handle.Value.ToString
                                                                    ' Point text loses its parentheses, so a center
                                                                    ' shown as (1,2,0) is stored as 1,2,0.
                                                                    ArcGrd.Item(1, ArcGrd.RowCount - 1).Value = .Center.ToString.Replace("(", "").Replace(")", "")
                                                                    ' Angles are held in radians on the entity and pass
                                                                    ' through SupGenConvert.Rad2Deg before display.
                                                                    ArcGrd.Item(2, ArcGrd.RowCount - 1).Value = SupGenConvert.Rad2Deg(.StartAngle).ToString
                                                                    ArcGrd.Item(3, ArcGrd.RowCount - 1).Value = SupGenConvert.Rad2Deg(.EndAngle).ToString
                                                                    ArcGrd.Item(4, ArcGrd.RowCount - 1).Value = .Radius.ToString
                                                                    ArcGrd.Item(5, ArcGrd.RowCount - 1).Value = .ColorIndex.ToString
                                                                    ArcGrd.Item(6, ArcGrd.RowCount - 1).Value = .Layer
                                                                    ArcGrd.Item(7, ArcGrd.RowCount - 1).Value = .Linetype
                                                                End With

                                                            End If

                                                        Case "BlockReference"
                                                            If TogIns.Checked Then

                                                                Call InsGrd.Rows.Add()
                                                                With CType(ent, BlockReference)
                                                                    InsGrd.Item(0, InsGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & ent.Handle.Value.ToString
                                                                    InsGrd.Item(1, InsGrd.RowCount - 1).Value = .Position.ToString.Replace("(", "").Replace(")", "")
                                                                    InsGrd.Item(2, InsGrd.RowCount - 1).Value = SupGenConvert.Rad2Deg(.Rotation).ToString
                                                                    InsGrd.Item(3, InsGrd.RowCount - 1).Value = .ScaleFactors.X.ToString
                                                                    InsGrd.Item(4, InsGrd.RowCount - 1).Value = .ScaleFactors.Y.ToString
                                                                    InsGrd.Item(5, InsGrd.RowCount - 1).Value = .ScaleFactors.Z.ToString
                                                                    ' Attributes are listed one per line as tag=value,
                                                                    ' using the same join as the custom properties, so
                                                                    ' there is no leading line break.
                                                                    If .AttributeCollection.Count > 0 Then
                                                                        Dim sAtr As String = ""
                                                                        For Each atrib As ObjectId In .AttributeCollection
                                                                            ' Each attribute is opened read-only from its own
                                                                            ' ObjectId while the outer transaction is still
                                                                            ' active.
                                                                            With CType(atrib.GetObject(OpenMode.ForRead), AttributeReference)
                                                                                sAtr &= IIf(SupExtStrings.IsValid(sAtr), vbCrLf, "")
                                                                                sAtr &= .Tag & "=" & .TextString
                                                                            End With
                                                                        Next
                                                                        InsGrd.Item(6, InsGrd.RowCount - 1).Value = sAtr
                                                                    Else
                                                                        ' A reference with no attributes gets an empty cell
                                                                        ' shaded light gray, which sets it apart from cells
                                                                        ' holding attribute text.
                                                                        InsGrd.Item(6, InsGrd.RowCount - 1).Value = ""
                                                                        InsGrd.Item(6, InsGrd.RowCount - 1).Style.BackColor = Color.LightGray
                                                                    End If
                                                                    InsGrd.Item(7, InsGrd.RowCount - 1).Value = .ColorIndex.ToString
                                                                    InsGrd.Item(8, InsGrd.RowCount - 1).Value = .Layer
                                                                End With

                                                            End If

                                                        Case "Circle"
                                                            If TogCir.Checked Then

                                                                Call CirGrd.Rows.Add()
                                                                With CType(ent, Circle)
                                                                    CirGrd.Item(0, CirGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & ent.Handle.Value.ToString
                                                                    CirGrd.Item(1, CirGrd.RowCount - 1).Value = .Center.ToString.Replace("(", "").Replace(")", "")
                                                                    CirGrd.Item(2, CirGrd.RowCount - 1).Value = .Radius.ToString
                                                                    CirGrd.Item(3, CirGrd.RowCount - 1).Value = .ColorIndex.ToString
                                                                    CirGrd.Item(4, CirGrd.RowCount - 1).Value = .Layer
                                                                    CirGrd.Item(5, CirGrd.RowCount - 1).Value = .Linetype
                                                                End With

                                                            End If

                                                        Case "Line"
                                                            If TogLin.Checked Then

                                                                Call LinGrd.Rows.Add()
                                                                With CType(ent, Line)
                                                                    LinGrd.Item(0, LinGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & ent.Handle.Value.ToString
                                                                    LinGrd.Item(1, LinGrd.RowCount - 1).Value = .StartPoint.ToString.Replace("(", "").Replace(")", "")
                                                                    LinGrd.Item(2, LinGrd.RowCount - 1).Value = .EndPoint.ToString.Replace("(", "").Replace(")", "")
                                                                    LinGrd.Item(3, LinGrd.RowCount - 1).Value = .ColorIndex.ToString
                                                                    LinGrd.Item(4, LinGrd.RowCount - 1).Value = .Layer
                                                                    LinGrd.Item(5, LinGrd.RowCount - 1).Value = .Linetype
                                                                End With

                                                            End If

                                                        Case "MText"
                                                            If TogMtx.Checked Then

                                                                Call MtxGrd.Rows.Add()
                                                                With CType(ent, MText)
                                                                    MtxGrd.Item(0, MtxGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & ent.Handle.Value.ToString
                                                                    MtxGrd.Item(1, MtxGrd.RowCount - 1).Value = .Contents
                                                                    MtxGrd.Item(2, MtxGrd.RowCount - 1).Value = .Location.ToString.Replace("(", "").Replace(")", "")
                                                                    MtxGrd.Item(3, MtxGrd.RowCount - 1).Value = .TextHeight.ToString
                                                                    MtxGrd.Item(4, MtxGrd.RowCount - 1).Value = SupGenConvert.Rad2Deg(.Rotation).ToString
                                                                    MtxGrd.Item(5, MtxGrd.RowCount - 1).Value = .Width.ToString
                                                                    MtxGrd.Item(6, MtxGrd.RowCount - 1).Value = .ColorIndex.ToString
                                                                    MtxGrd.Item(7, MtxGrd.RowCount - 1).Value = .Layer
                                                                End With

                                                            End If

                                                        ' Points take the same key scheme, with the position
                                                        ' stripped of parentheses like the other
                                                        ' coordinates.
                                                        Case "DBPoint"
                                                            If TogPnt.Checked Then

                                                                Call PntGrd.Rows.Add()
                                                                With CType(ent, DBPoint)
                                                                    PntGrd.Item(0, PntGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & ent.Handle.Value.ToString
                                                                    PntGrd.Item(1, PntGrd.RowCount - 1).Value = .Position.ToString.Replace("(", "").Replace(")", "")
                                                                    PntGrd.Item(2, PntGrd.RowCount - 1).Value = .ColorIndex.ToString
                                                                    PntGrd.Item(3, PntGrd.RowCount - 1).Value = .Layer
                                                                End With

                                                            End If

                                                        Case "Polyline"
                                                            If TogPln.Checked Then

                                                                Call PlnGrd.Rows.Add()
                                                                Dim sPts As String = ""
                                                                With CType(ent, Polyline)

                                                                    ' Vertices are read by index from 0 to
                                                                    ' NumberOfVertices minus 1 and joined one per line,
                                                                    ' so a three-vertex polyline gives three x,y,z
                                                                    ' lines. With no vertices the loop does not run and
                                                                    ' the cell stays empty.
                                                                    For i = 0 To .NumberOfVertices - 1
                                                                        sPts &= IIf(SupExtStrings.IsValid(sPts), vbCrLf, "")
                                                                        sPts &= .GetPoint3dAt(i).ToString.Replace("(", "").Replace(")", "")
                                                                    Next

                                                                    PlnGrd.Item(0, PlnGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & ent.Handle.Value.ToString
                                                                    PlnGrd.Item(1, PlnGrd.RowCount - 1).Value = sPts
                                                                    PlnGrd.Item(2, PlnGrd.RowCount - 1).Value = .Elevation.ToString
                                                                    ' Closed is assigned as a Boolean, while the
                                                                    ' neighbouring cells receive text.
                                                                    PlnGrd.Item(3, PlnGrd.RowCount - 1).Value = .Closed
                                                                    PlnGrd.Item(4, PlnGrd.RowCount - 1).Value = .ConstantWidth.ToString
                                                                    PlnGrd.Item(5, PlnGrd.RowCount - 1).Value = .ColorIndex.ToString
                                                                    PlnGrd.Item(6, PlnGrd.RowCount - 1).Value = .Layer
                                                                    PlnGrd.Item(7, PlnGrd.RowCount - 1).Value = .Linetype
                                                                End With

                                                            End If

                                                        ' Single-line text records its string, position,
                                                        ' height, rotation in degrees and width factor, in
                                                        ' the same column order as the MText grid's first
                                                        ' cells.
                                                        Case "DBText"
                                                            If TogTxt.Checked Then

                                                                TxtGrd.Rows.Add()
                                                                With CType(ent, DBText)
                                                                    TxtGrd.Item(0, TxtGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & ent.Handle.Value.ToString
                                                                    TxtGrd.Item(1, TxtGrd.RowCount - 1).Value = .TextString
                                                                    TxtGrd.Item(2, TxtGrd.RowCount - 1).Value = .Position.ToString.Replace("(", "").Replace(")", "")
                                                                    TxtGrd.Item(3, TxtGrd.RowCount - 1).Value = .Height.ToString
                                                                    TxtGrd.Item(4, TxtGrd.RowCount - 1).Value = SupGenConvert.Rad2Deg(.Rotation).ToString
                                                                    TxtGrd.Item(5, TxtGrd.RowCount - 1).Value = .WidthFactor.ToString
                                                                    TxtGrd.Item(6, TxtGrd.RowCount - 1).Value = .ColorIndex.ToString
                                                                    TxtGrd.Item(7, TxtGrd.RowCount - 1).Value = .Layer
                                                                End With

                                                            End If

                                                    End Select
                                                End Using
                                            Next
                                        End If
                                    Next
                                End Using
                            End Using
                        End Using
                        Catch ex As Exception
                            ' A drawing that gave no row gives its number back, so the save does not read it again.
                            If PrpGrd.RowCount < DwgCol.Count Then DwgCol.RemoveAt(DwgCol.Count - 1)
                            ' The failure is echoed with the file name, and the loop goes on to
                            ' the next name, so one unreadable drawing does not stop the rest.
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "File: [" & sDwgName & "] Load Failed! " & ex.Message, True)
                        End Try

                    Else
                        ' Skipped files are reported with the reason chosen above and never enter
                        ' DwgCol, so they take no drawing number.
                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "File: [" & sDwgName & "] " & sSkip, True)
                    End If
                    ' Bumping here, outside both branches, advances progress for loaded, skipped
                    ' and failed names alike.
                    Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                ' Once every name has been handled, the progress display is stopped and the normal
                ' cursor restored. The final DoEvents lets the form repaint with the filled grids.
                Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                Me.Cursor = Cursors.Default 'reset cursor
                Call SupGenSystem.DoEvents()
            End If

        End With
        End Using

    End Sub

End Class
