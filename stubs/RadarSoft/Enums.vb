' Stand-in for the RadarSoft OLAP controls (TOLAPCube/TOLAPGrid/TOLAPChart).
' This file holds the enumerations shared by the cube, the grid and the chart: aggregate
' functions, calendar member types, layout areas, hierarchy states, the measure position in the
' column headers, and the export option enumerations that frmMain stores in the registry.

Namespace RadarSoft.Common

    ''' <summary>How a measure aggregates the source rows of one cell.</summary>
    Public Enum TFunction
        flSum = 0
        flCount = 1
        flDistinctCount = 2
        flAverage = 3
        flMax = 4
        flMin = 5
        flMedian = 6
    End Enum

    ''' <summary>Which part of a date/time value a calendar hierarchy groups by.</summary>
    Public Enum TBIMembersType
        ltTimeYear = 0
        ltTimeQuarter = 1
        ltTimeMonthLong = 2
        ltTimeDayOfWeekLong = 3
        ltTimeDayOfMonth = 4
        ltTimeDayOfYear = 5
        ltTimeWeekOfYear = 6
        ltTimeMonthNumber = 7
        ltTimeHour = 8
    End Enum

    ''' <summary>The two axes a hierarchy can be placed on.</summary>
    Public Enum TLayoutArea
        laRow = 0
        laColumn = 1
    End Enum

    ''' <summary>
    ''' hsNotInitialized until the hierarchy is first placed on an axis, hsActive while it stands on
    ''' an axis, hsInitialized once it has been taken off again.
    ''' </summary>
    Public Enum THierarchyState
        hsNotInitialized = 0
        hsInitialized = 1
        hsActive = 2
    End Enum

    ''' <summary>Whether the measure name comes before or after the column members in a header.</summary>
    Public Enum TMeasurePosition
        mpFirst = 0
        mpLast = 1
    End Enum

    Public Enum TSkinType
        skDefault = 0
        skBlue = 1
        skSilver = 2
        skBlack = 3
    End Enum

    Public Enum TPageOrientation
        poPortrait = 0
        poLandscape = 1
    End Enum

    Public Enum TPageBreakMode
        pbNone = 0
        pbRows = 1
        pbColumns = 2
    End Enum

    Public Enum TMeasureUnits
        muMillimeters = 0
        muCentimeters = 1
        muInches = 2
        muPoints = 3
    End Enum

End Namespace
