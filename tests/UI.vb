Imports System.Reflection

''' <summary>
''' Answers the modal dialogs that the code under test opens, as a user would: a timer finds the
''' topmost modal form and hands it to the next expected answer. A dialog that no answer expects
''' is recorded and cancelled, so a test fails instead of hanging.
''' </summary>
Friend Module UI
    Private ReadOnly Pending As New Queue(Of Action(Of Form))
    Friend ReadOnly Unexpected As New List(Of String)
    Private WithEvents Ticker As New Timer With {.Interval = 50}

    Friend Sub Expect(ParamArray answers() As Action(Of Form))
        For Each a In answers
            Pending.Enqueue(a)
        Next
        Ticker.Start()
    End Sub

    ''' <summary>Fails unless every expected dialog came up; clears what is left.</summary>
    Friend Sub AssertAnswered()
        Dim left As Integer = Pending.Count
        Pending.Clear()
        Assert.That(Unexpected, [Is].Empty, "unexpected dialogs")
        Assert.That(left, [Is].EqualTo(0), "expected dialogs that never came up")
    End Sub

    Friend Sub Reset()
        Pending.Clear()
        Unexpected.Clear()
        Ticker.Start()
    End Sub

    Private ReadOnly Answering As New HashSet(Of Form)

    ''' <summary>
    ''' The answer runs as a posted message, not inside the tick, so that a dialog it opens in turn
    ''' is answered by later ticks.
    ''' </summary>
    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        Dim top As Form = Nothing
        For Each f As Form In Application.OpenForms
            If f.Visible AndAlso f.Modal Then top = f
        Next
        If top Is Nothing OrElse Answering.Contains(top) Then Return
        If Pending.Count = 0 Then
            Unexpected.Add(top.Text & ": " & Describe(top))
            top.DialogResult = DialogResult.Cancel
            top.Hide()
            Return
        End If
        Dim answer = Pending.Dequeue()
        Answering.Add(top)
        top.BeginInvoke(New Action(Sub()
                                       Try
                                           answer(top)
                                       Catch ex As Exception
                                           Unexpected.Add("answer failed on " & top.Text & ": " & ex.ToString())
                                           top.Hide()
                                       End Try
                                       Answering.Remove(top)
                                   End Sub))
    End Sub

    ''' <summary>The text of a message box, or the texts of a form's controls.</summary>
    Friend Function Describe(f As Form) As String
        Dim fld = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fld IsNot Nothing Then Return CStr(fld.GetValue(f))
        Return String.Join(" | ", AllControls(f).Select(Function(c) c.Text))
    End Function

    Friend Function AllControls(parent As Control) As IEnumerable(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function

    Friend Sub Click(f As Form, buttonText As String)
        Dim b = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = buttonText)
        If b Is Nothing Then Throw New InvalidOperationException("no button " & buttonText & " on " & f.Text)
        b.PerformClick()
    End Sub

    ''' <summary>Answers a message box with the given button, keeping its text in the log.</summary>
    Friend Function Message(buttonText As String, Optional log As List(Of String) = Nothing) As Action(Of Form)
        Return Sub(f)
                   If log IsNot Nothing Then log.Add(Describe(f))
                   Click(f, buttonText)
               End Sub
    End Function

    ''' <summary>Types a path into a file dialog's file name box and presses Open or Save.</summary>
    Friend Function ChooseFile(path As String) As Action(Of Form)
        Return Sub(f)
                   Dim box = AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList)
                   box.Text = path
                   Dim b = AllControls(f).OfType(Of Button)().First(Function(x) x.Text = "Open" OrElse x.Text = "Save")
                   b.PerformClick()
               End Sub
    End Function

    Friend Sub Pump()
        For i = 1 To 5
            Application.DoEvents()
        Next
    End Sub
End Module
