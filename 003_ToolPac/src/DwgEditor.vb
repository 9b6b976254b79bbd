' Loads a set of AutoCAD drawings chosen by the user into side databases, without opening them as
' documents, and lists their contents in a form of DataGridViews. Each file first goes through a
' chain of checks. An accepted file is appended to DwgCol and read. It gets one row of summary
' properties in PrpGrd, plus one row in the matching grid for each supported entity in its model
' and paper space layouts. Every entity row starts with a key of the form fileNumber|handle, where
' the file number is the file's 1-based place in DwgCol, so a row in any grid can be traced back
' to its drawing. The Tog menu items decide which entity types are collected, and each load clears
' DwgCol and the grids, so numbering restarts at 1.
Imports System.IO
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports Microsoft.VisualBasic.Strings

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class DwgEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paths of the drawings accepted in the current load, kept in order. The number written into
    ''' every grid row is the 1-based position here, so rows keyed N belong to item N-1. The load
    ''' below keeps this count in step with the rows of PrpGrd.
    ''' </summary>
    Private DwgCol As List(Of String)

    ''' <summary>
    ''' One row per accepted drawing. Column 0 holds the file number, columns 1 to 8 hold summary
    ''' fields, and column 9 holds the custom properties as Key=Value lines.
    ''' </summary>
    Friend WithEvents PrpGrd As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' These checked states are read for each entity during a load. Changing a toggle therefore has
    ''' no effect on rows already shown until the next load.
    ''' </summary>
    Friend WithEvents TogArc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogCir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogIns As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogLin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogMtx As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogPnt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogPln As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TogTxt As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' One grid per entity type, each filled only from entities whose runtime class name matches
    ''' exactly. Column 0 of each grid holds the fileNumber|handle key.
    ''' </summary>
    Friend WithEvents InsGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ArcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents CirGrd As System.Windows.Forms.DataGridView
    Friend WithEvents LinGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PntGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PlnGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TxtGrd As System.Windows.Forms.DataGridView
    Friend WithEvents MtxGrd As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' If the dialog is cancelled, nothing changes. Otherwise the previous load is wiped, and each
    ''' chosen file is checked, read and listed in turn, with progress and log output going through
    ''' ActEdt.
    ''' </summary>
    Private Sub FilOpn_Click(sender As Object, e As EventArgs)
        Dim fod As New OpenFileDialog
        fod.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        fod.Title = "Open Files"
        ' With several files allowed, fod.FileNames holds every chosen path in the order the loop
        ' visits them.
        fod.Multiselect = True
        If fod.ShowDialog = DialogResult.OK Then
            ' Clearing here, after OK rather than before the dialog, keeps the last load intact
            ' when the user cancels. Emptying DwgCol also makes the first accepted file number 1
            ' again.
            DwgCol.Clear()
            ClearGrids()
            ' DoEvents lets the wait cursor appear before the long loop starts.
            Me.Cursor = Cursors.WaitCursor : DoEvents()
            ' The progress range is the count of chosen files, including ones later skipped,
            ' because ProgressBump runs once at the end of every pass.
            ProgressInit(ActEdt, "Loading: ", fod.FileNames.Length)
            For Each DwgFil In fod.FileNames
                Dim Skp As String = ""
                ' The checks run in this order and stop at the first hit. A missing file has to be
                ' caught first, because File.GetAttributes further down would throw on it.
                If Not File.Exists(DwgFil) Then
                    Skp = "Skipped, Drawing File Missing!"
                ElseIf File.Exists(Path.ChangeExtension(DwgFil, "dwl")) Then
                    Skp = "Skipped, Drawing Lock Found!"
                ElseIf (File.GetAttributes(DwgFil) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    Skp = "Skipped, Drawing is Read Only!"
                ElseIf DwgVersInt(DwgFil) > VersionNum(ActEdt) Then
                    Skp = "Skipped, Drawing Version Higher!"
                End If
                ' Skp is still empty only when none of the checks above fired.
                If Skp.Length = 0 Then
                    ' The path is added before reading, so DwgCol.Count already equals this file's
                    ' number throughout the read. For example, the third accepted file writes 3
                    ' into its summary row and every entity key.
                    DwgCol.Add(DwgFil)
                    Try
                    ' The database is created without default content, filled by ReadDwgFile, and
                    ' disposed at the end of each file's pass.
                    Using DwgDbs As New Database(False, False)
                        ' FileShare.ReadWrite lets other processes keep the file open for reading
                        ' and writing during the read. False turns off code-page conversion, and
                        ' Nothing passes no password.
                        DwgDbs.ReadDwgFile(DwgFil, IO.FileShare.ReadWrite, False, Nothing)
                        ' Every object opened below goes through this transaction. It ends with
                        ' its Using block, and no Commit call is made on it.
                        Using DwgTrn As Transaction = DwgDbs.TransactionManager.StartTransaction()
                            ' The summary row is added before any field is read. A failure after
                            ' this point therefore leaves the row in place and keeps the file in
                            ' DwgCol, as the Catch below checks.
                            PrpGrd.Rows.Add()
                            Dim CstStr As String = ""
                            ' The builder exposes the summary fields and the custom property table
                            ' read in the lines below.
                            Dim dbsmmy = New DatabaseSummaryInfoBuilder(DwgDbs.SummaryInfo)
                            Dim cstdat As System.Collections.IDictionary = dbsmmy.CustomPropertyTable
                            ' Each pair is appended as Key=Value, with vbCrLf put in front
                            ' whenever IsValid accepts the text built so far, so pairs end up one
                            ' per line.
                            For Each Rcd As DictionaryEntry In cstdat
                                CstStr &= IIf(IsValid(CstStr), vbCrLf, "") & Rcd.Key & "=" & Rcd.Value
                            Next
                            ' This is the same number used as the prefix of every entity key from
                            ' this file.
                            PrpGrd.Item(0, PrpGrd.RowCount - 1).Value = DwgCol.Count.ToString
                            PrpGrd.Item(1, PrpGrd.RowCount - 1).Value = dbsmmy.Title
                            PrpGrd.Item(2, PrpGrd.RowCount - 1).Value = dbsmmy.Subject
                            PrpGrd.Item(3, PrpGrd.RowCount - 1).Value = dbsmmy.Author
                            PrpGrd.Item(4, PrpGrd.RowCount - 1).Value = dbsmmy.Keywords
                            PrpGrd.Item(5, PrpGrd.RowCount - 1).Value = dbsmmy.Comments
                            PrpGrd.Item(6, PrpGrd.RowCount - 1).Value = dbsmmy.LastSavedBy
                            PrpGrd.Item(7, PrpGrd.RowCount - 1).Value = dbsmmy.RevisionNumber
                            PrpGrd.Item(8, PrpGrd.RowCount - 1).Value = dbsmmy.HyperlinkBase
                            PrpGrd.Item(9, PrpGrd.RowCount - 1).Value = CstStr
                            ' Every record in the block table is visited, but only layout records
                            ' pass the name test below.
                            Using DwgBlkTbl As BlockTable = DwgTrn.GetObject(DwgDbs.BlockTableId, OpenMode.ForRead)
                                For Each DwgBlkTblRcd As ObjectId In DwgBlkTbl
                                    ' Each record is opened in turn through the transaction.
                                    Dim DwgEdtMdlDat As BlockTableRecord = DwgTrn.GetObject(DwgBlkTblRcd, OpenMode.ForWrite)
                                    ' Upper-casing makes names such as *Model_Space, *Paper_Space
                                    ' and *Paper_Space0 all match. User block definitions are
                                    ' skipped, so entities inside a block show up only as that
                                    ' block's BlockReference row.
                                    If DwgEdtMdlDat.Name.ToUpper.StartsWith("*MODEL") Or DwgEdtMdlDat.Name.ToUpper.StartsWith("*PAPER") Then
                                        For Each DwgEnt As ObjectId In DwgEdtMdlDat
                                            ' Each entity is opened for read and disposed once its
                                            ' case has been handled.
                                            Using DwgEntDat As Entity = DwgTrn.GetObject(DwgEnt, OpenMode.ForRead)
                                                ' The match is on the exact runtime class name. A
                                                ' class with any other name, such as Polyline2d,
                                                ' falls through without a row. Each case checks its
                                                ' toggle before adding anything.
                                                Select Case DwgEntDat.GetType.Name
                                                    Case "Arc"
                                                        If TogArc.Checked Then
                                                            ArcGrd.Rows.Add()
                                                            Dim CirGeo = CType(DwgEntDat, Arc)
                                                            ' The key joins the file number and the numeric
                                                            ' handle written in decimal. For example, file 2
                                                            ' with handle value 1234 gives "2|1234".
                                                            ArcGrd.Item(0, ArcGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & DwgEntDat.Handle.Value.ToString
                                                            ' Point3d.ToString gives text like "(1,2,0)".
                                                            ' Stripping the parentheses leaves "1,2,0".
                                                            ArcGrd.Item(1, ArcGrd.RowCount - 1).Value = CirGeo.Center.ToString.Replace("(", "").Replace(")", "")
                                                            ' Both angle columns pass through Rad2Deg before
                                                            ' being written.
                                                            ArcGrd.Item(2, ArcGrd.RowCount - 1).Value = Rad2Deg(CirGeo.StartAngle).ToString
                                                            ArcGrd.Item(3, ArcGrd.RowCount - 1).Value = Rad2Deg(CirGeo.EndAngle).ToString
                                                            ArcGrd.Item(4, ArcGrd.RowCount - 1).Value = CirGeo.Radius.ToString
                                                            ArcGrd.Item(5, ArcGrd.RowCount - 1).Value = CirGeo.ColorIndex.ToString
                                                            ArcGrd.Item(6, ArcGrd.RowCount - 1).Value = CirGeo.Layer
                                                            ArcGrd.Item(7, ArcGrd.RowCount - 1).Value = CirGeo.Linetype
                                                        End If
                                                    Case "BlockReference"
                                                        If TogIns.Checked Then
                                                            InsGrd.Rows.Add()
                                                            Dim InsGeo = CType(DwgEntDat, BlockReference)
                                                            InsGrd.Item(0, InsGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & DwgEntDat.Handle.Value.ToString
                                                            InsGrd.Item(1, InsGrd.RowCount - 1).Value = InsGeo.Position.ToString.Replace("(", "").Replace(")", "")
                                                            InsGrd.Item(2, InsGrd.RowCount - 1).Value = Rad2Deg(InsGeo.Rotation).ToString
                                                            ' Each scale factor gets its own column, in X, Y, Z
                                                            ' order.
                                                            InsGrd.Item(3, InsGrd.RowCount - 1).Value = InsGeo.ScaleFactors.X.ToString
                                                            InsGrd.Item(4, InsGrd.RowCount - 1).Value = InsGeo.ScaleFactors.Y.ToString
                                                            InsGrd.Item(5, InsGrd.RowCount - 1).Value = InsGeo.ScaleFactors.Z.ToString
                                                            ' A reference with attributes gets them joined one
                                                            ' per line as Tag=TextString, in collection order.
                                                            If InsGeo.AttributeCollection.Count > 0 Then
                                                                Dim AtrStr As String = ""
                                                                For Each attId As ObjectId In InsGeo.AttributeCollection
                                                                    ' ObjectId.GetObject opens the attribute through the
                                                                    ' transaction started above, which is the database's
                                                                    ' top transaction.
                                                                    Dim acAtt As AttributeReference = attId.GetObject(OpenMode.ForRead)
                                                                    AtrStr &= IIf(IsValid(AtrStr), vbCrLf, "") & acAtt.Tag & "=" & acAtt.TextString
                                                                Next
                                                                InsGrd.Item(6, InsGrd.RowCount - 1).Value = AtrStr
                                                            Else
                                                                ' A reference with no attributes gets a blank cell
                                                                ' shaded light gray, which sets it apart from a cell
                                                                ' filled with text.
                                                                InsGrd.Item(6, InsGrd.RowCount - 1).Value = ""
                                                                InsGrd.Item(6, InsGrd.RowCount - 1).Style.BackColor = Color.LightGray
                                                            End If
                                                            InsGrd.Item(7, InsGrd.RowCount - 1).Value = InsGeo.ColorIndex.ToString
                                                            InsGrd.Item(8, InsGrd.RowCount - 1).Value = InsGeo.Layer
                                                        End If
                                                    Case "Circle"
                                                        If TogCir.Checked Then
                                                            CirGrd.Rows.Add()
                                                            Dim CirGeo = CType(DwgEntDat, Circle)
                                                            CirGrd.Item(0, CirGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & DwgEntDat.Handle.Value.ToString
                                                            CirGrd.Item(1, CirGrd.RowCount - 1).Value = CirGeo.Center.ToString.Replace("(", "").Replace(")", "")
                                                            CirGrd.Item(2, CirGrd.RowCount - 1).Value = CirGeo.Radius.ToString
                                                            CirGrd.Item(3, CirGrd.RowCount - 1).Value = CirGeo.ColorIndex.ToString
                                                            CirGrd.Item(4, CirGrd.RowCount - 1).Value = CirGeo.Layer
                                                            CirGrd.Item(5, CirGrd.RowCount - 1).Value = CirGeo.Linetype
                                                        End If
                                                    Case "Line"
                                                        If TogLin.Checked Then
                                                            LinGrd.Rows.Add()
                                                            Dim LinGeo = CType(DwgEntDat, Line)
                                                            LinGrd.Item(0, LinGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & DwgEntDat.Handle.Value.ToString
                                                            LinGrd.Item(1, LinGrd.RowCount - 1).Value = LinGeo.StartPoint.ToString.Replace("(", "").Replace(")", "")
                                                            LinGrd.Item(2, LinGrd.RowCount - 1).Value = LinGeo.EndPoint.ToString.Replace("(", "").Replace(")", "")
                                                            LinGrd.Item(3, LinGrd.RowCount - 1).Value = LinGeo.ColorIndex.ToString
                                                            LinGrd.Item(4, LinGrd.RowCount - 1).Value = LinGeo.Layer
                                                            LinGrd.Item(5, LinGrd.RowCount - 1).Value = LinGeo.Linetype
                                                        End If
                                                    Case "MText"
                                                        If TogMtx.Checked Then
                                                            MtxGrd.Rows.Add()
                                                            Dim LabGeo = CType(DwgEntDat, MText)
                                                            MtxGrd.Item(0, MtxGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & DwgEntDat.Handle.Value.ToString
                                                            ' Contents is the raw MText string, so any inline
                                                            ' formatting codes appear in the cell.
                                                            MtxGrd.Item(1, MtxGrd.RowCount - 1).Value = LabGeo.Contents
                                                            MtxGrd.Item(2, MtxGrd.RowCount - 1).Value = LabGeo.Location.ToString.Replace("(", "").Replace(")", "")
                                                            MtxGrd.Item(3, MtxGrd.RowCount - 1).Value = LabGeo.TextHeight.ToString
                                                            MtxGrd.Item(4, MtxGrd.RowCount - 1).Value = Rad2Deg(LabGeo.Rotation).ToString
                                                            MtxGrd.Item(5, MtxGrd.RowCount - 1).Value = LabGeo.Width.ToString
                                                            MtxGrd.Item(6, MtxGrd.RowCount - 1).Value = LabGeo.ColorIndex.ToString
                                                            MtxGrd.Item(7, MtxGrd.RowCount - 1).Value = LabGeo.Layer
                                                        End If
                                                    Case "DBPoint"
                                                        If TogPnt.Checked Then
                                                            PntGrd.Rows.Add()
                                                            Dim PntGeo = CType(DwgEntDat, DBPoint)
                                                            PntGrd.Item(0, PntGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & DwgEntDat.Handle.Value.ToString
                                                            PntGrd.Item(1, PntGrd.RowCount - 1).Value = PntGeo.Position.ToString.Replace("(", "").Replace(")", "")
                                                            PntGrd.Item(2, PntGrd.RowCount - 1).Value = PntGeo.ColorIndex.ToString
                                                            PntGrd.Item(3, PntGrd.RowCount - 1).Value = PntGeo.Layer
                                                        End If
                                                    Case "Polyline"
                                                        If TogPln.Checked Then
                                                            PlnGrd.Rows.Add()
                                                            Dim VrtStr As String = ""
                                                            Dim PlnGeo = CType(DwgEntDat, Polyline)
                                                            ' One "x,y,z" line is written per vertex. For
                                                            ' example, a three-vertex polyline gives three
                                                            ' lines, and a polyline with no vertices gives an
                                                            ' empty cell.
                                                            For i As Integer = 0 To PlnGeo.NumberOfVertices - 1
                                                                VrtStr &= IIf(IsValid(VrtStr), vbCrLf, "") & PlnGeo.GetPoint3dAt(i).ToString.Replace("(", "").Replace(")", "")
                                                            Next
                                                            PlnGrd.Item(0, PlnGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & DwgEntDat.Handle.Value.ToString
                                                            PlnGrd.Item(1, PlnGrd.RowCount - 1).Value = VrtStr
                                                            PlnGrd.Item(2, PlnGrd.RowCount - 1).Value = PlnGeo.Elevation.ToString
                                                            ' Closed is stored as a Boolean value, not as text
                                                            ' like the other columns.
                                                            PlnGrd.Item(3, PlnGrd.RowCount - 1).Value = PlnGeo.Closed
                                                            PlnGrd.Item(4, PlnGrd.RowCount - 1).Value = PlnGeo.ConstantWidth.ToString
                                                            PlnGrd.Item(5, PlnGrd.RowCount - 1).Value = PlnGeo.ColorIndex.ToString
                                                            PlnGrd.Item(6, PlnGrd.RowCount - 1).Value = PlnGeo.Layer
                                                            PlnGrd.Item(7, PlnGrd.RowCount - 1).Value = PlnGeo.Linetype
                                                        End If
                                                    Case "DBText"
                                                        If TogTxt.Checked Then
                                                            TxtGrd.Rows.Add()
                                                            Dim TxtGeo = CType(DwgEntDat, DBText)
                                                            TxtGrd.Item(0, TxtGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & DwgEntDat.Handle.Value.ToString
                                                            ' TextString is the single-line text of the DBText
                                                            ' entity.
                                                            TxtGrd.Item(1, TxtGrd.RowCount - 1).Value = TxtGeo.TextString
                                                            TxtGrd.Item(2, TxtGrd.RowCount - 1).Value = TxtGeo.Position.ToString.Replace("(", "").Replace(")", "")
                                                            TxtGrd.Item(3, TxtGrd.RowCount - 1).Value = TxtGeo.Height.ToString
                                                            TxtGrd.Item(4, TxtGrd.RowCount - 1).Value = Rad2Deg(TxtGeo.Rotation).ToString
                                                            TxtGrd.Item(5, TxtGrd.RowCount - 1).Value = TxtGeo.WidthFactor.ToString
                                                            TxtGrd.Item(6, TxtGrd.RowCount - 1).Value = TxtGeo.ColorIndex.ToString
                                                            TxtGrd.Item(7, TxtGrd.RowCount - 1).Value = TxtGeo.Layer
                                                        End If
                                                End Select
                                            End Using
                                        Next DwgEnt
                                    End If
                                Next DwgBlkTblRcd
                            End Using
                        End Using
                    End Using
                    Catch ex As Exception
                        ' A file that gave no row takes no number and is logged like a skipped one.
                        If PrpGrd.RowCount < DwgCol.Count Then DwgCol.RemoveAt(DwgCol.Count - 1)
                        ' When the failure came after the summary row was added, the file keeps
                        ' its number, and any entity rows already written stay in the grids. The
                        ' message of the exception is logged with the path.
                        EchoString(ActEdt, "File: [" & DwgFil & "] Skipped, " & ex.Message, True)
                    End Try
                Else
                    ' A skipped file never entered DwgCol, so the next accepted file takes the
                    ' number it would have had.
                    EchoString(ActEdt, "File: [" & DwgFil & "] " & Skp, True)
                End If
                ' This runs for every chosen file, whether it was loaded, skipped or failed, which
                ' matches the count given to ProgressInit.
                ProgressBump(ActEdt)
            Next DwgFil
            ' The progress display is ended only after the last file, then the cursor goes back to
            ' default.
            ProgressStop(ActEdt)
            Me.Cursor = Cursors.Default : DoEvents()
        End If
    End Sub

End Class
