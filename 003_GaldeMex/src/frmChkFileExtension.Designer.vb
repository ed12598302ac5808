<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChkFileExtension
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChkFileExtension))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Command_Yes = New System.Windows.Forms.Button
        Me.Command_No = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(48, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(298, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "NordaZa has found an older version of application file."
        '
        'Command_Yes
        '
        Me.Command_Yes.BackColor = System.Drawing.SystemColors.Control
        Me.Command_Yes.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command_Yes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command_Yes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command_Yes.Location = New System.Drawing.Point(119, 109)
        Me.Command_Yes.Name = "Command_Yes"
        Me.Command_Yes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command_Yes.Size = New System.Drawing.Size(65, 27)
        Me.Command_Yes.TabIndex = 6
        Me.Command_Yes.Text = "Yes"
        Me.Command_Yes.UseVisualStyleBackColor = False
        '
        'Command_No
        '
        Me.Command_No.BackColor = System.Drawing.SystemColors.Control
        Me.Command_No.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command_No.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Command_No.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command_No.Location = New System.Drawing.Point(226, 109)
        Me.Command_No.Name = "Command_No"
        Me.Command_No.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command_No.Size = New System.Drawing.Size(65, 27)
        Me.Command_No.TabIndex = 7
        Me.Command_No.Text = "No"
        Me.Command_No.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(48, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(322, 33)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "You can continue running this application in the installed version of Motion Solu" & _
            "tions by converting it to a project."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(48, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 13)
        Me.Label3.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(48, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(328, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Do you wish to convert the application into a compatible project file?"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(48, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(322, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Please install version 3.0 of NordaZa to run this application."
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.GaldeMex.My.Resources.Resources.noncritical
        Me.PictureBox1.Location = New System.Drawing.Point(12, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(30, 28)
        Me.PictureBox1.TabIndex = 12
        Me.PictureBox1.TabStop = False
        '
        'frmChkFileExtension
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(414, 148)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Command_No)
        Me.Controls.Add(Me.Command_Yes)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChkFileExtension"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MSZ file detected !"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Command_Yes As System.Windows.Forms.Button
    Public WithEvents Command_No As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
