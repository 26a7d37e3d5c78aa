Imports BradeVik

<Collection("Host settings")>
Public Class GridNavigateTests

    Public Sub New()
        UseOwnLogFiles()
    End Sub

    <Fact>
    Public Sub MovesStopAtTheFirstAndLastRows()
        ' 5 rows, and 2: Last acts on any grid of more than one row
        For Each iRows As Integer In {5, 2}
            Dim oLookup As New cLookup With {.Caption = "Numbers",
                .DataSet = Items({{"N", GetType(Integer)}}, Enumerable.Range(1, iRows).Select(Function(i) New Object() {i}).ToArray())}
            DriveModal(Of frmLookup)(
                Sub() oLookup.ShowLookup(),
                Sub(oForm)
                    Dim oGrid As DataGridView = oForm.grdLookup
                    ' A move clears the search position another test's search may have left.
                    oForm.tlsBtnNext.PerformClick()

                    oForm.tlsBtnFirst.PerformClick()
                    Assert.Equal(0, oGrid.CurrentCell.RowIndex)
                    oForm.tlsBtnPrevious.PerformClick()
                    Assert.Equal(0, oGrid.CurrentCell.RowIndex)
                    ' Next walks to the last row and stops there
                    For iMove As Integer = 1 To iRows
                        oForm.tlsBtnNext.PerformClick()
                    Next
                    Assert.Equal(iRows - 1, oGrid.CurrentCell.RowIndex)
                    oForm.tlsBtnPrevious.PerformClick()
                    Assert.Equal(iRows - 2, oGrid.CurrentCell.RowIndex)

                    oForm.tlsBtnFirst.PerformClick()
                    oForm.tlsBtnLast.PerformClick()
                    Assert.Equal(iRows - 1, oGrid.CurrentCell.RowIndex)
                    Assert.True(oGrid.Rows(iRows - 1).Selected)
                End Sub)
        Next
    End Sub
End Class
