Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Keeps the page view's MakeFit at "1" while the program runs; frmMain_Load puts the old
        ''' value back.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            ieMakeFit = GetSettingAny("HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\Main", "MakeFit")
            If ieMakeFit <> "1" Then SaveSettingAny("HKEY_CURRENT_USER\Software\Microsoft\Internet Explorer\Main", "MakeFit", "1")
            Me.MainForm = Global.WeatherWatcher.frmMain
        End Sub

    End Class

End Namespace
