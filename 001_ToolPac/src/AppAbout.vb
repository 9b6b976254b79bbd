''' <summary>
''' About box that fills its caption and labels from the running assembly's metadata on load, and
''' closes when Accept is clicked.
''' </summary>
Public NotInheritable Class AppAbout

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ProductAndOrTitleName As String
        ' When the title fails IsValid, the assembly name without any extension is used instead,
        ' so the caption always reads "About <name>".
        If My.Application.Info.Title.IsValid Then
            ProductAndOrTitleName = My.Application.Info.Title
        Else
            ProductAndOrTitleName = IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", ProductAndOrTitleName)
        Me.PrdNam.Text = My.Application.Info.ProductName
        ' Upper-cases the assembly name and appends .dll, so app becomes APP.dll.
        Me.AsmNam.Text = My.Application.Info.AssemblyName.ToUpper + ".dll"
        Me.PrdVer.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.CpyNot.Text = My.Application.Info.Copyright
        Me.ComNam.Text = My.Application.Info.CompanyName
    End Sub

    Private Sub ModLic_Click(sender As Object, e As EventArgs)
    End Sub
End Class
