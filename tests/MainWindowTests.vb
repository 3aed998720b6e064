''' <summary>
''' Each test runs on the single UI thread through OnUi and starts from Reset's empty registry and
''' program folder. It seeds cities and settings, then builds the main window through the program's
''' own start with NewMainWindow. The test then acts on the window's menus, tab strip or message
''' loop. It checks the menu state, the registry values read back with GetSetting, and the city
''' pages written under the Splendid skin folder.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Sub Start_BuildsTheCityMenuWithTheActiveCityChecked_AndUpdatesWhenAsked()
        OnUi(Sub()
                 Reset()
                 ' A city line is the name, two spaces and the code in brackets, and the menu
                 ' shows each line unchanged after Add New City and its separator.
                 SetCities("Springfield, IL  [USIL1117]", "Oslo, Norway  [NOXX0029]")
                 ' The stored city name keeps the two spaces that come before the bracket in its
                 ' city line.
                 SetActiveCity("Oslo, Norway  ", "NOXX0029")
                 ' With UpdateOnStartup set, showing the window is enough to write Oslo's
                 ' Current.html, with no Update pressed.
                 SaveSetting("General", "UpdateOnStartup", "True")

                 Dim main = NewMainWindow()

                 Dim items = main.MenuChangeActiveCity.MenuItems
                 Assert.Equal({"Add New City...", "-", "Springfield, IL  [USIL1117]", "Oslo, Norway  [NOXX0029]"},
                              items.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
                 Assert.False(items(2).Checked)
                 Assert.True(items(3).Checked)
                 ' The browser must start at or below the bottom edge of the tab strip.
                 Assert.True(main.Tabs.Bottom <= main.WebBrowser.Top, "the page view covers the tab strip")
                 Assert.Contains("Oslo, Norway", Page("NOXX0029", "Current.html"))
             End Sub)
    End Sub

    <Fact>
    Sub Tabs_FollowClicksAndArrowKeysWrapping_AndTheLastTabIsSavedOnClose()
        OnUi(Sub()
                 Reset()
                 Dim main = NewMainWindow()
                 ' A key press reaches the focused tab strip as a WM_KEYDOWN message, as a real one does.
                 Dim press = Sub(key As Keys) GetType(TabControl).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(main.Tabs, {Message.Create(main.Tabs.Handle, &H100, New IntPtr(key), IntPtr.Zero)})

                 ' Setting the index from code is enough to update lastClickedTab, a Short, hence
                 ' the 2S literal.
                 main.Tabs.SelectedIndex = 2
                 Assert.Equal(2S, main.lastClickedTab)
                 main.Tabs.SelectedIndex = 0
                 ' From the first tab, Left wraps round to the last one, index 5.
                 press(Keys.Left)
                 Assert.Equal(5, main.Tabs.SelectedIndex)
                 press(Keys.Right)
                 Assert.Equal(0, main.Tabs.SelectedIndex)
                 press(Keys.Right)
                 Assert.Equal(0, main.Tabs.SelectedIndex)
                 press(Keys.Left)
                 Assert.Equal(5, main.Tabs.SelectedIndex)

                 ' Closing the window stores the selected tab under Settings\LastTab.
                 main.Close()
                 Assert.Equal("5", GetSetting("Settings", "LastTab"))
             End Sub)
    End Sub

    <Fact>
    Sub ChangeActiveCity_SavesTheChoice_ChecksIt_AndRetrievesTheWeather()
        OnUi(Sub()
                 Reset()
                 SetCities("Springfield, IL  [USIL1117]", "Oslo, Norway  [NOXX0029]")
                 SetActiveCity("Springfield, IL  ", "USIL1117")
                 ' With AutoUpdate on, the page check at the end expects the menu choice alone to
                 ' download Oslo's weather.
                 SaveSetting("ActiveCity", "AutoUpdate", "True")
                 Dim main = NewMainWindow()

                 ' Item 3 is Oslo, since items 0 and 1 are Add New City and the separator.
                 main.MenuChangeActiveCity.MenuItems(3).PerformClick()

                 Assert.Equal("Oslo, Norway  ", GetSetting("ActiveCity", "City"))
                 Assert.Equal("NOXX0029", GetSetting("ActiveCity", "Code"))
                 ' The previous choice is kept under OldCity and OldCode.
                 Assert.Equal("Springfield, IL  ", GetSetting("ActiveCity", "OldCity"))
                 Assert.Equal("USIL1117", GetSetting("ActiveCity", "OldCode"))
                 Assert.False(main.MenuChangeActiveCity.MenuItems(2).Checked)
                 Assert.True(main.MenuChangeActiveCity.MenuItems(3).Checked)
                 ' The page shows the stored city name in bold, without its trailing spaces.
                 Assert.Contains("<b>Oslo, Norway</b>", Page("NOXX0029", "Current.html"))
             End Sub)
    End Sub

    <Fact>
    Sub About_ShowsItsBox_AndExitEndsTheMessageLoop()
        OnUi(Sub()
                 Reset()
                 Dim main = NewMainWindow()
                 ' The About box is modal, so the timer that presses OK is armed before the click,
                 ' and the click returns only after that press.
                 Dim about = AnswerBox("OK")
                 main.MenuAbout.PerformClick()
                 Assert.True(about.Value)

                 ' Application.Run blocks in its own loop, so Exit is clicked from a timer tick
                 ' once main is visible, and the loop returning shows that Exit ended it.
                 Dim exitClicked = WhenOpen(Function(f) f Is main, Sub(f) main.MenuExit.PerformClick())
                 Application.Run(main)
                 Assert.True(exitClicked.Value)
                 Assert.False(main.Visible)
             End Sub)
    End Sub

End Class
