<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuRefresh = New System.Windows.Forms.MenuItem()
        Me.MenuMenu = New System.Windows.Forms.MenuItem()
        Me.MenuOptions = New System.Windows.Forms.MenuItem()
        Me.MenuChangeActiveCity = New System.Windows.Forms.MenuItem()
        Me.MenuAddNewCity = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuAbout = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuExit = New System.Windows.Forms.MenuItem()
        Me.WebBrowser = New System.Windows.Forms.WebBrowser()
        Me.Tabs = New System.Windows.Forms.TabControl()
        Me.TabCurrent = New System.Windows.Forms.TabPage()
        Me.TabHourly = New System.Windows.Forms.TabPage()
        Me.TabDaily = New System.Windows.Forms.TabPage()
        Me.TabDetailed = New System.Windows.Forms.TabPage()
        Me.TabMaps = New System.Windows.Forms.TabPage()
        Me.TabAlerts = New System.Windows.Forms.TabPage()
        Me.StatusPanel = New System.Windows.Forms.Panel()
        Me.StatusInnerPanel = New System.Windows.Forms.Panel()
        Me.UpdateBar = New System.Windows.Forms.ProgressBar()
        Me.StatusMessage = New System.Windows.Forms.Label()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.Tabs.SuspendLayout()
        Me.StatusPanel.SuspendLayout()
        Me.StatusInnerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuRefresh)
        Me.mainMenu1.MenuItems.Add(Me.MenuMenu)
        '
        'MenuRefresh
        '
        Me.MenuRefresh.Text = "Update"
        '
        'MenuMenu
        '
        Me.MenuMenu.MenuItems.Add(Me.MenuOptions)
        Me.MenuMenu.MenuItems.Add(Me.MenuChangeActiveCity)
        Me.MenuMenu.MenuItems.Add(Me.MenuItem6)
        Me.MenuMenu.MenuItems.Add(Me.MenuAbout)
        Me.MenuMenu.MenuItems.Add(Me.MenuItem3)
        Me.MenuMenu.MenuItems.Add(Me.MenuExit)
        Me.MenuMenu.Text = "Menu"
        '
        'MenuOptions
        '
        Me.MenuOptions.Text = "Options"
        '
        'MenuChangeActiveCity
        '
        Me.MenuChangeActiveCity.MenuItems.Add(Me.MenuAddNewCity)
        Me.MenuChangeActiveCity.Text = "Change Active City"
        '
        'MenuAddNewCity
        '
        Me.MenuAddNewCity.Text = "Add New City..."
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "-"
        '
        'MenuAbout
        '
        Me.MenuAbout.Text = "About"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'MenuExit
        '
        Me.MenuExit.Text = "Exit"
        '
        'WebBrowser
        '
        Me.WebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser.Location = New System.Drawing.Point(0, 21)
        Me.WebBrowser.Name = "WebBrowser"
        Me.WebBrowser.Size = New System.Drawing.Size(240, 247)
        '
        'Tabs
        '
        Me.Tabs.Controls.Add(Me.TabCurrent)
        Me.Tabs.Controls.Add(Me.TabHourly)
        Me.Tabs.Controls.Add(Me.TabDaily)
        Me.Tabs.Controls.Add(Me.TabDetailed)
        Me.Tabs.Controls.Add(Me.TabMaps)
        Me.Tabs.Controls.Add(Me.TabAlerts)
        Me.Tabs.Dock = System.Windows.Forms.DockStyle.Top
        Me.Tabs.Location = New System.Drawing.Point(0, 0)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(240, 21)
        Me.Tabs.TabIndex = 1
        '
        'TabCurrent
        '
        Me.TabCurrent.Location = New System.Drawing.Point(0, 0)
        Me.TabCurrent.Name = "TabCurrent"
        Me.TabCurrent.Size = New System.Drawing.Size(240, 0)
        Me.TabCurrent.Text = "Now"
        '
        'TabHourly
        '
        Me.TabHourly.Location = New System.Drawing.Point(0, 0)
        Me.TabHourly.Name = "TabHourly"
        Me.TabHourly.Size = New System.Drawing.Size(232, 0)
        Me.TabHourly.Text = "Hourly"
        '
        'TabDaily
        '
        Me.TabDaily.Location = New System.Drawing.Point(0, 0)
        Me.TabDaily.Name = "TabDaily"
        Me.TabDaily.Size = New System.Drawing.Size(232, 0)
        Me.TabDaily.Text = "Daily"
        '
        'TabDetailed
        '
        Me.TabDetailed.Location = New System.Drawing.Point(0, 0)
        Me.TabDetailed.Name = "TabDetailed"
        Me.TabDetailed.Size = New System.Drawing.Size(232, 0)
        Me.TabDetailed.Text = "Detail"
        '
        'TabMaps
        '
        Me.TabMaps.Location = New System.Drawing.Point(0, 0)
        Me.TabMaps.Name = "TabMaps"
        Me.TabMaps.Size = New System.Drawing.Size(232, 0)
        Me.TabMaps.Text = "Map"
        '
        'TabAlerts
        '
        Me.TabAlerts.Location = New System.Drawing.Point(0, 0)
        Me.TabAlerts.Name = "TabAlerts"
        Me.TabAlerts.Size = New System.Drawing.Size(232, 0)
        Me.TabAlerts.Text = "Alerts"
        '
        'StatusPanel
        '
        Me.StatusPanel.BackColor = System.Drawing.Color.Black
        Me.StatusPanel.Controls.Add(Me.StatusInnerPanel)
        Me.StatusPanel.Location = New System.Drawing.Point(14, 116)
        Me.StatusPanel.Name = "StatusPanel"
        Me.StatusPanel.Size = New System.Drawing.Size(194, 66)
        Me.StatusPanel.Visible = False
        '
        'StatusInnerPanel
        '
        Me.StatusInnerPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusInnerPanel.BackColor = System.Drawing.SystemColors.Control
        Me.StatusInnerPanel.Controls.Add(Me.UpdateBar)
        Me.StatusInnerPanel.Controls.Add(Me.StatusMessage)
        Me.StatusInnerPanel.Location = New System.Drawing.Point(1, 1)
        Me.StatusInnerPanel.Name = "StatusInnerPanel"
        Me.StatusInnerPanel.Size = New System.Drawing.Size(192, 64)
        '
        'UpdateBar
        '
        Me.UpdateBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateBar.Location = New System.Drawing.Point(8, 42)
        Me.UpdateBar.Maximum = 11
        Me.UpdateBar.Name = "UpdateBar"
        Me.UpdateBar.Size = New System.Drawing.Size(176, 15)
        '
        'StatusMessage
        '
        Me.StatusMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusMessage.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.StatusMessage.Location = New System.Drawing.Point(8, 8)
        Me.StatusMessage.Name = "StatusMessage"
        Me.StatusMessage.Size = New System.Drawing.Size(176, 31)
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Location = New System.Drawing.Point(0, 0)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(100, 13)
        Me.HScrollBar1.TabIndex = 0
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.StatusPanel)
        Me.Controls.Add(Me.WebBrowser)
        Me.Controls.Add(Me.Tabs)
        Me.KeyPreview = True
        Me.Menu = Me.mainMenu1
        Me.Name = "frmMain"
        Me.Text = "Weather Watcher"
        Me.Tabs.ResumeLayout(False)
        Me.StatusPanel.ResumeLayout(False)
        Me.StatusInnerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MenuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents MenuMenu As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuChangeActiveCity As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents WebBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents Tabs As System.Windows.Forms.TabControl
    Friend WithEvents TabCurrent As System.Windows.Forms.TabPage
    Friend WithEvents TabHourly As System.Windows.Forms.TabPage
    Friend WithEvents TabDaily As System.Windows.Forms.TabPage
    Friend WithEvents TabAlerts As System.Windows.Forms.TabPage
    Friend WithEvents StatusPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusInnerPanel As System.Windows.Forms.Panel
    Friend WithEvents UpdateBar As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusMessage As System.Windows.Forms.Label
    Friend WithEvents MenuAddNewCity As System.Windows.Forms.MenuItem
    Friend WithEvents TabDetailed As System.Windows.Forms.TabPage
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents TabMaps As System.Windows.Forms.TabPage

End Class
