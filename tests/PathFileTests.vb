Imports System.Drawing
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports ToolPac

''' File paths under Mono: each job that builds a path with the separator, or reads a data file shipped
''' beside the plug-in, runs through its own code (behind the licence gate, or from the host's prompt where
''' AppCommands runs it without one) and is checked on the files it reads or writes.
Public Class PathFileTests

    ''' <summary>
    ''' A single line record that the tests use as a minimal drawing; it is also written as the text
    ''' of other.dwg.
    ''' </summary>
    Private Shared ReadOnly Plain As String() = {"Line|30||Layer=0|StartPoint=0,0,0|EndPoint=1,0,0"}
    ''' <summary>
    ''' The Data folder beside the plug-in assembly, where the shipped lists that these tests read
    ''' and rewrite are kept.
    ''' </summary>
    Private Shared ReadOnly DataFolder As String = Path.Combine(Path.GetDirectoryName(GetType(AppStartup).Assembly.Location), "Data")

    <Fact>
    Public Sub GenSysDefListsAreReadAtStartUpCommandLayersAndVariablesOfEachDrawing()
        Dim list = Path.Combine(DataFolder, "CmdLayer.dat"), vsf = Path.Combine(DataFolder, "toolpac.vsf")
        ' The shipped command-layer list is kept so that the Finally block can write it back,
        ' whatever the test changes.
        Dim shipped = File.ReadAllLines(list)
        Using s As New HostSession(Plain, "0,10", "20,10")
            Try
                Using f As New AppSettings()
                    f.Show()
                    Dim grid = Ctl(Of DataGridView)(f, "CmdGrd")
                    ' The grid's extra row is the empty new-row, so the data rows equal the
                    ' shipped line count.
                    Assert.Equal(shipped.Length, grid.RowCount - 1)
                    Assert.Equal("DIM*", CStr(grid(0, 0).Value))
                    ' Turns on command layers and adds a rule that sends LNKADD* commands to layer
                    ' LINKS, which LnkAddDoc checks further down.
                    Ctl(Of CheckBox)(f, "CmdTog").Checked = True
                    grid.Rows.Add("LNKADD*", "LINKS")
                    Ctl(Of CheckBox)(f, "LodVar").Checked = True
                    Dim vars = Ctl(Of DataGridView)(f, "VarGrd")
                    ' Rows.Add returns the new row's index, so the value goes into column 1 of the
                    ' row just added for FILLETRAD.
                    vars(1, vars.Rows.Add("FILLETRAD")).Value = "2.5"
                    Ctl(Of Button)(f, "Accept").PerformClick()
                End Using
                ' Accept writes each pair as one line with ChrW(166) between name and value, in
                ' both CmdLayer.dat and toolpac.vsf.
                Assert.Contains("LNKADD*" & ChrW(166) & "LINKS", File.ReadAllLines(list))
                Assert.Equal({"FILLETRAD" & ChrW(166) & "2.5"}, File.ReadAllLines(vsf))
                ' Loading the plug-in again makes it read the saved settings, and the reactor
                ' message in the output confirms that command layers are on.
                HostProgram.LoadPlugin(GetType(AppStartup).Assembly.Location)
                Assert.Contains("Command Layers Reactors Initializing", s.Output)
                ' The registry key under the active editor's product key must name a LOADER file
                ' that exists on disk.
                Dim key = My.Computer.Registry.CurrentUser.OpenSubKey(SupExtEditor.ProductKeyFull(SupExtEditor.ActEdt) & "\Applications\ToolPac")
                Assert.True(File.Exists(CStr(key.GetValue("LOADER"))))
                Dim note = Path.Combine(s.Folder, "note.txt")
                File.WriteAllText(note, "linked")
                DialogAnswers.RunAnswering(Sub() HostProgram.RunCommand("LnkAddDoc"), note)
                Using tr = s.Database.TransactionManager.StartTransaction()
                    Dim ms = DirectCast(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(s.Database), OpenMode.ForRead), BlockTableRecord)
                    Dim text = ms.Cast(Of ObjectId)().Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of MText)().Single()
                    ' The MText made by LnkAddDoc sits on LINKS, the layer that the LNKADD* rule
                    ' gives it.
                    Assert.Equal("LINKS", text.Layer)
                End Using
                ' CLAYER is back to 0 once the command ends, so the command-layer switch does not
                ' last beyond the command.
                Assert.Equal("0", Bricscad.ApplicationServices.Application.GetSystemVariable("CLAYER"))
                Dim other = Path.Combine(s.Folder, "other.dwg")
                File.WriteAllLines(other, Plain)
                ' Opening a second drawing must apply the saved variable list, which sets
                ' FILLETRAD to 2.5 in it.
                HostProgram.OpenDrawing(other)
                Assert.Equal(2.5, CDbl(Bricscad.ApplicationServices.Application.GetSystemVariable("FILLETRAD")))
            Finally
                ' Undoes every lasting change so that later tests start from the shipped state:
                ' the plug-in, both data files, the two registry flags, the CmdLay switch and
                ' FILLETRAD.
                HostProgram.Unload()
                File.WriteAllLines(list, shipped)
                File.Delete(vsf)
                SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "ReaCmdLay", "0")
                SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "LodVar", "0")
                AppSupport.CmdLay = False
                Bricscad.ApplicationServices.Application.SetSystemVariable("FILLETRAD", 0.0)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub GenSysDefWritesTheCommandLayerListEmptyOnceCleared()
        Dim list = Path.Combine(DataFolder, "CmdLayer.dat")
        Dim shipped = File.ReadAllLines(list)
        Using s As New HostSession(Plain)
            Try
                Using f As New AppSettings()
                    f.Show()
                    ' Clears every rule; Accept must then still write the file, with no lines in
                    ' it.
                    Ctl(Of ToolStripButton)(f, "CmdClr").PerformClick()
                    Ctl(Of Button)(f, "Accept").PerformClick()
                End Using
                Assert.Empty(File.ReadAllLines(list))
            Finally
                ' Puts the shipped list back even when an assertion fails.
                File.WriteAllLines(list, shipped)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AnnKeyNotShowsTheDefaultListWhenNoneWasChosen()
        ' Removes any chosen list file; the False argument means no error is raised when the value
        ' is absent, so the palette has to fall back to its default list.
        My.Computer.Registry.CurrentUser.CreateSubKey("Software\AlreMex\ToolPac\AnnKeyNot").DeleteValue("LstFil", False)
        Using s As New HostSession(Plain), pal As New Bricscad.Windows.PaletteSet("AnnKeyNot", Guid.NewGuid())
            Dim keys As New AnnKeyNotes
            pal.Add("AnnKeyNot", keys)
            pal.Visible = True
            ' With no list chosen, the status label names default.kds.xml in the Data folder.
            Assert.Equal(Path.Combine(DataFolder, "default.kds.xml"), Ctl(Of ToolStripStatusLabel)(keys, "StaLab").Text)
            Dim grid = Ctl(Of DataGridView)(keys, "DatGrd")
            ' The default list yields four keynotes, counted without the grid's new-row.
            Assert.Equal(4, grid.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not r.IsNewRow))
            Assert.Equal("Existing construction to remain.", CStr(grid("DESCRIPTION", 0).Value))
            pal.Close()
        End Using
    End Sub

    <Fact>
    Public Sub GenQuiKeyOpensWithTheRowsOfTheShippedSourceList()
        Using s As New HostSession(Plain), f As New QuickKeys()
            f.Show()
            Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
            ' The grid shows the shipped source list: three columns read across row 0 as key,
            ' command and description.
            Assert.Equal(3, grid.RowCount)
            Assert.Equal({"KN", "AnnKeyNot", "Keynotes"}, {grid(0, 0).Value, grid(1, 0).Value, grid(2, 0).Value})
            Assert.True(Ctl(Of Button)(f, "Accept").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ImgBatPrcWritesItsFilesIntoTheFolderOfTheChosenImage()
        Using s As New HostSession({})
            Dim folder = Directory.CreateDirectory(Path.Combine(s.Folder, "p")).FullName
            Dim png = Path.Combine(folder, "a.png")
            Using bmp As New Bitmap(4, 2)
                bmp.Save(png, Imaging.ImageFormat.Png)
            End Using
            ' Two passes over the same PNG: first a bitmap conversion with a backup, then a
            ' greyscale pass with ConApp off.
            For Each toBitmap In {True, False}
                Using f As New ImgProcessor()
                    f.Show()
                    f.PrcLst.Items.Add(png)
                    f.ConApp.Checked = toBitmap
                    Ctl(Of CheckBox)(f, "GraScl").Checked = Not toBitmap
                    Ctl(Of RadioButton)(f, "ConBMP").Checked = True
                    ' The backup copy is a.bak.
                    f.BakImg.Checked = True
                    f.StartStop.PerformClick()
                    f.Close()
                End Using
            Next
            ' Every output lands beside the source image in folder p; there is no a.bmp.bak or
            ' second PNG.
            Assert.Equal({"a.bak", "a.bmp", "a.png"}, Directory.GetFiles(folder).Select(Function(n) Path.GetFileName(n)).OrderBy(Function(n) n))
            ' Nothing is written into the drawing's folder besides the folder p the test made.
            Assert.Equal({"p", "test.dwg"}, Directory.GetFileSystemEntries(s.Folder).Select(Function(n) Path.GetFileName(n)).OrderBy(Function(n) n))
        End Using
    End Sub

    <Fact>
    Public Sub AnnFndRepKeepsItsListOfPairsForTheNextRun()
        Dim list = Path.Combine(DataFolder, "MtxReplace.dat")
        Using s As New HostSession({"DBText|31||Layer=0|TextString=wall|Position=0,0,0|Height=1"}, "31")
            Try
                Using f As New AnnFindReplace()
                    f.Show()
                    ' Picks DBText 31, the scripted answer, so the form has a text to work on.
                    f.ObjSel.PerformClick()
                    ' Tab 1 holds the multi-pair grid whose rows are saved as the replace list.
                    Ctl(Of TabControl)(f, "TabCon").SelectedIndex = 1
                    Ctl(Of DataGridView)(f, "MulGrd").Rows.Add("wall", "door")
                    f.Accept.PerformClick()
                End Using
                ' The pair is stored as wall¦door, one pair per line.
                Assert.Equal({"wall" & ChrW(166) & "door"}, File.ReadAllLines(list))
                ' A fresh form must reload the saved pair into its grid without anything being
                ' picked.
                Using f As New AnnFindReplace()
                    f.Show()
                    Dim grid = Ctl(Of DataGridView)(f, "MulGrd")
                    Assert.Equal({"wall", "door"}, {grid(0, 0).Value, grid(1, 0).Value})
                End Using
            Finally
                ' Deleting the list keeps this run's pair out of later runs.
                File.Delete(list)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ImgLnkBroShowsAnImageLinkedByItsFullPath()
        Using s As New HostSession({"Line|70||StartPoint=0,0,0|EndPoint=10,0,0"}, "5,0")
            Dim picture = Path.Combine(Directory.CreateDirectory(Path.Combine(s.Folder, "pics")).FullName, "far.png")
            Using bmp As New Bitmap(6, 3)
                bmp.Save(picture, Imaging.ImageFormat.Png)
            End Using
            Using tr = s.Database.TransactionManager.StartTransaction()
                ' The hyperlink's Name holds the picture's full path, which lies in a folder other
                ' than the drawing's.
                DirectCast(tr.GetObject(s.Database.GetObjectId(False, New Handle(&H70), 0), OpenMode.ForWrite), Entity).Hyperlinks.Add(New HyperLink With {.Name = picture})
                tr.Commit()
            End Using
            Using pal As New Bricscad.Windows.PaletteSet("ImgLnkBro", Guid.NewGuid())
                Dim browse As New ImgBrowse
                pal.Add("ImageBrowse", browse)
                pal.Visible = True
                ' This GetPoint takes the answer 5,0; the browser must then have found the line
                ' under it and loaded its linked picture.
                s.Document.Editor.GetPoint("Move the cursor: ")
                Assert.Equal(picture, Ctl(Of ToolStripStatusLabel)(browse, "FilLbl").Text)
                ' The loaded image keeps the 6 by 3 size it was saved with, which shows that the
                ' file on disk was read.
                Assert.Equal(New Size(6, 3), Ctl(Of PictureBox)(browse, "PicBox").Image.Size)
                pal.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BlkDefMgrListsNoXrefAndExportsTheChosenBlockIntoTheChosenFolder()
        ' Block 42 has a PathName and so is an external reference; it must be left out of the
        ' grid, leaving DOOR as the only row.
        Using s As New HostSession({"BlockTableRecord|40|1|Name=DOOR", "Line|41|40|Layer=0|StartPoint=0,0,0|EndPoint=1,0,0",
                                    "BlockTableRecord|42|1|Name=SITE|PathName=/proj/site.dwg"}), f As New BlkDefManager()
            f.Show()
            Dim grid = Ctl(Of DataGridView)(f, "PrcGrd")
            Assert.Equal({"DOOR"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("BlkNam").Value)))
            grid.Rows(0).Selected = True
            Dim folder = Directory.CreateDirectory(Path.Combine(s.Folder, "out")).FullName
            ' The dialog answer supplies the target folder for the export.
            DialogAnswers.RunAnswering(Sub() Ctl(Of ToolStripButton)(f, "TbrExp").PerformClick(), folder)
            ' The exported DOOR.dwg holds the block's line as a Line| record.
            Assert.Contains(File.ReadAllLines(Path.Combine(folder, "DOOR.dwg")), Function(l) l.StartsWith("Line|"))
        End Using
    End Sub
End Class
