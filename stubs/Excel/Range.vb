' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by CompareXLS (CCompareExcel, frmCompareMultipleXLS): a block of cells on one sheet, read
' and changed through NPOI.

Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel

''' <summary>
''' A block of cells from (Row, Column) to (LastRow, LastColumn), 1-based. Its kind tells how the
''' default Item and Count treat it: as cells, as a list of rows or as a list of columns.
''' </summary>
Partial Public Class Range

    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    Private moSheet As Worksheet
    Private miRow1 As Integer
    Private miCol1 As Integer
    Private miRow2 As Integer
    Private miCol2 As Integer
    Private meKind As RangeKind

    Friend Sub New(ByVal oSheet As Worksheet, ByVal iRow1 As Integer, ByVal iCol1 As Integer, ByVal iRow2 As Integer, ByVal iCol2 As Integer, ByVal eKind As RangeKind)
        moSheet = oSheet
        miRow1 = iRow1
        miCol1 = iCol1
        miRow2 = iRow2
        miCol2 = iCol2
        meKind = eKind
    End Sub

    Friend ReadOnly Property Sheet() As Worksheet
        Get
            Return moSheet
        End Get
    End Property

    Friend ReadOnly Property LastRow() As Integer
        Get
            Return miRow2
        End Get
    End Property

    Friend ReadOnly Property LastColumn() As Integer
        Get
            Return miCol2
        End Get
    End Property

#Region "Parts of the range"

    ''' <summary>
    ''' Cells: the cell at (RowIndex, ColumnIndex) counted from the range's top-left cell, also
    ''' outside the range. Rows: row RowIndex of the range. Columns: column RowIndex of the range,
    ''' or the columns named by letters such as "A:C". Setting it sets the value of those cells.
    ''' </summary>
    Default Public Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
        Get
            Return ItemRange(RowIndex, ColumnIndex)
        End Get
        Set(ByVal value As Object)
            ItemRange(RowIndex, ColumnIndex).SetValue(value)
        End Set
    End Property

    Private Function ItemRange(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Range
        Dim iRow As Integer
        Dim iCol As Integer
        Select Case meKind
            Case RangeKind.Rows
                iRow = miRow1 + CInt(RowIndex) - 1
                Return New Range(moSheet, iRow, miCol1, iRow, miCol2, RangeKind.Rows)
            Case RangeKind.Columns
                If TypeOf RowIndex Is String Then
                    Dim sParts() As String = CStr(RowIndex).Split(":"c)
                    Return New Range(moSheet, miRow1, miCol1 + ColumnNumber(sParts(0)) - 1, miRow2, miCol1 + ColumnNumber(sParts(sParts.Length - 1)) - 1, RangeKind.Columns)
                End If
                iCol = miCol1 + CInt(RowIndex) - 1
                Return New Range(moSheet, miRow1, iCol, miRow2, iCol, RangeKind.Columns)
            Case Else
                iRow = miRow1 + CInt(RowIndex) - 1
                iCol = miCol1 + CInt(ColumnIndex) - 1
                Return New Range(moSheet, iRow, iCol, iRow, iCol, RangeKind.Cells)
        End Select
    End Function

    ''' <summary>
    ''' The 1-based number of a column written in letters: A is 1, Z 26, AA 27.
    ''' </summary>
    Private Shared Function ColumnNumber(ByVal sLetters As String) As Integer
        Dim iNumber As Integer = 0
        For Each cLetter As Char In sLetters.Trim().ToUpperInvariant()
            iNumber = iNumber * 26 + (AscW(cLetter) - AscW("A"c) + 1)
        Next
        Return iNumber
    End Function

    Public ReadOnly Property Cells() As Range
        Get
            Return New Range(moSheet, miRow1, miCol1, miRow2, miCol2, RangeKind.Cells)
        End Get
    End Property

    Public ReadOnly Property Rows() As Range
        Get
            Return New Range(moSheet, miRow1, miCol1, miRow2, miCol2, RangeKind.Rows)
        End Get
    End Property

    Public ReadOnly Property Columns() As Range
        Get
            Return New Range(moSheet, miRow1, miCol1, miRow2, miCol2, RangeKind.Columns)
        End Get
    End Property

    Public ReadOnly Property EntireRow() As Range
        Get
            Return New Range(moSheet, miRow1, 1, miRow2, moSheet.MaxColumns, RangeKind.Rows)
        End Get
    End Property

    Public ReadOnly Property EntireColumn() As Range
        Get
            Return New Range(moSheet, 1, miCol1, moSheet.MaxRows, miCol2, RangeKind.Columns)
        End Get
    End Property

    ''' <summary>
    ''' Cells, rows or columns in the range, after its kind; 0 for an empty used range.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Dim iRows As Integer = Math.Max(0, miRow2 - miRow1 + 1)
            Dim iCols As Integer = Math.Max(0, miCol2 - miCol1 + 1)
            Select Case meKind
                Case RangeKind.Rows
                    Return iRows
                Case RangeKind.Columns
                    Return iCols
                Case Else
                    Return iRows * iCols
            End Select
        End Get
    End Property

    Public ReadOnly Property Row() As Integer
        Get
            Return miRow1
        End Get
    End Property

    Public ReadOnly Property Column() As Integer
        Get
            Return miCol1
        End Get
    End Property

#End Region

#Region "The top-left cell"

    Friend Function FirstCell() As ICell
        Return moSheet.GetCell(miRow1, miCol1)
    End Function

    ''' <summary>
    ''' The style of the top-left cell; a cell the sheet does not hold has the workbook's default.
    ''' </summary>
    Friend Function FirstCellStyle() As ICellStyle
        Dim oCell As ICell = FirstCell()
        If oCell Is Nothing Then
            Return moSheet.Workbook.Book.GetCellStyleAt(0)
        End If
        Return oCell.CellStyle
    End Function

    ''' <summary>
    ''' The value as displayed, with its number format applied.
    ''' </summary>
    Public ReadOnly Property Text() As Object
        Get
            Return moSheet.Workbook.DisplayText(FirstCell())
        End Get
    End Property

    Public ReadOnly Property Font() As Font
        Get
            Return New Font(Me)
        End Get
    End Property

    Public ReadOnly Property Interior() As Interior
        Get
            Return New Interior(Me)
        End Get
    End Property

    ''' <summary>
    ''' Excel's horizontal alignments with NPOI's; any other is General on both sides.
    ''' </summary>
    Private Shared ReadOnly moAlignments As New Dictionary(Of XlHAlign, NPOI.SS.UserModel.HorizontalAlignment) From { _
        {XlHAlign.xlHAlignLeft, NPOI.SS.UserModel.HorizontalAlignment.Left}, _
        {XlHAlign.xlHAlignCenter, NPOI.SS.UserModel.HorizontalAlignment.Center}, _
        {XlHAlign.xlHAlignRight, NPOI.SS.UserModel.HorizontalAlignment.Right}, _
        {XlHAlign.xlHAlignFill, NPOI.SS.UserModel.HorizontalAlignment.Fill}, _
        {XlHAlign.xlHAlignJustify, NPOI.SS.UserModel.HorizontalAlignment.Justify}, _
        {XlHAlign.xlHAlignCenterAcrossSelection, NPOI.SS.UserModel.HorizontalAlignment.CenterSelection}, _
        {XlHAlign.xlHAlignDistributed, NPOI.SS.UserModel.HorizontalAlignment.Distributed}}

    Public Property HorizontalAlignment() As Object
        Get
            Dim eAlign As NPOI.SS.UserModel.HorizontalAlignment = FirstCellStyle().Alignment
            For Each oPair As KeyValuePair(Of XlHAlign, NPOI.SS.UserModel.HorizontalAlignment) In moAlignments
                If oPair.Value = eAlign Then
                    Return oPair.Key
                End If
            Next
            Return XlHAlign.xlHAlignGeneral
        End Get
        Set(ByVal value As Object)
            SetHorizontalAlignment(value)
        End Set
    End Property

    ''' <summary>
    ''' Nothing when the cell has no comment.
    ''' </summary>
    Public ReadOnly Property Comment() As Comment
        Get
            Dim oCell As ICell = FirstCell()
            If oCell Is Nothing OrElse oCell.CellComment Is Nothing Then
                Return Nothing
            End If
            Return New Comment(oCell.CellComment.String.String)
        End Get
    End Property

    Public Property NumberFormat() As Object
        Get
            Return FirstCellStyle().GetDataFormatString()
        End Get
        Set(ByVal value As Object)
            SetNumberFormat(value)
        End Set
    End Property

    Public ReadOnly Property HasFormula() As Object
        Get
            Dim oCell As ICell = FirstCell()
            Return oCell IsNot Nothing AndAlso oCell.CellType = CellType.Formula
        End Get
    End Property

    ''' <summary>
    ''' The formula with its leading "=", or the constant as typed.
    ''' </summary>
    Public ReadOnly Property FormulaLocal() As Object
        Get
            Dim oCell As ICell = FirstCell()
            If oCell Is Nothing Then
                Return ""
            End If
            Select Case oCell.CellType
                Case CellType.Formula
                    Return "=" & oCell.CellFormula
                Case CellType.Numeric
                    Return CStr(oCell.NumericCellValue)
                Case CellType.Boolean
                    Return If(oCell.BooleanCellValue, "TRUE", "FALSE")
                Case CellType.String
                    Return oCell.StringCellValue
                Case CellType.Error
                    Return FormulaError.ForInt(oCell.ErrorCellValue).String
                Case Else
                    Return ""
            End Select
        End Get
    End Property

#End Region

#Region "Changes to every cell, row or column of the range"

    ''' <summary>
    ''' The cells of the range, made where the sheet has none yet.
    ''' </summary>
    Friend Function CreatedCells() As List(Of ICell)
        Dim oCells As New List(Of ICell)
        Dim iRow As Integer
        Dim iCol As Integer
        For iRow = miRow1 To miRow2
            For iCol = miCol1 To miCol2
                oCells.Add(moSheet.GetOrCreateCell(iRow, iCol))
            Next
        Next
        Return oCells
    End Function

    ''' <summary>
    ''' Gives every cell of the range a style like its own with one change.
    ''' </summary>
    Friend Sub ChangeStyle(ByVal sChangeKey As String, ByVal oApply As Action(Of ICellStyle))
        For Each oCell As ICell In CreatedCells()
            oCell.CellStyle = moSheet.Workbook.DerivedStyle(oCell.CellStyle, sChangeKey, oApply)
        Next
    End Sub

    Private Sub SetValue(ByVal value As Object)
        For Each oCell As ICell In CreatedCells()
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                oCell.SetBlank()
            ElseIf TypeOf value Is String Then
                oCell.SetCellValue(CStr(value))
            ElseIf TypeOf value Is Boolean Then
                oCell.SetCellValue(CBool(value))
            ElseIf IsNumeric(value) Then
                oCell.SetCellValue(CDbl(value))
            Else
                oCell.SetCellValue(value.ToString())
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hides or shows whole rows (a range of rows) or whole columns (a range of columns).
    ''' </summary>
    Public WriteOnly Property Hidden() As Boolean
        Set(ByVal value As Boolean)
            Dim i As Integer
            If meKind = RangeKind.Columns Then
                For i = miCol1 To miCol2
                    moSheet.Sheet.SetColumnHidden(i - 1, value)
                Next
            Else
                For i = miRow1 To miRow2
                    moSheet.GetOrCreateRow(i).ZeroHeight = value
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' The width of each column of the range, in characters.
    ''' </summary>
    Public WriteOnly Property ColumnWidth() As Object
        Set(ByVal value As Object)
            Dim i As Integer
            For i = miCol1 To miCol2
                moSheet.Sheet.SetColumnWidth(i - 1, CInt(CDbl(value) * 256))
            Next
        End Set
    End Property

    ''' <summary>
    ''' Widens or narrows each column of the range to its longest displayed text.
    ''' </summary>
    Public Sub AutoFit()
        Dim i As Integer
        For i = miCol1 To miCol2
            moSheet.Sheet.AutoSizeColumn(i - 1)
        Next
    End Sub

#End Region

End Class

''' <summary>
''' The font of a range's top-left cell. A property whose value differs between parts of the
''' cell's text (rich text runs) reads as DBNull, as in Excel.
''' </summary>
Partial Public Class Font

    Private moRange As Range

    Friend Sub New(ByVal oRange As Range)
        moRange = oRange
    End Sub

    Private ReadOnly Property Book() As IWorkbook
        Get
            Return moRange.Sheet.Workbook.Book
        End Get
    End Property

    ''' <summary>
    ''' The fonts the cell's text is shown in: the cell's own font and those of its text runs.
    ''' </summary>
    Private Function FontsUsed() As List(Of IFont)
        Dim oFonts As New List(Of IFont)
        Dim oCellFont As IFont = moRange.FirstCellStyle().GetFont(Book)
        Dim oCell As ICell = moRange.FirstCell()
        Dim iRuns As Integer = 0
        Dim i As Integer
        If oCell IsNot Nothing AndAlso oCell.CellType = CellType.String Then
            Dim oText As IRichTextString = oCell.RichStringCellValue
            iRuns = oText.NumFormattingRuns
            If iRuns > 0 AndAlso oText.GetIndexOfFormattingRun(0) > 0 Then
                oFonts.Add(oCellFont)
            End If
            For i = 0 To iRuns - 1
                If TypeOf oText Is HSSFRichTextString Then
                    oFonts.Add(Book.GetFontAt(CType(oText, HSSFRichTextString).GetFontOfFormattingRun(i)))
                Else
                    Dim oRunFont As IFont = CType(oText, XSSFRichTextString).GetFontOfFormattingRun(i)
                    oFonts.Add(If(oRunFont, oCellFont))
                End If
            Next
        End If
        If iRuns = 0 Then
            oFonts.Add(oCellFont)
        End If
        Return oFonts
    End Function

    ''' <summary>
    ''' The value all fonts used agree on, else DBNull.
    ''' </summary>
    Private Function Common(ByVal oValueOf As Func(Of IFont, Object)) As Object
        Dim oFonts As List(Of IFont) = FontsUsed()
        Dim oValue As Object = oValueOf(oFonts(0))
        For Each oFont As IFont In oFonts
            If Not oValueOf(oFont).Equals(oValue) Then
                Return DBNull.Value
            End If
        Next
        Return oValue
    End Function

    Public Property Name() As Object
        Get
            Return Common(Function(f) f.FontName)
        End Get
        Set(ByVal value As Object)
            SetName(value)
        End Set
    End Property

    Public Property Size() As Object
        Get
            Return Common(Function(f) f.FontHeightInPoints)
        End Get
        Set(ByVal value As Object)
            SetSize(value)
        End Set
    End Property

    Public Property Italic() As Object
        Get
            Return Common(Function(f) f.IsItalic)
        End Get
        Set(ByVal value As Object)
            SetItalic(value)
        End Set
    End Property

    ''' <summary>
    ''' The colour as Excel's number, R + G * 256 + B * 65536; automatic counts as black.
    ''' </summary>
    Public Property Color() As Object
        Get
            Return Common(Function(f) ColorNumber(f))
        End Get
        Set(ByVal value As Object)
            SetColor(value)
        End Set
    End Property

    Private Function ColorNumber(ByVal oFont As IFont) As Object
        Dim bRGB() As Byte = Nothing
        If TypeOf oFont Is XSSFFont Then
            Dim oColor As XSSFColor = CType(oFont, XSSFFont).GetXSSFColor()
            If oColor IsNot Nothing AndAlso Not oColor.IsAuto Then
                bRGB = oColor.GetRGBWithTint()
            End If
        Else
            Dim oColor As NPOI.HSSF.Util.HSSFColor = CType(Book, HSSFWorkbook).GetCustomPalette().GetColor(oFont.Color)
            If oColor IsNot Nothing AndAlso oFont.Color <> NPOI.HSSF.Util.HSSFColor.Automatic.Index Then
                bRGB = oColor.GetTriplet()
            End If
        End If
        If bRGB Is Nothing Then
            Return 0.0R
        End If
        Return CDbl(bRGB(0)) + CDbl(bRGB(1)) * 256 + CDbl(bRGB(2)) * 65536
    End Function

    Public ReadOnly Property Underline() As Object
        Get
            Return Common(Function(f) UnderlineStyle(f.Underline))
        End Get
    End Property

    Private Shared Function UnderlineStyle(ByVal eUnderline As FontUnderlineType) As Object
        Select Case eUnderline
            Case FontUnderlineType.Single
                Return XlUnderlineStyle.xlUnderlineStyleSingle
            Case FontUnderlineType.Double
                Return XlUnderlineStyle.xlUnderlineStyleDouble
            Case FontUnderlineType.SingleAccounting
                Return XlUnderlineStyle.xlUnderlineStyleSingleAccounting
            Case FontUnderlineType.DoubleAccounting
                Return XlUnderlineStyle.xlUnderlineStyleDoubleAccounting
            Case Else
                Return XlUnderlineStyle.xlUnderlineStyleNone
        End Select
    End Function

    ''' <summary>
    ''' Setting it makes every cell of the range bold or not, in an otherwise equal font.
    ''' </summary>
    Public Property Bold() As Object
        Get
            Return Common(Function(f) f.IsBold)
        End Get
        Set(ByVal value As Object)
            Dim bBold As Boolean = CBool(value)
            ChangeFont("bold=" & bBold, Sub(oSpec) oSpec.Bold = bBold)
        End Set
    End Property

    ''' <summary>
    ''' The properties of a font, to find or make a font of the workbook that has them.
    ''' </summary>
    Private Class FontSpec
        Friend Name As String
        Friend Height As Double
        Friend Color As Short
        Friend RGB() As Byte
        Friend Bold As Boolean
        Friend Italic As Boolean
        Friend Strikeout As Boolean
        Friend TypeOffset As FontSuperScript
        Friend Underline As FontUnderlineType
    End Class

    ''' <summary>
    ''' Gives every cell of the range a font like its own with one change.
    ''' </summary>
    Private Sub ChangeFont(ByVal sChangeKey As String, ByVal oChange As Action(Of FontSpec))
        For Each oCell As ICell In moRange.CreatedCells()
            Dim oBase As IFont = oCell.CellStyle.GetFont(Book)
            oCell.CellStyle = moRange.Sheet.Workbook.DerivedStyle(oCell.CellStyle, "font:" & sChangeKey, _
                Sub(oStyle) oStyle.SetFont(FontWith(oBase, oChange)))
        Next
    End Sub

    Private Function FontWith(ByVal oBase As IFont, ByVal oChange As Action(Of FontSpec)) As IFont
        Dim oSpec As New FontSpec
        oSpec.Name = oBase.FontName
        oSpec.Height = oBase.FontHeight
        oSpec.Color = oBase.Color
        oSpec.Bold = oBase.IsBold
        oSpec.Italic = oBase.IsItalic
        oSpec.Strikeout = oBase.IsStrikeout
        oSpec.TypeOffset = oBase.TypeOffset
        oSpec.Underline = oBase.Underline
        If TypeOf oBase Is XSSFFont AndAlso CType(oBase, XSSFFont).GetXSSFColor() IsNot Nothing Then
            oSpec.RGB = CType(oBase, XSSFFont).GetXSSFColor().RGB
        End If
        oChange(oSpec)

        Dim oFont As IFont = Nothing
        If oSpec.RGB Is Nothing Then
            oFont = Book.FindFont(oSpec.Bold, oSpec.Color, CShort(oSpec.Height), oSpec.Name, oSpec.Italic, oSpec.Strikeout, oSpec.TypeOffset, oSpec.Underline)
        End If
        If oFont Is Nothing Then
            oFont = Book.CreateFont()
            oFont.FontName = oSpec.Name
            oFont.FontHeight = oSpec.Height
            oFont.IsBold = oSpec.Bold
            oFont.IsItalic = oSpec.Italic
            oFont.IsStrikeout = oSpec.Strikeout
            oFont.TypeOffset = oSpec.TypeOffset
            oFont.Underline = oSpec.Underline
            If oSpec.RGB IsNot Nothing Then
                CType(oFont, XSSFFont).SetColor(New XSSFColor(oSpec.RGB))
            Else
                oFont.Color = oSpec.Color
            End If
        End If
        Return oFont
    End Function

End Class

''' <summary>
''' The fill of a range's cells.
''' </summary>
Partial Public Class Interior

    Private moRange As Range

    Friend Sub New(ByVal oRange As Range)
        moRange = oRange
    End Sub

    ''' <summary>
    ''' Fills every cell of the range with a solid colour given as Excel's number (R + G * 256 +
    ''' B * 65536). An .xls workbook takes the nearest colour of its palette, as Excel does.
    ''' </summary>
    Public WriteOnly Property Color() As Object
        Set(ByVal value As Object)
            Dim iColor As Integer = CInt(value)
            Dim oWorkbook As Workbook = moRange.Sheet.Workbook
            moRange.ChangeStyle("fill=" & iColor, _
                Sub(oStyle)
                    If TypeOf oWorkbook.Book Is HSSFWorkbook Then
                        oStyle.FillForegroundColor = oWorkbook.PaletteIndex(iColor)
                    Else
                        CType(oStyle, XSSFCellStyle).SetFillForegroundColor(New XSSFColor(Workbook.RGBOf(iColor)))
                    End If
                    oStyle.FillPattern = FillPattern.SolidForeground
                End Sub)
        End Set
    End Property

End Class

''' <summary>
''' A cell's comment.
''' </summary>
Partial Public Class Comment

    Private msText As String

    Friend Sub New(ByVal sText As String)
        msText = sText
    End Sub

    Public Function Text() As String
        Return msText
    End Function

End Class
