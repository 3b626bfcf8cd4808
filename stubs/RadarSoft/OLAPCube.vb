' Stand-in for the RadarSoft OLAP controls (TOLAPCube/TOLAPGrid/TOLAPChart).
' This file holds the cube: its DataTable, its measures (column, aggregate function, format), its
' dimensions of hierarchies (plain column, calendar part of a date column, composite), how one data
' row maps to a hierarchy member, how a measure aggregates a set of rows, and the offline cube file
' written by SaveCompressed/SaveUncompressed and read back by Load.

Namespace RadarSoft.WinForms.Desktop

    ''' <summary>Arguments of TOLAPCube.OnCalculateField.</summary>
    Public Class TCalculateFieldArgs
        Inherits EventArgs
    End Class

    ''' <summary>A measure of the cube: one column of the DataTable and how it is aggregated.</summary>
    Public Class TCubeMeasure
        Private m_Format As String = ""

        Friend Sub New(column As String, displayName As String)
            Me.SourceColumn = column
            Me.DisplayName = displayName
        End Sub

        Public ReadOnly Property DisplayName As String
        Friend ReadOnly Property SourceColumn As String
        Public Property AggregateFunction As TFunction = TFunction.flSum

        ''' <summary>Format string passed to ToString; "" means plain ToString.</summary>
        Public Property DefaultFormat As String
            Get
                Return m_Format
            End Get
            Set(value As String)
                m_Format = If(value, "")
            End Set
        End Property

        ''' <summary>Aggregates the measure column over the given source rows; Nothing when undefined.</summary>
        Friend Function Evaluate(rows As List(Of DataRow)) As Object
            Dim values As New List(Of Object)
            If rows.Count > 0 AndAlso rows(0).Table.Columns.Contains(SourceColumn) Then
                Dim col As DataColumn = rows(0).Table.Columns(SourceColumn)
                For Each r As DataRow In rows
                    Dim v As Object = r(col)
                    If v IsNot Nothing AndAlso Not Convert.IsDBNull(v) Then values.Add(v)
                Next
            End If

            Select Case AggregateFunction
                Case TFunction.flCount
                    Return values.Count
                Case TFunction.flDistinctCount
                    Return New HashSet(Of Object)(values).Count
                Case TFunction.flMin, TFunction.flMax
                    If values.Count = 0 Then Return Nothing
                    Dim best As Object = values(0)
                    For Each v As Object In values
                        Dim c As Integer = CompareKeys(v, best)
                        If (AggregateFunction = TFunction.flMin AndAlso c < 0) OrElse (AggregateFunction = TFunction.flMax AndAlso c > 0) Then best = v
                    Next
                    Return best
            End Select

            ' Sum, Average and Median work on the numeric values. A sum of integer or decimal
            ' values is kept exact as a Decimal; anything else is summed as a Double.
            Dim numbers As New List(Of Double)
            Dim exactSum As Decimal = 0D
            Dim exact As Boolean = True
            For Each v As Object In values
                Dim d As Double
                If TryNumber(v, d) Then
                    numbers.Add(d)
                    If exact Then
                        Select Case Type.GetTypeCode(v.GetType())
                            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32,
                                 TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Decimal
                                exactSum += Convert.ToDecimal(v, CultureInfo.InvariantCulture)
                            Case Else
                                exact = False
                        End Select
                    End If
                End If
            Next

            Select Case AggregateFunction
                Case TFunction.flSum
                    If exact Then Return exactSum
                    Return numbers.Sum()
                Case TFunction.flAverage
                    If numbers.Count = 0 Then Return Nothing
                    Return numbers.Sum() / numbers.Count
                Case Else ' flMedian
                    If numbers.Count = 0 Then Return Nothing
                    numbers.Sort()
                    Dim middle As Integer = numbers.Count \ 2
                    If numbers.Count Mod 2 = 1 Then Return numbers(middle)
                    Return (numbers(middle - 1) + numbers(middle)) / 2
            End Select
        End Function

        ''' <summary>Cell text of an aggregated value: ToString(DefaultFormat) when a format is set.</summary>
        Friend Function FormatValue(value As Object) As String
            If value Is Nothing OrElse Convert.IsDBNull(value) Then Return ""
            Dim f As IFormattable = TryCast(value, IFormattable)
            If m_Format <> "" AndAlso f IsNot Nothing Then Return f.ToString(m_Format, CultureInfo.CurrentCulture)
            Return Convert.ToString(value, CultureInfo.CurrentCulture)
        End Function

        Private Shared Function TryNumber(v As Object, ByRef d As Double) As Boolean
            Select Case Type.GetTypeCode(v.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    d = Convert.ToDouble(v, CultureInfo.InvariantCulture)
                    Return True
                Case TypeCode.String
                    Return Double.TryParse(CStr(v), NumberStyles.Any, CultureInfo.CurrentCulture, d)
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Orders member keys and values: blanks first, then values of one type by their own order,
        ''' numbers of different types by value, anything else by text.
        ''' </summary>
        Friend Shared Function CompareKeys(a As Object, b As Object) As Integer
            Dim aBlank As Boolean = a Is Nothing OrElse Convert.IsDBNull(a)
            Dim bBlank As Boolean = b Is Nothing OrElse Convert.IsDBNull(b)
            If aBlank OrElse bBlank Then Return If(aBlank, If(bBlank, 0, -1), 1)
            If a.GetType() Is b.GetType() AndAlso TypeOf a Is IComparable Then Return DirectCast(a, IComparable).CompareTo(b)
            Dim da, db As Double
            If TryNumber(a, da) AndAlso TryNumber(b, db) AndAlso Not TypeOf a Is String AndAlso Not TypeOf b Is String Then Return da.CompareTo(db)
            Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)
        End Function
    End Class

    Friend Enum THierarchyKind
        hkColumn = 0
        hkCalendar = 1
        hkComposite = 2
    End Enum

    ''' <summary>A hierarchy of the cube: how the rows of the DataTable fall into members.</summary>
    Public Class TCubeHierarchy
        Friend ReadOnly Levels As New List(Of TCubeHierarchy)

        Friend Sub New(kind As THierarchyKind, displayName As String, column As String, idColumn As String, membersType As TBIMembersType)
            Me.Kind = kind
            Me.DisplayName = displayName
            Me.SourceColumn = If(column, "")
            Me.IdColumn = If(idColumn, "")
            Me.MembersType = membersType
        End Sub

        Public ReadOnly Property DisplayName As String
        Friend ReadOnly Property Kind As THierarchyKind
        Friend ReadOnly Property SourceColumn As String
        Friend ReadOnly Property IdColumn As String
        Friend ReadOnly Property MembersType As TBIMembersType

        ''' <summary>
        ''' The member a row belongs to: key (used for grouping and sorting, DBNull for a blank
        ''' member) and caption. A composite hierarchy groups by its first level.
        ''' </summary>
        Friend Sub GetMember(row As DataRow, ByRef key As Object, ByRef caption As String)
            key = DBNull.Value
            caption = "(blank)"
            If Kind = THierarchyKind.hkComposite Then
                If Levels.Count > 0 Then Levels(0).GetMember(row, key, caption)
                Return
            End If
            If Not row.Table.Columns.Contains(SourceColumn) Then Return
            Dim value As Object = row(SourceColumn)
            If Convert.IsDBNull(value) OrElse value Is Nothing Then Return

            If Kind = THierarchyKind.hkColumn Then
                key = value
                If IdColumn <> "" AndAlso row.Table.Columns.Contains(IdColumn) AndAlso Not Convert.IsDBNull(row(IdColumn)) Then key = row(IdColumn)
                caption = Convert.ToString(value, CultureInfo.CurrentCulture)
                Return
            End If

            Dim d As DateTime
            If TypeOf value Is DateTime Then
                d = DirectCast(value, DateTime)
            ElseIf Not (TypeOf value Is String AndAlso DateTime.TryParse(CStr(value), CultureInfo.CurrentCulture, DateTimeStyles.None, d)) Then
                Return
            End If
            Dim names As DateTimeFormatInfo = CultureInfo.InvariantCulture.DateTimeFormat
            Dim k As Integer
            Select Case MembersType
                Case TBIMembersType.ltTimeYear : k = d.Year
                Case TBIMembersType.ltTimeQuarter : k = (d.Month - 1) \ 3 + 1
                Case TBIMembersType.ltTimeMonthLong, TBIMembersType.ltTimeMonthNumber : k = d.Month
                Case TBIMembersType.ltTimeDayOfWeekLong : k = CInt(d.DayOfWeek)
                Case TBIMembersType.ltTimeDayOfMonth : k = d.Day
                Case TBIMembersType.ltTimeDayOfYear : k = d.DayOfYear
                Case TBIMembersType.ltTimeWeekOfYear
                    k = CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday)
                Case Else : k = d.Hour
            End Select
            key = k
            Select Case MembersType
                Case TBIMembersType.ltTimeQuarter : caption = "Q" & k.ToString(CultureInfo.InvariantCulture)
                Case TBIMembersType.ltTimeMonthLong : caption = names.GetMonthName(k)
                Case TBIMembersType.ltTimeDayOfWeekLong : caption = names.GetDayName(CType(k, DayOfWeek))
                Case Else : caption = k.ToString(CultureInfo.InvariantCulture)
            End Select
        End Sub
    End Class

    ''' <summary>A dimension of the cube: a named group of hierarchies.</summary>
    Public Class TCubeDimension
        Friend Sub New(displayName As String)
            Me.DisplayName = displayName
        End Sub

        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property Hierarchies As New List(Of TCubeHierarchy)
    End Class

    ''' <summary>The measures or dimensions of a cube; clearing them empties the controls the cube feeds.</summary>
    Public Class TCubeItems(Of T)
        Inherits Collection(Of T)
        Private ReadOnly m_Cube As TOLAPCube

        Friend Sub New(cube As TOLAPCube)
            m_Cube = cube
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            m_Cube.NotifyStructureChanged()
        End Sub
    End Class

    ''' <summary>
    ''' The OLAP cube: a DataTable with measures and dimensions. The grid and chart it is assigned
    ''' to listen to StructureChanged (Active switched, measures or dimensions cleared, cube
    ''' loaded) and DataChanged (DataSource replaced).
    ''' </summary>
    Public Class TOLAPCube
        Inherits System.ComponentModel.Component

        Private m_DataSource As DataTable
        Private m_Active As Boolean
        Private m_Loading As Boolean

        ''' <summary>
        ''' This stub never raises OnCalculateField, and its TCalculateFieldArgs carries no data;
        ''' the RadarSoft cube raises this event so that handlers can supply the values of
        ''' calculated fields.
        ''' </summary>
        Public Event OnCalculateField(Sender As Object, e As TCalculateFieldArgs)
        Friend Event StructureChanged As EventHandler
        Friend Event DataChanged As EventHandler

        Public Sub New()
            Measures = New TCubeItems(Of TCubeMeasure)(Me)
            Dimensions = New TCubeItems(Of TCubeDimension)(Me)
        End Sub

        Public ReadOnly Property Measures As TCubeItems(Of TCubeMeasure)
        Public ReadOnly Property Dimensions As TCubeItems(Of TCubeDimension)

        Public Property DataSource As DataTable
            Get
                Return m_DataSource
            End Get
            Set(value As DataTable)
                m_DataSource = value
                RaiseEvent DataChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Active As Boolean
            Get
                Return m_Active
            End Get
            Set(value As Boolean)
                If value = m_Active Then Return
                m_Active = value
                NotifyStructureChanged()
            End Set
        End Property

        Friend Sub NotifyStructureChanged()
            If Not m_Loading Then RaiseEvent StructureChanged(Me, EventArgs.Empty)
        End Sub

        Public Function AddMeasure(table As DataTable, column As String, displayName As String) As TCubeMeasure
            If m_DataSource Is Nothing Then m_DataSource = table
            Dim m As New TCubeMeasure(column, displayName)
            Measures.Add(m)
            Return m
        End Function

        Public Function AddHierarchy(dimension As String, table As DataTable, column As String, idColumn As String, displayName As String) As TCubeHierarchy
            If m_DataSource Is Nothing Then m_DataSource = table
            Return AddToDimension(dimension, New TCubeHierarchy(THierarchyKind.hkColumn, displayName, column, idColumn, TBIMembersType.ltTimeYear))
        End Function

        Public Function AddBIHierarchy(dimension As String, table As DataTable, displayName As String, dateColumn As String, membersType As TBIMembersType) As TCubeHierarchy
            If m_DataSource Is Nothing Then m_DataSource = table
            Return AddToDimension(dimension, New TCubeHierarchy(THierarchyKind.hkCalendar, displayName, dateColumn, "", membersType))
        End Function

        Public Function MakeUpCompositeHierarchy(dimension As String, displayName As String, levels As TCubeHierarchy()) As TCubeHierarchy
            Dim h As New TCubeHierarchy(THierarchyKind.hkComposite, displayName, "", "", TBIMembersType.ltTimeYear)
            For Each level As TCubeHierarchy In levels
                If level IsNot Nothing Then h.Levels.Add(level)
            Next
            Return AddToDimension(dimension, h)
        End Function

        ''' <summary>Levels named by the display names of hierarchies already in the cube.</summary>
        Public Function MakeUpCompositeHierarchy(dimension As String, displayName As String, levels As String()) As TCubeHierarchy
            Dim found As New List(Of TCubeHierarchy)
            For Each name As String In levels
                Dim level As TCubeHierarchy = FindHierarchy(dimension, name)
                If level Is Nothing Then Throw New ArgumentException("The cube has no hierarchy named """ & name & """.", NameOf(levels))
                found.Add(level)
            Next
            Return MakeUpCompositeHierarchy(dimension, displayName, found.ToArray())
        End Function

        Private Function AddToDimension(dimension As String, h As TCubeHierarchy) As TCubeHierarchy
            Dim d As TCubeDimension = Dimensions.FirstOrDefault(Function(x) x.DisplayName = dimension)
            If d Is Nothing Then
                d = New TCubeDimension(dimension)
                Dimensions.Add(d)
            End If
            d.Hierarchies.Add(h)
            Return h
        End Function

        ''' <summary>Looks in the named dimension first, then in the whole cube.</summary>
        Private Function FindHierarchy(dimension As String, name As String) As TCubeHierarchy
            Dim d As TCubeDimension = Dimensions.FirstOrDefault(Function(x) x.DisplayName = dimension)
            If d IsNot Nothing Then
                For Each h As TCubeHierarchy In d.Hierarchies
                    If h.DisplayName = name Then Return h
                Next
            End If
            For Each other As TCubeDimension In Dimensions
                For Each h As TCubeHierarchy In other.Hierarchies
                    If h.DisplayName = name Then Return h
                Next
            Next
            Return Nothing
        End Function

        Public Sub SaveCompressed(path As String)
            Using file As New FileStream(path, FileMode.Create, FileAccess.Write)
                Using zip As New GZipStream(file, CompressionMode.Compress)
                    WriteCube(zip)
                End Using
            End Using
        End Sub

        Public Sub SaveUncompressed(path As String)
            Using file As New FileStream(path, FileMode.Create, FileAccess.Write)
                WriteCube(file)
            End Using
        End Sub

        ''' <summary>
        ''' File layout: OLAPCube / Table (the DataTable written with its schema, as text) /
        ''' Measures / Dimensions. Composite levels are stored as dimension and hierarchy indexes.
        ''' </summary>
        Private Sub WriteCube(target As Stream)
            Dim settings As New XmlWriterSettings With {.Indent = True, .CloseOutput = False}
            Using w As XmlWriter = XmlWriter.Create(target, settings)
                w.WriteStartElement("OLAPCube")
                w.WriteStartElement("Table")
                If m_DataSource IsNot Nothing Then
                    Dim copy As DataTable = m_DataSource.Copy()
                    If copy.TableName = "" Then copy.TableName = "CubeData"
                    Using text As New StringWriter(CultureInfo.InvariantCulture)
                        copy.WriteXml(text, XmlWriteMode.WriteSchema)
                        w.WriteString(text.ToString())
                    End Using
                End If
                w.WriteEndElement()

                w.WriteStartElement("Measures")
                For Each m As TCubeMeasure In Measures
                    w.WriteStartElement("Measure")
                    w.WriteAttributeString("column", m.SourceColumn)
                    w.WriteAttributeString("name", m.DisplayName)
                    w.WriteAttributeString("function", m.AggregateFunction.ToString())
                    w.WriteAttributeString("format", m.DefaultFormat)
                    w.WriteEndElement()
                Next
                w.WriteEndElement()

                w.WriteStartElement("Dimensions")
                For Each d As TCubeDimension In Dimensions
                    w.WriteStartElement("Dimension")
                    w.WriteAttributeString("name", d.DisplayName)
                    For Each h As TCubeHierarchy In d.Hierarchies
                        w.WriteStartElement("Hierarchy")
                        w.WriteAttributeString("kind", h.Kind.ToString())
                        w.WriteAttributeString("name", h.DisplayName)
                        w.WriteAttributeString("column", h.SourceColumn)
                        w.WriteAttributeString("idColumn", h.IdColumn)
                        w.WriteAttributeString("membersType", h.MembersType.ToString())
                        For Each level As TCubeHierarchy In h.Levels
                            Dim di As Integer = IndexOfDimensionHolding(level)
                            w.WriteStartElement("Level")
                            w.WriteAttributeString("dimension", di.ToString(CultureInfo.InvariantCulture))
                            w.WriteAttributeString("hierarchy", If(di < 0, -1, Dimensions(di).Hierarchies.IndexOf(level)).ToString(CultureInfo.InvariantCulture))
                            w.WriteEndElement()
                        Next
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteEndElement()
            End Using
        End Sub

        Private Function IndexOfDimensionHolding(h As TCubeHierarchy) As Integer
            For i As Integer = 0 To Dimensions.Count - 1
                If Dimensions(i).Hierarchies.Contains(h) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Reads a file written by SaveCompressed or SaveUncompressed (gzip is told by its first two
        ''' bytes, 1F 8B) and replaces data, measures and dimensions. Active is left as it is.
        ''' </summary>
        Public Sub Load(path As String)
            Dim bytes As Byte() = File.ReadAllBytes(path)
            Dim doc As New XmlDocument With {.XmlResolver = Nothing}
            Using raw As New MemoryStream(bytes)
                If bytes.Length >= 2 AndAlso bytes(0) = &H1F AndAlso bytes(1) = &H8B Then
                    Using zip As New GZipStream(raw, CompressionMode.Decompress)
                        doc.Load(zip)
                    End Using
                Else
                    doc.Load(raw)
                End If
            End Using
            Dim root As XmlElement = doc.DocumentElement
            If root Is Nothing OrElse root.Name <> "OLAPCube" Then Throw New InvalidDataException("Not an offline cube file: " & path)

            Dim table As DataTable = Nothing
            Dim tableText As String = root("Table").InnerText
            If tableText <> "" Then
                table = New DataTable()
                Using reader As New StringReader(tableText)
                    table.ReadXml(reader)
                End Using
            End If

            m_Loading = True
            Try
                m_DataSource = table
                Measures.Clear()
                Dimensions.Clear()
                For Each e As XmlElement In root("Measures").GetElementsByTagName("Measure")
                    Dim m As TCubeMeasure = AddMeasure(table, e.GetAttribute("column"), e.GetAttribute("name"))
                    m.AggregateFunction = DirectCast([Enum].Parse(GetType(TFunction), e.GetAttribute("function")), TFunction)
                    m.DefaultFormat = e.GetAttribute("format")
                Next
                ' Hierarchies first, composite levels afterwards, since a level may come later.
                Dim composites As New List(Of KeyValuePair(Of TCubeHierarchy, XmlElement))
                For Each de As XmlElement In root("Dimensions").GetElementsByTagName("Dimension")
                    For Each he As XmlElement In de.GetElementsByTagName("Hierarchy")
                        Dim kind As THierarchyKind = DirectCast([Enum].Parse(GetType(THierarchyKind), he.GetAttribute("kind")), THierarchyKind)
                        Dim membersType As TBIMembersType = DirectCast([Enum].Parse(GetType(TBIMembersType), he.GetAttribute("membersType")), TBIMembersType)
                        Dim h As TCubeHierarchy = AddToDimension(de.GetAttribute("name"), New TCubeHierarchy(kind, he.GetAttribute("name"), he.GetAttribute("column"), he.GetAttribute("idColumn"), membersType))
                        If kind = THierarchyKind.hkComposite Then composites.Add(New KeyValuePair(Of TCubeHierarchy, XmlElement)(h, he))
                    Next
                Next
                For Each pair As KeyValuePair(Of TCubeHierarchy, XmlElement) In composites
                    For Each le As XmlElement In pair.Value.GetElementsByTagName("Level")
                        Dim di As Integer = Integer.Parse(le.GetAttribute("dimension"), CultureInfo.InvariantCulture)
                        Dim hi As Integer = Integer.Parse(le.GetAttribute("hierarchy"), CultureInfo.InvariantCulture)
                        If di >= 0 AndAlso di < Dimensions.Count AndAlso hi >= 0 AndAlso hi < Dimensions(di).Hierarchies.Count Then
                            pair.Key.Levels.Add(Dimensions(di).Hierarchies(hi))
                        End If
                    Next
                Next
            Finally
                m_Loading = False
            End Try
            NotifyStructureChanged()
        End Sub

    End Class

End Namespace
