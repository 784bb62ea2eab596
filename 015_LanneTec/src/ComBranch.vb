' Exposes a COM entry point that opens the branch management dialog for a branch object passed in
' by a COM client. Execute gets the kernel from that branch, hands both the kernel and the branch
' to the dialog's tab control, and reports whether the user confirmed.
Option Explicit On

<ComClass(ComBranch.ClassId, ComBranch.InterfaceId, ComBranch.EventsId)>
Public Class ComBranch

    ''' <summary>
    ''' These GUIDs fix the COM identity of the class, its interface and its events; changing them
    ''' breaks clients registered against the current values.
    ''' </summary>
    Public Const ClassId As String = "83FBD53A-CBA9-4318-8A70-C3AFDDB1E35C"
    Public Const InterfaceId As String = "AC8CE144-78A8-4161-BB68-EF88333685F2"
    Public Const EventsId As String = "54C70E9E-90C0-4F04-BAC7-A14D789075DF"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Function Execute(ByRef branchparam As Object, lang As String) As Boolean
        Dim objBranch As LMHypKernelWrp11.CLMBranch
        ' The untyped argument is converted to the branch wrapper type here, so a COM caller must
        ' pass a branch object or the conversion fails.
        objBranch = branchparam
        Execute = False

        Dim objKern As LMHypKernelWrp11.CLMKernel
        objBranch.GetKernel(objKern)

        'Ouverture Fenetre Gestion des branchements
        Dim frmBranch As New FormBranch(lang, objKern)

        ' The tab control gets the kernel and the branch before ShowDialog, so it is ready when
        ' the form appears.
        frmBranch.LmTabBranch1.SetKernel(objKern)
        frmBranch.LmTabBranch1.SetBranch(objBranch)
        Execute = False
        ' The result is True only for OK; closing the dialog any other way returns False.
        If (frmBranch.ShowDialog) = Windows.Forms.DialogResult.OK Then
            Execute = True
        End If

        frmBranch.Dispose()
        frmBranch = Nothing
    End Function

End Class
