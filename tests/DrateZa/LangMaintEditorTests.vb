Imports DrateZa

''' <summary>
''' frmLangMaint, shown through ClsLangMaint.ShowEditor and driven like a user would.
''' </summary>
<Collection("DrateZa")>
Public Class LangMaintEditorTests

    ''' <summary>
    ''' Stands where a host hands in BradeVik's cSpellCheck, cColorSetting and cExcelClass: members
    ''' of the same names and parameters, recording what the editor passes.
    ''' </summary>
    Public Class HostObjects
        Public Enum ExportOptions
            ShowOnly = 1
        End Enum
        Public ColoredGrid As DataGridView
        Public ReadOnlyColoredGrid As DataGridView
        Public ExportedSet As DataSet
        Public ExportedOption As ExportOptions
        Public ReadOnly Property ErrorMessage() As String
            Get
                Return ""
            End Get
        End Property
        Public Shared Function SpellCheck(ByRef sStr As String) As Boolean
            sStr = sStr.Replace("Fiel", "File") & vbCr
            Return True
        End Function
        Public Sub ApplyColorSetting_ForGrid(ByVal grd As DataGridView)
            ColoredGrid = grd
        End Sub
        Public Sub ApplyColorSettings_ForReadOnlyColumn(ByVal grd As DataGridView)
            ReadOnlyColoredGrid = grd
        End Sub
        Public Function SendDataToExcel(ByVal oDataSet As DataSet, ByVal iStartRowIndex As Integer, ByVal iStartColIndex As Integer,
                                        Optional ByVal uExportOption As ExportOptions = ExportOptions.ShowOnly,
                                        Optional ByVal bPrintColumnName As Boolean = False,
                                        Optional ByVal bColumnAutoFit As Boolean = False,
                                        Optional ByVal bApplyDataType As Boolean = False) As Boolean
            ExportedSet = oDataSet
            ExportedOption = uExportOption
            Return True
        End Function
    End Class

    Private Shared Sub OpenFile(ByVal oForm As frmLangMaint, ByVal sFile As String)
        Ctl(Of TextBox)(oForm, "txtLangFile").Text = sFile
        Ctl(Of Button)(oForm, "cmdOpen").PerformClick()
    End Sub

    Private Shared Function Grid(ByVal oForm As frmLangMaint) As DataGridView
        Return Ctl(Of DataGridView)(oForm, "grdMessages")
    End Function

    <Fact>
    Public Sub EditorOpensAFileChangesAMessageAndSavesIt()
        Dim lsFolder As String = NewFolder()
        Dim lsFile As String = WriteLangFile(lsFolder & "\GENUTENG.LANG", "File", "Edit", "View")
        Dim loLang As New ClsLangMaint

        loLang.LanguageID = "ENG"
        DriveModal(Of frmLangMaint)(
            Sub() loLang.ShowEditor(),
            Sub(oForm)
                OpenFile(oForm, lsFile)
                Assert.Contains(lsFile, Ctl(Of Label)(oForm, "lblDisplay").Text)
                Assert.Equal(3, Grid(oForm).Rows.Count)
                Assert.True(Grid(oForm).Columns("Id").ReadOnly)
                Assert.True(Grid(oForm).Columns("Date").ReadOnly)
                Assert.False(Grid(oForm).Columns("Message").ReadOnly)

                Grid(oForm).Rows(1).Cells("Message").Value = "Change"
                Ctl(Of NumericUpDown)(oForm, "nudVersion").Value = 1.5D
                Ctl(Of Button)(oForm, "cmdSave").PerformClick()
            End Sub)

        loLang = LoadLang(lsFolder, "ENG")
        Assert.Equal("File", loLang.GetLanguageString("1"))
        Assert.Equal("Change", loLang.GetLanguageString("2"))
        Assert.Equal(New Date(2020, 1, 2), loLang.Messages(2).MessageDate)
        Assert.EndsWith("Version: 1.50", loLang.msDisplayString)
    End Sub

    <Fact>
    Public Sub AddedMessageIsSavedAfterTheLast()
        Dim lsFolder As String = NewFolder()
        Dim lsFile As String = WriteLangFile(lsFolder & "\GENUTENG.LANG", "File", "Edit")
        Dim loLang As New ClsLangMaint

        loLang.LanguageID = "ENG"
        DriveModal(Of frmLangMaint)(
            Sub() loLang.ShowEditor(),
            Sub(oForm)
                OpenFile(oForm, lsFile)
                Ctl(Of Button)(oForm, "cmdAdd").PerformClick()
                Assert.Equal(3, Grid(oForm).Rows.Count)
                Assert.Equal(3S, Grid(oForm).Rows(2).Cells("Id").Value)
                Grid(oForm).Rows(2).Cells("Message").Value = "Help"
                Ctl(Of Button)(oForm, "cmdSave").PerformClick()
            End Sub)

        loLang = LoadLang(lsFolder, "ENG")
        Assert.Equal("Help", loLang.GetLanguageString("3"))
        Assert.Equal(Today, loLang.Messages(3).MessageDate)
    End Sub

    <Fact>
    Public Sub CompareFileFillsCompareMessagesById()
        Dim lsFolder As String = NewFolder()
        Dim lsFile As String = WriteLangFile(lsFolder & "\GENUTENG.LANG", "File", "Edit", "View")
        Dim lsCompare As String = WriteLangFile(lsFolder & "\GENUTGER.LANG", "Datei", "Bearbeiten")
        Dim loLang As New ClsLangMaint

        loLang.LanguageID = "ENG"
        DriveModal(Of frmLangMaint)(
            Sub() loLang.ShowEditor(),
            Sub(oForm)
                Assert.False(Ctl(Of Button)(oForm, "cmdCompare").Enabled)
                OpenFile(oForm, lsFile)
                Ctl(Of TextBox)(oForm, "txtCompareFile").Text = lsCompare
                Ctl(Of Button)(oForm, "cmdCompare").PerformClick()

                Assert.Equal("Bearbeiten", Grid(oForm).Rows(1).Cells("Compare Message").Value)
                Assert.Equal("View", Grid(oForm).Rows(2).Cells("Message").Value)
                Assert.Equal(DBNull.Value, Grid(oForm).Rows(2).Cells("Compare Message").Value)
            End Sub)
    End Sub

    <Fact>
    Public Sub MissingFileIsRefusedWithAMessage()
        Dim lsFile As String = Path.Combine(NewFolder(), "GENUTENG.LANG")
        Dim loLang As New ClsLangMaint
        Dim liBoxes As Integer

        loLang.LanguageID = "ENG"
        liBoxes = DriveModal(Of frmLangMaint)(
            Sub() loLang.ShowEditor(),
            Sub(oForm)
                OpenFile(oForm, lsFile)
                Assert.Null(Grid(oForm).DataSource)
                Assert.False(Ctl(Of Button)(oForm, "cmdSave").Enabled)
            End Sub)
        Assert.Equal(1, liBoxes)
        Assert.Equal("ENG", loLang.LanguageID)
    End Sub

    <Fact>
    Public Sub HostActionsAreAbsentUnlessHandedIn()
        Dim lsFile As String = WriteLangFile(NewFolder() & "\GENUTENG.LANG", "Fiel", "Edit")
        Dim loHost As New HostObjects
        Dim loLang As New ClsLangMaint

        loLang.LanguageID = "ENG"
        DriveModal(Of frmLangMaint)(
            Sub() loLang.ShowEditor(),
            Sub(oForm)
                Assert.False(Ctl(Of Button)(oForm, "cmdSpellCheck").Visible)
                Assert.False(Ctl(Of Button)(oForm, "cmdExport").Visible)
            End Sub)

        Try
            loLang.SpellCheck = loHost
            loLang.ColorSettings = loHost
            ClsLangMaint.ExcelExport = loHost
            DriveModal(Of frmLangMaint)(
                Sub() loLang.ShowEditor(),
                Sub(oForm)
                    OpenFile(oForm, lsFile)
                    Assert.Same(Grid(oForm), loHost.ColoredGrid)
                    Assert.Same(Grid(oForm), loHost.ReadOnlyColoredGrid)

                    Grid(oForm).CurrentCell = Grid(oForm).Rows(0).Cells("Message")
                    Ctl(Of Button)(oForm, "cmdSpellCheck").PerformClick()
                    Assert.Equal("File", Grid(oForm).Rows(0).Cells("Message").Value)

                    Ctl(Of Button)(oForm, "cmdExport").PerformClick()
                    Assert.Equal(HostObjects.ExportOptions.ShowOnly, loHost.ExportedOption)
                    Assert.Equal("Edit", loHost.ExportedSet.Tables(0).Rows(1)("Message"))
                End Sub)
        Finally
            loLang.SpellCheck = Nothing
            loLang.ColorSettings = Nothing
            ClsLangMaint.ExcelExport = Nothing
        End Try
    End Sub

End Class
