' Provides the remaining grid editors and converters for menu-item props. The position, font and
' colour editors plug into shared base classes by supplying the kernel, an owner grid or window
' handle, and a setter, so each override only maps the props object to those pieces. The style
' list comes from the owning menu item, and the image editor writes one chosen file name to every
' selected props. The link editor edits a copy of the first selected link's branch in a dialog and
' copies it to every target on OK. Option Strict Off permits implicit narrowing conversions that
' Visual Basic would otherwise reject.
Option Strict Off
Option Explicit On 
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel
Imports LanneTec
''' <summary>
''' The base class gets the kernel and property grid from the props object and returns its result
''' through SetValue, which writes Position.
''' </summary>
Public Class CMenuItemPositionLabelEditor
    Inherits CPositionEditor

    Public Overrides Function GetKernel(ByVal objet As Object) As Object
        Return CType(objet, NETComClassMenuItem.CMenuProps).m_kernel
    End Function
    Public Overrides Function GetPropertygrid(ByVal objet As Object) As PropertyGrid
        Return CType(objet, NETComClassMenuItem.CMenuProps).m_netclassmenuitem.m_propertygrid
    End Function
    Public Overrides Sub SetValue(ByVal objet As Object, ByVal str As String)
        CType(objet, NETComClassMenuItem.CMenuProps).Position = str
    End Sub

End Class
Public Class CMenuItemFontLabelEditor
    Inherits CFontEditor

    ''' <summary>
    ''' Same lock rule as the colour editors, but tested against UseNormalStyle instead of
    ''' UseNormalLook.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Dim props As NETComClassMenuItem.CMenuProps

        If TypeOf context.Instance Is Array Then
            Dim arProps As Array = CType(context.Instance, Array)
            For i = 0 To arProps.Length - 1
                props = CType(arProps(i), NETComClassMenuItem.CMenuProps)
                If props.IsMouseOver And props.UseNormalStyle Then
                    Return System.Drawing.Design.UITypeEditorEditStyle.None
                End If
            Next
        Else
            props = CType(context.Instance, NETComClassMenuItem.CMenuProps)
            If props.IsMouseOver And props.UseNormalStyle Then
                Return System.Drawing.Design.UITypeEditorEditStyle.None
            End If
        End If
        Return System.Drawing.Design.UITypeEditorEditStyle.Modal
    End Function
    Public Overrides Function GetKernel(ByVal objet As Object) As Object
        Return CType(objet, NETComClassMenuItem.CMenuProps).m_kernel
    End Function
    ''' <summary>
    ''' This base takes a window handle rather than a form, so the grid's own Handle is passed.
    ''' </summary>
    Public Overrides Function GetHWNDOwner(ByVal objet As Object) As System.IntPtr
        Return CType(objet, NETComClassMenuItem.CMenuProps).m_netclassmenuitem.m_propertygrid.Handle
    End Function
    Public Overrides Sub SetValue(ByVal objet As Object, ByVal str As String)
        CType(objet, NETComClassMenuItem.CMenuProps).Font = str
    End Sub
    Public Overrides Function GetColor(ByVal objet As Object) As System.Drawing.Color
        'Renvoit objet.GetTexteColor
        Dim ar() As String = Split(CType(objet, NETComClassMenuItem.CMenuProps).GetTexteColor, ",")
        Return System.Drawing.Color.FromArgb(CInt(ar(0)), CInt(ar(1)), CInt(ar(2)))
    End Function

End Class
Public Class CMenuItemStyleChoice
    Inherits System.ComponentModel.StringConverter

    Public Overrides Function GetStandardValuesSupported( _
        ByVal context As System.ComponentModel.ITypeDescriptorContext) _
        As Boolean


        ' Supported and exclusive together make the grid show a closed drop-down list instead of
        ' free text.
        Return True
    End Function

    ' Indicates that the values are exclusive.
    Public Overrides Function GetStandardValuesExclusive( _
        ByVal context As System.ComponentModel.ITypeDescriptorContext) _
       As Boolean

        Return True
    End Function


    Public Overrides Function GetStandardValues( _
        ByVal context As System.ComponentModel.ITypeDescriptorContext) _
        As System.ComponentModel.TypeConverter.StandardValuesCollection

        Dim props As NETComClassMenuItem.CMenuProps

        If TypeOf context.Instance Is Array Then
            Dim arProps As Array = CType(context.Instance, Array)
            ' The list comes from the first selected props only.
            props = CType(arProps(0), NETComClassMenuItem.CMenuProps)
        Else
            props = CType(context.Instance, NETComClassMenuItem.CMenuProps)
        End If
        ' The collection wraps the owning item's m_StyleChoice as the list of choices.
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(props.m_netclassmenuitem.m_StyleChoice)

    End Function
End Class

Public Class CMenuItemOpenFileEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Dim props As NETComClassMenuItem.CMenuProps

        If TypeOf context.Instance Is Array Then
            Dim arProps As Array = CType(context.Instance, Array)
            For i = 0 To arProps.Length - 1
                props = CType(arProps(i), NETComClassMenuItem.CMenuProps)
                If props.IsMouseOver And props.UseNormalLook Then
                    Return UITypeEditorEditStyle.None
                End If
            Next
        Else
            props = CType(context.Instance, NETComClassMenuItem.CMenuProps)
            If props.IsMouseOver And props.UseNormalLook Then
                Return UITypeEditorEditStyle.None
            End If
        End If
        Return UITypeEditorEditStyle.Modal
    End Function
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim [of] As New ClassOpenFile
        Dim img As String = ""
        Dim par As NETComClassMenuItem.CMenuProps

        If TypeOf context.Instance Is Array Then
            Dim arProps As Array = CType(context.Instance, Array)
            par = CType(arProps(0), NETComClassMenuItem.CMenuProps)
        Else
            par = CType(context.Instance, NETComClassMenuItem.CMenuProps)
        End If
        [of].m_kernel = par.m_kernel
        ' An empty result counts as no choice and leaves ImageFilename untouched on every selected
        ' props.
        img = [of].GetImageFile(par.m_netclassmenuitem.m_propertygrid, "", True)
        If Not img = "" Then
            If TypeOf context.Instance Is Array Then
                Dim arObj As Array = CType(context.Instance, Array)
                Dim prop As NETComClassMenuItem.CMenuProps
                For i = 0 To arObj.Length - 1
                    prop = CType(arObj(i), NETComClassMenuItem.CMenuProps)
                    ' Each selected props receives the same file name.
                    prop.ImageFilename = img
                Next
            Else
                par.ImageFilename = img
            End If

        End If

        ' The value is returned unchanged because the file name was already set on the props
        ' objects.
        Return (value)
    End Function
End Class
Public Class MenuItemNoEditableConverter
    Inherits StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' With standard values off, the grid offers no list for this property.
        Return False
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

Public Class CMenuItemLinkEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return System.Drawing.Design.UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim lk As CLink
        ' A fresh branch serves as the working copy that the dialog edits, so a cancelled dialog
        ' leaves every original branch unchanged.
        Dim branch As New LMHypKernelWrp11.CLMBranch
        Dim kern As LMHypKernelWrp11.CLMKernel
        Dim szLng As String
        ' The link comes from the first element of a multi-selection (a CLink or a menu item's
        ' m_link), from a single CLink instance, or otherwise from the value itself.
        If TypeOf context.Instance Is Array Then
            Dim arValue As Array = CType(context.Instance, Array)
            If TypeOf arValue(0) Is CLink Then
                lk = CType(arValue(0), CLink)
            Else
                lk = CType(arValue(0), NETComClassMenuItem).m_link
            End If
        ElseIf TypeOf context.Instance Is CLink Then
            lk = CType(context.Instance, CLink)
        Else
            lk = CType(value, CLink)
        End If
        lk.branch.CopyTo(branch)
        kern = lk.Kernel
        ' The application language filled into szLng is passed with the kernel to the dialog's
        ' constructor.
        kern.GetAppliactionLanguage(szLng)
        Dim f As New FormBranch(szLng, kern)
        f.SetKernelBranch(kern, branch)
        If f.ShowDialog = DialogResult.OK Then
            Dim edited As New CLink
            edited.branch = branch
            ' The temporary CLink exists only to test the new target; when the target cannot open
            ' in a new window, the flag is cleared before copying out, so no target keeps it.
            If Not edited.IsCanOpenInNewWindow(branch.LinkTo) Then
                branch.BrowserOpenInNewWindow = False
            End If
            If TypeOf context.Instance Is Array Then
                Dim arValue As Array = CType(context.Instance, Array)
                For i = 0 To arValue.Length - 1
                    Dim target As LMHypKernelWrp11.CLMBranch
                    If TypeOf arValue(i) Is CLink Then
                        target = CType(arValue(i), CLink).branch
                    Else
                        target = CType(arValue(i), NETComClassMenuItem).m_link.branch
                    End If
                    ' CopyTo overwrites each target with the same edited branch.
                    branch.CopyTo(target)
                Next
            Else
                ' Resolves the single link the same way as before the dialog.
                If TypeOf context.Instance Is CLink Then
                    lk = CType(context.Instance, CLink)
                Else
                    lk = CType(value, CLink)
                End If
                branch.CopyTo(lk.branch)
            End If
        End If
        ' Forms shown with ShowDialog are not disposed when they close, so the dialog is disposed
        ' here explicitly.
        CType(f, System.ComponentModel.Component).Dispose()
        f = Nothing
        ' The value is returned unchanged because the branches were edited in place.
        Return value
    End Function
End Class
