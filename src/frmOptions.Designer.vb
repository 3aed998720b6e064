<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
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
        Me.Tabs = New System.Windows.Forms.TabControl()
        Me.TabGeneral = New System.Windows.Forms.TabPage()
        Me.CheckBoxLastUpdated = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLastDownloaded = New System.Windows.Forms.CheckBox()
        Me.CheckBox24Hour = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUpdateOnStartup = New System.Windows.Forms.CheckBox()
        Me.TabCities = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CheckBoxAutoUpdate = New System.Windows.Forms.CheckBox()
        Me.ButtonRemoveCity = New System.Windows.Forms.Button()
        Me.ButtonEditCity = New System.Windows.Forms.Button()
        Me.ButtonAddCode = New System.Windows.Forms.Button()
        Me.ButtonAddCity = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboCity = New System.Windows.Forms.ComboBox()
        Me.TabUnits = New System.Windows.Forms.TabPage()
        Me.CheckBoxDisplayTenths = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayDegrees = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboPre = New System.Windows.Forms.ComboBox()
        Me.ComboBar = New System.Windows.Forms.ComboBox()
        Me.ComboVis = New System.Windows.Forms.ComboBox()
        Me.ComboWind = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboTemp = New System.Windows.Forms.ComboBox()
        Me.TabMap = New System.Windows.Forms.TabPage()
        Me.ComboMapType = New System.Windows.Forms.ComboBox()
        Me.ComboMapWidth = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TabAlerts = New System.Windows.Forms.TabPage()
        Me.ListFilter = New System.Windows.Forms.ListBox()
        Me.ButtonFilterRemove = New System.Windows.Forms.Button()
        Me.ButtonFilterAdd = New System.Windows.Forms.Button()
        Me.RadioFilterShow = New System.Windows.Forms.RadioButton()
        Me.RadioFilterIgnore = New System.Windows.Forms.RadioButton()
        Me.TabSkins = New System.Windows.Forms.TabPage()
        Me.DisplayDays = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DisplayHours = New System.Windows.Forms.NumericUpDown()
        Me.ComboForecastIcons = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboForecastSkins = New System.Windows.Forms.ComboBox()
        Me.TabData = New System.Windows.Forms.TabPage()
        Me.ButtonClearStats = New System.Windows.Forms.Button()
        Me.ListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.Tabs.SuspendLayout()
        Me.TabGeneral.SuspendLayout()
        Me.TabCities.SuspendLayout()
        Me.TabUnits.SuspendLayout()
        Me.TabMap.SuspendLayout()
        Me.TabAlerts.SuspendLayout()
        Me.TabSkins.SuspendLayout()
        Me.TabData.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tabs
        '
        Me.Tabs.Controls.Add(Me.TabGeneral)
        Me.Tabs.Controls.Add(Me.TabCities)
        Me.Tabs.Controls.Add(Me.TabUnits)
        Me.Tabs.Controls.Add(Me.TabMap)
        Me.Tabs.Controls.Add(Me.TabAlerts)
        Me.Tabs.Controls.Add(Me.TabSkins)
        Me.Tabs.Controls.Add(Me.TabData)
        Me.Tabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tabs.Location = New System.Drawing.Point(0, 0)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(240, 268)
        Me.Tabs.TabIndex = 0
        '
        'TabGeneral
        '
        Me.TabGeneral.AutoScroll = True
        Me.TabGeneral.Controls.Add(Me.CheckBoxLastUpdated)
        Me.TabGeneral.Controls.Add(Me.CheckBoxLastDownloaded)
        Me.TabGeneral.Controls.Add(Me.CheckBox24Hour)
        Me.TabGeneral.Controls.Add(Me.CheckBoxUpdateOnStartup)
        Me.TabGeneral.Location = New System.Drawing.Point(0, 0)
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.Size = New System.Drawing.Size(240, 245)
        Me.TabGeneral.Text = "General"
        '
        'CheckBoxLastUpdated
        '
        Me.CheckBoxLastUpdated.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxLastUpdated.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBoxLastUpdated.Location = New System.Drawing.Point(7, 85)
        Me.CheckBoxLastUpdated.Name = "CheckBoxLastUpdated"
        Me.CheckBoxLastUpdated.Size = New System.Drawing.Size(226, 20)
        Me.CheckBoxLastUpdated.TabIndex = 18
        Me.CheckBoxLastUpdated.Text = "Display last updated time"
        '
        'CheckBoxLastDownloaded
        '
        Me.CheckBoxLastDownloaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxLastDownloaded.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBoxLastDownloaded.Location = New System.Drawing.Point(7, 59)
        Me.CheckBoxLastDownloaded.Name = "CheckBoxLastDownloaded"
        Me.CheckBoxLastDownloaded.Size = New System.Drawing.Size(226, 20)
        Me.CheckBoxLastDownloaded.TabIndex = 17
        Me.CheckBoxLastDownloaded.Text = "Display last downloaded time"
        '
        'CheckBox24Hour
        '
        Me.CheckBox24Hour.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox24Hour.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBox24Hour.Location = New System.Drawing.Point(7, 33)
        Me.CheckBox24Hour.Name = "CheckBox24Hour"
        Me.CheckBox24Hour.Size = New System.Drawing.Size(226, 20)
        Me.CheckBox24Hour.TabIndex = 16
        Me.CheckBox24Hour.Text = "Display times in 24-hour format"
        '
        'CheckBoxUpdateOnStartup
        '
        Me.CheckBoxUpdateOnStartup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxUpdateOnStartup.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBoxUpdateOnStartup.Location = New System.Drawing.Point(7, 7)
        Me.CheckBoxUpdateOnStartup.Name = "CheckBoxUpdateOnStartup"
        Me.CheckBoxUpdateOnStartup.Size = New System.Drawing.Size(226, 20)
        Me.CheckBoxUpdateOnStartup.TabIndex = 15
        Me.CheckBoxUpdateOnStartup.Text = "Update weather on startup"
        '
        'TabCities
        '
        Me.TabCities.AutoScroll = True
        Me.TabCities.Controls.Add(Me.Label11)
        Me.TabCities.Controls.Add(Me.CheckBoxAutoUpdate)
        Me.TabCities.Controls.Add(Me.ButtonRemoveCity)
        Me.TabCities.Controls.Add(Me.ButtonEditCity)
        Me.TabCities.Controls.Add(Me.ButtonAddCode)
        Me.TabCities.Controls.Add(Me.ButtonAddCity)
        Me.TabCities.Controls.Add(Me.Label1)
        Me.TabCities.Controls.Add(Me.ComboCity)
        Me.TabCities.Location = New System.Drawing.Point(0, 0)
        Me.TabCities.Name = "TabCities"
        Me.TabCities.Size = New System.Drawing.Size(240, 245)
        Me.TabCities.Text = "Cities"
        '
        'Label11
        '
        Me.Label11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label11.Location = New System.Drawing.Point(30, 115)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(203, 49)
        Me.Label11.Text = "Automatically update forecasts when active city is changed"
        '
        'CheckBoxAutoUpdate
        '
        Me.CheckBoxAutoUpdate.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBoxAutoUpdate.Location = New System.Drawing.Point(7, 101)
        Me.CheckBoxAutoUpdate.Name = "CheckBoxAutoUpdate"
        Me.CheckBoxAutoUpdate.Size = New System.Drawing.Size(24, 50)
        Me.CheckBoxAutoUpdate.TabIndex = 15
        '
        'ButtonRemoveCity
        '
        Me.ButtonRemoveCity.Enabled = False
        Me.ButtonRemoveCity.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ButtonRemoveCity.Location = New System.Drawing.Point(99, 75)
        Me.ButtonRemoveCity.Name = "ButtonRemoveCity"
        Me.ButtonRemoveCity.Size = New System.Drawing.Size(86, 20)
        Me.ButtonRemoveCity.TabIndex = 5
        Me.ButtonRemoveCity.Text = "Remove City"
        '
        'ButtonEditCity
        '
        Me.ButtonEditCity.Enabled = False
        Me.ButtonEditCity.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ButtonEditCity.Location = New System.Drawing.Point(7, 75)
        Me.ButtonEditCity.Name = "ButtonEditCity"
        Me.ButtonEditCity.Size = New System.Drawing.Size(86, 20)
        Me.ButtonEditCity.TabIndex = 4
        Me.ButtonEditCity.Text = "Edit City"
        '
        'ButtonAddCode
        '
        Me.ButtonAddCode.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ButtonAddCode.Location = New System.Drawing.Point(99, 49)
        Me.ButtonAddCode.Name = "ButtonAddCode"
        Me.ButtonAddCode.Size = New System.Drawing.Size(86, 20)
        Me.ButtonAddCode.TabIndex = 3
        Me.ButtonAddCode.Text = "Add Code"
        '
        'ButtonAddCity
        '
        Me.ButtonAddCity.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ButtonAddCity.Location = New System.Drawing.Point(7, 49)
        Me.ButtonAddCity.Name = "ButtonAddCity"
        Me.ButtonAddCity.Size = New System.Drawing.Size(86, 20)
        Me.ButtonAddCity.TabIndex = 2
        Me.ButtonAddCity.Text = "Add City"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(7, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 16)
        Me.Label1.Text = "Active City:"
        '
        'ComboCity
        '
        Me.ComboCity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboCity.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.ComboCity.Location = New System.Drawing.Point(7, 23)
        Me.ComboCity.Name = "ComboCity"
        Me.ComboCity.Size = New System.Drawing.Size(226, 20)
        Me.ComboCity.TabIndex = 0
        '
        'TabUnits
        '
        Me.TabUnits.AutoScroll = True
        Me.TabUnits.Controls.Add(Me.CheckBoxDisplayTenths)
        Me.TabUnits.Controls.Add(Me.CheckBoxDisplayDegrees)
        Me.TabUnits.Controls.Add(Me.Label6)
        Me.TabUnits.Controls.Add(Me.Label5)
        Me.TabUnits.Controls.Add(Me.Label4)
        Me.TabUnits.Controls.Add(Me.Label3)
        Me.TabUnits.Controls.Add(Me.ComboPre)
        Me.TabUnits.Controls.Add(Me.ComboBar)
        Me.TabUnits.Controls.Add(Me.ComboVis)
        Me.TabUnits.Controls.Add(Me.ComboWind)
        Me.TabUnits.Controls.Add(Me.Label2)
        Me.TabUnits.Controls.Add(Me.ComboTemp)
        Me.TabUnits.Location = New System.Drawing.Point(0, 0)
        Me.TabUnits.Name = "TabUnits"
        Me.TabUnits.Size = New System.Drawing.Size(240, 245)
        Me.TabUnits.Text = "Units"
        '
        'CheckBoxDisplayTenths
        '
        Me.CheckBoxDisplayTenths.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxDisplayTenths.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBoxDisplayTenths.Location = New System.Drawing.Point(7, 168)
        Me.CheckBoxDisplayTenths.Name = "CheckBoxDisplayTenths"
        Me.CheckBoxDisplayTenths.Size = New System.Drawing.Size(226, 20)
        Me.CheckBoxDisplayTenths.TabIndex = 15
        Me.CheckBoxDisplayTenths.Text = "Display tenths for Celsius values"
        '
        'CheckBoxDisplayDegrees
        '
        Me.CheckBoxDisplayDegrees.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxDisplayDegrees.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBoxDisplayDegrees.Location = New System.Drawing.Point(7, 142)
        Me.CheckBoxDisplayDegrees.Name = "CheckBoxDisplayDegrees"
        Me.CheckBoxDisplayDegrees.Size = New System.Drawing.Size(226, 20)
        Me.CheckBoxDisplayDegrees.TabIndex = 14
        Me.CheckBoxDisplayDegrees.Text = "Display wind direction in degrees"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(7, 111)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 16)
        Me.Label6.Text = "Precipitation:"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(7, 85)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 16)
        Me.Label5.Text = "Barometer:"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(7, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 16)
        Me.Label4.Text = "Visibility:"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(7, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 16)
        Me.Label3.Text = "Wind:"
        '
        'ComboPre
        '
        Me.ComboPre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboPre.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.ComboPre.Items.Add("inches")
        Me.ComboPre.Items.Add("cm")
        Me.ComboPre.Items.Add("mm")
        Me.ComboPre.Location = New System.Drawing.Point(81, 107)
        Me.ComboPre.Name = "ComboPre"
        Me.ComboPre.Size = New System.Drawing.Size(152, 20)
        Me.ComboPre.TabIndex = 5
        '
        'ComboBar
        '
        Me.ComboBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBar.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.ComboBar.Items.Add("inches")
        Me.ComboBar.Items.Add("mm")
        Me.ComboBar.Items.Add("hPa")
        Me.ComboBar.Items.Add("kPa")
        Me.ComboBar.Items.Add("mb")
        Me.ComboBar.Location = New System.Drawing.Point(81, 81)
        Me.ComboBar.Name = "ComboBar"
        Me.ComboBar.Size = New System.Drawing.Size(152, 20)
        Me.ComboBar.TabIndex = 4
        '
        'ComboVis
        '
        Me.ComboVis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboVis.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.ComboVis.Items.Add("miles")
        Me.ComboVis.Items.Add("km")
        Me.ComboVis.Location = New System.Drawing.Point(81, 55)
        Me.ComboVis.Name = "ComboVis"
        Me.ComboVis.Size = New System.Drawing.Size(152, 20)
        Me.ComboVis.TabIndex = 3
        '
        'ComboWind
        '
        Me.ComboWind.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboWind.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.ComboWind.Items.Add("mph")
        Me.ComboWind.Items.Add("km/h")
        Me.ComboWind.Items.Add("m/s")
        Me.ComboWind.Items.Add("kts")
        Me.ComboWind.Items.Add("bft")
        Me.ComboWind.Location = New System.Drawing.Point(81, 29)
        Me.ComboWind.Name = "ComboWind"
        Me.ComboWind.Size = New System.Drawing.Size(152, 20)
        Me.ComboWind.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.Location = New System.Drawing.Point(7, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 16)
        Me.Label2.Text = "Temperature:"
        '
        'ComboTemp
        '
        Me.ComboTemp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboTemp.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.ComboTemp.Items.Add("Fahrenheit")
        Me.ComboTemp.Items.Add("Celsius")
        Me.ComboTemp.Location = New System.Drawing.Point(81, 3)
        Me.ComboTemp.Name = "ComboTemp"
        Me.ComboTemp.Size = New System.Drawing.Size(152, 20)
        Me.ComboTemp.TabIndex = 1
        '
        'TabMap
        '
        Me.TabMap.AutoScroll = True
        Me.TabMap.Controls.Add(Me.ComboMapType)
        Me.TabMap.Controls.Add(Me.ComboMapWidth)
        Me.TabMap.Controls.Add(Me.Label13)
        Me.TabMap.Controls.Add(Me.Label12)
        Me.TabMap.Location = New System.Drawing.Point(0, 0)
        Me.TabMap.Name = "TabMap"
        Me.TabMap.Size = New System.Drawing.Size(240, 245)
        Me.TabMap.Text = "Map"
        '
        'ComboMapType
        '
        Me.ComboMapType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboMapType.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.ComboMapType.Items.Add("Radar")
        Me.ComboMapType.Items.Add("Satellite")
        Me.ComboMapType.Location = New System.Drawing.Point(7, 23)
        Me.ComboMapType.Name = "ComboMapType"
        Me.ComboMapType.Size = New System.Drawing.Size(152, 20)
        Me.ComboMapType.TabIndex = 11
        '
        'ComboMapWidth
        '
        Me.ComboMapWidth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboMapWidth.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.ComboMapWidth.Items.Add("100")
        Me.ComboMapWidth.Items.Add("110")
        Me.ComboMapWidth.Items.Add("120")
        Me.ComboMapWidth.Items.Add("130")
        Me.ComboMapWidth.Items.Add("140")
        Me.ComboMapWidth.Items.Add("150")
        Me.ComboMapWidth.Items.Add("160")
        Me.ComboMapWidth.Items.Add("170")
        Me.ComboMapWidth.Items.Add("180")
        Me.ComboMapWidth.Items.Add("190")
        Me.ComboMapWidth.Items.Add("200")
        Me.ComboMapWidth.Items.Add("210")
        Me.ComboMapWidth.Items.Add("220")
        Me.ComboMapWidth.Items.Add("230")
        Me.ComboMapWidth.Items.Add("240")
        Me.ComboMapWidth.Items.Add("250")
        Me.ComboMapWidth.Location = New System.Drawing.Point(7, 74)
        Me.ComboMapWidth.Name = "ComboMapWidth"
        Me.ComboMapWidth.Size = New System.Drawing.Size(152, 20)
        Me.ComboMapWidth.TabIndex = 8
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label13.Location = New System.Drawing.Point(7, 55)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(144, 16)
        Me.Label13.Text = "Map Width (in pixels):"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label12.Location = New System.Drawing.Point(7, 4)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(82, 16)
        Me.Label12.Text = "Map to display:"
        '
        'TabAlerts
        '
        Me.TabAlerts.AutoScroll = True
        Me.TabAlerts.Controls.Add(Me.ListFilter)
        Me.TabAlerts.Controls.Add(Me.ButtonFilterRemove)
        Me.TabAlerts.Controls.Add(Me.ButtonFilterAdd)
        Me.TabAlerts.Controls.Add(Me.RadioFilterShow)
        Me.TabAlerts.Controls.Add(Me.RadioFilterIgnore)
        Me.TabAlerts.Location = New System.Drawing.Point(0, 0)
        Me.TabAlerts.Name = "TabAlerts"
        Me.TabAlerts.Size = New System.Drawing.Size(240, 245)
        Me.TabAlerts.Text = "Alerts"
        '
        'ListFilter
        '
        Me.ListFilter.Location = New System.Drawing.Point(7, 7)
        Me.ListFilter.Name = "ListFilter"
        Me.ListFilter.Size = New System.Drawing.Size(226, 114)
        Me.ListFilter.TabIndex = 7
        '
        'ButtonFilterRemove
        '
        Me.ButtonFilterRemove.Enabled = False
        Me.ButtonFilterRemove.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ButtonFilterRemove.Location = New System.Drawing.Point(80, 127)
        Me.ButtonFilterRemove.Name = "ButtonFilterRemove"
        Me.ButtonFilterRemove.Size = New System.Drawing.Size(66, 20)
        Me.ButtonFilterRemove.TabIndex = 6
        Me.ButtonFilterRemove.Text = "Remove"
        '
        'ButtonFilterAdd
        '
        Me.ButtonFilterAdd.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ButtonFilterAdd.Location = New System.Drawing.Point(8, 127)
        Me.ButtonFilterAdd.Name = "ButtonFilterAdd"
        Me.ButtonFilterAdd.Size = New System.Drawing.Size(66, 20)
        Me.ButtonFilterAdd.TabIndex = 5
        Me.ButtonFilterAdd.Text = "Add"
        '
        'RadioFilterShow
        '
        Me.RadioFilterShow.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.RadioFilterShow.Location = New System.Drawing.Point(7, 191)
        Me.RadioFilterShow.Name = "RadioFilterShow"
        Me.RadioFilterShow.Size = New System.Drawing.Size(226, 20)
        Me.RadioFilterShow.TabIndex = 1
        Me.RadioFilterShow.Text = "Show alerts that include filtered words"
        '
        'RadioFilterIgnore
        '
        Me.RadioFilterIgnore.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.RadioFilterIgnore.Location = New System.Drawing.Point(7, 165)
        Me.RadioFilterIgnore.Name = "RadioFilterIgnore"
        Me.RadioFilterIgnore.Size = New System.Drawing.Size(226, 20)
        Me.RadioFilterIgnore.TabIndex = 0
        Me.RadioFilterIgnore.Text = "Ignore alerts that include filtered words"
        '
        'TabSkins
        '
        Me.TabSkins.AutoScroll = True
        Me.TabSkins.Controls.Add(Me.DisplayDays)
        Me.TabSkins.Controls.Add(Me.Label10)
        Me.TabSkins.Controls.Add(Me.Label9)
        Me.TabSkins.Controls.Add(Me.DisplayHours)
        Me.TabSkins.Controls.Add(Me.ComboForecastIcons)
        Me.TabSkins.Controls.Add(Me.Label8)
        Me.TabSkins.Controls.Add(Me.Label7)
        Me.TabSkins.Controls.Add(Me.ComboForecastSkins)
        Me.TabSkins.Location = New System.Drawing.Point(0, 0)
        Me.TabSkins.Name = "TabSkins"
        Me.TabSkins.Size = New System.Drawing.Size(240, 245)
        Me.TabSkins.Text = "Skins"
        '
        'DisplayDays
        '
        Me.DisplayDays.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.DisplayDays.Location = New System.Drawing.Point(115, 132)
        Me.DisplayDays.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.DisplayDays.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.DisplayDays.Name = "DisplayDays"
        Me.DisplayDays.Size = New System.Drawing.Size(51, 20)
        Me.DisplayDays.TabIndex = 11
        Me.DisplayDays.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label10.Location = New System.Drawing.Point(115, 113)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(91, 16)
        Me.Label10.Text = "Days to display:"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(7, 113)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(125, 16)
        Me.Label9.Text = "Hours to display:"
        '
        'DisplayHours
        '
        Me.DisplayHours.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.DisplayHours.Location = New System.Drawing.Point(7, 132)
        Me.DisplayHours.Maximum = New Decimal(New Integer() {48, 0, 0, 0})
        Me.DisplayHours.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.DisplayHours.Name = "DisplayHours"
        Me.DisplayHours.Size = New System.Drawing.Size(51, 20)
        Me.DisplayHours.TabIndex = 10
        Me.DisplayHours.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'ComboForecastIcons
        '
        Me.ComboForecastIcons.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboForecastIcons.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.ComboForecastIcons.Location = New System.Drawing.Point(7, 74)
        Me.ComboForecastIcons.Name = "ComboForecastIcons"
        Me.ComboForecastIcons.Size = New System.Drawing.Size(226, 20)
        Me.ComboForecastIcons.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label8.Location = New System.Drawing.Point(7, 55)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(82, 16)
        Me.Label8.Text = "Forecast Icons:"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.Location = New System.Drawing.Point(7, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 16)
        Me.Label7.Text = "Forecast Skin:"
        '
        'ComboForecastSkins
        '
        Me.ComboForecastSkins.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboForecastSkins.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.ComboForecastSkins.Location = New System.Drawing.Point(7, 23)
        Me.ComboForecastSkins.Name = "ComboForecastSkins"
        Me.ComboForecastSkins.Size = New System.Drawing.Size(226, 20)
        Me.ComboForecastSkins.TabIndex = 1
        '
        'TabData
        '
        Me.TabData.AutoScroll = True
        Me.TabData.Controls.Add(Me.ButtonClearStats)
        Me.TabData.Controls.Add(Me.ListView)
        Me.TabData.Location = New System.Drawing.Point(0, 0)
        Me.TabData.Name = "TabData"
        Me.TabData.Size = New System.Drawing.Size(240, 245)
        Me.TabData.Text = "Data"
        '
        'ButtonClearStats
        '
        Me.ButtonClearStats.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonClearStats.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ButtonClearStats.Location = New System.Drawing.Point(143, 104)
        Me.ButtonClearStats.Name = "ButtonClearStats"
        Me.ButtonClearStats.Size = New System.Drawing.Size(90, 20)
        Me.ButtonClearStats.TabIndex = 6
        Me.ButtonClearStats.Text = "Clear Stats"
        '
        'ListView
        '
        Me.ListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView.Columns.Add(Me.ColumnHeader1)
        Me.ListView.Columns.Add(Me.ColumnHeader2)
        Me.ListView.FullRowSelect = True
        Me.ListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView.Location = New System.Drawing.Point(7, 7)
        Me.ListView.Name = "ListView"
        Me.ListView.Size = New System.Drawing.Size(226, 91)
        Me.ListView.TabIndex = 0
        Me.ListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Time Frame"
        Me.ColumnHeader1.Width = 70
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Data Used"
        Me.ColumnHeader2.Width = 156
        '
        'MenuItem1
        '
        Me.MenuItem1.Enabled = False
        Me.MenuItem1.Text = ""
        '
        'MenuItem2
        '
        Me.MenuItem2.Enabled = False
        Me.MenuItem2.Text = ""
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.mainMenu1.MenuItems.Add(Me.MenuItem2)
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.Tabs)
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.Text = "Weather Watcher"
        Me.Tabs.ResumeLayout(False)
        Me.TabGeneral.ResumeLayout(False)
        Me.TabCities.ResumeLayout(False)
        Me.TabUnits.ResumeLayout(False)
        Me.TabMap.ResumeLayout(False)
        Me.TabAlerts.ResumeLayout(False)
        Me.TabSkins.ResumeLayout(False)
        Me.TabData.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Tabs As System.Windows.Forms.TabControl
    Friend WithEvents TabCities As System.Windows.Forms.TabPage
    Friend WithEvents TabUnits As System.Windows.Forms.TabPage
    Friend WithEvents TabSkins As System.Windows.Forms.TabPage
    Friend WithEvents TabAlerts As System.Windows.Forms.TabPage
    Friend WithEvents TabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents ComboCity As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonAddCode As System.Windows.Forms.Button
    Friend WithEvents ButtonAddCity As System.Windows.Forms.Button
    Friend WithEvents ButtonRemoveCity As System.Windows.Forms.Button
    Friend WithEvents ButtonEditCity As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboTemp As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Private WithEvents mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboPre As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBar As System.Windows.Forms.ComboBox
    Friend WithEvents ComboVis As System.Windows.Forms.ComboBox
    Friend WithEvents ComboWind As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxDisplayDegrees As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDisplayTenths As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboForecastSkins As System.Windows.Forms.ComboBox
    Friend WithEvents ComboForecastIcons As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxAutoUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DisplayDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents DisplayHours As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxUpdateOnStartup As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox24Hour As System.Windows.Forms.CheckBox
    Friend WithEvents RadioFilterShow As System.Windows.Forms.RadioButton
    Friend WithEvents RadioFilterIgnore As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonFilterRemove As System.Windows.Forms.Button
    Friend WithEvents ButtonFilterAdd As System.Windows.Forms.Button
    Friend WithEvents ListFilter As System.Windows.Forms.ListBox
    Friend WithEvents TabData As System.Windows.Forms.TabPage
    Friend WithEvents ButtonClearStats As System.Windows.Forms.Button
    Friend WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CheckBoxLastUpdated As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLastDownloaded As System.Windows.Forms.CheckBox
    Friend WithEvents TabMap As System.Windows.Forms.TabPage
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboMapWidth As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ComboMapType As System.Windows.Forms.ComboBox
End Class
