' Keeps the program's language settings and its table of translated messages. Up to 11 language
' slots (name, ID, font name, size and charset) are read from and written to appSettings in the
' client exe configuration. One slot, the current language pointer persisted as StartLangPtr, is
' copied into shared fields that expose the active language ID and font. Messages are read from a
' binary language file, either the older .lng layout or the .LANG layout with a version header,
' into a 1-based MessageRcd array, and .LANG files also fill a DataTable; SaveLanguageFile writes
' the array back in .LANG layout. ClientConfigPath must be set before any config method, and
' LoadLangDefinitions must run before any slot is touched, since only it sizes the slot array.
Imports System.Configuration
Public Class ClsLangMaint

    ''' <summary>
    ''' One language slot as held in config: display name, ID, font name, font size and charset.
    ''' Only the indexed FontCharSet setter limits the charset to 0 to 255.
    ''' </summary>
    Private Structure LangDetails
        Dim sLangName As String
        Dim sLangID As String
        Dim sFontName As String
        Dim nFontSize As Single
        Dim nFontCharSet As Single
    End Structure
    ''' <summary>
    ''' Recorded in a shared field by LanguageSelection or LanguageSetup before the setup dialog
    ''' opens, and read back through ModeOfOperation.
    ''' </summary>
    Public Enum OperationMode
        iSelection = 1
        iSetup = 2
    End Enum
    Private Const miLENOFLANGNAME As Integer = 36
    Private Const miLENOFLANGID As Integer = 3
    ''' <summary>
    ''' Number of language slots, numbered 1 to 11. Element 0 of mLangDefinition is never read or
    ''' written by the loops here.
    ''' </summary>
    Private Const miTOTALLANGUAGES As Integer = 11
    ''' <summary>
    ''' Slot reserved for English. The loader fills it with English defaults when it has no ID,
    ''' DeleteLanguage starts its search after it, and a missing language file falls back to it.
    ''' </summary>
    Private Const miLANG_DEFINITION As Integer = 1
    Private Const miCHANGE_LANG As Integer = 2
    Private Const miFONT_MINSIZE As Integer = 8
    Private Const miFONT_MAXSIZE As Integer = 12

    Private Const msLANGSECTIONPREFIX As String = "LANG"
    ''' <summary>
    ''' appSettings key holding the 1-based slot number of the language to start with; written by
    ''' SetCurrentLangPointer and read by LoadLangDefinitions.
    ''' </summary>
    Private Const msSTARTLANGSECTION As String = "StartLangPtr"
    ''' <summary>
    ''' Sized 0 to 11 only by LoadLangDefinitions, so that must run before any indexed property or
    ''' any save, delete or pointer method indexes it.
    ''' </summary>
    Private mLangDefinition() As LangDetails
    ''' <summary>
    ''' Slot of the active language, 1 to 11 after loading; a value of 0 is turned into 1.
    ''' </summary>
    Private mnCurLangPtr As Integer

    ''' <summary>
    ''' Per-slot keys are these names with the slot number appended, e.g. LangName3, LangId3,
    ''' FontName3, FontSize3 and FontCharSet3 for slot 3.
    ''' </summary>
    Private Const msLANGNAMEKEY As String = "LangName"
    Private Const msLANGIDKEY As String = "LangId"
    Private Const msFONTNAMEKEY As String = "FontName"
    Private Const msFONTSIZEKEY As String = "FontSize"
    Private Const msFONTCHARSETKEY As String = "FontCharSet"
    Private moGlobalGen As cGlobalGen = New cGlobalGen
    Private Shared moFormIcon As System.Windows.Forms.Form
    Private moException As DrateZa.cException = New DrateZa.cException
    ''' <summary>
    ''' Number of loaded messages; they occupy mMessageRcd(1) to mMessageRcd(miLangMsgCnt), and
    ''' index 0 is not used by the loaders or the writer.
    ''' </summary>
    Dim miLangMsgCnt As Integer
    ''' <summary>
    ''' ID held in the 8-character field of a language file header. It is set to the language ID
    ''' before a load, replaced by the file's own value when the file exists, and by the program ID
    ''' when mbCreateNewFile is set at save time.
    ''' </summary>
    Public msLangFileID As String
    ''' <summary>
    ''' Set by the .LANG reader to the upper-cased file ID, file path, version label and version,
    ''' e.g. "FRA :C:\L\APPFRA.LANG Version: 1.50".
    ''' </summary>
    Public msDisplayString As String

    ''' <summary>
    ''' Version written to and read from the .LANG header as a 4-byte Single.
    ''' </summary>
    Public mnVersionNo As Single
    ''' <summary>
    ''' Built by CreateDataTable and filled by the .LANG reader, one row per message.
    ''' </summary>
    Public mFillDataTable As DataTable
    ''' <summary>
    ''' When True, the next SaveLanguageFile takes the program ID as the file ID and clears this
    ''' flag.
    ''' </summary>
    Public mbCreateNewFile As Boolean

    Public WriteOnly Property Exception As cException
        Set(ByVal value As cException)
            moException = value
        End Set
    End Property
    ''' <summary>
    ''' Shared, so every instance sees the same object; this class only stores and returns it.
    ''' </summary>
    Private Shared moExcelExport As Object
    Public Shared Property ExcelExport() As Object
        Get
            ExcelExport = moExcelExport
        End Get
        Set(ByVal Value As Object)
            moExcelExport = Value
        End Set
    End Property
    '''<summary>
    '''     Messages :Define the Array for Messages
    '''</summary>
    '''<remarks></remarks>
    Public Structure MessageRcd
        ''' <summary>
        ''' The readers set this to the record's position in the file, not to the ID stored with the
        ''' record.
        ''' </summary>
        Dim MessageID As Short
        Dim MessageDate As DateTime
        ''' <summary>
        ''' Marshalled as 80 characters; each message is stored in the file as 160 bytes of UTF-16
        ''' text.
        ''' </summary>
        <VBFixedString(80), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=80)> Public Message() As Char
        Dim ChgFlg As Short
    End Structure
    Public Property Messages() As MessageRcd()
        Get
            Messages = mMessageRcd
        End Get
        Set(ByVal value As MessageRcd())
            mMessageRcd = value
        End Set
    End Property
    Private mMessageRcd() As MessageRcd

    ''' <summary>
    ''' These shared fields hold the active language's font, charset, size and ID for every
    ''' instance, while msLangName below belongs to each instance.
    ''' </summary>
    Private Shared msSysFont As String
    Private Shared mnFontChar As Single
    Private Shared mnFontSize As Single
    Private Shared msLangId As String
    Private msLangName As String
    Private msLangFilePath As String
    Private msLangFile As String
    Private msAppProgID As String
    ''' <summary>
    ''' Path given to ConfigurationManager.OpenExeConfiguration by every method that reads or writes
    ''' language slots or the start pointer.
    ''' </summary>
    Private Shared msClientConfigPath As String
    ''' <summary>
    ''' Shared mode set by the two dialog launchers and exposed through ModeOfOperation; it stays 0
    ''' until one of them runs.
    ''' </summary>
    Private Shared miModeOfOp As Integer

    Private Shared moColorSettings As Object
    Private Shared moSpellCheck As Object


    Public WriteOnly Property LanguageFile() As String
        Set(ByVal Value As String)
            msLangFile = Value
        End Set
    End Property
    ''' <summary>
    ''' Shared form whose icon the setup dialog uses; when it is Nothing, the dialog is handed
    ''' itself instead.
    ''' </summary>
    Public Shared Property FormIcon() As System.Windows.Forms.Form
        Get
            Return moFormIcon
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            moFormIcon = value
        End Set
    End Property
    Public Property ProgramID() As String
        Get
            ProgramID = msAppProgID
        End Get
        Set(ByVal Value As String)
            msAppProgID = Value
        End Set
    End Property
    ''' <summary>
    ''' Default indexed property, so obj(5) reads or sets the date of message 5; valid indices are
    ''' those of mMessageRcd, normally 1 to MessageCount.
    ''' </summary>
    Default Friend Property MessageDate(ByVal iIndex As Integer) As Date
        Get
            MessageDate = mMessageRcd(iIndex).MessageDate
        End Get
        Set(ByVal value As Date)
            mMessageRcd(iIndex).MessageDate = value
        End Set
    End Property
    Friend Property MessageId(ByVal iIndex As Integer) As Short
        Get
            MessageId = mMessageRcd(iIndex).MessageID
        End Get
        Set(ByVal Value As Short)
            mMessageRcd(iIndex).MessageID = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter trims the fixed 80-character text. The setter stores the string's characters as
    ''' given, and SaveLanguageFile pads or cuts them to 80 when writing.
    ''' </summary>
    Friend Property Message(ByVal iIndex As Integer) As String
        Get
            Message = Trim(mMessageRcd(iIndex).Message)
        End Get
        Set(ByVal Value As String)
            mMessageRcd(iIndex).Message = Value
        End Set
    End Property
    Friend Property VersionNo() As Single
        Get
            VersionNo = mnVersionNo
        End Get
        Set(ByVal value As Single)
            mnVersionNo = value
        End Set
    End Property
    ''' <summary>
    ''' The charset of the language definition at the index, like FontName and FontSize with an
    ''' index.
    ''' </summary>
    Friend Property FontCharSet(ByVal iIndex As Integer) As Short
        Get
            FontCharSet = mLangDefinition(iIndex).nFontCharSet
        End Get
        Set(ByVal Value As Short)
            ' Values outside 0 to 255 are dropped without error and the slot keeps its charset,
            ' e.g. setting 300 leaves the previous value.
            If Value >= 0 And Value <= 255 Then
                mLangDefinition(iIndex).nFontCharSet = Value
            End If
        End Set
    End Property
    Public Property FontCharSet() As Short
        Get
            ' The shared charset is held as a Single and returned here converted to Short.
            FontCharSet = mnFontChar
        End Get
        Set(ByVal value As Short)
            ' The same 0 to 255 rule applies to the active language's charset.
            If value >= 0 And value <= 255 Then
                mnFontChar = value
            End If
        End Set
    End Property
    Friend Property FontName(ByVal iIndex As Integer) As String
        Get
            FontName = mLangDefinition(iIndex).sFontName
        End Get
        Set(ByVal Value As String)
            mLangDefinition(iIndex).sFontName = Value
        End Set
    End Property
    ''' <summary>
    ''' Shared active font name, filled from the current slot by LoadLangDefinitions and
    ''' SetCurrentLangPointer.
    ''' </summary>
    Public Property FontName() As String
        Get
            FontName = msSysFont
        End Get
        Set(ByVal Value As String)
            msSysFont = Value
        End Set
    End Property
    Friend Property FontSize(ByVal iIndex As Integer) As Single
        Get
            FontSize = mLangDefinition(iIndex).nFontSize
        End Get
        Set(ByVal Value As Single)
            mLangDefinition(iIndex).nFontSize = Value
        End Set
    End Property
    Public Property FontSize() As Single
        Get
            FontSize = mnFontSize
        End Get
        Set(ByVal value As Single)
            mnFontSize = value
        End Set
    End Property
    Public Property LanguageFilePath() As String
        Get
            LanguageFilePath = msLangFilePath
        End Get
        Set(ByVal Value As String)
            msLangFilePath = Value
        End Set
    End Property
    Friend Property MessageCount() As Short
        Get
            MessageCount = miLangMsgCnt
        End Get
        Set(ByVal value As Short)
            miLangMsgCnt = value
            ' A count of 0 is stored as 1.
            If miLangMsgCnt = 0 Then
                miLangMsgCnt = 1
            End If
        End Set
    End Property
    Public Property LanguageID() As String
        Get
            LanguageID = msLangId
        End Get
        Set(ByVal Value As String)
            msLangId = Value
        End Set
    End Property
    Friend Property LanguageID(ByVal iIndex As Integer) As String
        Get
            LanguageID = mLangDefinition(iIndex).sLangID
        End Get
        Set(ByVal Value As String)
            mLangDefinition(iIndex).sLangID = Value
        End Set
    End Property

    Public Property LanguageName() As String
        Get
            LanguageName = msLangName
        End Get
        Set(ByVal Value As String)
            msLangName = Value
        End Set
    End Property

    Friend Property LanguageName(ByVal iIndex As Integer) As String
        Get
            LanguageName = mLangDefinition(iIndex).sLangName
        End Get
        Set(ByVal Value As String)
            mLangDefinition(iIndex).sLangName = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the integer slot number converted to Single.
    ''' </summary>
    Friend ReadOnly Property CurrentLangPointer() As Single
        Get
            CurrentLangPointer = mnCurLangPtr
        End Get
    End Property
    Public Property LanguageFileID() As String
        Get
            LanguageFileID = msLangFileID
        End Get
        Set(ByVal value As String)
            msLangFileID = value
        End Set
    End Property
    Public Property ColorSettings() As Object
        Get
            ColorSettings = moColorSettings
        End Get
        Set(ByVal value As Object)
            moColorSettings = value
        End Set
    End Property
    Public Property SpellCheck() As Object
        Get
            SpellCheck = moSpellCheck
        End Get
        Set(ByVal value As Object)
            moSpellCheck = value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before LoadLangDefinitions, SaveLangDefinition, DeleteLanguage or
    ''' SetCurrentLangPointer, all of which open the configuration at this path.
    ''' </summary>
    Public WriteOnly Property ClientConfigPath() As String
        Set(ByVal value As String)
            msClientConfigPath = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the fixed slot count, 11.
    ''' </summary>
    Friend ReadOnly Property TotalLanguages() As Integer
        Get
            TotalLanguages = miTOTALLANGUAGES
        End Get
    End Property
    ''' <summary>
    ''' Defaults to True; this class only stores and returns the flag.
    ''' </summary>
    Private mbAddLanguage As Boolean = True
    'Security boolean for preventing the user to add the language
    Public Property AllowAddLanguage() As Boolean
        Get
            AllowAddLanguage = mbAddLanguage
        End Get
        Set(ByVal value As Boolean)
            mbAddLanguage = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the shared mode set by the last LanguageSelection or LanguageSetup call, or 0 before
    ''' either has run.
    ''' </summary>
    Public ReadOnly Property ModeOfOperation() As OperationMode
        Get
            ModeOfOperation = miModeOfOp
        End Get
    End Property
    '''<summary>
    '''     AddLanguageId : Add New Record to the array
    '''</summary>
    '''<remarks></remarks>
    Friend Sub AddLanguageId()
        ' Grows the array so its upper bound is the old count plus one, then counts the new
        ' record. With 10 messages the array becomes 0 to 11 and the count 11; existing records
        ' are kept and the new one is blank.
        ReDim Preserve mMessageRcd(miLangMsgCnt + 1)
        miLangMsgCnt = miLangMsgCnt + 1
    End Sub
    '''<summary>
    '''     UpdateMessageId : Does the updation on the existing array
    '''</summary>
    '''<remarks></remarks>
    Friend Sub UpdateMessageId()
        ' Resizes the array to end exactly at the current count while keeping the entries that
        ' still fit, so the array follows a changed MessageCount.
        ReDim Preserve mMessageRcd(miLangMsgCnt)
    End Sub

    Public Sub ShowEditor()
        Try
            ' Each call opens a new editor form modally; errors go to the exception handler
            ' instead of propagating to the caller.
            Dim loForm As New DrateZa.frmLangMaint()
            loForm.ShowDialog()
            loForm = Nothing
        Catch loEx As Exception
            moException.HandleException(loEx)
        End Try
    End Sub
    Public Sub LoadLangDefinitions()
        ' Resizing drops any earlier slots, so a reload starts from blank entries. It happens
        ' before the Try so the Finally block can index the array even when reading fails.
        ReDim mLangDefinition(miTOTALLANGUAGES)
        Try
            Dim i As Integer, iIdx As Integer
            Dim nFontChar As Single, nFontSize As Single

            Dim loConfig As Configuration
            Dim lsKey As String
            Dim lasAllSettings() As String
            Dim lsLangName As String, lsLangID As String, lsFontName As String, lsTmp As String


            loConfig = ConfigurationManager.OpenExeConfiguration(msClientConfigPath)
            Dim loConfigSettings As KeyValueConfigurationCollection = loConfig.AppSettings.Settings
            lasAllSettings = loConfigSettings.AllKeys

            ' Array.BinarySearch needs the list sorted with the same comparer, so every lookup
            ' below runs against this sorted copy. A negative result means the key is absent, and
            ' the value is then taken as empty.
            Array.Sort(lasAllSettings)
            iIdx = Array.BinarySearch(lasAllSettings, msSTARTLANGSECTION)
            If iIdx >= 0 Then
                lsTmp = loConfigSettings.Item(msSTARTLANGSECTION).Value
            Else
                lsTmp = ""
            End If
            ' A missing or empty StartLangPtr starts at slot 1. A non-numeric value makes CType
            ' throw, which goes to the handler, and the Finally block still picks a language.
            If lsTmp = "" Then
                ' set default for English Language File
                mnCurLangPtr = 1
            Else
                mnCurLangPtr = CType(lsTmp, Integer)
            End If

            ' A slot is read only when its LangName key has text. Otherwise it keeps the blank
            ' entry from the ReDim, so a name is what marks a slot as defined.
            For i = 1 To miTOTALLANGUAGES
                lsKey = msLANGNAMEKEY & CType(i, String)
                iIdx = Array.BinarySearch(lasAllSettings, lsKey)
                If iIdx >= 0 Then
                    lsLangName = loConfigSettings.Item(lsKey).Value
                Else
                    lsLangName = ""
                End If

                If lsLangName <> "" Then    'special key to determine that no language defined
                    lsKey = msFONTNAMEKEY & CType(i, String)
                    iIdx = Array.BinarySearch(lasAllSettings, lsKey)
                    If iIdx >= 0 Then
                        lsFontName = loConfigSettings.Item(lsKey).Value
                    Else
                        lsFontName = ""
                    End If
                    ' A missing or empty charset becomes 0.
                    lsKey = msFONTCHARSETKEY & CType(i, String)
                    iIdx = Array.BinarySearch(lasAllSettings, lsKey)
                    If iIdx >= 0 Then
                        lsTmp = loConfigSettings.Item(lsKey).Value
                        If lsTmp <> "" Then
                            nFontChar = CType(loConfigSettings.Item(lsKey).Value, Single)
                        Else
                            nFontChar = 0
                        End If
                    Else
                        nFontChar = 0
                    End If

                    ' A missing or empty size becomes 8, the minimum font size constant. An
                    ' explicit 0 instead takes the shared active size in the step below.
                    lsKey = msFONTSIZEKEY & CType(i, String)
                    iIdx = Array.BinarySearch(lasAllSettings, lsKey)
                    If iIdx >= 0 Then
                        lsTmp = loConfigSettings.Item(lsKey).Value
                        If lsTmp <> "" Then
                            nFontSize = CType(lsTmp, Single)
                        Else
                            nFontSize = miFONT_MINSIZE
                        End If
                    Else
                        nFontSize = miFONT_MINSIZE
                    End If
                    lsKey = msLANGIDKEY & CType(i, String)
                    iIdx = Array.BinarySearch(lasAllSettings, lsKey)
                    If iIdx >= 0 Then
                        lsLangID = loConfigSettings.Item(lsKey).Value
                    Else
                        lsLangID = ""
                    End If
                    ' A slot without its own font or with size 0 inherits whatever shared font
                    ' name and size are held at this point, which may come from an earlier load or
                    ' still be unset; e.g. FontSize4 = "0" with an active size of 10 gives slot 4
                    ' size 10.
                    If lsFontName = "" Then
                        lsFontName = msSysFont
                    End If
                    If nFontSize = 0 Then
                        nFontSize = mnFontSize
                    End If
                    mLangDefinition(i).sLangID = lsLangID
                    mLangDefinition(i).sLangName = lsLangName
                    mLangDefinition(i).nFontCharSet = nFontChar
                    mLangDefinition(i).nFontSize = nFontSize
                    mLangDefinition(i).sFontName = lsFontName
                End If

            Next
            loConfigSettings = Nothing


        Catch loEx As Exception
            moException.HandleException(loEx)

        Finally
            ' Runs whether reading succeeded or threw. Slot 1 gets built-in English values when it
            ' has no ID, so the English slot ends with an ID.
            If mLangDefinition(miLANG_DEFINITION).sLangID = "" Then
                mLangDefinition(miLANG_DEFINITION).sLangID = "ENG"
                mLangDefinition(miLANG_DEFINITION).sLangName = "English"
                mLangDefinition(miLANG_DEFINITION).sFontName = "MS Sans Serif"
                mLangDefinition(miLANG_DEFINITION).nFontSize = 8
                mLangDefinition(miLANG_DEFINITION).nFontCharSet = 0

            End If
            ' A pointer of 0, e.g. StartLangPtr = "0", becomes slot 1.
            If mnCurLangPtr = 0 Then
                mnCurLangPtr = 1
            End If
            ' Copies the chosen slot into the shared active fields. If the chosen slot has no ID,
            ' e.g. a pointer to an undefined slot 5, English defaults are used instead and the
            ' pointer is left as it was.
            msLangId = mLangDefinition(mnCurLangPtr).sLangID
            If msLangId = "" Then
                msLangId = "ENG"
                msLangName = "English"
                msSysFont = "MS Sans Serif"
                mnFontChar = 0
                mnFontSize = 8
            Else
                msLangId = mLangDefinition(mnCurLangPtr).sLangID
                msLangName = mLangDefinition(mnCurLangPtr).sLangName
                msSysFont = mLangDefinition(mnCurLangPtr).sFontName
                mnFontChar = mLangDefinition(mnCurLangPtr).nFontCharSet
                mnFontSize = mLangDefinition(mnCurLangPtr).nFontSize
            End If
        End Try
    End Sub
    Public Sub LanguageSelection()
        Dim loform As New DrateZa.frmLangDefSetup
        ' The mode is stored in the shared field before the dialog opens, so it is in place for
        ' the whole time the modal dialog runs.
        miModeOfOp = OperationMode.iSelection
        If moFormIcon IsNot Nothing Then
            loform.FormIcon = moFormIcon
        Else
            ' With no shared icon form set, the dialog is given itself as its FormIcon.
            loform.FormIcon = loform
        End If
        loform.ShowDialog()
    End Sub
    Public Sub LanguageSetup()
        Dim loform As New DrateZa.frmLangDefSetup
        ' Same as LanguageSelection except that the setup mode is recorded.
        miModeOfOp = OperationMode.iSetup
        If moFormIcon IsNot Nothing Then
            loform.FormIcon = moFormIcon
        Else
            loform.FormIcon = loform
        End If
        loform.ShowDialog()
    End Sub
    ''' <summary>
    ''' Copies the shared active language values into one slot and its config keys. With bNew the
    ''' target is the first slot whose ID is empty. Otherwise it is the slot whose ID equals the
    ''' current ID, so that slot's ID stays the same and only its name and font details change.
    ''' </summary>
    Friend Sub SaveLangDefinition(ByVal bNew As Boolean)
        Dim i As Integer
        Dim lsKey As String
        Dim lsOldLangId As String
        Dim loConfig As Configuration
        Dim lasAllSettings() As String
        Dim iIdx As Integer

        Try
            If bNew Then
                lsOldLangId = ""
            Else
                lsOldLangId = msLangId
            End If
            loConfig = ConfigurationManager.OpenExeConfiguration(msClientConfigPath)
            lasAllSettings = loConfig.AppSettings.Settings.AllKeys
            Array.Sort(lasAllSettings)

            For i = 1 To miTOTALLANGUAGES
                ' Unfilled slots hold a Nothing ID, which VB's = treats as equal to "", so a new
                ' language lands in the lowest free slot from 1 to 11. Exit For stops after the
                ' first match.
                If mLangDefinition(i).sLangID = lsOldLangId Then
                    mLangDefinition(i).sLangID = msLangId
                    mLangDefinition(i).sLangName = msLangName
                    mLangDefinition(i).sFontName = msSysFont
                    mLangDefinition(i).nFontSize = mnFontSize
                    mLangDefinition(i).nFontCharSet = mnFontChar

                    lsKey = msLANGIDKEY & CType(i, String)
                    ' Only LangId{i} is looked up. If it exists, all five keys are updated through
                    ' Item; if it does not, all five are added.
                    iIdx = Array.BinarySearch(lasAllSettings, lsKey)
                    With loConfig.AppSettings.Settings

                        If iIdx >= 0 Then
                            .Item(msLANGIDKEY & CType(i, String)).Value = msLangId
                            .Item(msLANGNAMEKEY & CType(i, String)).Value = msLangName
                            .Item(msFONTNAMEKEY & CType(i, String)).Value = msSysFont
                            ' The Single size and charset become text through the assignment to
                            ' Value.
                            .Item(msFONTSIZEKEY & CType(i, String)).Value = mnFontSize
                            .Item(msFONTCHARSETKEY & CType(i, String)).Value = mnFontChar
                        Else
                            .Add(msLANGIDKEY & CType(i, String), msLangId)
                            .Add(msLANGNAMEKEY & CType(i, String), msLangName)
                            .Add(msFONTNAMEKEY & CType(i, String), msSysFont)
                            .Add(msFONTSIZEKEY & CType(i, String), CStr(mnFontSize))
                            .Add(msFONTCHARSETKEY & CType(i, String), CStr(mnFontChar))
                        End If
                    End With
                    Exit For
                End If
            Next

            ' The configuration is saved even when no slot matched, in which case nothing was
            ' changed.
            loConfig.Save()
            loConfig = Nothing
        Catch loEx As Exception
            moException.HandleException(loEx)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the slot whose ID matches the active ID and removes its five keys from config. The
    ''' search starts at slot 2, so slot 1 is never deleted. The shared active values and the
    ''' pointer are not changed, and config is saved only when a match is found.
    ''' </summary>
    Public Sub DeleteLanguage()
        Dim i As Integer
        Dim loConfig As Configuration

        Try
            For i = 2 To miTOTALLANGUAGES
                If mLangDefinition(i).sLangID = msLangId Then
                    mLangDefinition(i).sLangID = ""
                    mLangDefinition(i).sLangName = ""
                    mLangDefinition(i).sFontName = ""
                    mLangDefinition(i).nFontSize = 0
                    mLangDefinition(i).nFontCharSet = 0

                    loConfig = ConfigurationManager.OpenExeConfiguration(msClientConfigPath)
                    With loConfig.AppSettings.Settings
                        .Remove(msLANGIDKEY & CType(i, String))
                        .Remove(msLANGNAMEKEY & CType(i, String))
                        .Remove(msFONTNAMEKEY & CType(i, String))
                        .Remove(msFONTSIZEKEY & CType(i, String))
                        .Remove(msFONTCHARSETKEY & CType(i, String))


                    End With
                    loConfig.Save()
                    loConfig = Nothing
                    Exit For
                End If

            Next i
        Catch loEx As Exception
            moException.HandleException(loEx)
        End Try
    End Sub
    ''' <summary>
    ''' Makes the slot with the given ID active. It records the slot number as StartLangPtr
    ''' (updating the key or adding it), copies the slot into the shared active fields and saves
    ''' config. An ID that matches no slot changes nothing.
    ''' </summary>
    Friend Sub SetCurrentLangPointer(ByVal sLangId As String)
        Dim i As Integer
        Dim loConfig As Configuration


        Dim lasAllSettings() As String
        Dim iStartLangKeyIdx As Integer
        Try
            For i = 1 To miTOTALLANGUAGES
                If mLangDefinition(i).sLangID = sLangId Then
                    loConfig = ConfigurationManager.OpenExeConfiguration(msClientConfigPath)
                    With loConfig.AppSettings.Settings
                        lasAllSettings = .AllKeys
                        Array.Sort(lasAllSettings)
                        iStartLangKeyIdx = Array.BinarySearch(lasAllSettings, msSTARTLANGSECTION)
                        If iStartLangKeyIdx >= 0 Then
                            .Item(msSTARTLANGSECTION).Value = CType(i, String)
                        Else
                            .Add(msSTARTLANGSECTION, CType(i, String))
                        End If
                    End With


                    mnCurLangPtr = i
                    msLangId = mLangDefinition(mnCurLangPtr).sLangID
                    msLangName = mLangDefinition(mnCurLangPtr).sLangName
                    msSysFont = mLangDefinition(mnCurLangPtr).sFontName
                    mnFontSize = mLangDefinition(mnCurLangPtr).nFontSize
                    mnFontChar = mLangDefinition(mnCurLangPtr).nFontCharSet
                    loConfig.Save()
                    loConfig = Nothing

                    Exit For
                End If
            Next
        Catch loEx As Exception
            moException.HandleException(loEx)
        End Try
    End Sub
    ''' <summary>
    ''' Builds an empty table with the columns Id, Date, Message and Compare Message. Message is
    ''' unique only when the language is "ENG", in any case, so adding a second row with the same
    ''' English text, or a second blank one, raises a constraint error that CreateLangArrNew
    ''' catches.
    ''' </summary>
    Public Sub CreateDataTable(ByVal sLangID As String)


        mFillDataTable = New System.Data.DataTable
        mFillDataTable = New System.Data.DataTable("Language")


        Dim dc As DataColumn = New DataColumn

        'Make the Id column.
        With dc
            ' Id is a read-only, unique Int16; the readers fill it with the message number.
            .DataType = System.Type.GetType("System.Int16")
            .ColumnName = "Id"
            .ReadOnly = True
            .Unique = True
        End With

        'Add the Id column to the table.
        mFillDataTable.Columns.Add(dc)
        'Make the DATE column.
        dc = New DataColumn
        With dc
            .DataType = System.Type.GetType("System.DateTime")
            .ColumnName = "Date"
            .ReadOnly = True
            .Unique = False
            ' The default date is evaluated once, when the column is built, so new rows get the
            ' date of that moment.
            .DefaultValue = Now().Date
        End With

        'Add the Date column to the table.
        mFillDataTable.Columns.Add(dc)

        'Make the Message column.
        dc = New DataColumn
        With dc
            .DataType = System.Type.GetType("System.String")
            .ColumnName = "Message"
            ' The 80-character limit matches the file's 80-character message field.
            .MaxLength = 80
            .ReadOnly = False

            If UCase(sLangID) = "ENG" Then
                .Unique = True
            Else
                .Unique = False
            End If
        End With
        Dim dcComp As DataColumn
        dcComp = New DataColumn
        'Add the Message column to the table.
        mFillDataTable.Columns.Add(dc)
        'Make the Compare Message column.
        With dcComp
            .DataType = System.Type.GetType("System.String")
            ' Compare Message is declared here but not filled by this class.
            .ColumnName = "Compare Message"
            .MaxLength = 80
            .Unique = False

        End With
        'Add the Compare Message column to the table.
        mFillDataTable.Columns.Add(dcComp)


    End Sub

    ''' <summary>
    ''' Non-numeric input is returned unchanged. Numeric input is a message number: "12" returns
    ''' message 12 trimmed, and a number above the count returns "". When the count is 0 it is first
    ''' taken from the array's upper bound.
    ''' </summary>
    Public Function GetLanguageString(ByRef valSearch As String) As String
        Dim iMsgNo As Short
        Dim sMsgString As String = ""

        If Not IsNumeric(valSearch) Then
            sMsgString = valSearch
        Else
            ' Numbers outside the Short range, e.g. "40000", make this conversion throw.
            iMsgNo = CType(valSearch, Short)
            If miLangMsgCnt = 0 Then
                miLangMsgCnt = UBound(mMessageRcd)
            End If
            If iMsgNo <= miLangMsgCnt Then
                sMsgString = Trim(mMessageRcd(valSearch).Message)
            End If
        End If
        Return sMsgString
    End Function

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Reads an old-format .lng file named by msLangFile into mMessageRcd. The layout is a
    ''' 2-character tag, an 8-character file ID and an Integer count, then for each message a Short
    ''' ID, a Date and 160 bytes of UTF-16 text. Returns True when messages were read or the English
    ''' fallback succeeded.
    ''' </summary>
    Private Function CreateLangArr() As Boolean
        Dim iFileNum As Short
        Dim iByteNum As Integer
        Dim iLangFileId As Short
        Dim iMsgCtr As Integer
        Dim Record As String
        Dim sFilename As String
        Dim i As Short
        Dim dMsgDate As Date
        Dim baMsgString(159) As Byte


        CreateLangArr = False

        Try
            sFilename = UCase(moGlobalGen.GetFilename(msLangFilePath, _
                                msAppProgID & msLangId & ".LNG"))

            msLangFileID = msLangId

            ' Dir returns an empty string when no file matches the name.
            If Dir(msLangFile) <> "" Then
                iFileNum = FreeFile()
                FileOpen(iFileNum, msLangFile, OpenMode.Binary, OpenAccess.Read)
                ' In binary mode FileGet fills a String with as many characters as it already
                ' holds, so Space(n) sets how many bytes are read. The first 2 bytes are skipped.
                Record = Space(2)
                FileGet(iFileNum, Record)
                Record = Space(8) 'langfileID
                FileGet(iFileNum, Record)
                msLangFileID = Trim(Record)
                FileGet(iFileNum, iMsgCtr)
                miLangMsgCnt = iMsgCtr

                ' A count of zero is treated as a corrupt file: the array is reset to two blank
                ' records, msLangFile is cleared and False is returned.
                If miLangMsgCnt = 0 Then
                    MsgBox(msLangFile & "  Language File Corrupted")
                    ReDim mMessageRcd(1)

                    CreateLangArr = False
                    msLangFile = ""
                    FileClose(iFileNum)
                    Exit Function
                Else
                    CreateLangArr = True
                End If
                'Size the Messge Array to Number of Messages in the file
                ReDim mMessageRcd(miLangMsgCnt)
                For i = 1 To miLangMsgCnt
                    FileGet(iFileNum, iLangFileId)
                    FileGet(iFileNum, dMsgDate)

                    ' The 160-byte block decodes to 80 characters with trailing spaces kept; the
                    ' Message getter trims them.
                    FileGet(iFileNum, baMsgString) 'message - 160 bytes
                    Record = System.Text.Encoding.Unicode.GetString(baMsgString)

                    mMessageRcd(i).MessageID = i
                    mMessageRcd(i).Message = CType(Record, Char())
                    mMessageRcd(i).MessageDate = dMsgDate

                    ' A file shorter than its count stops the loop early, and the remaining
                    ' records stay blank.
                    If EOF(iFileNum) Then
                        Exit For
                    End If


                Next
            Else
                ' A missing non-English file switches to slot 1 and ID ENG, then loads the English
                ' .lng through LoadLanguageFile, which rebuilds the path and calls this function
                ' again. Because the pointer is now slot 1, that inner call cannot fall back
                ' again. On success the English choice is persisted by SetCurrentLangPointer.
                If mnCurLangPtr <> miLANG_DEFINITION Then
                    'enforce language file requirement for english language file
                    'but defaults to english language if language file is
                    'missing
                    MsgBox(msLangFile & vbCrLf & "Language file not found. English file will be used")
                    mnCurLangPtr = miLANG_DEFINITION
                    msLangId = "ENG"
                    If LoadLanguageFile() Then
                        SetCurrentLangPointer(msLangId)
                        CreateLangArr = True
                    End If
                Else
                    MsgBox(msLangFile & vbCrLf & "Language File Not Found.")
                    CreateLangArr = False
                End If
            End If
            FileClose(iFileNum)
            FileClose(iByteNum)
        Catch loEx As Exception
            moException.HandleException(loEx)
        End Try
    End Function
    ''' <summary>
    ''' Checks the program ID, the language ID and the folder in that order. The first blank one is
    ''' reported and the function returns False. Otherwise it builds folder\ProgramIdLangId.lng,
    ''' e.g. C:\L with APP and FRA gives C:\L\APPFRA.lng, and reads that file.
    ''' </summary>
    Public Function LoadLanguageFile() As Boolean
        Try
            If Trim(msAppProgID) = "" Then
                MsgBox("Language Application ID not defined", MsgBoxStyle.Exclamation, "Error - Program ID")

            ElseIf Trim(msLangId) = "" Then
                MsgBox("Language ID not defined", MsgBoxStyle.Exclamation, "Error - Language ID")

            ElseIf Trim(msLangFilePath) = "" Then
                MsgBox("Language File Path not defined", MsgBoxStyle.Exclamation, "Error - Language File Path")

            Else
                'build language file
                msLangFile = msLangFilePath & "\" & msAppProgID & msLangId & ".lng"
                LoadLanguageFile = InitilizeLangArray()
            End If
        Catch loEx As Exception
            moException.HandleException(loEx)

        End Try
    End Function
    Friend Function InitilizeLangArray() As Boolean

        InitilizeLangArray = CreateLangArr()

    End Function
    ''' <summary>
    ''' Makes the same checks as LoadLanguageFile but builds a .LANG name and uses the .LANG reader.
    ''' Exceptions are not caught here.
    ''' </summary>
    Public Function LoadLanguageFileNewFormat() As Boolean

        If Trim(msAppProgID) = "" Then
            MsgBox("Language Application ID not defined", MsgBoxStyle.Exclamation, "Error - Program ID")

        ElseIf Trim(msLangId) = "" Then
            MsgBox("Language ID not defined", MsgBoxStyle.Exclamation, "Error - Language ID")

        ElseIf Trim(msLangFilePath) = "" Then
            MsgBox("Language File Path not defined", MsgBoxStyle.Exclamation, "Error - Language File Path")
        Else
            'build language file
            msLangFile = msLangFilePath & "\" & msAppProgID & msLangId & ".LANG"
            LoadLanguageFileNewFormat = InitilizeLangArrayNew()

        End If
    End Function
    Friend Function InitilizeLangArrayNew() As Boolean

        InitilizeLangArrayNew = CreateLangArrNew()

    End Function

    ''' <summary>
    ''' Writes mMessageRcd to msLangFile in .LANG layout, replacing any existing file. Returns False
    ''' without writing when the file name or file ID is blank, and deletes the file when every
    ''' message is blank.
    ''' </summary>
    Public Function SaveLanguageFile() As Boolean
        Dim iByteNum As Integer
        Dim iFileNum As Integer
        Dim nIdx As Integer
        Dim iLoopIdx As Integer
        Dim sMsgString As String
        Dim sFillString As String
        Dim sHdrString As String
        Dim baMsgString(159) As Byte

        SaveLanguageFile = False

        If mbCreateNewFile Then
            msLangFileID = msAppProgID
            mbCreateNewFile = False
        End If
        If Trim(msLangFile) = "" Or Trim(msLangFileID) = "" Then Exit Function

        ' Saving always writes the new format. A name ending in .lng, matched without regard to
        ' case, is changed to .LANG, so C:\L\APPFRA.lng becomes C:\L\APPFRA.LANG.
        nIdx = InStr(1, msLangFile, ".lng", CompareMethod.Text)
        If nIdx Then
            msLangFile = Mid(msLangFile, 1, nIdx - 1)
            msLangFile = msLangFile & ".LANG"
        End If
        Try
            ' The old file is removed first because opening in binary mode does not shorten an
            ' existing file, so a shorter new file would otherwise keep old bytes at its end.
            ' Failures, such as the file not existing, are ignored.
            Kill(msLangFile)
        Catch
        End Try

        Try
            iFileNum = FreeFile()
            FileOpen(iFileNum, msLangFile, OpenMode.Binary)
            ' Scans down from the top for the last message with text after leading blanks, so
            ' trailing blank messages are not written; e.g. an array 0 to 500 whose last text is
            ' at 480 writes 480 records.
            iLoopIdx = UBound(mMessageRcd)

            'BO:Check for last line to continue processing
            For iLoopIdx = iLoopIdx To 1 Step -1
                If Len(LTrim(mMessageRcd(iLoopIdx).Message)) > 0 Then
                    Exit For
                End If
            Next iLoopIdx
            'EO:Check for last line to continue processing
            If iLoopIdx < 1 Then
                ' With every message blank, the just-created file is closed and deleted, and the
                ' function returns False.
                FileClose(iFileNum)
                Kill(msLangFile)

                Exit Function
            End If

            ' The header holds a 2-character tag, the file ID, the 8-character "Version:" label,
            ' the Single VersionNo and the Integer count, in the order CreateLangArrNew reads
            ' them.
            sHdrString = "32"
            FilePut(iFileNum, sHdrString)

            msLangFileID = Left(Trim(msLangFileID), 8) 'langfileID
            sFillString = Space(8)
            ' LSet pads with spaces or cuts to 8 characters, so the ID field is always 8 wide.
            sFillString = LSet(msLangFileID, Len(sFillString))
            FilePut(iFileNum, sFillString)

            sHdrString = Left("Version:", 8)
            sFillString = Space(8)
            sFillString = LSet(sHdrString, Len(sFillString))
            FilePut(iFileNum, sFillString)
            FilePut(iFileNum, VersionNo)
            FilePut(iFileNum, iLoopIdx) 'Number of messages

            For nIdx = 1 To iLoopIdx
                ' The stored ID is written, although the readers number records by their position.
                FilePut(iFileNum, mMessageRcd(nIdx).MessageID)
                FilePut(iFileNum, mMessageRcd(nIdx).MessageDate)
                sMsgString = New String(mMessageRcd(nIdx).Message)

                'message
                sFillString = Space(80) 'message - 160 bytes
                ' Padding or cutting to 80 characters and then UTF-16 encoding gives exactly 160
                ' bytes, the block size both readers expect.
                sFillString = LSet(sMsgString, Len(sFillString))
                sMsgString = sFillString
                baMsgString = System.Text.Encoding.Unicode.GetBytes(sMsgString)
                FilePut(iFileNum, baMsgString)
            Next

            FileClose(iFileNum)
            SaveLanguageFile = True
            Exit Function
        Catch loEx As Exception
            moException.HandleException(loEx)
        End Try

    End Function

    ''' <summary>
    ''' Reads a .LANG file into mMessageRcd and mFillDataTable. For a language other than ENG it
    ''' then takes messages missing at the end of the file from the program's English .LANG file.
    ''' Messages that the table rejects get placeholder text, and any placeholder or English
    ''' addition causes the file to be saved again.
    ''' </summary>
    Private Function CreateLangArrNew() As Boolean
        Dim iByteNum As Integer
        Dim iFileNum As Short
        Dim iLangFileId As Short
        Dim iMsgCtr As Integer
        Dim iMsgCtr1 As Integer
        Dim Record As String
        Dim sVersion As String
        Dim i As Short
        Dim iDmyLangFileId As Short
        Dim dMsgDate As Date
        Dim baMsgString(159) As Byte
        Dim dRow As DataRow

        Dim ldtMsgDate As System.DateTime
        Dim ldnVersion As Single
        CreateLangArrNew = False

        Dim bOccurred As Boolean = False
        Dim lEngFile As String
        Dim lEngFileNum As Short


        Try
            CreateLangArrNew = False
            msLangFileID = msLangId
            If Dir(msLangFile) <> "" Then
                iFileNum = FreeFile()
                FileOpen(iFileNum, msLangFile, OpenMode.Binary, OpenAccess.Read)
                Record = Space(2)
                ' The same Space(n) sizing reads the 2-character tag and the 8-character ID. The
                ' third read leaves the 8-character version label in Record for the display
                ' string.
                FileGet(iFileNum, Record)
                Record = Space(8) 'langfileID
                FileGet(iFileNum, Record)
                msLangFileID = Trim(Record)
                Record = Space(8)
                FileGet(iFileNum, Record)
                FileGet(iFileNum, VersionNo)
                ' sVersion here holds the version number as text, for example 1.5 becomes "1.50".
                sVersion = Format(VersionNo, "#0.00")
                msDisplayString = UCase(msLangFileID) & " :" & msLangFile & " " & Record & " " & sVersion
                FileGet(iFileNum, iMsgCtr)
                miLangMsgCnt = iMsgCtr
                If miLangMsgCnt = 0 Then
                    MsgBox(msLangFile & "  Language File Corrupted")
                    ReDim mMessageRcd(1)
                    CreateLangArrNew = False
                    msLangFile = ""
                    FileClose(iFileNum)
                    Exit Function
                Else
                    CreateLangArrNew = True
                End If

                'Create 'AllLangMsg' datatable for the file's own 'Language', the end of its name
                CreateDataTable(Right(System.IO.Path.GetFileNameWithoutExtension(msLangFile), 3))
                'Size the Messge Array to Number of Messages in the file
                ReDim mMessageRcd(miLangMsgCnt)
                For i = 1 To miLangMsgCnt
                    FileGet(iFileNum, iLangFileId)
                    FileGet(iFileNum, dMsgDate)

                    FileGet(iFileNum, baMsgString) 'message - 160 bytes
                    Record = System.Text.Encoding.Unicode.GetString(baMsgString)
                    Try
                        With mMessageRcd(i)
                            ' Each record goes both to the array, which keeps the padded text, and
                            ' to a table row, which stores the text trimmed.
                            dRow = mFillDataTable.NewRow
                            mMessageRcd(i).MessageID = i
                            mMessageRcd(i).Message = CType(Record, Char())
                            mMessageRcd(i).MessageDate = dMsgDate
                            dRow("Id") = i
                            dRow("Date") = dMsgDate
                            dRow("Message") = Trim(Record)
                            mFillDataTable.Rows.Add(dRow)
                        End With
                    Catch loe As Exception
                        ' A row the table rejects, such as a repeated English message, is reported
                        ' and added again with placeholder text: "*** n" for a blank message,
                        ' otherwise a duplicate notice carrying the number. The placeholder also
                        ' replaces the array text and flags the file to be saved again.
                        MsgBox(loe.Message)
                        If Trim(Record) = "" Then
                            dRow("Message") = "*** " & i
                            mFillDataTable.Rows.Add(dRow)
                            mMessageRcd(i).Message = dRow.Item("Message")
                            bOccurred = True
                        Else
                            dRow("Message") = "*** Duplicate message found hence Removed " & i
                            mFillDataTable.Rows.Add(dRow)
                            mMessageRcd(i).Message = dRow.Item("Message")
                            bOccurred = True
                        End If
                    End Try

                    If EOF(iFileNum) Then
                        Exit For
                    End If


                Next
                ' English fill-in: the English file's header is skipped in the same way as above,
                ' and its message count is compared with this file's count.
                If UCase(msLangId) <> "ENG" Then

                    lEngFile = moGlobalGen.GetFilename(msLangFilePath, _
                                        msAppProgID & "ENG.LANG")
                    If Dir(lEngFile) <> "" Then
                        lEngFileNum = FreeFile()
                        FileOpen(lEngFileNum, lEngFile, OpenMode.Binary, OpenAccess.Read)
                        Record = Space(2)
                        FileGet(lEngFileNum, Record)
                        Record = Space(8) 'langfileID
                        FileGet(lEngFileNum, Record)
                        Record = Space(8)
                        FileGet(lEngFileNum, Record)
                        FileGet(lEngFileNum, ldnVersion)
                        FileGet(lEngFileNum, iMsgCtr1)
                        ' Only when English holds more messages does the array grow to the English
                        ' count. Records at or below this file's count are read only to move
                        ' through the file. For example, 450 messages here and 480 in English
                        ' means messages 451 to 480 come from English and the count becomes 480.
                        If iMsgCtr1 > miLangMsgCnt Then
                            ReDim Preserve mMessageRcd(iMsgCtr1)
                            For i = 1 To iMsgCtr1
                                FileGet(lEngFileNum, iDmyLangFileId)
                                FileGet(lEngFileNum, ldtMsgDate)
                                FileGet(lEngFileNum, baMsgString) 'message - 160 bytes
                                If i > miLangMsgCnt Then
                                    Record = System.Text.Encoding.Unicode.GetString(baMsgString)
                                    Try
                                        With mMessageRcd(i)
                                            dRow = mFillDataTable.NewRow
                                            mMessageRcd(i).MessageID = i
                                            mMessageRcd(i).Message = CType(Record, Char())
                                            mMessageRcd(i).MessageDate = ldtMsgDate
                                            dRow("Id") = i
                                            dRow("Date") = ldtMsgDate
                                            dRow("Message") = Trim(Record)
                                            mFillDataTable.Rows.Add(dRow)
                                            ' Each English message added flags the file, so the
                                            ' additions get written into this language's file.
                                            bOccurred = True
                                        End With
                                    Catch lo As Exception
                                        If Trim(Record) = "" Then
                                            dRow("Message") = "*** " & i
                                            mFillDataTable.Rows.Add(dRow)
                                            mMessageRcd(i).Message = dRow.Item("Message")
                                            bOccurred = True
                                        Else
                                            dRow("Message") = "*** Duplicate message found hence Removed " & i
                                            mFillDataTable.Rows.Add(dRow)
                                            mMessageRcd(i).Message = dRow.Item("Message")
                                            bOccurred = True
                                        End If
                                    End Try
                                End If
                                If EOF(lEngFileNum) Then
                                    Exit For
                                End If
                            Next i
                            miLangMsgCnt = iMsgCtr1
                        End If
                        FileClose(lEngFileNum)
                    End If
                End If
                ' Marks all loaded rows as unchanged, so later edits show up as changes against
                ' the loaded state.
                mFillDataTable.AcceptChanges()
            Else
                ' The missing-file fallback works as in CreateLangArr, but without a message box
                ' and through the .LANG loader.
                If mnCurLangPtr <> miLANG_DEFINITION Then
                    'enforce language file requirement for english language file
                    'but defaults to english language if language file is
                    'missing

                    mnCurLangPtr = miLANG_DEFINITION
                    msLangId = "ENG"
                    If LoadLanguageFileNewFormat() Then
                        SetCurrentLangPointer(msLangId)
                        CreateLangArrNew = True
                    End If
                Else
                    CreateLangArrNew = False
                End If
            End If
            FileClose(iFileNum)
            ' Placeholders and English additions are written back through SaveLanguageFile, which
            ' saves to msLangFile in .LANG layout.
            If bOccurred Then SaveLanguageFile()
        Catch loEx As Exception
            moException.HandleException(loEx)
        End Try


    End Function
End Class
