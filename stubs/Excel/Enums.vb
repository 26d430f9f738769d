' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel) used by the add-in: the enums it names, with Excel's values.
Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Each enum has only some of Excel's members, at Excel's values, so code that names any other
    ''' member does not compile against this stub, unlike Excel.
    ''' </summary>
    Public Enum Constants
        xlAutomatic = -4105
        xlBottom = -4107
        xlContext = -5002
        xlGeneral = 1
        xlLastCell = 11
        xlNone = -4142
        xlRight = -4152
    End Enum

    Public Enum XlApplicationInternational
        xlListSeparator = 5
    End Enum

    Public Enum XlAxisGroup
        xlPrimary = 1
    End Enum

    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
    End Enum

    Public Enum XlBordersIndex
        xlDiagonalDown = 5
        xlDiagonalUp = 6
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
    End Enum

    Public Enum XlCellType
        xlCellTypeLastCell = 11
    End Enum

    Public Enum XlChartLocation
        xlLocationAsObject = 2
    End Enum

    Public Enum XlChartType
        xlColumnClustered = 51
        xlLine = 4
        xlStockHLC = 88
        xlStockOHLC = 89
    End Enum

    Public Enum XlConditionValueTypes
        xlConditionValueLowestValue = 1
        xlConditionValueHighestValue = 2
        xlConditionValuePercentile = 5
    End Enum

    Public Enum XlContainsOperator
        xlContains = 0
    End Enum

    Public Enum XlDataBarAxisPosition
        xlDataBarAxisAutomatic = 0
    End Enum

    Public Enum XlDataBarBorderType
        xlDataBarBorderNone = 0
        xlDataBarBorderSolid = 1
    End Enum

    Public Enum XlDataBarFillType
        xlDataBarFillGradient = 1
    End Enum

    Public Enum XlDataBarNegativeColorType
        xlDataBarColor = 0
    End Enum

    Public Enum XlDirection
        xlDown = -4121
        xlToLeft = -4159
        xlToRight = -4161
        xlUp = -4162
    End Enum

    Public Enum XlDisplayUnit
        xlHundreds = -2
        xlThousands = -3
        xlMillions = -6
        xlMillionMillions = -10
    End Enum

    Public Enum XlFormatConditionOperator
        xlEqual = 3
    End Enum

    Public Enum XlFormatConditionType
        xlCellValue = 1
        xlTextString = 9
    End Enum

    Public Enum XlLegendPosition
        xlLegendPositionTop = -4160
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDot = -4118
    End Enum

    Public Enum XlPasteType
        xlPasteFormats = -4122
    End Enum

    Public Enum XlPattern
        xlPatternLinearGradient = 4000
    End Enum

    Public Enum XlPlacement
        xlMove = 2
    End Enum

    Public Enum XlReferenceStyle
        xlA1 = 1
        xlR1C1 = -4150
    End Enum

    Public Enum XlThemeColor
        xlThemeColorDark1 = 1
    End Enum

    Public Enum XlTrendlineType
        xlExponential = 5
        xlLinear = -4132
        xlLogarithmic = -4133
        xlPolynomial = 3
        xlPower = 4
        xlMovingAvg = 6
    End Enum

    Public Enum XlColorIndex
        xlColorIndexNone = -4142
    End Enum

    Public Enum XlUnderlineStyle
        xlUnderlineStyleNone = -4142
    End Enum

End Namespace
