' Lets a COM client pick a colour through a colour dialog that shares the kernel's custom colour
' palette. Execute sets the dialog to the caller's RGB values and loads the kernel's saved custom
' colours. When the user confirms, it stores the edited palette back in the kernel and returns the
' chosen colour through the same ByRef arguments.
Option Explicit On

<ComClass(ComChooseColor.ClassId, ComChooseColor.InterfaceId, ComChooseColor.EventsId)>
Public Class ComChooseColor

    Public Const ClassId As String = "30A95E70-652B-4135-BC2F-9477239FF8E5"
    Public Const InterfaceId As String = "439260A7-3BEF-41E1-8DD2-7AC6044271D7"
    Public Const EventsId As String = "CC4B5746-0A7D-4895-89EC-369CCF6B03CF"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Function Execute(ByRef kernel As LMHypKernelWrp11.CLMKernel, ByRef r As Integer, ByRef g As Integer, ByRef b As Integer) As Boolean
        Dim colorpicker As LMColorPicker
        Dim col As Object
        ' Color.FromArgb throws ArgumentException if r, g or b is outside 0 to 255, so callers
        ' must pass valid byte values.
        col = Color.FromArgb(r, g, b)
        colorpicker = New LMColorPicker
        colorpicker.FullOpen = True
        colorpicker.AllowFullOpen = True
        colorpicker.AnyColor = True
        colorpicker.Color = col
        colorpicker.m_kernel = kernel
        Dim tbl As Array
        ' GetCustomColors fills tbl by reference, so the dialog's palette starts from the kernel's
        ' stored colours.
        kernel.GetCustomColors(tbl)

        colorpicker.CustomColors = tbl

        If colorpicker.ShowDialog = DialogResult.OK Then
            ' The palette is written back only on OK, so custom colours edited in a cancelled
            ' dialog are lost.
            kernel.SetCustomColors(colorpicker.CustomColors)

            ' Only the red, green and blue channels are returned and alpha is dropped; on cancel,
            ' r, g and b keep the values the caller passed in.
            r = colorpicker.Color.R
            g = colorpicker.Color.G
            b = colorpicker.Color.B
            Execute = True
        Else
            Execute = False
        End If

        colorpicker.Dispose()
        colorpicker = Nothing
    End Function

End Class
