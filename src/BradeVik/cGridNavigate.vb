' Moves the current cell and row selection of a DataGridView to its first, previous, next or last
' row, always landing on column 0. MovePrevious and MoveNext step one row from a starting row. A
' caller can set SelectedRowIndex and Search so that the next of those two calls starts from a
' saved row instead of the current cell. Every move catches its exceptions and passes them to this
' instance's cException.
Imports System.Windows.Forms

Public Class cGridNavigate
    Dim moException As New cException

    ''' <summary>
    ''' Shared by all instances and read only while Search is True, as the row a step should start
    ''' from.
    ''' </summary>
    Private Shared moSelectedRowIndex As Integer
    Friend Shared Property SelectedRowIndex() As Integer
        Get
            Return moSelectedRowIndex
        End Get
        Set(ByVal Value As Integer)
            moSelectedRowIndex = Value
        End Set
    End Property

    Private Shared mbSearch As Boolean
    ''' <summary>
    ''' One-shot flag: the next MovePrevious or MoveNext call reads it and resets it to False, so
    ''' later steps start from the current cell again.
    ''' </summary>
    Friend Shared Property Search() As Boolean
        Get
            Return mbSearch
        End Get
        Set(ByVal Value As Boolean)
            mbSearch = Value
        End Set
    End Property

#Region "Move First"
    Public Sub MoveFirst(ByVal grd As DataGridView)
        Try
            With grd
                If .Rows.Count > 0 Then
                    Dim lRowIndex As Integer = 0

                    ' Unlike the single-row steps, the first and last moves set the scroll
                    ' position explicitly before moving the current cell.
                    .FirstDisplayedScrollingRowIndex = .Rows(lRowIndex).Index
                    .Refresh()
                    .CurrentCell = .Rows(lRowIndex).Cells(0)

                    .Rows(lRowIndex).Selected = True
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Move Previous"
    Public Sub MovePrevious(ByVal grd As DataGridView)
        Try
            With grd
                If .Rows.Count > 0 Then
                    Dim lPreviousRowIndex As Integer

                    If mbSearch Then
                        ' The saved row wins only when it differs from the current cell. For
                        ' example, with a saved row of 5 and the current cell on row 2,
                        ' MovePrevious lands on row 4.
                        If moSelectedRowIndex <> .CurrentCell.RowIndex Then
                            lPreviousRowIndex = moSelectedRowIndex
                        Else
                            lPreviousRowIndex = .CurrentCell.RowIndex
                        End If
                        mbSearch = False
                    Else
                        lPreviousRowIndex = .CurrentCell.RowIndex
                    End If

                    lPreviousRowIndex -= 1

                    ' From row 0 the result is -1, so the selection stays put and does not wrap to
                    ' the end.
                    If lPreviousRowIndex <> -1 Then
                        .Refresh()
                        .CurrentCell = .Rows(lPreviousRowIndex).Cells(0)
                        .Rows(lPreviousRowIndex).Selected = True
                    End If
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Move Next"
    Public Sub MoveNext(ByVal grd As DataGridView)
        Try
            With grd
                ' Needs at least two rows, so a single-row grid is left unchanged.
                If .Rows.Count > 1 Then
                    Dim lNextRowIndex As Integer

                    If mbSearch Then
                        If moSelectedRowIndex <> .CurrentCell.RowIndex Then
                            lNextRowIndex = moSelectedRowIndex
                        Else
                            lNextRowIndex = .CurrentCell.RowIndex
                        End If
                        mbSearch = False
                    Else
                        lNextRowIndex = .CurrentCell.RowIndex
                    End If

                    lNextRowIndex += 1

                    ' From the last row the result is past the end, so the selection stays where it is.
                    If lNextRowIndex <> .Rows.Count Then
                        .Refresh()
                        .CurrentCell = .Rows(lNextRowIndex).Cells(0)
                        .Rows(lNextRowIndex).Selected = True
                    End If
                End If

            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Move Last"
    Public Sub MoveLast(ByVal grd As DataGridView)
        Try
            With grd
                ' Only acts when the grid has two or more rows.
                If .Rows.Count > 1 Then
                    Dim lLastRowIndex As Integer

                    ' For example, a grid of 10 rows gives index 9.
                    lLastRowIndex = .Rows.Count - 1

                    .FirstDisplayedScrollingRowIndex = .Rows(lLastRowIndex).Index
                    .Refresh()
                    .CurrentCell = .Rows(lLastRowIndex).Cells(0)
                    .Rows(lLastRowIndex).Selected = True
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region

End Class
