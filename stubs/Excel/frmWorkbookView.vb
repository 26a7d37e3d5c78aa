' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by CompareXLS (CCompareExcel.ShowComparionResult): the plain window a visible instance
' shows, one tab per sheet listing its cells as displayed.

Imports System.Windows.Forms

''' <summary>
''' Lists the cells of every sheet of the given workbooks, each sheet on its own tab, from A1 to
''' the end of its used range.
''' </summary>
Partial Friend Class frmWorkbookView
    Inherits Form

    Private WithEvents tabSheets As TabControl

    Friend Sub New(ByVal oWorkbooks As List(Of Workbook))
        Dim i As Integer
        tabSheets = New TabControl()
        tabSheets.Dock = DockStyle.Fill
        Me.Controls.Add(tabSheets)
        Me.Size = New System.Drawing.Size(800, 500)
        Me.Text = "Excel"

        For Each oWorkbook As Workbook In oWorkbooks
            Me.Text = "Excel - " & oWorkbook.FileName
            For i = 1 To oWorkbook.Sheets.Count
                tabSheets.TabPages.Add(SheetPage(CType(oWorkbook.Sheets(i), Worksheet)))
            Next
        Next
    End Sub

    ''' <summary>
    ''' A tab with a read-only grid: columns A, B, ... and numbered rows.
    ''' </summary>
    Private Function SheetPage(ByVal oSheet As Worksheet) As TabPage
        Dim oPage As New TabPage(oSheet.Name)
        Dim oGrid As New DataGridView()
        Dim oUsed As Range = oSheet.UsedRange
        Dim iRows As Integer = oUsed.Row + oUsed.Rows.Count - 1
        Dim iCols As Integer = oUsed.Column + oUsed.Columns.Count - 1
        Dim iRow As Integer
        Dim iCol As Integer

        oGrid.Dock = DockStyle.Fill
        oGrid.ReadOnly = True
        oGrid.AllowUserToAddRows = False
        oGrid.RowHeadersWidth = 60
        oGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        For iCol = 1 To iCols
            oGrid.Columns.Add("col" & iCol, ColumnLetters(iCol))
        Next
        For iRow = 1 To iRows
            Dim sValues(iCols - 1) As Object
            For iCol = 1 To iCols
                sValues(iCol - 1) = oSheet.Workbook.DisplayText(oSheet.GetCell(iRow, iCol))
            Next
            oGrid.Rows.Add(sValues)
            oGrid.Rows(iRow - 1).HeaderCell.Value = CStr(iRow)
        Next
        oPage.Controls.Add(oGrid)
        Return oPage
    End Function

    Private Shared Function ColumnLetters(ByVal iCol As Integer) As String
        Dim sLetters As String = ""
        Do While iCol > 0
            sLetters = ChrW(AscW("A"c) + (iCol - 1) Mod 26) & sLetters
            iCol = (iCol - 1) \ 26
        Loop
        Return sLetters
    End Function

End Class
