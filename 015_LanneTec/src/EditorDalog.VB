Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports LMHypKernelWrp11
Imports LMUtilRes11
Imports System.Globalization
Imports System.Windows.Forms
Public Class CColorPaletteEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

        Dim str As String

        Dim objet As Object
        If (TypeOf context.Instance Is [Array]) Then
            objet = CType(context.Instance, Array)(0)
            If (Not (value) Is Nothing) Then

                str = value
            End If
        Else
            objet = context.Instance
            str = value
        End If

        Dim iws As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        Dim bTransparent As Boolean = False
        Dim bCouleurAbsolue As Boolean = False
        Select Case GetTransparentType((objet))

            Case 0
                bTransparent = True
            Case 1
                bCouleurAbsolue = True
            Case 2

        End Select

        Dim Form As New FormLibComboParams(GetKernel(objet), str, bTransparent, bCouleurAbsolue, (Not (bTransparent) Or bCouleurAbsolue))

        Dim prpstart As New PositionDlgInPropertygrid
        prpstart.Position(GetPropertyGrid(objet), Form)

        iws.ShowDialog(Form)

        If (Form.DialogResult = System.Windows.Forms.DialogResult.OK) Then

            If (TypeOf context.Instance Is [Array]) Then
                ' plusieurs elements
                Dim tarray As [Array] = CType(context.Instance, Array)
                Dim i As Object
                For i = 0 To tarray.Length - 1
                    SetValue(tarray(i), Form.GetColor(True))
                Next
            Else
                SetValue(objet, Form.GetColor(True))
            End If
            value = Form.GetColor(True)

            GetKernel(objet).UndoPropertyMarkEnd(True)
            GetKernel(objet).ForceEventObjectModified()

        End If
        Form.Dispose()
        Form = Nothing
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)

        Dim Alpha As Double = 255
        Dim r, g, b As Integer
        r = 255
        g = 255
        b = 255

        Dim transparent As Integer
        Dim objet As Object
        If (TypeOf e.Context.Instance Is [Array]) Then
            objet = CType(e.Context.Instance, Array)(0)
        Else
            objet = e.Context.Instance
        End If


        GetKernel(objet).FindColorInPalette(e.Value, Alpha, r, g, b, transparent)

        Alpha = CInt((1 - Alpha) * 100)

        Dim brush As Brush
        brush = New SolidBrush(System.Drawing.Color.FromArgb(r, g, b))
        e.Graphics.FillRectangle(brush, e.Bounds)
        If (Alpha) Then
            Dim small As String
            small = Alpha.ToString
            r = 255 - r
            g = 255 - g
            b = 255 - b

            brush = New SolidBrush(System.Drawing.Color.FromArgb(r, g, b))
            Dim nf As Font = New Font(System.Windows.Forms.Control.DefaultFont.FontFamily, 7, FontStyle.Regular, GraphicsUnit.Point)

            Dim strSize = e.Graphics.MeasureString(small, nf, New SizeF(e.Bounds.Width, e.Bounds.Height), StringFormat.GenericDefault, Len(small), 1)

            e.Graphics.DrawString(small, nf, brush, e.Bounds.X + (((e.Bounds.Width - strSize.Width) / 2) + 1), e.Bounds.Y + ((e.Bounds.Height - strSize.Height) / 2))
        End If

    End Sub

    Public Overridable Function GetTransparentType(ByVal objet As Object) As Integer
        Return 0
    End Function

    Public Overridable Function GetKernel(ByVal objet As Object) As Object
        Return Nothing
    End Function

    Public Overridable Function GetPropertyGrid(ByVal objet As Object) As Object
        Return objet.m_propertygrid
    End Function

    Public Overridable Function GetFormOwner(ByVal objet As Object) As Form
        Return Nothing
    End Function

    Public Overridable Sub SetValue(ByVal objet As Object, ByVal str As String)

    End Sub


End Class

Public Class CFontEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

        Dim objet As Object
        Dim str As String
        If (TypeOf context.Instance Is [Array]) Then
            objet = CType(context.Instance, Array)(0)
            If (Not (value) Is Nothing) Then
                str = value
            End If
        Else
            objet = context.Instance
            str = value
        End If


        If (str Is Nothing Or str = "") Then
            str = "-21,0,0,0,400,0,0,0,0,3,2,0,34,0,0,0,Arial"
        End If

        Dim appLangue As String
        GetKernel(objet).GetAppliactionLanguage(appLangue)
        If (appLangue = "cht-TW") Then
            appLangue = "zh-TW"
        End If

        Dim stock() As String = appLangue.Split(New Char() {"-"c})
        Dim langue As String = stock(0)
        Dim culture As String = stock(1)

        Dim VBHelper As New VBHelpers
        If Not VBHelper.ChooseFont(GetKernel(objet), str) Then

            Return value
        End If


        If (TypeOf context.Instance Is [Array]) Then
            ' plusieurs elements
            Dim tarray As [Array] = CType(context.Instance, Array)
            Dim i As Integer
            For i = 0 To tarray.Length - 1
                SetValue(tarray(i), str)
            Next
        Else
            SetValue(objet, str)
        End If
        value = str

        GetKernel(objet).UndoPropertyMarkEnd(True)
        GetKernel(objet).ForceEventObjectModified()
        Return value
    End Function

    Public Overridable Function GetKernel(ByVal objet As Object) As Object
        Return Nothing
    End Function

    Public Overridable Function GetHWNDOwner(ByVal objet As Object) As System.IntPtr
        Dim hwnd As IntPtr

        Return hwnd
    End Function

    Public Overridable Sub SetValue(ByVal objet As Object, ByVal str As String)

    End Sub

    Public Overridable Function GetColor(ByVal objet As Object) As Color
        Dim rvb As Color

        Return rvb
    End Function


    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function


    Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)

        Dim objet As Object
        If (TypeOf e.Context.Instance Is [Array]) Then
            objet = CType(e.Context.Instance, Array)(0)
        Else
            objet = e.Context.Instance
        End If


        Dim brush As Object
        brush = New SolidBrush(Color.Black)
        
        If ((Not (e.Value) Is Nothing) AndAlso (e.Value <> "")) Then
            brush = New SolidBrush(GetColor(objet))
        End If
        
        e.Graphics.FillRectangle(brush, e.Bounds)

    End Sub

End Class


Public Class CFontEditorNoColor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

        Dim objet As Object
        Dim str As String
        If (TypeOf context.Instance Is [Array]) Then
            objet = CType(context.Instance, Array)(0)
            If (Not (value) Is Nothing) Then
                str = value
            End If
        Else
            objet = context.Instance
            str = value
        End If


        If (str Is Nothing Or str = "") Then
            str = "-21,0,0,0,400,0,0,0,0,3,2,0,34,Arial"
        End If

        Dim appLangue As String
        GetKernel(objet).GetAppliactionLanguage(appLangue)
        If (appLangue = "cht-TW") Then
            appLangue = "zh-TW"
        End If

        Dim stock() As String = appLangue.Split(New Char() {"-"c})
        Dim langue As String = stock(0)
        Dim culture As String = stock(1)

        Dim VBHelper As New VBHelpers
        If Not VBHelper.ChooseFontNoColor(GetKernel(objet), str) Then

            Return value
        End If


        If (TypeOf context.Instance Is [Array]) Then
            ' plusieurs elements
            Dim tarray As [Array] = CType(context.Instance, Array)
            Dim i As Integer
            For i = 0 To tarray.Length - 1
                SetValue(tarray(i), str)
            Next
        Else
            SetValue(objet, str)
        End If
        value = str

        GetKernel(objet).UndoPropertyMarkEnd(True)
        GetKernel(objet).ForceEventObjectModified()
        Return value
    End Function

    Public Overridable Function GetKernel(ByVal objet As Object) As Object
        Return Nothing
    End Function

    Public Overridable Function GetHWNDOwner(ByVal objet As Object) As System.IntPtr
        Dim hwnd As IntPtr

        Return hwnd
    End Function

    Public Overridable Sub SetValue(ByVal objet As Object, ByVal str As String)

    End Sub

    Public Overridable Function GetColor(ByVal objet As Object) As Color
        Dim rvb As Color

        Return rvb
    End Function


    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function


    Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)

        Dim objet As Object
        If (TypeOf e.Context.Instance Is [Array]) Then
            objet = CType(e.Context.Instance, Array)(0)
        Else
            objet = e.Context.Instance
        End If


        Dim brush As Object
        brush = New SolidBrush(Color.Black)

        If ((Not (e.Value) Is Nothing) AndAlso (e.Value <> "")) Then
            brush = New SolidBrush(GetColor(objet))
        End If

        e.Graphics.FillRectangle(brush, e.Bounds)

    End Sub

End Class
Public Class CFontDisplayConverter
    Inherits StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If (value <> "") Then
            Dim stock() As String = Microsoft.VisualBasic.Strings.Split((value), ",")
            Dim fname As String
            fname = stock(stock.Length - 1).Replace("~", " ")
            If (fname.IndexOf("""") >= 0) Then
                fname = fname.Substring(1, fname.Length - 2)
            End If
            Dim Height As Integer = -CInt(stock(0)) * 72 / 96
            Return fname & ", " & Height & "pt"
        Else
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If

    End Function


End Class
Public Class CPositionEditor
    Inherits UITypeEditor

    Private Const POS_TOP_LEFT As Integer = 5
    Private Const POS_TOP_CENTER As Integer = 2
    Private Const POS_TOP_RIGHT As Integer = 6
    Private Const POS_CENTER_RIGHT As Integer = 3
    Private Const POS_CENTER_CENTER As Integer = 0
    Private Const POS_CENTER_LEFT As Integer = 1
    Private Const POS_BOTTOM_LEFT As Integer = 7
    Private Const POS_BOTTOM_CENTER As Integer = 4
    Private Const POS_BOTTOM_RIGTH As Integer = 8

    Public Overridable Sub SetValue(ByVal objet As Object, ByVal str As String)


    End Sub

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overridable Function GetKernel(ByVal objet As Object) As Object
        Return Nothing
    End Function

    Public Overridable Function GetPropertygrid(ByVal objet As Object) As System.Windows.Forms.PropertyGrid
        Return Nothing
    End Function
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

        Dim objet As Object

        If (TypeOf context.Instance Is [Array]) Then
            objet = CType(context.Instance, Array)(0)
        Else
            objet = context.Instance
        End If

        Dim iws As IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), IWindowsFormsEditorService)
        Dim libpos As UCPositionEditor = New UCPositionEditor

        If value Is Nothing Then
            value = 0
        End If
        libpos.TextPos.Position = value

        libpos.m_service = iws

        Dim prpstart As New PositionDlgInPropertygrid
        prpstart.Position(GetPropertygrid(objet), libpos)


        iws.ShowDialog(libpos)


        If (libpos.DialogResult <> System.Windows.Forms.DialogResult.OK) Then
            Return value
        End If

        If (TypeOf context.Instance Is [Array]) Then
            ' plusieurs elements
            Dim tarray As [Array] = CType(context.Instance, Array)
            Dim i As Object
            For i = 0 To tarray.Length - 1
                objet = tarray(i)
                SetValue(objet, libpos.TextPos.Position)
            Next
        Else
            SetValue(objet, libpos.TextPos.Position)
        End If
        value = libpos.TextPos.Position


        Dim kernel As LMHypKernelWrp11.CLMKernel

        kernel = GetKernel(objet)
       
        If Not (kernel Is Nothing) Then
            kernel.UndoPropertyMarkEnd(True)
            kernel.ForceEventObjectModified()
        End If


        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)

        Dim index As Object
        Dim pos As Object

        If e.Value Is Nothing Then
            pos = 0
        Else
            pos = e.Value
        End If


        Select Case pos
            Case POS_TOP_LEFT : index = 1
            Case POS_TOP_CENTER : index = 3
            Case POS_TOP_RIGHT : index = 5
            Case POS_CENTER_LEFT : index = 7
            Case POS_CENTER_CENTER : index = 9
            Case POS_CENTER_RIGHT : index = 11
            Case POS_BOTTOM_LEFT : index = 13
            Case POS_BOTTOM_CENTER : index = 15
            Case POS_BOTTOM_RIGTH : index = 17
            Case POS_TOP_LEFT : index = 1

        End Select


        Dim pic As New LMTextPos
        e.Graphics.DrawImage(pic.propImageList.Images.Item(index), e.Bounds)

    End Sub

End Class

Public Class CPositionConverter
    Inherits StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        Return ""
    End Function
End Class
