''' <summary>
''' Plain about box: product name, version and an OK button.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "About " & STRPRODUCTNAME
        lblProductName.Text = STRPRODUCTNAME
        lblVersion.Text = "Version " & fncAppVersion()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
End Class
