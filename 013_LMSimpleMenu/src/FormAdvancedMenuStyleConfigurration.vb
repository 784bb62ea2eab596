' Hosts a MenuStyleConfigurationUserControl that fills the panel and loads its settings from the
' given menu. Opening the preset-styles dialog reloads the control afterwards. m_init is true only
' while a load runs. Button1 closes the form and asks the menu to regenerate every instance
' through HasChanged(True).
Imports LMHypKernelWrp11
Public Class FormAdvancedMenuStyleConfigurration
    Public m_objwrp As CLMObject
    Protected MenuStyleConfiguration As MenuStyleConfigurationUserControl
    Private m_init As Boolean = False
    Private m_kernel As CLMKernel
    Private m_simplemenu As OBJSimpleMenu

    Private Sub PushUndo()
        m_simplemenu.PushUndo()
    End Sub

    Sub New(ByRef simplemenu As OBJSimpleMenu)
        m_init = True
        m_simplemenu = simplemenu
        m_kernel = simplemenu.GetKernel()

        Me.InitializeComponent()
        MenuStyleConfiguration = New MenuStyleConfigurationUserControl()
        MenuStyleConfiguration.Dock = DockStyle.Fill
        Panel.Controls.Add(MenuStyleConfiguration)

        InitForm()
        m_objwrp = m_simplemenu.m_objectwrp
        m_init = False
    End Sub

    Private Sub InitForm()
        MenuStyleConfiguration.Load(m_simplemenu)
    End Sub

    Private presetStylesForm As FormSelectPresetStyles
    ''' <summary>
    ''' The control is reloaded after the preset dialog closes, so it shows whatever that dialog
    ''' applied to the menu.
    ''' </summary>
    Private Sub presetStylesButton_Click(sender As Object, e As EventArgs) Handles presetStylesButton.Click
        presetStylesForm = New FormSelectPresetStyles(m_simplemenu, m_simplemenu.GetKernel())
        presetStylesForm.ShowDialog()
        presetStylesForm.Dispose()
        m_init = True
        InitForm()
        m_init = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
        RegenerateObject(True)
    End Sub

    ''' <summary>
    ''' The parameter defaults to False; the only caller here passes True.
    ''' </summary>
    Private Sub RegenerateObject(Optional ByVal updateAllInstances As Boolean = False)
        m_simplemenu.HasChanged(updateAllInstances)
    End Sub

End Class
