' Shows the properties of user-selected drawing entities in a grid, one row per entity of a chosen
' type and one column per property, and passes that grid on to clipboard, table, Excel, Word, file
' or browser output. The load handler fills a list of property names to leave out, and the
' selection handler records the picked object ids. It also records, per runtime type name, a
' ¦-joined list of the kept property names and fills the type list. Picking a type then reads the
' stored ids again in a new transaction and fills the grid by reflection, so a selection must come
' before a type can be chosen.
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Public Class InqGridList
    ''' <summary>
    ''' Property names that get no grid column; they are checked only while column headers are built
    ''' at selection time.
    ''' </summary>
    Dim ExcLst As New List(Of String)
    ''' <summary>
    ''' Ids from the last accepted selection, of every type mixed together; the grid filter picks
    ''' out one type later.
    ''' </summary>
    Dim HndCol As New List(Of Teigha.DatabaseServices.ObjectId)
    ''' <summary>
    ''' Runtime type name to its ¦-joined property names; the key set always matches the items of
    ''' the type list.
    ''' </summary>
    Dim HdrCol As New Dictionary(Of String, String)
    ''' <summary>
    ''' Key handed to the help display.
    ''' </summary>
    Dim ObjKey As String = "InqGrdLst"

    Private Sub ClpCpy_Click(sender As Object, e As EventArgs) Handles ClpCpy.Click
        SupExtDataGrid.Copy(PrcGrd)
    End Sub
    Private Sub DrwTbl_Click(sender As Object, e As EventArgs) Handles DrwTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub
    Private Sub ExpExl_Click(sender As Object, e As EventArgs) Handles ExpExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub
    Private Sub ExpWrd_Click(sender As Object, e As EventArgs) Handles ExpWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub
    Private Sub FilSav_Click(sender As Object, e As EventArgs) Handles FilSav.Click
        SupExtDataGrid.SendToFile(PrcGrd)
    End Sub
    ''' <summary>
    ''' Runs before any selection, so every header list built later already leaves out these names.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Properties left out of the grid
        ExcLst.Add("AcadObject")
        ExcLst.Add("AlignChange")
        ExcLst.Add("AnonymousBlockTableRecord")
        ExcLst.Add("AutoDelete")
        ExcLst.Add("BlockBegin")
        ExcLst.Add("BlockEnd")
        ExcLst.Add("BlockId")
        ExcLst.Add("CastShadows")
        ExcLst.Add("ClassID")
        ExcLst.Add("CloneMeForDragging")
        ExcLst.Add("CollisionType")
        ExcLst.Add("ColorChange")
        ExcLst.Add("CompoundObjectTransform")
        ExcLst.Add("Database")
        ExcLst.Add("DimstyleData")
        ExcLst.Add("Drawable")
        ExcLst.Add("DrawableType")
        ExcLst.Add("Ecs")
        ExcLst.Add("EndParam")
        ExcLst.Add("EntityColor")
        ExcLst.Add("ExtensionDictionary")
        ExcLst.Add("FitData")
        ExcLst.Add("FontChange")
        ExcLst.Add("Hyperlinks")
        ExcLst.Add("Id")
        ExcLst.Add("IsCancelling")
        ExcLst.Add("IsDisposed")
        ExcLst.Add("IsEraseStatusToggled")
        ExcLst.Add("IsErased")
        ExcLst.Add("IsModifiedGraphics")
        ExcLst.Add("IsModifiedXData")
        ExcLst.Add("IsNewObject")
        ExcLst.Add("IsNotifying")
        ExcLst.Add("IsNotifyEnabled")
        ExcLst.Add("IsObjectIdsInFlux")
        ExcLst.Add("IsPersistent")
        ExcLst.Add("IsReadEnabled")
        ExcLst.Add("IsReallyClosing")
        ExcLst.Add("IsTransactionResident")
        ExcLst.Add("IsUndoing")
        ExcLst.Add("IsWriteEnabled")
        ExcLst.Add("HasSaveVersionOverride")
        ExcLst.Add("HeightChange")
        ExcLst.Add("LayerId")
        ExcLst.Add("LineBreak")
        ExcLst.Add("LinetypeId")
        ExcLst.Add("MaterialId")
        ExcLst.Add("MaterialMapper")
        ExcLst.Add("NonBreakSpace")
        ExcLst.Add("NurbsData")
        ExcLst.Add("ObliqueChange")
        ExcLst.Add("ObjectBirthVersion")
        ExcLst.Add("OverlineOff")
        ExcLst.Add("OverlineOn")
        ExcLst.Add("OwnerId")
        ExcLst.Add("ParagraphBreak")
        ExcLst.Add("PlotStyleNameId")
        ExcLst.Add("ReceiveShadows")
        ExcLst.Add("Spline")
        ExcLst.Add("StackStart")
        ExcLst.Add("StartParam")
        ExcLst.Add("TextStyleId")
        ExcLst.Add("TrackChange")
        ExcLst.Add("TreatAsBlockRefForExplode")
        ExcLst.Add("UndoFiler")
        ExcLst.Add("UnderlineOff")
        ExcLst.Add("UnderlineOn")
        ExcLst.Add("UnmanagedObject")
        ExcLst.Add("WidthChange")
    End Sub
    Private Sub Print_Click(sender As Object, e As EventArgs) Handles Print.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub
    Private Sub ObjTyp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ObjTyp.SelectedIndexChanged
        ' The selected text is always a key here, because type names enter the list and this
        ' dictionary together; sorting gives alphabetical column order.
        Dim HdrLst As New List(Of String)(HdrCol(ObjTyp.Text).Split("¦"c))
        HdrLst.Sort()

        Dim TemDtb As New DataTable

        For Each FldNam As String In HdrLst
            TemDtb.Columns.Add(FldNam, GetType(System.String))
        Next

        ' Entities are only read here; the transaction is committed after the grid is filled.
        Using Tra As Transaction = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            ' The progress total is every stored id, not just those of the chosen type, and each
            ' one is bumped below.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Populating: ", HndCol.Count)

            For Each Hnd As Teigha.DatabaseServices.ObjectId In HndCol
                Dim Ent As Teigha.DatabaseServices.Entity = Tra.GetObject(Hnd, OpenMode.ForRead, False)

                ' Rows are added only for entities whose runtime type name matches the choice
                ' exactly.
                If Ent.GetType.Name = ObjTyp.Text Then
                    Dim NewRow As DataRow = TemDtb.Rows.Add
                    ' Every property is read, excluded ones too; writing one of those to the row
                    ' fails for lack of a column, and the empty catch drops it.
                    For Each EntPrp As System.Reflection.PropertyInfo In Ent.GetType.GetProperties
                        Dim PrpNam As String = EntPrp.Name
                        ' This placeholder never reaches the row: any failure in the getter, a
                        ' null value or a missing column leaves the cell empty instead.
                        Dim PrpVal As String = "*ERROR*"
                        Try
                            Dim ObjVal As Object = EntPrp.GetValue(Ent, Nothing)
                                PrpVal = ObjVal.ToString
                                ' Text wrapped in parentheses loses the outer pair, so a value
                                ' whose text is (1,2,0) is stored as 1,2,0.
                                If PrpVal.StartsWith("(") AndAlso PrpVal.EndsWith(")") Then
                                    PrpVal = PrpVal.Substring(1, PrpVal.Length - 2)
                                End If
                                NewRow(PrpNam) = PrpVal
                        Catch Ex As Exception
                        End Try
                    Next
                End If
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next

            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            ' Layout is held while the new table is bound and every column is sized to its
            ' contents, then released once.
            PrcGrd.SuspendLayout()
            PrcGrd.DataSource = TemDtb
            For ColCnt As Integer = 0 To PrcGrd.ColumnCount - 1
                PrcGrd.Columns(ColCnt).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Next

            PrcGrd.ResumeLayout()

            Tra.Commit()
        End Using
    End Sub
    Private Sub SelObj_Click(sender As Object, e As EventArgs) Handles SelObj.Click
        ' The form is hidden so the drawing can be picked from, and is shown again at the end
        ' whatever the outcome.
        Hide()

        Using Tra As Transaction = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim SelRes As IntelliCAD.EditorInput.PromptSelectionResult = Nothing
            Dim SelOpt As New PromptSelectionOptions
            SelOpt.MessageForAdding = ControlChars.Lf & "DS> Objects to Evaluate: "
            SelRes = SupExtEditor.ActEdt.GetSelection(SelOpt)
            ' Old ids, headers, type list and grid are cleared only on an accepted selection; a
            ' cancelled prompt keeps the previous results.
            If SelRes.Status = PromptStatus.OK Then
                HndCol.Clear()
                HdrCol.Clear()
                ObjTyp.Items.Clear()
                PrcGrd.DataSource = Nothing
                For Each Hnd As Teigha.DatabaseServices.ObjectId In SelRes.Value.GetObjectIds
                    Dim Ent As Teigha.DatabaseServices.Entity = Tra.GetObject(Hnd, OpenMode.ForRead, False)
                    Dim EntTyp As String = Ent.GetType.Name
                    ' Headers are built from the first entity of each type; later entities of that
                    ' type only add their id.
                    If ObjTyp.Items.Contains(EntTyp) = False Then
                        Dim HdrStr As String = ""
                        ObjTyp.Items.Add(EntTyp)
                        For Each EntPrp As System.Reflection.PropertyInfo In Ent.GetType.GetProperties
                            Dim PrpNam As String = EntPrp.Name
                            If ExcLst.Contains(PrpNam) = False Then
                                ' The separator goes in only when SupExtStrings.IsValid accepts
                                ' the text built so far, so the names come out joined by ¦.
                                HdrStr &= IIf(SupExtStrings.IsValid(HdrStr), "¦", "")
                                HdrStr &= PrpNam
                            End If
                        Next
                        HdrCol.Add(EntTyp, HdrStr)
                    End If

                    HndCol.Add(Hnd)

                Next
                ' The count covers every selected object, of all types.
                ResFrm.Text = "Results (" & HndCol.Count & ") Objects Selected"
            End If

            Tra.Commit()
        End Using

        MyBase.Show()
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
