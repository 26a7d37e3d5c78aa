<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompareMultipleXLS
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompareMultipleXLS))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnSelectExcelFile2 = New System.Windows.Forms.Button
        Me.lblExcel2 = New System.Windows.Forms.Label
        Me.lblExcelFile2 = New System.Windows.Forms.Label
        Me.btnSelectExcelFile1 = New System.Windows.Forms.Button
        Me.lblExcel1 = New System.Windows.Forms.Label
        Me.lblExcelFile1 = New System.Windows.Forms.Label
        Me.grdSheets = New System.Windows.Forms.DataGridView
        Me.colExcel1 = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colExcel2 = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdStartCompare = New System.Windows.Forms.Button
        Me.cmdShowCpmparison = New System.Windows.Forms.Button
        Me.cmdLog = New System.Windows.Forms.Button
        Me.chkCompareAllSheets = New System.Windows.Forms.CheckBox
        Me.oToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdSheets, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnSelectExcelFile2)
        Me.GroupBox2.Controls.Add(Me.lblExcel2)
        Me.GroupBox2.Controls.Add(Me.lblExcelFile2)
        Me.GroupBox2.Controls.Add(Me.btnSelectExcelFile1)
        Me.GroupBox2.Controls.Add(Me.lblExcel1)
        Me.GroupBox2.Controls.Add(Me.lblExcelFile1)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(3, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(640, 117)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select Excel Files To Compare"
        '
        'btnSelectExcelFile2
        '
        Me.btnSelectExcelFile2.Image = CType(resources.GetObject("btnSelectExcelFile2.Image"), System.Drawing.Image)
        Me.btnSelectExcelFile2.Location = New System.Drawing.Point(601, 69)
        Me.btnSelectExcelFile2.Name = "btnSelectExcelFile2"
        Me.btnSelectExcelFile2.Size = New System.Drawing.Size(35, 28)
        Me.btnSelectExcelFile2.TabIndex = 2
        Me.btnSelectExcelFile2.UseVisualStyleBackColor = True
        '
        'lblExcel2
        '
        Me.lblExcel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExcel2.Location = New System.Drawing.Point(148, 69)
        Me.lblExcel2.Name = "lblExcel2"
        Me.lblExcel2.Size = New System.Drawing.Size(447, 39)
        Me.lblExcel2.TabIndex = 13
        '
        'lblExcelFile2
        '
        Me.lblExcelFile2.AutoSize = True
        Me.lblExcelFile2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExcelFile2.Location = New System.Drawing.Point(6, 69)
        Me.lblExcelFile2.Name = "lblExcelFile2"
        Me.lblExcelFile2.Size = New System.Drawing.Size(109, 13)
        Me.lblExcelFile2.TabIndex = 12
        Me.lblExcelFile2.Text = "Second Excel File"
        '
        'btnSelectExcelFile1
        '
        Me.btnSelectExcelFile1.Image = CType(resources.GetObject("btnSelectExcelFile1.Image"), System.Drawing.Image)
        Me.btnSelectExcelFile1.Location = New System.Drawing.Point(601, 24)
        Me.btnSelectExcelFile1.Name = "btnSelectExcelFile1"
        Me.btnSelectExcelFile1.Size = New System.Drawing.Size(35, 28)
        Me.btnSelectExcelFile1.TabIndex = 1
        Me.btnSelectExcelFile1.UseVisualStyleBackColor = True
        '
        'lblExcel1
        '
        Me.lblExcel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExcel1.Location = New System.Drawing.Point(148, 24)
        Me.lblExcel1.Name = "lblExcel1"
        Me.lblExcel1.Size = New System.Drawing.Size(447, 39)
        Me.lblExcel1.TabIndex = 10
        '
        'lblExcelFile1
        '
        Me.lblExcelFile1.AutoSize = True
        Me.lblExcelFile1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExcelFile1.Location = New System.Drawing.Point(6, 24)
        Me.lblExcelFile1.Name = "lblExcelFile1"
        Me.lblExcelFile1.Size = New System.Drawing.Size(90, 13)
        Me.lblExcelFile1.TabIndex = 9
        Me.lblExcelFile1.Text = "First Excel File"
        '
        'grdSheets
        '
        Me.grdSheets.AllowUserToResizeColumns = False
        Me.grdSheets.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdSheets.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grdSheets.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSheets.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colExcel1, Me.colExcel2})
        Me.grdSheets.Location = New System.Drawing.Point(3, 167)
        Me.grdSheets.Name = "grdSheets"
        Me.grdSheets.Size = New System.Drawing.Size(640, 261)
        Me.grdSheets.TabIndex = 5
        '
        'colExcel1
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        Me.colExcel1.DefaultCellStyle = DataGridViewCellStyle2
        Me.colExcel1.HeaderText = "First Excel File Sheet Names"
        Me.colExcel1.Name = "colExcel1"
        Me.colExcel1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colExcel1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colExcel1.Width = 270
        '
        'colExcel2
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        Me.colExcel2.DefaultCellStyle = DataGridViewCellStyle3
        Me.colExcel2.HeaderText = "Second Excel File Sheet Names"
        Me.colExcel2.Name = "colExcel2"
        Me.colExcel2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colExcel2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colExcel2.Width = 270
        '
        'cmdClose
        '
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
        Me.cmdClose.Location = New System.Drawing.Point(601, 434)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(42, 42)
        Me.cmdClose.TabIndex = 7
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdStartCompare
        '
        Me.cmdStartCompare.Image = CType(resources.GetObject("cmdStartCompare.Image"), System.Drawing.Image)
        Me.cmdStartCompare.Location = New System.Drawing.Point(553, 434)
        Me.cmdStartCompare.Name = "cmdStartCompare"
        Me.cmdStartCompare.Size = New System.Drawing.Size(42, 42)
        Me.cmdStartCompare.TabIndex = 6
        Me.cmdStartCompare.UseVisualStyleBackColor = True
        '
        'cmdShowCpmparison
        '
        Me.cmdShowCpmparison.Image = CType(resources.GetObject("cmdShowCpmparison.Image"), System.Drawing.Image)
        Me.cmdShowCpmparison.Location = New System.Drawing.Point(505, 434)
        Me.cmdShowCpmparison.Name = "cmdShowCpmparison"
        Me.cmdShowCpmparison.Size = New System.Drawing.Size(42, 42)
        Me.cmdShowCpmparison.TabIndex = 9
        Me.cmdShowCpmparison.UseVisualStyleBackColor = True
        '
        'cmdLog
        '
        Me.cmdLog.Image = CType(resources.GetObject("cmdLog.Image"), System.Drawing.Image)
        Me.cmdLog.Location = New System.Drawing.Point(457, 434)
        Me.cmdLog.Name = "cmdLog"
        Me.cmdLog.Size = New System.Drawing.Size(42, 42)
        Me.cmdLog.TabIndex = 8
        Me.cmdLog.UseVisualStyleBackColor = True
        Me.cmdLog.Visible = False
        '
        'chkCompareAllSheets
        '
        Me.chkCompareAllSheets.AutoSize = True
        Me.chkCompareAllSheets.Checked = True
        Me.chkCompareAllSheets.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCompareAllSheets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCompareAllSheets.Location = New System.Drawing.Point(3, 135)
        Me.chkCompareAllSheets.Name = "chkCompareAllSheets"
        Me.chkCompareAllSheets.Size = New System.Drawing.Size(136, 17)
        Me.chkCompareAllSheets.TabIndex = 3
        Me.chkCompareAllSheets.Text = "Compare All Sheets"
        Me.chkCompareAllSheets.UseVisualStyleBackColor = True
        '
        'frmCompareMultipleXLS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(646, 479)
        Me.Controls.Add(Me.chkCompareAllSheets)
        Me.Controls.Add(Me.cmdShowCpmparison)
        Me.Controls.Add(Me.cmdLog)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdStartCompare)
        Me.Controls.Add(Me.grdSheets)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCompareMultipleXLS"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Compare Excel"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.grdSheets, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelectExcelFile2 As System.Windows.Forms.Button
    Friend WithEvents lblExcel2 As System.Windows.Forms.Label
    Friend WithEvents lblExcelFile2 As System.Windows.Forms.Label
    Friend WithEvents btnSelectExcelFile1 As System.Windows.Forms.Button
    Friend WithEvents lblExcel1 As System.Windows.Forms.Label
    Friend WithEvents lblExcelFile1 As System.Windows.Forms.Label
    Friend WithEvents grdSheets As System.Windows.Forms.DataGridView
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdStartCompare As System.Windows.Forms.Button
    Friend WithEvents cmdShowCpmparison As System.Windows.Forms.Button
    Friend WithEvents cmdLog As System.Windows.Forms.Button
    Friend WithEvents chkCompareAllSheets As System.Windows.Forms.CheckBox
    Friend WithEvents colExcel1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colExcel2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents oToolTip As System.Windows.Forms.ToolTip
End Class
