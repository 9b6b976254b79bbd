Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports ToolPac

''' Find with line, handle paste, multiple edit and purging unused xrefs.
Public Class AnnotationFindPasteEditTests

    <Fact>
    Public Sub AnnFndLinMatchesTheFindStringAsPlainText()
        ' The find string 1.5 would also match 105 if its dot were read as a pattern wildcard, so
        ' exactly one line proves the text is matched literally; the answers give the two texts,
        ' the find string and the base point 100,50.
        Using s As New HostSession({"DBText|30||Layer=0|TextString=1.5|Position=0,0,0|Height=2.5",
                                    "DBText|31||Layer=0|TextString=105|Position=0,10,0|Height=2.5"}, "30 31", "1.5", "100,50")
            AnnCmdUtils.FindWithLine()
            Dim ln = Assert.Single(DrawingObjects.ModelSpace(s.Database).OfType(Of Line)())
            ' The single line ends at the position of text 30, the one that reads 1.5, and not at
            ' text 31 at 0,10.
            Assert.Equal(New Point3d(0, 0, 0), ln.EndPoint)
        End Using
    End Sub

    <Fact>
    Public Sub AnnHndPstTakesATextBetweenAsterisksAsText()
        ' Text 30 reads *draft*, which has the same asterisk-wrapped shape as the handle markers
        ' that HandleCopy writes, so the paste must treat it as ordinary text.
        Using s As New HostSession({"DBText|30||Layer=0|TextString=*draft*|Position=0,0,0|Height=2.5",
                                    "DBText|31||Layer=0|TextString=old|Position=0,10,0|Height=2.5"}, "Normal", "30 31")
            AnnCmdUtils.HandleCopy()
            ' Changing old to new on the clipboard is the edit that HandlePaste must write back.
            Clipboard.SetText(Clipboard.GetText().Replace("old", "new"))
            AnnCmdUtils.HandlePaste()
            Assert.Equal("new", DrawingObjects.Obj(Of DBText)(s.Database, &H31).TextString)
            Assert.Equal("*draft*", DrawingObjects.Obj(Of DBText)(s.Database, &H30).TextString)
        End Using
    End Sub

    <Fact>
    Public Sub AnnHndCpyCarriesAMultileaderTextBackByTheMultileadersHandle()
        ' The multileader keeps its text in its MText, so the copy and paste must reach that
        ' content through the multileader's own handle while plain text 31 stays as it is.
        Using s As New HostSession({"MLeader|30||Layer=0|LineLeader=0|LineCounts=2|LineVertices=7,2,0;10,10,0|LeaderDoglegs=1,0,0|TextContents=old|TextLocation=20,10,0",
                                    "DBText|31||Layer=0|TextString=keep|Position=0,10,0|Height=2.5"}, "Normal", "30 31")
            AnnCmdUtils.HandleCopy()
            Clipboard.SetText(Clipboard.GetText().Replace("old", "new"))
            AnnCmdUtils.HandlePaste()
            Assert.Equal("new", DrawingObjects.Obj(Of MLeader)(s.Database, &H30).MText.Contents)
            Assert.Equal("keep", DrawingObjects.Obj(Of DBText)(s.Database, &H31).TextString)
        End Using
    End Sub

    <Fact>
    Public Sub AnnEdtMulKeepsTheMeasurementOfADimensionRowLeftAsItWas()
        Using s As New HostSession({"RotatedDimension|40||Layer=0|XLine1Point=0,0,0|XLine2Point=10,0,0|DimLinePoint=0,5,0"}, "40")
            Dim done = False
            DialogAnswers.RunAnswering(Sub() Bricscad.ApplicationServices.Application.ShowModalDialog(New AnnEditMulti()),
                                       Sub(f)
                                           ' Skipping the form while it is hidden, and on any pass
                                           ' after the first, limits the edit to one pass over the
                                           ' visible dialog.
                                           If Not f.Visible OrElse done Then Return
                                           done = True
                                           Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
                                           ' Column 1 of row 0 is opened for editing and closed
                                           ' again without a value being typed, so the grid sees
                                           ' an edit that changes nothing.
                                           grid.CurrentCell = grid(1, 0)
                                           grid.BeginEdit(True)
                                           grid.EndEdit()
                                           Ctl(Of Button)(f, "Accept").PerformClick()
                                       End Sub)
            Assert.True(done)
            ' An empty DimensionText means no override, so the dimension still shows its measured
            ' length of 10.
            Assert.Equal("", DrawingObjects.Obj(Of RotatedDimension)(s.Database, &H40).DimensionText)
        End Using
    End Sub

    <Fact>
    Public Sub XrfPurUnuKeepsAnXrefInsertedOnlyInsideABlock()
        ' Block 40 has a PathName and so is an xref; it is inserted only by reference 45, which is
        ' owned by block FRAME, and reference 50 places FRAME in model space.
        Dim lines = {"BlockTableRecord|40|1|Name=SITE|PathName=site.dwg",
                     "BlockTableRecord|44|1|Name=FRAME",
                     "BlockReference|45|44|Layer=0|BlockTableRecord=40|Position=0,0,0",
                     "BlockReference|50||Layer=0|BlockTableRecord=44|Position=0,0,0"}
        Using s As New HostSession(lines)
            XrefCmdUtils.PurgeUnused()
            ' No Detaching message and an unerased block 40 show that the purge counted the nested
            ' insert as a use.
            Assert.DoesNotContain("Detaching", s.Output)
            Assert.False(DrawingObjects.Obj(Of BlockTableRecord)(s.Database, &H40).IsErased)
        End Using
    End Sub
End Class
