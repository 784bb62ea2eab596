' Edits one menu object in a localized Windows Forms dialog. The constructor sets the thread
' culture, stores the menu and splits the culture name into language and sub-language. On first
' activation, SetMenu copies the menu's values into the controls. From then on, every control
' change handler writes its value straight back into m_menu, and CheckControlStates keeps the
' enabled and checked states consistent. Control assignments made in SetMenu raise those same
' handlers, so loading also writes values back. OK only validates and closes, and Cancel only
' closes, so edits already written to m_menu stay in it.
Imports System.Globalization
Imports System.Threading
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon
Imports LMHYPMENUWRP11
Imports LMScriptParserPrj11

<System.CLSCompliant(False)> _
Public Class FormMenu

#Region "Constantes"

    Private Const TS_ENGRAVED As Integer = 0
    Private Const TS_NONE As Integer = 1
    Private Const TS_EMBOSSED As Integer = 2

#End Region

#Region "Variables"

    ''' <summary>
    ''' Guards OnActivated so the controls are loaded from the menu only once, even though
    ''' activation recurs whenever the form regains focus.
    ''' </summary>
    Private m_blnInitDone As Boolean = False

    ''' <summary>
    ''' GetString looks up the current UI culture, which the constructor sets, so the message boxes
    ''' follow the requested language.
    ''' </summary>
    Private ResMan As System.Resources.ResourceManager = New System.Resources.ResourceManager("LMWebCreatorMenuRes11.strings", Me.GetType().Assembly)

    ''' <summary>
    ''' Holds the designer caption, captured before SetTitle appends the object name, so that
    ''' repeated SetTitle calls replace the suffix instead of stacking it.
    ''' </summary>
    Private m_title As String
    ''' <summary>
    ''' Null until the constructor assigns it after InitializeComponent, which is why the change
    ''' handlers test it for Nothing or wrap their writes in Try.
    ''' </summary>
    Public m_menu As CLMMenu
    Private OpenFile As New LanneTec.ClassOpenFile
    Private KernelUtil As New LanneTec.Util

    Private m_itemsToFlush As New Collection
    Private m_skipWarning As Boolean = False

    ''' <summary>
    ''' Receives the part of the culture name before the first hyphen, and slang the part after it;
    ''' both go to UcItemProps1.Init.
    ''' </summary>
    Public lang As String
    Public slang As String

#End Region

    ''' <summary>
    ''' lang is a culture name such as "en-US"; with no hyphen ("en") the sub-language is empty.
    ''' The culture is set on the calling thread, and it stays set after the dialog closes.
    ''' </summary>
    Sub New(ByRef menu As CLMMenu, ByVal lang As String)
        MyBase.New()
        ' An unknown culture name makes the CultureInfo constructor throw before the form is
        ' built.
        System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(lang)
        System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(lang)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        m_title = Me.Text
        OpenFile.m_kernel = LMWebCreatorCommon.Context.AppCtx.Kernel
        m_menu = menu
        Dim tablang As String()
        ' With "fr-CA", lang becomes "fr" and slang becomes "CA". With "zh-Hant-TW", only "zh" and
        ' "Hant" are kept.
        tablang = lang.Split("-"c)
        Me.lang = tablang(0)
        Me.slang = If(tablang.Length > 1, tablang(1), "")
        LanneTec.VBHelpers.LMInitControls(Me.Controls)
    End Sub

#Region "Init functions"

    ''' <summary>
    ''' Called on first activation and again after a menu file is reloaded. Each control assignment
    ''' below can raise that control's handler, which writes the same value back into m_menu.
    ''' </summary>
    Private Sub SetMenu(ByRef menu As CLMMenu)

        Dim nMin As Integer

        ' Set the object variables
        m_menu = menu

        ' Set the UC items
        UcItems1.Init(menu)

        ' Set menu properties
        txtName.Text = m_menu.ObjectName
        ' Relies on implicit conversion between the menu's coordinate values and text.
        txtPosX.Text = m_menu.x
        txtPosY.Text = m_menu.y

        ' Set style and direction
        If m_menu.Orientation = 0 Then
            radHorz.Checked = True
        Else
            radVert.Checked = True
        End If

        ' Style 0 means the 2D style and any other value means the image style. The radio handlers
        ' also pass the style to UcItemProps1.
        If m_menu.Style = 0 Then
            rad2D.Checked = True
        Else
            radImage.Checked = True
        End If

        ' Set item properties
        m_menu.GetMenuItemsCount(nMin)
        Dim menuPropN As LMHYPMENUWRP11.CLMMenuProps
        Dim menuPropO As LMHYPMENUWRP11.CLMMenuProps
        ' The normal and mouse-over property sets are returned through ByRef arguments and handed
        ' to the item-properties control along with the language parts.
        m_menu.GetPropsNormal(menuPropN)
        m_menu.GetPropsMouseOver(menuPropO)

        UcItemProps1.Init(m_menu, menuPropN, menuPropO, LMWebCreatorCommon.Context.AppCtx.Kernel, lang, slang, False)

        ' Set the frame properties
        Select Case m_menu.frameStyle
            Case 0
                radNone.Checked = True
            Case 1
                radSimple.Checked = True
                txtFrameThickness.Text = m_menu.frameWidth
                UpdatePreview()
            Case 2
                rad3D.Checked = True
                txtFrameThickness.Text = m_menu.frameWidth
                UpdatePreview()
        End Select

        ' Set the menu freame size
        Select Case m_menu.sizingRoot
            ' Only 0, 1 and 2 are mapped; other values leave the root sizing radios as they were.
            Case 0
                radRootLargest.Checked = True
            Case 1
                radRootFixed.Checked = True
            Case 2
                radRootVariable.Checked = True
        End Select

        ' The fixed sizes are loaded whatever the sizing mode is, so switching to a fixed mode
        ' shows the stored values.
        txtRootWidth.Text = m_menu.widthRoot
        txtRootHeight.Text = m_menu.heightRoot

        ' Submenus have only the largest and fixed modes.
        Select Case m_menu.sizingSub
            Case 0
                radSubLargest.Checked = True
            Case 1
                radSubFixed.Checked = True
        End Select

        txtSubWidth.Text = m_menu.widthSub
        txtSubHeight.Text = m_menu.heightSub
        txtOffsetX.Text = m_menu.subOffsetX
        txtOffsetY.Text = m_menu.subOffsetY

        ' Set the autoOpenRollOver
        If (m_menu.autoOpenRollOver <> 0) Then
            chkAutoOpen.Checked = True
        Else
            chkAutoOpen.Checked = False
        End If
        ' Runs after every radio is set so that enablement matches the loaded values. For a
        ' vertical menu it may also move root sizing from variable to largest.
        CheckControlStates()
    End Sub

    ''' <summary>
    ''' Each failed check shows a message and returns without setting DialogResult, so the modal
    ''' dialog stays open for correction.
    ''' </summary>
    Private Sub ButOk_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles ButOk.Click
        Dim nWidth As Integer, nHeight As Integer

        ' Make sure root size entered by user
        If radRootFixed.Checked = True Then
            ' Rewrites numeric text in canonical integer form, which also fires the TextChanged
            ' writer. "007" becomes "7", "12.6" rounds to "13", and "0.4" becomes "0", which the
            ' next test rejects.
            Try
                txtRootWidth.Text = CInt(txtRootWidth.Text)
            Catch ex As Exception
            End Try
            If (txtRootWidth.Text = "" Or txtRootWidth.Text = "0") Then
                MsgBox(ResMan.GetString("RES_MUST_SUPPLY_ROOT_WIDTH"), MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Try
                txtRootHeight.Text = CInt(txtRootHeight.Text)
            Catch ex As Exception
            End Try
            If (txtRootHeight.Text = "" Or txtRootHeight.Text = "0") Then
                MsgBox(ResMan.GetString("RES_MUST_SUPPLY_ROOT_HEIGHT"), MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If

        ' Make sure submenu size entered by user
        If radSubFixed.Checked = True Then
            Try
                txtSubWidth.Text = CInt(txtSubWidth.Text)
            Catch ex As Exception
            End Try
            If (txtSubWidth.Text = "" Or txtSubWidth.Text = "0") Then
                MsgBox(ResMan.GetString("RES_MUST_SUPPLY_SUB_WIDTH"), MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Try
                txtSubHeight.Text = CInt(txtSubHeight.Text)
            Catch ex As Exception
            End Try
            If (txtSubHeight.Text = "" Or txtSubHeight.Text = "0") Then
                MsgBox(ResMan.GetString("RES_MUST_SUPPLY_SUB_HEIGHT"), MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If

        ' Make sure filename is set
        If txtFilename.Text = "" Then
            MsgBox(ResMan.GetString("RES_MUST_SUPPLY_TEMPLATE_NAME"), MsgBoxStyle.Exclamation)
            Exit Sub
        Else
            m_menu.MenuFilename = txtFilename.Text
        End If

        ' Image menus must have background image and image for each item
        If m_menu.Style = 1 Then
            Dim menuPropsNormal As LMHYPMENUWRP11.CLMMenuProps
            m_menu.GetPropsNormal(menuPropsNormal)
            If menuPropsNormal.BmpFilename = "" Then
                MsgBox(ResMan.GetString("RES_MUST_SUPPLY_IMAGE"), MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' Also check that all items have image assigned
            Dim i As Integer, itemMax As Integer
            Dim item As LMHYPMENUWRP11.CLMMenuItem, menuProps As LMHYPMENUWRP11.CLMMenuProps

            m_menu.GetMenuItemsCount(itemMax)
            For i = 0 To itemMax - 1
                m_menu.GetMenuItem(i, item)
                item.GetPropsNormal(menuProps)
                If menuProps.BmpFilename = "" Then
                    MsgBox(ResMan.GetString("RES_MUST_SUPPLY_IMAGE_FOR_CUSTOM_ITEMS"), MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Next

            ' For image object, check that cropping values are supported
            Dim cropLeft As Integer, cropTop As Integer, cropRight As Integer, cropBottom As Integer
            menuPropsNormal.GetCropRgn(cropLeft, cropTop, cropRight, cropBottom)
            ' Crop bounds are inclusive: left 10 and right 59 give a width of 50.
            nWidth = cropRight - cropLeft + 1
            nHeight = cropBottom - cropTop + 1
        End If

        ' Setting DialogResult on a modal form closes it, and the value is returned from
        ' ShowDialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub ButCancel_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles ButCancel.Click
        ' Closes the dialog only. Values the handlers have already written to m_menu are not
        ' restored here.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub rad2D_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles rad2D.CheckedChanged
        ' CheckedChanged fires on both check and uncheck, so only the newly checked radio acts.
        ' The item-properties control is updated even before m_menu exists.
        If rad2D.Checked = True Then
            UcItemProps1.SetMenuStyle(0)

            If Not (m_menu Is Nothing) Then
                m_menu.Style = 0
            End If
        End If
    End Sub

    Private Sub radImage_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles radImage.CheckedChanged

        If radImage.Checked = True Then
            UcItemProps1.SetMenuStyle(1)

            If Not (m_menu Is Nothing) Then
                m_menu.Style = 1
            End If
        End If
    End Sub

#End Region

#Region "Fill functions"

    Private Sub FillMenuTab()
    End Sub

    Private Sub FillMenuItemTab()
    End Sub

#End Region

#Region "Check functions"

    Private Sub InitializeControlStates()

    End Sub

    ''' <summary>
    ''' Walks every object name the kernel lists, keeps those of the same type as this menu, and
    ''' returns True at the first one whose MenuFilename equals the argument. m_menu must be set,
    ''' because its type is the comparison key.
    ''' </summary>
    Public Function TemplateUsedOnPage(ByVal filename As String) As Boolean
        Dim pages() As String
        Dim strTmp As LMHypKernelWrp11.CLMObject
        Dim i As Integer

        ' Go through all pages to determine if template used
        LMWebCreatorCommon.Context.AppCtx.Kernel.GetListObjectName(pages)
        For i = 0 To UBound(pages)
            LMWebCreatorCommon.Context.AppCtx.Kernel.GetObjectFromName(pages(i), strTmp)
            If strTmp.GetTypeOf() = m_menu.GetTypeOf Then
                If CType(strTmp, CLMMenu).MenuFilename = filename Then
                    Return True
                End If
            End If
        Next

        Return False        ' Not used if get this far
    End Function

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        If (Not m_blnInitDone) Then
            ' Loads the controls before the filename box and marks initialization done last, so a
            ' later activation does not overwrite the user's edits.
            SetMenu(m_menu)
            SetTitle()
            FillMenuTab()
            FillMenuItemTab()
            InitializeControlStates()
            CheckControlStates()

            txtFilename.Text = m_menu.MenuFilename

            m_blnInitDone = True
        End If
    End Sub

    Private Sub SetTitle()
        ' With caption "Menu" and object "Menu1", the title becomes "Menu (Menu1)".
        Me.Text = m_title + " (" + m_menu.ObjectName + ")"
    End Sub

    ''' <summary>
    ''' Thickness is editable only for a simple frame, because the 3D handler fixes it at 2. The
    ''' color controls and preview show for either frame type.
    ''' </summary>
    Private Sub CheckControlStates()
        ' Thickness controls
        lblThickness.Enabled = radSimple.Checked
        txtFrameThickness.Enabled = radSimple.Checked

        ' Preview and color controls
        panFramePreview.Visible = rad3D.Checked Or radSimple.Checked
        lblFrameColor.Enabled = rad3D.Checked Or radSimple.Checked
        butFrameColor.Enabled = rad3D.Checked Or radSimple.Checked

        If Not (m_menu Is Nothing) Then
            ' Variable root sizing is offered only for horizontal menus (Orientation 0).
            radRootVariable.Enabled = (m_menu.Orientation = 0)
        End If

        panRootFixed.Enabled = radRootFixed.Checked
        panSubFixed.Enabled = radSubFixed.Checked

        ' If menu is vertical cannot select variable size root,
        ' so change to other
        If radRootVariable.Checked And radRootVariable.Enabled = False Then
            radRootLargest.Checked = True
        End If

    End Sub

    Private Sub radHorz_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles radHorz.CheckedChanged

        ' Stores the orientation and then rechecks the states, which can force root sizing away
        ' from variable.
        If Not (m_menu Is Nothing) Then
            m_menu.Orientation = 0
            CheckControlStates()
        End If
    End Sub

    Private Sub radVert_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles radVert.CheckedChanged

        If Not (m_menu Is Nothing) Then
            m_menu.Orientation = 1
            CheckControlStates()
        End If
    End Sub

#End Region

#Region "Menu Properties Tab"

    ''' <summary>
    ''' Validating runs when focus leaves the box. Setting e.Cancel keeps focus there until the name
    ''' is accepted. The checks are skipped entirely when there is no kernel.
    ''' </summary>
    Private Sub txtName_Validating(ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating
        Dim utils As LanneTec.VBHelpers

        If (Not LMWebCreatorCommon.Context.AppCtx.Kernel Is Nothing) Then
            utils = New LanneTec.VBHelpers
            If (txtName.Text = "") Then
                MsgBox(ResMan.GetString("RES_EMPTY_NAME"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                e.Cancel = True
            ElseIf (Not utils.IsObjectNameValid(LMWebCreatorCommon.Context.AppCtx.Kernel, txtName.Text)) Then
                MsgBox(ResMan.GetString("RES_BAD_JAVASCRIPT_NAME"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                e.Cancel = True
            ElseIf (LMWebCreatorCommon.Context.AppCtx.Kernel.IsObjectNameExist(txtName.Text) = -1 Or txtName.Text = "Page") Then
                MsgBox(ResMan.GetString("RES_BAD_NAME_EXISTS"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                e.Cancel = True
            Else
                m_menu.ObjectName = txtName.Text
                SetTitle()
            End If
        End If
    End Sub

#End Region

#Region "Menu Style TAB"

    Private Sub radNone_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles radNone.CheckedChanged

        If Not (m_menu Is Nothing) Then
            ' Setting the thickness text fires its TextChanged handler, so frameWidth becomes 0
            ' before the style is stored.
            txtFrameThickness.Text = 0
            m_menu.frameStyle = 0
            CheckControlStates()
        End If
    End Sub

    Private Sub radSimple_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles radSimple.CheckedChanged

        ' A simple frame keeps whatever thickness is already entered.
        If Not (m_menu Is Nothing) Then
            m_menu.frameStyle = 1
            CheckControlStates()
            UpdatePreview()
        End If
    End Sub

    Private Sub rad3D_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles rad3D.CheckedChanged

        If Not (m_menu Is Nothing) Then
            ' A 3D frame always gets thickness 2 through the TextChanged handler, and the
            ' thickness box is then disabled.
            txtFrameThickness.Text = 2
            m_menu.frameStyle = 2
            CheckControlStates()
            UpdatePreview()
        End If
    End Sub

    Private Sub radRootLargest_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles radRootLargest.CheckedChanged

        ' The root and submenu sizing handlers store the mode number that SetMenu reads back. They
        ' recheck the states so that the panels holding the fixed sizes are enabled only when
        ' needed.
        If Not (m_menu Is Nothing) Then
            m_menu.sizingRoot = 0
            CheckControlStates()
        End If
    End Sub

    Private Sub radRootFixed_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles radRootFixed.CheckedChanged

        If Not (m_menu Is Nothing) Then
            m_menu.sizingRoot = 1
            CheckControlStates()
        End If
    End Sub

    Private Sub radRootVariable_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles radRootVariable.CheckedChanged

        If Not (m_menu Is Nothing) Then
            m_menu.sizingRoot = 2
            CheckControlStates()
        End If
    End Sub

    Private Sub radSubLargest_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles radSubLargest.CheckedChanged

        If Not (m_menu Is Nothing) Then
            m_menu.sizingSub = 0
            CheckControlStates()
        End If
    End Sub

    Private Sub radSubFixed_CheckedChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles radSubFixed.CheckedChanged

        If Not (m_menu Is Nothing) Then
            m_menu.sizingSub = 1
            CheckControlStates()
        End If
    End Sub

    Private Sub txtFrameThickness_TextChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles txtFrameThickness.TextChanged
        ' Runs on every keystroke. Empty or non-numeric text makes CInt throw, the exception is
        ' swallowed and the last parsed value remains: typing "1", "12", then "12a" leaves 12.
        Try
            m_menu.frameWidth = CInt(txtFrameThickness.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtRootWidth_TextChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles txtRootWidth.TextChanged
        Try
            m_menu.widthRoot = CInt(txtRootWidth.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtRootHeight_TextChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles txtRootHeight.TextChanged
        Try
            m_menu.heightRoot = CInt(txtRootHeight.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtSubWidth_TextChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles txtSubWidth.TextChanged
        Try
            m_menu.widthSub = CInt(txtSubWidth.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtSubHeight_TextChanged(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles txtSubHeight.TextChanged
        Try
            m_menu.heightSub = CInt(txtSubHeight.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub butFrameColor_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles butFrameColor.Click
        Dim iRed As Integer, iGreen As Integer, iBlue As Integer
        Dim bUseDefault As Boolean
        Dim newColor As Color

        ' Or evaluates both tests. Either missing object ends the handler before the menu is read.
        If (LMWebCreatorCommon.Context.AppCtx.Kernel Is Nothing Or m_menu Is Nothing) Then
            Exit Sub
        End If

        ' The current frame color seeds the chooser. On acceptance, only the RGB values change and
        ' the use-default flag is written back unchanged.
        m_menu.GetFrameColor(iRed, iGreen, iBlue, bUseDefault)
        newColor = Color.FromArgb(iRed, iGreen, iBlue)
        If (KernelUtil.ChooseColor(LMWebCreatorCommon.Context.AppCtx.Kernel, Me.ParentForm, newColor, newColor)) Then
            m_menu.SetFrameColor(newColor.R, newColor.G, newColor.B, bUseDefault)

            ' Update sample
            UpdatePreview()
        End If
    End Sub

    Private Sub UpdatePreview()
        Dim iRed As Integer, iGreen As Integer, iBlue As Integer
        Dim bUseDefault As Boolean

        If Not (m_menu Is Nothing) Then
            m_menu.GetFrameColor(iRed, iGreen, iBlue, bUseDefault)

            ' The preview panel's background shows the menu's stored frame color.
            panFramePreview.BackColor = Color.FromArgb(iRed, iGreen, iBlue)
            panFramePreview.BorderStyle = BorderStyle.None

        End If
    End Sub

    Private Sub FormMenu_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Update sample
        UpdatePreview()
    End Sub

    ''' <summary>
    ''' The item dialog edits the duplicate. Only on OK are its values copied into m_menu and the
    ''' kernel notified, and the duplicate is disposed in both outcomes.
    ''' </summary>
    Private Sub ButItems_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs)

        ' Bring up the items dialog
        Dim dlg As FormItems
        Dim menu2 As CLMMenu
        Dim i As Integer, strRollOverItems() As String
        Dim item As CLMMenuItem
        Dim parser As LMScriptParserPrj11.CLMScriptParser10

        ' Create menu duplicate so user can cancel
        menu2 = CType(m_menu.Duplicate, LMHYPMENUWRP11.CLMMenu)

        dlg = New FormItems(menu2)
        If (dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then

            ' Copy menu to original
            menu2.CopyTo(m_menu)

            ' Get rollovers that need to be hidden
            parser = New LMScriptParserPrj11.CLMScriptParser10Class

            m_menu.GetMenuItemsCount(i)
            ' The end bound is evaluated once before the loop starts, so i can hold the item count
            ' and then serve as the index. A count of 3 runs i from 0 to 2.
            For i = 0 To i - 1
                m_menu.GetMenuItem(i, item)
                ' Builds the item's mouse-enter handler name, for example
                ' "Menu1_Home_OnMouseEnter". The parser lists the rollover objects that this
                ' script function references, and the kernel hides them.
                Dim funcName As String = m_menu.ObjectName & "_" & item.LogicalName & "_" & "OnMouseEnter"
                parser.GetRollOverObjectsInFunction(LMWebCreatorCommon.Context.AppCtx.Kernel.LMScript, funcName, strRollOverItems)
                LMWebCreatorCommon.Context.AppCtx.Kernel.HideVisibleStateToObjects(strRollOverItems)
            Next

            LMWebCreatorCommon.Context.AppCtx.Kernel.ForceEventObjectModified()
            LMWebCreatorCommon.Context.AppCtx.Kernel.ReflectPropertyChange(m_menu.ObjectName)

        End If
        menu2.Dispose()         ' Free the ActiveX obj

    End Sub

    Private Sub txtOffsetX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles txtOffsetX.TextChanged
        Try
            ' Offsets follow the same keystroke pattern: only text that converts to an integer
            ' reaches the menu.
            m_menu.subOffsetX = CInt(txtOffsetX.Text)
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub txtOffsetY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles txtOffsetY.TextChanged
        Try
            m_menu.subOffsetY = CInt(txtOffsetY.Text)
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub chkAutoOpen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles chkAutoOpen.CheckedChanged
        ' Stores the flag as exactly 1 or 0.
        If chkAutoOpen.Checked Then
            m_menu.autoOpenRollOver = 1
        Else
            m_menu.autoOpenRollOver = 0
        End If
    End Sub

    ''' <summary>
    ''' Escape and Enter are acted on only when UcItems1.CanClose is true. Otherwise the function
    ''' ends without a Return, so it yields False, the key is not treated as processed and it
    ''' reaches the item list editor.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Let user edit item name in item listview
        If (keyData = System.Windows.Forms.Keys.Escape) Then
            ' Don't cancel if still editing a node in list view
            If UcItems1.CanClose Then
                ButCancel_Click(Nothing, Nothing)
                Return True
            End If
        ElseIf (keyData = System.Windows.Forms.Keys.Enter) Then
            If UcItems1.CanClose Then
                ' Moving focus to OK first makes the field being left run its Validating handler,
                ' such as the name check, before OK validates.
                ButOk.Focus()
                ButOk_Click(Nothing, Nothing)
                Return True
            End If
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    Private Sub txtPosX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPosX.TextChanged
        Try
            ' The text is assigned through implicit conversion, and a failed conversion is
            ' swallowed, leaving the previous position.
            m_menu.x = txtPosX.Text
        Catch
        End Try
    End Sub

    Private Sub txtPosY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPosY.TextChanged
        Try
            m_menu.y = txtPosY.Text
        Catch
        End Try
    End Sub

    Private Sub butMenuManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butMenuManager.Click
        Dim file As String
        Dim form As LanneTec.FormSelectMenu
        Dim fi As IO.FileInfo

        ' Get current page path
        file = LMWebCreatorCommon.Context.AppCtx.Kernel.GetCurrentPageFilename

        fi = New System.IO.FileInfo(file)

        ' Get selected file in listbox
        form = New LanneTec.FormSelectMenu(LMWebCreatorCommon.Context.AppCtx.Kernel.ScnPath, txtFilename.Text)
        form.ShowDialog(Me)
        If form.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim fi2 As New IO.FileInfo(form.Filename)
            txtFilename.Text = form.Filename
            m_menu.MenuFilename = form.Filename

            ' If file exists then load infos
            If fi2.Exists Then
                m_menu.LoadEx()
                SetMenu(m_menu)
            End If
        End If
    End Sub

    Private Sub Panel7_Paint(sender As Object, e As PaintEventArgs) Handles Panel7.Paint

    End Sub

#End Region  ' Menu Style TAB

End Class
