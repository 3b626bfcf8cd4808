''' <summary>
''' Checks the Help menu: the About dialog's name and version labels, the message shown when there
''' is no help file, and the error report. A view file that cannot be loaded opens the error report,
''' and its Send button writes a mail file. Each check queues a dialog answer, clicks the menu item
''' and then confirms that the dialog came up.
''' </summary>
Public Class HelpTests
    Inherits Fixture

    <Test>
    Public Sub AboutShowsProductNameAndVersion()
        OpenMain()
        Dim shown As String = ""
        UI.Expect(Sub(f)
                      Dim about = CType(f, frmAbout)
                      shown = about.lblProductName.Text & " / " & about.lblVersion.Text
                      UI.Click(about, "OK")
                  End Sub)
        Main.AboutToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        ' The version label is "Version " followed by Application.ProductVersion.
        Assert.That(shown, [Is].EqualTo("OLAP Statistics and Reporting / Version " & Application.ProductVersion))
    End Sub

    <Test>
    Public Sub HelpWithoutHelpFileSaysItIsNotAvailable()
        OpenMain()
        Dim log As New List(Of String)
        ' The help command is expected to open exactly one message box, which is answered with OK.
        UI.Expect(UI.Message("OK", log))
        Main.HelpDocumentationToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        Assert.That(log, [Is].EqualTo({"Help is not available in this beta version!"}))
    End Sub

    ''' <summary>
    ''' A view file that is not XML makes OpenCustomReport report the error; Send hands the
    ''' report to the mail program (its stand-in saves the message in ~/Outbox).
    ''' </summary>
    <Test>
    Public Sub ReportedErrorShowsTheReportAndSendMailsIt()
        OpenMain()
        Dim bad = Path.Combine(Home, "broken.olapreport")
        File.WriteAllText(bad, "not a view")
        Dim outbox = Path.Combine(Home, "Outbox")
        ' The outbox is emptied first so that the Single call below finds only this test's
        ' message.
        If Directory.Exists(outbox) Then Directory.Delete(outbox, True)
        Dim build As String = "", report As String = ""
        ' The answers are used in order: the file dialog gets the broken path, and the error
        ' report it causes is read, sent and closed.
        UI.Expect(UI.ChooseFile(bad),
                  Sub(f)
                      Dim er = CType(f, frmErrorReport)
                      build = er.lblBuild.Text
                      report = er.txtReport.Text
                      UI.Click(er, "Send")
                      UI.Click(er, "Close")
                  End Sub)
        Main.LoadReportViewFromFileToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        Assert.That(build, [Is].EqualTo("Build " & Application.ProductVersion))
        Assert.That(report, Does.Contain("In Function: frmMain.OpenCustomReport"))
        Assert.That(report, Does.Contain("Exception Description: "))
        Assert.That(report, Does.Contain("OS:"))
        Dim mail = File.ReadAllText(Directory.GetFiles(outbox).Single())
        Assert.That(mail, Does.StartWith("To: errors@reports-support.example"))
        ' The report is compared with its trailing whitespace removed.
        Assert.That(mail, Does.Contain(report.TrimEnd()))
        ' Any leftover mail window is closed so that it cannot count as an open form in later
        ' tests; ToList copies the forms first because closing them changes OpenForms.
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Text.StartsWith("New Message")).ToList()
            f.Close()
        Next
    End Sub
End Class
