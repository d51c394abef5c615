''' <summary>
''' An About box whose version label shows the running application's product version.
''' </summary>
Public Class FormAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub FormAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        labelVersion.Text = "Version " & Application.ProductVersion
    End Sub
End Class
