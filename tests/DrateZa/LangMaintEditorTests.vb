Imports DrateZa

''' <summary>
''' frmLangMaint, shown through ClsLangMaint.ShowEditor and driven like a user would.
''' </summary>
<Collection("DrateZa")>
Public Class LangMaintEditorTests

    ''' <summary>
    ''' Types the path into the file box and clicks Open, the same way a user loads a file.
    ''' </summary>
    Private Shared Sub OpenFile(ByVal oForm As frmLangMaint, ByVal sFile As String)
        Ctl(Of TextBox)(oForm, "txtLangFile").Text = sFile
        Ctl(Of Button)(oForm, "cmdOpen").PerformClick()
    End Sub

    ''' <summary>
    ''' The grid is looked up again on each call instead of being kept in a field.
    ''' </summary>
    Private Shared Function Grid(ByVal oForm As frmLangMaint) As DataGridView
        Return Ctl(Of DataGridView)(oForm, "grdMessages")
    End Function

    <Fact>
    Public Sub EditorOpensAFileChangesAMessageAndSavesIt()
        Dim lsFolder As String = NewFolder()
        ' WriteLangFile writes the messages in order. The tests read them back by the ids "1", "2"
        ' and so on.
        Dim lsFile As String = WriteLangFile(lsFolder & "\GENUTENG.LANG", "File", "Edit", "View")
        Dim loLang As New ClsLangMaint

        loLang.LanguageID = "ENG"
        ' The first lambda opens the editor modally. The second drives the form while it is shown,
        ' and the call returns the texts of any message boxes.
        DriveModal(Of frmLangMaint)(
            Sub() loLang.ShowEditor(),
            Sub(oForm)
                OpenFile(oForm, lsFile)
                Assert.Contains(lsFile, Ctl(Of Label)(oForm, "lblDisplay").Text)
                Assert.Equal(3, Grid(oForm).Rows.Count)
                ' Only the Message column can be edited. Id and Date are read-only.
                Assert.True(Grid(oForm).Columns("Id").ReadOnly)
                Assert.True(Grid(oForm).Columns("Date").ReadOnly)
                Assert.False(Grid(oForm).Columns("Message").ReadOnly)

                Grid(oForm).Rows(1).Cells("Message").Value = "Change"
                Ctl(Of NumericUpDown)(oForm, "nudVersion").Value = 1.5D
                Ctl(Of Button)(oForm, "cmdSave").PerformClick()
                ' After saving, the display text shows the version with two decimals, so 1.5
                ' appears as "1.50".
                Assert.EndsWith("Version: 1.50", Ctl(Of Label)(oForm, "lblDisplay").Text)
            End Sub)

        ' The language is loaded again from the folder to prove the edit reached the file. The
        ' unedited first message is unchanged.
        loLang = LoadLang(lsFolder, "ENG")
        Assert.Equal("File", loLang.GetLanguageString("1"))
        Assert.Equal("Change", loLang.GetLanguageString("2"))
        ' The edited message keeps the date the file gave it. Compare this with an added message,
        ' which is dated Today.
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
                ' Add appends a row with the next id after the last one. That is 3 here, and it is
                ' typed as Short.
                Ctl(Of Button)(oForm, "cmdAdd").PerformClick()
                Assert.Equal(3, Grid(oForm).Rows.Count)
                Assert.Equal(3S, Grid(oForm).Rows(2).Cells("Id").Value)
                Grid(oForm).Rows(2).Cells("Message").Value = "Help"
                Ctl(Of Button)(oForm, "cmdSave").PerformClick()
            End Sub)

        loLang = LoadLang(lsFolder, "ENG")
        Assert.Equal("Help", loLang.GetLanguageString("3"))
        ' A message added in the editor gets today's date when it is saved.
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
                ' Compare stays disabled until a file has been opened.
                Assert.False(Ctl(Of Button)(oForm, "cmdCompare").Enabled)
                OpenFile(oForm, lsFile)
                Ctl(Of TextBox)(oForm, "txtCompareFile").Text = lsCompare
                Ctl(Of Button)(oForm, "cmdCompare").PerformClick()

                ' Compare messages are matched by id. Id 3 is missing from the compare file, so
                ' its compare cell stays DBNull.
                Assert.Equal("Bearbeiten", Grid(oForm).Rows(1).Cells("Compare Message").Value)
                Assert.Equal("View", Grid(oForm).Rows(2).Cells("Message").Value)
                Assert.Equal(DBNull.Value, Grid(oForm).Rows(2).Cells("Compare Message").Value)
            End Sub)
    End Sub

    <Fact>
    Public Sub MissingFileIsRefusedWithAMessage()
        ' The file is never written, so opening it has to fail.
        Dim lsFile As String = Path.Combine(NewFolder(), "GENUTENG.LANG")
        Dim loLang As New ClsLangMaint
        Dim liBoxes As Integer

        loLang.LanguageID = "ENG"
        liBoxes = DriveModal(Of frmLangMaint)(
            Sub() loLang.ShowEditor(),
            Sub(oForm)
                OpenFile(oForm, lsFile)
                ' The grid gets no data source and Save stays disabled. The count below shows
                ' exactly one message box was shown.
                Assert.Null(Grid(oForm).DataSource)
                Assert.False(Ctl(Of Button)(oForm, "cmdSave").Enabled)
            End Sub).Count
        Assert.Equal(1, liBoxes)
        Assert.Equal("ENG", loLang.LanguageID)
    End Sub

    <Fact>
    Public Sub OpeningOrComparingATranslationLeavesItAsItWas()
        Dim lsFolder As String = NewFolder()
        Dim lsEnglish As String = WriteLangFile(lsFolder & "\GENUTENG.LANG", "Yes", "No", "None")
        ' The French file repeats "Non". Opening it and comparing against it shows no message box
        ' at all.
        Dim lsFrench As String = WriteLangFile(lsFolder & "\GENUTFRE.LANG", "Oui", "Non", "Non")
        Dim labFrench() As Byte = File.ReadAllBytes(lsFrench)
        Dim loLang As New ClsLangMaint

        loLang.LanguageID = "ENG"
        Assert.Empty(DriveModal(Of frmLangMaint)(
            Sub() loLang.ShowEditor(),
            Sub(oForm)
                OpenFile(oForm, lsFrench)
                Assert.Equal("Non", Grid(oForm).Rows(2).Cells("Message").Value)
                OpenFile(oForm, lsEnglish)
                Ctl(Of TextBox)(oForm, "txtCompareFile").Text = lsFrench
                Ctl(Of Button)(oForm, "cmdCompare").PerformClick()
                Assert.Equal("Non", Grid(oForm).Rows(2).Cells("Compare Message").Value)
            End Sub))
        ' The French file is unchanged byte for byte, so neither opening nor comparing wrote to
        ' it.
        Assert.Equal(labFrench, File.ReadAllBytes(lsFrench))
    End Sub

    <Fact>
    Public Sub RepeatedEnglishMessageIsRefusedWithTheTablesReason()
        Dim lsFile As String = WriteLangFile(NewFolder() & "\GENUTENG.LANG", "File", "Edit")
        Dim loLang As New ClsLangMaint
        Dim loBoxes As List(Of String)

        loLang.LanguageID = "ENG"
        loBoxes = DriveModal(Of frmLangMaint)(
            Sub() loLang.ShowEditor(),
            Sub(oForm)
                OpenFile(oForm, lsFile)
                ' The edit goes through the editing control, as typing would. Moving the current
                ' cell afterwards commits it, and the commit breaks the table's unique constraint
                ' on Message.
                Grid(oForm).CurrentCell = Grid(oForm).Rows(1).Cells("Message")
                Grid(oForm).BeginEdit(True)
                Grid(oForm).EditingControl.Text = "File"
                Grid(oForm).CurrentCell = Grid(oForm).Rows(0).Cells("Message")
            End Sub)
        ' The only message box shows the table's own constraint text.
        Assert.Equal({"Column 'Message' is constrained to be unique.  Value 'File' is already present."}, loBoxes)
    End Sub

    <Fact>
    Public Sub HostActionsAreAbsentUnlessHandedIn()
        ' "Thsi" gives the spell check something to change.
        Dim lsFile As String = WriteLangFile(NewFolder() & "\GENUTENG.LANG", "Thsi", "Edit")
        Dim loLang As New ClsLangMaint

        loLang.LanguageID = "ENG"
        DriveModal(Of frmLangMaint)(
            Sub() loLang.ShowEditor(),
            Sub(oForm)
                ' With no host objects handed in, the spell check and export buttons are hidden.
                Assert.False(Ctl(Of Button)(oForm, "cmdSpellCheck").Visible)
                Assert.False(Ctl(Of Button)(oForm, "cmdExport").Visible)
            End Sub)

        ' ExcelExport is Shared, so the Finally block clears it, together with the instance
        ' properties. This stops the host objects from carrying over into later tests.
        Try
            loLang.SpellCheck = New BradeVik.cSpellCheck
            loLang.ColorSettings = New BradeVik.cColorSetting
            ClsLangMaint.ExcelExport = New BradeVik.cExcelClass
            DriveModal(Of frmLangMaint)(
                Sub() loLang.ShowEditor(),
                Sub(oForm)
                    Dim loExcel As Form

                    OpenFile(oForm, lsFile)
                    ' The grid takes its row and read-only column colours from the cColorSetting
                    ' values.
                    Assert.Equal(BradeVik.cColorSetting.OddColor, Grid(oForm).DefaultCellStyle.BackColor)
                    Assert.Equal(BradeVik.cColorSetting.ReadOnlyColumnBackColor, Grid(oForm).Columns("Id").DefaultCellStyle.BackColor)

                    ' The current cell decides which message the spell check works on.
                    Grid(oForm).CurrentCell = Grid(oForm).Rows(0).Cells("Message")
                    Ctl(Of Button)(oForm, "cmdSpellCheck").PerformClick()
                    Assert.Equal("Thai", Grid(oForm).Rows(0).Cells("Message").Value)

                    ' The export shows the messages, under their column names, in the Excel window.
                    Ctl(Of Button)(oForm, "cmdExport").PerformClick()
                    ' Single fails if there is no window titled "Excel..." or more than one.
                    loExcel = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text.StartsWith("Excel"))
                    ' Row 0 holds the column names, so row 2 is the second message, "Edit".
                    Assert.Equal("Edit", CType(loExcel.Controls(0).Controls(0).Controls(0), DataGridView).Rows(2).Cells(2).Value)
                    ' The export window is closed here so that it does not stay open after the
                    ' test.
                    loExcel.Close()
                End Sub)
        Finally
            loLang.SpellCheck = Nothing
            loLang.ColorSettings = Nothing
            ClsLangMaint.ExcelExport = Nothing
        End Try
    End Sub

End Class
