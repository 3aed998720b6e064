<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmCitySearch
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	 Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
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
		Me.mainMenu1 = New System.Windows.Forms.MainMenu
		Me.MenuCancel = New System.Windows.Forms.MenuItem
		Me.MenuOk = New System.Windows.Forms.MenuItem
		Me.CitySearchLabel = New System.Windows.Forms.Label
		Me.CitySearchList = New System.Windows.Forms.ListView
		Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
		Me.SuspendLayout()
		'
		'mainMenu1
		'
		Me.mainMenu1.MenuItems.Add(Me.MenuCancel)
		Me.mainMenu1.MenuItems.Add(Me.MenuOk)
		'
		'MenuCancel
		'
		Me.MenuCancel.Text = "Cancel"
		'
		'MenuOk
		'
		Me.MenuOk.Enabled = False
		Me.MenuOk.Text = "Select City"
		'
		'CitySearchLabel
		'
		Me.CitySearchLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
		Me.CitySearchLabel.Location = New System.Drawing.Point(3, 3)
		Me.CitySearchLabel.Name = "CitySearchLabel"
		Me.CitySearchLabel.Size = New System.Drawing.Size(170, 17)
		Me.CitySearchLabel.Text = "Searching..."
		'
		'CitySearchList
		'
		Me.CitySearchList.Columns.Add(Me.ColumnHeader3)
		Me.CitySearchList.FullRowSelect = True
		Me.CitySearchList.Location = New System.Drawing.Point(3, 23)
		Me.CitySearchList.Name = "CitySearchList"
		Me.CitySearchList.Size = New System.Drawing.Size(170, 103)
		Me.CitySearchList.TabIndex = 27
		Me.CitySearchList.View = System.Windows.Forms.View.List
		'
		'ColumnHeader3
		'
		Me.ColumnHeader3.Text = ""
		Me.ColumnHeader3.Width = 9000
		'
		'frmCitySearch
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.AutoScroll = True
		Me.ClientSize = New System.Drawing.Size(176, 180)
		Me.Controls.Add(Me.CitySearchLabel)
		Me.Controls.Add(Me.CitySearchList)
		Me.Menu = Me.mainMenu1
		Me.Name = "frmCitySearch"
		Me.Text = "Weather Watcher"
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents CitySearchLabel As System.Windows.Forms.Label
    Friend WithEvents CitySearchList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuCancel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOk As System.Windows.Forms.MenuItem
End Class
