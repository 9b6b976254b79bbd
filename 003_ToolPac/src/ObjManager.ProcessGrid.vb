' Restores the form's settings, opens one transaction on the active drawing's database and builds
' a tree of drawing categories, each with a "." placeholder child. The grid handlers then use that
' tree and transaction. They show either one object's properties as editable Field/Value rows or a
' read-only table of a category's children. Edited text is written back through reflection and
' CallByName. Purge all visits each top node, selects it and runs its category's handler, and the
' purge functions erase ids and return the ones that remain. MainForm_Load must run first, because
' DatBas and TrnAct are set there and every later handler reads or writes through them.
Imports System.Reflection

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Top node for external references, set at load; PurAll_Click compares against its Name to
    ''' send this category to XrfDea_Click instead of the common handler.
    ''' </summary>
    Private XrfTop As TreeNode

    ''' <summary>
    ''' Restores the purge level and splitter position from the registry, defaulting to the first
    ''' level and the panel's current width, then prepares the shared transaction and the category
    ''' nodes.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Restore user settings
        PurLvl.SelectedIndex = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PurLvl", 0)
        SplCon.SplitterDistance = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)

        'Prepare Current Top Node Structure
        DatBas = AcApp.DocumentManager.MdiActiveDocument.Database
        ' The transaction is held in a field, not a Using block, so objects opened later by the
        ' grid handlers and purge functions stay valid between events.
        TrnAct = DatBas.TransactionManager.StartTransaction()

        ' Each category gets one "." child so the tree shows an expand glyph before any real
        ' children exist; key, text and both image keys follow the same pattern for every
        ' category.
        With TreVue.Nodes("TopNod")
            AppTop = .Nodes.Add("AppTop", "AppIds", "AppCol", "AppCol")
            AppTop.Nodes.Add(".")
            BlkTop = .Nodes.Add("BlkTop", "Blocks", "BlkCol", "BlkCol")
            BlkTop.Nodes.Add(".")
            DicTop = .Nodes.Add("DicTop", "Dictionaries", "DicCol", "DicCol")
            DicTop.Nodes.Add(".")
            DimTop = .Nodes.Add("DimTop", "DimStyles", "DimCol", "DimCol")
            DimTop.Nodes.Add(".")
            GrpTop = .Nodes.Add("GrpTop", "Groups", "GrpCol", "GrpCol")
            GrpTop.Nodes.Add(".")
            ImgTop = .Nodes.Add("ImgTop", "Images", "ImgCol", "ImgCol")
            ImgTop.Nodes.Add(".")
            LayTop = .Nodes.Add("LayTop", "Layers", "LayCol", "LayCol")
            LayTop.Nodes.Add(".")
            LyoTop = .Nodes.Add("LyoTop", "Layouts", "LyoCol", "LyoCol")
            LyoTop.Nodes.Add(".")
            LtpTop = .Nodes.Add("LtpTop", "Linetypes", "LtpCol", "LtpCol")
            LtpTop.Nodes.Add(".")
            MatTop = .Nodes.Add("MatTop", "Materials", "MatCol", "MatCol")
            MatTop.Nodes.Add(".")
            TblTop = .Nodes.Add("TblTop", "TableStyles", "TblCol", "TblCol")
            TblTop.Nodes.Add(".")
            StyTop = .Nodes.Add("StyTop", "TextStyles", "StyCol", "StyCol")
            StyTop.Nodes.Add(".")
            UcsTop = .Nodes.Add("UcsTop", "UCSs", "UcsCol", "UcsCol")
            UcsTop.Nodes.Add(".")
            VueTop = .Nodes.Add("VueTop", "Views", "VueCol", "VueCol")
            VueTop.Nodes.Add(".")
            XrfTop = .Nodes.Add("XrfTop", "Xrefs", "XrfCol", "XrfCol")
            XrfTop.Nodes.Add(".")
            .Expand()
        End With

        'Complete Initialization
        IsInit = False

    End Sub

#Region "Process Grids"

    ''' <summary>
    ''' Writes an edited value back to the object behind the selected tree node, whose Tag holds its
    ''' ObjectId, opening it for write in the shared transaction. The row's field name is matched
    ''' against the object's public properties, and the runtime type of the current value decides
    ''' how the cell text is converted.
    ''' </summary>
    Private Sub PrcGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit

        Dim PrcObj As Object
        Dim ObjId As ObjectId
        Dim PrcFld As String
        Dim OldVal As String
        Dim NewVal As String
        Dim PrcPro As PropertyInfo
        Dim PrcTyp As String
        Dim CurVal As Object

        Dim NewScl As BlockScaling
        Dim NewWdt As Integer
        Dim NewPnt As Point2d
        Dim NewLst As List(Of String)
        Dim NewCrd As Point3d
        Dim NewNum As UnitsValue
        Dim NewOid As ObjectIdCollection
        Dim CurOid As ObjectId
        Dim PrcExc As Exception

        'Get properties
        ObjId = TreVue.SelectedNode.Tag
        PrcObj = TrnAct.GetObject(ObjId, OpenMode.ForWrite)
        PrcFld = PrcGrd("FldCol", e.RowIndex).Value
        ' By the time CellEndEdit fires the cell already holds the edited text, so OldVal is the
        ' new value that gets written.
        OldVal = PrcGrd("ValCol", e.RowIndex).Value

        For Each PrcPro In PrcObj.GetType.GetProperties()
            If PrcPro.Name = PrcFld Then

                'Process property
                CurVal = PrcPro.GetValue(PrcObj, Nothing)
                PrcTyp = CurVal.GetType.Name
                If PrcTyp = "BlockScaling" Then
                    ' The combo offers only "Any" and "Uniform", so any text other than "Any"
                    ' becomes Uniform.
                    NewScl = IIf(OldVal = "Any", BlockScaling.Any, BlockScaling.Uniform)
                    CallByName(PrcObj, PrcFld, CallType.Set, NewScl)
                ElseIf PrcTyp = "LineWeight" Then
                    ' WgtDic maps the line weight names shown in the combo to their integer
                    ' values; the combo is filled from the same dictionary, so a selected name is
                    ' always a key.
                    NewWdt = WgtDic(OldVal)
                    CallByName(PrcObj, PrcFld, CallType.Set, NewWdt)
                ElseIf PrcTyp = "Point2d" Then
                    Try
                        ' For example "1.5,2" splits into "1.5" and "2", which convert to doubles
                        ' for Point2d(1.5, 2); fewer than two parts or non-numeric text throws,
                        ' and the catch leaves the property unchanged.
                        NewLst = New List(Of String)(OldVal.Split(","c))
                        NewPnt = New Point2d(NewLst(0), NewLst(1))
                        CallByName(PrcObj, PrcFld, CallType.Set, NewPnt)
                    Catch PrcExc
                        'Do not change value
                    End Try
                ElseIf PrcTyp = "Point3d" OrElse PrcTyp = "Vector3d" Then
                    Try
                        NewLst = New List(Of String)(OldVal.Split(","c))
                        ' A vector is parsed as a point and converted, so "0,0,1" becomes vector
                        ' (0,0,1); this accepts the same comma text that PrcGrd_ShowRecord
                        ' produces by stripping parentheses.
                        NewCrd = New Point3d(NewLst(0), NewLst(1), NewLst(2))
                        CallByName(PrcObj, PrcFld, CallType.Set, IIf(PrcTyp = "Vector3d", NewCrd.GetAsVector(), NewCrd))
                    Catch PrcExc
                        'Do not change value
                    End Try
                ElseIf PrcTyp = "String" Then
                    CallByName(PrcObj, PrcFld, CallType.Set, OldVal)
                    ' A changed xref path only takes effect once that xref is reloaded, so the
                    ' node's own id is passed to ReloadXrefs.
                    If PrcFld = "PathName" Then
                        NewOid = New ObjectIdCollection
                        CurOid = TreVue.SelectedNode.Tag
                        NewOid.Add(CurOid)
                        DatBas.ReloadXrefs(NewOid)
                    End If
                ElseIf PrcTyp = "UnitsValue" Then
                    ' UnitsValue is stored as the position of the text in UniLst, which also fills
                    ' the combo in the same order, so the third entry becomes value 2.
                    NewNum = UniLst.IndexOf(OldVal)
                    CallByName(PrcObj, PrcFld, CallType.Set, NewNum)
                Else
                    Try
                        ' Other types rely on CallByName converting the string, such as "True" to
                        ' Boolean; a failed conversion or read-only property is swallowed and the
                        ' value stays as it was.
                        CallByName(PrcObj, PrcFld, CallType.Set, OldVal)
                    Catch PrcExc
                        'Do not change value
                    End Try
                End If

                'Check for name changes
                If PrcFld = "Name" Then
                    ' A renamed object also renames its tree node, and re-sorting keeps the tree
                    ' in alphabetical order.
                    TreVue.SelectedNode.Text = OldVal
                    TreVue.Sort()
                End If

            End If
        Next

    End Sub

    Private Sub PrcGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged

        ' Committing on every dirty change makes a combo selection take effect at once and fire
        ' CellEndEdit without the user leaving the cell.
        If PrcGrd.IsCurrentCellDirty Then
            PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

    End Sub

    ''' <summary>
    ''' Shows one object as Field/Value rows in the order of FldLst; names with no matching public
    ''' property get no row. Enumerated types get a combo cell in place of the plain text cell, and
    ''' properties without a setter are locked.
    ''' </summary>
    Private Sub PrcGrd_ShowRecord(PrcObj As DBObject, FldLst As List(Of String))

        Dim PrcPro As PropertyInfo
        Dim CurOid As Boolean
        Dim CurVal As Object
        Dim CurStr As String
        Dim CurRow As Integer

        'Reset grid
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()
        ' With no object the grid is left empty, with no columns.
        If PrcObj Is Nothing Then Exit Sub

        'Load grid columns
        PrcGrd.SuspendLayout()
        PrcGrd.Columns.Add("FldCol", "Field")
        PrcGrd.Columns("FldCol").DefaultCellStyle.BackColor = BackColor
        PrcGrd.Columns("FldCol").ReadOnly = True
        PrcGrd.Columns.Add("ValCol", "Value")
        PrcGrd.Columns("ValCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        'Load data rows
        With PrcObj.GetType.GetProperties()
            For Each PrcFld As String In FldLst
                For Each PrcPro In PrcObj.GetType.GetProperties()
                    If PrcPro.Name = PrcFld Then

                        'Initialize column and row
                        Dim ColNow As DataGridViewComboBoxCell
                        Dim ColBeg As DataGridViewComboBoxCell
                        Dim ColWgt As DataGridViewComboBoxCell
                        CurRow = PrcGrd.Rows.Add(PrcFld, "")

                        '*** Load value ***
                        CurVal = PrcPro.GetValue(PrcObj, Nothing)
                        ' For points the text is like "(1,2,3)"; the parentheses are removed below
                        ' so it matches the comma format CellEndEdit parses.
                        CurStr = CurVal.ToString
                        Select Case CurVal.GetType.Name
                            Case "Boolean"
                                'Boolean 
                                ColNow = New DataGridViewComboBoxCell
                                ColNow.Items.Add("True")
                                ColNow.Items.Add("False")
                                PrcGrd("ValCol", CurRow) = ColNow
                            Case "BlockScaling"
                                'BlockScaling
                                ColBeg = New DataGridViewComboBoxCell
                                ColBeg.Items.Add("Any")
                                ColBeg.Items.Add("Uniform")
                                PrcGrd("ValCol", CurRow) = ColBeg
                            Case "Color"
                                'Color
                            Case "LineWeight"
                                'LineWeight
                                ColWgt = New DataGridViewComboBoxCell
                                For Each WgtEnt As KeyValuePair(Of String, Integer) In WgtDic
                                    ColWgt.Items.Add(WgtEnt.Key)
                                Next
                                ' Nodes shown with the layer item image drop ByBlock and ByLayer
                                ' from the choices.
                                If TreVue.SelectedNode.SelectedImageKey = "LayItm" Then
                                    ColWgt.Items.Remove("ByBlock")
                                    ColWgt.Items.Remove("ByLayer")
                                End If
                                PrcGrd("ValCol", CurRow) = ColWgt
                            Case "Point2d", "Point3d", "Vector3d"
                                CurStr = CurStr.Replace("(", "").Replace(")", "")
                            Case "Transparency"
                                'Transparency
                            Case "UnitsValue"
                                'UnitsValue
                                Dim ColUni As New DataGridViewComboBoxCell
                                ColUni.Items.AddRange(UniLst.ToArray)
                                PrcGrd("ValCol", CurRow) = ColUni
                            Case "String"
                                'String
                        End Select
                        PrcGrd("ValCol", CurRow).Value = CurStr

                        '*** Assign properties ***
                        CurOid = PrcPro.CanWrite
                        ' Names of nodes drawn in DisCol are locked even when the property can be
                        ' written.
                        If PrcFld = "Name" And TreVue.SelectedNode.ForeColor = DisCol Then CurOid = False
                        If Not CurOid Then
                            PrcGrd.Rows(CurRow).ReadOnly = True
                            PrcGrd("ValCol", CurRow).Style.BackColor = BackColor
                        End If

                    End If
                Next
            Next
        End With

        'Load completion
        PrcGrd.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
        PrcGrd.CurrentCell = Nothing

        PrcGrd.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Lists every child of a node as a row, with one read-only column per name in FldLst, and
    ''' fills cells whose column name matches a property of the child's object. The "Name" column is
    ''' written for every row, so FldLst must contain "Name".
    ''' </summary>
    Private Sub PrcGrd_ShowTable(PrcNod As TreeNode, FldLst As List(Of String))

        Dim PrcNam As String
        Dim CurRow As Integer
        Dim PrcTvn As TreeNode
        Dim PrcOid As ObjectId
        Dim PrcPro() As PropertyInfo
        Dim PrcObj As DBObject
        Dim PrcInf As PropertyInfo
        Dim PrcVal As Object
        Dim PrcStr As String

        'Reset grid
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()
        ' A node with no children leaves the grid empty and without columns.
        If PrcNod.Nodes.Count = 0 Then Exit Sub

        'Load grid columns
        PrcGrd.SuspendLayout()
        For Each PrcNam In FldLst
            PrcGrd.Columns.Add(PrcNam, PrcNam)
            PrcGrd.Columns(PrcNam).ReadOnly = True
        Next

        'Load data rows
        For Each PrcTvn In PrcNod.Nodes
            PrcOid = PrcTvn.Tag
            CurRow = PrcGrd.Rows.Add
            PrcGrd("Name", CurRow).Value = PrcTvn.Text
            ' A child whose Tag is not a valid id, such as the "." placeholder, gets a row showing
            ' only its text.
            If PrcOid.IsValid Then
                PrcObj = TrnAct.GetObject(PrcOid, OpenMode.ForRead)
                PrcPro = PrcObj.GetType.GetProperties()
                For Each PrcInf In PrcPro
                    If PrcGrd.Columns.Contains(PrcInf.Name) Then
                        PrcVal = PrcInf.GetValue(PrcObj, Nothing)
                        PrcStr = PrcVal.ToString
                        ' Only values wrapped in parentheses are stripped, so "(1,2,0)" shows as
                        ' "1,2,0".
                        If PrcStr.StartsWith("(") And
                           PrcStr.EndsWith(")") Then
                            PrcStr = PrcStr.Replace("(", "").Replace(")", "")
                        End If
                        PrcGrd(PrcInf.Name, CurRow).Value = PrcStr
                    End If
                Next
            End If
        Next

        'Load completion
        PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        PrcGrd.EditMode = DataGridViewEditMode.EditProgrammatically
        PrcGrd.CurrentCell = Nothing

        PrcGrd.ResumeLayout()

    End Sub

#End Region

#Region "Command Methods"

    ''' <summary>
    ''' Confirms risky purge levels, then for each top node in AllTop selects it and runs the expand
    ''' handler as if the user had expanded it. After that it calls that category's handler: images,
    ''' layers and xrefs have their own, and all others share ComDea_Click.
    ''' </summary>
    Private Sub PurAll_Click(sender As Object, e As EventArgs) Handles PurAll.Click

        Dim PurTyp As MsgBoxResult
        Dim DoPur As Boolean
        Dim KnoTop As TreeNode

        'Confirm purging
        DoPur = True
        ' The first purge level needs no confirmation; only higher levels ask, and answering No
        ' cancels the whole run.
        If PurLvl.SelectedIndex > 0 Then
            PurTyp = MsgBox("Are you sure you want to " &
                             "do " & PurLvl.Text.ToLower &
                             " purging?" & vbCrLf & vbCrLf &
                             "This option should be used " &
                             "with extreme caution" & vbCrLf &
                             "and only when backup " &
                             "copies of drawings exist.",
                             vbYesNo, Text)
            If PurTyp = MsgBoxResult.No Then
                DoPur = False
            End If
        End If

        'Perform purge
        If DoPur Then
            For Each KnoTop In AllTop
                TreVue.SelectedNode = KnoTop
                TreVue_AfterExpand(Nothing, Nothing)

                'Process individual command
                If KnoTop.Name = ImgTop.Name Then
                    ImgDea_Click(Nothing, Nothing)
                ElseIf KnoTop.Name = LayTop.Name Then
                    LayDea_Click(Nothing, Nothing)
                ElseIf KnoTop.Name = XrfTop.Name Then
                    XrfDea_Click(Nothing, Nothing)
                Else
                    ComDea_Click(Nothing, Nothing)
                End If

            Next

        End If

    End Sub

#End Region

#Region "Purging Commands"

    ''' <summary>
    ''' Erases unreferenced registered applications from OidCol and returns the ids that were not
    ''' erased. UseLev adds steps before the purge. Above 1, "RAK" xdata is cleared from every
    ''' layer. Above 2, xdata for each remaining app is cleared from every entity in every block, so
    ''' those apps can become unreferenced.
    ''' </summary>
    Private Function AppIdPurge(DatBas As Database,
                                TrnAct As Transaction,
                                OidCol As ObjectIdCollection,
                                UseLev As Integer) As ObjectIdCollection

        Dim UseOid As ObjectIdCollection
        Dim UsePro As RegAppTableRecord
        Dim UseLay As LayerTable
        Dim UseLtr As LayerTableRecord
        Dim UseTbl As BlockTable
        Dim UseStr As BlockTableRecord
        Dim UseEnt As Entity
        Dim UseXid As ResultBuffer
        Dim ListAll As List(Of String)

        'Initialize list
        UseOid = GenOther.OidCollectionCloneX(OidCol)
        ListAll = New List(Of String)

        'Use object dependencies
        If UseLev > 1 Then
            For Each PurOid As ObjectId In OidCol
                UsePro = TrnAct.GetObject(PurOid, OpenMode.ForRead)
                ListAll.Add(UsePro.Name)
            Next

            ' "RAK" is handled only on layers and then dropped from the list, so the entity pass
            ' below skips it.
            If ListAll.Contains("RAK") Then
                UseXid = New ResultBuffer
                UseXid.Add(New TypedValue(1001, "RAK"))
                UseLay = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
                For Each PurOid As ObjectId In UseLay
                    UseLtr = TrnAct.GetObject(PurOid, OpenMode.ForWrite)
                    ' An xdata buffer holding only the app name clears that app's xdata from the
                    ' object.
                    UseLtr.XData = UseXid
                Next
                ListAll.Remove("RAK")
            End If

        End If

        'Check for used apps
        If UseLev > 2 Then
            UseTbl = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            For Each BlkOid As ObjectId In UseTbl
                UseStr = TrnAct.GetObject(BlkOid, OpenMode.ForRead, False, True)

                For Each EntOid As ObjectId In UseStr
                    ' Entities are opened for write, including erased ones, so their xdata can be
                    ' replaced.
                    UseEnt = TrnAct.GetObject(EntOid, OpenMode.ForWrite, False, True)
                    If Not UseEnt.XData Is Nothing Then
                        For Each AppNam As String In ListAll
                            ' Each app name is assigned in turn, clearing every listed app's xdata
                            ' from an entity that has any xdata.
                            UseXid = New ResultBuffer
                            UseXid.Add(New TypedValue(1001, AppNam))
                            UseEnt.XData = UseXid
                        Next
                    End If
                Next
            Next
        End If

        'Perform purge
        DatBas.Purge(OidCol)
        For Each PurOid As ObjectId In OidCol
            UsePro = TrnAct.GetObject(PurOid, OpenMode.ForRead)
            UsePro.UpgradeOpen()
            UsePro.Erase()
            UseOid.Remove(PurOid)
        Next


        Return UseOid

    End Function

    ''' <summary>
    ''' Removes the given dictionaries from the named objects dictionary and erases them, returning
    ''' the ids left behind. At level 1 or below nothing changes and a full copy is returned. Any
    ''' exception while removing or erasing one id is swallowed and that id stays in the result.
    ''' </summary>
    Private Function DictionaryPurge(DatBas As Database,
                                     TrnAct As Transaction,
                                     OidCol As ObjectIdCollection,
                                     UseLev As Integer) As ObjectIdCollection

        Dim UseOid As ObjectIdCollection
        Dim UseDbd As DBDictionary

        'Initialize list
        UseOid = GenOther.OidCollectionCloneX(OidCol)
        If UseLev > 1 Then
            UseDbd = TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForWrite)
            For Each PurOid As ObjectId In OidCol
                Try
                    UseDbd.Remove(PurOid)
                    TrnAct.GetObject(PurOid, OpenMode.ForWrite).Erase()
                    UseOid.Remove(PurOid)
                Catch Exc As Exception
                End Try
            Next
        End If


        Return UseOid

    End Function


#End Region

End Class
