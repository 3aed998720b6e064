' Expands every loop block of the form [DAILY LOOP ...]...[/DAILY LOOP] in skin text into repeated
' per-day forecast markup. ParseWeatherDaily works in passes, and each pass handles the first loop
' block left in the text. It reads that block's COUNT and START values and splits the body into
' templates. It then fills the templates in turn with one day's values from GetTagAny, GetTagTemp,
' GetTagIcon and the other tag helpers, keyed by field name plus day number. Before any pass, one
' file extension is taken from the configured forecast icon folder and used for all icon tags;
' after the last pass, degree signs become HTML entities.
Option Explicit On

Partial Module modMisc
#Region "Weather Parse Routines"
    Function ParseWeatherDaily(ByVal TextToParse As String) As String
        ' Any statement that raises an error is skipped and execution goes on at the next one, so
        ' a value that CInt cannot convert does not stop the parse; the variable it would have set
        ' keeps its earlier value.
        On Error Resume Next
        Dim start As Long, endPos As Long, lngX As Long, openTagEnd As Long
        Dim i As Integer, count As Integer, lastPass As Boolean, daystart As Integer
        Dim iconDir As IO.DirectoryInfo, iconFiles() As IO.FileInfo, iconFile As IO.FileInfo
        Dim s As String, iconSet As String, loopTag As String, ext As String, template As String, dailyData As String
        Dim templates() As String
        s = TextToParse

        ext = ""

        ' iconSet names a subfolder of Skins/Icons under AppPath, and it is also passed to
        ' GetTagIcon, so icon tags use the same set whose extension is read below.
        iconSet = GetForecastsIcons

        iconDir = New IO.DirectoryInfo(AppPath & "/Skins/Icons/" & iconSet)
        iconFiles = iconDir.GetFiles("*.*")

        For Each iconFile In iconFiles
            Dim sFile As String = iconFile.Name
            ' Only the first file in the icon folder is looked at. Its extension, dot included, is
            ' used for every icon: "sun.png" gives ".png". An empty folder leaves ext as "".
            ext = Mid(sFile, InStrRev(sFile, ".")) : Exit For
        Next

        ' Each pass finds only the first loop block still in s; after its output is spliced in,
        ' the next pass searches the changed text again from the beginning.
        Do
            ' DoEvents lets the application handle pending window messages between passes.
            DoEvents()
            ' Per-pass state is reset here: the template index returns to 0, START defaults to day
            ' 1 and the output buffer is emptied. lastPass starts True so that any path without a
            ' splice ends the loop.
            i = 0
            lastPass = True
            daystart = 1
            dailyData = ""
            ' The opening tag is matched without regard to case and must include the trailing
            ' space, so a bare "[DAILY LOOP]" with no parameters is never found.
            start = InStr(1, s, "[DAILY LOOP ", CompareMethod.Text)
            If start > 0 Then
                ' The first "]" after the tag's start closes the opening tag; if there is none,
                ' lastPass stays True and the passes end.
                endPos = InStr(CInt(start), s, "]", CompareMethod.Text)
                If endPos > 0 Then
                    ' loopTag holds the whole opening tag with its brackets, e.g. "[DAILY LOOP
                    ' COUNT=5 START=2]", and both parameters are searched for only within it.
                    loopTag = Mid$(s, CInt(start), CInt(endPos - start) + 1)
                    lngX = InStr(1, loopTag, "COUNT=")
                    If lngX > 0 Then
                        ' The value after "COUNT=" is one or two characters. If the second
                        ' character is not "]" and the first not "*", both are read: "COUNT=10]"
                        ' gives 10 and "COUNT=5]" gives 5. "COUNT=*" and a missing COUNT both take
                        ' the user's daily count setting.
                        Select Case Mid(loopTag, CInt(lngX + 7), 1) <> "]" And Mid(loopTag, CInt(lngX + 6), 1) <> "*"
                            Case True
                                count = CInt(Mid(loopTag, CInt(lngX + 6), 2))
                            Case False
                                Select Case Mid(loopTag, CInt(lngX + 6), 1)
                                    Case Is = "*"
                                        count = GetSetting("Daily", "Count")
                                    Case Else
                                        count = CInt(Mid(loopTag, CInt(lngX + 6), 1))
                                End Select
                        End Select
                    Else
                        count = GetSetting("Daily", "Count")
                    End If
                    ' START is read the same way as COUNT but has no "*" form: "START=2]" gives 2
                    ' and "START=12]" gives 12, and without START the first day used is 1.
                    lngX = InStr(1, loopTag, "START=")
                    If lngX > 0 Then
                        Select Case Mid(loopTag, CInt(lngX + 7), 1) <> "]"
                            Case True
                                daystart = CInt(Mid(loopTag, CInt(lngX + 6), 2))
                            Case False
                                daystart = CInt(Mid(loopTag, CInt(lngX + 6), 1))
                        End Select
                    End If
                    ' openTagEnd keeps the position of the opening tag's "]" because endPos is
                    ' reused for the closing tag, and the body is cut out between the two.
                    openTagEnd = endPos
                    ' From here endPos points at the closing tag, whose length of 13 is skipped when
                    ' the block is spliced out below.
                    endPos = InStr(CInt(openTagEnd), s, "[/DAILY LOOP]", CompareMethod.Text)
                    ' A block with no closing tag is left as it is, and the passes end.
                    If endPos = 0 Then Exit Do
                    ' The body lies strictly between the opening "]" and the closing tag.
                    ' [TEMPLATE] is dropped, [/TEMPLATE] becomes a separator, and line breaks and
                    ' outer spaces are removed. The tag names are matched with exact case. For
                    ' example, "[TEMPLATE]A[/TEMPLATE][TEMPLATE]B[/TEMPLATE]" splits into "A", "B"
                    ' and a trailing "", while a body with no [/TEMPLATE] gives a single element.
                    templates = Split(Trim(Replace(Replace(Replace(Mid(s, CInt(openTagEnd + 1), endPos - CInt(openTagEnd) - 1), "[TEMPLATE]", "", 1, -1, CompareMethod.Binary), "[/TEMPLATE]", "!@#$%^&*", 1, -1, CompareMethod.Binary), vbNewLine, "")), "!@#$%^&*")
                    ' Loop step lngX reads data for day lngX + daystart - 1, so START=3 with
                    ' COUNT=2 uses days 3 and 4. A COUNT of 0 runs no steps, and the block is
                    ' replaced by nothing.
                    For lngX = 1 To count
                        ' The copy is edited so that templates(i) stays unchanged for the
                        ' comparison after the replacements.
                        template = templates(i)
                        ' Each tag is checked and replaced separately with exact case. The closing
                        ' bracket keeps a shorter tag such as [DAILY DAY] from matching inside
                        ' [DAILY DAY ABBREV], so the order of these checks has no effect on the
                        ' result.
                        If InStr(1, template, "[DAILY CONDITION DAY]", CompareMethod.Binary) Then
                            ' Day variants use suffix 1 and night variants suffix 2, followed by
                            ' the day number: on day 3 the keys are Condition13 and Condition23.
                            template = Replace(template, "[DAILY CONDITION DAY]", GetTagAny("Daily", "Condition1" & (lngX + daystart - 1)))
                        End If
                        If InStr(1, template, "[DAILY CONDITION NIGHT]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY CONDITION NIGHT]", GetTagAny("Daily", "Condition2" & (lngX + daystart - 1)))
                        End If
                        If InStr(1, template, "[DAILY DATE]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY DATE]", GetTagAny("Daily", "Date" & (lngX + daystart - 1)))
                        End If
                        If InStr(1, template, "[DAILY DAY]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY DAY]", GetTagAny("Daily", "Day" & (lngX + daystart - 1)))
                        End If
                        If InStr(1, template, "[DAILY DAY ABBREV]", CompareMethod.Binary) Then
                            ' ABBREV reads the same Day value as [DAILY DAY] and passes it through
                            ' AbbreviateDay.
                            template = Replace(template, "[DAILY DAY ABBREV]", AbbreviateDay(GetTagAny("Daily", "Day" & (lngX + daystart - 1))))
                        End If
                        If InStr(1, template, "[DAILY HI]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY HI]", GetTagTemp("Daily", "Hi" & (lngX + daystart - 1), True, ""))
                        End If
                        If InStr(1, template, "[DAILY HI RETURN]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY HI RETURN]", GetTagTemp("Daily", "Hi" & (lngX + daystart - 1), True, "Return"))
                        End If
                        If InStr(1, template, "[DAILY HI PARENS]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY HI PARENS]", GetTagTemp("Daily", "Hi" & (lngX + daystart - 1), True, "Parens"))
                        End If
                        If InStr(1, template, "[DAILY HUMIDITY DAY]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY HUMIDITY DAY]", GetTagHumidity("Daily", "Hum1" & (lngX + daystart - 1), True))
                        End If
                        If InStr(1, template, "[DAILY HUMIDITY NIGHT]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY HUMIDITY NIGHT]", GetTagHumidity("Daily", "Hum2" & (lngX + daystart - 1), True))
                        End If
                        If InStr(1, template, "[DAILY ICON DAY]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY ICON DAY]", GetTagIcon("Daily", "Icon1" & (lngX + daystart - 1), iconSet, ext))
                        End If
                        If InStr(1, template, "[DAILY ICON NIGHT]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY ICON NIGHT]", GetTagIcon("Daily", "Icon2" & (lngX + daystart - 1), iconSet, ext))
                        End If
                        If InStr(1, template, "[DAILY LO]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY LO]", GetTagTemp("Daily", "Lo" & (lngX + daystart - 1), True, ""))
                        End If
                        If InStr(1, template, "[DAILY LO RETURN]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY LO RETURN]", GetTagTemp("Daily", "Lo" & (lngX + daystart - 1), True, "Return"))
                        End If
                        If InStr(1, template, "[DAILY LO PARENS]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY LO PARENS]", GetTagTemp("Daily", "Lo" & (lngX + daystart - 1), True, "Parens"))
                        End If
                        If InStr(1, template, "[DAILY MOON ICON]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY MOON ICON]", GetTagIcon("Daily", "MoonIcon" & (lngX + daystart - 1), iconSet, ext))
                        End If
                        If InStr(1, template, "[DAILY MOON]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY MOON]", GetTagAny("Daily", "Moon" & (lngX + daystart - 1)))
                        End If
                        If InStr(1, template, "[DAILY PRECIPITATION DAY]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY PRECIPITATION DAY]", GetTagPrecipitation("Daily", "Pre1" & (lngX + daystart - 1), True))
                        End If

                        If InStr(1, template, "[DAILY PRECIPITATION NIGHT]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY PRECIPITATION NIGHT]", GetTagPrecipitation("Daily", "Pre2" & (lngX + daystart - 1), True))
                        End If
                        If InStr(1, template, "[DAILY SUNRISE]", CompareMethod.Binary) Then
                            ' SUNRISE and SUNSET pass the stored value through ConvertTime with
                            ' False, while their AMPM forms insert the stored value unchanged.
                            template = Replace(template, "[DAILY SUNRISE]", ConvertTime(GetTagAny("Daily", "Rise" & (lngX + daystart - 1)), False))
                        End If
                        If InStr(1, template, "[DAILY SUNRISE AMPM]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY SUNRISE AMPM]", GetTagAny("Daily", "Rise" & (lngX + daystart - 1)))
                        End If
                        If InStr(1, template, "[DAILY SUNSET]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY SUNSET]", ConvertTime(GetTagAny("Daily", "Set" & (lngX + daystart - 1)), False))
                        End If
                        If InStr(1, template, "[DAILY SUNSET AMPM]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY SUNSET AMPM]", GetTagAny("Daily", "Set" & (lngX + daystart - 1)))
                        End If
                        If InStr(1, template, "[DAILY WIND FULL DAY]", CompareMethod.Binary) Then
                            ' Wind keys are only "1" or "2" followed by the day number, e.g. "13"
                            ' for day 3 and "23" for night 3. The three flags differ by tag: FULL
                            ' passes all True, PLAIN all False, and the NO DIRECTION and NO GUST
                            ' forms each clear one flag.
                            template = Replace(template, "[DAILY WIND FULL DAY]", GetTagWind("Daily", "1" & (lngX + daystart - 1), True, True, True))
                        End If
                        If InStr(1, template, "[DAILY WIND DAY]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY WIND DAY]", GetTagWind("Daily", "1" & (lngX + daystart - 1), True, False, False))
                        End If
                        If InStr(1, template, "[DAILY WIND PLAIN DAY]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY WIND PLAIN DAY]", GetTagWind("Daily", "1" & (lngX + daystart - 1), False, False, False))
                        End If

                        If InStr(1, template, "[DAILY WIND FULL NIGHT]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY WIND FULL NIGHT]", GetTagWind("Daily", "2" & (lngX + daystart - 1), True, True, True))
                        End If
                        If InStr(1, template, "[DAILY WIND NIGHT]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY WIND NIGHT]", GetTagWind("Daily", "2" & (lngX + daystart - 1), True, False, False))
                        End If

                        If InStr(1, template, "[DAILY WIND PLAIN NIGHT]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY WIND PLAIN NIGHT]", GetTagWind("Daily", "2" & (lngX + daystart - 1), False, False, False))
                        End If

                        If InStr(1, template, "[DAILY WIND NO DIRECTION DAY]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY WIND NO DIRECTION DAY]", GetTagWind("Daily", "1" & (lngX + daystart - 1), True, False, True))
                        End If
                        If InStr(1, template, "[DAILY WIND NO GUST DAY]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY WIND NO GUST DAY]", GetTagWind("Daily", "1" & (lngX + daystart - 1), True, True, False))
                        End If
                        If InStr(1, template, "[DAILY WIND NO DIRECTION NIGHT]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY WIND NO DIRECTION NIGHT]", GetTagWind("Daily", "2" & (lngX + daystart - 1), True, False, True))
                        End If
                        If InStr(1, template, "[DAILY WIND NO GUST NIGHT]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY WIND NO GUST NIGHT]", GetTagWind("Daily", "2" & (lngX + daystart - 1), True, True, False))
                        End If
                        If InStr(1, template, "[DAILY WIND DIRECTION DAY]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY WIND DIRECTION DAY]", GetTagAny("Daily", "WindDirection1" & (lngX + daystart - 1)))
                        End If
                        If InStr(1, template, "[DAILY WIND DIRECTION NIGHT]", CompareMethod.Binary) Then
                            template = Replace(template, "[DAILY WIND DIRECTION NIGHT]", GetTagAny("Daily", "WindDirection2" & (lngX + daystart - 1)))
                        End If

                        ' Only a template changed by at least one replacement is added, so a
                        ' template with no daily tags, or the empty element after the last
                        ' [/TEMPLATE], adds nothing to the output.
                        If template <> templates(i) Then dailyData = dailyData & template
                        ' The templates rotate across days but skip the last element. With
                        ' elements A, B and "" (UBound 2), i runs 0, 1, 0, 1. With a single
                        ' element (UBound 0), that element is reused for every day.
                        If UBound(templates) > 0 Then
                            i = i + 1
                            If i > UBound(templates) - 1 Then i = 0
                        End If
                    Next
                    ' Everything from the "[" of the opening tag through the end of the closing
                    ' tag is replaced by the joined day output, and the text before and after the
                    ' block is kept.
                    s = Mid$(s, 1, CInt(start - 1)) & dailyData & Mid$(s, CInt(endPos + 13))
                    ' Clearing lastPass makes the loop run another pass to look for the next loop
                    ' block.
                    lastPass = False
                End If
            End If
        Loop Until lastPass = True
        ' The degree sign is turned into the HTML entity once, after all passes, across the whole
        ' text and not only inside loop output.
        s = Replace(s, "°", "&deg;")
        Return s
    End Function
#End Region
End Module
