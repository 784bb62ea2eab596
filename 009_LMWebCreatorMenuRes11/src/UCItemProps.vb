Imports LMHYPMENUWRP11

''' <summary>
''' The look of the menu's items, normal and under the mouse: text (UCLabelProps), colours and
''' frame for a 2D menu (UCTextProps) or the image for an image menu (UCImageProps).
''' </summary>
Public Class UCItemProps
    Inherits UserControl

    ''' <summary>
    ''' Left Nothing while Init loads the check boxes, so their CheckedChanged handlers do not write
    ''' back into a menu.
    ''' </summary>
    Private m_menu As CLMMenu
    Friend tabStates As New TabControl With {.Dock = DockStyle.Fill}
    Friend UcLabelNormal As New UCLabelProps
    Friend UcTextNormal As New UCTextProps
    Friend UcImageNormal As New UCImageProps
    Friend UcLabelOver As New UCLabelProps
    Friend UcTextOver As New UCTextProps
    Friend UcImageOver As New UCImageProps
    Friend WithEvents chkSameStyle As New CheckBox With {.Text = "Same text as normal", .AutoSize = True}
    Friend WithEvents chkSameLook As New CheckBox With {.Text = "Same look as normal", .AutoSize = True}

    Public Sub New()
        ' The normal page has no options; the mouse-over page puts the two check boxes above its
        ' panels.
        tabStates.TabPages.Add(MakePage("Normal", Nothing, UcLabelNormal, UcTextNormal, UcImageNormal))
        tabStates.TabPages.Add(MakePage("Mouse over", New Control() {chkSameStyle, chkSameLook}, UcLabelOver, UcTextOver, UcImageOver))
        Controls.Add(tabStates)
        Size = New Size(520, 400)
    End Sub

    ''' <summary>
    ''' Each page stacks its controls top-down in one scrolling column, options first and then the
    ''' panels in the order given.
    ''' </summary>
    Private Shared Function MakePage(ByVal text As String, ByVal options As Control(), ByVal ParamArray panels As Control()) As TabPage
        Dim page As New TabPage(text)
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
        If options IsNot Nothing Then flow.Controls.AddRange(options)
        flow.Controls.AddRange(panels)
        page.Controls.Add(flow)
        Return page
    End Function

    Public Sub Init(ByVal menu As CLMMenu, ByVal propsN As CLMMenuProps, ByVal propsO As CLMMenuProps, ByVal kernel As LMHypKernelWrp11.CLMKernel, ByVal lang As String, ByVal slang As String, ByVal isOverride As Boolean)
        ' Cleared first so that the check box changes below cannot write into the menu from an
        ' earlier Init.
        m_menu = Nothing
        UcLabelNormal.Init(propsN, kernel, False, lang, slang)
        UcTextNormal.Init(propsN, kernel, lang, slang, isOverride)
        UcImageNormal.Init(propsN, kernel, lang, slang, False)
        UcLabelOver.Init(propsO, kernel, True, lang, slang)
        UcTextOver.Init(propsO, kernel, lang, slang, isOverride)
        UcImageOver.Init(propsO, kernel, lang, slang, True)
        ' Setting Checked raises CheckedChanged; with m_menu still Nothing, only CheckStates runs.
        chkSameStyle.Checked = menu.UseNormalStyle
        chkSameLook.Checked = menu.UseNormalLook
        ' Set only once the check boxes reflect the menu; from here on, toggling them writes to
        ' it.
        m_menu = menu
        SetMenuStyle(menu.Style)
        CheckStates()
    End Sub

    ''' <summary>
    ''' 0: a 2D menu, its items drawn with colours and frames; 1: a menu of images.
    ''' </summary>
    Public Sub SetMenuStyle(ByVal style As Integer)
        ' A style other than 0 or 1 hides both the text and the image panels, while the label
        ' panels stay visible.
        UcTextNormal.Visible = (style = 0)
        UcTextOver.Visible = (style = 0)
        UcImageNormal.Visible = (style = 1)
        UcImageOver.Visible = (style = 1)
    End Sub

    Private Sub CheckStates()
        ' Same text disables the mouse-over label panel; same look disables both mouse-over look
        ' panels, whichever of them is visible.
        UcLabelOver.Enabled = Not chkSameStyle.Checked
        UcTextOver.Enabled = Not chkSameLook.Checked
        UcImageOver.Enabled = Not chkSameLook.Checked
    End Sub

    Private Sub chkSameStyle_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSameStyle.CheckedChanged
        If m_menu IsNot Nothing Then m_menu.UseNormalStyle = chkSameStyle.Checked
        CheckStates()
    End Sub

    Private Sub chkSameLook_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSameLook.CheckedChanged
        If m_menu IsNot Nothing Then m_menu.UseNormalLook = chkSameLook.Checked
        CheckStates()
    End Sub
End Class
