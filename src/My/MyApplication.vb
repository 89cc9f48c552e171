Namespace My

Partial Friend Class MyApplication

	Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
		Utils.Log("In MyApplication_shutdown. Killing")
	End Sub

	Private Sub MyApplication_Startup(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
	End Sub

	''' <summary>
	''' Runs in the running copy when another launch starts. Only that launch's first argument is
	''' used, and without one the existing window is activated.
	''' </summary>
	Private Sub MyApplication_StartupNextInstance(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
		If e.CommandLine.Count > 0 Then
			StartFromCL(e.CommandLine(0))
		Else
			RetrievalManager.Instance.ActivatePelbenorWindow()
		End If
	End Sub

	Private Sub StartFromCL(ByVal cl As String)
		If cl.ToLower.StartsWith("pelbenorcmd://") Then
			Utils.HandlePelbenorCmdProtocol(cl)
		Else
			Utils.HandlePelbenorProtocol(cl)
		End If
	End Sub

	Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
		Utils.LogException(Me.GetType(), System.Reflection.MethodBase.GetCurrentMethod, e.Exception, True)
	End Sub

End Class

End Namespace
