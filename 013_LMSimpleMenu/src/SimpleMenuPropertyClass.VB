Imports System.ComponentModel
Imports KernelManageObject
Imports LMHypKernelWrp11
Imports LMUtilRes11
Imports LanneTec

Public Class SimpleMenuPropertyClass
	Inherits ClassBasePropertiesObject

	Private m_obj As OBJSimpleMenu

	Public Sub New(objet As CLMObject, manobjet As CLMManageObject)
		MyBase.New()
		m_obj = Nothing
		SetObjectBase(objet)
		m_obj = CType(manobjet, OBJSimpleMenu)
	End Sub

	<GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT")>
	<Browsable(True)>
	Public Overrides Property Padding As Integer
		Get
			Return MyBase.Padding
		End Get
		Set
			MyBase.Padding = Value
		End Set
	End Property
	<GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT")>
	<Browsable(True)>
	Public Overrides Property Padding_Left As Integer
		Get
			Return MyBase.Padding_Left
		End Get
		Set
			MyBase.Padding_Left = Value
		End Set
	End Property
	<GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT")>
	<Browsable(True)>
	Public Overrides Property Padding_Top As Integer
		Get
			Return MyBase.Padding_Top
		End Get
		Set
			MyBase.Padding_Top = Value
		End Set
	End Property
	<GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT")>
	<Browsable(True)>
	Public Overrides Property Padding_Right As Integer
		Get
			Return MyBase.Padding_Right
		End Get
		Set
			MyBase.Padding_Right = Value
		End Set
	End Property
	<GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT")>
	<Browsable(True)>
	Public Overrides Property Padding_Bottom As Integer
		Get
			Return MyBase.Padding_Bottom
		End Get
		Set
			MyBase.Padding_Bottom = Value
		End Set
	End Property
	<Browsable(False)>
	Public Overloads ReadOnly Property Link As CLink
		Get
			Return MyBase.Link
		End Get
	End Property
	<Browsable(False)>
	Public Overloads ReadOnly Property ToolTip As String
		Get
			Return MyBase.ToolTip
		End Get
	End Property
	<Browsable(False)>
	Public Overloads ReadOnly Property RollOver As String
		Get
			Return MyBase.RollOver
		End Get
	End Property
	<Browsable(False)>
	Public Overloads ReadOnly Property Event_Action As String
		Get
			Return MyBase.Event_Action
		End Get
	End Property
End Class
