' Stand-in for the RadarSoft OLAP controls (TOLAPCube/TOLAPGrid/TOLAPChart).
' This file holds what a grid or chart keeps of the cube for itself: its own dimensions,
' hierarchies (with their layout state) and measures (with their visibility), and the axes
' layout (row axis, column axis, measure position in the column headers).

Namespace RadarSoft.WinForms

    ''' <summary>A hierarchy as one control sees it.</summary>
    Public Class THierarchy
        Private m_State As THierarchyState = THierarchyState.hsNotInitialized

        Friend Sub New(dimension As TDimension, source As TCubeHierarchy)
            Me.Dimension = dimension
            Me.Source = source
        End Sub

        Friend ReadOnly Property Dimension As TDimension
        Friend ReadOnly Property Source As TCubeHierarchy

        Public ReadOnly Property DisplayName As String
            Get
                Return Source.DisplayName
            End Get
        End Property

        Public Property State As THierarchyState
            Get
                Return m_State
            End Get
            Friend Set(value As THierarchyState)
                m_State = value
            End Set
        End Property
    End Class

    Public Class THierarchies
        Inherits ReadOnlyCollection(Of THierarchy)

        Friend Sub New(items As IList(Of THierarchy))
            MyBase.New(items)
        End Sub
    End Class

    ''' <summary>A dimension as one control sees it.</summary>
    Public Class TDimension
        Friend Sub New(grid As TCustomOLAPControl, source As TCubeDimension)
            Me.Grid = grid
            Me.DisplayName = source.DisplayName
            Dim list As New List(Of THierarchy)
            For Each h As TCubeHierarchy In source.Hierarchies
                list.Add(New THierarchy(Me, h))
            Next
            Hierarchies = New THierarchies(list)
        End Sub

        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property Hierarchies As THierarchies
        Public ReadOnly Property Grid As TCustomOLAPControl
    End Class

    Public Class TDimensions
        Inherits ReadOnlyCollection(Of TDimension)

        Friend Sub New(items As IList(Of TDimension))
            MyBase.New(items)
        End Sub

        ''' <summary>The first hierarchy, in any dimension, with that display name; Nothing if none.</summary>
        Public Function FindHierarchyByDisplayName(name As String) As THierarchy
            For Each d As TDimension In Me
                For Each h As THierarchy In d.Hierarchies
                    If h.DisplayName = name Then Return h
                Next
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>A measure as one control sees it; shown in the grid while Visible.</summary>
    Public Class TMeasure
        Private m_Visible As Boolean

        Friend Sub New(grid As TCustomOLAPControl, source As TCubeMeasure)
            Me.Grid = grid
            Me.Source = source
        End Sub

        Friend ReadOnly Property Source As TCubeMeasure
        ''' <summary>The area the measure was last pivoted to; kept, not used for the layout.</summary>
        Friend Property Area As TLayoutArea = TLayoutArea.laColumn
        Public ReadOnly Property Grid As TCustomOLAPControl

        Public ReadOnly Property DisplayName As String
            Get
                Return Source.DisplayName
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return m_Visible
            End Get
            Set(value As Boolean)
                If value = m_Visible Then Return
                m_Visible = value
                Grid.Recalculate()
            End Set
        End Property

        ''' <summary>True while the measure is shown, the same as Visible.</summary>
        Public ReadOnly Property IsActive As Boolean
            Get
                Return m_Visible
            End Get
        End Property
    End Class

    Public Class TMeasures
        Inherits ReadOnlyCollection(Of TMeasure)

        Friend Sub New(items As IList(Of TMeasure))
            MyBase.New(items)
        End Sub

        Public Function FindByDisplayName(name As String) As TMeasure
            For Each m As TMeasure In Me
                If m.DisplayName = name Then Return m
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>The hierarchies on one axis, outermost first (a live, read-only view).</summary>
    Public Class TAxis
        Inherits ReadOnlyCollection(Of THierarchy)

        Friend Sub New(items As List(Of THierarchy))
            MyBase.New(items)
            Me.Members = items
        End Sub

        Friend ReadOnly Property Members As List(Of THierarchy)
    End Class

    Public Class TAxesLayout
        Private ReadOnly m_Grid As TCustomOLAPControl
        Private m_Position As TMeasurePosition = TMeasurePosition.mpLast

        Friend Sub New(grid As TCustomOLAPControl)
            m_Grid = grid
            RowAxis = New TAxis(New List(Of THierarchy))
            ColumnAxis = New TAxis(New List(Of THierarchy))
        End Sub

        Public ReadOnly Property RowAxis As TAxis
        Public ReadOnly Property ColumnAxis As TAxis

        ''' <summary>mpFirst: "Measure | Column members" headers; mpLast: "Column members | Measure".</summary>
        Public Property MeasurePosition As TMeasurePosition
            Get
                Return m_Position
            End Get
            Set(value As TMeasurePosition)
                If value = m_Position Then Return
                m_Position = value
                m_Grid.Recalculate()
            End Set
        End Property

        Friend Function AxisOf(area As TLayoutArea) As TAxis
            Return If(area = TLayoutArea.laRow, RowAxis, ColumnAxis)
        End Function

        Friend Sub Clear()
            RowAxis.Members.Clear()
            ColumnAxis.Members.Clear()
        End Sub
    End Class

End Namespace
