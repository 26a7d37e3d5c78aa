' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by BradeVik's cExcelClass and CompareXLS (SaveAs): the file format a workbook is saved in,
' .xls (NPOI's HSSF) or .xlsx (XSSF), and the copy of a workbook from one into the other.

''' <summary>
''' The file formats SaveAs takes, with Excel's numbers.
''' </summary>
Public Enum XlFileFormat
    xlOpenXMLWorkbook = 51
    xlExcel8 = 56
    xlWorkbookNormal = -4143
End Enum

Partial Public Class Workbook

    ''' <summary>
    ''' Whether SaveAs writes .xlsx: FileFormat when given (51 is .xlsx, 56 and -4143 .xls), else
    ''' the extension of the name; a name ending otherwise keeps the workbook's format.
    ''' </summary>
    Private Function SavesAsXlsx(ByVal sPath As String, ByVal FileFormat As Object) As Boolean
        If FileFormat IsNot Nothing Then
            Return CInt(FileFormat) = XlFileFormat.xlOpenXMLWorkbook
        End If
        Select Case Path.GetExtension(sPath).ToLowerInvariant()
            Case ".xlsx"
                Return True
            Case ".xls"
                Return False
        End Select
        Return TypeOf moBook Is NPOI.XSSF.UserModel.XSSFWorkbook
    End Function

    ''' <summary>
    ''' Puts the workbook into the other format: a new NPOI workbook with the same sheets, cells,
    ''' styles, comments, pictures, merged blocks, column widths, row heights, page breaks and
    ''' print settings.
    ''' </summary>
    Private Sub ChangeFormat()
        Dim oOld As IWorkbook = moBook
        Dim oStyles As New Dictionary(Of Short, ICellStyle)
        Dim oWorksheets As New Dictionary(Of ISheet, Worksheet)
        Dim i As Integer
        moBook = If(TypeOf oOld Is NPOI.HSSF.UserModel.HSSFWorkbook, New NPOI.XSSF.UserModel.XSSFWorkbook(), CType(New NPOI.HSSF.UserModel.HSSFWorkbook(), IWorkbook))
        For i = 0 To oOld.NumberOfSheets - 1
            moBook.CreateSheet(oOld.GetSheetName(i))
        Next
        ' The Worksheet objects already handed out go on with the new sheets.
        For Each oPair As KeyValuePair(Of ISheet, Worksheet) In moWorksheets
            If oOld.GetSheetIndex(oPair.Key) >= 0 Then
                oPair.Value.UseSheet(moBook.GetSheetAt(oOld.GetSheetIndex(oPair.Key)))
                oWorksheets.Add(oPair.Value.Sheet, oPair.Value)
            End If
        Next
        moWorksheets = oWorksheets
        moDerivedStyles.Clear()
        moEvaluator = moBook.GetCreationHelper().CreateFormulaEvaluator()
        For i = 0 To oOld.NumberOfSheets - 1
            CopySheet(oOld.GetSheetAt(i), WorksheetFor(moBook.GetSheetAt(i)), oStyles)
        Next
        moBook.SetActiveSheet(oOld.ActiveSheetIndex)
    End Sub

    Private Shared Function PicturesOf(ByVal oSheet As ISheet) As IEnumerable(Of IPicture)
        Dim oDrawing As Object = oSheet.DrawingPatriarch
        If TypeOf oDrawing Is NPOI.HSSF.UserModel.HSSFPatriarch Then
            Return CType(oDrawing, NPOI.HSSF.UserModel.HSSFPatriarch).Children.OfType(Of IPicture)()
        ElseIf TypeOf oDrawing Is NPOI.XSSF.UserModel.XSSFDrawing Then
            Return CType(oDrawing, NPOI.XSSF.UserModel.XSSFDrawing).GetShapes().OfType(Of IPicture)()
        End If
        Return New IPicture() {}
    End Function

    Private Sub CopySheet(ByVal oFrom As ISheet, ByVal oWorksheet As Worksheet, ByVal oStyles As Dictionary(Of Short, ICellStyle))
        Dim oTo As ISheet = oWorksheet.Sheet
        Dim i As Integer
        oTo.DefaultColumnWidth = oFrom.DefaultColumnWidth
        oTo.DefaultRowHeight = oFrom.DefaultRowHeight
        ' An .xls sheet has 256 columns, the most both formats hold.
        For i = 0 To NPOI.SS.SpreadsheetVersion.EXCEL97.LastColumnIndex
            If oFrom.GetColumnWidth(i) <> oFrom.DefaultColumnWidth * 256 Then
                oTo.SetColumnWidth(i, oFrom.GetColumnWidth(i))
            End If
            If oFrom.IsColumnHidden(i) Then
                oTo.SetColumnHidden(i, True)
            End If
        Next
        Dim oEnum As IEnumerator = oFrom.GetRowEnumerator()
        Do While oEnum.MoveNext()
            Dim oRow As IRow = CType(oEnum.Current, IRow)
            Dim oNewRow As IRow = oTo.CreateRow(oRow.RowNum)
            If oRow.Height <> oFrom.DefaultRowHeight Then
                oNewRow.Height = oRow.Height
            End If
            oNewRow.ZeroHeight = oRow.ZeroHeight
            For Each oCell As ICell In oRow.Cells
                CopyCell(oCell, oNewRow.CreateCell(oCell.ColumnIndex), oStyles)
                If oCell.CellComment IsNot Nothing Then
                    CType(oWorksheet.Cells(oRow.RowNum + 1, oCell.ColumnIndex + 1), Range).AddComment(oCell.CellComment.String.String)
                End If
            Next
        Loop
        For i = 0 To oFrom.NumMergedRegions - 1
            oTo.AddMergedRegion(oFrom.GetMergedRegion(i))
        Next
        For Each iRow As Integer In oFrom.RowBreaks
            oTo.SetRowBreak(iRow)
        Next
        oTo.Header.Left = oFrom.Header.Left
        oTo.Header.Center = oFrom.Header.Center
        oTo.Header.Right = oFrom.Header.Right
        oTo.Footer.Left = oFrom.Footer.Left
        oTo.Footer.Center = oFrom.Footer.Center
        oTo.Footer.Right = oFrom.Footer.Right
        For Each eMargin As MarginType In {MarginType.LeftMargin, MarginType.RightMargin, MarginType.TopMargin, MarginType.BottomMargin}
            oTo.SetMargin(eMargin, oFrom.GetMargin(eMargin))
        Next
        oTo.PrintSetup.Landscape = oFrom.PrintSetup.Landscape
        oTo.PrintSetup.PaperSize = oFrom.PrintSetup.PaperSize
        oTo.IsSelected = oFrom.IsSelected
        ' Each picture keeps its place in points, now that the new sheet has the same widths.
        For Each oPicture As IPicture In PicturesOf(oFrom)
            Dim oPlace As New Shape(New Worksheet(Me, oFrom), oPicture.ClientAnchor)
            oWorksheet.Shapes.AddPictureData(oPicture.PictureData.Data, oPicture.PictureData.PictureType, oPlace.Left, oPlace.Top, oPlace.Width, oPlace.Height)
        Next
    End Sub

    Private Sub CopyCell(ByVal oFrom As ICell, ByVal oTo As ICell, ByVal oStyles As Dictionary(Of Short, ICellStyle))
        Select Case oFrom.CellType
            Case CellType.Numeric
                oTo.SetCellValue(oFrom.NumericCellValue)
            Case CellType.String
                oTo.SetCellValue(oFrom.StringCellValue)
            Case CellType.Boolean
                oTo.SetCellValue(oFrom.BooleanCellValue)
            Case CellType.Error
                oTo.SetCellErrorValue(oFrom.ErrorCellValue)
            Case CellType.Formula
                oTo.SetCellFormula(oFrom.CellFormula)
        End Select
        If Not oStyles.ContainsKey(oFrom.CellStyle.Index) Then
            oStyles.Add(oFrom.CellStyle.Index, StyleCopy(oFrom.CellStyle, oFrom.Sheet.Workbook))
        End If
        oTo.CellStyle = oStyles(oFrom.CellStyle.Index)
    End Sub

    ''' <summary>
    ''' A style of the new workbook like oStyle of the old one: alignments, wrapping, borders,
    ''' fill, number format and font. Colours go by their palette index.
    ''' </summary>
    Private Function StyleCopy(ByVal oStyle As ICellStyle, ByVal oOld As IWorkbook) As ICellStyle
        Dim oCopy As ICellStyle = moBook.CreateCellStyle()
        oCopy.Alignment = oStyle.Alignment
        oCopy.VerticalAlignment = oStyle.VerticalAlignment
        oCopy.WrapText = oStyle.WrapText
        oCopy.BorderLeft = oStyle.BorderLeft
        oCopy.BorderRight = oStyle.BorderRight
        oCopy.BorderTop = oStyle.BorderTop
        oCopy.BorderBottom = oStyle.BorderBottom
        oCopy.LeftBorderColor = oStyle.LeftBorderColor
        oCopy.RightBorderColor = oStyle.RightBorderColor
        oCopy.TopBorderColor = oStyle.TopBorderColor
        oCopy.BottomBorderColor = oStyle.BottomBorderColor
        oCopy.FillPattern = oStyle.FillPattern
        oCopy.FillForegroundColor = oStyle.FillForegroundColor
        oCopy.FillBackgroundColor = oStyle.FillBackgroundColor
        oCopy.DataFormat = moBook.CreateDataFormat().GetFormat(oStyle.GetDataFormatString())
        Dim oFont As IFont = moBook.CreateFont()
        oFont.CloneStyleFrom(oStyle.GetFont(oOld))
        oCopy.SetFont(oFont)
        Return oCopy
    End Function

End Class

Partial Public Class Worksheet

    ''' <summary>
    ''' Goes on with the sheet that replaces this one when its workbook changes format.
    ''' </summary>
    Friend Sub UseSheet(ByVal oSheet As ISheet)
        moSheet = oSheet
    End Sub

End Class
