''' <summary>
''' Collects a report name: Save stores the text box value in strReportName and hides the form only
''' when it is non-empty, while Cancel clears it, so an empty name means cancelled.
''' </summary>
Public Class frmReportName
    Public strReportName As String = ""

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        strReportName = ""
        Me.Hide()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        strReportName = txtReport.Text
        If strReportName = "" Then
            MsgBox("Please enter a valid name", MsgBoxStyle.Information, STRPRODUCTNAME)
        Else
            Me.Hide()
        End If

    End Sub
End Class
