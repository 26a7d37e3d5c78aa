' Drives an Excel instance through COM interop to build, format, show, print, preview and save a
' one-sheet workbook, and to move data between Excel and DataSets, arrays or tab-separated text.
' InitExcel creates the application and a new workbook, trims the workbook to one worksheet and
' keeps that sheet in moWorkSheet. Nearly every other member writes to that sheet, so InitExcel
' must run first, directly or through the DataSet SendDataToExcel, and EndExcel releases the
' objects afterwards. Write-only properties store page, font and report settings in fields that
' SetDefaultSettings, ShowReport and AddRange read later, while the indexed properties format a
' cell or rectangle at once. FastImport and FastExport use their own Excel instance or text file
' and do not touch the shared sheet.
Option Infer On

Imports MSXL = Excel
Imports MSO = Microsoft.Office.Core
Imports System.Data
Imports System.Data.Common
Imports System.Drawing

Imports System.Runtime.InteropServices


''' <summary>
''' Holds at most one Excel application, workbook and worksheet at a time. mbExcelInitialized stops
''' repeated InitExcel calls from creating a second instance while the first is still held.
''' </summary>
Public Class cExcelClass
    Public Event ShowStatus(ByRef sStatus As String)

    ''' <summary>
    ''' Holds the text of the last failure and is read through ErrorMessage. Only failure paths
    ''' assign it and no shown method clears it, so after a later successful call it can still hold
    ''' an older message.
    ''' </summary>
    Dim msErrorMsg As String
    ''' <summary>
    ''' Takes every caught exception through HandleException. Many handlers set ShowMessage to True
    ''' first, and nothing here sets it back, so once one handler has set it, it stays set for all
    ''' later ones. WriteToLog decides whether a second message part is added to msErrorMsg.
    ''' </summary>
    Dim moException As New cException

    Private Structure RangeDetails
        Friend oRange As MSXL.Range
        Friend oRangeBorderStyle As MSXL.Border
        Friend RangeFormat As Byte
        Friend oRnageForeColor As Color
        Friend oRangeBackColor As Color
        Friend oRangeAlignment As Byte
        Friend oRangeValue As Object
    End Structure

    ''' <summary>
    ''' Sized from miRangeIndex when the object is created, while that field is still 0, so it
    ''' starts with one element. AddRange adds one element per call with ReDim Preserve.
    ''' </summary>
    Private moRangeInfo(miRangeIndex) As RangeDetails
    ''' <summary>
    ''' The margins are kept in inches. SetDefaultSettings multiplies each one by 72 to get points,
    ''' so 0.75 becomes 54 and 1 becomes 72.
    ''' </summary>
    Private mnLeftMargin As Single = 0.75 ' left margin default to 3/4 inch
    Private mnRightMargin As Single = 0.75 ' right margin default to 3/4 inch
    Private mnTopMargin As Single = 1 ' top margin default to 1 inch
    Private mnBottomMargin As Single = 1 ' bottom margin default to 1 inch
    ''' <summary>
    ''' Set through the Orientation property and applied to the sheet only when SetDefaultSettings
    ''' runs.
    ''' </summary>
    Private miOrientation As MSXL.XlPageOrientation = MSXL.XlPageOrientation.xlPortrait
    ''' <summary>
    ''' InitExcel creates these objects and EndExcel releases them, innermost first, so that each
    ''' COM wrapper is freed before the object that owns it.
    ''' </summary>
    Private moExcelApp As MSXL.Application
    Private moWorkBook As MSXL.Workbook
    Private moWorkSheet As MSXL.Worksheet
    Private moWorksheets As MSXL.Sheets
    Private moWorkBooks As MSXL.Workbooks
    Private moPageSettings As MSXL.PageSetup

    ''' <summary>
    ''' Alignment codes read by DisplayLogo. Any value other than 1 or 2 centres the logo.
    ''' </summary>
    Const miLeftAlign As Integer = 1
    Const miRightAlign As Integer = 2
    Const miCenterAlign As Integer = 3
    ''' <summary>
    ''' Position last used, updated by the array SendDataToExcel and by InserPageBreak.
    ''' InserPageBreak anchors its break in miCurrentCol, which is 1 until an array export moves it.
    ''' </summary>
    Dim mnCurrentRow As Single = 1
    Dim miCurrentCol As Integer = 1
    ''' <summary>
    ''' Given to the sheet only by SetDefaultSettings, so the name changes only when ShowPreview
    ''' runs.
    ''' </summary>
    Dim msSheetName As String = "Sheet1"
    ''' <summary>
    ''' AddRange applies all four font settings to its range. PutValueInCell applies only
    ''' mnFontSize.
    ''' </summary>
    Dim msFontName As String = "Times New Roman"
    Dim mbFontBold As Boolean = False
    Dim mbFontItalic As Boolean = False
    Dim mnFontSize As Single = 10
    Dim moRange As MSXL.Range
    Dim msFormat As String
    Dim moColor As Color = Color.Black
    ''' <summary>
    ''' WrapText value used by PutValueInCell and by both MergeCells overloads.
    ''' </summary>
    Dim mbWrapText As Boolean
    Dim mbDisplayPageNo As Boolean
    Dim miRangeIndex As Integer
    Dim moRangeBackColor As Color
    Dim moRangeForeColor As Color
    ''' <summary>
    ''' Set through RangeValue. AddRange writes it into every cell of the range it formats, so set
    ''' it before calling AddRange.
    ''' </summary>
    Dim moRangeValue As Object

    ''' <summary>
    ''' ShowReport places the header and footer text in the left, centre or right section chosen by
    ''' the matching alignment field.
    ''' </summary>
    Dim msPageHeader As String ' For The Page Header Text
    Dim miPageHeaderAlignment As Windows.Forms.HorizontalAlignment 'Index for the window header aligntment
    Dim mnPageHeaderFontSize As Single ' font size for the page header
    Dim msPageHeaderFont As String 'font name of page header
    Dim mbPageHeaderBold As Boolean 'Bold value for header
    Dim mbPageHeaderItalic As Boolean 'Italic value for Excel Header
    Dim msPageFooter As String ' For The Page Header Text
    Dim miPageFooterAlignment As Windows.Forms.HorizontalAlignment 'Index for the window header aligntment
    Dim mnPageFooterFontSize As Single ' font size for the page header
    Dim msPageFooterFont As String 'font name of page header
    Dim mbPageFooterBold As Boolean 'Bold value for header
    Dim mbPageFooterItalic As Boolean 'Italic value for Excel Header
    Dim miPageFooterStyle As System.Drawing.FontStyle
    Private msExcelFileName As String

    Private moBorderStyle As MSXL.Border
    Private moBorderPatteren As MSXL.Border
    Private moPapersize As MSXL.XlPaperSize
    Private msHeaderText As String
    Private miReportHeaderAlignment As Integer
    Private msReportHeaderFontname As String
    Private mnReportHeaderFontSize As Single
    Private mbReportHeaderBold As Boolean
    Private mbReportHeaderItalic As Boolean
    Private msReportFooterText As String
    Private miReportFooterAlignment As Integer
    Private msReportFooterFontName As String
    Private mnReportFooterFontSize As Single
    Private mbReportFooterBold As Boolean
    Private mbReportFooterItalic As Boolean

    Private miLastRowNo As Integer
    Private miLastColumnno As Integer
    Private miCurrentSheetNo As Integer
    ''' <summary>
    ''' When False, ValidateSendToExcel refuses to save over an existing export file. When True, it
    ''' still refuses a file that is read-only.
    ''' </summary>
    Private mbOverWriteFile As Boolean
    Private msMacroProperty As String
    Private i As Integer
    Private j As Integer

    ''' <summary>
    ''' InitExcel sets this once the sheet is ready and EndExcel clears it. While it is True,
    ''' InitExcel returns True without doing anything.
    ''' </summary>
    Private mbExcelInitialized As Boolean
    ''' <summary>
    ''' Target of SaveAs in the DataSet SendDataToExcel. It must not be empty when SaveOnly or
    ''' ShowAndSave is chosen.
    ''' </summary>
    Private msExcelExportPath As String

    ''' <summary>
    ''' When True, ShowExcel shows a print preview of all sheets instead of a maximised window, and
    ''' the DataSet SendDataToExcel does not call ShowExcel at all.
    ''' </summary>
    Private mbShowPrintPreview As Boolean


    ''' <summary>
    ''' Read by the RangeFormat property to choose the format string it stores in msFormat.
    ''' </summary>
    Public Enum Format
        Numeric_Format = 1
        String_Format = 2
        Date_Format = 3
    End Enum
    ''' <summary>
    ''' SaveOnly and ShowAndSave save the workbook to msExcelExportPath. ShowOnly and ShowAndSave
    ''' show Excel. SaveOnly also closes Excel when the export is done.
    ''' </summary>
    Public Enum EnumExcelExportOptions
        ShowOnly = 1
        SaveOnly = 2
        ShowAndSave = 3
    End Enum

    ReadOnly Property Exception() As cException
        Get
            Exception = moException
        End Get
    End Property

    ''' <summary>
    ''' Creates Excel, adds a workbook and deletes worksheets from the last one down until one is
    ''' left, which becomes moWorkSheet. Alerts are turned off first so the deletions raise no
    ''' confirmation prompts. Returns True on success or when Excel is already running. On failure
    ''' it returns False, sets msErrorMsg and passes the exception to moException.
    ''' </summary>
    Function InitExcel() As Boolean

        Try
            If (mbExcelInitialized = False) Then

                moExcelApp = New MSXL.ApplicationClass
                moExcelApp.DisplayAlerts = False
                moWorkBooks = moExcelApp.Workbooks
                moWorkBook = moExcelApp.Workbooks.Add
                moWorksheets = moWorkBook.Sheets

                Dim iWorkSheetCount As Integer = moWorksheets.Count
                ' Count is read again after each delete. A workbook that starts with three sheets
                ' loses sheet 3, then sheet 2, and the loop stops when Count is 1.
                While (iWorkSheetCount > 1)
                    moWorkSheet = moWorksheets.Item(iWorkSheetCount)
                    moWorkSheet.Delete()
                    iWorkSheetCount = moWorksheets.Count
                End While

                ' Here iWorkSheetCount is 1, whether the loop ran or the workbook already had a
                ' single sheet.
                moWorkSheet = moWorksheets.Item(iWorkSheetCount)
                ' The flag is set only after every step has succeeded, so a failed call leaves it
                ' False and the next call tries again from the start.
                mbExcelInitialized = True
            End If
            Return True

        Catch ex As Exception

            InitExcel = False
            ' Replaces the message, and adds a second text when logging is on.
            msErrorMsg = GetLangString(111)

            If moException.WriteToLog Then

                msErrorMsg = msErrorMsg & " " & _
                        GetLangString(2)

            End If
            moException.HandleException(ex)

        Finally
        End Try

    End Function

    ''' <summary>
    ''' Closes the workbook without saving, quits Excel and releases the COM objects from the
    ''' innermost (worksheet) up to the application. ReleaseObject sets each field to Nothing.
    ''' </summary>
    Sub EndExcel()
        Try

            ' Does nothing when Excel was never started. Each released field is set to Nothing, so
            ' a second EndExcel call also does nothing.
            If (Not moExcelApp Is Nothing) Then
                ' Alerts are turned off again before Close, so no save prompt can block the close
                ' of the changed workbook.
                moExcelApp.DisplayAlerts = False
                If (Not moWorkSheet Is Nothing) Then
                    ReleaseObject(moWorkSheet)
                End If
                If (Not moWorksheets Is Nothing) Then
                    ReleaseObject(moWorksheets)
                End If
                If (Not moWorkBook Is Nothing) Then
                    moWorkBook.Close()
                    ReleaseObject(moWorkBook)
                End If
                If (Not moWorkBooks Is Nothing) Then
                    ReleaseObject(moWorkBooks)
                End If
                If (Not moExcelApp Is Nothing) Then
                    moExcelApp.Quit()
                    ReleaseObject(moExcelApp)
                End If
                ' Cleared so that the next InitExcel builds a new application instead of returning
                ' at once.
                mbExcelInitialized = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        ' Runs whether the release steps succeeded or failed.
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Copies the stored page header and footer text into the sheet's PageSetup, then shows Excel
    ''' through ShowExcel. Each text goes into one section only, chosen by its alignment field.
    ''' moWorkSheet must exist; if it does not, the exception goes to moException with ShowMessage
    ''' set.
    ''' </summary>
    Sub ShowReport()
        Try
            Dim sOverLapStr As String
            Dim sStatus As String
            Dim i As Integer
            Dim oGlobal As New cGlobalGen
            sOverLapStr = """"

            For i = 1 To Me.moRangeInfo.Length - 1
            Next
            ' Font Setting
            Select Case Me.miPageFooterStyle
                Case Drawing.FontStyle.Bold
                    miPageFooterStyle = Drawing.FontStyle.Bold
                Case Drawing.FontStyle.Italic
                    miPageFooterStyle = Drawing.FontStyle.Italic
                Case Drawing.FontStyle.Regular
                    miPageFooterStyle = Drawing.FontStyle.Regular
            End Select
            ' Page Header setting
            Select Case miPageHeaderAlignment
                Case Windows.Forms.HorizontalAlignment.Center
                    moWorkSheet.PageSetup.CenterHeader = msPageHeader
                Case Windows.Forms.HorizontalAlignment.Left
                    moWorkSheet.PageSetup.LeftHeader = msPageHeader
                Case Windows.Forms.HorizontalAlignment.Right
                    moWorkSheet.PageSetup.RightHeader = msPageHeader

            End Select

            ' Page Footer Setting
            Select Case miPageFooterAlignment
                Case Windows.Forms.HorizontalAlignment.Center
                    moWorkSheet.PageSetup.CenterFooter = msPageFooter
                Case Windows.Forms.HorizontalAlignment.Left
                    moWorkSheet.PageSetup.LeftFooter = msPageFooter
                Case Windows.Forms.HorizontalAlignment.Right
                    moWorkSheet.PageSetup.RightFooter = msPageFooter
            End Select

            ' The result of ShowExcel is ignored here. When Excel is not running, ShowExcel only
            ' sets msErrorMsg and returns False.
            ShowExcel()


        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the running Excel visible. Depending on mbShowPrintPreview, the window is maximised or
    ''' a print preview opens for Application.Sheets, which are the sheets of the active workbook.
    ''' Returns False and sets msErrorMsg when no application exists; exceptions also give False.
    ''' </summary>
    Function ShowExcel() As Boolean
        Try

            If Not moExcelApp Is Nothing Then
                If Not mbShowPrintPreview Then

                    moExcelApp.Visible = True
                    moExcelApp.WindowState = MSXL.XlWindowState.xlMaximized
                    ShowExcel = True
                Else
                    moExcelApp.Visible = True
                    moExcelApp.Sheets.PrintPreview()
                    ShowExcel = True

                End If
            Else
                ShowExcel = False
                msErrorMsg = GetLangString(112)
            End If
            GC.Collect()
        Catch ex As Exception

            ShowExcel = False
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Writes one value into one cell, using the current mbWrapText and mnFontSize. The cell
    ''' wrapper is released in Finally, so it is released after both success and failure.
    ''' </summary>
    Sub PutValueInCell(ByVal nRowIndex As Single, _
                       ByVal iColumnIndex As Integer, _
                       ByVal vCellValue As Object)
        Dim oCell As MSXL.Range = Nothing
        Try

            oCell = moWorkSheet.Cells(nRowIndex, iColumnIndex)
            oCell.Merge()
            oCell.WrapText = mbWrapText
            oCell.Value = vCellValue
            oCell.Font.Size = mnFontSize

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
            ReleaseObject(oCell)
        End Try

    End Sub

    ''' <summary>
    ''' Merges the rectangle from (nStartRow, iStartCol) to (nEndRow, iEndCol), writes the value
    ''' into the merged area, and centres it horizontally.
    ''' </summary>
    Sub MergeCells(ByVal nStartRow As Single, ByVal iStartCol As Integer, _
                   ByVal nEndRow As Single, ByVal iEndCol As Integer, ByVal sCellValue As Object)
        Dim oCell As MSXL.Range = Nothing
        Try

            oCell = moWorkSheet.Range(moWorkSheet.Cells(nStartRow, iStartCol), moWorkSheet.Cells(nEndRow, iEndCol))
            oCell.Merge()
            oCell.Value = sCellValue
            oCell.WrapText = mbWrapText
            oCell.Cells.HorizontalAlignment = MSXL.XlHAlign.xlHAlignCenter
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
            ReleaseObject(oCell)
        End Try
    End Sub

    ''' <summary>
    ''' Same merge as the overload above, but it writes no value and leaves the alignment as it was.
    ''' </summary>
    Sub MergeCells(ByVal nStartRow As Single, ByVal iStartCol As Integer, _
                   ByVal nEndRow As Single, ByVal iEndCol As Integer)
        Dim oCell As MSXL.Range = Nothing
        Try

            oCell = moWorkSheet.Range(moWorkSheet.Cells(nStartRow, iStartCol), moWorkSheet.Cells(nEndRow, iEndCol))
            oCell.Merge()
            oCell.WrapText = mbWrapText
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
            ReleaseObject(oCell)
        End Try
    End Sub

    ''' <summary>
    ''' Attaches a comment to one cell. Excel raises an error if the cell already has a comment;
    ''' that error is caught and passed to moException.
    ''' </summary>
    Sub AddCommentToCell(ByVal nRowIndex As Single, ByVal iColIndex As Integer, _
                        ByVal sComment As String)
        Dim oCell As MSXL.Range = Nothing
        Try

            oCell = moWorkSheet.Cells(nRowIndex, iColIndex)
            oCell.AddComment(sComment)

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
            ReleaseObject(oCell)
        End Try
    End Sub
    'This function will display logo
    Public Sub DisplayLogo(ByVal nLogoHeight As Single, _
                           ByVal nLogoWidth As Single, _
                           ByVal sLogoFilePath As String, _
                           ByVal iLogoAlignment As Integer, _
                           ByRef iCurrentRow As Integer, _
                           Optional ByVal iEndColIndex As Integer = 0)
        Dim iPointsPerInch As Integer
        Dim iShapeCount As Integer
        Dim iRowIndex As Integer
        Dim nRow As MSXL.Range
        Dim iEndColumn As Integer
        Dim nLogoImage As MSXL.Shape
        ' GetDefaultPointsPerInch returns points per inch as an integer, and this value is used
        ' below to turn the logo height into a number of rows.
        iPointsPerInch = GetDefaultPointsPerInch()
        ' The logo from sLogoFilePath is added as the last shape on the sheet. A file that
        ' cannot be read fails here, and there is no Try here, so the exception reaches the
        ' caller.
        moWorkSheet.Shapes.AddPicture(sLogoFilePath, False, True, 0, 0, nLogoWidth * 72, nLogoHeight * 72)
        ' The picture just added is the last shape, so its index equals the shape count. The lines
        ' below size and place it through that index.
        iShapeCount = moWorkSheet.Shapes.Count

        ' Number of extra rows the logo spans, taking each row as 12.5 points. A 1-inch logo at 72
        ' points per inch gives CInt(5.76) = 6.
        iRowIndex = CInt(nLogoHeight * iPointsPerInch / 12.5)
        ' When iEndColIndex is left at 0, the merged block spans columns 1 to 10.
        If iEndColIndex <> 0 Then
            nRow = moWorkSheet.Range(moWorkSheet.Cells(iCurrentRow, 1), moWorkSheet.Cells(iCurrentRow + iRowIndex, iEndColIndex))
        Else
            nRow = moWorkSheet.Range(moWorkSheet.Cells(iCurrentRow, 1), moWorkSheet.Cells(iCurrentRow + iRowIndex, 10))
        End If

        ' iCurrentRow is ByRef, so the caller's row moves to the first row below the block.
        ' Starting at row 1 with 6 extra rows, the block is rows 1 to 7 and iCurrentRow becomes 8.
        iCurrentRow = (iCurrentRow + iRowIndex + 1)
        nRow.Merge()

        ' Height and width are set again in points, 72 per inch, the same sizes passed to
        ' AddPicture.
        moWorkSheet.Shapes.Item(iShapeCount).Height = nLogoHeight * 72
        moWorkSheet.Shapes.Item(iShapeCount).Width = nLogoWidth * 72
        moWorkSheet.Shapes.Item(iShapeCount).Top = nRow.Top

        If iLogoAlignment = miLeftAlign Then
            moWorkSheet.Shapes.Item(iShapeCount).Left = nRow.Left
        ElseIf iLogoAlignment = miRightAlign Then
            ' The block starts in column 1, whose Left is 0, so its width is also its right edge.
            ' For a 480-point block and a 144-point logo, Left becomes 336.
            moWorkSheet.Shapes.Item(iShapeCount).Left = nRow.Width - moWorkSheet.Shapes.Item(iShapeCount).Width
        Else
            ' Any other alignment value centres the logo. For a 480-point block and a 144-point
            ' logo, Left = 240 - 72 = 168.
            moWorkSheet.Shapes.Item(iShapeCount).Left = (nRow.Width / 2) - (moWorkSheet.Shapes.Item(iShapeCount).Width / 2)
        End If

    End Sub

    ' This function exports data to excel at current row position,
    ' Skipping current row is provided by user in calling function -
    ' Current Row - initially 1
    ' For subsequent calls,current row may include data from earlier calls
    ' Function records the number of used rows after each call

    Sub SendDataToExcel(ByVal oArray As Object, _
                        ByVal nStartRowIndex As Single, _
                        ByVal iStartColIndex As Integer)
        ' oArray must be a two-dimensional array. Its elements are written in one operation, not
        ' cell by cell.
        Dim iColCount As Integer
        Dim iRowCount As Integer
        Dim iRow As Integer
        Dim iCol As Integer
        Dim oXlRange As MSXL.Range

        miCurrentCol = iStartColIndex
        mnCurrentRow = nStartRowIndex

        ' GetUpperBound gives the last index, not the count. A zero-based array with bounds (2, 3)
        ' fills rows start to start + 2 and columns start to start + 3, which is 3 by 4 cells.
        iRowCount = oArray.GetUpperBound(0)
        iColCount = oArray.GetUpperBound(1)

        ' The target rectangle has the same size as the array, so the Value2 assignment fills
        ' every cell in one COM call.
        oXlRange = moWorkSheet.Range(moWorkSheet.Cells(nStartRowIndex, iStartColIndex), _
                                     moWorkSheet.Cells(mnCurrentRow + iRowCount, _
                                                    miCurrentCol + iColCount))
        oXlRange.Value2 = oArray

        ' UsedRange.Rows.Count counts from the first used row. It equals the last row number only
        ' when the used range starts at row 1.
        miLastRowNo = moWorkSheet.UsedRange.Rows.Count ' total number of rows used
    End Sub
   
    ''' <summary>
    ''' Writes each table of the DataSet below the previous one, then optionally autofits columns,
    ''' and finally saves, shows or closes Excel as uExportOption says. ValidateSendToExcel starts
    ''' Excel and checks the save path first; if it fails, nothing is written and False is returned
    ''' with msErrorMsg set. Every value is joined to an empty string, so it is written as text, and
    ''' a DBNull value becomes an empty cell.
    ''' </summary>
    Function SendDataToExcel(ByVal oDataSet As DataSet, _
                             ByVal iStartRowIndex As Integer, _
                             ByVal iStartColIndex As Integer, _
                             Optional ByVal uExportOption As EnumExcelExportOptions = EnumExcelExportOptions.ShowOnly, _
                             Optional ByVal bPrintColumnName As Boolean = False, _
                             Optional ByVal bColumnAutoFit As Boolean = False, _
                             Optional ByVal bApplyDataType As Boolean = False) As Boolean

        Dim sOverLapStr As String = String.Empty
        Dim iColCount, iRowCount, iTotalRows, iMaxRowCount, iStringColIndex(), iStringColSize As Integer
        Dim iColIndex, iRowIndex, iStringJCounter As Integer
        Dim oCurrentTable As System.Data.DataTable
        Dim oXlRange, oColRange As MSXL.Range
        Dim sCol As String
        Dim sRangeName As String
        ' Column letters indexed from 0, used to build the end column of each table's range.
        Dim [Char] As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        Dim CharLen As Integer = [Char].Length
        Try

            ' The return value also serves as the success flag for the rest of the method.
            SendDataToExcel = ValidateSendToExcel(uExportOption)
            If SendDataToExcel Then

                For Each oCurrentTable In oDataSet.Tables

                    'Build up a string array
                    Dim oArray(oCurrentTable.Rows.Count, oCurrentTable.Columns.Count) As Object

                    ' The array's upper bounds equal the row and column counts, one more than the
                    ' data needs, which leaves room for the header row when column names are
                    ' printed. iTotalRows is the next array row to fill.
                    iTotalRows = 0
                    ' ReDim to -1 gives an empty array, so Length stays 0 until a String column is
                    ' found.
                    ReDim iStringColIndex(-1)
                    iStringJCounter = 0

                    If bPrintColumnName = True Then
                        For iColIndex = 0 To oCurrentTable.Columns.Count - 1
                            ' Each column name gets five trailing spaces.
                            oArray(iTotalRows, iColIndex) = "" & oCurrentTable.Columns(iColIndex).ColumnName & Space(5)
                        Next
                        iTotalRows = iTotalRows + 1
                    End If

                    If bApplyDataType = True Then
                        For iColIndex = 0 To oCurrentTable.Columns.Count - 1
                            ' Positions are stored 1-based because the Columns collection used
                            ' below is indexed from 1: table column 0 becomes range column 1.
                            If oCurrentTable.Columns(iColIndex).DataType.ToString = "System.String" Then
                                ReDim Preserve iStringColIndex(iStringJCounter)
                                iStringColIndex(iStringJCounter) = iColIndex + 1
                                iStringJCounter = iStringJCounter + 1
                            End If
                        Next

                    End If
                    For iRowIndex = 0 To oCurrentTable.Rows.Count - 1
                        For iColIndex = 0 To oCurrentTable.Columns.Count - 1
                            ' ItemArray builds a new array on every call, so this line creates one
                            ' array per cell.
                            oArray(iTotalRows, iColIndex) = "" & oCurrentTable.Rows(iRowIndex).ItemArray(iColIndex)
                        Next
                        iTotalRows = iTotalRows + 1
                    Next

                    If iStartColIndex + oCurrentTable.Columns.Count - 1 > CharLen Then

                        ' Two-letter end column, first letter. For end column 30, (29 \ 26) - 1 =
                        ' 0 gives "A". This step runs only past column 26.
                        sOverLapStr = [Char].Substring(((iStartColIndex + oCurrentTable.Columns.Count - 2) \ CharLen) - 1, 1)

                    End If
                    ' Last letter of the end column, the start column plus the column count less
                    ' one. For end column 30, 29 Mod 26 = 3 gives "D", so the range ends in
                    ' column AD. For end column 26, 25 gives "Z".
                    sOverLapStr = sOverLapStr & [Char].Substring((iStartColIndex + oCurrentTable.Columns.Count - 2) Mod CharLen, 1)
                    ' The start column letter comes from its number by adding 64: 1 gives "A" and
                    ' 3 gives "C".
                    sCol = Chr(64 + iStartColIndex)
                    ' The range covers the header row as well as the data rows. Starting at row 1
                    ' with 10 rows and four columns, it is "A1:D11".
                    sRangeName = String.Format(sCol & iStartRowIndex & ":{0}{1}", sOverLapStr, oCurrentTable.Rows.Count + iStartRowIndex)
                    If bApplyDataType = True Then

                        If iStringColIndex.Length > 0 Then
                            ' Columns of the target range, so index 1 is the range's first column,
                            ' whatever iStartColIndex is.
                            oXlRange = moWorkSheet.Range(sRangeName).Columns
                            iColCount = oXlRange.Count
                            For iStringJCounter = 0 To iStringColIndex.Length - 1

                                oColRange = oXlRange.Columns(iStringColIndex(iStringJCounter))
                                ' The text format is set before Value2 is written, so the strings
                                ' in those columns are kept as text, for example with their
                                ' leading zeros.
                                oColRange.NumberFormat = "@"
                                ReleaseObject(oColRange)
                            Next
                            ReleaseObject(oXlRange)
                        End If


                    End If

                    ' One Value2 assignment writes the whole table, header included.
                    moWorkSheet.Range(sRangeName).Value2 = oArray

                    ' sOverLapStr is built by concatenation, so it is cleared here before the next
                    ' table's end column is built.
                    oArray = Nothing
                    sOverLapStr = ""
                    ' The next table starts below this one. With 10 data rows from row 1 the
                    ' next start row is 11, or 12 when column names are printed.
                    iStartRowIndex = iStartRowIndex + oCurrentTable.Rows.Count
                    If bPrintColumnName = True Then
                        iStartRowIndex = iStartRowIndex + 1
                    End If

                Next

                ' Autofit runs over every used column of the sheet, including columns that this
                ' export did not write.
                If bColumnAutoFit = True Then
                    oXlRange = moWorkSheet.UsedRange.Columns
                    iColCount = oXlRange.Count
                    For iColIndex = 1 To iColCount
                        oColRange = oXlRange.Columns(iColIndex)
                        oColRange.AutoFit()
                        ReleaseObject(oColRange)
                    Next
                    ReleaseObject(oXlRange)
                End If


                miLastRowNo = moWorkSheet.UsedRange.Rows.Count ' total number of rows used
                oDataSet = Nothing
                If uExportOption = EnumExcelExportOptions.SaveOnly Or uExportOption = EnumExcelExportOptions.ShowAndSave Then
                    ' The existing file is deleted before SaveAs. ValidateSendToExcel has already
                    ' refused an existing file unless overwriting is allowed and the file is not
                    ' read-only.
                    If System.IO.File.Exists(msExcelExportPath) Then
                        System.IO.File.Delete(msExcelExportPath)
                    End If
                    moWorkSheet.SaveAs(msExcelExportPath)
                End If

                If uExportOption = EnumExcelExportOptions.ShowAndSave Or uExportOption = EnumExcelExportOptions.ShowOnly Then
                    ' With mbShowPrintPreview set, Excel is not made visible here.
                    If Not mbShowPrintPreview Then
                        ShowExcel()
                    End If
                ElseIf uExportOption = EnumExcelExportOptions.SaveOnly Then
                    ' SaveOnly closes and releases Excel, so the next export starts a new instance
                    ' through InitExcel.
                    EndExcel()
                End If
            End If
        Catch ex As Exception
            SendDataToExcel = False
            msErrorMsg = GetLangString(110)

            If moException.WriteToLog Then

                msErrorMsg = msErrorMsg & " " & _
                        GetLangString(2)

            End If
            moException.HandleException(ex)

        Finally
        End Try

    End Function
    ' it is used to insert page break.
    Sub InserPageBreak(ByVal nCurrentRowIndex As Single)
        Dim oCell As MSXL.Range
        Dim oPageBreak As MSXL.HPageBreak

        ' The break goes before the row after nCurrentRowIndex: for 20, row 20 ends its page and
        ' row 21 starts the next one. Only the row of the anchor cell matters for where the break
        ' falls.
        mnCurrentRow = nCurrentRowIndex

        oCell = moWorkSheet.Cells(mnCurrentRow + 1, miCurrentCol)
        oPageBreak = moWorkSheet.HPageBreaks.Add(oCell)
    End Sub
    ' used to specify range of values. 
    Sub AddRange(ByVal nStartRow As Single, _
                 ByVal iStartCol As Integer, _
                 ByVal nEndRow As Single, _
                 ByVal iEndCol As Integer)
        Dim oNewRange As MSXL.Range = Nothing
        Try


            ' Each call adds one element to moRangeInfo.
            miRangeIndex = miRangeIndex + 1
            ReDim Preserve moRangeInfo(miRangeIndex)

            oNewRange = moWorkSheet.Range(moWorkSheet.Cells(nStartRow, iStartCol), _
                                          moWorkSheet.Cells(nEndRow, iEndCol))
            ' The current font fields are applied to the whole range. The range is then centred
            ' and moRangeValue is written to every cell; an array of matching shape fills the
            ' cells one by one.
            oNewRange.Font.Name = msFontName
            oNewRange.Font.Italic = mbFontItalic
            oNewRange.Font.Size = mnFontSize
            oNewRange.Font.Bold = mbFontBold
            oNewRange.Cells.HorizontalAlignment = MSXL.XlHAlign.xlHAlignCenter
            oNewRange.Value = moRangeValue

        Catch ex As Exception

            moException.HandleException(ex)
        Finally
            ReleaseObject(oNewRange)
        End Try

    End Sub
    ' used to display cell value with sum function.
    Function CalculateSumValue(ByVal iStartRowOfRange As Integer, _
                         ByVal iStartColOfRange As Integer, _
                         ByVal iEndRowOfRange As Integer, _
                         ByVal iEndColOfRange As Integer, _
                         ByVal iResultRowIndex As Integer, _
                         ByVal iResultColIndex As Integer) As Double
        Dim oSRange As MSXL.Range = Nothing
        Dim oDRange As MSXL.Range = Nothing
        Dim dCellValue As Double
        Dim sStartCol As String
        Dim sEndCol As String
        Try

            oSRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowOfRange, iStartColOfRange), _
                                        moWorkSheet.Cells(iEndRowOfRange, iEndColOfRange))

            oDRange = moWorkSheet.Cells(iResultRowIndex, iResultColIndex)
            ' Column numbers become single letters by adding 64: 1 gives "A" and 26 gives "Z".
            sStartCol = Chr(64 + iStartColOfRange)
            sEndCol = Chr(64 + iEndColOfRange)

            ' For rows 2 to 5 of columns B to C, the result cell gets =Sum(B2:C5).
            oDRange.Formula = "=Sum(" & sStartCol & iStartRowOfRange & ":" & sEndCol & iEndRowOfRange & ")"

            ' Reading Value right after setting Formula gives the computed sum when Excel
            ' calculates automatically.
            dCellValue = oDRange.Value
            ' On any failure the Catch does not set a result, so the function returns 0.
            Return dCellValue

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
            ReleaseObject(oDRange)
            ReleaseObject(oSRange)
        End Try
    End Function  ' Function clossed

    ' used to display cell value with Avarage function.
    Function CalculateAvgValue(ByVal iStartRowOfRange As Integer, _
                         ByVal iStartColOfRange As Integer, _
                         ByVal iEndRowOfRange As Integer, _
                         ByVal iEndColOfRange As Integer, _
                         ByVal iResultRowIndex As Integer, _
                         ByVal iResultColIndex As Integer) As Double
        Dim oSRange As MSXL.Range = Nothing
        Dim oDRange As MSXL.Range = Nothing
        Dim dCellValue As Double
        Dim sStartCol As String
        Dim sEndCol As String
        Try

            oSRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowOfRange, iStartColOfRange), _
                                        moWorkSheet.Cells(iEndRowOfRange, iEndColOfRange))

            oDRange = moWorkSheet.Cells(iResultRowIndex, iResultColIndex)
            sStartCol = Chr(64 + iStartColOfRange)
            sEndCol = Chr(64 + iEndColOfRange)

            ' Same steps as CalculateSumValue with AVERAGE. A failure returns 0, and unlike the
            ' sum this handler does not set ShowMessage.
            oDRange.Formula = "=AVERAGE(" & sStartCol & iStartRowOfRange & ":" & sEndCol & iEndRowOfRange & ")"

            dCellValue = oDRange.Value
            Return dCellValue

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ReleaseObject(oDRange)
            ReleaseObject(oSRange)
        End Try
    End Function  ' Function clossed
    ' used to set column width.
    Sub ColumnWidth(ByVal nStartRow As Single, _
                   ByVal iStartCol As Integer, _
                   ByVal nEndRow As Single, _
                   ByVal iEndCol As Integer, _
                   ByVal iColumnWidth As Integer)
        Dim oCell As MSXL.Range
        Try

            ' Width is in Excel's character-width units and applies to every column the rectangle
            ' touches. The row arguments only help build the range.
            oCell = moWorkSheet.Range(moWorkSheet.Cells(nStartRow, iStartCol), moWorkSheet.Cells(nEndRow, iEndCol))
            oCell.ColumnWidth = iColumnWidth
        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        End Try
    End Sub
    'the data object which is array will be written into text file with tab delimitted.
    Sub FastExport(ByVal sFileNameWithPath As String, _
                    ByVal oArray As Object, _
                    ByVal iStartRowIndex As Integer)
        ' Writes a two-dimensional array to a text file, one tab-separated line per array row,
        ' each with a trailing tab, and appends when the file already exists. Array row 0 is
        ' always written first; after it come the rows from iStartRowIndex - 1 to the last one.
        Dim bFileExists As Boolean
        Dim bFileStreamOpen As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim sPacket As String
        Dim oFileStream As IO.FileStream
        Dim oFileStreamWriter As IO.StreamWriter

        Try
            sPacket = ""
            bFileStreamOpen = False
            bFileExists = False

            bFileExists = System.IO.File.Exists(sFileNameWithPath)

            If bFileExists = True Then
                oFileStream = System.IO.File.Open(sFileNameWithPath, _
                                                  IO.FileMode.Append, _
                                                  IO.FileAccess.Write)

            Else
                'We will create a new file
                oFileStream = System.IO.File.Open(sFileNameWithPath, _
                                                  IO.FileMode.Create, _
                                                  IO.FileAccess.Write)

            End If

            ' A StreamWriter built on a stream writes UTF-8 without a byte-order mark.
            oFileStreamWriter = New IO.StreamWriter(oFileStream)

            ' Records that both streams exist, so Finally closes them only when they were opened.
            bFileStreamOpen = True

            ' Do First Row Export
            For i = 0 To oArray.GetUpperBound(1)
                ' A Nothing element makes ToString throw. The handler then reports the error, and
                ' Finally closes the file, which keeps the lines already written.
                sPacket = sPacket & oArray(0, i).ToString & Chr(9) 'Chr(9) Is The ASCII Code For Tab
            Next i

            oFileStreamWriter.WriteLine(sPacket)

            sPacket = ""

            ' Write The Rest Of the Data
            iStartRowIndex = iStartRowIndex - 1 ' take care of header row

            ' For iStartRowIndex = 3, array rows 2 to the last are written. A value of 1 or less
            ' writes only row 0.
            If iStartRowIndex >= 1 Then
                For j = iStartRowIndex To oArray.GetUpperBound(0)

                    For i = 0 To oArray.GetUpperBound(1)
                        sPacket = sPacket & oArray(j, i).ToString & Chr(9) 'Chr(9) Is The ASCII Code For Tab
                    Next i

                    oFileStreamWriter.WriteLine(sPacket)
                    sPacket = ""
                Next j
            End If

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
            If bFileStreamOpen = True Then
                ' Closing the writer first flushes its buffer into the file stream.
                oFileStreamWriter.Close()
                oFileStream.Close()
                bFileStreamOpen = False
            End If

            oFileStreamWriter = Nothing
            oFileStream = Nothing
        End Try

    End Sub
    ' import and excel sheet.
    Function FastImport(ByVal sFileNameWithPath As String, _
                        ByRef oDataSet As DataSet, _
                        Optional ByVal iSheetNo As Integer = 1, _
                        Optional ByVal iStartRowNo As Long = 1, _
                        Optional ByVal iEndRowNo As Long = 0, _
                        Optional ByVal iStartColumnNo As Integer = 1, _
                        Optional ByVal iEndColumnNo As Integer = 0) As Boolean

        ' Opens the file in a separate Excel instance, reads a rectangle of one sheet into an
        ' array and quits that instance. It then builds a new DataSet holding one table of String
        ' columns, which get the DataTable's default names. Start row and column default to 1, and
        ' an end of 0 means the last used row or column. Returns False and sets msErrorMsg when
        ' the file is missing or any step throws.
        Dim oObjects(,) As Object
        Dim i As Integer
        Dim j As Integer
        Dim oNewRow As System.Data.DataRow
        Dim oDataTable As System.Data.DataTable
        Dim oExcel As MSXL.Application
        Dim oWorkSheet As MSXL.Worksheet
        Dim oWorkBook As MSXL.Workbook

        Try

            FastImport = True

            If System.IO.File.Exists(sFileNameWithPath) Then

                oExcel = New MSXL.ApplicationClass
                oWorkBook = oExcel.Workbooks.Open(sFileNameWithPath)

                ' Sheets is indexed from 1.
                oWorkSheet = oWorkBook.Sheets(iSheetNo)

                ' 0 means up to the used range's last row: its first row plus its row count
                ' less one.
                If iEndRowNo = 0 Then
                    iEndRowNo = oWorkSheet.UsedRange.Row + oWorkSheet.UsedRange.Rows.Count - 1
                End If

                ' 0 means up to the used range's last column, likewise.
                If iEndColumnNo = 0 Then

                    iEndColumnNo = oWorkSheet.UsedRange.Column + oWorkSheet.UsedRange.Columns.Count - 1
                End If


                ' Value of a multi-cell range comes back as a 1-based two-dimensional array, which
                ' is why the loops below start at 1.
                oObjects = oWorkSheet.Range(oWorkSheet.Cells(iStartRowNo, iStartColumnNo), _
                                            oWorkSheet.Cells(iEndRowNo, iEndColumnNo)).Value
                ' Excel is closed as soon as the values are copied, before the DataTable is built.
                oWorkSheet = Nothing

                oWorkBook.Close()
                oWorkBook = Nothing

                oExcel.Quit()
                oExcel = Nothing

                ' Collecting after the references are dropped lets the runtime release the COM
                ' wrappers, so the Excel process can exit.
                System.GC.Collect()

            Else
                FastImport = False
                msErrorMsg = GetLangString(119) & " " & sFileNameWithPath
            End If

            If FastImport Then
                ' For this 1-based array, GetUpperBound(1) is the column count, so a rectangle
                ' with at least one column passes.
                If oObjects.GetUpperBound(1) > 0 Then

                    oDataTable = New System.Data.DataTable

                    ' Now Add The Columns To The Data Table
                    For i = 1 To oObjects.GetUpperBound(1)
                        ' Adds one String column for each sheet column.
                        oDataTable.Columns.Add("", _
                                               System.Type.GetType("System.String"))
                    Next i

                    ' Put The Values Into The DataTable
                    For j = 1 To oObjects.GetUpperBound(0)

                        oNewRow = oDataTable.NewRow

                        For i = 1 To oObjects.GetUpperBound(1)
                            ' Sheet column i goes to table column i - 1.
                            oNewRow(i - 1) = oObjects(j, i) '  because of zero based object array  - add sheet value in the first col
                        Next i

                        oDataTable.Rows.Add(oNewRow)

                    Next j

                    ' Put The New Table Into The Dataset
                    oDataSet = New Data.DataSet
                    oDataSet.Tables.Add(oDataTable)
                Else
                    FastImport = False
                    msErrorMsg = GetLangString(120)
                End If

            End If

        Catch ex As Exception
            FastImport = False
            msErrorMsg = GetLangString(121)
            ' A failure before the close above leaves the file open and Excel running.
            If (Not oWorkBook Is Nothing) Then
                oWorkBook.Close()
            End If
            If (Not oExcel Is Nothing) Then
                oExcel.Quit()
            End If


            If moException.WriteToLog Then

                msErrorMsg = msErrorMsg & vbCrLf & GetLangString(2)

            End If
            moException.HandleException(ex)

        Finally
        End Try
    End Function

    ''' <summary>
    ''' Turns a one- or two-letter column reference into a number, ignoring case and surrounding
    ''' spaces: "c" gives 3. For two letters it returns first × 26 + second, so "AB" gives 1 × 26 +
    ''' 2 = 28. Any other length, or a character outside a to z, gives 0, and so does a caught
    ''' exception.
    ''' </summary>
    Function GetExcelColNo(ByVal sColumnRef As String) As Integer
        Try
            Dim iColNo As Integer = 0

            Dim iFirstvalue As Integer
            Dim iSecondValue As Integer
            Dim sColumn As String

            sColumn = Trim(sColumnRef)
            sColumn = LCase(sColumn) 'convert the column reference into lower case
            If Len(sColumn) = 1 Then
                iColNo = InStr("abcdefghijklmnopqrstuvwxyz", sColumn)
            ElseIf Len(sColumn) = 2 Then
                Dim sChar1 As String = Mid(sColumn, 1, 1)
                iFirstvalue = InStr("abcdefghijklmnopqrstuvwxyz", sChar1)
                If iFirstvalue > 0 Then
                    Dim sChar2 As String = Mid(sColumn, 2, 1)
                    iSecondValue = InStr("abcdefghijklmnopqrstuvwxyz", sChar2)
                    If iSecondValue > 0 Then
                        iColNo = iFirstvalue * 26 + iSecondValue
                    End If
                End If
            End If
            Return iColNo
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Prints Application.Sheets, the sheets of the active workbook. Returns True when Excel is not
    ''' running, because nothing is attempted then.
    ''' </summary>
    Function PrintExcelReport() As Boolean
        Try
            PrintExcelReport = True


            If (Not moExcelApp Is Nothing) Then
                moExcelApp.Sheets.PrintOut()
            End If

        Catch ex As Exception
            PrintExcelReport = False
            moException.HandleException(ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Applies orientation, margins and sheet name through SetDefaultSettings, then makes Excel
    ''' visible and previews only moWorkSheet. If InitExcel has not run, the exception goes to
    ''' moException and the function returns False.
    ''' </summary>
    Function ShowPreview() As Boolean
        Try 
            SetDefaultSettings()
            moExcelApp.Visible = True
            moWorkSheet.PrintPreview()
            ShowPreview = True
        Catch ex As Exception
            ShowPreview = False
            moException.HandleException(ex)

        Finally
        End Try
    End Function

#Region "   Public Properties "

    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Only stored here; the sheet gets this name when SetDefaultSettings runs.
    ''' </summary>
    Public WriteOnly Property SheetName() As String
        Set(ByVal Value As String)
            msSheetName = Value
        End Set
    End Property

    ''' <summary>
    ''' Given in inches, like the other three margin properties; SetDefaultSettings converts them to
    ''' points.
    ''' </summary>
    Public WriteOnly Property LeftMargine() As Single
        Set(ByVal Value As Single)
            mnLeftMargin = Value
        End Set
    End Property

    Public WriteOnly Property RightMargine() As Single
        Set(ByVal Value As Single)
            mnRightMargin = Value
        End Set
    End Property

    Public WriteOnly Property TopMargine() As Single
        Set(ByVal Value As Single)
            mnTopMargin = Value
        End Set
    End Property

    Public WriteOnly Property BottomMargine() As Single
        Set(ByVal Value As Single)
            mnBottomMargin = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps mGlobal.Orientation to Excel's orientation. Any other value keeps the previous setting.
    ''' </summary>
    Public WriteOnly Property Orientation() As mGlobal.Orientation
        Set(ByVal Value As mGlobal.Orientation)

            Select Case Value

                Case mGlobal.Orientation.xlLandscape

                    miOrientation = MSXL.XlPageOrientation.xlLandscape

                Case mGlobal.Orientation.xlPortrait

                    miOrientation = MSXL.XlPageOrientation.xlPortrait
            End Select

        End Set
    End Property
    Public WriteOnly Property RangeValue() As Object  '  specifying range of data
        Set(ByVal value As Object)
            moRangeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Stores a format string in msFormat: "@" for text, "#0.00" for two decimals, and for the date
    ''' case the text returned by DateString. Values outside the enum leave msFormat unchanged.
    ''' </summary>
    Public WriteOnly Property RangeFormat() As Integer
        Set(ByVal value As Integer)

            Select Case value

                Case Format.String_Format

                    msFormat = "@"

                Case Format.Numeric_Format

                    msFormat = "#0.00"

                Case Format.Date_Format

                    msFormat = DateString()

            End Select

        End Set
    End Property
    Public WriteOnly Property PageHeader() As String
        Set(ByVal Value As String)
            msPageHeader = Value
        End Set

    End Property
    Public WriteOnly Property PageHeaderAlignment() As Global.System.Windows.Forms.HorizontalAlignment
        Set(ByVal Value As Global.System.Windows.Forms.HorizontalAlignment)
            miPageHeaderAlignment = Value
        End Set

    End Property
    Public WriteOnly Property PageFooter() As String
        Set(ByVal Value As String)
            msPageFooter = Value
        End Set
    End Property
    Public WriteOnly Property PageFooterAlignment() As Global.System.Windows.Forms.HorizontalAlignment
        Set(ByVal Value As Global.System.Windows.Forms.HorizontalAlignment)
            miPageFooterAlignment = Value
        End Set
    End Property

    Public WriteOnly Property PageHeaderFontSize() As Single
        Set(ByVal Value As Single)
            mnPageHeaderFontSize = Value
        End Set
    End Property

    Public WriteOnly Property PageHeaderFontName() As System.String
        Set(ByVal Value As String)
            msPageHeaderFont = Value
        End Set
    End Property
    ''' <summary>
    ''' A FontStyle stored in a Boolean field: any style other than Regular, which is 0, stores
    ''' True. The other header and footer bold and italic properties work the same way.
    ''' </summary>
    Public WriteOnly Property PageHeaderFontBold() As Global.System.Drawing.FontStyle
        Set(ByVal Value As Global.System.Drawing.FontStyle)
            mbPageHeaderBold = Value
        End Set
    End Property
    Public WriteOnly Property PageHeaderFontItalic() As Global.System.Drawing.FontStyle
        Set(ByVal Value As Global.System.Drawing.FontStyle)
            mbPageHeaderItalic = Value
        End Set
    End Property

    Public WriteOnly Property PageFooterFontSize() As Single
        Set(ByVal Value As Single)
            mnPageFooterFontSize = Value
        End Set
    End Property
    Public WriteOnly Property PageFooterFontName() As System.String
        Set(ByVal Value As System.String)
            msPageFooterFont = Value
        End Set
    End Property

    Public WriteOnly Property PageFooterFontBold() As Global.System.Drawing.FontStyle
        Set(ByVal Value As Global.System.Drawing.FontStyle)
            mbPageFooterBold = Value
        End Set
    End Property

    Public WriteOnly Property PageFooterFontItalic() As Global.System.Drawing.FontStyle
        Set(ByVal Value As Global.System.Drawing.FontStyle)
            mbPageFooterItalic = Value
        End Set
    End Property
    ' reference of application object is given.

    ReadOnly Property XlsApp() As MSXL.Application
        Get
            ' Returns the live application: Nothing before InitExcel and after EndExcel.
            Return moExcelApp
        End Get


    End Property
    ReadOnly Property XlsWorkbook() As MSXL.Workbook
        Get
            Return moWorkBook
        End Get

    End Property
   
    WriteOnly Property XlsAppFilename() As String
        Set(ByVal value As String)
            msExcelFileName = value
        End Set


    End Property
    Public WriteOnly Property PaperSize() As Integer
        Set(ByVal Value As Integer)


        End Set
    End Property

    Public WriteOnly Property DisplayPageNo() As Boolean

        Set(ByVal Value As Boolean)
            mbDisplayPageNo = Value
        End Set

    End Property

    Public WriteOnly Property ReportHeaderText() As String

        Set(ByVal Value As String)
            msHeaderText = Value
        End Set

    End Property

    Public WriteOnly Property ReportHeaderAlignment() As Integer

        Set(ByVal Value As Integer)
            miReportHeaderAlignment = Value
        End Set

    End Property

    Public WriteOnly Property ReportHeaderFontname() As String

        Set(ByVal Value As String)
            msReportHeaderFontname = Value
        End Set

    End Property
    Public WriteOnly Property ReportHeaderFontSize() As Single

        Set(ByVal Value As Single)
            mnReportHeaderFontSize = Value
        End Set

    End Property

    Public WriteOnly Property ReportHeaderBold() As Boolean
        Set(ByVal Value As Boolean)
            mbReportHeaderBold = Value
        End Set
    End Property

    Public WriteOnly Property ReportHeaderItalic() As Boolean
        Set(ByVal Value As Boolean)
            mbReportHeaderItalic = Value
        End Set
    End Property
   
    Public WriteOnly Property ReportFooterText() As String

        Set(ByVal Value As String)
            msReportFooterText = Value
        End Set

    End Property
    Public WriteOnly Property ReportFooterAlignment() As Integer

        Set(ByVal Value As Integer)
            miReportFooterAlignment = Value
        End Set

    End Property
    Public WriteOnly Property ReportFooterFontname() As String
        Set(ByVal Value As String)
            msReportFooterFontName = Value
        End Set
    End Property
    Public WriteOnly Property ReportFooterFontsize() As Single
        Set(ByVal Value As Single)
            mnReportFooterFontSize = Value
        End Set
    End Property

    Public WriteOnly Property ReportFooterBold() As Boolean
        Set(ByVal Value As Boolean)
            mbReportFooterBold = Value
        End Set
    End Property

    Public WriteOnly Property ReportFooterItalic() As Boolean
        Set(ByVal Value As Boolean)
            mbReportFooterItalic = Value
        End Set
    End Property
    ' returns no of rows.
    ReadOnly Property LastRowNo() As Integer
        Get
            ' The used-row count recorded by the last SendDataToExcel call of either overload.
            Return miLastRowNo
        End Get

    End Property
    ReadOnly Property LastColumnNo() As Integer
        Get
            Return miLastColumnno
        End Get
       
    End Property
    Public WriteOnly Property CurrentSheetNo() As Integer
        Set(ByVal Value As Integer)
            miCurrentSheetNo = Value
        End Set
     
    End Property
    ' overwrite existing 
    Public WriteOnly Property OverwriteFile() As Boolean
        Set(ByVal Value As Boolean)
            ' Read by ValidateSendToExcel when the export file already exists.
            mbOverWriteFile = Value
        End Set

    End Property
    WriteOnly Property MacroProperty() As String
        Set(ByVal value As String)
            msMacroProperty = value
        End Set

    End Property
    WriteOnly Property ExcelExportPath() As String
        Set(ByVal value As String)
            ' Full path used by SaveAs. ValidateSendToExcel requires it for the save options.
            msExcelExportPath = value
        End Set

    End Property

    WriteOnly Property ShowPrintPreview() As Boolean

        Set(ByVal value As Boolean)
            ' Read by ShowExcel and by the DataSet SendDataToExcel.
            mbShowPrintPreview = value
        End Set
    End Property
#End Region

#Region "Indexed Properties"
    ''' <summary>
    ''' Default property, so obj(row, col) = True bolds a cell. The end indexes default to 1, and a
    ''' rectangle is used only when an end index is larger than its start.
    ''' </summary>
    Default WriteOnly Property RangeBold( _
                 ByVal iStartRowIndex As Integer, _
                 ByVal iStartColIndex As Integer, _
                 Optional ByVal iEndRowIndex As Integer = 1, _
                 Optional ByVal iEndColIndex As Integer = 1) As Boolean

        Set(ByVal Value As Boolean)

            Dim oRange As MSXL.Range

            Try

                ' The same choice is made by every indexed property below. (3, 2) with ends (1, 1)
                ' gives the single cell at row 3, column 2. (1, 1, 5) gives the rectangle from row
                ' 1 to row 5 in column 1. (3, 2, 3, 5) gives row 3, columns 2 to 5.
                If iEndRowIndex > iStartRowIndex Or _
                   iEndColIndex > iStartColIndex Then

                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                                moWorkSheet.Cells(iEndRowIndex, iEndColIndex))

                    oRange.Font.Bold = Value
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.Font.Bold = Value
                End If

            Catch ex As Exception
                moException.HandleException(ex)

            End Try
        End Set

    End Property


    ''' <summary>
    ''' Uses the same choice between one cell and a rectangle as RangeBold.
    ''' </summary>
    WriteOnly Property RangeFontName( _
                                    ByVal iStartRowIndex As Integer, _
                                    ByVal iStartColIndex As Integer, _
                                    Optional ByVal iEndRowIndex As Integer = 1, _
                                    Optional ByVal iEndColIndex As Integer = 1) As String

        Set(ByVal sValue As String)

            Dim oRange As MSXL.Range

            Try

                If iEndRowIndex > iStartRowIndex Or _
                   iEndColIndex > iStartColIndex Then

                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                                    moWorkSheet.Cells(iEndRowIndex, iEndColIndex))

                    oRange.Font.Name = sValue
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.Font.Name = sValue
                End If

            Catch ex As Exception
                moException.ShowMessage = True
                moException.HandleException(ex)

            End Try
        End Set

    End Property
    ' Setting Font Size for the Excel Sheet
    WriteOnly Property RangeFontSize(ByVal iStartRowIndex As Integer, _
                                     ByVal iStartColIndex As Integer, _
                                    Optional ByVal iEndRowIndex As Integer = 1, _
                                    Optional ByVal iEndColIndex As Integer = 1) As Single
        Set(ByVal nValue As Single)

            Dim oRange As MSXL.Range

            Try

                If iEndRowIndex > iStartRowIndex Or _
                   iEndColIndex > iStartColIndex Then

                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                                moWorkSheet.Cells(iEndRowIndex, iEndColIndex))

                    oRange.Font.Size = nValue
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.Font.Size = nValue
                End If

            Catch ex As Exception
                moException.ShowMessage = True
                moException.HandleException(ex)

            End Try

        End Set

    End Property
    WriteOnly Property RangeItalic(ByVal iStartRowIndex As Integer, _
                                    ByVal iStartColIndex As Integer, _
                                    Optional ByVal iEndRowIndex As Integer = 1, _
                                    Optional ByVal iEndColIndex As Integer = 1) As Boolean
        Set(ByVal bValue As Boolean)

            Dim oRange As MSXL.Range

            Try

                If iEndRowIndex > iStartRowIndex Or _
                   iEndColIndex > iStartColIndex Then

                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                                moWorkSheet.Cells(iEndRowIndex, iEndColIndex))

                    oRange.Font.Italic = bValue
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.Font.Italic = bValue
                End If

            Catch ex As Exception
                moException.ShowMessage = True
                moException.HandleException(ex)

            End Try

        End Set

    End Property

    WriteOnly Property RangeWrapText(ByVal iStartRowIndex As Integer, _
                                    ByVal iStartColIndex As Integer, _
                                    Optional ByVal iEndRowIndex As Integer = 1, _
                                    Optional ByVal iEndColIndex As Integer = 1) As Boolean

        Set(ByVal bValue As Boolean)

            Dim oRange As MSXL.Range

            Try

                If iEndRowIndex > iStartRowIndex Or _
                   iEndColIndex > iStartColIndex Then

                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                                moWorkSheet.Cells(iEndRowIndex, iEndColIndex))

                    oRange.WrapText = bValue
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.WrapText = bValue
                End If

            Catch ex As Exception
                moException.ShowMessage = True
                moException.HandleException(ex)

            End Try

        End Set
    End Property

    ''' <summary>
    ''' ColorTranslator.ToOle gives the BGR integer that Excel expects, so Color.Red becomes 255.
    ''' </summary>
    WriteOnly Property RangeForeColor(ByVal iStartRowIndex As Integer, _
                                      ByVal iStartColIndex As Integer, _
                                      Optional ByVal iEndRowIndex As Integer = 1, _
                                      Optional ByVal iEndColIndex As Integer = 1) As Color
        Set(ByVal value As Color)

            Dim oRange As MSXL.Range

            Try

                If iEndRowIndex > iStartRowIndex Or _
                   iEndColIndex > iStartColIndex Then


                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                                moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                    oRange.Cells.Font.Color = ColorTranslator.ToOle(value)  ' always returns color code

                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.Cells.Font.Color = ColorTranslator.ToOle(value)  ' always returns color code
                End If


            Catch ex As Exception
                moException.ShowMessage = True
                moException.HandleException(ex)

            End Try

        End Set
    End Property

    ''' <summary>
    ''' Fills the interior of the cells with the colour. There is no Try here, so an Excel error
    ''' reaches the caller.
    ''' </summary>
    WriteOnly Property RangeBackColor(ByVal iStartRowIndex As Integer, _
                                      ByVal iStartColIndex As Integer, _
                                      Optional ByVal iEndRowIndex As Integer = 1, _
                            Optional ByVal iEndColIndex As Integer = 1) As Color
        Set(ByVal value As Color)

            Dim oRange As MSXL.Range

            If iEndRowIndex > iStartRowIndex Or _
               iEndColIndex > iStartColIndex Then

                oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                        moWorkSheet.Cells(iEndRowIndex, iEndColIndex))


                oRange.Cells.Interior.Color = ColorTranslator.ToOle(value)
            Else
                oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                oRange.Cells.Interior.Color = ColorTranslator.ToOle(value)

            End If

        End Set

    End Property

    ''' <summary>
    ''' Applies one line style to all borders of every cell in the range. A value that matches no
    ''' case changes nothing. There is no Try, so errors reach the caller.
    ''' </summary>
    WriteOnly Property RangeBorderStyle(ByVal iStartRowIndex As Integer, _
                                        ByVal iStartColIndex As Integer, _
                                        Optional ByVal iEndRowIndex As Integer = 1, _
                                        Optional ByVal iEndColIndex As Integer = 1) As mGlobal.RangeBorderStyle
        Set(ByVal value As mGlobal.RangeBorderStyle)
            Dim oRange As MSXL.Range

            If iEndRowIndex > iStartRowIndex Or _
               iEndColIndex > iStartColIndex Then

                oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                           moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
            Else

                oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
            End If

            Select Case value

                Case mGlobal.RangeBorderStyle.xlContinuous

                    oRange.Cells.Borders.LineStyle = MSXL.XlLineStyle.xlContinuous

                Case mGlobal.RangeBorderStyle.xlDash

                    oRange.Cells.Borders.LineStyle = MSXL.XlLineStyle.xlDash

                Case mGlobal.RangeBorderStyle.xlDashDot

                    oRange.Cells.Borders.LineStyle = MSXL.XlLineStyle.xlDashDot

                Case mGlobal.RangeBorderStyle.xlDashDotDot

                    oRange.Cells.Borders.LineStyle = MSXL.XlLineStyle.xlDashDotDot

                Case mGlobal.RangeBorderStyle.xlDot

                    oRange.Cells.Borders.LineStyle = MSXL.XlLineStyle.xlDot

                Case mGlobal.RangeBorderStyle.xlDouble

                    oRange.Cells.Borders.LineStyle = MSXL.XlLineStyle.xlDouble

                Case mGlobal.RangeBorderStyle.xlSlantDastDot

                    oRange.Cells.Borders.LineStyle = MSXL.XlLineStyle.xlSlantDashDot

                Case mGlobal.RangeBorderStyle.xlStyleNone

                    oRange.Cells.Borders.LineStyle = MSXL.XlLineStyle.xlLineStyleNone
            End Select


        End Set

    End Property
    ''' <summary>
    ''' Sets the line style of the single border oExcelBorder of the range, using the same mapping
    ''' as RangeBorderStyle.
    ''' </summary>
    Private Sub SetRangeBorderStyle(ByRef oRange As MSXL.Range, _
                                    ByVal oExcelBorder As MSXL.XlBordersIndex, _
                                    ByRef oRangeBorderStyle As mGlobal.RangeBorderStyle)
        Select Case oRangeBorderStyle

            Case mGlobal.RangeBorderStyle.xlContinuous

                oRange.Cells.Borders(oExcelBorder).LineStyle = MSXL.XlLineStyle.xlContinuous

            Case mGlobal.RangeBorderStyle.xlDash

                oRange.Cells.Borders(oExcelBorder).LineStyle = MSXL.XlLineStyle.xlDash

            Case mGlobal.RangeBorderStyle.xlDashDot

                oRange.Cells.Borders(oExcelBorder).LineStyle = MSXL.XlLineStyle.xlDashDot

            Case mGlobal.RangeBorderStyle.xlDashDotDot

                oRange.Cells.Borders(oExcelBorder).LineStyle = MSXL.XlLineStyle.xlDashDotDot

            Case mGlobal.RangeBorderStyle.xlDot

                oRange.Cells.Borders(oExcelBorder).LineStyle = MSXL.XlLineStyle.xlDot

            Case mGlobal.RangeBorderStyle.xlDouble

                oRange.Cells.Borders(oExcelBorder).LineStyle = MSXL.XlLineStyle.xlDouble

            Case mGlobal.RangeBorderStyle.xlSlantDastDot

                oRange.Cells.Borders(oExcelBorder).LineStyle = MSXL.XlLineStyle.xlSlantDashDot

            Case mGlobal.RangeBorderStyle.xlStyleNone

                oRange.Cells.Borders(oExcelBorder).LineStyle = MSXL.XlLineStyle.xlLineStyleNone
        End Select

    End Sub
    ''' <summary>
    ''' Writes the mGlobal weight value itself to Excel, so the result depends on
    ''' mGlobal.RangeBorderWeight holding Excel's own weight numbers.
    ''' </summary>
    Private Sub SetRangeBorderWeight(ByRef oRange As MSXL.Range, _
                             ByVal oExcelBorder As MSXL.XlBordersIndex, _
                                    ByVal oRangeBorderWeight As mGlobal.RangeBorderWeight)
        Select Case oRangeBorderWeight

            Case mGlobal.RangeBorderWeight.xlHairline

                oRange.Cells.Borders(oExcelBorder).Weight = mGlobal.RangeBorderWeight.xlHairline

            Case mGlobal.RangeBorderWeight.xlMedium

                oRange.Cells.Borders(oExcelBorder).Weight = mGlobal.RangeBorderWeight.xlMedium

            Case mGlobal.RangeBorderWeight.xlThin

                oRange.Cells.Borders(oExcelBorder).Weight = mGlobal.RangeBorderWeight.xlThin

            Case mGlobal.RangeBorderWeight.xlThick

                oRange.Cells.Borders(oExcelBorder).Weight = mGlobal.RangeBorderWeight.xlThick


        End Select
    End Sub
    ''' <summary>
    ''' Whatever edge or diagonal is chosen, only that border's weight is set to medium. Its line
    ''' style is left as it is.
    ''' </summary>
    WriteOnly Property RangeBorderIndex(ByVal iStartRowIndex As Integer, _
                                        ByVal iStartColIndex As Integer, _
                                        Optional ByVal iEndRowIndex As Integer = 1, _
                                        Optional ByVal iEndColIndex As Integer = 1) As mGlobal.RangeBorderIndex
        Set(ByVal value As mGlobal.RangeBorderIndex)
            Dim oRange As MSXL.Range

            If iEndRowIndex > iStartRowIndex Or _
               iEndColIndex > iStartColIndex Then

                oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                           moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
            Else

                oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
            End If


            Select Case value

                Case mGlobal.RangeBorderIndex.xlDiagonalDown

                    With oRange.Cells.Borders(MSXL.XlBordersIndex.xlDiagonalDown)
                        .Weight = MSXL.XlBorderWeight.xlMedium
                    End With

                Case mGlobal.RangeBorderIndex.xlDiagonalUp

                    With oRange.Cells.Borders(MSXL.XlBordersIndex.xlDiagonalUp)
                        .Weight = MSXL.XlBorderWeight.xlMedium
                    End With

                Case mGlobal.RangeBorderIndex.xlEdgeBottom
                    With oRange.Cells.Borders(MSXL.XlBordersIndex.xlEdgeBottom)
                        .Weight = MSXL.XlBorderWeight.xlMedium
                    End With

                Case mGlobal.RangeBorderIndex.xlEdgeLeft
                    With oRange.Cells.Borders(MSXL.XlBordersIndex.xlEdgeLeft)
                        .Weight = MSXL.XlBorderWeight.xlMedium
                    End With

                Case mGlobal.RangeBorderIndex.xlEdgeRight
                    With oRange.Cells.Borders(MSXL.XlBordersIndex.xlEdgeRight)
                        .Weight = MSXL.XlBorderWeight.xlMedium
                    End With

                Case mGlobal.RangeBorderIndex.xlEdgeTop
                    With oRange.Cells.Borders(MSXL.XlBordersIndex.xlEdgeTop)
                        .Weight = MSXL.XlBorderWeight.xlMedium
                    End With

                Case mGlobal.RangeBorderIndex.xlInsideHorizontal
                    With oRange.Cells.Borders(MSXL.XlBordersIndex.xlInsideHorizontal)
                        .Weight = MSXL.XlBorderWeight.xlMedium
                    End With

                Case mGlobal.RangeBorderIndex.xlInsideVertical
                    With oRange.Cells.Borders(MSXL.XlBordersIndex.xlInsideVertical)
                        .Weight = MSXL.XlBorderWeight.xlMedium

                    End With
            End Select

        End Set

    End Property
    ''' <summary>
    ''' Applies one weight to all borders of every cell in the range, mapping each mGlobal value to
    ''' Excel's weight.
    ''' </summary>
    WriteOnly Property RangeBorderWeight(ByVal iStartRowIndex As Integer, _
                                          ByVal iStartColIndex As Integer, _
                                          Optional ByVal iEndRowIndex As Integer = 1, _
                                          Optional ByVal iEndColIndex As Integer = 1) As mGlobal.RangeBorderWeight
        Set(ByVal value As mGlobal.RangeBorderWeight)
            Dim oRange As MSXL.Range

            If iEndRowIndex > iStartRowIndex Or _
               iEndColIndex > iStartColIndex Then

                oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                           moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
            Else

                oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
            End If

            Select Case value

                Case mGlobal.RangeBorderWeight.xlHairline

                    oRange.Cells.Borders.Weight = MSXL.XlBorderWeight.xlHairline

                Case mGlobal.RangeBorderWeight.xlMedium

                    oRange.Cells.Borders.Weight = MSXL.XlBorderWeight.xlMedium

                Case mGlobal.RangeBorderWeight.xlThin

                    oRange.Cells.Borders.Weight = MSXL.XlBorderWeight.xlThin

                Case mGlobal.RangeBorderWeight.xlThick

                    oRange.Cells.Borders.Weight = MSXL.XlBorderWeight.xlThick

            End Select

        End Set

    End Property
    ''' <summary>
    ''' Sets the interior fill pattern of the cells, mapping each mGlobal value to the Excel pattern
    ''' of the same name.
    ''' </summary>
    WriteOnly Property RangeBorderPattern(ByVal iStartRowIndex As Integer, _
                                           ByVal iStartColIndex As Integer, _
                                           Optional ByVal iEndRowIndex As Integer = 1, _
                                           Optional ByVal iEndColIndex As Integer = 1) As mGlobal.RangeBorderPattern
        Set(ByVal value As mGlobal.RangeBorderPattern)
            Dim oRange As MSXL.Range

            If iEndRowIndex > iStartRowIndex Or _
               iEndColIndex > iStartColIndex Then

                oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                           moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
            Else

                oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
            End If

            Select Case value

                Case mGlobal.RangeBorderPattern.xlPatternAutomatic

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternAutomatic

                Case mGlobal.RangeBorderPattern.xlPatternChecker

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternChecker

                Case mGlobal.RangeBorderPattern.xlPatternCrissCross

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternCrissCross

                Case mGlobal.RangeBorderPattern.xlPatternDown

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternDown

                Case mGlobal.RangeBorderPattern.xlPatternGray16

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternGray16

                Case mGlobal.RangeBorderPattern.xlPatternGray25

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternGray25

                Case mGlobal.RangeBorderPattern.xlPatternGray50

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternGray50

                Case mGlobal.RangeBorderPattern.xlPatternGray75

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternGray75

                Case mGlobal.RangeBorderPattern.xlPatternGray8

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternGray8

                Case mGlobal.RangeBorderPattern.xlPatternGrid

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternGrid

                Case mGlobal.RangeBorderPattern.xlPatternHorizontal

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternHorizontal

                Case mGlobal.RangeBorderPattern.xlPatternLightDown

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternLightDown

                Case mGlobal.RangeBorderPattern.xlPatternLightHorizontal

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternLightHorizontal

                Case mGlobal.RangeBorderPattern.xlPatternLightUp

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternLightUp

                Case mGlobal.RangeBorderPattern.xlPatternLightVertical

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternLightVertical

                Case mGlobal.RangeBorderPattern.xlPatternNone

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternNone

                Case mGlobal.RangeBorderPattern.xlPatternSemiGray75

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternSemiGray75

                Case mGlobal.RangeBorderPattern.xlPatternSolid

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternSolid

                Case mGlobal.RangeBorderPattern.xlPatternUp

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternUp

                Case mGlobal.RangeBorderPattern.xlPatternVertical

                    oRange.Cells.Interior.Pattern = MSXL.XlPattern.xlPatternVertical
            End Select

        End Set
    End Property

    ''' <summary>
    ''' Maps the three mGlobal values to left, centre and right alignment. Any other value leaves
    ''' the cells unchanged.
    ''' </summary>
    WriteOnly Property RangeHzAlignment(ByVal iStartRowIndex As Integer, _
                                        ByVal iStartColIndex As Integer, _
                                        Optional ByVal iEndRowIndex As Integer = 1, _
                                        Optional ByVal iEndColIndex As Integer = 1) As mGlobal.RangeHzAlignment
        
        Set(ByVal Value As mGlobal.RangeHzAlignment)
            Dim oRange As MSXL.Range
            Try

                If iEndRowIndex > iStartRowIndex Or _
                   iEndColIndex > iStartColIndex Then

                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                                moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                Else

                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)

                End If

                Select Case Value

                    Case mGlobal.RangeHzAlignment.xlHzCenter

                        oRange.Cells.HorizontalAlignment = MSXL.XlHAlign.xlHAlignCenter

                    Case mGlobal.RangeHzAlignment.xlHzLeft

                        oRange.Cells.HorizontalAlignment = MSXL.XlHAlign.xlHAlignLeft

                    Case mGlobal.RangeHzAlignment.xlHzRight

                        oRange.Cells.HorizontalAlignment = MSXL.XlHAlign.xlHAlignRight

                End Select

            Catch ex As Exception
                Me.moException.HandleException(ex)

            End Try

        End Set

    End Property ' Set Horizontal Alignment For The Specified Range
    ''' <summary>
    ''' xlVrLeft maps to top alignment and xlVrRight to bottom alignment.
    ''' </summary>
    WriteOnly Property RangeVrAlignment(ByVal iStartRowIndex As Integer, _
                                      ByVal iStartColIndex As Integer, _
                                      Optional ByVal iEndRowIndex As Integer = 1, _
                                      Optional ByVal iEndColIndex As Integer = 1) As mGlobal.RangeVrAlignment
        Set(ByVal Value As mGlobal.RangeVrAlignment)
            Dim oRange As MSXL.Range
            Try

                If iEndRowIndex > iStartRowIndex Or _
                   iEndColIndex > iStartColIndex Then

                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                                moWorkSheet.Cells(iEndRowIndex, iEndColIndex))
                Else

                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)

                End If

                Select Case Value

                    Case mGlobal.RangeVrAlignment.xlVrCenter

                        oRange.Cells.VerticalAlignment = MSXL.XlVAlign.xlVAlignCenter

                    Case mGlobal.RangeVrAlignment.xlVrLeft

                        oRange.Cells.VerticalAlignment = MSXL.XlVAlign.xlVAlignTop

                    Case mGlobal.RangeVrAlignment.xlVrRight

                        oRange.Cells.VerticalAlignment = MSXL.XlVAlign.xlVAlignBottom

                End Select

            Catch ex As Exception
                Me.moException.HandleException(ex)

            End Try

        End Set
    End Property ' Set Vertical Alignment for the specified rance


    ''' <summary>
    ''' Passes any Excel number-format string, such as "#,##0.00", to NumberFormat unchanged.
    ''' </summary>
    WriteOnly Property RangeNumericFormat(ByVal iStartRowIndex As Integer, _
                                            ByVal iStartColIndex As Integer, _
                     Optional ByVal iEndRowIndex As Integer = 1, _
                                     Optional ByVal iEndColIndex As Integer = 1) As String

        Set(ByVal sValue As String)

            Dim oRange As MSXL.Range

            Try

                If iEndRowIndex > iStartRowIndex Or _
                   iEndColIndex > iStartColIndex Then

                    oRange = moWorkSheet.Range(moWorkSheet.Cells(iStartRowIndex, iStartColIndex), _
                                                        moWorkSheet.Cells(iEndRowIndex, iEndColIndex))

                    oRange.NumberFormat = sValue
                Else
                    oRange = moWorkSheet.Cells(iStartRowIndex, iStartColIndex)
                    oRange.NumberFormat = sValue
                End If

            Catch ex As Exception
                moException.ShowMessage = True
                moException.HandleException(ex)

            End Try
        End Set

    End Property

#End Region


    ''' <summary>
    ''' Gives moWorkSheet the orientation, the margins converted from inches to points at 72 per
    ''' inch, and the sheet name. Only ShowPreview calls it. A name Excel rejects, such as one
    ''' already used, fails into the handler.
    ''' </summary>
    Private Sub SetDefaultSettings()
        Dim oPageSetup As MSXL.PageSetup = Nothing
        Try

            oPageSetup = moWorkSheet.PageSetup
            With oPageSetup
                .Orientation = miOrientation
                .LeftMargin = mnLeftMargin * 72
                .RightMargin = mnRightMargin * 72
                .TopMargin = mnTopMargin * 72
                .BottomMargin = mnBottomMargin * 72

            End With
            With moWorkSheet
                .Name = msSheetName
            End With

        Catch ex As Exception
            moException.ShowMessage = True
            moException.HandleException(ex)
        Finally
            ' Releases only the PageSetup wrapper; moWorkSheet stays in use.
            ReleaseObject(oPageSetup)
        End Try
    End Sub

    ''' <summary>
    ''' Starts Excel through InitExcel. For the save options it then checks that msExcelExportPath
    ''' is set and that an existing file may be overwritten and is not read-only. Each check runs
    ''' only while the result is still True, so msErrorMsg holds the first failure found. Excel
    ''' keeps running after a failed check.
    ''' </summary>
    Private Function ValidateSendToExcel(ByVal uExportOption As EnumExcelExportOptions) As Boolean
        Try

            ValidateSendToExcel = True
            Dim bSave As Boolean
            If uExportOption = EnumExcelExportOptions.SaveOnly Or uExportOption = EnumExcelExportOptions.ShowAndSave Then
                bSave = True
            Else
                bSave = False
            End If
            ValidateSendToExcel = InitExcel()

            ' AndAlso skips the later tests once Excel has failed to start.
            If ValidateSendToExcel AndAlso bSave And msExcelExportPath = "" Then

                ValidateSendToExcel = False
                msErrorMsg = GetLangString(113)
            End If

            If ValidateSendToExcel AndAlso bSave And System.IO.File.Exists(msExcelExportPath) Then
                If mbOverWriteFile = False Then
                    ValidateSendToExcel = False
                    msErrorMsg = "'" & msExcelExportPath & "' " & GetLangString(114)
                Else
                    ' The masked value is non-zero only when the ReadOnly bit is set, and a
                    ' non-zero value counts as True.
                    If (System.IO.File.GetAttributes(msExcelExportPath) And System.IO.FileAttributes.ReadOnly) Then
                        msErrorMsg = GetLangString(21) & " '" & msExcelExportPath & "'"
                        ValidateSendToExcel = False

                    End If
                End If

            End If

        Catch ex As Exception


            ValidateSendToExcel = False
            msErrorMsg = GetLangString(115)

            If moException.WriteToLog Then

                msErrorMsg = msErrorMsg & " " & _
                        GetLangString(2)

            End If

            moException.HandleException(ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Releases the runtime wrapper's COM reference and, through ByRef, sets the caller's variable
    ''' to Nothing. When the object is Nothing, ReleaseComObject throws; the error goes to
    ''' moException and the variable is still set to Nothing.
    ''' </summary>
    Private Sub ReleaseObject(ByRef oExcelObject As Object)
        Try

            Marshal.ReleaseComObject(oExcelObject)

        Catch ex As Exception
            moException.HandleException(ex)

        Finally
            oExcelObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Asks the running Excel how many points are in one inch, 72, and rounds the result to an
    ''' integer.
    ''' </summary>
    Private Function GetDefaultPointsPerInch() As Integer
        Dim iPointsPerInch As Integer = 0

        Dim dPointsPerInch As Double

        dPointsPerInch = moExcelApp.InchesToPoints(1)

        iPointsPerInch = CInt(dPointsPerInch)

   
        Return iPointsPerInch

    End Function

End Class
