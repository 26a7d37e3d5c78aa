' Lets the user pick one Excel workbook and pair its sheets in a two-column combo-box grid so they
' can be compared. Load creates the helper objects, disables the compare button and builds the
' grid. Choosing a file gives the path to the CCompareExcel object, reads the workbook's sheet
' names into a DataTable, and only then enables comparing. The compare click hands that table back
' to the same CCompareExcel object, and closing the form drops the helpers. The file button and
' the KeyUp handler share mbDialogBoxOpened so that the key release which follows the file dialog
' does not close the form.
Option Explicit On
Option Strict On

Imports BradeVik

Public Class frmCompareSheetsinSingleXLS

#Region "Private Member variables"
    Dim moCompareXLSSettings As CompareXLSSettings
    Dim mocException As cException
    Dim msMsgboxCaption As String
    ''' <summary>
    ''' Set True just before the file dialog opens; the next KeyUp that does not close the form
    ''' clears it.
    ''' </summary>
    Dim mbDialogBoxOpened As Boolean = False


    ''' Grid related objects 
    Private Const miColIdx_CompareSheetName1 As Integer = 0
    Private Const miColIdx_CompareSheetName2 As Integer = 1
    ''' <summary>
    ''' Stays Nothing until a file has been chosen, which is why the compare button starts out
    ''' disabled.
    ''' </summary>
    Dim moDT_ExcelSheetNames As Data.DataTable


    Dim moCCompareExcel As CCompareExcel
#End Region
    ' Commonobject

#Region "Support Private object"
    ' Support mehtods and Private objects
    Private Sub InitCommonobject()
        moCompareXLSSettings = New CompareXLSSettings()
        moCCompareExcel = New CCompareExcel
        mocException = New cException
    End Sub
    Private Sub CloseCommonobject()
        moCompareXLSSettings = Nothing
        moCCompareExcel = Nothing
        mocException = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Enabled is written only when it would change, so repeated calls with the same value do
    ''' nothing.
    ''' </summary>
    Private Sub EnableCompareButton(ByVal bEnable As Boolean)
        If Not (bEnable = btnCompareExcelSheets.Enabled) Then
            btnCompareExcelSheets.Enabled = bEnable
        End If
    End Sub

    Private Sub LoadFormLang()
        Dim oToolTip As ToolTip

        msMsgboxCaption = Application.ProductName

        '' Btn Select Excel File
        grpSelectExcelFile.Text = "Select Excel File To Compare Sheets"
        lblExcelFile.Text = "Excel File"

        ' Objects Tooltip
        oToolTip = New System.Windows.Forms.ToolTip()
        oToolTip.SetToolTip(btnSelectExcelFile, "Select Excel File")
        oToolTip.SetToolTip(btnShowSetup, "Show Setup")
        oToolTip.SetToolTip(btnShowExcelReport, "Show Excel Report")
        oToolTip.SetToolTip(btnCompareExcelSheets, "Compare Excel Sheets")
        oToolTip.SetToolTip(btnClose, "Close")
    End Sub

#Region "Grid related"

    Private Sub InitGrid()
        ' Columns and rows are cleared first, so calling this again rebuilds the grid instead of
        ' adding more columns.
        dgCompareExcelSheets.Columns.Clear()
        dgCompareExcelSheets.Rows.Clear()

        Dim dgColumnStyle As DataGridViewColumn = New DataGridViewColumn()
        dgColumnStyle = New DataGridViewComboBoxColumn()
        ' Columns are added in this order so their positions match the index constants 0 and 1
        ' used below.
        dgCompareExcelSheets.Columns.Add(dgColumnStyle)

        dgColumnStyle = New DataGridViewComboBoxColumn()
        dgCompareExcelSheets.Columns.Add(dgColumnStyle)

        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName1).Width = 285
        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName1).Name = "CompareSheetName1"
        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName1).HeaderText = "Compare Sheet Name 1"
        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName1).SortMode = DataGridViewColumnSortMode.NotSortable
        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName1).Visible = True
        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName1).ReadOnly = False

        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName2).Width = 285
        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName2).Name = "CompareSheetName2"
        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName2).HeaderText = "Compare Sheet Name 2"
        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName2).SortMode = DataGridViewColumnSortMode.NotSortable
        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName2).Visible = True
        dgCompareExcelSheets.Columns(miColIdx_CompareSheetName2).ReadOnly = False

        dgCompareExcelSheets.SelectionMode = DataGridViewSelectionMode.CellSelect
        ' Leaves a blank row at the bottom where the user can start a new sheet pair.
        dgCompareExcelSheets.AllowUserToAddRows = True

        dgCompareExcelSheets.RowHeadersWidth = 25

    End Sub


    Private Sub FillGridCombo()
        Dim iIdx As Integer
        Dim cbCellCombo As DataGridViewComboBoxCell

        ' RowCount also counts the blank new-row entry while AllowUserToAddRows is True. Only the
        ' first column's combo cells get the two fixed items, and each call adds them again.
        For iIdx = 0 To dgCompareExcelSheets.RowCount - 1


            cbCellCombo = CType(dgCompareExcelSheets.Rows(iIdx).Cells(miColIdx_CompareSheetName1), DataGridViewComboBoxCell)
            cbCellCombo.Items.Add("Sheet1")
            cbCellCombo.Items.Add("Sheet2")

        Next


    End Sub

#End Region
#Region "Frm events"
    Private Sub frmCompareSheetsinSingleXLS_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' References are set to Nothing here, after Load created them in InitCommonobject.
        CloseCommonobject()
    End Sub

    Private Sub frmCompareSheetsinSingleXLS_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        'Allow the ESC key to exit this window, 
        'if the ESC key is pushed several time ( i.e. the press and hold the key down ), 
        'only allow one to take place
        If e.KeyValue = Keys.Escape And Not mbDialogBoxOpened Then
            Me.Close()
        Else
            mbDialogBoxOpened = False
        End If
    End Sub

    Private Sub frmCompareSheetsinSingleXLS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' For Setup Settings 
        InitCommonobject()
        EnableCompareButton(False)  ' Disable till File selected, 
        LoadFormLang()

        Call InitGrid()
    End Sub
#End Region

    Private Sub SetDefaults()
        moCCompareExcel.CompareSheetsWithinSingleExcel = True
    End Sub

    Private Sub btnSelectExcelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectExcelFile.Click
        Dim sFullPath As String = ""

        mbDialogBoxOpened = True

        ' Nothing changes unless the dialog-and-validate call returns True; if the user cancels,
        ' the previous file and button state stay as they were.
        If OpenFileDialogAndValidate(sFullPath) Then
            Me.lblExcelFile_Display.Text = sFullPath
            ' The path is read back from the label, so the label and the compare object always
            ' hold the same string.
            moCCompareExcel.FirstExcelFilePath = lblExcelFile_Display.Text
            moCCompareExcel.ExcelAddInMode = False
            ' The sheet names are kept in this DataTable until the compare button is clicked.
            moDT_ExcelSheetNames = moCCompareExcel.GetAllSheetsInExcel(1)
            EnableCompareButton(True)
        End If

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnCompareExcelSheets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompareExcelSheets.Click
        ' The table passed here comes from the most recent file selection, because the button only
        ' becomes enabled after one.
        moCCompareExcel.SheetNamesToCompare = moDT_ExcelSheetNames

    End Sub

    Private Sub btnShowSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowSetup.Click

    End Sub
End Class
