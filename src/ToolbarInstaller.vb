''' <summary>
''' Carries out, once, what the installer's stored choices ask for (Settings\Install*, "True"/"False"):
''' each flag that is on is acted on and then turned off; a flag that is off is left alone. Search
''' and home page are Internet Explorer's settings (under Mono, in Mono's registry, which no browser
''' reads); no toolbar ships with the program, so the toolbar flags are only logged.
''' </summary>
Public Class ToolbarInstaller
    Public Shared Sub InstallToolbarsIfNeeded()
        Dim key As Microsoft.Win32.RegistryKey = Utils.GetPelbenorRegistry().CreateSubKey("Settings")
        For Each sFlag As String In New String() {"InstallToolbarIE", "InstallToolbarFF", "InstallSearch", "InstallHomePage"}
            If Not CBool(key.GetValue(sFlag, False)) Then Continue For
            Select Case sFlag
                Case "InstallSearch"
                    Dim scope As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Internet Explorer\SearchScopes\Pelbenor")
                    scope.SetValue("DisplayName", "Pelbenor")
                    scope.SetValue("URL", "pelbenor://{searchTerms}/")
                    scope.Flush()
                Case "InstallHomePage"
                    Dim ie As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Internet Explorer\Main")
                    ie.SetValue("Start Page", Settings.Instance.BaseWebURL)
                    ie.Flush()
                Case Else
                    Utils.Log(sFlag & ": no toolbar is available for this browser; skipped")
            End Select
            key.SetValue(sFlag, False)
            ' Mono's registry is written on Flush or at a normal exit only.
            key.Flush()
        Next
    End Sub
End Class
