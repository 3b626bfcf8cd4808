Imports Microsoft.Win32

''' <summary>
''' Checks that Exit writes the grid and chart layout files and stores export settings in the
''' registry, and that a new main window reads them back. Everything runs under a culture whose
''' decimal separator is a comma.
''' </summary>
Public Class SettingsTests
    Inherits Fixture

    ''' <summary>Exit writes the layout files and export settings; the next start reads them back.</summary>
    <Test>
    Public Sub ExitSavesLayoutAndExportSettingsForTheNextStart()
        ' A decimal comma must not split a font size.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            SaveAndReadBack()
        Finally
            ' The culture is restored even if an assertion fails, so later tests run under the
            ' original culture.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    Private Sub SaveAndReadBack()
        OpenMain()
        ' A size of 8.25 points has a fraction, so it is written with the culture's decimal comma.
        Dim font As New Font(FontFamily.GenericSerif, 8.25, FontStyle.Bold)
        With Main.TolapGrid1.OLAPExport.Options
            .Title = "Quarterly"
            .CellDataView.Font = font
        End With
        Main.TolapChart1.OLAPExport.Options.CellMemberView.ForeColor = Color.Red
        Main.TolapGrid1.ShowToolbox = False
        Main.ExitToolStripMenuItem.PerformClick()
        ' Pump lets the close and its saving finish before the files are checked.
        UI.Pump()

        Dim settings = Path.Combine(AppFolder, "Settings")
        Assert.That(File.Exists(Path.Combine(settings, "GridUISettings.uinterface")), [Is].True)
        Assert.That(File.Exists(Path.Combine(settings, "ChartUISettings.uinterface")), [Is].True)
        Assert.That(Registry.CurrentUser.OpenSubKey("Software\PeldeNor\OLAPStatisticsReporting\GridSettings").GetValue("Title"), [Is].EqualTo("Quarterly"))

        ' The first window was closed by Exit, so this opens a new one that has to load the saved
        ' settings.
        OpenMain()
        Assert.That(Main.TolapGrid1.OLAPExport.Options.Title, [Is].EqualTo("Quarterly"))
        Dim back = Main.TolapGrid1.OLAPExport.Options.CellDataView.Font
        Assert.That({back.Name, back.SizeInPoints, back.Style}, [Is].EqualTo({font.Name, font.SizeInPoints, font.Style}))
        ' ToArgb compares the colour value itself rather than the named Color.
        Assert.That(Main.TolapChart1.OLAPExport.Options.CellMemberView.ForeColor.ToArgb(), [Is].EqualTo(Color.Red.ToArgb()))
        Assert.That(Main.TolapGrid1.ShowToolbox, [Is].False)
    End Sub
End Class
