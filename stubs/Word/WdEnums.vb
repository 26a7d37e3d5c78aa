' Stand-in for Microsoft Word (a host program; there is no COM here), used by BradeVik's cWordPrintNet
' and cSpellCheck: the Wd... enumerations those files name, with the members they name.

Public Enum WdWindowState
    wdWindowStateNormal = 0
    wdWindowStateMaximize
    wdWindowStateMinimize
End Enum

Public Enum WdSeekView
    wdSeekMainDocument
    wdSeekCurrentPageHeader
    wdSeekCurrentPageFooter
End Enum

Public Enum WdUnits
    wdCharacter
    wdLine
    wdRow
    wdCell
    wdStory
End Enum

Public Enum WdMovementType
    wdMove
    wdExtend
End Enum

Public Enum WdInformation
    wdWithInTable
    wdVerticalPositionRelativeToPage
End Enum

Public Enum WdTableFieldSeparator
    wdSeparateByDefaultListSeparator
End Enum

Public Enum WdBorderType
    wdBorderLeft
    wdBorderRight
    wdBorderTop
    wdBorderBottom
    wdBorderHorizontal
    wdBorderVertical
    wdBorderDiagonalDown
    wdBorderDiagonalUp
End Enum

Public Enum WdLineStyle
    wdLineStyleNone
End Enum

Public Enum WdSaveOptions
    wdDoNotSaveChanges
End Enum

Public Enum WdDefaultTableBehavior
    wdWord9TableBehavior
End Enum

Public Enum WdAutoFitBehavior
    wdAutoFitFixed
End Enum

Public Enum WdRowHeightRule
    wdRowHeightExactly
End Enum

Public Enum WdRelativeVerticalPosition
    wdRelativeVerticalPositionPage
End Enum

Public Enum WdSpecialPane
    wdPaneNone
End Enum

Public Enum WdViewType
    wdNormalView
    wdOutlineView
    wdPrintView
End Enum

Public Enum WdFieldType
    wdFieldPage
End Enum
