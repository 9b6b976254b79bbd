' Compares two drawing files chosen on the form and fills the ResGrd grid with one five-column row
' per difference: category, item, old value, new value and a remark. Accept_Click does the work.
' It prepares the active drawing's layouts, then opens both files as side databases that have no
' document. Each ticked check runs inside one read transaction per file, and entities that differ
' are cloned into same-named layouts of the active drawing and recolored by the kind of
' difference. CatLst_SelectedIndexChanged then filters the finished grid by its first column, and
' the toolbar handlers pass the grid to export helpers. The checkbox states are read in
' MainForm_Load and written in MainForm_FormClosing under matching value names, both keyed by
' ObjKey.
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports acCmClr = Autodesk.AutoCAD.Colors
Imports acCmCol = Autodesk.AutoCAD.Colors.Color

Imports acDbAtt = Autodesk.AutoCAD.DatabaseServices.AttributeDefinition
Imports acDbBlk = Autodesk.AutoCAD.DatabaseServices.BlockTable
Imports acDbBtr = Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
Imports acDbDbs = Autodesk.AutoCAD.DatabaseServices.Database
Imports acDbDbt = Autodesk.AutoCAD.DatabaseServices.DBText
Imports acDbDct = Autodesk.AutoCAD.DatabaseServices.DBDictionary
Imports acDbDst = Autodesk.AutoCAD.DatabaseServices.DimStyleTable
Imports acDbDsr = Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord
Imports acDbEnt = Autodesk.AutoCAD.DatabaseServices.Entity
Imports acDbGrp = Autodesk.AutoCAD.DatabaseServices.Group
Imports acDbIdMap = Autodesk.AutoCAD.DatabaseServices.IdMapping
Imports acDbLpm = Autodesk.AutoCAD.DatabaseServices.LayoutManager
Imports acDbLtb = Autodesk.AutoCAD.DatabaseServices.LayerTable
Imports acDbLtr = Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord
Imports acDbLtt = Autodesk.AutoCAD.DatabaseServices.LinetypeTable
Imports acDbLyo = Autodesk.AutoCAD.DatabaseServices.Layout
Imports acDbLyr = Autodesk.AutoCAD.DatabaseServices.LayerTableRecord
Imports acDbObjId = Autodesk.AutoCAD.DatabaseServices.ObjectId
Imports acDbObjIdCol = Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
Imports acDbPse = Autodesk.AutoCAD.DatabaseServices.PlotSettings
Imports acDbRat = Autodesk.AutoCAD.DatabaseServices.RegAppTable
Imports acDbRar = Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
Imports acDbTrx = Autodesk.AutoCAD.DatabaseServices.Transaction
Imports acDbTxt = Autodesk.AutoCAD.DatabaseServices.TextStyleTable
Imports acDbTxr = Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord
Imports acDupRecClone = Autodesk.AutoCAD.DatabaseServices.DuplicateRecordCloning
Imports acOpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports acUcs = Autodesk.AutoCAD.DatabaseServices.UcsTable
Imports acUcr = Autodesk.AutoCAD.DatabaseServices.UcsTableRecord
Imports acVct = Autodesk.AutoCAD.DatabaseServices.ViewTable
Imports acVcr = Autodesk.AutoCAD.DatabaseServices.ViewTableRecord

Imports acGeo = Autodesk.AutoCAD.Geometry

Imports acAppSvc = Autodesk.AutoCAD.ApplicationServices

Imports acEdtInp = Autodesk.AutoCAD.EditorInput

Imports System.IO

Public Class DwgCompDetail
    ''' <summary>
    ''' Key shared by the registry calls that persist the checkbox states and by ShowHelp as its
    ''' topic key. If it changes, values saved under the old key are no longer read here and a
    ''' different help topic is requested.
    ''' </summary>
    Dim ObjKey as String = "DwgCmpDet"

    ''' <summary>
    ''' Runs the whole comparison in a fixed order: AppIds, blocks, dimension styles, groups,
    ''' layers, layouts, linetypes, page setups, text styles, UCSs, views, variables, then entities.
    ''' Rows therefore arrive grouped in that order. Each table check makes two passes. Old items
    ''' missing from the new file give "Not Found" with the name in the old column, and new items
    ''' missing from the old file give "Added" with the name in the new column. Matching is by name
    ''' or handle, never by ObjectId, because an ObjectId only has meaning inside its own database.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' Validate Settings
        If OldFil.Text.ToUpper <> NewFil.Text.ToUpper Then
            ' Both paths must exist before anything in the active drawing is touched; when either
            ' is missing, only the message in the Else branch is shown.
            If File.Exists(OldFil.Text) AndAlso File.Exists(NewFil.Text) Then
                ' Preset Controls
                Accept.Enabled = False
                ' Grid layout is suspended while rows are added. It is resumed either at the end
                ' of the run or in the read-failure branch, so both ResumeLayout calls must stay
                ' paired with this one.
                ResGrd.SuspendLayout()
                Me.Cursor = Cursors.WaitCursor
                ' DoEvents lets the wait cursor and the disabled button repaint before the long
                ' work below runs on the UI thread.
                DoEvents()

                ' Prepare Active Drawing
                Using DocLck As acAppSvc.DocumentLock = acApp.DocumentManager.MdiActiveDocument.LockDocument
                    ' The active drawing is changed from a form event, so it is locked and a
                    ' transaction is opened. Both are released before the side databases are read.
                    Using trans As acDbTrx = ActDbs.TransactionManager.StartTransaction
                        ' Layout2 is passed to LayoutDelete, and Layout1 to LayoutRename with "."
                        ' as the new name. The read-failure branch calls LayoutRename with the
                        ' arguments reversed and recreates Layout2, and the end of the run passes
                        ' "." to LayoutDelete. These three places must change together.
                        LayoutDelete(ActEdt, "Layout2")
                        LayoutRename(ActEdt, "Layout1", ".")
                        ' Committing keeps the layout changes made through ActEdt within this
                        ' transaction on ActDbs.
                        trans.Commit()
                    End Using
                End Using

                ' Load Databases
                Using acDbOld As New acDbDbs(False, True)
                    Using acDbNew As New acDbDbs(False, True)
                        Try
                            ' FileShare.ReadWrite allows reading a file that is open elsewhere. An
                            ' exception from either read lands in the Catch, including a failure
                            ' on the new file after the old one has already loaded.
                            acDbOld.ReadDwgFile(OldFil.Text, FileShare.ReadWrite, False, "")
                            acDbNew.ReadDwgFile(NewFil.Text, FileShare.ReadWrite, False, "")
                        Catch ex As Exception
                            ' Restore Active Drawing and Form
                            Using DocLck As acAppSvc.DocumentLock = acApp.DocumentManager.MdiActiveDocument.LockDocument
                                Using trans As acDbTrx = ActDbs.TransactionManager.StartTransaction
                                    LayoutRename(ActEdt, ".", "Layout1")
                                    ' CreateLayout on the current LayoutManager recreates the
                                    ' Layout2 that was passed to LayoutDelete at the start.
                                    acDbLpm.Current.CreateLayout("Layout2")
                                    trans.Commit()
                                End Using
                            End Using
                            Me.Cursor = Cursors.Default
                            ' This ResumeLayout balances the SuspendLayout at the start of the
                            ' run, because Exit Sub below skips the normal post-processing.
                            ResGrd.ResumeLayout()
                            Accept.Enabled = True
                            MsgBox("A specified file cannot be read !!!", vbExclamation, Text)
                            Exit Sub
                        End Try

                        ' Prepare Transactions
                        Using trnOld As acDbTrx = acDbOld.TransactionManager.StartTransaction
                            ' One transaction per database. Every GetObject below opens for read,
                            ' and neither transaction is committed, so neither file is changed;
                            ' only the active drawing is written, through its own transaction
                            ' further down.
                            Using trnNew As acDbTrx = acDbNew.TransactionManager.StartTransaction

                                ' AppId Differences
                                If ChkAid.Checked Then
                                    ' AppIds are compared by presence only. Each registered
                                    ' application name is looked up in the other table with Has.
                                    Using ososAidTbl As acDbRat = CType(trnOld.GetObject(acDbOld.RegAppTableId, acOpenMode.ForRead), acDbRat)
                                        Using osnsAidTbl As acDbRat = CType(trnNew.GetObject(acDbNew.RegAppTableId, acOpenMode.ForRead), acDbRat)
                                            ' First pass: old names missing from the new drawing.
                                            ' Example: an appid that exists only in the old file
                                            ' yields the row AppIds, blank, name, blank, Not
                                            ' Found.
                                            For Each AidId As acDbObjId In ososAidTbl
                                                Using ososAidRec As acDbRar = CType(trnOld.GetObject(AidId, acOpenMode.ForRead), acDbRar)
                                                    If Not osnsAidTbl.Has(ososAidRec.Name) Then
                                                        ResGrd.Rows.Add("AppIds", "", ososAidRec.Name, "", "Not Found")
                                                    End If
                                                End Using
                                            Next
                                            ' Second pass: the reverse lookup, which reports names
                                            ' that only the new drawing has as Added.
                                            For Each AidId As acDbObjId In osnsAidTbl
                                                Using osnsAidRec As acDbRar = CType(trnNew.GetObject(AidId, acOpenMode.ForRead), acDbRar)
                                                    If Not ososAidTbl.Has(osnsAidRec.Name) Then
                                                        ResGrd.Rows.Add("AppIds", "", "", osnsAidRec.Name, "Added")
                                                    End If
                                                End Using
                                            Next
                                        End Using
                                    End Using
                                End If

                                ' Block Table Record Differences
                                If ChkBlk.Checked Then
                                    ' The block tables of both files stay open for both passes.
                                    ' Each block is matched by name through Has and the table's
                                    ' name indexer.
                                    Using ososBtb As acDbBlk = CType(trnOld.GetObject(acDbOld.BlockTableId, acOpenMode.ForRead, False), acDbBlk),
                                          osnsBtb As acDbBlk = CType(trnNew.GetObject(acDbNew.BlockTableId, acOpenMode.ForRead, False), acDbBlk)

                                        ' Validate ODS Block Table Records
                                        Dim OntCnt As Integer, ClnCnt As Integer
                                        For Each osoBid As acDbObjId In ososBtb
                                            Using osoBtr As acDbBtr = CType(trnOld.GetObject(osoBid, acOpenMode.ForRead, False), acDbBtr)
                                                ' Names starting with "*" (model space, paper space
                                                ' and anonymous blocks) and xref blocks are skipped.
                                                ' Only named, locally defined blocks are compared in
                                                ' this pass.
                                                If Not osoBtr.Name.StartsWith("*") AndAlso Not osoBtr.IsFromExternalReference Then
                                                    If osnsBtb.Has(osoBtr.Name) Then
                                                        Using osnBtr As acDbBtr = CType(trnNew.GetObject(osnsBtb(osoBtr.Name), acOpenMode.ForRead, False), acDbBtr)
                                                            ' Get Separate Block Record Count
                                                            OntCnt = 0
                                                            ' Both counters are declared once outside the loop,
                                                            ' so they must be reset for every matched pair, or
                                                            ' counts would carry over from the previous block.
                                                            ClnCnt = 0
                                                            ' Enumerating a block table record yields the ids of
                                                            ' the entities it holds, so counting iterations
                                                            ' gives the entity count. Example: 12 entities in
                                                            ' the old definition and 14 in the new one give a
                                                            ' row with "12", "14" and "Object Count Varies".
                                                            For Each objbtr As acDbObjId In osoBtr
                                                                OntCnt += 1
                                                            Next
                                                            For Each objbtr As acDbObjId In osnBtr
                                                                ClnCnt += 1
                                                            Next
                                                            ' Check Block Record Count
                                                            If OntCnt <> ClnCnt Then
                                                                ResGrd.Rows.Add("Blocks", osoBtr.Name, OntCnt.ToString, ClnCnt.ToString, "Object Count Varies")
                                                            End If
                                                            ' Check Block Insertion Origin
                                                            If osoBtr.Origin <> osnBtr.Origin Then
                                                                ' Reached when the two Point3d origins are not
                                                                ' exactly equal, so any coordinate difference,
                                                                ' however small, is reported. Both points are shown
                                                                ' through ToString.
                                                                ResGrd.Rows.Add("Blocks", osoBtr.Name, osoBtr.Origin.ToString, osnBtr.Origin.ToString, "Origin Varies")
                                                            End If
                                                            ' Check Block Description
                                                            If osoBtr.Comments.ToUpper <> osnBtr.Comments.ToUpper Then
                                                                ' Reached when the descriptions differ after
                                                                ' upper-casing; the row still shows both texts as
                                                                ' stored.
                                                                ResGrd.Rows.Add("Blocks", osoBtr.Name, osoBtr.Comments, osnBtr.Comments, "Description Varies")
                                                            End If
                                                        End Using
                                                    Else
                                                        ' Not Found rows leave the item column blank and put
                                                        ' the block name in the old-value column, matching
                                                        ' the layout of the other categories.
                                                        ResGrd.Rows.Add("Blocks", "", osoBtr.Name, "", "Not Found")
                                                    End If
                                                End If
                                            End Using
                                        Next
                                        ' The reverse pass filters only on the "*" prefix and has
                                        ' no IsFromExternalReference test.
                                        For Each osnBid As acDbObjId In osnsBtb
                                            Using osnBtr As acDbBtr = CType(trnNew.GetObject(osnBid, acOpenMode.ForRead), acDbBtr)
                                                If Not osnBtr.Name.StartsWith("*") Then
                                                    If Not ososBtb.Has(osnBtr.Name) Then
                                                        ResGrd.Rows.Add("Blocks", "", "", osnBtr.Name, "Added")
                                                    End If
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If

                                ' Dimension Style Differences
                                If ChkDim.Checked Then
                                    ' Dimension styles are compared by name only; none of their
                                    ' settings are examined.
                                    Using ossDst As acDbDst = CType(trnOld.GetObject(acDbOld.DimStyleTableId, acOpenMode.ForRead), acDbDst),
                                          snsDst As acDbDst = CType(trnNew.GetObject(acDbNew.DimStyleTableId, acOpenMode.ForRead), acDbDst)
                                        For Each bid As acDbObjId In ossDst
                                            Using osrDsr As acDbDsr = CType(trnOld.GetObject(bid, acOpenMode.ForRead), acDbDsr)
                                                If Not snsDst.Has(osrDsr.Name) Then
                                                    ResGrd.Rows.Add("DimStyles", "", osrDsr.Name, "", "Not Found")
                                                End If
                                            End Using
                                        Next
                                        For Each bid As acDbObjId In snsDst
                                            Using snsDsr As acDbDsr = CType(trnNew.GetObject(bid, acOpenMode.ForRead), acDbDsr)
                                                If Not ossDst.Has(snsDsr.Name) Then
                                                    ' The array form of Rows.Add used here and in later
                                                    ' checks is equivalent to passing the five cell
                                                    ' values separately.
                                                    ResGrd.Rows.Add({"DimStyles", "", "", snsDsr.Name, "Added"})
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If

                                ' Group Differences
                                If ChkGrp.Checked Then
                                    ' Groups sit in the dictionary reached through
                                    ' GroupDictionaryId, not in a symbol table. Entries come back
                                    ' as DictionaryEntry pairs whose Value is cast to an ObjectId,
                                    ' and names are tested with Contains.
                                    Using osDct As acDbDct = CType(trnOld.GetObject(acDbOld.GroupDictionaryId, acOpenMode.ForRead), acDbDct),
                                          snsDct As acDbDct = CType(trnNew.GetObject(acDbNew.GroupDictionaryId, acOpenMode.ForRead), acDbDct)
                                        For Each dbe As DictionaryEntry In osDct
                                            Using osrGrp As acDbGrp = CType(trnOld.GetObject(CType(dbe.Value, acDbObjId), acOpenMode.ForRead), acDbGrp)
                                                If Not snsDct.Contains(osrGrp.Name) Then
                                                    ResGrd.Rows.Add("Groups", "", osrGrp.Name, "", "Not Found")
                                                Else
                                                    ' The new drawing's group id is fetched by name
                                                    ' through the dictionary indexer and cast from
                                                    ' Object to ObjectId before opening.
                                                    Using snsGrp As acDbGrp = CType(trnNew.GetObject(CType(snsDct(osrGrp.Name), acDbObjId), acOpenMode.ForRead), acDbGrp)
                                                        ' Groups present in both files are compared only by
                                                        ' member count. The row carries the group name in
                                                        ' the old column and leaves the new column blank,
                                                        ' not the two counts.
                                                        If osrGrp.NumEntities <> snsGrp.NumEntities Then
                                                            ResGrd.Rows.Add("Groups", "", osrGrp.Name, "", "Entity Count Varies")
                                                        End If
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                        ' Reverse pass over the new drawing's groups, which
                                        ' reports names absent from the old dictionary as Added.
                                        For Each dbe As DictionaryEntry In snsDct
                                            Using snsGrp As acDbGrp = CType(trnNew.GetObject(CType(dbe.Value, acDbObjId), acOpenMode.ForRead), acDbGrp)
                                                If Not osDct.Contains(snsGrp.Name) Then
                                                    ResGrd.Rows.Add("Groups", "", "", snsGrp.Name, "Added")
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If

                                ' Layer Table Record Differences
                                If ChkLay.Checked Then
                                    ' Layer tables of both files stay open for both passes; layers
                                    ' are matched by name.
                                    Using ossLtb As acDbLtb = CType(trnOld.GetObject(acDbOld.LayerTableId, acOpenMode.ForRead, False), acDbLtb),
                                          snsLtb As acDbLtb = CType(trnNew.GetObject(acDbNew.LayerTableId, acOpenMode.ForRead, False), acDbLtb)
                                        For Each bid As acDbObjId In ossLtb
                                            Using ossLtr As acDbLyr = CType(trnOld.GetObject(bid, acOpenMode.ForRead, False), acDbLyr)
                                                ' Dependent layers, which come from xrefs, are left
                                                ' out of the forward pass.
                                                If Not ossLtr.IsDependent Then
                                                    If Not snsLtb.Has(ossLtr.Name) Then
                                                        ResGrd.Rows.Add("Layers", "", ossLtr.Name, "", "Not Found")
                                                    Else
                                                        Using snsLtr As acDbLyr = CType(trnNew.GetObject(snsLtb(ossLtr.Name), acOpenMode.ForRead, False), acDbLyr)
                                                            ' Every layer present in both files has each
                                                            ' property compared separately. One layer can
                                                            ' therefore add several rows, one per differing
                                                            ' property, with its name in the item column.
                                                            ' Booleans appear through ToString, e.g. "True"
                                                            ' against "False".
                                                            If ossLtr.IsUsed <> snsLtr.IsUsed Then
                                                                ResGrd.Rows.Add("Layers", ossLtr.Name, ossLtr.IsUsed.ToString, snsLtr.IsUsed.ToString, "Status Varies")
                                                            End If
                                                            If ossLtr.IsOff <> snsLtr.IsOff Then
                                                                ResGrd.Rows.Add("Layers", ossLtr.Name, ossLtr.IsOff.ToString, snsLtr.IsOff.ToString, "On/Off Varies")
                                                            End If
                                                            If ossLtr.IsFrozen <> snsLtr.IsFrozen Then
                                                                ResGrd.Rows.Add("Layers", ossLtr.Name, ossLtr.IsFrozen.ToString, snsLtr.IsFrozen.ToString, "Freeze Varies")
                                                            End If
                                                            If ossLtr.IsLocked <> snsLtr.IsLocked Then
                                                                ResGrd.Rows.Add("Layers", ossLtr.Name, ossLtr.IsLocked.ToString, snsLtr.IsLocked.ToString, "Locked Varies")
                                                            End If
                                                            ' Colors are compared by their display names, so two
                                                            ' colors that display under the same name count as
                                                            ' equal.
                                                            If ossLtr.Color.ColorNameForDisplay <> snsLtr.Color.ColorNameForDisplay Then
                                                                ResGrd.Rows.Add("Layers", ossLtr.Name, ossLtr.Color.ColorNameForDisplay, snsLtr.Color.ColorNameForDisplay, "Color Varies")
                                                            End If
                                                            ' Linetypes are compared by the names of the records
                                                            ' that the two LinetypeObjectIds point to. The ids
                                                            ' themselves belong to different databases and would
                                                            ' not be equal even for the same linetype. Both
                                                            ' linetype tables are reopened for every layer, but
                                                            ' only the two records are read.
                                                            Using ossLin As acDbLtt = CType(trnOld.GetObject(acDbOld.LinetypeTableId, acOpenMode.ForRead), acDbLtt),
                                                                  snsLin As acDbLtt = CType(trnNew.GetObject(acDbNew.LinetypeTableId, acOpenMode.ForRead), acDbLtt)
                                                                Using ossLyp As acDbLtr = CType(trnOld.GetObject(ossLtr.LinetypeObjectId, acOpenMode.ForRead), acDbLtr),
                                                                      snsLyp As acDbLtr = CType(trnNew.GetObject(snsLtr.LinetypeObjectId, acOpenMode.ForRead), acDbLtr)
                                                                    ' Example: a layer using "Continuous" in the old
                                                                    ' file and "Dashed" in the new file gives Layers,
                                                                    ' layer name, Continuous, Dashed, Linetype Varies.
                                                                    If ossLyp.Name <> snsLyp.Name Then
                                                                        ResGrd.Rows.Add("Layers", ossLtr.Name, ossLyp.Name, snsLyp.Name, "Linetype Varies")
                                                                    End If
                                                                End Using
                                                            End Using
                                                            ' LineWeight is an enumeration, so the row shows its
                                                            ' member names rather than numbers.
                                                            If ossLtr.LineWeight <> snsLtr.LineWeight Then
                                                                ResGrd.Rows.Add("Layers", ossLtr.Name, ossLtr.LineWeight.ToString, snsLtr.LineWeight.ToString, "LineWeight Varies")
                                                            End If
                                                            ' PlotStyleName and, further down, Description are
                                                            ' compared ignoring case; the rows show the stored
                                                            ' text.
                                                            If ossLtr.PlotStyleName.ToUpper <> snsLtr.PlotStyleName.ToUpper Then
                                                                ResGrd.Rows.Add("Layers", ossLtr.Name, ossLtr.PlotStyleName, snsLtr.PlotStyleName, "PlotStyle Varies")
                                                            End If
                                                            If ossLtr.IsPlottable <> snsLtr.IsPlottable Then
                                                                ResGrd.Rows.Add("Layers", ossLtr.Name, ossLtr.IsPlottable.ToString, snsLtr.IsPlottable.ToString, "Plot Varies")
                                                            End If
                                                            If ossLtr.Description.ToUpper <> snsLtr.Description.ToUpper Then
                                                                ResGrd.Rows.Add("Layers", ossLtr.Name, ossLtr.Description, snsLtr.Description, "Description Varies")
                                                            End If
                                                        End Using
                                                    End If
                                                End If
                                            End Using
                                        Next
                                        ' Reverse pass over all new layers; it has no IsDependent
                                        ' filter.
                                        For Each bid As acDbObjId In snsLtb
                                            Using snsLtr As acDbLyr = CType(trnNew.GetObject(bid, acOpenMode.ForRead), acDbLyr)
                                                If Not ossLtb.Has(snsLtr.Name) Then
                                                    ResGrd.Rows.Add("Layers", "", "", snsLtr.Name, "Added")
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If

                                ' Layout Differences
                                If ChkLyo.Checked Then
                                    ' Layouts are reached through the block table: each record
                                    ' with IsLayout set leads through LayoutId to its Layout
                                    ' object. Every old layout triggers a full scan of the new
                                    ' block table, so the work grows with the product of the two
                                    ' table sizes.
                                    Using ososBtb As acDbBlk = CType(trnOld.GetObject(acDbOld.BlockTableId, acOpenMode.ForRead, False), acDbBlk),
                                          osnsBtb As acDbBlk = CType(trnNew.GetObject(acDbNew.BlockTableId, acOpenMode.ForRead, False), acDbBlk)
                                        For Each osoBid As acDbObjId In ososBtb
                                            Using osoBtr As acDbBtr = CType(trnOld.GetObject(osoBid, acOpenMode.ForRead, False), acDbBtr)
                                                If osoBtr.IsLayout Then
                                                    Using osrLyo As acDbLyo = CType(trnOld.GetObject(osoBtr.LayoutId, acOpenMode.ForRead), acDbLyo)
                                                        Dim LayFnd As Boolean = False
                                                        For Each osnBid As acDbObjId In osnsBtb
                                                            Using osnBtr As acDbBtr = CType(trnNew.GetObject(osnBid, acOpenMode.ForRead, False), acDbBtr)
                                                                If osnBtr.IsLayout Then
                                                                    Using osnLyo As acDbLyo = CType(trnNew.GetObject(osnBtr.LayoutId, acOpenMode.ForRead), acDbLyo)
                                                                        ' On the first name match, ignoring case, the nine
                                                                        ' plot settings below are compared and LayFnd is
                                                                        ' set. Exit For then leaves the inner scan, and the
                                                                        ' Using blocks still dispose the opened objects on
                                                                        ' the way out.
                                                                        If osrLyo.LayoutName.ToUpper = osnLyo.LayoutName.ToUpper Then
                                                                            ' Layout Media Differences
                                                                            If osrLyo.CanonicalMediaName.ToUpper <> osnLyo.CanonicalMediaName.ToUpper Then
                                                                                ResGrd.Rows.Add("Layouts", osrLyo.LayoutName, osrLyo.CanonicalMediaName, osnLyo.CanonicalMediaName, "Media Varies")
                                                                            End If
                                                                            If osrLyo.PlotCentered <> osnLyo.PlotCentered Then
                                                                                ResGrd.Rows.Add("Layouts", osrLyo.LayoutName, osrLyo.PlotCentered.ToString, osnLyo.PlotCentered.ToString, "Centered Varies")
                                                                            End If
                                                                            If osrLyo.PlotConfigurationName.ToUpper <> osnLyo.PlotConfigurationName.ToUpper Then
                                                                                ' PlotConfigurationName is the output device name. A
                                                                                ' same-named layout set to another device is
                                                                                ' reported as Config Varies, compared ignoring case.
                                                                                ResGrd.Rows.Add("Layouts", osrLyo.LayoutName, osrLyo.PlotConfigurationName, osnLyo.PlotConfigurationName, "Config Varies")
                                                                            End If
                                                                            If osrLyo.PlotHidden <> osnLyo.PlotHidden Then
                                                                                ResGrd.Rows.Add("Layouts", osrLyo.LayoutName, osrLyo.PlotHidden.ToString, osnLyo.PlotHidden.ToString, "Hidden Varies")
                                                                            End If
                                                                            ' PlotOrigin is a Point2d compared exactly. The
                                                                            ' enum-valued settings show member names through
                                                                            ' ToString, and StdScale is a Double compared
                                                                            ' exactly.
                                                                            If osrLyo.PlotOrigin <> osnLyo.PlotOrigin Then
                                                                                ResGrd.Rows.Add("Layouts", osrLyo.LayoutName, osrLyo.PlotOrigin.ToString, osnLyo.PlotOrigin.ToString, "Origin Varies")
                                                                            End If
                                                                            If osrLyo.PlotPaperUnits <> osnLyo.PlotPaperUnits Then
                                                                                ResGrd.Rows.Add("Layouts", osrLyo.LayoutName, osrLyo.PlotPaperUnits.ToString, osnLyo.PlotPaperUnits.ToString, "Units Varies")
                                                                            End If
                                                                            If osrLyo.PlotRotation <> osnLyo.PlotRotation Then
                                                                                ResGrd.Rows.Add("Layouts", osrLyo.LayoutName, osrLyo.PlotRotation.ToString, osnLyo.PlotRotation.ToString, "Rotation Varies")
                                                                            End If
                                                                            If osrLyo.PlotType <> osnLyo.PlotType Then
                                                                                ResGrd.Rows.Add("Layouts", osrLyo.LayoutName, osrLyo.PlotType.ToString, osnLyo.PlotType.ToString, "Type Varies")
                                                                            End If
                                                                            If osrLyo.PlotViewportBorders <> osnLyo.PlotViewportBorders Then
                                                                                ResGrd.Rows.Add("Layouts", osrLyo.LayoutName, osrLyo.PlotViewportBorders.ToString, osnLyo.PlotViewportBorders.ToString, "VpBorders Varies")
                                                                            End If
                                                                            If osrLyo.StdScale <> osnLyo.StdScale Then
                                                                                ResGrd.Rows.Add("Layouts", osrLyo.LayoutName, osrLyo.StdScale.ToString, osnLyo.StdScale.ToString, "StdScale Varies")
                                                                            End If
                                                                            LayFnd = True
                                                                            Exit For
                                                                        End If
                                                                    End Using
                                                                End If
                                                            End Using
                                                        Next
                                                        ' LayFnd stays False when no layout in the new file
                                                        ' has the same name ignoring case; the old layout is
                                                        ' then reported as Not Found.
                                                        If Not LayFnd Then
                                                            ResGrd.Rows.Add("Layouts", "", osrLyo.LayoutName, "", "Not Found")
                                                        End If
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                        ' The reverse pass only tests for a name match, since the
                                        ' forward pass already compared the settings of every
                                        ' shared layout.
                                        For Each osnBid As acDbObjId In osnsBtb
                                            Using osnBtr As acDbBtr = CType(trnNew.GetObject(osnBid, acOpenMode.ForRead), acDbBtr)
                                                If osnBtr.IsLayout Then
                                                    Using osnLyo As acDbLyo = CType(trnNew.GetObject(osnBtr.LayoutId, acOpenMode.ForRead), acDbLyo)
                                                        ' A fresh flag for each new layout; it is set by the
                                                        ' first case-insensitive match among the old file's
                                                        ' layouts.
                                                        Dim LayFnd As Boolean = False
                                                        For Each osoBid As acDbObjId In ososBtb
                                                            Using osoBtr As acDbBtr = CType(trnOld.GetObject(osoBid, acOpenMode.ForRead, False), acDbBtr)
                                                                If osoBtr.IsLayout Then
                                                                    Using osrLyo As acDbLyo = CType(trnOld.GetObject(osoBtr.LayoutId, acOpenMode.ForRead), acDbLyo)
                                                                        If osnLyo.LayoutName.ToUpper = osrLyo.LayoutName.ToUpper Then
                                                                            LayFnd = True
                                                                            Exit For
                                                                        End If
                                                                    End Using
                                                                End If
                                                            End Using
                                                        Next
                                                        If Not LayFnd Then
                                                            ResGrd.Rows.Add("Layouts", "", "", osnLyo.LayoutName, "Added")
                                                        End If
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If

                                ' Linetype Differences
                                If ChkLtp.Checked Then
                                    ' Linetypes are compared by name only, in both directions.
                                    Using ossLtt As acDbLtt = CType(trnOld.GetObject(acDbOld.LinetypeTableId, acOpenMode.ForRead), acDbLtt),
                                          snsLtt As acDbLtt = CType(trnNew.GetObject(acDbNew.LinetypeTableId, acOpenMode.ForRead), acDbLtt)
                                        For Each bid As acDbObjId In ossLtt
                                            Using osrLtr As acDbLtr = CType(trnOld.GetObject(bid, acOpenMode.ForRead), acDbLtr)
                                                If Not snsLtt.Has(osrLtr.Name) Then
                                                    ResGrd.Rows.Add({"Linetypes", "", osrLtr.Name, "", "Not Found"})
                                                End If
                                            End Using
                                        Next
                                        For Each bid As acDbObjId In snsLtt
                                            Using snsLtr As acDbLtr = CType(trnNew.GetObject(bid, acOpenMode.ForRead), acDbLtr)
                                                If Not ossLtt.Has(snsLtr.Name) Then
                                                    ResGrd.Rows.Add({"Linetypes", "", "", snsLtr.Name, "Added"})
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If

                                ' Page Setup Differences
                                If ChkPcf.Checked Then
                                    ' Page setups are named PlotSettings objects in the dictionary
                                    ' at PlotSettingsDictionaryId. Lookups use PlotSettingsName,
                                    ' but every row shows PlotConfigurationName, the device name,
                                    ' in its item or value columns.
                                    Using osDct As acDbDct = CType(trnOld.GetObject(acDbOld.PlotSettingsDictionaryId, acOpenMode.ForRead), acDbDct),
                                          snsDct As acDbDct = CType(trnNew.GetObject(acDbNew.PlotSettingsDictionaryId, acOpenMode.ForRead), acDbDct)
                                        For Each dbe As DictionaryEntry In osDct
                                            Using osrPse As acDbPse = CType(trnOld.GetObject(CType(dbe.Value, acDbObjId), acOpenMode.ForRead), acDbPse)
                                                ' Example: a page setup present only in the old file
                                                ' yields PlotConfigs, blank, its device name, blank,
                                                ' Not Found.
                                                If Not snsDct.Contains(osrPse.PlotSettingsName) Then
                                                    ResGrd.Rows.Add({"PlotConfigs", "", osrPse.PlotConfigurationName, "", "Not Found"})
                                                Else
                                                    ' The new setup is fetched by PlotSettingsName. The
                                                    ' same nine settings used for layouts are compared,
                                                    ' with strings matched ignoring case and the other
                                                    ' values compared exactly.
                                                    Using snsPse As acDbPse = CType(trnNew.GetObject(CType(snsDct(osrPse.PlotSettingsName), acDbObjId), acOpenMode.ForRead), acDbPse)
                                                        ' Page Setup Media Differences
                                                        If osrPse.CanonicalMediaName.ToUpper <> snsPse.CanonicalMediaName.ToUpper Then
                                                            ResGrd.Rows.Add("PlotConfigs", osrPse.PlotConfigurationName, osrPse.CanonicalMediaName, snsPse.CanonicalMediaName, "Media Varies")
                                                        End If
                                                        If osrPse.PlotCentered <> snsPse.PlotCentered Then
                                                            ResGrd.Rows.Add("PlotConfigs", osrPse.PlotConfigurationName, osrPse.PlotCentered.ToString, snsPse.PlotCentered.ToString, "Centered Varies")
                                                        End If
                                                        If osrPse.PlotConfigurationName.ToUpper <> snsPse.PlotConfigurationName.ToUpper Then
                                                            ' The item column already holds the old device name,
                                                            ' so in this row the item and old-value cells show
                                                            ' the same text.
                                                            ResGrd.Rows.Add("PlotConfigs", osrPse.PlotConfigurationName, osrPse.PlotConfigurationName, snsPse.PlotConfigurationName, "Config Varies")
                                                        End If
                                                        If osrPse.PlotHidden <> snsPse.PlotHidden Then
                                                            ResGrd.Rows.Add("PlotConfigs", osrPse.PlotConfigurationName, osrPse.PlotHidden.ToString, snsPse.PlotHidden.ToString, "Hidden Varies")
                                                        End If
                                                        If osrPse.PlotOrigin <> snsPse.PlotOrigin Then
                                                            ResGrd.Rows.Add("PlotConfigs", osrPse.PlotConfigurationName, osrPse.PlotOrigin.ToString, snsPse.PlotOrigin.ToString, "Origin Varies")
                                                        End If
                                                        If osrPse.PlotPaperUnits <> snsPse.PlotPaperUnits Then
                                                            ResGrd.Rows.Add("PlotConfigs", osrPse.PlotConfigurationName, osrPse.PlotPaperUnits.ToString, snsPse.PlotPaperUnits.ToString, "Units Varies")
                                                        End If
                                                        If osrPse.PlotRotation <> snsPse.PlotRotation Then
                                                            ResGrd.Rows.Add("PlotConfigs", osrPse.PlotConfigurationName, osrPse.PlotRotation.ToString, snsPse.PlotRotation.ToString, "Rotation Varies")
                                                        End If
                                                        If osrPse.PlotType <> snsPse.PlotType Then
                                                            ResGrd.Rows.Add("PlotConfigs", osrPse.PlotConfigurationName, osrPse.PlotType.ToString, snsPse.PlotType.ToString, "Type Varies")
                                                        End If
                                                        If osrPse.PlotViewportBorders <> snsPse.PlotViewportBorders Then
                                                            ResGrd.Rows.Add("PlotConfigs", osrPse.PlotConfigurationName, osrPse.PlotViewportBorders.ToString, snsPse.PlotViewportBorders.ToString, "VpBorders Varies")
                                                        End If
                                                        If osrPse.StdScale <> snsPse.StdScale Then
                                                            ResGrd.Rows.Add("PlotConfigs", osrPse.PlotConfigurationName, osrPse.StdScale.ToString, snsPse.StdScale.ToString, "StdScale Varies")
                                                        End If
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                        For Each dbe As DictionaryEntry In snsDct
                                            Using snsPse As acDbPse = CType(trnNew.GetObject(CType(dbe.Value, acDbObjId), acOpenMode.ForRead), acDbPse)
                                                ' Reverse pass; setups whose name is absent from the
                                                ' old dictionary are reported as Added under their
                                                ' device name.
                                                If Not osDct.Contains(snsPse.PlotSettingsName) Then
                                                    ResGrd.Rows.Add({"PlotConfigs", "", "", snsPse.PlotConfigurationName, "Added"})
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If

                                ' Text Style Differences
                                If ChkTxt.Checked Then
                                    ' Text styles are matched by name. Font file names are
                                    ' compared ignoring case, and numeric values are compared
                                    ' exactly.
                                    Using ossTxt As acDbTxt = CType(trnOld.GetObject(acDbOld.TextStyleTableId, acOpenMode.ForRead), acDbTxt),
                                          ossnTxt As acDbTxt = CType(trnNew.GetObject(acDbNew.TextStyleTableId, acOpenMode.ForRead), acDbTxt)
                                        For Each bid As acDbObjId In ossTxt
                                            Using ossTxr As acDbTxr = CType(trnOld.GetObject(bid, acOpenMode.ForRead), acDbTxr)
                                                If Not ossnTxt.Has(ossTxr.Name) Then
                                                    ResGrd.Rows.Add({"TextStyles", "", ossTxr.Name, "", "Not Found"})
                                                Else
                                                    Using ossnTxr As acDbTxr = CType(trnNew.GetObject(ossnTxt(ossTxr.Name), acOpenMode.ForRead, False), acDbTxr)
                                                        If ossTxr.BigFontFileName.ToUpper <> ossnTxr.BigFontFileName.ToUpper Then
                                                            ResGrd.Rows.Add("TextStyles", ossTxr.Name, ossTxr.BigFontFileName, ossnTxr.BigFontFileName, "BigFont Varies")
                                                        End If
                                                        If ossTxr.FileName.ToUpper <> ossnTxr.FileName.ToUpper Then
                                                            ResGrd.Rows.Add("TextStyles", ossTxr.Name, ossTxr.FileName, ossnTxr.FileName, "FileName Varies")
                                                        End If
                                                        ' TextSize is the fixed height, PriorSize the last
                                                        ' height used, and XScale the width factor.
                                                        ' ObliquingAngle is held in radians, so Oblique rows
                                                        ' show radian values.
                                                        If ossTxr.TextSize <> ossnTxr.TextSize Then
                                                            ResGrd.Rows.Add("TextStyles", ossTxr.Name, ossTxr.TextSize.ToString, ossnTxr.TextSize.ToString, "Height Varies")
                                                        End If
                                                        If ossTxr.ObliquingAngle <> ossnTxr.ObliquingAngle Then
                                                            ResGrd.Rows.Add("TextStyles", ossTxr.Name, ossTxr.ObliquingAngle.ToString, ossnTxr.ObliquingAngle.ToString, "Oblique Varies")
                                                        End If
                                                        If ossTxr.PriorSize <> ossnTxr.PriorSize Then
                                                            ResGrd.Rows.Add("TextStyles", ossTxr.Name, ossTxr.PriorSize.ToString, ossnTxr.PriorSize.ToString, "LastHeight Varies")
                                                        End If
                                                        If ossTxr.XScale <> ossnTxr.XScale Then
                                                            ResGrd.Rows.Add("TextStyles", ossTxr.Name, ossTxr.XScale.ToString, ossnTxr.XScale.ToString, "Width Varies")
                                                        End If
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                        ' Reverse pass; style names absent from the old table are
                                        ' reported as Added.
                                        For Each bid As acDbObjId In ossnTxt
                                            Using snsTxr As acDbTxr = CType(trnNew.GetObject(bid, acOpenMode.ForRead), acDbTxr)
                                                If Not ossTxt.Has(snsTxr.Name) Then
                                                    ResGrd.Rows.Add("TextStyles", "", "", snsTxr.Name, "Added")
                                                End If
                                            End Using
                                        Next

                                    End Using
                                End If

                                ' User Coordinate System Differences
                                If ChkUcs.Checked Then
                                    ' UCS records are matched by name and compared on their origin
                                    ' and both axis vectors, each as an exact comparison of the
                                    ' geometry values.
                                    Using ososUst As acUcs = CType(trnOld.GetObject(acDbOld.UcsTableId, acOpenMode.ForRead), acUcs),
                                          osnsUst As acUcs = CType(trnNew.GetObject(acDbNew.UcsTableId, acOpenMode.ForRead), acUcs)
                                        For Each osoUid As acDbObjId In ososUst
                                            Using osoUcr As acUcr = CType(trnOld.GetObject(osoUid, acOpenMode.ForRead), acUcr)
                                                If Not osnsUst.Has(osoUcr.Name) Then
                                                    ResGrd.Rows.Add("Ucss", "", osoUcr.Name, "", "Not Found")
                                                Else
                                                    Using osnUcr As acUcr = CType(trnNew.GetObject(osnsUst(osoUcr.Name), acOpenMode.ForRead, False), acUcr)
                                                        ' Check UCS Origin, Orientation
                                                        If osoUcr.Origin <> osnUcr.Origin Then
                                                            ResGrd.Rows.Add("Ucss", osoUcr.Name, osoUcr.Origin.ToString, osnUcr.Origin.ToString, "Origin Varies")
                                                        End If
                                                        If osoUcr.XAxis <> osnUcr.XAxis Then
                                                            ResGrd.Rows.Add("Ucss", osoUcr.Name, osoUcr.XAxis.ToString, osnUcr.XAxis.ToString, "XAxis Varies")
                                                        End If
                                                        If osoUcr.YAxis <> osnUcr.YAxis Then
                                                            ResGrd.Rows.Add("Ucss", osoUcr.Name, osoUcr.YAxis.ToString, osnUcr.YAxis.ToString, "YAxis Varies")
                                                        End If
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                        ' Reverse pass; UCS names absent from the old table are
                                        ' reported as Added.
                                        For Each osnUid As acDbObjId In osnsUst
                                            Using osnUtr As acUcr = CType(trnNew.GetObject(osnUid, acOpenMode.ForRead), acUcr)
                                                If Not ososUst.Has(osnUtr.Name) Then
                                                    ResGrd.Rows.Add({"Ucss", "", "", osnUtr.Name, "Added"})
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If

                                ' View Differences
                                If ChkVue.Checked Then
                                    ' Named views are matched by name and compared on center,
                                    ' direction, height, target and width, each compared exactly.
                                    Using ososVct As acVct = CType(trnOld.GetObject(acDbOld.ViewTableId, acOpenMode.ForRead), acVct),
                                          osnsVct As acVct = CType(trnNew.GetObject(acDbNew.ViewTableId, acOpenMode.ForRead), acVct)
                                        For Each osoVid As acDbObjId In ososVct
                                            Using osoVcr As acVcr = CType(trnOld.GetObject(osoVid, acOpenMode.ForRead), acVcr)
                                                If Not osnsVct.Has(osoVcr.Name) Then
                                                    ResGrd.Rows.Add("Views", "", osoVcr.Name, "", "Not Found")
                                                Else
                                                    Using osnVcr As acVcr = CType(trnNew.GetObject(osnsVct(osoVcr.Name), acOpenMode.ForRead, False), acVcr)
                                                        ' Check View Center, Direction, Height, Target, and Width
                                                        If osoVcr.CenterPoint <> osnVcr.CenterPoint Then
                                                            ResGrd.Rows.Add("Views", osoVcr.Name, osoVcr.CenterPoint.ToString, osnVcr.CenterPoint.ToString, "Center Varies")
                                                        End If
                                                        If osoVcr.ViewDirection <> osnVcr.ViewDirection Then
                                                            ResGrd.Rows.Add("Views", osoVcr.Name, osoVcr.ViewDirection.ToString, osnVcr.ViewDirection.ToString, "Direction Varies")
                                                        End If
                                                        If osoVcr.Height <> osnVcr.Height Then
                                                            ResGrd.Rows.Add("Views", osoVcr.Name, osoVcr.Height.ToString, osnVcr.Height.ToString, "Height Varies")
                                                        End If
                                                        If osoVcr.Target <> osnVcr.Target Then
                                                            ResGrd.Rows.Add("Views", osoVcr.Name, osoVcr.Target.ToString, osnVcr.Target.ToString, "Target Varies")
                                                        End If
                                                        If osoVcr.Width <> osnVcr.Width Then
                                                            ResGrd.Rows.Add("Views", osoVcr.Name, osoVcr.Width.ToString, osnVcr.Width.ToString, "Width Varies")
                                                        End If
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                        ' Reverse pass; view names absent from the old table are
                                        ' reported as Added.
                                        For Each osnVid As acDbObjId In osnsVct
                                            Using osnVcr As acVcr = CType(trnNew.GetObject(osnVid, acOpenMode.ForRead), acVcr)
                                                If Not ososVct.Has(osnVcr.Name) Then
                                                    ResGrd.Rows.Add({"Views", "", "", osnVcr.Name, "Added"})
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If

                                ' System Variable Differences
                                If ChkVar.Checked Then
                                    ' GetDbsVarNames supplies candidate names as dictionary keys;
                                    ' only the keys are used here, and the VariableProperties
                                    ' values are ignored.
                                    For Each bkp As KeyValuePair(Of String, DwgVariables.VariableProperties) In DwgVariables.GetDbsVarNames()
                                        Dim VarNam As String = bkp.Key
                                        ' Names containing FILENAME, plus the TDINDWG and
                                        ' TDUSRTIMER timers, are skipped because they hold file
                                        ' names or accumulated timing rather than drawing content.
                                        If Not VarNam.Contains("FILENAME") AndAlso VarNam <> "TDINDWG" AndAlso VarNam <> "TDUSRTIMER" Then
                                            Try
                                                ' CallByName reads the Database property with that
                                                ' exact name through late binding. If no such
                                                ' property exists or the read throws, the Catch
                                                ' echoes the name and the loop moves on to the next
                                                ' name.
                                                Dim OldVar As Object = CallByName(acDbOld, VarNam, vbGet)
                                                Dim NewVar As Object = CallByName(acDbNew, VarNam, vbGet)
                                                ' Object.Equals compares the boxed values, so
                                                ' Doubles and geometry structures match by value.
                                                ' The row carries both raw values, and the grid
                                                ' formats them for display.
                                                If Not Object.Equals(OldVar, NewVar) Then
                                                    ResGrd.Rows.Add("Variables", VarNam, OldVar, NewVar, "Variable Differs")
                                                End If
                                            Catch ex As Exception
                                                EchoString(ActEdt, "Variable (" & VarNam & ") Comparison Failed !!!", True)
                                            End Try
                                        End If
                                    Next
                                End If

                                ' Object to Layout Copy
                                If ChkObj.Checked Then
                                    ' ChgDic maps each queued ObjectId to a marker and a layout
                                    ' name joined by "¦". ChgCln keeps the same ids in insertion
                                    ' order for the cloning loop. Markers: C means a property
                                    ' differs, ? a type mismatch, R missing from the new file, A
                                    ' added in the new file.
                                    Dim ChgDic As New Dictionary(Of acDbObjId, String)
                                    Dim ChgCln As New acDbObjIdCol

                                    ' Define Property Filter
                                    Dim ProFil As New List(Of String) From {
                                        "BlockId", "BlockTableRecord", "Body",
                                        "DimBlockId", "DynamicBlockTableRecord", "Dimtxsty", "DimensionStyle",
                                        "Id", "ImageDefId",
                                        "LayerId", "LinetypeId",
                                        "MaterialId",
                                        "NonRectClipEntityId",
                                        "ObjectId", "OwnerId",
                                        "ReactorId",
                                        "UnmanagedObject",
                                        "TextStyle", "TextStyleId",
                                        "VisualStyleId"}

                                    ' Compare Objects
                                    Using ossBtb As acDbBlk = CType(trnOld.GetObject(acDbOld.BlockTableId, acOpenMode.ForRead, False), acDbBlk)
                                        ' Every layout block of the old file, model space
                                        ' included, is walked entity by entity.
                                        For Each bid As acDbObjId In ossBtb
                                            Using osoBtr As acDbBtr = CType(trnOld.GetObject(bid, acOpenMode.ForRead, False), acDbBtr)
                                                If osoBtr.IsLayout Then
                                                    ' The owning layout's name travels with each queued
                                                    ' id, so the copy later lands in a layout of the
                                                    ' same name in the active drawing.
                                                    Dim osoLyo As String = CType(trnOld.GetObject(osoBtr.LayoutId, acOpenMode.ForRead), acDbLyo).LayoutName
                                                    For Each oid As acDbObjId In osoBtr
                                                        Using osoEnt As acDbEnt = CType(trnOld.GetObject(oid, acOpenMode.ForRead, False), acDbEnt)
                                                            ' Entities are matched across the two files by
                                                            ' handle. If GetObjectId throws, osnOid keeps its
                                                            ' initial value. The handle test below treats any
                                                            ' result whose handle differs from the old entity's
                                                            ' as missing.
                                                            Dim osnOid As New acDbObjId
                                                            Try
                                                                osnOid = acDbNew.GetObjectId(False, osoEnt.Handle, 0)
                                                            Catch ex As Exception
                                                            End Try
                                                            If osnOid.Handle = oid.Handle Then
                                                                ' The match is opened as a plain Object so its type
                                                                ' can be compared before any cast. The Finally block
                                                                ' disposes it whichever branch runs.
                                                                Dim osnObj As Object = trnNew.GetObject(osnOid, acOpenMode.ForRead, False)
                                                                Try
                                                                    ' Compare Object Type
                                                                    If osnObj.GetType.Name = osoEnt.GetType.Name Then
                                                                        ' Types are compared by simple class name. When they
                                                                        ' agree, every public property of the old entity's
                                                                        ' type is read from both objects by reflection, and
                                                                        ' the values are compared through ToString.
                                                                        For Each osePpt As Reflection.PropertyInfo In osoEnt.GetType.GetProperties
                                                                            ' ProFil holds properties that carry ObjectIds,
                                                                            ' references or unmanaged pointers. Their values
                                                                            ' belong to each database and would differ for every
                                                                            ' matched pair even when nothing visible changed.
                                                                            ' Adding a name to ProFil silences that property for
                                                                            ' every entity type.
                                                                            If Not ProFil.Contains(osePpt.Name) Then
                                                                                Try
                                                                                    ' A property that throws on read, or returns Nothing
                                                                                    ' so that ToString fails, lands in the empty Catch
                                                                                    ' and is skipped without a row.
                                                                                    Dim oseVal As String = osePpt.GetValue(osoEnt, Nothing).ToString
                                                                                    Dim osnVal As String = osePpt.GetValue(osnObj, Nothing).ToString
                                                                                    ' Each differing property adds its own grid row, but
                                                                                    ' the ChgCln check queues the entity only once.
                                                                                    ' Example: a line whose Layer and Color both differ
                                                                                    ' gives two rows and one "C" entry.
                                                                                    If oseVal <> osnVal Then
                                                                                        ResGrd.Rows.Add("Objects", osoEnt.GetType.Name, "ObjectID:" & osoEnt.ObjectId.ToString, "ObjectID:" & osnOid.ToString, osePpt.Name & " Property Varies")
                                                                                        If Not ChgCln.Contains(oid) Then
                                                                                            ChgDic.Add(oid, "C¦" & osoLyo)
                                                                                            ChgCln.Add(oid)
                                                                                        End If
                                                                                    End If
                                                                                Catch ex As Exception
                                                                                End Try
                                                                            End If
                                                                        Next
                                                                    Else
                                                                        ' On a type mismatch the item column holds the
                                                                        ' handle and the value columns hold both class
                                                                        ' names. The old entity is queued with "?" unless it
                                                                        ' is already queued.
                                                                        ResGrd.Rows.Add("Objects", osoEnt.Handle.ToString, osoEnt.GetType.Name, osnObj.GetType.Name, "Type Mismatch")
                                                                        If Not ChgDic.ContainsKey(oid) Then
                                                                            ChgDic.Add(oid, "?¦" & osoLyo)
                                                                            ChgCln.Add(oid)
                                                                        End If
                                                                    End If
                                                                Finally
                                                                    If osnObj IsNot Nothing Then
                                                                        DirectCast(osnObj, IDisposable).Dispose()
                                                                    End If
                                                                End Try
                                                            Else
                                                                ' No entity with this handle in the new file: the
                                                                ' old entity is queued with "R" so that it is copied
                                                                ' into the active drawing.
                                                                ResGrd.Rows.Add("Objects", osoEnt.GetType.Name, "ObjectID:" & osoEnt.ObjectId.ToString, "", "Object Missing")
                                                                ChgDic.Add(oid, "R¦" & osoLyo)
                                                                ChgCln.Add(oid)
                                                            End If
                                                        End Using
                                                    Next
                                                End If
                                            End Using
                                        Next
                                    End Using
                                    ' Check for New Objects
                                    Using osnBtb As acDbBlk = CType(trnNew.GetObject(acDbNew.BlockTableId, acOpenMode.ForRead, False), acDbBlk)
                                        ' Second scan over the new file's layouts. It finds
                                        ' entities whose handles are absent from the old file and
                                        ' checks type mismatches from this side.
                                        For Each bid As acDbObjId In osnBtb
                                            Using osnBtr As acDbBtr = CType(trnNew.GetObject(bid, acOpenMode.ForRead, False), acDbBtr)
                                                If osnBtr.IsLayout Then
                                                    Dim osnLyo As String = CType(trnNew.GetObject(osnBtr.LayoutId, acOpenMode.ForRead), acDbLyo).LayoutName
                                                    For Each oid As acDbObjId In osnBtr
                                                        Using osnEnt As acDbEnt = CType(trnNew.GetObject(oid, acOpenMode.ForRead, False), acDbEnt)
                                                            Dim osoOid As New acDbObjId
                                                            Try
                                                                osoOid = acDbOld.GetObjectId(False, osnEnt.Handle, 0)
                                                            Catch ex As Exception
                                                            End Try
                                                            ' Here the keys are ids from the new database. A
                                                            ' mismatch already queued from the old side is
                                                            ' therefore queued again under the new id, and both
                                                            ' versions are copied and colored.
                                                            If osoOid.Handle = oid.Handle Then
                                                                Dim oseObj As Object = trnOld.GetObject(osoOid, acOpenMode.ForRead, False)
                                                                Try
                                                                    ' Compare Object Type
                                                                    If oseObj.GetType.Name <> osnEnt.GetType.Name Then
                                                                        ' Same mismatch row as the forward scan, but with
                                                                        ' the new class name first and the old one second.
                                                                        ResGrd.Rows.Add("Objects", osnEnt.Handle.ToString, osnEnt.GetType.Name, oseObj.GetType.Name, "Type Mismatch")
                                                                        If Not ChgDic.ContainsKey(oid) Then
                                                                            ChgDic.Add(oid, "?¦" & osnLyo)
                                                                            ChgCln.Add(oid)
                                                                        End If
                                                                    End If
                                                                Finally
                                                                    If oseObj IsNot Nothing Then
                                                                        DirectCast(oseObj, IDisposable).Dispose()
                                                                    End If
                                                                End Try
                                                            Else
                                                                ' Added entities are queued with "A" together with
                                                                ' the new file's layout name.
                                                                ResGrd.Rows.Add("Objects", osnEnt.GetType.Name, "ObjectID:" & osnEnt.ObjectId.ToString, "", "Object Added")
                                                                ChgDic.Add(oid, "A¦" & osnLyo)
                                                                ChgCln.Add(oid)
                                                            End If
                                                        End Using
                                                    Next
                                                End If
                                            End Using
                                        Next
                                    End Using
                                    ' Move Differing Objects
                                    If ChgCln.Count > 0 Then
                                        ' Copying happens while both side databases are still
                                        ' open, because each id is cloned from its own database
                                        ' through oid.Database. The active drawing is written, so
                                        ' it is locked and a single transaction covers every copy.
                                        Using DocLck As acAppSvc.DocumentLock = acApp.DocumentManager.MdiActiveDocument.LockDocument
                                        Using trnSav As acDbTrx = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                                            Dim CpyCln As New acDbObjIdCol
                                            For Each oid As acDbObjId In ChgCln
                                                ' Splitting on "¦" gives the marker in element 0 and
                                                ' the layout name in element 1. Example: "R¦Layout1"
                                                ' gives "R" and "Layout1".
                                                Dim ValObj As New List(Of String)(ChgDic(oid).Split("¦"c))
                                                Using OsnLpm As acDbLpm = acDbLpm.Current
                                                    ' GetLayoutId returns an invalid id when the active
                                                    ' drawing has no layout of that name; the layout is
                                                    ' then created and looked up again.
                                                    Dim osnLyi As acDbObjId = OsnLpm.GetLayoutId(ValObj(1))
                                                    If Not osnLyi.IsValid Then
                                                        OsnLpm.CreateLayout(ValObj(1))
                                                        osnLyi = OsnLpm.GetLayoutId(ValObj(1))
                                                    End If
                                                    ' The layout is opened only to read its
                                                    ' BlockTableRecordId, which is the clone target.
                                                    Dim osnLyo As acDbLyo = CType(trnSav.GetObject(osnLyi, acOpenMode.ForRead), acDbLyo)
                                                    Try
                                                        ' Clone Differing Object to Layout
                                                        CpyCln.Clear()
                                                        ' CpyCln is reused for every id and cleared first,
                                                        ' so each WblockCloneObjects call copies exactly one
                                                        ' entity.
                                                        CpyCln.Add(oid)
                                                        Using osnIdp As New acDbIdMap
                                                            ' WblockCloneObjects copies the entity from its own
                                                            ' database into the layout's block table record in
                                                            ' the active drawing. DuplicateRecordCloning.Replace
                                                            ' lets referenced records with matching names, such
                                                            ' as layers or styles, overwrite the active
                                                            ' drawing's versions.
                                                            oid.Database.WblockCloneObjects(CpyCln, osnLyo.BlockTableRecordId, osnIdp, acDupRecClone.Replace, False)
                                                            ' The IdMapping pairs each source id with its clone.
                                                            ' The pair's Value is the new entity's id, which is
                                                            ' opened for write so the copy can be recolored.
                                                            Dim osnObd As acDbObjId = osnIdp(oid).Value
                                                            Dim osnEnt As acDbEnt = CType(trnSav.GetObject(osnObd, acOpenMode.ForWrite), acDbEnt)
                                                            ' The copy is colored by marker through ACI indexes
                                                            ' 5, 6, 1 and 9, so it shows which kind of
                                                            ' difference it stands for. Its other properties
                                                            ' stay as cloned.
                                                            Select Case ValObj(0)
                                                                Case "A"
                                                                    osnEnt.Color = acCmCol.FromColorIndex(acCmClr.ColorMethod.ByAci, 5) ' Blue
                                                                Case "C"
                                                                    osnEnt.Color = acCmCol.FromColorIndex(acCmClr.ColorMethod.ByAci, 6) ' Magenta
                                                                Case "R"
                                                                    osnEnt.Color = acCmCol.FromColorIndex(acCmClr.ColorMethod.ByAci, 1) ' Red
                                                                Case "?"
                                                                    osnEnt.Color = acCmCol.FromColorIndex(acCmClr.ColorMethod.ByAci, 9) ' Grey
                                                            End Select
                                                        End Using
                                                    Catch ex As Exception
                                                        ' A failure while cloning or recoloring one id is
                                                        ' echoed with that id, parentheses removed, and the
                                                        ' loop continues with the next id.
                                                        EchoString(ActEdt, "DS> Error Generating ObjectID [" & oid.ToString.Replace("(", "").Replace(")", "") & "]", True)
                                                    End Try
                                                End Using
                                            Next
                                            ' One commit covers all copies. If an exception left
                                            ' the loop, disposing the uncommitted transaction
                                            ' would abort it and drop every copy made in this run.
                                            trnSav.Commit()
                                        End Using
                                        End Using
                                    End If
                                End If

                            End Using
                        End Using

                    End Using
                End Using

                ' Remove New Layouts
                Using DocLck As acAppSvc.DocumentLock = acApp.DocumentManager.MdiActiveDocument.LockDocument
                ' The active drawing is locked again for the closing layout step and the Regen.
                Using trnSav As acDbTrx = ActDbs.TransactionManager.StartTransaction
                    ' The "." layout is passed to LayoutDelete only when LayoutList reports more
                    ' than two entries; with two or fewer it is left in place.
                    If LayoutList(ActEdt).Count > 2 Then
                        LayoutDelete(ActEdt, ".")
                    End If
                    trnSav.Commit()
                    ' Regen redraws the active drawing so the copied and recolored entities
                    ' appear.
                    ActEdt.Regen
                End Using
                End Using

                ' Set Form (Post-Processing)
                Me.Cursor = Cursors.Default
                DoEvents()
                ' Balances the SuspendLayout at the start of a completed run.
                ResGrd.ResumeLayout()
            Else
                ' Reached when either path does not exist; nothing in the active drawing has been
                ' changed yet.
                MsgBox("A specified file cannot be found !!!", vbExclamation, Text)
            End If
        Else
            ' Reached when both boxes hold the same text ignoring case; no file is opened.
            MsgBox("Same file name specified for both files !!!", vbExclamation, Text)
        End If

    End Sub

    ''' <summary>
    ''' Close raises FormClosing, which saves the checkbox states.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        ' Close Form
        Close

    End Sub

    ''' <summary>
    ''' Filters the finished grid by category. Each row's first cell is compared with the selected
    ''' CatLst text, and "All" shows every row. Nothing happens while the grid is empty, so
    ''' selecting a category before a run has no effect.
    ''' </summary>
    Private Sub CatLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CatLst.SelectedIndexChanged

        ' Set Form (Preprocessing)
        If ResGrd.RowCount > 0 Then
            ' Wait cursor and DoEvents give feedback before a long grid has its rows toggled.
            Me.Cursor = Cursors.WaitCursor
            DoEvents()
            ResGrd.SuspendLayout()

            ' Set Column Sizing
            For col As Integer = 0 To ResGrd.ColumnCount - 1
                ' Automatic sizing is switched off while visibility changes, so columns are not
                ' re-measured for every row. The modes are restored by column name afterward.
                ResGrd.Columns(col).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            Next

            ' Enable Progress Meter
            ProgressInit(ActEdt, "Processing: ", ResGrd.RowCount)
            ' The progress calls bracket this loop with one bump per row, matching the row count
            ' passed to ProgressInit.
            For row As Integer = 0 To ResGrd.RowCount - 1

                ' Select Report View
                If CatLst.Text = "All" Then
                    ResGrd.Rows(row).Visible = True
                Else
                    ' Rows are hidden, not removed, so switching back to "All" restores the full
                    ' result without rerunning the comparison. Example: choosing "Layers" leaves
                    ' visible only the rows whose first cell is "Layers".
                    ResGrd.Rows(row).Visible = IIf(ResGrd.Item(0, row).Value = CatLst.Text, True, False)
                End If
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)

            ' Restore Column Sizing
            ResGrd.Columns("CatCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ' The first four columns size to their contents and the remark column fills the
            ' remaining width. These names must match the column names of the grid.
            ResGrd.Columns("ItmCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ResGrd.Columns("OldCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ResGrd.Columns("NewCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            ResGrd.Columns("ComCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            ' Set Form (Post-Processing)
            ResGrd.ResumeLayout()
            Me.Cursor = Cursors.Default
            ResGrd.Focus
            DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' Writes each checkbox state under "ToolPac" and ObjKey. Each value name must match the one
    ''' read in MainForm_Load, or that state is not restored.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Save Control State
        RegPutValue("ToolPac", ObjKey, "ChkAid", ChkAid.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkBlk", ChkBlk.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkDim", ChkDim.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkGrp", ChkGrp.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkLay", ChkLay.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkLyo", ChkLyo.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkLtp", ChkLtp.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkObj", ChkObj.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkPcf", ChkPcf.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkTxt", ChkTxt.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkUcs", ChkUcs.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkVar", ChkVar.Checked)
        RegPutValue("ToolPac", ObjKey, "ChkVue", ChkVue.Checked)

    End Sub

    ''' <summary>
    ''' Restores the checkbox states saved at closing, passing True as the last argument of every
    ''' read, then selects the first CatLst entry. Selecting it raises CatLst_SelectedIndexChanged,
    ''' which does nothing on the empty grid.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Load Control State
        ChkAid.Checked = RegGetValue("ToolPac", ObjKey, "ChkAid", True)
        ChkBlk.Checked = RegGetValue("ToolPac", ObjKey, "ChkBlk", True)
        ChkDim.Checked = RegGetValue("ToolPac", ObjKey, "ChkDim", True)
        ChkGrp.Checked = RegGetValue("ToolPac", ObjKey, "ChkGrp", True)
        ChkLay.Checked = RegGetValue("ToolPac", ObjKey, "ChkLay", True)
        ChkLyo.Checked = RegGetValue("ToolPac", ObjKey, "ChkLyo", True)
        ChkLtp.Checked = RegGetValue("ToolPac", ObjKey, "ChkLtp", True)
        ChkObj.Checked = RegGetValue("ToolPac", ObjKey, "ChkObj", True)
        ChkPcf.Checked = RegGetValue("ToolPac", ObjKey, "ChkPcf", True)
        ChkTxt.Checked = RegGetValue("ToolPac", ObjKey, "ChkTxt", True)
        ChkUcs.Checked = RegGetValue("ToolPac", ObjKey, "ChkUcs", True)
        ChkVar.Checked = RegGetValue("ToolPac", ObjKey, "ChkVar", True)
        ChkVue.Checked = RegGetValue("ToolPac", ObjKey, "ChkVue", True)

        ' Preset Defaults
        CatLst.SelectedIndex = 0
        ' Only when a debugger is attached are both file boxes prefilled; otherwise they stay as
        ' designed.
        If Debugger.IsAttached Then
            OldFil.Text = "E:\Drawing\Compare1.dwg"
            NewFil.Text = "E:\Drawing\Compare2.dwg"
        End If

    End Sub

    ''' <summary>
    ''' Opens a file dialog limited to .dwg files. When the current text passes IsValid, the dialog
    ''' starts in that file's folder. The text box changes only when the dialog returns OK.
    ''' </summary>
    Private Sub OldSel_Click(sender As Object, e As EventArgs) Handles OldSel.Click

        ' Load File Select
        Using FilSel As New OpenFileDialog
            FilSel.Filter = "AutoCAD Drawing File (*.dwg)|*.dwg"
            FilSel.Title = "Select Drawing File"

            ' Set File Location
            If IsValid(OldFil.Text) Then
                FilSel.InitialDirectory = Path.GetDirectoryName(OldFil.Text)
            End If

            ' Show File Select
            If FilSel.ShowDialog() = DialogResult.OK Then
                OldFil.Text = FilSel.FileName
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Same steps as OldSel_Click, applied to NewFil; keep the two handlers in step.
    ''' </summary>
    Private Sub NewSel_Click(sender As Object, e As EventArgs) Handles NewSel.Click

        ' Load File Select
        Using FilSel As New OpenFileDialog
            FilSel.Filter = "AutoCAD Drawing File (*.dwg)|*.dwg"
            FilSel.Title = "Select Drawing File"

            ' Set File Location
            If IsValid(NewFil.Text) Then
                FilSel.InitialDirectory = Path.GetDirectoryName(NewFil.Text)
            End If

            ' Show File Select
            If FilSel.ShowDialog() = DialogResult.OK Then
                NewFil.Text = FilSel.FileName
            End If
        End Using

    End Sub

    ''' <summary>
    ''' ObjKey doubles as the help topic key passed to ShowHelp.
    ''' </summary>
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ' Request Help Topic
        ShowHelp(ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' Each toolbar handler hands the whole ResGrd to an export helper. Rows hidden by the category
    ''' filter remain part of the grid that is passed.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click

        ' Copy Data Grid
        Copy(ResGrd)

    End Sub

    ''' <summary>
    ''' False is passed through as SendToExcel's second argument, just as SendToWord receives False
    ''' below.
    ''' </summary>
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click

        ' Process Data Grid
        SendToExcel(ResGrd, False)

    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click

        ' Print Data Grid
        SendToBrowser(ResGrd)

    End Sub

    ''' <summary>
    ''' Passes the grid to SendToTable with no further arguments.
    ''' </summary>
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs)

        ' Send Data Grid to Table
        SendToTable(ResGrd)

    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click

        ' Send Data Grid to Word
        SendToWord(ResGrd, False)

    End Sub

End Class
