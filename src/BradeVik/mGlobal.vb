' Assembly-wide helpers: a program identifier constant, a thin wrapper that forwards text lookups
' to cLangInitialize, and enumerations for page orientation, range borders, range alignment,
' report setup options, color settings and lookup types. Every enumeration here starts at 1, so a
' variable that was never assigned holds 0 and matches none of its named members.
Option Explicit On

Imports BrabetiaUtils

Public Module mGlobal
    ''' <summary>
    ''' Friend scope keeps this identifier visible only inside this assembly.
    ''' </summary>
    Friend Const gsProgramId As String = "GENUT"

    ''' <summary>
    ''' Passes sStr through unchanged and returns whatever cLangInitialize.GetLangString gives back,
    ''' so callers in this assembly don't reference that class directly.
    ''' </summary>
    Friend Function GetLangString(sStr As String) As String
        GetLangString = cLangInitialize.GetLangString(sStr)
    End Function

    Public Enum Orientation
        xlLandscape = 1
        xlPortrait = 2
    End Enum

    Public Enum RangeBorderIndex
        xlDiagonalDown = 1
        xlDiagonalUp = 2
        xlEdgeBottom = 3
        xlEdgeLeft = 4
        xlEdgeRight = 5
        xlEdgeTop = 6
        xlInsideHorizontal = 7
        xlInsideVertical = 8
    End Enum

    ''' <summary>
    ''' Values run contiguously from 1 to 20, so a valid pattern can be checked with a simple range
    ''' test.
    ''' </summary>
    Public Enum RangeBorderPattern 'Int32
        xlPatternAutomatic = 1
        xlPatternChecker = 2
        xlPatternCrissCross = 3
        xlPatternDown = 4
        xlPatternGray16 = 5
        xlPatternGray25 = 6
        xlPatternGray50 = 7
        xlPatternGray75 = 8
        xlPatternGray8 = 9
        xlPatternGrid = 10
        xlPatternHorizontal = 11
        xlPatternLightDown = 12
        xlPatternLightHorizontal = 13
        xlPatternLightUp = 14
        xlPatternLightVertical = 15
        xlPatternNone = 16
        xlPatternSemiGray75 = 17
        xlPatternSolid = 18
        xlPatternUp = 19
        xlPatternVertical = 20
    End Enum

    Public Enum RangeBorderStyle
        xlContinuous = 1
        xlDash = 2
        xlDashDot = 3
        xlDashDotDot = 4
        xlDot = 5
        xlDouble = 6
        xlStyleNone = 7
        xlSlantDastDot = 8
    End Enum

    Public Enum RangeBorderWeight
        xlHairline = 1
        xlMedium = 2
        xlThin = 3
        xlThick = 4
    End Enum

    Public Enum RangeHzAlignment
        xlHzLeft = 1
        xlHzRight = 2
        xlHzCenter = 3
    End Enum

    Public Enum RangeVrAlignment
        xlVrLeft = 1
        xlVrRight = 2
        xlVrCenter = 3
    End Enum
    Public Enum EnumReportSetupOptions
        UserName = 1
        HeaderInfo = 2
        CustomerLogo = 3
        HeaderFont = 4
        DetailFont = 5
        DisplayPageOptions = 6
    End Enum

    ''' <summary>
    ''' The eleven settings are numbered 1 to 11 with no gaps.
    ''' </summary>
    Public Enum  EnumColorSettings
        AlternateOddRowColor = 1
        AlternateEvenRowColor = 2
        SelectionForeColor = 3
        SelectionBackColor = 4
        ReadOnlyColumnForeColor = 5
        ReadOnlyColumnBackColor = 6
        SortedColumnHeaderColor = 7
        UnSortedColumnHeaderColor = 8
        TextboxForeColor = 9
        TextboxBackColor = 10
        ValueChangedColor = 11
    End Enum

    ''' <summary>
    ''' Only two lookup kinds exist, so any value other than 1 or 2 names no lookup type.
    ''' </summary>
    Public Enum EnumLookupType
        Ingredient = 1
        Nutrient = 2
    End Enum
End Module
