' Holds report layout settings in shared fields and stores them in the appSettings section of the
' executable's configuration file. The settings are the user name, header text, customer logo path
' and alignment, header and detail fonts and colours, and the page-number and date flags.
' GetReportSettings loads each key through ReadFromConfig, which reopens the configuration on
' every lookup, and builds fonts through GetFont, which returns its result in the shared moFont
' field. SaveReportSetup writes each field through WriteSettingToConfig, which replaces one key
' and saves the file per call. The visibility arrays are filled by the constructor and exposed
' through indexed properties, so callers can choose which parts of frmReportSetup are shown.
Option Strict Off
Option Explicit On

Imports System.Configuration
Imports System.IO
Imports System.Drawing
Imports BradeVik.mCommonGlobals
Imports BradeVik.mGlobal
Imports System.Data.Odbc
Imports System.Windows.Forms

''' <summary>
''' Every field is Shared, so all instances and callers see the same settings; an instance matters
''' only because its constructor resets the visibility flags.
''' </summary>
Public Class cReportSetup

    'member variables
    Private Shared moConfig As Configuration
    Private Shared moFormIcon As Form
    Private Shared msCaption As String
    ''' <summary>
    ''' Set only in the Catch of SaveReportSetup; a later successful save does not clear it.
    ''' </summary>
    Private Shared msErrorMsg As String
    ''' <summary>
    ''' Scratch result of GetFont; callers copy it into moHeaderFont or moDetailFont right after
    ''' each call, because the next GetFont call replaces it.
    ''' </summary>
    Private Shared moFont As Font
    'variables to store report settings
    Private Shared msUserName As String
    Private Shared msHeaderInfo As String
    Private Shared msCustomerLogoFilePath As String
    ''' <summary>
    ''' Stored in the file as its integer value and converted back with CInt when loaded.
    ''' </summary>
    Private Shared moCustomerLogoAlignment As Alignments
    Private Shared moHeaderFont As Font
    ''' <summary>
    ''' Stored as the signed integer from Color.ToArgb and rebuilt with Color.FromArgb, so opaque
    ''' black round-trips as -16777216.
    ''' </summary>
    Private Shared moHeaderFontColor As System.Drawing.Color
    Private Shared moDetailFont As Font
    Private Shared moDetailFontColor As System.Drawing.Color
    ''' <summary>
    ''' Written as "True" or "False" by CStr and read back with CBool.
    ''' </summary>
    Private Shared mbDisplayPageNo As Boolean
    Private Shared mbDisplayDate As Boolean

    'constants
    Private Const msKeyUserName As String = "UserName"
    ''' <summary>
    ''' Key names in appSettings; SaveReportSetup writes all fourteen and GetReportSettings reads
    ''' the same fourteen, so renaming one leaves values already in existing files unread.
    ''' </summary>
    Private Const msKeyHeaderInfo As String = "HeaderInfo"
    Private Const msKeyCustLogoFilePath As String = "CustomerLogoFilePath"
    Private Const msKeyCustLogoAlignment As String = "CustomerLogoAlignment"
    Private Const msKeyHeaderFontName As String = "HeaderFontName"
    Private Const msKeyHeaderFontSize As String = "HeaderFontSize"
    Private Const msKeyHeaderFontStyle As String = "HeaderFontStyle"
    Private Const msKeyHeaderFontColor As String = "HeaderFontColor"
    Private Const msKeyDetailFontName As String = "DetailFontName"
    Private Const msKeyDetailFontSize As String = "DetailFontSize"
    Private Const msKeyDetailFontStyle As String = "DetailFontStyle"
    Private Const msKeyDetailFontColor As String = "DetailFontColor"
    Private Const msKeyDisplayPageNo As String = "DisplayPageNo"
    Private Const msKeyDisplayDate As String = "DisplayDate"

    ''' <summary>
    ''' Shared handler used by most methods, while ReadFromConfig and WriteSettingToConfig each
    ''' create their own with logging and messages switched on.
    ''' </summary>
    Private Shared mocException As cException = New cException

    'array to store the visible states of the options of the frmReportSetup, Default = visible
    'which will in turn be used in displaying the designated frames/controls of the frmReportSetup
    Private Shared mbVisibleReportSetupOptions(6) As Boolean
    ''' <summary>
    ''' Both arrays are indexed directly by enum values: bounds 6 and 3 give indices 0 to 6 and 0 to
    ''' 3, and a value outside those ranges throws IndexOutOfRangeException in the properties below.
    ''' </summary>
    Private Shared mbVisibleCustomerLogoAlignOptions(3) As Boolean

    ''' <summary>
    ''' An instance constructor that writes Shared arrays: the flags stay False until some code
    ''' creates a cReportSetup, and each new instance sets these entries back to True, discarding
    ''' any False set earlier through the properties.
    ''' </summary>
    Sub New()
        mbVisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.UserName) = True
        mbVisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.CustomerLogo) = True
        mbVisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.HeaderInfo) = True
        mbVisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.HeaderFont) = True
        mbVisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.DetailFont) = True
        mbVisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.DisplayPageOptions) = True

        mbVisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.LeftAlign) = True
        mbVisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.CenterAlign) = True
        mbVisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.RightAlign) = True
    End Sub

    ''' <summary>
    ''' The enum value is used as the array index itself, with no mapping between options and slots.
    ''' </summary>
    Public Shared Property VisibleReportSetupOptions(ByVal uiReportSetupOptions As mGlobal.EnumReportSetupOptions) As Boolean
        Get
            Return mbVisibleReportSetupOptions(uiReportSetupOptions)
        End Get
        Set(ByVal Value As Boolean)
            mbVisibleReportSetupOptions(uiReportSetupOptions) = Value
        End Set
    End Property

    Public Shared Property VisibleCustomerLogoAlignOptions(ByVal uiCustLogoAlignOptions As mCommonGlobals.Alignments) As Boolean
        Get
            Return mbVisibleCustomerLogoAlignOptions(uiCustLogoAlignOptions)
        End Get
        Set(ByVal Value As Boolean)
            mbVisibleCustomerLogoAlignOptions(uiCustLogoAlignOptions) = Value
        End Set
    End Property

    ''' <summary>
    ''' ShowDialog blocks until the user closes the form, and a form shown that way is only hidden
    ''' on close, so it is disposed here once the call returns.
    ''' </summary>
    Public Sub ShowEditor_ReportSetup()
        Try
            'show report setup dialog box
            Dim oReportSetup As frmReportSetup = New frmReportSetup
            With oReportSetup
                .ShowInTaskbar = False
                .ShowDialog()
            End With
            oReportSetup.Dispose()
            oReportSetup = Nothing
        Catch oExcep As Exception
            ' Errors from building or showing the form go to the shared handler, and the method
            ' returns normally.
            mocException.HandleException(oExcep)
        End Try
    End Sub

    Public Shared Property UserName() As String
        Get
            Return (msUserName)
        End Get
        Set(ByVal Value As String)
            msUserName = Value
        End Set
    End Property

    Public Shared Property HeaderInfo() As String
        Get
            Return (msHeaderInfo)
        End Get
        Set(ByVal Value As String)
            msHeaderInfo = Value
        End Set
    End Property

    Public Shared Property CustomerLogoFilePath() As String
        Get
            Return (msCustomerLogoFilePath)
        End Get
        Set(ByVal Value As String)
            msCustomerLogoFilePath = Value
        End Set
    End Property

    Public Shared Property CustomerLogoAlignment() As mCommonGlobals.Alignments
        Get
            Return (moCustomerLogoAlignment)
        End Get
        Set(ByVal Value As mCommonGlobals.Alignments)
            moCustomerLogoAlignment = Value
        End Set
    End Property

    Public Shared Property DisplayPageNo() As Boolean
        Get
            Return (mbDisplayPageNo)
        End Get
        Set(ByVal Value As Boolean)
            mbDisplayPageNo = Value
        End Set
    End Property

    Public Shared Property DisplayDate() As Boolean
        Get
            Return (mbDisplayDate)
        End Get
        Set(ByVal Value As Boolean)
            mbDisplayDate = Value
        End Set
    End Property

    Public Shared Property HeaderFont() As Font
        Get
            Return (moHeaderFont)
        End Get
        Set(ByVal Value As Font)
            moHeaderFont = Value
        End Set
    End Property

    Public Shared Property HeaderFontColor() As Color
        Get
            Return moHeaderFontColor
        End Get
        Set(ByVal Value As Color)
            moHeaderFontColor = Value
        End Set
    End Property

    Public Shared Property DetailFont() As Font
        Get
            Return (moDetailFont)
        End Get
        Set(ByVal Value As Font)
            moDetailFont = Value
        End Set
    End Property

    Public Shared Property DetailFontColor() As Color
        Get
            Return (moDetailFontColor)
        End Get
        Set(ByVal Value As Color)
            moDetailFontColor = Value
        End Set
    End Property

    'form icon
    Public Shared Property FormIcon() As Form
        Get
            Return (moFormIcon)
        End Get
        Set(ByVal Value As Form)
            moFormIcon = Value
        End Set
    End Property

    'form caption
    Public Shared Property Caption() As String
        Get
            Return (msCaption)
        End Get
        Set(ByVal Value As String)
            msCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only from outside; only SaveReportSetup assigns it.
    ''' </summary>
    Public Shared ReadOnly Property ErrorMsg() As String
        Get
            Return (msErrorMsg)
        End Get

    End Property

    ''' <summary>
    ''' Returns False when the path is missing, names a directory, or raises an exception, because
    ''' the result is set to False before File.Exists runs.
    ''' </summary>
    Friend Shared Function CheckFileExists(ByVal sFilePath As String) As Boolean
        Try
            CheckFileExists = False
            If System.IO.File.Exists(sFilePath) Then
                CheckFileExists = True
            End If
        Catch oExcep As Exception
            mocException.HandleException(oExcep)
        End Try
    End Function

    'retrieves report settings if any are available
    Public Shared Function GetReportSettings() As Boolean
        ' Order of the load: open the configuration, decide from the file's existence whether to
        ' read, then read each key and build the two fonts.
        Dim oKeyValueConfigCollection As KeyValueConfigurationCollection
        Try
            Dim sFilePath, sValue, sFontName, sFontStyle, sMsg As String
            Dim iFontSize As Single

            GetReportSettings = False
            'gets the application configuration file
            moConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            'there may be no app. config file
            If Not (moConfig Is Nothing) Then

                oKeyValueConfigCollection = moConfig.AppSettings.Settings
                sFilePath = moConfig.FilePath
                ' A missing file skips every key read and the fields keep their current values; a
                ' read-only file still allows reading, after the message is shown.
                If System.IO.File.Exists(sFilePath) Then
                    'determine if the configuration file (app.config) is write protected (ReadOnly)
                    'if it is, then show a msg; the settings are still read
                    If (System.IO.File.GetAttributes(sFilePath) And (System.IO.FileAttributes.ReadOnly)) = System.IO.FileAttributes.ReadOnly Then
                        ' The message is built from language strings 116 and 117 placed around the
                        ' file path.
                        sMsg = GetLangString(116) & " " & sFilePath & " " & GetLangString(117)
                        MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
                        GetReportSettings = True
                    Else
                        GetReportSettings = True
                    End If
                Else
                    GetReportSettings = False
                End If

                If GetReportSettings Then
                    ' ReadFromConfig clears sValue before each lookup, so an absent or empty key
                    ' leaves the matching field at its prior value instead of clearing it.
                    sValue = ""
                    ReadFromConfig(msKeyUserName, sValue)
                    If sValue <> "" Then
                        msUserName = sValue
                    End If

                    ReadFromConfig(msKeyHeaderInfo, sValue)
                    If sValue <> "" Then
                        msHeaderInfo = sValue
                    End If

                    ReadFromConfig(msKeyCustLogoFilePath, sValue)
                    If sValue <> "" Then
                        msCustomerLogoFilePath = sValue

                    End If

                    ReadFromConfig(msKeyCustLogoAlignment, sValue)
                    If sValue <> "" Then
                        ' With Option Strict Off, the integer is assigned to the Alignments enum
                        ' unchecked, so a number that matches no member is still stored.
                        moCustomerLogoAlignment = CInt(sValue)
                    End If

                    'header font stuff
                    sFontName = ""
                    ' The font parts start empty so that a missing name or size is caught by the
                    ' test below.
                    iFontSize = 0
                    sFontStyle = ""

                    ReadFromConfig(msKeyHeaderFontName, sValue)
                    If sValue <> "" Then
                        sFontName = sValue
                    End If

                    ReadFromConfig(msKeyHeaderFontSize, sValue)
                    If sValue <> "" Then
                        ' CSng parses with the current culture, the same culture CStr used when
                        ' the size was saved on that machine.
                        iFontSize = CSng(sValue)
                    End If

                    ReadFromConfig(msKeyHeaderFontStyle, sValue)
                    If sValue <> "" Then
                        sFontStyle = sValue
                    End If

                    ' The size is rounded before the test, so a stored size below 0.5 counts as
                    ' missing; name, size and style then fall back together, e.g. a saved name
                    ' with no size still gives the default name from language string 107 at 12
                    ' points.
                    If sFontName = "" Or CInt(iFontSize) = 0 Then
                        'set to default font settings
                        sFontName = GetLangString(107)
                        iFontSize = 12
                        sFontStyle = "0"
                    End If

                    ' moFont is copied at once, before the detail font call overwrites it.
                    GetFont(sFontName, iFontSize, sFontStyle)
                    moHeaderFont = moFont

                    'detail font stuff
                    sFontName = ""
                    iFontSize = 0
                    sFontStyle = ""

                    'header font color
                    ReadFromConfig(msKeyHeaderFontColor, sValue)
                    ' A colour key is read separately from the fonts, so a missing colour leaves
                    ' the previous colour while the font still gets defaults.
                    If sValue <> "" Then
                        moHeaderFontColor = System.Drawing.Color.FromArgb(CInt(sValue))
                    End If

                    ReadFromConfig(msKeyDetailFontName, sValue)
                    If sValue <> "" Then
                        sFontName = sValue
                    End If

                    ReadFromConfig(msKeyDetailFontSize, sValue)
                    If sValue <> "" Then
                        iFontSize = CSng(sValue)
                    End If

                    ReadFromConfig(msKeyDetailFontStyle, sValue)
                    If sValue <> "" Then
                        sFontStyle = sValue
                    End If

                    ' The same fallback as the header font, but with a default size of 8 points.
                    If sFontName = "" Or CInt(iFontSize) = 0 Then
                        'set to default font settings
                        sFontName = GetLangString(107)
                        iFontSize = 8
                        sFontStyle = "0"
                    End If

                    GetFont(sFontName, iFontSize, sFontStyle)
                    ' Copied immediately for the same reason as the header font.
                    moDetailFont = moFont

                    'detail font color
                    ReadFromConfig(msKeyDetailFontColor, sValue)
                    If sValue <> "" Then
                        moDetailFontColor = System.Drawing.Color.FromArgb(CInt(sValue))
                    End If

                    'display page number
                    ReadFromConfig(msKeyDisplayPageNo, sValue)
                    ' CBool accepts the "True" or "False" written by SaveReportSetup; other text
                    ' throws, the handler runs, and the keys after it stay unread.
                    If sValue <> "" Then
                        mbDisplayPageNo = CBool(sValue)
                    End If

                    ReadFromConfig(msKeyDisplayDate, sValue)
                    If sValue <> "" Then
                        mbDisplayDate = CBool(sValue)
                    End If

                End If

                oKeyValueConfigCollection = Nothing
            End If
            ' Reached whenever no exception occurs, so the result is True even when the file is
            ' absent and nothing was read; the earlier assignments only decide whether the keys
            ' are read.
            GetReportSettings = True

        Catch oExcep As Exception
            mocException.HandleException(oExcep)
        End Try
    End Function

    ''' <summary>
    ''' Maps the stored style digit to FontStyle: "0" Regular, "1" Bold, "2" Italic, "3" Bold plus
    ''' Italic, which are the numbers CStr gives for those styles when saving. An empty string or
    ''' any other value, such as "4" for Underline, leaves oFontStyle at its default, Regular.
    ''' </summary>
    Private Shared Sub GetFont(ByVal sFontName As String, ByVal iFontSize As Single, ByVal sFontStyleValue As String)

        Dim oFontStyle As System.Drawing.FontStyle

        If sFontStyleValue <> "" Then
            Select Case sFontStyleValue
                Case "1"
                    oFontStyle = System.Drawing.FontStyle.Bold
                Case "2"
                    oFontStyle = System.Drawing.FontStyle.Italic
                Case "0"
                    oFontStyle = System.Drawing.FontStyle.Regular
                Case "3"
                    oFontStyle = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic
            End Select
        End If

        ' CInt rounds the size to a whole number with halves going to even, so 9.5 becomes 10 and
        ' 10.5 becomes 10; the size is given in points with character set 0.
        moFont = New Drawing.Font(sFontName, CInt(iFontSize), oFontStyle, System.Drawing.GraphicsUnit.Point, CType(0, System.Byte))

    End Sub

    'saves report settings

    Friend Shared Function SaveReportSetup() As Boolean
        ' Collects failures across all fourteen writes. Each WriteSettingToConfig call opens and
        ' saves the file on its own, so a failure part-way through leaves the earlier keys already
        ' saved.
        Dim bWriteFailed As Boolean
        Try
            SaveReportSetup = False

            If Not WriteSettingToConfig(msKeyUserName, msUserName) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            If Not WriteSettingToConfig(msKeyHeaderInfo, msHeaderInfo) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            If Not WriteSettingToConfig(msKeyCustLogoFilePath, msCustomerLogoFilePath) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            ' The alignment is written as its integer, which GetReportSettings turns back into the
            ' enum with CInt.
            If Not WriteSettingToConfig(msKeyCustLogoAlignment, CStr(moCustomerLogoAlignment)) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            ' HeaderFont and DetailFont must be set before saving. Name on Nothing throws, which
            ' sends control to the Catch, where the return becomes False.
            If Not WriteSettingToConfig(msKeyHeaderFontName, moHeaderFont.Name) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            ' The size text is written in the current culture and parsed back with CSng.
            If Not WriteSettingToConfig(msKeyHeaderFontSize, CStr(moHeaderFont.Size)) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            ' CStr of a FontStyle gives its number, e.g. Bold Or Italic is written as "3", the
            ' form GetFont expects.
            If Not WriteSettingToConfig(msKeyHeaderFontStyle, CStr(moHeaderFont.Style)) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            ' ToArgb gives a signed integer; opaque white, for example, is written as -1.
            If Not WriteSettingToConfig(msKeyHeaderFontColor, CStr(moHeaderFontColor.ToArgb)) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            If Not WriteSettingToConfig(msKeyDetailFontName, moDetailFont.Name) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            If Not WriteSettingToConfig(msKeyDetailFontSize, CStr(moDetailFont.Size)) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            If Not WriteSettingToConfig(msKeyDetailFontStyle, CStr(moDetailFont.Style)) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            If Not WriteSettingToConfig(msKeyDetailFontColor, CStr(moDetailFontColor.ToArgb)) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            ' CStr of a Boolean gives "True" or "False", which CBool reads back.
            If Not WriteSettingToConfig(msKeyDisplayPageNo, CStr(mbDisplayPageNo)) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            SaveReportSetup = True

            If Not WriteSettingToConfig(msKeyDisplayDate, CStr(mbDisplayDate)) Then
                bWriteFailed = True
            Else
                SaveReportSetup = True
            End If

            SaveReportSetup = True
            ' A setting that could not be written makes the whole save fail.
            If bWriteFailed Then SaveReportSetup = False

            'remove the config variable
            moConfig = Nothing

        Catch oExcep As Exception
            ' An exception, such as a font left unset, skips the remaining writes, so later keys
            ' keep their old values in the file.
            SaveReportSetup = False
            msErrorMsg = "Error occured in saving report setup."
            If mocException.WriteToLog Then
                ' Language string 2 is added to the fixed text only when the shared handler is set
                ' to write to the log.
                msErrorMsg = msErrorMsg & " " & GetLangString(2)
            End If
            mocException.HandleException(oExcep)
        Finally
            'remove the config variable
            moConfig = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Loads settings from the collection directly instead of through ReadFromConfig. It opens the
    ''' configuration once and reads nothing when the file is read-only. Both colours default to
    ''' black and the user name to empty when their keys are absent. A key that exists with a null
    ''' value gives True for the display flags and LeftAlign for the alignment. HeaderInfo, the logo
    ''' path, the alignment and the display flags stay unchanged when their keys are absent.
    ''' </summary>
    Private Shared Sub SetValues()

        Dim bValid As Boolean
        Dim oConfig As Configuration
        Dim oKeyValueConfigCollection As KeyValueConfigurationCollection
        Dim sCurrentKeys(), sFilePath, sMsg As String
        Try
            'gets the application configuration file
            oConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

            'there may be no app. config file
            If Not (oConfig Is Nothing) Then
                sFilePath = oConfig.FilePath
                bValid = True

                'there may be no app. config file
                If Not (oConfig Is Nothing) Then
                    oKeyValueConfigCollection = oConfig.AppSettings.Settings

                    'there may be no report setup settings
                    If Not (oKeyValueConfigCollection.AllKeys.Length = 0) Then
                        'sort the keys array
                        sCurrentKeys = oKeyValueConfigCollection.AllKeys
                        ' BinarySearch needs the array sorted with the same default comparer it
                        ' uses, so this sort must come before every lookup below.
                        Array.Sort(sCurrentKeys)
                        'determine if the configuration file (app.config) is write protected (ReadOnly)
                        'if it is, then show a msg
                        If IO.File.Exists(sFilePath) Then
                            If (IO.File.GetAttributes(sFilePath) And (IO.FileAttributes.ReadOnly)) = IO.FileAttributes.ReadOnly Then
                                sMsg = GetLangString(116) & " " & sFilePath & " " & GetLangString(117)
                                MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
                                bValid = False
                            End If
                        End If

                        If bValid Then

                            'retrieve HeaderFontColor
                            If Array.BinarySearch(sCurrentKeys, msKeyHeaderFontColor) >= 0 Then
                                If oKeyValueConfigCollection.Item(msKeyHeaderFontColor).Value Is Nothing Then
                                    moHeaderFontColor = Color.Black
                                Else
                                    ' An empty value passes the Nothing test and reaches CInt,
                                    ' which throws on an empty string; the handler then ends the
                                    ' load with later keys unread.
                                    moHeaderFontColor = Color.FromArgb(CInt((oKeyValueConfigCollection.Item(msKeyHeaderFontColor).Value & "")))
                                End If
                            Else
                                moHeaderFontColor = Color.Black
                            End If

                            'retrieve DetailFontColor
                            If Array.BinarySearch(sCurrentKeys, msKeyDetailFontColor) >= 0 Then
                                If oKeyValueConfigCollection.Item(msKeyDetailFontColor).Value Is Nothing Then
                                    moDetailFontColor = Color.Black
                                Else
                                    moDetailFontColor = Color.FromArgb(CInt((oKeyValueConfigCollection.Item(msKeyDetailFontColor).Value & "")))
                                End If
                            Else
                                moDetailFontColor = Color.Black
                            End If

                            'retrieve UserName
                            If Array.BinarySearch(sCurrentKeys, msKeyUserName) >= 0 Then
                                If oKeyValueConfigCollection.Item(msKeyUserName).Value Is Nothing Then
                                    msUserName = ""
                                Else
                                    ' Appending an empty string turns a null value into an empty
                                    ' string.
                                    msUserName = oKeyValueConfigCollection.Item(msKeyUserName).Value & ""
                                End If
                            Else
                                msUserName = ""
                            End If

                            'retrieve HeaderInfo
                            If Array.BinarySearch(sCurrentKeys, msKeyHeaderInfo) >= 0 Then
                                If oKeyValueConfigCollection.Item(msKeyHeaderInfo).Value Is Nothing Then
                                    msHeaderInfo = ""
                                Else
                                    msHeaderInfo = oKeyValueConfigCollection.Item(msKeyHeaderInfo).Value & ""
                                End If
                            End If

                            'retrieve CustomerLogoFilePath
                            If Array.BinarySearch(sCurrentKeys, msKeyCustLogoFilePath) >= 0 Then
                                If oKeyValueConfigCollection.Item(msKeyCustLogoFilePath).Value Is Nothing Then
                                    msCustomerLogoFilePath = ""
                                Else
                                    msCustomerLogoFilePath = oKeyValueConfigCollection.Item(msKeyCustLogoFilePath).Value & ""
                                End If
                            End If

                            'retrieve CustomerLogoAlignment
                            If Array.BinarySearch(sCurrentKeys, msKeyCustLogoAlignment) >= 0 Then
                                If oKeyValueConfigCollection.Item(msKeyCustLogoAlignment).Value Is Nothing Then
                                    moCustomerLogoAlignment = Alignments.LeftAlign
                                Else
                                    ' Converted unchecked into the enum, as in GetReportSettings.
                                    moCustomerLogoAlignment = CInt(oKeyValueConfigCollection.Item(msKeyCustLogoAlignment).Value & "")
                                End If
                            End If

                            'retrieve DisplayPageNo
                            If Array.BinarySearch(sCurrentKeys, msKeyDisplayPageNo) >= 0 Then
                                If oKeyValueConfigCollection.Item(msKeyDisplayPageNo).Value Is Nothing Then
                                    mbDisplayPageNo = True
                                Else
                                    mbDisplayPageNo = CBool(oKeyValueConfigCollection.Item(msKeyDisplayPageNo).Value & "")
                                End If
                            End If

                            'retrieve DisplayDate
                            If Array.BinarySearch(sCurrentKeys, msKeyDisplayDate) >= 0 Then
                                If oKeyValueConfigCollection.Item(msKeyDisplayDate).Value Is Nothing Then
                                    mbDisplayDate = True
                                Else
                                    mbDisplayDate = CBool(oKeyValueConfigCollection.Item(msKeyDisplayDate).Value & "")
                                End If
                            End If

                        End If
                    End If

                    oKeyValueConfigCollection = Nothing
                End If
            End If

        Catch oExcep As Exception
            mocException.HandleException(oExcep)
        End Try

    End Sub

    ''' <summary>
    ''' Looks up one appSettings key and reopens the configuration file on every call. sValue is
    ''' cleared first, so it stays empty when the key is absent, when the configuration is missing,
    ''' or when the local cException handles an error by logging it and showing a message.
    ''' </summary>
    Private Shared Sub ReadFromConfig(ByVal sKey As String, ByRef sValue As String)

        Dim oConfig As Configuration
        Dim sCurrentKeys() As String
        Dim sMsg As String = ""
        Dim oException As cException = New cException

        Try
            With oException
                .WriteToLog = True
                .ShowMessage = True
            End With

            sValue = ""

            'gets the application configuration file
            oConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

            'there may be no app. config file
            If Not (oConfig Is Nothing) Then

                'there may be no app. config file
                sCurrentKeys = oConfig.AppSettings.Settings.AllKeys
                ' An empty collection is skipped, leaving sValue empty.
                If sCurrentKeys.Length > 0 Then
                    'sort the keys array
                    Array.Sort(sCurrentKeys)
                    If Array.BinarySearch(sCurrentKeys, sKey) >= 0 Then
                        ' Appending an empty string turns a null value into an empty string for
                        ' the caller.
                        sValue = oConfig.AppSettings.Settings(sKey).Value & ""
                    End If
                End If
            Else
                sMsg = GetLangString(118)
                MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
            End If

        Catch oExcep As Exception
            oException.HandleException(oExcep)
        Finally
            oConfig = Nothing
            oException = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Replaces one appSettings key and saves the file. Returns False when the file is read-only,
    ''' after a message, when the configuration is missing, or when an exception is handled. The
    ''' read-only check runs on every call, so during SaveReportSetup a read-only file shows its
    ''' message once for each of the fourteen keys.
    ''' </summary>
    Private Shared Function WriteSettingToConfig(ByVal sKey As String, ByVal sValue As String) As Boolean
        Dim oConfig As Configuration
        Dim sFilePath As String = ""
        Dim sMsg As String = ""
        Dim oException As cException = New cException
        Try
            With oException
                .WriteToLog = True
                .ShowMessage = True
            End With
            WriteSettingToConfig = False

            'gets the application configuration file
            oConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

            'there may be no app. config file
            If Not (oConfig Is Nothing) Then
                'determine if the configuration file (app.config) is write protected (ReadOnly)
                'if it is, then show a msg
                sFilePath = oConfig.FilePath
                ' Taken as a success here; only the read-only check below or the Catch turns it
                ' back to False, and a file that does not exist yet passes the check.
                WriteSettingToConfig = True
                If IO.File.Exists(sFilePath) Then
                    If (IO.File.GetAttributes(sFilePath) And (IO.FileAttributes.ReadOnly)) = IO.FileAttributes.ReadOnly Then
                        sMsg = GetLangString(116) & " " & sFilePath & " " & GetLangString(117)
                        MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
                        WriteSettingToConfig = False
                    End If
                End If

                ' The key is removed first so that it ends up holding only sValue; Save then
                ' writes the whole configuration to disk.
                If WriteSettingToConfig Then
                    'remove the key first
                    oConfig.AppSettings.Settings.Remove(sKey)
                    'add the key with its new value
                    oConfig.AppSettings.Settings.Add(sKey, sValue)
                    'save the file
                    oConfig.Save()
                End If
            Else
                ' With no configuration the result stays False, which SaveReportSetup counts as a
                ' failed write.
                sMsg = GetLangString(118)
                MsgBox(sMsg, MsgBoxStyle.OkOnly, msCaption)
            End If

        Catch oExcep As Exception
            WriteSettingToConfig = False
            oException.HandleException(oExcep)
        Finally
            oConfig = Nothing
            oException = Nothing
        End Try

    End Function
End Class
