<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LMTabPosition
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LMTabPosition))
        Me.txtPosTop = New System.Windows.Forms.TextBox()
        Me.txtPosHeight = New System.Windows.Forms.TextBox()
        Me.txtPosLeft = New System.Windows.Forms.TextBox()
        Me.LX = New System.Windows.Forms.Label()
        Me.LY = New System.Windows.Forms.Label()
        Me.txtPosWidth = New System.Windows.Forms.TextBox()
        Me.LabelSizePosition = New System.Windows.Forms.Label()
        Me.LmShadowLine2 = New LMUtilRes11.LMShadowLine()
        Me.PW = New System.Windows.Forms.Label()
        Me.PH = New System.Windows.Forms.Label()
        Me.txtMarginTop = New System.Windows.Forms.TextBox()
        Me.txtMarginRight = New System.Windows.Forms.TextBox()
        Me.txtMarginLeft = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMarginBottom = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LmShadowLine1 = New LMUtilRes11.LMShadowLine()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtPaddingTop = New System.Windows.Forms.TextBox()
        Me.txtPaddingRight = New System.Windows.Forms.TextBox()
        Me.txtPaddingLeft = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtPaddingBottom = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LmShadowLine3 = New LMUtilRes11.LMShadowLine()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkAutoHeight = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PanelParent = New System.Windows.Forms.Panel()
        Me.chkCanBeParent = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtPosMinHeight = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.radDisplayNone = New System.Windows.Forms.RadioButton()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.radDisplayInline = New System.Windows.Forms.RadioButton()
        Me.panMargin = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtMarginAll = New System.Windows.Forms.TextBox()
        Me.panPadding = New System.Windows.Forms.Panel()
        Me.lblwhatever = New System.Windows.Forms.Label()
        Me.txtPaddingAll = New System.Windows.Forms.TextBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.radFloatNone = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.radFloatRight = New System.Windows.Forms.RadioButton()
        Me.radFloatLeft = New System.Windows.Forms.RadioButton()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LmShadowLine4 = New LMUtilRes11.LMShadowLine()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.radClearBoth = New System.Windows.Forms.RadioButton()
        Me.radClearRight = New System.Windows.Forms.RadioButton()
        Me.radClearLeft = New System.Windows.Forms.RadioButton()
        Me.radClearNone = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.PanelParent.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.panMargin.SuspendLayout()
        Me.panPadding.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPosTop
        '
        resources.ApplyResources(Me.txtPosTop, "txtPosTop")
        Me.txtPosTop.Name = "txtPosTop"
        '
        'txtPosHeight
        '
        resources.ApplyResources(Me.txtPosHeight, "txtPosHeight")
        Me.txtPosHeight.Name = "txtPosHeight"
        '
        'txtPosLeft
        '
        resources.ApplyResources(Me.txtPosLeft, "txtPosLeft")
        Me.txtPosLeft.Name = "txtPosLeft"
        '
        'LX
        '
        resources.ApplyResources(Me.LX, "LX")
        Me.LX.Name = "LX"
        '
        'LY
        '
        resources.ApplyResources(Me.LY, "LY")
        Me.LY.Name = "LY"
        '
        'txtPosWidth
        '
        resources.ApplyResources(Me.txtPosWidth, "txtPosWidth")
        Me.txtPosWidth.Name = "txtPosWidth"
        '
        'LabelSizePosition
        '
        resources.ApplyResources(Me.LabelSizePosition, "LabelSizePosition")
        Me.LabelSizePosition.Name = "LabelSizePosition"
        '
        'LmShadowLine2
        '
        resources.ApplyResources(Me.LmShadowLine2, "LmShadowLine2")
        Me.LmShadowLine2.Name = "LmShadowLine2"
        '
        'PW
        '
        resources.ApplyResources(Me.PW, "PW")
        Me.PW.Name = "PW"
        '
        'PH
        '
        resources.ApplyResources(Me.PH, "PH")
        Me.PH.Name = "PH"
        '
        'txtMarginTop
        '
        resources.ApplyResources(Me.txtMarginTop, "txtMarginTop")
        Me.txtMarginTop.Name = "txtMarginTop"
        '
        'txtMarginRight
        '
        resources.ApplyResources(Me.txtMarginRight, "txtMarginRight")
        Me.txtMarginRight.Name = "txtMarginRight"
        '
        'txtMarginLeft
        '
        resources.ApplyResources(Me.txtMarginLeft, "txtMarginLeft")
        Me.txtMarginLeft.Name = "txtMarginLeft"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtMarginBottom
        '
        resources.ApplyResources(Me.txtMarginBottom, "txtMarginBottom")
        Me.txtMarginBottom.Name = "txtMarginBottom"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'LmShadowLine1
        '
        resources.ApplyResources(Me.LmShadowLine1, "LmShadowLine1")
        Me.LmShadowLine1.Name = "LmShadowLine1"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'txtPaddingTop
        '
        resources.ApplyResources(Me.txtPaddingTop, "txtPaddingTop")
        Me.txtPaddingTop.Name = "txtPaddingTop"
        '
        'txtPaddingRight
        '
        resources.ApplyResources(Me.txtPaddingRight, "txtPaddingRight")
        Me.txtPaddingRight.Name = "txtPaddingRight"
        '
        'txtPaddingLeft
        '
        resources.ApplyResources(Me.txtPaddingLeft, "txtPaddingLeft")
        Me.txtPaddingLeft.Name = "txtPaddingLeft"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'txtPaddingBottom
        '
        resources.ApplyResources(Me.txtPaddingBottom, "txtPaddingBottom")
        Me.txtPaddingBottom.Name = "txtPaddingBottom"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'LmShadowLine3
        '
        resources.ApplyResources(Me.LmShadowLine3, "LmShadowLine3")
        Me.LmShadowLine3.Name = "LmShadowLine3"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'chkAutoHeight
        '
        resources.ApplyResources(Me.chkAutoHeight, "chkAutoHeight")
        Me.chkAutoHeight.Name = "chkAutoHeight"
        Me.chkAutoHeight.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.PanelParent)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.txtPosMinHeight)
        Me.Panel1.Controls.Add(Me.chkAutoHeight)
        Me.Panel1.Controls.Add(Me.LabelSizePosition)
        Me.Panel1.Controls.Add(Me.PH)
        Me.Panel1.Controls.Add(Me.PW)
        Me.Panel1.Controls.Add(Me.LmShadowLine2)
        Me.Panel1.Controls.Add(Me.txtPosWidth)
        Me.Panel1.Controls.Add(Me.LY)
        Me.Panel1.Controls.Add(Me.LX)
        Me.Panel1.Controls.Add(Me.txtPosLeft)
        Me.Panel1.Controls.Add(Me.txtPosHeight)
        Me.Panel1.Controls.Add(Me.txtPosTop)
        Me.Panel1.Name = "Panel1"
        '
        'PanelParent
        '
        resources.ApplyResources(Me.PanelParent, "PanelParent")
        Me.PanelParent.Controls.Add(Me.chkCanBeParent)
        Me.PanelParent.Name = "PanelParent"
        '
        'chkCanBeParent
        '
        resources.ApplyResources(Me.chkCanBeParent, "chkCanBeParent")
        Me.chkCanBeParent.Name = "chkCanBeParent"
        Me.chkCanBeParent.UseVisualStyleBackColor = True
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'txtPosMinHeight
        '
        resources.ApplyResources(Me.txtPosMinHeight, "txtPosMinHeight")
        Me.txtPosMinHeight.Name = "txtPosMinHeight"
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.radDisplayNone)
        Me.Panel2.Controls.Add(Me.Label15)
        Me.Panel2.Controls.Add(Me.radDisplayInline)
        Me.Panel2.Name = "Panel2"
        '
        'radDisplayNone
        '
        resources.ApplyResources(Me.radDisplayNone, "radDisplayNone")
        Me.radDisplayNone.Name = "radDisplayNone"
        Me.radDisplayNone.TabStop = True
        Me.radDisplayNone.UseVisualStyleBackColor = True
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'radDisplayInline
        '
        resources.ApplyResources(Me.radDisplayInline, "radDisplayInline")
        Me.radDisplayInline.Name = "radDisplayInline"
        Me.radDisplayInline.TabStop = True
        Me.radDisplayInline.UseVisualStyleBackColor = True
        '
        'panMargin
        '
        resources.ApplyResources(Me.panMargin, "panMargin")
        Me.panMargin.Controls.Add(Me.Label12)
        Me.panMargin.Controls.Add(Me.txtMarginAll)
        Me.panMargin.Controls.Add(Me.Label3)
        Me.panMargin.Controls.Add(Me.Label5)
        Me.panMargin.Controls.Add(Me.Label4)
        Me.panMargin.Controls.Add(Me.LmShadowLine1)
        Me.panMargin.Controls.Add(Me.txtMarginBottom)
        Me.panMargin.Controls.Add(Me.Label2)
        Me.panMargin.Controls.Add(Me.Label1)
        Me.panMargin.Controls.Add(Me.txtMarginLeft)
        Me.panMargin.Controls.Add(Me.txtMarginRight)
        Me.panMargin.Controls.Add(Me.txtMarginTop)
        Me.panMargin.Name = "panMargin"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'txtMarginAll
        '
        resources.ApplyResources(Me.txtMarginAll, "txtMarginAll")
        Me.txtMarginAll.Name = "txtMarginAll"
        '
        'panPadding
        '
        resources.ApplyResources(Me.panPadding, "panPadding")
        Me.panPadding.Controls.Add(Me.lblwhatever)
        Me.panPadding.Controls.Add(Me.Label8)
        Me.panPadding.Controls.Add(Me.txtPaddingAll)
        Me.panPadding.Controls.Add(Me.Label10)
        Me.panPadding.Controls.Add(Me.Label9)
        Me.panPadding.Controls.Add(Me.LmShadowLine3)
        Me.panPadding.Controls.Add(Me.txtPaddingBottom)
        Me.panPadding.Controls.Add(Me.Label7)
        Me.panPadding.Controls.Add(Me.Label6)
        Me.panPadding.Controls.Add(Me.txtPaddingLeft)
        Me.panPadding.Controls.Add(Me.txtPaddingTop)
        Me.panPadding.Controls.Add(Me.txtPaddingRight)
        Me.panPadding.Name = "panPadding"
        '
        'lblwhatever
        '
        resources.ApplyResources(Me.lblwhatever, "lblwhatever")
        Me.lblwhatever.Name = "lblwhatever"
        '
        'txtPaddingAll
        '
        resources.ApplyResources(Me.txtPaddingAll, "txtPaddingAll")
        Me.txtPaddingAll.Name = "txtPaddingAll"
        '
        'Panel6
        '
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.Controls.Add(Me.radFloatNone)
        Me.Panel6.Controls.Add(Me.Label13)
        Me.Panel6.Controls.Add(Me.radFloatRight)
        Me.Panel6.Controls.Add(Me.radFloatLeft)
        Me.Panel6.Name = "Panel6"
        '
        'radFloatNone
        '
        resources.ApplyResources(Me.radFloatNone, "radFloatNone")
        Me.radFloatNone.Name = "radFloatNone"
        Me.radFloatNone.TabStop = True
        Me.radFloatNone.UseVisualStyleBackColor = True
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'radFloatRight
        '
        resources.ApplyResources(Me.radFloatRight, "radFloatRight")
        Me.radFloatRight.Name = "radFloatRight"
        Me.radFloatRight.TabStop = True
        Me.radFloatRight.UseVisualStyleBackColor = True
        '
        'radFloatLeft
        '
        resources.ApplyResources(Me.radFloatLeft, "radFloatLeft")
        Me.radFloatLeft.Name = "radFloatLeft"
        Me.radFloatLeft.TabStop = True
        Me.radFloatLeft.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        resources.ApplyResources(Me.Panel8, "Panel8")
        Me.Panel8.Controls.Add(Me.Label11)
        Me.Panel8.Controls.Add(Me.LmShadowLine4)
        Me.Panel8.Name = "Panel8"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'LmShadowLine4
        '
        resources.ApplyResources(Me.LmShadowLine4, "LmShadowLine4")
        Me.LmShadowLine4.Name = "LmShadowLine4"
        '
        'Panel9
        '
        resources.ApplyResources(Me.Panel9, "Panel9")
        Me.Panel9.Controls.Add(Me.Panel2)
        Me.Panel9.Controls.Add(Me.Panel10)
        Me.Panel9.Controls.Add(Me.Panel6)
        Me.Panel9.Controls.Add(Me.Panel8)
        Me.Panel9.Name = "Panel9"
        '
        'Panel10
        '
        resources.ApplyResources(Me.Panel10, "Panel10")
        Me.Panel10.Controls.Add(Me.radClearBoth)
        Me.Panel10.Controls.Add(Me.radClearRight)
        Me.Panel10.Controls.Add(Me.radClearLeft)
        Me.Panel10.Controls.Add(Me.radClearNone)
        Me.Panel10.Controls.Add(Me.Label14)
        Me.Panel10.Name = "Panel10"
        '
        'radClearBoth
        '
        resources.ApplyResources(Me.radClearBoth, "radClearBoth")
        Me.radClearBoth.Name = "radClearBoth"
        Me.radClearBoth.TabStop = True
        Me.radClearBoth.UseVisualStyleBackColor = True
        '
        'radClearRight
        '
        resources.ApplyResources(Me.radClearRight, "radClearRight")
        Me.radClearRight.Name = "radClearRight"
        Me.radClearRight.TabStop = True
        Me.radClearRight.UseVisualStyleBackColor = True
        '
        'radClearLeft
        '
        resources.ApplyResources(Me.radClearLeft, "radClearLeft")
        Me.radClearLeft.Name = "radClearLeft"
        Me.radClearLeft.TabStop = True
        Me.radClearLeft.UseVisualStyleBackColor = True
        '
        'radClearNone
        '
        resources.ApplyResources(Me.radClearNone, "radClearNone")
        Me.radClearNone.Name = "radClearNone"
        Me.radClearNone.TabStop = True
        Me.radClearNone.UseVisualStyleBackColor = True
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'LMTabPosition
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel9)
        Me.Controls.Add(Me.panMargin)
        Me.Controls.Add(Me.panPadding)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "LMTabPosition"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PanelParent.ResumeLayout(False)
        Me.PanelParent.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.panMargin.ResumeLayout(False)
        Me.panMargin.PerformLayout()
        Me.panPadding.ResumeLayout(False)
        Me.panPadding.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtPosTop As System.Windows.Forms.TextBox
    Friend WithEvents txtPosHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtPosLeft As System.Windows.Forms.TextBox
    Friend WithEvents LX As System.Windows.Forms.Label
    Friend WithEvents LY As System.Windows.Forms.Label
    Friend WithEvents txtPosWidth As System.Windows.Forms.TextBox
    Friend WithEvents LabelSizePosition As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine2 As LMUtilRes11.LMShadowLine
    Friend WithEvents PW As System.Windows.Forms.Label
    Friend WithEvents PH As System.Windows.Forms.Label
    Friend WithEvents txtMarginTop As System.Windows.Forms.TextBox
    Friend WithEvents txtMarginRight As System.Windows.Forms.TextBox
    Friend WithEvents txtMarginLeft As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMarginBottom As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine1 As LMUtilRes11.LMShadowLine
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtPaddingTop As System.Windows.Forms.TextBox
    Friend WithEvents txtPaddingRight As System.Windows.Forms.TextBox
    Friend WithEvents txtPaddingLeft As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtPaddingBottom As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine3 As LMUtilRes11.LMShadowLine
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkAutoHeight As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents panMargin As System.Windows.Forms.Panel
    Friend WithEvents panPadding As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine4 As LMUtilRes11.LMShadowLine
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtMarginAll As System.Windows.Forms.TextBox
    Friend WithEvents lblwhatever As System.Windows.Forms.Label
    Friend WithEvents txtPaddingAll As System.Windows.Forms.TextBox
    Friend WithEvents radFloatRight As System.Windows.Forms.RadioButton
    Friend WithEvents radFloatLeft As System.Windows.Forms.RadioButton
    Friend WithEvents radFloatNone As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents radClearBoth As System.Windows.Forms.RadioButton
    Friend WithEvents radClearRight As System.Windows.Forms.RadioButton
    Friend WithEvents radClearLeft As System.Windows.Forms.RadioButton
    Friend WithEvents radClearNone As System.Windows.Forms.RadioButton
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents radDisplayNone As System.Windows.Forms.RadioButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents radDisplayInline As System.Windows.Forms.RadioButton
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtPosMinHeight As System.Windows.Forms.TextBox
    Friend WithEvents PanelParent As System.Windows.Forms.Panel
    Friend WithEvents chkCanBeParent As System.Windows.Forms.CheckBox

End Class
