<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmShowProgress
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
        Me.btnStop = New System.Windows.Forms.Button
        Me.lblMessage = New System.Windows.Forms.Label
        Me.lblMessageForRowsAndCols = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnStop
        '
        Me.btnStop.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnStop.Location = New System.Drawing.Point(248, 63)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(90, 25)
        Me.btnStop.TabIndex = 5
        Me.btnStop.Text = "Cancel"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMessage.Location = New System.Drawing.Point(0, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(586, 100)
        Me.lblMessage.TabIndex = 4
        Me.lblMessage.Text = "MESSAGE"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMessageForRowsAndCols
        '
        Me.lblMessageForRowsAndCols.AutoSize = True
        Me.lblMessageForRowsAndCols.Location = New System.Drawing.Point(26, 10)
        Me.lblMessageForRowsAndCols.Name = "lblMessageForRowsAndCols"
        Me.lblMessageForRowsAndCols.Size = New System.Drawing.Size(39, 13)
        Me.lblMessageForRowsAndCols.TabIndex = 6
        Me.lblMessageForRowsAndCols.Text = "Label1"
        '
        'frmShowProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(586, 100)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblMessageForRowsAndCols)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.lblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmShowProgress"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Comparing sheets"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Private WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblMessageForRowsAndCols As System.Windows.Forms.Label
End Class
