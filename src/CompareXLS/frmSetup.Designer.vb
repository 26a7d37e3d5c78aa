<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetup))
        Me.tabSetup = New System.Windows.Forms.TabControl
        Me.tabBasicSettings = New System.Windows.Forms.TabPage
        Me.grpChangesSettings = New System.Windows.Forms.GroupBox
        Me.chkHighLightChanges = New System.Windows.Forms.CheckBox
        Me.chkHideMatchingRowCols = New System.Windows.Forms.CheckBox
        Me.btnColor = New System.Windows.Forms.Button
        Me.lblColor = New System.Windows.Forms.Label
        Me.grpBasicSettings = New System.Windows.Forms.GroupBox
        Me.chkCompareFormulas = New System.Windows.Forms.CheckBox
        Me.chkCompareValues = New System.Windows.Forms.CheckBox
        Me.tabAdvancedSettings = New System.Windows.Forms.TabPage
        Me.grpAdvancedSettings = New System.Windows.Forms.GroupBox
        Me.chkCompareComments = New System.Windows.Forms.CheckBox
        Me.chkCompareAlignment = New System.Windows.Forms.CheckBox
        Me.chkCompareFont = New System.Windows.Forms.CheckBox
        Me.chkCompareDecimals = New System.Windows.Forms.CheckBox
        Me.grpAdvRowColumnWise = New System.Windows.Forms.GroupBox
        Me.rdbCompareColumnWise = New System.Windows.Forms.RadioButton
        Me.rdbCompareRowWise = New System.Windows.Forms.RadioButton
        Me.tabOutPutSettings = New System.Windows.Forms.TabPage
        Me.grpOutputXLReportOn = New System.Windows.Forms.GroupBox
        Me.rdbOnDifferentExcel = New System.Windows.Forms.RadioButton
        Me.rdbOnDifferentSheetInSameExcel = New System.Windows.Forms.RadioButton
        Me.rdbOnSameSheet = New System.Windows.Forms.RadioButton
        Me.grpOutputFolderPath = New System.Windows.Forms.GroupBox
        Me.btnSelectFolderPath = New System.Windows.Forms.Button
        Me.lblFolderPath_Display = New System.Windows.Forms.Label
        Me.lblFolderPath = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSaveSetup = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.lblMessage = New System.Windows.Forms.Label
        Me.tabSetup.SuspendLayout()
        Me.tabBasicSettings.SuspendLayout()
        Me.grpChangesSettings.SuspendLayout()
        Me.grpBasicSettings.SuspendLayout()
        Me.tabAdvancedSettings.SuspendLayout()
        Me.grpAdvancedSettings.SuspendLayout()
        Me.grpAdvRowColumnWise.SuspendLayout()
        Me.tabOutPutSettings.SuspendLayout()
        Me.grpOutputXLReportOn.SuspendLayout()
        Me.grpOutputFolderPath.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabSetup
        '
        Me.tabSetup.Controls.Add(Me.tabBasicSettings)
        Me.tabSetup.Controls.Add(Me.tabAdvancedSettings)
        Me.tabSetup.Controls.Add(Me.tabOutPutSettings)
        Me.tabSetup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabSetup.Location = New System.Drawing.Point(0, 0)
        Me.tabSetup.Margin = New System.Windows.Forms.Padding(0)
        Me.tabSetup.Name = "tabSetup"
        Me.tabSetup.SelectedIndex = 0
        Me.tabSetup.Size = New System.Drawing.Size(533, 200)
        Me.tabSetup.TabIndex = 0
        '
        'tabBasicSettings
        '
        Me.tabBasicSettings.BackColor = System.Drawing.Color.Transparent
        Me.tabBasicSettings.Controls.Add(Me.grpChangesSettings)
        Me.tabBasicSettings.Controls.Add(Me.grpBasicSettings)
        Me.tabBasicSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabBasicSettings.Location = New System.Drawing.Point(4, 22)
        Me.tabBasicSettings.Name = "tabBasicSettings"
        Me.tabBasicSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.tabBasicSettings.Size = New System.Drawing.Size(525, 174)
        Me.tabBasicSettings.TabIndex = 0
        Me.tabBasicSettings.Text = "Basic Settings"
        Me.tabBasicSettings.UseVisualStyleBackColor = True
        '
        'grpChangesSettings
        '
        Me.grpChangesSettings.Controls.Add(Me.chkHighLightChanges)
        Me.grpChangesSettings.Controls.Add(Me.chkHideMatchingRowCols)
        Me.grpChangesSettings.Controls.Add(Me.btnColor)
        Me.grpChangesSettings.Controls.Add(Me.lblColor)
        Me.grpChangesSettings.Location = New System.Drawing.Point(215, 6)
        Me.grpChangesSettings.Name = "grpChangesSettings"
        Me.grpChangesSettings.Size = New System.Drawing.Size(306, 100)
        Me.grpChangesSettings.TabIndex = 3
        Me.grpChangesSettings.TabStop = False
        '
        'chkHighLightChanges
        '
        Me.chkHighLightChanges.AutoSize = True
        Me.chkHighLightChanges.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkHighLightChanges.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHighLightChanges.Location = New System.Drawing.Point(6, 24)
        Me.chkHighLightChanges.Name = "chkHighLightChanges"
        Me.chkHighLightChanges.Size = New System.Drawing.Size(211, 17)
        Me.chkHighLightChanges.TabIndex = 3
        Me.chkHighLightChanges.Text = "Highlight changes in specified XLS files"
        Me.chkHighLightChanges.UseVisualStyleBackColor = True
        '
        'chkHideMatchingRowCols
        '
        Me.chkHideMatchingRowCols.AutoSize = True
        Me.chkHideMatchingRowCols.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHideMatchingRowCols.Location = New System.Drawing.Point(6, 68)
        Me.chkHideMatchingRowCols.Name = "chkHideMatchingRowCols"
        Me.chkHideMatchingRowCols.Size = New System.Drawing.Size(170, 17)
        Me.chkHideMatchingRowCols.TabIndex = 2
        Me.chkHideMatchingRowCols.Text = "Hide Matching Rows/Columns"
        Me.chkHideMatchingRowCols.UseVisualStyleBackColor = True
        '
        'btnColor
        '
        Me.btnColor.Image = CType(resources.GetObject("btnColor.Image"), System.Drawing.Image)
        Me.btnColor.Location = New System.Drawing.Point(272, 24)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New System.Drawing.Size(28, 23)
        Me.btnColor.TabIndex = 4
        Me.btnColor.UseVisualStyleBackColor = True
        '
        'lblColor
        '
        Me.lblColor.BackColor = System.Drawing.Color.LightSkyBlue
        Me.lblColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblColor.Location = New System.Drawing.Point(227, 24)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(31, 23)
        Me.lblColor.TabIndex = 2
        '
        'grpBasicSettings
        '
        Me.grpBasicSettings.Controls.Add(Me.chkCompareFormulas)
        Me.grpBasicSettings.Controls.Add(Me.chkCompareValues)
        Me.grpBasicSettings.Location = New System.Drawing.Point(6, 6)
        Me.grpBasicSettings.Name = "grpBasicSettings"
        Me.grpBasicSettings.Size = New System.Drawing.Size(203, 100)
        Me.grpBasicSettings.TabIndex = 0
        Me.grpBasicSettings.TabStop = False
        '
        'chkCompareFormulas
        '
        Me.chkCompareFormulas.AutoSize = True
        Me.chkCompareFormulas.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCompareFormulas.Location = New System.Drawing.Point(23, 68)
        Me.chkCompareFormulas.Name = "chkCompareFormulas"
        Me.chkCompareFormulas.Size = New System.Drawing.Size(113, 17)
        Me.chkCompareFormulas.TabIndex = 1
        Me.chkCompareFormulas.Text = "Compare Formulas"
        Me.chkCompareFormulas.UseVisualStyleBackColor = True
        '
        'chkCompareValues
        '
        Me.chkCompareValues.AutoSize = True
        Me.chkCompareValues.Checked = True
        Me.chkCompareValues.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCompareValues.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCompareValues.Location = New System.Drawing.Point(23, 24)
        Me.chkCompareValues.Name = "chkCompareValues"
        Me.chkCompareValues.Size = New System.Drawing.Size(103, 17)
        Me.chkCompareValues.TabIndex = 0
        Me.chkCompareValues.Text = "Compare Values"
        Me.chkCompareValues.UseVisualStyleBackColor = True
        '
        'tabAdvancedSettings
        '
        Me.tabAdvancedSettings.BackColor = System.Drawing.Color.Transparent
        Me.tabAdvancedSettings.Controls.Add(Me.grpAdvancedSettings)
        Me.tabAdvancedSettings.Controls.Add(Me.grpAdvRowColumnWise)
        Me.tabAdvancedSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabAdvancedSettings.Location = New System.Drawing.Point(4, 22)
        Me.tabAdvancedSettings.Name = "tabAdvancedSettings"
        Me.tabAdvancedSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAdvancedSettings.Size = New System.Drawing.Size(525, 174)
        Me.tabAdvancedSettings.TabIndex = 1
        Me.tabAdvancedSettings.Text = "Advanced Settings"
        Me.tabAdvancedSettings.UseVisualStyleBackColor = True
        '
        'grpAdvancedSettings
        '
        Me.grpAdvancedSettings.Controls.Add(Me.chkCompareComments)
        Me.grpAdvancedSettings.Controls.Add(Me.chkCompareAlignment)
        Me.grpAdvancedSettings.Controls.Add(Me.chkCompareFont)
        Me.grpAdvancedSettings.Controls.Add(Me.chkCompareDecimals)
        Me.grpAdvancedSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAdvancedSettings.Location = New System.Drawing.Point(6, 6)
        Me.grpAdvancedSettings.Name = "grpAdvancedSettings"
        Me.grpAdvancedSettings.Size = New System.Drawing.Size(342, 88)
        Me.grpAdvancedSettings.TabIndex = 0
        Me.grpAdvancedSettings.TabStop = False
        '
        'chkCompareComments
        '
        Me.chkCompareComments.AutoSize = True
        Me.chkCompareComments.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCompareComments.Location = New System.Drawing.Point(170, 56)
        Me.chkCompareComments.Name = "chkCompareComments"
        Me.chkCompareComments.Size = New System.Drawing.Size(120, 17)
        Me.chkCompareComments.TabIndex = 4
        Me.chkCompareComments.Text = "Compare Comments"
        Me.chkCompareComments.UseVisualStyleBackColor = True
        '
        'chkCompareAlignment
        '
        Me.chkCompareAlignment.AutoSize = True
        Me.chkCompareAlignment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCompareAlignment.Location = New System.Drawing.Point(6, 56)
        Me.chkCompareAlignment.Name = "chkCompareAlignment"
        Me.chkCompareAlignment.Size = New System.Drawing.Size(117, 17)
        Me.chkCompareAlignment.TabIndex = 3
        Me.chkCompareAlignment.Text = "Compare Alignment"
        Me.chkCompareAlignment.UseVisualStyleBackColor = True
        '
        'chkCompareFont
        '
        Me.chkCompareFont.AutoSize = True
        Me.chkCompareFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCompareFont.Location = New System.Drawing.Point(6, 16)
        Me.chkCompareFont.Name = "chkCompareFont"
        Me.chkCompareFont.Size = New System.Drawing.Size(92, 17)
        Me.chkCompareFont.TabIndex = 1
        Me.chkCompareFont.Text = "Compare Font"
        Me.chkCompareFont.UseVisualStyleBackColor = True
        '
        'chkCompareDecimals
        '
        Me.chkCompareDecimals.AutoSize = True
        Me.chkCompareDecimals.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCompareDecimals.Location = New System.Drawing.Point(170, 16)
        Me.chkCompareDecimals.Name = "chkCompareDecimals"
        Me.chkCompareDecimals.Size = New System.Drawing.Size(114, 17)
        Me.chkCompareDecimals.TabIndex = 2
        Me.chkCompareDecimals.Text = "Compare Decimals"
        Me.chkCompareDecimals.UseVisualStyleBackColor = True
        '
        'grpAdvRowColumnWise
        '
        Me.grpAdvRowColumnWise.Controls.Add(Me.rdbCompareColumnWise)
        Me.grpAdvRowColumnWise.Controls.Add(Me.rdbCompareRowWise)
        Me.grpAdvRowColumnWise.Location = New System.Drawing.Point(6, 108)
        Me.grpAdvRowColumnWise.Margin = New System.Windows.Forms.Padding(0)
        Me.grpAdvRowColumnWise.Name = "grpAdvRowColumnWise"
        Me.grpAdvRowColumnWise.Size = New System.Drawing.Size(342, 49)
        Me.grpAdvRowColumnWise.TabIndex = 0
        Me.grpAdvRowColumnWise.TabStop = False
        '
        'rdbCompareColumnWise
        '
        Me.rdbCompareColumnWise.AutoSize = True
        Me.rdbCompareColumnWise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbCompareColumnWise.Location = New System.Drawing.Point(170, 19)
        Me.rdbCompareColumnWise.Name = "rdbCompareColumnWise"
        Me.rdbCompareColumnWise.Size = New System.Drawing.Size(126, 17)
        Me.rdbCompareColumnWise.TabIndex = 1
        Me.rdbCompareColumnWise.Text = "Compare Columnwise"
        Me.rdbCompareColumnWise.UseVisualStyleBackColor = True
        '
        'rdbCompareRowWise
        '
        Me.rdbCompareRowWise.AutoSize = True
        Me.rdbCompareRowWise.Checked = True
        Me.rdbCompareRowWise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbCompareRowWise.Location = New System.Drawing.Point(12, 16)
        Me.rdbCompareRowWise.Name = "rdbCompareRowWise"
        Me.rdbCompareRowWise.Size = New System.Drawing.Size(113, 17)
        Me.rdbCompareRowWise.TabIndex = 0
        Me.rdbCompareRowWise.TabStop = True
        Me.rdbCompareRowWise.Text = "Compare Rowwise"
        Me.rdbCompareRowWise.UseVisualStyleBackColor = True
        '
        'tabOutPutSettings
        '
        Me.tabOutPutSettings.BackColor = System.Drawing.Color.Transparent
        Me.tabOutPutSettings.Controls.Add(Me.grpOutputXLReportOn)
        Me.tabOutPutSettings.Controls.Add(Me.grpOutputFolderPath)
        Me.tabOutPutSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabOutPutSettings.Location = New System.Drawing.Point(4, 22)
        Me.tabOutPutSettings.Name = "tabOutPutSettings"
        Me.tabOutPutSettings.Size = New System.Drawing.Size(525, 174)
        Me.tabOutPutSettings.TabIndex = 2
        Me.tabOutPutSettings.Text = "Output Settings"
        Me.tabOutPutSettings.UseVisualStyleBackColor = True
        '
        'grpOutputXLReportOn
        '
        Me.grpOutputXLReportOn.Controls.Add(Me.rdbOnDifferentExcel)
        Me.grpOutputXLReportOn.Controls.Add(Me.rdbOnDifferentSheetInSameExcel)
        Me.grpOutputXLReportOn.Controls.Add(Me.rdbOnSameSheet)
        Me.grpOutputXLReportOn.Location = New System.Drawing.Point(8, 84)
        Me.grpOutputXLReportOn.Margin = New System.Windows.Forms.Padding(0)
        Me.grpOutputXLReportOn.Name = "grpOutputXLReportOn"
        Me.grpOutputXLReportOn.Size = New System.Drawing.Size(321, 80)
        Me.grpOutputXLReportOn.TabIndex = 2
        Me.grpOutputXLReportOn.TabStop = False
        Me.grpOutputXLReportOn.Text = "Generate Excel Report"
        '
        'rdbOnDifferentExcel
        '
        Me.rdbOnDifferentExcel.AutoSize = True
        Me.rdbOnDifferentExcel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbOnDifferentExcel.Location = New System.Drawing.Point(83, 84)
        Me.rdbOnDifferentExcel.Name = "rdbOnDifferentExcel"
        Me.rdbOnDifferentExcel.Size = New System.Drawing.Size(111, 17)
        Me.rdbOnDifferentExcel.TabIndex = 2
        Me.rdbOnDifferentExcel.Text = "On Different Excel"
        Me.rdbOnDifferentExcel.UseVisualStyleBackColor = True
        Me.rdbOnDifferentExcel.Visible = False
        '
        'rdbOnDifferentSheetInSameExcel
        '
        Me.rdbOnDifferentSheetInSameExcel.AutoSize = True
        Me.rdbOnDifferentSheetInSameExcel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbOnDifferentSheetInSameExcel.Location = New System.Drawing.Point(83, 50)
        Me.rdbOnDifferentSheetInSameExcel.Name = "rdbOnDifferentSheetInSameExcel"
        Me.rdbOnDifferentSheetInSameExcel.Size = New System.Drawing.Size(189, 17)
        Me.rdbOnDifferentSheetInSameExcel.TabIndex = 1
        Me.rdbOnDifferentSheetInSameExcel.Text = "On Different Sheets In Same Excel"
        Me.rdbOnDifferentSheetInSameExcel.UseVisualStyleBackColor = True
        '
        'rdbOnSameSheet
        '
        Me.rdbOnSameSheet.AutoSize = True
        Me.rdbOnSameSheet.Checked = True
        Me.rdbOnSameSheet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbOnSameSheet.Location = New System.Drawing.Point(83, 16)
        Me.rdbOnSameSheet.Name = "rdbOnSameSheet"
        Me.rdbOnSameSheet.Size = New System.Drawing.Size(100, 17)
        Me.rdbOnSameSheet.TabIndex = 0
        Me.rdbOnSameSheet.TabStop = True
        Me.rdbOnSameSheet.Text = "On Same Sheet"
        Me.rdbOnSameSheet.UseVisualStyleBackColor = True
        '
        'grpOutputFolderPath
        '
        Me.grpOutputFolderPath.Controls.Add(Me.btnSelectFolderPath)
        Me.grpOutputFolderPath.Controls.Add(Me.lblFolderPath_Display)
        Me.grpOutputFolderPath.Controls.Add(Me.lblFolderPath)
        Me.grpOutputFolderPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpOutputFolderPath.Location = New System.Drawing.Point(8, 3)
        Me.grpOutputFolderPath.Name = "grpOutputFolderPath"
        Me.grpOutputFolderPath.Size = New System.Drawing.Size(507, 78)
        Me.grpOutputFolderPath.TabIndex = 0
        Me.grpOutputFolderPath.TabStop = False
        Me.grpOutputFolderPath.Text = "Select Folder Path To Generate Excel Report"
        '
        'btnSelectFolderPath
        '
        Me.btnSelectFolderPath.Image = CType(resources.GetObject("btnSelectFolderPath.Image"), System.Drawing.Image)
        Me.btnSelectFolderPath.Location = New System.Drawing.Point(466, 26)
        Me.btnSelectFolderPath.Name = "btnSelectFolderPath"
        Me.btnSelectFolderPath.Size = New System.Drawing.Size(35, 28)
        Me.btnSelectFolderPath.TabIndex = 1
        Me.btnSelectFolderPath.UseVisualStyleBackColor = True
        '
        'lblFolderPath_Display
        '
        Me.lblFolderPath_Display.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFolderPath_Display.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFolderPath_Display.Location = New System.Drawing.Point(83, 26)
        Me.lblFolderPath_Display.Name = "lblFolderPath_Display"
        Me.lblFolderPath_Display.Size = New System.Drawing.Size(376, 39)
        Me.lblFolderPath_Display.TabIndex = 1
        '
        'lblFolderPath
        '
        Me.lblFolderPath.AutoSize = True
        Me.lblFolderPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFolderPath.Location = New System.Drawing.Point(4, 26)
        Me.lblFolderPath.Name = "lblFolderPath"
        Me.lblFolderPath.Size = New System.Drawing.Size(61, 13)
        Me.lblFolderPath.TabIndex = 0
        Me.lblFolderPath.Text = "Folder Path"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(487, 203)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 2
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSaveSetup
        '
        Me.btnSaveSetup.Enabled = False
        Me.btnSaveSetup.Image = CType(resources.GetObject("btnSaveSetup.Image"), System.Drawing.Image)
        Me.btnSaveSetup.Location = New System.Drawing.Point(435, 203)
        Me.btnSaveSetup.Name = "btnSaveSetup"
        Me.btnSaveSetup.Size = New System.Drawing.Size(42, 42)
        Me.btnSaveSetup.TabIndex = 1
        Me.btnSaveSetup.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.SystemColors.Control
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lblMessage.Location = New System.Drawing.Point(4, 203)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(319, 41)
        Me.lblMessage.TabIndex = 4
        Me.lblMessage.Text = "Label1"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(535, 253)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSaveSetup)
        Me.Controls.Add(Me.tabSetup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setup to Compare Excel"
        Me.tabSetup.ResumeLayout(False)
        Me.tabBasicSettings.ResumeLayout(False)
        Me.grpChangesSettings.ResumeLayout(False)
        Me.grpChangesSettings.PerformLayout()
        Me.grpBasicSettings.ResumeLayout(False)
        Me.grpBasicSettings.PerformLayout()
        Me.tabAdvancedSettings.ResumeLayout(False)
        Me.grpAdvancedSettings.ResumeLayout(False)
        Me.grpAdvancedSettings.PerformLayout()
        Me.grpAdvRowColumnWise.ResumeLayout(False)
        Me.grpAdvRowColumnWise.PerformLayout()
        Me.tabOutPutSettings.ResumeLayout(False)
        Me.grpOutputXLReportOn.ResumeLayout(False)
        Me.grpOutputXLReportOn.PerformLayout()
        Me.grpOutputFolderPath.ResumeLayout(False)
        Me.grpOutputFolderPath.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabSetup As System.Windows.Forms.TabControl
    Friend WithEvents tabBasicSettings As System.Windows.Forms.TabPage
    Friend WithEvents tabAdvancedSettings As System.Windows.Forms.TabPage
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents grpBasicSettings As System.Windows.Forms.GroupBox
    Friend WithEvents grpAdvancedSettings As System.Windows.Forms.GroupBox
    Friend WithEvents chkCompareComments As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompareAlignment As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompareFont As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompareDecimals As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompareFormulas As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompareValues As System.Windows.Forms.CheckBox
    Friend WithEvents grpAdvRowColumnWise As System.Windows.Forms.GroupBox
    Friend WithEvents rdbCompareColumnWise As System.Windows.Forms.RadioButton
    Friend WithEvents rdbCompareRowWise As System.Windows.Forms.RadioButton
    Friend WithEvents tabOutPutSettings As System.Windows.Forms.TabPage
    Friend WithEvents grpOutputFolderPath As System.Windows.Forms.GroupBox
    Friend WithEvents lblFolderPath_Display As System.Windows.Forms.Label
    Friend WithEvents lblFolderPath As System.Windows.Forms.Label
    Friend WithEvents btnSelectFolderPath As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents btnColor As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents grpOutputXLReportOn As System.Windows.Forms.GroupBox
    Friend WithEvents rdbOnDifferentExcel As System.Windows.Forms.RadioButton
    Friend WithEvents rdbOnDifferentSheetInSameExcel As System.Windows.Forms.RadioButton
    Friend WithEvents rdbOnSameSheet As System.Windows.Forms.RadioButton
    Friend WithEvents chkHighLightChanges As System.Windows.Forms.CheckBox
    Friend WithEvents chkHideMatchingRowCols As System.Windows.Forms.CheckBox
    Friend WithEvents grpChangesSettings As System.Windows.Forms.GroupBox
    Friend WithEvents btnSaveSetup As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
End Class
