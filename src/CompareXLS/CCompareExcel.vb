' Compares pairs of worksheets cell by cell through Excel automation and writes each difference as
' a row of a report workbook saved as CompareResult.xls. A caller sets the paths, mode flags and a
' table of sheet-name pairs, then calls StartComparing. StartComparing validates the inputs,
' builds the report in its own hidden Excel instance, opens the sources and sends each pair
' through a row-wise or column-wise walk down to CompareCells. Every report writer shares
' miCurrReportRow and miNextSrNo and advances both after each row. DoEvents in the loops lets a
' HandleCompareStatus handler call StopComparing, which the loops test between rows or columns.
Imports BradeVik
Imports System.Runtime.InteropServices

Public Class CCompareExcel
    ''' <summary>
    ''' Receives the exceptions caught by the comparison and report methods through HandleException.
    ''' It is created once in New, while the helper methods near the end make their own cException
    ''' with logging and messages switched on.
    ''' </summary>
    Private mocException As cException
    ''' <summary>
    ''' When True, both sheet names of each pair are looked up in the first workbook. StartComparing
    ''' then never opens the second path, and mobjExcel2 stays Nothing during the run.
    ''' </summary>
    Private mbCompareSheetsWithinSingleExcel As Boolean
    Private msFirstExcelFilePath As String
    Private msSecondExcelFilePath As String
    Private mbCompareAllSheets As Boolean
    Private mbExcelAddInMode As Boolean
    ''' <summary>
    ''' Separate Excel instances for the first and second source. The compare methods call CountA
    ''' through If(mobjExcel2, mobjExcel1), so with a single workbook, where mobjExcel2 is Nothing,
    ''' the first instance also evaluates the second sheet. StartComparing and GetAllSheetsInExcel
    ''' quit and release them before returning on success.
    ''' </summary>
    Private mobjExcel1 As Excel.Application
    Private mobjExcel2 As Excel.Application
    ''' <summary>
    ''' Sheet-name pairs: column 0 names the sheet in the first workbook and column 1 the sheet to
    ''' compare it with. Row order is report order, and in two-file mode the first row with an empty
    ''' name ends the run.
    ''' </summary>
    Private mtblSheetNamesToCompare As DataTable
    ''' <summary>
    ''' Holds the reason read through ErrorMessage when ValidInputs rejects the run or
    ''' GetAllSheetsInExcel gets no path. Exceptions go to mocException instead and leave this text
    ''' unchanged.
    ''' </summary>
    Private msErrMsg As String
    ''' <summary>
    ''' A third, separate instance that holds only the report. InitReportXLS switches its
    ''' DisplayAlerts off, so sheet deletes, SaveAs over an existing file and Close without saving
    ''' all run without prompts.
    ''' </summary>
    Private mobjReportExcel As Excel.Application

    Private moReportExcelWorkBook1 As Excel.Workbook
    ''' <summary>
    ''' Comparison options, created in New and read throughout: which cell properties to compare,
    ''' highlighting and its colour, hiding of matching rows or columns, report layout and output
    ''' folder.
    ''' </summary>
    Private moCompareXLSSettings As CompareXLSSettings

    ''' <summary>
    ''' Sheet that receives the rows being written. It is the report workbook's only sheet unless
    ''' the per-pair layout is chosen; then HandleChangeOfSheet replaces it with a new sheet for
    ''' each pair after the first.
    ''' </summary>
    Private moReportSheet As Excel.Worksheet
    ''' <summary>
    ''' Next free row on moReportSheet. Every writer puts its row here and then adds one, so rows
    ''' never overlap unless StartComparing steps back over an empty pair's heading.
    ''' </summary>
    Private miCurrReportRow As Integer
    ''' <summary>
    ''' Serial number for column A, restarted at 1 for each pair by HandleChangeOfSheet.
    ''' StartComparing treats a value still at 1 after a pair as proof that the pair wrote no rows.
    ''' </summary>
    Private miNextSrNo As Integer
    ''' <summary>
    ''' Count of differences that CompareCells reports for the current pair, reset before each pair.
    ''' New rows, missing cells and blank sheets raise miNextSrNo but not this count.
    ''' </summary>
    Private miNoOfDifferences As Integer

    ''' <summary>
    ''' Progress message for a caller's UI. Stage messages pass 0 for both sizes. During a walk the
    ''' sizes carry the row count of the second sheet's used range and a column count, for example
    ''' 12 and 5 for a 12 by 5 second sheet.
    ''' </summary>
    Public Event HandleCompareStatus(ByVal sMsg As String, ByVal iMaxRows As Integer, ByVal iMaxCols As Integer)
    ''' <summary>
    ''' Set by StopComparing and cleared at the start of each StartComparing run. The walks test it
    ''' after each row or column, and StartComparing tests it after each pair. A stop therefore
    ''' takes effect at the next test, and the report is still saved.
    ''' </summary>
    Private mbStopComparing As Boolean

    ''' <summary>
    ''' Full path that CloseReportExcel chose for the report. It is set before saving and kept even
    ''' when the user declines to overwrite or the file is read-only, so it can name an older file.
    ''' ShowComparionResult and ShowLogFile open it.
    ''' </summary>
    Private msResultExcelFile As String

#Region "Public properties"
    ''' <summary>
    ''' True unless StopComparing was called during or after the last run. It says nothing about
    ''' whether differences were found or whether the run raised an exception.
    ''' </summary>
    Public ReadOnly Property CompareResult() As Boolean
        Get
            CompareResult = (Not mbStopComparing)

        End Get
    End Property

    Public ReadOnly Property ComparisionResultPath() As String
        Get
            ComparisionResultPath = msResultExcelFile
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrMsg
        End Get
    End Property

    Public Property CompareSheetsWithinSingleExcel() As Boolean
        Get
            CompareSheetsWithinSingleExcel = mbCompareSheetsWithinSingleExcel
        End Get
        Set(ByVal Value As Boolean)
            mbCompareSheetsWithinSingleExcel = Value

        End Set
    End Property

    Public Property FirstExcelFilePath() As String
        Get
            FirstExcelFilePath = msFirstExcelFilePath
        End Get
        Set(ByVal Value As String)
            msFirstExcelFilePath = Value

        End Set
    End Property

    Public Property SecondExcelFilePath() As String
        Get
            SecondExcelFilePath = msSecondExcelFilePath
        End Get
        Set(ByVal Value As String)
            msSecondExcelFilePath = Value

        End Set
    End Property

    Public Property CompareAllSheets() As Boolean
        Get
            CompareAllSheets = mbCompareAllSheets
        End Get
        Set(ByVal Value As Boolean)
            mbCompareAllSheets = Value

        End Set
    End Property


    ''' <summary>
    ''' When True, GetAllSheetsInExcel opens the workbook in the instance already held in mobjExcel1
    ''' or mobjExcel2 instead of creating one. StartComparing does not read this flag and always
    ''' creates its own instances.
    ''' </summary>
    Public Property ExcelAddInMode() As Boolean
        Get
            ExcelAddInMode = mbExcelAddInMode
        End Get
        Set(ByVal Value As Boolean)
            mbExcelAddInMode = Value

        End Set
    End Property

    ''' <summary>
    ''' Return the source instances as they stand. After a completed StartComparing in two-file
    ''' mode, or after GetAllSheetsInExcel, the field has been released and set to Nothing.
    ''' </summary>
    Public ReadOnly Property ExcelObject_FirstExcelFile() As Object
        Get
            ExcelObject_FirstExcelFile = mobjExcel1

        End Get
    End Property
    Public ReadOnly Property ExcelObject_SecondtExcelFile() As Object
        Get
            ExcelObject_SecondtExcelFile = mobjExcel2

        End Get
    End Property

#End Region

    Private Function GetSeupDetails() As Boolean

    End Function

#Region "Comparision functions"

    ''' <summary>
    ''' Only raises the flag; the running walk sees it at its next test. DoEvents in the loops gives
    ''' a UI handler the chance to call this. Returns True, typed as Object since no return type is
    ''' declared.
    ''' </summary>
    Public Function StopComparing()
        mbStopComparing = True
        StopComparing = mbStopComparing
    End Function

    ''' <summary>
    ''' Runs one whole comparison. Returns True when validation passed and no exception reached this
    ''' method's Catch; found differences do not affect the result. On False, ErrorMessage or the
    ''' exception handler may hold the cause. The paths, flags and SheetNamesToCompare must be set
    ''' first. The report is built before the sources open, so the first pair's heading already
    ''' exists when the loop starts.
    ''' </summary>
    Public Function StartComparing() As Boolean
        Dim bRetVal As Boolean

        Dim i As Integer

        Dim oWorkBook1 As Excel.Workbook = Nothing
        Dim oExcelSheet1 As Excel.Worksheet = Nothing
        Dim oWorkBook2 As Excel.Workbook = Nothing
        Dim oExcelSheet2 As Excel.Worksheet = Nothing
        ' Cleared here so that a stop requested in an earlier run does not end this one at its
        ' first test.
        mbStopComparing = False
        Try

            If (ValidInputs() = True) Then

                ' InitReportXLS writes the first pair's title and headings through
                ' HandleChangeOfSheet(0). That is why the loops below call HandleChangeOfSheet
                ' only for i greater than 0.
                Call InitReportXLS()
                RaiseEvent HandleCompareStatus("Opening first xls ", 0, 0)

                mobjExcel1 = New Excel.Application
                oWorkBook1 = mobjExcel1.Workbooks.Open(msFirstExcelFilePath) 'open workbook

                ' Single-workbook mode: both names of each row are looked up in oWorkBook1, so a
                ' pair may be two different sheets of the same file, or even the same sheet twice.
                If mbCompareSheetsWithinSingleExcel = True Then  ' First Excel file only 
                    For i = 0 To mtblSheetNamesToCompare.Rows.Count - 1
                        miNoOfDifferences = 0
                        If i > 0 Then
                            Call HandleChangeOfSheet(i)
                        End If
                        ' Sheets() looks the sheet up by name, and an unknown name throws. The
                        ' exception leaves the loop for the Catch at the end, so later pairs are
                        ' not compared and the report is not saved.
                        oExcelSheet1 = oWorkBook1.Sheets(mtblSheetNamesToCompare.Rows(i).Item(0).ToString())

                        oExcelSheet2 = oWorkBook1.Sheets(mtblSheetNamesToCompare.Rows(i).Item(1).ToString())

                        Call CompareSheets(oExcelSheet1, oExcelSheet2)

                        ' HandleChangeOfSheet moves three rows for each pair: a blank line, the
                        ' title and the headings. Moving back three rows lets the next pair's
                        ' title and headings overwrite this pair's, so a pair with no differences
                        ' leaves no block. Example: the first pair's title and headings sit on
                        ' rows 5 and 6 and data starts at row 7. With no differences the row goes
                        ' back to 4, and the next pair writes its rows 5 and 6 over them. Every
                        ' report row of the pair, also for new rows, missing cells or blank
                        ' sheets, raises miNextSrNo from 1, so only a pair without rows steps back.
                        If miNextSrNo = 1 Then
                            miCurrReportRow = miCurrReportRow - 3
                        End If
                        ' The Saves write highlighting and hidden rows or columns back into the
                        ' source files, which is why ValidInputs refuses read-only sources when
                        ' either option is on. Any failure to save is swallowed here so the run
                        ' goes on.
                        Try
                            If moCompareXLSSettings.HighlightChanges Or moCompareXLSSettings.HideMatchingRowCol Then
                                oWorkBook1.Save()
                                oWorkBook2.Save()
                            End If

                        Catch
                        End Try

                        If mbStopComparing = True Then
                            Exit For
                        End If
                    Next
                    ' Only the first instance exists in this mode, so it is the only one quit and
                    ' released here.
                    mobjExcel1.Quit()
                    Marshal.ReleaseComObject(mobjExcel1)

                Else ' Two separate excel files.

                    ' Lets the UI process pending messages, such as repainting the status for the
                    ' first file, before the second workbook is opened.
                    System.Windows.Forms.Application.DoEvents()
                    RaiseEvent HandleCompareStatus("Opening second xls ", 0, 0)

                    mobjExcel2 = New Excel.Application
                    oWorkBook2 = mobjExcel2.Workbooks.Open(msSecondExcelFilePath) 'open workbook

                    For i = 0 To mtblSheetNamesToCompare.Rows.Count - 1
                        miNoOfDifferences = 0
                        If i > 0 Then
                            Call HandleChangeOfSheet(i)
                        End If

                        ' A row with an empty name in either column ends the loop instead of being
                        ' skipped, so rows after it are never compared. Example: rows (A,B),
                        ' (C,""), (D,E) compare only A with B.
                        If mtblSheetNamesToCompare.Rows(i).Item(0).ToString() <> "" And mtblSheetNamesToCompare.Rows(i).Item(1).ToString <> "" Then

                            oExcelSheet1 = oWorkBook1.Sheets(mtblSheetNamesToCompare.Rows(i).Item(0).ToString())
                            oExcelSheet2 = oWorkBook2.Sheets(mtblSheetNamesToCompare.Rows(i).Item(1).ToString())
                            Call CompareSheets(oExcelSheet1, oExcelSheet2)

                            If miNextSrNo = 1 Then
                                miCurrReportRow = miCurrReportRow - 3
                            End If
                            Try
                                If moCompareXLSSettings.HighlightChanges Or moCompareXLSSettings.HideMatchingRowCol Then
                                    oWorkBook1.Save()
                                    oWorkBook2.Save()
                                End If

                            Catch
                            End Try

                        Else
                            Exit For
                        End If


                        ' Tested after each pair as well as inside the walks, so a stop ends the
                        ' whole run. The pairs compared so far still reach the saved report.
                        If mbStopComparing = True Then
                            Exit For
                        End If

                    Next i

                    RaiseEvent HandleCompareStatus("Stopping XLS comparison", 0, 0)

                    ' The sheets stay Nothing when no pair was compared (an empty table, or an
                    ' empty name in the first row).
                    If oExcelSheet1 IsNot Nothing Then
                        Marshal.ReleaseComObject(oExcelSheet1)
                        oExcelSheet1 = Nothing
                        Marshal.ReleaseComObject(oExcelSheet2)
                        oExcelSheet1 = Nothing
                    End If

                    ' Both instances are quit and released explicitly. The GC.Collect afterwards
                    ' lets the runtime drop the wrappers for workbooks and ranges that were not
                    ' released one by one, since those can otherwise keep the Excel processes
                    ' alive.
                    mobjExcel1.Quit()

                    Marshal.ReleaseComObject(mobjExcel1)
                    mobjExcel2.Quit()
                    Marshal.ReleaseComObject(mobjExcel2)
                    mobjExcel1 = Nothing
                    mobjExcel2 = Nothing
                    GC.Collect()
                End If

                ' The report is saved and closed only after every pair. An exception earlier in
                ' this Try goes straight to the Catch, and the report is not saved.
                Call CloseReportExcel()

                bRetVal = True
            End If

        Catch exp As Exception
            mocException.HandleException(exp)
            ' The instances still open are quit and released as on success, so no Excel stays
            ' running. The report instance has alerts off, so its unsaved report is discarded.
            QuitExcel(mobjExcel1)
            QuitExcel(mobjExcel2)
            QuitExcel(mobjReportExcel)
        End Try
        Return (bRetVal)

    End Function

    ''' <summary>
    ''' Lists the sheet names of the first (iExcelNo 1) or second (2) workbook, in workbook order,
    ''' in a one-column SheetName table so a caller can build SheetNamesToCompare. A blank path sets
    ''' ErrorMessage, and any other number opens nothing. In both cases the read below fails on the
    ''' missing workbook, the Catch logs it, and the table comes back with its column but no rows.
    ''' An exception before the table exists returns Nothing.
    ''' </summary>
    Public Function GetAllSheetsInExcel(ByVal iExcelNo As Integer) As DataTable

        Dim i As Integer
        Dim dtbl As DataTable
        Dim oWorkBook1 As Excel.Workbook = Nothing
        Dim oExcelSheet1 As Excel.Worksheet
        Dim dr As DataRow
        dtbl = Nothing

        Try

            Select Case iExcelNo

                Case 1 'Sheets of first excel file
                    If Trim(msFirstExcelFilePath) <> "" Then
                        ' In add-in mode no instance is created here; the workbook opens in
                        ' whatever instance the field already holds.
                        If mbExcelAddInMode = False Then

                            mobjExcel1 = New Excel.Application
                        End If

                        oWorkBook1 = mobjExcel1.Workbooks.Open(msFirstExcelFilePath)

                    Else
                        If mbCompareSheetsWithinSingleExcel Then
                            msErrMsg = "Excel file path not set."
                        Else
                            msErrMsg = "First excel file path not set."
                        End If

                    End If

                Case 2 'Sheets of second excel file
                    If Trim(msSecondExcelFilePath) <> "" Then
                        If mbExcelAddInMode = False Then
                            mobjExcel2 = New Excel.Application
                        End If
                        oWorkBook1 = mobjExcel2.Workbooks.Open(msSecondExcelFilePath)

                    Else
                        msErrMsg = "Second excel file path not set."
                    End If

            End Select


            dtbl = New DataTable
            dtbl.Columns.Add("SheetName")


            ' Sheets is 1-based and counts every sheet of the workbook, so i runs from 1 to Count
            ' inclusive.
            For i = 1 To oWorkBook1.Sheets.Count
                dr = dtbl.NewRow()
                oExcelSheet1 = oWorkBook1.Sheets.Item(i)
                dr.Item(0) = "" & oExcelSheet1.Name.ToString()
                dtbl.Rows.Add(dr)

            Next

            ' The instance is quit and released as soon as the names are read, so no workbook
            ' stays open between listing the sheets and StartComparing, which opens the files
            ' again.
            Select Case iExcelNo

                Case 1
                    mobjExcel1.Quit()
                    Marshal.ReleaseComObject(mobjExcel1)
                    mobjExcel1 = Nothing
                Case 2
                    mobjExcel2.Quit()
                    Marshal.ReleaseComObject(mobjExcel2)
                    mobjExcel2 = Nothing
            End Select
        Catch exp As Exception
            mocException.HandleException(exp)
            ' When Open throws, the instance made above is quit as on success.
            If mbExcelAddInMode = False And oWorkBook1 Is Nothing Then
                If iExcelNo = 1 Then QuitExcel(mobjExcel1)
                If iExcelNo = 2 Then QuitExcel(mobjExcel2)
            End If
        Finally
            ' Runs on every path. The workbook wrapper is released when one was opened, and the
            ' function's value is set here so it is returned even after the Catch.
            If oWorkBook1 IsNot Nothing Then
                Marshal.ReleaseComObject(oWorkBook1)
            End If
            GetAllSheetsInExcel = dtbl
        End Try
    End Function

    ''' <summary>
    ''' Write-only. The table must have at least two columns and is read by row index and column
    ''' position, not by column name.
    ''' </summary>
    Public WriteOnly Property SheetNamesToCompare() As DataTable
        Set(ByVal Value As DataTable)
            mtblSheetNamesToCompare = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks only when HighlightChanges or HideMatchingRowCol is on, because only those options
    ''' change and save the source files; otherwise it returns True without looking at the paths. A
    ''' path that Dir cannot find is not treated as read-only. Any exception, such as a path that is
    ''' Nothing, gives False with no message.
    ''' </summary>
    Private Function ValidInputs() As Boolean
        Dim bRetVal As Boolean
        Dim oFileAttributes As FileAttribute
        Dim oFileAttributes2 As FileAttribute
        bRetVal = False
        Try

            If moCompareXLSSettings.HideMatchingRowCol Or moCompareXLSSettings.HighlightChanges Then
                If msFirstExcelFilePath.Trim() <> "" Then
                    ' Dir returns an empty string when the file does not exist, so the attributes
                    ' are only read for a file that is there.
                    If Dir(msFirstExcelFilePath) <> "" Then

                        ' The Visual Basic FileAttribute.ReadOnly and IO.FileAttributes.ReadOnly
                        ' share the value 1, so the flag recorded here matches the bit tested.
                        If (System.IO.File.GetAttributes(msFirstExcelFilePath) And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                            oFileAttributes = FileAttribute.ReadOnly
                        End If
                    End If
                End If

                If msSecondExcelFilePath.Trim <> "" Then
                    If Dir(msSecondExcelFilePath) <> "" Then

                        If (System.IO.File.GetAttributes(msSecondExcelFilePath) And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                            oFileAttributes2 = FileAttribute.ReadOnly
                        End If
                    End If
                End If

                ' The locals start at 0, so True needs neither file to be read-only. Example: if
                ' only the second file is read-only, oFileAttributes2 is ReadOnly, this test
                ' fails, and the ElseIf chain below picks the message for the second file.
                If oFileAttributes <> FileAttribute.ReadOnly And oFileAttributes2 <> FileAttribute.ReadOnly Then
                    bRetVal = True
                End If

                If oFileAttributes = FileAttribute.ReadOnly And oFileAttributes2 = FileAttribute.ReadOnly Then
                    msErrMsg = "Files :-" & msFirstExcelFilePath & " and " & msSecondExcelFilePath & " are read-only."
                    bRetVal = False
                ElseIf oFileAttributes = FileAttribute.ReadOnly Then
                    msErrMsg = "File :-" & msFirstExcelFilePath & " is read-only."
                    bRetVal = False
                ElseIf oFileAttributes2 = FileAttribute.ReadOnly Then
                    msErrMsg = "File :-" & msSecondExcelFilePath & " is read-only."
                    bRetVal = False

                End If
                ' Appends the options that triggered the check and a request to change the file
                ' attributes, so the caller can show ErrorMessage as it stands.
                If bRetVal = False Then
                    msErrMsg = msErrMsg & vbCrLf & "You have selected following option(s)."
                    If moCompareXLSSettings.HighlightChanges Then
                        msErrMsg = msErrMsg & vbCrLf & "    --Highlight changes in specified XLS files"
                    End If
                    If moCompareXLSSettings.HideMatchingRowCol = True Then
                        msErrMsg = msErrMsg & vbCrLf & "    --Hide Matching Rows/Columns"
                    End If

                    msErrMsg = msErrMsg & vbCrLf & "So comparision will be stopped. To proceed please change the attribute of selected file(s)."
                End If

            Else
                bRetVal = True
            End If

        Catch exp As Exception
            bRetVal = False
        Finally
            ValidInputs = bRetVal
        End Try

    End Function

    ''' <summary>
    ''' Sends the pair to one walk, chosen by CompareRowWise of the CompareXLSSettings created at
    ''' the start of this method. Row-wise takes rows as the outer loop and cells inner; column-wise
    ''' takes columns outer.
    ''' </summary>
    Private Function CompareSheets(ByVal oExcelSheet1 As Excel.Worksheet, ByVal oExcelSheet2 As Excel.Worksheet) As Boolean
        Dim objCompareXLSSettings As New CompareXLSSettings

        Try
            If objCompareXLSSettings.CompareRowWise = True Then
                Call RowWiseCompare(oExcelSheet1, oExcelSheet2)
            Else
                Call ColumnWiseCompare(oExcelSheet1, oExcelSheet2)
            End If

        Catch exp As Exception
            mocException.HandleException(exp)
        End Try
    End Function

    ''' <summary>
    ''' Walks rows of the two used ranges by offset. i counts from the top of each UsedRange, so for
    ''' a used range starting at B3, offset 0 is sheet row 3. Rows reported as new show the offset
    ''' plus one, while CompareCells reports the sheet row of the first cell. The larger row count
    ''' sets the loop, and rows past the smaller count are reported as new in the larger sheet.
    ''' </summary>
    Private Function RowWiseCompare(ByVal oExcelSheet1 As Excel.Worksheet, ByVal oExcelSheet2 As Excel.Worksheet)

        Dim i, iRows1, iRows2 As Integer
        Dim iCols1, iCols2 As Integer
        Dim oRng1 As Excel.Range = Nothing
        Dim oRng2 As Excel.Range = Nothing
        Dim bMatchingRowCol As Boolean = True
        Dim oRange As Excel.Range = Nothing
        Dim sStatusMsg As String
        RowWiseCompare = False
        Try

            iRows1 = oExcelSheet1.UsedRange.Rows.Count
            iCols1 = oExcelSheet1.UsedRange.Columns.Count

            iRows2 = oExcelSheet2.UsedRange.Rows.Count
            iCols2 = oExcelSheet2.UsedRange.Columns.Count
            ' Excel gives an empty sheet the used range A1, so that range without a value is blank.
            If iRows1 = 1 And iCols1 = 1 And mobjExcel1.WorksheetFunction.CountA(oExcelSheet1.UsedRange) = 0 Then
                iRows1 = 0
            End If
            ' If() picks mobjExcel2 when it is set and mobjExcel1 otherwise, so in single-workbook
            ' mode the first instance counts the second sheet's cells.
            If iRows2 = 1 And iCols2 = 1 And If(mobjExcel2, mobjExcel1).WorksheetFunction.CountA(oExcelSheet2.UsedRange) = 0 Then
                iRows2 = 0
            End If

            ' A blank sheet is reported and the pair is skipped without walking cells. i is still
            ' 0 here, so column B shows 1. When both sheets are blank, two rows are written, one
            ' per sheet name.
            If iRows1 = 0 Or iRows2 = 0 Then
                If iRows1 = 0 Then
                    moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                    moReportSheet.Cells(miCurrReportRow, 2) = i + 1
                    moReportSheet.Cells(miCurrReportRow, 6) = oExcelSheet1.Name & " is blank hence Cell comparison not performed."
                    miCurrReportRow = miCurrReportRow + 1

                    miNextSrNo = miNextSrNo + 1
                End If

                If iRows2 = 0 Then
                    moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                    moReportSheet.Cells(miCurrReportRow, 2) = i + 1
                    moReportSheet.Cells(miCurrReportRow, 6) = oExcelSheet2.Name & " is blank hence Cell comparison not performed."
                    miCurrReportRow = miCurrReportRow + 1

                    miNextSrNo = miNextSrNo + 1
                End If
                RowWiseCompare = False
                Exit Function
            End If

            oRng1 = oExcelSheet1.UsedRange
            oRng2 = oExcelSheet2.UsedRange


            ' The loop covers the larger row count. Example: 10 rows in the first sheet and 12 in
            ' the second give offsets 0 to 11, and offsets 10 and 11 are written as rows 11 and
            ' 12, new in the second sheet.
            If iRows2 >= iRows1 Then

                For i = 0 To iRows2 - 1
                    bMatchingRowCol = True
                    If i >= iRows1 Then
                        moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                        moReportSheet.Cells(miCurrReportRow, 2) = i + 1
                        moReportSheet.Cells(miCurrReportRow, 6) = "New Row in " & oExcelSheet2.Name
                        miCurrReportRow = miCurrReportRow + 1
                        miNextSrNo = miNextSrNo + 1
                        bMatchingRowCol = False

                    Else
                        ' A row empty in both sheets is not compared. With bMatchingRowCol still
                        ' True it counts as matching, so it can be hidden below. The other branch,
                        ' for a larger first sheet, has no such skip.
                        If mobjExcel1.WorksheetFunction.CountA(oRng1.Rows(i + 1)) = 0 And If(mobjExcel2, mobjExcel1).WorksheetFunction.CountA(oRng2.Rows(i + 1)) = 0 Then
                            sStatusMsg = "Skiping blank row " & oExcelSheet1.Name & " And " & oExcelSheet2.Name & " Row " & i

                            RaiseEvent HandleCompareStatus(sStatusMsg, iRows2, iCols2)

                        Else

                            ' Passes bMatchingRowCol by reference; any difference in the row sets
                            ' it to False and keeps the row visible.
                            Call HandleColumnsInRowWiseCompare(oExcelSheet1, oExcelSheet2, oRng1, oRng2, i, bMatchingRowCol, iRows2, iCols2, iCols1)

                            System.Windows.Forms.Application.DoEvents()

                            If mbStopComparing = True Then
                                Exit For
                            End If
                        End If
                    End If

                    ' A row is hidden in both sheets only when no difference cleared
                    ' bMatchingRowCol. i is an offset inside each UsedRange, so the rows are taken
                    ' from the used ranges. A failure to hide is ignored.
                    If bMatchingRowCol And moCompareXLSSettings.HideMatchingRowCol = True Then
                        Try
                            oRange = oRng1.Rows(i + 1)
                            oRange.EntireRow.Hidden = True


                            oRange = oRng2.Rows(i + 1)
                            oRange.EntireRow.Hidden = True
                        Catch exp As Exception
                        End Try
                    End If
                Next
            Else

                ' Mirror of the branch above for a first sheet with more rows; its extra rows are
                ' reported as new in the first sheet.
                For i = 0 To iRows1 - 1
                    bMatchingRowCol = True
                    If i >= iRows2 Then
                        moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                        moReportSheet.Cells(miCurrReportRow, 2) = i + 1
                        moReportSheet.Cells(miCurrReportRow, 6) = "New Row in " & oExcelSheet1.Name
                        miCurrReportRow = miCurrReportRow + 1
                        miNextSrNo = miNextSrNo + 1
                        bMatchingRowCol = False

                    Else
                        Call HandleColumnsInRowWiseCompare(oExcelSheet1, oExcelSheet2, oRng1, oRng2, i, bMatchingRowCol, iRows2, iCols2, iCols1)

                        System.Windows.Forms.Application.DoEvents()

                        If mbStopComparing = True Then
                            Exit For
                        End If
                    End If

                    System.Windows.Forms.Application.DoEvents()

                    If bMatchingRowCol And moCompareXLSSettings.HideMatchingRowCol = True Then
                        Try
                            oRange = oRng1.Rows(i + 1)
                            oRange.EntireRow.Hidden = True

                            oRange = oRng2.Rows(i + 1)
                            oRange.EntireRow.Hidden = True
                        Catch exp As Exception
                        End Try
                    End If
                    If mbStopComparing = True Then
                        Exit For
                    End If

                Next
            End If

            'If the object is no longer needed, then release it.
            Marshal.ReleaseComObject(oRng1)
            Marshal.ReleaseComObject(oRng2)
            oRng1 = Nothing
            oRng2 = Nothing


        Catch exp As Exception
            mocException.HandleException(exp)
        End Try
    End Function

    ''' <summary>
    ''' Compares one row across the wider of the two column counts. A tie takes the second branch,
    ''' where the missing-cell test is never true. Columns past the narrower sheet are written as
    ''' cells not in that sheet. Example: 3 columns in the first and 5 in the second give offsets 3
    ''' and 4, reported as columns 4 and 5 not in the first sheet. Status messages carry 0-based
    ''' offsets.
    ''' </summary>
    Private Sub HandleColumnsInRowWiseCompare(ByVal oExcelSheet1 As Excel.Worksheet, ByVal oExcelSheet2 As Excel.Worksheet, ByVal oRange1 As Excel.Range, ByVal oRange2 As Excel.Range, ByVal iRowIndex1 As Integer, ByRef bMatchingRowCol As Boolean, ByVal iTotalRows2 As Integer, ByVal iTotalColCt2 As Integer, ByVal iTotalColCt1 As Integer)
        Dim j As Integer

        Dim sStatusMsg As String
        If iTotalColCt2 > iTotalColCt1 Then
            For j = 0 To iTotalColCt2 - 1
                If j >= iTotalColCt1 Then
                    moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                    moReportSheet.Cells(miCurrReportRow, 2) = iRowIndex1 + 1
                    moReportSheet.Cells(miCurrReportRow, 3) = j + 1
                    moReportSheet.Cells(miCurrReportRow, 6) = "Cell Not in " & oExcelSheet1.Name
                    miCurrReportRow = miCurrReportRow + 1
                    miNextSrNo = miNextSrNo + 1
                    bMatchingRowCol = False

                Else
                    ' Range.Cells is relative to the range, so (iRowIndex1 + 1, j + 1) addresses
                    ' the same position inside each used range, even when the two used ranges
                    ' start at different sheet cells.
                    Call CompareCells(oRange1.Cells(iRowIndex1 + 1, j + 1), oRange2.Cells(iRowIndex1 + 1, j + 1), bMatchingRowCol)
                End If

                sStatusMsg = "Comparing Sheets " & oExcelSheet1.Name & " And " & oExcelSheet2.Name & " Row " & iRowIndex1 & " Col " & j
                RaiseEvent HandleCompareStatus(sStatusMsg, iTotalRows2, iTotalColCt2)
            Next j

            System.Windows.Forms.Application.DoEvents()

        Else
            For j = 0 To iTotalColCt1 - 1
                If j >= iTotalColCt2 Then
                    moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                    moReportSheet.Cells(miCurrReportRow, 2) = iRowIndex1 + 1
                    moReportSheet.Cells(miCurrReportRow, 3) = j + 1
                    moReportSheet.Cells(miCurrReportRow, 6) = "Cell Not in " & oExcelSheet2.Name
                    miCurrReportRow = miCurrReportRow + 1

                    miNextSrNo = miNextSrNo + 1
                    bMatchingRowCol = False

                Else

                    Call CompareCells(oRange1.Cells(iRowIndex1 + 1, j + 1), oRange2.Cells(iRowIndex1 + 1, j + 1), bMatchingRowCol)
                End If

                sStatusMsg = "Comparing Sheets " & oExcelSheet1.Name & " And " & oExcelSheet2.Name & " Row " & iRowIndex1 & " Col " & j
                RaiseEvent HandleCompareStatus(sStatusMsg, iTotalRows2, iTotalColCt1)
            Next j

            System.Windows.Forms.Application.DoEvents()

        End If


    End Sub

    ''' <summary>
    ''' Column-wise mirror of RowWiseCompare. The outer loop covers the larger column count, and
    ''' HandleRowsInColumnwiseCompare compares each column down its rows. Columns past the narrower
    ''' sheet are reported as new, with their 1-based offset in column C and nothing in column B.
    ''' </summary>
    Private Function ColumnWiseCompare(ByVal oExcelSheet1 As Excel.Worksheet, ByVal oExcelSheet2 As Excel.Worksheet)

        Dim j As Integer
        Dim iRows1, iRows2 As Integer
        Dim iCols1, iCols2 As Integer
        Dim oRng1 As Excel.Range = Nothing
        Dim oRng2 As Excel.Range = Nothing
        Dim bMatchingRowCol As Boolean = True
        Dim oRange As Excel.Range = Nothing
        Dim sStatusMsg As String
        ColumnWiseCompare = False
        Try
            iRows1 = oExcelSheet1.UsedRange.Rows.Count
            iCols1 = oExcelSheet1.UsedRange.Columns.Count

            iRows2 = oExcelSheet2.UsedRange.Rows.Count
            iCols2 = oExcelSheet2.UsedRange.Columns.Count
            ' Excel gives an empty sheet the used range A1, so that range without a value is blank.
            If iRows1 = 1 And iCols1 = 1 And mobjExcel1.WorksheetFunction.CountA(oExcelSheet1.UsedRange) = 0 Then
                iCols1 = 0
            End If
            If iRows2 = 1 And iCols2 = 1 And If(mobjExcel2, mobjExcel1).WorksheetFunction.CountA(oExcelSheet2.UsedRange) = 0 Then
                iCols2 = 0
            End If

            ' A blank sheet is reported and the pair skipped without walking cells. j is still 0
            ' here, so column B shows 1.
            If iCols1 = 0 Or iCols2 = 0 Then
                If iCols1 = 0 Then
                    moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                    moReportSheet.Cells(miCurrReportRow, 2) = j + 1
                    moReportSheet.Cells(miCurrReportRow, 6) = oExcelSheet1.Name & " is blank hence Cell comparison not performed."
                    miCurrReportRow = miCurrReportRow + 1
                    miNextSrNo = miNextSrNo + 1
                End If

                If iCols2 = 0 Then
                    moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                    moReportSheet.Cells(miCurrReportRow, 2) = j + 1
                    moReportSheet.Cells(miCurrReportRow, 6) = oExcelSheet2.Name & " is blank hence Cell comparison not performed."
                    miCurrReportRow = miCurrReportRow + 1
                    miNextSrNo = miNextSrNo + 1
                End If
                ColumnWiseCompare = False
                Exit Function
            End If

            oRng1 = oExcelSheet1.UsedRange
            oRng2 = oExcelSheet2.UsedRange

            If iCols2 >= iCols1 Then

                For j = 0 To iCols2 - 1
                    bMatchingRowCol = True
                    If j >= iCols1 Then
                        moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                        moReportSheet.Cells(miCurrReportRow, 3) = j + 1
                        moReportSheet.Cells(miCurrReportRow, 6) = "New Col in " & oExcelSheet2.Name
                        miCurrReportRow = miCurrReportRow + 1
                        miNextSrNo = miNextSrNo + 1
                        bMatchingRowCol = False
                    Else
                        ' A column empty in both sheets is skipped and stays marked as matching,
                        ' so it can be hidden below. The branch for a wider first sheet has no
                        ' such skip.
                        If mobjExcel1.WorksheetFunction.CountA(oRng1.Columns(j + 1)) = 0 And If(mobjExcel2, mobjExcel1).WorksheetFunction.CountA(oRng2.Columns(j + 1)) = 0 Then
                            sStatusMsg = "Skiping blank column" & oExcelSheet1.Name & " And " & oExcelSheet2.Name & " Column " & j
                            RaiseEvent HandleCompareStatus(sStatusMsg, iRows2, iCols2)

                        Else
                            Call HandleRowsInColumnwiseCompare(oExcelSheet1, oExcelSheet2, oRng1, oRng2, j, bMatchingRowCol, iCols2, iRows2, iRows1)

                            System.Windows.Forms.Application.DoEvents()

                            If mbStopComparing = True Then
                                Exit For
                            End If
                        End If
                    End If

                    ' A column is hidden in both sheets only when every compared cell matched.
                    ' Blank columns skipped above count as matching. j is an offset inside each
                    ' UsedRange, so the columns are taken from the used ranges.
                    If bMatchingRowCol And moCompareXLSSettings.HideMatchingRowCol = True Then
                        Try
                            oRange = oRng1.Columns(j + 1)
                            oRange.EntireColumn.Hidden = True

                            oRange = oRng2.Columns(j + 1)
                            oRange.EntireColumn.Hidden = True
                        Catch exp As Exception
                        End Try
                    End If
                Next j

            Else ' else when number of columns for second excel is less than fist excel file

                ' In this branch the stop test comes before the hiding, so when a stop ends the
                ' loop the column just compared is not hidden.
                For j = 0 To iCols1 - 1
                    bMatchingRowCol = True
                    If j >= iCols2 Then
                        moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                        moReportSheet.Cells(miCurrReportRow, 3) = j + 1
                        moReportSheet.Cells(miCurrReportRow, 6) = "New Column in " & oExcelSheet1.Name
                        miCurrReportRow = miCurrReportRow + 1
                        miNextSrNo = miNextSrNo + 1
                        bMatchingRowCol = False
                    Else

                        Call HandleRowsInColumnwiseCompare(oExcelSheet1, oExcelSheet2, oRng1, oRng2, j, bMatchingRowCol, iCols2, iRows2, iRows1)


                    End If

                    System.Windows.Forms.Application.DoEvents()

                    If mbStopComparing = True Then
                        Exit For
                    End If

                    If bMatchingRowCol And moCompareXLSSettings.HideMatchingRowCol = True Then
                        Try

                            oRange = oRng1.Columns(j + 1)
                            oRange.EntireColumn.Hidden = True

                            oRange = oRng2.Columns(j + 1)
                            oRange.EntireColumn.Hidden = True

                        Catch exp As Exception
                        End Try
                    End If
                Next j

            End If

            'If the object is no longer needed, then release it.
            Marshal.ReleaseComObject(oRng1)
            Marshal.ReleaseComObject(oRng2)
            oRng1 = Nothing
            oRng2 = Nothing
        Catch exp As Exception
            mocException.HandleException(exp)
        End Try
    End Function
    ''' <summary>
    ''' Creates the settings object that every option is read from and the exception handler shared
    ''' by the methods. Paths and the sheet table must still be set before StartComparing.
    ''' </summary>
    Public Sub New()
        moCompareXLSSettings = New CompareXLSSettings
        mocException = New cException
    End Sub

    ''' <summary>
    ''' Compares one column down the larger row count. Rows past the shorter sheet are written as
    ''' cells not in that sheet, with 1-based offsets in columns B and C. Example: 4 rows in the
    ''' first sheet and 6 in the second give row offsets 4 and 5, reported as rows 5 and 6 not in
    ''' the first sheet. A tie takes the second branch, where no cell is missing.
    ''' </summary>
    Private Sub HandleRowsInColumnwiseCompare(ByVal oExcelSheet1 As Excel.Worksheet, ByVal oExcelSheet2 As Excel.Worksheet, ByVal oRange1 As Excel.Range, ByVal oRange2 As Excel.Range, ByVal iColIndex As Integer, ByRef bMatchingRowCol As Boolean, ByVal iTotalColCt2 As Integer, ByVal iTotalRows2 As Integer, ByVal iTotalRows1 As Integer)
        Dim i As Integer
        Dim sStatusMsg As String

        If iTotalRows2 > iTotalRows1 Then
            For i = 0 To iTotalRows2 - 1
                If i >= iTotalRows1 Then

                    moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                    moReportSheet.Cells(miCurrReportRow, 2) = i + 1
                    moReportSheet.Cells(miCurrReportRow, 3) = iColIndex + 1
                    moReportSheet.Cells(miCurrReportRow, 6) = "Cell Not in " & oExcelSheet1.Name
                    miCurrReportRow = miCurrReportRow + 1
                    miNextSrNo = miNextSrNo + 1
                    bMatchingRowCol = False
                Else

                    Call CompareCells(oRange1.Cells(i + 1, iColIndex + 1), oRange2.Cells(i + 1, iColIndex + 1), bMatchingRowCol)
                End If

                sStatusMsg = "Comparing Sheets " & oExcelSheet1.Name & " And " & oExcelSheet2.Name & " Row " & i & " Col " & iColIndex
                RaiseEvent HandleCompareStatus(sStatusMsg, iTotalRows2, iTotalColCt2)
            Next
        Else


            For i = 0 To iTotalRows1 - 1

                If i >= iTotalRows2 Then

                    moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                    moReportSheet.Cells(miCurrReportRow, 2) = i + 1
                    moReportSheet.Cells(miCurrReportRow, 3) = iColIndex + 1
                    moReportSheet.Cells(miCurrReportRow, 6) = "Cell Not in " & oExcelSheet2.Name
                    miCurrReportRow = miCurrReportRow + 1
                    miNextSrNo = miNextSrNo + 1
                    bMatchingRowCol = False

                Else
                    Call CompareCells(oRange1.Cells(i + 1, iColIndex + 1), oRange2.Cells(i + 1, iColIndex + 1), bMatchingRowCol)

                End If

                sStatusMsg = "Comparing Sheets " & oExcelSheet1.Name & " And " & oExcelSheet2.Name & " Row " & i & " Col " & iColIndex
                RaiseEvent HandleCompareStatus(sStatusMsg, iTotalRows2, iTotalColCt2)

            Next i

        End If

    End Sub

    ''' <summary>
    ''' Creates the report instance and workbook and reduces the workbook to one sheet, since the
    ''' number of sheets a new workbook gets depends on the Excel setup. StartSheet then writes the
    ''' header, and HandleChangeOfSheet(0) writes the first pair's title on row 5 and headings on
    ''' row 6, leaving row 7 for data. An empty sheet table makes that header call fail inside
    ''' HandleChangeOfSheet, where it is logged.
    ''' </summary>
    Private Sub InitReportXLS()
        Dim iSheetCount As Integer
        Dim oSheet As Excel.Worksheet
        Dim oSheets As Excel.Sheets
        Try

            RaiseEvent HandleCompareStatus("Initializing report xls ", 0, 0)
            mobjReportExcel = New Excel.Application
            moReportExcelWorkBook1 = mobjReportExcel.Workbooks.Add()

            ' Alerts go off before the sheets are deleted, because Worksheet.Delete asks for
            ' confirmation while alerts are on.
            mobjReportExcel.DisplayAlerts = False

            oSheets = moReportExcelWorkBook1.Sheets
            iSheetCount = oSheets.Count
            ' Deletes from the last sheet and reads Count again after each delete, so a workbook
            ' with 3 sheets loses sheets 3 and 2 and keeps sheet 1.
            Do While iSheetCount > 1
                oSheet = oSheets.Item(iSheetCount)
                oSheet.Delete()
                iSheetCount = oSheets.Count
            Loop


            moReportSheet = moReportExcelWorkBook1.Sheets(1)
            Call StartSheet()

            'Call The setting to handle the row header for multiple comparisions.
            HandleChangeOfSheet(0)
            ' HandleChangeOfSheet has already left the row at 7; setting it again pins where the
            ' first pair's data starts.
            miCurrReportRow = 7
            miNextSrNo = 1

        Catch exp As Exception
            mocException.HandleException(exp)
        End Try


    End Sub

    ''' <summary>
    ''' Writes the title and both source paths to rows 1 to 3 of moReportSheet and sets the row to
    ''' 4, so the next HandleChangeOfSheet leaves row 4 empty. The column widths go through the
    ''' application's Columns, which address the active sheet. A sheet just added by Sheets.Add is
    ''' active, so its widths are set.
    ''' </summary>
    Private Sub StartSheet()
        RaiseEvent HandleCompareStatus("Starting new report sheet ", 0, 0)
        moReportSheet.Cells(1, 1) = "Comparison Result"
        moReportSheet.Cells(1, 1).font.bold = True
        moReportSheet.Cells(2, 1) = "First Excel File"
        moReportSheet.Cells(2, 4) = msFirstExcelFilePath
        moReportSheet.Cells(3, 1) = "Second Excel File"
        moReportSheet.Cells(3, 4) = msSecondExcelFilePath
        mobjReportExcel.Columns("A:C").ColumnWidth = 10
        mobjReportExcel.Columns("D:F").ColumnWidth = 30
        miCurrReportRow = 4
    End Sub

    ''' <summary>
    ''' Runs each enabled check on its own, so one cell pair can give several report rows. Each
    ''' difference writes the serial number, the first cell's sheet row and column, both values and
    ''' a remark. It also highlights both cells when HighlightChanges is on, clears bMatchingRowCol
    ''' so the row or column is not hidden, and adds to miNoOfDifferences. An exception ends the
    ''' remaining checks for that cell only.
    ''' </summary>
    Private Sub CompareCells(ByVal ocell1 As Excel.Range, ByVal ocell2 As Excel.Range, ByRef bMatchingRowCol As Boolean)
        Dim sCommentOfCell1 As String
        Dim sCommentOfCell2 As String
        sCommentOfCell1 = ""
        sCommentOfCell2 = ""

        Try
            ' Compares the displayed text, not the stored value, so number formats and column
            ' widths matter. Example: 0.5 shown as 50% in one sheet and as 0.5 in the other is a
            ' difference, while equal values with equal formats match.
            If moCompareXLSSettings.CompareValues = True Then
                If ocell1.Text.ToString() = ocell2.Text.ToString() Then

                Else

                    moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                    moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                    moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                    moReportSheet.Cells(miCurrReportRow, 4) = ocell1.Text.ToString()
                    moReportSheet.Cells(miCurrReportRow, 5) = ocell2.Text.ToString()
                    moReportSheet.Cells(miCurrReportRow, 6) = "Values are different"
                    miCurrReportRow = miCurrReportRow + 1
                    miNextSrNo = miNextSrNo + 1
                    If moCompareXLSSettings.HighlightChanges Then
                        Call HighLightCellColor(ocell1, ocell2)
                    End If
                    bMatchingRowCol = False

                    miNoOfDifferences = miNoOfDifferences + 1

                End If
            End If

            If moCompareXLSSettings.CompareFonts = True Then

                ' Excel returns Null, seen here as DBNull, for a font property when a cell's
                ' characters mix formats. When either font name is mixed, only that is reported,
                ' and the colour, size, italic, bold and underline checks below are skipped for
                ' this cell.
                If ocell1.Font.Name.Equals(DBNull.Value) Or ocell2.Font.Name.Equals(DBNull.Value) Then
                    If ocell1.Font.Name.Equals(DBNull.Value) Then

                        moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                        moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                        moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                        moReportSheet.Cells(miCurrReportRow, 4) = ""
                        moReportSheet.Cells(miCurrReportRow, 5) = ""
                        moReportSheet.Cells(miCurrReportRow, 6) = "Cell1 font is null"
                        miCurrReportRow = miCurrReportRow + 1

                        miNextSrNo = miNextSrNo + 1
                        If moCompareXLSSettings.HighlightChanges Then
                            Call HighLightCellColor(ocell1, ocell2)
                        End If
                        bMatchingRowCol = False
                        miNoOfDifferences = miNoOfDifferences + 1
                    End If

                    If ocell2.Font.Name.Equals(DBNull.Value) Then
                        moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                        moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                        moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                        moReportSheet.Cells(miCurrReportRow, 4) = ""
                        moReportSheet.Cells(miCurrReportRow, 5) = ""
                        moReportSheet.Cells(miCurrReportRow, 6) = "Cell2 font is null"
                        miCurrReportRow = miCurrReportRow + 1

                        miNextSrNo = miNextSrNo + 1

                        If moCompareXLSSettings.HighlightChanges Then
                            Call HighLightCellColor(ocell1, ocell2)
                        End If
                        bMatchingRowCol = False
                        miNoOfDifferences = miNoOfDifferences + 1
                    End If

                Else
                    If ocell1.Font.Name = ocell2.Font.Name Then


                    Else
                        moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                        moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                        moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                        moReportSheet.Cells(miCurrReportRow, 4) = ocell1.Font.Name
                        moReportSheet.Cells(miCurrReportRow, 5) = ocell2.Font.Name
                        moReportSheet.Cells(miCurrReportRow, 6) = "Different font name"
                        miCurrReportRow = miCurrReportRow + 1

                        miNextSrNo = miNextSrNo + 1
                        If moCompareXLSSettings.HighlightChanges Then
                            Call HighLightCellColor(ocell1, ocell2)
                        End If
                        bMatchingRowCol = False
                        miNoOfDifferences = miNoOfDifferences + 1

                    End If

                    ' Colours are compared as numbers and reported as the raw numbers Excel
                    ' returns.
                    If ocell1.Font.Color = ocell2.Font.Color Then


                    Else
                        moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                        moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row
                        moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                        moReportSheet.Cells(miCurrReportRow, 4) = ocell1.Font.Color
                        moReportSheet.Cells(miCurrReportRow, 5) = ocell2.Font.Color
                        moReportSheet.Cells(miCurrReportRow, 6) = "Different font color"
                        miCurrReportRow = miCurrReportRow + 1
                        miNextSrNo = miNextSrNo + 1

                        If moCompareXLSSettings.HighlightChanges Then
                            Call HighLightCellColor(ocell1, ocell2)
                        End If
                        bMatchingRowCol = False
                        miNoOfDifferences = miNoOfDifferences + 1
                    End If

                    ' Size, italic, bold and underline each follow the same pattern: a mixed value
                    ' in either cell is reported as null for that cell; otherwise the two values
                    ' are compared.
                    If ocell1.Font.Size.Equals(DBNull.Value) Or ocell2.Font.Size.Equals(DBNull.Value) Then
                        If ocell1.Font.Size.Equals(DBNull.Value) Then
                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                            moReportSheet.Cells(miCurrReportRow, 4) = ""
                            moReportSheet.Cells(miCurrReportRow, 5) = ""
                            moReportSheet.Cells(miCurrReportRow, 6) = "Cell1 font size is null"
                            miCurrReportRow = miCurrReportRow + 1

                            miNextSrNo = miNextSrNo + 1

                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False
                            miNoOfDifferences = miNoOfDifferences + 1
                        End If

                        If ocell2.Font.Size.Equals(DBNull.Value) Then
                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                            moReportSheet.Cells(miCurrReportRow, 4) = ""
                            moReportSheet.Cells(miCurrReportRow, 5) = ""
                            moReportSheet.Cells(miCurrReportRow, 6) = "Cell2 font size is null"
                            miCurrReportRow = miCurrReportRow + 1

                            miNextSrNo = miNextSrNo + 1
                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False
                            miNoOfDifferences = miNoOfDifferences + 1
                        End If

                    Else


                        If ocell1.Font.Size = ocell2.Font.Size Then


                        Else
                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                            moReportSheet.Cells(miCurrReportRow, 4) = ocell1.Font.Size
                            moReportSheet.Cells(miCurrReportRow, 5) = ocell2.Font.Size
                            moReportSheet.Cells(miCurrReportRow, 6) = "Different font Size"
                            miCurrReportRow = miCurrReportRow + 1
                            miNextSrNo = miNextSrNo + 1

                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False
                            miNoOfDifferences = miNoOfDifferences + 1
                        End If
                    End If

                    If ocell1.Font.Italic.Equals(DBNull.Value) Or ocell2.Font.Italic.Equals(DBNull.Value) Then
                        If ocell1.Font.Italic.Equals(DBNull.Value) Then

                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                            moReportSheet.Cells(miCurrReportRow, 4) = ""
                            moReportSheet.Cells(miCurrReportRow, 5) = ""
                            moReportSheet.Cells(miCurrReportRow, 6) = "Cell1 font italic is null"
                            miCurrReportRow = miCurrReportRow + 1

                            miNextSrNo = miNextSrNo + 1
                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False

                            miNoOfDifferences = miNoOfDifferences + 1
                        End If

                        If ocell2.Font.Italic.Equals(DBNull.Value) Then
                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                            moReportSheet.Cells(miCurrReportRow, 4) = ""
                            moReportSheet.Cells(miCurrReportRow, 5) = ""
                            moReportSheet.Cells(miCurrReportRow, 6) = "Cell2 font italic is null"
                            miCurrReportRow = miCurrReportRow + 1

                            miNextSrNo = miNextSrNo + 1
                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False

                            miNoOfDifferences = miNoOfDifferences + 1
                        End If

                    Else
                        If ocell1.Font.Italic = ocell2.Font.Italic Then


                        Else
                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                            moReportSheet.Cells(miCurrReportRow, 4) = ocell1.Font.Italic
                            moReportSheet.Cells(miCurrReportRow, 5) = ocell2.Font.Italic
                            moReportSheet.Cells(miCurrReportRow, 6) = "Different font Italic"
                            miCurrReportRow = miCurrReportRow + 1
                            miNextSrNo = miNextSrNo + 1
                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False
                            miNoOfDifferences = miNoOfDifferences + 1
                        End If
                    End If

                    If ocell1.Font.Bold.Equals(DBNull.Value) Or ocell2.Font.Bold.Equals(DBNull.Value) Then
                        If ocell1.Font.Bold.Equals(DBNull.Value) Then
                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                            moReportSheet.Cells(miCurrReportRow, 4) = ""
                            moReportSheet.Cells(miCurrReportRow, 5) = ""
                            moReportSheet.Cells(miCurrReportRow, 6) = "Cell1 font bold is null"
                            miCurrReportRow = miCurrReportRow + 1

                            miNextSrNo = miNextSrNo + 1

                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False
                            miNoOfDifferences = miNoOfDifferences + 1
                        End If

                        If ocell2.Font.Bold.Equals(DBNull.Value) Then
                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                            moReportSheet.Cells(miCurrReportRow, 4) = ""
                            moReportSheet.Cells(miCurrReportRow, 5) = ""
                            moReportSheet.Cells(miCurrReportRow, 6) = "Cell2 font bold is null"
                            miCurrReportRow = miCurrReportRow + 1

                            miNextSrNo = miNextSrNo + 1

                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False
                            miNoOfDifferences = miNoOfDifferences + 1
                        End If

                    Else
                        If ocell1.Font.Bold = ocell2.Font.Bold Then


                        Else
                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                            moReportSheet.Cells(miCurrReportRow, 4) = ocell1.Font.Bold
                            moReportSheet.Cells(miCurrReportRow, 5) = ocell2.Font.Bold
                            moReportSheet.Cells(miCurrReportRow, 6) = "Different font bold"
                            miCurrReportRow = miCurrReportRow + 1
                            miNextSrNo = miNextSrNo + 1
                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False
                            miNoOfDifferences = miNoOfDifferences + 1
                        End If
                    End If

                    If ocell1.Font.Underline.Equals(DBNull.Value) Or ocell2.Font.Underline.Equals(DBNull.Value) Then
                        If ocell1.Font.Underline.Equals(DBNull.Value) Then
                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                            moReportSheet.Cells(miCurrReportRow, 4) = ""
                            moReportSheet.Cells(miCurrReportRow, 5) = ""
                            moReportSheet.Cells(miCurrReportRow, 6) = "Cell1 font underline is null"
                            miCurrReportRow = miCurrReportRow + 1

                            miNextSrNo = miNextSrNo + 1

                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False
                            miNoOfDifferences = miNoOfDifferences + 1
                        End If

                        If ocell2.Font.Underline.Equals(DBNull.Value) Then
                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()
                            moReportSheet.Cells(miCurrReportRow, 4) = ""
                            moReportSheet.Cells(miCurrReportRow, 5) = ""
                            moReportSheet.Cells(miCurrReportRow, 6) = "Cell2 font underline is null"
                            miCurrReportRow = miCurrReportRow + 1

                            miNextSrNo = miNextSrNo + 1

                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False
                            miNoOfDifferences = miNoOfDifferences + 1
                        End If

                    Else
                        If ocell1.Font.Underline = ocell2.Font.Underline Then


                        Else
                            moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                            moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                            moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()

                            ' Underline is reported only as underlined or not. Two different
                            ' styles, such as single against double, are listed as different while
                            ' both show as underlined.
                            If ocell1.Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone Then
                                moReportSheet.Cells(miCurrReportRow, 4) = "Cell content is not underlined"
                            Else
                                moReportSheet.Cells(miCurrReportRow, 4) = "Cell content is underlined"
                            End If
                            If ocell2.Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone Then
                                moReportSheet.Cells(miCurrReportRow, 5) = "Cell content is not underlined"
                            Else
                                moReportSheet.Cells(miCurrReportRow, 5) = "Cell content is underlined"
                            End If

                            moReportSheet.Cells(miCurrReportRow, 6) = "Different font Underline"

                            miCurrReportRow = miCurrReportRow + 1
                            miNextSrNo = miNextSrNo + 1
                            If moCompareXLSSettings.HighlightChanges Then
                                Call HighLightCellColor(ocell1, ocell2)
                            End If
                            bMatchingRowCol = False
                            miNoOfDifferences = miNoOfDifferences + 1
                        End If
                    End If
                End If
            End If

            If moCompareXLSSettings.CompareAlignment = True Then
                ' Horizontal alignments are compared as numbers and shown in words through
                ' SetAlignmentFormatingComment.
                If ocell1.HorizontalAlignment = ocell2.HorizontalAlignment Then


                Else
                    moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                    moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                    moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column()

                    moReportSheet.Cells(miCurrReportRow, 4) = SetAlignmentFormatingComment(ocell1.HorizontalAlignment)
                    moReportSheet.Cells(miCurrReportRow, 5) = SetAlignmentFormatingComment(ocell2.HorizontalAlignment)
                    moReportSheet.Cells(miCurrReportRow, 6) = "Different Alignment"
                    miCurrReportRow = miCurrReportRow + 1
                    miNextSrNo = miNextSrNo + 1
                    If moCompareXLSSettings.HighlightChanges Then
                        Call HighLightCellColor(ocell1, ocell2)
                    End If
                    bMatchingRowCol = False
                    miNoOfDifferences = miNoOfDifferences + 1
                End If
            End If

            If moCompareXLSSettings.CompareComments = True Then
                ' A missing comment counts as empty text, so a cell without a comment matches one
                ' whose comment text is empty. Only differing text is reported.
                If ocell1.Comment Is Nothing And ocell2.Comment Is Nothing Then


                Else
                    sCommentOfCell1 = ""
                    sCommentOfCell2 = ""

                    If (Not ocell1.Comment Is Nothing) Then
                        sCommentOfCell1 = ocell1.Comment.Text()
                    End If
                    If (Not ocell2.Comment Is Nothing) Then
                        sCommentOfCell2 = ocell2.Comment.Text()
                    End If
                    If sCommentOfCell1 = sCommentOfCell2 Then

                    Else
                        moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                        moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row
                        moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column
                        moReportSheet.Cells(miCurrReportRow, 4) = sCommentOfCell1
                        moReportSheet.Cells(miCurrReportRow, 5) = sCommentOfCell2
                        moReportSheet.Cells(miCurrReportRow, 6) = "Different Comment"
                        miCurrReportRow = miCurrReportRow + 1

                        miNextSrNo = miNextSrNo + 1
                        If moCompareXLSSettings.HighlightChanges Then
                            Call HighLightCellColor(ocell1, ocell2)
                        End If
                        bMatchingRowCol = False
                        miNoOfDifferences = miNoOfDifferences + 1
                    End If
                End If
            End If

            If moCompareXLSSettings.CompareDecimals = True Then
                ' Compares the NumberFormat strings, so "0.00" against "0.0" is reported even when
                ' the shown values are equal.
                If ocell1.NumberFormat = ocell2.NumberFormat Then

                Else
                    moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                    moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                    moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column
                    moReportSheet.Cells(miCurrReportRow, 4) = "Format is " & (ocell1.NumberFormat).ToString()
                    moReportSheet.Cells(miCurrReportRow, 5) = "Format is " & (ocell2.NumberFormat).ToString()
                    moReportSheet.Cells(miCurrReportRow, 6) = "Different Number format"
                    miCurrReportRow = miCurrReportRow + 1

                    miNextSrNo = miNextSrNo + 1
                    If moCompareXLSSettings.HighlightChanges Then
                        Call HighLightCellColor(ocell1, ocell2)
                    End If
                    bMatchingRowCol = False
                    miNoOfDifferences = miNoOfDifferences + 1
                End If
            End If

            If moCompareXLSSettings.CompareFormulas = True Then
                ' HasFormula is turned into text and compared with "False", so formulas are
                ' compared only when at least one cell has one. FormulaLocal of a cell without a
                ' formula is its constant, so a formula against a typed value is reported.
                If ocell1.HasFormula.ToString() <> "False" Or ocell2.HasFormula.ToString() <> "False" Then
                    If ocell1.FormulaLocal.ToString = ocell2.FormulaLocal.ToString() Then

                    Else
                        moReportSheet.Cells(miCurrReportRow, 1) = miNextSrNo
                        moReportSheet.Cells(miCurrReportRow, 2) = ocell1.Row()
                        moReportSheet.Cells(miCurrReportRow, 3) = ocell1.Column
                        moReportSheet.Cells(miCurrReportRow, 4) = "Formula is " & (ocell1.FormulaLocal).ToString()
                        moReportSheet.Cells(miCurrReportRow, 5) = "Formula is " & (ocell2.FormulaLocal).ToString()
                        moReportSheet.Cells(miCurrReportRow, 6) = "Different Formula "
                        miCurrReportRow = miCurrReportRow + 1

                        miNextSrNo = miNextSrNo + 1

                        If moCompareXLSSettings.HighlightChanges Then
                            Call HighLightCellColor(ocell1, ocell2)
                        End If
                        bMatchingRowCol = False
                        miNoOfDifferences = miNoOfDifferences + 1
                    End If
                End If
            End If

        Catch exp As Exception
            mocException.HandleException(exp)
        End Try

    End Sub

    ''' <summary>
    ''' ColorTranslator.ToWin32 gives the Windows colour number that Interior.Color expects. The
    ''' setting is tested again so the method does nothing when highlighting is off, and a failure
    ''' to colour is ignored.
    ''' </summary>
    Private Sub HighLightCellColor(ByVal ocell1 As Excel.Range, ByVal ocell2 As Excel.Range)

        Try
            If moCompareXLSSettings.HighlightChanges = True Then
                ocell1.Interior.Color = Drawing.ColorTranslator.ToWin32(moCompareXLSSettings.ChangeColor)
                ocell2.Interior.Color = Drawing.ColorTranslator.ToWin32(moCompareXLSSettings.ChangeColor)
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Saves the report as CompareResult.xls in the output folder and shuts its instance. A blank
    ''' folder setting uses the application folder, and a folder that does not exist shows a message
    ''' and falls back to it. An existing file is overwritten only after the user answers Yes and
    ''' only when it is not read-only; otherwise the workbook is closed unsaved and its rows are
    ''' lost.
    ''' </summary>
    Private Sub CloseReportExcel()
        Dim iFileAttributes As FileAttribute
        Dim sFile As String
        Dim sFolder As String
        Try
            If Not moReportSheet Is Nothing Then
                Marshal.ReleaseComObject(moReportSheet)
                moReportSheet = Nothing
            End If
            sFolder = moCompareXLSSettings.ExcelReportFolder
            If sFolder = "" Then
                sFolder = System.Windows.Forms.Application.StartupPath
            Else
                If System.IO.Directory.Exists(sFolder) = False Then
                    MsgBox("Invalid output folder. Application path will be used.")
                    sFolder = System.Windows.Forms.Application.StartupPath
                End If

            End If
            sFile = sFolder & "\CompareResult.xls"
            msResultExcelFile = sFile
            ' Only the remark column is fitted to its text; the other columns keep the widths set
            ' in StartSheet.
            mobjReportExcel.Columns("F:F").EntireColumn.AutoFit()

            If Dir(sFile) = "" Then
                moReportExcelWorkBook1.SaveAs(sFile)
            Else
                If (System.Windows.Forms.MessageBox.Show("File :- " & sFile & " already present. Do you want to overwrite?", "Compare XLS", System.Windows.Forms.MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes) Then
                    iFileAttributes = System.IO.File.GetAttributes(sFile)
                    ' The file's IO attributes are compared with the Visual Basic
                    ' FileAttribute.ReadOnly, which has the same value, 1. Alerts are off, so
                    ' SaveAs replaces the file without asking again.
                    If (iFileAttributes And FileAttribute.ReadOnly) <> FileAttribute.ReadOnly Then
                        moReportExcelWorkBook1.SaveAs(sFile)
                    Else
                        Call System.Windows.Forms.MessageBox.Show("Please check the atributes of file  : -" & sFile)
                    End If
                Else

                End If

            End If
            ' With alerts off, Close discards unsaved changes without a prompt, which is how a
            ' declined or refused overwrite ends.
            moReportExcelWorkBook1.Close()
            Marshal.ReleaseComObject(moReportExcelWorkBook1)
            moReportExcelWorkBook1 = Nothing
            mobjReportExcel.Quit()
            Marshal.ReleaseComObject(mobjReportExcel)
            mobjReportExcel = Nothing
            GC.Collect()
        Catch exp As Exception
            mocException.HandleException(exp)
            ' A failed save or close still quits the hidden report instance, as success does.
            QuitExcel(mobjReportExcel)
        End Try
    End Sub

    ''' <summary>
    ''' Quits and releases an Excel instance that is still open, and clears the variable, for the
    ''' error paths.
    ''' </summary>
    Private Sub QuitExcel(ByRef oExcelApp As Excel.Application)
        If oExcelApp IsNot Nothing Then
            oExcelApp.Quit()
            Marshal.ReleaseComObject(oExcelApp)
            ' The parameter is ByRef, so the caller's field becomes Nothing and a second call for
            ' the same field does nothing.
            oExcelApp = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes a pair's title row and column headings below a blank row and leaves miCurrReportRow
    ''' on the first data row. iRow selects the pair in the sheet table and must be a valid row
    ''' index.
    ''' </summary>
    Private Sub HandleChangeOfSheet(ByVal iRow As Integer)

        Try

            ' In the per-pair layout, every pair after the first gets its own sheet. Sheets.Add
            ' puts the new sheet before the active one and activates it, so later pairs appear to
            ' the left. StartSheet then restarts the row at 4, so the step back StartComparing
            ' makes after an empty pair does not remove that pair's heading from its own sheet.
            If moCompareXLSSettings.OutPutReportOn = eReportOutputOn.eReportPutNewSheetForEachLoop And iRow > 0 Then
                mobjReportExcel.Sheets.Add()
                moReportSheet = mobjReportExcel.ActiveSheet
                Call StartSheet()
                miNextSrNo = 1

            End If

            miCurrReportRow = miCurrReportRow + 1

            moReportSheet.Cells(miCurrReportRow, 1) = "Comparing "
            moReportSheet.Cells(miCurrReportRow, 1).font.bold = True
            moReportSheet.Cells(miCurrReportRow, 2) = mtblSheetNamesToCompare.Rows(iRow).Item(0).ToString()
            moReportSheet.Cells(miCurrReportRow, 2).font.bold = True
            moReportSheet.Cells(miCurrReportRow, 3) = "and "
            moReportSheet.Cells(miCurrReportRow, 3).font.bold = True
            moReportSheet.Cells(miCurrReportRow, 4) = mtblSheetNamesToCompare.Rows(iRow).Item(1).ToString()
            moReportSheet.Cells(miCurrReportRow, 4).font.bold = True
            miCurrReportRow = miCurrReportRow + 1

            moReportSheet.Cells(miCurrReportRow, 1) = "Sr.No"
            moReportSheet.Cells(miCurrReportRow, 1).font.bold = True
            moReportSheet.Cells(miCurrReportRow, 2) = "Row No"
            moReportSheet.Cells(miCurrReportRow, 2).font.bold = True
            moReportSheet.Cells(miCurrReportRow, 3) = "Col No"
            moReportSheet.Cells(miCurrReportRow, 3).font.bold = True
            moReportSheet.Cells(miCurrReportRow, 4) = "Value in First Excel Sheet"
            moReportSheet.Cells(miCurrReportRow, 4).font.bold = True
            moReportSheet.Cells(miCurrReportRow, 5) = "Value in second Excel Sheet"
            moReportSheet.Cells(miCurrReportRow, 5).font.bold = True
            moReportSheet.Cells(miCurrReportRow, 6) = "Remark"
            moReportSheet.Cells(miCurrReportRow, 6).font.bold = True
            miCurrReportRow = miCurrReportRow + 1
            miNextSrNo = 1

        Catch exp As Exception
            mocException.HandleException(exp)
        End Try

    End Sub

    ''' <summary>
    ''' Turns a horizontal alignment into report text such as "Cell Alignment =Left". A value not in
    ''' the list gives "Cell Alignment =" with nothing after it.
    ''' </summary>
    Private Function SetAlignmentFormatingComment(ByVal uAlignment As Excel.XlHAlign) As String
        SetAlignmentFormatingComment = ""
        Try

            SetAlignmentFormatingComment = "Cell Alignment ="
            If uAlignment = Excel.XlHAlign.xlHAlignCenter Then
                SetAlignmentFormatingComment = SetAlignmentFormatingComment & "Center"

            ElseIf uAlignment = Excel.XlHAlign.xlHAlignCenterAcrossSelection Then
                SetAlignmentFormatingComment = SetAlignmentFormatingComment & "Center-Across"


            ElseIf uAlignment = Excel.XlHAlign.xlHAlignDistributed Then
                SetAlignmentFormatingComment = SetAlignmentFormatingComment & "Distributed"

            ElseIf uAlignment = Excel.XlHAlign.xlHAlignFill Then
                SetAlignmentFormatingComment = SetAlignmentFormatingComment & "Fill"

            ElseIf uAlignment = Excel.XlHAlign.xlHAlignGeneral Then
                SetAlignmentFormatingComment = SetAlignmentFormatingComment & "General"

            ElseIf uAlignment = Excel.XlHAlign.xlHAlignJustify Then
                SetAlignmentFormatingComment = SetAlignmentFormatingComment & "Justify"

            ElseIf uAlignment = Excel.XlHAlign.xlHAlignLeft Then
                SetAlignmentFormatingComment = SetAlignmentFormatingComment & "Left"

            ElseIf uAlignment = Excel.XlHAlign.xlHAlignRight Then
                SetAlignmentFormatingComment = SetAlignmentFormatingComment & "Right"

            End If

        Catch exp As Exception
            mocException.HandleException(exp)

        End Try
    End Function

    ''' <summary>
    ''' Opens the saved report in a new, visible Excel instance for the user. The references are
    ''' released without Quit, so the instance stays open after this method returns. Returns True
    ''' once the workbook is shown. If Open fails, including when no report path has been set yet,
    ''' the result is False.
    ''' </summary>
    Public Function ShowComparionResult() As Boolean
        Dim oExcelApp As Excel.Application = Nothing
        Dim oWorkbook As Excel.Workbook = Nothing
        Dim oWorkbooks As Excel.Workbooks


        Try
            oExcelApp = New Excel.Application
            oWorkbooks = oExcelApp.Workbooks
            oWorkbook = oWorkbooks.Open(msResultExcelFile)

            oExcelApp.Visible = True
            Marshal.ReleaseComObject(oWorkbook)
            Marshal.ReleaseComObject(oWorkbooks)
            Marshal.ReleaseComObject(oExcelApp)
            ShowComparionResult = True

        Catch exp As Exception
            mocException.HandleException(exp)
            ' A failed Open leaves the new instance hidden, so it is quit.
            If oWorkbook Is Nothing Then QuitExcel(oExcelApp)
        End Try

    End Function

    ''' <summary>
    ''' Starts Excel.exe on the report, looking up the executable with cGlobalGen.GetFilename under
    ''' the folder from GetWindowsDirectory. Returns False and shows a message box when either the
    ''' report or the executable is not found, and returns False after a logged exception.
    ''' </summary>
    Private Function ShowLogFile() As Boolean
        Dim bRetVal As Boolean
        Dim ocGen As cGlobalGen
        Dim sFilePath As String

        sFilePath = ""
        Dim sErrLogMsg As String
        sErrLogMsg = ""
        ocGen = New cGlobalGen
        Try
            If System.IO.File.Exists(msResultExcelFile) Then
                sFilePath = GetWindowsDirectory()
                sFilePath = ocGen.GetFilename(sFilePath, "Excel.exe")
                If (System.IO.File.Exists(sFilePath)) Then
                    bRetVal = True
                    ExecuteEXE(sFilePath, msResultExcelFile)
                Else
                    bRetVal = False
                    MsgBox(sErrLogMsg)
                End If

            Else
                bRetVal = False
                MsgBox(sErrLogMsg)

            End If
        Catch exp As Exception
            mocException.HandleException(exp)
            bRetVal = False
        Finally
            ShowLogFile = bRetVal
        End Try
    End Function

    ''' <summary>
    ''' Returns the parent folder of the system directory, for example C:\Windows for
    ''' C:\Windows\System32, or an empty string after a logged exception.
    ''' </summary>
    Private Function GetWindowsDirectory() As String
        Dim sDirectory As String
        Dim objEX As cException
        sDirectory = ""
        objEX = New cException
        Try
            objEX.WriteToLog = True
            objEX.ShowMessage = True
            sDirectory = System.IO.Path.GetDirectoryName((System.Environment.SystemDirectory))
        Catch exp As Exception
            objEX.HandleException(exp)
        Finally
            objEX = Nothing
            GetWindowsDirectory = sDirectory
        End Try
    End Function

    ''' <summary>
    ''' Checks that the file exists and then starts the program with sParameter as its command-line
    ''' argument. A missing file gives a message box, and a failed start is logged with its message
    ''' shown.
    ''' </summary>
    Private Sub ExecuteEXE(ByVal sApplicationFileName As String, ByVal sParameter As String)
        Dim objEX As cException

        objEX = New cException
        Try
            objEX.WriteToLog = True
            objEX.ShowMessage = True

            If (System.IO.File.Exists(sApplicationFileName)) Then
                System.Diagnostics.Process.Start(sApplicationFileName, sParameter)
            Else
                MsgBox(sApplicationFileName & " file not found.")
            End If
        Catch exp As Exception
            objEX.HandleException(exp)
        Finally
            objEX = Nothing
        End Try

    End Sub

    Private Sub MakeRowBlank(ByVal iCurrentRow As Integer)

        Try

        Catch exp As Exception
        End Try

    End Sub

#End Region

End Class
