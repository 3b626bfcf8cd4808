''' <summary>
''' Checks start-up and the main window: the startup path asks the expired-beta question and ends
''' when it is answered No. A window opened directly shows the expected menus, toolbar items and
''' tabs, and Exit disposes of it.
''' </summary>
Public Class StartTests
    Inherits Fixture

    <Test>
    Public Sub StartShowsTheExpiredBetaQuestionAndEnds()
        Dim log As New List(Of String)
        UI.Expect(UI.Message("No", log))
        ' Runs the application's own startup with an empty argument list, so the expiry question
        ' appears before any main window.
        OLAPStatisticsAndReporting.My.MyProject.Application.Run(New String() {})
        UI.AssertAnswered()
        Assert.That(log(0), Does.Contain("beta release and has already expired"))
        ' Answering No must leave no main window open.
        Assert.That(Application.OpenForms.OfType(Of frmMain)().Any(), [Is].False)
    End Sub

    <Test>
    Public Sub MainWindowOpensWithMenusToolbarAndTabsAndExitCloses()
        OpenMain()
        Assert.That(Main.Text, [Is].EqualTo("OLAP Statistics and Reporting"))
        Assert.That(Main.MenuStrip1.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text.Replace("&", "")),
                    [Is].EqualTo({"Options", "Views", "Help"}))
        ' Fourteen entries under Options and eight toolbar items are expected.
        Assert.That(Main.OptionsToolStripMenuItem.DropDownItems.Count, [Is].EqualTo(14))
        Assert.That(Main.tsOLAP.Items.Count, [Is].EqualTo(8))
        Assert.That(Main.tcOLAP.TabPages(0).Text & "," & Main.tcOLAP.TabPages(1).Text, [Is].EqualTo("Grid,Chart"))
        Main.ExitToolStripMenuItem.PerformClick()
        UI.Pump()
        ' Pump lets Exit finish, after which the window must be disposed.
        Assert.That(Main.IsDisposed, [Is].True)
    End Sub
End Class
