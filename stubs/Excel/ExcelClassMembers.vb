' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by BradeVik's cExcelClass: the members it calls beyond those CompareXLS uses, as parts of
' the same classes, doing their work on the NPOI workbook.

Imports System.Globalization
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

Partial Public Class Application

    ''' <summary>
    ''' The state of the window shown while Visible.
    ''' </summary>
    Public WriteOnly Property WindowState() As XlWindowState
        Set(ByVal value As XlWindowState)
            If mfrmView IsNot Nothing AndAlso Not mfrmView.IsDisposed Then
                mfrmView.WindowState = FormStateOf(value)
            End If
        End Set
    End Property

    Friend Shared Function FormStateOf(ByVal eState As XlWindowState) As System.Windows.Forms.FormWindowState
        Select Case eState
            Case XlWindowState.xlMaximized
                Return System.Windows.Forms.FormWindowState.Maximized
            Case XlWindowState.xlMinimized
                Return System.Windows.Forms.FormWindowState.Minimized
            Case Else
                Return System.Windows.Forms.FormWindowState.Normal
        End Select
    End Function

    Public Function InchesToPoints(ByVal Inches As Double) As Double
        Return Inches * 72
    End Function

End Class

Partial Public Class Sheets

    Private Function AllSheets() As List(Of Worksheet)
        Dim oSheets As New List(Of Worksheet)
        Dim i As Integer
        For i = 1 To Count
            oSheets.Add(CType(Item(i), Worksheet))
        Next
        Return oSheets
    End Function

    ''' <summary>
    ''' Shows the printed pages of every sheet in a preview window until the user closes it.
    ''' </summary>
    Public Sub PrintPreview()
        SheetPrinter.Preview(AllSheets())
    End Sub

    ''' <summary>
    ''' Prints every sheet on the default printer.
    ''' </summary>
    Public Sub PrintOut()
        SheetPrinter.Print(AllSheets())
    End Sub

End Class

Partial Public Class Workbook

    ''' <summary>
    ''' The workbook's formula evaluator with the results it remembers dropped, so that it
    ''' computes formulas afresh from the cells as they are now.
    ''' </summary>
    Friend Function FreshEvaluator() As IFormulaEvaluator
        moEvaluator.ClearAllCachedResultValues()
        Return moEvaluator
    End Function

End Class

Partial Public Class Worksheet

    ''' <summary>
    ''' The range of one cell address or block ("A1", "A1:D4"), or the block from one range to
    ''' another, each taken at its top-left cell.
    ''' </summary>
    Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
        Get
            If TypeOf Cell1 Is String Then
                Dim oArea As CellRangeAddress = CellRangeAddress.ValueOf(CStr(Cell1))
                Return New Range(Me, oArea.FirstRow + 1, oArea.FirstColumn + 1, oArea.LastRow + 1, oArea.LastColumn + 1, Excel.Range.RangeKind.Cells)
            End If
            Dim oFirst As Range = CType(Cell1, Range)
            Dim oLast As Range = If(Cell2 Is Nothing, oFirst, CType(Cell2, Range))
            Return New Range(Me, Math.Min(oFirst.Row, oLast.Row), Math.Min(oFirst.Column, oLast.Column), _
                             Math.Max(oFirst.Row, oLast.Row), Math.Max(oFirst.Column, oLast.Column), Excel.Range.RangeKind.Cells)
        End Get
    End Property

    Public ReadOnly Property Shapes() As Shapes
        Get
            Return New Shapes(Me)
        End Get
    End Property

    Public ReadOnly Property HPageBreaks() As HPageBreaks
        Get
            Return New HPageBreaks(Me)
        End Get
    End Property

    Public ReadOnly Property PageSetup() As PageSetup
        Get
            Return New PageSetup(Me)
        End Get
    End Property

    ''' <summary>
    ''' Saves the sheet's workbook under Filename, as Workbook.SaveAs does.
    ''' </summary>
    Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing)
        moWorkbook.SaveAs(Filename, FileFormat)
    End Sub

    ''' <summary>
    ''' Shows this sheet's printed pages in a preview window until the user closes it.
    ''' </summary>
    Public Sub PrintPreview()
        SheetPrinter.Preview(New List(Of Worksheet)({Me}))
    End Sub

    ''' <summary>
    ''' Renames the sheet; Excel's rules (unique, at most 31 characters, none of : \ / ? * [ ])
    ''' are NPOI's.
    ''' </summary>
    Friend Sub Rename(ByVal sName As String)
        moWorkbook.Book.SetSheetName(moWorkbook.Book.GetSheetIndex(moSheet), sName)
    End Sub

#Region "Positions in points"

    Friend Function ColumnWidthPoints(ByVal iCol As Integer) As Double
        Return moSheet.GetColumnWidthInPixels(iCol - 1) * 72 / 96
    End Function

    Friend Function RowHeightPoints(ByVal iRow As Integer) As Double
        Dim oRow As IRow = moSheet.GetRow(iRow - 1)
        If oRow Is Nothing Then
            Return moSheet.DefaultRowHeightInPoints
        End If
        Return oRow.HeightInPoints
    End Function

    ''' <summary>
    ''' The distance of the column's left edge from the sheet's left edge.
    ''' </summary>
    Friend Function ColumnLeft(ByVal iCol As Integer) As Double
        Dim dLeft As Double = 0
        Dim i As Integer
        For i = 1 To iCol - 1
            dLeft = dLeft + ColumnWidthPoints(i)
        Next
        Return dLeft
    End Function

    Friend Function RowTop(ByVal iRow As Integer) As Double
        Dim dTop As Double = 0
        Dim i As Integer
        For i = 1 To iRow - 1
            dTop = dTop + RowHeightPoints(i)
        Next
        Return dTop
    End Function

    ''' <summary>
    ''' The column under a distance from the left edge, and how far into it the distance reaches.
    ''' </summary>
    Friend Sub ColumnAt(ByVal dPoints As Double, ByRef iCol As Integer, ByRef dOffset As Double)
        iCol = 1
        dOffset = dPoints
        Do While iCol < MaxColumns AndAlso dOffset >= ColumnWidthPoints(iCol)
            dOffset = dOffset - ColumnWidthPoints(iCol)
            iCol = iCol + 1
        Loop
    End Sub

    Friend Sub RowAt(ByVal dPoints As Double, ByRef iRow As Integer, ByRef dOffset As Double)
        iRow = 1
        dOffset = dPoints
        Do While iRow < MaxRows AndAlso dOffset >= RowHeightPoints(iRow)
            dOffset = dOffset - RowHeightPoints(iRow)
            iRow = iRow + 1
        Loop
    End Sub

#End Region

End Class

Partial Public Class Range

#Region "Values and formulas"

    ''' <summary>
    ''' One cell: its value (a formula gives its computed result, a date-formatted number a Date,
    ''' an empty cell Nothing). More cells: a 2-D array of those values, numbered from 1.
    ''' Setting it takes one value for every cell or a 2-D array laid over the range.
    ''' </summary>
    Public Property Value() As Object
        Get
            ' Reading changes no cell, so one fresh evaluator serves every cell read.
            Dim oEvaluator As IFormulaEvaluator = moSheet.Workbook.FreshEvaluator()
            If miRow1 = miRow2 AndAlso miCol1 = miCol2 Then
                Return CellValueOf(FirstCell(), oEvaluator)
            End If
            Dim oValues As Array = Array.CreateInstance(GetType(Object), New Integer() {miRow2 - miRow1 + 1, miCol2 - miCol1 + 1}, New Integer() {1, 1})
            Dim iRow As Integer
            Dim iCol As Integer
            For iRow = miRow1 To miRow2
                For iCol = miCol1 To miCol2
                    oValues.SetValue(CellValueOf(moSheet.GetCell(iRow, iCol), oEvaluator), iRow - miRow1 + 1, iCol - miCol1 + 1)
                Next
            Next
            Return oValues
        End Get
        Set(ByVal value As Object)
            PutValues(value)
        End Set
    End Property

    ''' <summary>
    ''' As Value; Excel's Value2 differs only in reading dates as numbers.
    ''' </summary>
    Public WriteOnly Property Value2() As Object
        Set(ByVal value As Object)
            PutValues(value)
        End Set
    End Property

    Private Shared Function CellValueOf(ByVal oCell As ICell, ByVal oEvaluator As IFormulaEvaluator) As Object
        If oCell Is Nothing Then
            Return Nothing
        End If
        Select Case oCell.CellType
            Case CellType.Formula
                Dim oResult As CellValue = oEvaluator.Evaluate(oCell)
                Select Case oResult.CellType
                    Case CellType.Numeric
                        Return oResult.NumberValue
                    Case CellType.Boolean
                        Return oResult.BooleanValue
                    Case CellType.Error
                        Return FormulaError.ForInt(oResult.ErrorValue).String
                    Case Else
                        Return oResult.StringValue
                End Select
            Case CellType.Numeric
                If DateUtil.IsCellDateFormatted(oCell) Then
                    Return DateUtil.GetJavaDate(oCell.NumericCellValue)
                End If
                Return oCell.NumericCellValue
            Case CellType.String
                Return oCell.StringCellValue
            Case CellType.Boolean
                Return oCell.BooleanCellValue
            Case CellType.Error
                Return FormulaError.ForInt(oCell.ErrorCellValue).String
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' A 2-D array puts each element in the cell at the same place counted from the range's top
    ''' left; cells beyond the array get #N/A. Any other value goes into every cell. A merged block
    ''' keeps a value only in its top-left cell.
    ''' </summary>
    Private Sub PutValues(ByVal value As Object)
        Dim oArray As Array = TryCast(value, Array)
        Dim iRow As Integer
        Dim iCol As Integer
        For iRow = miRow1 To miRow2
            For iCol = miCol1 To miCol2
                If oArray IsNot Nothing AndAlso oArray.Rank = 2 Then
                    Dim i As Integer = oArray.GetLowerBound(0) + iRow - miRow1
                    Dim j As Integer = oArray.GetLowerBound(1) + iCol - miCol1
                    If i <= oArray.GetUpperBound(0) AndAlso j <= oArray.GetUpperBound(1) Then
                        PutCellValue(moSheet.GetOrCreateCell(iRow, iCol), oArray.GetValue(i, j))
                    Else
                        moSheet.GetOrCreateCell(iRow, iCol).SetCellErrorValue(FormulaError.NA.Code)
                    End If
                ElseIf Not IsHiddenByMerge(iRow, iCol) Then
                    PutCellValue(moSheet.GetOrCreateCell(iRow, iCol), value)
                End If
            Next
        Next
    End Sub

    Private Function IsHiddenByMerge(ByVal iRow As Integer, ByVal iCol As Integer) As Boolean
        For Each oArea As CellRangeAddress In moSheet.Sheet.MergedRegions
            If oArea.IsInRange(iRow - 1, iCol - 1) Then
                Return oArea.FirstRow <> iRow - 1 OrElse oArea.FirstColumn <> iCol - 1
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Text is taken as Excel takes typed text: a number becomes a number, unless the cell has
    ''' the text format "@"; empty text leaves the cell empty.
    ''' </summary>
    Private Shared Sub PutCellValue(ByVal oCell As ICell, ByVal value As Object)
        Dim dNumber As Double
        If value Is Nothing OrElse TypeOf value Is DBNull Then
            oCell.SetBlank()
        ElseIf TypeOf value Is String Then
            Dim sText As String = CStr(value)
            If sText = "" Then
                oCell.SetBlank()
            ElseIf oCell.CellStyle.GetDataFormatString() <> "@" AndAlso _
                   Double.TryParse(sText, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, dNumber) Then
                oCell.SetCellValue(dNumber)
            Else
                oCell.SetCellValue(sText)
            End If
        ElseIf TypeOf value Is Boolean Then
            oCell.SetCellValue(CBool(value))
        ElseIf TypeOf value Is Date Then
            oCell.SetCellValue(CDate(value))
        ElseIf IsNumeric(value) Then
            oCell.SetCellValue(CDbl(value))
        Else
            oCell.SetCellValue(value.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Puts the formula ("=SUM(C2:C10)") in every cell of the range; Value then reads its result.
    ''' </summary>
    Public WriteOnly Property Formula() As Object
        Set(ByVal value As Object)
            Dim sFormula As String = CStr(value)
            If sFormula.StartsWith("=") Then
                sFormula = sFormula.Substring(1)
            End If
            For Each oCell As ICell In CreatedCells()
                oCell.SetCellFormula(sFormula)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Adds a comment to the top-left cell; a cell holds one comment only.
    ''' </summary>
    Public Function AddComment(Optional ByVal Text As Object = Nothing) As Comment
        Dim oCell As ICell = moSheet.GetOrCreateCell(miRow1, miCol1)
        If oCell.CellComment IsNot Nothing Then
            Throw New InvalidOperationException("The cell already has a comment.")
        End If
        Dim oHelper As ICreationHelper = moSheet.Workbook.Book.GetCreationHelper()
        Dim oDrawing As IDrawing = If(moSheet.Sheet.DrawingPatriarch, moSheet.Sheet.CreateDrawingPatriarch())
        Dim oAnchor As IClientAnchor = oHelper.CreateClientAnchor()
        oAnchor.Col1 = miCol1
        oAnchor.Row1 = miRow1 - 1
        oAnchor.Col2 = miCol1 + 2
        oAnchor.Row2 = miRow1 + 3
        Dim oComment As IComment = oDrawing.CreateCellComment(oAnchor)
        oComment.String = oHelper.CreateRichTextString(If(Text Is Nothing, "", CStr(Text)))
        oCell.CellComment = oComment
        Return New Comment(oComment.String.String)
    End Function

#End Region

#Region "Merging and layout"

    ''' <summary>
    ''' Merges the range, with any merged block it overlaps, into one cell showing the top-left
    ''' value; the other values go, as when Excel merges without asking. One cell stays as it is.
    ''' </summary>
    Public Sub Merge()
        Dim iRow1 As Integer = miRow1 - 1
        Dim iCol1 As Integer = miCol1 - 1
        Dim iRow2 As Integer = miRow2 - 1
        Dim iCol2 As Integer = miCol2 - 1
        Dim i As Integer
        For i = moSheet.Sheet.NumMergedRegions - 1 To 0 Step -1
            Dim oArea As CellRangeAddress = moSheet.Sheet.GetMergedRegion(i)
            If oArea.Intersects(New CellRangeAddress(iRow1, iRow2, iCol1, iCol2)) Then
                iRow1 = Math.Min(iRow1, oArea.FirstRow)
                iCol1 = Math.Min(iCol1, oArea.FirstColumn)
                iRow2 = Math.Max(iRow2, oArea.LastRow)
                iCol2 = Math.Max(iCol2, oArea.LastColumn)
                moSheet.Sheet.RemoveMergedRegion(i)
            End If
        Next
        If iRow1 = iRow2 AndAlso iCol1 = iCol2 Then
            Return
        End If
        For Each oCell As ICell In moSheet.CellsIn(New Range(moSheet, iRow1 + 1, iCol1 + 1, iRow2 + 1, iCol2 + 1, RangeKind.Cells))
            If oCell.RowIndex <> iRow1 OrElse oCell.ColumnIndex <> iCol1 Then
                oCell.SetBlank()
            End If
        Next
        moSheet.Sheet.AddMergedRegion(New CellRangeAddress(iRow1, iRow2, iCol1, iCol2))
    End Sub

    Public WriteOnly Property WrapText() As Object
        Set(ByVal value As Object)
            Dim bWrap As Boolean = CBool(value)
            ChangeStyle("wrap=" & bWrap, Sub(oStyle) oStyle.WrapText = bWrap)
        End Set
    End Property

    ''' <summary>
    ''' The vertical alignment of every cell of the range: top, centre or bottom.
    ''' </summary>
    Public WriteOnly Property VerticalAlignment() As Object
        Set(ByVal value As Object)
            Dim eAlign As NPOI.SS.UserModel.VerticalAlignment
            Select Case CType(CInt(value), XlVAlign)
                Case XlVAlign.xlVAlignTop
                    eAlign = NPOI.SS.UserModel.VerticalAlignment.Top
                Case XlVAlign.xlVAlignCenter
                    eAlign = NPOI.SS.UserModel.VerticalAlignment.Center
                Case Else
                    eAlign = NPOI.SS.UserModel.VerticalAlignment.Bottom
            End Select
            ChangeStyle("valign=" & eAlign.ToString(), Sub(oStyle) oStyle.VerticalAlignment = eAlign)
        End Set
    End Property

    Friend Sub SetHorizontalAlignment(ByVal value As Object)
        Dim eAlign As NPOI.SS.UserModel.HorizontalAlignment
        If Not moAlignments.TryGetValue(CType(CInt(value), XlHAlign), eAlign) Then
            eAlign = NPOI.SS.UserModel.HorizontalAlignment.General
        End If
        ChangeStyle("halign=" & eAlign.ToString(), Sub(oStyle) oStyle.Alignment = eAlign)
    End Sub

    Friend Sub SetNumberFormat(ByVal value As Object)
        Dim iFormat As Short = moSheet.Workbook.Book.CreateDataFormat().GetFormat(CStr(value))
        ChangeStyle("format=" & iFormat, Sub(oStyle) oStyle.DataFormat = iFormat)
    End Sub

    Public ReadOnly Property Borders() As Borders
        Get
            Return New Borders(Me)
        End Get
    End Property

    ''' <summary>
    ''' Distance in points from the sheet's left edge to the range.
    ''' </summary>
    Public ReadOnly Property Left() As Double
        Get
            Return moSheet.ColumnLeft(miCol1)
        End Get
    End Property

    ''' <summary>
    ''' Distance in points from the sheet's top edge to the range.
    ''' </summary>
    Public ReadOnly Property Top() As Double
        Get
            Return moSheet.RowTop(miRow1)
        End Get
    End Property

    ''' <summary>
    ''' Width in points of the range's columns.
    ''' </summary>
    Public ReadOnly Property Width() As Double
        Get
            Return moSheet.ColumnLeft(miCol2 + 1) - moSheet.ColumnLeft(miCol1)
        End Get
    End Property

#End Region

End Class

Partial Public Class Font

    Friend Sub SetName(ByVal value As Object)
        Dim sName As String = CStr(value)
        ChangeFont("name=" & sName, Sub(oSpec) oSpec.Name = sName)
    End Sub

    Friend Sub SetSize(ByVal value As Object)
        Dim dHeight As Double = Math.Round(CDbl(value) * 20)
        ChangeFont("height=" & dHeight, Sub(oSpec) oSpec.Height = dHeight)
    End Sub

    Friend Sub SetItalic(ByVal value As Object)
        Dim bItalic As Boolean = CBool(value)
        ChangeFont("italic=" & bItalic, Sub(oSpec) oSpec.Italic = bItalic)
    End Sub

    ''' <summary>
    ''' The colour as Excel's number (R + G * 256 + B * 65536); an .xls workbook takes the nearest
    ''' colour of its palette.
    ''' </summary>
    Friend Sub SetColor(ByVal value As Object)
        Dim iColor As Integer = CInt(value)
        If TypeOf Book Is HSSFWorkbook Then
            Dim iIndex As Short = moRange.Sheet.Workbook.PaletteIndex(iColor)
            ChangeFont("color=" & iIndex, Sub(oSpec) oSpec.Color = iIndex)
        Else
            ChangeFont("rgb=" & iColor, Sub(oSpec) oSpec.RGB = Workbook.RGBOf(iColor))
        End If
    End Sub

End Class

Partial Public Class Interior

    ''' <summary>
    ''' The fill pattern of every cell of the range, in the pattern's foreground colour.
    ''' </summary>
    Public WriteOnly Property Pattern() As Object
        Set(ByVal value As Object)
            Dim ePattern As FillPattern
            Select Case CType(CInt(value), XlPattern)
                Case XlPattern.xlPatternNone
                    ePattern = FillPattern.NoFill
                Case XlPattern.xlPatternAutomatic, XlPattern.xlPatternSolid
                    ePattern = FillPattern.SolidForeground
                Case XlPattern.xlPatternGray50
                    ePattern = FillPattern.FineDots
                Case XlPattern.xlPatternGray75
                    ePattern = FillPattern.AltBars
                Case XlPattern.xlPatternGray25
                    ePattern = FillPattern.SparseDots
                Case XlPattern.xlPatternHorizontal
                    ePattern = FillPattern.ThickHorizontalBands
                Case XlPattern.xlPatternVertical
                    ePattern = FillPattern.ThickVerticalBands
                Case XlPattern.xlPatternDown
                    ePattern = FillPattern.ThickBackwardDiagonals
                Case XlPattern.xlPatternUp
                    ePattern = FillPattern.ThickForwardDiagonals
                Case Else
                    ' Checker (9) to Gray8 (18) are the pattern numbers of the file format.
                    ePattern = CType(CInt(value), FillPattern)
            End Select
            moRange.ChangeStyle("pattern=" & ePattern.ToString(), Sub(oStyle) oStyle.FillPattern = ePattern)
        End Set
    End Property

End Class
