' Fills placeholder tags in skin template text with weather values read through GetSetting and the
' tag helpers, and returns the filled text. ParseWeatherMap inserts a radar or satellite map
' image, ParseWeatherHourly expands hourly loop blocks, and ParseWeatherCommon resolves city and
' update tags. ParseWeatherAlerts uses ParseWeatherCommon and also writes numbered AlertN.html
' pages from AlertN.txt files in the active city's folder under the current forecast skin.
' KillLocalAlertFiles deletes that same numbered series.
Partial Module modMisc

    ''' <summary>
    ''' Replaces every [MAP CONTENT] with a clickable map image built from the Map and Current
    ''' settings; text without the tag comes back unchanged.
    ''' </summary>
    Function ParseWeatherMap(ByVal textToParse As String) As String
        On Error Resume Next
        Dim s As String = textToParse
        Dim map As String
        Dim imgName As String
        Dim mapSize As String
        ' Any Map Type other than exactly "Satellite", including an empty one, selects the radar
        ' image.
        Select Case GetSetting("Map", "Type")
            Case "Satellite"
                imgName = "ussat"
            Case Else
                imgName = "usradar"
        End Select

        Dim rand As New Random
        Dim randNum As Integer
        ' The random value goes into the URL's rand parameter, so the image address varies from
        ' call to call.
        randNum = rand.Next

        mapSize = GetSetting("Map", "Width")
        ' The width setting is also used as the height, so an empty setting gives a 210 by 210
        ' image.
        If Len(mapSize) = 0 Then mapSize = "210"

        ' The click script reads the number after "&s=" in the current src, adds 0.3, and wraps to
        ' 0.1 once the result passes 1.3. Starting from 0.4, clicks step to about 0.7, then 1.0,
        ' and later back to 0.1. This works only while s stays the last query parameter, because
        ' the script parses everything after "&s=".
        map = "<A HREF=""javascript:void(0)"" ONCLICK=""var map = document.all.map.src; var a = map.indexOf('&s='); var zoom = parseFloat(map.substring(a+3))+.3; if(zoom > 1.3){zoom=0.1;} document.all.map.src = map.substring(0,a+3)+zoom;""><IMG STYLE=""position:absolute;top:0;left:0;"" WIDTH=""" & mapSize & """ HEIGHT=""" & mapSize & """ ID=""map"" SRC=""http://mapserver.weather.com/MapServer?map=" & imgName & "&d=24&type=image/jpeg&lat=" & GetSetting("Current", "Latitude") & "&long=" & GetSetting("Current", "Longitude") & "&w=" & mapSize & "&h=" & mapSize & "&rand=" & randNum & "&s=0.4"" BORDER=""0"" STYLE=""border:solid 1px #222;""></A>"

        If InStr(1, s, "[MAP CONTENT]") Then
            s = Replace(s, "[MAP CONTENT]", map)
        End If
        Return s
    End Function

    ''' <summary>
    ''' Deletes Alert1.txt and Alert1.html, then Alert2, and so on, from the active city's folder
    ''' under the current forecast skin; ParseWeatherAlerts reads and writes these same names.
    ''' </summary>
    Sub KillLocalAlertFiles()
        Dim i As Integer = 1
        Dim cityCode As String
        Dim directory As String
        cityCode = GetSetting("ActiveCity", "Code")
        directory = (AppPath() & "\Skins\Forecasts\" & GetForecastsSkin() & "\") & cityCode

        ' The loop stops at the first number whose .txt call returns False, or whose .html call
        ' returns False after its .txt was handled. Any files numbered after a gap are left in
        ' place.
        Do While KillIt(directory & "\Alert" & i & ".txt") = True
            If KillIt(directory & "\Alert" & i & ".html") = False Then Exit Do
            i = i + 1
        Loop
    End Sub
    ''' <summary>
    ''' Replaces each [HOURLY LOOP ...]...[/HOURLY LOOP] block with copies of its templates filled
    ''' for consecutive hours, handling one block per pass, and then HTML-encodes degree signs.
    ''' </summary>
    Function ParseWeatherHourly(ByVal TextToParse As String) As String
        Dim lngCount As Integer
        On Error Resume Next
        Dim lngNext As Long
        Dim arrFiles() As IO.FileInfo
        Dim lngNext2 As Long
        Dim lngEnd As Long
        Dim lngCountStart As Integer
        Dim lngTag As Long
        Dim d As IO.DirectoryInfo
        Dim lastPass As Boolean
        Dim file As IO.FileInfo
        Dim fileName As String

        Dim strIconSet As String
        Dim sNewHTML_HourLoop As String
        Dim strAllTemplates() As String
        Dim strTemplate As String

        Dim sPart As String
        Dim s As String = TextToParse
        Dim ext As String = ""
        Dim key As Integer
        strIconSet = GetForecastsIcons()
        d = New IO.DirectoryInfo(AppPath() & "/Skins/Icons/" & strIconSet)
        arrFiles = d.GetFiles("*.*")
        ' ext keeps the dot and comes only from the first file the icon folder returns. It is
        ' passed to GetTagIcon for every hour, so the set's icons are assumed to share one
        ' extension. If the folder is empty, ext stays "".
        For Each file In arrFiles
            fileName = file.Name
            ext = Mid(fileName, InStrRev(fileName, "."))
            Exit For
        Next


        Do
            DoEvents()
            ' Each pass starts again from the first template, with START defaulting to 1 and no
            ' further pass unless a block is replaced.
            key = 0
            lastPass = True
            lngCountStart = 1
            sNewHTML_HourLoop = ""
            '' Find the HOURLY LOOP block, if any.
            ' [HOURLY LOOP COUNT=11 START=2]
            ' [TEMPLATE][HOURLY DATE][HOURLY ICON RETURN][/TEMPLATE]
            ' [/HOURLY LOOP]
            lngNext = InStr(1, s, "[HOURLY LOOP ", CompareMethod.Text)
            If lngNext > 0 Then
                lngEnd = InStr(CInt(lngNext), s, "]", CompareMethod.Text)
                If lngEnd > 0 Then

                    ' sPart holds only the opening tag, up to its first "]", so COUNT= and START=
                    ' are searched for only there.
                    sPart = Mid(s, CInt(lngNext), CInt(lngEnd - lngNext + 1))

                    '' Read the count tag, if any.
                    lngTag = InStr(1, sPart, "COUNT=")
                    Select Case lngTag
                        Case Is > 0
                            ' Two digits are read unless a "]" follows the first one. "COUNT=11
                            ' START=2]" gives 11, "COUNT=5]" gives 5, and "*" takes the count of
                            ' hours.
                            Select Case Mid(sPart, CInt(lngTag + 7), 1)
                                Case Is <> "]"
                                    If Mid(sPart, CInt(lngTag + 6), 1) = "*" Then lngCount = GetSetting("Hourly", "Count") Else lngCount = Mid(sPart, CInt(lngTag + 6), 2)
                                Case Else
                                    Select Case Mid(sPart, CInt(lngTag + 6), 1)
                                        Case "*"
                                            lngCount = GetSetting("Hourly", "Count")
                                        Case Else
                                            lngCount = Mid(sPart, CInt(lngTag + 6), 1)
                                    End Select
                            End Select
                        Case Else
                            '' Use default.
                            lngCount = GetSetting("Hourly", "Count")
                    End Select

                    '' Read the start tag, if any
                    lngTag = InStr(1, sPart, "START=")
                    Select Case lngTag
                        Case Is > 0
                            ' START is read the same way as COUNT, two digits unless "]" follows
                            ' the first one, but it has no "*" form.
                            Select Case Mid(sPart, CInt(lngTag + 7), 1)
                                Case Is <> "]"
                                    lngCountStart = Mid(sPart, CInt(lngTag + 6), 2)
                                Case Else
                                    lngCountStart = Mid(sPart, CInt(lngTag + 6), 1)
                            End Select
                    End Select

                    lngNext2 = lngEnd
                    lngEnd = InStr(CInt(lngNext2 + 1), s, "[/HOURLY LOOP]", CompareMethod.Text)
                    ' A block with no closing tag is left as it is, and the passes end.
                    If lngEnd = 0 Then Exit Do

                    ' The text between the tags loses [TEMPLATE] markers and line breaks, and each
                    ' [/TEMPLATE] becomes the split marker. So
                    ' "[TEMPLATE]A[/TEMPLATE][TEMPLATE]B[/TEMPLATE]" gives {"A", "B", ""}, with an
                    ' empty last element after the final closing tag.
                    strAllTemplates = Split(Trim(Replace(Replace(Replace(Mid(s, CInt(lngNext2 + 1), CInt(lngEnd - lngNext2 - 1)), "[TEMPLATE]", ""), "[/TEMPLATE]", "!@#$%^&*"), vbCrLf, "")), "!@#$%^&*")
                    For lngNext2 = 1 To lngCount
                        DoEvents()
                        strTemplate = strAllTemplates(key)

                        '' Now process everything but the hourly loops.
                        If InStr(1, strTemplate, "[HOURLY CONDITION]") Then strTemplate = Replace(strTemplate, "[HOURLY CONDITION]", GetTagAny("Hourly", "Condition" & CStr(lngNext2 + lngCountStart - 1)))
                        If InStr(1, strTemplate, "[HOURLY DAY]") Then strTemplate = Replace(strTemplate, "[HOURLY DAY]", GetTagAny("Hourly", "Day" & CStr(lngNext2 + lngCountStart - 1)))
                        If InStr(1, strTemplate, "[HOURLY DAY ABBREV]") Then strTemplate = Replace(strTemplate, "[HOURLY DAY ABBREV]", AbbreviateDay(GetTagAny("Hourly", "Day" & CStr(lngNext2 + lngCountStart - 1))))
                        If InStr(1, strTemplate, "[HOURLY DEW]") Then strTemplate = Replace(strTemplate, "[HOURLY DEW]", GetTagTemp("Hourly", "Dew" & CStr(lngNext2 + lngCountStart - 1), True, ""))
                        If InStr(1, strTemplate, "[HOURLY DEW RETURN]") Then strTemplate = Replace(strTemplate, "[HOURLY DEW RETURN]", GetTagTemp("Hourly", "Dew" & CStr(lngNext2 + lngCountStart - 1), True, "Return"))
                        If InStr(1, strTemplate, "[HOURLY DEW PARENS]") Then strTemplate = Replace(strTemplate, "[HOURLY DEW PARENS]", GetTagTemp("Hourly", "Dew" & CStr(lngNext2 + lngCountStart - 1), True, "Parens"))
                        If InStr(1, strTemplate, "[HOURLY FEELS]") Then strTemplate = Replace(strTemplate, "[HOURLY FEELS]", GetTagTemp("Hourly", "Feels" & CStr(lngNext2 + lngCountStart - 1), True, ""))
                        If InStr(1, strTemplate, "[HOURLY FEELS RETURN]") Then strTemplate = Replace(strTemplate, "[HOURLY FEELS RETURN]", GetTagTemp("Hourly", "Feels" & CStr(lngNext2 + lngCountStart - 1), True, "Return"))
                        If InStr(1, strTemplate, "[HOURLY FEELS PARENS]") Then strTemplate = Replace(strTemplate, "[HOURLY FEELS PARENS]", GetTagTemp("Hourly", "Feels" & CStr(lngNext2 + lngCountStart - 1), True, "Parens"))
                        If InStr(1, strTemplate, "[HOURLY HOUR]") Then strTemplate = Replace(strTemplate, "[HOURLY HOUR]", ConvertHourForDisplay(GetTagAny("Hourly", "Hour" & CStr(lngNext2 + lngCountStart - 1))))
                        If InStr(1, strTemplate, "[HOURLY HUMIDITY]") Then strTemplate = Replace(strTemplate, "[HOURLY HUMIDITY]", GetTagHumidity("Hourly", "Hum" & CStr(lngNext2 + lngCountStart - 1), True))
                        If InStr(1, strTemplate, "[HOURLY ICON]") Then strTemplate = Replace(strTemplate, "[HOURLY ICON]", GetTagIcon("Hourly", "Icon" & CStr(lngNext2 + lngCountStart - 1), strIconSet, ext))
                        If InStr(1, strTemplate, "[HOURLY PRECIPITATION]") Then strTemplate = Replace(strTemplate, "[HOURLY PRECIPITATION]", GetTagPrecipitation("Hourly", "Pre" & CStr(lngNext2 + lngCountStart - 1), True))
                        If InStr(1, strTemplate, "[HOURLY TEMP]") Then strTemplate = Replace(strTemplate, "[HOURLY TEMP]", GetTagTemp("Hourly", "Temp" & CStr(lngNext2 + lngCountStart - 1), True, ""))
                        If InStr(1, strTemplate, "[HOURLY TEMP RETURN]") Then strTemplate = Replace(strTemplate, "[HOURLY TEMP RETURN]", GetTagTemp("Hourly", "Temp" & CStr(lngNext2 + lngCountStart - 1), True, "Return"))
                        If InStr(1, strTemplate, "[HOURLY TEMP PARENS]") Then strTemplate = Replace(strTemplate, "[HOURLY TEMP PARENS]", GetTagTemp("Hourly", "Temp" & CStr(lngNext2 + lngCountStart - 1), True, "Parens"))
                        ' The wind tags pass only the hour number to GetTagWind, without a
                        ' field-name prefix, and choose a variant through the three Boolean
                        ' arguments.
                        If InStr(1, strTemplate, "[HOURLY WIND FULL]") Then strTemplate = Replace(strTemplate, "[HOURLY WIND FULL]", GetTagWind("Hourly", CStr(lngNext2 + lngCountStart - 1), True, True, True))
                        If InStr(1, strTemplate, "[HOURLY WIND]") Then strTemplate = Replace(strTemplate, "[HOURLY WIND]", GetTagWind("Hourly", CStr(lngNext2 + lngCountStart - 1), True, False, False))
                        If InStr(1, strTemplate, "[HOURLY WIND PLAIN]") Then strTemplate = Replace(strTemplate, "[HOURLY WIND PLAIN]", GetTagWind("Hourly", CStr(lngNext2 + lngCountStart - 1), False, False, False))
                        If InStr(1, strTemplate, "[HOURLY WIND NO DIRECTION]") Then strTemplate = Replace(strTemplate, "[HOURLY WIND NO DIRECTION]", GetTagWind("Hourly", CStr(lngNext2 + lngCountStart - 1), True, False, True))
                        If InStr(1, strTemplate, "[HOURLY WIND NO GUST]") Then strTemplate = Replace(strTemplate, "[HOURLY WIND NO GUST]", GetTagWind("Hourly", CStr(lngNext2 + lngCountStart - 1), True, True, False))
                        If InStr(1, strTemplate, "[HOURLY WIND DIRECTION]") Then strTemplate = Replace(strTemplate, "[HOURLY WIND DIRECTION]", GetTagAny("Hourly", "WindDirection" & CStr(lngNext2 + lngCountStart - 1)))
                        If InStr(1, strTemplate, "[&nbsp;CALM]") Then strTemplate = Replace(strTemplate, "&nbsp;CALM", "")
                        ' A template copy is kept only if some tag changed it, so a template
                        ' without recognised tags adds nothing to the output.
                        If strTemplate <> strAllTemplates(key) Then sNewHTML_HourLoop = sNewHTML_HourLoop & strTemplate
                        ' key cycles over every element except the last, which skips the trailing
                        ' empty piece. {"A", "B", ""} alternates A, B, A, and {"A", ""} always
                        ' uses A. A block with no [/TEMPLATE] gives one element, and key stays 0.
                        If UBound(strAllTemplates) > 0 Then
                            key = key + 1
                            If key > UBound(strAllTemplates) - 1 Then key = 0
                        End If
                    Next
                    ' Splices the output in place of the whole block. The 14 is the length of
                    ' "[/HOURLY LOOP]", so the text resumes just after the closing tag.
                    s = Mid(s, 1, CInt(lngNext - 1)) & sNewHTML_HourLoop & Mid(s, CInt(lngEnd + 14))
                    ' Another pass is forced because more blocks may follow; the loop ends on the
                    ' first pass that finds no complete block.
                    lastPass = False
                End If
            End If
        Loop Until lastPass = True

        ' Runs once after all blocks are expanded, so degree signs from templates and from tag
        ' values are both encoded.
        s = Replace(s, "°", "&deg;")

        Return s
    End Function
    ''' <summary>
    ''' Each tag is replaced everywhere it occurs. City name and alert values are trimmed before
    ''' insertion; tags that are absent are left alone.
    ''' </summary>
    Function ParseWeatherCommon(ByVal textToParse As String) As String
        On Error Resume Next
        Dim s As String

        s = textToParse
        If InStr(1, s, "[CODE]") Then s = Replace(s, "[CODE]", GetTagAny("ActiveCity", "Code"))
        If InStr(1, s, "[DOWNLOADED DATETIME]") Then s = Replace(s, "[DOWNLOADED DATETIME]", ConvertTime(GetTagAny("Current", "Downloaded"), True))
        If InStr(1, s, "[LOCATION]") Then s = Replace(s, "[LOCATION]", Trim(GetTagAny("ActiveCity", "City")))
        If InStr(1, s, "[UPDATED]") Then s = Replace(s, "[UPDATED]", GetTagUpdated())
        If InStr(1, s, "[ALERTS AVAILABLE]") Then s = Replace(s, "[ALERTS AVAILABLE]", Trim(GetTagAny("Current", "AlertsAvailable")))
        If InStr(1, s, "[ALERTS COUNT]") Then s = Replace(s, "[ALERTS COUNT]", Trim(GetTagAny("Current", "AlertCount")))
        Return s
    End Function

    ''' <summary>
    ''' Replaces [ALERT CONTENT], matching case-insensitively, with either a no-alerts message or a
    ''' list of links. As a side effect, it writes one AlertN.html page per alert into the city
    ''' folder.
    ''' </summary>
    Function ParseWeatherAlerts(ByVal textToParse As String) As String
        On Error Resume Next
        Dim i As Integer
        Dim alerts() As String
        Dim alertList As String = ""
        Dim alertBlurb As String
        Dim cityCode As String
        Dim lastPass As Boolean
        Dim s As String = textToParse
        cityCode = GetSetting("ActiveCity", "Code")

        Do
            DoEvents()
            ' lastPass is never cleared in the body, so the Do loop runs exactly once; Replace
            ' still handles every occurrence of the tag.
            lastPass = True
            If InStr(1, s, "[ALERT CONTENT]", CompareMethod.Text) Then
                alertBlurb = GetSetting("Current", "AlertBlurb")
                Select Case Len(alertBlurb)
                    Case 0
                        ' The message is passed through ParseWeatherCommon so that [LOCATION]
                        ' becomes the active city name.
                        alertList = ParseWeatherCommon("No severe alerts have been issued for [LOCATION].")

                    Case Else
                        Dim alertTemplate As String
                        Dim root As String
                        root = AppPath() & "\Skins\Forecasts\" & GetForecastsSkin()
                        ' AlertText.wtp is read and given its common tags once, then reused as the
                        ' base for every alert page.
                        alertTemplate = ReadFile(root & "\AlertText.wtp")
                        alertTemplate = ParseWeatherCommon(alertTemplate)
                        ' The blurb holds one entry per alert, separated by "|||". Entry i is
                        ' linked to Alert(i+1).html, so entries and the AlertN.txt files must be
                        ' numbered in the same order, starting at 1.
                        alerts = Split(GetSetting("Current", "AlertBlurb"), "|||")
                        i = 0
                        Do While i <= UBound(alerts)
                            ' Entries after the first are separated by a blank line, using two BR
                            ' tags.
                            If Len(alertList) Then alertList = alertList & "<BR><BR>"
                            alertList = alertList & "<A HREF=""Alert" & CStr(i + 1) & ".html"">" & alerts(i) & "</A>"
                            Dim fileName As String = root & "\" & cityCode & "\Alert" & CStr(i + 1) & ".html"
                            ' The page is the template with [ALERT TEXT] replaced by the matching
                            ' .txt file's contents, so the .txt files must already exist in the
                            ' city folder.
                            SaveFile(fileName, Replace(alertTemplate, "[ALERT TEXT]", ReadFile(root & "\" & cityCode & "\Alert" & CStr(i + 1) & ".txt")))
                            i = i + 1
                        Loop
                End Select
                s = Replace(s, "[ALERT CONTENT]", alertList, , , CompareMethod.Text)
            End If
        Loop Until lastPass = True
        Erase alerts
        Return s
    End Function
End Module
