Imports System.IO
Imports System.Xml

Partial Module modMisc

#Region "Variables"

    ''' <summary>
    ''' Tracks whether the main form is open.
    ''' </summary>
    Public frmMainOpen As Boolean = False      'Main form is open
    Public frmOptionsOpen As Boolean           'Options is open

    ''' <summary>
    ''' ProcessCurrent sets currentFailed; each of the other flags stands for one of the other kinds
    ''' of weather data.
    ''' </summary>
    Public currentFailed, hourlyFailed, dailyFailed, detailedFailed As Boolean 'Weather XML failed to process

    Public forecastSkin As String                      'Holds selected skin from options

    Public ieMakeFit As String

#End Region

    ''' <summary>
    ''' Appends itemToAdd unless an equal entry is already present. It compares each existing item
    ''' with = in list order and stops at the first match.
    ''' </summary>
    Public Sub AddItemToCombo(ByVal combo As ComboBox, ByVal itemToAdd As String)
        ' Adds the item to an combobox only if it's not already there

        Dim intI As Integer
        Dim intCount As Integer

        intCount = combo.Items.Count

        ' An empty list needs its own branch: the loop below would run zero times, and its add
        ' only fires on the last index.
        If intCount = 0 Then
            combo.Items.Add(itemToAdd)
        ElseIf intCount > 0 Then
            For intI = 0 To combo.Items.Count() - 1
                If combo.Items.Item(intI) = itemToAdd Then
                    Exit Sub
                Else
                    ' Reaching the last index without a match means the item is new. The For bound
                    ' was fixed before the loop began, so the entry added here is not visited
                    ' again.
                    If intI = combo.Items.Count - 1 Then
                        combo.Items.Add(itemToAdd)
                    End If
                End If
            Next intI
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as AddItemToCombo, applied to a ListBox; a change to one should be mirrored in
    ''' the other.
    ''' </summary>
    Public Sub AddItemToList(ByVal list As ListBox, ByVal itemToAdd As String)
        ' Adds the item to a listbox only if it's not already there

        Dim intI As Integer
        Dim intCount As Integer

        intCount = list.Items.Count

        If intCount = 0 Then
            list.Items.Add(itemToAdd)
        ElseIf intCount > 0 Then
            For intI = 0 To list.Items.Count() - 1
                If list.Items.Item(intI) = itemToAdd Then
                    Exit Sub
                Else
                    If intI = list.Items.Count - 1 Then
                        list.Items.Add(itemToAdd)
                    End If
                End If
            Next intI
        End If
    End Sub

    ''' <summary>
    ''' Appends every non-empty line of a text file to the combo in file order, with no duplicate
    ''' check, so calling it twice on the same combo doubles the entries.
    ''' </summary>
    Public Sub ComboBoxLoad(ByVal theCombo As ComboBox, ByVal fileName As String)
        On Error Resume Next

        Dim sr As StreamReader
        Dim line As String

        sr = New StreamReader(fileName)
        ' With Resume Next active, a file that cannot be opened leaves sr unset; leaving here
        ' keeps the read loop from running on it.
        If Err.Number <> 0 Then Exit Sub

        While sr.EndOfStream = False
            ' Pumps pending UI messages between lines so a long file does not freeze the window.
            DoEvents()
            line = sr.ReadLine()
            ' Len returns 0 for an empty line, which counts as False, so blank lines are skipped;
            ' a line holding only spaces is still added.
            If Len(line) Then
                theCombo.Items.Add(line)
            End If
        End While

        sr.Close()
    End Sub

    Public Sub Timeout(ByVal Duration)
        Dim Start As Double

        ' Timer gives seconds since midnight. With Start = 86399.5 and a current Timer of 0.5, the
        ' test gives (0.5 - 86399.5 + 86400) Mod 86400 = 1 second elapsed, not a negative value.
        Start = DateAndTime.Timer ' Set start time.
        ' Busy-waits for Duration seconds of the system Timer while pumping messages, so other
        ' events can run during the wait. The Timer restarts at midnight, so the elapsed time is
        ' taken modulo a day.
        Do While (DateAndTime.Timer - Start + 86400) Mod 86400 < Duration
            DoEvents() 'Yield to other processes.
        Loop
    End Sub

    ''' <summary>
    ''' Converts a visibility in miles to kilometres, formatted to one decimal. "N/A" is matched
    ''' exactly and "Unlimited" after trimming; both pass through unchanged.
    ''' </summary>
    Public Function ConvertVisibility(ByVal Temp As String) As String
        Dim intPos As Integer
        Dim theVal As Double
        On Error Resume Next

        If Temp = "N/A" Then
            ConvertVisibility = Temp
            Exit Function
        End If

        Select Case Trim(Temp)
            Case "Unlimited"
                ConvertVisibility = "Unlimited"
                Exit Function
        End Select

        ' Only the number before the first "&", or else the first space, is kept, so "10 miles"
        ' becomes "10" before Val reads it.
        intPos = InStr(1, Temp, "&", vbBinaryCompare)
        If intPos = 0 Then
            intPos = InStr(1, Temp, " ", vbBinaryCompare)
        End If
        If intPos <> 0 Then Temp = Mid(Temp, 1, intPos - 1)

        ' Example: "10" gives 10 * 1.609344 + 0.0001 = 16.09354, which formats as "16.1". The
        ' 0.0001 is far below the shown precision and only lifts values sitting on a rounding
        ' midpoint.
        theVal = (Val(Temp) * 1.609344) + 0.0001

        ConvertVisibility = RemovePeriods(Format(theVal, "###,###.#"))
    End Function

    ''' <summary>
    ''' Converts a pressure given in inches of mercury into the unit named by Unit. Any unit other
    ''' than the four listed leaves theVal at 0.
    ''' </summary>
    Public Function ConvertBarometer(ByVal Temp As String, ByVal Unit As String) As String
        Dim theVal As Double

        On Error Resume Next

        If Temp = "N/A" Then
            ConvertBarometer = Temp
            Exit Function
        End If


        Select Case Unit
            Case "mm"
                ' Example for "hPa" below: "30.00" gives 30 * 33.8639 + 0.0001 = 1015.9171, shown
                ' as "1015.9".
                theVal = (Val(Temp) * 25.4) + 0.0001
            Case "hPa"
                theVal = (Val(Temp) * 33.8639) + 0.0001
            Case "kPa"
                theVal = (Val(Temp) * 3.386389) + 0.0001
            Case "mb"
                theVal = (Val(Temp) * 33.864) + 0.0001
        End Select

        ConvertBarometer = RemovePeriods(Format(theVal, "######.#"))
    End Function

    ''' <summary>
    ''' Repairs the ends of a number produced by a #-only format, which can lack a leading zero or
    ''' end in a bare separator. Both "." and "," are handled, so either decimal separator works.
    ''' </summary>
    Public Function RemovePeriods(ByVal CheckVal As String) As String
        Dim TempVal As String

        TempVal = CheckVal
        ' ".6" becomes "0.6". An empty input also becomes "0" here, because InStr reports a match
        ' for a zero-length search string.
        If InStr(1, ".,", Mid(TempVal, 1, 1)) Then TempVal = "0" & TempVal
        ' "-.6" becomes "-0.6": the sign is kept and "0" is inserted before the separator.
        If InStr(1, "-.-,", Mid(TempVal, 1, 2)) Then TempVal = "-0" & Mid(TempVal, 2)
        ' A trailing separator is dropped, so "762." becomes "762".
        If InStr(1, ".,", Mid(TempVal, Len(TempVal), 1)) Then TempVal = Mid(TempVal, 1, Len(TempVal) - 1)
        RemovePeriods = TempVal
    End Function

    ''' <summary>
    ''' Converts a Fahrenheit string to Celsius, rounded to whole degrees unless the UseTenths
    ''' option is "True".
    ''' </summary>
    Public Function ConvertTemp(ByVal Temp As String) As String
        Dim theTemp As Double
        On Error Resume Next

        If Temp = "N/A" Then
            ConvertTemp = Temp
            Exit Function
        End If


        ' Example: "31" gives (31 - 32) * 5/9 = -0.5556. With tenths this formats as "-.6", which
        ' RemovePeriods turns into "-0.6"; without tenths it becomes "-1".
        theTemp = (Val(Temp) - 32) * (5 / 9)
        Select Case theTemp
            ' Exactly 0 is returned directly because the #-only formats below show no digits for
            ' zero; "32" therefore yields "0".
            Case 0
                ConvertTemp = 0
            Case Else
                Select Case GetSetting("Conversion", "UseTenths")
                    Case "True"
                        Temp = Format(theTemp, "###.#")
                    Case Else
                        Temp = Format(theTemp, "###")
                End Select
                ConvertTemp = RemovePeriods(Temp)
        End Select
    End Function

    ''' <summary>
    ''' Maps a 0–23 hour to 12-hour text: 0 gives "12 AM", 12 gives "12 PM" and 15 gives "3 PM". A
    ''' negative hour falls into the "&lt; 12" case.
    ''' </summary>
    Public Function ConvertHour(ByVal theHour As Integer) As String
        ' Takes xxhrs format and converts to x pm/am format

        Select Case theHour
            Case 0
                Return "12 AM"
            Case Is < 12
                Return theHour & " AM"
            Case 12
                Return "12 PM"
            Case Else
                ' Subtraction binds tighter than &, so 15 becomes 3 before " PM" is appended.
                Return theHour - 12 & " PM"
        End Select
    End Function

    Public Function ConvertHourForDisplay(ByVal theHour As String) As String
        ' Takes x[x] AM/PM format and returns it in either 24 hr format of AM/PM based on option

        Select Case GetSetting("General", "24HourFormat")
            Case "True"
                ' CDate parses text such as "3 PM", which "HHmm" renders as "1500", with no colon.
                ' Text that CDate cannot read raises an error, since this function has no handler.
                Return Format(CDate(theHour), "HHmm")
            Case Else
                Return theHour
        End Select
    End Function

    ''' <summary>
    ''' Strings longer than 10 characters are treated as a date followed by a time; shorter ones are
    ''' taken as a bare time.
    ''' </summary>
    Public Function ConvertTime(ByVal theTime As String, Optional ByVal showDate As Boolean = True) As String
        ' Takes date and time in x[x] AM/PM format and returns it in either 
        ' 24 hr format of AM/PM based on option

        Dim intPos As Integer
        Dim theDate As String
        On Error GoTo ErrHandler

        theDate = ""
        If Len(theTime) > 10 Then
            ' The date ends at the first ".  " (a period and two spaces) if present, otherwise at
            ' the first space. With neither, intPos stays 0, Mid fails and the handler returns the
            ' input unchanged.
            intPos = InStr(theTime, ".  ", vbBinaryCompare)
            If intPos = 0 Then
                intPos = InStr(theTime, " ", vbBinaryCompare)
            End If
            If showDate Then theDate = ConvertDateToRegionalDate(Mid(theTime, 1, intPos - 1)) & " @ "
            theTime = Mid(theTime, intPos + 1)
            intPos = InStr(theTime, " AM", vbBinaryCompare)
            ' Cuts the time just after its AM/PM marker so trailing text is dropped; the kept
            ' length intPos + 3 also keeps one character beyond the marker.
            If intPos <> 0 Then theTime = Mid(theTime, 1, intPos + 3)
            intPos = InStr(theTime, " PM", vbBinaryCompare)
            If intPos <> 0 Then theTime = Mid(theTime, 1, intPos + 3)
        End If

        Select Case GetSetting("General", "24HourFormat")
            Case "True"
                ' A time part of "3:45 PM" becomes "1545" here or "3:45 PM" below. When showDate
                ' is set, the regional date and " @ " come before it.
                Return theDate & Format(CDate(theTime), "HHmm")
            Case Else
                Return theDate & Format(CDate(theTime), "h:mm tt")
        End Select

' Reached only through an error, since both cases above return first. theTime is returned as it
' stands, which may already have lost its date part.
ErrHandler:     ' Error-handling routine.
        Return theTime
    End Function

    ''' <summary>
    ''' Reorders a month/day/year string into the system short-date order and separator. It learns
    ''' that order by formatting DateSerial(1, 2, 3) as text, where year, month and day are 1, 2 and
    ''' 3.
    ''' </summary>
    Public Function ConvertDateToRegionalDate(ByVal usDate As String) As String

        Dim Y, theSep As String
        Dim usDateArray() As String
        Dim i As Integer
        Dim tmpStr, Sep As String
        Dim tmpArray() As String

        'Gets the separator used by the system
        theSep = DateSerial(1, 2, 3)
        ' ". " is tested before " " and "." because it contains both; checking either of them
        ' first would pick only half the separator.
        If theSep.IndexOf(". ") > -1 Then
            Sep = ". "
        ElseIf theSep.IndexOf(" ") > -1 Then
            Sep = " "
        ElseIf theSep.IndexOf("-") > -1 Then
            Sep = "-"
        ElseIf theSep.IndexOf(".") > -1 Then
            Sep = "."
        Else
            Sep = "/"
        End If

        'Changes the separator to / 
        tmpStr = Replace(Replace(Replace(Replace(DateSerial(1, 2, 3), ". ", "/"), " ", "/"), "-", "/"), ".", "/")

        'Puts date parts in array
        tmpArray = Split(tmpStr, "/")

        'Changes to D, M, Y based on which element is 1, 2, 3
        tmpStr = Right(tmpArray(0), 1) & "/" & Right(tmpArray(1), 1) & "/" & Right(tmpArray(2), 1)

        'Changes from something like 1, 2, 3 to M,D, Y
        For i = 1 To Len(tmpStr)
            ' Each part has been cut to its last character, so a system format like "03.02.0001"
            ' gives "3/2/1". A non-digit here comes from a month shown as text; it is replaced by
            ' "2" so that part is read as the month.
            Y = Mid(tmpStr, i, 1)
            If Y <> "/" Then
                If Not IsNumeric(Y) Then
                    tmpStr = Replace(tmpStr, Y, "2")
                    Exit For
                End If
            End If
        Next i


        ' Digits map to letters by the DateSerial values: "3/2/1" becomes "D/M/Y", and US order
        ' "2/3/1" becomes "M/D/Y".
        tmpStr = Replace(Replace(Replace(tmpStr, "1", "Y"), "2", "M"), "3", "D")
        Select Case tmpStr
            Case "M/D/Y"
                ' The system order is already month/day/year, so the input is returned as given.
                ConvertDateToRegionalDate = usDate
            Case Else
                'Takes the usDate string and puts the date parts into array
                usDateArray = Split(usDate, "/")
                ' usDate must hold three "/"-separated parts in month, day, year order; fewer
                ' parts raise an error that is not handled here. For "D/M/Y" with ".", the parts
                ' m, d, y are rebuilt as "d.m.y", parsed by CDate and turned back into text in the
                ' system format.
                ConvertDateToRegionalDate = CDate(Replace(Replace(Replace(Replace(tmpStr, "M", usDateArray(0)), "D", usDateArray(1)), "Y", usDateArray(2)), "/", Sep))
        End Select

        Erase tmpArray, usDateArray
    End Function

#Region "Process Current Weather"

    ''' <summary>
    ''' Parses a current-conditions XML document and stores each value through SaveSetting in the
    ''' "Current" section. Raw values are stored as given. A second key ending in "C" gets the value
    ''' converted to the unit chosen in the Conversion settings, or "N/A" when the chosen unit is
    ''' the source unit.
    ''' </summary>
    Public Sub ProcessCurrent(ByVal PassedData As String)
        On Error Resume Next

        Dim intPos1, intPos2 As Long
        Dim xdNode As XmlNode
        Dim xdNode2 As XmlNode
        Dim xdNode3 As XmlNode
        Dim anXML As XmlDocument
        Dim anItem As String = ""    'Temp holding
        Dim bolGetAlerts As Boolean
        Dim myDataToProcess, strTempMeasure, strWindMeasure, strVisMeasure, strBarMeasure As String
        Dim oldCity, oldUpdated As String

        myDataToProcess = PassedData

        ' The chosen units are read once here and applied to every matching element below.
        strTempMeasure = GetSetting("Conversion", "Temp")
        strWindMeasure = GetSetting("Conversion", "Wind")
        strVisMeasure = GetSetting("Conversion", "Vis")
        strBarMeasure = GetSetting("Conversion", "Bar")

        bolGetAlerts = False
        oldCity = GetSetting("Current", "Location")
        oldUpdated = GetSetting("Current", "Updated")

        anXML = New XmlDocument
        ' Clearing the resolver stops LoadXml from fetching any external DTD or entity that the
        ' data refers to.
        anXML.XmlResolver = Nothing

        ' This is set before any exit. Data without <cc>, or that does not load as XML, leaves it
        ' True; Resume Next lets every later error fall through to the reset at the end.
        currentFailed = True
        If InStr(1, myDataToProcess, "<cc>", vbTextCompare) = 0 Then Exit Sub    ' Bad data

        'Load the XML file into the document
        anXML.LoadXml(PassedData)
        If Err.Number <> 0 Then Exit Sub

        ' The download time is recorded only once the data has loaded as XML.
        SaveSetting("Current", "Downloaded", Date.Now.ToString)

        'Check if alerts exist and set SevereID
        intPos1 = InStr(1, myDataToProcess, "<swa>", vbTextCompare)
        Select Case intPos1
            Case 0
                SaveSetting("Current", "OldSevereCode", "")
                SaveSetting("Current", "OldSevereID", "")
                SaveSetting("Current", "AlertsAvailable", "")
                SaveSetting("Current", "AlertCount", "")
                SaveSetting("Current", "AlertBlurb", "")
                ' Delete files
                KillLocalAlertFiles()
            Case Is > 0
                anItem = ""
                Do
                    ' Collects every " id=" value found from the <swa> position onward, joined
                    ' with "|". The value starts 5 characters in, past the space, id= and the
                    ' quote, and stops before the closing quote. For the text  id="abc" starting
                    ' at position p, the next space is at p + 9, giving Mid(..., p + 5, 3) = abc.
                    intPos1 = InStr(intPos1, myDataToProcess, " id=", vbTextCompare)
                    If intPos1 <> 0 Then
                        intPos2 = InStr(intPos1 + 1, myDataToProcess, " ", vbTextCompare)
                        If Len(anItem) Then anItem = anItem & "|"
                        anItem = anItem & Mid(myDataToProcess, intPos1 + 5, intPos2 - intPos1 - 6)
                        intPos1 = intPos2
                    End If
                Loop Until intPos1 = 0

                SaveSetting("Current", "SevereID", anItem)
                bolGetAlerts = True
        End Select


        'Location element
        For Each xdNode In anXML.SelectNodes("/weather/loc")
            For Each xdNode2 In xdNode.ChildNodes
                Select Case xdNode2.Name
                    Case "dnam"
                        SaveSetting("Current", "City", RemoveJunk(xdNode2.InnerText))
                    Case "lat"
                        SaveSetting("Current", "Latitude", RemoveJunk(xdNode2.InnerText))
                    Case "lon"
                        SaveSetting("Current", "Longitude", RemoveJunk(xdNode2.InnerText))
                    Case "sunr"
                        SaveSetting("Current", "Rise", RemoveJunk(xdNode2.InnerText))
                    Case "suns"
                        SaveSetting("Current", "Set", RemoveJunk(xdNode2.InnerText))
                End Select
            Next
        Next

        'Gets Severe Alerts only if there are any
        If bolGetAlerts Then
            anItem = GetSetting("Current", "SevereID")
            If Len(anItem) Then
                ' ProcessAlert runs only when the ID list differs from OldSevereID. Because
                ' OldSevereID is cleared when no alerts are present, alerts that reappear later
                ' are processed again.
                If anItem <> GetSetting("Current", "OldSevereID") Then
                    ProcessAlert(anItem)
                End If
            End If
        End If

        'Process the Current Conditions elements
        For Each xdNode In anXML.SelectNodes("/weather/cc")
            For Each xdNode2 In xdNode.ChildNodes
                Select Case xdNode2.Name
                    Case "lsup"
                        SaveSetting("Current", "Updated", RemoveJunk(xdNode2.InnerText))
                    Case "obst"
                        SaveSetting("Current", "Location", RemoveJunk(xdNode2.InnerText))
                    ' tmp, flik and dewp share one rule: the raw reading is saved, then the
                    ' Celsius value, or "N/A" when the Temp unit is not "C".
                    Case "tmp"
                        anItem = RemoveJunk(xdNode2.InnerText)
                        SaveSetting("Current", "Temp", anItem)
                        If strTempMeasure = "C" Then
                            anItem = ConvertTemp(anItem)
                        Else
                            anItem = "N/A"
                        End If
                        SaveSetting("Current", "TempC", anItem)
                    Case "flik"
                        anItem = RemoveJunk(xdNode2.InnerText)
                        SaveSetting("Current", "Feels", anItem)
                        If strTempMeasure = "C" Then
                            anItem = ConvertTemp(anItem)
                        Else
                            anItem = "N/A"
                        End If
                        SaveSetting("Current", "FeelsC", anItem)
                    Case "t"
                        SaveSetting("Current", "Condition", xdNode2.InnerText)
                    Case "icon"
                        SaveSetting("Current", "Icon", xdNode2.InnerText)
                    Case "bar"
                        For Each xdNode3 In xdNode2.ChildNodes
                            Select Case xdNode3.Name
                                Case "r"
                                    anItem = RemoveJunk(xdNode3.InnerText)
                                    SaveSetting("Current", "Bar", anItem)
                                    ' An empty unit setting skips BarC entirely, so it keeps
                                    ' whatever value it held before; "inches" stores "N/A".
                                    If Len(strBarMeasure) Then
                                        Select Case strBarMeasure
                                            Case "inches"
                                                anItem = "N/A"
                                            Case Else
                                                anItem = ConvertBarometer(anItem, strBarMeasure)
                                        End Select
                                        SaveSetting("Current", "BarC", anItem)
                                    End If
                                Case "d"
                                    SaveSetting("Current", "BarChange", xdNode3.InnerText)
                            End Select
                        Next
                    Case "wind"
                        For Each xdNode3 In xdNode2.ChildNodes
                            Select Case xdNode3.Name
                                Case "s"
                                    anItem = RemoveJunk(xdNode3.InnerText)
                                    ' "calm" is normalized so the check below can skip conversion
                                    ' and store "Calm" in WindC.
                                    If anItem = "calm" Then anItem = "Calm"
                                    SaveSetting("Current", "Wind", anItem)
                                    If Len(strWindMeasure) Then
                                        If anItem <> "Calm" Then
                                            Select Case strWindMeasure
                                                Case "mph"
                                                    anItem = "N/A"
                                                Case Else
                                                    anItem = ConvertWind(anItem, strWindMeasure)
                                            End Select
                                        End If
                                        SaveSetting("Current", "WindC", anItem)
                                    End If
                                Case "gust"
                                    ' Unlike the speed, the gust is passed to ConvertWind without
                                    ' a "calm" check.
                                    anItem = RemoveJunk(xdNode3.InnerText)
                                    SaveSetting("Current", "WindGust", anItem)
                                    If Len(strWindMeasure) Then
                                        Select Case strWindMeasure
                                            Case "mph"
                                                anItem = "N/A"
                                            Case Else
                                                anItem = ConvertWind(anItem, strWindMeasure)
                                        End Select
                                        SaveSetting("Current", "WindGustC", anItem)
                                    End If
                                Case "t"
                                    SaveSetting("Current", "WindDirection", Replace(RemoveJunk(xdNode3.InnerText), "CALM", "N/A"))
                            End Select
                        Next
                    Case "hmid"
                        SaveSetting("Current", "Hum", RemoveJunk(xdNode2.InnerText))
                    Case "vis"
                        anItem = RemoveJunk(xdNode2.InnerText)
                        SaveSetting("Current", "Vis", anItem)
                        If Len(strVisMeasure) Then
                            ' "Unlimited" is stored in VisC as it is, without conversion.
                            If anItem <> "Unlimited" Then
                                Select Case strVisMeasure
                                    Case "miles"
                                        anItem = "N/A"
                                    Case Else
                                        anItem = ConvertVisibility(anItem)
                                End Select
                            End If
                            SaveSetting("Current", "VisC", anItem)
                        End If
                    Case "uv"
                        For Each xdNode3 In xdNode2.ChildNodes
                            Select Case xdNode3.Name
                                Case "i"
                                    SaveSetting("Current", "UV", RemoveJunk(xdNode3.InnerText))
                                Case "t"
                                    SaveSetting("Current", "UVLevel", xdNode3.InnerText)
                            End Select
                        Next
                    Case "dewp"
                        anItem = RemoveJunk(xdNode2.InnerText)
                        SaveSetting("Current", "Dew", anItem)
                        If strTempMeasure = "C" Then
                            anItem = ConvertTemp(anItem)
                        Else
                            anItem = "N/A"
                        End If
                        SaveSetting("Current", "DewC", anItem)
                    Case "moon"
                        For Each xdNode3 In xdNode2.ChildNodes
                            Select Case xdNode3.Name
                                Case "icon"
                                    SaveSetting("Current", "MoonIcon", RemoveJunk(xdNode3.InnerText))
                                Case "t"
                                    SaveSetting("Current", "Moon", RemoveJunk(xdNode3.InnerText))
                            End Select
                        Next
                End Select
            Next
        Next

        currentFailed = False
    End Sub

#End Region

End Module
