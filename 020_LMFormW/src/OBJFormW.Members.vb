' The members OBJFormW uses that its base does not hold.
Partial Public Class OBJFormW

    Private m_kernelmanage As KernManage.CKernelManage
    Public m_netcomclass As FormPropertyClass

End Class
