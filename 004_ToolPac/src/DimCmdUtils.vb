' Provides two commands for editing dimension objects. FlagOverride lets the user select
' dimensions, then opens each one for write inside a single transaction. It gives a red text
' background to those whose text replaces the measured value, then reports how many it marked.
' JoinTwoDims asks for two dimensions. If both are aligned or both are rotated, and an end of one
' meets the facing end of the other, it stretches the first over the second and erases the second.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Public Module DimCmdUtils
    Sub FlagOverride()
        Call SetCommandHelp(ActEdt, "")
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim tpval As New List(Of TypedValue)
            ' DXF group code 0 filters by entity type, and "DIMENSION" matches every dimension
            ' subtype, so the cast to Dimension below holds for each selected ID.
            tpval.Add(New TypedValue(0, "DIMENSION"))
            Dim dimSelectFilter As SelectionFilter = New SelectionFilter(tpval.ToArray)
            Dim dimSelectRes As PromptSelectionResult
            dimSelectRes = ActEdt.GetSelection(dimSelectFilter)
            If dimSelectRes.Status = PromptStatus.OK Then
                Dim counter As Integer = 0
                Dim dimIDs As New List(Of ObjectId)(dimSelectRes.Value.GetObjectIds)
                For Each dimID As ObjectId In dimIDs
                    Dim [dim] As Dimension = CType(tr.GetObject(dimID, OpenMode.ForWrite), Dimension)
                    Dim dimText As String = [dim].DimensionText
                    ' Text that still contains "<>" shows the measured value, so only texts that
                    ' fully replace it get flagged.
                    If IsValid(dimText) AndAlso Not dimText.Contains("<>") Then
                        [dim].Dimtfillclr = Color.FromRgb(255, 0, 0)
                        ' Fill mode 2 makes the dimension use the Dimtfillclr colour set just
                        ' above instead of the drawing background colour.
                        [dim].Dimtfill = 2
                        counter += 1
                    End If
                Next
                ' Commit is reached only after a successful selection, and a cancelled prompt
                ' leaves the transaction disposed uncommitted.
                tr.Commit()
                Call EchoString(ActEdt, "DS> Total of (" & counter.ToString & ") Dimensions Have Overrides !!!", True)
            End If
        End Using
    End Sub
    Sub JoinTwoDims()
        Call SetCommandHelp(ActEdt, "")
        Dim Prmdim01 As New PromptEntityOptions(vbCrLf & "DS> Select First Dimension:")
        Prmdim01.SetRejectMessage(vbCrLf & "Select only dimension objects !!!") : Prmdim01.AddAllowedClass(GetType(Dimension), False)
        Dim Resdim01 As PromptEntityResult = ActEdt.GetEntity(Prmdim01)
        If Resdim01.Status = PromptStatus.OK Then
            Dim Prmdim02 As New PromptEntityOptions(vbCrLf & "DS> Select Second Dimension:")
            Prmdim02.SetRejectMessage(vbCrLf & "Select only dimension objects !!!") : Prmdim02.AddAllowedClass(GetType(Dimension), False)
            Dim Resdim02 As PromptEntityResult = ActEdt.GetEntity(Prmdim02)
            If Resdim02.Status = PromptStatus.OK Then
                Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' ObjectId.GetObject opens through the top transaction, so these calls must
                    ' stay inside this Using block.
                    Dim dm01 As Dimension = CType(Resdim01.ObjectId.GetObject(OpenMode.ForWrite), Dimension)
                    Dim dm02 As Dimension = CType(Resdim02.ObjectId.GetObject(OpenMode.ForWrite), Dimension)
                    If TypeOf (dm01) Is AlignedDimension And TypeOf (dm02) Is AlignedDimension Then
                        Dim dmadm01 As AlignedDimension = CType(dm01, AlignedDimension)
                        Dim dmadm02 As AlignedDimension = CType(dm02, AlignedDimension)
                        ' For example, a first dimension from (0,0) to (5,0) and a second from
                        ' (5,0) to (9,0) share (5,0), so the first ends up spanning (0,0) to
                        ' (9,0).
                        If dmadm01.XLine2Point.Equals(dmadm02.XLine1Point) Then
                            dmadm01.XLine2Point = dmadm02.XLine2Point
                            dmadm02.Erase()
                        ElseIf dmadm01.XLine1Point.Equals(dmadm02.XLine2Point) Then
                            dmadm01.XLine1Point = dmadm02.XLine1Point
                            dmadm02.Erase()
                        End If
                    ElseIf TypeOf (dm01) Is RotatedDimension And TypeOf (dm02) Is RotatedDimension Then
                        Dim rtdm01 As RotatedDimension = CType(dm01, RotatedDimension)
                        Dim rtdm02 As RotatedDimension = CType(dm02, RotatedDimension)
                        If rtdm01.XLine2Point.Equals(rtdm02.XLine1Point) Then
                            rtdm01.XLine2Point = rtdm02.XLine2Point
                            rtdm02.Erase()
                        ElseIf rtdm01.XLine1Point.Equals(rtdm02.XLine2Point) Then
                            rtdm01.XLine1Point = rtdm02.XLine1Point
                            rtdm02.Erase()
                        End If
                    End If
                    ' The transaction commits even when the types differ or no ends meet, in which
                    ' case nothing was changed.
                    tr.Commit()
                End Using
            End If
        End If
    End Sub
End Module
