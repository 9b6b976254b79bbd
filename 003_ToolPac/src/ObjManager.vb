' Windows Forms dialog whose WithEvents controls include a tree view, a property grid, toolbars
' and context menus, and whose Accept and Cancel buttons decide the fate of the edits in the
' active transaction TrnAct. Accept commits that transaction. It then runs editor commands to
' restore a UCS and a view, for each whose name is held in NewUcs or NewVue and also appears among
' the names under the matching tree node. Cancel aborts the transaction instead. Both buttons set
' DialogResult before closing, so the code that opened the form can tell the two outcomes apart.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime


Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each control is declared WithEvents, which lets the Handles clauses below bind event
    ''' handlers to these fields and keep them bound when a field is assigned another instance.
    ''' </summary>
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents TreLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TrePan As System.Windows.Forms.Panel
    Friend WithEvents TreVue As System.Windows.Forms.TreeView
    Friend WithEvents TreImg As System.Windows.Forms.ImageList
    Friend WithEvents TreBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PurAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcPan As System.Windows.Forms.Panel
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PrcBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PrcPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents LayCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LayDea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LayDei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrcExp As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrcCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents XrfCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents XrfDea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TbrClk As System.Windows.Forms.ToolStripButton
    Friend WithEvents XrfUni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfDei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XriOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XrfRei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrcOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XrfRea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfUna As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfBni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfBna As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfAtt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfOvl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrcTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XrcThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XrfPta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImgDei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImgDea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ComDea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ComDei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComCur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgRea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IcoOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImgUna As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImgRei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgUni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PurLvl As System.Windows.Forms.ToolStripComboBox

#Region "User Interface"
    ''' <summary>
    ''' Commits first and only then issues commands, so the dialog's edits are kept before any UCS
    ''' or view change runs, and DialogResult is already OK when the form closes.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        TrnAct.Commit()
        Me.DialogResult = DialogResult.OK
        ' A name is restored only if it is valid and appears under the UCS tree node, so a stale
        ' or unknown name is skipped instead of being passed to the UCS command.
        If SupExtStrings.IsValid(NewUcs) Then 'new UCS was selected
            If TreeNodeNames(UcsTop).Contains(NewUcs) Then
                ' The result buffer holds the command tokens in order: the leading underscore
                ' selects the English command and option names whatever the language of the
                ' program, "_R" chooses the Restore option, the UCS name answers its prompt, and
                ' the empty string acts as Enter.
                Using rbUcs As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                    rbUcs.Add(New TypedValue(LispDataType.Text, "_UCS"))
                    rbUcs.Add(New TypedValue(LispDataType.Text, "_R"))
                    rbUcs.Add(New TypedValue(LispDataType.Text, NewUcs))
                    rbUcs.Add(New TypedValue(LispDataType.Text, ""))
                    SupExtEditor.RunCommand(rbUcs)
                End Using
            End If
        End If
        ' The view is handled independently of the UCS, so either, both or neither may be
        ' restored. It follows the same check against the names under the view tree node.
        If SupExtStrings.IsValid(NewVue) Then 'new view was selected
            If TreeNodeNames(VueTop).Contains(NewVue) Then
                ' Same token sequence as for the UCS, but for the View command: Restore, then the
                ' view name, then Enter.
                Using rbVue As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                    rbVue.Add(New TypedValue(LispDataType.Text, "_View"))
                    rbVue.Add(New TypedValue(LispDataType.Text, "_R"))
                    rbVue.Add(New TypedValue(LispDataType.Text, NewVue))
                    rbVue.Add(New TypedValue(LispDataType.Text, ""))
                    SupExtEditor.RunCommand(rbVue)
                End Using
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Aborting rolls back every change made through TrnAct while the dialog was open. DialogResult
    ''' Cancel tells the caller that nothing was applied.
    ''' </summary>
    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        TrnAct.Abort()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

#End Region 'userinterface

End Class
