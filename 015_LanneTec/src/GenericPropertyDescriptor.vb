' Supports property-grid editing by wrapping existing property descriptors and supplying
' attributes, converters and a paint editor around them. GlobalizedPropertyDescriptor forwards
' value access to the descriptor it wraps. It replaces the display name with text looked up in
' .NET resources, using keys and tables taken from GlobalizedPropertyAttribute,
' GlobalizedObjectAttribute or the component type's full name.
' GlobalizedBaseObjectPropertyDescriptor adds read-only rules that depend on the live CLMObject's
' layout flags and on how many items its kernel has selected. The converters and the border editor
' read parallel arrays held by the first ClassBasePropertiesObject being edited and turn them into
' dropdown lists or thumbnails.
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports System.ComponentModel
Imports LMWebCreatorCommon.Context
Imports LanneTec.ClassBasePropertiesObject
Imports LMHypKernelWrp11

''' <summary>
''' Forwards every member to the wrapped descriptor except Attributes and DisplayName, which add
''' resource-table handling on top of the wrapped data.
''' </summary>
Public Class GlobalizedPropertyDescriptor
    Inherits PropertyDescriptor

    ' basePropertyDesriptor est l'interface appelante
    Public basePropertyDescriptor As PropertyDescriptor

    ''' <summary>
    ''' Caches the resolved display name, so the resource lookup runs only on the first DisplayName
    ''' call; an empty string means it has not been resolved yet.
    ''' </summary>
    Dim localizedName As String = ""
    Dim localizedDescription As String = "a"

    Sub New(ByRef basePropertyDescriptor As System.ComponentModel.PropertyDescriptor)
        'CALL the Constructeur MyBase qui prends une valeur si jamais on a
        'a passé des valeur par défaut dans le constructeur
        MyBase.New(basePropertyDescriptor)
        ' The reference is kept because every override below delegates to this descriptor rather
        ' than to the copy built by the base constructor.
        Me.basePropertyDescriptor = basePropertyDescriptor
    End Sub

    Public Overrides ReadOnly Property Attributes() As System.ComponentModel.AttributeCollection
        Get
            ' Before returning the wrapped collection, each GlobalizedCategoryAttribute in it gets
            ' its TableName set to the component type's "Namespace.Name", for example "Foo.Box"
            ' for type Box in namespace Foo. TypeOf also matches subclasses of that attribute.
            Dim coll As AttributeCollection = basePropertyDescriptor.Attributes
            For Each i As Attribute In coll
                If TypeOf i Is GlobalizedCategoryAttribute Then
                    CType(i, GlobalizedCategoryAttribute).TableName = basePropertyDescriptor.ComponentType.Namespace + "." + basePropertyDescriptor.ComponentType.Name
                End If
            Next i

            Return coll
        End Get
    End Property


    Public Overrides Function CanResetValue(ByVal component As System.Object) As Boolean
        Return basePropertyDescriptor.CanResetValue(component)
    End Function


    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return basePropertyDescriptor.ComponentType
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            ' REcuperation du LMMessage a afficher dans la TS

            If (localizedName <> "") Then
                Return (localizedName)
            End If

            Dim resourceName As String = ""
            Dim resourceTable As String = ""
            ' Matching uses the exact type, so a subclass of GlobalizedPropertyAttribute is
            ' ignored here; if several qualify, the last one found supplies both key and table.
            For Each attr As Attribute In basePropertyDescriptor.Attributes
                If (attr.GetType.Equals(GetType(GlobalizedPropertyAttribute))) Then
                    Dim attrLM As GlobalizedPropertyAttribute = CType(attr, GlobalizedPropertyAttribute)
                    resourceName = attrLM.Name
                    resourceTable = attrLM.Table
                End If
            Next

            ' The table is chosen in order: the property's own attribute, then the first
            ' GlobalizedObjectAttribute declared directly on the component class (inherited ones
            ' are skipped because of False), then the type's full name.
            If (resourceTable.Length() = 0) Then
                ' Dans le cas de la comboBox Alignement (on ne veut pas de la TS globale)
                Dim attrs As GlobalizedObjectAttribute() = CType(basePropertyDescriptor.ComponentType.GetCustomAttributes(GetType(GlobalizedObjectAttribute), False), GlobalizedObjectAttribute())
                If (attrs.Length > 0) Then
                    resourceTable = attrs(0).Table
                End If

            End If

            If (resourceTable.Length() = 0) Then
                ' Example: property Width on Foo.Box with no attributes gives table "Foo.Box" and,
                ' below, key "Width", the base display name.
                resourceTable = basePropertyDescriptor.ComponentType.Namespace + "." + basePropertyDescriptor.ComponentType.Name
            End If

            If (resourceName.Length() = 0) Then
                resourceName = basePropertyDescriptor.DisplayName
            End If

            ' The table string is the resource base name, looked up in the assembly that defines
            ' the component type, not the one holding this descriptor.
            Dim resourceMgr As Resources.ResourceManager = New Resources.ResourceManager(resourceTable, basePropertyDescriptor.ComponentType.Assembly)

            Dim localized As String

            ' GetString throws when no resource set exists for that base name; the empty Catch
            ' leaves localized as Nothing, so a missing table and a missing key both fall back to
            ' the base display name below.
            Try
                localized = resourceMgr.GetString(resourceName)
            Catch ex As Exception
            End Try

            If (localized Is Nothing) Then
                ' The fallback is cached too, so a missing resource is not retried on later calls.
                localizedName = basePropertyDescriptor.DisplayName
            Else
                localizedName = localized
            End If

            Return (localizedName)

        End Get

    End Property

    ''' <summary>
    ''' Value access, reset, serialization and the members nearby forward unchanged, so only naming
    ''' and read-only state differ from the wrapped property.
    ''' </summary>
    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return basePropertyDescriptor.GetValue(component)
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return (basePropertyDescriptor.IsReadOnly)
        End Get
    End Property


    Public Overrides ReadOnly Property Name() As String
        Get
            Return (basePropertyDescriptor.Name)
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return basePropertyDescriptor.PropertyType
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)
        basePropertyDescriptor.ResetValue(component)
    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return basePropertyDescriptor.ShouldSerializeValue(component)
    End Function

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        basePropertyDescriptor.SetValue(component, value)
    End Sub

End Class

''' <summary>
''' Adds layout-driven read-only rules for the properties of a CLMObject, which it checks through
''' its ILMObject interface.
''' </summary>
Public Class GlobalizedBaseObjectPropertyDescriptor
    Inherits GlobalizedPropertyDescriptor


    Dim m_kernel As CLMKernel
    Dim m_object As CLMObject

    Sub New(ByRef basePropertyDescriptor As System.ComponentModel.PropertyDescriptor, _object As CLMObject)
        MyBase.New(basePropertyDescriptor)
        m_object = _object
        ' When no object is passed, m_kernel stays Nothing, and the multi-selection check in
        ' IsReadOnly skips itself.
        If Not m_object Is Nothing Then m_object.GetKernel(m_kernel)
    End Sub

    ''' <summary>
    ''' The rules run in order, and the first one that matches returns True; only when none match
    ''' does the result come from the wrapped descriptor. Example: Width with IsMaximize off and
    ''' IsFullWidth on passes the first three checks and returns True at the full-width rule.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            ' Tailles initiales (Strechable ?) en position fixe
            Dim readonlyprop As Boolean = False
            ' A maximized object has a locked position and size.
            If basePropertyDescriptor.Name = "X" Or basePropertyDescriptor.Name = "Y" Or _
                basePropertyDescriptor.Name = "Width" Or basePropertyDescriptor.Name = "Height" Then
                If CType(m_object, ILMObject).IsMaximize Then
                    Return True
                End If
            End If

            If basePropertyDescriptor.Name = "X" Or basePropertyDescriptor.Name = "Y" Then
                ' A floating object cannot have its X or Y edited.
                If CType(m_object, ILMObject).floating Then
                    Return True
                End If
            End If

            If basePropertyDescriptor.Name = "Height" Then
                ' With automatic height on, Height is derived and locked.
                If CType(m_object, ILMObject).autoheight Then
                    Return True
                End If
            End If

            If basePropertyDescriptor.Name = "Margin" Or _
                basePropertyDescriptor.Name = "Margin_Right" Or _
                 basePropertyDescriptor.Name = "Margin_Left" Or _
                  basePropertyDescriptor.Name = "Margin_Bottom" Or _
                   basePropertyDescriptor.Name = "Margin_Top" Or _
                   basePropertyDescriptor.Name = "Clear" Then
                ' Margins and Clear can be edited only while floating is nonzero.
                If CType(m_object, ILMObject).floating = 0 Then
                    Return True
                End If
            End If

            If basePropertyDescriptor.Name = "Width" Or basePropertyDescriptor.Name = "X" Then
                ' Full width fixes both the horizontal position and the width.
                If CType(m_object, ILMObject).IsFullWidth Then
                    Return True
                End If
            End If


            ' In the mobile context, an object docked in its parent (DockInParent nonzero) also
            ' locks full width, its margins and Floating.
            If CoreCtx.IsMobile Then
                If basePropertyDescriptor.Name = "IsFullWidth" Or _
                    basePropertyDescriptor.Name = "Margin" Or _
                    basePropertyDescriptor.Name = "Margin_Right" Or _
                     basePropertyDescriptor.Name = "Margin_Left" Or _
                      basePropertyDescriptor.Name = "Margin_Bottom" Or _
                       basePropertyDescriptor.Name = "Margin_Top" Then
                    If Not (CType(m_object, ILMObject).DockInParent = 0) Then
                        Return True
                    End If
                End If

                If basePropertyDescriptor.Name = "Floating" Then
                    Dim ParentLMObject As CLMObject = m_object.GetParentObject
                    If Not (CType(m_object, ILMObject).DockInParent = 0) Then
                        Return True
                    End If
                End If
            End If

            ' With more than one item selected, Name, Event_Action and any descriptor whose own
            ' type is CColorEditor become read-only, and every other property keeps the wrapped
            ' descriptor's answer.
            If Not m_kernel Is Nothing AndAlso m_kernel.GetNSelect() > 1 Then
                If basePropertyDescriptor.Name = "Name" Then
                    Return True
                ElseIf basePropertyDescriptor.Name = "Event_Action" Then
                    Return True
                ElseIf basePropertyDescriptor.GetType Is GetType(CColorEditor) Then
                    Return True
                Else
                    Return MyBase.IsReadOnly
                End If

            Else
                Return MyBase.IsReadOnly
            End If


        End Get
    End Property


End Class


''' <summary>
''' Names the resource key, and optionally the table, that GlobalizedPropertyDescriptor uses for a
''' property's display name; Description is stored but DisplayName does not read it.
''' </summary>
<AttributeUsage(AttributeTargets.All)> _
Public Class GlobalizedPropertyAttribute
    Inherits Attribute

    Dim resourceName As String
    Dim resourceDescription As String
    Dim resourceTable As String


    ''' <summary>
    ''' This form leaves Description and Table as Nothing.
    ''' </summary>
    Public Sub New(ByVal name As String)
        resourceName = name
    End Sub


    Public Property Name() As String
        Get
            Return Me.resourceName
        End Get
        Set(ByVal Value As String)
            resourceName = Value
        End Set
    End Property


    Public Property Description() As String
        Get
            Return Me.resourceDescription
        End Get
        Set(ByVal Value As String)
            resourceDescription = Value
        End Set
    End Property

    Public Property Table() As String
        Get
            Return Me.resourceTable
        End Get
        Set(ByVal Value As String)
            resourceTable = Value
        End Set
    End Property

    Public Sub New(ByVal _Name As String, ByVal Description As String, ByVal Table As String)
        resourceName = _Name
        resourceDescription = Description
        resourceTable = Table
    End Sub
End Class

''' <summary>
''' Gives a whole class a default resource table for property names whose attribute supplies none;
''' SetTable and the Table setter write the same field.
''' </summary>
<AttributeUsage(AttributeTargets.Class)> _
Public Class GlobalizedObjectAttribute
    Inherits Attribute

    Dim resourceTable As String

    Public Sub New()
    End Sub

    Public Sub SetTable(ByVal name As String)
        Me.resourceTable = name
    End Sub

    Public Property Table() As String
        Get
            Return (resourceTable)
        End Get
        Set(ByVal Value As String)
            resourceTable = Value
        End Set
    End Property

End Class

''' <summary>
''' Looks up the category text once, in the constructor; GetLocalizedString ignores its argument and
''' returns that stored text.
''' </summary>
Public Class GlobalizedCategoryAttribute
    Inherits CategoryAttribute

    Dim m_table As String
    Dim m_catlocalize As String

    Protected Overrides Function GetLocalizedString(ByVal toto As String) As String
        Return m_catlocalize
    End Function

    Public Sub New(ByVal _cat As String)
        ' Without an explicit base call, the parameterless CategoryAttribute constructor runs; if
        ' the key is missing, GetString returns Nothing and CategoryAttribute then shows its own
        ' category name instead.
        Dim resourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(ClassBasePropertiesObject))
        m_catlocalize = resourceMgr.GetString(_cat)

    End Sub

    Public Sub New(ByVal _cat As String, ByVal _type As Type)
        ' This form lets the caller choose whose resources hold the category key, instead of
        ' ClassBasePropertiesObject's.
        Dim resourceMgr As Resources.ResourceManager = New Resources.ResourceManager(_type)
        m_catlocalize = resourceMgr.GetString(_cat)

    End Sub


    ''' <summary>
    ''' Filled in by GlobalizedPropertyDescriptor.Attributes with the component type's full name and
    ''' not read within this class.
    ''' </summary>
    Public Property TableName() As String
        Get
            Return m_table
        End Get
        Set(ByVal Value As String)
            m_table = Value
        End Set
    End Property
End Class

''' <summary>
''' Offers a fixed dropdown of effects taken from the object being edited.
''' </summary>
Public Class EffectList
    Inherits StringConverter

    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function


    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
        Dim lmobj As ClassBasePropertiesObject
        ' When several objects are selected, the instance is an array and only the first element
        ' provides the list.
        If TypeOf context.Instance Is Array Then
            lmobj = CType(DirectCast(context.Instance, Array)(0), ClassBasePropertiesObject)
        Else
            lmobj = CType(context.Instance, ClassBasePropertiesObject)
        End If

        Dim possibleEffect() As String = Nothing
        Dim iPE As Integer
        If lmobj.m_ListEffects Is Nothing Then
            Return New System.ComponentModel.TypeConverter.StandardValuesCollection(Nothing)
        Else

            ' m_ListIDApp and m_ListEffects are parallel by index. Because And binds tighter than
            ' Or, IDs 1 to 15, 23, 28 and 29 are skipped. Example: IDs {3, 40, 23, 7, 50} keep the
            ' effects at indexes 1 and 4.
            For j = 0 To UBound(lmobj.m_ListIDApp)
                If (lmobj.m_ListIDApp(j) >= 1 And lmobj.m_ListIDApp(j) <= 15 Or lmobj.m_ListIDApp(j) = 23 Or lmobj.m_ListIDApp(j) = 28 Or lmobj.m_ListIDApp(j) = 29) Then
                    ' Ne faire rien car ce sont des boutons de navigation & Actions 
                Else
                    ' The array grows by one slot for each effect kept; if every ID is skipped, it
                    ' stays Nothing, and the collection is built from Nothing.
                    If possibleEffect Is Nothing Then
                        iPE = 0
                    Else
                        iPE = UBound(possibleEffect) + 1
                    End If
                    ReDim Preserve possibleEffect(iPE)
                    possibleEffect(iPE) = lmobj.m_ListEffects(j)
                End If
            Next

            Return New System.ComponentModel.TypeConverter.StandardValuesCollection(possibleEffect)
        End If
    End Function

End Class

''' <summary>
''' Draws a thumbnail of the selected border next to its value, using the border arrays of the first
''' edited object.
''' </summary>
Public Class EditorBorderFrameList
    Inherits UITypeEditor

    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Sub PaintValue(e As PaintValueEventArgs)
        ' Mise a jour de la listbox
        Dim lmobj As ClassBasePropertiesObject
        If TypeOf e.Context.Instance Is Array Then
            lmobj = CType(DirectCast(e.Context.Instance, Array)(0), ClassBasePropertiesObject)
        Else
            lmobj = CType(e.Context.Instance, ClassBasePropertiesObject)
        End If

        Dim i As Object
        ' Holds the last index whose logical name equals the value. Index 0 and no match both
        ' leave it at 0, so neither draws anything.
        Dim indice As Integer = 0
        For i = 0 To UBound(lmobj.m_ListBorderLogicName)
            If e.Value = lmobj.m_ListBorderLogicName(i) Then
                indice = i
            End If
        Next

        If indice <> 0 Then
            ' Example: a match at index 2 loads m_ListBorderPath(2) & m_ListBorderPhysName(2) &
            ' ".jpg"; the Bitmap constructor throws if that file does not exist.
            Dim nomfichierborder As String = lmobj.m_ListBorderPath(indice) & lmobj.m_ListBorderPhysName(indice) & ".jpg"
            Using bit As Bitmap = New Bitmap(nomfichierborder)
            bit.MakeTransparent()
            e.Graphics.DrawImage(bit, e.Bounds)
            End Using
        End If
    End Sub

End Class


''' <summary>
''' Lists the logical border names, which EditorBorderFrameList matches to draw thumbnails; the null
''' check is on the physical-name array, not on the array returned.
''' </summary>
Public Class BorderFrameList
    Inherits StringConverter

    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function


    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection

        Dim lmobj As ClassBasePropertiesObject
        If TypeOf context.Instance Is Array Then
            lmobj = CType(DirectCast(context.Instance, Array)(0), ClassBasePropertiesObject)
        Else
            lmobj = CType(context.Instance, ClassBasePropertiesObject)
        End If

        If (lmobj.m_ListBorderPhysName Is Nothing) Then
            Return New System.ComponentModel.TypeConverter.StandardValuesCollection(Nothing)
        Else
            Return New System.ComponentModel.TypeConverter.StandardValuesCollection(lmobj.m_ListBorderLogicName)
        End If

    End Function

End Class


''' <summary>
''' Shows booleans with the localized words RES_BOOL_TRUE and RES_BOOL_FALSE instead of True and
''' False.
''' </summary>
Public Class TrueFalseConverter
    Inherits System.ComponentModel.BooleanConverter


    Dim valtrue As String
    Dim valfalse As String


    ' Overrides the CanConvertFrom method of TypeConverter.
    ' The ITypeDescriptorContext interface provides the context for the
    ' conversion. Typically, this interface is used at design time to 
    ' provide information about the design-time container.
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function 'CanConvertFrom


    ' Overrides the ConvertFrom method of TypeConverter.
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            ' Only text equal to the localized false word converts to False; any other string,
            ' including empty or unrelated text, becomes True.
            If CStr(value) = valfalse Then
                Return False
            Else
                Return True
            End If
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function 'ConvertFrom

    ' Overrides the ConvertTo method of TypeConverter.
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(String) AndAlso TypeOf value Is Boolean Then
            If value = False Then
                Return valfalse
            Else
                Return valtrue
            End If
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function 'ConvertTo

    ''' <summary>
    ''' The words load once per converter instance. If RES_BOOL_FALSE is missing, valfalse is
    ''' Nothing, and VB string comparison treats it as empty, so only an empty string then gives
    ''' False.
    ''' </summary>
    Sub New()
        Dim resourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(ClassBasePropertiesObject))
        valtrue = resourceMgr.GetString("RES_BOOL_TRUE")
        valfalse = resourceMgr.GetString("RES_BOOL_FALSE")
    End Sub

End Class

''' <summary>
''' Marks a string property's list as fixed and non-editable but adds no values of its own; the list
''' is whatever the base StringConverter returns.
''' </summary>
Public Class StringComboNoEditableConverter
    Inherits StringConverter

    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' Reports no standard values, so no dropdown is offered, and the exclusive flag then describes a
''' list that never appears.
''' </summary>
Public Class FilenameNoEditableConverter
    Inherits StringConverter

    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function

    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
