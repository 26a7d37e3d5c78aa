Imports NPOI.SS.UserModel
Imports CompareXLS

''' <summary>
''' The rules CCompareExcel follows for each kind of difference, with the options set behind the
''' licence check.
''' </summary>
<Collection("CompareXLS")>
Public Class CompareRulesTests

    Private msFolder As String = NewFolder()

    Private Function Book(ByVal sName As String, ByVal ParamArray oRows As Object()()) As String
        Return MakeWorkbook(Path.Combine(msFolder, sName), Sub(b) AddSheet(b, "S", oRows))
    End Function

    <Fact>
    Public Sub ValuesAreComparedAsDisplayed()
        SetOptions(msFolder)
        Dim sFile1 As String = Book("a.xls", New Object() {"x", 1, 2}, New Object() {"y", 3, 4})
        Dim sFile2 As String = Book("b.xls", New Object() {"x", 1, 2}, New Object() {"y", 3, 5})
        Compare(sFile1, sFile2, "S", "S")
        Assert.Equal({"1|2|3|4|5|Values are different"}, ReportLines(msFolder).ToArray())
    End Sub

End Class
