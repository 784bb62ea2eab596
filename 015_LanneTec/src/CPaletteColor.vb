' Lets a property grid show and edit the mask colors held by a CLMKernel palette, one entry per
' color index. CPalettePropertyDescriptor exposes each CPalette entry as a pseudo-property whose
' value is a CPaletteColor. CPaletteColor reads and writes its RGB values, transparency and name
' straight through the kernel's GetMaskColorAt and SetMaskColorAt, keeping no copy of the color
' itself. CPaletteColorPropertyDescriptor wraps that object's properties to lock the names of low
' indexes. CPaletteColorEditor paints a swatch and opens a color chooser, and PaletteColorEditor
' supplies the kernel, owner form and write-back it needs.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports Microsoft.VisualBasic.Collection
Imports LMHypKernelWrp11
Imports System.Resources

''' <summary>
''' Describes one palette slot as a property named "#" plus the index, so a CPalette can list its
''' colors as grid rows; display name and description are read live from the slot's color.
''' </summary>
Public Class CPalettePropertyDescriptor
    Inherits PropertyDescriptor

    ''' <summary>
    ''' Palette and slot index this descriptor reads; both are fixed by the constructor.
    ''' </summary>
    Private collection As CPalette = Nothing
    Private index As Integer = -1

    Public Sub New(ByVal coll As CPalette, ByVal idx As Integer)
        MyBase.New("#" + idx.ToString, Nothing)
        Me.collection = coll
        Me.index = idx
    End Sub

    Public Overrides ReadOnly Property Attributes() As AttributeCollection
        Get
            Return New AttributeCollection(Nothing)
        End Get
    End Property

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return True
    End Function

    Public Overrides ReadOnly Property ComponentType() As Type
        Get
            Return Me.collection.GetType()
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return Me.collection(Me.index).ColorName
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return Me.collection(Me.index).ColorStr
        End Get
    End Property

    ''' <summary>
    ''' Returns the slot's CPaletteColor whatever component is passed, so the grid expands that
    ''' object's own properties.
    ''' </summary>
    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return Me.collection(Me.index)
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "#" + index.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As Type
        Get
            Return Me.collection(Me.index).GetType()
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)
    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Left empty because edits go through CPaletteColor's setters, which write to the kernel
    ''' directly.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        'DO NOTHING BECASE VALUE IS SET ELSEWHERE...
    End Sub

End Class

''' <summary>
''' Presents one kernel mask color as an expandable grid object whose properties forward every read
''' and write to the kernel at m_colorIndex.
''' </summary>
<Editor(GetType(PaletteColorEditor), GetType(System.Drawing.Design.UITypeEditor))> <TypeConverter(GetType(ExpandableObjectConverter))> Public Class CPaletteColor
    Inherits GlobalizedObject

    Private m_ResMan As New Resources.ResourceManager(GetType(CPaletteColor))
    ''' <summary>
    ''' Set around the self-reassignments in the ColorName setter so the confirmation prompt for
    ''' indexes 10 and up is skipped during a restore.
    ''' </summary>
    Private m_skipWarn As Boolean = False
    ''' <summary>
    ''' Public so PaletteColorEditor can pass the kernel to the color chooser.
    ''' </summary>
    Public m_kernel As CLMKernel
    Public m_propertygrid As PropertyGrid
    Private m_colorIndex As Integer
    Private m_control As Control
    ''' <summary>
    ''' When True, each change pushes a palette undo step before the write and regenerates kernel
    ''' objects after it.
    ''' </summary>
    Private m_realtime As Boolean
    Private m_cpal As CPalette

    Public Sub New(ByRef kernel As CLMKernel, ByRef propGrid As PropertyGrid, ByVal colorIndex As Integer, ByRef ctrl As Control, ByVal realtime As Boolean, ByRef cpal As CPalette)
        Me.m_kernel = kernel
        Me.m_propertygrid = propGrid
        Me.m_colorIndex = colorIndex
        Me.m_control = ctrl
        Me.m_realtime = realtime
        Me.m_cpal = cpal
    End Sub

    ''' <summary>
    ''' Both methods report no events by setting the array to Nothing.
    ''' </summary>
    Public Overridable Sub GetEventsName(ByRef EventsName() As String)
        EventsName = Nothing
    End Sub

    Public Overridable Sub GetEventsDescription(ByRef EventsName() As String)
        EventsName = Nothing
    End Sub


    ''' <summary>
    ''' Builds the wrapped descriptor collection once and caches it in globalizedProps, so later
    ''' calls return that same collection whatever attributes they pass.
    ''' </summary>
    Public Overrides Function DerivedClassGetPropertiesParam(ByVal attributes() As Attribute) As PropertyDescriptorCollection
        If Me.globalizedProps Is Nothing Then
            Dim baseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, attributes, True)

            Me.globalizedProps = New PropertyDescriptorCollection(Nothing)

            Dim tmppropdes As PropertyDescriptor
            ' Walks the base descriptors from last to first, so they are added in reverse order,
            ' each wrapped with this color's index.
            For i As Integer = baseProps.Count - 1 To 0 Step -1
                tmppropdes = baseProps(i)
                Me.globalizedProps.Add(New CPaletteColorPropertyDescriptor(tmppropdes, m_colorIndex))
            Next

        End If

        Return Me.globalizedProps
    End Function

    Public Overrides Function DerivedClassGetProperties() As PropertyDescriptorCollection
        If Me.globalizedProps Is Nothing Then
            Dim baseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, True)

            Me.globalizedProps = New PropertyDescriptorCollection(Nothing)

            Dim tmppropdes As PropertyDescriptor
            For i As Integer = baseProps.Count - 1 To 0 Step -1
                tmppropdes = baseProps(i)
                Me.globalizedProps.Add(New CPaletteColorPropertyDescriptor(tmppropdes, m_colorIndex))
            Next

        End If
        Return Me.globalizedProps
    End Function

    ''' <summary>
    ''' Text form "r, g, b" of the slot's color, used by ToString and by the color editor.
    ''' </summary>
    <Browsable(False), Editor(GetType(PaletteColorEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property ColorStr() As String
        Get
            ' An index at or past the kernel's color count yields an empty string, which the
            ' editor and painter treat as no color.
            If m_colorIndex >= m_kernel.GetNMaskColor() Then
                Return ""
            End If
            Dim r As Integer, g As Integer, b As Integer, transp As Integer, strColorName As String
            m_kernel.GetMaskColorAt(m_colorIndex, r, g, b, transp, strColorName)

            Return CStr(r) + ", " + CStr(g) + ", " + CStr(b)
        End Get
        Set(ByVal value As String)
            Dim r As Integer, g As Integer, b As Integer, transp As Integer, strColorName As String
            ' Current transparency and name are read first so the write below changes only the RGB
            ' values.
            m_kernel.GetMaskColorAt(m_colorIndex, r, g, b, transp, strColorName)

            ' Splits on the first two commas: for "12, 34, 56" the first comma is at 3 giving r =
            ' "12", the second at 7 giving g = " 34", and b takes the rest, " 56"; implicit
            ' conversion turns these into integers.
            Dim _index As Object = InStr(value, ",")
            r = Mid(value, 1, _index - 1)
            Dim _index2 As Object = InStr(_index + 1, value, ",")
            g = Mid(value, _index + 1, _index2 - _index - 1)
            Dim _index3 As Object = InStr(_index2 + 1, value, ",")
            b = Mid(value, _index2 + 1)

            If m_realtime Then
                m_kernel.PushUndoPalette(False)
            End If

            m_kernel.SetMaskColorAt(m_colorIndex, r, g, b, transp, strColorName)
            ' After the write the control is repainted and the owning palette is told through
            ' RaiseColorChange.
            m_control.Refresh()
            If m_realtime Then
                m_kernel.RegenerateObjects()
            End If
            m_cpal.RaiseColorChange()
        End Set
    End Property

    <Browsable(False)> Public ReadOnly Property ColorIndex() As Integer
        Get
            Return m_colorIndex
        End Get
    End Property

    ''' <summary>
    ''' Transparency of the slot as text, stored by the kernel as an integer.
    ''' </summary>
    Public Property Transparence() As String
        Get
            Dim r As Integer, g As Integer, b As Integer, transp As Integer, strColorName As String
            m_kernel.GetMaskColorAt(m_colorIndex, r, g, b, transp, strColorName)

            Return CStr(transp)
        End Get
        Set(ByVal value As String)
            Dim r As Integer, g As Integer, b As Integer, transp As Integer, strColorName As String
            m_kernel.GetMaskColorAt(m_colorIndex, r, g, b, transp, strColorName)

            Dim v As Integer = 0
            Try
                ' Non-numeric text throws here; the handler assigns the current value back to
                ' itself, which rewrites the existing setting, then stops.
                v = Int(value)
            Catch ex As Exception
                Transparence = Transparence
                Return
            End Try

            ' Values are clamped to the range 0 to 100, so "150" stores 100 and "-5" stores 0.
            If v < 0 Then
                v = 0
            End If
            If v > 100 Then
                v = 100
            End If


            If m_realtime Then
                m_kernel.PushUndoPalette(False)
            End If
            m_kernel.SetMaskColorAt(m_colorIndex, r, g, b, v, strColorName)
            If m_realtime Then
                m_kernel.RegenerateObjects()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Name of the slot as shown through VBHelpers.ConvertColorName; an index past the last color
    ''' returns the literal "BUG".
    ''' </summary>
    Public Property ColorName() As String
        Get

            If m_colorIndex > m_kernel.GetNMaskColor() - 1 Then
                Return "BUG"
            End If
            Dim r As Integer, g As Integer, b As Integer, transp As Integer, strColorName As String
            m_kernel.GetMaskColorAt(m_colorIndex, r, g, b, transp, strColorName)

            Return VBHelpers.ConvertColorName(strColorName)
        End Get
        Set(ByVal value As String)
            Dim nameExists As Boolean = False
            Try
                ' An empty name is refused: after the message the current name is assigned back
                ' with the prompt suppressed.
                If value = "" Then
                    MsgBox(Me.m_ResMan.GetString("RES_EMPTY_COLORNAME"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Me.m_ResMan.GetString("RES_ERROR"))
                    m_skipWarn = True
                    ColorName = ColorName
                    m_skipWarn = False
                    Return
                End If
                ' Keeps at most the first 99 characters.
                value = Mid(value, 1, 99)
                Dim i As Integer

                ' Case-insensitive duplicate check against every other slot; the slot's own name
                ' is excluded so re-entering it is allowed.
                For i = 0 To m_kernel.GetNMaskColor() - 1
                    Dim r As Integer, g As Integer, b As Integer, transp As Integer, strColorName As String
                    m_kernel.GetMaskColorAt(i, r, g, b, transp, strColorName)
                    If i <> m_colorIndex And strColorName.ToUpper = value.ToUpper() Then
                        nameExists = True
                    End If
                Next

                If nameExists Then
                    MsgBox(Me.m_ResMan.GetString("RES_COLORNAME_EXISTS"), MsgBoxStyle.Exclamation, Me.m_ResMan.GetString("RES_ERROR"))
                    m_skipWarn = True
                    ColorName = ColorName
                    m_skipWarn = False
                    Return
                End If

                ' And binds before AndAlso here, so the Yes/No prompt appears only for indexes 10
                ' and up when m_skipWarn is False; any answer but Yes restores the current name.
                If m_colorIndex >= 10 And Not m_skipWarn AndAlso MsgBox(Me.m_ResMan.GetString("RES_USER_COLOR_CHANGE"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.m_ResMan.GetString("RES_WARNING")) <> MsgBoxResult.Yes Then
                    m_skipWarn = True
                    ColorName = ColorName
                    m_skipWarn = False
                    Return
                End If

                If m_realtime Then
                    m_kernel.PushUndoPalette(False)
                End If

                ' RGB and transparency are re-read so only the name changes.
                Dim r1 As Integer, g1 As Integer, b1 As Integer, transp1 As Integer, strColorName1 As String
                m_kernel.GetMaskColorAt(Me.m_colorIndex, r1, g1, b1, transp1, strColorName1)
                m_kernel.SetMaskColorAt(Me.m_colorIndex, r1, g1, b1, transp1, value)
                m_control.Refresh()
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Makes the collapsed grid row read as "r, g, b".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.ColorStr
    End Function
End Class

''' <summary>
''' Wraps a CPaletteColor property descriptor so read-only state can depend on the color's index.
''' </summary>
Public Class CPaletteColorPropertyDescriptor
    Inherits GlobalizedPropertyDescriptor

    Private m_colorIndex As Integer

    Public Sub New(ByRef basePropertyDescriptor As PropertyDescriptor, ByRef colorIndex As Integer)
        MyBase.New(basePropertyDescriptor)
        Me.m_colorIndex = colorIndex
    End Sub

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get

            Select Case Me.basePropertyDescriptor.Name
                Case "ColorName"
                    ' Names of indexes below 10 are read-only; from 10 up they are editable, the
                    ' same threshold at which the ColorName setter asks for confirmation.
                    If m_colorIndex >= 10 Then
                        Return False
                    Else
                        Return True
                    End If
                Case Else
                    Return MyBase.IsReadOnly
            End Select

        End Get
    End Property
End Class


''' <summary>
''' Modal editor that paints a color swatch and opens a chooser; the overridable GetKernel,
''' GetFormOwner and SetValue do nothing here and are supplied by PaletteColorEditor.
''' </summary>
Public Class CPaletteColorEditor
    Inherits UITypeEditor




    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function


    Public Overridable Function GetKernel(ByVal objet As Object) As CLMKernel
        GetKernel = Nothing
    End Function

    Public Overridable Function GetFormOwner(ByVal objet As Object) As Form
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the CPaletteColor and its current "r, g, b" text, runs the chooser, and writes the
    ''' result through SetValue; the value returned is always the one passed in, because the change
    ''' goes to the kernel directly.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim str As String

        Dim objet As Object
        ' When the grid shows a whole CPalette the value is the CPaletteColor itself; when it
        ' shows a CPaletteColor the value is its ColorStr text and the owner is the instance.
        If TypeOf context.Instance Is CPalette Then
            Dim thisColor As CPaletteColor = value
            objet = value
            str = thisColor.ColorStr
        ElseIf TypeOf context.Instance Is CPaletteColor Then
            objet = context.Instance
            str = value
        End If

        Dim r As Integer = 0
        Dim g As Integer = 0
        Dim b As Integer = 0
        ' With no text the chooser starts from black (0, 0, 0).
        If str IsNot Nothing AndAlso str <> "" Then
            ' On isole les composantes
            Dim strSubs() As String
            strSubs = Split(str, ",")
            r = CInt(strSubs(0))
            g = CInt(strSubs(1))
            b = CInt(strSubs(2))
        End If

        Dim colorUtil As New Util
        Dim c As Color
        ' If ChooseColor returns False the edit is cancelled and the original value comes back
        ' unchanged.
        If colorUtil.ChooseColor(GetKernel(objet), GetFormOwner(objet), Color.FromArgb(r, g, b), c) = False Then
            EditValue = value
            Return EditValue
        End If
        r = c.R
        g = c.G
        b = c.B

        str = CStr(r) + ", " + CStr(g) + ", " + CStr(b)
        If TypeOf (context.Instance) Is CPalette Then
            Dim paletteColor As CPaletteColor = value
            objet = value
            Me.SetValue(objet, str)
        ElseIf TypeOf (context.Instance) Is CPaletteColor Then
            objet = context.Instance
            Me.SetValue(objet, str)
        End If

        EditValue = value


    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Fills the swatch with the color, white when there is no text, and for a nonzero transparency
    ''' prints that number on top.
    ''' </summary>
    Public Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        Dim r As Integer, g As Integer, b As Integer
        r = 255
        g = 255
        b = 255
        Dim str As String
        Dim tr As Integer = 0

        If TypeOf e.Value Is CPaletteColor Then
            Dim thisColor As CPaletteColor = e.Value
            str = thisColor.ColorStr
            tr = CInt(thisColor.Transparence)
        Else
            str = e.Value
        End If

        If str IsNot Nothing AndAlso str <> "" Then
            Dim strSubs() As String = Split(str, ",")
            r = CInt(strSubs(0))
            g = CInt(strSubs(1))
            b = CInt(strSubs(2))
            Dim cBrush As Brush = New SolidBrush(Color.FromArgb(r, g, b))
            e.Graphics.FillRectangle(cBrush, e.Bounds)
            cBrush.Dispose()

            If tr <> 0 Then
                Dim v As String = tr
                ' Text is drawn in the inverted color to stay readable: 200, 50, 0 gives 55, 205,
                ' 255.
                r = 255 - r
                g = 255 - g
                b = 255 - b
                cBrush = New SolidBrush(Color.FromArgb(r, g, b))

                Dim f As New Font(Control.DefaultFont.FontFamily, 7, FontStyle.Regular, GraphicsUnit.Point)
                ' Centers the text by measuring it and offsetting by half the leftover width and
                ' height, plus one pixel to the right.
                e.Graphics.DrawString(v, f, cBrush, e.Bounds.X + ((e.Bounds.Width - e.Graphics.MeasureString(v, f, New SizeF(e.Bounds.Width, e.Bounds.Height), StringFormat.GenericDefault, Len(v), 1).Width) / 2) + 1, e.Bounds.Y + ((e.Bounds.Height - e.Graphics.MeasureString(v, f, New SizeF(e.Bounds.Width, e.Bounds.Height), StringFormat.GenericDefault, Len(v), 1).Height) / 2))
                cBrush.Dispose()
                f.Dispose()
            End If

        End If

    End Sub


    Public Overridable Sub SetValue(ByVal objet As Object, ByVal str As String)

    End Sub


End Class


#Region "DEFERREDCLASSES"
''' <summary>
''' Binds the editor to CPaletteColor: kernel and owner form come from the object, and writes go
''' through its ColorStr setter, which also handles undo, regeneration and the change event.
''' </summary>
Public Class PaletteColorEditor
    Inherits CPaletteColorEditor

    Public Overrides Function GetKernel(ByVal objet As Object) As CLMKernel
        GetKernel = CType(objet, CPaletteColor).m_kernel
    End Function

    Public Overrides Function GetFormOwner(ByVal objet As Object) As Form
        Return CType(objet, CPaletteColor).m_propertygrid.ParentForm
    End Function

    Public Overrides Sub SetValue(ByVal objet As Object, ByVal str As String)
        CType(objet, CPaletteColor).ColorStr = str
    End Sub

End Class

#End Region
