' Lets the user pick paper-space layouts of the active drawing and write each one as its own
' drawing file in a chosen folder and DWG format. On load the form fills the layout list and a
' name-to-ObjectId map from the layout dictionary, and restores the last folder from the registry.
' On close it saves the folder back. Accepting walks the selected names, makes each layout
' current, exports it through the ExportLayout engine and saves the result, then restores the
' layout that was current before.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ExportLayout
Public Class LyoSaveFile

    ''' <summary>
    ''' Serves as the registry key name and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "LyoSavFil"
    ''' <summary>
    ''' Filled only in Load, together with LyoLst, so every listed name has an entry; Accept looks
    ''' names up with Item, which throws KeyNotFoundException for an unknown name.
    ''' </summary>
    Private RefDic As New Dictionary(Of String, ObjectId)

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        '
        ' DS>Export Layouts
        '   
        If LyoLst.SelectedItems.Count > 0 Then
            '
            ' DS> Initialize Parameters
            '
            Dim CloDir As String = FolNam.Text
            ' The current layout is captured before the loop so it can be restored once all
            ' exports finish.
            Dim CloLyo As String = Application.GetSystemVariable("CTAB")
            '
            ' DS> Initialize Engine
            '
            Dim ExpEng As Engine = Autodesk.AutoCAD.ExportLayout.Engine.Instance
            For Each LyoIte As String In LyoLst.SelectedItems
                '
                ' DS> Output File Path
                '
                Dim OutFIl As String = CloDir & "\" & LyoIte & ".dwg"
                Dim Expoid As ObjectId = RefDic.Item(LyoIte)
                '
                ' DS> Set Current Layout
                '
                Application.SetSystemVariable("CTAB", LyoIte)
                ' Lets pending window messages run after the layout switch.
                DoEvents()
                '
                ' DS> Export Layout
                '
                Using expdb As Database = ExpEng.ExportLayout(Expoid)
                    If ExpEng.EngineStatus = ErrorStatus.OK Then
                        '
                        ' DS> Echo Step
                        '
                        EchoString(ActEdt(), "DS> Saving [" & LyoIte & "] ... ", False)
                        ' A failed save is echoed and the loop continues with the next layout.
                        Try
                            ' "Current" is always in the format list, so the combo text is never
                            ' empty at load.
                            expdb.SaveAs(OutFIl, DwgVersEnum(DwgFmt.Text))
                            EchoString(ActEdt(), "DS> Saving [" & LyoIte & "] ... Done.", True)
                        Catch ex As Exception
                            EchoString(ActEdt(), "DS> Saving [" & LyoIte & "] ... " & ex.Message, True)
                        End Try
                        DoEvents()
                    Else
                        '
                        ' DS> Echo Step
                        '
                        EchoString(ActEdt(), "DS> Layout [" & LyoIte & "] " & ExpEng.EngineStatus.ToString(), True)
                    End If
                End Using
                '
            Next
            '
            ' DS> Restore Current Layout
            '
            Application.SetSystemVariable("CTAB", CloLyo)
            '
            ' DS> Close
            ' 
            Me.Close()
        Else
            MsgBox("No Items Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub FolSel_Click(sender As Object, e As EventArgs) Handles FolSel.Click

        Using FolDlg As FolderBrowserDialog = New FolderBrowserDialog
            '
            ' DS> Dialog Box Parameters
            '
            FolDlg.Description = "Select Folder"
            FolDlg.ShowNewFolderButton = False
            If FolNam.Text.IsValid Then FolDlg.SelectedPath = FolNam.Text
            '
            ' DS> Show Dialog
            '
            If FolDlg.ShowDialog = DialogResult.OK Then FolNam.Text = FolDlg.SelectedPath
        End Using
    End Sub


    Private Sub LyoAll_Click(sender As Object, e As EventArgs) Handles LyoAll.Click
        ' Selecting every item feeds Accept, which only reads SelectedItems.
        For i As Integer = 0 To LyoLst.Items.Count - 1
            LyoLst.SetSelected(i, True)
        Next
    End Sub

    Private Sub LyoNon_Click(sender As Object, e As EventArgs) Handles LyoNon.Click
        For i As Integer = 0 To LyoLst.Items.Count - 1
            LyoLst.SetSelected(i, False)
        Next
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saved under the same ToolPac/ObjKey key that Load reads.
        RegPutValue("ToolPac", ObjKey, "FolNam", FolNam.Text)
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        '
        ' DS> Get Saved Values
        '
        Dim FolDef As String = IO.Path.GetTempPath
        ' Strips the trailing separator so the path built in Accept has a single backslash, e.g.
        ' C:\Temp\ becomes C:\Temp.
        If FolDef.EndsWith("\") Then FolDef = FolDef.Substring(0, FolDef.Length - 1)
        FolNam.Text = RegGetValue("ToolPac", ObjKey, "FolNam", FolDef)
        '
        ' DS> File Format List
        '
        If ProductType(ActEdt()) = ProductEnum.AutoCAD Then
            DwgFmt.Items.AddRange(DwgVersList.ToArray)
        End If
        DwgFmt.Items.Add("Current")
        DwgFmt.Text = "Current"
        '
        ' DS> Get Layout(s)
        '
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim lyo As DBDictionary = ActDbs.LayoutDictionaryId.GetObject(OpenMode.ForRead)
            For Each item As DictionaryEntry In lyo
                'add the available layout names to the list
                Dim LyoObj As Layout = tr.GetObject(item.Value, OpenMode.ForRead)
                ' Uppercasing makes the Model space check case-insensitive.
                If LyoObj.LayoutName.ToUpper <> "MODEL" Then
                    RefDic.Add(LyoObj.LayoutName, LyoObj.ObjectId)
                    LyoLst.Items.Add(LyoObj.LayoutName)
                End If
            Next
            tr.Commit()
        End Using

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
