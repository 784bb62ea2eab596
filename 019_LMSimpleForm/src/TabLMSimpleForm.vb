' Designer-generated part of a Windows Forms user control that exposes public fields for a wrapper
' object, kernel and branch, plus two language strings.
Imports System.Resources
Imports LanneTec
Imports LMHypKernelWrp11
Imports System.Math
Imports System.IO
Imports System.Web
Imports LMDynObjLibRes11
Imports LMWebCreatorCommon

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TabLMSimpleForm
    Inherits System.Windows.Forms.UserControl

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public m_objwrp As CLMObject
    Public m_kernel As CLMKernel
    Public m_branch As CLMBranch

    ''' <summary>
    ''' Both strings stay Nothing until something assigns them.
    ''' </summary>
    Public lang As String
    Public slang As String

End Class
