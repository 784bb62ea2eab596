' Members the part's files read and no file holds: written from their callers.
Imports System.ComponentModel
Imports LanneTec
Imports LMScriptParserPrj11

Partial Public Class NETComClass

    ''' <summary>
    ''' Reads the roll-over objects of the items' handlers in the page script (CItemsEditor).
    ''' </summary>
    Public m_scriptparser As CLMScriptParser10 = New CLMScriptParser10Class()

    Partial Public Class CMenuProps

        ''' <summary>
        ''' Wraps each reflected property so the menu's frame and sizing rules decide which rows
        ''' are read-only.
        ''' </summary>
        Private Sub AddProp(ByVal globalizedProps As PropertyDescriptorCollection, ByVal baseprops As PropertyDescriptorCollection)
            For Each pd As PropertyDescriptor In baseprops
                globalizedProps.Add(New MenuPropPropertyDescriptor(pd, m_menu))
            Next
        End Sub
    End Class
End Class

Partial Public Class NETComClassMenuItem

    ''' <summary>
    ''' The item's link, on the item's branch (Init); the Link row and its editor read it.
    ''' </summary>
    Public m_link As CLink

    Partial Public Class CMenuProps

        ''' <summary>
        ''' The normal look shows every row, each with its localized name.
        ''' </summary>
        Private Sub AddProp(ByVal globalizedProps As PropertyDescriptorCollection, ByVal baseprops As PropertyDescriptorCollection)
            For Each pd As PropertyDescriptor In baseprops
                globalizedProps.Add(New GlobalizedPropertyDescriptor(pd))
            Next
        End Sub
    End Class
End Class

''' <summary>
''' The part's strings, where the link list reads its "None" entry.
''' </summary>
Friend Module GlobalizationResources
    Friend ReadOnly globalizationres As New Resources.ResourceManager("LMWebCreatorMenuRes11.strings", GetType(GlobalizationResources).Assembly)
End Module
