' Shows the program's settings in a dialog and writes back only the groups the user actually
' changed. On Load, each Load* routine copies stored values from GetSetting into the controls, and
' the shared flag frmOptionsOpen is set True only after all of them have run. Control event
' handlers copy that flag into one changed* field per group, so events raised while the controls
' are being filled leave every field False. When the form closes, each group whose field is set is
' written back with SaveSetting; saving the cities group may also rewrite the CityCode.cmb list
' file and set needToRetrieveWeather. Clearing the data-usage statistics is the one action that is
' saved at once rather than on close.
Imports System.IO

Public Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the combo text as it was at the end of Load; ComboCity_SelectedIndexChanged compares
    ''' against it so that re-selecting the starting city does not mark the cities as changed.
    ''' </summary>
    Private originalCity As String
    ''' <summary>
    ''' Only SaveCities sets this, and only when it stores a new active city; it is public so code
    ''' outside the form can read it.
    ''' </summary>
    Public needToRetrieveWeather As Boolean = False

    ''' <summary>
    ''' Each changed* field gates one Save* call in the Closing handler, except changedCitiesList
    ''' and changedCitiesActive, which SaveCities reads to choose which parts of the city data to
    ''' write.
    ''' </summary>
    Private changedGeneral As Boolean = False
    Private changedCities As Boolean = False
    Private changedCitiesList As Boolean = False
    Private changedCitiesActive As Boolean = False
    Private changedUnits As Boolean = False
    Private changedMap As Boolean = False
    Private changedAlerts As Boolean = False
    Private changedSkins As Boolean = False

    ''' <summary>
    ''' Writes one combo item per line, in list order, which is the file LoadCities reads back
    ''' through ComboBoxLoad; On Error Resume Next makes any failing statement be skipped instead of
    ''' raising.
    ''' </summary>
    Private Sub SaveCityCodes()
        On Error Resume Next

        Dim i As Integer
        KillIt(AppPath & "\CityCode.cmb")
        ' Passing False for append makes the writer start the file empty instead of adding to it.
        Dim fs As New StreamWriter(AppPath & "\CityCode.cmb", False)
        For i = 0 To ComboCity.Items.Count - 1
            fs.WriteLine(ComboCity.Items(i))
        Next
        fs.Close()
    End Sub

    ''' <summary>
    ''' Saves groups in a fixed order, and only those flagged; closing without changes writes
    ''' nothing.
    ''' </summary>
    Private Sub frmOptions_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If changedGeneral Then
            SaveGeneral()
        End If

        If changedCities Then
            SaveCities()
        End If

        If changedUnits Then
            SaveUnits()
        End If

        If changedMap Then
            SaveMap()
        End If

        If changedAlerts Then
            SaveAlerts()
        End If

        If changedSkins Then
            SaveSkins()
        End If

        ' Cleared last so that control events raised after the saves cannot set any flag.
        frmOptionsOpen = False
    End Sub

    ''' <summary>
    ''' frmOptionsOpen must be set only after every Load* call, because the change handlers store
    ''' its value; setting it first would flag every group as changed just from filling the
    ''' controls.
    ''' </summary>
    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadGeneral()
        LoadCities()
        LoadUnits()
        LoadMap()
        LoadAlerts()
        LoadSkins()
        LoadData()
        ' Read after LoadCities has set the combo text, so it reflects the stored active city.
        originalCity = ComboCity.Text
        frmOptionsOpen = True
    End Sub

    ''' <summary>
    ''' Turns stored "True"/"False" text back into checkbox states.
    ''' </summary>
    Private Sub LoadGeneral()
        Dim strSetting As String

        strSetting = GetSetting("General", "UpdateOnStartup")
        Select Case strSetting
            Case "True"
                CheckBoxUpdateOnStartup.Checked = True
            Case Else
                CheckBoxUpdateOnStartup.Checked = False
        End Select

        strSetting = GetSetting("General", "24HourFormat")
        Select Case strSetting
            Case "True"
                CheckBox24Hour.Checked = True
            Case Else
                CheckBox24Hour.Checked = False
        End Select

        strSetting = GetSetting("General", "LastDownloaded")
        Select Case strSetting
            Case "True"
                CheckBoxLastDownloaded.Checked = True
            Case Else
                CheckBoxLastDownloaded.Checked = False
        End Select

        ' Unlike the other three, this one is checked by default: only the exact text "False"
        ' unchecks it, so a missing setting leaves it checked.
        strSetting = GetSetting("General", "LastUpdated")
        Select Case strSetting
            Case "False"
                CheckBoxLastUpdated.Checked = False
            Case Else
                CheckBoxLastUpdated.Checked = True
        End Select

    End Sub

    ''' <summary>
    ''' Runs only when CityCode.cmb exists; then it fills the list from the file and builds the
    ''' display text from the stored name and code. Example: City "Harrisburg", Code "17112" gives
    ''' "Harrisburg[17112]"; an empty City gives just the code; a City equal to its Code, or an
    ''' empty Code, gives just the City.
    ''' </summary>
    Private Sub LoadCities()
        Dim strCity As String
        Dim strCode As String
        Dim fui As New FileInfo(AppPath() & "\CityCode.cmb")

        If fui.Exists Then
            ComboCity.Items.Clear()
            Call ComboBoxLoad(ComboCity, AppPath() & "\CityCode.cmb")
            strCity = GetSetting("ActiveCity", "City")
            strCode = GetSetting("ActiveCity", "Code")
            Select Case Len(strCity)
                Case 0 'Make sure a city name exists (if not, default to the code)
                    strCity = strCode
                Case Is > 0
                    If Not strCity = strCode Then
                        If Not Len(strCity) = 0 AndAlso Not Len(strCode) = 0 Then
                            strCity = strCity & "[" & strCode & "]"
                        End If
                    End If
            End Select
            ComboCity.Text = strCity
        End If

        ' The edit and remove buttons are only ever enabled here, never disabled.
        If ComboCity.Items.Count > 0 Then
            ButtonEditCity.Enabled = True
            ButtonRemoveCity.Enabled = True
        End If

        Select Case GetSetting("ActiveCity", "AutoUpdate")
            Case "True" : CheckBoxAutoUpdate.Checked = True
            Case Else : CheckBoxAutoUpdate.Checked = False
        End Select

    End Sub

    ''' <summary>
    ''' For each unit combo, a missing setting selects the first list item, otherwise the stored
    ''' text is shown.
    ''' </summary>
    Private Sub LoadUnits()
        Dim strSettings As String

        strSettings = GetSetting("Conversion", "Temp")
        Select Case Len(strSettings)
            Case 0
                ComboTemp.SelectedIndex = 0
            Case Is > 0
                ' Temperature is stored as one letter (see SaveUnits) and mapped back to its full
                ' name; any other letter leaves the combo as it was.
                Select Case strSettings
                    Case "F"
                        ComboTemp.Text = "Fahrenheit"
                    Case "C"
                        ComboTemp.Text = "Celsius"
                End Select
        End Select

        strSettings = GetSetting("Conversion", "Wind")
        Select Case Len(strSettings)
            Case 0
                ComboWind.SelectedIndex = 0
            Case Is > 0
                ComboWind.Text = strSettings
        End Select

        strSettings = GetSetting("Conversion", "Vis")
        Select Case Len(strSettings)
            Case 0
                ComboVis.SelectedIndex = 0
            Case Is > 0
                ComboVis.Text = strSettings
        End Select

        strSettings = GetSetting("Conversion", "Bar")
        Select Case Len(strSettings)
            Case 0
                ComboBar.SelectedIndex = 0
            Case Is > 0
                ComboBar.Text = strSettings
        End Select

        strSettings = GetSetting("Conversion", "Pre")
        Select Case Len(strSettings)
            Case 0
                ComboPre.SelectedIndex = 0
            Case Is > 0
                ComboPre.Text = strSettings
        End Select

        strSettings = GetSetting("Conversion", "WindInDegrees")
        Select Case strSettings
            Case "True" : CheckBoxDisplayDegrees.Checked = True
            Case Else : CheckBoxDisplayDegrees.Checked = False
        End Select

        strSettings = GetSetting("Conversion", "UseTenths")
        Select Case strSettings
            Case "True" : CheckBoxDisplayTenths.Checked = True
            Case Else : CheckBoxDisplayTenths.Checked = False
        End Select

    End Sub

    ''' <summary>
    ''' Reads the stored usage counts with Val, so missing or non-numeric values show as 0, and
    ''' shows counts above 1023 in MB instead of KB.
    ''' </summary>
    Private Sub LoadData()
        Dim lvI As System.Windows.Forms.ListViewItem
        Dim intToday As Decimal = Val(GetSetting("Data", "Today"))
        Dim intThisMonth As Decimal = Val(GetSetting("Data", "ThisMonth"))
        Dim intLastMonth As Decimal = Val(GetSetting("Data", "LastMonth"))
        Dim strToday As String = "KB"
        Dim strThisMonth As String = "KB"
        Dim strLastMonth As String = "KB"
        ' Example: 1536 becomes 1536 / 1024 = 1.5, Format with "#.##" gives "1.5", which converts
        ' back to the Decimal 1.5 and is shown as "1.5 MB"; exactly 1024 shows as "1 MB".
        If intToday > 1023 Then
            intToday = Format(intToday / 1024, "#.##")
            strToday = "MB"
        End If
        If intThisMonth > 1023 Then
            intThisMonth = Format(intThisMonth / 1024, "#.##")
            strThisMonth = "MB"
        End If
        If intLastMonth > 1023 Then
            intLastMonth = Format(intLastMonth / 1024, "#.##")
            strLastMonth = "MB"
        End If
        ' A width of -2 makes each column size itself to its header.
        ListView.Columns(0).Width = -2
        ListView.Columns(1).Width = -2
        lvI = New System.Windows.Forms.ListViewItem("Today")
        lvI.SubItems.Add(intToday & " " & strToday)
        ListView.Items.Add(lvI)
        lvI = New System.Windows.Forms.ListViewItem("This Month")
        lvI.SubItems.Add(intThisMonth & " " & strThisMonth)
        ListView.Items.Add(lvI)
        lvI = New System.Windows.Forms.ListViewItem("Last Month")
        lvI.SubItems.Add(intLastMonth & " " & strLastMonth)
        ListView.Items.Add(lvI)
    End Sub

    ''' <summary>
    ''' The filter words are stored as one string joined by "|||||"; each piece is shown wrapped in
    ''' double quotes, which SaveAlerts strips off again.
    ''' </summary>
    Private Sub LoadAlerts()
        Dim i As Integer
        Dim strSettings As String
        Dim arrFilter() As String
        strSettings = GetSetting("SevereAlert", "Filter")
        ' Len used as a condition is True for any non-empty setting, so an empty filter leaves the
        ' list empty and the remove button as it was.
        If Len(strSettings) Then
            ' The list is hidden while it is filled and shown again afterwards.
            ListFilter.Visible = False
            arrFilter = Split(strSettings, "|||||")
            For i = 0 To UBound(arrFilter)
                ListFilter.Items.Add("""" & arrFilter(i) & """")
            Next
            ListFilter.SelectedIndex = 0
            ButtonFilterRemove.Enabled = True
            i = 0
            arrFilter = Nothing
            ListFilter.Visible = True
        End If
        ' Any value other than "True", including a missing one, selects the ignore option.
        Select Case GetSetting("SevereAlert", "ShowFilteredWords")
            Case "True" : RadioFilterShow.Checked = True
            Case Else : RadioFilterIgnore.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Lists every subfolder of Skins\Forecasts and Skins\Icons as a choice, then selects the
    ''' current skin and icon set from modMisc. A missing folder just leaves its combo empty.
    ''' </summary>
    Private Sub LoadSkins()
        Dim strSetting As String
        Dim di As System.IO.DirectoryInfo
        Dim diSkins As New System.IO.DirectoryInfo(AppPath() & "\Skins\Forecasts")
        Dim diIcons As New System.IO.DirectoryInfo(AppPath() & "\Skins\Icons")
        ComboForecastSkins.Items.Clear()
        ComboForecastIcons.Items.Clear()

        If diSkins.Exists Then
            For Each di In diSkins.GetDirectories()
                ComboForecastSkins.Items.Add(di.Name)
            Next
        End If

        If diIcons.Exists Then
            For Each di In diIcons.GetDirectories()
                ComboForecastIcons.Items.Add(di.Name)
            Next
        End If

        ComboForecastSkins.Text = modMisc.GetForecastsSkin()
        ComboForecastIcons.Text = modMisc.GetForecastsIcons()

        ' Defaults are 12 hours and 7 days; a stored number must lie within the NumericUpDown's
        ' Minimum..Maximum, since Value rejects anything outside that range.
        strSetting = GetSetting("Skins", "DisplayHours")
        Select Case Len(strSetting)
            Case Is > 0
                DisplayHours.Value = Val(strSetting)
            Case Else
                DisplayHours.Value = "12"
        End Select
        strSetting = GetSetting("Skins", "DisplayDays")
        Select Case Len(strSetting)
            Case Is > 0
                DisplayDays.Value = Val(strSetting)
            Case Else
                DisplayDays.Value = "7"
        End Select

    End Sub

    ''' <summary>
    ''' Defaults to "Satellite" and width "210" when nothing is stored; any exception is swallowed,
    ''' which leaves the remaining map controls unset.
    ''' </summary>
    Private Sub LoadMap()
        Dim strSettings As String

        Try
            strSettings = GetSetting("Map", "Type")
            Select Case Len(strSettings)
                Case 0
                    ComboMapType.Text = "Satellite"
                Case Is > 0
                    ComboMapType.Text = strSettings
            End Select

            strSettings = GetSetting("Map", "Width")
            Select Case Len(strSettings)
                Case 0
                    ComboMapWidth.Text = "210"
                Case Is > 0
                    ComboMapWidth.Text = strSettings
            End Select

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Checked is passed as a Boolean; the Load routines read it back by comparing with the text
    ''' "True" or "False".
    ''' </summary>
    Private Sub SaveGeneral()
        SaveSetting("General", "UpdateOnStartup", CheckBoxUpdateOnStartup.Checked)
        SaveSetting("General", "24HourFormat", CheckBox24Hour.Checked)
        SaveSetting("General", "LastDownloaded", CheckBoxLastDownloaded.Checked)
        SaveSetting("General", "LastUpdated", CheckBoxLastUpdated.Checked)
    End Sub

    ''' <summary>
    ''' Writes the city group. When the active city changed, the current City and Code are first
    ''' kept as LastCity and LastCode, then the combo text is split into a new name and code. The
    ''' list file is rewritten only if the list itself changed; AutoUpdate is saved every time this
    ''' runs.
    ''' </summary>
    Private Sub SaveCities()
        Dim intFind As Integer
        Dim intEnd As Integer
        If changedCitiesActive Then
            Dim strNewCityName As String = ""
            Dim strNewCityCode As String = ""
            strNewCityName = strNewCityName & GetSetting("ActiveCity", "City")
            strNewCityCode = strNewCityCode & GetSetting("ActiveCity", "Code")
            SaveSetting("ActiveCity", "LastCity", strNewCityName)
            SaveSetting("ActiveCity", "LastCode", strNewCityCode)
            If Len(strNewCityName) Then
                If Len(strNewCityCode) Then
                    strNewCityName = strNewCityName & "  [" & strNewCityCode & "]"
                End If
            End If
            ' Example: "Harrisburg, PA  [USPA0679]" gives code "USPA0679" and name "Harrisburg, PA
            ' " (everything before "[", trailing spaces included). Text with no "[" is stored as
            ' both name and code, e.g. "17112". Text containing "[" must also have a "]" after it
            ' for the Mid length to be valid.
            strNewCityName = ComboCity.Text
            intFind = InStr(1, strNewCityName, "[")
            Select Case intFind
                Case 0 : strNewCityCode = strNewCityName
                Case Else
                    intEnd = InStr(intFind, strNewCityName, "]")
                    strNewCityCode = Mid(strNewCityName, intFind + 1, intEnd - intFind - 1)
                    strNewCityName = Mid(strNewCityName, 1, intFind - 1)
            End Select
            SaveSetting("ActiveCity", "City", strNewCityName)
            SaveSetting("ActiveCity", "Code", strNewCityCode)

            ' Tells whoever reads this public field that the weather must be fetched again for the
            ' new city.
            needToRetrieveWeather = True
        End If

        If changedCitiesList Then
            SaveCityCodes()
        End If

        SaveSetting("ActiveCity", "AutoUpdate", CheckBoxAutoUpdate.Checked)

        ' Runs whenever the cities group is saved, even when only the auto-update checkbox
        ' changed.
        frmMain.RefreshCityMenu()
    End Sub

    Private Sub SaveUnits()

        ' Only the first letter is kept, which is the form LoadUnits maps back to the full name.
        SaveSetting("Conversion", "Temp", Mid(ComboTemp.Text, 1, 1)) ' Saves "F" or "C"
        SaveSetting("Conversion", "Wind", ComboWind.Text)
        SaveSetting("Conversion", "Vis", ComboVis.Text)
        SaveSetting("Conversion", "Bar", ComboBar.Text)
        SaveSetting("Conversion", "Pre", ComboPre.Text)
        SaveSetting("Conversion", "WindInDegrees", CheckBoxDisplayDegrees.Checked)
        SaveSetting("Conversion", "UseTenths", CheckBoxDisplayTenths.Checked)
    End Sub

    Private Sub SaveMap()
        SaveSetting("Map", "Type", ComboMapType.Text)
        SaveSetting("Map", "Width", ComboMapWidth.Text)
    End Sub

    ''' <summary>
    ''' Joins the list items into one string with "|||||" between them, never after the last.
    ''' Example: items "storm" and "flood" (shown in quotes) are saved as storm|||||flood. An empty
    ''' list saves an empty string, so LoadAlerts adds nothing.
    ''' </summary>
    Private Sub SaveAlerts()
        Dim i As Integer
        Dim strFilters As String
        If ListFilter.Items.Count > 0 Then
            strFilters = ""
            ' The loop runs from 1 so that i < Count marks every item except the last as needing a
            ' separator.
            For i = 1 To ListFilter.Items.Count
                strFilters = strFilters & Replace(ListFilter.Items(i - 1), """", "")
                If i < ListFilter.Items.Count Then strFilters = strFilters & "|||||"
            Next
            SaveSetting("SevereAlert", "Filter", strFilters)
        Else
            SaveSetting("SevereAlert", "Filter", "")
        End If

        Select Case RadioFilterShow.Checked
            Case True : SaveSetting("SevereAlert", "ShowFilteredWords", "True")
            Case Else : SaveSetting("SevereAlert", "ShowFilteredWords", "False")
        End Select
    End Sub

    Private Sub SaveSkins()
        SaveSetting("Skins", "Forecasts", ComboForecastSkins.Text)
        SaveSetting("Skins", "Icons", ComboForecastIcons.Text)
        SaveSetting("Skins", "DisplayHours", DisplayHours.Value)
        SaveSetting("Skins", "DisplayDays", DisplayDays.Value)
    End Sub

    ''' <summary>
    ''' Assigns frmOptionsOpen rather than True, so changes made while Load fills the combo are
    ''' ignored; the same pattern is used by every other simple change handler below.
    ''' </summary>
    Private Sub ComboTemp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboTemp.SelectedIndexChanged
        changedUnits = frmOptionsOpen
    End Sub

    Private Sub ComboWind_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboWind.SelectedIndexChanged
        changedUnits = frmOptionsOpen
    End Sub

    Private Sub ComboVis_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboVis.SelectedIndexChanged
        changedUnits = frmOptionsOpen
    End Sub

    Private Sub ComboBar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBar.SelectedIndexChanged
        changedUnits = frmOptionsOpen
    End Sub

    Private Sub ComboPre_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPre.SelectedIndexChanged
        changedUnits = frmOptionsOpen
    End Sub

    Private Sub CheckBoxDisplayDegrees_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxDisplayDegrees.CheckStateChanged
        changedUnits = frmOptionsOpen
    End Sub

    Private Sub CheckBoxDisplayTenths_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxDisplayTenths.CheckStateChanged
        changedUnits = frmOptionsOpen
    End Sub

    ''' <summary>
    ''' Marks the active city as changed only when the text differs from the one present at the end
    ''' of Load; choosing the original city again does not clear flags that are already set.
    ''' </summary>
    Private Sub ComboCity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCity.SelectedIndexChanged
        If frmOptionsOpen Then
            If Not originalCity = ComboCity.Text Then
                changedCities = True
                changedCitiesActive = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The entered value is used as both name and code, e.g. "17112  [17112]", so SaveCities later
    ''' extracts the same value for both. It is also written at once under the CityCode key,
    ''' separate from the City/Code keys saved on close.
    ''' </summary>
    Private Sub ButtonAddCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddCode.Click
        Dim strCC As String
        strCC = InputBox("Enter the 5-digit US zip code (e.g. 17112) -OR- Weather.com city code (e.g. USPA0679) of the city to add.", "Weather Watcher")
        If Len(strCC) Then
            strCC = strCC & "  [" & strCC & "]"
            AddItemToCombo(ComboCity, strCC)
            ComboCity.Text = strCC
            SaveSetting("ActiveCity", "CityCode", ComboCity.Text)
            ButtonEditCity.Enabled = True
            ButtonRemoveCity.Enabled = True
            changedCities = True
            changedCitiesActive = True
            changedCitiesList = True
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation, removes the shown city, selects a neighbour, then deletes any folder
    ''' named after the removed city's code inside each forecast skin folder.
    ''' </summary>
    Private Sub ButtonRemoveCity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRemoveCity.Click

        Dim intFind As Int16
        Dim intEnd As Int16
        Dim intSelectedIndex As Integer
        Dim strCity As String
        Dim diSkins As System.IO.DirectoryInfo
        Dim diForecasts As System.IO.DirectoryInfo
        Dim diFolder As System.IO.DirectoryInfo

        Select Case MsgBox("Are you sure you want to remove ''" & ComboCity.Text & "''?", MsgBoxStyle.YesNo, "Weather Watcher")
            Case MsgBoxResult.No
                Exit Sub
        End Select

        ' Lets pending window messages, such as the repaint after the message box closes, be
        ' handled before the removal work.
        DoEvents()
        strCity = ComboCity.Text
        intSelectedIndex = ComboCity.SelectedIndex
        diForecasts = New System.IO.DirectoryInfo(AppPath() & "\Skins\Forecasts\")
        ' Removes the list item whose text matches the combo text; if none matches, the list is
        ' left unchanged.
        ComboCity.Items.Remove(ComboCity.Text)

        If Not ComboCity.Items.Count = 0 Then
            ' Selects the item before the removed one, or the new first item. Example: removing
            ' index 2 selects index 1; removing index 0 selects index 0.
            intSelectedIndex = intSelectedIndex - 1
            If intSelectedIndex < 0 Then
                intSelectedIndex = 0
            End If
            ComboCity.Text = ComboCity.Items(intSelectedIndex)
        End If

        If ComboCity.Items.Count = 0 Then
            ButtonEditCity.Enabled = False
            ButtonRemoveCity.Enabled = False
        End If

        ' Reduces "name  [code]" to just the code; text without both brackets is used whole as the
        ' folder name.
        intFind = InStr(strCity, "[")
        If CBool(intFind) Then
            intEnd = InStr(strCity, "]")
            If CBool(intEnd) Then
                strCity = Mid(strCity, intFind + 1, (intEnd - intFind - 1))
            End If
        End If

        If diForecasts.Exists Then
            For Each diFolder In diForecasts.GetDirectories
                ' Each skin folder is tried separately, so a failed delete in one does not stop
                ' the others; Delete(True) removes the folder with all its contents.
                Try
                    diSkins = New System.IO.DirectoryInfo(AppPath() & "\Skins\Forecasts\" & diFolder.Name & "\" & strCity)
                    If diSkins.Exists Then diSkins.Delete(True)
                Catch ex As Exception
                End Try
            Next
        End If

        changedCities = True
        changedCitiesActive = True
        changedCitiesList = True

    End Sub

    ''' <summary>
    ''' The search dialog supplies the names in CityList and the codes in cityArray at matching
    ''' indexes; both are read before the dialog is disposed, and the new item takes the "name
    ''' [code]" form SaveCities parses.
    ''' </summary>
    Private Sub ButtonAddCity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddCity.Click
        Dim frmSearch As New frmSearch
        frmSearch.ShowDialog()
        If frmSearch.clickedOK AndAlso frmSearch.CityList.SelectedIndex > -1 Then
            AddItemToCombo(ComboCity, frmSearch.CityList.Items(frmSearch.CityList.SelectedIndex) & "  [" & frmSearch.cityArray(frmSearch.CityList.SelectedIndex) & "]")
            ComboCity.Text = frmSearch.CityList.Items(frmSearch.CityList.SelectedIndex) & "  [" & frmSearch.cityArray(frmSearch.CityList.SelectedIndex) & "]"
            ButtonEditCity.Enabled = True
            ButtonRemoveCity.Enabled = True
            changedCitiesList = True
            changedCitiesActive = True
            changedCities = True
        End If
        frmSearch.Dispose()
        Me.TopLevelControl.BringToFront()
    End Sub

    Private Sub ComboForecastIcons_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboForecastIcons.SelectedIndexChanged
        changedSkins = frmOptionsOpen
    End Sub

    Private Sub ComboForecastSkins_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboForecastSkins.SelectedIndexChanged
        changedSkins = frmOptionsOpen
    End Sub

    ''' <summary>
    ''' Sets only changedCities, so on close SaveCities saves AutoUpdate and refreshes the menu
    ''' without touching the active city or the list file.
    ''' </summary>
    Private Sub CheckBoxAutoUpdate_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxAutoUpdate.CheckStateChanged
        changedCities = frmOptionsOpen
    End Sub

    ''' <summary>
    ''' Lets the user edit only the name part before "  [" (two spaces then a bracket) and puts the
    ''' original bracketed code back after it. Example: "Harrisburg  [17112]" edited to "Hbg"
    ''' becomes "Hbg  [17112]". Text without that separator is edited whole.
    ''' </summary>
    Private Sub ButtonEditCity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEditCity.Click
        Dim intFind As Integer

        If ComboCity.Items.Count = 0 Then
        Else
            Dim strCityEdit, strCityOriginal As String
            intFind = InStr(ComboCity.Text, "  [")
            If intFind Then
                strCityOriginal = Mid(ComboCity.Text, 1, intFind - 1)
            Else
                strCityOriginal = ComboCity.Text
            End If
            strCityEdit = InputBox("Edit the city below and press ""OK"" to save your changes.", "Weather Watcher", strCityOriginal)

            ' An empty result, which is also what InputBox returns on Cancel, leaves everything
            ' unchanged.
            If Len(strCityEdit) Then
                If intFind Then
                    strCityEdit = strCityEdit & Mid(ComboCity.Text, intFind)
                End If
                ' Replaces the selected item in place, so its position in the list and in the
                ' saved file stays the same.
                ComboCity.Items(ComboCity.SelectedIndex) = strCityEdit
                ComboCity.Text = strCityEdit
                SaveSetting("ActiveCity", "CityCode", ComboCity.Text)
                changedCities = True
                changedCitiesActive = True
                changedCitiesList = True
            End If
        End If
    End Sub

    Private Sub CheckBoxUpdateOnStartup_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxUpdateOnStartup.CheckStateChanged
        changedGeneral = frmOptionsOpen
    End Sub

    Private Sub DisplayHours_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayHours.ValueChanged
        changedSkins = frmOptionsOpen
    End Sub

    Private Sub DisplayDays_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayDays.ValueChanged
        changedSkins = frmOptionsOpen
    End Sub

    ''' <summary>
    ''' Quotes the user typed are removed before the phrase is wrapped in quotes, so SaveAlerts can
    ''' strip all quotes without changing the phrase.
    ''' </summary>
    Private Sub ButtonFilterAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFilterAdd.Click
        Dim strFilter As String
        strFilter = InputBox("Enter the word or phrase to add.", "Weather Watcher")
        If Len(strFilter) Then
            AddItemToList(ListFilter, """" & Replace(strFilter, """", "") & """")
            ButtonFilterRemove.Enabled = True
            changedAlerts = frmOptionsOpen
        End If
    End Sub

    Private Sub ButtonFilterRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFilterRemove.Click
        ' Does nothing when no item is selected; the button is disabled once the list is empty.
        If ListFilter.SelectedIndex > -1 Then
            ListFilter.Items.Remove(ListFilter.Items(ListFilter.SelectedIndex))
            If ListFilter.Items.Count = 0 Then
                ButtonFilterRemove.Enabled = False
            End If
            changedAlerts = frmOptionsOpen
        End If
    End Sub

    Private Sub RadioFilterIgnore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioFilterIgnore.CheckedChanged
        changedAlerts = frmOptionsOpen
    End Sub

    Private Sub RadioFilterShow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioFilterShow.CheckedChanged
        changedAlerts = frmOptionsOpen
    End Sub

    ''' <summary>
    ''' Resets the stored counters at once, without waiting for the form to close, and also clears
    ''' TodayDate; the three rows are rebuilt to show "0 KB".
    ''' </summary>
    Private Sub ButtonClearStats_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClearStats.Click
        SaveSetting("Data", "Today", "0")
        SaveSetting("Data", "ThisMonth", "0")
        SaveSetting("Data", "LastMonth", "0")
        SaveSetting("Data", "TodayDate", "")
        ListView.Items.Clear()
        Dim lvI As System.Windows.Forms.ListViewItem
        lvI = New System.Windows.Forms.ListViewItem("Today")
        lvI.SubItems.Add("0 KB")
        ListView.Items.Add(lvI)
        lvI = New System.Windows.Forms.ListViewItem("This Month")
        lvI.SubItems.Add("0 KB")
        ListView.Items.Add(lvI)
        lvI = New System.Windows.Forms.ListViewItem("Last Month")
        lvI.SubItems.Add("0 KB")
        ListView.Items.Add(lvI)
    End Sub

    Private Sub CheckBox24Hour_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox24Hour.CheckStateChanged
        changedGeneral = frmOptionsOpen
    End Sub

    Private Sub CheckBoxLastDownloaded_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxLastDownloaded.CheckStateChanged
        changedGeneral = frmOptionsOpen
    End Sub

    Private Sub CheckBoxLastUpdated_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxLastUpdated.CheckStateChanged
        changedGeneral = frmOptionsOpen
    End Sub

    ''' <summary>
    ''' Only picking an item from the list raises this event, so text typed into the box without a
    ''' selection does not mark the map group as changed.
    ''' </summary>
    Private Sub ComboMapWidth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboMapWidth.SelectedIndexChanged
        changedMap = frmOptionsOpen
    End Sub

    Private Sub ComboMapType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboMapType.SelectedIndexChanged
        changedMap = frmOptionsOpen
    End Sub
End Class
