''' <summary>
''' Shows the report built by subGlobalErrorHandler. Send hands it to subOpenEmail; Close closes
''' the form.
''' </summary>
Public Class frmErrorReport

    Private Sub frmErrorReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = STRPRODUCTNAME & " - Error Report"
    End Sub

    Private Sub cmdSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        subOpenEmail(txtReport.Text)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
