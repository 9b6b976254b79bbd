' A form that freezes or thaws chosen layers inside the viewports of chosen paper-space layouts of
' the active drawing. On load it fills one list with layout names and another with layer names,
' and the select-all and clear buttons change which items are chosen in those lists. The freeze
' and thaw buttons share one handler. It collects the chosen layer ids, walks every entity of each
' chosen layout's block record, and applies the change to each viewport it finds, all inside one
' transaction. It then echoes a summary to the command line.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class LyoViewPortLayVis
    ''' <summary>
    ''' Key handed to the help routine so it can find this tool's help entry.
    ''' </summary>
    Private ObjKey As String = "LyoVptVis"
    ''' <summary>
    ''' Sender.Name picks the action, either "LayFrz" or "LayThw". Layouts are checked before
    ''' layers, so when both lists are empty only "No Layouts Selected" is shown.
    ''' </summary>
    Private Sub DoProc_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles LayFrz.Click, LayThw.Click
        Dim TarDbs As Database

        If LyoLst.SelectedItems.Count > 0 Then
            If LayLst.SelectedItems.Count > 0 Then
                TarDbs = DocumentManager.MdiActiveDocument.Database
                Using TrsAct As Transaction = TarDbs.TransactionManager.StartTransaction
                    Dim LyoDic As DBDictionary = DirectCast(TarDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
                    Dim LayTbl As LayerTable = DirectCast(TarDbs.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                    Dim LayLck As New ObjectIdCollection
                    For i As Integer = 0 To LayLst.Items.Count - 1
                        If LayLst.GetSelected(i) = True Then
                            Dim LayTrc As LayerTableRecord
                            Dim LayNam As String
                            LayNam = LayLst.Items(i)
                            LayTrc = TrsAct.GetObject(LayTbl(LayNam), OpenMode.ForWrite)
                            ' The ids are gathered once and reused for every viewport in every
                            ' chosen layout.
                            LayLck.Add(LayTrc.ObjectId)
                        End If
                    Next
                    For i As Integer = 0 To LyoLst.Items.Count - 1
                        If LyoLst.GetSelected(i) = True Then
                            Dim LoyNam As String
                            Dim LoyTrc As Layout
                            Dim BlkTrc As BlockTableRecord
                            LoyNam = LyoLst.Items(i)
                            LoyTrc = LyoDic(LoyNam).GetObject(OpenMode.ForRead)
                            BlkTrc = LoyTrc.BlockTableRecordId.GetObject(OpenMode.ForRead)
                            ' This loop visits every entity in the layout's block, not only
                            ' viewports. GetObject is called with openErased False and
                            ' forceOpenOnLockedLayer True, so viewports on locked layers can still
                            ' be opened for write.
                            For Each ObjTrc As ObjectId In BlkTrc
                                Dim VptObj As Entity = ObjTrc.GetObject(OpenMode.ForWrite, False, True)
                                If TypeOf VptObj Is Viewport Then
                                    Dim VpoTrc As Viewport = VptObj
                                    If Sender.Name = "LayFrz" Then
                                        ' A fresh enumerator is taken for each viewport, so each
                                        ' one receives the full set of layer ids.
                                        VpoTrc.FreezeLayersInViewport(LayLck.GetEnumerator)
                                    ElseIf Sender.Name = "LayThw" Then
                                        VpoTrc.ThawLayersInViewport(LayLck.GetEnumerator)
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' There is a single commit for all layouts. If anything throws before this
                    ' point, disposing the transaction discards every viewport change.
                    TrsAct.Commit()
                End Using

                Dim TarEdt As Editor = SupExtEditor.ActEdt
                ' The counts come from the list selections, not from viewports actually changed.
                ' For example, 3 layers and 2 layouts give "Total of (3) Layers changed in (2)
                ' Layouts." even if a layout holds no viewport.
                SupExtEditor.EchoString(TarEdt, "DS> Total of (" + LayLst.SelectedItems.Count.ToString + ") Layers changed " +
                                        "in (" + LyoLst.SelectedItems.Count.ToString + ") Layouts.", True)
            Else
                MsgBox("No Layers Selected", MsgBoxStyle.Exclamation, Text)
            End If
        Else
            MsgBox("No Layouts Selected", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub
    Private Sub LyoClr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LyoClr.Click
        SupGenForms.SelectNone(LyoLst)
    End Sub
    Private Sub LyoSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LyoSel.Click
        SupGenForms.SelectAll(LyoLst)
    End Sub
    Private Sub LayClr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayClr.Click
        SupGenForms.SelectNone(LayLst)
    End Sub
    Private Sub LaySel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LaySel.Click
        SupGenForms.SelectAll(LayLst)
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Me.Load
        ' Both lists are built while a transaction on the active database is open.
        Using UseTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            LyoLst.Items.AddRange(SupExtEditor.LayoutList(SupExtEditor.ActEdt).ToArray)
            LayLst.Items.AddRange(SupExtDatabase.LayerList(SupExtDatabase.ActDbs, True).ToArray)
            UseTrn.Commit()
        End Using

        ' "Model" is removed by name after loading, so only paper-space layouts can be chosen.
        LyoLst.Items.Remove("Model")

        ' enables keypreview so that Escape closes the form
        Me.KeyPreview = True
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Uses ObjKey to open this tool's help for the current editor.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
