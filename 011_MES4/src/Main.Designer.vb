<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Buffers", 8, 8)
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Utilities", 11, 11)
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Resources")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Production Control", 1, 1, New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3})
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Current Orders", 14, 14)
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Planned Orders", 13, 13)
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("New Customer Order", 12, 12)
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("New Production Order", 12, 12)
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Finished Orders", 0, 0)
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Order Management", 0, 0, New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode6, TreeNode7, TreeNode8, TreeNode9})
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Efficiency Report", 2, 2)
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("OEE Report", 2, 2)
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SPC", 2, 2)
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Quality Management", 2, 2, New System.Windows.Forms.TreeNode() {TreeNode11, TreeNode12, TreeNode13})
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Groups", 15, 15)
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Parts", 9, 9, New System.Windows.Forms.TreeNode() {TreeNode15})
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Work Plans", 7, 7)
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Resources", 4, 4)
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Operations", 6, 6)
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Customers", 10, 10)
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Utilities", 11, 11)
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Master Data", 3, 3, New System.Windows.Forms.TreeNode() {TreeNode16, TreeNode17, TreeNode18, TreeNode19, TreeNode20, TreeNode21})
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.DataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DBEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfigSQLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PLCSimToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DefaultLayoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveWindowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadWindowsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OrdersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenericOrdersActiveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetGenericOrdersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.DispositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tRefreshUi = New System.Windows.Forms.Timer(Me.components)
        Me.tTaskHandling = New System.Windows.Forms.Timer(Me.components)
        Me.tCyclicOrders = New System.Windows.Forms.Timer(Me.components)
        Me.ilMainMenu = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TcpServer = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sfdWindows = New System.Windows.Forms.SaveFileDialog()
        Me.ofdWindows = New System.Windows.Forms.OpenFileDialog()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.mCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MLevel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ilMessages = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvMainMenu = New System.Windows.Forms.TreeView()
        Me.lbView = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DataToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.WindowsToolStripMenuItem, Me.OrdersToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.MdiWindowListItem = Me.WindowsToolStripMenuItem
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1266, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'DataToolStripMenuItem
        '
        Me.DataToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChangeUserToolStripMenuItem, Me.ToolStripSeparator2, Me.ExitToolStripMenuItem})
        Me.DataToolStripMenuItem.Name = "DataToolStripMenuItem"
        Me.DataToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.DataToolStripMenuItem.Text = "&Data"
        '
        'ChangeUserToolStripMenuItem
        '
        Me.ChangeUserToolStripMenuItem.Name = "ChangeUserToolStripMenuItem"
        Me.ChangeUserToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.ChangeUserToolStripMenuItem.Text = "&Change User..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(147, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.ExitToolStripMenuItem.Text = "&Exit"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DBEditorToolStripMenuItem, Me.ConfigSQLToolStripMenuItem, Me.PLCSimToolStripMenuItem, Me.ConnectionsToolStripMenuItem, Me.ToolStripSeparator1, Me.SettingsToolStripMenuItem, Me.ReloadToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'DBEditorToolStripMenuItem
        '
        Me.DBEditorToolStripMenuItem.Name = "DBEditorToolStripMenuItem"
        Me.DBEditorToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.DBEditorToolStripMenuItem.Text = "DB-Viewer..."
        '
        'ConfigSQLToolStripMenuItem
        '
        Me.ConfigSQLToolStripMenuItem.Name = "ConfigSQLToolStripMenuItem"
        Me.ConfigSQLToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ConfigSQLToolStripMenuItem.Text = "Config SQL..."
        '
        'PLCSimToolStripMenuItem
        '
        Me.PLCSimToolStripMenuItem.Name = "PLCSimToolStripMenuItem"
        Me.PLCSimToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.PLCSimToolStripMenuItem.Text = "Com.-Simulator..."
        '
        'ConnectionsToolStripMenuItem
        '
        Me.ConnectionsToolStripMenuItem.Name = "ConnectionsToolStripMenuItem"
        Me.ConnectionsToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ConnectionsToolStripMenuItem.Text = "Connections..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(165, 6)
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Image = CType(resources.GetObject("SettingsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.SettingsToolStripMenuItem.Text = "&Options..."
        '
        'ReloadToolStripMenuItem
        '
        Me.ReloadToolStripMenuItem.Image = CType(resources.GetObject("ReloadToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ReloadToolStripMenuItem.Name = "ReloadToolStripMenuItem"
        Me.ReloadToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.ReloadToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ReloadToolStripMenuItem.Text = "&Reload"
        '
        'WindowsToolStripMenuItem
        '
        Me.WindowsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DefaultLayoutToolStripMenuItem, Me.CloseAllToolStripMenuItem, Me.ToolStripSeparator3, Me.SaveWindowsToolStripMenuItem, Me.LoadWindowsToolStripMenuItem})
        Me.WindowsToolStripMenuItem.Name = "WindowsToolStripMenuItem"
        Me.WindowsToolStripMenuItem.Size = New System.Drawing.Size(68, 20)
        Me.WindowsToolStripMenuItem.Text = "&Windows"
        '
        'DefaultLayoutToolStripMenuItem
        '
        Me.DefaultLayoutToolStripMenuItem.Name = "DefaultLayoutToolStripMenuItem"
        Me.DefaultLayoutToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.DefaultLayoutToolStripMenuItem.Text = "Default Layout"
        '
        'CloseAllToolStripMenuItem
        '
        Me.CloseAllToolStripMenuItem.Name = "CloseAllToolStripMenuItem"
        Me.CloseAllToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.CloseAllToolStripMenuItem.Text = "Close All"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(158, 6)
        '
        'SaveWindowsToolStripMenuItem
        '
        Me.SaveWindowsToolStripMenuItem.Name = "SaveWindowsToolStripMenuItem"
        Me.SaveWindowsToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.SaveWindowsToolStripMenuItem.Text = "Save Windows..."
        '
        'LoadWindowsToolStripMenuItem
        '
        Me.LoadWindowsToolStripMenuItem.Name = "LoadWindowsToolStripMenuItem"
        Me.LoadWindowsToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.LoadWindowsToolStripMenuItem.Text = "Load Windows..."
        '
        'OrdersToolStripMenuItem
        '
        Me.OrdersToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GenericOrdersActiveToolStripMenuItem, Me.SetGenericOrdersToolStripMenuItem, Me.ToolStripSeparator4, Me.DispositionToolStripMenuItem})
        Me.OrdersToolStripMenuItem.Name = "OrdersToolStripMenuItem"
        Me.OrdersToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
        Me.OrdersToolStripMenuItem.Text = "&Orders"
        '
        'GenericOrdersActiveToolStripMenuItem
        '
        Me.GenericOrdersActiveToolStripMenuItem.Checked = True
        Me.GenericOrdersActiveToolStripMenuItem.CheckOnClick = True
        Me.GenericOrdersActiveToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.GenericOrdersActiveToolStripMenuItem.Name = "GenericOrdersActiveToolStripMenuItem"
        Me.GenericOrdersActiveToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.GenericOrdersActiveToolStripMenuItem.Text = "Generic Orders Active"
        '
        'SetGenericOrdersToolStripMenuItem
        '
        Me.SetGenericOrdersToolStripMenuItem.Name = "SetGenericOrdersToolStripMenuItem"
        Me.SetGenericOrdersToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.SetGenericOrdersToolStripMenuItem.Text = "Set Generic Orders..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(185, 6)
        '
        'DispositionToolStripMenuItem
        '
        Me.DispositionToolStripMenuItem.Name = "DispositionToolStripMenuItem"
        Me.DispositionToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.DispositionToolStripMenuItem.Text = "Disposition"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ManualToolStripMenuItem, Me.InfoToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'ManualToolStripMenuItem
        '
        Me.ManualToolStripMenuItem.Name = "ManualToolStripMenuItem"
        Me.ManualToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.ManualToolStripMenuItem.Text = "&Manual"
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        Me.InfoToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.InfoToolStripMenuItem.Text = "&Info"
        '
        'tRefreshUi
        '
        Me.tRefreshUi.Enabled = True
        Me.tRefreshUi.Interval = 501
        '
        'tTaskHandling
        '
        Me.tTaskHandling.Enabled = True
        Me.tTaskHandling.Interval = 1000
        '
        'tCyclicOrders
        '
        Me.tCyclicOrders.Interval = 5125
        '
        'ilMainMenu
        '
        Me.ilMainMenu.ImageStream = CType(resources.GetObject("ilMainMenu.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilMainMenu.TransparentColor = System.Drawing.Color.Transparent
        Me.ilMainMenu.Images.SetKeyName(0, "Document_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(1, "Paste_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(2, "Quality.png")
        Me.ilMainMenu.Images.SetKeyName(3, "MasterData_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(4, "Configuration_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(5, "nothing.png")
        Me.ilMainMenu.Images.SetKeyName(6, "ListView_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(7, "WorkPlans_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(8, "Buffer_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(9, "Product 24x24.png")
        Me.ilMainMenu.Images.SetKeyName(10, "Customer_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(11, "Utilities_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(12, "NewDocument_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(13, "PlanDocument_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(14, "ActiveDocument_24x24.png")
        Me.ilMainMenu.Images.SetKeyName(15, "PNoGroup.png")
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(852, 23)
        Me.ToolStripStatusLabel2.Spring = True
        Me.ToolStripStatusLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripStatusLabel1.Image = CType(resources.GetObject("ToolStripStatusLabel1.Image"), System.Drawing.Image)
        Me.ToolStripStatusLabel1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(121, 23)
        '
        'TcpServer
        '
        Me.TcpServer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TcpServer.DoubleClickEnabled = True
        Me.TcpServer.Image = My.Resources.Resources.TcpIp_Bad
        Me.TcpServer.Name = "TcpServer"
        Me.TcpServer.Size = New System.Drawing.Size(16, 17)
        Me.TcpServer.Text = "ToolStripStatusLabel1"
        '
        'sfdWindows
        '
        '
        'ofdWindows
        '
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel3, Me.mCount, Me.MLevel, Me.ToolStripStatusLabel4})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 734)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.Size = New System.Drawing.Size(1266, 28)
        Me.StatusStrip1.TabIndex = 7
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(0, 23)
        Me.ToolStripStatusLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mCount
        '
        Me.mCount.BackColor = System.Drawing.SystemColors.Control
        Me.mCount.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.mCount.ImageTransparentColor = System.Drawing.Color.White
        Me.mCount.Name = "mCount"
        Me.mCount.Size = New System.Drawing.Size(76, 23)
        Me.mCount.Text = "| Messages: 0"
        Me.mCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MLevel
        '
        Me.MLevel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MLevel.ImageTransparentColor = System.Drawing.Color.White
        Me.MLevel.Name = "MLevel"
        Me.MLevel.Size = New System.Drawing.Size(1054, 23)
        Me.MLevel.Spring = True
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripStatusLabel4.Image = CType(resources.GetObject("ToolStripStatusLabel4.Image"), System.Drawing.Image)
        Me.ToolStripStatusLabel4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(121, 23)
        '
        'ilMessages
        '
        Me.ilMessages.ImageStream = CType(resources.GetObject("ilMessages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilMessages.TransparentColor = System.Drawing.Color.Transparent
        Me.ilMessages.Images.SetKeyName(0, "Failed_16x16.png")
        Me.ilMessages.Images.SetKeyName(1, "WarningRed_16x16.png")
        Me.ilMessages.Images.SetKeyName(2, "WarningYellow_16x16 hell.png")
        Me.ilMessages.Images.SetKeyName(3, "Info_16x16.png")
        Me.ilMessages.Images.SetKeyName(4, "nothing.png")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Left
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvMainMenu)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lbView)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Size = New System.Drawing.Size(245, 710)
        Me.SplitContainer1.SplitterDistance = 636
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 10
        '
        'tvMainMenu
        '
        Me.tvMainMenu.BackColor = System.Drawing.SystemColors.Window
        Me.tvMainMenu.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvMainMenu.Cursor = System.Windows.Forms.Cursors.Default
        Me.tvMainMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvMainMenu.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvMainMenu.ImageIndex = 5
        Me.tvMainMenu.ImageList = Me.ilMainMenu
        Me.tvMainMenu.Indent = 28
        Me.tvMainMenu.ItemHeight = 30
        Me.tvMainMenu.Location = New System.Drawing.Point(0, 0)
        Me.tvMainMenu.Name = "tvMainMenu"
        TreeNode1.ImageIndex = 8
        TreeNode1.Name = "Buffers"
        TreeNode1.SelectedImageIndex = 8
        TreeNode1.Text = "Buffers"
        TreeNode2.ImageIndex = 11
        TreeNode2.Name = "UtilitiesShow"
        TreeNode2.SelectedImageIndex = 11
        TreeNode2.Text = "Utilities"
        TreeNode3.ImageIndex = 4
        TreeNode3.Name = "ShowResources"
        TreeNode3.SelectedImageKey = "Configuration_24x24.png"
        TreeNode3.Text = "Resources"
        TreeNode4.ImageIndex = 1
        TreeNode4.Name = "ProductionControl"
        TreeNode4.SelectedImageIndex = 1
        TreeNode4.Text = "Production Control"
        TreeNode5.ImageIndex = 14
        TreeNode5.Name = "ActualOrders"
        TreeNode5.SelectedImageIndex = 14
        TreeNode5.Text = "Current Orders"
        TreeNode6.ImageIndex = 13
        TreeNode6.Name = "PlanedOrders"
        TreeNode6.SelectedImageIndex = 13
        TreeNode6.Text = "Planned Orders"
        TreeNode7.ImageIndex = 12
        TreeNode7.Name = "CustomerOrder"
        TreeNode7.SelectedImageIndex = 12
        TreeNode7.Text = "New Customer Order"
        TreeNode8.ImageIndex = 12
        TreeNode8.Name = "ProdOrder"
        TreeNode8.SelectedImageIndex = 12
        TreeNode8.Text = "New Production Order"
        TreeNode9.ImageIndex = 0
        TreeNode9.Name = "FinishedOrders"
        TreeNode9.SelectedImageIndex = 0
        TreeNode9.Text = "Finished Orders"
        TreeNode10.ImageIndex = 0
        TreeNode10.Name = "OrderManagement"
        TreeNode10.SelectedImageIndex = 0
        TreeNode10.Text = "Order Management"
        TreeNode11.ImageIndex = 2
        TreeNode11.Name = "Efficiency"
        TreeNode11.SelectedImageIndex = 2
        TreeNode11.Text = "Efficiency Report"
        TreeNode12.ImageIndex = 2
        TreeNode12.Name = "OEE"
        TreeNode12.SelectedImageIndex = 2
        TreeNode12.Text = "OEE Report"
        TreeNode13.ImageIndex = 2
        TreeNode13.Name = "SPC"
        TreeNode13.SelectedImageIndex = 2
        TreeNode13.Text = "SPC"
        TreeNode14.ImageIndex = 2
        TreeNode14.Name = "QualityManagement"
        TreeNode14.SelectedImageIndex = 2
        TreeNode14.Text = "Quality Management"
        TreeNode15.ImageIndex = 15
        TreeNode15.Name = "PNoGroups"
        TreeNode15.SelectedImageIndex = 15
        TreeNode15.Text = "Groups"
        TreeNode16.ImageIndex = 9
        TreeNode16.Name = "Parts"
        TreeNode16.SelectedImageIndex = 9
        TreeNode16.Text = "Parts"
        TreeNode17.ImageIndex = 7
        TreeNode17.Name = "WorkPlans"
        TreeNode17.SelectedImageIndex = 7
        TreeNode17.Text = "Work Plans"
        TreeNode18.ImageIndex = 4
        TreeNode18.Name = "Resources"
        TreeNode18.SelectedImageIndex = 4
        TreeNode18.Text = "Resources"
        TreeNode19.ImageIndex = 6
        TreeNode19.Name = "Operations"
        TreeNode19.SelectedImageIndex = 6
        TreeNode19.Text = "Operations"
        TreeNode20.ImageIndex = 10
        TreeNode20.Name = "Customers"
        TreeNode20.SelectedImageIndex = 10
        TreeNode20.Text = "Customers"
        TreeNode21.ImageIndex = 11
        TreeNode21.Name = "UtilitiesConfig"
        TreeNode21.SelectedImageIndex = 11
        TreeNode21.Text = "Utilities"
        TreeNode22.ImageIndex = 3
        TreeNode22.Name = "MasterData"
        TreeNode22.SelectedImageIndex = 3
        TreeNode22.Text = "Master Data"
        Me.tvMainMenu.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode4, TreeNode10, TreeNode14, TreeNode22})
        Me.tvMainMenu.SelectedImageIndex = 0
        Me.tvMainMenu.ShowLines = False
        Me.tvMainMenu.ShowRootLines = False
        Me.tvMainMenu.Size = New System.Drawing.Size(245, 636)
        Me.tvMainMenu.TabIndex = 9
        '
        'lbView
        '
        Me.lbView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lbView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbView.FormattingEnabled = True
        Me.lbView.Location = New System.Drawing.Point(0, 13)
        Me.lbView.Name = "lbView"
        Me.lbView.Size = New System.Drawing.Size(245, 60)
        Me.lbView.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "View:"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(1266, 762)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Main"
        Me.Text = "MES 4"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DBEditorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TcpServer As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ConfigSQLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tTaskHandling As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tCyclicOrders As System.Windows.Forms.Timer
    Friend WithEvents DataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PLCSimToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tRefreshUi As System.Windows.Forms.Timer
    Friend WithEvents WindowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ilMainMenu As System.Windows.Forms.ImageList
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ChangeUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveWindowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sfdWindows As System.Windows.Forms.SaveFileDialog
    Friend WithEvents LoadWindowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ofdWindows As System.Windows.Forms.OpenFileDialog
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ConnectionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OrdersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenericOrdersActiveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetGenericOrdersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DispositionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ilMessages As System.Windows.Forms.ImageList
    Friend WithEvents MLevel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DefaultLayoutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvMainMenu As System.Windows.Forms.TreeView
    Friend WithEvents lbView As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
