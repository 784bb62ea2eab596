' Builds the branch tab editor: an LMTabjQBranch when the core context reports a mobile target,
' and an LMTabWCBranch otherwise.
Imports LMWebCreatorCommon

<System.CLSCompliant(False)> Public Class LMFactoryTabBranch
    Public Sub New()
    End Sub

    Public Function CreateLMTabBranch() As LMTabBranch
        If (Context.CoreCtx.IsMobile) Then
            Return New LMTabjQBranch
        Else
            Return New LMTabWCBranch
        End If
    End Function
End Class
