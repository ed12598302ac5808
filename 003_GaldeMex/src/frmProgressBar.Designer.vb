Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgressBar
	Inherits System.Windows.Forms.Form
	
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdOpenFolder As System.Windows.Forms.Button
	Public WithEvents cmdOpen As System.Windows.Forms.Button
	Public WithEvents PBar As System.Windows.Forms.ProgressBar
	Public WithEvents lblExportStatus As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents lblDocumentName As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblExportLocation As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProgressBar))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdOpenFolder = New System.Windows.Forms.Button
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.PBar = New System.Windows.Forms.ProgressBar
        Me.lblExportStatus = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblDocumentName = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblExportLocation = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.Enabled = False
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(227, 112)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(67, 23)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdOpenFolder
        '
        Me.cmdOpenFolder.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpenFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpenFolder.Enabled = False
        Me.cmdOpenFolder.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpenFolder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpenFolder.Location = New System.Drawing.Point(142, 112)
        Me.cmdOpenFolder.Name = "cmdOpenFolder"
        Me.cmdOpenFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpenFolder.Size = New System.Drawing.Size(79, 23)
        Me.cmdOpenFolder.TabIndex = 1
        Me.cmdOpenFolder.Text = "Open Folder"
        Me.cmdOpenFolder.UseVisualStyleBackColor = False
        '
        'cmdOpen
        '
        Me.cmdOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpen.Enabled = False
        Me.cmdOpen.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpen.Location = New System.Drawing.Point(71, 112)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpen.Size = New System.Drawing.Size(65, 23)
        Me.cmdOpen.TabIndex = 0
        Me.cmdOpen.Text = "Open"
        Me.cmdOpen.UseVisualStyleBackColor = False
        '
        'PBar
        '
        Me.PBar.Location = New System.Drawing.Point(12, 51)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(322, 17)
        Me.PBar.TabIndex = 6
        '
        'lblExportStatus
        '
        Me.lblExportStatus.AutoSize = True
        Me.lblExportStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblExportStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExportStatus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExportStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExportStatus.Location = New System.Drawing.Point(8, 8)
        Me.lblExportStatus.Name = "lblExportStatus"
        Me.lblExportStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExportStatus.Size = New System.Drawing.Size(0, 14)
        Me.lblExportStatus.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(3, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(85, 14)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Export Location:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(13, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(58, 14)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Document:"
        '
        'lblDocumentName
        '
        Me.lblDocumentName.AutoSize = True
        Me.lblDocumentName.BackColor = System.Drawing.Color.Transparent
        Me.lblDocumentName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDocumentName.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDocumentName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDocumentName.Location = New System.Drawing.Point(68, 34)
        Me.lblDocumentName.Name = "lblDocumentName"
        Me.lblDocumentName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDocumentName.Size = New System.Drawing.Size(0, 14)
        Me.lblDocumentName.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(314, 86)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(0, 14)
        Me.Label1.TabIndex = 4
        '
        'lblExportLocation
        '
        Me.lblExportLocation.AutoEllipsis = True
        Me.lblExportLocation.BackColor = System.Drawing.Color.Transparent
        Me.lblExportLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExportLocation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExportLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExportLocation.Location = New System.Drawing.Point(91, 86)
        Me.lblExportLocation.Margin = New System.Windows.Forms.Padding(0)
        Me.lblExportLocation.Name = "lblExportLocation"
        Me.lblExportLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExportLocation.Size = New System.Drawing.Size(260, 14)
        Me.lblExportLocation.TabIndex = 3
        '
        'frmProgressBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(346, 142)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdOpenFolder)
        Me.Controls.Add(Me.cmdOpen)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.lblExportStatus)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblDocumentName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblExportLocation)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProgressBar"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export to Word"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
