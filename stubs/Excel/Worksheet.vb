' Stand-in for Microsoft Excel's object model (Excel is a host program and there is no COM here),
' used by CompareXLS (CCompareExcel, frmCompareMultipleXLS): one sheet of a workbook held by NPOI.
' Rows and columns are numbered from 1 here, from 0 in NPOI.

''' <summary>
''' One worksheet. Its ranges read and change the NPOI cells directly.
''' </summary>
Partial Public Class Worksheet

    Private moWorkbook As Workbook
    Private moSheet As ISheet

    Friend Sub New(ByVal oWorkbook As Workbook, ByVal oSheet As ISheet)
        moWorkbook = oWorkbook
        moSheet = oSheet
    End Sub

    Friend ReadOnly Property Workbook() As Workbook
        Get
            Return moWorkbook
        End Get
    End Property

    Friend ReadOnly Property Sheet() As ISheet
        Get
            Return moSheet
        End Get
    End Property

    Friend ReadOnly Property MaxRows() As Integer
        Get
            Return moWorkbook.Book.SpreadsheetVersion.MaxRows
        End Get
    End Property

    Friend ReadOnly Property MaxColumns() As Integer
        Get
            Return moWorkbook.Book.SpreadsheetVersion.MaxColumns
        End Get
    End Property

    Public Property Name() As String
        Get
            Return moSheet.SheetName
        End Get
        Set(ByVal value As String)
            Rename(value)
        End Set
    End Property

    ''' <summary>
    ''' From the first to the last row and column holding a cell (a value or a format). A sheet
    ''' without cells gives a range of no rows and no columns.
    ''' </summary>
    Public ReadOnly Property UsedRange() As Range
        Get
            Dim iRow1 As Integer = Integer.MaxValue
            Dim iCol1 As Integer = Integer.MaxValue
            Dim iRow2 As Integer = 0
            Dim iCol2 As Integer = 0
            Dim oEnum As IEnumerator = moSheet.GetRowEnumerator()
            Do While oEnum.MoveNext()
                Dim oRow As IRow = CType(oEnum.Current, IRow)
                If oRow.LastCellNum > 0 Then
                    iRow1 = Math.Min(iRow1, oRow.RowNum + 1)
                    iRow2 = Math.Max(iRow2, oRow.RowNum + 1)
                    iCol1 = Math.Min(iCol1, oRow.FirstCellNum + 1)
                    iCol2 = Math.Max(iCol2, CInt(oRow.LastCellNum))
                End If
            Loop
            If iRow2 = 0 Then
                Return New Range(Me, 1, 1, 0, 0, Excel.Range.RangeKind.Cells)
            End If
            Return New Range(Me, iRow1, iCol1, iRow2, iCol2, Excel.Range.RangeKind.Cells)
        End Get
    End Property

    Public ReadOnly Property Cells() As Range
        Get
            Return New Range(Me, 1, 1, MaxRows, MaxColumns, Excel.Range.RangeKind.Cells)
        End Get
    End Property

    Public ReadOnly Property Rows() As Range
        Get
            Return New Range(Me, 1, 1, MaxRows, MaxColumns, Excel.Range.RangeKind.Rows)
        End Get
    End Property

    Public ReadOnly Property Columns() As Range
        Get
            Return New Range(Me, 1, 1, MaxRows, MaxColumns, Excel.Range.RangeKind.Columns)
        End Get
    End Property

    ''' <summary>
    ''' Removes the sheet from its workbook.
    ''' </summary>
    Public Sub Delete()
        moWorkbook.Book.RemoveSheetAt(moWorkbook.Book.GetSheetIndex(moSheet))
    End Sub

    ''' <summary>
    ''' The cell at a 1-based row and column, or Nothing where the sheet has none.
    ''' </summary>
    Friend Function GetCell(ByVal iRow As Integer, ByVal iCol As Integer) As ICell
        Dim oRow As IRow = moSheet.GetRow(iRow - 1)
        If oRow Is Nothing Then
            Return Nothing
        End If
        Return oRow.GetCell(iCol - 1)
    End Function

    Friend Function GetOrCreateCell(ByVal iRow As Integer, ByVal iCol As Integer) As ICell
        Dim oRow As IRow = GetOrCreateRow(iRow)
        Dim oCell As ICell = oRow.GetCell(iCol - 1)
        If oCell Is Nothing Then
            oCell = oRow.CreateCell(iCol - 1)
        End If
        Return oCell
    End Function

    Friend Function GetOrCreateRow(ByVal iRow As Integer) As IRow
        Dim oRow As IRow = moSheet.GetRow(iRow - 1)
        If oRow Is Nothing Then
            oRow = moSheet.CreateRow(iRow - 1)
        End If
        Return oRow
    End Function

    ''' <summary>
    ''' The cells the sheet holds inside the range, row by row. A range of few rows looks its rows
    ''' up; one of many (whole columns) walks the rows the sheet holds.
    ''' </summary>
    Friend Function CellsIn(ByVal oRange As Range) As List(Of ICell)
        Dim oCells As New List(Of ICell)
        Dim oRows As New List(Of IRow)
        Dim iRow As Integer
        If oRange.LastRow - oRange.Row + 1 <= moSheet.PhysicalNumberOfRows Then
            For iRow = oRange.Row To oRange.LastRow
                If moSheet.GetRow(iRow - 1) IsNot Nothing Then
                    oRows.Add(moSheet.GetRow(iRow - 1))
                End If
            Next
        Else
            Dim oEnum As IEnumerator = moSheet.GetRowEnumerator()
            Do While oEnum.MoveNext()
                Dim oRow As IRow = CType(oEnum.Current, IRow)
                If oRow.RowNum + 1 >= oRange.Row AndAlso oRow.RowNum + 1 <= oRange.LastRow Then
                    oRows.Add(oRow)
                End If
            Loop
        End If
        For Each oRow As IRow In oRows
            For Each oCell As ICell In oRow.Cells
                If oCell.ColumnIndex + 1 >= oRange.Column AndAlso oCell.ColumnIndex + 1 <= oRange.LastColumn Then
                    oCells.Add(oCell)
                End If
            Next
        Next
        Return oCells
    End Function

End Class
