Imports BradeVik

<Collection("LookupDialog")>
Public Class GridNavigateTests

    <Fact>
    Public Sub MovesStopAtTheFirstAndLastRows()
        LookupDriver.Run(
            Sub()
                Dim oLookup As New cLookup With {.Caption = "Numbers",
                    .DataSet = LookupDriver.Items({{"N", GetType(Integer)}}, {1}, {2}, {3}, {4}, {5})}
                Dim oDriver As New LookupDriver(
                    Sub(oForm)
                        Dim oGrid As DataGridView = LookupDriver.Grid(oForm)
                        ' A move clears the search position another test's search may have left.
                        LookupDriver.Click(oForm, "tlsBtnNext")

                        LookupDriver.Click(oForm, "tlsBtnFirst")
                        Assert.Equal(0, oGrid.CurrentCell.RowIndex)
                        LookupDriver.Click(oForm, "tlsBtnPrevious")
                        Assert.Equal(0, oGrid.CurrentCell.RowIndex)

                        LookupDriver.Click(oForm, "tlsBtnLast")
                        Assert.Equal(4, oGrid.CurrentCell.RowIndex)
                        Assert.True(oGrid.Rows(4).Selected)
                        LookupDriver.Click(oForm, "tlsBtnNext")
                        Assert.Equal(4, oGrid.CurrentCell.RowIndex)
                        LookupDriver.Click(oForm, "tlsBtnPrevious")
                        Assert.Equal(3, oGrid.CurrentCell.RowIndex)
                    End Sub)

                oLookup.ShowLookup()
                oDriver.Check()
            End Sub)
    End Sub
End Class
