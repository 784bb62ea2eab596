' Builds the two starting menu configurations. The sample has three top-level entries, and the
' first two of them have two children each. The blank one does not keep instance sizes in step.
' Every sample entry gets its own new branch, bound to the caller's kernel and marked as forced
' root.
Imports LMHypKernelWrp11

Public Module MenuConfigurationFactory
    Public Function CreateDefaultConfiguration(ByRef kernel As CLMKernel) As Model.MenuConfiguration
        Dim c As New Model.MenuConfiguration
        c.FixMissingValues()

        Dim empty As New Model.MenuElement
        c.Elements.Add(New Model.MenuElement("Element 1", GetDefaultBranch(kernel)))
        c.Elements.Add(New Model.MenuElement("Element 2", GetDefaultBranch(kernel)))
        c.Elements.Add(New Model.MenuElement("Element 3", GetDefaultBranch(kernel)))

        c.Elements(0).Children.Add(New Model.MenuElement("Element 1-1 ", GetDefaultBranch(kernel)))
        c.Elements(0).Children.Add(New Model.MenuElement("Element 1-2", GetDefaultBranch(kernel)))

        c.Elements(1).Children.Add(New Model.MenuElement("Element 2-1 ", GetDefaultBranch(kernel)))
        c.Elements(1).Children.Add(New Model.MenuElement("Element 2-2", GetDefaultBranch(kernel)))

        Return c
    End Function
    ''' <summary>
    ''' Returns a fresh branch on each call, so no two entries share one.
    ''' </summary>
    Private Function GetDefaultBranch(ByRef kernel As CLMKernel) As CLMBranch
        Dim o As New CLMBranch
        o.SetKernel(kernel)
        o.SetForceRoot(True)
        Return o
    End Function
    Public Function CreateEmptyConfiguration() As Model.MenuConfiguration
        Dim c As New Model.MenuConfiguration
        c.FixMissingValues()
        c.KeepSameSizeInAllInstances = False
        Return c
    End Function
End Module
