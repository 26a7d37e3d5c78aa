' Shows a grid of display elements, each with a colour button, and lets the user view, change,
' reset and save their colours through the shared cColorSetting store. Load builds the grid with
' SetGrid (columns, twelve rows, visibility, serial numbers, element names), then loads the stored
' colours and paints them into the button cells. Picking a colour, or a reset, marks the form as
' changed and enables Accept. Accept, or answering Yes to the prompt when closing, writes the cell
' colours back and saves them. The mbColorSettingChanged flag is the state these handlers share,
' and FormClosing reads it to decide whether to prompt and whether to stop the close.
#Region " Imports "

Imports DrateZa

#End Region

Public Class frmColorSettings

    ''' <summary>
    ''' True while the grid holds colours not yet saved; set by a colour pick or a reset, and
    ''' cleared by a successful save or by answering No on close.
    ''' </summary>
    Private mbColorSettingChanged As Boolean

    ''' <summary>
    ''' Only its Icon is used, read during Load, so it has to be set before the form is shown.
    ''' </summary>
    Private moFormIcon As Form
    ''' <summary>
    ''' Column indexes in the grid, in the order SetGrid adds the columns: serial number, element
    ''' name, colour button.
    ''' </summary>
    Private Const miSrNo As Integer = 0
    Private Const miElement As Integer = 1
    Private Const miColor As Integer = 2
    Private moException As New cException

    #Region "Proerties"

    'Property to Get & Set Form Icon
    Friend Property FormIcon() As Form
        Get
            Return moFormIcon
        End Get

        Set(ByVal value As Form)
            moFormIcon = value
        End Set
    End Property

#End Region

    #Region "Private Methods"

    Private Sub SetCaptionToolTip()
        Dim oToolTip As New ToolTip
        Try
            Text = GetLangString(23)
            oToolTip.SetToolTip(btnReset, GetLangString(24))
            oToolTip.SetToolTip(btnAccept, GetLangString(25))
            oToolTip.SetToolTip(btnCancel, GetLangString(26))
            HelpToolStripMenuItem.Text = GetLangString(29)
            HelpToolStripMenuItem.ToolTipText = GetLangString(29)
            ToolStripBtnHelp.ToolTipText = GetLangString(29)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Numbers the visible rows 1, 2, 3 in grid order and leaves hidden rows with whatever serial
    ''' value they already had. If all twelve rows are visible, the last gets 12 and is then hidden.
    ''' If any earlier row was already hidden, numbering stops at 11 and no row is hidden here.
    ''' </summary>
    Private Sub SetSerialNo()
        Dim iCount As Integer
        Dim iSerialNo As Integer
        Dim iColorNoStart As Integer = 0
        Try
            iSerialNo = 0
            For iCount = iColorNoStart To grdColorSettings.RowCount - 1
                If grdColorSettings.Rows(iCount).Visible = True Then
                    iSerialNo += 1
                    grdColorSettings.Rows(iCount).Cells(miSrNo).Value = iSerialNo
                End If
                If grdColorSettings.Rows(iCount).Cells(miSrNo).Value = 12 Then
                    grdColorSettings.Rows(iCount).Visible = False
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills element names only for rows 0 to 10; row 11 gets no text.
    ''' </summary>
    Private Sub SetElements()
        Try
            With grdColorSettings
                .Rows(0).Cells(miElement).Value = GetLangString(30)
                .Rows(1).Cells(miElement).Value = GetLangString(31)
                .Rows(2).Cells(miElement).Value = GetLangString(32)
                .Rows(3).Cells(miElement).Value = GetLangString(33)
                .Rows(4).Cells(miElement).Value = GetLangString(34)
                .Rows(5).Cells(miElement).Value = GetLangString(35)
                .Rows(6).Cells(miElement).Value = GetLangString(36)
                .Rows(7).Cells(miElement).Value = GetLangString(37)
                .Rows(8).Cells(miElement).Value = GetLangString(38)
                .Rows(9).Cells(miElement).Value = GetLangString(39)
                .Rows(10).Cells(miElement).Value = GetLangString(40)
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the grid width in proportion; for a width of 340 the columns become 68, 200 and 68.
    ''' Resize calls this as well, so the proportions hold when the form is resized.
    ''' </summary>
    Private Sub SetColumnWidth()
        Try
            With grdColorSettings
                .Columns(miSrNo).Width = .Width / 5
                .Columns(miElement).Width = .Width / 1.7
                .Columns(miColor).Width = .Width / 5
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch; clearing first means a second call does not add duplicate
    ''' columns.
    ''' </summary>
    Private Sub SetGrid()
        Dim colButton As New DataGridViewButtonColumn
        Const iSrNo As Integer = 0
        Const iElement As Integer = 1
        Dim iCount As Integer
        Try

            ' Clear old columns and rows
            grdColorSettings.Columns.Clear()
            grdColorSettings.Rows.Clear()

            ' Setting Button Cell
            With colButton
                .CellTemplate = New DataGridViewButtonCell
                .HeaderText = GetLangString(41)
                .FlatStyle = FlatStyle.Popup
            End With

            'adding text columns and button column to the color setting grid control
            With grdColorSettings
                .Columns.Add("colSrNo", GetLangString(42))
                .Columns.Add("colElement", GetLangString(43))
                .Columns.Insert(2, colButton)
                SetColumnWidth()
                .ColumnHeadersDefaultCellStyle.Font = New Font(.ColumnHeadersDefaultCellStyle.Font, FontStyle.Bold)
                .DefaultCellStyle.Font = New Font(.DefaultCellStyle.Font, FontStyle.Bold)
                .Columns(iSrNo).ReadOnly = True
                .Columns(iElement).ReadOnly = True
                .DefaultCellStyle.BackColor = Color.LightYellow
                ' The rows have to exist before the next three calls, since each indexes rows by
                ' position and would fail on an empty grid.
                .RowCount = 12
                SetVisibleStatus()
                SetSerialNo()
                SetElements()

                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False

                'Disabling Columns Sorting
                For iCount = 0 To .ColumnCount - 1
                    .Columns(iCount).SortMode = DataGridViewColumnSortMode.NotSortable
                Next

                .RowHeadersVisible = False
                colButton = Nothing
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' VisibleStatusForColors is read 1-based while rows are 0-based, so flag n controls row n-1.
    ''' Rows past NoOfColorSet keep their default visibility.
    ''' </summary>
    Private Sub SetVisibleStatus()
        Dim iRowCount As Integer
        Try
            With grdColorSettings
                For iRowCount = 1 To cColorSetting.NoOfColorSet
                    If cColorSetting.VisibleStatusForColors(iRowCount) = False Then
                        .Rows(iRowCount - 1).Visible = False
                    Else
                        .Rows(iRowCount - 1).Visible = True
                    End If
                Next
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paints each row's button cell with the stored colour at the same 0-based index. The colour
    ''' lives only in the cell style, which SaveRowColors later reads back.
    ''' </summary>
    Private Sub DisplaysColorsFromConfig()
        Dim iCount As Integer
        Try
            With grdColorSettings
                For iCount = 0 To cColorSetting.NoOfColorSet - 1
                    .Rows(iCount).Cells(miColor).Style.BackColor = cColorSetting.Colors(iCount)
                Next
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as DisplaysColorsFromConfig but uses the default colours; nothing is stored until the
    ''' user accepts.
    ''' </summary>
    Private Sub DisplaysDefaultColorsFromConfig()
        Dim iCount As Integer
        Try
            With grdColorSettings
                For iCount = 0 To cColorSetting.NoOfColorSet - 1
                    .Rows(iCount).Cells(miColor).Style.BackColor = cColorSetting.DefaultColors(iCount)
                Next
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub ButtonStatus(ByVal bReset As Boolean, ByVal bAccept As Boolean, ByVal bCancel As Boolean)
        Try
            btnReset.Enabled = bReset
            btnAccept.Enabled = bAccept
            btnCancel.Enabled = bCancel
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the colour dialog preset to the given colour. oColor is replaced only when the user
    ''' does not cancel, and the return value tells the caller whether it changed. If the dialog
    ''' throws, the result is the default False.
    ''' </summary>
    Private Function ShowColor(ByRef oColor As Color) As Boolean
        Dim dlgColor As New ColorDialog
        Try
            dlgColor.Color = oColor
            If dlgColor.ShowDialog = DialogResult.Cancel Then
                ShowColor = False
            Else
                ShowColor = True
                oColor = dlgColor.Color
            End If
            dlgColor = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Copies each row's cell colour into the store as an ARGB integer, then saves. On failure the
    ''' changed flag stays True, which FormClosing relies on to keep the form open.
    ''' </summary>
    Private Sub SaveRowColors()
        Dim iCount As Integer
        Try
            With grdColorSettings
                For iCount = 0 To cColorSetting.NoOfColorSet - 1
                    cColorSetting.SetColors(iCount) = .Rows(iCount).Cells(miColor).Style.BackColor.ToArgb
                Next
            End With
            If cColorSetting.SaveColorSettings() Then
                mbColorSettingChanged = False
                ' After a successful save Accept is disabled again until the next change.
                ButtonStatus(True, False, True)
            Else
                cColorSetting.ErrMessage = GetLangString(44)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    #End Region

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            SaveRowColors()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the grid once the form has closed.
    ''' </summary>
    Private Sub frmColorSettings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            grdColorSettings.RowCount = 0
            grdColorSettings.DataSource = Nothing
            Me.Close()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub frmColorSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' With no pending changes the form closes without asking.
            If mbColorSettingChanged = True Then
                If MsgBox(GetLangString(27), MsgBoxStyle.YesNo, GetLangString(23)) = MsgBoxResult.No Then
                    ' No discards the edits: clearing the flag lets the close go ahead.
                    mbColorSettingChanged = False
                Else
                    Call SaveRowColors()
                    ' The flag is still True only if the save failed, so the close is cancelled
                    ' rather than losing the edits.
                    If mbColorSettingChanged = True Then
                        e.Cancel = True
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub frmColorSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' Set a Cancel button.
            ' If you close the form using the red icon/using some other shortcut key then
            ' also, no change in the color settings should happen.
            Me.CancelButton = btnCancel

            'Setting Form Icon
            Me.Icon = Me.FormIcon.Icon
            'Setting Caption/Tooltip
            SetCaptionToolTip()

            'Disabling Accept button
            ButtonStatus(True, False, True)

            'Setting grid
            SetGrid()
            ' The grid is built before loading so there are rows to paint. If loading fails, the
            ' error message is set and the cells keep their default style.
            If Not cColorSetting.GetColorSettings() Then
                cColorSetting.ErrMessage = GetLangString(28)
            Else
                DisplaysColorsFromConfig()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, reloads the store and shows its default colours. Only the display
    ''' changes; marking the form as changed makes Accept or the closing prompt do the actual save.
    ''' </summary>
    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Try
            If MsgBox(GetLangString(45), MsgBoxStyle.YesNo, GetLangString(23)) = MsgBoxResult.Yes Then
                If Not cColorSetting.GetColorSettings() Then
                    cColorSetting.ErrMessage = GetLangString(28)
                Else
                    DisplaysDefaultColorsFromConfig()
                    ButtonStatus(True, True, True)
                    mbColorSettingChanged = True
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub grdColorSettings_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdColorSettings.CellContentClick
        Dim oColor As Color
        Try
            ' Row index -1 is the header row, which has no colour cell.
            If e.RowIndex = -1 Then
                Exit Sub
            End If
            With grdColorSettings
                If e.ColumnIndex = miColor Then
                    oColor = .Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor
                    If ShowColor(oColor) Then
                        .Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = oColor
                        ' Moves the current cell off the button to the element cell in the same
                        ' row, whether or not a colour was picked.
                        .CurrentCell = .Rows(e.RowIndex).Cells(e.ColumnIndex - 1)
                        mbColorSettingChanged = True
                        ButtonStatus(True, True, True)
                    Else
                        .CurrentCell = .Rows(e.RowIndex).Cells(e.ColumnIndex - 1)
                    End If
                End If
            End With

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub ToolStripBtnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnHelp.Click
        ' Uses string 23 as both the message and the title.
        MsgBox(GetLangString(23), MsgBoxStyle.Information, GetLangString(23))
    End Sub

    Private Sub frmColorSettings_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetColumnWidth()
    End Sub
End Class
