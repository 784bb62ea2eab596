' A user control edits the style settings of one menu level, primary or secondary, in an
' OBJSimpleMenu's configuration. Load stores the menu and fills every control from the
' configuration while m_init is True, so the change handlers that fire during filling return at
' once. After that, each handler pushes an undo step on the kernel, writes the new value through
' SetValue and calls RegenerateObject. MenuLevel must be set before Load, because GetValue,
' SetValue, the font buttons and RegenerateObject all branch on it.
Imports LanneTec
Imports LMUtilRes11
Imports LMHypKernelWrp11
Public Class ItemStyleConfigurationUserControl

    ''' <summary>
    ''' Public backing field of MenuLevel; its value picks the "Primary" or "Secondary" key prefix
    ''' for every read and write.
    ''' </summary>
    Public m_menuLevel As MenuLevelType
    ''' <summary>
    ''' True only while Load runs InitForm; every change handler except the two font buttons checks
    ''' it before pushing undo or writing.
    ''' </summary>
    Private m_init As Boolean = False
    ''' <summary>
    ''' Set by Load; Config, PushUndo, the kernel calls and RegenerateObject all go through it.
    ''' </summary>
    Private m_simpleMenu As OBJSimpleMenu

    Public Sub New()
        ' L'appel à InitializeComponent() est requis par le concepteur.
        InitializeComponent()


    End Sub
    Public Enum MenuLevelType
        Primary = 0
        Secondary = 1
    End Enum
    ''' <summary>
    ''' Browsable(True) shows the level in the designer's property grid, so each placed instance of
    ''' the control can be given its level there.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    Public Property MenuLevel As MenuLevelType
        Get
            Return m_menuLevel
        End Get
        Set(value As MenuLevelType)
            m_menuLevel = value
        End Set
    End Property

    ''' <summary>
    ''' Reads through m_simpleMenu on every access, so it can only be used after Load has set the
    ''' menu.
    ''' </summary>
    Protected ReadOnly Property Config As Model.MenuConfiguration
        Get
            Return m_simpleMenu.MenuConfiguration
        End Get
    End Property

    Public Sub Load(ByRef simplemenu As OBJSimpleMenu) 'Lors du "Load" On set que l'on est en train de charger dans  "m_init" pour ne pas déclencher de régénération ou push undo si on set de la donnée
        m_init = True
        m_simpleMenu = simplemenu
        InitForm()
        m_init = False
    End Sub
    ''' <summary>
    ''' The gradient combos are filled before EnsureGradientColorVisibility, which reads their
    ''' SelectedItem; the stored gradient types must match a listed item for that read to find a
    ''' selection.
    ''' </summary>
    Private Sub InitForm()
        FillGradient()
        FillHoverGradient()
        FillBorderTypes()
        FillBorderRadiusStylesTypesComboBox()
        FillTexAlignments()
        InitColors()
        EnsureGradientColorVisibility()
        EnsureRoundedCornersValues()
        EnsureSpacingValues()
        EnsureBorderThicknessValues()
        ShowCaretCheckBox.Checked = GetValue("ShowCaret")
    End Sub
    Private Sub EnsureGradientColorVisibility()
        ' Each second gradient colour picker is hidden exactly when its gradient combo's selected
        ' value is "none".
        GradientColorCombo.Visible = (Me.GradientComboBox.SelectedItem.Value <> "none")
        HoverGradientColorCombo.Visible = (Me.HoverGradientComboBox.SelectedItem.Value <> "none")
    End Sub
    Private Sub FillBorderTypes()
        Dim value As String
        ' Unlike the other settings, border type and radius style are read from typed properties
        ' and turned into strings with CStr, then compared with each item's Value as strings.
        If MenuLevel = MenuLevelType.Primary Then
            value = CStr(Config.PrimaryBorderType)
        Else
            value = CStr(Config.SecondaryBorderType)
        End If

        Dim lst As New ArrayList()
        lst = MenuRessourceManager.GetBorderTypes()
        BorderStyleCombo.Items.Clear()
        ' Items keep the order returned by MenuRessourceManager; when no item's Value equals the
        ' stored string, the combo is left with no selection.
        For Each item In lst
            BorderStyleCombo.Items.Add(item)
            If value = item.Value Then
                Me.BorderStyleCombo.SelectedItem = item
            End If
        Next
    End Sub
    Private Sub FillBorderRadiusStylesTypesComboBox()
        Dim value As String
        If MenuLevel = MenuLevelType.Primary Then
            value = CStr(Config.PrimaryBorderRadiusStyle)
        Else
            value = CStr(Config.SecondaryBorderRadiusStyle)
        End If

        Dim lst As ArrayList = MenuRessourceManager.GetBorderRadiusTypes()
        BorderRadiusStyleComboBox.Items.Clear()
        For Each item In lst
            BorderRadiusStyleComboBox.Items.Add(item)
            If value = item.Value Then
                BorderRadiusStyleComboBox.SelectedItem = item
            End If
        Next
    End Sub
    Private Sub FillTexAlignments()
        ' Through GetValue, this reads PrimaryTextPosition or SecondaryTextPosition, depending on
        ' the level.
        TextAlignTextPosition.Position = GetValue("TextPosition")
    End Sub
    Private Sub InitColors()
        ' Each colour picker gets the kernel through Init before its colour is set; HideTrans is
        ' False for the four fill and hover colours and True only for the border colour.
        ColorCombo.Init(m_simpleMenu.GetKernel())
        ColorCombo.Couleur = GetValue("Color")
        ColorCombo.HideTrans = False
        GradientColorCombo.Init(m_simpleMenu.GetKernel())
        GradientColorCombo.Couleur = GetValue("GradientColor")
        GradientColorCombo.HideTrans = False
        HoverColorCombo.Init(m_simpleMenu.GetKernel())
        HoverColorCombo.Couleur = GetValue("HoverColor")
        HoverColorCombo.HideTrans = False
        HoverGradientColorCombo.Init(m_simpleMenu.GetKernel())
        HoverGradientColorCombo.Couleur = GetValue("HoverGradientColor")
        HoverGradientColorCombo.HideTrans = False
        BorderColorCombo.Init(m_simpleMenu.GetKernel())
        BorderColorCombo.Couleur = GetValue("BorderColor")
        BorderColorCombo.HideTrans = True
    End Sub
    Private Sub EnsureRoundedCornersValues()
        ' The stored value is converted with Convert.ToInt32; NumericUpDown.Value throws
        ' ArgumentOutOfRangeException if that number lies outside the control's Minimum to Maximum
        ' range.
        BorderRadiusNumericUpDown.Value = Convert.ToInt32(GetValue("RoundedCorners"))
    End Sub
    Private Sub EnsureSpacingValues()
        SpacingNumericUpDown.Value = Convert.ToInt32(Convert.ToInt32(GetValue("Spacing")))
    End Sub
    Private Sub EnsureBorderThicknessValues()
        BorderThicknessNumericUpDown.Value = Convert.ToInt32(Convert.ToInt32(GetValue("BorderThickness")))
    End Sub

    Private Sub FillGradient()
        Dim value As String = GetValue("GradientType")
        Dim lst As ArrayList = New ArrayList()
        lst = MenuRessourceManager.GetGradientTypes()
        GradientComboBox.Items.Clear()
        For Each item In lst
            GradientComboBox.Items.Add(item)
            If value = item.Value Then
                GradientComboBox.SelectedItem = item
            End If
        Next
    End Sub
    Private Sub FillHoverGradient()
        Dim value = GetValue("HoverGradientType")
        Dim lst As ArrayList = New ArrayList()
        lst = MenuRessourceManager.GetGradientTypes()
        HoverGradientComboBox.Items.Clear()
        For Each item In lst
            HoverGradientComboBox.Items.Add(item)
            If value = item.Value Then
                HoverGradientComboBox.SelectedItem = item
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds the level prefix to the key, so on the secondary level GetValue("Color") returns
    ''' Config("SecondaryColor"). The function has no As clause, so it returns Object and its
    ''' callers rely on late-bound conversion.
    ''' </summary>
    Private Function GetValue(ByVal name As String)
        If MenuLevel = MenuLevelType.Primary Then
            name = "Primary" & name
        Else
            name = "Secondary" & name
        End If
        Return Config(name)
    End Function
    ''' <summary>
    ''' Uses the same prefixing as GetValue, but writes only when Config.ExistItem confirms the key;
    ''' a key that does not exist is ignored silently. The value is passed ByRef but never
    ''' reassigned here.
    ''' </summary>
    Private Sub SetValue(ByVal name As String, ByRef value As Object)
        If MenuLevel = MenuLevelType.Primary Then
            name = "Primary" & name
        Else
            name = "Secondary" & name
        End If
        If Config.ExistItem(name) Then
            Config(name) = value
        End If
    End Sub
    ''' <summary>
    ''' Every handler calls this before it writes, so the undo step recorded on the kernel comes
    ''' before the modification it belongs to.
    ''' </summary>
    Private Sub PushUndo()
        m_simpleMenu.GetKernel().PushUndoModifyObject(m_simpleMenu.m_objectwrp, False)
    End Sub
    ''' <summary>
    ''' Only the primary level calls HasChanged; on the secondary level the value is written but
    ''' nothing more happens here. Every caller in this control uses the default updateAllInstances
    ''' = False.
    ''' </summary>
    Private Sub RegenerateObject(Optional ByVal updateAllInstances As Boolean = False)

        If MenuLevel = MenuLevelType.Primary Then
            m_simpleMenu.HasChanged(updateAllInstances)
        End If
    End Sub

    Private Sub FontBtn_Click(sender As Object, e As EventArgs) Handles FontBtn.Click
        ' The font is edited through its fontcolorStr string rather than through SetValue, and
        ' neither font handler checks m_init, since a button click cannot arise during Load.
        Dim formFont As New FormChooseFont(m_simpleMenu.GetKernel())
        Dim font As CLogFont = If(MenuLevel = MenuLevelType.Primary, m_simpleMenu.MenuConfiguration.PrimaryTextFont, m_simpleMenu.MenuConfiguration.SecondaryTextFont)
        Dim fontStr As String = font.fontcolorStr
        ' The dialog edits a copy: undo is pushed before the font changes, and a cancelled dialog
        ' leaves no undo step.
        If formFont.ChooseFontStr(fontStr) Then
            PushUndo()
            font.fontcolorStr = fontStr
            RegenerateObject()
        End If
        formFont.Dispose()
    End Sub
    ''' <summary>
    ''' Same steps as FontBtn_Click, applied to the hover font of the current level.
    ''' </summary>
    Private Sub HoverFontButton_Click(sender As Object, e As EventArgs) Handles HoverFontButton.Click
        Dim formFont As New FormChooseFont(m_simpleMenu.GetKernel())
        Dim font As CLogFont = If(MenuLevel = MenuLevelType.Primary, m_simpleMenu.MenuConfiguration.PrimaryHoverTextFont, m_simpleMenu.MenuConfiguration.SecondaryHoverTextFont)
        Dim fontStr As String = font.fontcolorStr
        If formFont.ChooseFontStr(fontStr) Then
            PushUndo()
            font.fontcolorStr = fontStr
            RegenerateObject()
        End If
        formFont.Dispose()
    End Sub
    Private Sub GradientComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GradientComboBox.SelectedIndexChanged
        If m_init Then
            Return
        End If
        Dim o As Object
        PushUndo()
        ' The selected item's Value is stored as a string, the same form FillGradient compares
        ' against when Load runs.
        o = GradientComboBox.SelectedItem.Value.ToString()
        SetValue("GradientType", o)
        ' Visibility is refreshed after the write so that choosing "none" hides the gradient
        ' colour picker at once.
        EnsureGradientColorVisibility()
        RegenerateObject()
    End Sub
    Private Sub ColorCombo_Changed() Handles ColorCombo.SettingChanged  'Setting changed implique que la couleur à changé !! 
        If m_init Then
            Return
        End If
        Dim o As Object
        PushUndo()
        ' The picker's Couleur is stored as it is and then assigned back to the picker after
        ' SetValue.
        o = ColorCombo.Couleur
        SetValue("Color", o)
        ColorCombo.Couleur = o
        RegenerateObject()
    End Sub
    Private Sub GradientColorCombo_Changed() Handles GradientColorCombo.SettingChanged
        If m_init Then
            Return
        End If
        Dim o As Object
        PushUndo()
        o = GradientColorCombo.Couleur
        SetValue("GradientColor", o)
        GradientColorCombo.Couleur = o
        RegenerateObject()
    End Sub
    Private Sub HoverGradientComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HoverGradientComboBox.SelectedIndexChanged
        If m_init Then
            Return
        End If
        PushUndo()
        Dim o As Object = HoverGradientComboBox.SelectedItem.Value.ToString()
        SetValue("HoverGradientType", o)
        EnsureGradientColorVisibility()
        RegenerateObject()
    End Sub
    Private Sub HoverColorCombo_Changed() Handles HoverColorCombo.SettingChanged
        If m_init Then
            Return
        End If
        Dim o As Object
        PushUndo()
        o = HoverColorCombo.Couleur
        SetValue("HoverColor", o)
        HoverColorCombo.Couleur = o
        RegenerateObject()
    End Sub
    Private Sub HoverGradientColorCombo_Changed() Handles HoverGradientColorCombo.SettingChanged
        If m_init Then
            Return
        End If
        Dim o As Object
        PushUndo()
        o = HoverGradientColorCombo.Couleur
        SetValue("HoverGradientColor", o)
        HoverGradientColorCombo.Couleur = o
        RegenerateObject()
    End Sub
    Private Sub BorderColorCombo_Changed() Handles BorderColorCombo.SettingChanged
        If m_init Then
            Return
        End If
        Dim o As Object
        PushUndo()
        o = BorderColorCombo.Couleur
        SetValue("BorderColor", o)
        BorderColorCombo.Couleur = o
        RegenerateObject()
    End Sub
    Private Sub BorderStyleCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BorderStyleCombo.SelectedIndexChanged
        If m_init Then
            Return
        End If
        PushUndo()
        ' Stored as the string form of the item's Value, the same form FillBorderTypes compares
        ' with CStr of the typed property.
        Dim o As Object = BorderStyleCombo.SelectedItem.Value.ToString()
        SetValue("BorderType", o)
        RegenerateObject()
    End Sub
    Private Sub BorderThicknessNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles BorderThicknessNumericUpDown.ValueChanged
        If m_init Then
            Return
        End If
        PushUndo()
        ' The Decimal value is stored as text, so 3 is saved as "3", and the Ensure methods read
        ' it back with Convert.ToInt32.
        Dim o As Object = BorderThicknessNumericUpDown.Value.ToString()
        SetValue("BorderThickness", o)
        RegenerateObject()
    End Sub
    Private Sub BorderRadiusStyleComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BorderRadiusStyleComboBox.SelectedIndexChanged
        If m_init Then
            Return
        End If
        PushUndo()
        Dim o As Object = BorderRadiusStyleComboBox.SelectedItem.Value.ToString()
        SetValue("BorderRadiusStyle", o)
        RegenerateObject()
    End Sub
    Private Sub BorderRadiusNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles BorderRadiusNumericUpDown.ValueChanged
        If m_init Then
            Return
        End If
        PushUndo()
        Dim o As Object = BorderRadiusNumericUpDown.Value.ToString()
        SetValue("RoundedCorners", o)
        RegenerateObject()
    End Sub
    Private Sub SpacingNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles SpacingNumericUpDown.ValueChanged
        If m_init Then
            Return
        End If
        PushUndo()
        Dim o As Object = SpacingNumericUpDown.Value.ToString()
        SetValue("Spacing", o)
        RegenerateObject()
    End Sub
    Private Sub ShowCaretCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowCaretCheckBox.CheckedChanged
        If m_init Then
            Return
        End If
        PushUndo()
        ' Unlike the numeric and combo settings, ShowCaret is stored as a Boolean and not as a
        ' string.
        Dim o As Object = ShowCaretCheckBox.Checked
        SetValue("ShowCaret", o)
        ShowCaretCheckBox.Checked = o
        RegenerateObject()
    End Sub
    Private Sub TextAlignTextPosition_PositionChanged() Handles TextAlignTextPosition.PositionChanged
        If m_init Then
            Return
        End If
        ' On the secondary level, a position whose enum name contains TOP or BOTTOM is moved to
        ' MIDDLE. The edited name is parsed back with Enum.Parse, so it must name an existing
        ' TextPosition member, and the control is then updated to show the corrected position.
        Dim pos As Model.TextPosition = TextAlignTextPosition.Position
        Dim val As String
        If MenuLevel = MenuLevelType.Secondary Then
            val = System.Enum.GetName(GetType(Model.TextPosition), pos)
            If val.Contains("TOP") Or val.Contains("BOTTOM") Then
                val = val.Replace("TOP", "MIDDLE")
                val = val.Replace("BOTTOM", "MIDDLE")
                pos = System.Enum.Parse(GetType(Model.TextPosition), val)
                TextAlignTextPosition.Position = pos
            End If
        End If
        ' Undo is pushed only after any correction of the position, and just before the corrected
        ' value is written.
        PushUndo()
        Dim o As Object = pos
        SetValue("TextPosition", o)
        RegenerateObject()
    End Sub
End Class
