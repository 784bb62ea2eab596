''' <summary>
''' The navbar's view in the host's property grid: the shared properties of every page object
''' (ClassBasePropertiesObject). The bar's own settings are edited in its tab.
''' </summary>
Public Class jQNavbarPropertyClass
	Inherits LanneTec.ClassBasePropertiesObject
	Private m_navbar As OBJjQNavbar = Nothing

	Public Sub New(objet As LMHypKernelWrp11.CLMObject, manobjet As OBJjQNavbar)
		MyBase.SetObjectBase(objet)
		m_navbar = manobjet
	End Sub
End Class
