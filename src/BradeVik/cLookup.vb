' Shows a modal lookup form, driven either by a DataSet or by a ComboBox's items, and hands back
' what the user picked. The caller sets properties on cLookup, which only stores them. ShowLookup
' checks them, copies them onto a frmLookup, shows it, reads its SelectedDataSet and then disposes
' the form. While the form is open, its IndexChanged event is relayed as GetChangedIndex, and any
' settings the caller changes in that handler are pushed back onto the open form. Failures come
' back as a False result plus ErrorMsg, not as exceptions.
Option Strict Off
Option Explicit On 
Imports BradeVik.mGlobal
Public Class cLookup



#Region "Declarations"

    ''' <summary>
    ''' Raised from inside the open form's IndexChanged handler. Settings a handler changes here are
    ''' copied onto the form once the handlers return.
    ''' </summary>
    Public Event GetChangedIndex(ByVal iSelectedIndex As Integer, ByVal sSelectedText As String)

    ''' <summary>
    ''' There is one form per instance. On the normal path ShowLookup disposes it and sets this
    ''' field to Nothing.
    ''' </summary>
    Private WithEvents moFrmLookup As New frmLookup
    Private msCaption As String
    ''' <summary>
    ''' Starts True, but combo mode forces it to False in ShowLookup and the IndexChanged relay
    ''' resets it to False.
    ''' </summary>
    Private mbAllowMultiSelect As Boolean = True
    Private msFileName As String
    Private moDataSet As DataSet
    Private moSelectedDataSet As DataSet
    Private msErrorMsg As String
    Private mbSaveMenu As Boolean = False
    Private mbFilterMenu As Boolean = False
    Private mbArchiveMenu As Boolean = False
    Private mbHelpMenu As Boolean = False
    Private mbShowComboBox As Boolean = False
    Private moLookupComboBox As New System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The default title is the application's product name until the caller sets one.
    ''' </summary>
    Private msMessageTitle As String = Application.ProductName
    Private mbComboBox_SetDefaultLookup As Boolean = False
    Private miComboBox_SetDefaultLookupIndex As Integer
    Private mbShowSearchMenu As Boolean = True
    Private moFormIcon As System.Windows.Forms.Form
    Private moVBApp As Boolean
    ''' <summary>
    ''' Holds the hidden column names plus one spare slot at the end. Its bound is read from
    ''' miHiddenColIndex, which is still 0 when this initializer runs, so the array starts with one
    ''' slot.
    ''' </summary>
    Private msHidddenColumnName(miHiddenColIndex) As String
    ''' <summary>
    ''' Index of the spare slot, which equals the number of names stored so far. The setter accepts
    ''' indices from 0 through this value.
    ''' </summary>
    Private miHiddenColIndex As Integer

    Private moException As New cException

#End Region

#Region "Properties"


    Public Property MessageTitle() As String
        Get
            MessageTitle = msMessageTitle
        End Get
        Set(ByVal Value As String)
            msMessageTitle = Value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Caption = msCaption
        End Get
        Set(ByVal Value As String)
            msCaption = Value
        End Set
    End Property

    Public Property AllowMultiSelect() As Boolean
        Get
            AllowMultiSelect = mbAllowMultiSelect
        End Get
        Set(ByVal Value As Boolean)
            mbAllowMultiSelect = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            FileName = msFileName
        End Get
        Set(ByVal Value As String)
            msFileName = Value
        End Set
    End Property

    Public Property DataSet() As DataSet
        Get
            DataSet = moDataSet
        End Get
        Set(ByVal Value As DataSet)
            moDataSet = Value
        End Set
    End Property

    Public Property SaveMenu() As Boolean
        Get
            SaveMenu = mbSaveMenu
        End Get
        Set(ByVal Value As Boolean)
            mbSaveMenu = Value
        End Set
    End Property

    Public Property FilterMenu() As Boolean
        Get
            FilterMenu = mbFilterMenu
        End Get
        Set(ByVal Value As Boolean)
            mbFilterMenu = Value
        End Set
    End Property

    Public Property ArchiveMenu() As Boolean
        Get
            ArchiveMenu = mbArchiveMenu
        End Get
        Set(ByVal Value As Boolean)
            mbArchiveMenu = Value
        End Set
    End Property

    Public Property HelpMenu() As Boolean
        Get
            HelpMenu = mbHelpMenu
        End Get
        Set(ByVal Value As Boolean)
            mbHelpMenu = Value
        End Set
    End Property

    Public Property ShowComboBox() As Boolean
        Get
            ShowComboBox = mbShowComboBox
        End Get
        Set(ByVal Value As Boolean)
            mbShowComboBox = Value
        End Set
    End Property

    Public Property LookupComboBox() As System.Windows.Forms.ComboBox
        Get
            LookupComboBox = moLookupComboBox
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            moLookupComboBox = Value
        End Set
    End Property

    Public Property SelectedDataSet() As DataSet
        Get
            SelectedDataSet = moSelectedDataSet
        End Get
        Set(ByVal Value As DataSet)
            moSelectedDataSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Cleared at the start of each ShowLookup. It is set when ShowLookup returns False or when the
    ''' IndexChanged relay fails.
    ''' </summary>
    Public ReadOnly Property ErrorMsg() As String
        Get
            ErrorMsg = msErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' This and ComboBox_SetDefaultLookupIndex reach the form only in combo mode.
    ''' </summary>
    Public Property ComboBox_SetDefaultLookup() As Boolean
        Get
            ComboBox_SetDefaultLookup = mbComboBox_SetDefaultLookup
        End Get
        Set(ByVal Value As Boolean)
            mbComboBox_SetDefaultLookup = Value
        End Set
    End Property

    Public Property ComboBox_SetDefaultLookupIndex() As Integer
        Get
            ComboBox_SetDefaultLookupIndex = miComboBox_SetDefaultLookupIndex
        End Get
        Set(ByVal Value As Integer)
            miComboBox_SetDefaultLookupIndex = Value
        End Set
    End Property

    Public Property ShowSearchMenu() As Boolean
        Get
            ShowSearchMenu = mbShowSearchMenu
        End Get
        Set(ByVal Value As Boolean)
            mbShowSearchMenu = Value
        End Set
    End Property

    ''' <summary>
    ''' When left Nothing, ShowLookup passes the lookup form itself as the icon source.
    ''' </summary>
    Public Property FormIcon() As Form
        Get
            FormIcon = moFormIcon
        End Get
        Set(ByVal Value As Form)
            moFormIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' Indices outside 0 to the spare index are ignored without error. For example, writing index 0
    ''' and then index 1 leaves the array as {name0, name1, Nothing}, with the spare at 2.
    ''' </summary>
    Default Public WriteOnly Property HiddenColumnName(ByVal iHiddenColIndex As Integer) As String
        Set(ByVal Value As String)
            If ValidateIndex(iHiddenColIndex) Then
                ' A write to the spare slot adds one slot, which starts as Nothing. That new slot
                ' becomes the spare at the end. A write to a used index replaces its name.
                msHidddenColumnName(iHiddenColIndex) = Value.Trim
                If iHiddenColIndex = miHiddenColIndex Then
                    miHiddenColIndex = miHiddenColIndex + 1
                    ReDim Preserve msHidddenColumnName(miHiddenColIndex)
                End If
            End If

        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns True when the dialog was shown. The checks run in order and the first failure wins:
    ''' the caption first, then the DataSet in grid mode, or the combo box and its item count in
    ''' combo mode.
    ''' </summary>
    Public Function ShowLookup() As Boolean

        Try
            msErrorMsg = ""
            ShowLookup = True

            With moFrmLookup


                If msCaption = "" Then
                    msErrorMsg = GetLangString(71)
                    ShowLookup = False
                End If

                If ShowLookup Then
                    If Not mbShowComboBox Then
                        If moDataSet Is Nothing Then
                            msErrorMsg = GetLangString(73)
                            ShowLookup = False
                        End If
                    ElseIf mbShowComboBox Then
                        If moLookupComboBox Is Nothing Then
                            msErrorMsg = GetLangString(84)
                            ShowLookup = False
                        ElseIf moLookupComboBox.Items.Count = 0 Then
                            msErrorMsg = GetLangString(84)
                            ShowLookup = False
                        End If
                    End If
                End If

                ' Exiting here skips the Dispose below, so after a validation failure the caller
                ' can correct the settings and call again on the same instance.
                If Not ShowLookup Then Exit Function

                ' Combo mode is single choice with no menus, whatever the caller set. The fields
                ' themselves are overwritten, so these properties read back False afterwards.
                If mbShowComboBox Then
                    mbSaveMenu = False
                    mbFilterMenu = False
                    mbArchiveMenu = False
                    mbHelpMenu = False
                    mbAllowMultiSelect = False
                End If

                If ShowLookup Then
                    .Caption = msCaption
                    .AllowMultiSelect = mbAllowMultiSelect
                    .LookupComboBox = Nothing
                    .LookupComboBox = moLookupComboBox
                    .SaveMenu = mbSaveMenu
                    .FilterMenu = mbFilterMenu
                    .ArchiveMenu = mbArchiveMenu
                    .HelpMenu = mbHelpMenu
                    .ShowSearchMenu = mbShowSearchMenu
                    .ShowComboBox = mbShowComboBox
                    .MessageTitle = msMessageTitle
                    ' Only one source goes to the form: the DataSet in grid mode, or the
                    ' default-lookup settings in combo mode.
                    If Not mbShowComboBox Then
                        .DataSet = moDataSet
                    Else
                        .ComboBox_SetDefaultLookup = mbComboBox_SetDefaultLookup
                        .ComboBox_SetDefaultLookupIndex = miComboBox_SetDefaultLookupIndex
                    End If

                    If Not moFormIcon Is Nothing Then
                        .FormIcon = moFormIcon
                    Else
                        .FormIcon = moFrmLookup
                    End If

                    Dim iIndex As Integer
                    ' Stops at Length - 2 so the spare slot, which holds Nothing, is never
                    ' trimmed. With two names the array has three slots and the loop visits 0 and
                    ' 1. Blank names, and names not found in the first table, are not passed on.
                    For iIndex = 0 To msHidddenColumnName.Length - 2
                        If Not msHidddenColumnName(iIndex).Trim = "" Then
                            If ValidateColumnName(iIndex) Then
                                .HiddenColumnName(iIndex) = msHidddenColumnName(iIndex)
                            End If
                        End If
                    Next

                    ' Blocks until the form closes, and IndexChanged can fire during this call.
                    .ShowDialog()

                    ' An empty selection is reported as Nothing rather than as a DataSet with no
                    ' tables.
                    If .SelectedDataSet.Tables.Count = 0 Then
                        moSelectedDataSet = Nothing
                    Else
                        moSelectedDataSet = .SelectedDataSet
                        End If
                End If


            End With

            ' Afterwards the field is Nothing. A later call on this instance that passes
            ' validation then has no form to use, ends in the Catch and returns False.
            moFrmLookup.Dispose()
            moFrmLookup = Nothing

        Catch ex As Exception
            ' ErrorMsg gets a general message, with a second message appended when the exception
            ' object reports WriteToLog.
            msErrorMsg = GetLangString(1)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & " " & GetLangString(2)
            End If
            moException.HandleException(ex)
            ShowLookup = False

        Finally

        End Try

    End Function

    Public Sub New()
        ' Makes slot 0, the spare, an empty string instead of Nothing.
        msHidddenColumnName(miHiddenColIndex) = ""
    End Sub

    ''' <summary>
    ''' The fields are reset first so that any setting the client handler leaves alone goes back to
    ''' a default instead of keeping what ShowLookup used. RaiseEvent runs the handlers
    ''' synchronously, so the copy-back below sees their changes.
    ''' </summary>
    Private Sub moFrmLookup_IndexChanged(ByVal iSelectedIndex As Integer, ByVal sSelectedText As String) Handles moFrmLookup.IndexChanged

        'written to trap the event and then, raise that event to the client application
        Try
            'initialze properties to initial values so that we want have lingering error
            moDataSet = Nothing
            msCaption = ""
            mbAllowMultiSelect = False
            mbSaveMenu = False
            mbFilterMenu = False
            mbArchiveMenu = False
            mbHelpMenu = False
            moFormIcon = Nothing
            mbShowSearchMenu = True


            RaiseEvent GetChangedIndex(iSelectedIndex, sSelectedText)

            'set the return options again
            With moFrmLookup
                .Caption = msCaption
                .AllowMultiSelect = mbAllowMultiSelect
                ' The DataSet is copied even when the handler left it Nothing.
                .DataSet = moDataSet
                .SaveMenu = mbSaveMenu
                .FilterMenu = mbFilterMenu
                .ArchiveMenu = mbArchiveMenu
                .HelpMenu = mbHelpMenu
                .FormIcon = moFormIcon
                .ShowSearchMenu = mbShowSearchMenu
            End With

        Catch ex As Exception
            msErrorMsg = GetLangString(1)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & " " & GetLangString(2)
            End If
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks only the first table of the DataSet. In combo mode, or when the DataSet has no
    ''' tables, the lookup throws and the Catch returns False, so the name is not passed to the
    ''' form.
    ''' </summary>
    Private Function ValidateColumnName(ByVal iColIndex As Integer) As Boolean
        Try
            ValidateColumnName = False
            If moDataSet.Tables(0).Columns.Contains(msHidddenColumnName(iColIndex)) Then
                ValidateColumnName = True
            End If
        Catch ex As Exception
            ValidateColumnName = False
            moException.HandleException(ex)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns True for 0 through the spare index inclusive. A write can therefore replace an
    ''' existing name or fill the spare, but never skip ahead.
    ''' </summary>
    Private Function ValidateIndex(ByVal iHiddenColIndex As Integer) As Boolean
        Try
            ValidateIndex = True
            If iHiddenColIndex < 0 Or iHiddenColIndex > miHiddenColIndex Then
                ValidateIndex = False
            End If
        Catch ex As Exception
            ValidateIndex = True
            moException.HandleException(ex)
        Finally

        End Try
    End Function
#End Region
End Class
