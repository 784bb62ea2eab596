''' <summary>
''' Exposes a form's properties to a property grid by wrapping a base properties object and
''' redeclaring selected members with Overloads, so that whether each one is shown or can be written
''' differs from the base. The constructor binds the kernel object through SetObjectBase, and every
''' getter then reads straight from the base class. Members marked Browsable(False) are hidden from
''' the grid. Width, Height and Visible stay visible, but none of them can change a value through
''' this type.
''' </summary>
Public Class FormPropertyClass : Inherits LanneTec.ClassBasePropertiesObject

  Private m_Form As KernelManageObject.CLMManageObject

  Public Sub New(ByVal objet As LMHypKernelWrp11.CLMObject, ByVal manobjet As KernelManageObject.CLMManageObject)
    ' Must run before any property is read, because each getter below returns the value held by
    ' the base.
    MyBase.SetObjectBase(objet)
    ' Keeps the manager object alongside the bound kernel object.
    m_Form = manobjet
  End Sub

  ''' <summary>
  ''' Redeclaring as ReadOnly with Browsable(False) hides the flag from the grid and offers no
  ''' setter here; a reference typed as the base class still reaches the base member.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  Public Overloads ReadOnly Property Maximize() As Boolean
    Get
      Return MyBase.Maximize
    End Get
  End Property

  <System.ComponentModel.Browsable(False), LanneTec.GlobalizedCategoryAttribute("CAT_DIMENSIONS")> _
  Public Overloads ReadOnly Property IsFullWidth() As Boolean
    Get
      Return MyBase.IsFullWidth
    End Get
  End Property

  ''' <summary>
  ''' Shown in the grid so the width can be seen, but the setter discards the value, so an edit
  ''' there leaves the base width unchanged.
  ''' </summary>
  <System.ComponentModel.Browsable(True)> _
  Public Overloads Property Width() As String
    Get
      Return MyBase.Width
    End Get
    Set(ByVal Value As String)
      'Do nothing
    End Set
  End Property

  ''' <summary>
  ''' Same as Width: visible, yet any edit is dropped.
  ''' </summary>
  <System.ComponentModel.Browsable(True)> _
  Public Overloads Property Height() As String
    Get
      Return MyBase.Height
    End Get
    Set(ByVal Value As String)
      'Do nothing
    End Set
  End Property

  <System.ComponentModel.Browsable(True)> _
  Public Overloads ReadOnly Property Visible() As Boolean
    Get
      Return MyBase.Visible
    End Get
  End Property

  <System.ComponentModel.Browsable(False)> _
  Public Overloads ReadOnly Property Delai_App() As String
    Get
      Return MyBase.Delai_App
    End Get
  End Property

  <System.ComponentModel.Browsable(False)> _
  Public Overloads ReadOnly Property Delai_DisApp() As String
    Get
      Return MyBase.Delai_DisApp
    End Get
  End Property

  ''' <summary>
  ''' Hidden and writable in name only, because the setter ignores its value.
  ''' </summary>
  <System.ComponentModel.Browsable(False)> _
  Public Overloads Property Effect() As String
    Get
      Return MyBase.Effect
    End Get
    Set(ByVal Value As String)
      'Do nothing
    End Set
  End Property

  <System.ComponentModel.Browsable(False)> _
  Public Overloads ReadOnly Property Link() As LanneTec.CLink
    Get
      Return MyBase.Link
    End Get
  End Property

  <System.ComponentModel.Browsable(False)> _
  Public Overloads ReadOnly Property ToolTip() As String
    Get
      Return MyBase.ToolTip
    End Get
  End Property

  <System.ComponentModel.Browsable(False)> _
  Public Overloads ReadOnly Property RollOver() As String
    Get
      Return MyBase.RollOver
    End Get
  End Property

  <System.ComponentModel.Browsable(False)> _
  Public Overloads ReadOnly Property Event_Action() As String
    Get
      Return MyBase.Event_Action
    End Get
  End Property

End Class
