' Turns weather feed text into numbered settings entries: ProcessHourly walks the hour elements
' under hbhf, and ProcessDaily walks the day elements under dayf. Each writes raw values, plus
' companion keys ending in "C" whose content depends on the Conversion settings, and then a Count
' key. Each sets its module failure flag before parsing and clears it only at its end. The smaller
' helpers name moon phases, map placeholder values to "N/A", resolve skin folder names with saved
' defaults, and read and write whole text files.
Partial Module modMisc
    
    ''' <summary>
    ''' Works out the calendar date of the first forecast hour from the lsup timestamp, then walks
    ''' each hour element in order, saving its fields under keys suffixed by the running counter j
    ''' (Temp1, Temp2, ...), together with the weekday each hour falls on.
    ''' </summary>
    Public Sub ProcessHourly(ByVal PassedData As String)
        On Error Resume Next

        Dim x, y As Long, j As Integer, startDate As String, day As String
        Dim i As Integer = 1
        Dim objXML As Xml.XmlDocument, objPNode, objCNode, objCNode2, objC2Node As Xml.XmlNode, objNodeList As Xml.XmlNodeList
        Dim curData As String = PassedData, textToSave As String, tempMode As String
        Dim windMode As String, tempDate As Date

        ' tempMode "C" is the only value that fills the Temp/Feels/Dew "C" keys with converted
        ' values. windMode decides whether wind "C" keys are written at all.
        tempMode = GetSetting("Conversion", "Temp")
        windMode = GetSetting("Conversion", "Wind")
        objXML = New Xml.XmlDocument

        ' With On Error Resume Next, errors do not end the sub. The flag therefore stays True only
        ' when the hbhf block is missing or the data does not load as XML, and the sub exits early.
        hourlyFailed = True

        ' This plain substring test runs before any XML parsing, so a response without an hourly
        ' block never touches the stored Hourly keys.
        If InStr(1, curData, "<hbhf>", CompareMethod.Text) = 0 Then Exit Sub

        objXML.LoadXml(PassedData)
        If Err.Number <> 0 Then Exit Sub

        objNodeList = objXML.SelectNodes("/weather/loc/dnam")
        ' Both ProcessHourly and ProcessDaily refresh the city name from the first dnam node, so
        ' whichever runs last wins.
        If objNodeList.Count <> 0 Then SaveSetting("Current", "City", RemoveJunk(objNodeList(0).InnerText))

        ' The text after "<lsup>" is read as a date token, a space, an hour, a colon, and then an
        ' AM/PM marker after the next space. For "<lsup>DATE 11:50 PM", startDate becomes "DATE"
        ' and textToSave becomes "11".
        x = InStr(1, curData, "<lsup>", CompareMethod.Text)
        y = InStr(x, curData, " ", CompareMethod.Text)

        startDate = Mid(curData, x + 6, y - x - 6)

        ' An empty date token falls back to the current date and time, which skips the
        ' day-rollover check below.
        If Len(startDate) <> 0 Then
            startDate = ConvertDateToRegionalDate(startDate)

            x = InStr(y + 1, curData, ":", CompareMethod.Text)
            textToSave = Mid(curData, y + 1, x - y - 1)

            x = InStr(x, curData, " ", CompareMethod.Text)
            ' Converts the 12-hour reading to 24-hour: "11" with PM becomes 23, "12" with PM stays
            ' 12, and "12" with AM becomes 0.
            If Mid(curData, x + 1, 1) = "P" Then
                If CDbl(textToSave) < 12 Then textToSave = CStr(CInt(textToSave) + 12)
            ElseIf textToSave = "12" Then
                textToSave = "0"
            End If

            ' Takes the first c= attribute after <hbhf> as the first forecast hour. Mid starts at
            ' x+3 to skip the c= and the opening quote, and reads up to the closing quote found by
            ' y.
            x = InStr(1, curData, "<hbhf>", CompareMethod.Text)
            x = InStr(x, curData, "c=", CompareMethod.Text)
            y = InStr(x + 3, curData, Chr(34), CompareMethod.Text)

            ' A first forecast hour earlier than the update hour means the forecast starts on the
            ' next day. For example, an update at 23 with a first hour of c="0" compares 23 > 0,
            ' so one day is added to startDate.
            If CInt(textToSave) > CInt(Mid(curData, x + 3, y - x - 3)) Then
                startDate = DateAdd(DateInterval.Day, 1, CDate(startDate))
            End If
        Else
            startDate = CStr(Date.Now())
        End If

        tempDate = CDate(startDate)
        ' DayOfWeek.ToString yields the enum name, such as "Monday", which is stored as-is in the
        ' Day keys.
        day = tempDate.DayOfWeek.ToString()

        For Each objPNode In objXML.SelectNodes("/weather/hbhf")
            For Each objCNode In objPNode.ChildNodes
                DoEvents()
                ' Only hour elements advance j, so other children of hbhf leave no gaps in the
                ' numbering.
                If objCNode.Name = "hour" Then
                    j += 1

                    textToSave = objCNode.Attributes("c").InnerText
                    ' An hour of "0" marks midnight and moves later hours to the next weekday. The
                    ' first hour is excluded because a midnight start was already handled by the
                    ' date bump above.
                    If textToSave = "0" Then
                        If j > 1 Then
                            ' The base date is re-read from startDate each time, and i counts the
                            ' midnights seen so far, so AddDays(i) gives day +1, +2 and so on
                            ' without accumulating.
                            tempDate = CDate(startDate)
                            day = tempDate.AddDays(i).DayOfWeek.ToString()
                            i += 1
                        End If
                    End If

                    ' The hour and weekday are written before the child values, so every counted
                    ' hour has both keys even when its children are missing.
                    SaveSetting("Hourly", "Hour" & j, ConvertHour(CInt(textToSave)))
                    SaveSetting("Hourly", "Day" & j, day)

                    For Each objCNode2 In objCNode.ChildNodes
                        Select Case objCNode2.Name
                            Case "tmp"
                                textToSave = RemoveJunk(objCNode2.InnerText)
                                SaveSetting("Hourly", "Temp" & j, textToSave)
                                ' Any mode other than "C" stores "N/A" in the companion key, so
                                ' the "C" key is written for every tmp element whatever the
                                ' setting.
                                If tempMode = "C" Then
                                    textToSave = ConvertTemp(textToSave)
                                Else
                                    textToSave = "N/A"
                                End If
                                SaveSetting("Hourly", "Temp" & j & "C", textToSave)
                            Case "flik"
                                textToSave = RemoveJunk(objCNode2.InnerText)
                                SaveSetting("Hourly", "Feels" & j, textToSave)
                                If tempMode = "C" Then
                                    textToSave = ConvertTemp(textToSave)
                                Else
                                    textToSave = "N/A"
                                End If
                                SaveSetting("Hourly", "Feels" & j & "C", textToSave)
                            Case "icon"
                                SaveSetting("Hourly", "Icon" & j, objCNode2.InnerText)
                            Case "t"
                                SaveSetting("Hourly", "Condition" & j, RemoveJunk(objCNode2.InnerText))
                            Case "ppcp"
                                SaveSetting("Hourly", "Pre" & j, RemoveJunk(objCNode2.InnerText))
                            Case "wind"
                                For Each objC2Node In objCNode2.ChildNodes
                                    Select Case objC2Node.Name
                                        Case "s"
                                            textToSave = RemoveJunk(objC2Node.InnerText)
                                            ' Lower-case "calm" is normalised so that the check
                                            ' below recognises it; Calm is copied into the "C" key
                                            ' unconverted.
                                            If textToSave = "calm" Then textToSave = "Calm"
                                            SaveSetting("Hourly", "Wind" & j, textToSave)
                                            ' With no wind mode set, no "C" key is written for
                                            ' wind; a mode of "mph" writes "N/A" instead of a
                                            ' converted value.
                                            If Len(windMode) <> 0 Then
                                                If textToSave <> "Calm" Then
                                                    Select Case windMode
                                                        Case "mph"
                                                            textToSave = "N/A"
                                                        Case Else
                                                            textToSave = ConvertWind(textToSave, windMode)
                                                    End Select
                                                End If
                                                SaveSetting("Hourly", "Wind" & j & "C", textToSave)
                                            End If
                                        ' Gust values get no calm check and go straight to
                                        ' ConvertWind for any mode other than "mph".
                                        Case "gust"
                                            textToSave = RemoveJunk(objC2Node.InnerText)
                                            SaveSetting("Hourly", "WindGust" & j, textToSave)
                                            If Len(windMode) <> 0 Then
                                                Select Case windMode
                                                    Case "mph"
                                                        textToSave = "N/A"
                                                    Case Else
                                                        textToSave = ConvertWind(textToSave, windMode)
                                                End Select
                                                SaveSetting("Hourly", "WindGust" & j & "C", textToSave)
                                            End If
                                        Case "t"
                                            SaveSetting("Hourly", "WindDirection" & j, objC2Node.InnerText)
                                    End Select
                                Next
                            Case "dewp"
                                textToSave = RemoveJunk(objCNode2.InnerText)
                                SaveSetting("Hourly", "Dew" & j, textToSave)
                                If tempMode = "C" Then
                                    textToSave = ConvertTemp(textToSave)
                                Else
                                    textToSave = "N/A"
                                End If
                                SaveSetting("Hourly", "Dew" & j & "C", textToSave)
                            Case "hmid"
                                SaveSetting("Hourly", "Hum" & j, RemoveJunk(objCNode2.InnerText))
                        End Select
                    Next
                End If
            Next
        Next
        
        ' A zero counter gives "0" when no hour elements were found.
        SaveSetting("Hourly", "Count", CStr(j))
        ' Under On Error Resume Next, this line is reached even when individual field writes
        ' failed, so a cleared flag does not prove that every key was written.
        hourlyFailed = False
    End Sub
    
    ''' <summary>
    ''' Walks each day element under dayf, numbering days with i. Each day's part elements are split
    ''' by their p attribute into day (y=1) and night (y=2), and keys are built as name, then part,
    ''' then day, so the night icon of day 3 is "Icon23".
    ''' </summary>
    Public Sub ProcessDaily(ByVal passedData As String)
        On Error Resume Next

        Dim i As Integer
        Dim moonIcon As String
        Dim objXML As Xml.XmlDocument, objPNode, objCNode, objCNode2, objC2Node, objC3Node As Xml.XmlNode, objNodeList As Xml.XmlNodeList
        Dim y As Short
        Dim textToSave, curData As String
        Dim tempMode, windMode As String
        curData = passedData
        tempMode = GetSetting("Conversion", "Temp")
        windMode = GetSetting("Conversion", "Wind")
        ' The moon icon comes from stored current conditions, so every forecast day receives the
        ' same moon value.
        moonIcon = GetTagAny("Current", "MoonIcon")

        objXML = New Xml.XmlDocument

        dailyFailed = True

        If InStr(1, curData, "<dayf>", CompareMethod.Text) = 0 Then Exit Sub

        objXML.LoadXml(passedData)
        If Err.Number <> 0 Then Exit Sub

        objNodeList = objXML.SelectNodes("/weather/loc/dnam")
        If objNodeList.Count <> 0 Then SaveSetting("Current", "City", RemoveJunk(objNodeList(0).InnerText))

        For Each objPNode In objXML.SelectNodes("/weather/dayf")
            For Each objCNode In objPNode.ChildNodes
                If objCNode.Name = "day" Then
                    i += 1
                    ' The t and dt attributes are stored exactly as received, without RemoveJunk.
                    SaveSetting("Daily", "Day" & i, objCNode.Attributes("t").InnerText)
                    SaveSetting("Daily", "Date" & i, objCNode.Attributes("dt").InnerText)
                    For Each objCNode2 In objCNode.ChildNodes
                        Select Case objCNode2.Name
                            Case "hi"
                                textToSave = objCNode2.InnerText
                                SaveSetting("Daily", "Hi" & i, textToSave)
                                If tempMode = "C" Then
                                    textToSave = ConvertTemp(textToSave)
                                Else
                                    textToSave = "N/A"
                                End If
                                SaveSetting("Daily", "Hi" & i & "C", textToSave)
                            Case "low"
                                textToSave = objCNode2.InnerText
                                SaveSetting("Daily", "Lo" & i, textToSave)
                                If tempMode = "C" Then
                                    textToSave = ConvertTemp(textToSave)
                                Else
                                    textToSave = "N/A"
                                End If
                                SaveSetting("Daily", "Lo" & i & "C", textToSave)
                            Case "sunr"
                                SaveSetting("Daily", "Rise" & i, RemoveJunk(objCNode2.InnerText))
                            Case "suns"
                                SaveSetting("Daily", "Set" & i, RemoveJunk(objCNode2.InnerText))
                            Case "part"
                                ' y keeps its value from the previous part when p is neither "d"
                                ' nor "n", and starts at 0 for the first part.
                                Select Case objCNode2.Attributes("p").InnerText
                                    Case "d"
                                        y = 1
                                    Case "n"
                                        y = 2
                                End Select
                                For Each objC2Node In objCNode2.ChildNodes
                                    Select Case objC2Node.Name
                                        Case "icon"
                                            SaveSetting("Daily", "Icon" & y & i, objC2Node.InnerText)
                                        Case "t"
                                            SaveSetting("Daily", "Condition" & y & i, RemoveJunk(objC2Node.InnerText))
                                        Case "wind"
                                            For Each objC3Node In objC2Node.ChildNodes
                                                Select Case objC3Node.Name
                                                    Case "s"
                                                        textToSave = RemoveJunk(objC3Node.InnerText)
                                                        If textToSave = "calm" Then textToSave = "Calm"
                                                        SaveSetting("Daily", "Wind" & y & i, textToSave)
                                                        If Len(windMode) <> 0 Then
                                                            If textToSave <> "Calm" Then
                                                                Select Case windMode
                                                                    Case "mph"
                                                                        textToSave = "N/A"
                                                                    Case Else
                                                                        textToSave = ConvertWind(textToSave, windMode)
                                                                End Select
                                                            End If
                                                            SaveSetting("Daily", "Wind" & y & i & "C", textToSave)
                                                        End If
                                                    Case "gust"
                                                        textToSave = RemoveJunk(objC3Node.InnerText)
                                                        SaveSetting("Daily", "WindGust" & y & i, textToSave)
                                                        If Len(windMode) <> 0 Then
                                                            Select Case windMode
                                                                Case "mph"
                                                                    textToSave = "N/A"
                                                                Case Else
                                                                    textToSave = ConvertWind(textToSave, windMode)
                                                            End Select
                                                            SaveSetting("Daily", "WindGust" & y & i & "C", textToSave)
                                                        End If
                                                    Case "t"
                                                        SaveSetting("Daily", "WindDirection" & y & i, objC3Node.InnerText)
                                                End Select
                                            Next
                                        Case "ppcp"
                                            SaveSetting("Daily", "Pre" & y & i, RemoveJunk(objC2Node.InnerText))
                                        Case "hmid"
                                            SaveSetting("Daily", "Hum" & y & i, RemoveJunk(objC2Node.InnerText))
                                    End Select
                                Next
                        End Select
                        ' These two writes run once for each child of a day element, with
                        ' identical values each time, so each day ends with one MoonIcon and one
                        ' Moon key.
                        SaveSetting("Daily", "MoonIcon" & i, moonIcon)
                        SaveSetting("Daily", "Moon" & i, GetMoonCaption(moonIcon))
                    Next
                End If
            Next
        Next
        ' i stays at the number of day elements processed.
        SaveSetting("Daily", "Count", CStr(i))
        dailyFailed = False
    End Sub
    
    ''' <summary>
    ''' Maps a moon icon code from "0" to "29" onto a phase name; for example, "15" gives "Full
    ''' Moon", and "28", "29", "0" and "1" all give "New Moon". Any other string, including one with
    ''' padding or a leading zero, returns an empty string.
    ''' </summary>
    Public Function GetMoonCaption(ByVal moonIcon As String) As String
        Select Case moonIcon
            Case "28", "29", "0", "1"
                Return "New Moon"
            Case "2", "3", "4", "5", "6"
                Return "Waxing Crescent"
            Case "7"
                Return "First Quarter"
            Case "8", "9", "10", "11", "12", "13", "14"
                Return "Waxing Gibbous"
            Case "15"
                Return "Full Moon"
            Case "16", "17", "18", "19", "20", "21"
                Return "Waning Gibbous"
            Case "22"
                Return "Last Quarter"
            Case "23", "24", "25", "26", "27"
                Return "Waning Crescent"
            Case Else : GetMoonCaption = ""
        End Select
    End Function
    
    ''' <summary>
    ''' Wraps the value in pipes and looks for it in the pipe-delimited list, so only whole entries
    ''' match. "VAR" and "var" (the comparison ignores case) both become "N/A", while "12" or
    ''' "VARIABLE" come back unchanged.
    ''' </summary>
    Public Function RemoveJunk(ByVal textToCheck) As String
        Dim x As Integer = InStr(1, "|-|N/A|VAR|", "|" & textToCheck & "|", CompareMethod.Text)
        If x > 0 Then Return "N/A"
        Return textToCheck
    End Function
    
    Public Function AppPath() As String
        ' GetCallingAssembly gives the assembly of the code that called AppPath, and the result is
        ' that assembly's folder without a trailing backslash.
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetCallingAssembly.Location)
    End Function
    
    ''' <summary>
    ''' Returns the saved forecast skin name when its folder exists under Skins\Forecasts. Otherwise
    ''' it saves and returns "Splendid", so later calls find a stored value.
    ''' </summary>
    Public Function GetForecastsSkin() As String
        Dim folderPath, skin As String
        skin = GetSetting("Skins", "Forecasts")
        folderPath = AppPath() & "\Skins\Forecasts\" & skin
        Dim di As New IO.DirectoryInfo(folderPath)
        ' The length test is needed because an empty name would make folderPath point at the
        ' Forecasts folder itself, which would pass the Exists check; Or evaluates both sides
        ' either way.
        If Len(skin) = 0 Or Not (di.Exists) Then
            SaveSetting("Skins", "Forecasts", "Splendid")
            Return "Splendid"
        Else
            Return skin
        End If
    End Function
    
    ''' <summary>
    ''' Same pattern as GetForecastsSkin, using the Skins\Icons folder and its own default icon set
    ''' name, which is saved back when the stored name is empty or has no folder.
    ''' </summary>
    Public Function GetForecastsIcons() As String
        Dim folderPath, skin As String
        skin = GetSetting("Skins", "Icons")
        folderPath = AppPath() & "\Skins\Icons\" & skin
        Dim di As New IO.DirectoryInfo(folderPath)
        If Len(skin) = 0 Or Not (di.Exists) Then
            SaveSetting("Skins", "Icons", "NY Times")
            Return "NY Times"
        Else
            Return skin
        End If
    End Function
    
    ''' <summary>
    ''' Creates the folder only when DirectoryInfo reports that it is missing.
    ''' </summary>
    Public Sub CreateDirectory(ByVal directoryFilePath As String)
        Dim di As New IO.DirectoryInfo(directoryFilePath)
        If Not (di.Exists) Then di.Create()
    End Sub
    
    ''' <summary>
    ''' Reads the whole file as one string. Any exception, such as a missing file or denied access,
    ''' gives an empty string, so callers cannot tell a failed read from an empty file.
    ''' </summary>
    Public Function ReadFile(ByVal filePath As String) As String
        Dim objReader As IO.StreamReader
        Try
            objReader = New IO.StreamReader(filePath)
            ' Using disposes the reader once ReadToEnd has returned, which releases the file
            ' handle even though Return leaves the block early.
            Using objReader
                Return objReader.ReadToEnd
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function
    
    ''' <summary>
    ''' Overwrites the file, because the append argument is False. WriteLine adds a line terminator,
    ''' so ReadFile on the same path returns the text followed by a newline, and exceptions from
    ''' opening or writing reach the caller.
    ''' </summary>
    Public Sub SaveFile(ByVal filePath As String, ByVal textToSave As String)
        Dim objWriter As New IO.StreamWriter(filePath, False)
        objWriter.WriteLine(textToSave)
        objWriter.Close()
    End Sub
End Module
