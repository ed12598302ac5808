<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class MDIParent_Renamed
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
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public WithEvents imgListToolBar As System.Windows.Forms.ImageList
	Public WithEvents mnuFileList As Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuHelp As Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuFileNew As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuSeparate As System.Windows.Forms.ToolStripSeparator
	Public WithEvents mnuFileSave As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuFileSaveAs As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuFileSeparate2 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents mnuFilePrint As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuSeparator10 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents mnuSeparator2 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuInertiaCalc As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuUtilities As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuHelpIndex As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuSep1 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuHelp_1 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Public WithEvents toolNew As System.Windows.Forms.ToolStripButton
	Public WithEvents toolSave As System.Windows.Forms.ToolStripButton
	Public WithEvents toolPrint As System.Windows.Forms.ToolStripButton
	Public WithEvents toolHelp As System.Windows.Forms.ToolStripButton
	Public WithEvents toolOpen As System.Windows.Forms.ToolStripButton
    Public WithEvents Toolbar1 As System.Windows.Forms.ToolStrip
    Public WithEvents _mnuFileList_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuFileList_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _mnuFileList_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ftyfutf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUpdateDb As System.Windows.Forms.ToolStripMenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIParent_Renamed))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
		Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
		Me.imgListToolBar = New System.Windows.Forms.ImageList(Me.components)
		Me.mnuFileList = New Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._mnuFileList_2 = New System.Windows.Forms.ToolStripMenuItem
        Me._mnuFileList_1 = New System.Windows.Forms.ToolStripMenuItem
        Me._mnuFileList_0 = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuHelp = New Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._mnuHelp_1 = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuHelpIndex = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuSep1 = New System.Windows.Forms.ToolStripSeparator
		Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip
		Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuSeparate = New System.Windows.Forms.ToolStripSeparator
		Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuFileSaveAs = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuFileSeparate2 = New System.Windows.Forms.ToolStripSeparator
		Me.mnuFilePrint = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuSeparator10 = New System.Windows.Forms.ToolStripSeparator
		Me.mnuSeparator2 = New System.Windows.Forms.ToolStripSeparator
		Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuUtilities = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuUpdateDb = New System.Windows.Forms.ToolStripMenuItem
		Me.mnuInertiaCalc = New System.Windows.Forms.ToolStripMenuItem
		Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
		Me.toolNew = New System.Windows.Forms.ToolStripButton
		Me.toolSave = New System.Windows.Forms.ToolStripButton
		Me.toolPrint = New System.Windows.Forms.ToolStripButton
		Me.toolHelp = New System.Windows.Forms.ToolStripButton
		Me.toolOpen = New System.Windows.Forms.ToolStripButton
		Me.Toolbar1 = New System.Windows.Forms.ToolStrip
		CType(Me.mnuFileList, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuHelp, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.MainMenu1.SuspendLayout()
		Me.Toolbar1.SuspendLayout()
		Me.SuspendLayout()
		'
		'imgListToolBar
		'
		Me.imgListToolBar.ImageStream = CType(resources.GetObject("imgListToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.imgListToolBar.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.imgListToolBar.Images.SetKeyName(0, "")
		Me.imgListToolBar.Images.SetKeyName(1, "")
		Me.imgListToolBar.Images.SetKeyName(2, "")
		Me.imgListToolBar.Images.SetKeyName(3, "")
		Me.imgListToolBar.Images.SetKeyName(4, "")
		'
		'_mnuFileList_2
		'
		Me.mnuFileList.SetIndex(Me._mnuFileList_2, CType(2, Short))
		Me._mnuFileList_2.Name = "_mnuFileList_2"
        Me._mnuFileList_2.Size = New System.Drawing.Size(151, 22)
		'
		'_mnuFileList_1
		'
		Me.mnuFileList.SetIndex(Me._mnuFileList_1, CType(1, Short))
		Me._mnuFileList_1.Name = "_mnuFileList_1"
        Me._mnuFileList_1.Size = New System.Drawing.Size(151, 22)
		'
		'_mnuFileList_0
		'
		Me._mnuFileList_0.AutoToolTip = True
		Me.mnuFileList.SetIndex(Me._mnuFileList_0, CType(0, Short))
		Me._mnuFileList_0.Name = "_mnuFileList_0"
        Me._mnuFileList_0.Size = New System.Drawing.Size(151, 22)
		'
		'_mnuHelp_1
		'
		Me._mnuHelp_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpIndex, Me.mnuSep1, Me.mnuHelpAbout})
		Me.mnuHelp.SetIndex(Me._mnuHelp_1, CType(4, Short))
		Me._mnuHelp_1.MergeAction = System.Windows.Forms.MergeAction.Remove
		Me._mnuHelp_1.Name = "_mnuHelp_1"
        Me._mnuHelp_1.Size = New System.Drawing.Size(40, 20)
		Me._mnuHelp_1.Text = "&Help"
		'
		'mnuHelpIndex
		'
		Me.mnuHelpIndex.Name = "mnuHelpIndex"
        Me.mnuHelpIndex.Size = New System.Drawing.Size(153, 22)
		Me.mnuHelpIndex.Text = "Index..."
		'
		'mnuSep1
		'
		Me.mnuSep1.Name = "mnuSep1"
        Me.mnuSep1.Size = New System.Drawing.Size(150, 6)
		'
		'mnuHelpAbout
		'
		Me.mnuHelpAbout.Name = "mnuHelpAbout"
		Me.mnuHelpAbout.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuHelpAbout.Size = New System.Drawing.Size(153, 22)
		Me.mnuHelpAbout.Text = "&About"
		'
		'MainMenu1
		'
		Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuUtilities, Me._mnuHelp_1})
		Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
		Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(529, 24)
		Me.MainMenu1.TabIndex = 1
		'
		'mnuFile
		'
		Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.mnuFileOpen, Me.mnuSeparate, Me.mnuFileSave, Me.mnuFileSaveAs, Me.mnuFileSeparate2, Me.mnuFilePrint, Me.mnuSeparator10, Me._mnuFileList_0, Me._mnuFileList_1, Me._mnuFileList_2, Me.mnuSeparator2, Me.mnuFileExit})
		Me.mnuFile.MergeAction = System.Windows.Forms.MergeAction.Remove
		Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 20)
		Me.mnuFile.Text = "&File"
		'
		'mnuFileNew
		'
		Me.mnuFileNew.Name = "mnuFileNew"
		Me.mnuFileNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuFileNew.Size = New System.Drawing.Size(151, 22)
		Me.mnuFileNew.Text = "&New"
		'
		'mnuFileOpen
		'
		Me.mnuFileOpen.Name = "mnuFileOpen"
		Me.mnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileOpen.Size = New System.Drawing.Size(151, 22)
		Me.mnuFileOpen.Text = "&Open"
		'
		'mnuSeparate
		'
		Me.mnuSeparate.Name = "mnuSeparate"
        Me.mnuSeparate.Size = New System.Drawing.Size(148, 6)
		'
		'mnuFileSave
		'
		Me.mnuFileSave.Name = "mnuFileSave"
		Me.mnuFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFileSave.Size = New System.Drawing.Size(151, 22)
		Me.mnuFileSave.Text = "&Save"
		'
		'mnuFileSaveAs
		'
		Me.mnuFileSaveAs.Name = "mnuFileSaveAs"
        Me.mnuFileSaveAs.Size = New System.Drawing.Size(151, 22)
		Me.mnuFileSaveAs.Text = "Save &As"
		'
		'mnuFileSeparate2
		'
		Me.mnuFileSeparate2.Name = "mnuFileSeparate2"
        Me.mnuFileSeparate2.Size = New System.Drawing.Size(148, 6)
		'
		'mnuFilePrint
		'
		Me.mnuFilePrint.Enabled = False
		Me.mnuFilePrint.Name = "mnuFilePrint"
		Me.mnuFilePrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuFilePrint.Size = New System.Drawing.Size(151, 22)
		Me.mnuFilePrint.Text = "&Print"
		'
		'mnuSeparator10
		'
		Me.mnuSeparator10.Name = "mnuSeparator10"
        Me.mnuSeparator10.Size = New System.Drawing.Size(148, 6)
		'
		'mnuSeparator2
		'
		Me.mnuSeparator2.Name = "mnuSeparator2"
        Me.mnuSeparator2.Size = New System.Drawing.Size(148, 6)
		'
		'mnuFileExit
		'
		Me.mnuFileExit.Name = "mnuFileExit"
		Me.mnuFileExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnuFileExit.Size = New System.Drawing.Size(151, 22)
		Me.mnuFileExit.Text = "E&xit"
		'
		'mnuUtilities
		'
		Me.mnuUtilities.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUpdateDb, Me.mnuInertiaCalc})
		Me.mnuUtilities.MergeAction = System.Windows.Forms.MergeAction.Remove
		Me.mnuUtilities.Name = "mnuUtilities"
        Me.mnuUtilities.Size = New System.Drawing.Size(53, 20)
		Me.mnuUtilities.Text = "&Utilities"
		'
		'mnuUpdateDb
		'
		Me.mnuUpdateDb.Name = "mnuUpdateDb"
        Me.mnuUpdateDb.Size = New System.Drawing.Size(204, 22)
		Me.mnuUpdateDb.Text = "Update Database"
		'
		'mnuInertiaCalc
		'
		Me.mnuInertiaCalc.Name = "mnuInertiaCalc"
		Me.mnuInertiaCalc.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.mnuInertiaCalc.Size = New System.Drawing.Size(204, 22)
		Me.mnuInertiaCalc.Text = "&Inertia Calculator"
		'
		'toolNew
		'
		Me.toolNew.AutoSize = False
		Me.toolNew.ImageIndex = 0
		Me.toolNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.toolNew.Name = "toolNew"
        Me.toolNew.Size = New System.Drawing.Size(24, 22)
		Me.toolNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.toolNew.ToolTipText = "New"
		'
		'toolSave
		'
		Me.toolSave.AutoSize = False
		Me.toolSave.ImageIndex = 2
		Me.toolSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.toolSave.Name = "toolSave"
        Me.toolSave.Size = New System.Drawing.Size(24, 22)
		Me.toolSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.toolSave.ToolTipText = "Save"
		'
		'toolPrint
		'
		Me.toolPrint.AutoSize = False
		Me.toolPrint.ImageIndex = 3
		Me.toolPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.toolPrint.Name = "toolPrint"
        Me.toolPrint.Size = New System.Drawing.Size(24, 22)
		Me.toolPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.toolPrint.ToolTipText = "Print"
		'
		'toolHelp
		'
		Me.toolHelp.AutoSize = False
		Me.toolHelp.ImageIndex = 4
		Me.toolHelp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.toolHelp.Name = "toolHelp"
        Me.toolHelp.Size = New System.Drawing.Size(24, 22)
		Me.toolHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.toolHelp.ToolTipText = "Help"
		'
		'toolOpen
		'
		Me.toolOpen.AutoSize = False
		Me.toolOpen.ImageIndex = 1
		Me.toolOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
		Me.toolOpen.Name = "toolOpen"
        Me.toolOpen.Size = New System.Drawing.Size(24, 22)
		Me.toolOpen.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
		Me.toolOpen.ToolTipText = "Open"
		'
		'Toolbar1
		'
		Me.Toolbar1.ImageList = Me.imgListToolBar
		Me.Toolbar1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolNew, Me.toolOpen, Me.toolSave, Me.toolPrint, Me.toolHelp})
		Me.Toolbar1.Location = New System.Drawing.Point(0, 24)
		Me.Toolbar1.Name = "Toolbar1"
        Me.Toolbar1.Size = New System.Drawing.Size(529, 25)
		Me.Toolbar1.TabIndex = 0
		'
		'MDIParent_Renamed
		'
		Me.AutoSize = True
		Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(529, 377)
		Me.Controls.Add(Me.Toolbar1)
		Me.Controls.Add(Me.MainMenu1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.IsMdiContainer = True
		Me.Location = New System.Drawing.Point(221, 221)
		Me.MainMenuStrip = Me.MainMenu1
		Me.Name = "MDIParent_Renamed"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text = "NordaZa Version 4.0"
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		CType(Me.mnuFileList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mnuHelp, System.ComponentModel.ISupportInitialize).EndInit()
		Me.MainMenu1.ResumeLayout(False)
		Me.MainMenu1.PerformLayout()
		Me.Toolbar1.ResumeLayout(False)
		Me.Toolbar1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class
