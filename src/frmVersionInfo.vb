Public Class frmVersionInfo
    Private Sub frmVersionInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With New ApplicationServices.AssemblyInfo(Reflection.Assembly.GetExecutingAssembly())
            lblTitle.Text = .Title
            lblVersion.Text = "バージョン " & .Version.ToString
            lblCopyright.Text = .Copyright
        End With
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
