Imports System.ComponentModel
''' <summary>
''' Base of the objects shown in a property grid with localised names and categories: the grid
''' asks it for its properties, and each one comes wrapped in a GlobalizedPropertyDescriptor,
''' built once and kept in globalizedProps. A derived class filters or wraps them its own way by
''' overriding DerivedClassGetProperties and DerivedClassGetPropertiesParam.
''' </summary>
Public Class GlobalizedObject
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Nothing until the first GetProperties call, after which both overloads return this same
    ''' collection.
    ''' </summary>
    Protected globalizedProps As PropertyDescriptorCollection

    ''' <summary>
    ''' The attributes count only on the call that builds the cache. A later call with other
    ''' attributes gets the collection built earlier, and that collection may have come from the
    ''' overload without a filter.
    ''' </summary>
    Public Overridable Function DerivedClassGetPropertiesParam(ByVal attributes() As Attribute) As PropertyDescriptorCollection
        If globalizedProps Is Nothing Then
            ' The True argument tells TypeDescriptor to ignore this class's ICustomTypeDescriptor
            ' and read its reflected properties. Without it, the call would come back into
            ' GetProperties and recurse without end.
            globalizedProps = Wrap(TypeDescriptor.GetProperties(Me, attributes, True))
        End If
        Return globalizedProps
    End Function

    Public Overridable Function DerivedClassGetProperties() As PropertyDescriptorCollection
        If globalizedProps Is Nothing Then
            globalizedProps = Wrap(TypeDescriptor.GetProperties(Me, True))
        End If
        Return globalizedProps
    End Function

    ''' <summary>
    ''' Keeps the order of baseProps and wraps every descriptor, so an empty input gives an empty
    ''' collection. The Nothing argument creates an empty collection that still accepts Add.
    ''' </summary>
    Private Shared Function Wrap(ByVal baseProps As PropertyDescriptorCollection) As PropertyDescriptorCollection
        Dim props As New PropertyDescriptorCollection(Nothing)
        For Each prop As PropertyDescriptor In baseProps
            props.Add(New GlobalizedPropertyDescriptor(prop))
        Next
        Return props
    End Function

    ''' <summary>
    ''' The grid calls these interface members. The work is in the overridable methods, so a derived
    ''' class changes the list without reimplementing the interface.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return DerivedClassGetPropertiesParam(attributes)
    End Function

    Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return DerivedClassGetProperties()
    End Function

    ''' <summary>
    ''' The grid shows this text for the object: the full type name from Object.ToString.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return MyBase.ToString()
    End Function

    ''' <summary>
    ''' This member and the ones below pass True, so TypeDescriptor reflects on the class instead of
    ''' calling back into this descriptor.
    ''' </summary>
    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    ''' <summary>
    ''' Returning Me makes this object the target of every descriptor's reads and writes, including
    ''' the wrapped ones.
    ''' </summary>
    Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
End Class
