<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLangMaint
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
        Me.lblLangFile = New System.Windows.Forms.Label
        Me.txtLangFile = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.lblCompareFile = New System.Windows.Forms.Label
        Me.txtCompareFile = New System.Windows.Forms.TextBox
        Me.cmdBrowseCompare = New System.Windows.Forms.Button
        Me.cmdCompare = New System.Windows.Forms.Button
        Me.lblDisplay = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.nudVersion = New System.Windows.Forms.NumericUpDown
        Me.grdMessages = New System.Windows.Forms.DataGridView
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdSpellCheck = New System.Windows.Forms.Button
        Me.cmdExport = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        CType(Me.nudVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdMessages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblLangFile
        '
        Me.lblLangFile.AutoSize = True
        Me.lblLangFile.Location = New System.Drawing.Point(12, 15)
        Me.lblLangFile.Name = "lblLangFile"
        Me.lblLangFile.Size = New System.Drawing.Size(77, 13)
        Me.lblLangFile.TabIndex = 0
        Me.lblLangFile.Text = "Language File"
        '
        'txtLangFile
        '
        Me.txtLangFile.Location = New System.Drawing.Point(104, 12)
        Me.txtLangFile.Name = "txtLangFile"
        Me.txtLangFile.Size = New System.Drawing.Size(440, 20)
        Me.txtLangFile.TabIndex = 1
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(550, 10)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(30, 23)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'cmdOpen
        '
        Me.cmdOpen.Location = New System.Drawing.Point(586, 10)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(75, 23)
        Me.cmdOpen.TabIndex = 3
        Me.cmdOpen.Text = "Open"
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'lblCompareFile
        '
        Me.lblCompareFile.AutoSize = True
        Me.lblCompareFile.Location = New System.Drawing.Point(12, 44)
        Me.lblCompareFile.Name = "lblCompareFile"
        Me.lblCompareFile.Size = New System.Drawing.Size(68, 13)
        Me.lblCompareFile.TabIndex = 4
        Me.lblCompareFile.Text = "Compare File"
        '
        'txtCompareFile
        '
        Me.txtCompareFile.Location = New System.Drawing.Point(104, 41)
        Me.txtCompareFile.Name = "txtCompareFile"
        Me.txtCompareFile.Size = New System.Drawing.Size(440, 20)
        Me.txtCompareFile.TabIndex = 5
        '
        'cmdBrowseCompare
        '
        Me.cmdBrowseCompare.Location = New System.Drawing.Point(550, 39)
        Me.cmdBrowseCompare.Name = "cmdBrowseCompare"
        Me.cmdBrowseCompare.Size = New System.Drawing.Size(30, 23)
        Me.cmdBrowseCompare.TabIndex = 6
        Me.cmdBrowseCompare.Text = "..."
        Me.cmdBrowseCompare.UseVisualStyleBackColor = True
        '
        'cmdCompare
        '
        Me.cmdCompare.Location = New System.Drawing.Point(586, 39)
        Me.cmdCompare.Name = "cmdCompare"
        Me.cmdCompare.Size = New System.Drawing.Size(75, 23)
        Me.cmdCompare.TabIndex = 7
        Me.cmdCompare.Text = "Compare"
        Me.cmdCompare.UseVisualStyleBackColor = True
        '
        'lblDisplay
        '
        Me.lblDisplay.Location = New System.Drawing.Point(12, 72)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(532, 20)
        Me.lblDisplay.TabIndex = 8
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(550, 74)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(42, 13)
        Me.lblVersion.TabIndex = 9
        Me.lblVersion.Text = "Version"
        '
        'nudVersion
        '
        Me.nudVersion.DecimalPlaces = 2
        Me.nudVersion.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudVersion.Location = New System.Drawing.Point(598, 70)
        Me.nudVersion.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.nudVersion.Name = "nudVersion"
        Me.nudVersion.Size = New System.Drawing.Size(63, 20)
        Me.nudVersion.TabIndex = 10
        '
        'grdMessages
        '
        Me.grdMessages.AllowUserToAddRows = False
        Me.grdMessages.AllowUserToDeleteRows = False
        Me.grdMessages.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdMessages.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grdMessages.Location = New System.Drawing.Point(12, 98)
        Me.grdMessages.MultiSelect = False
        Me.grdMessages.Name = "grdMessages"
        Me.grdMessages.Size = New System.Drawing.Size(649, 300)
        Me.grdMessages.TabIndex = 11
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Location = New System.Drawing.Point(262, 408)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(75, 23)
        Me.cmdAdd.TabIndex = 12
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(343, 408)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 13
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdSpellCheck
        '
        Me.cmdSpellCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSpellCheck.Location = New System.Drawing.Point(424, 408)
        Me.cmdSpellCheck.Name = "cmdSpellCheck"
        Me.cmdSpellCheck.Size = New System.Drawing.Size(75, 23)
        Me.cmdSpellCheck.TabIndex = 14
        Me.cmdSpellCheck.Text = "Spell Check"
        Me.cmdSpellCheck.UseVisualStyleBackColor = True
        '
        'cmdExport
        '
        Me.cmdExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExport.Location = New System.Drawing.Point(505, 408)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Size = New System.Drawing.Size(75, 23)
        Me.cmdExport.TabIndex = 15
        Me.cmdExport.Text = "Export"
        Me.cmdExport.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(586, 408)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 16
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'dlgOpen
        '
        Me.dlgOpen.Filter = "Language Files (*.LANG)|*.LANG;*.lang|All Files (*.*)|*.*"
        '
        'frmLangMaint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(673, 443)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdExport)
        Me.Controls.Add(Me.cmdSpellCheck)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.grdMessages)
        Me.Controls.Add(Me.nudVersion)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblDisplay)
        Me.Controls.Add(Me.cmdCompare)
        Me.Controls.Add(Me.cmdBrowseCompare)
        Me.Controls.Add(Me.txtCompareFile)
        Me.Controls.Add(Me.lblCompareFile)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtLangFile)
        Me.Controls.Add(Me.lblLangFile)
        Me.MinimizeBox = False
        Me.Name = "frmLangMaint"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Language Maintenance"
        CType(Me.nudVersion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdMessages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLangFile As System.Windows.Forms.Label
    Friend WithEvents txtLangFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdOpen As System.Windows.Forms.Button
    Friend WithEvents lblCompareFile As System.Windows.Forms.Label
    Friend WithEvents txtCompareFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseCompare As System.Windows.Forms.Button
    Friend WithEvents cmdCompare As System.Windows.Forms.Button
    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents nudVersion As System.Windows.Forms.NumericUpDown
    Friend WithEvents grdMessages As System.Windows.Forms.DataGridView
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdSpellCheck As System.Windows.Forms.Button
    Friend WithEvents cmdExport As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
End Class
