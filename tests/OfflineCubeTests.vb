''' <summary>
''' Checks saving the open cube as an offline file, compressed or not, and loading it back. The
''' first test shows that a cancelled overwrite keeps the old file and that saving without a cube
''' opens no dialog. The second shows that the loaded offline cube works and that a view saved from
''' it reopens it by its file path.
''' </summary>
Public Class OfflineCubeTests
    Inherits Fixture

    <Test>
    Public Sub SaveOfflineCubeCompressedOrNotAndOnlyWithACube()
        MainWithCube()
        Dim packed = Path.Combine(Home, "packed.offlinecube"), plain = Path.Combine(Home, "plain.offlinecube")
        UI.Expect(UI.ChooseFile(packed))
        Main.GenerateOfflineCubeToolStripMenuItem.PerformClick()
        UI.Expect(UI.ChooseFile(plain))
        Main.SaveCubeUncompressedToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        ' The compressed file must start with the two given bytes, while the uncompressed file
        ' stays plain text that holds member and measure names.
        Assert.That(File.ReadAllBytes(packed).Take(2), [Is].EqualTo({&H1F, &H8B}))
        Assert.That(File.ReadAllText(plain), Does.Contain("North").And.Contain("Amount"))
        ' Cancel on the next save leaves the earlier file alone.
        File.WriteAllText(plain, "kept")
        ' With the file already there, the save shows a message box; Cancel must leave the old
        ' contents alone.
        UI.Expect(UI.Message("Cancel"))
        Main.SaveCubeUncompressedToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        Assert.That(File.ReadAllText(plain), [Is].EqualTo("kept"))

        Main.CloseCubeToolStripMenuItem.PerformClick()
        File.Delete(packed)
        Main.GenerateOfflineCubeToolStripMenuItem.PerformClick()
        ' With no cube open, the command must open no dialog; Pump gives one time to show, and it
        ' would then be recorded as unexpected.
        UI.Pump()
        UI.AssertAnswered()
        Assert.That(File.Exists(packed), [Is].False)
    End Sub

    <Test>
    Public Sub LoadedOfflineCubeWorksAndItsViewsOpenIt()
        MainWithCube()
        Dim cube = Path.Combine(Home, "sales.offlinecube")
        UI.Expect(UI.ChooseFile(cube))
        Main.GenerateOfflineCubeToolStripMenuItem.PerformClick()
        Main.CloseCubeToolStripMenuItem.PerformClick()
        UI.Expect(UI.ChooseFile(cube))
        Main.LoadOfflineCubeToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        Assert.That(Main.TolapCube1.Active, [Is].True)
        RegionByAmount(Main.TolapGrid1)
        Assert.That(Shown(Main.TolapGrid1), [Is].EqualTo({"Region;Amount", "North;37", "South;13"}))

        UI.Expect(Sub(f)
                      ' The name typed here becomes the view file name offline.olapreport in
                      ' ViewsFolder.
                      CType(f, frmReportName).txtReport.Text = "offline"
                      UI.Click(f, "Save")
                  End Sub)
        Main.SaveOLAPViewToolStripMenuItem.PerformClick()
        Dim view = Path.Combine(ViewsFolder, "offline.olapreport")
        ' The view stores the offline cube's path as its DB.
        Assert.That(File.ReadAllText(view), Does.Contain("<DB>" & cube & "</DB>"))
        Main.CloseCubeToolStripMenuItem.PerformClick()
        UI.Expect(UI.ChooseFile(view))
        Main.LoadReportViewFromFileToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        ' Opening the view after the cube is closed must load the offline cube again and bring
        ' back the same layout.
        Assert.That(Shown(Main.TolapGrid1), [Is].EqualTo({"Region;Amount", "North;37", "South;13"}))
    End Sub
End Class
