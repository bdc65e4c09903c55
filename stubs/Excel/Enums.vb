' Stand-in for the enumerations of Excel's interop assembly (Microsoft.Office.Interop.Excel):
' only the members the program names, with Excel's own numbers.
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
        xlMedium = -4138
    End Enum

    ''' <summary>
    ''' Excel's XlWindowState also has xlMinimized = -4140, which this stub leaves out.
    ''' </summary>
    Public Enum XlWindowState
        xlMaximized = -4137
        xlNormal = -4143
    End Enum

    ''' <summary>
    ''' Excel's XlPageOrientation also has xlPortrait = 1; this stub declares only xlLandscape.
    ''' </summary>
    Public Enum XlPageOrientation
        xlLandscape = 2
    End Enum

    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum

    Public Enum XlVAlign
        xlVAlignBottom = -4107
    End Enum

    Public Enum XlBordersIndex
        xlEdgeTop = 8
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlPasteType
        xlPasteAll = -4104
    End Enum

    Public Enum XlPasteSpecialOperation
        xlPasteSpecialOperationNone = -4142
        xlPasteSpecialOperationMultiply = 4
    End Enum

    Public Enum XlChartType
        xlColumnClustered = 51
        xlXYScatter = -4169
    End Enum

    Public Enum XlMarkerStyle
        xlMarkerStyleSquare = 1
        xlMarkerStyleCircle = 8
        xlMarkerStyleNone = -4142
    End Enum

    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
    End Enum

    Public Enum XlAxisGroup
        xlPrimary = 1
    End Enum

    Public Enum XlChartLocation
        xlLocationAsObject = 2
    End Enum

    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
        xlColorIndexNone = -4142
    End Enum

    Public Enum XlTrendlineType
        xlLinear = -4132
    End Enum

    Public Enum XlLegendPosition
        xlLegendPositionBottom = -4107
    End Enum

    Public Enum XlLookAt
        xlWhole = 1
        xlPart = 2
    End Enum

    Public Enum XlSearchOrder
        xlByRows = 1
    End Enum

    Public Enum XlCutCopyMode
        xlCopy = 1
    End Enum

    Public Enum XlCalculation
        xlCalculationAutomatic = -4105
    End Enum

End Namespace
