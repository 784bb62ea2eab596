Imports System.ComponentModel
''' <summary>
''' The fixed drop-down lists of ClassBasePropertiesObject's clear, child alignment and docking
''' properties, like FloatingChoice: the localised names that the property's setter matches.
''' </summary>
Public MustInherit Class ResListChoice
    Inherits StringConverter

    ''' <summary>
    ''' Each subclass returns one of the object's localised arrays, and GetStandardValues turns that
    ''' array into the drop-down list, so the entries are the same names the property's setter
    ''' matches.
    ''' </summary>
    Protected MustOverride Function Values(ByVal BCProp As ClassBasePropertiesObject) As String()

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Exclusive lists make the grid offer only the drop-down, so no value outside the array can be
    ''' typed in.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Dim instance As Object = context.Instance
        ' With several objects selected, the grid passes them as an array, and the first object's
        ' list is used for all of them.
        If TypeOf instance Is Array Then instance = CType(instance, Array)(0)
        ' The instance must be a ClassBasePropertiesObject; an object of any other type makes
        ' CType throw.
        Return New StandardValuesCollection(Values(CType(instance, ClassBasePropertiesObject)))
    End Function
End Class

Public Class ClearChoice
    Inherits ResListChoice
    Protected Overrides Function Values(ByVal BCProp As ClassBasePropertiesObject) As String()
        Return BCProp.m_ResClear
    End Function
End Class

Public Class AlignChoice
    Inherits ResListChoice
    Protected Overrides Function Values(ByVal BCProp As ClassBasePropertiesObject) As String()
        Return BCProp.m_ResAlign
    End Function
End Class

Public Class DockInParentChoice
    Inherits ResListChoice
    Protected Overrides Function Values(ByVal BCProp As ClassBasePropertiesObject) As String()
        Return BCProp.m_ResDockInParent
    End Function
End Class
