' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by CompareXLS (CCompareExcel, frmCompareMultipleXLS). The constants callers compare with.

''' <summary>
''' Horizontal alignment of a cell, as Range.HorizontalAlignment returns it.
''' </summary>
Public Enum XlHAlign
    xlHAlignCenter = -4108
    xlHAlignCenterAcrossSelection = 7
    xlHAlignDistributed = -4117
    xlHAlignFill = 5
    xlHAlignGeneral = 1
    xlHAlignJustify = -4130
    xlHAlignLeft = -4131
    xlHAlignRight = -4152
End Enum

''' <summary>
''' Underline of a font, as Font.Underline returns it.
''' </summary>
Public Enum XlUnderlineStyle
    xlUnderlineStyleNone = -4142
    xlUnderlineStyleSingle = 2
    xlUnderlineStyleDouble = -4119
    xlUnderlineStyleSingleAccounting = 4
    xlUnderlineStyleDoubleAccounting = 5
End Enum
