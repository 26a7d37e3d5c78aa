Imports BradeVik

''' <summary>
''' Tests that use the host's configuration file or the shared language settings run one after
''' another in this collection.
''' </summary>
<CollectionDefinition("Host settings")>
Public Class HostSettingsCollection
    Implements ICollectionFixture(Of HostSettingsFixture)
End Class

''' <summary>
''' The test host starts from the dotnet SDK's folder, so the language file is taken from
''' LanguageFile beside the test assembly, where the build puts it for a host. The configuration
''' file is put back as it was once the collection is done.
''' </summary>
Public Class HostSettingsFixture
    Implements IDisposable

    Public Shared ReadOnly LanguageFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LanguageFile")
    Private ReadOnly msConfigFile As String
    Private ReadOnly msConfigText As String

    Public Sub New()
        msConfigFile = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).FilePath
        msConfigText = File.ReadAllText(msConfigFile)
        cLangInitialize.LanguageFilePath = LanguageFolder
        cLangInitialize.LanguageLoaded = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.SetAttributes(msConfigFile, FileAttributes.Normal)
        File.WriteAllText(msConfigFile, msConfigText)
        If Directory.Exists(LogFolder) Then Directory.Delete(LogFolder, True)
    End Sub
End Class

''' <summary>
''' On Mono every thread's My.Application.Log, in DrateZa and in BradeVik alike, opens the same log
''' file and holds it, so the second one to write throws. Here each of them gets a file of its own,
''' in a folder that goes when the tests end.
''' </summary>
Friend Module TestLogs
    Friend ReadOnly LogFolder As String = Path.Combine(Path.GetTempPath(), "BradeVikTestLogs-" & Process.GetCurrentProcess.Id)

    Friend Sub UseOwnLogFiles()
        UseOwnLogFile(BradeVik.My.MyProject.Application.Log.DefaultFileLogWriter)
        UseOwnLogFile(DrateZa.My.MyProject.Application.Log.DefaultFileLogWriter)
    End Sub

    Private Sub UseOwnLogFile(ByVal oWriter As Microsoft.VisualBasic.Logging.FileLogTraceListener)
        If oWriter.CustomLocation = LogFolder Then Exit Sub
        Directory.CreateDirectory(LogFolder)
        oWriter.Location = Microsoft.VisualBasic.Logging.LogFileLocation.Custom
        oWriter.CustomLocation = LogFolder
        oWriter.BaseFileName = Guid.NewGuid.ToString("N")
    End Sub
End Module

<Collection("Host settings")>
Public Class LangInitializeTests

    Public Sub New()
        UseOwnLogFiles()
    End Sub

    <Fact>
    Public Sub LoadLanguage_ReadsTheEnglishMessages()
        cLangInitialize.LanguageLoaded = False
        Assert.True(cLangInitialize.LoadLanguage())
        Assert.Equal("ENG", cLangInitialize.LanguageId)
        Assert.Equal("User Name", cLangInitialize.GetLangString("62"))
        Assert.Equal("System Details", cLangInitialize.GetLangString("125"))
        ' past the last message, and text that is not a number
        Assert.Equal("", cLangInitialize.GetLangString("126"))
        Assert.Equal("Invalid Password.", cLangInitialize.GetLangString("Invalid Password."))
    End Sub

    <Fact>
    Public Sub GetLangString_WithoutTheFile_GivesEmptyNumbersAndTextAsGiven()
        Dim sEmptyFolder As String = NewFolder()
        cLangInitialize.LanguageFilePath = sEmptyFolder
        cLangInitialize.LanguageLoaded = False
        Try
            Assert.False(cLangInitialize.LoadLanguage())
            Assert.Equal("", cLangInitialize.GetLangString("62"))
            Assert.Equal("Invalid User Name.", cLangInitialize.GetLangString("Invalid User Name."))
            Assert.False(cLangInitialize.LanguageLoaded)
        Finally
            cLangInitialize.LanguageFilePath = HostSettingsFixture.LanguageFolder
            cLangInitialize.LanguageLoaded = False
            Directory.Delete(sEmptyFolder)
        End Try
    End Sub
End Class
