Imports System.Collections.Concurrent
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports System.Runtime.CompilerServices
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests drive the program's own windows on one UI thread, against the feed stand-in that
''' tests/run.sh starts, with the registry kept under a temporary HOME.
''' </summary>
Friend Module Harness

    Private ReadOnly work As New BlockingCollection(Of Action)
    Private ReadOnly uiThread As Thread = StartUiThread()

    Private Function StartUiThread() As Thread
        Dim t As New Thread(Sub()
                                For Each action In work.GetConsumingEnumerable()
                                    action()
                                Next
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Runs a test's body on the UI thread and rethrows what it threw.
    ''' </summary>
    Sub OnUi(ByVal body As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim done As New ManualResetEventSlim
        work.Add(Sub()
                     Try
                         body()
                     Catch ex As Exception
                         failure = ExceptionDispatchInfo.Capture(ex)
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        If Not done.Wait(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("The UI thread did not finish.")
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>
    ''' A fresh registry and program folder: no settings, no city list and no city pages.
    ''' </summary>
    Sub Reset()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Weather Watcher", False)
        File.Delete(Path.Combine(AppPath(), "CityCode.cmb"))
        For Each skin In New DirectoryInfo(Path.Combine(AppPath(), "Skins", "Forecasts")).GetDirectories()
            For Each city In skin.GetDirectories()
                city.Delete(True)
            Next
        Next
    End Sub

    Sub SetCities(ByVal ParamArray lines() As String)
        File.WriteAllLines(Path.Combine(AppPath(), "CityCode.cmb"), lines)
    End Sub

    Sub SetActiveCity(ByVal city As String, ByVal code As String)
        SaveSetting("ActiveCity", "City", city)
        SaveSetting("ActiveCity", "Code", code)
    End Sub

    ''' <summary>
    ''' The main window made anew by the program's own start, then shown and loaded.
    ''' </summary>
    Function NewMainWindow() As frmMain
        WeatherWatcher.My.MyProject.Forms.frmMain = Nothing
        Dim start = WeatherWatcher.My.MyProject.Application
        start.GetType().GetMethod("OnCreateMainForm", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(start, Nothing)
        Dim main As frmMain = WeatherWatcher.My.MyProject.Forms.frmMain
        main.Show()
        Return main
    End Function

    ''' <summary>
    ''' Makes the city the only and active one, then presses Update in a new main window.
    ''' </summary>
    Function UpdateCity(ByVal city As String, ByVal code As String) As frmMain
        SetCities(city & "  [" & code & "]")
        SetActiveCity(city & "  ", code)
        Dim main = NewMainWindow()
        main.MenuRefresh.PerformClick()
        Return main
    End Function

    Function Page(ByVal code As String, ByVal name As String) As String
        Return File.ReadAllText(Path.Combine(AppPath(), "Skins", "Forecasts", "Splendid", code, name))
    End Function

    Function Count(ByVal text As String, ByVal part As String) As Integer
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function

    ''' <summary>
    ''' Runs an action with the feed out of reach: its proxy points at a closed port.
    ''' </summary>
    Sub WithoutFeed(ByVal action As Action)
        WithFeedAt(9, action)
    End Sub

    Private Sub WithFeedAt(ByVal port As Integer, ByVal action As Action)
        Dim proxy = Net.WebRequest.DefaultWebProxy
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & port)
        Try
            action()
        Finally
            Net.WebRequest.DefaultWebProxy = proxy
        End Try
    End Sub

    ''' <summary>
    ''' Runs an action with a feed that gives the same answer to every request.
    ''' </summary>
    Sub WithFeedAnswer(ByVal answer As String, ByVal action As Action)
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add("http://*:8733/")
        listener.Start()
        Dim server As New Thread(Sub()
                                     Try
                                         Do
                                             Dim context = listener.GetContext()
                                             Dim bytes = Text.Encoding.UTF8.GetBytes(answer)
                                             context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                                             context.Response.Close()
                                         Loop
                                     Catch ex As Exception
                                     End Try
                                 End Sub) With {.IsBackground = True}
        server.Start()
        Try
            WithFeedAt(8733, action)
        Finally
            listener.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Answers the next modal window that matches: a timer finds it while its loop runs, and the
    ''' answer acts on it. The returned flag tells whether it was found.
    ''' </summary>
    Function WhenOpen(ByVal matches As Func(Of Form, Boolean), ByVal answer As Action(Of Form)) As StrongBox(Of Boolean)
        Dim found As New StrongBox(Of Boolean)(False)
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       If open.Visible AndAlso matches(open) Then
                                           timer.Stop()
                                           found.Value = True
                                           answer(open)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Return found
    End Function

    ''' <summary>
    ''' Clicks a control as the mouse does; Mono raises a check box's CheckStateChanged for a
    ''' click, not for Checked set by code.
    ''' </summary>
    Sub ClickOn(ByVal target As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Types into a message or input box and presses one of its buttons.
    ''' </summary>
    Function AnswerBox(ByVal button As String, Optional ByVal typed As String = Nothing) As StrongBox(Of Boolean)
        Return WhenOpen(Function(f) FindButton(f, button) IsNot Nothing AndAlso Not TypeOf f Is frmMain,
                        Sub(f)
                            For Each box In f.Controls.OfType(Of TextBox)()
                                If typed IsNot Nothing Then box.Text = typed
                            Next
                            FindButton(f, button).PerformClick()
                        End Sub)
    End Function

    Private Function FindButton(ByVal parent As Control, ByVal text As String) As Button
        For Each child As Control In parent.Controls
            If TypeOf child Is Button AndAlso child.Text.Replace("&", "") = text Then Return CType(child, Button)
            Dim inner As Button = FindButton(child, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

End Module
