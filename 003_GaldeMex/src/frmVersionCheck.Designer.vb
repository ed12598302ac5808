<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmVersionCheck
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents Command_Yes As System.Windows.Forms.Button
	Public WithEvents Command_No As System.Windows.Forms.Button
	Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents CheckBox As System.Windows.Forms.CheckBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVersionCheck))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.Command_Yes = New System.Windows.Forms.Button
    Me.Command_No = New System.Windows.Forms.Button
    Me.Picture1 = New System.Windows.Forms.PictureBox
    Me.CheckBox = New System.Windows.Forms.CheckBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Command_Yes
    '
    Me.Command_Yes.BackColor = System.Drawing.SystemColors.Control
    Me.Command_Yes.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command_Yes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Command_Yes.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command_Yes.Location = New System.Drawing.Point(210, 114)
    Me.Command_Yes.Name = "Command_Yes"
    Me.Command_Yes.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command_Yes.Size = New System.Drawing.Size(65, 27)
    Me.Command_Yes.TabIndex = 5
    Me.Command_Yes.Text = "Yes"
    Me.Command_Yes.UseVisualStyleBackColor = False
    '
    'Command_No
    '
    Me.Command_No.BackColor = System.Drawing.SystemColors.Control
    Me.Command_No.Cursor = System.Windows.Forms.Cursors.Default
    Me.Command_No.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Command_No.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Command_No.Location = New System.Drawing.Point(280, 114)
    Me.Command_No.Name = "Command_No"
    Me.Command_No.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Command_No.Size = New System.Drawing.Size(65, 27)
    Me.Command_No.TabIndex = 4
    Me.Command_No.Text = "No"
    Me.Command_No.UseVisualStyleBackColor = False
    '
    'Picture1
    '
    Me.Picture1.BackColor = System.Drawing.SystemColors.Control
    Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
    Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
    Me.Picture1.Location = New System.Drawing.Point(8, 8)
    Me.Picture1.Name = "Picture1"
    Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Picture1.Size = New System.Drawing.Size(16, 16)
    Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
    Me.Picture1.TabIndex = 3
    Me.Picture1.TabStop = False
    '
    'CheckBox
    '
    Me.CheckBox.BackColor = System.Drawing.SystemColors.Control
    Me.CheckBox.Cursor = System.Windows.Forms.Cursors.Default
    Me.CheckBox.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.CheckBox.ForeColor = System.Drawing.SystemColors.ControlText
    Me.CheckBox.Location = New System.Drawing.Point(48, 80)
    Me.CheckBox.Name = "CheckBox"
    Me.CheckBox.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.CheckBox.Size = New System.Drawing.Size(361, 25)
    Me.CheckBox.TabIndex = 0
    Me.CheckBox.Text = "Do not show this message box again."
    Me.CheckBox.UseVisualStyleBackColor = False
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.BackColor = System.Drawing.SystemColors.Control
    Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1.Location = New System.Drawing.Point(48, 8)
    Me.Label1.Name = "Label1"
    Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label1.Size = New System.Drawing.Size(39, 14)
    Me.Label1.TabIndex = 2
    Me.Label1.Text = "Label1"
    '
    'Label2
    '
    Me.Label2.BackColor = System.Drawing.SystemColors.Control
    Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label2.Location = New System.Drawing.Point(24, 80)
    Me.Label2.Name = "Label2"
    Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label2.Size = New System.Drawing.Size(465, 1)
    Me.Label2.TabIndex = 1
    Me.Label2.Text = " Do you want to continue?"
    '
    'frmVersionCheck
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(534, 158)
    Me.ControlBox = False
    Me.Controls.Add(Me.Command_Yes)
    Me.Controls.Add(Me.Command_No)
    Me.Controls.Add(Me.Picture1)
    Me.Controls.Add(Me.CheckBox)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.Label2)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(3, 29)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmVersionCheck"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Fabrikam Database version mismatch!"
    CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
#End Region 
End Class
