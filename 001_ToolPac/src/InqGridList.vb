Imports Teigha.DatabaseServices
Imports Bricscad.ApplicationServices
Imports Teigha.Runtime
Imports Bricscad.EditorInput
Imports Teigha.Geometry
Imports System.Reflection

Public Class InqGridList
    Dim ExcLst As New List(Of String) 'property exclude list
    ''' <summary>
    ''' The ids come from the document that was active at selection time; they are opened again in
    ''' the active document when a type is picked.
    ''' </summary>
    Dim HndCol As New List(Of ObjectId) 'hadle collection
    Dim HdrCol As New Dictionary(Of String, String) 'header string collection
    ''' <summary>
    ''' This key is passed to the help call to select this dialog's help topic.
    ''' </summary>
    Dim ObjKey As String = "InqGrdLst" 'ini key for help

    Private Sub ClpCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCpy.Click
        SupExtDataGrid.Copy(PrcGrd) 'call common code
    End Sub
    Private Sub DrwTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrwTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd) 'call common code
    End Sub
    Private Sub ExpExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False) 'call common code
    End Sub
    Private Sub ExpWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False) 'call common code
    End Sub
    Private Sub FilSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSav.Click
        SupExtDataGrid.SendToFile(PrcGrd) 'call common code
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Names are matched exactly and case-sensitively against PropertyInfo.Name. Each name
        ' listed here gets no column in the grid. The list must be filled before SelObj_Click
        ' builds the headers, which the Load event ensures.
        ExcLst.Add("AcadObject")  'absolutely no idea what this is imported through the Inventor library?!?
        ExcLst.Add("AlignChange")  'undocumented read only property, Only used in MText.
        ExcLst.Add("AnonymousBlockTableRecord")  'undocumented read only property It is not settable
        ExcLst.Add("AutoDelete")  'undocumented read only property not settable
        ExcLst.Add("BlockBegin")  'undocumented read only property, Only used in MText.
        ExcLst.Add("BlockEnd")  'undocumented read only property, Only used in MText.
        ExcLst.Add("BlockId")  'undocumented read only property. Is not settable
        ExcLst.Add("CastShadows")  'undocumented read only property. Is not settable
        ExcLst.Add("ClassID")  'undocumented read only property. Is not settable
        ExcLst.Add("CloneMeForDragging")  'undocumented function. Is not settable
        ExcLst.Add("CollisionType")  'undocumented read only property. Is not settable
        ExcLst.Add("ColorChange")  'undocumented read only property, Only used in MText.
        ExcLst.Add("CompoundObjectTransform")  'obsolete, Always the identity matrix. Is not settable
        ExcLst.Add("Database")  'undocumented read only property. Is not settable
        ExcLst.Add("DimstyleData")  'undocumented read only property. Is not settable
        ExcLst.Add("Drawable")  'undocumented read only property. Is not settable
        ExcLst.Add("DrawableType")  'undocumented read only property. Is not settable
        ExcLst.Add("Ecs")  'undocumented read only property. Is not settable
        ExcLst.Add("EndParam")  'undocumented read only property. Is not settable
        ExcLst.Add("EntityColor")  ' This returns ColorMethod.ByColor, the color number, and the color value. This is different from the Color property. This is undocumented as of R15 and Reading this property may not be fully functional.
        ExcLst.Add("ExtensionDictionary")  'undocumented read only property. Is not settable
        ExcLst.Add("FitData")  'undocumented read only property. Is not settable
        ExcLst.Add("FontChange")  'undocumented read only property, Only used in MText.
        ExcLst.Add("Hyperlinks")  'contains a rxarray of hyperlink classes
        ExcLst.Add("Id")  'undocumented read only property. Is not settable
        ExcLst.Add("IsCancelling")  'undocumented read only property. Is not settable
        ExcLst.Add("IsDisposed")  'undocumented read only property. Is not settable
        ExcLst.Add("IsEraseStatusToggled")  'undocumented read only property. Is not settable. True if the object is temporarily erased using the eraseObject function
        ExcLst.Add("IsErased")  'undocumented read only property. Is not settable. This property is also not implemented in AutoCAD
        ExcLst.Add("IsModifiedGraphics")  'undocumented read only property. Is not settable. True if the graphics-altering bits were changed
        ExcLst.Add("IsModifiedXData")  'undocumented read only property. Is not settable. True if the xdata bits were changed. Otherwise, it returns False
        ExcLst.Add("IsNewObject")  'undocumented read only property. Is not settable. True if the object isn't yet in a database
        ExcLst.Add("IsNotifying")  'undocumented read only property. Is not settable. True if the object is using the modified notification events
        ExcLst.Add("IsNotifyEnabled")  'undocumented read only property. Is not settable. True if the object is using the modified notification events
        ExcLst.Add("IsObjectIdsInFlux")  'undocumented read only property. Is not settable. Used for database object operations
        ExcLst.Add("IsPersistent")  'undocumented read only property. Is not settable
        ExcLst.Add("IsReadEnabled")  'undocumented read only property. Is not settable. True if it is safe to read in from the object
        ExcLst.Add("IsReallyClosing")  'undocumented read only property. Is not settable. True if and only if Close() is about to delete this DBObject
        ExcLst.Add("IsTransactionResident")  'undocumented read only property. Is not settable. True if the data is resident so it can be modified
        ExcLst.Add("IsUndoing")  'undocumented read only property. Is not settable. True if the object is in a state of Undo() or Redo()
        ExcLst.Add("IsWriteEnabled")  'undocumented read only property. Is not settable. True if the database is locked for writing
        ExcLst.Add("HasSaveVersionOverride")  'undocumented read/write property.. The third property, HasSaveVersionOverride, is a read/ write property. It tells the AutoCAD engine that the exclusive DXF save version number assigned to the object is different from the version number assigned to the database itself.
        ExcLst.Add("HeightChange")  'undocumented read only property, Only used in MText.
        ExcLst.Add("LayerId")  'undocumented read only property.
        ExcLst.Add("LineBreak")  'undocumented read only property, Only used in MText.
        ExcLst.Add("LinetypeId")  'undocumented read only property.
        ExcLst.Add("MaterialId")  'undocumented read only property. Is not settable
        ExcLst.Add("MaterialMapper")  'undocumented read only property. Is not settable
        ExcLst.Add("NonBreakSpace")  'undocumented read only property, Only used in MText.
        ExcLst.Add("NurbsData")  'undocumented read only property. Is not settable
        ExcLst.Add("ObliqueChange")  'undocumented read only property, Only used in MText.
        ExcLst.Add("ObjectBirthVersion")  'This property is defined for all Dbobjects and is used by the AutoCAD engine. It allows read access to the version number assigned to the object. The version number corresponds to the version of AutoCAD or ObjectARX application that created the object.
        ExcLst.Add("OverlineOff")  'undocumented read only property, Only used in MText.
        ExcLst.Add("OverlineOn")  'undocumented read only property, Only used in MText.
        ExcLst.Add("OwnerId")  'undocumented read only property.
        ExcLst.Add("ParagraphBreak")  'undocumented read only property, Only used in MText.
        ExcLst.Add("PlotStyleNameId")  ' PlotStyleNameId is only available in a drawing saved in 2000 and later versions. It is not settable
        ExcLst.Add("ReceiveShadows")  'undocumented read only property. Is not settable
        ExcLst.Add("Spline")  'undocumented read only property. Is not settable
        ExcLst.Add("StackStart")  'undocumented read only property, Only used in MText.
        ExcLst.Add("StartParam")  'undocumented read only property. Is not settable
        ExcLst.Add("TextStyleId")  ' This returns an ObjectId
        ExcLst.Add("TrackChange")  'undocumented read only property, Only used in MText.
        ExcLst.Add("TreatAsBlockRefForExplode")  ' TreatAsBlockRefForExplode is for objects that can have explodes (currently only Polyline), but should be exploded like a block (keeping color, etc.
        ExcLst.Add("UndoFiler")  'undocumented read only property. Is not settable
        ExcLst.Add("UnderlineOff")  'undocumented read only property, Only used in MText.
        ExcLst.Add("UnderlineOn")  'undocumented read only property, Only used in MText.
        ExcLst.Add("UnmanagedObject")  'undocumented read only property. Is not settable
        ExcLst.Add("WidthChange")  'undocumented read only property, Only used in MText.

    End Sub
    Private Sub Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Print.Click
        SupExtDataGrid.SendToBrowser(PrcGrd) 'call common code
    End Sub

    Private Sub ObjTyp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjTyp.SelectedIndexChanged
        Dim DocDtb As Database 'current database
        Dim PrcTbl As DataTable 'new datatable
        Dim HldCol As List(Of String) 'value storage
        'generate column header list
        Dim ColStr As String = HdrCol.Item(ObjTyp.Text) 'returns column header string
        'convert header string into header column list
        HldCol = New List(Of String)(ColStr.Split("¦"c)) 'dataview column to sort on
        'sort column header list to reorder output
        HldCol.Sort()

        PrcTbl = New DataTable 'allocate new table
        For Each EntStr As String In HldCol 'loop though column list
            'add column to datatable
            PrcTbl.Columns.Add(EntStr, GetType(String))
        Next EntStr
        '
        DocDtb = Application.DocumentManager.MdiActiveDocument.Database 'get current database
        Using TrnAct As Transaction = DocDtb.TransactionManager.StartTransaction 'start transaction
            ' The total is HndCol.Count because the progress is bumped for every object, matching
            ' or not.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Populating: ", HndCol.Count) 'initalize progress
            For Each EntHdl As ObjectId In HndCol 'loop though selection set
                Dim EntObj As Entity = CType(TrnAct.GetObject(EntHdl, OpenMode.ForRead, False), Entity) 'get entity from Object ID
                Dim EntTyp As String = EntObj.GetType.Name 'get type of extended properties
                ' HndCol holds every selected object, so only those whose runtime type name equals
                ' the chosen entry become rows.
                If EntTyp = ObjTyp.Text Then 'special properties only extended entities etc...
                    Dim TblRow As DataRow = PrcTbl.Rows.Add 'add row to data table
                    For Each PrpInf As PropertyInfo In EntObj.GetType.GetProperties  ' fetch the properties of the extended tree properties
                        Dim PrpNam As String = PrpInf.Name 'get the name
                        Dim PrpStr As String = "*ERROR*" 'initalize return string
                        Try 'Static text properties get value of text value 
                            Dim PrpObj As Object = PrpInf.GetValue(EntObj, Nothing) 'load property object
                                PrpStr = PrpObj.ToString 'get value as string
                                'remove parenthesis if exist
                                If PrpStr.StartsWith("(") AndAlso PrpStr.EndsWith(")") Then
                                    ' Outer parentheses are stripped, so a value shown as
                                    ' "(1,2,0)" is stored as "1,2,0".
                                    PrpStr = PrpStr.Substring(1, PrpStr.Length - 2)
                                End If
                                ' Excluded properties have no column, so writing them here throws
                                ' and the empty Catch skips them; this is how the exclusion list
                                ' filters values. A property whose getter or ToString throws,
                                ' including a null value, leaves its cell empty.
                                TblRow.Item(PrpNam) = PrpStr 'load value into row value
                        Catch ex As System.Exception
                        End Try
                    Next PrpInf
                End If
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt) 'bump progress
            Next EntHdl 'Loop though selection set
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt) 'Stop progress
            '
            PrcGrd.SuspendLayout() 'suspend layout
            ' A fresh table replaces the previous one each time, so the columns always follow the
            ' chosen type.
            PrcGrd.DataSource = PrcTbl 'load new data
            '
            For CloIdx As Integer = 0 To PrcGrd.ColumnCount - 1 'loop though new values
                ' AllCells sizes each column to its widest cell or header, because users cannot
                ' resize columns in this grid.
                PrcGrd.Columns.Item(CloIdx).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells 'autosize headers
            Next CloIdx 'loop though each column
            PrcGrd.ResumeLayout() 'restore layout
            ' The transaction only reads objects; the commit just ends it.
            TrnAct.Commit() 'resolve changes
        End Using 'dispose of transaction
    End Sub
    Private Sub SelObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelObj.Click
        ' The form is hidden so the user can pick objects in the drawing, and it is shown again
        ' whether or not the selection succeeds.
        Me.Hide() 'hide form
        '
        Dim DocDtb As Database = Application.DocumentManager.MdiActiveDocument.Database 'get current database
        Using TrnAct As Transaction = DocDtb.TransactionManager.StartTransaction 'start transaction
            Dim SelOpt As PromptSelectionOptions 'selection options
            Dim EdtDat As PromptSelectionResult = Nothing 'initalize selection set
            SelOpt = New PromptSelectionOptions 'create new selection options
            SelOpt.MessageForAdding = vbLf & "DS> Objects to Evaluate: " 'message for adding
            EdtDat = SupExtEditor.ActEdt.GetSelection(SelOpt) 'get selection set
            ' A cancelled or empty selection keeps the previous object list, type list and grid.
            If EdtDat.Status = PromptStatus.OK Then 'ok status
                ' All four are cleared together so that the type list, the header strings and the
                ' stored ids stay in step.
                HndCol.Clear() 'clear list
                HdrCol.Clear() 'clear list
                ObjTyp.Items.Clear() 'clear list
                PrcGrd.DataSource = Nothing 'clear datagrid
                '
                For Each EntHdl As ObjectId In EdtDat.Value.GetObjectIds 'loop though list
                    Dim EntObj As Entity = CType(TrnAct.GetObject(EntHdl, OpenMode.ForRead, False), Entity) 'get entity from Object ID
                    ' Only the short class name is used, so the same name in two namespaces would
                    ' share one entry and one column list.
                    Dim EntTyp As String = EntObj.GetType.Name 'get type of extended properties
                    '
                    If Not (ObjTyp.Items.Contains(EntTyp)) Then 'item was not found
                        Dim PrpStr As String = "" 'no header strings
                        ObjTyp.Items.Add(EntTyp) 'add to static object type collection
                        For Each PrpInf As PropertyInfo In EntObj.GetType.GetProperties  ' fetch the properties of the extended tree properties
                            Dim PrpNam As String = PrpInf.Name 'get the name
                            If Not ExcLst.Contains(PrpNam) Then 'not in exclusion list add
                                ' Names are joined with "¦" to be split apart again when the type
                                ' is picked, e.g. Area, Color and Layer give "Area¦Color¦Layer".
                                PrpStr &= IIf(SupExtStrings.IsValid(PrpStr), "¦", "")   'delimiter     |
                                PrpStr &= PrpNam 'add to header string
                            End If 'not in list
                        Next PrpInf 'each property variable
                        HdrCol.Add(EntTyp, PrpStr) 'list add added columns
                    End If 'entitytype in list
                    '
                    HndCol.Add(EntHdl) 'add handle to collection
                    '
                Next EntHdl 'loop though selection set
                ' The count covers all selected objects of every type.
                ResFrm.Text = "Results (" & CStr(HndCol.Count) & ") Objects Selected" 'display total objects selected
            End If
            ' The transaction only reads objects; the commit just ends it.
            TrnAct.Commit() 'resolve changes
        End Using 'dispose of transaction
        Me.Show() 'show form
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey) 'open help
    End Sub
End Class
