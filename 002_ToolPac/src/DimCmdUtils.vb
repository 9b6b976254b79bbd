' Two editor commands that act on dimension entities in the active drawing. FlagOverride takes a
' selection filtered to dimensions and gives each one with typed-over text a red text background,
' then reports how many it changed. JoinTwoDims asks for two dimensions, and when both are of the
' same supported kind and share an end point, it extends the first to cover both and erases the
' second. Each command commits its changes in a single transaction.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput

Public Module DimCmdUtils

    Public Sub FlagOverride()

        SetCommandHelp(ActEdt, String.Empty)

        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim sle = New List(Of TypedValue)
            ' DXF group code 0 matches the entity type name, so only dimension entities can be
            ' selected.
            sle.Add(New TypedValue(0, "DIMENSION"))

            Dim go As New SelectionFilter(sle.ToArray)

            Dim PrmSelRes As PromptSelectionResult = ActEdt.GetSelection(go)
            ' Leaving here disposes the transaction without a commit, so nothing in the drawing
            ' changes.
            If PrmSelRes.Status <> PromptStatus.OK Then Exit Sub

            Dim Count As Integer = 0

            For Each objId As ObjectId In New List(Of ObjectId)(PrmSelRes.Value.GetObjectIds)

                Dim Dim1 As Dimension = Tr.GetObject(objId, OpenMode.ForWrite)
                Dim sDText1 As String = Dim1.DimensionText

                If Not IsValid(sDText1) Then Continue For
                ' "<>" stands for the measured value, so text containing it still shows the
                ' measurement and is not counted; for example "<> TYP" is skipped and "12.50" is
                ' flagged.
                If sDText1.Contains("<>") Then Continue For

                ' This colour only shows because Dimtfill is set to 2 on the next line.
                Dim1.Dimtfillclr = Teigha.Colors.Color.FromRgb(255, 0, 0)
                Dim1.Dimtfill = 2 'dimension text background will show up with this setting

                Count += 1

            Next

            Tr.Commit()

            EchoString(ActEdt, "DS> Total of (" & Count.ToString & ") Dimensions Have Overrides !!!", True)

        End Using

    End Sub

    Public Sub JoinTwoDims()

        SetCommandHelp(ActEdt, String.Empty)

        Dim velo1 = New PromptEntityOptions(vbCrLf + "DS> Select First Dimension:")
        velo1.SetRejectMessage(vbCrLf + "Select only dimension objects !!!")
        velo1.AddAllowedClass(GetType(Dimension), False)
        Dim result1 As PromptEntityResult = ActEdt.GetEntity(velo1)

        If Not result1.Status = PromptStatus.OK Then Exit Sub

        Dim velo2 = New PromptEntityOptions(vbCrLf + "DS> Select Second Dimension:")
        velo2.SetRejectMessage(vbCrLf + "Select only dimension objects !!!")
        velo2.AddAllowedClass(GetType(Dimension), False)
        Dim result2 As PromptEntityResult = ActEdt.GetEntity(velo2)

        If Not result2.Status = PromptStatus.OK Then Exit Sub

        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim dim1 As Dimension = result1.ObjectId.GetObject(OpenMode.ForWrite)
            Dim dim2 As Dimension = result2.ObjectId.GetObject(OpenMode.ForWrite)

            ' Mixed or other dimension kinds fall through, and the commit then leaves both
            ' dimensions unchanged.
            If (TypeOf dim1 Is AlignedDimension And TypeOf dim2 Is AlignedDimension) Then

                Dim dimA As AlignedDimension = dim1
                Dim dimB As AlignedDimension = dim2
                ' The test is an exact point match with no tolerance. For example, if A runs
                ' (0,0)-(10,0) and B runs (10,0)-(25,0), A becomes (0,0)-(25,0) and B is erased.
                If dimA.XLine2Point.Equals(dimB.XLine1Point) Then
                    dimA.XLine2Point = dimB.XLine2Point
                    dimB.Erase()
                ElseIf dimA.XLine1Point.Equals(dimB.XLine2Point) Then
                    dimA.XLine1Point = dimB.XLine1Point
                    dimB.Erase()
                End If

            ElseIf (TypeOf dim1 Is RotatedDimension And TypeOf dim2 Is RotatedDimension) Then

                Dim dimA As RotatedDimension = dim1
                Dim dimB As RotatedDimension = dim2
                ' This works the same way as the aligned case above.
                If dimA.XLine2Point.Equals(dimB.XLine1Point) Then
                    dimA.XLine2Point = dimB.XLine2Point
                    dimB.Erase()
                ElseIf dimA.XLine1Point.Equals(dimB.XLine2Point) Then
                    dimA.XLine1Point = dimB.XLine1Point
                    dimB.Erase()
                End If

            End If

            Tr.Commit()

        End Using

    End Sub

End Module
