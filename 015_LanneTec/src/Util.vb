' Helpers that show modal dialogs and return what the user picked, and compute a relative path
' between two existing paths. Each dialog method returns True only on a confirmed choice and
' writes its results to ByRef arguments; otherwise those arguments are left unchanged. The library
' dialogs are owned by the application's first open form rather than by the parent argument. Where
' it is checked, Context.CoreCtx.IsMobile selects the mobile form variant. The color methods read
' the kernel's custom palette before showing the dialog and store it back after OK.
Imports LMWebCreatorCommon
Imports LMHypKernelWrp11
Imports KernManage
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

<CLSCompliant(False)> _
Public Class Util
    <DllImport("shlwapi.dll", EntryPoint:="PathRelativePathTo", SetLastError:=True)>
    Private Shared Function PathRelativePathTo(ByVal pszPath As StringBuilder,
                                               ByVal pszFrom As String,
                                               ByVal dwAttrFrom As Integer,
                                               ByVal pszTo As String,
                                               ByVal dwAttrTo As Integer) As Integer
    End Function
    ''' <summary>
    ''' Values match the Win32 directory and normal-file attribute flags; GetPathAttribute returns
    ''' one of them to tell GetRelativePath whether a path is a folder.
    ''' </summary>
    Private Const FILE_ATTRIBUTE_DIRECTORY As Integer = 16
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = 128
    Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Seeds the picker with colin and the kernel's custom colors. On OK, the possibly edited
    ''' palette goes back to the kernel and colout receives the picked color. On cancel, colout
    ''' keeps its value and the result is False. The picker is disposed in both cases.
    ''' </summary>
    Function ChooseColor(ByVal kernel As LMHypKernelWrp11.CLMKernel, ByVal parent As Form, ByVal colin As Color, ByRef colout As Color) As Boolean
        Dim colorPickerColor As LMColorPicker
        colorPickerColor = New LMColorPicker
        Dim ColorsCustom() As Integer
        With colorPickerColor
            .FullOpen = True
            .AllowFullOpen = True
            .AnyColor = True
            .Color = colin
            .m_kernel = kernel
            kernel.GetCustomColors(ColorsCustom)
            .CustomColors = ColorsCustom
            If .ShowDialog(parent) = Windows.Forms.DialogResult.OK Then
                kernel.SetCustomColors(.CustomColors)
                colout = .Color
                ChooseColor = True
            Else
                ChooseColor = False
            End If
            .Dispose()
        End With
    End Function

    ''' <summary>
    ''' Its body matches ChooseColor step for step, including the custom color exchange with the
    ''' kernel.
    ''' </summary>
    Function ChooseColorNoCustom(ByVal kernel As LMHypKernelWrp11.CLMKernel, ByVal parent As Form, ByVal colin As Color, ByRef colout As Color) As Boolean
        Dim colorPickerColor As LMColorPicker
        colorPickerColor = New LMColorPicker
        Dim ColorsCustom() As Integer
        With colorPickerColor
            .FullOpen = True
            .AllowFullOpen = True
            .AnyColor = True
            .Color = colin
            .m_kernel = kernel
            kernel.GetCustomColors(ColorsCustom)
            .CustomColors = ColorsCustom
            If .ShowDialog(parent) = Windows.Forms.DialogResult.OK Then
                kernel.SetCustomColors(.CustomColors)
                colout = .Color
                ChooseColorNoCustom = True
            Else
                ChooseColorNoCustom = False
            End If
            .Dispose()
        End With
    End Function

    ''' <summary>
    ''' On OK, the page file name and the chosen extension come from the form. SendEventSave is then
    ''' called with that name before True is returned. Returning False from inside Using still
    ''' disposes the form.
    ''' </summary>
    Function GetNewPageFromLibrairie(ByVal parent As Control, ByRef pagename As String, ByRef newPageWebExtension As String) As Boolean
        If Context.CoreCtx.IsMobile = False Then
            Using formLibrairie As New FormSelectPage2
            Dim parentform As System.Windows.Forms.Form
            parentform = Application.OpenForms.Item(0)
            If formLibrairie.ShowDialog(parentform) <> Windows.Forms.DialogResult.OK Then
                Return False
            End If

            pagename = formLibrairie.GetPageFilename()
            newPageWebExtension = formLibrairie.UCCreatePage.cboExtention.Text
            Context.AppCtx.Kernel.SendEventSave(pagename)
            End Using
        Else
            Using formLibrairie As New FormSelectPageMC
            Dim parentform As System.Windows.Forms.Form
            parentform = Application.OpenForms.Item(0)
            If formLibrairie.ShowDialog(parentform) <> Windows.Forms.DialogResult.OK Then
                Return False
            End If

            pagename = formLibrairie.GetPageFilename()
            newPageWebExtension = formLibrairie.UCCreatePageMC.cboExtention.Text
            Context.AppCtx.Kernel.SendEventSave(pagename)

            End Using
        End If


        Return True
    End Function

    ''' <summary>
    ''' On the desktop form, DialogResult.No means the template creator was picked. It sets
    ''' TemplateCreatorPicked and then carries on like OK, filling the outputs and returning True.
    ''' Any other non-OK result returns False. The mobile branch accepts only OK and never assigns
    ''' justOpenProject or TemplateCreatorPicked.
    ''' </summary>
    Function GetNewProjectFromLibrairie(ByVal parent As Control, ByVal kernel As LMHypKernelWrp11.CLMKernel, ByRef projectname As String, ByRef ext As String, ByVal lang As String, ByVal slang As String, ByRef justOpenProject As Boolean, ByRef TemplateCreatorPicked As Boolean) As Boolean
        Dim ret As Windows.Forms.DialogResult
        If Context.CoreCtx.IsMobile = False Then
            Using formLibrairie As New FormSelectProject3(kernel)
            Dim parentform As System.Windows.Forms.Form
            parentform = Application.OpenForms.Item(0)
            ret = formLibrairie.ShowDialog(parentform)
            If ret = Windows.Forms.DialogResult.No Then
                TemplateCreatorPicked = True
            ElseIf ret <> Windows.Forms.DialogResult.OK Then
                Return False
            End If

            projectname = formLibrairie.GetProjectFilename
            ext = formLibrairie.m_UCCreatePage.cboExtention.Text
            justOpenProject = formLibrairie.GetOnlyCopiedProject
            End Using
        Else
            Using formLibrairie As New FormSelectProjectMC(kernel)
            Dim parentform As System.Windows.Forms.Form
            parentform = Application.OpenForms.Item(0)
            ret = formLibrairie.ShowDialog(parentform)

            If ret <> Windows.Forms.DialogResult.OK Then
                Return False
            End If

            projectname = formLibrairie.GetProjectFilename()
            ext = formLibrairie.UCCreatePageMC.cboExtention.Text
            End Using
        End If

        Return True
    End Function


    ''' <summary>
    ''' Returns False both when the dialog is not confirmed and when it is confirmed with no sound
    ''' selected; soundname is set only in the success case.
    ''' </summary>
    Function GetSoundFromLibrairie(ByVal parent As Control, ByRef soundname As String) As Boolean
        Using formLibrairie As New FormSelectSound
        Dim parentform As System.Windows.Forms.Form
        parentform = Application.OpenForms.Item(0)
        If formLibrairie.ShowDialog(parentform) <> Windows.Forms.DialogResult.OK Then
            Return False
        Else
            If formLibrairie.SoundSelect Is Nothing Then
                Return False
            Else
                soundname = formLibrairie.SoundSelect.Filename
            End If
            Return True
        End If
        End Using
    End Function

    Function GetImageTileFromLibrairie(ByVal parent As Control, ByRef libimage As FormSelectImage.LibImage) As Boolean
        Using formLibrairie As New FormSelectImage
        ' Set before ShowDialog so the form opens in tile mode.
        formLibrairie.m_Tile = True
        Dim parentform As System.Windows.Forms.Form
        parentform = Application.OpenForms.Item(0)
        If formLibrairie.ShowDialog(parentform) <> Windows.Forms.DialogResult.OK Then
            Return False
        Else
            If formLibrairie.m_ImageSelect Is Nothing Then
                Return False
            Else
                libimage = formLibrairie.m_ImageSelect
            End If
            Return True
        End If
        End Using
    End Function

    ''' <summary>
    ''' Both paths must exist, or GetPathAttribute throws FileNotFoundException. Example: from file
    ''' C:\a\b\f.txt gives parts C:, a, b; to C:\a\c\i.png gives C:, a, c, i.png; common is 2, so
    ''' one ".." is written and "\c\i.png" appended, giving ..\c\i.png.
    ''' </summary>
    Public Shared Function GetRelativePath(fromPath As String, toPath As String) As String

        Dim fromAttr As Integer = GetPathAttribute(fromPath)
        Dim toAttr As Integer = GetPathAttribute(toPath)

        ' A file is measured from its folder; the parts are compared as Windows does, ignoring case.
        If fromAttr <> FILE_ATTRIBUTE_DIRECTORY Then fromPath = IO.Path.GetDirectoryName(fromPath)
        ' Trailing separators are trimmed so "C:\a\" and "C:\a" split into the same parts; both
        ' slash kinds act as separators.
        Dim fromParts() As String = fromPath.TrimEnd("\"c, "/"c).Split("\"c, "/"c)
        Dim toParts() As String = toPath.TrimEnd("\"c, "/"c).Split("\"c, "/"c)
        Dim common As Integer = 0
        While common < fromParts.Length AndAlso common < toParts.Length AndAlso String.Equals(fromParts(common), toParts(common), StringComparison.OrdinalIgnoreCase)
            common += 1
        End While
        ' No common part means no relative path exists, for example when the paths are on different drives.
        If common = 0 Then
            Throw New ArgumentException("Paths must have a common prefix")
        End If
        ' When the whole from path is shared, the result starts with "."; for example, from C:\a
        ' to C:\a\b\x gives .\b\x. Otherwise one ".." is written for each from part past the
        ' common ones.
        Dim path As New StringBuilder(If(common = fromParts.Length, ".", String.Join("\", Enumerable.Repeat("..", fromParts.Length - common))))
        For i As Integer = common To toParts.Length - 1
            path.Append("\").Append(toParts(i))
        Next
        Return path.ToString()
    End Function

    ''' <summary>
    ''' The directory test runs first, so a path that exists as a folder is always reported as a
    ''' directory.
    ''' </summary>
    Private Shared Function GetPathAttribute(path As String) As Integer
        Dim di As New DirectoryInfo(path)
        If di.Exists Then
            Return FILE_ATTRIBUTE_DIRECTORY
        End If
        Dim fi As New FileInfo(path)
        If fi.Exists Then
            Return FILE_ATTRIBUTE_NORMAL
        End If
        Throw New FileNotFoundException()
    End Function


End Class
