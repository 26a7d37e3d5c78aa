Imports BradeVik

''' <summary>
''' cSearch as the lookup dialog drives it: Find searches the column the grid is sorted by (the
''' first shown column while unsorted) and Find Next stays enabled while more rows match.
''' </summary>
<Collection("Host settings")>
Public Class SearchTests

    Public Sub New()
        UseOwnLogFiles()
    End Sub

    ''' <summary>
    ''' This types into the toolbar search box and clicks Find, as a user would. A match becomes the
    ''' current cell and the selected row, and Find Next is enabled while more rows match.
    ''' </summary>
    Private Shared Sub Find(ByVal oForm As frmLookup, ByVal sText As String)
        oForm.tlsTxtSearch.Text = sText
        oForm.tlsBtnFind.PerformClick()
    End Sub

    ''' <summary>
    ''' Every test gets the same four rows with Ids 1 to 4. Two of them share the birth date
    ''' 2001-02-03, so a date search has two hits.
    ''' </summary>
    Private Shared Sub Search(ByVal oSteps As Action(Of frmLookup))
        Dim oLookup As New cLookup With {.Caption = "Staff",
            .DataSet = Items({{"Id", GetType(Integer)}, {"Name", GetType(String)}, {"Born", GetType(Date)}},
                             New Object() {1, "Hanna", #2/3/2001#}, New Object() {2, "Bert", #5/6/1999#},
                             New Object() {3, "Anna", #2/3/2001#}, New Object() {4, "Carl", #1/1/1980#})}
        ' Each test's steps run while the lookup is open modally, and the test continues after it
        ' closes.
        DriveModal(Of frmLookup)(Sub() oLookup.ShowLookup(), oSteps)
    End Sub

    <Fact>
    Public Sub TextSearchFindsFirstNextAndNone()
        Search(Sub(oForm)
                   Dim oGrid As DataGridView = oForm.grdLookup
                   ' Sorted by Name, the rows read Anna, Bert, Carl, Hanna. "anna" finds Anna in
                   ' row 0 regardless of case, and Find Next reaches Hanna in row 3 because that
                   ' name contains "anna". Nothing matches after it, so Find Next turns off.
                   oGrid.Sort(oGrid.Columns("Name"), System.ComponentModel.ListSortDirection.Ascending)
                   Find(oForm, "anna")
                   Assert.Equal(0, oGrid.CurrentCell.RowIndex)
                   Assert.True(oGrid.Rows(0).Selected)
                   Assert.True(oForm.tlsBtnFindNext.Enabled)
                   oForm.tlsBtnFindNext.PerformClick()
                   Assert.Equal(3, oGrid.CurrentCell.RowIndex)
                   Assert.True(oGrid.Rows(3).Selected)
                   Assert.False(oForm.tlsBtnFindNext.Enabled)

                   ' The selection is cleared first. The empty SelectedRows below then shows that
                   ' the miss selected nothing, rather than the earlier row still being selected.
                   oGrid.ClearSelection()
                   Find(oForm, "Zoe")
                   Assert.Empty(oGrid.SelectedRows)
                   Assert.False(oForm.tlsBtnFindNext.Enabled)
                   ' an empty search finds nothing
                   Find(oForm, "")
                   Assert.Empty(oGrid.SelectedRows)
                   Assert.False(oForm.tlsBtnFindNext.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub NumberAndDateSearchFindTheirRows()
        Search(Sub(oForm)
                   Dim oGrid As DataGridView = oForm.grdLookup
                   ' While the grid is unsorted, the Id column is searched. "3" is found in row 2,
                   ' where Anna's row sits.
                   Find(oForm, "3")
                   Assert.Equal(2, oGrid.CurrentCell.RowIndex)
                   Assert.True(oGrid.Rows(2).Selected)
                   Assert.False(oForm.tlsBtnFindNext.Enabled)

                   ' Sorted by birth date, 1980 and 1999 come first, so the two 2001-02-03 rows
                   ' sit at rows 2 and 3.
                   oGrid.Sort(oGrid.Columns("Born"), System.ComponentModel.ListSortDirection.Ascending)
                   Find(oForm, "2001-02-03")
                   Assert.Equal(2, oGrid.CurrentCell.RowIndex)
                   Assert.True(oForm.tlsBtnFindNext.Enabled)
                   oForm.tlsBtnFindNext.PerformClick()
                   Assert.Equal(3, oGrid.CurrentCell.RowIndex)
                   Assert.False(oForm.tlsBtnFindNext.Enabled)

                   ' a date as the user's day-first culture writes it: 3 February 2001
                   Dim oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                   ' Under en-GB, "03/02/2001" reads day first, as 3 February 2001, so it finds
                   ' row 2. The culture is restored in Finally so that later code on this thread
                   ' keeps its own.
                   Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
                   Try
                       Find(oForm, "03/02/2001")
                   Finally
                       Threading.Thread.CurrentThread.CurrentCulture = oCulture
                   End Try
                   Assert.Equal(2, oGrid.CurrentCell.RowIndex)
               End Sub)
    End Sub
End Class
