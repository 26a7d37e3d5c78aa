Imports DrateZa

''' <summary>
''' Language definitions kept in the configuration file: setup and selection through
''' frmLangDefSetup, and the rules of LoadLangDefinitions and DeleteLanguage.
''' </summary>
<Collection("DrateZa")>
Public Class LanguageSetupTests

    ''' <summary>
    ''' Selects an existing language by its exact display name; if the name is not in the list,
    ''' FindStringExact gives -1 and the selection is cleared.
    ''' </summary>
    Private Shared Sub PickLanguage(ByVal oForm As frmLangDefSetup, ByVal sName As String)
        Dim loCombo As ComboBox = Ctl(Of ComboBox)(oForm, "cboLanguage")
        loCombo.SelectedIndex = loCombo.FindStringExact(sName)
    End Sub

    ''' <summary>
    ''' Adds a language through the form: Add, then the language is chosen by name from cboLangID,
    ''' then Accept.
    ''' </summary>
    Private Shared Sub AddLanguage(ByVal oForm As frmLangDefSetup, ByVal sName As String)
        Dim loCombo As ComboBox = Ctl(Of ComboBox)(oForm, "cboLangID")
        Ctl(Of Button)(oForm, "cmdAdd").PerformClick()
        loCombo.SelectedIndex = loCombo.FindStringExact(sName)
        Ctl(Of Button)(oForm, "cmdAccept").PerformClick()
    End Sub

    <Fact>
    Public Sub SetupAddsChangesAndDeletesLanguagesInTheConfigurationFile()
        ' Only slots 1 and 5 are filled, which leaves slots 2 to 4 free for the languages added
        ' below.
        Dim lsExe As String = NewConfig("LangId1", "ENG", "LangName1", "English", "FontName1", "MS Sans Serif",
                                        "FontSize1", "8", "FontCharSet1", "0",
                                        "LangId5", "RUS", "LangName5", "Russian", "FontName5", "Arial",
                                        "FontSize5", "10", "FontCharSet5", "204")
        Dim loLang As New ClsLangMaint

        DriveModal(Of frmLangDefSetup)(
            Sub() loLang.LanguageSetup(),
            Sub(oForm)
                Assert.Equal("Language Setup", oForm.Text)
                AddLanguage(oForm, "French")
                AddLanguage(oForm, "German")

                PickLanguage(oForm, "French")
                ' The name box is made the active control before its text changes, as it would be
                ' when a user types into it.
                oForm.ActiveControl = Ctl(Of TextBox)(oForm, "txtLangName")
                Ctl(Of TextBox)(oForm, "txtLangName").Text = "Francais"
                Ctl(Of Button)(oForm, "cmdAccept").PerformClick()

                PickLanguage(oForm, "Russian")
                oForm.ActiveControl = Ctl(Of TextBox)(oForm, "txtLangName")
                Ctl(Of TextBox)(oForm, "txtLangName").Text = "Russkiy"
                Ctl(Of Button)(oForm, "cmdAccept").PerformClick()

                PickLanguage(oForm, "German")
                Ctl(Of Button)(oForm, "cmdDelete").PerformClick()

                PickLanguage(oForm, "English")
                ' English is the one language whose Delete button stays disabled.
                Assert.False(Ctl(Of Button)(oForm, "cmdDelete").Enabled)
            End Sub)

        Assert.Equal("ENG", ConfigValue(lsExe, "LangId1"))
        ' French was stored in slot 2, the first free slot after English, and its rename to
        ' "Francais" was written there.
        Assert.Equal("FRE", ConfigValue(lsExe, "LangId2"))
        Assert.Equal("Francais", ConfigValue(lsExe, "LangName2"))
        ' A newly added language gets MS Sans Serif as its font.
        Assert.Equal("MS Sans Serif", ConfigValue(lsExe, "FontName2"))
        ' German was deleted, and all of its keys are gone, so slot 3 is empty.
        Assert.Null(ConfigValue(lsExe, "LangId3"))
        Assert.Null(ConfigValue(lsExe, "LangName3"))
        Assert.Equal("Russkiy", ConfigValue(lsExe, "LangName5"))
        ' Renaming Russian changed only its name; its character set of 204 in slot 5 was kept.
        Assert.Equal("204", ConfigValue(lsExe, "FontCharSet5"))
    End Sub

    <Fact>
    Public Sub SetupRefusesToAddALanguageAlreadyDefined()
        Dim lsExe As String = EnglishFrenchConfig()
        Dim loLang As New ClsLangMaint
        Dim liBoxes As Integer

        liBoxes = DriveModal(Of frmLangDefSetup)(
            Sub() loLang.LanguageSetup(),
            Sub(oForm) AddLanguage(oForm, "French")).Count

        ' Adding French, which is already defined, raises one message box and writes no new slot.
        Assert.Equal(1, liBoxes)
        Assert.Null(ConfigValue(lsExe, "LangId3"))
    End Sub

    <Fact>
    Public Sub SelectionSavesTheCurrentLanguagePointerAndLoadReadsItBack()
        Dim lsExe As String = EnglishFrenchConfig()
        Dim loLang As New ClsLangMaint
        Dim lsShown As String = Nothing

        ' The selection form opens showing the current language, so English is set as current
        ' first.
        loLang.LanguageID = "ENG"
        DriveModal(Of frmLangDefSetup)(
            Sub() loLang.LanguageSelection(),
            Sub(oForm)
                Assert.Equal("Language Selection", oForm.Text)
                ' In selection mode the form hides its setup buttons, including Add.
                Assert.False(Ctl(Of Button)(oForm, "cmdAdd").Visible)
                lsShown = Ctl(Of ComboBox)(oForm, "cboLanguage").Text
                PickLanguage(oForm, "French")
                Ctl(Of Button)(oForm, "cmdAccept").PerformClick()
            End Sub)

        Assert.Equal("English", lsShown)
        ' Accepting French saves its slot number, 2, as the start pointer.
        Assert.Equal("2", ConfigValue(lsExe, "StartLangPtr"))
        Assert.Equal("FRE", loLang.LanguageID)

        ' English is put back in the Shared field before the new instance loads, so the French
        ' result below can only come from the saved pointer.
        loLang.LanguageID = "ENG"
        loLang = New ClsLangMaint
        loLang.LoadLangDefinitions()
        Assert.Equal("FRE", loLang.LanguageID)
        Assert.Equal("French", loLang.LanguageName)
    End Sub

    <Fact>
    Public Sub EnglishCannotBeDeleted()
        Dim lsExe As String = EnglishFrenchConfig()
        Dim loLang As New ClsLangMaint

        loLang.LoadLangDefinitions()
        loLang.LanguageID = "ENG"
        ' DeleteLanguage refuses English: slot 1 keeps both its ID and its name.
        loLang.DeleteLanguage()

        Assert.Equal("ENG", ConfigValue(lsExe, "LangId1"))
        Assert.Equal("English", ConfigValue(lsExe, "LangName1"))
    End Sub

    <Fact>
    Public Sub WithoutDefinitionsOrWithAPointerToAnEmptySlotEnglishIsCurrent()
        Dim loLang As New ClsLangMaint

        ' A configuration with no appSettings at all.
        NewConfig()
        loLang.LanguageID = "FRE"
        loLang.LoadLangDefinitions()
        ' With no definitions, the French preset is replaced by English, with the default font MS
        ' Sans Serif at size 8.
        Assert.Equal("ENG", loLang.LanguageID)
        Assert.Equal("MS Sans Serif", loLang.FontName)
        Assert.Equal(8, loLang.FontSize)

        ' The pointer names slot 5, but only slots 1 and 2 are defined here.
        EnglishFrenchConfig("StartLangPtr", "5")
        loLang.LanguageID = "FRE"
        loLang.LoadLangDefinitions()
        ' A pointer to an empty slot falls back to English as well.
        Assert.Equal("ENG", loLang.LanguageID)
        Assert.Equal("English", loLang.LanguageName)
    End Sub

End Class
