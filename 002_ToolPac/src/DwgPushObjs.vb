Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices

Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput

''' <summary>
''' Lists the named objects of the active drawing in a tree and pushes the checked ones into every
''' drawing listed in DwgLst, writing a status per row.
''' </summary>
Public Class DwgPushObjs

  ' Public members
  Public Structure TVITEM
    ''' <summary>
    ''' The field order and types must match the Win32 TVITEM layout, because the structure is
    ''' marshalled as is by StructureToPtr.
    ''' </summary>
    Dim mask As Int32
    Dim hItem As IntPtr
    Dim state As Int32
    Dim stateMask As Int32
    Dim lpszText As String
    Dim cchTextMax As Int32
    Dim iImage As Int32
    Dim iSelectedImage As Int32
    Dim cChildren As Int32
    Dim lParam As IntPtr
  End Structure

  ''' <summary>
  ''' Used only to send TVM_SETITEM, which hides the checkbox on root nodes.
  ''' </summary>
  <DllImport("user32.dll", EntryPoint:="SendMessage")>
  Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
  End Function

  Public Const TV_FIRST As Int32 = &H1100
  Public Const TVM_SETITEM As Int32 = TV_FIRST + 63
  Public Const TVIF_STATE As Int32 = 8
  ''' <summary>
  ''' The state image index sits in bits 12 to 15, so setting these bits to zero removes the
  ''' checkbox image.
  ''' </summary>
  Public Const TVIS_STATEIMAGEMASK As Int32 = &HF000

  ''' <summary>
  ''' True while DoProcess runs; a Stop click clears it and the loop checks it at the start of each
  ''' row.
  ''' </summary>
  Dim PrcAct As Boolean = False

  ' Private members
  Dim BlkTop As TreeNode = Nothing
  Dim DimTop As TreeNode = Nothing
  Dim LayTop As TreeNode = Nothing
  Dim LyoTop As TreeNode = Nothing
  Dim LtpTop As TreeNode = Nothing
  Dim TblTop As TreeNode = Nothing
  Dim TxtTop As TreeNode = Nothing
  Dim UcsTop As TreeNode = Nothing
  Dim VueTop As TreeNode = Nothing
  Dim ObjKey As String = "DwgPusObj"

  ''' <summary>
  ''' Names are compared after ToUpper, so entries must be upper case; these linetypes are never
  ''' listed.
  ''' </summary>
  Dim LtpInv As New List(Of String)(New String() {"BYBLOCK", "BYLAYER", "CONTINUOUS"})

  Private Sub DoProcess()

    ' Check for tasks
    If DwgLst.PrcLst.Rows.Count > 0 Then
      ' Initialize
      Dim ProCur As Integer = 0, ProMax As Integer = DwgLst.PrcLst.Rows.Count

      ' Loop through the rows in the listview
      For Rw As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1
        ' Initialize
        Dim PrcSta As String = ""

        ' If Stop clicked then exit
        If Not PrcAct Then
          ' Rows not yet reached keep their old status, and the column resize and final progress
          ' reset are skipped.
          Exit Sub
        End If

        ' Update current row, then make visible
        DwgLst.PrcLst.Rows(Rw).Selected = True
        DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = Rw
        ' DoEvents lets a Stop click be handled between rows; it is the only way PrcAct can turn
        ' False during the loop.
        DoEvents()

        ' Get the drawing name
        Dim FilNam As String = DwgLst.PrcLst.Rows(Rw).Cells(0).Value

        ' Check for a missing drawing
        If Not System.IO.File.Exists(FilNam) Then
          ' The checks run in order, so the first failing one sets the status.
          PrcSta = "Skipped, Drawing File Missing!"
        ElseIf System.IO.File.Exists(Path.ChangeExtension(FilNam, ".dwl")) Then
          PrcSta = "Skipped, Drawing Lock Found!"
        ElseIf (System.IO.File.GetAttributes(FilNam) And System.IO.FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
          PrcSta = "Skipped, Drawing is Read Only!"
        ElseIf DwgVersInt(FilNam) > VersionNum(ActEdt()) Then
          PrcSta = "Skipped, Drawing Version Higher!"
        End If

        ' If no issues then process
        If PrcSta.Length = 0 Then
          ' Assign the log file name (for all processing)
          Dim LogNam As String = Path.ChangeExtension(FilNam, ".log")
          ' Captured before any save so PreDat can put the old time back.
          Dim FilOld As Date = IO.Directory.GetLastWriteTime(FilNam)

          ' No default objects and no document; everything comes from ReadDwgFile.
          Using FilDwg As New Database(False, True)
          FilDwg.ReadDwgFile(FilNam, IO.FileShare.ReadWrite, False, Nothing)

          ' Start a transaction
          Using LclTrn As Transaction = FilDwg.TransactionManager.StartTransaction
            ' Load local database (modelspace)
            Dim ColOwn As New Dictionary(Of TreeNode, ObjectId)
            ' A TreeNode key is used for each branch, so each top node must exist and be distinct
            ' or Add throws. Layouts are left out and handled below.
            ColOwn.Add(BlkTop, FilDwg.BlockTableId)
            ColOwn.Add(DimTop, FilDwg.DimStyleTableId)
            ColOwn.Add(LayTop, FilDwg.LayerTableId)
            ColOwn.Add(LtpTop, FilDwg.LinetypeTableId)
            ColOwn.Add(TblTop, FilDwg.TableStyleDictionaryId)
            ColOwn.Add(TxtTop, FilDwg.TextStyleTableId)
            ColOwn.Add(UcsTop, FilDwg.UcsTableId)
            ColOwn.Add(VueTop, FilDwg.ViewTableId)

            For Each ItmPar As KeyValuePair(Of TreeNode, ObjectId) In ColOwn
              Dim ColSel As New ObjectIdCollection

              For Each TreChd As TreeNode In ItmPar.Key.Nodes
                If TreChd.Checked Then
                  ' The Tag holds an ObjectId from the active drawing, set in MainForm_Load.
                  ColSel.Add(TreChd.Tag)
                End If
              Next

              ' Replace overwrites records with the same name in the target drawing. The call is
              ' made even when nothing under the branch is checked.
              FilDwg.WblockCloneObjects(ColSel, ItmPar.Value, New IdMapping(), DuplicateRecordCloning.Replace, False)
            Next

            ' Copy all the layouts (other than the Model layout)
            Dim LstDwg As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

            Try
            For Each TreChd As TreeNode In LyoTop.Nodes
              If TreChd.Checked Then
                ' Get the current layout name
                Dim LyoNam As String = TreChd.Text

                ' LayoutManager works on the working database, so the active drawing must be
                ' current before its layout is looked up by name.
                HostApplicationServices.WorkingDatabase = LstDwg

                ' Start a transaction
                Using CurTrn As Transaction = LstDwg.TransactionManager.StartTransaction
                  ' Limit by layout
                  Dim LyoLst As ObjectId = LayoutManager.Current.GetLayoutId(LyoNam)
                  Dim LyoRec As Layout = CurTrn.GetObject(LyoLst, OpenMode.ForRead)
                  Dim BtrRec As BlockTableRecord = CurTrn.GetObject(LyoRec.BlockTableRecordId, OpenMode.ForRead)

                  ' Copy the entities from the layout
                  Dim ColLyo As New ObjectIdCollection
                  ' Every entity in the source layout block is collected for cloning.
                  For Each ObjEnt As ObjectId In BtrRec
                    ColLyo.Add(ObjEnt)
                  Next

                  ' Get the new layout
                  ' FYI IntelliCAD uses ACRX Style layout handling.
                  ' So layout manipulations have to be made using the LayoutManger and hence 
                  ' the working database has to be set to the local (before layout manipulations)
                  HostApplicationServices.WorkingDatabase() = FilDwg

                  ' Save original current
                  Dim LyoMgr As LayoutManager = LayoutManager.Current
                  ' Kept so the target's current layout can be restored after CreateLayout.
                  Dim CurLay As String = LyoMgr.CurrentLayout

                  ' A layout of the same name is deleted first, so the whole layout is replaced
                  ' rather than merged.
                  If LyoMgr.GetLayoutId(LyoNam) <> ObjectId.Null Then
                    LyoMgr.DeleteLayout(LyoNam)
                  End If

                  ' Create a new layout (delete anything there before we start).
                  Dim LytId As ObjectId = LyoMgr.CreateLayout(LyoNam)
                  ' Open the new layout in write mode for insert
                  Dim LytRec As Layout = LclTrn.GetObject(LytId, OpenMode.ForWrite)

                  ' Copy the contents of the layout to the new layout
                  LytRec.CopyFrom(LyoRec)

                  ' Insert the entities in the new layout
                  FilDwg.WblockCloneObjects(ColLyo, LytRec.BlockTableRecordId, New IdMapping(), DuplicateRecordCloning.MangleName, False)

                  ' Reset the current
                  LyoMgr.CurrentLayout = CurLay
                End Using
              End If
            Next

            Finally
              ' Restore working database before committing
              HostApplicationServices.WorkingDatabase() = LstDwg
            End Try

            ' Commit changes
            ProBar.Value = ((ProCur + 1) / ProMax) * 100
            ' Lets the bar repaint. The value is ((ProCur + 1) / ProMax) * 100, so the second of
            ' four rows gives 50.
            DoEvents()

            ' Committed before SaveAs so the cloned objects are written out.
            LclTrn.Commit()

            ' Save a backup on user wishes
            If DwgBak.Checked Then
              ' The backup is the unmodified file, since it is copied before the file is replaced.
              ' Any earlier .bak is removed first.
              Dim BakNam As String = Path.GetDirectoryName(FilNam) & "\" & Path.GetFileNameWithoutExtension(FilNam) & ".bak"
              IO.File.Delete(BakNam)
              IO.File.Copy(FilNam, BakNam)
            End If

            ' Save the updated drawing
            FilDwg.RetainOriginalThumbnailBitmap = True

            ' FYI the following operations confuse the File Date/Time of the drawing being saved
            ' Save file to temp name
            Dim TmpNam As String = Path.GetDirectoryName(FilNam) & "\" & Path.GetFileNameWithoutExtension(FilNam) & ".tmp"
            ' The file is saved under a .tmp name in the same folder, then swapped in, and it is
            ' always written in the current DWG version.
            FilDwg.SaveAs(TmpNam, DwgVersion.Current)

            ' Check for Preserve File Date
            IO.File.Delete(FilNam)
            ' The move leaves a new write time, so the old time is restored afterwards.
            IO.File.Move(TmpNam, FilNam)
            If PreDat.Checked Then
              IO.Directory.SetLastWriteTime(FilNam, FilOld)
            End If

            ' Update status
            PrcSta = "Processed, Drawing File Updated!"
          End Using
          End Using
        End If

        ' Update the listview
        DwgLst.PrcLst.Rows(Rw).Cells(3).Value = PrcSta

        ' Increment the progress count
        ProCur = ProCur + 1                         ' Next load
      Next

      ' Make sure the columns are wide enough for the data
      DwgLst.PrcLst.AutoResizeColumns()

      ' Reset progress bar
      ProBar.Value = 100
    Else
      ' An empty list gives only a message and leaves the progress bar unchanged.
      MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Text)
    End If

  End Sub

  ''' <summary>
  ''' The splitter width is stored under ObjKey and the two options under AppGenSet.
  ''' </summary>
  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    ' Write out the current form coordinates
    RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
    RegPutValue("ToolPac", "AppGenSet", "DwgBak", DwgBak.Checked)
    RegPutValue("ToolPac", "AppGenSet", "PreDat", PreDat.Checked)

  End Sub

  Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

    ' Check for Quit
    If e.KeyCode = Keys.Escape Then Me.Close()

  End Sub

  ''' <summary>
  ''' Builds the tree from the active drawing. The backup option defaults to on and preserving the
  ''' date defaults to off.
  ''' </summary>
  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

    ' Retrieve form data from the registry
    SplCon.SplitterDistance = RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
    DwgBak.Checked = RegGetValue("ToolPac", "AppGenSet", "DwgBak", True)
    PreDat.Checked = RegGetValue("ToolPac", "AppGenSet", "PreDat", False)

    ' Add the general classes
    BlkTop = ObjTre.Nodes.Add("BlkTop", "Blocks")
    ' Each node key ends in "Top", which ObjTre_AfterCheck uses to recognise root nodes.
    DimTop = ObjTre.Nodes.Add("DimTop", "DimStyles")
    LayTop = ObjTre.Nodes.Add("LayTop", "Layers")
    LtpTop = ObjTre.Nodes.Add("LtpTop", "Linetypes")
    LyoTop = ObjTre.Nodes.Add("LyoTop", "Layouts")
    TblTop = ObjTre.Nodes.Add("TblTop", "TableStyles")
    TxtTop = ObjTre.Nodes.Add("TxtTop", "TextStyles")
    UcsTop = ObjTre.Nodes.Add("UcsTop", "Ucss")
    VueTop = ObjTre.Nodes.Add("VueTop", "Views")

    ' Start a transaction
    Dim LclDwg As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
    Using LclTrn As Transaction = LclDwg.TransactionManager.StartTransaction
      ' Get the block table from the drawing
      Dim BlkTbl As BlockTable = LclDwg.BlockTableId.GetObject(OpenMode.ForRead)

      For Each BlkId As ObjectId In BlkTbl
        ' Open the block table record for read
        Dim BlkRec As BlockTableRecord = LclTrn.GetObject(BlkId, OpenMode.ForRead)
        ' Layout block records feed the Layouts branch instead of Blocks.
        If Not BlkRec.IsLayout Then
          ' Check for dependent block (i.e. Xref)
          If Not BlkRec.IsDependent AndAlso Not BlkRec.IsFromExternalReference AndAlso Not BlkRec.IsAnonymous Then
            With BlkTop.Nodes.Add(BlkRec.Name)
              .ToolTipText = BlkRec.Comments
              .Tag = BlkRec.ObjectId
            End With
          End If
        Else
          ' Open the Layout object as we need the layout name which is conveniently not available on the BlockTableRecord...
          Dim LyoRec As Layout = LclTrn.GetObject(BlkRec.LayoutId, OpenMode.ForRead)

          ' The name is compared in upper case, so the Model layout is skipped in any casing.
          If Not LyoRec.LayoutName.ToUpper = "MODEL" Then
            ' Get the name of the named layout
            ' Add the Layout to a collection
            With LyoTop.Nodes.Add(LyoRec.LayoutName)
              .ToolTipText = BlkRec.Comments
              ' The Tag is the Layout id, but DoProcess finds layouts by node text.
              .Tag = LyoRec.ObjectId
            End With
          End If
        End If
      Next

      ' Get the DimStyle table from the drawing
      Dim DskTbl As DimStyleTable = LclDwg.DimStyleTableId.GetObject(OpenMode.ForRead)

      ' STANDARD and dependent dimension styles are not listed.
      For Each DskId As ObjectId In DskTbl
        Using CurDsr As DimStyleTableRecord = LclTrn.GetObject(DskId, OpenMode.ForRead)
          ' Check on record status
          If Not CurDsr.IsDependent AndAlso Not CurDsr.Name.ToUpper = "STANDARD" Then
            With DimTop.Nodes.Add(CurDsr.Name)
              .Tag = CurDsr.ObjectId
            End With
          End If
        End Using
      Next

      ' Get the Layer table from the drawing
      Dim LayTbl As LayerTable = LclDwg.LayerTableId.GetObject(OpenMode.ForRead)

      For Each LayId As ObjectId In LayTbl
        Using LayTblRec As LayerTableRecord = LclTrn.GetObject(LayId, OpenMode.ForRead)
          ' Check on record status
          If Not LayTblRec.IsDependent Then
            With LayTop.Nodes.Add(LayTblRec.Name)
              .ToolTipText = LayTblRec.Description
              .Tag = LayTblRec.ObjectId
            End With
          End If
        End Using
      Next

      ' Get the Linetype table from the drawing
      Dim LtpTbl As LinetypeTable = LclDwg.LinetypeTableId.GetObject(OpenMode.ForRead)

      For Each ObjId As ObjectId In LtpTbl
        Using ObjRec As LinetypeTableRecord = LclTrn.GetObject(ObjId, OpenMode.ForRead)
          ' Check on record status
          If Not ObjRec.IsDependent AndAlso Not LtpInv.Contains(ObjRec.Name.ToUpper) Then
            With LtpTop.Nodes.Add(ObjRec.Name)
              .ToolTipText = ObjRec.Comments
              .Tag = ObjRec.ObjectId
            End With
          End If
        End Using
      Next

      ' Get the TableStyle dictionary from the drawing
      Dim TblDic As DBDictionary = LclTrn.GetObject(LclDwg.TableStyleDictionaryId, OpenMode.ForRead)

      ' The table styles are held in a dictionary, so entries come as DictionaryEntry and only the
      ' STANDARD name is filtered.
      For Each ObjPar As DictionaryEntry In TblDic
        Dim ObjRec As TableStyle = LclTrn.GetObject(ObjPar.Value, OpenMode.ForRead)
        ' Note: could not find a standard table style, so the "dependency" cannot be tested.
        If Not ObjRec.Name.ToUpper = "STANDARD" Then
          With TblTop.Nodes.Add(ObjRec.Name)
            .Tag = ObjRec.ObjectId
          End With
        End If
      Next

      ' Get the TextStyle table from the drawing
      Dim TxtTbl As TextStyleTable = LclDwg.TextStyleTableId.GetObject(OpenMode.ForRead)

      For Each ObjId As ObjectId In TxtTbl
        Using ObjRec As TextStyleTableRecord = LclTrn.GetObject(ObjId, OpenMode.ForRead)
          ' Check on record status
          If Not ObjRec.IsShapeFile AndAlso Not ObjRec.IsDependent AndAlso Not ObjRec.Name.ToUpper = "STANDARD" Then
            With TxtTop.Nodes.Add(ObjRec.Name)
              .Tag = ObjRec.ObjectId
            End With
          End If
        End Using
      Next

      ' Get the Ucs table from the drawing
      Dim UcsTbl As UcsTable = LclDwg.UcsTableId.GetObject(OpenMode.ForRead)
      For Each ObjId As ObjectId In UcsTbl
        Using ObjRec As UcsTableRecord = LclTrn.GetObject(ObjId, OpenMode.ForRead)
          ' Check on record status
          If Not ObjRec.IsDependent Then
            With UcsTop.Nodes.Add(ObjRec.Name)
              .Tag = ObjRec.ObjectId
            End With
          End If
        End Using
      Next

      ' Get the View table from the drawing
      Dim VueTbl As ViewTable = LclDwg.ViewTableId.GetObject(OpenMode.ForRead)

      For Each ObjId As ObjectId In VueTbl
        Using ObjRec As ViewTableRecord = LclTrn.GetObject(ObjId, OpenMode.ForRead)
          ' Check on record status
          If Not ObjRec.IsDependent Then
            With VueTop.Nodes.Add(ObjRec.Name)
              .Tag = ObjRec.ObjectId
            End With
          End If
        End Using
      Next
    End Using

    ' Remove the CheckBoxes on Root Level Nodes using API calls
    RemoveCheckboxesOnRootNodes()

    ' Sort with no checkboxes (as checkboxes left in gives a wierd display)
    ObjTre.Sort()

    ' Expand all the nodes
    ObjTre.ExpandAll()
    ' After Sort, the first node is the alphabetically first branch.
    ObjTre.SelectedNode = ObjTre.Nodes(0)

    ' Initialize internal data
    DwgLst.PrcLst.Columns("StaOne").Visible = False
    DwgLst.PrcLst.Columns("StaTwo").Visible = False

    ' Turn on key previewing
    KeyPreview = True

  End Sub


  ''' <summary>
  ''' Checking a root node sets all its children to match. Changes to a child never reach its
  ''' parent.
  ''' </summary>
  Private Sub ObjTre_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles ObjTre.AfterCheck

    ' Check to see if it is a root node
    If e.Node.Name.EndsWith("Top") Then
      For Each NodChd As TreeNode In e.Node.Nodes
        NodChd.Checked = e.Node.Checked
      Next
    End If

  End Sub

  Private Sub ObjTre_KeyDown(sender As Object, e As KeyEventArgs) Handles ObjTre.KeyDown
    ' Space would otherwise toggle the selected node, including root nodes whose boxes are hidden.
    If e.KeyCode = Keys.Space Then
      e.SuppressKeyPress = True
    End If
  End Sub

  Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

    ' Call the help
    ShowHelp(ActEdt(), ObjKey)

  End Sub

  Private Sub StartStop_Click(sender As Object, e As EventArgs) Handles StartStop.Click

    ' The same button starts and stops. DoProcess runs on the UI thread, so a second click only
    ' arrives through DoEvents inside the loop.
    If Not PrcAct Then
      StartStop.Text = "Stop"
      PrcAct = True

      ' Process the files looking for tasks
      Try
        DoProcess()
      Finally
        ' Set buttons to default
        StartStop.Text = "Start"
        PrcFrm.Text = "Processing"
        PrcAct = False
      End Try
    Else
      ' Set buttons to default
      StartStop.Text = "Start"
      PrcFrm.Text = "Processing"
      PrcAct = False
    End If


  End Sub

  ''' <summary>
  ''' The tree needs window handles here and is called before Sort. The Checked property of root
  ''' nodes still exists, only the box is hidden.
  ''' </summary>
  Public Function RemoveCheckboxesOnRootNodes() As Boolean

    ' Remove checkboxes on root node
    For Nod As Integer = 0 To ObjTre.Nodes.Count - 1
      ' Get the TreeView Node
      Dim TvNode As TreeNode = ObjTre.Nodes(Nod)

      ' Turn off the checkbox
      Dim TvItm As TVITEM = Nothing
      TvItm.mask = TVIF_STATE
      TvItm.hItem = TvNode.Handle
      TvItm.stateMask = TVIS_STATEIMAGEMASK
      TvItm.state = 0
      Dim lPtr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(TvItm))
      Marshal.StructureToPtr(TvItm, lPtr, False)
      SendMessage(ObjTre.Handle, TVM_SETITEM, IntPtr.Zero, lPtr)
      Marshal.FreeHGlobal(lPtr)
    Next

  End Function

End Class
