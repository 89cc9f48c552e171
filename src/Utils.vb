Partial Public Class Utils
#Region "Member Variables"
  Private Shared _threadPool As Amib.Threading.SmartThreadPool
  Private Shared _logger As NSpring.Logging.Logger
  Private Shared _resourceManager As Resources.ResourceManager
  Private Shared _localeMap As Dictionary(Of String, Utils.Locale)
#End Region

#Region "DLL Imports"
  Private Declare Auto Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal procHandle As IntPtr, _
ByVal min As Int32, ByVal max As Int32) As Boolean

  <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="GetDC")> _
  Public Shared Function GetDC(ByVal hWnd As System.Runtime.InteropServices.HandleRef) As IntPtr
  End Function
  <System.Runtime.InteropServices.DllImport("gdi32.dll", EntryPoint:="GetDeviceCaps")> _
  Public Shared Function GetDeviceCaps(ByVal hDC As IntPtr, ByVal nIndex As Integer) As Integer
  End Function
  <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="ReleaseDC")> _
  Public Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
  End Function
#End Region

#Region "Shared Properties"
  Private Shared _WebRootPath As String = ""
  ''' <summary>
  ''' Computed once and cached: the stored root, or the program folder when none is stored, gets a
  ''' "Web" subfolder appended with exactly one separator, so "C:\App\" and "C:\App" both become
  ''' "C:\App\Web".
  ''' </summary>
  Public Shared ReadOnly Property WebRootPath()
    Get
      If _WebRootPath Is Nothing OrElse _WebRootPath = "" Then
        ' Before the installer has stored one, the root is the program's folder.
        _WebRootPath = GetPelbenorRegistry.CreateSubKey("Settings").GetValue("RootPath", My.Application.Info.DirectoryPath)
        If _WebRootPath.EndsWith("\") Then
          _WebRootPath = _WebRootPath & "Web"
        Else
          _WebRootPath = _WebRootPath & "\Web"
        End If
      End If
      Return _WebRootPath
    End Get
  End Property

  ''' <summary>
  ''' CreateSubKey opens the key under HKEY_CURRENT_USER, creating it if absent; the parent key is
  ''' closed here, but the returned key stays open and belongs to the caller.
  ''' </summary>
  Public Shared Function GetPelbenorRegistry() As Microsoft.Win32.RegistryKey
    Dim rSoftware As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software")
    Dim rKey As Microsoft.Win32.RegistryKey = rSoftware.CreateSubKey("WikitupClient")
    rSoftware.Close()
    Return rKey
  End Function
  Public Shared ReadOnly Property GetSettings() As Settings
    Get
      Return Settings.Instance()
    End Get
  End Property
#End Region

  ''' <summary>
  ''' Every message goes through the single shared logger, which the first call creates.
  ''' </summary>
  Public Shared Function Log(ByVal sMessage As String)
    _getLogger().Log(sMessage)
  End Function

  ''' <summary>
  ''' Double-checked locking builds the logger once, even when several threads log at the same
  ''' moment.
  ''' </summary>
  Private Shared Function _getLogger() As NSpring.Logging.Logger
    If _logger Is Nothing Then
      SyncLock GetType(Utils)
        ' Test again to avoid race condition
        If _logger Is Nothing Then
          Dim sTempDir As String = My.Computer.FileSystem.SpecialDirectories.Temp
          Dim sLogFile As String = sTempDir & "\Wikitup.log"
          Dim bFileDeleted As Boolean = False
          ' A stale log is deleted first. If deletion fails, the name switches to one ending in
          ' the current tick count and the loop retries; that new file normally does not exist
          ' yet, so the second pass ends the loop.
          If My.Computer.FileSystem.FileExists(sLogFile) Then
            While (bFileDeleted = False)
              Try
                If My.Computer.FileSystem.FileExists(sLogFile) Then
                  My.Computer.FileSystem.DeleteFile(sLogFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                End If
                bFileDeleted = True
              Catch ex As Exception
                sLogFile = sTempDir & "\Pelbenor" & DateAndTime.TimeOfDay.Ticks & ".log"
              End Try
            End While
          End If
          _logger = NSpring.Logging.Logger.CreateFileLogger(sLogFile, "{date} {time}  <{sn:uc}>  [{ln:uc,1w}]  {message}")
          ' Entries are held in a buffer of up to 1000 and written at lowest thread priority, so
          ' logging does not slow the calling threads.
          _logger.IsBufferingEnabled = True
          _logger.BufferSize = 1000
          _logger.ThreadPriority = Threading.ThreadPriority.Lowest
          _logger.Open()
        End If
      End SyncLock
    End If
    Return _logger
  End Function

  Public Shared Sub SetLanguage(ByVal languageCode As String)
    ' Only the calling thread's UI culture changes, which decides the language the resource
    ' manager returns; other threads keep their own culture.
    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(languageCode)
  End Sub

  Public Shared ReadOnly Property GetResourceManager() As Resources.ResourceManager
    Get
      If _resourceManager Is Nothing Then
        ' Resources are read from the executing assembly under the base name
        ' "Pelbenor.ResourcesForm".
        _resourceManager = New Resources.ResourceManager("Pelbenor.ResourcesForm", Reflection.Assembly.GetExecutingAssembly())
      End If
      Return _resourceManager
    End Get
  End Property

  Public Shared ReadOnly Property LocaleMap() As Dictionary(Of String, Utils.Locale)
    Get
      If _localeMap Is Nothing Then
        ' Lock here on a class object, not private object, so
        ' we don't get a dead lock.
        SyncLock GetType(Utils)
          ' Test again to avoid race condition
          If _localeMap Is Nothing Then
            ' The fill happens inside the lock, so readers never see the map replaced midway.
            _InitializeLocaleMap()
          End If
        End SyncLock
      End If
      Return _localeMap
    End Get
  End Property

  Public Shared Function LocaleFromLanguageCode(ByVal code As String, Optional ByVal bLazy As Boolean = False) As Utils.Locale
    ' Keys are matched in lower case, so "EN" and "en" find the same entry.
    code = code.ToLower
    If LocaleMap.ContainsKey(code) Then
      Return LocaleMap(code)
    Else
      Log("Unknown locale: " & code)
      ' Lazy callers get Nothing for an unknown code. Other callers get a left-to-right
      ' placeholder that uses the lower-cased code for every name field, so "XX" yields a Locale
      ' named "xx".
      If bLazy Then
        Return Nothing
      Else
        Return New Utils.Locale(code, code, code, "unknown", Utils.Locale.EnumTextDirection.LTR)
      End If
    End If
  End Function

End Class
