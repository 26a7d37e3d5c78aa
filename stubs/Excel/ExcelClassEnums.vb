' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by BradeVik's cExcelClass. The constants it passes, with Excel's own numbers.

''' <summary>
''' Orientation of the printed page.
''' </summary>
Public Enum XlPageOrientation
    xlPortrait = 1
    xlLandscape = 2
End Enum

''' <summary>
''' Paper sizes of the printed page.
''' </summary>
Public Enum XlPaperSize
    xlPaperLetter = 1
    xlPaperLegal = 5
    xlPaperA3 = 8
    xlPaperA4 = 9
End Enum

''' <summary>
''' Vertical alignment of a cell.
''' </summary>
Public Enum XlVAlign
    xlVAlignBottom = -4107
    xlVAlignCenter = -4108
    xlVAlignTop = -4160
End Enum

''' <summary>
''' State of the instance's window.
''' </summary>
Public Enum XlWindowState
    xlMaximized = -4137
    xlMinimized = -4140
    xlNormal = -4143
End Enum

''' <summary>
''' Line style of a cell border.
''' </summary>
Public Enum XlLineStyle
    xlContinuous = 1
    xlDash = -4115
    xlDashDot = 4
    xlDashDotDot = 5
    xlDot = -4118
    xlDouble = -4119
    xlSlantDashDot = 13
    xlLineStyleNone = -4142
End Enum

''' <summary>
''' Which border of a range: the four outer edges, the lines between its cells, the diagonals.
''' </summary>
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

''' <summary>
''' Weight of a cell border.
''' </summary>
Public Enum XlBorderWeight
    xlHairline = 1
    xlThin = 2
    xlMedium = -4138
    xlThick = 4
End Enum

''' <summary>
''' Fill pattern of a cell. The positive numbers are also the pattern numbers of the file format.
''' </summary>
Public Enum XlPattern
    xlPatternAutomatic = -4105
    xlPatternChecker = 9
    xlPatternCrissCross = 16
    xlPatternDown = -4121
    xlPatternGray16 = 17
    xlPatternGray25 = -4124
    xlPatternGray50 = -4125
    xlPatternGray75 = -4126
    xlPatternGray8 = 18
    xlPatternGrid = 15
    xlPatternHorizontal = -4128
    xlPatternLightDown = 13
    xlPatternLightHorizontal = 11
    xlPatternLightUp = 14
    xlPatternLightVertical = 12
    xlPatternNone = -4142
    xlPatternSemiGray75 = 10
    xlPatternSolid = 1
    xlPatternUp = -4162
    xlPatternVertical = -4166
End Enum
