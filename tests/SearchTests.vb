''' <summary>
''' Drives the two city-search dialogs the way a user would, each test on the UI thread through OnUi
''' after Reset. For a modal dialog, a callback is registered with WhenOpen before ShowDialog; the
''' typing, key presses and clicks happen inside it. Afterwards the test checks that the callback
''' ran and what the dialog left in clickedOK and cityArray.
''' </summary>
Public Class SearchTests

    ''' <summary>
    ''' OnKeyDown is protected, so it is reached through reflection. Calling it raises the control's
    ''' KeyDown handlers with the given key, as a key press would, without needing focus.
    ''' </summary>
    Private Shared Sub Press(ByVal target As Control, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, {New KeyEventArgs(key)})
    End Sub

    <Fact>
    Sub CitySearch_ListsTheMatches_AndOKReturnsTheChoice()
        OnUi(Sub()
                 Reset()
                 Dim search As New frmSearch
                 Dim answered = WhenOpen(Function(f) f Is search,
                     Sub(f)
                         search.SearchBox.Text = "SPRING"
                         ' Enter in the search box runs the search. Uppercase "SPRING" still
                         ' matches both Springfield entries, so the match ignores case here.
                         Press(search.SearchBox, Keys.Enter)
                         Assert.Equal("2 cities found.", search.Status.Text)
                         Assert.Equal({"Springfield, IL", "Springfield, MO"}, search.CityList.Items.Cast(Of String).ToArray())
                         Assert.Equal(0, search.CityList.SelectedIndex)
                         ' The first match comes preselected. Moving to index 1 checks that the
                         ' later row, not the default, is the one returned.
                         search.CityList.SelectedIndex = 1
                         search.MenuOK.PerformClick()
                     End Sub)
                 search.ShowDialog()

                 Assert.True(answered.Value)
                 Assert.True(search.clickedOK)
                 ' cityArray runs parallel to CityList, so the list index picks the code: index 1
                 ' is Springfield, MO, whose code is USMO0828.
                 Assert.Equal("USMO0828", search.cityArray(search.CityList.SelectedIndex))
             End Sub)
    End Sub

    <Fact>
    Sub CitySearch_NoMatch_EmptyBox_AndNoFeed()
        OnUi(Sub()
                 Reset()
                 Dim search As New frmSearch
                 search.Show()
                 ' An empty box searches nothing and leaves the initial Ready. status.
                 search.ButtonSearch.PerformClick()
                 Assert.Equal("Ready.", search.Status.Text)

                 search.SearchBox.Text = "Atlantis"
                 search.ButtonSearch.PerformClick()
                 Assert.Equal("0 cities found.", search.Status.Text)
                 ' With no match there is nothing to choose, so OK stays disabled.
                 Assert.False(search.MenuOK.Enabled)

                 ' Without the feed the failure goes to the status line, and the box and button
                 ' are enabled again for another try.
                 WithoutFeed(Sub() search.ButtonSearch.PerformClick())
                 Assert.Equal("Cannot find Internet connection!", search.Status.Text)
                 Assert.True(search.ButtonSearch.Enabled AndAlso search.SearchBox.Enabled)
                 search.Close()
             End Sub)
    End Sub

    <Fact>
    Sub CitySearchList_FillsOnLoad_AndEnterReturnsTheChoiceWithItsCode()
        OnUi(Sub()
                 Reset()
                 ' searchText is set before the form is shown, so the list fills on load with no
                 ' typing step.
                 Dim list As New frmCitySearch With {.searchText = "oslo"}
                 Dim answered = WhenOpen(Function(f) f Is list,
                     Sub(f)
                         Assert.Equal("1 city found.", list.CitySearchLabel.Text)
                         Assert.Equal("Oslo, Norway", list.CitySearchList.Items(0).Text)
                         ' Enter in the list accepts the selected row as OK does.
                         Press(list.CitySearchList, Keys.Enter)
                     End Sub)
                 list.ShowDialog()

                 Assert.True(answered.Value)
                 Assert.True(list.clickedOK)
                 Assert.Equal("NOXX0029", list.cityArray(list.CitySearchList.SelectedIndices(0)))

                 ' With no city found, Enter takes no choice, as OK can't.
                 Dim none As New frmCitySearch With {.searchText = "Atlantis"}
                 Dim cancelled = WhenOpen(Function(f) f Is none,
                     Sub(f)
                         Press(none.CitySearchList, Keys.Enter)
                         none.MenuCancel.PerformClick()
                     End Sub)
                 none.ShowDialog()
                 Assert.True(cancelled.Value)
                 Assert.Equal("0 cities found.", none.CitySearchLabel.Text)
                 Assert.False(none.clickedOK)
             End Sub)
    End Sub

End Class
