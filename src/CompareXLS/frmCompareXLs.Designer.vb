<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompareXLs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompareXLs))
        Me.btnSelectExcelFile1 = New System.Windows.Forms.Button
        Me.lblExcel1 = New System.Windows.Forms.Label
        Me.lblExcelFile1 = New System.Windows.Forms.Label
        Me.btnSelectExcelFile2 = New System.Windows.Forms.Button
        Me.lblExcel2 = New System.Windows.Forms.Label
        Me.lblExcelFile2 = New System.Windows.Forms.Label
        Me.btnViewLogFile = New System.Windows.Forms.Button
        Me.btnCose = New System.Windows.Forms.Button
        Me.btnStartCompare = New System.Windows.Forms.Button
        Me.grpSheets = New System.Windows.Forms.GroupBox
        Me.chkSheets = New System.Windows.Forms.CheckedListBox
        Me.optSelectedSheets = New System.Windows.Forms.RadioButton
        Me.optAllSheets = New System.Windows.Forms.RadioButton
        Me.grpSheets.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSelectExcelFile1
        '
        Me.btnSelectExcelFile1.Image = CType(resources.GetObject("btnSelectExcelFile1.Image"), System.Drawing.Image)
        Me.btnSelectExcelFile1.Location = New System.Drawing.Point(608, 26)
        Me.btnSelectExcelFile1.Name = "btnSelectExcelFile1"
        Me.btnSelectExcelFile1.Size = New System.Drawing.Size(35, 28)
        Me.btnSelectExcelFile1.TabIndex = 5
        Me.btnSelectExcelFile1.UseVisualStyleBackColor = True
        '
        'lblExcel1
        '
        Me.lblExcel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExcel1.Location = New System.Drawing.Point(146, 26)
        Me.lblExcel1.Name = "lblExcel1"
        Me.lblExcel1.Size = New System.Drawing.Size(447, 46)
        Me.lblExcel1.TabIndex = 4
        '
        'lblExcelFile1
        '
        Me.lblExcelFile1.AutoSize = True
        Me.lblExcelFile1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExcelFile1.Location = New System.Drawing.Point(8, 26)
        Me.lblExcelFile1.Name = "lblExcelFile1"
        Me.lblExcelFile1.Size = New System.Drawing.Size(106, 13)
        Me.lblExcelFile1.TabIndex = 3
        Me.lblExcelFile1.Text = "Select First Excel"
        '
        'btnSelectExcelFile2
        '
        Me.btnSelectExcelFile2.Image = CType(resources.GetObject("btnSelectExcelFile2.Image"), System.Drawing.Image)
        Me.btnSelectExcelFile2.Location = New System.Drawing.Point(608, 92)
        Me.btnSelectExcelFile2.Name = "btnSelectExcelFile2"
        Me.btnSelectExcelFile2.Size = New System.Drawing.Size(35, 28)
        Me.btnSelectExcelFile2.TabIndex = 8
        Me.btnSelectExcelFile2.UseVisualStyleBackColor = True
        '
        'lblExcel2
        '
        Me.lblExcel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExcel2.Location = New System.Drawing.Point(146, 92)
        Me.lblExcel2.Name = "lblExcel2"
        Me.lblExcel2.Size = New System.Drawing.Size(447, 46)
        Me.lblExcel2.TabIndex = 7
        '
        'lblExcelFile2
        '
        Me.lblExcelFile2.AutoSize = True
        Me.lblExcelFile2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExcelFile2.Location = New System.Drawing.Point(8, 93)
        Me.lblExcelFile2.Name = "lblExcelFile2"
        Me.lblExcelFile2.Size = New System.Drawing.Size(129, 13)
        Me.lblExcelFile2.TabIndex = 6
        Me.lblExcelFile2.Text = "Select Second  Excel"
        '
        'btnViewLogFile
        '
        Me.btnViewLogFile.Image = CType(resources.GetObject("btnViewLogFile.Image"), System.Drawing.Image)
        Me.btnViewLogFile.Location = New System.Drawing.Point(503, 351)
        Me.btnViewLogFile.Name = "btnViewLogFile"
        Me.btnViewLogFile.Size = New System.Drawing.Size(42, 42)
        Me.btnViewLogFile.TabIndex = 9
        Me.btnViewLogFile.UseVisualStyleBackColor = True
        '
        'btnCose
        '
        Me.btnCose.Image = CType(resources.GetObject("btnCose.Image"), System.Drawing.Image)
        Me.btnCose.Location = New System.Drawing.Point(599, 351)
        Me.btnCose.Name = "btnCose"
        Me.btnCose.Size = New System.Drawing.Size(42, 42)
        Me.btnCose.TabIndex = 11
        Me.btnCose.UseVisualStyleBackColor = True
        '
        'btnStartCompare
        '
        Me.btnStartCompare.Image = CType(resources.GetObject("btnStartCompare.Image"), System.Drawing.Image)
        Me.btnStartCompare.Location = New System.Drawing.Point(551, 346)
        Me.btnStartCompare.Name = "btnStartCompare"
        Me.btnStartCompare.Size = New System.Drawing.Size(42, 42)
        Me.btnStartCompare.TabIndex = 10
        Me.btnStartCompare.UseVisualStyleBackColor = True
        '
        'grpSheets
        '
        Me.grpSheets.Controls.Add(Me.chkSheets)
        Me.grpSheets.Controls.Add(Me.optSelectedSheets)
        Me.grpSheets.Controls.Add(Me.optAllSheets)
        Me.grpSheets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSheets.Location = New System.Drawing.Point(146, 155)
        Me.grpSheets.Name = "grpSheets"
        Me.grpSheets.Size = New System.Drawing.Size(447, 190)
        Me.grpSheets.TabIndex = 12
        Me.grpSheets.TabStop = False
        '
        'chkSheets
        '
        Me.chkSheets.CheckOnClick = True
        Me.chkSheets.Enabled = False
        Me.chkSheets.FormattingEnabled = True
        Me.chkSheets.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"})
        Me.chkSheets.Location = New System.Drawing.Point(205, 19)
        Me.chkSheets.Name = "chkSheets"
        Me.chkSheets.Size = New System.Drawing.Size(97, 154)
        Me.chkSheets.TabIndex = 2
        '
        'optSelectedSheets
        '
        Me.optSelectedSheets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSelectedSheets.Location = New System.Drawing.Point(14, 73)
        Me.optSelectedSheets.Name = "optSelectedSheets"
        Me.optSelectedSheets.Size = New System.Drawing.Size(172, 24)
        Me.optSelectedSheets.TabIndex = 1
        Me.optSelectedSheets.Text = "Selected Sheet Numbers"
        Me.optSelectedSheets.UseVisualStyleBackColor = True
        '
        'optAllSheets
        '
        Me.optAllSheets.Checked = True
        Me.optAllSheets.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllSheets.Location = New System.Drawing.Point(14, 19)
        Me.optAllSheets.Name = "optAllSheets"
        Me.optAllSheets.Size = New System.Drawing.Size(95, 24)
        Me.optAllSheets.TabIndex = 0
        Me.optAllSheets.TabStop = True
        Me.optAllSheets.Text = "All Sheets"
        Me.optAllSheets.UseVisualStyleBackColor = True
        '
        'frmCompareXLs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(655, 400)
        Me.Controls.Add(Me.grpSheets)
        Me.Controls.Add(Me.btnViewLogFile)
        Me.Controls.Add(Me.btnCose)
        Me.Controls.Add(Me.btnStartCompare)
        Me.Controls.Add(Me.btnSelectExcelFile2)
        Me.Controls.Add(Me.lblExcel2)
        Me.Controls.Add(Me.lblExcelFile2)
        Me.Controls.Add(Me.btnSelectExcelFile1)
        Me.Controls.Add(Me.lblExcel1)
        Me.Controls.Add(Me.lblExcelFile1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCompareXLs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Compare XLS"
        Me.grpSheets.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSelectExcelFile1 As System.Windows.Forms.Button
    Friend WithEvents lblExcel1 As System.Windows.Forms.Label
    Friend WithEvents lblExcelFile1 As System.Windows.Forms.Label
    Friend WithEvents btnSelectExcelFile2 As System.Windows.Forms.Button
    Friend WithEvents lblExcel2 As System.Windows.Forms.Label
    Friend WithEvents lblExcelFile2 As System.Windows.Forms.Label
    Friend WithEvents btnViewLogFile As System.Windows.Forms.Button
    Friend WithEvents btnCose As System.Windows.Forms.Button
    Friend WithEvents btnStartCompare As System.Windows.Forms.Button
    Friend WithEvents grpSheets As System.Windows.Forms.GroupBox
    Friend WithEvents optSelectedSheets As System.Windows.Forms.RadioButton
    Friend WithEvents optAllSheets As System.Windows.Forms.RadioButton
    Friend WithEvents chkSheets As System.Windows.Forms.CheckedListBox

End Class
