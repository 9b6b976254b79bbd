' Dialog for assigning named views to a layout: on load it fills one list with views and another
' with layouts, and on accept it calls ViewSetLayoutX for each selected view with the chosen
' layout while driving a progress display, then closes.
Imports Teigha.Colors
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Bricscad.Windows

Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Windows.Forms.Form


Partial Public Class DisVueSetLayout
    Inherits Form


    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' Read once, so every selected view gets the same layout name.
        Dim CurLyo = LyoLst.Text

        ' The progress total is the full item count, not the selected count.
        ProgressInit(ActEdt, "Processing", VueLst.Items.Count)

        For Idx = 0 To VueLst.Items.Count - 1

            If VueLst.GetSelected(Idx) Then
                ViewSetLayoutX(CStr(VueLst.Items.Item(Idx)), CurLyo)
            End If

            ' Bumped outside the If so progress reaches its total even when items are skipped.
            ProgressBump(ActEdt)

        Next

        ProgressStop(ActEdt)

        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click

        ShowHelp(ActEdt, "vuesetlyo.htm")

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Both lists are filled while this transaction is open.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

            VueLst.Items.AddRange(ViewListX.ToArray)

            LyoLst.Items.AddRange(LayoutList(ActEdt).ToArray)

            Trans.Commit()

        End Using

    End Sub


End Class
