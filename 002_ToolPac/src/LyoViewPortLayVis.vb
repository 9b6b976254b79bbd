' A form that freezes or thaws the chosen layers in the viewports of the chosen layouts. On load
' it fills one list with layout names (without "Model") and one with layer names. The select-all
' and clear buttons change only the list selections. Both the freeze and the thaw button run one
' handler, which picks the action from the sender's Name. All changes are made in one transaction,
' and a summary is echoed afterwards.
Imports Teigha.DatabaseServices
Public Class LyoViewPortLayVis
    ''' <summary>
    ''' Help key that ShowHelp receives when the help button is pressed.
    ''' </summary>
    Private ObjKey As String = "LyoVptVis"
    ''' <summary>
    ''' The handler is shared by LayFrz and LayThw, so renaming either control breaks the
    ''' Sender.Name branch below.
    ''' </summary>
    Private Sub DoProc_Click(Sender As Object, e As EventArgs) Handles LayFrz.Click, LayThw.Click
        Dim SupLayName As String
        If LyoLst.SelectedItems.Count > 0 Then   'check there is at least one layout selected'
            If LayLst.SelectedItems.Count > 0 Then   'check there is at least one layer selected'
                Dim AcDbs As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using AcTrs As Transaction = AcDbs.TransactionManager.StartTransaction   'start the layer operations transaction'
                    ' Search and Pickup All Layouts'

                    Dim AcLyD As DBDictionary = AcDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead)
                    Dim AcLyT As LayerTable = AcDbs.LayerTableId.GetObject(OpenMode.ForRead)

                    ' Layer ids are gathered once and reused for every viewport in every selected
                    ' layout.
                    Dim ALcllr As New ObjectIdCollection   'Layers collector'

                    For LayLstintIte As Integer = 0 To LayLst.Items.Count - 1   'collect selected layers'
                        If LayLst.GetSelected(LayLstintIte) = True Then
                            SupLayName = LayLst.Items(LayLstintIte)
                            ' The list text is used as the LayerTable key, so each listed name
                            ' must still exist in the drawing.
                            Dim AcLyR As LayerTableRecord = AcTrs.GetObject(AcLyT.Item(SupLayName), OpenMode.ForWrite)
                            ALcllr.Add(AcLyR.ObjectId)
                        End If
                    Next

                    For LyoLstintIte As Integer = 0 To LyoLst.Items.Count - 1   'collect selected layouts'
                        If LyoLst.GetSelected(LyoLstintIte) = True Then
                            SupLayName = LyoLst.Items(LyoLstintIte)

                            ' The layout name is the key into the layout dictionary, and its block
                            ' record holds that layout's entities.
                            Dim AcBTRid As ObjectId = CType(AcLyD.Item(SupLayName).GetObject(OpenMode.ForRead), Layout).BlockTableRecordId
                            Dim AcBTR As BlockTableRecord = AcBTRid.GetObject(OpenMode.ForRead)

                            For Each AcObID As ObjectId In AcBTR
                                ' Arguments are false for erased objects and true to open entities
                                ' on locked layers.
                                Dim AcEnt As Entity = AcObID.GetObject(OpenMode.ForWrite, False, True)
                                ' Every Viewport entity in the layout is changed, with no
                                ' filtering by viewport.
                                If TypeOf AcEnt Is Viewport Then
                                    Dim AcVpt As Viewport = AcEnt
                                    If Sender.Name = "LayFrz" Then
                                        ' A fresh enumerator is passed to each viewport so that
                                        ' each one sees the full layer list.
                                        AcVpt.FreezeLayersInViewport(ALcllr.GetEnumerator)
                                    ElseIf Sender.Name = "LayThw" Then
                                        AcVpt.ThawLayersInViewport(ALcllr.GetEnumerator)
                                    End If
                                End If
                            Next

                        End If
                    Next

                    ' Nothing is committed until every layout is done; an exception leaves Using
                    ' without Commit, so no change is kept.
                    AcTrs.Commit()
                End Using
                ' The counts are list selections, not the number of viewports actually changed.
                EchoString(ActEdt(), "DS> Total of (" & LayLst.SelectedItems.Count.ToString & ") Layers changed in (" & LyoLst.SelectedItems.Count.ToString & ") Layouts.", True)
            Else
                MsgBox("No Layers Selected", vbExclamation, Text)
            End If
        Else
            MsgBox("No Layouts Selected", vbExclamation + vbOKOnly, Me.Text)
        End If

    End Sub
    Private Sub LyoClr_Click(sender As Object, e As EventArgs) Handles LyoClr.Click
        SelectNone(LyoLst)
    End Sub
    Private Sub LyoSel_Click(sender As Object, e As EventArgs) Handles LyoSel.Click
        SelectAll(LyoLst)
    End Sub
    Private Sub LayClr_Click(sender As Object, e As EventArgs) Handles LayClr.Click
        SelectNone(LayLst)
    End Sub
    Private Sub LaySel_Click(sender As Object, e As EventArgs) Handles LaySel.Click
        SelectAll(LayLst)
    End Sub
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()   ' Close on "Esc" press'
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Using AcTrs As Transaction = ActDbs.TransactionManager.StartTransaction   'start the layer operations transaction'
            LyoLst.Items.AddRange(LayoutList(ActEdt).ToArray)
            LayLst.Items.AddRange(LayerList(ActDbs, True).ToArray)
            AcTrs.Commit()
        End Using
        ' Removing "Model" keeps model space out of the layout choices.
        LyoLst.Items.Remove("Model")
        ' KeyPreview lets the form receive Esc even when a list has focus.
        Me.KeyPreview = True
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
