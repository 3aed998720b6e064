''' <summary>
''' Exercises the weather update end to end: UpdateCity fetches the feed for a city code, and Page
''' reads back the HTML files written for it. Each page's text is checked for values, row counts and
''' unit conversions. Unit and alert settings stored with SaveSetting before an update change what
''' the pages show. Smaller tests call the converters, template parsers and alert processing
''' directly. The last ones make the feed absent, broken or unknown, and check the messages shown in
''' the window and the download counters.
''' </summary>
Public Class UpdateTests

    <Fact>
    Sub Update_WritesTheSixPagesOfTheActiveCity()
        OnUi(Sub()
                 Reset()
                 Dim main = UpdateCity("Springfield, IL", "USIL1117")

                 ' A finished update hides the status panel and leaves the progress bar at its
                 ' maximum.
                 Assert.False(main.StatusPanel.Visible)
                 Assert.Equal(main.UpdateBar.Maximum, main.UpdateBar.Value)
                 ' Pages are written under a folder named by the city code: Current, Hourly,
                 ' Daily, Detailed, Map and Alert, plus one numbered AlertN page per shown alert.
                 Dim current = Page("USIL1117", "Current.html")
                 Assert.Contains("<b>Springfield, IL</b>", current)
                 Assert.Contains("Temperature: 68&deg;F", current)
                 Assert.Contains("Wind: W 12 mph gusting to 20 mph", current)
                 Assert.Contains("Barometer: 30.12 inches and rising", current)
                 Assert.Contains("Updated 12/15/26 @ 3:50 PM", current)
                 Dim hourly = Page("USIL1117", "Hourly.html")
                 ' Twelve hourly rows start at Tue 4 PM; the Wed 12 AM row shows the day label
                 ' changing past midnight.
                 Assert.Equal(12, Count(hourly, "<tr>"))
                 Assert.Contains("<td>Tue 4 PM</td>", hourly)
                 Assert.Contains("<td>Wed 12 AM</td>", hourly)
                 Dim daily = Page("USIL1117", "Daily.html")
                 ' Seven daily rows; each shows the high and then the wind in the same row.
                 Assert.Equal(7, Count(daily, "<tr>"))
                 Assert.Contains("<td>70&deg;F</td><td>W 8 mph</td>", daily)
                 Dim detailed = Page("USIL1117", "Detailed.html")
                 ' Fourteen narrative paragraphs, each headed by its period name in bold, then the
                 ' date.
                 Assert.Equal(14, Count(detailed, "<p>"))
                 Assert.Contains("<b>Tuesday Night</b> Dec 15<br>Clear. Low 45F. Winds W at 5 to 10 mph.", detailed)
                 ' The map page carries the location's latitude and longitude in its query text.
                 Assert.Contains("&lat=39.80&long=-89.64&w=210", Page("USIL1117", "Map.html"))
                 Dim alert = Page("USIL1117", "Alert.html")
                 ' Each alert link shows the alert's headline and points to its own page, numbered
                 ' in feed order.
                 Assert.Contains("<A HREF=""Alert1.html"">Flood warning for the sangamon river near riverton...</A>", alert)
                 Assert.Contains("<A HREF=""Alert2.html"">Winter storm watch in effect from thursday evening through friday afternoon...</A>", alert)
                 Assert.Contains("Minor flooding", Page("USIL1117", "Alert1.html"))
             End Sub)
    End Sub

    <Fact>
    Sub Update_ShowsMetricUnitsInThePages_TheNarrativeIncluded()
        OnUi(Sub()
                 Reset()
                 ' These settings are stored before UpdateCity, so the pages it writes use the
                 ' metric units.
                 SaveSetting("Conversion", "Temp", "C")
                 SaveSetting("Conversion", "Wind", "km/h")
                 SaveSetting("Conversion", "Vis", "km")
                 SaveSetting("Conversion", "Bar", "hPa")
                 SaveSetting("Conversion", "Pre", "cm")
                 SaveSetting("Conversion", "WindInDegrees", "True")
                 UpdateCity("Springfield, IL", "USIL1117")

                 Dim current = Page("USIL1117", "Current.html")
                 ' 68°F becomes (68 − 32) × 5/9 = 20°C.
                 Assert.Contains("Temperature: 20&deg;C", current)
                 ' WindInDegrees turns W into 270°. 12 mph × 1.609 = 19.3, shown as 19 km/h; the
                 ' 20 mph gust gives 32.2, shown as 32.
                 Assert.Contains("Wind: 270&deg; 19 km/h gusting to 32 km/h", current)
                 Assert.Contains("Visibility: 16.1 km", current)
                 ' 30.12 inches of mercury × 33.864 = 1019.98, rounded to 1020 hPa.
                 Assert.Contains("Barometer: 1020 hPa and rising", current)
                 Assert.Contains("<td>21&deg;C</td><td>270&deg; 13 km/h</td>", Page("USIL1117", "Daily.html"))
                 Dim detailed = Page("USIL1117", "Detailed.html")
                 ' The narrative text is converted too. A range keeps the unit on both ends, and
                 ' the sentence gap becomes a non-breaking space.
                 Assert.Contains("Partly cloudy.&nbsp; Highs near 20&deg;C and winds W at 16 km/h to 24 km/h.", detailed)
                 Assert.Contains("Low 7&deg;C.&nbsp; Winds W at 8 km/h to 16 km/h.", detailed)
                 ' The rainfall and snow figures match inches × 2.54 to one decimal; for example,
                 ' 2 to 4 inches gives 5.1 to 10.2 cm.
                 Assert.Contains("Rainfall around 2.5 cm.", detailed)
                 Assert.Contains("Rainfall around 0.6 cm.", detailed)
                 Assert.Contains("Rainfall near 1.3 cm.", detailed)
                 Assert.Contains("Rainfall less than 2.5 cm.", detailed)
                 Assert.Contains("Expect 5.1 to 10.2 cm of snow.", detailed)
             End Sub)
    End Sub

    <Fact>
    Sub UnitRules_ConvertEachUnitOfTheOptions()
        OnUi(Sub()
                 Reset()
                 ' 20 mph × 0.447 = 8.94, shown as 8.9 m/s, and × 0.869 = 17.4 knots. 20 mph lies
                 ' in Beaufort force 5, and 75 mph reaches the top force, 12.
                 Assert.Equal("8.9", ConvertWind("20", "m/s"))
                 Assert.Equal("17.4", ConvertWind("20", "kts"))
                 Assert.Equal("5", ConvertWind("20", "bft"))
                 Assert.Equal("12", ConvertWind("75", "bft"))
                 SaveSetting("Conversion", "Wind", "km/h")
                 ' ConvertDetailed reads the Wind setting itself. 5 mph becomes 8 km/h; 10 to 15
                 ' mph becomes 16 km/h to 24 km/h, with each end converted and labelled.
                 Assert.Equal("Winds E at 8 km/h.", ConvertDetailed("Winds E at 5 mph."))
                 Assert.Equal("Winds W at 16 km/h to 24 km/h.", ConvertDetailed("Winds W at 10 to 15 mph."))
                 SaveSetting("Conversion", "Wind", "bft")
                 ' In Beaufort, 5, 10 and 15 mph fall in forces 2, 3 and 4.
                 Assert.Equal("Winds E at 2 bft.", ConvertDetailed("Winds E at 5 mph."))
                 Assert.Equal("Winds W at 3 bft to 4 bft.", ConvertDetailed("Winds W at 10 to 15 mph."))
                 ' 30 inches × 25.4 = 762 mm; × 3.386 = 101.6 kPa; × 33.86 = 1015.9 mb.
                 Assert.Equal("762", ConvertBarometer("30", "mm"))
                 Assert.Equal("101.6", ConvertBarometer("30", "kPa"))
                 Assert.Equal("1015.9", ConvertBarometer("30", "mb"))
                 ' 1.2 inches × 25.4 = 30.48, shown to one decimal as 30.5 mm.
                 Assert.Equal("30.5", ConvertPrecipitation("1.2", "mm"))
                 SaveSetting("Conversion", "Temp", "C")
                 ' Low 45F becomes 7.2, shown as 7°C. This converter writes the degree sign
                 ' itself, where the pages show &deg;.
                 Assert.Equal("Showers tapering off.&nbsp; Low 7°C.", ConvertDetailed("Showers tapering off. Low 45F."))
                 ' Temperatures are whole numbers unless UseTenths is set: 15°F gives −9.4, shown
                 ' as −9, while 70°F and 31°F give 21.1 and −0.6.
                 Assert.Equal("-9", ConvertTemp("15"))
                 SaveSetting("Conversion", "UseTenths", "True")
                 Assert.Equal("21.1", ConvertTemp("70"))
                 Assert.Equal("-0.6", ConvertTemp("31"))
             End Sub)
    End Sub

    <Fact>
    Sub Templates_ALoopWithoutItsClosingTagIsLeftAsItIs()
        OnUi(Sub()
                 Reset()
                 Dim hourly = "[HOURLY LOOP COUNT=2][TEMPLATE][HOURLY TEMP][/TEMPLATE]"
                 ' Each loop parser returns its input unchanged when the closing loop tag is
                 ' missing.
                 Assert.Equal(hourly, ParseWeatherHourly(hourly))
                 Dim daily = "[DAILY LOOP COUNT=2][TEMPLATE][DAILY HI][/TEMPLATE]"
                 Assert.Equal(daily, ParseWeatherDaily(daily))
                 Dim detailed = "[DETAILED LOOP COUNT=2][TEMPLATE][DETAILED DAY][/TEMPLATE]"
                 Assert.Equal(detailed, ParseWeatherDetailed(detailed))
             End Sub)
    End Sub

    <Fact>
    Sub Alerts_IgnoreMode_HidesAlertsWithAFilterWord_AndLinksTheShownText()
        OnUi(Sub()
                 Reset()
                 ' The filter word hides the flood warning. The winter storm watch that remains is
                 ' then numbered Alert1, so the numbers follow the shown alerts only.
                 SaveSetting("SevereAlert", "Filter", "flood")
                 UpdateCity("Springfield, IL", "USIL1117")

                 Dim alert = Page("USIL1117", "Alert.html")
                 Assert.Equal(1, Count(alert, "<A HREF"))
                 Assert.Contains("<A HREF=""Alert1.html"">Winter storm watch", alert)
                 Assert.Contains("Heavy snow is possible", Page("USIL1117", "Alert1.html"))
             End Sub)
    End Sub

    <Fact>
    Sub Alerts_TheBuiltInIgnoreListLeavesNoAlert()
        OnUi(Sub()
                 Reset()
                 ' This city's only alert is removed by the built-in ignore list. The page then
                 ' says none were issued, and no AlertBlurb is stored.
                 UpdateCity("Springfield, MO", "USMO0828")

                 Assert.Contains("No severe alerts have been issued for Springfield, MO.", Page("USMO0828", "Alert.html"))
                 Assert.Equal("", GetSetting("Current", "AlertBlurb"))

                 ' An alert whose text can't be fetched is not shown either.
                 WithoutFeed(Sub() ProcessAlert("FLW001"))
                 Assert.Equal("", GetSetting("Current", "AlertBlurb"))
             End Sub)
    End Sub

    <Fact>
    Sub DataCounters_GrowWithEachDownload_AndRollOverWithTheMonth()
        OnUi(Sub()
                 Reset()
                 ' TodayDate lies a month back, so this download starts a new month. ThisMonth's
                 ' 500 moves to LastMonth, and both counters restart from this download alone.
                 SaveSetting("Data", "Today", "40")
                 SaveSetting("Data", "ThisMonth", "500")
                 SaveSetting("Data", "TodayDate", CStr(Date.Today.AddMonths(-1)))
                 Dim main = UpdateCity("Oslo, Norway", "NOXX0029")

                 Dim today = CInt(GetSetting("Data", "Today"))
                 ' A value below 40 shows Today was reset rather than added to.
                 Assert.InRange(today, 1, 39)
                 Assert.Equal("500", GetSetting("Data", "LastMonth"))
                 Assert.Equal(CStr(today), GetSetting("Data", "ThisMonth"))
                 Assert.Equal(CStr(Date.Today), GetSetting("Data", "TodayDate"))

                 ' A second download of the same city adds the same amount, doubling both
                 ' counters.
                 main.MenuRefresh.PerformClick()
                 Assert.Equal(2 * today, CInt(GetSetting("Data", "Today")))
                 Assert.Equal(CStr(2 * today), GetSetting("Data", "ThisMonth"))
             End Sub)
    End Sub

    <Fact>
    Sub Errors_ShowTheirMessageInsideTheWindow()
        OnUi(Sub()
                 Reset()
                 Dim main = NewMainWindow()
                 main.MenuRefresh.PerformClick()
                 ' With no active city, the message appears in the status panel within the window,
                 ' and Refresh stays enabled.
                 Assert.Equal("Active city has not been selected!", main.StatusMessage.Text)
                 Assert.True(main.ClientRectangle.Contains(main.StatusPanel.Bounds))
                 Assert.True(main.MenuRefresh.Enabled)

                 SetActiveCity("Nowhere", "XXXX0000")
                 main.MenuRefresh.PerformClick()
                 ' A code the feed does not know gives this message rather than a connection
                 ' error.
                 Assert.Equal("Weather data is currently not available!", main.StatusMessage.Text)

                 SetActiveCity("Oslo, Norway  ", "NOXX0029")
                 WithoutFeed(Sub() main.MenuRefresh.PerformClick())
                 Assert.Equal("Cannot find Internet connection!", main.StatusMessage.Text)
                 ' Without the feed, no page is written for the city.
                 Assert.False(File.Exists(Path.Combine(AppPath(), "Skins", "Forecasts", "Splendid", "NOXX0029", "Current.html")))

                 ' A feed that breaks off: no block loads, so nothing counts as updated.
                 Dim broken = "<weather><loc id=""NOXX0029""><dnam>Oslo, Norway</dnam></loc><cc><tmp>40</tmp></cc><dayf><day t=""Tuesday"" dt=""Dec 15""></day></dayf><hbhf><hour c=""16""></hour></hbhf><dayd>"
                 WithFeedAnswer(broken, Sub() main.MenuRefresh.PerformClick())
                 ' The truncated feed gives this message, and the menus and tabs are enabled
                 ' again. ProcessDetailed on the same text sets detailedFailed, because the daily
                 ' narrative block is cut off.
                 Assert.Equal("Could not retrieve weather!", main.StatusMessage.Text)
                 Assert.True(main.MenuRefresh.Enabled AndAlso main.MenuMenu.Enabled AndAlso main.Tabs.Enabled)
                 ProcessDetailed(broken)
                 Assert.True(detailedFailed)
             End Sub)
    End Sub

End Class
