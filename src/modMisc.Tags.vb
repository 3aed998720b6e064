' Turns weather readings stored as registry settings into display strings for skin tags. Most
' GetTag functions read a value through modRegistry.GetSetting and map an empty result to "N/A".
' When the matching GetUnit function reports a non-default unit, they reread the same key with a
' "C" suffix. They then append units, directions, gusts or trend text. GetTagUpdated and
' GetTagIcon reuse GetTagAny, so a change to its wind handling or "N/A" mapping reaches them too.
' ConvertDate and ConvertPrecipitation reformat values passed in and do not read the registry.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module modMisc

    ''' <summary>
    ''' Scales a rainfall figure by 25.4 for "mm" or 2.54 for "cm", formats it to one decimal place
    ''' with thousands grouping, and passes the result to RemovePeriods. For example, "1.5" with
    ''' "mm" gives 38.1001, formatted as "38.1". Any other unit leaves converted at 0. Val reads
    ''' only the leading number, so non-numeric text also yields 0. The "N/A" marker passes through
    ''' untouched.
    ''' </summary>
    Public Function ConvertPrecipitation(ByVal temp As String, ByVal unit As String) As String
        On Error Resume Next
        Dim converted As Double

        If temp = "N/A" Then
            ConvertPrecipitation = temp
            Exit Function
        End If

        Select Case unit
            Case "mm" : converted = (Val(temp) * 25.4) + 0.0001
            Case "cm" : converted = (Val(temp) * 2.54) + 0.0001
        End Select

        ConvertPrecipitation = RemovePeriods(VB.Format$(converted, "###,###.#"))
    End Function


    ''' <summary>
    ''' Mid$ returns the first three characters, or the whole string when it is shorter, so "Monday"
    ''' becomes "Mon".
    ''' </summary>
    Public Function AbbreviateDay(ByVal dayName As String) As String
        AbbreviateDay = VB.Mid$(dayName, 1, 3)
    End Function


    ''' <summary>
    ''' Returns the stored setting for any tag, with special handling for wind direction. Tags
    ''' beginning "WindDirectionImage" read the matching "WindDirection" value instead, so an image
    ''' tag and a text tag share one stored reading. Replace changes every occurrence of that text
    ''' in the tag, not only the leading one.
    ''' </summary>
    Public Function GetTagAny(ByVal section As String, ByVal tag As String) As String
        Dim tmp As String

        tmp = tag

        If VB.Mid$(tmp, 1, 18) = "WindDirectionImage" Then
            tmp = Replace(tmp, "WindDirectionImage", "WindDirection")
        End If

        GetTagAny = modRegistry.GetSetting(section, tmp)

        'Convert the wind direction abbreviations to degrees
        If VB.Mid$(tag, 1, 18) <> "WindDirectionImage" Then
            ' The untouched tag is tested here, so image tags keep the compass abbreviation even
            ' when degrees are enabled; only plain WindDirection tags are converted.
            If VB.Mid$(tag, 1, 13) = "WindDirection" Then
                If modRegistry.GetSetting("Conversion", "WindInDegrees") = "True" Then
                    ' Sixteen compass points map to 22.5° steps, with north as 360° rather than
                    ' 0°; for example "WSW" becomes "247.5°". Any other text, including "N/A", is
                    ' left unchanged.
                    Select Case GetTagAny
                        Case "N" : GetTagAny = "360°"
                        Case "NNE" : GetTagAny = "22.5°"
                        Case "NE" : GetTagAny = "45°"
                        Case "ENE" : GetTagAny = "67.5°"
                        Case "E" : GetTagAny = "90°"
                        Case "ESE" : GetTagAny = "112.5°"
                        Case "SE" : GetTagAny = "135°"
                        Case "SSE" : GetTagAny = "157.5°"
                        Case "S" : GetTagAny = "180°"
                        Case "SSW" : GetTagAny = "202.5°"
                        Case "SW" : GetTagAny = "225°"
                        Case "WSW" : GetTagAny = "247.5°"
                        Case "W" : GetTagAny = "270°"
                        Case "WNW" : GetTagAny = "292.5°"
                        Case "NW" : GetTagAny = "315°"
                        Case "NNW" : GetTagAny = "337.5°"
                    End Select
                End If
            End If
        End If

        ' The empty check runs after the degree conversion, so a missing value still ends as "N/A"
        ' whichever branch ran.
        If VB.Len(GetTagAny) = 0 Then
            GetTagAny = "N/A"
        End If
    End Function


   
    ''' <summary>
    ''' Reads the pressure from "Bar" and, when the configured unit is anything other than "inches",
    ''' swaps in the "BarC" value; only the "Bar" reading decides whether the result is "N/A". With
    ''' addUnit, the unit name follows, and then the "BarChange" text unless it is "N/A", e.g.
    ''' "29.92 inches and rising".
    ''' </summary>
    Public Function GetTagBarometer(ByVal addUnit As Boolean) As String
        GetTagBarometer = modRegistry.GetSetting("Current", "Bar")

        Select Case VB.Len(GetTagBarometer)
            Case 0 : GetTagBarometer = "N/A"

            Case Is > 0
                If GetTagBarometer <> "N/A" Then
                    Dim change As String = ""
                    Dim unit As String = GetUnitBarometer()

                    If Not unit = "inches" Then
                        GetTagBarometer = modRegistry.GetSetting("Current", "BarC")
                    End If

                    If addUnit Then
                        GetTagBarometer = GetTagBarometer & " " & unit

                        'Change statement to follow pressure.
                        change = modRegistry.GetSetting("Current", "BarChange")
                        If Not change = "N/A" Then
                            GetTagBarometer = GetTagBarometer & " and " & change
                        End If
                    End If

                    change = ""
                    unit = ""
                End If

        End Select
    End Function


   
    ''' <summary>
    ''' Appends "%" only when asked and the stored value is neither empty nor "N/A"; an empty
    ''' setting becomes "N/A".
    ''' </summary>
    Public Function GetTagHumidity(ByVal section As String, ByVal tag As String, ByVal addPercent As Boolean) As String
        GetTagHumidity = modRegistry.GetSetting(section, tag)
        Select Case VB.Len(GetTagHumidity)
            Case 0 : GetTagHumidity = "N/A"
            Case Is > 0
                If GetTagHumidity <> "N/A" Then
                    If addPercent Then
                        GetTagHumidity = GetTagHumidity & "%"
                    End If
                End If
        End Select
    End Function


   
    ''' <summary>
    ''' Same handling as GetTagHumidity: empty becomes "N/A", and addPercent appends "%" to any
    ''' other value except "N/A".
    ''' </summary>
    Public Function GetTagPrecipitation(ByVal section As String, ByVal tag As String, ByVal addPercent As Boolean) As String
        GetTagPrecipitation = modRegistry.GetSetting(section, tag)
        Select Case VB.Len(GetTagPrecipitation)
            Case 0 : GetTagPrecipitation = "N/A"
            Case Else
                If GetTagPrecipitation <> "N/A" Then
                    If addPercent Then
                        GetTagPrecipitation = GetTagPrecipitation & "%"
                    End If
                End If
        End Select
    End Function


   
    ''' <summary>
    ''' The empty, "N/A" and "Unlimited" checks are made on "Vis", and those outcomes return without
    ''' a unit. Otherwise a unit other than "miles" switches to the "VisC" value. For example, "10"
    ''' with addUnit and the default unit gives "10 miles".
    ''' </summary>
    Public Function GetTagVisibility(ByVal addUnit As Boolean) As String
        GetTagVisibility = modRegistry.GetSetting("Current", "Vis")

        Select Case VB.Len(GetTagVisibility)
            Case 0 : GetTagVisibility = "N/A"

            Case Is > 0
                If GetTagVisibility <> "N/A" Then
                    If GetTagVisibility <> "Unlimited" Then
                        Dim unit As String = GetUnitVisibility()
                        If Not unit = "miles" Then GetTagVisibility = modRegistry.GetSetting("Current", "VisC")
                        If addUnit Then
                            GetTagVisibility = GetTagVisibility & " " & unit
                        End If
                        unit = ""
                    End If
                End If
        End Select
    End Function


   
    ''' <summary>
    ''' Builds up to two HTML lines, each ended by "&lt;BR&gt;". The updated line is shown unless
    ''' LastUpdated is exactly "False", so an unset option counts as on. The downloaded line needs
    ''' LastDownloaded to be exactly "True". Both read through GetTagAny, so a missing timestamp
    ''' arrives as "N/A".
    ''' </summary>
    Public Function GetTagUpdated() As String
        'Adjust time based on last update recorded
        Dim sep As Integer
        Dim download As String
        GetTagUpdated = ""

        If modRegistry.GetSetting("General", "LastUpdated") <> "False" Then
            GetTagUpdated = GetTagUpdated & "Updated " & ConvertTime(GetTagAny("Current", "Updated"), True) & "<BR>"
        End If

        If modRegistry.GetSetting("General", "LastDownloaded") = "True" Then
            download = GetTagAny("Current", "Downloaded")
            ' The date part is everything up to and including the first double space, or the first
            ' single space if there is none. For example, "5/14/2024 3:15 PM" gives "5/14/2024 "
            ' before the " @ ". With no space at all, sep is 0 and Mid$ with length 0 yields an
            ' empty date part.
            sep = VB.InStr(download, "  ")
            If sep = 0 Then sep = VB.InStr(download, " ")
            GetTagUpdated = GetTagUpdated & "Downloaded " & VB.Mid$(download, 1, sep) & " @ " & ConvertTime(download, False) & "<BR>"
        End If
    End Function


   
    ''' <summary>
    ''' Reads the speed from "Wind" &amp; tag, so tag selects which reading. Only values shorter
    ''' than four characters get unit, direction and gust text; longer text and "N/A" come back as
    ''' stored. For example, speed "12", direction "NW" with degrees on and gust "20" in mph gives
    ''' "315° 12 mph gusting to 20 mph".
    ''' </summary>
    Public Function GetTagWind(ByVal section As String, ByVal tag As String, ByVal addUnit As Boolean, Optional ByVal addDirection As Boolean = False, Optional ByVal addGust As Boolean = False) As String
        Dim unit As String

        GetTagWind = modRegistry.GetSetting(section, "Wind" & tag)

        Select Case VB.Len(GetTagWind)
            Case 0 : GetTagWind = "N/A"

            Case Is > 0
                If GetTagWind <> "N/A" Then
                    If Len(GetTagWind) < 4 Then
                        unit = GetUnitWind()
                        ' A non-mph unit rereads the same key with a "C" suffix; the length test
                        ' above was made on the mph value.
                        If Not unit = "mph" Then GetTagWind = modRegistry.GetSetting(section, "Wind" & tag & "C")
                        If addUnit Then
                            GetTagWind = GetTagWind & " " & unit
                        End If

                        If addDirection Then
                            Dim winddir As String
                            ' Direction is read straight from the registry rather than through
                            ' GetTagAny, so the degree table is repeated here. An empty direction
                            ' is simply skipped instead of becoming "N/A".
                            winddir = modRegistry.GetSetting(section, "WindDirection" & tag)
                            'Convert the wind direction abbreviations to degrees
                            If modRegistry.GetSetting("Conversion", "WindInDegrees") = "True" Then
                                Select Case winddir
                                    Case "N" : winddir = "360°"
                                    Case "NNE" : winddir = "22.5°"
                                    Case "NE" : winddir = "45°"
                                    Case "ENE" : winddir = "67.5°"
                                    Case "E" : winddir = "90°"
                                    Case "ESE" : winddir = "112.5°"
                                    Case "SE" : winddir = "135°"
                                    Case "SSE" : winddir = "157.5°"
                                    Case "S" : winddir = "180°"
                                    Case "SSW" : winddir = "202.5°"
                                    Case "SW" : winddir = "225°"
                                    Case "WSW" : winddir = "247.5°"
                                    Case "W" : winddir = "270°"
                                    Case "WNW" : winddir = "292.5°"
                                    Case "NW" : winddir = "315°"
                                    Case "NNW" : winddir = "337.5°"
                                End Select
                            End If

                            ' Under Option Strict Off, Len as a condition is true for any non-zero
                            ' length. The direction is placed before the speed.
                            If Len(winddir) Then
                                If Not winddir = "N/A" Then
                                    GetTagWind = winddir & " " & GetTagWind
                                End If
                            End If
                        End If

                        If addGust Then
                            Dim windgust As String
                            ' Gust keys follow the same suffix rule as speed: mph reads "WindGust"
                            ' & tag, and any other unit reads the "C" variant. The unit text is
                            ' repeated after the gust. A gust of "0", "N/A" or empty adds nothing.
                            If unit = "mph" Then windgust = modRegistry.GetSetting(section, "WindGust" & tag) Else windgust = modRegistry.GetSetting(section, "WindGust" & tag & "C")
                            If Len(windgust) Then
                                If Not windgust = "0" Then
                                    If Not windgust = "N/A" Then GetTagWind = GetTagWind & " gusting to " & windgust & " " & unit
                                End If
                            End If
                        End If
                    End If
                End If
        End Select
    End Function


   
    ''' <summary>
    ''' Each GetUnit function returns its Conversion setting as stored and falls back to a default
    ''' when empty. The defaults are "miles" here, "inches" for pressure and precipitation, "mph"
    ''' for wind and "F" for temperature. The GetTag functions compare against these defaults to
    ''' decide whether to read the "C"-suffixed keys.
    ''' </summary>
    Public Function GetUnitVisibility() As String
        Dim tmp As String
        tmp = modRegistry.GetSetting("Conversion", "Vis")

        If Len(tmp) = 0 Then
            GetUnitVisibility = "miles"
        Else
            GetUnitVisibility = tmp
        End If
    End Function


   
    Public Function GetUnitBarometer() As String
        Dim tmp As String
        tmp = modRegistry.GetSetting("Conversion", "Bar")

        If Len(tmp) = 0 Then
            GetUnitBarometer = "inches"
        Else
            GetUnitBarometer = tmp
        End If
    End Function


   
    Public Function GetUnitPrecipitation() As String
        Dim tmp As String
        tmp = modRegistry.GetSetting("Conversion", "Pre")

        If Len(tmp) = 0 Then
            GetUnitPrecipitation = "inches"
        Else
            GetUnitPrecipitation = tmp
        End If
    End Function


   
    Public Function GetUnitWind() As String
        Dim tmp As String
        tmp = modRegistry.GetSetting("Conversion", "Wind")

        If Len(tmp) = 0 Then
            GetUnitWind = "mph"
        Else
            GetUnitWind = tmp
        End If
    End Function


   
    ''' <summary>
    ''' Reads Tag and, when GetUnitTemp is "C", the Tag &amp; "C" value; any other unit keeps the
    ''' base value and, with AddUnit, gets "°F". An empty base value gives "N/A", and "N/A" is
    ''' returned as is. For example, unit "C" with "21" stored in the C key and AddUnit gives
    ''' "21°C".
    ''' </summary>
    Public Function GetTagTemp(ByVal Section As String, ByVal Tag As String, ByVal AddUnit As Boolean, Optional ByVal SepType As String = "") As String
        Dim unit As String

        On Error Resume Next
        GetTagTemp = modRegistry.GetSetting(Section, Tag)

        Select Case VB.Len(GetTagTemp)
            Case 0 : GetTagTemp = "N/A"

            Case Else
                If GetTagTemp <> "N/A" Then
                    unit = GetUnitTemp()
                    If unit = "C" Then GetTagTemp = modRegistry.GetSetting(Section, Tag & "C")
                    ' The empty If branch makes AddUnit False fall through to the reread below,
                    ' while AddUnit True returns from inside the Select with its unit suffix.
                    If AddUnit = False Then
                    ElseIf AddUnit = True Then
                        Select Case unit
                            Case "C"
                                GetTagTemp = modRegistry.GetSetting(Section, Tag & "C") & "°C"
                                Exit Function
                            Case Else
                                GetTagTemp = GetTagTemp & "°F"
                                Exit Function
                        End Select
                    Else
                        Exit Function
                    End If
                    If unit = "C" Then GetTagTemp = modRegistry.GetSetting(Section, Tag & "C")
                End If
        End Select
    End Function


   
    Public Function GetUnitTemp() As String
        Dim tmp As String
        tmp = modRegistry.GetSetting("Conversion", "Temp")

        If Len(tmp) = 0 Then
            GetUnitTemp = "F"
        Else
            GetUnitTemp = tmp
        End If
    End Function


    ''' <summary>
    ''' Tags containing "MoonIcon" become a web image address built from the GetTagAny value with a
    ''' ".gif" ending. Any other tag becomes the local path
    ''' AppPath()\Skins\Icons\&lt;iconSet&gt;\&lt;value&gt;&lt;iconExtension&gt;. "N/A" is turned
    ''' into "NA" because "/" cannot appear in a Windows file name.
    ''' </summary>
    Public Function GetTagIcon(ByVal section As String, ByVal tag As String, ByVal iconSet As String, ByVal iconExtension As String) As String
        Dim tmp As String
        Dim moonIconPos As Integer

        moonIconPos = InStr(1, tag, "MoonIcon")
        If moonIconPos > 0 Then
            'Check for moon phases
            Return "http://image.weather.com/web/common/moonicons/52/" & GetTagAny(section, tag) & ".gif"
        Else
            tmp = modRegistry.GetSetting(section, tag)
            If tmp = "N/A" Then tmp = "NA"
            Return AppPath() & "\Skins\Icons\" & iconSet & "\" & tmp & iconExtension
        End If

    End Function


    ''' <summary>
    ''' Appends the "UVLevel" text after the index unless hideUnit is set or the index is "N/A". An
    ''' empty index is returned empty rather than as "N/A".
    ''' </summary>
    Public Function GetTagUV(Optional ByVal hideUnit As Boolean = False) As String
        GetTagUV = modRegistry.GetSetting("Current", "UV")

        If Not hideUnit Then
            If Not GetTagUV = "N/A" Then
                GetTagUV = GetTagUV & " " & modRegistry.GetSetting("Current", "UVLevel")
            End If
        End If
    End Function


   
    Public Function GetTagSevereAlert() As String
        GetTagSevereAlert = modRegistry.GetSetting("SevereAlert", "Blurb")
    End Function


  
    ''' <summary>
    ''' Rewrites a month/day/year date into the current culture's order. It probes the culture by
    ''' converting 3 February 2001 to text and deleting zeros. It then reads whether 2, 3 or the
    ''' year comes first, second and third, and builds a pattern of M, D and Y joined by the
    ''' culture's separator.
    ''' </summary>
    Public Function ConvertDate(ByVal theDate As String) As String
        On Error Resume Next
        Dim dMonth As String = ""
        Dim dDay As String = ""
        Dim dYear As String = ""
        Dim i, j As Integer
        Dim tmpCurrentSymbol As String
        Dim tmpSymbol As String
        Dim tmpString As String
        Dim tmpString2 As String
        Dim tmpString3 As String
        Dim tmpString4 As String

        tmpString2 = ""
        tmpCurrentSymbol = ""
        tmpSymbol = ""
        tmpString = ""
        tmpString4 = ""
        tmpString3 = ""
        ' Removing "0" turns the year 2001 into "21", which matches none of the numeric cases, so
        ' the year is recognised through Case Else. Padded day and month fields also lose their
        ' zeros and reduce to "3" and "2".
        tmpString2 = LCase(Replace$(DateSerial(2001, 2, 3), "0", ""))

        ' Collects the first run of characters that are neither digits nor lowercase letters and
        ' follow a digit; that run is the separator. A lowercase letter (between "`" and "{")
        ' stops the scan, so a month name is not taken as a separator. For example, "3.2.21"
        ' yields "." and "2/3/21" yields "/".
        For j = 1 To Len(tmpString2)
            tmpString4 = Mid$(tmpString2, j, 1)
            If Not IsNumeric(tmpString4) Then
                If Asc(tmpString4) > Asc("`") And Asc(tmpString4) < Asc("{") Then
                    Exit For
                Else
                    tmpCurrentSymbol = tmpCurrentSymbol & tmpString4
                End If
            Else
                If Len(tmpCurrentSymbol) Then
                    Exit For
                End If
            End If
        Next

        i = InStr(tmpString2, tmpCurrentSymbol)
        tmpString3 = Mid$(tmpString2, 1, i - 1)

        ' A non-numeric field is taken to be a month name, so it becomes M.
        If Not IsNumeric(tmpString3) Then
            tmpString = tmpString & "M" & tmpCurrentSymbol
        Else
            Select Case tmpString3
                Case "2001" : tmpString = tmpString & "Y" & tmpCurrentSymbol
                Case "2" : tmpString = tmpString & "M" & tmpCurrentSymbol
                Case "3" : tmpString = tmpString & "D" & tmpCurrentSymbol
                Case Else : tmpString = tmpString & "Y" & tmpCurrentSymbol
            End Select
        End If

        tmpString2 = Mid$(tmpString2, i + Len(tmpCurrentSymbol))
        i = InStr(tmpString2, tmpCurrentSymbol)
        tmpString3 = Mid$(tmpString2, 1, i - 1)

        If Not IsNumeric(tmpString3) Then
            tmpString = tmpString & "M" & tmpCurrentSymbol
        Else
            Select Case tmpString3
                Case "2001" : tmpString = tmpString & "Y" & tmpCurrentSymbol
                Case "2" : tmpString = tmpString & "M" & tmpCurrentSymbol
                Case "3" : tmpString = tmpString & "D" & tmpCurrentSymbol
                Case Else : tmpString = tmpString & "Y" & tmpCurrentSymbol
            End Select
        End If

        tmpString2 = Mid$(tmpString2, i + Len(tmpCurrentSymbol))
        tmpString3 = Mid$(tmpString2, 1, 1)

        ' The last field is judged by its first character, but when that is numeric the whole
        ' remainder is compared. Traced through, "2/3/21" becomes the pattern "M/D/Y" and "3.2.21"
        ' becomes "D.M.Y".
        If Not IsNumeric(tmpString3) Then
            tmpString = tmpString & "M" & tmpCurrentSymbol
        Else
            Select Case tmpString2
                Case "2001" : tmpString = tmpString & "Y"
                Case "2" : tmpString = tmpString & "M"
                Case "3" : tmpString = tmpString & "D"
                Case Else : tmpString = tmpString & "Y"
            End Select
        End If

        'get month
        i = InStr(1, theDate, "/")

        'get day
        j = InStr(i + 1, theDate, "/")

        ' The input must be month/day/year with "/" separators. For example, "5/14/2024" gives
        ' month "5", day "14" and year "2024", and the pattern "D.M.Y" turns it into "14.5.2024".
        ' Under On Error Resume Next, a date without slashes makes the Mid$ calls fail and leaves
        ' those parts empty.
        dMonth = Mid$(theDate, 1, i - 1)
        dDay = Mid$(theDate, i + 1, j - i - 1)

        'year
        dYear = Mid$(theDate, j + 1)

        ' Order matters: M is replaced first, then D, then Y, and each pass acts on text already
        ' substituted.
        tmpString = Replace$(tmpString, "M", dMonth)
        tmpString = Replace$(tmpString, "D", dDay)
        tmpString = Replace$(tmpString, "Y", dYear)
        ConvertDate = tmpString

    End Function
End Module
