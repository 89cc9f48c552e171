' Stand-in for Amib.Threading's SmartThreadPool: hands the work on to .NET's own thread pool.
Imports System.Threading

Namespace Amib.Threading

    Public Delegate Function WorkItemCallback(ByVal state As Object) As Object

    Public Enum WorkItemPriority
        Lowest
        BelowNormal
        Normal
        AboveNormal
        Highest
    End Enum

    Public Class SmartThreadPool
        Private _inUse As Integer
        Private _waiting As Integer
        Private _shutdown As Boolean

        ''' <summary>
        ''' Only minWorkerThreads is used, raising .NET's pool minimum; idleTimeout and
        ''' maxWorkerThreads are ignored, though SmartThreadPool enforces both.
        ''' </summary>
        Public Sub New(ByVal idleTimeout As Integer, ByVal maxWorkerThreads As Integer, ByVal minWorkerThreads As Integer)
            Dim workers, ports As Integer
            System.Threading.ThreadPool.GetMinThreads(workers, ports)
            System.Threading.ThreadPool.SetMinThreads(Math.Max(workers, minWorkerThreads), ports)
        End Sub

        ''' <summary>
        ''' Equals InUseThreads here; SmartThreadPool also counts its idle threads.
        ''' </summary>
        Public ReadOnly Property ActiveThreads() As Integer
            Get
                Return _inUse
            End Get
        End Property

        Public ReadOnly Property InUseThreads() As Integer
            Get
                Return _inUse
            End Get
        End Property

        Public ReadOnly Property WaitingCallbacks() As Integer
            Get
                Return _waiting
            End Get
        End Property

        ''' <summary>
        ''' Priority is ignored here.
        ''' </summary>
        Public Sub QueueWorkItem(ByVal callback As WorkItemCallback, ByVal state As Object, ByVal priority As WorkItemPriority)
            If _shutdown Then Return
            Interlocked.Increment(_waiting)
            System.Threading.ThreadPool.QueueUserWorkItem(
                Sub(s)
                    Interlocked.Decrement(_waiting)
                    Interlocked.Increment(_inUse)
                    Try
                        callback(s)
                    Catch ex As Exception
                        ' As in the pool it replaces, a work item's exception stays with the item.
                    Finally
                        Interlocked.Decrement(_inUse)
                    End Try
                End Sub, state)
        End Sub

        Public Sub Shutdown()
            _shutdown = True
        End Sub
    End Class

End Namespace
