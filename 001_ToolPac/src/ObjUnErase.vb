' Lists the erased entities of the active drawing in a grid and lets the user bring ticked ones
' back. The scan walks every layout block and adds one row per erased entity: tick, handle, type,
' layout name, layer, colour and extents. The unerase step reads the handle in column 1 back into
' an ObjectId, so it only acts on rows a scan has filled. Select and clear only set the tick
' column.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices

Public Class ObjUnErase

    ''' <summary>
    ''' Key passed to ShowHelp to choose the help topic for this form.
    ''' </summary>
    Dim ObjKey As String = "ObjUndDel"

#Region " Record Processing Functions "
    'CLEAR ALL RECORDS
    Private Sub ClrAll_Click(sender As Object, e As EventArgs) Handles ClrAll.Click

        For I As Short = 0 To ResGrd.RowCount - 1
            ' Column 0 is the tick box that ObjUne_Click checks.
            ResGrd.Item(0, I).Value = False
        Next

    End Sub
    'SCAN DRAWING FOR ERASED OBJECTS
    Private Sub ObjScn_Click(sender As Object, e As EventArgs) Handles ObjScn.Click

        Dim ObjId As ObjectId
        Dim Idx As Long

        Dim AType As String
        Dim ACol As String
        Dim ALay As String
        Dim ABnd As String

        'clear box
        ResGrd.Rows.Clear()

        'set cursor to wait
        Cursor = Cursors.WaitCursor
        DoEvents()

        'identify working database
        Dim WkDb As Database = Application.DocumentManager.MdiActiveDocument.Database

        'start a transaction
        Using tr As Transaction = WkDb.TransactionManager.StartTransaction

            'Open the Block table for read
            Using bt As BlockTable = WkDb.BlockTableId.GetObject(OpenMode.ForRead)

                ' Only block records that are layouts are processed, so erased entities inside
                ' ordinary block definitions are never listed.
                For Each ObjId In bt
                    Using btr As BlockTableRecord = tr.GetObject(ObjId, OpenMode.ForRead)

                        If btr.IsLayout Then
                            Dim LayObj As Layout = CType(tr.GetObject(btr.LayoutId, OpenMode.ForRead), Global.Teigha.DatabaseServices.Layout)
                            Dim ALyo = LayObj.LayoutName
                            ' IncludingErased yields erased IDs as well, and GetObject needs its
                            ' openErased argument set to True to open them.
                            For Each EntId As ObjectId In btr.IncludingErased
                                Dim enti As Entity = tr.GetObject(EntId, OpenMode.ForRead, True)
                                If enti.IsErased Then
                                    AType = enti.GetType().Name
                                    ' The handle value goes into column 1 as a Long, and
                                    ' ObjUne_Click rebuilds a Handle from it.
                                    Idx = CLng(enti.Handle.Value.ToString)
                                    ALay = enti.Layer
                                    ACol = enti.Color.ColorNameForDisplay
                                    ' GeometricExtents can throw for entities with no extents, so
                                    ' their bounds cell is left empty.
                                    Try
                                        ABnd = enti.GeometricExtents.MinPoint.ToString & " " & enti.GeometricExtents.MaxPoint.ToString
                                    Catch ex As Exception
                                        ABnd = ""
                                    End Try
                                    ResGrd.Rows.Add(True, Idx, AType, ALyo, ALay, ACol, ABnd)
                                End If
                            Next
                        End If

                    End Using
                Next

            End Using

        End Using

        'restore cursor to default
        Cursor = Cursors.Default
        DoEvents()

        ' RowCount is zero only when no layout held an erased entity.
        If ResGrd.RowCount = 0 Then
            MsgBox("No Erased Object Found", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub
    'UNERASE ERASED OBJECT
    Private Sub ObjUne_Click(sender As Object, e As EventArgs) Handles ObjUne.Click
        Dim enti As Entity
        Dim ObjId As ObjectId

        'set cursor to wait
        Cursor = Cursors.WaitCursor
        DoEvents()

        'try to add layer
        If ResLay.Text <> "<ObjectLayer>" Then LayerCheckAddX(ResLay.Text)

        'identify working database
        Dim WkDb As Database = Application.DocumentManager.MdiActiveDocument.Database

        'start a transaction
        Using tr As Transaction = WkDb.TransactionManager.StartTransaction

            'suspend layout
            ResGrd.SuspendLayout()

            'loop for all selected record 
            For Y As Short = ResGrd.RowCount - 1 To 0 Step -1
                If ResGrd(0, Y).Value = True Then

                    'get entity handle
                    Dim EntHan As Long = ResGrd(1, Y).Value

                    'try to unerase
                    Try

                        'set entity not erased
                        ObjId = WkDb.GetObjectId(False, New Handle(EntHan), 0)
                        enti = tr.GetObject(ObjId, OpenMode.ForRead, True)
                        ' The entity is opened for read as erased and must be upgraded to write
                        ' before Erase can change it.
                        enti.UpgradeOpen()
                        ' Erase(False) clears the erased flag.
                        enti.Erase(False)

                        'move to layer if requested
                        If ResLay.Text <> "<ObjectLayer>" Then enti.Layer = ResLay.Text

                        'remove row
                        ResGrd.Rows.RemoveAt(Y)

                    Catch ex As Exception
                        ' A failed row stays in the grid in red, and the loop carries on with the
                        ' other ticked rows.
                        For X As Short = 0 To ResGrd.ColumnCount - 1
                            ResGrd(X, Y).Style.ForeColor = Color.Red
                        Next
                    End Try
                End If
            Next

            'resume layout
            ResGrd.ResumeLayout()

            'save current drawing
            tr.Commit()
        End Using

        'redraw screen
        Redraw(ActEdt, Nothing, 1)
        Cursor = Cursors.Default
        DoEvents()

    End Sub
    'SELECT ALL RECORDS
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click

        For I As Short = 0 To ResGrd.RowCount - 1
            ResGrd.Item(0, I).Value = True
        Next

    End Sub

#End Region

#Region " Help Generated Code "
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Opens help using ObjKey.
        ShowHelp(ActEdt, ObjKey)
    End Sub
#End Region

End Class
