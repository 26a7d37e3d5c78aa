' Compares two Excel workbooks cell by cell and writes each difference to a text log, driven by
' buttons on this form. The two file-picker buttons store the chosen paths in labels, and the
' compare button reads those labels, opens the log, compares sheet 1, then closes the log.
' WriteLineIntoLogFile and the compare step depend on OpenLogFile having set mbLogFileOpened and
' miLogFileNum first. Writing the header and closing the file reset that shared state, so each run
' starts a fresh log.
Imports BradeVik
Imports System.IO


Public Class frmCompareXLs

    ''' <summary>
    ''' True only between a successful OpenLogFile and CloseLogFile; while it is False,
    ''' WriteLineIntoLogFile writes nothing.
    ''' </summary>
    Private mbLogFileOpened As Boolean
    Private msErrMessage As String
    Private miLogFileNum As Integer

    Private mocException As cException
    ''' <summary>
    ''' Stays empty until the first OpenLogFile and keeps its value afterwards, so every run reuses
    ''' the same log path, and ViewLogFile shows nothing before the first run.
    ''' </summary>
    Private msLogFilePath As String
    Private mocGlobalGen As cGlobalGen
    Private mbLogHeaderWritten As Boolean
    Private msExcelFilePath As String

    Private Sub frmCompareXLs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mocException = New cException
        mocGlobalGen = New cGlobalGen
    End Sub
    ''' <summary>
    ''' Both sheets are loaded into DataSets and compared by row index and column index. A
    ''' difference is logged using 1-based row and column numbers.
    ''' </summary>
    Private Sub CompareXLSheet(ByVal sFile1 As String, ByVal sFile2 As String, ByVal iSheetNo As Integer)
        Dim i, j, iSheet1RowCnt, iSheet2RowCnt, iSheet1ColCnt, iSheet2ColCnt As Integer
        Dim ocExcelClass As New cExcelClass
        Dim ods1 As New DataSet
        Dim bResult As Boolean
        Dim ods2, odsTemp As DataSet
        Dim sFileName1, sFileName2, sFileTemp As String

        sFileName1 = Path.GetFileName(sFile1)
        sFileName2 = Path.GetFileName(sFile2)
        WriteLineIntoLogFile("Started comparing sheet " & iSheetNo, False)

        bResult = ocExcelClass.FastImport(sFile1, ods1, iSheetNo, 1, 0, 1, 0)

        If bResult Then
            ods2 = New DataSet
            bResult = ocExcelClass.FastImport(sFile2, ods2, iSheetNo, 1, 0, 1, 0)

            If bResult Then
                ' These are last indexes rather than counts, so an empty table gives -1 and no
                ' rows are compared.
                iSheet1RowCnt = ods1.Tables(0).Rows.Count - 1
                iSheet2RowCnt = ods2.Tables(0).Rows.Count - 1

                ' Get the smallest 
                If iSheet1RowCnt < iSheet2RowCnt Then
                    i = iSheet1RowCnt
                    iSheet1RowCnt = iSheet2RowCnt
                    iSheet2RowCnt = i
                    odsTemp = ods1
                    ods1 = ods2
                    ods2 = odsTemp
                    sFileTemp = sFileName1
                    sFileName1 = sFileName2
                    sFileName1 = sFileTemp
                End If

                iSheet1ColCnt = ods1.Tables(0).Columns.Count - 1
                iSheet2ColCnt = ods2.Tables(0).Columns.Count - 1

                For i = 0 To iSheet1RowCnt

                    ' Each row beyond the shorter sheet is logged as a single mismatch line
                    ' instead of one line per cell, so it names no column.
                    If i > iSheet2RowCnt Then
                        WriteLineIntoLogFile("Mismatch at Row " & (i + 1))
                        Continue For
                    End If

                    ' check for each column now
                    For j = 0 To Math.Max(iSheet1ColCnt, iSheet2ColCnt)

                        ' if the cols in excel less than 
                        If j > iSheet1ColCnt Or j > iSheet2ColCnt Then
                            WriteLineIntoLogFile("Mismatch at Row " & (i + 1) & " And Col " & (j + 1))
                            Continue For
                        End If

                        Try

                            ' Cells are compared by their text form. A DBNull cell converts to an
                            ' empty string, so it matches an empty cell.
                            If ods1.Tables(0).Rows(i).Item(j).ToString = ods2.Tables(0).Rows(i).Item(j).ToString Then
                            Else
                                WriteLineIntoLogFile("Mismatch at Row " & (i + 1) & " And Col " & (j + 1))
                            End If

                        Catch ex As Exception
                            WriteLineIntoLogFile("Mismatch at Row " & (i + 1) & " And Col " & (j + 1))
                        End Try

                    Next
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the line was written. When the log is closed, or PrintLine fails, it
    ''' returns False and the failure goes to HandleException.
    ''' </summary>
    Private Function WriteLineIntoLogFile(ByVal sMessage As String, Optional ByVal bCloseFile As Boolean = False) As Boolean

        WriteLineIntoLogFile = False
        Try
            If mbLogFileOpened Then
                PrintLine(miLogFileNum, sMessage)
                WriteLineIntoLogFile = True
            End If

        Catch ex As Exception
            mocException.HandleException(ex)

        Finally
        End Try
        Exit Function
    End Function

    Private Sub btnStartCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartCompare.Click

        ' A failed open shows msErrMessage only when OpenLogFile set it, as it does for a
        ' read-only log. An exception during the open leaves it empty, so no message box appears.
        mbLogFileOpened = Me.OpenLogFile
        If Not mbLogFileOpened Then
            If msErrMessage <> "" Then MsgBox(msErrMessage)
            Exit Sub
        End If
        Dim iSheetCounter As Integer = 1
        ' The loop runs once, for sheet 1.
        For iSheetCounter = 1 To 1
            CompareXLSheet(lblExcel1.Text, lblExcel2.Text, iSheetCounter)
        Next

        CloseLogFile()

    End Sub

    ''' <summary>
    ''' Builds the log path beside the application on the first call and refuses a read-only
    ''' existing log. It then opens the file for output and writes a header of dashes, the product
    ''' name, the start time and both selected paths.
    ''' </summary>
    Private Function OpenLogFile() As Boolean
        Dim sLogHeader As String = ""
        Dim sLogFileName As String
        Dim sMsg, sHORs, sCaption As String
        sCaption = ""
        OpenLogFile = True
        msErrMessage = ""
        sLogFileName = "Compare.log"

        Try


            If msLogFilePath = "" Then
                msLogFilePath = mocGlobalGen.GetFilename(Application.StartupPath, sLogFileName)
            End If
            If File.Exists(msLogFilePath) Then
                If (File.GetAttributes(msLogFilePath) And FileAttributes.ReadOnly) <> 0 Then
                    msErrMessage = "Please check attributes of the file : " & msLogFilePath
                    OpenLogFile = False
                End If
            End If

            If OpenLogFile Then
                ' FreeFile returns an unused file number, and later PrintLine and FileClose calls
                ' use that number.
                miLogFileNum = FreeFile()
                ' Output mode truncates any existing log. CloseLogFile resets mbLogHeaderWritten,
                ' so each run's log gets its header.
                FileOpen(miLogFileNum, msLogFilePath, OpenMode.Output)
                mbLogFileOpened = True
                If (Not mbLogHeaderWritten) Then
                    sHORs = StrDup(100, "-")
                    sMsg = Trim(Application.ProductName)
                    sMsg = sMsg & vbCrLf & "Start Date and Time : " & Now() & vbCrLf & "Excel File Name 1: " & lblExcel1.Text & " Excel File Name 2: " & lblExcel2.Text
                    sLogHeader = sLogHeader & sHORs & vbCrLf & sMsg & vbCrLf & sHORs
                    PrintLine(miLogFileNum, sLogHeader)
                    mbLogHeaderWritten = True
                End If
            End If


        Catch ex As Exception
            mocException.HandleException(ex)

        Finally
            ' The result is taken from mbLogFileOpened rather than from the value set earlier.
            ' This makes both the read-only case and an exception in FileOpen return False.
            OpenLogFile = mbLogFileOpened
        End Try

    End Function

    Private Sub CloseLogFile()

        ' Calling this when no log is open does nothing.
        If mbLogFileOpened Then
            FileClose(miLogFileNum)
            mbLogFileOpened = False
            mbLogHeaderWritten = False
        End If
    End Sub

    Public Sub ViewLogFile()
        Dim sEditorPath As String = ""
        Dim sWindowsFolder As String
        msErrMessage = ""
        Try
            If (msLogFilePath <> "") Then
                If (File.Exists(msLogFilePath)) Then
                    ' The Windows folder is taken as the parent of the system directory, and
                    ' Notepad is looked for there.
                    sWindowsFolder = Path.GetDirectoryName(Environment.SystemDirectory)
                    sEditorPath = mocGlobalGen.GetFilename(sWindowsFolder, "Notepad.exe")
                    If File.Exists(sEditorPath) Then
                        System.Diagnostics.Process.Start(sEditorPath, msLogFilePath)
                    Else
                        ' Problems are stored in msErrMessage, and this method does not display
                        ' them itself.
                        msErrMessage = sEditorPath & "file not found." & vbCrLf & "Cannot display file : " & msLogFilePath
                    End If
                Else
                    msErrMessage = msLogFilePath & " file not found."
                End If
            End If

        Catch ex As Exception
            mocException.HandleException(ex)

        Finally

        End Try
    End Sub

    Private Sub btnViewLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLogFile.Click
        Call ViewLogFile()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCose.Click
        Me.Close()
    End Sub

    Private Sub btnSelectExcelFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectExcelFile2.Click
        Dim sFilePath As String = ""

        ' The label text becomes the path that the compare button reads. It is cleared when the
        ' dialog step does not return a file.
        If OpenFileDialogAndValidate(sFilePath) Then
            lblExcel2.Text = sFilePath
        Else
            lblExcel2.Text = ""
        End If

    End Sub

    Private Sub btnSelectExcelFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectExcelFile1.Click
        Dim sFilePath As String = ""

        If OpenFileDialogAndValidate(sFilePath) Then
            lblExcel1.Text = sFilePath
        Else
            lblExcel1.Text = ""
        End If

    End Sub

End Class
