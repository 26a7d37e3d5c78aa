<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompareSheetsinSingleXLS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompareSheetsinSingleXLS))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.btnShowExcelReport = New System.Windows.Forms.Button
        Me.btnShowSetup = New System.Windows.Forms.Button
        Me.dgCompareExcelSheets = New System.Windows.Forms.DataGridView
        Me.colExcel1 = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colExcel2 = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.statusStrip = New System.Windows.Forms.StatusStrip
        Me.toolstriplblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.btnCompareExcelSheets = New System.Windows.Forms.Button
        Me.btnSelectExcelFile = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblExcelFile_Display = New System.Windows.Forms.Label
        Me.grpSelectExcelFile = New System.Windows.Forms.GroupBox
        Me.lblExcelFile = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        CType(Me.dgCompareExcelSheets, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.statusStrip.SuspendLayout()
        Me.grpSelectExcelFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnShowExcelReport
        '
        Me.btnShowExcelReport.Image = CType(resources.GetObject("btnShowExcelReport.Image"), System.Drawing.Image)
        Me.btnShowExcelReport.Location = New System.Drawing.Point(508, 392)
        Me.btnShowExcelReport.Name = "btnShowExcelReport"
        Me.btnShowExcelReport.Size = New System.Drawing.Size(42, 42)
        Me.btnShowExcelReport.TabIndex = 3
        Me.btnShowExcelReport.UseVisualStyleBackColor = True
        '
        'btnShowSetup
        '
        Me.btnShowSetup.Image = CType(resources.GetObject("btnShowSetup.Image"), System.Drawing.Image)
        Me.btnShowSetup.Location = New System.Drawing.Point(460, 392)
        Me.btnShowSetup.Name = "btnShowSetup"
        Me.btnShowSetup.Size = New System.Drawing.Size(42, 42)
        Me.btnShowSetup.TabIndex = 2
        Me.btnShowSetup.UseVisualStyleBackColor = True
        '
        'dgCompareExcelSheets
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgCompareExcelSheets.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgCompareExcelSheets.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgCompareExcelSheets.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colExcel1, Me.colExcel2})
        Me.dgCompareExcelSheets.Location = New System.Drawing.Point(3, 94)
        Me.dgCompareExcelSheets.Name = "dgCompareExcelSheets"
        Me.dgCompareExcelSheets.Size = New System.Drawing.Size(640, 292)
        Me.dgCompareExcelSheets.TabIndex = 1
        '
        'colExcel1
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        Me.colExcel1.DefaultCellStyle = DataGridViewCellStyle4
        Me.colExcel1.HeaderText = "Compare Sheet Name 1"
        Me.colExcel1.Name = "colExcel1"
        Me.colExcel1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colExcel1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colExcel1.Width = 270
        '
        'colExcel2
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        Me.colExcel2.DefaultCellStyle = DataGridViewCellStyle5
        Me.colExcel2.HeaderText = "Compare Sheet Name 2"
        Me.colExcel2.Name = "colExcel2"
        Me.colExcel2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colExcel2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colExcel2.Width = 270
        '
        'statusStrip
        '
        Me.statusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolstriplblStatus})
        Me.statusStrip.Location = New System.Drawing.Point(0, 441)
        Me.statusStrip.Name = "statusStrip"
        Me.statusStrip.Size = New System.Drawing.Size(646, 22)
        Me.statusStrip.SizingGrip = False
        Me.statusStrip.TabIndex = 6
        '
        'toolstriplblStatus
        '
        Me.toolstriplblStatus.Name = "toolstriplblStatus"
        Me.toolstriplblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'btnCompareExcelSheets
        '
        Me.btnCompareExcelSheets.Image = CType(resources.GetObject("btnCompareExcelSheets.Image"), System.Drawing.Image)
        Me.btnCompareExcelSheets.Location = New System.Drawing.Point(556, 392)
        Me.btnCompareExcelSheets.Name = "btnCompareExcelSheets"
        Me.btnCompareExcelSheets.Size = New System.Drawing.Size(42, 42)
        Me.btnCompareExcelSheets.TabIndex = 4
        Me.btnCompareExcelSheets.UseVisualStyleBackColor = True
        '
        'btnSelectExcelFile
        '
        Me.btnSelectExcelFile.Image = CType(resources.GetObject("btnSelectExcelFile.Image"), System.Drawing.Image)
        Me.btnSelectExcelFile.Location = New System.Drawing.Point(601, 24)
        Me.btnSelectExcelFile.Name = "btnSelectExcelFile"
        Me.btnSelectExcelFile.Size = New System.Drawing.Size(35, 28)
        Me.btnSelectExcelFile.TabIndex = 2
        Me.btnSelectExcelFile.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(604, 392)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 5
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblExcelFile_Display
        '
        Me.lblExcelFile_Display.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExcelFile_Display.Location = New System.Drawing.Point(148, 24)
        Me.lblExcelFile_Display.Name = "lblExcelFile_Display"
        Me.lblExcelFile_Display.Size = New System.Drawing.Size(447, 39)
        Me.lblExcelFile_Display.TabIndex = 1
        '
        'grpSelectExcelFile
        '
        Me.grpSelectExcelFile.Controls.Add(Me.btnSelectExcelFile)
        Me.grpSelectExcelFile.Controls.Add(Me.lblExcelFile_Display)
        Me.grpSelectExcelFile.Controls.Add(Me.lblExcelFile)
        Me.grpSelectExcelFile.Location = New System.Drawing.Point(3, 12)
        Me.grpSelectExcelFile.Name = "grpSelectExcelFile"
        Me.grpSelectExcelFile.Size = New System.Drawing.Size(640, 76)
        Me.grpSelectExcelFile.TabIndex = 0
        Me.grpSelectExcelFile.TabStop = False
        Me.grpSelectExcelFile.Text = "Select Excel File To Compare Sheets"
        '
        'lblExcelFile
        '
        Me.lblExcelFile.AutoSize = True
        Me.lblExcelFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExcelFile.Location = New System.Drawing.Point(6, 24)
        Me.lblExcelFile.Name = "lblExcelFile"
        Me.lblExcelFile.Size = New System.Drawing.Size(62, 13)
        Me.lblExcelFile.TabIndex = 0
        Me.lblExcelFile.Text = "Excel File"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmCompareSheetsinSingleXLS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(646, 463)
        Me.Controls.Add(Me.btnShowExcelReport)
        Me.Controls.Add(Me.btnShowSetup)
        Me.Controls.Add(Me.dgCompareExcelSheets)
        Me.Controls.Add(Me.statusStrip)
        Me.Controls.Add(Me.btnCompareExcelSheets)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpSelectExcelFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCompareSheetsinSingleXLS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Compare Sheets In Single Excel"
        CType(Me.dgCompareExcelSheets, System.ComponentModel.ISupportInitialize).EndInit()
        Me.statusStrip.ResumeLayout(False)
        Me.statusStrip.PerformLayout()
        Me.grpSelectExcelFile.ResumeLayout(False)
        Me.grpSelectExcelFile.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnShowExcelReport As System.Windows.Forms.Button
    Friend WithEvents btnShowSetup As System.Windows.Forms.Button
    Friend WithEvents dgCompareExcelSheets As System.Windows.Forms.DataGridView
    Friend WithEvents statusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents toolstriplblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnCompareExcelSheets As System.Windows.Forms.Button
    Friend WithEvents btnSelectExcelFile As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblExcelFile_Display As System.Windows.Forms.Label
    Friend WithEvents grpSelectExcelFile As System.Windows.Forms.GroupBox
    Friend WithEvents lblExcelFile As System.Windows.Forms.Label
    Friend WithEvents colExcel1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colExcel2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

End Class
