Imports System.Reflection

Public Class InqDotNet
    ''' <summary>
    ''' Key passed to ShowHelp for this dialog.
    ''' </summary>
    Private ObjKey As String = "InqDotNet"

    ''' <summary>
    ''' Initialization
    ''' </summary>
    ''' <param name="sender">not in use</param>
    ''' <param name="e">not in use</param>
    ''' <remarks></remarks>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim assembly As System.Reflection.Assembly
        Dim gblAsmNam As String
        Dim gblAsmFull As String
        Dim gblAsmVer As String

        Dim FullAsmInf As String
        Dim PosVer As Integer
        Dim LenVer As Integer

        ' use .NET reflection to get the list of loaded assemblies
        ' put a row into the DataGridView with assembly details for each one
        For Each assembly In AppDomain.CurrentDomain.GetAssemblies
            gblAsmNam = assembly.ManifestModule.Name
            gblAsmFull = assembly.ManifestModule.FullyQualifiedName
            FullAsmInf = assembly.FullName

            'get version from the full assembly info string
            PosVer = FullAsmInf.IndexOf("Version=")
            ' The version ends at the first comma after "Version=", which is where the next field
            ' begins.
            LenVer = FullAsmInf.IndexOf(",", PosVer)

            gblAsmVer = FullAsmInf.Substring(PosVer + 8, LenVer - PosVer - 8)

            ' The value order must match the grid columns: Name, Version, Location.
            Me.DisGrd.Rows.Add(gblAsmNam, gblAsmVer, gblAsmFull)

        Next
        'end of assembly loop

    End Sub

    Private Sub Help_Click(sender As System.Object, e As System.EventArgs) Handles Help.Click
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
