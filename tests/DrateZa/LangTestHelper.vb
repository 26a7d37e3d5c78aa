Imports DrateZa

''' <summary>
''' ClsLangMaint keeps the current language, the configuration path and the host objects in Shared
''' fields, so every DrateZa test runs in this one collection. The host's colour settings handed to
''' the editor write the host's configuration file, which is put back as it was afterwards.
''' </summary>
<CollectionDefinition("DrateZa")>
Public Class DrateZaCollection
    Implements ICollectionFixture(Of HostSettingsFixture)
End Class

''' <summary>
''' Folders, configuration files, language files and modal forms for the DrateZa tests;
''' NewFolder, DriveModal and Ctl serve the other tests too.
''' </summary>
Friend Module LangTestHelper

    ''' <summary>
    ''' A new empty folder under the temp folder.
    ''' </summary>
    Friend Function NewFolder() As String
        Dim lsPath As String = Path.Combine(Path.GetTempPath(), "DrateZa" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(lsPath)
        Return lsPath
    End Function

    ''' <summary>
    ''' Creates an executable path with a .config file holding the given appSettings (key, value,
    ''' key, value ...), points ClsLangMaint at it and returns the path.
    ''' </summary>
    Friend Function NewConfig(ByVal ParamArray asKeyValues() As String) As String
        Dim lsExe As String = Path.Combine(NewFolder(), "Lang.exe")
        Dim loText As New System.Text.StringBuilder
        Dim i As Integer

        loText.AppendLine("<?xml version=""1.0"" encoding=""utf-8""?>")
        loText.AppendLine("<configuration><appSettings>")
        For i = 0 To asKeyValues.Length - 1 Step 2
            loText.AppendLine("<add key=""" & asKeyValues(i) & """ value=""" & asKeyValues(i + 1) & """ />")
        Next
        loText.AppendLine("</appSettings></configuration>")
        File.WriteAllText(lsExe, "")
        File.WriteAllText(lsExe & ".config", loText.ToString)

        Dim loLang As New ClsLangMaint
        loLang.ClientConfigPath = lsExe
        Return lsExe
    End Function

    ''' <summary>
    ''' The configuration file's English and French definitions in slots 1 and 2.
    ''' </summary>
    Friend Function EnglishFrenchConfig(ByVal ParamArray asMore() As String) As String
        Dim lasKeys As New List(Of String) From {
            "LangId1", "ENG", "LangName1", "English", "FontName1", "MS Sans Serif", "FontSize1", "8", "FontCharSet1", "0",
            "LangId2", "FRE", "LangName2", "French", "FontName2", "MS Sans Serif", "FontSize2", "8", "FontCharSet2", "0"}
        lasKeys.AddRange(asMore)
        Return NewConfig(lasKeys.ToArray)
    End Function

    ''' <summary>
    ''' An appSettings value of the configuration file, or Nothing when the key is missing.
    ''' </summary>
    Friend Function ConfigValue(ByVal sExe As String, ByVal sKey As String) As String
        Dim loSetting As System.Configuration.KeyValueConfigurationElement
        loSetting = System.Configuration.ConfigurationManager.OpenExeConfiguration(sExe).AppSettings.Settings(sKey)
        If loSetting Is Nothing Then Return Nothing
        Return loSetting.Value
    End Function

    ''' <summary>
    ''' Writes a language file through SaveLanguageFile with messages 1 to n and returns its path.
    ''' </summary>
    Friend Function WriteLangFile(ByVal sFile As String, ByVal ParamArray asMessages() As String) As String
        Dim loLang As New ClsLangMaint
        Dim laMessages(asMessages.Length) As ClsLangMaint.MessageRcd
        Dim i As Integer

        For i = 1 To asMessages.Length
            laMessages(i).MessageID = i
            laMessages(i).MessageDate = New Date(2020, 1, i)
            laMessages(i).Message = asMessages(i - 1).ToCharArray
        Next
        loLang.Messages = laMessages
        loLang.LanguageFile = sFile
        loLang.LanguageFileID = "GENUT"
        Assert.True(loLang.SaveLanguageFile())
        Return sFile
    End Function

    ''' <summary>
    ''' Loads GENUT&lt;sLangId&gt;.LANG from sFolder the way the program does.
    ''' </summary>
    Friend Function LoadLang(ByVal sFolder As String, ByVal sLangId As String) As ClsLangMaint
        Dim loLang As New ClsLangMaint
        loLang.ProgramID = "GENUT"
        loLang.LanguageID = sLangId
        loLang.LanguageFilePath = sFolder
        Assert.True(loLang.LoadLanguageFileNewFormat())
        Return loLang
    End Function

    ''' <summary>
    ''' Runs oShow, which shows a form of type T modally, and drives that form from a timer with
    ''' oDrive. The form is closed afterwards, and a failure inside oDrive is thrown here. Message
    ''' boxes the code opens on the way, even inside oDrive, are answered OK, and their texts are
    ''' returned. With bExpectForm False, oShow need not show the form.
    ''' </summary>
    Friend Function DriveModal(Of T As Form)(ByVal oShow As Action, ByVal oDrive As Action(Of T), Optional ByVal bExpectForm As Boolean = True) As List(Of String)
        Dim loTimer As New Timer
        Dim loError As Exception = Nothing
        Dim lbDone As Boolean = False
        Dim loBoxes As List(Of String)

        loTimer.Interval = 50
        AddHandler loTimer.Tick,
            Sub()
                Dim loForm As Form
                For Each loForm In Application.OpenForms
                    If TypeOf loForm Is T Then
                        loTimer.Stop()
                        lbDone = True
                        Try
                            oDrive(CType(loForm, T))
                        Catch ex As Exception
                            loError = ex
                        Finally
                            loForm.Close()
                        End Try
                        Exit Sub
                    End If
                Next
            End Sub
        loTimer.Start()
        Try
            loBoxes = AnswerMessageBoxes(DialogResult.OK, oShow)
        Finally
            loTimer.Stop()
            loTimer.Dispose()
        End Try
        If loError IsNot Nothing Then Throw New Exception(loError.Message, loError)
        If bExpectForm Then Assert.True(lbDone, "The form was not shown")
        Return loBoxes
    End Function

    ''' <summary>
    ''' A control of the form found by name.
    ''' </summary>
    Friend Function Ctl(Of T As Control)(ByVal oForm As Form, ByVal sName As String) As T
        Return CType(oForm.Controls.Find(sName, True)(0), T)
    End Function

End Module
