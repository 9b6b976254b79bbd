' Writes edits made in the form's grids back into each drawing file listed in DwgCol, one drawing
' at a time. A drawing is first checked for existence, a lock file, read-only status and version,
' then read into a side database where locked layers are briefly unlocked. Grid rows tagged "*"
' whose first cell names this drawing are applied: summary properties, then arcs, block inserts,
' circles, lines, MText, points, polylines and text. Layer and linetype names are gathered along
' the way and applied afterwards. Only when something changed are layers relocked, the transaction
' committed, a backup optionally made and the file replaced through a temporary copy.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Text
Imports System.Math
Imports System.Windows.Forms
Imports System.IO
Imports System.IO.Path

Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors

Partial Public Class DwgEditor
  Inherits Form

#Region "File Saving and Closing Subroutines"

  ''' <summary>
  ''' Dwg runs from 0, while the grids name drawings by their 1-based number, so every row match
  ''' compares against Dwg + 1.
  ''' </summary>
  Private Sub FilSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FilSav.Click

    Cursor = Cursors.WaitCursor
    DoEvents()

    ' The bar is sized to the drawing count and ProgressBump runs once per drawing, skipped ones
    ' included, so it always reaches that count.
    ProgressInit(ActEdt(), "Saving: ", DwgCol.Count)

    For Dwg As Short = 0 To DwgCol.Count - 1

      Dim Fi As String = DwgCol(Dwg)
      Dim Fault As String = ""

      ' Only the first failing check sets Fault, so a drawing that is both missing and read-only
      ' reports only the first reason.
      If Not File.Exists(Fi) Then
        Fault = "Skipped, Drawing File Missing!"
      ElseIf File.Exists(ChangeExtension(Fi, "dwl")) Then
        Fault = "Skipped, Drawing Lock Found!"
      ElseIf (File.GetAttributes(Fi) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
        Fault = "Skipped, Drawing is Read Only!"
      ElseIf DwgVersInt(Fi) > VersionNum(ActEdt()) Then
        Fault = "Skipped, Drawing Version Higher!"
      End If

      ' An empty Fault means every check passed.
      If Fault.Length = 0 Then

        Dim Changed As Boolean = False

        ' EnId is reused by every entity grid loop and holds only the last object looked up.
        Dim EnId As ObjectId = Nothing

        ' Names of layers unlocked below, kept so the same layers can be locked again before the
        ' commit.
        Dim LkLay As New List(Of String)

        ' Layer and linetype changes are queued by ObjectId and applied after all grids, so table
        ' lookups and creation happen in one place.
        Dim LaySav As New Dictionary(Of ObjectId, String)
        Dim LinSav As New Dictionary(Of ObjectId, String)

        ' Taken before the file is rewritten so PreDat can put the original write time back
        ' afterwards.
        Dim DwgDat As DateTime = Directory.GetLastWriteTime(Fi)

        ' An empty database, built without default drawing content, into which the file is read.
        Using Db As New Database(False, False)

          ' The file is opened with shared access; its input is closed before the later delete and
          ' replace.
          Db.ReadDwgFile(Fi, FileShare.ReadWrite, False, Nothing)

          Using Trans As Transaction = Db.TransactionManager.StartTransaction()

            Using Lays = CType(Db.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
              For Each LayId As ObjectId In Lays
                Dim Lay = CType(Trans.GetObject(LayId, OpenMode.ForRead), LayerTableRecord)
                ' Dependent layers are passed over; only layers belonging to this drawing get
                ' unlocked.
                If Lay.IsDependent = False Then
                  If Lay.IsLocked = True Then
                    LkLay.Add(Lay.Name)
                    ' The record was opened for read, so it must be upgraded before IsLocked can
                    ' be changed.
                    Lay.UpgradeOpen()
                    Lay.IsLocked = False
                  End If
                End If
              Next
            End Using

            For Rw As Integer = 0 To PrpGrd.RowCount - 1
              ' Only the first row for this drawing is looked at; Exit For stops the search
              ' whether or not that row was edited.
              If PrpGrd.Item(0, Rw).Value = Dwg + 1 Then
                If PrpGrd.Item(0, Rw).Tag = "*" Then
                  ' The builder starts from the drawing's current summary info, so every field it
                  ' lists is overwritten with the grid's text.
                  Dim SumInf = New DatabaseSummaryInfoBuilder(Db.SummaryInfo)
                  SumInf.Title = PrpGrd.Item(1, Rw).Value
                  SumInf.Subject = PrpGrd.Item(2, Rw).Value
                  SumInf.Author = PrpGrd.Item(3, Rw).Value
                  SumInf.Keywords = PrpGrd.Item(4, Rw).Value
                  SumInf.Comments = PrpGrd.Item(5, Rw).Value
                  SumInf.LastSavedBy = PrpGrd.Item(6, Rw).Value
                  SumInf.RevisionNumber = PrpGrd.Item(7, Rw).Value
                  SumInf.HyperlinkBase = PrpGrd.Item(8, Rw).Value
                  Dim CusVals = SumInf.CustomPropertyTable
                  ' Existing custom properties are dropped and rebuilt wholly from column 9.
                  CusVals.Clear()
                  Dim CusMem As String() = PrpGrd.Item(9, Rw).Value.Split(vbCrLf)
                  For Mem = 0 To CusMem.Length - 1
                    ' An entry without an "=" is skipped; the key is the text before the first one, so
                    ' "Rev = A=1" gives key "Rev" and value "A=1".
                    Dim EquPos As Integer = CusMem(Mem).IndexOf("=")
                    If EquPos < 0 Then Continue For
                    Dim CusKey As String = CusMem(Mem).Substring(0, EquPos).Trim
                    Dim CusVal As String = CusMem(Mem).Substring(EquPos + 1).Trim
                    ' A repeated key joins its values with a space, so "Rev=A" then "Rev=B" stores
                    ' "A B" under "Rev".
                    If Not CusVals.Contains(CusKey) Then CusVals.Add(CusKey, CusVal) Else CusVals(CusKey) = CusVals(CusKey) & " " & CusVal
                  Next
                  ' The builder's copy has to be assigned back to take effect; setting Changed
                  ' makes sure the drawing gets saved.
                  Db.SummaryInfo = SumInf.ToDatabaseSummaryInfo
                  Changed = True
                End If
                Exit For
              End If
            Next

            For Rw As Integer = 0 To ArcGrd.RowCount - 1
              If ArcGrd.Item(0, Rw).Tag = "*" Then
                ' The first cell holds "drawing number|handle", so "2|1234" targets the drawing at
                ' index 1 and the handle parsed as the Long 1234.
                Dim ArcId As String() = ArcGrd.Item(0, Rw).Value.ToString.Split("|")
                ' The False argument means a handle that is not in the drawing gives no new id;
                ' rows for other drawings are passed over.
                If CInt(ArcId(0)) = Dwg + 1 Then EnId = Db.GetObjectId(False, New Handle(CLng(ArcId(1))), 0) Else Continue For
                Using Ent As Arc = CType(Trans.GetObject(EnId, OpenMode.ForWrite), Arc)
                  Ent.Center = XYZ2P3D(STR2PNT(ArcGrd.Item(1, Rw).Value))
                  ' The grid keeps angles in degrees; the entity needs radians.
                  Ent.StartAngle = Deg2Rad(ArcGrd.Item(2, Rw).Value)
                  Ent.EndAngle = Deg2Rad(ArcGrd.Item(3, Rw).Value)
                  Ent.Radius = ArcGrd.Item(4, Rw).Value
                  Ent.ColorIndex = ArcGrd.Item(5, Rw).Value
                  ' Layer and linetype names are only queued here and set later, after the table
                  ' checks.
                  LaySav.Add(EnId, ArcGrd.Item(6, Rw).Value)
                  LinSav.Add(EnId, ArcGrd.Item(7, Rw).Value)
                End Using
                Changed = True
              End If
            Next

            For Rw As Integer = 0 To InsGrd.RowCount - 1
              If InsGrd.Item(0, Rw).Tag = "*" Then
                Dim InsId As String() = InsGrd.Item(0, Rw).Value.ToString.Split("|")
                If CInt(InsId(0)) = Dwg + 1 Then EnId = Db.GetObjectId(False, New Handle(CLng(InsId(1))), 0) Else Continue For
                Using Ent As BlockReference = CType(Trans.GetObject(EnId, OpenMode.ForWrite), BlockReference)
                  Ent.Position = XYZ2P3D(STR2PNT(InsGrd.Item(1, Rw).Value))
                  Ent.Rotation = Deg2Rad(InsGrd.Item(2, Rw).Value)
                  Ent.ScaleFactors = New Scale3d(InsGrd.Item(3, Rw).Value, InsGrd.Item(4, Rw).Value, InsGrd.Item(5, Rw).Value)
                  If Ent.AttributeCollection.Count > 0 Then
                    Dim AttStr As String = InsGrd.Item(6, Rw).Value
                    ' Attribute lines are split on carriage returns; stray line feeds are removed
                    ' from each line below.
                    Dim AttRec As New List(Of String)(AttStr.Split(vbCr))
                    For Each AttId As ObjectId In Ent.AttributeCollection
                      Dim AttRef As AttributeReference = AttId.GetObject(OpenMode.ForWrite)
                      ' Each attribute takes the first line whose tag matches it exactly, case
                      ' included.
                      For Each Rec As String In AttRec
                        ' Each line is "TAG=value" and all the text after the first "=" is used,
                        ' so "A=b=c" sets "b=c". Tags that are not listed keep their text.
                        Dim AttSpl As String() = Rec.Replace(vbLf, "").Split(New Char() {"="c}, 2)
                        If AttSpl.Length > 1 AndAlso AttRef.Tag = AttSpl(0) Then
                          AttRef.TextString = AttSpl(1)
                          ' AdjustAlignment runs with Db made the working database, and the
                          ' previous one is restored right after.
                          Dim WkDwg As Database = HostApplicationServices.WorkingDatabase
                          HostApplicationServices.WorkingDatabase = Db
                          AttRef.AdjustAlignment(Db)
                          HostApplicationServices.WorkingDatabase = WkDwg
                          Exit For
                        End If
                      Next
                    Next
                  End If
                  Ent.ColorIndex = InsGrd.Item(7, Rw).Value
                  ' Inserts only queue a layer; their linetype is left alone.
                  LaySav.Add(EnId, InsGrd.Item(8, Rw).Value)
                End Using
                Changed = True
              End If
            Next

            For Rw As Integer = 0 To CirGrd.RowCount - 1
              If CirGrd.Item(0, Rw).Tag = "*" Then
                Dim CirId As String() = CirGrd.Item(0, Rw).Value.ToString.Split("|")
                If CInt(CirId(0)) = Dwg + 1 Then EnId = Db.GetObjectId(False, New Handle(CLng(CirId(1))), 0) Else Continue For
                Using Ent As Circle = CType(Trans.GetObject(EnId, OpenMode.ForWrite), Circle)
                  Ent.Center = XYZ2P3D(STR2PNT(CirGrd.Item(1, Rw).Value))
                  Ent.Radius = CirGrd.Item(2, Rw).Value
                  Ent.ColorIndex = CirGrd.Item(3, Rw).Value
                  LaySav.Add(EnId, CirGrd.Item(4, Rw).Value)
                  LinSav.Add(EnId, CirGrd.Item(5, Rw).Value)
                End Using
                Changed = True
              End If
            Next

            For Rw As Integer = 0 To LinGrd.RowCount - 1
              If LinGrd.Item(0, Rw).Tag = "*" Then
                Dim LinId As String() = LinGrd.Item(0, Rw).Value.ToString.Split("|")
                If CInt(LinId(0)) = Dwg + 1 Then EnId = Db.GetObjectId(False, New Handle(CLng(LinId(1))), 0) Else Continue For
                Using Ent As Line = CType(Trans.GetObject(EnId, OpenMode.ForWrite), Line)
                  Ent.StartPoint = XYZ2P3D(STR2PNT(LinGrd.Item(1, Rw).Value))
                  Ent.EndPoint = XYZ2P3D(STR2PNT(LinGrd.Item(2, Rw).Value))
                  Ent.ColorIndex = LinGrd.Item(3, Rw).Value
                  LaySav.Add(EnId, LinGrd.Item(4, Rw).Value)
                  LinSav.Add(EnId, LinGrd.Item(5, Rw).Value)
                End Using
                Changed = True
              End If
            Next

            For Rw As Integer = 0 To MtxGrd.RowCount - 1
              If MtxGrd.Item(0, Rw).Tag = "*" Then
                Dim MtxId As String() = MtxGrd.Item(0, Rw).Value.ToString.Split("|")
                If CInt(MtxId(0)) = Dwg + 1 Then EnId = Db.GetObjectId(False, New Handle(CLng(MtxId(1))), 0) Else Continue For
                Using Ent As MText = CType(Trans.GetObject(EnId, OpenMode.ForWrite), MText)
                  Ent.Contents = MtxGrd.Item(1, Rw).Value
                  Ent.Location = XYZ2P3D(STR2PNT(MtxGrd.Item(2, Rw).Value))
                  Ent.TextHeight = MtxGrd.Item(3, Rw).Value
                  Ent.Rotation = Deg2Rad(MtxGrd.Item(4, Rw).Value)
                  Ent.Width = MtxGrd.Item(5, Rw).Value
                  Ent.ColorIndex = MtxGrd.Item(6, Rw).Value
                  LaySav.Add(EnId, MtxGrd.Item(7, Rw).Value)
                End Using
                Changed = True
              End If
            Next

            For Rw As Integer = 0 To PntGrd.RowCount - 1
              If PntGrd.Item(0, Rw).Tag = "*" Then
                Dim PntId As String() = PntGrd.Item(0, Rw).Value.ToString.Split("|")
                If CInt(PntId(0)) = Dwg + 1 Then EnId = Db.GetObjectId(False, New Handle(CLng(PntId(1))), 0) Else Continue For
                Using Ent As DBPoint = CType(Trans.GetObject(EnId, OpenMode.ForWrite), DBPoint)
                  Ent.Position = XYZ2P3D(STR2PNT(PntGrd.Item(1, Rw).Value))
                  Ent.ColorIndex = PntGrd.Item(2, Rw).Value
                  LaySav.Add(EnId, PntGrd.Item(3, Rw).Value)
                End Using
                Changed = True
              End If
            Next

            For Rw As Integer = 0 To PlnGrd.RowCount - 1
              If PlnGrd.Item(0, Rw).Tag = "*" Then
                Dim PlnId As String() = PlnGrd.Item(0, Rw).Value.ToString.Split("|")
                If CInt(PlnId(0)) = Dwg + 1 Then EnId = Db.GetObjectId(False, New Handle(CLng(PlnId(1))), 0) Else Continue For
                Using Ent As Polyline = CType(Trans.GetObject(EnId, OpenMode.ForWrite), Polyline)
                  Dim VStr As String = PlnGrd.Item(1, Rw).Value
                  ' Vertex text is one point per line, and only lines that pass
                  ' SupExtStrings.IsValid count as vertices.
                  Dim VStrSpl = New List(Of String)(VStr.Split(vbCr))
                  Dim NewV = New List(Of String)
                  For Each Rw1 As String In VStrSpl
                    If SupExtStrings.IsValid(Rw1) Then
                      NewV.Add(Rw1)
                    End If
                  Next
                  ' A polyline with 5 vertices and 3 valid lines gives VrCnt 2, so vertex 0 is
                  ' removed twice; with 2 vertices and 4 lines VrCnt is -2, so two placeholder
                  ' vertices are inserted at index 0.
                  Dim VrCnt As Integer = Ent.NumberOfVertices - NewV.Count
                  For V As Integer = 0 To Abs(VrCnt) - 1
                    If VrCnt > 0 Then
                      Ent.RemoveVertexAt(0)
                    ElseIf VrCnt < 0 Then
                      Ent.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
                    End If
                  Next
                  ' Once the counts match, every vertex position is overwritten in order from the
                  ' grid's lines, placeholders included.
                  For V As Integer = 0 To NewV.Count - 1
                    Ent.SetPointAt(V, XYZ2P2D(STR2PNT(NewV.Item(V))))
                  Next
                  ' The polyline keeps a single elevation, set here apart from its 2D vertices.
                  Ent.Elevation = PlnGrd.Item(2, Rw).Value
                  Ent.Closed = PlnGrd.Item(3, Rw).Value
                  Ent.ConstantWidth = PlnGrd.Item(4, Rw).Value
                  Ent.ColorIndex = PlnGrd.Item(5, Rw).Value
                  LaySav.Add(EnId, PlnGrd.Item(6, Rw).Value)
                  LinSav.Add(EnId, PlnGrd.Item(7, Rw).Value)
                End Using
                Changed = True
              End If
            Next

            For Rw As Integer = 0 To TxtGrd.RowCount - 1
              If TxtGrd.Item(0, Rw).Tag = "*" Then
                Dim TxtId As String() = TxtGrd.Item(0, Rw).Value.ToString.Split("|")
                If CInt(TxtId(0)) = Dwg + 1 Then EnId = Db.GetObjectId(False, New Handle(CLng(TxtId(1))), 0) Else Continue For
                Using Ent As DBText = CType(Trans.GetObject(EnId, OpenMode.ForWrite), DBText)
                  Ent.TextString = TxtGrd.Item(1, Rw).Value
                  Ent.Position = XYZ2P3D(STR2PNT(TxtGrd.Item(2, Rw).Value))
                  Ent.Height = TxtGrd.Item(3, Rw).Value
                  Ent.Rotation = Deg2Rad(TxtGrd.Item(4, Rw).Value)
                  Ent.WidthFactor = TxtGrd.Item(5, Rw).Value
                  Ent.ColorIndex = TxtGrd.Item(6, Rw).Value
                  LaySav.Add(EnId, TxtGrd.Item(7, Rw).Value)
                End Using
                Changed = True
              End If
            Next

            ' A missing layer is created with default settings and added to both the table and the
            ' transaction before the entity is moved onto it.
            If LaySav.Count > 0 Then
              For Each Enty As KeyValuePair(Of ObjectId, String) In LaySav
                Using Ent As Entity = CType(Trans.GetObject(Enty.Key, OpenMode.ForWrite), Entity)
                  Using Lays As LayerTable = Db.LayerTableId.GetObject(OpenMode.ForWrite)
                    If Lays.Has(Enty.Value) = False Then
                      Dim Lay = New LayerTableRecord
                      Lay.Name = Enty.Value
                      Lays.Add(Lay)
                      Trans.AddNewlyCreatedDBObject(Lay, True)
                    End If
                    If Lays.Has(Enty.Value) = True Then Ent.Layer = Enty.Value
                  End Using
                End Using
              Next
            End If

            If LinSav.Count > 0 Then
              For Each Enty As KeyValuePair(Of ObjectId, String) In LinSav
                Using Ent As Entity = CType(Trans.GetObject(Enty.Key, OpenMode.ForWrite), Entity)
                  Using Lins As LinetypeTable = Db.LinetypeTableId.GetObject(OpenMode.ForWrite)
                    ' A missing linetype is loaded from ACAD.LIN; any load error is ignored, and
                    ' the entity keeps its linetype if the name is still absent.
                    If Lins.Has(Enty.Value) = False Then
                      Try
                        Db.LoadLineTypeFile(Enty.Value, "ACAD.LIN")
                      Catch ex As System.Exception
                      End Try
                    End If
                    If Lins.Has(Enty.Value) = True Then Ent.Linetype = Enty.Value
                  End Using
                End Using
              Next
            End If

            ' Without changes the transaction is left uncommitted and disposed, which also drops
            ' the layer unlocks.
            If Changed = True Then

              ' Layers unlocked earlier are locked again before the commit, so the saved drawing
              ' keeps its locks.
              If LkLay.Count > 0 Then
                For Each LayNam As String In LkLay
                  Using Lays = CType(Db.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                    Dim Lay = CType(Trans.GetObject(Lays.Item(LayNam), OpenMode.ForWrite), LayerTableRecord)
                    Lay.IsLocked = True
                  End Using
                Next
              End If

              Trans.Commit()

              If DwgBak.Checked = True Then
                ' The backup is a copy of the file as it stands on disk before this save; any
                ' older .bak is deleted first because File.Copy will not overwrite.
                Dim BakDwg As String = (GetDirectoryName(Fi) & "/" & GetFileNameWithoutExtension(Fi) & ".bak")
                File.Delete(BakDwg)
                File.Copy(Fi, BakDwg)
              End If

              ' Keeps the drawing's existing preview image instead of making a new one.
              Db.RetainOriginalThumbnailBitmap = True

              Dim TmpDwg As String = GetDirectoryName(Fi) & "/" & GetFileNameWithoutExtension(Fi) & ".tmp"
              ' Written to a .tmp file beside the drawing, in AC1032 format, whatever the file's
              ' original format was.
              Db.SaveAs(TmpDwg, DwgVersion.AC1032)

              ' Reads in whatever remains of the source and releases it, so the original can be
              ' deleted and replaced.
              Db.CloseInput(True)
              File.Delete(Fi)
              ' The temporary file takes the original's name.
              File.Move(TmpDwg, Fi)

              ' The write time captured before editing is restored when PreDat is ticked.
              If PreDat.Checked = True Then Directory.SetLastWriteTime(Fi, DwgDat)
              EchoString(ActEdt(), "DS> File: [" & Fi & "] Processed, Drawing File Updated!", True)
            Else
              EchoString(ActEdt(), "DS> File: [" & Fi & "] Evaluated, Drawing File Unchanged!", True)
            End If

          End Using

        End Using

      Else
        ' A skipped drawing is reported with its reason and left untouched.
        EchoString(ActEdt(), "DS> File: [" & Fi & "] " & Fault, True)
      End If

      ProgressBump(ActEdt())

    Next

    ' After all drawings are done, the progress display is stopped and the normal cursor is
    ' restored.
    ProgressStop(ActEdt())

    Cursor = Cursors.Default
    DoEvents()

    ' ClearGrids runs once after the whole save pass, whether or not any drawing changed.
    ClearGrids()

  End Sub

#End Region

End Class
