''' <summary>
''' When the form loads, it shows the application's title and version, read from the assembly
''' information through My.Application.
''' </summary>
Public Class frmAbout

  Public Sub New()
    MyBase.New()
    InitializeComponent()
  End Sub

  Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    lblTitle.Text = My.Application.Info.Title
    lblVersion.Text = "Version " & My.Application.Info.Version.ToString
  End Sub

End Class
