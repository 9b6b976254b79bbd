Imports System.Reflection
''' <summary>
''' On load, fills the grid with the file name, version and path of each assembly loaded in the
''' application domain; Help opens help under ObjKey.
''' </summary>
Public Class InqDotNet
  Private ObjKey As String = "InqDotNet"
  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    For Each AsmLod As System.Reflection.Assembly In System.AppDomain.CurrentDomain.GetAssemblies()
      Dim FilNam As String = AsmLod.ManifestModule.Name
      Dim AsmPth As String = AsmLod.ManifestModule.FullyQualifiedName
      Dim AsmNam As String = AsmLod.FullName
      Dim VerInd As Integer = AsmNam.IndexOf("Version=")
      Dim ComInd As Integer = AsmNam.IndexOf(",", VerInd)
      Dim AsmVer As String = AsmNam.Substring(VerInd + 8, ComInd - VerInd - 8)
      ' Cell order must follow the Name, Version, Location columns.
      DisGrd.Rows.Add(New Object() {FilNam, AsmVer, AsmPth})
    Next
  End Sub
  Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
    ShowHelp(ActEdt(), ObjKey)
  End Sub
End Class
