' A base user control for editing a CLMBranch. SetBranch stores the branch and immediately calls
' FillControls, which is overridable and empty here, so subclasses fill their controls from
' m_branch. SetKernel is separate and should be called before SetBranch if FillControls uses
' m_kernel.
Imports LMHypKernelWrp11

<System.CLSCompliant(False)> Public Class LMTabBranch
    Inherits System.Windows.Forms.UserControl

    Public Enum TARGETS
        SELF = 0
        PARENT = 1
        TOP = 2
        BLANK = 3
        NAMED = 4
        IFRAME = 5
    End Enum

    Protected m_branch As CLMBranch
    Protected m_kernel As CLMKernel

    Public Sub SetBranch(ByVal newBranch As CLMBranch)
        m_branch = newBranch

        FillControls()
    End Sub

    Public Sub SetKernel(ByVal newKernel As CLMKernel)
        m_kernel = newKernel
    End Sub

    Public Overridable Sub FillControls()
    End Sub
End Class
