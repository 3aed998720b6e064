' Main form of a mobile weather viewer: it downloads a weather feed for the active city, turns it
' into HTML pages from the chosen skin's templates and shows the page for the selected tab in a
' browser control. RetrieveWeather is the core path: it reads settings, downloads two feeds, hands
' the text to the Process routines, then to ParseForecastFile per page, and finally
' ReloadWebBrowser. The city menu, options dialogs and tab handlers all funnel into
' ReloadRetrieveWeather or ReloadWebBrowser. The module-level frmMainOpen flag keeps tab events
' from loading pages until the form has finished loading.
Imports System.IO

Public Class frmMain
    ''' <summary>
    ''' Index of the last tab chosen, updated only after the form has finished loading.
    ''' </summary>
    Public lastClickedTab As Short
    Public cityWasChanged As Boolean

    ''' <summary>
    ''' Key value and time of the last arrow press, used by frmMain_KeyDown to drop repeats within
    ''' one clock second.
    ''' </summary>
    Private lastKeyDown As Integer
    Private lastKeyTime As Date

    ''' <summary>
    ''' Rebuilds the city submenu from CityCode.cmb, one line per city, and checks the line that
    ''' matches the active city; nothing changes when the file is missing.
    ''' </summary>
    Public Sub RefreshCityMenu()
        If New FileInfo(AppPath() + "\CityCode.cmb").Exists Then
            Dim fileName As String = AppPath() + "\CityCode.cmb"
            Dim activeCode As String
            Dim activeCity As String
            Dim sep As Boolean
            activeCode = GetSetting("ActiveCity", "Code")
            activeCity = GetSetting("ActiveCity", "City")

            ' Labels take the form "City[Code]" unless city and code are equal, the same form
            ' MenuChangeActiveCity_Click splits, so the checked item can be found by plain text
            ' comparison.
            If activeCity <> activeCode Then
                activeCity = activeCity + "[" + activeCode + "]"
            End If

            ' The first item is kept and every later one removed, so repeated calls don't stack
            ' duplicate cities.
            While Not MenuChangeActiveCity.MenuItems.Count = 1
                MenuChangeActiveCity.MenuItems.RemoveAt(1)
            End While

            With New StreamReader(fileName)
                While Not .EndOfStream
                    DoEvents()
                    Dim currentCity As MenuItem
                    ' A single separator goes in before the first city and only if the file has at
                    ' least one line.
                    If Not sep Then
                        currentCity = New MenuItem
                        currentCity.Text = "-"
                        MenuChangeActiveCity.MenuItems.Add(currentCity)
                        AddHandler currentCity.Click, AddressOf MenuChangeActiveCity_Click
                        sep = True
                    End If
                    currentCity = New MenuItem
                    currentCity.Text = .ReadLine
                    If currentCity.Text = activeCity Then currentCity.Checked = True
                    MenuChangeActiveCity.MenuItems.Add(currentCity)
                    AddHandler currentCity.Click, AddressOf MenuChangeActiveCity_Click
                End While
                .Close()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Shows the message and lets pending events run so it paints before the next slow step.
    ''' </summary>
    Private Sub UpdateStatus(ByVal statusText As String)

        StatusMessage.Text = statusText
        DoEvents()

    End Sub

    ''' <summary>
    ''' Fills the bar and leaves the panel up for a pause so the final message can be read before it
    ''' hides.
    ''' </summary>
    Private Sub FreezeUpdateBar()
        UpdateBar.Value = UpdateBar.Maximum
        Timeout(3)
        StatusPanel.Visible = False
    End Sub

    Private Sub IncrementUpdateBar()
        UpdateBar.Value = UpdateBar.Value + 1
    End Sub

    Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        Application.Exit()
    End Sub

    Private Sub MenuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAbout.Click
        MsgBox( _
            "Weather Watcher 1.0.17" + vbNewLine + _
            "Mobile Edition" + vbNewLine + vbNewLine + _
            "© 2009 Jane Example" + vbNewLine + _
            "www.examplesoft.example", , "About")
    End Sub

    Private Sub MenuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuRefresh.Click
        RetrieveWeather()
    End Sub

    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SaveSetting("Settings", "LastTab", Tabs.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Downloads, processes and renders the forecast pages for the active city, driving the status
    ''' panel as it goes. Any text of 100 characters or fewer is treated as an error message and
    ''' shown instead.
    ''' </summary>
    Public Sub RetrieveWeather()
        Dim cityCode, forecastsSkin As String
        Dim data1, data2 As String
        Dim statusMsg As String = ""

        ' Clearing the flags first keeps a failure from an earlier run from skipping pages this
        ' time.
        currentFailed = False : hourlyFailed = False : dailyFailed = False


        Dim displayHours As String = GetSetting("Skins", "DisplayHours") : Dim displayDays As String = GetSetting("Skins", "DisplayDays")
        ' Empty settings fall back to 12 hours and 7 days, which go straight into the feed's query
        ' string.
        If Len(displayHours) = 0 Then displayHours = "12"
        If Len(displayDays) = 0 Then displayDays = "7"

        ' Menus and tabs stay disabled while status updates let events run, so a second refresh or
        ' tab switch can't start mid-run; every exit path re-enables them.
        MenuRefresh.Enabled = False : MenuMenu.Enabled = False : Tabs.Enabled = False

        ' A panel wider than the client area is shrunk to 85% of it, then centred.
        If Not StatusPanel.Width <= ClientSize.Width Then StatusPanel.Width = ClientSize.Width * 0.85
        ' With a 240x320 client and a 300x60 panel, the width becomes 204, Top is 160-30=130 and
        ' Left is 120-102=18.
        StatusPanel.Top = ClientSize.Height / 2 - (StatusPanel.Height / 2) : StatusPanel.Left = ClientSize.Width / 2 - (StatusPanel.Width / 2)
        UpdateBar.Value = 0 : StatusPanel.Visible = True
        UpdateStatus("Downloading weather data...")

        cityCode = GetSetting("ActiveCity", "Code")
        If Len(cityCode) <> 0 Then
            data1 = DownloadData("http://desktopfw.weather.com/weather/local/" + cityCode + "?&hbhf=" + displayHours + "&cc=%2A&dayf=" + displayDays + "&ut=F&ud=M&ur=I&us=M&up=I&fwiam=100&dayd=0")
            ' The feed must contain a DNAM tag, matched in any case. Otherwise the text becomes a
            ' status message that fails the length check below; a lost connection keeps its own.
            If InStr(UCase(data1), "<DNAM>") = 0 And data1 <> "Cannot find Internet connection!" Then
                data1 = "Weather data is currently not available!"
            End If
        Else
            data1 = "Active city has not been selected!"
        End If

        ' Every message set above is shorter than 100 characters, so only real feed text passes;
        ' "Weather data is currently not available!" is 40 and goes to the Else branch.
        If Len(data1) > 100 Then
            IncrementUpdateBar()
            ' The second request asks for no daily forecast and only the detailed days, feeding
            ' ProcessDetailed.
            data2 = DownloadData("http://desktopfw.weather.com/weather/local/" + cityCode + "?&dayf=0&dayd=" + displayDays + "&ut=F&ud=M&ur=I&us=M&up=I")
            UpdateStatus("Processing weather data...")
            IncrementUpdateBar()
            forecastsSkin = GetForecastsSkin()
            ' Generated pages go in a folder per city under the skin, so cities don't overwrite
            ' each other's output.
            CreateDirectory(AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\" + cityCode)

            ' Each section is processed only when its tag appears in the feed; the bar advances
            ' whether or not it does.
            If InStr(data1, "<loc") <> 0 Then
                ProcessCurrent(data1)
            End If
            IncrementUpdateBar()
            If InStr(data1, "<dayf>") <> 0 Then
                ProcessDaily(data1)
            End If
            IncrementUpdateBar()
            If InStr(data1, "<hbhf>") <> 0 Then
                ProcessHourly(data1)
            End If
            IncrementUpdateBar()
            If InStr(data2, "<dayd>") <> 0 Then
                ProcessDetailed(data2)
            End If

            ' Only when current, hourly and daily have all failed does the run stop early;
            ' otherwise any page whose part succeeded is still built.
            If currentFailed = True And hourlyFailed = True And dailyFailed = True Then
                UpdateStatus("Could not retrieve weather!")
                FreezeUpdateBar()
                MenuRefresh.Enabled = True : MenuMenu.Enabled = True : Tabs.Enabled = True
                Exit Sub
            End If

            IncrementUpdateBar()
            UpdateStatus("Parsing weather data...")

            ' Current and Map pages both depend on the current-conditions part, so one flag
            ' governs both.
            If currentFailed = False Then
                ' Each page pairs a .wtp template in the skin folder with an output .html in the
                ' city folder.
                Dim forecastFileWtp As String = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\Current.wtp"
                Dim forecastFileHtml As String = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\" + cityCode + "\Current.html"
                ParseForecastFile(forecastFileWtp, forecastFileHtml, "Current")

                forecastFileWtp = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\Map.wtp"
                forecastFileHtml = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\" + cityCode + "\Map.html"
                ParseForecastFile(forecastFileWtp, forecastFileHtml, "Map")
            End If

            IncrementUpdateBar()
            If hourlyFailed = False Then
                Dim forecastFileWtp As String = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\Hourly.wtp"
                Dim forecastFileHtml As String = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\" + cityCode + "\Hourly.html"
                ParseForecastFile(forecastFileWtp, forecastFileHtml, "Hourly")
            End If

            IncrementUpdateBar()
            If dailyFailed = False Then
                Dim forecastFileWtp As String = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\Daily.wtp"
                Dim forecastFileHtml As String = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\" + cityCode + "\Daily.html"
                ParseForecastFile(forecastFileWtp, forecastFileHtml, "Daily")
            End If

            IncrementUpdateBar()
            If detailedFailed = False Then
                Dim forecastFileWtp As String = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\Detailed.wtp"
                Dim forecastFileHtml As String = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\" + cityCode + "\Detailed.html"
                ParseForecastFile(forecastFileWtp, forecastFileHtml, "Detailed")
            End If

            IncrementUpdateBar()
            If detailedFailed = False Then
                Dim forecastFileWtp As String = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\Alert.wtp"
                Dim forecastFileHtml As String = AppPath() + "\Skins\Forecasts\" + forecastsSkin + "\" + cityCode + "\Alert.html"
                ParseForecastFile(forecastFileWtp, forecastFileHtml, "Alert")
            End If

            IncrementUpdateBar()
            ' The page for whichever tab is selected is reloaded, since it may have just been
            ' rewritten.
            ReloadWebBrowser()
            Timeout(0.2)
            StatusPanel.Visible = False
        Else
            UpdateStatus(data1)
            FreezeUpdateBar()
        End If

        MenuRefresh.Enabled = True : MenuMenu.Enabled = True : Tabs.Enabled = True
    End Sub

    ''' <summary>
    ''' Maps the tab index to its page: 0 Current, 1 Hourly, 2 Daily, 3 Detailed, 4 Map, 5 Alert.
    ''' The browser navigates only if that file exists, so a city never retrieved leaves the view
    ''' unchanged, and any error ends quietly in the Catch.
    ''' </summary>
    Private Sub ReloadWebBrowser()
        Try
            Dim cityCode As String = GetSetting("ActiveCity", "Code")
            Dim showFile As String = ""

            Select Case Tabs.SelectedIndex
                Case 0
                    showFile = AppPath() + "\Skins\Forecasts\" + GetForecastsSkin + "\" + cityCode + "\Current.html"
                Case 1
                    showFile = AppPath() + "\Skins\Forecasts\" + GetForecastsSkin + "\" + cityCode + "\Hourly.html"
                Case 2
                    showFile = AppPath() + "\Skins\Forecasts\" + GetForecastsSkin + "\" + cityCode + "\Daily.html"
                Case 3
                    showFile = AppPath() + "\Skins\Forecasts\" + GetForecastsSkin + "\" + cityCode + "\Detailed.html"
                Case 4
                    showFile = AppPath() + "\Skins\Forecasts\" + GetForecastsSkin + "\" + cityCode + "\Map.html"
                Case 5
                    showFile = AppPath() + "\Skins\Forecasts\" + GetForecastsSkin + "\" + cityCode + "\Alert.html"
            End Select

            Dim fi As FileInfo = New FileInfo(showFile)
            If fi.Exists Then
                WebBrowser.Navigate(New Uri(showFile))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim selectNewTab As Short

        Select Case e.KeyCode
            Case Keys.Left, Keys.Right
                ' A repeat of the same arrow key within the same clock second is ignored, so a held
                ' key doesn't race through the tabs. The key is handled here, so the tab strip
                ' doesn't move once more on the same press.
                e.Handled = True
                If (lastKeyDown = e.KeyValue) AndAlso DateDiff(DateInterval.Second, lastKeyTime, Date.Now) = 0 Then Exit Sub
                lastKeyDown = e.KeyValue : lastKeyTime = Date.Now
            Case Else
                Exit Sub
        End Select

        ' Tabs wrap both ways: with six tabs, Left on tab 0 selects 5 and Right on tab 5 selects
        ' 0.
        Select Case e.KeyCode
            Case Keys.Left
                selectNewTab = Tabs.SelectedIndex - 1
                ' The index wraps around the tabs.
                If selectNewTab < 0 Then selectNewTab = Tabs.TabCount - 1
            Case Keys.Right
                selectNewTab = Tabs.SelectedIndex + 1
                If selectNewTab > Tabs.TabCount - 1 Then selectNewTab = 0
        End Select
        Tabs.SelectedIndex = selectNewTab

        ' Focus returns to the browser so the next arrow press reaches the form again.
        WebBrowser.Focus()
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form is shown and painted before the city menu, page load and optional download,
        ' which may be slow.
        Me.Visible = True : DoEvents()

        RefreshCityMenu()
        ReloadWebBrowser()

        If GetSetting("General", "UpdateOnStartup") = "True" Then RetrieveWeather()
        ' The stored ieMakeFit value is written to the browser's MakeFit registry entry unless it
        ' is "1".
        If ieMakeFit <> "1" Then SaveSettingAny("HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\Main", "MakeFit", ieMakeFit)

        ' Set last, so tab changes made during loading don't trigger page reloads.
        frmMainOpen = True
    End Sub

    Private Sub MenuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOptions.Click
        Dim frmOptionAux As New frmOptions
        frmOptionAux.ShowDialog()

        ' The dialog's flag is read before Dispose; a retrieve or reload follows only when the
        ' options asked for it.
        If frmOptionAux.needToRetrieveWeather Then ReloadRetrieveWeather()
        frmOptionAux.Dispose()
    End Sub

    Private Sub Tabs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tabs.SelectedIndexChanged
        ' In this single-line If both statements depend on frmMainOpen, so lastClickedTab isn't
        ' touched during loading.
        If (frmMainOpen) Then ReloadWebBrowser() : lastClickedTab = Tabs.SelectedIndex
    End Sub

    Private Sub MenuAddNewCity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAddNewCity.Click
        Dim frmOptionAux As New frmOptions
        ' Opens the options dialog straight on its second tab.
        frmOptionAux.Tabs.SelectedIndex = 1 : frmOptionAux.ShowDialog()

        If frmOptionAux.needToRetrieveWeather Then ReloadRetrieveWeather()
        frmOptionAux.Dispose()
    End Sub

    ''' <summary>
    ''' Only the first checked item is cleared, so at most one check is expected in the menu.
    ''' </summary>
    Private Sub UncheckSelectedCity()
        For i As Integer = 0 To MenuChangeActiveCity.MenuItems.Count - 1
            If MenuChangeActiveCity.MenuItems(i).Checked Then
                MenuChangeActiveCity.MenuItems(i).Checked = False : Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Switches the active city to the clicked menu item, saving the previous city and code as the
    ''' Old values before the new ones.
    ''' </summary>
    Private Sub MenuChangeActiveCity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuChangeActiveCity.Click
        Dim activeCode As String
        Dim activeCity As String
        Dim locCode As String
        Dim locCity As String
        Dim cityMenuItem As MenuItem
        Dim tmp As Integer

        cityMenuItem = CType(sender, MenuItem)
        activeCity = GetSetting("ActiveCity", "City")
        activeCode = GetSetting("ActiveCity", "Code")

        locCity = "" : locCode = ""
        ' For "Alpha[AB123]" the bracket is at 6, so the city is Mid(1,5)="Alpha" and the code is
        ' Mid(7, 12-6-1=5)="AB123", dropping the closing bracket. With no bracket, city and code
        ' are both the whole text.
        tmp = InStr(1, cityMenuItem.Text, "[", CompareMethod.Binary)
        Select Case tmp
            Case 0
                locCity = cityMenuItem.Text
                locCode = cityMenuItem.Text
            Case Is > 0
                locCity = Mid$(cityMenuItem.Text, 1, tmp - 1)
                locCode = Mid$(cityMenuItem.Text, tmp + 1, Len(cityMenuItem.Text) - tmp - 1)
        End Select

        ' Nothing is saved unless both the city and the code differ from the active ones, so
        ' clicking the checked item does nothing.
        If locCity <> activeCity Then
            If locCode <> activeCode Then
                UncheckSelectedCity()
                SaveSetting("ActiveCity", "OldCity", activeCity)
                SaveSetting("ActiveCity", "OldCode", activeCode)
                SaveSetting("ActiveCity", "City", locCity)
                SaveSetting("ActiveCity", "Code", locCode)

                DoEvents()
                cityMenuItem.Checked = True
                ReloadRetrieveWeather()
            End If
        End If

        cityMenuItem = Nothing
    End Sub

    ''' <summary>
    ''' With AutoUpdate on, a change triggers a fresh download; otherwise only the already built
    ''' page for the tab is shown.
    ''' </summary>
    Private Sub ReloadRetrieveWeather()
        If GetSetting("ActiveCity", "AutoUpdate") = "True" Then
            RetrieveWeather()
        Else
            ReloadWebBrowser()
        End If
    End Sub

End Class
