' Declares one part of a Windows Forms form marked as designer-generated: its toolstrip buttons,
' grid with two text columns, toolstrip and table layout panel, plus private counters and
' replace-tracking state. Every control field is declared WithEvents, so methods of the class can
' bind to their events with Handles clauses.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BlocksCntTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents BlocksCntExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents BlocksCntWrd As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' The grid's two text-box column fields are BlkCntNam and BlkCntTot.
    ''' </summary>
    Friend WithEvents BlocksCntGrd As System.Windows.Forms.DataGridView
    Friend WithEvents BlkCntNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BlkCntTot As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RedBar As System.Windows.Forms.ToolStrip
    Friend WithEvents RedNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents RedAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RedIns As System.Windows.Forms.ToolStripButton
    Friend WithEvents BotLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RedWid As System.Windows.Forms.ToolStripButton
    Friend WithEvents RedPos As System.Windows.Forms.ToolStripButton

#Region "Declarations"

    Private FilCtr As Integer                                                   ' Processing drawing file counter
    Private FilTot As Integer                                                   ' Processing drawing file total

    ''' <summary>
    ''' Integer fields start at zero until assigned, so ReplaceLast and both file counters read 0
    ''' before any processing runs.
    ''' </summary>
    Private ReplaceLast As Integer
    Private ReplaceTemp As DwgProcess.RepRec

#End Region

End Class
