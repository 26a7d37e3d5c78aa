Imports BradeVik
Imports NPOI.HSSF.Util
Imports NPOI.SS.UserModel

''' <summary>
''' cExcelClass on the Excel stand-in, as a host calls it; each saved workbook is read back with
''' NPOI. In the collection of the tests that load the language file, as the error paths do.
''' </summary>
<Collection("Host settings")>
Public Class ExcelClassTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so each test writes into a fresh
    ''' folder that Dispose removes.
    ''' </summary>
    Private ReadOnly msFolder As String = NewFolder()

    Public Sub New()
        UseOwnLogFiles()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Attributes are reset to Normal first because one test leaves a read-only file behind,
        ' and a read-only file would make the recursive delete fail.
        For Each sFile As String In Directory.GetFiles(msFolder)
            File.SetAttributes(sFile, FileAttributes.Normal)
        Next
        Directory.Delete(msFolder, True)
    End Sub

    Private Function NewPath(ByVal sName As String) As String
        Return Path.Combine(msFolder, sName)
    End Function

    ''' <summary>
    ''' Each argument is one row of table "T", which has a string Code column and an integer Amount
    ''' column. The DataSet holds only that table.
    ''' </summary>
    Private Shared Function OneTable(ByVal ParamArray oRows()() As Object) As DataSet
        Dim oSet As New DataSet
        Dim oTable As DataTable = oSet.Tables.Add("T")
        oTable.Columns.Add("Code", GetType(String))
        oTable.Columns.Add("Amount", GetType(Integer))
        For Each oRow As Object() In oRows
            oTable.Rows.Add(oRow)
        Next
        Return oSet
    End Function

    ''' <summary>
    ''' Saves the sheet as a host does, with a one-row table sent far below, and reads it back.
    ''' </summary>
    Private Function SaveAndRead(ByVal oExcel As cExcelClass) As ISheet
        ' A new GUID name gives a path that does not exist yet, which SaveOnly needs unless
        ' OverwriteFile is set.
        Dim sPath As String = NewPath(System.Guid.NewGuid().ToString("N") & ".xls")
        oExcel.ExcelExportPath = sPath
        ' The one-row table at row 60, column 1 sends the save through SendDataToExcel as a host
        ' would. It sits well below every cell the tests check.
        Assert.True(oExcel.SendDataToExcel(OneTable(New Object() {"end", 0}), 60, 1, cExcelClass.EnumExcelExportOptions.SaveOnly))
        Return OpenWorkbook(sPath).GetSheetAt(0)
    End Function

    Private Shared Function NewExcel() As cExcelClass
        Dim oExcel As New cExcelClass
        ' InitExcel must succeed before the cell and range calls. The export-only tests skip it
        ' and call SendDataToExcel directly.
        Assert.True(oExcel.InitExcel())
        Return oExcel
    End Function

    Private Shared Function Cell(ByVal oSheet As ISheet, ByVal iRow As Integer, ByVal iCol As Integer) As ICell
        ' Tests address cells 1-based, as Excel does, while NPOI rows and cells are 0-based. So
        ' Cell(oSheet, 3, 2) is NPOI row 2, cell 1.
        Return oSheet.GetRow(iRow - 1).GetCell(iCol - 1)
    End Function

    ''' <summary>
    ''' Closes the windows with this title as soon as the modal loop runs, so a modal preview ends.
    ''' </summary>
    Private Shared Function CloseWhenShown(ByVal sTitle As String) As Timer
        ' A Windows Forms timer ticks only through the message loop, so it also fires inside a
        ' modal window's loop. Every 200 ms it closes each form whose title starts with sTitle.
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    ' The open forms are copied to a list first, because closing a
                                    ' form changes Application.OpenForms during the loop.
                                    For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If frm.Text.StartsWith(sTitle) Then frm.Close()
                                    Next
                                End Sub
        oTimer.Start()
        ' The caller disposes the timer to stop it.
        Return oTimer
    End Function

    <Fact>
    Public Sub SendDataToExcel_DataSetSaveOnly_WritesTablesOneBelowTheOtherWithNamesTextColumnsAndAutoFit()
        Dim sPath As String = NewPath("export.xls")
        Dim oData As DataSet = OneTable(New Object() {"007", 42}, New Object() {"A-1", 5})
        ' A second table, which goes below the first.
        Dim oSecond As DataTable = oData.Tables.Add("U")
        oSecond.Columns.Add("Qty", GetType(Integer))
        oSecond.Columns.Add("Price", GetType(Integer))
        oSecond.Rows.Add(3, 7)
        Dim oExcel As cExcelClass = NewExcel()
        ' The application object is kept so the test can check, after the save, that Excel has
        ' quit.
        Dim oApp = oExcel.XlsApp
        oExcel.ExcelExportPath = sPath
        ' The data starts at row 3, column 2, which is cell B3.
        Assert.True(oExcel.SendDataToExcel(oData, 3, 2, cExcelClass.EnumExcelExportOptions.SaveOnly, True, True, True))
        ' Saved only, so Excel has quit: no workbook is left open to give an active sheet.
        Assert.ThrowsAny(Of Exception)(Function() oApp.ActiveSheet)

        Dim oSheet As ISheet = OpenWorkbook(sPath).GetSheetAt(0)
        ' The header text is the column name followed by five spaces, as the export writes it.
        Assert.Equal("Code     ", Cell(oSheet, 3, 2).StringCellValue)
        ' The string column keeps "007" as text; the numbers of the other column become numbers.
        Assert.Equal("007", Cell(oSheet, 4, 2).StringCellValue)
        Assert.Equal("@", Cell(oSheet, 4, 2).CellStyle.GetDataFormatString())
        Assert.Equal(42.0, Cell(oSheet, 4, 3).NumericCellValue)
        Assert.Equal("A-1", Cell(oSheet, 5, 2).StringCellValue)
        ' Table U's header lands on row 6, directly under T's last data row 5, with no gap row.
        Assert.Equal("Qty     ", Cell(oSheet, 6, 2).StringCellValue)
        Assert.Equal(7.0, Cell(oSheet, 7, 3).NumericCellValue)
        ' Column B's width differs from the default width (NPOI counts in 1/256 of a character),
        ' showing the columns were fitted.
        Assert.NotEqual(oSheet.DefaultColumnWidth * 256, oSheet.GetColumnWidth(1))
    End Sub

    <Fact>
    Public Sub SendDataToExcel_DataTypesWithAndWithoutTextColumns_WritesEachTable()
        Dim sPath As String = NewPath("numbers.xls")
        Dim oData As New DataSet
        ' A table without a text column, then two tables whose only column is text.
        oData.Tables.Add("N").Columns.Add("Qty", GetType(Integer))
        oData.Tables(0).Rows.Add(3)
        For Each sName As String In New String() {"T", "U"}
            oData.Tables.Add(sName).Columns.Add("Code", GetType(String))
            oData.Tables(sName).Rows.Add("0" & sName)
        Next
        Dim oExcel As New cExcelClass
        oExcel.ExcelExportPath = sPath
        ' With the first two flags False, no header rows are written. N's value sits in row 1, T's
        ' in row 2 and U's in row 3.
        Assert.True(oExcel.SendDataToExcel(oData, 1, 1, cExcelClass.EnumExcelExportOptions.SaveOnly, False, False, True))
        Dim oSheet As ISheet = OpenWorkbook(sPath).GetSheetAt(0)
        Assert.Equal(3.0, Cell(oSheet, 1, 1).NumericCellValue)
        Assert.Equal("0U", Cell(oSheet, 3, 1).StringCellValue)
        ' The last table in the set still gets the text format "@" on its string column.
        Assert.Equal("@", Cell(oSheet, 3, 1).CellStyle.GetDataFormatString())
    End Sub

    <Fact>
    Public Sub SendDataToExcel_XlsxPath_SavesAnXlsxWorkbook()
        Dim sPath As String = NewPath("Report.xlsx")
        Dim oExcel As New cExcelClass
        oExcel.ExcelExportPath = sPath
        ' The path ends in .xlsx, and the saved file opens in NPOI as an XSSF workbook.
        Assert.True(oExcel.SendDataToExcel(OneTable(New Object() {"007", 42}), 2, 1, cExcelClass.EnumExcelExportOptions.SaveOnly, False, False, True))

        Dim oBook As IWorkbook = OpenWorkbook(sPath)
        Assert.IsType(Of NPOI.XSSF.UserModel.XSSFWorkbook)(oBook)
        ' The start row is 2 and no header row is written, so the data row is row 2.
        Assert.Equal("007", Cell(oBook.GetSheetAt(0), 2, 1).StringCellValue)
        Assert.Equal("@", Cell(oBook.GetSheetAt(0), 2, 1).CellStyle.GetDataFormatString())
        Assert.Equal(42.0, Cell(oBook.GetSheetAt(0), 2, 2).NumericCellValue)
    End Sub

    <Fact>
    Public Sub SendDataToExcel_Array_FillsTheRangeAtTheStartCell()
        Dim oExcel As cExcelClass = NewExcel()
        ' Two rows by three columns. Placed at (2, 2), the array covers B2:D3.
        Dim oArray(,) As Object = {{"a", "b", "c"}, {"1", "2", "3"}}
        oExcel.SendDataToExcel(oArray, 2, 2)
        Assert.Equal(2, oExcel.LastRowNo)
        Dim oSheet As ISheet = SaveAndRead(oExcel)
        Assert.Equal("a", Cell(oSheet, 2, 2).StringCellValue)
        Assert.Equal("c", Cell(oSheet, 2, 4).StringCellValue)
        ' The text "3" is saved as the number 3.
        Assert.Equal(3.0, Cell(oSheet, 3, 4).NumericCellValue)
        ' Row 1 is never written, so NPOI has no row object for it.
        Assert.Null(oSheet.GetRow(0))
    End Sub

    <Fact>
    Public Sub SendDataToExcel_ShowOnly_ShowsTheWindowAndSavesNothing()
        Dim oExcel As New cExcelClass
        oExcel.ExcelExportPath = NewPath("shown.xls")
        Assert.True(oExcel.SendDataToExcel(OneTable(New Object() {"x", 1}), 1, 1))
        ' The default option shows the workbook. Single requires exactly one form whose title
        ' starts with "Excel".
        Dim frmView As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text.StartsWith("Excel"))
        Assert.True(frmView.Visible)
        frmView.Close()
        ' Although a path was set, nothing is written to the folder.
        Assert.Empty(Directory.GetFiles(msFolder))
    End Sub

    <Fact>
    Public Sub CellJobs_PutMergeAndComment()
        Dim oExcel As cExcelClass = NewExcel()
        oExcel.PutValueInCell(1, 1, "single")
        ' B1 gets "gone", but the merge of B1:D2 below writes "title" over it and centres it.
        oExcel.PutValueInCell(1, 2, "gone")
        oExcel.MergeCells(1, 2, 2, 4, "title")
        ' Without a value argument, the merge only joins A4:C4.
        oExcel.MergeCells(4, 1, 4, 3)
        oExcel.AddCommentToCell(6, 2, "checked")
        Dim oSheet As ISheet = SaveAndRead(oExcel)

        Assert.Equal("single", Cell(oSheet, 1, 1).StringCellValue)
        Assert.Equal("title", Cell(oSheet, 1, 2).StringCellValue)
        Assert.Equal(HorizontalAlignment.Center, Cell(oSheet, 1, 2).CellStyle.Alignment)
        Dim oAreas As List(Of String) = oSheet.MergedRegions.Select(Function(a) a.FormatAsString()).ToList()
        ' The regions are sorted before comparing, so their order in the sheet does not matter.
        Assert.Equal(New String() {"A4:C4", "B1:D2"}, oAreas.OrderBy(Function(s) s).ToArray())
        Assert.Equal("checked", Cell(oSheet, 6, 2).CellComment.String.String)
    End Sub

    <Fact>
    Public Sub AddRange_FillsEveryCellWithRangeValueInTheFont()
        Dim oExcel As cExcelClass = NewExcel()
        oExcel.RangeValue = "x"
        ' The arguments are top row, left column, bottom row and right column, giving A2:B3. The
        ' loop checks two opposite corners.
        oExcel.AddRange(2, 1, 3, 2)
        Dim oSheet As ISheet = SaveAndRead(oExcel)
        For Each oCell As ICell In {Cell(oSheet, 2, 1), Cell(oSheet, 3, 2)}
            Assert.Equal("x", oCell.StringCellValue)
            Assert.Equal(HorizontalAlignment.Center, oCell.CellStyle.Alignment)
            Assert.Equal("Times New Roman", oCell.CellStyle.GetFont(oSheet.Workbook).FontName)
            Assert.Equal(10.0, oCell.CellStyle.GetFont(oSheet.Workbook).FontHeightInPoints)
        Next
    End Sub

    <Fact>
    Public Sub RangeProperties_FormatTheCells()
        Dim oExcel As cExcelClass = NewExcel()
        oExcel.PutValueInCell(2, 2, "3.14159")
        ' B2 is expected bold below, and no other call in this test sets bold.
        oExcel(2, 2) = True
        oExcel.RangeFontName(2, 2) = "Arial"
        oExcel.RangeFontSize(2, 2) = 14
        oExcel.RangeItalic(2, 2) = True
        oExcel.RangeWrapText(2, 2) = True
        oExcel.RangeForeColor(2, 2) = System.Drawing.Color.Red
        oExcel.RangeBackColor(2, 2) = System.Drawing.Color.Yellow
        oExcel.RangeHzAlignment(2, 2) = mGlobal.RangeHzAlignment.xlHzRight
        oExcel.RangeVrAlignment(2, 2) = mGlobal.RangeVrAlignment.xlVrCenter
        ' The text "3.14159" is stored as a number, so "#0.00" formats it as "3.14".
        oExcel.RangeNumericFormat(2, 2) = "#0.00"
        ' xlPatternGray50 reads back in NPOI as a FineDots fill.
        oExcel.RangeBorderPattern(3, 3) = mGlobal.RangeBorderPattern.xlPatternGray50
        ' The dashed style over B5:C6 shows on the left and bottom edges of both corner cells
        ' checked below.
        oExcel.RangeBorderStyle(5, 2, 6, 3) = mGlobal.RangeBorderStyle.xlDash
        ' Only the bottom edge is set, so D8's top border stays None.
        oExcel.RangeBorderIndex(8, 2, 8, 4) = mGlobal.RangeBorderIndex.xlEdgeBottom
        oExcel.RangeBorderWeight(10, 2) = mGlobal.RangeBorderWeight.xlThick
        Dim oSheet As ISheet = SaveAndRead(oExcel)

        Dim oStyle As ICellStyle = Cell(oSheet, 2, 2).CellStyle
        Dim oFont As IFont = oStyle.GetFont(oSheet.Workbook)
        Assert.True(oFont.IsBold)
        Assert.True(oFont.IsItalic)
        Assert.Equal("Arial", oFont.FontName)
        Assert.Equal(14.0, oFont.FontHeightInPoints)
        ' Colours read back as HSSF palette indexes. The back colour is applied as a solid fill.
        Assert.Equal(HSSFColor.Red.Index, oFont.Color)
        Assert.True(oStyle.WrapText)
        Assert.Equal(HSSFColor.Yellow.Index, oStyle.FillForegroundColor)
        Assert.Equal(FillPattern.SolidForeground, oStyle.FillPattern)
        Assert.Equal(HorizontalAlignment.Right, oStyle.Alignment)
        Assert.Equal(VerticalAlignment.Center, oStyle.VerticalAlignment)
        Assert.Equal("3.14", New DataFormatter().FormatCellValue(Cell(oSheet, 2, 2)))
        Assert.Equal(FillPattern.FineDots, Cell(oSheet, 3, 3).CellStyle.FillPattern)
        For Each oCell As ICell In {Cell(oSheet, 5, 2), Cell(oSheet, 6, 3)}
            Assert.Equal(BorderStyle.Dashed, oCell.CellStyle.BorderLeft)
            Assert.Equal(BorderStyle.Dashed, oCell.CellStyle.BorderBottom)
        Next
        Assert.Equal(BorderStyle.Medium, Cell(oSheet, 8, 4).CellStyle.BorderBottom)
        Assert.Equal(BorderStyle.None, Cell(oSheet, 8, 4).CellStyle.BorderTop)
        Assert.Equal(BorderStyle.Thick, Cell(oSheet, 10, 2).CellStyle.BorderRight)
    End Sub

    <Fact>
    Public Sub Calculate_SumAndAverage_GiveTheResultAndLeaveTheFormula()
        Dim oExcel As cExcelClass = NewExcel()
        ' The values 2, 4 and 9 go into C2:C4.
        oExcel.SendDataToExcel(New Object(,) {{"2"}, {"4"}, {"9"}}, 2, 3)
        ' The arguments are start row and column, end row and column, then the result cell. So
        ' C2:C4 goes into C5, giving 2 + 4 + 9 = 15, and the average 15 / 3 = 5 goes into C6.
        Assert.Equal(15.0, oExcel.CalculateSumValue(2, 3, 4, 3, 5, 3))
        Assert.Equal(5.0, oExcel.CalculateAvgValue(2, 3, 4, 3, 6, 3))
        Dim oSheet As ISheet = SaveAndRead(oExcel)
        ' The result cells keep their formulas, not only the values.
        Assert.Equal("SUM(C2:C4)", Cell(oSheet, 5, 3).CellFormula)
        Assert.Equal("AVERAGE(C2:C4)", Cell(oSheet, 6, 3).CellFormula)
    End Sub

    <Fact>
    Public Sub ColumnWidthAndPageBreak_AreKeptInTheSheet()
        Dim oExcel As cExcelClass = NewExcel()
        oExcel.SendDataToExcel(New Object(,) {{"a"}}, 1, 1)
        ' Row 1 from column 2 to column 3 sets B and C to width 20. NPOI reports widths in 1/256
        ' of a character, hence 20 * 256.
        oExcel.ColumnWidth(1, 2, 1, 3, 20)
        oExcel.InserPageBreak(12)
        Dim oSheet As ISheet = SaveAndRead(oExcel)
        Assert.Equal(20 * 256, oSheet.GetColumnWidth(1))
        Assert.Equal(20 * 256, oSheet.GetColumnWidth(2))
        ' The page ends after row 12 (0-based 11).
        Assert.Equal(New Integer() {11}, oSheet.RowBreaks)
    End Sub

    <Fact>
    Public Sub DisplayLogo_AddsTheLogoSizedAndCentredOverAMergedBlock()
        Dim oExcel As cExcelClass = NewExcel()
        Dim sLogo As String = NewPath("logo.png")
        ' A 4 by 4 pixel PNG is written into the test folder.
        Using oImage As New System.Drawing.Bitmap(4, 4)
            oImage.Save(sLogo, System.Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim iRow As Integer = 1
        ' iRow is passed ByRef and comes back as the first row after the logo block.
        oExcel.DisplayLogo(1, 2, sLogo, 3, iRow)

        ' The merged block A1:J7 covers rows 1 to 7, so the next free row is 8.
        Assert.Equal(8, iRow)
        Dim oSheet As Object = oExcel.XlsApp.ActiveSheet
        Assert.Equal(1, oSheet.Shapes.Count)
        Dim oLogo As Object = oSheet.Shapes.Item(1)
        Dim dBlockWidth As Double = oSheet.Range(oSheet.Cells(1, 1), oSheet.Cells(1, 10)).Width
        ' The logo is sized to about 72 by 144 points, not the bitmap's 4 by 4 pixels. A Left of
        ' half the block width minus 72 puts its centre on the block's middle.
        Assert.InRange(CDbl(oLogo.Height), 70.0, 74.0)
        Assert.InRange(CDbl(oLogo.Width), 142.0, 146.0)
        Assert.InRange(CDbl(oLogo.Left), dBlockWidth / 2 - 74, dBlockWidth / 2 - 70)
        Dim oSaved As ISheet = SaveAndRead(oExcel)
        Assert.Contains("A1:J7", oSaved.MergedRegions.Select(Function(a) a.FormatAsString()))
        ' The saved picture holds the PNG file's bytes unchanged.
        Assert.Equal(File.ReadAllBytes(sLogo), CType(oSaved.Workbook.GetAllPictures()(0), IPictureData).Data)
    End Sub

    <Fact>
    Public Sub ShowReportAndShowPreview_ApplyHeaderFooterMarginsOrientationAndName()
        Dim oExcel As cExcelClass = NewExcel()
        oExcel.PutValueInCell(1, 1, "report")
        oExcel.PageHeader = "Stock &D"
        oExcel.PageHeaderAlignment = System.Windows.Forms.HorizontalAlignment.Center
        oExcel.PageFooter = "Page &P"
        oExcel.PageFooterAlignment = System.Windows.Forms.HorizontalAlignment.Right
        oExcel.LeftMargine = 0.5
        oExcel.TopMargine = 2
        oExcel.Orientation = mGlobal.Orientation.xlLandscape
        oExcel.SheetName = "Stock"
        oExcel.ShowReport()
        ' ShowPreview is modal. The timer closes the "Print Preview" window so the call can
        ' return.
        Using oTimer As Timer = CloseWhenShown("Print Preview")
            Assert.True(oExcel.ShowPreview())
        End Using
        ' The windows left open by ShowReport and the preview are closed before the save.
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Text.StartsWith("Excel")).ToList()
            frm.Close()
        Next
        Dim oSheet As ISheet = SaveAndRead(oExcel)

        Assert.Equal("Stock", oSheet.SheetName)
        ' Header and footer text are stored verbatim, codes included, in the section named by each
        ' alignment.
        Assert.Equal("Stock &D", oSheet.Header.Center)
        Assert.Equal("Page &P", oSheet.Footer.Right)
        Assert.Equal(0.5, oSheet.GetMargin(MarginType.LeftMargin), 3)
        ' Only the left and top margins were set, so the right margin keeps its default of 0.75.
        Assert.Equal(0.75, oSheet.GetMargin(MarginType.RightMargin), 3)
        Assert.Equal(2.0, oSheet.GetMargin(MarginType.TopMargin), 3)
        Assert.True(oSheet.PrintSetup.Landscape)
    End Sub

    <Fact>
    Public Sub FastExport_WritesTheHeaderRowThenRowsFromTheStartRow()
        Dim sPath As String = NewPath("export.txt")
        ' Row 1 is the header. Start row 3 skips row 2.
        Dim oArray(,) As Object = {{"h1", "h2"}, {"skip", "me"}, {"a", "1"}}
        Dim oExcel As New cExcelClass
        oExcel.FastExport(sPath, oArray, 3)
        ' Every value is followed by a tab, so each line ends with one.
        Assert.Equal(New String() {"h1" & vbTab & "h2" & vbTab, "a" & vbTab & "1" & vbTab}, File.ReadAllLines(sPath))
    End Sub

    <Fact>
    Public Sub FastImport_ReadsOneSheetIntoATextTable()
        Dim sPath As String = MakeWorkbook(NewPath("import.xls"),
            Sub(b)
                AddSheet(b, "First", {New Object() {"not this"}})
                ' On the second sheet the data starts at B3, and the first two rows are empty.
                AddSheet(b, "Second", {New Object() {}, New Object() {}, New Object() {Nothing, "Name", "Qty"}, New Object() {Nothing, "bolt", 12}})
            End Sub)

        Dim oSet As DataSet = Nothing
        Dim oExcel As New cExcelClass
        ' Sheet number 2 picks the sheet "Second", so sheet numbers here are 1-based.
        Assert.True(oExcel.FastImport(sPath, oSet, 2))
        ' From A1 to the used range's end, C4.
        Dim oTable As DataTable = oSet.Tables(0)
        Assert.Equal(4, oTable.Rows.Count)
        Assert.Equal(3, oTable.Columns.Count)
        Assert.Equal("Name", oTable.Rows(2)(1))
        ' Values come back as text, so the number 12 reads as "12".
        Assert.Equal("12", oTable.Rows(3)(2))

        ' A missing file makes FastImport return False.
        Assert.False(oExcel.FastImport(NewPath("missing.xls"), oSet))
    End Sub

    <Fact>
    Public Sub GetExcelColNo_OneOrTwoLetters()
        Dim oExcel As New cExcelClass
        ' Spaces are ignored and case does not matter, so " c " is column 3.
        Assert.Equal(3, oExcel.GetExcelColNo(" c "))
        ' For two letters, A (1) × 26 + B (2) = 28.
        Assert.Equal(28, oExcel.GetExcelColNo("AB"))
        ' Three letters or a digit give 0.
        Assert.Equal(0, oExcel.GetExcelColNo("ABC"))
        Assert.Equal(0, oExcel.GetExcelColNo("1"))
    End Sub

    <Fact>
    Public Sub SendDataToExcel_Save_RefusesNoPathAndExistingOrReadOnlyFiles()
        Dim oData As DataSet = OneTable(New Object() {"x", 1})
        Dim oExcel As New cExcelClass
        ' No ExcelExportPath is set, so the save is refused. EndExcel releases this instance
        ' before a new one is made.
        Assert.False(oExcel.SendDataToExcel(oData, 1, 1, cExcelClass.EnumExcelExportOptions.SaveOnly))
        oExcel.EndExcel()

        Dim sPath As String = NewPath("there.xls")
        File.WriteAllText(sPath, "old")
        oExcel = New cExcelClass
        oExcel.ExcelExportPath = sPath
        ' An existing file is not overwritten unless OverwriteFile is True, so the file keeps
        ' "old".
        Assert.False(oExcel.SendDataToExcel(oData, 1, 1, cExcelClass.EnumExcelExportOptions.SaveOnly))
        Assert.Equal("old", File.ReadAllText(sPath))

        ' The class checks the read-only attribute itself, so this holds also for root.
        File.SetAttributes(sPath, FileAttributes.ReadOnly)
        oExcel.OverwriteFile = True
        ' Even with OverwriteFile set, a read-only file is refused and left unchanged.
        Assert.False(oExcel.SendDataToExcel(oData, 1, 1, cExcelClass.EnumExcelExportOptions.SaveOnly))
        Assert.Equal("old", File.ReadAllText(sPath))
        oExcel.EndExcel()

        File.SetAttributes(sPath, FileAttributes.Normal)
        oExcel = New cExcelClass
        oExcel.ExcelExportPath = sPath
        oExcel.OverwriteFile = True
        ' With the attribute cleared and OverwriteFile set, the save replaces the file.
        Assert.True(oExcel.SendDataToExcel(oData, 1, 1, cExcelClass.EnumExcelExportOptions.SaveOnly))
        Assert.NotEqual("old", File.ReadAllText(sPath))
    End Sub

End Class
