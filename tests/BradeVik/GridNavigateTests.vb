Imports BradeVik

<Collection("Host settings")>
Public Class GridNavigateTests

    Public Sub New()
        UseOwnLogFiles()
    End Sub

    <Fact>
    Public Sub MovesStopAtTheFirstAndLastRows()
        Dim oLookup As New cLookup With {.Caption = "Numbers",
            .DataSet = Items({{"N", GetType(Integer)}}, {1}, {2}, {3}, {4}, {5})}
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

                oForm.tlsBtnLast.PerformClick()
                Assert.Equal(4, oGrid.CurrentCell.RowIndex)
                Assert.True(oGrid.Rows(4).Selected)
                oForm.tlsBtnNext.PerformClick()
                Assert.Equal(4, oGrid.CurrentCell.RowIndex)
                oForm.tlsBtnPrevious.PerformClick()
                Assert.Equal(3, oGrid.CurrentCell.RowIndex)
            End Sub)
    End Sub
End Class
