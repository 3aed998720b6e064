''' <summary>
''' Searches a remote weather service for the caller-set searchText when the form loads and lists
''' each matched city name. It also keeps each location id in cityArray, in the same order as the
''' list items. The caller must set searchText before showing the form. Load enables OK only when at
''' least one city is listed. After closing, clickedOK is True only if the user chose OK or pressed
''' Enter.
''' </summary>
Public Class frmCitySearch
    Public searchText As String
    Public cityArray() As String
    Public clickedOK As Boolean = False

    Private Sub MenuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCancel.Click
        Close()
    End Sub

    Private Sub frmCitySearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim intDest As Long
        Dim intSource As Long
        Dim intLoop As Long
        Dim strNewCityList As String
        Dim strHTML As String
        strNewCityList = ""

        Visible = True
        ' Shows and repaints the form before the blocking download, so the user sees it while
        ' waiting.
        DoEvents()

        CitySearchList.Clear()


        strHTML = DownloadData("http://desktopfw.weather.com/search/search?where=" & Uri.EscapeDataString(searchText) & "&dwiam=&prod=desktop3")

        ' A response without the search root is treated as failure. The exact connection-failure
        ' text returned by DownloadData gets its own message.
        If InStr(strHTML, "<search ver") = 0 Then
            Select Case strHTML
                Case "Cannot find Internet connection!"
                    CitySearchLabel.Text = "Cannot find Internet connection!"
                Case Else
                    CitySearchLabel.Text = "Could not retrieve search results!"
            End Select
            Exit Sub
        Else
            If InStr(1, strHTML, "<loc id", CompareMethod.Text) = 0 Then
                CitySearchLabel.Text = "0 cities found."
                Exit Sub
            Else
                For intLoop = 1 To Len(strHTML)
                    ' Starting one past intLoop skips the match already consumed on the previous
                    ' pass.
                    intSource = InStr(intLoop + 1, strHTML, "<loc id=", CompareMethod.Text)
                    If intSource = 0 Then Exit For
                    intDest = InStr(intSource + 1, strHTML, " t", CompareMethod.Text)
                    If Len(strNewCityList) <> 0 Then
                        strNewCityList = strNewCityList & "|||"
                    End If
                    ' The id sits between the quotes after "<loc id=". For <loc id="ABC" t at
                    ' position 1, the id starts at 10 and the length is 14-1-10=3, which gives
                    ' ABC.
                    strNewCityList = strNewCityList & Mid(strHTML, intSource + 9, intDest - intSource - 10)
                    intSource = InStr(intDest + 1, strHTML, ">", CompareMethod.Text)
                    intDest = InStr(intSource + 1, strHTML, "<", CompareMethod.Text)
                    Dim CitySearchItem = New ListViewItem()
                    ' The element text up to the next "<" is the display name, with the country
                    ' suffix and line feeds removed.
                    CitySearchItem.Text = Replace(Replace(Mid(strHTML, intSource + 1, intDest - intSource - 1), ", United States", ""), vbLf, "")
                    CitySearchList.Items.Add(CitySearchItem)
                    CitySearchList.Focus()
                    CitySearchList.Items(0).Selected = True
                    ' Next adds one more, so the following search starts past this location's
                    ' text.
                    intLoop = intSource + 1
                Next
            End If
        End If
        ' If nothing was found, this still yields a single empty element.
        cityArray = Split(strNewCityList, "|||")

        Select Case CitySearchList.Items.Count
            Case 1
                CitySearchLabel.Text = CitySearchList.Items.Count & " city found."
                MenuOk.Enabled = True
            Case Is > 1
                CitySearchLabel.Text = CitySearchList.Items.Count & " cities found."
                MenuOk.Enabled = True
            Case 0
                CitySearchLabel.Text = "No cities found."
        End Select
    End Sub

    Private Sub CitySearchList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CitySearchList.KeyDown
        If e.KeyCode = Keys.Enter And MenuOk.Enabled Then
            SelectCity()
        End If
    End Sub

    Private Sub SelectCity()
        clickedOK = True
        Me.Close()
    End Sub

    Private Sub MenuOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOk.Click
        SelectCity()
    End Sub
End Class
