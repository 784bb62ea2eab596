' Builds one palette entry per mask color the kernel reports and presents the whole set to a
' PropertyGrid as a single object whose properties are those entries. The constructor asks the
' kernel for the color count and creates each entry with its index, the grid and this collection.
' Every ICustomTypeDescriptor member except the two GetProperties overloads hands off to the
' standard TypeDescriptor. GetProperties makes one descriptor per list index, so each color shows
' as its own row. ColorChanged fires only when a caller invokes RaiseColorChange.
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class CPalette
    Inherits CollectionBase
    Implements ICustomTypeDescriptor

    Public Event ColorChanged()

    Public Sub RaiseColorChange()
        RaiseEvent ColorChanged()
    End Sub

    Shadows m_ResMan As New System.Resources.ResourceManager(GetType(CPaletteColor))
    Public m_kernel As LMHypKernelWrp11.CLMKernel
    Public m_propertygrid As System.Windows.Forms.PropertyGrid

    Public Sub New(ByVal kernel As LMHypKernelWrp11.CLMKernel, ByVal propGrid As PropertyGrid)
        m_kernel = kernel
        m_propertygrid = propGrid

        Dim i As Integer
        ' Entries are numbered from 0 to match the kernel's mask color indices; a count of zero
        ' leaves the collection empty.
        For i = 0 To m_kernel.GetNMaskColor() - 1
            Dim em As CPaletteColor
            em = New CPaletteColor(kernel, m_propertygrid, i, m_propertygrid, True, Me)
            Me.Add(em)
        Next i

    End Sub

    Public Sub Add(ByVal emp As CPaletteColor)

        List.Add(emp)
    End Sub
    Public Sub Remove(ByVal emp As CPaletteColor)

        List.Remove(emp)
    End Sub

    ''' <summary>
    ''' Default property, so palette(i) reads or replaces entry i; an index outside 0 to Count - 1
    ''' throws from the underlying list.
    ''' </summary>
    Default Public Property Items(ByVal index As Integer) As CPaletteColor
        Get
            Return CType(List(index), CPaletteColor)
        End Get
        Set(ByVal Value As CPaletteColor)
            List(index) = Value
        End Set
    End Property

    Function GetClassName() As String Implements _
       System.ComponentModel.ICustomTypeDescriptor.GetClassName

        ' Passing True tells TypeDescriptor to skip this custom descriptor, which stops the call
        ' from coming straight back into this class.
        Return TypeDescriptor.GetClassName(Me, True)

    End Function

    Function GetAttributes() As _
       System.ComponentModel.AttributeCollection Implements _
       System.ComponentModel.ICustomTypeDescriptor.GetAttributes

        Return TypeDescriptor.GetAttributes(Me, True)

    End Function

    Function GetComponentName() As String Implements _
       System.ComponentModel.ICustomTypeDescriptor.GetComponentName

        Return TypeDescriptor.GetComponentName(Me, True)

    End Function

    Function GetConverter() As _
       System.ComponentModel.TypeConverter Implements _
       System.ComponentModel.ICustomTypeDescriptor.GetConverter

        Return TypeDescriptor.GetConverter(Me, True)

    End Function

    Function GetDefaultEvent() As _
       System.ComponentModel.EventDescriptor Implements _
       System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent

        Return TypeDescriptor.GetDefaultEvent(Me, True)

    End Function

    Function GetDefaultProperty() As _
       System.ComponentModel.PropertyDescriptor Implements _
       System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty

        Return TypeDescriptor.GetDefaultProperty(Me, True)

    End Function

    Function GetEditor( _
       ByVal editorBaseType As System.Type) As Object Implements _
       System.ComponentModel.ICustomTypeDescriptor.GetEditor

        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)

    End Function

    Function GetEvents(ByVal attributes() As _
       System.Attribute) As System.ComponentModel. _
       EventDescriptorCollection Implements _
       System.ComponentModel.ICustomTypeDescriptor.GetEvents

        Return TypeDescriptor.GetEvents(Me, attributes, True)

    End Function


    Function GetEvents() As System.ComponentModel. _
       EventDescriptorCollection Implements _
       System.ComponentModel.ICustomTypeDescriptor.GetEvents

        Return TypeDescriptor.GetEvents(Me, True)

    End Function

    Function GetPropertyOwner(ByVal pd As _
       System.ComponentModel.PropertyDescriptor) As Object _
       Implements System.ComponentModel. _
       ICustomTypeDescriptor.GetPropertyOwner

        ' Descriptors are resolved against the collection itself, so every property value is read
        ' through this object.
        Return Me

    End Function

    Function GetProperties(ByVal attributes() As _
       System.Attribute) As System.ComponentModel. _
       PropertyDescriptorCollection Implements _
       System.ComponentModel.ICustomTypeDescriptor. _
       GetProperties

        ' The attribute filter is ignored: filtered and unfiltered requests get the same per-index
        ' set.
        Return Me.GetProperties()

    End Function

    Function GetProperties() As _
       System.ComponentModel. _
       PropertyDescriptorCollection Implements _
       System.ComponentModel.ICustomTypeDescriptor. _
       GetProperties

        ' Passing Nothing creates an empty collection that can still be added to.
        Dim pdc = New PropertyDescriptorCollection(Nothing)
        For i = 0 To List.Count - 1
            ' Descriptors are rebuilt on each call, keyed by position, so the grid's rows follow
            ' any Add or Remove made since the last request.
            Dim thisPD = New CPalettePropertyDescriptor(Me, i)

            pdc.Add(thisPD)
        Next

        Return pdc
    End Function

End Class
