Partial Class frmMain
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
    Me.MainMenu1 = New System.Windows.Forms.MainMenu
    Me.MenuItem1 = New System.Windows.Forms.MenuItem
    Me.mnuOpen = New System.Windows.Forms.MenuItem
    Me.mnuSave = New System.Windows.Forms.MenuItem
    Me.mnuSaveX = New System.Windows.Forms.MenuItem
    Me.MenuItem4 = New System.Windows.Forms.MenuItem
    Me.mnuExit = New System.Windows.Forms.MenuItem
    Me.MenuItem2 = New System.Windows.Forms.MenuItem
    Me.mnuLoadTrace = New System.Windows.Forms.MenuItem
    Me.MenuItem3 = New System.Windows.Forms.MenuItem
    Me.MenuItem7 = New System.Windows.Forms.MenuItem
    Me.mnuPlaySel = New System.Windows.Forms.MenuItem
    Me.mnuPlayUns = New System.Windows.Forms.MenuItem
    Me.MenuItem8 = New System.Windows.Forms.MenuItem
    Me.mnuTestSeg = New System.Windows.Forms.MenuItem
    Me.MenuItem5 = New System.Windows.Forms.MenuItem
    Me.mnuAbout = New System.Windows.Forms.MenuItem
    Me.mnuHelp = New System.Windows.Forms.MenuItem
    Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog
    Me.statBar = New System.Windows.Forms.StatusBar
    Me.statMain = New System.Windows.Forms.StatusBarPanel
    Me.statPos = New System.Windows.Forms.StatusBarPanel
    Me.statDur = New System.Windows.Forms.StatusBarPanel
    Me.statStrt = New System.Windows.Forms.StatusBarPanel
    Me.statEnd = New System.Windows.Forms.StatusBarPanel
    Me.Debugs = New System.Windows.Forms.StatusBarPanel
    Me.dlgSaveFile = New System.Windows.Forms.SaveFileDialog
    Me.mainTabs = New System.Windows.Forms.TabControl
    Me.tabPlayer = New System.Windows.Forms.TabPage
    Me.mPlayer = New AxWMPLib.AxWindowsMediaPlayer
    Me.MPcontrols = New Editor.ucMPcontrols
    Me.tabTrace = New System.Windows.Forms.TabPage
    Me.rtfTrace = New System.Windows.Forms.RichTextBox
    Me.tabJoin = New System.Windows.Forms.TabPage
    Me.chkAuto = New System.Windows.Forms.CheckBox
    Me.lvFiles = New System.Windows.Forms.ListView
    Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
    Me.ToolBar1 = New System.Windows.Forms.ToolBar
    Me.cSort = New System.Windows.Forms.ToolBarButton
    Me.cRemove = New System.Windows.Forms.ToolBarButton
    Me.cClear = New System.Windows.Forms.ToolBarButton
    Me.cJoin = New System.Windows.Forms.ToolBarButton
    Me.cOpen = New System.Windows.Forms.ToolBarButton
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.panSegments = New System.Windows.Forms.Panel
    Me.lvPositions = New System.Windows.Forms.ListView
    Me.colStart = New System.Windows.Forms.ColumnHeader
    Me.colEnd = New System.Windows.Forms.ColumnHeader
    Me.SegMenu = New System.Windows.Forms.ContextMenu
    Me.mnuDelete = New System.Windows.Forms.MenuItem
    Me.mnuCopy = New System.Windows.Forms.MenuItem
    Me.mnuPaste = New System.Windows.Forms.MenuItem
    Me.Splitter1 = New System.Windows.Forms.Splitter
    Me.Timer = New System.Windows.Forms.Timer(Me.components)
    Me.Helper = New System.Windows.Forms.HelpProvider
    Me.FineTuner = New Editor.DoubleSlider
    CType(Me.statMain, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.statPos, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.statDur, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.statStrt, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.statEnd, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Debugs, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.mainTabs.SuspendLayout()
    Me.tabPlayer.SuspendLayout()
    CType(Me.mPlayer, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.tabTrace.SuspendLayout()
    Me.tabJoin.SuspendLayout()
    Me.panSegments.SuspendLayout()
    Me.SuspendLayout()
    '
    'MainMenu1
    '
    Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem7, Me.MenuItem5})
    '
    'MenuItem1
    '
    Me.MenuItem1.Index = 0
    Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpen, Me.mnuSave, Me.mnuSaveX, Me.MenuItem4, Me.mnuExit})
    Me.MenuItem1.Text = "&File"
    '
    'mnuOpen
    '
    Me.mnuOpen.Index = 0
    Me.mnuOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
    Me.mnuOpen.Text = "&Open"
    '
    'mnuSave
    '
    Me.mnuSave.Index = 1
    Me.mnuSave.Shortcut = System.Windows.Forms.Shortcut.F7
    Me.mnuSave.Text = "&Save Selected"
    '
    'mnuSaveX
    '
    Me.mnuSaveX.Index = 2
    Me.mnuSaveX.Shortcut = System.Windows.Forms.Shortcut.ShiftF7
    Me.mnuSaveX.Text = "&Delete Selected"
    '
    'MenuItem4
    '
    Me.MenuItem4.Index = 3
    Me.MenuItem4.Text = "-"
    '
    'mnuExit
    '
    Me.mnuExit.Index = 4
    Me.mnuExit.Shortcut = System.Windows.Forms.Shortcut.CtrlX
    Me.mnuExit.Text = "E&xit"
    '
    'MenuItem2
    '
    Me.MenuItem2.Index = 1
    Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLoadTrace, Me.MenuItem3})
    Me.MenuItem2.Text = "&Tools"
    '
    'mnuLoadTrace
    '
    Me.mnuLoadTrace.Index = 0
    Me.mnuLoadTrace.Text = "&Reload trace"
    '
    'MenuItem3
    '
    Me.MenuItem3.Index = 1
    Me.MenuItem3.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
    Me.MenuItem3.Text = "&Test"
    Me.MenuItem3.Visible = False
    '
    'MenuItem7
    '
    Me.MenuItem7.Index = 2
    Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPlaySel, Me.mnuPlayUns, Me.MenuItem8, Me.mnuTestSeg})
    Me.MenuItem7.Text = "&Play"
    '
    'mnuPlaySel
    '
    Me.mnuPlaySel.Index = 0
    Me.mnuPlaySel.Shortcut = System.Windows.Forms.Shortcut.CtrlP
    Me.mnuPlaySel.Text = "Play &Selected"
    '
    'mnuPlayUns
    '
    Me.mnuPlayUns.Index = 1
    Me.mnuPlayUns.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftP
    Me.mnuPlayUns.Text = "Play &Not Selected"
    '
    'MenuItem8
    '
    Me.MenuItem8.Index = 2
    Me.MenuItem8.Text = "-"
    '
    'mnuTestSeg
    '
    Me.mnuTestSeg.Index = 3
    Me.mnuTestSeg.Shortcut = System.Windows.Forms.Shortcut.CtrlT
    Me.mnuTestSeg.Text = "&Test selected segment(s)"
    '
    'MenuItem5
    '
    Me.MenuItem5.Index = 3
    Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAbout, Me.mnuHelp})
    Me.MenuItem5.Text = "&Help"
    '
    'mnuAbout
    '
    Me.mnuAbout.Index = 0
    Me.mnuAbout.Text = "&About"
    '
    'mnuHelp
    '
    Me.mnuHelp.Index = 1
    Me.mnuHelp.Shortcut = System.Windows.Forms.Shortcut.F1
    Me.mnuHelp.Text = "&Help"
    '
    'dlgOpenFile
    '
    Me.dlgOpenFile.Title = "Select video file"
    '
    'statBar
    '
    Me.statBar.Location = New System.Drawing.Point(0, 435)
    Me.statBar.Name = "statBar"
    Me.statBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.statMain, Me.statPos, Me.statDur, Me.statStrt, Me.statEnd, Me.Debugs})
    Me.statBar.ShowPanels = True
    Me.statBar.Size = New System.Drawing.Size(656, 22)
    Me.statBar.TabIndex = 2
    '
    'statMain
    '
    Me.statMain.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
    Me.statMain.Text = "Status displayed here"
    Me.statMain.Width = 370
    '
    'statPos
    '
    Me.statPos.Text = "Position"
    Me.statPos.Width = 80
    '
    'statDur
    '
    Me.statDur.Width = 80
    '
    'statStrt
    '
    Me.statStrt.Width = 50
    '
    'statEnd
    '
    Me.statEnd.Width = 50
    '
    'Debugs
    '
    Me.Debugs.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
    Me.Debugs.Width = 10
    '
    'dlgSaveFile
    '
    Me.dlgSaveFile.Title = "Select Output file"
    '
    'mainTabs
    '
    Me.mainTabs.Controls.Add(Me.tabPlayer)
    Me.mainTabs.Controls.Add(Me.tabTrace)
    Me.mainTabs.Controls.Add(Me.tabJoin)
    Me.mainTabs.Dock = System.Windows.Forms.DockStyle.Fill
    Me.mainTabs.Location = New System.Drawing.Point(0, 0)
    Me.mainTabs.Name = "mainTabs"
    Me.mainTabs.SelectedIndex = 0
    Me.mainTabs.Size = New System.Drawing.Size(513, 419)
    Me.mainTabs.TabIndex = 5
    '
    'tabPlayer
    '
    Me.tabPlayer.Controls.Add(Me.mPlayer)
    Me.tabPlayer.Controls.Add(Me.MPcontrols)
    Me.tabPlayer.Location = New System.Drawing.Point(4, 22)
    Me.tabPlayer.Name = "tabPlayer"
    Me.tabPlayer.Size = New System.Drawing.Size(505, 393)
    Me.tabPlayer.TabIndex = 0
    Me.tabPlayer.Text = "Player"
    '
    'mPlayer
    '
    Me.mPlayer.ContainingControl = Me
    Me.mPlayer.Dock = System.Windows.Forms.DockStyle.Fill
    Me.mPlayer.Enabled = True
    Me.mPlayer.Location = New System.Drawing.Point(0, 0)
    Me.mPlayer.Name = "mPlayer"
    Me.mPlayer.OcxState = CType(resources.GetObject("mPlayer.OcxState"), System.Windows.Forms.AxHost.State)
    Me.mPlayer.Size = New System.Drawing.Size(505, 337)
    Me.mPlayer.TabIndex = 1
    Me.mPlayer.TabStop = False
    '
    'MPcontrols
    '
    Me.MPcontrols.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.MPcontrols.DockPadding.Left = 5
    Me.MPcontrols.DockPadding.Right = 5
    Me.MPcontrols.DockPadding.Top = 5
    Me.MPcontrols.Location = New System.Drawing.Point(0, 337)
    Me.MPcontrols.Name = "MPcontrols"
    Me.MPcontrols.Size = New System.Drawing.Size(505, 56)
    Me.MPcontrols.TabIndex = 2
    Me.MPcontrols.Volume = 0
    '
    'tabTrace
    '
    Me.tabTrace.Controls.Add(Me.rtfTrace)
    Me.tabTrace.Location = New System.Drawing.Point(4, 22)
    Me.tabTrace.Name = "tabTrace"
    Me.tabTrace.Size = New System.Drawing.Size(513, 393)
    Me.tabTrace.TabIndex = 1
    Me.tabTrace.Text = "Trace"
    '
    'rtfTrace
    '
    Me.rtfTrace.DetectUrls = False
    Me.rtfTrace.Dock = System.Windows.Forms.DockStyle.Fill
    Me.rtfTrace.Location = New System.Drawing.Point(0, 0)
    Me.rtfTrace.Name = "rtfTrace"
    Me.rtfTrace.ReadOnly = True
    Me.rtfTrace.Size = New System.Drawing.Size(513, 393)
    Me.rtfTrace.TabIndex = 0
    Me.rtfTrace.Text = "Output from converter shown here"
    '
    'tabJoin
    '
    Me.tabJoin.Controls.Add(Me.chkAuto)
    Me.tabJoin.Controls.Add(Me.lvFiles)
    Me.tabJoin.Controls.Add(Me.ToolBar1)
    Me.tabJoin.Location = New System.Drawing.Point(4, 22)
    Me.tabJoin.Name = "tabJoin"
    Me.tabJoin.Size = New System.Drawing.Size(513, 393)
    Me.tabJoin.TabIndex = 2
    Me.tabJoin.Text = "Join"
    '
    'chkAuto
    '
    Me.chkAuto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.chkAuto.Checked = True
    Me.chkAuto.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkAuto.Location = New System.Drawing.Point(398, 7)
    Me.chkAuto.Name = "chkAuto"
    Me.chkAuto.Size = New System.Drawing.Size(112, 16)
    Me.chkAuto.TabIndex = 2
    Me.chkAuto.Text = "Auto detect parts"
    '
    'lvFiles
    '
    Me.lvFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
    Me.lvFiles.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lvFiles.FullRowSelect = True
    Me.lvFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
    Me.lvFiles.Location = New System.Drawing.Point(0, 42)
    Me.lvFiles.Name = "lvFiles"
    Me.lvFiles.Size = New System.Drawing.Size(513, 351)
    Me.lvFiles.TabIndex = 1
    Me.lvFiles.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader1
    '
    Me.ColumnHeader1.Width = 495
    '
    'ToolBar1
    '
    Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.cSort, Me.cRemove, Me.cClear, Me.cJoin, Me.cOpen})
    Me.ToolBar1.DropDownArrows = True
    Me.ToolBar1.ImageList = Me.ImageList1
    Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
    Me.ToolBar1.Name = "ToolBar1"
    Me.ToolBar1.ShowToolTips = True
    Me.ToolBar1.Size = New System.Drawing.Size(513, 42)
    Me.ToolBar1.TabIndex = 0
    '
    'cSort
    '
    Me.cSort.ImageIndex = 1
    Me.cSort.Tag = "Sort"
    Me.cSort.ToolTipText = "Sort the list"
    '
    'cRemove
    '
    Me.cRemove.ImageIndex = 5
    Me.cRemove.Tag = "Remove"
    Me.cRemove.ToolTipText = "Remove the items from the list"
    '
    'cClear
    '
    Me.cClear.ImageIndex = 0
    Me.cClear.Tag = "Clear"
    Me.cClear.ToolTipText = "Clear list"
    '
    'cJoin
    '
    Me.cJoin.ImageIndex = 3
    Me.cJoin.Tag = "Join"
    Me.cJoin.ToolTipText = "Join files in the list"
    '
    'cOpen
    '
    Me.cOpen.ImageIndex = 4
    Me.cOpen.Tag = "Open"
    Me.cOpen.ToolTipText = "Select file to join"
    '
    'ImageList1
    '
    Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
    Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ImageList1.TransparentColor = System.Drawing.Color.White
    '
    'panSegments
    '
    Me.panSegments.Controls.Add(Me.lvPositions)
    Me.panSegments.Dock = System.Windows.Forms.DockStyle.Right
    Me.panSegments.Location = New System.Drawing.Point(516, 0)
    Me.panSegments.Name = "panSegments"
    Me.panSegments.Size = New System.Drawing.Size(140, 419)
    Me.panSegments.TabIndex = 6
    '
    'lvPositions
    '
    Me.lvPositions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colStart, Me.colEnd})
    Me.lvPositions.ContextMenu = Me.SegMenu
    Me.lvPositions.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lvPositions.FullRowSelect = True
    Me.lvPositions.HideSelection = False
    Me.lvPositions.Location = New System.Drawing.Point(0, 0)
    Me.lvPositions.Name = "lvPositions"
    Me.lvPositions.Size = New System.Drawing.Size(140, 419)
    Me.lvPositions.TabIndex = 4
    Me.lvPositions.View = System.Windows.Forms.View.Details
    '
    'colStart
    '
    Me.colStart.Text = "Start"
    Me.colStart.Width = 67
    '
    'colEnd
    '
    Me.colEnd.Text = "End"
    Me.colEnd.Width = 68
    '
    'SegMenu
    '
    Me.SegMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDelete, Me.mnuCopy, Me.mnuPaste})
    '
    'mnuDelete
    '
    Me.mnuDelete.Index = 0
    Me.mnuDelete.Text = "&Delete"
    '
    'mnuCopy
    '
    Me.mnuCopy.Index = 1
    Me.mnuCopy.Text = "&Copy"
    '
    'mnuPaste
    '
    Me.mnuPaste.Index = 2
    Me.mnuPaste.Text = "&Paste"
    '
    'Splitter1
    '
    Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
    Me.Splitter1.Location = New System.Drawing.Point(513, 0)
    Me.Splitter1.Name = "Splitter1"
    Me.Splitter1.Size = New System.Drawing.Size(3, 419)
    Me.Splitter1.TabIndex = 8
    Me.Splitter1.TabStop = False
    '
    'FineTuner
    '
    Me.FineTuner.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.FineTuner.DockPadding.All = 2
    Me.FineTuner.LeftValue = 0
    Me.FineTuner.Location = New System.Drawing.Point(0, 419)
    Me.FineTuner.Maximum = 100
    Me.FineTuner.Minimum = 0
    Me.FineTuner.Name = "FineTuner"
    Me.FineTuner.RightValue = 0
    Me.FineTuner.Size = New System.Drawing.Size(656, 16)
    Me.FineTuner.TabIndex = 9
    Me.FineTuner.Visible = False
    '
    'frmMain
    '
    Me.AllowDrop = True
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(656, 457)
    Me.Controls.Add(Me.mainTabs)
    Me.Controls.Add(Me.Splitter1)
    Me.Controls.Add(Me.panSegments)
    Me.Controls.Add(Me.FineTuner)
    Me.Controls.Add(Me.statBar)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.KeyPreview = True
    Me.Menu = Me.MainMenu1
    Me.Name = "frmMain"
    Me.Text = "Movica"
    CType(Me.statMain, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.statPos, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.statDur, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.statStrt, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.statEnd, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Debugs, System.ComponentModel.ISupportInitialize).EndInit()
    Me.mainTabs.ResumeLayout(False)
    Me.tabPlayer.ResumeLayout(False)
    CType(Me.mPlayer, System.ComponentModel.ISupportInitialize).EndInit()
    Me.tabTrace.ResumeLayout(False)
    Me.tabJoin.ResumeLayout(False)
    Me.panSegments.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
  Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
  Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
  Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
  Friend WithEvents mnuSaveX As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
  Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
  Friend WithEvents mnuLoadTrace As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
  Friend WithEvents mnuPlaySel As System.Windows.Forms.MenuItem
  Friend WithEvents mnuPlayUns As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
  Friend WithEvents mnuTestSeg As System.Windows.Forms.MenuItem
  Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
  Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
  Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
  Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
  Friend WithEvents statBar As System.Windows.Forms.StatusBar
  Friend WithEvents statMain As System.Windows.Forms.StatusBarPanel
  Friend WithEvents statPos As System.Windows.Forms.StatusBarPanel
  Friend WithEvents statDur As System.Windows.Forms.StatusBarPanel
  Friend WithEvents statStrt As System.Windows.Forms.StatusBarPanel
  Friend WithEvents statEnd As System.Windows.Forms.StatusBarPanel
  Friend WithEvents Debugs As System.Windows.Forms.StatusBarPanel
  Friend WithEvents dlgSaveFile As System.Windows.Forms.SaveFileDialog
  Friend WithEvents mainTabs As System.Windows.Forms.TabControl
  Friend WithEvents tabPlayer As System.Windows.Forms.TabPage
  Friend WithEvents mPlayer As AxWMPLib.AxWindowsMediaPlayer
  Friend WithEvents MPcontrols As Editor.ucMPcontrols
  Friend WithEvents tabTrace As System.Windows.Forms.TabPage
  Friend WithEvents rtfTrace As System.Windows.Forms.RichTextBox
  Friend WithEvents tabJoin As System.Windows.Forms.TabPage
  Friend WithEvents chkAuto As System.Windows.Forms.CheckBox
  Friend WithEvents lvFiles As System.Windows.Forms.ListView
  Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
  Friend WithEvents cSort As System.Windows.Forms.ToolBarButton
  Friend WithEvents cRemove As System.Windows.Forms.ToolBarButton
  Friend WithEvents cClear As System.Windows.Forms.ToolBarButton
  Friend WithEvents cJoin As System.Windows.Forms.ToolBarButton
  Friend WithEvents cOpen As System.Windows.Forms.ToolBarButton
  Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
  Friend WithEvents panSegments As System.Windows.Forms.Panel
  Friend WithEvents lvPositions As System.Windows.Forms.ListView
  Friend WithEvents colStart As System.Windows.Forms.ColumnHeader
  Friend WithEvents colEnd As System.Windows.Forms.ColumnHeader
  Friend WithEvents SegMenu As System.Windows.Forms.ContextMenu
  Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
  Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
  Friend WithEvents mnuPaste As System.Windows.Forms.MenuItem
  Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
  Friend WithEvents Timer As System.Windows.Forms.Timer
  Friend WithEvents Helper As System.Windows.Forms.HelpProvider
  Friend WithEvents FineTuner As Editor.DoubleSlider

End Class
