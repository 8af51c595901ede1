Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tabMainTabList As XPTabControl.TabControlXP
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents tabLog As XPTabControl.TabPageXP
    Friend WithEvents txtLogDisplay As System.Windows.Forms.TextBox
    Friend WithEvents leftSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents rightSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents bottomSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents topSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents MenuBar1 As TD.SandBar.MenuBar
    Friend WithEvents BtnItm_Start As TD.SandBar.ButtonItem
    Friend WithEvents BtnItm_Pause As TD.SandBar.ButtonItem
    Friend WithEvents BtnItm_Stop As TD.SandBar.ButtonItem
    Friend WithEvents SandBarManager As TD.SandBar.SandBarManager
    Friend WithEvents mnuServer As TD.SandBar.MenuBarItem
    Friend WithEvents mnuServer_Exit As TD.SandBar.MenuButtonItem
    Friend WithEvents mnuServer_Start As TD.SandBar.MenuButtonItem
    Friend WithEvents mnuServer_Pause As TD.SandBar.MenuButtonItem
    Friend WithEvents tabStatus As XPTabControl.TabPageXP
    Friend WithEvents mnuServer_Stop As TD.SandBar.MenuButtonItem
    Friend WithEvents tlbrServer As TD.SandBar.ToolBar
    Friend WithEvents mnuLog As TD.SandBar.MenuBarItem
    Friend WithEvents mnuLog_Save As TD.SandBar.MenuButtonItem
    Friend WithEvents mnuLog_Clear As TD.SandBar.MenuButtonItem
    Friend WithEvents LogSaveDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents lblStatusLabel As System.Windows.Forms.Label
    Friend WithEvents tabSubsystems As System.Windows.Forms.TabPage
    Friend WithEvents lstSubsystems As System.Windows.Forms.ListView
    Friend WithEvents clmnSubsystemName As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmnSubsystemStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmnSubsystemSourceType As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmnSubsystemSourceLocation As System.Windows.Forms.ColumnHeader
    Friend WithEvents tmrSubsystemPanelUpdate As System.Windows.Forms.Timer
    Friend WithEvents btnSubsystemLoad As System.Windows.Forms.Button
    Friend WithEvents btnSubsystemUnload As System.Windows.Forms.Button
    Friend WithEvents btnSubsystemInitialize As System.Windows.Forms.Button
    Friend WithEvents btnSubsystemStart As System.Windows.Forms.Button
    Friend WithEvents btnSubsystemStop As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.tabMainTabList = New XPTabControl.TabControlXP
        Me.tabStatus = New XPTabControl.TabPageXP
        Me.lblStatusLabel = New System.Windows.Forms.Label
        Me.lblWelcome = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.tabLog = New XPTabControl.TabPageXP
        Me.txtLogDisplay = New System.Windows.Forms.TextBox
        Me.tabSubsystems = New System.Windows.Forms.TabPage
        Me.lstSubsystems = New System.Windows.Forms.ListView
        Me.clmnSubsystemName = New System.Windows.Forms.ColumnHeader
        Me.clmnSubsystemStatus = New System.Windows.Forms.ColumnHeader
        Me.clmnSubsystemSourceType = New System.Windows.Forms.ColumnHeader
        Me.clmnSubsystemSourceLocation = New System.Windows.Forms.ColumnHeader
        Me.SandBarManager = New TD.SandBar.SandBarManager
        Me.bottomSandBarDock = New TD.SandBar.ToolBarContainer
        Me.leftSandBarDock = New TD.SandBar.ToolBarContainer
        Me.rightSandBarDock = New TD.SandBar.ToolBarContainer
        Me.topSandBarDock = New TD.SandBar.ToolBarContainer
        Me.MenuBar1 = New TD.SandBar.MenuBar
        Me.mnuServer = New TD.SandBar.MenuBarItem
        Me.mnuServer_Start = New TD.SandBar.MenuButtonItem
        Me.mnuServer_Pause = New TD.SandBar.MenuButtonItem
        Me.mnuServer_Stop = New TD.SandBar.MenuButtonItem
        Me.mnuServer_Exit = New TD.SandBar.MenuButtonItem
        Me.mnuLog = New TD.SandBar.MenuBarItem
        Me.mnuLog_Save = New TD.SandBar.MenuButtonItem
        Me.mnuLog_Clear = New TD.SandBar.MenuButtonItem
        Me.tlbrServer = New TD.SandBar.ToolBar
        Me.BtnItm_Start = New TD.SandBar.ButtonItem
        Me.BtnItm_Pause = New TD.SandBar.ButtonItem
        Me.BtnItm_Stop = New TD.SandBar.ButtonItem
        Me.LogSaveDlg = New System.Windows.Forms.SaveFileDialog
        Me.tmrSubsystemPanelUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.btnSubsystemLoad = New System.Windows.Forms.Button
        Me.btnSubsystemUnload = New System.Windows.Forms.Button
        Me.btnSubsystemInitialize = New System.Windows.Forms.Button
        Me.btnSubsystemStart = New System.Windows.Forms.Button
        Me.btnSubsystemStop = New System.Windows.Forms.Button
        Me.tabMainTabList.SuspendLayout()
        Me.tabStatus.SuspendLayout()
        Me.tabLog.SuspendLayout()
        Me.tabSubsystems.SuspendLayout()
        Me.topSandBarDock.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabMainTabList
        '
        Me.tabMainTabList.Controls.Add(Me.tabStatus)
        Me.tabMainTabList.Controls.Add(Me.tabLog)
        Me.tabMainTabList.Controls.Add(Me.tabSubsystems)
        Me.tabMainTabList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMainTabList.HotTrack = True
        Me.tabMainTabList.Location = New System.Drawing.Point(0, 67)
        Me.tabMainTabList.Name = "tabMainTabList"
        Me.tabMainTabList.SelectedIndex = 0
        Me.tabMainTabList.Size = New System.Drawing.Size(608, 363)
        Me.tabMainTabList.TabIndex = 1
        '
        'tabStatus
        '
        Me.tabStatus.Controls.Add(Me.lblStatusLabel)
        Me.tabStatus.Controls.Add(Me.lblWelcome)
        Me.tabStatus.Controls.Add(Me.lblStatus)
        Me.tabStatus.Location = New System.Drawing.Point(4, 22)
        Me.tabStatus.Name = "tabStatus"
        Me.tabStatus.Size = New System.Drawing.Size(600, 337)
        Me.tabStatus.TabIndex = 0
        Me.tabStatus.Text = "Status"
        Me.tabStatus.UseXPStyles = True
        '
        'lblStatusLabel
        '
        Me.lblStatusLabel.AutoSize = True
        Me.lblStatusLabel.Font = New System.Drawing.Font("Comic Sans MS", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusLabel.Location = New System.Drawing.Point(8, 48)
        Me.lblStatusLabel.Name = "lblStatusLabel"
        Me.lblStatusLabel.Size = New System.Drawing.Size(429, 37)
        Me.lblStatusLabel.TabIndex = 5
        Me.lblStatusLabel.Text = "The AlbeNo Server is currently:"
        '
        'lblWelcome
        '
        Me.lblWelcome.AutoSize = True
        Me.lblWelcome.Font = New System.Drawing.Font("Comic Sans MS", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWelcome.Location = New System.Drawing.Point(8, 8)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(378, 37)
        Me.lblWelcome.TabIndex = 4
        Me.lblWelcome.Text = "Welcome to AlbeNo Server!"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(176, 80)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(157, 58)
        Me.lblStatus.TabIndex = 3
        Me.lblStatus.Text = "Status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tabLog
        '
        Me.tabLog.Controls.Add(Me.txtLogDisplay)
        Me.tabLog.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabLog.Location = New System.Drawing.Point(4, 22)
        Me.tabLog.Name = "tabLog"
        Me.tabLog.Size = New System.Drawing.Size(528, 249)
        Me.tabLog.TabIndex = 1
        Me.tabLog.Text = "Log"
        Me.tabLog.UseXPStyles = True
        Me.tabLog.Visible = False
        '
        'txtLogDisplay
        '
        Me.txtLogDisplay.AcceptsReturn = True
        Me.txtLogDisplay.AcceptsTab = True
        Me.txtLogDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtLogDisplay.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogDisplay.Location = New System.Drawing.Point(0, 0)
        Me.txtLogDisplay.Multiline = True
        Me.txtLogDisplay.Name = "txtLogDisplay"
        Me.txtLogDisplay.ReadOnly = True
        Me.txtLogDisplay.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLogDisplay.Size = New System.Drawing.Size(528, 248)
        Me.txtLogDisplay.TabIndex = 0
        Me.txtLogDisplay.Text = ""
        '
        'tabSubsystems
        '
        Me.tabSubsystems.Controls.Add(Me.lstSubsystems)
        Me.tabSubsystems.Controls.Add(Me.btnSubsystemLoad)
        Me.tabSubsystems.Controls.Add(Me.btnSubsystemUnload)
        Me.tabSubsystems.Controls.Add(Me.btnSubsystemInitialize)
        Me.tabSubsystems.Controls.Add(Me.btnSubsystemStart)
        Me.tabSubsystems.Controls.Add(Me.btnSubsystemStop)
        Me.tabSubsystems.Location = New System.Drawing.Point(4, 22)
        Me.tabSubsystems.Name = "tabSubsystems"
        Me.tabSubsystems.Size = New System.Drawing.Size(600, 337)
        Me.tabSubsystems.TabIndex = 2
        Me.tabSubsystems.Text = "Subsystems"
        '
        'lstSubsystems
        '
        Me.lstSubsystems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstSubsystems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmnSubsystemName, Me.clmnSubsystemStatus, Me.clmnSubsystemSourceType, Me.clmnSubsystemSourceLocation})
        Me.lstSubsystems.FullRowSelect = True
        Me.lstSubsystems.GridLines = True
        Me.lstSubsystems.Location = New System.Drawing.Point(0, 8)
        Me.lstSubsystems.MultiSelect = False
        Me.lstSubsystems.Name = "lstSubsystems"
        Me.lstSubsystems.Size = New System.Drawing.Size(600, 296)
        Me.lstSubsystems.TabIndex = 7
        Me.lstSubsystems.View = System.Windows.Forms.View.Details
        '
        'btnSubsystemLoad
        '
        Me.btnSubsystemLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSubsystemLoad.Location = New System.Drawing.Point(8, 308)
        Me.btnSubsystemLoad.Name = "btnSubsystemLoad"
        Me.btnSubsystemLoad.Size = New System.Drawing.Size(75, 24)
        Me.btnSubsystemLoad.TabIndex = 8
        Me.btnSubsystemLoad.Text = "Load"
        '
        'btnSubsystemUnload
        '
        Me.btnSubsystemUnload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSubsystemUnload.Location = New System.Drawing.Point(88, 308)
        Me.btnSubsystemUnload.Name = "btnSubsystemUnload"
        Me.btnSubsystemUnload.Size = New System.Drawing.Size(75, 24)
        Me.btnSubsystemUnload.TabIndex = 9
        Me.btnSubsystemUnload.Text = "Unload"
        '
        'btnSubsystemInitialize
        '
        Me.btnSubsystemInitialize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSubsystemInitialize.Location = New System.Drawing.Point(168, 308)
        Me.btnSubsystemInitialize.Name = "btnSubsystemInitialize"
        Me.btnSubsystemInitialize.Size = New System.Drawing.Size(75, 24)
        Me.btnSubsystemInitialize.TabIndex = 10
        Me.btnSubsystemInitialize.Text = "Initialize"
        '
        'btnSubsystemStart
        '
        Me.btnSubsystemStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSubsystemStart.Location = New System.Drawing.Point(248, 308)
        Me.btnSubsystemStart.Name = "btnSubsystemStart"
        Me.btnSubsystemStart.Size = New System.Drawing.Size(75, 24)
        Me.btnSubsystemStart.TabIndex = 11
        Me.btnSubsystemStart.Text = "Start"
        '
        'btnSubsystemStop
        '
        Me.btnSubsystemStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSubsystemStop.Location = New System.Drawing.Point(328, 308)
        Me.btnSubsystemStop.Name = "btnSubsystemStop"
        Me.btnSubsystemStop.Size = New System.Drawing.Size(75, 24)
        Me.btnSubsystemStop.TabIndex = 12
        Me.btnSubsystemStop.Text = "Stop"
        '
        'clmnSubsystemName
        '
        Me.clmnSubsystemName.Text = "Subsystem Name"
        Me.clmnSubsystemName.Width = 106
        '
        'clmnSubsystemStatus
        '
        Me.clmnSubsystemStatus.Text = "Status"
        Me.clmnSubsystemStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.clmnSubsystemStatus.Width = 108
        '
        'clmnSubsystemSourceType
        '
        Me.clmnSubsystemSourceType.Text = "Source Type"
        Me.clmnSubsystemSourceType.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.clmnSubsystemSourceType.Width = 92
        '
        'clmnSubsystemSourceLocation
        '
        Me.clmnSubsystemSourceLocation.Text = "Source Location"
        Me.clmnSubsystemSourceLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.clmnSubsystemSourceLocation.Width = 284
        '
        'SandBarManager
        '
        Me.SandBarManager.BottomContainer = Me.bottomSandBarDock
        Me.SandBarManager.LeftContainer = Me.leftSandBarDock
        Me.SandBarManager.OwnerForm = Me
        Me.SandBarManager.RightContainer = Me.rightSandBarDock
        Me.SandBarManager.TopContainer = Me.topSandBarDock
        '
        'bottomSandBarDock
        '
        Me.bottomSandBarDock.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bottomSandBarDock.Location = New System.Drawing.Point(0, 430)
        Me.bottomSandBarDock.Manager = Me.SandBarManager
        Me.bottomSandBarDock.Name = "bottomSandBarDock"
        Me.bottomSandBarDock.Size = New System.Drawing.Size(608, 0)
        Me.bottomSandBarDock.TabIndex = 4
        '
        'leftSandBarDock
        '
        Me.leftSandBarDock.Dock = System.Windows.Forms.DockStyle.Left
        Me.leftSandBarDock.Location = New System.Drawing.Point(0, 67)
        Me.leftSandBarDock.Manager = Me.SandBarManager
        Me.leftSandBarDock.Name = "leftSandBarDock"
        Me.leftSandBarDock.Size = New System.Drawing.Size(0, 363)
        Me.leftSandBarDock.TabIndex = 2
        '
        'rightSandBarDock
        '
        Me.rightSandBarDock.Dock = System.Windows.Forms.DockStyle.Right
        Me.rightSandBarDock.Location = New System.Drawing.Point(608, 67)
        Me.rightSandBarDock.Manager = Me.SandBarManager
        Me.rightSandBarDock.Name = "rightSandBarDock"
        Me.rightSandBarDock.Size = New System.Drawing.Size(0, 363)
        Me.rightSandBarDock.TabIndex = 3
        '
        'topSandBarDock
        '
        Me.topSandBarDock.Controls.Add(Me.MenuBar1)
        Me.topSandBarDock.Controls.Add(Me.tlbrServer)
        Me.topSandBarDock.Dock = System.Windows.Forms.DockStyle.Top
        Me.topSandBarDock.Location = New System.Drawing.Point(0, 0)
        Me.topSandBarDock.Manager = Me.SandBarManager
        Me.topSandBarDock.Name = "topSandBarDock"
        Me.topSandBarDock.Size = New System.Drawing.Size(608, 67)
        Me.topSandBarDock.TabIndex = 5
        '
        'MenuBar1
        '
        Me.MenuBar1.Buttons.AddRange(New TD.SandBar.ToolbarItemBase() {Me.mnuServer, Me.mnuLog})
        Me.MenuBar1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuBar1.Guid = New System.Guid("17c90edc-c76e-405e-a499-2022fa3645b6")
        Me.MenuBar1.Location = New System.Drawing.Point(2, 0)
        Me.MenuBar1.Name = "MenuBar1"
        Me.MenuBar1.Size = New System.Drawing.Size(606, 25)
        Me.MenuBar1.TabIndex = 0
        '
        'mnuServer
        '
        Me.mnuServer.MenuItems.AddRange(New TD.SandBar.MenuButtonItem() {Me.mnuServer_Start, Me.mnuServer_Pause, Me.mnuServer_Stop, Me.mnuServer_Exit})
        Me.mnuServer.Text = "&Server"
        '
        'mnuServer_Start
        '
        Me.mnuServer_Start.Text = "&Start"
        '
        'mnuServer_Pause
        '
        Me.mnuServer_Pause.Text = "&Pause"
        '
        'mnuServer_Stop
        '
        Me.mnuServer_Stop.Text = "&Stop"
        '
        'mnuServer_Exit
        '
        Me.mnuServer_Exit.BeginGroup = True
        Me.mnuServer_Exit.Text = "Shutdown && E&xit"
        '
        'mnuLog
        '
        Me.mnuLog.MenuItems.AddRange(New TD.SandBar.MenuButtonItem() {Me.mnuLog_Save, Me.mnuLog_Clear})
        Me.mnuLog.Text = "&Log"
        '
        'mnuLog_Save
        '
        Me.mnuLog_Save.Enabled = False
        Me.mnuLog_Save.Text = "&Save..."
        '
        'mnuLog_Clear
        '
        Me.mnuLog_Clear.Enabled = False
        Me.mnuLog_Clear.Text = "&Clear"
        '
        'tlbrServer
        '
        Me.tlbrServer.Buttons.AddRange(New TD.SandBar.ToolbarItemBase() {Me.BtnItm_Start, Me.BtnItm_Pause, Me.BtnItm_Stop})
        Me.tlbrServer.DockLine = 1
        Me.tlbrServer.Guid = New System.Guid("8796a585-61e6-46b3-9cc3-93be2ea48874")
        Me.tlbrServer.Location = New System.Drawing.Point(2, 25)
        Me.tlbrServer.Name = "tlbrServer"
        Me.tlbrServer.Size = New System.Drawing.Size(239, 42)
        Me.tlbrServer.TabIndex = 1
        Me.tlbrServer.Text = "Server"
        '
        'BtnItm_Start
        '
        Me.BtnItm_Start.BuddyMenu = Me.mnuServer_Start
        Me.BtnItm_Start.Icon = CType(resources.GetObject("BtnItm_Start.Icon"), System.Drawing.Icon)
        Me.BtnItm_Start.IconSize = New System.Drawing.Size(32, 32)
        Me.BtnItm_Start.Importance = TD.SandBar.ToolbarItemBase.ToolBarItemImportance.Normal
        Me.BtnItm_Start.Text = "Start"
        Me.BtnItm_Start.ToolTipText = "Click to START the AlbeNo Server"
        '
        'BtnItm_Pause
        '
        Me.BtnItm_Pause.BuddyMenu = Me.mnuServer_Pause
        Me.BtnItm_Pause.Icon = CType(resources.GetObject("BtnItm_Pause.Icon"), System.Drawing.Icon)
        Me.BtnItm_Pause.IconSize = New System.Drawing.Size(32, 32)
        Me.BtnItm_Pause.Importance = TD.SandBar.ToolbarItemBase.ToolBarItemImportance.Normal
        Me.BtnItm_Pause.Text = "Pause"
        Me.BtnItm_Pause.ToolTipText = "Clixk here to PAUSE the AlbeNo Server"
        '
        'BtnItm_Stop
        '
        Me.BtnItm_Stop.BuddyMenu = Me.mnuServer_Stop
        Me.BtnItm_Stop.Icon = CType(resources.GetObject("BtnItm_Stop.Icon"), System.Drawing.Icon)
        Me.BtnItm_Stop.IconSize = New System.Drawing.Size(32, 32)
        Me.BtnItm_Stop.Importance = TD.SandBar.ToolbarItemBase.ToolBarItemImportance.Normal
        Me.BtnItm_Stop.Text = "Stop"
        Me.BtnItm_Stop.ToolTipText = "Clixk here to STOP the AlbeNo Server"
        '
        'LogSaveDlg
        '
        Me.LogSaveDlg.DefaultExt = "LOG"
        Me.LogSaveDlg.Filter = "Text files (*.txt)|*.TXT|Log files (*.log)|*.LOG|All files (*.*)|*.*"
        Me.LogSaveDlg.FilterIndex = 2
        Me.LogSaveDlg.RestoreDirectory = True
        Me.LogSaveDlg.Title = "Save AlbeNo Log..."
        '
        'tmrSubsystemPanelUpdate
        '
        Me.tmrSubsystemPanelUpdate.Enabled = True
        Me.tmrSubsystemPanelUpdate.Interval = 1000
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(608, 430)
        Me.Controls.Add(Me.tabMainTabList)
        Me.Controls.Add(Me.leftSandBarDock)
        Me.Controls.Add(Me.rightSandBarDock)
        Me.Controls.Add(Me.bottomSandBarDock)
        Me.Controls.Add(Me.topSandBarDock)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AlbeNo Server"
        Me.tabMainTabList.ResumeLayout(False)
        Me.tabStatus.ResumeLayout(False)
        Me.tabLog.ResumeLayout(False)
        Me.tabSubsystems.ResumeLayout(False)
        Me.topSandBarDock.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
