Imports BradeVik

''' <summary>
''' Joins the xUnit collection for tests that share the host settings, so these tests never run in
''' parallel with each other.
''' </summary>
<Collection("Host settings")>
Public Class ViewTests

    Public Sub New()
        UseOwnLogFiles()
    End Sub

    <Fact>
    Public Sub ShowViewUsesTheGivenNamesWidthsAndSize()
        ' ShowSelection is False, and the later assert shows its effect: setting a row Selected
        ' leaves SelectedRows empty.
        Dim oView As New cView With {.Caption = "Stock", .FormWidth = 600, .FormHeight = 400, .ShowSelection = False}
        oView.Dataset = Items({{"Id", GetType(Integer)}, {"Name", GetType(String)}},
                              New Object() {1, "Bolt"}, New Object() {2, "Nut"})
        ' Index 0 is the first column, Id. Only its header text and width change, and the Name
        ' column keeps its field name as the header.
        oView.GridColumnName(0) = "Number"
        oView.GridColumnWidth(0) = 150
        DriveModal(Of frmLookup)(
            Sub() oView.ShowView(),
            Sub(oForm)
                Dim oGrid As DataGridView = oForm.grdLookup
                Assert.Equal("Stock", oForm.Text)
                ' FormWidth and FormHeight become the form's outer Size.
                Assert.Equal(New Drawing.Size(600, 400), oForm.Size)
                Assert.Equal("Number", oGrid.Columns("Id").HeaderText)
                Assert.Equal(150, oGrid.Columns("Id").Width)
                Assert.Equal("Name", oGrid.Columns("Name").HeaderText)
                Assert.False(oForm.btnOK.Visible)
                oGrid.Rows(1).Selected = True
                Assert.Empty(oGrid.SelectedRows)
                oForm.btnClose.PerformClick()
            End Sub)
    End Sub

    ''' <summary>
    ''' This walks the control tree depth first. Each child is either the grid itself or is searched
    ''' in turn, so the first grid in control order wins. It returns Nothing when the tree holds no
    ''' grid.
    ''' </summary>
    Private Shared Function FirstGrid(ByVal oParent As Control) As DataGridView
        For Each oChild As Control In oParent.Controls
            Dim oGrid As DataGridView = If(TryCast(oChild, DataGridView), FirstGrid(oChild))
            If oGrid IsNot Nothing Then Return oGrid
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The export shows the sheet in the Excel stand-in's window: company and title above the
    ''' column names and rows.
    ''' </summary>
    <Fact>
    Public Sub ExportWritesCompanyTitleAndRowsToExcel()
        Dim oView As New cView With {.Caption = "Stock", .CompanayName = "Acme", .ExcelReportTitle = "Stock list"}
        oView.Dataset = Items({{"Id", GetType(Integer)}, {"Name", GetType(String)}},
                              New Object() {1, "Bolt"}, New Object() {2, "Nut"})
        DriveModal(Of frmLookup)(
            Sub() oView.ShowView(),
            Sub(oForm)
                oForm.btnExport.PerformClick()
                Dim oExcel As Form = Nothing
                ' This keeps the last open form whose title starts with "Excel".
                For Each oOpen As Form In Application.OpenForms
                    If oOpen.Text.StartsWith("Excel") Then oExcel = oOpen
                Next
                Try
                    ' Row 0 holds the company name and row 1 the report title. Row 3 holds the
                    ' column names, with the header compared after Trim, and row 5 holds the
                    ' second data row.
                    Dim oRows As DataGridViewRowCollection = FirstGrid(oExcel).Rows
                    Assert.Equal("Acme", oRows(0).Cells(0).Value)
                    Assert.Equal("Stock list", oRows(1).Cells(0).Value)
                    Assert.Equal("Name", CStr(oRows(3).Cells(1).Value).Trim())
                    Assert.Equal("Nut", oRows(5).Cells(1).Value)
                Finally
                    ' The window is closed in Finally so it does not outlive the test.
                    oExcel.Close()
                End Try
            End Sub)
    End Sub
End Class
