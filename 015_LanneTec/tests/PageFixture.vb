Imports System.IO
Imports System.Reflection
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon.Context

''' <summary>A page with two lines placed by the host example, in a temporary project folder.</summary>
Public MustInherit Class PageFixture
    Implements IDisposable

    ''' <summary>
    ''' Each fixture gets its own folder: the Guid in "N" format has no dashes, and the trailing
    ''' separator lets file names such as "index.pag" be appended directly.
    ''' </summary>
    Protected ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "lannetec-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Protected ReadOnly m_kernel As CLMKernel
    Protected ReadOnly m_line1 As CLMObject
    Protected ReadOnly m_line2 As CLMObject

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this setup runs before every test and Dispose
    ''' runs after it.
    ''' </summary>
    Protected Sub New()
        Directory.CreateDirectory(m_dir)
        ' CoreCtx and AppCtx are shared by the whole process; IsMobile is reset here because
        ' several tests set it to True.
        CoreCtx.IsMobile = False
        m_kernel = New CLMKernel With {.ScnPath = m_dir, .PageFilename = m_dir & "index.pag", .WebPath = m_dir & "web" & Path.DirectorySeparatorChar}
        AppCtx.Kernel = m_kernel
        AppCtx.BidonKernel = New CLMKernel()
        CLMKernel.ObjectFactory = AddressOf Host.PageObjects.Create
        ' Two inserts of the same DLL give the objects the tests call LMLINE1 and LMLINE2.
        m_line1 = Host.Program.Insert(m_kernel, "LMLINE.DLL")
        m_line2 = Host.Program.Insert(m_kernel, "LMLINE.DLL")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_dir, True)
    End Sub

    ''' <summary>Runs a control's private event handler, as the control's event would.</summary>
    Protected Shared Sub Raise(ByVal owner As Object, ByVal handler As String, ByVal e As Object)
        ' The handler receives a Nothing sender; if no private instance method has that name,
        ' GetMethod returns Nothing and the call throws.
        owner.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(owner, {Nothing, e})
    End Sub

    Protected Shared Function Find(Of T As Control)(ByVal owner As Control, ByVal name As String) As T
        ' The search covers nested controls and takes the first match; no match throws
        ' IndexOutOfRangeException, and a control of the wrong type throws InvalidCastException.
        Return CType(owner.Controls.Find(name, True)(0), T)
    End Function
End Class
