''' <summary>
''' The body that ApiClient.SendCrashReport posts to crash-reports/new.
''' </summary>
Public Class NewCrashReportRequest
End Class
