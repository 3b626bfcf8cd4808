' Stand-in for the RadarSoft OLAP controls (TOLAPCube/TOLAPGrid/TOLAPChart).
' This file holds the base of the grid and the chart: a structure tree (the cube's dimensions,
' hierarchies and measures, with a context menu to pivot them) beside a DataGridView that shows
' the cube's DataTable aggregated for the current layout, plus the pivoting members, the
' BeginUpdate/EndUpdate batching, and the UI layout file (SaveAsXml/LoadDockFrom).

Namespace RadarSoft.WinForms

    Public Class TCustomOLAPControl
        Inherits UserControl

        Private ReadOnly m_Split As New SplitContainer()
        Private ReadOnly m_Tree As New TreeView()
        Private ReadOnly m_View As New DataGridView()
        Private ReadOnly m_Menu As New ContextMenuStrip()
        Private m_Cube As TOLAPCube
        Private m_Dimensions As New TDimensions(New List(Of TDimension))
        Private m_Measures As New TMeasures(New List(Of TMeasure))
        Private m_UpdateCount As Integer
        Private m_ToolboxWidth As Integer = 200
        Private m_ApplyingWidth As Boolean

        Public Sub New()
            AxesLayout = New TAxesLayout(Me)
            OLAPExport = New TOLAPExport()

            AddMenuItem("Add to Rows", Sub(h, m) If h IsNot Nothing Then PivotingLast(h, TLayoutArea.laRow))
            AddMenuItem("Add to Columns", Sub(h, m) If h IsNot Nothing Then PivotingLast(h, TLayoutArea.laColumn))
            AddMenuItem("Remove from Layout", AddressOf RemoveFromLayout)
            AddMenuItem("Show Measure", Sub(h, m) If m IsNot Nothing Then m.Visible = True)
            AddMenuItem("Hide Measure", Sub(h, m) If m IsNot Nothing Then m.Visible = False)
            m_Tree.Dock = DockStyle.Fill
            m_Tree.HideSelection = False
            m_Tree.ContextMenuStrip = m_Menu
            AddHandler m_Tree.NodeMouseClick, AddressOf Tree_NodeMouseClick

            m_View.Dock = DockStyle.Fill
            m_View.AllowUserToAddRows = False
            m_View.AllowUserToDeleteRows = False
            m_View.ReadOnly = True
            m_View.RowHeadersVisible = False

            m_Split.Dock = DockStyle.Fill
            m_Split.FixedPanel = FixedPanel.Panel1
            m_Split.Panel1.Controls.Add(m_Tree)
            m_Split.Panel2.Controls.Add(m_View)
            AddHandler m_Split.SplitterMoved, AddressOf Split_SplitterMoved
            AddHandler m_Split.Resize, Sub(s, e) ApplyToolboxWidth()
            Controls.Add(m_Split)
        End Sub

        Public ReadOnly Property AxesLayout As TAxesLayout
        Public ReadOnly Property OLAPExport As TOLAPExport

        ''' <summary>
        ''' Assigning a cube (again) gives the control fresh dimensions and measures built from it,
        ''' or none while it is inactive; the control then follows the cube's notifications.
        ''' </summary>
        Public Property Cube As TOLAPCube
            Get
                Return m_Cube
            End Get
            Set(value As TOLAPCube)
                DetachCube()
                m_Cube = value
                If m_Cube IsNot Nothing Then
                    AddHandler m_Cube.StructureChanged, AddressOf Cube_StructureChanged
                    AddHandler m_Cube.DataChanged, AddressOf Cube_DataChanged
                End If
                RebuildFromCube()
            End Set
        End Property

        Public ReadOnly Property Dimensions As TDimensions
            Get
                Return m_Dimensions
            End Get
        End Property

        Public ReadOnly Property Measures As TMeasures
            Get
                Return m_Measures
            End Get
        End Property

        Public ReadOnly Property CubeStructureTree As TreeView
            Get
                Return m_Tree
            End Get
        End Property

        ''' <summary>Shows or hides the structure tree panel.</summary>
        Public Property ShowToolbox As Boolean
            Get
                Return Not m_Split.Panel1Collapsed
            End Get
            Set(value As Boolean)
                m_Split.Panel1Collapsed = Not value
            End Set
        End Property

        ' ---- Pivoting -------------------------------------------------------------------------

        ''' <summary>Places the hierarchy on the area at the index (clamped), moving it if placed already.</summary>
        Public Sub Pivoting(hierarchy As THierarchy, area As TLayoutArea, index As Short)
            If hierarchy Is Nothing Then Throw New ArgumentNullException(NameOf(hierarchy))
            If Not m_Dimensions.Contains(hierarchy.Dimension) Then Throw New ArgumentException("The hierarchy does not belong to this control.", NameOf(hierarchy))
            AxesLayout.RowAxis.Members.Remove(hierarchy)
            AxesLayout.ColumnAxis.Members.Remove(hierarchy)
            Dim axis As List(Of THierarchy) = AxesLayout.AxisOf(area).Members
            axis.Insert(Math.Max(0, Math.Min(CInt(index), axis.Count)), hierarchy)
            hierarchy.State = THierarchyState.hsActive
            Recalculate()
        End Sub

        Public Sub PivotingFirst(hierarchy As THierarchy, area As TLayoutArea)
            Pivoting(hierarchy, area, 0)
        End Sub

        Public Sub PivotingLast(hierarchy As THierarchy, area As TLayoutArea)
            Pivoting(hierarchy, area, Short.MaxValue)
        End Sub

        ''' <summary>Shows the measure and records the area it was pivoted to.</summary>
        Public Sub Pivoting(measure As TMeasure, area As TLayoutArea)
            If measure Is Nothing Then Throw New ArgumentNullException(NameOf(measure))
            measure.Area = area
            measure.Visible = True
        End Sub

        ''' <summary>Takes the hierarchy off the area if it stands there.</summary>
        Public Sub PivotingOut(hierarchy As THierarchy, area As TLayoutArea)
            If hierarchy Is Nothing Then Throw New ArgumentNullException(NameOf(hierarchy))
            If AxesLayout.AxisOf(area).Members.Remove(hierarchy) Then
                hierarchy.State = THierarchyState.hsInitialized
                Recalculate()
            End If
        End Sub

        ''' <summary>Hides the measure.</summary>
        Public Sub PivotingOut(measure As TMeasure, area As TLayoutArea)
            If measure Is Nothing Then Throw New ArgumentNullException(NameOf(measure))
            measure.Visible = False
        End Sub

        Public Sub BeginUpdate()
            m_UpdateCount += 1
        End Sub

        Public Sub EndUpdate()
            If m_UpdateCount > 0 Then m_UpdateCount -= 1
            Recalculate()
        End Sub

        ''' <summary>Recomputes the grid from the cube and repaints.</summary>
        Public Overrides Sub Refresh()
            If m_UpdateCount = 0 Then RenderView()
            MyBase.Refresh()
        End Sub

        Friend Sub Recalculate()
            If m_UpdateCount = 0 Then RenderView()
        End Sub

        ' ---- Cube notifications ---------------------------------------------------------------

        Private Sub Cube_StructureChanged(sender As Object, e As EventArgs)
            RebuildFromCube()
        End Sub

        Private Sub Cube_DataChanged(sender As Object, e As EventArgs)
            Recalculate()
        End Sub

        Private Sub DetachCube()
            If m_Cube Is Nothing Then Return
            RemoveHandler m_Cube.StructureChanged, AddressOf Cube_StructureChanged
            RemoveHandler m_Cube.DataChanged, AddressOf Cube_DataChanged
        End Sub

        ''' <summary>Fresh dimensions and measures from an active cube (none otherwise), empty axes.</summary>
        Private Sub RebuildFromCube()
            AxesLayout.Clear()
            Dim dims As New List(Of TDimension)
            Dim meas As New List(Of TMeasure)
            If m_Cube IsNot Nothing AndAlso m_Cube.Active Then
                For Each d As TCubeDimension In m_Cube.Dimensions
                    dims.Add(New TDimension(Me, d))
                Next
                For Each m As TCubeMeasure In m_Cube.Measures
                    meas.Add(New TMeasure(Me, m))
                Next
            End If
            m_Dimensions = New TDimensions(dims)
            m_Measures = New TMeasures(meas)
            FillStructureTree()
            Recalculate()
        End Sub

        ' ---- Structure tree -------------------------------------------------------------------

        Private Sub FillStructureTree()
            m_Tree.BeginUpdate()
            m_Tree.Nodes.Clear()
            For Each d As TDimension In m_Dimensions
                Dim dimensionNode As TreeNode = m_Tree.Nodes.Add(d.DisplayName)
                dimensionNode.Tag = d
                For Each h As THierarchy In d.Hierarchies
                    dimensionNode.Nodes.Add(h.DisplayName).Tag = h
                Next
            Next
            If m_Dimensions.Count > 0 OrElse m_Measures.Count > 0 Then
                Dim measuresNode As TreeNode = m_Tree.Nodes.Add("Measures")
                For Each m As TMeasure In m_Measures
                    measuresNode.Nodes.Add(m.DisplayName).Tag = m
                Next
            End If
            m_Tree.ExpandAll()
            m_Tree.EndUpdate()
        End Sub

        Private Sub AddMenuItem(text As String, action As Action(Of THierarchy, TMeasure))
            Dim item As New ToolStripMenuItem(text)
            AddHandler item.Click,
                Sub(sender, e)
                    Dim node As TreeNode = m_Tree.SelectedNode
                    If node IsNot Nothing Then action(TryCast(node.Tag, THierarchy), TryCast(node.Tag, TMeasure))
                End Sub
            m_Menu.Items.Add(item)
        End Sub

        Private Sub RemoveFromLayout(h As THierarchy, m As TMeasure)
            If h IsNot Nothing Then
                BeginUpdate()
                PivotingOut(h, TLayoutArea.laRow)
                PivotingOut(h, TLayoutArea.laColumn)
                EndUpdate()
            ElseIf m IsNot Nothing Then
                PivotingOut(m, TLayoutArea.laColumn)
            End If
        End Sub

        Private Sub Tree_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs)
            If e.Button = MouseButtons.Right Then m_Tree.SelectedNode = e.Node
        End Sub

        ' ---- Grid rendering -------------------------------------------------------------------

        ''' <summary>
        ''' One column per row-axis hierarchy, then one per combination of column members and
        ''' visible measure; one row per combination of row members found in the data, in member
        ''' key order. Each cell aggregates the source rows that fall into it.
        ''' </summary>
        Private Sub RenderView()
            m_View.Rows.Clear()
            m_View.Columns.Clear()
            Dim table As DataTable = Nothing
            If m_Cube IsNot Nothing AndAlso m_Cube.Active Then table = m_Cube.DataSource
            If table Is Nothing Then Return

            Dim rowAxis As List(Of THierarchy) = AxesLayout.RowAxis.Members
            Dim colAxis As List(Of THierarchy) = AxesLayout.ColumnAxis.Members
            Dim shown As List(Of TMeasure) = m_Measures.Where(Function(m) m.Visible).ToList()
            Dim rowSets As TMemberSet() = TMemberSet.ForAxis(rowAxis)
            Dim colSets As TMemberSet() = TMemberSet.ForAxis(colAxis)
            Dim rowTuples As New Dictionary(Of String, Integer())
            Dim colTuples As New Dictionary(Of String, Integer())
            Dim cells As New Dictionary(Of String, List(Of DataRow))
            If colAxis.Count = 0 Then colTuples.Add("", New Integer() {})

            For Each r As DataRow In table.Rows
                If r.RowState = DataRowState.Deleted Then Continue For
                Dim rowKey As String = TMemberSet.TupleOf(rowAxis, rowSets, r, rowTuples)
                Dim colKey As String = TMemberSet.TupleOf(colAxis, colSets, r, colTuples)
                Dim list As List(Of DataRow) = Nothing
                If Not cells.TryGetValue(rowKey & "/" & colKey, list) Then
                    list = New List(Of DataRow)
                    cells.Add(rowKey & "/" & colKey, list)
                End If
                list.Add(r)
            Next

            ' Data columns: column tuple and measure, nested as MeasurePosition says.
            Dim sortedCols As List(Of Integer()) = TMemberSet.SortTuples(colTuples.Values, colSets)
            Dim dataCols As New List(Of KeyValuePair(Of Integer(), TMeasure))
            If AxesLayout.MeasurePosition = TMeasurePosition.mpFirst Then
                For Each m As TMeasure In shown
                    For Each t As Integer() In sortedCols
                        dataCols.Add(New KeyValuePair(Of Integer(), TMeasure)(t, m))
                    Next
                Next
            Else
                For Each t As Integer() In sortedCols
                    For Each m As TMeasure In shown
                        dataCols.Add(New KeyValuePair(Of Integer(), TMeasure)(t, m))
                    Next
                Next
            End If

            For Each h As THierarchy In rowAxis
                AddColumn(h.DisplayName)
            Next
            For Each dc As KeyValuePair(Of Integer(), TMeasure) In dataCols
                Dim parts As New List(Of String)
                For i As Integer = 0 To colAxis.Count - 1
                    parts.Add(colSets(i).Captions(dc.Key(i)))
                Next
                If AxesLayout.MeasurePosition = TMeasurePosition.mpFirst Then parts.Insert(0, dc.Value.DisplayName) Else parts.Add(dc.Value.DisplayName)
                AddColumn(String.Join(" | ", parts))
            Next
            If m_View.Columns.Count = 0 Then Return

            For Each t As Integer() In TMemberSet.SortTuples(rowTuples.Values, rowSets)
                Dim values(m_View.Columns.Count - 1) As Object
                For i As Integer = 0 To rowAxis.Count - 1
                    values(i) = rowSets(i).Captions(t(i))
                Next
                Dim rowKey As String = TMemberSet.KeyOf(t)
                For j As Integer = 0 To dataCols.Count - 1
                    Dim list As List(Of DataRow) = Nothing
                    Dim text As String = ""
                    If cells.TryGetValue(rowKey & "/" & TMemberSet.KeyOf(dataCols(j).Key), list) Then
                        Dim source As TCubeMeasure = dataCols(j).Value.Source
                        text = source.FormatValue(source.Evaluate(list))
                    End If
                    values(rowAxis.Count + j) = text
                Next
                m_View.Rows.Add(values)
            Next
        End Sub

        Private Sub AddColumn(header As String)
            Dim c As New DataGridViewTextBoxColumn()
            c.HeaderText = header
            c.Name = "Column" & m_View.Columns.Count.ToString(CultureInfo.InvariantCulture)
            c.SortMode = DataGridViewColumnSortMode.NotSortable
            c.FillWeight = 1 ' the sum of all fill weights is limited, wide layouts have many columns
            m_View.Columns.Add(c)
        End Sub

        ' ---- UI layout file -------------------------------------------------------------------

        ''' <summary>Writes the control's own UI layout: toolbox visibility and width.</summary>
        Public Sub SaveAsXml(path As String)
            Dim doc As New XmlDocument()
            Dim root As XmlElement = doc.CreateElement("OLAPControlLayout")
            doc.AppendChild(root)
            root.AppendChild(doc.CreateElement("ShowToolbox")).InnerText = ShowToolbox.ToString(CultureInfo.InvariantCulture)
            root.AppendChild(doc.CreateElement("ToolboxWidth")).InnerText = m_ToolboxWidth.ToString(CultureInfo.InvariantCulture)
            doc.Save(path)
        End Sub

        ''' <summary>Reads back a file written by SaveAsXml.</summary>
        Public Sub LoadDockFrom(path As String)
            Dim doc As New XmlDocument With {.XmlResolver = Nothing}
            doc.Load(path)
            If doc.DocumentElement Is Nothing OrElse doc.DocumentElement.Name <> "OLAPControlLayout" Then Throw New InvalidDataException("Not a control layout file: " & path)
            Dim node As XmlNode = doc.DocumentElement("ShowToolbox")
            If node IsNot Nothing Then ShowToolbox = Boolean.Parse(node.InnerText)
            node = doc.DocumentElement("ToolboxWidth")
            Dim width As Integer
            If node IsNot Nothing AndAlso Integer.TryParse(node.InnerText, NumberStyles.Integer, CultureInfo.InvariantCulture, width) AndAlso width > 0 Then
                m_ToolboxWidth = width
                ApplyToolboxWidth()
            End If
        End Sub

        Private Sub Split_SplitterMoved(sender As Object, e As SplitterEventArgs)
            If Not m_ApplyingWidth Then m_ToolboxWidth = m_Split.SplitterDistance
        End Sub

        ''' <summary>Sets the splitter to the wanted toolbox width as far as the control's width allows.</summary>
        Private Sub ApplyToolboxWidth()
            Dim width As Integer = Math.Min(m_ToolboxWidth, m_Split.Width - m_Split.Panel2MinSize - m_Split.SplitterWidth)
            If width < m_Split.Panel1MinSize OrElse width = m_Split.SplitterDistance Then Return
            m_ApplyingWidth = True
            Try
                m_Split.SplitterDistance = width
            Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is InvalidOperationException
                ' Not laid out yet; the next resize tries again.
            Finally
                m_ApplyingWidth = False
            End Try
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                DetachCube()
                m_Menu.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

    ''' <summary>The members of one axis hierarchy met while rendering, in order of first appearance.</summary>
    Friend Class TMemberSet
        Friend ReadOnly Keys As New List(Of Object)
        Friend ReadOnly Captions As New List(Of String)
        Private ReadOnly m_Index As New Dictionary(Of Object, Integer)
        Private m_Rank As Integer()

        Friend Shared Function ForAxis(axis As List(Of THierarchy)) As TMemberSet()
            Dim sets(axis.Count - 1) As TMemberSet
            For i As Integer = 0 To axis.Count - 1
                sets(i) = New TMemberSet()
            Next
            Return sets
        End Function

        ''' <summary>The row's member indexes on the axis, registered in tuples; returns the tuple key.</summary>
        Friend Shared Function TupleOf(axis As List(Of THierarchy), sets As TMemberSet(), row As DataRow, tuples As Dictionary(Of String, Integer())) As String
            Dim t(axis.Count - 1) As Integer
            For i As Integer = 0 To axis.Count - 1
                Dim key As Object = Nothing
                Dim caption As String = Nothing
                axis(i).Source.GetMember(row, key, caption)
                t(i) = sets(i).IndexOf(key, caption)
            Next
            Dim k As String = KeyOf(t)
            If Not tuples.ContainsKey(k) Then tuples.Add(k, t)
            Return k
        End Function

        Friend Shared Function KeyOf(t As Integer()) As String
            Return String.Join(",", t.Select(Function(i) i.ToString(CultureInfo.InvariantCulture)))
        End Function

        ''' <summary>Tuples ordered by member key, outer hierarchy first.</summary>
        Friend Shared Function SortTuples(tuples As IEnumerable(Of Integer()), sets As TMemberSet()) As List(Of Integer())
            For Each s As TMemberSet In sets
                s.ComputeRanks()
            Next
            Dim list As List(Of Integer()) = tuples.ToList()
            list.Sort(
                Function(a, b)
                    For i As Integer = 0 To a.Length - 1
                        Dim c As Integer = sets(i).m_Rank(a(i)).CompareTo(sets(i).m_Rank(b(i)))
                        If c <> 0 Then Return c
                    Next
                    Return 0
                End Function)
            Return list
        End Function

        Private Function IndexOf(key As Object, caption As String) As Integer
            Dim i As Integer
            If Not m_Index.TryGetValue(key, i) Then
                i = Keys.Count
                m_Index.Add(key, i)
                Keys.Add(key)
                Captions.Add(caption)
            End If
            Return i
        End Function

        Private Sub ComputeRanks()
            Dim order As List(Of Integer) = Enumerable.Range(0, Keys.Count).ToList()
            order.Sort(
                Function(a, b)
                    Dim c As Integer = TCubeMeasure.CompareKeys(Keys(a), Keys(b))
                    Return If(c <> 0, c, a.CompareTo(b))
                End Function)
            ReDim m_Rank(Keys.Count - 1)
            For p As Integer = 0 To order.Count - 1
                m_Rank(order(p)) = p
            Next
        End Sub
    End Class

End Namespace
