' Gives a string property a fixed drop-down list in a property grid. The values are marked
' exclusive, so only listed ones are accepted, and they come from the m_ResFloating array of the
' object being edited.
Imports System.ComponentModel
Public Class FloatingChoice
    Inherits StringConverter
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim BCProp As ClassBasePropertiesObject
        ' With several objects selected, the instance is an array, and the first object's choices
        ' are shown for all of them.
        If TypeOf context.Instance Is Array Then
            BCProp = CType(CType(context.Instance, Array)(0), ClassBasePropertiesObject)
        Else
            BCProp = CType(context.Instance, ClassBasePropertiesObject)
        End If
        ' When IsMobile is set, only entries 1 and 2 are offered, leaving out entry 0.
        If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
            Return New StandardValuesCollection(New String() {BCProp.m_ResFloating(1), BCProp.m_ResFloating(2)})
        Else
            Return New StandardValuesCollection(BCProp.m_ResFloating)
        End If
    End Function
End Class
