Public Class MainWindowTests

    <Fact>
    Sub Start_BuildsTheCityMenuWithTheActiveCityChecked_AndUpdatesWhenAsked()
        OnUi(Sub()
                 Reset()
                 SetCities("Springfield, IL  [USIL1117]", "Oslo, Norway  [NOXX0029]")
                 SetActiveCity("Oslo, Norway  ", "NOXX0029")
                 SaveSetting("General", "UpdateOnStartup", "True")

                 Dim main = NewMainWindow()

                 Dim items = main.MenuChangeActiveCity.MenuItems
                 Assert.Equal({"Add New City...", "-", "Springfield, IL  [USIL1117]", "Oslo, Norway  [NOXX0029]"},
                              items.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
                 Assert.False(items(2).Checked)
                 Assert.True(items(3).Checked)
                 Assert.True(main.Tabs.Bottom <= main.WebBrowser.Top, "the page view covers the tab strip")
                 Assert.Contains("Oslo, Norway", Page("NOXX0029", "Current.html"))
             End Sub)
    End Sub

End Class
