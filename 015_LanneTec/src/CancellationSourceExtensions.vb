' Turns a cancellation token into a task that ends cancelled once the token fires and otherwise
' never completes.
Imports System.Threading
Imports System.Threading.Tasks

Public Module CancellationSourceExtensions
    Function AsTask(cancellationToken As CancellationToken) As Task
        Dim tcs = New TaskCompletionSource(Of Object)()
        cancellationToken.Register(Sub() tcs.TrySetCanceled())
        Return tcs.Task
    End Function
End Module
