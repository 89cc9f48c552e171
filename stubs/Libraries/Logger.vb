' Stand-in for NSpring.Logging's Logger: a file logger writing one formatted line a message.
Imports System.IO
Imports System.Threading

Namespace NSpring.Logging

    Public Class Logger
        Private ReadOnly _path As String
        Private ReadOnly _format As String
        Private ReadOnly _buffer As New List(Of String)
        Private _writer As Thread

        Public Property IsBufferingEnabled As Boolean
        Public Property BufferSize As Integer = 1
        Public Property ThreadPriority As ThreadPriority = ThreadPriority.Normal

        Private Sub New(ByVal path As String, ByVal format As String)
            _path = path
            _format = format
        End Sub

        Public Shared Function CreateFileLogger(ByVal path As String, ByVal format As String) As Logger
            Return New Logger(path, format)
        End Function

        Public Sub Open()
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(_path)))
            If IsBufferingEnabled Then
                _writer = New Thread(AddressOf _flushLoop) With {.IsBackground = True, .Priority = ThreadPriority}
                _writer.Start()
            End If
        End Sub

        ' {date}, {time} and {message} are filled; the level and source fields print as INFO and the program name.
        Public Sub Log(ByVal message As String)
            Dim now As DateTime = DateTime.Now
            Dim line As String = _format.Replace("{date}", now.ToString("yyyy-MM-dd")).Replace("{time}", now.ToString("HH:mm:ss.fff")) _
                .Replace("{sn:uc}", "PELBENOR").Replace("{ln:uc,1w}", "I").Replace("{message}", message)
            SyncLock _buffer
                _buffer.Add(line)
                If _buffer.Count < BufferSize AndAlso IsBufferingEnabled Then Return
            End SyncLock
            _flush()
        End Sub

        Private Sub _flushLoop()
            Do
                Thread.Sleep(500)
                _flush()
            Loop
        End Sub

        Private Sub _flush()
            SyncLock _buffer
                If _buffer.Count = 0 Then Return
                File.AppendAllLines(_path, _buffer)
                _buffer.Clear()
            End SyncLock
        End Sub
    End Class

End Namespace
