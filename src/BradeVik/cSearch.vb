Imports system.Data 
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

''' <summary>
''' Finds rows of the first table of SourceDataSet that match a search string and selects the
''' matching grid rows one at a time, in grid order. Set SourceForm, SourceDataSet, SourceGrid,
''' SourceSortedColumn and SourceSortedColumnIndex before searching.
''' </summary>
Public Class cSearch

    Private mbNext As Boolean
    Private moDataTable As DataTable
    Private moDataRowFound() As DataRow
    Private msFilterExpression As String
    Private moSourceForm As Form
    Private moSourceDataSet As DataSet
    Private msSourceSortedColumn As String
    Private miSourceSortedColumnIndex As Integer
    Private moSourceGrid As DataGridView
    Private mbSearchFound As Boolean
    Private miGridLastRowIndex As Integer
    Private miDataRowLastRowIndex As Integer
    Private moException As New cException


    Public WriteOnly Property SourceForm() As Form
        Set(ByVal Value As Form)
            moSourceForm = Value
        End Set
    End Property

    Public WriteOnly Property SourceDataSet() As DataSet
        Set(ByVal Value As DataSet)
            moSourceDataSet = Value
        End Set
    End Property

    Public WriteOnly Property SourceSortedColumn() As String
        Set(ByVal Value As String)
            msSourceSortedColumn = Value
        End Set
    End Property

    Public WriteOnly Property SourceSortedColumnIndex() As Integer
        Set(ByVal Value As Integer)
            miSourceSortedColumnIndex = Value
        End Set
    End Property

    Public WriteOnly Property SourceGrid() As DataGridView
        Set(ByVal Value As DataGridView)
            moSourceGrid = Value
        End Set
    End Property

    Public ReadOnly Property SearchNext() As Boolean
        Get
            Return mbNext
        End Get
    End Property

    Public ReadOnly Property SearchFound() As Boolean
        Get
            Return mbSearchFound
        End Get
    End Property
    ''' <summary>
    ''' Starts a new search. It resets the hit counters, builds the filter from the column type, and
    ''' selects the first grid row whose sorted-column value equals that of any matched row.
    ''' GetNextRow relies on the state left here.
    ''' </summary>
    Public Sub GetFirstRow(ByVal sSearchString As String)

        Dim loDataView As DataRowView
        ' Grid row positions come from this currency manager. Its Count and the DefaultView order
        ' are what the loops below walk through.
        Dim loBindingManagerBase As System.Windows.Forms.CurrencyManager = CType(moSourceForm.BindingContext(moSourceGrid.DataSource), System.Windows.Forms.CurrencyManager)
        Dim liCounter As Int32
        Dim liDataRowLoopCounter As Int32
        Dim liGridLoopCounter As Int32
        Dim lbFound As Boolean

        Try
            liDataRowLoopCounter = 0
            liGridLoopCounter = 0
            miDataRowLastRowIndex = 0   'Initialize to 0.
            miGridLastRowIndex = 0      'Initialize to 0.
            mbNext = True
            lbFound = False
            mbSearchFound = False

            ' Refreshing first makes Count reflect the current rows before they are walked.
            loBindingManagerBase.Refresh()

            'Deselect grid current row.
            If moSourceGrid.CurrentRow IsNot Nothing Then moSourceGrid.CurrentRow.Selected = False

            moDataRowFound = Nothing

            moDataTable = moSourceDataSet.Tables(0)

            'Send the datatype of the column expected to be sorted on. 
            'Setting the search criteria needs to differ according to datatype of the column.
            For liCounter = 0 To moDataTable.Columns.Count - 1
                If liCounter = miSourceSortedColumnIndex Then
                    SelectDataType(sSearchString, moDataTable.Columns(liCounter).DataType.Name)
                    Exit For
                End If
            Next

            If msFilterExpression <> "" Then
                moDataRowFound = moDataTable.Select(msFilterExpression)

                If moDataRowFound.Length <> 0 Then

                    'First match the datatable row with the grid row. If matches then search the row on which the cursor is currently positioned.
                    loDataView = moSourceDataSet.Tables(0).DefaultView(loBindingManagerBase.Position)

                    ' Rows are matched by comparing the text of the sorted column. A grid row
                    ' whose value equals a matched row's value counts as a hit, even if it is a
                    ' different row.
                    For liGridLoopCounter = 0 To loBindingManagerBase.Count - 1
                        For liDataRowLoopCounter = 0 To moDataRowFound.GetUpperBound(0)
                            loDataView = moSourceDataSet.Tables(0).DefaultView(liGridLoopCounter)
                            If loDataView.Item(miSourceSortedColumnIndex).ToString() = moDataRowFound(liDataRowLoopCounter).Item(miSourceSortedColumnIndex).ToString() Then
                                moSourceGrid.Refresh()
                                moSourceGrid.CurrentCell = moSourceGrid.Rows(liGridLoopCounter).Cells(msSourceSortedColumn)
                                moSourceGrid.Rows(liGridLoopCounter).Selected = True
                                mbSearchFound = True
                                cGridNavigate.SelectedRowIndex = liGridLoopCounter
                                cGridNavigate.Search = True
                                'Store the row number of the grid so that next records can be searched from the next row.
                                'Store the row number of the datatable so that the next rows can be searched till they match with the search criteria i.e. filter expression.
                                miGridLastRowIndex = liGridLoopCounter + 1
                                ' Counts the hits shown so far. With 3 matched rows, SearchNext
                                ' turns False after the third hit.
                                miDataRowLastRowIndex = miDataRowLastRowIndex + 1
                                If miDataRowLastRowIndex = moDataRowFound.Length Then
                                    'Last record found.
                                    mbNext = False
                                End If
                                lbFound = True
                                Exit For
                            End If
                        Next

                        If lbFound Then
                            Exit For
                        End If

                    Next
                Else
                    'Record not found.
                    mbNext = False
                    mbSearchFound = False
                End If
            Else
                'Nothing to search for.
                mbNext = False
            End If

        Catch oException As Exception
            moException.HandleException(oException)
        End Try

    End Sub

    ''' <summary>
    ''' Builds msFilterExpression in DataTable.Select syntax from the column type. An empty search
    ''' string, text that is no number for a number column, an unparsable date or any other type
    ''' (Decimal, Boolean, ...) leaves it as "". Numbers go in unquoted. A date is read in the
    ''' current culture, as IsDate reads it, and written in the invariant form Select reads. Strings
    ''' become a substring match: searching O'Neil on column Name gives [Name] Like '%O''Neil%'.
    ''' </summary>
    Private Sub SelectDataType(ByVal sSearchString As String, ByVal sDataType As String)

        Try
            msFilterExpression = ""
            If sSearchString <> "" Then
                Select Case (sDataType)
                    Case "Int16", "Int32", "Int64", "Single", "Double"
                        If IsNumeric(sSearchString) Then
                            msFilterExpression = "[" & msSourceSortedColumn & "] = " & sSearchString & ""
                        End If
                    Case "String"
                        ' Doubling single quotes keeps an apostrophe from ending the literal.
                        msFilterExpression = "[" & msSourceSortedColumn & "] Like '%" & Replace(sSearchString, "'", "''") & "%'"
                    Case "DateTime"
                        If IsDate(sSearchString) Then
                            msFilterExpression = "[" & msSourceSortedColumn & "] = #" & CDate(sSearchString).ToString(Globalization.CultureInfo.InvariantCulture) & "#"
                        End If
                End Select

            End If

        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

    ''' <summary>
    ''' Continues from the grid row after the last hit, so GetFirstRow must run first. Rows above
    ''' the last hit are not revisited. If no later row matches, nothing is selected and SearchNext
    ''' is left as it was.
    ''' </summary>
    Public Sub GetNextRow()

        Dim loDataView As DataRowView
        Dim loBindingManagerBase As System.Windows.Forms.CurrencyManager = CType(moSourceForm.BindingContext(moSourceGrid.DataSource), System.Windows.Forms.CurrencyManager)
        Dim liGridLoopCounter As Int32
        Dim liDataRowLoopCounter As Int32
        Dim lbFound As Boolean

        Try
            lbFound = False

            ' miGridLastRowIndex holds one past the last hit, so the previously selected row is at
            ' miGridLastRowIndex - 1.
            If miGridLastRowIndex <> 0 Then 'A row was found before, so deselect that row.
                'When search/Find next is pressed first deselect the previously selected row. 
                'i.e. Selected deslect last selected row. When the current selected row is disselected then search for other records.
                moSourceGrid.Rows(miGridLastRowIndex - 1).Selected = False
            Else
                moSourceGrid.Rows(miGridLastRowIndex).Selected = False
            End If

            If moDataRowFound.Length <> 0 Then

                'Search the row from the next row to the maximum number of rows of the grid.
                loDataView = moSourceDataSet.Tables(0).DefaultView(loBindingManagerBase.Position)

                For liGridLoopCounter = miGridLastRowIndex To loBindingManagerBase.Count - 1
                    For liDataRowLoopCounter = 0 To moDataRowFound.GetUpperBound(0)
                        loDataView = moSourceDataSet.Tables(0).DefaultView(liGridLoopCounter)
                        If loDataView.Item(miSourceSortedColumnIndex).ToString() = moDataRowFound(liDataRowLoopCounter).Item(miSourceSortedColumnIndex).ToString() Then
                            moSourceGrid.Refresh()
                            moSourceGrid.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                            moSourceGrid.CurrentCell = moSourceGrid.Rows(liGridLoopCounter).Cells(msSourceSortedColumn)
                            moSourceGrid.Rows(liGridLoopCounter).Selected = True
                            cGridNavigate.SelectedRowIndex = liGridLoopCounter
                            cGridNavigate.Search = True
                            'Store the row number of the grid so that next records can be searched from the next row.
                            'Store the row number of the datatable so that the next rows can be searched till they match with the search criteria i.e. filter expression.
                            miGridLastRowIndex = liGridLoopCounter + 1
                            miDataRowLastRowIndex = miDataRowLastRowIndex + 1
                            If miDataRowLastRowIndex = moDataRowFound.Length Then
                                'Last record found.
                                mbNext = False
                            End If
                            lbFound = True
                            Exit For
                        End If
                    Next

                    If lbFound Then
                        ' Leaving after the first hit makes each call advance by exactly one
                        ' match.
                        Exit Sub
                    End If

                Next
            Else
                'Record does not exist.
                mbNext = False
            End If
        Catch oException As Exception
            moException.HandleException(oException)
        End Try
    End Sub

End Class
