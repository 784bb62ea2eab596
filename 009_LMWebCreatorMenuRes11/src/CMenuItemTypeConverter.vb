' Drop-down converter for choosing a menu by name. The list holds a localized "none" entry
' followed by every menu name the kernel reports, and because the values are exclusive only those
' entries can be picked.
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel
Imports LanneTec

Public Class CMenuItemTypeConverter
    Inherits StringConverter

    Dim netclassmenuitem As NETComClassMenuItem
    Dim i As Integer
    Dim n As Integer
    Dim items As Object()

    Public Sub New()
        ReDim items(0)
        items(0) = globalizationres.GetString("hyp.None")

    End Sub


    ''' <summary>
    ''' ReDim takes an upper bound, so the array gets GetMenuNo()+1 slots; with 3 menus, items holds
    ''' "none" at 0 and the names of menus 1 to 3 at 1..3, and with 0 menus only "none".
    ''' </summary>
    Public Sub New(_netclassmenuitem As NETComClassMenuItem)
        netclassmenuitem = _netclassmenuitem
        ReDim items(netclassmenuitem.m_kernel.GetMenuNo())

        i = 0
        n = netclassmenuitem.m_kernel.GetMenuNo()
        items(0) = globalizationres.GetString("hyp.None")
        i = 1
        While (i <= n)

            items(i) = netclassmenuitem.m_kernel.GetMenuName(i)
            i += 1
        End While

    End Sub

    Public Overloads Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        ' Display a ComboBox that shows only the values from GetStandardValues()... 
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection

        ' Just use the items to create the StandardValuesCollection, we could add 
        ' validation that this value is acceptable. 
        Return New StandardValuesCollection(items)
    End Function

End Class
