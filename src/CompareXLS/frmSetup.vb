''' <summary>
''' A Windows Forms dialog that copies comparison options from a CompareXLSSettings object into
''' check boxes, radio buttons, a folder label and a colour label, and writes them back when saved.
''' On Load, InitCommonobject must run before LoadSettings or SaveSettings, because both use
''' moCompareXLSSettings and mocException; FormClosed releases them again. Most control changes call
''' EnableSaveButton(True), and the Save button's enabled state doubles as the unsaved-changes
''' marker that FormClosing checks before offering to save. SaveSettings writes nothing unless
''' ValidateCompareSelection finds at least one comparison option ticked. In demo mode the setting
''' groups are disabled and stored settings are not loaded.
''' </summary>
Public Class frmSetup
   ''' <summary>
   ''' Created on Load and set to Nothing on FormClosed; LoadSettings skips when it is Nothing, but
   ''' SaveSettings does not check.
   ''' </summary>
   Private moCompareXLSSettings As CompareXLSSettings
   Private mocException As BradeVik.cException
   ''' <summary>
   ''' Filled from Application.ProductName in LoadFormLang and used as the caption of the save
   ''' prompt on closing.
   ''' </summary>
   Private msMsgboxCaption As String
   ''' <summary>
   ''' Set True just before the folder or colour dialog opens and cleared by the next key-up; see
   ''' frmSetup_KeyUp.
   ''' </summary>
   Private mbDialogBoxOpened As Boolean = False
   ''' <summary>
   ''' Changes only when EnableSaveButton actually flips the button, so it always matches
   ''' btnSaveSetup.Enabled; btnClose_Click reads it.
   ''' </summary>
   Private mbDataChanged As Boolean = False

   Private Sub InitCommonobject()
      moCompareXLSSettings = New CompareXLSSettings
      mocException = New BradeVik.cException

   End Sub

   Private Sub CloseCommonobject()
      moCompareXLSSettings = Nothing
      mocException = Nothing
   End Sub

   Private Sub EnableSaveButton(ByVal bEnable As Boolean)
      ' Acts only when the requested state differs from the current one, so repeated True calls do
      ' nothing and the flag never drifts from the button.
      If bEnable <> btnSaveSetup.Enabled Then
         btnSaveSetup.Enabled = bEnable
         mbDataChanged = bEnable
      End If
   End Sub

   Private Sub LoadFormLang()
      msMsgboxCaption = Application.ProductName

      'Create the ToolTip and associate with the Form container.
      Dim toolTip1 As New ToolTip()

      toolTip1.SetToolTip(btnSelectFolderPath, "Select Folder Path")
      toolTip1.SetToolTip(btnSaveSetup, "Save Settings")
      toolTip1.SetToolTip(btnClose, "Close")
      toolTip1.SetToolTip(btnColor, "Select Colour")

   End Sub

   Private Sub LoadSettings()
      Try
         ' With no settings object nothing is loaded and the controls keep their designer
         ' defaults.
         If Not moCompareXLSSettings Is Nothing Then
            If moCompareXLSSettings.CompareValues = True Then
               chkCompareValues.Checked = True
            Else
               chkCompareValues.Checked = False
            End If

            If moCompareXLSSettings.CompareFormulas = True Then
               chkCompareFormulas.Checked = True
            Else
               chkCompareFormulas.Checked = False
            End If

            If moCompareXLSSettings.CompareRowWise = True Then
               rdbCompareRowWise.Checked = True
            Else
               rdbCompareColumnWise.Checked = True
            End If

            If moCompareXLSSettings.CompareFonts = True Then
               chkCompareFont.Checked = True
            Else
               chkCompareFont.Checked = False
            End If

            If moCompareXLSSettings.CompareDecimals = True Then
               chkCompareDecimals.Checked = True
            Else
               chkCompareDecimals.Checked = False
            End If

            If moCompareXLSSettings.CompareAlignment = True Then
               chkCompareAlignment.Checked = True
            Else
               chkCompareAlignment.Checked = False
            End If

            If moCompareXLSSettings.CompareComments = True Then
               chkCompareComments.Checked = True
            Else
               chkCompareComments.Checked = False
            End If

            lblFolderPath_Display.Text = moCompareXLSSettings.ExcelReportFolder

            ' Any value other than the two named ones, including eReportPutNewExcel, selects the
            ' separate-workbook option.
            If moCompareXLSSettings.OutPutReportOn = eReportOutputOn.eReportPutSameSheet Then
               rdbOnSameSheet.Checked = True
            ElseIf moCompareXLSSettings.OutPutReportOn = eReportOutputOn.eReportPutNewSheetForEachLoop Then
               rdbOnDifferentSheetInSameExcel.Checked = True
            Else
               rdbOnDifferentExcel.Checked = True
            End If

            lblColor.BackColor = moCompareXLSSettings.ChangeColor

            ' Setting Checked raises chkHighLightChanges_CheckedChanged only if the value actually
            ' changes; otherwise btnColor stays disabled from Load.
            If moCompareXLSSettings.HighlightChanges = True Then
               chkHighLightChanges.Checked = True
            Else
               chkHighLightChanges.Checked = False
            End If

            If moCompareXLSSettings.HideMatchingRowCol = True Then
               chkHideMatchingRowCols.Checked = True
            Else
               chkHideMatchingRowCols.Checked = False
            End If
         End If
      Catch ex As Exception
         ' The exception is passed to cException and loading stops, so later controls keep their
         ' current values.
         mocException.HandleException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Returns True only when validation passes and Save completes; an empty selection or an
   ''' exception returns False, which FormClosing uses to cancel the close.
   ''' </summary>
   Private Function SaveSettings() As Boolean
      Dim bRetVal As Boolean = False
      Try
         ' Validation reads the current check boxes, not the stored settings.
         If ValidateCompareSelection() Then
            If chkCompareValues.Checked = True Then
               moCompareXLSSettings.CompareValues = True
            Else
               moCompareXLSSettings.CompareValues = False
            End If

            If chkCompareFormulas.Checked = True Then
               moCompareXLSSettings.CompareFormulas = True
            Else
               moCompareXLSSettings.CompareFormulas = False
            End If

            If rdbCompareRowWise.Checked = True Then
               moCompareXLSSettings.CompareRowWise = True
            Else
               moCompareXLSSettings.CompareRowWise = False
            End If

            If chkCompareFont.Checked = True Then
               moCompareXLSSettings.CompareFonts = True
            Else
               moCompareXLSSettings.CompareFonts = False
            End If

            If chkCompareDecimals.Checked = True Then
               moCompareXLSSettings.CompareDecimals = True
            Else
               moCompareXLSSettings.CompareDecimals = False
            End If

            If chkCompareAlignment.Checked = True Then
               moCompareXLSSettings.CompareAlignment = True
            Else
               moCompareXLSSettings.CompareAlignment = False
            End If

            If chkCompareComments.Checked = True Then
               moCompareXLSSettings.CompareComments = True
            Else
               moCompareXLSSettings.CompareComments = False
            End If

            moCompareXLSSettings.ExcelReportFolder = lblFolderPath_Display.Text


            ' Falls through to eReportPutNewSheetForEachLoop when neither of the first two buttons
            ' is checked; for example, with no output button checked at all, that value is saved.
            If rdbOnSameSheet.Checked = True Then
               moCompareXLSSettings.OutPutReportOn = eReportOutputOn.eReportPutSameSheet
            ElseIf rdbOnDifferentExcel.Checked = True Then
               moCompareXLSSettings.OutPutReportOn = eReportOutputOn.eReportPutNewExcel
            Else
               moCompareXLSSettings.OutPutReportOn = eReportOutputOn.eReportPutNewSheetForEachLoop
            End If

            moCompareXLSSettings.ChangeColor = lblColor.BackColor

            If chkHighLightChanges.Checked = True Then
               moCompareXLSSettings.HighlightChanges = True
            Else
               moCompareXLSSettings.HighlightChanges = False
            End If


            If chkHideMatchingRowCols.Checked = True Then
               moCompareXLSSettings.HideMatchingRowCol = True
            Else
               moCompareXLSSettings.HideMatchingRowCol = False
            End If

            ' All properties are assigned before Save; if Save throws, bRetVal stays False.
            moCompareXLSSettings.Save()
            bRetVal = True
         Else
            MessageBox.Show("At least one option of comparision sholud be selected.", "Compare XLS")
         End If
      Catch ex As Exception
         mocException.HandleException(ex)
      Finally
         ' Assigning the result in Finally makes an exception still return False rather than leave
         ' the function unassigned.
         SaveSettings = bRetVal
      End Try
   End Function

   ''' <summary>
   ''' Shared handler for the six comparison check boxes; toggles made by LoadSettings also land
   ''' here and mark the form changed.
   ''' </summary>
   Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles chkCompareComments.CheckedChanged, chkCompareAlignment.CheckedChanged, _
                    chkCompareFont.CheckedChanged, chkCompareDecimals.CheckedChanged, chkCompareFormulas.CheckedChanged, _
                    chkCompareValues.CheckedChanged

      EnableSaveButton(True)

   End Sub

   Private Sub rdb_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles rdbCompareColumnWise.CheckedChanged, rdbCompareRowWise.CheckedChanged
      EnableSaveButton(True)

   End Sub

   Private Sub frmSetup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
      ' FormClosing has already run by now, so its save still had the settings objects.
      CloseCommonobject()
   End Sub

   Private Sub frmSetup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      ' An enabled Save button means unsaved changes. Yes saves, and a failed save (no option
      ' ticked or an exception) cancels the close so the user can correct it; No closes without
      ' saving.
      If btnSaveSetup.Enabled = True Then
         If MessageBox.Show("Do you want to save changes?", msMsgboxCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            If SaveSettings() = False Then
               e.Cancel = True
            End If
         Else

         End If
      End If
   End Sub

   Private Sub frmSetup_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
      ' KeyPreview lets the form see keys from child controls. After the folder or colour dialog,
      ' the first key-up only clears mbDialogBoxOpened, so the Escape that dismissed that dialog
      ' does not also close this form.
      If e.KeyValue = Keys.Escape And mbDialogBoxOpened = False Then
         Me.Close()
      Else
         ' Any other key-up, or an Escape while the flag is set, clears the flag, so the next
         ' Escape closes the form.
         mbDialogBoxOpened = False
      End If
   End Sub

   Private Sub frmSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
      ' Must come first: LoadSettings and SaveSettings need the objects created here.
      Me.InitCommonobject()
      Me.EnableSaveButton(False)
      Me.LoadFormLang()

      tabBasicSettings.Focus()
      ' Only chkHighLightChanges_CheckedChanged enables the colour button again.
      btnColor.Enabled = False
      Me.Icon = frmMain.Icon

      ' Demo mode disables every settings group, shows the startup path as the folder and never
      ' calls LoadSettings.
      If gbIsDemoVersion = True Then
         grpAdvancedSettings.Enabled = False
         grpBasicSettings.Enabled = False
         grpAdvRowColumnWise.Enabled = False
         grpOutputFolderPath.Enabled = False
         grpOutputXLReportOn.Enabled = False
         grpChangesSettings.Enabled = False
         lblFolderPath_Display.Text = Application.StartupPath
         lblMessage.Text = "Change setup is not available in demo version." & vbCrLf & "To change setup please register."
         lblMessage.Visible = True
      Else
         Me.LoadSettings()
         ' LoadSettings sets Checked on many controls, whose handlers call EnableSaveButton(True);
         ' this resets it so a freshly opened form shows no pending changes.
         Me.EnableSaveButton(False)
         lblMessage.Text = ""
         lblMessage.Visible = False
      End If
   End Sub

   Private Sub btnSelectFolderPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnSelectFolderPath.Click
      Try
         ' Set before the dialog opens so the Escape that dismisses it is swallowed by
         ' frmSetup_KeyUp.
         mbDialogBoxOpened = True
         ' A new dialog replaces the designer instance on each click and is disposed afterwards.
         FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
         FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop ' the top level of the folders that can be browsed
         FolderBrowserDialog1.Description = "Select Folder Path"

         If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lblFolderPath_Display.Text = FolderBrowserDialog1.SelectedPath
         End If
         FolderBrowserDialog1.Dispose()
         FolderBrowserDialog1 = Nothing
         ' Save is enabled even when the dialog is cancelled and the path is unchanged.
         EnableSaveButton(True)
      Catch ex As Exception
         mocException.HandleException(ex)
      End Try
   End Sub

   Private Sub btnSaveSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveSetup.Click
      If SaveSettings() = True Then
         ' Disabling the button also clears mbDataChanged, so closing afterwards does not prompt
         ' again.
         EnableSaveButton(False)
         MessageBox.Show("Settings are saved sucussfully.", "Compare Excel")
      End If
   End Sub

   Private Sub lblFolderPath_Display_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles lblFolderPath_Display.Click
      EnableSaveButton(True)
   End Sub

   Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
      ' With no pending change the form closes only if a comparison option is ticked; otherwise
      ' the click does nothing and shows no message. With pending changes, Close hands over to
      ' FormClosing, which offers to save.
      If mbDataChanged = False Then
         If ValidateCompareSelection() = True Then
               Me.Close()
            Else
         End If
      Else
         Me.Close()
      End If

   End Sub

   Private Sub btnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click
      mbDialogBoxOpened = True
      ' Cancelling leaves both the colour and the Save button state unchanged.
      If ColorDialog1.ShowDialog() = DialogResult.OK Then
         lblColor.BackColor = ColorDialog1.Color
         EnableSaveButton(True)
      End If


   End Sub

   Private Sub rdbOnDifferentSheetInSameExcel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbOnDifferentSheetInSameExcel.CheckedChanged
      EnableSaveButton(True)
   End Sub

   Private Sub rdbOnSameSheet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdbOnSameSheet.CheckedChanged
      EnableSaveButton(True)
   End Sub

   Private Sub chkHighLightChanges_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHighLightChanges.CheckedChanged
      EnableSaveButton(True)
      ' Keeps the colour button usable only while highlighting is on.
      If chkHighLightChanges.Checked = True Then
         btnColor.Enabled = True
      Else
         btnColor.Enabled = False
      End If
   End Sub

   Private Sub chkHideMatchingRowCols_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHideMatchingRowCols.CheckedChanged
      EnableSaveButton(True)
   End Sub

   ''' <summary>
   ''' Returns True if any of the six comparison check boxes is ticked, skipping the remaining
   ''' checks once one is found; row/column, output, highlight and hide options do not count. For
   ''' example, with only chkCompareFont ticked, the first five checks leave bRetVal False and the
   ''' sixth sets it True.
   ''' </summary>
   Private Function ValidateCompareSelection() As Boolean
      Dim bRetVal As Boolean = False

      Try
         If chkCompareValues.Checked = True Then
            bRetVal = True
         End If

         If bRetVal = False Then
            If chkCompareFormulas.Checked = True Then
               bRetVal = True
            End If
         End If

         If bRetVal = False Then
            If chkCompareAlignment.Checked = True Then
               bRetVal = True
            End If
         End If

         If bRetVal = False Then
            If chkCompareComments.Checked = True Then
               bRetVal = True
            End If
         End If

         If bRetVal = False Then
            If chkCompareDecimals.Checked = True Then
               bRetVal = True
            End If
         End If

         If bRetVal = False Then
            If chkCompareFont.Checked = True Then
               bRetVal = True
            End If
         End If

      Catch ex As Exception
         mocException.HandleException(ex)
         bRetVal = False
      Finally
         ' Assigned in Finally, so an exception yields False.
         ValidateCompareSelection = bRetVal
      End Try
   End Function

   Private Sub lblMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblMessage.Click

   End Sub
End Class
