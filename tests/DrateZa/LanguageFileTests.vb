Imports DrateZa

''' <summary>
''' Language message files written by SaveLanguageFile and read back by LoadLanguageFileNewFormat,
''' and GetLanguageString on what was read.
''' </summary>
<Collection("DrateZa")>
Public Class LanguageFileTests

    ''' <summary>
    ''' Header of a .LANG file, then one record per message.
    ''' </summary>
    Private Const miHEADER As Integer = 26
    ''' <summary>
    ''' Each .LANG file is a 26-byte header followed by one 170-byte record per message, so a file
    ''' of three messages is 26 + 3 × 170 = 536 bytes long.
    ''' </summary>
    Private Const miRECORD As Integer = 170

    <Fact>
    Public Sub SavedFileIsReadBack()
        Dim lsFolder As String = NewFolder()
        Dim lsFile As String
        Dim loLang As ClsLangMaint

        lsFile = WriteLangFile(lsFolder & "\GENUTENG.LANG", "File", "Edit", "View")
        ' Three messages saved give three records, so the length must be exactly the header plus 3
        ' × miRECORD.
        Assert.Equal(miHEADER + 3 * miRECORD, FileLen(lsFile))

        loLang = LoadLang(lsFolder, "ENG")
        ' Message IDs are passed to GetLanguageString as text, and each ID picks the message of
        ' that number.
        Assert.Equal("Edit", loLang.GetLanguageString("2"))
        Assert.Equal("View", loLang.GetLanguageString("3"))
        ' The display string built on load starts with the LanguageFileID given at save ("GENUT")
        ' and ends with a version of 0.00, because WriteLangFile sets no version.
        Assert.StartsWith("GENUT :", loLang.msDisplayString)
        Assert.EndsWith("Version: 0.00", loLang.msDisplayString)
        ' Messages is indexed by message ID, and the date WriteLangFile gave message 2 survives
        ' the save and load.
        Assert.Equal(New Date(2020, 1, 2), loLang.Messages(2).MessageDate)
    End Sub

    <Fact>
    Public Sub OldLngFileIsReadFromAnyFolderAndSavedAsTheLangFileOfTheNextStart()
        Dim lsFolder As String = NewFolder()
        Dim lsFile As String = WriteLangFile(lsFolder & "\GENUTENG.LANG", "File", "Edit")
        Dim labNew() As Byte = File.ReadAllBytes(lsFile)
        Dim labOld As New List(Of Byte)(labNew)
        Dim loLang As New ClsLangMaint

        ' The old layout is the new one without the version label and number.
        labOld.RemoveRange(10, 12)
        ' With the .LANG deleted, only the old-layout .lng file is left, so LoadLanguageFile has
        ' to read that one.
        File.Delete(lsFile)
        File.WriteAllBytes(Path.Combine(lsFolder, "GENUTENG.lng"), labOld.ToArray)
        loLang.ProgramID = "GENUT"
        loLang.LanguageID = "ENG"
        loLang.LanguageFilePath = lsFolder
        ' Loading the old file must open no message box; the helper would answer any box OK and
        ' return its text, and the list must be empty.
        Assert.Empty(AnswerMessageBoxes(DialogResult.OK, Sub() Assert.True(loLang.LoadLanguageFile())))
        ' LanguageFile is never set here, so this save only reaches lsFile if the load of the .lng
        ' file pointed the object at the .LANG name.
        Assert.True(loLang.SaveLanguageFile())

        ' Byte-for-byte equality means the save writes back the 12 bytes the old layout lacks,
        ' with the same values SaveLanguageFile first wrote.
        Assert.Equal(labNew, File.ReadAllBytes(lsFile))
        Assert.Equal("Edit", LoadLang(lsFolder, "ENG").GetLanguageString("2"))
    End Sub

    <Fact>
    Public Sub GetLanguageStringGivesTheMessageTextAsItIsOrNothingAboveTheCount()
        Dim lsFolder As String = NewFolder()
        Dim loLang As ClsLangMaint

        WriteLangFile(lsFolder & "\GENUTENG.LANG", "File", "Edit")
        loLang = LoadLang(lsFolder, "ENG")

        Assert.Equal("File", loLang.GetLanguageString("1"))
        ' A key that is not a number comes back unchanged.
        Assert.Equal("Save as", loLang.GetLanguageString("Save as"))
        ' Only two messages exist, so number 3 is above the count and gives an empty string.
        Assert.Equal("", loLang.GetLanguageString("3"))
    End Sub

    <Fact>
    Public Sub ShorterTranslationTakesTheMissingMessagesFromEnglish()
        Dim lsFolder As String = NewFolder()
        Dim lsFrench As String
        Dim loLang As ClsLangMaint

        WriteLangFile(lsFolder & "\GENUTENG.LANG", "File", "Edit", "View")
        lsFrench = WriteLangFile(lsFolder & "\GENUTFRE.LANG", "Fichier", "Edition")

        loLang = LoadLang(lsFolder, "FRE")
        Assert.Equal("Edition", loLang.GetLanguageString("2"))
        ' The French file has only two messages, so message 3 is taken from the English file.
        Assert.Equal("View", loLang.GetLanguageString("3"))
        ' After the merge, the table holds one row per message, three in all.
        Assert.Equal(3, loLang.mFillDataTable.Rows.Count)
        ' The merged message is written into the translation.
        Assert.Equal(miHEADER + 3 * miRECORD, FileLen(lsFrench))
        ' The current language is held in a Shared field, so it is set back to English here for
        ' the tests that run after this one in the collection.
        loLang.LanguageID = "ENG"
    End Sub

    <Fact>
    Public Sub MissingTranslationFallsBackToEnglishAndSavesThePointer()
        Dim lsFolder As String = NewFolder()
        ' StartLangPtr 2 points at slot 2, which is French.
        Dim lsExe As String = EnglishFrenchConfig("StartLangPtr", "2")
        Dim loLang As New ClsLangMaint

        WriteLangFile(lsFolder & "\GENUTENG.LANG", "File", "Edit")
        ' LoadLangDefinitions reads the pointer, so French becomes the current language.
        loLang.LoadLangDefinitions()
        Assert.Equal("FRE", loLang.LanguageID)
        loLang.ProgramID = "GENUT"
        loLang.LanguageFilePath = lsFolder

        ' No GENUTFRE.LANG exists in the folder, so the load falls back to the English file and
        ' switches the current language to ENG.
        Assert.True(loLang.LoadLanguageFileNewFormat())
        Assert.Equal("ENG", loLang.LanguageID)
        Assert.Equal("Edit", loLang.GetLanguageString("2"))
        ' The fallback also writes slot 1 back as the start pointer, so the next start goes
        ' straight to English.
        Assert.Equal("1", ConfigValue(lsExe, "StartLangPtr"))
    End Sub

    <Fact>
    Public Sub TranslationsMayRepeatAMessageButEnglishMayNot()
        Dim lsFolder As String = NewFolder()
        Dim loLang As ClsLangMaint = Nothing
        ' This is the text an English load puts in place of message 2 when message 2 repeats an
        ' earlier one.
        Dim lsMarker As String = "*** Duplicate message found hence Removed 2"

        WriteLangFile(lsFolder & "\GENUTFRE.LANG", "Oui", "Oui")
        ' A French file with a repeated message loads with no message box and keeps both copies.
        Assert.Equal(0, AnswerMessageBoxes(DialogResult.OK, Sub() loLang = LoadLang(lsFolder, "FRE")).Count)
        Assert.Equal("Oui", loLang.GetLanguageString("2"))

        WriteLangFile(lsFolder & "\GENUTENG.LANG", "Yes", "Yes")
        ' The English duplicate raises exactly one message box, which the helper answers OK.
        Assert.Equal(1, AnswerMessageBoxes(DialogResult.OK, Sub() loLang = LoadLang(lsFolder, "ENG")).Count)
        Assert.Equal(lsMarker, loLang.GetLanguageString("2"))
        ' The marker is saved, so the file loads without a duplicate next time.
        Assert.Equal(0, AnswerMessageBoxes(DialogResult.OK, Sub() loLang = LoadLang(lsFolder, "ENG")).Count)
        Assert.Equal(lsMarker, loLang.GetLanguageString("2"))
    End Sub

    <Fact>
    Public Sub SaveDropsTrailingBlankMessagesAndCutsLongOnes()
        Dim lsFolder As String = NewFolder()
        Dim lsLong As String = New String("x"c, 100)
        Dim lsFile As String
        Dim loLang As ClsLangMaint

        ' Of the five messages, the trailing " " and "" are dropped, but the blank message 2 stays
        ' because "Two" follows it, which leaves three records.
        lsFile = WriteLangFile(lsFolder & "\GENUTENG.LANG", lsLong, "", "Two", " ", "")
        Assert.Equal(miHEADER + 3 * miRECORD, FileLen(lsFile))

        loLang = LoadLang(lsFolder, "ENG")
        ' The 100-character message is cut to its first 80 characters on save.
        Assert.Equal(New String("x"c, 80), loLang.GetLanguageString("1"))
        Assert.Equal("Two", loLang.GetLanguageString("3"))
    End Sub

    <Fact>
    Public Sub SaveWithEveryMessageBlankLeavesNoFile()
        Dim lsFile As String = WriteLangFile(NewFolder() & "\GENUTENG.LANG", "File")
        ' Slots 0 to 2 exist. Only slot 1 gets text, and that text is all spaces, so no message
        ' has any content.
        Dim laMessages(2) As ClsLangMaint.MessageRcd
        Dim loLang As New ClsLangMaint

        laMessages(1).Message = "  ".ToCharArray
        loLang.Messages = laMessages
        loLang.LanguageFile = lsFile
        loLang.LanguageFileID = "GENUT"
        ' The save fails, and the file written above is deleted rather than left with its old
        ' content.
        Assert.False(loLang.SaveLanguageFile())
        Assert.False(File.Exists(lsFile))
    End Sub

    <Fact>
    Public Sub SaveNeedsAFileIdAndANewFileTakesTheProgramId()
        Dim lsFile As String = Path.Combine(NewFolder(), "GENUTENG.LANG")
        Dim laMessages(1) As ClsLangMaint.MessageRcd
        Dim loLang As New ClsLangMaint

        laMessages(1).Message = "File".ToCharArray
        loLang.Messages = laMessages
        loLang.LanguageFile = lsFile
        ' With neither a LanguageFileID nor mbCreateNewFile set, the save fails and writes
        ' nothing.
        Assert.False(loLang.SaveLanguageFile())
        Assert.False(File.Exists(lsFile))

        loLang.ProgramID = "PROGRAMID"
        ' With mbCreateNewFile set, the save takes its file ID from ProgramID instead.
        loLang.mbCreateNewFile = True
        Assert.True(loLang.SaveLanguageFile())
        ' The ID is cut to 8 characters: "PROGRAMID" becomes "PROGRAMI".
        Assert.Equal("PROGRAMI", loLang.LanguageFileID)
        ' LoadLang finds the file by the name GENUTENG.LANG, but the display string shows the ID
        ' stored inside the file.
        Assert.StartsWith("PROGRAMI :", LoadLang(Path.GetDirectoryName(lsFile), "ENG").msDisplayString)
    End Sub

End Class
