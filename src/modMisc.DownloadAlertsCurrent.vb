' Downloads weather text over HTTP while keeping running per-day and per-month kilobyte totals in
' settings, turns severe-weather alert IDs into short blurbs and per-alert text files, and fills
' skin template tags with current-weather values. ProcessAlert calls DownloadData once per alert
' ID and stores its results in "Current" settings and in files under the skin's city folder.
' ParseForecastFile reads a template and runs the common pass, then one type-specific pass such as
' ParseWeatherCurrent, then the hourly, daily and detailed passes when their tags are present.
' DownloadData reports failure as fixed message strings, and ProcessAlert tests for exactly those
' strings.
Option Strict Off
Option Explicit On

Imports System.Net
Imports VB = Microsoft.VisualBasic
Imports System.IO

Partial Module modMisc

    ''' <summary>
    ''' Returns the response body only when the status is OK. Any exception, whether from the
    ''' request, the cast to HttpWebResponse or reading the body, is turned into "Cannot find
    ''' Internet connection!", so callers must compare against the two message strings rather than
    ''' catch errors.
    ''' </summary>
    Public Function DownloadData(ByVal url As String) As String
        Dim todayKBs As Integer
        Dim thisMonthKBs As Integer
        Dim lastCheckDate As Date
        Dim response As System.Net.HttpWebResponse
        Dim stream As IO.Stream
        Dim theKBs As Short
        Dim reader As StreamReader
        Dim responseLine As String

        Dim myWebrequest As System.Net.WebRequest
        myWebrequest = WebRequest.Create(url)
        ' The timeout is in milliseconds, so a request may wait up to 60 seconds.
        myWebrequest.Timeout = 60000

        ' Val of a missing setting gives 0, so on the first run both totals start at zero.
        todayKBs = Val(GetSetting("Data", "Today"))
        thisMonthKBs = Val(GetSetting("Data", "ThisMonth"))
        Try
            ' A missing or unparsable date leaves the minimum Date value, so both the day and
            ' month differences below are nonzero and both totals restart from this download.
            lastCheckDate = CDate(GetSetting("Data", "TodayDate"))
        Catch ex As Exception
            lastCheckDate = Nothing
        End Try
        Try
            response = CType(myWebrequest.GetResponse, System.Net.HttpWebResponse)
            Try
                If response.StatusCode = HttpStatusCode.OK Then
                    stream = response.GetResponseStream()
                    reader = New StreamReader(stream)
                    responseLine = reader.ReadToEnd

                    ' Integer division discards the remainder, and Len counts characters, not
                    ' bytes. For example, a 2,500-character reply adds 2 KB, and any reply under
                    ' 1,024 characters adds 0. A result too large for Short throws, and the inner
                    ' Catch then reports a connection failure.
                    theKBs = CShort(Len(responseLine) \ 1024)
                    '1024 bytes in a kb

                    Select Case DateDiff(DateInterval.Day, lastCheckDate, Date.Today)
                        ' Zero means the last recorded download was today, so this one adds to the
                        ' total; any other difference restarts the daily total at this download's
                        ' size.
                        Case 0
                            todayKBs = todayKBs + theKBs
                        Case Else
                            todayKBs = theKBs
                    End Select
                    SaveSetting("Data", "Today", CStr(todayKBs))
                    ' TodayDate is overwritten here, but lastCheckDate still holds the previous
                    ' date, so the month comparison below still measures from the last download.
                    SaveSetting("Data", "TodayDate", CStr(Date.Today))

                    ' DateDiff by month counts calendar-month boundaries, not elapsed days. A last
                    ' check on the final day of one month and a check today on the first day of
                    ' the next gives 1, so the finished month's total becomes LastMonth. A gap of
                    ' two or more months, or a negative difference, stores "0" instead.
                    Select Case DateDiff(DateInterval.Month, lastCheckDate, Date.Today)
                        Case 0
                            thisMonthKBs = thisMonthKBs + theKBs
                        Case Else
                            If DateDiff(DateInterval.Month, lastCheckDate, Date.Today) = 1 Then
                                SaveSetting("Data", "LastMonth", CStr(thisMonthKBs))
                            Else
                                SaveSetting("Data", "LastMonth", "0")
                            End If
                            thisMonthKBs = theKBs
                    End Select

                    SaveSetting("Data", "ThisMonth", CStr(thisMonthKBs))
                    DownloadData = responseLine
                Else
                    ' Any status other than OK that reaches here returns this message without
                    ' reading the body.
                    DownloadData = "Cannot find weather.com!"
                End If

            Catch e As Exception
                DownloadData = "Cannot find Internet connection!"
            Finally
                ' Runs on every path through the inner Try, so the response is closed even when
                ' reading or saving throws.
                response.Close()
                myWebrequest = Nothing
            End Try
        Catch ex As Exception
            DownloadData = "Cannot find Internet connection!"
        End Try
    End Function

    ''' <summary>
    ''' Takes "|"-separated alert IDs and downloads each alert. It keeps the text between the CDATA
    ''' marker and the first "]", and drops alerts that match the ignore list or the user's keyword
    ''' filter. For each remaining alert it stores a one-line title in a "|||"-joined setting and
    ''' writes the full text to a numbered file.
    ''' </summary>
    Public Sub ProcessAlert(ByVal severeID As String)
        Dim I1, I2 As Long
        Dim alertIDs(), Blurb(), filterKeywords(), alertTexts() As String
        Dim I, N As Integer
        Dim useFilter As Boolean
        Dim cityCode As String
        Dim skin As String
        Dim alerts As String
        Dim skipWord As Boolean
        Dim savedKeyWord As String
        Dim showFilteredAlerts As Boolean

        cityCode = GetSetting("ActiveCity", "Code")
        skin = GetForecastsSkin()


        ' From here on, a runtime error skips only the failing statement, and processing carries
        ' on with the next one.
        On Error Resume Next
        Blurb = Nothing
        alerts = ""
        alertIDs = Nothing
        filterKeywords = Nothing
        alertTexts = Nothing

        ' Alerts containing these words are not shown
        Dim ignoreKeyword() As String = Split("Alert has expired|The latest snowfall reports from the national weather service", "|")

        ' Runs before the early exits below, so it happens on every call, even when severeID is
        ' empty or a failure message.
        KillLocalAlertFiles()

        Dim theShow As String = GetSetting("SevereAlert", "ShowFilteredWords")
        ' Only the exact text "True" turns the flag on. This flag reverses the filter's meaning in
        ' the loop below.
        If theShow = "True" Then
            showFilteredAlerts = True
        Else
            showFilteredAlerts = False
        End If

        alertIDs = Split(severeID, "|")
        ' ReDim takes an upper bound, so both arrays get N+1 slots. Slots that are never filled
        ' stay Nothing, which the file-writing loop relies on.
        N = UBound(alertIDs) + 1
        ReDim Blurb(N)
        ReDim alertTexts(N)

        ' An empty list or a download's failure text holds no alert ids to fetch.
        Select Case severeID
            Case "Cannot find weather.com!"
                Exit Sub
            Case "Cannot find Internet connection!"
                Exit Sub
            Case ""
                Exit Sub
        End Select

        useFilter = False
        savedKeyWord = GetSetting("SevereAlert", "Filter")
        If Len(savedKeyWord) > 0 Then
            useFilter = True
            ' The user's keywords are stored separated by "|||||". Upper-casing does not change
            ' the matching, because every comparison below uses CompareMethod.Text.
            filterKeywords = Split(UCase(savedKeyWord), "|||||")
        End If

        For I = 0 To UBound(alertIDs)

            alertTexts(I) = DownloadData("http://desktopfw.weather.com/weather/alerts?alertId=" & alertIDs(I))
            ' I1 points at the "<" of the 9-character marker. For example, marker at 5 and "]" at
            ' 30 gives Mid from 14 with length 30-5-9 = 16, the characters between them.
            I1 = InStr(1, alertTexts(I), "<![CDATA[", CompareMethod.Binary)
            ' A reply without the text, such as a download's failure text, shows no alert.
            If I1 = 0 Then Continue For
            ' The first "]" after the marker ends the kept text, so any "]" inside the alert text
            ' cuts it short.
            I2 = InStr(CInt(I1), alertTexts(I), "]", CompareMethod.Text)
            alertTexts(I) = Mid(alertTexts(I), I1 + 9, I2 - I1 - 9)

            skipWord = False
            ' N is reused as a loop counter here; its earlier count is not needed after the
            ' ReDims.
            For N = 0 To UBound(ignoreKeyword)
                If InStr(1, alertTexts(I), ignoreKeyword(N), CompareMethod.Text) > 0 Then
                    skipWord = True
                    Exit For
                End If
            Next N

            If skipWord = False Then

                severeID = VB.Replace(severeID, alertIDs(I), "")
            End If


            If skipWord = False Then
                'Ok, this alert is live and will be processed.
                skipWord = False

                If useFilter = True Then
                    For N = 0 To UBound(filterKeywords)

                        ' With the flag off, an alert containing any keyword is hidden. With it
                        ' on, an alert is shown only if it contains every keyword, because one
                        ' missing keyword hides it.
                        If showFilteredAlerts = False Then
                            If InStr(1, alertTexts(I), filterKeywords(N), CompareMethod.Text) > 0 Then
                                'If found filtered word, skip setting flag to indicate this alert is filtered
                                skipWord = True
                                Exit For
                            End If

                        ElseIf showFilteredAlerts = True Then
                            If InStr(1, alertTexts(I), filterKeywords(N), CompareMethod.Text) = 0 Then
                                'not found
                                'If not found filtered word, set flag to indicate that this alert is filtered and hide it
                                skipWord = True
                                Exit For
                            End If
                        End If
                    Next N
                End If


                If skipWord = False Then 'if skipword is true, this alert is filtered and will be hidden

                    ' Extract just the warning title (alert name) from the text - this is generally enough to reflect the seriousness of the alert.
                    I1 = InStr(1, alertTexts(I), "<BR/><BR/>", CompareMethod.Text)
                    ' The second search starts one character after the first match to find the
                    ' next "<BR/><BR/>". The title is the text between the two markers, and 10 is
                    ' the marker's length. For example, markers at 20 and 60 give a 30-character
                    ' title starting at 30.
                    I2 = InStr(CInt(I1 + 1), alertTexts(I), "<BR/><BR/>", CompareMethod.Text)
                    If I1 > 0 And I2 > 0 Then
                        ' The title is lower-cased here; only its first letter is upper-cased
                        ' again further down.
                        savedKeyWord = Mid(LCase(alertTexts(I)), I1 + 10, I2 - I1 - 10)
                        If Mid(savedKeyWord, 1, 3) = "..." Then
                            savedKeyWord = Mid(savedKeyWord, 4)
                        End If

                        ' Titles of up to 149 characters are kept whole. Longer ones become 147
                        ' characters plus "...", so a 200-character title shrinks to 150.
                        Select Case Len(savedKeyWord)
                            Case Is < 150
                                Blurb(I) = savedKeyWord
                            Case Is > 149
                                Blurb(I) = Mid(savedKeyWord, 1, 147) & "..."
                        End Select
                    Else
                        Blurb(I) = "N/A"
                    End If


                    If Mid(Blurb(I), 1, 3) = "..." Then
                        Blurb(I) = Mid(Blurb(I), 4)
                    End If
                    Blurb(I) = Trim(Blurb(I))
                    ' Removing CR LF pairs keeps each blurb on one line inside the "|||"-joined
                    ' list.
                    Blurb(I) = VB.Replace(UCase(Mid(Blurb(I), 1, 1)) & Mid(Blurb(I), 2), vbCrLf, "")
                    If Len(alerts) > 0 Then alerts = alerts & "|||"
                    alerts = alerts & Blurb(I)

                End If

            End If

        Next I

        If Len(alerts) > 0 Then

            SaveSetting("Current", "AlertBlurb", alerts)
            ' The count covers every ID received, including alerts ignored or filtered out above.
            ' File N holds the Nth shown alert, the one the Nth blurb links to.
            SaveSetting("Current", "AlertCount", CStr(UBound(alertIDs) + 1))
            N = 0
            For I = 0 To UBound(alertIDs)
                ' Alerts that were ignored or filtered never got a Blurb entry, so they are
                ' skipped and N counts only the shown alerts, including those with the "N/A"
                ' title.
                If Blurb(I) Is Nothing Then Continue For
                N = N + 1
                ' Full "<BR/><BR/>" pairs are swapped for a placeholder so that the next Replace
                ' removes only the broken "<BR/><BR/" fragments. The pairs are then restored, and
                ' a space is added after each "..." so the text can wrap there.
                SaveFile(AppPath() & "\Skins\Forecasts\" & skin & "\" & cityCode & "\" & "Alert" & CStr(N) & ".txt", VB.Replace(VB.Replace(VB.Replace(VB.Replace(alertTexts(I), "<BR/><BR/>", "*#&@^!%@"), "<BR/><BR/", ""), "*#&@^!%@", "<BR/><BR/>"), "...", "... "))
            Next I
            SaveSetting("Current", "AlertsAvailable", "True")

        Else
            ' With no alert shown, all three settings are cleared rather than left holding the
            ' previous run's values.
            SaveSetting("Current", "AlertsAvailable", "")
            SaveSetting("Current", "AlertCount", "")
            SaveSetting("Current", "AlertBlurb", "")
        End If

        Blurb = Nothing
        alertTexts = Nothing
        alertIDs = Nothing
        filterKeywords = Nothing

    End Sub


    ''' <summary>
    ''' Returns True only when the file existed and was deleted. A missing file or any error while
    ''' checking or deleting returns False.
    ''' </summary>
    Public Function KillIt(ByVal filePath As String) As Boolean

        Try
            Dim fi As New FileInfo(filePath)
            If fi.Exists Then
                fi.Delete()
                Return True
            Else
                Return False
            End If
        Catch e As Exception
            Return False
        End Try

    End Function

    Public Sub DoEvents()
        ' Lets the application handle pending window messages during long work on the UI thread.
        Application.DoEvents()
    End Sub

    Public Sub ParseForecastFile(ByVal openFilePath As String, ByVal saveFilePath As String, ByVal forecastType As String)

        Dim forecastText As String

        ' Any failing step is skipped and the pipeline continues, so SaveFile still writes
        ' whatever text was produced.
        On Error Resume Next

        forecastText = Trim(ReadFile(openFilePath))

        forecastText = ParseWeatherCommon(forecastText)

        ' An unrecognised type gets no type-specific pass, only the common pass and the section
        ' passes below.
        Select Case forecastType
            Case "Current"
                forecastText = ParseWeatherCurrent(forecastText)
            Case "Map"
                forecastText = ParseWeatherMap(forecastText)
            Case "Alert"
                forecastText = ParseWeatherAlerts(forecastText)
        End Select

        ' Each section pass runs only when its opening tag is still present after the earlier
        ' passes.
        If InStr(1, forecastText, "[HOURLY ") <> 0 Then
            forecastText = ParseWeatherHourly(forecastText)
        End If

        If InStr(1, forecastText, "[DAILY ") <> 0 Then
            forecastText = ParseWeatherDaily(forecastText)
        End If

        If InStr(1, forecastText, "[DETAILED ") <> 0 Then
            forecastText = ParseWeatherDetailed(forecastText)
        End If

        SaveFile(saveFilePath, forecastText)

    End Sub

    ''' <summary>
    ''' This function searches for current weather-type tags and 
    ''' replaces them with current weather data for every instance found.
    ''' </summary>
    Public Function ParseWeatherCurrent(ByVal textToParse As String) As String
        ' Errors here skip only the failing statement, so a tag whose value cannot be obtained may
        ' be left in the text unreplaced.
        On Error Resume Next

        Dim iconName As String
        Dim ext As String
        Dim iconFile As System.IO.FileInfo
        Dim iconSet As String
        Dim iconDir As String
        Dim dummyLine As String

        dummyLine = textToParse

        iconSet = GetForecastsIcons()

        iconDir = AppPath() + "/Skins/Icons/" & iconSet

        Dim info As New System.IO.DirectoryInfo(iconDir)
        Dim iconFiles() As System.IO.FileInfo = info.GetFiles("*.*")

        iconName = ""
        ext = ""
        ' Only the first file in the icon folder is used, and only for its extension, which is
        ' passed to every icon tag. For example, "12.png" gives ".png". An empty folder leaves ext
        ' as "".
        For Each iconFile In iconFiles
            iconName = iconFile.Name
            ext = Mid(iconName, InStrRev(iconName, "."))
            Exit For
        Next

        ' Every tag ends with "]", so no tag occurs inside another, and the order of these
        ' replacements does not change the result. Replace compares as binary by default, so the
        ' tags are case-sensitive.
        If InStr(1, dummyLine, "[BAROMETER]") <> 0 Then
            dummyLine = Replace(dummyLine, "[BAROMETER]", GetTagBarometer(True))
        End If

        If InStr(1, dummyLine, "[BAROMETER PLAIN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[BAROMETER PLAIN]", GetTagBarometer(False))
        End If

        If InStr(1, dummyLine, "[CONDITION]") <> 0 Then
            dummyLine = Replace(dummyLine, "[CONDITION]", GetTagAny("Current", "Condition"))
        End If

        If InStr(1, dummyLine, "[DEW]") <> 0 Then
            dummyLine = Replace(dummyLine, "[DEW]", GetTagTemp("Current", "Dew", True, ""))
        End If

        If InStr(1, dummyLine, "[DEW PLAIN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[DEW PLAIN]", GetTagTemp("Current", "Dew", False, ""))
        End If

        If InStr(1, dummyLine, "[DEW RETURN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[DEW RETURN]", GetTagTemp("Current", "Dew", True, "Return"))
        End If

        If InStr(1, dummyLine, "[DEW PARENS]") <> 0 Then
            dummyLine = Replace(dummyLine, "[DEW PARENS]", GetTagTemp("Current", "Dew", True, "Parens"))
        End If

        If InStr(1, dummyLine, "[FEELS]") <> 0 Then
            dummyLine = Replace(dummyLine, "[FEELS]", GetTagTemp("Current", "Feels", True, ""))
        End If

        If InStr(1, dummyLine, "[FEELS PLAIN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[FEELS PLAIN]", GetTagTemp("Current", "Feels", False, ""))
        End If

        If InStr(1, dummyLine, "[FEELS RETURN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[FEELS RETURN]", GetTagTemp("Current", "Feels", True, "Return"))
        End If

        If InStr(1, dummyLine, "[FEELS PARENS]") <> 0 Then
            dummyLine = Replace(dummyLine, "[FEELS PARENS]", GetTagTemp("Current", "Feels", True, "Parens"))
        End If

        If InStr(1, dummyLine, "[HUMIDITY]") <> 0 Then
            dummyLine = Replace(dummyLine, "[HUMIDITY]", GetTagHumidity("Current", "Hum", True))
        End If

        If InStr(1, dummyLine, "[HUMIDITY PLAIN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[HUMIDITY PLAIN]", GetTagHumidity("Current", "Hum", False))
        End If

        If InStr(1, dummyLine, "[ICON]") <> 0 Then
            dummyLine = Replace(dummyLine, "[ICON]", GetTagIcon("Current", "Icon", iconSet, ext))
        End If

        If InStr(1, dummyLine, "[MOON]") <> 0 Then
            dummyLine = Replace(dummyLine, "[MOON]", Trim(GetTagAny("Current", "Moon")))
        End If

        If InStr(1, dummyLine, "[MOON ICON]") <> 0 Then
            dummyLine = Replace(dummyLine, "[MOON ICON]", GetTagIcon("Current", "MoonIcon", iconSet, ext))
        End If

        If InStr(1, dummyLine, "[SUNRISE]") <> 0 Then
            ' The plain tag passes the stored time through ConvertTime, while the AMPM variant
            ' inserts the stored value unchanged.
            dummyLine = Replace(dummyLine, "[SUNRISE]", ConvertTime(GetTagAny("Current", "Rise"), True))
        End If

        If InStr(1, dummyLine, "[SUNRISE AMPM]") <> 0 Then
            dummyLine = Replace(dummyLine, "[SUNRISE AMPM]", GetTagAny("Current", "Rise"))
        End If

        If InStr(1, dummyLine, "[SUNSET]") <> 0 Then
            dummyLine = Replace(dummyLine, "[SUNSET]", ConvertTime(GetTagAny("Current", "Set"), True))
        End If

        If InStr(1, dummyLine, "[SUNSET AMPM]") <> 0 Then
            dummyLine = Replace(dummyLine, "[SUNSET AMPM]", GetTagAny("Current", "Set"))
        End If

        If InStr(1, dummyLine, "[TEMP]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP]", GetTagTemp("Current", "Temp", True, ""))
        End If

        If InStr(1, dummyLine, "[TEMP PLAIN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP PLAIN]", GetTagTemp("Current", "Temp", False, ""))
        End If

        If InStr(1, dummyLine, "[TEMP RETURN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP RETURN]", GetTagTemp("Current", "Temp", True, "Return"))
        End If

        If InStr(1, dummyLine, "[TEMP PARENS]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP PARENS]", GetTagTemp("Current", "Temp", True, "Parens"))
        End If

        If InStr(1, dummyLine, "[TEMP HIGH]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP HIGH]", GetTagTemp("Current", "High", True, ""))
        End If

        If InStr(1, dummyLine, "[TEMP HIGH PLAIN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP HIGH PLAIN]", GetTagTemp("Current", "High", False, ""))
        End If

        If InStr(1, dummyLine, "[TEMP HIGH RETURN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP HIGH RETURN]", GetTagTemp("Current", "High", True, "Return"))
        End If

        If InStr(1, dummyLine, "[TEMP HIGH PARENS]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP HIGH PARENS]", GetTagTemp("Current", "High", True, "Parens"))
        End If

        If InStr(1, dummyLine, "[TEMP LOW]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP LOW]", GetTagTemp("Current", "Low", True, ""))
        End If

        If InStr(1, dummyLine, "[TEMP LOW PLAIN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP LOW PLAIN]", GetTagTemp("Current", "Low", False, ""))
        End If

        If InStr(1, dummyLine, "[TEMP LOW RETURN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP LOW RETURN]", GetTagTemp("Current", "Low", True, "Return"))
        End If

        If InStr(1, dummyLine, "[TEMP LOW PARENS]") <> 0 Then
            dummyLine = Replace(dummyLine, "[TEMP LOW PARENS]", GetTagTemp("Current", "Low", True, "Parens"))
        End If

        If InStr(1, dummyLine, "[TIME]") <> 0 Then
            ' CStr formats the current time using the current culture's date and time format.
            dummyLine = Replace(dummyLine, "[TIME]", CStr(System.DateTime.Now))
        End If

        If InStr(1, dummyLine, "[UV]") <> 0 Then
            ' GetTagUV takes the reverse argument from the other getters: False for the decorated
            ' tag and True for PLAIN.
            dummyLine = Replace(dummyLine, "[UV]", GetTagUV(False))
        End If

        If InStr(1, dummyLine, "[UV PLAIN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[UV PLAIN]", GetTagUV(True))
        End If

        If InStr(1, dummyLine, "[VISIBILITY]") <> 0 Then
            dummyLine = Replace(dummyLine, "[VISIBILITY]", GetTagVisibility(True))
        End If

        If InStr(1, dummyLine, "[VISIBILITY PLAIN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[VISIBILITY PLAIN]", GetTagVisibility(False))
        End If

        If InStr(1, dummyLine, "[WIND FULL]") <> 0 Then
            ' The three flags select which wind parts appear; the FULL, NO DIRECTION and NO GUST
            ' tags differ only in the last two flags.
            dummyLine = Replace(dummyLine, "[WIND FULL]", GetTagWind("Current", "", True, True, True))
        End If

        If InStr(1, dummyLine, "[WIND]") <> 0 Then
            dummyLine = Replace(dummyLine, "[WIND]", GetTagWind("Current", "", True, False, False))
        End If

        If InStr(1, dummyLine, "[WIND PLAIN]") <> 0 Then
            dummyLine = Replace(dummyLine, "[WIND PLAIN]", GetTagWind("Current", "", False, False, False))
        End If

        If InStr(1, dummyLine, "[WIND NO DIRECTION]") <> 0 Then
            dummyLine = Replace(dummyLine, "[WIND NO DIRECTION]", GetTagWind("Current", "", True, False, True))
        End If

        If InStr(1, dummyLine, "[WIND NO GUST]") <> 0 Then
            dummyLine = Replace(dummyLine, "[WIND NO GUST]", GetTagWind("Current", "", True, True, False))
        End If

        If InStr(1, dummyLine, "[WIND DIRECTION]") <> 0 Then
            dummyLine = Replace(dummyLine, "[WIND DIRECTION]", GetTagAny("Current", "WindDirection"))
        End If

        ' This runs after every substitution, so degree signs in the inserted values are also
        ' turned into the HTML entity; for example, "72°" becomes "72&deg;".
        dummyLine = Replace(dummyLine, "°", "&deg;")

        Return dummyLine

    End Function    ' ParseWeatherCurrent

End Module
