Imports System.Reflection
Imports NPOI.SS.UserModel
Imports CompareXLS

''' <summary>
''' All CompareXLS tests share the stored compare options and gbIsDemoVersion, so they run one
''' after another.
''' </summary>
<CollectionDefinition("CompareXLS")>
Public Class CompareXLSCollection
End Class

''' <summary>
''' Workbooks made for the tests, the report read back, stored options set, and message boxes
''' answered while a form runs.
''' </summary>
Friend Module mCompareTestKit

    ''' <summary>
    ''' Writes a workbook (.xls or .xlsx after the extension) whose sheets oFill makes.
    ''' </summary>
    Friend Function MakeWorkbook(ByVal sPath As String, ByVal oFill As Action(Of IWorkbook)) As String
        Dim oBook As IWorkbook
        If sPath.EndsWith(".xlsx") Then
            oBook = New NPOI.XSSF.UserModel.XSSFWorkbook()
        Else
            oBook = New NPOI.HSSF.UserModel.HSSFWorkbook()
        End If
        oFill(oBook)
        Using oStream As New FileStream(sPath, FileMode.Create)
            oBook.Write(oStream, False)
        End Using
        Return sPath
    End Function

    ''' <summary>
    ''' A sheet with the given rows of values, from A1.
    ''' </summary>
    Friend Function AddSheet(ByVal oBook As IWorkbook, ByVal sName As String, ByVal oRows As Object()()) As ISheet
        Dim oSheet As ISheet = oBook.CreateSheet(sName)
        Dim i, j As Integer
        For i = 0 To oRows.Length - 1
            Dim oRow As IRow = oSheet.CreateRow(i)
            For j = 0 To oRows(i).Length - 1
                If TypeOf oRows(i)(j) Is String Then
                    oRow.CreateCell(j).SetCellValue(CStr(oRows(i)(j)))
                ElseIf oRows(i)(j) IsNot Nothing Then
                    oRow.CreateCell(j).SetCellValue(CDbl(oRows(i)(j)))
                End If
            Next
        Next
        Return oSheet
    End Function

    Friend Function OpenWorkbook(ByVal sPath As String) As IWorkbook
        Using oStream As New MemoryStream(File.ReadAllBytes(sPath))
            Return WorkbookFactory.Create(oStream)
        End Using
    End Function

    ''' <summary>
    ''' The difference lines of every report sheet: rows from 7 on whose first cell is a serial
    ''' number, as "serial|row|col|first|second|remark".
    ''' </summary>
    Friend Function ReportLines(ByVal sFolder As String) As List(Of String)
        Dim oLines As New List(Of String)
        Dim oBook As IWorkbook = OpenWorkbook(Path.Combine(sFolder, "CompareResult.xls"))
        Dim oFormatter As New DataFormatter()
        Dim i, j As Integer
        For i = 0 To oBook.NumberOfSheets - 1
            Dim oSheet As ISheet = oBook.GetSheetAt(i)
            For Each oRow As IRow In SheetRows(oSheet)
                Dim sCells(5) As String
                For j = 0 To 5
                    sCells(j) = oFormatter.FormatCellValue(oRow.GetCell(j))
                Next
                If oRow.RowNum >= 6 AndAlso IsNumeric(sCells(0)) Then
                    oLines.Add(String.Join("|", sCells))
                End If
            Next
        Next
        Return oLines
    End Function

    Friend Function SheetRows(ByVal oSheet As ISheet) As List(Of IRow)
        Dim oRows As New List(Of IRow)
        Dim oEnum As IEnumerator = oSheet.GetRowEnumerator()
        Do While oEnum.MoveNext()
            oRows.Add(CType(oEnum.Current, IRow))
        Loop
        Return oRows
    End Function

    ''' <summary>
    ''' Stores the options: values only, row-wise, same sheet, report in sFolder, then oChange.
    ''' </summary>
    Friend Sub SetOptions(ByVal sFolder As String, Optional ByVal oChange As Action(Of CompareXLSSettings) = Nothing)
        Dim ocSett As New CompareXLSSettings
        With ocSett
            .CompareValues = True
            .CompareFormulas = False
            .CompareFonts = False
            .CompareDecimals = False
            .CompareAlignment = False
            .CompareComments = False
            .CompareRowWise = True
            .HighlightChanges = False
            .HideMatchingRowCol = False
            .ChangeColor = System.Drawing.Color.Yellow
            .ExcelReportFolder = sFolder
            .OutPutReportOn = eReportOutputOn.eReportPutSameSheet
        End With
        If oChange IsNot Nothing Then
            oChange(ocSett)
        End If
        ocSett.Save()
    End Sub

    ''' <summary>
    ''' Compares the pairs of sheets of two files as frmCompareMultipleXLS drives CCompareExcel.
    ''' </summary>
    Friend Function Compare(ByVal sFile1 As String, ByVal sFile2 As String, ByVal ParamArray sPairs As String()) As CCompareExcel
        Dim ocCompare As New CCompareExcel
        Dim oPairs As New DataTable
        Dim i As Integer
        oPairs.Columns.Add("SourceSheet", GetType(String))
        oPairs.Columns.Add("CompareSheetWith", GetType(String))
        For i = 0 To sPairs.Length - 1 Step 2
            oPairs.Rows.Add(sPairs(i), sPairs(i + 1))
        Next
        ocCompare.FirstExcelFilePath = sFile1
        ocCompare.SecondExcelFilePath = sFile2
        ocCompare.SheetNamesToCompare = oPairs
        Assert.True(ocCompare.StartComparing())
        Return ocCompare
    End Function

    ''' <summary>
    ''' Runs oAction while a timer answers every message box with eAnswer and activates the
    ''' progress form; returns the message texts.
    ''' </summary>
    Friend Function AnswerMessageBoxes(ByVal eAnswer As DialogResult, ByVal oAction As Action) As List(Of String)
        Dim oTexts As New List(Of String)
        Dim oActivated As New List(Of Form)
        Dim oTimer As New Timer()
        oTimer.Interval = 100
        AddHandler oTimer.Tick, _
            Sub()
                For Each oForm As Form In OpenForms()
                    ' Only this thread's forms: tests of other classes may show their own.
                    If oForm.InvokeRequired Then
                        Continue For
                    End If
                    If oForm.GetType().Name = "MessageBoxForm" AndAlso oForm.Visible Then
                        oTexts.Add(MessageText(oForm))
                        oForm.DialogResult = eAnswer
                    ElseIf TypeOf oForm Is frmShowProgress AndAlso oForm.Visible AndAlso Not oActivated.Contains(oForm) Then
                        ' Xvfb has no window manager to activate the progress form, which starts
                        ' the comparison on activation.
                        ' Raised after this tick, so the timer still answers the message boxes
                        ' the comparison shows.
                        oActivated.Add(oForm)
                        Dim oProgress As Form = oForm
                        oForm.BeginInvoke(New Action(Sub() GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oProgress, {EventArgs.Empty})))
                    End If
                Next
            End Sub
        oTimer.Start()
        Try
            oAction()
        Finally
            oTimer.Stop()
            oTimer.Dispose()
        End Try
        Return oTexts
    End Function

    ''' <summary>
    ''' The text of a message box that MsgBox shows (Mono's own message box form keeps it here).
    ''' </summary>
    Friend Function MessageText(ByVal oBox As Form) As String
        Return CStr(oBox.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oBox))
    End Function

    ''' <summary>
    ''' The forms open now, in a list that stays as it is while forms close.
    ''' </summary>
    Friend Function OpenForms() As List(Of Form)
        Dim oForms As New List(Of Form)
        For Each oForm As Form In Application.OpenForms
            oForms.Add(oForm)
        Next
        Return oForms
    End Function

    ''' <summary>
    ''' Shows the form modally and runs oDrive once it is on screen, then closes it if oDrive did
    ''' not; message boxes meanwhile get eAnswer. Returns the message texts.
    ''' </summary>
    Friend Function ShowAndDrive(ByVal oForm As Form, ByVal oDrive As Action, Optional ByVal eAnswer As DialogResult = DialogResult.OK) As List(Of String)
        Dim oError As Exception = Nothing
        Dim oMessages As List(Of String)
        AddHandler oForm.Shown, _
            Sub()
                Try
                    oDrive()
                Catch ex As Exception
                    oError = ex
                Finally
                    If Not oForm.IsDisposed AndAlso oForm.Visible Then
                        oForm.Close()
                    End If
                End Try
            End Sub
        oMessages = AnswerMessageBoxes(eAnswer, Sub() oForm.ShowDialog())
        If oError IsNot Nothing Then
            Throw New Exception(oError.Message, oError)
        End If
        Return oMessages
    End Function

End Module
