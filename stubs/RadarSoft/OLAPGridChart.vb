' Stand-in for the RadarSoft OLAP controls (TOLAPCube/TOLAPGrid/TOLAPChart).
' This file holds the two controls frmMain places on its tabs. Both render through the shared
' base TCustomOLAPControl; the chart shows its layout as a table, like the grid.

Namespace RadarSoft.WinForms.Grid

    Public Class TOLAPGrid
        Inherits TCustomOLAPControl
    End Class

End Namespace

Namespace RadarSoft.WinForms.GridChart

    Public Class TOLAPChart
        Inherits TCustomOLAPControl
    End Class

End Namespace
