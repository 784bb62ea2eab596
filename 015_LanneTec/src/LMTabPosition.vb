' Shows and edits the position, size, minimum height, padding, margin, float, clear, display and
' auto-height settings of one kernel object in a WinForms panel. The host calls SetKernel, then
' InitTP to bind an object. InitTP fills the controls from the object, wires the position, padding
' and margin boxes to PropertyReflector instances, and sets which controls are enabled. Each edit
' handler compares the new value with the object, pushes an undo entry through the kernel only
' when the value differs, writes the object and asks the kernel to lay out again. The shared
' m_blnInitDone flag keeps handlers from writing back while controls are being filled.
Imports LMHypKernelWrp11.CLMObject
Imports LMHypKernelWrp11

Partial Public Class LMTabPosition

#Region "private properties"
    ''' <summary>
    ''' Kernel used for undo entries, object lookup and relayout; every edit handler and Refresh go
    ''' through it.
    ''' </summary>
    Private m_kernel As CLMKernel
    ''' <summary>
    ''' Object being edited; handlers read and write it directly, and PropertyReflector reaches it
    ''' through the owning panel.
    ''' </summary>
    Private m_object As CLMObject
    ''' <summary>
    ''' Stays False while InitTP runs, so the CheckedChanged handlers raised when FillControls sets
    ''' radios and check boxes neither push undo entries nor write the object.
    ''' </summary>
    Public m_blnInitDone As Boolean = False

    ''' <summary>
    ''' PropertyReflector instances for the position, padding and margin boxes, rebuilt each time
    ''' InitTP binds a different object.
    ''' </summary>
    Private m_reflectors As New ArrayList

    ''' <summary>
    ''' Enable flags passed to InitTP; ManageStates combines them with the current float and
    ''' auto-height state, and Refresh passes them back unchanged.
    ''' </summary>
    Private m_enableFloating As Boolean
    Private m_enableClear As Boolean
    Private m_enableDisplay As Boolean
    Private m_enableAutoHeight As Boolean
    Private m_enablePadding As Boolean
    Private m_enableMargin As Boolean
    Private m_enableHeight As Boolean
    Private m_enableWidth As Boolean
    Private m_enableXY As Boolean
    ''' <summary>
    ''' When True, width and height edits keep the ratio m_propWsurH, which is width divided by
    ''' height: the height handler sets w = h * ratio and the width handler sets h = w / ratio.
    ''' </summary>
    Public m_proportionnal As Boolean
    Public m_propWsurH As Double
    Private m_gallery43ratio As Boolean

#End Region

#Region "constructor"
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub
#End Region

#Region "public methods"

    ''' <summary>
    ''' Values matched against m_object.floating; FillControls maps three of them to radios, and
    ''' INHERIT has no radio.
    ''' </summary>
    Public Enum FLOAT
        NONE = 0
        LEFT = 1
        RIGHT = 2
        INHERIT = 3
    End Enum

    ''' <summary>
    ''' Values matched against m_object.clear by FillControls and written by the clear radio
    ''' handlers.
    ''' </summary>
    Public Enum CLEAR
        NONE = 0
        LEFT = 1
        RIGHT = 2
        BOTH = 3
    End Enum

    ''' <summary>
    ''' Values matched against m_object.display; any other stored value leaves both display radios
    ''' as they were.
    ''' </summary>
    Public Enum DISPLAY
        NONE = 0
        INLINE = 1
    End Enum

    ''' <summary>
    ''' Must run before any edit or Refresh, since those paths call m_kernel without checking it.
    ''' </summary>
    Public Sub SetKernel(ByVal k As CLMKernel)
        m_kernel = k
    End Sub

    ''' <summary>
    ''' Binds the panel to obj with the given enable flags. When obj is the object already bound, or
    ''' Nothing, it only refills the controls and re-evaluates enabled states, keeping the old flags
    ''' and reflectors. The optional height, width and XY flags default to enabled, and proportional
    ''' sizing defaults to off.
    ''' </summary>
    Public Sub InitTP(ByVal obj As CLMObject, _
    ByVal enableFloating As Boolean, _
    ByVal enableClear As Boolean, _
    ByVal enableDisplay As Boolean, _
    ByVal enableAutoHeight As Boolean, _
    ByVal enablePadding As Boolean, _
    ByVal enableMargin As Boolean, _
    Optional ByVal enableHeight As Boolean = True, _
    Optional ByVal enableWidth As Boolean = True, _
    Optional ByVal enableXY As Boolean = True, _
    Optional ByVal proportionnal As Boolean = False, _
    Optional ByVal propWsurH As Double = 0)

        ' Cleared first so that radios and check boxes set while filling do not trigger writes;
        ' both exit paths set it back to True.
        m_blnInitDone = False

        If (m_object Is obj) Or (obj Is Nothing) Then
            FillControls()
            ManageStates()
            m_blnInitDone = True
            Exit Sub
        End If

        m_object = obj

        m_enableFloating = enableFloating
        m_enableClear = enableClear
        m_enableDisplay = enableDisplay
        m_enableAutoHeight = enableAutoHeight
        m_enablePadding = enablePadding
        m_enableMargin = enableMargin

        m_enableHeight = enableHeight
        m_enableWidth = enableWidth
        m_enableXY = enableXY

        m_proportionnal = proportionnal
        m_propWsurH = propWsurH


        If m_object.dllname = "LMGAL.DLL" Then
            m_gallery43ratio = True
        Else
            m_gallery43ratio = False
        End If

        ' These enable settings are provisional. The width block below overrides txtPosLeft,
        ' FillControls reapplies the position rule to both position boxes, and ManageStates then
        ' sets the width, left and height boxes again.
        If Not m_enableXY Or m_object.floating <> 0 Then
            txtPosLeft.Enabled = False
            txtPosTop.Enabled = False
        Else
            txtPosLeft.Enabled = True
            txtPosTop.Enabled = True
        End If

        If m_object.IsFullWidth And Not LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
            txtPosWidth.Enabled = False
            txtPosLeft.Enabled = False
        Else
            txtPosWidth.Enabled = m_enableWidth
            txtPosLeft.Enabled = m_enableWidth
        End If

        ' chkAutoHeight still holds the previously shown value here, because FillControls has not
        ' run yet; ManageStates evaluates this rule again after the fill.
        If m_enableAutoHeight Then
            txtPosHeight.Enabled = m_enableHeight And Not chkAutoHeight.Checked
        Else
            txtPosHeight.Enabled = m_enableHeight
        End If

        FillControls()

        'remove old controls
        For Each reflector As PropertyReflector In m_reflectors
            ' Destroy sets each old reflector's WithEvents control to Nothing, which detaches its
            ' handlers. Without that step, the old and new reflectors would both handle every key
            ' and focus loss on the same box.
            reflector.Destroy()
        Next
        m_reflectors.Clear()

        'create interface between form and properties
        m_reflectors.Add(New PropertyReflector(Me, "y", txtPosTop, False))
        m_reflectors.Add(New PropertyReflector(Me, "x", txtPosLeft, False))
        m_reflectors.Add(New PropertyReflector(Me, "padding", txtPaddingAll, True))
        m_reflectors.Add(New PropertyReflector(Me, "padding_top", txtPaddingTop, True))
        m_reflectors.Add(New PropertyReflector(Me, "padding_left", txtPaddingLeft, True))
        m_reflectors.Add(New PropertyReflector(Me, "padding_bottom", txtPaddingBottom, True))
        m_reflectors.Add(New PropertyReflector(Me, "padding_right", txtPaddingRight, True))
        m_reflectors.Add(New PropertyReflector(Me, "margin", txtMarginAll, False))
        m_reflectors.Add(New PropertyReflector(Me, "margin_top", txtMarginTop, False))
        m_reflectors.Add(New PropertyReflector(Me, "margin_left", txtMarginLeft, False))
        m_reflectors.Add(New PropertyReflector(Me, "margin_bottom", txtMarginBottom, False))
        m_reflectors.Add(New PropertyReflector(Me, "margin_right", txtMarginRight, False))

        ' Runs after FillControls so the enable rules see the radios and auto-height box filled
        ' from the new object.
        ManageStates()

        m_blnInitDone = True

    End Sub

    ''' <summary>
    ''' Re-reads the object from the kernel by name and re-runs InitTP with the stored flags. If the
    ''' kernel returns the same instance, InitTP only refills the controls; a different instance
    ''' rebinds the panel and rebuilds the reflectors. Any exception, including a failed lookup, is
    ''' ignored and the panel keeps its contents.
    ''' </summary>
    Public Overloads Sub Refresh()

        If Not m_object Is Nothing Then
            Dim obj As CLMObject
            Try
                m_kernel.GetObjectFromName(m_object.objectname, obj)
                InitTP(obj, m_enableFloating, m_enableClear, m_enableDisplay, m_enableAutoHeight, m_enablePadding, m_enableMargin, m_enableHeight, m_enableWidth, m_enableXY, m_proportionnal, m_propWsurH)
            Catch ex As Exception

            End Try
        End If
    End Sub

#End Region

#Region "Position - size"
    ''' <summary>
    ''' Converts the typed width into an element width and applies it. The current full-size
    ''' geometry is fetched first so that the reverse conversion receives the unchanged left, top
    ''' and height along with the new width. Non-numeric text makes CInt throw, and the catch leaves
    ''' both the object and the typed text as they are.
    ''' </summary>
    Private Sub txtPosWidth_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPosWidth.LostFocus

        Dim dummya, dummyb, dummyw, dummyh As Integer

        Try

            'Get old width and height
            m_object.CalculElementToFullSize(0, 0, 0, 0, dummya, dummyb, dummyw, dummyh)

            'Get new width and height
            m_object.CalculFullSizeToElement(dummya, dummyb, CInt(txtPosWidth.Text), dummyh, dummya, dummyb, dummyw, dummyh)

            ' Only a real change pushes undo and relayouts, so leaving the box without editing
            ' records nothing.
            If m_object.w <> dummyw Then
                m_kernel.PushUndoModifyObject(m_object, False)

                If m_proportionnal Then
                    m_object.w = dummyw
                    ' Example: with ratio 1.5 and a new element width of 300, height becomes
                    ' CInt(300 / 1.5) = 200. CInt rounds halves to even, so with ratio 2 a width
                    ' of 301 gives 150. The object is then converted again so the height box shows
                    ' the full-size form of the new height.
                    m_object.h = CInt(dummyw * 1 / m_propWsurH)
                    m_object.CalculElementToFullSize(0, 0, 0, 0, dummya, dummyb, dummyw, dummyh)
                    txtPosHeight.Text = dummyh
                Else
                    m_object.w = dummyw
                End If
                m_kernel.ReflectSizeChange(m_object.objectname)

                ' Relayout is requested when the object floats or has children.
                If m_object.floating <> FLOAT.NONE Or m_object.ChildCount > 0 Then
                    m_kernel.PlaceFloatingBoxs()
                End If
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Enter applies the width at once. Escape restores the box from the object's current full-size
    ''' width and moves the caret to the end.
    ''' </summary>
    Private Sub txtPosWidth_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPosWidth.KeyUp
        If e.KeyCode = Keys.Enter Then
            'refresh content, == VALIDATION
            txtPosWidth_LostFocus(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            Dim dummya, dummyb, dummyw, dummyh As Integer
            m_object.CalculElementToFullSize(0, 0, 0, 0, dummya, dummyb, dummyw, dummyh)
            txtPosWidth.Text = dummyw.ToString
            txtPosWidth.SelectionStart = txtPosWidth.Text.Length
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the width handler for height. In proportional mode the width is recomputed as height
    ''' times the ratio; for example, height 200 with ratio 1.5 gives width 300. Unlike the width
    ''' handler, it relayouts only for floating objects, not for objects that have children.
    ''' </summary>
    Private Sub txtPosHeight_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPosHeight.LostFocus

        Dim dummya, dummyb, dummyw, dummyh As Integer

        Try

            'Get old width and height
            m_object.CalculElementToFullSize(0, 0, 0, 0, dummya, dummyb, dummyw, dummyh)

            'Get new width and height
            m_object.CalculFullSizeToElement(dummya, dummyb, dummyw, CInt(txtPosHeight.Text), dummya, dummyb, dummyw, dummyh)

            If m_object.h <> dummyh Then
                m_kernel.PushUndoModifyObject(m_object, False)
                If m_proportionnal Then
                    m_object.w = CInt(dummyh * m_propWsurH)
                    m_object.h = dummyh
                    m_object.CalculElementToFullSize(0, 0, 0, 0, dummya, dummyb, dummyw, dummyh)
                    txtPosWidth.Text = dummyw
                Else
                    m_object.h = dummyh
                End If

                m_kernel.ReflectSizeChange(m_object.objectname)

                If m_object.floating <> FLOAT.NONE Then
                    m_kernel.PlaceFloatingBoxs()
                End If
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Enter applies the height; Escape reverts the box to the object's full-size height.
    ''' </summary>
    Private Sub txtPosHeight_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPosHeight.KeyUp
        If e.KeyCode = Keys.Enter Then
            txtPosHeight_LostFocus(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            Dim dummya, dummyb, dummyw, dummyh As Integer
            m_object.CalculElementToFullSize(0, 0, 0, 0, dummya, dummyb, dummyw, dummyh)
            txtPosHeight.Text = dummyh.ToString
            txtPosHeight.SelectionStart = txtPosHeight.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Escape shows min_height directly, without the full-size conversion used for width and
    ''' height.
    ''' </summary>
    Private Sub txtPosMinHeight_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPosMinHeight.KeyUp
        If e.KeyCode = Keys.Enter Then
            'refresh content, == VALIDATION
            txtPosMinHeight_LostFocus(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            txtPosMinHeight.Text = m_object.min_height
            txtPosMinHeight.SelectionStart = txtPosMinHeight.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' Min height is stored as typed, with no conversion. Any change pushes undo and always
    ''' relayouts, whether or not the object floats. Non-numeric text is dropped by the catch.
    ''' </summary>
    Private Sub txtPosMinHeight_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPosMinHeight.LostFocus
        Try
            If m_object.min_height <> CInt(txtPosMinHeight.Text) Then
                m_kernel.PushUndoModifyObject(m_object, False)
                m_object.min_height = CInt(txtPosMinHeight.Text)
                m_kernel.PlaceFloatingBoxs()
            End If
        Catch

        End Try
    End Sub

#End Region

#Region "states managment"

    ''' <summary>
    ''' Sets Enabled on the controls from the InitTP flags and the current control state. Display,
    ''' clear and margin controls need a float radio other than none to be checked. The min-height
    ''' box needs auto-height ticked, and the height box is locked while auto-height is ticked.
    ''' Because it reads the radios, it must run after FillControls or after a radio change.
    ''' </summary>
    Private Sub ManageStates()
        Dim isInflated As Boolean = Not radFloatNone.Checked

        radFloatNone.Enabled = m_enableFloating
        radFloatLeft.Enabled = m_enableFloating
        radFloatRight.Enabled = m_enableFloating

        radDisplayNone.Enabled = m_enableDisplay And isInflated
        radDisplayInline.Enabled = m_enableDisplay And isInflated

        radClearNone.Enabled = m_enableClear And isInflated
        radClearLeft.Enabled = m_enableClear And isInflated
        radClearRight.Enabled = m_enableClear And isInflated
        radClearBoth.Enabled = m_enableClear And isInflated

        chkAutoHeight.Enabled = m_enableAutoHeight

        txtPosMinHeight.Enabled = m_enableAutoHeight And chkAutoHeight.Checked

        ' This repeats the width rule from InitTP and runs after it. txtPosLeft also keeps the XY
        ' rule, so it stays disabled when position editing is off or the object floats.
        If m_object.IsFullWidth And Not LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
            txtPosWidth.Enabled = False
            txtPosLeft.Enabled = False
        Else
            txtPosWidth.Enabled = m_enableWidth
            txtPosLeft.Enabled = m_enableWidth And m_enableXY And m_object.floating = FLOAT.NONE
        End If

        If m_enableAutoHeight Then
            txtPosHeight.Enabled = m_enableHeight And Not chkAutoHeight.Checked
        Else
            txtPosHeight.Enabled = m_enableHeight
        End If

        panPadding.Enabled = m_enablePadding
        panMargin.Enabled = m_enableMargin And Not radFloatNone.Checked

    End Sub

    ''' <summary>
    ''' Copies the object into the controls. Position and size go through the full-size conversion
    ''' with zero inputs; min height, padding and margin are shown as raw values; display, clear and
    ''' float are set on their radios. Stored values outside the enum cases leave the radios
    ''' unchanged.
    ''' </summary>
    Private Sub FillControls()
        Dim x, y, w, h As Integer

        m_object.CalculElementToFullSize(0, 0, 0, 0, x, y, w, h)

        txtPosTop.Text = y.ToString
        txtPosLeft.Text = x.ToString

        ' Position boxes are editable only with XY editing on and no float. For the top box this
        ' setting is final, since ManageStates does not touch it.
        If Not m_enableXY Or m_object.floating <> FLOAT.NONE Then
            txtPosLeft.Enabled = False
            txtPosTop.Enabled = False
        Else
            txtPosLeft.Enabled = True
            txtPosTop.Enabled = True
        End If

        txtPosWidth.Text = w
        txtPosHeight.Text = h
        txtPosMinHeight.Text = m_object.min_height

        txtPaddingAll.Text = m_object.padding.ToString
        txtPaddingTop.Text = m_object.padding_top.ToString
        txtPaddingLeft.Text = m_object.padding_left.ToString
        txtPaddingBottom.Text = m_object.padding_bottom.ToString
        txtPaddingRight.Text = m_object.padding_right.ToString


        txtMarginAll.Text = m_object.margin.ToString
        txtMarginTop.Text = m_object.margin_top.ToString
        txtMarginLeft.Text = m_object.margin_left.ToString
        txtMarginBottom.Text = m_object.margin_bottom.ToString
        txtMarginRight.Text = m_object.margin_right.ToString

        Select Case m_object.display
            Case DISPLAY.NONE
                radDisplayNone.Checked = True
            Case DISPLAY.INLINE
                radDisplayInline.Checked = True
        End Select

        Select Case m_object.clear
            Case CLEAR.NONE
                radClearNone.Checked = True
            Case CLEAR.LEFT
                radClearLeft.Checked = True
            Case CLEAR.RIGHT
                radClearRight.Checked = True
            Case CLEAR.BOTH
                radClearBoth.Checked = True
        End Select

        Select Case m_object.floating
            Case FLOAT.NONE
                radFloatNone.Checked = True
            Case FLOAT.LEFT
                radFloatLeft.Checked = True
            Case FLOAT.RIGHT
                radFloatRight.Checked = True
            ' INHERIT has no radio, so a message box is shown and the float radios keep their
            ' previous state.
            Case FLOAT.INHERIT
                MsgBox("FLOAT VALUE NOT HANLDED: INHERIT")
        End Select

        ' If this changes the box, chkAutoHeight_CheckedChanged runs but writes nothing, because
        ' m_blnInitDone is False during filling.
        chkAutoHeight.Checked = m_object.autoheight

        ' The can-be-parent panel is shown only for objects whose dll name starts with the prefix
        ' tested here; it is also moved to the front or back of the z-order.
        If m_object.dllname.StartsWith("LMBOX") Then
            PanelParent.Visible = True
            PanelParent.BringToFront()
            ' This assignment can raise chkCanBeParent_CheckedChanged, which has no m_blnInitDone
            ' check and writes the same value back to the object.
            chkCanBeParent.Checked = m_object.IsCanBeParent
        Else
            PanelParent.Visible = False
            PanelParent.SendToBack()
        End If

    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the radio losing the check and for the radio gaining it, so
    ''' only the newly checked radio writes. Comparing with the object avoids an undo entry when
    ''' nothing changed. ManageStates runs even after an exception so that dependent controls follow
    ''' the radio.
    ''' </summary>
    Private Sub radFloatNone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radFloatNone.CheckedChanged
        If m_blnInitDone Then
            Try
                If radFloatNone.Checked Then
                    If m_object.floating <> FLOAT.NONE Then
                        m_kernel.PushUndoModifyObject(m_object, False)
                        m_object.floating = FLOAT.NONE
                        ' ReflectSizeChange runs before PlaceFloatingBoxs, the same order used by
                        ' the size handlers.
                        m_kernel.ReflectSizeChange(m_object.objectname)
                        m_kernel.PlaceFloatingBoxs()
                    End If
                End If
            Catch

            End Try
            ManageStates()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as radFloatNone_CheckedChanged, for the left float value.
    ''' </summary>
    Private Sub radFloatLeft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radFloatLeft.CheckedChanged
        If m_blnInitDone Then
            Try

                If radFloatLeft.Checked Then
                    If m_object.floating <> FLOAT.LEFT Then
                        m_kernel.PushUndoModifyObject(m_object, False)
                        m_object.floating = FLOAT.LEFT
                        m_kernel.ReflectSizeChange(m_object.objectname)
                        m_kernel.PlaceFloatingBoxs()
                    End If

                End If

            Catch

            End Try
            ManageStates()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as radFloatNone_CheckedChanged, for the right float value.
    ''' </summary>
    Private Sub radFloatRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radFloatRight.CheckedChanged
        If m_blnInitDone Then
            Try
                If radFloatRight.Checked Then
                    If m_object.floating <> FLOAT.RIGHT Then
                        m_kernel.PushUndoModifyObject(m_object, False)
                        m_object.floating = FLOAT.RIGHT
                        m_kernel.ReflectSizeChange(m_object.objectname)
                        m_kernel.PlaceFloatingBoxs()
                    End If
                End If
            Catch
            End Try
            ManageStates()
        End If
    End Sub

    ''' <summary>
    ''' A display change pushes undo and writes the object, but relayouts only for floating objects.
    ''' ManageStates is not called, since no enable rule reads the display radios.
    ''' </summary>
    Private Sub radDisplayNone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDisplayNone.CheckedChanged
        If m_blnInitDone Then
            Try
                If radDisplayNone.Checked Then
                    If m_object.display <> DISPLAY.NONE Then
                        m_kernel.PushUndoModifyObject(m_object, False)
                        m_object.display = DISPLAY.NONE

                        If m_object.floating <> FLOAT.NONE Then
                            m_kernel.PlaceFloatingBoxs()
                        End If

                    End If

                End If
            Catch

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as radDisplayNone_CheckedChanged, for the inline value.
    ''' </summary>
    Private Sub radDisplayInline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDisplayInline.CheckedChanged
        If m_blnInitDone Then
            Try
                If radDisplayInline.Checked Then
                    If m_object.display <> DISPLAY.INLINE Then
                        m_kernel.PushUndoModifyObject(m_object, False)
                        m_object.display = DISPLAY.INLINE
                        If m_object.floating <> FLOAT.NONE Then
                            m_kernel.PlaceFloatingBoxs()
                        End If
                    End If
                End If
            Catch

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clear handlers follow the display pattern: only the newly checked radio writes, only on an
    ''' actual change, and relayout happens only when the object floats.
    ''' </summary>
    Private Sub radClearNone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radClearNone.CheckedChanged
        If m_blnInitDone Then
            Try
                If radClearNone.Checked Then
                    If m_object.clear <> CLEAR.NONE Then
                        m_kernel.PushUndoModifyObject(m_object, False)
                        m_object.clear = CLEAR.NONE
                        If m_object.floating <> FLOAT.NONE Then
                            m_kernel.PlaceFloatingBoxs()
                        End If
                    End If
                End If
            Catch

            End Try
        End If
    End Sub

    Private Sub radClearLeft_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radClearLeft.CheckedChanged
        If m_blnInitDone Then
            Try
                If radClearLeft.Checked Then
                    If m_object.clear <> CLEAR.LEFT Then
                        m_kernel.PushUndoModifyObject(m_object, False)
                        m_object.clear = CLEAR.LEFT
                        If m_object.floating <> FLOAT.NONE Then
                            m_kernel.PlaceFloatingBoxs()
                        End If
                    End If
                End If
            Catch

            End Try
        End If
    End Sub

    Private Sub radClearRight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radClearRight.CheckedChanged
        If m_blnInitDone Then
            Try
                If radClearRight.Checked Then
                    If m_object.clear <> CLEAR.RIGHT Then
                        m_kernel.PushUndoModifyObject(m_object, False)
                        m_object.clear = CLEAR.RIGHT
                        If m_object.floating <> FLOAT.NONE Then
                            m_kernel.PlaceFloatingBoxs()
                        End If
                    End If
                End If
            Catch

            End Try
        End If
    End Sub

    Private Sub radClearBoth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radClearBoth.CheckedChanged
        If m_blnInitDone Then
            Try
                If radClearBoth.Checked Then
                    If m_object.clear <> CLEAR.BOTH Then
                        m_kernel.PushUndoModifyObject(m_object, False)
                        m_object.clear = CLEAR.BOTH
                        If m_object.floating <> FLOAT.NONE Then
                            m_kernel.PlaceFloatingBoxs()
                        End If
                    End If
                End If
            Catch

            End Try
        End If
    End Sub

#End Region

#Region "inherited functions"
    ''' <summary>
    ''' Converts element geometry supplied by the caller to full size and shows it in the four
    ''' boxes. It does not touch the object, push undo or relayout, so the values only take effect
    ''' if a box's own handler later applies them.
    ''' </summary>
    Public Sub ModifyObjectSizeAndPos(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        Dim dummya, dummyb, dummyw, dummyh As Integer

        m_object.CalculElementToFullSize(x, y, w, h, dummya, dummyb, dummyw, dummyh)
        txtPosLeft.Text = dummya
        txtPosTop.Text = dummyb
        txtPosWidth.Text = dummyw
        txtPosHeight.Text = dummyh
    End Sub

#End Region

#Region "private functions"
    ''' <summary>
    ''' Unlike the radio handlers, this pushes an undo entry without comparing with the old value.
    ''' ManageStates runs before relayout so the height and min-height boxes switch their enabled
    ''' state at once.
    ''' </summary>
    Private Sub chkAutoHeight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoHeight.CheckedChanged
        If m_blnInitDone Then
            Try
                m_kernel.PushUndoModifyObject(m_object, False)

                m_object.autoheight = chkAutoHeight.Checked

                ManageStates()

                m_kernel.PlaceFloatingBoxs()
            Catch

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Writes straight to the object on every change, including changes made by FillControls, with
    ''' no undo entry and no relayout.
    ''' </summary>
    Private Sub chkCanBeParent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCanBeParent.CheckedChanged
        m_object.IsCanBeParent = chkCanBeParent.Checked
    End Sub

#End Region

#Region "properties reflectors"

    ''' <summary>
    ''' Binds one text box to one integer property of the panel's object by name, using late-bound
    ''' CallByName, so a single class serves the position, padding and margin boxes. Enter or focus
    ''' loss applies the text, and Escape reverts it.
    ''' </summary>
    Private Class PropertyReflector
        Private m_tabposition As LMTabPosition
        Private m_propname As String
        Private m_forPadding As Boolean

        ''' <summary>
        ''' Because the field is WithEvents, the handlers below attach when a box is assigned and
        ''' detach when Destroy sets the field to Nothing.
        ''' </summary>
        Private WithEvents m_control As TextBox

        ''' <summary>
        ''' Shows the raw property value, not the full-size conversion, and moves the caret to the
        ''' end.
        ''' </summary>
        Private Sub ResetValue()
            m_control.Text = CallByName(m_tabposition.m_object, m_propname, CallType.Get)
            m_control.SelectionStart = m_control.Text.Length
        End Sub

        ''' <summary>
        ''' Applies the text when its integer value differs from the property, pushing undo first.
        ''' For padding, it relayouts when the object has children and otherwise reflects its size;
        ''' for position and margin, it relayouts when the object floats and otherwise reflects
        ''' size. ResetValue then runs in every case, so text that makes CInt throw is replaced by
        ''' the stored value, and valid text is normalised, for example " 07" becomes "7".
        ''' </summary>
        Private Sub ApplyChangeInt(ByVal tbox As TextBox, ByVal propname As String)
            Try
                If CInt(CallByName(m_tabposition.m_object, propname, CallType.Get)) <> CInt(tbox.Text) Then
                    m_tabposition.m_kernel.PushUndoModifyObject(m_tabposition.m_object, False)
                    CallByName(m_tabposition.m_object, propname, CallType.Let, CInt(tbox.Text))

                    If m_forPadding Then
                        If m_tabposition.m_object.ChildCount > 0 Then
                            m_tabposition.m_kernel.PlaceFloatingBoxs()
                        Else
                            m_tabposition.m_kernel.ReflectSizeChange(m_tabposition.m_object.objectname)
                        End If
                    Else
                        If m_tabposition.m_object.floating <> FLOAT.NONE Then
                            m_tabposition.m_kernel.PlaceFloatingBoxs()
                        Else
                            m_tabposition.m_kernel.ReflectSizeChange(m_tabposition.m_object.objectname)
                        End If
                    End If
                End If
            Catch

            End Try
            ResetValue()
        End Sub

        Private Sub m_control_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_control.KeyUp
            If e.KeyCode = Keys.Enter Then
                'refresh content, == VALIDATION
                ApplyChangeInt(m_control, m_propname)
                m_control.SelectionStart = m_control.Text.Length
            End If
            If e.KeyCode = Keys.Escape Then
                ResetValue()
            End If
        End Sub

        Private Sub m_control_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_control.LostFocus
            ApplyChangeInt(m_control, m_propname)
        End Sub

        ''' <summary>
        ''' ctrl must be a TextBox, since assigning it to the TextBox field converts it, and that
        ''' conversion fails for any other control.
        ''' </summary>
        Public Sub New(ByVal tab As LMTabPosition, ByVal propname As String, ByVal ctrl As Control, ByVal forPadding As Boolean)
            m_tabposition = tab
            m_propname = propname
            m_control = ctrl
            m_forPadding = forPadding
        End Sub

        ''' <summary>
        ''' Called by InitTP before the list is cleared. Setting m_control to Nothing detaches the
        ''' handlers, so this reflector stops reacting to its box.
        ''' </summary>
        Public Sub Destroy()
            m_tabposition = Nothing
            m_propname = Nothing
            m_control = Nothing
            m_forPadding = False
        End Sub

    End Class

#End Region

End Class
