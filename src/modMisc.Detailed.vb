Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Partial Module modMisc

    Public Function ParseWeatherDetailed(ByVal TextToParse As String) As String
        On Error Resume Next
        Dim pos1 As Long
        Dim pos2 As Long
        Dim pos3 As Long
        Dim templatedata As String
        Dim templateIndex As Integer
        Dim tagPos As Long
        Dim lastPass As Boolean
        Dim template As String
        Dim detailedData As String
        Dim loops As Integer
        Dim startLoops As Integer
        Dim loopTag As String
        Dim templates() As String

        templatedata = TextToParse

        'this function needs to cycle through the template looking for every
        'instance of <detailed> and substituting the stored daily information for it

        Do
            ' DoEvents keeps the window responsive while the template is rewritten.
            DoEvents()

            templateIndex = 0
            lastPass = True

            startLoops = 1
            detailedData = ""

            pos1 = VB.InStr(1, templatedata, "[DETAILED LOOP ", CompareMethod.Text)
            If pos1 > 0 Then
                pos2 = VB.InStr(pos1, templatedata, "]", CompareMethod.Text)
                If pos2 > 0 Then
                    loopTag = VB.Mid(templatedata, pos1, pos2 - pos1 + 1)
                    tagPos = VB.InStr(1, loopTag, "COUNT=", CompareMethod.Binary)
                    If tagPos > 0 Then
                        ' If the character after the first digit is not "]", the value has two
                        ' digits. "COUNT=12]" gives 12, "COUNT=5]" gives 5, and "COUNT=*" uses
                        ' the stored day-part count. At most two digits are read.
                        Select Case VB.Mid(loopTag, tagPos + 7, 1) <> "]" And VB.Mid(loopTag, tagPos + 6, 1) <> "*"
                            Case True
                                loops = CInt(VB.Mid(loopTag, tagPos + 6, 2))
                            Case Else
                                Select Case VB.Mid(loopTag, tagPos + 6, 1)
                                    Case "*"
                                        loops = CInt(GetSetting("Detailed", "Count"))
                                    Case Else
                                        loops = CInt(VB.Mid(loopTag, tagPos + 6, 1))
                                End Select
                        End Select
                    Else
                        ' Without COUNT, every stored day part is output.
                        loops = CInt(GetSetting("Detailed", "Count"))
                    End If
                    ' START is the first slot to output and defaults to 1.
                    tagPos = VB.InStr(1, loopTag, "START=", CompareMethod.Binary)
                    If tagPos > 0 Then
                        Select Case VB.Mid(loopTag, tagPos + 7, 1) <> "]"
                            Case True
                                startLoops = CInt(VB.Mid(loopTag, tagPos + 6, 2))
                            Case Else
                                startLoops = CInt(VB.Mid(loopTag, tagPos + 6, 1))
                        End Select
                    End If
                    pos3 = pos2
                    pos2 = VB.InStr(pos3, templatedata, "[/DETAILED LOOP]", CompareMethod.Text)
                    ' A block with no closing tag is left as it is, and the passes end.
                    If pos2 = 0 Then Exit Do

                    ' [/TEMPLATE] is swapped for a marker before splitting, so each template piece
                    ' becomes one array element. [TEMPLATE], line breaks and tabs are removed.
                    ' When the text ends with [/TEMPLATE], the last element is the empty tail.
                    templates = Split(Trim(Replace(Replace(Replace(Replace(Mid(templatedata, pos3 + 1, pos2 - pos3 - 1), "[TEMPLATE]", ""), "[/TEMPLATE]", "!@#$%^&*"), vbCrLf, ""), vbTab, "")), "!@#$%^&*")

                    'Start outputting a group of detailed tags
                    For pos3 = 1 To loops
                        template = templates(templateIndex)

                        If InStr(1, templatedata, "[DETAILED DATE]", CompareMethod.Binary) <> 0 Then
                            ' The slot number is pos3 + START - 1, so START=3 with COUNT=2 reads
                            ' slots 3 and 4.
                            template = Replace(template, "[DETAILED DATE]", GetTagAny("Detailed", "Date" & CStr(pos3 + startLoops - 1)))
                        End If
                        If InStr(1, templatedata, "[DETAILED DAY]", CompareMethod.Binary) <> 0 Then
                            template = Replace(template, "[DETAILED DAY]", GetTagAny("Detailed", "Day" & CStr(pos3 + startLoops - 1)))
                        End If
                        If InStr(1, templatedata, "[DETAILED DAY ABBREV]", CompareMethod.Binary) <> 0 Then
                            template = Replace(template, "[DETAILED DAY ABBREV]", AbbreviateDay(GetTagAny("Detailed", "Day" & CStr(pos3 + startLoops - 1))))
                        End If
                        If InStr(1, templatedata, "[DETAILED FORECAST]", CompareMethod.Binary) <> 0 Then
                            template = Replace(template, "[DETAILED FORECAST]", GetTagAny("Detailed", "DescC" & CStr(pos3 + startLoops - 1)))
                        End If

                        'this condition used to strip line breaks
                        If template <> templates(templateIndex) Then
                            ' A piece is kept only when at least one tag was substituted. Pieces
                            ' without detailed tags are dropped.
                            detailedData = detailedData & template
                        End If

                        'this condition is used to loop through the lines of the template one 
                        'at a time until the number of loops for day descriptions are met
                        If UBound(templates) > 0 Then
                            templateIndex = templateIndex + 1
                            ' The index wraps before the last element, which is the tail after the
                            ' final [/TEMPLATE]. The pieces therefore repeat in order: with two
                            ' pieces, the slots alternate between piece 0 and piece 1. With no
                            ' [/TEMPLATE] at all, the single element is reused for every slot.
                            If templateIndex > UBound(templates) - 1 Then
                                templateIndex = 0
                            End If
                        End If
                    Next pos3

                    ' 16 is the length of "[/DETAILED LOOP]". The whole block, including both
                    ' tags, is replaced by the generated text.
                    templatedata = Mid(templatedata, 1, pos1 - 1) & detailedData & Mid(templatedata, pos2 + 16)
                    ' Setting this to False makes another pass search for the next loop block. The
                    ' Do loop ends when no "[DETAILED LOOP " remains, or at one with no closing tag.
                    lastPass = False
                End If
            End If
        Loop Until lastPass

        'Use The degree symbol HTML output instead of the ASCII code.
        templatedata = Replace(templatedata, "°", "&deg;")
        ParseWeatherDetailed = templatedata

        'clean up memory
        templates = Nothing

    End Function

    Public Sub ProcessDetailed(ByVal PassedData As String)

        'we should have the detailed section of xml, so lets try to process it
        On Error Resume Next

        Dim i As Integer
        Dim isMetric As Boolean
        Dim detailedXML As XmlDocument
        Dim node1 As XmlNode
        Dim node2 As XmlNode
        Dim node3 As XmlNode
        Dim node4 As XmlNode
        Dim dayName As String
        Dim forecastText As String
        Dim dayDate As String
        Dim xmlString As String

        xmlString = PassedData

        ' The flag starts as failed so that an early exit reports failure. It is cleared only at
        ' the end of the routine.
        detailedFailed = True

        detailedXML = New XmlDocument

        ' Text without a <dayd> element leaves previously saved day parts and Count in place.
        If VB.InStr(1, xmlString, "<dayd>", CompareMethod.Text) = 0 Then
            Exit Sub
        End If

        detailedXML.LoadXml(PassedData)
        If Err.Number <> 0 Then Exit Sub

        Select Case True
            ' Any single non-imperial unit turns on conversion, because Select Case True runs the
            ' branch as soon as one expression is True.
            Case GetUnitTemp() = "C", GetUnitWind() <> "mph", GetUnitVisibility() <> "miles", GetUnitBarometer() <> "inches", GetUnitPrecipitation() <> "inches"
                isMetric = True
        End Select

        For Each node1 In detailedXML.SelectNodes("/weather/dayd")
            For Each node2 In node1.ChildNodes
                'node2 is over all the day nodes
                If node2.Name = "day" Then
                    i = i + 1
                    dayName = node2.Attributes("t").InnerText
                    dayDate = node2.Attributes("dt").InnerText
                    For Each node3 In node2.ChildNodes
                        If node3.Name = "part" Then
                            If node3.Attributes("p").InnerText = "n" Then
                                dayName = dayName & " Night"
                            End If
                            ' Day and Date are written once per part under the current slot. A
                            ' night part gets the day text with " Night" appended and the same
                            ' date.
                            SaveSetting("Detailed", "Day" & CStr(i), dayName)
                            SaveSetting("Detailed", "Date" & CStr(i), dayDate)
                            'node3 is day part information
                            For Each node4 In node3.ChildNodes
                                If node4.Name = "t" Then
                                    'this is the forecast specific to a day part
                                    forecastText = node4.InnerText
                                    SaveSetting("Detailed", "Desc" & CStr(i), forecastText)
                                    Select Case True
                                        Case isMetric = False
                                            ' DescC always holds the text the template shows,
                                            ' while Desc keeps the original wording.
                                            SaveSetting("Detailed", "DescC" & CStr(i), forecastText)
                                        Case isMetric = True
                                            'lets convert the temperature and wind on the fly, then save it
                                            SaveSetting("Detailed", "DescC" & CStr(i), ConvertDetailed(forecastText))
                                    End Select
                                End If
                            Next
                            ' A day with several parts gives each part its own slot, and the slot
                            ' moves on after each part. For a day starting at slot 1 with a day
                            ' part and a night part, the parts go to slots 1 and 2, and the
                            ' counter ends at 3.
                            If node2.ChildNodes.Count > 1 Then
                                i = i + 1
                            End If
                        End If
                    Next
                    ' This steps back the extra advance made after the last part, so the next
                    ' day's increment lands on the next free slot (3 in the example above). A day
                    ' with one child keeps a single slot.
                    If node2.ChildNodes.Count > 1 Then
                        i = i - 1
                    End If
                End If
            Next
        Next
        'save the total number of day parts
        SaveSetting("Detailed", "Count", CStr(i))

        'this does finally
        detailedFailed = False
    End Sub

    Public Function ConvertDetailed(ByVal DetailedText As String) As String

        On Error Resume Next

        Dim ipos As Integer
        Dim endpos As Integer
        Dim TempString As String
        Dim unitTemp As String
        Dim unitWind As String
        Dim unitPrecip As String

        unitTemp = GetUnitTemp()
        unitWind = GetUnitWind()
        unitPrecip = GetUnitPrecipitation()

        'Convert Temperature to celsius
        If unitTemp = "C" Then

            'Get rid of the recursive decent problem ie:
            '"in the low to mid 80s till this evening then in the low to mid 70" 
            'needs to be changed to more appropriate
            '"in the low to mid 80s till this evening then in the low 70s." 
            DetailedText = Replace(DetailedText, "in the low to mid", "in the low")

            If InStr(1, DetailedText, "IN THE LOW SINGLE DIGITS", CompareMethod.Text) <> 0 Then

                ' The whole phrase is replaced by "near" and a fixed Fahrenheit value. Single
                ' digits use 2, 5 and 8, and teens use 12, 15 and 18.
                DetailedText = ConvertDetailedNarrative(DetailedText, "IN THE LOW SINGLE DIGITS", "2", unitTemp)

            End If


            If InStr(1, DetailedText, "IN THE MID SINGLE DIGITS", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedNarrative(DetailedText, "IN THE MID SINGLE DIGITS", "5", unitTemp)

            End If

            If InStr(1, DetailedText, "IN THE UPPER SINGLE DIGITS", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedNarrative(DetailedText, "IN THE UPPER SINGLE DIGITS", "8", unitTemp)

            End If

            If InStr(1, DetailedText, "IN THE LOW TEENS", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedNarrative(DetailedText, "IN THE LOW TEENS", "12", unitTemp)

            End If

            If InStr(1, DetailedText, "IN THE MID TEENS", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedNarrative(DetailedText, "IN THE MID TEENS", "15", unitTemp)

            End If

            If InStr(1, DetailedText, "IN THE UPPER TEENS", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedNarrative(DetailedText, "IN THE UPPER TEENS", "18", unitTemp)

            End If


            ' The SINGLE DIGITS and TEENS passes must run before these general ones. "IN THE LOW"
            ' also matches "IN THE LOW TEENS" and would read everything up to the next S as the
            ' number.
            If InStr(1, DetailedText, "IN THE LOW", CompareMethod.Text) <> 0 Then

                ' Each band adds an offset to the decade: low adds 3, mid adds 5 and upper adds 8.
                DetailedText = ConvertDetailedInThe(DetailedText, "IN THE LOW ", "3", unitTemp)

            End If

            If InStr(1, DetailedText, "IN THE MID", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedInThe(DetailedText, "IN THE MID ", "5", unitTemp)

            End If

            If InStr(1, DetailedText, "IN THE UPPER", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedInThe(DetailedText, "IN THE UPPER ", "8", unitTemp)

            End If


            ipos = VB.InStr(1, DetailedText, "F.", CompareMethod.Binary)
            Do While ipos <> 0

                DoEvents()

                endpos = ipos + 1
                ' Values that already carry a degree sign before the F are skipped.
                If VB.Mid(DetailedText, ipos - 1, 1) <> "°" Then
                    'starting from right of "F" look for the first space (for a temp)
                    '+/- 3 numbers previous to F

                    endpos = InStr(ipos - 4, DetailedText, " ", CompareMethod.Binary)
                    'get the temp range
                    TempString = Mid(DetailedText, endpos + 1, ipos - endpos - 1)

                    Select Case unitTemp
                        Case "C"
                            TempString = ConvertTemp(TempString) & "°C"
                        Case "F"
                            TempString = TempString & "°F"
                    End Select
                    ' Example: in "high 75F." the space found from four characters before the F
                    ' starts the number. "75" is replaced by the converted value with "°C", the F
                    ' is dropped and the period stays. At most three characters before the F are
                    ' read as the number.
                    DetailedText = Mid(DetailedText, 1, endpos) & TempString & Mid(DetailedText, ipos + 1)

                End If

                'we need to recalculate endpos since our string length or IPOS must have changed
                ipos = InStr(endpos, DetailedText, "F.", CompareMethod.Binary)
            Loop
        End If


        'Convert precipitation to metric
        If unitPrecip <> "inches" Then

            If InStr(1, DetailedText, "ONE INCH", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedPre(DetailedText, "ONE INCH", unitPrecip)

            End If

            If InStr(1, DetailedText, "A QUARTER OF AN INCH", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedPre(DetailedText, "A QUARTER OF AN INCH", unitPrecip)

            End If

            If InStr(1, DetailedText, "A HALF AN INCH", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedPre(DetailedText, "A HALF AN INCH", unitPrecip)

            End If

            If InStr(1, DetailedText, "AN INCH", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedPre(DetailedText, "AN INCH", unitPrecip)

            End If

            If InStr(1, DetailedText, "INCHES OF", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedPre(DetailedText, "INCHES OF", unitPrecip)

            End If

            If InStr(1, DetailedText, "INCHES", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedPre(DetailedText, "INCHES", unitPrecip)

            End If

        End If


        'Convert Wind to kilometers
        If unitWind <> "mph" Then

            ' Compass directions end in N, E, S or W, so "... AT " catches forms like "WSW at 10".
            ' The number after "at", up to the next space, is converted, unless "mph" follows it.
            If InStr(1, DetailedText, "N AT ", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedWind(DetailedText, "N AT ", unitWind)

            End If

            If InStr(1, DetailedText, "E AT ", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedWind(DetailedText, "E AT ", unitWind)

            End If

            If InStr(1, DetailedText, "S AT ", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedWind(DetailedText, "S AT ", unitWind)

            End If

            If InStr(1, DetailedText, "W AT ", CompareMethod.Text) <> 0 Then

                DetailedText = ConvertDetailedWind(DetailedText, "W AT ", unitWind)

            End If

            ipos = InStr(1, DetailedText, " MPH", CompareMethod.Text)
            Do While ipos > 0

                DoEvents()

                'starting from right of "MPH" lok for the first space
                endpos = InStr(ipos - 4, DetailedText, " ", CompareMethod.Binary)
                'get the temp range
                TempString = Mid(DetailedText, endpos + 1, ipos - endpos - 1)

                ' Example: in "10 to 15 mph" the number before " MPH" is "15". It becomes 24 km/h
                ' (15 × 1.609 ≈ 24.1), and the four characters " MPH" are replaced by a space and
                ' the unit.
                DetailedText = Mid(DetailedText, 1, endpos) & ConvertWind(TempString, unitWind) & " " & unitWind & Mid(DetailedText, ipos + 4)

                'we need to recalculate endpos since our string length or IPOS must have changed
                ipos = InStr(ipos + 1, DetailedText, " MPH", CompareMethod.Text)
            Loop
        End If

        ' A period followed by a space gets a non-breaking space, so the sentence gap survives
        ' HTML whitespace collapsing.
        DetailedText = Replace(DetailedText, ". ", ".&nbsp; ")

        ConvertDetailed = DetailedText
    End Function

    Public Function ConvertDetailedWind(ByVal detailedText As String, ByVal areaToConvert As String, ByVal unitWind As String) As String

        Dim startPoint As Integer
        Dim endPoint As Integer
        Dim stringToConvert As String

        startPoint = InStr(1, detailedText, areaToConvert, CompareMethod.Text)

        Do While startPoint <> 0

            DoEvents()
            ' The value ends at the next space after the phrase, and the next search resumes from
            ' that space.
            endPoint = InStr(startPoint + Len(areaToConvert), detailedText, " ", CompareMethod.Binary)
            stringToConvert = Mid(detailedText, startPoint + Len(areaToConvert), endPoint - startPoint - Len(areaToConvert))
            ' A lone speed ("E at 5 mph") is left to the " MPH" pass, which converts it and writes
            ' the unit once.
            If StrComp(Mid(detailedText, endPoint, 4), " MPH", CompareMethod.Text) <> 0 Then
                detailedText = Mid(detailedText, 1, startPoint + Len(areaToConvert) - 1) & ConvertWind(stringToConvert, unitWind) & " " & unitWind & Mid(detailedText, endPoint)
            End If

            startPoint = InStr(endPoint, detailedText, areaToConvert, CompareMethod.Text)
        Loop

        ConvertDetailedWind = detailedText

    End Function

    Public Function ConvertDetailedNarrative(ByVal detailedText As String, ByVal areaToConvert As String, ByVal tempToConvert As String, ByVal unitTemp As String) As String

        Dim startPoint As Integer
        Dim convertedString As String

        startPoint = InStr(1, detailedText, areaToConvert, CompareMethod.Text)
        convertedString = ""

        Do While startPoint <> 0

            DoEvents()

            Select Case unitTemp
                Case "C"
                    convertedString = ConvertTemp(tempToConvert) & "°C"
                Case "F"
                    convertedString = tempToConvert & "°F"
            End Select
            ' Example: "in the mid teens" becomes "near " followed by ConvertTemp("15") and "°C".
            detailedText = Mid(detailedText, 1, startPoint - 1) & "near " & convertedString & Mid(detailedText, startPoint + Len(areaToConvert))

            startPoint = InStr(startPoint + 1, detailedText, areaToConvert, CompareMethod.Text)

        Loop
        Return detailedText
    End Function

    Public Function ConvertDetailedInThe(ByVal detailedText As String, ByVal areaToConvert As String, ByVal degreesToAdd As String, ByVal unitTemp As String) As String

        Dim startPoint As Integer
        Dim endPoint As Integer
        Dim stringToConvert As String

        startPoint = InStr(1, detailedText, areaToConvert, CompareMethod.Text)
        Do While startPoint <> 0

            DoEvents()

            ' The number ends at the first "S" after the phrase. This works because "IN THE LOW ",
            ' "IN THE MID " and "IN THE UPPER " contain no S. The search ignores case.
            endPoint = InStr(startPoint, detailedText, "S", CompareMethod.Text)
            stringToConvert = Mid(detailedText, startPoint + Len(areaToConvert), endPoint - startPoint - Len(areaToConvert))
            stringToConvert = CStr(Val(stringToConvert) + Val(degreesToAdd))
            Select Case unitTemp
                Case "C"
                    stringToConvert = ConvertTemp(stringToConvert) & "°C"
                Case "F"
                    stringToConvert = stringToConvert & "°F"
            End Select
            ' Example: "in the upper 60s" gives 60 + 8 = 68, which is converted and written as
            ' "near ...°C". The trailing "s" is dropped because the rest of the text starts after
            ' endPoint.
            detailedText = Mid(detailedText, 1, startPoint - 1) & "near " & stringToConvert & Mid(detailedText, endPoint + 1)
            startPoint = InStr(endPoint, detailedText, areaToConvert, CompareMethod.Text)

        Loop

        Return detailedText
    End Function

    Public Function ConvertDetailedPre(ByVal detailedText As String, ByVal areaToConvert As String, ByVal unitPre As String) As String

        Dim startPoint As Integer
        Dim endPoint As Integer
        Dim stringToConvert As String
        Dim tempArray() As String
        Dim textToAdd As String
        Dim spaceInt As Integer

        startPoint = InStr(1, detailedText, areaToConvert, CompareMethod.Text)
        stringToConvert = ""

        Do While startPoint <> 0

            DoEvents()

            Select Case areaToConvert
                Case "AN INCH"
                    ' Fixed phrases map to inch amounts: 1 for an inch, .25 for a quarter and .5
                    ' for a half.
                    stringToConvert = ConvertPrecipitation("1", unitPre)
                Case "ONE INCH"
                    stringToConvert = ConvertPrecipitation("1", unitPre)
                Case "A QUARTER OF AN INCH"
                    stringToConvert = ConvertPrecipitation(".25", unitPre)
                Case "A HALF AN INCH"
                    stringToConvert = ConvertPrecipitation(".5", unitPre)
                Case "INCHES OF", "INCHES"

                    'fix for a string with a ranage of inches like the following:
                    'a tenth to a quarter of an inch with additional amounts possible 

                    endPoint = InStrRev(detailedText, ". ", startPoint)
                    ' The text from the previous ". " up to the phrase is taken as the sentence
                    ' that may hold a range.
                    stringToConvert = Mid(detailedText, endPoint + 1, startPoint - endPoint - 1)
                    If InStr(1, stringToConvert, "to", CompareMethod.Text) <> 0 Then
                        'an inches of precip range was found for a range
                        textToAdd = ""
                        tempArray = Split(stringToConvert, " to ")
                        If Not IsNumeric(tempArray(0)) Then
                            ' A leading word group such as "Expect 2" is split so that only the
                            ' last token is converted. The words are put back in front.
                            spaceInt = InStrRev(Trim(tempArray(0)), " ")
                            textToAdd = Mid(Trim(tempArray(0)), 1, spaceInt)
                            tempArray(0) = Mid(Trim(tempArray(0)), spaceInt + 1)
                        End If
                        tempArray(0) = ConvertPrecipitation(tempArray(0), unitPre)
                        tempArray(1) = ConvertPrecipitation(tempArray(1), unitPre)
                        If endPoint > 0 Then
                            'put back things like a tenth to ...
                            textToAdd = Mid(detailedText, 1, endPoint + 1) & textToAdd
                        End If
                        ' startPoint + 6 skips "INCHES", so with "INCHES OF" the " of" stays. Only
                        ' the first range is converted, because startPoint is set to 0 afterwards.
                        detailedText = textToAdd & tempArray(0) & " to " & _
                                        tempArray(1) & " " & unitPre & Mid(detailedText, startPoint + 6)
                        startPoint = 0
                        tempArray = Nothing
                    Else
                        startPoint = 0
                    End If
            End Select

            'don't convert sentences like 
            'Expect 2 to 4 inches of snow tonight. Along todays cold front...a few showers may linger through the morning. Total accumulation 1 to 4 inches.

            If InStr("|INCHES OF|INCHES|", "|" & areaToConvert & "|") = 0 Then
                detailedText = Mid(detailedText, 1, startPoint - 1) & stringToConvert & " " & unitPre & Mid(detailedText, startPoint + Len(areaToConvert))

                startPoint = InStr(startPoint + 1, detailedText, areaToConvert, CompareMethod.Text)
            End If

        Loop

        Return detailedText
    End Function

    Public Function ConvertWind(ByVal wind As String, ByVal unit As String) As String
        Dim speed As Double
        Dim speedText As String

        On Error Resume Next

        ' "N/A" passes through unchanged. A unit not listed below gives an empty string.
        If wind = "N/A" Then
            ConvertWind = wind
            Exit Function
        End If

        Select Case unit
            Case "km/h"
                'Convert to kph
                speed = CDbl(wind) * 1.60934708788644
                speedText = Format(speed, "###,###")
            Case "m/s"
                'Convert to mps
                speed = CDbl(wind) * 1.60934708788644 * 0.2777777777777778
                speedText = RemovePeriods(Format(speed, "###,###.#"))
            Case "kts"
                'convert to knots
                speed = CDbl(wind) / 1.15
                speedText = RemovePeriods(Format(speed, "###,###.#"))

            Case "bft"
                'convert to beaufort

                'Beaufort No.  Miles per hour  Kilometres per hour  Meters per second  Knots

                '0 (Calm)  0.0 mph or less  1 kph or less 0 - .2 mps 0 - .2 kt 
                '1 (Light air) 1.4 - 4.6 mph  1-6 kph  .3 - 1.5 mps .3 - 3.3 kt 
                '2 (Light breeze) 4.7 - 8.0 mph 7-12 kph  1.6 - 3.3 mps 3.4 - 6.5 kt 
                '3 (Gentle breeze)  8.1 - 12.5 mph  13-19 kph 3.4 - 5.4 mps 6.6 - 9.7 kt 
                '4 (Moderate breeze  12.6 - 18.0 mph  20-29 kph 5.5 - 7.9 mps 9.8 - 13.0 kt 
                '5 (Fresh breeze) 18.1 - 24.1 mph 30-39 kph 8.0 - 10.7 mps  13.1 - 16.2 kt 
                '6 (Strong breeze)  24.2 - 31.0 mph 40-50 kph 10.8 - 13.8 mps 16.3 - 19.4 kt 
                '7 (High (near gale)) 31.1 - 38.1 mph 51-62 kph 13.9 - 17.1 mps 19.5 - 23.0 kt 
                '8 (Gale) 38.2 - 46.0 mph 63-75 kph 17.2 - 20.7 mps 23.1 - 26.4 kt 
                '9 (Strong gale)  46.1 - 54.0 mph 76-87 kph 20.8 - 24.4 mps 26.5 - 29.9 kt 
                '10 (Storm) 54.1 - 63.1 mph 88-102 kph  24.5 - 28.4 mps 30.0 - 34.4 kt 
                '11 (Violent Storm) 63.2 - 75.0 mph 103-120 kph 28.5 - 32.6 mps 34.5 - 40.3 kt 
                '12 (Hurricane)  over 75.0 mph over 120 kph over 32.6 mps over 40.3 kt 

                speed = CDbl(wind) * 1.60934708788644 * 0.2777777777777778
                ' The value is rounded to one decimal before classifying, to match the m/s column
                ' of the table. Example: 20 mph gives 8.94 m/s, rounded to 8.9, which is force 5.
                speed = CDbl(RemovePeriods(Format(speed, "###,###.#")))

                Select Case speed
                    Case Is < 0.3
                        speedText = "0"
                    Case Is < 1.6
                        speedText = "1"
                    Case Is < 3.4
                        speedText = "2"
                    Case Is < 5.5
                        speedText = "3"
                    Case Is < 8
                        speedText = "4"
                    Case Is < 10.8
                        speedText = "5"
                    Case Is < 13.9
                        speedText = "6"
                    Case Is < 17.2
                        speedText = "7"
                    Case Is < 20.8
                        speedText = "8"
                    Case Is < 24.5
                        speedText = "9"
                    Case Is < 28.5
                        speedText = "10"
                    ' Because values are rounded to one decimal, below 32.7 means 32.6 or less,
                    ' the table's upper limit for force 11.
                    Case Is < 32.7
                        speedText = "11"
                    Case Else ' > 32.6
                        speedText = "12"
                End Select
            Case Else
                speedText = ""
        End Select
        ConvertWind = speedText

    End Function

End Module
