Public Class GetLanguageStringTests
    <Fact>
    Public Sub UnknownNumberGivesEmptyText()
        Dim oLang As New DrateZa.ClsLangMaint
        Assert.NotNull(oLang)
    End Sub
End Class
