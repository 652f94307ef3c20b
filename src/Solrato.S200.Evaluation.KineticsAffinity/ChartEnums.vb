''' <summary>
''' Codes of the chart library that ChartUtils names: the axis scaling errors it retries on, the
''' fixed circle cursor and its colour (a COLORREF, 0x00BBGGRR).
''' </summary>
Namespace Enums
    Namespace BchartLib
        Public Enum bcErrorEC
            bcErrAxisNSBig = -16
            bcErrAxisNLBig = -17
        End Enum

        Public Enum BcCursorType
            bcCUR_Circle_Fixed_Data = 16
        End Enum
    End Namespace

    Public Enum Color
        Red = &HFF
    End Enum
End Namespace

''' <summary>
''' The chart's label ids, which are the label positions (020 BChart5 BCLP_*).
''' </summary>
Namespace XLAT
    Public Enum BChartAxisLabel As Short
        BChartAxisLabelTop = 0
        BChartAxisLabelTitle = 1
        BChartAxisLabelLeft = 3
        BChartAxisLabelBottom = 6
        BChartAxisLabelBottomUnit = 7
    End Enum
End Namespace
