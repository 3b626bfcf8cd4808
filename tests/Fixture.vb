Imports Mono.Data.Sqlite
Imports Microsoft.Win32

''' <summary>
''' A clean app folder and registry key for every test, a small sales database (an SQLite file
''' under its .mdb name, as the Access stand-in reads it) and its schema file, and the main window
''' created as the start creates it (the My.Forms default instance).
''' </summary>
Public MustInherit Class Fixture
    Friend Shared ReadOnly Home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Friend Shared ReadOnly AppFolder As String = Path.Combine(Home, "OLAP Statistics and Reporting")
    Friend Shared ReadOnly ViewsFolder As String = Path.Combine(AppFolder, "Views")
    Friend Shared ReadOnly DataFolder As String = Path.Combine(Home, "data")
    Friend Shared ReadOnly DBFile As String = Path.Combine(DataFolder, "sales.mdb")
    ''' <summary>The database path as schema files write it, with backslashes.</summary>
    Friend Shared ReadOnly DBPath As String = DBFile.Replace("/", "\")
    Protected Main As frmMain

    <SetUp>
    Public Sub CleanStart()
        If Directory.Exists(AppFolder) Then Directory.Delete(AppFolder, True)
        If Directory.Exists(DataFolder) Then Directory.Delete(DataFolder, True)
        Registry.CurrentUser.DeleteSubKeyTree("Software\PeldeNor", False)
        UI.Reset()
    End Sub

    <TearDown>
    Public Sub CloseMain()
        If Main IsNot Nothing AndAlso Not Main.IsDisposed Then Main.Close()
        Main = Nothing
        OLAPStatisticsAndReporting.My.MyProject.Forms.frmMain = Nothing
        UI.Reset()
    End Sub

    Protected Function OpenMain() As frmMain
        Main = OLAPStatisticsAndReporting.My.MyProject.Forms.frmMain
        Main.Show()
        UI.Pump()
        Return Main
    End Function

    Protected Shared Sub Sql(ParamArray statements() As String)
        Directory.CreateDirectory(DataFolder)
        Using c As New SqliteConnection("Data Source=" & DBFile & ";Version=3")
            c.Open()
            For Each s In statements
                Using cmd As New SqliteCommand(s, c)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>Two joined tables with a date column.</summary>
    Protected Shared Sub MakeDatabase()
        Sql("CREATE TABLE Customers (ID integer, Name text, Region text)",
            "INSERT INTO Customers VALUES (1,'Ann','North'),(2,'Bob','South'),(3,'Cid','North')",
            "CREATE TABLE Orders (OrderID integer, CustID integer, Amount real, OrderDate datetime)",
            "INSERT INTO Orders VALUES (1,1,10,'2024-01-15 09:00:00'),(2,1,20,'2024-02-20 10:00:00')," &
            "(3,2,5,'2024-01-03 11:00:00'),(4,3,7,'2025-03-09 09:00:00'),(5,2,8,'2025-03-10 12:00:00')")
    End Sub

    Friend Const AmountLine As String = "Amount;Amount;Orders;Number;Orders.CustID:Customers.ID;1;Sum;Orders,Customers"
    Friend Const RegionLine As String = "Region;Region;Customers;Text;;0;;Customers"
    Friend Const DateLine As String = "OrderDate;OrderDate;Orders;Date/Time;;0;;Orders"
    Friend Const DoubleLine As String = "Double;Double;Orders;Number;CALCULATED[Orders].[Amount]*2 as [Double];0;;Orders"
    Friend Const PlaceLine As String = "Place;Place;Customers;Text;COMPOSITE(Region,Name)|[Customers].[Region] as [Region],[Customers].[Name] as [Name];0;;Customers"

    Friend Shared Function SchemaText(ParamArray fieldLines() As String) As String
        Return "DB:=" & DBPath & vbCrLf & "Table:=Orders" & vbCrLf & String.Join(vbCrLf, fieldLines)
    End Function

    ''' <summary>
    ''' Writes the schema file where GetDBSchemaFile looks for it (UTF-16, CRLF, no trailing empty
    ''' line) and returns its path.
    ''' </summary>
    Protected Shared Function WriteSchema(ParamArray fieldLines() As String) As String
        Directory.CreateDirectory(AppFolder)
        Dim p = Path.Combine(AppFolder, modGlobal.EncodeFolderPath(DBPath) & "_Orders.olapschema")
        File.WriteAllText(p, SchemaText(fieldLines), System.Text.Encoding.Unicode)
        Return p
    End Function

    ''' <summary>The database, its full schema, and the cube loaded through Load From Favorites.</summary>
    Protected Function MainWithCube() As frmMain
        MakeDatabase()
        WriteSchema(AmountLine, RegionLine, DateLine, DoubleLine, PlaceLine)
        OpenMain()
        UI.Expect(Sub(f)
                      Dim fav = CType(f, frmFavorites)
                      fav.lv.Items(0).Selected = True
                      UI.Click(fav, "Load Cube")
                  End Sub)
        Main.LoadFromFavoritesToolStripMenuItem.PerformClick()
        UI.AssertAnswered()
        Return Main
    End Function
    ''' <summary>Runs a command of the control's own structure tree menu on a node.</summary>
    Protected Shared Sub Tree(control As TCustomOLAPControl, parentNode As String, node As String, command As String)
        Dim t = control.CubeStructureTree
        t.SelectedNode = t.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = parentNode) _
            .Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = node)
        t.ContextMenuStrip.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = command).PerformClick()
    End Sub

    ''' <summary>Region on rows and the Amount measure shown, through the structure tree.</summary>
    Protected Shared Sub RegionByAmount(control As TCustomOLAPControl)
        Tree(control, "Available Fields", "Region", "Add to Rows")
        Tree(control, "Measures", "Amount", "Show Measure")
    End Sub

    ''' <summary>What the control's grid shows: the headers, then each row, cells joined by ";".</summary>
    Protected Shared Function Shown(control As Control) As String()
        Dim g = UI.AllControls(control).OfType(Of DataGridView)().Single()
        Dim lines As New List(Of String) From {String.Join(";", g.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText))}
        For Each r As DataGridViewRow In g.Rows
            lines.Add(String.Join(";", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value))))
        Next
        Return lines.ToArray()
    End Function

    ''' <summary>A report view file as SaveCustomReport writes it.</summary>
    Protected Shared Function WriteView(file As String, db As String, table As String, source As String,
                                        dimension As String, measure As String) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, "<?xml version=""1.0""?><OSAVIEW><VIEWSCHEMA><DB>" & db & "</DB><Table>" & table &
            "</Table><Source>" & source & "</Source></VIEWSCHEMA><DIMENSIONS><DIMENSION>" & dimension &
            "</DIMENSION></DIMENSIONS><MEASURES><MEASURE>" & measure & "</MEASURE></MEASURES></OSAVIEW>")
        Return file
    End Function
End Class
