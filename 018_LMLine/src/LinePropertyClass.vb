Imports LanneTec.ClassBasePropertiesObject
Imports LMHypKernelWrp11.CLMObject
Imports KernelManageObject.CLMManageObject
Public Class LinePropertyClass
    Inherits LanneTec.ClassBasePropertiesObject
    ''' <summary>
    ''' Set only by the constructor from the managed-object argument; nothing else in this class
    ''' reads it.
    ''' </summary>
    Private m_line As OBJLine = Nothing
    ''' Chaîne permettant la récupération des ressources (libellés)
    Public m_ResMan As New System.Resources.ResourceManager("LMLine.strings", Me.GetType.Assembly)
    ''' Constructeur
    Public Sub New(objet As LMHypKernelWrp11.CLMObject, manobjet As KernelManageObject.CLMManageObject)
        ' Hands the kernel object to the base class before the line reference is stored.
        MyBase.SetObjectBase(objet)
        m_line = manobjet

    End Sub
    ''' <summary>
    ''' The Browsable attribute hides this property from property grids.
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property Height As String
        Get
            ' Always yields an empty string, whatever the line holds.
            Return ""
        End Get
    End Property
  
End Class
