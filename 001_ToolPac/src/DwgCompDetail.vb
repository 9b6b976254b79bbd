' Compares two drawing files chosen by path and lists their differences in the ResGrd grid. Each
' row has five values: category, item, old value, new value and status. Each checkbox turns on one
' category: registered application ids, blocks, dimension styles, groups, layers, layouts,
' linetypes, plot settings, text styles, UCSs, views, header variables or entities. Both files are
' read into side databases under uncommitted transactions. Every table or dictionary category
' makes two passes: old to new reports "Not Found" and property differences, and new to old
' reports "Added". The entity category matches entities by handle, then copies each flagged entity
' into a same-named layout of the active drawing and recolours it by outcome, between a layout
' preparation step and a cleanup step on that drawing.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports System.IO
Imports Microsoft.Win32
Imports Bricscad.ApplicationServices
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DwgCompDetail
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private ObjKey As String = "DwgCmpDet"

    ''' <summary>
    ''' InitializeComponent builds the designer controls that Accept_Click reads (path boxes,
    ''' checkboxes, the grid and the Accept button), so it has to run before any of those are
    ''' touched.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form is disposed even if releasing the component
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose (disposing True). On a finalizer
            ' call, other managed objects may already be gone, so they are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base class releases the window handle and child controls whatever happened to
            ' the component container above.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole comparison synchronously on the UI thread in this order: check paths, prepare
    ''' the active drawing's layouts, read both files, run each checked category, clone flagged
    ''' entities, then restore layouts and UI state. No grid rows are cleared here, so new rows add
    ''' onto whatever the grid already holds.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        'Open both drawings and compare objects to report properties as missing or changed
        If OldFil.Text.ToUpper <> NewFil.Text.ToUpper Then
            ' Both paths must name existing files, and the path test just above it compares
            ' upper-cased text. If either check fails, a message box is the only effect and the
            ' active drawing is not touched.
            If File.Exists(OldFil.Text) AndAlso File.Exists(NewFil.Text) Then
                ' Accept stays disabled while the run lasts, so the DoEvents calls cannot let a
                ' second click start an overlapping comparison. Only the failure handler below
                ' turns it back on.
                Accept.Enabled = False
                ' Grid layout is suspended while many rows may be added. The matching ResumeLayout
                ' sits after the Try, so it runs on success and on failure.
                ResGrd.SuspendLayout()
                Cursor = Cursors.WaitCursor
                ' Pumping messages here lets the wait cursor and the disabled button repaint
                ' before the long blocking work starts.
                DoEvents()
                ' The two layout helpers run under one transaction on the active database. It is
                ' committed before either side file is read.
                Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' Called with the active editor and the name "Layout2"; no result is used.
                    LayoutDelete(ActEdt, "Layout2")
                    ' Passes "Layout1" and "."; the cleanup after the comparison passes this same
                    ' "." name to LayoutDelete, so these two steps belong together.
                    LayoutRename(ActEdt, "Layout1", ".")
                    Tx.Commit()
                End Using
                ' Exceptions from reading the files, or from any category step that has no handler
                ' of its own, land in the Catch below. Rows already added before the failure stay
                ' in the grid.
                Try
                ' buildDefaultDrawing False gives empty databases that ReadDwgFile can fill, and
                ' noDocument True keeps them apart from any open document. Both are disposed at
                ' End Using, so every ObjectId taken from them, including those cloned in the
                ' entity step, must be used before that point.
                Using OldDwg As New Database(False, True), NewDwg As New Database(False, True)
                    ' FileShare.ReadWrite lets the file be read even while another process has it
                    ' open for writing. A missing, locked or unreadable file throws to the outer
                    ' Catch.
                    OldDwg.ReadDwgFile(OldFil.Text, IO.FileShare.ReadWrite, False, "")
                    ' Read only after the old file succeeded, so a failure in the old file skips
                    ' this read.
                    NewDwg.ReadDwgFile(NewFil.Text, IO.FileShare.ReadWrite, False, "")
                    ' Each database needs its own transaction because an object can only be opened
                    ' through its own database's transaction manager. Neither transaction is
                    ' committed, so both abort at End Using and nothing is written back to either
                    ' file.
                    Using OldTx As Transaction = OldDwg.TransactionManager.StartTransaction, NewTx As Transaction = NewDwg.TransactionManager.StartTransaction
                        ' The category blocks below are independent and each is gated by its
                        ' checkbox. Their order fixes the order in which row groups appear in the
                        ' grid.
                        If ChkAid.Checked Then
                            ' AppIds are compared by name only: presence in each direction, with
                            ' no other properties.
                            Using OldRat As RegAppTable = OldTx.GetObject(OldDwg.RegAppTableId, OpenMode.ForRead), NewRat As RegAppTable = NewTx.GetObject(NewDwg.RegAppTableId, OpenMode.ForRead)
                                'Verify all AppID's
                                'Check if old file AppID's exist in new file
                                For Each OldRar As ObjectId In OldRat
                                    Using OldApp As RegAppTableRecord = OldTx.GetObject(OldRar, OpenMode.ForRead)
                                        ' Has is a name lookup in the other database's table.
                                        ' Presence is decided by name alone because ObjectIds from
                                        ' two databases cannot be matched directly.
                                        If Not NewRat.Has(OldApp.Name) Then
                                            ' Presence rows use this shape in every category:
                                            ' empty item column, the name under the old column,
                                            ' empty new column, and the status text.
                                            ResGrd.Rows.Add("AppIds", "", OldApp.Name, "", "Not Found")
                                        End If
                                    End Using
                                Next
                                'Check if new file AppID's exist in old file
                                For Each NewRar As ObjectId In NewRat
                                    Using NewApp As RegAppTableRecord = NewTx.GetObject(NewRar, OpenMode.ForRead)
                                        If Not OldRat.Has(NewApp.Name) Then
                                            ' The added name goes in the new column and the old
                                            ' column stays empty, which mirrors the Not Found
                                            ' rows.
                                            ResGrd.Rows.Add("AppIds", "", "", NewApp.Name, "Added")
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                        If ChkBlk.Checked Then
                            ' The False argument to GetObject means erased records are not opened.
                            Using OldBlkTbl As BlockTable = OldTx.GetObject(OldDwg.BlockTableId, OpenMode.ForRead, False), NewBlkTbl As BlockTable = NewTx.GetObject(NewDwg.BlockTableId, OpenMode.ForRead, False)
                                'Verify all block by object count, relative position (blkdef.origin), and description
                                'Check if old file block table contents exist in new file (but do not check for matches if block is dependent (anonymous/hatch/xref))
                                For Each OldBlkDefId As ObjectId In OldBlkTbl
                                    Using OldBlkDef As BlockTableRecord = OldTx.GetObject(OldBlkDefId, OpenMode.ForRead, False)
                                        ' The forward pass skips names beginning with "*", which
                                        ' include the model and paper space records, and any block
                                        ' that comes from an external reference.
                                        If Not OldBlkDef.Name.StartsWith("*") AndAlso Not OldBlkDef.IsFromExternalReference Then
                                            ' A block missing from the new table gets one presence
                                            ' row, and its contents are not examined.
                                            If Not NewBlkTbl.Has(OldBlkDef.Name) Then
                                                ResGrd.Rows.Add("Blocks", "", OldBlkDef.Name, "", "Not Found")
                                            Else
                                                ' The table indexer returns the new database's
                                                ' ObjectId for the same name, which is then opened
                                                ' through NewTx because it belongs to NewDwg.
                                                Using NewBlkDef As BlockTableRecord = NewTx.GetObject(NewBlkTbl(OldBlkDef.Name), OpenMode.ForRead, False)
                                                    'Get block object counts
                                                    Dim OldBlkObjCnt As Int32 = 0, NewBlkObjCnt As Int32 = 0
                                                    ' The count is taken by plain enumeration of the
                                                    ' record's ObjectIds, with no filtering by type.
                                                    ' With 12 ids in the old definition and 11 in the
                                                    ' new, the row shows "12" and "11".
                                                    For Each OldObjId As ObjectId In OldBlkDef
                                                        OldBlkObjCnt += 1
                                                    Next
                                                    For Each NewObjId As ObjectId In NewBlkDef
                                                        NewBlkObjCnt += 1
                                                    Next
                                                    ' Only the totals are compared. Replacing one entity
                                                    ' with another keeps the count equal and produces no
                                                    ' row.
                                                    If OldBlkObjCnt <> NewBlkObjCnt Then
                                                        ResGrd.Rows.Add("Blocks", OldBlkDef.Name, OldBlkObjCnt.ToString, NewBlkObjCnt.ToString, "Object Count Varies")
                                                    End If
                                                    'Check block origin
                                                    If OldBlkDef.Origin <> NewBlkDef.Origin Then
                                                        ' Both origins appear in the grid in their Point3d
                                                        ' ToString form.
                                                        ResGrd.Rows.Add("Blocks", OldBlkDef.Name, OldBlkDef.Origin.ToString, NewBlkDef.Origin.ToString, "Origin Varies")
                                                    End If
                                                    'Check block description
                                                    If OldBlkDef.Comments.ToUpper <> NewBlkDef.Comments.ToUpper Then
                                                        ' The descriptions are compared upper-cased, so
                                                        ' "Door" and "DOOR" give no row, but the row shows
                                                        ' both texts as stored.
                                                        ResGrd.Rows.Add("Blocks", OldBlkDef.Name, OldBlkDef.Comments, NewBlkDef.Comments, "Description Varies")
                                                    End If
                                                End Using
                                            End If
                                        End If
                                    End Using
                                Next
                                'Check if new file block table contents exist in old
                                For Each NewBlkDefId As ObjectId In NewBlkTbl
                                    ' The reverse pass reports only names missing from the old
                                    ' table. Differences for shared names were already listed by
                                    ' the forward pass.
                                    Using NewBlkDef As BlockTableRecord = NewTx.GetObject(NewBlkDefId, OpenMode.ForRead)
                                        ' Here only the "*" prefix is filtered. External-reference
                                        ' blocks are not excluded in this direction.
                                        If Not NewBlkDef.Name.StartsWith("*") AndAlso Not OldBlkTbl.Has(NewBlkDef.Name) Then
                                            ResGrd.Rows.Add("Blocks", "", "", NewBlkDef.Name, "Added")
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                        If ChkDim.Checked Then
                            ' Dimension styles are checked for presence only, by name in each
                            ' direction; their settings are not compared.
                            Using OldDimTbl As DimStyleTable = OldTx.GetObject(OldDwg.DimStyleTableId, OpenMode.ForRead), NewDimTbl As DimStyleTable = NewTx.GetObject(NewDwg.DimStyleTableId, OpenMode.ForRead)
                                'Verify all dimension styles
                                'Check if old file dimstyle table contents exist in new file
                                For Each OldDimStyId As ObjectId In OldDimTbl
                                    Using OldDimSty As DimStyleTableRecord = OldTx.GetObject(OldDimStyId, OpenMode.ForRead)
                                        ' A style absent from the new table gives one "Not Found"
                                        ' row with its name under the old column.
                                        If Not NewDimTbl.Has(OldDimSty.Name) Then
                                            ResGrd.Rows.Add("DimStyles", "", OldDimSty.Name, "", "Not Found")
                                        End If
                                    End Using
                                Next
                                'Check if new file dimstyle table contents exist in old file
                                For Each NewDimStyId As ObjectId In NewDimTbl
                                    Using NewDimSty As DimStyleTableRecord = NewTx.GetObject(NewDimStyId, OpenMode.ForRead)
                                        If Not OldDimTbl.Has(NewDimSty.Name) Then
                                            ' A style found only in the new file is listed under
                                            ' the new column as "Added".
                                            ResGrd.Rows.Add("DimStyles", "", "", NewDimSty.Name, "Added")
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                        If ChkGrp.Checked Then
                            ' Groups live in a DBDictionary rather than a symbol table.
                            ' Enumerating it yields DictionaryEntry pairs of key and ObjectId,
                            ' which is why Value is cast before opening.
                            Using OldGrpDct As DBDictionary = OldTx.GetObject(OldDwg.GroupDictionaryId, OpenMode.ForRead), NewGrpDct As DBDictionary = NewTx.GetObject(NewDwg.GroupDictionaryId, OpenMode.ForRead)
                                'Verify all drawing groups
                                'Check if old file group dictionary exist in new file
                                For Each OldGrpEntry As DictionaryEntry In OldGrpDct
                                    Using OldDctGrp As Group = OldTx.GetObject(CType(OldGrpEntry.Value, ObjectId), OpenMode.ForRead)
                                        ' The group's own Name is used as the key for looking it
                                        ' up in the other file's dictionary.
                                        If Not NewGrpDct.Contains(OldDctGrp.Name) Then
                                            ResGrd.Rows.Add("Groups", "", OldDctGrp.Name, "", "Not Found")
                                        Else
                                            ' The dictionary indexer returns the entry as Object,
                                            ' so it is cast to ObjectId before NewTx opens it.
                                            Using NewDctGrp As Group = NewTx.GetObject(CType(NewGrpDct(OldDctGrp.Name), ObjectId), OpenMode.ForRead)
                                                ' Only member counts are compared, not which
                                                ' entities are members. Three old members and three
                                                ' different new members give no row.
                                                If OldDctGrp.NumEntities <> NewDctGrp.NumEntities Then
                                                    ' This row puts the group name in the old column and
                                                    ' leaves the item and new columns empty; the two
                                                    ' counts are not shown.
                                                    ResGrd.Rows.Add("Groups", "", OldDctGrp.Name, "", "Entity Count Varies")
                                                End If
                                            End Using
                                        End If
                                    End Using
                                Next
                                'Check if new file group dictionary exist in old file
                                For Each NewGrpEntry As DictionaryEntry In NewGrpDct
                                    Using NewDctGrp As Group = NewTx.GetObject(CType(NewGrpEntry.Value, ObjectId), OpenMode.ForRead)
                                        ' Groups whose names appear only in the new dictionary are
                                        ' reported as "Added".
                                        If Not OldGrpDct.Contains(NewDctGrp.Name) Then
                                            ResGrd.Rows.Add("Groups", "", "", NewDctGrp.Name, "Added")
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                        If ChkLay.Checked Then
                            ' Erased layer records are not opened (third argument False).
                            Using OldLayTbl As LayerTable = OldTx.GetObject(OldDwg.LayerTableId, OpenMode.ForRead, False), NewLayTbl As LayerTable = NewTx.GetObject(NewDwg.LayerTableId, OpenMode.ForRead, False)
                                'Verify all non-dependent layer properties ('can do' properties:  layer on/off (thaw), freeze, lock, color, linetype, lineweight) as missing or changed
                                'Check if old file layer table contents exist in new file
                                For Each OldLayId As ObjectId In OldLayTbl
                                    Using OldLay As LayerTableRecord = OldTx.GetObject(OldLayId, OpenMode.ForRead, False)
                                        ' Layers flagged IsDependent (external-reference layers)
                                        ' are skipped in the forward pass only.
                                        If Not OldLay.IsDependent Then
                                            If Not NewLayTbl.Has(OldLay.Name) Then
                                                ResGrd.Rows.Add("Layers", "", OldLay.Name, "", "Not Found")
                                            Else
                                                ' The new file's layer of the same name is opened so
                                                ' each listed property can be compared side by side.
                                                Using NewLay As LayerTableRecord = NewTx.GetObject(NewLayTbl(OldLay.Name), OpenMode.ForRead, False)
                                                    'Check layer being used
                                                    If OldLay.IsUsed <> NewLay.IsUsed Then
                                                        ' Boolean properties in this block appear in the
                                                        ' grid as "True" or "False" through ToString.
                                                        ResGrd.Rows.Add("Layers", OldLay.Name, OldLay.IsUsed.ToString, NewLay.IsUsed.ToString, "Status Varies")
                                                    End If
                                                    'Check layer status on/off
                                                    If OldLay.IsOff <> NewLay.IsOff Then
                                                        ' On/off is compared separately from frozen, so a
                                                        ' layer can produce both rows.
                                                        ResGrd.Rows.Add("Layers", OldLay.Name, OldLay.IsOff.ToString, NewLay.IsOff.ToString, "On/Off Varies")
                                                    End If
                                                    'Check layer status frozen
                                                    If OldLay.IsFrozen <> NewLay.IsFrozen Then
                                                        ResGrd.Rows.Add("Layers", OldLay.Name, OldLay.IsFrozen.ToString, NewLay.IsFrozen.ToString, "Freeze Varies")
                                                    End If
                                                    'Check layer locked
                                                    If OldLay.IsLocked <> NewLay.IsLocked Then
                                                        ResGrd.Rows.Add("Layers", OldLay.Name, OldLay.IsLocked.ToString, NewLay.IsLocked.ToString, "Locked Varies")
                                                    End If
                                                    'Check layer color
                                                    If OldLay.Color.ColorNameForDisplay <> NewLay.Color.ColorNameForDisplay Then
                                                        ' Colours are compared by their ColorNameForDisplay
                                                        ' text rather than as Color values, and the row
                                                        ' shows those texts.
                                                        ResGrd.Rows.Add("Layers", OldLay.Name, OldLay.Color.ColorNameForDisplay, NewLay.Color.ColorNameForDisplay, "Color Varies")
                                                    End If
                                                    'Check layer linetype
                                                    Using OldLtyTbl As LinetypeTable = OldTx.GetObject(OldDwg.LinetypeTableId, OpenMode.ForRead), NewLtyTbl As LinetypeTable = NewTx.GetObject(NewDwg.LinetypeTableId, OpenMode.ForRead)
                                                        ' Each layer's linetype is opened inside its own
                                                        ' database and compared by name, since the two
                                                        ' databases' ObjectIds cannot be compared. This name
                                                        ' test is case-sensitive, unlike the description and
                                                        ' plot style tests.
                                                        Using OldLty As LinetypeTableRecord = OldTx.GetObject(OldLay.LinetypeObjectId, OpenMode.ForRead), NewLty As LinetypeTableRecord = NewTx.GetObject(NewLay.LinetypeObjectId, OpenMode.ForRead)
                                                            If OldLty.Name <> NewLty.Name Then
                                                                ' The row shows the two linetype names under the
                                                                ' layer's name.
                                                                ResGrd.Rows.Add("Layers", OldLay.Name, OldLty.Name, NewLty.Name, "Linetype Varies")
                                                            End If
                                                        End Using
                                                    End Using
                                                    'Check layer lineweight
                                                    If OldLay.LineWeight <> NewLay.LineWeight Then
                                                        ' LineWeight is an enum, so the row shows the member
                                                        ' names, not numbers.
                                                        ResGrd.Rows.Add("Layers", OldLay.Name, OldLay.LineWeight.ToString, NewLay.LineWeight.ToString, "LineWeight Varies")
                                                    End If
                                                    'Check layer printstyle
                                                    If OldLay.PlotStyleName.ToUpper <> NewLay.PlotStyleName.ToUpper Then
                                                        ' Plot style names are compared upper-cased, and the
                                                        ' row shows them as stored.
                                                        ResGrd.Rows.Add("Layers", OldLay.Name, OldLay.PlotStyleName, NewLay.PlotStyleName, "PlotStyle Varies")
                                                    End If
                                                    'Check layer plottability
                                                    If OldLay.IsPlottable <> NewLay.IsPlottable Then
                                                        ' IsPlottable differences get their own row separate
                                                        ' from the plot style row.
                                                        ResGrd.Rows.Add("Layers", OldLay.Name, OldLay.IsPlottable.ToString, NewLay.IsPlottable.ToString, "Plot Varies")
                                                    End If
                                                    'Check layer description
                                                    If OldLay.Description.ToUpper <> NewLay.Description.ToUpper Then
                                                        ' Descriptions are compared upper-cased, as with
                                                        ' block comments.
                                                        ResGrd.Rows.Add("Layers", OldLay.Name, OldLay.Description, NewLay.Description, "Description Varies")
                                                    End If
                                                End Using
                                            End If
                                        End If
                                    End Using
                                Next
                                'Check if new file layer table contents exist in old
                                For Each NewLayId As ObjectId In NewLayTbl
                                    ' The reverse pass has no IsDependent filter, so any new-only
                                    ' layer name is reported, external-reference layers included.
                                    Using NewLay As LayerTableRecord = NewTx.GetObject(NewLayId, OpenMode.ForRead)
                                        If Not OldLayTbl.Has(NewLay.Name) Then
                                            ResGrd.Rows.Add("Layers", "", "", NewLay.Name, "Added")
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                        If ChkLyo.Checked Then
                            ' Layouts are reached through the block table: each layout block
                            ' record's LayoutId points at the Layout object holding the name and
                            ' plot settings.
                            Using OldBlkTbl As BlockTable = OldTx.GetObject(OldDwg.BlockTableId, OpenMode.ForRead, False), NewBlkTbl As BlockTable = NewTx.GetObject(NewDwg.BlockTableId, OpenMode.ForRead, False)
                                'Check if old file layout block contents exist in new file
                                For Each OldBlkDefId As ObjectId In OldBlkTbl
                                    Using OldBlkDef As BlockTableRecord = OldTx.GetObject(OldBlkDefId, OpenMode.ForRead, False)
                                        ' IsLayout is true for model space and every paper space
                                        ' record, so model space takes part in this check.
                                        If OldBlkDef.IsLayout Then
                                            Using OldLayDef As Layout = OldTx.GetObject(OldBlkDef.LayoutId, OpenMode.ForRead)
                                                ' Set only when the inner scan finds a same-named
                                                ' layout. If it stays False, the old layout is
                                                ' reported as Not Found.
                                                Dim LayoutMatch As Boolean = False
                                                ' For each old layout the whole new block table is
                                                ' scanned, so the work grows with the product of the
                                                ' two table sizes.
                                                For Each NewBlkDefId As ObjectId In NewBlkTbl
                                                    Using NewBlkDef As BlockTableRecord = NewTx.GetObject(NewBlkDefId, OpenMode.ForRead, False)
                                                        If NewBlkDef.IsLayout Then
                                                            Using NewLayDef As Layout = NewTx.GetObject(NewBlkDef.LayoutId, OpenMode.ForRead)
                                                                ' Names pair case-insensitively, so "Layout1" and
                                                                ' "LAYOUT1" are treated as the same layout.
                                                                If OldLayDef.LayoutName.ToUpper = NewLayDef.LayoutName.ToUpper Then
                                                                    ' The checks from here on compare the plot settings
                                                                    ' that Layout inherits from PlotSettings. Text
                                                                    ' values are upper-cased and the others use the <>
                                                                    ' operator.
                                                                    If OldLayDef.CanonicalMediaName.ToUpper <> NewLayDef.CanonicalMediaName.ToUpper Then
                                                                        ResGrd.Rows.Add("Layouts", OldLayDef.LayoutName, OldLayDef.CanonicalMediaName, NewLayDef.CanonicalMediaName, "Media Varies")
                                                                    End If
                                                                    If OldLayDef.PlotCentered <> NewLayDef.PlotCentered Then
                                                                        ResGrd.Rows.Add("Layouts", OldLayDef.LayoutName, OldLayDef.PlotCentered.ToString, NewLayDef.PlotCentered.ToString, "Centered Varies")
                                                                    End If
                                                                    If OldLayDef.PlotConfigurationName.ToUpper <> NewLayDef.PlotConfigurationName.ToUpper Then
                                                                        ' The plotter configuration name is compared
                                                                        ' upper-cased, so only a change of name gives a row.
                                                                        ResGrd.Rows.Add("Layouts", OldLayDef.LayoutName, OldLayDef.PlotConfigurationName, NewLayDef.PlotConfigurationName, "Config Varies")
                                                                    End If
                                                                    If OldLayDef.PlotHidden <> NewLayDef.PlotHidden Then
                                                                        ResGrd.Rows.Add("Layouts", OldLayDef.LayoutName, OldLayDef.PlotHidden.ToString, NewLayDef.PlotHidden.ToString, "Hidden Varies")
                                                                    End If
                                                                    If OldLayDef.PlotOrigin <> NewLayDef.PlotOrigin Then
                                                                        ' The plot origin is a 2D point and is shown in its
                                                                        ' ToString form.
                                                                        ResGrd.Rows.Add("Layouts", OldLayDef.LayoutName, OldLayDef.PlotOrigin.ToString, NewLayDef.PlotOrigin.ToString, "Origin Varies")
                                                                    End If
                                                                    If OldLayDef.PlotPaperUnits <> NewLayDef.PlotPaperUnits Then
                                                                        ResGrd.Rows.Add("Layouts", OldLayDef.LayoutName, OldLayDef.PlotPaperUnits.ToString, NewLayDef.PlotPaperUnits.ToString, "Units Varies")
                                                                    End If
                                                                    If OldLayDef.PlotRotation <> NewLayDef.PlotRotation Then
                                                                        ' Rotation and type are enums, so the row shows
                                                                        ' member names.
                                                                        ResGrd.Rows.Add("Layouts", OldLayDef.LayoutName, OldLayDef.PlotRotation.ToString, NewLayDef.PlotRotation.ToString, "Rotation Varies")
                                                                    End If
                                                                    If OldLayDef.PlotType <> NewLayDef.PlotType Then
                                                                        ResGrd.Rows.Add("Layouts", OldLayDef.LayoutName, OldLayDef.PlotType.ToString, NewLayDef.PlotType.ToString, "Type Varies")
                                                                    End If
                                                                    If OldLayDef.PlotViewportBorders <> NewLayDef.PlotViewportBorders Then
                                                                        ResGrd.Rows.Add("Layouts", OldLayDef.LayoutName, OldLayDef.PlotViewportBorders.ToString, NewLayDef.PlotViewportBorders.ToString, "VpBorders Varies")
                                                                    End If
                                                                    If OldLayDef.StdScale <> NewLayDef.StdScale Then
                                                                        ' StdScale is a Double compared with <>, so any
                                                                        ' difference in the stored value gives a row.
                                                                        ResGrd.Rows.Add("Layouts", OldLayDef.LayoutName, OldLayDef.StdScale.ToString, NewLayDef.StdScale.ToString, "StdScale Varies")
                                                                    End If
                                                                    ' Marks the old layout as found. Its property rows,
                                                                    ' if any, have already been added above.
                                                                    LayoutMatch = True
                                                                    ' Exit For leaves the inner scan at the first name
                                                                    ' match. The enclosing Using blocks still dispose
                                                                    ' the records opened in that iteration.
                                                                    Exit For
                                                                End If
                                                            End Using
                                                        End If
                                                    End Using
                                                Next
                                                ' No new layout had the same name, ignoring case.
                                                If Not LayoutMatch Then ResGrd.Rows.Add("Layouts", "", OldLayDef.LayoutName, "", "Not Found")
                                            End Using
                                        End If
                                    End Using
                                Next
                                'Check if new file layout block contents exist in old
                                For Each NewBlkDefId As ObjectId In NewBlkTbl
                                    Using NewBlkDef As BlockTableRecord = NewTx.GetObject(NewBlkDefId, OpenMode.ForRead)
                                        If NewBlkDef.IsLayout Then
                                            Using NewLayDef As Layout = NewTx.GetObject(NewBlkDef.LayoutId, OpenMode.ForRead)
                                                ' The reverse scan only looks for a name; settings
                                                ' were compared in the forward pass.
                                                Dim LayoutMatch As Boolean = False
                                                For Each OldBlkDefId As ObjectId In OldBlkTbl
                                                    Using OldBlkDef As BlockTableRecord = OldTx.GetObject(OldBlkDefId, OpenMode.ForRead, False)
                                                        If OldBlkDef.IsLayout Then
                                                            Using OldLayDef As Layout = OldTx.GetObject(OldBlkDef.LayoutId, OpenMode.ForRead)
                                                                ' The same case-insensitive name match as the
                                                                ' forward pass.
                                                                If NewLayDef.LayoutName.ToUpper = OldLayDef.LayoutName.ToUpper Then
                                                                    LayoutMatch = True
                                                                    ' Stops the old-table scan once a match is found.
                                                                    Exit For
                                                                End If
                                                            End Using
                                                        End If
                                                    End Using
                                                Next
                                                ' Only layouts whose names are absent from the old
                                                ' file are listed.
                                                If Not LayoutMatch Then ResGrd.Rows.Add("Layouts", "", "", NewLayDef.LayoutName, "Added")
                                            End Using
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                        If ChkLtp.Checked Then
                            ' Linetypes are compared by presence only, by name in each direction.
                            Using OldLtyTbl As LinetypeTable = OldTx.GetObject(OldDwg.LinetypeTableId, OpenMode.ForRead), NewLtyTbl As LinetypeTable = NewTx.GetObject(NewDwg.LinetypeTableId, OpenMode.ForRead)
                                'Verify all linetypes
                                'Check if old file linetype table contents exist in new file
                                For Each OldLtyId As ObjectId In OldLtyTbl
                                    Using OldLty As LinetypeTableRecord = OldTx.GetObject(OldLtyId, OpenMode.ForRead)
                                        If Not NewLtyTbl.Has(OldLty.Name) Then
                                            ' A linetype name missing from the new table gives a
                                            ' "Not Found" row.
                                            ResGrd.Rows.Add("Linetypes", "", OldLty.Name, "", "Not Found")
                                        End If
                                    End Using
                                Next
                                'Check if new file linetype table contents exist in old
                                For Each NewLtyId As ObjectId In NewLtyTbl
                                    Using NewLty As LinetypeTableRecord = NewTx.GetObject(NewLtyId, OpenMode.ForRead)
                                        If Not OldLtyTbl.Has(NewLty.Name) Then
                                            ' A linetype name found only in the new file is listed
                                            ' as "Added".
                                            ResGrd.Rows.Add("Linetypes", "", "", NewLty.Name, "Added")
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                        If ChkPcf.Checked Then
                            ' The plot settings dictionary holds named page setups. Its entries
                            ' are DictionaryEntry pairs, so each Value is cast to ObjectId.
                            Using OldPltDct As DBDictionary = OldTx.GetObject(OldDwg.PlotSettingsDictionaryId, OpenMode.ForRead), NewPltDct As DBDictionary = NewTx.GetObject(NewDwg.PlotSettingsDictionaryId, OpenMode.ForRead)
                                'Check if old file plotconfig dictionary contents exist in new file
                                For Each OldPlotEntry As DictionaryEntry In OldPltDct
                                    Using OldDctPlot As PlotSettings = OldTx.GetObject(CType(OldPlotEntry.Value, ObjectId), OpenMode.ForRead)
                                        ' Plot settings are looked up by their
                                        ' PlotSettingsName as the dictionary key, so a
                                        ' renamed entry shows as Not Found plus Added.
                                        If Not NewPltDct.Contains(OldDctPlot.PlotSettingsName) Then
                                            ' The row shows PlotConfigurationName, the device
                                            ' setting, even though the lookup used
                                            ' PlotSettingsName as the key.
                                            ResGrd.Rows.Add("PlotConfigs", "", OldDctPlot.PlotConfigurationName, "", "Not Found")
                                        Else
                                            ' The key that matched in the forward lookup is used
                                            ' again to fetch the new file's entry.
                                            Using NewDctPlot As PlotSettings = NewTx.GetObject(CType(NewPltDct(OldDctPlot.PlotSettingsName), ObjectId), OpenMode.ForRead)
                                                'Check Canonical Media Name
                                                If OldDctPlot.CanonicalMediaName.ToUpper() <> NewDctPlot.CanonicalMediaName.ToUpper() Then
                                                    ' Rows in this block put the old file's
                                                    ' PlotConfigurationName in the item column.
                                                    ResGrd.Rows.Add("PlotConfigs", OldDctPlot.PlotConfigurationName, OldDctPlot.CanonicalMediaName, NewDctPlot.CanonicalMediaName, "Media Varies")
                                                End If
                                                'Check if plot is centered
                                                If OldDctPlot.PlotCentered <> NewDctPlot.PlotCentered Then
                                                    ResGrd.Rows.Add("PlotConfigs", OldDctPlot.PlotConfigurationName, OldDctPlot.PlotCentered.ToString, NewDctPlot.PlotCentered.ToString, "Centered Varies")
                                                End If
                                                'Check Plot Configuration Name
                                                If OldDctPlot.PlotConfigurationName.ToUpper() <> NewDctPlot.PlotConfigurationName.ToUpper() Then
                                                    ' When the device name itself differs, it shows up
                                                    ' in both the item column and the old-value column.
                                                    ResGrd.Rows.Add("PlotConfigs", OldDctPlot.PlotConfigurationName, OldDctPlot.PlotConfigurationName, NewDctPlot.PlotConfigurationName, "Config Varies")
                                                End If
                                                'Check if hidden lines are plotted
                                                If OldDctPlot.PlotHidden <> NewDctPlot.PlotHidden Then
                                                    ResGrd.Rows.Add("PlotConfigs", OldDctPlot.PlotConfigurationName, OldDctPlot.PlotHidden.ToString, NewDctPlot.PlotHidden.ToString, "Hidden Varies")
                                                End If
                                                'Check Origin
                                                If OldDctPlot.PlotOrigin <> NewDctPlot.PlotOrigin Then
                                                    ' Origins are compared as 2D points and shown in
                                                    ' their ToString form.
                                                    ResGrd.Rows.Add("PlotConfigs", OldDctPlot.PlotConfigurationName, OldDctPlot.PlotOrigin.ToString, NewDctPlot.PlotOrigin.ToString, "Origin Varies")
                                                End If
                                                'Check if Paper Units
                                                If OldDctPlot.PlotPaperUnits <> NewDctPlot.PlotPaperUnits Then
                                                    ResGrd.Rows.Add("PlotConfigs", OldDctPlot.PlotConfigurationName, OldDctPlot.PlotPaperUnits.ToString, NewDctPlot.PlotPaperUnits.ToString, "Units Varies")
                                                End If
                                                'Check if Plot Rotation
                                                If OldDctPlot.PlotRotation <> NewDctPlot.PlotRotation Then
                                                    ResGrd.Rows.Add("PlotConfigs", OldDctPlot.PlotConfigurationName, OldDctPlot.PlotRotation.ToString, NewDctPlot.PlotRotation.ToString, "Rotation Varies")
                                                End If
                                                'Check Plot Type
                                                If OldDctPlot.PlotType <> NewDctPlot.PlotType Then
                                                    ResGrd.Rows.Add("PlotConfigs", OldDctPlot.PlotConfigurationName, OldDctPlot.PlotType.ToString, NewDctPlot.PlotType.ToString, "Type Varies")
                                                End If
                                                'Check Plot Border
                                                If OldDctPlot.PlotViewportBorders <> NewDctPlot.PlotViewportBorders Then
                                                    ResGrd.Rows.Add("PlotConfigs", OldDctPlot.PlotConfigurationName, OldDctPlot.PlotViewportBorders.ToString, NewDctPlot.PlotViewportBorders.ToString, "VpBorders Varies")
                                                End If
                                                'Check PlotStdScale
                                                If OldDctPlot.StdScale <> NewDctPlot.StdScale Then
                                                    ' StdScale is compared as a Double with <>.
                                                    ResGrd.Rows.Add("PlotConfigs", OldDctPlot.PlotConfigurationName, OldDctPlot.StdScale.ToString, NewDctPlot.StdScale.ToString, "StdScale Varies")
                                                End If
                                            End Using
                                        End If
                                    End Using
                                Next
                                'Check if new file plotconfig dictionary contents exist in old
                                For Each NewPlotEntry As DictionaryEntry In NewPltDct
                                    Using NewDctPlot As PlotSettings = NewTx.GetObject(CType(NewPlotEntry.Value, ObjectId), OpenMode.ForRead)
                                        If Not OldPltDct.Contains(NewDctPlot.PlotSettingsName) Then
                                            ' As with Not Found, the added row shows the
                                            ' configuration name rather than the settings name
                                            ' used for the key test.
                                            ResGrd.Rows.Add("PlotConfigs", "", "", NewDctPlot.PlotConfigurationName, "Added")
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                        If ChkTxt.Checked Then
                            ' Text styles are compared by name first, then by font and size
                            ' properties for names present in both files.
                            Using OldTxtTbl As TextStyleTable = OldTx.GetObject(OldDwg.TextStyleTableId, OpenMode.ForRead), NewTxtTbl As TextStyleTable = NewTx.GetObject(NewDwg.TextStyleTableId, OpenMode.ForRead)
                                'Check if old file textstyle table contents exist in new file
                                For Each OldTxtId As ObjectId In OldTxtTbl
                                    Using OldTxt As TextStyleTableRecord = OldTx.GetObject(OldTxtId, OpenMode.ForRead)
                                        ' A style missing from the new table gives one presence
                                        ' row and no property checks.
                                        If Not NewTxtTbl.Has(OldTxt.Name) Then
                                            ResGrd.Rows.Add("TextStyles", "", OldTxt.Name, "", "Not Found")
                                        Else
                                            ' Opened through NewTx with erased records excluded.
                                            Using NewTxt As TextStyleTableRecord = NewTx.GetObject(NewTxtTbl(OldTxt.Name), OpenMode.ForRead, False)
                                                'Check BigFont
                                                If OldTxt.BigFontFileName.ToUpper <> NewTxt.BigFontFileName.ToUpper Then
                                                    ' The big-font file names are compared upper-cased,
                                                    ' so changing only letter case gives no row.
                                                    ResGrd.Rows.Add("TextStyles", OldTxt.Name, OldTxt.BigFontFileName, NewTxt.BigFontFileName, "BigFont Varies")
                                                End If
                                                'Check Font file name
                                                If OldTxt.FileName.ToUpper <> NewTxt.FileName.ToUpper Then
                                                    ResGrd.Rows.Add("TextStyles", OldTxt.Name, OldTxt.FileName, NewTxt.FileName, "FileName Varies")
                                                End If
                                                'Check Text Height
                                                If OldTxt.TextSize <> NewTxt.TextSize Then
                                                    ' Numeric properties in this block are Doubles
                                                    ' compared with <>, and the row shows each value's
                                                    ' ToString.
                                                    ResGrd.Rows.Add("TextStyles", OldTxt.Name, OldTxt.TextSize.ToString, NewTxt.TextSize.ToString, "Height Varies")
                                                End If
                                                'Check Oblique Angle
                                                If OldTxt.ObliquingAngle <> NewTxt.ObliquingAngle Then
                                                    ResGrd.Rows.Add("TextStyles", OldTxt.Name, OldTxt.ObliquingAngle.ToString, NewTxt.ObliquingAngle.ToString, "Oblique Varies")
                                                End If
                                                'Check Last Height
                                                If OldTxt.PriorSize <> NewTxt.PriorSize Then
                                                    ' PriorSize is the last height used with the style,
                                                    ' so it can differ even when TextSize is the same.
                                                    ResGrd.Rows.Add("TextStyles", OldTxt.Name, OldTxt.PriorSize.ToString, NewTxt.PriorSize.ToString, "LastHeight Varies")
                                                End If
                                                'Check Width Factor
                                                If OldTxt.XScale <> NewTxt.XScale Then
                                                    ' XScale is the width factor.
                                                    ResGrd.Rows.Add("TextStyles", OldTxt.Name, OldTxt.XScale.ToString, NewTxt.XScale.ToString, "Width Varies")
                                                End If
                                            End Using
                                        End If
                                    End Using
                                Next
                                'Check if new file textstyle table contents exist in old
                                For Each NewTxtId As ObjectId In NewTxtTbl
                                    Using NewTxt As TextStyleTableRecord = NewTx.GetObject(NewTxtId, OpenMode.ForRead)
                                        If Not OldTxtTbl.Has(NewTxt.Name) Then
                                            ' Added text styles are listed under the new column
                                            ' only.
                                            ResGrd.Rows.Add("TextStyles", "", "", NewTxt.Name, "Added")
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                        If ChkUcs.Checked Then
                            ' Named UCSs are matched by name; for shared names the origin and both
                            ' axis vectors are compared.
                            Using OldUcsTbl As UcsTable = OldTx.GetObject(OldDwg.UcsTableId, OpenMode.ForRead), NewUcsTbl As UcsTable = NewTx.GetObject(NewDwg.UcsTableId, OpenMode.ForRead)
                                'Check if old file ucs table contents exist in new file
                                For Each OldUcsId As ObjectId In OldUcsTbl
                                    Using OldUcs As UcsTableRecord = OldTx.GetObject(OldUcsId, OpenMode.ForRead)
                                        If Not NewUcsTbl.Has(OldUcs.Name) Then
                                            ' A UCS name missing from the new table gives a
                                            ' presence row.
                                            ResGrd.Rows.Add("Ucss", "", OldUcs.Name, "", "Not Found")
                                        Else
                                            Using NewUcs As UcsTableRecord = NewTx.GetObject(NewUcsTbl(OldUcs.Name), OpenMode.ForRead, False)
                                                'Check Origin
                                                If OldUcs.Origin <> NewUcs.Origin Then
                                                    ' Origin and axes are compared with the <> operator
                                                    ' on Point3d and Vector3d, and the rows show their
                                                    ' ToString forms.
                                                    ResGrd.Rows.Add("Ucss", OldUcs.Name, OldUcs.Origin.ToString, NewUcs.Origin.ToString, "Origin Varies")
                                                End If
                                                'Check X Axis
                                                If OldUcs.XAxis <> NewUcs.XAxis Then
                                                    ResGrd.Rows.Add("Ucss", OldUcs.Name, OldUcs.XAxis.ToString, NewUcs.XAxis.ToString, "XAxis Varies")
                                                End If
                                                'Check Y Axis
                                                If OldUcs.YAxis <> NewUcs.YAxis Then
                                                    ResGrd.Rows.Add("Ucss", OldUcs.Name, OldUcs.YAxis.ToString, NewUcs.YAxis.ToString, "YAxis Varies")
                                                End If
                                            End Using
                                        End If
                                    End Using
                                Next
                                'Check if new file ucs table contents exist in old
                                For Each NewUcsId As ObjectId In NewUcsTbl
                                    Using NewUcs As UcsTableRecord = NewTx.GetObject(NewUcsId, OpenMode.ForRead)
                                        If Not OldUcsTbl.Has(NewUcs.Name) Then
                                            ' New-only UCS names are listed as "Added".
                                            ResGrd.Rows.Add("Ucss", "", "", NewUcs.Name, "Added")
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                        If ChkVue.Checked Then
                            ' Named views are matched by name; for shared names the centre,
                            ' direction, height, target and width are compared.
                            Using OldVueTbl As ViewTable = OldTx.GetObject(OldDwg.ViewTableId, OpenMode.ForRead), NewVueTbl As ViewTable = NewTx.GetObject(NewDwg.ViewTableId, OpenMode.ForRead)
                                'Check if old file view table contents exist in new file
                                For Each OldVueId As ObjectId In OldVueTbl
                                    Using OldVue As ViewTableRecord = OldTx.GetObject(OldVueId, OpenMode.ForRead)
                                        If Not NewVueTbl.Has(OldVue.Name) Then
                                            ' A view name missing from the new table gives a
                                            ' presence row.
                                            ResGrd.Rows.Add("Views", "", OldVue.Name, "", "Not Found")
                                        Else
                                            Using NewVue As ViewTableRecord = NewTx.GetObject(NewVueTbl(OldVue.Name), OpenMode.ForRead, False)
                                                'Check Center
                                                If OldVue.CenterPoint <> NewVue.CenterPoint Then
                                                    ' The centre point is shown in its ToString form.
                                                    ResGrd.Rows.Add("Views", OldVue.Name, OldVue.CenterPoint.ToString, NewVue.CenterPoint.ToString, "Center Varies")
                                                End If
                                                'Check View Direction
                                                If OldVue.ViewDirection <> NewVue.ViewDirection Then
                                                    ResGrd.Rows.Add("Views", OldVue.Name, OldVue.ViewDirection.ToString, NewVue.ViewDirection.ToString, "Direction Varies")
                                                End If
                                                'Check View Height
                                                If OldVue.Height <> NewVue.Height Then
                                                    ' Height and width are Doubles compared with <>.
                                                    ResGrd.Rows.Add("Views", OldVue.Name, OldVue.Height.ToString, NewVue.Height.ToString, "Height Varies")
                                                End If
                                                'Check Target
                                                If OldVue.Target <> NewVue.Target Then
                                                    ResGrd.Rows.Add("Views", OldVue.Name, OldVue.Target.ToString, NewVue.Target.ToString, "Target Varies")
                                                End If
                                                'Check View Width
                                                If OldVue.Width <> NewVue.Width Then
                                                    ResGrd.Rows.Add("Views", OldVue.Name, OldVue.Width.ToString, NewVue.Width.ToString, "Width Varies")
                                                End If
                                            End Using
                                        End If
                                    End Using
                                Next
                                'Check if new file view table contents exist in old
                                For Each NewVueId As ObjectId In NewVueTbl
                                    Using NewVue As ViewTableRecord = NewTx.GetObject(NewVueId, OpenMode.ForRead)
                                        If Not OldVueTbl.Has(NewVue.Name) Then
                                            ' New-only view names are listed as "Added".
                                            ResGrd.Rows.Add("Views", "", "", NewVue.Name, "Added")
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                        ' Header variables are compared by reading the same-named property from
                        ' each side database through late binding.
                        If ChkVar.Checked Then
                            'Loop drawing variables
                            Dim DbsVar As Dictionary(Of String, DwgVariables.VariableProperties) = DwgVariables.GetDbsVarNames
                            ' Each entry's key is used as a property name on Database. The
                            ' VariableProperties value is not used here.
                            For Each ItmPrp As KeyValuePair(Of String, DwgVariables.VariableProperties) In DbsVar
                                With ItmPrp
                                    'Ignore file name and timer variables
                                    Dim PrpNme As String = .Key
                                    ' Contains is case-sensitive, so the filter relies on keys in
                                    ' upper case. Any key containing "FILENAME" is skipped, plus
                                    ' the two named timer variables.
                                    If Not PrpNme.Contains("FILENAME") AndAlso PrpNme <> "TDINDWG" AndAlso PrpNme <> "TDUSRTIMER" Then
                                        ' This per-variable Try means a name with no matching
                                        ' Database property, or one whose getter throws, is echoed
                                        ' and the loop moves on.
                                        Try
                                            'Get the variable values
                                            Dim OldVal As Object = CallByName(OldDwg, PrpNme, vbGet)
                                            ' CallByName with vbGet reads the property at run
                                            ' time, so the key must match a public Database
                                            ' property name exactly.
                                            Dim NewVal As Object = CallByName(NewDwg, PrpNme, vbGet)
                                            'Test equality of property value
                                            If Not CBool(Object.Equals(OldVal, NewVal)) Then
                                                ' Object.Equals compares boxed values such as
                                                ' Integer, Double or Boolean by value. For other
                                                ' types it uses that type's Equals. The raw values
                                                ' go into the grid, which shows their ToString text.
                                                ResGrd.Rows.Add("Variables", PrpNme, OldVal, NewVal, "Variable Differs")
                                            End If
                                        Catch ex As Exception
                                            ' A failure is echoed to the editor and produces no
                                            ' grid row.
                                            EchoString(ActEdt, "Variable (" & PrpNme & ") Comparison Failed !!!", True)
                                        End Try
                                    End If
                                End With
                            Next
                        End If

                        ' Entities are matched across the files by handle. Differences are listed,
                        ' and each flagged entity is later copied into the active drawing and
                        ' recoloured by its outcome.
                        If ChkObj.Checked Then
                            'Hash table handle relationships (old vs new), new object id's, and object ref's to change color 
                            Dim ObjHnd As New Dictionary(Of ObjectId, String)
                            ' ObjLst keeps the order in which ids are flagged. ObjHnd maps each
                            ' flagged id to "tag¦layoutname", for example "C¦Layout1". The two are
                            ' always updated together, because the recolour step indexes ObjHnd
                            ' with every id in ObjLst.
                            Dim ObjLst As New ObjectIdCollection
                            'Object properties (method of comparing objects)
                            Dim OptPrp As New List(Of String)({"BlockId", "BlockTableRecord", "Body", "DimBlockId", "DynamicBlockTableRecord", "Dimtxsty", "DimensionStyle", "Id", "ImageDefId", "LayerId", "LinetypeId", "MaterialId", "NonRectClipEntityId", "ObjectId", "OwnerId", "ReactorId", "UnmanagedObject", "TextStyle", "TextStyleId", "VisualStyleId"})
                            'Find objects added or modified in the old file
                            Using OldBlkTbl As BlockTable = OldTx.GetObject(OldDwg.BlockTableId, OpenMode.ForRead, False)
                                'Filter for layout blocks
                                For Each OldBlkDefId As ObjectId In OldBlkTbl
                                    ' Erased block records are skipped.
                                    Using OldBlkDef As BlockTableRecord = OldTx.GetObject(OldBlkDefId, OpenMode.ForRead, False)
                                        ' Only layout records are scanned, so entities inside
                                        ' ordinary block definitions are not compared one by one.
                                        If OldBlkDef.IsLayout Then
                                            'Name of layout being processed
                                            Dim LayDfnNme As String = CType(OldTx.GetObject(OldBlkDef.LayoutId, OpenMode.ForRead), Layout).LayoutName
                                            'Process all entities in the layout block record
                                            For Each OldObj As ObjectId In OldBlkDef
                                                ' Entities in a layout record are opened as Entity
                                                ' so their Handle and ObjectId are available for
                                                ' matching.
                                                Using OldEnt As Entity = OldTx.GetObject(OldObj, OpenMode.ForRead, False)
                                                    'Find corresponding object in the new file using handle
                                                    Dim NewObj As New ObjectId
                                                    Try
                                                        ' createIfNotFound False makes GetObjectId throw
                                                        ' when the handle is absent. Matching by handle
                                                        ' works only when both files carry the same handles
                                                        ' for the same objects, which holds when one file
                                                        ' was saved from the other.
                                                        NewObj = NewDwg.GetObjectId(False, OldEnt.Handle, 0)
                                                    Catch ex As Exception
                                                        'Error caused by no object match found - Leave NewObj empty for next check
                                                    End Try
                                                    'Verify object was located
                                                    If NewObj.Handle = OldObj.Handle Then
                                                        'Open the matching object
                                                        Using NewEnt As Object = NewTx.GetObject(NewObj, OpenMode.ForRead, False)
                                                            'Verify that the object types match
                                                            If NewEnt.GetType.Name = OldEnt.GetType.Name Then
                                                                'Verify Object field property values
                                                                For Each OldPrp As System.Reflection.PropertyInfo In OldEnt.GetType.GetProperties
                                                                    ' Every public property of the old entity's runtime
                                                                    ' type is tried in turn, apart from the names in
                                                                    ' OptPrp.
                                                                    Dim PrpNme As String = OldPrp.Name
                                                                    'Ignore property names contained in the OptPrp collection
                                                                    If Not OptPrp.Contains(PrpNme) Then
                                                                        ' This Try also absorbs null values: ToString on
                                                                        ' Nothing throws, so a property that is Nothing on
                                                                        ' either side is skipped and never reported.
                                                                        Try
                                                                            'Compare the field values of the object properites
                                                                            If OldPrp.GetValue(OldEnt, Nothing).ToString <> OldPrp.GetValue(NewEnt, Nothing).ToString Then
                                                                                ' One row is added per differing property, so an
                                                                                ' entity with three changed properties gives three
                                                                                ' rows but only one ObjLst entry.
                                                                                ResGrd.Rows.Add("Objects", OldEnt.GetType.Name, "ObjectID:" & OldEnt.ObjectId.ToString, "ObjectID:" & NewObj.ToString, PrpNme & " Property Varies")
                                                                                'Place the old object in the row color change reference list
                                                                                If Not ObjLst.Contains(OldObj) Then
                                                                                    ' The Contains guard keeps one tag per entity. The
                                                                                    ' first differing property fixes it as "C" together
                                                                                    ' with the layout name, for example "C¦Model".
                                                                                    ObjHnd.Add(OldObj, "C¦" & LayDfnNme)
                                                                                    ObjLst.Add(OldObj)
                                                                                End If
                                                                            End If
                                                                        Catch ex As Exception
                                                                            'Error will occur for properties with multiple object matches (iteration is not from constuctor of property) - Ignore exception and do not compare values
                                                                        End Try
                                                                    End If
                                                                Next
                                                            Else
                                                                ' Type mismatch rows differ from the others: the
                                                                ' handle is in the item column and the two type
                                                                ' names are in the value columns.
                                                                ResGrd.Rows.Add("Objects", OldEnt.Handle.ToString, OldEnt.GetType.Name, NewEnt.GetType.Name, "Type Mismatch")
                                                                'Place the old object in the row color change reference list
                                                                If Not ObjHnd.ContainsKey(OldObj) Then
                                                                    ' Tag "?" marks a type mismatch. The ContainsKey
                                                                    ' guard keeps the two collections in step.
                                                                    ObjHnd.Add(OldObj, "?¦" & LayDfnNme)
                                                                    ObjLst.Add(OldObj)
                                                                End If
                                                            End If
                                                        End Using
                                                    Else
                                                        ' This branch covers both a missing handle and a
                                                        ' found id whose handle differs.
                                                        ResGrd.Rows.Add("Objects", OldEnt.GetType.Name, "ObjectID:" & OldEnt.ObjectId.ToString, "", "Object Missing")
                                                        'Place object in row color change referance list for object not found (old id value (a 5 char hash for new object) as hash table key, old id value referance as collection item)
                                                        ObjHnd.Add(OldObj, "R¦" & LayDfnNme)
                                                        ' The old file's id is listed, so the recolour step
                                                        ' clones the entity from the old database.
                                                        ObjLst.Add(OldObj)
                                                    End If
                                                End Using
                                            Next
                                        End If
                                    End Using
                                Next
                            End Using
                            'Find objects added or modified in the new file
                            Using NewBlkTbl As BlockTable = NewTx.GetObject(NewDwg.BlockTableId, OpenMode.ForRead, False)
                                'Filter for layout blocks
                                For Each NewBlkDefId As ObjectId In NewBlkTbl
                                    ' The second pass walks the new file's layout records, again
                                    ' skipping erased ones.
                                    Using NewBlkDef As BlockTableRecord = NewTx.GetObject(NewBlkDefId, OpenMode.ForRead, False)
                                        ' As in the first pass, only layout records are scanned.
                                        If NewBlkDef.IsLayout Then
                                            'Name of layout being processed
                                            Dim LayDfnNme As String = CType(NewTx.GetObject(NewBlkDef.LayoutId, OpenMode.ForRead), Layout).LayoutName
                                            'Process all entities in the layout block record
                                            For Each NewObj As ObjectId In NewBlkDef
                                                ' Property differences are not compared again in
                                                ' this pass; only type mismatches and additions are
                                                ' recorded.
                                                Using NewEnt As Entity = NewTx.GetObject(NewObj, OpenMode.ForRead, False)
                                                    'Find corresponding object in the old file using handle
                                                    Dim OldObj As New ObjectId
                                                    Try
                                                        ' Handles are looked up in the old database, the
                                                        ' reverse of the first pass.
                                                        OldObj = OldDwg.GetObjectId(False, NewEnt.Handle, 0)
                                                    Catch ex As Exception
                                                        'Error caused by no object match found - Leave OldObj empty for next check
                                                    End Try
                                                    'Verify object was located
                                                    If OldObj.Handle = NewObj.Handle Then
                                                        'Open the matching object
                                                        Using OldEnt As Object = OldTx.GetObject(OldObj, OpenMode.ForRead, False)
                                                            'Verify that the object types match
                                                            If OldEnt.GetType.Name <> NewEnt.GetType.Name Then
                                                                ' A mismatch found by the first pass is reported
                                                                ' again here, with the type names swapped, and the
                                                                ' new file's id is flagged as well. The same pair
                                                                ' can therefore be cloned twice, once from each
                                                                ' file.
                                                                ResGrd.Rows.Add("Objects", NewEnt.Handle.ToString, NewEnt.GetType.Name, OldEnt.GetType.Name, "Type Mismatch")
                                                                'Place the new object in the row color change reference list
                                                                If Not ObjHnd.ContainsKey(NewObj) Then
                                                                    ' The new file's id is a separate key from the old
                                                                    ' file's id, so this Add does not collide with the
                                                                    ' first pass.
                                                                    ObjHnd.Add(NewObj, "?¦" & LayDfnNme)
                                                                    ObjLst.Add(NewObj)
                                                                End If
                                                            End If
                                                        End Using
                                                    Else
                                                        ' An entity whose handle is absent from the old file
                                                        ' is reported as added.
                                                        ResGrd.Rows.Add("Objects", NewEnt.GetType.Name, "ObjectID:" & NewEnt.ObjectId.ToString, "", "Object Added")
                                                        'Place object in row color change referance list for object added (old id value (a 5 char hash for added object) as hash table key, new id value referance as collection item)
                                                        ObjHnd.Add(NewObj, "A¦" & LayDfnNme)
                                                        ' The id belongs to the new database, so the clone
                                                        ' below comes from the new file.
                                                        ObjLst.Add(NewObj)
                                                    End If
                                                End Using
                                            Next
                                        End If
                                    End Using
                                Next
                            End Using
                            'Change color of objects in the new drawing
                            If ObjLst.Count > 0 Then
                                ' The clones go into the active document's database, not into
                                ' either compared file.
                                Dim ActDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
                                ' A single transaction covers every clone and colour change, and
                                ' it is committed once after the loop.
                                Using ActTrn As Transaction = ActDwg.TransactionManager.StartTransaction
                                    ' A single-id collection is reused for each clone, so each
                                    ' entity can go to its own layout and its map entry can be
                                    ' read on its own.
                                    Dim EdtObj As New ObjectIdCollection
                                    ' ObjLst holds ids from both side databases: old-file ids for
                                    ' C, R and first-pass ? entries, and new-file ids for A and
                                    ' second-pass ? entries.
                                    For Each NewObj As ObjectId In ObjLst
                                        ' Splitting "R¦Layout1" gives ["R","Layout1"]. Item(0)
                                        ' chooses the colour and Item(1) names the target layout
                                        ' in the active drawing.
                                        Dim ObjIdx As List(Of String) = New List(Of String)(ObjHnd.Item(NewObj).Split(CChar("¦")))
                                        Using LayTbr As LayoutManager = LayoutManager.Current
                                            ' GetLayoutId returns an invalid id when the active
                                            ' drawing has no layout with that name, and IsValid
                                            ' detects this.
                                            Dim LayTbr_Id As ObjectId = LayTbr.GetLayoutId(ObjIdx.Item(1))
                                            If Not LayTbr_Id.IsValid Then
                                                ' A missing layout is created under the source
                                                ' layout's name, so every flagged entity has a space
                                                ' to be cloned into.
                                                LayTbr.CreateLayout(ObjIdx.Item(1))
                                                LayTbr_Id = LayTbr.GetLayoutId(ObjIdx.Item(1))
                                            End If
                                            ' The layout's BlockTableRecordId is the space that
                                            ' will own the clone.
                                            Dim BlkTrc_Id As ObjectId = CType(ActTrn.GetObject(LayTbr_Id, OpenMode.ForRead), Layout).BlockTableRecordId
                                            ' Each clone has its own Try, so one failure is echoed
                                            ' and the remaining entities are still processed.
                                            Try
                                                EdtObj.Clear()
                                                EdtObj.Add(NewObj)
                                                ' The IdMapping records each source-to-clone id pair
                                                ' produced by the copy.
                                                Using ObjMap As New Teigha.DatabaseServices.IdMapping
                                                    ' NewObj.Database is whichever side database owns
                                                    ' the id. WblockCloneObjects copies across databases
                                                    ' and brings referenced records such as layers and
                                                    ' styles along. Replace lets incoming records
                                                    ' overwrite same-named ones in the active drawing,
                                                    ' and the final False turns off deferred
                                                    ' translation.
                                                    NewObj.Database.WblockCloneObjects(EdtObj, BlkTrc_Id, ObjMap, DuplicateRecordCloning.Replace, False)
                                                    ' The mapping is indexed by source id, and its Value
                                                    ' is the clone's id in the active database.
                                                    Dim ObjIdMap As IdPair = ObjMap(NewObj)
                                                    Dim NewObjId As ObjectId = ObjIdMap.Value
                                                    ' The clone is opened for write so its colour can be
                                                    ' set.
                                                    Dim NewEntObj As Entity = CType(ActTrn.GetObject(NewObjId, OpenMode.ForWrite), Entity)
                                                    ' The tag letter picks an ACI colour index. Only
                                                    ' these four letters are ever stored, so every clone
                                                    ' is recoloured.
                                                    Select Case ObjIdx.Item(0)
                                                        Case "A"
                                                            ' "A", an object added in the new file, gets ACI
                                                            ' index 5.
                                                            NewEntObj.Color = Color.FromColorIndex(ColorMethod.ByAci, 5)
                                                        Case "C"
                                                            ' "C", an object whose properties changed, gets ACI
                                                            ' index 6.
                                                            NewEntObj.Color = Color.FromColorIndex(ColorMethod.ByAci, 6)
                                                        Case "R"
                                                            ' "R", an object missing from the new file, gets ACI
                                                            ' index 1.
                                                            NewEntObj.Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
                                                        Case "?"
                                                            ' "?", a type mismatch, gets ACI index 9.
                                                            NewEntObj.Color = Color.FromColorIndex(ColorMethod.ByAci, 9)
                                                    End Select
                                                End Using
                                            Catch ex As Exception
                                                ' The parentheses are stripped from the ObjectId
                                                ' text, so "(123)" is echoed as "123".
                                                EchoString(ActEdt, "DS> Error Generating ObjectID [" & NewObj.ToString.Replace("(", "").Replace(")", "") & "]", True)
                                            End Try
                                        End Using
                                    Next
                                    ' The clones and their colours become part of the active
                                    ' drawing only on this commit.
                                    ActTrn.Commit()
                                End Using
                            End If
                        End If
                    End Using
                End Using
                Catch ex As Exception
                    ' The exception message is echoed to the command line. Nothing is shown in the
                    ' grid for the failure itself.
                    EchoString(ActEdt, "Drawing Comparison Failed !!! " & ex.Message, True)
                    ' Accept is re-enabled only on failure. After a successful run it stays
                    ' disabled.
                    Accept.Enabled = True
                End Try
                ' Cleanup runs after the Try/Catch, so it happens whether or not the comparison
                ' failed.
                Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' The "." layout is removed only while the active drawing has more than two
                    ' layouts in the list returned by LayoutList.
                    If SupExtEditor.LayoutList(ActEdt).Count > 2 Then
                        ' Passes the "." name given to LayoutRename before the comparison.
                        LayoutDelete(ActEdt, ".")
                    End If
                    Tx.Commit()
                    ' The regen redraws the active editor so cloned and recoloured entities
                    ' appear.
                    ActEdt.Regen()
                End Using
                ' The default cursor is restored, and DoEvents lets it repaint before the grid is
                ' laid out again.
                Cursor = Cursors.Default
                DoEvents()
                ' This pairs with the SuspendLayout at the start, so all added rows are laid out
                ' at once.
                ResGrd.ResumeLayout()
            Else
                ' Reached when either path does not name an existing file.
                MsgBox("A specified file cannot be found !!!", vbExclamation + vbOKOnly, Text)
            End If
        Else
            ' Reached when the two path texts are equal ignoring case, before any file or drawing
            ' is touched.
            MsgBox("Same file name specified for both files !!!", vbExclamation + vbOKOnly, Text)
            Exit Sub
        End If
    End Sub

End Class
