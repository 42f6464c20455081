Public Class AboutDlgForm

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("https://www.melsaria.com")
    End Sub

    Private Sub AboutOK_Click(sender As Object, e As EventArgs) Handles AboutOK.Click
        Me.Close()
    End Sub

    Private Sub AboutDlgForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LabelCopyright.Text = My.Application.Info.Copyright
    End Sub
End Class
