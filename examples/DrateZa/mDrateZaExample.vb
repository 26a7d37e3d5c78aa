''' <summary>
''' An example host of DrateZa. It sets ClsLangMaint up with its program ID, its language file
''' folder and its configuration file, takes the texts of its window from its language file, and
''' opens language setup, language selection and the message editor.
''' </summary>
Module mDrateZaExample

    ''' <summary>
    ''' The program ID names the language files: EXAMPLEENG.LANG, EXAMPLEFRE.LANG ...
    ''' </summary>
    Private Const msPROGRAMID As String = "EXAMPLE"

    Private moLangMaint As New DrateZa.ClsLangMaint
    Private moForm As New Form
    Private moButtons(2) As Button

    Sub Main()
        Dim i As Integer

        Application.EnableVisualStyles()
        With moLangMaint
            .ProgramID = msPROGRAMID
            .LanguageFilePath = Path.Combine(Application.StartupPath, "LanguageFile")
            ' The languages and the current one are kept in DrateZaExample.exe.config.
            .ClientConfigPath = Application.ExecutablePath
        End With
        ' The dialogs take this window's icon.
        DrateZa.ClsLangMaint.FormIcon = moForm
        If Not File.Exists(Path.Combine(moLangMaint.LanguageFilePath, msPROGRAMID & "ENG.LANG")) Then WriteEnglishFile()

        moForm.ClientSize = New Size(300, 130)
        moForm.StartPosition = FormStartPosition.CenterScreen
        For i = 0 To 2
            moButtons(i) = New Button
            moButtons(i).SetBounds(20, 15 + 35 * i, 260, 28)
            moForm.Controls.Add(moButtons(i))
        Next
        AddHandler moButtons(0).Click, Sub() ShowAndReload(AddressOf moLangMaint.LanguageSetup)
        AddHandler moButtons(1).Click, Sub() ShowAndReload(AddressOf moLangMaint.LanguageSelection)
        AddHandler moButtons(2).Click, Sub() ShowAndReload(AddressOf moLangMaint.ShowEditor)
        LoadLanguage()
        Application.Run(moForm)
    End Sub

    ''' <summary>
    ''' Shows a DrateZa dialog, then loads the language again: the dialog may have changed the
    ''' current language, its font or its messages.
    ''' </summary>
    Private Sub ShowAndReload(ByVal oShow As Action)
        oShow()
        LoadLanguage()
    End Sub

    ''' <summary>
    ''' Loads the current language and its messages and puts them on the window.
    ''' </summary>
    Private Sub LoadLanguage()
        Dim i As Integer

        With moLangMaint
            .LoadLangDefinitions()
            If .LoadLanguageFileNewFormat() Then
                moForm.Font = New Font(.FontName, .FontSize)
                moForm.Text = .GetLanguageString("1") & " - " & .LanguageName
                For i = 0 To 2
                    moButtons(i).Text = .GetLanguageString(CStr(i + 2))
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' The host's English messages, written on the first run. Translations are made from a copy
    ''' of this file in the message editor.
    ''' </summary>
    Private Sub WriteEnglishFile()
        Dim lasTexts() As String = {"DrateZa example", "Language setup", "Language selection", "Message editor"}
        Dim laMessages(lasTexts.Length) As DrateZa.ClsLangMaint.MessageRcd
        Dim i As Integer

        For i = 1 To lasTexts.Length
            laMessages(i).MessageID = i
            laMessages(i).MessageDate = Today
            laMessages(i).Message = lasTexts(i - 1).ToCharArray
        Next
        Directory.CreateDirectory(moLangMaint.LanguageFilePath)
        With New DrateZa.ClsLangMaint
            .ProgramID = msPROGRAMID
            .mbCreateNewFile = True
            .mnVersionNo = 1
            .Messages = laMessages
            .LanguageFile = Path.Combine(moLangMaint.LanguageFilePath, msPROGRAMID & "ENG.LANG")
            .SaveLanguageFile()
        End With
    End Sub

End Module
