' Offers an exclusive drop-down for a property of a CMenuProps object. Unlike the other choice
' converters, the instance here is the menu properties object, and the list is taken from
' m_StyleChoice on its owning NETComClass through m_netclass.
Option Explicit On 

Imports System.ComponentModel
Public Class StyleChoice
    Inherits StringConverter

    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim menuprops As NETComClass.CMenuProps

        ' With several objects selected, the first one's owner supplies the list.
        If TypeOf (context.Instance) Is Array Then
            menuprops = CType(CType(context.Instance, Array).GetValue(0), NETComClass.CMenuProps)
        Else
            menuprops = CType(context.Instance, NETComClass.CMenuProps)
        End If

        Return New StandardValuesCollection(menuprops.m_netclass.m_StyleChoice)

    End Function
End Class
