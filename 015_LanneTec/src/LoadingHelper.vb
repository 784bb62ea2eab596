' Serializes loading work through a single-slot semaphore. StartLoading waits for the slot and
' returns a disposable that releases it, and IsLoading reports whether the slot is held.
Imports System.Threading
Imports System.Threading.Tasks

Public Module LoadingHelper
    Private _lock As New SemaphoreSlim(1)

    Public ReadOnly Property IsLoading As Boolean
        Get
            Return _lock.CurrentCount = 0
        End Get
    End Property

    Private Class LoadingInstance
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
            _lock.Release()
        End Sub
    End Class


    Async Function StartLoading() As Task(Of IDisposable)
        Await _lock.WaitAsync()
        Return New LoadingInstance
    End Function
End Module
