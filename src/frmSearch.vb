''' <summary>
''' Lets the user search a weather service for a place name, list the matching places and pick one.
''' A search downloads the reply and reads each location id into cityArray and each display name
''' into CityList, in the same order, so a list index selects the matching id. OK is enabled only
''' after at least one place is found. OK sets clickedOK before closing and the cancel item does
''' not, so clickedOK tells the two exits apart. Pressing Enter in the search box runs the same
''' search as the button.
''' </summary>
Public Class frmSearch

    Public cityArray() As String
    Public clickedOK As Boolean = False

#Region "Menu"
    Private Sub MenuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCancel.Click
        Me.Close()
    End Sub
#End Region

#Region "ButtonSearch_Click"
    Private Sub ButtonSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSearch.Click

        ' Blank input is ignored before On Error is set, so no control gets disabled.
        If Len(Trim(SearchBox.Text)) = 0 Then Exit Sub
        On Error GoTo BackToNormal

        ' Both stay disabled during the download so DoEvents cannot start a second search; every
        ' exit path re-enables them at BackToNormal.
        ButtonSearch.Enabled = False
        SearchBox.Enabled = False

        Dim startPos, endPos As Long, CityText, cityCodes As String
        cityCodes = ""

        ' iff cityArray was set before, clear it
        cityArray = Nothing
        MenuOK.Enabled = False

        Status.Text = "Searching..."
        ' Lets the status text repaint before the blocking download.
        DoEvents()
        CityList.Items.Clear()

        CityText = DownloadData("http://desktopfw.weather.com/search/search?where=" & Uri.EscapeDataString(SearchBox.Text) & "&dwiam=&prod=desktop3")

        ' A reply without the "<search ver" marker counts as a failure; only DownloadData's
        ' connection message is shown as is.
        If InStr(CityText, "<search ver") = 0 Then
            Select Case CityText
                Case "Cannot find Internet connection!"
                    Status.Text = "Cannot find Internet connection!"
                Case Else
                    Status.Text = "Could not retrieve search results!"
            End Select
            GoTo BackToNormal
        End If

        If InStr(1, CityText, "<loc id", vbTextCompare) = 0 Then
            Status.Text = "0 cities found."
            GoTo BackToNormal
        End If

        Dim K As Long
        For K = 1 To Len(CityText)
            ' K is moved past each match's closing ">", so each search resumes after the previous
            ' location.
            startPos = InStr(K + 1, CityText, "<loc id=", vbTextCompare)
            If startPos = 0 Then Exit For
            endPos = InStr(startPos + 1, CityText, " t", vbTextCompare)
            If Len(cityCodes) <> 0 Then cityCodes = cityCodes & "|||"
            ' The id starts after the 8-character "<loc id=" and its opening quote, and the length
            ' drops the closing quote. For `<loc id="ABC" t` at startPos 1, " t" is at 14, so Mid(10,
            ' 3) gives "ABC".
            cityCodes = cityCodes & Mid(CityText, startPos + 9, (endPos - startPos - 10))

            ' The display name is the text between the next ">" and "<", with ", United States"
            ' and line feeds removed.
            startPos = InStr(endPos + 1, CityText, ">", vbTextCompare)
            endPos = InStr(startPos + 1, CityText, "<", vbTextCompare)
            CityList.Items.Add(Replace(Replace(Mid(CityText, startPos + 1, (endPos - startPos - 1)), ", United States", ""), vbLf, ""))
            K = startPos + 1
        Next K
        cityArray = Split(cityCodes, "|||")

        Select Case CityList.Items.Count()
            Case 1
                Status.Text = CityList.Items.Count() & " city found."
                MenuOK.Enabled = True
            Case Is > 1
                Status.Text = CityList.Items.Count() & " cities found."
                MenuOK.Enabled = True
            Case 0
                Status.Text = "No cities found."
        End Select

BackToNormal:
        ' A reply that breaks off partway leaves no usable ids.
        If Err.Number <> 0 Then CityList.Items.Clear() : Status.Text = "Could not retrieve search results!"
        If CityList.Items.Count <> 0 Then
            ' Preselecting the first result means OK always has a selection.
            CityList.SelectedIndex = 0
        End If
        ButtonSearch.Enabled = True
        SearchBox.Enabled = True

    End Sub
#End Region

#Region "SearchBox_KeyDown"
    Private Sub SearchBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SearchBox.KeyDown

        If e.KeyCode = Keys.Enter Then
            ButtonSearch_Click(sender, e)
        End If

    End Sub
#End Region

    Private Sub MenuOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOK.Click
        clickedOK = True
        Me.Close()
    End Sub


End Class
