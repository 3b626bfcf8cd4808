' Stand-in for the RadarSoft OLAP controls (TOLAPCube/TOLAPGrid/TOLAPChart).
' This file holds the export settings of a grid or chart (skin, page, captions and the look of
' each kind of cell). They are only stored, so frmMain can keep them in the registry.

Namespace RadarSoft.WinForms

    ''' <summary>The look of one kind of exported cell.</summary>
    Public Class TCellView
        Public Property AlignLine As StringAlignment = StringAlignment.Center
        Public Property AlignText As StringAlignment = StringAlignment.Near
        Public Property Background As Color = Color.White
        Public Property BorderColor As Color = Color.Silver
        Public Property ForeColor As Color = Color.Black
        Public Property Font As System.Drawing.Font = Control.DefaultFont
    End Class

    Public Class TExportOptions
        Private m_Author As String = ""
        Private m_Title As String = ""

        Public Property Author As String
            Get
                Return m_Author
            End Get
            Set(value As String)
                m_Author = If(value, "")
            End Set
        End Property

        Public Property Title As String
            Get
                Return m_Title
            End Get
            Set(value As String)
                m_Title = If(value, "")
            End Set
        End Property

        Public Property PageOrientation As TPageOrientation = TPageOrientation.poPortrait
        Public Property PageBreakeMode As TPageBreakMode = TPageBreakMode.pbNone
        Public Property PrintColCaptions As Boolean = True
        Public Property PrintRowCaptions As Boolean = True
        Public Property Unit As TMeasureUnits = TMeasureUnits.muMillimeters
        Public ReadOnly Property CellCaptionView As New TCellView()
        Public ReadOnly Property CellDataTotalView As New TCellView()
        Public ReadOnly Property CellDataView As New TCellView()
        Public ReadOnly Property CellGroupView As New TCellView()
        Public ReadOnly Property CellMemberTotalView As New TCellView()
        Public ReadOnly Property CellMemberView As New TCellView()
    End Class

    Public Class TOLAPExport
        Public Property Skin As TSkinType = TSkinType.skDefault
        Public ReadOnly Property Options As New TExportOptions()
    End Class

End Namespace
