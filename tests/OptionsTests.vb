''' <summary>
''' The options window is tested one tab at a time, each test on the UI thread through OnUi after
''' Reset. Most tests open frmOptions modelessly, change its controls, close it and read the
''' registry back. Several then call UpdateCity so that the pages written for a city show the effect
''' of the saved choice. Check boxes are flipped with ClickOn, not by setting Checked, so their
''' CheckStateChanged handlers run under Mono. The cities test instead opens the window modally from
''' the main menu and works inside it from WhenOpen timers.
''' </summary>
Public Class OptionsTests

    ''' <summary>
    ''' Show rather than ShowDialog returns at once, so each caller must close the window itself.
    ''' </summary>
    Private Shared Function OpenOptions() As frmOptions
        Dim options As New frmOptions
        options.Show()
        Return options
    End Function

    <Fact>
    Sub GeneralTab_LoadsAndSavesTheCheckBoxes_WhichChangeThePages()
        OnUi(Sub()
                 Reset()
                 ' Only UpdateOnStartup is seeded, so the other boxes show their defaults:
                 ' LastUpdated on and 24-hour off.
                 SaveSetting("General", "UpdateOnStartup", "True")
                 Dim options = OpenOptions()
                 Assert.True(options.CheckBoxUpdateOnStartup.Checked)
                 Assert.False(options.CheckBox24Hour.Checked)
                 Assert.True(options.CheckBoxLastUpdated.Checked)
                 ' Each click flips one box: UpdateOnStartup goes off, while 24-hour and
                 ' LastDownloaded go on.
                 ClickOn(options.CheckBoxUpdateOnStartup)
                 ClickOn(options.CheckBox24Hour)
                 ClickOn(options.CheckBoxLastDownloaded)
                 options.Close()

                 Assert.Equal("False", GetSetting("General", "UpdateOnStartup"))
                 Assert.Equal("True", GetSetting("General", "24HourFormat"))
                 ' LastUpdated was left untouched, yet it still reads back as True.
                 Assert.Equal("True", GetSetting("General", "LastUpdated"))
                 UpdateCity("Oslo, Norway", "NOXX0029")
                 Dim current = Page("NOXX0029", "Current.html")
                 ' With the 24-hour format the update time from the feed data shows as 1550, and
                 ' LastDownloaded adds today's date in MM/dd/yyyy form.
                 Assert.Contains("Updated 12/15/26 @ 1550<BR>", current)
                 Assert.Contains("Downloaded " & Date.Today.ToString("MM/dd/yyyy") & " ", current)
                 Assert.Contains("<td>Tue 1600</td>", Page("NOXX0029", "Hourly.html"))
             End Sub)
    End Sub

    <Fact>
    Sub CitiesTab_AddsEditsAndRemovesCities_ThenTheMainWindowFollows()
        OnUi(Sub()
                 Reset()
                 ' The city list starts empty, beside a page folder for USMO0828 that removing
                 ' that city must delete.
                 SetCities()
                 Directory.CreateDirectory(Path.Combine(AppPath(), "Skins", "Forecasts", "Splendid", "USMO0828"))
                 Dim main = NewMainWindow()
                 ' Each flag is set inside the options handler and read only after the modal
                 ' window has closed.
                 Dim cancelled, searched, added, edited, removed As Runtime.CompilerServices.StrongBox(Of Boolean)

                 ' Add New City opens the options window modally, so everything inside it runs
                 ' from this timer handler while the window's loop is running.
                 Dim seen = WhenOpen(Function(f) TypeOf f Is frmOptions,
                     Sub(f)
                         Dim options = CType(f, frmOptions)
                         ' Opened from Add New City, the window starts on tab 1, the cities tab.
                         Assert.Equal(1, options.Tabs.SelectedIndex)
                         ' The first search window is cancelled, so no city may be added.
                         cancelled = WhenOpen(Function(s) TypeOf s Is frmSearch, Sub(s) CType(s, frmSearch).MenuCancel.PerformClick())
                         options.ButtonAddCity.PerformClick()
                         Assert.Equal(0, options.ComboCity.Items.Count)
                         ' The feed's city search matches "spring" anywhere in a name, ignoring
                         ' case, and result 1 is Springfield, MO.
                         searched = WhenOpen(Function(s) TypeOf s Is frmSearch,
                             Sub(s)
                                 Dim search = CType(s, frmSearch)
                                 search.SearchBox.Text = "spring"
                                 search.ButtonSearch.PerformClick()
                                 search.CityList.SelectedIndex = 1
                                 search.MenuOK.PerformClick()
                             End Sub)
                         options.ButtonAddCity.PerformClick()
                         ' The new entry takes the name-and-code form, and the edit and remove
                         ' buttons become usable once a city is selected.
                         Assert.Equal("Springfield, MO  [USMO0828]", options.ComboCity.Text)
                         Assert.True(options.ButtonEditCity.Enabled AndAlso options.ButtonRemoveCity.Enabled)
                         ' Adding by code uses the typed code as the name too.
                         added = AnswerBox("OK", "NOXX0029")
                         options.ButtonAddCode.PerformClick()
                         Assert.Equal("NOXX0029  [NOXX0029]", options.ComboCity.Text)
                         ' The rename acts on the entry just added, so NOXX0029 becomes Oslo.
                         edited = AnswerBox("OK", "Oslo")
                         options.ButtonEditCity.PerformClick()
                         ' Index 0 is Springfield, MO here, and after Yes its removal also deletes
                         ' its page folder.
                         options.ComboCity.SelectedIndex = 0
                         removed = AnswerBox("Yes")
                         options.ButtonRemoveCity.PerformClick()
                         options.ComboCity.SelectedIndex = 0
                         ' AutoUpdate is turned on, and afterwards Oslo's page is expected to
                         ' exist because it became the active city.
                         ClickOn(options.CheckBoxAutoUpdate)
                         options.Close()
                     End Sub)
                 ' This call blocks until the options window closes.
                 main.MenuAddNewCity.PerformClick()

                 Assert.True(seen.Value AndAlso cancelled.Value AndAlso searched.Value AndAlso added.Value AndAlso edited.Value AndAlso removed.Value)
                 ' One line is left in the file, in the same name-and-code form that the menu
                 ' shows.
                 Assert.Equal({"Oslo  [NOXX0029]"}, File.ReadAllLines(Path.Combine(AppPath(), "CityCode.cmb")))
                 Assert.False(Directory.Exists(Path.Combine(AppPath(), "Skins", "Forecasts", "Splendid", "USMO0828")))
                 Assert.Equal("Oslo  ", GetSetting("ActiveCity", "City"))
                 Assert.Equal("NOXX0029", GetSetting("ActiveCity", "Code"))
                 Assert.Equal("True", GetSetting("ActiveCity", "AutoUpdate"))
                 Dim items = main.MenuChangeActiveCity.MenuItems
                 ' The menu holds two fixed items plus the one city.
                 Assert.Equal(3, items.Count)
                 Assert.Equal("Oslo  [NOXX0029]", items(2).Text)
                 Assert.True(items(2).Checked)
                 Assert.Contains("<b>Oslo</b>", Page("NOXX0029", "Current.html"))
             End Sub)
    End Sub

    <Fact>
    Sub UnitsTab_LoadsAndSavesTheChoices()
        OnUi(Sub()
                 Reset()
                 ' Units are stored as short codes, while the combos show names such as Celsius.
                 SaveSetting("Conversion", "Temp", "C")
                 SaveSetting("Conversion", "Bar", "kPa")
                 Dim options = OpenOptions()
                 Assert.Equal("Celsius", options.ComboTemp.Text)
                 Assert.Equal("kPa", options.ComboBar.Text)
                 Assert.Equal("mph", options.ComboWind.Text)
                 ' Temperature index 0 saves as F, wind index 4 as bft and precipitation index 2
                 ' as mm, as the reads below check.
                 options.ComboTemp.SelectedIndex = 0
                 options.ComboWind.SelectedIndex = 4
                 options.ComboPre.SelectedIndex = 2
                 ClickOn(options.CheckBoxDisplayDegrees)
                 ClickOn(options.CheckBoxDisplayTenths)
                 options.Close()

                 Assert.Equal("F", GetSetting("Conversion", "Temp"))
                 Assert.Equal("bft", GetSetting("Conversion", "Wind"))
                 Assert.Equal("mm", GetSetting("Conversion", "Pre"))
                 ' Bar was not touched and keeps its seeded value.
                 Assert.Equal("kPa", GetSetting("Conversion", "Bar"))
                 Assert.Equal("True", GetSetting("Conversion", "WindInDegrees"))
                 Assert.Equal("True", GetSetting("Conversion", "UseTenths"))
             End Sub)
    End Sub

    <Fact>
    Sub MapTab_SavesTypeAndWidth_ForTheMapPage()
        OnUi(Sub()
                 Reset()
                 Dim options = OpenOptions()
                 ' With no setting stored, the map type defaults to Satellite and the width to
                 ' 210.
                 Assert.Equal("Satellite", options.ComboMapType.Text)
                 Assert.Equal("210", options.ComboMapWidth.Text)
                 options.ComboMapType.SelectedIndex = 0
                 options.ComboMapWidth.SelectedIndex = 5
                 options.Close()
                 Assert.Equal("Radar", GetSetting("Map", "Type"))

                 ' The second visit changes only the type, to index 1, and the map page then shows
                 ' the ussat map at the width chosen at index 5, 150.
                 options = OpenOptions()
                 options.ComboMapType.SelectedIndex = 1
                 options.Close()
                 UpdateCity("Oslo, Norway", "NOXX0029")
                 Dim map = Page("NOXX0029", "Map.html")
                 Assert.Contains("?map=ussat&", map)
                 Assert.Contains("WIDTH=""150"" HEIGHT=""150""", map)
             End Sub)
    End Sub

    <Fact>
    Sub AlertsTab_AddsAndRemovesFilterWords_AndTheModeFiltersTheAlerts()
        OnUi(Sub()
                 Reset()
                 ' A stored filter word shows in the list wrapped in quotes, and Ignore is the
                 ' mode selected.
                 SaveSetting("SevereAlert", "Filter", "hail")
                 Dim options = OpenOptions()
                 Assert.Equal({"""hail"""}, options.ListFilter.Items.Cast(Of String).ToArray())
                 Assert.True(options.RadioFilterIgnore.Checked)
                 options.Tabs.SelectedIndex = 4
                 ' The remove button takes out hail, the only entry, with no box to answer.
                 options.ButtonFilterRemove.PerformClick()
                 ' The typed quote is dropped, so the saved filter reads flood.
                 Dim added = AnswerBox("OK", "flo""od")
                 options.ButtonFilterAdd.PerformClick()
                 Assert.True(added.Value)
                 ' In Show mode only alerts that contain a filter word stay, so the Springfield
                 ' page links a single alert, the flood warning.
                 options.RadioFilterShow.Checked = True
                 options.Close()

                 Assert.Equal("flood", GetSetting("SevereAlert", "Filter"))
                 Assert.Equal("True", GetSetting("SevereAlert", "ShowFilteredWords"))
                 UpdateCity("Springfield, IL", "USIL1117")
                 Dim alert = Page("USIL1117", "Alert.html")
                 Assert.Equal(1, Count(alert, "<A HREF"))
                 Assert.Contains(">Flood warning", alert)
             End Sub)
    End Sub

    <Fact>
    Sub SkinsTab_ListsTheFolders_AndSavesHoursAndDays()
        OnUi(Sub()
                 Reset()
                 Dim options = OpenOptions()
                 ' Only one skin and one icon set are offered, and Splendid is preselected.
                 Assert.Equal({"Splendid"}, options.ComboForecastSkins.Items.Cast(Of String).ToArray())
                 Assert.Equal({"NY Times"}, options.ComboForecastIcons.Items.Cast(Of String).ToArray())
                 Assert.Equal("Splendid", options.ComboForecastSkins.Text)
                 Assert.Equal(12D, options.DisplayHours.Value)
                 ' The spin values are saved as the strings "24" and "10".
                 options.DisplayHours.Value = 24
                 options.DisplayDays.Value = 10
                 options.Close()

                 Assert.Equal("24", GetSetting("Skins", "DisplayHours"))
                 Assert.Equal("10", GetSetting("Skins", "DisplayDays"))
                 Assert.Equal("NY Times", GetSetting("Skins", "Icons"))
                 UpdateCity("Oslo, Norway", "NOXX0029")
                 ' The pages follow the saved counts: 24 hour rows, 10 day rows and twenty
                 ' paragraphs in the detailed page, and the hour count is also stored under
                 ' Hourly\Count.
                 Assert.Equal(24, Count(Page("NOXX0029", "Hourly.html"), "<tr>"))
                 Assert.Equal(10, Count(Page("NOXX0029", "Daily.html"), "<tr>"))
                 Assert.Equal(20, Count(Page("NOXX0029", "Detailed.html"), "<p>"))
                 Assert.Equal("24", GetSetting("Hourly", "Count"))
             End Sub)
    End Sub

    <Fact>
    Sub DataTab_ShowsKBAndMB_AndResetSetsZeros()
        OnUi(Sub()
                 Reset()
                 ' Amounts are stored in KB, so 300 shows as 300 KB and 1536 as 1.5 MB, that is
                 ' 1536 / 1024.
                 SaveSetting("Data", "Today", "300")
                 SaveSetting("Data", "ThisMonth", "1536")
                 Dim options = OpenOptions()
                 Dim shown = Function() options.ListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ": " & i.SubItems(1).Text).ToArray()
                 Assert.Equal({"Today: 300 KB", "This Month: 1.5 MB", "Last Month: 0 KB"}, shown())
                 options.Tabs.SelectedIndex = 6
                 ' Clearing shows every row as 0 KB and writes 0 to the registry at once, before
                 ' the window closes.
                 options.ButtonClearStats.PerformClick()
                 Assert.Equal({"Today: 0 KB", "This Month: 0 KB", "Last Month: 0 KB"}, shown())
                 Assert.Equal("0", GetSetting("Data", "ThisMonth"))
                 options.Close()
             End Sub)
    End Sub

End Class
