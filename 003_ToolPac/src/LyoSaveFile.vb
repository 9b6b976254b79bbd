' Exports chosen paper-space layouts of the active drawing, each to its own DWG file in a chosen
' folder and format. On load, the form reads the layout dictionary to fill the list and a
' name-to-ObjectId map, skipping Model. It also restores the last folder from the registry. Accept
' makes each selected layout current, exports it through the ExportLayout engine and saves it,
' then restores the original tab. Closing the form stores the folder again.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices

Imports SupportPac

Public Class LyoSaveFile

	Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        Dim LytLst As String
		' With nothing selected, only a message box appears and the form stays open.
		If (LyoLst.SelectedItems.Count > 0) Then
            Dim FolDir As String = FolNam.Text
            ' The current tab is remembered so it can be restored after every export has run.
            Dim DocCtb As String = CStr(GetSystemVariable("CTAB"))
            Dim LytExp As Autodesk.AutoCAD.ExportLayout.Engine = Autodesk.AutoCAD.ExportLayout.Engine.Instance()
            For Each LytLst In LyoLst.SelectedItems
                ' For folder C:\Out and layout A1, the file becomes C:\Out\A1.dwg, using the
                ' separator that Load strips from the default folder.
                Dim DwgNam As String = FolDir & "\" & LytLst & ".dwg"
                ' The list items and RefDic keys come from the same layout names in Load, so every
                ' selected name has an entry.
                Dim LytId As ObjectId = RefDic(LytLst)
                Dim LytNew As Database
                ' The layout is made current and pending messages are processed before
                ' ExportLayout is called on its id.
                SetSystemVariable("CTAB", LytLst)
                SupportPac.SupGenSystem.DoEvents()
                LytNew = LytExp.ExportLayout(LytId)
                ' The exported database is disposed whether the save succeeds, fails or is
                ' skipped.
                Using (LytNew)
                    ' Only status 0 leads to a save; any other status is echoed and the loop moves
                    ' on to the next layout.
                    If LytExp.EngineStatus = 0 Then
                        SupportPac.SupExtEditor.EchoString(SupportPac.SupExtEditor.ActEdt(), "DS> Saving [" & LytLst & "] ... ", False)
                        ' A failed save is reported for that layout alone and does not stop the
                        ' rest.
                        Try
                            LytNew.SaveAs(DwgNam, SupportPac.SupExtEditor.DwgVersEnum(DwgFmt.Text))
                            SupportPac.SupExtEditor.EchoString(SupportPac.SupExtEditor.ActEdt(), "DS> Saving [" & LytLst & "] ... Done.", True)
                        Catch ex As System.Exception
                            SupportPac.SupExtEditor.EchoString(SupportPac.SupExtEditor.ActEdt(), "DS> Saving [" & LytLst & "] ... " & ex.Message, True)
                        End Try
                        SupportPac.SupGenSystem.DoEvents()
                    Else
                        SupportPac.SupExtEditor.EchoString(SupportPac.SupExtEditor.ActEdt(), "DS> Layout [" & LytLst & "] " & LytExp.EngineStatus.ToString, True)
                    End If
                End Using
            Next
            SetSystemVariable("CTAB", DocCtb)
            Close()
        Else
            MsgBox("No Items Selected", vbExclamation, Me.Text)
        End If
    End Sub

	Private Sub FolSel_Click(sender As System.Object, e As System.EventArgs) Handles FolSel.Click
		Using dlg As New System.Windows.Forms.FolderBrowserDialog
			dlg.Description = "Select Folder"
			dlg.ShowNewFolderButton = False
			' The dialog opens at the typed folder only when that text passes IsValid.
			If SupportPac.SupExtStrings.IsValid(FolNam.Text) Then
				dlg.SelectedPath = FolNam.Text
			End If
			Select Case dlg.ShowDialog()
				Case Windows.Forms.DialogResult.OK
					FolNam.Text = dlg.SelectedPath
			End Select
		End Using
	End Sub

	Private Sub LyoAll_Click(sender As System.Object, e As System.EventArgs) Handles LyoAll.Click
        For Idx As Integer = 0 To LyoLst.Items.Count - 1
            LyoLst.SetSelected(Idx, True)
        Next
    End Sub

    Private Sub LyoNon_Click(sender As System.Object, e As System.EventArgs) Handles LyoNon.Click
        For Idx As Integer = 0 To LyoLst.Items.Count - 1
            LyoLst.SetSelected(Idx, False)
        Next
    End Sub

    ' *****************************************************************************

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saved under ObjKey, so Load can read it back on the next run.
        SupportPac.SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FolNam", FolNam.Text)
    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        Dim FolDef As String = System.IO.Path.GetTempPath
        ' A trailing backslash is removed because Accept adds its own, e.g. C:\Temp\ becomes
        ' C:\Temp.
        If FolDef.EndsWith("\") Then FolDef = FolDef.Substring(0, FolDef.Length - 1)
        FolNam.Text = SupportPac.SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FolNam", FolDef)


		' Only the AutoCAD product gets the version list; otherwise "Current" is the only format.
		If (SupportPac.SupExtEditor.ProductType(SupportPac.SupExtEditor.ActEdt()) = SupportPac.SupExtEditor.ProductEnum.AutoCAD) Then
			DwgFmt.Items.AddRange(SupportPac.SupExtEditor.DwgVersList.ToArray)
		End If
		DwgFmt.Items.Add("Current")
		DwgFmt.Text = "Current"

        Using tr As Transaction = SupportPac.SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dim lays As ObjectId = SupportPac.SupExtDatabase.ActDbs.LayoutDictionaryId
            Dim laym As DBDictionary = lays.GetObject(OpenMode.ForRead)
            For Each Dic As DictionaryEntry In laym
                Dim lay As Layout = tr.GetObject(CType(Dic.Value, ObjectId), OpenMode.ForRead)
                ' The name is upper-cased first, so Model space is skipped in any letter case.
                If (lay.LayoutName.ToUpper <> "MODEL") Then
                    RefDic.Add(lay.LayoutName, lay.ObjectId)
                    LyoLst.Items.Add(lay.LayoutName)
                End If
            Next Dic
            tr.Commit()
        End Using
    End Sub

	Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
		SupportPac.SupExtEditor.ShowHelp(SupportPac.SupExtEditor.ActEdt(), ObjKey)
	End Sub

 	''' <summary>
 	''' Serves as both the registry key and the help topic.
 	''' </summary>
 	Private ObjKey As String = "LyoSavFil"
	Private RefDic As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)
End Class
