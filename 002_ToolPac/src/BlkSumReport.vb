' Counts selected block inserts by block name, optionally split by the value of a matching dynamic
' block property, and lists the counts in a grid that the other buttons pass to the SupExtDataGrid
' helpers for the clipboard, a drawing table, Excel, Word, a file or the browser. The
' property-name patterns sit in the PrpMth text box. Their text is read from the registry on load
' and written back on close. SelObj_Click hides the form and reads every selected insert in one
' transaction. It tallies them in a sorted dictionary keyed by name or name¦value, then rebuilds
' the grid rows from that dictionary. The export buttons send whatever rows the last selection
' left in the grid.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports IntelliCAD
Imports IntelliCAD.DatabaseServices
Imports IntelliCAD.Geometry
Imports IntelliCAD.EditorInput
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.Interop

Imports vb07
Imports IntelliCAD.ApplicationServices.Application

Imports ToolpacStyleSupplimental
Imports ToolPacGeneralSupplimental
Imports ToolpacIcadSupplimental

Public Class BlkSumReport
    ''' <summary>
    ''' Shared key for the registry value and for the help topic.
    ''' </summary>
    Dim ObjKey As String = "BlkSumRep"
    Private Sub ClpCpy_Click(sender As Object, e As EventArgs) Handles ClpCpy.Click
        SupExtDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub DrwTbl_Click(sender As Object, e As EventArgs) Handles DrwTbl.Click
        ' The Symbol column is inserted at index 1 only for the send and removed right after, so
        ' the grid keeps its normal columns. A row named Door gets the cell text <<Door>>.
        If AddSym.Checked Then
            Dim DatCol As New DataGridViewTextBoxColumn
            DatCol.Name = "BlkSym"
            DatCol.HeaderText = "Symbol"
            PrcGrd.Columns.Insert(1, DatCol)
            For I As Short = 0 To PrcGrd.RowCount - 1
                PrcGrd.Item("BlkSym", I).Value = "<<" & PrcGrd.Item("BlkNam", I).Value & ">>"
            Next
            SupExtDataGrid.SendToTable(PrcGrd)
            PrcGrd.Columns.Remove("BlkSym")
        Else
            SupExtDataGrid.SendToTable(PrcGrd)
        End If
    End Sub

    Private Sub ExpExl_Click(sender As Object, e As EventArgs) Handles ExpExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub ExpWrd_Click(sender As Object, e As EventArgs) Handles ExpWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

    Private Sub FilSav_Click(sender As Object, e As EventArgs) Handles FilSav.Click
        Call SupExtDataGrid.SendToFile(PrcGrd)
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Save value
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PrpMth", PrpMth.Text)
    End Sub
    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'Retrieve value
        PrpMth.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PrpMth", "Visibility*,Lookup*")
    End Sub

    Private Sub Print_Click(sender As Object, e As EventArgs) Handles Print.Click
        Call SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub SelObj_Click(sender As Object, e As EventArgs) Handles SelObj.Click
        Dim ObjSel As List(Of Long)

        Me.Hide()

        Dim FltTyp(0) As Short
        Dim FltDat(0) As String

        ' Filter group code 0 is the entity type, so only INSERT entities (block references) can
        ' be picked.
        FltTyp(0) = 0
        FltDat(0) = "INSERT"
        ObjSel = AcdApp.PmtGetSelection("DS> Select Inserts ...", FltTyp, FltDat)

        If ObjSel.Count > 0 Then
            ' Each comma-separated entry is a Like pattern tested against property names. Spaces
            ' are not trimmed, so they become part of the pattern.
            Dim PrpMatch As New List(Of String)(PrpMth.Text.Split(","c))

            Dim BlkSum As New SortedDictionary(Of String, Integer)

            Dim AcDb As Teigha.DatabaseServices.Database
            Dim TrnMgr As Teigha.DatabaseServices.TransactionManager

            AcDb = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            TrnMgr = AcDb.TransactionManager

            Using AcTrn As Teigha.DatabaseServices.Transaction = TrnMgr.StartTransaction

                'Get each selected block reference
                For Each I As Long In ObjSel
                    ' The selection returns handles, which are turned back into ObjectIds before
                    ' opening.
                    Dim AcObId As ObjectId = AcDb.GetObjectId(False, New Handle(I), 0)
                    Dim BlkRef As BlockReference = AcObId.GetObject(OpenMode.ForRead)
                    'Open the block definition into memory
                    Dim BlkRec As BlockTableRecord = AcTrn.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead)

                    Dim ObjNam As String = ("")

                    If BlkRec.IsDynamicBlock Or BlkRec.IsAnonymous Then
                        ' Dynamic block variants get anonymous *U names, so the parent dynamic
                        ' definition supplies the name and all variants count together. Other
                        ' anonymous names are kept as they are.
                        If BlkRec.Name.StartsWith("*U") Then
                            Dim AcId As ObjectId = BlkRef.DynamicBlockTableRecord
                            ObjNam = CType(AcTrn.GetObject(AcId, OpenMode.ForRead, False), BlockTableRecord).Name
                        Else
                            ObjNam = BlkRec.Name
                        End If
                        If PrpMatch.Count > 0 Then
                            Dim BlkRefPrpCol As DynamicBlockReferencePropertyCollection = BlkRef.DynamicBlockReferencePropertyCollection
                            ' Only the first property whose name matches any pattern is appended.
                            ' Door with Visibility 900 becomes the key Door¦900 and is counted
                            ' apart from Door¦600.
                            For Each BlkRefPrp As DynamicBlockReferenceProperty In BlkRefPrpCol
                                Dim IsMat As Boolean = False
                                For Each Mat As String In PrpMatch
                                    If BlkRefPrp.PropertyName Like Mat Then
                                        IsMat = True
                                        Exit For
                                    End If
                                Next
                                If IsMat Then
                                    ObjNam = ObjNam & ("¦" & BlkRefPrp.Value)
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ObjNam = BlkRec.Name
                    End If

                    If SupExtStrings.IsValid(ObjNam) Then
                        ' The first sighting of a key starts at 1 and later ones add to it, so
                        ' three Door¦900 inserts give 3.
                        If Not BlkSum.ContainsKey(ObjNam) Then
                            BlkSum.Add(ObjNam, 1)
                        Else
                            BlkSum(ObjNam) += 1
                        End If
                    End If
                Next

                PrcGrd.SuspendLayout()
                PrcGrd.Rows.Clear()

                Dim AddPrp As Boolean = False
                ' Rows come out in key order, which groups equal names and then orders them by
                ' property value.
                For Each pair As KeyValuePair(Of String, Integer) In BlkSum
                    Dim BlkNam As String = pair.Key
                    Dim BlkPrp As String = ""
                    ' Keys are split back at ¦ into name and property. The property column is
                    ' shown only if at least one key carried a value.
                    If BlkNam.Contains("¦") Then
                        Dim TmpLst As New List(Of String)(BlkNam.Split("¦"c))
                        BlkNam = TmpLst(0)
                        BlkPrp = TmpLst(1)
                        AddPrp = True
                    End If
                    ' Columns are count, name, property and the block description looked up by
                    ' name.
                    PrcGrd.Rows.Add(New Object() {pair.Value, BlkNam, BlkPrp, GenOther.BlockDescGetX(BlkNam)})
                Next
                PrcGrd.Columns("BlkPrp").Visible = AddPrp
                PrcGrd.ResumeLayout()
            End Using
        End If
        ' The form reappears whether or not anything was selected.
        Me.Show()
    End Sub

End Class
