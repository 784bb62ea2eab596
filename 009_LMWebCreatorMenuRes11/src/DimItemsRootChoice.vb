' Turns a string property into a drop-down list whose entries come from the
' m_DimensionItemsRootChoice field of the edited NETComClass. Because the values are exclusive,
' the grid offers only these entries instead of accepting free text.
Option Explicit On 

Imports System.ComponentModel

Public Class DimItemsRootChoice
    Inherits StringConverter
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim netclass As NETComClass
        ' When several objects are selected, only the first one's list is offered.
        If TypeOf (context.Instance) Is Array Then
            netclass = CType(CType(context.Instance, Array).GetValue(0), NETComClass)
        Else
            netclass = CType(context.Instance, NETComClass)
        End If
        Return New StandardValuesCollection(netclass.m_DimensionItemsRootChoice)
    End Function
End Class
