' Wraps the Windows registry. SaveSetting and GetSetting work under a fixed application key
' beneath HKEY_CURRENT_USER\Software, with Location as the subkey. The Any variants take a full
' key path. Reads fall back to an empty string when the value is missing, which callers treat as
' unset.
Option Strict On
Option Explicit On
Module modRegistry

    Public Sub SaveSetting(ByVal Location As String, ByVal KeyName As String, ByVal KeyValue As String)
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\Weather Watcher\" & Location, KeyName, KeyValue)
    End Sub

    Public Function GetSetting(ByVal Location As String, ByVal KeyName As String) As String
        Return CStr(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\Weather Watcher\" & Location, KeyName, ""))
    End Function

    Public Function GetSettingAny(ByVal Location As String, ByVal KeyName As String) As String
        Return CStr(Microsoft.Win32.Registry.GetValue(Location, KeyName, ""))
    End Function

    Public Sub SaveSettingAny(ByVal Location As String, ByVal KeyName As String, ByVal KeyValue As String)
        Microsoft.Win32.Registry.SetValue(Location, KeyName, KeyValue)
    End Sub

End Module
