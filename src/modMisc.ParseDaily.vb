Option Explicit On

Partial Module modMisc
#Region "Weather Parse Routines"
    ''' <summary>
    ''' Expands every [DAILY LOOP ...] ... [/DAILY LOOP] block in the template into one copy per
    ''' forecast day and returns the filled text.
    ''' </summary>
    Function ParseWeatherDaily(ByVal TextToParse As String) As String
        ' Any failing step, such as a missing icon folder, a non-numeric COUNT or START, or an
        ' out-of-range index, is skipped, and the next statement runs.
        On Error Resume Next
        Dim start As Long, et As Long, lngX As Long, lngMax As Long
        Dim i As Integer, count As Integer, exit_loop As Boolean, daystart As Integer
        Dim td As IO.DirectoryInfo, tdi() As IO.FileInfo, tdit As IO.FileInfo
        Dim s As String, d As String, s2 As String, wf As String, s3 As String, s4 As String
        Dim StringBreak() As String
        s = TextToParse

        d = ""
        wf = ""

        d = GetForecastsIcons

        td = New IO.DirectoryInfo(AppPath & "/Skins/Icons/" & d)
        tdi = td.GetFiles("*.*")

        For Each tdit In tdi
            Dim sFile As String = tdit.Name.ToString
            ' Only the first file in the icon folder is looked at. Its extension, dot included, is
            ' used for every icon: "sun.png" gives ".png". An empty folder leaves wf as "".
            wf = Mid(sFile, InStrRev(sFile, ".")) : Exit For
        Next

        ' Each pass replaces only the first remaining block, so the loop repeats until no opening
        ' tag with a closing "]" is left.
        Do
            DoEvents()
            i = 0
            exit_loop = True
            daystart = 1
            s4 = ""
            ' The opening tag is matched without regard to case, but the day tags below are
            ' matched case-sensitively.
            start = InStr(1, s, "[DAILY LOOP ", CompareMethod.Text)
            If start > 0 Then
                et = InStr(CInt(start), s, "]", CompareMethod.Text)
                If et > 0 Then
                    s2 = Mid$(s, CInt(start), CInt(et - start) + 1)
                    lngX = InStr(1, s2, "COUNT=")
                    If lngX > 0 Then
                        ' The value after "COUNT=" is one or two characters. If the second
                        ' character is not "]" and the first not "*", both are read: "COUNT=10]"
                        ' gives 10 and "COUNT=5]" gives 5. "COUNT=*" and a missing COUNT both take
                        ' the user's daily count setting.
                        Select Case Mid(s2, CInt(lngX + 7), 1) <> "]" And Mid(s2, CInt(lngX + 6), 1) <> "*"
                            Case True
                                count = CInt(Mid(s2, CInt(lngX + 6), 2))
                            Case False
                                Select Case Mid(s2, CInt(lngX + 6), 1)
                                    Case Is = "*"
                                        count = GetSetting("Daily", "Count")
                                    Case Else
                                        count = CInt(Mid(s2, CInt(lngX + 6), 1))
                                End Select
                        End Select
                    Else
                        count = GetSetting("Daily", "Count")
                    End If
                    ' START picks the first forecast day shown, read the same way as COUNT. Day
                    ' numbers are lngX + daystart - 1, so START=3 with COUNT=2 fills days 3 and 4.
                    lngX = InStr(1, s2, "START=")
                    If lngX > 0 Then
                        Select Case Mid(s2, CInt(lngX + 7), 1) <> "]"
                            Case True
                                daystart = CInt(Mid(s2, CInt(lngX + 6), 2))
                            Case False
                                daystart = CInt(Mid(s2, CInt(lngX + 6), 1))
                        End Select
                    End If
                    lngMax = et
                    ' From here et points at the closing tag, whose length of 13 is skipped when
                    ' the block is spliced out below.
                    et = InStr(CInt(lngMax), s, "[/DAILY LOOP]", CompareMethod.Text)
                    ' A block with no closing tag is left as it is, and the passes end.
                    If et = 0 Then Exit Do
                    ' The body is split into templates. [TEMPLATE] is dropped and [/TEMPLATE]
                    ' becomes the separator, and line breaks are removed. Text after the last
                    ' [/TEMPLATE] forms one extra, final element.
                    StringBreak = Split(Trim(Replace(Replace(Replace(Mid(s, CInt(lngMax + 1), et - CInt(lngMax) - 1), "[TEMPLATE]", "", 1, -1, CompareMethod.Binary), "[/TEMPLATE]", "!@#$%^&*", 1, -1, CompareMethod.Binary), vbNewLine, "")), "!@#$%^&*")
                    For lngX = 1 To count
                        s3 = StringBreak(i)
                        If InStr(1, s3, "[DAILY CONDITION DAY]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY CONDITION DAY]", GetTagAny("Daily", "Condition1" & CInt(lngX + daystart - 1)))
                        End If
                        If InStr(1, s3, "[DAILY CONDITION NIGHT]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY CONDITION NIGHT]", GetTagAny("Daily", "Condition2" & CInt(lngX + daystart - 1)))
                        End If
                        If InStr(1, s3, "[DAILY DATE]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY DATE]", GetTagAny("Daily", "Date" & CInt(lngX + daystart - 1)))
                        End If
                        If InStr(1, s3, "[DAILY DAY]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY DAY]", GetTagAny("Daily", "Day" & CInt(lngX + daystart - 1)))
                        End If
                        If InStr(1, s3, "[DAILY DAY ABBREV]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY DAY ABBREV]", AbbreviateDay(GetTagAny("Daily", "Day" & CInt(lngX + daystart - 1))))
                        End If
                        If InStr(1, s3, "[DAILY HI]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY HI]", GetTagTemp("Daily", "Hi" & CInt(lngX + daystart - 1), True, ""))
                        End If
                        If InStr(1, s3, "[DAILY HI RETURN]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY HI RETURN]", GetTagTemp("Daily", "Hi" & CInt(lngX + daystart - 1), True, "Return"))
                        End If
                        If InStr(1, s3, "[DAILY HI PARENS]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY HI PARENS]", GetTagTemp("Daily", "Hi" & CInt(lngX + daystart - 1), True, "Parens"))
                        End If
                        If InStr(1, s3, "[DAILY HUMIDITY DAY]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY HUMIDITY DAY]", GetTagHumidity("Daily", "Hum1" & CInt(lngX + daystart - 1), True))
                        End If
                        If InStr(1, s3, "[DAILY HUMIDITY NIGHT]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY HUMIDITY NIGHT]", GetTagHumidity("Daily", "Hum2" & CInt(lngX + daystart - 1), True))
                        End If
                        If InStr(1, s3, "[DAILY ICON DAY]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY ICON DAY]", GetTagIcon("Daily", "Icon1" & CInt(lngX + daystart - 1), d, wf))
                        End If
                        If InStr(1, s3, "[DAILY ICON NIGHT]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY ICON NIGHT]", GetTagIcon("Daily", "Icon2" & CInt(lngX + daystart - 1), d, wf))
                        End If
                        If InStr(1, s3, "[DAILY LO]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY LO]", GetTagTemp("Daily", "Lo" & CInt(lngX + daystart - 1), True, ""))
                        End If
                        If InStr(1, s3, "[DAILY LO RETURN]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY LO RETURN]", GetTagTemp("Daily", "Lo" & CInt(lngX + daystart - 1), True, "Return"))
                        End If
                        If InStr(1, s3, "[DAILY LO PARENS]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY LO PARENS]", GetTagTemp("Daily", "Lo" & CInt(lngX + daystart - 1), True, "Parens"))
                        End If
                        If InStr(1, s3, "[DAILY MOON ICON]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY MOON ICON]", GetTagIcon("Daily", "MoonIcon" & CInt(lngX + daystart - 1), d, wf))
                        End If
                        If InStr(1, s3, "[DAILY MOON]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY MOON]", GetTagAny("Daily", "Moon" & CInt(lngX + daystart - 1)))
                        End If
                        If InStr(1, s3, "[DAILY PRECIPITATION DAY]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY PRECIPITATION DAY]", GetTagPrecipitation("Daily", "Pre1" & CInt(lngX + daystart - 1), True))
                        End If

                        If InStr(1, s3, "[DAILY PRECIPITATION NIGHT]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY PRECIPITATION NIGHT]", GetTagPrecipitation("Daily", "Pre2" & CInt(lngX + daystart - 1), True))
                        End If
                        If InStr(1, s3, "[DAILY SUNRISE]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY SUNRISE]", ConvertTime(GetTagAny("Daily", "Rise" & CInt(lngX + daystart - 1)), False))
                        End If
                        If InStr(1, s3, "[DAILY SUNRISE AMPM]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY SUNRISE AMPM]", GetTagAny("Daily", "Rise" & CInt(lngX + daystart - 1)))
                        End If
                        If InStr(1, s3, "[DAILY SUNSET]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY SUNSET]", ConvertTime(GetTagAny("Daily", "Set" & CInt(lngX + daystart - 1)), False))
                        End If
                        If InStr(1, s3, "[DAILY SUNSET AMPM]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY SUNSET AMPM]", GetTagAny("Daily", "Set" & CInt(lngX + daystart - 1)))
                        End If
                        If InStr(1, s3, "[DAILY WIND FULL DAY]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY WIND FULL DAY]", GetTagWind("Daily", "1" & Val(CInt(lngX + daystart - 1)), True, True, True))
                        End If
                        If InStr(1, s3, "[DAILY WIND DAY]", CompareMethod.Binary) Then
                            ' Day wind values are keyed with a "1" prefix and night values with
                            ' "2", followed by the day number.
                            s3 = Replace(s3, "[DAILY WIND DAY]", GetTagWind("Daily", "1" & Val(CInt(lngX + daystart - 1)), True, False, False))
                        End If
                        If InStr(1, s3, "[DAILY WIND PLAIN DAY]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY WIND PLAIN DAY]", GetTagWind("Daily", "1" & Val(CInt(lngX + daystart - 1)), False, False, False))
                        End If

                        If InStr(1, s3, "[DAILY WIND FULL NIGHT]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY WIND FULL NIGHT]", GetTagWind("Daily", "2" & Val(CInt(lngX + daystart - 1)), True, True, True))
                        End If
                        If InStr(1, s3, "[DAILY WIND NIGHT]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY WIND NIGHT]", GetTagWind("Daily", "2" & Val(CInt(lngX + daystart - 1)), True, False, False))
                        End If

                        If InStr(1, s3, "[DAILY WIND PLAIN NIGHT]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY WIND PLAIN NIGHT]", GetTagWind("Daily", "2" & Val(CInt(lngX + daystart - 1)), False, False, False))
                        End If

                        If InStr(1, s3, "[DAILY WIND NO DIRECTION DAY]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY WIND NO DIRECTION DAY]", GetTagWind("Daily", "1" & Val(CInt(lngX + daystart - 1)), True, False, True))
                        End If
                        If InStr(1, s3, "[DAILY WIND NO GUST DAY]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY WIND NO GUST DAY]", GetTagWind("Daily", "1" & Val(CInt(lngX + daystart - 1)), True, True, False))
                        End If
                        If InStr(1, s3, "[DAILY WIND NO DIRECTION NIGHT]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY WIND NO DIRECTION NIGHT]", GetTagWind("Daily", "2" & Val(CInt(lngX + daystart - 1)), True, False, True))
                        End If
                        If InStr(1, s3, "[DAILY WIND NO GUST NIGHT]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY WIND NO GUST NIGHT]", GetTagWind("Daily", "2" & Val(CInt(lngX + daystart - 1)), True, True, False))
                        End If
                        If InStr(1, s3, "[DAILY WIND DIRECTION DAY]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY WIND DIRECTION DAY]", GetTagAny("Daily", "WindDirection1" & CInt(lngX + daystart - 1)))
                        End If
                        If InStr(1, s3, "[DAILY WIND DIRECTION NIGHT]", CompareMethod.Binary) Then
                            s3 = Replace(s3, "[DAILY WIND DIRECTION NIGHT]", GetTagAny("Daily", "WindDirection2" & CInt(lngX + daystart - 1)))
                        End If

                        ' A day's copy is kept only if at least one tag changed it, so a template
                        ' with no recognised tags adds nothing.
                        If s3 <> StringBreak(i) Then s4 = s4 & s3
                        If UBound(StringBreak) > 0 Then
                            i = i + 1
                            ' Templates are used in turn across the days, never the final split
                            ' element. Two templates give elements A, B and a trailing piece, and
                            ' days use A, B, A, B. A body with no [/TEMPLATE] has one element, and
                            ' every day uses it.
                            If i > UBound(StringBreak) - 1 Then i = 0
                        End If
                    Next
                    ' Everything from the opening tag through the end of "[/DAILY LOOP]" is
                    ' replaced by the expanded days.
                    s = Mid$(s, 1, CInt(start - 1)) & s4 & Mid$(s, CInt(et + 13))
                    exit_loop = False
                End If
            End If
        Loop Until exit_loop = True
        ' The degree sign becomes an HTML entity only after all blocks are expanded, so it also
        ' covers text outside the loops.
        s = Replace(s, "°", "&deg;")
        Return s
    End Function
#End Region
End Module
