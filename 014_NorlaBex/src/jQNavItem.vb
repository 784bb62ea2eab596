Imports LMHypKernelWrp11

''' <summary>
''' One button of the navbar: its caption, swatch, jQuery Mobile icon, whether it shows as the
''' active one, and the link it opens with its transition. The link is the host's branch, so the
''' link editor (FormBranch) edits it directly.
''' </summary>
Public Class jQNavItem
	Public m_caption As String
	Public m_data_theme As String
	Public m_data_icon As String
	Public m_active As Boolean
	Public m_branch As CLMBranch

	Dim m_kernel As CLMKernel

	Public Sub New(kernel As CLMKernel)
		m_kernel = kernel
		m_branch = New CLMBranch
		m_branch.SetKernel(kernel)
		Init()
	End Sub

	Public Sub New(kernel As CLMKernel, caption As String)
		Me.New(kernel)
		m_caption = caption
	End Sub

	''' <summary>
	''' Back to an empty item: no caption, the bar's swatch, no icon, not active, no link.
	''' </summary>
	Public Sub Init()
		m_caption = ""
		m_data_theme = "a"
		m_data_icon = "None"
		m_active = False
		m_branch.LinkTo = ""
		m_branch.Parameter = ""
		m_branch.jQEffect = ""
	End Sub

	''' <summary>
	''' Takes the values of another item; the branch is copied, not shared.
	''' </summary>
	Public Sub CopyFrom(item As jQNavItem)
		m_caption = item.m_caption
		m_data_theme = item.m_data_theme
		m_data_icon = item.m_data_icon
		m_active = item.m_active
		item.m_branch.CopyTo(m_branch)
	End Sub
End Class
