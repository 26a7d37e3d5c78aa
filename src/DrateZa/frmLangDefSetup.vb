' Lets the user either pick the active language or maintain the list of language definitions,
' depending on the mode reported by a ClsLangMaint instance created at load. In selection mode the
' definition frame, Add and Delete are hidden, and Accept sets the current language pointer and
' closes the form. In setup mode, choosing an entry in cboLanguage shows its stored name, id and
' font; Add switches to picking a new id from a fixed list in cboLangID; Accept copies the fields
' onto the maintenance object and saves. mbAddNew, read by Accept and Cancel and set by Add,
' separates adding from editing. After each save or delete, FillLanguages reloads the list and
' ClearAllValues resets the fields.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Public Class frmLangDefSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pairs a display name with a language id; its two properties are used as DisplayMember and
    ''' ValueMember for both combo boxes.
    ''' </summary>
    Private Class LangDef
        Private sLangName As String
        Private sLangId As String

        Public ReadOnly Property LangName() As String
            Get
                Return sLangName
            End Get
        End Property
        Public ReadOnly Property LangId() As String
            Get
                Return sLangId
            End Get
        End Property
        Public Sub New(ByVal sLngName As String, ByVal sLngId As String)
            sLangName = sLngName
            sLangId = sLngId
        End Sub
    End Class
    ''' <summary>
    ''' Created in the Load handler; every read and write of stored language data goes through it.
    ''' </summary>
    Private mobjLangMaint As ClsLangMaint
    ''' <summary>
    ''' True from an Add click until a successful Accept or a Cancel; it decides whether Accept
    ''' saves a new language or updates the selected one.
    ''' </summary>
    Private mbAddNew As Boolean
    ''' <summary>
    ''' Copied once at load and compared against OperationMode.iSelection and OperationMode.iSetup
    ''' throughout the form.
    ''' </summary>
    Private miModeOfOperation As Integer

    'Selected lang ID in Fill Lang
    Private msSelectedLangId As String

    'current Language name
    Private msCurrentLanguage As String
    ''' <summary>
    ''' The Load handler reads this form's Icon first, so it must be set before the form is shown;
    ''' if it is Nothing, Load fails at once and the rest of its setup is skipped.
    ''' </summary>
    Private moFormIcon As Form

    ''' <summary>
    ''' Every handler passes caught exceptions here; the Exception property can replace this default
    ''' instance.
    ''' </summary>
    Private moException As New cException

    Friend Property FormIcon() As System.Windows.Forms.Form
        Get
            Return moFormIcon
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            moFormIcon = Value
        End Set
    End Property

    Public WriteOnly Property Exception() As cException
        Set(ByVal Value As cException)
            moException = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the fixed list of ids offered when adding a language. It ends with a blank pair,
    ''' whose empty text the id-selection handler treats as no choice.
    ''' </summary>
    Private Sub LoadLangID()
        Dim oLngidList As New System.Collections.ArrayList

        Try

            oLngidList.Add(New LangDef("English", "ENG"))
            oLngidList.Add(New LangDef("Spanish", "SPN"))
            oLngidList.Add(New LangDef("Portuguese", "POR"))
            oLngidList.Add(New LangDef("Italian", "ITA"))
            oLngidList.Add(New LangDef("French", "FRE"))
            oLngidList.Add(New LangDef("German", "GER"))
            oLngidList.Add(New LangDef("Russian", "RUS"))
            oLngidList.Add(New LangDef("Chinese", "CHI"))
            oLngidList.Add(New LangDef("Japanese", "JAP"))
            oLngidList.Add(New LangDef("Polish", "POL"))
            oLngidList.Add(New LangDef("Turkish", "TRK"))
            oLngidList.Add(New LangDef("", ""))
            ' Binding a data source selects the first item, so Text is cleared afterwards to show
            ' no choice.
            cboLangID.DataSource = oLngidList
            cboLangID.DisplayMember = "LangName"
            cboLangID.ValueMember = "LangId"
            cboLangID.Text = ""

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Escape behaves the same as the Cancel button.
    ''' </summary>
    Private Sub frmLangDefSetup_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Escape Then
            CancelAction()
        End If
    End Sub

    ''' <summary>
    ''' Order matters: the maintenance object must exist and its mode be read before FillLanguages
    ''' runs. SetInitialState clears cboLanguage, so the current language name is shown only after
    ''' it.
    ''' </summary>
    Private Sub frmLangDefSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objToolTip As ToolTip
        Try
            Me.Icon = FormIcon.Icon

            ' Populate tool tips
            objToolTip = New ToolTip
            objToolTip.SetToolTip(cmdAccept, "Accept")
            objToolTip.SetToolTip(cmdAdd, "Add")
            objToolTip.SetToolTip(cmdDelete, "Delete")
            objToolTip.SetToolTip(cmdCancel, "Cancel")

            objToolTip = Nothing
            mbAddNew = False

            mobjLangMaint = New ClsLangMaint
            miModeOfOperation = mobjLangMaint.ModeOfOperation

            If miModeOfOperation = ClsLangMaint.OperationMode.iSelection Then
                Me.Text = "Language Selection"
                fraLangDefinition.Visible = False
                cmdAdd.Visible = False
                cmdDelete.Visible = False
                ' The form shrinks by the hidden frame's height and the button frame moves up by
                ' the same amount; a frame 120 units tall makes the form 120 units shorter.
                Me.Height = Me.Height - fraLangDefinition.Height
                fraButtons.Top = fraButtons.Top - fraLangDefinition.Height
            Else
                Me.Text = "Language Setup"
                ' deciding whether to allow to add language
                If (mobjLangMaint.AllowAddLanguage) Then
                    ' When adding is not allowed, cboLangID keeps no items.
                    LoadLangID()
                End If
            End If

            FillLanguages()
            SetInitialState()

            If miModeOfOperation = ClsLangMaint.OperationMode.iSelection Then
                cboLanguage.Text = msCurrentLanguage
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the definitions and walks the 1-based indexes from 1 to TotalLanguages, skipping
    ''' slots with an empty name. The name at CurrentLangPointer is remembered in msCurrentLanguage.
    ''' </summary>
    Private Sub FillLanguages()
        Dim iPointer As Integer
        Dim iLang As Integer
        Dim sLanguageId As String
        Dim sLanguageName As String
        Dim oLngList As New System.Collections.ArrayList


        Try
            msCurrentLanguage = ""

            Call mobjLangMaint.LoadLangDefinitions()

            ' Compared with the 1-based loop index; if the pointer lands on a skipped empty slot,
            ' msCurrentLanguage stays empty.
            iPointer = mobjLangMaint.CurrentLangPointer

            For iLang = 1 To mobjLangMaint.TotalLanguages
                If mobjLangMaint.LanguageName(iLang) <> "" Then
                    sLanguageName = mobjLangMaint.LanguageName(iLang)
                    sLanguageId = mobjLangMaint.LanguageID(iLang)
                    oLngList.Add(New LangDef(sLanguageName, sLanguageId))
                    If iLang = iPointer Then
                        msCurrentLanguage = sLanguageName
                    End If
                End If
            Next iLang

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' The list is bound even after an exception. With three stored languages, cboLanguage
            ' gets four entries, the last one blank; with none, it gets English and the blank
            ' entry.
            If oLngList.Count = 0 Then
                oLngList.Add(New LangDef("English", "ENG"))
            End If
            oLngList.Add(New LangDef("", ""))
            cboLanguage.DataSource = oLngList
            cboLanguage.DisplayMember = "LangName"
            cboLanguage.ValueMember = "LangId"


        End Try

    End Sub

    ''' <summary>
    ''' Copies the chosen id pair into the text boxes and clears the font labels, since a new id
    ''' carries no font yet. Name and font editing are enabled only for a non-blank choice.
    ''' </summary>
    Private Sub cboLangID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLangID.SelectedIndexChanged
        Dim oLang As LangDef

        ' Option Strict Off lets SelectedItem be assigned to a LangDef without a cast.
        oLang = cboLangID.SelectedItem


        txtLangName.Text = oLang.LangName
        txtLangID.Text = oLang.LangId

        lblFontNameDisplay.Text = ""
        lblFontSizeDisplay.Text = ""
        lblFontCharSet.Text = ""

        If cboLangID.Text <> "" Then
            cmdAccept.Enabled = True
            txtLangName.Enabled = True
            cmdChangeFont.Enabled = True
        Else
            txtLangName.Enabled = False
            cmdChangeFont.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' HandleState locks the existing-language combo and enables the id combo. ClearAllValues then
    ''' also blanks the id and charset and disables editing until an id is picked.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        mbAddNew = True

        HandleState(True)
        ClearAllValues()
        cmdAccept.Enabled = False

    End Sub
    ''' <summary>
    ''' True prepares the form for adding a new id; False returns it to editing an existing
    ''' language.
    ''' </summary>
    Private Sub HandleState(ByVal bAddNew As Boolean)
        If bAddNew Then
            cboLanguage.Text = ""
            cboLanguage.Enabled = False
            txtLangName.Text = ""
            cboLangID.Text = ""
            cboLangID.Enabled = True
            lblFontNameDisplay.Text = ""
            lblFontSizeDisplay.Text = ""
        Else
            cboLanguage.Enabled = True
            cboLangID.Text = ""
            cboLangID.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' In setup mode, looks up the selected id among the stored definitions, shows the first
    ''' match's name and font, and sets which buttons are usable. In selection mode it only
    ''' remembers the id for Accept.
    ''' </summary>
    Private Sub cboLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLanguage.SelectedIndexChanged

        Dim iLang As Integer
        Dim oLanguage As LangDef
        Dim sLangId As String

        Try

            oLanguage = cboLanguage.SelectedItem
            sLangId = oLanguage.LangId

            If miModeOfOperation = ClsLangMaint.OperationMode.iSetup Then
                With mobjLangMaint
                    For iLang = 1 To .TotalLanguages
                        If sLangId = .LanguageID(iLang) Then
                            txtLangID.Text = sLangId
                            txtLangName.Text = .LanguageName(iLang)
                            lblFontNameDisplay.Text = .FontName(iLang)
                            lblFontSizeDisplay.Text = .FontSize(iLang)
                            lblFontCharSet.Text = .FontCharSet(iLang)
                            Exit For
                        End If
                    Next iLang
                End With

                Call HandleState(False)

                ' The ENG entry can never be deleted from this form.
                If sLangId = "ENG" Then
                    cmdDelete.Enabled = False
                Else
                    If cboLanguage.Text <> "" Then
                        cmdDelete.Enabled = True
                    End If
                End If

                If cboLanguage.Text = "" Then
                    txtLangName.Enabled = False
                    cmdChangeFont.Enabled = False
                Else
                    txtLangName.Enabled = True
                    cmdChangeFont.Enabled = True
                End If
            Else
                msSelectedLangId = sLangId
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the font dialog seeded with the shown font, or with MS Sans Serif at 8 points when
    ''' none is shown. On OK, it writes the name, the size and the GDI charset to the labels and
    ''' enables Accept.
    ''' </summary>
    Private Sub cmdChangeFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeFont.Click
        Dim iFontSize As Single
        Dim sFontName As String
        Dim objFont As System.Drawing.Font

        Try
            If Not lblFontNameDisplay.Text = "" Then
                sFontName = lblFontNameDisplay.Text
            Else
                sFontName = "MS Sans Serif"
            End If

            If Not lblFontSizeDisplay.Text = "" Then
                ' A non-numeric label text makes CInt throw; the exception goes to moException.
                iFontSize = CInt(lblFontSizeDisplay.Text)
            Else
                iFontSize = 8
            End If

            objFont = New System.Drawing.Font(sFontName, iFontSize)

            With DlgFont
                .Font = objFont
                .FontMustExist = True
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    If Not .Font.Name = "" Then
                        lblFontNameDisplay.Text = .Font.Name
                        ' CInt rounds halves to even, so 10.5 points is stored as 10 and 11.5 as
                        ' 12.
                        lblFontSizeDisplay.Text = CInt(.Font.Size)
                        lblFontCharSet.Text = .Font.GdiCharSet
                        cmdAccept.Enabled = True
                    End If
                End If

            End With

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' In setup mode, an add first passes the duplicate check, and then both add and edit need a
    ''' non-blank selection. After that, the fields are written to the maintenance object, with
    ''' defaults of 8 and MS Sans Serif, and saved. In selection mode, it moves the current language
    ''' pointer and closes the form.
    ''' </summary>
    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click

        Dim bProceed As Boolean

        Try
            'to add, update language
            If miModeOfOperation = ClsLangMaint.OperationMode.iSetup Then
                bProceed = True

                If mbAddNew = True AndAlso IsDupliate() Then
                    bProceed = False
                End If

                If bProceed = True Then
                    If mbAddNew = True Then
                        If cboLangID.Text = "" Then
                            MsgBox("Please select language to add")
                            bProceed = False
                        End If
                    Else
                        If cboLanguage.Text = "" Then
                            MsgBox("Please select language")
                            bProceed = False
                        End If
                    End If
                End If
                If bProceed = True Then
                    With mobjLangMaint
                        .LanguageID = txtLangID.Text
                        .LanguageName = txtLangName.Text

                        If lblFontSizeDisplay.Text = "" Then
                            .FontSize = 8
                        Else
                            .FontSize = CInt(lblFontSizeDisplay.Text)
                        End If

                        If lblFontNameDisplay.Text = "" Then
                            .FontName = "MS Sans Serif"
                        Else
                            .FontName = lblFontNameDisplay.Text
                        End If

                        ' A blank charset means a new language whose font was never changed, so 0
                        ' is stored. An existing language keeps the charset read from its definition.
                        If Trim(lblFontCharSet.Text) = "" Then
                            .FontCharSet = 0 'Default Charset
                        Else
                            ' The label holds the number as text, so it goes through CInt before
                            ' narrowing to Short.
                            .FontCharSet = CShort(CInt(lblFontCharSet.Text))
                        End If

                        ' The property values above must be set before this call, which receives
                        ' mbAddNew to tell an add from an update. mbAddNew is reset only after the
                        ' save and refresh succeed, so a failure leaves the form in add mode.
                        Call .SaveLangDefinition(mbAddNew)
                        FillLanguages()
                        ClearAllValues()
                        HandleState(False)
                        cmdAccept.Enabled = False
                        mbAddNew = False
                    End With
                End If
            Else
                ' Stays empty until a language is chosen in selection mode, and the blank entry's
                ' id is also empty, so Accept then does nothing.
                If msSelectedLangId <> "" Then
                    Call mobjLangMaint.SetCurrentLangPointer(msSelectedLangId)
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Compares the id chosen in cboLangID with each stored id, shows its own message and returns
    ''' True on the first match. If an exception occurs, it is handled and False is returned.
    ''' </summary>
    Private Function IsDupliate() As Boolean
        Dim iLang As Integer
        Dim bIsDup As Boolean
        Dim oLang As LangDef
        Dim sLangId As String

        Try
            bIsDup = False
            'found lang id in list
            oLang = cboLangID.SelectedItem
            sLangId = oLang.LangId

            With mobjLangMaint
                For iLang = 1 To .TotalLanguages
                    If sLangId = .LanguageID(iLang) Then
                        MsgBox("Language Id Already Exists")
                        bIsDup = True
                        Exit For
                    End If
                Next iLang
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        IsDupliate = bIsDup
    End Function
    ''' <summary>
    ''' The maintenance object takes the language to delete from its LanguageID property, so the id
    ''' is set before DeleteLanguage is called; the list is then reloaded.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Dim oLangdef As LangDef
        Dim sLangId As String

        Try
            oLangdef = cboLanguage.SelectedItem
            sLangId = oLangdef.LangId

            mobjLangMaint.LanguageID = sLangId
            Call mobjLangMaint.DeleteLanguage()
            FillLanguages()
            ClearAllValues()
            cmdAccept.Enabled = False
            cmdDelete.Enabled = False

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        CancelAction()
    End Sub
    ''' <summary>
    ''' Blanks every field and disables editing and Accept. Whether the two combo boxes are enabled
    ''' is left to HandleState.
    ''' </summary>
    Private Sub ClearAllValues()
        cboLanguage.Text = ""
        cboLangID.Text = ""
        txtLangName.Text = ""
        lblFontNameDisplay.Text = ""
        lblFontSizeDisplay.Text = ""
        lblFontCharSet.Text = ""
        txtLangID.Text = ""
        txtLangName.Enabled = False
        cmdChangeFont.Enabled = False
        cmdAccept.Enabled = False
    End Sub

    Private Sub SetInitialState()
        ClearAllValues()
        cmdAccept.Enabled = False
        cmdDelete.Enabled = False
        cmdAdd.Enabled = True
        txtLangName.Enabled = False
        cmdChangeFont.Enabled = False

        ' Selecting a language needs no edits, so Accept starts enabled in selection mode.
        If miModeOfOperation = ClsLangMaint.OperationMode.iSelection Then
            cmdAccept.Enabled = True
        End If
    End Sub

    Private Sub txtLangName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLangName.TextChanged
        ' Only typing into the box enables Accept; the selection handlers also set this Text in
        ' code, and those changes are ignored while focus is elsewhere.
        If Me.ActiveControl Is txtLangName Then
            cmdAccept.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' In add mode, it abandons the add and returns to editing; otherwise it closes the form.
    ''' </summary>
    Private Sub CancelAction()

        If mbAddNew = True Then
            ClearAllValues()
            HandleState(False)
            mbAddNew = False
        Else
            Me.Close()
        End If

    End Sub
End Class
