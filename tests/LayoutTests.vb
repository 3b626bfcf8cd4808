''' <summary>
''' Checks that layout commands in the structure tree fill the grid with aggregated values, as read
''' back through Shown. The first test moves Region between rows and columns. The second loads a
''' schema whose measures use each aggregate function and groups them by date parts.
''' </summary>
Public Class LayoutTests
    Inherits Fixture

    <Test>
    Public Sub StructureTreeLaysOutTheGridWithAggregatedValues()
        MainWithCube()
        Dim grid = Main.TolapGrid1
        RegionByAmount(grid)
        Tree(grid, "Measures", "Count", "Show Measure")
        ' North: 10 + 20 + 7 in three orders; South: 5 + 8 in two.
        Assert.That(Shown(grid), [Is].EqualTo({"Region;Count;Amount", "North;3;37", "South;2;13"}))
        ' Hiding Count and moving Region from rows to columns leaves one data row under combined
        ' member and measure headers.
        Tree(grid, "Measures", "Count", "Hide Measure")
        Tree(grid, "Available Fields", "Region", "Remove from Layout")
        Tree(grid, "Available Fields", "Region", "Add to Columns")
        Assert.That(Shown(grid), [Is].EqualTo({"North | Amount;South | Amount", "37;13"}))
    End Sub

    ''' <summary>Each function name of a schema field gives its aggregate; dates group by their part.</summary>
    <Test>
    Public Sub SchemaFunctionsAggregateByDatePart()
        MakeDatabase()
        ' The extra lines reuse the Amount and CustID columns under new names, with the function
        ' given in the seventh field.
        WriteSchema(AmountLine, DateLine, "Amount;Avg;Orders;Number;;0;Average;Orders", "Amount;Least;Orders;Number;;0;Min;Orders",
                    "Amount;Most;Orders;Number;;0;Max;Orders", "Amount;Mid;Orders;Number;;0;Median;Orders",
                    "CustID;Buyers;Orders;Number;;0;Distinct Count;Orders", "Amount;Many;Orders;Number;;0;Count;Orders")
        OpenMain()
        UI.Expect(Sub(f)
                      CType(f, frmFavorites).lv.Items(0).Selected = True
                      UI.Click(f, "Load Cube")
                  End Sub)
        Main.LoadFromFavoritesToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        Dim grid = Main.TolapGrid1
        Tree(grid, "OrderDate", "Year - OrderDate", "Add to Rows")
        For Each m In {"Amount", "Avg", "Least", "Most", "Mid", "Buyers", "Many"}
            Tree(grid, "Measures", m, "Show Measure")
        Next
        ' 2024: 10, 20, 5 from customers 1, 1, 2; 2025: 7, 8 from customers 3, 2.
        Assert.That(Shown(grid), [Is].EqualTo({"Year - OrderDate;Amount;Avg;Least;Most;Mid;Buyers;Many",
                                                 "2024;35;" & (35 / 3).ToString() & ";5;20;10;2;3",
                                                 "2025;15;7.5;7;8;7.5;2;2"}))
        Tree(grid, "OrderDate", "Year - OrderDate", "Remove from Layout")
        Tree(grid, "OrderDate", "Month - OrderDate", "Add to Rows")
        ' Months are grouped across years: January is 10 + 5 = 15, February is 20, and March is 7
        ' + 8 = 15.
        Assert.That(Shown(grid).Skip(1).Select(Function(l) l.Split(";"c)(0) & "=" & l.Split(";"c)(1)),
                    [Is].EqualTo({"January=15", "February=20", "March=15"}))
    End Sub
End Class
