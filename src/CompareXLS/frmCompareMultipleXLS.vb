''' <summary>
''' Lets the user pick two different Excel workbooks, pair up their worksheets, and run a comparison
''' through a CCompareExcel instance. The file buttons fill the two path labels. Once both are set
''' and differ, the compare controls are enabled, and LoadSheets opens both workbooks through Excel
''' automation to fill the grid's two combo-box columns with sheet names. Start compare shows a
''' modal progress form whose start and stop events call back into StartCompareEvent and
''' StopCompareEvent, while status events from mobjCompare update that form. mfrmProgress is shared
''' by these handlers and is closed and set to Nothing when a run ends, fails or is stopped.
''' mbDialogOpen marks that a file dialog was used, so the next key-up does not close the form.
''' </summary>
Public Class frmCompareMultipleXLS

#Region " Structure and Member Variables of frmCompareMultipleXLS"

    ''' <summary>
    ''' Declared WithEvents so mobjCompare_HandleCompareStatus receives its status events; one
    ''' instance serves the form, so properties set for one run stay until the next run overwrites
    ''' them.
    ''' </summary>
    Dim WithEvents mobjCompare As New CCompareExcel
    Dim mfrmProgress As frmShowProgress
    Dim moCException As New BradeVik.cException
    ''' <summary>
    ''' Set before each file dialog and cleared by the next KeyUp on the form, so a key released
    ''' just after the dialog does not close this form.
    ''' </summary>
    Dim mbDialogOpen As Boolean
#End Region

#Region " Application Exit routine"

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


#End Region

#Region " Opening First Excel File for Comparision routine"

    Private Sub btnSelectExcelFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectExcelFile1.Click
        'Open first Excel file for comparision
        Dim sFName As String = ""

        mbDialogOpen = True

        ' On success the chosen path is checked against the other label so a workbook is never
        ' compared with itself; a cancelled pick or a duplicate path clears this side's label.
        If OpenFileDialogAndValidate(sFName) Then
            If lblExcel2.Text <> sFName Then
                lblExcel1.Text = sFName
                If Trim(lblExcel2.Text) <> "" Then
                    ' The compare controls are enabled only once both sides hold a path, and the
                    ' show-result button is disabled because any earlier result no longer matches
                    ' the chosen files.
                    cmdStartCompare.Enabled = True
                    grdSheets.Enabled = True
                    chkCompareAllSheets.Enabled = True
                    cmdShowCpmparison.Enabled = False
                End If
            Else
                MsgBox("Files to be compared should be different")
                Me.lblExcel1.Text = ""
            End If

        Else
            Me.lblExcel1.Text = ""
        End If

        ' In chosen-sheets mode the sheet lists reload after every pick; LoadSheets does nothing
        ' until both labels are filled, so the first pick only stores its path.
        If chkCompareAllSheets.Checked = False Then
            LoadSheets()
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the first button for the second workbook, with the same duplicate check against
    ''' lblExcel1 and the same enabling of the compare controls.
    ''' </summary>
    Private Sub btnSelectExcelFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectExcelFile2.Click
        'Open second Excel file for comparision
        Dim sFName As String = ""

        mbDialogOpen = True
        If OpenFileDialogAndValidate(sFName) Then
            If sFName <> lblExcel1.Text Then
                lblExcel2.Text = sFName

                If Trim(lblExcel1.Text) <> "" Then
                    cmdStartCompare.Enabled = True
                    grdSheets.Enabled = True
                    chkCompareAllSheets.Enabled = True
                    cmdShowCpmparison.Enabled = False
                End If
            Else
                MsgBox("Files to be compared should be different")
                Me.lblExcel2.Text = ""
            End If
        Else
            Me.lblExcel2.Text = ""
        End If

        If chkCompareAllSheets.Checked = False Then
            LoadSheets()
        End If

    End Sub
#End Region

#Region " Load all sheets on opening the excel at the first time"
    ''' <summary>
    ''' Returns True only when both files exist and both name lists were filled; otherwise it
    ''' returns False after a message box or the handled exception. Column 0 lists the first
    ''' workbook's sheets and column 1 the second's, in workbook order from the 1-based Sheets
    ''' index; for example, sheets Sheet1 and Data give column 0 the items "Sheet1" and "Data".
    ''' </summary>
    Private Function LoadSheets() As Boolean
        'Procedure to load all the sheets from the Excel's
        Dim oColtoAdd As New DataGridViewComboBoxColumn
        Dim i As Integer
        Dim objWorkBook As Excel.Workbook
        Dim objWorkSheet As Excel.Worksheet
        Dim objWorkXLS As Excel.Application = Nothing

        LoadSheets = False

        Try
            If lblExcel1.Text <> "" And lblExcel2.Text <> "" Then
                grdSheets.Enabled = True
                If System.IO.File.Exists(lblExcel1.Text) Then
                    If System.IO.File.Exists(lblExcel2.Text) Then
                        ' One Excel instance opens both workbooks; it is quit and released through
                        ' Marshal.ReleaseComObject so the COM reference is dropped once the names
                        ' are read.
                        objWorkXLS = New Excel.ApplicationClass
                        objWorkBook = objWorkXLS.Workbooks.Open(lblExcel1.Text)
                        ' The cast requires grid columns 0 and 1 to be combo-box columns; items
                        ' are cleared first so repeated loads do not duplicate sheet names.
                        oColtoAdd = CType(grdSheets.Columns(0), DataGridViewComboBoxColumn)
                        oColtoAdd.Items.Clear()
                        For i = 1 To objWorkBook.Sheets.Count
                            objWorkSheet = objWorkBook.Sheets(i)
                            oColtoAdd.Items.Add(objWorkSheet.Name.ToString())
                        Next i

                        oColtoAdd = CType(grdSheets.Columns(1), DataGridViewComboBoxColumn)
                        oColtoAdd.Items.Clear()
                        objWorkBook = objWorkXLS.Workbooks.Open(lblExcel2.Text)
                        For i = 1 To objWorkBook.Sheets.Count
                            objWorkSheet = objWorkBook.Sheets(i)
                            oColtoAdd.Items.Add(objWorkSheet.Name.ToString())
                        Next i

                        objWorkXLS.Quit()

                        objWorkSheet = Nothing
                        objWorkBook = Nothing
                        oColtoAdd = Nothing
                        Marshal.ReleaseComObject(objWorkXLS)
                        objWorkXLS = Nothing
                        LoadSheets = True
                    Else
                        MsgBox("Invalid second Excel file")
                    End If
                Else
                    MsgBox("Invalid first Excel file")
                End If
            End If
        Catch ex As Exception
            Me.moCException.HandleException(ex)
            ' An instance left open by the failure is quit and released as above.
            If objWorkXLS IsNot Nothing Then
                objWorkXLS.Quit()
                Marshal.ReleaseComObject(objWorkXLS)
            End If
        End Try

    End Function
#End Region

#Region " General routine to when user change the compare All sheet check box"

    Private Sub chkCompareAllSheets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCompareAllSheets.CheckedChanged
        'Check if user has only certain sheet from all the sheets then disable the datagridview,
        'otherwise enable datagridview
        If chkCompareAllSheets.Checked = True Then
            ' Checking the box discards every chosen pair; unchecking it reloads the name lists,
            ' so pairs must be picked again.
            Me.grdSheets.Rows.Clear()
            grdSheets.Enabled = False
        Else
            LoadSheets()
        End If
    End Sub

#End Region

#Region " Start comparing the sheets of the Excel's"

    ''' <summary>
    ''' Opening the progress form does not start the comparison by itself: it begins only when that
    ''' form raises StartCompareEvent. ShowDialog blocks until the form closes, and the stop and
    ''' status handlers run while this call waits.
    ''' </summary>
    Private Sub cmdStartCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartCompare.Click
        Try
            If chkCompareAllSheets.Checked = False Then
                ' In chosen-sheets mode at least one pair must exist before the progress form is
                ' shown. The new-row placeholder is always last, so a first row that is the
                ' placeholder means no pair.
                If grdSheets.RowCount = 0 OrElse grdSheets.Rows(0).IsNewRow Then
                    MsgBox("To compare select at least select 1 sheet from each excel ")
                    Exit Sub
                End If
            End If
            ' Pending window messages are processed before the modal progress form appears.
            Application.DoEvents()
            mfrmProgress = New frmShowProgress
            ' The handlers are attached to each new progress form, because every click creates a
            ' fresh instance.
            AddHandler mfrmProgress.StopCompareEvent, AddressOf StopCompareEvent
            AddHandler mfrmProgress.StartCompareEvent, AddressOf StartCompareEvent
            mfrmProgress.ShowDialog()
        Catch ex As Exception
            moCException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region " Set the status of message in showProgress form and handle stop event"
    Private Sub mobjCompare_HandleCompareStatus(ByVal sMsg As String, ByVal iMaxRows As Integer, ByVal iMaxCols As Integer) Handles mobjCompare.HandleCompareStatus
        Try
            ' A positive row count means a sheet pair with known size is being compared, so
            ' stopping is allowed; for example, iMaxRows 120 and iMaxCols 8 show "Max Rows to
            ' compare 120 Max columns to compare 8". Otherwise the size text is blanked and Stop
            ' is disabled.
            If iMaxRows > 0 Then
                mfrmProgress.MessageForRowsAndCols = "Max Rows to compare " & iMaxRows & " Max columns to compare " & iMaxCols
                mfrmProgress.btnStop.Enabled = True
            Else
                mfrmProgress.MessageForRowsAndCols = ""
                mfrmProgress.btnStop.Enabled = False
            End If

            mfrmProgress.Message = sMsg
            ' Refresh repaints the progress form at once so each message is visible while the
            ' comparison continues.
            mfrmProgress.Refresh()
        Catch ex As Exception
            moCException.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Asks mobjCompare to stop, then closes and clears the progress form, so the Nothing checks in
    ''' StartCompareEvent skip closing it a second time.
    ''' </summary>
    Private Sub StopCompareEvent()
        Try
            mobjCompare.StopComparing()
            mfrmProgress.Close()
            mfrmProgress = Nothing
        Catch ex As Exception
            moCException.HandleException(ex)
        End Try

    End Sub
#End Region

#Region " Start comparing Excels"
    ''' <summary>
    ''' Builds a table of sheet pairs with the columns SourceSheet and CompareSheetWith, sets
    ''' mobjCompare to two-file mode with both paths, passes the table and starts the run. Every
    ''' property must be set before StartComparing is called.
    ''' </summary>
    Private Sub StartCompareEvent()

        'Procedure - To accept the list of sheet names, which need to compare
        'This data table contains in memory list of sheet names as selected by user in grid view
        Dim oDTSelectedSheet As New DataTable
        Dim oDTExcel1 As New DataTable
        Dim oDTExcel2 As New DataTable
        Dim iIndex As Integer
        Dim oDatarow As DataRow

        Dim oColtoAdd As New DataGridViewComboBoxColumn
        Dim oGridRow As DataGridViewRow

        Try
            oDTSelectedSheet.Columns.Add("SourceSheet", Type.GetType("System.String"), "")
            oDTSelectedSheet.Columns.Add("CompareSheetWith", Type.GetType("System.String"), "")
            mobjCompare.ExcelAddInMode = False
            mobjCompare.CompareSheetsWithinSingleExcel = False
            mobjCompare.FirstExcelFilePath = Me.lblExcel1.Text
            mobjCompare.SecondExcelFilePath = Me.lblExcel2.Text

            If Me.chkCompareAllSheets.Checked = True Then
                mobjCompare.CompareAllSheets = True
                ' Arguments 1 and 2 select the first or second file; the first column of each
                ' returned row is read as a sheet name.
                oDTExcel1 = mobjCompare.GetAllSheetsInExcel(1)
                oDTExcel2 = mobjCompare.GetAllSheetsInExcel(2)
                ' All-sheets mode pairs sheets by position, so differing sheet counts stop the run
                ' here: the progress form is closed and nothing is compared.
                If oDTExcel1.Rows.Count <> oDTExcel2.Rows.Count Then
                    MsgBox("Number of sheets in selected xls files is not same. Cannot continue. You may choose individual sheets to compare")
                    If mfrmProgress IsNot Nothing Then
                        mfrmProgress.Close()
                    End If
                    mfrmProgress = Nothing
                    Exit Sub
                End If

                For iIndex = 0 To oDTExcel1.Rows.Count - 1
                    oDatarow = oDTSelectedSheet.NewRow
                    oDatarow.Item(0) = oDTExcel1.Rows(iIndex)(0).ToString()
                    oDTSelectedSheet.Rows.Add(oDatarow)
                Next

                ' Fills CompareSheetWith on the rows the first loop created, by position; sheets A
                ' and B in file 1 with X and Y in file 2 give the pairs A–X and B–Y.
                For iIndex = 0 To oDTExcel2.Rows.Count - 1
                    If iIndex >= oDTSelectedSheet.Rows.Count Then 'If total no. of sheets in second XLS is greater
                        oDatarow = oDTSelectedSheet.NewRow
                        oDatarow.Item(1) = oDTExcel2.Rows(iIndex)(0).ToString()
                        oDTSelectedSheet.Rows.Add(oDatarow)
                    Else
                        oDatarow = oDTSelectedSheet.Rows(iIndex)
                        oDatarow.Item(1) = oDTExcel2.Rows(iIndex)(0).ToString()
                    End If
                Next

            Else
                mobjCompare.CompareAllSheets = False
                ' Rows are read in grid order, and the loop ends at the new-row placeholder. Row
                ' validation requires both cells of a committed row to hold a sheet name.
                For Each oGridRow In Me.grdSheets.Rows
                    If oGridRow.IsNewRow Then
                        Exit For
                    End If
                    oDatarow = oDTSelectedSheet.NewRow
                    oColtoAdd = CType(grdSheets.Columns(0), DataGridViewComboBoxColumn)
                    oDatarow.Item(0) = oGridRow.Cells(0).Value.ToString()
                    oColtoAdd = CType(grdSheets.Columns(1), DataGridViewComboBoxColumn)
                    oDatarow.Item(1) = oGridRow.Cells(1).Value.ToString()
                    oDTSelectedSheet.Rows.Add(oDatarow)
                Next

            End If

            mobjCompare.SheetNamesToCompare = oDTSelectedSheet

            mobjCompare.StartComparing()
            ' The success message appears only when CompareResult is True, but the show-result
            ' button is enabled once StartComparing returns either way.
            If mobjCompare.CompareResult = True Then
                System.Windows.Forms.MessageBox.Show("Comparision process is completed successfully.", "Compare XLS")
            End If
            Me.cmdShowCpmparison.Enabled = True

            If mfrmProgress IsNot Nothing Then
                mfrmProgress.Close()
            End If
            mfrmProgress = Nothing

        Catch ex As Exception
            Me.moCException.HandleException(ex)
            ' A failed run closes and clears the progress form as well, which ends the ShowDialog
            ' call in cmdStartCompare_Click.
            If mfrmProgress IsNot Nothing Then
                mfrmProgress.Close()
            End If
            mfrmProgress = Nothing
        End Try
    End Sub
#End Region

#Region " Remove selected data row from sheet grid view"

    Private Sub grdSheets_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdSheets.CellContentClick

    End Sub

    ''' <summary>
    ''' Asks for confirmation before a pair is removed; answering No cancels the deletion, and the
    ''' placeholder row skips the prompt.
    ''' </summary>
    Private Sub grdSheets_UserDeletingRow(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles grdSheets.UserDeletingRow

        If e.Row.IsNewRow = False Then
            Dim result As DialogResult = _
                MessageBox.Show( _
                    "Are you sure you want to delete this row?", _
                    "Delete row?", _
                    MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Question, _
                    MessageBoxDefaultButton.Button2 _
                )

            If result = Windows.Forms.DialogResult.No Then
                e.Cancel = True
            End If
        End If

    End Sub

#End Region

    Private Sub grdSheets_RowValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdSheets.RowValidating

        ' Each cell must hold a sheet name. Cancelling keeps the user on the row until both are
        ' chosen. The untouched new-row placeholder is not a pair, so it is not checked.
        If grdSheets.Rows(e.RowIndex).IsNewRow Then Exit Sub
        With grdSheets.Rows(e.RowIndex)
            'First Excel non empty check
            If .Cells(0).Value Is Nothing Then
                MsgBox("Sheet specified for first excel cannot be blank")
                e.Cancel = True
            End If

            'Second Excel non empty check
            If .Cells(1).Value Is Nothing Then
                MsgBox("Sheet specified for second excel cannot be blank")
                e.Cancel = True
            End If
        End With

    End Sub
#Region "Check for the ESC key"

    Private Sub frmCompareMultipleXLS_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Escape closes the form only when no file dialog was just used. Any other key-up,
        ' including the first one after a dialog, clears the flag instead.
        If e.KeyCode = Keys.Escape And mbDialogOpen = False Then
            Me.Close()
        Else
            mbDialogOpen = False
        End If
    End Sub

#End Region

#Region " Set Default settings on Load"

    ''' <summary>
    ''' Starts with both path labels empty and the compare controls, the checkbox and the
    ''' show-result button disabled; a successful pair of file picks enables them again.
    ''' </summary>
    Private Sub frmCompareMultipleXLS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmdStartCompare.Enabled = False
        Me.grdSheets.Enabled = False

        SetToolTipForAllControls()
        Me.Icon = frmMain.Icon

        SetDefaultSettings(False)
    End Sub

    Private Sub SetToolTipForAllControls()
        oToolTip.SetToolTip(cmdClose, "Close")
        oToolTip.SetToolTip(cmdStartCompare, "Start compare")
        oToolTip.SetToolTip(btnSelectExcelFile1, "Select excel")
        oToolTip.SetToolTip(btnSelectExcelFile2, "Select excel")
        oToolTip.SetToolTip(cmdShowCpmparison, "Show Comparison Result")
    End Sub

    ''' <summary>
    ''' bFlag sets only the checkbox and the show-result button; the start button and the grid are
    ''' always disabled, and both paths and all grid rows are cleared.
    ''' </summary>
    Private Sub SetDefaultSettings(ByVal bFlag As Boolean)

        Try
            Me.lblExcel1.Text = ""
            Me.lblExcel2.Text = ""
            chkCompareAllSheets.Enabled = bFlag
            cmdStartCompare.Enabled = False
            grdSheets.Enabled = False
            cmdShowCpmparison.Enabled = bFlag
            grdSheets.Rows.Clear()

        Catch ex As Exception
            Me.moCException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region " Show Comparison result"

    Private Sub cmdShowCpmparison_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowCpmparison.Click
        Try
            ' Shows the result of mobjCompare's last run; the button is enabled only after
            ' StartCompareEvent has finished a run.
            mobjCompare.ShowComparionResult()
        Catch ex As Exception
            Me.moCException.HandleException(ex)
        End Try

    End Sub

    Private Sub cmdLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLog.Click
    End Sub

#End Region


End Class
