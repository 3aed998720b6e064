<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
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
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuOK = New System.Windows.Forms.MenuItem()
        Me.MenuCancel = New System.Windows.Forms.MenuItem()
        Me.SearchBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonSearch = New System.Windows.Forms.Button()
        Me.Status = New System.Windows.Forms.StatusBar()
        Me.CityList = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuOK)
        Me.mainMenu1.MenuItems.Add(Me.MenuCancel)
        '
        'MenuOK
        '
        Me.MenuOK.Enabled = False
        Me.MenuOK.Text = "OK"
        '
        'MenuCancel
        '
        Me.MenuCancel.Text = "Cancel"
        '
        'SearchBox
        '
        Me.SearchBox.Location = New System.Drawing.Point(7, 35)
        Me.SearchBox.Name = "SearchBox"
        Me.SearchBox.Size = New System.Drawing.Size(230, 21)
        Me.SearchBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(7, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(230, 28)
        Me.Label1.Text = "Enter the name of your city below and click ""Search""."
        '
        'ButtonSearch
        '
        Me.ButtonSearch.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ButtonSearch.Location = New System.Drawing.Point(165, 62)
        Me.ButtonSearch.Name = "ButtonSearch"
        Me.ButtonSearch.Size = New System.Drawing.Size(72, 20)
        Me.ButtonSearch.TabIndex = 2
        Me.ButtonSearch.Text = "Search"
        '
        'Status
        '
        Me.Status.Location = New System.Drawing.Point(0, 246)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(240, 22)
        Me.Status.Text = "Ready."
        '
        'CityList
        '
        Me.CityList.Location = New System.Drawing.Point(7, 96)
        Me.CityList.Name = "CityList"
        Me.CityList.Size = New System.Drawing.Size(230, 142)
        Me.CityList.TabIndex = 4
        '
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.CityList)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.ButtonSearch)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SearchBox)
        Me.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "frmSearch"
        Me.Text = "Weather Watcher"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SearchBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonSearch As System.Windows.Forms.Button
    Friend WithEvents Status As System.Windows.Forms.StatusBar
    Friend WithEvents MenuOK As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCancel As System.Windows.Forms.MenuItem
    Friend WithEvents CityList As System.Windows.Forms.ListBox
End Class
