<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDBUpdater
	Inherits System.Windows.Forms.Form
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
    Public WithEvents cmdBack As System.Windows.Forms.Button
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public WithEvents btNext As System.Windows.Forms.Button
    Public WithEvents btCancel As System.Windows.Forms.Button
    Public WithEvents btBrowse As System.Windows.Forms.Button
    Public WithEvents txtFile As System.Windows.Forms.TextBox
    Public WithEvents lblWelcome As System.Windows.Forms.Label
    Public WithEvents lblClickNext As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDBUpdater))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdBack = New System.Windows.Forms.Button
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.btNext = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.btBrowse = New System.Windows.Forms.Button
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.lblWelcome = New System.Windows.Forms.Label
        Me.lblClickNext = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Picture1 = New System.Windows.Forms.PictureBox
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdBack
        '
        Me.cmdBack.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBack.Enabled = False
        Me.cmdBack.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBack.Location = New System.Drawing.Point(261, 266)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBack.Size = New System.Drawing.Size(72, 25)
        Me.cmdBack.TabIndex = 6
        Me.cmdBack.Text = "< Back"
        Me.cmdBack.UseVisualStyleBackColor = False
        '
        'btNext
        '
        Me.btNext.BackColor = System.Drawing.SystemColors.Control
        Me.btNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.btNext.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btNext.Location = New System.Drawing.Point(350, 266)
        Me.btNext.Name = "btNext"
        Me.btNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btNext.Size = New System.Drawing.Size(72, 25)
        Me.btNext.TabIndex = 5
        Me.btNext.Text = "Next >"
        Me.btNext.UseVisualStyleBackColor = False
        '
        'btCancel
        '
        Me.btCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btCancel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btCancel.Location = New System.Drawing.Point(441, 266)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btCancel.Size = New System.Drawing.Size(72, 25)
        Me.btCancel.TabIndex = 4
        Me.btCancel.Text = "Cancel"
        Me.btCancel.UseVisualStyleBackColor = False
        '
        'btBrowse
        '
        Me.btBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.btBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.btBrowse.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btBrowse.Location = New System.Drawing.Point(424, 91)
        Me.btBrowse.Name = "btBrowse"
        Me.btBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btBrowse.Size = New System.Drawing.Size(89, 25)
        Me.btBrowse.TabIndex = 3
        Me.btBrowse.Text = "Browse"
        Me.btBrowse.UseVisualStyleBackColor = False
        '
        'txtFile
        '
        Me.txtFile.AcceptsReturn = True
        Me.txtFile.BackColor = System.Drawing.Color.White
        Me.txtFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFile.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFile.Location = New System.Drawing.Point(173, 91)
        Me.txtFile.MaxLength = 0
        Me.txtFile.Name = "txtFile"
        Me.txtFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFile.Size = New System.Drawing.Size(217, 22)
        Me.txtFile.TabIndex = 2
        '
        'lblWelcome
        '
        Me.lblWelcome.BackColor = System.Drawing.SystemColors.Control
        Me.lblWelcome.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWelcome.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWelcome.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWelcome.Location = New System.Drawing.Point(170, 24)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWelcome.Size = New System.Drawing.Size(353, 17)
        Me.lblWelcome.TabIndex = 8
        Me.lblWelcome.Text = "Welcome to NordaZa - System Sizing Update"
        '
        'lblClickNext
        '
        Me.lblClickNext.BackColor = System.Drawing.SystemColors.Control
        Me.lblClickNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblClickNext.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClickNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblClickNext.Location = New System.Drawing.Point(264, 227)
        Me.lblClickNext.Name = "lblClickNext"
        Me.lblClickNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblClickNext.Size = New System.Drawing.Size(241, 17)
        Me.lblClickNext.TabIndex = 7
        Me.lblClickNext.Text = "Click Next to update System Sizing"
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(24, 256)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(496, 1)
        Me.Line1.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(170, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(278, 14)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Specify NordaZa Export file (*.mse)"
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(24, 24)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(125, 206)
        Me.Picture1.TabIndex = 9
        Me.Picture1.TabStop = False
        '
        'frmDBUpdater
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(546, 307)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.btNext)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btBrowse)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.lblWelcome)
        Me.Controls.Add(Me.lblClickNext)
        Me.Controls.Add(Me.Line1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDBUpdater"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NordaZa Update"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox

#End Region
End Class
