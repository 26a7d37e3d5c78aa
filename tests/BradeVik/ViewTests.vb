Imports BradeVik

<Collection("LookupDialog")>
Public Class ViewTests

    <Fact>
    Public Sub ShowViewUsesTheGivenNamesWidthsAndSize()
        LookupDriver.Run(
            Sub()
                Dim oView As New cView With {.Caption = "Stock", .FormWidth = 600, .FormHeight = 400, .ShowSelection = False}
                oView.Dataset = LookupDriver.Items({{"Id", GetType(Integer)}, {"Name", GetType(String)}},
                                                   New Object() {1, "Bolt"}, New Object() {2, "Nut"})
                oView.GridColumnName(0) = "Number"
                oView.GridColumnWidth(0) = 150
                Dim oDriver As New LookupDriver(
                    Sub(oForm)
                        Dim oGrid As DataGridView = LookupDriver.Grid(oForm)
                        Assert.Equal("Stock", oForm.Text)
                        Assert.Equal(New Drawing.Size(600, 400), oForm.Size)
                        Assert.Equal("Number", oGrid.Columns("Id").HeaderText)
                        Assert.Equal(150, oGrid.Columns("Id").Width)
                        Assert.Equal("Name", oGrid.Columns("Name").HeaderText)
                        Assert.False(oForm.Controls.Find("btnOK", True)(0).Visible)
                        oGrid.Rows(1).Selected = True
                        Assert.Empty(oGrid.SelectedRows)
                        LookupDriver.Click(oForm, "btnClose")
                    End Sub)

                oView.ShowView()
                oDriver.Check()
            End Sub)
    End Sub
End Class
