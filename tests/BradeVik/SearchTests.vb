Imports BradeVik

''' <summary>
''' cSearch as the lookup dialog drives it: Find searches the column the grid is sorted by (the
''' first shown column while unsorted) and Find Next stays enabled while more rows match.
''' </summary>
<Collection("LookupDialog")>
Public Class SearchTests

    Private Shared Function Staff() As DataSet
        Return LookupDriver.Items({{"Id", GetType(Integer)}, {"Name", GetType(String)}, {"Born", GetType(Date)}},
                                  New Object() {1, "Hanna", #2/3/2001#}, New Object() {2, "Bert", #5/6/1999#},
                                  New Object() {3, "Anna", #2/3/2001#}, New Object() {4, "Carl", #1/1/1980#})
    End Function

    Private Shared Sub Find(ByVal oForm As Form, ByVal sText As String)
        LookupDriver.ToolItem(oForm, "tlsTxtSearch").Text = sText
        LookupDriver.Click(oForm, "tlsBtnFind")
    End Sub

    Private Shared Sub Search(ByVal oSteps As Action(Of Form, DataGridView, ToolStripItem))
        LookupDriver.Run(
            Sub()
                Dim oLookup As New cLookup With {.Caption = "Staff", .DataSet = Staff()}
                Dim oDriver As New LookupDriver(Sub(oForm) oSteps(oForm, LookupDriver.Grid(oForm), LookupDriver.ToolItem(oForm, "tlsBtnFindNext")))
                oLookup.ShowLookup()
                oDriver.Check()
            End Sub)
    End Sub

    <Fact>
    Public Sub TextSearchFindsFirstNextAndNone()
        Search(Sub(oForm, oGrid, oFindNext)
                   oGrid.Sort(oGrid.Columns("Name"), System.ComponentModel.ListSortDirection.Ascending)
                   Find(oForm, "anna")
                   Assert.Equal(0, oGrid.CurrentCell.RowIndex)
                   Assert.True(oGrid.Rows(0).Selected)
                   Assert.True(oFindNext.Enabled)
                   LookupDriver.Click(oForm, "tlsBtnFindNext")
                   Assert.Equal(3, oGrid.CurrentCell.RowIndex)
                   Assert.True(oGrid.Rows(3).Selected)
                   Assert.False(oFindNext.Enabled)

                   oGrid.ClearSelection()
                   Find(oForm, "Zoe")
                   Assert.Empty(oGrid.SelectedRows)
                   Assert.False(oFindNext.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub NumberAndDateSearchFindTheirRows()
        Search(Sub(oForm, oGrid, oFindNext)
                   Find(oForm, "3")
                   Assert.Equal(2, oGrid.CurrentCell.RowIndex)
                   Assert.True(oGrid.Rows(2).Selected)
                   Assert.False(oFindNext.Enabled)

                   oGrid.Sort(oGrid.Columns("Born"), System.ComponentModel.ListSortDirection.Ascending)
                   Find(oForm, "2001-02-03")
                   Assert.Equal(2, oGrid.CurrentCell.RowIndex)
                   Assert.True(oFindNext.Enabled)
                   LookupDriver.Click(oForm, "tlsBtnFindNext")
                   Assert.Equal(3, oGrid.CurrentCell.RowIndex)
                   Assert.False(oFindNext.Enabled)
               End Sub)
    End Sub
End Class
