' Exposes a simple button's settings in a Windows Forms property grid and keeps its width, height
' and preset size consistent. The constructor binds the kernel object and the button. Init loads
' the localized size names, and the ButtonSize getter, its setter and the drop-down converter all
' index that array, so they rely on Init having run. Picking a name maps it back to a preset,
' resizes the button, notifies the kernel and regenerates it. Editing width or height first
' switches the preset to custom, and the nested descriptor locks both fields for any other preset.
Imports LMWebCreatorCommon
Imports System.ComponentModel
Imports System.Resources
Imports LanneTec

Public Class SimpleButtonPropertyClass
    Inherits ClassBasePropertiesObject
    ''' <summary>
    ''' Button whose stored size the getter reads and the setter changes; the descriptor also reads
    ''' it to decide whether width and height are editable.
    ''' </summary>
    Dim m_jQButton As OBJSimpleButton = Nothing
    ''' <summary>
    ''' Looks up the LMSimpleButton.strings resources in this class's assembly, so the size names
    ''' follow the current UI culture.
    ''' </summary>
    Protected m_ResMan As ResourceManager = New ResourceManager("LMSimpleButton.strings", Me.GetType().Assembly) 'ressource manager

    ''' <summary>
    ''' Slots 0 to 7; Init fills 0 to 5. The ButtonSize getter uses the stored size's numeric value
    ''' as the index, so the slot order must match the enum's numeric order.
    ''' </summary>
    Public m_ResButtonSize(7) As String

#Region "Public construction"

    Public Sub New(ByVal objet As LMHypKernelWrp11.CLMObject,
                   ByVal manobjet As KernelManageObject.CLMManageObject)

        MyBase.SetObjectBase(objet)
        m_jQButton = manobjet

    End Sub

    ''' <summary>
    ''' Wraps every property descriptor so that IsReadOnly can depend on the button's current
    ''' preset.
    ''' </summary>
    Public Overrides Function getPropertyDescriptor(ByRef basePropertyDescriptor As PropertyDescriptor, ByVal _object As LMHypKernelWrp11.CLMObject) As PropertyDescriptor

        Return New ObjectPropertyDescriptor(basePropertyDescriptor, _object, m_jQButton)

    End Function

    Public Overrides Sub Init(ByVal kernel As Object, ByVal propertygrid As System.Windows.Forms.PropertyGrid)

        MyBase.Init(kernel, propertygrid)

        ' Slot 0 is the custom entry; Width and Height assign it to force custom mode.
        m_ResButtonSize(0) = m_ResMan.GetString("RES_CUSTOM")
        m_ResButtonSize(1) = m_ResMan.GetString("RES_VERY_SMALL")
        m_ResButtonSize(2) = m_ResMan.GetString("RES_SMALL")
        m_ResButtonSize(3) = m_ResMan.GetString("RES_NORMAL")
        m_ResButtonSize(4) = m_ResMan.GetString("RES_BIG")
        m_ResButtonSize(5) = m_ResMan.GetString("RES_VERY_BIG")

    End Sub
#End Region

#Region "UI properties"

    ''' <summary>
    ''' These four Shadows members repeat the base values read-only and hidden from the grid, so the
    ''' button panel does not offer them.
    ''' </summary>
    <Browsable(False)> Public Shadows ReadOnly Property Link() As CLink
        Get
            Return MyBase.Link
        End Get
    End Property
    <Browsable(False)> Public Shadows ReadOnly Property ToolTip() As String
        Get
            Return MyBase.ToolTip
        End Get
    End Property
    <Browsable(False)> Public Shadows ReadOnly Property RollOver() As String
        Get
            Return MyBase.RollOver
        End Get
    End Property
    <Browsable(False)> Public Shadows ReadOnly Property Event_Action() As String
        Get
            Return MyBase.Event_Action
        End Get
    End Property

    <Browsable(True)> Public Shadows Property Width() As String
        Get
            Return MyBase.Width()
        End Get
        Set(ByVal Value As String)

            ' Assigning the custom name runs the ButtonSize setter first (undo, CUSTOM preset,
            ' size notice, regenerate), so the manual value that follows is not overridden by a
            ' preset.
            ButtonSize = m_ResButtonSize(0)
            MyBase.Width = Value

        End Set
    End Property

    <Browsable(True)> Public Shadows Property Height() As String
        Get
            Return MyBase.Height()
        End Get
        Set(ByVal Value As String)

            ' Same ordering as Width: switch to custom, then store the value.
            ButtonSize = m_ResButtonSize(0)
            MyBase.Height = Value

        End Set
    End Property

    <GlobalizedCategoryAttribute("CAT_DIMENSIONS"), TypeConverter(GetType(ButtonSizeChoice))> Public Property ButtonSize() As String
        Get
            Return m_ResButtonSize(m_jQButton.m_buttonSize)
        End Get
        Set(ByVal Value As String)

            ' The undo snapshot is taken before the name is matched, so it records the state
            ' before any change.
            m_kernel.PushUndoModifyObject(m_object, True)

            ' -1 marks "no match"; a name that fits no slot leaves the button unchanged, because
            ' of the check below.
            Dim newbuttonsize = CType(-1, OBJSimpleButton.ButtonSize)

            Select Case Value
                Case m_ResButtonSize(0)
                    newbuttonsize = OBJSimpleButton.ButtonSize.CUSTOM
                Case m_ResButtonSize(1)
                    newbuttonsize = OBJSimpleButton.ButtonSize.VERY_SMALL
                Case m_ResButtonSize(2)
                    newbuttonsize = OBJSimpleButton.ButtonSize.SMALL
                Case m_ResButtonSize(3)
                    newbuttonsize = OBJSimpleButton.ButtonSize.NORMAL
                Case m_ResButtonSize(4)
                    newbuttonsize = OBJSimpleButton.ButtonSize.BIG
                Case m_ResButtonSize(5)
                    newbuttonsize = OBJSimpleButton.ButtonSize.VERY_BIG
            End Select
            If (newbuttonsize >= 0) Then
                m_jQButton.setButtonSize(newbuttonsize)
                ' The kernel is told about the new dimensions by object name before the button is
                ' regenerated.
                m_kernel.ReflectSizeChange(m_object.objectname)
                m_jQButton.ReGenerate()
            End If
        End Set
    End Property


#End Region

#Region "Inner class TypeConverter to choose size"
    ''' <summary>
    ''' Standard values that are also exclusive make the grid show a closed drop-down, so only the
    ''' listed names can be entered.
    ''' </summary>
    Public Class ButtonSizeChoice
        Inherits StringConverter
        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function
        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Dim prop As SimpleButtonPropertyClass

            'If you look in the code of CustomPropertyGrid.vb you will see when 
            'property grid is created, that the context.Instance can be a single object or an array
            'if an array an object we always suppose that the first object is a SimpleButtonPropertyClass
            If (TypeOf (context.Instance) Is Array) Then
                ' With a multi-selection, the names come from the first selected object only.
                Dim obj As Array = CType(context.Instance, Array)
                prop = obj(0)
            Else
                prop = CType(context.Instance, SimpleButtonPropertyClass)
            End If

            ' On mobile a copy of slots 0 to 6 is offered; otherwise the whole array is passed as
            ' it stands.
            If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
                Dim str(7) As String

                str(0) = prop.m_ResButtonSize(0)
                str(1) = prop.m_ResButtonSize(1)
                str(2) = prop.m_ResButtonSize(2)
                str(3) = prop.m_ResButtonSize(3)
                str(4) = prop.m_ResButtonSize(4)
                str(5) = prop.m_ResButtonSize(5)
                str(6) = prop.m_ResButtonSize(6)
                Return New StandardValuesCollection(str)

            End If
            Return New StandardValuesCollection(prop.m_ResButtonSize)
        End Function
    End Class

#End Region

#Region "Specific class for ObjectPropertyDescriptor"

    Public Class ObjectPropertyDescriptor
        Inherits GlobalizedBaseObjectPropertyDescriptor
        Private m_btn As OBJSimpleButton
        Public Sub New(ByRef basePropertyDescriptor As PropertyDescriptor, ByVal _object As LMHypKernelWrp11.CLMObject, ByVal _btn As OBJSimpleButton)
            MyBase.New(basePropertyDescriptor, _object)
            m_btn = _btn
        End Sub

        ''' <summary>
        ''' Width and Height are read-only unless the preset is CUSTOM; for example, with SMALL
        ''' selected both are locked, and choosing the custom entry unlocks them. Every other
        ''' property defers to the base descriptor.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If ((Me.basePropertyDescriptor.Name = "Width") Or (Me.basePropertyDescriptor.Name = "Height")) Then
                    If (m_btn.m_buttonSize <> OBJSimpleButton.ButtonSize.CUSTOM) Then
                        Return True
                    End If
                End If
                Return MyBase.IsReadOnly
            End Get
        End Property
    End Class

#End Region

End Class
