Public Class ToolbarInstaller
    Public Shared Sub InstallToolbarsIfNeeded()
    End Sub
End Class
