<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLookup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grdLookup = New System.Windows.Forms.DataGridView()
        Me.cboLookup = New System.Windows.Forms.ComboBox()
        Me.tlsLookup = New System.Windows.Forms.ToolStrip()
        Me.tlsBtnFirst = New System.Windows.Forms.ToolStripButton()
        Me.tlsBtnPrevious = New System.Windows.Forms.ToolStripButton()
        Me.tlsBtnNext = New System.Windows.Forms.ToolStripButton()
        Me.tlsBtnLast = New System.Windows.Forms.ToolStripButton()
        Me.tlsSepSearch = New System.Windows.Forms.ToolStripSeparator()
        Me.tlsTxtSearch = New System.Windows.Forms.ToolStripTextBox()
        Me.tlsBtnFind = New System.Windows.Forms.ToolStripButton()
        Me.tlsBtnFindNext = New System.Windows.Forms.ToolStripButton()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        CType(Me.grdLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlsLookup.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdLookup
        '
        Me.grdLookup.AllowUserToAddRows = False
        Me.grdLookup.AllowUserToDeleteRows = False
        Me.grdLookup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdLookup.Location = New System.Drawing.Point(0, 46)
        Me.grdLookup.Name = "grdLookup"
        Me.grdLookup.ReadOnly = True
        Me.grdLookup.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdLookup.Size = New System.Drawing.Size(484, 279)
        Me.grdLookup.TabIndex = 2
        '
        'cboLookup
        '
        Me.cboLookup.Dock = System.Windows.Forms.DockStyle.Top
        Me.cboLookup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLookup.Location = New System.Drawing.Point(0, 25)
        Me.cboLookup.Name = "cboLookup"
        Me.cboLookup.Size = New System.Drawing.Size(484, 21)
        Me.cboLookup.TabIndex = 1
        Me.cboLookup.Visible = False
        '
        'tlsLookup
        '
        Me.tlsLookup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlsBtnFirst, Me.tlsBtnPrevious, Me.tlsBtnNext, Me.tlsBtnLast, Me.tlsSepSearch, Me.tlsTxtSearch, Me.tlsBtnFind, Me.tlsBtnFindNext})
        Me.tlsLookup.Location = New System.Drawing.Point(0, 0)
        Me.tlsLookup.Name = "tlsLookup"
        Me.tlsLookup.Size = New System.Drawing.Size(484, 25)
        Me.tlsLookup.TabIndex = 0
        '
        'tlsBtnFirst
        '
        Me.tlsBtnFirst.Name = "tlsBtnFirst"
        Me.tlsBtnFirst.Text = "|<"
        '
        'tlsBtnPrevious
        '
        Me.tlsBtnPrevious.Name = "tlsBtnPrevious"
        Me.tlsBtnPrevious.Text = "<"
        '
        'tlsBtnNext
        '
        Me.tlsBtnNext.Name = "tlsBtnNext"
        Me.tlsBtnNext.Text = ">"
        '
        'tlsBtnLast
        '
        Me.tlsBtnLast.Name = "tlsBtnLast"
        Me.tlsBtnLast.Text = ">|"
        '
        'tlsSepSearch
        '
        Me.tlsSepSearch.Name = "tlsSepSearch"
        '
        'tlsTxtSearch
        '
        Me.tlsTxtSearch.Name = "tlsTxtSearch"
        Me.tlsTxtSearch.Size = New System.Drawing.Size(150, 25)
        Me.tlsTxtSearch.TextBox.MinimumSize = New System.Drawing.Size(150, 0)
        '
        'tlsBtnFind
        '
        Me.tlsBtnFind.Name = "tlsBtnFind"
        Me.tlsBtnFind.Text = "Find"
        '
        'tlsBtnFindNext
        '
        Me.tlsBtnFindNext.Enabled = False
        Me.tlsBtnFindNext.Name = "tlsBtnFindNext"
        Me.tlsBtnFindNext.Text = "Find Next"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnClose)
        Me.pnlButtons.Controls.Add(Me.btnExport)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 325)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(484, 36)
        Me.pnlButtons.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(316, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(397, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(397, 6)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "C&lose"
        Me.btnClose.UseVisualStyleBackColor = True
        Me.btnClose.Visible = False
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(316, 6)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 25)
        Me.btnExport.TabIndex = 3
        Me.btnExport.Text = "&Excel"
        Me.btnExport.UseVisualStyleBackColor = True
        Me.btnExport.Visible = False
        '
        'frmLookup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(484, 361)
        Me.Controls.Add(Me.grdLookup)
        Me.Controls.Add(Me.cboLookup)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.tlsLookup)
        Me.MinimizeBox = False
        Me.Name = "frmLookup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Lookup"
        CType(Me.grdLookup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlsLookup.ResumeLayout(False)
        Me.tlsLookup.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grdLookup As System.Windows.Forms.DataGridView
    Friend WithEvents cboLookup As System.Windows.Forms.ComboBox
    Friend WithEvents tlsLookup As System.Windows.Forms.ToolStrip
    Friend WithEvents tlsBtnFirst As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlsBtnPrevious As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlsBtnNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlsBtnLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlsSepSearch As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsTxtSearch As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tlsBtnFind As System.Windows.Forms.ToolStripButton
    Friend WithEvents tlsBtnFindNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
End Class
