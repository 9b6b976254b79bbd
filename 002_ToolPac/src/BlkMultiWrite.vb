''' <summary>
''' Form that lists the active drawing's named block definitions in a checked list and lets the user
''' choose a folder. On load, the folder box is restored from the registry under ObjKey, falling
''' back to the drawing's folder (DWGPREFIX), and the block list is filled from the block table. The
''' folder text is saved back to the registry when the form closes. The Accept button's click
''' handler is attached in the constructor.
''' </summary>
Public Class BlkMultiWrite
    ''' <summary>
    ''' Serves as both the registry subkey for saved settings and the help topic name.
    ''' </summary>
    Dim ObjKey As String = "BlkMulWrt" ' Registry Key
    '
    Public Sub New()
        InitializeComponent()
        ' Attached only after InitializeComponent, because the Accept control exists only once
        ' that call has run.
        AddHandler Accept.Click, AddressOf Accept_Click
    End Sub
    '
    Private Sub FolSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FolSel.Click
        Using myFoldBrow As New FolderBrowserDialog()
            With myFoldBrow
                .Description = "Select Folder"
                .ShowNewFolderButton = False
                ' Presets the dialog only when the current text passes IsValid; otherwise the
                ' dialog opens at its own default path.
                If SupExtStrings.IsValid(FolNam.Text) Then .SelectedPath = FolNam.Text
                ' Show the FolderBrowser dialog.
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then FolNam.Text = .SelectedPath
            End With
        End Using
    End Sub
    '
    Private Sub MainForm_FormClosing(ByVal sender As Object,
       ByVal e As FormClosingEventArgs) _
       Handles Me.FormClosing
        ' Save Form Settings
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FolNam", FolNam.Text)
    End Sub
    '
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) _
       Handles Me.Load
        ' Initialize Form
        Dim ChrDef As String = CStr(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX"))
        ' Retrieve Form Settings
        FolNam.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FolNam", ChrDef))
        '
        Dim db As Teigha.DatabaseServices.Database =
            IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        '
        Using tr As Teigha.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            ' Both the table and each record are opened read-only, so listing the blocks never
            ' changes the drawing.
            Using blockTable As Teigha.DatabaseServices.BlockTable = db.BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)
                For Each blockId As Teigha.DatabaseServices.ObjectId In blockTable
                    Dim btr As Teigha.DatabaseServices.BlockTableRecord =
                    tr.GetObject(blockId, Teigha.DatabaseServices.OpenMode.ForRead)
                    ' Skips xref-dependent blocks, layout blocks such as model and paper space,
                    ' and anonymous blocks whose names begin with "*", such as "*U2".
                    If Not btr.IsDependent AndAlso Not btr.IsLayout AndAlso Not btr.Name.StartsWith("*") Then
                        ' Lets uses the name of what we find.
                        ObjLst.Items.Add(btr.Name)
                    End If
                Next
            End Using
        End Using
        '
    End Sub
    '
    Private Sub SelAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelAll.Click
        ' Changes only the check state; the list items stay as loaded.
        For Idx As Integer = 0 To ObjLst.Items.Count - 1
            ObjLst.SetItemChecked(Idx, True)
        Next : End Sub
    '
    Private Sub SelNon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelNon.Click
        For Idx As Integer = 0 To ObjLst.Items.Count - 1
            ObjLst.SetItemChecked(Idx, False)
        Next : End Sub
    '
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        ' Uses ObjKey as the help topic, the same key used for the registry settings.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    '
End Class
