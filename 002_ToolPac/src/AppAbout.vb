' About dialog that, on load, fills its caption and labels from the running application's assembly
' information and closes when Accept is clicked.
Imports System.Reflection
Imports System.Windows.Forms.Label

Public NotInheritable Class AppAbout

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click

        Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' The caption uses the application title when SupExtStrings.IsValid accepts it; otherwise
        ' it falls back to the assembly name without any extension.
        Text = String.Format("About {0}", If(SupExtStrings.IsValid(My.Application.Info.Title), My.Application.Info.Title, System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)))
        PrdNam.Text = My.Application.Info.ProductName
        ' The name is upper-cased and ".dll" is appended whatever the assembly's real file type,
        ' so "abc" shows as "ABC.dll".
        AsmNam.Text = My.Application.Info.AssemblyName.ToUpper() & ".dll"
        PrdVer.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        CpyNot.Text = My.Application.Info.Copyright
        ComNam.Text = My.Application.Info.CompanyName

    End Sub

    Private Sub ModLic_Click(sender As Object, e As EventArgs)

    End Sub
End Class
