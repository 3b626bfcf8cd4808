' A stand-in for the Outlook mail program, used through CreateObject since there is no COM here.
' Save writes the message as plain text to My Documents\Outbox; Display shows it in a window.
' Nothing is really sent.
Namespace Outlook

    Public Class MailItem
        Public Property [To] As String = ""
        Public Property Subject As String = ""
        Public Property Body As String = ""

        ''' <summary>Full path of the file written by the last Save, or "" before any.</summary>
        Public Property SavedPath As String = ""

        Private Function MessageText() As String
            Return "To: " & [To] & vbCrLf & "Subject: " & Subject & vbCrLf & vbCrLf & Body
        End Function

        Public Sub Save()
            Dim strFolder As String = System.IO.Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Outbox")
            System.IO.Directory.CreateDirectory(strFolder)
            Dim strPath As String = System.IO.Path.Combine(strFolder, Date.Now.ToString("yyyyMMdd-HHmmss-fff") & ".eml")
            System.IO.File.WriteAllText(strPath, MessageText())
            SavedPath = strPath
        End Sub

        Public Sub Display()
            Dim frm As New System.Windows.Forms.Form()
            Dim txt As New System.Windows.Forms.TextBox()
            txt.Multiline = True
            txt.ReadOnly = True
            txt.ScrollBars = System.Windows.Forms.ScrollBars.Both
            txt.Dock = System.Windows.Forms.DockStyle.Fill
            txt.Text = MessageText()
            frm.Controls.Add(txt)
            frm.ClientSize = New System.Drawing.Size(480, 320)
            frm.Text = "New Message - " & Subject
            frm.Show()
        End Sub
    End Class

End Namespace
