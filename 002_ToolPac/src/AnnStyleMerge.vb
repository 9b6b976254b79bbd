Imports System.Collections.ObjectModel
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IcadApp = IntelliCAD.ApplicationServices.Core.Application
Public Class AnnStyleMerge
  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
    ' Property name used for late-bound text style access on the entity types in ObjLst; on major
    ' version 17 it is "TextStyle", otherwise "TextStyleId".
    Dim ActTok As String = IIf(IcadApp.Version.Major = 17, "TextStyle", "TextStyleId")
    ' A style cannot be merged into itself, so a target that is also selected as a source is
    ' refused and the dialog stays open with a warning.
    If Not SrcLst.SelectedItems.Contains(TarLst.Text) Then
      Dim ActDbs As Database = IcadApp.DocumentManager.MdiActiveDocument.Database                                                                 ' Get Reference To Active Database
      Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction                                                                    ' Start A New Transaction
        ' Layer names, not IDs, are kept so only the layers unlocked here are locked again at the
        ' end; layers that were already unlocked stay unlocked.
        Dim LckLst As New List(Of String)                                                                                             ' Create List Locked Layers
        Using CurLyr As LayerTable = ActDbs.LayerTableId.GetObject(OpenMode.ForRead)                                                  ' Open Current Layer Table For Read
          For Each LyrIde As ObjectId In CurLyr                                                                                       ' For Each Layer Record In Layer Table
            Dim LyrRcd As LayerTableRecord = ActTrn.GetObject(LyrIde, OpenMode.ForRead)                                               ' Open Layer Table Record For Read
            ' Xref-dependent layers are left alone and are never relocked.
            If Not LyrRcd.IsDependent AndAlso LyrRcd.IsLocked Then                                                                    ' Check If Dependent And If Layer Is Locked
              LckLst.Add(LyrRcd.Name)                                                                                                 ' Add Layer Name To Locked List
              LyrRcd.UpgradeOpen()                                                                                                    ' Open Layer Table Record For Write
              LyrRcd.IsLocked = False                                                                                                 ' Unlock Layer
            End If
          Next
        End Using
        ' Holds the IDs of every selected source style; all reassignment checks below test
        ' membership in this collection.
        Dim SrcCol As New ObjectIdCollection                                                                                              ' Create Associations Object List
        Dim TarIde As ObjectId = ObjectId.Null                                                                                            ' Create Object Identifier
        Using TxtTbl As TextStyleTable = ActDbs.TextStyleTableId.GetObject(OpenMode.ForRead, False)                                       ' Open Active Text Style Table For Read
          For Each ActRow As String In SrcLst.SelectedItems                                                                                  ' For Each Row In Source Styles
            Dim TxtRcd As TextStyleTableRecord = ActTrn.GetObject(TxtTbl.Item(ActRow), OpenMode.ForRead)                                  ' Open Text Style Table Record For Read
            SrcCol.Add(TxtRcd.ObjectId)                                                                                                    ' Add Text Style To List
          Next
          TarIde = ActTrn.GetObject(TxtTbl.Item(TarLst.Text), OpenMode.ForRead).ObjectId                                                  ' Get Selected Target Style
        End Using
        Using DimTbl As DimStyleTable = ActTrn.GetObject(ActDbs.DimStyleTableId, OpenMode.ForRead, False)                                 ' Open Active Dimension Style Table For Read
          For Each DimIde As ObjectId In DimTbl                                                                                               ' Loop Through Each Dimension Style
            Using ActRcd As DimStyleTableRecord = ActTrn.GetObject(DimIde, OpenMode.ForWrite)                                                    ' Open Dimension Style Record For Write
              ' Xref-dependent dimension styles are left unchanged.
              If Not ActRcd.IsDependent AndAlso SrcCol.Contains(ActRcd.Dimtxsty) Then                                                            ' If Not Associated To XRef And In List
                ActRcd.Dimtxsty = TarIde
              End If                                                                                                                               ' End If
            End Using                                                                                                                         ' Dispose Of Record
          Next
        End Using
        ' Each table style row type is checked on its own, so a row that uses a non-source style
        ' keeps it.
        Using DctTbl As DBDictionary = ActTrn.GetObject(ActDbs.TableStyleDictionaryId, OpenMode.ForRead, False)                                   ' Open Actve Database Table Style Dictionary For Read
          For Each DctEnt As DBDictionaryEntry In DctTbl                                                                                           ' For Each Dictionary Entry In Table
            Using ActCell As TableStyle = ActTrn.GetObject(DctTbl(DctEnt.Key), OpenMode.ForWrite)                                                     ' Open Table Style For Write
              If SrcCol.Contains(ActCell.TextStyle(RowType.TitleRow)) Then ActCell.SetTextStyle(TarIde, RowType.TitleRow)                         ' Replace Title Row
              If SrcCol.Contains(ActCell.TextStyle(RowType.HeaderRow)) Then ActCell.SetTextStyle(TarIde, RowType.HeaderRow)                       ' Replace Header Row
              If SrcCol.Contains(ActCell.TextStyle(RowType.DataRow)) Then ActCell.SetTextStyle(TarIde, RowType.DataRow)                           ' Replace Data Row
              If SrcCol.Contains(ActCell.TextStyle(RowType.UnknownRow)) Then ActCell.SetTextStyle(TarIde, RowType.UnknownRow)                     ' Replace Unknown Row
            End Using
          Next
        End Using
        ' Moves the current text style off a source style so it does not point at a style that may
        ' be erased below.
        If SrcCol.Contains(ActDbs.Textstyle) Then ActDbs.Textstyle = TarIde                                                               ' Replace Current Text Style
        ' DIMTXSTY is compared and set by style name rather than by ID.
        If SrcLst.SelectedItems.Contains(IcadApp.GetSystemVariable("DIMTXSTY").ToString) Then IcadApp.SetSystemVariable("DIMTXSTY", TarLst.Text)
        ' Entity types whose text style is read and written through the ActTok property; entries
        ' are matched against the exact runtime type name.
        Dim ObjLst As New List(Of String)(New String() {"AttributeDefinition", "DBText", "FeatureControlFrame", "MLeader", "MText"})
        Dim BlkTbl As BlockTable = ActTrn.GetObject(ActDbs.BlockTableId, OpenMode.ForRead, False)                                         ' Open Active Block Table For Read
        ' Every block table record is walked, so entities inside block definitions are updated as
        ' well as those in the drawing spaces.
        For Each BlkId As ObjectId In BlkTbl                                                                                                   ' Loop Through Each Block Record
          Dim BlkRcd As BlockTableRecord = ActTrn.GetObject(BlkId, OpenMode.ForRead, False)                                              ' Open Block Table Record For Read
          For Each EntId As ObjectId In BlkRcd                                                                                            ' Loop Through Each Entity
            ' Every entity is opened for write, which is why the locked layers were unlocked
            ' first.
            Using ActEnt As Entity = ActTrn.GetObject(EntId, OpenMode.ForWrite, False)                                                      ' Open Entity For Write
              ' Matching is on the exact type name, so any type not named here falls through to
              ' Case Else.
              Select Case ActEnt.GetType.Name                                                                                               ' Select Entity Type Name
                Case "BlockReference"                                                                                                             ' Block Reference Entity
                  Dim BlkRfr As BlockReference = ActEnt                                                                                         ' Cast Entity As Block Reference Entity
                  Dim AttIdc As AttributeCollection = BlkRfr.AttributeCollection                                                                ' Get Attribute Collection Of Block Reference
                  ' Attribute references belong to the block reference and are not part of the
                  ' block record enumeration, so they are visited here.
                  For Each AttId As ObjectId In AttIdc                                                                                              ' For Each Attribute In Attribute Collection
                    Dim AttRfr As AttributeReference = AttId.GetObject(OpenMode.ForWrite)                                                       ' Open Attribute Reference Entity For Write
                    If SrcCol.Contains(AttRfr.TextStyleId) Then AttRfr.TextStyleId = TarIde                                                     ' If Text Style ID In Source Column Then Replace With Target Style
                  Next                                                                                                                              ' Next Attribute
                Case "FeatureControlFrame"                                                                                                        ' Feature Control Frame Entity
                  Using FeaCtrFrm As FeatureControlFrame = ActEnt                                                                               ' Type Cast As Feature Control Frame
                    If SrcCol.Contains(FeaCtrFrm.Dimtxsty) Then FeaCtrFrm.Dimtxsty = TarIde                                                     ' If Dimension Style In Source Column Then Replace With Target Style
                  End Using
                Case "Table"                                                                                                                      ' Table Entity
                  Using TblEnt As Table = ActEnt                                                                                                ' Type Cast As Table
                    ' Only cells with an explicit text style are changed; cells without one keep
                    ' following the table style updated above.
                    For RwIdx As Long = 0 To TblEnt.Rows.Count - 1                                                                                  ' Loop Through Table Rows
                      For CnIdx As Long = 0 To TblEnt.Columns.Count - 1                                                                       ' Loop Through Table Columns
                        If TblEnt.Cells(RwIdx, CnIdx).TextStyleId.HasValue Then                                                               ' If Table Cell Text Style ID Value Has Value
                          If SrcCol.Contains(TblEnt.Cells(RwIdx, CnIdx).TextStyleId.Value) Then                                               ' If Table Cell Text Style ID In Source List Then
                            TblEnt.Cells(RwIdx, CnIdx).TextStyleId = TarIde                                                                   ' Replace Cell Text Style ID Value Of Target Table ID
                          End If                                                                                                              ' End If Table Cell Text Style ID In Source List
                        End If                                                                                                                ' End If Table Cell Text Style ID Value Has Value Then
                      Next                                                                                                                    ' Next Column Index
                    Next                                                                                                                    ' Next Row Index
                  End Using                                                                                                                     ' Dispose Of Entity
                Case Else                                                                                                         ' Default
                  If ObjLst.Contains(ActEnt.GetType.Name) Then                                                                                  ' If Entity In Object List Then
                    ' Late-bound call; the returned value is converted to an ObjectId for the
                    ' membership test.
                    Dim TstIde As ObjectId = CallByName(ActEnt, ActTok, CallType.Get)                                                           ' Get Text Style ID From Object
                    If SrcCol.Contains(TstIde) Then CallByName(ActEnt, ActTok, CallType.Set, TarIde)                                            ' If In Source Object List Then Reassign To Target Text Style
                  End If                                                                                                                        ' End If Entity In Object List Then
              End Select                                                                                                                   ' End Select
            End Using                                                                                                                      ' Dispose Of Entity
          Next                                                                                                                        ' Next Entity
        Next                                                                                                                        ' Next Block Table Record
        ' Relocking happens in the same transaction as the reassignments, so both are committed
        ' together.
        If LckLst.Count > 0 Then                                                                                                          ' If Number Of Locked Layer Greater Than Zero
          For Each LyrNme As String In LckLst                                                                                                 ' Loop Through Locked Layer List
            Using CurLyr As LayerTable = ActDbs.LayerTableId.GetObject(OpenMode.ForRead)                                                      ' Open Current Layer Table For Read
              Dim LyrRcd As LayerTableRecord = ActTrn.GetObject(CurLyr.Item(LyrNme), OpenMode.ForWrite)                                       ' Open Layer Table Record For Write
              LyrRcd.IsLocked = True                                                                                                          ' Lock Layer
            End Using                                                                                                                         ' Dispose Of Layer Table
          Next                                                                                                                                ' Layer Loop
        End If                                                                                                                                ' End If Number Of Locked Layer Greater Than Zero
        ' Purge reduces SrcCol to the styles nothing references any more; only those remain to be
        ' erased.
        If PurSty.Checked Then
          ActDbs.Purge(SrcCol)
          For Each ActIde As ObjectId In SrcCol
            Dim TxtRcd As TextStyleTableRecord = ActTrn.GetObject(ActIde, OpenMode.ForWrite)
            ' Removing the name deselects it, so whatever stays selected afterwards is a style
            ' that could not be purged.
            SrcLst.SelectedItems.Remove(TxtRcd.Name)
            TxtRcd.Erase()
          Next
          ' Remaining selections are source styles still referenced somewhere, for example by
          ' xref-dependent or unhandled objects.
          If SrcLst.SelectedItems.Count > 0 Then
            Dim ActMsg As String = "Unable to purge these styles:" & vbCrLf
            For Each ActStr As String In SrcLst.SelectedItems
              ActMsg &= vbCrLf & ActStr
            Next
            MsgBox(ActMsg, MsgBoxStyle.Information, Text)
          End If
        End If
        ' Nothing above is saved until this point; if an exception occurs earlier the transaction
        ' is disposed without commit, which also undoes the layer unlocks.
        ActTrn.Commit()                                                                                                                   ' Commit Changes
      End Using                                                                                                                           ' Dispose Of Active Transaction
      ' The form closes only after a completed merge; the refusal branch leaves it open for a new
      ' choice.
      Me.Close()                                                                                                                          ' Close The Form
    Else
      MsgBox("Target Style Included in Source List", vbExclamation, Me.Text)                                                              ' Inform User Target Style Included In Source List
    End If
  End Sub

  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()                                                                                                                            ' Close The Form
  End Sub

  ''' <summary>
  ''' This key serves as both the registry value group and the help topic.
  ''' </summary>
  Private ObjKey As String = "AnnStyMrg"
  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    ' The purge choice is saved on every close, including Cancel.
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PurSty", PurSty.Checked)
  End Sub

  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Purging defaults to on when no stored value exists.
    PurSty.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PurSty", True)                                                        ' Get Registry Value
    Dim ActDbs As Database = IcadApp.DocumentManager.MdiActiveDocument.Database                                                           ' Get Reference To Active Database
    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction                                                              ' Start Transaction
      Using TxtTbl As TextStyleTable = ActDbs.TextStyleTableId.GetObject(OpenMode.ForRead, False)                                         ' Open Text Table For Read
        For Each TxtSty As ObjectId In TxtTbl                                                                                             ' Loop Through Text Table
          Using TxtRcd As TextStyleTableRecord = ActTrn.GetObject(TxtSty, OpenMode.ForRead)                                               ' Open Text Table Record For Read
            ' Erased, shape-file and xref-dependent styles are left out of both lists.
            If Not TxtRcd.IsErased AndAlso Not TxtRcd.IsShapeFile AndAlso Not TxtRcd.IsDependent Then                                     ' Not XRef Dependent And Native Format
              TarLst.Items.Add(TxtRcd.Name)                                                                                               ' Add Style To Target List
              ' STANDARD may be chosen as the target but is never offered as a source; the
              ' upper-cased comparison catches any letter case.
              If TxtRcd.Name.ToUpper <> "STANDARD" Then SrcLst.Items.Add(TxtRcd.Name)                                                     ' If Not Standard Then Add Style To Source List
            End If                                                                                                                        ' End If
          End Using                                                                                                                       ' Dispose Of Row
        Next
      End Using                                                                                                                           ' Dispose Of Table
    End Using                                                                                                                             ' Dispose Of Transaction
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub
End Class
