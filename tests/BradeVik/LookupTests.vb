Imports BradeVik

<Collection("Host settings")>
Public Class LookupTests

    Public Sub New()
        UseOwnLogFiles()
    End Sub

    ''' <summary>
    ''' Four rows in four typed columns, used by most of the tests below.
    ''' </summary>
    Private Shared Function People() As DataSet
        Return Items({{"Id", GetType(Integer)}, {"Code", GetType(String)}, {"Name", GetType(String)}, {"Price", GetType(Double)}},
                     New Object() {1, "A1", "Anna", 1.5}, New Object() {2, "B2", "Bert", 2.5},
                     New Object() {3, "C3", "Carl", 3.5}, New Object() {4, "D4", "Dora", 4.5})
    End Function

    <Fact>
    Public Sub ShowLookupReturnsTheChosenRows()
        ' Multi-select is switched on so two rows can be chosen.
        Dim oLookup As New cLookup With {.Caption = "People", .DataSet = People(), .AllowMultiSelect = True}
        ' DriveModal's first action opens the dialog, and its second acts on the frmLookup once it
        ' is shown.
        DriveModal(Of frmLookup)(
            Sub() Assert.True(oLookup.ShowLookup()),
            Sub(oForm)
                Dim oGrid As DataGridView = oForm.grdLookup
                Assert.Equal("People", oForm.Text)
                Assert.Equal(4, oGrid.Rows.Count)
                ' The selection is cleared first so that only rows 1 and 3 are chosen.
                oGrid.ClearSelection()
                oGrid.Rows(1).Selected = True
                oGrid.Rows(3).Selected = True
                oForm.btnOK.PerformClick()
            End Sub)

        ' SelectedDataSet holds just the chosen rows, in grid order.
        Dim oRows As DataRowCollection = oLookup.SelectedDataSet.Tables(0).Rows
        Assert.Equal(2, oRows.Count)
        Assert.Equal("Bert", oRows(0)("Name"))
        Assert.Equal("Dora", oRows(1)("Name"))
    End Sub

    <Fact>
    Public Sub CancelOrNothingChosenGivesNoDataSet()
        ' Cancel with a row chosen and OK with none chosen must both leave SelectedDataSet as
        ' Nothing.
        For Each bCancel As Boolean In {True, False}
            Dim oLookup As New cLookup With {.Caption = "People", .DataSet = People()}
            DriveModal(Of frmLookup)(
                Sub() Assert.True(oLookup.ShowLookup()),
                Sub(oForm)
                    oForm.grdLookup.Rows(2).Selected = True
                    If bCancel Then
                        oForm.btnCancel.PerformClick()
                    Else
                        oForm.grdLookup.ClearSelection()
                        oForm.btnOK.PerformClick()
                    End If
                End Sub)
            Assert.Null(oLookup.SelectedDataSet)
        Next
    End Sub

    <Fact>
    Public Sub ComboBoxChoiceRaisesGetChangedIndexAndShowsTheHostsRows()
        Dim oFruit As DataSet = Items({{"Name", GetType(String)}}, New Object() {"Apple"}, New Object() {"Pear"})
        Dim oVegetables As DataSet = Items({{"Name", GetType(String)}}, New Object() {"Leek"}, New Object() {"Kale"}, New Object() {"Bean"})
        Dim oCombo As New ComboBox
        oCombo.Items.AddRange({"Fruit", "Vegetables"})
        ' Setting the default index to 0 makes the dialog start on Fruit and raise GetChangedIndex
        ' for it before it shows.
        Dim oLookup As New cLookup With {.Caption = "Food", .ShowComboBox = True, .LookupComboBox = oCombo,
                                         .ComboBox_SetDefaultLookup = True, .ComboBox_SetDefaultLookupIndex = 0}
        Dim oRaised As New List(Of String)
        ' The handler is where the host supplies the caption and rows for the chosen item; the
        ' dialog shows whatever it sets.
        AddHandler oLookup.GetChangedIndex,
            Sub(iIndex, sText)
                oRaised.Add(iIndex & " " & sText)
                oLookup.Caption = sText
                oLookup.DataSet = If(iIndex = 0, oFruit, oVegetables)
            End Sub
        DriveModal(Of frmLookup)(
            Sub() Assert.True(oLookup.ShowLookup()),
            Sub(oForm)
                Dim oGrid As DataGridView = oForm.grdLookup
                Assert.Equal("Fruit", oForm.Text)
                Assert.Equal(2, oGrid.Rows.Count)
                ' Changing the combo's index raises the event again, and the title and rows follow
                ' the new DataSet.
                oForm.cboLookup.SelectedIndex = 1
                Assert.Equal("Vegetables", oForm.Text)
                Assert.Equal(3, oGrid.Rows.Count)
                oGrid.ClearSelection()
                oGrid.Rows(2).Selected = True
                oForm.btnOK.PerformClick()
            End Sub)

        ' once each
        Assert.Equal(New String() {"0 Fruit", "1 Vegetables"}, oRaised)
        ' Row 2 of the vegetables is the only row chosen.
        Assert.Equal("Bean", oLookup.SelectedDataSet.Tables(0).Rows(0)("Name"))
    End Sub

    ''' <summary>
    ''' Combo box mode turns multi-select off, though AllowMultiSelect is True by default.
    ''' </summary>
    <Fact>
    Public Sub ComboBoxModeAllowsNoMultiSelect()
        Dim oCombo As New ComboBox
        oCombo.Items.Add("Fruit")
        ' AllowMultiSelect is not set here, so combo box mode alone must turn it off.
        Dim oLookup As New cLookup With {.Caption = "Food", .ShowComboBox = True, .LookupComboBox = oCombo}
        DriveModal(Of frmLookup)(
            Sub() Assert.True(oLookup.ShowLookup()),
            Sub(oForm) Assert.False(oForm.grdLookup.MultiSelect))
    End Sub

    <Fact>
    Public Sub ShowLookupWithoutItsInputsFails()
        ' The cases lack the caption, the DataSet, or, in combo mode, the combo box.
        Dim oCases As New List(Of cLookup) From {
            New cLookup With {.DataSet = People()},
            New cLookup With {.Caption = "People"},
            New cLookup With {.Caption = "People", .ShowComboBox = True},
            New cLookup With {.Caption = "People", .ShowComboBox = True, .LookupComboBox = Nothing}}
        ' bExpectForm False requires each ShowLookup to fail before any dialog opens.
        DriveModal(Of frmLookup)(
            Sub()
                For Each oLookup As cLookup In oCases
                    Assert.False(oLookup.ShowLookup())
                    ' Every failure must leave a message in ErrorMsg.
                    Assert.NotEqual("", oLookup.ErrorMsg)
                    Assert.Null(oLookup.SelectedDataSet)
                Next
            End Sub,
            Sub(oForm) Assert.Fail("no dialog expected"), bExpectForm:=False)
    End Sub

    ''' <summary>
    ''' Index 5 and -1 are refused (only 0 to the count of names so far is taken), a name given
    ''' again for an index replaces the one before, the name is trimmed, and a name the table lacks
    ''' is not passed on.
    ''' </summary>
    <Fact>
    Public Sub HiddenColumnNameFollowsItsIndexRules()
        Dim oLookup As New cLookup With {.Caption = "People", .DataSet = People()}
        oLookup.HiddenColumnName(0) = "Name"
        oLookup.HiddenColumnName(0) = "Code"
        ' One name is held so far, so index 5 is refused; -1 is refused next.
        oLookup.HiddenColumnName(5) = "Name"
        oLookup.HiddenColumnName(-1) = "Name"
        ' The count is 1 here, so index 1 is taken, and index 2 after it; Missing is not in the
        ' table and hides nothing.
        oLookup.HiddenColumnName(1) = "Missing"
        oLookup.HiddenColumnName(2) = " Price "
        DriveModal(Of frmLookup)(
            Sub() Assert.True(oLookup.ShowLookup()),
            Sub(oForm)
                Dim oGrid As DataGridView = oForm.grdLookup
                ' Id was never named and Name was replaced at index 0, so both stay visible.
                Assert.True(oGrid.Columns("Id").Visible)
                Assert.False(oGrid.Columns("Code").Visible)
                Assert.True(oGrid.Columns("Name").Visible)
                Assert.False(oGrid.Columns("Price").Visible)
            End Sub)
    End Sub
End Class
