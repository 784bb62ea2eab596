' Keeps a string property as plain text: with no standard values, the grid offers no drop-down, so
' the exclusive flag has no list to apply to.
Option Strict On
Option Explicit On 

Imports System.ComponentModel

Public class ItemsNoEditableConverter
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
