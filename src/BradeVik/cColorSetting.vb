' Keeps a grid and text box colour scheme in shared fields, loads it from and saves it to the
' appSettings section of the executable's configuration file, and paints it onto DataGridView and
' TextBox controls. GetColorSettings first adds any missing key with a built-in value, then reads
' the eleven Default* keys and eleven plain keys into the moDefaultColor and moColor arrays and
' copies them into the named fields. ApplyColorSetting_ForGrid,
' ApplyColorSettings_ForReadOnlyColumn and ApplyColorSettings_AfterSortingColumn each call it
' first and paint only when it returns True. The text box methods and
' ApplyColor_ForGridCellValueChange use the fields as last loaded, so a load must come before
' them. SaveColorSettings writes the SetColors values back under the plain keys, and every array
' and key list shares the index order fixed by the miIndex constants.
Option Strict Off
Option Explicit On

Imports System.IO
Imports BrabetiaUtils
Imports System.Configuration
Imports System.Windows.Forms
Imports System.Drawing

Public Class cColorSetting

    ''' <summary>
    ''' Opened afresh by GetColorSettings and SaveColorSettings and set back to Nothing when they
    ''' succeed; no other member reads it.
    ''' </summary>
    Private Shared moConfig As Configuration
    Private Shared msErrMsg As String
    ''' <summary>
    ''' Form handed to the colour editor as its FormIcon; when this is Nothing, ShowColorEditor
    ''' hands the editor itself instead.
    ''' </summary>
    Private Shared moFormIcon As System.Windows.Forms.Form
    ''' <summary>
    ''' Current colours as last loaded by GetColorSettings; before any load each holds Color.Empty,
    ''' the default value of the Color structure.
    ''' </summary>
    Private Shared moOddColor, moEvenColor As Color
    Private Shared moForeColor, moBackColor As Color
    Private Shared moReadOnlyColumnForeColor, moReadOnlyColumnBackColor As Color
    Private Shared moSortColumnHeaderColor, moUnSortColumnHeaderColor As Color
    Private Shared moTextBoxForeColor, moTextBoxBackColor As Color
    Private Shared moValueChangedColor As Color
    ''' <summary>
    ''' Default colours, filled from the Default* keys by GetColorSettings in the same way as the
    ''' current colours above.
    ''' </summary>
    Private Shared moDefaultOddColor, moDefaultEvenColor As Color
    Private Shared moDefaultForeColor, moDefaultBackColor As Color
    Private Shared moDefaultReadOnlyColumnForeColor, moDefaultReadOnlyColumnBackColor As Color
    Private Shared moDefaultSortColumnHeaderColor, moDefaultUnSortColumnHeaderColor As Color
    Private Shared moDefaultTextBoxForeColor, moDefaultTextBoxBackColor As Color
    Private Shared moDefaultValueChangedColor As Color


    ''' <summary>
    ''' Config key names for the default colours; the plain names below hold the current colours,
    ''' and both lists are seeded from the same first-run values.
    ''' </summary>
    Private Const msDefaultOddColor As String = "DefaultOddColor"
    Private Const msDefaultEvenColor As String = "DefaultEvenColor"
    Private Const msDefaultForeColor As String = "DefaultForeColor"
    Private Const msDefaultBackColor As String = "DefaultBackColor"
    Private Const msDefaultReadOnlyColumnForeColor As String = "DefaultReadOnlyColumnForeColor"
    Private Const msDefaultReadOnlyColumnBackColor As String = "DefaultReadOnlyColumnBackColor"
    Private Const msDefaultSortColumnHeaderColor As String = "DefaultSortColumnHeaderColor"
    Private Const msDefaultUnSortColumnHeaderColor As String = "DefaultUnSortColumnHeaderColor"
    Private Const msDefaultTextBoxForeColor As String = "DefaultTextBoxForeColor"
    Private Const msDefaultTextBoxBackColor As String = "DefaultTextBoxBackColor"
    Private Const msDefaultValueChangedColor As String = "DefaultValueChangedColor"

    Private Const msOddColor As String = "OddColor"
    Private Const msEvenColor As String = "EvenColor"
    Private Const msForeColor As String = "ForeColor"
    Private Const msBackColor As String = "BackColor"
    Private Const msReadOnlyColumnForeColor As String = "ReadOnlyColumnForeColor"
    Private Const msReadOnlyColumnBackColor As String = "ReadOnlyColumnBackColor"
    Private Const msSortColumnHeaderColor As String = "SortColumnHeaderColor"
    Private Const msUnSortColumnHeaderColor As String = "UnSortColumnHeaderColor"
    Private Const msTextBoxForeColor As String = "TextBoxForeColor"
    Private Const msTextBoxBackColor As String = "TextBoxBackColor"
    Private Const msValueChangedColor As String = "ValueChangedColor"

    ''' <summary>
    ''' Positions shared by moColor, moDefaultColor, msColorKey, msDefaultColorKey, iFirstRunColors
    ''' and miSetColor; a new colour needs an entry at the same index in every one of them.
    ''' </summary>
    Private Const miIndexOddColor As Integer = 0
    Private Const miIndexEvenColor As Integer = 1
    Private Const miIndexForeColor As Integer = 2
    Private Const miIndexBackColor As Integer = 3
    Private Const miIndexReadOnlyColumnForeColor As Integer = 4
    Private Const miIndexReadOnlyColumnBackColor As Integer = 5
    Private Const miIndexSortColumnHeaderColor As Integer = 6
    Private Const miIndexUnSortColumnHeaderColor As Integer = 7
    Private Const miIndexTextBoxForeColor As Integer = 8
    Private Const miIndexTextBoxBackColor As Integer = 9
    Private Const miIndexValueChangedColor As Integer = 10

    ''' <summary>
    ''' Color is a structure, so this array holds copies of the fields taken at type initialisation,
    ''' all Color.Empty; later writes to a field or to an element do not reach the other until
    ''' GetColorSettings copies the elements into the fields.
    ''' </summary>
    Private Shared moColor() As Color = New Color() {moOddColor, moEvenColor, moForeColor, moBackColor, _
                moReadOnlyColumnForeColor, moReadOnlyColumnBackColor, _
                moSortColumnHeaderColor, moUnSortColumnHeaderColor, _
                moTextBoxForeColor, moTextBoxBackColor, _
                moValueChangedColor}
    Private Shared moDefaultColor() As Color = New Color() {moDefaultOddColor, moDefaultEvenColor, moDefaultForeColor, moDefaultBackColor, _
                moDefaultReadOnlyColumnForeColor, moDefaultReadOnlyColumnBackColor, _
                moDefaultSortColumnHeaderColor, moDefaultUnSortColumnHeaderColor, _
                moDefaultTextBoxForeColor, moDefaultTextBoxBackColor, _
                moDefaultValueChangedColor}
    ''' <summary>
    ''' Shared initialisers run in source order, so these key arrays must stay above miTotalColor,
    ''' whose initialiser reads msDefaultColorKey.Length.
    ''' </summary>
    Private Shared msDefaultColorKey() As String = New String() {msDefaultOddColor, msDefaultEvenColor, msDefaultForeColor, msDefaultBackColor, _
                msDefaultReadOnlyColumnForeColor, msDefaultReadOnlyColumnBackColor, _
                msDefaultSortColumnHeaderColor, msDefaultUnSortColumnHeaderColor, _
                msDefaultTextBoxForeColor, msDefaultTextBoxBackColor, _
                msDefaultValueChangedColor}
    Private Shared msColorKey() As String = New String() {msOddColor, msEvenColor, msForeColor, msBackColor, _
                msReadOnlyColumnForeColor, msReadOnlyColumnBackColor, _
                msSortColumnHeaderColor, msUnSortColumnHeaderColor, _
                msTextBoxForeColor, msTextBoxBackColor, _
                msValueChangedColor}
    ''' <summary>
    ''' Number of colour entries, 11 here; declared without a type, so under Option Strict Off it is
    ''' an Object holding that Integer.
    ''' </summary>
    Private Shared miTotalColor = msDefaultColorKey.Length
    ''' <summary>
    ''' An array bound gives the upper index, so this array and miSetColor get miTotalColor + 1
    ''' elements (0 to 11), while the colour loops use only 0 to miTotalColor - 1.
    ''' </summary>
    Private Shared mbVisibleColors(miTotalColor) As Boolean
    ''' <summary>
    ''' ARGB values that SaveColorSettings writes under the plain keys, set through SetColors; an
    ''' entry never set stays 0, which Color.FromArgb reads back as fully transparent black.
    ''' </summary>
    Private Shared miSetColor(miTotalColor) As Integer
    Private Shared moException As New cException

    ''' <summary>
    ''' These indexed setters change only the array element, not the matching named field, and the
    ''' next GetColorSettings overwrites both from the config file.
    ''' </summary>
    Public Shared Property DefaultColors(ByVal iIndex As Integer) As Color
        Get
            Return moDefaultColor(iIndex)
        End Get
        Set(ByVal Value As Color)
            moDefaultColor(iIndex) = Value
        End Set
    End Property

    Public Shared Property Colors(ByVal iIndex As Integer) As Color
        Get
            Return moColor(iIndex)
        End Get
        Set(ByVal Value As Color)
            moColor(iIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Staging values for SaveColorSettings in the same index order; these, not the Colors array,
    ''' are what gets saved.
    ''' </summary>
    Public Shared Property SetColors(ByVal iIndex As Integer) As Integer
        Get
            Return miSetColor(iIndex)
        End Get
        Set(ByVal Value As Integer)
            miSetColor(iIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns miTotalColor, the number of colour entries, as Object since no type is given.
    ''' </summary>
    Public Shared ReadOnly Property NoOfColorSet()
        Get
            Return miTotalColor
        End Get
    End Property

    ''' <summary>
    ''' The enum index is used directly as the array index; the constructor sets the defaults read
    ''' here.
    ''' </summary>
    Public Shared Property VisibleStatusForColors(ByVal iIndex As mGlobal.EnumColorSettings) As Boolean
        Get
            Return mbVisibleColors(iIndex)
        End Get
        Set(ByVal Value As Boolean)
            mbVisibleColors(iIndex) = Value
        End Set
    End Property


    ''' <summary>
    ''' Untyped, so it is stored and returned as Object; no other member of this class sets it.
    ''' </summary>
    Public Shared Property ErrMessage()
        Get
            ErrMessage = msErrMsg
        End Get
        Set(ByVal Value)
            msErrMsg = Value
        End Set
    End Property

    Public Shared Property FormIcon() As System.Windows.Forms.Form
        Get
            Return moFormIcon
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            moFormIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' Each named property only reads or writes its field, without touching the moColor array or
    ''' the config file, so a value set here lasts until the next GetColorSettings replaces it.
    ''' </summary>
    Public Shared Property OddColor() As Color
        Get
            Return moOddColor
        End Get
        Set(ByVal Value As Color)
            moOddColor = Value
        End Set
    End Property

    Public Shared Property EvenColor() As Color
        Get
            Return moEvenColor
        End Get
        Set(ByVal Value As Color)
            moEvenColor = Value
        End Set
    End Property

    Public Shared Property ForeColor() As Color
        Get
            Return moForeColor
        End Get
        Set(ByVal Value As Color)
            moForeColor = Value
        End Set
    End Property

    Public Shared Property BackColor() As Color
        Get
            Return moBackColor
        End Get
        Set(ByVal Value As Color)
            moBackColor = Value
        End Set
    End Property

    Public Shared Property ReadOnlyColumnForeColor() As Color
        Get
            Return moReadOnlyColumnForeColor
        End Get
        Set(ByVal Value As Color)
            moReadOnlyColumnForeColor = Value
        End Set
    End Property

    Public Shared Property ReadOnlyColumnBackColor() As Color
        Get
            Return moReadOnlyColumnBackColor
        End Get
        Set(ByVal Value As Color)
            moReadOnlyColumnBackColor = Value
        End Set
    End Property

    Public Shared Property SortColumnHeaderColor() As Color
        Get
            Return moSortColumnHeaderColor
        End Get
        Set(ByVal Value As Color)
            moSortColumnHeaderColor = Value
        End Set
    End Property

    Public Shared Property UnSortColumnHeaderColor() As Color
        Get
            Return moUnSortColumnHeaderColor
        End Get
        Set(ByVal Value As Color)
            moUnSortColumnHeaderColor = Value
        End Set
    End Property

    Public Shared Property TextBoxForeColor() As Color
        Get
            Return moTextBoxForeColor
        End Get
        Set(ByVal Value As Color)
            moTextBoxForeColor = Value
        End Set
    End Property

    Public Shared Property TextBoxBackColor() As Color
        Get
            Return moTextBoxBackColor
        End Get
        Set(ByVal Value As Color)
            moTextBoxBackColor = Value
        End Set
    End Property

    Public Shared Property ValueChangedColor() As Color
        Get
            Return moValueChangedColor
        End Get
        Set(ByVal Value As Color)
            moValueChangedColor = Value
        End Set
    End Property

    Public Shared Property DefaultOddColor() As Color
        Get
            Return moDefaultOddColor
        End Get
        Set(ByVal Value As Color)
            moDefaultOddColor = Value
        End Set
    End Property

    Public Shared Property DefaultEvenColor() As Color
        Get
            Return moDefaultEvenColor
        End Get
        Set(ByVal Value As Color)
            moDefaultEvenColor = Value
        End Set
    End Property

    Public Shared Property DefaultForeColor() As Color
        Get
            Return moDefaultForeColor
        End Get
        Set(ByVal Value As Color)
            moDefaultForeColor = Value
        End Set
    End Property

    Public Shared Property DefaultBackColor() As Color
        Get
            Return moDefaultBackColor
        End Get
        Set(ByVal Value As Color)
            moDefaultBackColor = Value
        End Set
    End Property

    Public Shared Property DefaultReadOnlyColumnForeColor() As Color
        Get
            Return moDefaultReadOnlyColumnForeColor
        End Get
        Set(ByVal Value As Color)
            moDefaultReadOnlyColumnForeColor = Value
        End Set
    End Property

    Public Shared Property DefaultReadOnlyColumnBackColor() As Color
        Get
            Return moDefaultReadOnlyColumnBackColor
        End Get
        Set(ByVal Value As Color)
            moDefaultReadOnlyColumnBackColor = Value
        End Set
    End Property

    Public Shared Property DefaultSortColumnHeaderColor() As Color
        Get
            Return moDefaultSortColumnHeaderColor
        End Get
        Set(ByVal Value As Color)
            moDefaultSortColumnHeaderColor = Value
        End Set
    End Property

    Public Shared Property DefaultUnSortColumnHeaderColor() As Color
        Get
            Return moDefaultUnSortColumnHeaderColor
        End Get
        Set(ByVal Value As Color)
            moDefaultUnSortColumnHeaderColor = Value
        End Set
    End Property

    Public Shared Property DefaultTextBoxForeColor() As Color
        Get
            Return moDefaultTextBoxForeColor
        End Get
        Set(ByVal Value As Color)
            moDefaultTextBoxForeColor = Value
        End Set
    End Property

    Public Shared Property DefaultTextBoxBackColor() As Color
        Get
            Return moDefaultTextBoxBackColor
        End Get
        Set(ByVal Value As Color)
            moDefaultTextBoxBackColor = Value
        End Set
    End Property

    Public Shared Property DefaultValueChangedColor() As Color
        Get
            Return moDefaultValueChangedColor
        End Get
        Set(ByVal Value As Color)
            moDefaultValueChangedColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Shows the colour editor as a modal dialog; ShowDialog blocks until the user closes it, and
    ''' the form is disposed after that.
    ''' </summary>
    Public Sub ShowColorEditor()
        Try
            Dim oDisplayfrm As New frmColorSettings

            oDisplayfrm.ShowInTaskbar = False
            If Not moFormIcon Is Nothing Then
                oDisplayfrm.FormIcon = moFormIcon
            Else
                oDisplayfrm.FormIcon = oDisplayfrm
            End If

            oDisplayfrm.ShowDialog()

            oDisplayfrm.Dispose()
            oDisplayfrm = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the colours and, only if that succeeds, paints row, selection and header colours on
    ''' the grid.
    ''' </summary>
    Public Sub ApplyColorSetting_ForGrid(ByVal grd As DataGridView)
        Dim iColIndex As Integer

        Try
            If GetColorSettings() = True Then
                With grd
                    ' With header visual styles on, the grid ignores header cell back colours, so
                    ' this must be off for the header colour below to show.
                    .EnableHeadersVisualStyles = False
                    ' DefaultCellStyle covers every row and AlternatingRowsDefaultCellStyle
                    ' overrides it on indexes 1, 3, 5 and so on, so the odd colour lands on the
                    ' first, third and fifth displayed rows (indexes 0, 2, 4).
                    .DefaultCellStyle.BackColor = moOddColor
                    .AlternatingRowsDefaultCellStyle.BackColor = moEvenColor
                    .DefaultCellStyle.SelectionBackColor = moBackColor
                    .DefaultCellStyle.SelectionForeColor = moForeColor
                    ' Every header starts with the unsorted colour;
                    ' ApplyColorSettings_AfterSortingColumn marks the sorted one afterwards.
                    For iColIndex = 0 To grd.Columns.Count - 1
                        .Columns(iColIndex).HeaderCell.Style.BackColor = moUnSortColumnHeaderColor
                    Next
                End With
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the settings, then gives read-only columns their own fore and back colours; writable
    ''' columns are left as they are.
    ''' </summary>
    Public Sub ApplyColorSettings_ForReadOnlyColumn(ByVal grd As DataGridView)
        Dim iRowIndex, iColIndex As Integer

        Try
            If GetColorSettings() = True Then
                With grd
                    For iColIndex = 0 To .Columns.Count - 1
                        If .Columns(iColIndex).ReadOnly = True Then
                            ' A cell's own Style outranks the alternating-row style, which
                            ' outranks the column's DefaultCellStyle, so setting each existing
                            ' cell is what keeps the read-only back colour on alternate rows; rows
                            ' added later get only the column default, so call again after filling
                            ' the grid.
                            For iRowIndex = 0 To .RowCount - 1
                                .Rows(iRowIndex).Cells(iColIndex).Style.BackColor = moReadOnlyColumnBackColor
                            Next
                            ' ApplyColorSetting_ForGrid sets only the back colour of the
                            ' alternating style, so this column fore colour shows on every row of
                            ' the column.
                            .Columns(iColIndex).DefaultCellStyle.ForeColor = moReadOnlyColumnForeColor
                            .Columns(iColIndex).DefaultCellStyle.BackColor = moReadOnlyColumnBackColor
                        End If
                    Next
                End With
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives the header at iCurrentColHeaderIndex the sorted colour and every other header the
    ''' unsorted one; with five columns and index 2, header 2 gets the sort colour and 0, 1, 3 and 4
    ''' the unsorted, while an index outside 0 to Count - 1, such as -1, leaves every header
    ''' unsorted.
    ''' </summary>
    Public Sub ApplyColorSettings_AfterSortingColumn(ByVal grd As DataGridView, ByVal iCurrentColHeaderIndex As Integer)
        Dim iColIndex As Integer

        Try
            If GetColorSettings() = True Then
                With grd
                    .EnableHeadersVisualStyles = False
                    For iColIndex = 0 To .Columns.Count - 1
                        If iColIndex = iCurrentColHeaderIndex Then
                            .Columns(iCurrentColHeaderIndex).HeaderCell.Style.BackColor = moSortColumnHeaderColor
                        Else
                            .Columns(iColIndex).HeaderCell.Style.BackColor = moUnSortColumnHeaderColor
                        End If
                    Next
                End With
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the control tree depth first and colours each TextBox, recursing into any control with
    ''' children so boxes inside panels and group boxes are reached; it does not reload, so it uses
    ''' the fields as GetColorSettings last set them, or Color.Empty if no load has run.
    ''' </summary>
    Public Sub ApplyColor_ForTextBoxes(ByVal Container As Control)
        Dim oControl As Control

        Try
            For Each oControl In Container.Controls
                If TypeOf oControl Is TextBox Then
                    oControl.ForeColor = moTextBoxForeColor
                    oControl.BackColor = moTextBoxBackColor
                End If
                If oControl.Controls.Count <> 0 Then
                    ApplyColor_ForTextBoxes(oControl)
                End If
            Next

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' TextChanged handler that turns the sender's text the value-changed colour; under Option
    ''' Strict Off, sender.ForeColor is resolved at run time, so any sender with a ForeColor works.
    ''' </summary>
    Private Sub ValueChangeColor(ByVal sender As Object, _
                                ByVal e As System.EventArgs)

        Try
            sender.ForeColor = moValueChangedColor
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hooks ValueChangeColor to TextChanged on every TextBox in the tree; TextChanged also fires
    ''' when code sets Text, so hook after loading values or they take the changed colour at once,
    ''' and each call adds one more handler to every box.
    ''' </summary>
    Public Sub ApplyColor_ForValueChange(ByVal Container As Control)
        Dim oControl As Control
        ' One delegate, bound to this instance, serves every text box, so the hooked boxes keep a
        ' reference to this object.
        Dim oValueChangeHandler As New System.EventHandler(AddressOf ValueChangeColor)

        Try
            For Each oControl In Container.Controls
                If TypeOf oControl Is TextBox Then
                    AddHandler oControl.TextChanged, oValueChangeHandler
                End If
                If oControl.Controls.Count <> 0 Then
                    ApplyColor_ForValueChange(oControl)
                End If
            Next

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Colours the current cell's text with the value-changed colour as last loaded; with no
    ''' current cell, CurrentCell is Nothing and the resulting exception goes to HandleException.
    ''' </summary>
    Public Sub ApplyColor_ForGridCellValueChange(ByVal grd As DataGridView)

        Try
            grd.CurrentCell.Style.ForeColor = moValueChangedColor
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True once every field has been loaded from appSettings; it returns False when the
    ''' configuration cannot be opened or any step throws, and in that case the named fields keep
    ''' their earlier values.
    ''' </summary>
    Public Shared Function GetColorSettings() As Boolean
        Dim bRet As Boolean
        Dim colorKey As KeyValueConfigurationCollection
        Dim i, j, n As Integer
        ' First-run values in miIndex order, used for both the Default* key and the plain key, so
        ' a new file starts with each current colour equal to its default; they are stored as
        ' Integer ARGB, so Color.White.ToArgb() is -1 and is written as the text "-1".
        Dim iFirstRunColors() As Integer = {Color.White.ToArgb(), Color.FromArgb(239, 237, 222).ToArgb(), _
                           Color.White.ToArgb(), Color.FromArgb(49, 106, 197).ToArgb(), _
                            Color.Black.ToArgb(), Color.FromArgb(255, 255, 204).ToArgb(), _
                            Color.White.ToArgb(), Color.FromArgb(239, 237, 222).ToArgb(), _
                            Color.Black.ToArgb(), Color.White.ToArgb(), Color.Red.ToArgb()}
        Dim ArrAllKeys() As String
        Try
            bRet = False
            ' Every Apply call on a grid comes here and, when keys are missing, saves the exe
            ' configuration file. If that file cannot be written, Save throws, the catch runs, the
            ' result stays False and no colours are applied.
            moConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            If Not moConfig Is Nothing Then
                colorKey = moConfig.AppSettings.Settings
                'Make a copy of all the keys in the appSettings class
                'And sort the copied list. Sort is needed
                'because we will be using the binary search method.
                n = colorKey.AllKeys.Length
                ArrAllKeys = colorKey.AllKeys
                ' Sort and BinarySearch both use the default string comparer, so the order they
                ' assume agrees.
                Array.Sort(ArrAllKeys)
                For i = 0 To miTotalColor - 1
                    ' If a key did not exist: add it, with default color.
                    j = Array.BinarySearch(ArrAllKeys, msDefaultColorKey(i))
                    ' BinarySearch returns a negative number, the complement of the insertion
                    ' point, when the key is absent; ArrAllKeys is not refreshed after an Add
                    ' here, which does no harm because each name in the key arrays is distinct.
                    If j < 0 Then
                        colorKey.Add(msDefaultColorKey(i), iFirstRunColors(i))
                    End If
                Next
                For i = 0 To miTotalColor - 1
                    ' If a key did not exist: add it, with default color.
                    j = Array.BinarySearch(ArrAllKeys, msColorKey(i))
                    If j < 0 Then
                        colorKey.Add(msColorKey(i), iFirstRunColors(i))
                    End If
                Next
                'Save and then retrieve the new settings
                ' Saved only when keys were added (n counts them before): Mono writes an unchanged
                ' appSettings section as empty, which would drop every key in it.
                If colorKey.AllKeys.Length <> n Then moConfig.Save()
                ' Reads and sorts the keys again so that the load loops below also find the keys
                ' just added.
                n = colorKey.AllKeys.Length
                ArrAllKeys = colorKey.AllKeys
                Array.Sort(ArrAllKeys)
                For i = 0 To miTotalColor - 1
                    j = Array.BinarySearch(ArrAllKeys, msDefaultColorKey(i))
                    If j >= 0 Then
                        ' The stored text converts to Integer implicitly under Option Strict Off,
                        ' so "-1" gives white; text that is not a number throws, and the catch
                        ' returns False before any named field changes, though earlier array
                        ' elements are already replaced.
                        moDefaultColor(i) = Color.FromArgb(colorKey(ArrAllKeys(j)).Value)
                    End If
                Next
                For i = 0 To miTotalColor - 1
                    j = Array.BinarySearch(ArrAllKeys, msColorKey(i))
                    If j >= 0 Then
                        moColor(i) = Color.FromArgb(colorKey(ArrAllKeys(j)).Value)
                    End If
                Next
                ' Copies the arrays into the named fields the other methods read; each line must
                ' use the miIndex constant that matches its field.
                moDefaultOddColor = moDefaultColor(miIndexOddColor)
                moDefaultEvenColor = moDefaultColor(miIndexEvenColor)
                moDefaultForeColor = moDefaultColor(miIndexForeColor)
                moDefaultBackColor = moDefaultColor(miIndexBackColor)
                moDefaultReadOnlyColumnForeColor = moDefaultColor(miIndexReadOnlyColumnForeColor)
                moDefaultReadOnlyColumnBackColor = moDefaultColor(miIndexReadOnlyColumnBackColor)
                moDefaultSortColumnHeaderColor = moDefaultColor(miIndexSortColumnHeaderColor)
                moDefaultUnSortColumnHeaderColor = moDefaultColor(miIndexUnSortColumnHeaderColor)
                moDefaultTextBoxForeColor = moDefaultColor(miIndexTextBoxForeColor)
                moDefaultTextBoxBackColor = moDefaultColor(miIndexTextBoxBackColor)
                moDefaultValueChangedColor = moDefaultColor(miIndexValueChangedColor)

                moOddColor = moColor(miIndexOddColor)
                moEvenColor = moColor(miIndexEvenColor)
                moForeColor = moColor(miIndexForeColor)
                moBackColor = moColor(miIndexBackColor)
                moReadOnlyColumnForeColor = moColor(miIndexReadOnlyColumnForeColor)
                moReadOnlyColumnBackColor = moColor(miIndexReadOnlyColumnBackColor)
                moSortColumnHeaderColor = moColor(miIndexSortColumnHeaderColor)
                moUnSortColumnHeaderColor = moColor(miIndexUnSortColumnHeaderColor)
                moTextBoxForeColor = moColor(miIndexTextBoxForeColor)
                moTextBoxBackColor = moColor(miIndexTextBoxBackColor)
                moValueChangedColor = moColor(miIndexValueChangedColor)
                ' Released only on success; after a failure moConfig keeps the opened
                ' configuration until the next call replaces it.
                moConfig = Nothing
                bRet = True
                GetColorSettings = bRet
                colorKey = Nothing
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes miSetColor under the plain colour keys and returns True once saved, leaving the
    ''' Default* keys untouched; it returns False when the file is read-only, the configuration
    ''' cannot be opened or any step throws.
    ''' </summary>
    Public Shared Function SaveColorSettings() As Boolean
        Dim bRet As Boolean
        Dim colorKey As KeyValueConfigurationCollection
        Dim sPath As String
        Dim i, n As Integer
        Dim ArrAllKeys() As String
        Dim iKeyIndex As Integer

        Try
            bRet = False
            moConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            If Not moConfig Is Nothing Then
                sPath = moConfig.FilePath
                ' The read-only check runs only when the file exists; for a read-only file the
                ' user gets a message built from GetLangString texts and nothing is written.
                If File.Exists(sPath) = True AndAlso _
                    (File.GetAttributes(sPath) And (FileAttributes.ReadOnly)) = _
                    FileAttributes.ReadOnly Then
                    MsgBox(GetLangString(47) & " " & sPath & " " & GetLangString(49) & vbCrLf & _
                            GetLangString(46) & " " & GetLangString(48), MsgBoxStyle.Information, GetLangString(23))
                Else
                    colorKey = moConfig.AppSettings.Settings
                    'Make a copy of all the keys in the appSettings class
                    'And sort the copied list. Sort is needed
                    'because we will be using the binary search method.
                    n = colorKey.AllKeys.Length
                    ArrAllKeys = colorKey.AllKeys
                    Array.Sort(ArrAllKeys)
                    For i = 0 To miTotalColor - 1
                        ' Each plain key that is present is removed, so the Add below creates a
                        ' fresh entry carrying the new value.
                        iKeyIndex = Array.BinarySearch(ArrAllKeys, msColorKey(i))
                        'Remove the key to be updated
                        If iKeyIndex >= 0 Then
                            colorKey.Remove(ArrAllKeys(iKeyIndex))
                        End If
                    Next
                    n = colorKey.AllKeys.Length
                    ' After the removals the refreshed list holds none of the plain keys, so each
                    ' one is added back with its miSetColor value, stored as Integer text.
                    ArrAllKeys = colorKey.AllKeys
                    Array.Sort(ArrAllKeys)
                    For i = 0 To miTotalColor - 1
                        iKeyIndex = Array.BinarySearch(ArrAllKeys, msColorKey(i))
                        If iKeyIndex < 0 Then
                            colorKey.Add(msColorKey(i), miSetColor(i))
                        End If
                    Next
                    colorKey = Nothing
                    ' Save writes the whole configuration; if it throws, the catch runs and the
                    ' function returns False.
                    moConfig.Save()
                    moConfig = Nothing
                    bRet = True
                End If
            Else
                bRet = False
            End If
            SaveColorSettings = bRet
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' The constructor runs per instance but the flags are shared, so every New sets them again:
    ''' indexes 1 to miTotalColor become True, and index 0 keeps its default False unless set
    ''' through VisibleStatusForColors.
    ''' </summary>
    Public Sub New()
        Dim i As Integer

        For i = 1 To miTotalColor
            mbVisibleColors(i) = True
        Next
    End Sub
End Class
