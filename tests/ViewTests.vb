Imports System.Xml

''' <summary>
''' Tests for saving, listing, opening, removing and loading OLAP view files through the main form's
''' menus and toolbar buttons, then checking the written XML and what the grid and chart show. Each
''' test builds its state with Fixture helpers such as MainWithCube, MakeDatabase, WriteSchema,
''' WriteView and OpenMain. It registers the expected dialog answers with UI.Expect before clicking,
''' and afterwards UI.AssertAnswered checks them. ViewSchema flattens a saved file so that one
''' string comparison covers its layout, and Typed answers the view name dialog.
''' </summary>
Public Class ViewTests
    Inherits Fixture

    ''' <summary>
    ''' Flattens a view file into "root child=grandchild:text,..." with the children separated by
    ''' spaces; for example, a root OSAVIEW with a VIEWSCHEMA child holding DB and Table gives
    ''' "OSAVIEW VIEWSCHEMA=DB:...,Table:Orders". Only two levels are walked, so anything deeper
    ''' collapses into InnerText.
    ''' </summary>
    Private Shared Function ViewSchema(file As String) As String
        Dim doc As New XmlDocument
        doc.Load(file)
        Dim parts = doc.DocumentElement.ChildNodes.Cast(Of XmlNode)().Select(Function(n) n.Name & "=" &
            String.Join(",", n.ChildNodes.Cast(Of XmlNode)().Select(Function(c) c.Name & ":" & c.InnerText)))
        Return doc.DocumentElement.Name & " " & String.Join(" ", parts)
    End Function

    ''' <summary>
    ''' Builds a dialog answer that types the name into the frmReportName text box and clicks Save;
    ''' the cast throws if any other form is shown.
    ''' </summary>
    Private Shared Function Typed(name As String) As Action(Of Form)
        Return Sub(f)
                   CType(f, frmReportName).txtReport.Text = name
                   UI.Click(f, "Save")
               End Sub
    End Function

    <Test>
    Public Sub SaveViewAsksANameAndWritesTheLayout()
        MainWithCube()
        RegionByAmount(Main.TolapGrid1)
        Dim log As New List(Of String)
        ' The answers are used in order: Save is clicked with no name, the resulting message is
        ' acknowledged with OK and logged, and Typed then saves under "regions".
        UI.Expect(Sub(f) UI.Click(f, "Save"), UI.Message("OK", log), Typed("regions"))
        Main.SaveOLAPViewToolStripMenuItem.PerformClick()
        ' The second save, from the toolbar, is cancelled, so the folder check below must still
        ' find just the one file.
        UI.Expect(Sub(f) UI.Click(f, "Cancel"))
        Main.tsSaveView.PerformClick()
        UI.AssertAnswered()
        Assert.That(log, [Is].EqualTo({"Please enter a valid name"}))
        Assert.That(Directory.GetFiles(ViewsFolder).Select(Function(f) Path.GetFileName(f)), [Is].EqualTo({"regions.olapreport"}))
        ' The measure position is read back from the grid rather than written as a constant, so
        ' the expected text follows whatever the layout assigned.
        Dim mp = CInt(Main.TolapGrid1.AxesLayout.MeasurePosition)
        ' Each field entry has the form DisplayName;IsColumnField;IndexNumber;MeasurePosition, as
        ' shown in ViewFieldTextRoundTrips: Region is a row field (0) and Amount a column field
        ' (1), and Source:0 comes from a grid save.
        Assert.That(ViewSchema(Path.Combine(ViewsFolder, "regions.olapreport")), [Is].EqualTo(
            "OSAVIEW VIEWSCHEMA=DB:" & DBPath & ",Table:Orders,Source:0 DIMENSIONS=DIMENSION:Region;0;0;0" &
            " MEASURES=MEASURE:Amount;0;1;" & mp))
    End Sub

    <Test>
    Public Sub SaveViewAsWritesTheChosenFile()
        MainWithCube()
        RegionByAmount(Main.TolapGrid1)
        Dim file = Path.Combine(Home, "exported.olapreport")
        UI.Expect(UI.ChooseFile(file))
        Main.SaveOLAPViewAsToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        ' Only the prefix is compared, so Region's measure position and the measures section are
        ' left unchecked.
        Assert.That(ViewSchema(file), Does.StartWith("OSAVIEW VIEWSCHEMA=DB:" & DBPath & ",Table:Orders,Source:0 DIMENSIONS=DIMENSION:Region;0;0;"))
        ' Save As writes only the chosen path and must not create the views folder as a side
        ' effect.
        Assert.That(Directory.Exists(ViewsFolder), [Is].False)
    End Sub

    <Test>
    Public Sub OpenViewListsTheViewsAndLoadsItsCubeAndLayout()
        MakeDatabase()
        WriteSchema(AmountLine, RegionLine, DateLine)
        WriteView(Path.Combine(ViewsFolder, "regions.olapreport"), DBPath, "Orders", "0", "Region;0;0;1", "Amount;0;1;1")
        OpenMain()
        Dim listed As String = ""
        UI.Expect(Sub(f)
                      Dim v = CType(f, frmViews)
                      ' Records each listed row as its text and first sub-item before selecting
                      ' the first row and loading it.
                      listed = String.Join(",", v.lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text))
                      v.lv.Items(0).Selected = True
                      UI.Click(v, "Load")
                  End Sub)
        Main.tsOpenView.PerformClick()
        UI.AssertAnswered()
        Assert.That(listed, [Is].EqualTo("regions|sales.Orders"))
        ' 37 and 13 are the Amount totals per region in the data built by MakeDatabase.
        Assert.That(Shown(Main.TolapGrid1), [Is].EqualTo({"Region;Amount", "North;37", "South;13"}))
        ' Grid and chart keep transposed layouts: grid rows are chart columns.
        Assert.That(Main.TolapChart1.AxesLayout.ColumnAxis.Select(Function(h) h.DisplayName), [Is].EqualTo({"Region"}))
        Assert.That(Main.TolapChart1.Measures.FindByDisplayName("Amount").Visible, [Is].True)
    End Sub

    <Test>
    Public Sub RemoveViewDeletesTheFileOnYes()
        ' Only the view file is written here, with no database or schema, and that is enough for
        ' the view to be listed and deleted.
        Dim view = WriteView(Path.Combine(ViewsFolder, "regions.olapreport"), DBPath, "Orders", "0", "Region;0;0;1", "Amount;0;1;1")
        OpenMain()
        Dim left As Integer = -1
        Dim log As New List(Of String)
        UI.Expect(Sub(f)
                      Dim v = CType(f, frmViews)
                      v.lv.Items(0).Selected = True
                      UI.Click(v, "Remove")
                      ' The count is read after the Yes confirmation, so 0 shows that the entry
                      ' left the list as well as the disk.
                      left = v.lv.Items.Count
                      UI.Click(v, "Cancel")
                  End Sub, UI.Message("Yes", log))
        Main.OpenOLAPViewToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        Assert.That(log(0), Does.Contain("Are you sure you want to delete the view file"))
        Assert.That(File.Exists(view), [Is].False)
        Assert.That(left, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub LoadViewFromFileOpensAViewAnywhere()
        MakeDatabase()
        WriteSchema(AmountLine, RegionLine)
        ' The file sits in a subfolder of Home, outside the views folder, and still loads.
        Dim view = WriteView(Path.Combine(Home, "elsewhere", "regions.olapreport"), DBPath, "Orders", "0", "Region;0;0;1", "Amount;0;1;1")
        OpenMain()
        UI.Expect(UI.ChooseFile(view))
        Main.LoadReportViewFromFileToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        Assert.That(Shown(Main.TolapGrid1), [Is].EqualTo({"Region;Amount", "North;37", "South;13"}))
    End Sub

    ''' <summary>
    ''' A view of another database asks first and reloads that cube on OK; with its schema file
    ''' gone it says so and changes nothing.
    ''' </summary>
    <Test>
    Public Sub ViewOfAnotherCubeAsksAndNeedsItsSchema()
        MainWithCube()
        Dim otherDB = Path.Combine(DataFolder, "other.mdb")
        ' The copy keeps only order 1, so a later North;10 proves that the grid reads the other
        ' database and not the current one.
        File.Copy(DBFile, otherDB)
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & otherDB)
            c.Open()
            Call New Mono.Data.Sqlite.SqliteCommand("DELETE FROM Orders WHERE OrderID > 1", c).ExecuteNonQuery()
        End Using
        ' Paths stored in schemas and views use backslashes; the schema is looked up in AppFolder
        ' as the encoded database path plus "_Orders.olapschema".
        Dim otherPath = otherDB.Replace("/", "\")
        File.WriteAllText(Path.Combine(AppFolder, modGlobal.EncodeFolderPath(otherPath) & "_Orders.olapschema"),
                          SchemaText(AmountLine, RegionLine).Replace(DBPath, otherPath), System.Text.Encoding.Unicode)
        Dim view = WriteView(Path.Combine(Home, "other.olapreport"), otherPath, "Orders", "0", "Region;0;0;1", "Amount;0;1;1")
        Dim log As New List(Of String)
        UI.Expect(UI.ChooseFile(view), UI.Message("OK", log))
        Main.LoadReportViewFromFileToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        Assert.That(log(0), Does.Contain("not related to the current cube data"))
        Assert.That(Shown(Main.TolapGrid1), [Is].EqualTo({"Region;Amount", "North;10"}))

        ' Loading this view raises two messages: log(1) comes from the unrelated-cube prompt
        ' again, and log(2) reports the missing schema, while the grid keeps the other database's
        ' North;10.
        Dim lost = WriteView(Path.Combine(Home, "lost.olapreport"), "\nowhere\lost.mdb", "Orders", "0", "Region;0;0;1", "Amount;0;1;1")
        UI.Expect(UI.ChooseFile(lost), UI.Message("OK", log), UI.Message("OK", log))
        Main.LoadReportViewFromFileToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        Assert.That(log(2), [Is].EqualTo("The OLAP Schema file for this view does not exist!"))
        Assert.That(Shown(Main.TolapGrid1), [Is].EqualTo({"Region;Amount", "North;10"}))
    End Sub

    ''' <summary>A view saved from the chart (Source -1) comes back with the areas swapped in the grid.</summary>
    <Test>
    Public Sub ChartViewSwapsAreasInTheGrid()
        MakeDatabase()
        WriteSchema(AmountLine, RegionLine)
        ' Source -1, together with Region's -1 column flag, marks a view saved from the chart;
        ' Region must come back on the grid's rows and the chart's columns.
        Dim view = WriteView(Path.Combine(Home, "chart.olapreport"), DBPath, "Orders", "-1", "Region;-1;0;1", "Amount;0;1;1")
        OpenMain()
        UI.Expect(UI.ChooseFile(view))
        Main.LoadReportViewFromFileToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        Assert.That(Main.TolapGrid1.AxesLayout.RowAxis.Select(Function(h) h.DisplayName), [Is].EqualTo({"Region"}))
        Assert.That(Main.TolapChart1.AxesLayout.ColumnAxis.Select(Function(h) h.DisplayName), [Is].EqualTo({"Region"}))
    End Sub

    <Test>
    Public Sub ViewFieldTextRoundTrips()
        Dim f As New cViewField With {.DisplayName = "Year - OrderDate", .IsColumnField = True, .IndexNumber = 2, .MeasurePosition = 1}
        ' The four fields are joined with semicolons, with the Boolean written as 1.
        Assert.That(f.ToText(), [Is].EqualTo("Year - OrderDate;1;2;1"))
        Dim back As New cViewField
        back.FromText(f.ToText())
        Assert.That({back.DisplayName, back.IsColumnField, back.IndexNumber, back.MeasurePosition}, [Is].EqualTo({"Year - OrderDate", True, 2, 1}))
    End Sub

    <Test>
    Public Sub EmptyClearsBothLayoutsAndKeepsTheCube()
        MainWithCube()
        RegionByAmount(Main.TolapGrid1)
        RegionByAmount(Main.TolapChart1)
        Main.EmptyChartGridToolStripMenuItem.PerformClick()
        ' Both controls must end with no axis fields and no visible measure, while the cube itself
        ' stays active.
        For Each c As TCustomOLAPControl In {Main.TolapGrid1, Main.TolapChart1}
            Assert.That(c.AxesLayout.RowAxis.Count + c.AxesLayout.ColumnAxis.Count, [Is].EqualTo(0))
            Assert.That(c.Measures.Cast(Of TMeasure)().Any(Function(m) m.Visible), [Is].False)
        Next
        Assert.That(Main.TolapCube1.Active, [Is].True)
        RegionByAmount(Main.TolapGrid1)
        ' The toolbar reset button must clear the grid in the same way.
        Main.tsResetChartGrid.PerformClick()
        Assert.That(Main.TolapGrid1.AxesLayout.RowAxis.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub SynchronizeCopiesTheGridLayoutToTheChart()
        MainWithCube()
        RegionByAmount(Main.TolapGrid1)
        Main.SynchronizeChartGridToolStripMenuItem.PerformClick()
        Assert.That(Main.tcOLAP.SelectedIndex, [Is].EqualTo(1))
        ' The chart shows the grid's layout transposed: each region becomes a "Region | Amount"
        ' column header, and the totals form the single data row.
        Assert.That(Shown(Main.TolapChart1), [Is].EqualTo({"North | Amount;South | Amount", "37;13"}))
    End Sub

    <Test>
    Public Sub CloseCubeUnloadsAndClearsTheLayouts()
        MainWithCube()
        RegionByAmount(Main.TolapGrid1)
        Main.CloseCubeToolStripMenuItem.PerformClick()
        Assert.That(Main.TolapCube1.Active, [Is].False)
        ' Dimension and measure counts are summed, so both must be zero; Shown gives one empty
        ' string for an empty grid.
        Assert.That(Main.TolapGrid1.Dimensions.Count + Main.TolapChart1.Measures.Count, [Is].EqualTo(0))
        Assert.That(Shown(Main.TolapGrid1), [Is].EqualTo({""}))
    End Sub
End Class
