' Loads the report settings held by cReportSetup into a WinForms dialog, lets the user edit them,
' and writes them back and saves them. The user name, header text, logo file and alignment, header
' and detail fonts and colours, and page-number and date options are covered. On load, the form
' sets captions and tooltips, hides the option groups that cReportSetup turns off and re-packs the
' layout, and hooks change events. It then reads the stored values and disables Accept. Any edit
' enables Accept, which then serves as the unsaved-changes flag. Accepting, or confirming on
' close, copies the controls into cReportSetup and calls SaveReportSetup. The labels show only
' font name and size, so each font's style is kept in a field between reading and writing.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class frmReportSetup

    'New common variable to display error message for Exceptions.
    Private mocException As New cException

    ''' <summary>
    ''' Holds the header font style picked or loaded, because the labels show only name and size;
    ''' WriteValues needs it to rebuild the Font.
    ''' </summary>
    Private moHeaderFontStyle As Drawing.FontStyle
    Private moDetailFontStyle As Drawing.FontStyle
    ''' <summary>
    ''' Caption resolved in SetGetLangString and used as the title of every message box the form
    ''' shows.
    ''' </summary>
    Private msFormCaption As String

    ''' <summary>
    ''' The four handlers below have one effect: any edit enables all three buttons, so
    ''' btnAccept.Enabled becomes true and marks unsaved changes.
    ''' </summary>
    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ButtonStatus(True, True, True)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ButtonStatus(True, True, True)
    End Sub

    Private Sub oControl_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonStatus(True, True, True)
    End Sub

    Private Sub oControl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonStatus(True, True, True)
    End Sub

    ''' <summary>
    ''' Walks the control tree recursively so controls inside group boxes are hooked too. Labels are
    ''' watched for TextChanged and BackColorChanged because the logo path, font names, sizes and
    ''' colours are shown in labels that change only through the dialogs. Load calls this before
    ''' ReadValues, so filling the controls fires these handlers; Load then resets Accept to
    ''' disabled afterwards.
    ''' </summary>
    Private Sub AddChanges(ByVal container As Control)
        Dim oKeyDownEvent As New System.Windows.Forms.KeyEventHandler(AddressOf TextBox_KeyDown)
        Dim oKeyPressEvent As New System.Windows.Forms.KeyPressEventHandler(AddressOf TextBox_KeyPress)
        Dim oCheckedChangedEvent As New System.EventHandler(AddressOf oControl_CheckedChanged)
        Dim oControlTextChanged As New System.EventHandler(AddressOf oControl_TextChanged)
        Dim obj As New Control

        Try
            For Each obj In container.Controls
                If TypeOf obj Is TextBox Then
                    AddHandler obj.KeyDown, oKeyDownEvent
                    AddHandler obj.KeyPress, oKeyPressEvent
                ElseIf TypeOf obj Is RadioButton Then
                    ' Radio buttons and check boxes are hooked through the named alignment and
                    ' display-option controls rather than through obj.
                    AddHandler rdbLeftAlign.CheckedChanged, oCheckedChangedEvent
                    AddHandler rdbCenterAlign.CheckedChanged, oCheckedChangedEvent
                    AddHandler rdbRightAlign.CheckedChanged, oCheckedChangedEvent
                ElseIf TypeOf obj Is CheckBox Then
                    AddHandler chkDisplayPageNo.CheckedChanged, oCheckedChangedEvent
                    AddHandler chkDisplayDate.CheckedChanged, oCheckedChangedEvent
                ElseIf TypeOf obj Is Label Then
                    AddHandler obj.TextChanged, oControlTextChanged
                    AddHandler obj.BackColorChanged, oControlTextChanged
                End If

                ' Recurse into containers such as group boxes; leaf controls have no children and
                ' stop here.
                If obj.Controls.Count <> 0 Then
                    AddChanges(obj)
                End If
            Next
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses cReportSetup.Caption when it is non-empty, else the default GetLangString(92). It then
    ''' writes the result back so later opens keep the same caption.
    ''' </summary>
    Private Sub SetGetLangString()
        Try
            If cReportSetup.Caption <> "" Then
                Me.Text = cReportSetup.Caption
            Else
                Me.Text = GetLangString(92)
            End If
            cReportSetup.Caption = Me.Text
            msFormCaption = Me.Text

            'Groupbox caption
            Me.grpUserName.Text = GetLangString(62)
            ' Each group box and the label inside it get the same text.
            Me.lblUserName.Text = GetLangString(62)
            Me.grpHeaderInfo.Text = GetLangString(93)
            Me.lblHeaderInfo.Text = GetLangString(93)
            Me.grpCustLogoDetails.Text = GetLangString(94)
            Me.lblCustLogoFileName.Text = GetLangString(95)
            Me.lblCustLogoAlign.Text = GetLangString(96)
            Me.rdbLeftAlign.Text = GetLangString(97)
            Me.rdbCenterAlign.Text = GetLangString(98)
            Me.rdbRightAlign.Text = GetLangString(109)
            Me.grpHeaderFont.Text = GetLangString(99)
            Me.lblHeaderFontName.Text = GetLangString(101)
            Me.lblHeaderFontSize.Text = GetLangString(102)
            Me.lblHeaderFontColor.Text = GetLangString(103)
            Me.grpDetailFont.Text = GetLangString(100)
            Me.lblDetailFontName.Text = GetLangString(101)
            Me.lblDetailFontSize.Text = GetLangString(102)
            Me.lblDetailFontColor.Text = GetLangString(103)
            Me.grpDisplayOptions.Text = GetLangString(104)
            Me.chkDisplayPageNo.Text = GetLangString(105)
            Me.chkDisplayDate.Text = GetLangString(106)
            Me.mnuItmHelp.Text = GetLangString(29)
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The help button is a ToolStrip item, not a Control, so ToolTip.SetToolTip cannot target it;
    ''' it uses its own ToolTipText property instead.
    ''' </summary>
    Private Sub SetToolTip()
        Dim ToolTip1 As New ToolTip

        Try
            With ToolTip1
                .SetToolTip(Me.btnAccept, GetLangString(25))
                .SetToolTip(Me.btnClear, GetLangString(85))
                .SetToolTip(Me.btnClose, GetLangString(86))
                .SetToolTip(Me.btnSelectLogoFile, GetLangString(87))
                .SetToolTip(Me.btnSelectHeaderFont, GetLangString(88))
                .SetToolTip(Me.btnSelectHeaderFontColor, GetLangString(89))
                .SetToolTip(Me.btnSelectDetailFont, GetLangString(90))
                .SetToolTip(Me.btnSelectDetailFontColor, GetLangString(91))
                Me.toolStripBtnHelp.ToolTipText = GetLangString(29)
            End With
            ToolTip1 = Nothing
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Resets every control to its default: empty texts, no alignment checked, the
    ''' GetLangString(107) font name, size 8 and black for both fonts, and options off. These
    ''' changes fire the change handlers; btnClear_Click sets the buttons afterwards.
    ''' </summary>
    Private Sub ClearControls()
        Try
            Me.txtUserName.Text = ""
            Me.txtHeaderInfo.Text = ""
            Me.lblCustLogoFileNameDisp.Text = ""
            Me.rdbLeftAlign.Checked = False
            Me.rdbCenterAlign.Checked = False
            Me.rdbRightAlign.Checked = False

            Me.lblHeaderFontNameDisp.Text = GetLangString(107)
            ' The integer is converted implicitly to the text "8".
            Me.lblHeaderFontSizeDisp.Text = 8
            Me.lblHeaderFontColorDisp.BackColor = Color.Black

            Me.lblDetailFontNameDisp.Text = GetLangString(107)
            Me.lblDetailFontSizeDisp.Text = 8
            Me.lblDetailFontColorDisp.BackColor = Color.Black

            Me.chkDisplayPageNo.Checked = False
            Me.chkDisplayDate.Checked = False

            ' Re-packs the visible alignment buttons leftward. For example, with the left button
            ' hidden at Left 10 and a centre button 60 wide, centre moves to 10 and right to 10 +
            ' 60 + 35 = 105. With only the centre hidden, right takes the centre's slot.
            If lblCustLogoAlign.Visible = True Then
                If rdbLeftAlign.Visible = False Then
                    rdbCenterAlign.Left = rdbLeftAlign.Left
                    rdbRightAlign.Left = rdbCenterAlign.Right + 35
                End If
                If rdbCenterAlign.Visible = False Then
                    rdbRightAlign.Left = rdbCenterAlign.Left
                End If
            End If

        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Because every change handler enables Accept and a successful save disables it,
    ''' btnAccept.Enabled is what btnAccept_Click and FormClosing test for pending changes.
    ''' </summary>
    Private Sub ButtonStatus(ByVal bEnableClear As Boolean, ByVal bEnableAccept As Boolean, _
                            ByVal bEnableClose As Boolean)
        Try
            Me.btnClear.Enabled = bEnableClear
            Me.btnAccept.Enabled = bEnableAccept
            Me.btnClose.Enabled = bEnableClose
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' MaxLength limits only typing; text assigned in code, as in ReadValues, is not cut to these
    ''' lengths.
    ''' </summary>
    Private Sub SetMaxLength()
        Me.txtUserName.MaxLength = 15
        Me.txtHeaderInfo.MaxLength = 50
    End Sub

    ''' <summary>
    ''' Shows or hides each option group according to cReportSetup, then calls
    ''' SetControlPositionsDynamically to close the gaps. Order matters: positions are computed from
    ''' the visibility and heights set here.
    ''' </summary>
    Private Sub SetVisibleControls()
        Try
            Me.grpHeaderInfo.Visible = cReportSetup.VisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.HeaderInfo)
            Me.grpUserName.Visible = cReportSetup.VisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.UserName)
            Me.grpCustLogoDetails.Visible = cReportSetup.VisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.CustomerLogo)
            If grpCustLogoDetails.Visible = True Then
                Me.rdbLeftAlign.Visible = cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.LeftAlign)
                Me.rdbCenterAlign.Visible = cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.CenterAlign)
                Me.rdbRightAlign.Visible = cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.RightAlign)
                ' With no alignment option visible, the alignment label is hidden and the logo
                ' group shrinks by twice the label height, e.g. 13 px gives 26 px. The ElseIf
                ' restores that height only if the label had been hidden, so repeated calls do not
                ' grow the group twice.
                If Me.rdbLeftAlign.Visible = False And Me.rdbCenterAlign.Visible = False And Me.rdbRightAlign.Visible = False Then
                    Me.lblCustLogoAlign.Visible = False
                    Me.grpCustLogoDetails.Height = Me.grpCustLogoDetails.Height - (Me.lblCustLogoAlign.Height * 2)
                ElseIf lblCustLogoAlign.Visible = False Then
                    Me.lblCustLogoAlign.Visible = True
                    Me.grpCustLogoDetails.Height = Me.grpCustLogoDetails.Height + (Me.lblCustLogoAlign.Height * 2)
                End If
            End If
            Me.grpHeaderFont.Visible = cReportSetup.VisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.HeaderFont)
            Me.grpDetailFont.Visible = cReportSetup.VisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.DetailFont)
            Me.grpDisplayOptions.Visible = cReportSetup.VisibleReportSetupOptions(mGlobal.EnumReportSetupOptions.DisplayPageOptions)

            SetControlPositionsDynamically()
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' For each hidden group the form shrinks by the group's height plus an 8 px gap, and the
    ''' group's height is set to 0. The stacking below then places the next group where the hidden
    ''' one would have started.
    ''' </summary>
    Private Sub SetControlPositionsDynamically()
        Try
            If Me.grpHeaderInfo.Visible = False Then
                Me.Height = Me.Height - Me.grpHeaderInfo.Height - 8
                Me.grpHeaderInfo.Height = 0
            End If
            If Me.grpUserName.Visible = False Then
                Me.Height = Me.Height - Me.grpUserName.Height - 8
                Me.grpUserName.Height = 0
            End If
            If Me.grpCustLogoDetails.Visible = False Then
                Me.Height = Me.Height - Me.grpCustLogoDetails.Height - 8
                Me.grpCustLogoDetails.Height = 0
            End If
            ' The header and detail font groups share one row, so the row is removed only when
            ' both are hidden.
            If Me.grpHeaderFont.Visible = False And Me.grpDetailFont.Visible = False Then
                Me.Height = Me.Height - Me.grpHeaderFont.Height - 8
                Me.grpHeaderFont.Height = 0
                Me.grpDetailFont.Height = 0
            End If
            ' This group's height is not zeroed; the button placement below uses the font row
            ' instead when it is hidden.
            If Me.grpDisplayOptions.Visible = False Then
                Me.Height = Me.Height - Me.grpDisplayOptions.Height - 8
            End If

            ' If only the detail font group remains, it moves into the header font group's slot at
            ' the left of the row.
            If Me.grpHeaderFont.Visible = False Then
                Me.grpDetailFont.Left = Me.grpHeaderFont.Left
            End If

            'Set Control Position
            Me.grpCustLogoDetails.Top = Me.grpUserName.Bottom + 3
            ' Groups are stacked 3 px apart from the user name group, which keeps its designer
            ' position. For example, if grpUserName.Bottom is 60 and the logo group is hidden with
            ' height 0 at Top 63, header info lands at 63 + 0 + 3 = 66.
            Me.grpHeaderInfo.Top = Me.grpCustLogoDetails.Bottom + 3

            Me.grpHeaderFont.Top = Me.grpHeaderInfo.Bottom + 3
            ' Both font groups take the same Top so they stay side by side.
            Me.grpDetailFont.Top = Me.grpHeaderInfo.Bottom + 3

            Me.grpDisplayOptions.Top = Me.grpHeaderFont.Bottom + 3
            ' The three buttons go 5 px below the last visible row and share one Top.
            If Me.grpDisplayOptions.Visible = False Then
                Me.btnClear.Top = Me.grpHeaderFont.Bottom + 5
            Else
                Me.btnClear.Top = Me.grpDisplayOptions.Bottom + 5
            End If
            Me.btnAccept.Top = Me.btnClear.Top
            Me.btnClose.Top = Me.btnClear.Top

            ' Same alignment-button packing as in ClearControls, applied here when the form loads.
            If lblCustLogoAlign.Visible = True Then
                If rdbLeftAlign.Visible = False Then
                    rdbCenterAlign.Left = rdbLeftAlign.Left
                    rdbRightAlign.Left = rdbCenterAlign.Right + 35
                End If
                If rdbCenterAlign.Visible = False Then
                    rdbRightAlign.Left = rdbCenterAlign.Left
                End If
            End If

        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub
    
    ''' <summary>
    ''' Fills the controls only when cReportSetup.GetReportSettings returns True; otherwise the
    ''' controls keep their current contents.
    ''' </summary>
    Private Sub ReadValues()
        Dim oLogoAlignment As mCommonGlobals.Alignments

        Try
            If (cReportSetup.GetReportSettings()) Then
                'Populate controls with values.
                Me.txtUserName.Text = cReportSetup.UserName
                Me.txtHeaderInfo.Text = cReportSetup.HeaderInfo
                Me.lblCustLogoFileNameDisp.Text = cReportSetup.CustomerLogoFilePath
                oLogoAlignment = cReportSetup.CustomerLogoAlignment
                If (oLogoAlignment = mCommonGlobals.Alignments.LeftAlign) Then
                    Me.rdbLeftAlign.Checked = True
                ElseIf (oLogoAlignment = mCommonGlobals.Alignments.CenterAlign) Then
                    Me.rdbCenterAlign.Checked = True
                ElseIf (oLogoAlignment = mCommonGlobals.Alignments.RightAlign) Then
                    Me.rdbRightAlign.Checked = True
                Else
                    ' With a stored alignment outside the three known values, the first visible
                    ' option is checked, trying left, then centre, then right. If none is visible,
                    ' nothing is checked.
                    If (cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.LeftAlign)) Then
                        Me.rdbLeftAlign.Checked = True
                    ElseIf (cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.CenterAlign)) Then
                        Me.rdbCenterAlign.Checked = True
                    ElseIf (cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.RightAlign)) Then
                        Me.rdbRightAlign.Checked = True
                    End If
                End If
                ' With no stored header font, the default name, size 8 and the form's DefaultFont
                ' style are shown; the detail font below defaults to size 10.
                If cReportSetup.HeaderFont Is Nothing Then
                    Me.lblHeaderFontNameDisp.Text = GetLangString(107)
                    Me.lblHeaderFontSizeDisp.Text = 8
                    moHeaderFontStyle = DefaultFont.Style
                Else
                    Me.lblHeaderFontNameDisp.Text = cReportSetup.HeaderFont.Name
                    Me.lblHeaderFontSizeDisp.Text = cReportSetup.HeaderFont.Size
                    moHeaderFontStyle = cReportSetup.HeaderFont.Style
                End If
                ' A colour whose ARGB value is 0, as an unset Color gives, is shown as black
                ' instead.
                If cReportSetup.HeaderFontColor.ToArgb = 0 Then
                    Me.lblHeaderFontColorDisp.BackColor = Color.Black
                Else
                    Me.lblHeaderFontColorDisp.BackColor = cReportSetup.HeaderFontColor
                End If
                If cReportSetup.DetailFont Is Nothing Then
                    Me.lblDetailFontNameDisp.Text = GetLangString(107)
                    Me.lblDetailFontSizeDisp.Text = 10
                    moDetailFontStyle = DefaultFont.Style
                Else
                    Me.lblDetailFontNameDisp.Text = cReportSetup.DetailFont.Name
                    Me.lblDetailFontSizeDisp.Text = cReportSetup.DetailFont.Size
                    moDetailFontStyle = cReportSetup.DetailFont.Style
                End If
                If cReportSetup.DetailFontColor.ToArgb = 0 Then
                    Me.lblDetailFontColorDisp.BackColor = Color.Black
                Else
                    Me.lblDetailFontColorDisp.BackColor = cReportSetup.DetailFontColor
                End If
                Me.chkDisplayPageNo.Checked = cReportSetup.DisplayPageNo
                Me.chkDisplayDate.Checked = cReportSetup.DisplayDate
            End If
            
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The font is passed ByRef and replaced only when the dialog is not cancelled. The result is
    ''' compared as an Integer, so any result other than Cancel counts as accepted.
    ''' </summary>
    Private Function ShowFontDialog(ByRef oFont As Font) As Boolean
        Dim bAction As Boolean
        Dim lDialogResult As Integer
        Dim oFontDialog As New FontDialog

        Try
            bAction = False
            oFontDialog.Font = oFont
            lDialogResult = oFontDialog.ShowDialog
            If lDialogResult = Windows.Forms.DialogResult.Cancel Then
                bAction = False
                Exit Function
            End If
            bAction = True
            oFont = oFontDialog.Font
        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
            ' The Finally block also runs after the Exit Function above and after an exception, so
            ' the return value always comes from bAction: False on cancel or error, True after a
            ' pick.
            ShowFontDialog = bAction
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as ShowFontDialog: the colour changes only when the dialog is not cancelled,
    ''' and the Finally block supplies the result.
    ''' </summary>
    Private Function ShowColorDialog(ByRef oColor As Color) As Boolean
        Dim bAction As Boolean
        Dim lDialogResult As Integer
        Dim oColorDialog As New ColorDialog

        Try
            bAction = False
            oColorDialog.Color = oColor
            lDialogResult = oColorDialog.ShowDialog()
            If lDialogResult = Windows.Forms.DialogResult.Cancel Then
                bAction = False
                Exit Function
            End If
            bAction = True
            oColor = oColorDialog.Color
        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
            ShowColorDialog = bAction
        End Try
    End Function
    ''' <summary>
    ''' Copies the controls into cReportSetup properties only; saving is left to the callers, which
    ''' call SaveReportSetup next. If no alignment button is checked, the stored alignment is left
    ''' unchanged.
    ''' </summary>
    Private Sub WriteValues()
        Dim oFont As Font

        Try
            'Set settings
            cReportSetup.UserName = Trim(Me.txtUserName.Text)
            cReportSetup.HeaderInfo = Trim(Me.txtHeaderInfo.Text)
            cReportSetup.CustomerLogoFilePath = Trim(Me.lblCustLogoFileNameDisp.Text)
            If (Me.rdbCenterAlign.Checked = True) Then
                cReportSetup.CustomerLogoAlignment = mCommonGlobals.Alignments.CenterAlign
            ElseIf (Me.rdbLeftAlign.Checked = True) Then
                cReportSetup.CustomerLogoAlignment = mCommonGlobals.Alignments.LeftAlign
            ElseIf (Me.rdbRightAlign.Checked = True) Then
                cReportSetup.CustomerLogoAlignment = mCommonGlobals.Alignments.RightAlign
            End If
            ' The size is parsed from the label with Val and rounded by CInt. A stored 10.5 shown
            ' as "10.5" becomes 10, because CInt rounds halves to even. The size is in points,
            ' with character set 0.
            oFont = New Font(Trim(Me.lblHeaderFontNameDisp.Text), CInt(Val(Me.lblHeaderFontSizeDisp.Text)), moHeaderFontStyle, GraphicsUnit.Point, 0)
            cReportSetup.HeaderFont = oFont
            cReportSetup.HeaderFontColor = Me.lblHeaderFontColorDisp.BackColor

            oFont = New Font(Trim(Me.lblDetailFontNameDisp.Text), CInt(Val(Me.lblDetailFontSizeDisp.Text)), moDetailFontStyle, GraphicsUnit.Point, 0)

            cReportSetup.DetailFont = oFont
            cReportSetup.DetailFontColor = Me.lblDetailFontColorDisp.BackColor
            cReportSetup.DisplayPageNo = Me.chkDisplayPageNo.Checked
            cReportSetup.DisplayDate = Me.chkDisplayDate.Checked
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    Private Function ValidateData() As Boolean
        Dim bValid As Boolean

        Try
            bValid = False
        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
            ValidateData = bValid
        End Try
    End Function
   
    ''' <summary>
    ''' Seeds the colour dialog with the current swatch. A new colour changes the label's BackColor,
    ''' and the hooked BackColorChanged handler then enables Accept.
    ''' </summary>
    Private Sub btnSelectHeaderFontColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectHeaderFontColor.Click
        Dim oColor As Color

        Try
            oColor = Me.lblHeaderFontColorDisp.BackColor
            If ShowColorDialog(oColor) = True Then
                Me.lblHeaderFontColorDisp.BackColor = oColor
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' If the save fails, the error is shown and Accept stays enabled so the changes remain
    ''' pending. On success, ReadValues reloads the stored values. That reload fires the change
    ''' handlers, so ButtonStatus must come after it to disable Accept again.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            If (Me.btnAccept.Enabled) Then
                WriteValues()

                If (Not cReportSetup.SaveReportSetup()) Then
                    MsgBox(cReportSetup.ErrorMsg, vbOKOnly, Me.msFormCaption)
                    Exit Sub
                Else
                    ReadValues()
                    ButtonStatus(True, False, True)
                End If
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks about saving only when Accept is enabled, meaning edits are unsaved. On Yes, a failed
    ''' save cancels the close so the edits are not lost; on No, the form closes and the edits are
    ''' dropped.
    ''' </summary>
    Private Sub frmReportSetup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If (Me.btnAccept.Enabled) Then
                If (MsgBox(GetLangString(27), MsgBoxStyle.YesNo, Me.msFormCaption) = MsgBoxResult.Yes) Then
                    WriteValues()

                    If (Not cReportSetup.SaveReportSetup()) Then
                        MsgBox(cReportSetup.ErrorMsg, vbOKOnly, Me.msFormCaption)
                        e.Cancel = True
                    Else
                        ButtonStatus(False, False, True)
                    End If
                Else
                    ButtonStatus(False, False, True)
                End If
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. Visibility and layout come before event hooking, and hooking comes before
    ''' ReadValues. Loading the values therefore fires the change handlers, and the final
    ''' ButtonStatus then disables Accept so a freshly opened form counts as unchanged.
    ''' </summary>
    Private Sub frmReportSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If (cReportSetup.FormIcon IsNot Nothing) Then
                Me.Icon = cReportSetup.FormIcon.Icon
            Else
                Me.Icon = Me.Icon
            End If

            ' Escape clicks btnClose, which closes the form and so goes through the FormClosing
            ' save prompt.
            Me.CancelButton = Me.btnClose
            SetGetLangString()
            SetToolTip()
            SetVisibleControls()
            AddChanges(Me)
            SetMaxLength()
            ReadValues()
            ButtonStatus(True, False, True)
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The dialog is seeded with the stored cReportSetup.HeaderFont, not the font the labels
    ''' currently show. After an unsaved pick, reopening therefore starts from the saved font.
    ''' </summary>
    Private Sub btnSelectHeaderFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectHeaderFont.Click
        Dim oFont As Font = Nothing

        Try
            If cReportSetup.HeaderFont IsNot Nothing Then
                oFont = cReportSetup.HeaderFont
            End If

            If ShowFontDialog(oFont) = True Then
                Me.lblHeaderFontNameDisp.Text = oFont.Name
                ' The size shown is rounded to a whole number. Accept is enabled explicitly
                ' because a change of style alone changes no label text.
                Me.lblHeaderFontSizeDisp.Text = CInt(oFont.Size)
                moHeaderFontStyle = oFont.Style
                ButtonStatus(True, True, True)
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnSelectDetailFontColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectDetailFontColor.Click
        Dim oColor As Color

        Try
            oColor = Me.lblDetailFontColorDisp.BackColor
            If ShowColorDialog(oColor) = True Then
                Me.lblDetailFontColorDisp.BackColor = oColor
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the header font: the dialog is seeded from the stored DetailFont, and the name,
    ''' rounded size and style come from the pick.
    ''' </summary>
    Private Sub btnSelectDetailFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectDetailFont.Click
        Dim oFont As Font = Nothing

        Try
            If cReportSetup.DetailFont IsNot Nothing Then
                oFont = cReportSetup.DetailFont
            End If

            If ShowFontDialog(oFont) = True Then
                Me.lblDetailFontNameDisp.Text = oFont.Name
                Me.lblDetailFontSizeDisp.Text = CInt(oFont.Size)
                moDetailFontStyle = oFont.Style
                ButtonStatus(True, True, True)
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog does not check whether the file exists; cReportSetup.CheckFileExists does. If
    ''' that check fails, the path label is cleared and a message is shown. An empty or blank name
    ''' leaves the label unchanged.
    ''' </summary>
    Private Sub btnSelectLogoFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectLogoFile.Click
        Dim oFdlgSelectLogo As New OpenFileDialog
        Dim sFileName As String
        Try
            With oFdlgSelectLogo
                .Filter = "Logo Files(*.BMP;*.JPG;*.GIF)|*.BMP;*.JPG;*.GIF|All files (*.*)|*.*"
                .FileName = ""
                .CheckFileExists = False

                If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                    sFileName = .FileName
                    If Trim(sFileName) <> "" Then
                        If cReportSetup.CheckFileExists(sFileName) = False Then
                            Me.lblCustLogoFileNameDisp.Text = ""
                            MsgBox(GetLangString(108), vbOKOnly, Me.msFormCaption)
                            Exit Sub
                        Else
                            Me.lblCustLogoFileNameDisp.Text = sFileName
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After clearing, Clear is disabled and Accept is enabled, so the defaults are stored only if
    ''' the user accepts them or confirms on close.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ClearControls()
        ButtonStatus(False, True, True)
    End Sub
End Class
