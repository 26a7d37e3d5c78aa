Option Strict Off
Option Explicit On

''' <summary>
''' Editor of one language message file (.LANG). ClsLangMaint.ShowEditor shows it modally. The
''' messages are held by a ClsLangMaint of its own; spell check, colours and export come from the
''' objects a host has handed in to ClsLangMaint, called late bound, and are absent otherwise.
''' </summary>
Public Class frmLangMaint

    Private moLangMaint As New ClsLangMaint
    Private moException As New cException

    Private Sub frmLangMaint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Only the actions whose object the host has handed in are offered.
            cmdSpellCheck.Visible = moLangMaint.SpellCheck IsNot Nothing
            cmdExport.Visible = ClsLangMaint.ExcelExport IsNot Nothing
            SetFileState(False)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Everything but opening a file waits until a file is open.
    ''' </summary>
    Private Sub SetFileState(ByVal bOpen As Boolean)
        cmdCompare.Enabled = bOpen
        cmdAdd.Enabled = bOpen
        cmdSave.Enabled = bOpen
        cmdSpellCheck.Enabled = bOpen
        cmdExport.Enabled = bOpen
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        If dlgOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtLangFile.Text = dlgOpen.FileName
        End If
    End Sub

    Private Sub cmdBrowseCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseCompare.Click
        If dlgOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtCompareFile.Text = dlgOpen.FileName
        End If
    End Sub

    ''' <summary>
    ''' Loads the file named in txtLangFile into a new ClsLangMaint and binds its table to the grid.
    ''' A missing file is refused here, because ClsLangMaint would fall back to the English file.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        Try
            If Not System.IO.File.Exists(txtLangFile.Text) Then
                MsgBox(txtLangFile.Text & vbCrLf & "Language File Not Found.", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If

            grdMessages.DataSource = Nothing
            lblDisplay.Text = ""
            SetFileState(False)

            moLangMaint = New ClsLangMaint
            With moLangMaint
                .LanguageFile = txtLangFile.Text
                If .InitilizeLangArrayNew() Then
                    lblDisplay.Text = .msDisplayString
                    nudVersion.Value = CDec(.VersionNo)
                    grdMessages.DataSource = .mFillDataTable
                    grdMessages.Columns("Id").ReadOnly = True
                    grdMessages.Columns("Date").ReadOnly = True
                    grdMessages.Columns("Compare Message").ReadOnly = True
                    ApplyColors()
                    SetFileState(True)
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the Compare Message column from a second language file, matching messages by Id.
    ''' Messages with no counterpart there stay empty.
    ''' </summary>
    Private Sub cmdCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCompare.Click
        Dim loCompare As ClsLangMaint
        Dim loRow As DataRow
        Dim laoFound() As DataRow

        Try
            If Not System.IO.File.Exists(txtCompareFile.Text) Then
                MsgBox(txtCompareFile.Text & vbCrLf & "Language File Not Found.", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If

            loCompare = New ClsLangMaint
            loCompare.LanguageFile = txtCompareFile.Text
            If loCompare.InitilizeLangArrayNew() Then
                For Each loRow In moLangMaint.mFillDataTable.Rows
                    laoFound = loCompare.mFillDataTable.Select("Id = " & loRow("Id"))
                    If laoFound.Length > 0 Then
                        loRow("Compare Message") = laoFound(0)("Message")
                    Else
                        loRow("Compare Message") = DBNull.Value
                    End If
                Next
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends an empty message numbered one above the last. The row goes into the table first, so
    ''' a row the table refuses leaves the message array as it was.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim loRow As DataRow

        Try
            With moLangMaint
                loRow = .mFillDataTable.NewRow
                loRow("Id") = .MessageCount + 1
                .mFillDataTable.Rows.Add(loRow)

                .AddLanguageId()
                .MessageId(.MessageCount) = .MessageCount
                .MessageDate(.MessageCount) = loRow("Date")
            End With
            grdMessages.CurrentCell = grdMessages.Rows(grdMessages.Rows.Count - 1).Cells("Message")
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes every message and date of the grid and the version back, then rewrites the file.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim loRow As DataRow
        Dim liId As Integer

        Try
            grdMessages.EndEdit()
            With moLangMaint
                For Each loRow In .mFillDataTable.Rows
                    liId = loRow("Id")
                    .Message(liId) = "" & loRow("Message")
                    .MessageDate(liId) = loRow("Date")
                Next
                .VersionNo = nudVersion.Value

                If .SaveLanguageFile() Then
                    .mFillDataTable.AcceptChanges()
                    ' The label read at opening ends in the version, which becomes the one saved.
                    lblDisplay.Text = lblDisplay.Text.Remove(lblDisplay.Text.LastIndexOf(" ") + 1) & Format(.VersionNo, "#0.00")
                Else
                    MsgBox("Language file not saved", MsgBoxStyle.Exclamation, Me.Text)
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Spell-checks the message of the current row with the host's spell checker, which replaces
    ''' the text it is given and returns True when the check ran.
    ''' </summary>
    Private Sub cmdSpellCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpellCheck.Click
        Dim loSpellCheck As Object
        Dim lsText As String

        Try
            If grdMessages.CurrentRow Is Nothing Then Exit Sub
            grdMessages.EndEdit()
            lsText = "" & grdMessages.CurrentRow.Cells("Message").Value

            loSpellCheck = moLangMaint.SpellCheck
            If loSpellCheck.SpellCheck(lsText) Then
                grdMessages.CurrentRow.Cells("Message").Value = Trim(lsText.TrimEnd(ControlChars.Cr, ControlChars.Lf))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the messages to the host's Excel export, which shows them in a new workbook.
    ''' </summary>
    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click
        Dim loExport As Object
        Dim loDataSet As New DataSet

        Try
            grdMessages.EndEdit()
            loDataSet.Tables.Add(moLangMaint.mFillDataTable.Copy)
            loExport = ClsLangMaint.ExcelExport
            ' 1 is ShowOnly: show the workbook, save nothing. Column names head the sheet.
            If Not loExport.SendDataToExcel(loDataSet, 1, 1, 1, True, True) Then
                MsgBox(loExport.ErrorMessage, MsgBoxStyle.Exclamation, Me.Text)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Colours the grid with the host's colour settings: rows first, then the read-only columns.
    ''' </summary>
    Private Sub ApplyColors()
        Dim loColors As Object

        loColors = moLangMaint.ColorSettings
        If loColors IsNot Nothing Then
            loColors.ApplyColorSetting_ForGrid(grdMessages)
            loColors.ApplyColorSettings_ForReadOnlyColumn(grdMessages)
        End If
    End Sub

    ''' <summary>
    ''' A message the table refuses, such as a repeated English message, is reported with the
    ''' table's reason; the cell stays in edit until it is corrected.
    ''' </summary>
    Private Sub grdMessages_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles grdMessages.DataError
        MsgBox(e.Exception.Message, MsgBoxStyle.Exclamation, Me.Text)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
