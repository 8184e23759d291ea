''' <summary>
''' When the About box loads, it fills its caption and labels with the application's title, version
''' and company name from the assembly info.
''' </summary>
Public Class DlgAbout

    Private Sub DlgAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "About " & My.Application.Info.Title
        lblTitle.Text = My.Application.Info.Title
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString()
        lblCompany.Text = My.Application.Info.CompanyName
    End Sub

End Class
