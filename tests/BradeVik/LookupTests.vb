Imports BradeVik

<Collection("LookupDialog")>
Public Class LookupTests

    Private Shared Function People() As DataSet
        Return LookupDriver.Items({{"Id", GetType(Integer)}, {"Code", GetType(String)}, {"Name", GetType(String)}, {"Price", GetType(Double)}},
                                  New Object() {1, "A1", "Anna", 1.5}, New Object() {2, "B2", "Bert", 2.5},
                                  New Object() {3, "C3", "Carl", 3.5}, New Object() {4, "D4", "Dora", 4.5})
    End Function

    <Fact>
    Public Sub ShowLookupReturnsTheChosenRows()
        LookupDriver.Run(
            Sub()
                Dim oLookup As New cLookup With {.Caption = "People", .DataSet = People(), .AllowMultiSelect = True}
                Dim oDriver As New LookupDriver(
                    Sub(oForm)
                        Dim oGrid As DataGridView = LookupDriver.Grid(oForm)
                        Assert.Equal("People", oForm.Text)
                        Assert.Equal(4, oGrid.Rows.Count)
                        oGrid.ClearSelection()
                        oGrid.Rows(1).Selected = True
                        oGrid.Rows(3).Selected = True
                        LookupDriver.Click(oForm, "btnOK")
                    End Sub)

                Dim bResult As Boolean = oLookup.ShowLookup()
                oDriver.Check()

                Assert.True(bResult)
                Dim oRows As DataRowCollection = oLookup.SelectedDataSet.Tables(0).Rows
                Assert.Equal(2, oRows.Count)
                Assert.Equal("Bert", oRows(0)("Name"))
                Assert.Equal("Dora", oRows(1)("Name"))
            End Sub)
    End Sub

    <Fact>
    Public Sub CancelOrNothingChosenGivesNoDataSet()
        LookupDriver.Run(
            Sub()
                For Each sButton As String In {"btnCancel", "btnOK"}
                    Dim oLookup As New cLookup With {.Caption = "People", .DataSet = People()}
                    Dim oDriver As New LookupDriver(
                        Sub(oForm)
                            LookupDriver.Grid(oForm).Rows(2).Selected = True
                            If sButton = "btnOK" Then LookupDriver.Grid(oForm).ClearSelection()
                            LookupDriver.Click(oForm, sButton)
                        End Sub)

                    Assert.True(oLookup.ShowLookup())
                    oDriver.Check()
                    Assert.Null(oLookup.SelectedDataSet)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub ComboBoxChoiceRaisesGetChangedIndexAndShowsTheHostsRows()
        LookupDriver.Run(
            Sub()
                Dim oFruit As DataSet = LookupDriver.Items({{"Name", GetType(String)}}, New Object() {"Apple"}, New Object() {"Pear"})
                Dim oVegetables As DataSet = LookupDriver.Items({{"Name", GetType(String)}}, New Object() {"Leek"}, New Object() {"Kale"}, New Object() {"Bean"})
                Dim oCombo As New ComboBox
                oCombo.Items.AddRange({"Fruit", "Vegetables"})
                Dim oLookup As New cLookup With {.Caption = "Food", .ShowComboBox = True, .LookupComboBox = oCombo,
                                                 .ComboBox_SetDefaultLookup = True, .ComboBox_SetDefaultLookupIndex = 0}
                Dim oRaised As New List(Of String)
                AddHandler oLookup.GetChangedIndex,
                    Sub(iIndex, sText)
                        oRaised.Add(iIndex & " " & sText)
                        oLookup.Caption = sText
                        oLookup.DataSet = If(iIndex = 0, oFruit, oVegetables)
                    End Sub
                Dim oDriver As New LookupDriver(
                    Sub(oForm)
                        Dim oGrid As DataGridView = LookupDriver.Grid(oForm)
                        Assert.Equal("Fruit", oForm.Text)
                        Assert.Equal(2, oGrid.Rows.Count)
                        CType(oForm.Controls.Find("cboLookup", True)(0), ComboBox).SelectedIndex = 1
                        Assert.Equal("Vegetables", oForm.Text)
                        Assert.Equal(3, oGrid.Rows.Count)
                        oGrid.ClearSelection()
                        oGrid.Rows(2).Selected = True
                        LookupDriver.Click(oForm, "btnOK")
                    End Sub)

                Assert.True(oLookup.ShowLookup())
                oDriver.Check()

                Assert.Contains("0 Fruit", oRaised)
                Assert.Contains("1 Vegetables", oRaised)
                Assert.Equal("Bean", oLookup.SelectedDataSet.Tables(0).Rows(0)("Name"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ShowLookupWithoutItsInputsFails()
        LookupDriver.Run(
            Sub()
                Dim oCases As New List(Of cLookup) From {
                    New cLookup With {.DataSet = People()},
                    New cLookup With {.Caption = "People"},
                    New cLookup With {.Caption = "People", .ShowComboBox = True},
                    New cLookup With {.Caption = "People", .ShowComboBox = True, .LookupComboBox = Nothing}}
                Dim oDriver As New LookupDriver(Sub(oForm) Assert.Fail("no dialog expected"))

                For Each oLookup As cLookup In oCases
                    Assert.False(oLookup.ShowLookup())
                    Assert.NotNull(oLookup.ErrorMsg)
                    Assert.Null(oLookup.SelectedDataSet)
                Next
                oDriver.Check()
            End Sub)
    End Sub

    ''' <summary>
    ''' Index 5 and -1 are refused (only 0 to the count of names so far is taken), the name is
    ''' trimmed, and a name the table lacks is not passed on.
    ''' </summary>
    <Fact>
    Public Sub HiddenColumnNameFollowsItsIndexRules()
        LookupDriver.Run(
            Sub()
                Dim oLookup As New cLookup With {.Caption = "People", .DataSet = People()}
                oLookup.HiddenColumnName(0) = "Code"
                oLookup.HiddenColumnName(5) = "Name"
                oLookup.HiddenColumnName(-1) = "Name"
                oLookup.HiddenColumnName(1) = "Missing"
                oLookup.HiddenColumnName(2) = " Price "
                Dim oDriver As New LookupDriver(
                    Sub(oForm)
                        Dim oGrid As DataGridView = LookupDriver.Grid(oForm)
                        Assert.True(oGrid.Columns("Id").Visible)
                        Assert.False(oGrid.Columns("Code").Visible)
                        Assert.True(oGrid.Columns("Name").Visible)
                        Assert.False(oGrid.Columns("Price").Visible)
                    End Sub)

                Assert.True(oLookup.ShowLookup())
                oDriver.Check()
            End Sub)
    End Sub
End Class
