' Marks dimensions whose text replaces the measured value, and merges pairs of dimensions that
' share an extension point. Each command clears help through SetCommandHelp and prompts through
' the active editor. It then opens the picked entities for write inside one transaction on the
' active database and commits its edits together. FlagOverride counts and highlights text
' overrides; JoinTwoDims stretches one dimension over another and erases the second.
Imports System
Imports System.Type
Imports System.Object
Imports System.Collections.Generic

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Module DimCmdUtils

    Public Sub FlagOverride()
        Dim EdtObj As Editor = SupExtEditor.ActEdt
        SetCommandHelp(EdtObj, "")

        Using DbsTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim SlTypdVals As New List(Of TypedValue)
            ' DXF code 0 with "DIMENSION" limits the selection to dimension entities of every
            ' subtype.
            SlTypdVals.Add(New TypedValue(DxfCode.Start, "DIMENSION"))
            Dim SlFltr As New SelectionFilter(SlTypdVals.ToArray)
            Dim PmtSs As PromptSelectionResult = ActEdt.GetSelection(SlFltr)

            If PmtSs.Status = PromptStatus.OK Then

                Dim DimsCnt As Integer = 0
                Dim DimsIds As New List(Of ObjectId)(PmtSs.Value.GetObjectIds)
                For Each DimId As ObjectId In DimsIds

                    Dim CurDim As Dimension = DirectCast(DbsTrans.GetObject(DimId, OpenMode.ForWrite), Dimension)

                    Dim DimTxt As String = CurDim.DimensionText
                    ' "<>" stands for the measured value in dimension text, so text without it
                    ' hides the measurement; texts rejected by SupExtStrings.IsValid are not
                    ' counted.
                    If SupExtStrings.IsValid(DimTxt) AndAlso Not DimTxt.Contains("<>") Then
                        CurDim.Dimtfillclr = Autodesk.AutoCAD.Colors.Color.FromRgb(255, 0, 0)
                        ' A Dimtfill of 2 paints the text background with Dimtfillclr, here red,
                        ' instead of no fill (0) or the drawing background (1).
                        CurDim.Dimtfill = 2
                        DimsCnt += 1
                    End If

                Next

                ' Commit sits inside the OK branch, so a cancelled selection disposes the
                ' transaction with nothing written.
                DbsTrans.Commit()

                EchoString(ActEdt, "DS> Total of (" & DimsCnt.ToString & ") Dimensions Have Overrides !!!", True)

            End If

        End Using

    End Sub

    Public Sub JoinTwoDims()
        Dim EdtObj As Editor = SupExtEditor.ActEdt
        SetCommandHelp(EdtObj, "")

        Dim PmtEnts1 As New PromptEntityOptions(vbCrLf & "DS> Select First Dimension:")
        PmtEnts1.SetRejectMessage(vbCrLf & "Select only dimension objects !!!")
        ' Passing False as the exact-match flag also accepts subclasses such as aligned and
        ' rotated dimensions.
        PmtEnts1.AddAllowedClass(GetType(Dimension), False)
        Dim DimEnt1 As PromptEntityResult = ActEdt.GetEntity(PmtEnts1)

        If (DimEnt1.Status = PromptStatus.OK) Then

            Dim PmtEnts2 As New PromptEntityOptions(vbCrLf & "DS> Select Second Dimension:")
            PmtEnts2.SetRejectMessage(vbCrLf & "Select only dimension objects !!!")
            PmtEnts2.AddAllowedClass(GetType(Dimension), False)
            Dim DimEnt2 As PromptEntityResult = ActEdt.GetEntity(PmtEnts2)

            If (DimEnt2.Status = PromptStatus.OK) Then

                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

                    ' GetObject without a transaction argument opens through the top transaction,
                    ' which is Trans here.
                    Dim Dim1 As Dimension = DirectCast(DimEnt1.ObjectId.GetObject(OpenMode.ForWrite), Dimension)
                    Dim Dim2 As Dimension = DirectCast(DimEnt2.ObjectId.GetObject(OpenMode.ForWrite), Dimension)

                    ' Both dimensions must be aligned or both rotated; a mixed pair or any other
                    ' kind is left as it is.
                    If TypeOf Dim1 Is AlignedDimension And TypeOf Dim2 Is AlignedDimension Then
                        Dim AlgDim1 As AlignedDimension = DirectCast(Dim1, AlignedDimension)
                        Dim AlgDim2 As AlignedDimension = DirectCast(Dim2, AlignedDimension)
                        ' A dimension from A to B followed by one from B to C becomes a single
                        ' dimension from A to C. The second branch handles the reverse order: C to
                        ' A before A to B gives C to B.
                        If AlgDim1.XLine2Point.Equals(AlgDim2.XLine1Point) Then
                            AlgDim1.XLine2Point = AlgDim2.XLine2Point
                            AlgDim2.Erase()
                        ElseIf AlgDim1.XLine1Point.Equals(AlgDim2.XLine2Point) Then
                            AlgDim1.XLine1Point = AlgDim2.XLine1Point
                            AlgDim2.Erase()
                        End If
                    ElseIf TypeOf Dim1 Is RotatedDimension And TypeOf Dim2 Is RotatedDimension Then
                        Dim RotDim1 As RotatedDimension = DirectCast(Dim1, RotatedDimension)
                        Dim RotDim2 As RotatedDimension = DirectCast(Dim2, RotatedDimension)
                        If RotDim1.XLine2Point.Equals(RotDim2.XLine1Point) Then
                            RotDim1.XLine2Point = RotDim2.XLine2Point
                            RotDim2.Erase()
                        ElseIf RotDim1.XLine1Point.Equals(RotDim2.XLine2Point) Then
                            RotDim1.XLine1Point = RotDim2.XLine1Point
                            RotDim2.Erase()
                        End If
                    End If

                    ' Commit runs even when no endpoints matched, in which case nothing was
                    ' modified.
                    Trans.Commit()

                End Using
            End If
        End If
    End Sub

End Module
