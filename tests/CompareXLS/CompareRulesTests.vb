Imports NPOI.SS.UserModel
Imports CompareXLS

''' <summary>
''' The rules CCompareExcel follows for each kind of difference, with the options set behind the
''' licence check. Lines read "serial|row|column|first|second|remark".
''' </summary>
<Collection("CompareXLS")>
Public Class CompareRulesTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own folder
    ''' from NewFolder for its workbooks and CompareResult.xls.
    ''' </summary>
    Private msFolder As String = NewFolder()

    ''' <summary>
    ''' A workbook with sheet S holding the rows, then oShape applied to that sheet.
    ''' </summary>
    Private Function Book(ByVal sName As String, ByVal oRows As Object()(), Optional ByVal oShape As Action(Of ISheet) = Nothing) As String
        ' MakeWorkbook picks the format from the extension of sName: .xlsx gives an XSSF workbook
        ' and anything else an HSSF one. The sheet is always named S, which is why the tests pass
        ' "S","S" as a pair.
        Return MakeWorkbook(Path.Combine(msFolder, sName), _
            Sub(b)
                Dim oSheet As ISheet = AddSheet(b, "S", oRows)
                ' oShape runs after AddSheet has created the rows, so it can reach cells through
                ' GetRow and GetCell.
                If oShape IsNot Nothing Then
                    oShape(oSheet)
                End If
            End Sub)
    End Function

    ''' <summary>
    ''' A1 of the sheet in a new style that oStyle changes, with a font that oFont changes.
    ''' </summary>
    Private Shared Sub StyleA1(ByVal oSheet As ISheet, ByVal oStyle As Action(Of ICellStyle), Optional ByVal oFont As Action(Of IFont) = Nothing)
        ' A fresh style is made so that only A1 changes. A new cell starts with the workbook's
        ' default style, which other cells share, so editing that style would restyle them too.
        Dim oNew As ICellStyle = oSheet.Workbook.CreateCellStyle()
        oStyle(oNew)
        If oFont IsNot Nothing Then
            Dim oNewFont As IFont = oSheet.Workbook.CreateFont()
            oFont(oNewFont)
            oNew.SetFont(oNewFont)
        End If
        ' Row 0 and cell 0 must exist, so the rows given to Book need a value in A1. Otherwise
        ' GetRow or GetCell returns Nothing and this line throws.
        oSheet.GetRow(0).GetCell(0).CellStyle = oNew
    End Sub

    ''' <summary>
    ''' The ParamArray lets a row be written inline, as Cells("x", 1), inside a jagged array
    ''' literal. Cells() gives an empty row: AddSheet still creates the row but gives it no cells.
    ''' </summary>
    Private Shared Function Cells(ByVal ParamArray oValues As Object()) As Object()
        Return oValues
    End Function

    <Fact>
    Public Sub ChangedValues_AreListed_AndAPairWithoutDifferencesLeavesNoBlock()
        ' SetOptions saves the settings before the comparison starts. Each test keeps this order
        ' so the comparison runs with that test's options.
        SetOptions(msFolder)
        Dim sFile1 As String = MakeWorkbook(Path.Combine(msFolder, "a.xls"), _
            Sub(b)
                AddSheet(b, "Same", {Cells("x", 1)})
                AddSheet(b, "S", {Cells("x", 1, 2), Cells("y", 3, 4)})
            End Sub)
        Dim sFile2 As String = MakeWorkbook(Path.Combine(msFolder, "b.xls"), _
            Sub(b)
                AddSheet(b, "Same", {Cells("x", 1)})
                AddSheet(b, "S", {Cells("x", 1, 2), Cells("y", 3, 5)})
            End Sub)
        ' Two pairs are compared. Same/Same matches exactly and S/S differs in one cell.
        Compare(sFile1, sFile2, "Same", "Same", "S", "S")

        ' Only one line appears, so the Same pair wrote nothing. Row and column are 1-based: the 4
        ' sits in the second row and third column of a.xls (indices 1 and 2), which gives "2|3".
        Assert.Equal({"1|2|3|4|5|Values are different"}, ReportLines(msFolder).ToArray())
        Dim oReport As ISheet = OpenWorkbook(Path.Combine(msFolder, "CompareResult.xls")).GetSheetAt(0)
        ' GetRow(4) is the fifth report row, which names the sheet of the first block. It reads S
        ' because the identical pair left no block ahead of it.
        Assert.Equal("S", oReport.GetRow(4).GetCell(1).StringCellValue)
    End Sub

    <Fact>
    Public Sub ExtraRowsAndColumns_AreReported()
        SetOptions(msFolder)
        ' b.xls has a third cell in its first row and two more rows than a.xls.
        Dim sFile1 As String = Book("a.xls", {Cells("a", "b"), Cells("c", "d")})
        Dim sFile2 As String = Book("b.xls", {Cells("a", "b", "e"), Cells("c", "d"), Cells("f"), Cells("g")})
        ' Twice: the next pair's block must not overwrite the first pair's rows.
        Compare(sFile1, sFile2, "S", "S", "S", "S")

        ' Cells found only in the second file have empty first and second values. Extra rows have
        ' no column. Column 3 is reported on row 2 as well, even though only the first row of
        ' b.xls has a third value.
        Dim sLines As New List(Of String)({"1|1|3|||Cell Not in S", _
                                           "2|2|3|||Cell Not in S", _
                                           "3|3||||New Row in S", _
                                           "4|4||||New Row in S"})
        ' The same four lines follow for the second, identical pair, with serials starting again
        ' at 1. This shows the second block comes after the first.
        sLines.AddRange(sLines.ToArray())
        Assert.Equal(sLines, ReportLines(msFolder))
    End Sub

    <Fact>
    Public Sub BlankSheet_IsNotCompared()
        SetOptions(msFolder)
        Dim sFile1 As String = Book("a.xls", {Cells("a")})
        ' The sheet Empty has no rows at all.
        Dim sFile2 As String = MakeWorkbook(Path.Combine(msFolder, "b.xls"), Sub(b) b.CreateSheet("Empty"))
        Compare(sFile1, sFile2, "S", "Empty")

        ' A blank sheet yields a single line with row 1, no column, and a remark naming that
        ' sheet, and no cell lines.
        Assert.Equal({"1|1||||Empty is blank hence Cell comparison not performed."}, ReportLines(msFolder).ToArray())
    End Sub

    <Fact>
    Public Sub EmptyPairTable_StillSavesTheReport()
        SetOptions(msFolder)
        ' No pairs are passed, so the pair table has its two columns but no rows. Compare still
        ' asserts that StartComparing returns True, and ReportLines can open CompareResult.xls.
        Compare(Book("a.xls", {Cells("a")}), Book("b.xls", {Cells("a")}))

        Assert.Empty(ReportLines(msFolder))
    End Sub

    <Fact>
    Public Sub MissingSheet_FailsAndQuitsTheExcelInstances()
        ' The pair table is built by hand here because Compare asserts success, and this case must
        ' fail.
        SetOptions(msFolder)
        Dim ocCompare As New CCompareExcel
        Dim oPairs As New DataTable
        oPairs.Columns.Add("SourceSheet", GetType(String))
        oPairs.Columns.Add("CompareSheetWith", GetType(String))
        oPairs.Rows.Add("S", "Missing")
        ocCompare.FirstExcelFilePath = Book("a.xls", {Cells("a")})
        ocCompare.SecondExcelFilePath = Book("b.xls", {Cells("a")})
        ocCompare.SheetNamesToCompare = oPairs

        ' The second sheet of the pair does not exist in b.xls. StartComparing returns False, and
        ' both workbook properties are Nothing afterwards.
        Assert.False(ocCompare.StartComparing())
        Assert.Null(ocCompare.ExcelObject_FirstExcelFile)
        Assert.Null(ocCompare.ExcelObject_SecondtExcelFile)
    End Sub

    <Fact>
    Public Sub Fonts_AreComparedPropertyByProperty()
        ' Values are still compared here, since SetOptions turns them on by default. They match,
        ' so only font lines appear.
        SetOptions(msFolder, Sub(s) s.CompareFonts = True)
        ' Seven cells. Cells 1 to 6 each get their own Arial 10 font, and one property is then
        ' changed per font. The seventh cell holds rich text. b.xls keeps its default fonts.
        Dim oRow As Object() = Cells("a", "b", "c", "d", "e", "f", "gg")
        Dim sFile1 As String = Book("a.xls", {oRow}, _
            Sub(oSheet)
                Dim oFonts(5) As IFont
                Dim i As Integer
                For i = 0 To 5
                    oFonts(i) = oSheet.Workbook.CreateFont()
                    oFonts(i).FontName = "Arial"
                    oFonts(i).FontHeightInPoints = 10
                    Dim oStyle As ICellStyle = oSheet.Workbook.CreateCellStyle()
                    oStyle.SetFont(oFonts(i))
                    oSheet.GetRow(0).GetCell(i).CellStyle = oStyle
                Next
                ' The fonts are changed after they are attached to the styles. The expected lines
                ' show these changes reach the cells.
                oFonts(0).FontName = "Courier New"
                oFonts(1).FontHeightInPoints = 14
                oFonts(2).Color = IndexedColors.Red.Index
                oFonts(3).IsItalic = True
                oFonts(4).IsBold = True
                oFonts(5).Underline = FontUnderlineType.Single
                ' ApplyFont(1, 2) makes only the second "g" bold, so the cell has mixed
                ' formatting. The expected seventh line reports its bold setting as null, with no
                ' values.
                Dim oText As IRichTextString = oSheet.Workbook.GetCreationHelper().CreateRichTextString("gg")
                oText.ApplyFont(1, 2, oFonts(4))
                oSheet.GetRow(0).GetCell(6).SetCellValue(oText)
            End Sub)
        Dim sFile2 As String = Book("b.xls", {oRow})
        Compare(sFile1, sFile2, "S", "S")

        ' One line per changed property, in column order. The first field holds a.xls's setting
        ' and the second holds b.xls's.
        Assert.Equal({"1|1|1|Courier New|Arial|Different font name", _
                      "2|1|2|14|10|Different font Size", _
                      "3|1|3|255|0|Different font color", _
                      "4|1|4|TRUE|FALSE|Different font Italic", _
                      "5|1|5|TRUE|FALSE|Different font bold", _
                      "6|1|6|Cell content is underlined|Cell content is not underlined|Different font Underline", _
                      "7|1|7|||Cell1 font bold is null"}, ReportLines(msFolder).ToArray())
    End Sub

    <Fact>
    Public Sub AlignmentCommentsNumberFormatsAndFormulas_AreCompared()
        ' With values turned off, only alignment, number format, comments and formulas are
        ' reported.
        SetOptions(msFolder, Sub(s)
                                 s.CompareValues = False
                                 s.CompareAlignment = True
                                 s.CompareComments = True
                                 s.CompareDecimals = True
                                 s.CompareFormulas = True
                             End Sub)
        ' A1 gets a different alignment and number format in each file. B1 has a comment only in
        ' a.xls. C1 is the formula 1+1 in a.xls and the plain number 2 in b.xls.
        Dim sFile1 As String = Book("a.xls", {Cells(1.5, "n", 2)}, _
            Sub(oSheet)
                StyleA1(oSheet, Sub(o)
                                    o.Alignment = HorizontalAlignment.Center
                                    o.DataFormat = oSheet.Workbook.CreateDataFormat().GetFormat("0.00")
                                End Sub)
                Dim oDrawing As IDrawing = oSheet.CreateDrawingPatriarch()
                Dim oComment As IComment = oDrawing.CreateCellComment(oSheet.Workbook.GetCreationHelper().CreateClientAnchor())
                oComment.String = oSheet.Workbook.GetCreationHelper().CreateRichTextString("first note")
                oSheet.GetRow(0).GetCell(1).CellComment = oComment
                ' SetCellFormula replaces the number 2 that AddSheet wrote in C1.
                oSheet.GetRow(0).GetCell(2).SetCellFormula("1+1")
            End Sub)
        Dim sFile2 As String = Book("b.xls", {Cells(1.5, "n", 2)}, _
            Sub(oSheet) StyleA1(oSheet, Sub(o)
                                            o.Alignment = HorizontalAlignment.Left
                                            o.DataFormat = oSheet.Workbook.CreateDataFormat().GetFormat("0.0")
                                        End Sub))
        Compare(sFile1, sFile2, "S", "S")

        ' A1 gives two lines, alignment first and then number format. The missing comment leaves
        ' the second field empty. The plain number is shown as "Formula is 2". The formula remark
        ' ends with a space, so the match must be exact.
        Assert.Equal({"1|1|1|Cell Alignment =Center|Cell Alignment =Left|Different Alignment", _
                      "2|1|1|Format is 0.00|Format is 0.0|Different Number format", _
                      "3|1|2|first note||Different Comment", _
                      "4|1|3|Formula is =1+1|Formula is 2|Different Formula "}, ReportLines(msFolder).ToArray())
    End Sub

    <Fact>
    Public Sub HighlightChanges_ColoursTheDifferingCellsOfBothFiles()
        ' .xlsx files are used so that the fill can be read back as RGB through XSSFCellStyle.
        SetOptions(msFolder, Sub(s) s.HighlightChanges = True)
        Dim sFile1 As String = Book("a.xlsx", {Cells("x", 1), Cells("y", 2)})
        Dim sFile2 As String = Book("b.xlsx", {Cells("x", 1), Cells("y", 3)})
        Compare(sFile1, sFile2, "S", "S")

        ' Both input files are checked, because highlighting writes into them in place.
        For Each sFile As String In {sFile1, sFile2}
            Dim oSheet As ISheet = OpenWorkbook(sFile).GetSheet("S")
            Dim oChanged As NPOI.XSSF.UserModel.XSSFCellStyle = CType(oSheet.GetRow(1).GetCell(1).CellStyle, NPOI.XSSF.UserModel.XSSFCellStyle)
            Assert.Equal(FillPattern.SolidForeground, oChanged.FillPattern)
            ' 255,255,0 is System.Drawing.Color.Yellow, the ChangeColor that SetOptions stores.
            Assert.Equal(New Byte() {255, 255, 0}, oChanged.FillForegroundXSSFColor.RGB)
            ' The matching cell B1 keeps a style with no fill.
            Assert.Equal(FillPattern.NoFill, oSheet.GetRow(0).GetCell(1).CellStyle.FillPattern)
        Next
    End Sub

    <Fact>
    Public Sub HideMatchingRows_HidesThemInBothFiles()
        SetOptions(msFolder, Sub(s) s.HideMatchingRowCol = True)
        ' The data start on row 2.
        Dim sFile1 As String = Book("a.xls", {Cells(), Cells("x"), Cells("y"), Cells("z")})
        Dim sFile2 As String = Book("b.xls", {Cells(), Cells("x"), Cells("changed"), Cells("z")})
        Compare(sFile1, sFile2, "S", "S")

        For Each sFile As String In {sFile1, sFile2}
            Dim oSheet As ISheet = OpenWorkbook(sFile).GetSheet("S")
            ' The first row is empty and stays visible. Rows 2 and 4 match, so they are hidden.
            ' Row 3 differs, so it stays shown.
            Assert.Equal({False, True, False, True}, {oSheet.GetRow(0).ZeroHeight, oSheet.GetRow(1).ZeroHeight, oSheet.GetRow(2).ZeroHeight, oSheet.GetRow(3).ZeroHeight})
        Next
    End Sub

    <Fact>
    Public Sub ColumnWise_HidesMatchingColumnsInBothFiles()
        SetOptions(msFolder, Sub(s)
                                 ' Column-wise mode with hiding. The report line still gives the
                                 ' row first and then the column.
                                 s.CompareRowWise = False
                                 s.HideMatchingRowCol = True
                             End Sub)
        ' The data start in column B.
        Dim sFile1 As String = Book("a.xls", {Cells(Nothing, "a", "b", "c"), Cells(Nothing, 1, 2, 3)})
        Dim sFile2 As String = Book("b.xls", {Cells(Nothing, "a", "x", "c"), Cells(Nothing, 1, 2, 3)})
        Compare(sFile1, sFile2, "S", "S")

        Assert.Equal({"1|1|3|b|x|Values are different"}, ReportLines(msFolder).ToArray())
        For Each sFile As String In {sFile1, sFile2}
            Dim oSheet As ISheet = OpenWorkbook(sFile).GetSheet("S")
            ' Column A is empty and stays visible. B and D match, so they are hidden. C differs,
            ' so it stays shown.
            Assert.Equal({False, True, False, True}, {oSheet.IsColumnHidden(0), oSheet.IsColumnHidden(1), oSheet.IsColumnHidden(2), oSheet.IsColumnHidden(3)})
        Next
    End Sub

    <Fact>
    Public Sub NewSheetForEachPair_PutsEachPairOnItsOwnReportSheet()
        SetOptions(msFolder, Sub(s) s.OutPutReportOn = eReportOutputOn.eReportPutNewSheetForEachLoop)
        Dim sFile1 As String = MakeWorkbook(Path.Combine(msFolder, "a.xls"), _
            Sub(b)
                AddSheet(b, "P", {Cells("p")})
                AddSheet(b, "Q", {Cells("q")})
            End Sub)
        Dim sFile2 As String = MakeWorkbook(Path.Combine(msFolder, "b.xls"), _
            Sub(b)
                AddSheet(b, "P", {Cells("p2")})
                AddSheet(b, "Q", {Cells("q2")})
            End Sub)
        Compare(sFile1, sFile2, "P", "P", "Q", "Q")

        Dim oReport As IWorkbook = OpenWorkbook(Path.Combine(msFolder, "CompareResult.xls"))
        Assert.Equal(2, oReport.NumberOfSheets)
        ' The sheet for the later pair, Q, is at index 0 and P's is at index 1. Each report sheet
        ' names its pair in the fifth row.
        Assert.Equal("Q", oReport.GetSheetAt(0).GetRow(4).GetCell(1).StringCellValue)
        Assert.Equal("P", oReport.GetSheetAt(1).GetRow(4).GetCell(1).StringCellValue)
        ' ReportLines reads the sheets by index, so Q's line comes first. Serials start again at 1
        ' on each sheet.
        Assert.Equal({"1|1|1|q|q2|Values are different", "1|1|1|p|p2|Values are different"}, ReportLines(msFolder).ToArray())
    End Sub

    <Fact>
    Public Sub ReadOnlyInput_IsRefusedWhenTheFilesWouldBeSaved()
        SetOptions(msFolder, Sub(s) s.HighlightChanges = True)
        Dim sFile1 As String = Book("a.xls", {Cells("x")})
        Dim sFile2 As String = Book("b.xls", {Cells("y")})
        ' Highlighting has to save into the input files, so making a.xls read-only should stop the
        ' run.
        File.SetAttributes(sFile1, FileAttributes.ReadOnly)
        Dim ocCompare As New CCompareExcel
        ocCompare.FirstExcelFilePath = sFile1
        ocCompare.SecondExcelFilePath = sFile2

        Assert.False(ocCompare.StartComparing())
        ' The error message names the read-only file and then lists the chosen options that need
        ' the files saved.
        Assert.StartsWith("File :-" & sFile1 & " is read-only." & vbCrLf & "You have selected following option(s)." & vbCrLf & "    --Highlight changes in specified XLS files", ocCompare.ErrorMessage)
        ' The run is refused before any report is written.
        Assert.False(File.Exists(Path.Combine(msFolder, "CompareResult.xls")))
    End Sub

End Class
