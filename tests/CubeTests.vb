''' <summary>
''' Checks that a cube loads from a saved schema, either through the favorites dialog or from a path
''' passed in encoded form, and that cSelectedFields turns schema text into SQL and picks a default
''' measure. Each dialog test queues its answers with UI.Expect before the click that opens the
''' modal dialog, because the click does not return until the dialog closes. UI.AssertAnswered then
''' confirms that each queued answer was used. The database and schema files come from the Fixture
''' helpers.
''' </summary>
Public Class CubeTests
    Inherits Fixture

    ''' <summary>
    ''' Single throws when no dimension, or more than one, has that display name, so a missing
    ''' dimension fails the test here rather than returning an empty list.
    ''' </summary>
    Private Shared Function Names(grid As TCustomOLAPControl, dimension As String) As String()
        Return grid.Dimensions.Cast(Of TDimension)().Single(Function(d) d.DisplayName = dimension) _
            .Hierarchies.Cast(Of THierarchy)().Select(Function(h) h.DisplayName).ToArray()
    End Function

    <Test>
    Public Sub LoadFromFavoritesListsTheSchemaAndBuildsTheCube()
        MakeDatabase()
        WriteSchema(AmountLine, RegionLine, DateLine, DoubleLine, PlaceLine)
        ' A database named without a folder is listed under that name.
        File.WriteAllText(Path.Combine(AppFolder, "bare.olapschema"), "DB:=sales.mdb" & vbCrLf & "Table:=Orders", System.Text.Encoding.Unicode)
        OpenMain()
        Dim listed As String() = Nothing
        ' The answer runs while frmFavorites is still open, so the rows are copied into listed
        ' before Load Cube closes the dialog.
        UI.Expect(Sub(f)
                      Dim fav = CType(f, frmFavorites)
                      Dim items = fav.lv.Items.Cast(Of ListViewItem)()
                      listed = items.Select(Function(i) i.Text & "|" & i.SubItems(1).Text & "|" & i.SubItems(2).Text).ToArray()
                      ' Picks the row written by WriteSchema, whose third column is the full
                      ' backslash path, not the row from the bare file.
                      items.First(Function(i) i.SubItems(2).Text = DBPath).Selected = True
                      UI.Click(fav, "Load Cube")
                  End Sub)
        Main.tsOpenSchema.PerformClick()
        UI.AssertAnswered()

        ' The bare file shows its database name as written, with no folder added, while the other
        ' row shows the full path.
        Assert.That(listed, [Is].EquivalentTo({"sales.mdb|Orders|" & DBPath, "sales.mdb|Orders|sales.mdb"}))
        Assert.That(Main.TolapCube1.Active, [Is].True)
        Dim grid = Main.TolapGrid1
        ' Count is listed next to the two Number fields; the Text, Date/Time and composite fields
        ' give no measures.
        Assert.That(grid.Measures.Cast(Of TMeasure)().Select(Function(m) m.DisplayName), [Is].EquivalentTo({"Count", "Amount", "Double"}))
        Assert.That(Names(grid, "Available Fields"), [Is].EquivalentTo({"Amount", "Region"}))
        ' The date field is split into nine date-part hierarchies plus one for the field itself.
        Assert.That(Names(grid, "OrderDate"), [Is].EquivalentTo({"Year - OrderDate", "Quarter - OrderDate", "Month - OrderDate",
            "Day of the Week - OrderDate", "Day of the Month - OrderDate", "Day of the Year - OrderDate",
            "Week Of the year - OrderDate", "Month Number - OrderDate", "Hour - OrderDate", "OrderDate"}))
        ' The composite field gets one hierarchy for each of its two parts plus one for itself.
        Assert.That(Names(grid, "Place"), [Is].EquivalentTo({"Region", "Name", "Place"}))
        Assert.That(Main.TolapChart1.Measures.Count, [Is].EqualTo(3))
    End Sub

    <Test>
    Public Sub RemoveAsksAndDeletesOnlyOnYes()
        Dim schema = WriteSchema(AmountLine)
        OpenMain()
        Dim keptAfterNo As Boolean, itemsAfterYes As Integer = -1
        Dim log As New List(Of String)
        ' The answers are used in queue order: the dialog answer first, then No for the first
        ' Remove confirmation and Yes for the second.
        UI.Expect(Sub(f)
                      Dim fav = CType(f, frmFavorites)
                      fav.lv.Items(0).Selected = True
                      UI.Click(fav, "Remove")
                      ' After No, both the file and its one row must still be there.
                      keptAfterNo = File.Exists(schema) AndAlso fav.lv.Items.Count = 1
                      fav.lv.Items(0).Selected = True
                      UI.Click(fav, "Remove")
                      itemsAfterYes = fav.lv.Items.Count
                      UI.Click(fav, "Cancel")
                  End Sub, UI.Message("No", log), UI.Message("Yes", log))
        Main.LoadFromFavoritesToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        ' log(0) holds the text of the first confirmation, the one answered No.
        Assert.That(log(0), Does.Contain("Are you sure you want to delete the Cube schema file"))
        Assert.That(keptAfterNo, [Is].True)
        Assert.That(File.Exists(schema), [Is].False)
        Assert.That(itemsAfterYes, [Is].EqualTo(0))
        Assert.That(Main.TolapCube1.Active, [Is].False)
    End Sub

    ''' <summary>The command line hands a schema path with spaces written *_*.</summary>
    <Test>
    Public Sub SchemaPathWithSpacesLoadsAfterDecoding()
        MakeDatabase()
        Dim spaced = Path.Combine(Home, "my schema.olapschema")
        File.Copy(WriteSchema(AmountLine, RegionLine), spaced, True)
        OpenMain()
        ' The encoded path must contain no spaces, and decoding must give back the exact path that
        ' subLoadDB opens.
        Dim encoded = Main.EncodeParameterFriendly(spaced)
        Assert.That(encoded, Does.Not.Contain(" "))
        Main.subLoadDB(Main.DecodeParameterFriendly(encoded))
        Assert.That(Main.TolapCube1.Active, [Is].True)
        Assert.That(Main.TolapGrid1.Dimensions.FindHierarchyByDisplayName("Region"), [Is].Not.Null)
    End Sub

    <Test>
    Public Sub FromStringBuildsSelectFromAndJoins()
        Dim o As New cSelectedFields
        ' FromString returns the path from the DB:= line.
        Assert.That(o.FromString(SchemaText(AmountLine, RegionLine, DateLine, DoubleLine, PlaceLine)), [Is].EqualTo(DBPath))
        Assert.That(o.TableName, [Is].EqualTo("Orders"))
        ' The calculated expression goes in as written; of the composite's parts only the one not
        ' already selected is added.
        Assert.That(o.SQL, [Is].EqualTo("SELECT [Orders].[Amount] as [Amount],[Customers].[Region] as [Region]," &
            "[Orders].[OrderDate] as [OrderDate],[Orders].[Amount]*2 as [Double],[Customers].[Name] as [Name] " &
            "FROM [Orders],[Customers] WHERE [Orders].[CustID]=[Customers].[ID]"))

        Dim two As New cSelectedFields
        ' Two join pairs separated by "|" give two conditions joined with "and", and all three
        ' tables from the last field appear in FROM.
        two.FromString(SchemaText("Amount;Amount;Orders;Number;Orders.CustID:Customers.ID|Orders.RegionID:Regions.ID;0;Sum;Orders,Customers,Regions"))
        Assert.That(two.SQL, [Is].EqualTo("SELECT [Orders].[Amount] as [Amount] FROM [Orders],[Customers],[Regions] " &
            "WHERE [Orders].[CustID]=[Customers].[ID] and [Orders].[RegionID]=[Regions].[ID]"))

        ' A trailing empty line is no field; a short field line is reported and not added.
        Dim trailing As New cSelectedFields
        trailing.FromString(SchemaText(AmountLine) & vbCrLf)
        Assert.That(trailing.SQL, [Is].EqualTo("SELECT [Orders].[Amount] as [Amount] FROM [Orders],[Customers] WHERE [Orders].[CustID]=[Customers].[ID]"))
        Dim shortLine As New cSelectedFields
        ' The short line brings up a message box, which is answered with Close.
        UI.Expect(UI.Message("Close"))
        shortLine.FromString(SchemaText(AmountLine, "Region;Region;Customers"))
        UI.AssertAnswered()
        ' Only the Amount line makes it into dicList.
        Assert.That(shortLine.dicList.Count, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub DefaultMeasureFieldIsTheIndexFieldElseTheFirstPlainField()
        Dim indexed As New cSelectedFields
        indexed.FromString(SchemaText(RegionLine, DoubleLine, AmountLine))
        ' AmountLine is the only line whose sixth field is 1, and it wins even though it comes
        ' last.
        Assert.That(indexed.defaultMeasureField, [Is].EqualTo("Amount"))

        Dim plain As New cSelectedFields
        plain.FromString(SchemaText(DoubleLine, PlaceLine, RegionLine, DateLine))
        ' No line has the flag. The first two lines are a calculated and a composite field, so the
        ' choice falls on Region, the first plain field.
        Assert.That(plain.defaultMeasureField, [Is].EqualTo("Region"))
    End Sub
End Class
