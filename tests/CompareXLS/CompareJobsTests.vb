Imports NPOI.SS.UserModel
Imports CompareXLS

''' <summary>
''' One test a job of the program, driven through its forms.
''' </summary>
<Collection("CompareXLS")>
Public Class CompareJobsTests

    Private msFolder As String = NewFolder()

    ''' <summary>
    ''' First.xls: Data (a changed value at B2) and Notes; Second.xls the same with a change at A1.
    ''' </summary>
    Private Sub MakeTwoFiles(ByRef sFile1 As String, ByRef sFile2 As String)
        sFile1 = MakeWorkbook(Path.Combine(msFolder, "First.xls"), _
            Sub(b)
                AddSheet(b, "Data", {New Object() {"Name", "Qty"}, New Object() {"Pen", 10}})
                AddSheet(b, "Notes", {New Object() {"same"}})
            End Sub)
        sFile2 = MakeWorkbook(Path.Combine(msFolder, "Second.xls"), _
            Sub(b)
                AddSheet(b, "Data", {New Object() {"Name", "Qty"}, New Object() {"Pen", 12}})
                AddSheet(b, "Notes2", {New Object() {"changed"}})
            End Sub)
    End Sub

    <Fact>
    Public Sub CompareAllSheets_WritesEachDifference_AndShowsTheResult()
        Dim sFile1 As String = Nothing, sFile2 As String = Nothing
        Dim oMessages As List(Of String) = Nothing
        MakeTwoFiles(sFile1, sFile2)
        SetOptions(msFolder)
        Dim frm As New frmCompareMultipleXLS

        ShowAndDrive(frm, _
            Sub()
                frm.lblExcel1.Text = sFile1
                frm.lblExcel2.Text = sFile2
                frm.cmdStartCompare.Enabled = True
                frm.chkCompareAllSheets.Enabled = True
                oMessages = AnswerMessageBoxes(DialogResult.OK, Sub() frm.cmdStartCompare.PerformClick())
                frm.cmdShowCpmparison.PerformClick()
            End Sub)

        ' StartCompareEvent calls StopComparing before it reads CompareResult, so the success
        ' message never shows.
        Assert.Empty(oMessages)
        Assert.Equal({"1|2|2|10|12|Values are different", "1|1|1|same|changed|Values are different"}, ReportLines(msFolder).ToArray())
        Dim oView As Form = OpenForms().Find(Function(f) f.Text = "Excel - CompareResult.xls")
        Assert.NotNull(oView)
        oView.Close()
    End Sub

End Class
